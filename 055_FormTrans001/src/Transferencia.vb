''' <summary>
''' Opens the transfer between stores (menu Compras → Transferência): the stores taking part are
''' picked, then the product selection for transfers (stock days and days without sales); its filter
''' becomes the screen's query, which the screen runs once per store.
''' </summary>
Public Class Transferencia

    Public Sub Inicializa(ByVal oTela As IWin32Window)
        Dim oLoja As New Almevik.FormLoja
        Dim oSel As New Sel001.FrmSel001 With {.sTipo = "T"}
        Dim oForm As New FormTrans001

        oLoja.ShowDialog(oTela)
        If oLoja.bSair Then Exit Sub
        oSel.ShowDialog(oTela)
        If oSel.Sair Then Exit Sub

        oForm._arrCodLoja = oLoja.arrCodLojas
        oForm._arrDscLoja = oLoja.arrDscLojas
        oForm._sNroDia = CStr(oSel.oSelecionado.dDias)
        oForm._sNroDiasVda = CStr(oSel.oSelecionado.iDiasNVda)
        oForm._sSelecao = FormPrm001.CommandPromocao.StringPromo(oSel.oSelecionado)
        oForm.ShowDialog(oTela)
    End Sub

End Class
