<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AlterForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AlterForm))
        Me.descricaoTextBox = New System.Windows.Forms.TextBox()
        Me.codigoTextBox = New System.Windows.Forms.TextBox()
        Me.descricaoLabel = New System.Windows.Forms.Label()
        Me.codigoLabel = New System.Windows.Forms.Label()
        Me.tabelasComboBox = New System.Windows.Forms.ComboBox()
        Me.tabelaLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f8Button = New System.Windows.Forms.Button()
        Me.f4Button = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.F3Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'descricaoTextBox
        '
        Me.descricaoTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descricaoTextBox.Location = New System.Drawing.Point(106, 91)
        Me.descricaoTextBox.MaxLength = 25
        Me.descricaoTextBox.Name = "descricaoTextBox"
        Me.descricaoTextBox.Size = New System.Drawing.Size(294, 25)
        Me.descricaoTextBox.TabIndex = 3
        '
        'codigoTextBox
        '
        Me.codigoTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.codigoTextBox.Location = New System.Drawing.Point(106, 60)
        Me.codigoTextBox.Name = "codigoTextBox"
        Me.codigoTextBox.Size = New System.Drawing.Size(74, 25)
        Me.codigoTextBox.TabIndex = 1
        '
        'descricaoLabel
        '
        Me.descricaoLabel.AutoSize = True
        Me.descricaoLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descricaoLabel.Location = New System.Drawing.Point(12, 94)
        Me.descricaoLabel.Name = "descricaoLabel"
        Me.descricaoLabel.Size = New System.Drawing.Size(79, 18)
        Me.descricaoLabel.TabIndex = 30
        Me.descricaoLabel.Text = "Descrição"
        '
        'codigoLabel
        '
        Me.codigoLabel.AutoSize = True
        Me.codigoLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.codigoLabel.Location = New System.Drawing.Point(33, 63)
        Me.codigoLabel.Name = "codigoLabel"
        Me.codigoLabel.Size = New System.Drawing.Size(59, 18)
        Me.codigoLabel.TabIndex = 29
        Me.codigoLabel.Text = "Código"
        '
        'tabelasComboBox
        '
        Me.tabelasComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tabelasComboBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabelasComboBox.FormattingEnabled = True
        Me.tabelasComboBox.Location = New System.Drawing.Point(106, 12)
        Me.tabelasComboBox.Name = "tabelasComboBox"
        Me.tabelasComboBox.Size = New System.Drawing.Size(294, 26)
        Me.tabelasComboBox.TabIndex = 0
        '
        'tabelaLabel
        '
        Me.tabelaLabel.AutoSize = True
        Me.tabelaLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabelaLabel.Location = New System.Drawing.Point(39, 15)
        Me.tabelaLabel.Name = "tabelaLabel"
        Me.tabelaLabel.Size = New System.Drawing.Size(55, 18)
        Me.tabelaLabel.TabIndex = 27
        Me.tabelaLabel.Text = "Tabela"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(5, 127)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(402, 3)
        Me.Label6.TabIndex = 26
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(6, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(400, 3)
        Me.Label5.TabIndex = 25
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(406, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(3, 178)
        Me.Label4.TabIndex = 24
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(3, 178)
        Me.Label3.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 180)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(402, 3)
        Me.Label2.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(402, 3)
        Me.Label1.TabIndex = 21
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.Location = New System.Drawing.Point(293, 135)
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
        Me.f9Button.Location = New System.Drawing.Point(234, 135)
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
        Me.f8Button.Location = New System.Drawing.Point(177, 135)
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
        Me.f4Button.Location = New System.Drawing.Point(120, 135)
        Me.f4Button.Name = "f4Button"
        Me.f4Button.Size = New System.Drawing.Size(51, 37)
        Me.f4Button.TabIndex = 5
        Me.f4Button.Text = "F4"
        Me.f4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f4Button.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'F3Button
        '
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(63, 135)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(51, 37)
        Me.F3Button.TabIndex = 4
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'AlterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 187)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.f8Button)
        Me.Controls.Add(Me.f4Button)
        Me.Controls.Add(Me.descricaoTextBox)
        Me.Controls.Add(Me.codigoTextBox)
        Me.Controls.Add(Me.descricaoLabel)
        Me.Controls.Add(Me.codigoLabel)
        Me.Controls.Add(Me.tabelasComboBox)
        Me.Controls.Add(Me.tabelaLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "AlterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cadastro De Tabelas"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents f12Button As Button
    Friend WithEvents f9Button As Button
    Friend WithEvents f8Button As Button
    Friend WithEvents f4Button As Button
    Friend WithEvents descricaoLabel As Label
    Friend WithEvents codigoLabel As Label
    Friend WithEvents tabelasComboBox As ComboBox
    Friend WithEvents tabelaLabel As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents F3Button As Button
    Public WithEvents descricaoTextBox As TextBox
    Public WithEvents codigoTextBox As TextBox
End Class
