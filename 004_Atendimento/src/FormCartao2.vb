' A card-payment dialog. On load it connects to the local base and fills the card combo from a
' query, restricted by a semicolon list from ONLINE.INI when one is set. It also presets the
' installments, the billing date and the amount taken from _dValor. F12 checks the authorization
' and the date, reads the chosen card's settings and writes one row into _dtCartao before closing.
' F9 and the no-cards path close with _dtCartao empty. _dValor must be set before the form loads
' and _sTerminal before F12 is pressed.
Imports Almevik
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Auxiliares.Data

Public Class FormCartao2
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oData As New Auxiliares.Data

    ''' <summary>
    ''' Result of the dialog: a table with no columns on cancel, or exactly one row in the column
    ''' order built by DesenhaDataTable after a confirmed entry.
    ''' </summary>
    Public _dtCartao As New DataTable
    ''' <summary>
    ''' Amount passed to the card queries on load and shown in ValorLabel; F12 converts the
    ''' formatted label text back to a decimal, so the stored value is the rounded, displayed one.
    ''' </summary>
    Public _dValor As Decimal
    Public _sTerminal As String

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' A fresh empty table replaces any earlier result, so cancelling never leaves a row
            ' behind.
            _dtCartao = New DataTable
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim sVendaAutorizacao As String = String.Empty
        Dim sNRO_DataVenda As String = String.Empty
        Dim sNRO_CGCCPF_Cliente As String = String.Empty
        Dim dtResultado As New DataTable
        Dim dVlrTaxa As Decimal = 0
        Dim iNRO_DiaPrc As Integer = 0
        Dim iTran As Integer = 0
        Dim dtIDE_Movimento As New DataTable

        Dim NRO_DataVenda As Date = Date.MinValue

        Try

            ' Transaction id defaults to 1 and is replaced only when the card row holds an integer
            ' IDE_TRANSACAO.
            iTran = 1

            ' "S" is the default handed to the configuration read; authorization is required below
            ' only when the value is still "S" after that call.
            sVendaAutorizacao = "S"
            ProPublicas.Configuracao(Me, "CHECK-OUT", "VENDA CARTAO COM AUTORIZACAO", sVendaAutorizacao, 2, _sTerminal, ProPublicas.sCodLoja, TipoConexao.Local, "RW")

            ' An empty installment field is treated as a single installment.
            If Trim(ParcelaTextBox.Text) = String.Empty Then ParcelaTextBox.Text = "1"

            If Trim(AutorizacaoTextBox.Text) = String.Empty AndAlso sVendaAutorizacao = "S" Then
                AutorizacaoTextBox.Select()
                AutorizacaoTextBox.SelectAll()
                AutorizaLabel.ForeColor = Color.Red
                MessageBox.Show(Me, "Informe O Número de Autorização!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            NRO_DataVenda = _oData.CToDT(DataMaskedTextBox.Text)
            ' Dates that fail the check or fall before the company's billing date are rejected,
            ' and the field is reset to the billing date.
            If Not objAUX.TestData(NRO_DataVenda) OrElse NRO_DataVenda < _oData.DToDT(drEmpresa("DTA_FATURAMENTO")) Then
                MessageBox.Show(Me, "Data Inválida .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                DataMaskedTextBox.Text = _oData.DToC(drEmpresa("DTA_FATURAMENTO"))
                DataMaskedTextBox.Select()
                Exit Sub
            End If
            sNRO_DataVenda = _oData.CToS(DataMaskedTextBox.Text)

            ' Unlike Load, which passes _dValor, this lookup passes 0 and reads only the selected
            ' card's settings.
            _oComando.CommandText = ComandoClass.SelectCartao(CartaoComboBox.SelectedValue.ToString, 0)
            ' With no matching row, the defaults remain: fee 0, processing days 0, transaction 1,
            ' empty CPF/CNPJ and the typed date.
            If _oAdo.GenericReadSql(dtIDE_Movimento, _oComando, "TB_CARTAO", Nothing, True) AndAlso dtIDE_Movimento.Rows.Count > 0 Then
                iNRO_DiaPrc = dtIDE_Movimento.Rows(0)("NRO_DIAPRC")

                If objAUX.TestNumeroInt(dtIDE_Movimento.Rows(0)("IDE_TRANSACAO").ToString) Then
                    iTran = dtIDE_Movimento.Rows(0)("IDE_TRANSACAO")
                End If

                ' Fee is the displayed amount times the percentage over 100, for example 100.00 at
                ' 2.5 gives 2.50, stored in VLR_DESCONTO.
                If dtIDE_Movimento.Rows(0)("PER_TAXA_FINANCEIRA") > 0 Then dVlrTaxa = ((Convert.ToDecimal(ValorLabel.Text.Trim)) * dtIDE_Movimento.Rows(0)("PER_TAXA_FINANCEIRA")) / 100
                ' When NRO_DIAS is positive, the stored date becomes the billing date plus that
                ' many days, and the typed date is only validated, not kept.
                If dtIDE_Movimento.Rows(0)("NRO_DIAS") > 0 Then sNRO_DataVenda = _oData.DToS(drEmpresa("DTA_FATURAMENTO").AddDays(dtIDE_Movimento.Rows(0)("NRO_DIAS")))

                sNRO_CGCCPF_Cliente = dtIDE_Movimento.Rows(0)("NRO_CGCPF").ToString.Trim
            End If

            ' The table is rebuilt on each confirmation, so it never holds more than one row.
            DesenhaDataTable()

            ' Values must follow the column order of DesenhaDataTable; COD_ADMINISTRADOR is left
            ' empty.
            _dtCartao.Rows.Add(New Object() {CartaoComboBox.SelectedValue.ToString, CartaoComboBox.Text, Trim(CartaoTextBox.Text), _
                                             Trim(ParcelaTextBox.Text), sNRO_DataVenda, _
                                             Trim(AutorizacaoTextBox.Text), Convert.ToDecimal(ValorLabel.Text.Trim), _
                                             dVlrTaxa, iNRO_DiaPrc, iTran, sNRO_CGCCPF_Cliente, String.Empty})

            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Columns are added without a type, so every value in the result table is held as a string.
    ''' </summary>
    Private Sub DesenhaDataTable()
        Try
            _dtCartao = New DataTable
            With _dtCartao
                .Columns.Add("COD_CARTAO")
                .Columns.Add("DSC_CARTAO")
                .Columns.Add("NRO_CARTAO")
                .Columns.Add("QTD_PARCELA")
                .Columns.Add("DTA_CARTAO")
                .Columns.Add("NRO_AUTORIZA")
                .Columns.Add("VLR_CARTAO")
                .Columns.Add("VLR_DESCONTO")
                .Columns.Add("NRO_DIAPRC")
                .Columns.Add("IDE_TRANSACAO")
                .Columns.Add("NRO_CGCPF")
                .Columns.Add("COD_ADMINISTRADOR")
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DesenhaDataTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCartao_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtCartao As New DataTable
        Dim sWhere As String = New String(CType(String.Empty, Char()))
        Dim sInibindo As String = String.Empty
        Try

            ' A failed local connection behaves like F9: an empty result and the dialog closes.
            If Not FuncoesClass.ConectarLocal(_oComando) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Call F9Button_Click(sender, New System.EventArgs)
                Exit Sub
            End If

            ' The CARTAO key of the CHECKOUT section, in ONLINE.INI under the current directory,
            ' may list card codes separated by semicolons.
            objINI.VarIni("CHECKOUT", "CARTAO", sInibindo, CurDir() & "\ONLINE.INI", "RW")
            If sInibindo <> String.Empty Then
                objAUX.AjeitaPath(sInibindo, ";")
                ' Each item goes as a parameter, whose names are joined with commas, so two items give @CARTAO1,@CARTAO2.
                For i As Integer = 1 To objSTR.Occurs(sInibindo, ";")
                    If sWhere <> String.Empty Then sWhere = sWhere & ","
                    sWhere = sWhere & "@CARTAO" & i
                    ' Each parameter receives the i-th item of the list; the item count is the
                    ' number of ";" separators found.
                    _oComando.Parameters.AddWithValue("@CARTAO" & i, objSTR.RetString(sInibindo, ";", i))
                Next
                _oComando.CommandText = ComandoClass.SelectCartaoConfig(sWhere, _dValor)
            Else
                _oComando.CommandText = ComandoClass.SelectCartao(String.Empty, _dValor)
            End If

            ' The combo shows DSC_BANCO and keeps COD_BANCO as its value, which F12 then uses as
            ' the card code.
            If _oAdo.GenericReadSql(dtCartao, _oComando, "TB_BANCO", Nothing, True) AndAlso dtCartao.Rows.Count > 0 Then
                With CartaoComboBox
                    .DataSource = dtCartao
                    .DisplayMember = "DSC_BANCO"
                    .ValueMember = "COD_BANCO"
                End With
            Else
                ' Without any card to choose, the dialog closes at once with an empty result.
                MessageBox.Show(Me, "Não Há Cartãos Cadastrados .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                _dtCartao = New DataTable
                Sair()
                Exit Sub
            End If

            ParcelaTextBox.Text = "1"
            DataMaskedTextBox.Text = _oData.DToC(drEmpresa("DTA_FATURAMENTO"))
            ' The amount is formatted with the configured number of value decimals; F12 later
            ' reads this text back.
            ValorLabel.Text = objAUX.FormatDec(_dValor, ProPublicas.iCasasVlr, True)

            CartaoComboBox.Select()


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Every exit path goes through here, and the caller sees whatever _dtCartao holds at that
    ''' moment.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Enter_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CartaoComboBox.KeyDown, ParcelaTextBox.KeyDown, CartaoTextBox.KeyDown, AutorizacaoTextBox.KeyDown, DataMaskedTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Routing goes by control name in upper case, so renaming a control silently drops
                ' it from the Enter chain.
                Select Case sender.name.ToString.ToUpper
                    Case "CARTAOCOMBOBOX"
                        CartaoTextBox.Select()
                    Case "CARTAOTEXTBOX"
                        ParcelaTextBox.Select()
                    Case "PARCELATEXTBOX"
                        DataMaskedTextBox.Select()
                    Case "DATAMASKEDTEXTBOX"
                        AutorizacaoTextBox.Select()
                    Case "AUTORIZACAOTEXTBOX"
                        F12Button.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCartao_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F9 cancels and F12 confirms, the same as clicking the buttons.
            Select Case e.KeyValue
                Case Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Numero_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AutorizacaoTextBox.KeyPress, CartaoTextBox.KeyPress, ParcelaTextBox.KeyPress
        Try
            ' Card number and installment boxes accept only digits, backspace (8) and the period
            ' (46); the authorization box accepts anything but turns letters into upper case.
            If sender.name <> "AutorizacaoTextBox" Then
                If Not Char.IsDigit(e.KeyChar) And Convert.ToInt32(e.KeyChar) <> 8 And Convert.ToInt32(e.KeyChar) <> 46 Then
                    e.Handled = True
                End If
            Else
                If sender.name = "AutorizacaoTextBox" Then
                    If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Numero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DataMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataMaskedTextBox.Validated
        Try
            If Not objAUX.TestData(DataMaskedTextBox.Text.Trim) Then
                MessageBox.Show(Me, "Informe uma Data Válida .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Select is posted with BeginInvoke so that it runs after the Validated handling
                ' ends, bringing focus back to the date field.
                BeginInvoke(New MethodInvoker(AddressOf DataMaskedTextBox.Select))
                DataMaskedTextBox.SelectAll()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataMaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
