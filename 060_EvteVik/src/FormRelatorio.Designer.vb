<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRelatorio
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
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.RelatorioDataGrid = New System.Windows.Forms.DataGridView()
        CType(Me.RelatorioDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RelatorioDataGrid
        '
        Me.RelatorioDataGrid.AllowUserToAddRows = False
        Me.RelatorioDataGrid.AllowUserToDeleteRows = False
        Me.RelatorioDataGrid.AllowUserToResizeColumns = False
        Me.RelatorioDataGrid.AllowUserToResizeRows = False
        Me.RelatorioDataGrid.BackgroundColor = System.Drawing.Color.White
        Me.RelatorioDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RelatorioDataGrid.ColumnHeadersVisible = False
        Me.RelatorioDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.RelatorioDataGrid.Location = New System.Drawing.Point(2, 2)
        Me.RelatorioDataGrid.Name = "RelatorioDataGrid"
        Me.RelatorioDataGrid.RowHeadersVisible = False
        Me.RelatorioDataGrid.Size = New System.Drawing.Size(241, 273)
        Me.RelatorioDataGrid.TabIndex = 0
        '
        'FormRelatorio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 278)
        Me.Controls.Add(Me.RelatorioDataGrid)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRelatorio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatórios"
        CType(Me.RelatorioDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents RelatorioDataGrid As System.Windows.Forms.DataGridView
End Class
