<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAcerto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAcerto))
        Me.CodigoLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.PararButton = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.InicializacaoCheckBox = New System.Windows.Forms.CheckBox()
        Me.ZeraCheckBox = New System.Windows.Forms.CheckBox()
        Me.ControleCheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LoteRadioButton = New System.Windows.Forms.RadioButton()
        Me.ProdutoRadioButton = New System.Windows.Forms.RadioButton()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CodigoLabel
        '
        Me.CodigoLabel.AutoSize = True
        Me.CodigoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoLabel.Location = New System.Drawing.Point(11, 56)
        Me.CodigoLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.CodigoLabel.Name = "CodigoLabel"
        Me.CodigoLabel.Size = New System.Drawing.Size(53, 16)
        Me.CodigoLabel.TabIndex = 0
        Me.CodigoLabel.Text = "Codigo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 89)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Data"
        '
        'DataMaskedTextBox
        '
        Me.DataMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(70, 86)
        Me.DataMaskedTextBox.Mask = "00/00/0000"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(74, 22)
        Me.DataMaskedTextBox.TabIndex = 1
        Me.DataMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataMaskedTextBox.ValidatingType = GetType(Date)
        '
        'InfoLabel
        '
        Me.InfoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InfoLabel.Location = New System.Drawing.Point(10, 161)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(516, 49)
        Me.InfoLabel.TabIndex = 3
        Me.InfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoTextBox.Location = New System.Drawing.Point(71, 53)
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(264, 22)
        Me.CodigoTextBox.TabIndex = 0
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(352, 117)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 34)
        Me.F12Button.TabIndex = 4
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'PararButton
        '
        Me.PararButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PararButton.Location = New System.Drawing.Point(259, 117)
        Me.PararButton.Name = "PararButton"
        Me.PararButton.Size = New System.Drawing.Size(75, 34)
        Me.PararButton.TabIndex = 3
        Me.PararButton.Text = "Parar"
        Me.PararButton.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(165, 118)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 34)
        Me.F9Button.TabIndex = 2
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 214)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(529, 2)
        Me.Label1.TabIndex = 5
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 154)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(529, 2)
        Me.Label3.TabIndex = 6
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(529, 2)
        Me.Label4.TabIndex = 7
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(529, 2)
        Me.Label5.TabIndex = 8
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(5, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 209)
        Me.Label6.TabIndex = 9
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(533, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(2, 209)
        Me.Label7.TabIndex = 10
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InicializacaoCheckBox
        '
        Me.InicializacaoCheckBox.AutoSize = True
        Me.InicializacaoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InicializacaoCheckBox.Location = New System.Drawing.Point(201, 85)
        Me.InicializacaoCheckBox.Name = "InicializacaoCheckBox"
        Me.InicializacaoCheckBox.Size = New System.Drawing.Size(108, 20)
        Me.InicializacaoCheckBox.TabIndex = 12
        Me.InicializacaoCheckBox.Text = "Inicialização"
        Me.InicializacaoCheckBox.UseVisualStyleBackColor = True
        '
        'ZeraCheckBox
        '
        Me.ZeraCheckBox.AutoSize = True
        Me.ZeraCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZeraCheckBox.Location = New System.Drawing.Point(402, 85)
        Me.ZeraCheckBox.Name = "ZeraCheckBox"
        Me.ZeraCheckBox.Size = New System.Drawing.Size(109, 20)
        Me.ZeraCheckBox.TabIndex = 14
        Me.ZeraCheckBox.Text = "Zera Estoque"
        Me.ZeraCheckBox.UseVisualStyleBackColor = True
        '
        'ControleCheckBox
        '
        Me.ControleCheckBox.AutoSize = True
        Me.ControleCheckBox.Enabled = False
        Me.ControleCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControleCheckBox.ForeColor = System.Drawing.Color.Black
        Me.ControleCheckBox.Location = New System.Drawing.Point(402, 55)
        Me.ControleCheckBox.Name = "ControleCheckBox"
        Me.ControleCheckBox.Size = New System.Drawing.Size(81, 20)
        Me.ControleCheckBox.TabIndex = 16
        Me.ControleCheckBox.Text = "Controle"
        Me.ControleCheckBox.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.LoteRadioButton)
        Me.Panel1.Controls.Add(Me.ProdutoRadioButton)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(12, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(515, 37)
        Me.Panel1.TabIndex = 17
        '
        'LoteRadioButton
        '
        Me.LoteRadioButton.AutoSize = True
        Me.LoteRadioButton.Location = New System.Drawing.Point(278, 7)
        Me.LoteRadioButton.Name = "LoteRadioButton"
        Me.LoteRadioButton.Size = New System.Drawing.Size(54, 20)
        Me.LoteRadioButton.TabIndex = 1
        Me.LoteRadioButton.Text = "Lote"
        Me.LoteRadioButton.UseVisualStyleBackColor = True
        '
        'ProdutoRadioButton
        '
        Me.ProdutoRadioButton.AutoSize = True
        Me.ProdutoRadioButton.Checked = True
        Me.ProdutoRadioButton.Location = New System.Drawing.Point(140, 7)
        Me.ProdutoRadioButton.Name = "ProdutoRadioButton"
        Me.ProdutoRadioButton.Size = New System.Drawing.Size(76, 20)
        Me.ProdutoRadioButton.TabIndex = 0
        Me.ProdutoRadioButton.TabStop = True
        Me.ProdutoRadioButton.Text = "Produto"
        Me.ProdutoRadioButton.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(67, 118)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(75, 34)
        Me.F7Button.TabIndex = 18
        Me.F7Button.Text = "F7"
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'FormAcerto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 219)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ControleCheckBox)
        Me.Controls.Add(Me.ZeraCheckBox)
        Me.Controls.Add(Me.InicializacaoCheckBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.PararButton)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.InfoLabel)
        Me.Controls.Add(Me.DataMaskedTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CodigoLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormAcerto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Conciliação"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CodigoLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents CodigoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents PararButton As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents InicializacaoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ZeraCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ControleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LoteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ProdutoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents F7Button As System.Windows.Forms.Button
End Class
