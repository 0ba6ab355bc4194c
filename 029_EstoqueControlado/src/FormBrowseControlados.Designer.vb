<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowseControlados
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
        Me.DGMovProdControl = New System.Windows.Forms.DataGridView()
        CType(Me.DGMovProdControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGMovProdControl
        '
        Me.DGMovProdControl.AllowUserToAddRows = False
        Me.DGMovProdControl.AllowUserToDeleteRows = False
        Me.DGMovProdControl.AllowUserToResizeRows = False
        Me.DGMovProdControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DGMovProdControl.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGMovProdControl.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGMovProdControl.Location = New System.Drawing.Point(-1, 1)
        Me.DGMovProdControl.Name = "DGMovProdControl"
        Me.DGMovProdControl.ReadOnly = True
        Me.DGMovProdControl.RowHeadersVisible = False
        Me.DGMovProdControl.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGMovProdControl.Size = New System.Drawing.Size(816, 295)
        Me.DGMovProdControl.TabIndex = 0
        '
        'FormBrowseControlados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(816, 297)
        Me.ControlBox = False
        Me.Controls.Add(Me.DGMovProdControl)
        Me.Name = "FormBrowseControlados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Produtos"
        CType(Me.DGMovProdControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGMovProdControl As System.Windows.Forms.DataGridView
End Class
