Partial Class FormEcf
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEcf))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TerminalLabel = New System.Windows.Forms.Label()
        Me.TerminalComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumSerieTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CooInicialTextBox = New System.Windows.Forms.TextBox()
        Me.CooFinalTextBox = New System.Windows.Forms.TextBox()
        Me.CooReducaoZTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NumCFInicialTextBox = New System.Windows.Forms.TextBox()
        Me.NumCFFinalTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ContadorRedZTextBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GTInicialTextBox = New System.Windows.Forms.TextBox()
        Me.GtFinalTextBox = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ContadorReinicioTextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.QtdCanceladosTextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ValorCancelamentosTextBox = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.HoraEmissaoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.ValorDescontosTextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.VendaBrutaTextBox = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Cod6TextBox = New System.Windows.Forms.TextBox()
        Me.Cod5TextBox = New System.Windows.Forms.TextBox()
        Me.Cod4TextBox = New System.Windows.Forms.TextBox()
        Me.Cod3TextBox = New System.Windows.Forms.TextBox()
        Me.Cod2TextBox = New System.Windows.Forms.TextBox()
        Me.Cod1TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq1TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr1TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr2TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq2TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr3TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq3TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr4TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq4TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr5TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq5TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr6TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq6TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr12TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq12TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr11TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq11TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr10TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq10TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr9TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq9TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr8TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq8TextBox = New System.Windows.Forms.TextBox()
        Me.Vlr7TextBox = New System.Windows.Forms.TextBox()
        Me.Aliq7TextBox = New System.Windows.Forms.TextBox()
        Me.Cod7TextBox = New System.Windows.Forms.TextBox()
        Me.Cod8TextBox = New System.Windows.Forms.TextBox()
        Me.Cod9TextBox = New System.Windows.Forms.TextBox()
        Me.Cod10TextBox = New System.Windows.Forms.TextBox()
        Me.Cod11TextBox = New System.Windows.Forms.TextBox()
        Me.Cod12TextBox = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ValorNFiscalTextBox = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ValorAcrescimoTextBox = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.DscTerminalLabel = New System.Windows.Forms.Label()
        Me.Icm1TextBox = New System.Windows.Forms.TextBox()
        Me.Icm2TextBox = New System.Windows.Forms.TextBox()
        Me.Icm4TextBox = New System.Windows.Forms.TextBox()
        Me.Icm3TextBox = New System.Windows.Forms.TextBox()
        Me.Icm5TextBox = New System.Windows.Forms.TextBox()
        Me.Icm6TextBox = New System.Windows.Forms.TextBox()
        Me.Icm12TextBox = New System.Windows.Forms.TextBox()
        Me.Icm11TextBox = New System.Windows.Forms.TextBox()
        Me.Icm9TextBox = New System.Windows.Forms.TextBox()
        Me.Icm10TextBox = New System.Windows.Forms.TextBox()
        Me.Icm8TextBox = New System.Windows.Forms.TextBox()
        Me.Icm7TextBox = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.ReducaoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(5, 6)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 550)
        Me.Label6.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(777, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 550)
        Me.Label1.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(5, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(774, 2)
        Me.Label2.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(5, 556)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(774, 2)
        Me.Label3.TabIndex = 105
        '
        'TerminalLabel
        '
        Me.TerminalLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TerminalLabel.AutoSize = True
        Me.TerminalLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TerminalLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TerminalLabel.Location = New System.Drawing.Point(12, 16)
        Me.TerminalLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TerminalLabel.Name = "TerminalLabel"
        Me.TerminalLabel.Size = New System.Drawing.Size(74, 19)
        Me.TerminalLabel.TabIndex = 1
        Me.TerminalLabel.Text = "Terminal"
        '
        'TerminalComboBox
        '
        Me.TerminalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TerminalComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TerminalComboBox.FormattingEnabled = True
        Me.TerminalComboBox.Location = New System.Drawing.Point(141, 10)
        Me.TerminalComboBox.Name = "TerminalComboBox"
        Me.TerminalComboBox.Size = New System.Drawing.Size(87, 27)
        Me.TerminalComboBox.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TerminalComboBox, "Código Terminal ")
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(511, 16)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(159, 19)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Data Movimentação"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(13, 52)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 18)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Nº Série"
        '
        'NumSerieTextBox
        '
        Me.NumSerieTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NumSerieTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumSerieTextBox.Location = New System.Drawing.Point(141, 49)
        Me.NumSerieTextBox.MaxLength = 30
        Me.NumSerieTextBox.Name = "NumSerieTextBox"
        Me.NumSerieTextBox.Size = New System.Drawing.Size(327, 25)
        Me.NumSerieTextBox.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.NumSerieTextBox, "Número de Série da Ecf (FAB)")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(13, 83)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 18)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "COO Inicial"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(322, 83)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 18)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "COO Final"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(584, 83)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(122, 18)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "COO Redução Z"
        '
        'CooInicialTextBox
        '
        Me.CooInicialTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CooInicialTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CooInicialTextBox.Location = New System.Drawing.Point(141, 80)
        Me.CooInicialTextBox.MaxLength = 6
        Me.CooInicialTextBox.Name = "CooInicialTextBox"
        Me.CooInicialTextBox.Size = New System.Drawing.Size(60, 25)
        Me.CooInicialTextBox.TabIndex = 13
        '
        'CooFinalTextBox
        '
        Me.CooFinalTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CooFinalTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CooFinalTextBox.Location = New System.Drawing.Point(407, 80)
        Me.CooFinalTextBox.MaxLength = 6
        Me.CooFinalTextBox.Name = "CooFinalTextBox"
        Me.CooFinalTextBox.Size = New System.Drawing.Size(60, 25)
        Me.CooFinalTextBox.TabIndex = 15
        '
        'CooReducaoZTextBox
        '
        Me.CooReducaoZTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CooReducaoZTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CooReducaoZTextBox.Location = New System.Drawing.Point(709, 80)
        Me.CooReducaoZTextBox.MaxLength = 6
        Me.CooReducaoZTextBox.Name = "CooReducaoZTextBox"
        Me.CooReducaoZTextBox.Size = New System.Drawing.Size(62, 25)
        Me.CooReducaoZTextBox.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(13, 114)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(123, 18)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Nº Cupom Inicial"
        '
        'NumCFInicialTextBox
        '
        Me.NumCFInicialTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NumCFInicialTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumCFInicialTextBox.Location = New System.Drawing.Point(141, 111)
        Me.NumCFInicialTextBox.MaxLength = 7
        Me.NumCFInicialTextBox.Name = "NumCFInicialTextBox"
        Me.NumCFInicialTextBox.Size = New System.Drawing.Size(72, 25)
        Me.NumCFInicialTextBox.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.NumCFInicialTextBox, "Coo do Cupom Fiscal Inicial")
        '
        'NumCFFinalTextBox
        '
        Me.NumCFFinalTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NumCFFinalTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumCFFinalTextBox.Location = New System.Drawing.Point(408, 111)
        Me.NumCFFinalTextBox.MaxLength = 7
        Me.NumCFFinalTextBox.Name = "NumCFFinalTextBox"
        Me.NumCFFinalTextBox.Size = New System.Drawing.Size(71, 25)
        Me.NumCFFinalTextBox.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.NumCFFinalTextBox, "Coo do Cupom Fiscal Final")
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(287, 114)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(116, 18)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Nº Cupom Final"
        '
        'ContadorRedZTextBox
        '
        Me.ContadorRedZTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ContadorRedZTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContadorRedZTextBox.Location = New System.Drawing.Point(709, 111)
        Me.ContadorRedZTextBox.MaxLength = 6
        Me.ContadorRedZTextBox.Name = "ContadorRedZTextBox"
        Me.ContadorRedZTextBox.Size = New System.Drawing.Size(62, 25)
        Me.ContadorRedZTextBox.TabIndex = 23
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(553, 114)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(153, 18)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Contador Redução Z"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(13, 145)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(95, 18)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Nº GT Inicial"
        '
        'GTInicialTextBox
        '
        Me.GTInicialTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GTInicialTextBox.Location = New System.Drawing.Point(141, 142)
        Me.GTInicialTextBox.MaxLength = 17
        Me.GTInicialTextBox.Name = "GTInicialTextBox"
        Me.GTInicialTextBox.Size = New System.Drawing.Size(150, 25)
        Me.GTInicialTextBox.TabIndex = 25
        Me.GTInicialTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.GTInicialTextBox, "Grande Total Inicial")
        '
        'GtFinalTextBox
        '
        Me.GtFinalTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GtFinalTextBox.Location = New System.Drawing.Point(408, 142)
        Me.GtFinalTextBox.MaxLength = 17
        Me.GtFinalTextBox.Name = "GtFinalTextBox"
        Me.GtFinalTextBox.Size = New System.Drawing.Size(150, 25)
        Me.GtFinalTextBox.TabIndex = 27
        Me.GtFinalTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.GtFinalTextBox, "Grande Total Final")
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label14.Location = New System.Drawing.Point(315, 145)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 18)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "Nº GT Final"
        '
        'ContadorReinicioTextBox
        '
        Me.ContadorReinicioTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ContadorReinicioTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContadorReinicioTextBox.Location = New System.Drawing.Point(709, 142)
        Me.ContadorReinicioTextBox.MaxLength = 6
        Me.ContadorReinicioTextBox.Name = "ContadorReinicioTextBox"
        Me.ContadorReinicioTextBox.Size = New System.Drawing.Size(62, 25)
        Me.ContadorReinicioTextBox.TabIndex = 29
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label15.Location = New System.Drawing.Point(570, 145)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 18)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "Contador Reinício"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label16.Location = New System.Drawing.Point(13, 176)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(184, 18)
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "Qtd. Cupons Cancelados"
        '
        'QtdCanceladosTextBox
        '
        Me.QtdCanceladosTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdCanceladosTextBox.Location = New System.Drawing.Point(233, 173)
        Me.QtdCanceladosTextBox.MaxLength = 6
        Me.QtdCanceladosTextBox.Name = "QtdCanceladosTextBox"
        Me.QtdCanceladosTextBox.Size = New System.Drawing.Size(58, 25)
        Me.QtdCanceladosTextBox.TabIndex = 31
        Me.QtdCanceladosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.QtdCanceladosTextBox, "Quantidade de Cupom Fiscal Cancelado(s)")
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label17.Location = New System.Drawing.Point(427, 176)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(189, 18)
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "Valor Cupons Cancelados"
        '
        'ValorCancelamentosTextBox
        '
        Me.ValorCancelamentosTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorCancelamentosTextBox.Location = New System.Drawing.Point(621, 173)
        Me.ValorCancelamentosTextBox.MaxLength = 17
        Me.ValorCancelamentosTextBox.Name = "ValorCancelamentosTextBox"
        Me.ValorCancelamentosTextBox.Size = New System.Drawing.Size(150, 25)
        Me.ValorCancelamentosTextBox.TabIndex = 33
        Me.ValorCancelamentosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label18.Location = New System.Drawing.Point(615, 52)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(91, 18)
        Me.Label18.TabIndex = 10
        Me.Label18.Text = "Hr. Emissão"
        '
        'HoraEmissaoMaskedTextBox
        '
        Me.HoraEmissaoMaskedTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HoraEmissaoMaskedTextBox.Location = New System.Drawing.Point(709, 49)
        Me.HoraEmissaoMaskedTextBox.Mask = "90:00:00"
        Me.HoraEmissaoMaskedTextBox.Name = "HoraEmissaoMaskedTextBox"
        Me.HoraEmissaoMaskedTextBox.Size = New System.Drawing.Size(62, 25)
        Me.HoraEmissaoMaskedTextBox.TabIndex = 11
        Me.HoraEmissaoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.HoraEmissaoMaskedTextBox, "Horário de Emissão da Redução Z")
        '
        'ValorDescontosTextBox
        '
        Me.ValorDescontosTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorDescontosTextBox.Location = New System.Drawing.Point(141, 235)
        Me.ValorDescontosTextBox.MaxLength = 17
        Me.ValorDescontosTextBox.Name = "ValorDescontosTextBox"
        Me.ValorDescontosTextBox.Size = New System.Drawing.Size(150, 25)
        Me.ValorDescontosTextBox.TabIndex = 39
        Me.ValorDescontosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label19.Location = New System.Drawing.Point(13, 238)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(123, 18)
        Me.Label19.TabIndex = 38
        Me.Label19.Text = "Valor Descontos"
        '
        'VendaBrutaTextBox
        '
        Me.VendaBrutaTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendaBrutaTextBox.Location = New System.Drawing.Point(621, 235)
        Me.VendaBrutaTextBox.MaxLength = 17
        Me.VendaBrutaTextBox.Name = "VendaBrutaTextBox"
        Me.VendaBrutaTextBox.Size = New System.Drawing.Size(150, 25)
        Me.VendaBrutaTextBox.TabIndex = 41
        Me.VendaBrutaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.VendaBrutaTextBox, "Venda Bruta Diária")
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label20.Location = New System.Drawing.Point(522, 238)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(94, 18)
        Me.Label20.TabIndex = 40
        Me.Label20.Text = "Venda Bruta"
        '
        'Label21
        '
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label21.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label21.Location = New System.Drawing.Point(5, 265)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(774, 2)
        Me.Label21.TabIndex = 42
        '
        'Label22
        '
        Me.Label22.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label22.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label22.Location = New System.Drawing.Point(5, 43)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(774, 2)
        Me.Label22.TabIndex = 7
        '
        'Label23
        '
        Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label23.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label23.Location = New System.Drawing.Point(5, 512)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(774, 2)
        Me.Label23.TabIndex = 102
        '
        'Label24
        '
        Me.Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label24.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label24.Location = New System.Drawing.Point(11, 270)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(760, 238)
        Me.Label24.TabIndex = 43
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label25.Location = New System.Drawing.Point(22, 280)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(59, 18)
        Me.Label25.TabIndex = 44
        Me.Label25.Text = "Código"
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(392, 517)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(100, 35)
        Me.F12Button.TabIndex = 104
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(289, 517)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(100, 35)
        Me.F9Button.TabIndex = 103
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label26.Location = New System.Drawing.Point(84, 280)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(65, 18)
        Me.Label26.TabIndex = 45
        Me.Label26.Text = "Alíquota"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label27.Location = New System.Drawing.Point(194, 280)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(43, 18)
        Me.Label27.TabIndex = 46
        Me.Label27.Text = "Valor"
        '
        'Label31
        '
        Me.Label31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label31.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label31.Location = New System.Drawing.Point(391, 272)
        Me.Label31.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(2, 235)
        Me.Label31.TabIndex = 73
        '
        'Label32
        '
        Me.Label32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label32.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label32.Location = New System.Drawing.Point(11, 305)
        Me.Label32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(760, 2)
        Me.Label32.TabIndex = 48
        '
        'Cod6TextBox
        '
        Me.Cod6TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod6TextBox.Location = New System.Drawing.Point(21, 472)
        Me.Cod6TextBox.MaxLength = 4
        Me.Cod6TextBox.Name = "Cod6TextBox"
        Me.Cod6TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod6TextBox.TabIndex = 69
        '
        'Cod5TextBox
        '
        Me.Cod5TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod5TextBox.Location = New System.Drawing.Point(21, 441)
        Me.Cod5TextBox.MaxLength = 4
        Me.Cod5TextBox.Name = "Cod5TextBox"
        Me.Cod5TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod5TextBox.TabIndex = 65
        '
        'Cod4TextBox
        '
        Me.Cod4TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod4TextBox.Location = New System.Drawing.Point(21, 410)
        Me.Cod4TextBox.MaxLength = 4
        Me.Cod4TextBox.Name = "Cod4TextBox"
        Me.Cod4TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod4TextBox.TabIndex = 61
        '
        'Cod3TextBox
        '
        Me.Cod3TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod3TextBox.Location = New System.Drawing.Point(21, 379)
        Me.Cod3TextBox.MaxLength = 4
        Me.Cod3TextBox.Name = "Cod3TextBox"
        Me.Cod3TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod3TextBox.TabIndex = 57
        '
        'Cod2TextBox
        '
        Me.Cod2TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod2TextBox.Location = New System.Drawing.Point(21, 348)
        Me.Cod2TextBox.MaxLength = 4
        Me.Cod2TextBox.Name = "Cod2TextBox"
        Me.Cod2TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod2TextBox.TabIndex = 53
        '
        'Cod1TextBox
        '
        Me.Cod1TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod1TextBox.Location = New System.Drawing.Point(21, 317)
        Me.Cod1TextBox.MaxLength = 4
        Me.Cod1TextBox.Name = "Cod1TextBox"
        Me.Cod1TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod1TextBox.TabIndex = 49
        '
        'Aliq1TextBox
        '
        Me.Aliq1TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq1TextBox.Location = New System.Drawing.Point(87, 317)
        Me.Aliq1TextBox.MaxLength = 5
        Me.Aliq1TextBox.Name = "Aliq1TextBox"
        Me.Aliq1TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq1TextBox.TabIndex = 50
        Me.Aliq1TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr1TextBox
        '
        Me.Vlr1TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr1TextBox.Location = New System.Drawing.Point(158, 317)
        Me.Vlr1TextBox.MaxLength = 12
        Me.Vlr1TextBox.Name = "Vlr1TextBox"
        Me.Vlr1TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr1TextBox.TabIndex = 51
        Me.Vlr1TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr2TextBox
        '
        Me.Vlr2TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr2TextBox.Location = New System.Drawing.Point(158, 348)
        Me.Vlr2TextBox.MaxLength = 12
        Me.Vlr2TextBox.Name = "Vlr2TextBox"
        Me.Vlr2TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr2TextBox.TabIndex = 55
        Me.Vlr2TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq2TextBox
        '
        Me.Aliq2TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq2TextBox.Location = New System.Drawing.Point(87, 348)
        Me.Aliq2TextBox.MaxLength = 5
        Me.Aliq2TextBox.Name = "Aliq2TextBox"
        Me.Aliq2TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq2TextBox.TabIndex = 54
        Me.Aliq2TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr3TextBox
        '
        Me.Vlr3TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr3TextBox.Location = New System.Drawing.Point(158, 379)
        Me.Vlr3TextBox.MaxLength = 12
        Me.Vlr3TextBox.Name = "Vlr3TextBox"
        Me.Vlr3TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr3TextBox.TabIndex = 59
        Me.Vlr3TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq3TextBox
        '
        Me.Aliq3TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq3TextBox.Location = New System.Drawing.Point(87, 379)
        Me.Aliq3TextBox.MaxLength = 5
        Me.Aliq3TextBox.Name = "Aliq3TextBox"
        Me.Aliq3TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq3TextBox.TabIndex = 58
        Me.Aliq3TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr4TextBox
        '
        Me.Vlr4TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr4TextBox.Location = New System.Drawing.Point(158, 410)
        Me.Vlr4TextBox.MaxLength = 12
        Me.Vlr4TextBox.Name = "Vlr4TextBox"
        Me.Vlr4TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr4TextBox.TabIndex = 63
        Me.Vlr4TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq4TextBox
        '
        Me.Aliq4TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq4TextBox.Location = New System.Drawing.Point(87, 410)
        Me.Aliq4TextBox.MaxLength = 5
        Me.Aliq4TextBox.Name = "Aliq4TextBox"
        Me.Aliq4TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq4TextBox.TabIndex = 62
        Me.Aliq4TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr5TextBox
        '
        Me.Vlr5TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr5TextBox.Location = New System.Drawing.Point(158, 441)
        Me.Vlr5TextBox.MaxLength = 12
        Me.Vlr5TextBox.Name = "Vlr5TextBox"
        Me.Vlr5TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr5TextBox.TabIndex = 67
        Me.Vlr5TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq5TextBox
        '
        Me.Aliq5TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq5TextBox.Location = New System.Drawing.Point(87, 441)
        Me.Aliq5TextBox.MaxLength = 5
        Me.Aliq5TextBox.Name = "Aliq5TextBox"
        Me.Aliq5TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq5TextBox.TabIndex = 66
        Me.Aliq5TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr6TextBox
        '
        Me.Vlr6TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr6TextBox.Location = New System.Drawing.Point(158, 472)
        Me.Vlr6TextBox.MaxLength = 12
        Me.Vlr6TextBox.Name = "Vlr6TextBox"
        Me.Vlr6TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr6TextBox.TabIndex = 71
        Me.Vlr6TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq6TextBox
        '
        Me.Aliq6TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq6TextBox.Location = New System.Drawing.Point(87, 472)
        Me.Aliq6TextBox.MaxLength = 5
        Me.Aliq6TextBox.Name = "Aliq6TextBox"
        Me.Aliq6TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq6TextBox.TabIndex = 70
        Me.Aliq6TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr12TextBox
        '
        Me.Vlr12TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr12TextBox.Location = New System.Drawing.Point(541, 472)
        Me.Vlr12TextBox.MaxLength = 12
        Me.Vlr12TextBox.Name = "Vlr12TextBox"
        Me.Vlr12TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr12TextBox.TabIndex = 100
        Me.Vlr12TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq12TextBox
        '
        Me.Aliq12TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq12TextBox.Location = New System.Drawing.Point(470, 472)
        Me.Aliq12TextBox.MaxLength = 5
        Me.Aliq12TextBox.Name = "Aliq12TextBox"
        Me.Aliq12TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq12TextBox.TabIndex = 99
        Me.Aliq12TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr11TextBox
        '
        Me.Vlr11TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr11TextBox.Location = New System.Drawing.Point(541, 441)
        Me.Vlr11TextBox.MaxLength = 12
        Me.Vlr11TextBox.Name = "Vlr11TextBox"
        Me.Vlr11TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr11TextBox.TabIndex = 96
        Me.Vlr11TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq11TextBox
        '
        Me.Aliq11TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq11TextBox.Location = New System.Drawing.Point(470, 441)
        Me.Aliq11TextBox.MaxLength = 5
        Me.Aliq11TextBox.Name = "Aliq11TextBox"
        Me.Aliq11TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq11TextBox.TabIndex = 95
        Me.Aliq11TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr10TextBox
        '
        Me.Vlr10TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr10TextBox.Location = New System.Drawing.Point(541, 410)
        Me.Vlr10TextBox.MaxLength = 12
        Me.Vlr10TextBox.Name = "Vlr10TextBox"
        Me.Vlr10TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr10TextBox.TabIndex = 92
        Me.Vlr10TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq10TextBox
        '
        Me.Aliq10TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq10TextBox.Location = New System.Drawing.Point(470, 410)
        Me.Aliq10TextBox.MaxLength = 5
        Me.Aliq10TextBox.Name = "Aliq10TextBox"
        Me.Aliq10TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq10TextBox.TabIndex = 91
        Me.Aliq10TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr9TextBox
        '
        Me.Vlr9TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr9TextBox.Location = New System.Drawing.Point(541, 379)
        Me.Vlr9TextBox.MaxLength = 12
        Me.Vlr9TextBox.Name = "Vlr9TextBox"
        Me.Vlr9TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr9TextBox.TabIndex = 88
        Me.Vlr9TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq9TextBox
        '
        Me.Aliq9TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq9TextBox.Location = New System.Drawing.Point(470, 379)
        Me.Aliq9TextBox.MaxLength = 5
        Me.Aliq9TextBox.Name = "Aliq9TextBox"
        Me.Aliq9TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq9TextBox.TabIndex = 87
        Me.Aliq9TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr8TextBox
        '
        Me.Vlr8TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr8TextBox.Location = New System.Drawing.Point(541, 348)
        Me.Vlr8TextBox.MaxLength = 12
        Me.Vlr8TextBox.Name = "Vlr8TextBox"
        Me.Vlr8TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr8TextBox.TabIndex = 84
        Me.Vlr8TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq8TextBox
        '
        Me.Aliq8TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq8TextBox.Location = New System.Drawing.Point(470, 348)
        Me.Aliq8TextBox.MaxLength = 5
        Me.Aliq8TextBox.Name = "Aliq8TextBox"
        Me.Aliq8TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq8TextBox.TabIndex = 83
        Me.Aliq8TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vlr7TextBox
        '
        Me.Vlr7TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vlr7TextBox.Location = New System.Drawing.Point(541, 317)
        Me.Vlr7TextBox.MaxLength = 12
        Me.Vlr7TextBox.Name = "Vlr7TextBox"
        Me.Vlr7TextBox.Size = New System.Drawing.Size(116, 25)
        Me.Vlr7TextBox.TabIndex = 80
        Me.Vlr7TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Aliq7TextBox
        '
        Me.Aliq7TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aliq7TextBox.Location = New System.Drawing.Point(470, 317)
        Me.Aliq7TextBox.MaxLength = 5
        Me.Aliq7TextBox.Name = "Aliq7TextBox"
        Me.Aliq7TextBox.Size = New System.Drawing.Size(65, 25)
        Me.Aliq7TextBox.TabIndex = 79
        Me.Aliq7TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Cod7TextBox
        '
        Me.Cod7TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod7TextBox.Location = New System.Drawing.Point(404, 317)
        Me.Cod7TextBox.MaxLength = 4
        Me.Cod7TextBox.Name = "Cod7TextBox"
        Me.Cod7TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod7TextBox.TabIndex = 78
        '
        'Cod8TextBox
        '
        Me.Cod8TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod8TextBox.Location = New System.Drawing.Point(404, 348)
        Me.Cod8TextBox.MaxLength = 4
        Me.Cod8TextBox.Name = "Cod8TextBox"
        Me.Cod8TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod8TextBox.TabIndex = 82
        '
        'Cod9TextBox
        '
        Me.Cod9TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod9TextBox.Location = New System.Drawing.Point(404, 379)
        Me.Cod9TextBox.MaxLength = 4
        Me.Cod9TextBox.Name = "Cod9TextBox"
        Me.Cod9TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod9TextBox.TabIndex = 86
        '
        'Cod10TextBox
        '
        Me.Cod10TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod10TextBox.Location = New System.Drawing.Point(404, 410)
        Me.Cod10TextBox.MaxLength = 4
        Me.Cod10TextBox.Name = "Cod10TextBox"
        Me.Cod10TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod10TextBox.TabIndex = 90
        '
        'Cod11TextBox
        '
        Me.Cod11TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod11TextBox.Location = New System.Drawing.Point(404, 441)
        Me.Cod11TextBox.MaxLength = 4
        Me.Cod11TextBox.Name = "Cod11TextBox"
        Me.Cod11TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod11TextBox.TabIndex = 94
        '
        'Cod12TextBox
        '
        Me.Cod12TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cod12TextBox.Location = New System.Drawing.Point(404, 472)
        Me.Cod12TextBox.MaxLength = 4
        Me.Cod12TextBox.Name = "Cod12TextBox"
        Me.Cod12TextBox.Size = New System.Drawing.Size(60, 25)
        Me.Cod12TextBox.TabIndex = 98
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label28.Location = New System.Drawing.Point(573, 280)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(43, 18)
        Me.Label28.TabIndex = 76
        Me.Label28.Text = "Valor"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label29.Location = New System.Drawing.Point(467, 280)
        Me.Label29.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(65, 18)
        Me.Label29.TabIndex = 75
        Me.Label29.Text = "Alíquota"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label30.Location = New System.Drawing.Point(408, 280)
        Me.Label30.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(59, 18)
        Me.Label30.TabIndex = 74
        Me.Label30.Text = "Código"
        '
        'ValorNFiscalTextBox
        '
        Me.ValorNFiscalTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorNFiscalTextBox.Location = New System.Drawing.Point(621, 204)
        Me.ValorNFiscalTextBox.MaxLength = 17
        Me.ValorNFiscalTextBox.Name = "ValorNFiscalTextBox"
        Me.ValorNFiscalTextBox.Size = New System.Drawing.Size(150, 25)
        Me.ValorNFiscalTextBox.TabIndex = 37
        Me.ValorNFiscalTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label33.Location = New System.Drawing.Point(496, 207)
        Me.Label33.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(120, 18)
        Me.Label33.TabIndex = 36
        Me.Label33.Text = "Valor Não Fiscal"
        '
        'ValorAcrescimoTextBox
        '
        Me.ValorAcrescimoTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorAcrescimoTextBox.Location = New System.Drawing.Point(141, 204)
        Me.ValorAcrescimoTextBox.MaxLength = 17
        Me.ValorAcrescimoTextBox.Name = "ValorAcrescimoTextBox"
        Me.ValorAcrescimoTextBox.Size = New System.Drawing.Size(150, 25)
        Me.ValorAcrescimoTextBox.TabIndex = 35
        Me.ValorAcrescimoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label34.Location = New System.Drawing.Point(13, 207)
        Me.Label34.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(119, 18)
        Me.Label34.TabIndex = 34
        Me.Label34.Text = "Valor Acréscimo"
        '
        'DscTerminalLabel
        '
        Me.DscTerminalLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DscTerminalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DscTerminalLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DscTerminalLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DscTerminalLabel.Location = New System.Drawing.Point(233, 10)
        Me.DscTerminalLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.DscTerminalLabel.Name = "DscTerminalLabel"
        Me.DscTerminalLabel.Size = New System.Drawing.Size(274, 27)
        Me.DscTerminalLabel.TabIndex = 3
        Me.DscTerminalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Icm1TextBox
        '
        Me.Icm1TextBox.Enabled = False
        Me.Icm1TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm1TextBox.Location = New System.Drawing.Point(280, 317)
        Me.Icm1TextBox.MaxLength = 6
        Me.Icm1TextBox.Name = "Icm1TextBox"
        Me.Icm1TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm1TextBox.TabIndex = 52
        Me.Icm1TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm2TextBox
        '
        Me.Icm2TextBox.Enabled = False
        Me.Icm2TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm2TextBox.Location = New System.Drawing.Point(280, 348)
        Me.Icm2TextBox.MaxLength = 6
        Me.Icm2TextBox.Name = "Icm2TextBox"
        Me.Icm2TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm2TextBox.TabIndex = 56
        Me.Icm2TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm4TextBox
        '
        Me.Icm4TextBox.Enabled = False
        Me.Icm4TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm4TextBox.Location = New System.Drawing.Point(280, 410)
        Me.Icm4TextBox.MaxLength = 6
        Me.Icm4TextBox.Name = "Icm4TextBox"
        Me.Icm4TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm4TextBox.TabIndex = 64
        Me.Icm4TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm3TextBox
        '
        Me.Icm3TextBox.Enabled = False
        Me.Icm3TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm3TextBox.Location = New System.Drawing.Point(280, 379)
        Me.Icm3TextBox.MaxLength = 6
        Me.Icm3TextBox.Name = "Icm3TextBox"
        Me.Icm3TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm3TextBox.TabIndex = 60
        Me.Icm3TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm5TextBox
        '
        Me.Icm5TextBox.Enabled = False
        Me.Icm5TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm5TextBox.Location = New System.Drawing.Point(280, 441)
        Me.Icm5TextBox.MaxLength = 6
        Me.Icm5TextBox.Name = "Icm5TextBox"
        Me.Icm5TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm5TextBox.TabIndex = 68
        Me.Icm5TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm6TextBox
        '
        Me.Icm6TextBox.Enabled = False
        Me.Icm6TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm6TextBox.Location = New System.Drawing.Point(280, 472)
        Me.Icm6TextBox.MaxLength = 6
        Me.Icm6TextBox.Name = "Icm6TextBox"
        Me.Icm6TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm6TextBox.TabIndex = 72
        Me.Icm6TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm12TextBox
        '
        Me.Icm12TextBox.Enabled = False
        Me.Icm12TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm12TextBox.Location = New System.Drawing.Point(663, 472)
        Me.Icm12TextBox.MaxLength = 6
        Me.Icm12TextBox.Name = "Icm12TextBox"
        Me.Icm12TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm12TextBox.TabIndex = 101
        Me.Icm12TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm11TextBox
        '
        Me.Icm11TextBox.Enabled = False
        Me.Icm11TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm11TextBox.Location = New System.Drawing.Point(663, 441)
        Me.Icm11TextBox.MaxLength = 6
        Me.Icm11TextBox.Name = "Icm11TextBox"
        Me.Icm11TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm11TextBox.TabIndex = 97
        Me.Icm11TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm9TextBox
        '
        Me.Icm9TextBox.Enabled = False
        Me.Icm9TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm9TextBox.Location = New System.Drawing.Point(663, 379)
        Me.Icm9TextBox.MaxLength = 6
        Me.Icm9TextBox.Name = "Icm9TextBox"
        Me.Icm9TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm9TextBox.TabIndex = 89
        Me.Icm9TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm10TextBox
        '
        Me.Icm10TextBox.Enabled = False
        Me.Icm10TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm10TextBox.Location = New System.Drawing.Point(663, 410)
        Me.Icm10TextBox.MaxLength = 6
        Me.Icm10TextBox.Name = "Icm10TextBox"
        Me.Icm10TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm10TextBox.TabIndex = 93
        Me.Icm10TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm8TextBox
        '
        Me.Icm8TextBox.Enabled = False
        Me.Icm8TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm8TextBox.Location = New System.Drawing.Point(663, 348)
        Me.Icm8TextBox.MaxLength = 6
        Me.Icm8TextBox.Name = "Icm8TextBox"
        Me.Icm8TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm8TextBox.TabIndex = 85
        Me.Icm8TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Icm7TextBox
        '
        Me.Icm7TextBox.Enabled = False
        Me.Icm7TextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icm7TextBox.Location = New System.Drawing.Point(663, 317)
        Me.Icm7TextBox.MaxLength = 6
        Me.Icm7TextBox.Name = "Icm7TextBox"
        Me.Icm7TextBox.Size = New System.Drawing.Size(106, 25)
        Me.Icm7TextBox.TabIndex = 81
        Me.Icm7TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label35.Location = New System.Drawing.Point(315, 280)
        Me.Label35.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(36, 18)
        Me.Label35.TabIndex = 47
        Me.Label35.Text = "ICM"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label36.Location = New System.Drawing.Point(695, 280)
        Me.Label36.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(36, 18)
        Me.Label36.TabIndex = 77
        Me.Label36.Text = "ICM"
        '
        'ReducaoMaskedTextBox
        '
        Me.ReducaoMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ReducaoMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReducaoMaskedTextBox.Location = New System.Drawing.Point(681, 10)
        Me.ReducaoMaskedTextBox.Mask = "00/00/0000"
        Me.ReducaoMaskedTextBox.Name = "ReducaoMaskedTextBox"
        Me.ReducaoMaskedTextBox.Size = New System.Drawing.Size(90, 26)
        Me.ReducaoMaskedTextBox.TabIndex = 5
        Me.ReducaoMaskedTextBox.ValidatingType = GetType(Date)
        '
        'FormEcf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.ReducaoMaskedTextBox)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Icm12TextBox)
        Me.Controls.Add(Me.Icm11TextBox)
        Me.Controls.Add(Me.Icm9TextBox)
        Me.Controls.Add(Me.Icm10TextBox)
        Me.Controls.Add(Me.Icm8TextBox)
        Me.Controls.Add(Me.Icm7TextBox)
        Me.Controls.Add(Me.Icm6TextBox)
        Me.Controls.Add(Me.Icm5TextBox)
        Me.Controls.Add(Me.Icm3TextBox)
        Me.Controls.Add(Me.Icm4TextBox)
        Me.Controls.Add(Me.Icm2TextBox)
        Me.Controls.Add(Me.Icm1TextBox)
        Me.Controls.Add(Me.DscTerminalLabel)
        Me.Controls.Add(Me.ValorAcrescimoTextBox)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.ValorNFiscalTextBox)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Vlr12TextBox)
        Me.Controls.Add(Me.Aliq12TextBox)
        Me.Controls.Add(Me.Vlr11TextBox)
        Me.Controls.Add(Me.Aliq11TextBox)
        Me.Controls.Add(Me.Vlr10TextBox)
        Me.Controls.Add(Me.Aliq10TextBox)
        Me.Controls.Add(Me.Vlr9TextBox)
        Me.Controls.Add(Me.Aliq9TextBox)
        Me.Controls.Add(Me.Vlr8TextBox)
        Me.Controls.Add(Me.Aliq8TextBox)
        Me.Controls.Add(Me.Vlr7TextBox)
        Me.Controls.Add(Me.Aliq7TextBox)
        Me.Controls.Add(Me.Cod7TextBox)
        Me.Controls.Add(Me.Cod8TextBox)
        Me.Controls.Add(Me.Cod9TextBox)
        Me.Controls.Add(Me.Cod10TextBox)
        Me.Controls.Add(Me.Cod11TextBox)
        Me.Controls.Add(Me.Cod12TextBox)
        Me.Controls.Add(Me.Vlr6TextBox)
        Me.Controls.Add(Me.Aliq6TextBox)
        Me.Controls.Add(Me.Vlr5TextBox)
        Me.Controls.Add(Me.Aliq5TextBox)
        Me.Controls.Add(Me.Vlr4TextBox)
        Me.Controls.Add(Me.Aliq4TextBox)
        Me.Controls.Add(Me.Vlr3TextBox)
        Me.Controls.Add(Me.Aliq3TextBox)
        Me.Controls.Add(Me.Vlr2TextBox)
        Me.Controls.Add(Me.Aliq2TextBox)
        Me.Controls.Add(Me.Vlr1TextBox)
        Me.Controls.Add(Me.Aliq1TextBox)
        Me.Controls.Add(Me.Cod1TextBox)
        Me.Controls.Add(Me.Cod2TextBox)
        Me.Controls.Add(Me.Cod3TextBox)
        Me.Controls.Add(Me.Cod4TextBox)
        Me.Controls.Add(Me.Cod5TextBox)
        Me.Controls.Add(Me.Cod6TextBox)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.VendaBrutaTextBox)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.ValorDescontosTextBox)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.HoraEmissaoMaskedTextBox)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.ValorCancelamentosTextBox)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.QtdCanceladosTextBox)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.ContadorReinicioTextBox)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.GtFinalTextBox)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.GTInicialTextBox)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.ContadorRedZTextBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.NumCFFinalTextBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.NumCFInicialTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.CooReducaoZTextBox)
        Me.Controls.Add(Me.CooFinalTextBox)
        Me.Controls.Add(Me.CooInicialTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.NumSerieTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TerminalComboBox)
        Me.Controls.Add(Me.TerminalLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormEcf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dados ECF"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
