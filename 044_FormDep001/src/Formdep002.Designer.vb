<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formdep002
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formdep002))
        Me.codigoMaskEdit = New System.Windows.Forms.MaskedTextBox()
        Me.limiteMaskEdit = New System.Windows.Forms.MaskedTextBox()
        Me.saldoValorLabel = New System.Windows.Forms.Label()
        Me.saldoLabel = New System.Windows.Forms.Label()
        Me.nomeTextBox = New System.Windows.Forms.TextBox()
        Me.debitoValorLabel = New System.Windows.Forms.Label()
        Me.situacaoTextBox = New System.Windows.Forms.TextBox()
        Me.debitoLabel = New System.Windows.Forms.Label()
        Me.situacaoLabel = New System.Windows.Forms.Label()
        Me.nomeLabel = New System.Windows.Forms.Label()
        Me.limiteLabel = New System.Windows.Forms.Label()
        Me.codigoLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.situLabel = New System.Windows.Forms.Label()
        Me.f3Button = New System.Windows.Forms.Button()
        Me.f4Button = New System.Windows.Forms.Button()
        Me.delButton = New System.Windows.Forms.Button()
        Me.cancButton = New System.Windows.Forms.Button()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.redoButton = New System.Windows.Forms.Button()
        Me.f7Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SexoLabel = New System.Windows.Forms.Label()
        Me.FemininoRadioButton = New System.Windows.Forms.RadioButton()
        Me.MasculinoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'codigoMaskEdit
        '
        Me.codigoMaskEdit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.codigoMaskEdit.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.codigoMaskEdit.Location = New System.Drawing.Point(88, 20)
        Me.codigoMaskEdit.Name = "codigoMaskEdit"
        Me.codigoMaskEdit.Size = New System.Drawing.Size(98, 26)
        Me.codigoMaskEdit.TabIndex = 0
        Me.codigoMaskEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.codigoMaskEdit.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'limiteMaskEdit
        '
        Me.limiteMaskEdit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.limiteMaskEdit.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.limiteMaskEdit.Location = New System.Drawing.Point(89, 69)
        Me.limiteMaskEdit.Name = "limiteMaskEdit"
        Me.limiteMaskEdit.Size = New System.Drawing.Size(97, 26)
        Me.limiteMaskEdit.TabIndex = 2
        Me.limiteMaskEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.limiteMaskEdit.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'saldoValorLabel
        '
        Me.saldoValorLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.saldoValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.saldoValorLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.saldoValorLabel.ForeColor = System.Drawing.Color.Red
        Me.saldoValorLabel.Location = New System.Drawing.Point(279, 112)
        Me.saldoValorLabel.Name = "saldoValorLabel"
        Me.saldoValorLabel.Size = New System.Drawing.Size(97, 21)
        Me.saldoValorLabel.TabIndex = 29
        Me.saldoValorLabel.Text = "0,00"
        Me.saldoValorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'saldoLabel
        '
        Me.saldoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.saldoLabel.AutoSize = True
        Me.saldoLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.saldoLabel.Location = New System.Drawing.Point(201, 113)
        Me.saldoLabel.Name = "saldoLabel"
        Me.saldoLabel.Size = New System.Drawing.Size(53, 19)
        Me.saldoLabel.TabIndex = 28
        Me.saldoLabel.Text = "Saldo"
        '
        'nomeTextBox
        '
        Me.nomeTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nomeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.nomeTextBox.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.nomeTextBox.Location = New System.Drawing.Point(287, 18)
        Me.nomeTextBox.MaxLength = 50
        Me.nomeTextBox.Name = "nomeTextBox"
        Me.nomeTextBox.Size = New System.Drawing.Size(355, 26)
        Me.nomeTextBox.TabIndex = 1
        '
        'debitoValorLabel
        '
        Me.debitoValorLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.debitoValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.debitoValorLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.debitoValorLabel.ForeColor = System.Drawing.Color.Red
        Me.debitoValorLabel.Location = New System.Drawing.Point(89, 113)
        Me.debitoValorLabel.Name = "debitoValorLabel"
        Me.debitoValorLabel.Size = New System.Drawing.Size(97, 21)
        Me.debitoValorLabel.TabIndex = 27
        Me.debitoValorLabel.Text = "0,00"
        Me.debitoValorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'situacaoTextBox
        '
        Me.situacaoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.situacaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.situacaoTextBox.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.situacaoTextBox.Location = New System.Drawing.Point(287, 66)
        Me.situacaoTextBox.MaxLength = 50
        Me.situacaoTextBox.Name = "situacaoTextBox"
        Me.situacaoTextBox.Size = New System.Drawing.Size(354, 26)
        Me.situacaoTextBox.TabIndex = 3
        '
        'debitoLabel
        '
        Me.debitoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.debitoLabel.AutoSize = True
        Me.debitoLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.debitoLabel.Location = New System.Drawing.Point(17, 114)
        Me.debitoLabel.Name = "debitoLabel"
        Me.debitoLabel.Size = New System.Drawing.Size(60, 19)
        Me.debitoLabel.TabIndex = 26
        Me.debitoLabel.Text = "Débito"
        '
        'situacaoLabel
        '
        Me.situacaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.situacaoLabel.AutoSize = True
        Me.situacaoLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.situacaoLabel.Location = New System.Drawing.Point(201, 69)
        Me.situacaoLabel.Name = "situacaoLabel"
        Me.situacaoLabel.Size = New System.Drawing.Size(77, 19)
        Me.situacaoLabel.TabIndex = 25
        Me.situacaoLabel.Text = "Situação"
        '
        'nomeLabel
        '
        Me.nomeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.nomeLabel.AutoSize = True
        Me.nomeLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.nomeLabel.Location = New System.Drawing.Point(201, 21)
        Me.nomeLabel.Name = "nomeLabel"
        Me.nomeLabel.Size = New System.Drawing.Size(54, 19)
        Me.nomeLabel.TabIndex = 24
        Me.nomeLabel.Text = "Nome"
        '
        'limiteLabel
        '
        Me.limiteLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.limiteLabel.AutoSize = True
        Me.limiteLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.limiteLabel.Location = New System.Drawing.Point(17, 69)
        Me.limiteLabel.Name = "limiteLabel"
        Me.limiteLabel.Size = New System.Drawing.Size(56, 19)
        Me.limiteLabel.TabIndex = 21
        Me.limiteLabel.Text = "Limite"
        '
        'codigoLabel
        '
        Me.codigoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.codigoLabel.AutoSize = True
        Me.codigoLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.codigoLabel.Location = New System.Drawing.Point(17, 21)
        Me.codigoLabel.Name = "codigoLabel"
        Me.codigoLabel.Size = New System.Drawing.Size(65, 19)
        Me.codigoLabel.TabIndex = 20
        Me.codigoLabel.Text = "Código"
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(6, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(643, 2)
        Me.Label7.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 158)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(645, 2)
        Me.Label1.TabIndex = 31
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 220)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(645, 2)
        Me.Label2.TabIndex = 32
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 217)
        Me.Label3.TabIndex = 33
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(647, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 217)
        Me.Label4.TabIndex = 34
        '
        'situLabel
        '
        Me.situLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.situLabel.AutoSize = True
        Me.situLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.situLabel.Font = New System.Drawing.Font("Arial", 12.25!, System.Drawing.FontStyle.Bold)
        Me.situLabel.ForeColor = System.Drawing.Color.Red
        Me.situLabel.Location = New System.Drawing.Point(273, 148)
        Me.situLabel.Name = "situLabel"
        Me.situLabel.Size = New System.Drawing.Size(79, 21)
        Me.situLabel.TabIndex = 59
        Me.situLabel.Text = "Situação"
        Me.situLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'f3Button
        '
        Me.f3Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f3Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f3Button.Image = CType(resources.GetObject("f3Button.Image"), System.Drawing.Image)
        Me.f3Button.Location = New System.Drawing.Point(63, 177)
        Me.f3Button.Name = "f3Button"
        Me.f3Button.Size = New System.Drawing.Size(60, 32)
        Me.f3Button.TabIndex = 5
        Me.f3Button.Text = "F3"
        Me.f3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f3Button.UseVisualStyleBackColor = True
        '
        'f4Button
        '
        Me.f4Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f4Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f4Button.Image = CType(resources.GetObject("f4Button.Image"), System.Drawing.Image)
        Me.f4Button.Location = New System.Drawing.Point(129, 177)
        Me.f4Button.Name = "f4Button"
        Me.f4Button.Size = New System.Drawing.Size(60, 32)
        Me.f4Button.TabIndex = 6
        Me.f4Button.Text = "F4"
        Me.f4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f4Button.UseVisualStyleBackColor = True
        '
        'delButton
        '
        Me.delButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.delButton.Image = CType(resources.GetObject("delButton.Image"), System.Drawing.Image)
        Me.delButton.Location = New System.Drawing.Point(194, 177)
        Me.delButton.Name = "delButton"
        Me.delButton.Size = New System.Drawing.Size(60, 32)
        Me.delButton.TabIndex = 7
        Me.delButton.UseVisualStyleBackColor = True
        '
        'cancButton
        '
        Me.cancButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cancButton.Image = CType(resources.GetObject("cancButton.Image"), System.Drawing.Image)
        Me.cancButton.Location = New System.Drawing.Point(263, 177)
        Me.cancButton.Name = "cancButton"
        Me.cancButton.Size = New System.Drawing.Size(60, 32)
        Me.cancButton.TabIndex = 8
        Me.cancButton.UseVisualStyleBackColor = True
        '
        'f12Button
        '
        Me.f12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.Location = New System.Drawing.Point(329, 177)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(60, 32)
        Me.f12Button.TabIndex = 9
        Me.f12Button.Text = "F12"
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'redoButton
        '
        Me.redoButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.redoButton.Image = CType(resources.GetObject("redoButton.Image"), System.Drawing.Image)
        Me.redoButton.Location = New System.Drawing.Point(395, 177)
        Me.redoButton.Name = "redoButton"
        Me.redoButton.Size = New System.Drawing.Size(60, 32)
        Me.redoButton.TabIndex = 10
        Me.redoButton.UseVisualStyleBackColor = True
        '
        'f7Button
        '
        Me.f7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f7Button.Image = CType(resources.GetObject("f7Button.Image"), System.Drawing.Image)
        Me.f7Button.Location = New System.Drawing.Point(461, 177)
        Me.f7Button.Name = "f7Button"
        Me.f7Button.Size = New System.Drawing.Size(60, 32)
        Me.f7Button.TabIndex = 11
        Me.f7Button.Text = "F7"
        Me.f7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f7Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        Me.f9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.Location = New System.Drawing.Point(527, 177)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(60, 32)
        Me.f9Button.TabIndex = 12
        Me.f9Button.Text = "F9"
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SexoLabel)
        Me.Panel1.Controls.Add(Me.FemininoRadioButton)
        Me.Panel1.Controls.Add(Me.MasculinoRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(386, 108)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(254, 27)
        Me.Panel1.TabIndex = 4
        '
        'SexoLabel
        '
        Me.SexoLabel.AutoSize = True
        Me.SexoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SexoLabel.Location = New System.Drawing.Point(6, 5)
        Me.SexoLabel.Name = "SexoLabel"
        Me.SexoLabel.Size = New System.Drawing.Size(41, 16)
        Me.SexoLabel.TabIndex = 2
        Me.SexoLabel.Text = "Sexo"
        '
        'FemininoRadioButton
        '
        Me.FemininoRadioButton.AutoSize = True
        Me.FemininoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FemininoRadioButton.Location = New System.Drawing.Point(161, 3)
        Me.FemininoRadioButton.Name = "FemininoRadioButton"
        Me.FemininoRadioButton.Size = New System.Drawing.Size(86, 20)
        Me.FemininoRadioButton.TabIndex = 1
        Me.FemininoRadioButton.TabStop = True
        Me.FemininoRadioButton.Text = "Feminino"
        Me.FemininoRadioButton.UseVisualStyleBackColor = True
        '
        'MasculinoRadioButton
        '
        Me.MasculinoRadioButton.AutoSize = True
        Me.MasculinoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MasculinoRadioButton.Location = New System.Drawing.Point(61, 3)
        Me.MasculinoRadioButton.Name = "MasculinoRadioButton"
        Me.MasculinoRadioButton.Size = New System.Drawing.Size(90, 20)
        Me.MasculinoRadioButton.TabIndex = 0
        Me.MasculinoRadioButton.TabStop = True
        Me.MasculinoRadioButton.Text = "Masculino"
        Me.MasculinoRadioButton.UseVisualStyleBackColor = True
        '
        'Formdep002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(655, 227)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.situLabel)
        Me.Controls.Add(Me.f3Button)
        Me.Controls.Add(Me.f4Button)
        Me.Controls.Add(Me.delButton)
        Me.Controls.Add(Me.cancButton)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.redoButton)
        Me.Controls.Add(Me.f7Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.codigoMaskEdit)
        Me.Controls.Add(Me.limiteMaskEdit)
        Me.Controls.Add(Me.saldoValorLabel)
        Me.Controls.Add(Me.saldoLabel)
        Me.Controls.Add(Me.nomeTextBox)
        Me.Controls.Add(Me.debitoValorLabel)
        Me.Controls.Add(Me.situacaoTextBox)
        Me.Controls.Add(Me.debitoLabel)
        Me.Controls.Add(Me.situacaoLabel)
        Me.Controls.Add(Me.nomeLabel)
        Me.Controls.Add(Me.limiteLabel)
        Me.Controls.Add(Me.codigoLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(668, 261)
        Me.Name = "Formdep002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dependente do dependente"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents codigoMaskEdit As System.Windows.Forms.MaskedTextBox
    Friend WithEvents limiteMaskEdit As System.Windows.Forms.MaskedTextBox
    Friend WithEvents saldoValorLabel As System.Windows.Forms.Label
    Friend WithEvents saldoLabel As System.Windows.Forms.Label
    Friend WithEvents nomeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents debitoValorLabel As System.Windows.Forms.Label
    Friend WithEvents situacaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents debitoLabel As System.Windows.Forms.Label
    Friend WithEvents situacaoLabel As System.Windows.Forms.Label
    Friend WithEvents nomeLabel As System.Windows.Forms.Label
    Friend WithEvents limiteLabel As System.Windows.Forms.Label
    Friend WithEvents codigoLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents situLabel As System.Windows.Forms.Label
    Friend WithEvents f3Button As System.Windows.Forms.Button
    Friend WithEvents f4Button As System.Windows.Forms.Button
    Friend WithEvents delButton As System.Windows.Forms.Button
    Friend WithEvents cancButton As System.Windows.Forms.Button
    Friend WithEvents f12Button As System.Windows.Forms.Button
    Friend WithEvents redoButton As System.Windows.Forms.Button
    Friend WithEvents f7Button As System.Windows.Forms.Button
    Friend WithEvents f9Button As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SexoLabel As System.Windows.Forms.Label
    Friend WithEvents FemininoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MasculinoRadioButton As System.Windows.Forms.RadioButton
End Class
