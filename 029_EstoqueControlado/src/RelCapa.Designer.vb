<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelCapa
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
        Me.rpvCapa = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvCapa
        '
        Me.rpvCapa.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.RelatCapa.rdlc"
        Me.rpvCapa.Location = New System.Drawing.Point(-1, 1)
        Me.rpvCapa.Name = "rpvCapa"
        Me.rpvCapa.Size = New System.Drawing.Size(1008, 688)
        Me.rpvCapa.TabIndex = 0
        '
        'RelatCapa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1004, 682)
        Me.Controls.Add(Me.rpvCapa)
        Me.Name = "RelatCapa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Capa"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rpvCapa As Microsoft.Reporting.WinForms.ReportViewer
End Class
