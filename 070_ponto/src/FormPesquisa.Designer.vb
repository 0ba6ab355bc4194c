<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPesquisa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPesquisa))
        Me.UsuarioTextBox = New System.Windows.Forms.TextBox()
        Me.UsuarioLabel = New System.Windows.Forms.Label()
        Me.InativoRadioButton = New System.Windows.Forms.RadioButton()
        Me.AtivoRadioButton = New System.Windows.Forms.RadioButton()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.busuario = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'UsuarioTextBox
        '
        Me.UsuarioTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.UsuarioTextBox.Location = New System.Drawing.Point(12, 43)
        Me.UsuarioTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.UsuarioTextBox.Name = "UsuarioTextBox"
        Me.UsuarioTextBox.Size = New System.Drawing.Size(301, 25)
        Me.UsuarioTextBox.TabIndex = 5
        '
        'UsuarioLabel
        '
        Me.UsuarioLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UsuarioLabel.Location = New System.Drawing.Point(12, 12)
        Me.UsuarioLabel.Name = "UsuarioLabel"
        Me.UsuarioLabel.Size = New System.Drawing.Size(302, 25)
        Me.UsuarioLabel.TabIndex = 6
        Me.UsuarioLabel.Text = "Usuários"
        Me.UsuarioLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InativoRadioButton
        '
        Me.InativoRadioButton.AutoSize = True
        Me.InativoRadioButton.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InativoRadioButton.Location = New System.Drawing.Point(239, 80)
        Me.InativoRadioButton.Margin = New System.Windows.Forms.Padding(4)
        Me.InativoRadioButton.Name = "InativoRadioButton"
        Me.InativoRadioButton.Size = New System.Drawing.Size(74, 22)
        Me.InativoRadioButton.TabIndex = 9
        Me.InativoRadioButton.Text = "Inativo"
        Me.InativoRadioButton.UseVisualStyleBackColor = True
        '
        'AtivoRadioButton
        '
        Me.AtivoRadioButton.AutoSize = True
        Me.AtivoRadioButton.Checked = True
        Me.AtivoRadioButton.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtivoRadioButton.Location = New System.Drawing.Point(150, 80)
        Me.AtivoRadioButton.Margin = New System.Windows.Forms.Padding(4)
        Me.AtivoRadioButton.Name = "AtivoRadioButton"
        Me.AtivoRadioButton.Size = New System.Drawing.Size(62, 22)
        Me.AtivoRadioButton.TabIndex = 8
        Me.AtivoRadioButton.TabStop = True
        Me.AtivoRadioButton.Text = "Ativo"
        Me.AtivoRadioButton.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(12, 76)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(66, 32)
        Me.F9Button.TabIndex = 7
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(314, 2)
        Me.Label2.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(314, 2)
        Me.Label3.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 112)
        Me.Label4.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(320, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 112)
        Me.Label5.TabIndex = 13
        '
        'busuario
        '
        Me.busuario.BackColor = System.Drawing.SystemColors.Window
        Me.busuario.Location = New System.Drawing.Point(12, 43)
        Me.busuario.Margin = New System.Windows.Forms.Padding(4)
        Me.busuario.Name = "busuario"
        Me.busuario.Size = New System.Drawing.Size(301, 20)
        Me.busuario.TabIndex = 5
        '
        'FormPesquisa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(327, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.InativoRadioButton)
        Me.Controls.Add(Me.AtivoRadioButton)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.UsuarioLabel)
        Me.Controls.Add(Me.UsuarioTextBox)
        Me.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximumSize = New System.Drawing.Size(343, 161)
        Me.MinimumSize = New System.Drawing.Size(343, 161)
        Me.Name = "FormPesquisa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UsuarioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UsuarioLabel As System.Windows.Forms.Label
    Friend WithEvents InativoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AtivoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents busuario As System.Windows.Forms.TextBox
End Class
