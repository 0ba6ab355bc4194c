''' <summary>
''' Opens the automatic purchase order (menu Compras → Pedido): the stores taking part are picked
''' (multi-store), then the product selection for purchases; its filter becomes the screen's query,
''' which the screen runs for each store.
''' </summary>
Public Class Automatica

    Public Sub Inicializa(ByVal oTela As IWin32Window)
        Dim oLoja As New Almevik.FormLoja
        Dim oSel As New Sel001.FrmSel001 With {.sTipo = "C"}
        Dim oForm As New FormCpa002

        If Almevik.ProPublicas.bMultiloja Then
            oLoja.ShowDialog(oTela)
            If oLoja.bSair Then Exit Sub
            oForm._arrCodLoja = oLoja.arrCodLojas
            oForm._arrDscLoja = oLoja.arrDscLojas
        End If
        oSel.ShowDialog(oTela)
        If oSel.Sair Then Exit Sub

        oForm._bNada = oSel.bNada
        oForm._sSelecao = CommandAutomatico.StringCompraAut(oSel.oSelecionado, oForm._bFalta)
        oForm.ShowDialog(oTela)
    End Sub

End Class
