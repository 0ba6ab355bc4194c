' Turns one data row for a movement item (receipt, order or quote) into typed records and appends
' them to lists owned by the caller. PreencheItens reads the row's columns once. Each successful
' call adds one movement item and one commission record. It adds a controlled-product record only
' when DTA_RECEITA is non-empty, and a prescription record only when DTA_RECEITA2 is non-empty.
' The lists are passed ByRef and created when Nothing, so a caller can loop over rows, call once
' per row and collect every record. Any failure is rethrown as one exception whose message starts
' with the method name.
Imports Auxiliares
Imports Almevik
Imports System.Data.SqlClient
Imports Conexao
Imports Integracao.ErpWeltenia
Imports ImpressoraFiscal
Imports ClassEstrutura
Imports Microsoft.Reporting.WinForms
Imports Microsoft.VisualBasic.CallType

Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

#Region "Movimentação [ Recebimento / Pedido / Orçamento ]"

    ''' <summary>
    ''' Precondition: drVdre must contain every column read below except DSC_UNIDADE, because
    ''' DataRow.Item raises ArgumentException for an unknown column name, which then ends in the
    ''' Catch.
    ''' </summary>
    Public Function PreencheItens(ByVal drVdre As DataRow, _
                                  ByRef aItens As List(Of TB_ITENS_MOVIMENTACAO), _
                                  ByRef aItensCtrl As List(Of TB_ITENS_CONTROLADO), _
                                  ByRef aComissao As List(Of TB_ITENS_COMISSAO), _
                                  ByRef aItensReceita As List(Of TB_ITENS_RECEITA)) As Boolean

        ' Set to False at the start and not assigned again, so a call that completes returns
        ' False; failures reach the caller only as exceptions.
        Dim bErroRelat As Boolean

        ' This local instance is used only for the two dates of the second prescription set, while
        ' all other dates are converted through the _oData field.
        Dim oData As New Auxiliares.Data
        Dim oItens As TB_ITENS_MOVIMENTACAO = Nothing
        Dim oItensCtrl As TB_ITENS_CONTROLADO = Nothing
        Dim oComissao As TB_ITENS_COMISSAO = Nothing
        Dim oReceita As TB_ITENS_RECEITA = Nothing


        Try


            bErroRelat = False

            ' Valida se as listas ja foram inicializadas
            If aItens Is Nothing Then
                ' Because the parameter is ByRef, the new list replaces the caller's Nothing, so
                ' the first call in a loop may pass Nothing and later calls append to the same
                ' list.
                aItens = New List(Of TB_ITENS_MOVIMENTACAO)
            End If

            If aItensCtrl Is Nothing Then
                aItensCtrl = New List(Of TB_ITENS_CONTROLADO)
            End If

            If aItensReceita Is Nothing Then
                aItensReceita = New List(Of TB_ITENS_RECEITA)
            End If

            If aComissao Is Nothing Then
                aComissao = New List(Of TB_ITENS_COMISSAO)
            End If

            With drVdre
                oItens.sCOD_ENDERECO = .Item("COD_ENDERECO_PRODUTO").ToString().Trim
                oItens.sCOD_LINHA_PRODUTO = .Item("COD_LINHA_PRODUTO").ToString.Trim
                oItens.sCOD_PROMOCAO = .Item("COD_PROMOCAO").ToString.Trim
                oItens.sFLG_TROCA = .Item("FLG_TROCA").ToString.Trim
                ' Numeric fields take the Object from the row through implicit conversion, so a
                ' DBNull in any of these columns raises InvalidCastException, which the Catch
                ' rewraps.
                oItens.dVLR_TROCA = .Item("VLR_TROCA")
                oItens.sCOD_COFINS = .Item("COD_COFINS").ToString
                oItens.sCOD_MVA = .Item("COD_MVA").ToString
                oItens.sCOD_ORIGEM = .Item("COD_ORIGEM").ToString
                oItens.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString
                oItens.sCOD_SITUACAO = .Item("COD_SITUACAO").ToString
                oItens.sDSC_PRODUTO = .Item("DSC_PRODUTO").ToString
                oItens.sCOD_UNIDADE = .Item("COD_UNIDADE").ToString
                ' DSC_UNIDADE is the only column checked for presence; when the table lacks it,
                ' sDSC_UNIDADE is not assigned here.
                If .Table.Columns.IndexOf("DSC_UNIDADE") >= 0 Then
                    oItens.sDSC_UNIDADE = .Item("DSC_UNIDADE").ToString
                End If
                oItens.dQTD_EMBALAGEM = .Item("QTD_EMBALAGEM")
                oItens.dVLR_COMPRA = .Item("VLR_COMPRA")
                oItens.dVLR_IPI = .Item("VLR_IPI")
                oItens.dVLR_PMU = .Item("VLR_PMU")
                oItens.sCURVA_ABCQ = .Item("CURVA_ABCQ").ToString
                oItens.sCURVA_ABCV = .Item("CURVA_ABCV").ToString
                oItens.sCURVA_RANKQ = .Item("CURVA_RANKQ").ToString
                oItens.sCURVA_RANKV = .Item("CURVA_RANKV").ToString
                oItens.sCOD_PIS = .Item("COD_PIS").ToString
                oItens.sCOD_TRIBUTACAO = .Item("COD_TRIBUTACAO").ToString
                oItens.sDSC_CLASSIFICACAO = .Item("DSC_CLASSIFICACAO").ToString
                oItens.sNRO_CFOP = .Item("NRO_CFOP").ToString
                oItens.sFLG_PIS = .Item("FLG_PIS").ToString
                oItens.sFLG_COFINS = .Item("FLG_COFINS").ToString
                oItens.sIDE_MAQUINA = .Item("IDE_MAQUINA").ToString
                oItens.sFLG_KIT = .Item("FLG_KIT").ToString
                oItens.sCOD_LOJA = .Item("COD_LOJA").ToString
                oItens.sCOD_OCORRENCIA_ESTOQUE = .Item("COD_OCORRENCIA_ESTOQUE").ToString
                oItens.sCOD_ADMINISTRADOR = .Item("COD_ADMINISTRADOR").ToString
                oItens.sCOD_VENDEDOR = .Item("COD_VENDEDOR").ToString
                ' DTA_MOVIMENTACAO is mandatory: CDate on DBNull throws, unlike the optional dates
                ' below.
                oItens.sDTA_MOVIMENTACAO = _oData.DToST(CDate(.Item("DTA_MOVIMENTACAO")))
                ' DBNull.ToString yields an empty string, so both a null and an empty value give
                ' an empty sDTA_DURACAO, while a real date is converted by DToST.
                If .Item("DTA_DURACAO").ToString <> String.Empty Then
                    oItens.sDTA_DURACAO = _oData.DToST(CDate(.Item("DTA_DURACAO").ToString))
                Else
                    oItens.sDTA_DURACAO = String.Empty
                End If
                ' Converting via ToString means a null DIA_DURACAO becomes an empty string, which
                ' CInt cannot convert, so this column and IDE_SEQFIS must hold a value.
                oItens.iDIA_DURACAO = CInt(.Item("DIA_DURACAO").ToString)
                oItens.sDSC_OPERACAO = .Item("DSC_OPERACAO").ToString
                oItens.sFLG_CGCPF = .Item("FLG_CGCPF").ToString
                oItens.sFLG_MOVIMENTACAO = .Item("FLG_MOVIMENTACAO").ToString
                oItens.sFLG_OPERACAO = .Item("FLG_OPERACAO").ToString
                oItens.sFLG_PREMIO = .Item("FLG_PREMIO").ToString
                oItens.iIDE_SEQFIS = CInt(.Item("IDE_SEQFIS").ToString)
                oItens.sNRO_CGCPF = .Item("NRO_CGCPF").ToString
                oItens.sNRO_CRM = .Item("NRO_CRM").ToString
                oItens.sNRO_MOVIMENTACAO = .Item("NRO_MOVIMENTACAO").ToString
                oItens.dPER_DESC_1 = .Item("PER_DESC_1")
                oItens.dPER_DESC_2 = .Item("PER_DESC_2")
                oItens.dPER_DESC_3 = .Item("PER_DESC_3")
                oItens.dPER_TRIBUTACAO = .Item("PER_TRIBUTACAO")
                oItens.dPER_SITUACAO = .Item("PER_SITUACAO")
                oItens.dQTD_ATENDIDO = .Item("QTD_ATENDIDO")
                oItens.dQTD_RECEBIDO = .Item("QTD_RECEBIDO")
                oItens.dQTD_PEDIDO = .Item("QTD_PEDIDO")
                oItens.sSTS_ITEM_MOVIMENTACAO = .Item("STS_ITEM_MOVIMENTACAO").ToString
                oItens.dVLR_BASE = .Item("VLR_BASE")
                oItens.dVLR_DESC_1 = .Item("VLR_DESC_1")
                oItens.dVLR_DESC_2 = .Item("VLR_DESC_2")
                oItens.dVLR_DESC_3 = .Item("VLR_DESC_3")
                oItens.dVLR_DESC_CAIXA = .Item("VLR_DESC_CAIXA")
                oItens.dVLR_DESC_TOTAL = .Item("VLR_DESC_TOTAL")
                oItens.dVLR_ICMS = .Item("VLR_ICMS")
                oItens.dVLR_SUBSTITUICAO = .Item("VLR_SUBSTITUICAO")
                oItens.dVLR_ITEM = .Item("VLR_ITEM")
                oItens.dVLR_LIQUIDO = .Item("VLR_LIQUIDO")
                oItens.dVLR_MVA = .Item("VLR_MVA")
                ' The item's lot comes from NRO_LOTE_MOV, while the controlled record below reads
                ' its lot from the NRO_LOTE column.
                oItens.sNRO_LOTE = .Item("NRO_LOTE_MOV").ToString
                oItens.dQTD_ESTOQUE = .Item("QTD_ESTOQUE")
                oItens.dVLR_OUTROS = .Item("VLR_OUTROS")
                oItens.dVLR_FRETE = .Item("VLR_FRETE")
                oItens.dVLR_DESPESAS = .Item("VLR_DESPESAS")

                If .Item("DTA_VENCIMENTO").ToString <> String.Empty Then
                    oItens.sDTA_VENCIMENTO = _oData.DToST(CDate(.Item("DTA_VENCIMENTO").ToString))
                Else
                    oItens.sDTA_VENCIMENTO = String.Empty
                End If

                If .Item("DTA_FABRICACAO").ToString <> String.Empty Then
                    oItens.sDTA_FABRICACAO = _oData.DToST(CDate(.Item("DTA_FABRICACAO").ToString))
                Else
                    oItens.sDTA_FABRICACAO = String.Empty
                End If

                oItens.dPER_SITUACAO = .Item("PER_SITUACAO")
                oItens.dVLR_FCP = .Item("VLR_FCP")
                oItens.dVLR_SUBSTITUICAO_RETIDA = .Item("VLR_SUBSTITUICAO_RETIDA")
                oItens.dVLR_ICMS_RETIDA = .Item("VLR_ICMS_RETIDA")
                oItens.dVLR_ICMS_SUBSTITUTO = .Item("VLR_ICMS_SUBSTITUTO")


                ' The item is added before the optional records and the commission are built, so
                ' if a later read fails, this item stays in aItens without its companion records
                ' when the exception reaches the caller.
                aItens.Add(oItens)

                ' A non-empty DTA_RECEITA selects the controlled-product path; the record repeats
                ' COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO and IDE_SEQFIS from the same row, and
                ' these fields tie it to the item just added.
                If .Item("DTA_RECEITA").ToString <> String.Empty Then
                    ' Assigning Nothing clears the variable before it is filled, so no field of a
                    ' record built on an earlier call carries over.
                    oItensCtrl = Nothing
                    ' Unlike most fields, these few take the Object directly instead of ToString,
                    ' so they rely on implicit conversion, and a DBNull there throws instead of
                    ' becoming an empty string.
                    oItensCtrl.sCOD_LOJA = .Item("COD_LOJA")
                    oItensCtrl.sCOD_PRODUTO = .Item("COD_PRODUTO")
                    oItensCtrl.sDTA_MOVIMENTACAO = _oData.DToST(CDate(.Item("DTA_MOVIMENTACAO")))
                    oItensCtrl.sDTA_RECEITA = _oData.DToST(CDate(.Item("DTA_RECEITA")))
                    oItensCtrl.sFLG_MOVIMENTACAO = .Item("FLG_MOVIMENTACAO")
                    oItensCtrl.sIDE_SEQFIS = .Item("IDE_SEQFIS")
                    oItensCtrl.sNRO_MOVIMENTACAO = .Item("NRO_MOVIMENTACAO")
                    oItensCtrl.sCOD_MS = .Item("COD_MS").ToString
                    oItensCtrl.sCOD_CID = .Item("COD_CID").ToString
                    oItensCtrl.sCOD_TIPO_DOCUMENTO = .Item("COD_TIPO_DOCUMENTO").ToString
                    oItensCtrl.sCOD_ORGAO = .Item("COD_ORGAO").ToString
                    oItensCtrl.sDSC_PACIENTE = .Item("DSC_PACIENTE").ToString
                    oItensCtrl.sDSC_NOTIFICACAO = .Item("DSC_NOTIFICACAO").ToString
                    oItensCtrl.sNRO_DOCUMENTO = .Item("NRO_DOCUMENTO").ToString
                    oItensCtrl.sCOD_UF = .Item("COD_UF").ToString
                    oItensCtrl.sNRO_IDADE = .Item("NRO_IDADE").ToString
                    oItensCtrl.sFLG_SEXO = .Item("FLG_SEXO").ToString
                    oItensCtrl.sFLG_PROLONGADO = .Item("FLG_PROLONGADO").ToString
                    oItensCtrl.sDSC_OBSERVACAO = .Item("DSC_OBSERVACAO").ToString
                    oItensCtrl.sDSC_COMPRADOR = .Item("DSC_COMPRADOR").ToString
                    oItensCtrl.dQTD_RECEITA = .Item("QTD_RECEITA")
                    oItensCtrl.sNRO_LOTE = .Item("NRO_LOTE").ToString
                    oItensCtrl.sNRO_CEP = .Item("NRO_CEP").ToString
                    oItensCtrl.sNOME_LOGRADOURO = .Item("NOME_LOGRADOURO").ToString
                    oItensCtrl.sNRO_IMOVEL = .Item("NRO_IMOVEL").ToString
                    oItensCtrl.sBAIRRO = .Item("BAIRRO").ToString
                    oItensCtrl.sMUNICIPIO = .Item("MUNICIPIO").ToString
                    oItensCtrl.sNRO_FONE = .Item("NRO_FONE").ToString

                    aItensCtrl.Add(oItensCtrl)
                End If

                ' The second prescription set is read from columns suffixed with 2 and is built
                ' only when DTA_RECEITA2 is non-empty; inside this branch DTA_ORCAMENTO must also
                ' be non-null, since CDate converts it directly.
                If .Item("DTA_RECEITA2").ToString <> String.Empty Then
                    oReceita = Nothing
                    oReceita.sBAIRRO = .Item("BAIRRO2").ToString
                    oReceita.sCOD_CID = .Item("COD_CID2").ToString
                    oReceita.sCOD_CLIENTE = .Item("COD_CLIENTE2").ToString
                    oReceita.sCOD_DEPENDENTE = .Item("COD_DEPENDENTE2").ToString
                    oReceita.sCOD_LOJA = .Item("COD_LOJA").ToString
                    oReceita.sCOD_ORGAO = .Item("COD_ORGAO2").ToString
                    oReceita.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString
                    oReceita.sCOD_TIPO_DOCUMENTO = .Item("COD_TIPO_DOCUMENTO2").ToString
                    oReceita.sCOD_UF = .Item("COD_UF2").ToString
                    oReceita.sDSC_COMPRADOR = .Item("DSC_COMPRADOR2").ToString
                    oReceita.sDSC_NOTIFICACAO = .Item("DSC_NOTIFICACAO2").ToString
                    oReceita.sDSC_OBSERVACAO = .Item("DSC_OBSERVACAO2").ToString
                    oReceita.sDSC_PACIENTE = .Item("DSC_PACIENTE2").ToString
                    ' Dates here go through the local oData created at the start of the method,
                    ' not the _oData field used elsewhere in this method.
                    oReceita.sDTA_ORCAMENTO = oData.DToST(CDate(.Item("DTA_ORCAMENTO")))
                    oReceita.sDTA_RECEITA = oData.DToST(CDate(.Item("DTA_RECEITA2")))
                    oReceita.sFLG_PROLONGADO = .Item("FLG_PROLONGADO2").ToString
                    oReceita.sFLG_SEXO = .Item("FLG_SEXO2").ToString
                    oReceita.sMUNICIPIO = .Item("MUNICIPIO2").ToString
                    oReceita.sNOME_LOGRADOURO = .Item("NOME_LOGRADOURO2").ToString
                    oReceita.sNRO_CEP = .Item("NRO_CEP2").ToString
                    oReceita.sNRO_CRM = .Item("NRO_CRM").ToString
                    oReceita.sNRO_DOCUMENTO = .Item("NRO_DOCUMENTO2").ToString
                    oReceita.sNRO_FONE = .Item("NRO_FONE2").ToString
                    oReceita.sNRO_IDADE = .Item("NRO_IDADE2").ToString
                    oReceita.sNRO_IMOVEL = .Item("NRO_MOVEL2").ToString
                    oReceita.sNRO_ORCAMENTO = .Item("NRO_ORCAMENTO").ToString
                    oReceita.dQTD_RECEITA = .Item("QTD_RECEITA2")
                    ' These integer fields take the raw Object, so IDE_RECEITA2 and IDE_SEQFIS
                    ' must hold values convertible to Integer.
                    oReceita.iIDE_RECEITA = .Item("IDE_RECEITA2")
                    oReceita.iIDE_SEQFIS = .Item("IDE_SEQFIS")

                    aItensReceita.Add(oReceita)
                End If

                ' The commission record is built for every row, whichever optional branches ran
                ' above, and its fields are all trimmed.
                oComissao = Nothing
                oComissao.sCOD_LOJA = .Item("COD_LOJA").ToString.Trim
                oComissao.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString.Trim
                oComissao.sCOD_RESPONSAVEL = .Item("COD_RESPONSAVEL").ToString.Trim
                oComissao.sDSC_FORMA_PAGTO = .Item("DSC_FORMA_PAGTO").ToString.Trim
                ' Here the date is parsed from trimmed text, whereas the item and controlled
                ' records pass the Object to CDate; both paths throw on a null DTA_MOVIMENTACAO.
                oComissao.sDTA_MOVIMENTACAO = _oData.DToST(CDate(.Item("DTA_MOVIMENTACAO").ToString.Trim))
                oComissao.sFLG_CARTAO = .Item("FLG_CARTAO").ToString.Trim
                oComissao.sFLG_MOVIMENTACAO = .Item("FLG_MOVIMENTACAO").ToString.Trim
                oComissao.sFLG_PRODUTO_QUANTIDADE = .Item("FLG_PRODUTO_QUANTIDADE").ToString.Trim
                oComissao.sFLG_SOBRE_PROMOCAO = .Item("FLG_SOBRE_PROMOCAO").ToString.Trim
                oComissao.sFLG_TAXA_CARTAO = .Item("FLG_TAXA_CARTAO").ToString.Trim
                oComissao.sNRO_MOVIMENTACAO = .Item("NRO_MOVIMENTACAO").ToString.Trim
                oComissao.dPER_DESCONTO = .Item("PER_DESCONTO")
                oComissao.dPER_ENDERECO = .Item("PER_ENDERECO")
                oComissao.dPER_MARGEM = .Item("PER_MARGEM")
                oComissao.dPER_RESPONSAVEL = .Item("PER_RESPONSAVEL")
                oComissao.iIDE_SEQFIS = .Item("IDE_SEQFIS")
                ' NRO_DIAS_CARTAO and the percentage columns are converted implicitly, so a null
                ' in any of them stops the commission from being added, after the other records
                ' for this row were already appended.
                oComissao.iNRO_DIAS_CARTAO = .Item("NRO_DIAS_CARTAO")
                aComissao.Add(oComissao)


            End With


            ' Reached only when every read and conversion above succeeded, so a normal return is
            ' always False.
            Return bErroRelat

        Catch ex As Exception
            ' Only the message text is kept, prefixed with the method name and a line break; the
            ' original exception type and stack trace are not attached, so callers can only catch
            ' the general Exception type.
            Throw New Exception("Erro PreencheItens" & vbNewLine & ex.Message)
        End Try


    End Function

#End Region


End Class
