<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSaldo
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

    'OBSERAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rpvSaldo = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rpvSaldo
        '
        Me.rpvSaldo.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.RelatSaldo.rdlc"
        Me.rpvSaldo.Location = New System.Drawing.Point(-2, -2)
        Me.rpvSaldo.Name = "rpvSaldo"
        Me.rpvSaldo.Size = New System.Drawing.Size(995, 522)
        Me.rpvSaldo.TabIndex = 0
        '
        'FormSaldo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(992, 522)
        Me.Controls.Add(Me.rpvSaldo)
        Me.Name = "FormSaldo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Saldo"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rpvSaldo As Microsoft.Reporting.WinForms.ReportViewer
End Class
