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
            _bFechado = Not {"A", "U"}.Contains(_sStsInicial)
            _bVisualiza = Conexao.Permissao.Autoriza_Modulo_Funcao(340, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection)
            PreencheDadosCaixa(_bVisualiza)
            Parametros(False)
            ' From here on a terminal typed in its box is looked up when the box is left; F9 stops it.
            _bVerEcf = True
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
        Return PrimeiraLinha(_oComando, ComandoClass.SelectDadosCaixa(_sCaixa, sCodLoja), "TB_DADOS_CAIXA")
    End Function

    ''' <summary>
    ''' Reads the terminal's row; its printer code tells whether the terminal drives an ECF.
    ''' </summary>
    Private Function PegaTerminal(ByVal sTerminal As String) As DataRow
        Dim drTerminal As DataRow = PrimeiraLinha(_oComando, ComandoClass.SelectTerminal(sTerminal, True, sCodLoja), "TB_TERMINAL")
        _bEcf = drTerminal IsNot Nothing AndAlso Not {"", "0", "M", "N"}.Contains(drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim)
        Return drTerminal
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

    Private Sub VerificaEntrega()
        EntregasPendentes(Me, _oComando, _drCaixa)
    End Sub

    Private Function Sangria(ByVal dt As DataTable, ByVal sMeio As String, ByVal bFecha As Boolean, ByVal dValor As Decimal, ByVal sSql As String,
                             ByRef bImpressao As Boolean, Optional ByRef sErro As String = "") As Boolean
        Return GravaSangria(Me, _oComando, _drCaixa, _drTerminal, _bEcf, dt.Rows(0), sMeio, bFecha, dValor, sSql, bImpressao, sErro,
                                AddressOf ImpSangriaSAT, AddressOf ImpSangriaNfcE, AddressOf Imprimir, AddressOf SangriaEcf)
    End Function

    Private Function Extrato(ByVal dtVenda As DataTable, ByVal dtCaixaAbFec As DataTable, ByVal sCaixa As String, ByVal sSeparador As String) As String
        Return MontaExtrato(Me, dtVenda, dtCaixaAbFec, sCaixa, sSeparador, AddressOf MontaExtratoSat, {MeioPagamento.Cartao, MeioPagamento.TEF, MeioPagamento.Cheque, MeioPagamento.Conta_Corrente, MeioPagamento.Convenio, MeioPagamento.Crediario, MeioPagamento.Dinheiro, MeioPagamento.Outros})
    End Function

    ''' <summary>
    ''' The first row that sSql reads, or Nothing.
    ''' </summary>
    Friend Shared Function PrimeiraLinha(ByVal oComando As Conexao.GenericCommand, ByVal sSql As String, ByVal sTabela As String) As DataRow
        Dim dt As New DataTable
        oComando.Parameters.Clear()
        oComando.CommandText = sSql
        If New Conexao.ADOSeven.GenericSql().GenericReadSql(dt, oComando, sTabela) AndAlso dt.Rows.Count > 0 Then Return dt.Rows(0)
        Return Nothing
    End Function

    ''' <summary>
    ''' Warns of the till's deliveries released since it opened and not yet received back.
    ''' </summary>
    Friend Shared Sub EntregasPendentes(ByVal oTela As IWin32Window, ByVal oComando As Conexao.GenericCommand, ByVal drCaixa As DataRow)
        Dim ds As New DataSet
        Dim oData As New Auxiliares.Data
        Try
            oComando.Parameters.Clear()
            oComando.CommandText = ComandoClass.VerificaEntrega(sCodLoja, drCaixa("COD_USUARIO_SISTEMA").ToString, oData.DToS(CDate(drCaixa("DTA_ABERTURA"))), oData.DToS(Date.Now))
            If New Conexao.ADOSeven.GenericSql().GenericReadSql(ds, oComando, "TB_VENDAS", Nothing, True) AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                MessageBox.Show(oTela, ds.Tables(0).Rows.Count & " Entrega(s) Pendente(s) Neste Caixa !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(oTela, ex.Message, "Erro VerificaEntrega", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Records a movement of the till: its TB_CAIXA row, the till's totals for the payment type and
    ''' what the movement screen left in sSql; then prints the slip on the terminal's printer through
    ''' the screen's own slips (SAT, NFC-e, text printer, ECF). The closing (bFecha) withdraws; a
    ''' movement takes its way from FLG_OPERACAO. bImpressao comes back True when the movement was
    ''' recorded and only the slip failed.
    ''' </summary>
    Friend Shared Function GravaSangria(ByVal oTela As IWin32Window, ByVal oComando As Conexao.GenericCommand, ByVal drCaixa As DataRow, ByVal drTerminal As DataRow, ByVal bEcf As Boolean,
                                        ByVal dr As DataRow, ByVal sMeio As String, ByVal bFecha As Boolean, ByVal dValor As Decimal, ByVal sSql As String, ByRef bImpressao As Boolean, ByRef sErro As String,
                                        ByVal fSat As Func(Of Almevik.ClassEstrutura.TB_CAIXA, String, String, Boolean), ByVal fNfce As Func(Of Almevik.ClassEstrutura.TB_CAIXA, String, String, Boolean),
                                        ByVal fTexto As Action(Of String, String), ByVal fEcf As Func(Of String, String, Boolean, String, Boolean)) As Boolean
        Dim strCaixa As New Almevik.ClassEstrutura.TB_CAIXA
        Dim strVlrCaixa As New Almevik.ClassEstrutura.TB_DADOS_CAIXA
        bImpressao = False
        sErro = String.Empty
        Try
            Dim sData As String = New Auxiliares.Data().DToST(Conexao.Util.PegaData(), False)
            Dim sEspecie As String = CType(CInt(sMeio), FormPosicaoPix.MeioPagamento).ToString.ToUpper
            strCaixa.sCOD_LOJA = sCodLoja
            strCaixa.sCOD_CAIXA = drCaixa("COD_USUARIO_SISTEMA").ToString
            strCaixa.sDTA_HRA_VENDA = sData
            strCaixa.sDTA_HRA_MOVCAIXA = sData
            strCaixa.sTIPO_MOVCAIXA = If(bFecha, "S", dr("FLG_OPERACAO").ToString)
            strCaixa.sDSC_MOVCAIXA = If(bFecha, dr("DSC_PLANO_CONTAS").ToString, dr("DSC_MOVCAIXA").ToString)
            strCaixa.sCOD_MEIO_PAGAMENTO = sMeio
            strCaixa.sCOD_RELACIONADO = dr("COD_RELACIONADO").ToString
            strCaixa.sFLG_RELACIONADO = dr("FLG_RELACIONADO").ToString
            strCaixa.dVLR_MOVCAIXA = dValor

            strVlrCaixa.sCOD_LOJA = sCodLoja
            strVlrCaixa.sCOD_USUARIO_SISTEMA = strCaixa.sCOD_CAIXA
            strVlrCaixa.dVLR_SALDO = dValor
            Dim bEntrada As Boolean = strCaixa.sTIPO_MOVCAIXA = "E"
            Select Case CType(CInt(sMeio), FormPosicaoPix.MeioPagamento)
                Case FormPosicaoPix.MeioPagamento.Dinheiro : If bEntrada Then strVlrCaixa.dVLR_DINHEIRO_ENTRADA = dValor Else strVlrCaixa.dVLR_DINHEIRO_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.Cheque : If bEntrada Then strVlrCaixa.dVLR_CHEQUE_ENTRADA = dValor Else strVlrCaixa.dVLR_CHEQUE_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.Cartao : If bEntrada Then strVlrCaixa.dVLR_CARTAO_ENTRADA = dValor Else strVlrCaixa.dVLR_CARTAO_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.TEF : If bEntrada Then strVlrCaixa.dVLR_CARTAOON_ENTRADA = dValor Else strVlrCaixa.dVLR_CARTAOON_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.Outros : If bEntrada Then strVlrCaixa.dVLR_OUTROS_ENTRADA = dValor Else strVlrCaixa.dVLR_OUTROS_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.Conta_Corrente : If bEntrada Then strVlrCaixa.dVLR_CORRENTE_ENTRADA = dValor Else strVlrCaixa.dVLR_CORRENTE_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.Convenio : If bEntrada Then strVlrCaixa.dVLR_CONVENIO_ENTRADA = dValor Else strVlrCaixa.dVLR_CONVENIO_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.Crediario : If bEntrada Then strVlrCaixa.dVLR_CLIENTE_ENTRADA = dValor Else strVlrCaixa.dVLR_CLIENTE_SAIDA = dValor
                Case FormPosicaoPix.MeioPagamento.Pix : If bEntrada Then strVlrCaixa.dVLR_PIX_ENTRADA = dValor Else strVlrCaixa.dVLR_PIX_SAIDA = dValor
            End Select

            oComando.Parameters.Clear()
            oComando.CommandText = ComandoClass.InsertMovimentacaoCaixa(strCaixa) & vbCrLf & ComandoClass.UpdateVlrCaixa(strVlrCaixa, strCaixa.sTIPO_MOVCAIXA) & vbCrLf & sSql
            If Not New Conexao.ADOSeven.GenericSql().GenericExecSqlNonQuery(oComando, , , True) Then Return False

            Select Case If(drTerminal Is Nothing, String.Empty, drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim)
                Case "0"
                    If drCaixa("FLG_TIPO_TERMINAL").ToString.ToUpper.Trim = "S" Then
                        bImpressao = Not fSat(strCaixa, sData, sEspecie)
                    Else
                        bImpressao = Not fNfce(strCaixa, sEspecie, sData)
                    End If
                Case "M", "N"
                    fTexto(strCaixa.sCOD_CAIXA, "** " & If(bEntrada, "ENTRADA", "SAIDA") & " **" & vbCrLf &
                           "Especie    : " & sEspecie & vbCrLf & "Valor      : " & objAUX.FormatDec(dValor, iCasasVlr, True) & vbCrLf &
                           "Data/Hora  : " & sData & vbCrLf & "Obs        : " & strCaixa.sDSC_MOVCAIXA)
                Case Else
                    If bEcf Then bImpressao = Not fEcf(drTerminal("COD_IMPRESSORA_FISCAL").ToString.Trim, dValor.ToString, Not bEntrada, sMeio)
            End Select
            If bImpressao Then sErro = "Impressão Não Realizada !"
            Return Not bImpressao
        Catch ex As Exception
            sErro = ex.Message
            MessageBox.Show(oTela, ex.Message, "Erro Sangria", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' MontaExtratoSat of either version of the screen.
    ''' </summary>
    Friend Delegate Sub MontaBloco(ByVal drMeioVda() As DataRow, ByVal sDscMeioPgt As String, ByRef dTotalGeral As Decimal, ByRef dTotalCANCEL As Decimal, ByRef dTotalDEVOL As Decimal,
                                   ByRef dTotalENTR As Decimal, ByRef dTotalSAIDA As Decimal, ByRef dTotalVENDA As Decimal, ByRef dTotalQUITACAO As Decimal, ByRef sTextoSat() As String)

    ''' <summary>
    ''' The till's statement for the ECF and NFC-e reports and the text printer: for each day, each
    ''' payment type's movements and total (the screen's fMonta), the day's total and the till's
    ''' opening and closing, one line for each sSeparador.
    ''' </summary>
    Friend Shared Function MontaExtrato(ByVal oTela As IWin32Window, ByVal dtVenda As DataTable, ByVal dtCaixaAbFec As DataTable, ByVal sCaixa As String, ByVal sSeparador As String,
                                        ByVal fMonta As MontaBloco, ByVal aMeios As IEnumerable) As String
        Dim alTexto() As String = New String() {}
        Dim dTotal(6) As Decimal
        Try
            For Each sData As String In dtVenda.AsEnumerable.Select(Function(r) r("DATA").ToString).Distinct
                Array.Clear(dTotal, 0, dTotal.Length)
                alTexto = alTexto.Concat({objSTR.PadC("** Extrato Cx. " & sCaixa & " - " & sData & " **", 45, " "c)}).ToArray
                For Each oMeio As Object In aMeios
                    fMonta(dtVenda.Select("COD_MEIO_PAGAMENTO=" & CInt(oMeio) & " AND DATA='" & sData & "'"), oMeio.ToString.Replace("_", " "), dTotal(0), dTotal(1), dTotal(2), dTotal(3), dTotal(4), dTotal(5), dTotal(6), alTexto)
                Next
                alTexto = alTexto.Concat({objSTR.PadL("-", 45, "-"c), objSTR.PadR("Total", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(dTotal(0), iCasasVlr, True), 25, " "c)}).ToArray
                For Each dr As DataRow In dtCaixaAbFec.Select("DATA = '" & sData & "'")
                    alTexto = alTexto.Concat({objSTR.PadR(dr("DSC_MOVCAIXA").ToString, 19, "."c) & ":" & objSTR.PadL(dr("HORAS").ToString, 25, " "c)}).ToArray
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(oTela, ex.Message, "Erro Extrato", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End Try
        Return String.Join(sSeparador, alTexto)
    End Function

End Class
