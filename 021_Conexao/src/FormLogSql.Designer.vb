<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLogSql
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLogSql))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxDigitais = New System.Windows.Forms.CheckBox()
        Me.NovaTextBox = New System.Windows.Forms.TextBox()
        Me.NovaLabel = New System.Windows.Forms.Label()
        Me.SenhaTextBox = New System.Windows.Forms.TextBox()
        Me.UsuarioTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxDigitais)
        Me.GroupBox1.Controls.Add(Me.NovaTextBox)
        Me.GroupBox1.Controls.Add(Me.NovaLabel)
        Me.GroupBox1.Controls.Add(Me.SenhaTextBox)
        Me.GroupBox1.Controls.Add(Me.UsuarioTextBox)
        Me.GroupBox1.Controls.Add(Me.PasswordLabel)
        Me.GroupBox1.Controls.Add(Me.UsernameLabel)
        Me.GroupBox1.Controls.Add(Me.F9Button)
        Me.GroupBox1.Controls.Add(Me.F12Button)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(191, 157)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'CheckBoxDigitais
        '
        Me.CheckBoxDigitais.AutoSize = True
        Me.CheckBoxDigitais.Location = New System.Drawing.Point(11, 95)
        Me.CheckBoxDigitais.Name = "CheckBoxDigitais"
        Me.CheckBoxDigitais.Size = New System.Drawing.Size(144, 17)
        Me.CheckBoxDigitais.TabIndex = 6
        Me.CheckBoxDigitais.Text = "(F4) &Manutenção Digitais"
        Me.CheckBoxDigitais.UseVisualStyleBackColor = True
        '
        'NovaTextBox
        '
        Me.NovaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NovaTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NovaTextBox.Location = New System.Drawing.Point(107, 67)
        Me.NovaTextBox.MaxLength = 5
        Me.NovaTextBox.Name = "NovaTextBox"
        Me.NovaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.NovaTextBox.Size = New System.Drawing.Size(70, 20)
        Me.NovaTextBox.TabIndex = 5
        '
        'NovaLabel
        '
        Me.NovaLabel.AutoSize = True
        Me.NovaLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NovaLabel.Location = New System.Drawing.Point(8, 70)
        Me.NovaLabel.Name = "NovaLabel"
        Me.NovaLabel.Size = New System.Drawing.Size(77, 13)
        Me.NovaLabel.TabIndex = 4
        Me.NovaLabel.Text = "&Nova Senha"
        Me.NovaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SenhaTextBox
        '
        Me.SenhaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.SenhaTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SenhaTextBox.Location = New System.Drawing.Point(107, 41)
        Me.SenhaTextBox.MaxLength = 5
        Me.SenhaTextBox.Name = "SenhaTextBox"
        Me.SenhaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaTextBox.Size = New System.Drawing.Size(70, 20)
        Me.SenhaTextBox.TabIndex = 3
        '
        'UsuarioTextBox
        '
        Me.UsuarioTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.UsuarioTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsuarioTextBox.Location = New System.Drawing.Point(107, 15)
        Me.UsuarioTextBox.MaxLength = 5
        Me.UsuarioTextBox.Name = "UsuarioTextBox"
        Me.UsuarioTextBox.Size = New System.Drawing.Size(70, 20)
        Me.UsuarioTextBox.TabIndex = 1
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordLabel.Location = New System.Drawing.Point(8, 44)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(43, 13)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "&Senha"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsernameLabel.Location = New System.Drawing.Point(8, 18)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(50, 13)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "&Usuário"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(98, 121)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(72, 26)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(20, 121)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(72, 26)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'FormLogSql
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(217, 173)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLogSql"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Identificação"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NovaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NovaLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents UsuarioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxDigitais As System.Windows.Forms.CheckBox
    Public WithEvents SenhaTextBox As System.Windows.Forms.TextBox

End Class
