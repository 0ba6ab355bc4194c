''' <summary>
''' The records the Publicas files hand around and that no file declares, with the members they use.
''' </summary>
Partial Public Module Publicas

    ''' <summary>
    ''' A row of TB_TITULO_FINANCEIRO as ComandoTxt.Inserir_Titulo writes it. Each member holds the
    ''' value as given, or Nothing/DBNull for NULL, so a copy keeps the record as it was.
    ''' </summary>
    Public Structure Titulo
        Public nroTitulo As Object
        Public NroTituloGerado As Object
        Public codCliente As Object
        Public CodConsumidor As Object
        Public codCaixa As Object
        Public codEstTit As Object
        Public codLojaGeracao As Object
        Public dtaGeracao As Object
        Public dtaVenc As Object
        Public dtavencconta As Object
        Public dtaPgt As Object
        Public valorTotal As Object
        Public valorPgt As Object
        Public valorEncargo As Object
        Public ValorAcrescimo As Object
        Public ValorDesconto As Object
        Public ValorJuros As Object
        Public flagAtualizado As Object
        Public flagCta As Object
        Public Statustitulo As Object
        Public observacao As Object
        Public nroParcAtu As Object
    End Structure

    ''' <summary>A title with the sales it pays, as GravaTxtVdaTitulo writes them.</summary>
    Public Structure VdaTitulo
        Public sNroTitulo As String
        Public sDtaGeracaoTitulo As String
        Public NVda As List(Of Venda)
    End Structure

    ''' <summary>The store's names that head the PRA reports; a report leaves its heading out while sFantasia is Nothing.</summary>
    Public Structure StructureLoja
        Public sFantasia As String
        Public sPriTitle As String
        Public sQVerDt As String
    End Structure

    ''' <summary>The columns of the PRA102 (totalled debts) report that FormColunas turns on.</summary>
    Public Structure DebitoTotalizado
        Public bCodigo As Boolean
        Public bNome As Boolean
        Public bValor As Boolean
        Public bDesconto As Boolean
        Public bApagar As Boolean
        Public bSaldo As Boolean
        Public bLimite As Boolean
    End Structure

    ''' <summary>
    ''' A field of a layout.ini section as GeraTxtLayout reads it: name, fixed content, position,
    ''' size, zero filling, decimal separator, date format, and the body's total and dependent marks.
    ''' </summary>
    Public Structure Cabecalho
        Public ds_campo As String
        Public ds_Conteudo As String
        Public id_inicio As String
        Public id_tamanho As String
        Public id_zeros As String
        Public id_decimal As String
        Public tp_Formato As String
        Public tp_Totaliza As String
        Public tp_Dependente As String
    End Structure

    ''' <summary>A customer note of TB_CLI_OBS; no file reads its members.</summary>
    Public Class TTB_CLI_OBS
    End Class

    ''' <summary>The items, payments and instalments of a Venda; no file reads their members.</summary>
    Public Class ItemVenda
    End Class

    Public Class Pagamento
    End Class

    Public Class Parcela
    End Class

End Module
