''' <summary>
''' Declares a set of record layouts as structures nested in one class, each a flat list of public
''' fields with no methods, constructors or validation. Trailing comments on many fields give a
''' column type and size, but the structures enforce neither, so lengths, formats and ranges are
''' whatever the code filling them writes. Dates and most codes are held as String, while amounts,
''' rates and quantities are mostly Decimal, so any parsing, formatting or arithmetic on string
''' fields needs explicit conversion outside these types. Being value types, every assignment or
''' parameter pass copies all fields, and a new instance starts with String fields set to Nothing
''' and numeric fields set to zero. Several layouts repeat the same groups of identifying fields
''' with the same names and types, so values can be carried between them field by field.
''' </summary>
Public Class ClassEstrutura

''' <summary>
''' Identifiers, dates and flags are Strings, money and percentages are Decimal, and the two day
''' counts are Integer. The size in each trailing comment is not checked here: an sNRO_VENDA value
''' of 6 characters, one more than the 5 noted, is stored whole, and any truncation or rejection
''' depends on where the value is later written.
''' </summary>
Public Structure TB_VENDAS
    Public sNRO_VENDA As String         'character         5
    ''' <summary>
    ''' Held as text although the column is noted as datetime, so comparing two of these fields
    ''' orders them by characters, not by time. For example "9/1/2020" sorts after "10/1/2020"
    ''' because '9' is greater than '1', unless every value uses the same fixed-width, year-first
    ''' layout.
    ''' </summary>
    Public sDTA_HRA_VENDA As String     'datetime        8
    Public sCOD_LOJA As String          'varchar      4
    Public sSTS_VENDA As String         'varchar      3
    Public sCOD_CAIXA As String         'varchar      3
    Public sCOD_TERMINAL As String      'varchar      3
    Public sFLG_COMISSAO As String      'varchar      1
    ''' <summary>
    ''' Noted as numeric columns but typed String, so stepping to the next number needs a conversion
    ''' first, and an unset field is Nothing rather than zero. The same names appear as Integer iCOO
    ''' and iCCF in TB_ORCAMENTOS, so copying between the two layouts also needs a conversion.
    ''' </summary>
    Public sCOO As String               'numeric         9
    Public sCCF As String               'numeric         9
    Public sFLG_NOTA As String          'character         1
    Public sFLG_TIPO As String          'character         1
    Public sSTS_DEVOLUCAO As String     'character         1
    Public sDTA_LIBERADO As String      'datetime        8
    Public sDTA_RECEBIDO As String      'datetime        8
    Public sCOD_ENTREGADOR As String    'varchar      15
    Public sNRO_ORCAMENTO As String     'numeric         9
    Public sDTA_ORCAMENTO As String     'datetime        8
    Public sCOD_TIPO_ORCAMENTO As String 'character       1
    Public sIDE_NOTA As String          'integer         4
    Public sDSC_TOKEN As String         'character      40
    Public sCOD_TIPO_FRETE As String    'character         1
    Public sFLG_TIPO_SERVICO As String  'character         1
    ''' <summary>
    ''' Decimal keeps base-ten values exactly, so adding money fields does not drift the way Double
    ''' does: 0.1 plus 0.2 is exactly 0.3 here. Nothing in the structure ties dVLR_VENDA to the
    ''' troco, frete, servico or imposto fields; any relation between them is kept by the code that
    ''' fills them.
    ''' </summary>
    Public dPER_FATURA As Decimal       'numeric         9
    Public dPER_DSC_CAIXA As Decimal    'numeric         9
    Public dVLR_VENDA As Decimal        'numeric         9
    Public dVLR_TROCO As Decimal        'numeric         9
    Public dVLR_TROCA As Decimal        'numeric         9
    Public dVLR_FRETE As Decimal        'numeric         9
    Public dPER_SERVICO As Decimal      'numeric         9
    Public dVLR_SERVICO As Decimal      'numeric         9
    Public dVLR_IMPOSTO As Decimal      'numeric         9
    ''' <summary>
    ''' Integer is wider than the smallint noted in the comments (-32768 to 32767), so a value such
    ''' as 40000 is accepted in memory even though the noted column type cannot hold it.
    ''' </summary>
    Public iNRO_DIAS_PRAZO As Integer   'smallint        2
    Public iNRO_DIAS_ENTREGA As Integer 'smallint        2
End Structure

''' <summary>
''' Shares sNRO_VENDA, sDTA_HRA_VENDA and sCOD_LOJA with TB_VENDAS, all as String, so those three
''' fields can be copied across with no conversion. Every field here is a String, so a new instance
''' holds seven Nothing values until filled.
''' </summary>
Public Structure TB_TITULO_VENDA
    Public sNRO_TITULO As String
    Public sDTA_GERACAO_TITULO As String
    Public sCOD_CLIENTE As String
    Public sCOD_CONSUMIDOR As String
    Public sNRO_VENDA As String
    Public sDTA_HRA_VENDA As String
    Public sCOD_LOJA As String
End Structure

''' <summary>
''' Most fields come in initial and final pairs. The COO, CCF and sale-number pairs are Strings, so
''' checking that a final value is not below its initial value needs a numeric conversion: as text,
''' "100" is less than "99".
''' </summary>
Public Structure TB_ECF
    Public sDTA_ECF As String           'datetime       8
    Public sNRO_TERMINAL As String      'character       1
    Public sCOD_LOJA As String          'character       4
    Public sNRO_SERIE As String         'character      20
    Public sDTA_REDUCAO As String       'datetime       8
    ''' <summary>
    ''' Both reset and reduction counters are noted as integer columns but kept as String, so they
    ''' start as Nothing, not zero, and arithmetic on them needs conversion.
    ''' </summary>
    Public sNRO_REINICIO As String      'integer        4
    Public sCOO_INICIAL As String       'numeric        9
    Public sCOO_FINAL As String         'numeric        9
    Public sCCF_INICIAL As String      'numeric        9
    Public sCCF_FINAL As String         'numeric        9
    Public sCOO_REDUCAOZ As String      'numeric        9
    Public sNRO_VENDA_INICIAL As String 'character      5
    Public sNRO_VENDA_FINAL As String   'character      5
    Public sNRO_REDUCAOZ As String      'integer        4
    Public sNRO_FABRICACAO As String    'character      8
    Public dVLR_BRUTO As Decimal        'numeric        9
    Public dVLR_NAO_FISCAL As Decimal   'numeric        9
    ''' <summary>
    ''' Typed Decimal like the value fields around it, so it can hold a fractional count; nothing
    ''' here rounds it to a whole number.
    ''' </summary>
    Public dQTD_CANCELADO As Decimal    'numeric        9
    Public dVLR_ACRESCIMO As Decimal    'numeric        9
    Public dVLR_CANCELAMENTO As Decimal 'numeric        9
    Public dVLR_DESCONTO As Decimal     'numeric        9
    ''' <summary>
    ''' Noted as 18-digit columns. Decimal carries about 28 significant digits, so a value such as
    ''' 123456789012345678.99 is held without loss, while a Double would drop digits beyond roughly
    ''' 15 to 17.
    ''' </summary>
    Public dNRO_GTINICIAL As Decimal    'numeric       18
    Public dNRO_GTFINAL As Decimal      'numeric       18
End Structure

''' <summary>
''' Starts with the same three String fields that TB_VENDAS uses for sale number, sale date-time and
''' store. sCOD_CLIENTE is noted as an integer column but stays a String like every other field in
''' this layout.
''' </summary>
Structure TB_DADOS_VENDAS
    Public sNRO_VENDA As String    'character      5
    Public sDTA_HRA_VENDA As String    'datetime       8
    Public sCOD_LOJA As String    'character      4
    Public sSTS_VENDA As String    'character      3
    Public sFLG_DADOS_VENDAS As String    'character      1
    Public sCOD_CLIENTE As String    'integer      4
    Public sCOD_CONSUMIDOR As String    'character     15
    ''' <summary>
    ''' As a String the value keeps leading zeros; converting "01234567890" to a number would give
    ''' 1234567890 and drop the leading zero.
    ''' </summary>
    Public sNRO_CGCPF As String    'character     14
End Structure

