' Declares types shared across the program inside a partial module, so they can be used
' unqualified wherever the module is in scope: an enumeration of client codes, a set of numeric
' return codes, a report entry and a sale record. It holds no behaviour and only fixes the shapes
' and numeric values that other code reads and stores.
Imports Auxiliares.Auxiliar

Partial Public Module Publicas
#Region "Ambiente"

    ''' <summary>
    ''' No member has an explicit value, so each one equals its position counting from zero. For
    ''' example, tp000_000 is 0, tp000_001 is 1 and the last member, tp999_999, is 163. Inserting or
    ''' reordering a member shifts every value after it, which changes the meaning of any stored or
    ''' compared integer.
    ''' </summary>
    Public Enum clienteEnum
        tp000_000
        tp000_001
        tp000_002
        tp000_003
        tp001_000
        tp002_000
        tp002_001
        tp003_000
        tp003_001
        tp003_002
        tp003_003
        tp004_000
        tp004_001
        tp004_002
        tp004_003
        tp004_004
        tp004_005
        tp004_006
        tp004_007
        tp005_000
        tp005_001
        tp006_000
        tp006_001
        tp007_000
        tp007_001
        tp007_002
        tp007_003
        tp007_004
        tp007_005
        tp007_006
        tp007_007
        tp007_008
        tp009_000
        tp010_000
        tp011_000
        tp011_001
        tp011_002
        tp011_003
        tp015_000
        tp020_000
        tp025_000
        tp026_000
        tp027_000
        tp028_000
        tp030_000
        tp031_000
        tp032_000
        tp033_000
        ''' <summary>
        ''' This member is out of name order, so its value is 48, between tp033_000 (47) and
        ''' tp040_000 (49).
        ''' </summary>
        tp099_999
        tp040_000
        tp300_000
        tp300_001
        tp300_002
        tp300_003
        tp300_004
        tp300_005
        tp300_006
        tp300_007
        tp300_008
        tp300_009
        tp300_010
        tp300_011
        tp300_012
        tp300_013
        tp300_014
        tp300_015
        tp300_016
        tp300_999
        tp500_001
        tp500_002
        tp500_003
        tp500_004
        tp500_005
        tp500_006
        tp500_007
        tp500_008
        tp500_009
        tp500_010
        tp500_011
        tp500_012
        tp500_013
        tp500_014
        tp500_015
        tp500_016
        tp500_017
        tp500_018
        tp500_019
        tp500_020
        tp500_021
        tp500_022
        tp500_023
        tp500_024
        tp500_025
        tp500_026
        tp500_027
        tp500_028
        tp500_029
        tp500_030
        tp500_031
        tp500_032
        tp500_033
        tp500_034
        tp500_035
        tp500_036
        tp500_037
        tp500_038
        tp500_039
        tp500_040
        tp500_041
        tp500_042
        tp500_043
        tp500_044
        tp500_045
        tp500_046
        tp500_047
        tp500_048
        tp500_049
        tp500_050
        tp500_051
        tp600_001
        tp600_002
        tp600_003
        tp600_004
        tp600_005
        tp600_006
        tp600_007
        tp600_008
        tp600_009
        tp600_010
        tp600_011
        tp600_012
        tp600_013
        tp600_014
        tp600_015
        tp600_016
        tp600_017
        tp600_018
        tp600_019
        tp600_020
        tp600_021
        tp600_022
        tp600_023
        tp600_024
        tp600_025
        tp600_026
        tp700_001
        tp700_002
        tp700_003
        tp700_004
        tp700_005
        tp700_006
        tp700_007
        tp800_001
        tp800_002
        tp800_003
        tp800_004
        tp800_005
        tp800_007
        tp800_008
        tp800_011
        tp800_012
        tp900_001
        tp900_002
        tp999_999
    End Enum
#End Region

#Region "Funcoes"
    ''' <summary>
    ''' The values are explicit, so reordering the members is harmless. Values 5 through 899 are
    ''' unused, and codes from 900 up form a separate block.
    ''' </summary>
    Public Enum retEnum
        retOk = 0
        retNOk = 1
        retSai = 2
        retPrz = 3
        retLim = 4
        retFncInexistente = 900
        retSqlDesconect = 905
        retErrodoSistema = 999
    End Enum
#End Region

#Region "Relatorios"
    ''' <summary>
    ''' As a structure, reading an entry from a List(Of tRelatorio) yields a copy, so setting
    ''' bMarcado on it leaves the stored entry unchanged until it is written back.
    ''' </summary>
    Public Structure tRelatorio
        Public sNome As String
        Public sCodigo As String
        Public sOrdem As String
        ' Informa se o Relatorio foi marcado como a ser emitido.
        Public bMarcado As Boolean
    End Structure
#End Region

#Region "Venda"
    ''' <summary>
    ''' Codes, dates and amounts are all held as String, so callers must parse them before doing
    ''' arithmetic or comparisons. A copy of this structure shares the three List references, and
    ''' each list is Nothing until it is assigned.
    ''' </summary>
    Public Structure Venda
        Public sCodConsumidor As String
        Public sCodDependente As String
        Public sCodDepDep As String
        Public sCodCliente As String
        Public sCodCaixa As String
        Public sNroVenda As String
        Public sDtaHraVenda As String
        Public sCodLoja As String
        Public sVlrVendaLiquido As String
        Public sVlrVendaBruto As String
        Public sVlrVendaPrz As String
        Public sFlagComissao As String
        Public sCoo As String
        Public sCcf As String
        Public sStatusVenda As String
        Public sPerctFatura As String
        Public sUser As String
        Public codTipoConsumidor As tipoClienteEnum
        Public Itens As List(Of ItemVenda)
        Public Pagamentos As List(Of Pagamento)
        Public Parcelas As List(Of Parcela)
    End Structure
#End Region

End Module
