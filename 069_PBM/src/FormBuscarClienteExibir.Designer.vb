<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBuscarClienteExibir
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBuscarClienteExibir))
        Me.ComboBoxConveniado = New System.Windows.Forms.ComboBox()
        Me.lblConveniado = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblNumero_Cartao = New System.Windows.Forms.Label()
        Me.lblTelefone = New System.Windows.Forms.Label()
        Me.lblEndereco = New System.Windows.Forms.Label()
        Me.lblCPF = New System.Windows.Forms.Label()
        Me.txtNumero_Cartao = New System.Windows.Forms.TextBox()
        Me.txtCPF = New System.Windows.Forms.TextBox()
        Me.txtTelefone = New System.Windows.Forms.TextBox()
        Me.rtbEndereco = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        'ComboBoxConveniado
        Me.ComboBoxConveniado.FormattingEnabled = True
        Me.ComboBoxConveniado.Location = New System.Drawing.Point(15, 25)
        Me.ComboBoxConveniado.Name = "ComboBoxConveniado"
        Me.ComboBoxConveniado.Size = New System.Drawing.Size(429, 21)
        Me.ComboBoxConveniado.TabIndex = 1
        'lblConveniado
        Me.lblConveniado.AutoSize = True
        Me.lblConveniado.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConveniado.Location = New System.Drawing.Point(12, 9)
        Me.lblConveniado.Name = "lblConveniado"
        Me.lblConveniado.Size = New System.Drawing.Size(77, 13)
        Me.lblConveniado.TabIndex = 0
        Me.lblConveniado.Text = "Conveniado(s)"
        'F12Button
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(249, 234)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 38)
        Me.F12Button.TabIndex = 11
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        'F9Button
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(164, 234)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 38)
        Me.F9Button.TabIndex = 10
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        'lblNumero_Cartao
        Me.lblNumero_Cartao.AutoSize = True
        Me.lblNumero_Cartao.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumero_Cartao.Location = New System.Drawing.Point(12, 58)
        Me.lblNumero_Cartao.Name = "lblNumero_Cartao"
        Me.lblNumero_Cartao.Size = New System.Drawing.Size(60, 13)
        Me.lblNumero_Cartao.TabIndex = 2
        Me.lblNumero_Cartao.Text = "Cartão N.o"
        'lblTelefone
        Me.lblTelefone.AutoSize = True
        Me.lblTelefone.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTelefone.Location = New System.Drawing.Point(321, 58)
        Me.lblTelefone.Name = "lblTelefone"
        Me.lblTelefone.Size = New System.Drawing.Size(49, 13)
        Me.lblTelefone.TabIndex = 6
        Me.lblTelefone.Text = "Telefone"
        'lblEndereco
        Me.lblEndereco.AutoSize = True
        Me.lblEndereco.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndereco.Location = New System.Drawing.Point(12, 115)
        Me.lblEndereco.Name = "lblEndereco"
        Me.lblEndereco.Size = New System.Drawing.Size(52, 13)
        Me.lblEndereco.TabIndex = 8
        Me.lblEndereco.Text = "Endereço"
        'lblCPF
        Me.lblCPF.AutoSize = True
        Me.lblCPF.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPF.Location = New System.Drawing.Point(201, 58)
        Me.lblCPF.Name = "lblCPF"
        Me.lblCPF.Size = New System.Drawing.Size(26, 13)
        Me.lblCPF.TabIndex = 4
        Me.lblCPF.Text = "CPF"
        'txtNumero_Cartao
        Me.txtNumero_Cartao.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumero_Cartao.Location = New System.Drawing.Point(15, 73)
        Me.txtNumero_Cartao.Name = "txtNumero_Cartao"
        Me.txtNumero_Cartao.Size = New System.Drawing.Size(120, 20)
        Me.txtNumero_Cartao.TabIndex = 3
        Me.txtNumero_Cartao.Text = "[txtNumero_Cartao]"
        'txtCPF
        Me.txtCPF.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCPF.Location = New System.Drawing.Point(204, 73)
        Me.txtCPF.Name = "txtCPF"
        Me.txtCPF.Size = New System.Drawing.Size(109, 20)
        Me.txtCPF.TabIndex = 5
        Me.txtCPF.Text = "[txtCPF]"
        'txtTelefone
        Me.txtTelefone.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTelefone.Location = New System.Drawing.Point(324, 73)
        Me.txtTelefone.Name = "txtTelefone"
        Me.txtTelefone.Size = New System.Drawing.Size(120, 20)
        Me.txtTelefone.TabIndex = 7
        Me.txtTelefone.Text = "[txtTelefone]"
        'rtbEndereco
        Me.rtbEndereco.Location = New System.Drawing.Point(15, 131)
        Me.rtbEndereco.Name = "rtbEndereco"
        Me.rtbEndereco.Size = New System.Drawing.Size(272, 77)
        Me.rtbEndereco.TabIndex = 9
        Me.rtbEndereco.Text = "[rtbEndereco]"
        'FormBuscarClienteExibir
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(463, 288)
        Me.Controls.Add(Me.rtbEndereco)
        Me.Controls.Add(Me.txtTelefone)
        Me.Controls.Add(Me.txtCPF)
        Me.Controls.Add(Me.txtNumero_Cartao)
        Me.Controls.Add(Me.lblTelefone)
        Me.Controls.Add(Me.lblEndereco)
        Me.Controls.Add(Me.lblCPF)
        Me.Controls.Add(Me.lblNumero_Cartao)
        Me.Controls.Add(Me.ComboBoxConveniado)
        Me.Controls.Add(Me.lblConveniado)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.MinimizeBox = False
        Me.Name = "FormBuscarClienteExibir"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Conveniado(s)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ComboBoxConveniado As ComboBox
    Friend WithEvents lblConveniado As Label
    Public WithEvents F12Button As Button
    Public WithEvents F9Button As Button
    Friend WithEvents lblNumero_Cartao As Label
    Friend WithEvents lblTelefone As Label
    Friend WithEvents lblEndereco As Label
    Friend WithEvents lblCPF As Label
    Friend WithEvents txtNumero_Cartao As TextBox
    Friend WithEvents txtCPF As TextBox
    Friend WithEvents txtTelefone As TextBox
    Friend WithEvents rtbEndereco As RichTextBox
End Class
