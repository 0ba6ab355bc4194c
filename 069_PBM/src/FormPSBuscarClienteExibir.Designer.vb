<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPSBuscarClienteExibir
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPSBuscarClienteExibir))
        Me.ComboBoxPlanos = New System.Windows.Forms.ComboBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblComunicado = New System.Windows.Forms.Label()
        Me.rtbComunicado = New System.Windows.Forms.RichTextBox()
        Me.PictureBoxCarteirinha = New System.Windows.Forms.PictureBox()
        Me.RadioButtonDscFolhaSim = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDscFolhaNao = New System.Windows.Forms.RadioButton()
        Me.LabelDscFolha = New System.Windows.Forms.Label()
        Me.LabelDtNascto = New System.Windows.Forms.Label()
        Me.MaskedTextBoxDtNascto = New System.Windows.Forms.MaskedTextBox()
        Me.LabelIdentificacao = New System.Windows.Forms.Label()
        Me.TextBoxIdentificacao = New System.Windows.Forms.TextBox()
        CType(Me.PictureBoxCarteirinha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboBoxPlanos
        '
        Me.ComboBoxPlanos.FormattingEnabled = True
        Me.ComboBoxPlanos.Location = New System.Drawing.Point(17, 14)
        Me.ComboBoxPlanos.Name = "ComboBoxPlanos"
        Me.ComboBoxPlanos.Size = New System.Drawing.Size(726, 21)
        Me.ComboBoxPlanos.TabIndex = 0
        '
        'F12Button
        '
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(121, 367)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 38)
        Me.F12Button.TabIndex = 11
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(42, 367)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 38)
        Me.F9Button.TabIndex = 10
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblComunicado
        '
        Me.lblComunicado.AutoSize = True
        Me.lblComunicado.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComunicado.Location = New System.Drawing.Point(248, 312)
        Me.lblComunicado.Name = "lblComunicado"
        Me.lblComunicado.Size = New System.Drawing.Size(65, 13)
        Me.lblComunicado.TabIndex = 8
        Me.lblComunicado.Text = "Comunicado"
        '
        'rtbComunicado
        '
        Me.rtbComunicado.Location = New System.Drawing.Point(251, 328)
        Me.rtbComunicado.Name = "rtbComunicado"
        Me.rtbComunicado.Size = New System.Drawing.Size(492, 77)
        Me.rtbComunicado.TabIndex = 9
        Me.rtbComunicado.Text = "[rtbComunicado]"
        '
        'PictureBoxCarteirinha
        '
        Me.PictureBoxCarteirinha.Location = New System.Drawing.Point(251, 41)
        Me.PictureBoxCarteirinha.Name = "PictureBoxCarteirinha"
        Me.PictureBoxCarteirinha.Size = New System.Drawing.Size(492, 260)
        Me.PictureBoxCarteirinha.TabIndex = 12
        Me.PictureBoxCarteirinha.TabStop = False
        '
        'RadioButtonDscFolhaSim
        '
        Me.RadioButtonDscFolhaSim.AutoSize = True
        Me.RadioButtonDscFolhaSim.Location = New System.Drawing.Point(196, 80)
        Me.RadioButtonDscFolhaSim.Name = "RadioButtonDscFolhaSim"
        Me.RadioButtonDscFolhaSim.Size = New System.Drawing.Size(42, 17)
        Me.RadioButtonDscFolhaSim.TabIndex = 5
        Me.RadioButtonDscFolhaSim.TabStop = True
        Me.RadioButtonDscFolhaSim.Text = "Sim"
        Me.RadioButtonDscFolhaSim.UseVisualStyleBackColor = True
        '
        'RadioButtonDscFolhaNao
        '
        Me.RadioButtonDscFolhaNao.AutoSize = True
        Me.RadioButtonDscFolhaNao.Location = New System.Drawing.Point(147, 80)
        Me.RadioButtonDscFolhaNao.Name = "RadioButtonDscFolhaNao"
        Me.RadioButtonDscFolhaNao.Size = New System.Drawing.Size(45, 17)
        Me.RadioButtonDscFolhaNao.TabIndex = 4
        Me.RadioButtonDscFolhaNao.TabStop = True
        Me.RadioButtonDscFolhaNao.Text = "Não"
        Me.RadioButtonDscFolhaNao.UseVisualStyleBackColor = True
        '
        'LabelDscFolha
        '
        Me.LabelDscFolha.AutoSize = True
        Me.LabelDscFolha.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDscFolha.Location = New System.Drawing.Point(14, 82)
        Me.LabelDscFolha.Name = "LabelDscFolha"
        Me.LabelDscFolha.Size = New System.Drawing.Size(98, 13)
        Me.LabelDscFolha.TabIndex = 3
        Me.LabelDscFolha.Text = "Desconto em Folha"
        '
        'LabelDtNascto
        '
        Me.LabelDtNascto.AutoSize = True
        Me.LabelDtNascto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDtNascto.Location = New System.Drawing.Point(14, 114)
        Me.LabelDtNascto.Name = "LabelDtNascto"
        Me.LabelDtNascto.Size = New System.Drawing.Size(76, 13)
        Me.LabelDtNascto.TabIndex = 6
        Me.LabelDtNascto.Text = "Dt Nascimento"
        '
        'MaskedTextBoxDtNascto
        '
        Me.MaskedTextBoxDtNascto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MaskedTextBoxDtNascto.Location = New System.Drawing.Point(147, 107)
        Me.MaskedTextBoxDtNascto.Mask = "00/00/0000"
        Me.MaskedTextBoxDtNascto.Name = "MaskedTextBoxDtNascto"
        Me.MaskedTextBoxDtNascto.Size = New System.Drawing.Size(91, 20)
        Me.MaskedTextBoxDtNascto.TabIndex = 7
        Me.MaskedTextBoxDtNascto.ValidatingType = GetType(Date)
        '
        'LabelIdentificacao
        '
        Me.LabelIdentificacao.AutoSize = True
        Me.LabelIdentificacao.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIdentificacao.Location = New System.Drawing.Point(14, 52)
        Me.LabelIdentificacao.Name = "LabelIdentificacao"
        Me.LabelIdentificacao.Size = New System.Drawing.Size(69, 13)
        Me.LabelIdentificacao.TabIndex = 1
        Me.LabelIdentificacao.Text = "Identificação"
        '
        'TextBoxIdentificacao
        '
        Me.TextBoxIdentificacao.Location = New System.Drawing.Point(121, 49)
        Me.TextBoxIdentificacao.Name = "TextBoxIdentificacao"
        Me.TextBoxIdentificacao.Size = New System.Drawing.Size(117, 20)
        Me.TextBoxIdentificacao.TabIndex = 2
        '
        'FormPSBuscarClienteExibir
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(755, 423)
        Me.Controls.Add(Me.TextBoxIdentificacao)
        Me.Controls.Add(Me.LabelIdentificacao)
        Me.Controls.Add(Me.MaskedTextBoxDtNascto)
        Me.Controls.Add(Me.LabelDtNascto)
        Me.Controls.Add(Me.RadioButtonDscFolhaSim)
        Me.Controls.Add(Me.RadioButtonDscFolhaNao)
        Me.Controls.Add(Me.LabelDscFolha)
        Me.Controls.Add(Me.PictureBoxCarteirinha)
        Me.Controls.Add(Me.rtbComunicado)
        Me.Controls.Add(Me.lblComunicado)
        Me.Controls.Add(Me.ComboBoxPlanos)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.MinimizeBox = False
        Me.Name = "FormPSBuscarClienteExibir"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Plano(s)"
        CType(Me.PictureBoxCarteirinha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ComboBoxPlanos As System.Windows.Forms.ComboBox
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents lblComunicado As System.Windows.Forms.Label
    Friend WithEvents rtbComunicado As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBoxCarteirinha As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButtonDscFolhaSim As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDscFolhaNao As System.Windows.Forms.RadioButton
    Friend WithEvents LabelDscFolha As System.Windows.Forms.Label
    Friend WithEvents LabelDtNascto As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxDtNascto As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelIdentificacao As System.Windows.Forms.Label
    Friend WithEvents TextBoxIdentificacao As System.Windows.Forms.TextBox
End Class
