Partial Class FormSistema
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Me.Label116.Text = "Etiqueta"
        Me.Label116.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label47.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(385, 245)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(192, 17)
        Me.Label47.TabIndex = 50
        Me.Label47.Text = "Dias Vencido"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label48.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(385, 220)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(192, 17)
        Me.Label48.TabIndex = 48
        Me.Label48.Text = "Dias Para Vencer"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label49.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label49.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(385, 195)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(357, 17)
        Me.Label49.TabIndex = 47
        Me.Label49.Text = "Duração"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label51.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(385, 61)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(192, 17)
        Me.Label51.TabIndex = 37
        Me.Label51.Text = "CFOP Bonificado"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label52.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(385, 36)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(192, 17)
        Me.Label52.TabIndex = 35
        Me.Label52.Text = "Custo Ponderado"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label53.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label53.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(385, 11)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(355, 17)
        Me.Label53.TabIndex = 34
        Me.Label53.Text = "Custo"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label55.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.Location = New System.Drawing.Point(13, 439)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(192, 17)
        Me.Label55.TabIndex = 32
        Me.Label55.Text = "Valores"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label56.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label56.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(13, 414)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(357, 17)
        Me.Label56.TabIndex = 31
        Me.Label56.Text = "Curvas - Cliente"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label98.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label98.Location = New System.Drawing.Point(376, 5)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(2, 459)
        Me.Label98.TabIndex = 73
        Me.Label66.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label66.Location = New System.Drawing.Point(749, 6)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(2, 459)
        Me.Label66.TabIndex = 70
        Me.Label67.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label67.Location = New System.Drawing.Point(5, 6)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(2, 459)
        Me.Label67.TabIndex = 71
        Me.Label68.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label68.Location = New System.Drawing.Point(4, 6)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(745, 2)
        Me.Label68.TabIndex = 72
        Me.Apotheke3.Controls.Add(Me.DiretorioEstTextBox)
        Me.Apotheke3.Controls.Add(Me.Label107)
        Me.Apotheke3.Controls.Add(Me.DiretorioCpaTextBox)
        Me.Apotheke3.Controls.Add(Me.Label282)
        Me.Apotheke3.Controls.Add(Me.DiretorioCliTextBox)
        Me.Apotheke3.Controls.Add(Me.Label272)
        Me.Apotheke3.Controls.Add(Me.Label271)
        Me.Apotheke3.Controls.Add(Me.DiretorioVdaTextBox)
        Me.Apotheke3.Controls.Add(Me.Label149)
        Me.Apotheke3.Controls.Add(Me.DiretorioProdTextBox)
        Me.Apotheke3.Controls.Add(Me.Label104)
        Me.Apotheke3.Controls.Add(Me.codigoclienteTextBox)
        Me.Apotheke3.Controls.Add(Me.codigoimsTextBox)
        Me.Apotheke3.Controls.Add(Me.Label43)
        Me.Apotheke3.Controls.Add(Me.Label106)
        Me.Apotheke3.Controls.Add(Me.Label370)
        Me.Apotheke3.Controls.Add(Me.DeliveryTextBox)
        Me.Apotheke3.Controls.Add(Me.Label371)
        Me.Apotheke3.Controls.Add(Me.Label361)
        Me.Apotheke3.Controls.Add(Me.ForcaCadastroTextBox)
        Me.Apotheke3.Controls.Add(Me.Label362)
        Me.Apotheke3.Controls.Add(Me.Label363)
        Me.Apotheke3.Controls.Add(Me.DiretorioEntTextBox)
        Me.Apotheke3.Controls.Add(Me.Label313)
        Me.Apotheke3.Controls.Add(Me.DiretorioPedTextBox)
        Me.Apotheke3.Controls.Add(Me.Label312)
        Me.Apotheke3.Controls.Add(Me.SenhaimshealtTextBox)
        Me.Apotheke3.Controls.Add(Me.Label303)
        Me.Apotheke3.Controls.Add(Me.UsuarioimshealtTextBox)
        Me.Apotheke3.Controls.Add(Me.Label302)
        Me.Apotheke3.Controls.Add(Me.ftpimshealtTextBox)
        Me.Apotheke3.Controls.Add(Me.Label301)
        Me.Apotheke3.Controls.Add(Me.Label273)
        Me.Apotheke3.Controls.Add(Me.InvCodAltTextBox)
        Me.Apotheke3.Controls.Add(Me.Label274)
        Me.Apotheke3.Controls.Add(Me.ArqExternoInvComboBox)
        Me.Apotheke3.Controls.Add(Me.Label105)
        Me.Apotheke3.Controls.Add(Me.Label172)
        Me.Apotheke3.Controls.Add(Me.Label343)
        Me.Apotheke3.Controls.Add(Me.ColunaImpostoLucroTextBox)
        Me.Apotheke3.Controls.Add(Me.Label341)
        Me.Apotheke3.Controls.Add(Me.Label342)
        Me.Apotheke3.Controls.Add(Me.Label332)
        Me.Apotheke3.Controls.Add(Me.ObsAdicTextBox)
        Me.Apotheke3.Controls.Add(Me.Label333)
        Me.Apotheke3.Controls.Add(Me.Label330)
        Me.Apotheke3.Controls.Add(Me.PedAdicTextBox)
        Me.Apotheke3.Controls.Add(Me.Label331)
        Me.Apotheke3.Controls.Add(Me.SenhaLinkedTextBox)
        Me.Apotheke3.Controls.Add(Me.Label327)
        Me.Apotheke3.Controls.Add(Me.UsuarioLinkedTextBox)
        Me.Apotheke3.Controls.Add(Me.Label326)
        Me.Apotheke3.Controls.Add(Me.FTPLinkedTextBox)
        Me.Apotheke3.Controls.Add(Me.PathLinkedTextBox)
        Me.Apotheke3.Controls.Add(Me.Label323)
        Me.Apotheke3.Controls.Add(Me.Label324)
        Me.Apotheke3.Controls.Add(Me.Label325)
        Me.Apotheke3.Controls.Add(Me.Label277)
        Me.Apotheke3.Controls.Add(Me.DepNotaTextBox)
        Me.Apotheke3.Controls.Add(Me.Label278)
        Me.Apotheke3.Controls.Add(Me.Label254)
        Me.Apotheke3.Controls.Add(Me.RelOrcTextBox)
        Me.Apotheke3.Controls.Add(Me.Label253)
        Me.Apotheke3.Controls.Add(Me.Label249)
        Me.Apotheke3.Controls.Add(Me.DadosEspecialTextBox)
        Me.Apotheke3.Controls.Add(Me.Label210)
        Me.Apotheke3.Controls.Add(Me.Panel1)
        Me.Apotheke3.Controls.Add(Me.IdentificaMilhasTextBox)
        Me.Apotheke3.Controls.Add(Me.Label111)
        Me.Apotheke3.Controls.Add(Me.Label113)
        Me.Apotheke3.Controls.Add(Me.QuantidadesViasTextBox)
        Me.Apotheke3.Controls.Add(Me.Label160)
        Me.Apotheke3.Controls.Add(Me.Label154)
        Me.Apotheke3.Controls.Add(Me.Label6)
        Me.Apotheke3.Controls.Add(Me.Label69)
        Me.Apotheke3.Controls.Add(Me.Label217)
        Me.Apotheke3.Controls.Add(Me.Label220)
        Me.Apotheke3.Controls.Add(Me.Label229)
        Me.Apotheke3.Controls.Add(Me.Label230)
        Me.Apotheke3.Controls.Add(Me.Label231)
        Me.Apotheke3.Location = New System.Drawing.Point(4, 24)
        Me.Apotheke3.Name = "Apotheke3"
        Me.Apotheke3.Size = New System.Drawing.Size(755, 468)
        Me.Apotheke3.TabIndex = 6
        Me.Apotheke3.Text = "Empresa 4"
        Me.Apotheke3.UseVisualStyleBackColor = True
        '
        'DiretorioEstTextBox
        '
        Me.DiretorioEstTextBox.Location = New System.Drawing.Point(188, 185)
        Me.DiretorioEstTextBox.MaxLength = 200
        Me.DiretorioEstTextBox.Name = "DiretorioEstTextBox"
        Me.DiretorioEstTextBox.Size = New System.Drawing.Size(182, 21)
        Me.DiretorioEstTextBox.TabIndex = 9
        '
        'Label107
        '
        Me.Label107.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label107.Location = New System.Drawing.Point(10, 187)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(172, 17)
        Me.Label107.TabIndex = 79
        Me.Label107.Text = "Diretório Arquivo Estoque"
        Me.Label107.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DiretorioCpaTextBox
        '
        Me.DiretorioCpaTextBox.Location = New System.Drawing.Point(188, 161)
        Me.DiretorioCpaTextBox.MaxLength = 200
        Me.DiretorioCpaTextBox.Name = "DiretorioCpaTextBox"
        Me.DiretorioCpaTextBox.Size = New System.Drawing.Size(182, 21)
        Me.DiretorioCpaTextBox.TabIndex = 8
        '
        'Label282
        '
        Me.Label282.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label282.Location = New System.Drawing.Point(10, 163)
        Me.Label282.Name = "Label282"
        Me.Label282.Size = New System.Drawing.Size(172, 17)
        Me.Label282.TabIndex = 78
        Me.Label282.Text = "Diretório Arquivo Compra"
        Me.Label282.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DiretorioCliTextBox
        '
        Me.DiretorioCliTextBox.Location = New System.Drawing.Point(188, 136)
        Me.DiretorioCliTextBox.MaxLength = 200
        Me.DiretorioCliTextBox.Name = "DiretorioCliTextBox"
        Me.DiretorioCliTextBox.Size = New System.Drawing.Size(182, 21)
        Me.DiretorioCliTextBox.TabIndex = 7
        '
        'Label272
        '
        Me.Label272.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label272.Location = New System.Drawing.Point(10, 138)
        Me.Label272.Name = "Label272"
        Me.Label272.Size = New System.Drawing.Size(172, 17)
        Me.Label272.TabIndex = 77
        Me.Label272.Text = "Diretório Arquivo Cliente"
        Me.Label272.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label271
        '
        Me.Label271.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label271.Location = New System.Drawing.Point(10, 62)
        Me.Label271.Name = "Label271"
        Me.Label271.Size = New System.Drawing.Size(118, 17)
        Me.Label271.TabIndex = 74
        Me.Label271.Text = "Código Cliente"
        Me.Label271.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DiretorioVdaTextBox
        '
        Me.DiretorioVdaTextBox.Location = New System.Drawing.Point(188, 111)
        Me.DiretorioVdaTextBox.MaxLength = 200
        Me.DiretorioVdaTextBox.Name = "DiretorioVdaTextBox"
        Me.DiretorioVdaTextBox.Size = New System.Drawing.Size(182, 21)
        Me.DiretorioVdaTextBox.TabIndex = 5
        '
        'Label149
        '
        Me.Label149.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label149.Location = New System.Drawing.Point(10, 113)
        Me.Label149.Name = "Label149"
        Me.Label149.Size = New System.Drawing.Size(172, 17)
        Me.Label149.TabIndex = 76
        Me.Label149.Text = "Diretório Arquivo Venda"
        Me.Label149.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DiretorioProdTextBox
        '
        Me.DiretorioProdTextBox.Location = New System.Drawing.Point(188, 86)
        Me.DiretorioProdTextBox.MaxLength = 200
        Me.DiretorioProdTextBox.Name = "DiretorioProdTextBox"
        Me.DiretorioProdTextBox.Size = New System.Drawing.Size(182, 21)
        Me.DiretorioProdTextBox.TabIndex = 4
        '
        'Label104
        '
        Me.Label104.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label104.Location = New System.Drawing.Point(10, 88)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(172, 17)
        Me.Label104.TabIndex = 75
        Me.Label104.Text = "Diretório Arquivo Produto"
        Me.Label104.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'codigoclienteTextBox
        '
        Me.codigoclienteTextBox.Location = New System.Drawing.Point(188, 60)
        Me.codigoclienteTextBox.MaxLength = 200
        Me.codigoclienteTextBox.Name = "codigoclienteTextBox"
        Me.codigoclienteTextBox.Size = New System.Drawing.Size(182, 21)
        Me.codigoclienteTextBox.TabIndex = 2
        '
        'codigoimsTextBox
        '
        Me.codigoimsTextBox.Location = New System.Drawing.Point(188, 34)
        Me.codigoimsTextBox.MaxLength = 200
        Me.codigoimsTextBox.Name = "codigoimsTextBox"
        Me.codigoimsTextBox.Size = New System.Drawing.Size(182, 21)
        Me.codigoimsTextBox.TabIndex = 0
        '
        'Label43
        '
        Me.Label43.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(10, 36)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(118, 17)
        Me.Label43.TabIndex = 73
        Me.Label43.Text = "Código ImsHealth"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label106
        '
        Me.Label106.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label106.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label106.Location = New System.Drawing.Point(10, 10)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(360, 17)
        Me.Label106.TabIndex = 72
        Me.Label106.Text = "ImsHealth"
        Me.Label106.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label370
        '
        Me.Label370.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label370.Location = New System.Drawing.Point(256, 253)
        Me.Label370.Name = "Label370"
        Me.Label370.Size = New System.Drawing.Size(34, 17)
        Me.Label370.TabIndex = 71
        Me.Label370.Text = "(S/N)"
        Me.Label370.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DeliveryTextBox
        '
        Me.DeliveryTextBox.Location = New System.Drawing.Point(187, 251)
        Me.DeliveryTextBox.MaxLength = 200
        Me.DeliveryTextBox.Name = "DeliveryTextBox"
        Me.DeliveryTextBox.Size = New System.Drawing.Size(50, 21)
        Me.DeliveryTextBox.TabIndex = 12
        '
        'Label371
        '
        Me.Label371.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label371.Location = New System.Drawing.Point(10, 251)
        Me.Label371.Name = "Label371"
        Me.Label371.Size = New System.Drawing.Size(160, 17)
        Me.Label371.TabIndex = 70
        Me.Label371.Text = "Delivery"
        Me.Label371.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label361
        '
        Me.Label361.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label361.Location = New System.Drawing.Point(268, 361)
        Me.Label361.Name = "Label361"
        Me.Label361.Size = New System.Drawing.Size(34, 17)
        Me.Label361.TabIndex = 28
        Me.Label361.Text = "(S/N)"
        Me.Label361.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ForcaCadastroTextBox
        '
        Me.ForcaCadastroTextBox.Location = New System.Drawing.Point(215, 359)
        Me.ForcaCadastroTextBox.MaxLength = 1
        Me.ForcaCadastroTextBox.Name = "ForcaCadastroTextBox"
        Me.ForcaCadastroTextBox.Size = New System.Drawing.Size(47, 21)
        Me.ForcaCadastroTextBox.TabIndex = 17
        Me.ForcaCadastroTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label362
        '
        Me.Label362.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label362.Location = New System.Drawing.Point(14, 361)
        Me.Label362.Name = "Label362"
        Me.Label362.Size = New System.Drawing.Size(188, 17)
        Me.Label362.TabIndex = 24
        Me.Label362.Text = "Força Cadastro Cliente"
        Me.Label362.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label363
        '
        Me.Label363.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label363.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label363.Location = New System.Drawing.Point(14, 338)
        Me.Label363.Name = "Label363"
        Me.Label363.Size = New System.Drawing.Size(360, 17)
        Me.Label363.TabIndex = 21
        Me.Label363.Text = "Identificação"
        Me.Label363.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DiretorioEntTextBox
        '
        Me.DiretorioEntTextBox.Location = New System.Drawing.Point(187, 229)
        Me.DiretorioEntTextBox.MaxLength = 200
        Me.DiretorioEntTextBox.Name = "DiretorioEntTextBox"
        Me.DiretorioEntTextBox.Size = New System.Drawing.Size(183, 21)
        Me.DiretorioEntTextBox.TabIndex = 10
        '
        'Label313
        '
        Me.Label313.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label313.Location = New System.Drawing.Point(10, 229)
        Me.Label313.Name = "Label313"
        Me.Label313.Size = New System.Drawing.Size(172, 17)
        Me.Label313.TabIndex = 6
        Me.Label313.Text = "Diretório Arquivo Entradas"
        Me.Label313.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DiretorioPedTextBox
        '
        Me.DiretorioPedTextBox.Location = New System.Drawing.Point(187, 207)
        Me.DiretorioPedTextBox.MaxLength = 200
        Me.DiretorioPedTextBox.Name = "DiretorioPedTextBox"
        Me.DiretorioPedTextBox.Size = New System.Drawing.Size(183, 21)
        Me.DiretorioPedTextBox.TabIndex = 1
        '
        'Label312
        '
        Me.Label312.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label312.Location = New System.Drawing.Point(14, 209)
        Me.Label312.Name = "Label312"
        Me.Label312.Size = New System.Drawing.Size(172, 17)
        Me.Label312.TabIndex = 3
        Me.Label312.Text = "Diretório Arquivo Pedidos"
        Me.Label312.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SenhaimshealtTextBox
        '
        Me.SenhaimshealtTextBox.Location = New System.Drawing.Point(187, 317)
        Me.SenhaimshealtTextBox.MaxLength = 200
        Me.SenhaimshealtTextBox.Name = "SenhaimshealtTextBox"
        Me.SenhaimshealtTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SenhaimshealtTextBox.Size = New System.Drawing.Size(183, 21)
        Me.SenhaimshealtTextBox.TabIndex = 16
        '
        'Label303
        '
        Me.Label303.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label303.Location = New System.Drawing.Point(10, 319)
        Me.Label303.Name = "Label303"
        Me.Label303.Size = New System.Drawing.Size(172, 17)
        Me.Label303.TabIndex = 18
        Me.Label303.Text = "Senha"
        Me.Label303.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsuarioimshealtTextBox
        '
        Me.UsuarioimshealtTextBox.Location = New System.Drawing.Point(187, 295)
        Me.UsuarioimshealtTextBox.MaxLength = 200
        Me.UsuarioimshealtTextBox.Name = "UsuarioimshealtTextBox"
        Me.UsuarioimshealtTextBox.Size = New System.Drawing.Size(183, 21)
        Me.UsuarioimshealtTextBox.TabIndex = 15
        '
        'Label302
        '
        Me.Label302.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label302.Location = New System.Drawing.Point(10, 297)
        Me.Label302.Name = "Label302"
        Me.Label302.Size = New System.Drawing.Size(172, 17)
        Me.Label302.TabIndex = 13
        Me.Label302.Text = "Usuário"
        Me.Label302.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ftpimshealtTextBox
        '
        Me.ftpimshealtTextBox.Location = New System.Drawing.Point(82, 273)
        Me.ftpimshealtTextBox.MaxLength = 200
        Me.ftpimshealtTextBox.Name = "ftpimshealtTextBox"
        Me.ftpimshealtTextBox.Size = New System.Drawing.Size(288, 21)
        Me.ftpimshealtTextBox.TabIndex = 14
        '
        'Label301
        '
        Me.Label301.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label301.Location = New System.Drawing.Point(10, 274)
        Me.Label301.Name = "Label301"
        Me.Label301.Size = New System.Drawing.Size(55, 17)
        Me.Label301.TabIndex = 11
        Me.Label301.Text = "FTP"
        Me.Label301.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label273
        '
        Me.Label273.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label273.Location = New System.Drawing.Point(269, 436)
        Me.Label273.Name = "Label273"
        Me.Label273.Size = New System.Drawing.Size(34, 17)
        Me.Label273.TabIndex = 40
        Me.Label273.Text = "(S/N)"
        Me.Label273.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InvCodAltTextBox
        '
        Me.InvCodAltTextBox.Location = New System.Drawing.Point(215, 434)
        Me.InvCodAltTextBox.MaxLength = 1
        Me.InvCodAltTextBox.Name = "InvCodAltTextBox"
        Me.InvCodAltTextBox.Size = New System.Drawing.Size(47, 21)
        Me.InvCodAltTextBox.TabIndex = 20
        Me.InvCodAltTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label274
        '
        Me.Label274.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label274.Location = New System.Drawing.Point(14, 436)
        Me.Label274.Name = "Label274"
        Me.Label274.Size = New System.Drawing.Size(190, 17)
        Me.Label274.TabIndex = 38
        Me.Label274.Text = "Código Alternativo"
        Me.Label274.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ArqExternoInvComboBox
        '
        Me.ArqExternoInvComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ArqExternoInvComboBox.FormattingEnabled = True
        Me.ArqExternoInvComboBox.Items.AddRange(New Object() {"", "COLETOR", "FILIZOLA", "TOLEDO"})
        Me.ArqExternoInvComboBox.Location = New System.Drawing.Point(213, 408)
        Me.ArqExternoInvComboBox.Name = "ArqExternoInvComboBox"
        Me.ArqExternoInvComboBox.Size = New System.Drawing.Size(157, 23)
        Me.ArqExternoInvComboBox.TabIndex = 19
        '
        'Label105
        '
        Me.Label105.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label105.Location = New System.Drawing.Point(14, 410)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(190, 17)
        Me.Label105.TabIndex = 34
        Me.Label105.Text = "Arquivo Externo"
        Me.Label105.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label172
        '
        Me.Label172.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label172.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label172.Location = New System.Drawing.Point(14, 385)
        Me.Label172.Name = "Label172"
        Me.Label172.Size = New System.Drawing.Size(358, 17)
        Me.Label172.TabIndex = 31
        Me.Label172.Text = "Inventário"
        Me.Label172.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label343
        '
        Me.Label343.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label343.Location = New System.Drawing.Point(641, 151)
        Me.Label343.Name = "Label343"
        Me.Label343.Size = New System.Drawing.Size(34, 17)
        Me.Label343.TabIndex = 48
        Me.Label343.Text = "(S/N)"
        Me.Label343.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColunaImpostoLucroTextBox
        '
        Me.ColunaImpostoLucroTextBox.Location = New System.Drawing.Point(585, 149)
        Me.ColunaImpostoLucroTextBox.MaxLength = 200
        Me.ColunaImpostoLucroTextBox.Name = "ColunaImpostoLucroTextBox"
        Me.ColunaImpostoLucroTextBox.Size = New System.Drawing.Size(50, 21)
        Me.ColunaImpostoLucroTextBox.TabIndex = 27
        '
        'Label341
        '
        Me.Label341.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label341.Location = New System.Drawing.Point(384, 151)
        Me.Label341.Name = "Label341"
        Me.Label341.Size = New System.Drawing.Size(190, 17)
        Me.Label341.TabIndex = 47
        Me.Label341.Text = "Coluna Imposto"
        Me.Label341.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label342
        '
        Me.Label342.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label342.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label342.Location = New System.Drawing.Point(384, 128)
        Me.Label342.Name = "Label342"
        Me.Label342.Size = New System.Drawing.Size(358, 17)
        Me.Label342.TabIndex = 46
        Me.Label342.Text = "Lucratividade"
        Me.Label342.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label332
        '
        Me.Label332.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label332.Location = New System.Drawing.Point(637, 358)
        Me.Label332.Name = "Label332"
        Me.Label332.Size = New System.Drawing.Size(34, 17)
        Me.Label332.TabIndex = 60
        Me.Label332.Text = "(S/N)"
        Me.Label332.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ObsAdicTextBox
        '
        Me.ObsAdicTextBox.Location = New System.Drawing.Point(583, 356)
        Me.ObsAdicTextBox.MaxLength = 1
        Me.ObsAdicTextBox.Name = "ObsAdicTextBox"
        Me.ObsAdicTextBox.Size = New System.Drawing.Size(47, 21)
        Me.ObsAdicTextBox.TabIndex = 36
        Me.ObsAdicTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label333
        '
        Me.Label333.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label333.Location = New System.Drawing.Point(382, 358)
        Me.Label333.Name = "Label333"
        Me.Label333.Size = New System.Drawing.Size(188, 17)
        Me.Label333.TabIndex = 59
        Me.Label333.Text = "Observação em Dados Adicionais"
        Me.Label333.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label330
        '
        Me.Label330.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label330.Location = New System.Drawing.Point(638, 333)
        Me.Label330.Name = "Label330"
        Me.Label330.Size = New System.Drawing.Size(34, 17)
        Me.Label330.TabIndex = 58
        Me.Label330.Text = "(S/N)"
        Me.Label330.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PedAdicTextBox
        '
        Me.PedAdicTextBox.Location = New System.Drawing.Point(583, 331)
        Me.PedAdicTextBox.MaxLength = 1
        Me.PedAdicTextBox.Name = "PedAdicTextBox"
        Me.PedAdicTextBox.Size = New System.Drawing.Size(47, 21)
        Me.PedAdicTextBox.TabIndex = 35
        Me.PedAdicTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label331
        '
        Me.Label331.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label331.Location = New System.Drawing.Point(382, 333)
        Me.Label331.Name = "Label331"
        Me.Label331.Size = New System.Drawing.Size(188, 17)
        Me.Label331.TabIndex = 57
        Me.Label331.Text = "Pedido em Dados Adicionais"
        Me.Label331.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SenhaLinkedTextBox
        '
        Me.SenhaLinkedTextBox.Location = New System.Drawing.Point(585, 103)
        Me.SenhaLinkedTextBox.MaxLength = 200
        Me.SenhaLinkedTextBox.Name = "SenhaLinkedTextBox"
        Me.SenhaLinkedTextBox.Size = New System.Drawing.Size(155, 21)
        Me.SenhaLinkedTextBox.TabIndex = 26
        '
        'Label327
        '
        Me.Label327.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label327.Location = New System.Drawing.Point(384, 105)
        Me.Label327.Name = "Label327"
        Me.Label327.Size = New System.Drawing.Size(190, 17)
        Me.Label327.TabIndex = 45
        Me.Label327.Text = "Senha"
        Me.Label327.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsuarioLinkedTextBox
        '
        Me.UsuarioLinkedTextBox.Location = New System.Drawing.Point(585, 79)
        Me.UsuarioLinkedTextBox.MaxLength = 200
        Me.UsuarioLinkedTextBox.Name = "UsuarioLinkedTextBox"
        Me.UsuarioLinkedTextBox.Size = New System.Drawing.Size(155, 21)
        Me.UsuarioLinkedTextBox.TabIndex = 25
        '
        'Label326
        '
        Me.Label326.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label326.Location = New System.Drawing.Point(384, 81)
        Me.Label326.Name = "Label326"
        Me.Label326.Size = New System.Drawing.Size(190, 17)
        Me.Label326.TabIndex = 44
        Me.Label326.Text = "Usuário"
        Me.Label326.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FTPLinkedTextBox
        '
        Me.FTPLinkedTextBox.Location = New System.Drawing.Point(585, 56)
        Me.FTPLinkedTextBox.MaxLength = 200
        Me.FTPLinkedTextBox.Name = "FTPLinkedTextBox"
        Me.FTPLinkedTextBox.Size = New System.Drawing.Size(155, 21)
        Me.FTPLinkedTextBox.TabIndex = 23
        '
        'PathLinkedTextBox
        '
        Me.PathLinkedTextBox.Location = New System.Drawing.Point(585, 33)
        Me.PathLinkedTextBox.MaxLength = 200
        Me.PathLinkedTextBox.Name = "PathLinkedTextBox"
        Me.PathLinkedTextBox.Size = New System.Drawing.Size(155, 21)
        Me.PathLinkedTextBox.TabIndex = 22
        '
        'Label323
        '
        Me.Label323.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label323.Location = New System.Drawing.Point(384, 58)
        Me.Label323.Name = "Label323"
        Me.Label323.Size = New System.Drawing.Size(190, 17)
        Me.Label323.TabIndex = 43
        Me.Label323.Text = "FTP"
        Me.Label323.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label324
        '
        Me.Label324.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label324.Location = New System.Drawing.Point(384, 35)
        Me.Label324.Name = "Label324"
        Me.Label324.Size = New System.Drawing.Size(190, 17)
        Me.Label324.TabIndex = 42
        Me.Label324.Text = "Caminho"
        Me.Label324.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label325
        '
        Me.Label325.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label325.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label325.Location = New System.Drawing.Point(384, 10)
        Me.Label325.Name = "Label325"
        Me.Label325.Size = New System.Drawing.Size(360, 17)
        Me.Label325.TabIndex = 41
        Me.Label325.Text = "LinkedFarma"
        Me.Label325.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label277
        '
        Me.Label277.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label277.Location = New System.Drawing.Point(639, 309)
        Me.Label277.Name = "Label277"
        Me.Label277.Size = New System.Drawing.Size(34, 17)
        Me.Label277.TabIndex = 56
        Me.Label277.Text = "(S/N)"
        Me.Label277.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DepNotaTextBox
        '
        Me.DepNotaTextBox.Location = New System.Drawing.Point(583, 307)
        Me.DepNotaTextBox.MaxLength = 1
        Me.DepNotaTextBox.Name = "DepNotaTextBox"
        Me.DepNotaTextBox.Size = New System.Drawing.Size(47, 21)
        Me.DepNotaTextBox.TabIndex = 33
        Me.DepNotaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label278
        '
        Me.Label278.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label278.Location = New System.Drawing.Point(382, 309)
        Me.Label278.Name = "Label278"
        Me.Label278.Size = New System.Drawing.Size(190, 17)
        Me.Label278.TabIndex = 55
        Me.Label278.Text = "Dados do Dependente"
        Me.Label278.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label254
        '
        Me.Label254.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label254.Location = New System.Drawing.Point(607, 437)
        Me.Label254.Name = "Label254"
        Me.Label254.Size = New System.Drawing.Size(132, 17)
        Me.Label254.TabIndex = 64
        Me.Label254.Text = "(C-otação/E-xpedição)"
        Me.Label254.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RelOrcTextBox
        '
        Me.RelOrcTextBox.Location = New System.Drawing.Point(583, 435)
        Me.RelOrcTextBox.MaxLength = 1
        Me.RelOrcTextBox.Name = "RelOrcTextBox"
        Me.RelOrcTextBox.Size = New System.Drawing.Size(24, 21)
        Me.RelOrcTextBox.TabIndex = 39
        '
        'Label253
        '
        Me.Label253.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label253.Location = New System.Drawing.Point(382, 437)
        Me.Label253.Name = "Label253"
        Me.Label253.Size = New System.Drawing.Size(155, 17)
        Me.Label253.TabIndex = 63
        Me.Label253.Text = "Relatório Orçamentos"
        Me.Label253.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label249
        '
        Me.Label249.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label249.Location = New System.Drawing.Point(638, 255)
        Me.Label249.Name = "Label249"
        Me.Label249.Size = New System.Drawing.Size(34, 17)
        Me.Label249.TabIndex = 53
        Me.Label249.Text = "(S/N)"
        Me.Label249.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DadosEspecialTextBox
        '
        Me.DadosEspecialTextBox.Location = New System.Drawing.Point(583, 253)
        Me.DadosEspecialTextBox.MaxLength = 1
        Me.DadosEspecialTextBox.Name = "DadosEspecialTextBox"
        Me.DadosEspecialTextBox.Size = New System.Drawing.Size(47, 21)
        Me.DadosEspecialTextBox.TabIndex = 30
        Me.DadosEspecialTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label210
        '
        Me.Label210.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label210.Location = New System.Drawing.Point(382, 255)
        Me.Label210.Name = "Label210"
        Me.Label210.Size = New System.Drawing.Size(188, 17)
        Me.Label210.TabIndex = 52
        Me.Label210.Text = "Dados Especiais na Impressão"
        Me.Label210.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NaoSelCFOPRadioButton)
        Me.Panel1.Controls.Add(Me.SimSelCFOPRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(583, 278)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(151, 25)
        Me.Panel1.TabIndex = 32
        '
        'NaoSelCFOPRadioButton
        '
        Me.NaoSelCFOPRadioButton.AutoSize = True
        Me.NaoSelCFOPRadioButton.Location = New System.Drawing.Point(88, 4)
        Me.NaoSelCFOPRadioButton.Name = "NaoSelCFOPRadioButton"
        Me.NaoSelCFOPRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.NaoSelCFOPRadioButton.TabIndex = 1
        Me.NaoSelCFOPRadioButton.TabStop = True
        Me.NaoSelCFOPRadioButton.Text = "Nao"
        Me.NaoSelCFOPRadioButton.UseVisualStyleBackColor = True
        '
        'SimSelCFOPRadioButton
        '
        Me.SimSelCFOPRadioButton.AutoSize = True
        Me.SimSelCFOPRadioButton.Location = New System.Drawing.Point(20, 3)
        Me.SimSelCFOPRadioButton.Name = "SimSelCFOPRadioButton"
        Me.SimSelCFOPRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.SimSelCFOPRadioButton.TabIndex = 0
        Me.SimSelCFOPRadioButton.TabStop = True
        Me.SimSelCFOPRadioButton.Text = "Sim"
        Me.SimSelCFOPRadioButton.UseVisualStyleBackColor = True
        '
        'IdentificaMilhasTextBox
        '
        Me.IdentificaMilhasTextBox.Location = New System.Drawing.Point(584, 201)
        Me.IdentificaMilhasTextBox.MaxLength = 200
        Me.IdentificaMilhasTextBox.Name = "IdentificaMilhasTextBox"
        Me.IdentificaMilhasTextBox.Size = New System.Drawing.Size(157, 21)
        Me.IdentificaMilhasTextBox.TabIndex = 29
        '
        'Label111
        '
        Me.Label111.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label111.Location = New System.Drawing.Point(383, 203)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(190, 17)
        Me.Label111.TabIndex = 50
        Me.Label111.Text = "Identifica"
        Me.Label111.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label113
        '
        Me.Label113.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label113.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label113.Location = New System.Drawing.Point(383, 180)
        Me.Label113.Name = "Label113"
        Me.Label113.Size = New System.Drawing.Size(360, 17)
        Me.Label113.TabIndex = 49
        Me.Label113.Text = "Milhas"
        Me.Label113.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'QuantidadesViasTextBox
        '
        Me.QuantidadesViasTextBox.Location = New System.Drawing.Point(583, 411)
        Me.QuantidadesViasTextBox.MaxLength = 200
        Me.QuantidadesViasTextBox.Name = "QuantidadesViasTextBox"
        Me.QuantidadesViasTextBox.Size = New System.Drawing.Size(157, 21)
        Me.QuantidadesViasTextBox.TabIndex = 37
        '
        'Label160
        '
        Me.Label160.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label160.Location = New System.Drawing.Point(382, 283)
        Me.Label160.Name = "Label160"
        Me.Label160.Size = New System.Drawing.Size(184, 17)
        Me.Label160.TabIndex = 54
        Me.Label160.Text = "Seleciona CFOP"
        Me.Label160.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label154
        '
        Me.Label154.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label154.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label154.Location = New System.Drawing.Point(382, 228)
        Me.Label154.Name = "Label154"
        Me.Label154.Size = New System.Drawing.Size(360, 17)
        Me.Label154.TabIndex = 51
        Me.Label154.Text = "Nota Fiscal"
        Me.Label154.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(382, 413)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(190, 17)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = "Quantidades de Vias"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label69
        '
        Me.Label69.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label69.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.Location = New System.Drawing.Point(382, 388)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(360, 17)
        Me.Label69.TabIndex = 61
        Me.Label69.Text = "Orçamento"
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label217
        '
        Me.Label217.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label217.Location = New System.Drawing.Point(376, 5)
        Me.Label217.Name = "Label217"
        Me.Label217.Size = New System.Drawing.Size(2, 459)
        Me.Label217.TabIndex = 65
        '
        'Label220
        '
        Me.Label220.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label220.Location = New System.Drawing.Point(749, 5)
        Me.Label220.Name = "Label220"
        Me.Label220.Size = New System.Drawing.Size(2, 459)
        Me.Label220.TabIndex = 66
        '
        'Label229
        '
        Me.Label229.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label229.Location = New System.Drawing.Point(5, 5)
        Me.Label229.Name = "Label229"
        Me.Label229.Size = New System.Drawing.Size(2, 459)
        Me.Label229.TabIndex = 67
        '
        'Label230
        '
        Me.Label230.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label230.Location = New System.Drawing.Point(6, 462)
        Me.Label230.Name = "Label230"
        Me.Label230.Size = New System.Drawing.Size(745, 2)
        Me.Label230.TabIndex = 68
        '
        'Label231
        '
        Me.Label231.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label231.Location = New System.Drawing.Point(4, 5)
        Me.Label231.Name = "Label231"
        Me.Label231.Size = New System.Drawing.Size(745, 2)
        Me.Label231.TabIndex = 69
        '
        'Apotheke4
        '
        Me.Apotheke4.BackColor = System.Drawing.Color.Transparent
        Me.Apotheke4.Controls.Add(Me.Panel2)
        Me.Apotheke4.Controls.Add(Me.Label161)
        Me.Apotheke4.Controls.Add(Me.Label162)
        Me.Apotheke4.Controls.Add(Me.Label259)
        Me.Apotheke4.Controls.Add(Me.QuantidadeTextBox)
        Me.Apotheke4.Controls.Add(Me.Label263)
        Me.Apotheke4.Controls.Add(Me.Label270)
        Me.Apotheke4.Controls.Add(Me.ValidaReceitaTextBox)
        Me.Apotheke4.Controls.Add(Me.ControleTextBox)
        Me.Apotheke4.Controls.Add(Me.Label114)
        Me.Apotheke4.Controls.Add(Me.Label70)
        Me.Apotheke4.Controls.Add(Me.Label72)
        Me.Apotheke4.Controls.Add(Me.Label299)
        Me.Apotheke4.Controls.Add(Me.ValorFCPTextBox)
        Me.Apotheke4.Controls.Add(Me.Label300)
        Me.Apotheke4.Controls.Add(Me.Label297)
        Me.Apotheke4.Controls.Add(Me.CustoFCPTextBox)
        Me.Apotheke4.Controls.Add(Me.Label298)
        Me.Apotheke4.Controls.Add(Me.Label245)
        Me.Apotheke4.Controls.Add(Me.Label244)
        Me.Apotheke4.Controls.Add(Me.Label243)
        Me.Apotheke4.Controls.Add(Me.Label242)
        Me.Apotheke4.Controls.Add(Me.Label241)
        Me.Apotheke4.Controls.Add(Me.Label240)
        Me.Apotheke4.Controls.Add(Me.AtuPmuIpiTextBox)
        Me.Apotheke4.Controls.Add(Me.Label237)
        Me.Apotheke4.Controls.Add(Me.AtuPmuSubsTextBox)
        Me.Apotheke4.Controls.Add(Me.Label238)
        Me.Apotheke4.Controls.Add(Me.AtuPmuDescTextBox)
        Me.Apotheke4.Controls.Add(Me.Label239)
        Me.Apotheke4.Controls.Add(Me.AtuValIpiTextBox)
        Me.Apotheke4.Controls.Add(Me.Label236)
        Me.Apotheke4.Controls.Add(Me.AtuValSubsTextBox)
        Me.Apotheke4.Controls.Add(Me.Label235)
        Me.Apotheke4.Controls.Add(Me.AtuValDescTextBox)
        Me.Apotheke4.Controls.Add(Me.Label234)
        Me.Apotheke4.Controls.Add(Me.RecepcaoIdentificaTextBox)
        Me.Apotheke4.Controls.Add(Me.Label109)
        Me.Apotheke4.Controls.Add(Me.Label110)
        Me.Apotheke4.Controls.Add(Me.Label339)
        Me.Apotheke4.Controls.Add(Me.ColunaImpostoTextBox)
        Me.Apotheke4.Controls.Add(Me.Label340)
        Me.Apotheke4.Controls.Add(Me.Label338)
        Me.Apotheke4.Controls.Add(Me.Label258)
        Me.Apotheke4.Controls.Add(Me.AvaliacaoTextBox)
        Me.Apotheke4.Controls.Add(Me.Label257)
        Me.Apotheke4.Controls.Add(Me.ColPra102TextBox)
        Me.Apotheke4.Controls.Add(Me.Label131)
        Me.Apotheke4.Controls.Add(Me.Label132)
        Me.Apotheke4.Controls.Add(Me.ToledoExecutavelTextBox)
        Me.Apotheke4.Controls.Add(Me.ToledoArquivoSaidaTextBox)
        Me.Apotheke4.Controls.Add(Me.ToledoLayoutComboBox)
        Me.Apotheke4.Controls.Add(Me.Label151)
        Me.Apotheke4.Controls.Add(Me.Label146)
        Me.Apotheke4.Controls.Add(Me.Label147)
        Me.Apotheke4.Controls.Add(Me.Label148)
        Me.Apotheke4.Controls.Add(Me.Label279)
        Me.Apotheke4.Controls.Add(Me.BloqueioTextBox)
        Me.Apotheke4.Controls.Add(Me.Label280)
        Me.Apotheke4.Controls.Add(Me.Label281)
        Me.Apotheke4.Controls.Add(Me.AlteraValorTextBox)
        Me.Apotheke4.Controls.Add(Me.Label118)
        Me.Apotheke4.Controls.Add(Me.Label119)
        Me.Apotheke4.Controls.Add(Me.Label314)
        Me.Apotheke4.Controls.Add(Me.Label315)
        Me.Apotheke4.Controls.Add(Me.Label316)
        Me.Apotheke4.Controls.Add(Me.Label317)
        Me.Apotheke4.Controls.Add(Me.Label318)
        Me.Apotheke4.Location = New System.Drawing.Point(4, 24)
        Me.Apotheke4.Name = "Apotheke4"
        Me.Apotheke4.Padding = New System.Windows.Forms.Padding(3)
        Me.Apotheke4.Size = New System.Drawing.Size(755, 468)
        Me.Apotheke4.TabIndex = 7
        Me.Apotheke4.Text = "Empresa 5"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.NaoPbmRadioButton)
        Me.Panel2.Controls.Add(Me.SimPbmRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(212, 34)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(158, 26)
        Me.Panel2.TabIndex = 0
        '
        'NaoPbmRadioButton
        '
        Me.NaoPbmRadioButton.AutoSize = True
        Me.NaoPbmRadioButton.Location = New System.Drawing.Point(88, 3)
        Me.NaoPbmRadioButton.Name = "NaoPbmRadioButton"
        Me.NaoPbmRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.NaoPbmRadioButton.TabIndex = 1
        Me.NaoPbmRadioButton.TabStop = True
        Me.NaoPbmRadioButton.Text = "Nao"
        Me.NaoPbmRadioButton.UseVisualStyleBackColor = True
        '
        'SimPbmRadioButton
        '
        Me.SimPbmRadioButton.AutoSize = True
        Me.SimPbmRadioButton.Location = New System.Drawing.Point(20, 3)
        Me.SimPbmRadioButton.Name = "SimPbmRadioButton"
        Me.SimPbmRadioButton.Size = New System.Drawing.Size(47, 19)
        Me.SimPbmRadioButton.TabIndex = 0
        Me.SimPbmRadioButton.TabStop = True
        Me.SimPbmRadioButton.Text = "Sim"
        Me.SimPbmRadioButton.UseVisualStyleBackColor = True
        '
        'Label161
        '
        Me.Label161.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label161.Location = New System.Drawing.Point(11, 38)
        Me.Label161.Name = "Label161"
        Me.Label161.Size = New System.Drawing.Size(190, 17)
        Me.Label161.TabIndex = 61
        Me.Label161.Text = "Marca Produtos"
        Me.Label161.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label162
        '
        Me.Label162.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label162.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label162.Location = New System.Drawing.Point(11, 13)
        Me.Label162.Name = "Label162"
        Me.Label162.Size = New System.Drawing.Size(360, 17)
        Me.Label162.TabIndex = 60
        Me.Label162.Text = "PBM"
        Me.Label162.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label259
        '
        Me.Label259.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label259.Location = New System.Drawing.Point(266, 91)
        Me.Label259.Name = "Label259"
        Me.Label259.Size = New System.Drawing.Size(34, 17)
        Me.Label259.TabIndex = 64
        Me.Label259.Text = "(S/N)"
        Me.Label259.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'QuantidadeTextBox
        '
        Me.QuantidadeTextBox.Location = New System.Drawing.Point(212, 89)
        Me.QuantidadeTextBox.MaxLength = 1
        Me.QuantidadeTextBox.Name = "QuantidadeTextBox"
        Me.QuantidadeTextBox.Size = New System.Drawing.Size(47, 21)
        Me.QuantidadeTextBox.TabIndex = 2
        Me.QuantidadeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label263
        '
        Me.Label263.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label263.Location = New System.Drawing.Point(11, 91)
        Me.Label263.Name = "Label263"
        Me.Label263.Size = New System.Drawing.Size(190, 17)
        Me.Label263.TabIndex = 63
        Me.Label263.Text = "Quantidade Automática"
        Me.Label263.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label270
        '
        Me.Label270.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label270.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label270.Location = New System.Drawing.Point(11, 66)
        Me.Label270.Name = "Label270"
        Me.Label270.Size = New System.Drawing.Size(360, 17)
        Me.Label270.TabIndex = 62
        Me.Label270.Text = "Promoção"
        Me.Label270.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValidaReceitaTextBox
        '
        Me.ValidaReceitaTextBox.Location = New System.Drawing.Point(212, 162)
        Me.ValidaReceitaTextBox.MaxLength = 200
        Me.ValidaReceitaTextBox.Name = "ValidaReceitaTextBox"
        Me.ValidaReceitaTextBox.Size = New System.Drawing.Size(155, 21)
        Me.ValidaReceitaTextBox.TabIndex = 5
        '
        'ControleTextBox
        '
        Me.ControleTextBox.Location = New System.Drawing.Point(212, 138)
        Me.ControleTextBox.MaxLength = 200
        Me.ControleTextBox.Name = "ControleTextBox"
        Me.ControleTextBox.Size = New System.Drawing.Size(155, 21)
        Me.ControleTextBox.TabIndex = 4
        '
        'Label114
        '
        Me.Label114.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label114.Location = New System.Drawing.Point(11, 164)
        Me.Label114.Name = "Label114"
        Me.Label114.Size = New System.Drawing.Size(190, 17)
        Me.Label114.TabIndex = 67
        Me.Label114.Text = "Validade da Receita"
        Me.Label114.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label70
        '
        Me.Label70.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.Location = New System.Drawing.Point(11, 140)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(190, 17)
        Me.Label70.TabIndex = 66
        Me.Label70.Text = "Controle"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label72
        '
        Me.Label72.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label72.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label72.Location = New System.Drawing.Point(11, 115)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(360, 17)
        Me.Label72.TabIndex = 65
        Me.Label72.Text = "Psico"
        Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label299
        '
        Me.Label299.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label299.Location = New System.Drawing.Point(290, 323)
        Me.Label299.Name = "Label299"
        Me.Label299.Size = New System.Drawing.Size(34, 17)
        Me.Label299.TabIndex = 23
        Me.Label299.Text = "(S/N)"
        Me.Label299.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ValorFCPTextBox
        '
        Me.ValorFCPTextBox.Location = New System.Drawing.Point(244, 321)
        Me.ValorFCPTextBox.MaxLength = 1
        Me.ValorFCPTextBox.Name = "ValorFCPTextBox"
        Me.ValorFCPTextBox.Size = New System.Drawing.Size(40, 21)
        Me.ValorFCPTextBox.TabIndex = 13
        Me.ValorFCPTextBox.Text = "N"
        Me.ValorFCPTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label300
        '
        Me.Label300.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label300.Location = New System.Drawing.Point(11, 323)
        Me.Label300.Name = "Label300"
        Me.Label300.Size = New System.Drawing.Size(227, 17)
        Me.Label300.TabIndex = 20
        Me.Label300.Text = "Atualiza Valor com FCP"
        Me.Label300.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label297
        '
        Me.Label297.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label297.Location = New System.Drawing.Point(290, 422)
        Me.Label297.Name = "Label297"
        Me.Label297.Size = New System.Drawing.Size(34, 17)
        Me.Label297.TabIndex = 38
        Me.Label297.Text = "(S/N)"
        Me.Label297.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CustoFCPTextBox
        '
        Me.CustoFCPTextBox.Location = New System.Drawing.Point(244, 420)
        Me.CustoFCPTextBox.MaxLength = 1
        Me.CustoFCPTextBox.Name = "CustoFCPTextBox"
        Me.CustoFCPTextBox.Size = New System.Drawing.Size(40, 21)
        Me.CustoFCPTextBox.TabIndex = 21
        Me.CustoFCPTextBox.Text = "S"
        Me.CustoFCPTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label298
        '
        Me.Label298.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label298.Location = New System.Drawing.Point(11, 422)
        Me.Label298.Name = "Label298"
        Me.Label298.Size = New System.Drawing.Size(226, 17)
        Me.Label298.TabIndex = 37
        Me.Label298.Text = "Atualiza Custo com FCP"
        Me.Label298.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label245
        '
        Me.Label245.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label245.Location = New System.Drawing.Point(290, 396)
        Me.Label245.Name = "Label245"
        Me.Label245.Size = New System.Drawing.Size(34, 17)
        Me.Label245.TabIndex = 36
        Me.Label245.Text = "(S/N)"
        Me.Label245.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label244
        '
        Me.Label244.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label244.Location = New System.Drawing.Point(290, 371)
        Me.Label244.Name = "Label244"
        Me.Label244.Size = New System.Drawing.Size(34, 17)
        Me.Label244.TabIndex = 33
        Me.Label244.Text = "(S/N)"
        Me.Label244.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label243
        '
        Me.Label243.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label243.Location = New System.Drawing.Point(290, 347)
        Me.Label243.Name = "Label243"
        Me.Label243.Size = New System.Drawing.Size(34, 17)
        Me.Label243.TabIndex = 28
        Me.Label243.Text = "(S/N)"
        Me.Label243.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label242
        '
        Me.Label242.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label242.Location = New System.Drawing.Point(290, 298)
        Me.Label242.Name = "Label242"
        Me.Label242.Size = New System.Drawing.Size(34, 17)
        Me.Label242.TabIndex = 18
        Me.Label242.Text = "(S/N)"
        Me.Label242.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label241
        '
        Me.Label241.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label241.Location = New System.Drawing.Point(290, 273)
        Me.Label241.Name = "Label241"
        Me.Label241.Size = New System.Drawing.Size(34, 17)
        Me.Label241.TabIndex = 14
        Me.Label241.Text = "(S/N)"
        Me.Label241.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label240
        '
        Me.Label240.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label240.Location = New System.Drawing.Point(290, 248)
        Me.Label240.Name = "Label240"
        Me.Label240.Size = New System.Drawing.Size(34, 17)
        Me.Label240.TabIndex = 8
        Me.Label240.Text = "(S/N)"
        Me.Label240.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    End Sub
End Class
