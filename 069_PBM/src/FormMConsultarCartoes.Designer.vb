<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMConsultarCartoes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMConsultarCartoes))
        Me.ComboBoxConveniado = New System.Windows.Forms.ComboBox()
        Me.lblConveniado = New System.Windows.Forms.Label()
        Me.lblEmpresa_Nome = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblCartao_Lib = New System.Windows.Forms.Label()
        Me.lblEmpresa_Lib = New System.Windows.Forms.Label()
        Me.lblTitular_Lib = New System.Windows.Forms.Label()
        Me.lblTitular_Nome = New System.Windows.Forms.Label()
        Me.lblStatus_Cartao = New System.Windows.Forms.Label()
        Me.lblCartao_Numero = New System.Windows.Forms.Label()
        Me.lblFidelidade = New System.Windows.Forms.Label()
        Me.lblTitular_LimiteMes = New System.Windows.Forms.Label()
        Me.txtFidelidade = New System.Windows.Forms.TextBox()
        Me.txtTitular_LimiteMes = New System.Windows.Forms.TextBox()
        Me.lblSaldo_Devedor = New System.Windows.Forms.Label()
        Me.lblObsConveniado = New System.Windows.Forms.Label()
        Me.lblSaldo_Pontos = New System.Windows.Forms.Label()
        Me.lblCartao_Importacao = New System.Windows.Forms.Label()
        Me.lblObsEmpresa = New System.Windows.Forms.Label()
        Me.lblSaldo_Restante = New System.Windows.Forms.Label()
        Me.lblTitular_Matricula = New System.Windows.Forms.Label()
        Me.txtEmpresa_Nome = New System.Windows.Forms.TextBox()
        Me.txtTitular_Nome = New System.Windows.Forms.TextBox()
        Me.txtCartao_Numero = New System.Windows.Forms.TextBox()
        Me.txtSaldo_Pontos = New System.Windows.Forms.TextBox()
        Me.txtTitular_Matricula = New System.Windows.Forms.TextBox()
        Me.txtCartao_Importacao = New System.Windows.Forms.TextBox()
        Me.txtSaldo_Devedor = New System.Windows.Forms.TextBox()
        Me.txtSaldo_Restante = New System.Windows.Forms.TextBox()
        Me.rtbObsEmpresa = New System.Windows.Forms.RichTextBox()
        Me.rtbObsConveniado = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'ComboBoxConveniado
        '
        Me.ComboBoxConveniado.FormattingEnabled = True
        Me.ComboBoxConveniado.Location = New System.Drawing.Point(15, 25)
        Me.ComboBoxConveniado.Name = "ComboBoxConveniado"
        Me.ComboBoxConveniado.Size = New System.Drawing.Size(563, 21)
        Me.ComboBoxConveniado.TabIndex = 0
        '
        'lblConveniado
        '
        Me.lblConveniado.AutoSize = True
        Me.lblConveniado.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConveniado.Location = New System.Drawing.Point(12, 9)
        Me.lblConveniado.Name = "lblConveniado"
        Me.lblConveniado.Size = New System.Drawing.Size(77, 13)
        Me.lblConveniado.TabIndex = 15
        Me.lblConveniado.Text = "Conveniado(s)"
        '
        'lblEmpresa_Nome
        '
        Me.lblEmpresa_Nome.AutoSize = True
        Me.lblEmpresa_Nome.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpresa_Nome.Location = New System.Drawing.Point(12, 66)
        Me.lblEmpresa_Nome.Name = "lblEmpresa_Nome"
        Me.lblEmpresa_Nome.Size = New System.Drawing.Size(48, 13)
        Me.lblEmpresa_Nome.TabIndex = 17
        Me.lblEmpresa_Nome.Text = "Empresa"
        '
        'F12Button
        '
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(300, 361)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 38)
        Me.F12Button.TabIndex = 14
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
        Me.F9Button.Location = New System.Drawing.Point(215, 361)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 38)
        Me.F9Button.TabIndex = 13
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblCartao_Lib
        '
        Me.lblCartao_Lib.AutoSize = True
        Me.lblCartao_Lib.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCartao_Lib.Location = New System.Drawing.Point(93, 9)
        Me.lblCartao_Lib.Name = "lblCartao_Lib"
        Me.lblCartao_Lib.Size = New System.Drawing.Size(77, 13)
        Me.lblCartao_Lib.TabIndex = 16
        Me.lblCartao_Lib.Text = "[lblCartao_Lib]"
        '
        'lblEmpresa_Lib
        '
        Me.lblEmpresa_Lib.AutoSize = True
        Me.lblEmpresa_Lib.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpresa_Lib.Location = New System.Drawing.Point(93, 66)
        Me.lblEmpresa_Lib.Name = "lblEmpresa_Lib"
        Me.lblEmpresa_Lib.Size = New System.Drawing.Size(85, 13)
        Me.lblEmpresa_Lib.TabIndex = 18
        Me.lblEmpresa_Lib.Text = "[lblEmpresa_Lib]"
        '
        'lblTitular_Lib
        '
        Me.lblTitular_Lib.AutoSize = True
        Me.lblTitular_Lib.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitular_Lib.Location = New System.Drawing.Point(93, 104)
        Me.lblTitular_Lib.Name = "lblTitular_Lib"
        Me.lblTitular_Lib.Size = New System.Drawing.Size(74, 13)
        Me.lblTitular_Lib.TabIndex = 21
        Me.lblTitular_Lib.Text = "[lblTitular_Lib]"
        '
        'lblTitular_Nome
        '
        Me.lblTitular_Nome.AutoSize = True
        Me.lblTitular_Nome.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitular_Nome.Location = New System.Drawing.Point(12, 104)
        Me.lblTitular_Nome.Name = "lblTitular_Nome"
        Me.lblTitular_Nome.Size = New System.Drawing.Size(37, 13)
        Me.lblTitular_Nome.TabIndex = 20
        Me.lblTitular_Nome.Text = "Titular"
        '
        'lblStatus_Cartao
        '
        Me.lblStatus_Cartao.AutoSize = True
        Me.lblStatus_Cartao.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus_Cartao.Location = New System.Drawing.Point(93, 143)
        Me.lblStatus_Cartao.Name = "lblStatus_Cartao"
        Me.lblStatus_Cartao.Size = New System.Drawing.Size(95, 13)
        Me.lblStatus_Cartao.TabIndex = 24
        Me.lblStatus_Cartao.Text = "[lblStatus_Cartao]"
        '
        'lblCartao_Numero
        '
        Me.lblCartao_Numero.AutoSize = True
        Me.lblCartao_Numero.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCartao_Numero.Location = New System.Drawing.Point(12, 143)
        Me.lblCartao_Numero.Name = "lblCartao_Numero"
        Me.lblCartao_Numero.Size = New System.Drawing.Size(60, 13)
        Me.lblCartao_Numero.TabIndex = 23
        Me.lblCartao_Numero.Text = "Cartão N.o"
        '
        'lblFidelidade
        '
        Me.lblFidelidade.AutoSize = True
        Me.lblFidelidade.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFidelidade.Location = New System.Drawing.Point(12, 181)
        Me.lblFidelidade.Name = "lblFidelidade"
        Me.lblFidelidade.Size = New System.Drawing.Size(55, 13)
        Me.lblFidelidade.TabIndex = 25
        Me.lblFidelidade.Text = "Fidelidade"
        '
        'lblTitular_LimiteMes
        '
        Me.lblTitular_LimiteMes.AutoSize = True
        Me.lblTitular_LimiteMes.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitular_LimiteMes.Location = New System.Drawing.Point(12, 222)
        Me.lblTitular_LimiteMes.Name = "lblTitular_LimiteMes"
        Me.lblTitular_LimiteMes.Size = New System.Drawing.Size(34, 13)
        Me.lblTitular_LimiteMes.TabIndex = 27
        Me.lblTitular_LimiteMes.Text = "Limite"
        '
        'txtFidelidade
        '
        Me.txtFidelidade.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFidelidade.Location = New System.Drawing.Point(15, 197)
        Me.txtFidelidade.Name = "txtFidelidade"
        Me.txtFidelidade.Size = New System.Drawing.Size(52, 20)
        Me.txtFidelidade.TabIndex = 6
        Me.txtFidelidade.Text = "[txtFidelidade]"
        '
        'txtTitular_LimiteMes
        '
        Me.txtTitular_LimiteMes.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitular_LimiteMes.Location = New System.Drawing.Point(15, 238)
        Me.txtTitular_LimiteMes.Name = "txtTitular_LimiteMes"
        Me.txtTitular_LimiteMes.Size = New System.Drawing.Size(100, 20)
        Me.txtTitular_LimiteMes.TabIndex = 8
        Me.txtTitular_LimiteMes.Text = "[txtTitular_LimiteMes]"
        '
        'lblSaldo_Devedor
        '
        Me.lblSaldo_Devedor.AutoSize = True
        Me.lblSaldo_Devedor.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaldo_Devedor.Location = New System.Drawing.Point(297, 222)
        Me.lblSaldo_Devedor.Name = "lblSaldo_Devedor"
        Me.lblSaldo_Devedor.Size = New System.Drawing.Size(77, 13)
        Me.lblSaldo_Devedor.TabIndex = 28
        Me.lblSaldo_Devedor.Text = "Saldo Devedor"
        '
        'lblObsConveniado
        '
        Me.lblObsConveniado.AutoSize = True
        Me.lblObsConveniado.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblObsConveniado.Location = New System.Drawing.Point(297, 261)
        Me.lblObsConveniado.Name = "lblObsConveniado"
        Me.lblObsConveniado.Size = New System.Drawing.Size(130, 13)
        Me.lblObsConveniado.TabIndex = 31
        Me.lblObsConveniado.Text = "Observações Conveniado"
        '
        'lblSaldo_Pontos
        '
        Me.lblSaldo_Pontos.AutoSize = True
        Me.lblSaldo_Pontos.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaldo_Pontos.Location = New System.Drawing.Point(73, 181)
        Me.lblSaldo_Pontos.Name = "lblSaldo_Pontos"
        Me.lblSaldo_Pontos.Size = New System.Drawing.Size(69, 13)
        Me.lblSaldo_Pontos.TabIndex = 26
        Me.lblSaldo_Pontos.Text = "Saldo Pontos"
        '
        'lblCartao_Importacao
        '
        Me.lblCartao_Importacao.AutoSize = True
        Me.lblCartao_Importacao.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCartao_Importacao.Location = New System.Drawing.Point(452, 143)
        Me.lblCartao_Importacao.Name = "lblCartao_Importacao"
        Me.lblCartao_Importacao.Size = New System.Drawing.Size(69, 13)
        Me.lblCartao_Importacao.TabIndex = 22
        Me.lblCartao_Importacao.Text = "Cód. Import."
        '
        'lblObsEmpresa
        '
        Me.lblObsEmpresa.AutoSize = True
        Me.lblObsEmpresa.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblObsEmpresa.Location = New System.Drawing.Point(15, 261)
        Me.lblObsEmpresa.Name = "lblObsEmpresa"
        Me.lblObsEmpresa.Size = New System.Drawing.Size(114, 13)
        Me.lblObsEmpresa.TabIndex = 30
        Me.lblObsEmpresa.Text = "Observações Empresa"
        '
        'lblSaldo_Restante
        '
        Me.lblSaldo_Restante.AutoSize = True
        Me.lblSaldo_Restante.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaldo_Restante.Location = New System.Drawing.Point(472, 222)
        Me.lblSaldo_Restante.Name = "lblSaldo_Restante"
        Me.lblSaldo_Restante.Size = New System.Drawing.Size(80, 13)
        Me.lblSaldo_Restante.TabIndex = 29
        Me.lblSaldo_Restante.Text = "Saldo Restante"
        '
        'lblTitular_Matricula
        '
        Me.lblTitular_Matricula.AutoSize = True
        Me.lblTitular_Matricula.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitular_Matricula.Location = New System.Drawing.Point(332, 143)
        Me.lblTitular_Matricula.Name = "lblTitular_Matricula"
        Me.lblTitular_Matricula.Size = New System.Drawing.Size(85, 13)
        Me.lblTitular_Matricula.TabIndex = 19
        Me.lblTitular_Matricula.Text = "Chapa/Matrícula"
        '
        'txtEmpresa_Nome
        '
        Me.txtEmpresa_Nome.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmpresa_Nome.Location = New System.Drawing.Point(15, 82)
        Me.txtEmpresa_Nome.Name = "txtEmpresa_Nome"
        Me.txtEmpresa_Nome.Size = New System.Drawing.Size(252, 20)
        Me.txtEmpresa_Nome.TabIndex = 1
        Me.txtEmpresa_Nome.Text = "[txtEmpresa_Nome]"
        '
        'txtTitular_Nome
        '
        Me.txtTitular_Nome.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitular_Nome.Location = New System.Drawing.Point(15, 119)
        Me.txtTitular_Nome.Name = "txtTitular_Nome"
        Me.txtTitular_Nome.Size = New System.Drawing.Size(252, 20)
        Me.txtTitular_Nome.TabIndex = 2
        Me.txtTitular_Nome.Text = "[txtTitular_Nome]"
        '
        'txtCartao_Numero
        '
        Me.txtCartao_Numero.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCartao_Numero.Location = New System.Drawing.Point(15, 158)
        Me.txtCartao_Numero.Name = "txtCartao_Numero"
        Me.txtCartao_Numero.Size = New System.Drawing.Size(120, 20)
        Me.txtCartao_Numero.TabIndex = 3
        Me.txtCartao_Numero.Text = "[txtCartao_Numero]"
        '
        'txtSaldo_Pontos
        '
        Me.txtSaldo_Pontos.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaldo_Pontos.Location = New System.Drawing.Point(76, 197)
        Me.txtSaldo_Pontos.Name = "txtSaldo_Pontos"
        Me.txtSaldo_Pontos.Size = New System.Drawing.Size(59, 20)
        Me.txtSaldo_Pontos.TabIndex = 7
        Me.txtSaldo_Pontos.Text = "[txtSaldo_Pontos]"
        '
        'txtTitular_Matricula
        '
        Me.txtTitular_Matricula.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitular_Matricula.Location = New System.Drawing.Point(335, 159)
        Me.txtTitular_Matricula.Name = "txtTitular_Matricula"
        Me.txtTitular_Matricula.Size = New System.Drawing.Size(109, 20)
        Me.txtTitular_Matricula.TabIndex = 4
        Me.txtTitular_Matricula.Text = "[txtTitular_Matricula]"
        '
        'txtCartao_Importacao
        '
        Me.txtCartao_Importacao.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCartao_Importacao.Location = New System.Drawing.Point(455, 158)
        Me.txtCartao_Importacao.Name = "txtCartao_Importacao"
        Me.txtCartao_Importacao.Size = New System.Drawing.Size(120, 20)
        Me.txtCartao_Importacao.TabIndex = 5
        Me.txtCartao_Importacao.Text = "[txtCartao_Importacao]"
        '
        'txtSaldo_Devedor
        '
        Me.txtSaldo_Devedor.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaldo_Devedor.Location = New System.Drawing.Point(300, 238)
        Me.txtSaldo_Devedor.Name = "txtSaldo_Devedor"
        Me.txtSaldo_Devedor.Size = New System.Drawing.Size(100, 20)
        Me.txtSaldo_Devedor.TabIndex = 9
        Me.txtSaldo_Devedor.Text = "[txtSaldo_Devedor]"
        '
        'txtSaldo_Restante
        '
        Me.txtSaldo_Restante.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaldo_Restante.Location = New System.Drawing.Point(475, 238)
        Me.txtSaldo_Restante.Name = "txtSaldo_Restante"
        Me.txtSaldo_Restante.Size = New System.Drawing.Size(100, 20)
        Me.txtSaldo_Restante.TabIndex = 10
        Me.txtSaldo_Restante.Text = "[txtSaldo_Restante]"
        '
        'rtbObsEmpresa
        '
        Me.rtbObsEmpresa.Location = New System.Drawing.Point(18, 277)
        Me.rtbObsEmpresa.Name = "rtbObsEmpresa"
        Me.rtbObsEmpresa.Size = New System.Drawing.Size(272, 77)
        Me.rtbObsEmpresa.TabIndex = 11
        Me.rtbObsEmpresa.Text = "[rtbObsEmpresa]"
        '
        'rtbObsConveniado
        '
        Me.rtbObsConveniado.Location = New System.Drawing.Point(300, 277)
        Me.rtbObsConveniado.Name = "rtbObsConveniado"
        Me.rtbObsConveniado.Size = New System.Drawing.Size(275, 77)
        Me.rtbObsConveniado.TabIndex = 12
        Me.rtbObsConveniado.Text = "[rtbObsConveniado]"
        '
        'FormMConsultarCartoes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(590, 412)
        Me.Controls.Add(Me.rtbObsConveniado)
        Me.Controls.Add(Me.rtbObsEmpresa)
        Me.Controls.Add(Me.txtSaldo_Restante)
        Me.Controls.Add(Me.txtSaldo_Devedor)
        Me.Controls.Add(Me.txtCartao_Importacao)
        Me.Controls.Add(Me.txtTitular_Matricula)
        Me.Controls.Add(Me.txtSaldo_Pontos)
        Me.Controls.Add(Me.txtCartao_Numero)
        Me.Controls.Add(Me.txtTitular_Nome)
        Me.Controls.Add(Me.txtEmpresa_Nome)
        Me.Controls.Add(Me.lblSaldo_Devedor)
        Me.Controls.Add(Me.lblObsConveniado)
        Me.Controls.Add(Me.lblSaldo_Pontos)
        Me.Controls.Add(Me.lblCartao_Importacao)
        Me.Controls.Add(Me.lblObsEmpresa)
        Me.Controls.Add(Me.lblSaldo_Restante)
        Me.Controls.Add(Me.lblTitular_Matricula)
        Me.Controls.Add(Me.txtTitular_LimiteMes)
        Me.Controls.Add(Me.txtFidelidade)
        Me.Controls.Add(Me.lblTitular_LimiteMes)
        Me.Controls.Add(Me.lblFidelidade)
        Me.Controls.Add(Me.lblStatus_Cartao)
        Me.Controls.Add(Me.lblCartao_Numero)
        Me.Controls.Add(Me.lblTitular_Lib)
        Me.Controls.Add(Me.lblTitular_Nome)
        Me.Controls.Add(Me.lblEmpresa_Lib)
        Me.Controls.Add(Me.lblCartao_Lib)
        Me.Controls.Add(Me.ComboBoxConveniado)
        Me.Controls.Add(Me.lblConveniado)
        Me.Controls.Add(Me.lblEmpresa_Nome)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.MinimizeBox = False
        Me.Name = "FormMConsultarCartoes"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Conveniado(s)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ComboBoxConveniado As ComboBox
    Friend WithEvents lblConveniado As Label
    Friend WithEvents lblEmpresa_Nome As Label
    Public WithEvents F12Button As Button
    Public WithEvents F9Button As Button
    Friend WithEvents lblCartao_Lib As Label
    Friend WithEvents lblEmpresa_Lib As Label
    Friend WithEvents lblTitular_Lib As Label
    Friend WithEvents lblTitular_Nome As Label
    Friend WithEvents lblStatus_Cartao As Label
    Friend WithEvents lblCartao_Numero As Label
    Friend WithEvents lblFidelidade As Label
    Friend WithEvents lblTitular_LimiteMes As Label
    Friend WithEvents txtFidelidade As TextBox
    Friend WithEvents txtTitular_LimiteMes As TextBox
    Friend WithEvents lblSaldo_Devedor As Label
    Friend WithEvents lblObsConveniado As Label
    Friend WithEvents lblSaldo_Pontos As Label
    Friend WithEvents lblCartao_Importacao As Label
    Friend WithEvents lblObsEmpresa As Label
    Friend WithEvents lblSaldo_Restante As Label
    Friend WithEvents lblTitular_Matricula As Label
    Friend WithEvents txtEmpresa_Nome As TextBox
    Friend WithEvents txtTitular_Nome As TextBox
    Friend WithEvents txtCartao_Numero As TextBox
    Friend WithEvents txtSaldo_Pontos As TextBox
    Friend WithEvents txtTitular_Matricula As TextBox
    Friend WithEvents txtCartao_Importacao As TextBox
    Friend WithEvents txtSaldo_Devedor As TextBox
    Friend WithEvents txtSaldo_Restante As TextBox
    Friend WithEvents rtbObsEmpresa As RichTextBox
    Friend WithEvents rtbObsConveniado As RichTextBox
End Class
