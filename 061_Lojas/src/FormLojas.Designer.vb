<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLojas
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLojas))
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.SenhaTextBox = New System.Windows.Forms.TextBox()
        Me.lblSenha = New System.Windows.Forms.Label()
        Me.UsuarioTextBox = New System.Windows.Forms.TextBox()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.BancoTextBox = New System.Windows.Forms.TextBox()
        Me.lblBanco = New System.Windows.Forms.Label()
        Me.IpTextBox = New System.Windows.Forms.TextBox()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PerfilTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.AtividadeTextBox = New System.Windows.Forms.TextBox()
        Me.lblAtividade = New System.Windows.Forms.Label()
        Me.SuframaTextBox = New System.Windows.Forms.TextBox()
        Me.lblSuframa = New System.Windows.Forms.Label()
        Me.VersaoTextBox = New System.Windows.Forms.TextBox()
        Me.lblVersao = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MultilojaCheckBox = New System.Windows.Forms.CheckBox()
        Me.RamoComboBox = New System.Windows.Forms.ComboBox()
        Me.lblComercio = New System.Windows.Forms.Label()
        Me.RegimeComboBox = New System.Windows.Forms.ComboBox()
        Me.lblRegime = New System.Windows.Forms.Label()
        Me.LicencaTextBox = New System.Windows.Forms.TextBox()
        Me.lblLicenca = New System.Windows.Forms.Label()
        Me.PortaTextBox = New System.Windows.Forms.TextBox()
        Me.lblPorta = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SmtpTextBox = New System.Windows.Forms.TextBox()
        Me.lblSMTP = New System.Windows.Forms.Label()
        Me.SenhaSmtpTextBox = New System.Windows.Forms.TextBox()
        Me.lblSenhaSMTP = New System.Windows.Forms.Label()
        Me.FaxTextBox = New System.Windows.Forms.TextBox()
        Me.dddfaxTextBox = New System.Windows.Forms.TextBox()
        Me.lblFax = New System.Windows.Forms.Label()
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.TelefoneTextBox = New System.Windows.Forms.TextBox()
        Me.dddTextBox = New System.Windows.Forms.TextBox()
        Me.lblFone = New System.Windows.Forms.Label()
        Me.BairroTextBox = New System.Windows.Forms.TextBox()
        Me.lblBairro = New System.Windows.Forms.Label()
        Me.NumeroTextBox = New System.Windows.Forms.TextBox()
        Me.lblNum = New System.Windows.Forms.Label()
        Me.EnderecoTextBox = New System.Windows.Forms.TextBox()
        Me.lblEndereco = New System.Windows.Forms.Label()
        Me.UFComboBox = New System.Windows.Forms.ComboBox()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.CepTextBox = New System.Windows.Forms.TextBox()
        Me.lblCEP = New System.Windows.Forms.Label()
        Me.MunicipioTextBox = New System.Windows.Forms.TextBox()
        Me.lblMunicipio = New System.Windows.Forms.Label()
        Me.InscricaoTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblCNPJ = New System.Windows.Forms.Label()
        Me.lblIE = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RazaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FantasiaTextBox = New System.Windows.Forms.TextBox()
        Me.lblFantasia = New System.Windows.Forms.Label()
        Me.lblRazao = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDscLoja = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCod = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CalreliaRadioButton = New System.Windows.Forms.RadioButton()
        Me.BaseRadioButton = New System.Windows.Forms.RadioButton()
        Me.MaquinaTextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ContatoTextBox = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.VersaoCofinsTextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'F4Button
        '
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.Location = New System.Drawing.Point(326, 577)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(75, 30)
        Me.F4Button.TabIndex = 36
        Me.F4Button.Text = "F4"
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.Location = New System.Drawing.Point(235, 577)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(75, 30)
        Me.F3Button.TabIndex = 35
        Me.F3Button.Text = "F3"
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(418, 577)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 30)
        Me.F9Button.TabIndex = 37
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(504, 577)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 30)
        Me.F12Button.TabIndex = 38
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'SenhaTextBox
        '
        Me.SenhaTextBox.Location = New System.Drawing.Point(383, 440)
        Me.SenhaTextBox.MaxLength = 50
        Me.SenhaTextBox.Name = "SenhaTextBox"
        Me.SenhaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaTextBox.Size = New System.Drawing.Size(154, 26)
        Me.SenhaTextBox.TabIndex = 28
        '
        'lblSenha
        '
        Me.lblSenha.AutoSize = True
        Me.lblSenha.Location = New System.Drawing.Point(305, 443)
        Me.lblSenha.Name = "lblSenha"
        Me.lblSenha.Size = New System.Drawing.Size(58, 19)
        Me.lblSenha.TabIndex = 55
        Me.lblSenha.Text = "Senha"
        '
        'UsuarioTextBox
        '
        Me.UsuarioTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.UsuarioTextBox.Location = New System.Drawing.Point(383, 410)
        Me.UsuarioTextBox.MaxLength = 50
        Me.UsuarioTextBox.Name = "UsuarioTextBox"
        Me.UsuarioTextBox.Size = New System.Drawing.Size(154, 26)
        Me.UsuarioTextBox.TabIndex = 27
        '
        'lblUsuario
        '
        Me.lblUsuario.AutoSize = True
        Me.lblUsuario.Location = New System.Drawing.Point(305, 413)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(69, 19)
        Me.lblUsuario.TabIndex = 53
        Me.lblUsuario.Text = "Usuário"
        '
        'BancoTextBox
        '
        Me.BancoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.BancoTextBox.Location = New System.Drawing.Point(93, 440)
        Me.BancoTextBox.MaxLength = 50
        Me.BancoTextBox.Name = "BancoTextBox"
        Me.BancoTextBox.Size = New System.Drawing.Size(154, 26)
        Me.BancoTextBox.TabIndex = 26
        '
        'lblBanco
        '
        Me.lblBanco.AutoSize = True
        Me.lblBanco.Location = New System.Drawing.Point(17, 440)
        Me.lblBanco.Name = "lblBanco"
        Me.lblBanco.Size = New System.Drawing.Size(59, 19)
        Me.lblBanco.TabIndex = 51
        Me.lblBanco.Text = "Banco"
        '
        'IpTextBox
        '
        Me.IpTextBox.Location = New System.Drawing.Point(93, 410)
        Me.IpTextBox.MaxLength = 50
        Me.IpTextBox.Name = "IpTextBox"
        Me.IpTextBox.Size = New System.Drawing.Size(154, 26)
        Me.IpTextBox.TabIndex = 25
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Location = New System.Drawing.Point(17, 410)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(24, 19)
        Me.lblIP.TabIndex = 50
        Me.lblIP.Text = "IP"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(303, 374)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(234, 19)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Cadastro Unico/Base Remota"
        '
        'PerfilTextBox
        '
        Me.PerfilTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.PerfilTextBox.Location = New System.Drawing.Point(702, 502)
        Me.PerfilTextBox.MaxLength = 2
        Me.PerfilTextBox.Name = "PerfilTextBox"
        Me.PerfilTextBox.Size = New System.Drawing.Size(119, 26)
        Me.PerfilTextBox.TabIndex = 34
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(648, 507)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 19)
        Me.Label9.TabIndex = 63
        Me.Label9.Text = "Perfil"
        '
        'AtividadeTextBox
        '
        Me.AtividadeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.AtividadeTextBox.Location = New System.Drawing.Point(456, 536)
        Me.AtividadeTextBox.MaxLength = 2
        Me.AtividadeTextBox.Name = "AtividadeTextBox"
        Me.AtividadeTextBox.Size = New System.Drawing.Size(150, 26)
        Me.AtividadeTextBox.TabIndex = 33
        '
        'lblAtividade
        '
        Me.lblAtividade.AutoSize = True
        Me.lblAtividade.Location = New System.Drawing.Point(364, 537)
        Me.lblAtividade.Name = "lblAtividade"
        Me.lblAtividade.Size = New System.Drawing.Size(80, 19)
        Me.lblAtividade.TabIndex = 61
        Me.lblAtividade.Text = "Atividade"
        '
        'SuframaTextBox
        '
        Me.SuframaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.SuframaTextBox.Location = New System.Drawing.Point(456, 504)
        Me.SuframaTextBox.MaxLength = 9
        Me.SuframaTextBox.Name = "SuframaTextBox"
        Me.SuframaTextBox.Size = New System.Drawing.Size(150, 26)
        Me.SuframaTextBox.TabIndex = 32
        '
        'lblSuframa
        '
        Me.lblSuframa.AutoSize = True
        Me.lblSuframa.Location = New System.Drawing.Point(368, 507)
        Me.lblSuframa.Name = "lblSuframa"
        Me.lblSuframa.Size = New System.Drawing.Size(73, 19)
        Me.lblSuframa.TabIndex = 59
        Me.lblSuframa.Text = "Suframa"
        '
        'VersaoTextBox
        '
        Me.VersaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.VersaoTextBox.Location = New System.Drawing.Point(213, 502)
        Me.VersaoTextBox.MaxLength = 10
        Me.VersaoTextBox.Name = "VersaoTextBox"
        Me.VersaoTextBox.Size = New System.Drawing.Size(135, 26)
        Me.VersaoTextBox.TabIndex = 30
        '
        'lblVersao
        '
        Me.lblVersao.AutoSize = True
        Me.lblVersao.Location = New System.Drawing.Point(12, 505)
        Me.lblVersao.Name = "lblVersao"
        Me.lblVersao.Size = New System.Drawing.Size(171, 19)
        Me.lblVersao.TabIndex = 58
        Me.lblVersao.Text = "Versão EFD-ICMS/IPI "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(410, 478)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 19)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "SPED"
        '
        'MultilojaCheckBox
        '
        Me.MultilojaCheckBox.AutoSize = True
        Me.MultilojaCheckBox.Location = New System.Drawing.Point(389, 248)
        Me.MultilojaCheckBox.Name = "MultilojaCheckBox"
        Me.MultilojaCheckBox.Size = New System.Drawing.Size(97, 23)
        Me.MultilojaCheckBox.TabIndex = 101
        Me.MultilojaCheckBox.Text = "MultiLoja"
        Me.MultilojaCheckBox.UseVisualStyleBackColor = True
        Me.MultilojaCheckBox.Visible = False
        '
        'RamoComboBox
        '
        Me.RamoComboBox.FormattingEnabled = True
        Me.RamoComboBox.Location = New System.Drawing.Point(578, 303)
        Me.RamoComboBox.Name = "RamoComboBox"
        Me.RamoComboBox.Size = New System.Drawing.Size(244, 27)
        Me.RamoComboBox.TabIndex = 22
        '
        'lblComercio
        '
        Me.lblComercio.AutoSize = True
        Me.lblComercio.Location = New System.Drawing.Point(469, 303)
        Me.lblComercio.Name = "lblComercio"
        Me.lblComercio.Size = New System.Drawing.Size(83, 19)
        Me.lblComercio.TabIndex = 114
        Me.lblComercio.Text = "Comércio"
        '
        'RegimeComboBox
        '
        Me.RegimeComboBox.FormattingEnabled = True
        Me.RegimeComboBox.Location = New System.Drawing.Point(157, 303)
        Me.RegimeComboBox.Name = "RegimeComboBox"
        Me.RegimeComboBox.Size = New System.Drawing.Size(215, 27)
        Me.RegimeComboBox.TabIndex = 21
        '
        'lblRegime
        '
        Me.lblRegime.AutoSize = True
        Me.lblRegime.Location = New System.Drawing.Point(14, 303)
        Me.lblRegime.Name = "lblRegime"
        Me.lblRegime.Size = New System.Drawing.Size(67, 19)
        Me.lblRegime.TabIndex = 113
        Me.lblRegime.Text = "Regime"
        '
        'LicencaTextBox
        '
        Me.LicencaTextBox.Location = New System.Drawing.Point(157, 274)
        Me.LicencaTextBox.MaxLength = 50
        Me.LicencaTextBox.Name = "LicencaTextBox"
        Me.LicencaTextBox.Size = New System.Drawing.Size(215, 26)
        Me.LicencaTextBox.TabIndex = 19
        '
        'lblLicenca
        '
        Me.lblLicenca.AutoSize = True
        Me.lblLicenca.Location = New System.Drawing.Point(14, 274)
        Me.lblLicenca.Name = "lblLicenca"
        Me.lblLicenca.Size = New System.Drawing.Size(69, 19)
        Me.lblLicenca.TabIndex = 112
        Me.lblLicenca.Text = "Licença"
        '
        'PortaTextBox
        '
        Me.PortaTextBox.Location = New System.Drawing.Point(578, 274)
        Me.PortaTextBox.MaxLength = 10
        Me.PortaTextBox.Name = "PortaTextBox"
        Me.PortaTextBox.Size = New System.Drawing.Size(117, 26)
        Me.PortaTextBox.TabIndex = 20
        '
        'lblPorta
        '
        Me.lblPorta.AutoSize = True
        Me.lblPorta.Location = New System.Drawing.Point(502, 278)
        Me.lblPorta.Name = "lblPorta"
        Me.lblPorta.Size = New System.Drawing.Size(50, 19)
        Me.lblPorta.TabIndex = 111
        Me.lblPorta.Text = "Porta"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(433, 135)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 22)
        Me.Label6.TabIndex = 110
        Me.Label6.Text = "*"
        '
        'SmtpTextBox
        '
        Me.SmtpTextBox.Location = New System.Drawing.Point(578, 245)
        Me.SmtpTextBox.MaxLength = 50
        Me.SmtpTextBox.Name = "SmtpTextBox"
        Me.SmtpTextBox.Size = New System.Drawing.Size(244, 26)
        Me.SmtpTextBox.TabIndex = 18
        '
        'lblSMTP
        '
        Me.lblSMTP.AutoSize = True
        Me.lblSMTP.Location = New System.Drawing.Point(503, 245)
        Me.lblSMTP.Name = "lblSMTP"
        Me.lblSMTP.Size = New System.Drawing.Size(49, 19)
        Me.lblSMTP.TabIndex = 109
        Me.lblSMTP.Text = "Smtp"
        '
        'SenhaSmtpTextBox
        '
        Me.SenhaSmtpTextBox.Location = New System.Drawing.Point(157, 245)
        Me.SenhaSmtpTextBox.MaxLength = 50
        Me.SenhaSmtpTextBox.Name = "SenhaSmtpTextBox"
        Me.SenhaSmtpTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaSmtpTextBox.Size = New System.Drawing.Size(215, 26)
        Me.SenhaSmtpTextBox.TabIndex = 17
        '
        'lblSenhaSMTP
        '
        Me.lblSenhaSMTP.AutoSize = True
        Me.lblSenhaSMTP.Location = New System.Drawing.Point(14, 245)
        Me.lblSenhaSMTP.Name = "lblSenhaSMTP"
        Me.lblSenhaSMTP.Size = New System.Drawing.Size(58, 19)
        Me.lblSenhaSMTP.TabIndex = 108
        Me.lblSenhaSMTP.Text = "Senha"
        '
        'FaxTextBox
        '
        Me.FaxTextBox.Location = New System.Drawing.Point(670, 216)
        Me.FaxTextBox.MaxLength = 9
        Me.FaxTextBox.Name = "FaxTextBox"
        Me.FaxTextBox.Size = New System.Drawing.Size(152, 26)
        Me.FaxTextBox.TabIndex = 16
        '
        'dddfaxTextBox
        '
        Me.dddfaxTextBox.Location = New System.Drawing.Point(615, 216)
        Me.dddfaxTextBox.MaxLength = 3
        Me.dddfaxTextBox.Name = "dddfaxTextBox"
        Me.dddfaxTextBox.Size = New System.Drawing.Size(50, 26)
        Me.dddfaxTextBox.TabIndex = 15
        '
        'lblFax
        '
        Me.lblFax.AutoSize = True
        Me.lblFax.Location = New System.Drawing.Point(571, 216)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(37, 19)
        Me.lblFax.TabIndex = 107
        Me.lblFax.Text = "Fax"
        '
        'EmailTextBox
        '
        Me.EmailTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EmailTextBox.Location = New System.Drawing.Point(157, 216)
        Me.EmailTextBox.Name = "EmailTextBox"
        Me.EmailTextBox.Size = New System.Drawing.Size(395, 26)
        Me.EmailTextBox.TabIndex = 14
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(14, 216)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(51, 19)
        Me.lblEmail.TabIndex = 106
        Me.lblEmail.Text = "Email"
        '
        'TelefoneTextBox
        '
        Me.TelefoneTextBox.Location = New System.Drawing.Point(668, 187)
        Me.TelefoneTextBox.MaxLength = 8
        Me.TelefoneTextBox.Name = "TelefoneTextBox"
        Me.TelefoneTextBox.Size = New System.Drawing.Size(154, 26)
        Me.TelefoneTextBox.TabIndex = 13
        '
        'dddTextBox
        '
        Me.dddTextBox.Location = New System.Drawing.Point(615, 187)
        Me.dddTextBox.MaxLength = 3
        Me.dddTextBox.Name = "dddTextBox"
        Me.dddTextBox.Size = New System.Drawing.Size(50, 26)
        Me.dddTextBox.TabIndex = 12
        '
        'lblFone
        '
        Me.lblFone.AutoSize = True
        Me.lblFone.Location = New System.Drawing.Point(574, 187)
        Me.lblFone.Name = "lblFone"
        Me.lblFone.Size = New System.Drawing.Size(35, 19)
        Me.lblFone.TabIndex = 105
        Me.lblFone.Text = "Tel."
        '
        'BairroTextBox
        '
        Me.BairroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.BairroTextBox.Location = New System.Drawing.Point(157, 187)
        Me.BairroTextBox.MaxLength = 30
        Me.BairroTextBox.Name = "BairroTextBox"
        Me.BairroTextBox.Size = New System.Drawing.Size(395, 26)
        Me.BairroTextBox.TabIndex = 11
        '
        'lblBairro
        '
        Me.lblBairro.AutoSize = True
        Me.lblBairro.Location = New System.Drawing.Point(14, 187)
        Me.lblBairro.Name = "lblBairro"
        Me.lblBairro.Size = New System.Drawing.Size(56, 19)
        Me.lblBairro.TabIndex = 104
        Me.lblBairro.Text = "Bairro"
        '
        'NumeroTextBox
        '
        Me.NumeroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NumeroTextBox.Location = New System.Drawing.Point(670, 157)
        Me.NumeroTextBox.MaxLength = 10
        Me.NumeroTextBox.Name = "NumeroTextBox"
        Me.NumeroTextBox.Size = New System.Drawing.Size(152, 26)
        Me.NumeroTextBox.TabIndex = 10
        '
        'lblNum
        '
        Me.lblNum.AutoSize = True
        Me.lblNum.Location = New System.Drawing.Point(574, 157)
        Me.lblNum.Name = "lblNum"
        Me.lblNum.Size = New System.Drawing.Size(74, 19)
        Me.lblNum.TabIndex = 103
        Me.lblNum.Text = "Número "
        '
        'EnderecoTextBox
        '
        Me.EnderecoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EnderecoTextBox.Location = New System.Drawing.Point(157, 157)
        Me.EnderecoTextBox.MaxLength = 50
        Me.EnderecoTextBox.Name = "EnderecoTextBox"
        Me.EnderecoTextBox.Size = New System.Drawing.Size(395, 26)
        Me.EnderecoTextBox.TabIndex = 9
        '
        'lblEndereco
        '
        Me.lblEndereco.AutoSize = True
        Me.lblEndereco.Location = New System.Drawing.Point(13, 157)
        Me.lblEndereco.Name = "lblEndereco"
        Me.lblEndereco.Size = New System.Drawing.Size(83, 19)
        Me.lblEndereco.TabIndex = 102
        Me.lblEndereco.Text = "Endereço"
        '
        'UFComboBox
        '
        Me.UFComboBox.FormattingEnabled = True
        Me.UFComboBox.Location = New System.Drawing.Point(456, 127)
        Me.UFComboBox.Name = "UFComboBox"
        Me.UFComboBox.Size = New System.Drawing.Size(96, 27)
        Me.UFComboBox.TabIndex = 7
        '
        'lblEstado
        '
        Me.lblEstado.AutoSize = True
        Me.lblEstado.Location = New System.Drawing.Point(410, 127)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(31, 19)
        Me.lblEstado.TabIndex = 98
        Me.lblEstado.Text = "UF"
        '
        'CepTextBox
        '
        Me.CepTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CepTextBox.Location = New System.Drawing.Point(668, 127)
        Me.CepTextBox.MaxLength = 8
        Me.CepTextBox.Name = "CepTextBox"
        Me.CepTextBox.Size = New System.Drawing.Size(154, 26)
        Me.CepTextBox.TabIndex = 8
        '
        'lblCEP
        '
        Me.lblCEP.AutoSize = True
        Me.lblCEP.Location = New System.Drawing.Point(574, 127)
        Me.lblCEP.Name = "lblCEP"
        Me.lblCEP.Size = New System.Drawing.Size(43, 19)
        Me.lblCEP.TabIndex = 96
        Me.lblCEP.Text = "CEP"
        '
        'MunicipioTextBox
        '
        Me.MunicipioTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.MunicipioTextBox.Location = New System.Drawing.Point(157, 129)
        Me.MunicipioTextBox.MaxLength = 30
        Me.MunicipioTextBox.Name = "MunicipioTextBox"
        Me.MunicipioTextBox.Size = New System.Drawing.Size(215, 26)
        Me.MunicipioTextBox.TabIndex = 6
        '
        'lblMunicipio
        '
        Me.lblMunicipio.AutoSize = True
        Me.lblMunicipio.Location = New System.Drawing.Point(13, 127)
        Me.lblMunicipio.Name = "lblMunicipio"
        Me.lblMunicipio.Size = New System.Drawing.Size(83, 19)
        Me.lblMunicipio.TabIndex = 93
        Me.lblMunicipio.Text = "Municipio"
        '
        'InscricaoTextBox
        '
        Me.InscricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.InscricaoTextBox.Location = New System.Drawing.Point(578, 98)
        Me.InscricaoTextBox.MaxLength = 15
        Me.InscricaoTextBox.Name = "InscricaoTextBox"
        Me.InscricaoTextBox.Size = New System.Drawing.Size(244, 26)
        Me.InscricaoTextBox.TabIndex = 5
        '
        'CnpjTextBox
        '
        Me.CnpjTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CnpjTextBox.Location = New System.Drawing.Point(157, 99)
        Me.CnpjTextBox.MaxLength = 15
        Me.CnpjTextBox.Name = "CnpjTextBox"
        Me.CnpjTextBox.Size = New System.Drawing.Size(215, 26)
        Me.CnpjTextBox.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(134, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 22)
        Me.Label7.TabIndex = 88
        Me.Label7.Text = "*"
        '
        'lblCNPJ
        '
        Me.lblCNPJ.AutoSize = True
        Me.lblCNPJ.Location = New System.Drawing.Point(13, 99)
        Me.lblCNPJ.Name = "lblCNPJ"
        Me.lblCNPJ.Size = New System.Drawing.Size(53, 19)
        Me.lblCNPJ.TabIndex = 86
        Me.lblCNPJ.Text = "CNPJ"
        '
        'lblIE
        '
        Me.lblIE.AutoSize = True
        Me.lblIE.Location = New System.Drawing.Point(402, 98)
        Me.lblIE.Name = "lblIE"
        Me.lblIE.Size = New System.Drawing.Size(150, 19)
        Me.lblIE.TabIndex = 84
        Me.lblIE.Text = "Inscrição Estadual"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(134, 69)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 22)
        Me.Label5.TabIndex = 83
        Me.Label5.Text = "*"
        '
        'RazaoTextBox
        '
        Me.RazaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.RazaoTextBox.Location = New System.Drawing.Point(157, 69)
        Me.RazaoTextBox.MaxLength = 50
        Me.RazaoTextBox.Name = "RazaoTextBox"
        Me.RazaoTextBox.Size = New System.Drawing.Size(665, 26)
        Me.RazaoTextBox.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(134, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 22)
        Me.Label4.TabIndex = 80
        Me.Label4.Text = "*"
        '
        'FantasiaTextBox
        '
        Me.FantasiaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.FantasiaTextBox.Location = New System.Drawing.Point(157, 40)
        Me.FantasiaTextBox.MaxLength = 50
        Me.FantasiaTextBox.Name = "FantasiaTextBox"
        Me.FantasiaTextBox.Size = New System.Drawing.Size(665, 26)
        Me.FantasiaTextBox.TabIndex = 2
        '
        'lblFantasia
        '
        Me.lblFantasia.AutoSize = True
        Me.lblFantasia.Location = New System.Drawing.Point(13, 40)
        Me.lblFantasia.Name = "lblFantasia"
        Me.lblFantasia.Size = New System.Drawing.Size(123, 19)
        Me.lblFantasia.TabIndex = 77
        Me.lblFantasia.Text = "Nome Fantasia"
        '
        'lblRazao
        '
        Me.lblRazao.AutoSize = True
        Me.lblRazao.Location = New System.Drawing.Point(13, 67)
        Me.lblRazao.Name = "lblRazao"
        Me.lblRazao.Size = New System.Drawing.Size(109, 19)
        Me.lblRazao.TabIndex = 74
        Me.lblRazao.Text = "Razão Social"
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DescricaoTextBox.Location = New System.Drawing.Point(368, 10)
        Me.DescricaoTextBox.MaxLength = 100
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(454, 26)
        Me.DescricaoTextBox.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(345, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 22)
        Me.Label3.TabIndex = 72
        Me.Label3.Text = "*"
        '
        'lblDscLoja
        '
        Me.lblDscLoja.AutoSize = True
        Me.lblDscLoja.Location = New System.Drawing.Point(253, 13)
        Me.lblDscLoja.Name = "lblDscLoja"
        Me.lblDscLoja.Size = New System.Drawing.Size(86, 19)
        Me.lblDscLoja.TabIndex = 69
        Me.lblDscLoja.Text = "Descrição"
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CodigoTextBox.Location = New System.Drawing.Point(157, 10)
        Me.CodigoTextBox.MaxLength = 10
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(90, 26)
        Me.CodigoTextBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(134, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 22)
        Me.Label1.TabIndex = 66
        Me.Label1.Text = "*"
        '
        'lblCod
        '
        Me.lblCod.AutoSize = True
        Me.lblCod.Location = New System.Drawing.Point(13, 13)
        Me.lblCod.Name = "lblCod"
        Me.lblCod.Size = New System.Drawing.Size(65, 19)
        Me.lblCod.TabIndex = 65
        Me.lblCod.Text = "Código"
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(6, 5)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(821, 2)
        Me.Label10.TabIndex = 115
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(6, 364)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(821, 2)
        Me.Label11.TabIndex = 116
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(6, 472)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(821, 2)
        Me.Label12.TabIndex = 117
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(6, 566)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(821, 2)
        Me.Label13.TabIndex = 118
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(6, 615)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(821, 2)
        Me.Label14.TabIndex = 119
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(5, 5)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(2, 612)
        Me.Label15.TabIndex = 120
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(827, 5)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(2, 612)
        Me.Label16.TabIndex = 121
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CalreliaRadioButton)
        Me.Panel1.Controls.Add(Me.BaseRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(18, 373)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(226, 31)
        Me.Panel1.TabIndex = 24
        '
        'CalreliaRadioButton
        '
        Me.CalreliaRadioButton.AutoSize = True
        Me.CalreliaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalreliaRadioButton.Location = New System.Drawing.Point(128, 5)
        Me.CalreliaRadioButton.Name = "CalreliaRadioButton"
        Me.CalreliaRadioButton.Size = New System.Drawing.Size(80, 20)
        Me.CalreliaRadioButton.TabIndex = 1
        Me.CalreliaRadioButton.Text = "Calrelia"
        Me.CalreliaRadioButton.UseVisualStyleBackColor = True
        '
        'BaseRadioButton
        '
        Me.BaseRadioButton.AutoSize = True
        Me.BaseRadioButton.Checked = True
        Me.BaseRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BaseRadioButton.Location = New System.Drawing.Point(6, 6)
        Me.BaseRadioButton.Name = "BaseRadioButton"
        Me.BaseRadioButton.Size = New System.Drawing.Size(98, 20)
        Me.BaseRadioButton.TabIndex = 0
        Me.BaseRadioButton.TabStop = True
        Me.BaseRadioButton.Text = "Base Fiscal"
        Me.BaseRadioButton.UseVisualStyleBackColor = True
        '
        'MaquinaTextBox
        '
        Me.MaquinaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.MaquinaTextBox.Location = New System.Drawing.Point(652, 410)
        Me.MaquinaTextBox.MaxLength = 50
        Me.MaquinaTextBox.Name = "MaquinaTextBox"
        Me.MaquinaTextBox.Size = New System.Drawing.Size(154, 26)
        Me.MaquinaTextBox.TabIndex = 29
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(569, 414)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(74, 19)
        Me.Label17.TabIndex = 124
        Me.Label17.Text = "Máquina"
        '
        'ContatoTextBox
        '
        Me.ContatoTextBox.Location = New System.Drawing.Point(157, 333)
        Me.ContatoTextBox.MaxLength = 100
        Me.ContatoTextBox.Name = "ContatoTextBox"
        Me.ContatoTextBox.Size = New System.Drawing.Size(422, 26)
        Me.ContatoTextBox.TabIndex = 23
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(14, 333)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(70, 19)
        Me.Label18.TabIndex = 126
        Me.Label18.Text = "Contato"
        '
        'VersaoCofinsTextBox
        '
        Me.VersaoCofinsTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.VersaoCofinsTextBox.Location = New System.Drawing.Point(213, 534)
        Me.VersaoCofinsTextBox.MaxLength = 10
        Me.VersaoCofinsTextBox.Name = "VersaoCofinsTextBox"
        Me.VersaoCofinsTextBox.Size = New System.Drawing.Size(135, 26)
        Me.VersaoCofinsTextBox.TabIndex = 31
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(12, 537)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(195, 19)
        Me.Label19.TabIndex = 128
        Me.Label19.Text = "Versão EFD-PIS/COFINS"
        '
        'FormLojas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(834, 622)
        Me.ControlBox = False
        Me.Controls.Add(Me.VersaoCofinsTextBox)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.ContatoTextBox)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.MaquinaTextBox)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.MultilojaCheckBox)
        Me.Controls.Add(Me.RamoComboBox)
        Me.Controls.Add(Me.lblComercio)
        Me.Controls.Add(Me.RegimeComboBox)
        Me.Controls.Add(Me.lblRegime)
        Me.Controls.Add(Me.LicencaTextBox)
        Me.Controls.Add(Me.lblLicenca)
        Me.Controls.Add(Me.PortaTextBox)
        Me.Controls.Add(Me.lblPorta)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.SmtpTextBox)
        Me.Controls.Add(Me.lblSMTP)
        Me.Controls.Add(Me.SenhaSmtpTextBox)
        Me.Controls.Add(Me.lblSenhaSMTP)
        Me.Controls.Add(Me.FaxTextBox)
        Me.Controls.Add(Me.dddfaxTextBox)
        Me.Controls.Add(Me.lblFax)
        Me.Controls.Add(Me.EmailTextBox)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.TelefoneTextBox)
        Me.Controls.Add(Me.dddTextBox)
        Me.Controls.Add(Me.lblFone)
        Me.Controls.Add(Me.BairroTextBox)
        Me.Controls.Add(Me.lblBairro)
        Me.Controls.Add(Me.NumeroTextBox)
        Me.Controls.Add(Me.lblNum)
        Me.Controls.Add(Me.EnderecoTextBox)
        Me.Controls.Add(Me.lblEndereco)
        Me.Controls.Add(Me.UFComboBox)
        Me.Controls.Add(Me.lblEstado)
        Me.Controls.Add(Me.CepTextBox)
        Me.Controls.Add(Me.lblCEP)
        Me.Controls.Add(Me.MunicipioTextBox)
        Me.Controls.Add(Me.lblMunicipio)
        Me.Controls.Add(Me.InscricaoTextBox)
        Me.Controls.Add(Me.CnpjTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblCNPJ)
        Me.Controls.Add(Me.lblIE)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.RazaoTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.FantasiaTextBox)
        Me.Controls.Add(Me.lblFantasia)
        Me.Controls.Add(Me.lblRazao)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblDscLoja)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblCod)
        Me.Controls.Add(Me.SenhaTextBox)
        Me.Controls.Add(Me.SuframaTextBox)
        Me.Controls.Add(Me.lblSenha)
        Me.Controls.Add(Me.PerfilTextBox)
        Me.Controls.Add(Me.UsuarioTextBox)
        Me.Controls.Add(Me.lblUsuario)
        Me.Controls.Add(Me.lblSuframa)
        Me.Controls.Add(Me.BancoTextBox)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.lblBanco)
        Me.Controls.Add(Me.VersaoTextBox)
        Me.Controls.Add(Me.IpTextBox)
        Me.Controls.Add(Me.lblVersao)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AtividadeTextBox)
        Me.Controls.Add(Me.lblAtividade)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormLojas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cadastro de Loja "
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F4Button As System.Windows.Forms.Button
    Friend WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents lblSenha As System.Windows.Forms.Label
    Friend WithEvents UsuarioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblUsuario As System.Windows.Forms.Label
    Friend WithEvents BancoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblBanco As System.Windows.Forms.Label
    Friend WithEvents IpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SenhaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VersaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblVersao As System.Windows.Forms.Label
    Friend WithEvents AtividadeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblAtividade As System.Windows.Forms.Label
    Friend WithEvents SuframaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblSuframa As System.Windows.Forms.Label
    Friend WithEvents PerfilTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MultilojaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RamoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents lblComercio As System.Windows.Forms.Label
    Friend WithEvents RegimeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents lblRegime As System.Windows.Forms.Label
    Friend WithEvents LicencaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblLicenca As System.Windows.Forms.Label
    Friend WithEvents PortaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblPorta As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SmtpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblSMTP As System.Windows.Forms.Label
    Friend WithEvents SenhaSmtpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblSenhaSMTP As System.Windows.Forms.Label
    Friend WithEvents FaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents dddfaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents TelefoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents dddTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblFone As System.Windows.Forms.Label
    Friend WithEvents BairroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblBairro As System.Windows.Forms.Label
    Friend WithEvents NumeroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblNum As System.Windows.Forms.Label
    Friend WithEvents EnderecoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblEndereco As System.Windows.Forms.Label
    Friend WithEvents UFComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents lblEstado As System.Windows.Forms.Label
    Friend WithEvents CepTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblCEP As System.Windows.Forms.Label
    Friend WithEvents MunicipioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblMunicipio As System.Windows.Forms.Label
    Friend WithEvents InscricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CnpjTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblCNPJ As System.Windows.Forms.Label
    Friend WithEvents lblIE As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RazaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FantasiaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblFantasia As System.Windows.Forms.Label
    Friend WithEvents lblRazao As System.Windows.Forms.Label
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDscLoja As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCod As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CalreliaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BaseRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents CodigoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaquinaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ContatoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents VersaoCofinsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
End Class
