' Collects the card payment details for a sale of amount _dValor and returns them to the caller in
' the public _dtCartao table. On load it fills the card list from the local base, restricted to
' the codes in ONLINE.INI when that key is set. F12, or Enter through the fields, validates the
' input, looks up the chosen card's fee, day offset and transaction type, and writes one row. F9
' closes with an empty table. The caller must set _dValor before the form loads, and F12 uses
' _sTerminal when it reads the authorization setting.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports System.Windows.Forms
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports System.Math
Imports Almevik.ProEnumeracoes

Public Class FormCartao
    Dim _oComando As New GenericCommand
    Dim _oAdo As New GenericSql
    Dim _oData As New Data

    ''' <summary>
    ''' Result of the form: after a confirm it holds 13 columns and one row; after a cancel, or when
    ''' no cards are found, it is a new table with no columns.
    ''' </summary>
    Public _dtCartao As New DataTable
    ''' <summary>
    ''' Sale amount, which load formats into ValorLabel; the fee is worked out from that label.
    ''' </summary>
    Public _dValor As Decimal
    ''' <summary>
    ''' Terminal passed to Configuracao, so the authorization setting is read per computer.
    ''' </summary>
    Public _sTerminal As String

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try


            ' The table is replaced rather than cleared, so the caller gets no columns and no
            ' rows, unlike the confirmed shape.
            _dtCartao = New DataTable
            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sAutorizacao As String = String.Empty,
            sDtCartao As String = String.Empty,
            sCpf As String = String.Empty,
            dtCart As New DataTable,
            dTaxa As Decimal = 0,
            iDiaPrc As Integer = 0,
            iTransacao As Integer = 0

        Try
            ' These are the defaults kept when the card row is missing or a field does not apply:
            ' transaction 1, and an authorization number required.
            iTransacao = 1
            sAutorizacao = "S"

            ' Configuracao may replace sAutorizacao with the stored setting; any value other than
            ' "S" lets the sale go through without an authorization number.
            Configuracao(Me, "CHECK-OUT", "VENDA CARTAO COM AUTORIZACAO", sAutorizacao, ConfiguracaoEnum.Computador, _sTerminal, sCodLoja, Auxiliar.TipoConexao.Local, "RW")

            If Trim(ParcelaTextBox.Text) = String.Empty Then
                ParcelaTextBox.Text = "1"
            End If

            If Trim(AutorizacaoTextBox.Text) = String.Empty AndAlso sAutorizacao = "S" Then
                AutorizacaoTextBox.Select()
                AutorizacaoTextBox.SelectAll()

                AutorizaLabel.ForeColor = Color.Red

                MessageBox.Show(Me, "Informe o Número de Autorização !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' The card date defaults to the billing date and is used when the card has no positive
            ' day count.
            sDtCartao = _oData.DToST(CType(drEmpresa("DTA_FATURAMENTO"), Date), False)

            ' Only the selected card is read; if the read fails or returns no rows, the defaults
            ' above stay and the row is still written.
            _oComando.CommandText = ComandoClass.SelectCartao(CartaoComboBox.SelectedValue.ToString, 0)
            If _oAdo.GenericReadSql(dtCart, _oComando, "TB_CARTAO", Nothing, True) Then
                If dtCart.Rows.Count > 0 Then
                    iDiaPrc = dtCart.Rows(0)("NRO_DIAPRC")

                    ' IDE_TRANSACAO overrides the default 1 only when it holds an integer.
                    If objAUX.TestNumeroInt(dtCart.Rows(0)("IDE_TRANSACAO").ToString) Then
                        iTransacao = dtCart.Rows(0)("IDE_TRANSACAO")
                    End If

                    ' The fee is the label amount times the percentage over 100, so 200.00 at 2.5
                    ' gives 5.00, stored as VLR_DESCONTO.
                    If dtCart.Rows(0)("PER_TAXA_FINANCEIRA") > 0 Then
                        dTaxa = Convert.ToDecimal(ValorLabel.Text.Trim) * dtCart.Rows(0)("PER_TAXA_FINANCEIRA") / 100
                    End If

                    ' A positive day count moves the card date that many days past the billing
                    ' date.
                    If dtCart.Rows(0)("NRO_DIAS") > 0 Then
                        sDtCartao = _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO").AddDays(dtCart.Rows(0)("NRO_DIAS"))))
                    End If

                    sCpf = dtCart.Rows(0)("NRO_CGCPF").ToString.Trim
                End If
            End If

            ' The table is rebuilt only after validation passes, so an early exit leaves _dtCartao
            ' as it was; Columns.Add with only a name makes String columns, so numbers are stored
            ' as text.
            DesenhaDataTable()

            ' Values go in by position and must follow the column order in DesenhaDataTable;
            ' COD_ADMINISTRADOR is left empty.
            _dtCartao.Rows.Add(CartaoComboBox.SelectedValue.ToString,
                               CartaoComboBox.Text,
                               Trim(CartaoTextBox.Text),
                               Trim(ParcelaTextBox.Text),
                               sDtCartao,
                               Trim(AutorizacaoTextBox.Text),
                               Convert.ToDecimal(ValorLabel.Text.Trim),
                               dTaxa,
                               iDiaPrc,
                               iTransacao,
                               sCpf,
                               String.Empty,
                               NSUTextBox.Text.Trim)

            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a fresh result table whose columns F12Button_Click fills by position; any earlier
    ''' row is discarded.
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
                .Columns.Add("NRO_NSU")
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DesenhaDataTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCartao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable,
            sListaCartao As String = New String(String.Empty),
            sConfArquivo As String = New String(String.Empty)

        Try
            ' Without a local connection the form closes through the cancel path, so _dtCartao
            ' ends with no columns.
            If Not FuncoesClass.ConectarLocal(_oComando) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                F9Button_Click(sender, New System.EventArgs)
                Exit Sub
            End If

            ' Reads the CHECKOUT/CARTAO key of ONLINE.INI in the current directory into
            ' sConfArquivo.
            objINI.VarIni("CHECKOUT", "CARTAO", sConfArquivo, CurDir() & "\ONLINE.INI", "RW")

            Dim iLinha As Integer
            ' Card codes from ONLINE.INI are separated by ";". Each goes as a parameter, whose
            ' names are joined with commas, e.g. 10 and 20 give @CARTAO1,@CARTAO2.
            If sConfArquivo <> String.Empty Then
                objAUX.AjeitaPath(sConfArquivo, ";")
                For iLinha = 1 To objSTR.Occurs(sConfArquivo, ";")
                    If sListaCartao <> String.Empty Then
                        sListaCartao = sListaCartao & ","
                    End If
                    sListaCartao = sListaCartao & "@CARTAO" & iLinha
                    _oComando.Parameters.AddWithValue("@CARTAO" & iLinha, objSTR.RetString(sConfArquivo, ";", iLinha))

                Next
                ' The configured list limits which cards are offered; both queries also receive
                ' _dValor.
                _oComando.CommandText = ComandoClass.SelectCartaoConfig(sListaCartao, _dValor)


            Else
                _oComando.CommandText = ComandoClass.SelectCartao(String.Empty, _dValor)
            End If

            ' The combo shows DSC_BANCO and yields COD_BANCO, which confirm then passes on as the
            ' card code.
            If _oAdo.GenericReadSql(dt, _oComando, "TB_BANCO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                With CartaoComboBox
                    .DataSource = dt
                    .DisplayMember = "DSC_BANCO"
                    .ValueMember = "COD_BANCO"
                End With
            Else
                ' A failed read or an empty list closes the form with an empty result.
                MessageBox.Show(Me, "Não Há Cartãos Cadastrados .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                _dtCartao = New DataTable

                Sair()
                Exit Sub
            End If

            ' Resets installments to 1 and shows the amount with iCasasVlr decimals.
            ParcelaTextBox.Text = "1"
            ValorLabel.Text = objAUX.FormatDec(_dValor, iCasasVlr, True)


            CartaoComboBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Both closing paths go through here, after _dtCartao has been set.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus in a fixed order: card list, NSU, authorization, installments, card
    ''' number, then the F12 button.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles CartaoComboBox.KeyDown, ParcelaTextBox.KeyDown, NSUTextBox.KeyDown, AutorizacaoTextBox.KeyDown, CartaoTextBox.KeyDown
        Try
            If e.KeyValue = 13 Then
                ' Matching is on the upper-cased control name; any other name is ignored.
                Select Case sender.name.ToString.ToUpper
                    Case "AUTORIZACAOTEXTBOX"
                        ParcelaTextBox.Select()

                    Case "CARTAOCOMBOBOX"
                        NSUTextBox.Select()

                    Case "CARTAOTEXTBOX"
                        F12Button.Select()

                    Case "PARCELATEXTBOX"
                        CartaoTextBox.Select()

                    Case "NSUTEXTBOX"
                        AutorizacaoTextBox.Select()

                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 120 and 123 are Keys.F9 and Keys.F12, so these keys run the same handlers as the buttons.
    ''' </summary>
    Private Sub FormCartao_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case 120
                    F9Button_Click(sender, New System.EventArgs)

                Case 123
                    F12Button_Click(sender, New System.EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Numero_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ParcelaTextBox.KeyPress, CartaoTextBox.KeyPress, AutorizacaoTextBox.KeyPress, NSUTextBox.KeyPress
        Try
            ' Typing clears the focus highlight.
            If sender.BackColor = Color.CornflowerBlue Then
                sender.BackColor = Color.White
            End If

            If sender.name <> "NSUTextBox" AndAlso sender.name <> "AutorizacaoTextBox" Then
                'FAZ A VERIFICACAO SE A DIGITACAO É UM NUMERO.
                'SÓ VAI CONTINUAR A DIGITAÇÃO SE FOR UM NUMERO.
                'CASO CONTRARIO SERA ANULADA A TECLA DIGITADA.
                If (Not Char.IsDigit(e.KeyChar) And Not Convert.ToInt32(e.KeyChar) = 8) And Not Convert.ToInt32(e.KeyChar) = 46 Then
                    ' Besides digits, key 8 (backspace) and key 46 (a period) are let through.
                    e.Handled = True
                End If
            ElseIf sender.name = "NSUTextBox" OrElse sender.name = "AutorizacaoTextBox" Then
                ' NSU and authorization accept any character, but letters are upper-cased, so
                ' "ab1" becomes "AB1".
                If Char.IsLetter(e.KeyChar) Then
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Numero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Highlights the focused field; errors are ignored.
    ''' </summary>
    Private Sub Campos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParcelaTextBox.GotFocus, CartaoTextBox.GotFocus, AutorizacaoTextBox.GotFocus, NSUTextBox.GotFocus
        Try
            If sender.BackColor <> Color.CornflowerBlue Then
                sender.BackColor = Color.CornflowerBlue
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores white when the field loses focus; errors are ignored.
    ''' </summary>
    Private Sub Campos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParcelaTextBox.LostFocus, CartaoTextBox.LostFocus, AutorizacaoTextBox.LostFocus, NSUTextBox.LostFocus
        Try
            If sender.BackColor = Color.CornflowerBlue Then
                sender.BackColor = Color.White
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
