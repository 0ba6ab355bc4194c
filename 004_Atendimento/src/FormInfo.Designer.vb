<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInfo))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.QtdePanel = New System.Windows.Forms.Panel()
        Me.NaoQtdRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimQtdRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ClientePanel = New System.Windows.Forms.Panel()
        Me.NaoClienteRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimClienteRadioButton = New System.Windows.Forms.RadioButton()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CartaoPanel = New System.Windows.Forms.Panel()
        Me.NaoACartaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimACartaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.EntregaPanel = New System.Windows.Forms.Panel()
        Me.NaoEntregaRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimEntregaRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ImpressaoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ColunasComboBox = New System.Windows.Forms.ComboBox()
        Me.TerminalComboBox = New System.Windows.Forms.ComboBox()
        Me.TerminalLabel = New System.Windows.Forms.Label()
        Me.PagamentoPanel = New System.Windows.Forms.Panel()
        Me.PagtoNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.PagtoSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PrzPagtoPanel = New System.Windows.Forms.Panel()
        Me.PrzPagtoNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrzPagtoSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PrzEntregaPanel = New System.Windows.Forms.Panel()
        Me.PrzEntNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrzEntSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.FormasPagtoPanel = New System.Windows.Forms.Panel()
        Me.PixCheckBox = New System.Windows.Forms.CheckBox()
        Me.OutrosCheckBox = New System.Windows.Forms.CheckBox()
        Me.PrazoCheckBox = New System.Windows.Forms.CheckBox()
        Me.CartaoOnCheckBox = New System.Windows.Forms.CheckBox()
        Me.CartaoCheckBox = New System.Windows.Forms.CheckBox()
        Me.ChequeCheckBox = New System.Windows.Forms.CheckBox()
        Me.DinheiroCheckBox = New System.Windows.Forms.CheckBox()
        Me.QtdePanel.SuspendLayout()
        Me.ClientePanel.SuspendLayout()
        Me.CartaoPanel.SuspendLayout()
        Me.EntregaPanel.SuspendLayout()
        Me.PagamentoPanel.SuspendLayout()
        Me.PrzPagtoPanel.SuspendLayout()
        Me.PrzEntregaPanel.SuspendLayout()
        Me.FormasPagtoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(367, 2)
        Me.Label2.TabIndex = 54
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(4, 352)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(366, 2)
        Me.Label7.TabIndex = 63
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label6.Location = New System.Drawing.Point(11, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(132, 16)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "Cliente Identificado"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 384)
        Me.Label3.TabIndex = 57
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 387)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(367, 2)
        Me.Label1.TabIndex = 55
        '
        'QtdePanel
        '
        Me.QtdePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdePanel.Controls.Add(Me.NaoQtdRadioButton)
        Me.QtdePanel.Controls.Add(Me.SimQtdRadioButton)
        Me.QtdePanel.Location = New System.Drawing.Point(225, 40)
        Me.QtdePanel.Name = "QtdePanel"
        Me.QtdePanel.Size = New System.Drawing.Size(135, 31)
        Me.QtdePanel.TabIndex = 1
        '
        'NaoQtdRadioButton
        '
        Me.NaoQtdRadioButton.AutoSize = True
        Me.NaoQtdRadioButton.Checked = True
        Me.NaoQtdRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NaoQtdRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.NaoQtdRadioButton.Location = New System.Drawing.Point(66, 6)
        Me.NaoQtdRadioButton.Name = "NaoQtdRadioButton"
        Me.NaoQtdRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NaoQtdRadioButton.TabIndex = 1
        Me.NaoQtdRadioButton.TabStop = True
        Me.NaoQtdRadioButton.Text = "&Não"
        Me.NaoQtdRadioButton.UseVisualStyleBackColor = True
        '
        'SimQtdRadioButton
        '
        Me.SimQtdRadioButton.AutoSize = True
        Me.SimQtdRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimQtdRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SimQtdRadioButton.Location = New System.Drawing.Point(10, 6)
        Me.SimQtdRadioButton.Name = "SimQtdRadioButton"
        Me.SimQtdRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.SimQtdRadioButton.TabIndex = 1
        Me.SimQtdRadioButton.Text = "&Sim"
        Me.SimQtdRadioButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(369, 5)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 383)
        Me.Label4.TabIndex = 64
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label5.Location = New System.Drawing.Point(10, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(123, 16)
        Me.Label5.TabIndex = 65
        Me.Label5.Text = "Digita Quantidade"
        '
        'ClientePanel
        '
        Me.ClientePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ClientePanel.Controls.Add(Me.NaoClienteRadioButton)
        Me.ClientePanel.Controls.Add(Me.SimClienteRadioButton)
        Me.ClientePanel.Location = New System.Drawing.Point(225, 9)
        Me.ClientePanel.Name = "ClientePanel"
        Me.ClientePanel.Size = New System.Drawing.Size(136, 31)
        Me.ClientePanel.TabIndex = 0
        '
        'NaoClienteRadioButton
        '
        Me.NaoClienteRadioButton.AutoSize = True
        Me.NaoClienteRadioButton.Checked = True
        Me.NaoClienteRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NaoClienteRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.NaoClienteRadioButton.Location = New System.Drawing.Point(66, 6)
        Me.NaoClienteRadioButton.Name = "NaoClienteRadioButton"
        Me.NaoClienteRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NaoClienteRadioButton.TabIndex = 0
        Me.NaoClienteRadioButton.TabStop = True
        Me.NaoClienteRadioButton.Text = "&Não"
        Me.NaoClienteRadioButton.UseVisualStyleBackColor = True
        '
        'SimClienteRadioButton
        '
        Me.SimClienteRadioButton.AutoSize = True
        Me.SimClienteRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimClienteRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SimClienteRadioButton.Location = New System.Drawing.Point(10, 6)
        Me.SimClienteRadioButton.Name = "SimClienteRadioButton"
        Me.SimClienteRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.SimClienteRadioButton.TabIndex = 0
        Me.SimClienteRadioButton.Text = "&Sim"
        Me.SimClienteRadioButton.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(134, 357)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(100, 26)
        Me.F12Button.TabIndex = 11
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label10.Location = New System.Drawing.Point(11, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(124, 16)
        Me.Label10.TabIndex = 70
        Me.Label10.Text = "Cartão Orçamento"
        '
        'CartaoPanel
        '
        Me.CartaoPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CartaoPanel.Controls.Add(Me.NaoACartaoRadioButton)
        Me.CartaoPanel.Controls.Add(Me.SimACartaoRadioButton)
        Me.CartaoPanel.Location = New System.Drawing.Point(225, 71)
        Me.CartaoPanel.Name = "CartaoPanel"
        Me.CartaoPanel.Size = New System.Drawing.Size(136, 31)
        Me.CartaoPanel.TabIndex = 2
        '
        'NaoACartaoRadioButton
        '
        Me.NaoACartaoRadioButton.AutoSize = True
        Me.NaoACartaoRadioButton.Checked = True
        Me.NaoACartaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NaoACartaoRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.NaoACartaoRadioButton.Location = New System.Drawing.Point(66, 6)
        Me.NaoACartaoRadioButton.Name = "NaoACartaoRadioButton"
        Me.NaoACartaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NaoACartaoRadioButton.TabIndex = 2
        Me.NaoACartaoRadioButton.TabStop = True
        Me.NaoACartaoRadioButton.Text = "&Não"
        Me.NaoACartaoRadioButton.UseVisualStyleBackColor = True
        '
        'SimACartaoRadioButton
        '
        Me.SimACartaoRadioButton.AutoSize = True
        Me.SimACartaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimACartaoRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SimACartaoRadioButton.Location = New System.Drawing.Point(10, 6)
        Me.SimACartaoRadioButton.Name = "SimACartaoRadioButton"
        Me.SimACartaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.SimACartaoRadioButton.TabIndex = 2
        Me.SimACartaoRadioButton.Text = "&Sim"
        Me.SimACartaoRadioButton.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label11.Location = New System.Drawing.Point(11, 111)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 16)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "Entrega"
        '
        'EntregaPanel
        '
        Me.EntregaPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EntregaPanel.Controls.Add(Me.NaoEntregaRadioButton)
        Me.EntregaPanel.Controls.Add(Me.SimEntregaRadioButton)
        Me.EntregaPanel.Location = New System.Drawing.Point(225, 102)
        Me.EntregaPanel.Name = "EntregaPanel"
        Me.EntregaPanel.Size = New System.Drawing.Size(136, 31)
        Me.EntregaPanel.TabIndex = 3
        '
        'NaoEntregaRadioButton
        '
        Me.NaoEntregaRadioButton.AutoSize = True
        Me.NaoEntregaRadioButton.Checked = True
        Me.NaoEntregaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NaoEntregaRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.NaoEntregaRadioButton.Location = New System.Drawing.Point(66, 6)
        Me.NaoEntregaRadioButton.Name = "NaoEntregaRadioButton"
        Me.NaoEntregaRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NaoEntregaRadioButton.TabIndex = 3
        Me.NaoEntregaRadioButton.TabStop = True
        Me.NaoEntregaRadioButton.Text = "&Não"
        Me.NaoEntregaRadioButton.UseVisualStyleBackColor = True
        '
        'SimEntregaRadioButton
        '
        Me.SimEntregaRadioButton.AutoSize = True
        Me.SimEntregaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimEntregaRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SimEntregaRadioButton.Location = New System.Drawing.Point(10, 6)
        Me.SimEntregaRadioButton.Name = "SimEntregaRadioButton"
        Me.SimEntregaRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.SimEntregaRadioButton.TabIndex = 3
        Me.SimEntregaRadioButton.Text = "&Sim"
        Me.SimEntregaRadioButton.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label8.Location = New System.Drawing.Point(11, 273)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(109, 16)
        Me.Label8.TabIndex = 67
        Me.Label8.Text = "Tipo Impressão "
        '
        'ImpressaoComboBox
        '
        Me.ImpressaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImpressaoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ImpressaoComboBox.FormattingEnabled = True
        Me.ImpressaoComboBox.Items.AddRange(New Object() {"TICKET", "ORÇAMENTO", "ORÇAMENTO_1", "ORÇAMENTO_2", "ORÇAMENTO_3"})
        Me.ImpressaoComboBox.Location = New System.Drawing.Point(223, 270)
        Me.ImpressaoComboBox.Name = "ImpressaoComboBox"
        Me.ImpressaoComboBox.Size = New System.Drawing.Size(136, 24)
        Me.ImpressaoComboBox.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(296, 299)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 16)
        Me.Label12.TabIndex = 73
        Me.Label12.Text = "Colunas"
        '
        'ColunasComboBox
        '
        Me.ColunasComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColunasComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ColunasComboBox.FormattingEnabled = True
        Me.ColunasComboBox.Items.AddRange(New Object() {"30", "40", "45", "80", "110"})
        Me.ColunasComboBox.Location = New System.Drawing.Point(223, 296)
        Me.ColunasComboBox.Name = "ColunasComboBox"
        Me.ColunasComboBox.Size = New System.Drawing.Size(49, 24)
        Me.ColunasComboBox.TabIndex = 9
        '
        'TerminalComboBox
        '
        Me.TerminalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TerminalComboBox.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Bold)
        Me.TerminalComboBox.FormattingEnabled = True
        Me.TerminalComboBox.Location = New System.Drawing.Point(100, 324)
        Me.TerminalComboBox.Name = "TerminalComboBox"
        Me.TerminalComboBox.Size = New System.Drawing.Size(257, 22)
        Me.TerminalComboBox.TabIndex = 10
        '
        'TerminalLabel
        '
        Me.TerminalLabel.AutoSize = True
        Me.TerminalLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TerminalLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.TerminalLabel.Location = New System.Drawing.Point(11, 327)
        Me.TerminalLabel.Name = "TerminalLabel"
        Me.TerminalLabel.Size = New System.Drawing.Size(68, 16)
        Me.TerminalLabel.TabIndex = 75
        Me.TerminalLabel.Text = "Terminal "
        '
        'PagamentoPanel
        '
        Me.PagamentoPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PagamentoPanel.Controls.Add(Me.PagtoNaoRadioButton)
        Me.PagamentoPanel.Controls.Add(Me.PagtoSimRadioButton)
        Me.PagamentoPanel.Location = New System.Drawing.Point(224, 134)
        Me.PagamentoPanel.Name = "PagamentoPanel"
        Me.PagamentoPanel.Size = New System.Drawing.Size(136, 31)
        Me.PagamentoPanel.TabIndex = 4
        '
        'PagtoNaoRadioButton
        '
        Me.PagtoNaoRadioButton.AutoSize = True
        Me.PagtoNaoRadioButton.Checked = True
        Me.PagtoNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PagtoNaoRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PagtoNaoRadioButton.Location = New System.Drawing.Point(66, 6)
        Me.PagtoNaoRadioButton.Name = "PagtoNaoRadioButton"
        Me.PagtoNaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.PagtoNaoRadioButton.TabIndex = 3
        Me.PagtoNaoRadioButton.TabStop = True
        Me.PagtoNaoRadioButton.Text = "&Não"
        Me.PagtoNaoRadioButton.UseVisualStyleBackColor = True
        '
        'PagtoSimRadioButton
        '
        Me.PagtoSimRadioButton.AutoSize = True
        Me.PagtoSimRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PagtoSimRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PagtoSimRadioButton.Location = New System.Drawing.Point(10, 6)
        Me.PagtoSimRadioButton.Name = "PagtoSimRadioButton"
        Me.PagtoSimRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.PagtoSimRadioButton.TabIndex = 3
        Me.PagtoSimRadioButton.Text = "&Sim"
        Me.PagtoSimRadioButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label9.Location = New System.Drawing.Point(12, 141)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 16)
        Me.Label9.TabIndex = 77
        Me.Label9.Text = "Pagamento"
        '
        'PrzPagtoPanel
        '
        Me.PrzPagtoPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrzPagtoPanel.Controls.Add(Me.PrzPagtoNaoRadioButton)
        Me.PrzPagtoPanel.Controls.Add(Me.PrzPagtoSimRadioButton)
        Me.PrzPagtoPanel.Location = New System.Drawing.Point(224, 201)
        Me.PrzPagtoPanel.Name = "PrzPagtoPanel"
        Me.PrzPagtoPanel.Size = New System.Drawing.Size(136, 31)
        Me.PrzPagtoPanel.TabIndex = 6
        '
        'PrzPagtoNaoRadioButton
        '
        Me.PrzPagtoNaoRadioButton.AutoSize = True
        Me.PrzPagtoNaoRadioButton.Checked = True
        Me.PrzPagtoNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrzPagtoNaoRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PrzPagtoNaoRadioButton.Location = New System.Drawing.Point(66, 6)
        Me.PrzPagtoNaoRadioButton.Name = "PrzPagtoNaoRadioButton"
        Me.PrzPagtoNaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.PrzPagtoNaoRadioButton.TabIndex = 3
        Me.PrzPagtoNaoRadioButton.TabStop = True
        Me.PrzPagtoNaoRadioButton.Text = "&Não"
        Me.PrzPagtoNaoRadioButton.UseVisualStyleBackColor = True
        '
        'PrzPagtoSimRadioButton
        '
        Me.PrzPagtoSimRadioButton.AutoSize = True
        Me.PrzPagtoSimRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrzPagtoSimRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PrzPagtoSimRadioButton.Location = New System.Drawing.Point(10, 6)
        Me.PrzPagtoSimRadioButton.Name = "PrzPagtoSimRadioButton"
        Me.PrzPagtoSimRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.PrzPagtoSimRadioButton.TabIndex = 3
        Me.PrzPagtoSimRadioButton.Text = "&Sim"
        Me.PrzPagtoSimRadioButton.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label13.Location = New System.Drawing.Point(10, 210)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(122, 16)
        Me.Label13.TabIndex = 79
        Me.Label13.Text = "Prazo Pagamento"
        '
        'PrzEntregaPanel
        '
        Me.PrzEntregaPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrzEntregaPanel.Controls.Add(Me.PrzEntNaoRadioButton)
        Me.PrzEntregaPanel.Controls.Add(Me.PrzEntSimRadioButton)
        Me.PrzEntregaPanel.Location = New System.Drawing.Point(224, 236)
        Me.PrzEntregaPanel.Name = "PrzEntregaPanel"
        Me.PrzEntregaPanel.Size = New System.Drawing.Size(136, 31)
        Me.PrzEntregaPanel.TabIndex = 7
        '
        'PrzEntNaoRadioButton
        '
        Me.PrzEntNaoRadioButton.AutoSize = True
        Me.PrzEntNaoRadioButton.Checked = True
        Me.PrzEntNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrzEntNaoRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PrzEntNaoRadioButton.Location = New System.Drawing.Point(66, 6)
        Me.PrzEntNaoRadioButton.Name = "PrzEntNaoRadioButton"
        Me.PrzEntNaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.PrzEntNaoRadioButton.TabIndex = 3
        Me.PrzEntNaoRadioButton.TabStop = True
        Me.PrzEntNaoRadioButton.Text = "&Não"
        Me.PrzEntNaoRadioButton.UseVisualStyleBackColor = True
        '
        'PrzEntSimRadioButton
        '
        Me.PrzEntSimRadioButton.AutoSize = True
        Me.PrzEntSimRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrzEntSimRadioButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PrzEntSimRadioButton.Location = New System.Drawing.Point(10, 6)
        Me.PrzEntSimRadioButton.Name = "PrzEntSimRadioButton"
        Me.PrzEntSimRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.PrzEntSimRadioButton.TabIndex = 3
        Me.PrzEntSimRadioButton.Text = "&Sim"
        Me.PrzEntSimRadioButton.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label14.Location = New System.Drawing.Point(10, 244)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(98, 16)
        Me.Label14.TabIndex = 81
        Me.Label14.Text = "Prazo Entrega"
        '
        'FormasPagtoPanel
        '
        Me.FormasPagtoPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormasPagtoPanel.Controls.Add(Me.PixCheckBox)
        Me.FormasPagtoPanel.Controls.Add(Me.OutrosCheckBox)
        Me.FormasPagtoPanel.Controls.Add(Me.PrazoCheckBox)
        Me.FormasPagtoPanel.Controls.Add(Me.CartaoOnCheckBox)
        Me.FormasPagtoPanel.Controls.Add(Me.CartaoCheckBox)
        Me.FormasPagtoPanel.Controls.Add(Me.ChequeCheckBox)
        Me.FormasPagtoPanel.Controls.Add(Me.DinheiroCheckBox)
        Me.FormasPagtoPanel.Location = New System.Drawing.Point(6, 167)
        Me.FormasPagtoPanel.Name = "FormasPagtoPanel"
        Me.FormasPagtoPanel.Size = New System.Drawing.Size(353, 31)
        Me.FormasPagtoPanel.TabIndex = 5
        '
        'PixCheckBox
        '
        Me.PixCheckBox.AutoSize = True
        Me.PixCheckBox.Checked = True
        Me.PixCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PixCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PixCheckBox.Location = New System.Drawing.Point(300, 3)
        Me.PixCheckBox.Name = "PixCheckBox"
        Me.PixCheckBox.Size = New System.Drawing.Size(44, 20)
        Me.PixCheckBox.TabIndex = 6
        Me.PixCheckBox.Text = "PIX"
        Me.PixCheckBox.UseVisualStyleBackColor = True
        '
        'OutrosCheckBox
        '
        Me.OutrosCheckBox.AutoSize = True
        Me.OutrosCheckBox.Checked = True
        Me.OutrosCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OutrosCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutrosCheckBox.Location = New System.Drawing.Point(250, 3)
        Me.OutrosCheckBox.Name = "OutrosCheckBox"
        Me.OutrosCheckBox.Size = New System.Drawing.Size(42, 20)
        Me.OutrosCheckBox.TabIndex = 5
        Me.OutrosCheckBox.Text = "OU"
        Me.OutrosCheckBox.UseVisualStyleBackColor = True
        '
        'PrazoCheckBox
        '
        Me.PrazoCheckBox.AutoSize = True
        Me.PrazoCheckBox.Checked = True
        Me.PrazoCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrazoCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrazoCheckBox.Location = New System.Drawing.Point(202, 3)
        Me.PrazoCheckBox.Name = "PrazoCheckBox"
        Me.PrazoCheckBox.Size = New System.Drawing.Size(40, 20)
        Me.PrazoCheckBox.TabIndex = 4
        Me.PrazoCheckBox.Text = "PZ"
        Me.PrazoCheckBox.UseVisualStyleBackColor = True
        '
        'CartaoOnCheckBox
        '
        Me.CartaoOnCheckBox.AutoSize = True
        Me.CartaoOnCheckBox.Checked = True
        Me.CartaoOnCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CartaoOnCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CartaoOnCheckBox.Location = New System.Drawing.Point(149, 3)
        Me.CartaoOnCheckBox.Name = "CartaoOnCheckBox"
        Me.CartaoOnCheckBox.Size = New System.Drawing.Size(46, 20)
        Me.CartaoOnCheckBox.TabIndex = 3
        Me.CartaoOnCheckBox.Text = "TEF"
        Me.CartaoOnCheckBox.UseVisualStyleBackColor = True
        '
        'CartaoCheckBox
        '
        Me.CartaoCheckBox.AutoSize = True
        Me.CartaoCheckBox.Checked = True
        Me.CartaoCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CartaoCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CartaoCheckBox.Location = New System.Drawing.Point(100, 3)
        Me.CartaoCheckBox.Name = "CartaoCheckBox"
        Me.CartaoCheckBox.Size = New System.Drawing.Size(41, 20)
        Me.CartaoCheckBox.TabIndex = 2
        Me.CartaoCheckBox.Text = "CA"
        Me.CartaoCheckBox.UseVisualStyleBackColor = True
        '
        'ChequeCheckBox
        '
        Me.ChequeCheckBox.AutoSize = True
        Me.ChequeCheckBox.Checked = True
        Me.ChequeCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChequeCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChequeCheckBox.Location = New System.Drawing.Point(52, 4)
        Me.ChequeCheckBox.Name = "ChequeCheckBox"
        Me.ChequeCheckBox.Size = New System.Drawing.Size(41, 20)
        Me.ChequeCheckBox.TabIndex = 1
        Me.ChequeCheckBox.Text = "CH"
        Me.ChequeCheckBox.UseVisualStyleBackColor = True
        '
        'DinheiroCheckBox
        '
        Me.DinheiroCheckBox.AutoSize = True
        Me.DinheiroCheckBox.Checked = True
        Me.DinheiroCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DinheiroCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DinheiroCheckBox.Location = New System.Drawing.Point(4, 4)
        Me.DinheiroCheckBox.Name = "DinheiroCheckBox"
        Me.DinheiroCheckBox.Size = New System.Drawing.Size(41, 20)
        Me.DinheiroCheckBox.TabIndex = 0
        Me.DinheiroCheckBox.Text = "DN"
        Me.DinheiroCheckBox.UseVisualStyleBackColor = True
        '
        'FormInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(374, 392)
        Me.ControlBox = False
        Me.Controls.Add(Me.FormasPagtoPanel)
        Me.Controls.Add(Me.PrzEntregaPanel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.PrzPagtoPanel)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.PagamentoPanel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TerminalComboBox)
        Me.Controls.Add(Me.TerminalLabel)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ColunasComboBox)
        Me.Controls.Add(Me.EntregaPanel)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.CartaoPanel)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ImpressaoComboBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ClientePanel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.QtdePanel)
        Me.KeyPreview = True
        Me.Name = "FormInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Informação Atendimento"
        Me.QtdePanel.ResumeLayout(False)
        Me.QtdePanel.PerformLayout()
        Me.ClientePanel.ResumeLayout(False)
        Me.ClientePanel.PerformLayout()
        Me.CartaoPanel.ResumeLayout(False)
        Me.CartaoPanel.PerformLayout()
        Me.EntregaPanel.ResumeLayout(False)
        Me.EntregaPanel.PerformLayout()
        Me.PagamentoPanel.ResumeLayout(False)
        Me.PagamentoPanel.PerformLayout()
        Me.PrzPagtoPanel.ResumeLayout(False)
        Me.PrzPagtoPanel.PerformLayout()
        Me.PrzEntregaPanel.ResumeLayout(False)
        Me.PrzEntregaPanel.PerformLayout()
        Me.FormasPagtoPanel.ResumeLayout(False)
        Me.FormasPagtoPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents F12Button As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents QtdePanel As Panel
    Friend WithEvents NaoQtdRadioButton As RadioButton
    Friend WithEvents SimQtdRadioButton As RadioButton
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents ClientePanel As Panel
    Friend WithEvents NaoClienteRadioButton As RadioButton
    Friend WithEvents SimClienteRadioButton As RadioButton
    Friend WithEvents Label10 As Label
    Friend WithEvents CartaoPanel As Panel
    Friend WithEvents NaoACartaoRadioButton As RadioButton
    Friend WithEvents SimACartaoRadioButton As RadioButton
    Friend WithEvents Label11 As Label
    Friend WithEvents EntregaPanel As Panel
    Friend WithEvents NaoEntregaRadioButton As RadioButton
    Friend WithEvents SimEntregaRadioButton As RadioButton
    Friend WithEvents Label8 As Label
    Friend WithEvents ImpressaoComboBox As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents ColunasComboBox As ComboBox
    Friend WithEvents TerminalComboBox As ComboBox
    Friend WithEvents TerminalLabel As Label
    Friend WithEvents PagamentoPanel As Panel
    Friend WithEvents PagtoNaoRadioButton As RadioButton
    Friend WithEvents PagtoSimRadioButton As RadioButton
    Friend WithEvents Label9 As Label
    Friend WithEvents PrzPagtoPanel As Panel
    Friend WithEvents PrzPagtoNaoRadioButton As RadioButton
    Friend WithEvents PrzPagtoSimRadioButton As RadioButton
    Friend WithEvents Label13 As Label
    Friend WithEvents PrzEntregaPanel As Panel
    Friend WithEvents PrzEntNaoRadioButton As RadioButton
    Friend WithEvents PrzEntSimRadioButton As RadioButton
    Friend WithEvents Label14 As Label
    Friend WithEvents FormasPagtoPanel As Panel
    Friend WithEvents OutrosCheckBox As CheckBox
    Friend WithEvents PrazoCheckBox As CheckBox
    Friend WithEvents CartaoOnCheckBox As CheckBox
    Friend WithEvents CartaoCheckBox As CheckBox
    Friend WithEvents ChequeCheckBox As CheckBox
    Friend WithEvents DinheiroCheckBox As CheckBox
    Friend WithEvents PixCheckBox As CheckBox
End Class
