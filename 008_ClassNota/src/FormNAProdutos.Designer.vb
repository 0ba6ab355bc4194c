Partial Class FormNAProdutos
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNAProdutos))
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLine = New System.Windows.Forms.Label()
        Me.ButtonF9 = New System.Windows.Forms.Button()
        Me.ImageListBlocoX = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonF12 = New System.Windows.Forms.Button()
        Me.TabPageTributos = New System.Windows.Forms.TabPage()
        Me.TextBoxpDif = New System.Windows.Forms.TextBox()
        Me.LabelpDif = New System.Windows.Forms.Label()
        Me.TextBoxpFCPST = New System.Windows.Forms.TextBox()
        Me.LabelFCPST = New System.Windows.Forms.Label()
        Me.TextBoxpFCP = New System.Windows.Forms.TextBox()
        Me.LabelpFCP = New System.Windows.Forms.Label()
        Me.LabelIPI = New System.Windows.Forms.Label()
        Me.LabelIPIVal = New System.Windows.Forms.Label()
        Me.LabelIPIPer = New System.Windows.Forms.Label()
        Me.TextBoxIPIPer = New System.Windows.Forms.TextBox()
        Me.TextBoxICMSUFRemet = New System.Windows.Forms.TextBox()
        Me.TextBoxICMSInterPart = New System.Windows.Forms.TextBox()
        Me.TextBoxICMSInter = New System.Windows.Forms.TextBox()
        Me.TextBoxBCUFDest = New System.Windows.Forms.TextBox()
        Me.TextBoxICMSUFDestVal = New System.Windows.Forms.TextBox()
        Me.TextBoxICMSUFDestPer = New System.Windows.Forms.TextBox()
        Me.TextBoxFCPUFDestVal = New System.Windows.Forms.TextBox()
        Me.TextBoxFCPUFDestPer = New System.Windows.Forms.TextBox()
        Me.TextBoxMVAST = New System.Windows.Forms.TextBox()
        Me.TextBoxCOFINSPer = New System.Windows.Forms.TextBox()
        Me.TextBoxCOFINSCST = New System.Windows.Forms.TextBox()
        Me.TextBoxPISPer = New System.Windows.Forms.TextBox()
        Me.TextBoxBCICMSST = New System.Windows.Forms.TextBox()
        Me.TextBoxRedBCICMSST = New System.Windows.Forms.TextBox()
        Me.TextBoxRedBCICMS = New System.Windows.Forms.TextBox()
        Me.TextBoxIPIVal = New System.Windows.Forms.TextBox()
        Me.TextBoxPISCST = New System.Windows.Forms.TextBox()
        Me.TextBoxOrigem = New System.Windows.Forms.TextBox()
        Me.TextBoxICMSST = New System.Windows.Forms.TextBox()
        Me.TextBoxICMS = New System.Windows.Forms.TextBox()
        Me.TextBoxSituacaoTributaria = New System.Windows.Forms.TextBox()
        Me.LabelICMSUFDestVal = New System.Windows.Forms.Label()
        Me.LabelICMSUFPer = New System.Windows.Forms.Label()
        Me.LabelICMSUFDest = New System.Windows.Forms.Label()
        Me.LabelFCPUFDestVal = New System.Windows.Forms.Label()
        Me.LabelFCPUFDestPer = New System.Windows.Forms.Label()
        Me.LabelMVAST = New System.Windows.Forms.Label()
        Me.LabelCOFINSPer = New System.Windows.Forms.Label()
        Me.LabelCOFINSCST = New System.Windows.Forms.Label()
        Me.LabelCOFINS = New System.Windows.Forms.Label()
        Me.LabelPISPer = New System.Windows.Forms.Label()
        Me.LabelPISCST = New System.Windows.Forms.Label()
        Me.LabelBCICMSST = New System.Windows.Forms.Label()
        Me.LabelLabelRedBCICMSST = New System.Windows.Forms.Label()
        Me.LabelRedBCICMS = New System.Windows.Forms.Label()
        Me.ComboBoxModBCICMSST = New System.Windows.Forms.ComboBox()
        Me.LabelModBCICMSST = New System.Windows.Forms.Label()
        Me.LabelSituacaoTributaria = New System.Windows.Forms.Label()
        Me.ComboBoxModBCICMS = New System.Windows.Forms.ComboBox()
        Me.LabelICMSInter = New System.Windows.Forms.Label()
        Me.LabelICMSUFRemet = New System.Windows.Forms.Label()
        Me.LabelICMSInterPart = New System.Windows.Forms.Label()
        Me.LabelFCPUFDest = New System.Windows.Forms.Label()
        Me.LabelPIS = New System.Windows.Forms.Label()
        Me.LabelBCUFDest = New System.Windows.Forms.Label()
        Me.LabelModBCICMS = New System.Windows.Forms.Label()
        Me.LabelOrigem = New System.Windows.Forms.Label()
        Me.LabelICMSST = New System.Windows.Forms.Label()
        Me.LabelICMS = New System.Windows.Forms.Label()
        Me.TabPageProduto = New System.Windows.Forms.TabPage()
        Me.CheckBoxIncluirBC = New System.Windows.Forms.CheckBox()
        Me.TextBoxOutrasDespesas = New System.Windows.Forms.TextBox()
        Me.TextBoxDesconto = New System.Windows.Forms.TextBox()
        Me.TextBoxValorUnitario = New System.Windows.Forms.TextBox()
        Me.TextBoxUnidade = New System.Windows.Forms.TextBox()
        Me.TextBoxNCM = New System.Windows.Forms.TextBox()
        Me.TextBoxCFOP = New System.Windows.Forms.TextBox()
        Me.TextBoxCEST = New System.Windows.Forms.TextBox()
        Me.TextBoxEAN = New System.Windows.Forms.TextBox()
        Me.TextBoxxProd = New System.Windows.Forms.TextBox()
        Me.TextBoxQuantidade = New System.Windows.Forms.TextBox()
        Me.TextBoxcProd = New System.Windows.Forms.TextBox()
        Me.LabelOutrasDespesas = New System.Windows.Forms.Label()
        Me.GroupBoxLote = New System.Windows.Forms.GroupBox()
        Me.LabelDtValidade = New System.Windows.Forms.Label()
        Me.LabelDtFabricacao = New System.Windows.Forms.Label()
        Me.MaskedTextBoxLoteDtVal = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxLoteDtFab = New System.Windows.Forms.MaskedTextBox()
        Me.TextBoxLoteQuantidade = New System.Windows.Forms.TextBox()
        Me.LabelLoteQuantidade = New System.Windows.Forms.Label()
        Me.LabelLoteNumero = New System.Windows.Forms.Label()
        Me.TextBoxLoteNumero = New System.Windows.Forms.TextBox()
        Me.LabelDesconto = New System.Windows.Forms.Label()
        Me.LabelValorUnitario = New System.Windows.Forms.Label()
        Me.LabelUnidade = New System.Windows.Forms.Label()
        Me.LabelNCM = New System.Windows.Forms.Label()
        Me.LabelCFOP = New System.Windows.Forms.Label()
        Me.LabelCEST = New System.Windows.Forms.Label()
        Me.LabelEAN = New System.Windows.Forms.Label()
        Me.LabelDescricao = New System.Windows.Forms.Label()
        Me.LabelQuantidade = New System.Windows.Forms.Label()
        Me.LabelCodigo = New System.Windows.Forms.Label()
        Me.TabControlProduto = New System.Windows.Forms.TabControl()
        Me.TextBoxvICMSST = New System.Windows.Forms.TextBox()
        Me.LabelvICMSST = New System.Windows.Forms.Label()
        Me.TabPageTributos.SuspendLayout()
        Me.TabPageProduto.SuspendLayout()
        Me.GroupBoxLote.SuspendLayout()
        Me.TabControlProduto.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(6, 501)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(688, 2)
        Me.lblBottomLine.TabIndex = 7
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(6, 4)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(688, 2)
        Me.lblTopLine.TabIndex = 0
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(4, 4)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 497)
        Me.lblLeftLine.TabIndex = 1
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(692, 5)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 497)
        Me.lblRightLine.TabIndex = 2
        '
        'lblMiddleLine
        '
        Me.lblMiddleLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLine.Location = New System.Drawing.Point(6, 464)
        Me.lblMiddleLine.Name = "lblMiddleLine"
        Me.lblMiddleLine.Size = New System.Drawing.Size(688, 2)
        Me.lblMiddleLine.TabIndex = 4
        '
        'ButtonF9
        '
        Me.ButtonF9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonF9.Image = CType(resources.GetObject("ButtonF9.Image"), System.Drawing.Image)
        Me.ButtonF9.Location = New System.Drawing.Point(270, 468)
        Me.ButtonF9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonF9.Name = "ButtonF9"
        Me.ButtonF9.Size = New System.Drawing.Size(79, 27)
        Me.ButtonF9.TabIndex = 5
        Me.ButtonF9.Text = "F9"
        Me.ButtonF9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonF9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonF9.UseVisualStyleBackColor = True
        '
        'ImageListBlocoX
        '
        Me.ImageListBlocoX.ImageStream = CType(resources.GetObject("ImageListBlocoX.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBlocoX.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBlocoX.Images.SetKeyName(0, "visualizar.jpg")
        Me.ImageListBlocoX.Images.SetKeyName(1, "olho.ico")
        '
        'ButtonF12
        '
        Me.ButtonF12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonF12.Image = CType(resources.GetObject("ButtonF12.Image"), System.Drawing.Image)
        Me.ButtonF12.Location = New System.Drawing.Point(355, 468)
        Me.ButtonF12.Name = "ButtonF12"
        Me.ButtonF12.Size = New System.Drawing.Size(79, 27)
        Me.ButtonF12.TabIndex = 6
        Me.ButtonF12.Text = "F12"
        Me.ButtonF12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonF12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonF12.UseVisualStyleBackColor = True
        '
        'TabPageTributos
        '
        Me.TabPageTributos.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageTributos.Controls.Add(Me.TextBoxvICMSST)
        Me.TabPageTributos.Controls.Add(Me.LabelvICMSST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxpDif)
        Me.TabPageTributos.Controls.Add(Me.LabelpDif)
        Me.TabPageTributos.Controls.Add(Me.TextBoxpFCPST)
        Me.TabPageTributos.Controls.Add(Me.LabelFCPST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxpFCP)
        Me.TabPageTributos.Controls.Add(Me.LabelpFCP)
        Me.TabPageTributos.Controls.Add(Me.LabelIPI)
        Me.TabPageTributos.Controls.Add(Me.LabelIPIVal)
        Me.TabPageTributos.Controls.Add(Me.LabelIPIPer)
        Me.TabPageTributos.Controls.Add(Me.TextBoxIPIPer)
        Me.TabPageTributos.Controls.Add(Me.TextBoxICMSUFRemet)
        Me.TabPageTributos.Controls.Add(Me.TextBoxICMSInterPart)
        Me.TabPageTributos.Controls.Add(Me.TextBoxICMSInter)
        Me.TabPageTributos.Controls.Add(Me.TextBoxBCUFDest)
        Me.TabPageTributos.Controls.Add(Me.TextBoxICMSUFDestVal)
        Me.TabPageTributos.Controls.Add(Me.TextBoxICMSUFDestPer)
        Me.TabPageTributos.Controls.Add(Me.TextBoxFCPUFDestVal)
        Me.TabPageTributos.Controls.Add(Me.TextBoxFCPUFDestPer)
        Me.TabPageTributos.Controls.Add(Me.TextBoxMVAST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxCOFINSPer)
        Me.TabPageTributos.Controls.Add(Me.TextBoxCOFINSCST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxPISPer)
        Me.TabPageTributos.Controls.Add(Me.TextBoxBCICMSST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxRedBCICMSST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxRedBCICMS)
        Me.TabPageTributos.Controls.Add(Me.TextBoxIPIVal)
        Me.TabPageTributos.Controls.Add(Me.TextBoxPISCST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxOrigem)
        Me.TabPageTributos.Controls.Add(Me.TextBoxICMSST)
        Me.TabPageTributos.Controls.Add(Me.TextBoxICMS)
        Me.TabPageTributos.Controls.Add(Me.TextBoxSituacaoTributaria)
        Me.TabPageTributos.Controls.Add(Me.LabelICMSUFDestVal)
        Me.TabPageTributos.Controls.Add(Me.LabelICMSUFPer)
        Me.TabPageTributos.Controls.Add(Me.LabelICMSUFDest)
        Me.TabPageTributos.Controls.Add(Me.LabelFCPUFDestVal)
        Me.TabPageTributos.Controls.Add(Me.LabelFCPUFDestPer)
        Me.TabPageTributos.Controls.Add(Me.LabelMVAST)
        Me.TabPageTributos.Controls.Add(Me.LabelCOFINSPer)
        Me.TabPageTributos.Controls.Add(Me.LabelCOFINSCST)
        Me.TabPageTributos.Controls.Add(Me.LabelCOFINS)
        Me.TabPageTributos.Controls.Add(Me.LabelPISPer)
        Me.TabPageTributos.Controls.Add(Me.LabelPISCST)
        Me.TabPageTributos.Controls.Add(Me.LabelBCICMSST)
        Me.TabPageTributos.Controls.Add(Me.LabelLabelRedBCICMSST)
        Me.TabPageTributos.Controls.Add(Me.LabelRedBCICMS)
        Me.TabPageTributos.Controls.Add(Me.ComboBoxModBCICMSST)
        Me.TabPageTributos.Controls.Add(Me.LabelModBCICMSST)
        Me.TabPageTributos.Controls.Add(Me.LabelSituacaoTributaria)
        Me.TabPageTributos.Controls.Add(Me.ComboBoxModBCICMS)
        Me.TabPageTributos.Controls.Add(Me.LabelICMSInter)
        Me.TabPageTributos.Controls.Add(Me.LabelICMSUFRemet)
        Me.TabPageTributos.Controls.Add(Me.LabelICMSInterPart)
        Me.TabPageTributos.Controls.Add(Me.LabelFCPUFDest)
        Me.TabPageTributos.Controls.Add(Me.LabelPIS)
        Me.TabPageTributos.Controls.Add(Me.LabelBCUFDest)
        Me.TabPageTributos.Controls.Add(Me.LabelModBCICMS)
        Me.TabPageTributos.Controls.Add(Me.LabelOrigem)
        Me.TabPageTributos.Controls.Add(Me.LabelICMSST)
        Me.TabPageTributos.Controls.Add(Me.LabelICMS)
        Me.TabPageTributos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageTributos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPageTributos.Location = New System.Drawing.Point(4, 24)
        Me.TabPageTributos.Name = "TabPageTributos"
        Me.TabPageTributos.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageTributos.Size = New System.Drawing.Size(666, 421)
        Me.TabPageTributos.TabIndex = 1
        Me.TabPageTributos.Text = "Tributos"
        '
        'TextBoxpDif
        '
        Me.TextBoxpDif.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxpDif.Location = New System.Drawing.Point(122, 190)
        Me.TextBoxpDif.MaxLength = 200
        Me.TextBoxpDif.Name = "TextBoxpDif"
        Me.TextBoxpDif.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxpDif.TabIndex = 18
        '
        'LabelpDif
        '
        Me.LabelpDif.AutoSize = True
        Me.LabelpDif.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelpDif.Location = New System.Drawing.Point(11, 193)
        Me.LabelpDif.Name = "LabelpDif"
        Me.LabelpDif.Size = New System.Drawing.Size(44, 15)
        Me.LabelpDif.TabIndex = 17
        Me.LabelpDif.Text = "Dif (%)"
        '
        'TextBoxpFCPST
        '
        Me.TextBoxpFCPST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxpFCPST.Location = New System.Drawing.Point(581, 240)
        Me.TextBoxpFCPST.MaxLength = 200
        Me.TextBoxpFCPST.Name = "TextBoxpFCPST"
        Me.TextBoxpFCPST.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxpFCPST.TabIndex = 32
        '
        'LabelFCPST
        '
        Me.LabelFCPST.AutoSize = True
        Me.LabelFCPST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFCPST.Location = New System.Drawing.Point(339, 243)
        Me.LabelFCPST.Name = "LabelFCPST"
        Me.LabelFCPST.Size = New System.Drawing.Size(71, 15)
        Me.LabelFCPST.TabIndex = 31
        Me.LabelFCPST.Text = "FCP ST (%)"
        '
        'TextBoxpFCP
        '
        Me.TextBoxpFCP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxpFCP.Location = New System.Drawing.Point(122, 162)
        Me.TextBoxpFCP.MaxLength = 200
        Me.TextBoxpFCP.Name = "TextBoxpFCP"
        Me.TextBoxpFCP.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxpFCP.TabIndex = 16
        '
        'LabelpFCP
        '
        Me.LabelpFCP.AutoSize = True
        Me.LabelpFCP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelpFCP.Location = New System.Drawing.Point(11, 165)
        Me.LabelpFCP.Name = "LabelpFCP"
        Me.LabelpFCP.Size = New System.Drawing.Size(53, 15)
        Me.LabelpFCP.TabIndex = 15
        Me.LabelpFCP.Text = "FCP (%)"
        '
        'LabelIPI
        '
        Me.LabelIPI.AutoSize = True
        Me.LabelIPI.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIPI.Location = New System.Drawing.Point(160, 55)
        Me.LabelIPI.Name = "LabelIPI"
        Me.LabelIPI.Size = New System.Drawing.Size(21, 15)
        Me.LabelIPI.TabIndex = 4
        Me.LabelIPI.Text = "IPI"
        '
        'LabelIPIVal
        '
        Me.LabelIPIVal.AutoSize = True
        Me.LabelIPIVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIPIVal.Location = New System.Drawing.Point(348, 55)
        Me.LabelIPIVal.Name = "LabelIPIVal"
        Me.LabelIPIVal.Size = New System.Drawing.Size(22, 15)
        Me.LabelIPIVal.TabIndex = 8
        Me.LabelIPIVal.Text = "($)"
        '
        'LabelIPIPer
        '
        Me.LabelIPIPer.AutoSize = True
        Me.LabelIPIPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIPIPer.Location = New System.Drawing.Point(239, 55)
        Me.LabelIPIPer.Name = "LabelIPIPer"
        Me.LabelIPIPer.Size = New System.Drawing.Size(26, 15)
        Me.LabelIPIPer.TabIndex = 6
        Me.LabelIPIPer.Text = "(%)"
        '
        'TextBoxIPIPer
        '
        Me.TextBoxIPIPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxIPIPer.Location = New System.Drawing.Point(185, 52)
        Me.TextBoxIPIPer.MaxLength = 200
        Me.TextBoxIPIPer.Name = "TextBoxIPIPer"
        Me.TextBoxIPIPer.Size = New System.Drawing.Size(52, 21)
        Me.TextBoxIPIPer.TabIndex = 5
        '
        'TextBoxICMSUFRemet
        '
        Me.TextBoxICMSUFRemet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxICMSUFRemet.Location = New System.Drawing.Point(122, 358)
        Me.TextBoxICMSUFRemet.MaxLength = 200
        Me.TextBoxICMSUFRemet.Name = "TextBoxICMSUFRemet"
        Me.TextBoxICMSUFRemet.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxICMSUFRemet.TabIndex = 60
        '
        'TextBoxICMSInterPart
        '
        Me.TextBoxICMSInterPart.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxICMSInterPart.Location = New System.Drawing.Point(581, 330)
        Me.TextBoxICMSInterPart.MaxLength = 200
        Me.TextBoxICMSInterPart.Name = "TextBoxICMSInterPart"
        Me.TextBoxICMSInterPart.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxICMSInterPart.TabIndex = 58
        '
        'TextBoxICMSInter
        '
        Me.TextBoxICMSInter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxICMSInter.Location = New System.Drawing.Point(333, 330)
        Me.TextBoxICMSInter.MaxLength = 200
        Me.TextBoxICMSInter.Name = "TextBoxICMSInter"
        Me.TextBoxICMSInter.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxICMSInter.TabIndex = 56
        '
        'TextBoxBCUFDest
        '
        Me.TextBoxBCUFDest.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxBCUFDest.Location = New System.Drawing.Point(122, 330)
        Me.TextBoxBCUFDest.MaxLength = 200
        Me.TextBoxBCUFDest.Name = "TextBoxBCUFDest"
        Me.TextBoxBCUFDest.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxBCUFDest.TabIndex = 54
        '
        'TextBoxICMSUFDestVal
        '
        Me.TextBoxICMSUFDestVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxICMSUFDestVal.Location = New System.Drawing.Point(553, 303)
        Me.TextBoxICMSUFDestVal.MaxLength = 200
        Me.TextBoxICMSUFDestVal.Name = "TextBoxICMSUFDestVal"
        Me.TextBoxICMSUFDestVal.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxICMSUFDestVal.TabIndex = 51
        '
        'TextBoxICMSUFDestPer
        '
        Me.TextBoxICMSUFDestPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxICMSUFDestPer.Location = New System.Drawing.Point(440, 303)
        Me.TextBoxICMSUFDestPer.MaxLength = 200
        Me.TextBoxICMSUFDestPer.Name = "TextBoxICMSUFDestPer"
        Me.TextBoxICMSUFDestPer.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxICMSUFDestPer.TabIndex = 49
        '
        'TextBoxFCPUFDestVal
        '
        Me.TextBoxFCPUFDestVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxFCPUFDestVal.Location = New System.Drawing.Point(236, 303)
        Me.TextBoxFCPUFDestVal.MaxLength = 200
        Me.TextBoxFCPUFDestVal.Name = "TextBoxFCPUFDestVal"
        Me.TextBoxFCPUFDestVal.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxFCPUFDestVal.TabIndex = 46
        '
        'TextBoxFCPUFDestPer
        '
        Me.TextBoxFCPUFDestPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxFCPUFDestPer.Location = New System.Drawing.Point(123, 303)
        Me.TextBoxFCPUFDestPer.MaxLength = 200
        Me.TextBoxFCPUFDestPer.Name = "TextBoxFCPUFDestPer"
        Me.TextBoxFCPUFDestPer.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxFCPUFDestPer.TabIndex = 44
        '
        'TextBoxMVAST
        '
        Me.TextBoxMVAST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMVAST.Location = New System.Drawing.Point(581, 161)
        Me.TextBoxMVAST.MaxLength = 200
        Me.TextBoxMVAST.Name = "TextBoxMVAST"
        Me.TextBoxMVAST.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxMVAST.TabIndex = 26
        '
        'TextBoxCOFINSPer
        '
        Me.TextBoxCOFINSPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCOFINSPer.Location = New System.Drawing.Point(163, 270)
        Me.TextBoxCOFINSPer.MaxLength = 200
        Me.TextBoxCOFINSPer.Name = "TextBoxCOFINSPer"
        Me.TextBoxCOFINSPer.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxCOFINSPer.TabIndex = 41
        '
        'TextBoxCOFINSCST
        '
        Me.TextBoxCOFINSCST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCOFINSCST.Location = New System.Drawing.Point(123, 270)
        Me.TextBoxCOFINSCST.MaxLength = 200
        Me.TextBoxCOFINSCST.Name = "TextBoxCOFINSCST"
        Me.TextBoxCOFINSCST.Size = New System.Drawing.Size(33, 21)
        Me.TextBoxCOFINSCST.TabIndex = 40
        '
        'TextBoxPISPer
        '
        Me.TextBoxPISPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPISPer.Location = New System.Drawing.Point(163, 243)
        Me.TextBoxPISPer.MaxLength = 200
        Me.TextBoxPISPer.Name = "TextBoxPISPer"
        Me.TextBoxPISPer.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxPISPer.TabIndex = 36
        '
        'TextBoxBCICMSST
        '
        Me.TextBoxBCICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxBCICMSST.Location = New System.Drawing.Point(581, 189)
        Me.TextBoxBCICMSST.MaxLength = 200
        Me.TextBoxBCICMSST.Name = "TextBoxBCICMSST"
        Me.TextBoxBCICMSST.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxBCICMSST.TabIndex = 28
        '
        'TextBoxRedBCICMSST
        '
        Me.TextBoxRedBCICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxRedBCICMSST.Location = New System.Drawing.Point(581, 134)
        Me.TextBoxRedBCICMSST.MaxLength = 200
        Me.TextBoxRedBCICMSST.Name = "TextBoxRedBCICMSST"
        Me.TextBoxRedBCICMSST.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxRedBCICMSST.TabIndex = 24
        '
        'TextBoxRedBCICMS
        '
        Me.TextBoxRedBCICMS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxRedBCICMS.Location = New System.Drawing.Point(122, 134)
        Me.TextBoxRedBCICMS.MaxLength = 200
        Me.TextBoxRedBCICMS.Name = "TextBoxRedBCICMS"
        Me.TextBoxRedBCICMS.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxRedBCICMS.TabIndex = 14
        '
        'TextBoxIPIVal
        '
        Me.TextBoxIPIVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxIPIVal.Location = New System.Drawing.Point(271, 52)
        Me.TextBoxIPIVal.MaxLength = 200
        Me.TextBoxIPIVal.Name = "TextBoxIPIVal"
        Me.TextBoxIPIVal.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxIPIVal.TabIndex = 7
        '
        'TextBoxPISCST
        '
        Me.TextBoxPISCST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPISCST.Location = New System.Drawing.Point(123, 243)
        Me.TextBoxPISCST.MaxLength = 200
        Me.TextBoxPISCST.Name = "TextBoxPISCST"
        Me.TextBoxPISCST.Size = New System.Drawing.Size(33, 21)
        Me.TextBoxPISCST.TabIndex = 35
        '
        'TextBoxOrigem
        '
        Me.TextBoxOrigem.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxOrigem.Location = New System.Drawing.Point(122, 52)
        Me.TextBoxOrigem.MaxLength = 200
        Me.TextBoxOrigem.Name = "TextBoxOrigem"
        Me.TextBoxOrigem.Size = New System.Drawing.Size(25, 21)
        Me.TextBoxOrigem.TabIndex = 3
        '
        'TextBoxICMSST
        '
        Me.TextBoxICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxICMSST.Location = New System.Drawing.Point(581, 108)
        Me.TextBoxICMSST.MaxLength = 200
        Me.TextBoxICMSST.Name = "TextBoxICMSST"
        Me.TextBoxICMSST.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxICMSST.TabIndex = 22
        '
        'TextBoxICMS
        '
        Me.TextBoxICMS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxICMS.Location = New System.Drawing.Point(122, 108)
        Me.TextBoxICMS.MaxLength = 200
        Me.TextBoxICMS.Name = "TextBoxICMS"
        Me.TextBoxICMS.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxICMS.TabIndex = 12
        '
        'TextBoxSituacaoTributaria
        '
        Me.TextBoxSituacaoTributaria.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSituacaoTributaria.Location = New System.Drawing.Point(14, 26)
        Me.TextBoxSituacaoTributaria.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxSituacaoTributaria.Name = "TextBoxSituacaoTributaria"
        Me.TextBoxSituacaoTributaria.Size = New System.Drawing.Size(639, 21)
        Me.TextBoxSituacaoTributaria.TabIndex = 1
        '
        'LabelICMSUFDestVal
        '
        Me.LabelICMSUFDestVal.AutoSize = True
        Me.LabelICMSUFDestVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMSUFDestVal.Location = New System.Drawing.Point(633, 306)
        Me.LabelICMSUFDestVal.Name = "LabelICMSUFDestVal"
        Me.LabelICMSUFDestVal.Size = New System.Drawing.Size(22, 15)
        Me.LabelICMSUFDestVal.TabIndex = 52
        Me.LabelICMSUFDestVal.Text = "($)"
        '
        'LabelICMSUFPer
        '
        Me.LabelICMSUFPer.AutoSize = True
        Me.LabelICMSUFPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMSUFPer.Location = New System.Drawing.Point(518, 306)
        Me.LabelICMSUFPer.Name = "LabelICMSUFPer"
        Me.LabelICMSUFPer.Size = New System.Drawing.Size(26, 15)
        Me.LabelICMSUFPer.TabIndex = 50
        Me.LabelICMSUFPer.Text = "(%)"
        '
        'LabelICMSUFDest
        '
        Me.LabelICMSUFDest.AutoSize = True
        Me.LabelICMSUFDest.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMSUFDest.Location = New System.Drawing.Point(352, 306)
        Me.LabelICMSUFDest.Name = "LabelICMSUFDest"
        Me.LabelICMSUFDest.Size = New System.Drawing.Size(84, 15)
        Me.LabelICMSUFDest.TabIndex = 48
        Me.LabelICMSUFDest.Text = "ICMS UF Dest"
        '
        'LabelFCPUFDestVal
        '
        Me.LabelFCPUFDestVal.AutoSize = True
        Me.LabelFCPUFDestVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFCPUFDestVal.Location = New System.Drawing.Point(313, 306)
        Me.LabelFCPUFDestVal.Name = "LabelFCPUFDestVal"
        Me.LabelFCPUFDestVal.Size = New System.Drawing.Size(22, 15)
        Me.LabelFCPUFDestVal.TabIndex = 47
        Me.LabelFCPUFDestVal.Text = "($)"
        '
        'LabelFCPUFDestPer
        '
        Me.LabelFCPUFDestPer.AutoSize = True
        Me.LabelFCPUFDestPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFCPUFDestPer.Location = New System.Drawing.Point(201, 306)
        Me.LabelFCPUFDestPer.Name = "LabelFCPUFDestPer"
        Me.LabelFCPUFDestPer.Size = New System.Drawing.Size(26, 15)
        Me.LabelFCPUFDestPer.TabIndex = 45
        Me.LabelFCPUFDestPer.Text = "(%)"
        '
        'LabelMVAST
        '
        Me.LabelMVAST.AutoSize = True
        Me.LabelMVAST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMVAST.Location = New System.Drawing.Point(339, 164)
        Me.LabelMVAST.Name = "LabelMVAST"
        Me.LabelMVAST.Size = New System.Drawing.Size(68, 15)
        Me.LabelMVAST.TabIndex = 25
        Me.LabelMVAST.Text = "MVA ST (%)"
        '
        'LabelCOFINSPer
        '
        Me.LabelCOFINSPer.AutoSize = True
        Me.LabelCOFINSPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCOFINSPer.Location = New System.Drawing.Point(241, 273)
        Me.LabelCOFINSPer.Name = "LabelCOFINSPer"
        Me.LabelCOFINSPer.Size = New System.Drawing.Size(26, 15)
        Me.LabelCOFINSPer.TabIndex = 42
        Me.LabelCOFINSPer.Text = "(%)"
        '
        'LabelCOFINSCST
        '
        Me.LabelCOFINSCST.AutoSize = True
        Me.LabelCOFINSCST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCOFINSCST.Location = New System.Drawing.Point(86, 273)
        Me.LabelCOFINSCST.Name = "LabelCOFINSCST"
        Me.LabelCOFINSCST.Size = New System.Drawing.Size(31, 15)
        Me.LabelCOFINSCST.TabIndex = 39
        Me.LabelCOFINSCST.Text = "CST"
        '
        'LabelCOFINS
        '
        Me.LabelCOFINS.AutoSize = True
        Me.LabelCOFINS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCOFINS.Location = New System.Drawing.Point(11, 273)
        Me.LabelCOFINS.Name = "LabelCOFINS"
        Me.LabelCOFINS.Size = New System.Drawing.Size(52, 15)
        Me.LabelCOFINS.TabIndex = 38
        Me.LabelCOFINS.Text = "COFINS"
        '
        'LabelPISPer
        '
        Me.LabelPISPer.AutoSize = True
        Me.LabelPISPer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPISPer.Location = New System.Drawing.Point(241, 246)
        Me.LabelPISPer.Name = "LabelPISPer"
        Me.LabelPISPer.Size = New System.Drawing.Size(26, 15)
        Me.LabelPISPer.TabIndex = 37
        Me.LabelPISPer.Text = "(%)"
        '
        'LabelPISCST
        '
        Me.LabelPISCST.AutoSize = True
        Me.LabelPISCST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPISCST.Location = New System.Drawing.Point(86, 246)
        Me.LabelPISCST.Name = "LabelPISCST"
        Me.LabelPISCST.Size = New System.Drawing.Size(31, 15)
        Me.LabelPISCST.TabIndex = 34
        Me.LabelPISCST.Text = "CST"
        '
        'LabelBCICMSST
        '
        Me.LabelBCICMSST.AutoSize = True
        Me.LabelBCICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBCICMSST.Location = New System.Drawing.Point(339, 192)
        Me.LabelBCICMSST.Name = "LabelBCICMSST"
        Me.LabelBCICMSST.Size = New System.Drawing.Size(92, 15)
        Me.LabelBCICMSST.TabIndex = 27
        Me.LabelBCICMSST.Text = "BC ICMS ST ($)"
        '
        'LabelLabelRedBCICMSST
        '
        Me.LabelLabelRedBCICMSST.AutoSize = True
        Me.LabelLabelRedBCICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLabelRedBCICMSST.Location = New System.Drawing.Point(339, 137)
        Me.LabelLabelRedBCICMSST.Name = "LabelLabelRedBCICMSST"
        Me.LabelLabelRedBCICMSST.Size = New System.Drawing.Size(122, 15)
        Me.LabelLabelRedBCICMSST.TabIndex = 23
        Me.LabelLabelRedBCICMSST.Text = "Red BC ICMS ST (%)"
        '
        'LabelRedBCICMS
        '
        Me.LabelRedBCICMS.AutoSize = True
        Me.LabelRedBCICMS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRedBCICMS.Location = New System.Drawing.Point(11, 137)
        Me.LabelRedBCICMS.Name = "LabelRedBCICMS"
        Me.LabelRedBCICMS.Size = New System.Drawing.Size(104, 15)
        Me.LabelRedBCICMS.TabIndex = 13
        Me.LabelRedBCICMS.Text = "Red BC ICMS (%)"
        '
        'ComboBoxModBCICMSST
        '
        Me.ComboBoxModBCICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxModBCICMSST.FormattingEnabled = True
        Me.ComboBoxModBCICMSST.Location = New System.Drawing.Point(465, 79)
        Me.ComboBoxModBCICMSST.Name = "ComboBoxModBCICMSST"
        Me.ComboBoxModBCICMSST.Size = New System.Drawing.Size(190, 23)
        Me.ComboBoxModBCICMSST.TabIndex = 20
        '
        'LabelModBCICMSST
        '
        Me.LabelModBCICMSST.AutoSize = True
        Me.LabelModBCICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelModBCICMSST.Location = New System.Drawing.Point(339, 82)
        Me.LabelModBCICMSST.Name = "LabelModBCICMSST"
        Me.LabelModBCICMSST.Size = New System.Drawing.Size(100, 15)
        Me.LabelModBCICMSST.TabIndex = 19
        Me.LabelModBCICMSST.Text = "Mod BC ICMS ST"
        '
        'LabelSituacaoTributaria
        '
        Me.LabelSituacaoTributaria.AutoSize = True
        Me.LabelSituacaoTributaria.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSituacaoTributaria.Location = New System.Drawing.Point(11, 5)
        Me.LabelSituacaoTributaria.Name = "LabelSituacaoTributaria"
        Me.LabelSituacaoTributaria.Size = New System.Drawing.Size(110, 15)
        Me.LabelSituacaoTributaria.TabIndex = 0
        Me.LabelSituacaoTributaria.Text = "Situação Tributária"
        '
        'ComboBoxModBCICMS
        '
        Me.ComboBoxModBCICMS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxModBCICMS.FormattingEnabled = True
        Me.ComboBoxModBCICMS.Location = New System.Drawing.Point(123, 79)
        Me.ComboBoxModBCICMS.Name = "ComboBoxModBCICMS"
        Me.ComboBoxModBCICMS.Size = New System.Drawing.Size(190, 23)
        Me.ComboBoxModBCICMS.TabIndex = 10
        '
        'LabelICMSInter
        '
        Me.LabelICMSInter.AutoSize = True
        Me.LabelICMSInter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMSInter.Location = New System.Drawing.Point(242, 333)
        Me.LabelICMSInter.Name = "LabelICMSInter"
        Me.LabelICMSInter.Size = New System.Drawing.Size(85, 15)
        Me.LabelICMSInter.TabIndex = 55
        Me.LabelICMSInter.Text = "ICMS Inter (%)"
        '
        'LabelICMSUFRemet
        '
        Me.LabelICMSUFRemet.AutoSize = True
        Me.LabelICMSUFRemet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMSUFRemet.Location = New System.Drawing.Point(12, 361)
        Me.LabelICMSUFRemet.Name = "LabelICMSUFRemet"
        Me.LabelICMSUFRemet.Size = New System.Drawing.Size(113, 15)
        Me.LabelICMSUFRemet.TabIndex = 59
        Me.LabelICMSUFRemet.Text = "ICMS UF Remet ($)"
        '
        'LabelICMSInterPart
        '
        Me.LabelICMSInterPart.AutoSize = True
        Me.LabelICMSInterPart.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMSInterPart.Location = New System.Drawing.Point(449, 333)
        Me.LabelICMSInterPart.Name = "LabelICMSInterPart"
        Me.LabelICMSInterPart.Size = New System.Drawing.Size(110, 15)
        Me.LabelICMSInterPart.TabIndex = 57
        Me.LabelICMSInterPart.Text = "ICMS Inter Part (%)"
        '
        'LabelFCPUFDest
        '
        Me.LabelFCPUFDest.AutoSize = True
        Me.LabelFCPUFDest.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFCPUFDest.Location = New System.Drawing.Point(11, 306)
        Me.LabelFCPUFDest.Name = "LabelFCPUFDest"
        Me.LabelFCPUFDest.Size = New System.Drawing.Size(79, 15)
        Me.LabelFCPUFDest.TabIndex = 43
        Me.LabelFCPUFDest.Text = "FCP UF Dest"
        '
        'LabelPIS
        '
        Me.LabelPIS.AutoSize = True
        Me.LabelPIS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPIS.Location = New System.Drawing.Point(11, 246)
        Me.LabelPIS.Name = "LabelPIS"
        Me.LabelPIS.Size = New System.Drawing.Size(26, 15)
        Me.LabelPIS.TabIndex = 33
        Me.LabelPIS.Text = "PIS"
        '
        'LabelBCUFDest
        '
        Me.LabelBCUFDest.AutoSize = True
        Me.LabelBCUFDest.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBCUFDest.Location = New System.Drawing.Point(12, 333)
        Me.LabelBCUFDest.Name = "LabelBCUFDest"
        Me.LabelBCUFDest.Size = New System.Drawing.Size(90, 15)
        Me.LabelBCUFDest.TabIndex = 53
        Me.LabelBCUFDest.Text = "BC UF Dest ($)"
        '
        'LabelModBCICMS
        '
        Me.LabelModBCICMS.AutoSize = True
        Me.LabelModBCICMS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelModBCICMS.Location = New System.Drawing.Point(11, 82)
        Me.LabelModBCICMS.Name = "LabelModBCICMS"
        Me.LabelModBCICMS.Size = New System.Drawing.Size(82, 15)
        Me.LabelModBCICMS.TabIndex = 9
        Me.LabelModBCICMS.Text = "Mod BC ICMS"
        '
        'LabelOrigem
        '
        Me.LabelOrigem.AutoSize = True
        Me.LabelOrigem.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOrigem.Location = New System.Drawing.Point(11, 55)
        Me.LabelOrigem.Name = "LabelOrigem"
        Me.LabelOrigem.Size = New System.Drawing.Size(48, 15)
        Me.LabelOrigem.TabIndex = 2
        Me.LabelOrigem.Text = "Origem"
        '
        'LabelICMSST
        '
        Me.LabelICMSST.AutoSize = True
        Me.LabelICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMSST.Location = New System.Drawing.Point(339, 111)
        Me.LabelICMSST.Name = "LabelICMSST"
        Me.LabelICMSST.Size = New System.Drawing.Size(76, 15)
        Me.LabelICMSST.TabIndex = 21
        Me.LabelICMSST.Text = "ICMS ST (%)"
        '
        'LabelICMS
        '
        Me.LabelICMS.AutoSize = True
        Me.LabelICMS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelICMS.Location = New System.Drawing.Point(11, 111)
        Me.LabelICMS.Name = "LabelICMS"
        Me.LabelICMS.Size = New System.Drawing.Size(58, 15)
        Me.LabelICMS.TabIndex = 11
        Me.LabelICMS.Text = "ICMS (%)"
        '
        'TabPageProduto
        '
        Me.TabPageProduto.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageProduto.Controls.Add(Me.CheckBoxIncluirBC)
        Me.TabPageProduto.Controls.Add(Me.TextBoxOutrasDespesas)
        Me.TabPageProduto.Controls.Add(Me.TextBoxDesconto)
        Me.TabPageProduto.Controls.Add(Me.TextBoxValorUnitario)
        Me.TabPageProduto.Controls.Add(Me.TextBoxUnidade)
        Me.TabPageProduto.Controls.Add(Me.TextBoxNCM)
        Me.TabPageProduto.Controls.Add(Me.TextBoxCFOP)
        Me.TabPageProduto.Controls.Add(Me.TextBoxCEST)
        Me.TabPageProduto.Controls.Add(Me.TextBoxEAN)
        Me.TabPageProduto.Controls.Add(Me.TextBoxxProd)
        Me.TabPageProduto.Controls.Add(Me.TextBoxQuantidade)
        Me.TabPageProduto.Controls.Add(Me.TextBoxcProd)
        Me.TabPageProduto.Controls.Add(Me.LabelOutrasDespesas)
        Me.TabPageProduto.Controls.Add(Me.GroupBoxLote)
        Me.TabPageProduto.Controls.Add(Me.LabelDesconto)
        Me.TabPageProduto.Controls.Add(Me.LabelValorUnitario)
        Me.TabPageProduto.Controls.Add(Me.LabelUnidade)
        Me.TabPageProduto.Controls.Add(Me.LabelNCM)
        Me.TabPageProduto.Controls.Add(Me.LabelCFOP)
        Me.TabPageProduto.Controls.Add(Me.LabelCEST)
        Me.TabPageProduto.Controls.Add(Me.LabelEAN)
        Me.TabPageProduto.Controls.Add(Me.LabelDescricao)
        Me.TabPageProduto.Controls.Add(Me.LabelQuantidade)
        Me.TabPageProduto.Controls.Add(Me.LabelCodigo)
        Me.TabPageProduto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageProduto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPageProduto.Location = New System.Drawing.Point(4, 24)
        Me.TabPageProduto.Name = "TabPageProduto"
        Me.TabPageProduto.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageProduto.Size = New System.Drawing.Size(666, 421)
        Me.TabPageProduto.TabIndex = 0
        Me.TabPageProduto.Text = "Produto"
        '
        'CheckBoxIncluirBC
        '
        Me.CheckBoxIncluirBC.AutoSize = True
        Me.CheckBoxIncluirBC.Location = New System.Drawing.Point(458, 135)
        Me.CheckBoxIncluirBC.Name = "CheckBoxIncluirBC"
        Me.CheckBoxIncluirBC.Size = New System.Drawing.Size(104, 19)
        Me.CheckBoxIncluirBC.TabIndex = 22
        Me.CheckBoxIncluirBC.Text = "(Incluir na BC)"
        Me.CheckBoxIncluirBC.UseVisualStyleBackColor = True
        '
        'TextBoxOutrasDespesas
        '
        Me.TextBoxOutrasDespesas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxOutrasDespesas.Location = New System.Drawing.Point(356, 133)
        Me.TextBoxOutrasDespesas.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxOutrasDespesas.Name = "TextBoxOutrasDespesas"
        Me.TextBoxOutrasDespesas.Size = New System.Drawing.Size(96, 21)
        Me.TextBoxOutrasDespesas.TabIndex = 21
        '
        'TextBoxDesconto
        '
        Me.TextBoxDesconto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxDesconto.Location = New System.Drawing.Point(254, 133)
        Me.TextBoxDesconto.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxDesconto.Name = "TextBoxDesconto"
        Me.TextBoxDesconto.Size = New System.Drawing.Size(96, 21)
        Me.TextBoxDesconto.TabIndex = 19
        '
        'TextBoxValorUnitario
        '
        Me.TextBoxValorUnitario.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxValorUnitario.Location = New System.Drawing.Point(152, 133)
        Me.TextBoxValorUnitario.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxValorUnitario.Name = "TextBoxValorUnitario"
        Me.TextBoxValorUnitario.Size = New System.Drawing.Size(96, 21)
        Me.TextBoxValorUnitario.TabIndex = 17
        '
        'TextBoxUnidade
        '
        Me.TextBoxUnidade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxUnidade.Location = New System.Drawing.Point(12, 133)
        Me.TextBoxUnidade.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxUnidade.Name = "TextBoxUnidade"
        Me.TextBoxUnidade.Size = New System.Drawing.Size(46, 21)
        Me.TextBoxUnidade.TabIndex = 13
        '
        'TextBoxNCM
        '
        Me.TextBoxNCM.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxNCM.Location = New System.Drawing.Point(238, 82)
        Me.TextBoxNCM.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxNCM.Name = "TextBoxNCM"
        Me.TextBoxNCM.Size = New System.Drawing.Size(70, 21)
        Me.TextBoxNCM.TabIndex = 7
        '
        'TextBoxCFOP
        '
        Me.TextBoxCFOP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCFOP.Location = New System.Drawing.Point(388, 82)
        Me.TextBoxCFOP.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxCFOP.Name = "TextBoxCFOP"
        Me.TextBoxCFOP.Size = New System.Drawing.Size(264, 21)
        Me.TextBoxCFOP.TabIndex = 11
        '
        'TextBoxCEST
        '
        Me.TextBoxCEST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCEST.Location = New System.Drawing.Point(314, 82)
        Me.TextBoxCEST.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxCEST.Name = "TextBoxCEST"
        Me.TextBoxCEST.Size = New System.Drawing.Size(68, 21)
        Me.TextBoxCEST.TabIndex = 9
        '
        'TextBoxEAN
        '
        Me.TextBoxEAN.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxEAN.Location = New System.Drawing.Point(125, 82)
        Me.TextBoxEAN.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxEAN.Name = "TextBoxEAN"
        Me.TextBoxEAN.Size = New System.Drawing.Size(107, 21)
        Me.TextBoxEAN.TabIndex = 5
        '
        'TextBoxxProd
        '
        Me.TextBoxxProd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxxProd.Location = New System.Drawing.Point(12, 28)
        Me.TextBoxxProd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxxProd.Name = "TextBoxxProd"
        Me.TextBoxxProd.Size = New System.Drawing.Size(640, 21)
        Me.TextBoxxProd.TabIndex = 1
        '
        'TextBoxQuantidade
        '
        Me.TextBoxQuantidade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxQuantidade.Location = New System.Drawing.Point(64, 133)
        Me.TextBoxQuantidade.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxQuantidade.Name = "TextBoxQuantidade"
        Me.TextBoxQuantidade.Size = New System.Drawing.Size(82, 21)
        Me.TextBoxQuantidade.TabIndex = 15
        '
        'TextBoxcProd
        '
        Me.TextBoxcProd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxcProd.Location = New System.Drawing.Point(12, 82)
        Me.TextBoxcProd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxcProd.Name = "TextBoxcProd"
        Me.TextBoxcProd.Size = New System.Drawing.Size(107, 21)
        Me.TextBoxcProd.TabIndex = 3
        '
        'LabelOutrasDespesas
        '
        Me.LabelOutrasDespesas.AutoSize = True
        Me.LabelOutrasDespesas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOutrasDespesas.Location = New System.Drawing.Point(353, 112)
        Me.LabelOutrasDespesas.Name = "LabelOutrasDespesas"
        Me.LabelOutrasDespesas.Size = New System.Drawing.Size(105, 15)
        Me.LabelOutrasDespesas.TabIndex = 20
        Me.LabelOutrasDespesas.Text = "Outras Despesas"
        '
        'GroupBoxLote
        '
        Me.GroupBoxLote.Controls.Add(Me.LabelDtValidade)
        Me.GroupBoxLote.Controls.Add(Me.LabelDtFabricacao)
        Me.GroupBoxLote.Controls.Add(Me.MaskedTextBoxLoteDtVal)
        Me.GroupBoxLote.Controls.Add(Me.MaskedTextBoxLoteDtFab)
        Me.GroupBoxLote.Controls.Add(Me.TextBoxLoteQuantidade)
        Me.GroupBoxLote.Controls.Add(Me.LabelLoteQuantidade)
        Me.GroupBoxLote.Controls.Add(Me.LabelLoteNumero)
        Me.GroupBoxLote.Controls.Add(Me.TextBoxLoteNumero)
        Me.GroupBoxLote.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxLote.Location = New System.Drawing.Point(12, 167)
        Me.GroupBoxLote.Name = "GroupBoxLote"
        Me.GroupBoxLote.Size = New System.Drawing.Size(640, 83)
        Me.GroupBoxLote.TabIndex = 23
        Me.GroupBoxLote.TabStop = False
        Me.GroupBoxLote.Text = " Lote "
        '
        'LabelDtValidade
        '
        Me.LabelDtValidade.AutoSize = True
        Me.LabelDtValidade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDtValidade.Location = New System.Drawing.Point(295, 16)
        Me.LabelDtValidade.Name = "LabelDtValidade"
        Me.LabelDtValidade.Size = New System.Drawing.Size(69, 15)
        Me.LabelDtValidade.TabIndex = 6
        Me.LabelDtValidade.Text = "Dt Validade"
        '
        'LabelDtFabricacao
        '
        Me.LabelDtFabricacao.AutoSize = True
        Me.LabelDtFabricacao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDtFabricacao.Location = New System.Drawing.Point(212, 16)
        Me.LabelDtFabricacao.Name = "LabelDtFabricacao"
        Me.LabelDtFabricacao.Size = New System.Drawing.Size(83, 15)
        Me.LabelDtFabricacao.TabIndex = 4
        Me.LabelDtFabricacao.Text = "Dt Fabricação"
        '
        'MaskedTextBoxLoteDtVal
        '
        Me.MaskedTextBoxLoteDtVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaskedTextBoxLoteDtVal.Location = New System.Drawing.Point(298, 37)
        Me.MaskedTextBoxLoteDtVal.Mask = "00/00/0000"
        Me.MaskedTextBoxLoteDtVal.Name = "MaskedTextBoxLoteDtVal"
        Me.MaskedTextBoxLoteDtVal.Size = New System.Drawing.Size(77, 21)
        Me.MaskedTextBoxLoteDtVal.TabIndex = 7
        Me.MaskedTextBoxLoteDtVal.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxLoteDtFab
        '
        Me.MaskedTextBoxLoteDtFab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaskedTextBoxLoteDtFab.Location = New System.Drawing.Point(215, 37)
        Me.MaskedTextBoxLoteDtFab.Mask = "00/00/0000"
        Me.MaskedTextBoxLoteDtFab.Name = "MaskedTextBoxLoteDtFab"
        Me.MaskedTextBoxLoteDtFab.Size = New System.Drawing.Size(77, 21)
        Me.MaskedTextBoxLoteDtFab.TabIndex = 5
        Me.MaskedTextBoxLoteDtFab.ValidatingType = GetType(Date)
        '
        'TextBoxLoteQuantidade
        '
        Me.TextBoxLoteQuantidade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxLoteQuantidade.Location = New System.Drawing.Point(125, 37)
        Me.TextBoxLoteQuantidade.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxLoteQuantidade.Name = "TextBoxLoteQuantidade"
        Me.TextBoxLoteQuantidade.Size = New System.Drawing.Size(82, 21)
        Me.TextBoxLoteQuantidade.TabIndex = 3
        '
        'LabelLoteQuantidade
        '
        Me.LabelLoteQuantidade.AutoSize = True
        Me.LabelLoteQuantidade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLoteQuantidade.Location = New System.Drawing.Point(122, 16)
        Me.LabelLoteQuantidade.Name = "LabelLoteQuantidade"
        Me.LabelLoteQuantidade.Size = New System.Drawing.Size(71, 15)
        Me.LabelLoteQuantidade.TabIndex = 2
        Me.LabelLoteQuantidade.Text = "Quantidade"
        '
        'LabelLoteNumero
        '
        Me.LabelLoteNumero.AutoSize = True
        Me.LabelLoteNumero.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLoteNumero.Location = New System.Drawing.Point(20, 20)
        Me.LabelLoteNumero.Name = "LabelLoteNumero"
        Me.LabelLoteNumero.Size = New System.Drawing.Size(27, 15)
        Me.LabelLoteNumero.TabIndex = 0
        Me.LabelLoteNumero.Text = "Nro"
        '
        'TextBoxLoteNumero
        '
        Me.TextBoxLoteNumero.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxLoteNumero.Location = New System.Drawing.Point(23, 37)
        Me.TextBoxLoteNumero.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxLoteNumero.Name = "TextBoxLoteNumero"
        Me.TextBoxLoteNumero.Size = New System.Drawing.Size(96, 21)
        Me.TextBoxLoteNumero.TabIndex = 1
        '
        'LabelDesconto
        '
        Me.LabelDesconto.AutoSize = True
        Me.LabelDesconto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDesconto.Location = New System.Drawing.Point(251, 112)
        Me.LabelDesconto.Name = "LabelDesconto"
        Me.LabelDesconto.Size = New System.Drawing.Size(78, 15)
        Me.LabelDesconto.TabIndex = 18
        Me.LabelDesconto.Text = "Desconto ($)"
        '
        'LabelValorUnitario
        '
        Me.LabelValorUnitario.AutoSize = True
        Me.LabelValorUnitario.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelValorUnitario.Location = New System.Drawing.Point(149, 112)
        Me.LabelValorUnitario.Name = "LabelValorUnitario"
        Me.LabelValorUnitario.Size = New System.Drawing.Size(80, 15)
        Me.LabelValorUnitario.TabIndex = 16
        Me.LabelValorUnitario.Text = "Valor Unitário"
        '
        'LabelUnidade
        '
        Me.LabelUnidade.AutoSize = True
        Me.LabelUnidade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnidade.Location = New System.Drawing.Point(9, 112)
        Me.LabelUnidade.Name = "LabelUnidade"
        Me.LabelUnidade.Size = New System.Drawing.Size(54, 15)
        Me.LabelUnidade.TabIndex = 12
        Me.LabelUnidade.Text = "Unidade"
        '
        'LabelNCM
        '
        Me.LabelNCM.AutoSize = True
        Me.LabelNCM.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNCM.Location = New System.Drawing.Point(235, 61)
        Me.LabelNCM.Name = "LabelNCM"
        Me.LabelNCM.Size = New System.Drawing.Size(34, 15)
        Me.LabelNCM.TabIndex = 6
        Me.LabelNCM.Text = "NCM"
        '
        'LabelCFOP
        '
        Me.LabelCFOP.AutoSize = True
        Me.LabelCFOP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCFOP.Location = New System.Drawing.Point(385, 61)
        Me.LabelCFOP.Name = "LabelCFOP"
        Me.LabelCFOP.Size = New System.Drawing.Size(40, 15)
        Me.LabelCFOP.TabIndex = 10
        Me.LabelCFOP.Text = "CFOP"
        '
        'LabelCEST
        '
        Me.LabelCEST.AutoSize = True
        Me.LabelCEST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCEST.Location = New System.Drawing.Point(311, 61)
        Me.LabelCEST.Name = "LabelCEST"
        Me.LabelCEST.Size = New System.Drawing.Size(39, 15)
        Me.LabelCEST.TabIndex = 8
        Me.LabelCEST.Text = "CEST"
        '
        'LabelEAN
        '
        Me.LabelEAN.AutoSize = True
        Me.LabelEAN.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEAN.Location = New System.Drawing.Point(122, 61)
        Me.LabelEAN.Name = "LabelEAN"
        Me.LabelEAN.Size = New System.Drawing.Size(31, 15)
        Me.LabelEAN.TabIndex = 4
        Me.LabelEAN.Text = "EAN"
        '
        'LabelDescricao
        '
        Me.LabelDescricao.AutoSize = True
        Me.LabelDescricao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDescricao.Location = New System.Drawing.Point(9, 7)
        Me.LabelDescricao.Name = "LabelDescricao"
        Me.LabelDescricao.Size = New System.Drawing.Size(63, 15)
        Me.LabelDescricao.TabIndex = 0
        Me.LabelDescricao.Text = "Descrição"
        '
        'LabelQuantidade
        '
        Me.LabelQuantidade.AutoSize = True
        Me.LabelQuantidade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelQuantidade.Location = New System.Drawing.Point(61, 112)
        Me.LabelQuantidade.Name = "LabelQuantidade"
        Me.LabelQuantidade.Size = New System.Drawing.Size(71, 15)
        Me.LabelQuantidade.TabIndex = 14
        Me.LabelQuantidade.Text = "Quantidade"
        '
        'LabelCodigo
        '
        Me.LabelCodigo.AutoSize = True
        Me.LabelCodigo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCodigo.Location = New System.Drawing.Point(9, 61)
        Me.LabelCodigo.Name = "LabelCodigo"
        Me.LabelCodigo.Size = New System.Drawing.Size(47, 15)
        Me.LabelCodigo.TabIndex = 2
        Me.LabelCodigo.Text = "Código"
        '
        'TabControlProduto
        '
        Me.TabControlProduto.Controls.Add(Me.TabPageProduto)
        Me.TabControlProduto.Controls.Add(Me.TabPageTributos)
        Me.TabControlProduto.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TabControlProduto.Location = New System.Drawing.Point(12, 12)
        Me.TabControlProduto.Name = "TabControlProduto"
        Me.TabControlProduto.SelectedIndex = 0
        Me.TabControlProduto.Size = New System.Drawing.Size(674, 449)
        Me.TabControlProduto.TabIndex = 0
        '
        'TextBoxvICMSST
        '
        Me.TextBoxvICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxvICMSST.Location = New System.Drawing.Point(581, 215)
        Me.TextBoxvICMSST.MaxLength = 200
        Me.TextBoxvICMSST.Name = "TextBoxvICMSST"
        Me.TextBoxvICMSST.Size = New System.Drawing.Size(74, 21)
        Me.TextBoxvICMSST.TabIndex = 30
        '
        'LabelvICMSST
        '
        Me.LabelvICMSST.AutoSize = True
        Me.LabelvICMSST.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelvICMSST.Location = New System.Drawing.Point(339, 218)
        Me.LabelvICMSST.Name = "LabelvICMSST"
        Me.LabelvICMSST.Size = New System.Drawing.Size(77, 15)
        Me.LabelvICMSST.TabIndex = 29
        Me.LabelvICMSST.Text = "vICMS ST ($)"
        '
        'FormNAProdutos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 511)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonF12)
        Me.Controls.Add(Me.TabControlProduto)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.ButtonF9)
        Me.Controls.Add(Me.lblMiddleLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormNAProdutos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Produtos"
        Me.TabPageTributos.ResumeLayout(False)
        Me.TabPageTributos.PerformLayout()
        Me.TabPageProduto.ResumeLayout(False)
        Me.TabPageProduto.PerformLayout()
        Me.GroupBoxLote.ResumeLayout(False)
        Me.GroupBoxLote.PerformLayout()
        Me.TabControlProduto.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
