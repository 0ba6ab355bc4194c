' Loads a sale note and its items from the database into the ClassEstrutura structures, assigns
' ABC curve bands to products by their share of sold quantity, and handles the report and exit
' actions of the form. PreencheNota runs two queries in turn through the form-level _oComando and
' _adoSql objects. The header row it reads supplies the store, note date-time and note number that
' key the item query. Quantidade walks products and bands in parallel, records each product
' through AdicionaProd, and collects update statements in a shared StringBuilder. Relatorio and
' Sair are gated by the form flags _bTravado and _bUp.
Imports System.ServiceModel

Imports ImpressoraFiscal

Imports Almevik
Imports Almevik.eCommerce
Imports VALNEVIK.wsBuscaLote
Imports clseCommerce
Imports System.Text

Partial Public Class FormVALNEVIK
    Inherits Form

#Region "Nota"
    ''' <summary>
    ''' Reads the header for iIdeNota into strNota, then appends one TB_ITENS_MOVIMENTACAO per
    ''' matching item row to strItensNota. If the header read fails or returns no rows, nothing else
    ''' happens: strNota stays a blank instance and the list is untouched. Any error is rethrown
    ''' with the stage trail kept in sLog.
    ''' </summary>
    Private Sub PreencheNota(ByVal iIdeNota As Integer, ByVal sCodLoja As String, ByRef strNota As ClassEstrutura.TB_NOTA, ByRef strItensNota As List(Of ClassEstrutura.TB_ITENS_MOVIMENTACAO))
        Dim dtNota As New DataTable
        Dim dtItens As New DataTable
        Dim strIItens As New ClassEstrutura.TB_ITENS_MOVIMENTACAO
        Dim sCaracter As String = New String("")
        ' sLog collects stage markers such as "(S)", "(D)" and "(I)" and the item index. The catch
        ' block uses them to show how far the fill got before failing.
        Dim sLog As String = ""

        Try
            ' A new instance is assigned before the query runs, so the caller's previous note is
            ' discarded even when no row is found.
            strNota = New ClassEstrutura.TB_NOTA

            ' An existing list is kept and items are appended to it, so a caller that reuses a
            ' list across calls must clear it first to avoid repeated items.
            If strItensNota Is Nothing Then
                strItensNota = New List(Of ClassEstrutura.TB_ITENS_MOVIMENTACAO)
            End If

            sLog &= ">> Nota_Venda" & vbCrLf
            sLog &= "   IdeNota: " & iIdeNota & vbCrLf
            ' _oComando is shared with the item query below, so its parameters are cleared before
            ' each use to drop values from the previous command.
            _oComando.CommandText = ClassCommand.Nota_Venda
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@IDENOTA", iIdeNota)
            ' Only the first returned row is read; any further rows are ignored.
            If _adoSql.GenericReadSql(dtNota, _oComando, "Nota", Nothing, True) = True AndAlso dtNota.Rows.Count > 0 Then
                With dtNota.Rows(0)
                    sLog &= "   Preenche strnota (S)" & vbCrLf
                    strNota.sCOD_FRETE = .Item("COD_FRETE").ToString.Trim
                    strNota.sCOD_LOJA = .Item("COD_LOJA").ToString.Trim
                    strNota.sCOD_MAQ = .Item("COD_MAQ").ToString.Trim
                    strNota.sCOD_RELACIONA = .Item("COD_RELACIONA").ToString.Trim
                    strNota.sCOD_USUARIO_SISTEMA = .Item("COD_USUARIO_SISTEMA").ToString.Trim
                    strNota.sDSC_ADICIONAL = .Item("DSC_ADICIONAL").ToString.Trim
                    strNota.sDSC_BAIRRO = .Item("DSC_BAIRRO").ToString.Trim
                    strNota.sDSC_COMPLEMENTO_TRANS = .Item("DSC_COMPLEMENTO_TRANS").ToString.Trim
                    strNota.sDSC_ENDERECO_TRANS = .Item("DSC_ENDERECO_TRANS").ToString.Trim
                    strNota.sDSC_FANTASIA_TRANS = .Item("DSC_FANTASIA_TRANS").ToString.Trim
                    strNota.sDSC_INSCRICAO_TRANS = .Item("DSC_INSCRICAO_TRANS").ToString.Trim
                    strNota.sDSC_MARCA_TRANS = .Item("DSC_MARCA_TRANS").ToString.Trim
                    strNota.sDSC_MUNICIPIO_TRANS = .Item("DSC_MUNICIPIO_TRANS").ToString.Trim
                    ' Date columns are null-checked, so a NULL leaves the field at its default.
                    ' Other values go through text, then CDate, then _oData.DToST, so parsing
                    ' depends on how the value prints as text.
                    If .Item("DTA_EMISSAO") IsNot DBNull.Value Then strNota.sDTA_EMISSAO = _oData.DToST(CDate(.Item("DTA_EMISSAO").ToString.Trim), False)
                    If .Item("DTA_HRA_NOTA") IsNot DBNull.Value Then strNota.sDTA_HRA_NOTA = _oData.DToST(CDate(.Item("DTA_HRA_NOTA").ToString.Trim), False)
                    If .Item("DTA_ULT_ALTERACAO") IsNot DBNull.Value Then strNota.sDTA_ULT_ALTERACAO = _oData.DToST(CDate(.Item("DTA_ULT_ALTERACAO").ToString.Trim), False)
                    If .Item("DTA_VENCIMENTO") IsNot DBNull.Value Then strNota.sDTA_VENCIMENTO = _oData.DToST(CDate(.Item("DTA_VENCIMENTO").ToString.Trim), False)
                    strNota.sFLAG_RELACIONA = .Item("FLAG_RELACIONA").ToString.Trim
                    strNota.sFLAG_SITUACAO = .Item("FLAG_SITUACAO").ToString.Trim
                    strNota.sFLAG_OPERACAO = .Item("FLAG_OPERACAO").ToString.Trim
                    strNota.sKEY_ELETRONICA = .Item("KEY_ELETRONICA").ToString.Trim
                    strNota.sKEY_VALIDACAO = .Item("KEY_VALIDACAO").ToString.Trim
                    strNota.sNRO_CEP = .Item("NRO_CEP").ToString.Trim
                    strNota.sNRO_CFOP = .Item("NRO_CFOP").ToString.Trim
                    strNota.sNRO_CNPJ = .Item("NRO_CNPJ").ToString.Trim
                    strNota.sNRO_CNPJ_TRANS = .Item("NRO_CNPJ_TRANS").ToString.Trim
                    strNota.sNRO_FONE_TRANS = .Item("NRO_FONE_TRANS").ToString.Trim
                    strNota.sNRO_MODELO = .Item("NRO_MODELO").ToString.Trim
                    strNota.sNRO_NOTA = .Item("NRO_NOTA").ToString.Trim
                    strNota.sNRO_SERIE = .Item("NRO_SERIE").ToString.Trim
                    strNota.sNRO_SSERIE = .Item("NRO_SSERIE").ToString.Trim
                    strNota.sNRO_TRANS = .Item("NRO_TRANS").ToString.Trim
                    strNota.sPLC_VEICULO = .Item("PLC_VEICULO").ToString.Trim
                    strNota.sUF_ENDERECO = .Item("UF_ENDERECO").ToString.Trim
                    strNota.sUF_NOTA = .Item("UF_NOTA").ToString.Trim
                    strNota.sUF_TRANS = .Item("UF_TRANS").ToString.Trim

                    sLog &= "   Preenche strnota (D)" & vbCrLf
                    ' Numeric columns are cast with CDec without a DBNull check, so a NULL here
                    ' raises a cast error. The log then ends at "(D)".
                    strNota.dQTA_ITENS = CDec(.Item("QTA_ITENS"))
                    strNota.dQTA_PESO_BRUTO = CDec(.Item("QTA_PESO_BRUTO"))
                    strNota.dQTA_PESO_LIQUIDO = CDec(.Item("QTA_PESO_LIQUIDO"))
                    strNota.dQTA_PRODUTO = CDec(.Item("QTA_PRODUTO"))
                    strNota.dQTA_TRANS = CDec(.Item("QTA_TRANS"))
                    strNota.dVLR_BASE = CDec(.Item("VLR_BASE"))
                    strNota.dVLR_BASE_RETIDA = CDec(.Item("VLR_BASE_RETIDA"))
                    strNota.dVLR_BRUTO = CDec(.Item("VLR_BRUTO"))
                    strNota.dVLR_DESCONTO = CDec(.Item("VLR_DESCONTO"))
                    strNota.dVLR_DESCONTO_GERAL = CDec(.Item("VLR_DESCONTO_GERAL"))
                    strNota.dVLR_DESPESAS = CDec(.Item("VLR_DESPESAS"))
                    strNota.dVLR_FRETE = CDec(.Item("VLR_FRETE"))
                    strNota.dVLR_FRETE_TRANS = CDec(.Item("VLR_FRETE_TRANS"))
                    strNota.dVLR_ICMS = CDec(.Item("VLR_ICMS"))
                    strNota.dVLR_IPI = CDec(.Item("VLR_IPI"))
                    strNota.dVLR_ISENTO = CDec(.Item("VLR_ISENTO"))
                    strNota.dVLR_LIQUIDO = CDec(.Item("VLR_LIQUIDO"))
                    strNota.dVLR_NOTA = CDec(.Item("VLR_NOTA"))
                    strNota.dVLR_OUTROS = CDec(.Item("VLR_OUTROS"))
                    strNota.dVLR_PARCELA = CDec(.Item("VLR_PARCELA"))
                    strNota.dVLR_REPASSE = CDec(.Item("VLR_REPASSE"))
                    strNota.dVLR_SEGU = CDec(.Item("VLR_SEGU"))
                    strNota.dVLR_SUBSTITUICAO = CDec(.Item("VLR_SUBSTITUICAO"))
                    strNota.dVLR_SUBSTITUIDO = CDec(.Item("VLR_SUBSTITUIDO"))

                    sLog &= "   Preenche strnota (I)" & vbCrLf
                    strNota.iIDE_NOTA = CInt(.Item("IDE_NOTA"))
                    ' A missing order id is stored as 0, so callers can test for 0 instead of
                    ' NULL.
                    If .Item("IDE_PEDIDO") IsNot DBNull.Value Then
                        strNota.iIDE_PEDIDO = CInt(.Item("IDE_PEDIDO"))
                    Else
                        strNota.iIDE_PEDIDO = 0
                    End If
                    strNota.iNRO_PERIODO = CInt(.Item("NRO_PERIODO"))
                    strNota.iQTA_PARCELA = CInt(.Item("QTA_PARCELA"))
                End With

                sLog &= ">> Itens_Nota" & vbCrLf
                ' Items are matched by store, note date-time, note number and the movement flag
                ' "N" taken from the header row, not by iIdeNota. DTA_HRA_NOTA is converted here
                ' without the null check used above, so a NULL in it fails at this point.
                _oComando.CommandText = ClassCommand.Itens_Nota
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", dtNota.Rows(0).Item("COD_LOJA"))
                    .AddWithValue("@DTAMOVIMENTACAO", _oData.DToST(CDate(dtNota.Rows(0).Item("DTA_HRA_NOTA")), False))
                    .AddWithValue("@NROMOVIMENTACAO", dtNota.Rows(0).Item("NRO_NOTA"))
                    .AddWithValue("@FLGMOVIMENTACAO", "N")
                End With
                ' A failed or empty item read leaves strItensNota as it was and is not reported as
                ' an error.
                If _adoSql.GenericReadSql(dtItens, _oComando, "Nota", Nothing, True) = True AndAlso dtItens.Rows.Count > 0 Then
                    sLog &= "   Preenche strItens" & vbCrLf
                    For k As Integer = 0 To dtItens.Rows.Count - 1
                        ' A new instance is created for each row; otherwise every Add would store
                        ' the same reference, and all entries would end up with the last row's
                        ' values.
                        strIItens = New ClassEstrutura.TB_ITENS_MOVIMENTACAO

                        ' The row index is logged before the row is read, so an error message
                        ' identifies the item row that failed.
                        sLog &= "      . " & k.ToString & vbCrLf
                        With dtItens.AsEnumerable()(k)
                            strIItens.dPER_DESC_1 = CDec(.Item("PER_DESC_1"))
                            strIItens.dPER_DESC_2 = CDec(.Item("PER_DESC_2"))
                            strIItens.dPER_DESC_3 = CDec(.Item("PER_DESC_3"))
                            strIItens.dPER_SITUACAO = CDec(.Item("PER_SITUACAO"))
                            strIItens.dPER_TRIBUTACAO = CDec(.Item("PER_TRIBUTACAO"))
                            strIItens.dQTD_ATENDIDO = CDec(.Item("QTD_ATENDIDO"))
                            strIItens.dQTD_EMBALAGEM = CDec(.Item("QTD_EMBALAGEM"))
                            strIItens.dQTD_ESTOQUE = CDec(.Item("QTD_ESTOQUE"))
                            strIItens.dQTD_ESTOQUE_ANTERIOR = CDec(.Item("QTD_ESTOQUE_ANTERIOR"))
                            strIItens.dQTD_PEDIDO = CDec(.Item("QTD_PEDIDO"))
                            strIItens.dQTD_RECEBIDO = CDec(.Item("QTD_RECEBIDO"))
                            strIItens.dVLR_BASE = CDec(.Item("VLR_BASE"))
                            strIItens.dVLR_COMPRA = CDec(.Item("VLR_COMPRA"))
                            strIItens.dVLR_DESC_1 = CDec(.Item("VLR_DESC_1"))
                            strIItens.dVLR_DESC_2 = CDec(.Item("VLR_DESC_2"))
                            strIItens.dVLR_DESC_3 = CDec(.Item("VLR_DESC_3"))
                            strIItens.dVLR_DESC_CAIXA = CDec(.Item("VLR_DESC_CAIXA"))
                            strIItens.dVLR_DESC_TOTAL = CDec(.Item("VLR_DESC_TOTAL"))
                            strIItens.dVLR_ICMS = CDec(.Item("VLR_ICMS"))
                            strIItens.dVLR_IPI = CDec(.Item("VLR_IPI"))
                            strIItens.dVLR_ITEM = CDec(.Item("VLR_ITEM"))
                            strIItens.dVLR_LIQUIDO = CDec(.Item("VLR_LIQUIDO"))
                            strIItens.dVLR_MVA = CDec(.Item("VLR_MVA"))
                            strIItens.dVLR_PMU = CDec(.Item("VLR_PMU"))
                            strIItens.dVLR_SUBSTITUICAO = CDec(.Item("VLR_SUBSTITUICAO"))
                            strIItens.dVLR_TROCA = CDec(.Item("VLR_TROCA"))
                            strIItens.iDIA_DURACAO = CInt(.Item("DIA_DURACAO"))
                            strIItens.iIDE_SEQFIS = CInt(.Item("IDE_SEQFIS"))
                            strIItens.sCOD_ADMINISTRADOR = .Item("COD_ADMINISTRADOR").ToString.Trim
                            strIItens.sCOD_COFINS = .Item("COD_COFINS").ToString.Trim
                            strIItens.sCOD_LOJA = .Item("COD_LOJA").ToString.Trim
                            strIItens.sCOD_MVA = .Item("COD_MVA").ToString.Trim
                            strIItens.sCOD_OCORRENCIA_ESTOQUE = .Item("COD_OCORRENCIA_ESTOQUE").ToString.Trim
                            strIItens.sCOD_ORIGEM = .Item("COD_ORIGEM").ToString.Trim
                            strIItens.sCOD_PIS = .Item("COD_PIS").ToString.Trim
                            strIItens.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString.Trim
                            strIItens.sCOD_SITUACAO = .Item("COD_SITUACAO").ToString.Trim
                            strIItens.sCOD_TRIBUTACAO = .Item("COD_TRIBUTACAO").ToString.Trim
                            strIItens.sCOD_UNIDADE = .Item("COD_UNIDADE").ToString.Trim
                            strIItens.sCOD_VENDEDOR = .Item("COD_VENDEDOR").ToString.Trim
                            strIItens.sCURVA_ABCQ = .Item("CURVA_ABCQ").ToString.Trim
                            strIItens.sCURVA_ABCV = .Item("CURVA_ABCV").ToString.Trim
                            strIItens.sCURVA_RANKQ = .Item("CURVA_RANKQ").ToString.Trim
                            strIItens.sCURVA_RANKV = .Item("CURVA_RANKV").ToString.Trim
                            strIItens.sDSC_CLASSIFICACAO = .Item("DSC_CLASSIFICACAO").ToString.Trim
                            strIItens.sDSC_OPERACAO = .Item("DSC_OPERACAO").ToString.Trim
                            strIItens.sDSC_PRODUTO = .Item("DSC_PRODUTO").ToString.Trim
                            ' Only DTA_DURACAO is optional and becomes an empty string.
                            ' DTA_MOVIMENTACAO and DTA_ULT_ALTERACAO are converted directly and
                            ' must be present.
                            If .Item("DTA_DURACAO") IsNot DBNull.Value Then
                                strIItens.sDTA_DURACAO = _oData.DToST(CDate(.Item("DTA_DURACAO")), False)
                            Else
                                strIItens.sDTA_DURACAO = String.Empty
                            End If
                            strIItens.sDTA_MOVIMENTACAO = _oData.DToST(CDate(.Item("DTA_MOVIMENTACAO")), False)
                            strIItens.sDTA_ULT_ALTERACAO = _oData.DToST(CDate(.Item("DTA_ULT_ALTERACAO").ToString.Trim), False)
                            strIItens.sFLG_CGCPF = .Item("FLG_CGCPF").ToString.Trim
                            strIItens.sFLG_COFINS = .Item("FLG_COFINS").ToString.Trim
                            strIItens.sFLG_CONTROLE = .Item("FLG_CONTROLE").ToString.Trim
                            strIItens.sFLG_KIT = .Item("FLG_KIT").ToString.Trim
                            strIItens.sFLG_MOVIMENTACAO = .Item("FLG_MOVIMENTACAO").ToString.Trim
                            strIItens.sFLG_OPERACAO = .Item("FLG_OPERACAO").ToString.Trim
                            strIItens.sFLG_PIS = .Item("FLG_PIS").ToString.Trim
                            strIItens.sFLG_PREMIO = .Item("FLG_PREMIO").ToString.Trim
                            strIItens.sFLG_PRIMEIRO = .Item("FLG_PRIMEIRO").ToString.Trim
                            strIItens.sIDE_MAQUINA = .Item("IDE_MAQUINA").ToString.Trim
                            strIItens.sNRO_CFOP = .Item("NRO_CFOP").ToString.Trim
                            strIItens.sNRO_CGCPF = .Item("NRO_CGCPF").ToString.Trim
                            strIItens.sNRO_CRM = .Item("NRO_CRM").ToString.Trim
                            strIItens.sNRO_LOTE = .Item("NRO_LOTE").ToString.Trim
                            strIItens.sNRO_MOVIMENTACAO = .Item("NRO_MOVIMENTACAO").ToString.Trim
                            strIItens.sSTS_ITEM_MOVIMENTACAO = .Item("STS_ITEM_MOVIMENTACAO").ToString.Trim
                        End With
                        ' The item is added only after all its fields are set, so a row that
                        ' throws partway is never added. Rows before it stay in the list.
                        strItensNota.Add(strIItens)
                    Next
                End If
            End If
        Catch ex As Exception
            ' The new exception carries the method name, the inner message and, when any stage was
            ' reached, the log text.
            Throw New Exception("PreencheNota - " & vbCrLf & ex.Message & If(sLog <> "", vbCrLf & sLog, ""))
        End Try
    End Sub
