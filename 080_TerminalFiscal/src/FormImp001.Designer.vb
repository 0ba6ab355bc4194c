<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormImp001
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImp001))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TerminalTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SimRadioButton = New System.Windows.Forms.RadioButton()
        Me.NaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.MenuButton = New System.Windows.Forms.Button()
        Me.ChequeButton = New System.Windows.Forms.Button()
        Me.GavetasButton = New System.Windows.Forms.Button()
        Me.BalancasButton = New System.Windows.Forms.Button()
        Me.ImpressoraLabel = New System.Windows.Forms.Label()
        Me.ChequeLabel = New System.Windows.Forms.Label()
        Me.GavetaLabel = New System.Windows.Forms.Label()
        Me.BalancaLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.ConfiguracaoButton = New System.Windows.Forms.Button()
        Me.ModeloTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SerieTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.IdePanel = New System.Windows.Forms.Panel()
        Me.SatRadioButton = New System.Windows.Forms.RadioButton()
        Me.NfceRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TipoPanel = New System.Windows.Forms.Panel()
        Me.ButtonDadosECF = New System.Windows.Forms.Button()
        Me.TipoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 19)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Terminal"
        '
        'TerminalTextBox
        '
        Me.TerminalTextBox.Location = New System.Drawing.Point(92, 11)
        Me.TerminalTextBox.MaxLength = 2
        Me.TerminalTextBox.Name = "TerminalTextBox"
        Me.TerminalTextBox.Size = New System.Drawing.Size(74, 26)
        Me.TerminalTextBox.TabIndex = 2
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Location = New System.Drawing.Point(276, 11)
        Me.DescricaoTextBox.MaxLength = 50
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(187, 26)
        Me.DescricaoTextBox.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(183, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 19)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Descrição"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(12, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(186, 19)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Identificação de Cliente"
        '
        'SimRadioButton
        '
        Me.SimRadioButton.AutoSize = True
        Me.SimRadioButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SimRadioButton.Location = New System.Drawing.Point(303, 79)
        Me.SimRadioButton.Name = "SimRadioButton"
        Me.SimRadioButton.Size = New System.Drawing.Size(56, 23)
        Me.SimRadioButton.TabIndex = 12
        Me.SimRadioButton.Text = "Sim"
        Me.SimRadioButton.UseVisualStyleBackColor = True
        '
        'NaoRadioButton
        '
        Me.NaoRadioButton.AutoSize = True
        Me.NaoRadioButton.Checked = True
        Me.NaoRadioButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NaoRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.NaoRadioButton.Location = New System.Drawing.Point(385, 79)
        Me.NaoRadioButton.Name = "NaoRadioButton"
        Me.NaoRadioButton.Size = New System.Drawing.Size(58, 23)
        Me.NaoRadioButton.TabIndex = 13
        Me.NaoRadioButton.TabStop = True
        Me.NaoRadioButton.Text = "Não"
        Me.NaoRadioButton.UseVisualStyleBackColor = True
        '
        'MenuButton
        '
        Me.MenuButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuButton.Location = New System.Drawing.Point(16, 163)
        Me.MenuButton.Name = "MenuButton"
        Me.MenuButton.Size = New System.Drawing.Size(176, 33)
        Me.MenuButton.TabIndex = 17
        Me.MenuButton.Text = "Menu &Fiscal / Impressora"
        Me.MenuButton.UseVisualStyleBackColor = True
        '
        'ChequeButton
        '
        Me.ChequeButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChequeButton.Location = New System.Drawing.Point(16, 202)
        Me.ChequeButton.Name = "ChequeButton"
        Me.ChequeButton.Size = New System.Drawing.Size(176, 33)
        Me.ChequeButton.TabIndex = 19
        Me.ChequeButton.Text = "Impressoras de &Cheque"
        Me.ChequeButton.UseVisualStyleBackColor = True
        '
        'GavetasButton
        '
        Me.GavetasButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GavetasButton.Location = New System.Drawing.Point(16, 241)
        Me.GavetasButton.Name = "GavetasButton"
        Me.GavetasButton.Size = New System.Drawing.Size(176, 33)
        Me.GavetasButton.TabIndex = 21
        Me.GavetasButton.Text = "&Gavetas"
        Me.GavetasButton.UseVisualStyleBackColor = True
        '
        'BalancasButton
        '
        Me.BalancasButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BalancasButton.Location = New System.Drawing.Point(16, 280)
        Me.BalancasButton.Name = "BalancasButton"
        Me.BalancasButton.Size = New System.Drawing.Size(176, 33)
        Me.BalancasButton.TabIndex = 23
        Me.BalancasButton.Text = "&Balanças"
        Me.BalancasButton.UseVisualStyleBackColor = True
        '
        'ImpressoraLabel
        '
        Me.ImpressoraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImpressoraLabel.ForeColor = System.Drawing.Color.Blue
        Me.ImpressoraLabel.Location = New System.Drawing.Point(198, 165)
        Me.ImpressoraLabel.Name = "ImpressoraLabel"
        Me.ImpressoraLabel.Size = New System.Drawing.Size(265, 28)
        Me.ImpressoraLabel.TabIndex = 18
        Me.ImpressoraLabel.Text = "Nenhuma"
        Me.ImpressoraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ChequeLabel
        '
        Me.ChequeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ChequeLabel.ForeColor = System.Drawing.Color.Blue
        Me.ChequeLabel.Location = New System.Drawing.Point(198, 204)
        Me.ChequeLabel.Name = "ChequeLabel"
        Me.ChequeLabel.Size = New System.Drawing.Size(265, 28)
        Me.ChequeLabel.TabIndex = 20
        Me.ChequeLabel.Text = "Nenhuma"
        Me.ChequeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GavetaLabel
        '
        Me.GavetaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GavetaLabel.ForeColor = System.Drawing.Color.Blue
        Me.GavetaLabel.Location = New System.Drawing.Point(198, 243)
        Me.GavetaLabel.Name = "GavetaLabel"
        Me.GavetaLabel.Size = New System.Drawing.Size(265, 28)
        Me.GavetaLabel.TabIndex = 22
        Me.GavetaLabel.Text = "Nenhuma"
        Me.GavetaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BalancaLabel
        '
        Me.BalancaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BalancaLabel.ForeColor = System.Drawing.Color.Blue
        Me.BalancaLabel.Location = New System.Drawing.Point(198, 282)
        Me.BalancaLabel.Name = "BalancaLabel"
        Me.BalancaLabel.Size = New System.Drawing.Size(265, 28)
        Me.BalancaLabel.TabIndex = 24
        Me.BalancaLabel.Text = "Nenhuma"
        Me.BalancaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(5, 410)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(470, 2)
        Me.Label8.TabIndex = 33
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(5, 362)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(470, 2)
        Me.Label9.TabIndex = 27
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(5, 5)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(470, 2)
        Me.Label10.TabIndex = 1
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(5, 150)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(470, 2)
        Me.Label11.TabIndex = 16
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(5, 5)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(2, 405)
        Me.Label12.TabIndex = 0
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(475, 5)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(2, 405)
        Me.Label13.TabIndex = 5
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F3Button
        '
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(77, 369)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(60, 33)
        Me.F3Button.TabIndex = 28
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(145, 369)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(60, 33)
        Me.F4Button.TabIndex = 29
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(211, 369)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(60, 33)
        Me.F8Button.TabIndex = 30
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(277, 369)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(60, 33)
        Me.F9Button.TabIndex = 31
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(343, 369)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(60, 33)
        Me.F12Button.TabIndex = 32
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'ConfiguracaoButton
        '
        Me.ConfiguracaoButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfiguracaoButton.Image = CType(resources.GetObject("ConfiguracaoButton.Image"), System.Drawing.Image)
        Me.ConfiguracaoButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ConfiguracaoButton.Location = New System.Drawing.Point(110, 319)
        Me.ConfiguracaoButton.Name = "ConfiguracaoButton"
        Me.ConfiguracaoButton.Size = New System.Drawing.Size(82, 33)
        Me.ConfiguracaoButton.TabIndex = 26
        Me.ConfiguracaoButton.Text = "&PAF"
        Me.ConfiguracaoButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ConfiguracaoButton.UseVisualStyleBackColor = True
        '
        'ModeloTextBox
        '
        Me.ModeloTextBox.Location = New System.Drawing.Point(275, 45)
        Me.ModeloTextBox.MaxLength = 2
        Me.ModeloTextBox.Name = "ModeloTextBox"
        Me.ModeloTextBox.Size = New System.Drawing.Size(53, 26)
        Me.ModeloTextBox.TabIndex = 9
        Me.ModeloTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(38, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 19)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Serie"
        '
        'SerieTextBox
        '
        Me.SerieTextBox.Location = New System.Drawing.Point(92, 45)
        Me.SerieTextBox.MaxLength = 3
        Me.SerieTextBox.Name = "SerieTextBox"
        Me.SerieTextBox.Size = New System.Drawing.Size(52, 26)
        Me.SerieTextBox.TabIndex = 7
        Me.SerieTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(204, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 19)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Modelo"
        '
        'IdePanel
        '
        Me.IdePanel.Location = New System.Drawing.Point(286, 77)
        Me.IdePanel.Name = "IdePanel"
        Me.IdePanel.Size = New System.Drawing.Size(177, 28)
        Me.IdePanel.TabIndex = 11
        '
        'SatRadioButton
        '
        Me.SatRadioButton.AutoSize = True
        Me.SatRadioButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SatRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SatRadioButton.Location = New System.Drawing.Point(100, 2)
        Me.SatRadioButton.Name = "SatRadioButton"
        Me.SatRadioButton.Size = New System.Drawing.Size(58, 23)
        Me.SatRadioButton.TabIndex = 1
        Me.SatRadioButton.Text = "SAT"
        Me.SatRadioButton.UseVisualStyleBackColor = True
        '
        'NfceRadioButton
        '
        Me.NfceRadioButton.AutoSize = True
        Me.NfceRadioButton.Checked = True
        Me.NfceRadioButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NfceRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.NfceRadioButton.Location = New System.Drawing.Point(11, 3)
        Me.NfceRadioButton.Name = "NfceRadioButton"
        Me.NfceRadioButton.Size = New System.Drawing.Size(70, 23)
        Me.NfceRadioButton.TabIndex = 0
        Me.NfceRadioButton.TabStop = True
        Me.NfceRadioButton.Text = "NFCe"
        Me.NfceRadioButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(12, 115)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 19)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Tipo Terminal"
        '
        'TipoPanel
        '
        Me.TipoPanel.Controls.Add(Me.NfceRadioButton)
        Me.TipoPanel.Controls.Add(Me.SatRadioButton)
        Me.TipoPanel.Enabled = False
        Me.TipoPanel.Location = New System.Drawing.Point(286, 113)
        Me.TipoPanel.Name = "TipoPanel"
        Me.TipoPanel.Size = New System.Drawing.Size(177, 28)
        Me.TipoPanel.TabIndex = 15
        '
        'ButtonDadosECF
        '
        Me.ButtonDadosECF.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDadosECF.Image = CType(resources.GetObject("ButtonDadosECF.Image"), System.Drawing.Image)
        Me.ButtonDadosECF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonDadosECF.Location = New System.Drawing.Point(16, 319)
        Me.ButtonDadosECF.Name = "ButtonDadosECF"
        Me.ButtonDadosECF.Size = New System.Drawing.Size(82, 33)
        Me.ButtonDadosECF.TabIndex = 25
        Me.ButtonDadosECF.Text = "&Dados"
        Me.ButtonDadosECF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonDadosECF.UseVisualStyleBackColor = True
        '
        'FormImp001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(481, 415)
        Me.Controls.Add(Me.ButtonDadosECF)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TipoPanel)
        Me.Controls.Add(Me.SerieTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ModeloTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ConfiguracaoButton)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.BalancaLabel)
        Me.Controls.Add(Me.GavetaLabel)
        Me.Controls.Add(Me.ChequeLabel)
        Me.Controls.Add(Me.ImpressoraLabel)
        Me.Controls.Add(Me.BalancasButton)
        Me.Controls.Add(Me.GavetasButton)
        Me.Controls.Add(Me.ChequeButton)
        Me.Controls.Add(Me.MenuButton)
        Me.Controls.Add(Me.NaoRadioButton)
        Me.Controls.Add(Me.SimRadioButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.TerminalTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.IdePanel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImp001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Terminal Fiscal"
        Me.TipoPanel.ResumeLayout(False)
        Me.TipoPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents TerminalTextBox As TextBox
    Friend WithEvents DescricaoTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents SimRadioButton As RadioButton
    Friend WithEvents NaoRadioButton As RadioButton
    Friend WithEvents MenuButton As Button
    Friend WithEvents ChequeButton As Button
    Friend WithEvents GavetasButton As Button
    Friend WithEvents BalancasButton As Button
    Friend WithEvents ImpressoraLabel As Label
    Friend WithEvents ChequeLabel As Label
    Friend WithEvents GavetaLabel As Label
    Friend WithEvents BalancaLabel As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents F3Button As Button
    Friend WithEvents F4Button As Button
    Friend WithEvents F8Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents F12Button As Button
    Friend WithEvents ConfiguracaoButton As Button
    Friend WithEvents ModeloTextBox As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents SerieTextBox As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents IdePanel As Panel
    Friend WithEvents SatRadioButton As RadioButton
    Friend WithEvents NfceRadioButton As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents TipoPanel As Panel
    Friend WithEvents ButtonDadosECF As Button
End Class
