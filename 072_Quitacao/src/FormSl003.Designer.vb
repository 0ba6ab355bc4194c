<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSl003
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSl003))
        Me.Linhavl = New System.Windows.Forms.Label()
        Me.Linhavr = New System.Windows.Forms.Label()
        Me.Linhaht = New System.Windows.Forms.Label()
        Me.Linhahb = New System.Windows.Forms.Label()
        Me.linhahmb = New System.Windows.Forms.Label()
        Me.clienteTextBox = New System.Windows.Forms.TextBox()
        Me.dependenteTextBox = New System.Windows.Forms.TextBox()
        Me.DeLabel = New System.Windows.Forms.Label()
        Me.AteLabel = New System.Windows.Forms.Label()
        Me.PeriodoLabel = New System.Windows.Forms.Label()
        Me.ClienteLabel = New System.Windows.Forms.Label()
        Me.DependenteLabel = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.medtDe = New System.Windows.Forms.MaskedTextBox()
        Me.medtAte = New System.Windows.Forms.MaskedTextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LabelLoja = New System.Windows.Forms.Label()
        Me.LojaTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Linhavl
        '
        Me.Linhavl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Linhavl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Linhavl.Location = New System.Drawing.Point(5, 6)
        Me.Linhavl.Name = "Linhavl"
        Me.Linhavl.Size = New System.Drawing.Size(2, 184)
        Me.Linhavl.TabIndex = 4
        '
        'Linhavr
        '
        Me.Linhavr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Linhavr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Linhavr.Location = New System.Drawing.Point(484, 6)
        Me.Linhavr.Name = "Linhavr"
        Me.Linhavr.Size = New System.Drawing.Size(2, 184)
        Me.Linhavr.TabIndex = 3
        '
        'Linhaht
        '
        Me.Linhaht.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Linhaht.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Linhaht.Location = New System.Drawing.Point(6, 6)
        Me.Linhaht.Name = "Linhaht"
        Me.Linhaht.Size = New System.Drawing.Size(480, 2)
        Me.Linhaht.TabIndex = 0
        '
        'Linhahb
        '
        Me.Linhahb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Linhahb.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Linhahb.Location = New System.Drawing.Point(6, 189)
        Me.Linhahb.Name = "Linhahb"
        Me.Linhahb.Size = New System.Drawing.Size(480, 2)
        Me.Linhahb.TabIndex = 15
        '
        'linhahmb
        '
        Me.linhahmb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linhahmb.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.linhahmb.Location = New System.Drawing.Point(6, 149)
        Me.linhahmb.Name = "linhahmb"
        Me.linhahmb.Size = New System.Drawing.Size(480, 2)
        Me.linhahmb.TabIndex = 12
        '
        'clienteTextBox
        '
        Me.clienteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clienteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.clienteTextBox.Location = New System.Drawing.Point(137, 18)
        Me.clienteTextBox.MaxLength = 50
        Me.clienteTextBox.Name = "clienteTextBox"
        Me.clienteTextBox.Size = New System.Drawing.Size(341, 26)
        Me.clienteTextBox.TabIndex = 0
        '
        'dependenteTextBox
        '
        Me.dependenteTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dependenteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.dependenteTextBox.Enabled = False
        Me.dependenteTextBox.Location = New System.Drawing.Point(137, 80)
        Me.dependenteTextBox.MaxLength = 50
        Me.dependenteTextBox.Name = "dependenteTextBox"
        Me.dependenteTextBox.Size = New System.Drawing.Size(341, 26)
        Me.dependenteTextBox.TabIndex = 2
        '
        'DeLabel
        '
        Me.DeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DeLabel.AutoSize = True
        Me.DeLabel.Location = New System.Drawing.Point(119, 119)
        Me.DeLabel.Name = "DeLabel"
        Me.DeLabel.Size = New System.Drawing.Size(30, 19)
        Me.DeLabel.TabIndex = 8
        Me.DeLabel.Text = "De"
        '
        'AteLabel
        '
        Me.AteLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AteLabel.AutoSize = True
        Me.AteLabel.Location = New System.Drawing.Point(262, 119)
        Me.AteLabel.Name = "AteLabel"
        Me.AteLabel.Size = New System.Drawing.Size(34, 19)
        Me.AteLabel.TabIndex = 10
        Me.AteLabel.Text = "Até"
        '
        'PeriodoLabel
        '
        Me.PeriodoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PeriodoLabel.AutoSize = True
        Me.PeriodoLabel.ForeColor = System.Drawing.Color.Red
        Me.PeriodoLabel.Location = New System.Drawing.Point(14, 119)
        Me.PeriodoLabel.Name = "PeriodoLabel"
        Me.PeriodoLabel.Size = New System.Drawing.Size(69, 19)
        Me.PeriodoLabel.TabIndex = 7
        Me.PeriodoLabel.Text = "Periodo"
        Me.PeriodoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ClienteLabel
        '
        Me.ClienteLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ClienteLabel.AutoSize = True
        Me.ClienteLabel.ForeColor = System.Drawing.Color.Black
        Me.ClienteLabel.Location = New System.Drawing.Point(12, 19)
        Me.ClienteLabel.Name = "ClienteLabel"
        Me.ClienteLabel.Size = New System.Drawing.Size(62, 19)
        Me.ClienteLabel.TabIndex = 1
        Me.ClienteLabel.Text = "Cliente"
        Me.ClienteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DependenteLabel
        '
        Me.DependenteLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DependenteLabel.AutoSize = True
        Me.DependenteLabel.ForeColor = System.Drawing.Color.Black
        Me.DependenteLabel.Location = New System.Drawing.Point(12, 84)
        Me.DependenteLabel.Name = "DependenteLabel"
        Me.DependenteLabel.Size = New System.Drawing.Size(102, 19)
        Me.DependenteLabel.TabIndex = 5
        Me.DependenteLabel.Text = "Dependente"
        Me.DependenteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(266, 154)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(87, 26)
        Me.F12Button.TabIndex = 5
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(155, 154)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(87, 26)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'medtDe
        '
        Me.medtDe.Location = New System.Drawing.Point(155, 116)
        Me.medtDe.Mask = "00/00/0000"
        Me.medtDe.Name = "medtDe"
        Me.medtDe.Size = New System.Drawing.Size(100, 26)
        Me.medtDe.TabIndex = 3
        Me.medtDe.ValidatingType = GetType(Date)
        '
        'medtAte
        '
        Me.medtAte.Location = New System.Drawing.Point(302, 116)
        Me.medtAte.Mask = "00/00/0000"
        Me.medtAte.Name = "medtAte"
        Me.medtAte.Size = New System.Drawing.Size(100, 26)
        Me.medtAte.TabIndex = 4
        Me.medtAte.ValidatingType = GetType(Date)
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'LabelLoja
        '
        Me.LabelLoja.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelLoja.AutoSize = True
        Me.LabelLoja.ForeColor = System.Drawing.Color.Black
        Me.LabelLoja.Location = New System.Drawing.Point(12, 50)
        Me.LabelLoja.Name = "LabelLoja"
        Me.LabelLoja.Size = New System.Drawing.Size(121, 19)
        Me.LabelLoja.TabIndex = 16
        Me.LabelLoja.Text = "Contrato / Loja"
        Me.LabelLoja.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LojaTextBox
        '
        Me.LojaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LojaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.LojaTextBox.Location = New System.Drawing.Point(137, 48)
        Me.LojaTextBox.MaxLength = 50
        Me.LojaTextBox.Name = "LojaTextBox"
        Me.LojaTextBox.Size = New System.Drawing.Size(73, 26)
        Me.LojaTextBox.TabIndex = 1
        '
        'FormSl003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 199)
        Me.Controls.Add(Me.LabelLoja)
        Me.Controls.Add(Me.LojaTextBox)
        Me.Controls.Add(Me.medtAte)
        Me.Controls.Add(Me.medtDe)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.DependenteLabel)
        Me.Controls.Add(Me.ClienteLabel)
        Me.Controls.Add(Me.PeriodoLabel)
        Me.Controls.Add(Me.AteLabel)
        Me.Controls.Add(Me.DeLabel)
        Me.Controls.Add(Me.dependenteTextBox)
        Me.Controls.Add(Me.clienteTextBox)
        Me.Controls.Add(Me.linhahmb)
        Me.Controls.Add(Me.Linhahb)
        Me.Controls.Add(Me.Linhaht)
        Me.Controls.Add(Me.Linhavr)
        Me.Controls.Add(Me.Linhavl)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(500, 226)
        Me.Name = "FormSl003"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleção de Cliente"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Linhavl As System.Windows.Forms.Label
    Friend WithEvents Linhavr As System.Windows.Forms.Label
    Friend WithEvents Linhaht As System.Windows.Forms.Label
    Friend WithEvents Linhahb As System.Windows.Forms.Label
    Friend WithEvents linhahmb As System.Windows.Forms.Label
    Friend WithEvents clienteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents dependenteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeLabel As System.Windows.Forms.Label
    Friend WithEvents AteLabel As System.Windows.Forms.Label
    Friend WithEvents PeriodoLabel As System.Windows.Forms.Label
    Friend WithEvents ClienteLabel As System.Windows.Forms.Label
    Friend WithEvents DependenteLabel As System.Windows.Forms.Label
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents medtDe As System.Windows.Forms.MaskedTextBox
    Friend WithEvents medtAte As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LabelLoja As System.Windows.Forms.Label

    Public WithEvents LojaTextBox As System.Windows.Forms.TextBox

End Class
