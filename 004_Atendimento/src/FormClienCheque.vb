' Loads a customer by CPF/CNPJ from the remote database into an edit form, or, if none is found
' and the operator agrees, inserts a new customer first and then lets it be edited. On load the
' form checks the remote connection, fills the two combos and then searches. A found row is copied
' into the fields by PrencheTela; otherwise CadastrarCliente obtains a code, optionally confirmed
' in FormCodigo, looks up a consumer code and inserts. F12 validates the fields and runs an update
' keyed by _sCliente, and F9 clears _sCliente and closes. All queries share one command object, so
' they run one after another.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas
Imports Almevik
Imports Auxiliares.Publicas

Public Class FormClienCheque

    Dim _bCliente As Boolean = False
    Private _oAdo As New GenericSql

    ''' <summary>
    ''' One command shared by every query in the form; each use overwrites CommandText, and F12
    ''' clears Parameters first so values from earlier commands are not carried along.
    ''' </summary>
    Private _oComando As New GenericCommand

    ''' <summary>
    ''' Filled only by CadastrarCliente from the consumer lookup, and passed to UpdateCliente when
    ''' F12 builds the update statement.
    ''' </summary>
    Dim _sCodConsumidor As String

    ''' <summary>
    ''' Variável de conteúdo do Código do Cliente.
    ''' </summary>
    ''' <remarks></remarks>
    Public _sCliente As String

    ''' <summary>
    ''' Variável de conteúdo do Número da Identificação do Cliente (CPF/CNPJ)
    ''' </summary>
    ''' <remarks></remarks>
    Public _sNroCpfCnpj As String = New String(String.Empty)

    ''' <summary>
    ''' Abandons the edit; _sCliente is cleared before closing, so an empty code is what remains
    ''' after an abandon.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                _sCliente = String.Empty
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Validates, confirms and then updates the current customer; the form closes only when the
    ''' update reports success.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim dtRegistro As New DataTable

        Try
            Dim bRet As Boolean = False
            ' AndAlso short-circuits, so validation messages appear before the confirmation, and
            ' an empty _sCliente skips the update without any message.
            If VerificaCampos() AndAlso _
                _sCliente <> String.Empty AndAlso _
                MessageBox.Show(Me, "Confirma Dados ?", "Atenção", MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then

                _oComando.CommandText = ComandoClass.UpdateCliente(_sCodConsumidor)

                With _oComando.Parameters
                    .Clear()

                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@CODCLIENTE", _sCliente)
                    .AddWithValue("@RAZAOSOCIAL", Trim(NomeTextBox.Text))
                    ' The same trimmed name is sent as both company name and trade name.
                    .AddWithValue("@NOMEFANTASIA", Trim(NomeTextBox.Text))
                    .AddWithValue("@BAIRRO", Trim(BairroTextBox.Text))
                    .AddWithValue("@MUNICIPIO", Trim(CidadeTextBox.Text))
                    .AddWithValue("@NOMELOGRADOURO", Trim(EnderecoTextBox.Text))
                    .AddWithValue("@NROIMOVEL", Trim(NroTextBox.Text))
                    .AddWithValue("@NROCEP", Trim(CepTextBox.Text))
                    .AddWithValue("@NRODDD", Trim(DDDTextBox.Text))
                    .AddWithValue("@NROFONE", Trim(FoneTextBox.Text))
                    .AddWithValue("@NRODOCUMENTO", Trim(DocumentoTextBox.Text))
                    ' SelectedValue is Nothing while nothing is chosen (PreencheCombo sets
                    ' SelectedIndex to -1), so the column is sent as DBNull instead of a value.
                    .AddWithValue("@CODTIPODOCUMENTO", IIf(TipoComboBox.SelectedValue Is Nothing, _
                                                           DBNull.Value, Trim(TipoComboBox.SelectedValue)))
                    .AddWithValue("@UF", IIf(UfComboBox.SelectedValue Is Nothing, _
                                             DBNull.Value, Trim(UfComboBox.SelectedValue)))

                End With

                bRet = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)
                ' On failure the form stays open with the entered data, so the operator can press
                ' F12 again.
                If Not bRet Then
                    MessageBox.Show(Me, "Não Foi Possível Atualizar Cliente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    Sair()
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a customer for _sNroCpfCnpj and returns True on success; it returns False when the
    ''' code dialog is closed, the code ends up empty, the insert fails or an exception occurs.
    ''' Example: SelectCodigoCliente returns no rows and the flag is not "U", so _sCliente keeps the
    ''' empty value set in Load, the insert is skipped and the not-found message is shown.
    ''' </summary>
    Private Function CadastrarCliente() As Boolean
        Dim dtRegistro As New DataTable

        Try
            ' Defaults to success, so reaching the end of the Try returns True.
            CadastrarCliente = True

            _oComando.CommandText = ComandoClass.SelectCodigoCliente

            If _oAdo.GenericReadSql(dtRegistro, _oComando, "TB_CLIENTE") AndAlso dtRegistro.Rows.Count > 0 Then
                _sCliente = Trim(dtRegistro.Rows(0)("CODIGO"))
            End If

            ' With flag "U" the operator may confirm or replace the proposed code in FormCodigo;
            ' with any other flag the code read from the database is used as it is.
            If drEmpresa("FLG_CODIGO_CLIENTE").ToString = "U" Then
                Dim FormCodigo As New FormCodigo

                FormCodigo.CodigoTextBox.Text = _sCliente
                FormCodigo.ShowDialog(Me)

                _sCliente = Trim(FormCodigo.CodigoTextBox.Text)

                ' Closing the code dialog abandons: the code is cleared and nothing is inserted.
                If FormCodigo._bClose Then
                    _sCliente = String.Empty
                    Return False
                End If

            End If

            ' A fresh table keeps the consumer lookup apart from the rows of the code query.
            dtRegistro = New DataTable

            _oComando.CommandText = ComandoClass.CodigoConsumidor
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "TB_CONSUMIDOR_PRINC") AndAlso dtRegistro.Rows.Count > 0 Then
                _sCodConsumidor = dtRegistro.Rows(0)("CODIGO")
            End If

            _oComando.CommandText = ComandoClass.InsertCliente(_sCliente, _sNroCpfCnpj, _sCodConsumidor, sCodLoja)

            ' OrElse keeps an empty code from ever reaching the insert; either failure clears
            ' _sCliente so F12 will not update.
            If _sCliente = String.Empty OrElse Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True) Then
                MessageBox.Show(Me, "Código do Cliente Não Encontrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _sCliente = String.Empty
                Return False
            End If

        Catch ex As Exception
            CadastrarCliente = False
            MessageBox.Show(Me, ex.Message, "Erro CadastrarCliente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Order matters here: the connection is checked first, the combos are filled before
    ''' PrencheTela so its SelectedValue assignments can match bound values, and _sCliente is
    ''' cleared before the search.
    ''' </summary>
    Private Sub FormDados_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtCliente As New DataTable
        Dim bStatus As Boolean = False

        Try
            ' The form closes only when ConectarRemoto returns True and reports bStatus False; if
            ' ConectarRemoto itself returns False, loading continues.
            If FuncoesClass.ConectarRemoto(_oComando, bStatus) AndAlso Not bStatus Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Online .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Sair()
                Exit Sub
            End If

            PreencheCombo()

            _sCliente = String.Empty

            ' _sNroCpfCnpj must be set before the form loads, since the search is built from it.
            _oComando.CommandText = ComandoClass.SelectPesquisaCliente(_sNroCpfCnpj)
            If _oAdo.GenericReadSql(dtCliente, _oComando, "TB_CLIENTE") AndAlso dtCliente.Rows.Count > 0 Then
                PrencheTela(dtCliente)
            Else
                ' CadastrarCliente runs only after a Yes; a No or a failed insert closes the form.
                If MessageBox.Show(Me, "Cliente Não Localizado, Cadastrar?", "Atenção", MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes AndAlso CadastrarCliente() Then
                    NomeTextBox.Select()
                Else
                    Sair()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDados_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies only the first row of the search result into the fields and takes the customer code
    ''' that F12 will update.
    ''' </summary>
    Private Sub PrencheTela(ByVal dtCliente As DataTable)
        Try
            With dtCliente.Rows(0)
                ' _sCliente comes from this row, which makes it non-empty and lets F12 proceed.
                _sCliente = Trim(.Item("COD_CLIENTE"))
                BairroTextBox.Text = Trim(.Item("BAIRRO").ToString)
                CidadeTextBox.Text = Trim(.Item("MUNICIPIO").ToString)
                CepTextBox.Text = Trim(.Item("NRO_CEP").ToString)
                DDDTextBox.Text = Trim(.Item("NRO_DDD").ToString)
                DocumentoTextBox.Text = Trim(.Item("NRO_DOCUMENTO").ToString)
                EnderecoTextBox.Text = Trim(.Item("NOME_LOGRADOURO").ToString)
                FoneTextBox.Text = Trim(.Item("NRO_FONE").ToString)
                NomeTextBox.Text = Trim(.Item("NOME_FANTASIA").ToString)
                NroTextBox.Text = Trim(.Item("NRO_IMOVEL").ToString)
                ' UfComboBox is set from the record, so @UF keeps the stored state unless the
                ' operator picks another.
                TipoComboBox.SelectedValue = Trim(.Item("COD_TIPO_DOCUMENTO").ToString)
                UfComboBox.SelectedValue = Trim(.Item("UF").ToString)
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the document-type and state combos to their lookup tables; when a query returns no
    ''' rows the combo is left unbound.
    ''' </summary>
    Private Sub PreencheCombo()
        Dim dtRegistro As New DataTable

        Try
            dtRegistro = New DataTable
            _oComando.CommandText = ComandoClass.SelectTipoDocumento()
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "TB_TIPO_DOCUMENTO") AndAlso dtRegistro.Rows.Count > 0 Then
                With TipoComboBox
                    .DataSource = dtRegistro
                    .DisplayMember = "DSC_TIPO_DOCUMENTO"
                    .ValueMember = "COD_TIPO_DOCUMENTO"
                End With
            End If

            ' Starts with no selection so no type is assumed; it stays DBNull in F12 unless chosen
            ' or set by PrencheTela.
            TipoComboBox.SelectedIndex = -1

            dtRegistro = New DataTable
            _oComando.CommandText = StringConexao.UnidadesFederecao()
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "UF") AndAlso dtRegistro.Rows.Count > 0 Then
                With UfComboBox
                    .DataSource = dtRegistro
                    .DisplayMember = "DSC_UF"
                    .ValueMember = "UF"
                End With
            End If

            ' Same rule for the state: no value until one is chosen or loaded from the record.
            UfComboBox.SelectedIndex = -1

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks name, DDD and phone in that order, trimmed; the first empty one shows its message,
    ''' gets focus and makes the result False. Example: a name of "   " trims to empty and fails
    ''' before the DDD is looked at.
    ''' </summary>
    Private Function VerificaCampos() As Boolean
        Try
            If Trim(NomeTextBox.Text) = String.Empty Then
                VerificaCampos = False
                MessageBox.Show(Me, "Informe o Nome do Cliente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                NomeTextBox.Select()
                Exit Function
            ElseIf Trim(DDDTextBox.Text) = String.Empty Then
                VerificaCampos = False
                MessageBox.Show(Me, "Necessário Informar DDD .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                DDDTextBox.Select()
                Exit Function
            ElseIf Trim(FoneTextBox.Text) = String.Empty Then
                VerificaCampos = False
                MessageBox.Show(Me, "Informe o Telefone .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                FoneTextBox.Select()
                Exit Function
            End If

            VerificaCampos = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            VerificaCampos = False
        End Try
    End Function

    ''' <summary>
    ''' Enter moves focus along a fixed path: Nome, Endereço, Bairro, Nro, Cidade, Cep, UF,
    ''' Documento, DDD, Fone, Tipo and then the F12 button.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NomeTextBox.KeyDown, _
                                                                                                                    EnderecoTextBox.KeyDown, _
                                                                                                                    NroTextBox.KeyDown, _
                                                                                                                    CepTextBox.KeyDown, _
                                                                                                                    TipoComboBox.KeyDown, _
                                                                                                                    UfComboBox.KeyDown, _
                                                                                                                    CidadeTextBox.KeyDown, _
                                                                                                                    DDDTextBox.KeyDown, _
                                                                                                                    BairroTextBox.KeyDown, _
                                                                                                                    FoneTextBox.KeyDown, _
                                                                                                                    DocumentoTextBox.KeyDown

        Try
            If e.KeyValue = 13 Then
                ' Controls are matched by their upper-cased Name, so renaming a control drops it
                ' from the path without any error.
                Select Case sender.name.ToString.ToUpper
                    Case "BAIRROTEXTBOX"
                        NroTextBox.Select()
                    Case "CEPTEXTBOX"
                        UfComboBox.Select()
                    Case "CIDADETEXTBOX"
                        CepTextBox.Select()
                    Case "DDDTEXTBOX"
                        FoneTextBox.Select()
                    Case "DOCUMENTOTEXTBOX"
                        DDDTextBox.Select()
                    Case "ENDERECOTEXTBOX"
                        BairroTextBox.Select()
                    Case "FONETEXTBOX"
                        TipoComboBox.Select()
                    Case "NOMETEXTBOX"
                        EnderecoTextBox.Select()
                    Case "NROTEXTBOX"
                        CidadeTextBox.Select()
                    Case "TIPOCOMBOBOX"
                        F12Button.Select()
                    Case "UFCOMBOBOX"
                        DocumentoTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lets F9 and F12 pressed on the form run the same handlers as the buttons.
    ''' </summary>
    Private Sub FormDados_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDados_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Restricts DDD, CEP and phone to digits. Enter is marked handled so it adds no character
    ''' while Enter_KeyDown moves focus, and other control characters such as Backspace still get
    ''' through. Example: "5" is accepted, "a" is blocked.
    ''' </summary>
    Private Sub Numero_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DDDTextBox.KeyPress, _
                                                                                                                          CepTextBox.KeyPress, _
                                                                                                                          FoneTextBox.KeyPress
        Try
            If AscW(e.KeyChar) = 13 Then
                e.Handled = True
            Else
                If Not Char.IsDigit(e.KeyChar) Then
                    If Not Char.IsControl(e.KeyChar) Then
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Numero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
