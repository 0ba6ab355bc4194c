Partial Class FormNotasAvulsas
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNotasAvulsas))
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLine = New System.Windows.Forms.Label()
        Me.ButtonF9 = New System.Windows.Forms.Button()
        Me.TabControlDadosNFe = New System.Windows.Forms.TabControl()
        Me.TabPageDadosNFe = New System.Windows.Forms.TabPage()
        Me.TabControlNFe = New System.Windows.Forms.TabControl()
        Me.TabPageNFe = New System.Windows.Forms.TabPage()
        Me.TextBoxDescontoNFe = New System.Windows.Forms.TextBox()
        Me.LabelDescontoNFe = New System.Windows.Forms.Label()
        Me.LabelinfAdFisco = New System.Windows.Forms.Label()
        Me.RichTextBoxinfAdFisco = New System.Windows.Forms.RichTextBox()
        Me.ButtonXML = New System.Windows.Forms.Button()
        Me.TextBoxSerie = New System.Windows.Forms.TextBox()
        Me.ComboBoxFinalidadeEmissao = New System.Windows.Forms.ComboBox()
        Me.LabelFinalidadeEmissao = New System.Windows.Forms.Label()
        Me.ComboBoxTipoDocumento = New System.Windows.Forms.ComboBox()
        Me.LabelTipoDocumento = New System.Windows.Forms.Label()
        Me.TextBoxNatureza = New System.Windows.Forms.TextBox()
        Me.LabelNatureza = New System.Windows.Forms.Label()
        Me.LabelSerie = New System.Windows.Forms.Label()
        Me.TabPageNFeReferenciada = New System.Windows.Forms.TabPage()
        Me.ButtonIncluirNFeRef = New System.Windows.Forms.Button()
        Me.ListViewNFeReferenciada = New System.Windows.Forms.ListView()
        Me.TabPageCuponsVinculados = New System.Windows.Forms.TabPage()
        Me.DataGridViewCV = New System.Windows.Forms.DataGridView()
        Me.TabPageDestinatario = New System.Windows.Forms.TabPage()
        Me.TextBoxSUFRAMA = New System.Windows.Forms.TextBox()
        Me.LabelSUFRAMA = New System.Windows.Forms.Label()
        Me.ComboBoxUF = New System.Windows.Forms.ComboBox()
        Me.LabelUF = New System.Windows.Forms.Label()
        Me.TextBoxMunicipio = New System.Windows.Forms.TextBox()
        Me.LabelMunicipio = New System.Windows.Forms.Label()
        Me.TextBoxBairro = New System.Windows.Forms.TextBox()
        Me.LabelBairro = New System.Windows.Forms.Label()
        Me.TextBoxCEP = New System.Windows.Forms.TextBox()
        Me.LabelCEP = New System.Windows.Forms.Label()
        Me.TextBoxComplemento = New System.Windows.Forms.TextBox()
        Me.LabelComplemento = New System.Windows.Forms.Label()
        Me.TextBoxNumero = New System.Windows.Forms.TextBox()
        Me.LabelNumero = New System.Windows.Forms.Label()
        Me.TextBoxLogradouro = New System.Windows.Forms.TextBox()
        Me.LabelLogradouro = New System.Windows.Forms.Label()
        Me.TextBoxFone = New System.Windows.Forms.TextBox()
        Me.LabelFone = New System.Windows.Forms.Label()
        Me.TextBoxEMail = New System.Windows.Forms.TextBox()
        Me.LabelEMail = New System.Windows.Forms.Label()
        Me.TextBoxCodigo = New System.Windows.Forms.TextBox()
        Me.LabelCodigo = New System.Windows.Forms.Label()
        Me.TextBoxIE = New System.Windows.Forms.TextBox()
        Me.LabelIE = New System.Windows.Forms.Label()
        Me.RadioButtonFornecedor = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCliente = New System.Windows.Forms.RadioButton()
        Me.TextBoxDocumento = New System.Windows.Forms.TextBox()
        Me.TextBoxDestinatario = New System.Windows.Forms.TextBox()
        Me.LabelDocumento = New System.Windows.Forms.Label()
        Me.TabPageProdutos = New System.Windows.Forms.TabPage()
        Me.ButtonProduto = New System.Windows.Forms.Button()
        Me.ListViewProdutos = New System.Windows.Forms.ListView()
        Me.ImageListBlocoX = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonF12 = New System.Windows.Forms.Button()
        Me.CheckBoxAlteraEstoque = New System.Windows.Forms.CheckBox()
        Me.TabControlDadosNFe.SuspendLayout()
        Me.TabPageDadosNFe.SuspendLayout()
        Me.TabControlNFe.SuspendLayout()
        Me.TabPageNFe.SuspendLayout()
        Me.TabPageNFeReferenciada.SuspendLayout()
        Me.TabPageCuponsVinculados.SuspendLayout()
        CType(Me.DataGridViewCV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDestinatario.SuspendLayout()
        Me.TabPageProdutos.SuspendLayout()
        Me.SuspendLayout()
        'lblBottomLine
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(6, 501)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(688, 2)
        Me.lblBottomLine.TabIndex = 8
        'lblTopLine
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(6, 4)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(688, 2)
        Me.lblTopLine.TabIndex = 0
        'lblLeftLine
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(4, 4)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 497)
        Me.lblLeftLine.TabIndex = 1
        'lblRightLine
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(692, 5)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 497)
        Me.lblRightLine.TabIndex = 2
        'lblMiddleLine
        Me.lblMiddleLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLine.Location = New System.Drawing.Point(6, 464)
        Me.lblMiddleLine.Name = "lblMiddleLine"
        Me.lblMiddleLine.Size = New System.Drawing.Size(688, 2)
        Me.lblMiddleLine.TabIndex = 4
        'ButtonF9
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
        'TabControlDadosNFe
        Me.TabControlDadosNFe.Controls.Add(Me.TabPageDadosNFe)
        Me.TabControlDadosNFe.Controls.Add(Me.TabPageDestinatario)
        Me.TabControlDadosNFe.Controls.Add(Me.TabPageProdutos)
        Me.TabControlDadosNFe.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlDadosNFe.Location = New System.Drawing.Point(12, 12)
        Me.TabControlDadosNFe.Name = "TabControlDadosNFe"
        Me.TabControlDadosNFe.SelectedIndex = 0
        Me.TabControlDadosNFe.Size = New System.Drawing.Size(674, 449)
        Me.TabControlDadosNFe.TabIndex = 3
        'TabPageDadosNFe
        Me.TabPageDadosNFe.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageDadosNFe.Controls.Add(Me.TabControlNFe)
        Me.TabPageDadosNFe.Font = New System.Drawing.Font("Bahnschrift", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageDadosNFe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPageDadosNFe.Location = New System.Drawing.Point(4, 24)
        Me.TabPageDadosNFe.Name = "TabPageDadosNFe"
        Me.TabPageDadosNFe.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageDadosNFe.Size = New System.Drawing.Size(666, 421)
        Me.TabPageDadosNFe.TabIndex = 0
        Me.TabPageDadosNFe.Text = "Dados da NF-e"
        'TabControlNFe
        Me.TabControlNFe.Controls.Add(Me.TabPageNFe)
        Me.TabControlNFe.Controls.Add(Me.TabPageNFeReferenciada)
        Me.TabControlNFe.Controls.Add(Me.TabPageCuponsVinculados)
        Me.TabControlNFe.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlNFe.Location = New System.Drawing.Point(6, 6)
        Me.TabControlNFe.Name = "TabControlNFe"
        Me.TabControlNFe.SelectedIndex = 0
        Me.TabControlNFe.Size = New System.Drawing.Size(654, 408)
        Me.TabControlNFe.TabIndex = 0
        'TabPageNFe
        Me.TabPageNFe.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageNFe.Controls.Add(Me.TextBoxDescontoNFe)
        Me.TabPageNFe.Controls.Add(Me.LabelDescontoNFe)
        Me.TabPageNFe.Controls.Add(Me.LabelinfAdFisco)
        Me.TabPageNFe.Controls.Add(Me.RichTextBoxinfAdFisco)
        Me.TabPageNFe.Controls.Add(Me.ButtonXML)
        Me.TabPageNFe.Controls.Add(Me.TextBoxSerie)
        Me.TabPageNFe.Controls.Add(Me.ComboBoxFinalidadeEmissao)
        Me.TabPageNFe.Controls.Add(Me.LabelFinalidadeEmissao)
        Me.TabPageNFe.Controls.Add(Me.ComboBoxTipoDocumento)
        Me.TabPageNFe.Controls.Add(Me.LabelTipoDocumento)
        Me.TabPageNFe.Controls.Add(Me.TextBoxNatureza)
        Me.TabPageNFe.Controls.Add(Me.LabelNatureza)
        Me.TabPageNFe.Controls.Add(Me.LabelSerie)
        Me.TabPageNFe.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageNFe.Location = New System.Drawing.Point(4, 24)
        Me.TabPageNFe.Name = "TabPageNFe"
        Me.TabPageNFe.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageNFe.Size = New System.Drawing.Size(646, 380)
        Me.TabPageNFe.TabIndex = 1
        Me.TabPageNFe.Text = "NFe"
        'TextBoxDescontoNFe
        Me.TextBoxDescontoNFe.Location = New System.Drawing.Point(448, 67)
        Me.TextBoxDescontoNFe.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxDescontoNFe.Name = "TextBoxDescontoNFe"
        Me.TextBoxDescontoNFe.Size = New System.Drawing.Size(82, 21)
        Me.TextBoxDescontoNFe.TabIndex = 9
        'LabelDescontoNFe
        Me.LabelDescontoNFe.AutoSize = True
        Me.LabelDescontoNFe.Location = New System.Drawing.Point(445, 51)
        Me.LabelDescontoNFe.Name = "LabelDescontoNFe"
        Me.LabelDescontoNFe.Size = New System.Drawing.Size(103, 15)
        Me.LabelDescontoNFe.TabIndex = 8
        Me.LabelDescontoNFe.Text = "Desconto na NFe"
        'LabelinfAdFisco
        Me.LabelinfAdFisco.AutoSize = True
        Me.LabelinfAdFisco.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelinfAdFisco.Location = New System.Drawing.Point(3, 98)
        Me.LabelinfAdFisco.Name = "LabelinfAdFisco"
        Me.LabelinfAdFisco.Size = New System.Drawing.Size(56, 15)
        Me.LabelinfAdFisco.TabIndex = 10
        Me.LabelinfAdFisco.Text = "Inf. Fisco"
        'RichTextBoxinfAdFisco
        Me.RichTextBoxinfAdFisco.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBoxinfAdFisco.Location = New System.Drawing.Point(6, 115)
        Me.RichTextBoxinfAdFisco.Name = "RichTextBoxinfAdFisco"
        Me.RichTextBoxinfAdFisco.Size = New System.Drawing.Size(630, 202)
        Me.RichTextBoxinfAdFisco.TabIndex = 11
        Me.RichTextBoxinfAdFisco.Text = ""
        'ButtonXML
        Me.ButtonXML.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonXML.Location = New System.Drawing.Point(6, 337)
        Me.ButtonXML.Name = "ButtonXML"
        Me.ButtonXML.Size = New System.Drawing.Size(75, 38)
        Me.ButtonXML.TabIndex = 12
        Me.ButtonXML.Text = "Resgatar XML"
        Me.ButtonXML.UseVisualStyleBackColor = True
        'TextBoxSerie
        Me.TextBoxSerie.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSerie.Location = New System.Drawing.Point(6, 20)
        Me.TextBoxSerie.MaxLength = 200
        Me.TextBoxSerie.Name = "TextBoxSerie"
        Me.TextBoxSerie.Size = New System.Drawing.Size(48, 21)
        Me.TextBoxSerie.TabIndex = 1
        Me.TextBoxSerie.Text = "0"
        Me.TextBoxSerie.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'ComboBoxFinalidadeEmissao
        Me.ComboBoxFinalidadeEmissao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxFinalidadeEmissao.FormattingEnabled = True
        Me.ComboBoxFinalidadeEmissao.Location = New System.Drawing.Point(448, 20)
        Me.ComboBoxFinalidadeEmissao.Name = "ComboBoxFinalidadeEmissao"
        Me.ComboBoxFinalidadeEmissao.Size = New System.Drawing.Size(188, 23)
        Me.ComboBoxFinalidadeEmissao.TabIndex = 5
        'LabelFinalidadeEmissao
        Me.LabelFinalidadeEmissao.AutoSize = True
        Me.LabelFinalidadeEmissao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFinalidadeEmissao.Location = New System.Drawing.Point(445, 3)
        Me.LabelFinalidadeEmissao.Name = "LabelFinalidadeEmissao"
        Me.LabelFinalidadeEmissao.Size = New System.Drawing.Size(135, 15)
        Me.LabelFinalidadeEmissao.TabIndex = 4
        Me.LabelFinalidadeEmissao.Text = "Finalidade de Emissão"
        'ComboBoxTipoDocumento
        Me.ComboBoxTipoDocumento.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxTipoDocumento.FormattingEnabled = True
        Me.ComboBoxTipoDocumento.Location = New System.Drawing.Point(245, 20)
        Me.ComboBoxTipoDocumento.Name = "ComboBoxTipoDocumento"
        Me.ComboBoxTipoDocumento.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxTipoDocumento.TabIndex = 3
        'LabelTipoDocumento
        Me.LabelTipoDocumento.AutoSize = True
        Me.LabelTipoDocumento.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTipoDocumento.Location = New System.Drawing.Point(242, 3)
        Me.LabelTipoDocumento.Name = "LabelTipoDocumento"
        Me.LabelTipoDocumento.Size = New System.Drawing.Size(115, 15)
        Me.LabelTipoDocumento.TabIndex = 2
        Me.LabelTipoDocumento.Text = "Tipo do Documento"
        'TextBoxNatureza
        Me.TextBoxNatureza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxNatureza.Location = New System.Drawing.Point(6, 67)
        Me.TextBoxNatureza.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxNatureza.Name = "TextBoxNatureza"
        Me.TextBoxNatureza.Size = New System.Drawing.Size(429, 21)
        Me.TextBoxNatureza.TabIndex = 7
        'LabelNatureza
        Me.LabelNatureza.AutoSize = True
        Me.LabelNatureza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNatureza.Location = New System.Drawing.Point(6, 51)
        Me.LabelNatureza.Name = "LabelNatureza"
        Me.LabelNatureza.Size = New System.Drawing.Size(130, 15)
        Me.LabelNatureza.TabIndex = 6
        Me.LabelNatureza.Text = "Natureza da Operação"
        'LabelSerie
        Me.LabelSerie.AutoSize = True
        Me.LabelSerie.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSerie.Location = New System.Drawing.Point(6, 3)
        Me.LabelSerie.Name = "LabelSerie"
        Me.LabelSerie.Size = New System.Drawing.Size(36, 15)
        Me.LabelSerie.TabIndex = 0
        Me.LabelSerie.Text = "Série"
        'TabPageNFeReferenciada
        Me.TabPageNFeReferenciada.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageNFeReferenciada.Controls.Add(Me.ButtonIncluirNFeRef)
        Me.TabPageNFeReferenciada.Controls.Add(Me.ListViewNFeReferenciada)
        Me.TabPageNFeReferenciada.Location = New System.Drawing.Point(4, 24)
        Me.TabPageNFeReferenciada.Name = "TabPageNFeReferenciada"
        Me.TabPageNFeReferenciada.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageNFeReferenciada.Size = New System.Drawing.Size(646, 380)
        Me.TabPageNFeReferenciada.TabIndex = 2
        Me.TabPageNFeReferenciada.Text = "NF-e Referenciada"
        'ButtonIncluirNFeRef
        Me.ButtonIncluirNFeRef.Location = New System.Drawing.Point(124, 8)
        Me.ButtonIncluirNFeRef.Name = "ButtonIncluirNFeRef"
        Me.ButtonIncluirNFeRef.Size = New System.Drawing.Size(75, 23)
        Me.ButtonIncluirNFeRef.TabIndex = 0
        Me.ButtonIncluirNFeRef.Text = "&Incluir"
        Me.ButtonIncluirNFeRef.UseVisualStyleBackColor = True
        'ListViewNFeReferenciada
        Me.ListViewNFeReferenciada.Location = New System.Drawing.Point(124, 37)
        Me.ListViewNFeReferenciada.Name = "ListViewNFeReferenciada"
        Me.ListViewNFeReferenciada.Size = New System.Drawing.Size(398, 341)
        Me.ListViewNFeReferenciada.TabIndex = 1
        Me.ListViewNFeReferenciada.UseCompatibleStateImageBehavior = False
        'TabPageCuponsVinculados
        Me.TabPageCuponsVinculados.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageCuponsVinculados.Controls.Add(Me.DataGridViewCV)
        Me.TabPageCuponsVinculados.Location = New System.Drawing.Point(4, 24)
        Me.TabPageCuponsVinculados.Name = "TabPageCuponsVinculados"
        Me.TabPageCuponsVinculados.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCuponsVinculados.Size = New System.Drawing.Size(646, 380)
        Me.TabPageCuponsVinculados.TabIndex = 3
        Me.TabPageCuponsVinculados.Text = "Cupons Vinculados"
        'DataGridViewCV
        Me.DataGridViewCV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewCV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewCV.Location = New System.Drawing.Point(10, 8)
        Me.DataGridViewCV.Name = "DataGridViewCV"
        Me.DataGridViewCV.Size = New System.Drawing.Size(626, 363)
        Me.DataGridViewCV.TabIndex = 0
        'TabPageDestinatario
        Me.TabPageDestinatario.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxSUFRAMA)
        Me.TabPageDestinatario.Controls.Add(Me.LabelSUFRAMA)
        Me.TabPageDestinatario.Controls.Add(Me.ComboBoxUF)
        Me.TabPageDestinatario.Controls.Add(Me.LabelUF)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxMunicipio)
        Me.TabPageDestinatario.Controls.Add(Me.LabelMunicipio)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxBairro)
        Me.TabPageDestinatario.Controls.Add(Me.LabelBairro)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxCEP)
        Me.TabPageDestinatario.Controls.Add(Me.LabelCEP)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxComplemento)
        Me.TabPageDestinatario.Controls.Add(Me.LabelComplemento)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxNumero)
        Me.TabPageDestinatario.Controls.Add(Me.LabelNumero)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxLogradouro)
        Me.TabPageDestinatario.Controls.Add(Me.LabelLogradouro)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxFone)
        Me.TabPageDestinatario.Controls.Add(Me.LabelFone)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxEMail)
        Me.TabPageDestinatario.Controls.Add(Me.LabelEMail)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxCodigo)
        Me.TabPageDestinatario.Controls.Add(Me.LabelCodigo)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxIE)
        Me.TabPageDestinatario.Controls.Add(Me.LabelIE)
        Me.TabPageDestinatario.Controls.Add(Me.RadioButtonFornecedor)
        Me.TabPageDestinatario.Controls.Add(Me.RadioButtonCliente)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxDocumento)
        Me.TabPageDestinatario.Controls.Add(Me.TextBoxDestinatario)
        Me.TabPageDestinatario.Controls.Add(Me.LabelDocumento)
        Me.TabPageDestinatario.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageDestinatario.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPageDestinatario.Location = New System.Drawing.Point(4, 24)
        Me.TabPageDestinatario.Name = "TabPageDestinatario"
        Me.TabPageDestinatario.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageDestinatario.Size = New System.Drawing.Size(666, 421)
        Me.TabPageDestinatario.TabIndex = 1
        Me.TabPageDestinatario.Text = "Destinatário"
        'TextBoxSUFRAMA
        Me.TextBoxSUFRAMA.Location = New System.Drawing.Point(96, 225)
        Me.TextBoxSUFRAMA.MaxLength = 200
        Me.TextBoxSUFRAMA.Name = "TextBoxSUFRAMA"
        Me.TextBoxSUFRAMA.Size = New System.Drawing.Size(113, 21)
        Me.TextBoxSUFRAMA.TabIndex = 28
        'LabelSUFRAMA
        Me.LabelSUFRAMA.AutoSize = True
        Me.LabelSUFRAMA.Location = New System.Drawing.Point(9, 228)
        Me.LabelSUFRAMA.Name = "LabelSUFRAMA"
        Me.LabelSUFRAMA.Size = New System.Drawing.Size(63, 15)
        Me.LabelSUFRAMA.TabIndex = 27
        Me.LabelSUFRAMA.Text = "SUFRAMA"
        'ComboBoxUF
        Me.ComboBoxUF.FormattingEnabled = True
        Me.ComboBoxUF.Location = New System.Drawing.Point(541, 198)
        Me.ComboBoxUF.Name = "ComboBoxUF"
        Me.ComboBoxUF.Size = New System.Drawing.Size(113, 23)
        Me.ComboBoxUF.TabIndex = 26
        'LabelUF
        Me.LabelUF.AutoSize = True
        Me.LabelUF.Location = New System.Drawing.Point(494, 201)
        Me.LabelUF.Name = "LabelUF"
        Me.LabelUF.Size = New System.Drawing.Size(23, 15)
        Me.LabelUF.TabIndex = 25
        Me.LabelUF.Text = "UF"
        'TextBoxMunicipio
        Me.TextBoxMunicipio.Location = New System.Drawing.Point(96, 198)
        Me.TextBoxMunicipio.MaxLength = 200
        Me.TextBoxMunicipio.Name = "TextBoxMunicipio"
        Me.TextBoxMunicipio.Size = New System.Drawing.Size(391, 21)
        Me.TextBoxMunicipio.TabIndex = 24
        'LabelMunicipio
        Me.LabelMunicipio.AutoSize = True
        Me.LabelMunicipio.Location = New System.Drawing.Point(9, 201)
        Me.LabelMunicipio.Name = "LabelMunicipio"
        Me.LabelMunicipio.Size = New System.Drawing.Size(59, 15)
        Me.LabelMunicipio.TabIndex = 23
        Me.LabelMunicipio.Text = "Município"
        'TextBoxBairro
        Me.TextBoxBairro.Location = New System.Drawing.Point(96, 170)
        Me.TextBoxBairro.MaxLength = 200
        Me.TextBoxBairro.Name = "TextBoxBairro"
        Me.TextBoxBairro.Size = New System.Drawing.Size(391, 21)
        Me.TextBoxBairro.TabIndex = 20
        'LabelBairro
        Me.LabelBairro.AutoSize = True
        Me.LabelBairro.Location = New System.Drawing.Point(9, 173)
        Me.LabelBairro.Name = "LabelBairro"
        Me.LabelBairro.Size = New System.Drawing.Size(40, 15)
        Me.LabelBairro.TabIndex = 19
        Me.LabelBairro.Text = "Bairro"
        'TextBoxCEP
        Me.TextBoxCEP.Location = New System.Drawing.Point(541, 170)
        Me.TextBoxCEP.MaxLength = 200
        Me.TextBoxCEP.Name = "TextBoxCEP"
        Me.TextBoxCEP.Size = New System.Drawing.Size(113, 21)
        Me.TextBoxCEP.TabIndex = 22
        'LabelCEP
        Me.LabelCEP.AutoSize = True
        Me.LabelCEP.Location = New System.Drawing.Point(494, 173)
        Me.LabelCEP.Name = "LabelCEP"
        Me.LabelCEP.Size = New System.Drawing.Size(32, 15)
        Me.LabelCEP.TabIndex = 21
        Me.LabelCEP.Text = "CEP"
        'TextBoxComplemento
        Me.TextBoxComplemento.Location = New System.Drawing.Point(96, 142)
        Me.TextBoxComplemento.MaxLength = 200
        Me.TextBoxComplemento.Name = "TextBoxComplemento"
        Me.TextBoxComplemento.Size = New System.Drawing.Size(391, 21)
        Me.TextBoxComplemento.TabIndex = 18
        'LabelComplemento
        Me.LabelComplemento.AutoSize = True
        Me.LabelComplemento.Location = New System.Drawing.Point(9, 145)
        Me.LabelComplemento.Name = "LabelComplemento"
        Me.LabelComplemento.Size = New System.Drawing.Size(86, 15)
        Me.LabelComplemento.TabIndex = 17
        Me.LabelComplemento.Text = "Complemento"
        'TextBoxNumero
        Me.TextBoxNumero.Location = New System.Drawing.Point(541, 114)
        Me.TextBoxNumero.MaxLength = 200
        Me.TextBoxNumero.Name = "TextBoxNumero"
        Me.TextBoxNumero.Size = New System.Drawing.Size(113, 21)
        Me.TextBoxNumero.TabIndex = 16
        'LabelNumero
        Me.LabelNumero.AutoSize = True
        Me.LabelNumero.Location = New System.Drawing.Point(494, 117)
        Me.LabelNumero.Name = "LabelNumero"
        Me.LabelNumero.Size = New System.Drawing.Size(27, 15)
        Me.LabelNumero.TabIndex = 15
        Me.LabelNumero.Text = "Nro"
        'TextBoxLogradouro
        Me.TextBoxLogradouro.Location = New System.Drawing.Point(96, 114)
        Me.TextBoxLogradouro.MaxLength = 200
        Me.TextBoxLogradouro.Name = "TextBoxLogradouro"
        Me.TextBoxLogradouro.Size = New System.Drawing.Size(391, 21)
        Me.TextBoxLogradouro.TabIndex = 14
        'LabelLogradouro
        Me.LabelLogradouro.AutoSize = True
        Me.LabelLogradouro.Location = New System.Drawing.Point(9, 117)
        Me.LabelLogradouro.Name = "LabelLogradouro"
        Me.LabelLogradouro.Size = New System.Drawing.Size(71, 15)
        Me.LabelLogradouro.TabIndex = 13
        Me.LabelLogradouro.Text = "Logradouro"
        'TextBoxFone
        Me.TextBoxFone.Location = New System.Drawing.Point(541, 86)
        Me.TextBoxFone.MaxLength = 200
        Me.TextBoxFone.Name = "TextBoxFone"
        Me.TextBoxFone.Size = New System.Drawing.Size(113, 21)
        Me.TextBoxFone.TabIndex = 12
        'LabelFone
        Me.LabelFone.AutoSize = True
        Me.LabelFone.Location = New System.Drawing.Point(494, 89)
        Me.LabelFone.Name = "LabelFone"
        Me.LabelFone.Size = New System.Drawing.Size(35, 15)
        Me.LabelFone.TabIndex = 11
        Me.LabelFone.Text = "Fone"
        'TextBoxEMail
        Me.TextBoxEMail.Location = New System.Drawing.Point(95, 86)
        Me.TextBoxEMail.MaxLength = 200
        Me.TextBoxEMail.Name = "TextBoxEMail"
        Me.TextBoxEMail.Size = New System.Drawing.Size(391, 21)
        Me.TextBoxEMail.TabIndex = 10
        'LabelEMail
        Me.LabelEMail.AutoSize = True
        Me.LabelEMail.Location = New System.Drawing.Point(8, 89)
        Me.LabelEMail.Name = "LabelEMail"
        Me.LabelEMail.Size = New System.Drawing.Size(43, 15)
        Me.LabelEMail.TabIndex = 9
        Me.LabelEMail.Text = "E-mail"
        'TextBoxCodigo
        Me.TextBoxCodigo.Location = New System.Drawing.Point(95, 55)
        Me.TextBoxCodigo.MaxLength = 200
        Me.TextBoxCodigo.Name = "TextBoxCodigo"
        Me.TextBoxCodigo.Size = New System.Drawing.Size(109, 21)
        Me.TextBoxCodigo.TabIndex = 4
        'LabelCodigo
        Me.LabelCodigo.AutoSize = True
        Me.LabelCodigo.Location = New System.Drawing.Point(9, 58)
        Me.LabelCodigo.Name = "LabelCodigo"
        Me.LabelCodigo.Size = New System.Drawing.Size(47, 15)
        Me.LabelCodigo.TabIndex = 3
        Me.LabelCodigo.Text = "Código"
        'TextBoxIE
        Me.TextBoxIE.Location = New System.Drawing.Point(549, 55)
        Me.TextBoxIE.MaxLength = 200
        Me.TextBoxIE.Name = "TextBoxIE"
        Me.TextBoxIE.Size = New System.Drawing.Size(105, 21)
        Me.TextBoxIE.TabIndex = 8
        'LabelIE
        Me.LabelIE.AutoSize = True
        Me.LabelIE.Location = New System.Drawing.Point(494, 58)
        Me.LabelIE.Name = "LabelIE"
        Me.LabelIE.Size = New System.Drawing.Size(18, 15)
        Me.LabelIE.TabIndex = 7
        Me.LabelIE.Text = "IE"
        'RadioButtonFornecedor
        Me.RadioButtonFornecedor.AutoSize = True
        Me.RadioButtonFornecedor.Location = New System.Drawing.Point(84, 6)
        Me.RadioButtonFornecedor.Name = "RadioButtonFornecedor"
        Me.RadioButtonFornecedor.Size = New System.Drawing.Size(88, 19)
        Me.RadioButtonFornecedor.TabIndex = 1
        Me.RadioButtonFornecedor.Text = "&Fornecedor"
        Me.RadioButtonFornecedor.UseVisualStyleBackColor = True
        'RadioButtonCliente
        Me.RadioButtonCliente.AutoSize = True
        Me.RadioButtonCliente.Checked = True
        Me.RadioButtonCliente.Location = New System.Drawing.Point(11, 6)
        Me.RadioButtonCliente.Name = "RadioButtonCliente"
        Me.RadioButtonCliente.Size = New System.Drawing.Size(64, 19)
        Me.RadioButtonCliente.TabIndex = 0
        Me.RadioButtonCliente.TabStop = True
        Me.RadioButtonCliente.Text = "&Cliente"
        Me.RadioButtonCliente.UseVisualStyleBackColor = True
        'TextBoxDocumento
        Me.TextBoxDocumento.Location = New System.Drawing.Point(328, 55)
        Me.TextBoxDocumento.MaxLength = 200
        Me.TextBoxDocumento.Name = "TextBoxDocumento"
        Me.TextBoxDocumento.Size = New System.Drawing.Size(111, 21)
        Me.TextBoxDocumento.TabIndex = 6
        'TextBoxDestinatario
        Me.TextBoxDestinatario.Location = New System.Drawing.Point(11, 29)
        Me.TextBoxDestinatario.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxDestinatario.Name = "TextBoxDestinatario"
        Me.TextBoxDestinatario.Size = New System.Drawing.Size(643, 21)
        Me.TextBoxDestinatario.TabIndex = 2
        'LabelDocumento
        Me.LabelDocumento.AutoSize = True
        Me.LabelDocumento.Location = New System.Drawing.Point(241, 58)
        Me.LabelDocumento.Name = "LabelDocumento"
        Me.LabelDocumento.Size = New System.Drawing.Size(71, 15)
        Me.LabelDocumento.TabIndex = 5
        Me.LabelDocumento.Text = "Documento"
        'TabPageProdutos
        Me.TabPageProdutos.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageProdutos.Controls.Add(Me.ButtonProduto)
        Me.TabPageProdutos.Controls.Add(Me.ListViewProdutos)
        Me.TabPageProdutos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageProdutos.Location = New System.Drawing.Point(4, 24)
        Me.TabPageProdutos.Name = "TabPageProdutos"
        Me.TabPageProdutos.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageProdutos.Size = New System.Drawing.Size(666, 421)
        Me.TabPageProdutos.TabIndex = 2
        Me.TabPageProdutos.Text = "Produtos"
        'ButtonProduto
        Me.ButtonProduto.Location = New System.Drawing.Point(9, 9)
        Me.ButtonProduto.Name = "ButtonProduto"
        Me.ButtonProduto.Size = New System.Drawing.Size(75, 23)
        Me.ButtonProduto.TabIndex = 0
        Me.ButtonProduto.Text = "&Incluir"
        Me.ButtonProduto.UseVisualStyleBackColor = True
        'ListViewProdutos
        Me.ListViewProdutos.Location = New System.Drawing.Point(9, 38)
        Me.ListViewProdutos.Name = "ListViewProdutos"
        Me.ListViewProdutos.Size = New System.Drawing.Size(651, 378)
        Me.ListViewProdutos.TabIndex = 1
        Me.ListViewProdutos.UseCompatibleStateImageBehavior = False
        'ImageListBlocoX
        Me.ImageListBlocoX.ImageStream = CType(resources.GetObject("ImageListBlocoX.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBlocoX.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBlocoX.Images.SetKeyName(0, "visualizar.jpg")
        Me.ImageListBlocoX.Images.SetKeyName(1, "olho.ico")
        'ButtonF12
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
        'CheckBoxAlteraEstoque
        Me.CheckBoxAlteraEstoque.AutoSize = True
        Me.CheckBoxAlteraEstoque.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxAlteraEstoque.ForeColor = System.Drawing.Color.Red
        Me.CheckBoxAlteraEstoque.Location = New System.Drawing.Point(557, 472)
        Me.CheckBoxAlteraEstoque.Name = "CheckBoxAlteraEstoque"
        Me.CheckBoxAlteraEstoque.Size = New System.Drawing.Size(124, 20)
        Me.CheckBoxAlteraEstoque.TabIndex = 7
        Me.CheckBoxAlteraEstoque.Text = "Alterar Estoque"
        Me.CheckBoxAlteraEstoque.UseVisualStyleBackColor = True
        'FormNotasAvulsas
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 511)
        Me.Controls.Add(Me.CheckBoxAlteraEstoque)
        Me.Controls.Add(Me.ButtonF12)
        Me.Controls.Add(Me.TabControlDadosNFe)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.ButtonF9)
        Me.Controls.Add(Me.lblMiddleLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormNotasAvulsas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Notas Avulsas"
        Me.TabControlDadosNFe.ResumeLayout(False)
        Me.TabPageDadosNFe.ResumeLayout(False)
        Me.TabControlNFe.ResumeLayout(False)
        Me.TabPageNFe.ResumeLayout(False)
        Me.TabPageNFe.PerformLayout()
        Me.TabPageNFeReferenciada.ResumeLayout(False)
        Me.TabPageCuponsVinculados.ResumeLayout(False)
        CType(Me.DataGridViewCV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDestinatario.ResumeLayout(False)
        Me.TabPageDestinatario.PerformLayout()
        Me.TabPageProdutos.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
