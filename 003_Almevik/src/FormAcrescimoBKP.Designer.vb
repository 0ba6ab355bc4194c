<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAcrescimoBKP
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAcrescimoBKP))
        Me.PessoasTextBox = New System.Windows.Forms.TextBox()
        Me.PessoasLabel = New System.Windows.Forms.Label()
        Me.PorcentoLabel = New System.Windows.Forms.Label()
        Me.AcrescimoTextBox = New System.Windows.Forms.TextBox()
        Me.F10Label = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ValorRadioButton = New System.Windows.Forms.RadioButton()
        Me.PorcentagemRadioButton = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'PessoasTextBox
        '
        Me.PessoasTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PessoasTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PessoasTextBox.Location = New System.Drawing.Point(159, 70)
        Me.PessoasTextBox.MaxLength = 5
        Me.PessoasTextBox.Name = "PessoasTextBox"
        Me.PessoasTextBox.Size = New System.Drawing.Size(45, 26)
        Me.PessoasTextBox.TabIndex = 43
        Me.PessoasTextBox.Text = "1"
        Me.PessoasTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PessoasLabel
        '
        Me.PessoasLabel.AutoSize = True
        Me.PessoasLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PessoasLabel.ForeColor = System.Drawing.Color.Navy
        Me.PessoasLabel.Location = New System.Drawing.Point(16, 75)
        Me.PessoasLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PessoasLabel.Name = "PessoasLabel"
        Me.PessoasLabel.Size = New System.Drawing.Size(67, 16)
        Me.PessoasLabel.TabIndex = 44
        Me.PessoasLabel.Text = "Pessoas"
        '
        'PorcentoLabel
        '
        Me.PorcentoLabel.AutoSize = True
        Me.PorcentoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PorcentoLabel.ForeColor = System.Drawing.Color.Navy
        Me.PorcentoLabel.Location = New System.Drawing.Point(206, 45)
        Me.PorcentoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PorcentoLabel.Name = "PorcentoLabel"
        Me.PorcentoLabel.Size = New System.Drawing.Size(18, 16)
        Me.PorcentoLabel.TabIndex = 42
        Me.PorcentoLabel.Text = "%"
        '
        'AcrescimoTextBox
        '
        Me.AcrescimoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcrescimoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AcrescimoTextBox.Location = New System.Drawing.Point(159, 40)
        Me.AcrescimoTextBox.MaxLength = 5
        Me.AcrescimoTextBox.Name = "AcrescimoTextBox"
        Me.AcrescimoTextBox.Size = New System.Drawing.Size(45, 26)
        Me.AcrescimoTextBox.TabIndex = 35
        Me.AcrescimoTextBox.Text = "0,00"
        Me.AcrescimoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'F10Label
        '
        Me.F10Label.AutoSize = True
        Me.F10Label.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F10Label.ForeColor = System.Drawing.Color.Navy
        Me.F10Label.Location = New System.Drawing.Point(16, 45)
        Me.F10Label.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.F10Label.Name = "F10Label"
        Me.F10Label.Size = New System.Drawing.Size(138, 16)
        Me.F10Label.TabIndex = 41
        Me.F10Label.Text = "Acréscimo/Serviço"
        '
        'F9Button
        '
        Me.F9Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(10, 102)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(217, 28)
        Me.F9Button.TabIndex = 36
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(2, 133)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(231, 2)
        Me.Label3.TabIndex = 40
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(2, 1)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(232, 2)
        Me.Label2.TabIndex = 39
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(232, 2)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 131)
        Me.Label1.TabIndex = 38
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(2, 2)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 131)
        Me.Label6.TabIndex = 37
        '
        'ValorRadioButton
        '
        Me.ValorRadioButton.AutoSize = True
        Me.ValorRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorRadioButton.Location = New System.Drawing.Point(34, 12)
        Me.ValorRadioButton.Name = "ValorRadioButton"
        Me.ValorRadioButton.Size = New System.Drawing.Size(54, 19)
        Me.ValorRadioButton.TabIndex = 45
        Me.ValorRadioButton.Text = "Valor"
        Me.ValorRadioButton.UseVisualStyleBackColor = True
        '
        'PorcentagemRadioButton
        '
        Me.PorcentagemRadioButton.AutoSize = True
        Me.PorcentagemRadioButton.Checked = True
        Me.PorcentagemRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PorcentagemRadioButton.Location = New System.Drawing.Point(102, 12)
        Me.PorcentagemRadioButton.Name = "PorcentagemRadioButton"
        Me.PorcentagemRadioButton.Size = New System.Drawing.Size(102, 19)
        Me.PorcentagemRadioButton.TabIndex = 46
        Me.PorcentagemRadioButton.TabStop = True
        Me.PorcentagemRadioButton.Text = "Porcentagem"
        Me.PorcentagemRadioButton.UseVisualStyleBackColor = True
        '
        'FormAcrescimo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(237, 135)
        Me.ControlBox = False
        Me.Controls.Add(Me.PorcentagemRadioButton)
        Me.Controls.Add(Me.ValorRadioButton)
        Me.Controls.Add(Me.PessoasTextBox)
        Me.Controls.Add(Me.PessoasLabel)
        Me.Controls.Add(Me.PorcentoLabel)
        Me.Controls.Add(Me.AcrescimoTextBox)
        Me.Controls.Add(Me.F10Label)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label6)
        Me.KeyPreview = True
        Me.Name = "FormAcrescimo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PessoasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PessoasLabel As System.Windows.Forms.Label
    Friend WithEvents PorcentoLabel As System.Windows.Forms.Label
    Friend WithEvents AcrescimoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F10Label As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents ValorRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents PorcentagemRadioButton As System.Windows.Forms.RadioButton
End Class
