''' <summary>The PAF screens other parts open: the fiscal menu and the ECF data of a terminal.</summary>
Public Class Tela

    ''' <summary>
    ''' Opens the fiscal menu. A blank terminal lets the menu take it from online.ini or ask for it.
    ''' </summary>
    Public Shared Sub MenuFiscal(ByVal oTela As IWin32Window, Optional ByVal sTerminal As String = "", Optional ByVal sDscTerminal As String = "")
        Using oForm As New FormMenuFiscal
            oForm._sNroTerminal = ("" & sTerminal).Trim
            oForm._sDscTerminal = ("" & sDscTerminal).Trim
            oForm.ShowDialog(oTela)
        End Using
    End Sub

    ''' <summary>Opens the ECF data screen (ConfigMenu) of a terminal; sTipo is its fiscal printer code.</summary>
    Public Shared Sub Config(ByVal oTela As IWin32Window, ByVal bMaster As Boolean, ByVal sTipo As String, ByVal sTerminal As String, ByVal sDscTerminal As String)
        Using oForm As New ConfigMenu
            oForm._bMaster = bMaster
            oForm._sTipo = sTipo
            oForm._sNroTerminal = sTerminal
            oForm._sDscTerminal = sDscTerminal
            oForm.ShowDialog(oTela)
        End Using
    End Sub

End Class
