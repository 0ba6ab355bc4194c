<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPortador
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPortador))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CartaoLabel = New System.Windows.Forms.Label()
        Me.OperadoraComboBox = New System.Windows.Forms.ComboBox()
        Me.CartaoTextBox = New System.Windows.Forms.TextBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Complemento1TextBox = New System.Windows.Forms.TextBox()
        Me.Compl1Label = New System.Windows.Forms.Label()
        Me.Complemento2TextBox = New System.Windows.Forms.TextBox()
        Me.Compl2Label = New System.Windows.Forms.Label()
        Me.CartaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.NsuRadioButton = New System.Windows.Forms.RadioButton()
        Me.CpfRadioButton = New System.Windows.Forms.RadioButton()
        Me.VendedorTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ImagePictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.ImagePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(445, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 274)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(445, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 325)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(445, 2)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 322)
        Me.Label4.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(450, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 322)
        Me.Label5.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(202, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 19)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Operadora: "
        '
        'CartaoLabel
        '
        Me.CartaoLabel.AutoSize = True
        Me.CartaoLabel.Location = New System.Drawing.Point(13, 165)
        Me.CartaoLabel.Name = "CartaoLabel"
        Me.CartaoLabel.Size = New System.Drawing.Size(70, 19)
        Me.CartaoLabel.TabIndex = 6
        Me.CartaoLabel.Text = "Cartão: "
        '
        'OperadoraComboBox
        '
        Me.OperadoraComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperadoraComboBox.FormattingEnabled = True
        Me.OperadoraComboBox.Location = New System.Drawing.Point(199, 50)
        Me.OperadoraComboBox.Name = "OperadoraComboBox"
        Me.OperadoraComboBox.Size = New System.Drawing.Size(245, 27)
        Me.OperadoraComboBox.TabIndex = 0
        '
        'CartaoTextBox
        '
        Me.CartaoTextBox.Location = New System.Drawing.Point(102, 162)
        Me.CartaoTextBox.Name = "CartaoTextBox"
        Me.CartaoTextBox.Size = New System.Drawing.Size(334, 26)
        Me.CartaoTextBox.TabIndex = 5
        '
        'F12Button
        '
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(240, 282)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 38)
        Me.F12Button.TabIndex = 9
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(141, 282)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 38)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Complemento1TextBox
        '
        Me.Complemento1TextBox.Enabled = False
        Me.Complemento1TextBox.Location = New System.Drawing.Point(221, 201)
        Me.Complemento1TextBox.Name = "Complemento1TextBox"
        Me.Complemento1TextBox.Size = New System.Drawing.Size(218, 26)
        Me.Complemento1TextBox.TabIndex = 6
        '
        'Compl1Label
        '
        Me.Compl1Label.AutoSize = True
        Me.Compl1Label.Location = New System.Drawing.Point(13, 204)
        Me.Compl1Label.Name = "Compl1Label"
        Me.Compl1Label.Size = New System.Drawing.Size(125, 19)
        Me.Compl1Label.TabIndex = 8
        Me.Compl1Label.Text = "Complemento1"
        '
        'Complemento2TextBox
        '
        Me.Complemento2TextBox.Enabled = False
        Me.Complemento2TextBox.Location = New System.Drawing.Point(221, 239)
        Me.Complemento2TextBox.Name = "Complemento2TextBox"
        Me.Complemento2TextBox.Size = New System.Drawing.Size(218, 26)
        Me.Complemento2TextBox.TabIndex = 7
        '
        'Compl2Label
        '
        Me.Compl2Label.AutoSize = True
        Me.Compl2Label.Location = New System.Drawing.Point(13, 242)
        Me.Compl2Label.Name = "Compl2Label"
        Me.Compl2Label.Size = New System.Drawing.Size(125, 19)
        Me.Compl2Label.TabIndex = 10
        Me.Compl2Label.Text = "Complemento2"
        '
        'CartaoRadioButton
        '
        Me.CartaoRadioButton.AutoSize = True
        Me.CartaoRadioButton.Checked = True
        Me.CartaoRadioButton.Location = New System.Drawing.Point(17, 88)
        Me.CartaoRadioButton.Name = "CartaoRadioButton"
        Me.CartaoRadioButton.Size = New System.Drawing.Size(78, 23)
        Me.CartaoRadioButton.TabIndex = 1
        Me.CartaoRadioButton.TabStop = True
        Me.CartaoRadioButton.Text = "Cartão"
        Me.CartaoRadioButton.UseVisualStyleBackColor = True
        '
        'NsuRadioButton
        '
        Me.NsuRadioButton.AutoSize = True
        Me.NsuRadioButton.Location = New System.Drawing.Point(374, 88)
        Me.NsuRadioButton.Name = "NsuRadioButton"
        Me.NsuRadioButton.Size = New System.Drawing.Size(62, 23)
        Me.NsuRadioButton.TabIndex = 3
        Me.NsuRadioButton.Text = "NSU"
        Me.NsuRadioButton.UseVisualStyleBackColor = True
        '
        'CpfRadioButton
        '
        Me.CpfRadioButton.AutoSize = True
        Me.CpfRadioButton.Location = New System.Drawing.Point(184, 88)
        Me.CpfRadioButton.Name = "CpfRadioButton"
        Me.CpfRadioButton.Size = New System.Drawing.Size(60, 23)
        Me.CpfRadioButton.TabIndex = 2
        Me.CpfRadioButton.Text = "CPF"
        Me.CpfRadioButton.UseVisualStyleBackColor = True
        '
        'VendedorTextBox
        '
        Me.VendedorTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        Me.VendedorTextBox.Location = New System.Drawing.Point(102, 121)
        Me.VendedorTextBox.MaxLength = 5
        Me.VendedorTextBox.Name = "VendedorTextBox"
        Me.VendedorTextBox.Size = New System.Drawing.Size(67, 29)
        Me.VendedorTextBox.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(13, 125)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 19)
        Me.Label7.TabIndex = 81
        Me.Label7.Text = "Vendedor"
        '
        'ImagePictureBox
        '
        Me.ImagePictureBox.Image = CType(resources.GetObject("ImagePictureBox.Image"), System.Drawing.Image)
        Me.ImagePictureBox.Location = New System.Drawing.Point(12, 10)
        Me.ImagePictureBox.Name = "ImagePictureBox"
        Me.ImagePictureBox.Size = New System.Drawing.Size(181, 67)
        Me.ImagePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ImagePictureBox.TabIndex = 82
        Me.ImagePictureBox.TabStop = False
        '
        'FormPortador
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 331)
        Me.Controls.Add(Me.ImagePictureBox)
        Me.Controls.Add(Me.VendedorTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.CpfRadioButton)
        Me.Controls.Add(Me.NsuRadioButton)
        Me.Controls.Add(Me.CartaoRadioButton)
        Me.Controls.Add(Me.Complemento2TextBox)
        Me.Controls.Add(Me.Compl2Label)
        Me.Controls.Add(Me.Complemento1TextBox)
        Me.Controls.Add(Me.Compl1Label)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.CartaoTextBox)
        Me.Controls.Add(Me.OperadoraComboBox)
        Me.Controls.Add(Me.CartaoLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPortador"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transaction Centre"
        CType(Me.ImagePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CartaoLabel As System.Windows.Forms.Label
    Friend WithEvents OperadoraComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CartaoTextBox As System.Windows.Forms.TextBox
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Complemento1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Compl1Label As System.Windows.Forms.Label
    Friend WithEvents Complemento2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Compl2Label As System.Windows.Forms.Label
    Friend WithEvents CartaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NsuRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CpfRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents VendedorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ImagePictureBox As System.Windows.Forms.PictureBox

End Class
