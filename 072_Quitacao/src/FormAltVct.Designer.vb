<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAltVct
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAltVct))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.DependenteLabel = New System.Windows.Forms.Label()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.ParcelaTextBox = New System.Windows.Forms.TextBox()
        Me.VendaTextBox = New System.Windows.Forms.TextBox()
        Me.ParcelaLabel = New System.Windows.Forms.Label()
        Me.ValLabel = New System.Windows.Forms.Label()
        Me.DataLabel = New System.Windows.Forms.Label()
        Me.DepLabel = New System.Windows.Forms.Label()
        Me.VendaLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.VendaRadioButton = New System.Windows.Forms.RadioButton()
        Me.TituloRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(275, 143)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 27)
        Me.F12Button.TabIndex = 4
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(194, 143)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 27)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'ValorLabel
        '
        Me.ValorLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ValorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ValorLabel.ForeColor = System.Drawing.Color.Red
        Me.ValorLabel.Location = New System.Drawing.Point(399, 18)
        Me.ValorLabel.Name = "ValorLabel"
        Me.ValorLabel.Size = New System.Drawing.Size(162, 23)
        Me.ValorLabel.TabIndex = 133
        Me.ValorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DependenteLabel
        '
        Me.DependenteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DependenteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DependenteLabel.ForeColor = System.Drawing.Color.Red
        Me.DependenteLabel.Location = New System.Drawing.Point(114, 54)
        Me.DependenteLabel.Name = "DependenteLabel"
        Me.DependenteLabel.Size = New System.Drawing.Size(447, 23)
        Me.DependenteLabel.TabIndex = 132
        Me.DependenteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataMaskedTextBox
        '
        Me.DataMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(112, 97)
        Me.DataMaskedTextBox.Mask = "00/00/0000"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(89, 26)
        Me.DataMaskedTextBox.TabIndex = 1
        Me.DataMaskedTextBox.TextAlign = Global.System.Windows.Forms.HorizontalAlignment.Center
        '
        'ParcelaTextBox
        '
        Me.ParcelaTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ParcelaTextBox.Location = New System.Drawing.Point(525, 96)
        Me.ParcelaTextBox.MaxLength = 2
        Me.ParcelaTextBox.Name = "ParcelaTextBox"
        Me.ParcelaTextBox.Size = New System.Drawing.Size(34, 26)
        Me.ParcelaTextBox.TabIndex = 2
        Me.ParcelaTextBox.TextAlign = Global.System.Windows.Forms.HorizontalAlignment.Center
        '
        'VendaTextBox
        '
        Me.VendaTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.VendaTextBox.Location = New System.Drawing.Point(114, 17)
        Me.VendaTextBox.MaxLength = 7
        Me.VendaTextBox.Name = "VendaTextBox"
        Me.VendaTextBox.Size = New System.Drawing.Size(117, 26)
        Me.VendaTextBox.TabIndex = 0
        Me.VendaTextBox.TextAlign = Global.System.Windows.Forms.HorizontalAlignment.Center
        '
        'ParcelaLabel
        '
        Me.ParcelaLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ParcelaLabel.AutoSize = True
        Me.ParcelaLabel.Location = New System.Drawing.Point(453, 99)
        Me.ParcelaLabel.Name = "ParcelaLabel"
        Me.ParcelaLabel.Size = New System.Drawing.Size(66, 19)
        Me.ParcelaLabel.TabIndex = 128
        Me.ParcelaLabel.Text = "Parcela"
        '
        'ValLabel
        '
        Me.ValLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ValLabel.AutoSize = True
        Me.ValLabel.Location = New System.Drawing.Point(347, 20)
        Me.ValLabel.Name = "ValLabel"
        Me.ValLabel.Size = New System.Drawing.Size(48, 19)
        Me.ValLabel.TabIndex = 127
        Me.ValLabel.Text = "Valor"
        '
        'DataLabel
        '
        Me.DataLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DataLabel.AutoSize = True
        Me.DataLabel.Location = New System.Drawing.Point(10, 100)
        Me.DataLabel.Name = "DataLabel"
        Me.DataLabel.Size = New System.Drawing.Size(44, 19)
        Me.DataLabel.TabIndex = 126
        Me.DataLabel.Text = "Data"
        '
        'DepLabel
        '
        Me.DepLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DepLabel.AutoSize = True
        Me.DepLabel.Location = New System.Drawing.Point(10, 57)
        Me.DepLabel.Name = "DepLabel"
        Me.DepLabel.Size = New System.Drawing.Size(102, 19)
        Me.DepLabel.TabIndex = 125
        Me.DepLabel.Text = "Dependente"
        '
        'VendaLabel
        '
        Me.VendaLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.VendaLabel.AutoSize = True
        Me.VendaLabel.Location = New System.Drawing.Point(10, 20)
        Me.VendaLabel.Name = "VendaLabel"
        Me.VendaLabel.Size = New System.Drawing.Size(57, 19)
        Me.VendaLabel.TabIndex = 124
        Me.VendaLabel.Text = "Venda"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(3, 137)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(565, 2)
        Me.Label5.TabIndex = 123
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(3, 174)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(566, 2)
        Me.Label4.TabIndex = 122
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(565, 2)
        Me.Label3.TabIndex = 121
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(567, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 171)
        Me.Label2.TabIndex = 120
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 172)
        Me.Label1.TabIndex = 119
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel1.Controls.Add(Me.VendaRadioButton)
        Me.Panel1.Controls.Add(Me.TituloRadioButton)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Location = New System.Drawing.Point(225, 83)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(206, 49)
        Me.Panel1.TabIndex = 134
        '
        'VendaRadioButton
        '
        Me.VendaRadioButton.AutoSize = True
        Me.VendaRadioButton.Location = New System.Drawing.Point(124, 19)
        Me.VendaRadioButton.Name = "VendaRadioButton"
        Me.VendaRadioButton.Size = New System.Drawing.Size(75, 23)
        Me.VendaRadioButton.TabIndex = 2
        Me.VendaRadioButton.Text = "Venda"
        Me.VendaRadioButton.UseVisualStyleBackColor = True
        Me.VendaRadioButton.Visible = False
        '
        'TituloRadioButton
        '
        Me.TituloRadioButton.AutoSize = True
        Me.TituloRadioButton.Checked = True
        Me.TituloRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.TituloRadioButton.Name = "TituloRadioButton"
        Me.TituloRadioButton.Size = New System.Drawing.Size(70, 23)
        Me.TituloRadioButton.TabIndex = 1
        Me.TituloRadioButton.TabStop = True
        Me.TituloRadioButton.Text = "Título"
        Me.TituloRadioButton.UseVisualStyleBackColor = True
        Me.TituloRadioButton.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(66, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 19)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Gerar"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label6.Visible = False
        '
        'Timer1
        '
        '
        'FormAltVct
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(573, 182)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.ValorLabel)
        Me.Controls.Add(Me.DependenteLabel)
        Me.Controls.Add(Me.DataMaskedTextBox)
        Me.Controls.Add(Me.ParcelaTextBox)
        Me.Controls.Add(Me.VendaTextBox)
        Me.Controls.Add(Me.ParcelaLabel)
        Me.Controls.Add(Me.ValLabel)
        Me.Controls.Add(Me.DataLabel)
        Me.Controls.Add(Me.DepLabel)
        Me.Controls.Add(Me.VendaLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(581, 198)
        Me.Name = "FormAltVct"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alteração de Compra"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Public WithEvents ValorLabel As System.Windows.Forms.Label
    Public WithEvents DependenteLabel As System.Windows.Forms.Label
    Public WithEvents DataMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Public WithEvents ParcelaTextBox As System.Windows.Forms.TextBox
    Public WithEvents VendaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ParcelaLabel As System.Windows.Forms.Label
    Friend WithEvents ValLabel As System.Windows.Forms.Label
    Friend WithEvents DataLabel As System.Windows.Forms.Label
    Friend WithEvents DepLabel As System.Windows.Forms.Label
    Friend WithEvents VendaLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents VendaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TituloRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label6 As Label
End Class
