<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormCom001
    Inherits System.Windows.Forms.Form

    'Desabilitar substituição de Form para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FornecedorDataGridView = New System.Windows.Forms.DataGridView()
        Me.MsgTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.FornecedorDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FornecedorDataGridView
        '
        Me.FornecedorDataGridView.AllowUserToAddRows = False
        Me.FornecedorDataGridView.AllowUserToDeleteRows = False
        Me.FornecedorDataGridView.AllowUserToResizeColumns = False
        Me.FornecedorDataGridView.AllowUserToResizeRows = False
        Me.FornecedorDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.FornecedorDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FornecedorDataGridView.ColumnHeadersVisible = False
        Me.FornecedorDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.FornecedorDataGridView.Location = New System.Drawing.Point(6, 6)
        Me.FornecedorDataGridView.MultiSelect = False
        Me.FornecedorDataGridView.Name = "FornecedorDataGridView"
        Me.FornecedorDataGridView.RowHeadersVisible = False
        Me.FornecedorDataGridView.Size = New System.Drawing.Size(232, 250)
        Me.FornecedorDataGridView.TabIndex = 0
        '
        'MsgTimer
        '
        Me.MsgTimer.Interval = 1000
        '
        'FormCom001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(245, 262)
        Me.ControlBox = False
        Me.Controls.Add(Me.FornecedorDataGridView)
        Me.KeyPreview = True
        Me.Name = "FormCom001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selecionar Fornecedor"
        CType(Me.FornecedorDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FornecedorDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents MsgTimer As System.Windows.Forms.Timer
End Class
