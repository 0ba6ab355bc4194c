' Turns database rows into the in-memory structures used for sending. PreencheItensKit expands one
' kit line into one movement item per component row and appends the items to a caller-owned array.
' PreencheNota copies one note header row into a TB_NOTA record. Each component item takes the
' identifying and status fields of the parent kit item, and its product, price and unit data from
' its own row. Its PIS, COFINS, classification, CFOP and tax fields come from BuscaPisCofins and
' ClassCaixa.CalculaTrib. Both methods report failure by throwing a new exception whose message
' names the method and carries the original message.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports System.Data.SqlClient
Imports Conexao
Imports AlmeVik
Imports TorneRia


Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one item per row of drKit to aItens, which may come in as Nothing. With an empty
    ''' drKit the array is left as it was and True is returned. The result is True only when every
    ''' row is processed; any failure surfaces as an exception rather than False.
    ''' </summary>
    Public Shared Function PreencheItensKit(ByRef aItens() As ClassEstrutura.TB_ITENS_MOVIMENTACAO,
                                            ByRef aItenKit As ClassEstrutura.TB_ITENS_MOVIMENTACAO,
                                            ByVal dQtdPed As Decimal,
                                            ByVal dtTabDiv As DataTable, ByVal drKit() As DataRow) As Boolean
        ' These four strings and drClas are declared outside the loop and handed to BuscaPisCofins
        ' for every component, so each iteration reads whatever that call leaves in them.
        Dim sPISREC As String = New Char() {}, sPISVEND As String = New Char() {},
            sCOFREC As String = New Char() {}, sCOFVEND As String = New Char() {}

        Dim drClas() As DataRow = Nothing

        Try

            For i = 0 To drKit.Length - 1

                ' Grows the array by exactly one slot per component: with an old length of 3,
                ' ReDim Preserve to upper bound 3 gives length 4, and the new item goes at index
                ' 3.
                If aItens Is Nothing Then
                    ReDim aItens(0)
                Else
                    ReDim Preserve aItens(aItens.Length)
                End If

                aItens(aItens.Length - 1) = New ClassEstrutura.TB_ITENS_MOVIMENTACAO
                With aItens(aItens.Length - 1)
                    .sCOD_LOJA = aItenKit.sCOD_LOJA
                    .sCOD_PRODUTO = drKit(i).Item("cd_prd").ToString
                    .sCOD_VENDEDOR = aItenKit.sCOD_VENDEDOR
                    .sCOD_MVA = ""
                    .sCOD_ORIGEM = ""
                    .sCOD_PIS = ""
                    .sCOD_SITUACAO = ""
                    .sCOD_UNIDADE = ""
                    .iDIA_DURACAO = aItenKit.iDIA_DURACAO
                    .sDSC_OPERACAO = aItenKit.sDSC_OPERACAO
                    .sDSC_PRODUTO = ""
                    .sDTA_DURACAO = aItenKit.sDTA_DURACAO
                    .sDTA_MOVIMENTACAO = aItenKit.sDTA_MOVIMENTACAO
                    .sDTA_ULT_ALTERACAO = aItenKit.sDTA_ULT_ALTERACAO
                    .sFLG_CGCPF = aItenKit.sFLG_CGCPF
                    .sFLG_MOVIMENTACAO = aItenKit.sFLG_MOVIMENTACAO
                    .sFLG_OPERACAO = aItenKit.sFLG_OPERACAO
                    .sFLG_PREMIO = aItenKit.sFLG_PREMIO
                    .sIDE_MAQUINA = aItenKit.sIDE_MAQUINA
                    ' The sequence number is the negated parent value, so 15 becomes -15, which
                    ' sets kit components apart from the item they came from.
                    .iIDE_SEQFIS = aItenKit.iIDE_SEQFIS * -1
                    .sNRO_CGCPF = aItenKit.sNRO_CGCPF
                    .sNRO_CRM = aItenKit.sNRO_CRM
                    .sNRO_MOVIMENTACAO = aItenKit.sNRO_MOVIMENTACAO
                    ' Component quantity per kit times the ordered kit quantity: a row with qt_ped
                    ' 2 in an order for 3 kits gives 6.
                    .dQTD_PEDIDO = Convert.ToDecimal(drKit(i).Item("qt_ped").ToUpper.Trim) * dQtdPed
                    .dPER_DESC_1 = 0
                    .dPER_DESC_2 = 0
                    .dPER_DESC_3 = 0
                    .dPER_SITUACAO = aItenKit.dPER_SITUACAO
                    .dQTD_ATENDIDO = 0
                    .dQTD_EMBALAGEM = 0
                    .dQTD_ESTOQUE = 0
                    .dQTD_ESTOQUE_ANTERIOR = 0
                    .dQTD_RECEBIDO = 0
                    .sSTS_ITEM_MOVIMENTACAO = aItenKit.sSTS_ITEM_MOVIMENTACAO
                    .dVLR_COMPRA = 0
                    .dVLR_DESC_1 = 0
                    .dVLR_DESC_2 = 0
                    .dVLR_DESC_3 = 0
                    .dVLR_DESC_CAIXA = 0
                    .dVLR_DESC_TOTAL = 0
                    .dVLR_IPI = 0
                    .dVLR_ITEM = 0
                    .dVLR_LIQUIDO = 0
                    .dVLR_MVA = 0
                    .dVLR_PMU = 0
                    .dVLR_SUBSTITUICAO = 0
                    .sFLG_KIT = "S"
                    .sCOD_MVA = drKit(i).Item("cd_mva").ToString.Trim
                    .sCOD_ORIGEM = drKit(i).Item("cd_orig").ToString.Trim
                    .sCOD_SITUACAO = drKit(i).Item("cd_sittrib").ToString.Trim
                    .sDSC_PRODUTO = drKit(i).Item("ds_prd").ToString.Trim.Replace("'", "")
                    .sCOD_UNIDADE = drKit(i).Item("cd_unva").ToString.Trim
                    ' A blank conversion factor counts as a package of 1; a non-blank one is used
                    ' as given, zero included.
                    .dQTD_EMBALAGEM = If(drKit(i).Item("pc_cnvcp").ToString.Trim = "", 1, Convert.ToDecimal(drKit(i).Item("pc_cnvcp")))
                    .dVLR_COMPRA = Convert.ToDecimal(drKit(i).Item("vl_cpa"))
                    .dVLR_IPI = Convert.ToDecimal(drKit(i).Item("vl_ipi"))
                    .dVLR_ITEM = Convert.ToDecimal(drKit(i).Item("vl_prcat"))
                    ' The base value starts out equal to the catalog price read from vl_prcat.
                    .dVLR_BASE = .dVLR_ITEM
                    ' A missing or zero conversion factor takes vl_pmu as it stands, so the division in
                    ' the next branch never runs with a zero divisor.
                    If drKit(i).Item("pc_cnvcp").ToString.Trim = "" OrElse Convert.ToDecimal(drKit(i).Item("pc_cnvcp")) = 0 Then
                        .dVLR_PMU = Convert.ToDecimal(drKit(i).Item("vl_pmu"))
                    ElseIf drKit(i).Item("vl_pmu").ToString.Trim <> String.Empty Then
                        ' Cost per conversion unit: vl_pmu 12 with pc_cnvcp 4 gives 3.
                        .dVLR_PMU = Convert.ToDecimal(drKit(i).Item("vl_pmu")) / Convert.ToDecimal(drKit(i).Item("pc_cnvcp"))
                    Else
                        .dVLR_PMU = 0
                    End If

                    Call BuscaPisCofins(dtTabDiv, drClas, sPISREC, sPISVEND, sCOFREC, sCOFVEND, drKit(i).Item("cd_clasfis"))
                    ' The PIS code comes from sCOFVEND and the COFINS code from sCOFREC, each
                    ' taken as the piece objSTR.RetString returns for "/" and 1. A piece longer
                    ' than two characters is replaced by an empty code.
                    If objSTR.RetString(sCOFVEND, "/", 1).ToString.Trim.Length > 2 Then
                        .sCOD_PIS = ""
                    Else
                        .sCOD_PIS = objSTR.RetString(sCOFVEND, "/", 1).ToString.Trim
                    End If
                    If objSTR.RetString(sCOFREC, "/", 1).ToString.Trim.Length > 2 Then
                        aItens(aItens.Length - 1).sCOD_COFINS = ""
                    Else
                        aItens(aItens.Length - 1).sCOD_COFINS = objSTR.RetString(sCOFREC, "/", 1).ToString.Trim
                    End If

                    ' Without a classification row, the description and CFOP are left empty
                    ' instead of failing on drClas(0).
                    If Not drClas Is Nothing AndAlso drClas.Length > 0 Then
                        .sDSC_CLASSIFICACAO = drClas(0).Item("ds_tab")
                        .sNRO_CFOP = objSTR.RetString(drClas(0).Item("cd_aux1"), "/", 1).ToString.Trim
                    Else
                        .sDSC_CLASSIFICACAO = ""
                        .sNRO_CFOP = ""
                    End If

                    ' Cleared just before CalculaTrib, which receives them together with the
                    ' liquid value and the row's section and fiscal group.
                    .sCOD_TRIBUTACAO = ""
                    .dPER_TRIBUTACAO = 0
                    .dVLR_ICMS = 0

                    Call ClassCaixa.CalculaTrib(.sCOD_TRIBUTACAO, .dPER_TRIBUTACAO, .dVLR_ICMS, .dVLR_LIQUIDO, drKit(i).Item("cd_secao"), drKit(i).Item("gr_fis"))

                End With

            Next

            PreencheItensKit = True

        Catch ex As Exception

            ' The new exception keeps only the inner message text, prefixed with the method name.
            Throw New Exception("Erro PreencheItenskit" & vbCrLf & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Fills strNota from one note row. sCodLoja comes from the caller rather than the row, and
    ''' fields without a source column are set to empty or zero.
    ''' </summary>
    Private Shared Sub PreencheNota(ByRef strNota As ClassEstrutura.TB_NOTA, ByVal drNota As DataRow, ByVal sCodLoja As String)

        Try

            strNota.sCOD_FRETE = String.Empty
            strNota.sCOD_LOJA = sCodLoja
            strNota.sCOD_MAQ = drNota("cd_maq").ToString.Trim
            strNota.sCOD_RELACIONA = String.Empty
            strNota.sCOD_USUARIO_SISTEMA = String.Empty
            ' The three additional-info columns are joined with no separator between them.
            strNota.sDSC_ADICIONAL = drNota("inf_adic1").ToString.Trim & drNota("inf_adic2").ToString.Trim & drNota("inf_adic3").ToString.Trim
            strNota.sDSC_BAIRRO = drNota("ds_bair").ToString.Trim
            strNota.sDSC_COMPLEMENTO_TRANS = String.Empty
            strNota.sDSC_ENDERECO_TRANS = drNota("tr_ender").ToString.Trim
            strNota.sDSC_FANTASIA_TRANS = drNota("tr_razsc").ToString.Trim
            strNota.sDSC_INSCRICAO_TRANS = drNota("tr_ies").ToString.Trim
            strNota.sDSC_MARCA_TRANS = drNota("tr_marca").ToString.Trim
            strNota.sDSC_MUNICIPIO_TRANS = drNota("tr_munic").ToString.Trim
            ' The emission date column feeds the emission, note time, last change and due date
            ' fields alike.
            strNota.sDTA_EMISSAO = drNota("dt_emis").ToString.Trim
            strNota.sDTA_HRA_NOTA = drNota("dt_emis").ToString.Trim
            strNota.sDTA_ULT_ALTERACAO = drNota("dt_emis").ToString.Trim
            strNota.sDTA_VENCIMENTO = drNota("dt_emis").ToString.Trim
            ' Fixed flag values, the same for every note built here.
            strNota.sFLAG_RELACIONA = "V"
            strNota.sFLAG_SITUACAO = "F"
            strNota.sKEY_ELETRONICA = drNota("ch_aces").ToString.Trim
            strNota.sKEY_VALIDACAO = drNota("ch_aces").ToString.Trim
            strNota.sNRO_CEP = drNota("nr_cep").ToString.Trim
            strNota.sNRO_CFOP = String.Empty
            strNota.sNRO_CNPJ = drNota("nr_cgcpf").ToString.Trim
            strNota.sNRO_CNPJ_TRANS = drNota("tr_cgcpf").ToString.Trim
            strNota.sNRO_FONE_TRANS = String.Empty
            strNota.sNRO_MODELO = drNota("ntf_mod").ToString.Trim
            strNota.sNRO_NOTA = drNota("nr_nota").ToString.Trim
            strNota.sNRO_SERIE = drNota("ntf_ser").ToString.Trim
            strNota.sNRO_SSERIE = String.Empty
            strNota.sNRO_TRANS = drNota("tr_num").ToString.Trim
            strNota.sPLC_VEICULO = drNota("tr_placa").ToString.Trim
            strNota.sUF_ENDERECO = drNota("cd_uf").ToString.Trim
            strNota.sUF_NOTA = drNota("cd_uf").ToString.Trim
            strNota.sUF_TRANS = drNota("tr_ufcar").ToString.Trim
            ' This and the other numeric columns below are assigned from Object without explicit
            ' conversion, so a null or non-numeric value raises an error at that line and is
            ' rethrown by the handler.
            strNota.dQTA_ITENS = drNota("qt_itens")
            strNota.dQTA_PESO_BRUTO = 0
            strNota.dQTA_PESO_LIQUIDO = 0
            strNota.dQTA_PRODUTO = drNota("qt_prd")
            strNota.dQTA_TRANS = 0
            ' vl_liq is used for the base, the liquid value and the note total.
            strNota.dVLR_BASE = drNota("vl_liq")
            strNota.dVLR_BASE_RETIDA = 0
            strNota.dVLR_BRUTO = drNota("vl_brt")
            strNota.dVLR_DESCONTO = drNota("vl_dsc")
            strNota.dVLR_DESCONTO_GERAL = 0
            strNota.dVLR_DESPESAS = drNota("vl_desp")
            strNota.dVLR_FRETE = drNota("vl_fret")
            strNota.dVLR_FRETE_TRANS = 0
            strNota.dVLR_ICMS = 0
            strNota.dVLR_IPI = 0
            strNota.dVLR_ISENTO = 0
            strNota.dVLR_LIQUIDO = drNota("vl_liq")
            strNota.dVLR_NOTA = drNota("vl_liq")
            strNota.dVLR_OUTROS = 0
            strNota.dVLR_PARCELA = drNota("vl_parc")
            strNota.dVLR_REPASSE = 0
            strNota.dVLR_SEGU = drNota("vl_segu")
            strNota.dVLR_SUBSTITUICAO = 0
            strNota.dVLR_SUBSTITUIDO = 0
            strNota.iNRO_PERIODO = drNota("nr_perio").ToString.Trim
            strNota.iQTA_PARCELA = drNota("qt_parc")

        Catch ex As Exception

            ' Same wrapping as in PreencheItensKit, with the method name before the original
            ' message.
            Throw New Exception("PreencheNota - " & vbCrLf & ex.Message)

        End Try

    End Sub

End Class
