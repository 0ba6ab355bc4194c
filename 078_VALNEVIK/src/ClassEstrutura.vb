''' <summary>
''' Declares the record layouts the program passes around, as value-type structures nested in
''' ClassEstrutura and named from outside as ClassEstrutura.TB_VENDAS and so on. Dados bundles one
''' sale with lists of item, controlled item, receita, commission, title, payment, delivery and
''' nota-item rows, plus single movcaixa, brinde and nota records. Most row types carry sCOD_LOJA,
''' and related types repeat key fields such as sNRO_VENDA with sDTA_HRA_VENDA, or sNRO_MOVIMENTACAO
''' with sFLG_MOVIMENTACAO and sDTA_MOVIMENTACAO, so rows in separate lists can be matched. Where a
''' field has a one-letter prefix, it follows the declared type: s for String, i for Integer and d
''' for Decimal.
''' </summary>
Public Class ClassEstrutura
    ''' <summary>
    ''' Dados is a Structure, so assigning it or passing it by value copies its fields. The List
    ''' fields are references, though, so both copies share the same lists. Each List field is
    ''' Nothing until a caller creates it. The single-record fields strVenda, strMovCx, strBrinde
    ''' and strNota exist at once, with their strings Nothing and their numbers zero. strItens and
    ''' strItensNota share the element type TB_ITENS_MOVIMENTACAO, so both lists hold the same item
    ''' layout.
    ''' </summary>
    Structure Dados
        ''# ITENS__MOVIMENTACAO
        Dim strItens As List(Of TB_ITENS_MOVIMENTACAO)
        ''# ITENS CONTROLADO
        Dim strItensControl As List(Of TB_ITENS_CONTROLADO)
        ''# ITENS RECEITA
        Dim strItensReceita As List(Of TB_ITENS_RECEITA)
        ''# COMISSAO
        Dim strComissao As List(Of TB_ITENS_COMISSAO)
        '' TB_VENDAS
        Dim strVenda As TB_VENDAS
        '' TB_DADOS_VENDAS
        Dim strDados As List(Of TB_DADOS_VENDAS)
        '' TITULO
        Dim strTitulo As List(Of TB_TITULO_FINANCEIRO)
        '' TITULO_VENDA
        Dim strTitVda As List(Of TB_TITULO_VENDA)
        '' PAGAMENTOS
        Dim strPag As List(Of TB_PAGAMENTOS)
        '' MOVCAIXA
        Dim strMovCx As TB_VDA_MOVCAIXA
        '' Brinde
        Dim strBrinde As TB_BRINDE
        '' Comanda
        Dim strNota As TB_NOTA
        '' Itens Nota
        Dim strItensNota As List(Of TB_ITENS_MOVIMENTACAO)
        '' Entregas
        Dim strEntrega As List(Of TB_ENTREGAS)

    End Structure
    ''' <summary>
    ''' All three fields are String, RecordCount included, so a caller has to convert any count
    ''' itself; a new instance holds Nothing in each, not an empty string.
    ''' </summary>
    Structure Comunicacao
        Dim TransactionType As String
        Dim RecordCount As String
        Dim ErrorText As String
    End Structure 'Utilizado principalmente na comunicação com Web Service
    ''' <summary>
    ''' dQtd_Ponto is Decimal, so fractional point quantities are stored without rounding, while the
    ''' two code fields are text and keep any leading zeros as given.
    ''' </summary>
    Structure TB_BRINDE
        Dim sCod_Cliente As String
        Dim sCod_Consumidor As String
        Dim dQtd_Ponto As Decimal
    End Structure
    ''' <summary>
    ''' One item row, used for both Dados.strItens and Dados.strItensNota. Its key fields sCOD_LOJA,
    ''' sCOD_PRODUTO, sNRO_MOVIMENTACAO, sFLG_MOVIMENTACAO, sDTA_MOVIMENTACAO and iIDE_SEQFIS also
    ''' appear in TB_ITENS_COMISSAO, so a commission row can be lined up with its item. All the DTA
    ''' fields are strings, so the type does no date checking or arithmetic.
    ''' </summary>
    Structure TB_ITENS_MOVIMENTACAO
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
        Dim sFLG_TROCA As String
        Dim sSTS_ITEM_MOVIMENTACAO As String
        Dim sDTA_DURACAO As String
        Dim sIDE_MAQUINA As String
        Dim sDSC_CLASSIFICACAO As String
        Dim sNRO_CFOP As String
        Dim sCOD_TRIBUTACAO As String
        Dim sCOD_UNIDADE As String
        Dim sCOD_SITUACAO As String
        Dim sCOD_MVA As String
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
        Dim sFLG_KIT As String
        Dim sCURVA_ABCQ As String
        Dim sCURVA_ABCV As String
        Dim sCURVA_RANKQ As String
        Dim sCURVA_RANKV As String
        Dim sCOD_ENDERECO As String
        Dim sCOD_LINHA_PRODUTO As String
        Dim sCOD_PROMOCAO As String
        Dim sDSC_UNIDADE As String
        Dim sDTA_VENCIMENTO As String
        Dim sDTA_FABRICACAO As String
        ''' <summary>
        ''' iIDE_SEQFIS is Integer here but String in TB_ITENS_CONTROLADO, so comparing the two
        ''' needs a conversion; an unset value reads as zero and cannot be told apart from a real
        ''' zero.
        ''' </summary>
        Dim iIDE_SEQFIS As Integer
        Dim iDIA_DURACAO As Integer
        ''' <summary>
        ''' The three PER/VLR discount pairs, dVLR_DESC_CAIXA and dVLR_DESC_TOTAL are independent
        ''' Decimals; nothing in the structure ties the total to the parts, so whoever fills them
        ''' keeps them consistent.
        ''' </summary>
        Dim dPER_DESC_1 As Decimal
        Dim dPER_DESC_2 As Decimal
        Dim dPER_DESC_3 As Decimal
        Dim dVLR_DESC_1 As Decimal
        Dim dVLR_DESC_2 As Decimal
        Dim dVLR_DESC_3 As Decimal
        Dim dVLR_DESC_CAIXA As Decimal
        Dim dVLR_DESC_TOTAL As Decimal
        Dim dVLR_ITEM As Decimal
        Dim dVLR_LIQUIDO As Decimal
        Dim dQTD_ESTOQUE As Decimal
        Dim dQTD_ESTOQUE_ANTERIOR As Decimal
        Dim dVLR_PMU As Decimal
        Dim dVLR_COMPRA As Decimal
        Dim dQTD_EMBALAGEM As Decimal
        Dim dPER_TRIBUTACAO As Decimal
        Dim dPER_SITUACAO As Decimal
        Dim dVLR_ICMS As Decimal
        Dim dVLR_MVA As Decimal
        Dim dQTD_ATENDIDO As Decimal
        Dim dQTD_PEDIDO As Decimal
        Dim dQTD_RECEBIDO As Decimal
        Dim dVLR_BASE As Decimal
        Dim dVLR_SUBSTITUICAO As Decimal
        Dim dVLR_IPI As Decimal
        Dim dVLR_TROCA As Decimal
        Dim dPER_MARGEM As Decimal
        Dim dVLR_FCP As Decimal
        Dim dVLR_DESPESAS As Decimal
        Dim dVLR_OUTROS As Decimal
        Dim dVLR_FRETE As Decimal
        Dim dVLR_SUBSTITUICAO_RETIDA As Decimal
        Dim dVLR_ICMS_RETIDA As Decimal
        Dim dVLR_ICMS_SUBSTITUTO As Decimal
    End Structure
    ''' <summary>
    ''' Carries the same sCOD_LOJA, sCOD_PRODUTO, sNRO_MOVIMENTACAO, sFLG_MOVIMENTACAO and
    ''' sDTA_MOVIMENTACAO keys as an item row, so each entry can be matched to a
    ''' TB_ITENS_MOVIMENTACAO row.
    ''' </summary>
    Structure TB_ITENS_CONTROLADO
        Dim sCOD_LOJA As String
        Dim sCOD_PRODUTO As String
        Dim sCOD_MS As String
        Dim sNRO_MOVIMENTACAO As String
        Dim sFLG_MOVIMENTACAO As String
        Dim sDTA_MOVIMENTACAO As String
        ''' <summary>
        ''' String here, whereas every other type declaring IDE_SEQFIS uses an Integer.
        ''' </summary>
        Dim sIDE_SEQFIS As String
        Dim sDTA_RECEITA As String
        Dim sCOD_CID As String
        Dim sCOD_TIPO_DOCUMENTO As String
        Dim sCOD_ORGAO As String
        Dim sDSC_PACIENTE As String
        Dim sDSC_NOTIFICACAO As String
        Dim sNRO_DOCUMENTO As String
        Dim sCOD_UF As String
        Dim sNRO_IDADE As String
        Dim sFLG_SEXO As String
        Dim sFLG_PROLONGADO As String
        Dim sDSC_OBSERVACAO As String
        Dim sDSC_COMPRADOR As String
        Dim sNRO_LOTE As String
        Dim sNRO_CEP As String
        Dim sNOME_LOGRADOURO As String
        Dim sNRO_IMOVEL As String
        Dim sBAIRRO As String
        Dim sMUNICIPIO As String
        Dim sNRO_FONE As String
        ''' <summary>
        ''' The only numeric field; everything else, sNRO_IDADE and sNRO_CEP included, is text, so
        ''' the type enforces no length or format.
        ''' </summary>
        Dim dQTD_RECEITA As Decimal
    End Structure
    ''' <summary>
    ''' Shares most of its document and person fields with TB_ITENS_CONTROLADO but is keyed by
    ''' sNRO_ORCAMENTO and sDTA_ORCAMENTO, the same pair carried by TB_VENDAS and TB_ENTREGAS, and
    ''' adds sCOD_CLIENTE, sCOD_DEPENDENTE and an Integer iIDE_RECEITA.
    ''' </summary>
    Structure TB_ITENS_RECEITA
        Dim sCOD_LOJA As String
        Dim sCOD_PRODUTO As String
        Dim sNRO_ORCAMENTO As String
        Dim sDTA_ORCAMENTO As String
        Dim sDTA_RECEITA As String
        Dim sNRO_CRM As String
        Dim sDSC_NOTIFICACAO As String
        Dim sDSC_COMPRADOR As String
        Dim sNRO_DOCUMENTO As String
        Dim sFLG_SEXO As String
        Dim sDSC_PACIENTE As String
        Dim sCOD_CID As String
        Dim sFLG_PROLONGADO As String
        Dim sNRO_IDADE As String
        Dim sCOD_UF As String
        Dim sCOD_ORGAO As String
        Dim sCOD_TIPO_DOCUMENTO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_DEPENDENTE As String
        Dim sNRO_CEP As String
        Dim sNOME_LOGRADOURO As String
        Dim sNRO_IMOVEL As String
        Dim sBAIRRO As String
        Dim sMUNICIPIO As String
        Dim sNRO_FONE As String
        Dim sDSC_OBSERVACAO As String
        Dim dQTD_RECEITA As Decimal
        Dim iIDE_RECEITA As Integer
        Dim iIDE_SEQFIS As Integer
    End Structure
    ''' <summary>
    ''' The four dPER_ percentages and iNRO_DIAS_CARTAO are only stored here; no rule in the
    ''' structure links them, and with nothing set all of them read as zero.
    ''' </summary>
    Structure TB_ITENS_COMISSAO
        Dim sCOD_LOJA As String
        Dim sNRO_MOVIMENTACAO As String
        Dim sDTA_MOVIMENTACAO As String
        Dim sCOD_PRODUTO As String
        Dim sFLG_MOVIMENTACAO As String
        Dim sFLG_PRODUTO_QUANTIDADE As String
        Dim sFLG_TAXA_CARTAO As String
        Dim sFLG_CARTAO As String
        Dim sCOD_RESPONSAVEL As String
        Dim sDTA_ULT_ALTERACAO As String
        Dim sFLG_SOBRE_PROMOCAO As String
        Dim sDSC_FORMA_PAGTO As String
        Dim iIDE_SEQFIS As Integer
        Dim iNRO_DIAS_CARTAO As Integer
        Dim dPER_RESPONSAVEL As Decimal
        Dim dPER_MARGEM As Decimal
        Dim dPER_DESCONTO As Decimal
        Dim dPER_ENDERECO As Decimal
    End Structure
    ''' <summary>
    ''' Not part of Dados. Device settings come in groups of a code, a port type and a port field,
    ''' for example sCOD_GAVETA, sCOD_TIPO_PORTAG and sIDE_PORTA_GAVETA, all held as strings;
    ''' iQTD_VIAS_CUPOM is the only number.
    ''' </summary>
    Structure TB_TERMINAL
        Dim sCOD_TERMINAL As String
        Dim sCOD_LOJA As String
        Dim sDSC_TERMINAL As String
        Dim sFLG_TIPO_TERMINAL As String
        Dim sFLG_IDENTIFICACAO As String
        Dim sFLG_REDUCAO As String
        Dim sCOD_BALANCA As String
        Dim sCOD_TIPO_PORTAB As String
        Dim sIDE_PORTA_BALANCA As String
        Dim sCOD_GAVETA As String
        Dim sCOD_TIPO_PORTAG As String
        Dim sIDE_PORTA_GAVETA As String
        Dim sCOD_IMPRESSORA_CHEQUE As String
        Dim sCOD_TIPO_PORTAC As String
        Dim sIDE_PORTA_CHEQUE As String
        Dim sCOD_IMPRESSORA_FISCAL As String
        Dim sIDE_PORTA As String
        Dim sCOD_TIPO_PORTA As String
        Dim sFLG_ARQUIVO_TEXTO As String
        Dim sNRO_SERIE As String
        Dim sNRO_MODELO As String
        Dim sDTA_ULT_ALTERACAO As String
        Dim iQTD_VIAS_CUPOM As Integer
    End Structure
    ''' <summary>
    ''' The seven dVLR_ fields from dVLR_PAGAMENTO to dVLR_PEDIDO are separate Decimals with no
    ''' stored balance, so any net amount has to be worked out by whoever reads the record.
    ''' </summary>
    Structure TB_TITULO_FINANCEIRO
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
        Dim sDSC_CARTAO As String
        Dim sNRO_CONTROLE As String
        Dim sCOD_MOTIVO_ESTORNO As String
        Dim sFLG_PAGAMENTO As String
        Dim sTIP_CARTAO As String
        Dim sNRO_CGCPF_CARTAO As String
        Dim sFLG_BOLETO As String
        ''' <summary>
        ''' Both parcel counters are Integers that default to zero, so a record with neither set
        ''' reads as parcel 0 of 0.
        ''' </summary>
        Dim iNRO_PARCELA As Integer
        Dim iNRO_PARCELA_ATUAL As Integer
        Dim iNRO_PERIODO As Integer
        Dim iIDE_SEQFIS As Integer
        Dim dVLR_PAGAMENTO As Decimal
        Dim dVLR_DESCONTO As Decimal
        Dim dVLR_TITULO As Decimal
        Dim dVLR_JUROS As Decimal
        Dim dVLR_ACRESCIMO As Decimal
        Dim dVLR_ENCARGOS As Decimal
        Dim dVLR_PEDIDO As Decimal
    End Structure
    ''' <summary>
    ''' Holds only keys: sNRO_TITULO on one side and sNRO_VENDA, sDTA_HRA_VENDA and sCOD_LOJA on the
    ''' other. These match the key fields of TB_VENDAS, so Dados.strTitVda relates title numbers to
    ''' the sale.
    ''' </summary>
    Structure TB_TITULO_VENDA
        Dim sNRO_TITULO As String
        Dim sDTA_GERACAO_TITULO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sNRO_VENDA As String
        Dim sDTA_HRA_VENDA As String
        Dim sCOD_LOJA As String
    End Structure
    ''' <summary>
    ''' The single sale header kept in Dados.strVenda. sNRO_VENDA, sDTA_HRA_VENDA and sCOD_LOJA
    ''' match TB_DADOS_VENDAS and TB_TITULO_VENDA, while sNRO_ORCAMENTO with sDTA_ORCAMENTO match
    ''' TB_ITENS_RECEITA and TB_ENTREGAS.
    ''' </summary>
    Structure TB_VENDAS
        Dim sNRO_VENDA As String
        Dim sDTA_HRA_VENDA As String
        Dim sNRO_ORCAMENTO As String
        Dim sDTA_ORCAMENTO As String
        Dim sCOD_LOJA As String
        Dim sCOD_TERMINAL As String
        Dim sSTS_VENDA As String
        Dim sSTS_DEVOLUCAO As String
        Dim sCOD_CAIXA As String
        Dim sFLG_COMISSAO As String
        Dim sFLG_NOTA As String
        Dim sFLG_TIPO As String
        Dim sCOD_ENTREGADOR As String
        Dim sKEY_ACESSO As String
        Dim sNRO_FABRICACAO As String
        Dim sNRO_CONTROLE As String
        Dim sDTA_LIBERADO As String
        Dim sDTA_RECEBIDO As String
        Dim sCOD_USUARIO_LIBERADO As String
        Dim sCOD_USUARIO_RECEBIDO As String
        Dim sCOD_TIPO_FRETE As String
        Dim sFLG_TIPO_SERVICO As String
        ''' <summary>
        ''' iCOO and iCCF are Integers, so zero is also what an unset record holds.
        ''' </summary>
        Dim iCOO As Integer
        Dim iCCF As Integer
        Dim iNRO_DIAS_PRAZO As Integer
        Dim iNRO_DIAS_ENTREGA As Integer
        ''' <summary>
        ''' Amounts and percentages are Decimal, which keeps values such as 0.10 exact instead of
        ''' subject to binary floating-point rounding.
        ''' </summary>
        Dim dPER_FATURA As Decimal
        Dim dPER_DSC_CAIXA As Decimal
        Dim dVLR_VENDA As Decimal
        Dim dVLR_TROCA As Decimal
        Dim dVLR_TROCO As Decimal
        Dim dVLR_FRETE As Decimal
        Dim dPER_SERVICO As Decimal
        Dim dVLR_SERVICO As Decimal
        Dim dVLR_IMPOSTO As Decimal
    End Structure
    ''' <summary>
    ''' Dados keeps these in a list, so one sale can carry several rows, each repeating the sale key
    ''' fields next to sCOD_CLIENTE, sCOD_CONSUMIDOR and sNRO_CGCPF.
    ''' </summary>
    Structure TB_DADOS_VENDAS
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
    ''' Held once per Dados in strMovCx. It points back to the sale through sDTA_HRA_VENDA and
    ''' sCOD_LOJA, and to another record through the sCOD_RELACIONADO/sFLG_RELACIONADO pair, which
    ''' TB_PAGAMENTOS and TB_TITULO_FINANCEIRO also carry in part.
    ''' </summary>
    Structure TB_VDA_MOVCAIXA
        Dim sCOD_LOJA As String
        Dim sDTA_HRA_VENDA As String
        Dim sDTA_HRA_MOVCAIXA As String
        Dim sNRO_MOVCAIXA As String
        Dim sCOD_CAIXA As String
        Dim sCOD_CLIENTE As String
        Dim sDSC_MOVCAIXA As String
        Dim sTIPO_MOVCAIXA As String
        Dim sCOD_MEIO_PAGAMENTO As String
        Dim sCOD_RELACIONADO As String
        Dim sFLG_RELACIONADO As String
        Dim dVLR_MOVCAIXA As Decimal
    End Structure
    ''' <summary>
    ''' The five TEF_ fields are all strings; dVLR_PAGAMENTO is the only amount, and iIDE_SEQFIS and
    ''' iQTD_PARCELAS default to zero when unset.
    ''' </summary>
    Structure TB_PAGAMENTOS
        Dim sNRO_PAGAMENTO As String
        Dim sCOD_LOJA As String
        Dim sDTA_HRA_MOVIMENTACAO As String
        Dim sCOD_MEIO_PAGAMENTO As String
        Dim sCOD_CLIENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sSTS_PAGAMENTO As String
        Dim sCOD_RELACIONADO As String
        Dim sFLG_RELACIONADO As String
        Dim sDSC_CARTAO As String
        Dim sTEF_COD_TEF As String
        Dim sTEF_NOME_PRODUTO As String
        Dim sTEF_NRO_NSU As String
        Dim sTEF_FINALIZACAO As String
        Dim sTEF_NRO_AUTORIZACAO As String
        Dim dVLR_PAGAMENTO As Decimal
        Dim iIDE_SEQFIS As Integer
        Dim iQTD_PARCELAS As Integer
    End Structure
    ''' <summary>
    ''' Keyed by sCOD_LOJA, sNRO_ORCAMENTO and sDTA_ORCAMENTO like TB_ITENS_RECEITA, and has no
    ''' numeric field at all.
    ''' </summary>
    Structure TB_ENTREGAS
        Dim sCOD_LOJA As String
        Dim sDTA_ORCAMENTO As String
        Dim sNRO_ORCAMENTO As String
        Dim sDSC_VEICULO As String
        Dim sDSC_ENDERECO As String
        Dim sNRO_IMOVEL As String
        Dim sDSC_COMPLEMENTO As String
        Dim sNRO_CEP As String
        Dim sDSC_BAIRRO As String
        Dim sNRO_DDD As String
        Dim sNRO_TELEFONE As String
        Dim sDSC_MUNICIPIO As String
        Dim sUF As String
        Dim sDSC_REFERENCIA As String
        Dim sNRO_CELULAR As String
        Dim sCOD_MEIO_PAGTO As String
        Dim sDSC_BANDEIRA As String
        Dim sDTA_ENTREGA As String
    End Structure
    ''' <summary>
    ''' Not referenced by Dados. The three dQTD_ quantities are kept apart; for example, 5, 3 and 0
    ''' are stored as given, with no field holding their difference.
    ''' </summary>
    Structure TB_ENCOMENDA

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
        Dim sDTA_PREVISTO As String
        Dim sDTA_EMISSAO As String
        Dim sDTA_ENTREGA As String
        Dim sDTA_UP As String
        Dim dQTD_ENCOMENDA As Decimal
        Dim dQTD_ATENDIDO As Decimal
        Dim dQTD_ENTREGA As Decimal
        Dim dVLR_VENDA As Decimal
    End Structure
    ''' <summary>
    ''' Held once per Dados as strNota next to the item list strItensNota. The _TRANS fields form a
    ''' separate group beside the record's own fields, and the dVLR_ totals are independent Decimals
    ''' that the structure does not reconcile with the items.
    ''' </summary>
    Structure TB_NOTA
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
        ''' <summary>
        ''' This type spells its flags FLAG_ and its quantities QTA_, unlike the FLG_ and QTD_ used
        ''' in the other types, so copying between types needs the names mapped by hand.
        ''' </summary>
        Dim sFLAG_SITUACAO As String
        Dim sFLAG_RELACIONA As String
        Dim sFLAG_OPERACAO As String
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
        Dim iNRO_PERIODO As Integer
        Dim iQTA_PARCELA As Integer
        Dim iIDE_PEDIDO As Integer
        Dim iIDE_NOTA As Integer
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
        Dim dVLR_IPI As Decimal
    End Structure
    ''' <summary>
    ''' Not part of Dados; every field is a string, so any numeric ordering of sNRO_NFE or
    ''' sNRO_SERIE has to be done by the reader.
    ''' </summary>
    Structure InvoiceElectronic
        Dim sNRO_NFE As String
        Dim sCOD_LOJA As String
        Dim sSTS_NFE As String
        Dim sNRO_SERIE As String
        Dim sNRO_MODELO As String
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sDTA_ULT_ALTERACAO As String
    End Structure
End Class
