<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVerCur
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
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.MesesDataGridView = New System.Windows.Forms.DataGridView()
        Me.ComprasDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.MesesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComprasDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.Location = New System.Drawing.Point(12, 9)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(660, 20)
        '
        'MesesDataGridView
        '
        Me.MesesDataGridView.AllowUserToAddRows = False
        Me.MesesDataGridView.Location = New System.Drawing.Point(12, 32)
        Me.MesesDataGridView.Name = "MesesDataGridView"
        Me.MesesDataGridView.ReadOnly = True
        Me.MesesDataGridView.Size = New System.Drawing.Size(260, 380)
        '
        'ComprasDataGridView
        '
        Me.ComprasDataGridView.AllowUserToAddRows = False
        Me.ComprasDataGridView.Location = New System.Drawing.Point(280, 32)
        Me.ComprasDataGridView.Name = "ComprasDataGridView"
        Me.ComprasDataGridView.ReadOnly = True
        Me.ComprasDataGridView.Size = New System.Drawing.Size(392, 380)
        '
        'FormVerCur
        '
        Me.ClientSize = New System.Drawing.Size(684, 424)
        Me.Controls.Add(Me.ProdutoLabel)
        Me.Controls.Add(Me.MesesDataGridView)
        Me.Controls.Add(Me.ComprasDataGridView)
        Me.KeyPreview = True
        Me.Name = "FormVerCur"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Histórico de Vendas e Compras"
        CType(Me.MesesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComprasDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents ProdutoLabel As System.Windows.Forms.Label
    Friend WithEvents MesesDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ComprasDataGridView As System.Windows.Forms.DataGridView
End Class
