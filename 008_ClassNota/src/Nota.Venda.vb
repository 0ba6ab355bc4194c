Imports System.IO

Partial Public Class Nota

    ''' <summary>
    ''' The NF-e totals of a sale before it is issued (the checkout, 004, shows its vNF and freight and
    ''' the note's issue reads them back): products at unit price, less the line discounts (dDesc1 and
    ''' dDesc3 per unit, as MontaProdutosNFeExt counts them) and the cash discount, plus the quote's
    ''' freight and the expenses spread over the products. The customer and dependant rows are the
    ''' note's addressee, which the totals do not use.
    ''' </summary>
    Public Shared Sub InfoNFeXML(wTela As IWin32Window, strOrcamento As Almevik.ClassEstrutura.TB_ORCAMENTOS, strProdutos As List(Of NotaProduto),
                                 dDescCaixa As Decimal, drCliente As DataRow, drDependente As DataRow)
        oXMLVenda = New Invoicy.Envio With {.total = New Invoicy.EnvioTotal With {.ICMStot = New Invoicy.EnvioTotalICMStot}}
        With oXMLVenda.total.ICMStot
            For Each oProduto As NotaProduto In If(strProdutos, New List(Of NotaProduto))
                .vProd_ttlnfe += Math.Round(oProduto.dQtde * oProduto.dVlrUnit, 2)
                .vDesc_ttlnfe += Math.Round(oProduto.dQtde * (oProduto.dDesc1 + oProduto.dDesc3), 2)
                .vOutro += oProduto.dDespesas
            Next
            .vDesc_ttlnfe += dDescCaixa
            .vFrete_ttlnfe = strOrcamento.dVLR_FRETE
            .vNF = .vProd_ttlnfe + .vFrete_ttlnfe + .vOutro - .vDesc_ttlnfe
        End With
    End Sub

    ''' <summary>
    ''' Adds to lstArquivos the issued NF-e's XML and DANFE that exist (key-nfeProc.xml and key.pdf in
    ''' the folder of the NF-e settings, as FormReimprimirNFe finds them), for the sale's e-mail.
    ''' </summary>
    Public Shared Sub GetFilesNFe(wTela As IWin32Window, ByRef lstArquivos As List(Of String), strDadosNota As DadosNota, tpConexao As Auxiliares.Auxiliar.TipoConexao)
        If String.IsNullOrEmpty(strDadosNota.sChave) Then Exit Sub
        Dim strCfg As New WSCfg
        DefaultDadosWS(strCfg)
        BuscarDadosWS(wTela, strCfg, _sSecaoCfg, tpConexao, "R")
        If lstArquivos Is Nothing Then lstArquivos = New List(Of String)
        For Each sArquivo As String In {strDadosNota.sChave.Trim & "-nfeProc.xml", strDadosNota.sChave.Trim & ".pdf"}
            sArquivo = Path.Combine(strCfg.sPathXMLPDF, sArquivo)
            If File.Exists(sArquivo) Then lstArquivos.Add(sArquivo)
        Next
    End Sub

End Class
