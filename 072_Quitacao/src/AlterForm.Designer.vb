<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AlterForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AlterForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tabelaLabel = New System.Windows.Forms.Label()
        Me.tabelasComboBox = New System.Windows.Forms.ComboBox()
        Me.codigoLabel = New System.Windows.Forms.Label()
        Me.descricaoLabel = New System.Windows.Forms.Label()
        Me.codigoTextBox = New System.Windows.Forms.TextBox()
        Me.descricaoTextBox = New System.Windows.Forms.TextBox()
        Me.f8Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f4Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(402, 3)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(12, 204)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(402, 3)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(11, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(3, 196)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(412, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(3, 196)
        Me.Label4.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(12, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(400, 3)
        Me.Label5.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(11, 151)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(402, 3)
        Me.Label6.TabIndex = 5
        '
        'tabelaLabel
        '
        Me.tabelaLabel.AutoSize = True
        Me.tabelaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabelaLabel.Location = New System.Drawing.Point(181, 17)
        Me.tabelaLabel.Name = "tabelaLabel"
        Me.tabelaLabel.Size = New System.Drawing.Size(59, 19)
        Me.tabelaLabel.TabIndex = 7
        Me.tabelaLabel.Text = "Tabela"
        '
        'tabelasComboBox
        '
        Me.tabelasComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabelasComboBox.FormattingEnabled = True
        Me.tabelasComboBox.Location = New System.Drawing.Point(112, 36)
        Me.tabelasComboBox.Name = "tabelasComboBox"
        Me.tabelasComboBox.Size = New System.Drawing.Size(214, 27)
        Me.tabelasComboBox.TabIndex = 8
        '
        'codigoLabel
        '
        Me.codigoLabel.AutoSize = True
        Me.codigoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.codigoLabel.Location = New System.Drawing.Point(24, 83)
        Me.codigoLabel.Name = "codigoLabel"
        Me.codigoLabel.Size = New System.Drawing.Size(65, 19)
        Me.codigoLabel.TabIndex = 9
        Me.codigoLabel.Text = "Código"
        '
        'descricaoLabel
        '
        Me.descricaoLabel.AutoSize = True
        Me.descricaoLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descricaoLabel.Location = New System.Drawing.Point(24, 115)
        Me.descricaoLabel.Name = "descricaoLabel"
        Me.descricaoLabel.Size = New System.Drawing.Size(86, 19)
        Me.descricaoLabel.TabIndex = 10
        Me.descricaoLabel.Text = "Descrição"
        '
        'codigoTextBox
        '
        Me.codigoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.codigoTextBox.Location = New System.Drawing.Point(112, 80)
        Me.codigoTextBox.Name = "codigoTextBox"
        Me.codigoTextBox.Size = New System.Drawing.Size(113, 26)
        Me.codigoTextBox.TabIndex = 13
        '
        'descricaoTextBox
        '
        Me.descricaoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descricaoTextBox.Location = New System.Drawing.Point(112, 112)
        Me.descricaoTextBox.Name = "descricaoTextBox"
        Me.descricaoTextBox.Size = New System.Drawing.Size(283, 26)
        Me.descricaoTextBox.TabIndex = 14
        '
        'f8Button
        '
        Me.f8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f8Button.Image = CType(resources.GetObject("f8Button.Image"), System.Drawing.Image)
        Me.f8Button.Location = New System.Drawing.Point(160, 160)
        Me.f8Button.Name = "f8Button"
        Me.f8Button.Size = New System.Drawing.Size(51, 37)
        Me.f8Button.TabIndex = 18
        Me.f8Button.Text = "F8"
        Me.f8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f8Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        Me.f9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.Location = New System.Drawing.Point(217, 160)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(51, 37)
        Me.f9Button.TabIndex = 19
        Me.f9Button.Text = "F9"
        Me.f9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.Location = New System.Drawing.Point(275, 160)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(51, 37)
        Me.f12Button.TabIndex = 20
        Me.f12Button.Text = "F12"
        Me.f12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'f4Button
        '
        Me.f4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.f4Button.Image = CType(resources.GetObject("f4Button.Image"), System.Drawing.Image)
        Me.f4Button.Location = New System.Drawing.Point(103, 159)
        Me.f4Button.Name = "f4Button"
        Me.f4Button.Size = New System.Drawing.Size(51, 38)
        Me.f4Button.TabIndex = 15
        Me.f4Button.Text = "F4"
        Me.f4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f4Button.UseVisualStyleBackColor = True
        '
        'AlterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 215)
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
        Me.KeyPreview = True
        Me.Name = "AlterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alternativa .Net"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents tabelaLabel As Label
    Friend WithEvents tabelasComboBox As ComboBox
    Friend WithEvents codigoLabel As Label
    Friend WithEvents descricaoLabel As Label
    Friend WithEvents codigoTextBox As TextBox
    Friend WithEvents descricaoTextBox As TextBox
    Friend WithEvents f8Button As Button
    Friend WithEvents f9Button As Button
    Friend WithEvents f12Button As Button
    Friend WithEvents f4Button As Button
End Class