''' <summary>
''' Mixes String codes, flags and dates with Decimal quantities and prices. sCOD_LOTE is noted at
''' 150 characters, the same width as the lot fields of TB_LOTE, TB_ITENS_MOVIMENTACAO and
''' TB_ITENS_ORCAMENTO, and all four are Strings.
''' </summary>
Public Structure TB_PRODUTO_ESTOQUE
    Public sCOD_ENDERECO_PRODUTO As String 'character       15
    Public sCOD_PRODUTO As String 'numeric       9
    Public sCOD_LOJA As String 'character       4
    Public sCOD_LOTE As String 'character     150
    Public sCURVA_ABCQ As String 'character       1
    Public sCURVA_ABCV As String 'character       1
    ''' <summary>
    ''' Rank fields are noted as smallint but typed String, so sorting them as text puts "10" before
    ''' "9"; convert them before ordering or comparing.
    ''' </summary>
    Public sCURVA_RANKQ As String 'smallint        2
    Public sCURVA_RANKV As String 'smallint        2
    Public sDTA_ALTERACAO_VALOR As String 'datetime        8
    Public sDTA_ATUAL As String 'datetime        8
    Public sDTA_COMPRA As String 'datetime        8
    Public sDTA_ESTOQUE_ZERADO As String 'datetime        8
    Public sDTA_ULTIMA_COMPRA As String 'datetime        8
    Public sDTA_ULTIMA_ENTRADA As String 'datetime        8
    Public sDTA_ULTIMA_VENDA As String 'datetime        8
    Public sDTA_VALIDADE As String 'datetime        8
    Public sFLAG_CONTROLE As String 'character       1
    Public sFLAG_ENDERECO As String 'character       1
    Public sFLAG_ETIQUETA As String 'character       1
    Public sFLAG_MAXIMO As String 'character       1
    Public sFLG_CONCILIACAO As String 'character       1
    Public sFLG_MARGEM As String 'character       1
    Public sSTATUS_PRODUTO As String 'character       3
    Public sFLAG_KIT As String 'character       1
    ''' <summary>
    ''' Noted as smallint yet held as text. TB_ITENS_ORCAMENTO keeps a similarly named value as
    ''' Decimal dTributacao, so moving a value between the two needs a conversion.
    ''' </summary>
    Public sTRIBUTACAO As String 'smallint        2
    Public dPORCENTO_DESCONTO As Decimal 'numeric       9
    Public dDESCONTO_MAXIMO As Decimal 'numeric       9
    Public dQTA_DEMANDA_CALCULADA As Decimal 'numeric       9
    Public dQTA_DEMANDA_INFORMADA As Decimal 'numeric       9
    ''' <summary>
    ''' Noted as an integer column but typed Decimal, so nothing here stops a fractional value such
    ''' as 2.5 from being stored.
    ''' </summary>
    Public dQTA_EMBALAGEM As Decimal 'integer       4
    Public dQTA_EMPE As Decimal 'numeric       9
    ''' <summary>
    ''' Stock quantities are Decimal, so fractional quantities are representable, and negative
    ''' values are not blocked by the structure.
    ''' </summary>
    Public dQTA_ESTOQUE As Decimal 'numeric       9
    Public dQTA_ESTOQUE_MINIMO As Decimal 'numeric       9
    Public dQTA_FALTA As Decimal 'numeric       9
    Public dQTA_PENDENTE As Decimal 'numeric       9
    Public dPER_CONVERSOR As Decimal 'numeric       9
    Public dPER_MARGEM As Decimal 'numeric       9
    Public dVALOR_COMPRA As Decimal 'numeric       9
    Public dVALOR_DESCONTO_1 As Decimal 'numeric       9
    Public dVALOR_PMU As Decimal 'numeric       9
    Public dVALOR_PRECO_ANTERIOR As Decimal 'numeric       9
    Public dVALOR_VENDA As Decimal 'numeric       9
End Structure

''' <summary>
''' A one-character code paired with a description noted at 30 characters; both are Strings that
''' start as Nothing.
''' </summary>
Structure TB_ORIGEM
    Public sCOD_ORIGEM As String 'character       1
    Public sDSC_ORIGEM As String 'character      30
End Structure

''' <summary>
''' No field carries a size comment. Strings hold dates, codes and account data; Decimals hold the
''' amounts; Integers hold the sequence, installment and period numbers.
''' </summary>
Structure TB_TITULO_FINANCEIRO
    Public sNRO_TITULO_FINANCEIRO As String
    Public sCOD_ESTADO_TITULO As String
    Public sCOD_RELACIONADO As String
    Public sCOD_LOJA As String
    Public sCOD_TIPO_DOCUMENTO As String
    ''' <summary>
    ''' Area code and number are separate fields, so combining them for display is up to the caller;
    ''' an unset part is Nothing.
    ''' </summary>
    Public sDDD_TELEFONE As String
    Public sDTA_TITULO_FINANCEIRO As String
    Public sDTA_VENCIMENTO As String
    Public sDTA_PAGAMENTO As String
    Public sDSC_CARTAO As String
    Public sSTS_TITULO_FINANCEIRO As String
    Public sCOD_CAIXA As String
    Public sDSC_OBSERVACAO As String
    Public sCOD_PLANO_CONTAS As String
    Public sCOD_MOTIVO_ESTORNO As String
    Public sNRO_TITULO_GERADO As String
    Public sNRO_TITULO_BANCARIO As String
    Public sNRO_PEDIDO As String
    Public sFLG_DATA_FIXA As String
    Public sDTA_PAGAMENTO_ANTERIOR As String
    Public sDTA_EMISSAO As String
    Public sNRO_CGCPF As String
    Public sCOD_BANCO As String
    Public sNRO_DOCUMENTO_PAGO As String
    Public sFLG_CTA As String
    Public sFLG_SERVICO As String
    Public sCOD_SALDO As String
    Public sCOD_BAIXA As String
    Public sNRO_PAGAMENTO As String
    Public sDTA_HRA_MOVIMENTACAO As String
    Public sFLG_TITULO_FINANCEIRO As String
    Public sFLG_PAGAMENTO As String
    Public sNRO_AGENCIA As String
    Public sNRO_CHEQUE As String
    Public sNRO_CONTA As String
    Public sNRO_CONTROLE As String
    Public sNRO_DOCUMENTO As String
    Public sNRO_AUTORIZACAO As String
    Public sNRO_PRACA As String
    Public sNRO_TELEFONE As String
    ''' <summary>
    ''' Payment, discount, title, interest, increase and charge amounts are independent Decimals.
    ''' Nothing here derives a balance from them or keeps dVLR_PAGAMENTO within dVLR_TITULO.
    ''' </summary>
    Public dVLR_PAGAMENTO As Decimal
    Public dVLR_DESCONTO As Decimal
    Public dVLR_TITULO As Decimal
    Public dVLR_JUROS As Decimal
    Public dVLR_ACRESCIMO As Decimal
    Public dVLR_ENCARGOS As Decimal
    Public dVLR_PEDIDO As Decimal
    ''' <summary>
    ''' Integer here, while sIDE_SEQFIS in TB_ITENS_MOVIMENTACAO, TB_ITENS_ORCAMENTO and
    ''' TB_ITENS_CONTROLADO is a String, so copying between these layouts needs a conversion.
    ''' </summary>
    Public iIDE_SEQFIS As Integer
    ''' <summary>
    ''' Total and current installment are separate Integers with no check between them, so a current
    ''' value of 5 with a total of 3 is representable.
    ''' </summary>
    Public iNRO_PARCELA As Integer
    Public iNRO_PARCELA_ATUAL As Integer
    Public iNRO_PERIODO As Integer
End Structure


''' <summary>
''' Product descriptive data with codes and text as Strings and a single Decimal quantity.
''' </summary>
Public Structure TB_PRODUTO_BASICO

    Public sCOD_PRODUTO As String            'numeric       9
    Public sCOD_LINHA_PRODUTO As String   'numeric       6
    Public sCOD_ATRIBUTO_1 As String      'character       4
    Public sCOD_ATRIBUTO_2 As String      'character       4
    Public sCOD_FABRICANTE As String      'character       6
    Public sCOD_UNIDADE As String         'character       6
    Public sDSC_PRODUTO As String         'character      60
    Public sDSC_TECNICO As String         'character      60

    Public sCOD_GRUPO_PRODUTO As String   'character       1
    Public sCOD_TIPO_PRODUTO As String    'character       1
    Public sCOD_CLASSIFICACAO As String   'character       2
    Public sFLAG_ARREDONDAMENTO As String 'character       1
    Public sFLAG_PROPRIO As String        'character       1
    Public sCOD_UNIDADE_MEDIDA As String  'character       3

    ''' <summary>
    ''' dQTA_INFO is the only numeric field. The two Strings after it have no size comment, and
    ''' sCOD_LOJA_REMOTA is a store code separate from any local store field.
    ''' </summary>
    Public dQTA_INFO As Decimal           'numeric       9
    Public sFLG_REDUCAO As String
    Public sCOD_LOJA_REMOTA As String

End Structure


