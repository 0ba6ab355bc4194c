''' <summary>
''' Small borderless notice shown while a long task runs; the caller sets lblMSG.Text, shows it and
''' closes it through Auxiliar.FechaShow.
''' </summary>
Public Class FrmShowAlert
    Inherits System.Windows.Forms.Form

    Public WithEvents lblMSG As System.Windows.Forms.Label

    Public Sub New()
        Me.lblMSG = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.lblMSG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMSG.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblMSG.Name = "lblMSG"
        Me.lblMSG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ClientSize = New System.Drawing.Size(380, 70)
        Me.Controls.Add(Me.lblMSG)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.Name = "FrmShowAlert"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>Set when Escape is pressed on the notice; the task's owner reads it to stop the task.</summary>
    Public _bEsc As Boolean

    Private Sub FrmShowAlert_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then _bEsc = True
    End Sub

End Class
