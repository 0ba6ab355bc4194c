''' <summary>
''' Defines plain data records as Structures nested in ClassEstrutura, which has no other members,
''' so outside code names them as ClassEstrutura.TB_VENDAS and so on. Each record is a value type
''' whose Dim fields are public under VB's Structure rules; String, array and List fields start as
''' Nothing, while Decimal and Integer fields start as 0. Dados and ECF bundle the other records:
''' Dados holds single TB_VENDAS, TB_VDA_MOVCAIXA, TB_BRINDE and TB_NOTA values plus arrays of item,
''' commission, sale data, title and payment records, and ECF holds lists of TB_ECFC and
''' TB_DADOS_ECF. On most field names a one-letter prefix gives the type (s String, d Decimal, i
''' Integer), and every date or date-time field is a String.
''' </summary>
Public Class ClassEstrutura




    ''' <summary>
    ''' All three fields start as Nothing, so reading .Length on one before it is assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Public Structure Comunicacao
        Dim TipoMensagem009 As String
        Dim TipoMensagem030 As String
        Dim TipoMensagem000 As String

    End Structure


#Region "Totvs"


    ''' <summary>
    ''' Holds 20 fields copied by value, so after Dim b = a, setting b.dVLR_BRUTO = 10D leaves
    ''' a.dVLR_BRUTO unchanged.
    ''' </summary>
    Public Structure TB_ECFC
        Dim sDTA_ECF As String
        Dim sNRO_TERMINAL As String
        Dim sCOD_LOJA As String
        ''' <summary>
        ''' The d-prefixed totals are Decimal, so a value such as 0.1 stays exact when summed,
        ''' unlike with Double.
        ''' </summary>
        Dim dNRO_GTINICIAL As Decimal
        Dim dNRO_GTFINAL As Decimal
        Dim sNRO_SERIE As String
        Dim sDTA_REDUCAO As String
        Dim sNRO_REINICIO As String
        Dim sCOO_INICIAL As String
        Dim sCOO_FINAL As String
        Dim sCOO_REDUCAOZ As String
        Dim sNRO_VENDA_INICIAL As String
        Dim sNRO_VENDA_FINAL As String
        Dim sNRO_REDUCAOZ As String
        Dim dVLR_BRUTO As Decimal
        Dim dVLR_NAO_FISCAL As Decimal
        Dim dQTD_CANCELADO As Decimal
        Dim dVLR_ACRESCIMO As Decimal
        Dim dVLR_CANCELAMENTO As Decimal
        Dim dVLR_DESCONTO As Decimal
    End Structure

    ''' <summary>
    ''' Repeats sDTA_ECF, sNRO_TERMINAL, sCOD_LOJA and sNRO_SERIE from TB_ECFC. ECF keeps the two
    ''' kinds in separate lists, so only these matching field values tie a TB_DADOS_ECF entry to a
    ''' TB_ECFC entry.
    ''' </summary>
    Public Structure TB_DADOS_ECF

        Dim sDTA_ECF As String
        Dim sNRO_TERMINAL As String
        Dim sCOD_LOJA As String
        Dim sNRO_SERIE As String
        Dim sCOD_TRIBUTADO As String
        Dim dPER_TRIBUTACAO As Decimal
        Dim dVLR_VENDA As Decimal
        Dim dVLR_ICM As Decimal

    End Structure

    ''' <summary>
    ''' Its 38 fields are independent storage, so writing dPER_DESC_1 changes neither dVLR_DESC_1
    ''' nor dVLR_LIQUIDO. Any relation between them is up to the code that fills the structure.
    ''' </summary>
    Public Structure TB_ITENS_ORCAMENTO
        Dim sCOD_LOJA As String
        Dim sCOD_PRODUTO As String
        Dim sNRO_ORCAMENTO As String
        Dim sDTA_ORCAMENTO As String
        ''' <summary>
        ''' iIDE_SEQFIS is an Integer here and also in TB_TITULO_FINANCEIRO, TB_ITENS_COMISSAO,
        ''' TB_ITENS_MOVIMENTACAO and TB_PAGAMENTOS. A checked conversion of a value above
        ''' 2,147,483,647 into it throws OverflowException.
        ''' </summary>
        Dim iIDE_SEQFIS As Integer
        Dim sDSC_PRODUTO As String
        Dim sCOD_VENDEDOR As String
        Dim sNRO_CRM As String
        Dim sSTS_ITEM_ORCAMENTO As String
        ''' <summary>
        ''' sDTA_DURACAO is text and iDIA_DURACAO is a number, and neither field is computed from
        ''' the other.
        ''' </summary>
        Dim sDTA_DURACAO As String
        Dim iDIA_DURACAO As Integer
        Dim dPER_DESC_1 As Decimal
        Dim dPER_DESC_2 As Decimal
        Dim dPER_DESC_3 As Decimal
        Dim dVLR_DESC_1 As Decimal
        Dim dVLR_DESC_2 As Decimal
        Dim dVLR_DESC_3 As Decimal
        Dim dVLR_ITEM As Decimal
        Dim dVLR_LIQUIDO As Decimal
        Dim dVLR_REEMBOLSO As Decimal
        Dim sNRO_LOTE As String
        Dim sDTA_ULT_ALTERACAO As String
        Dim dQTD_ATENDIDO As Decimal
        Dim sCOD_ADMINISTRADOR As String
        Dim sCOD_PROMOCAO As String
        Dim dQTD_PEDIDO As Decimal
        Dim sNRO_RECEITA As String
        Dim sDTA_RECEITA As String
        Dim sDSC_COMPRADOR As String
        Dim sDSC_ENDERECO_COMPRADOR As String
        Dim sNRO_COMPRADOR As String
        Dim sFLG_SEXO_PACIENTE As String
        Dim sDSC_PACIENTE As String
        Dim sCOD_DOENCA As String
        Dim sFLG_PROLONGADO As String
        Dim sCOD_CPG As String
        Dim sDTA_VENCIMENTO As String
        Dim sDTA_FABRICACAO As String
    End Structure

    ''' <summary>
    ''' Holds 52 fields, so passing it ByVal hands the method a full copy. A method that fills it
    ''' must therefore take it ByRef or return it, or the caller's value stays unchanged.
    ''' </summary>
    Public Structure TB_TITULO_FINANCEIRO

        Dim sNRO_TITULO_FINANCEIRO As String
        Dim sCOD_RELACIONADO As String
        Dim sCOD_LOJA As String
        Dim sDTA_TITULO_FINANCEIRO As String
        Dim sDTA_VENCIMENTO As String
        Dim sDTA_PAGAMENTO As String
        Dim sSTS_TITULO_FINANCEIRO As String
        Dim sCOD_CAIXA As String
        Dim sCOD_ESTADO_TITULO As String
        Dim sNRO_TITULO_BANCARIO As String
        Dim sNRO_PEDIDO As String
        Dim sDSC_OBSERVACAO As String
        Dim sCOD_PLANO_CONTAS As String
        Dim sNRO_TITULO_GERADO As String
        Dim sFLG_DATA_FIXA As String
        Dim sDTA_PAGAMENTO_ANTERIOR As String
        Dim sDTA_EMISSAO As String
        Dim dVLR_PAGAMENTO As Decimal
        Dim sNRO_CGCPF As String
        Dim sCOD_BANCO As String
        Dim sNRO_DOCUMENTO_PAGO As String
        Dim sFLG_CTA As String
        Dim sFLG_SERVICO As String
        Dim sCOD_SALDO As String
        Dim sCOD_BAIXA As String
        Dim sNRO_PAGAMENTO As String
        Dim sDTA_HRA_MOVIMENTACAO As String
        Dim sFLG_TITULO_FINANCEIRO As String
        Dim sNRO_AGENCIA As String
        Dim sNRO_CHEQUE As String
        Dim sNRO_CONTA As String
        Dim sNRO_AUTORIZACAO As String
        Dim sNRO_PRACA As String
        Dim sCOD_TIPO_DOCUMENTO As String
        Dim sNRO_DOCUMENTO As String
        Dim sDDD_TELEFONE As String
        Dim sNRO_TELEFONE As String
        Dim dVLR_DESCONTO As Decimal
        Dim dVLR_TITULO As Decimal
        Dim dVLR_JUROS As Decimal
        Dim dVLR_ACRESCIMO As Decimal
        Dim dVLR_ENCARGOS As Decimal
        Dim dVLR_PEDIDO As Decimal
        Dim sDSC_CARTAO As String
        ''' <summary>
        ''' These counters default to 0, so a zero here cannot be told apart from a value that was
        ''' never assigned.
        ''' </summary>
        Dim iNRO_PARCELA As Integer
        Dim iNRO_PARCELA_ATUAL As Integer
        Dim iNRO_PERIODO As Integer
        Dim sNRO_CONTROLE As String
        Dim sCOD_MOTIVO_ESTORNO As String
        Dim sFLG_PAGAMENTO As String
        Dim sFLG_CARTAO As String
        Dim iIDE_SEQFIS As Integer
    End Structure

    ''' <summary>
    ''' Shares sNRO_VENDA, sDTA_HRA_VENDA and sCOD_LOJA with TB_VENDAS and TB_DADOS_VENDAS.
    ''' </summary>
    Public Structure TB_TITULO_VENDA

        Dim sNRO_TITULO As String
        Dim sDTA_GERACAO_TITULO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sNRO_VENDA As String
        Dim sDTA_HRA_VENDA As String
        Dim sCOD_LOJA As String

    End Structure


    ''' <summary>
    ''' Percentages are Decimal, while flags and status values are free String fields with no fixed
    ''' set of allowed values in the type.
    ''' </summary>
    Public Structure TB_ITENS_COMISSAO
        Dim sCOD_LOJA As String
        Dim sNRO_MOVIMENTACAO As String
        Dim sDTA_MOVIMENTACAO As String
        Dim sCOD_PRODUTO As String
        Dim sFLG_MOVIMENTACAO As String
        Dim sFLG_PRODUTO_QUANTIDADE As String
        Dim dPER_RESPONSAVEL As Decimal
        Dim dPER_MARGEM As Decimal
        Dim dPER_DESCONTO As Decimal
        Dim dPER_ENDERECO As Decimal
        Dim sFLG_TAXA_CARTAO As String
        Dim iNRO_DIAS_CARTAO As Integer
        Dim sFLG_CARTAO As String
        Dim sCOD_RESPONSAVEL As String
        Dim sDTA_ULT_ALTERACAO As String
        Dim sFLG_SOBRE_PROMOCAO As String
        Dim iIDE_SEQFIS As Integer
        Dim sDSC_FORMA_PAGTO As String
        Dim sSTS_COMISSAO As String

    End Structure

    ''' <summary>
    ''' With 72 fields this is the largest record. Array elements of a structure are stored inline,
    ''' so a ReDim Preserve on Dados.strItens copies every element's fields into the new array.
    ''' </summary>
    Public Structure TB_ITENS_MOVIMENTACAO
        Dim sCOD_LOJA As String
        Dim sCOD_PRODUTO As String
        Dim sCOD_EAN As String
        Dim sNRO_MOVIMENTACAO As String
        Dim sFLG_MOVIMENTACAO As String
        Dim sDTA_MOVIMENTACAO As String
        Dim sDSC_PRODUTO As String
        Dim sCOD_VENDEDOR As String
        Dim sNRO_CRM As String
        Dim sCOD_OCORRENCIA_ESTOQUE As String
        Dim sFLG_PREMIO As String
        Dim sSTS_ITEM_MOVIMENTACAO As String
        Dim sDTA_DURACAO As String
        Dim iDIA_DURACAO As Integer
        Dim dPER_DESC_1 As Decimal
        Dim dPER_DESC_2 As Decimal
        Dim dPER_DESC_3 As Decimal
        Dim dVLR_DESC_1 As Decimal
        Dim dVLR_DESC_2 As Decimal
        Dim dVLR_DESC_3 As Decimal
        ''' <summary>
        ''' The cash and total discounts are stored beside the three per-level discounts, and
        ''' nothing in the structure sums them.
        ''' </summary>
        Dim dVLR_DESC_CAIXA As Decimal
        Dim dVLR_DESC_TOTAL As Decimal
        Dim dVLR_ITEM As Decimal
        Dim dVLR_LIQUIDO As Decimal
        Dim sIDE_MAQUINA As String
        ''' <summary>
        ''' Stock quantities are Decimal rather than Integer, so fractional amounts such as 0.5 can
        ''' be held.
        ''' </summary>
        Dim dQTD_ESTOQUE As Decimal
        Dim dQTD_ESTOQUE_ANTERIOR As Decimal
        Dim sDSC_CLASSIFICACAO As String
        Dim dVLR_PMU As Decimal
        Dim dVLR_COMPRA As Decimal
        Dim dQTD_EMBALAGEM As Decimal
        Dim sNRO_CFOP As String
        Dim sCOD_TRIBUTACAO As String
        Dim sCOD_UNIDADE As String
        Dim sCOD_SITUACAO As String
        Dim dPER_TRIBUTACAO As Decimal
        Dim dPER_SITUACAO As Decimal
        Dim dVLR_ICMS As Decimal
        Dim sCOD_MVA As String
        Dim dVLR_MVA As Decimal
        Dim dQTD_ATENDIDO As Decimal
        Dim dQTD_PEDIDO As Decimal
        Dim dQTD_RECEBIDO As Decimal
        Dim dVLR_BASE As Decimal
        Dim dVLR_SUBSTITUICAO As Decimal
        Dim sNRO_CGCPF As String
        Dim sCOD_ORIGEM As String
        Dim sFLG_CGCPF As String
        Dim sDSC_OPERACAO As String
        Dim sCOD_PIS As String
        Dim sFLG_PIS As String
        Dim sCOD_COFINS As String
        Dim sFLG_COFINS As String
        Dim sFLG_OPERACAO As String
        Dim sFLG_PRIMEIRO As String
        Dim sFLG_CONTROLE As String
        Dim sNRO_LOTE As String
        Dim sDTA_ULT_ALTERACAO As String
        Dim sDTA_VERSAO As String
        Dim sCOD_ADMINISTRADOR As String
        Dim iIDE_SEQFIS As Integer
        Dim dVLR_IPI As Decimal
        Dim sFLG_KIT As String
        Dim sCURVA_ABCQ As String
        Dim sCURVA_ABCV As String
        Dim sCURVA_RANKQ As String
        Dim sCURVA_RANKV As String
        Dim sCOD_ENDERECO As String
        Dim sCOD_LINHA_PRODUTO As String
        Dim sCOD_PROMOCAO As String
        Dim dVLR_TROCA As Decimal
        Dim dPER_MARGEM As Decimal
    End Structure

    ''' <summary>
    ''' Holds 63 fields and spells its flag fields with sFLAG_ rather than the sFLG_ used elsewhere,
    ''' so a search for flag fields needs both spellings. It also carries an iIDE_NOTA field, as
    ''' TB_VENDAS does.
    ''' </summary>
    Public Structure TB_NOTA
        Dim sCOD_LOJA As String
        Dim sCOD_RELACIONA As String
        Dim sCOD_FRETE As String
        Dim sCOD_MAQ As String
        Dim sDSC_ADICIONAL As String
        Dim sDSC_BAIRRO As String
        Dim sDSC_COMPLEMENTO_TRANS As String
        Dim sDSC_ENDERECO_TRANS As String
        Dim sDSC_FANTASIA_TRANS As String
        Dim sDSC_INSCRICAO_TRANS As String
        Dim sDSC_MARCA_TRANS As String
        Dim sDSC_MUNICIPIO_TRANS As String
        Dim sDTA_EMISSAO As String
        Dim sDTA_HRA_NOTA As String
        Dim sDTA_VENCIMENTO As String
        Dim sFLAG_SITUACAO As String
        Dim sFLAG_RELACIONA As String
        Dim sKEY_ELETRONICA As String
        Dim sKEY_VALIDACAO As String
        Dim sNRO_CEP As String
        Dim sNRO_CFOP As String
        Dim sNRO_CNPJ As String
        Dim sNRO_CNPJ_TRANS As String
        Dim sNRO_FONE_TRANS As String
        Dim sNRO_MODELO As String
        Dim sNRO_NOTA As String
        Dim sNRO_SERIE As String
        Dim sNRO_SSERIE As String
        Dim sNRO_TRANS As String
        Dim sPLC_VEICULO As String
        Dim sUF_NOTA As String
        Dim sUF_TRANS As String
        Dim sUF_ENDERECO As String
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sDTA_ULT_ALTERACAO As String
        ''' <summary>
        ''' The quantity fields here use the QTA prefix, not the QTD used in the other structures.
        ''' </summary>
        Dim dQTA_PRODUTO As Decimal
        Dim dQTA_ITENS As Decimal
        Dim dQTA_TRANS As Decimal
        Dim dQTA_PESO_LIQUIDO As Decimal
        Dim dQTA_PESO_BRUTO As Decimal
        Dim dVLR_BASE As Decimal
        Dim dVLR_BASE_RETIDA As Decimal
        Dim dVLR_BRUTO As Decimal
        Dim dVLR_DESCONTO As Decimal
        Dim dVLR_DESPESAS As Decimal
        Dim dVLR_FRETE As Decimal
        Dim dVLR_FRETE_TRANS As Decimal
        Dim dVLR_LIQUIDO As Decimal
        Dim dVLR_ICMS As Decimal
        Dim dVLR_ISENTO As Decimal
        Dim dVLR_NOTA As Decimal
        Dim dVLR_OUTROS As Decimal
        Dim dVLR_PARCELA As Decimal
        Dim dVLR_REPASSE As Decimal
        Dim dVLR_SUBSTITUICAO As Decimal
        Dim dVLR_SEGU As Decimal
        Dim dVLR_SUBSTITUIDO As Decimal
        Dim dVLR_DESCONTO_GERAL As Decimal
        Dim iNRO_PERIODO As Integer
        Dim iQTA_PARCELA As Integer
        Dim dVLR_IPI As Decimal
        Dim iIDE_PEDIDO As Integer
        Dim iIDE_NOTA As Integer
    End Structure

    ''' <summary>
    ''' A single header record with a String status and the order total held as Decimal. Its items
    ''' live in TB_ITENS_ORCAMENTO, which repeats sNRO_ORCAMENTO, sDTA_ORCAMENTO and sCOD_LOJA.
    ''' </summary>
    Public Structure TB_ORCAMENTOS


        Dim sNRO_ORCAMENTO As String
        Dim sDTA_ORCAMENTO As String
        Dim sCOD_LOJA As String
        Dim sSTS_ORCAMENTO As String
        Dim sCOD_ATENDENTE As String
        Dim sDTA_ULT_ALTERACAO As String
        Dim sCOD_ENTREGADOR As String
        Dim sCOD_TERMINAL As String
        Dim sTIP_PAGAMENTO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_DEPENDENTE As String
        Dim dVLR_ORCAMENTO As Decimal
        Dim dVLR_TROCA As Decimal
        Dim dPER_DESCONTO As Decimal
        Dim dPER_SERVICO As Decimal
        Dim dVLR_TROCO As Decimal
        Dim sCOD_TIPO_DESCONTO As String
        Dim sNOME_FANTASIA As String
        Dim sDTA_ENTREGA As String
        Dim sDSC_ARQUIVO As String
        Dim sNRO_PEDIDO As String
        Dim sFLG_EXPEDICAO As String

    End Structure


    ''' <summary>
    ''' The ordered, served and delivered quantities are stored separately, so nothing in the
    ''' structure keeps dQTD_ATENDIDO at or below dQTD_ENCOMENDA.
    ''' </summary>
    Public Structure TB_ENCOMENDA
        Dim sCOD_PRODUTO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_LOJA As String
        Dim sCOD_DEPENDENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sDTA_ENCOMENDA As String
        Dim sSTS_ENCOMENDA As String
        Dim sNRO_PEDIDO As String
        Dim sDSC_OBSERVACAO As String
        Dim sCOD_USUARIO As String
        Dim sNRO_VENDA As String
        Dim dQTD_ENCOMENDA As Decimal
        Dim dQTD_ATENDIDO As Decimal
        Dim dQTD_ENTREGA As Decimal
        Dim dVLR_VENDA As Decimal
        Dim sDTA_PREVISTO As String
        Dim sDTA_EMISSAO As String
        Dim sDTA_ENTREGA As String
    End Structure


    ''' <summary>
    ''' Each array field is Nothing until it is ReDim'd. For example, ReDim d.strItens(2) creates
    ''' three elements, indices 0 to 2, because VB's upper bound is inclusive, and reading
    ''' d.strItens.Length before that throws. Copying a Dados value copies only the array
    ''' references, so both copies share the same item, title and payment arrays.
    ''' </summary>
    Public Structure Dados
        Dim strItens() As TB_ITENS_MOVIMENTACAO
        Dim strComissao() As TB_ITENS_COMISSAO
        ''' <summary>
        ''' strVenda, strMovCx, strBrinde and strNota are embedded structures, so they are never
        ''' Nothing, although their own String fields start as Nothing.
        ''' </summary>
        Dim strVenda As TB_VENDAS
        Dim strDados() As TB_DADOS_VENDAS
        Dim strTitulo() As TB_TITULO_FINANCEIRO
        Dim strTitVda() As TB_TITULO_VENDA
        Dim strPag() As TB_PAGAMENTOS
        Dim strMovCx As TB_VDA_MOVCAIXA
        Dim strBrinde As TB_BRINDE
        Dim strNota As TB_NOTA
    End Structure

    ''' <summary>
    ''' Both lists are Nothing until assigned with New List. The List indexer returns a copy of the
    ''' structure, so the compiler rejects e.strEcf(0).dVLR_BRUTO = 1; read the element, change the
    ''' copy and assign it back to e.strEcf(0).
    ''' </summary>
    Public Structure ECF

        Dim strEcf As List(Of TB_ECFC)
        Dim strDadosEcf As List(Of TB_DADOS_ECF)
    End Structure

    ''' <summary>
    ''' Uses lowercase names without a type prefix. The last five fields are Decimal, and all the
    ''' others, including the date and time fields, are String.
    ''' </summary>
    Public Structure ProdMov
        Dim cd_prd As String
        Dim cd_user As String
        Dim ds_hist As String
        Dim tb_mov As String
        Dim cd_ocest As String
        Dim dt_mov As String
        Dim nr_ped As String
        Dim st_flg As String
        Dim cd_cli As String
        Dim st_rom As String
        Dim hr_stamp As String
        Dim nr_lote As String
        Dim nr_nota As String
        Dim dt_nota As String
        Dim cd_user2 As String
        Dim nr_not2 As String
        Dim qt_estan As Decimal
        Dim qt_mov As Decimal
        Dim vl_op As Decimal
        Dim vl_cpa As Decimal
        Dim vl_pmu As Decimal
    End Structure


    ''' <summary>
    ''' iCOO and iCCF are Integer, while most numbering fields elsewhere are String, so filling them
    ''' with CInt from text throws InvalidCastException when the text is not numeric.
    ''' </summary>
    Public Structure TB_VENDAS

        Dim sNRO_VENDA As String
        Dim sDTA_HRA_VENDA As String
        Dim sCOD_LOJA As String
        Dim sSTS_VENDA As String
        Dim sCOD_CAIXA As String
        Dim dVLR_VENDA As Decimal
        Dim sFLG_COMISSAO As String
        Dim sFLG_NOTA As String
        Dim iCOO As Integer
        Dim iCCF As Integer
        Dim sCOD_ENTREGADOR As String
        Dim iIDE_NOTA As Integer
        Dim dPER_FATURA As Decimal
        Dim dPER_DSC_CAIXA As Decimal
        Dim dVLR_TROCA As Decimal
        Dim dVLR_TROCO As Decimal
    End Structure

    ''' <summary>
    ''' Repeats the first four fields of TB_VENDAS, and Dados holds these records as an array beside
    ''' a single strVenda.
    ''' </summary>
    Public Structure TB_DADOS_VENDAS

        Dim sNRO_VENDA As String
        Dim sDTA_HRA_VENDA As String
        Dim sCOD_LOJA As String
        Dim sSTS_VENDA As String
        Dim sFLG_DADOS_VENDAS As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sNRO_CGCPF As String
    End Structure

    ''' <summary>
    ''' iQTD_PARCELAS is a whole-number Integer, and dVLR_PAGAMENTO keeps the amount exact as
    ''' Decimal.
    ''' </summary>
    Public Structure TB_PAGAMENTOS

        Dim sNRO_PAGAMENTO As String
        Dim sCOD_LOJA As String
        Dim sDTA_HRA_MOVIMENTACAO As String
        Dim sCOD_MEIO_PAGAMENTO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sSTS_PAGAMENTO As String
        Dim dVLR_PAGAMENTO As Decimal
        Dim iIDE_SEQFIS As Integer
        Dim iQTD_PARCELAS As Integer
    End Structure

    ''' <summary>
    ''' Carries sCOD_MEIO_PAGAMENTO, as TB_PAGAMENTOS does, and is held once in Dados.strMovCx.
    ''' </summary>
    Public Structure TB_VDA_MOVCAIXA

        Dim sCOD_LOJA As String
        Dim sDTA_HRA_VENDA As String
        Dim sDTA_HRA_MOVCAIXA As String
        Dim sNRO_MOVCAIXA As String
        Dim sCOD_CAIXA As String
        Dim sCOD_CLIENTE As String
        Dim sDSC_MOVCAIXA As String
        Dim sTIPO_MOVCAIXA As String
        Dim dVLR_MOVCAIXA As Decimal
        Dim sCOD_MEIO_PAGAMENTO As String
    End Structure

    ''' <summary>
    ''' Uses mixed-case field names unlike the other structures, and dQtd_Ponto is Decimal, so
    ''' fractional points can be stored.
    ''' </summary>
    Public Structure TB_BRINDE

        Dim sCod_Cliente As String
        Dim sCod_Consumidor As String
        Dim dQtd_Ponto As Decimal
    End Structure

#End Region

End Class
