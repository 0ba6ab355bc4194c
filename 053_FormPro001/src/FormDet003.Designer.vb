<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormDet003
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDet003))
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.DetalheTextBox = New System.Windows.Forms.TextBox()
        Me.QuantidadeTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.OutrosRadioButton = New System.Windows.Forms.RadioButton()
        Me.GotaRadioButton = New System.Windows.Forms.RadioButton()
        Me.ComprimidoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DuracaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TipoPanel = New System.Windows.Forms.Panel()
        Me.ObsTextBox = New System.Windows.Forms.TextBox()
        Me.TipoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescricaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DescricaoLabel.ForeColor = System.Drawing.Color.Red
        Me.DescricaoLabel.Location = New System.Drawing.Point(164, 130)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(368, 23)
        Me.DescricaoLabel.TabIndex = 78
        Me.DescricaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DetalheTextBox
        '
        Me.DetalheTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DetalheTextBox.Location = New System.Drawing.Point(16, 129)
        Me.DetalheTextBox.Name = "DetalheTextBox"
        Me.DetalheTextBox.Size = New System.Drawing.Size(127, 26)
        Me.DetalheTextBox.TabIndex = 5
        Me.DetalheTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'QuantidadeTextBox
        '
        Me.QuantidadeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.QuantidadeTextBox.Location = New System.Drawing.Point(297, 57)
        Me.QuantidadeTextBox.Name = "QuantidadeTextBox"
        Me.QuantidadeTextBox.Size = New System.Drawing.Size(84, 26)
        Me.QuantidadeTextBox.TabIndex = 3
        Me.QuantidadeTextBox.Text = "0,000"
        Me.QuantidadeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(292, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 19)
        Me.Label7.TabIndex = 77
        Me.Label7.Text = "Embalagem"
        '
        'OutrosRadioButton
        '
        Me.OutrosRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OutrosRadioButton.AutoSize = True
        Me.OutrosRadioButton.Location = New System.Drawing.Point(5, 59)
        Me.OutrosRadioButton.Name = "OutrosRadioButton"
        Me.OutrosRadioButton.Size = New System.Drawing.Size(79, 23)
        Me.OutrosRadioButton.TabIndex = 2
        Me.OutrosRadioButton.TabStop = True
        Me.OutrosRadioButton.Text = "Outros"
        Me.OutrosRadioButton.UseVisualStyleBackColor = True
        '
        'GotaRadioButton
        '
        Me.GotaRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GotaRadioButton.AutoSize = True
        Me.GotaRadioButton.Location = New System.Drawing.Point(5, 30)
        Me.GotaRadioButton.Name = "GotaRadioButton"
        Me.GotaRadioButton.Size = New System.Drawing.Size(72, 23)
        Me.GotaRadioButton.TabIndex = 1
        Me.GotaRadioButton.TabStop = True
        Me.GotaRadioButton.Text = "Gotas"
        Me.GotaRadioButton.UseVisualStyleBackColor = True
        '
        'ComprimidoRadioButton
        '
        Me.ComprimidoRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ComprimidoRadioButton.AutoSize = True
        Me.ComprimidoRadioButton.Location = New System.Drawing.Point(5, 1)
        Me.ComprimidoRadioButton.Name = "ComprimidoRadioButton"
        Me.ComprimidoRadioButton.Size = New System.Drawing.Size(188, 23)
        Me.ComprimidoRadioButton.TabIndex = 0
        Me.ComprimidoRadioButton.TabStop = True
        Me.ComprimidoRadioButton.Text = "Comprimido/Capsula"
        Me.ComprimidoRadioButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(6, 121)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(532, 2)
        Me.Label6.TabIndex = 76
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(263, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 118)
        Me.Label5.TabIndex = 75
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(536, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 321)
        Me.Label4.TabIndex = 74
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 325)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(532, 2)
        Me.Label2.TabIndex = 72
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 321)
        Me.Label3.TabIndex = 73
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(532, 2)
        Me.Label1.TabIndex = 71
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(278, 281)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 38)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(201, 281)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(65, 38)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(6, 275)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(532, 2)
        Me.Label9.TabIndex = 70
        '
        'DuracaoTextBox
        '
        Me.DuracaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DuracaoTextBox.Location = New System.Drawing.Point(444, 57)
        Me.DuracaoTextBox.MaxLength = 3
        Me.DuracaoTextBox.Name = "DuracaoTextBox"
        Me.DuracaoTextBox.Size = New System.Drawing.Size(38, 26)
        Me.DuracaoTextBox.TabIndex = 4
        Me.DuracaoTextBox.Text = "0"
        Me.DuracaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(429, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 19)
        Me.Label8.TabIndex = 80
        Me.Label8.Text = "Duração"
        '
        'TipoPanel
        '
        Me.TipoPanel.Controls.Add(Me.OutrosRadioButton)
        Me.TipoPanel.Controls.Add(Me.GotaRadioButton)
        Me.TipoPanel.Controls.Add(Me.ComprimidoRadioButton)
        Me.TipoPanel.Location = New System.Drawing.Point(13, 18)
        Me.TipoPanel.Name = "TipoPanel"
        Me.TipoPanel.Size = New System.Drawing.Size(224, 98)
        Me.TipoPanel.TabIndex = 81
        '
        'ObsTextBox
        '
        Me.ObsTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObsTextBox.Enabled = False
        Me.ObsTextBox.Location = New System.Drawing.Point(16, 161)
        Me.ObsTextBox.Multiline = True
        Me.ObsTextBox.Name = "ObsTextBox"
        Me.ObsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ObsTextBox.Size = New System.Drawing.Size(512, 105)
        Me.ObsTextBox.TabIndex = 82
        '
        'FormDet003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 331)
        Me.ControlBox = False
        Me.Controls.Add(Me.ObsTextBox)
        Me.Controls.Add(Me.TipoPanel)
        Me.Controls.Add(Me.DuracaoTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.DetalheTextBox)
        Me.Controls.Add(Me.QuantidadeTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label9)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(560, 369)
        Me.Name = "FormDet003"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detalhe"
        Me.TipoPanel.ResumeLayout(False)
        Me.TipoPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescricaoLabel As Label
    Friend WithEvents DetalheTextBox As TextBox
    Friend WithEvents QuantidadeTextBox As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents OutrosRadioButton As RadioButton
    Friend WithEvents GotaRadioButton As RadioButton
    Friend WithEvents ComprimidoRadioButton As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label1 As Label
    Public WithEvents F12Button As Button
    Public WithEvents F9Button As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents DuracaoTextBox As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents TipoPanel As Panel
    Friend WithEvents ObsTextBox As TextBox
End Class
