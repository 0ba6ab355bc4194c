' Declares, inside the form class, the record shapes, enumerations and delegate signatures that
' the rest of frmEnviar can work with, and holds no state or logic of its own. Five structures
' carry notes, note lines and movement item rows as flat sets of public String, Decimal and
' Integer fields, and each field's prefix letter matches its declared type. Tabelas numbers a list
' of table kinds from zero in declaration order, while Tipo_Pagto gives fixed codes. Seven
' delegate types describe callback signatures for stopping, messages, errors, progress by table
' and enabling a button. Because they are nested, every type is reached from outside as frmEnviar
' followed by its name.
Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' As a value type, assigning one DbNota to another copies every field. A new instance has all
    ''' String fields set to Nothing and all Decimal fields set to 0, so readers must handle
    ''' Nothing.
    ''' </summary>
    Public Structure DbNota
        Public sNrVda As String
        ''' <summary>
        ''' Fields named like dates, such as sDtEmis and sDtVenc, are plain strings, so no date
        ''' format is enforced here and any check is left to the code that fills or reads them.
        ''' </summary>
        Public sDtEmis As String
        Public sNrNota As String
        Public sCodMaq As String
        Public sStReg As String
        Public sNrCgcpf As String
        Public sDsFanta As String
        Public sDsBair As String
        Public sDsCompl As String
        Public sDsEnd As String
        Public sDsMunic As String
        Public sCdUf As String
        Public sNrCep As String
        Public sNrFone As String
        Public sInfAdic1 As String
        Public sInfAdic2 As String
        Public sInfAdic3 As String
        Public sDtVenc As String
        Public sNtfSer As String
        Public sNtfMod As String
        Public sTrRazsc As String
        Public sTrPlaca As String
        Public sTrUfCar As String
        Public sTrCgcpf As String
        Public sTrEnder As String
        Public sTrMunic As String
        Public sTrDest As String
        Public sTrIes As String
        Public sTrEspec As String
        Public sTrMarca As String
        Public sTrNum As String
        Public sTrFrpc As String
        Public sChAces As String
        Public dQtItens As Decimal
        Public dVlBrt As Decimal
        Public dVlDsc As Decimal
        Public dVlLiq As Decimal
        Public dQtPrd As Decimal
        Public dVlFret As Decimal
        Public dVlSegu As Decimal
        Public dVlDesp As Decimal
        ''' <summary>
        ''' dQtParc and dNrPerio are Decimal here, while TB_NOTA holds iQTA_PARCELA and iNRO_PERIODO
        ''' as Integer. Converting with CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes
        ''' 4.
        ''' </summary>
        Public dQtParc As Decimal
        Public dVlParc As Decimal
        Public dNrPerio As Decimal
        Public dTrQtde As Decimal
        Public dTrPbrut As Decimal
        Public dTrPliq As Decimal
    End Structure
    ''' <summary>
    ''' Shares the sNtf_cgc, sNtf_mod, sNtf_ser, sNtf_sser, sNtf_nro, sNtf_cfop, sNtf_cfop1 and
    ''' sNtf_trb fields with ntfc. It adds per-product text fields and eight Decimal amounts.
    ''' </summary>
    Public Structure Ntfd
        Public sNtf_cgc As String
        Public sNtf_mod As String
        Public sNtf_ser As String
        Public sNtf_sser As String
        Public sNtf_nro As String
        Public sNtf_cfop As String
        Public sNtf_cfop1 As String
        Public sNtf_prd As String
        Public sNtf_trb As String
        Public sNtf_des As String
        Public sNtf_unva As String
        Public sNtf_stb As String
        Public sNtf_cst As String
        Public sNtf_lote As String
        ''' <summary>
        ''' sNtf_dfab and sNtf_dval are kept as text like the other date-named fields, so an empty
        ''' or malformed value is stored as given.
        ''' </summary>
        Public sNtf_dfab As String
        Public sNtf_dval As String
        Public dNtf_qtd As Decimal
        Public dNtf_vlp As Decimal
        Public dNtf_dsc As Decimal
        Public dNtf_bas As Decimal
        Public dNtf_sub As Decimal
        Public dNtf_ipi As Decimal
        Public dNtf_vlpl As Decimal
        Public dNtf_vlicm As Decimal
    End Structure
    ''' <summary>
    ''' No member has an explicit value, so numbering follows declaration order from 0: Atributo_1
    ''' is 0, Grupo is 2, and Pedidos, the fifty-second member, is 51. Inserting or reordering
    ''' members shifts every later value and breaks anything stored or compared as a number.
    ''' </summary>
    Public Enum Tabelas
        Atributo_1
        Atributo_2
        Grupo
        Acompanhamento_De_Produto
        ''' <summary>
        ''' Some members contain accented letters or odd casing (APresentação_De_Produto,
        ''' Código_Alternativo, Promoção). ToString returns these names exactly as written, so any
        ''' text built from them carries those characters.
        ''' </summary>
        APresentação_De_Produto
        CFOP
        Classificacao
        Cliente
        Endereco
        Icms_Entrada
        Icms_Saida
        Linhas_de_Produtos
        MVA
        Tipos_de_Fabricantes
        Financeiro
        Fabricantes_Fornecedores
        Tipo_Produto
        Produto_Basico
        Produto_Estoque
        Produto_Kit
        Código_Alternativo
        Detalhe_Produto
        Promoção
        Arquivo_Magnetico
        Bancos
        Consulta_Cheque
        Curvas
        Gavetas
        Gerenciador_Tef
        Grupo_Comissao
        Impressoras_Cheques
        Impressoras_Fiscais
        Milha_Premio
        Motivo_Estorno
        Parametros
        Parcela_Crediario
        PBM
        Psicotropico
        Planos_Contas
        Tipo_Livro
        Tipo_Receituario
        Usuarios
        Via_injetavel
        Milhas
        Lote_Vencimento
        Controlado
        CEP
        DadosComissao
        Vendas
        Orcamentos
        Compras
        Pedidos
    End Enum
    ''' <summary>
    ''' Values are explicit and not contiguous, since 4 is skipped between CA = 3 and OU = 5.
    ''' CType(4, Tipo_Pagto) therefore yields an unnamed value, and [Enum].IsDefined returns False
    ''' for it. Reordering members does not change their numbers.
    ''' </summary>
    Public Enum Tipo_Pagto
        DN = 1
        CH = 2
        CA = 3
        OU = 5
        CR = 6
        CT = 7
        NO = 8
        CC = 9
        CN = 10
        RE = 11
    End Enum
    ''' <summary>
    ''' Besides the identifiers it shares with Ntfd, it adds sNtf_ies, sNtf_dat, sNtf_uf and
    ''' sNtf_sit along with seven Decimal amounts, and it has no product fields.
    ''' </summary>
    Public Structure ntfc
        Public sNtf_cgc As String
        Public sNtf_ies As String
        Public sNtf_dat As String
        Public sNtf_uf As String
        Public sNtf_mod As String
        Public sNtf_ser As String
        Public sNtf_sser As String
        Public sNtf_nro As String
        Public sNtf_cfop As String
        Public sNtf_cfop1 As String
        Public sNtf_trb As String
        Public sNtf_sit As String
        Public dNtf_vlt As Decimal
        Public dNtf_bas As Decimal
        Public dNtf_icm As Decimal
        Public dNtf_ise As Decimal
        Public dNtf_out As Decimal
        Public dNtf_bsb As Decimal
        Public dNtf_sub As Decimal
    End Structure
    ''' <summary>
    ''' Field names are upper case after the type prefix letter. The date-named fields,
    ''' sDTA_EMISSAO, sDTA_HRA_NOTA, sDTA_VENCIMENTO and sDTA_ULT_ALTERACAO, are again held as text.
    ''' </summary>
    Public Structure TB_NOTA
        'TB_NOTA
        Public sCOD_LOJA As String
        Public sCOD_RELACIONA As String
        Public sCOD_FRETE As String
        Public sCOD_MAQ As String
        Public sDSC_ADICIONAL As String
        Public sDSC_BAIRRO As String
        Public sDSC_COMPLEMENTO_TRANS As String
        Public sDSC_ENDERECO_TRANS As String
        Public sDSC_FANTASIA_TRANS As String
        Public sDSC_INSCRICAO_TRANS As String
        Public sDSC_MARCA_TRANS As String
        Public sDSC_MUNICIPIO_TRANS As String
        Public sDTA_EMISSAO As String
        Public sDTA_HRA_NOTA As String
        Public sDTA_VENCIMENTO As String
        Public sFLAG_SITUACAO As String
        Public sFLAG_RELACIONA As String
        Public sKEY_ELETRONICA As String
        Public sKEY_VALIDACAO As String
        Public sNRO_CEP As String
        Public sNRO_CFOP As String
        Public sNRO_CNPJ As String
        Public sNRO_CNPJ_TRANS As String
        Public sNRO_FONE_TRANS As String
        Public sNRO_MODELO As String
        Public sNRO_NOTA As String
        Public sNRO_SERIE As String
        Public sNRO_SSERIE As String
        Public sNRO_TRANS As String
        Public sPLC_VEICULO As String
        Public sUF_NOTA As String
        Public sUF_TRANS As String
        Public sUF_ENDERECO As String
        Public sCOD_USUARIO_SISTEMA As String
        Public sDTA_ULT_ALTERACAO As String
        ''' <summary>
        ''' These four Integer fields cannot hold fractions. iIDE_PEDIDO and iIDE_NOTA start at 0 in
        ''' a new instance, so 0 cannot be told apart from a value that was never set.
        ''' </summary>
        Public iNRO_PERIODO As Integer
        Public iQTA_PARCELA As Integer
        Public iIDE_PEDIDO As Integer
        Public iIDE_NOTA As Integer
        Public dQTA_PRODUTO As Decimal 'quantidade de produtos diferentes
        Public dQTA_ITENS As Decimal 'quantidade de itens de entrada
        'quantidades
        Public dQTA_TRANS As Decimal
        Public dQTA_PESO_LIQUIDO As Decimal
        Public dQTA_PESO_BRUTO As Decimal
        'valores totais
        Public dVLR_BASE As Decimal
        Public dVLR_BASE_RETIDA As Decimal
        Public dVLR_BRUTO As Decimal
        Public dVLR_DESCONTO As Decimal
        Public dVLR_DESPESAS As Decimal
        Public dVLR_FRETE As Decimal
        Public dVLR_FRETE_TRANS As Decimal
        Public dVLR_LIQUIDO As Decimal
        Public dVLR_ICMS As Decimal
        Public dVLR_ISENTO As Decimal
        ''' <summary>
        ''' dVLR_NOTA is an independent field next to dVLR_BRUTO, dVLR_LIQUIDO and the tax and
        ''' charge totals. Nothing in the structure computes or checks one of them from the others.
        ''' </summary>
        Public dVLR_NOTA As Decimal
        Public dVLR_OUTROS As Decimal
        Public dVLR_PARCELA As Decimal
        Public dVLR_REPASSE As Decimal
        Public dVLR_SUBSTITUICAO As Decimal
        Public dVLR_SEGU As Decimal
        Public dVLR_SUBSTITUIDO As Decimal
        Public dVLR_DESCONTO_GERAL As Decimal
        Public dVLR_IPI As Decimal
    End Structure
    ''' <summary>
    ''' The largest record here, with forty-three String, two Integer and twenty-seven Decimal
    ''' fields. Passing it ByVal copies all seventy-two, and changes made to the copy do not reach
    ''' the caller.
    ''' </summary>
    Public Structure TB_ITENS_MOVIMENTACAO
        'tabela itens_movimentacao
        Public sCOD_LOJA As String
        Public sCOD_PRODUTO As String
        Public sCOD_EAN As String
        Public sNRO_MOVIMENTACAO As String
        Public sFLG_MOVIMENTACAO As String
        Public sDTA_MOVIMENTACAO As String
        Public sDSC_PRODUTO As String
        Public sCOD_VENDEDOR As String
        Public sNRO_CRM As String
        Public sCOD_OCORRENCIA_ESTOQUE As String
        Public sFLG_PREMIO As String
        Public sSTS_ITEM_MOVIMENTACAO As String
        Public sDTA_DURACAO As String
        Public sIDE_MAQUINA As String
        Public sDSC_CLASSIFICACAO As String
        Public sNRO_CFOP As String
        Public sCOD_TRIBUTACAO As String
        Public sCOD_UNIDADE As String
        Public sCOD_SITUACAO As String
        Public sCOD_MVA As String
        Public sNRO_CGCPF As String
        Public sCOD_ORIGEM As String
        Public sFLG_CGCPF As String
        Public sDSC_OPERACAO As String
        Public sCOD_PIS As String
        Public sFLG_PIS As String
        Public sCOD_COFINS As String
        Public sFLG_COFINS As String
        Public sFLG_OPERACAO As String
        Public sFLG_PRIMEIRO As String
        Public sFLG_CONTROLE As String
        Public sNRO_LOTE As String
        Public sDTA_ULT_ALTERACAO As String
        Public sDTA_VERSAO As String
        Public sCOD_ADMINISTRADOR As String
        Public sFLG_KIT As String
        Public sCURVA_ABCQ As String
        Public sCURVA_ABCV As String
        Public sCURVA_RANKQ As String
        Public sCURVA_RANKV As String
        Public sCOD_ENDERECO As String
        Public sCOD_LINHA_PRODUTO As String
        Public sCOD_PROMOCAO As String
        Public iIDE_SEQFIS As Integer
        Public iDIA_DURACAO As Integer
        ''' <summary>
        ''' Three discount percentages sit beside three discount amounts, a cash discount and a
        ''' total discount. None of these is derived from the others inside the structure.
        ''' </summary>
        Public dPER_DESC_1 As Decimal
        Public dPER_DESC_2 As Decimal
        Public dPER_DESC_3 As Decimal
        Public dVLR_DESC_1 As Decimal
        Public dVLR_DESC_2 As Decimal
        Public dVLR_DESC_3 As Decimal
        Public dVLR_DESC_CAIXA As Decimal
        Public dVLR_DESC_TOTAL As Decimal
        Public dVLR_ITEM As Decimal
        Public dVLR_LIQUIDO As Decimal
        Public dQTD_ESTOQUE As Decimal
        Public dQTD_ESTOQUE_ANTERIOR As Decimal
        Public dVLR_PMU As Decimal
        Public dVLR_COMPRA As Decimal
        Public dQTD_EMBALAGEM As Decimal
        Public dPER_TRIBUTACAO As Decimal
        Public dPER_SITUACAO As Decimal
        Public dVLR_ICMS As Decimal
        Public dVLR_MVA As Decimal
        Public dQTD_ATENDIDO As Decimal
        Public dQTD_PEDIDO As Decimal
        Public dQTD_RECEBIDO As Decimal
        Public dVLR_BASE As Decimal
        Public dVLR_SUBSTITUICAO As Decimal
        Public dVLR_IPI As Decimal
        Public dVLR_TROCA As Decimal
        Public dPER_MARGEM As Decimal
    End Structure
    ''' <summary>
    ''' Delegate types declare call shapes only, and a target method must match the parameter list
    ''' in order, type and passing mode. sFuncao has no modifier and so is ByVal.
    ''' </summary>
    Public Delegate Sub dlParar(ByVal bParar As Boolean, sFuncao As String)
    ''' <summary>
    ''' drResul is ByRef, so the invoked method can set a DialogResult that the caller reads after
    ''' the call returns. Every other delegate here only passes values in.
    ''' </summary>
    Public Delegate Sub Msg(ByVal sMsg As String, ByRef drResul As DialogResult)
    ''' <summary>
    ''' Takes a message and a title, both strings. MsgErr below differs only in its second
    ''' parameter, a Boolean, so the two cannot be swapped.
    ''' </summary>
    Public Delegate Sub MsgErro(ByVal sMsg As String, ByVal sTitulo As String)
    Public Delegate Sub MsgErr(ByVal sMsg As String, ByVal bDesc As Boolean)
    ''' <summary>
    ''' The only delegate that returns a value, and any parameterless method returning String fits
    ''' it.
    ''' </summary>
    Public Delegate Function GetMsg() As String
    ''' <summary>
    ''' Carries a table name with a total and a current count. For example, item 50 of 200 passes
    ''' (200, 50), and the signature does not enforce that iAtual stays at or below iTotal.
    ''' </summary>
    Public Delegate Sub MosTab(ByVal sTabela As String, ByVal iTotal As Integer, ByVal iAtual As Integer)
    ''' <summary>
    ''' Takes no arguments and returns nothing, so any parameterless Sub matches it.
    ''' </summary>
    Public Delegate Sub HabBnt()
End Class
