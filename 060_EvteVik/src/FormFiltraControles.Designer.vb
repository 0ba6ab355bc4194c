<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFiltraControles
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
        Me.LabelPesquisa = New System.Windows.Forms.Label()
        Me.TextBoxPesquisa = New System.Windows.Forms.TextBox()
        Me.TreeViewFiltro = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'LabelPesquisa
        '
        Me.LabelPesquisa.AutoSize = True
        Me.LabelPesquisa.Location = New System.Drawing.Point(5, 11)
        Me.LabelPesquisa.Name = "LabelPesquisa"
        Me.LabelPesquisa.Size = New System.Drawing.Size(50, 13)
        Me.LabelPesquisa.TabIndex = 0
        Me.LabelPesquisa.Text = "Pesquisa"
        '
        'TextBoxPesquisa
        '
        Me.TextBoxPesquisa.Location = New System.Drawing.Point(63, 8)
        Me.TextBoxPesquisa.Name = "TextBoxPesquisa"
        Me.TextBoxPesquisa.Size = New System.Drawing.Size(209, 20)
        Me.TextBoxPesquisa.TabIndex = 1
        '
        'TreeViewFiltro
        '
        Me.TreeViewFiltro.Location = New System.Drawing.Point(8, 34)
        Me.TreeViewFiltro.Name = "TreeViewFiltro"
        Me.TreeViewFiltro.Size = New System.Drawing.Size(264, 215)
        Me.TreeViewFiltro.TabIndex = 2
        '
        'FormFiltraControles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.TreeViewFiltro)
        Me.Controls.Add(Me.TextBoxPesquisa)
        Me.Controls.Add(Me.LabelPesquisa)
        Me.Name = "FormFiltraControles"
        Me.Text = "FormFiltraControles"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelPesquisa As System.Windows.Forms.Label
    Friend WithEvents TextBoxPesquisa As System.Windows.Forms.TextBox
    Friend WithEvents TreeViewFiltro As System.Windows.Forms.TreeView
End Class
