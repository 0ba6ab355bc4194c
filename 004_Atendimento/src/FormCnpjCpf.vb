''' <summary>
''' Collects an optional CPF/CNPJ and customer data for a receipt, then hands the result back
''' through _drCgCpf. The caller may preset _drCgCpf or _drCliente before showing the form, and Load
''' turns whichever is set into the screen contents. When focus leaves the document box, or F12 is
''' pressed, VerificaCnpjCpf validates the document and looks up the customer in the local database.
''' GravarDados then copies the screen into a new row in _drCgCpf. The form can only close through
''' the F9/Esc or F12 paths, because FormClosing cancels unless _bPodeSair has just been set.
''' </summary>
Public Class FormCnpjCpf

#Region "Declarações"
    ''' <summary>
    ''' Runs read queries through _oComando, which Load connects to the local database before any
    ''' query is issued.
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Closing gate: only the F9 and F12 paths set it True, right before Sair; FormClosing cancels
    ''' the close otherwise and resets it to False, so each close needs a fresh True.
    ''' </summary>
    Private _bPodeSair As Boolean
    ''' <summary>
    ''' Result row read after the form closes; Nothing means the receipt goes out without a document
    ''' (F9 path). GravarDados always points it at the only row of a new 12-column table.
    ''' </summary>
    Public _drCgCpf As DataRow
    ''' <summary>
    ''' Optional source row, used at load only when _drCgCpf is Nothing; it must carry every column
    ''' name GravarDados reads, or GravarDados shows the error and leaves _drCgCpf unchanged.
    ''' </summary>
    Public _drCliente As DataRow
    ''' <summary>
    ''' CEP and municipality code have no control on screen; they travel from the loaded row into
    ''' GravarDados. GravarDados calls Trim on both, so LimpaTela setting them to "" in Load keeps
    ''' them from being Nothing.
    ''' </summary>
    Private _sNRO_CEP As String
    Private _sCOD_MUNICIPIO As String
#End Region

