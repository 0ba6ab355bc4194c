Partial Class FormCheckOut
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCheckOut))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NroVendaLabel = New System.Windows.Forms.Label()
        Me.VendLabel = New System.Windows.Forms.Label()
        Me.DtLabel = New System.Windows.Forms.Label()
        Me.NroVendaTextBox = New System.Windows.Forms.TextBox()
        Me.DscVendedorLabel = New System.Windows.Forms.Label()
        Me.DataLabel = New System.Windows.Forms.Label()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.QtdTextBox = New System.Windows.Forms.TextBox()
        Me.ValorTextBox = New System.Windows.Forms.TextBox()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.QtdLabel = New System.Windows.Forms.Label()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.TotalQtdLabel = New System.Windows.Forms.Label()
        Me.Label = New System.Windows.Forms.Label()
        Me.PerDescTotTextBox = New System.Windows.Forms.TextBox()
        Me.VlrDescTLabel = New System.Windows.Forms.Label()
        Me.VlrDescCxTextBox = New System.Windows.Forms.TextBox()
        Me.DinheiroLabel = New System.Windows.Forms.Label()
        Me.LiquidoLabel = New System.Windows.Forms.Label()
        Me.TotalLabel = New System.Windows.Forms.Label()
        Me.PromoLabel = New System.Windows.Forms.Label()
        Me.PercPromoLabel = New System.Windows.Forms.Label()
        Me.PerDescTextBox = New System.Windows.Forms.TextBox()
        Me.TotLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TotalVlrLabel = New System.Windows.Forms.Label()
        Me.TotalPerDescLabel = New System.Windows.Forms.Label()
        Me.TotalVlrDescLabel = New System.Windows.Forms.Label()
        Me.TotalFinalLabel = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.prtDoc = New System.Drawing.Printing.PrintDocument()
        Me.CaixaLabel = New System.Windows.Forms.Label()
        Me.CxLabel = New System.Windows.Forms.Label()
        Me.VendedorTextBox = New System.Windows.Forms.TextBox()
        Me.ItensLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.VlrSubTotalLabel = New System.Windows.Forms.Label()
        Me.DemoLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SubsDetalheButton = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PbmLabel = New System.Windows.Forms.Label()
        Me.ProdutoDataGridView = New MyDataGridView()
        Me.PbmButton = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.FaltaButton = New System.Windows.Forms.Button()
        Me.LogoLabel = New System.Windows.Forms.Label()
        Me.IdentificaCPFButton = New System.Windows.Forms.Button()
        Me.F10Button = New System.Windows.Forms.Button()
        Me.F2Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.F11Button = New System.Windows.Forms.Button()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LabelPerDescCxDin = New System.Windows.Forms.Label()
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Name = "Label6"
        '
        'NroVendaLabel
        '
        resources.ApplyResources(Me.NroVendaLabel, "NroVendaLabel")
        Me.NroVendaLabel.Name = "NroVendaLabel"
        '
        'VendLabel
        '
        resources.ApplyResources(Me.VendLabel, "VendLabel")
        Me.VendLabel.Name = "VendLabel"
        '
        'DtLabel
        '
        resources.ApplyResources(Me.DtLabel, "DtLabel")
        Me.DtLabel.Name = "DtLabel"
        '
        'NroVendaTextBox
        '
        resources.ApplyResources(Me.NroVendaTextBox, "NroVendaTextBox")
        Me.NroVendaTextBox.Name = "NroVendaTextBox"
        '
        'DscVendedorLabel
        '
        resources.ApplyResources(Me.DscVendedorLabel, "DscVendedorLabel")
        Me.DscVendedorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DscVendedorLabel.Name = "DscVendedorLabel"
        '
        'DataLabel
        '
        resources.ApplyResources(Me.DataLabel, "DataLabel")
        Me.DataLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataLabel.Name = "DataLabel"
        '
        'ProdutoTextBox
        '
        resources.ApplyResources(Me.ProdutoTextBox, "ProdutoTextBox")
        Me.ProdutoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        '
        'QtdTextBox
        '
        resources.ApplyResources(Me.QtdTextBox, "QtdTextBox")
        Me.QtdTextBox.Name = "QtdTextBox"
        '
        'ValorTextBox
        '
        resources.ApplyResources(Me.ValorTextBox, "ValorTextBox")
        Me.ValorTextBox.Name = "ValorTextBox"
        '
        'ProdutoLabel
        '
        resources.ApplyResources(Me.ProdutoLabel, "ProdutoLabel")
        Me.ProdutoLabel.Name = "ProdutoLabel"
        '
        'QtdLabel
        '
        resources.ApplyResources(Me.QtdLabel, "QtdLabel")
        Me.QtdLabel.Name = "QtdLabel"
        '
        'ValorLabel
        '
        resources.ApplyResources(Me.ValorLabel, "ValorLabel")
        Me.ValorLabel.Name = "ValorLabel"
        '
        'TotalQtdLabel
        '
        resources.ApplyResources(Me.TotalQtdLabel, "TotalQtdLabel")
        Me.TotalQtdLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalQtdLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.TotalQtdLabel.Name = "TotalQtdLabel"
        '
        'Label
        '
        resources.ApplyResources(Me.Label, "Label")
        Me.Label.Name = "Label"
        '
        'PerDescTotTextBox
        '
        resources.ApplyResources(Me.PerDescTotTextBox, "PerDescTotTextBox")
        Me.PerDescTotTextBox.Name = "PerDescTotTextBox"
        '
        'VlrDescTLabel
        '
        resources.ApplyResources(Me.VlrDescTLabel, "VlrDescTLabel")
        Me.VlrDescTLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrDescTLabel.Name = "VlrDescTLabel"
        '
        'VlrDescCxTextBox
        '
        resources.ApplyResources(Me.VlrDescCxTextBox, "VlrDescCxTextBox")
        Me.VlrDescCxTextBox.Name = "VlrDescCxTextBox"
        '
        'DinheiroLabel
        '
        resources.ApplyResources(Me.DinheiroLabel, "DinheiroLabel")
        Me.DinheiroLabel.Name = "DinheiroLabel"
        '
        'LiquidoLabel
        '
        resources.ApplyResources(Me.LiquidoLabel, "LiquidoLabel")
        Me.LiquidoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LiquidoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LiquidoLabel.Name = "LiquidoLabel"
        '
        'TotalLabel
        '
        resources.ApplyResources(Me.TotalLabel, "TotalLabel")
        Me.TotalLabel.Name = "TotalLabel"
        '
        'PromoLabel
        '
        resources.ApplyResources(Me.PromoLabel, "PromoLabel")
        Me.PromoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PromoLabel.Name = "PromoLabel"
        '
        'PercPromoLabel
        '
        resources.ApplyResources(Me.PercPromoLabel, "PercPromoLabel")
        Me.PercPromoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PercPromoLabel.Name = "PercPromoLabel"
        '
        'PerDescTextBox
        '
        resources.ApplyResources(Me.PerDescTextBox, "PerDescTextBox")
        Me.PerDescTextBox.Name = "PerDescTextBox"
        '
        'TotLabel
        '
        resources.ApplyResources(Me.TotLabel, "TotLabel")
        Me.TotLabel.Name = "TotLabel"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TotalVlrLabel
        '
        resources.ApplyResources(Me.TotalVlrLabel, "TotalVlrLabel")
        Me.TotalVlrLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalVlrLabel.Name = "TotalVlrLabel"
        '
        'TotalPerDescLabel
        '
        resources.ApplyResources(Me.TotalPerDescLabel, "TotalPerDescLabel")
        Me.TotalPerDescLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalPerDescLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.TotalPerDescLabel.Name = "TotalPerDescLabel"
        '
        'TotalVlrDescLabel
        '
        resources.ApplyResources(Me.TotalVlrDescLabel, "TotalVlrDescLabel")
        Me.TotalVlrDescLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalVlrDescLabel.Name = "TotalVlrDescLabel"
        '
        'TotalFinalLabel
        '
        resources.ApplyResources(Me.TotalFinalLabel, "TotalFinalLabel")
        Me.TotalFinalLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TotalFinalLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.TotalFinalLabel.Name = "TotalFinalLabel"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Name = "Label12"
        '
        'CaixaLabel
        '
        resources.ApplyResources(Me.CaixaLabel, "CaixaLabel")
        Me.CaixaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CaixaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CaixaLabel.Name = "CaixaLabel"
        '
        'CxLabel
        '
        resources.ApplyResources(Me.CxLabel, "CxLabel")
        Me.CxLabel.Name = "CxLabel"
        '
        'VendedorTextBox
        '
        Me.VendedorTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.VendedorTextBox, "VendedorTextBox")
        Me.VendedorTextBox.Name = "VendedorTextBox"
        '
        'ItensLabel
        '
        resources.ApplyResources(Me.ItensLabel, "ItensLabel")
        Me.ItensLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ItensLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ItensLabel.Name = "ItensLabel"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'VlrSubTotalLabel
        '
        resources.ApplyResources(Me.VlrSubTotalLabel, "VlrSubTotalLabel")
        Me.VlrSubTotalLabel.BackColor = System.Drawing.Color.White
        Me.VlrSubTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrSubTotalLabel.ForeColor = System.Drawing.Color.MediumBlue
        Me.VlrSubTotalLabel.Name = "VlrSubTotalLabel"
        '
        'DemoLabel
        '
        resources.ApplyResources(Me.DemoLabel, "DemoLabel")
        Me.DemoLabel.ForeColor = System.Drawing.Color.Red
        Me.DemoLabel.Name = "DemoLabel"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Name = "Label8"
        '
        'SubsDetalheButton
        '
        resources.ApplyResources(Me.SubsDetalheButton, "SubsDetalheButton")
        Me.SubsDetalheButton.Name = "SubsDetalheButton"
        Me.SubsDetalheButton.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Name = "Label10"
        '
        'PbmLabel
        '
        resources.ApplyResources(Me.PbmLabel, "PbmLabel")
        Me.PbmLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PbmLabel.Name = "PbmLabel"
        '
        'ProdutoDataGridView
        '
        Me.ProdutoDataGridView.AllowUserToAddRows = False
        Me.ProdutoDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoDataGridView.AllowUserToResizeRows = False
        resources.ApplyResources(Me.ProdutoDataGridView, "ProdutoDataGridView")
        Me.ProdutoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutoDataGridView.BackgroundColor2 = System.Drawing.Color.Empty
        Me.ProdutoDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdutoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProdutoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.ProdutoDataGridView.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.ProdutoDataGridView.MultiSelect = False
        Me.ProdutoDataGridView.Name = "ProdutoDataGridView"
        Me.ProdutoDataGridView.RowHeadersVisible = False
        Me.ProdutoDataGridView.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ProdutoDataGridView.StandardTab = True
        '
        'PbmButton
        '
        resources.ApplyResources(Me.PbmButton, "PbmButton")
        Me.PbmButton.Name = "PbmButton"
        Me.PbmButton.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        resources.ApplyResources(Me.F12Button, "F12Button")
        Me.F12Button.Name = "F12Button"
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        resources.ApplyResources(Me.F9Button, "F9Button")
        Me.F9Button.Name = "F9Button"
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'FaltaButton
        '
        resources.ApplyResources(Me.FaltaButton, "FaltaButton")
        Me.FaltaButton.Name = "FaltaButton"
        Me.FaltaButton.UseVisualStyleBackColor = True
        '
        'LogoLabel
        '
        resources.ApplyResources(Me.LogoLabel, "LogoLabel")
        Me.LogoLabel.BackColor = System.Drawing.Color.White
        Me.LogoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LogoLabel.Name = "LogoLabel"
        '
        'IdentificaCPFButton
        '
        resources.ApplyResources(Me.IdentificaCPFButton, "IdentificaCPFButton")
        Me.IdentificaCPFButton.Name = "IdentificaCPFButton"
        Me.IdentificaCPFButton.UseVisualStyleBackColor = True
        '
        'F10Button
        '
        resources.ApplyResources(Me.F10Button, "F10Button")
        Me.F10Button.Name = "F10Button"
        Me.F10Button.UseCompatibleTextRendering = True
        Me.F10Button.UseVisualStyleBackColor = True
        '
        'F2Button
        '
        resources.ApplyResources(Me.F2Button, "F2Button")
        Me.F2Button.Name = "F2Button"
        Me.F2Button.UseCompatibleTextRendering = True
        Me.F2Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        resources.ApplyResources(Me.F8Button, "F8Button")
        Me.F8Button.Name = "F8Button"
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        resources.ApplyResources(Me.F7Button, "F7Button")
        Me.F7Button.Name = "F7Button"
        Me.F7Button.UseCompatibleTextRendering = True
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        resources.ApplyResources(Me.F6Button, "F6Button")
        Me.F6Button.ForeColor = System.Drawing.Color.Black
        Me.F6Button.Image = My.Resources.Resources.cancela
        Me.F6Button.Name = "F6Button"
        Me.F6Button.UseCompatibleTextRendering = True
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        resources.ApplyResources(Me.F5Button, "F5Button")
        Me.F5Button.Image = My.Resources.Resources.posicao1
        Me.F5Button.Name = "F5Button"
        Me.F5Button.UseCompatibleTextRendering = True
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        resources.ApplyResources(Me.F4Button, "F4Button")
        Me.F4Button.BackColor = System.Drawing.SystemColors.Control
        Me.F4Button.ForeColor = System.Drawing.SystemColors.WindowText
        Me.F4Button.Name = "F4Button"
        Me.F4Button.UseCompatibleTextRendering = True
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        resources.ApplyResources(Me.F3Button, "F3Button")
        Me.F3Button.Name = "F3Button"
        Me.F3Button.UseCompatibleTextRendering = True
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'F11Button
        '
        resources.ApplyResources(Me.F11Button, "F11Button")
        Me.F11Button.Name = "F11Button"
        Me.F11Button.UseVisualStyleBackColor = True
        '
        'LogoPictureBox
        '
        resources.ApplyResources(Me.LogoPictureBox, "LogoPictureBox")
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.TabStop = False
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Name = "Label11"
        '
        'LabelPerDescCxDin
        '
        resources.ApplyResources(Me.LabelPerDescCxDin, "LabelPerDescCxDin")
        Me.LabelPerDescCxDin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelPerDescCxDin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelPerDescCxDin.Name = "LabelPerDescCxDin"
        '
        'FormCheckOut
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.LabelPerDescCxDin)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.PbmButton)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.SubsDetalheButton)
        Me.Controls.Add(Me.FaltaButton)
        Me.Controls.Add(Me.ProdutoDataGridView)
        Me.Controls.Add(Me.LogoLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.IdentificaCPFButton)
        Me.Controls.Add(Me.LiquidoLabel)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.F10Button)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.VlrSubTotalLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ItensLabel)
        Me.Controls.Add(Me.VendedorTextBox)
        Me.Controls.Add(Me.CaixaLabel)
        Me.Controls.Add(Me.CxLabel)
        Me.Controls.Add(Me.F2Button)
        Me.Controls.Add(Me.TotLabel)
        Me.Controls.Add(Me.PerDescTextBox)
        Me.Controls.Add(Me.PercPromoLabel)
        Me.Controls.Add(Me.PromoLabel)
        Me.Controls.Add(Me.TotalLabel)
        Me.Controls.Add(Me.VlrDescCxTextBox)
        Me.Controls.Add(Me.VlrDescTLabel)
        Me.Controls.Add(Me.PerDescTotTextBox)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.ValorLabel)
        Me.Controls.Add(Me.QtdLabel)
        Me.Controls.Add(Me.ProdutoLabel)
        Me.Controls.Add(Me.ValorTextBox)
        Me.Controls.Add(Me.QtdTextBox)
        Me.Controls.Add(Me.ProdutoTextBox)
        Me.Controls.Add(Me.DataLabel)
        Me.Controls.Add(Me.DscVendedorLabel)
        Me.Controls.Add(Me.NroVendaTextBox)
        Me.Controls.Add(Me.DtLabel)
        Me.Controls.Add(Me.VendLabel)
        Me.Controls.Add(Me.NroVendaLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TotalFinalLabel)
        Me.Controls.Add(Me.TotalVlrDescLabel)
        Me.Controls.Add(Me.TotalPerDescLabel)
        Me.Controls.Add(Me.TotalVlrLabel)
        Me.Controls.Add(Me.TotalQtdLabel)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.F11Button)
        Me.Controls.Add(Me.DemoLabel)
        Me.Controls.Add(Me.PbmLabel)
        Me.Controls.Add(Me.DinheiroLabel)
        Me.KeyPreview = True
        Me.Name = "FormCheckOut"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.ProdutoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents NroVendaLabel As Label
    Friend WithEvents VendLabel As Label
    Friend WithEvents DtLabel As Label
    Friend WithEvents NroVendaTextBox As TextBox
    Friend WithEvents DscVendedorLabel As Label
    Friend WithEvents DataLabel As Label
End Class
