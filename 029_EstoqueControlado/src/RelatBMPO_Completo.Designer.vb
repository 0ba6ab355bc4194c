<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelatBMPO_Completo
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
        Me.rpvBMPOCplt = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvBMPOCplt
        '
        Me.rpvBMPOCplt.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.RelatBMPOCplt.rdlc"
        Me.rpvBMPOCplt.Location = New System.Drawing.Point(-1, -1)
        Me.rpvBMPOCplt.Name = "rpvBMPOCplt"
        Me.rpvBMPOCplt.Size = New System.Drawing.Size(1035, 684)
        Me.rpvBMPOCplt.TabIndex = 1
        '
        'RelatBMPO_Completo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1034, 682)
        Me.Controls.Add(Me.rpvBMPOCplt)
        Me.Name = "RelatBMPO_Completo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BMPO - Completo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rpvBMPOCplt As Microsoft.Reporting.WinForms.ReportViewer
End Class
