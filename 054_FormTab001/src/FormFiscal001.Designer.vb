Partial Class FormFiscal001
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFiscal001))
        Me.label28 = New System.Windows.Forms.Label()
        Me.label27 = New System.Windows.Forms.Label()
        Me.MvaIntlabel = New System.Windows.Forms.Label()
        Me.MvaEstlabel = New System.Windows.Forms.Label()
        Me.MvacomboBox = New System.Windows.Forms.ComboBox()
        Me.label24 = New System.Windows.Forms.Label()
        Me.label22 = New System.Windows.Forms.Label()
        Me.CFOPcomboBox = New System.Windows.Forms.ComboBox()
        Me.label21 = New System.Windows.Forms.Label()
        Me.label20 = New System.Windows.Forms.Label()
        Me.OperacaocomboBox = New System.Windows.Forms.ComboBox()
        Me.CofinscomboBox = New System.Windows.Forms.ComboBox()
        Me.PiscomboBox = New System.Windows.Forms.ComboBox()
        Me.IpitextBox = New System.Windows.Forms.TextBox()
        Me.label19 = New System.Windows.Forms.Label()
        Me.label18 = New System.Windows.Forms.Label()
        Me.OrigemcomboBox = New System.Windows.Forms.ComboBox()
        Me.label16 = New System.Windows.Forms.Label()
        Me.SituacaocomboBox = New System.Windows.Forms.ComboBox()
        Me.TributacaotextBox = New System.Windows.Forms.TextBox()
        Me.label17 = New System.Windows.Forms.Label()
        Me.TributacaocomboBox = New System.Windows.Forms.ComboBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.TipoComboBox = New System.Windows.Forms.ComboBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.DentroradioButton = New System.Windows.Forms.RadioButton()
        Me.EntradaradioButton = New System.Windows.Forms.RadioButton()
        Me.ForaradioButton = New System.Windows.Forms.RadioButton()
        Me.label12 = New System.Windows.Forms.Label()
        Me.SaidaradioButton = New System.Windows.Forms.RadioButton()
        Me.CpfradioButton = New System.Windows.Forms.RadioButton()
        Me.Cofinslabel = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.Pislabel = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.DescricaotextBox = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.ClassificacaotextBox = New System.Windows.Forms.TextBox()
        Me.CnpjradioButton = New System.Windows.Forms.RadioButton()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.PrincipalcheckBox = New System.Windows.Forms.CheckBox()
        Me.Estadopanel = New System.Windows.Forms.Panel()
        Me.IOpanel = New System.Windows.Forms.Panel()
        Me.Cgcpfpanel = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F4button = New System.Windows.Forms.Button()
        Me.F12button = New System.Windows.Forms.Button()
        Me.F9button = New System.Windows.Forms.Button()
        Me.SituacaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DesoneradoComboBox = New System.Windows.Forms.ComboBox()
        Me.DesoneradoTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Estadopanel.SuspendLayout()
        Me.IOpanel.SuspendLayout()
        Me.Cgcpfpanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'label28
        '
        Me.label28.AutoSize = True
        Me.label28.Location = New System.Drawing.Point(554, 315)
        Me.label28.Name = "label28"
        Me.label28.Size = New System.Drawing.Size(43, 19)
        Me.label28.TabIndex = 117
        Me.label28.Text = "Inter"
        '
        'label27
        '
        Me.label27.AutoSize = True
        Me.label27.Location = New System.Drawing.Point(455, 315)
        Me.label27.Name = "label27"
        Me.label27.Size = New System.Drawing.Size(76, 19)
        Me.label27.TabIndex = 116
        Me.label27.Text = "Estadual"
        '
        'MvaIntlabel
        '
        Me.MvaIntlabel.BackColor = System.Drawing.SystemColors.Control
        Me.MvaIntlabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MvaIntlabel.Location = New System.Drawing.Point(547, 343)
        Me.MvaIntlabel.Name = "MvaIntlabel"
        Me.MvaIntlabel.Size = New System.Drawing.Size(60, 26)
        Me.MvaIntlabel.TabIndex = 115
        Me.MvaIntlabel.Text = "0,00"
        Me.MvaIntlabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MvaEstlabel
        '
        Me.MvaEstlabel.BackColor = System.Drawing.SystemColors.Control
        Me.MvaEstlabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MvaEstlabel.Location = New System.Drawing.Point(461, 343)
        Me.MvaEstlabel.Name = "MvaEstlabel"
        Me.MvaEstlabel.Size = New System.Drawing.Size(60, 26)
        Me.MvaEstlabel.TabIndex = 114
        Me.MvaEstlabel.Text = "0,00"
        Me.MvaEstlabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MvacomboBox
        '
        Me.MvacomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.MvacomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MvacomboBox.FormattingEnabled = True
        Me.MvacomboBox.Location = New System.Drawing.Point(333, 344)
        Me.MvacomboBox.Name = "MvacomboBox"
        Me.MvacomboBox.Size = New System.Drawing.Size(113, 27)
        Me.MvacomboBox.TabIndex = 18
        '
        'label24
        '
        Me.label24.AutoSize = True
        Me.label24.Location = New System.Drawing.Point(281, 347)
        Me.label24.Name = "label24"
        Me.label24.Size = New System.Drawing.Size(43, 19)
        Me.label24.TabIndex = 113
        Me.label24.Text = "MVA"
        '
        'label22
        '
        Me.label22.AutoSize = True
        Me.label22.Location = New System.Drawing.Point(365, 210)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(25, 19)
        Me.label22.TabIndex = 110
        Me.label22.Text = "%"
        '
        'CFOPcomboBox
        '
        Me.CFOPcomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CFOPcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CFOPcomboBox.FormattingEnabled = True
        Me.CFOPcomboBox.Location = New System.Drawing.Point(111, 344)
        Me.CFOPcomboBox.Name = "CFOPcomboBox"
        Me.CFOPcomboBox.Size = New System.Drawing.Size(164, 27)
        Me.CFOPcomboBox.TabIndex = 17
        '
        'label21
        '
        Me.label21.AutoSize = True
        Me.label21.Location = New System.Drawing.Point(13, 347)
        Me.label21.Name = "label21"
        Me.label21.Size = New System.Drawing.Size(54, 19)
        Me.label21.TabIndex = 109
        Me.label21.Text = "CFOP"
        '
        'label20
        '
        Me.label20.AutoSize = True
        Me.label20.Location = New System.Drawing.Point(372, 22)
        Me.label20.Name = "label20"
        Me.label20.Size = New System.Drawing.Size(83, 19)
        Me.label20.TabIndex = 108
        Me.label20.Text = "Operação"
        '
        'OperacaocomboBox
        '
        Me.OperacaocomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.OperacaocomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperacaocomboBox.FormattingEnabled = True
        Me.OperacaocomboBox.Location = New System.Drawing.Point(468, 19)
        Me.OperacaocomboBox.Name = "OperacaocomboBox"
        Me.OperacaocomboBox.Size = New System.Drawing.Size(293, 27)
        Me.OperacaocomboBox.TabIndex = 1
        '
        'CofinscomboBox
        '
        Me.CofinscomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CofinscomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CofinscomboBox.FormattingEnabled = True
        Me.CofinscomboBox.Location = New System.Drawing.Point(488, 167)
        Me.CofinscomboBox.Name = "CofinscomboBox"
        Me.CofinscomboBox.Size = New System.Drawing.Size(89, 27)
        Me.CofinscomboBox.TabIndex = 8
        '
        'PiscomboBox
        '
        Me.PiscomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.PiscomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PiscomboBox.FormattingEnabled = True
        Me.PiscomboBox.Location = New System.Drawing.Point(111, 167)
        Me.PiscomboBox.Name = "PiscomboBox"
        Me.PiscomboBox.Size = New System.Drawing.Size(96, 27)
        Me.PiscomboBox.TabIndex = 7
        '
        'IpitextBox
        '
        Me.IpitextBox.HideSelection = False
        Me.IpitextBox.Location = New System.Drawing.Point(708, 282)
        Me.IpitextBox.Name = "IpitextBox"
        Me.IpitextBox.Size = New System.Drawing.Size(57, 26)
        Me.IpitextBox.TabIndex = 16
        Me.IpitextBox.Text = "0,00"
        Me.IpitextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'label19
        '
        Me.label19.AutoSize = True
        Me.label19.Location = New System.Drawing.Point(639, 285)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(58, 19)
        Me.label19.TabIndex = 107
        Me.label19.Text = "IPI (%)"
        '
        'label18
        '
        Me.label18.AutoSize = True
        Me.label18.Location = New System.Drawing.Point(13, 285)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(64, 19)
        Me.label18.TabIndex = 106
        Me.label18.Text = "Origem"
        '
        'OrigemcomboBox
        '
        Me.OrigemcomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.OrigemcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OrigemcomboBox.FormattingEnabled = True
        Me.OrigemcomboBox.Location = New System.Drawing.Point(111, 282)
        Me.OrigemcomboBox.Name = "OrigemcomboBox"
        Me.OrigemcomboBox.Size = New System.Drawing.Size(522, 27)
        Me.OrigemcomboBox.TabIndex = 15
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.Location = New System.Drawing.Point(390, 210)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(76, 19)
        Me.label16.TabIndex = 105
        Me.label16.Text = "Situação"
        '
        'SituacaocomboBox
        '
        Me.SituacaocomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SituacaocomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SituacaocomboBox.FormattingEnabled = True
        Me.SituacaocomboBox.Location = New System.Drawing.Point(471, 207)
        Me.SituacaocomboBox.Name = "SituacaocomboBox"
        Me.SituacaocomboBox.Size = New System.Drawing.Size(230, 27)
        Me.SituacaocomboBox.TabIndex = 11
        '
        'TributacaotextBox
        '
        Me.TributacaotextBox.HideSelection = False
        Me.TributacaotextBox.Location = New System.Drawing.Point(306, 207)
        Me.TributacaotextBox.Name = "TributacaotextBox"
        Me.TributacaotextBox.Size = New System.Drawing.Size(57, 26)
        Me.TributacaotextBox.TabIndex = 10
        Me.TributacaotextBox.Text = "0,00"
        Me.TributacaotextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'label17
        '
        Me.label17.AutoSize = True
        Me.label17.Location = New System.Drawing.Point(13, 210)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(90, 19)
        Me.label17.TabIndex = 104
        Me.label17.Text = "Tributação"
        '
        'TributacaocomboBox
        '
        Me.TributacaocomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TributacaocomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TributacaocomboBox.FormattingEnabled = True
        Me.TributacaocomboBox.Location = New System.Drawing.Point(108, 207)
        Me.TributacaocomboBox.Name = "TributacaocomboBox"
        Me.TributacaocomboBox.Size = New System.Drawing.Size(194, 27)
        Me.TributacaocomboBox.TabIndex = 9
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Location = New System.Drawing.Point(13, 75)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(121, 19)
        Me.label15.TabIndex = 103
        Me.label15.Text = "Tipo Operação"
        '
        'TipoComboBox
        '
        Me.TipoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TipoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoComboBox.FormattingEnabled = True
        Me.TipoComboBox.Location = New System.Drawing.Point(159, 72)
        Me.TipoComboBox.Name = "TipoComboBox"
        Me.TipoComboBox.Size = New System.Drawing.Size(196, 27)
        Me.TipoComboBox.TabIndex = 2
        '
        'label13
        '
        Me.label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label13.Location = New System.Drawing.Point(7, 379)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(769, 2)
        Me.label13.TabIndex = 102
        '
        'DentroradioButton
        '
        Me.DentroradioButton.AutoSize = True
        Me.DentroradioButton.Location = New System.Drawing.Point(142, 6)
        Me.DentroradioButton.Name = "DentroradioButton"
        Me.DentroradioButton.Size = New System.Drawing.Size(135, 20)
        Me.DentroradioButton.TabIndex = 1
        Me.DentroradioButton.TabStop = True
        Me.DentroradioButton.Text = "Dentro Do Estado"
        Me.DentroradioButton.UseVisualStyleBackColor = True
        '
        'EntradaradioButton
        '
        Me.EntradaradioButton.AutoSize = True
        Me.EntradaradioButton.Location = New System.Drawing.Point(10, 5)
        Me.EntradaradioButton.Name = "EntradaradioButton"
        Me.EntradaradioButton.Size = New System.Drawing.Size(75, 20)
        Me.EntradaradioButton.TabIndex = 0
        Me.EntradaradioButton.TabStop = True
        Me.EntradaradioButton.Text = "Entrada"
        Me.EntradaradioButton.UseVisualStyleBackColor = True
        '
        'ForaradioButton
        '
        Me.ForaradioButton.AutoSize = True
        Me.ForaradioButton.Location = New System.Drawing.Point(10, 6)
        Me.ForaradioButton.Name = "ForaradioButton"
        Me.ForaradioButton.Size = New System.Drawing.Size(122, 20)
        Me.ForaradioButton.TabIndex = 0
        Me.ForaradioButton.TabStop = True
        Me.ForaradioButton.Text = "Fora Do Estado"
        Me.ForaradioButton.UseVisualStyleBackColor = True
        '
        'label12
        '
        Me.label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label12.Location = New System.Drawing.Point(7, 58)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(769, 2)
        Me.label12.TabIndex = 101
        '
        'SaidaradioButton
        '
        Me.SaidaradioButton.AutoSize = True
        Me.SaidaradioButton.Location = New System.Drawing.Point(98, 5)
        Me.SaidaradioButton.Name = "SaidaradioButton"
        Me.SaidaradioButton.Size = New System.Drawing.Size(63, 20)
        Me.SaidaradioButton.TabIndex = 1
        Me.SaidaradioButton.TabStop = True
        Me.SaidaradioButton.Text = "Saída"
        Me.SaidaradioButton.UseVisualStyleBackColor = True
        '
        'CpfradioButton
        '
        Me.CpfradioButton.AutoSize = True
        Me.CpfradioButton.Location = New System.Drawing.Point(84, 5)
        Me.CpfradioButton.Name = "CpfradioButton"
        Me.CpfradioButton.Size = New System.Drawing.Size(52, 20)
        Me.CpfradioButton.TabIndex = 1
        Me.CpfradioButton.TabStop = True
        Me.CpfradioButton.Text = "CPF"
        Me.CpfradioButton.UseVisualStyleBackColor = True
        '
        'Cofinslabel
        '
        Me.Cofinslabel.BackColor = System.Drawing.SystemColors.Control
        Me.Cofinslabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Cofinslabel.Location = New System.Drawing.Point(596, 168)
        Me.Cofinslabel.Name = "Cofinslabel"
        Me.Cofinslabel.Size = New System.Drawing.Size(85, 26)
        Me.Cofinslabel.TabIndex = 97
        Me.Cofinslabel.Text = "0,0000"
        Me.Cofinslabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Location = New System.Drawing.Point(418, 170)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(59, 19)
        Me.label14.TabIndex = 96
        Me.label14.Text = "Cofins"
        '
        'Pislabel
        '
        Me.Pislabel.BackColor = System.Drawing.SystemColors.Control
        Me.Pislabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pislabel.Location = New System.Drawing.Point(220, 166)
        Me.Pislabel.Name = "Pislabel"
        Me.Pislabel.Size = New System.Drawing.Size(85, 26)
        Me.Pislabel.TabIndex = 91
        Me.Pislabel.Text = "0,0000"
        Me.Pislabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(13, 170)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(33, 19)
        Me.label7.TabIndex = 88
        Me.label7.Text = "Pis"
        '
        'DescricaotextBox
        '
        Me.DescricaotextBox.HideSelection = False
        Me.DescricaotextBox.Location = New System.Drawing.Point(468, 72)
        Me.DescricaotextBox.Name = "DescricaotextBox"
        Me.DescricaotextBox.Size = New System.Drawing.Size(295, 26)
        Me.DescricaotextBox.TabIndex = 3
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(370, 75)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(86, 19)
        Me.label6.TabIndex = 85
        Me.label6.Text = "Descrição"
        '
        'ClassificacaotextBox
        '
        Me.ClassificacaotextBox.HideSelection = False
        Me.ClassificacaotextBox.Location = New System.Drawing.Point(177, 19)
        Me.ClassificacaotextBox.Name = "ClassificacaotextBox"
        Me.ClassificacaotextBox.Size = New System.Drawing.Size(178, 26)
        Me.ClassificacaotextBox.TabIndex = 0
        Me.ClassificacaotextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CnpjradioButton
        '
        Me.CnpjradioButton.AutoSize = True
        Me.CnpjradioButton.Location = New System.Drawing.Point(10, 5)
        Me.CnpjradioButton.Name = "CnpjradioButton"
        Me.CnpjradioButton.Size = New System.Drawing.Size(60, 20)
        Me.CnpjradioButton.TabIndex = 0
        Me.CnpjradioButton.TabStop = True
        Me.CnpjradioButton.Text = "CNPJ"
        Me.CnpjradioButton.UseVisualStyleBackColor = True
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(13, 22)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(150, 19)
        Me.label5.TabIndex = 83
        Me.label5.Text = "Classificação/Ncm"
        '
        'label4
        '
        Me.label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label4.Location = New System.Drawing.Point(774, 4)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(2, 428)
        Me.label4.TabIndex = 81
        '
        'label3
        '
        Me.label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label3.Location = New System.Drawing.Point(6, 5)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(2, 427)
        Me.label3.TabIndex = 79
        '
        'label2
        '
        Me.label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label2.Location = New System.Drawing.Point(7, 429)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(769, 2)
        Me.label2.TabIndex = 77
        '
        'label1
        '
        Me.label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label1.Location = New System.Drawing.Point(6, 5)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(769, 2)
        Me.label1.TabIndex = 74
        '
        'PrincipalcheckBox
        '
        Me.PrincipalcheckBox.AutoSize = True
        Me.PrincipalcheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrincipalcheckBox.Location = New System.Drawing.Point(626, 344)
        Me.PrincipalcheckBox.Name = "PrincipalcheckBox"
        Me.PrincipalcheckBox.Size = New System.Drawing.Size(144, 20)
        Me.PrincipalcheckBox.TabIndex = 19
        Me.PrincipalcheckBox.Text = "Cadastro Principal"
        Me.PrincipalcheckBox.UseVisualStyleBackColor = True
        '
        'Estadopanel
        '
        Me.Estadopanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Estadopanel.Controls.Add(Me.DentroradioButton)
        Me.Estadopanel.Controls.Add(Me.ForaradioButton)
        Me.Estadopanel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Estadopanel.Location = New System.Drawing.Point(240, 118)
        Me.Estadopanel.Name = "Estadopanel"
        Me.Estadopanel.Size = New System.Drawing.Size(288, 34)
        Me.Estadopanel.TabIndex = 5
        '
        'IOpanel
        '
        Me.IOpanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.IOpanel.Controls.Add(Me.SaidaradioButton)
        Me.IOpanel.Controls.Add(Me.EntradaradioButton)
        Me.IOpanel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IOpanel.Location = New System.Drawing.Point(593, 118)
        Me.IOpanel.Name = "IOpanel"
        Me.IOpanel.Size = New System.Drawing.Size(171, 34)
        Me.IOpanel.TabIndex = 6
        '
        'Cgcpfpanel
        '
        Me.Cgcpfpanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Cgcpfpanel.Controls.Add(Me.CpfradioButton)
        Me.Cgcpfpanel.Controls.Add(Me.CnpjradioButton)
        Me.Cgcpfpanel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cgcpfpanel.Location = New System.Drawing.Point(17, 118)
        Me.Cgcpfpanel.Name = "Cgcpfpanel"
        Me.Cgcpfpanel.Size = New System.Drawing.Size(149, 34)
        Me.Cgcpfpanel.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(310, 170)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(25, 19)
        Me.Label8.TabIndex = 119
        Me.Label8.Text = "%"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(689, 170)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 19)
        Me.Label9.TabIndex = 120
        Me.Label9.Text = "%"
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(306, 386)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(75, 35)
        Me.F6Button.TabIndex = 21
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F4button
        '
        Me.F4button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4button.Image = CType(resources.GetObject("F4button.Image"), System.Drawing.Image)
        Me.F4button.Location = New System.Drawing.Point(208, 386)
        Me.F4button.Name = "F4button"
        Me.F4button.Size = New System.Drawing.Size(75, 35)
        Me.F4button.TabIndex = 20
        Me.F4button.Text = "F4"
        Me.F4button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4button.UseVisualStyleBackColor = True
        '
        'F12button
        '
        Me.F12button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12button.Image = CType(resources.GetObject("F12button.Image"), System.Drawing.Image)
        Me.F12button.Location = New System.Drawing.Point(501, 386)
        Me.F12button.Name = "F12button"
        Me.F12button.Size = New System.Drawing.Size(75, 35)
        Me.F12button.TabIndex = 23
        Me.F12button.Text = "F12"
        Me.F12button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12button.UseVisualStyleBackColor = True
        '
        'F9button
        '
        Me.F9button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9button.Image = CType(resources.GetObject("F9button.Image"), System.Drawing.Image)
        Me.F9button.Location = New System.Drawing.Point(404, 386)
        Me.F9button.Name = "F9button"
        Me.F9button.Size = New System.Drawing.Size(75, 35)
        Me.F9button.TabIndex = 22
        Me.F9button.Text = "F9"
        Me.F9button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9button.UseVisualStyleBackColor = True
        '
        'SituacaoTextBox
        '
        Me.SituacaoTextBox.HideSelection = False
        Me.SituacaoTextBox.Location = New System.Drawing.Point(708, 207)
        Me.SituacaoTextBox.Name = "SituacaoTextBox"
        Me.SituacaoTextBox.Size = New System.Drawing.Size(57, 26)
        Me.SituacaoTextBox.TabIndex = 12
        Me.SituacaoTextBox.Text = "0,00"
        Me.SituacaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(14, 247)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(166, 19)
        Me.Label10.TabIndex = 122
        Me.Label10.Text = "Motivo Desoneração"
        '
        'DesoneradoComboBox
        '
        Me.DesoneradoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DesoneradoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DesoneradoComboBox.FormattingEnabled = True
        Me.DesoneradoComboBox.Location = New System.Drawing.Point(210, 244)
        Me.DesoneradoComboBox.Name = "DesoneradoComboBox"
        Me.DesoneradoComboBox.Size = New System.Drawing.Size(445, 27)
        Me.DesoneradoComboBox.TabIndex = 13
        '
        'DesoneradoTextBox
        '
        Me.DesoneradoTextBox.HideSelection = False
        Me.DesoneradoTextBox.Location = New System.Drawing.Point(672, 244)
        Me.DesoneradoTextBox.Name = "DesoneradoTextBox"
        Me.DesoneradoTextBox.Size = New System.Drawing.Size(57, 26)
        Me.DesoneradoTextBox.TabIndex = 14
        Me.DesoneradoTextBox.Text = "0,00"
        Me.DesoneradoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(737, 247)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(25, 19)
        Me.Label11.TabIndex = 124
        Me.Label11.Text = "%"
        '
        'FormFiscal001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 437)
        Me.Controls.Add(Me.DesoneradoTextBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.DesoneradoComboBox)
        Me.Controls.Add(Me.SituacaoTextBox)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.label28)
        Me.Controls.Add(Me.label27)
        Me.Controls.Add(Me.MvaIntlabel)
        Me.Controls.Add(Me.MvaEstlabel)
        Me.Controls.Add(Me.MvacomboBox)
        Me.Controls.Add(Me.label24)
        Me.Controls.Add(Me.label22)
        Me.Controls.Add(Me.CFOPcomboBox)
        Me.Controls.Add(Me.label21)
        Me.Controls.Add(Me.F4button)
        Me.Controls.Add(Me.label20)
        Me.Controls.Add(Me.OperacaocomboBox)
        Me.Controls.Add(Me.CofinscomboBox)
        Me.Controls.Add(Me.PiscomboBox)
        Me.Controls.Add(Me.IpitextBox)
        Me.Controls.Add(Me.label19)
        Me.Controls.Add(Me.label18)
        Me.Controls.Add(Me.OrigemcomboBox)
        Me.Controls.Add(Me.label16)
        Me.Controls.Add(Me.SituacaocomboBox)
        Me.Controls.Add(Me.TributacaotextBox)
        Me.Controls.Add(Me.label17)
        Me.Controls.Add(Me.TributacaocomboBox)
        Me.Controls.Add(Me.F12button)
        Me.Controls.Add(Me.F9button)
        Me.Controls.Add(Me.label15)
        Me.Controls.Add(Me.TipoComboBox)
        Me.Controls.Add(Me.label13)
        Me.Controls.Add(Me.label12)
        Me.Controls.Add(Me.Cofinslabel)
        Me.Controls.Add(Me.label14)
        Me.Controls.Add(Me.Pislabel)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.DescricaotextBox)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.ClassificacaotextBox)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.PrincipalcheckBox)
        Me.Controls.Add(Me.Estadopanel)
        Me.Controls.Add(Me.IOpanel)
        Me.Controls.Add(Me.Cgcpfpanel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormFiscal001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cadastro De Operação Fiscal"
        Me.Estadopanel.ResumeLayout(False)
        Me.Estadopanel.PerformLayout()
        Me.IOpanel.ResumeLayout(False)
        Me.IOpanel.PerformLayout()
        Me.Cgcpfpanel.ResumeLayout(False)
        Me.Cgcpfpanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
