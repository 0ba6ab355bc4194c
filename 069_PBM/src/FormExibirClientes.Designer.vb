<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExibirClientes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExibirClientes))
        Me.ComboBoxConveniado = New System.Windows.Forms.ComboBox()
        Me.lblConveniado = New System.Windows.Forms.Label()
        Me.lblEmpresa_Nome = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblCartao_Numero = New System.Windows.Forms.Label()
        Me.lblFidelidade = New System.Windows.Forms.Label()
        Me.lblLimite = New System.Windows.Forms.Label()
        Me.txtFidelidade = New System.Windows.Forms.TextBox()
        Me.txtLimite = New System.Windows.Forms.TextBox()
        Me.lblporcentagemPagamentoVista = New System.Windows.Forms.Label()
        Me.lblDadosConveniado = New System.Windows.Forms.Label()
        Me.lblDadosFilial = New System.Windows.Forms.Label()
        Me.lblMensagemUsuario = New System.Windows.Forms.Label()
        Me.lblSaldo = New System.Windows.Forms.Label()
        Me.lblTitular_Matricula = New System.Windows.Forms.Label()
        Me.txtEmpresa_Nome = New System.Windows.Forms.TextBox()
        Me.txtCartao_Numero = New System.Windows.Forms.TextBox()
        Me.txtTitular_Matricula = New System.Windows.Forms.TextBox()
        Me.txtDadosFilial = New System.Windows.Forms.TextBox()
        Me.txtporcentagemPagamentoVista = New System.Windows.Forms.TextBox()
        Me.txtSaldo = New System.Windows.Forms.TextBox()
        Me.rtbMensagemUsuario = New System.Windows.Forms.RichTextBox()
        Me.rtbDadosConveniado = New System.Windows.Forms.RichTextBox()
        Me.ComboBoxSubsidios = New System.Windows.Forms.ComboBox()
        Me.LabelSubsidios = New System.Windows.Forms.Label()
        Me.LabelDependentes = New System.Windows.Forms.Label()
        Me.ComboBoxDependentes = New System.Windows.Forms.ComboBox()
        Me.LabelEntrega = New System.Windows.Forms.Label()
        Me.RadioButtonEntregaNao = New System.Windows.Forms.RadioButton()
        Me.RadioButtonEntregaSim = New System.Windows.Forms.RadioButton()
        Me.TextBoxParcelas = New System.Windows.Forms.TextBox()
        Me.LabelParcelas = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ComboBoxConveniado
        '
        Me.ComboBoxConveniado.FormattingEnabled = True
        Me.ComboBoxConveniado.Location = New System.Drawing.Point(15, 25)
        Me.ComboBoxConveniado.Name = "ComboBoxConveniado"
        Me.ComboBoxConveniado.Size = New System.Drawing.Size(563, 21)
        Me.ComboBoxConveniado.TabIndex = 1
        '
        'lblConveniado
        '
        Me.lblConveniado.AutoSize = True
        Me.lblConveniado.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConveniado.Location = New System.Drawing.Point(12, 9)
        Me.lblConveniado.Name = "lblConveniado"
        Me.lblConveniado.Size = New System.Drawing.Size(77, 13)
        Me.lblConveniado.TabIndex = 0
        Me.lblConveniado.Text = "Conveniado(s)"
        '
        'lblEmpresa_Nome
        '
        Me.lblEmpresa_Nome.AutoSize = True
        Me.lblEmpresa_Nome.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpresa_Nome.Location = New System.Drawing.Point(12, 176)
        Me.lblEmpresa_Nome.Name = "lblEmpresa_Nome"
        Me.lblEmpresa_Nome.Size = New System.Drawing.Size(48, 13)
        Me.lblEmpresa_Nome.TabIndex = 13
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
        Me.F12Button.TabIndex = 32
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
        Me.F9Button.TabIndex = 31
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblCartao_Numero
        '
        Me.lblCartao_Numero.AutoSize = True
        Me.lblCartao_Numero.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCartao_Numero.Location = New System.Drawing.Point(154, 208)
        Me.lblCartao_Numero.Name = "lblCartao_Numero"
        Me.lblCartao_Numero.Size = New System.Drawing.Size(60, 13)
        Me.lblCartao_Numero.TabIndex = 19
        Me.lblCartao_Numero.Text = "Cartão N.o"
        '
        'lblFidelidade
        '
        Me.lblFidelidade.AutoSize = True
        Me.lblFidelidade.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFidelidade.Location = New System.Drawing.Point(12, 208)
        Me.lblFidelidade.Name = "lblFidelidade"
        Me.lblFidelidade.Size = New System.Drawing.Size(55, 13)
        Me.lblFidelidade.TabIndex = 17
        Me.lblFidelidade.Text = "Fidelidade"
        '
        'lblLimite
        '
        Me.lblLimite.AutoSize = True
        Me.lblLimite.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLimite.Location = New System.Drawing.Point(12, 237)
        Me.lblLimite.Name = "lblLimite"
        Me.lblLimite.Size = New System.Drawing.Size(34, 13)
        Me.lblLimite.TabIndex = 21
        Me.lblLimite.Text = "Limite"
        '
        'txtFidelidade
        '
        Me.txtFidelidade.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFidelidade.Location = New System.Drawing.Point(93, 205)
        Me.txtFidelidade.Name = "txtFidelidade"
        Me.txtFidelidade.Size = New System.Drawing.Size(52, 20)
        Me.txtFidelidade.TabIndex = 18
        Me.txtFidelidade.Text = "[txtFidelidade]"
        '
        'txtLimite
        '
        Me.txtLimite.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLimite.Location = New System.Drawing.Point(93, 234)
        Me.txtLimite.Name = "txtLimite"
        Me.txtLimite.Size = New System.Drawing.Size(100, 20)
        Me.txtLimite.TabIndex = 22
        Me.txtLimite.Text = "[txtLimite"
        '
        'lblporcentagemPagamentoVista
        '
        Me.lblporcentagemPagamentoVista.AutoSize = True
        Me.lblporcentagemPagamentoVista.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblporcentagemPagamentoVista.Location = New System.Drawing.Point(354, 237)
        Me.lblporcentagemPagamentoVista.Name = "lblporcentagemPagamentoVista"
        Me.lblporcentagemPagamentoVista.Size = New System.Drawing.Size(118, 13)
        Me.lblporcentagemPagamentoVista.TabIndex = 25
        Me.lblporcentagemPagamentoVista.Text = "Pagamento a Vista (%)"
        '
        'lblDadosConveniado
        '
        Me.lblDadosConveniado.AutoSize = True
        Me.lblDadosConveniado.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDadosConveniado.Location = New System.Drawing.Point(297, 261)
        Me.lblDadosConveniado.Name = "lblDadosConveniado"
        Me.lblDadosConveniado.Size = New System.Drawing.Size(97, 13)
        Me.lblDadosConveniado.TabIndex = 29
        Me.lblDadosConveniado.Text = "Dados Conveniado"
        '
        'lblDadosFilial
        '
        Me.lblDadosFilial.AutoSize = True
        Me.lblDadosFilial.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDadosFilial.Location = New System.Drawing.Point(373, 176)
        Me.lblDadosFilial.Name = "lblDadosFilial"
        Me.lblDadosFilial.Size = New System.Drawing.Size(27, 13)
        Me.lblDadosFilial.TabIndex = 15
        Me.lblDadosFilial.Text = "Filial"
        '
        'lblMensagemUsuario
        '
        Me.lblMensagemUsuario.AutoSize = True
        Me.lblMensagemUsuario.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensagemUsuario.Location = New System.Drawing.Point(15, 261)
        Me.lblMensagemUsuario.Name = "lblMensagemUsuario"
        Me.lblMensagemUsuario.Size = New System.Drawing.Size(97, 13)
        Me.lblMensagemUsuario.TabIndex = 27
        Me.lblMensagemUsuario.Text = "Mensagem Usuário"
        '
        'lblSaldo
        '
        Me.lblSaldo.AutoSize = True
        Me.lblSaldo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaldo.Location = New System.Drawing.Point(206, 237)
        Me.lblSaldo.Name = "lblSaldo"
        Me.lblSaldo.Size = New System.Drawing.Size(33, 13)
        Me.lblSaldo.TabIndex = 23
        Me.lblSaldo.Text = "Saldo"
        '
        'lblTitular_Matricula
        '
        Me.lblTitular_Matricula.AutoSize = True
        Me.lblTitular_Matricula.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitular_Matricula.Location = New System.Drawing.Point(373, 147)
        Me.lblTitular_Matricula.Name = "lblTitular_Matricula"
        Me.lblTitular_Matricula.Size = New System.Drawing.Size(50, 13)
        Me.lblTitular_Matricula.TabIndex = 11
        Me.lblTitular_Matricula.Text = "Matrícula"
        '
        'txtEmpresa_Nome
        '
        Me.txtEmpresa_Nome.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmpresa_Nome.Location = New System.Drawing.Point(93, 173)
        Me.txtEmpresa_Nome.Name = "txtEmpresa_Nome"
        Me.txtEmpresa_Nome.Size = New System.Drawing.Size(252, 20)
        Me.txtEmpresa_Nome.TabIndex = 14
        Me.txtEmpresa_Nome.Text = "[txtEmpresa_Nome]"
        '
        'txtCartao_Numero
        '
        Me.txtCartao_Numero.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCartao_Numero.Location = New System.Drawing.Point(218, 205)
        Me.txtCartao_Numero.Name = "txtCartao_Numero"
        Me.txtCartao_Numero.Size = New System.Drawing.Size(125, 20)
        Me.txtCartao_Numero.TabIndex = 20
        Me.txtCartao_Numero.Text = "[txtCartao_Numero]"
        '
        'txtTitular_Matricula
        '
        Me.txtTitular_Matricula.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitular_Matricula.Location = New System.Drawing.Point(469, 144)
        Me.txtTitular_Matricula.Name = "txtTitular_Matricula"
        Me.txtTitular_Matricula.Size = New System.Drawing.Size(109, 20)
        Me.txtTitular_Matricula.TabIndex = 12
        Me.txtTitular_Matricula.Text = "[txtTitular_Matricula]"
        '
        'txtDadosFilial
        '
        Me.txtDadosFilial.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDadosFilial.Location = New System.Drawing.Point(406, 173)
        Me.txtDadosFilial.Name = "txtDadosFilial"
        Me.txtDadosFilial.Size = New System.Drawing.Size(172, 20)
        Me.txtDadosFilial.TabIndex = 16
        Me.txtDadosFilial.Text = "[txtDadosFilial]"
        '
        'txtporcentagemPagamentoVista
        '
        Me.txtporcentagemPagamentoVista.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtporcentagemPagamentoVista.Location = New System.Drawing.Point(478, 234)
        Me.txtporcentagemPagamentoVista.Name = "txtporcentagemPagamentoVista"
        Me.txtporcentagemPagamentoVista.Size = New System.Drawing.Size(100, 20)
        Me.txtporcentagemPagamentoVista.TabIndex = 26
        Me.txtporcentagemPagamentoVista.Text = "[txtporcentagemPagamentoVista]"
        '
        'txtSaldo
        '
        Me.txtSaldo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaldo.Location = New System.Drawing.Point(245, 234)
        Me.txtSaldo.Name = "txtSaldo"
        Me.txtSaldo.Size = New System.Drawing.Size(100, 20)
        Me.txtSaldo.TabIndex = 24
        Me.txtSaldo.Text = "[txtSaldo]"
        '
        'rtbMensagemUsuario
        '
        Me.rtbMensagemUsuario.Location = New System.Drawing.Point(18, 277)
        Me.rtbMensagemUsuario.Name = "rtbMensagemUsuario"
        Me.rtbMensagemUsuario.Size = New System.Drawing.Size(272, 77)
        Me.rtbMensagemUsuario.TabIndex = 28
        Me.rtbMensagemUsuario.Text = "[rtbMensagemUsuario]"
        '
        'rtbDadosConveniado
        '
        Me.rtbDadosConveniado.Location = New System.Drawing.Point(300, 277)
        Me.rtbDadosConveniado.Name = "rtbDadosConveniado"
        Me.rtbDadosConveniado.Size = New System.Drawing.Size(275, 77)
        Me.rtbDadosConveniado.TabIndex = 30
        Me.rtbDadosConveniado.Text = "[rtbDadosConveniado]"
        '
        'ComboBoxSubsidios
        '
        Me.ComboBoxSubsidios.FormattingEnabled = True
        Me.ComboBoxSubsidios.Location = New System.Drawing.Point(93, 89)
        Me.ComboBoxSubsidios.Name = "ComboBoxSubsidios"
        Me.ComboBoxSubsidios.Size = New System.Drawing.Size(174, 21)
        Me.ComboBoxSubsidios.TabIndex = 5
        '
        'LabelSubsidios
        '
        Me.LabelSubsidios.AutoSize = True
        Me.LabelSubsidios.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSubsidios.Location = New System.Drawing.Point(12, 92)
        Me.LabelSubsidios.Name = "LabelSubsidios"
        Me.LabelSubsidios.Size = New System.Drawing.Size(51, 13)
        Me.LabelSubsidios.TabIndex = 4
        Me.LabelSubsidios.Text = "Subsidios"
        '
        'LabelDependentes
        '
        Me.LabelDependentes.AutoSize = True
        Me.LabelDependentes.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDependentes.Location = New System.Drawing.Point(12, 61)
        Me.LabelDependentes.Name = "LabelDependentes"
        Me.LabelDependentes.Size = New System.Drawing.Size(71, 13)
        Me.LabelDependentes.TabIndex = 2
        Me.LabelDependentes.Text = "Dependentes"
        '
        'ComboBoxDependentes
        '
        Me.ComboBoxDependentes.FormattingEnabled = True
        Me.ComboBoxDependentes.Location = New System.Drawing.Point(93, 58)
        Me.ComboBoxDependentes.Name = "ComboBoxDependentes"
        Me.ComboBoxDependentes.Size = New System.Drawing.Size(262, 21)
        Me.ComboBoxDependentes.TabIndex = 3
        '
        'LabelEntrega
        '
        Me.LabelEntrega.AutoSize = True
        Me.LabelEntrega.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEntrega.Location = New System.Drawing.Point(12, 122)
        Me.LabelEntrega.Name = "LabelEntrega"
        Me.LabelEntrega.Size = New System.Drawing.Size(45, 13)
        Me.LabelEntrega.TabIndex = 6
        Me.LabelEntrega.Text = "Entrega"
        '
        'RadioButtonEntregaNao
        '
        Me.RadioButtonEntregaNao.AutoSize = True
        Me.RadioButtonEntregaNao.Location = New System.Drawing.Point(93, 120)
        Me.RadioButtonEntregaNao.Name = "RadioButtonEntregaNao"
        Me.RadioButtonEntregaNao.Size = New System.Drawing.Size(45, 17)
        Me.RadioButtonEntregaNao.TabIndex = 7
        Me.RadioButtonEntregaNao.TabStop = True
        Me.RadioButtonEntregaNao.Text = "Não"
        Me.RadioButtonEntregaNao.UseVisualStyleBackColor = True
        '
        'RadioButtonEntregaSim
        '
        Me.RadioButtonEntregaSim.AutoSize = True
        Me.RadioButtonEntregaSim.Location = New System.Drawing.Point(142, 120)
        Me.RadioButtonEntregaSim.Name = "RadioButtonEntregaSim"
        Me.RadioButtonEntregaSim.Size = New System.Drawing.Size(42, 17)
        Me.RadioButtonEntregaSim.TabIndex = 8
        Me.RadioButtonEntregaSim.TabStop = True
        Me.RadioButtonEntregaSim.Text = "Sim"
        Me.RadioButtonEntregaSim.UseVisualStyleBackColor = True
        '
        'TextBoxParcelas
        '
        Me.TextBoxParcelas.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxParcelas.Location = New System.Drawing.Point(93, 144)
        Me.TextBoxParcelas.Name = "TextBoxParcelas"
        Me.TextBoxParcelas.Size = New System.Drawing.Size(69, 20)
        Me.TextBoxParcelas.TabIndex = 10
        Me.TextBoxParcelas.Text = "[txtParcelas]"
        '
        'LabelParcelas
        '
        Me.LabelParcelas.AutoSize = True
        Me.LabelParcelas.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelParcelas.Location = New System.Drawing.Point(12, 147)
        Me.LabelParcelas.Name = "LabelParcelas"
        Me.LabelParcelas.Size = New System.Drawing.Size(70, 13)
        Me.LabelParcelas.TabIndex = 9
        Me.LabelParcelas.Text = "Parcelas Máx"
        '
        'FormExibirClientes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(590, 412)
        Me.Controls.Add(Me.TextBoxParcelas)
        Me.Controls.Add(Me.LabelParcelas)
        Me.Controls.Add(Me.RadioButtonEntregaSim)
        Me.Controls.Add(Me.RadioButtonEntregaNao)
        Me.Controls.Add(Me.LabelEntrega)
        Me.Controls.Add(Me.LabelDependentes)
        Me.Controls.Add(Me.ComboBoxDependentes)
        Me.Controls.Add(Me.LabelSubsidios)
        Me.Controls.Add(Me.ComboBoxSubsidios)
        Me.Controls.Add(Me.rtbDadosConveniado)
        Me.Controls.Add(Me.rtbMensagemUsuario)
        Me.Controls.Add(Me.txtSaldo)
        Me.Controls.Add(Me.txtporcentagemPagamentoVista)
        Me.Controls.Add(Me.txtDadosFilial)
        Me.Controls.Add(Me.txtTitular_Matricula)
        Me.Controls.Add(Me.txtCartao_Numero)
        Me.Controls.Add(Me.txtEmpresa_Nome)
        Me.Controls.Add(Me.lblporcentagemPagamentoVista)
        Me.Controls.Add(Me.lblDadosConveniado)
        Me.Controls.Add(Me.lblDadosFilial)
        Me.Controls.Add(Me.lblMensagemUsuario)
        Me.Controls.Add(Me.lblSaldo)
        Me.Controls.Add(Me.lblTitular_Matricula)
        Me.Controls.Add(Me.txtLimite)
        Me.Controls.Add(Me.txtFidelidade)
        Me.Controls.Add(Me.lblLimite)
        Me.Controls.Add(Me.lblFidelidade)
        Me.Controls.Add(Me.lblCartao_Numero)
        Me.Controls.Add(Me.ComboBoxConveniado)
        Me.Controls.Add(Me.lblConveniado)
        Me.Controls.Add(Me.lblEmpresa_Nome)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.MinimizeBox = False
        Me.Name = "FormExibirClientes"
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
    Friend WithEvents lblCartao_Numero As Label
    Friend WithEvents lblFidelidade As Label
    Friend WithEvents lblLimite As Label
    Friend WithEvents txtFidelidade As TextBox
    Friend WithEvents txtLimite As TextBox
    Friend WithEvents lblporcentagemPagamentoVista As Label
    Friend WithEvents lblDadosConveniado As Label
    Friend WithEvents lblDadosFilial As Label
    Friend WithEvents lblMensagemUsuario As Label
    Friend WithEvents lblSaldo As Label
    Friend WithEvents lblTitular_Matricula As Label
    Friend WithEvents txtEmpresa_Nome As TextBox
    Friend WithEvents txtCartao_Numero As TextBox
    Friend WithEvents txtTitular_Matricula As TextBox
    Friend WithEvents txtDadosFilial As TextBox
    Friend WithEvents txtporcentagemPagamentoVista As TextBox
    Friend WithEvents txtSaldo As TextBox
    Friend WithEvents rtbMensagemUsuario As RichTextBox
    Friend WithEvents rtbDadosConveniado As RichTextBox
    Friend WithEvents ComboBoxSubsidios As ComboBox
    Friend WithEvents LabelSubsidios As Label
    Friend WithEvents LabelDependentes As Label
    Friend WithEvents ComboBoxDependentes As ComboBox
    Friend WithEvents LabelEntrega As Label
    Friend WithEvents RadioButtonEntregaNao As RadioButton
    Friend WithEvents RadioButtonEntregaSim As RadioButton
    Friend WithEvents TextBoxParcelas As TextBox
    Friend WithEvents LabelParcelas As Label
End Class