#Region "Eventos Componentes Tela"

    ''' <summary>
    ''' Closes with no document; confirmation is asked only when something is typed, and answering
    ''' No keeps the form open.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If Trim(CnpjCpfTextBox.Text) <> String.Empty Then
                If MessageBox.Show(Me, "Confirma Cupom SEM CPF/CNPJ ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return
                End If
            End If

            ' _bPodeSair must be True before Sair, otherwise FormClosing cancels the close.
            _bPodeSair = True
            _drCgCpf = Nothing
            CnpjCpfTextBox.Text = String.Empty
            Call Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' A False from VerificaCnpjCpf keeps the form open. An empty box passes as True, so _drCgCpf
    ''' becomes a row whose CNPJ_CPF is "". GravarDados runs again here so field edits made after
    ''' the lookup are kept.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If VerificaCnpjCpf() Then
                Call GravarDados(Nothing)
                _bPodeSair = True
                Call Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Removes ".", "-" and "/" and trims, e.g. "12.345.678/0001-90" gives "12345678000190"; null
    ''' or empty input gives "".
    ''' </summary>
    Private Function CnpjCpfSemMarcara(ByVal sDados As String) As String
        Try
            CnpjCpfSemMarcara = ""

            If Not String.IsNullOrEmpty(sDados) Then

                CnpjCpfSemMarcara = Trim(sDados.Replace(".", "").Replace("-", "").Replace("/", ""))

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnpjCpfSemMarcara", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function


    Private Sub FormCnpjCpf_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not _bPodeSair Then
                e.Cancel = True
            End If
            ' Resetting here means a later close attempt, including one after the form is shown
            ' again, needs an explicit exit path.
            _bPodeSair = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCnpjCpf_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormCnpjCpf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As DataTable
        Dim sTesta As Boolean = False
        dt = New DataTable

        Try
            _bPodeSair = False

            ' Without a local connection the form falls back to the F9 path, which clears _drCgCpf
            ' and closes; its confirmation appears only if the box already holds text.
            If Not FuncoesClass.ConectarLocal(_oComando) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Call F9Button_Click(sender, New System.EventArgs)
                Return
            End If

            ' Also initialises the two hidden strings to "" before anything can reach GravarDados.
            Call LimpaTela()

            _oComando.CommandText = Almevik.StringConexao.UnidadesFederecao()
            If _oAdo.GenericReadSql(dt, _oComando, "UF", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    With UfComboBox
                        For L As Integer = 0 To dt.Rows.Count - 1
                            UfComboBox.Items.Add(dt.Rows(L)("UF").ToString().Trim())
                        Next
                    End With
                End If
            End If

            ' A blank entry is added after the loaded UFs and selected, so "no UF" stays
            ' selectable even when the query fails or returns no rows.
            UfComboBox.Items.Add(String.Empty)
            UfComboBox.SelectedItem = String.Empty

            ' Number, district, city, UF and e-mail follow the enabled state of EnderecoTextBox,
            ' so that one control switches the whole address block; NomeTextBox keeps its own
            ' state.
            sTesta = EnderecoTextBox.Enabled

            NumTextBox.Enabled = sTesta
            BairroTextBox.Enabled = sTesta
            CidadeTextBox.Enabled = sTesta
            UfComboBox.Enabled = sTesta
            EMailTextBox.Enabled = sTesta

            ' A preset _drCgCpf wins over _drCliente. _drCliente is first normalised into a new
            ' row (mask removed, e-mail extracted from NOME_CONTATO), and then shown by
            ' PreencheTela.
            If _drCgCpf Is Nothing AndAlso _drCliente IsNot Nothing Then
                GravarDados(_drCliente)
            End If

            If _drCgCpf IsNot Nothing Then
                Call PreencheTela(_drCgCpf)
            End If
            CnpjCpfTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCnpjCpf_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new table on every call, so _drCgCpf never refers to the caller's _drCliente row.
    ''' NRO_DDD and NRO_TELEFONE are always empty, and NOME_CONTATO carries the e-mail text. With
    ''' Nothing as the source, the values come from the screen controls.
    ''' </summary>
    Private Sub GravarDados(ByVal drDadosOrigem As DataRow)
        'CNPJ_CPF "CNPJ_CPF"
        '"NOME_FANTASIA"
        '"NOME_LOGRADOURO"
        '"NRO_IMOVEL"
        '"BAIRRO"
        '"MUNICIPIO"
        '"UF"
        '"NRO_DDD"
        '"NRO_TELEFONE"
        '"NOME_CONTATO"
        '"NRO_CEP"
        '"COD_MUNICIPIO"

        Dim dtCpfCnpj As DataTable

        Try
            dtCpfCnpj = New DataTable
            With dtCpfCnpj.Columns
                .Add("CNPJ_CPF")
                .Add("NOME_FANTASIA")
                .Add("NOME_LOGRADOURO")
                .Add("NRO_IMOVEL")
                .Add("BAIRRO")
                .Add("MUNICIPIO")
                .Add("UF")
                .Add("NRO_DDD")
                .Add("NRO_TELEFONE")
                .Add("NOME_CONTATO")
                .Add("NRO_CEP")
                .Add("COD_MUNICIPIO")
            End With

            If drDadosOrigem Is Nothing Then

                dtCpfCnpj.Rows.Add(New Object() {CnpjCpfSemMarcara(CnpjCpfTextBox.Text), Trim(NomeTextBox.Text), Trim(EnderecoTextBox.Text),
                    Trim(NumTextBox.Text), Trim(BairroTextBox.Text), Trim(CidadeTextBox.Text), Trim(UfComboBox.Text), Trim(String.Empty), Trim(String.Empty), SomenteEmail(EMailTextBox.Text), _sNRO_CEP.Trim(), _sCOD_MUNICIPIO.Trim()})

            Else
                With drDadosOrigem
                    ' If the source row's table has no rows, nothing is added and _drCgCpf keeps
                    ' its previous value.
                    If drDadosOrigem.Table.Rows.Count > 0 Then
                        dtCpfCnpj.Rows.Add(New Object() {CnpjCpfSemMarcara(.Item("CNPJ_CPF").ToString()), Trim(.Item("NOME_FANTASIA").ToString()),
                                                           Trim(.Item("NOME_LOGRADOURO").ToString()), Trim(.Item("NRO_IMOVEL").ToString()),
                                                           Trim(.Item("BAIRRO").ToString()), Trim(.Item("MUNICIPIO").ToString()),
                                                           Trim(.Item("UF").ToString()), Trim(String.Empty), Trim(String.Empty), SomenteEmail(.Item("NOME_CONTATO").ToString()), .Item("NRO_CEP").ToString().Trim(), .Item("COD_MUNICIPIO").ToString().Trim()
                                                          })
                    End If
                End With
            End If

            ' _drCgCpf is replaced only when a row was actually built.
            If dtCpfCnpj.Rows.Count > 0 Then
                _drCgCpf = dtCpfCnpj.Rows(0)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GravarDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Clears everything except CnpjCpfTextBox, so the typed document survives the clear that
    ''' VerificaCnpjCpf does before filling in a found customer.
    ''' </summary>
    Private Sub LimpaTela()
        Try

            NomeTextBox.Text = String.Empty
            EnderecoTextBox.Text = String.Empty
            NumTextBox.Text = String.Empty
            BairroTextBox.Text = String.Empty
            CidadeTextBox.Text = String.Empty
            UfComboBox.SelectedItem = String.Empty
            EMailTextBox.Text = String.Empty
            _sNRO_CEP = ""
            _sCOD_MUNICIPIO = ""

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub PreencheTela(ByVal drCpfCnpj As DataRow)
        Try
            With drCpfCnpj
                ' The stored value is unmasked; FormatCnpjCpf re-applies the display mask after
                ' any leftover mask characters are stripped.
                CnpjCpfTextBox.Text = Auxiliares.Publicas.objSTR.FormatCnpjCpf(CnpjCpfSemMarcara(.Item("CNPJ_CPF").ToString()))
                NomeTextBox.Text = .Item("NOME_FANTASIA").ToString()
                EnderecoTextBox.Text = .Item("NOME_LOGRADOURO").ToString()
                NumTextBox.Text = .Item("NRO_IMOVEL").ToString()
                BairroTextBox.Text = .Item("BAIRRO").ToString()
                CidadeTextBox.Text = .Item("MUNICIPIO").ToString()
                UfComboBox.SelectedItem = .Item("UF").ToString()
                EMailTextBox.Text = SomenteEmail(.Item("NOME_CONTATO").ToString())
                _sNRO_CEP = .Item("NRO_CEP").ToString()
                _sCOD_MUNICIPIO = .Item("COD_MUNICIPIO").ToString()
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the text after the first "/", then the text after the first "\" in what remains, and
    ''' trims. For example, "A/B\c@d" becomes "B\c@d" and then "c@d". Null or empty input gives "",
    ''' and the result is not checked to be an address.
    ''' </summary>
    Private Function SomenteEmail(ByVal sDados As String) As String
        Dim iPosicao As Integer
        Try
            SomenteEmail = ""

            If Not String.IsNullOrEmpty(sDados) Then

                SomenteEmail = sDados

                iPosicao = SomenteEmail.IndexOf("/")
                If iPosicao <> (-1) Then
                    SomenteEmail = SomenteEmail.Substring(iPosicao + 1)
                End If

                iPosicao = SomenteEmail.IndexOf("\")
                If iPosicao <> (-1) Then
                    SomenteEmail = SomenteEmail.Substring(iPosicao + 1)
                End If

                SomenteEmail = SomenteEmail.Trim()


            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SomenteEmail", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Returns True for an empty box and for a valid document. On an invalid document it returns
    ''' False and reselects the box, and any exception also gives False.
    ''' </summary>
    Private Function VerificaCnpjCpf() As Boolean
        Dim dt As DataTable

        VerificaCnpjCpf = True

        Try
            dt = New DataTable
            Dim sCnpjCpf As String = CnpjCpfSemMarcara(CnpjCpfTextBox.Text)

            If sCnpjCpf <> String.Empty Then

                If Not (Auxiliares.Publicas.objAUX.ValidCGCPF(sCnpjCpf)) Then

                    VerificaCnpjCpf = False
                    MessageBox.Show(Me, "CPF\CNPJ Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    CnpjCpfTextBox.Select()
                    CnpjCpfTextBox.SelectAll()
                ElseIf Not _drCgCpf Is Nothing AndAlso sCnpjCpf = _drCgCpf("CNPJ_CPF").ToString() Then
                    Return VerificaCnpjCpf

                Else
                    ' não carregado

                    _oComando.CommandText = ComandoClass.SelectClienteCpf(sCnpjCpf)

                    ' When the customer is found, the screen is cleared and refilled from
                    ' TB_CLIENTE, with its NOME column going to the name box. When the customer is
                    ' not found, or the query fails, the typed fields are left as they are.
                    If _oAdo.GenericReadSql(dt, _oComando, "TB_CLIENTE", Nothing, True) Then

                        If dt.Rows.Count > 0 Then

                            'CpfCnpj
                            'NomeFantasia
                            'Endereco
                            'Numero
                            'Bairro
                            'Cidade
                            'UF


                            Call LimpaTela()

                            With dt.Rows(0)
                                NomeTextBox.Text = .Item("NOME").ToString().Trim()
                                EnderecoTextBox.Text = .Item("NOME_LOGRADOURO").ToString().Trim()
                                NumTextBox.Text = .Item("NRO_IMOVEL").ToString().Trim()
                                BairroTextBox.Text = .Item("BAIRRO").ToString().Trim()
                                CidadeTextBox.Text = .Item("MUNICIPIO").ToString().Trim()
                                UfComboBox.SelectedItem = .Item("UF").ToString().Trim()
                                EMailTextBox.Text = SomenteEmail(.Item("NOME_CONTATO").ToString().Trim())
                                _sNRO_CEP = .Item("NRO_CEP").ToString().Trim()
                                _sCOD_MUNICIPIO = .Item("COD_MUNICIPIO").ToString().Trim()
                            End With

                        End If

                    End If
                    ' Runs whether or not a customer was found, so _drCgCpf always matches the new
                    ' document after a lookup, even with blank fields.
                    Call GravarDados(Nothing)

                End If
            End If

        Catch ex As Exception
            VerificaCnpjCpf = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaCnpjCpf", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Close raises FormClosing, which cancels the close unless _bPodeSair was set beforehand.
    ''' </summary>
    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub CnpjCpfTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CnpjCpfTextBox.KeyPress
        Dim sCaracteresProibidos As String = "-/*+,.!@#$%¨&*`´^~:;?|\]}{[><'()"
        Try
            ' Only typed keys pass through this filter; mask characters arriving by paste or from
            ' FormatCnpjCpf are removed by CnpjCpfSemMarcara wherever the text is read.
            If sCaracteresProibidos.IndexOf(e.KeyChar) >= 0 Then e.Handled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnpjCpfTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enter (key value 13) moves focus in a fixed order: document, name, address, number,
    ''' district, city, UF, e-mail, then the F12 button, skipping a disabled name or address box.
    ''' The order is matched on the upper-cased control names, so renaming a control silently drops
    ''' it from the sequence.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CnpjCpfTextBox.KeyDown, NumTextBox.KeyDown, NomeTextBox.KeyDown, EnderecoTextBox.KeyDown, BairroTextBox.KeyDown, CidadeTextBox.KeyDown, UfComboBox.KeyDown, EMailTextBox.KeyDown
        Dim sDocTela As String

        Try
            If e.KeyValue = 13 Then
                sDocTela = sender.name.ToString.ToUpper

                Select Case sDocTela

                    Case "NUMTEXTBOX"
                        BairroTextBox.Select()

                    Case "BAIRROTEXTBOX"
                        CidadeTextBox.Select()

                    Case "CIDADETEXTBOX"
                        UfComboBox.Select()

                    Case "UFCOMBOBOX"
                        EMailTextBox.Select()
                    Case "EMAILTEXTBOX"
                        F12Button.Select()

                    Case "CNPJCPFTEXTBOX"

                        If NomeTextBox.Enabled Then
                            NomeTextBox.Select()
                        ElseIf EnderecoTextBox.Enabled Then
                            EnderecoTextBox.Select()
                        Else
                            F12Button.Select()
                        End If

                    Case "ENDERECOTEXTBOX"
                        NumTextBox.Select()

                    Case "NOMETEXTBOX"
                        If EnderecoTextBox.Enabled Then
                            EnderecoTextBox.Select()
                        Else
                            F12Button.Select()
                        End If

                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCnpjCpf_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' F9 and Esc take the no-document exit and F12 takes the confirm exit, exactly as the
            ' buttons do.
            Select Case e.KeyValue

                Case Keys.F9, Keys.Escape
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs)

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCnpjCpf_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub CnpjCpfTextBox_Validated(sender As Object, e As EventArgs) Handles CnpjCpfTextBox.Validated
        Try
            ' Runs the lookup as focus leaves the box and shows the document formatted only on
            ' success; a rejected document stays as typed, so the user can correct it.
            If VerificaCnpjCpf() Then CnpjCpfTextBox.Text = Auxiliares.Publicas.objSTR.FormatCnpjCpf(CnpjCpfSemMarcara(CnpjCpfTextBox.Text))


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnpjCpfTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region

End Class
