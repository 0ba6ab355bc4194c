''' <summary>
''' Declares record layouts as nested structures, each a flat set of public fields that other code
''' fills and reads; the class adds no fields or methods of its own, so callers use the types as
''' ClassEstrutura.TB_CLIENTE and so on without creating an instance. Every structure is a value
''' type: assigning one to a variable, passing it ByVal or reading it from a collection copies every
''' field, so edits to the copy never reach the source. Most fields are String, including many that
''' hold dates, flags, quantities or amounts, so parsing and formatting stay with the code that
''' fills and reads them. Unset fields start as Nothing for String and Object and as zero for
''' Decimal and Integer.
''' </summary>
Public Class ClassEstrutura
    ''' <summary>
    ''' All 43 fields are String, so a default instance holds Nothing in every field, and calling a
    ''' String method such as Trim on one that was never set throws NullReferenceException.
    ''' Comparing two instances with Equals compares them field by field through ValueType.Equals;
    ''' the = operator is not defined for these structures because none declares an operator
    ''' overload.
    ''' </summary>
    Structure TB_FABRICANTE
        ''' <summary>
        ''' Has the same name and String type as the sCOD_FABRICANTE fields of
        ''' TB_CODIGO_ALTERNATIVO, TB_PRODUTO_BASICO and TB_USUARIO_SISTEMA, so a value can be
        ''' copied between them with no conversion.
        ''' </summary>
        Dim sCOD_FABRICANTE As String
        Dim sCOD_INTERNO As String
        Dim sDSC_BAIRRO As String
        Dim sDSC_ESPECIALISTA As String
        Dim sDSC_ENDERECO As String
        Dim sDSC_FANTASIA As String
        Dim sDSC_MUNICIPIO As String
        Dim sDSC_RAZAO As String
        Dim sCOD_ORGAO As String
        Dim sCOD_ORGAOUF As String
        Dim sNRO_CEP As String
        Dim sCNPJCPF As String
        Dim sINSCRICAO_ESTADUAL As String
        ''' <summary>
        ''' Held as text, so any validity check or date comparison needs the caller to parse it, and
        ''' the result depends on the text format the caller chose.
        ''' </summary>
        Dim sDTA_VALIDADE As String
        Dim sDDD_FAX As String
        Dim sNRO_FAX As String
        Dim sDDD_TELEFONE As String
        Dim sNRO_TELEFONE As String
        ''' <summary>
        ''' Status and the flag fields below are plain strings, and no allowed values are enforced
        ''' at this level, so any text, including Nothing, is accepted.
        ''' </summary>
        Dim sSTATUS_FABRICANTE As String
        Dim sCOD_TIPO_FABRICANTE As String
        Dim sFLAG_CADASTRO As String
        Dim sFLAG_PRECO As String
        Dim sFLAG_PEDIDO As String
        Dim sFLAG_CONSIGNADO As String
        Dim sFLAG_NOTA As String
        Dim sFLAG_SISTEMA_PRECO As String
        Dim sFLAG_SISTEMA_PEDIDO As String
        Dim sFLAG_SISTEMA_NOTA As String
        Dim sFLAG_ESTOQUE As String
        Dim sDSC_PRECO As String
        Dim sDSC_PEDIDO_PROGRAMA As String
        Dim sDSC_PEDIDO_ENVIAR As String
        Dim sDSC_PEDIDO_RECEBER As String
        Dim sDSC_NOTA As String
        Dim sDDD_CELULAR As String
        Dim sNRO_CELULAR As String
        Dim sNRO_AGENCIA As String
        Dim sNRO_CONTA As String
        Dim sDSC_EMAIL As String
        Dim sDSC_SITE As String
        Dim sUF As String
        Dim sNRO_BANCO As String
        Dim sDTA_ULT_ALTERACAO As String
    End Structure
    ''' <summary>
    ''' Wraps a single array of TB_FABRICANTE. Because Dados is itself a structure, copying a Dados
    ''' copies only the array reference, so both copies see and change the same elements.
    ''' </summary>
    Structure Dados
        ''' <summary>
        ''' Starts as Nothing, so it must be sized with ReDim or assigned before use; strFab(0) on a
        ''' fresh Dados throws NullReferenceException. Elements live inline, so strFab(i).sDSC_RAZAO
        ''' = x changes the array, while in For Each f In strFab each f is a copy and assignments to
        ''' it are lost. ReDim Preserve keeps existing elements; a plain ReDim resets all of them to
        ''' defaults.
        ''' </summary>
        Dim strFab() As TB_FABRICANTE
    End Structure
    ''' <summary>
    ''' Four String fields only; sACESSO_TOTAL is text rather than Boolean, so callers decide which
    ''' text means full access.
    ''' </summary>
    Structure TB_ACESSOS
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sID_MODULO As String
        Dim sCOD_LOJA As String
        Dim sACESSO_TOTAL As String
    End Structure

    ''' <summary>
    ''' sCOD_GRUPO_PRODUTO here has the same name and type as the field in TB_GRUPO_PRODUTO and
    ''' TB_PRODUTO_BASICO, so group codes copy across directly.
    ''' </summary>
    Structure TB_ACOMP_PRODUTO
        Dim sCOD_ACOMP_PRODUTO As String
        Dim sDSC_ACOMP_PRODUTO As String
        Dim sFLAG_ACOMP As String
        Dim sCOD_GRUPO_PRODUTO As String
    End Structure

    ''' <summary>
    ''' Carries the same sCOD_GRUPO_PRODUTO field as TB_ACOMP_PRODUTO.
    ''' </summary>
    Structure TB_APRESENTACAO
        Dim sCOD_APRESENTACAO As String
        Dim sDSC_APRESENTACAO As String
        Dim sCOD_GRUPO_PRODUTO As String
    End Structure

    Structure TB_ARQUIVO_MAGNETICO
        Dim sCOD_ARQUIVO_MAGNETICO As String
        Dim sDSC_ARQUIVO_MAGNETICO As String
        Dim sSTATUS_ARQUIVO_MAGNETICO As String
        Dim sCOD_LOJA As String
    End Structure

    ''' <summary>
    ''' sORDEM_REL is a String, so ordering records by it is text ordering: "10" sorts before "9"
    ''' unless the caller converts or pads the values.
    ''' </summary>
    Structure TB_ATRIBUTO_1
        Dim sCOD_ATRIBUTO_1 As String
        Dim sDSC_ATRIBUTO_1 As String
        Dim sORDEM_REL As String
    End Structure

    Structure TB_ATRIBUTO_2
        Dim sCOD_ATRIBUTO_2 As String
        Dim sDSC_ATRIBUTO_2 As String
    End Structure

    Structure TB_BALANCA
        Dim sCOD_BALANCA As String
        Dim sDSC_BALANCA As String
        Dim sFLG_PADRAO As String
        Dim sDSC_AUXILIAR As String
    End Structure

    ''' <summary>
    ''' Mixes types: the first 19 fields are String, two are Integer and two are Decimal, so a
    ''' default instance has Nothing in the text fields and 0 in the numeric ones.
    ''' </summary>
    Structure TB_BANCO
        Dim sCOD_BANCO As String
        Dim sDSC_BANCO As String
        Dim sIDE_TRANSACAO As String
        Dim sNRO_CGCPF As String
        Dim sSTS_BANCO As String
        Dim sFLG_TIPO As String
        Dim sDSC_CONTATO As String
        Dim sDSC_EMAIL As String
        Dim sINS_ESTADUAL As String
        Dim sNRO_CEP As String
        Dim sDSC_ENDERECO As String
        Dim sDSC_BAIRRO As String
        Dim sDSC_CIDADE As String
        Dim sUF As String
        Dim sDSC_COMPLEMENTO As String
        Dim sNRO_FONE As String
        Dim sNRO_DDD As String
        Dim sNRO_MAQUINA As String
        Dim sCOD_CARTAO As String
        ''' <summary>
        ''' Integer holds values from -2,147,483,648 to 2,147,483,647; a zero here cannot be told
        ''' apart from a field that was never set.
        ''' </summary>
        Dim iNRO_DIAPRC As Integer
        Dim iNRO_DIAS As Integer
        ''' <summary>
        ''' Decimal keeps base-10 amounts exactly, so 0.1D + 0.2D equals 0.3D with no rounding
        ''' error, unlike Double.
        ''' </summary>
        Dim dVLR_LIMITE As Decimal
        Dim dPER_TAXA_FINANCEIRA As Decimal
    End Structure

    ''' <summary>
    ''' Every field is text, including sNRO_CEP; keeping it as String preserves any leading zeros
    ''' that a numeric type would drop.
    ''' </summary>
    Structure TB_CEP
        Dim sNRO_CEP As String
        Dim sDSC_ENDERECO As String
        Dim sDSC_MUNICIPIO As String
        Dim sUF As String
        Dim sCOD_MUNICIPIO As String
        Dim sCOD_USUARIO As String
    End Structure

    Structure TB_CFOP
        Dim sIDE_CFOP As String
        Dim sCOD_CFOP As String
        Dim sDSC_CFOP As String
        Dim sTIP_CFOP As String
        Dim sFLAG_CFOP As String
    End Structure

    Structure TB_CLASSIFICACAO
        Dim sCOD_CLASSIFICACAO As String
        Dim sDSC_CLASSIFICACAO As String
    End Structure

    ''' <summary>
    ''' The first 44 fields are String and the last 9 are Decimal, so monetary, percentage and
    ''' day-count values are typed while dates and flags remain text.
    ''' </summary>
    Structure TB_CLIENTE
        Dim sCOD_CLIENTE As String
        Dim sCOD_GRUPO As String
        Dim sCOD_LOJA As String
        Dim sCOD_EXTERNO As String
        Dim sCOD_LIMITADOR_DESCONTO As String
        Dim sCOD_PROMOCAO As String
        Dim sCOD_RESPONSAVEL As String
        Dim sCOD_TIPO_CLIENTE As String
        Dim sCOD_TIPO_DESCONTO As String
        Dim sCOD_TIPO_DOCUMENTO As String
        Dim sCOD_SETOR As String
        Dim sCOD_SOBREPOSICAO_DESCONTO As String
        Dim sCOD_USER As String
        Dim sCNPJ_CPF As String
        Dim sFLAG_DEBITO_CUPOM As String
        Dim sFLAG_FIXA_PROMOCAO As String
        Dim sFLAG_GERA_COD_DEPENDENTE As String
        Dim sFLAG_LIMITE_CREDITO As String
        Dim sFLAG_MILHAGEM As String
        Dim sFLG_PBM As String
        Dim sFLAG_SEXO As String
        Dim sFLAG_TICKET_SIMPLIFICADO As String
        Dim sFLAG_VALOR_CORRIGIDO As String
        Dim sRAZAO_SOCIAL As String
        Dim sNOME_FANTASIA As String
        Dim sNOME_LOGRADOURO As String
        Dim sNRO_CEP As String
        Dim sNRO_CELULAR As String
        Dim sNRO_DDD As String
        Dim sNRO_FAX As String
        Dim sNRO_FONE As String
        Dim sCOMPLEMENTO As String
        Dim sBAIRRO As String
        Dim sMUNICIPIO As String
        Dim sUF As String
        Dim sPAIS As String
        ''' <summary>
        ''' Dates of inclusion, birth and due date are text; date arithmetic on them requires
        ''' parsing by the caller.
        ''' </summary>
        Dim sDTA_INCLUSAO As String
        Dim sDTA_NASCIMENTO As String
        Dim sDTA_VENCIMENTO As String
        Dim sINSC_ESTADUAL As String
        Dim sNRO_DOCUMENTO As String
        Dim sSENHA As String
        Dim sSTATUS_CLIENTE As String
        Dim sNRO_IMOVEL As String
        Dim sCOD_SUFRAMA As String
        ''' <summary>
        ''' Decimal fields default to 0, so an unfilled commission, discount or limit reads as zero
        ''' rather than as missing.
        ''' </summary>
        Dim dCOMISSAO_VENDA As Decimal
        Dim dCOMISSAO_ENTREGA As Decimal
        Dim dDESCONTO As Decimal
        ''' <summary>
        ''' Typed Decimal, unlike the Integer day counts in TB_BANCO, so copying between them needs
        ''' a conversion; CInt rounds halves to even, turning 2.5 into 2 and 3.5 into 4.
        ''' </summary>
        Dim dDIAS_CARENCIA As Decimal
        Dim dENCARGOS As Decimal
        Dim dJUROS_DIA As Decimal
        Dim dPERCT_FATURA As Decimal
        Dim dVLR_LIMITE_CREDITO As Decimal
        Dim dDIAS_BACKUP As Decimal
    End Structure

    ''' <summary>
    ''' Keyed by the same sCOD_CLIENTE and sCOD_LOJA pair that TB_CLIENTE, TB_CONTATO and
    ''' TB_ENDERECOS also carry.
    ''' </summary>
    Structure TB_CLI_OBS
        Dim sCOD_CLIENTE As String
        Dim sCOD_LOJA As String
        Dim sCOD_TIPO_OBS As String
        Dim sTEXTO As String
    End Structure

    Structure TB_CODIGO_ALTERNATIVO
        Dim sCOD_PRODUTO As String
        Dim sCOD_ALTERNATIVO As String
        Dim sDSC_ALTERNATIVO As String
        Dim sCOD_FABRICANTE As String
        Dim sCOD_LOJA As String
        Dim sSTATUS_ALTERNATIVO As String
    End Structure

    ''' <summary>
    ''' sCOD_COFINS matches the field of the same name in TB_ITENS_MOVIMENTACAO and
    ''' TB_OPERACAO_FISCAL; only the percentage is Decimal.
    ''' </summary>
    Structure TB_COFINS
        Dim sCOD_COFINS As String
        Dim sFLAG_COFINS As String
        Dim dPER_COFINS As Decimal
    End Structure

    ''' <summary>
    ''' Section, key and value are all String, so a numeric or boolean setting stored in sDSC_VALOR
    ''' must be converted by whoever reads it, and a failed conversion surfaces there rather than
    ''' here.
    ''' </summary>
    Structure TB_CONFIGURACAO
        Dim sCOD_LOJA As String
        Dim sCOD_TERMINAL As String
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sDSC_SECAO As String
        Dim sDSC_CHAVE As String
        Dim sDSC_VALOR As String
        Dim sFLG_TIPO As String
    End Structure

    Structure TB_CONSULTA_CHEQUE
        Dim sCOD_CONSULTA_CHEQUE As String
        Dim sDSC_CONSULTA_CHEQUE As String
        Dim sSTATUS_CONSULTA_CHEQUE As String
        Dim sCOD_LOJA As String
    End Structure

    ''' <summary>
    ''' All 18 fields are String, so unlike TB_CLIENTE this layout has no typed numeric fields at
    ''' all.
    ''' </summary>
    Structure TB_CONSUMIDOR_PRINC
        Dim sCOD_CLIENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sDTA_CADASTRO As String
        Dim sNOME_LOGRADOURO As String
        Dim sCOMPL_LOGR As String
        Dim sBAIRRO As String
        Dim sMUNICIPIO As String
        Dim sUF As String
        Dim sNRO_CEP As String
        Dim sNRO_FONE As String
        Dim sCPF As String
        Dim sCOD_GRUPO As String
        Dim sCOD_SETOR As String
        Dim sDTA_GENERICA As String
        Dim sDTA_ADMISSAO As String
        Dim sFLAG_MILHAGEM As String
        Dim sTIPO_DATA As String
        Dim sNRO_IMOVEL As String
    End Structure

    ''' <summary>
    ''' Every field, including the d-prefixed one at the end, is String.
    ''' </summary>
    Structure TB_CONSUMIDOR_SEC
        Dim sCOD_CLIENTE As String
        Dim sCOD_CONSUMIDOR As String
        Dim sCOD_DEPENDENTE As String
        Dim sCOD_CONSUMIDOR_RELAC As String
        Dim sCOD_LOJA As String
        Dim sNOME_CONSUMIDOR As String
        Dim sCOD_TIPO_CONSUMIDOR As String
        Dim sOBSERVACAO As String
        Dim sFLAG_BLOQUEIO As String
        Dim sFLAG_LIMITE As String
        Dim sFLAG_MILHAGEM As String
        Dim sFLAG_SEXO As String
        ''' <summary>
        ''' Holds text despite its prefix; a value such as "1500,50" becomes a number only when the
        ''' caller converts it, and CDec reads it using the current culture's decimal separator, so
        ''' the same text can give different results on differently configured machines.
        ''' </summary>
        Dim dVLR_LIMITE As String
    End Structure

    Structure TB_CONTATO
        Dim sCOD_CLIENTE As String
        Dim sCOD_LOJA As String
        Dim sNOME_CONTATO As String
        Dim sDSC_CONTATO As String
        Dim sNS_CONTATO As String
        Dim sCOD_TIPO_CONTATO As String
    End Structure

    ''' <summary>
    ''' dQTD_PADRAO is the only typed numeric field; the remaining flags and codes are text.
    ''' </summary>
    Structure TB_CONTROLADO
        Dim sCOD_LOJA As String
        Dim sCOD_PRODUTO As String
        Dim sCOD_MS As String
        Dim sCOD_DCB As String
        Dim sDSC_APRESENTACAO As String
        Dim sCOD_RECEITUARIO As String
        Dim sCOD_TIPO_LIVRO As String
        Dim sDSC_LISTA As String
        Dim sFLG_BMPO As String
        Dim sFLG_MENSAL As String
        Dim sSTS_CONTROLADO As String
        Dim sDSC_SUBSTANCIA As String
        Dim sFLG_SNGPC As String
        Dim dQTD_PADRAO As Decimal
    End Structure

    ''' <summary>
    ''' Combines a Decimal rate and minimum with three Integer counts; all numeric fields default to
    ''' 0.
    ''' </summary>
    Structure TB_CREDIARIO
        Dim sCOD_CREDIARIO As String
        Dim sCOD_LOJA As String
        Dim sCOD_USUARIO As String
        Dim dPER_JUROS As Decimal
        Dim dVLR_MINIMO As Decimal
        Dim iNRO_INICIAL As Integer
        Dim iQTD_PARCELAS As Integer
        Dim iQTD_PERIODO As Integer
    End Structure

    ''' <summary>
    ''' sIDE_ABC and sFLG_ABC are text and dPER_ABC is a Decimal percentage.
    ''' </summary>
    Structure TB_CURVAS
        Dim sIDE_ABC As String
        Dim sFLG_ABC As String
        Dim sCOD_LOJA As String
        Dim dPER_ABC As Decimal
    End Structure

    ''' <summary>
    ''' Most fields are String, two near the end have no declared type, and one is Integer.
    ''' </summary>
    Structure TB_DADOS_BANCO
        Dim sIDE_DADOS_BANCO As String
        Dim sCOD_LOJA As String
        Dim sCOD_BANCO As String
        Dim sNRO_AGENCIA As String
        Dim sDIG_AGENCIA As String
        Dim sNRO_MODALIDADE As String
        Dim sNRO_CONTA As String
        Dim sDIG_CONTA As String
        Dim sNRO_CARTEIRA As String
        Dim sDSC_BAIRRO As String
        Dim sDSC_COMPLEMENTO As String
        Dim sDSC_ENDERECO As String
        Dim sDSC_MUNICIPIO As String
        Dim sNRO_CEP As String
        Dim sNRO_TELEFONE As String
        Dim sNRO_DDD As String
        Dim sNRO_FAX As String
        Dim sNRO_DDD_FAX As String
        Dim sSTS_DADOS As String
        Dim sDSC_EMAIL As String
        Dim sDSC_CONTATO As String
        Dim sDTA_INICIAL As String
        Dim sFLG_TIPO As String
        Dim sUF As String
        ''' <summary>
        ''' Has no As clause, so it is typed Object and starts as Nothing; a Decimal stored here is
        ''' boxed, and arithmetic on it is resolved at run time rather than checked at compile time.
        ''' </summary>
        Dim dVLR_SALDO
        ''' <summary>
        ''' Same as dVLR_SALDO: typed Object, starts as Nothing.
        ''' </summary>
        Dim dVLR_INICIAL
        Dim iNRO_DIAS As Integer
    End Structure

    ''' <summary>
    ''' Holds two Decimal percentages alongside String codes and flags for the operation.
    ''' </summary>
    Structure TB_DADOS_OPERACAO
        Dim sCOD_CLASSIFICACAO As String
        Dim sCOD_TRIBUTACAO As String
        Dim sCOD_SITUACAO As String
        Dim sFLG_TIPO_OPERACAO As String
        Dim sFLG_OPERACAO As String
        Dim sFLG_CGCPF As String
        Dim sFLG_ESTADO As String
        Dim sCOD_LOJA As String
        Dim sCOD_PRODUTO As String
        Dim sIDE_CFOP As String
        Dim sFLG_DESONERADO As String
        ''' <summary>
        ''' Both percentages default to 0 when not filled.
        ''' </summary>
        Dim dPER_TRIBUTACAO As Decimal
        Dim dPER_DESNERADO As Decimal
    End Structure

    Structure TB_ECOMMERCE_CONFIG
        Dim sCOD_ECOMMERCE As String
        Dim sDSC_ECOMMERCE As String
        Dim sSTATUS_ECOMMERCE As String
        Dim sCOD_LOJA As String
    End Structure

    ''' <summary>
    ''' The largest mixed layout here: String fields first, then Decimal and Integer fields, with
    ''' flags kept as text.
    ''' </summary>
    Structure TB_EMPRESAS
        Dim sCOD_LOJA As String
        Dim sCOD_DESCONTO_VENDEDOR As String
        Dim sCOD_GRUPO As String
        Dim sCOD_RAMO As String
        Dim sCOD_TABELA_PADRAO As String
        Dim sCOD_USUARIO As String
        Dim sCOD_VERSAO As String
        Dim sCOD_REGIME As String
        Dim sDSC_LOJA As String
        Dim sDSC_AVISTA As String
        Dim sDSC_BAIRRO As String
        Dim sDSC_BANCO As String
        Dim sDSC_COMPLEMENTO As String
        Dim sDSC_ENDERECO As String
        Dim sDSC_EMAIL As String
        Dim sDSC_FANTASIA As String
        Dim sDSC_INSCRICAO_ESTADUAL As String
        Dim sDSC_MUNICIPIO As String
        Dim sDSC_PRAZO As String
        Dim sDSC_RAZAO_SOCIAL As String
        Dim sDSC_USUARIO As String
        ''' <summary>
        ''' The current and previous billing dates are both text; any rollover from one to the other
        ''' is done by the caller.
        ''' </summary>
        Dim sDTA_FATURAMENTO As String
        Dim sDTA_FATURAMENTO_ANTERIOR As String
        Dim sFLAG_EMPRESA As String
        Dim sFLG_ACRESCIMO As String
        Dim sFLG_TIPO_ACRESCIMO As String
        Dim sFLG_ATUALIZA_LOJAS As String
        Dim sFLG_ARREDONDAMENTO As String
        Dim sFLG_CADASTRO_PRODUTO As String
        Dim sFLG_CODIGO_CLIENTE As String
        Dim sFLG_CODIGO_DEPENDENTE As String
        Dim sFLG_CODIGO_FORNECEDOR As String
        Dim sFLG_CODIGO_ORCAMENTO As String
        Dim sFLG_CODIGO_PRODUTO As String
        Dim sFLG_COMISSAO As String
        Dim sFLG_COMPRA_CLIENTE As String
        Dim sFLG_CONFIRMA_ORCAMENTO As String
        Dim sFLG_ESTOQUE As String
        Dim sFLG_KIT As String
        Dim sFLG_ORCAMENTO As String
        Dim sFLG_MARGEM_FIXO As String
        Dim sFLG_RECEPCAO As String
        Dim sFLG_PRECO As String
        Dim sFLG_QUANTIDADE As String
        Dim sFLG_SEM_ESTOQUE As String
        Dim sFLG_SOBRE_DESCONTO As String
        Dim sFLG_SOMA_QUANTIDADE As String
        Dim sFLG_TROCO As String
        Dim sFLG_FISCAL As String
        ''' <summary>
        ''' Independent of dMTS_LOJA below, which has the same suffix but Decimal type; nothing in
        ''' this structure keeps the two in step.
        ''' </summary>
        Dim sMTS_LOJA As String
        Dim sNRO_CEP As String
        Dim sNRO_CNPJ As String
        Dim sNRO_DDD As String
        Dim sNRO_IMOVEL As String
        Dim sNRO_INICIAL As String
        Dim sNRO_IP As String
        Dim sNRO_PORTA As String
        Dim sNRO_TELEFONE As String
        Dim sPWD_BANCO As String
        Dim sPWD_EMAIL As String
        Dim sSMTP_EMAIL As String
        Dim sUf As String
        Dim sDTA_SENHA As String
        ''' <summary>
        ''' Separate storage from the String sMTS_LOJA; setting one leaves the other unchanged.
        ''' </summary>
        Dim dMTS_LOJA As Decimal
        ''' <summary>
        ''' Independent of the Integer iQTD_FUNCIONARIOS further down; the two can hold different
        ''' values.
        ''' </summary>
        Dim dQTD_FUNCIONARIOS As Decimal
        Dim dPER_ACRESCIMO As Decimal
        Dim dPER_MAXIMO_PRECO As Decimal
        ''' <summary>
        ''' Integer fields default to 0 and must be set explicitly by whoever fills the record.
        ''' </summary>
        Dim iIDE_CASAS_QUANTIDADE As Integer
        Dim iIDE_CASAS_VALOR As Integer
        Dim iNRO_DIAS_BACKUP As Integer
        Dim iNRO_DIAS_ORCAMENTO As Integer
        Dim iQTD_FUNCIONARIOS As Integer
        Dim iQTD_PARCELAS As Integer
        Dim iQTD_DIAS As Integer
        Dim iQTD_USUARIOS As Integer
    End Structure

    ''' <summary>
    ''' Address lines per client and store, all in String fields.
    ''' </summary>
    Structure TB_ENDERECOS
        Dim sCOD_CLIENTE As String
        Dim sCOD_LOJA As String
        Dim sCOD_TIPO_ENDERECO As String
        Dim sNRO_CEP As String
        Dim sNOME_LOGRADOURO As String
        Dim sNRO_IMOVEL As String
        Dim sCOMPL_LOGR As String
        Dim sBAIRRO As String
        Dim sMUNICIPIO As String
        Dim sNRO_FONE As String
    End Structure

    Structure TB_ENDERECO_PRODUTO
        Dim sCOD_ENDERECO_PRODUTO As String
        Dim sDSC_ENDERECO_PRODUTO As String
    End Structure

    ''' <summary>
    ''' Ties a product, a UF and a store to one Decimal percentage.
    ''' </summary>
    Structure TB_FCP_UF
        Dim sCOD_PRODUTO As String
        Dim sUF As String
        Dim sCOD_LOJA As String
        Dim dPER_FCP As Decimal
    End Structure

    Structure TB_GAVETAS
        Dim sCOD_GAVETAS As String
        Dim sDSC_GAVETAS As String
    End Structure

    Structure TB_GRUPO
        Dim sCOD_GRUPO As String
        Dim sDSC_GRUPO As String
    End Structure

    Structure TB_GRUPO_COMISSAO
        Dim sCOD_GRUPO_COMISSAO As String
        Dim sDSC_GRUPO_COMISSAO As String
    End Structure

    ''' <summary>
    ''' Two Decimal percentages per commission group, product line and store.
    ''' </summary>
    Structure TB_GRUPO_COMISSAO_LINHA
        Dim sCOD_GRUPO_COMISSAO As String
        Dim sCOD_LINHA_PRODUTO As String
        Dim sCOD_LOJA As String
        Dim dVL_PERC_COMISSAO As Decimal
        Dim dPER_LIMITADOR As Decimal
    End Structure

    Structure TB_GRUPO_PRODUTO
        Dim sCOD_GRUPO_PRODUTO As String
        Dim sDSC_GRUPO_PRODUTO As String
    End Structure


    ''' <summary>
    ''' Origin and destination percentages per store and UF, both Decimal.
    ''' </summary>
    Structure TB_ICMS_RELACIONADO
        Dim sCOD_LOJA As String
        Dim sUF As String
        Dim dPER_ORIGEM As Decimal
        Dim dPER_DESTINO As Decimal
    End Structure

    ''' <summary>
    ''' Validity dates are text, and only the four percentage fields are Decimal.
    ''' </summary>
    Structure TB_IMPOSTO
        Dim sIDE_EXCECAO As String
        Dim sIDE_TABELA As String
        Dim sDTA_INICIO As String
        Dim sDTA_FINAL As String
        Dim sIDE_VERSAO As String
        Dim sDSC_FONTE As String
        Dim sDSC_IMPOSTO As String
        Dim sUF As String
        Dim sDTA_ULT_ALTERACAO As String
        Dim sDSC_CHAVE As String
        Dim sDSC_CLASSIFICACAO As String
        Dim dPER_NACIONAL As Decimal
        Dim dPER_IMPORTADO As Decimal
        Dim dPER_ESTADUAL As Decimal
        Dim dPER_MUNICIPAL As Decimal
    End Structure

    Structure TB_IMPRESSORAS_CHEQUE
        Dim sCOD_IMPRESSORAS_CHEQUE As String
        Dim sDSC_IMPRESSORAS_CHEQUE As String
        Dim sDSC_COMPLEMENTO As String
        Dim sDSC_AUXILIAR As String
        Dim sCOD_LOJA As String
    End Structure

    Structure TB_IMPRESSORAS_FISCAL
        Dim sCOD_IMPRESSORAS_FISCAL As String
        Dim sDSC_IMPRESSORAS_FISCAL As String
        Dim sDSC_COMPLEMENTO As String
        Dim sDSC_AUXILIAR As String
        Dim sCOD_LOJA As String
    End Structure

    ''' <summary>
    ''' dPER_ALIQUOTA is the only Decimal; codes and flags are text.
    ''' </summary>
    Structure TB_INTER_ESTADUAL
        Dim sIDE_INTER_ESTADUAL As String
        Dim sCOD_INTER_ESTADUAL As String
        Dim sDSC_INTER_ESTADUAL As String
        Dim sFLAG_INTER_ESTADUAL As String
        Dim sCOD_LOJA As String
        Dim dPER_ALIQUOTA As Decimal
    End Structure

    ''' <summary>
    ''' Apart from iDIA_DURACAO, every field is String, including the quantity, value, percentage
    ''' and discount fields, so totals computed from these items need an explicit conversion per
    ''' field.
    ''' </summary>
    Structure TB_ITENS_MOVIMENTACAO
        Dim sCOD_LOJA As String
        Dim sCOD_PRODUTO As String
        Dim sNRO_MOVIMENTACAO As String
        Dim sFLG_MOVIMENTACAO As String
        Dim sDTA_MOVIMENTACAO As String
        Dim sIDE_SEQFIS As String
        Dim sDSC_CLASSIFICACAO As String
        Dim sDSC_OPERACAO As String
        Dim sDSC_PRODUTO As String
        Dim sCOD_ADMINISTRADOR As String
        Dim sCOD_MVA As String
        Dim sCOD_PIS As String
        Dim sCOD_SITUACAO As String
        Dim sCOD_TRIBUTACAO As String
        Dim sCOD_UNIDADE As String
        Dim sCOD_VENDEDOR As String
        Dim sNRO_CRM As String
        Dim sCOD_COFINS As String
        Dim sCOD_OCORRENCIA_ESTOQUE As String
        Dim sCOD_ORIGEM As String
        Dim sCURVA_ABCQ As String
        Dim sCURVA_ABCV As String
        Dim sCURVA_RANKQ As String
        Dim sCURVA_RANKV As String
        Dim sDTA_DURACAO As String
        Dim sFLG_CGCPF As String
        Dim sFLG_COFINS As String
        Dim sFLG_CONTROLE As String
        Dim sFLG_OPERACAO As String
        Dim sFLG_PIS As String
        Dim sFLG_PREMIO As String
        Dim sFLG_PRIMEIRO As String
        Dim sFLG_KIT As String
        Dim sIDE_MAQUINA As String
        Dim sNRO_CFOP As String
        Dim sNRO_CGCPF As String
        Dim sNRO_LOTE As String
        Dim sSTS_ITEM_MOVIMENTACAO As String
        ''' <summary>
        ''' Discount percentages and values are text; converting "10" and "5" and adding gives 15,
        ''' while concatenating the raw strings gives "105".
        ''' </summary>
        Dim sPER_DESC_1 As String
        Dim sPER_DESC_2 As String
        Dim sPER_DESC_3 As String
        Dim sVLR_DESC_1 As String
        Dim sVLR_DESC_2 As String
        Dim sVLR_DESC_3 As String
        Dim sVLR_DESC_CAIXA As String
        Dim sVLR_DESC_TOTAL As String
        Dim sVLR_ITEM As String
        Dim sVLR_LIQUIDO As String
        Dim sQTD_ESTOQUE As String
        Dim sQTD_ESTOQUE_ANTERIOR As String
        Dim sVLR_PMU As String
        Dim sVLR_COMPRA As String
        Dim sQTD_EMBALAGEM As String
        Dim sVLR_IPI As String
        Dim sPER_TRIBUTACAO As String
        Dim sPER_SITUACAO As String
        Dim sVLR_ICMS As String
        Dim sVLR_MVA As String
        Dim sQTD_ATENDIDO As String
        Dim sQTD_PEDIDO As String
        Dim sQTD_RECEBIDO As String
        Dim sVLR_BASE As String
        Dim sVLR_SUBSTITUICAO As String
        Dim sVLR_TROCA As String
        ''' <summary>
        ''' The only Integer in this structure; it defaults to 0.
        ''' </summary>
        Dim iDIA_DURACAO As Integer
    End Structure

    ''' <summary>
    ''' dQTA_PEDIDO is a Decimal quantity per kit component.
    ''' </summary>
    Structure TB_KIT
        Dim sCOD_KIT As String
        Dim sCOD_PRODUTO As String
        Dim sCOD_LOJA As String
        Dim dQTA_PEDIDO As Decimal
    End Structure

    Structure TB_LINHA_BLOQUEADA
        Dim sCOD_CLIENTE As String
        Dim sCOD_LINHA_PRODUTO As String
        Dim sCOD_LOJA As String
        Dim sSTS_LINHA_BLOQUEADA As String
        Dim sCOD_USUARIO_SISTEMA As String
    End Structure

    Structure TB_LINHA_PRODUTO
        Dim sCOD_LINHA_PRODUTO As String
        Dim sDSC_LINHA_PRODUTO As String
        Dim sFLAG_DESCONTO As String
        Dim dPER_DESCONTO As Decimal
    End Structure

    ''' <summary>
    ''' Entry and lot quantities are Decimal; the manufacturing, movement and expiry dates are text.
    ''' </summary>
    Structure TB_LOTE
        Dim sNRO_LOTE As String
        Dim sCOD_PRODUTO As String
        Dim sCOD_LOJA As String
        Dim sDTA_FABRICACAO As String
        Dim sDTA_MOVIMENTACAO As String
        Dim sDTA_VENCIMENTO As String
        Dim sNRO_MOVIMENTACAO As String
        Dim sSTATUS_LOTE As String
        Dim dQTA_ENTRADA As Decimal
        Dim dQTA_LOTE As Decimal
    End Structure

    ''' <summary>
    ''' A prize code and description with one Decimal quantity.
    ''' </summary>
    Structure TB_MILHAGEM_PREMIO
        Dim sCOD_MILHAGEM_PREMIO As String
        Dim sDSC_MILHAGEM_PREMIO As String
        Dim dQTD_MILHAGEM_PREMIO As Decimal
    End Structure

    ''' <summary>
    ''' State and interstate percentages are Decimal and default to 0.
    ''' </summary>
    Structure TB_MVA
        Dim sCOD_MVA As String
        Dim sDSC_MVA As String
        Dim sCOD_LOJA As String
        Dim dPER_ESTADUAL As Decimal
        Dim dPER_INTER_ESTADUAL As Decimal
    End Structure

    Structure TB_NFE
        Dim sNRO_NFE As String
        Dim sCOD_LOJA As String
        Dim sSTS_NFE As String
        Dim sNRO_SERIE As String
        Dim sNRO_MODELO As String
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sDTA_ULT_ALTERACAO As String
    End Structure

    Structure TB_NFE_CAD
        Dim sCOD_NFE As String
        Dim sDSC_NFE As String
        Dim sSTATUS_NFE As String
        Dim sDSC_DESCRICAO As String
        Dim sCOD_LOJA As String
    End Structure

    ''' <summary>
    ''' The first 38 fields are String and the remaining 25 are Decimal, so every quantity, weight
    ''' and amount on the note is typed while identifiers, dates and keys are text.
    ''' </summary>
    Structure TB_NOTA
        Dim sCOD_LOJA As String
        Dim sCOD_RELACIONA As String
        Dim sCOD_FRETE As String
        Dim sCOD_MAQ As String
        Dim sCOD_USUARIO_SISTEMA As String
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
        Dim sFLAG_OPERACAO As String
        Dim sIDE_PEDIDO As String
        Dim sIDE_NOTA As String
        Dim sKEY_ELETRONICA As String
        Dim sKEY_VALIDACAO As String
        Dim sNRO_CEP As String
        Dim sNRO_CFOP As String
        Dim sNRO_CNPJ As String
        Dim sNRO_CNPJ_TRANS As String
        Dim sNRO_FONE_TRANS As String
        Dim sNRO_MODELO As String
        Dim sNRO_NOTA As String
        Dim sNRO_PERIODO As String
        Dim sNRO_SERIE As String
        Dim sNRO_SSERIE As String
        Dim sNRO_TRANS As String
        Dim sPLC_VEICULO As String
        Dim sUF_NOTA As String
        Dim sUF_TRANS As String
        Dim sUF_ENDERECO As String
        ''' <summary>
        ''' Decimal quantities and weights allow fractional values such as 2.5.
        ''' </summary>
        Dim dQTA_PRODUTO As Decimal
        Dim dQTA_ITENS As Decimal
        Dim dQTA_PARCELA As Decimal
        Dim dQTA_TRANS As Decimal
        Dim dQTA_PESO_LIQUIDO As Decimal
        Dim dQTA_PESO_BRUTO As Decimal
        ''' <summary>
        ''' Decimal amounts keep exact cents; summing line values such as 19.90 three times gives
        ''' exactly 59.70.
        ''' </summary>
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

    Structure TB_OCORRENCIA_ESTOQUE
        Dim sCOD_OCORRENCIA_ESTOQUE As String
        Dim sDSC_OCORRENCIA_ESTOQUE As String
        Dim sTIP_OCORRENCIA_ESTOQUE As String
        Dim sFLAG_OPERACAO As String
        Dim sFLAG_PSICO As String
    End Structure

    ''' <summary>
    ''' Four Decimal fields close the structure; the codes and flags before them are text.
    ''' </summary>
    Structure TB_OPERACAO_FISCAL
        Dim sCOD_CLASSIFICACAO As String
        Dim sIDE_CFOP As String
        Dim sCOD_TRIBUTACAO As String
        Dim sCOD_SITUACAO As String
        Dim sFLG_TIPO_OPERACAO As String
        Dim sFLG_OPERACAO As String
        Dim sCOD_ORIGEM As String
        Dim sCOD_MVA As String
        Dim sFLG_CGCPF As String
        Dim sFLG_PRINCIPAL As String
        Dim sFLG_ESTADO As String
        Dim sDSC_OPERACAO As String
        Dim sFLG_DEFAULT As String
        Dim sCOD_PIS As String
        Dim sFLG_PIS As String
        Dim sCOD_COFINS As String
        Dim sFLG_COFINS As String
        Dim sCOD_LOJA As String
        Dim sFLG_DESONERADO As String
        Dim dPER_TRIBUTACAO As Decimal
        Dim dPER_SITUACAO As Decimal
        Dim dVLR_IPI As Decimal
        Dim dPER_DESONERADO As Decimal
    End Structure

    Structure TB_ORIGEM_DOCUMENTO
        Dim sCOD_ORIGEM_DOCUMENTO As String
        Dim sDSC_ORIGEM_DOCUMENTO As String
        Dim sCOD_USUARIO As String
        Dim sCOD_LOJA As String
    End Structure

    Structure TB_PBM
        Dim sCOD_PBM As String
        Dim sDSC_PBM As String
        Dim sSTATUS_PBM As String
    End Structure

    Structure TB_PIS
        Dim sCOD_PIS As String
        Dim sFLAG_PIS As String
        Dim dPER_PIS As Decimal
    End Structure

    Structure TB_PLANO_CONTAS
        Dim sCOD_PLANO_CONTAS As String
        Dim sDSC_PLANO_CONTAS As String
        Dim sDSC_COMPLEMENTO As String
        Dim sDSC_AUXILIAR As String
        Dim sCOD_CENTRO_CUSTO As String
        Dim sFLG_AUTENTICAR As String
        Dim sFLG_OPERACAO As String
        Dim sCOD_BANCO As String
        Dim sNRO_AGENCIA As String
        Dim sNRO_CONTA As String
        Dim sCOD_TIPO_PLANO_CONTAS As String
    End Structure

    ''' <summary>
    ''' dQTA_INFO is the only numeric field; the remaining 19 fields are String.
    ''' </summary>
    Structure TB_PRODUTO_BASICO
        Dim sCOD_PRODUTO As String
        Dim sCOD_ATRIBUTO_1 As String
        Dim sCOD_ATRIBUTO_2 As String
        Dim sCOD_CLASSIFICACAO As String
        Dim sCOD_FABRICANTE As String
        Dim sCOD_GRUPO_PRODUTO As String
        Dim sCOD_LINHA_PRODUTO As String
        Dim sCOD_UNIDADE_MEDIDA As String
        Dim sDSC_PRODUTO As String
        Dim sDSC_TECNICO As String
        Dim sCOD_TIPO_PRODUTO As String
        Dim sCOD_UNIDADE As String
        Dim sFLAG_ARREDONDAMENTO As String
        Dim sFLAG_PROPRIO As String
        Dim sFLG_REDUCAO As String
        Dim sDTA_INCLUSAO As String
        Dim sDSC_OBSERVACAO As String
        Dim sDSC_CEST As String
        Dim sCOD_TUSS As String
        Dim sCOD_LOJA_REMOTA As String
        Dim dQTA_INFO As Decimal
    End Structure

    Structure TB_PRODUTO_DETALHE
        Dim sCOD_DETALHE As String
        Dim sDSC_DETALHE As String
        Dim sSTATUS_DETALHE As String
        Dim sDSC_OBS1 As String
    End Structure

    ''' <summary>
    ''' The d-prefixed fields here are all declared String, so stock quantities, margins and prices
    ''' travel as text and every calculation needs a conversion by the caller.
    ''' </summary>
    Structure TB_PRODUTO_ESTOQUE
        Dim sCOD_PRODUTO As String
        Dim sCOD_LOJA As String
        Dim sCOD_ENDERECO_PRODUTO As String
        Dim sCOD_LOTE As String
        Dim sCOD_SITUACAO As String
        Dim sCOD_TRIBUTACAO As String
        Dim sCURVA_ABCQ As String
        Dim sCURVA_ABCV As String
        Dim sCURVA_RANKQ As String
        Dim sCURVA_RANKV As String
        Dim sDTA_ALTERACAO_VALOR As String
        Dim sDTA_ATUAL As String
        Dim sDTA_COMPRA As String
        Dim sDTA_ESTOQUE_ZERADO As String
        Dim sDTA_ULTIMA_COMPRA As String
        Dim sDTA_ULTIMA_VENDA As String
        Dim sDTA_ULTIMA_ENTRADA As String
        Dim sDTA_VALIDADE As String
        Dim sFLAG_CONTROLE As String
        Dim sFLAG_ENDERECO As String
        Dim sFLAG_ETIQUETA As String
        Dim sFLAG_MAXIMO As String
        Dim sFLG_CONCILIACAO As String
        Dim sFLG_MARGEM As String
        Dim sSTATUS_PRODUTO As String
        ''' <summary>
        ''' Text, not Decimal; a conversion that fails on unexpected text surfaces where the value
        ''' is read, not where it is stored.
        ''' </summary>
        Dim dDESCONTO_MAXIMO As String
        Dim dQTA_DEMANDA_CALCULADA As String
        Dim dQTA_DEMANDA_INFORMADA As String
        Dim dQTA_EMBALAGEM As String
        Dim dQTA_EMPE As String
        Dim dQTA_ESTOQUE As String
        Dim dQTA_ESTOQUE_MINIMO As String
        Dim dQTA_FALTA As String
        Dim dQTA_PENDENTE As String
        Dim dPER_CONVERSOR As String
        Dim dPER_MARGEM As String
        Dim dPER_SITUACAO As String
        Dim dPORCENTO_DESCONTO As String
        Dim dTRIBUTACAO As String
        Dim dVALOR_COMPRA As String
        Dim dVALOR_DESCONTO_1 As String
        Dim dVALOR_IPI As String
        Dim dVALOR_PMU As String
        Dim dVALOR_PRECO_ANTERIOR As String
        Dim dVALOR_VENDA As String
        Dim sFLAG_KIT As String
        Dim dQTD_CONCILIACAO As String
        Dim sFLAG_FIDELIDADE As String
        Dim dVALOR_SUBSTITUICAO_RETIDA As String
        Dim dVALOR_ICMS_RETIDA As String
        Dim dVALOR_ICMS_SUBSTITUTO As String
    End Structure

    ''' <summary>
    ''' dQTA_DETALHE is Decimal; the codes and flag are text.
    ''' </summary>
    Structure TB_PRODUTO_RELACIONA
        Dim sCOD_PRODUTO As String
        Dim sCOD_DETALHE As String
        Dim sFLAG_DETALHE As String
        Dim dQTA_DETALHE As Decimal
    End Structure

    ''' <summary>
    ''' Start and end validity are text. Compared as strings they order correctly only when the
    ''' format puts the most significant part first; day-first text compares by day before month or
    ''' year.
    ''' </summary>
    Structure TB_PROMOCAO
        Dim sCOD_PROMOCAO As String
        Dim sDSC_PROMOCAO As String
        Dim sDTA_FIMVAL As String
        Dim sDTA_INIVAL As String
        Dim sSTATUS_PROMOCAO As String
        Dim sFLAG_TABELA As String
        Dim sFLAG_IDENTIFICA As String
        Dim sFLAG_CRM As String
        Dim sFLAG_CLI As String
        Dim sFLAG_PROMOCAO As String
        Dim sFLAG_SHARE As String
        Dim sFLAG_ECOMMERCE As String
        ''' <summary>
        ''' Defaults to 0 when the promotion is filled without an index.
        ''' </summary>
        Dim dPER_INDICE As Decimal
    End Structure

    ''' <summary>
    ''' Final value, discount and the two quantities are Decimal; a record left unfilled reads as 0
    ''' in each.
    ''' </summary>
    Structure TB_PROMO_PRODUTO
        Dim sCOD_PRODUTO As String
        Dim sCOD_PROMOCAO As String
        Dim sSTATUS_PRODUTO As String
        Dim dVLR_FINAL As Decimal
        Dim dNRO_DESCONTO As Decimal
        Dim dQTD_PAGUE As Decimal
        Dim dQTD_COMPRE As Decimal
    End Structure

    Structure TB_RECEITUARIO
        Dim sCOD_RECEITUARIO As String
        Dim sDSC_RECEITUARIO As String
        Dim sCOD_LOJA As String
        Dim sCOD_USUARIO_SISTEMA As String
    End Structure

    ''' <summary>
    ''' Two Decimal percentages per product, store and UF.
    ''' </summary>
    Structure TB_REDUCAO
        Dim sCOD_PRODUTO As String
        Dim sCOD_LOJA As String
        Dim sCOD_SITUACAO As String
        Dim sCOD_TRIBUTACAO As String
        Dim sSTS_REDUCAO As String
        Dim sUF As String
        Dim dPER_TRIBUTACAO As Decimal
        Dim dPER_REDUCAO As Decimal
    End Structure

    Structure TB_SETOR
        Dim sCOD_SETOR As String
        Dim sDSC_SETOR As String
    End Structure

    Structure TB_SITUACAO
        Dim sCOD_SITUACAO As String
        Dim sDSC_SITUACAO As String
    End Structure

    Structure TB_TEF
        Dim sCOD_TEF As String
        Dim sDSC_TEF As String
        Dim sSTATUS_TEF As String
        Dim sDSC_DESCRICAO As String
        Dim sCOD_LOJA As String
    End Structure

    Structure TB_TIPO_CLIENTE
        Dim sCOD_TIPO_CLIENTE As String
        Dim sDSC_TIPO_CLIENTE As String
    End Structure

    Structure TB_TIPO_CONTATO
        Dim sCOD_TIPO_CONTATO As String
        Dim sDSC_TIPO_CONTATO As String
    End Structure

    Structure TB_TIPO_DOCUMENTO
        Dim sCOD_TIPO_DOCUMENTO As String
        Dim sDSC_TIPO_DOCUMENTO As String
    End Structure

    Structure TB_TIPO_FABRICANTE
        Dim sCOD_TIPO_FABRICANTE As String
        Dim sDSC_TIPO_FABRICANTE As String
    End Structure

    Structure TB_TIPO_LIVRO
        Dim sCOD_TIPO_LIVRO As String
        Dim sDSC_TIPO_LIVRO As String
    End Structure

    ''' <summary>
    ''' sDTA_ULT_ALTERACAO is text, like the other last-change dates in TB_FABRICANTE, TB_IMPOSTO
    ''' and TB_NFE.
    ''' </summary>
    Structure TB_TIPO_PLANO_CONTAS
        Dim sCOD_TIPO_PLANO_CONTAS As String
        Dim sDSC_TIPO_PLANO_CONTAS As String
        Dim sFLG_TIPO As String
        Dim sDTA_ULT_ALTERACAO As String
    End Structure

    Structure TB_TIPO_PRODUTO
        Dim sCOD_TIPO_PRODUTO As String
        Dim sDSC_TIPO_PRODUTO As String
    End Structure

    Structure TB_UNIDADE
        Dim sCOD_UNIDADE As String
        Dim sDSC_UNIDADE As String
    End Structure

    Structure TB_UNIDADE_MEDIDA
        Dim sCOD_UNIDADE_MEDIDA As String
        Dim sDSC_UNIDADE_MEDIDA As String
    End Structure

    ''' <summary>
    ''' All fields are String except the two Decimal fields at the end.
    ''' </summary>
    Structure TB_USUARIO_SISTEMA
        Dim sCOD_USUARIO_SISTEMA As String
        Dim sDSC_USUARIO_SISTEMA As String
        Dim sCD_SENHA As String
        Dim sCD_MAT As String
        Dim sHR_STAMP As String
        Dim sID_LOGON As String
        Dim sID_TERMCX As String
        Dim sDT_TERMCX As String
        Dim sST_REG As String
        Dim sCOD_GRUPO_COMISSAO As String
        Dim sEMAIL As String
        Dim sCOD_FABRICANTE As String
        Dim sCOD_CLIENTE As String
        Dim sMASTER As String
        Dim sID_MODULO_LOGADO As String
        Dim sCOD_LOJA_LOGADO As String
        Dim sFLAG_DESCONTO_PRAZO As String
        Dim sID_ALTERA_VALORES As String
        Dim sFLG_ENTREGADOR As String
        ''' <summary>
        ''' Visual Basic identifiers are case-insensitive, so code may refer to this field as
        ''' sFLG_CONTROLADOS_SEM_RECEITA and reach the same member.
        ''' </summary>
        Dim SFLG_CONTROLADOS_SEM_RECEITA As String
        Dim sNRO_CGCPF As String
        ''' <summary>
        ''' Both Decimal fields default to 0 when the record is built without them.
        ''' </summary>
        Dim dPC_CMS As Decimal
        Dim dLIM_DESC_DIGITADO As Decimal
    End Structure

    ''' <summary>
    ''' Its two String fields are named after TB_VIA_APLICACAO rather than after the structure, so
    ''' code using this type refers to sCOD_TB_VIA_APLICACAO and sDSC_TB_VIA_APLICACAO.
    ''' </summary>
    Structure TB_VIA_INJETAVEL
        Dim sCOD_TB_VIA_APLICACAO As String
        Dim sDSC_TB_VIA_APLICACAO As String
    End Structure
End Class
