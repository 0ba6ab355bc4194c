<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelatNotificao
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
        Me.rpvNotificacoes = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvNotificacoes
        '
        Me.rpvNotificacoes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rpvNotificacoes.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.RelatNotificao.rdlc"
        Me.rpvNotificacoes.Location = New System.Drawing.Point(-1, -2)
        Me.rpvNotificacoes.Name = "rpvNotificacoes"
        Me.rpvNotificacoes.Size = New System.Drawing.Size(1014, 684)
        Me.rpvNotificacoes.TabIndex = 0
        '
        'RelatNotificao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1014, 682)
        Me.Controls.Add(Me.rpvNotificacoes)
        Me.Name = "RelatNotificao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatório Notificação"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rpvNotificacoes As Microsoft.Reporting.WinForms.ReportViewer
End Class
