<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowser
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
        Me.SelecaoDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.SelecaoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SelecaoDataGridView
        '
        Me.SelecaoDataGridView.AllowUserToAddRows = False
        Me.SelecaoDataGridView.AllowUserToDeleteRows = False
        Me.SelecaoDataGridView.AllowUserToResizeColumns = False
        Me.SelecaoDataGridView.AllowUserToResizeRows = False
        Me.SelecaoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.SelecaoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SelecaoDataGridView.ColumnHeadersVisible = False
        Me.SelecaoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.SelecaoDataGridView.Location = New System.Drawing.Point(2, 1)
        Me.SelecaoDataGridView.MultiSelect = False
        Me.SelecaoDataGridView.Name = "SelecaoDataGridView"
        Me.SelecaoDataGridView.RowHeadersVisible = False
        Me.SelecaoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SelecaoDataGridView.Size = New System.Drawing.Size(362, 383)
        Me.SelecaoDataGridView.TabIndex = 0
        '
        'FormBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 384)
        Me.ControlBox = False
        Me.Controls.Add(Me.SelecaoDataGridView)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximumSize = New System.Drawing.Size(381, 422)
        Me.MinimumSize = New System.Drawing.Size(381, 422)
        Me.Name = "FormBrowser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selecionar CFOP"
        CType(Me.SelecaoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SelecaoDataGridView As System.Windows.Forms.DataGridView
End Class