''' <summary>
''' The first four fields repeat TB_ECF's sDTA_ECF, sNRO_TERMINAL, sCOD_LOJA and sNRO_SERIE with the
''' same types, so they can be copied straight from a TB_ECF value.
''' </summary>
Public Structure TB_DADOS_ECF

    Public sDTA_ECF As String 'datetime        8
    Public sNRO_TERMINAL As String 'character       1
    Public sCOD_LOJA As String 'character       4
    Public sNRO_SERIE As String 'character      20
    Public sCOD_TRIBUTADO As String
    ''' <summary>
    ''' Rate, sale value and tax value are independent Decimals; the structure does not compute
    ''' dVLR_ICMS from the other two.
    ''' </summary>
    Public dPER_TRIBUTACAO As Decimal
    Public dVLR_VENDA As Decimal
    Public dVLR_ICMS As Decimal
End Structure


''' <summary>
''' Almost every field is a one-character String code or flag; which characters are meaningful is
''' decided by the code reading them. sCOD_LOJA is noted at 1 character here against 4 in other
''' layouts, but it is a String either way, so values copy across unchanged.
''' </summary>
Public Structure TB_OPERACAO_FISCAL

    Public sCOD_CLASSIFICACAO As String 'character       1
    ''' <summary>
    ''' Noted as an integer column but held as text, the same type as sNRO_CFOP in
    ''' TB_ITENS_MOVIMENTACAO, so the two copy directly.
    ''' </summary>
    Public sIDE_CFOP As String          'integer        4
    Public sCOD_TRIBUTACAO As String    'character       1
    Public sCOD_SITUACAO As String      'character       1
    Public sFLG_TIPO_OPERACAO As String 'character       1
    Public sFLG_OPERACAO As String      'character       1
    Public sCOD_ORIGEM As String        'character       1
    Public sCOD_MVA As String           'character       1
    Public sFLG_CGCPF As String         'character       1
    Public sFLG_PRINCIPAL As String     'character       1
    Public sFLG_ESTADO As String        'character       1
    Public sDSC_OPERACAO As String      'character      60
    Public sFLG_DEFAULT As String       'character       1
    Public sCOD_PIS As String           'character       1
    Public sFLG_PIS As String           'character       1
    Public sCOD_COFINS As String        'character       1
    Public sFLG_COFINS As String        'character       1
    Public sCOD_LOJA As String          'character       1

    ''' <summary>
    ''' Rates and the IPI value are Decimal. Whether a rate of 18 means 18 percent or 0.18 is not
    ''' fixed here and must match the code that uses it.
    ''' </summary>
    Public dPER_TRIBUTACAO As Decimal   'numeric       9
    Public dPER_SITUACAO As Decimal     'numeric       9
    Public dVLR_IPI As Decimal          'numeric       9

End Structure


''' <summary>
''' After the setup fields, the money fields come in groups of four suffixes, _VENDAS, _ENTRADA,
''' _SAIDA and _DEVOLUCAO, one group for each of ten payment names, 40 fields in all. The layout
''' holds no total across the groups, and a new payment name would need all four fields to keep the
''' pattern.
''' </summary>
Public Structure TB_DADOS_CAIXA

    Public sCOD_LOJA As String
    Public sCOD_USUARIO_SISTEMA As String
    Public sCOD_TERMINAL As String
    Public sDTA_ABERTURA As String      'datetime        8
    Public sDTA_FECHAMENTO As String    'datetime        8
    ''' <summary>
    ''' Each permission flag is a one-character String; the values that enable or disable a feature
    ''' are decided by the code that reads them.
    ''' </summary>
    Public sFLG_DESCONTO As String      'character       1
    Public sFLG_DINHEIRO As String      'character       1
    Public sFLG_CHEQUE As String        'character       1
    Public sFLG_CHEQUE_ON As String     'character       1
    Public sFLG_CARTAO As String        'character       1
    Public sFLG_CARTAO_ON As String     'character       1
    Public sFLG_CONTA_CORRENTE As String 'character       1
    Public sFLG_DIGITA_QUANTIDADE As String 'character       1
    Public sFLG_OUTROS As String        'character       1
    Public sFLG_ALTERA_VENDEDOR As String 'character       1
    Public sSTS_CAIXA As String         'character       1
    ''' <summary>
    ''' Maximum discount rate, balance and withdrawal limit are Decimals with no check among them; a
    ''' balance above dVLR_LIMITE_SANGRIA is simply stored.
    ''' </summary>
    Public dPER_DESCONTO_MAXIMO As Decimal    'numeric       9
    Public dVLR_SALDO As Decimal
    Public dVLR_LIMITE_SANGRIA As Decimal
    ''' <summary>
    ''' First group of four; the remaining groups below repeat the same suffix order, which helps
    ''' when mapping them in loops or queries.
    ''' </summary>
    Public dVLR_DINHEIRO_VENDAS As Decimal    'numeric       9
    Public dVLR_DINHEIRO_ENTRADA As Decimal
    Public dVLR_DINHEIRO_SAIDA As Decimal
    Public dVLR_DINHEIRO_DEVOLUCAO As Decimal
    Public dVLR_CHEQUE_VENDAS As Decimal    'numeric       9
    Public dVLR_CHEQUE_ENTRADA As Decimal
    Public dVLR_CHEQUE_SAIDA As Decimal
    Public dVLR_CHEQUE_DEVOLUCAO As Decimal
    Public dVLR_CHEQUEON_VENDAS As Decimal
    Public dVLR_CHEQUEON_ENTRADA As Decimal
    Public dVLR_CHEQUEON_SAIDA As Decimal
    Public dVLR_CHEQUEON_DEVOLUCAO As Decimal
    Public dVLR_CARTAO_VENDAS As Decimal    'numeric       9
    Public dVLR_CARTAO_ENTRADA As Decimal
    Public dVLR_CARTAO_SAIDA As Decimal
    Public dVLR_CARTAO_DEVOLUCAO As Decimal
    Public dVLR_CARTAOON_VENDAS As Decimal
    Public dVLR_CARTAOON_ENTRADA As Decimal
    Public dVLR_CARTAOON_SAIDA As Decimal
    Public dVLR_CARTAOON_DEVOLUCAO As Decimal
    Public dVLR_CONVENIO_VENDAS As Decimal    'numeric        9
    Public dVLR_CONVENIO_ENTRADA As Decimal
    Public dVLR_CONVENIO_SAIDA As Decimal
    Public dVLR_CONVENIO_DEVOLUCAO As Decimal
    Public dVLR_CORRENTE_VENDAS As Decimal    'numeric        9
    Public dVLR_CORRENTE_ENTRADA As Decimal
    Public dVLR_CORRENTE_SAIDA As Decimal
    Public dVLR_CORRENTE_DEVOLUCAO As Decimal
    Public dVLR_CLIENTE_VENDAS As Decimal    'numeric       9
    Public dVLR_CLIENTE_ENTRADA As Decimal
    Public dVLR_CLIENTE_SAIDA As Decimal
    Public dVLR_CLIENTE_DEVOLUCAO As Decimal
    Public dVLR_OUTROS_VENDAS As Decimal    'numeric       9
    Public dVLR_OUTROS_ENTRADA As Decimal
    Public dVLR_OUTROS_SAIDA As Decimal
    Public dVLR_OUTROS_DEVOLUCAO As Decimal
    ''' <summary>
    ''' The last group follows the same four-suffix pattern as the others.
    ''' </summary>
    Public dVLR_PIX_VENDAS As Decimal
    Public dVLR_PIX_ENTRADA As Decimal
    Public dVLR_PIX_SAIDA As Decimal
    Public dVLR_PIX_DEVOLUCAO As Decimal

End Structure

''' <summary>
''' Delivery address and contact data are all Strings, with dValor as the only numeric field.
''' sCOD_LOJA, sDTA_ORCAMENTO and sNRO_ORCAMENTO match the String fields of the same names in
''' TB_ORCAMENTOS.
''' </summary>
Public Structure TB_ENTREGAS
    Public sCOD_LOJA As String
        Public sDTA_ORCAMENTO As String
        Public sNRO_ORCAMENTO As String
        Public sDSC_VEICULO As String
        Public sDSC_ENDERECO As String
        Public sNRO_IMOVEL As String
    Public sDSC_COMPLEMENTO As String
        ''' <summary>
        ''' Kept as a String, as in TB_NOTA and TB_ITENS_CONTROLADO, so values move between these
        ''' layouts without conversion.
        ''' </summary>
        Public sNRO_CEP As String
        Public sDSC_BAIRRO As String
        Public sNRO_DDD As String
        Public sNRO_TELEFONE As String
        Public sNRO_CELULAR As String
        Public sDSC_MUNICIPIO As String
        Public sUF As String
        Public sDSC_REFERENCIA As String
        Public sDSC_NOME As String
        Public sDTA_ENTREGA As String
        Public dValor As Decimal
    End Structure

''' <summary>
''' Same shape as TB_PIS: a code, a flag and a Decimal rate, all of which start empty or zero.
''' </summary>
Public Structure TB_COFINS
    Public sCOD_COFINS As String
        Public sFLAG_COFINS As String
        Public dPER_COFINS As Decimal
    End Structure

