''' <summary>
''' The point of sale's entry, as 059's FormCaixa opens it: _sTipo "A" opens the counter sale and
''' quote (FormAtendimento); "C" opens the till's cash position for the logged-in user
''' (_drUsuario), whose terminal and cashier row then open the checkout (FormCheckOut) with the
''' user's total permission (_bTotal) and manual mode (_bManual), unless the cash position refused
''' the checkout (_bFaturamento cleared: the billing date differs from the server's) or left the till
''' neither open nor in use (a closing), as the checkout's own F5 does.
''' </summary>
Public Class Inicio
    Public _sTipo As String
    Public _drUsuario As DataRow
    Public _bTotal As Boolean
    Public _bManual As Boolean

    Public Sub AbreTela(ByVal oTela As IWin32Window)
        If _sTipo = "C" Then
            Dim oPosicao As New FormPosicaoPix With {._drUsuario = _drUsuario, ._sCaixa = CStr(_drUsuario("COD_USUARIO_SISTEMA")), ._bManual = _bManual, ._bFaturamento = True}
            oPosicao.ShowDialog(oTela)
            If oPosicao._drCaixa Is Nothing OrElse Not oPosicao._bFaturamento OrElse Not {"A", "U"}.Contains(oPosicao._drCaixa("STS_CAIXA").ToString) Then Return
            Dim oCheckOut As New FormCheckOut With {._drCaixa = oPosicao._drCaixa, ._drVendedor = _drUsuario, ._bTotal = _bTotal, ._bManual = _bManual}
            oCheckOut.ShowDialog(oTela)
        Else
            Dim oAtendimento As New FormAtendimento With {._sTipo = _sTipo}
            oAtendimento.ShowDialog(oTela)
        End If
    End Sub
End Class
