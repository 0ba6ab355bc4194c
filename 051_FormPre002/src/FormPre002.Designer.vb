<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPre002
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPre002))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProdutosDataGridView = New System.Windows.Forms.DataGridView()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TipoPanel = New System.Windows.Forms.Panel()
        Me.ValorRadioButton = New System.Windows.Forms.RadioButton()
        Me.IndiceRadioButton = New System.Windows.Forms.RadioButton()
        Me.IndividualRadioButton = New System.Windows.Forms.RadioButton()
        Me.CampoPanel = New System.Windows.Forms.Panel()
        Me.VendaRadioButton = New System.Windows.Forms.RadioButton()
        Me.MargemRadioButton = New System.Windows.Forms.RadioButton()
        Me.CompraRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ValidadeMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.CompraLabel = New System.Windows.Forms.Label()
        Me.VendaLabel = New System.Windows.Forms.Label()
        Me.custoLabel = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PrecoLabel = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F2Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.ValorTextBox = New System.Windows.Forms.TextBox()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.OrdemLabel = New System.Windows.Forms.Label()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TipoPanel.SuspendLayout()
        Me.CampoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 550)
        Me.Label1.TabIndex = 0
        Me.Label1.UseWaitCursor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(776, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 550)
        Me.Label2.TabIndex = 1
        Me.Label2.UseWaitCursor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(771, 2)
        Me.Label3.TabIndex = 2
        Me.Label3.UseWaitCursor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 554)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(771, 2)
        Me.Label4.TabIndex = 3
        Me.Label4.UseWaitCursor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(7, 211)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(771, 2)
        Me.Label5.TabIndex = 4
        Me.Label5.UseWaitCursor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(7, 264)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(771, 2)
        Me.Label6.TabIndex = 5
        Me.Label6.UseWaitCursor = True
        '
        'ProdutosDataGridView
        '
        Me.ProdutosDataGridView.AllowUserToAddRows = False
        Me.ProdutosDataGridView.AllowUserToDeleteRows = False
        Me.ProdutosDataGridView.AllowUserToOrderColumns = True
        Me.ProdutosDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ProdutosDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutosDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutosDataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.ProdutosDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.ProdutosDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutosDataGridView.EnableHeadersVisualStyles = False
        Me.ProdutosDataGridView.Location = New System.Drawing.Point(14, 273)
        Me.ProdutosDataGridView.MultiSelect = False
        Me.ProdutosDataGridView.Name = "ProdutosDataGridView"
        Me.ProdutosDataGridView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProdutosDataGridView.RowHeadersVisible = False
        Me.ProdutosDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.ProdutosDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ProdutosDataGridView.Size = New System.Drawing.Size(755, 273)
        Me.ProdutosDataGridView.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(512, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(2, 207)
        Me.Label7.TabIndex = 7
        Me.Label7.UseWaitCursor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(21, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 19)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Produto"
        '
        'ProdutoTextBox
        '
        Me.ProdutoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ProdutoTextBox.Location = New System.Drawing.Point(133, 14)
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        Me.ProdutoTextBox.Size = New System.Drawing.Size(373, 26)
        Me.ProdutoTextBox.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(21, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(90, 19)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Fabricante"
        '
        'FabricanteLabel
        '
        Me.FabricanteLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.FabricanteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FabricanteLabel.Location = New System.Drawing.Point(133, 50)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(373, 24)
        Me.FabricanteLabel.TabIndex = 11
        Me.FabricanteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Atributo1Label
        '
        Me.Atributo1Label.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo1Label.Location = New System.Drawing.Point(133, 86)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(175, 24)
        Me.Atributo1Label.TabIndex = 13
        Me.Atributo1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(21, 89)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(79, 19)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Atributos"
        '
        'Atributo2Label
        '
        Me.Atributo2Label.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Atributo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo2Label.Location = New System.Drawing.Point(331, 86)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(175, 24)
        Me.Atributo2Label.TabIndex = 14
        Me.Atributo2Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(520, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(249, 24)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Alteração"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TipoPanel
        '
        Me.TipoPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipoPanel.Controls.Add(Me.ValorRadioButton)
        Me.TipoPanel.Controls.Add(Me.IndiceRadioButton)
        Me.TipoPanel.Controls.Add(Me.IndividualRadioButton)
        Me.TipoPanel.Location = New System.Drawing.Point(520, 47)
        Me.TipoPanel.Name = "TipoPanel"
        Me.TipoPanel.Size = New System.Drawing.Size(249, 38)
        Me.TipoPanel.TabIndex = 1
        '
        'ValorRadioButton
        '
        Me.ValorRadioButton.AutoSize = True
        Me.ValorRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorRadioButton.Location = New System.Drawing.Point(183, 8)
        Me.ValorRadioButton.Name = "ValorRadioButton"
        Me.ValorRadioButton.Size = New System.Drawing.Size(59, 20)
        Me.ValorRadioButton.TabIndex = 3
        Me.ValorRadioButton.Text = "Valor"
        Me.ValorRadioButton.UseVisualStyleBackColor = True
        '
        'IndiceRadioButton
        '
        Me.IndiceRadioButton.AutoSize = True
        Me.IndiceRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IndiceRadioButton.Location = New System.Drawing.Point(105, 9)
        Me.IndiceRadioButton.Name = "IndiceRadioButton"
        Me.IndiceRadioButton.Size = New System.Drawing.Size(65, 20)
        Me.IndiceRadioButton.TabIndex = 2
        Me.IndiceRadioButton.Text = "Indice"
        Me.IndiceRadioButton.UseVisualStyleBackColor = True
        '
        'IndividualRadioButton
        '
        Me.IndividualRadioButton.AutoSize = True
        Me.IndividualRadioButton.Checked = True
        Me.IndividualRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IndividualRadioButton.Location = New System.Drawing.Point(8, 9)
        Me.IndividualRadioButton.Name = "IndividualRadioButton"
        Me.IndividualRadioButton.Size = New System.Drawing.Size(89, 20)
        Me.IndividualRadioButton.TabIndex = 1
        Me.IndividualRadioButton.TabStop = True
        Me.IndividualRadioButton.Text = "Individual"
        Me.IndividualRadioButton.UseVisualStyleBackColor = True
        '
        'CampoPanel
        '
        Me.CampoPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CampoPanel.Controls.Add(Me.VendaRadioButton)
        Me.CampoPanel.Controls.Add(Me.MargemRadioButton)
        Me.CampoPanel.Controls.Add(Me.CompraRadioButton)
        Me.CampoPanel.Location = New System.Drawing.Point(520, 99)
        Me.CampoPanel.Name = "CampoPanel"
        Me.CampoPanel.Size = New System.Drawing.Size(249, 38)
        Me.CampoPanel.TabIndex = 2
        '
        'VendaRadioButton
        '
        Me.VendaRadioButton.AutoSize = True
        Me.VendaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendaRadioButton.Location = New System.Drawing.Point(176, 8)
        Me.VendaRadioButton.Name = "VendaRadioButton"
        Me.VendaRadioButton.Size = New System.Drawing.Size(66, 20)
        Me.VendaRadioButton.TabIndex = 6
        Me.VendaRadioButton.Text = "Venda"
        Me.VendaRadioButton.UseVisualStyleBackColor = True
        '
        'MargemRadioButton
        '
        Me.MargemRadioButton.AutoSize = True
        Me.MargemRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemRadioButton.Location = New System.Drawing.Point(89, 9)
        Me.MargemRadioButton.Name = "MargemRadioButton"
        Me.MargemRadioButton.Size = New System.Drawing.Size(78, 20)
        Me.MargemRadioButton.TabIndex = 5
        Me.MargemRadioButton.Text = "Margem"
        Me.MargemRadioButton.UseVisualStyleBackColor = True
        '
        'CompraRadioButton
        '
        Me.CompraRadioButton.AutoSize = True
        Me.CompraRadioButton.Checked = True
        Me.CompraRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompraRadioButton.Location = New System.Drawing.Point(8, 9)
        Me.CompraRadioButton.Name = "CompraRadioButton"
        Me.CompraRadioButton.Size = New System.Drawing.Size(76, 20)
        Me.CompraRadioButton.TabIndex = 4
        Me.CompraRadioButton.TabStop = True
        Me.CompraRadioButton.Text = "Compra"
        Me.CompraRadioButton.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(524, 183)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(74, 19)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "Validade"
        '
        'ValidadeMaskedTextBox
        '
        Me.ValidadeMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValidadeMaskedTextBox.Enabled = False
        Me.ValidadeMaskedTextBox.Location = New System.Drawing.Point(625, 180)
        Me.ValidadeMaskedTextBox.Mask = "00/00/0000"
        Me.ValidadeMaskedTextBox.Name = "ValidadeMaskedTextBox"
        Me.ValidadeMaskedTextBox.Size = New System.Drawing.Size(100, 26)
        Me.ValidadeMaskedTextBox.TabIndex = 4
        Me.ValidadeMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ValidadeMaskedTextBox.ValidatingType = GetType(Date)
        '
        'LinhaLabel
        '
        Me.LinhaLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LinhaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaLabel.Location = New System.Drawing.Point(133, 123)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(373, 24)
        Me.LinhaLabel.TabIndex = 21
        Me.LinhaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(21, 126)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 19)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = "Linha"
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(35, 153)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 19)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Compra"
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(149, 153)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(57, 19)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Venda"
        '
        'CompraLabel
        '
        Me.CompraLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CompraLabel.Location = New System.Drawing.Point(29, 184)
        Me.CompraLabel.Name = "CompraLabel"
        Me.CompraLabel.Size = New System.Drawing.Size(86, 19)
        Me.CompraLabel.TabIndex = 25
        '
        'VendaLabel
        '
        Me.VendaLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.VendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VendaLabel.Location = New System.Drawing.Point(137, 184)
        Me.VendaLabel.Name = "VendaLabel"
        Me.VendaLabel.Size = New System.Drawing.Size(86, 19)
        Me.VendaLabel.TabIndex = 26
        '
        'custoLabel
        '
        Me.custoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.custoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.custoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.custoLabel.Location = New System.Drawing.Point(249, 184)
        Me.custoLabel.Name = "custoLabel"
        Me.custoLabel.Size = New System.Drawing.Size(86, 19)
        Me.custoLabel.TabIndex = 28
        Me.custoLabel.Text = "0,00"
        Me.custoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(261, 153)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(55, 19)
        Me.Label18.TabIndex = 27
        Me.Label18.Text = "Custo"
        '
        'PrecoLabel
        '
        Me.PrecoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PrecoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrecoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PrecoLabel.Location = New System.Drawing.Point(357, 184)
        Me.PrecoLabel.Name = "PrecoLabel"
        Me.PrecoLabel.Size = New System.Drawing.Size(86, 19)
        Me.PrecoLabel.TabIndex = 30
        Me.PrecoLabel.Text = "0,00"
        Me.PrecoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(369, 153)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(54, 19)
        Me.Label20.TabIndex = 29
        Me.Label20.Text = "Preço"
        '
        'F5Button
        '
        Me.F5Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F5Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.Location = New System.Drawing.Point(235, 224)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(92, 30)
        Me.F5Button.TabIndex = 7
        Me.F5Button.Text = "F5"
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = False
        '
        'F2Button
        '
        Me.F2Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F2Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F2Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2Button.Image = CType(resources.GetObject("F2Button.Image"), System.Drawing.Image)
        Me.F2Button.Location = New System.Drawing.Point(137, 224)
        Me.F2Button.Name = "F2Button"
        Me.F2Button.Size = New System.Drawing.Size(92, 30)
        Me.F2Button.TabIndex = 6
        Me.F2Button.Text = "F2"
        Me.F2Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F2Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F2Button.UseVisualStyleBackColor = False
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F6Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(331, 224)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(92, 30)
        Me.F6Button.TabIndex = 8
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = False
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(625, 224)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(92, 30)
        Me.F12Button.TabIndex = 11
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = False
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(528, 224)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(92, 30)
        Me.F9Button.TabIndex = 10
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = False
        '
        'ValorTextBox
        '
        Me.ValorTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValorTextBox.Location = New System.Drawing.Point(625, 145)
        Me.ValorTextBox.Name = "ValorTextBox"
        Me.ValorTextBox.Size = New System.Drawing.Size(100, 26)
        Me.ValorTextBox.TabIndex = 3
        Me.ValorTextBox.Text = "0,00"
        Me.ValorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ValorLabel
        '
        Me.ValorLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValorLabel.Location = New System.Drawing.Point(524, 148)
        Me.ValorLabel.Name = "ValorLabel"
        Me.ValorLabel.Size = New System.Drawing.Size(95, 19)
        Me.ValorLabel.TabIndex = 32
        Me.ValorLabel.Text = "Valor"
        '
        'OrdemLabel
        '
        Me.OrdemLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.OrdemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.OrdemLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OrdemLabel.Location = New System.Drawing.Point(460, 184)
        Me.OrdemLabel.Name = "OrdemLabel"
        Me.OrdemLabel.Size = New System.Drawing.Size(43, 19)
        Me.OrdemLabel.TabIndex = 33
        Me.OrdemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F7Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(429, 224)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(92, 30)
        Me.F7Button.TabIndex = 9
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = False
        '
        'F3Button
        '
        Me.F3Button.BackColor = System.Drawing.Color.WhiteSmoke
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(39, 224)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(92, 30)
        Me.F3Button.TabIndex = 5
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = False
        '
        'FormPre002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.OrdemLabel)
        Me.Controls.Add(Me.ValorLabel)
        Me.Controls.Add(Me.ValorTextBox)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F2Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.PrecoLabel)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.custoLabel)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.VendaLabel)
        Me.Controls.Add(Me.CompraLabel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LinhaLabel)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.ValidadeMaskedTextBox)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.CampoPanel)
        Me.Controls.Add(Me.TipoPanel)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Atributo2Label)
        Me.Controls.Add(Me.Atributo1Label)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.FabricanteLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ProdutoTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ProdutosDataGridView)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPre002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preço"
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TipoPanel.ResumeLayout(False)
        Me.TipoPanel.PerformLayout()
        Me.CampoPanel.ResumeLayout(False)
        Me.CampoPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProdutosDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ProdutoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents FabricanteLabel As System.Windows.Forms.Label
    Friend WithEvents Atributo1Label As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Atributo2Label As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TipoPanel As System.Windows.Forms.Panel
    Friend WithEvents ValorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents IndiceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents IndividualRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CampoPanel As System.Windows.Forms.Panel
    Friend WithEvents VendaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MargemRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CompraRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ValidadeMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LinhaLabel As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CompraLabel As System.Windows.Forms.Label
    Friend WithEvents VendaLabel As System.Windows.Forms.Label
    Friend WithEvents custoLabel As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PrecoLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents F2Button As System.Windows.Forms.Button
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents ValorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValorLabel As System.Windows.Forms.Label
    Friend WithEvents OrdemLabel As System.Windows.Forms.Label
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents F3Button As System.Windows.Forms.Button


End Class