''' <summary>
''' Mirrors TB_COFINS field for field, but as a separate type one cannot be assigned to the other
''' directly.
''' </summary>
Public Structure TB_PIS
    Public sCOD_PIS As String
        Public sFLAG_PIS As String
        Public dPER_PIS As Decimal
    End Structure

''' <summary>
''' A code-and-description pair; TB_SITUACAO below has the same shape.
''' </summary>
Public Structure TB_REGIME
    Public sCOD_REGIME As String
        Public sDSC_REGIME As String
    End Structure

''' <summary>
''' A code-and-description pair like TB_REGIME, with both fields as Strings.
''' </summary>
Public Structure TB_SITUACAO
    Public sCOD_SITUACAO As String
    Public sDSC_SITUACAO As String
End Structure

''' <summary>
''' Contains sCOD_LOJA, sDTA_HRA_VENDA and sNRO_VENDA, the same three String fields TB_VENDAS uses.
''' Fields are assigned by name, so their different order here makes no difference when copying.
''' </summary>
Public Structure TB_CFEC
    Public sCOD_LOJA As String
    Public sDTA_HRA_VENDA As String
    Public sNRO_VENDA As String
    Public sNRO_SERIE As String
    Public sNRO_MODELO As String
    Public sNRO_CONTROLE As String
    Public sNRO_FABRICACAO As String
    ''' <summary>
    ''' Access and cancellation keys are plain Strings with no length or format check; the whole
    ''' value is stored as given.
    ''' </summary>
    Public sKEY_ACESSO As String
    Public sNRO_PROTOCOLO As String
    Public sNRO_CNPJ As String
    Public sSTS_CFEC As String
    Public sNRO_CANCELAMENTO As String
    Public sKEY_CANCELAMENTO As String
    Public sDTA_CANCELAMENTO As String
    ''' <summary>
    ''' The only numeric field in this layout; every other field, including the dates, is text.
    ''' </summary>
    Public dVLR_DESC As Decimal
End Structure


''' <summary>
''' Bank data as Strings, with the transaction id and day counts as Integers and the rate and limit
''' as Decimals.
''' </summary>
Public Structure TB_BANCO

    Public sCOD_BANCO As String
    Public sCOD_CARTAO As String
    Public sDSC_BAIRRO As String
    Public sDSC_BANCO As String
    Public sDSC_CIDADE As String
    Public sDSC_COMPLEMENTO As String
    Public sDSC_CONTATO As String
    Public sDSC_EMAIL As String
    Public sDSC_ENDERECO As String
    Public sFLG_TIPO As String
    Public sINS_ESTADUAL As String
    Public sNRO_CEP As String
    Public sNRO_CGCPF As String
    Public sNRO_DDD As String
    Public sNRO_FONE As String
    Public sNRO_MAQUINA As String
    Public sUF As String
    Public sSTS_BANCO As String

    ''' <summary>
    ''' Noted as smallint columns and held as the wider Integer, so out-of-range values are not
    ''' caught in memory.
    ''' </summary>
    Public iIDE_TRANSACAO As Integer    'smallint        2
    Public iNRO_DIAPRC As Integer       'smallint        2
    Public iNRO_DIAS As Integer         'smallint        2
    ''' <summary>
    ''' Financial rate and limit are independent Decimals; nothing here applies the rate or checks
    ''' against the limit.
    ''' </summary>
    Public dPER_TAXA_FINANCEIRA As Decimal 'numeric         9
    Public dVLR_LIMITE As Decimal       'numeric         9

End Structure

''' <summary>
''' Lot identity (number, product, store) and dates are Strings; the two quantities are Decimal.
''' </summary>
Public Structure TB_LOTE
    Public sNRO_LOTE As String 'character     150
    Public sCOD_PRODUTO As String 'numeric      9
    Public sSTATUS_LOTE As String 'character     50
    Public sCOD_LOJA As String 'character      4
    Public sDTA_VENCIMENTO As String 'datetime     8
    Public sDTA_FABRICACAO As String 'datetime     8
    Public sNRO_MOVIMENTACAO As String 'character    11
    Public sDTA_MOVIMENTACAO As String 'datetime     8
    ''' <summary>
    ''' Entry quantity and current lot quantity are separate fields, and nothing here keeps
    ''' dQTA_LOTE at or below dQTA_ENTRADA.
    ''' </summary>
    Public dQTA_ENTRADA As Decimal 'numeric    9
    Public dQTA_LOTE As Decimal 'numeric    9
End Structure

''' <summary>
''' Every field is a String, including the four with a d prefix, so a new instance holds Nothing
''' rather than zero in them. Using + on two Strings in Visual Basic concatenates, so "2" + "3"
''' gives "23", not 5, unless the values are converted first.
''' </summary>
Public Structure TB_ENCOMENDAS
    Public sCOD_PRODUTO As String 'numeric       9
    Public sCOD_CLIENTE As String 'numeric       9
    Public sCOD_LOJA As String 'character       4
    Public sCOD_DEPENDENTE As String 'numeric       9
    Public sCOD_CONSUMIDOR As String 'character      15
    Public sCOD_USUARIO As String 'character      15
    Public sDSC_OBSERVACAO As String 'character      50
    Public sDTA_EMISSAO As String 'datetime        8
    Public sDTA_ENCOMENDA As String 'datetime        8
    Public sDTA_ENTREGA As String 'datetime        8
    ''' <summary>
    ''' Noted as numeric although the name suggests a date; it is a String either way, so its format
    ''' depends on the writer.
    ''' </summary>
    Public sDTA_PREVISTO As String 'numeric       9
    Public sNRO_PEDIDO As String 'numeric       9
    Public sNRO_VENDA As String 'character       5
    Public sSTS_ENCOMENDA As String 'character       3
    ''' <summary>
    ''' Quantities and value are text here, while the same names are Decimal in
    ''' TB_ITENS_MOVIMENTACAO and TB_ITENS_ORCAMENTO, so copying between them needs conversion.
    ''' </summary>
    Public dQTD_ENCOMENDA As String 'numeric       9
    Public dQTD_ATENDIDO As String 'numeric       9
    Public dQTD_ENTREGA As String 'numeric       9
    Public dVLR_VENDA As String 'numeric       9
End Structure

''' <summary>
''' The widest header layout: mostly Strings, with Decimals for values and weights, Integers for
''' counts and a Long for volume. sNRO_ORCAMENTO, sDTA_ORCAMENTO and sCOD_LOJA line up with the
''' same-named String fields in the item, delivery and PBM layouts.
''' </summary>
Public Structure TB_ORCAMENTOS
    Public sDTA_ORCAMENTO As String        'datetime        8
    Public sCOD_LOJA As String             'numeric         4
    Public sCOD_TERMINAL As String         'character       1
    Public sSTS_ORCAMENTO As String        'character       1
    Public sCOD_ATENDENTE As String        'character      15
    Public sCOD_ENTREGADOR As String       'character      15
    Public sDSC_ARQUIVO As String          'character      50
    Public sDSC_OBSERVACAO As String       'character      50
    Public sDTA_HRA_VENDA As String        'datetime        8
    Public sNRO_AUTORIZACAO As String      'numeric         9
    Public sNRO_ORCAMENTO As String        'numeric         9
    Public sCOD_CLIENTE As String          'numeric         9
    Public sCOD_DEPENDENTE As String       'numeric         9
    Public sCOD_PBM As String              'numeric         9
    Public sCOD_TIPO_DESCONTO As String    'numeric         4
    ''' <summary>
    ''' Noted as a one-digit numeric column but kept as text, so comparisons against it are string
    ''' comparisons.
    ''' </summary>
    Public sTIP_PAGAMENTO As String        'numeric         1
    Public sDSC_COMPROVANTE As String      'character      10
    Public sDSC_MAQUINA As String          'character      10
    Public sNRO_CARTAO As String           'numeric         9
    Public sFLG_EXPEDICAO As String        'character       1
    Public sDTA_DOWN As String             'datetime        8
    Public sDSC_REFERENCIA As String       'character      50
    Public sNRO_PEDIDO As String           'character      15
    Public sNRO_GERADO As String           'character      15
    Public sNRO_DAV As String              'character      15
    Public sFLG_IMPRESSAO As String        'character       1
    Public sPBM_AUX1 As String             'character     100
    Public sPBM_AUX2 As String             'character      20
    Public sDSC_VEICULO As String          'character      40
    Public sDSC_PAGAMENTO As String        'character      40
    Public sNRO_COMANDA As String          'character      15
    Public sNRO_ECOMMERCE As String        'varchar        20
    Public sNRO_ECOMMERCE_PEDIDO As String 'varchar        50  
    Public sDSC_ECOMMERCE_TRANSPORTADORA As String 'varchar        30  
    ''' <summary>
    ''' Despite the FLG prefix it is noted at 30 characters; as a String its length is not limited
    ''' here.
    ''' </summary>
    Public sFLG_TIPO_ACRESCIMO As String 'varchar        30  
    Public sCOD_TIPO_FRETE As String 'varchar        1  
    Public sDSC_TIPO_FRETE As String 'varchar        20  
    Public sDSC_PRAZO As String 'varchar        50  
    Public sNRO_PEDIDO_TELA As String 'varchar        50  
    Public sTRA_NVOL As String 'varchar        30  

    ''' <summary>
    ''' These three fields carry no type comment, except the 500-character message, and exist only
    ''' in this layout, not in TB_ORCAMENTOS_REMOTA.
    ''' </summary>
    Public sFLG_BAIXA_ESTOQUE As String
    Public sDSC_NFE_MENSAGEM As String 'varchar       500
    Public sDTA_INICIAL As String

    Public dVLR_ORCAMENTO As Decimal       'numeric         9
    Public dVLR_TROCA As Decimal           'numeric         9
    Public dPER_DESCONTO As Decimal        'numeric         9
    Public dPER_SERVICO As Decimal         'numeric         9
    Public dVLR_SERVICO As Decimal         'numeric         9
    Public dVLR_TROCO As Decimal           'numeric         9
    Public dVLR_FRETE As Decimal           'numeric         9
    ''' <summary>
    ''' Gross and net weights are Decimal, while sTRA_NVOL is text and iTRA_QVOL is a Long.
    ''' </summary>
    Public dTRA_PESOB As Decimal           'numeric       9
    Public dTRA_PESOL As Decimal           'numeric       9
    ''' <summary>
    ''' Integer here but String (sCOO, sCCF) in TB_VENDAS, so moving a value from one to the other
    ''' needs CInt or ToString.
    ''' </summary>
    Public iCOO As Integer                 'integer         4
    Public iCCF As Integer                 'integer         4
    Public iQTD_PESSOAS As Integer         'smallint        2
    Public iNRO_DIAS_PRAZO As Integer      'smallint        2
    Public iNRO_DIAS_ENTREGA As Integer    'smallint        2
    ''' <summary>
    ''' Installment and period counts share names and the Integer type with TB_TITULO_FINANCEIRO, so
    ''' they copy directly.
    ''' </summary>
    Public iNRO_PARCELA As Integer    'smallint        2
    Public iNRO_PERIODO As Integer    'smallint        2
    ''' <summary>
    ''' Long is 64-bit and covers the bigint range. Assigning it to an Integer needs a narrowing
    ''' conversion, which throws an OverflowException for values above 2147483647.
    ''' </summary>
    Public iTRA_QVOL As Long    'bigint        4
    ''' <summary>
    ''' These four fields appear only in TB_ORCAMENTOS, not in its _REMOTA counterpart.
    ''' </summary>
    Public sFLG_USO As String    'varchar       1  
    Public sCOD_USO As String    'varchar      30  
    Public dVLR_JUROS As Decimal           'numeric         9
    Public dVLR_MINIMO As Decimal           'numeric         9
