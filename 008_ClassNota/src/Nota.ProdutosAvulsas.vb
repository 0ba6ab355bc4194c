' Turns the items of a parsed NFe into product records and text lines, and builds a stock-update
' SQL command for one item of an Envio. MontaProdutosAvulsas walks every det of the TNFe in order.
' For each item it calls GetDadosImposto, fills a NotaProduto, and appends one line to sArquivo: a
' "10" fixed-width block, then "|"-separated semicolon sections. It adds the item's values to the
' Db_Nota totals and to strProduto. After the loop it may append a "15natOp=" line.
' MontaSQLEstoqueProduto stands alone: it takes the ClassComando.UpdateEstoque template and fills
' its placeholders through Parametro.
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Auxiliares.FrmShowAlert
Imports Auxiliares.Publicas
Imports ClassNota.Invoicy
Imports ClassNota.NFeSefaz
Imports Conexao

Partial Public Class Nota


    ''' <summary>
    ''' Results come back through the ByRef arguments. sArquivo only grows, strProduto gets one
    ''' entry per det, and strNota's totals are added to. The caller's iDescricao is overwritten
    ''' from the ini before it is used, so the passed value has no effect.
    ''' </summary>
    Friend Shared Sub MontaProdutosAvulsas(ByRef sArquivo As String, ByRef oXML As TNFe, ByRef strProduto As List(Of NotaProduto), ByVal iDescricao As Integer, ByVal sUsuario As String, ByRef oMsg As Auxiliares.FrmShowAlert, ByRef strNota As Db_Nota, sOperacao As String)
        Dim start As System.Text.StringBuilder = New StringBuilder()

        Dim strProdutoAvulsa As NotaProduto

        Dim strDadosImpostoProd As strDadosImposto

        Dim dVlrDesconto As Decimal = New Decimal()
        Dim dValorProduto As Decimal = New Decimal()

        Dim strProdutoAtual As Object = New Object()

        Dim sFinalidade As String = ""
        Dim sNotaReferencia As String = ""

        Dim x1, x2, x3, x4 As String

        x1 = New String(String.Empty)
        x2 = New String(String.Empty)
        x3 = New String(String.Empty)
        x4 = New String(String.Empty)

        Try
            Dim sComandoSQL As String = String.Empty

            sFinalidade = ""

            Dim sDescricaoTecnica As String = "N"

            ' The setting is read from notas.ini in the current directory. sDescricaoTecnica
            ' starts as "N", and only a value of "S" changes the layout below.
            Call objINI.VarInis("Gerais", "Descricao Tecnica", sDescricaoTecnica, IO.Path.Combine(CurDir(), "notas.ini"), "R")

            ' This sets the description width in record 10: 50 columns when the setting is "S",
            ' otherwise 30. Every field after the description shifts by the same amount, so a
            ' reader of the file must use the same setting.
            iDescricao = If(sDescricaoTecnica = "S", 50, 30)

            ' Only dVlOutros is reset here and rebuilt from each item's vOutro. dVlBrt, dVlLiq,
            ' dVlDsc and the tax buckets keep their incoming values and are added to.
            strNota.dVlOutros = 0.00
            sNotaReferencia = ""


            ' A Nothing list is replaced so the Add at the end of the loop has a target, and the
            ' caller receives the new list through ByRef.
            If strProduto Is Nothing Then strProduto = New List(Of NotaProduto)

            ' Monta os produtos avulsos
            For Each det As TNFeInfNFeDet In oXML.infNFe.det

                strProdutoAvulsa = New NotaProduto()

                ' natOp comes from ide, so it is the same for every item. The first item stores it
                ' only when the trimmed text is longer than 20 characters. The full text is then
                ' written after the loop as a separate "15natOp=" line, beside the 20-column CFOP
                ' description in record 10.
                If sFinalidade = String.Empty AndAlso oXML.infNFe.ide.natOp.Trim().Length > 20 Then
                    sFinalidade = oXML.infNFe.ide.natOp.Trim()
                End If

                strProdutoAvulsa.sDscCfop = oXML.infNFe.ide.natOp.Trim()


                ' Every tax field copied below, and the ICMS, ST, FCP and DIFAL values written
                ' into the semicolon sections, are read from strDadosImpostoProd after this call.
                Call GetDadosImposto(strDadosImpostoProd, det.imposto)

                strProdutoAvulsa.sCodProduto = det.prod.cProd
                strProdutoAvulsa.sCodBarra = det.prod.cEAN
                strProdutoAvulsa.sDscProduto = objAUX.TiraCaracter(det.prod.xProd).Trim()
                strProdutoAvulsa.sCdUnidade = det.prod.uCom
                ' XML decimals use "."; swapping it for "," lets CType convert using the current
                ' culture, so "12.50" becomes 12.5 with a comma-decimal culture. The unit price
                ' also fills the sale, purchase and PMC prices.
                strProdutoAvulsa.dVlrUnit = CType(det.prod.vUnCom.Replace(".", ","), Decimal)
                strProdutoAvulsa.dVlrVda = strProdutoAvulsa.dVlrUnit
                strProdutoAvulsa.dVlrCpa = strProdutoAvulsa.dVlrUnit
                strProdutoAvulsa.dVlPmc = strProdutoAvulsa.dVlrUnit
                strProdutoAvulsa.dQtde = CType(det.prod.qCom.Replace(".", ","), Decimal)
                ' A missing vDesc counts as "0.00". The next line turns the item's total discount
                ' into a per-unit value: vDesc 3.00 over qCom 4 gives 0.75. A zero quantity makes
                ' that division throw, and the Catch below rewraps the error.
                strProdutoAvulsa.dDesc1 = CType(If(det.prod.vDesc, "0.00").Replace(".", ","), Decimal)
                strProdutoAvulsa.dDesc1 = Math.Round(strProdutoAvulsa.dDesc1 / strProdutoAvulsa.dQtde, 2)
                strProdutoAvulsa.sCEST = det.prod.CEST

                strProdutoAvulsa.sCfop = det.prod.CFOP
                strProdutoAvulsa.sDscClassificacao = det.prod.NCM
                strProdutoAvulsa.sCodSituacao = strDadosImpostoProd.sCST
                strProdutoAvulsa.sTributado = strDadosImpostoProd.sCodTributacao
                strProdutoAvulsa.dTributacao = objAUX.FormatDec(strDadosImpostoProd.dpICMS, 2, True)
                strProdutoAvulsa.dVlrIpi = strDadosImpostoProd.dvIPI
                strProdutoAvulsa.sCdOrigem = strDadosImpostoProd.sorig
                strProdutoAvulsa.sCdCofins = strDadosImpostoProd.sCSTCOFINS
                strProdutoAvulsa.dPerCofins = strDadosImpostoProd.dpCOFINS

                strProdutoAvulsa.sCdPis = strDadosImpostoProd.sCSTPIS
                strProdutoAvulsa.dPerPis = strDadosImpostoProd.dpPIS

                ' These interstate and destination-state values are written only in the last
                ' semicolon section of the line, four decimals each.
                strProdutoAvulsa.dProdUf = strDadosImpostoProd.dvBCUFDest         'RECOLHIMENTO ST UF
                strProdutoAvulsa.dIcmsUf = strDadosImpostoProd.dpICMSUFDest       'RECOLHIMENTO ST UF
                strProdutoAvulsa.dInterEst = strDadosImpostoProd.dpICMSInter      'INTERESTADUAL
                strProdutoAvulsa.dInterPart = strDadosImpostoProd.dpICMSInterPart 'INTERESTADUAL
                strProdutoAvulsa.dValorIcmsUf = strDadosImpostoProd.dvICMSUFDest  'RECOLHIMENTO ST UF VALOR ICMS
                strProdutoAvulsa.dValorIcmsRem = strDadosImpostoProd.dvICMSUFRemet      'ICMS INTERESTADUAL REMETENTE
                strProdutoAvulsa.dFCPUF = strDadosImpostoProd.dpFCPUFDest
                strProdutoAvulsa.dValorFCPUF = strDadosImpostoProd.dvFCPUFDest
                strProdutoAvulsa.sOperacao = sOperacao
                ' Keeps any value already present, but never leaves the field as Nothing.
                strProdutoAvulsa.sControle = If(strProdutoAvulsa.sControle, "")
                ' A missing vOutro counts as 0. Each item's other-expenses value is also summed
                ' into strNota.dVlOutros.
                strProdutoAvulsa.dDespesas = CType(If(det.prod.vOutro = Nothing, "0", det.prod.vOutro.Replace(".", ",")), Decimal)
                strNota.dVlOutros += strProdutoAvulsa.dDespesas


                ' The item's net value is vProd minus its total discount: vProd 100.00 with vDesc
                ' 3.00 gives dVlPro 97.00. vProd is also kept whole for the gross total and for
                ' record 26.
                dVlrDesconto = CType(If(det.prod.vDesc, "0.00").Replace(".", ","), Decimal)

                dValorProduto = CType(det.prod.vProd.Replace(".", ","), Decimal)
                strProdutoAvulsa.dVldscPro = dVlrDesconto
                strProdutoAvulsa.dVlPro = dValorProduto - strProdutoAvulsa.dVldscPro

                ' The ICMS rate is kept only for "T" items with a positive rate; every other item
                ' writes 0 in record 10.
                If strProdutoAvulsa.dTributacao <= 0 OrElse strProdutoAvulsa.sTributado.ToString() <> "T" Then strProdutoAvulsa.dTributacao = 0

                ' Only the first rastro entry is used. A missing qLote defaults to "0", and dashes
                ' are stripped from the yyyy-MM-dd dates so the record holds eight-digit dates.
                If det.prod.rastro IsNot Nothing AndAlso det.prod.rastro.Count > 0 Then
                    det.prod.rastro(0).qLote = If(det.prod.rastro(0).qLote, "0")
                    strProdutoAvulsa.sNroLote = det.prod.rastro(0).nLote

                    strProdutoAvulsa.dQtLot = CType(det.prod.rastro(0).qLote.Replace(".", ","), Decimal)

                    strProdutoAvulsa.sDtFab = det.prod.rastro(0).dFab.Replace("-", "")
                    strProdutoAvulsa.sDtVal = det.prod.rastro(0).dVal.Replace("-", "")
                Else
                    strProdutoAvulsa.sNroLote = ""
                    strProdutoAvulsa.dQtLot = 0
                    strProdutoAvulsa.sDtFab = ""
                    strProdutoAvulsa.sDtVal = ""
                End If

                ' Machine, seller, CRM, user and prescription fields are blank here. PadL still
                ' writes them as 20, 20, 20, 20 and 8 spaces, so later columns keep their
                ' positions.
                strProdutoAvulsa.sCdMaq = String.Empty

                strProdutoAvulsa.sDesVen = ""
                strProdutoAvulsa.sCdCrm = ""
                strProdutoAvulsa.sCdUsu = ""
                strProdutoAvulsa.sCdRcta = ""
                strProdutoAvulsa.sDtRcta = ""

                ' Record 10 is fixed-width, with the widths given by the trailing comments.
                ' Numbers are zero-padded on the left: quantity uses 3 decimals in 9 columns, and
                ' money uses 2 decimals in 12 columns. The block ends with "|", followed by the
                ' record 26 section of NFe tags, where empty fields are kept as bare ";" so
                ' positions stay stable.
                sArquivo &= "10"
                sArquivo &= objSTR.PadL(Trim(strProdutoAvulsa.sCodProduto.ToString()), 16, " ") & '16
                            objSTR.PadR(Trim(strProdutoAvulsa.sDscProduto.ToString()), iDescricao, " ") & '30
                            "0" &
                            objSTR.PadR(strProdutoAvulsa.sTributado.ToString(), 2, " ") & '2
                            objSTR.PadR(Trim(strProdutoAvulsa.sCdUnidade.ToString()), 2, " ") & '2
                            objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dQtde, 3, True), 3, 0, " "), 9, "0") & '7, pos 53
                            objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dVlrUnit, 2, True), 2, 0, " "), 12, "0") & '10
                            objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(dVlrDesconto, 2, True), 2, 0, " "), 12, "0") & '10
                            objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dVlPro, 2, True), 2, 0, " "), 12, "0") & '10
                            objSTR.PadR(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dTributacao, 2, True), 2, 0, " "), 4, " ") & '4
                            "0000" & '4
                            objSTR.PadL(sUsuario, 5, " ") & '5
                            objSTR.PadL(strProdutoAvulsa.sDesVen.ToString(), 20, " ") &
                            objSTR.PadL(strProdutoAvulsa.sCdCrm.ToString(), 20, " ") &
                            objSTR.PadL(strProdutoAvulsa.sCdUsu.ToString(), 20, " ") &
                            objSTR.PadL(strProdutoAvulsa.sCdRcta.ToString(), 20, " ") &
                            objSTR.PadL(strProdutoAvulsa.sDtRcta.ToString(), 8, " ") &
                            objSTR.PadR(strProdutoAvulsa.sDscClassificacao.ToString(), 10, " ") & '10
                            objSTR.PadL(strProdutoAvulsa.sCfop.ToString(), 4, " ") & '4
                            objSTR.PadR(strProdutoAvulsa.sDscCfop, 20, " ") &
                            objSTR.PadL(strProdutoAvulsa.sCodSituacao.ToString(), 3, "0") & '3
                            Space(2) & '2
                            objSTR.PadL(strProdutoAvulsa.sTributado, 1, " ") & '1
                            objSTR.PadL("0", 4, "0") & '4
                            " " &
                            objSTR.PadR(strProdutoAvulsa.sNroLote.ToString(), 30, " ") &
                            objSTR.PadL(strProdutoAvulsa.sCodProduto.ToString(), 16, " ") &     'COD Anterior
                            objSTR.PadL(strProdutoAvulsa.sCodBarra.ToString(), 16, " ") &   'VARIA (16) (CEAN) cbarra
                            "|"
                ' === REGISTRO 26 - PRODUTO X TAG´S NFE ===
                sArquivo &= (strProdutoAvulsa.sDtFab.ToString() & ";" &
                                strProdutoAvulsa.sDtVal.ToString() & ";" &
                                objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dQtLot, 0, True), 3, 0, " "), 9, "0") & ";" &
                                objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dVlPmc, 2, True), 2, 0, " "), 9, "0") & ";" &
                                Trim(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dVlPro, 2, True), 2, 0, " ")) & ";" &
                                Trim(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dVldscPro, 2, True), 2, 0, " ")) & ";" &
                                Trim(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dVlDscTv, 2, True), 2, 0, " ")) & ";" &
                                If(strProdutoAvulsa.sTributado.ToString() = "F", objSTR.PadR(objSTR.SetPoint(objAUX.FormatDec(strDadosImpostoProd.dpICMS, 2, True), 2, 0, " "), 4, "0"), objSTR.PadR("0", 4, "0")) & ";" &
                                Trim(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dVlrUnit, 4, True), 4, 0, " ")) & ";" &
                                Trim(objSTR.PadL(strProdutoAvulsa.sCdOrigem.ToString(), 1, " ")) & ";" &
                                Trim(objSTR.SetPoint(objAUX.FormatDec(Math.Round(dValorProduto, 2), 2, True), 2, 0, " ")) & ";" &
                                strProdutoAvulsa.sCdPis & ";" & objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dPerPis, 2, True), 2, 0, " "), 5, "0") & ";" &
                                strProdutoAvulsa.sCdCofins & ";" & objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(strProdutoAvulsa.dPerCofins, 2, True), 2, 0, " "), 5, "0") & ";" &
                                Trim(objSTR.SetPoint(objAUX.FormatDec(strDadosImpostoProd.dpRedBC, 4, True), 4, 0, " ")) & ";" & ";" &
                                objSTR.SetPoint(objAUX.FormatDec(Math.Round(strProdutoAvulsa.dDespesas, 2), 2, True), 2, 0, " ") & ";" & ";" & ";" & ";" & strProdutoAvulsa.sCEST & ";" &
                                "" & ";" & "" & ";" & "" & ";" & "" & ";" & "" & ";" & "" & ";" & "" & ";" & objAUX.FormatDec(strDadosImpostoProd.dvBCST, 4, True).Replace(",", "").Replace(".", "") & ";" & objAUX.FormatDec(strDadosImpostoProd.dvICMSST, 4, True).Replace(",", "").Replace(".", "") & ";" & "" & ";" & If(strProdutoAvulsa.scProdANVISA, "").ToString().Trim() & ";")

                ' This "|" closes the record 26 section. The ST retention section that follows
                ' writes each number with "," and "." removed, so the precision passed to
                ' FormatDec fixes the implied decimals. For example, if FormatDec yields
                ' "18,0000", the field becomes "180000".
                sArquivo &= "|"
                'REGISTRO 55' "ST RETENÇÃO

                sArquivo &= ("" &
                            objAUX.FormatDec(strDadosImpostoProd.dpMVAST, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strDadosImpostoProd.dpRedBCST, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strDadosImpostoProd.dpICMSST, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            strDadosImpostoProd.smodBC & ";" &
                            strDadosImpostoProd.smodBCST & ";" &
                            objAUX.FormatDec(strDadosImpostoProd.dvIPI, 2, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strDadosImpostoProd.dpFCP, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strDadosImpostoProd.dpFCPST, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strDadosImpostoProd.dpDif, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            "") & ";|"

                ' === REGISTRO 26 - PRODUTO X TAG´S NFE ===
                sArquivo &= (objAUX.FormatDec(strProdutoAvulsa.dProdUf, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strProdutoAvulsa.dFCPUF, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strProdutoAvulsa.dIcmsUf, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strProdutoAvulsa.dInterEst, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strProdutoAvulsa.dInterPart, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strProdutoAvulsa.dValorFCPUF, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strProdutoAvulsa.dValorIcmsUf, 4, True).Replace(",", "").Replace(".", "") & ";" &
                            objAUX.FormatDec(strProdutoAvulsa.dValorIcmsRem, 4, True).Replace(",", "").Replace(".", "") & ";|")

                ' Each det produces exactly one CRLF-terminated line, holding record 10 and the
                ' three "|"-separated sections.
                sArquivo &= vbCrLf
                ' Gross adds the full vProd. Net adds dVlPro minus dDescCx, and the discount total
                ' adds dDescCx plus vDesc. With vProd 100.00, vDesc 3.00 and dDescCx 0, gross
                ' grows by 100.00, net by 97.00 and discount by 3.00.
                strNota.dVlBrt += dValorProduto
                strNota.dVlLiq += (strProdutoAvulsa.dVlPro - strProdutoAvulsa.dDescCx) ' - DSC ITEM
                strNota.dVlDsc += strProdutoAvulsa.dDescCx + dVlrDesconto
                ' The net amount also goes into exactly one tax bucket by code: "I" exempt, "F"
                ' substitution, "T" own ICMS. Any other code is counted only in gross, net and
                ' discount.
                If strProdutoAvulsa.sTributado.ToString() = "I" Then 'ISENTO
                    strNota.dVlIsento += strProdutoAvulsa.dVlPro - strProdutoAvulsa.dDescCx
                ElseIf strProdutoAvulsa.sTributado.ToString() = "F" Then 'SUBSTITUICAO DO ICMS
                    strNota.dVlrSubst += strProdutoAvulsa.dVlPro - strProdutoAvulsa.dDescCx
                ElseIf strProdutoAvulsa.sTributado.ToString() = "T" Then 'ICMS PROPRIO
                    strNota.dVlIcms += strProdutoAvulsa.dVlPro - strProdutoAvulsa.dDescCx
                End If
                ' Marks every product built here as a loose item, so it can be told apart in
                ' strProduto from products added elsewhere.
                strProdutoAvulsa.sDscOperacao = "AVULSAS"

                strProduto.Add(strProdutoAvulsa)
            Next

            ' Written once after all item lines, and only when some item's natOp was longer than
            ' 20 characters.
            If sFinalidade <> String.Empty Then
                sArquivo &= "15natOp=" & sFinalidade.Trim() & vbCrLf
            End If

            If start.ToString() <> String.Empty Then sArquivo &= start.ToString()


        Catch Ex As Exception
            ' Only the message of the original error is carried into the new exception, prefixed
            ' with the method name so the failing step can be found.
            Throw New Exception("MontaProdutosAvulsas - " & vbCrLf & Ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the stock update for one item. iDet is 1-based, and the movement direction comes from
    ''' the note type.
    ''' </summary>
    Private Shared Function MontaSQLEstoqueProduto(ByVal iDet As Integer, ByVal oNFe As Envio, strProduto As List(Of NotaProduto)) As String
        Dim sComandoSQL As String = ""

        Try

            ' iDet is converted to a 0-based index. A value of 0 or one larger than the item count
            ' throws, and the error is rewrapped below.
            Dim det As EnvioDetItem = oNFe.det(iDet - 1)

            ' The stock row is keyed by EAN. When cEAN is missing or blank, the internal product
            ' code cProd is used instead.
            Dim sCodigo As String = If(det.prod.cEAN, "").Trim()
            If sCodigo = "" Then sCodigo = If(det.prod.cProd, "").Trim()

            sComandoSQL &= ClassComando.UpdateEstoque()
            ' Commas become dots before an invariant-culture parse, so "2,5" and "2.5" both give
            ' 2.5 whatever the machine's culture.
            Dim dQtde As Decimal = Decimal.Parse(det.prod.qCOM.ToString().Replace(",", ".").Trim(), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture)
            ' The placeholder receives an SQL expression, not a number: an incoming note (Entrada)
            ' gives "qta_estoque + 2.5", and any other type gives "qta_estoque - 2.5". Invariant
            ' formatting keeps the dot as decimal separator inside the SQL.
            sComandoSQL = Parametro(sComandoSQL, "qtaestoquefinalidade", "qta_estoque" & If(oNFe.ide.tpNf = Invoicy.EnvioIdeTpNf.Entrada, " + ", " - ") & dQtde.ToString(Globalization.CultureInfo.InvariantCulture), True, False)
            ' The product code chosen above fills the codproduto placeholder, which selects the
            ' stock row to change.
            sComandoSQL = Parametro(sComandoSQL, "codproduto", sCodigo, False, False)

        Catch EX As Exception
            Throw New Exception("MontaSQLEstoqueProduto: " & EX.Message)
        End Try

        Return sComandoSQL
    End Function


End Class
