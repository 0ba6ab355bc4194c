<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRelatControlados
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
        Me.rpvControlados = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvControlados
        '
        Me.rpvControlados.LocalReport.ReportEmbeddedResource = "FormControl001.RelatControlado.rdlc"
        Me.rpvControlados.Location = New System.Drawing.Point(1, 1)
        Me.rpvControlados.Name = "rpvControlados"
        Me.rpvControlados.Size = New System.Drawing.Size(984, 562)
        Me.rpvControlados.TabIndex = 0
        '
        'FormRelatControlados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 562)
        Me.Controls.Add(Me.rpvControlados)
        Me.KeyPreview = True
        Me.Name = "FormRelatControlados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Relatorio Controlados"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rpvControlados As Microsoft.Reporting.WinForms.ReportViewer
End Class