End Structure
''' <summary>
''' Repeats TB_ORCAMENTOS' shared fields with the same names and types but leaves out the stock,
''' message, start-date, installment, period, use, interest and minimum fields, and adds
''' sCOD_LOJA_ORIGEM. No conversion between the two types is declared, so copying goes field by
''' field, and fields absent on one side keep their Nothing or zero defaults.
''' </summary>
Public Structure TB_ORCAMENTOS_REMOTA
    Public sDTA_ORCAMENTO As String        'datetime        8
    Public sCOD_LOJA As String             'numeric         4
    Public sCOD_TERMINAL As String         'character       1
    Public sSTS_ORCAMENTO As String        'character       1
    Public sCOD_ATENDENTE As String        'character      15
    Public sCOD_ENTREGADOR As String       'character      15
    Public sDSC_ARQUIVO As String          'character      50
    Public sDSC_OBSERVACAO As String       'character      50
    Public sDTA_HRA_VENDA As String        'datetime        8
    Public sNRO_AUTORIZACAO As String      'numeric         9
    Public sNRO_ORCAMENTO As String        'numeric         9
    Public sCOD_CLIENTE As String          'numeric         9
    Public sCOD_DEPENDENTE As String       'numeric         9
    Public sCOD_PBM As String              'numeric         9
    Public sCOD_TIPO_DESCONTO As String    'numeric         4
    Public sTIP_PAGAMENTO As String        'numeric         1
    Public sDSC_COMPROVANTE As String      'character      10
    Public sDSC_MAQUINA As String          'character      10
    Public sNRO_CARTAO As String           'numeric         9
    Public sFLG_EXPEDICAO As String        'character       1
    Public sDTA_DOWN As String             'datetime        8
    Public sDSC_REFERENCIA As String       'character      50
    Public sNRO_PEDIDO As String           'character      15
    Public sNRO_GERADO As String           'character      15
    Public sNRO_DAV As String              'character      15
    Public sFLG_IMPRESSAO As String        'character       1
    Public sPBM_AUX1 As String             'character     100
    Public sPBM_AUX2 As String             'character      20
    Public sDSC_VEICULO As String          'character      40
    Public sDSC_PAGAMENTO As String        'character      40
    Public sNRO_COMANDA As String          'character      15
    Public sNRO_ECOMMERCE As String        'varchar        20
    Public sNRO_ECOMMERCE_PEDIDO As String 'varchar        50  
    Public sDSC_ECOMMERCE_TRANSPORTADORA As String 'varchar        30  
    Public sFLG_TIPO_ACRESCIMO As String 'varchar        30  
    Public sCOD_TIPO_FRETE As String 'varchar        1  
    Public sDSC_TIPO_FRETE As String 'varchar        20  
    Public sDSC_PRAZO As String 'varchar        50  
    Public sNRO_PEDIDO_TELA As String 'varchar        50  
    Public sTRA_NVOL As String 'varchar        30  

    ''' <summary>
    ''' A second store code kept alongside sCOD_LOJA, so one record can carry two store codes.
    ''' </summary>
    Public sCOD_LOJA_ORIGEM As String

    Public dVLR_ORCAMENTO As Decimal       'numeric         9
    Public dVLR_TROCA As Decimal           'numeric         9
    Public dPER_DESCONTO As Decimal        'numeric         9
    Public dPER_SERVICO As Decimal         'numeric         9
    Public dVLR_SERVICO As Decimal         'numeric         9
    Public dVLR_TROCO As Decimal           'numeric         9
    Public dVLR_FRETE As Decimal           'numeric         9
    Public dTRA_PESOB As Decimal           'numeric       9
    Public dTRA_PESOL As Decimal           'numeric       9
    Public iCOO As Integer                 'integer         4
    Public iCCF As Integer                 'integer         4
    Public iQTD_PESSOAS As Integer         'smallint        2
    Public iNRO_DIAS_PRAZO As Integer      'smallint        2
    Public iNRO_DIAS_ENTREGA As Integer    'smallint        2
    ''' <summary>
    ''' Long, as in TB_ORCAMENTOS, so this field copies between the two layouts without narrowing.
    ''' </summary>
    Public iTRA_QVOL As Long    'bigint        4
End Structure

''' <summary>
''' Keyed by the same three String fields as TB_ORCAMENTOS, with card, authorization and flag data
''' as text and the points quantity as Decimal.
''' </summary>
Public Structure TB_ORCAMENTO_PBM
    Public sNRO_ORCAMENTO As String
    Public sDTA_ORCAMENTO As String
    Public sCOD_LOJA As String
    Public sCOD_PBM As String
    Public sNRO_CARTAO As String
    Public sNRO_AUTORIZACAO As String
    Public sFLG_FIDELIDADE As String
    Public sFLG_PROGRAMA As String
    Public sFLG_SENHA As String
    Public sCOD_CONVENIO As String
    Public dQTD_PONTOS As Decimal
End Structure

