Partial Class FormSistema
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSistema))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        '
        'AtuPmuIpiTextBox
        '
        Me.AtuPmuIpiTextBox.Location = New System.Drawing.Point(244, 394)
        Me.AtuPmuIpiTextBox.MaxLength = 1
        Me.AtuPmuIpiTextBox.Name = "AtuPmuIpiTextBox"
        Me.AtuPmuIpiTextBox.Size = New System.Drawing.Size(40, 21)
        Me.AtuPmuIpiTextBox.TabIndex = 19
        Me.AtuPmuIpiTextBox.Text = "S"
        Me.AtuPmuIpiTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label237
        '
        Me.Label237.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label237.Location = New System.Drawing.Point(11, 396)
        Me.Label237.Name = "Label237"
        Me.Label237.Size = New System.Drawing.Size(226, 17)
        Me.Label237.TabIndex = 35
        Me.Label237.Text = "Atualiza Custo com IPI"
        Me.Label237.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AtuPmuSubsTextBox
        '
        Me.AtuPmuSubsTextBox.Location = New System.Drawing.Point(244, 369)
        Me.AtuPmuSubsTextBox.MaxLength = 1
        Me.AtuPmuSubsTextBox.Name = "AtuPmuSubsTextBox"
        Me.AtuPmuSubsTextBox.Size = New System.Drawing.Size(40, 21)
        Me.AtuPmuSubsTextBox.TabIndex = 17
        Me.AtuPmuSubsTextBox.Text = "S"
        Me.AtuPmuSubsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label238
        '
        Me.Label238.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label238.Location = New System.Drawing.Point(11, 371)
        Me.Label238.Name = "Label238"
        Me.Label238.Size = New System.Drawing.Size(225, 17)
        Me.Label238.TabIndex = 30
        Me.Label238.Text = "Atualiza Custo com Substituição"
        Me.Label238.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AtuPmuDescTextBox
        '
        Me.AtuPmuDescTextBox.Location = New System.Drawing.Point(244, 345)
        Me.AtuPmuDescTextBox.MaxLength = 1
        Me.AtuPmuDescTextBox.Name = "AtuPmuDescTextBox"
        Me.AtuPmuDescTextBox.Size = New System.Drawing.Size(40, 21)
        Me.AtuPmuDescTextBox.TabIndex = 15
        Me.AtuPmuDescTextBox.Text = "S"
        Me.AtuPmuDescTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label239
        '
        Me.Label239.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label239.Location = New System.Drawing.Point(11, 347)
        Me.Label239.Name = "Label239"
        Me.Label239.Size = New System.Drawing.Size(226, 17)
        Me.Label239.TabIndex = 25
        Me.Label239.Text = "Atualiza Custo com Desconto"
        Me.Label239.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AtuValIpiTextBox
        '
        Me.AtuValIpiTextBox.Location = New System.Drawing.Point(244, 296)
        Me.AtuValIpiTextBox.MaxLength = 1
        Me.AtuValIpiTextBox.Name = "AtuValIpiTextBox"
        Me.AtuValIpiTextBox.Size = New System.Drawing.Size(40, 21)
        Me.AtuValIpiTextBox.TabIndex = 12
        Me.AtuValIpiTextBox.Text = "N"
        Me.AtuValIpiTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label236
        '
        Me.Label236.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label236.Location = New System.Drawing.Point(11, 298)
        Me.Label236.Name = "Label236"
        Me.Label236.Size = New System.Drawing.Size(227, 17)
        Me.Label236.TabIndex = 16
        Me.Label236.Text = "Atualiza Valor com IPI"
        Me.Label236.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AtuValSubsTextBox
        '
        Me.AtuValSubsTextBox.Location = New System.Drawing.Point(244, 271)
        Me.AtuValSubsTextBox.MaxLength = 1
        Me.AtuValSubsTextBox.Name = "AtuValSubsTextBox"
        Me.AtuValSubsTextBox.Size = New System.Drawing.Size(40, 21)
        Me.AtuValSubsTextBox.TabIndex = 10
        Me.AtuValSubsTextBox.Text = "N"
        Me.AtuValSubsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label235
        '
        Me.Label235.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label235.Location = New System.Drawing.Point(11, 273)
        Me.Label235.Name = "Label235"
        Me.Label235.Size = New System.Drawing.Size(226, 17)
        Me.Label235.TabIndex = 11
        Me.Label235.Text = "Atualiza Valor com Substituição"
        Me.Label235.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AtuValDescTextBox
        '
        Me.AtuValDescTextBox.Location = New System.Drawing.Point(244, 246)
        Me.AtuValDescTextBox.MaxLength = 1
        Me.AtuValDescTextBox.Name = "AtuValDescTextBox"
        Me.AtuValDescTextBox.Size = New System.Drawing.Size(40, 21)
        Me.AtuValDescTextBox.TabIndex = 9
        Me.AtuValDescTextBox.Text = "N"
        Me.AtuValDescTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label234
        '
        Me.Label234.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label234.Location = New System.Drawing.Point(11, 248)
        Me.Label234.Name = "Label234"
        Me.Label234.Size = New System.Drawing.Size(227, 17)
        Me.Label234.TabIndex = 6
        Me.Label234.Text = "Atualiza Valor com Desconto"
        Me.Label234.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RecepcaoIdentificaTextBox
        '
        Me.RecepcaoIdentificaTextBox.Location = New System.Drawing.Point(244, 221)
        Me.RecepcaoIdentificaTextBox.MaxLength = 200
        Me.RecepcaoIdentificaTextBox.Name = "RecepcaoIdentificaTextBox"
        Me.RecepcaoIdentificaTextBox.Size = New System.Drawing.Size(117, 21)
        Me.RecepcaoIdentificaTextBox.TabIndex = 7
        '
        'Label109
        '
        Me.Label109.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label109.Location = New System.Drawing.Point(11, 223)
        Me.Label109.Name = "Label109"
        Me.Label109.Size = New System.Drawing.Size(227, 17)
        Me.Label109.TabIndex = 3
        Me.Label109.Text = "Identificação com Código"
        Me.Label109.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label110
        '
        Me.Label110.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label110.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label110.Location = New System.Drawing.Point(11, 200)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(360, 17)
        Me.Label110.TabIndex = 1
        Me.Label110.Text = "Recepção"
        Me.Label110.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label339
        '
        Me.Label339.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label339.Location = New System.Drawing.Point(629, 109)
        Me.Label339.Name = "Label339"
        Me.Label339.Size = New System.Drawing.Size(34, 17)
        Me.Label339.TabIndex = 45
        Me.Label339.Text = "(S/N)"
        Me.Label339.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColunaImpostoTextBox
        '
        Me.ColunaImpostoTextBox.Location = New System.Drawing.Point(585, 107)
        Me.ColunaImpostoTextBox.MaxLength = 1
        Me.ColunaImpostoTextBox.Name = "ColunaImpostoTextBox"
        Me.ColunaImpostoTextBox.Size = New System.Drawing.Size(40, 21)
        Me.ColunaImpostoTextBox.TabIndex = 26
        Me.ColunaImpostoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label340
        '
        Me.Label340.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label340.Location = New System.Drawing.Point(384, 109)
        Me.Label340.Name = "Label340"
        Me.Label340.Size = New System.Drawing.Size(169, 17)
        Me.Label340.TabIndex = 44
        Me.Label340.Text = "Coluna Imposto"
        Me.Label340.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label338
        '
        Me.Label338.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label338.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label338.Location = New System.Drawing.Point(384, 84)
        Me.Label338.Name = "Label338"
        Me.Label338.Size = New System.Drawing.Size(360, 17)
        Me.Label338.TabIndex = 43
        Me.Label338.Text = "Rentabilidade"
        Me.Label338.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label258
        '
        Me.Label258.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label258.Location = New System.Drawing.Point(619, 57)
        Me.Label258.Name = "Label258"
        Me.Label258.Size = New System.Drawing.Size(40, 17)
        Me.Label258.TabIndex = 42
        Me.Label258.Text = "(V/C)"
        Me.Label258.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AvaliacaoTextBox
        '
        Me.AvaliacaoTextBox.Location = New System.Drawing.Point(585, 55)
        Me.AvaliacaoTextBox.MaxLength = 1
        Me.AvaliacaoTextBox.Name = "AvaliacaoTextBox"
        Me.AvaliacaoTextBox.Size = New System.Drawing.Size(26, 21)
        Me.AvaliacaoTextBox.TabIndex = 24
        '
        'Label257
        '
        Me.Label257.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label257.Location = New System.Drawing.Point(384, 57)
        Me.Label257.Name = "Label257"
        Me.Label257.Size = New System.Drawing.Size(188, 17)
        Me.Label257.TabIndex = 41
        Me.Label257.Text = "Avaliação"
        Me.Label257.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColPra102TextBox
        '
        Me.ColPra102TextBox.Location = New System.Drawing.Point(585, 30)
        Me.ColPra102TextBox.MaxLength = 200
        Me.ColPra102TextBox.Name = "ColPra102TextBox"
        Me.ColPra102TextBox.Size = New System.Drawing.Size(154, 21)
        Me.ColPra102TextBox.TabIndex = 22
        '
        'Label131
        '
        Me.Label131.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label131.Location = New System.Drawing.Point(384, 32)
        Me.Label131.Name = "Label131"
        Me.Label131.Size = New System.Drawing.Size(188, 17)
        Me.Label131.TabIndex = 40
        Me.Label131.Text = "ColPra102"
        Me.Label131.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label132
        '
        Me.Label132.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label132.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label132.Location = New System.Drawing.Point(384, 8)
        Me.Label132.Name = "Label132"
        Me.Label132.Size = New System.Drawing.Size(360, 17)
        Me.Label132.TabIndex = 39
        Me.Label132.Text = "Relatório"
        Me.Label132.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToledoExecutavelTextBox
        '
        Me.ToledoExecutavelTextBox.Location = New System.Drawing.Point(585, 196)
        Me.ToledoExecutavelTextBox.MaxLength = 200
        Me.ToledoExecutavelTextBox.Name = "ToledoExecutavelTextBox"
        Me.ToledoExecutavelTextBox.Size = New System.Drawing.Size(154, 21)
        Me.ToledoExecutavelTextBox.TabIndex = 29
        '
        'ToledoArquivoSaidaTextBox
        '
        Me.ToledoArquivoSaidaTextBox.Location = New System.Drawing.Point(585, 169)
        Me.ToledoArquivoSaidaTextBox.MaxLength = 200
        Me.ToledoArquivoSaidaTextBox.Name = "ToledoArquivoSaidaTextBox"
        Me.ToledoArquivoSaidaTextBox.Size = New System.Drawing.Size(154, 21)
        Me.ToledoArquivoSaidaTextBox.TabIndex = 27
        '
        'ToledoLayoutComboBox
        '
        Me.ToledoLayoutComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToledoLayoutComboBox.FormattingEnabled = True
        Me.ToledoLayoutComboBox.Items.AddRange(New Object() {"1", "2"})
        Me.ToledoLayoutComboBox.Location = New System.Drawing.Point(585, 223)
        Me.ToledoLayoutComboBox.Name = "ToledoLayoutComboBox"
        Me.ToledoLayoutComboBox.Size = New System.Drawing.Size(48, 23)
        Me.ToledoLayoutComboBox.TabIndex = 31
        '
        'Label151
        '
        Me.Label151.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label151.Location = New System.Drawing.Point(384, 225)
        Me.Label151.Name = "Label151"
        Me.Label151.Size = New System.Drawing.Size(192, 17)
        Me.Label151.TabIndex = 49
        Me.Label151.Text = "Layout"
        Me.Label151.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label146
        '
        Me.Label146.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label146.Location = New System.Drawing.Point(384, 198)
        Me.Label146.Name = "Label146"
        Me.Label146.Size = New System.Drawing.Size(192, 17)
        Me.Label146.TabIndex = 48
        Me.Label146.Text = "Executável"
        Me.Label146.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label147
        '
        Me.Label147.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label147.Location = New System.Drawing.Point(384, 171)
        Me.Label147.Name = "Label147"
        Me.Label147.Size = New System.Drawing.Size(192, 17)
        Me.Label147.TabIndex = 47
        Me.Label147.Text = "Arquivo de Produtos"
        Me.Label147.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label148
        '
        Me.Label148.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label148.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label148.Location = New System.Drawing.Point(384, 149)
        Me.Label148.Name = "Label148"
        Me.Label148.Size = New System.Drawing.Size(360, 17)
        Me.Label148.TabIndex = 46
        Me.Label148.Text = "Toledo"
        Me.Label148.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label279
        '
        Me.Label279.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label279.Location = New System.Drawing.Point(706, 351)
        Me.Label279.Name = "Label279"
        Me.Label279.Size = New System.Drawing.Size(34, 17)
        Me.Label279.TabIndex = 54
        Me.Label279.Text = "(S/N)"
        Me.Label279.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BloqueioTextBox
        '
        Me.BloqueioTextBox.Location = New System.Drawing.Point(660, 349)
        Me.BloqueioTextBox.MaxLength = 1
        Me.BloqueioTextBox.Name = "BloqueioTextBox"
        Me.BloqueioTextBox.Size = New System.Drawing.Size(40, 21)
        Me.BloqueioTextBox.TabIndex = 34
        Me.BloqueioTextBox.Text = "N"
        Me.BloqueioTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label280
        '
        Me.Label280.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label280.Location = New System.Drawing.Point(384, 351)
        Me.Label280.Name = "Label280"
        Me.Label280.Size = New System.Drawing.Size(234, 17)
        Me.Label280.TabIndex = 53
        Me.Label280.Text = "Bloqueio de Linha SEM Autorização"
        Me.Label280.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label281
        '
        Me.Label281.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label281.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label281.Location = New System.Drawing.Point(384, 326)
        Me.Label281.Name = "Label281"
        Me.Label281.Size = New System.Drawing.Size(360, 17)
        Me.Label281.TabIndex = 52
        Me.Label281.Text = "Vendedor"
        Me.Label281.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AlteraValorTextBox
        '
        Me.AlteraValorTextBox.Location = New System.Drawing.Point(585, 283)
        Me.AlteraValorTextBox.MaxLength = 200
        Me.AlteraValorTextBox.Name = "AlteraValorTextBox"
        Me.AlteraValorTextBox.Size = New System.Drawing.Size(154, 21)
        Me.AlteraValorTextBox.TabIndex = 32
        '
        'Label118
        '
        Me.Label118.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label118.Location = New System.Drawing.Point(384, 285)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(188, 17)
        Me.Label118.TabIndex = 51
        Me.Label118.Text = "Alteração de Valor"
        Me.Label118.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label119
        '
        Me.Label119.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label119.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label119.Location = New System.Drawing.Point(384, 262)
        Me.Label119.Name = "Label119"
        Me.Label119.Size = New System.Drawing.Size(360, 17)
        Me.Label119.TabIndex = 50
        Me.Label119.Text = "Valor"
        Me.Label119.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label314
        '
        Me.Label314.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label314.Location = New System.Drawing.Point(376, 5)
        Me.Label314.Name = "Label314"
        Me.Label314.Size = New System.Drawing.Size(2, 459)
        Me.Label314.TabIndex = 55
        '
        'Label315
        '
        Me.Label315.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label315.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label315.Location = New System.Drawing.Point(749, 5)
        Me.Label315.Name = "Label315"
        Me.Label315.Size = New System.Drawing.Size(2, 459)
        Me.Label315.TabIndex = 56
        '
        'Label316
        '
        Me.Label316.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label316.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label316.Location = New System.Drawing.Point(5, 5)
        Me.Label316.Name = "Label316"
        Me.Label316.Size = New System.Drawing.Size(2, 459)
        Me.Label316.TabIndex = 57
        '
        'Label317
        '
        Me.Label317.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label317.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label317.Location = New System.Drawing.Point(6, 462)
        Me.Label317.Name = "Label317"
        Me.Label317.Size = New System.Drawing.Size(745, 2)
        Me.Label317.TabIndex = 58
        '
        'Label318
        '
        Me.Label318.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label318.Location = New System.Drawing.Point(5, 5)
        Me.Label318.Name = "Label318"
        Me.Label318.Size = New System.Drawing.Size(746, 2)
        Me.Label318.TabIndex = 59
        '
        'Terminal
        '
        Me.Terminal.Controls.Add(Me.Label355)
        Me.Terminal.Controls.Add(Me.PesquisaOrcTextBox)
        Me.Terminal.Controls.Add(Me.Label353)
        Me.Terminal.Controls.Add(Me.Label354)
        Me.Terminal.Controls.Add(Me.llblConfigurarERPParceiros)
        Me.Terminal.Controls.Add(Me.LabelEconomiaCupomOpcao)
        Me.Terminal.Controls.Add(Me.TextBoxEconomiaCupom)
        Me.Terminal.Controls.Add(Me.LabelEconomiaCupom)
        Me.Terminal.Controls.Add(Me.Label310)
        Me.Terminal.Controls.Add(Me.Label307)
        Me.Terminal.Controls.Add(Me.Label308)
        Me.Terminal.Controls.Add(Me.TicketDescTextBox)
        Me.Terminal.Controls.Add(Me.Label309)
        Me.Terminal.Controls.Add(Me.Label296)
        Me.Terminal.Controls.Add(Me.Label294)
        Me.Terminal.Controls.Add(Me.CartaoQuitadoTextBox)
        Me.Terminal.Controls.Add(Me.Label295)
        Me.Terminal.Controls.Add(Me.ValorCpfTextBox)
        Me.Terminal.Controls.Add(Me.Label293)
        Me.Terminal.Controls.Add(Me.llblConfigurareCommerce)
        Me.Terminal.Controls.Add(Me.SSLTextBox)
        Me.Terminal.Controls.Add(Me.Label208)
        Me.Terminal.Controls.Add(Me.ImpressoraTextBox)
        Me.Terminal.Controls.Add(Me.ImpressaoDataGridView)
        Me.Terminal.Controls.Add(Me.EndProdComboBox)
        Me.Terminal.Controls.Add(Me.Label211)
        Me.Terminal.Controls.Add(Me.Label212)
        Me.Terminal.Controls.Add(Me.Label213)
        Me.Terminal.Controls.Add(Me.ImpressaoButton)
        Me.Terminal.Controls.Add(Me.llblConfigurarNFe)
        Me.Terminal.Controls.Add(Me.MsgValidadeTextBox)
        Me.Terminal.Controls.Add(Me.MsgCopiaTextBox)
        Me.Terminal.Controls.Add(Me.MsgPadraoTextBox)
        Me.Terminal.Controls.Add(Me.Label185)
        Me.Terminal.Controls.Add(Me.Label186)
        Me.Terminal.Controls.Add(Me.Label187)
        Me.Terminal.Controls.Add(Me.Label188)
        Me.Terminal.Controls.Add(Me.llblConfigurarTEF)
        Me.Terminal.Controls.Add(Me.llblConfigurarPBM)
        Me.Terminal.Controls.Add(Me.Label173)
        Me.Terminal.Controls.Add(Me.enderecodependenteTextBox)
        Me.Terminal.Controls.Add(Me.Label150)
        Me.Terminal.Controls.Add(Me.ASemEstoqueTextBox)
        Me.Terminal.Controls.Add(Me.Label204)
        Me.Terminal.Controls.Add(Me.GeralIdentificaTextBox)
        Me.Terminal.Controls.Add(Me.Label112)
        Me.Terminal.Controls.Add(Me.Label201)
        Me.Terminal.Controls.Add(Me.TipoBarraTextBox)
        Me.Terminal.Controls.Add(Me.Label200)
        Me.Terminal.Controls.Add(Me.Label199)
        Me.Terminal.Controls.Add(Me.Label198)
        Me.Terminal.Controls.Add(Me.Label197)
        Me.Terminal.Controls.Add(Me.Label196)
        Me.Terminal.Controls.Add(Me.Label195)
        Me.Terminal.Controls.Add(Me.Label194)
        Me.Terminal.Location = New System.Drawing.Point(4, 24)
        Me.Terminal.Name = "Terminal"
        Me.Terminal.Padding = New System.Windows.Forms.Padding(3)
        Me.Terminal.Size = New System.Drawing.Size(755, 468)
        Me.Terminal.TabIndex = 11
        Me.Terminal.Text = "Terminais"
        Me.Terminal.UseVisualStyleBackColor = True
        '
        'Label355
        '
        Me.Label355.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label355.Location = New System.Drawing.Point(258, 419)
        Me.Label355.Name = "Label355"
        Me.Label355.Size = New System.Drawing.Size(38, 17)
        Me.Label355.TabIndex = 30
        Me.Label355.Text = "(S/N)"
        Me.Label355.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PesquisaOrcTextBox
        '
        Me.PesquisaOrcTextBox.Location = New System.Drawing.Point(214, 417)
        Me.PesquisaOrcTextBox.MaxLength = 200
        Me.PesquisaOrcTextBox.Name = "PesquisaOrcTextBox"
        Me.PesquisaOrcTextBox.Size = New System.Drawing.Size(38, 21)
        Me.PesquisaOrcTextBox.TabIndex = 29
        '
        'Label353
        '
        Me.Label353.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label353.Location = New System.Drawing.Point(10, 417)
        Me.Label353.Name = "Label353"
        Me.Label353.Size = New System.Drawing.Size(188, 17)
        Me.Label353.TabIndex = 28
        Me.Label353.Text = "Pesquisa Orçamento"
        Me.Label353.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label354
        '
        Me.Label354.BackColor = System.Drawing.Color.Transparent
        Me.Label354.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label354.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label354.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label354.Location = New System.Drawing.Point(10, 389)
        Me.Label354.Name = "Label354"
        Me.Label354.Size = New System.Drawing.Size(357, 17)
        Me.Label354.TabIndex = 27
        Me.Label354.Text = "Orçamento"
        Me.Label354.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llblConfigurarERPParceiros
        '
        Me.llblConfigurarERPParceiros.AutoSize = True
        Me.llblConfigurarERPParceiros.Location = New System.Drawing.Point(387, 431)
        Me.llblConfigurarERPParceiros.Name = "llblConfigurarERPParceiros"
        Me.llblConfigurarERPParceiros.Size = New System.Drawing.Size(152, 15)
        Me.llblConfigurarERPParceiros.TabIndex = 49
        Me.llblConfigurarERPParceiros.TabStop = True
        Me.llblConfigurarERPParceiros.Text = "Configurar ERP Parceiros"
        '
        'LabelEconomiaCupomOpcao
        '
        Me.LabelEconomiaCupomOpcao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEconomiaCupomOpcao.Location = New System.Drawing.Point(330, 353)
        Me.LabelEconomiaCupomOpcao.Name = "LabelEconomiaCupomOpcao"
        Me.LabelEconomiaCupomOpcao.Size = New System.Drawing.Size(38, 17)
        Me.LabelEconomiaCupomOpcao.TabIndex = 26
        Me.LabelEconomiaCupomOpcao.Text = "(S/N)"
        Me.LabelEconomiaCupomOpcao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBoxEconomiaCupom
        '
        Me.TextBoxEconomiaCupom.Location = New System.Drawing.Point(283, 350)
        Me.TextBoxEconomiaCupom.MaxLength = 200
        Me.TextBoxEconomiaCupom.Name = "TextBoxEconomiaCupom"
        Me.TextBoxEconomiaCupom.Size = New System.Drawing.Size(40, 21)
        Me.TextBoxEconomiaCupom.TabIndex = 25
        '
        'LabelEconomiaCupom
        '
        Me.LabelEconomiaCupom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEconomiaCupom.Location = New System.Drawing.Point(14, 353)
        Me.LabelEconomiaCupom.Name = "LabelEconomiaCupom"
        Me.LabelEconomiaCupom.Size = New System.Drawing.Size(221, 17)
        Me.LabelEconomiaCupom.TabIndex = 24
        Me.LabelEconomiaCupom.Text = "Mensagem de Economia Cupom"
        Me.LabelEconomiaCupom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label310
        '
        Me.Label310.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label310.Location = New System.Drawing.Point(269, 300)
        Me.Label310.Name = "Label310"
        Me.Label310.Size = New System.Drawing.Size(60, 17)
        Me.Label310.TabIndex = 21
        Me.Label310.Text = "(S/N/P)"
        Me.Label310.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label307
        '
        Me.Label307.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label307.Location = New System.Drawing.Point(707, 321)
        Me.Label307.Name = "Label307"
        Me.Label307.Size = New System.Drawing.Size(34, 17)
        Me.Label307.TabIndex = 44
        Me.Label307.Text = "(S/N)"
        Me.Label307.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label308
        '
        Me.Label308.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label308.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label308.Location = New System.Drawing.Point(388, 287)
        Me.Label308.Name = "Label308"
        Me.Label308.Size = New System.Drawing.Size(353, 17)
        Me.Label308.TabIndex = 41
        Me.Label308.Text = "Ticket-Orçamento"
        Me.Label308.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TicketDescTextBox
        '
        Me.TicketDescTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TicketDescTextBox.Location = New System.Drawing.Point(647, 319)
        Me.TicketDescTextBox.MaxLength = 1
        Me.TicketDescTextBox.Name = "TicketDescTextBox"
        Me.TicketDescTextBox.Size = New System.Drawing.Size(51, 21)
        Me.TicketDescTextBox.TabIndex = 43
        '
        'Label309
        '
        Me.Label309.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label309.Location = New System.Drawing.Point(390, 321)
        Me.Label309.Name = "Label309"
        Me.Label309.Size = New System.Drawing.Size(222, 17)
        Me.Label309.TabIndex = 42
        Me.Label309.Text = "Coluna Desconto %"
        Me.Label309.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label296
        '
        Me.Label296.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label296.Location = New System.Drawing.Point(330, 220)
        Me.Label296.Name = "Label296"
        Me.Label296.Size = New System.Drawing.Size(34, 17)
        Me.Label296.TabIndex = 15
        Me.Label296.Text = "(S/N)"
        Me.Label296.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label294
        '
        Me.Label294.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label294.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label294.Location = New System.Drawing.Point(11, 190)
        Me.Label294.Name = "Label294"
        Me.Label294.Size = New System.Drawing.Size(353, 17)
        Me.Label294.TabIndex = 12
        Me.Label294.Text = "Financeiro"
        Me.Label294.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CartaoQuitadoTextBox
        '
        Me.CartaoQuitadoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CartaoQuitadoTextBox.Location = New System.Drawing.Point(270, 217)
        Me.CartaoQuitadoTextBox.MaxLength = 1
        Me.CartaoQuitadoTextBox.Name = "CartaoQuitadoTextBox"
        Me.CartaoQuitadoTextBox.Size = New System.Drawing.Size(51, 21)
        Me.CartaoQuitadoTextBox.TabIndex = 14
        '
        'Label295
        '
        Me.Label295.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label295.Location = New System.Drawing.Point(13, 219)
        Me.Label295.Name = "Label295"
        Me.Label295.Size = New System.Drawing.Size(222, 17)
        Me.Label295.TabIndex = 13
        Me.Label295.Text = "Cartão Quitado Automaticamente "
        Me.Label295.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ValorCpfTextBox
        '
        Me.ValorCpfTextBox.Location = New System.Drawing.Point(283, 324)
        Me.ValorCpfTextBox.MaxLength = 200
        Me.ValorCpfTextBox.Name = "ValorCpfTextBox"
        Me.ValorCpfTextBox.Size = New System.Drawing.Size(88, 21)
        Me.ValorCpfTextBox.TabIndex = 23
        Me.ValorCpfTextBox.Text = "0,00"
        Me.ValorCpfTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label293
        '
        Me.Label293.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label293.Location = New System.Drawing.Point(17, 325)
        Me.Label293.Name = "Label293"
        Me.Label293.Size = New System.Drawing.Size(250, 17)
        Me.Label293.TabIndex = 22
        Me.Label293.Text = "Valor de Venda para Identificar CNPJ / CPF"
        Me.Label293.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llblConfigurareCommerce
        '
        Me.llblConfigurareCommerce.AutoSize = True
        Me.llblConfigurareCommerce.Location = New System.Drawing.Point(387, 411)
        Me.llblConfigurareCommerce.Name = "llblConfigurareCommerce"
        Me.llblConfigurareCommerce.Size = New System.Drawing.Size(140, 15)
        Me.llblConfigurareCommerce.TabIndex = 48
        Me.llblConfigurareCommerce.TabStop = True
        Me.llblConfigurareCommerce.Text = "Configurar eCommerce"
        '
        'SSLTextBox
        '
        Me.SSLTextBox.Location = New System.Drawing.Point(210, 160)
        Me.SSLTextBox.MaxLength = 1
        Me.SSLTextBox.Name = "SSLTextBox"
        Me.SSLTextBox.Size = New System.Drawing.Size(157, 21)
        Me.SSLTextBox.TabIndex = 11
        '
        'Label208
        '
        Me.Label208.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label208.Location = New System.Drawing.Point(13, 162)
        Me.Label208.Name = "Label208"
        Me.Label208.Size = New System.Drawing.Size(192, 17)
        Me.Label208.TabIndex = 10
        Me.Label208.Text = "SSL (S/N)"
        Me.Label208.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImpressoraTextBox
        '
        Me.ImpressoraTextBox.Location = New System.Drawing.Point(532, 67)
        Me.ImpressoraTextBox.MaxLength = 100
        Me.ImpressoraTextBox.Name = "ImpressoraTextBox"
        Me.ImpressoraTextBox.Size = New System.Drawing.Size(208, 21)
        Me.ImpressoraTextBox.TabIndex = 35
        '
        'ImpressaoDataGridView
        '
        Me.ImpressaoDataGridView.AllowUserToAddRows = False
        Me.ImpressaoDataGridView.AllowUserToResizeRows = False
        Me.ImpressaoDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ImpressaoDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImpressaoDataGridView.CausesValidation = False
        Me.ImpressaoDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ImpressaoDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9})
        Me.ImpressaoDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ImpressaoDataGridView.Location = New System.Drawing.Point(384, 125)
        Me.ImpressaoDataGridView.Name = "ImpressaoDataGridView"
        Me.ImpressaoDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpressaoDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ImpressaoDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ImpressaoDataGridView.Size = New System.Drawing.Size(357, 94)
        Me.ImpressaoDataGridView.TabIndex = 37
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "DSC_SECAO"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Endereço"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Width = 150
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Impressora"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Width = 200
        '
        'EndProdComboBox
        '
        Me.EndProdComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EndProdComboBox.FormattingEnabled = True
        Me.EndProdComboBox.Location = New System.Drawing.Point(532, 40)
        Me.EndProdComboBox.Name = "EndProdComboBox"
        Me.EndProdComboBox.Size = New System.Drawing.Size(208, 23)
        Me.EndProdComboBox.TabIndex = 33
        '
        'Label211
        '
        Me.Label211.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label211.Location = New System.Drawing.Point(383, 67)
        Me.Label211.Name = "Label211"
        Me.Label211.Size = New System.Drawing.Size(143, 17)
        Me.Label211.TabIndex = 34
        Me.Label211.Text = "Impressora"
        Me.Label211.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label212
        '
        Me.Label212.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label212.Location = New System.Drawing.Point(383, 42)
        Me.Label212.Name = "Label212"
        Me.Label212.Size = New System.Drawing.Size(143, 17)
        Me.Label212.TabIndex = 32
        Me.Label212.Text = "Endereço"
        Me.Label212.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label213
        '
        Me.Label213.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label213.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label213.Location = New System.Drawing.Point(383, 18)
        Me.Label213.Name = "Label213"
        Me.Label213.Size = New System.Drawing.Size(357, 17)
        Me.Label213.TabIndex = 31
        Me.Label213.Text = "Impressão por Endereço"
        Me.Label213.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImpressaoButton
        '
        Me.ImpressaoButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ImpressaoButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ImpressaoButton.Image = CType(resources.GetObject("ImpressaoButton.Image"), System.Drawing.Image)
        Me.ImpressaoButton.Location = New System.Drawing.Point(606, 93)
        Me.ImpressaoButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ImpressaoButton.Name = "ImpressaoButton"
        Me.ImpressaoButton.Size = New System.Drawing.Size(134, 27)
        Me.ImpressaoButton.TabIndex = 36
        Me.ImpressaoButton.Text = "Adiciona"
        Me.ImpressaoButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ImpressaoButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ImpressaoButton.UseVisualStyleBackColor = True
        '
        'llblConfigurarNFe
        '
        Me.llblConfigurarNFe.AutoSize = True
        Me.llblConfigurarNFe.Location = New System.Drawing.Point(387, 348)
        Me.llblConfigurarNFe.Name = "llblConfigurarNFe"
        Me.llblConfigurarNFe.Size = New System.Drawing.Size(91, 15)
        Me.llblConfigurarNFe.TabIndex = 45
        Me.llblConfigurarNFe.TabStop = True
        Me.llblConfigurarNFe.Text = "Configurar NFe"
        '
        'MsgValidadeTextBox
        '
        Me.MsgValidadeTextBox.Location = New System.Drawing.Point(210, 136)
        Me.MsgValidadeTextBox.MaxLength = 200
        Me.MsgValidadeTextBox.Name = "MsgValidadeTextBox"
        Me.MsgValidadeTextBox.Size = New System.Drawing.Size(157, 21)
        Me.MsgValidadeTextBox.TabIndex = 9
        '
        'MsgCopiaTextBox
        '
        Me.MsgCopiaTextBox.Location = New System.Drawing.Point(210, 112)
        Me.MsgCopiaTextBox.MaxLength = 1
        Me.MsgCopiaTextBox.Name = "MsgCopiaTextBox"
        Me.MsgCopiaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.MsgCopiaTextBox.TabIndex = 7
        '
        'MsgPadraoTextBox
        '
        Me.MsgPadraoTextBox.Location = New System.Drawing.Point(210, 89)
        Me.MsgPadraoTextBox.MaxLength = 1
        Me.MsgPadraoTextBox.Name = "MsgPadraoTextBox"
        Me.MsgPadraoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.MsgPadraoTextBox.TabIndex = 5
        '
        'Label185
        '
        Me.Label185.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label185.Location = New System.Drawing.Point(13, 138)
        Me.Label185.Name = "Label185"
        Me.Label185.Size = New System.Drawing.Size(192, 17)
        Me.Label185.TabIndex = 8
        Me.Label185.Text = "Validade da Proposta"
        Me.Label185.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label186
        '
        Me.Label186.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label186.Location = New System.Drawing.Point(13, 114)
        Me.Label186.Name = "Label186"
        Me.Label186.Size = New System.Drawing.Size(192, 17)
        Me.Label186.TabIndex = 6
        Me.Label186.Text = "Com Cópia (S/N)"
        Me.Label186.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label187
        '
        Me.Label187.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label187.Location = New System.Drawing.Point(13, 91)
        Me.Label187.Name = "Label187"
        Me.Label187.Size = New System.Drawing.Size(192, 17)
        Me.Label187.TabIndex = 4
        Me.Label187.Text = "Mensagem Padrão (S/N)"
        Me.Label187.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label188
        '
        Me.Label188.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label188.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label188.Location = New System.Drawing.Point(11, 66)
        Me.Label188.Name = "Label188"
        Me.Label188.Size = New System.Drawing.Size(358, 17)
        Me.Label188.TabIndex = 3
        Me.Label188.Text = "Email"
        Me.Label188.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llblConfigurarTEF
        '
        Me.llblConfigurarTEF.AutoSize = True
        Me.llblConfigurarTEF.Location = New System.Drawing.Point(387, 389)
        Me.llblConfigurarTEF.Name = "llblConfigurarTEF"
        Me.llblConfigurarTEF.Size = New System.Drawing.Size(90, 15)
        Me.llblConfigurarTEF.TabIndex = 47
        Me.llblConfigurarTEF.TabStop = True
        Me.llblConfigurarTEF.Text = "Configurar TEF"
        '
        'llblConfigurarPBM
        '
        Me.llblConfigurarPBM.AutoSize = True
        Me.llblConfigurarPBM.Location = New System.Drawing.Point(387, 369)
        Me.llblConfigurarPBM.Name = "llblConfigurarPBM"
        Me.llblConfigurarPBM.Size = New System.Drawing.Size(96, 15)
        Me.llblConfigurarPBM.TabIndex = 46
        Me.llblConfigurarPBM.TabStop = True
        Me.llblConfigurarPBM.Text = "Configurar PBM"
        '
        'Label173
        '
        Me.Label173.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label173.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label173.Location = New System.Drawing.Point(387, 229)
        Me.Label173.Name = "Label173"
        Me.Label173.Size = New System.Drawing.Size(353, 17)
        Me.Label173.TabIndex = 38
        Me.Label173.Text = "Ticket-Endereço"
        Me.Label173.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'enderecodependenteTextBox
        '
        Me.enderecodependenteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.enderecodependenteTextBox.Location = New System.Drawing.Point(583, 254)
        Me.enderecodependenteTextBox.MaxLength = 1
        Me.enderecodependenteTextBox.Name = "enderecodependenteTextBox"
        Me.enderecodependenteTextBox.Size = New System.Drawing.Size(157, 21)
        Me.enderecodependenteTextBox.TabIndex = 40
        '
        'Label150
        '
        Me.Label150.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label150.Location = New System.Drawing.Point(389, 256)
        Me.Label150.Name = "Label150"
        Me.Label150.Size = New System.Drawing.Size(188, 17)
        Me.Label150.TabIndex = 39
        Me.Label150.Text = "Endereço de Dependente"
        Me.Label150.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ASemEstoqueTextBox
        '
        Me.ASemEstoqueTextBox.Location = New System.Drawing.Point(214, 298)
        Me.ASemEstoqueTextBox.MaxLength = 200
        Me.ASemEstoqueTextBox.Name = "ASemEstoqueTextBox"
        Me.ASemEstoqueTextBox.Size = New System.Drawing.Size(49, 21)
        Me.ASemEstoqueTextBox.TabIndex = 20
        '
        'Label204
        '
        Me.Label204.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label204.Location = New System.Drawing.Point(17, 300)
        Me.Label204.Name = "Label204"
        Me.Label204.Size = New System.Drawing.Size(159, 17)
        Me.Label204.TabIndex = 19
        Me.Label204.Text = "Atendimento sem Estoque"
        Me.Label204.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GeralIdentificaTextBox
        '
        Me.GeralIdentificaTextBox.Location = New System.Drawing.Point(214, 273)
        Me.GeralIdentificaTextBox.MaxLength = 200
        Me.GeralIdentificaTextBox.Name = "GeralIdentificaTextBox"
        Me.GeralIdentificaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.GeralIdentificaTextBox.TabIndex = 18
        '
        'Label112
        '
        Me.Label112.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label112.Location = New System.Drawing.Point(17, 273)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(188, 17)
        Me.Label112.TabIndex = 17
        Me.Label112.Text = "Identifica Dependente"
        Me.Label112.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label201
        '
        Me.Label201.BackColor = System.Drawing.Color.Transparent
        Me.Label201.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label201.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label201.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label201.Location = New System.Drawing.Point(17, 245)
        Me.Label201.Name = "Label201"
        Me.Label201.Size = New System.Drawing.Size(357, 17)
        Me.Label201.TabIndex = 16
        Me.Label201.Text = "Geral"
        Me.Label201.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TipoBarraTextBox
        '
        Me.TipoBarraTextBox.Location = New System.Drawing.Point(212, 38)
        Me.TipoBarraTextBox.MaxLength = 200
        Me.TipoBarraTextBox.Name = "TipoBarraTextBox"
        Me.TipoBarraTextBox.Size = New System.Drawing.Size(159, 21)
        Me.TipoBarraTextBox.TabIndex = 2
        '
        'Label200
        '
        Me.Label200.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label200.Location = New System.Drawing.Point(12, 38)
        Me.Label200.Name = "Label200"
        Me.Label200.Size = New System.Drawing.Size(159, 17)
        Me.Label200.TabIndex = 1
        Me.Label200.Text = "Tipo de Barra"
        Me.Label200.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label199
        '
        Me.Label199.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label199.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label199.Location = New System.Drawing.Point(11, 14)
        Me.Label199.Name = "Label199"
        Me.Label199.Size = New System.Drawing.Size(359, 17)
        Me.Label199.TabIndex = 0
        Me.Label199.Text = "Código de Barra"
        Me.Label199.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label198
        '
        Me.Label198.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label198.Location = New System.Drawing.Point(7, 463)
        Me.Label198.Name = "Label198"
        Me.Label198.Size = New System.Drawing.Size(743, 2)
        Me.Label198.TabIndex = 54
        '
        'Label197
        '
        Me.Label197.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label197.Location = New System.Drawing.Point(7, 5)
        Me.Label197.Name = "Label197"
        Me.Label197.Size = New System.Drawing.Size(743, 2)
        Me.Label197.TabIndex = 53
        '
        'Label196
        '
        Me.Label196.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label196.Location = New System.Drawing.Point(6, 5)
        Me.Label196.Name = "Label196"
        Me.Label196.Size = New System.Drawing.Size(2, 459)
        Me.Label196.TabIndex = 52
        '
        'Label195
        '
        Me.Label195.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label195.Location = New System.Drawing.Point(748, 5)
        Me.Label195.Name = "Label195"
        Me.Label195.Size = New System.Drawing.Size(2, 459)
        Me.Label195.TabIndex = 51
        '
        'Label194
        '
        Me.Label194.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label194.Location = New System.Drawing.Point(376, 5)
        Me.Label194.Name = "Label194"
        Me.Label194.Size = New System.Drawing.Size(2, 459)
        Me.Label194.TabIndex = 50
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(478, 518)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(227, 518)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'GrupoCadTextBox
        '
        Me.GrupoCadTextBox.Location = New System.Drawing.Point(236, 62)
        Me.GrupoCadTextBox.MaxLength = 200
        Me.GrupoCadTextBox.Name = "GrupoCadTextBox"
        Me.GrupoCadTextBox.Size = New System.Drawing.Size(134, 21)
        Me.GrupoCadTextBox.TabIndex = 50
        '
        'Label377
        '
        Me.Label377.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label377.Location = New System.Drawing.Point(13, 63)
        Me.Label377.Name = "Label377"
        Me.Label377.Size = New System.Drawing.Size(217, 17)
        Me.Label377.TabIndex = 49
        Me.Label377.Text = "Grupo de Cadastro"
        Me.Label377.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GrupoAltTextBox
        '
        Me.GrupoAltTextBox.Location = New System.Drawing.Point(236, 87)
        Me.GrupoAltTextBox.MaxLength = 200
        Me.GrupoAltTextBox.Name = "GrupoAltTextBox"
        Me.GrupoAltTextBox.Size = New System.Drawing.Size(134, 21)
        Me.GrupoAltTextBox.TabIndex = 52
        '
        'Label378
        '
        Me.Label378.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label378.Location = New System.Drawing.Point(13, 88)
        Me.Label378.Name = "Label378"
        Me.Label378.Size = New System.Drawing.Size(217, 17)
        Me.Label378.TabIndex = 51
        Me.Label378.Text = "Grupo de Alteração"
        Me.Label378.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormSistema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormSistema"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração"
        Me.Checkout.ResumeLayout(False)
        Me.Checkout.PerformLayout()
        Me.Valnevik.ResumeLayout(False)
        Me.Valnevik.PerformLayout()
        Me.Obdalin.ResumeLayout(False)
        Me.Obdalin.PerformLayout()
        Me.Online.ResumeLayout(False)
        Me.Online.PerformLayout()
        Me.Apotheke2.ResumeLayout(False)
        Me.Apotheke2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Apotheke.ResumeLayout(False)
        Me.Apotheke.PerformLayout()
        Me.Comissao.ResumeLayout(False)
        Me.Comissao.PerformLayout()
        CType(Me.EnderecoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescontoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargemDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cobranca.ResumeLayout(False)
        Me.cobranca.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Apotheke1.ResumeLayout(False)
        Me.Apotheke1.PerformLayout()
        Me.Apotheke3.ResumeLayout(False)
        Me.Apotheke3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Apotheke4.ResumeLayout(False)
        Me.Apotheke4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Terminal.ResumeLayout(False)
        Me.Terminal.PerformLayout()
        CType(Me.ImpressaoDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
