Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()

        InformaProdutoTextBox.TabIndex = 35
        Label170.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label170.Location = New System.Drawing.Point(383, 104)
        Label170.Name = "Label170"
        Label170.Size = New System.Drawing.Size(159, 17)
        Label170.TabIndex = 34
        Label170.Text = "Informa Produto"
        Label170.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label171.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label171.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label171.Location = New System.Drawing.Point(383, 76)
        Label171.Name = "Label171"
        Label171.Size = New System.Drawing.Size(359, 17)
        Label171.TabIndex = 33
        Label171.Text = "F3"
        Label171.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        BarraTextBox.Location = New System.Drawing.Point(583, 40)
        BarraTextBox.MaxLength = 200
        BarraTextBox.Name = "BarraTextBox"
        BarraTextBox.Size = New System.Drawing.Size(159, 21)
        BarraTextBox.TabIndex = 32
        ExecutaPagamentoTextBox.Location = New System.Drawing.Point(563, 336)
        ExecutaPagamentoTextBox.MaxLength = 200
        ExecutaPagamentoTextBox.Name = "ExecutaPagamentoTextBox"
        ExecutaPagamentoTextBox.Size = New System.Drawing.Size(180, 21)
        ExecutaPagamentoTextBox.TabIndex = 47
        VendaCartaoTextBox.Location = New System.Drawing.Point(213, 370)
        VendaCartaoTextBox.MaxLength = 200
        VendaCartaoTextBox.Name = "VendaCartaoTextBox"
        VendaCartaoTextBox.Size = New System.Drawing.Size(42, 21)
        VendaCartaoTextBox.TabIndex = 22
        QtdeValorTextBox.Location = New System.Drawing.Point(213, 343)
        QtdeValorTextBox.MaxLength = 200
        QtdeValorTextBox.Name = "QtdeValorTextBox"
        QtdeValorTextBox.Size = New System.Drawing.Size(157, 21)
        QtdeValorTextBox.TabIndex = 20
        IdentificacaocpfTextBox.Location = New System.Drawing.Point(213, 317)
        IdentificacaocpfTextBox.MaxLength = 200
        IdentificacaocpfTextBox.Name = "IdentificacaocpfTextBox"
        IdentificacaocpfTextBox.Size = New System.Drawing.Size(157, 21)
        IdentificacaocpfTextBox.TabIndex = 18
        HorarioReducaozTextBox.Location = New System.Drawing.Point(213, 292)
        HorarioReducaozTextBox.MaxLength = 200
        HorarioReducaozTextBox.Name = "HorarioReducaozTextBox"
        HorarioReducaozTextBox.Size = New System.Drawing.Size(157, 21)
        HorarioReducaozTextBox.TabIndex = 16
        ExecutaNoCheckoutTextBox.Location = New System.Drawing.Point(563, 310)
        ExecutaNoCheckoutTextBox.MaxLength = 200
        ExecutaNoCheckoutTextBox.Name = "ExecutaNoCheckoutTextBox"
        ExecutaNoCheckoutTextBox.Size = New System.Drawing.Size(180, 21)
        ExecutaNoCheckoutTextBox.TabIndex = 45
        Label144.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label144.Location = New System.Drawing.Point(383, 40)
        Label144.Name = "Label144"
        Label144.Size = New System.Drawing.Size(159, 17)
        Label144.TabIndex = 31
        Label144.Text = "Tipo de Barra"
        Label144.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label145.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label145.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label145.Location = New System.Drawing.Point(383, 12)
        Label145.Name = "Label145"
        Label145.Size = New System.Drawing.Size(359, 17)
        Label145.TabIndex = 30
        Label145.Text = "Código de Barra"
        Label145.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label129.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label129.Location = New System.Drawing.Point(383, 336)
        Label129.Name = "Label129"
        Label129.Size = New System.Drawing.Size(159, 17)
        Label129.TabIndex = 46
        Label129.Text = "Executar Após Pagamento"
        Label129.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label86.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label86.Location = New System.Drawing.Point(10, 372)
        Label86.Name = "Label86"
        Label86.Size = New System.Drawing.Size(197, 17)
        Label86.TabIndex = 21
        Label86.Text = "Venda Cartão com Autorização"
        Label86.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label8.Location = New System.Drawing.Point(10, 345)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(159, 17)
        Label8.TabIndex = 19
        Label8.Text = "Qtde Valor Total Peso"
        Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label9.Location = New System.Drawing.Point(10, 319)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(159, 17)
        Label9.TabIndex = 17
        Label9.Text = "Identificação de CPF"
        Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label85.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label85.Location = New System.Drawing.Point(10, 294)
        Label85.Name = "Label85"
        Label85.Size = New System.Drawing.Size(159, 17)
        Label85.TabIndex = 15
        Label85.Text = "Horário Redução Z"
        Label85.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label84.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label84.Location = New System.Drawing.Point(376, 5)
        Label84.Name = "Label84"
        Label84.Size = New System.Drawing.Size(2, 459)
        Label84.TabIndex = 58
        TerminalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        TerminalComboBox.FormattingEnabled = True
        TerminalComboBox.Location = New System.Drawing.Point(11, 12)
        TerminalComboBox.Name = "TerminalComboBox"
        TerminalComboBox.Size = New System.Drawing.Size(359, 23)
        TerminalComboBox.TabIndex = 0
        Label83.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label83.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label83.Location = New System.Drawing.Point(8, 269)
        Label83.Name = "Label83"
        Label83.Size = New System.Drawing.Size(362, 17)
        Label83.TabIndex = 14
        Label83.Text = "Checkout"
        Label83.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label74.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label74.Location = New System.Drawing.Point(383, 310)
        Label74.Name = "Label74"
        Label74.Size = New System.Drawing.Size(155, 17)
        Label74.TabIndex = 44
        Label74.Text = "Executar no Checkout"
        Label74.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label81.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label81.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label81.Location = New System.Drawing.Point(386, 279)
        Label81.Name = "Label81"
        Label81.Size = New System.Drawing.Size(359, 17)
        Label81.TabIndex = 43
        Label81.Text = "Telas Auxiliares"
        Label81.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label24.Location = New System.Drawing.Point(749, 5)
        Label24.Name = "Label24"
        Label24.Size = New System.Drawing.Size(2, 459)
        Label24.TabIndex = 57
        Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label23.Location = New System.Drawing.Point(5, 5)
        Label23.Name = "Label23"
        Label23.Size = New System.Drawing.Size(2, 459)
        Label23.TabIndex = 56
        Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label15.Location = New System.Drawing.Point(6, 462)
        Label15.Name = "Label15"
        Label15.Size = New System.Drawing.Size(745, 2)
        Label15.TabIndex = 55
        Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label14.Location = New System.Drawing.Point(4, 5)
        Label14.Name = "Label14"
        Label14.Size = New System.Drawing.Size(745, 2)
        Label14.TabIndex = 54
        Valnevik.Controls.Add(Me.llblConfigurarOutrasIntegracoes)
        Valnevik.Controls.Add(Me.TlsComboBox)
        Valnevik.Controls.Add(Me.Label304)
        Valnevik.Controls.Add(Me.GravaOrcTextBox)
        Valnevik.Controls.Add(Me.Label189)
        Valnevik.Controls.Add(Me.FidelidadeLogTextBox)
        Valnevik.Controls.Add(Me.Label168)
        Valnevik.Controls.Add(Me.IntegracaoLogTextBox)
        Valnevik.Controls.Add(Me.Label167)
        Valnevik.Controls.Add(Me.TipoFidelComboBox)
        Valnevik.Controls.Add(Me.Label130)
        Valnevik.Controls.Add(Me.TokenFideTextBox)
        Valnevik.Controls.Add(Me.EndFideTextBox)
        Valnevik.Controls.Add(Me.Label164)
        Valnevik.Controls.Add(Me.Label165)
        Valnevik.Controls.Add(Me.Label166)
        Valnevik.Controls.Add(Me.TipoIntegracaoComboBox)
        Valnevik.Controls.Add(Me.Label95)
        Valnevik.Controls.Add(Me.TokenIntegracaoTextBox)
        Valnevik.Controls.Add(Me.EndIntegracaoTextBox)
        Valnevik.Controls.Add(Me.Label71)
        Valnevik.Controls.Add(Me.Label78)
        Valnevik.Controls.Add(Me.Label92)
        Valnevik.Controls.Add(Me.ValnevikObdalinTextBox)
        Valnevik.Controls.Add(Me.valnevikLogTraceTextBox)
        Valnevik.Controls.Add(Me.ValnevikArquivoTextBox)
        Valnevik.Controls.Add(Me.Label247)
        Valnevik.Controls.Add(Me.Label260)
        Valnevik.Controls.Add(Me.Label261)
        Valnevik.Controls.Add(Me.Label262)
        Valnevik.Controls.Add(Me.Label264)
        Valnevik.Controls.Add(Me.Label265)
        Valnevik.Controls.Add(Me.Label266)
        Valnevik.Controls.Add(Me.Label267)
        Valnevik.Controls.Add(Me.Label268)
        Valnevik.Controls.Add(Me.Label269)
        Valnevik.Location = New System.Drawing.Point(4, 24)
        Valnevik.Name = "Valnevik"
        Valnevik.Size = New System.Drawing.Size(755, 468)
        Valnevik.TabIndex = 10
        Valnevik.Text = "Valnevik"
        Valnevik.UseVisualStyleBackColor = True
        '
        'llblConfigurarOutrasIntegracoes
        '
        Me.llblConfigurarOutrasIntegracoes.AutoSize = True
        Me.llblConfigurarOutrasIntegracoes.Location = New System.Drawing.Point(384, 198)
        Me.llblConfigurarOutrasIntegracoes.Name = "llblConfigurarOutrasIntegracoes"
        Me.llblConfigurarOutrasIntegracoes.Size = New System.Drawing.Size(180, 15)
        Me.llblConfigurarOutrasIntegracoes.TabIndex = 30
        Me.llblConfigurarOutrasIntegracoes.TabStop = True
        Me.llblConfigurarOutrasIntegracoes.Text = "Configurar Outras Integrações"
        '
        'TlsComboBox
        '
        Me.TlsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TlsComboBox.FormattingEnabled = True
        Me.TlsComboBox.Location = New System.Drawing.Point(476, 157)
        Me.TlsComboBox.Name = "TlsComboBox"
        Me.TlsComboBox.Size = New System.Drawing.Size(264, 23)
        Me.TlsComboBox.TabIndex = 29
        '
        'Label304
        '
        Me.Label304.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label304.Location = New System.Drawing.Point(384, 159)
        Me.Label304.Name = "Label304"
        Me.Label304.Size = New System.Drawing.Size(86, 17)
        Me.Label304.TabIndex = 28
        Me.Label304.Text = "TLS"
        Me.Label304.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GravaOrcTextBox
        '
        Me.GravaOrcTextBox.Location = New System.Drawing.Point(236, 129)
        Me.GravaOrcTextBox.MaxLength = 200
        Me.GravaOrcTextBox.Name = "GravaOrcTextBox"
        Me.GravaOrcTextBox.Size = New System.Drawing.Size(134, 21)
        Me.GravaOrcTextBox.TabIndex = 5
        '
        'Label189
        '
        Me.Label189.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label189.Location = New System.Drawing.Point(13, 130)
        Me.Label189.Name = "Label189"
        Me.Label189.Size = New System.Drawing.Size(217, 17)
        Me.Label189.TabIndex = 4
        Me.Label189.Text = "Grava Orçamento (S/N)"
        Me.Label189.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FidelidadeLogTextBox
        '
        Me.FidelidadeLogTextBox.Location = New System.Drawing.Point(105, 380)
        Me.FidelidadeLogTextBox.MaxLength = 200
        Me.FidelidadeLogTextBox.Name = "FidelidadeLogTextBox"
        Me.FidelidadeLogTextBox.Size = New System.Drawing.Size(264, 21)
        Me.FidelidadeLogTextBox.TabIndex = 18
        '
        'Label168
        '
        Me.Label168.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label168.Location = New System.Drawing.Point(13, 382)
        Me.Label168.Name = "Label168"
        Me.Label168.Size = New System.Drawing.Size(86, 17)
        Me.Label168.TabIndex = 17
        Me.Label168.Text = "Trace-Log"
        Me.Label168.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IntegracaoLogTextBox
        '
        Me.IntegracaoLogTextBox.Location = New System.Drawing.Point(476, 128)
        Me.IntegracaoLogTextBox.MaxLength = 200
        Me.IntegracaoLogTextBox.Name = "IntegracaoLogTextBox"
        Me.IntegracaoLogTextBox.Size = New System.Drawing.Size(264, 21)
        Me.IntegracaoLogTextBox.TabIndex = 27
        '
        'Label167
        '
        Me.Label167.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label167.Location = New System.Drawing.Point(384, 130)
        Me.Label167.Name = "Label167"
        Me.Label167.Size = New System.Drawing.Size(86, 17)
        Me.Label167.TabIndex = 26
        Me.Label167.Text = "Trace-Log"
        Me.Label167.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TipoFidelComboBox
        '
        Me.TipoFidelComboBox.FormattingEnabled = True
        Me.TipoFidelComboBox.Location = New System.Drawing.Point(105, 290)
        Me.TipoFidelComboBox.Name = "TipoFidelComboBox"
        Me.TipoFidelComboBox.Size = New System.Drawing.Size(264, 23)
        Me.TipoFidelComboBox.TabIndex = 12
        '
        'Label130
        '
        Me.Label130.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label130.Location = New System.Drawing.Point(13, 292)
        Me.Label130.Name = "Label130"
        Me.Label130.Size = New System.Drawing.Size(86, 17)
        Me.Label130.TabIndex = 11
        Me.Label130.Text = "Tipo"
        Me.Label130.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TokenFideTextBox
        '
        Me.TokenFideTextBox.Location = New System.Drawing.Point(105, 351)
        Me.TokenFideTextBox.MaxLength = 200
        Me.TokenFideTextBox.Name = "TokenFideTextBox"
        Me.TokenFideTextBox.Size = New System.Drawing.Size(264, 21)
        Me.TokenFideTextBox.TabIndex = 16
        '
        'EndFideTextBox
        '
        Me.EndFideTextBox.Location = New System.Drawing.Point(105, 321)
        Me.EndFideTextBox.MaxLength = 200
        Me.EndFideTextBox.Name = "EndFideTextBox"
        Me.EndFideTextBox.Size = New System.Drawing.Size(264, 21)
        Me.EndFideTextBox.TabIndex = 14
        '
        'Label164
        '
        Me.Label164.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label164.Location = New System.Drawing.Point(13, 353)
        Me.Label164.Name = "Label164"
        Me.Label164.Size = New System.Drawing.Size(86, 17)
        Me.Label164.TabIndex = 15
        Me.Label164.Text = "Token"
        Me.Label164.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label165
        '
        Me.Label165.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label165.Location = New System.Drawing.Point(12, 322)
        Me.Label165.Name = "Label165"
        Me.Label165.Size = New System.Drawing.Size(87, 17)
        Me.Label165.TabIndex = 13
        Me.Label165.Text = "Endereço"
        Me.Label165.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label166
        '
        Me.Label166.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label166.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label166.Location = New System.Drawing.Point(13, 262)
        Me.Label166.Name = "Label166"
        Me.Label166.Size = New System.Drawing.Size(357, 17)
        Me.Label166.TabIndex = 10
        Me.Label166.Text = "Fidelidade"
        Me.Label166.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TipoIntegracaoComboBox
        '
        Me.TipoIntegracaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoIntegracaoComboBox.FormattingEnabled = True
        Me.TipoIntegracaoComboBox.Location = New System.Drawing.Point(476, 40)
        Me.TipoIntegracaoComboBox.Name = "TipoIntegracaoComboBox"
        Me.TipoIntegracaoComboBox.Size = New System.Drawing.Size(264, 23)
        Me.TipoIntegracaoComboBox.TabIndex = 21
        '
        'Label95
        '
        Me.Label95.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label95.Location = New System.Drawing.Point(384, 42)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(86, 17)
        Me.Label95.TabIndex = 20
        Me.Label95.Text = "Tipo"
        Me.Label95.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TokenIntegracaoTextBox
        '
        Me.TokenIntegracaoTextBox.Location = New System.Drawing.Point(476, 101)
        Me.TokenIntegracaoTextBox.MaxLength = 200
        Me.TokenIntegracaoTextBox.Name = "TokenIntegracaoTextBox"
        Me.TokenIntegracaoTextBox.Size = New System.Drawing.Size(264, 21)
        Me.TokenIntegracaoTextBox.TabIndex = 25
        '
        'EndIntegracaoTextBox
        '
        Me.EndIntegracaoTextBox.Location = New System.Drawing.Point(476, 71)
        Me.EndIntegracaoTextBox.MaxLength = 200
        Me.EndIntegracaoTextBox.Name = "EndIntegracaoTextBox"
        Me.EndIntegracaoTextBox.Size = New System.Drawing.Size(264, 21)
        Me.EndIntegracaoTextBox.TabIndex = 23
        '
        'Label71
        '
        Me.Label71.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label71.Location = New System.Drawing.Point(384, 103)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(86, 17)
        Me.Label71.TabIndex = 24
        Me.Label71.Text = "Token"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label78
        '
        Me.Label78.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label78.Location = New System.Drawing.Point(383, 72)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(87, 17)
        Me.Label78.TabIndex = 22
        Me.Label78.Text = "Endereço"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label92
        '
        Me.Label92.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label92.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label92.Location = New System.Drawing.Point(384, 12)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(357, 17)
        Me.Label92.TabIndex = 19
        Me.Label92.Text = "Integração"
        Me.Label92.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValnevikObdalinTextBox
        '
        Me.ValnevikObdalinTextBox.Location = New System.Drawing.Point(235, 183)
        Me.ValnevikObdalinTextBox.MaxLength = 200
        Me.ValnevikObdalinTextBox.Name = "ValnevikObdalinTextBox"
        Me.ValnevikObdalinTextBox.Size = New System.Drawing.Size(134, 21)
        Me.ValnevikObdalinTextBox.TabIndex = 9
        '
        'valnevikLogTraceTextBox
        '
        Me.valnevikLogTraceTextBox.Location = New System.Drawing.Point(235, 156)
        Me.valnevikLogTraceTextBox.MaxLength = 200
        Me.valnevikLogTraceTextBox.Name = "valnevikLogTraceTextBox"
        Me.valnevikLogTraceTextBox.Size = New System.Drawing.Size(134, 21)
        Me.valnevikLogTraceTextBox.TabIndex = 7
        '
        'ValnevikArquivoTextBox
        '
        Me.ValnevikArquivoTextBox.Location = New System.Drawing.Point(236, 35)
        Me.ValnevikArquivoTextBox.MaxLength = 200
        Me.ValnevikArquivoTextBox.Name = "ValnevikArquivoTextBox"
        Me.ValnevikArquivoTextBox.Size = New System.Drawing.Size(134, 21)
        Me.ValnevikArquivoTextBox.TabIndex = 2
        '
        'Label247
        '
        Me.Label247.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label247.Location = New System.Drawing.Point(747, 6)
        Me.Label247.Name = "Label247"
        Me.Label247.Size = New System.Drawing.Size(2, 459)
        Me.Label247.TabIndex = 31
        '
        'Label260
        '
        Me.Label260.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label260.Location = New System.Drawing.Point(12, 184)
        Me.Label260.Name = "Label260"
        Me.Label260.Size = New System.Drawing.Size(217, 17)
        Me.Label260.TabIndex = 8
        Me.Label260.Text = "Obdalin"
        Me.Label260.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label261
        '
        Me.Label261.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label261.Location = New System.Drawing.Point(12, 157)
        Me.Label261.Name = "Label261"
        Me.Label261.Size = New System.Drawing.Size(217, 17)
        Me.Label261.TabIndex = 6
        Me.Label261.Text = "LogTrace"
        Me.Label261.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label262
        '
        Me.Label262.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label262.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label262.Location = New System.Drawing.Point(13, 101)
        Me.Label262.Name = "Label262"
        Me.Label262.Size = New System.Drawing.Size(357, 17)
        Me.Label262.TabIndex = 3
        Me.Label262.Text = "Geral"
        Me.Label262.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label264
        '
        Me.Label264.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label264.Location = New System.Drawing.Point(13, 36)
        Me.Label264.Name = "Label264"
        Me.Label264.Size = New System.Drawing.Size(217, 17)
        Me.Label264.TabIndex = 1
        Me.Label264.Text = "Arquivo"
        Me.Label264.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label265
        '
        Me.Label265.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label265.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label265.Location = New System.Drawing.Point(13, 12)
        Me.Label265.Name = "Label265"
        Me.Label265.Size = New System.Drawing.Size(357, 17)
        Me.Label265.TabIndex = 0
        Me.Label265.Text = "Erro"
        Me.Label265.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label266
        '
        Me.Label266.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label266.Location = New System.Drawing.Point(5, 5)
        Me.Label266.Name = "Label266"
        Me.Label266.Size = New System.Drawing.Size(2, 459)
        Me.Label266.TabIndex = 32
        '
        'Label267
        '
        Me.Label267.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label267.Location = New System.Drawing.Point(5, 462)
        Me.Label267.Name = "Label267"
        Me.Label267.Size = New System.Drawing.Size(745, 2)
        Me.Label267.TabIndex = 33
        '
        'Label268
        '
        Me.Label268.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label268.Location = New System.Drawing.Point(5, 5)
        Me.Label268.Name = "Label268"
        Me.Label268.Size = New System.Drawing.Size(745, 2)
        Me.Label268.TabIndex = 34
        '
        'Label269
        '
        Me.Label269.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label269.Location = New System.Drawing.Point(376, 6)
        Me.Label269.Name = "Label269"
        Me.Label269.Size = New System.Drawing.Size(2, 457)
        Me.Label269.TabIndex = 35
        '
        'Obdalin
        '
        Me.Obdalin.Controls.Add(Me.ObdalinNotificacaoTextBox)
        Me.Obdalin.Controls.Add(Me.ObdalinTransferenciaTextBox)
        Me.Obdalin.Controls.Add(Me.ObdalinDataTextBox)
        Me.Obdalin.Controls.Add(Me.ObdalinAlteracaoTextBox)
        Me.Obdalin.Controls.Add(Me.Label133)
        Me.Obdalin.Controls.Add(Me.Label218)
        Me.Obdalin.Controls.Add(Me.Label219)
        Me.Obdalin.Controls.Add(Me.Label221)
        Me.Obdalin.Controls.Add(Me.Label222)
        Me.Obdalin.Controls.Add(Me.Label223)
        Me.Obdalin.Controls.Add(Me.Label224)
        Me.Obdalin.Controls.Add(Me.Label225)
        Me.Obdalin.Controls.Add(Me.Label226)
        Me.Obdalin.Controls.Add(Me.Label227)
        Me.Obdalin.Controls.Add(Me.Label228)
        Me.Obdalin.Location = New System.Drawing.Point(4, 24)
        Me.Obdalin.Name = "Obdalin"
        Me.Obdalin.Size = New System.Drawing.Size(755, 468)
        Me.Obdalin.TabIndex = 9
        Me.Obdalin.Text = "Obdalin"
        Me.Obdalin.UseVisualStyleBackColor = True
        '
        'ObdalinNotificacaoTextBox
        '
        Me.ObdalinNotificacaoTextBox.Location = New System.Drawing.Point(236, 160)
        Me.ObdalinNotificacaoTextBox.MaxLength = 200
        Me.ObdalinNotificacaoTextBox.Name = "ObdalinNotificacaoTextBox"
        Me.ObdalinNotificacaoTextBox.Size = New System.Drawing.Size(134, 21)
        Me.ObdalinNotificacaoTextBox.TabIndex = 9
        '
        'ObdalinTransferenciaTextBox
        '
        Me.ObdalinTransferenciaTextBox.Location = New System.Drawing.Point(236, 85)
        Me.ObdalinTransferenciaTextBox.MaxLength = 200
        Me.ObdalinTransferenciaTextBox.Name = "ObdalinTransferenciaTextBox"
        Me.ObdalinTransferenciaTextBox.Size = New System.Drawing.Size(134, 21)
        Me.ObdalinTransferenciaTextBox.TabIndex = 6
        '
        'ObdalinDataTextBox
        '
        Me.ObdalinDataTextBox.Location = New System.Drawing.Point(236, 60)
        Me.ObdalinDataTextBox.MaxLength = 200
        Me.ObdalinDataTextBox.Name = "ObdalinDataTextBox"
        Me.ObdalinDataTextBox.Size = New System.Drawing.Size(134, 21)
        Me.ObdalinDataTextBox.TabIndex = 4
        '
        'ObdalinAlteracaoTextBox
        '
        Me.ObdalinAlteracaoTextBox.Location = New System.Drawing.Point(236, 35)
        Me.ObdalinAlteracaoTextBox.MaxLength = 200
        Me.ObdalinAlteracaoTextBox.Name = "ObdalinAlteracaoTextBox"
        Me.ObdalinAlteracaoTextBox.Size = New System.Drawing.Size(134, 21)
        Me.ObdalinAlteracaoTextBox.TabIndex = 2
        '
        'Label133
        '
        Me.Label133.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label133.Location = New System.Drawing.Point(747, 6)
        Me.Label133.Name = "Label133"
        Me.Label133.Size = New System.Drawing.Size(2, 459)
        Me.Label133.TabIndex = 10
        '
        'Label218
        '
        Me.Label218.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label218.Location = New System.Drawing.Point(13, 161)
        Me.Label218.Name = "Label218"
        Me.Label218.Size = New System.Drawing.Size(217, 17)
        Me.Label218.TabIndex = 8
        Me.Label218.Text = "Notificação"
        Me.Label218.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label219
        '
        Me.Label219.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label219.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label219.Location = New System.Drawing.Point(13, 136)
        Me.Label219.Name = "Label219"
        Me.Label219.Size = New System.Drawing.Size(357, 17)
        Me.Label219.TabIndex = 7
        Me.Label219.Text = "Transferência"
        Me.Label219.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label221
        '
        Me.Label221.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label221.Location = New System.Drawing.Point(13, 86)
        Me.Label221.Name = "Label221"
        Me.Label221.Size = New System.Drawing.Size(217, 17)
        Me.Label221.TabIndex = 5
        Me.Label221.Text = "Transferência"
        Me.Label221.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label222
        '
        Me.Label222.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label222.Location = New System.Drawing.Point(13, 61)
        Me.Label222.Name = "Label222"
        Me.Label222.Size = New System.Drawing.Size(217, 17)
        Me.Label222.TabIndex = 3
        Me.Label222.Text = "Data"
        Me.Label222.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label223
        '
        Me.Label223.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label223.Location = New System.Drawing.Point(13, 36)
        Me.Label223.Name = "Label223"
        Me.Label223.Size = New System.Drawing.Size(217, 17)
        Me.Label223.TabIndex = 1
        Me.Label223.Text = "Alteração"
        Me.Label223.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label224
        '
        Me.Label224.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label224.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label224.Location = New System.Drawing.Point(13, 12)
        Me.Label224.Name = "Label224"
        Me.Label224.Size = New System.Drawing.Size(357, 17)
        Me.Label224.TabIndex = 0
        Me.Label224.Text = "Timer"
        Me.Label224.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label225
        '
        Me.Label225.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label225.Location = New System.Drawing.Point(5, 5)
        Me.Label225.Name = "Label225"
        Me.Label225.Size = New System.Drawing.Size(2, 459)
        Me.Label225.TabIndex = 11
        '
        'Label226
        '
        Me.Label226.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label226.Location = New System.Drawing.Point(5, 462)
        Me.Label226.Name = "Label226"
        Me.Label226.Size = New System.Drawing.Size(745, 2)
        Me.Label226.TabIndex = 12
        '
        'Label227
        '
        Me.Label227.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label227.Location = New System.Drawing.Point(5, 5)
        Me.Label227.Name = "Label227"
        Me.Label227.Size = New System.Drawing.Size(745, 2)
        Me.Label227.TabIndex = 13
        '
        'Label228
        '
        Me.Label228.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label228.Location = New System.Drawing.Point(376, 6)
        Me.Label228.Name = "Label228"
        Me.Label228.Size = New System.Drawing.Size(2, 456)
        Me.Label228.TabIndex = 14
        '
        'Online
        '
        Me.Online.Controls.Add(Me.GrupoAltTextBox)
        Me.Online.Controls.Add(Me.Label378)
        Me.Online.Controls.Add(Me.GrupoCadTextBox)
        Me.Online.Controls.Add(Me.Label377)
        Me.Online.Controls.Add(Me.CodIniCliTextBox)
        Me.Online.Controls.Add(Me.Label366)
        Me.Online.Controls.Add(Me.Label369)
        Me.Online.Controls.Add(Me.CodIniProdTextBox)
        Me.Online.Controls.Add(Me.Label365)
        Me.Online.Controls.Add(Me.Label349)
        Me.Online.Controls.Add(Me.Label347)
        Me.Online.Controls.Add(Me.DEspecialTextBox)
        Me.Online.Controls.Add(Me.Label348)
        Me.Online.Controls.Add(Me.UrlTextBox)
        Me.Online.Controls.Add(Me.LabelURL)
        Me.Online.Controls.Add(Me.ArqProdTextBox)
        Me.Online.Controls.Add(Me.Label289)
        Me.Online.Controls.Add(Me.Label290)
        Me.Online.Controls.Add(Me.IPTextBox)
        Me.Online.Controls.Add(Me.Label291)
        Me.Online.Controls.Add(Me.Label292)
        Me.Online.Controls.Add(Me.Label250)
        Me.Online.Controls.Add(Me.CertificadoTextBox)
        Me.Online.Controls.Add(Me.CaminhoxmlTextBox)
        Me.Online.Controls.Add(Me.Label205)
        Me.Online.Controls.Add(Me.Label206)
        Me.Online.Controls.Add(Me.Label207)
        Me.Online.Controls.Add(Me.WebTextBox)
        Me.Online.Controls.Add(Me.Label11)
        Me.Online.Controls.Add(Me.Label18)
        Me.Online.Controls.Add(Me.OnlineDataLocalTextBox)
        Me.Online.Controls.Add(Me.OnlineMaqLocalTextBox)
        Me.Online.Controls.Add(Me.OnlineDataTextBox)
        Me.Online.Controls.Add(Me.OnlineMaqTextBox)
        Me.Online.Controls.Add(Me.OnlineTimeoutTextBox)
        Me.Online.Controls.Add(Me.OnlineMesTextBox)
        Me.Online.Controls.Add(Me.OnlineQtdMesTextBox)
        Me.Online.Controls.Add(Me.Label82)
        Me.Online.Controls.Add(Me.Label87)
        Me.Online.Controls.Add(Me.Label88)
        Me.Online.Controls.Add(Me.Label89)
        Me.Online.Controls.Add(Me.Label90)
        Me.Online.Controls.Add(Me.Label91)
        Me.Online.Controls.Add(Me.Label93)
        Me.Online.Controls.Add(Me.Label94)
        Me.Online.Controls.Add(Me.Label96)
        Me.Online.Controls.Add(Me.Label97)
        Me.Online.Controls.Add(Me.Label99)
        Me.Online.Controls.Add(Me.Label100)
        Me.Online.Controls.Add(Me.Label101)
        Me.Online.Controls.Add(Me.Label102)
        Me.Online.Controls.Add(Me.Label103)
        Me.Online.Controls.Add(Me.Label108)
        Me.Online.Location = New System.Drawing.Point(4, 24)
        Me.Online.Name = "Online"
        Me.Online.Size = New System.Drawing.Size(755, 468)
        Me.Online.TabIndex = 8
        Me.Online.Text = "Online"
        Me.Online.UseVisualStyleBackColor = True
        '
        'CodIniCliTextBox
        '
        Me.CodIniCliTextBox.Location = New System.Drawing.Point(236, 37)
        Me.CodIniCliTextBox.MaxLength = 200
        Me.CodIniCliTextBox.Name = "CodIniCliTextBox"
        Me.CodIniCliTextBox.Size = New System.Drawing.Size(134, 21)
        Me.CodIniCliTextBox.TabIndex = 48
        '
        'Label366
        '
        Me.Label366.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label366.Location = New System.Drawing.Point(13, 38)
        Me.Label366.Name = "Label366"
        Me.Label366.Size = New System.Drawing.Size(217, 17)
        Me.Label366.TabIndex = 47
        Me.Label366.Text = "Código Inicial"
        Me.Label366.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label369
        '
        Me.Label369.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label369.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label369.Location = New System.Drawing.Point(13, 14)
        Me.Label369.Name = "Label369"
        Me.Label369.Size = New System.Drawing.Size(357, 17)
        Me.Label369.TabIndex = 46
        Me.Label369.Text = "Cliente"
        Me.Label369.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CodIniProdTextBox
        '
        Me.CodIniProdTextBox.Location = New System.Drawing.Point(543, 134)
        Me.CodIniProdTextBox.MaxLength = 200
        Me.CodIniProdTextBox.Name = "CodIniProdTextBox"
        Me.CodIniProdTextBox.Size = New System.Drawing.Size(198, 21)
        Me.CodIniProdTextBox.TabIndex = 45
        '
        'Label365
        '
        Me.Label365.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label365.Location = New System.Drawing.Point(384, 135)
        Me.Label365.Name = "Label365"
        Me.Label365.Size = New System.Drawing.Size(153, 17)
        Me.Label365.TabIndex = 44
        Me.Label365.Text = "Código Inicial"
        Me.Label365.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label349
        '
        Me.Label349.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label349.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label349.Location = New System.Drawing.Point(13, 170)
        Me.Label349.Name = "Label349"
        Me.Label349.Size = New System.Drawing.Size(357, 17)
        Me.Label349.TabIndex = 3
        Me.Label349.Text = "Demanda"
        Me.Label349.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label347
        '
        Me.Label347.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label347.Location = New System.Drawing.Point(298, 196)
        Me.Label347.Name = "Label347"
        Me.Label347.Size = New System.Drawing.Size(34, 17)
        Me.Label347.TabIndex = 6
        Me.Label347.Text = "Dias"
        Me.Label347.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DEspecialTextBox
        '
        Me.DEspecialTextBox.Location = New System.Drawing.Point(241, 193)
        Me.DEspecialTextBox.MaxLength = 3
        Me.DEspecialTextBox.Name = "DEspecialTextBox"
        Me.DEspecialTextBox.Size = New System.Drawing.Size(47, 21)
        Me.DEspecialTextBox.TabIndex = 5
        Me.DEspecialTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label348
        '
        Me.Label348.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label348.Location = New System.Drawing.Point(13, 197)
        Me.Label348.Name = "Label348"
        Me.Label348.Size = New System.Drawing.Size(190, 17)
        Me.Label348.TabIndex = 4
        Me.Label348.Text = "Demanda Especial"
        Me.Label348.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Location = New System.Drawing.Point(462, 225)
        Me.UrlTextBox.MaxLength = 200
        Me.UrlTextBox.Name = "UrlTextBox"
        Me.UrlTextBox.Size = New System.Drawing.Size(276, 21)
        Me.UrlTextBox.TabIndex = 32
        '
        'LabelURL
        '
        Me.LabelURL.AutoSize = True
        Me.LabelURL.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelURL.Location = New System.Drawing.Point(384, 140)
        Me.LabelURL.Name = "LabelURL"
        Me.LabelURL.Size = New System.Drawing.Size(30, 15)
        Me.LabelURL.TabIndex = 31
        Me.LabelURL.Text = "URL"
        Me.LabelURL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ArqProdTextBox
        '
        Me.ArqProdTextBox.Location = New System.Drawing.Point(543, 107)
        Me.ArqProdTextBox.MaxLength = 200
        Me.ArqProdTextBox.Name = "ArqProdTextBox"
        Me.ArqProdTextBox.Size = New System.Drawing.Size(198, 21)
        Me.ArqProdTextBox.TabIndex = 27
        '
        'Label289
        '
        Me.Label289.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label289.Location = New System.Drawing.Point(384, 108)
        Me.Label289.Name = "Label289"
        Me.Label289.Size = New System.Drawing.Size(153, 17)
        Me.Label289.TabIndex = 26
        Me.Label289.Text = "Arquivo Texto"
        Me.Label289.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label290
        '
        Me.Label290.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label290.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label290.Location = New System.Drawing.Point(384, 83)
        Me.Label290.Name = "Label290"
        Me.Label290.Size = New System.Drawing.Size(357, 17)
        Me.Label290.TabIndex = 25
        Me.Label290.Text = "Produto"
        Me.Label290.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IPTextBox
        '
        Me.IPTextBox.Location = New System.Drawing.Point(538, 45)
        Me.IPTextBox.MaxLength = 200
        Me.IPTextBox.Name = "IPTextBox"
        Me.IPTextBox.Size = New System.Drawing.Size(206, 21)
        Me.IPTextBox.TabIndex = 24
        '
        'Label291
        '
        Me.Label291.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label291.Location = New System.Drawing.Point(387, 46)
        Me.Label291.Name = "Label291"
        Me.Label291.Size = New System.Drawing.Size(133, 17)
        Me.Label291.TabIndex = 23
        Me.Label291.Text = "IP"
        Me.Label291.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label292
        '
        Me.Label292.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label292.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label292.Location = New System.Drawing.Point(387, 21)
        Me.Label292.Name = "Label292"
        Me.Label292.Size = New System.Drawing.Size(357, 17)
        Me.Label292.TabIndex = 22
        Me.Label292.Text = "Preço"
        Me.Label292.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label250
        '
        Me.Label250.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label250.Location = New System.Drawing.Point(568, 317)
        Me.Label250.Name = "Label250"
        Me.Label250.Size = New System.Drawing.Size(34, 17)
        Me.Label250.TabIndex = 38
        Me.Label250.Text = "(S/N)"
        Me.Label250.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CertificadoTextBox
        '
        Me.CertificadoTextBox.Location = New System.Drawing.Point(522, 316)
        Me.CertificadoTextBox.MaxLength = 1
        Me.CertificadoTextBox.Name = "CertificadoTextBox"
        Me.CertificadoTextBox.Size = New System.Drawing.Size(40, 21)
        Me.CertificadoTextBox.TabIndex = 37
        Me.CertificadoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CaminhoxmlTextBox
        '
        Me.CaminhoxmlTextBox.Location = New System.Drawing.Point(522, 291)
        Me.CaminhoxmlTextBox.MaxLength = 200
        Me.CaminhoxmlTextBox.Name = "CaminhoxmlTextBox"
        Me.CaminhoxmlTextBox.Size = New System.Drawing.Size(216, 21)
        Me.CaminhoxmlTextBox.TabIndex = 35
        '
        'Label205
        '
        Me.Label205.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label205.Location = New System.Drawing.Point(381, 300)
        Me.Label205.Name = "Label205"
        Me.Label205.Size = New System.Drawing.Size(129, 17)
        Me.Label205.TabIndex = 36
        Me.Label205.Text = "Cerfificado A1"
        Me.Label205.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label206
        '
        Me.Label206.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label206.Location = New System.Drawing.Point(384, 204)
        Me.Label206.Name = "Label206"
        Me.Label206.Size = New System.Drawing.Size(100, 17)
        Me.Label206.TabIndex = 34
        Me.Label206.Text = "Caminho"
        Me.Label206.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label207
        '
        Me.Label207.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label207.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label207.Location = New System.Drawing.Point(381, 267)
        Me.Label207.Name = "Label207"
        Me.Label207.Size = New System.Drawing.Size(357, 17)
        Me.Label207.TabIndex = 33
        Me.Label207.Text = "XML"
        Me.Label207.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WebTextBox
        '
        Me.WebTextBox.Location = New System.Drawing.Point(604, 198)
        Me.WebTextBox.MaxLength = 200
        Me.WebTextBox.Name = "WebTextBox"
        Me.WebTextBox.Size = New System.Drawing.Size(134, 21)
        Me.WebTextBox.TabIndex = 30
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(381, 199)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(217, 17)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Empresa"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(381, 174)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(357, 17)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "WEB"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OnlineDataLocalTextBox
        '
        Me.OnlineDataLocalTextBox.Location = New System.Drawing.Point(236, 433)
        Me.OnlineDataLocalTextBox.MaxLength = 200
        Me.OnlineDataLocalTextBox.Name = "OnlineDataLocalTextBox"
        Me.OnlineDataLocalTextBox.Size = New System.Drawing.Size(134, 21)
        Me.OnlineDataLocalTextBox.TabIndex = 21
        '
        'OnlineMaqLocalTextBox
        '
        Me.OnlineMaqLocalTextBox.Location = New System.Drawing.Point(236, 409)
        Me.OnlineMaqLocalTextBox.MaxLength = 200
        Me.OnlineMaqLocalTextBox.Name = "OnlineMaqLocalTextBox"
        Me.OnlineMaqLocalTextBox.Size = New System.Drawing.Size(134, 21)
        Me.OnlineMaqLocalTextBox.TabIndex = 19
        '
        'OnlineDataTextBox
        '
        Me.OnlineDataTextBox.Location = New System.Drawing.Point(236, 383)
        Me.OnlineDataTextBox.MaxLength = 200
        Me.OnlineDataTextBox.Name = "OnlineDataTextBox"
        Me.OnlineDataTextBox.Size = New System.Drawing.Size(134, 21)
        Me.OnlineDataTextBox.TabIndex = 17
        '
        'OnlineMaqTextBox
        '
        Me.OnlineMaqTextBox.Location = New System.Drawing.Point(236, 358)
        Me.OnlineMaqTextBox.MaxLength = 200
        Me.OnlineMaqTextBox.Name = "OnlineMaqTextBox"
        Me.OnlineMaqTextBox.Size = New System.Drawing.Size(134, 21)
        Me.OnlineMaqTextBox.TabIndex = 15
        '
        'OnlineTimeoutTextBox
        '
        Me.OnlineTimeoutTextBox.Location = New System.Drawing.Point(236, 306)
        Me.OnlineTimeoutTextBox.MaxLength = 200
        Me.OnlineTimeoutTextBox.Name = "OnlineTimeoutTextBox"
        Me.OnlineTimeoutTextBox.Size = New System.Drawing.Size(134, 21)
        Me.OnlineTimeoutTextBox.TabIndex = 12
        '
        'OnlineMesTextBox
        '
        Me.OnlineMesTextBox.Location = New System.Drawing.Point(236, 254)
        Me.OnlineMesTextBox.MaxLength = 200
        Me.OnlineMesTextBox.Name = "OnlineMesTextBox"
        Me.OnlineMesTextBox.Size = New System.Drawing.Size(134, 21)
        Me.OnlineMesTextBox.TabIndex = 9
        '
        'OnlineQtdMesTextBox
        '
        Me.OnlineQtdMesTextBox.Location = New System.Drawing.Point(236, 138)
        Me.OnlineQtdMesTextBox.MaxLength = 200
        Me.OnlineQtdMesTextBox.Name = "OnlineQtdMesTextBox"
        Me.OnlineQtdMesTextBox.Size = New System.Drawing.Size(134, 21)
        Me.OnlineQtdMesTextBox.TabIndex = 2
        '
        'Label82
        '
        Me.Label82.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label82.Location = New System.Drawing.Point(747, 6)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(2, 459)
        Me.Label82.TabIndex = 39
        '
        'Label87
        '
        Me.Label87.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label87.Location = New System.Drawing.Point(13, 434)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(217, 17)
        Me.Label87.TabIndex = 20
        Me.Label87.Text = "DataLocal"
        Me.Label87.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label88
        '
        Me.Label88.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label88.Location = New System.Drawing.Point(13, 410)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(217, 17)
        Me.Label88.TabIndex = 18
        Me.Label88.Text = "MaqLocal"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label89
        '
        Me.Label89.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label89.Location = New System.Drawing.Point(13, 384)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(217, 17)
        Me.Label89.TabIndex = 16
        Me.Label89.Text = "Data"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label90
        '
        Me.Label90.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label90.Location = New System.Drawing.Point(13, 359)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(217, 17)
        Me.Label90.TabIndex = 14
        Me.Label90.Text = "Maq"
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label91
        '
        Me.Label91.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label91.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label91.Location = New System.Drawing.Point(13, 334)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(357, 17)
        Me.Label91.TabIndex = 13
        Me.Label91.Text = "Verbco"
        Me.Label91.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label93
        '
        Me.Label93.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label93.Location = New System.Drawing.Point(13, 307)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(217, 17)
        Me.Label93.TabIndex = 11
        Me.Label93.Text = "Timeout"
        Me.Label93.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label94
        '
        Me.Label94.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label94.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label94.Location = New System.Drawing.Point(13, 282)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(357, 17)
        Me.Label94.TabIndex = 10
        Me.Label94.Text = "Ping"
        Me.Label94.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label96
        '
        Me.Label96.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.Location = New System.Drawing.Point(13, 255)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(217, 17)
        Me.Label96.TabIndex = 8
        Me.Label96.Text = "Mês"
        Me.Label96.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label97
        '
        Me.Label97.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label97.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label97.Location = New System.Drawing.Point(13, 229)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(357, 17)
        Me.Label97.TabIndex = 7
        Me.Label97.Text = "Log"
        Me.Label97.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label99
        '
        Me.Label99.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label99.Location = New System.Drawing.Point(13, 139)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(217, 17)
        Me.Label99.TabIndex = 1
        Me.Label99.Text = "QtdMes"
        Me.Label99.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label100
        '
        Me.Label100.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label100.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label100.Location = New System.Drawing.Point(13, 115)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(357, 17)
        Me.Label100.TabIndex = 0
        Me.Label100.Text = "Compra"
        Me.Label100.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label101
        '
        Me.Label101.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label101.Location = New System.Drawing.Point(5, 5)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(2, 459)
        Me.Label101.TabIndex = 40
        '
        'Label102
        '
        Me.Label102.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label102.Location = New System.Drawing.Point(5, 462)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(745, 2)
        Me.Label102.TabIndex = 41
        '
        'Label103
        '
        Me.Label103.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label103.Location = New System.Drawing.Point(5, 5)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(745, 2)
        Me.Label103.TabIndex = 42
        '
        'Label108
        '
        Me.Label108.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label108.Location = New System.Drawing.Point(376, 6)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(2, 456)
        Me.Label108.TabIndex = 43
        '
        'Apotheke2
        '
        Me.Apotheke2.Controls.Add(Me.Label375)
        Me.Apotheke2.Controls.Add(Me.CupomFidelTextBox)
        Me.Apotheke2.Controls.Add(Me.Label376)
        Me.Apotheke2.Controls.Add(Me.BandeiraTextBox)
        Me.Apotheke2.Controls.Add(Me.Label374)
        Me.Apotheke2.Controls.Add(Me.UrlFidelidadeTextBox)
        Me.Apotheke2.Controls.Add(Me.Label373)
        Me.Apotheke2.Controls.Add(Me.TEditDuracaoTelaLogin)
        Me.Apotheke2.Controls.Add(Me.LabelDuracaoTelaLogin)
        Me.Apotheke2.Controls.Add(Me.LabelFechamentoAutomaticoSimNao)
        Me.Apotheke2.Controls.Add(Me.TextBoxFechamentoAutomatico)
        Me.Apotheke2.Controls.Add(Me.LabelFechamentoAutomatico)
        Me.Apotheke2.Controls.Add(Me.Label360)
        Me.Apotheke2.Controls.Add(Me.CalreliaURLTextBox)
        Me.Apotheke2.Controls.Add(Me.Label359)
        Me.Apotheke2.Controls.Add(Me.Label358)
        Me.Apotheke2.Controls.Add(Me.Panel3)
        Me.Apotheke2.Controls.Add(Me.TextBoxFFDiretorioDestino)
        Me.Apotheke2.Controls.Add(Me.LabelFFDiretorioDestino)
        Me.Apotheke2.Controls.Add(Me.LabelFFNomeRede)
        Me.Apotheke2.Controls.Add(Me.TextBoxFFNomeArquivo)
        Me.Apotheke2.Controls.Add(Me.LabelFFNomeArquivo)
        Me.Apotheke2.Controls.Add(Me.TextBoxFFLayout)
        Me.Apotheke2.Controls.Add(Me.LabelFFLayout)
        Me.Apotheke2.Controls.Add(Me.TextBoxFFNomeRede)
        Me.Apotheke2.Controls.Add(Me.LabelFebraFar)
        Me.Apotheke2.Controls.Add(Me.EmailTextBox)
        Me.Apotheke2.Controls.Add(Me.FechamentoDepoisTextBox)
        Me.Apotheke2.Controls.Add(Me.FechamentoAntesTextBox)
        Me.Apotheke2.Controls.Add(Me.Label163)
        Me.Apotheke2.Controls.Add(Me.Label29)
        Me.Apotheke2.Controls.Add(Me.Label32)
        Me.Apotheke2.Controls.Add(Me.Label37)
        Me.Apotheke2.Controls.Add(Me.Label336)
        Me.Apotheke2.Controls.Add(Me.TecnicaTextBox)
        Me.Apotheke2.Controls.Add(Me.Label337)
        Me.Apotheke2.Controls.Add(Me.CodFidelTextBox)
        Me.Apotheke2.Controls.Add(Me.Label288)
        Me.Apotheke2.Controls.Add(Me.PathFidelTextBox)
        Me.Apotheke2.Controls.Add(Me.FiltroSetorTextBox)
        Me.Apotheke2.Controls.Add(Me.Label287)
        Me.Apotheke2.Controls.Add(Me.FidelidadeComboBox)
        Me.Apotheke2.Controls.Add(Me.Label285)
        Me.Apotheke2.Controls.Add(Me.Label286)
        Me.Apotheke2.Controls.Add(Me.Label79)
        Me.Apotheke2.Controls.Add(Me.Label80)
        Me.Apotheke2.Controls.Add(Me.Label305)
        Me.Apotheke2.Controls.Add(Me.BuscaCepTextBox)
        Me.Apotheke2.Controls.Add(Me.Label306)
        Me.Apotheke2.Controls.Add(Me.QtCupomTextBox)
        Me.Apotheke2.Controls.Add(Me.PosologiaTextBox)
        Me.Apotheke2.Controls.Add(Me.IdentificaCFPTextBox)
        Me.Apotheke2.Controls.Add(Me.DuracaoTextBox)
        Me.Apotheke2.Controls.Add(Me.GeralLoteTextBox)
        Me.Apotheke2.Controls.Add(Me.IdentificaSaldoTextBox)
        Me.Apotheke2.Controls.Add(Me.Label60)
        Me.Apotheke2.Controls.Add(Me.Label65)
        Me.Apotheke2.Controls.Add(Me.Label54)
        Me.Apotheke2.Controls.Add(Me.Label57)
        Me.Apotheke2.Controls.Add(Me.Label75)
        Me.Apotheke2.Controls.Add(Me.Label76)
        Me.Apotheke2.Controls.Add(Me.Label77)
        Me.Apotheke2.Controls.Add(Me.Label120)
    End Sub

End Class