''' <summary>
''' Same eleven fields and types as TB_ORCAMENTO_PBM, but as a distinct type it cannot be assigned
''' directly; each field must be copied.
''' </summary>
Public Structure TB_ORCAMENTO_PBM_REMOTA
    Public sNRO_ORCAMENTO As String
    Public sDTA_ORCAMENTO As String
    Public sCOD_LOJA As String
    Public sCOD_PBM As String
    Public sNRO_CARTAO As String
    Public sNRO_AUTORIZACAO As String
    Public sFLG_FIDELIDADE As String
    Public sFLG_PROGRAMA As String
    Public sFLG_SENHA As String
    Public sCOD_CONVENIO As String
    Public dQTD_PONTOS As Decimal
End Structure


''' <summary>
''' Invoice header: codes, text, dates and identifiers are Strings, and quantities, weights and
''' amounts are Decimal. The structure does not derive dVLR_NOTA or dVLR_LIQUIDO from the other
''' amounts.
''' </summary>
Public Structure TB_NOTA
    Public sCOD_LOJA As String                'varchar         4
    Public sCOD_RELACIONA As String
    Public sCOD_FRETE As String
    Public sCOD_MAQ As String
    Public sDSC_ADICIONAL As String
    Public sDSC_BAIRRO As String              'varchar        40
    Public sDSC_COMPLEMENTO_TRANS As String   'varchar        60
    Public sDSC_ENDERECO_TRANS As String      'varchar        60
    Public sDSC_FANTASIA_TRANS As String      'varchar        60
    Public sDSC_INSCRICAO_TRANS As String     'varchar        20
    Public sDSC_MARCA_TRANS As String         'varchar        40
    Public sDSC_MUNICIPIO_TRANS As String     'varchar        40
    Public sDTA_EMISSAO As String             'datetime        8
    Public sDTA_HRA_NOTA As String            'datetime        8
    Public sDTA_VENCIMENTO As String          'datetime        8
    ''' <summary>
    ''' Noted at 14 characters even though its name begins with FLAG; it is a String of any length.
    ''' </summary>
    Public sFLAG_SITUACAO As String           'varchar        14  
    Public sFLAG_RELACIONA As String          'varchar         1  
    Public sIDE_PEDIDO As String              'varchar        30  
    Public sIDE_NOTA As String                'varchar        11  
    Public sKEY_ELETRONICA As String          'varchar        80  
    Public sKEY_VALIDACAO As String           'varchar        15  
    ''' <summary>
    ''' Noted as numeric but stored as text, consistent with the other postal-code fields.
    ''' </summary>
    Public sNRO_CEP As String                 'numeric        9  
    Public sNRO_CFOP As String                'varchar        4 
    Public sNRO_CNPJ As String                'varchar       14  
    Public sNRO_CNPJ_TRANS As String          'varchar       14  
    Public sNRO_FONE_TRANS As String          'varchar       15  
    Public sNRO_MODELO As String              'varchar        2  
    Public sNRO_NOTA As String                'varchar        9  
    Public sNRO_PERIODO As String             'varchar        3  
    Public sNRO_SERIE As String                'varchar        2
    Public sNRO_SSERIE As String              'varchar        2  
    Public sNRO_TRANS As String               'varchar       11  
    Public sPLC_VEICULO As String             'varchar        8  
    Public sUF_NOTA As String                 'varchar        2  
    ''' <summary>
    ''' Noted at 4 characters, while sUF_NOTA is noted at 2; all three are Strings.
    ''' </summary>
    Public sUF_TRANS As String                'varchar        4  
    Public sUF_ENDERECO As String                'varchar        4  
    Public sCOD_USUARIO_SISTEMA As String     'varchar       15
    ''' <summary>
    ''' Quantity and weight fields are Decimal, so partial counts and fractional weights are
    ''' representable.
    ''' </summary>
    Public dQTA_PRODUTO As Decimal            'numeric        9
    Public dQTA_ITENS As Decimal              'numeric        9
    Public dQTA_PARCELA As Decimal            'numeric        9
    Public dQTA_TRANS As Decimal              'numeric        9
    Public dQTA_PESO_LIQUIDO As Decimal       'numeric        9
    Public dQTA_PESO_BRUTO As Decimal         'numeric        9
    Public dVLR_BASE As Decimal               'numeric        9
    Public dVLR_BASE_RETIDA As Decimal        'numeric        9
    Public dVLR_BRUTO As Decimal               'numeric        9
    Public dVLR_DESCONTO As Decimal           'numeric        9
    Public dVLR_DESPESAS As Decimal           'numeric        9
    Public dVLR_FRETE As Decimal              'numeric        9
    Public dVLR_FRETE_TRANS As Decimal        'numeric        9
    Public dVLR_LIQUIDO As Decimal            'numeric        9
    Public dVLR_ICMS As Decimal               'numeric        9
    Public dVLR_ISENTO As Decimal             'numeric        9
    Public dVLR_NOTA As Decimal               'numeric         9
    Public dVLR_OUTROS As Decimal             'numeric        9
    Public dVLR_PARCELA As Decimal            'numeric        9
    Public dVLR_REPASSE As Decimal            'numeric        9
    Public dVLR_SUBSTITUICAO As Decimal       'numeric        9
    ''' <summary>
    ''' Carries no size comment, unlike the Decimal fields around it.
    ''' </summary>
    Public dVLR_SEGU As Decimal
    Public dVLR_SUBSTITUIDO As Decimal        'numeric        9
    Public dVLR_DESCONTO_GERAL As Decimal        'numeric        9
    Public dVLR_IPI As Decimal        'numeric        9
End Structure

''' <summary>
''' Holds two separate percentages; which one applies in a given case is up to the reader of the
''' record.
''' </summary>
Public Structure TB_MVA
    Public sCOD_MVA As String 'numeric       3
    Public sDSC_MVA As String 'character      60
    Public sCOD_LOJA As String 'character       4
    Public dPER_ESTADUAL As Decimal 'numeric       9
    Public dPER_INTER_ESTADUAL As Decimal 'numeric       9
End Structure

''' <summary>
''' sNRO_MOVIMENTACAO matches the String field in TB_ITENS_MOVIMENTACAO, but iIDE_SEQFIS is an
''' Integer here and a String there, so matching rows needs a conversion.
''' </summary>
Public Structure TB_ITENS_COMISSAO
    Public sCOD_LOJA As String               'varchar         4
    Public sCOD_RESPONSAVEL As String        'varchar        15
    Public sCOD_PRODUTO As String            'numeric         9  
    Public sDSC_FORMA_PAGTO As String
    Public sDTA_MOVIMENTACAO As String       'datetime        8
    Public sFLG_CARTAO As String             'nchar           1
    Public sFLG_PRODUTO_QUANTIDADE As String 'nchar           1
    Public sFLG_SOBRE_PROMOCAO As String     'nchar           1
    Public sFLG_MOVIMENTACAO As String       'nchar           1  
    Public sFLG_TAXA_CARTAO As String
    Public sNRO_MOVIMENTACAO As String       'nchar          11
    Public sSTS_COMISSAO As String           'nchar           3
    Public iIDE_SEQFIS As Integer            'integer         4  
    ''' <summary>
    ''' Day count noted as smallint, held as Integer.
    ''' </summary>
    Public iNRO_DIAS_CARTAO As Integer        'smallint
    ''' <summary>
    ''' Four independent Decimal percentages; nothing here combines them into a commission amount.
    ''' </summary>
    Public dPER_RESPONSAVEL As Decimal       'numeric         9
    Public dPER_MARGEM As Decimal            'numeric         9
    Public dPER_DESCONTO As Decimal          'numeric         9  
    Public dPER_ENDERECO As Decimal            'numeric         9
End Structure

''' <summary>
''' All text except dQTD_RECEITA. Many fields share names and String types with TB_ITENS_RECEITA
''' (prescription date, document, patient, address and phone), so those values copy directly between
''' the two.
''' </summary>
Public Structure TB_ITENS_CONTROLADO
    Public sCOD_LOJA As String
    Public sCOD_PRODUTO As String
    Public sCOD_MS As String
    Public sNRO_MOVIMENTACAO As String
    Public sFLG_MOVIMENTACAO As String
    Public sDTA_MOVIMENTACAO As String
    Public sIDE_SEQFIS As String
    Public sDTA_RECEITA As String
    Public sCOD_CID As String
    Public sCOD_TIPO_DOCUMENTO As String
    Public sCOD_ORGAO As String
    Public sDSC_PACIENTE As String
    Public sDSC_NOTIFICACAO As String
    Public sNRO_DOCUMENTO As String
    Public sCOD_UF As String
    ''' <summary>
    ''' Age is held as text, so numeric checks on it need conversion, and an unset value is Nothing.
    ''' </summary>
    Public sNRO_IDADE As String
    Public sFLG_SEXO As String
    Public sFLG_PROLONGADO As String
    Public sDSC_OBSERVACAO As String
    Public sDSC_COMPRADOR As String
    Public sNRO_LOTE As String
    Public sNRO_CEP As String
    Public sNOME_LOGRADOURO As String
    Public sNRO_IMOVEL As String
    Public sBAIRRO As String
    Public sMUNICIPIO As String
    Public sNRO_FONE As String
    Public dQTD_RECEITA As Decimal
End Structure

''' <summary>
''' The widest item layout: codes, flags, dates and descriptions as Strings, values, rates and
''' quantities as Decimal, and one Integer day count.
''' </summary>
Public Structure TB_ITENS_MOVIMENTACAO

    Public sCOD_ADMINISTRADOR As String               'varchar         9 
    Public sCOD_LOJA As String               'varchar         4
    Public sCOD_ORIGEM As String             'nchar           1  
    Public sCOD_COFINS As String             'nchar           1
    Public sCOD_ENDERECO_PRODUTO As String   'varchar        15
    Public sCOD_LINHA_PRODUTO As String      'varchar         6
    Public sCOD_PRODUTO As String            'numeric         9  
    Public sCOD_PROMOCAO As String           'varchar         9
    Public sCOD_VENDEDOR As String           'varchar        15  
    Public sCOD_UNIDADE As String            'varchar         6

    ''' <summary>
    ''' The curve and rank fields repeat TB_PRODUTO_ESTOQUE's names and String types, so they copy
    ''' straight across.
    ''' </summary>
    Public sCURVA_ABCQ As String             'varchar         1  
    Public sCURVA_ABCV As String             'varchar         1
    Public sCURVA_RANKQ As String            'smallint        2
    Public sCURVA_RANKV As String            'smallint        2
    Public sDTA_DURACAO As String            'datetime        8  
    Public sDSC_CLASSIFICACAO As String

    Public sDSC_OPERACAO As String           'varchar        15  
    Public sFLG_COFINS As String             'nchar           1  
    Public sFLG_KIT As String                'nchar           1
    Public sFLG_PREMIO As String             'varchar         1
    Public sFLG_TROCA As String              'nchar           1
    Public sIDE_MAQUINA As String            'varchar        20
    Public sNRO_CRM As String                'varchar        15 
    Public sNRO_CGCPF As String              'varchar        15
    Public sNRO_LOTE As String               'varchar       150
    Public sNRO_MOVIMENTACAO As String       'nchar          11
    Public sFLG_CONTROLE As String           'nchar           1
    Public sFLG_MOVIMENTACAO As String       'nchar           1
    Public sFLG_PRIMEIRO As String           'nchar           1
    Public sFLG_OPERACAO As String           'nchar           1 
    Public sFLG_PIS As String               'nchar           1 
    Public sDTA_MOVIMENTACAO As String       'datetime        8
    Public sCOD_MVA As String                'numeric         3
    ''' <summary>
    ''' A String here, while TB_TITULO_FINANCEIRO and TB_ITENS_COMISSAO hold the same name as an
    ''' Integer.
    ''' </summary>
    Public sIDE_SEQFIS As String             'integer         4
    Public sDSC_PRODUTO As String            'varchar        60
    Public sCOD_OCORRENCIA_ESTOQUE As String 'numeric         9
    ''' <summary>
    ''' sNRO_CFOP and sNRO_CFOP_INTEGRACAO are separate fields, so setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Public sNRO_CFOP As String               'integer         4
    Public sCOD_PIS As String                'varchar         1
    Public sCOD_SITUACAO As String           'varchar         1 
    Public sCOD_TRIBUTACAO As String         'varchar         1
    Public sFLG_CGCPF As String              'nchar           1
    Public sDSC_OBSERVACAO As String         'varchar       255
    Public sSTS_ITEM_MOVIMENTACAO As String  'varchar         1           
    Public sDSC_CEST As String  'varchar         7           
    Public sDTA_VENCIMENTO As String           'datetime        8
    Public sDTA_FABRICACAO As String           'datetime        8
    Public sDSC_CFOP As String           'varchar       500
    Public sDSC_TECNICO As String           'varchar       60
    Public sDSC_OBSERVACAO_INTEGRACAO As String
    Public sDSC_NFE_MENSAGEM As String 'varchar(500)
    Public sNRO_CFOP_INTEGRACAO As String
    ''' <summary>
    ''' Three percentage and value discount tiers plus register and total discounts. Nothing here
    ''' keeps dVLR_DESC_TOTAL equal to the sum of the other discount fields.
    ''' </summary>
    Public dPER_DESC_1 As Decimal            'numeric         9
    Public dPER_DESC_2 As Decimal            'numeric         9
    Public dPER_DESC_3 As Decimal            'numeric         9
    Public dVLR_BASE As Decimal              'numeric         9
    Public dVLR_DESC_1 As Decimal            'numeric         9
    Public dVLR_DESC_2 As Decimal            'numeric         9
    Public dVLR_DESC_3 As Decimal            'numeric         9
    Public dVLR_DESC_CAIXA As Decimal        'numeric         9
    Public dVLR_DESC_TOTAL As Decimal        'numeric         9
    Public dVLR_ICMS As Decimal              'numeric         9
    Public dVLR_IPI As Decimal               'numeric         9
    Public dVLR_ITEM As Decimal              'numeric         9
    Public dVLR_LIQUIDO As Decimal           'numeric         9
    Public dVLR_COMPRA As Decimal            'numeric         9
    Public dVLR_PMU As Decimal               'numeric         9
    Public dVLR_MVA As Decimal               'numeric         9
    Public dVLR_SUBSTITUICAO As Decimal      'numeric         9
    Public dVLR_TROCA As Decimal             'numeric         9
    Public dPER_TRIBUTACAO As Decimal        'numeric         9
    Public dPER_SITUACAO As Decimal          'numeric         9  
    Public dQTD_ATENDIDO As Decimal          'numeric         9
    Public dQTD_ESTOQUE As Decimal           'numeric         9  
    Public dQTD_EMBALAGEM As Decimal         'numeric         9
    Public dQTD_ESTOQUE_ANTERIOR As Decimal  'numeric         9  
    Public dQTD_PEDIDO As Decimal            'numeric         9
    Public dQTD_RECEBIDO As Decimal          'numeric         9 

    ''' <summary>
    ''' Rate and value pairs are independent, and PIS and COFINS have rates only; no value is
    ''' computed from a rate here.
    ''' </summary>
    Public dPER_FCP As Decimal          'numeric         9
    Public dVLR_FCP As Decimal          'numeric         9
    Public dPER_PIS As Decimal          'numeric         9
    Public dPER_COFINS As Decimal       'numeric         9
    Public dVLR_FRETE As Decimal        'numeric         9
    Public dVLR_OUTROS As Decimal       'numeric         9
    Public dVLR_DESPESAS As Decimal     'numeric         9

    Public dPER_REDUCAO As Decimal     'numeric         9
    Public dPER_MVA As Decimal     'numeric         9

    ''' <summary>
    ''' Noted as an 18-digit column; Decimal holds that precision exactly.
    ''' </summary>
    Public dVALOR_SUBSTITUICAO_RETIDA As Decimal     'numeric      18
    Public dVALOR_ICMS_RETIDA As Decimal     'numeric         9
    Public dVALOR_ICMS_SUBSTITUTO As Decimal     'numeric         9

    ''' <summary>
    ''' Integer day count stored alongside the String sDTA_DURACAO; the two are not linked.
    ''' </summary>
    Public iDIA_DURACAO As Integer           'smallint        2  

End Structure

''' <summary>
''' Budget item keyed by the same three fields as TB_ORCAMENTOS plus sIDE_SEQFIS, which is a String
''' here. Discount and value fields share names and Decimal types with TB_ITENS_MOVIMENTACAO.
''' </summary>
Public Structure TB_ITENS_ORCAMENTO
    Public sCOD_LOJA As String           'numeric         4
    Public sCOD_PRODUTO As String        'numeric        9
    Public sNRO_ORCAMENTO As String      'numeric        9
    Public sDTA_ORCAMENTO As String      'datetime       8
    Public sIDE_SEQFIS As String         'integer        4
    Public sDSC_PRODUTO As String        'varchar      60
    Public sCOD_VENDEDOR As String       'varchar      15
    Public sSTS_ITEM_ORCAMENTO As String 'character      1
    Public sDTA_DURACAO As String        'datetime       8
    Public sNRO_LOTE As String           'character    150
    Public sCOD_ADMINISTRADOR As String  'numeric        4
    Public sCOD_PROMOCAO As String       'varchar      9
    ''' <summary>
    ''' The exchange number, date and store are Strings that stay Nothing for items without an
    ''' exchange.
    ''' </summary>
    Public sNRO_TROCA As String          'character     11
    Public sDTA_VENCIMENTO As String     'datetime       8
    Public sDTA_FABRICACAO As String     'datetime       8
    Public sDTA_TROCA As String          'datetime       8
    Public sCOD_LOJA_TROCA As String     'numeric        4
    Public sDSC_OPERADORA As String      'character     10
    Public sNRO_NSU As String            'character     10
    Public sNRO_AUTORIZACAO As String    'character     15

    Public sNRO_CARTAO As String  'varchar      60

    Public sDSC_ADMINISTRACAO As String  'varchar      60
    Public sSTS_PBM As String            'character      1
    Public sDTA_TRANSACAO As String      'datetime       8
    Public sFLG_OPERACAO As String       'character      1
    Public sDSC_CLASSIFICACAO As String   'varchar       2
    Public sCOD_UNIDADE As String        'numeric        6

    Public sNOME_FANTASIA As String     'varchar       10 

    Public sCOD_SITUACAO As String        'varchar      1 

    Public sNRO_MOV_LOTE As String       'varchar    150 
    ''' <summary>
    ''' Lot movement number and date are text, held apart from sNRO_LOTE.
    ''' </summary>
    Public sDTA_MOV_LOTE As String    'datetime       3  

    ''' <summary>
    ''' Discount tiers use the same names and types as TB_ITENS_MOVIMENTACAO, so they copy directly.
    ''' </summary>
    Public dPER_DESC_1 As Decimal         'numeric        9
    Public dPER_DESC_2 As Decimal         'numeric        9
    Public dPER_DESC_3 As Decimal         'numeric        9
    Public dVLR_DESC_1 As Decimal         'numeric        9
    Public dVLR_DESC_2 As Decimal         'numeric        9
    Public dVLR_DESC_3 As Decimal         'numeric        9
    Public dVLR_ITEM As Decimal           'numeric        9
    Public dVLR_LIQUIDO As Decimal        'numeric        9
    Public dVLR_REEMBOLSO As Decimal      'numeric        9
    Public dQTD_ATENDIDO As Decimal       'numeric        9
    Public dQTD_PEDIDO As Decimal         'numeric        9

    Public iDIA_DURACAO As Integer       'smallint       2

    Public dVLR_LIMITE As Decimal        'numeric        9

    ''' <summary>
    ''' Decimal here, though noted as smallint and kept as a String in TB_PRODUTO_ESTOQUE.
    ''' </summary>
    Public dTributacao As Decimal        'smallint       2

    ''' <summary>
    ''' dQTD_IMPRIME and iQTD_IMPRIME are two independent fields of different types; writing one
    ''' does not update the other.
    ''' </summary>
    Public dQTD_IMPRIME As Decimal        'smallint       2

    Public iQTD_IMPRIME As Integer

