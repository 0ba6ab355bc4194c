' Converts one sale line into a movement-item record and appends it to a growing array of items.
' Along the way it derives product, tax, discount, duration and kit data. PreencheItens reads
' prices, quantities and discounts from the sale row, and catalogue data from the product row. It
' looks up PIS/COFINS classification in a table, then calls the discount routine and the tax
' helpers before copying their results into the new element. The caller owns the array and passes
' it by reference, so each call may replace it with a larger copy. Kit products are then expanded
' by a follow-up call that receives the same array.
Imports CnvSql.ClassEstrutura
Imports System.Data.SqlClient
Imports Auxiliares.BaseDeDados
Imports Auxiliares.Publicas
Imports Almevik.Desconto

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "Preenchimento itens movimentação"

    ''' <summary>
    ''' Returns True only when an identical item is already in the array, and then nothing is added.
    ''' After a successful append it returns False, because the function value is set to False at
    ''' the start and never changed on that path. drItem may be Nothing, which produces a
    ''' placeholder item, while drVdre must carry every column read below.
    ''' </summary>
    Public Function PreencheItens(ByVal sDtaVenda As String, ByVal drVdre As DataRow, ByVal sStatus As String, ByVal sCdNatf As String,
                                  ByVal sNrCgcPf As String, ByVal sTpPgt As String, ByVal iCdMaq As Int32, ByVal dVlDscCx As Decimal, ByVal dPcDscf As Decimal,
                                  ByVal sIdAcuCli As String, ByRef aItens As ClassEstrutura.TB_ITENS_MOVIMENTACAO(), ByVal drItem As DataRow, ByVal drKit() As DataRow, ByVal dtTabdiv As DataTable) As Boolean
        ' Used only to convert the sale date string to a date and back when computing the end of
        ' the duration period.
        Dim objData = New Auxiliares.Data
        ' Receives the discount breakdown from Rtdsc002; its discount, exchange and net values are
        ' copied into the item further down.
        Dim strRetorno As New Almevik.Desconto.strRetorno
        Dim sClassFis As New String(String.Empty)
        Dim sFlg_Tributacao As New String(String.Empty)
        Dim sCgcCPF2 As New String(String.Empty)
        Dim sCodTributacao As New String(String.Empty)
        Dim sFlg_Operacao As New String(String.Empty)
        Dim sFlg_Pis As New String(String.Empty)
        Dim sFlg_Cofins As New String(String.Empty)
        Dim sCd_Cofins As New String(String.Empty)
        Dim sCd_Pis As New String(String.Empty)
        Dim Coluna_NaoTributada As New String(String.Empty)
        Dim dVl_Item As Decimal = 0
        Dim dPc_Icms As Decimal = 0
        Dim dPc_Tribut As Decimal = 0
        Dim dDuracao As Decimal = 0
        Dim dSt_Item As Decimal = 0
        Dim dVl_Custo As Decimal = 0
        Dim dPC_DESC1 As Decimal = 0
        Dim dPC_DESC2 As Decimal = 0
        Dim dPC_DESC3 As Decimal = 0
        Dim dQTD_VENDIDA As Decimal = 0
        ' Stays Nothing unless BuscaPisCofins supplies rows; the PIS, classification and CFOP
        ' fields depend on it holding at least one row.
        Dim drPais() As DataRow = Nothing

        Try
            Dim bAchou As Boolean = False
            PreencheItens = False

            ' Duplicate detection runs only when there is both an existing array and a product
            ' row; with no product row every call appends.
            If Not aItens Is Nothing AndAlso Not drItem Is Nothing Then
                'Checa se o produto já existe na venda
                For iCont1 As Int32 = 0 To aItens.Length - 1
                    ' The key combines four values: the product code, the fiscal sequence, the
                    ' sale number and the sale date. The product code is the trimmed EAN when
                    ' present, otherwise the internal code, built the same way as sCOD_PRODUTO
                    ' below. The same product on another sale or date is therefore still added.
                    If aItens(iCont1).sCOD_PRODUTO = If(drItem.Item("cd_eanpr").ToString.Trim <> String.Empty, Auxiliares.Publicas.objSTR.PadL(drItem.Item("cd_eanpr").ToString.Trim,
                                                                               13, " "c).Trim, drItem("cd_prd").ToString.Trim) AndAlso aItens(iCont1).iIDE_SEQFIS = CInt(drVdre("id_seqfis").Trim) AndAlso
                       aItens(iCont1).sNRO_MOVIMENTACAO = drVdre("nr_vda").ToString.Trim AndAlso aItens(iCont1).sDTA_MOVIMENTACAO = sDtaVenda Then
                        bAchou = True
                        Exit For
                    End If
                Next
                ' Leaves before the array is grown, so a repeated sale line leaves aItens
                ' untouched.
                If bAchou = True Then
                    PreencheItens = bAchou
                    Exit Function
                End If
            End If

            ' A Nothing array becomes a single-element array; otherwise it grows by one, e.g. 3
            ' items become 4 with the new slot at index 3, which every assignment below targets
            ' through aItens.Length - 1.
            If aItens Is Nothing Then
                ReDim Preserve aItens(0)
            Else
                ReDim Preserve aItens(aItens.Length)
            End If

            aItens(aItens.Length - 1) = New ClassEstrutura.TB_ITENS_MOVIMENTACAO

            ' The sale value, truncated to the configured number of decimals, is both the item
            ' value and the base for the discount calculation; when blank both stay 0.
            If drVdre("VL_VDA").ToString.Trim <> String.Empty Then
                dVl_Custo = Auxiliares.Publicas.objAUX.Trunca(drVdre("VL_VDA").Trim, Almevik.ProPublicas.iCasasVlr)
                dVl_Item = dVl_Custo
            End If

            ' The quantity is read twice: dSt_Item becomes the ordered quantity and dQTD_VENDIDA
            ' feeds the discount routine.
            dSt_Item = drVdre("QTD_VEND")

            ' Blank discount columns leave the corresponding percentage at 0.
            If drVdre("VLR_DESC1").ToString.Trim <> String.Empty Then dPC_DESC1 = drVdre("VLR_DESC1")

            If drVdre("VLR_DESC2").ToString.Trim <> String.Empty Then dPC_DESC2 = drVdre("VLR_DESC2")

            If drVdre("VLR_DESC3").ToString.Trim <> String.Empty Then dPC_DESC3 = drVdre("VLR_DESC3")

            dQTD_VENDIDA = drVdre("QTD_VEND")

            ' Duration in days, used later for the end date; blank means 0 days.
            If drVdre("nr_dur").ToString.Trim <> String.Empty Then dDuracao = Decimal.Parse(drVdre("nr_dur").Trim)

            sCgcCPF2 = sNrCgcPf

            ' Discounts are calculated only for a positive value. Otherwise strRetorno keeps the
            ' values it had when created, and those are what the item receives for discounts,
            ' exchange value and net value.
            If dVl_Custo > 0 Then Rtdsc002(dPC_DESC1, dPC_DESC2, dPC_DESC3, dVlDscCx, dPcDscf, dVl_Custo, sIdAcuCli, dQTD_VENDIDA, 0, strRetorno)

            ' Without a product row none of these helpers run. The PIS/COFINS strings, tax code,
            ' ICMS and tax percentages and operation flag then stay at their initial empty or zero
            ' values.
            If Not drItem Is Nothing Then
                'Pis-Cofins
                BuscaPisCofins(dtTabdiv, drPais, sFlg_Pis, sFlg_Cofins, sCd_Cofins, sCd_Pis, drItem("cd_clasfis"))
                ' Tax code and percentages are derived from the net value together with the
                ' product's section and fiscal group.
                Call ClassCaixa.CalculaTrib(sCodTributacao, dPc_Tribut, dPc_Icms, drVdre("vl_liq"), drItem("cd_secao").ToString, drItem("gr_fis").ToString)
                Call ClassCaixa.TipoOperacao(sStatus, sFlg_Tributacao, sFlg_Operacao, sCdNatf, sTpPgt)
            End If

            aItens(aItens.Length - 1).dVLR_TROCA = strRetorno.dVlTroca

            ' Only the part before "/" is kept, and a result longer than two characters is
            ' discarded, e.g. "01/x" gives "01" while "123/x" gives an empty code.
            If objSTR.RetString(sCd_Cofins, "/", 1).ToString.Trim.Length > 2 Then
                aItens(aItens.Length - 1).sCOD_COFINS = ""
            Else
                aItens(aItens.Length - 1).sCOD_COFINS = objSTR.RetString(sCd_Cofins, "/", 1).ToString.Trim
            End If

            If Not drItem Is Nothing Then
                aItens(aItens.Length - 1).sCOD_MVA = drItem("cd_mva").ToString.Trim
                aItens(aItens.Length - 1).sCOD_ORIGEM = drItem("cd_orig").ToString.Trim
                If drItem.Item("cd_eanpr").ToString.Trim <> String.Empty Then
                    ' Same code rule as the duplicate check, so a later call with the same sale
                    ' line can match this item.
                    aItens(aItens.Length - 1).sCOD_PRODUTO = Auxiliares.Publicas.objSTR.PadL(drItem.Item("cd_eanpr").ToString.Trim,
                                                                                     13, " "c).Trim
                Else
                    aItens(aItens.Length - 1).sCOD_PRODUTO = drItem("cd_prd").ToString.Trim
                End If

                aItens(aItens.Length - 1).sCOD_SITUACAO = drItem("cd_sittrib").ToString.Trim
                aItens(aItens.Length - 1).sDSC_PRODUTO = drItem.Item("ds_prd").ToString.Trim.Replace("'", "")
                aItens(aItens.Length - 1).sCOD_UNIDADE = drItem("cd_unva").ToString.Trim

                ' A blank conversion factor is treated as one unit per package.
                If drItem.Item("pc_cnvcp").ToString.Trim = "" Then
                    aItens(aItens.Length - 1).dQTD_EMBALAGEM = 1
                Else
                    aItens(aItens.Length - 1).dQTD_EMBALAGEM = drItem.Item("pc_cnvcp")
                End If

                If drItem.Item("vl_cpa").ToString.Trim = "" Then
                    aItens(aItens.Length - 1).dVLR_COMPRA = 0
                Else
                    aItens(aItens.Length - 1).dVLR_COMPRA = drItem.Item("vl_cpa")
                End If

                If drItem.Item("vl_ipi").ToString.Trim = "" Then
                    aItens(aItens.Length - 1).dVLR_IPI = 0
                Else
                    aItens(aItens.Length - 1).dVLR_IPI = drItem.Item("vl_ipi")
                End If

                If drItem.Item("vl_pmu").ToString.Trim = "" Then
                    aItens(aItens.Length - 1).dVLR_PMU = 0
                ElseIf drItem.Item("pc_cnvcp").ToString.Trim = "" OrElse CDec(drItem.Item("pc_cnvcp")) = 0 Then
                    aItens(aItens.Length - 1).dVLR_PMU = drItem.Item("vl_pmu")
                Else
                    aItens(aItens.Length - 1).dVLR_PMU = CDec(drItem.Item("vl_pmu")) / CDec(drItem.Item("pc_cnvcp"))
                End If

                If drItem.Item("qt_est").ToString.Trim = "" Then
                    aItens(aItens.Length - 1).dQTD_ESTOQUE = 0
                Else
                    aItens(aItens.Length - 1).dQTD_ESTOQUE = drItem.Item("qt_est")
                End If

                aItens(aItens.Length - 1).sCURVA_ABCQ = drItem("cl_abcq")
                aItens(aItens.Length - 1).sCURVA_ABCV = drItem("cl_abcv")
                aItens(aItens.Length - 1).sCURVA_RANKQ = drItem("cl_rankq")
                aItens(aItens.Length - 1).sCURVA_RANKV = drItem("cl_rankv")
                aItens(aItens.Length - 1).dPER_MARGEM = drItem("pc_mark")
                ' Address codes that are null or longer than 10 characters are stored empty.
                If Not IsDBNull(drItem("cd_endpr")) Then
                    If drItem("cd_endpr").ToString.Length > 10 Then
                        aItens(aItens.Length - 1).sCOD_ENDERECO = String.Empty
                    Else
                        aItens(aItens.Length - 1).sCOD_ENDERECO = drItem("cd_endpr")
                    End If
                Else
                    aItens(aItens.Length - 1).sCOD_ENDERECO = String.Empty
                End If

                aItens(aItens.Length - 1).sCOD_LINHA_PRODUTO = drItem("cd_linpr")
                aItens(aItens.Length - 1).sCOD_PROMOCAO = drVdre("cd_PRM").ToString.Trim
            Else
                ' Placeholder for a sale line whose product row is missing: the code comes from
                ' the sale row, the description marks it as not found, and the sale value becomes
                ' the purchase value.
                aItens(aItens.Length - 1).sCOD_MVA = String.Empty
                aItens(aItens.Length - 1).sCOD_ORIGEM = String.Empty
                aItens(aItens.Length - 1).sCOD_PRODUTO = drVdre("cd_prd").ToString
                aItens(aItens.Length - 1).sCOD_SITUACAO = String.Empty
                aItens(aItens.Length - 1).sDSC_PRODUTO = "PRODUTO NAO ENCONTRADO"
                aItens(aItens.Length - 1).sCOD_UNIDADE = String.Empty
                aItens(aItens.Length - 1).dQTD_EMBALAGEM = 0
                aItens(aItens.Length - 1).dVLR_COMPRA = drVdre("vl_vda")
                aItens(aItens.Length - 1).dVLR_IPI = 0
                aItens(aItens.Length - 1).dVLR_PMU = 0
                aItens(aItens.Length - 1).sCURVA_ABCQ = String.Empty
                aItens(aItens.Length - 1).sCURVA_ABCV = String.Empty
                aItens(aItens.Length - 1).sCURVA_RANKQ = String.Empty
                aItens(aItens.Length - 1).sCURVA_RANKV = String.Empty
                aItens(aItens.Length - 1).dPER_MARGEM = 0
                aItens(aItens.Length - 1).sCOD_ENDERECO = String.Empty
                aItens(aItens.Length - 1).sCOD_LINHA_PRODUTO = String.Empty
                aItens(aItens.Length - 1).sCOD_PROMOCAO = String.Empty
            End If

            ' PIS code, classification and CFOP are filled only when the lookup returned rows; the
            ' PIS code follows the same two-character rule as COFINS, and the tax code is set
            ' identically in both branches.
            If Not drPais Is Nothing AndAlso drPais.Length > 0 Then
                If objSTR.RetString(sCd_Pis, "/", 1).ToString.Trim.Length > 2 Then
                    aItens(aItens.Length - 1).sCOD_PIS = ""
                Else
                    aItens(aItens.Length - 1).sCOD_PIS = objSTR.RetString(sCd_Pis, "/", 1).ToString.Trim
                End If

                If sCodTributacao.Trim = String.Empty Then
                    aItens(aItens.Length - 1).sCOD_TRIBUTACAO = String.Empty
                Else
                    aItens(aItens.Length - 1).sCOD_TRIBUTACAO = sCodTributacao
                End If
                ' Description and CFOP come from the matched row. The CFOP keeps
                ' only the part before "/".
                aItens(aItens.Length - 1).sDSC_CLASSIFICACAO = drPais(0).Item("ds_tab")
                aItens(aItens.Length - 1).sNRO_CFOP = objSTR.RetString(drPais(0).Item("cd_aux1"), "/", 1).ToString.Trim
            Else
                aItens(aItens.Length - 1).sCOD_PIS = String.Empty
                If sCodTributacao.Trim = String.Empty Then
                    aItens(aItens.Length - 1).sCOD_TRIBUTACAO = String.Empty
                Else
                    aItens(aItens.Length - 1).sCOD_TRIBUTACAO = sCodTributacao
                End If
                aItens(aItens.Length - 1).sDSC_CLASSIFICACAO = ""
                aItens(aItens.Length - 1).sNRO_CFOP = ""
            End If

            ' The flag is cut to its first two characters when longer, e.g. "50 - x" becomes "50";
            ' both the PIS and COFINS flags receive this same value.
            If sFlg_Pis.Trim.Length > 2 Then
                aItens(aItens.Length - 1).sFLG_PIS = sFlg_Pis.Trim.Substring(0, 2)
                aItens(aItens.Length - 1).sFLG_COFINS = sFlg_Pis.Trim.Substring(0, 2)
            Else
                aItens(aItens.Length - 1).sFLG_PIS = sFlg_Pis
                aItens(aItens.Length - 1).sFLG_COFINS = sFlg_Pis
            End If

            aItens(aItens.Length - 1).sIDE_MAQUINA = iCdMaq
            aItens(aItens.Length - 1).sFLG_KIT = "N"
            ' The store code is read from the form's drEmpresa row, so that row has to be
            ' available before this call.
            aItens(aItens.Length - 1).sCOD_LOJA = drEmpresa("COD_LOJA")
            aItens(aItens.Length - 1).sCOD_OCORRENCIA_ESTOQUE = ""
            aItens(aItens.Length - 1).sCOD_ADMINISTRADOR = drVdre("cd_adm").ToString.Trim
            aItens(aItens.Length - 1).sCOD_VENDEDOR = drVdre("cd_user").ToString.Trim
            aItens(aItens.Length - 1).sDTA_MOVIMENTACAO = sDtaVenda
            ' End date is the sale date plus the duration, e.g. 30 days after the sale for nr_dur
            ' 30; with no duration it equals the sale date.
            aItens(aItens.Length - 1).sDTA_DURACAO = objData.DToST(objData.SToD(sDtaVenda).AddDays(dDuracao), False)
            aItens(aItens.Length - 1).iDIA_DURACAO = dDuracao
            aItens(aItens.Length - 1).sDSC_OPERACAO = "VENDA"
            aItens(aItens.Length - 1).sFLG_CGCPF = ""
            aItens(aItens.Length - 1).sFLG_MOVIMENTACAO = "V"
            aItens(aItens.Length - 1).sFLG_OPERACAO = sFlg_Operacao
            aItens(aItens.Length - 1).sFLG_PREMIO = ""
            aItens(aItens.Length - 1).iIDE_SEQFIS = drVdre("id_seqfis").Trim
            aItens(aItens.Length - 1).sNRO_CGCPF = sCgcCPF2
            If drVdre("cd_crm").ToString.Trim <> String.Empty Then
                ' CRM values under 20 characters are kept whole; longer ones keep the 13
                ' characters starting at index 7, e.g. a 20-character value yields its characters
                ' 8 to 20.
                If drVdre("cd_crm").ToString.Length < 20 Then
                    aItens(aItens.Length - 1).sNRO_CRM = drVdre("cd_crm").ToString.Trim
                Else
                    aItens(aItens.Length - 1).sNRO_CRM = drVdre("cd_crm").ToString.Substring(7, 13).Trim
                End If
            Else
                aItens(aItens.Length - 1).sNRO_CRM = String.Empty
            End If

            aItens(aItens.Length - 1).sNRO_MOVIMENTACAO = drVdre("nr_vda").ToString.Trim
            aItens(aItens.Length - 1).dPER_DESC_1 = dPC_DESC1
            aItens(aItens.Length - 1).dPER_DESC_2 = dPC_DESC2
            aItens(aItens.Length - 1).dPER_DESC_3 = dPC_DESC3
            aItens(aItens.Length - 1).dPER_TRIBUTACAO = dPc_Tribut
            aItens(aItens.Length - 1).dPER_SITUACAO = 0
            aItens(aItens.Length - 1).dQTD_ATENDIDO = 0
            aItens(aItens.Length - 1).dQTD_RECEBIDO = 0
            aItens(aItens.Length - 1).dQTD_PEDIDO = dSt_Item

            aItens(aItens.Length - 1).sSTS_ITEM_MOVIMENTACAO = sStatus
            ' The base value is the sale row's net value, the same one passed to the tax
            ' calculation.
            aItens(aItens.Length - 1).dVLR_BASE = drVdre("vl_liq")
            aItens(aItens.Length - 1).dVLR_DESC_1 = strRetorno.dVlDesc1
            aItens(aItens.Length - 1).dVLR_DESC_2 = strRetorno.dVlDesc2
            aItens(aItens.Length - 1).dVLR_DESC_3 = strRetorno.dVlDesc3
            aItens(aItens.Length - 1).dVLR_DESC_CAIXA = strRetorno.dVlDesccx
            aItens(aItens.Length - 1).dVLR_DESC_TOTAL = strRetorno.dVlDescTotal
            aItens(aItens.Length - 1).dVLR_ICMS = dPc_Icms
            aItens(aItens.Length - 1).dVLR_ITEM = dVl_Item
            aItens(aItens.Length - 1).dVLR_LIQUIDO = strRetorno.dVlLiq
            aItens(aItens.Length - 1).dVLR_MVA = 0
            aItens(aItens.Length - 1).sNRO_LOTE = drVdre("nr_lote").Trim

            ' The element is already in aItens at this point, so this exception leaves the grown
            ' array, with this incomplete item, in the caller's variable.
            If aItens(aItens.Length - 1).sCOD_PRODUTO = String.Empty Then Throw New Exception("Erro PreencheItens - Produto Com Codigo Branco.")


            ' Kit expansion needs a kit product, at least one kit row and the store's kit flag set
            ' to "S"; the AndAlso order keeps drItem from being read when it is Nothing.
            If Not drItem Is Nothing AndAlso drItem.Item("id_kit") = "S" AndAlso Not drKit Is Nothing AndAlso drKit.Length > 0 AndAlso drEmpresa("FLG_KIT").ToString = "S" Then
                ' Receives the array together with the item just built and its ordered quantity,
                ' so component items can be derived from them.
                Call PreencheItensKit(aItens, aItens(aItens.Length - 1), dSt_Item, dtTabdiv, drKit)
            End If

            ' Reaching here means a new item was appended, and the value is still the False set at
            ' the start.
            Return PreencheItens

        Catch ex As Exception
            ' Any failure, including the blank-code check, reaches the caller as a new exception
            ' whose message is "Erro PreencheItens", a line break and the original message.
            Throw New Exception("Erro PreencheItens" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region

End Class