#End Region

#Region "GeraLinha"
    ''' <summary>
    ''' Assigns each product in drProd, in the given order, to a band from drQtd (PER_ABC threshold,
    ''' FLG_ABC letter) by its cumulative percentage of dTotal. Each product is recorded through
    ''' AdicionaProd with its position i + 1. Example with dTotal 100, bands A 80, B 15, C 5 and
    ''' quantities 50, 30, 15, 5: 50 and 80 percent stay in A; 95 exceeds 80, so the band moves to B
    ''' and restarts at 15; 20 exceeds 15, so the band moves to C at 5. The result is A, A, B, C.
    ''' </summary>
    Private Sub Quantidade(ByRef dtResult As DataTable, ByRef sbLinha As StringBuilder, ByVal drProd() As DataRow, ByVal drQtd() As DataRow, ByVal dTotal As Decimal, ByVal sQtd As String, ByVal sVlr As String, ByVal sCodLinha As String)
        Dim dValorR As Decimal
        Dim dTotal1 As Decimal
        Dim dPorc As Decimal
        Dim dPorcAnt As Decimal
        Dim _sCodLoja As String = New String("")
        Dim sCurva As String = New String("")
        Dim sCodProduto As String = New String("")

        Try
            ' dValorR is the running quantity within the current band. dTotal1 is its percentage.
            ' dPorcAnt holds the previous percentage, and dAnterior holds the previous product's
            ' quantity, which is used to keep ties together.
            dValorR = 0
            Dim iFaixa As Integer = 0
            Dim dAnterior As Decimal = 0
            dPorcAnt = 0
            dTotal1 = 0

            For i As Integer = 0 To drProd.Length - 1
                ' A product with zero quantity ends the walk: one update line with "999999" marks
                ' is appended and later products get no row.
                If drProd(i).Item("QTD_VENDIDO") = 0 Then
                    sbLinha.AppendLine(ClassCommand.UpdateCurvaLinha(sQtd, "999999", sVlr, "999999", sCodLinha, ProPublicas.sCodLoja))
                    Exit For
                End If

                ' The first band is read from drQtd(0), so drQtd must have at least one row or the
                ' index fails and the error is rethrown.
                dPorc = CDec(drQtd(iFaixa).Item("PER_ABC"))
                sCurva = drQtd(iFaixa).Item("FLG_ABC")
                dValorR += drProd(i).Item("QTD_VENDIDO")
                dPorcAnt = dTotal1
                ' A zero total divides by 1 instead of failing, so percentages then equal 100
                ' times the raw quantity.
                dTotal1 = CDec((CDec(100) * dValorR) / IIf(dTotal = 0, 1, dTotal))

                ' The product that first crosses the threshold is clamped to it and stays in the
                ' current band. For example, with a threshold of 80, cumulative shares of 50 then
                ' 90 give 80, so the second product is still A. No clamp happens when the previous
                ' share already equals the threshold.
                If dTotal1 > dPorc AndAlso dPorcAnt < dPorc Then
                    dTotal1 = dPorc
                End If

                ' Reaching exactly 100 percent within the current band records the product with
                ' its band in both slots, appends the update line and stops.
                If dTotal1 = 100 Then
                    AdicionaProd(dtResult, drProd(i).Item("COD_PRODUTO"), ProPublicas.sCodLoja, sCurva, i + 1, sCurva, i + 1, sCodLinha)
                    sbLinha.AppendLine(ClassCommand.UpdateCurvaLinha(sQtd, "999999", sVlr, "999999", sCodLinha, ProPublicas.sCodLoja))
                    Exit For
                End If

                ' A product whose quantity equals the previous one keeps the current band even
                ' above the threshold, so equal sellers are not split across bands.
                If dTotal1 <= dPorc OrElse dAnterior = drProd(i).Item("QTD_VENDIDO") Then
                    dAnterior = drProd(i).Item("QTD_VENDIDO")
                    AdicionaProd(dtResult, drProd(i).Item("COD_PRODUTO"), ProPublicas.sCodLoja, sCurva, i + 1, String.Empty, String.Empty, sCodLinha)
                Else
                    ' The band index stops at the last row of drQtd, so extra products fall into
                    ' the final band instead of indexing past it.
                    If iFaixa < drQtd.Length - 1 Then
                        iFaixa += 1
                    End If
                    ' On a band change the running total restarts from this product alone, so
                    ' later percentages are measured within the new band, not cumulatively.
                    dValorR = 0
                    dPorc = CDec(drQtd(iFaixa).Item("PER_ABC"))
                    sCurva = drQtd(iFaixa).Item("FLG_ABC")
                    dValorR += drProd(i).Item("QTD_VENDIDO")
                    dTotal1 = CDec((CDec(100) * dValorR) / IIf(dTotal = 0, 1, dTotal))

                    dAnterior = drProd(i).Item("QTD_VENDIDO")
                    AdicionaProd(dtResult, drProd(i).Item("COD_PRODUTO"), ProPublicas.sCodLoja, sCurva, i + 1, String.Empty, String.Empty, sCodLinha)
                End If
            Next
        Catch ex As Exception
            ' The caller sees "Quantidade" followed by the original message. Rows already added to
            ' dtResult and lines already appended to sbLinha remain.
            Throw New Exception("Quantidade" & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Opens the FormImp001 report modally only when _bTravado is False. The dialog is disposed in
    ''' Finally whether or not it was shown or failed, and errors are reported in a message box
    ''' instead of being thrown.
    ''' </summary>
    Private Sub Relatorio()
        Dim Tela As New FormImp001
        Try
            If _bTravado = False Then
                Tela.ShowDialog(Me)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Relatório", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Tela.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' When _bUp is False, the result of Fechar() is stored in _bFechamento and decides whether the
    ''' form closes. When _bUp is True, the form closes without calling Fechar.
    ''' </summary>
    Private Sub Sair()
        Try
            If _bUp = False Then
                _bFechamento = Fechar()
                If _bFechamento = True Then
                    Close()
                End If
            Else
                Close()
            End If
        Catch ex As Exception
            ' Errors from Fechar or Close are shown to the user and the form stays open.
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