End Structure

''' <summary>
''' Same field list and types as TB_ITENS_ORCAMENTO, but a distinct type, so values are moved
''' between them field by field.
''' </summary>
Public Structure TB_ITENS_ORCAMENTO_REMOTA
    Public sCOD_LOJA As String           'numeric         4
    Public sCOD_PRODUTO As String        'numeric        9
    Public sNRO_ORCAMENTO As String      'numeric        9
    Public sDTA_ORCAMENTO As String      'datetime       8
    Public sIDE_SEQFIS As String         'integer        4
    Public sDSC_PRODUTO As String        'varchar      60
    Public sCOD_VENDEDOR As String       'varchar      15
    Public sSTS_ITEM_ORCAMENTO As String 'character      1
    Public sDTA_DURACAO As String        'datetime       8
    Public sNRO_LOTE As String           'character    150
    Public sCOD_ADMINISTRADOR As String  'numeric        4
    Public sCOD_PROMOCAO As String       'varchar      9
    Public sNRO_TROCA As String          'character     11
    Public sDTA_VENCIMENTO As String     'datetime       8
    Public sDTA_FABRICACAO As String     'datetime       8
    Public sDTA_TROCA As String          'datetime       8
    Public sCOD_LOJA_TROCA As String     'numeric        4
    Public sDSC_OPERADORA As String      'character     10
    Public sNRO_NSU As String            'character     10
    Public sNRO_AUTORIZACAO As String    'character     15

    Public sNRO_CARTAO As String  'varchar      60

    Public sDSC_ADMINISTRACAO As String  'varchar      60
    Public sSTS_PBM As String            'character      1
    Public sDTA_TRANSACAO As String      'datetime       8
    Public sFLG_OPERACAO As String       'character      1
    Public sDSC_CLASSIFICACAO As String   'varchar       2
    Public sCOD_UNIDADE As String        'numeric        6

    Public sNOME_FANTASIA As String     'varchar       10 

    Public sCOD_SITUACAO As String        'varchar      1 

    Public sNRO_MOV_LOTE As String       'varchar    150 
    Public sDTA_MOV_LOTE As String    'datetime       3  

    Public dPER_DESC_1 As Decimal         'numeric        9
    Public dPER_DESC_2 As Decimal         'numeric        9
    Public dPER_DESC_3 As Decimal         'numeric        9
    Public dVLR_DESC_1 As Decimal         'numeric        9
    Public dVLR_DESC_2 As Decimal         'numeric        9
    Public dVLR_DESC_3 As Decimal         'numeric        9
    Public dVLR_ITEM As Decimal           'numeric        9
    Public dVLR_LIQUIDO As Decimal        'numeric        9
    Public dVLR_REEMBOLSO As Decimal      'numeric        9
    Public dQTD_ATENDIDO As Decimal       'numeric        9
    Public dQTD_PEDIDO As Decimal         'numeric        9

    Public iDIA_DURACAO As Integer       'smallint       2

    Public dVLR_LIMITE As Decimal        'numeric        9

    Public dTributacao As Decimal        'smallint       2

    Public dQTD_IMPRIME As Decimal        'smallint       2

    Public iQTD_IMPRIME As Integer

