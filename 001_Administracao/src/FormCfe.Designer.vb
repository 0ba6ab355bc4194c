<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormCfe
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCfe))
        Me.VendaTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ControleTextBox = New System.Windows.Forms.TextBox()
        Me.CpfCnpjTextBox = New System.Windows.Forms.TextBox()
        Me.CPFCnpjLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.ProtocoloTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ProtocoloLabel = New System.Windows.Forms.Label()
        Me.SerieTextBox = New System.Windows.Forms.TextBox()
        Me.SerieLabel = New System.Windows.Forms.Label()
        Me.ChaveMaskTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'VendaTextBox
        '
        Me.VendaTextBox.AccessibleDescription = ""
        Me.VendaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.VendaTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendaTextBox.Location = New System.Drawing.Point(16, 32)
        Me.VendaTextBox.MaxLength = 7
        Me.VendaTextBox.Name = "VendaTextBox"
        Me.VendaTextBox.Size = New System.Drawing.Size(91, 29)
        Me.VendaTextBox.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 19)
        Me.Label9.TabIndex = 242
        Me.Label9.Text = "Venda"
        '
        'ControleTextBox
        '
        Me.ControleTextBox.AccessibleDescription = ""
        Me.ControleTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ControleTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControleTextBox.Location = New System.Drawing.Point(16, 85)
        Me.ControleTextBox.MaxLength = 6
        Me.ControleTextBox.Name = "ControleTextBox"
        Me.ControleTextBox.Size = New System.Drawing.Size(91, 29)
        Me.ControleTextBox.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.ControleTextBox, "Nono Bloco da Chave de Acesso")
        '
        'CpfCnpjTextBox
        '
        Me.CpfCnpjTextBox.AccessibleDescription = ""
        Me.CpfCnpjTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CpfCnpjTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CpfCnpjTextBox.Location = New System.Drawing.Point(159, 32)
        Me.CpfCnpjTextBox.MaxLength = 19
        Me.CpfCnpjTextBox.Name = "CpfCnpjTextBox"
        Me.CpfCnpjTextBox.Size = New System.Drawing.Size(149, 29)
        Me.CpfCnpjTextBox.TabIndex = 1
        '
        'CPFCnpjLabel
        '
        Me.CPFCnpjLabel.AutoSize = True
        Me.CPFCnpjLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CPFCnpjLabel.Location = New System.Drawing.Point(155, 10)
        Me.CPFCnpjLabel.Name = "CPFCnpjLabel"
        Me.CPFCnpjLabel.Size = New System.Drawing.Size(90, 19)
        Me.CPFCnpjLabel.TabIndex = 246
        Me.CPFCnpjLabel.Text = "CPF/CNPJ"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(118, 19)
        Me.Label5.TabIndex = 247
        Me.Label5.Text = "Chave Acesso"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(425, 2)
        Me.Label1.TabIndex = 249
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 215)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(425, 2)
        Me.Label2.TabIndex = 250
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(5, 5)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 211)
        Me.Label6.TabIndex = 251
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(429, 4)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(2, 211)
        Me.Label7.TabIndex = 252
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(6, 173)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(425, 2)
        Me.Label8.TabIndex = 253
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.F12Button.Location = New System.Drawing.Point(221, 178)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(100, 35)
        Me.F12Button.TabIndex = 6
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.F9Button.Location = New System.Drawing.Point(117, 177)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(100, 35)
        Me.F9Button.TabIndex = 7
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'ProtocoloTextBox
        '
        Me.ProtocoloTextBox.AccessibleDescription = ""
        Me.ProtocoloTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ProtocoloTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProtocoloTextBox.Location = New System.Drawing.Point(159, 85)
        Me.ProtocoloTextBox.MaxLength = 20
        Me.ProtocoloTextBox.Name = "ProtocoloTextBox"
        Me.ProtocoloTextBox.Size = New System.Drawing.Size(149, 29)
        Me.ProtocoloTextBox.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 19)
        Me.Label3.TabIndex = 244
        Me.Label3.Text = "Número"
        '
        'ProtocoloLabel
        '
        Me.ProtocoloLabel.AutoSize = True
        Me.ProtocoloLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProtocoloLabel.Location = New System.Drawing.Point(155, 63)
        Me.ProtocoloLabel.Name = "ProtocoloLabel"
        Me.ProtocoloLabel.Size = New System.Drawing.Size(84, 19)
        Me.ProtocoloLabel.TabIndex = 257
        Me.ProtocoloLabel.Text = "Protocolo"
        '
        'SerieTextBox
        '
        Me.SerieTextBox.AccessibleDescription = ""
        Me.SerieTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.SerieTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerieTextBox.Location = New System.Drawing.Point(356, 32)
        Me.SerieTextBox.MaxLength = 3
        Me.SerieTextBox.Name = "SerieTextBox"
        Me.SerieTextBox.Size = New System.Drawing.Size(66, 29)
        Me.SerieTextBox.TabIndex = 2
        '
        'SerieLabel
        '
        Me.SerieLabel.AutoSize = True
        Me.SerieLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerieLabel.Location = New System.Drawing.Point(352, 10)
        Me.SerieLabel.Name = "SerieLabel"
        Me.SerieLabel.Size = New System.Drawing.Size(48, 19)
        Me.SerieLabel.TabIndex = 259
        Me.SerieLabel.Text = "Série"
        '
        'ChaveMaskTextBox
        '
        Me.ChaveMaskTextBox.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChaveMaskTextBox.Location = New System.Drawing.Point(16, 138)
        Me.ChaveMaskTextBox.Mask = "0000 0000 0000 0000 0000 0000 0000 0000 0000 0000 0000"
        Me.ChaveMaskTextBox.Name = "ChaveMaskTextBox"
        Me.ChaveMaskTextBox.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ChaveMaskTextBox.Size = New System.Drawing.Size(406, 29)
        Me.ChaveMaskTextBox.TabIndex = 5
        Me.ToolTip.SetToolTip(Me.ChaveMaskTextBox, "Chave de Acesso Impressa no Cupom. Informe e confirme com 'Enter'")
        '
        'FormCfe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 220)
        Me.ControlBox = False
        Me.Controls.Add(Me.ChaveMaskTextBox)
        Me.Controls.Add(Me.SerieLabel)
        Me.Controls.Add(Me.SerieTextBox)
        Me.Controls.Add(Me.ProtocoloLabel)
        Me.Controls.Add(Me.ProtocoloTextBox)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CPFCnpjLabel)
        Me.Controls.Add(Me.CpfCnpjTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ControleTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.VendaTextBox)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(450, 258)
        Me.MinimumSize = New System.Drawing.Size(450, 216)
        Me.Name = "FormCfe"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dados Cfe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents VendaTextBox As Windows.Forms.TextBox
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents ControleTextBox As Windows.Forms.TextBox
    Friend WithEvents CpfCnpjTextBox As Windows.Forms.TextBox
    Friend WithEvents CPFCnpjLabel As Windows.Forms.Label
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents Label8 As Windows.Forms.Label
    Public WithEvents F12Button As Windows.Forms.Button
    Public WithEvents F9Button As Windows.Forms.Button
    Friend WithEvents ProtocoloTextBox As Windows.Forms.TextBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents ProtocoloLabel As Windows.Forms.Label
    Friend WithEvents SerieTextBox As Windows.Forms.TextBox
    Friend WithEvents SerieLabel As Windows.Forms.Label
    Friend WithEvents ChaveMaskTextBox As Windows.Forms.MaskedTextBox
    Friend WithEvents ToolTip As Windows.Forms.ToolTip
End Class
