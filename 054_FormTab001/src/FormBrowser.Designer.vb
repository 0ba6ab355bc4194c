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
        Me.BrowserDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.BrowserDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BrowserDataGridView
        '
        Me.BrowserDataGridView.AllowUserToAddRows = False
        Me.BrowserDataGridView.AllowUserToDeleteRows = False
        Me.BrowserDataGridView.AllowUserToOrderColumns = True
        Me.BrowserDataGridView.AllowUserToResizeColumns = False
        Me.BrowserDataGridView.AllowUserToResizeRows = False
        Me.BrowserDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.BrowserDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.BrowserDataGridView.Location = New System.Drawing.Point(12, 12)
        Me.BrowserDataGridView.MultiSelect = False
        Me.BrowserDataGridView.Name = "BrowserDataGridView"
        Me.BrowserDataGridView.RowHeadersVisible = False
        Me.BrowserDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.BrowserDataGridView.Size = New System.Drawing.Size(497, 396)
        Me.BrowserDataGridView.TabIndex = 0
        '
        'FormBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(521, 420)
        Me.ControlBox = False
        Me.Controls.Add(Me.BrowserDataGridView)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormBrowser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auxiliares"
        CType(Me.BrowserDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BrowserDataGridView As DataGridView
End Class
