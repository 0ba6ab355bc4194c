<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVerifica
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

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer.
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CamposDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.CamposDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CamposDataGridView
        '
        Me.CamposDataGridView.AllowUserToAddRows = False
        Me.CamposDataGridView.AllowUserToDeleteRows = False
        Me.CamposDataGridView.AllowUserToOrderColumns = True
        Me.CamposDataGridView.AllowUserToResizeRows = False
        Me.CamposDataGridView.CausesValidation = False
        Me.CamposDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CamposDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.CamposDataGridView.Location = New System.Drawing.Point(2, 2)
        Me.CamposDataGridView.Name = "CamposDataGridView"
        Me.CamposDataGridView.RowHeadersVisible = False
        Me.CamposDataGridView.Size = New System.Drawing.Size(452, 238)
        Me.CamposDataGridView.TabIndex = 0
        '
        'FormVerifica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 243)
        Me.ControlBox = False
        Me.Controls.Add(Me.CamposDataGridView)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(473, 281)
        Me.MinimumSize = New System.Drawing.Size(473, 281)
        Me.Name = "FormVerifica"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Verifica Campos"
        CType(Me.CamposDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CamposDataGridView As System.Windows.Forms.DataGridView
End Class
