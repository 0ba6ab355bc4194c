<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormKit001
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormKit001))
        Me.ProdDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.QtdLabel = New System.Windows.Forms.Label()
        Me.QtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        CType(Me.ProdDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProdDataGridView
        '
        Me.ProdDataGridView.AllowUserToAddRows = False
        Me.ProdDataGridView.AllowUserToDeleteRows = False
        Me.ProdDataGridView.AllowUserToResizeColumns = False
        Me.ProdDataGridView.AllowUserToResizeRows = False
        Me.ProdDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProdDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdDataGridView.Location = New System.Drawing.Point(13, 63)
        Me.ProdDataGridView.Name = "ProdDataGridView"
        Me.ProdDataGridView.RowHeadersVisible = False
        Me.ProdDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ProdDataGridView.Size = New System.Drawing.Size(511, 141)
        Me.ProdDataGridView.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 252)
        Me.Label1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(529, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 252)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(522, 2)
        Me.Label3.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 256)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(522, 2)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(7, 212)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(522, 2)
        Me.Label5.TabIndex = 5
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.AutoSize = True
        Me.ProdutoLabel.Location = New System.Drawing.Point(15, 27)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(58, 16)
        Me.ProdutoLabel.TabIndex = 6
        Me.ProdutoLabel.Text = "Produto"
        '
        'ProdutoTextBox
        '
        Me.ProdutoTextBox.Location = New System.Drawing.Point(79, 24)
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        Me.ProdutoTextBox.Size = New System.Drawing.Size(306, 22)
        Me.ProdutoTextBox.TabIndex = 0
        '
        'QtdLabel
        '
        Me.QtdLabel.AutoSize = True
        Me.QtdLabel.Location = New System.Drawing.Point(395, 27)
        Me.QtdLabel.Name = "QtdLabel"
        Me.QtdLabel.Size = New System.Drawing.Size(34, 16)
        Me.QtdLabel.TabIndex = 8
        Me.QtdLabel.Text = "Qtd."
        '
        'QtdTextBox
        '
        Me.QtdTextBox.Location = New System.Drawing.Point(436, 24)
        Me.QtdTextBox.Name = "QtdTextBox"
        Me.QtdTextBox.Size = New System.Drawing.Size(82, 22)
        Me.QtdTextBox.TabIndex = 1
        Me.QtdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(7, 53)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(522, 2)
        Me.Label6.TabIndex = 10
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(309, 220)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(77, 28)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(392, 220)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(77, 28)
        Me.F12Button.TabIndex = 5
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(226, 220)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(77, 28)
        Me.F8Button.TabIndex = 3
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(143, 220)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(77, 28)
        Me.F6Button.TabIndex = 11
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.Location = New System.Drawing.Point(60, 220)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(77, 28)
        Me.F5Button.TabIndex = 12
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'FormKit001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(537, 284)
        Me.ControlBox = False
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.QtdTextBox)
        Me.Controls.Add(Me.QtdLabel)
        Me.Controls.Add(Me.ProdutoTextBox)
        Me.Controls.Add(Me.ProdutoLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProdDataGridView)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(553, 300)
        Me.Name = "FormKit001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manutenção de Kit"
        CType(Me.ProdDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ProdDataGridView As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents ProdutoLabel As Label
    Friend WithEvents ProdutoTextBox As TextBox
    Friend WithEvents QtdLabel As Label
    Friend WithEvents QtdTextBox As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents F12Button As Button
    Friend WithEvents F8Button As Button
    Friend WithEvents F6Button As Button
    Friend WithEvents F5Button As Button
End Class
