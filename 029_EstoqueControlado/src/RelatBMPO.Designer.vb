<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelatBMPO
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
        Me.rpvBMPO = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvBMPO
        '
        Me.rpvBMPO.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.RelatBMPO.rdlc"
        Me.rpvBMPO.Location = New System.Drawing.Point(-4, -2)
        Me.rpvBMPO.Name = "rpvBMPO"
        Me.rpvBMPO.Size = New System.Drawing.Size(1032, 684)
        Me.rpvBMPO.TabIndex = 0
        '
        'RelatBMPO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1026, 682)
        Me.Controls.Add(Me.rpvBMPO)
        Me.Name = "RelatBMPO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BMPO - Aquisições"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rpvBMPO As Microsoft.Reporting.WinForms.ReportViewer
End Class
