' Builds one more store page at run time. MontaTela appends a TabPage to LojaTabControl and
' creates a fixed set of controls: caption labels, value labels, two divider strips and one text
' box. Each control is placed at hard-coded pixel coordinates and then attached to the new page.
' The page's index, read right after it is added, sets both the page Name and which entry of
' _arrDscLoja becomes its hidden description. Every page gets controls with the same Name strings,
' so a control is unique only within its own page, and code that reads or fills a value must first
' pick the page and then look the control up by Name. The Boolean result reports success; any
' exception is shown in a message box and returns False.
Imports Apoio
Imports Almevik
Imports System.Data.SqlClient
Imports Componentes
Imports Conexao
Imports Procura
Imports Auxiliares

Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once the page is added, all its controls are attached and the page is titled;
    ''' returns False after showing the error if any step throws. Each call adds exactly one page,
    ''' so repeated calls build one tab per call, in call order. It reads _sLojaDestino, _sNroDia,
    ''' _sNroDiasVda and _arrDscLoja at the moment of the call, so these must already hold the
    ''' values for the page being added.
    ''' </summary>
    Private Function MontaTela() As Boolean

        ' Zero-based position of the page this call adds. It gets its real value only after the
        ' Add below, and both the page Name and the _arrDscLoja lookup depend on it.
        Dim vNroTab As Integer = 0

        Dim LojaMkTextBox As New MaskedTextBox

        ' All controls are locals. Once the method returns, the only path to any of them is the
        ' new page's Controls collection, searched by the Name string each one is given below, so
        ' those Name strings are the real contract with any code that later fills in values.
        Dim AtribsLabel As New Label
        Dim Atributo1Label As New Label
        Dim Atributo2Label As New Label
        Dim DscLojaLabel As New Label
        Dim DtQLabel As New Label
        Dim DtVLabel As New Label
        Dim dtCompraLabel As New Label
        Dim dtVendaLabel As New Label
        Dim EmbalagemLabel As New Label
        Dim EstoqueLabel As New Label
        Dim EstoqLabel As New Label
        Dim FabricanteLabel As New Label
        Dim ProdutoLabel As New Label
        Dim InfLabel As New Label
        Dim InformadaLabel As New Label
        Dim LinhaLabel As New Label
        Dim LnhaLabel As New Label
        Dim MinimoLabel As New Label
        Dim MinLabel As New Label
        Dim PendLabel As New Label
        Dim PendenteLabel As New Label
        Dim QtdLabel As New Label
        Dim VlVdaLabel As New Label
        Dim VlrCmpLabel As New Label
        Dim VlrCompraLabel As New Label
        Dim VlrVendaLabel As New Label
        Dim VlrLabel As New Label

        Dim CurvaABCLabel As New Label

        Dim DiasLabel As New Label
        Dim DLabel As New Label
        Dim DemMultLabel As New Label
        Dim MargemLabel As New Label
        Dim DemandaLabel As New Label
        Dim DemLabel As New Label
        ' Label47, Label49, Label1, Label2, Label3, Label5 and Label13 have generic names. On
        ' screen they are told apart only by their Text, or, for Label1 and Label2, by their shape
        ' and position.
        Dim Label47 As New Label
        Dim Label49 As New Label
        Dim RankQtdLabel As New Label
        Dim RankQ_Label As New Label
        Dim RankV_Label As New Label
        Dim RankVlrLabel As New Label
        Dim AbcQtdLabel As New Label
        Dim AbcVlrLabel As New Label
        Dim AbcV_Label As New Label
        Dim ProdLabel As New Label
        Dim Label1 As New Label
        Dim Label2 As New Label
        Dim Label3 As New Label
        Dim ExcessoLabel As New Label
        Dim Label5 As New Label
        Dim EmbLabel As New Label
        Dim DestinoLabel As New Label
        Dim Label13 As New Label
        ' The only editable control on the page. Every other control is a Label, which the user
        ' can neither type into nor move focus onto.
        Dim TransferirTextBox As New TextBox

        Try
            ' Starts as False, so any exit before the final assignment reports failure. In VB,
            ' assigning to the function name sets the return value without leaving the method.
            MontaTela = False
            ' The page is added before any control is built. If a later step throws, the page
            ' stays in LojaTabControl anyway; since controls are attached only in the block near
            ' the end, an error before that block leaves the page empty and untitled.
            LojaTabControl.TabPages.Add(New TabPage)
            ' Count - 1 is the index of the page just appended. For example, with two pages
            ' already present, the Add makes three and vNroTab becomes 2.
            vNroTab = LojaTabControl.TabPages().Count - 1
            ' Kept as a direct reference so the rest of the method does not index the tab
            ' collection again.
            Dim MinhaTabPage As TabPage = LojaTabControl.TabPages(vNroTab)
            'DscLojaLabel
            DscLojaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            ' Nearly every text control uses bold Arial 9.75 pt. The final CType(0, Byte) is the
            ' GDI character-set argument of this Font constructor overload.
            DscLojaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DscLojaLabel.ForeColor = System.Drawing.Color.DarkBlue
            DscLojaLabel.Location = New System.Drawing.Point(128, 0)
            DscLojaLabel.Name = "DscLojaLabel"
            DscLojaLabel.Size = New System.Drawing.Size(273, 22)
            DscLojaLabel.TabIndex = 273
            DscLojaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            ' Hidden. Its text, set at the end from _arrDscLoja, travels with the page but is not
            ' displayed, and it can still be read through the page's Controls("DscLojaLabel").
            DscLojaLabel.Visible = False
            'PendLabel
            PendLabel.AutoSize = True
            PendLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' Captions share the colour built from RGB 192, 0, 0. The nested CType calls only
            ' widen each Byte to the Integer that FromArgb expects.
            PendLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            PendLabel.Location = New System.Drawing.Point(531, 7)
            PendLabel.Name = "PendLabel"
            PendLabel.Size = New System.Drawing.Size(69, 16)
            PendLabel.TabIndex = 267
            PendLabel.Text = "Pendente"
            'PendenteLabel
            PendenteLabel.BackColor = System.Drawing.Color.White
            PendenteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            PendenteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' Layout rule used throughout: a caption sits above its value box. Here the caption is
            ' at y 7 and the value at y 29, 22 pixels lower. The lower rows repeat this with
            ' captions at y 55, 100 and 156 and their boxes at y 74, 119 and 175.
            PendenteLabel.Location = New System.Drawing.Point(534, 29)
            PendenteLabel.Name = "PendenteLabel"
            PendenteLabel.Size = New System.Drawing.Size(75, 19)
            PendenteLabel.TabIndex = 266
            PendenteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight

            ' Label13 captions DemMultLabel. It sits at x 422, right of the Demanda column, which
            ' starts at x 334.
            Label13.AutoSize = True
            Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            Label13.Location = New System.Drawing.Point(422, 55)
            Label13.Name = "Label13"
            Label13.Size = New System.Drawing.Size(55, 16)
            Label13.TabIndex = 265
            Label13.Text = "x Dia(s)"
            ' The value box for the x Dia(s) caption. It has no BackColor, so it keeps the page's
            ' control colour, while boxes given White stand out as white fields. Its Text is left
            ' empty here.
            DemMultLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            DemMultLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DemMultLabel.Location = New System.Drawing.Point(425, 74)
            DemMultLabel.Name = "DemMultLabel"
            DemMultLabel.Size = New System.Drawing.Size(64, 19)
            DemMultLabel.TabIndex = 264
            DemMultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            ' Demanda value box, 64 pixels wide from x 337 to 401. That leaves a gap before
            ' DemMultLabel at x 425 on the same row.
            DemandaLabel.BackColor = System.Drawing.Color.White
            DemandaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            DemandaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DemandaLabel.Location = New System.Drawing.Point(337, 74)
            DemandaLabel.Name = "DemandaLabel"
            DemandaLabel.Size = New System.Drawing.Size(64, 19)
            DemandaLabel.TabIndex = 263
            DemandaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            DemLabel.AutoSize = True
            DemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DemLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            DemLabel.Location = New System.Drawing.Point(334, 55)
            DemLabel.Name = "DemLabel"
            DemLabel.Size = New System.Drawing.Size(69, 16)
            DemLabel.TabIndex = 262
            DemLabel.Text = "Demanda"
            Label49.AutoSize = True
            Label49.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label49.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            Label49.Location = New System.Drawing.Point(243, 55)
            Label49.Name = "Label49"
            Label49.Size = New System.Drawing.Size(60, 16)
            Label49.TabIndex = 261
            Label49.Text = "Margem"
            Label47.AutoSize = True
            Label47.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label47.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            Label47.Location = New System.Drawing.Point(12, 55)
            Label47.Name = "Label47"
            Label47.Size = New System.Drawing.Size(76, 16)
            Label47.TabIndex = 260
            Label47.Text = "Fabricante"
            ' Margem value box, x 246 to 317, between the Fabricante box, which ends at x 224, and
            ' the Demanda box.
            MargemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            MargemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            MargemLabel.Location = New System.Drawing.Point(246, 74)
            MargemLabel.Name = "MargemLabel"
            MargemLabel.Size = New System.Drawing.Size(71, 19)
            MargemLabel.TabIndex = 259
            MargemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            ' Fabricante value box, 211 wide, spanning x 13 to 224 on the second row at y 74.
            FabricanteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            FabricanteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            FabricanteLabel.Location = New System.Drawing.Point(13, 74)
            FabricanteLabel.Name = "FabricanteLabel"
            FabricanteLabel.Size = New System.Drawing.Size(211, 19)
            FabricanteLabel.TabIndex = 258
            FabricanteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            ' The widest value box, x 13 to 403. It stops just before the Estoque column at x 422
            ' on the same y 29 row.
            ProdutoLabel.BackColor = System.Drawing.Color.White
            ProdutoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            ProdutoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ProdutoLabel.Location = New System.Drawing.Point(13, 29)
            ProdutoLabel.Name = "ProdutoLabel"
            ProdutoLabel.Size = New System.Drawing.Size(390, 19)
            ProdutoLabel.TabIndex = 257
            ProdutoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            ' Label2 and Label1 are 2-pixel-high, 774-wide sunken strips that draw horizontal
            ' rules at y 235 and y 213. Anchoring Top, Left and Right makes them stretch or shrink
            ' with the page width instead of staying 774 wide.
            Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Label2.Location = New System.Drawing.Point(-1, 235)
            Label2.Name = "Label2"
            Label2.Size = New System.Drawing.Size(774, 2)
            Label2.TabIndex = 211
            'DLabel
            DLabel.AutoSize = True
            DLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ' DLabel captions DiasLabel at (631, 29), the box that receives the _sNroDia /
            ' _sNroDiasVda text at the end.
            DLabel.Location = New System.Drawing.Point(628, 7)
            DLabel.Name = "DLabel"
            DLabel.Size = New System.Drawing.Size(35, 16)
            DLabel.TabIndex = 256
            DLabel.Text = "Dias"
            'MinimoLabel
            MinimoLabel.BackColor = System.Drawing.Color.White
            MinimoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            MinimoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' Bottom-row box under the Minimo caption at y 156. It lines up at x 289 with
            ' InformadaLabel in the row above, so the two form one column.
            MinimoLabel.Location = New System.Drawing.Point(289, 175)
            MinimoLabel.Name = "MinimoLabel"
            MinimoLabel.Size = New System.Drawing.Size(72, 19)
            MinimoLabel.TabIndex = 254
            MinimoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'MinLabel
            MinLabel.AutoSize = True
            MinLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            MinLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            MinLabel.Location = New System.Drawing.Point(294, 156)
            MinLabel.Name = "MinLabel"
            MinLabel.Size = New System.Drawing.Size(55, 16)
            MinLabel.TabIndex = 253
            MinLabel.Text = "Minimo"
            'InformadaLabel
            InformadaLabel.BackColor = System.Drawing.Color.White
            InformadaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            InformadaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' Informada value box, 72 wide at x 289. It shares its column with MinimoLabel below
            ' it.
            InformadaLabel.Location = New System.Drawing.Point(289, 119)
            InformadaLabel.Name = "InformadaLabel"
            InformadaLabel.Size = New System.Drawing.Size(72, 19)
            InformadaLabel.TabIndex = 252
            InformadaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'InfLabel
            InfLabel.AutoSize = True
            InfLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            InfLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            InfLabel.Location = New System.Drawing.Point(288, 100)
            InfLabel.Name = "InfLabel"
            InfLabel.Size = New System.Drawing.Size(73, 16)
            InfLabel.TabIndex = 251
            InfLabel.Text = "Informada"
            'Label1
            Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Label1.Location = New System.Drawing.Point(0, 213)
            Label1.Name = "Label1"
            Label1.Size = New System.Drawing.Size(774, 2)
            Label1.TabIndex = 210
            'ProdLabel
            ProdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ProdLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ProdLabel.Location = New System.Drawing.Point(13, 9)
            ProdLabel.Name = "ProdLabel"
            ProdLabel.Size = New System.Drawing.Size(75, 20)
            ProdLabel.TabIndex = 212
            ProdLabel.Text = "Produto"
            'EstoqueLabel
            EstoqueLabel.BackColor = System.Drawing.Color.White
            EstoqueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            EstoqueLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' Estoque value box, x 422 to 514, in the top row next to Pendente at x 534 and Dias
            ' at x 631.
            EstoqueLabel.Location = New System.Drawing.Point(422, 29)
            EstoqueLabel.Name = "EstoqueLabel"
            EstoqueLabel.Size = New System.Drawing.Size(92, 19)
            EstoqueLabel.TabIndex = 248
            EstoqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'EstoqLabel
            EstoqLabel.AutoSize = True
            EstoqLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            EstoqLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            EstoqLabel.Location = New System.Drawing.Point(419, 7)
            EstoqLabel.Name = "EstoqLabel"
            EstoqLabel.Size = New System.Drawing.Size(58, 16)
            EstoqLabel.TabIndex = 247
            EstoqLabel.Text = "Estoque"
            'EmbLabel
            EmbLabel.AutoSize = True
            EmbLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            EmbLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            EmbLabel.Location = New System.Drawing.Point(672, 55)
            EmbLabel.Name = "EmbLabel"
            EmbLabel.Size = New System.Drawing.Size(84, 16)
            EmbLabel.TabIndex = 213
            EmbLabel.Text = "Embalagem"
            'AtribsLabel
            AtribsLabel.AutoSize = True
            AtribsLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            AtribsLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ' The Atributos caption spans two boxes side by side: Atributo1Label at x 505, 118
            ' wide, and Atributo2Label at x 631, 122 wide.
            AtribsLabel.Location = New System.Drawing.Point(505, 100)
            AtribsLabel.Name = "AtribsLabel"
            AtribsLabel.Size = New System.Drawing.Size(64, 16)
            AtribsLabel.TabIndex = 244
            AtribsLabel.Text = "Atributos"
            'LnhaLabel
            LnhaLabel.AutoSize = True
            LnhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            LnhaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            LnhaLabel.Location = New System.Drawing.Point(502, 55)
            LnhaLabel.Name = "LnhaLabel"
            LnhaLabel.Size = New System.Drawing.Size(44, 16)
            LnhaLabel.TabIndex = 215
            LnhaLabel.Text = "Linha"
            'Atributo2Label
            Atributo2Label.BackColor = System.Drawing.Color.White
            Atributo2Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Atributo2Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Atributo2Label.Location = New System.Drawing.Point(631, 118)
            Atributo2Label.Name = "Atributo2Label"
            Atributo2Label.Size = New System.Drawing.Size(122, 19)
            Atributo2Label.TabIndex = 216
            Atributo2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'VlrLabel
            VlrLabel.AutoSize = True
            VlrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            VlrLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ' Row labels rather than column captions. Qtde. at y 119 and Valor at y 168 sit just
            ' right of the ranking boxes, which end at x 121 (49 + 72). They mark the row built
            ' around the Ultima Compra and Valor Compra boxes and the row built around Ultima
            ' Venda and Valor Venda.
            VlrLabel.Location = New System.Drawing.Point(132, 168)
            VlrLabel.Name = "VlrLabel"
            VlrLabel.Size = New System.Drawing.Size(41, 16)
            VlrLabel.TabIndex = 241
            VlrLabel.Text = "Valor"
            'LinhaLabel
            LinhaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            LinhaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' LinhaLabel has no TextAlign, so it keeps the Label default of top-left, unlike the
            ' right-aligned numeric boxes.
            LinhaLabel.Location = New System.Drawing.Point(505, 74)
            LinhaLabel.Name = "LinhaLabel"
            LinhaLabel.Size = New System.Drawing.Size(156, 19)
            LinhaLabel.TabIndex = 217
            'QtdLabel
            QtdLabel.AutoSize = True
            QtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            QtdLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            QtdLabel.Location = New System.Drawing.Point(132, 119)
            QtdLabel.Name = "QtdLabel"
            QtdLabel.Size = New System.Drawing.Size(42, 16)
            QtdLabel.TabIndex = 240
            QtdLabel.Text = "Qtde."
            'VlVdaLabel
            VlVdaLabel.AutoSize = True
            VlVdaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            VlVdaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ' Valor Venda caption at x 389, y 156, two pixels right of its box at x 387, y 175.
            VlVdaLabel.Location = New System.Drawing.Point(389, 156)
            VlVdaLabel.Name = "VlVdaLabel"
            VlVdaLabel.Size = New System.Drawing.Size(85, 16)
            VlVdaLabel.TabIndex = 239
            VlVdaLabel.Text = "Valor Venda"
            'VlrCmpLabel
            VlrCmpLabel.AutoSize = True
            VlrCmpLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            VlrCmpLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ' Valor Compra caption at x 387. Its box, VlrCompraLabel, starts at x 391 and is 102
            ' wide.
            VlrCmpLabel.Location = New System.Drawing.Point(387, 100)
            VlrCmpLabel.Name = "VlrCmpLabel"
            VlrCmpLabel.Size = New System.Drawing.Size(95, 16)
            VlrCmpLabel.TabIndex = 238
            VlrCmpLabel.Text = "Valor Compra"
            'Atributo1Label
            Atributo1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Atributo1Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Atributo1Label.Location = New System.Drawing.Point(505, 119)
            Atributo1Label.Name = "Atributo1Label"
            Atributo1Label.Size = New System.Drawing.Size(118, 19)
            Atributo1Label.TabIndex = 220
            'DtVLabel
            DtVLabel.AutoSize = True
            DtVLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DtVLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            DtVLabel.Location = New System.Drawing.Point(175, 156)
            DtVLabel.Name = "DtVLabel"
            DtVLabel.Size = New System.Drawing.Size(93, 16)
            DtVLabel.TabIndex = 237
            DtVLabel.Text = "Ultima Venda"
            'EmbalagemLabel
            EmbalagemLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            EmbalagemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            EmbalagemLabel.Location = New System.Drawing.Point(675, 74)
            EmbalagemLabel.Name = "EmbalagemLabel"
            EmbalagemLabel.Size = New System.Drawing.Size(78, 19)
            EmbalagemLabel.TabIndex = 221
            EmbalagemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'DtQLabel
            DtQLabel.AutoSize = True
            DtQLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DtQLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            DtQLabel.Location = New System.Drawing.Point(175, 100)
            DtQLabel.Name = "DtQLabel"
            DtQLabel.Size = New System.Drawing.Size(103, 16)
            DtQLabel.TabIndex = 236
            DtQLabel.Text = "Ultima Compra"
            'AbcQtdLabel
            AbcQtdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            AbcQtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            AbcQtdLabel.Location = New System.Drawing.Point(13, 119)
            AbcQtdLabel.Name = "AbcQtdLabel"
            AbcQtdLabel.Size = New System.Drawing.Size(30, 19)
            AbcQtdLabel.TabIndex = 222
            'AbcVlrLabel
            AbcVlrLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            AbcVlrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            AbcVlrLabel.Location = New System.Drawing.Point(13, 175)
            AbcVlrLabel.Name = "AbcVlrLabel"
            AbcVlrLabel.Size = New System.Drawing.Size(30, 19)
            AbcVlrLabel.TabIndex = 223
            'RankV_Label
            RankV_Label.AutoSize = True
            RankV_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            RankV_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            RankV_Label.Location = New System.Drawing.Point(49, 156)
            RankV_Label.Name = "RankV_Label"
            RankV_Label.Size = New System.Drawing.Size(60, 16)
            RankV_Label.TabIndex = 234
            RankV_Label.Text = "Ranking"
            'RankQtdLabel
            RankQtdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            RankQtdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            RankQtdLabel.Location = New System.Drawing.Point(49, 119)
            RankQtdLabel.Name = "RankQtdLabel"
            RankQtdLabel.Size = New System.Drawing.Size(72, 19)
            RankQtdLabel.TabIndex = 224
            'RankQ_Label
            RankQ_Label.AutoSize = True
            RankQ_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            RankQ_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            RankQ_Label.Location = New System.Drawing.Point(49, 100)
            RankQ_Label.Name = "RankQ_Label"
            RankQ_Label.Size = New System.Drawing.Size(60, 16)
            RankQ_Label.TabIndex = 233
            RankQ_Label.Text = "Ranking"
            'RankVlrLabel
            RankVlrLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            RankVlrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            RankVlrLabel.Location = New System.Drawing.Point(49, 175)
            RankVlrLabel.Name = "RankVlrLabel"
            RankVlrLabel.Size = New System.Drawing.Size(72, 19)
            RankVlrLabel.TabIndex = 225
            'CurvaABCLabel
            CurvaABCLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            CurvaABCLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            CurvaABCLabel.Location = New System.Drawing.Point(12, 100)
            ' The Name string, which is what Controls(...) lookups match, is AbcQ_Label, not the
            ' variable name. A search for CurvaABCLabel on this page finds nothing, while a search
            ' for AbcQ_Label returns this caption.
            CurvaABCLabel.Name = "AbcQ_Label"
            CurvaABCLabel.Size = New System.Drawing.Size(37, 19)
            CurvaABCLabel.TabIndex = 232
            CurvaABCLabel.Text = "ABC"
            'dtCompraLabel
            dtCompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            dtCompraLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            dtCompraLabel.Location = New System.Drawing.Point(178, 119)
            dtCompraLabel.Name = "dtCompraLabel"
            dtCompraLabel.Size = New System.Drawing.Size(93, 19)
            dtCompraLabel.TabIndex = 226
            'DiasLabel
            DiasLabel.BackColor = System.Drawing.Color.White
            DiasLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            DiasLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DiasLabel.ForeColor = System.Drawing.Color.Black
            ' DiasLabel is the one value box with an explicit black ForeColor and centred text.
            ' Its 122-pixel width holds the combined "days / sales days" string set at the end.
            DiasLabel.Location = New System.Drawing.Point(631, 29)
            DiasLabel.Name = "DiasLabel"
            DiasLabel.Size = New System.Drawing.Size(122, 19)
            DiasLabel.TabIndex = 231
            DiasLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            'VlrCompraLabel
            VlrCompraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            VlrCompraLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            VlrCompraLabel.Location = New System.Drawing.Point(391, 119)
            VlrCompraLabel.Name = "VlrCompraLabel"
            VlrCompraLabel.Size = New System.Drawing.Size(102, 19)
            VlrCompraLabel.TabIndex = 227
            VlrCompraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'dtVendaLabel
            dtVendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            dtVendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' dtVendaLabel sits directly under dtCompraLabel at the same x 178 and width 93, so
            ' the two dates form one column.
            dtVendaLabel.Location = New System.Drawing.Point(178, 175)
            dtVendaLabel.Name = "dtVendaLabel"
            dtVendaLabel.Size = New System.Drawing.Size(93, 19)
            dtVendaLabel.TabIndex = 228
            'VlrVendaLabel
            VlrVendaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            VlrVendaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            VlrVendaLabel.Location = New System.Drawing.Point(387, 175)
            VlrVendaLabel.Name = "VlrVendaLabel"
            VlrVendaLabel.Size = New System.Drawing.Size(102, 19)
            VlrVendaLabel.TabIndex = 229
            VlrVendaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'AbcV_Label
            AbcV_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            AbcV_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            AbcV_Label.Location = New System.Drawing.Point(10, 156)
            AbcV_Label.Name = "AbcV_Label"
            AbcV_Label.Size = New System.Drawing.Size(37, 19)
            AbcV_Label.TabIndex = 235
            AbcV_Label.Text = "ABC"
            'Label3
            Label3.AutoSize = True
            Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ' The Excesso row sits at y 185 to 187. That is below the value row at y 175 and above
            ' the first divider at y 213.
            Label3.Location = New System.Drawing.Point(505, 187)
            Label3.Name = "Label3"
            Label3.Size = New System.Drawing.Size(59, 16)
            Label3.TabIndex = 268
            Label3.Text = "Excesso"
            'ExcessoLabel
            ExcessoLabel.BackColor = System.Drawing.Color.White
            ExcessoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            ExcessoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' Excesso value box, 80 wide, spanning x 563 to 643.
            ExcessoLabel.Location = New System.Drawing.Point(563, 185)
            ExcessoLabel.Name = "ExcessoLabel"
            ExcessoLabel.Size = New System.Drawing.Size(80, 20)
            ExcessoLabel.TabIndex = 269
            ExcessoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            'Label5
            Label5.AutoSize = True
            Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
            ' The "/" at x 649 sits between ExcessoLabel, which ends at x 643, and the text box,
            ' which starts at x 665. It visually pairs the shown excess with the number typed next
            ' to it.
            Label5.Location = New System.Drawing.Point(649, 185)
            Label5.Name = "Label5"
            Label5.Size = New System.Drawing.Size(12, 16)
            Label5.TabIndex = 270
            Label5.Text = "/"
            'TransferirTextBox
            TransferirTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
            ' Same 80-pixel width as ExcessoLabel. It spans x 665 to 745 on the same y 185 row.
            TransferirTextBox.Location = New System.Drawing.Point(665, 185)
            TransferirTextBox.Name = "TransferirTextBox"
            TransferirTextBox.Size = New System.Drawing.Size(80, 22)
            ' Label1 also has TabIndex 210, but labels never receive focus. Focus order on the
            ' page is therefore set by this text box alone.
            TransferirTextBox.TabIndex = 210
            'DestinoLabel
            DestinoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            DestinoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DestinoLabel.ForeColor = System.Drawing.Color.DarkBlue
            ' Dark-blue centred box at (508, 150), 249 x 29, above the Excesso row. Its Text is
            ' not set here.
            DestinoLabel.Location = New System.Drawing.Point(508, 150)
            DestinoLabel.Name = "DestinoLabel"
            DestinoLabel.Size = New System.Drawing.Size(249, 29)
            DestinoLabel.TabIndex = 272
            DestinoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            'MinhaTabPage
            MinhaTabPage.BackColor = System.Drawing.Color.Transparent
            MinhaTabPage.BackColor = System.Drawing.SystemColors.Control
            ' A control appears, and can be found by Controls(name), only if it is added here. A
            ' control created above but left out of this list stays invisible and cannot be
            ' reached once the method returns.
            MinhaTabPage.Controls.Add(ProdutoLabel)
            MinhaTabPage.Controls.Add(ProdLabel)
            MinhaTabPage.Controls.Add(EstoqLabel)
            MinhaTabPage.Controls.Add(EstoqueLabel)
            MinhaTabPage.Controls.Add(PendLabel)
            MinhaTabPage.Controls.Add(PendenteLabel)
            MinhaTabPage.Controls.Add(DiasLabel)
            MinhaTabPage.Controls.Add(DLabel)
            MinhaTabPage.Controls.Add(FabricanteLabel)
            MinhaTabPage.Controls.Add(Label47)
            MinhaTabPage.Controls.Add(DemandaLabel)
            MinhaTabPage.Controls.Add(DemLabel)
            MinhaTabPage.Controls.Add(Label49)
            MinhaTabPage.Controls.Add(MargemLabel)
            MinhaTabPage.Controls.Add(Label13)
            MinhaTabPage.Controls.Add(DemMultLabel)
            MinhaTabPage.Controls.Add(LnhaLabel)
            MinhaTabPage.Controls.Add(LinhaLabel)
            MinhaTabPage.Controls.Add(EmbLabel)
            MinhaTabPage.Controls.Add(EmbalagemLabel)
            MinhaTabPage.Controls.Add(AbcQtdLabel)
            MinhaTabPage.Controls.Add(CurvaABCLabel)
            MinhaTabPage.Controls.Add(QtdLabel)
            MinhaTabPage.Controls.Add(DtQLabel)
            MinhaTabPage.Controls.Add(dtCompraLabel)
            MinhaTabPage.Controls.Add(InfLabel)
            MinhaTabPage.Controls.Add(InformadaLabel)
            MinhaTabPage.Controls.Add(VlrCmpLabel)
            MinhaTabPage.Controls.Add(VlrCompraLabel)
            MinhaTabPage.Controls.Add(AtribsLabel)
            MinhaTabPage.Controls.Add(Atributo1Label)
            MinhaTabPage.Controls.Add(Atributo2Label)
            MinhaTabPage.Controls.Add(AbcV_Label)
            MinhaTabPage.Controls.Add(AbcVlrLabel)
            MinhaTabPage.Controls.Add(RankQtdLabel)
            MinhaTabPage.Controls.Add(RankQ_Label)
            MinhaTabPage.Controls.Add(RankV_Label)
            MinhaTabPage.Controls.Add(RankVlrLabel)
            MinhaTabPage.Controls.Add(VlrLabel)
            MinhaTabPage.Controls.Add(DtVLabel)
            MinhaTabPage.Controls.Add(dtVendaLabel)
            MinhaTabPage.Controls.Add(Label49)
            MinhaTabPage.Controls.Add(MinimoLabel)
            MinhaTabPage.Controls.Add(MinLabel)
            MinhaTabPage.Controls.Add(VlVdaLabel)
            MinhaTabPage.Controls.Add(VlrVendaLabel)
            MinhaTabPage.Controls.Add(Label3)
            MinhaTabPage.Controls.Add(ExcessoLabel)
            MinhaTabPage.Controls.Add(Label5)
            MinhaTabPage.Controls.Add(TransferirTextBox)
            MinhaTabPage.Controls.Add(DestinoLabel)
            MinhaTabPage.Controls.Add(Label1)
            MinhaTabPage.Controls.Add(Label2)
            MinhaTabPage.Controls.Add(DscLojaLabel)
            ' The page Name is built from the index, for example LojaTabPage2 for the third page.
            ' It is fixed here, so it records the position the page had when it was created.
            MinhaTabPage.Name = "LojaTabPage" & CStr(vNroTab)
            ' The tab caption is "Loja " followed by _sLojaDestino. For example, a value of "12"
            ' gives the tab text "Loja 12"; an empty value leaves "Loja " with a trailing space.
            MinhaTabPage.Text = "Loja " & _sLojaDestino
            ' Found by the Name given above. The string indexer of ControlCollection returns
            ' Nothing when no Name matches, so renaming DiasLabel without changing this key makes
            ' the .Text access throw, and the Catch then reports it. The & operator joins the two
            ' values, so "30" and "90" give "30 / 90".
            MinhaTabPage.Controls("DiasLabel").Text = _sNroDia & " / " & _sNroDiasVda
            ' Entry vNroTab of _arrDscLoja is used, so the descriptions must be stored in tab
            ' order with one entry per page, including this one. When the third page is added,
            ' entry 2 must exist; otherwise the index error goes to the Catch after the page and
            ' its controls are already in place, leaving DscLojaLabel without text.
            MinhaTabPage.Controls("DscLojaLabel").Text = _arrDscLoja(vNroTab)

            ' Reached only when every step above has completed.
            MontaTela = True

        Catch ex As Exception
            ' The form is passed as owner, so the box opens over it. Only ex.Message is shown; the
            ' exception type and stack trace are not kept or rethrown.
            MessageBox.Show(Me, ex.Message, "Erro MontaTab", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Set again even though it was already False from the start, so the caller gets False
            ' wherever the exception arose.
            MontaTela = False
        End Try

    End Function

End Class
