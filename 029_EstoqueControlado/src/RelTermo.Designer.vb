<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelTermo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rpvTermo = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvTermo
        '
        Me.rpvTermo.AutoSize = True
        Me.rpvTermo.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.RelatTermo.rdlc"
        Me.rpvTermo.Location = New System.Drawing.Point(-3, -2)
        Me.rpvTermo.Name = "rpvTermo"
        Me.rpvTermo.Size = New System.Drawing.Size(1008, 688)
        Me.rpvTermo.TabIndex = 0
        '
        'RelatTermo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1004, 682)
        Me.Controls.Add(Me.rpvTermo)
        Me.Name = "RelatTermo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Termo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rpvTermo As Microsoft.Reporting.WinForms.ReportViewer
End Class
