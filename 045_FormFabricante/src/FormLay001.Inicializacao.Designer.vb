Partial Class FormLay001
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLay001))
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SmtpTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SenhaSmtpTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.InicioTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FinalTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SeparadorPanel = New System.Windows.Forms.Panel()
        Me.NehumRadioButton = New System.Windows.Forms.RadioButton()
        Me.PontoRadioButton = New System.Windows.Forms.RadioButton()
        Me.VirgulaRadioButton = New System.Windows.Forms.RadioButton()
        Me.CasasTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.AlinhamentoPanel = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CentroRadioButton = New System.Windows.Forms.RadioButton()
        Me.EsquerdaRadioButton = New System.Windows.Forms.RadioButton()
        Me.DireitaRadioButton = New System.Windows.Forms.RadioButton()
        Me.CompletarTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoLabel = New System.Windows.Forms.Label()
        Me.TamanhoTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DataComboBox = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.HoraComboBox = New System.Windows.Forms.ComboBox()
        Me.CampoDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.RegistrosComboBox = New System.Windows.Forms.ComboBox()
        Me.RegistroPanel = New System.Windows.Forms.Panel()
        Me.RodapeRadioButton = New System.Windows.Forms.RadioButton()
        Me.CorpoRadioButton = New System.Windows.Forms.RadioButton()
        Me.CabecalhoRadioButton = New System.Windows.Forms.RadioButton()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.FtpSenhaTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FtpTextBox = New System.Windows.Forms.TextBox()
        Me.FtpLabel = New System.Windows.Forms.Label()
        Me.ArquivoTextBox = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PromocaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrecoRadioButton = New System.Windows.Forms.RadioButton()
        Me.SaidaRadioButton = New System.Windows.Forms.RadioButton()
        Me.EntradaRadioButton = New System.Windows.Forms.RadioButton()
        Me.RegistroLabel = New System.Windows.Forms.Label()
        Me.UsuarioTextBox = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.CaminhoTextBox = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TimerTextBox = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.PassiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.WSRadioButton = New System.Windows.Forms.RadioButton()
        Me.FtpRadioButton = New System.Windows.Forms.RadioButton()
        Me.SeparadorPanel.SuspendLayout()
        Me.AlinhamentoPanel.SuspendLayout()
        CType(Me.CampoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RegistroPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'EmailTextBox
        '
        Me.EmailTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailTextBox.Location = New System.Drawing.Point(83, 11)
        Me.EmailTextBox.MaxLength = 50
        Me.EmailTextBox.Name = "EmailTextBox"
        Me.EmailTextBox.Size = New System.Drawing.Size(447, 22)
        Me.EmailTextBox.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Email"
        '
        'SmtpTextBox
        '
        Me.SmtpTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SmtpTextBox.Location = New System.Drawing.Point(83, 35)
        Me.SmtpTextBox.MaxLength = 50
        Me.SmtpTextBox.Name = "SmtpTextBox"
        Me.SmtpTextBox.Size = New System.Drawing.Size(275, 22)
        Me.SmtpTextBox.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Smtp"
        '
        'SenhaSmtpTextBox
        '
        Me.SenhaSmtpTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SenhaSmtpTextBox.Location = New System.Drawing.Point(419, 35)
        Me.SenhaSmtpTextBox.MaxLength = 50
        Me.SenhaSmtpTextBox.Name = "SenhaSmtpTextBox"
        Me.SenhaSmtpTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaSmtpTextBox.Size = New System.Drawing.Size(111, 22)
        Me.SenhaSmtpTextBox.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(364, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Senha"
        '
        'InicioTextBox
        '
        Me.InicioTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InicioTextBox.Location = New System.Drawing.Point(351, 309)
        Me.InicioTextBox.MaxLength = 50
        Me.InicioTextBox.Name = "InicioTextBox"
        Me.InicioTextBox.Size = New System.Drawing.Size(65, 22)
        Me.InicioTextBox.TabIndex = 20
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(303, 312)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 16)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Início"
        '
        'FinalTextBox
        '
        Me.FinalTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FinalTextBox.Location = New System.Drawing.Point(469, 309)
        Me.FinalTextBox.MaxLength = 50
        Me.FinalTextBox.Name = "FinalTextBox"
        Me.FinalTextBox.Size = New System.Drawing.Size(65, 22)
        Me.FinalTextBox.TabIndex = 21
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(424, 312)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Final"
        '
        'SeparadorPanel
        '
        Me.SeparadorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SeparadorPanel.Controls.Add(Me.NehumRadioButton)
        Me.SeparadorPanel.Controls.Add(Me.PontoRadioButton)
        Me.SeparadorPanel.Controls.Add(Me.VirgulaRadioButton)
        Me.SeparadorPanel.Location = New System.Drawing.Point(302, 512)
        Me.SeparadorPanel.Name = "SeparadorPanel"
        Me.SeparadorPanel.Size = New System.Drawing.Size(232, 30)
        Me.SeparadorPanel.TabIndex = 28
        '
        'NehumRadioButton
        '
        Me.NehumRadioButton.AutoSize = True
        Me.NehumRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NehumRadioButton.Location = New System.Drawing.Point(186, 5)
        Me.NehumRadioButton.Name = "NehumRadioButton"
        Me.NehumRadioButton.Size = New System.Drawing.Size(33, 18)
        Me.NehumRadioButton.TabIndex = 2
        Me.NehumRadioButton.TabStop = True
        Me.NehumRadioButton.Text = "()"
        Me.NehumRadioButton.UseVisualStyleBackColor = True
        '
        'PontoRadioButton
        '
        Me.PontoRadioButton.AutoSize = True
        Me.PontoRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PontoRadioButton.Location = New System.Drawing.Point(97, 5)
        Me.PontoRadioButton.Name = "PontoRadioButton"
        Me.PontoRadioButton.Size = New System.Drawing.Size(36, 18)
        Me.PontoRadioButton.TabIndex = 1
        Me.PontoRadioButton.TabStop = True
        Me.PontoRadioButton.Text = "(.)"
        Me.PontoRadioButton.UseVisualStyleBackColor = True
        '
        'VirgulaRadioButton
        '
        Me.VirgulaRadioButton.AutoSize = True
        Me.VirgulaRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VirgulaRadioButton.Location = New System.Drawing.Point(8, 5)
        Me.VirgulaRadioButton.Name = "VirgulaRadioButton"
        Me.VirgulaRadioButton.Size = New System.Drawing.Size(36, 18)
        Me.VirgulaRadioButton.TabIndex = 0
        Me.VirgulaRadioButton.TabStop = True
        Me.VirgulaRadioButton.Text = "(,)"
        Me.VirgulaRadioButton.UseVisualStyleBackColor = True
        '
        'CasasTextBox
        '
        Me.CasasTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CasasTextBox.Location = New System.Drawing.Point(425, 487)
        Me.CasasTextBox.MaxLength = 50
        Me.CasasTextBox.Name = "CasasTextBox"
        Me.CasasTextBox.Size = New System.Drawing.Size(34, 22)
        Me.CasasTextBox.TabIndex = 27
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(307, 490)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 16)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Casas Decimais"
        '
        'AlinhamentoPanel
        '
        Me.AlinhamentoPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AlinhamentoPanel.Controls.Add(Me.Label9)
        Me.AlinhamentoPanel.Controls.Add(Me.CentroRadioButton)
        Me.AlinhamentoPanel.Controls.Add(Me.EsquerdaRadioButton)
        Me.AlinhamentoPanel.Controls.Add(Me.DireitaRadioButton)
        Me.AlinhamentoPanel.Location = New System.Drawing.Point(302, 429)
        Me.AlinhamentoPanel.Name = "AlinhamentoPanel"
        Me.AlinhamentoPanel.Size = New System.Drawing.Size(232, 53)
        Me.AlinhamentoPanel.TabIndex = 26
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(222, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Alinhamento"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CentroRadioButton
        '
        Me.CentroRadioButton.AutoSize = True
        Me.CentroRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CentroRadioButton.Location = New System.Drawing.Point(166, 27)
        Me.CentroRadioButton.Name = "CentroRadioButton"
        Me.CentroRadioButton.Size = New System.Drawing.Size(63, 18)
        Me.CentroRadioButton.TabIndex = 2
        Me.CentroRadioButton.TabStop = True
        Me.CentroRadioButton.Text = "Centro"
        Me.CentroRadioButton.UseVisualStyleBackColor = True
        '
        'EsquerdaRadioButton
        '
        Me.EsquerdaRadioButton.AutoSize = True
        Me.EsquerdaRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EsquerdaRadioButton.Location = New System.Drawing.Point(79, 27)
        Me.EsquerdaRadioButton.Name = "EsquerdaRadioButton"
        Me.EsquerdaRadioButton.Size = New System.Drawing.Size(77, 18)
        Me.EsquerdaRadioButton.TabIndex = 1
        Me.EsquerdaRadioButton.TabStop = True
        Me.EsquerdaRadioButton.Text = "Esquerda"
        Me.EsquerdaRadioButton.UseVisualStyleBackColor = True
        '
        'DireitaRadioButton
        '
        Me.DireitaRadioButton.AutoSize = True
        Me.DireitaRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DireitaRadioButton.Location = New System.Drawing.Point(8, 27)
        Me.DireitaRadioButton.Name = "DireitaRadioButton"
        Me.DireitaRadioButton.Size = New System.Drawing.Size(60, 18)
        Me.DireitaRadioButton.TabIndex = 0
        Me.DireitaRadioButton.TabStop = True
        Me.DireitaRadioButton.Text = "Direita"
        Me.DireitaRadioButton.UseVisualStyleBackColor = True
        '
        'CompletarTextBox
        '
        Me.CompletarTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompletarTextBox.Location = New System.Drawing.Point(382, 338)
        Me.CompletarTextBox.MaxLength = 1
        Me.CompletarTextBox.Name = "CompletarTextBox"
        Me.CompletarTextBox.Size = New System.Drawing.Size(31, 22)
        Me.CompletarTextBox.TabIndex = 22
        Me.CompletarTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(302, 341)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Completar"
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoTextBox.Location = New System.Drawing.Point(382, 281)
        Me.DescricaoTextBox.MaxLength = 50
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(152, 22)
        Me.DescricaoTextBox.TabIndex = 19
        '
        'DescricaoLabel
        '
        Me.DescricaoLabel.AutoSize = True
        Me.DescricaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescricaoLabel.Location = New System.Drawing.Point(303, 284)
        Me.DescricaoLabel.Name = "DescricaoLabel"
        Me.DescricaoLabel.Size = New System.Drawing.Size(70, 16)
        Me.DescricaoLabel.TabIndex = 20
        Me.DescricaoLabel.Text = "Descrição"
        '
        'TamanhoTextBox
        '
        Me.TamanhoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TamanhoTextBox.Location = New System.Drawing.Point(489, 338)
        Me.TamanhoTextBox.MaxLength = 50
        Me.TamanhoTextBox.Name = "TamanhoTextBox"
        Me.TamanhoTextBox.Size = New System.Drawing.Size(45, 22)
        Me.TamanhoTextBox.TabIndex = 23
        Me.TamanhoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(416, 341)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Tamanho"
        '
        'DataComboBox
        '
        Me.DataComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DataComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DataComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DataComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataComboBox.FormattingEnabled = True
        Me.DataComboBox.Location = New System.Drawing.Point(351, 366)
        Me.DataComboBox.Name = "DataComboBox"
        Me.DataComboBox.Size = New System.Drawing.Size(183, 24)
        Me.DataComboBox.TabIndex = 24
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(303, 369)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(37, 16)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "Data"
        '
        'HoraComboBox
        '
        Me.HoraComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.HoraComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.HoraComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HoraComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HoraComboBox.FormattingEnabled = True
        Me.HoraComboBox.Location = New System.Drawing.Point(351, 398)
        Me.HoraComboBox.Name = "HoraComboBox"
        Me.HoraComboBox.Size = New System.Drawing.Size(183, 24)
        Me.HoraComboBox.TabIndex = 25
        '
        'CampoDataGridView
        '
        Me.CampoDataGridView.AllowUserToAddRows = False
        Me.CampoDataGridView.AllowUserToDeleteRows = False
        Me.CampoDataGridView.AllowUserToResizeColumns = False
        Me.CampoDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CampoDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.CampoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.CampoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CampoDataGridView.ColumnHeadersVisible = False
        Me.CampoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.CampoDataGridView.Location = New System.Drawing.Point(15, 284)
        Me.CampoDataGridView.Name = "CampoDataGridView"
        Me.CampoDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CampoDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.CampoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CampoDataGridView.Size = New System.Drawing.Size(273, 256)
        Me.CampoDataGridView.TabIndex = 18
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(7, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(535, 2)
        Me.Label12.TabIndex = 28
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(7, 61)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(535, 2)
        Me.Label14.TabIndex = 30
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(7, 547)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(535, 2)
        Me.Label15.TabIndex = 31
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(7, 582)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(535, 2)
        Me.Label16.TabIndex = 32
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(7, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(2, 577)
        Me.Label17.TabIndex = 33
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(540, 6)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(2, 577)
        Me.Label18.TabIndex = 34
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(229, 552)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 25)
        Me.F9Button.TabIndex = 30
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(348, 552)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 25)
        Me.F12Button.TabIndex = 31
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'RegistrosComboBox
        '
        Me.RegistrosComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.RegistrosComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.RegistrosComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RegistrosComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegistrosComboBox.FormattingEnabled = True
        Me.RegistrosComboBox.Location = New System.Drawing.Point(15, 219)
        Me.RegistrosComboBox.Name = "RegistrosComboBox"
        Me.RegistrosComboBox.Size = New System.Drawing.Size(152, 24)
        Me.RegistrosComboBox.TabIndex = 15
        '
        'RegistroPanel
        '
        Me.RegistroPanel.Controls.Add(Me.RodapeRadioButton)
        Me.RegistroPanel.Controls.Add(Me.CorpoRadioButton)
        Me.RegistroPanel.Controls.Add(Me.CabecalhoRadioButton)
        Me.RegistroPanel.Location = New System.Drawing.Point(179, 215)
        Me.RegistroPanel.Name = "RegistroPanel"
        Me.RegistroPanel.Size = New System.Drawing.Size(316, 30)
        Me.RegistroPanel.TabIndex = 16
        '
        'RodapeRadioButton
        '
        Me.RodapeRadioButton.AutoSize = True
        Me.RodapeRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RodapeRadioButton.Location = New System.Drawing.Point(236, 5)
        Me.RodapeRadioButton.Name = "RodapeRadioButton"
        Me.RodapeRadioButton.Size = New System.Drawing.Size(68, 19)
        Me.RodapeRadioButton.TabIndex = 2
        Me.RodapeRadioButton.TabStop = True
        Me.RodapeRadioButton.Text = "Rodapé"
        Me.RodapeRadioButton.UseVisualStyleBackColor = True
        '
        'CorpoRadioButton
        '
        Me.CorpoRadioButton.AutoSize = True
        Me.CorpoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorpoRadioButton.Location = New System.Drawing.Point(131, 5)
        Me.CorpoRadioButton.Name = "CorpoRadioButton"
        Me.CorpoRadioButton.Size = New System.Drawing.Size(59, 19)
        Me.CorpoRadioButton.TabIndex = 1
        Me.CorpoRadioButton.TabStop = True
        Me.CorpoRadioButton.Text = "Corpo"
        Me.CorpoRadioButton.UseVisualStyleBackColor = True
        '
        'CabecalhoRadioButton
        '
        Me.CabecalhoRadioButton.AutoSize = True
        Me.CabecalhoRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CabecalhoRadioButton.Location = New System.Drawing.Point(6, 5)
        Me.CabecalhoRadioButton.Name = "CabecalhoRadioButton"
        Me.CabecalhoRadioButton.Size = New System.Drawing.Size(85, 19)
        Me.CabecalhoRadioButton.TabIndex = 0
        Me.CabecalhoRadioButton.TabStop = True
        Me.CabecalhoRadioButton.Text = "Cabeçalho"
        Me.CabecalhoRadioButton.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(107, 552)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(75, 25)
        Me.F8Button.TabIndex = 29
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'ExcluirButton
        '
        Me.ExcluirButton.Image = CType(resources.GetObject("ExcluirButton.Image"), System.Drawing.Image)
        Me.ExcluirButton.Location = New System.Drawing.Point(505, 218)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(31, 25)
        Me.ExcluirButton.TabIndex = 17
        Me.ExcluirButton.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(7, 87)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(535, 2)
        Me.Label19.TabIndex = 37
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(7, 250)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(535, 2)
        Me.Label20.TabIndex = 38
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(7, 209)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(535, 2)
        Me.Label13.TabIndex = 43
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FtpSenhaTextBox
        '
        Me.FtpSenhaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FtpSenhaTextBox.Location = New System.Drawing.Point(367, 154)
        Me.FtpSenhaTextBox.MaxLength = 50
        Me.FtpSenhaTextBox.Name = "FtpSenhaTextBox"
        Me.FtpSenhaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.FtpSenhaTextBox.Size = New System.Drawing.Size(163, 22)
        Me.FtpSenhaTextBox.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(308, 156)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 16)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "Senha"
        '
        'FtpTextBox
        '
        Me.FtpTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FtpTextBox.Location = New System.Drawing.Point(83, 129)
        Me.FtpTextBox.MaxLength = 50
        Me.FtpTextBox.Name = "FtpTextBox"
        Me.FtpTextBox.Size = New System.Drawing.Size(205, 22)
        Me.FtpTextBox.TabIndex = 9
        '
        'FtpLabel
        '
        Me.FtpLabel.AutoSize = True
        Me.FtpLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FtpLabel.Location = New System.Drawing.Point(15, 132)
        Me.FtpLabel.Name = "FtpLabel"
        Me.FtpLabel.Size = New System.Drawing.Size(28, 16)
        Me.FtpLabel.TabIndex = 40
        Me.FtpLabel.Text = "Ftp"
        '
        'ArquivoTextBox
        '
        Me.ArquivoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArquivoTextBox.Location = New System.Drawing.Point(367, 128)
        Me.ArquivoTextBox.MaxLength = 50
        Me.ArquivoTextBox.Name = "ArquivoTextBox"
        Me.ArquivoTextBox.Size = New System.Drawing.Size(164, 22)
        Me.ArquivoTextBox.TabIndex = 10
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(300, 132)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(57, 16)
        Me.Label21.TabIndex = 45
        Me.Label21.Text = "Arquivo"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(303, 401)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(38, 16)
        Me.Label22.TabIndex = 46
        Me.Label22.Text = "Hora"
        '
        'PromocaoRadioButton
        '
        Me.PromocaoRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromocaoRadioButton.Location = New System.Drawing.Point(302, 66)
        Me.PromocaoRadioButton.Name = "PromocaoRadioButton"
        Me.PromocaoRadioButton.Size = New System.Drawing.Size(91, 16)
        Me.PromocaoRadioButton.TabIndex = 5
        Me.PromocaoRadioButton.TabStop = True
        Me.PromocaoRadioButton.Text = "Promoção"
        Me.PromocaoRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PromocaoRadioButton.UseVisualStyleBackColor = True
        '
        'PrecoRadioButton
        '
        Me.PrecoRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrecoRadioButton.Location = New System.Drawing.Point(163, 66)
        Me.PrecoRadioButton.Name = "PrecoRadioButton"
        Me.PrecoRadioButton.Size = New System.Drawing.Size(63, 16)
        Me.PrecoRadioButton.TabIndex = 4
        Me.PrecoRadioButton.TabStop = True
        Me.PrecoRadioButton.Text = "Preço"
        Me.PrecoRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PrecoRadioButton.UseVisualStyleBackColor = True
        '
        'SaidaRadioButton
        '
        Me.SaidaRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaidaRadioButton.Location = New System.Drawing.Point(470, 67)
        Me.SaidaRadioButton.Name = "SaidaRadioButton"
        Me.SaidaRadioButton.Size = New System.Drawing.Size(63, 15)
        Me.SaidaRadioButton.TabIndex = 6
        Me.SaidaRadioButton.TabStop = True
        Me.SaidaRadioButton.Text = "Saída"
        Me.SaidaRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SaidaRadioButton.UseVisualStyleBackColor = True
        '
        'EntradaRadioButton
        '
        Me.EntradaRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EntradaRadioButton.Location = New System.Drawing.Point(14, 67)
        Me.EntradaRadioButton.Name = "EntradaRadioButton"
        Me.EntradaRadioButton.Size = New System.Drawing.Size(75, 16)
        Me.EntradaRadioButton.TabIndex = 3
        Me.EntradaRadioButton.TabStop = True
        Me.EntradaRadioButton.Text = "Entrada"
        Me.EntradaRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.EntradaRadioButton.UseVisualStyleBackColor = True
        '
        'RegistroLabel
        '
        Me.RegistroLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RegistroLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegistroLabel.Location = New System.Drawing.Point(14, 256)
        Me.RegistroLabel.Name = "RegistroLabel"
        Me.RegistroLabel.Size = New System.Drawing.Size(519, 20)
        Me.RegistroLabel.TabIndex = 51
        Me.RegistroLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsuarioTextBox
        '
        Me.UsuarioTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsuarioTextBox.Location = New System.Drawing.Point(83, 154)
        Me.UsuarioTextBox.MaxLength = 50
        Me.UsuarioTextBox.Name = "UsuarioTextBox"
        Me.UsuarioTextBox.Size = New System.Drawing.Size(205, 22)
        Me.UsuarioTextBox.TabIndex = 11
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(14, 157)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(56, 16)
        Me.Label23.TabIndex = 53
        Me.Label23.Text = "Usuário"
        '
        'CaminhoTextBox
        '
        Me.CaminhoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaminhoTextBox.Location = New System.Drawing.Point(83, 179)
        Me.CaminhoTextBox.MaxLength = 300
        Me.CaminhoTextBox.Name = "CaminhoTextBox"
        Me.CaminhoTextBox.Size = New System.Drawing.Size(340, 22)
        Me.CaminhoTextBox.TabIndex = 13
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(12, 182)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(65, 16)
        Me.Label24.TabIndex = 55
        Me.Label24.Text = "Caminho"
        '
        'TimerTextBox
        '
        Me.TimerTextBox.Enabled = False
        Me.TimerTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimerTextBox.Location = New System.Drawing.Point(487, 179)
        Me.TimerTextBox.MaxLength = 50
        Me.TimerTextBox.Name = "TimerTextBox"
        Me.TimerTextBox.Size = New System.Drawing.Size(43, 22)
        Me.TimerTextBox.TabIndex = 14
        Me.TimerTextBox.Text = "0"
        Me.TimerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(429, 182)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(45, 16)
        Me.Label25.TabIndex = 57
        Me.Label25.Text = "Timer"
        '
        'PassiveCheckBox
        '
        Me.PassiveCheckBox.AutoSize = True
        Me.PassiveCheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PassiveCheckBox.Location = New System.Drawing.Point(461, 98)
        Me.PassiveCheckBox.Name = "PassiveCheckBox"
        Me.PassiveCheckBox.Size = New System.Drawing.Size(69, 18)
        Me.PassiveCheckBox.TabIndex = 8
        Me.PassiveCheckBox.Text = "Passive"
        Me.PassiveCheckBox.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.WSRadioButton)
        Me.Panel1.Controls.Add(Me.FtpRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(14, 92)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(229, 32)
        Me.Panel1.TabIndex = 7
        '
        'WSRadioButton
        '
        Me.WSRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WSRadioButton.Location = New System.Drawing.Point(153, 5)
        Me.WSRadioButton.Name = "WSRadioButton"
        Me.WSRadioButton.Size = New System.Drawing.Size(63, 21)
        Me.WSRadioButton.TabIndex = 1
        Me.WSRadioButton.Text = "WS"
        Me.WSRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.WSRadioButton.UseVisualStyleBackColor = True
        '
        'FtpRadioButton
        '
        Me.FtpRadioButton.Checked = True
        Me.FtpRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FtpRadioButton.Location = New System.Drawing.Point(4, 6)
        Me.FtpRadioButton.Name = "FtpRadioButton"
        Me.FtpRadioButton.Size = New System.Drawing.Size(75, 21)
        Me.FtpRadioButton.TabIndex = 0
        Me.FtpRadioButton.TabStop = True
        Me.FtpRadioButton.Text = "FTP"
        Me.FtpRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FtpRadioButton.UseVisualStyleBackColor = True
        '
        'FormLay001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(547, 591)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PassiveCheckBox)
        Me.Controls.Add(Me.TimerTextBox)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.CaminhoTextBox)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.UsuarioTextBox)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.RegistroLabel)
        Me.Controls.Add(Me.PromocaoRadioButton)
        Me.Controls.Add(Me.PrecoRadioButton)
        Me.Controls.Add(Me.SaidaRadioButton)
        Me.Controls.Add(Me.EntradaRadioButton)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.ArquivoTextBox)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.FtpSenhaTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FtpTextBox)
        Me.Controls.Add(Me.FtpLabel)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.ExcluirButton)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.RegistroPanel)
        Me.Controls.Add(Me.RegistrosComboBox)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.CampoDataGridView)
        Me.Controls.Add(Me.HoraComboBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.DataComboBox)
        Me.Controls.Add(Me.TamanhoTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.DescricaoLabel)
        Me.Controls.Add(Me.CompletarTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.AlinhamentoPanel)
        Me.Controls.Add(Me.CasasTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.SeparadorPanel)
        Me.Controls.Add(Me.FinalTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.InicioTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.SenhaSmtpTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.SmtpTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.EmailTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormLay001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Layout De Pedido"
        Me.SeparadorPanel.ResumeLayout(False)
        Me.SeparadorPanel.PerformLayout()
        Me.AlinhamentoPanel.ResumeLayout(False)
        Me.AlinhamentoPanel.PerformLayout()
        CType(Me.CampoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RegistroPanel.ResumeLayout(False)
        Me.RegistroPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
