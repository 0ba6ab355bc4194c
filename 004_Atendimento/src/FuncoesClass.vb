' Shared helpers for the attendance sales screen: toggling the F4/F8 buttons, opening the shortage
' form, pulling exchanged items into the item grid as negative rows, authorizing discounts,
' loading seller data and checking a discount against a cost-plus-margin floor. Shared state comes
' from TorneRia.publica (current client and dependent rows) and ProPublicas (user, store, decimal
' places). Authorization goes through Autoriza with a function code. The grid columns filled by
' TrocaButton_Click are the same ones DescontoMargem reads by index (9, 10, 12, 63), so the column
' order must stay in step between the two.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Conexao
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports Conexao.ADOSeven
Imports System.Xml.Serialization
Imports Almevik.ClassEstrutura

Partial Public Class FuncoesClass
    Public Shared _sVersao As String = "VERSÃO 2.0 - 01/04/24"
    ''' <summary>
    ''' One GenericSql instance shared by every call; DadosVendedor uses it to fill its DataTable.
    ''' </summary>
    Private Shared _oAdo As New GenericSql
    ''' <summary>
    ''' Shared date helper whose DToST turns dates into text for the grid row and the occurrence
    ''' log.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data
    Public Shared strDadosBDLocal As New Util.Server
    Public Shared _sObservacaoAPrazo As String

    Public Shared _aMsgPromocional() As MensagemPromocional

    ''' <summary>
    ''' Toggles the button and reports the new state through bF4. The ForeColor is the only memory
    ''' of the toggle: Black → bF4 True and the button turns MediumBlue/Popup; any other colour →
    ''' bF4 False and it goes back to Black/Standard. sender is late-bound, so it must expose
    ''' Select, ForeColor and FlatStyle.
    ''' </summary>
    Public Shared Sub F4Button_Click(ByRef sender As Object, ByRef bF4 As Boolean)
        Try
            sender.Select()
            ' The colour is compared before it is changed, so bF4 reflects the state being
            ' entered, not the one being left.
            bF4 = CType(sender.ForeColor, Color) = Color.Black
            If bF4 Then
                sender.ForeColor = Color.MediumBlue
                sender.FlatStyle = FlatStyle.Popup
            Else
                sender.ForeColor = Color.Black
                sender.FlatStyle = FlatStyle.Standard
            End If
        Catch ew As Exception
            ' Callers get only the prefixed message text, so the method name appears in what the
            ' user sees.
            Throw New Exception("F4Button_Click - " & vbNewLine & ew.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle rule as F4Button_Click, kept in a separate flag so the two keys are independent.
    ''' </summary>
    Public Shared Sub F8Button_Click(ByRef sender As Object, ByRef bF8 As Boolean)
        Try
            sender.Select()
            bF8 = CType(sender.ForeColor, Color) = Color.Black
            If bF8 Then
                sender.ForeColor = Color.MediumBlue
                sender.FlatStyle = FlatStyle.Popup
            Else
                sender.ForeColor = Color.Black
                sender.FlatStyle = FlatStyle.Standard
            End If
        Catch ew As Exception
            Throw New Exception("FuncoesClass.F8Button_Click - " & vbNewLine & ew.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the shortage form modally. It passes the client and dependent only when a client row
    ''' is loaded, and always passes the seller row.
    ''' </summary>
    Public Shared Sub FaltaButton_Click(ByVal WTELA As IWin32Window, ByRef sender As Object, ByRef drVendedor As DataRow)
        Try
            sender.Select()
            ' The button stays disabled while the modal form is open, which stops a second click
            ' from opening another instance; it is re-enabled after Dispose.
            sender.Enabled = False
            Dim oFalta As New FormFalta
            If Not TorneRia.publica.oCliDataRow Is Nothing Then
                If Not TorneRia.publica.oDepDataRow Is Nothing Then
                    ' The dependent code is read only when a client is also loaded; a dependent
                    ' without a client is ignored.
                    oFalta._sDep = TorneRia.publica.oDepDataRow.Item("COD_CONSUMIDOR")
                End If
                oFalta._drCliente = TorneRia.publica.oCliDataRow
                ' The order flag is set only together with a client row.
                oFalta._bEncomenda = True
            End If
            oFalta._drUsuario = drVendedor
            oFalta.ShowDialog(WTELA)
            oFalta.Dispose()
            sender.Enabled = True
        Catch ew As Exception
            Throw New Exception("FaltaButton_Click - " & vbNewLine & ew.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks function 567 for the current user, otherwise lets someone authorize it, then shows
    ''' FormTroca. Each returned row is appended to dvgAux with a negative quantity, negative value
    ''' and negative item number, and its net value is added to strOrcamento.dVLR_TROCA. Errors are
    ''' shown in a message box and not rethrown.
    ''' </summary>
    Public Shared Sub TrocaButton_Click(ByVal wTela As IWin32Window, ByRef sender As Object, ByRef dvgAux As DataGridView, ByVal ocomando As GenericCommand, ByRef strOrcamento As ClassEstrutura.TB_ORCAMENTOS,
                                        Optional ByRef bPegouTroca As Boolean = False)
        Dim oTroca As FormTroca
        Dim dtTrocaProduto As New DataTable
        Dim bAutorizaTroca As Boolean = False
        Dim nItem As Integer = 0
        Try
            'Ordem	Ativo	Imagem	Modulo	Codigo_Tipo	Codigo_Funcao	Tela	Menu	Mae	Submenu	Caption	Remessa			
            'Manutenção de PreçoS e Promoções - TriggerManuProm	True	menuinventario.png	Produto	1	567	menuproduto.png	True	False	-1	Efetua Troca	False
            bPegouTroca = False
            sender.Select()

            bAutorizaTroca = Conexao.Permissao.Autoriza_Modulo_Funcao(567, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, ocomando.Connection, False, "", False)
            If Not bAutorizaTroca Then
                ' The default button is No, so pressing Enter does not start an override.
                If MessageBox.Show(wTela, "Usuário Não Autorizado a Efetuar Trocas." & vbNewLine & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    bAutorizaTroca = Autoriza(567, False, ocomando, strOrcamento.sNRO_ORCAMENTO, String.Empty, Nothing, "", Nothing, False, False)
                End If
            End If
            If bAutorizaTroca Then
                ' Numbering starts from the negated row count and drops by one before each row.
                ' For example, with 3 rows in the grid the exchanged items get -4, -5 and so on.
                nItem = 0 - dvgAux.Rows.Count
                oTroca = New FormTroca
                oTroca._drCliente = TorneRia.publica.oCliDataRow
                oTroca.ShowDialog(wTela)
                ' If the form returns no table, nothing is appended and the order total is left
                ' untouched.
                If Not oTroca._dtTroca Is Nothing Then
                    dtTrocaProduto = oTroca._dtTroca
                    If dtTrocaProduto.Rows.Count > 0 Then
                        For i As Integer = 0 To dtTrocaProduto.Rows.Count - 1
                            nItem -= 1
                            Dim dr As DataRow = dtTrocaProduto.Rows(i)
                            Dim dPerDesc1 As Decimal
                            Dim dPerDesc2 As Decimal
                            Dim dPerDesc3 As Decimal
                            Dim dVlrDesc1 As Decimal
                            Dim dVlrDesc2 As Decimal
                            Dim dVlrDesc3 As Decimal
                            Dim dVlrLiq As Decimal
                            Dim dVlrUnitario As Decimal

                            Dim dVlrTotBruto As Decimal
                            ' With flag "N" the stored discounts and net value are used as they
                            ' are. Otherwise discount 1 is zeroed and the net value is rebuilt per
                            ' unit: for example, VALOR_VENDA 10, VLR_DESC_2 1 and VLR_DESC_3 0.5
                            ' give a unit price of 8.5, and with QTD_PEDIDO 2 dVlrLiq is 17.00.
                            If dr("FLG_TROCA_FEITA") = "N" Then
                                dPerDesc1 = Convert.ToDecimal(dr("PER_DESC_1"))
                                dPerDesc2 = Convert.ToDecimal(dr("PER_DESC_2"))
                                dPerDesc3 = Convert.ToDecimal(dr("PER_DESC_3"))
                                dVlrDesc1 = Convert.ToDecimal(dr("VLR_DESC_1"))
                                dVlrDesc2 = Convert.ToDecimal(dr("VLR_DESC_2"))
                                dVlrDesc3 = Convert.ToDecimal(dr("VLR_DESC_3"))
                                dVlrLiq = Convert.ToDecimal(dr("VLR_LIQUIDO"))

                            Else
                                dPerDesc1 = objAUX.FormatDec("0", 2, True)
                                dPerDesc2 = Convert.ToDecimal(dr("PER_DESC_2"))
                                dPerDesc3 = Convert.ToDecimal(dr("PER_DESC_3"))
                                dVlrDesc1 = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                                dVlrDesc2 = Convert.ToDecimal(dr("VLR_DESC_2"))
                                dVlrDesc3 = Convert.ToDecimal(dr("VLR_DESC_3"))
                                ' dVlrTotBruto first holds the sum of discounts 2 and 3, then the
                                ' net unit price after the next line.
                                dVlrTotBruto = dVlrDesc2 + dVlrDesc3
                                dVlrTotBruto = dr("VALOR_VENDA") - dVlrTotBruto
                                dVlrLiq = objAUX.FormatDec(dr("QTD_PEDIDO") * dVlrTotBruto, 2, True)

                            End If

                            ' Values map to grid columns by position: 9 QTA_EMBALAGEM, 10
                            ' VALOR_PMU, 12 VALOR_VENDA and 63 COD_LINHA_PRODUTO are read back by
                            ' index in DescontoMargem. Adding or removing an argument shifts every
                            ' later column. Quantity and net value are negated here so the
                            ' exchange offsets the sale.
                            dvgAux.Rows.Add(nItem, dr("COD_TIPO_PRODUTO").ToString, dr("COD_PRODUTO"), dr("DSC_PRODUTO").ToString, dr("COD_UNIDADE").ToString, dr("COD_TRIBUTACAO").ToString,
                                                    String.Empty, "T", dr("QTA_ESTOQUE"), dr("QTA_EMBALAGEM"), dr("VALOR_PMU"), dr("VALOR_COMPRA"),
                                                    Convert.ToDecimal(objAUX.FormatDec(dr("VALOR_VENDA"), ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(dr("VALOR_VENDA"), ProPublicas.iCasasVlr, True)),
                                                    Convert.ToDecimal((objAUX.FormatDec(-dr("QTD_PEDIDO"), ProPublicas.iCasasQtd, True))), Convert.ToDecimal(objAUX.FormatDec(-dVlrLiq, ProPublicas.iCasasVlr, True)), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty,
                                                    String.Empty, String.Empty, nItem, dPerDesc1, dPerDesc2, dPerDesc3, dVlrDesc1, dVlrDesc2, dVlrDesc3,
                                                    Convert.ToDecimal(objAUX.FormatDec(-dVlrLiq, ProPublicas.iCasasVlr, True)), dr("COD_VENDEDOR").ToString, String.Empty, 0, dr("COD_CFOP").ToString.Trim, String.Empty, Convert.ToDecimal(dr("VLR_IPI")), Convert.ToDecimal(dr("PER_TRIBUTACAO")),
                                                    dr("COD_SITUACAO").ToString, Convert.ToDecimal(dr("PER_SITUACAO")), dr("DSC_CLASSIFICACAO").ToString, 0, 0, 0, String.Empty, String.Empty, dr("COD_ORIGEM").ToString, dr("COD_MVA").ToString, 0,
                                                    dr("COD_PIS").ToString, dr("PER_PIS").ToString, dr("COD_COFINS").ToString,
                                                    dr("PER_COFINS").ToString, String.Empty, dr("FLAG_KIT").ToString, String.Empty, 0, 0, String.Empty, 0, dr("FLAG_CONTROLE").ToString, String.Empty, String.Empty,
                                                    dr("COD_LINHA_PRODUTO").ToString, dr("CURVA_ABCQ").ToString, dr("CURVA_ABCV").ToString, dr("CURVA_RANKQ").ToString,
                                                    dr("CURVA_RANKV").ToString, dr("COD_ENDERECO_PRODUTO").ToString, Convert.ToDecimal(dr("PER_MARGEM")), dr("NRO_MOVIMENTACAO").ToString, 0, 0, String.Empty,
                                                    dr("NRO_LOTE"), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty,
                                                    String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty,
                                                    String.Empty, String.Empty,
                                                    _oData.DToST(dr("DTA_MOVIMENTACAO"), False), dr("COD_LOJA").ToString, String.Empty, String.Empty, String.Empty, String.Empty, 0, String.Empty, String.Empty, dr("DSC_TECNICO").ToString, 0,
                                                    String.Empty)

                            ' The order total gets the positive net value, while the grid row
                            ' carries the negated one.
                            strOrcamento.dVLR_TROCA += objAUX.FormatDec(dVlrLiq, ProPublicas.iCasasVlr, True)
                            bPegouTroca = True
                        Next
                    End If
                End If
                oTroca.Dispose()
            End If
        Catch ex As Exception
            ' Because the error is only displayed, rows added before the failure stay in the grid
            ' and bPegouTroca keeps its value.
            MessageBox.Show(wTela, ex.Message, "Erro TrocaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Returns True only when Autoriza(560) succeeds and the authorizing user either is master or
    ''' has LIM_DESC_DIGITADO at least dDesc; on success the event is logged through
    ''' Util.Registra_Ocor. drUsuario, bTotal and bMaster are filled by Autoriza and passed back to
    ''' the caller.
    ''' </summary>
    Public Shared Function AutorizaDesconto(ByVal wTela As IWin32Window, ByVal dDesc As Decimal, ByVal bCheck As Boolean, ByVal oComando As GenericCommand, ByVal sNroVda As String, ByVal sCaixa As String, ByVal bMSG As Boolean, ByVal sCodPrd As String,
                                            Optional ByRef drUsuario As DataRow = Nothing, Optional ByRef bTotal As Boolean = False, Optional ByRef bMaster As Boolean = False) As Boolean
        Dim sCaixaOcorr As String = New String("")
        Dim sChave As String = New String("")
        Try
            AutorizaDesconto = False
            Dim bSim = False
            ' Cleared first so a value from the caller cannot bypass the limit check below.
            bMaster = False
            If bMSG Then
                bSim = MessageBox.Show("Desconto Maior que o Configurado." & vbNewLine & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
            Else
                ' With bMSG False there is no confirmation and no rejection message; the call goes
                ' straight to authorization.
                bSim = True
            End If
            If bSim Then
                If Autoriza(560, bCheck, oComando, sNroVda, sCaixa, drUsuario, String.Empty, wTela, bMaster, bTotal) Then
                    ' Example: limit 10 and dDesc 12 is rejected for a non-master user, while a
                    ' master passes whatever the limit is.
                    If Not bMaster AndAlso (drUsuario.Item("LIM_DESC_DIGITADO") < dDesc) Then
                        If bMSG Then
                            MessageBox.Show(wTela, "Desconto Maior que o Configurado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        AutorizaDesconto = True
                        ' bCheck decides what goes into the log: the cash register with key "K",
                        ' or the authorizing user's code with key "Y".
                        If bCheck Then
                            sCaixaOcorr = sCaixa
                            sChave = "K"
                        Else
                            sCaixaOcorr = drUsuario.Item("COD_USUARIO_SISTEMA")
                            sChave = "Y"
                        End If
                        ' The percentage is formatted to two decimals, and the product part
                        ' appears only when sCodPrd is not empty.
                        Util.Registra_Ocor("Usuário " & drUsuario.Item("COD_USUARIO_SISTEMA").ToString.Trim & " Autorizou DESCONTO de " & objAUX.FormatDec(dDesc, 2, True) & "% no" &
                                           IIf(sCodPrd <> String.Empty, " Produto " & sCodPrd & " do", String.Empty) & " Orçamento : " & sNroVda & " ." _
                                           , _oData.DToST(Util.PegaData, False), ProPublicas.sCodLoja, sChave, sCaixaOcorr, drUsuario.Item("COD_USUARIO_SISTEMA").ToString.Trim, oComando.Connection)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("AutorizaDesconto - " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the seller rows for the current store. When the local connection fails it returns an
    ''' empty table after warning the user, so callers must handle zero rows.
    ''' </summary>
    Public Shared Function DadosVendedor(ByVal wtela As IWin32Window, ByVal sCodVendedor As String, ByVal sCodLinha As String) As DataTable
        Dim ocomando As New GenericCommand, sMSG As String
        Try
            DadosVendedor = New DataTable
            If ConectarLocal(ocomando) Then
                ocomando.CommandText = ComandoClass.DescVendedor(sCodVendedor, ProPublicas.sCodLoja)
                _oAdo.GenericReadSql(DadosVendedor, ocomando, "Vendedor", Nothing, True)
            Else
                sMSG = "Não Foi Possível Conectar ao Banco Local!"
                ' The warning is parented to wtela when one is given; otherwise it shows without
                ' an owner.
                If wtela IsNot Nothing Then
                    MessageBox.Show(wtela, sMSG, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(sMSG, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro DadosVendedor" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when the discount brings the price under a floor and the user does not
    ''' obtain Autoriza(568). The floor is unit cost (VALOR_PMU / QTA_EMBALAGEM) plus dDescMargem
    ''' percent. It returns True when bDescCusto is off or the product's line is listed in
    ''' sDescLinha.
    ''' </summary>
    Public Shared Function DescontoMargem(ByVal wTela As IWin32Window, ByVal bCheck As Boolean, ByVal oComando As GenericCommand, ByVal sNroVenda As String, ByVal dDesconto As Decimal, ByVal bDescCusto As Boolean, ByVal dDescMargem As Decimal, ByVal sDescLinha As String, ByVal ProdutoDataGridView As DataGridViewRow) As Boolean
        DescontoMargem = True

        Dim sCodLinhaPrd As String = New String("")
        Dim smsg As String = New String("")
        Dim dMargBruta As Decimal
        Dim dLimMargem As Decimal
        Dim dPercMaxDesc As Decimal
        Dim dCusto As Decimal
        Dim dValVenda As Decimal
        Dim dVlrDesc As Decimal
        Dim dValorAposDesc As Decimal
        Dim bAutoriza As Boolean
        Dim osmensagem As New Auxiliares.SMessages()
        Try
            DescontoMargem = True
            If bDescCusto Then
                ' This is a substring test on sDescLinha, so any line code contained anywhere in
                ' that text skips the check.
                If sDescLinha <> String.Empty AndAlso ProdutoDataGridView.Cells(63).Value <> String.Empty AndAlso Not sDescLinha.IndexOf(ProdutoDataGridView.Cells(63).Value) < 0 Then
                    Exit Function
                End If
                ' Example: price 100 and dDesconto 15 give dVlrDesc 15.00. Cost 60/1 with margin
                ' 20 gives a floor of 72.00 and a maximum discount of 28.00%. The price after
                ' discount is 85, which is above both, so the result is True.
                dVlrDesc = objAUX.FormatDec((dDesconto * ProdutoDataGridView.Cells(12).Value) / 100, 2, True)
                dCusto = ProdutoDataGridView.Cells(10).Value / ProdutoDataGridView.Cells(9).Value
                dMargBruta = dDescMargem / 100
                dLimMargem = objAUX.FormatDec(dCusto + (dCusto * dMargBruta), 2, True)
                dValVenda = objAUX.FormatDec(ProdutoDataGridView.Cells(12).Value, 2, True)
                dPercMaxDesc = objAUX.FormatDec(((dValVenda - dLimMargem) / dValVenda) * 100, 2, True)
                dValorAposDesc = dValVenda - dVlrDesc

                ' With a positive margin the cost check comes first. In the example, a 45%
                ' discount gives 55, which is at or below cost 60 and shows the cost message. A
                ' 30% discount gives 70, which is above cost but under the 72 floor.
                If dDescMargem > 0 Then
                    If dCusto >= dValorAposDesc Then

                        smsg = "Informação de Custo do Produto Supera Valor de Venda, Verifique !" + vbNewLine + _
                            "Custo R$ " + objAUX.FormatDec(dCusto, 2, True) + " Valor de Limite de Venda R$ " + objAUX.FormatDec(dLimMargem, 2, True)
                        ' The dialog offers OK and Autoriza; only Autoriza leads to Autoriza(568),
                        ' and that result becomes the return value.
                        bAutoriza = osmensagem.SvMsgBox("Atenção", smsg, MessageBoxIcon.Question, "OK;Yes;", "Ok;Autoriza;", wTela, DialogResult.OK, ContentAlignment.MiddleCenter) = DialogResult.Yes
                        If bAutoriza Then
                            bAutoriza = Autoriza(568, bCheck, oComando, sNroVenda, "", Nothing, "", Nothing, False, False)
                        End If
                        DescontoMargem = bAutoriza
                    ElseIf dValorAposDesc < dLimMargem Then
                        smsg = " Desconto MAIOR que Margem Bruta: " + objAUX.FormatDec(dMargBruta * 100, 2, True) + "%" + " Custo: R$ " + objAUX.FormatDec(dCusto, 2, True) + vbNewLine + _
                               " Valor Limite: R$ " + objAUX.FormatDec(dLimMargem, 2, True) + " Desconto Maximo Permitido: " + objAUX.FormatDec(dPercMaxDesc, 2, True) + "%"
                        bAutoriza = osmensagem.SvMsgBox("Atenção", smsg, MessageBoxIcon.Question, "OK;Yes;", "Ok;Autoriza;", wTela, DialogResult.OK, ContentAlignment.MiddleCenter) = DialogResult.Yes
                        If bAutoriza Then
                            bAutoriza = Autoriza(568, bCheck, oComando, sNroVenda, "", Nothing, "", Nothing, False, False)
                        End If
                        DescontoMargem = bAutoriza
                    End If
                Else
                    ' With a margin of zero or less the floor is at or below cost, so this single
                    ' check is used. Equality also triggers it: price after discount equal to the
                    ' floor still asks for authorization.
                    If dLimMargem >= dValorAposDesc Then
                        smsg = "Informação de Custo do Produto Supera Valor de Venda, Verifique !" + vbNewLine + _
                               "Custo R$ " + objAUX.FormatDec(dCusto, 2, True) + " Valor de Limite de Venda R$ " + objAUX.FormatDec(dLimMargem, 2, True)
                        bAutoriza = osmensagem.SvMsgBox("Atenção", smsg, MessageBoxIcon.Question, "OK;Yes;", "Ok;Autoriza;", wTela, DialogResult.OK, ContentAlignment.MiddleCenter) = DialogResult.Yes
                        If bAutoriza Then
                            bAutoriza = Autoriza(568, bCheck, oComando, sNroVenda, "", Nothing, "", Nothing, False, False)
                        End If
                        DescontoMargem = bAutoriza
                    Else : DescontoMargem = True
                    End If
                End If
            Else
                ' With bDescCusto off no price floor applies and the discount passes.
                DescontoMargem = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro DescontoMargem" & vbNewLine & ex.Message)
        End Try


    End Function
End Class
