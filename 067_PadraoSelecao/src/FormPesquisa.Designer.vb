<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPesquisa
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PadraoDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.PadraoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PadraoDataGridView
        '
        Me.PadraoDataGridView.AllowUserToAddRows = False
        Me.PadraoDataGridView.AllowUserToDeleteRows = False
        Me.PadraoDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PadraoDataGridView.MultiSelect = False
        Me.PadraoDataGridView.Name = "PadraoDataGridView"
        Me.PadraoDataGridView.ReadOnly = True
        Me.PadraoDataGridView.RowHeadersVisible = False
        Me.PadraoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PadraoDataGridView.TabIndex = 0
        '
        'FormPesquisa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 320)
        Me.Controls.Add(Me.PadraoDataGridView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPesquisa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Padrão de Seleção"
        CType(Me.PadraoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PadraoDataGridView As System.Windows.Forms.DataGridView
End Class
