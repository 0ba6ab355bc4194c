<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPisCOFIS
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
    'Pode ser modificada usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPisCOFIS))
        Me.F3Button = New System.Windows.Forms.Button()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f8Button = New System.Windows.Forms.Button()
        Me.f4Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.PorcentoTextBox = New System.Windows.Forms.TextBox()
        Me.EntradaRadioButton = New System.Windows.Forms.RadioButton()
        Me.SaidaRadioButton = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'F3Button
        '
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(37, 155)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(51, 37)
        Me.F3Button.TabIndex = 4
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.Location = New System.Drawing.Point(267, 155)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(51, 37)
        Me.f12Button.TabIndex = 8
        Me.f12Button.Text = "F12"
        Me.f12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        Me.f9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.Location = New System.Drawing.Point(208, 155)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(51, 37)
        Me.f9Button.TabIndex = 7
        Me.f9Button.Text = "F9"
        Me.f9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'f8Button
        '
        Me.f8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f8Button.Image = CType(resources.GetObject("f8Button.Image"), System.Drawing.Image)
        Me.f8Button.Location = New System.Drawing.Point(151, 155)
        Me.f8Button.Name = "f8Button"
        Me.f8Button.Size = New System.Drawing.Size(51, 37)
        Me.f8Button.TabIndex = 6
        Me.f8Button.Text = "F8"
        Me.f8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f8Button.UseVisualStyleBackColor = True
        '
        'f4Button
        '
        Me.f4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f4Button.Image = CType(resources.GetObject("f4Button.Image"), System.Drawing.Image)
        Me.f4Button.Location = New System.Drawing.Point(94, 155)
        Me.f4Button.Name = "f4Button"
        Me.f4Button.Size = New System.Drawing.Size(51, 37)
        Me.f4Button.TabIndex = 5
        Me.f4Button.Text = "F4"
        Me.f4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f4Button.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 196)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(345, 2)
        Me.Label1.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 148)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(345, 2)
        Me.Label2.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(345, 2)
        Me.Label3.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 192)
        Me.Label4.TabIndex = 22
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(349, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 192)
        Me.Label5.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(28, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 19)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Código"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 62)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(91, 19)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Percentual"
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CodigoTextBox.Location = New System.Drawing.Point(126, 23)
        Me.CodigoTextBox.MaxLength = 2
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(41, 26)
        Me.CodigoTextBox.TabIndex = 1
        Me.CodigoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PorcentoTextBox
        '
        Me.PorcentoTextBox.Location = New System.Drawing.Point(126, 59)
        Me.PorcentoTextBox.Name = "PorcentoTextBox"
        Me.PorcentoTextBox.Size = New System.Drawing.Size(84, 26)
        Me.PorcentoTextBox.TabIndex = 2
        Me.PorcentoTextBox.Text = "0,00"
        Me.PorcentoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EntradaRadioButton
        '
        Me.EntradaRadioButton.AutoSize = True
        Me.EntradaRadioButton.Location = New System.Drawing.Point(37, 106)
        Me.EntradaRadioButton.Name = "EntradaRadioButton"
        Me.EntradaRadioButton.Size = New System.Drawing.Size(87, 23)
        Me.EntradaRadioButton.TabIndex = 3
        Me.EntradaRadioButton.TabStop = True
        Me.EntradaRadioButton.Text = "Entrada"
        Me.EntradaRadioButton.UseVisualStyleBackColor = True
        '
        'SaidaRadioButton
        '
        Me.SaidaRadioButton.AutoSize = True
        Me.SaidaRadioButton.Location = New System.Drawing.Point(197, 106)
        Me.SaidaRadioButton.Name = "SaidaRadioButton"
        Me.SaidaRadioButton.Size = New System.Drawing.Size(70, 23)
        Me.SaidaRadioButton.TabIndex = 30
        Me.SaidaRadioButton.TabStop = True
        Me.SaidaRadioButton.Text = "Saída"
        Me.SaidaRadioButton.UseVisualStyleBackColor = True
        '
        'FormPisCOFIS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 204)
        Me.Controls.Add(Me.SaidaRadioButton)
        Me.Controls.Add(Me.EntradaRadioButton)
        Me.Controls.Add(Me.PorcentoTextBox)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.f8Button)
        Me.Controls.Add(Me.f4Button)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPisCOFIS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents f12Button As System.Windows.Forms.Button
    Friend WithEvents f9Button As System.Windows.Forms.Button
    Friend WithEvents f8Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PorcentoTextBox As System.Windows.Forms.TextBox
    Public WithEvents CodigoTextBox As System.Windows.Forms.TextBox
    Public WithEvents f4Button As System.Windows.Forms.Button
    Friend WithEvents EntradaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SaidaRadioButton As System.Windows.Forms.RadioButton
End Class
