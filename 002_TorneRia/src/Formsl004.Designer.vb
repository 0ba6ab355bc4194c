<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Formsl004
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formsl004))
        Me.ClienteLabel = New System.Windows.Forms.Label()
        Me.pesquisaTextBox = New System.Windows.Forms.TextBox()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.CepRadioButton = New System.Windows.Forms.RadioButton()
        Me.RuaRadioButton = New System.Windows.Forms.RadioButton()
        Me.PadraoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ClienteLabel
        '
        Me.ClienteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClienteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ClienteLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteLabel.Location = New System.Drawing.Point(19, 15)
        Me.ClienteLabel.Name = "ClienteLabel"
        Me.ClienteLabel.Size = New System.Drawing.Size(356, 23)
        Me.ClienteLabel.TabIndex = 13
        Me.ClienteLabel.Text = "Cliente"
        '
        'pesquisaTextBox
        '
        Me.pesquisaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pesquisaTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.pesquisaTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pesquisaTextBox.Location = New System.Drawing.Point(19, 53)
        Me.pesquisaTextBox.Name = "pesquisaTextBox"
        Me.pesquisaTextBox.Size = New System.Drawing.Size(356, 26)
        Me.pesquisaTextBox.TabIndex = 0
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(17, 91)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(91, 31)
        Me.F9Button.TabIndex = 9
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'CepRadioButton
        '
        Me.CepRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CepRadioButton.AutoCheck = False
        Me.CepRadioButton.AutoSize = True
        Me.CepRadioButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CepRadioButton.Location = New System.Drawing.Point(225, 95)
        Me.CepRadioButton.Name = "CepRadioButton"
        Me.CepRadioButton.Size = New System.Drawing.Size(61, 23)
        Me.CepRadioButton.TabIndex = 17
        Me.CepRadioButton.TabStop = True
        Me.CepRadioButton.Text = "CEP"
        Me.CepRadioButton.UseVisualStyleBackColor = True
        '
        'RuaRadioButton
        '
        Me.RuaRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RuaRadioButton.AutoCheck = False
        Me.RuaRadioButton.AutoSize = True
        Me.RuaRadioButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RuaRadioButton.Location = New System.Drawing.Point(314, 95)
        Me.RuaRadioButton.Name = "RuaRadioButton"
        Me.RuaRadioButton.Size = New System.Drawing.Size(58, 23)
        Me.RuaRadioButton.TabIndex = 18
        Me.RuaRadioButton.TabStop = True
        Me.RuaRadioButton.Text = "Rua"
        Me.RuaRadioButton.UseVisualStyleBackColor = True
        '
        'PadraoRadioButton
        '
        Me.PadraoRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PadraoRadioButton.AutoCheck = False
        Me.PadraoRadioButton.AutoSize = True
        Me.PadraoRadioButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PadraoRadioButton.Location = New System.Drawing.Point(127, 95)
        Me.PadraoRadioButton.Name = "PadraoRadioButton"
        Me.PadraoRadioButton.Size = New System.Drawing.Size(82, 23)
        Me.PadraoRadioButton.TabIndex = 16
        Me.PadraoRadioButton.TabStop = True
        Me.PadraoRadioButton.Text = "Padrão"
        Me.PadraoRadioButton.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'Formsl004
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(403, 155)
        Me.ControlBox = False
        Me.Controls.Add(Me.CepRadioButton)
        Me.Controls.Add(Me.RuaRadioButton)
        Me.Controls.Add(Me.PadraoRadioButton)
        Me.Controls.Add(Me.ClienteLabel)
        Me.Controls.Add(Me.pesquisaTextBox)
        Me.Controls.Add(Me.F9Button)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(411, 171)
        Me.Name = "Formsl004"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ClienteLabel As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents CepRadioButton As RadioButton
    Friend WithEvents RuaRadioButton As RadioButton
    Friend WithEvents PadraoRadioButton As RadioButton
    Public WithEvents pesquisaTextBox As TextBox
    Friend WithEvents Timer1 As Timer
End Class
