<System.Drawing.ToolboxBitmap(GetType(resfinder), "TextBoxNumeric.bmp"),
System.ComponentModel.ToolboxItemFilter("System.Windows.Forms", System.ComponentModel.ToolboxItemFilterType.Require),
System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust"),
System.ComponentModel.ProvideProperty("TEdit", GetType(System.Windows.Forms.Control)),
System.ComponentModel.DesignTimeVisible(True)>
Partial Public Class TEdit
    Inherits System.Windows.Forms.TextBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
End Class
