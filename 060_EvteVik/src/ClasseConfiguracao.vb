''' <summary>
''' The settings screen's names for the FLG_TIPO of TB_CONFIGURACAO, numbered as
''' Almevik.ProPublicas.ConfiguracaoEnum numbers the same settings where the other parts read them.
''' </summary>
Public Class ClasseConfiguracao

    Public Enum TipoCampo
        ' The default folder (section Diretorio) and the commission tables
        TpC = 8
        TpN = 9
    End Enum

End Class

''' <summary>The groups of settings the settings screen reads, by FLG_TIPO.</summary>
Public Enum eConf_Valor
    Loja = 1
    Terminais = 2
    Cliente = 5
    ObdaLin = 6
    ValneVik = 7
End Enum

Namespace RalraRo

    Public Class Constantes

        ''' <summary>The settings screen writes back under these the groups eConf_Valor reads.</summary>
        Public Enum FLG_TIPO_CAMPO
            TEXTO = eConf_Valor.Loja
            LISTA = eConf_Valor.Terminais
            OUTROS = eConf_Valor.ValneVik
        End Enum

    End Class

End Namespace

''' <summary>
''' The stock menu's function codes for Permissao.Autoriza_Modulo_Funcao: the stock module's own
''' code (303, as the main menu checks it) and its functions in the 38x range, where the
''' maintenance menu checks 381 for the same adjustment screen.
''' </summary>
Public Enum ModFun
    eEstoque = 303
    eInventario = 380
    eAcertaDelete = 381
    eImprime = 382
    eMANUTENCAO = 383
    eMovimentacao = 384
    eEntrada = 385
    eSAIDA = 386
    eTransferencia = 387
    eControlados = 388
End Enum
