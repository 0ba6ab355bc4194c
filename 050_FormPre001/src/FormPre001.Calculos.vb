' Price calculations for the FormPre001 form. CalcPromo checks a product's registered sale price,
' turns one row of an imported promotion table into a promotional price and a discount percentage,
' and appends a filled copy of that row to an auxiliary table passed by reference. CalculaValores
' takes an INSERT or UPDATE statement text for TB_PRODUTO_ESTOQUE and adds or substitutes
' packaging, conversor, margin, sale and purchase values, working out the missing ones from those
' it was given. Both methods report errors in a message box inside their Catch block and signal
' failure through their result: False or an empty string. They read form-level members objAUX,
' iCasasVlr and _sFixa, and CalcPromo also writes _Aux.
Imports Conexao.Conexao
Imports Auxiliares.Publicas
Imports Produto_Etiqueta.ProEtiquetas
Imports System.Data.OleDb
Imports Almevik.ProPublicas
Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region


#Region "Funções"

    ''' <summary>
    ''' Calcula o Desconto e o Valor Promocional do Produto
    ''' </summary>
    Private Function CalcPromo(ByVal drProd() As DataRow, ByRef dtAux As DataTable, ByVal dtArq As DataTable, ByVal iArq As Integer, ByVal sTpPromo As String) As Boolean

        Dim dDesconto As Decimal = 0
        Dim dValor As Decimal = 0
        Dim sProduto As String = String.Empty

        Try
            ' The result is True only when the first product row has a positive VALOR_VENDA. Only
            ' drProd(0) is read. If this line throws, for example on an empty array, the function
            ' keeps its default of False.
            CalcPromo = drProd(0)("VALOR_VENDA") > 0

            If Not CalcPromo Then
                sProduto = CStr(drProd(0)("DSC_PRODUTO"))
                MessageBox.Show(Me, "Produto " + sProduto + " Com Valor de Venda Zerado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            ' NRO_DESCONTO in row iArq means different things by type. For "F" it is a fixed
            ' promotional price. For "P" it is a percentage scaled by 1000. Any other code gives a
            ' zero discount, so no row is added.
            Select Case sTpPromo
                Case "F"
                    ' If the registered price is below the promotional price, the registered price
                    ' is kept and the discount is 0. No row gets added, but the function still
                    ' returns True.
                    If drProd(0)("VALOR_VENDA") < dtArq.AsEnumerable.ElementAtOrDefault(iArq)("NRO_DESCONTO") Then
                        dValor = objAUX.FormatDec(CStr(drProd(0)("VALOR_VENDA")), iCasasVlr, True)
                        dDesconto = 0
                        MessageBox.Show(Me, drProd(0)("DSC_PRODUTO") & " Valor de Cadastro R$ " & objAUX.FormatDec(CStr(drProd(0)("VALOR_VENDA")), iCasasVlr, True) & " Inferior a Promoção R$ " & objAUX.FormatDec(CStr(dtArq.AsEnumerable.ElementAtOrDefault(iArq)("NRO_DESCONTO")), iCasasVlr, True), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        dValor = objAUX.FormatDec(CStr(dtArq.AsEnumerable.ElementAtOrDefault(iArq)("NRO_DESCONTO")), iCasasVlr, True)
                        If drProd(0)("VALOR_VENDA") > 0 Then
                            ' Discount as a percentage of the registered price. For example,
                            ' registered 10 and promo 8 gives 100 - (8 / 10 * 100) = 20.
                            dDesconto = 100 - ((dtArq.AsEnumerable.ElementAtOrDefault(iArq)("NRO_DESCONTO") / drProd(0)("VALOR_VENDA")) * 100)
                        Else
                            dDesconto = 0
                        End If
                    End If
                    ' _Aux keeps the kind of promotion last handled: "F" for a fixed price, "D"
                    ' for a percentage. It is set even when no row is appended.
                    _Aux = "F"

                Case "P"
                    ' The stored value is divided by 1000 to get a percentage. For example, 15000
                    ' gives 15.
                    dDesconto = dtArq.AsEnumerable.ElementAtOrDefault(iArq)("NRO_DESCONTO") / 1000
                    ' Promotional price is the registered price minus the percentage. For example,
                    ' 20 - (20 * 15) / 100 = 17.
                    dValor = drProd(0)("VALOR_VENDA") - (Convert.ToDecimal(drProd(0)("VALOR_VENDA") * dDesconto) / 100)
                    _Aux = "D"

                Case Else
                    dDesconto = 0
                    dValor = 0
            End Select

            ' Only a positive discount appends a row. A promo price equal to the registered price
            ' gives 0 and adds nothing.
            If dDesconto > 0 Then
                dtAux.Rows.Add()

                ' Columns are copied by index, so dtAux must hold at least dtArq's columns, in the
                ' same order.
                For iCol As Integer = 0 To dtArq.Columns.Count - 1
                    dtAux.Rows(dtAux.Rows.Count - 1)(iCol) = dtArq.Rows(iArq)(iCol)
                Next

                ' These overwrite the copied values with the computed ones. Discount and
                ' promotional price are formatted to 2 decimals; the registered price uses
                ' iCasasVlr decimals.
                dtAux.Rows(dtAux.Rows.Count - 1)("NRO_DESCONTO") = objAUX.FormatDec(CStr(dDesconto), 2, True)
                dtAux.Rows(dtAux.Rows.Count - 1)("DSC_PRODUTO") = drProd(0)("DSC_PRODUTO")
                dtAux.Rows(dtAux.Rows.Count - 1)("CADASTRO_VENDA") = Convert.ToDecimal(objAUX.FormatDec(CStr(drProd(0)("VALOR_VENDA")), iCasasVlr, True))
                dtAux.Rows(dtAux.Rows.Count - 1)("VALOR_VENDA") = objAUX.FormatDec(CStr(dValor), 2, True)

                ' A non-empty form-level _sFixa overrides the product's own FLG_MARGEM flag for
                ' every row added.
                If _sFixa = String.Empty Then
                    dtAux.Rows(dtAux.Rows.Count - 1)("FIXA") = drProd(0)("FLG_MARGEM")
                Else
                    dtAux.Rows(dtAux.Rows.Count - 1)("FIXA") = _sFixa
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CalcPromo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Calcula o Preço de Venda e Margem
    ''' </summary>
    Private Function CalculaValores(ByVal sAux As String, ByVal sFuncao As String, ByVal sFixa As String, ByVal dVenda As Decimal, ByVal dCompra As Decimal, ByVal dEmbalagem As Decimal, ByRef dMargem As Decimal _
                                    , ByVal dVendaCadastro As Decimal, ByVal dCompraCad As Decimal) As String
        '============================================
        ' FUNCÃO PARA CALCULAR 
        '============================================

        Dim iPos As Integer = 0
        Dim sEmbalagem As New String(String.Empty)
        Dim sMargem As New String(String.Empty)
        Dim sVlrVenda As New String(String.Empty)
        Dim sAuxVendU As New String(String.Empty)
        Dim dValor As Decimal = 0

        Try
            ' Empty is the result when the statement lacks the expected table prefix. An sFuncao
            ' other than INSERIR or UPDATE matches no case and falls through, returning sAux
            ' unchanged.
            CalculaValores = String.Empty

            Dim bEmb As Boolean
            Dim bCom As Boolean
            Dim bVen As Boolean
            Dim bMar As Boolean

            ' The function name is compared without regard to case.
            Select Case sFuncao.ToUpper
                Case "INSERIR"

                    iPos = 0
                    bEmb = False : bCom = False : bVen = False : bMar = False
                    ' Prefix variants are tried from most spaced to least. The number added is the
                    ' length of the matched text, so iPos lands just past the opening parenthesis.
                    ' This search is case-sensitive, unlike the column searches below.
                    If sAux.IndexOf(" INSERT INTO TB_PRODUTO_ESTOQUE ( ") >= 0 Then
                        iPos = sAux.IndexOf(" INSERT INTO TB_PRODUTO_ESTOQUE ( ") + 34
                    ElseIf sAux.IndexOf("INSERT INTO TB_PRODUTO_ESTOQUE ( ") >= 0 Then
                        iPos = sAux.IndexOf("INSERT INTO TB_PRODUTO_ESTOQUE ( ") + 33
                    ElseIf sAux.IndexOf("INSERT INTO TB_PRODUTO_ESTOQUE(") >= 0 Then
                        iPos = sAux.IndexOf("INSERT INTO TB_PRODUTO_ESTOQUE(") + 31
                    Else
                        Exit Function
                    End If

                    ' Each flag is true when the column name appears anywhere in the upper-cased
                    ' text. In that case its value is expected as an @ placeholder to replace;
                    ' otherwise both column and value are inserted.
                    bEmb = sAux.ToUpper.IndexOf("QTA_EMBALAGEM") >= 0
                    bCom = sAux.ToUpper.IndexOf("VALOR_COMPRA") >= 0
                    bVen = sAux.ToUpper.IndexOf("VALOR_VENDA") >= 0
                    bMar = sAux.ToUpper.IndexOf("PER_MARGEM") >= 0

                    Dim bConv As Boolean = sAux.ToUpper.IndexOf("PER_CONVERSOR") >= 0

                    ' Missing columns are inserted at the start of the column list. Each insertion
                    ' advances iPos by exactly the inserted length, so the next one follows it.
                    ' The values below must be inserted in this same order: packaging, conversor,
                    ' margin, sale, purchase.
                    If Not bEmb Then sAux = sAux.Substring(0, iPos) + " QTA_EMBALAGEM , " + sAux.Substring(iPos, sAux.Length - iPos) : iPos = iPos + 17
                    If Not bConv Then sAux = sAux.Substring(0, iPos) + " PER_CONVERSOR , " + sAux.Substring(iPos, sAux.Length - iPos) : iPos = iPos + 17

                    If Not bMar Then sAux = sAux.Substring(0, iPos) + " PER_MARGEM , " + sAux.Substring(iPos, sAux.Length - iPos) : iPos = iPos + 14
                    If Not bVen Then sAux = sAux.Substring(0, iPos) + " VALOR_VENDA , " + sAux.Substring(iPos, sAux.Length - iPos) : iPos = iPos + 15
                    If Not bCom Then sAux = sAux.Substring(0, iPos) + " VALOR_COMPRA , " + sAux.Substring(iPos, sAux.Length - iPos) : iPos = iPos + 16

                    ' iPos then moves to just past the VALUES opening found after the table name.
                    ' Three spacing variants are tried, and each offset is the length of the text
                    ' matched.
                    iPos = sAux.IndexOf("TB_PRODUTO_ESTOQUE") + 18

                    If iPos >= 0 Then
                        If sAux.Substring(iPos, sAux.Length - iPos).IndexOf(" ) VALUES ( ") >= 0 Then
                            iPos = sAux.Substring(iPos, sAux.Length - iPos).IndexOf(" ) VALUES ( ") + iPos + 12
                        ElseIf sAux.Substring(iPos, sAux.Length - iPos).IndexOf(") VALUES (") >= 0 Then
                            iPos = sAux.Substring(iPos, sAux.Length - iPos).IndexOf(") VALUES (") + iPos + 10
                        ElseIf sAux.Substring(iPos, sAux.Length - iPos).IndexOf(")VALUES(") >= 0 Then
                            iPos = sAux.Substring(iPos, sAux.Length - iPos).IndexOf(")VALUES(") + iPos + 8
                        End If
                    End If

                    ' Zero packaging becomes 1. This keeps the divisions below from failing and
                    ' writes 1 into the statement.
                    If dEmbalagem = 0 Then dEmbalagem = 1

                    If Not bEmb Then
                        ' Each number is written with its decimal comma replaced by a dot, so
                        ' culture text such as "1,5" becomes the SQL literal 1.5. iPos moves past
                        ' the value and the " , " separator.
                        sAux = sAux.Substring(0, iPos) + dEmbalagem.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                        iPos = iPos + dEmbalagem.ToString.Replace(",", ".").Length + 3
                    Else
                        sAux = sAux.Replace("@QTA_EMBALAGEM", dEmbalagem.ToString.Replace(",", "."))
                    End If

                    If Not bConv Then
                        ' The conversor is always 1, whether inserted or placed in @PER_CONVERSOR.
                        sAux = sAux.Substring(0, iPos) + " 1 , " + sAux.Substring(iPos, sAux.Length - iPos)
                        iPos = iPos + 5
                    Else
                        sAux = sAux.Replace("@PER_CONVERSOR", "1")
                    End If

                    '-------- FIXA --------------------------
                    If sFixa.ToUpper = "S" Then

                        '------ CALCULA MARGEM -----------

                        If dMargem = 0 AndAlso dVenda > 0 AndAlso dCompra > 0 Then

                            ' Fixed mode derives a margin only when the caller passed none, and it
                            ' uses the unit cost. For example, purchase 12, packaging 12 and sale
                            ' 1.5 give a unit cost of 1, so 150 - 100 = 50. dMargem is ByRef, so
                            ' the caller sees the value.
                            dMargem = objAUX.FormatDec((((dVenda * 100) / (dCompra / dEmbalagem)) - 100), 4, True)

                        End If

                        If dMargem < 0 Then dMargem = 0

                        If Not bMar Then
                            sAux = sAux.Substring(0, iPos) + dMargem.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos = iPos + dMargem.ToString.Replace(",", ".").Length + 3
                        Else
                            sAux = sAux.Replace("@PER_MARGEM", dMargem.ToString.Replace(",", "."))
                        End If

                        'CALCULA O PREÇO DE VENDA ( Feito assim, pois precisa calcular todas as possibilidades : Se Tem Compra e Margem; Se Tem VALOR_COMPRA e 0 em Margem)

                        If dCompra > 0 Then

                            ' With a purchase price, sale is purchase plus margin, divided by
                            ' packaging. For example, (12 * 50 / 100 + 12) / 12 = 1.5.
                            dValor = ((dCompra * dMargem) / 100) + dCompra
                            dValor = dValor / dEmbalagem

                            If Not bVen Then
                                sAux = sAux.Substring(0, iPos) + dValor.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                                iPos = iPos + dValor.ToString.Replace(",", ".").Length + 3
                            Else
                                sAux = sAux.Replace("@VALOR_VENDA", dValor.ToString.Replace(",", "."))
                            End If

                            If Not bCom Then
                                sAux = sAux.Substring(0, iPos) + dCompra.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                                iPos = iPos + dCompra.ToString.Replace(",", ".").Length + 3
                            Else
                                sAux = sAux.Replace("@VALOR_COMPRA", dCompra.ToString.Replace(",", "."))
                            End If

                        Else
                            ' Without a purchase price, the given sale is written and the purchase
                            ' is worked back. For example, sale 1.5 at margin 50 gives 1.5 * 100 /
                            ' 150 = 1, times packaging 12 = 12.
                            If Not bVen Then
                                sAux = sAux.Substring(0, iPos) + dVenda.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                                iPos = iPos + dVenda.ToString.Replace(",", ".").Length + 3
                            Else
                                sAux = sAux.Replace("@VALOR_VENDA", dVenda.ToString.Replace(",", "."))
                            End If
                            If dMargem < 0 Then dMargem = 0
                            dValor = ((dVenda * 100) / (100 + dMargem))
                            dValor = dValor * dEmbalagem
                            If Not bCom Then
                                sAux = sAux.Substring(0, iPos) + dValor.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                                iPos = iPos + dValor.ToString.Replace(",", ".").Length + 3
                            Else
                                sAux = sAux.Replace("@VALOR_COMPRA", dValor.ToString.Replace(",", "."))
                            End If
                        End If

                    Else

                        'CALCULA A MARGEM

                        If dCompra > 0 AndAlso (dVendaCadastro > 0 OrElse dVenda > 0) Then
                            If dVenda > 0 Then
                                dMargem = objAUX.FormatDec((((dVenda * 100) / dCompra) - 100), 4, True)
                            Else
                                If dVendaCadastro > 0 Then
                                    dMargem = objAUX.FormatDec((((dVendaCadastro * 100) / dCompra) - 100), 4, True)
                                End If
                            End If
                        Else
                            ' Reached when there is no positive purchase price, or no positive
                            ' sale price of either kind. A supplied margin then fills whichever
                            ' price is missing. For example, sale 15 at margin 50 gives purchase
                            ' 10.
                            If dMargem > 0 Then
                                'CALCULA O PREÇO COMPRA

                                If dCompra > 0 Then
                                    dVenda = ((dCompra * dMargem) / 100) + dCompra

                                ElseIf dVenda > 0 Then
                                    dCompra = (dVenda * 100) / (100 + dMargem)

                                End If

                            Else

                                'NÃO TEM PREÇO COMPRA, MARGEM NEM PREÇO DE VENDA
                                dMargem = 0

                                ' With no margin, the missing price copies the other, so a zero
                                ' margin matches equal prices.
                                If dVenda > 0 Then
                                    dCompra = dVenda
                                Else
                                    dVenda = dCompra
                                End If

                            End If

                        End If

                        ' Margin, sale and purchase follow the same insert-or-replace pattern, in
                        ' the order the columns were inserted.
                        If Not bMar Then
                            sAux = sAux.Substring(0, iPos) + dMargem.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos = iPos + dMargem.ToString.Replace(",", ".").Length + 3
                        Else
                            sAux = sAux.Replace("@PER_MARGEM", dMargem.ToString.Replace(",", "."))
                        End If

                        If Not bVen Then
                            sAux = sAux.Substring(0, iPos) + dVenda.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos = iPos + dVenda.ToString.Replace(",", ".").Length + 3
                        Else
                            ' A VALOR_VENDA placeholder falls back to dVendaCadastro, then to "0".
                            ' The inserted-value branch above writes dVenda as it stands.
                            If dVenda > 0 Then
                                sAux = sAux.Replace("@VALOR_VENDA", dVenda.ToString.Replace(",", "."))
                            ElseIf dVendaCadastro > 0 Then
                                sAux = sAux.Replace("@VALOR_VENDA", dVendaCadastro.ToString.Replace(",", "."))
                            Else
                                sAux = sAux.Replace("@VALOR_VENDA", "0")
                            End If
                        End If

                        If Not bCom Then
                            sAux = sAux.Substring(0, iPos) + dCompra.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos = iPos + dCompra.ToString.Replace(",", ".").Length + 3
                        Else
                            sAux = sAux.Replace("@VALOR_COMPRA", dCompra.ToString.Replace(",", "."))
                        End If

                    End If

                Case "UPDATE"
                    bEmb = False : bCom = False : bVen = False : bMar = False
                    iPos = 0

                    ' iPos lands just past SET. New assignments are placed at the front of the SET
                    ' list, each ending in a comma so the caller's own assignments follow.
                    If sAux.IndexOf("UPDATE TB_PRODUTO_ESTOQUE SET ") >= 0 Then
                        iPos = sAux.IndexOf("UPDATE TB_PRODUTO_ESTOQUE SET ") + 30
                    ElseIf sAux.IndexOf("UPDATE TB_PRODUTO_ESTOQUE SET") >= 0 Then
                        iPos = sAux.IndexOf("UPDATE TB_PRODUTO_ESTOQUE SET") + 29
                    Else
                        Exit Function
                    End If

                    bEmb = sAux.ToUpper.IndexOf("QTA_EMBALAGEM") >= 0
                    bCom = sAux.ToUpper.IndexOf("VALOR_COMPRA") >= 0
                    bVen = sAux.ToUpper.IndexOf("VALOR_VENDA") >= 0
                    bMar = sAux.ToUpper.IndexOf("PER_MARGEM") >= 0
                    Dim iConver As Integer = sAux.ToUpper.IndexOf("PER_CONVERSOR")

                    ' With zero packaging no QTA_EMBALAGEM assignment is added; 1 is used only to
                    ' fill a placeholder and in later expressions. sEmbalagem keeps the text for
                    ' the VALOR_VENDA expression.
                    If dEmbalagem <> 0 Then
                        If Not bEmb Then
                            sEmbalagem = dEmbalagem.ToString.Replace(",", ".")
                            sAux = sAux.Substring(0, iPos) + " QTA_EMBALAGEM = " + dEmbalagem.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos += dEmbalagem.ToString.Replace(",", ".").Length + 19
                        Else
                            sEmbalagem = dEmbalagem.ToString.Replace(",", ".")
                            sAux = sAux.Replace("@QTA_EMBALAGEM", dEmbalagem.ToString.Replace(",", "."))
                        End If
                    Else
                        dEmbalagem = 1
                        sEmbalagem = dEmbalagem.ToString.Replace(",", ".")
                        sAux = sAux.Replace("@QTA_EMBALAGEM", dEmbalagem.ToString.Replace(",", "."))
                    End If

                    '(( Valor_venda * Percent ) / 100) + Valor_venda ) / Embalagem

                    If sFixa.ToUpper <> "S" Then 'UTILIZADA NA VERIFICAÇÃO DE PREÇO E VALOR DO SELECT DOS PRODUTOS

                        ' Without fixed mode the margin comes from the first available pair:
                        ' current purchase and sale, current purchase and registered sale,
                        ' registered purchase and current sale, then registered purchase and
                        ' registered sale. For example, purchase 24, packaging 12 and sale 3 give
                        ' 3 * 100 / 2 - 100 = 50.
                        If dCompra > 0 AndAlso dVenda > 0 Then
                            dMargem = objAUX.FormatDec((((dVenda * 100) / (dCompra / dEmbalagem)) - 100), 4, True)
                        ElseIf dCompra > 0 AndAlso dVendaCadastro > 0 Then
                            dMargem = objAUX.FormatDec((((dVendaCadastro * 100) / (dCompra / dEmbalagem)) - 100), 4, True)
                        ElseIf dCompraCad > 0 AndAlso dVenda > 0 Then
                            dMargem = objAUX.FormatDec((((dVenda * 100) / (dCompraCad / dEmbalagem)) - 100), 4, True)
                        ElseIf dCompraCad > 0 AndAlso dVendaCadastro > 0 Then
                            dMargem = objAUX.FormatDec((((dVendaCadastro * 100) / (dCompraCad / dEmbalagem)) - 100), 4, True)
                        End If

                        If dMargem < 0 Then dMargem = 0

                        ' The computed margin is kept between 0 and 999.99. In fixed mode the
                        ' caller's margin passes through without these limits.
                        If dMargem >= 1000 Then
                            dMargem = 999.99D
                        End If
                    End If

                    ' A zero margin never adds a PER_MARGEM assignment; it only fills a
                    ' placeholder.
                    If dMargem <> 0 Then
                        If Not bMar Then
                            sMargem = dMargem.ToString.Replace(",", ".")
                            sAux = sAux.Substring(0, iPos) + " PER_MARGEM = " + dMargem.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos += dMargem.ToString.Replace(",", ".").Length + 17
                        Else
                            sMargem = dMargem.ToString.Replace(",", ".")
                            sAux = sAux.Replace("@PER_MARGEM", dMargem.ToString.Replace(",", "."))
                        End If
                    Else
                        sMargem = dMargem.ToString.Replace(",", ".")
                        sAux = sAux.Replace("@PER_MARGEM", sMargem)
                    End If

                    If dCompra <> 0 Then

                        If Not bCom Then
                            sAux = sAux.Substring(0, iPos) + " VALOR_COMPRA = " + dCompra.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos += dCompra.ToString.Replace(",", ".").Length + 19
                        Else
                            sAux = sAux.Replace("@VALOR_COMPRA", dCompra.ToString.Replace(",", "."))
                        End If

                        If Not bVen Then
                            ' With a purchase price, VALOR_VENDA is sent as an expression for the
                            ' database to evaluate, such as "((( 12 * 50 ) / 100) + 12 ) / 12".
                            ' The iPos step adds the fixed text length to the lengths of the
                            ' values.
                            sAux = sAux.Substring(0, iPos) + " VALOR_VENDA = ((( " + dCompra.ToString.Replace(",", ".") + " * " + sMargem + " ) / 100) + " + dCompra.ToString.Replace(",", ".") + " ) / " + sEmbalagem + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                            iPos += (dCompra.ToString.Replace(",", ".").Length * 2) + 42 + sMargem.Length + sEmbalagem.Length
                        Else
                            sAuxVendU = String.Empty
                            sAuxVendU = "((( " + dCompra.ToString.Replace(",", ".") + " * " + sMargem + " ) / 100) + " + dCompra.ToString.Replace(",", ".") + " ) / " + sEmbalagem
                            sAux = sAux.Replace("@VALOR_VENDA", sAuxVendU)
                        End If

                    Else

                        If Not bVen Then
                            If dVenda > 0 Then
                                ' A new sale price also updates VALOR_VENDA_ANTERIOR and
                                ' DTA_ALTERACAO_VENDA, through CASE tests against the stored
                                ' VALOR_VENDA. In an SQL UPDATE, right-hand column references read
                                ' the row's values from before the update, so the old price is
                                ' what gets saved.
                                sAux = sAux.Substring(0, iPos) + " VALOR_VENDA = " + dVenda.ToString.Replace(",", ".") + " , " _
                                    + " VALOR_VENDA_ANTERIOR = CASE WHEN VALOR_VENDA <> " + dVenda.ToString.Replace(",", ".") + " THEN VALOR_VENDA ELSE VALOR_VENDA_ANTERIOR END, " + vbNewLine _
                                    + " DTA_ALTERACAO_VENDA = CASE WHEN VALOR_VENDA <> " + dVenda.ToString.Replace(",", ".") + " THEN GETDATE() ELSE DTA_ALTERACAO_VENDA END, " + vbNewLine _
                                    + sAux.Substring(iPos, sAux.Length - iPos)

                                ' These three steps add the lengths of the three inserted
                                ' assignment segments, including the line breaks.
                                iPos += dVenda.ToString.Replace(",", ".").Length + 18
                                iPos = iPos + 49 + dVenda.ToString.Replace(",", ".").Length + 49 + vbNewLine.Length
                                iPos = iPos + 48 + dVenda.ToString.Replace(",", ".").Length + 46 + vbNewLine.Length
                            ElseIf dVendaCadastro > 0 Then
                                ' The registered-sale fallback writes no price history. When
                                ' neither sale value is positive, no VALOR_VENDA assignment is
                                ' added.
                                sAux = sAux.Substring(0, iPos) + " VALOR_VENDA = " + dVendaCadastro.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                                iPos += dVendaCadastro.ToString.Replace(",", ".").Length + 18
                            End If
                        Else
                            If dVenda > 0 Then
                                sAux = sAux.Replace("@VALOR_VENDA", dVenda.ToString.Replace(",", "."))
                            Else
                                sAux = sAux.Replace("@VALOR_VENDA", dVendaCadastro.ToString.Replace(",", "."))
                            End If
                        End If

                        ' The purchase price is worked back in SQL from sale, margin and
                        ' packaging. For example, "( 1.5 * 100) / ( 100 + 50 ) * 12" gives 12.
                        ' dVendaCadastro is used when dVenda is not positive.
                        If Not bCom Then
                            If dVenda > 0 Then
                                sAux = sAux.Substring(0, iPos) + " VALOR_COMPRA = ( " + dVenda.ToString.Replace(",", ".") + " * 100) / ( 100 + " + sMargem + " ) * " + dEmbalagem.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                                iPos += dVendaCadastro.ToString.Replace(",", ".").Length + 44 + sMargem.Length + dEmbalagem.ToString.Replace(",", ".").Length
                            Else
                                sAux = sAux.Substring(0, iPos) + " VALOR_COMPRA = ( " + dVendaCadastro.ToString.Replace(",", ".") + " * 100) / ( 100 + " + sMargem + " ) * " + dEmbalagem.ToString.Replace(",", ".") + " , " + sAux.Substring(iPos, sAux.Length - iPos)
                                iPos += dVenda.ToString.Replace(",", ".").Length + 44 + sMargem.Length + dEmbalagem.ToString.Replace(",", ".").Length
                            End If
                        Else
                            sAuxVendU = String.Empty
                            If dVenda > 0 Then
                                sAuxVendU = "( " + dVenda.ToString.Replace(",", ".") + " * 100) / ( 100 + " + sMargem + ") * " + dEmbalagem.ToString.Replace(",", ".")
                            Else
                                sAuxVendU = "( " + dVendaCadastro.ToString.Replace(",", ".") + " * 100) / ( 100 + " + sMargem + ") * " + dEmbalagem.ToString.Replace(",", ".")
                            End If
                            sAux = sAux.Replace("@VALOR_COMPRA", sAuxVendU)
                        End If

                    End If
            End Select
            ' Returns the rewritten statement. Any exception instead yields an empty string plus a
            ' message, and callers should treat empty as failure.
            CalculaValores = sAux
        Catch ex As Exception
            CalculaValores = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro CalculaValores", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region
End Class
