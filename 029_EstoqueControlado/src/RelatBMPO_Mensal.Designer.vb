<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelatBMPO_Mensal
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rpvBMPOMensal = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvBMPOMensal
        '
        Me.rpvBMPOMensal.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.RelatBMPO_Mensal.rdlc"
        Me.rpvBMPOMensal.Location = New System.Drawing.Point(-1, 0)
        Me.rpvBMPOMensal.Name = "rpvBMPOMensal"
        Me.rpvBMPOMensal.Size = New System.Drawing.Size(1041, 681)
        Me.rpvBMPOMensal.TabIndex = 0
        '
        'RelatBMPO_Mensal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1040, 682)
        Me.Controls.Add(Me.rpvBMPOMensal)
        Me.Name = "RelatBMPO_Mensal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BMPO - Mensal"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rpvBMPOMensal As Microsoft.Reporting.WinForms.ReportViewer
End Class
