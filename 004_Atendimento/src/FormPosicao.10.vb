Partial Public Class FormPosicao

    ''' <summary>
    ''' The lines of the ECF steps, written to the terminal's log through GravaLog.
    ''' </summary>
    Private _sbLog As New System.Text.StringBuilder

    ''' <summary>
    ''' Reads the till of the user the caller names in _sCaixa, keeps its status for F9 and fills
    ''' the screen; the values show only for a user with function 340.
    ''' </summary>
    Private Sub FormPosicao_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _drCaixa = PegaDadosCaixa()
            If _drCaixa Is Nothing Then Exit Sub

            _sStsInicial = _drCaixa("STS_CAIXA").ToString
            _bFechado = Not (_sStsInicial = "A" OrElse _sStsInicial = "U")
            _bVisualiza = Conexao.Permissao.Autoriza_Modulo_Funcao(340, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection)
            PreencheDadosCaixa(_bVisualiza)
            Parametros(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPosicao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A user with no till leaves at once; a closed till waits for its terminal, an open one for F3.
    ''' </summary>
    Private Sub FormPosicao_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _drCaixa Is Nothing Then
            MessageBox.Show(Me, "Caixa " & _sCaixa & " Não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Sair()
        ElseIf _bFechado Then
            TerminalTextBox.Select()
        Else
            F3Button.Select()
        End If
    End Sub

    ''' <summary>
    ''' Hands the caller the till row as it stands when the screen closes.
    ''' </summary>
    Private Sub FormPosicao_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _drCaixa IsNot Nothing Then _drCaixa = PegaDadosCaixa()
    End Sub

    Private Function PegaDadosCaixa() As DataRow
        Dim dt As New DataTable
        Try
            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.SelectDadosCaixa(_sCaixa, sCodLoja)
            If _oAdo.GenericReadSql(dt, _oComando, "TB_DADOS_CAIXA") AndAlso dt.Rows.Count > 0 Then Return dt.Rows(0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaDadosCaixa", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the terminal's row; its printer code tells whether the terminal drives an ECF.
    ''' </summary>
    Private Function PegaTerminal(ByVal sTerminal As String) As DataRow
        Dim dt As New DataTable
        Try
            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.SelectTerminal(sTerminal, True, sCodLoja)
            If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL") AndAlso dt.Rows.Count > 0 Then
                _bEcf = Not {"", "0", "M", "N"}.Contains(dt.Rows(0)("COD_IMPRESSORA_FISCAL").ToString.Trim)
                Return dt.Rows(0)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens (True) or locks (False) the till's parameters; F4 asks for them while they are locked.
    ''' A closed till keeps its terminal open, so it can be chosen before F12 opens the till.
    ''' </summary>
    Private Sub Parametros(ByVal bEdita As Boolean)
        For Each oControle As Control In New Control() {DinheiroCheckBox, ChequeCheckBox, CartaoCheckBox, CartaoOnCheckBox, OutrosCheckBox, ContaCorrenteCheckBox,
                                                        DescontoMaxTextBox, DescontoCheckBox, VendedorCheckBox, SimQtdRadioButton, NaoQtdRadioButton, SimImpRadioButton, NaoImpRadioButton}
            oControle.Enabled = bEdita
        Next
        TerminalTextBox.Enabled = bEdita OrElse _bFechado
        F4Button.Enabled = Not bEdita
    End Sub

    ''' <summary>
    ''' Warns of the till's deliveries released since it opened and not yet received back.
    ''' </summary>
    Private Sub VerificaEntrega()
        Dim ds As New DataSet
        Try
            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.VerificaEntrega(sCodLoja, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oData.DToS(CDate(_drCaixa("DTA_ABERTURA"))), _oData.DToS(Date.Now))
            If _oAdo.GenericReadSql(ds, _oComando, "TB_VENDAS", Nothing, True) AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                MessageBox.Show(Me, ds.Tables(0).Rows.Count & " Entrega(s) Pendente(s) Neste Caixa !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaEntrega", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Records a movement of the till: its TB_CAIXA row, the till's totals for the payment type and
    ''' what the movement screen left in sSql; then prints the slip on the terminal's printer. The
    ''' closing (bFecha) withdraws; a movement takes its way from FLG_OPERACAO. bImpressao comes back
    ''' True when the movement was recorded and only the slip failed.
    ''' </summary>
    Private Function Sangria(ByVal dt As DataTable, ByVal sMeio As String, ByVal bFecha As Boolean, ByVal dValor As Decimal, ByVal sSql As String,
                             ByRef bImpressao As Boolean, Optional ByRef sErro As String = "") As Boolean
        Dim strCaixa As New Almevik.ClassEstrutura.TB_CAIXA
        Dim strVlrCaixa As New Almevik.ClassEstrutura.TB_DADOS_CAIXA
        Dim sData As String = _oData.DToST(Conexao.Util.PegaData(), False)
        Dim sEspecie As String = CType(CInt(sMeio), MeioPagamento).ToString.ToUpper
        bImpressao = False
        sErro = String.Empty
        Try
            With dt.Rows(0)
                strCaixa.sCOD_LOJA = sCodLoja
                strCaixa.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA").ToString
                strCaixa.sDTA_HRA_VENDA = sData
                strCaixa.sDTA_HRA_MOVCAIXA = sData
                strCaixa.sTIPO_MOVCAIXA = If(bFecha, "S", .Item("FLG_OPERACAO").ToString)
                strCaixa.sDSC_MOVCAIXA = If(bFecha, .Item("DSC_PLANO_CONTAS").ToString, .Item("DSC_MOVCAIXA").ToString)
                strCaixa.sCOD_MEIO_PAGAMENTO = sMeio
                strCaixa.sCOD_RELACIONADO = .Item("COD_RELACIONADO").ToString
                strCaixa.sFLG_RELACIONADO = .Item("FLG_RELACIONADO").ToString
                strCaixa.dVLR_MOVCAIXA = dValor
            End With

            strVlrCaixa.sCOD_LOJA = sCodLoja
            strVlrCaixa.sCOD_USUARIO_SISTEMA = strCaixa.sCOD_CAIXA
            strVlrCaixa.dVLR_SALDO = dValor
            Dim bEntrada As Boolean = strCaixa.sTIPO_MOVCAIXA = "E"
            Select Case CInt(sMeio)
                Case MeioPagamento.Dinheiro : If bEntrada Then strVlrCaixa.dVLR_DINHEIRO_ENTRADA = dValor Else strVlrCaixa.dVLR_DINHEIRO_SAIDA = dValor
                Case MeioPagamento.Cheque : If bEntrada Then strVlrCaixa.dVLR_CHEQUE_ENTRADA = dValor Else strVlrCaixa.dVLR_CHEQUE_SAIDA = dValor
                Case MeioPagamento.Cartao : If bEntrada Then strVlrCaixa.dVLR_CARTAO_ENTRADA = dValor Else strVlrCaixa.dVLR_CARTAO_SAIDA = dValor
                Case MeioPagamento.TEF : If bEntrada Then strVlrCaixa.dVLR_CARTAOON_ENTRADA = dValor Else strVlrCaixa.dVLR_CARTAOON_SAIDA = dValor
                Case MeioPagamento.Outros : If bEntrada Then strVlrCaixa.dVLR_OUTROS_ENTRADA = dValor Else strVlrCaixa.dVLR_OUTROS_SAIDA = dValor
                Case MeioPagamento.Conta_Corrente : If bEntrada Then strVlrCaixa.dVLR_CORRENTE_ENTRADA = dValor Else strVlrCaixa.dVLR_CORRENTE_SAIDA = dValor
                Case MeioPagamento.Convenio : If bEntrada Then strVlrCaixa.dVLR_CONVENIO_ENTRADA = dValor Else strVlrCaixa.dVLR_CONVENIO_SAIDA = dValor
                Case MeioPagamento.Crediario : If bEntrada Then strVlrCaixa.dVLR_CLIENTE_ENTRADA = dValor Else strVlrCaixa.dVLR_CLIENTE_SAIDA = dValor
            End Select

            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.InsertMovimentacaoCaixa(strCaixa) & vbCrLf & ComandoClass.UpdateVlrCaixa(strVlrCaixa, strCaixa.sTIPO_MOVCAIXA) & vbCrLf & sSql
            If Not _oAdo.GenericExecSqlNonQuery(_oComando, , , True) Then Return False

            bImpressao = True
            Select Case _drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim
                Case "0"
                    If _drCaixa("FLG_TIPO_TERMINAL").ToString.ToUpper.Trim = "S" Then
                        bImpressao = Not ImpSangriaSAT(strCaixa, sData, sEspecie)
                    Else
                        bImpressao = Not ImpSangriaNfcE(strCaixa, sEspecie, sData)
                    End If
                Case "M", "N"
                    Imprimir(_drCaixa("COD_USUARIO_SISTEMA").ToString, "** " & If(strCaixa.sTIPO_MOVCAIXA = "E", "ENTRADA", "SAIDA") & " **" & vbCrLf &
                             "Especie    : " & sEspecie & vbCrLf & "Valor      : " & objAUX.FormatDec(dValor, iCasasVlr, True) & vbCrLf &
                             "Data/Hora  : " & sData & vbCrLf & "Obs        : " & strCaixa.sDSC_MOVCAIXA)
                    bImpressao = False
                Case Else
                    If _bEcf Then bImpressao = Not SangriaEcf(_drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim, dValor.ToString, strCaixa.sTIPO_MOVCAIXA <> "E", sMeio)
            End Select
            If bImpressao Then sErro = "Impressão Não Realizada !"
            Return Not bImpressao
        Catch ex As Exception
            sErro = ex.Message
            MessageBox.Show(Me, ex.Message, "Erro Sangria", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The till's statement for the ECF and NFC-e reports and the plain printer: for each day, each
    ''' payment type's movements and total, the day's totals and the till's opening and closing,
    ''' one line for each sSeparador.
    ''' </summary>
    Private Function Extrato(ByVal dtVenda As DataTable, ByVal dtCaixaAbFec As DataTable, ByVal sCaixa As String, ByVal sSeparador As String) As String
        Dim alTexto() As String = New String() {}
        Dim dTotal(6) As Decimal
        Try
            For Each sData As String In dtVenda.AsEnumerable.Select(Function(r) r("DATA").ToString).Distinct
                Array.Clear(dTotal, 0, dTotal.Length)
                alTexto = alTexto.Concat({objSTR.PadC("** Extrato Cx. " & sCaixa & " - " & sData & " **", 45, " "c)}).ToArray
                For Each iMeio As MeioPagamento In {MeioPagamento.Cartao, MeioPagamento.TEF, MeioPagamento.Cheque, MeioPagamento.Conta_Corrente, MeioPagamento.Convenio, MeioPagamento.Crediario, MeioPagamento.Dinheiro, MeioPagamento.Outros}
                    MontaExtratoSat(dtVenda.Select("COD_MEIO_PAGAMENTO=" & CInt(iMeio) & " AND DATA='" & sData & "'"), iMeio.ToString.Replace("_", " "), dTotal(0), dTotal(1), dTotal(2), dTotal(3), dTotal(4), dTotal(5), dTotal(6), alTexto)
                Next
                alTexto = alTexto.Concat({objSTR.PadL("-", 45, "-"c), objSTR.PadR("Total", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(dTotal(0), iCasasVlr, True), 25, " "c)}).ToArray
                For Each dr As DataRow In dtCaixaAbFec.Select("DATA = '" & sData & "'")
                    alTexto = alTexto.Concat({objSTR.PadR(dr("DSC_MOVCAIXA").ToString, 19, "."c) & ":" & objSTR.PadL(dr("HORAS").ToString, 25, " "c)}).ToArray
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Extrato", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End Try
        Return String.Join(sSeparador, alTexto)
    End Function

End Class
