Partial Class FormTrans001
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTrans001))
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.LojaTabPage0 = New System.Windows.Forms.TabPage()
        Me.TransferirTextBox = New System.Windows.Forms.TextBox()
        Me.DestinoLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ExcessoLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PendLabel = New System.Windows.Forms.Label()
        Me.PendenteLabel = New System.Windows.Forms.Label()
        Me.xDiaLabel = New System.Windows.Forms.Label()
        Me.DemMultLabel = New System.Windows.Forms.Label()
        Me.DemandaLabel = New System.Windows.Forms.Label()
        Me.DemLabel = New System.Windows.Forms.Label()
        Me.MrgLabel = New System.Windows.Forms.Label()
        Me.FabLabel = New System.Windows.Forms.Label()
        Me.MargemLabel = New System.Windows.Forms.Label()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.DLabel = New System.Windows.Forms.Label()
        Me.MinimoLabel = New System.Windows.Forms.Label()
        Me.MinLabel = New System.Windows.Forms.Label()
        Me.InformadaLabel = New System.Windows.Forms.Label()
        Me.InfLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProdLabel = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.EstoqLabel = New System.Windows.Forms.Label()
        Me.EmbLabel = New System.Windows.Forms.Label()
        Me.AtribsLabel = New System.Windows.Forms.Label()
        Me.LnhaLabel = New System.Windows.Forms.Label()
        Me.Atributo2Label = New System.Windows.Forms.Label()
        Me.VlrLabel = New System.Windows.Forms.Label()
        Me.LinhaLabel = New System.Windows.Forms.Label()
        Me.QtdLabel = New System.Windows.Forms.Label()
        Me.VlVdaLabel = New System.Windows.Forms.Label()
        Me.VlrCmpLabel = New System.Windows.Forms.Label()
        Me.Atributo1Label = New System.Windows.Forms.Label()
        Me.DtVLabel = New System.Windows.Forms.Label()
        Me.EmbalagemLabel = New System.Windows.Forms.Label()
        Me.DtQLabel = New System.Windows.Forms.Label()
        Me.AbcQtdLabel = New System.Windows.Forms.Label()
        Me.AbcVlrLabel = New System.Windows.Forms.Label()
        Me.RankV_Label = New System.Windows.Forms.Label()
        Me.RankQtdLabel = New System.Windows.Forms.Label()
        Me.RankQ_Label = New System.Windows.Forms.Label()
        Me.RankVlrLabel = New System.Windows.Forms.Label()
        Me.AbcQ_Label = New System.Windows.Forms.Label()
        Me.dtCompraLabel = New System.Windows.Forms.Label()
        Me.DiasLabel = New System.Windows.Forms.Label()
        Me.VlrCompraLabel = New System.Windows.Forms.Label()
        Me.dtVendaLabel = New System.Windows.Forms.Label()
        Me.VlrVendaLabel = New System.Windows.Forms.Label()
        Me.AbcV_Label = New System.Windows.Forms.Label()
        Me.DscLojaLabel = New System.Windows.Forms.Label()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.LojaTabControl = New System.Windows.Forms.TabControl()
        Me.ProdutosDataGridView = New System.Windows.Forms.DataGridView()
        Me.LojaTabPage0.SuspendLayout()
        Me.LojaTabControl.SuspendLayout()
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LojaTabPage0
        '
        Me.LojaTabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.LojaTabPage0.Controls.Add(Me.TransferirTextBox)
        Me.LojaTabPage0.Controls.Add(Me.DestinoLabel)
        Me.LojaTabPage0.Controls.Add(Me.Label5)
        Me.LojaTabPage0.Controls.Add(Me.ExcessoLabel)
        Me.LojaTabPage0.Controls.Add(Me.Label3)
        Me.LojaTabPage0.Controls.Add(Me.PendLabel)
        Me.LojaTabPage0.Controls.Add(Me.PendenteLabel)
        Me.LojaTabPage0.Controls.Add(Me.xDiaLabel)
        Me.LojaTabPage0.Controls.Add(Me.DemMultLabel)
        Me.LojaTabPage0.Controls.Add(Me.DemandaLabel)
        Me.LojaTabPage0.Controls.Add(Me.DemLabel)
        Me.LojaTabPage0.Controls.Add(Me.MrgLabel)
        Me.LojaTabPage0.Controls.Add(Me.FabLabel)
        Me.LojaTabPage0.Controls.Add(Me.MargemLabel)
        Me.LojaTabPage0.Controls.Add(Me.FabricanteLabel)
        Me.LojaTabPage0.Controls.Add(Me.ProdutoLabel)
        Me.LojaTabPage0.Controls.Add(Me.DLabel)
        Me.LojaTabPage0.Controls.Add(Me.MinimoLabel)
        Me.LojaTabPage0.Controls.Add(Me.MinLabel)
        Me.LojaTabPage0.Controls.Add(Me.InformadaLabel)
        Me.LojaTabPage0.Controls.Add(Me.InfLabel)
        Me.LojaTabPage0.Controls.Add(Me.Label1)
        Me.LojaTabPage0.Controls.Add(Me.ProdLabel)
        Me.LojaTabPage0.Controls.Add(Me.EstoqueLabel)
        Me.LojaTabPage0.Controls.Add(Me.EstoqLabel)
        Me.LojaTabPage0.Controls.Add(Me.EmbLabel)
        Me.LojaTabPage0.Controls.Add(Me.AtribsLabel)
        Me.LojaTabPage0.Controls.Add(Me.LnhaLabel)
        Me.LojaTabPage0.Controls.Add(Me.Atributo2Label)
        Me.LojaTabPage0.Controls.Add(Me.VlrLabel)
        Me.LojaTabPage0.Controls.Add(Me.LinhaLabel)
        Me.LojaTabPage0.Controls.Add(Me.QtdLabel)
        Me.LojaTabPage0.Controls.Add(Me.VlVdaLabel)
        Me.LojaTabPage0.Controls.Add(Me.VlrCmpLabel)
        Me.LojaTabPage0.Controls.Add(Me.Atributo1Label)
        Me.LojaTabPage0.Controls.Add(Me.DtVLabel)
        Me.LojaTabPage0.Controls.Add(Me.EmbalagemLabel)
        Me.LojaTabPage0.Controls.Add(Me.DtQLabel)
        Me.LojaTabPage0.Controls.Add(Me.AbcQtdLabel)
        Me.LojaTabPage0.Controls.Add(Me.AbcVlrLabel)
        Me.LojaTabPage0.Controls.Add(Me.RankV_Label)
        Me.LojaTabPage0.Controls.Add(Me.RankQtdLabel)
        Me.LojaTabPage0.Controls.Add(Me.RankQ_Label)
        Me.LojaTabPage0.Controls.Add(Me.RankVlrLabel)
        Me.LojaTabPage0.Controls.Add(Me.AbcQ_Label)
        Me.LojaTabPage0.Controls.Add(Me.dtCompraLabel)
        Me.LojaTabPage0.Controls.Add(Me.DiasLabel)
        Me.LojaTabPage0.Controls.Add(Me.VlrCompraLabel)
        Me.LojaTabPage0.Controls.Add(Me.dtVendaLabel)
        Me.LojaTabPage0.Controls.Add(Me.VlrVendaLabel)
        Me.LojaTabPage0.Controls.Add(Me.AbcV_Label)
        Me.LojaTabPage0.Controls.Add(Me.DscLojaLabel)
        Me.LojaTabPage0.Location = New System.Drawing.Point(4, 28)
        Me.LojaTabPage0.Name = "LojaTabPage0"
        Me.LojaTabPage0.Padding = New System.Windows.Forms.Padding(3)
        Me.LojaTabPage0.Size = New System.Drawing.Size(773, 214)
        Me.LojaTabPage0.TabIndex = 0
        '
        'TransferirTextBox
        '
        Me.TransferirTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TransferirTextBox.Location = New System.Drawing.Point(665, 185)
        Me.TransferirTextBox.Name = "TransferirTextBox"
        Me.TransferirTextBox.Size = New System.Drawing.Size(80, 22)
        Me.TransferirTextBox.TabIndex = 210
        '
        'DestinoLabel
        '
        Me.DestinoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DestinoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinoLabel.ForeColor = System.Drawing.Color.DarkBlue
        Me.DestinoLabel.Location = New System.Drawing.Point(508, 150)
        Me.DestinoLabel.Name = "DestinoLabel"
        Me.DestinoLabel.Size = New System.Drawing.Size(249, 25)
        Me.DestinoLabel.TabIndex = 272
        Me.DestinoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(649, 185)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 16)
        Me.Label5.TabIndex = 270
        Me.Label5.Text = "/"
        '
        'ExcessoLabel
        '
        Me.ExcessoLabel.BackColor = System.Drawing.Color.White
        Me.ExcessoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ExcessoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExcessoLabel.Location = New System.Drawing.Point(563, 185)
        Me.ExcessoLabel.Name = "ExcessoLabel"
        Me.ExcessoLabel.Size = New System.Drawing.Size(80, 20)
        Me.ExcessoLabel.TabIndex = 269
        Me.ExcessoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(505, 187)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 16)
        Me.Label3.TabIndex = 268
        Me.Label3.Text = "Excesso"
        '
        'PendLabel
        '
        Me.PendLabel.AutoSize = True
        Me.PendLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PendLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PendLabel.Location = New System.Drawing.Point(531, 7)
        Me.PendLabel.Name = "PendLabel"
        Me.PendLabel.Size = New System.Drawing.Size(69, 16)
        Me.PendLabel.TabIndex = 267
        Me.PendLabel.Text = "Pendente"
        '
        'PendenteLabel
        '
        Me.PendenteLabel.BackColor = System.Drawing.Color.White
        Me.PendenteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PendenteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PendenteLabel.Location = New System.Drawing.Point(534, 29)
        Me.PendenteLabel.Name = "PendenteLabel"
        Me.PendenteLabel.Size = New System.Drawing.Size(75, 19)
        Me.PendenteLabel.TabIndex = 266
        Me.PendenteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'xDiaLabel
        '
        Me.xDiaLabel.AutoSize = True
        Me.xDiaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xDiaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.xDiaLabel.Location = New System.Drawing.Point(422, 55)
        Me.xDiaLabel.Name = "xDiaLabel"
        Me.xDiaLabel.Size = New System.Drawing.Size(55, 16)
        Me.xDiaLabel.TabIndex = 265
        Me.xDiaLabel.Text = "x Dia(s)"
        '
        'DemMultLabel
        '
        Me.DemMultLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DemMultLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DemMultLabel.Location = New System.Drawing.Point(425, 74)
        Me.DemMultLabel.Name = "DemMultLabel"
        Me.DemMultLabel.Size = New System.Drawing.Size(64, 19)
        Me.DemMultLabel.TabIndex = 264
        Me.DemMultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DemandaLabel
        '
        Me.DemandaLabel.BackColor = System.Drawing.Color.White
        Me.DemandaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DemandaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DemandaLabel.Location = New System.Drawing.Point(337, 74)
        Me.DemandaLabel.Name = "DemandaLabel"
        Me.DemandaLabel.Size = New System.Drawing.Size(64, 19)
        Me.DemandaLabel.TabIndex = 263
        Me.DemandaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DemLabel
        '
        Me.DemLabel.AutoSize = True
        Me.DemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DemLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DemLabel.Location = New System.Drawing.Point(334, 55)
        Me.DemLabel.Name = "DemLabel"
        Me.DemLabel.Size = New System.Drawing.Size(69, 16)
        Me.DemLabel.TabIndex = 262
        Me.DemLabel.Text = "Demanda"
        '
        'MrgLabel
        '
        Me.MrgLabel.AutoSize = True
        Me.MrgLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MrgLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MrgLabel.Location = New System.Drawing.Point(243, 55)
        Me.MrgLabel.Name = "MrgLabel"
        Me.MrgLabel.Size = New System.Drawing.Size(60, 16)
        Me.MrgLabel.TabIndex = 261
        Me.MrgLabel.Text = "Margem"
        '
        'FabLabel
        '
        Me.FabLabel.AutoSize = True
        Me.FabLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FabLabel.Location = New System.Drawing.Point(12, 55)
        Me.FabLabel.Name = "FabLabel"
        Me.FabLabel.Size = New System.Drawing.Size(76, 16)
        Me.FabLabel.TabIndex = 260
        Me.FabLabel.Text = "Fabricante"
        '
        'MargemLabel
        '
        Me.MargemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MargemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemLabel.Location = New System.Drawing.Point(246, 74)
        Me.MargemLabel.Name = "MargemLabel"
        Me.MargemLabel.Size = New System.Drawing.Size(71, 19)
        Me.MargemLabel.TabIndex = 259
        Me.MargemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FabricanteLabel
        '
        Me.FabricanteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FabricanteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteLabel.Location = New System.Drawing.Point(13, 74)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.FabricanteLabel.Size = New System.Drawing.Size(211, 19)
        Me.FabricanteLabel.TabIndex = 258
        Me.FabricanteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.BackColor = System.Drawing.Color.White
        Me.ProdutoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdutoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoLabel.Location = New System.Drawing.Point(13, 29)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(390, 19)
        Me.ProdutoLabel.TabIndex = 257
        Me.ProdutoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DLabel
        '
        Me.DLabel.AutoSize = True
        Me.DLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DLabel.Location = New System.Drawing.Point(628, 7)
        Me.DLabel.Name = "DLabel"
        Me.DLabel.Size = New System.Drawing.Size(35, 16)
        Me.DLabel.TabIndex = 256
        Me.DLabel.Text = "Dias"
        '
        'MinimoLabel
        '
        Me.MinimoLabel.BackColor = System.Drawing.Color.White
        Me.MinimoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MinimoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimoLabel.Location = New System.Drawing.Point(289, 175)
        Me.MinimoLabel.Name = "MinimoLabel"
        Me.MinimoLabel.Size = New System.Drawing.Size(72, 19)
        Me.MinimoLabel.TabIndex = 254
        Me.MinimoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MinLabel
        '
        Me.MinLabel.AutoSize = True
        Me.MinLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MinLabel.Location = New System.Drawing.Point(294, 156)
        Me.MinLabel.Name = "MinLabel"
        Me.MinLabel.Size = New System.Drawing.Size(55, 16)
        Me.MinLabel.TabIndex = 253
        Me.MinLabel.Text = "Minimo"
        '
        'InformadaLabel
        '
        Me.InformadaLabel.BackColor = System.Drawing.Color.White
        Me.InformadaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InformadaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InformadaLabel.Location = New System.Drawing.Point(289, 119)
        Me.InformadaLabel.Name = "InformadaLabel"
        Me.InformadaLabel.Size = New System.Drawing.Size(72, 19)
        Me.InformadaLabel.TabIndex = 252
        Me.InformadaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InfLabel
        '
        Me.InfLabel.AutoSize = True
        Me.InfLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.InfLabel.Location = New System.Drawing.Point(288, 100)
        Me.InfLabel.Name = "InfLabel"
        Me.InfLabel.Size = New System.Drawing.Size(73, 16)
        Me.InfLabel.TabIndex = 251
        Me.InfLabel.Text = "Informada"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(0, 213)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(774, 2)
        Me.Label1.TabIndex = 210
        '
        'ProdLabel
        '
        Me.ProdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProdLabel.Location = New System.Drawing.Point(13, 9)
        Me.ProdLabel.Name = "ProdLabel"
        Me.ProdLabel.Size = New System.Drawing.Size(75, 20)
        Me.ProdLabel.TabIndex = 212
        Me.ProdLabel.Text = "Produto"
        '
        'EstoqueLabel
        '
        Me.EstoqueLabel.BackColor = System.Drawing.Color.White
        Me.EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqueLabel.Location = New System.Drawing.Point(422, 29)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.EstoqueLabel.Size = New System.Drawing.Size(92, 19)
        Me.EstoqueLabel.TabIndex = 248
        Me.EstoqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EstoqLabel
        '
        Me.EstoqLabel.AutoSize = True
        Me.EstoqLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstoqLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EstoqLabel.Location = New System.Drawing.Point(419, 7)
        Me.EstoqLabel.Name = "EstoqLabel"
        Me.EstoqLabel.Size = New System.Drawing.Size(58, 16)
        Me.EstoqLabel.TabIndex = 247
        Me.EstoqLabel.Text = "Estoque"
        '
        'EmbLabel
        '
        Me.EmbLabel.AutoSize = True
        Me.EmbLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EmbLabel.Location = New System.Drawing.Point(672, 55)
        Me.EmbLabel.Name = "EmbLabel"
        Me.EmbLabel.Size = New System.Drawing.Size(84, 16)
        Me.EmbLabel.TabIndex = 213
        Me.EmbLabel.Text = "Embalagem"
        '
        'AtribsLabel
        '
        Me.AtribsLabel.AutoSize = True
        Me.AtribsLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtribsLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AtribsLabel.Location = New System.Drawing.Point(505, 100)
        Me.AtribsLabel.Name = "AtribsLabel"
        Me.AtribsLabel.Size = New System.Drawing.Size(64, 16)
        Me.AtribsLabel.TabIndex = 244
        Me.AtribsLabel.Text = "Atributos"
        '
        'LnhaLabel
        '
        Me.LnhaLabel.AutoSize = True
        Me.LnhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LnhaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LnhaLabel.Location = New System.Drawing.Point(502, 55)
        Me.LnhaLabel.Name = "LnhaLabel"
        Me.LnhaLabel.Size = New System.Drawing.Size(44, 16)
        Me.LnhaLabel.TabIndex = 215
        Me.LnhaLabel.Text = "Linha"
        '
        'Atributo2Label
        '
        Me.Atributo2Label.BackColor = System.Drawing.Color.White
        Me.Atributo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo2Label.Location = New System.Drawing.Point(631, 118)
        Me.Atributo2Label.Name = "Atributo2Label"
        Me.Atributo2Label.Size = New System.Drawing.Size(122, 19)
        Me.Atributo2Label.TabIndex = 216
        Me.Atributo2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VlrLabel
        '
        Me.VlrLabel.AutoSize = True
        Me.VlrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlrLabel.Location = New System.Drawing.Point(132, 175)
        Me.VlrLabel.Name = "VlrLabel"
        Me.VlrLabel.Size = New System.Drawing.Size(41, 16)
        Me.VlrLabel.TabIndex = 241
        Me.VlrLabel.Text = "Valor"
        '
        'LinhaLabel
        '
        Me.LinhaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinhaLabel.Location = New System.Drawing.Point(505, 74)
        Me.LinhaLabel.Name = "LinhaLabel"
        Me.LinhaLabel.Size = New System.Drawing.Size(156, 19)
        Me.LinhaLabel.TabIndex = 217
        '
        'QtdLabel
        '
        Me.QtdLabel.AutoSize = True
        Me.QtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.QtdLabel.Location = New System.Drawing.Point(132, 119)
        Me.QtdLabel.Name = "QtdLabel"
        Me.QtdLabel.Size = New System.Drawing.Size(42, 16)
        Me.QtdLabel.TabIndex = 240
        Me.QtdLabel.Text = "Qtde."
        '
        'VlVdaLabel
        '
        Me.VlVdaLabel.AutoSize = True
        Me.VlVdaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlVdaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlVdaLabel.Location = New System.Drawing.Point(389, 156)
        Me.VlVdaLabel.Name = "VlVdaLabel"
        Me.VlVdaLabel.Size = New System.Drawing.Size(85, 16)
        Me.VlVdaLabel.TabIndex = 239
        Me.VlVdaLabel.Text = "Valor Venda"
        '
        'VlrCmpLabel
        '
        Me.VlrCmpLabel.AutoSize = True
        Me.VlrCmpLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrCmpLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlrCmpLabel.Location = New System.Drawing.Point(387, 100)
        Me.VlrCmpLabel.Name = "VlrCmpLabel"
        Me.VlrCmpLabel.Size = New System.Drawing.Size(95, 16)
        Me.VlrCmpLabel.TabIndex = 238
        Me.VlrCmpLabel.Text = "Valor Compra"
        '
        'Atributo1Label
        '
        Me.Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Atributo1Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Atributo1Label.Location = New System.Drawing.Point(505, 119)
        Me.Atributo1Label.Name = "Atributo1Label"
        Me.Atributo1Label.Size = New System.Drawing.Size(118, 19)
        Me.Atributo1Label.TabIndex = 220
        '
        'DtVLabel
        '
        Me.DtVLabel.AutoSize = True
        Me.DtVLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtVLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DtVLabel.Location = New System.Drawing.Point(175, 156)
        Me.DtVLabel.Name = "DtVLabel"
        Me.DtVLabel.Size = New System.Drawing.Size(93, 16)
        Me.DtVLabel.TabIndex = 237
        Me.DtVLabel.Text = "Ultima Venda"
        '
        'EmbalagemLabel
        '
        Me.EmbalagemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmbalagemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbalagemLabel.Location = New System.Drawing.Point(675, 74)
        Me.EmbalagemLabel.Name = "EmbalagemLabel"
        Me.EmbalagemLabel.Size = New System.Drawing.Size(78, 19)
        Me.EmbalagemLabel.TabIndex = 221
        Me.EmbalagemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DtQLabel
        '
        Me.DtQLabel.AutoSize = True
        Me.DtQLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtQLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DtQLabel.Location = New System.Drawing.Point(175, 100)
        Me.DtQLabel.Name = "DtQLabel"
        Me.DtQLabel.Size = New System.Drawing.Size(103, 16)
        Me.DtQLabel.TabIndex = 236
        Me.DtQLabel.Text = "Ultima Compra"
        '
        'AbcQtdLabel
        '
        Me.AbcQtdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcQtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AbcQtdLabel.Location = New System.Drawing.Point(13, 119)
        Me.AbcQtdLabel.Name = "AbcQtdLabel"
        Me.AbcQtdLabel.Size = New System.Drawing.Size(30, 19)
        Me.AbcQtdLabel.TabIndex = 222
        '
        'AbcVlrLabel
        '
        Me.AbcVlrLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AbcVlrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AbcVlrLabel.Location = New System.Drawing.Point(13, 175)
        Me.AbcVlrLabel.Name = "AbcVlrLabel"
        Me.AbcVlrLabel.Size = New System.Drawing.Size(30, 19)
        Me.AbcVlrLabel.TabIndex = 223
        '
        'RankV_Label
        '
        Me.RankV_Label.AutoSize = True
        Me.RankV_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankV_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RankV_Label.Location = New System.Drawing.Point(49, 156)
        Me.RankV_Label.Name = "RankV_Label"
        Me.RankV_Label.Size = New System.Drawing.Size(60, 16)
        Me.RankV_Label.TabIndex = 234
        Me.RankV_Label.Text = "Ranking"
        '
        'RankQtdLabel
        '
        Me.RankQtdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankQtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankQtdLabel.Location = New System.Drawing.Point(49, 119)
        Me.RankQtdLabel.Name = "RankQtdLabel"
        Me.RankQtdLabel.Size = New System.Drawing.Size(72, 19)
        Me.RankQtdLabel.TabIndex = 224
        '
        'RankQ_Label
        '
        Me.RankQ_Label.AutoSize = True
        Me.RankQ_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankQ_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RankQ_Label.Location = New System.Drawing.Point(49, 100)
        Me.RankQ_Label.Name = "RankQ_Label"
        Me.RankQ_Label.Size = New System.Drawing.Size(60, 16)
        Me.RankQ_Label.TabIndex = 233
        Me.RankQ_Label.Text = "Ranking"
        '
        'RankVlrLabel
        '
        Me.RankVlrLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RankVlrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RankVlrLabel.Location = New System.Drawing.Point(49, 175)
        Me.RankVlrLabel.Name = "RankVlrLabel"
        Me.RankVlrLabel.Size = New System.Drawing.Size(72, 19)
        Me.RankVlrLabel.TabIndex = 225
        '
        'AbcQ_Label
        '
        Me.AbcQ_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AbcQ_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AbcQ_Label.Location = New System.Drawing.Point(12, 100)
        Me.AbcQ_Label.Name = "AbcQ_Label"
        Me.AbcQ_Label.Size = New System.Drawing.Size(37, 19)
        Me.AbcQ_Label.TabIndex = 232
        Me.AbcQ_Label.Text = "ABC"
        '
        'dtCompraLabel
        '
        Me.dtCompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtCompraLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtCompraLabel.Location = New System.Drawing.Point(178, 119)
        Me.dtCompraLabel.Name = "dtCompraLabel"
        Me.dtCompraLabel.Size = New System.Drawing.Size(93, 19)
        Me.dtCompraLabel.TabIndex = 226
        '
        'DiasLabel
        '
        Me.DiasLabel.BackColor = System.Drawing.Color.White
        Me.DiasLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DiasLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasLabel.ForeColor = System.Drawing.Color.Black
        Me.DiasLabel.Location = New System.Drawing.Point(631, 29)
        Me.DiasLabel.Name = "DiasLabel"
        Me.DiasLabel.Size = New System.Drawing.Size(122, 19)
        Me.DiasLabel.TabIndex = 231
        Me.DiasLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VlrCompraLabel
        '
        Me.VlrCompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrCompraLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrCompraLabel.Location = New System.Drawing.Point(391, 119)
        Me.VlrCompraLabel.Name = "VlrCompraLabel"
        Me.VlrCompraLabel.Size = New System.Drawing.Size(102, 19)
        Me.VlrCompraLabel.TabIndex = 227
        Me.VlrCompraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtVendaLabel
        '
        Me.dtVendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dtVendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtVendaLabel.Location = New System.Drawing.Point(178, 175)
        Me.dtVendaLabel.Name = "dtVendaLabel"
        Me.dtVendaLabel.Size = New System.Drawing.Size(93, 19)
        Me.dtVendaLabel.TabIndex = 228
        '
        'VlrVendaLabel
        '
        Me.VlrVendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrVendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrVendaLabel.Location = New System.Drawing.Point(387, 175)
        Me.VlrVendaLabel.Name = "VlrVendaLabel"
        Me.VlrVendaLabel.Size = New System.Drawing.Size(102, 19)
        Me.VlrVendaLabel.TabIndex = 229
        Me.VlrVendaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AbcV_Label
        '
        Me.AbcV_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AbcV_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AbcV_Label.Location = New System.Drawing.Point(10, 156)
        Me.AbcV_Label.Name = "AbcV_Label"
        Me.AbcV_Label.Size = New System.Drawing.Size(37, 19)
        Me.AbcV_Label.TabIndex = 235
        Me.AbcV_Label.Text = "ABC"
        '
        'DscLojaLabel
        '
        Me.DscLojaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DscLojaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DscLojaLabel.ForeColor = System.Drawing.Color.DarkBlue
        Me.DscLojaLabel.Location = New System.Drawing.Point(128, 0)
        Me.DscLojaLabel.Name = "DscLojaLabel"
        Me.DscLojaLabel.Size = New System.Drawing.Size(273, 22)
        Me.DscLojaLabel.TabIndex = 273
        Me.DscLojaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.DscLojaLabel.Visible = False
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(6, 251)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(95, 30)
        Me.F7Button.TabIndex = 206
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(107, 251)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(95, 30)
        Me.F8Button.TabIndex = 207
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(208, 251)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(95, 30)
        Me.F9Button.TabIndex = 208
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(309, 251)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(95, 30)
        Me.F12Button.TabIndex = 209
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'LojaTabControl
        '
        Me.LojaTabControl.AccessibleDescription = ""
        Me.LojaTabControl.AccessibleName = ""
        Me.LojaTabControl.Controls.Add(Me.LojaTabPage0)
        Me.LojaTabControl.Location = New System.Drawing.Point(3, 3)
        Me.LojaTabControl.Name = "LojaTabControl"
        Me.LojaTabControl.SelectedIndex = 0
        Me.LojaTabControl.Size = New System.Drawing.Size(781, 246)
        Me.LojaTabControl.TabIndex = 3
        Me.LojaTabControl.Tag = ""
        '
        'ProdutosDataGridView
        '
        Me.ProdutosDataGridView.AllowUserToAddRows = False
        Me.ProdutosDataGridView.AllowUserToDeleteRows = False
        Me.ProdutosDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.ProdutosDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutosDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutosDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProdutosDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProdutosDataGridView.Enabled = False
        Me.ProdutosDataGridView.Location = New System.Drawing.Point(6, 285)
        Me.ProdutosDataGridView.MultiSelect = False
        Me.ProdutosDataGridView.Name = "ProdutosDataGridView"
        Me.ProdutosDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutosDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle12
        Me.ProdutosDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ProdutosDataGridView.Size = New System.Drawing.Size(769, 273)
        Me.ProdutosDataGridView.TabIndex = 204
        '
        'FormTrans001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.ProdutosDataGridView)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.LojaTabControl)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormTrans001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        Me.LojaTabPage0.ResumeLayout(False)
        Me.LojaTabPage0.PerformLayout()
        Me.LojaTabControl.ResumeLayout(False)
        CType(Me.ProdutosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
