<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowse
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
        Me.DGBrowse = New System.Windows.Forms.DataGridView()
        CType(Me.DGBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGBrowse
        '
        Me.DGBrowse.AllowUserToAddRows = False
        Me.DGBrowse.AllowUserToDeleteRows = False
        Me.DGBrowse.AllowUserToResizeRows = False
        Me.DGBrowse.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGBrowse.BackgroundColor = System.Drawing.Color.White
        Me.DGBrowse.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGBrowse.GridColor = System.Drawing.Color.DarkGray
        Me.DGBrowse.Location = New System.Drawing.Point(6, 6)
        Me.DGBrowse.Name = "DGBrowse"
        Me.DGBrowse.RowHeadersVisible = False
        Me.DGBrowse.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGBrowse.Size = New System.Drawing.Size(204, 245)
        Me.DGBrowse.TabIndex = 0
        '
        'FormBrowse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(216, 262)
        Me.ControlBox = False
        Me.Controls.Add(Me.DGBrowse)
        Me.Name = "FormBrowse"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = """"""
        CType(Me.DGBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents DGBrowse As System.Windows.Forms.DataGridView
End Class
