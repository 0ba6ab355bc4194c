<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConsulta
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.EmpresaLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.PorLabel = New System.Windows.Forms.Label()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.ProdutoPictureBox = New System.Windows.Forms.PictureBox()
        Me.DevLabel = New System.Windows.Forms.Label()
        Me.deLabel = New System.Windows.Forms.Label()
        CType(Me.ProdutoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Location = New System.Drawing.Point(6, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(772, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Location = New System.Drawing.Point(6, 556)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(772, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Location = New System.Drawing.Point(6, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(772, 2)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Location = New System.Drawing.Point(6, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 552)
        Me.Label4.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Location = New System.Drawing.Point(776, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 552)
        Me.Label5.TabIndex = 4
        '
        'EmpresaLabel
        '
        Me.EmpresaLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmpresaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmpresaLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EmpresaLabel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmpresaLabel.Location = New System.Drawing.Point(14, 9)
        Me.EmpresaLabel.Name = "EmpresaLabel"
        Me.EmpresaLabel.Size = New System.Drawing.Size(758, 28)
        Me.EmpresaLabel.TabIndex = 5
        Me.EmpresaLabel.Text = "Sistema Welsarel"
        Me.EmpresaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(12, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(113, 24)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "PRODUTO"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProdutoTextBox
        '
        Me.ProdutoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoTextBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProdutoTextBox.Location = New System.Drawing.Point(12, 75)
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        Me.ProdutoTextBox.Size = New System.Drawing.Size(513, 26)
        Me.ProdutoTextBox.TabIndex = 7
        '
        'PorLabel
        '
        Me.PorLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PorLabel.AutoSize = True
        Me.PorLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PorLabel.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PorLabel.ForeColor = System.Drawing.Color.Navy
        Me.PorLabel.Location = New System.Drawing.Point(662, 37)
        Me.PorLabel.Name = "PorLabel"
        Me.PorLabel.Size = New System.Drawing.Size(79, 29)
        Me.PorLabel.TabIndex = 9
        Me.PorLabel.Text = "Valor "
        '
        'ValorLabel
        '
        Me.ValorLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ValorLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ValorLabel.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ValorLabel.Location = New System.Drawing.Point(659, 72)
        Me.ValorLabel.Name = "ValorLabel"
        Me.ValorLabel.Size = New System.Drawing.Size(111, 29)
        Me.ValorLabel.TabIndex = 10
        Me.ValorLabel.Text = "0,00"
        Me.ValorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProdutoPictureBox
        '
        Me.ProdutoPictureBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoPictureBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProdutoPictureBox.Location = New System.Drawing.Point(16, 129)
        Me.ProdutoPictureBox.Name = "ProdutoPictureBox"
        Me.ProdutoPictureBox.Size = New System.Drawing.Size(748, 421)
        Me.ProdutoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ProdutoPictureBox.TabIndex = 11
        Me.ProdutoPictureBox.TabStop = False
        '
        'DevLabel
        '
        Me.DevLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DevLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DevLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DevLabel.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DevLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.DevLabel.Location = New System.Drawing.Point(533, 72)
        Me.DevLabel.Name = "DevLabel"
        Me.DevLabel.Size = New System.Drawing.Size(111, 29)
        Me.DevLabel.TabIndex = 13
        Me.DevLabel.Text = "0,00"
        Me.DevLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DevLabel.Visible = False
        '
        'deLabel
        '
        Me.deLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.deLabel.AutoSize = True
        Me.deLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.deLabel.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.deLabel.ForeColor = System.Drawing.Color.Navy
        Me.deLabel.Location = New System.Drawing.Point(536, 37)
        Me.deLabel.Name = "deLabel"
        Me.deLabel.Size = New System.Drawing.Size(43, 29)
        Me.deLabel.TabIndex = 12
        Me.deLabel.Text = "De"
        Me.deLabel.Visible = False
        '
        'FormConsulta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.DevLabel)
        Me.Controls.Add(Me.deLabel)
        Me.Controls.Add(Me.ProdutoPictureBox)
        Me.Controls.Add(Me.ValorLabel)
        Me.Controls.Add(Me.PorLabel)
        Me.Controls.Add(Me.ProdutoTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.EmpresaLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.DarkRed
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormConsulta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Consulta"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.ProdutoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents EmpresaLabel As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents ProdutoTextBox As TextBox
    Friend WithEvents PorLabel As Label
    Friend WithEvents ValorLabel As Label
    Friend WithEvents ProdutoPictureBox As PictureBox
    Friend WithEvents DevLabel As Label
    Friend WithEvents deLabel As Label
End Class