End Structure

''' <summary>
''' Joins a budget item key (store, product, budget number and date, sIDE_SEQFIS) with prescription
''' and patient data, all as Strings except the Decimal quantity.
''' </summary>
Public Structure TB_ITENS_RECEITA
    Public sCOD_LOJA As String
    Public sCOD_PRODUTO As String
    Public sNRO_ORCAMENTO As String
    Public sDTA_ORCAMENTO As String
    Public sDTA_RECEITA As String
    Public sIDE_SEQFIS As String
    Public sNRO_CRM As String
    Public sDSC_NOTIFICACAO As String
    Public sDSC_COMPRADOR As String
    Public sNRO_DOCUMENTO As String
    Public sFLG_SEXO As String
    Public sDSC_PACIENTE As String
    Public sCOD_CID As String
    Public sFLG_PROLONGADO As String
    Public sNRO_IDADE As String
    Public sCOD_UF As String
    Public sCOD_ORGAO As String
    Public sCOD_TIPO_DOCUMENTO As String
    Public sCOD_CLIENTE As String
    Public sCOD_DEPENDENTE As String
    Public sNRO_CEP As String
    Public sNOME_LOGRADOURO As String
    Public sNRO_IMOVEL As String
    Public sBAIRRO As String
    Public sMUNICIPIO As String
    Public sNRO_FONE As String
    ''' <summary>
    ''' A separate identifier from sIDE_SEQFIS; both are Strings.
    ''' </summary>
    Public sIDE_RECEITA As String
    Public sDSC_OBSERVACAO As String
    Public dQTD_RECEITA As Decimal
End Structure


''' <summary>
''' Register movement row: all text except the Decimal amount. Nothing here ties the sign of
''' dVLR_MOVCAIXA to sTIPO_MOVCAIXA; that is decided by the code that writes the row.
''' </summary>
Public Structure TB_CAIXA
    Public sCOD_LOJA As String 
    Public sDTA_HRA_VENDA As String 
    Public sDTA_HRA_MOVCAIXA As String  
    Public sNRO_MOVCAIXA As String      
    Public sCOD_CAIXA As String         
    Public sCOD_CLIENTE As String       
    Public sDSC_MOVCAIXA As String      
    Public sTIPO_MOVCAIXA As String     
    Public sCOD_MEIO_PAGAMENTO As String
    Public sCOD_RELACIONADO As String   
    ''' <summary>
    ''' The flag and sCOD_RELACIONADO are read together; the structure does not check whether either
    ''' is set.
    ''' </summary>
    Public sFLG_RELACIONADO As String
    Public dVLR_MOVCAIXA As Decimal     
End Structure

End Class
