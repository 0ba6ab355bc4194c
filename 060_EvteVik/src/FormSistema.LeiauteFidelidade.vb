Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Me.Apotheke2.Controls.Add(Me.Label137)
        Me.Apotheke2.Controls.Add(Me.Label138)
        Me.Apotheke2.Location = New System.Drawing.Point(4, 24)
        Me.Apotheke2.Name = "Apotheke2"
        Me.Apotheke2.Size = New System.Drawing.Size(755, 468)
        Me.Apotheke2.TabIndex = 5
        Me.Apotheke2.Text = "Empresa 3"
        Me.Apotheke2.UseVisualStyleBackColor = True
        '
        'Label375
        '
        Me.Label375.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label375.Location = New System.Drawing.Point(156, 411)
        Me.Label375.Name = "Label375"
        Me.Label375.Size = New System.Drawing.Size(34, 17)
        Me.Label375.TabIndex = 64
        Me.Label375.Text = "(S/N)"
        Me.Label375.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CupomFidelTextBox
        '
        Me.CupomFidelTextBox.Location = New System.Drawing.Point(101, 407)
        Me.CupomFidelTextBox.MaxLength = 1
        Me.CupomFidelTextBox.Name = "CupomFidelTextBox"
        Me.CupomFidelTextBox.Size = New System.Drawing.Size(47, 21)
        Me.CupomFidelTextBox.TabIndex = 21
        Me.CupomFidelTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label376
        '
        Me.Label376.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label376.Location = New System.Drawing.Point(10, 407)
        Me.Label376.Name = "Label376"
        Me.Label376.Size = New System.Drawing.Size(62, 17)
        Me.Label376.TabIndex = 63
        Me.Label376.Text = "Cupom"
        Me.Label376.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BandeiraTextBox
        '
        Me.BandeiraTextBox.Location = New System.Drawing.Point(101, 380)
        Me.BandeiraTextBox.MaxLength = 200
        Me.BandeiraTextBox.Name = "BandeiraTextBox"
        Me.BandeiraTextBox.Size = New System.Drawing.Size(264, 21)
        Me.BandeiraTextBox.TabIndex = 20
        '
        'Label374
        '
        Me.Label374.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label374.Location = New System.Drawing.Point(10, 382)
        Me.Label374.Name = "Label374"
        Me.Label374.Size = New System.Drawing.Size(66, 17)
        Me.Label374.TabIndex = 62
        Me.Label374.Text = "Bandeira"
        Me.Label374.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UrlFidelidadeTextBox
        '
        Me.UrlFidelidadeTextBox.Location = New System.Drawing.Point(101, 353)
        Me.UrlFidelidadeTextBox.MaxLength = 200
        Me.UrlFidelidadeTextBox.Name = "UrlFidelidadeTextBox"
        Me.UrlFidelidadeTextBox.Size = New System.Drawing.Size(264, 21)
        Me.UrlFidelidadeTextBox.TabIndex = 19
        '
        'Label373
        '
        Me.Label373.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label373.Location = New System.Drawing.Point(10, 355)
        Me.Label373.Name = "Label373"
        Me.Label373.Size = New System.Drawing.Size(66, 17)
        Me.Label373.TabIndex = 61
        Me.Label373.Text = "URL"
        Me.Label373.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TEditDuracaoTelaLogin
        '
        Me.TEditDuracaoTelaLogin.Decimais = 0
        Me.TEditDuracaoTelaLogin.InputType = ZenreRa.TEdit._ITipo.Inteiro
        Me.TEditDuracaoTelaLogin.Location = New System.Drawing.Point(585, 128)
        Me.TEditDuracaoTelaLogin.MaxLength = 3
        Me.TEditDuracaoTelaLogin.Name = "TEditDuracaoTelaLogin"
        Me.TEditDuracaoTelaLogin.Negativo = False
        Me.TEditDuracaoTelaLogin.Size = New System.Drawing.Size(35, 21)
        Me.TEditDuracaoTelaLogin.TabIndex = 26
        Me.TEditDuracaoTelaLogin.Text = "0"
        Me.TEditDuracaoTelaLogin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelDuracaoTelaLogin
        '
        Me.LabelDuracaoTelaLogin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDuracaoTelaLogin.Location = New System.Drawing.Point(384, 130)
        Me.LabelDuracaoTelaLogin.Name = "LabelDuracaoTelaLogin"
        Me.LabelDuracaoTelaLogin.Size = New System.Drawing.Size(188, 17)
        Me.LabelDuracaoTelaLogin.TabIndex = 45
        Me.LabelDuracaoTelaLogin.Text = "Duração Tela Login"
        Me.LabelDuracaoTelaLogin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelFechamentoAutomaticoSimNao
        '
        Me.LabelFechamentoAutomaticoSimNao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFechamentoAutomaticoSimNao.Location = New System.Drawing.Point(261, 225)
        Me.LabelFechamentoAutomaticoSimNao.Name = "LabelFechamentoAutomaticoSimNao"
        Me.LabelFechamentoAutomaticoSimNao.Size = New System.Drawing.Size(34, 17)
        Me.LabelFechamentoAutomaticoSimNao.TabIndex = 29
        Me.LabelFechamentoAutomaticoSimNao.Text = "(S/N)"
        Me.LabelFechamentoAutomaticoSimNao.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxFechamentoAutomatico
        '
        Me.TextBoxFechamentoAutomatico.Location = New System.Drawing.Point(208, 222)
        Me.TextBoxFechamentoAutomatico.MaxLength = 1
        Me.TextBoxFechamentoAutomatico.Name = "TextBoxFechamentoAutomatico"
        Me.TextBoxFechamentoAutomatico.Size = New System.Drawing.Size(47, 21)
        Me.TextBoxFechamentoAutomatico.TabIndex = 14
        Me.TextBoxFechamentoAutomatico.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelFechamentoAutomatico
        '
        Me.LabelFechamentoAutomatico.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFechamentoAutomatico.Location = New System.Drawing.Point(10, 225)
        Me.LabelFechamentoAutomatico.Name = "LabelFechamentoAutomatico"
        Me.LabelFechamentoAutomatico.Size = New System.Drawing.Size(190, 17)
        Me.LabelFechamentoAutomatico.TabIndex = 27
        Me.LabelFechamentoAutomatico.Text = "Fechamento Diário Automatico"
        Me.LabelFechamentoAutomatico.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label360
        '
        Me.Label360.AutoSize = True
        Me.Label360.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label360.Location = New System.Drawing.Point(384, 393)
        Me.Label360.Name = "Label360"
        Me.Label360.Size = New System.Drawing.Size(30, 15)
        Me.Label360.TabIndex = 57
        Me.Label360.Text = "URL"
        Me.Label360.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CalreliaURLTextBox
        '
        Me.CalreliaURLTextBox.Location = New System.Drawing.Point(428, 390)
        Me.CalreliaURLTextBox.MaxLength = 200
        Me.CalreliaURLTextBox.Name = "CalreliaURLTextBox"
        Me.CalreliaURLTextBox.Size = New System.Drawing.Size(316, 21)
        Me.CalreliaURLTextBox.TabIndex = 40
        '
        'Label359
        '
        Me.Label359.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label359.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label359.Location = New System.Drawing.Point(384, 337)
        Me.Label359.Name = "Label359"
        Me.Label359.Size = New System.Drawing.Size(360, 17)
        Me.Label359.TabIndex = 55
        Me.Label359.Text = "Calrelia"
        Me.Label359.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label358
        '
        Me.Label358.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label358.Location = New System.Drawing.Point(384, 363)
        Me.Label358.Name = "Label358"
        Me.Label358.Size = New System.Drawing.Size(184, 17)
        Me.Label358.TabIndex = 56
        Me.Label358.Text = "Comunicação"
        Me.Label358.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.CalreliaJsonRadioButton)
        Me.Panel3.Controls.Add(Me.CalreliaXmlRadioButton)
        Me.Panel3.Location = New System.Drawing.Point(590, 359)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(151, 25)
        Me.Panel3.TabIndex = 38
        '
        'CalreliaJsonRadioButton
        '
        Me.CalreliaJsonRadioButton.AutoSize = True
        Me.CalreliaJsonRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalreliaJsonRadioButton.Location = New System.Drawing.Point(83, 4)
        Me.CalreliaJsonRadioButton.Name = "CalreliaJsonRadioButton"
        Me.CalreliaJsonRadioButton.Size = New System.Drawing.Size(53, 18)
        Me.CalreliaJsonRadioButton.TabIndex = 1
        Me.CalreliaJsonRadioButton.TabStop = True
        Me.CalreliaJsonRadioButton.Text = "JSON"
        Me.CalreliaJsonRadioButton.UseVisualStyleBackColor = True
        '
        'CalreliaXmlRadioButton
        '
        Me.CalreliaXmlRadioButton.AutoSize = True
        Me.CalreliaXmlRadioButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalreliaXmlRadioButton.Location = New System.Drawing.Point(14, 3)
        Me.CalreliaXmlRadioButton.Name = "CalreliaXmlRadioButton"
        Me.CalreliaXmlRadioButton.Size = New System.Drawing.Size(49, 18)
        Me.CalreliaXmlRadioButton.TabIndex = 0
        Me.CalreliaXmlRadioButton.TabStop = True
        Me.CalreliaXmlRadioButton.Text = "XML"
        Me.CalreliaXmlRadioButton.UseVisualStyleBackColor = True
        '
        'TextBoxFFDiretorioDestino
        '
        Me.TextBoxFFDiretorioDestino.Location = New System.Drawing.Point(182, 105)
        Me.TextBoxFFDiretorioDestino.MaxLength = 200
        Me.TextBoxFFDiretorioDestino.Name = "TextBoxFFDiretorioDestino"
        Me.TextBoxFFDiretorioDestino.Size = New System.Drawing.Size(183, 21)
        Me.TextBoxFFDiretorioDestino.TabIndex = 8
        '
        'LabelFFDiretorioDestino
        '
        Me.LabelFFDiretorioDestino.AutoSize = True
        Me.LabelFFDiretorioDestino.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFFDiretorioDestino.Location = New System.Drawing.Point(10, 108)
        Me.LabelFFDiretorioDestino.Name = "LabelFFDiretorioDestino"
        Me.LabelFFDiretorioDestino.Size = New System.Drawing.Size(146, 15)
        Me.LabelFFDiretorioDestino.TabIndex = 7
        Me.LabelFFDiretorioDestino.Text = "Diretório Arquivo Gerado"
        Me.LabelFFDiretorioDestino.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelFFNomeRede
        '
        Me.LabelFFNomeRede.AutoSize = True
        Me.LabelFFNomeRede.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFFNomeRede.Location = New System.Drawing.Point(10, 35)
        Me.LabelFFNomeRede.Name = "LabelFFNomeRede"
        Me.LabelFFNomeRede.Size = New System.Drawing.Size(89, 15)
        Me.LabelFFNomeRede.TabIndex = 1
        Me.LabelFFNomeRede.Text = "Nome da Rede"
        Me.LabelFFNomeRede.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxFFNomeArquivo
        '
        Me.TextBoxFFNomeArquivo.Location = New System.Drawing.Point(182, 81)
        Me.TextBoxFFNomeArquivo.MaxLength = 200
        Me.TextBoxFFNomeArquivo.Name = "TextBoxFFNomeArquivo"
        Me.TextBoxFFNomeArquivo.Size = New System.Drawing.Size(183, 21)
        Me.TextBoxFFNomeArquivo.TabIndex = 6
        '
        'LabelFFNomeArquivo
        '
        Me.LabelFFNomeArquivo.AutoSize = True
        Me.LabelFFNomeArquivo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFFNomeArquivo.Location = New System.Drawing.Point(10, 84)
        Me.LabelFFNomeArquivo.Name = "LabelFFNomeArquivo"
        Me.LabelFFNomeArquivo.Size = New System.Drawing.Size(103, 15)
        Me.LabelFFNomeArquivo.TabIndex = 5
        Me.LabelFFNomeArquivo.Text = "Nome do Arquivo"
        Me.LabelFFNomeArquivo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxFFLayout
        '
        Me.TextBoxFFLayout.Location = New System.Drawing.Point(182, 57)
        Me.TextBoxFFLayout.MaxLength = 200
        Me.TextBoxFFLayout.Name = "TextBoxFFLayout"
        Me.TextBoxFFLayout.Size = New System.Drawing.Size(183, 21)
        Me.TextBoxFFLayout.TabIndex = 4
        '
        'LabelFFLayout
        '
        Me.LabelFFLayout.AutoSize = True
        Me.LabelFFLayout.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFFLayout.Location = New System.Drawing.Point(10, 60)
        Me.LabelFFLayout.Name = "LabelFFLayout"
        Me.LabelFFLayout.Size = New System.Drawing.Size(45, 15)
        Me.LabelFFLayout.TabIndex = 3
        Me.LabelFFLayout.Text = "Layout"
        Me.LabelFFLayout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxFFNomeRede
        '
        Me.TextBoxFFNomeRede.Location = New System.Drawing.Point(182, 33)
        Me.TextBoxFFNomeRede.MaxLength = 200
        Me.TextBoxFFNomeRede.Name = "TextBoxFFNomeRede"
        Me.TextBoxFFNomeRede.Size = New System.Drawing.Size(183, 21)
        Me.TextBoxFFNomeRede.TabIndex = 2
        '
        'LabelFebraFar
        '
        Me.LabelFebraFar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelFebraFar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFebraFar.Location = New System.Drawing.Point(7, 11)
        Me.LabelFebraFar.Name = "LabelFebraFar"
        Me.LabelFebraFar.Size = New System.Drawing.Size(360, 17)
        Me.LabelFebraFar.TabIndex = 0
        Me.LabelFebraFar.Text = "FebraFar"
        Me.LabelFebraFar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EmailTextBox
        '
        Me.EmailTextBox.Location = New System.Drawing.Point(208, 198)
        Me.EmailTextBox.MaxLength = 200
        Me.EmailTextBox.Name = "EmailTextBox"
        Me.EmailTextBox.Size = New System.Drawing.Size(157, 21)
        Me.EmailTextBox.TabIndex = 13
        '
        'FechamentoDepoisTextBox
        '
        Me.FechamentoDepoisTextBox.Location = New System.Drawing.Point(208, 175)
        Me.FechamentoDepoisTextBox.MaxLength = 200
        Me.FechamentoDepoisTextBox.Name = "FechamentoDepoisTextBox"
        Me.FechamentoDepoisTextBox.Size = New System.Drawing.Size(157, 21)
        Me.FechamentoDepoisTextBox.TabIndex = 12
        '
        'FechamentoAntesTextBox
        '
        Me.FechamentoAntesTextBox.Location = New System.Drawing.Point(208, 152)
        Me.FechamentoAntesTextBox.MaxLength = 200
        Me.FechamentoAntesTextBox.Name = "FechamentoAntesTextBox"
        Me.FechamentoAntesTextBox.Size = New System.Drawing.Size(157, 21)
        Me.FechamentoAntesTextBox.TabIndex = 11
        '
        'Label163
        '
        Me.Label163.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label163.Location = New System.Drawing.Point(10, 200)
        Me.Label163.Name = "Label163"
        Me.Label163.Size = New System.Drawing.Size(192, 17)
        Me.Label163.TabIndex = 23
        Me.Label163.Text = "Email"
        Me.Label163.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(10, 177)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(192, 17)
        Me.Label29.TabIndex = 22
        Me.Label29.Text = "Depois do Fechamento"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(10, 154)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(192, 17)
        Me.Label32.TabIndex = 10
        Me.Label32.Text = "Antes do Fechamento"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(10, 130)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(357, 17)
        Me.Label37.TabIndex = 9
        Me.Label37.Text = "Fechamento"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label336
        '
        Me.Label336.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label336.Location = New System.Drawing.Point(644, 297)
        Me.Label336.Name = "Label336"
        Me.Label336.Size = New System.Drawing.Size(34, 17)
        Me.Label336.TabIndex = 54
        Me.Label336.Text = "(S/N)"
        Me.Label336.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TecnicaTextBox
        '
        Me.TecnicaTextBox.Location = New System.Drawing.Point(585, 294)
        Me.TecnicaTextBox.MaxLength = 1
        Me.TecnicaTextBox.Name = "TecnicaTextBox"
        Me.TecnicaTextBox.Size = New System.Drawing.Size(47, 21)
        Me.TecnicaTextBox.TabIndex = 37
        Me.TecnicaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label337
        '
        Me.Label337.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label337.Location = New System.Drawing.Point(384, 296)
        Me.Label337.Name = "Label337"
        Me.Label337.Size = New System.Drawing.Size(190, 17)
        Me.Label337.TabIndex = 53
        Me.Label337.Text = "Descrição Técnica"
        Me.Label337.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CodFidelTextBox
        '
        Me.CodFidelTextBox.Location = New System.Drawing.Point(101, 326)
        Me.CodFidelTextBox.MaxLength = 200
        Me.CodFidelTextBox.Name = "CodFidelTextBox"
        Me.CodFidelTextBox.Size = New System.Drawing.Size(264, 21)
        Me.CodFidelTextBox.TabIndex = 18
        '
        'Label288
        '
        Me.Label288.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label288.Location = New System.Drawing.Point(10, 328)
        Me.Label288.Name = "Label288"
        Me.Label288.Size = New System.Drawing.Size(66, 17)
        Me.Label288.TabIndex = 39
        Me.Label288.Text = "Código"
        Me.Label288.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PathFidelTextBox
        '
        Me.PathFidelTextBox.Location = New System.Drawing.Point(101, 300)
        Me.PathFidelTextBox.MaxLength = 200
        Me.PathFidelTextBox.Name = "PathFidelTextBox"
        Me.PathFidelTextBox.Size = New System.Drawing.Size(264, 21)
        Me.PathFidelTextBox.TabIndex = 17
        '
        'FiltroSetorTextBox
        '
        Me.FiltroSetorTextBox.Location = New System.Drawing.Point(585, 35)
        Me.FiltroSetorTextBox.MaxLength = 200
        Me.FiltroSetorTextBox.Name = "FiltroSetorTextBox"
        Me.FiltroSetorTextBox.Size = New System.Drawing.Size(157, 21)
        Me.FiltroSetorTextBox.TabIndex = 24
        '
        'Label287
        '
        Me.Label287.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label287.Location = New System.Drawing.Point(10, 302)
        Me.Label287.Name = "Label287"
        Me.Label287.Size = New System.Drawing.Size(66, 17)
        Me.Label287.TabIndex = 35
        Me.Label287.Text = "Caminho"
        Me.Label287.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FidelidadeComboBox
        '
        Me.FidelidadeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FidelidadeComboBox.FormattingEnabled = True
        Me.FidelidadeComboBox.Location = New System.Drawing.Point(101, 271)
        Me.FidelidadeComboBox.Name = "FidelidadeComboBox"
        Me.FidelidadeComboBox.Size = New System.Drawing.Size(264, 23)
        Me.FidelidadeComboBox.TabIndex = 16
        '
        'Label285
        '
        Me.Label285.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label285.Location = New System.Drawing.Point(10, 273)
        Me.Label285.Name = "Label285"
        Me.Label285.Size = New System.Drawing.Size(86, 17)
        Me.Label285.TabIndex = 32
        Me.Label285.Text = "Tipo"
        Me.Label285.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label286
        '
        Me.Label286.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label286.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label286.Location = New System.Drawing.Point(9, 248)
        Me.Label286.Name = "Label286"
        Me.Label286.Size = New System.Drawing.Size(357, 17)
        Me.Label286.TabIndex = 15
        Me.Label286.Text = "Fidelidade"
        Me.Label286.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label79
        '
        Me.Label79.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label79.Location = New System.Drawing.Point(384, 37)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(188, 17)
        Me.Label79.TabIndex = 42
        Me.Label79.Text = "Setor"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label80
        '
        Me.Label80.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label80.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label80.Location = New System.Drawing.Point(387, 14)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(357, 17)
        Me.Label80.TabIndex = 41
        Me.Label80.Text = "Filtro"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label305
        '
        Me.Label305.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label305.Location = New System.Drawing.Point(644, 274)
        Me.Label305.Name = "Label305"
        Me.Label305.Size = New System.Drawing.Size(34, 17)
        Me.Label305.TabIndex = 52
        Me.Label305.Text = "(S/N)"
        Me.Label305.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BuscaCepTextBox
        '
        Me.BuscaCepTextBox.Location = New System.Drawing.Point(585, 271)
        Me.BuscaCepTextBox.MaxLength = 1
        Me.BuscaCepTextBox.Name = "BuscaCepTextBox"
        Me.BuscaCepTextBox.Size = New System.Drawing.Size(47, 21)
        Me.BuscaCepTextBox.TabIndex = 36
        Me.BuscaCepTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label306
        '
        Me.Label306.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label306.Location = New System.Drawing.Point(384, 274)
        Me.Label306.Name = "Label306"
        Me.Label306.Size = New System.Drawing.Size(190, 17)
        Me.Label306.TabIndex = 51
        Me.Label306.Text = "Busca CEP"
        Me.Label306.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'QtCupomTextBox
        '
        Me.QtCupomTextBox.Location = New System.Drawing.Point(585, 248)
        Me.QtCupomTextBox.MaxLength = 200
        Me.QtCupomTextBox.Name = "QtCupomTextBox"
        Me.QtCupomTextBox.Size = New System.Drawing.Size(157, 21)
        Me.QtCupomTextBox.TabIndex = 34
        '
        'PosologiaTextBox
        '
        Me.PosologiaTextBox.Location = New System.Drawing.Point(585, 224)
        Me.PosologiaTextBox.MaxLength = 200
        Me.PosologiaTextBox.Name = "PosologiaTextBox"
        Me.PosologiaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.PosologiaTextBox.TabIndex = 33
        '
        'IdentificaCFPTextBox
        '
        Me.IdentificaCFPTextBox.Location = New System.Drawing.Point(585, 154)
        Me.IdentificaCFPTextBox.MaxLength = 200
        Me.IdentificaCFPTextBox.Name = "IdentificaCFPTextBox"
        Me.IdentificaCFPTextBox.Size = New System.Drawing.Size(157, 21)
        Me.IdentificaCFPTextBox.TabIndex = 28
        '
        'DuracaoTextBox
        '
        Me.DuracaoTextBox.Location = New System.Drawing.Point(585, 104)
        Me.DuracaoTextBox.MaxLength = 200
        Me.DuracaoTextBox.Name = "DuracaoTextBox"
        Me.DuracaoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.DuracaoTextBox.TabIndex = 25
        '
        'GeralLoteTextBox
        '
        Me.GeralLoteTextBox.Location = New System.Drawing.Point(585, 177)
        Me.GeralLoteTextBox.MaxLength = 200
        Me.GeralLoteTextBox.Name = "GeralLoteTextBox"
        Me.GeralLoteTextBox.Size = New System.Drawing.Size(157, 21)
        Me.GeralLoteTextBox.TabIndex = 30
        '
        'IdentificaSaldoTextBox
        '
        Me.IdentificaSaldoTextBox.Location = New System.Drawing.Point(585, 201)
        Me.IdentificaSaldoTextBox.MaxLength = 200
        Me.IdentificaSaldoTextBox.Name = "IdentificaSaldoTextBox"
        Me.IdentificaSaldoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.IdentificaSaldoTextBox.TabIndex = 31
        '
        'Label60
        '
        Me.Label60.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.Location = New System.Drawing.Point(384, 250)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(188, 17)
        Me.Label60.TabIndex = 50
        Me.Label60.Text = "Qt Cupom Prz"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label65
        '
        Me.Label65.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.Location = New System.Drawing.Point(384, 226)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(188, 17)
        Me.Label65.TabIndex = 49
        Me.Label65.Text = "Posologia com Duração"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label54
        '
        Me.Label54.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(384, 156)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(188, 17)
        Me.Label54.TabIndex = 46
        Me.Label54.Text = "Identifica CPF"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label57
        '
        Me.Label57.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.Location = New System.Drawing.Point(384, 106)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(188, 17)
        Me.Label57.TabIndex = 44
        Me.Label57.Text = "Duração"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label75
        '
        Me.Label75.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.Location = New System.Drawing.Point(384, 179)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(188, 17)
        Me.Label75.TabIndex = 47
        Me.Label75.Text = "Informa Lote"
        Me.Label75.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label76
        '
        Me.Label76.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label76.Location = New System.Drawing.Point(384, 203)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(188, 17)
        Me.Label76.TabIndex = 48
        Me.Label76.Text = "Identifica Saldo"
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label77
        '
        Me.Label77.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label77.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label77.Location = New System.Drawing.Point(387, 84)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(355, 17)
        Me.Label77.TabIndex = 43
        Me.Label77.Text = "Geral"
        Me.Label77.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label120
        '
        Me.Label120.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label120.Location = New System.Drawing.Point(376, 4)
        Me.Label120.Name = "Label120"
        Me.Label120.Size = New System.Drawing.Size(2, 459)
        Me.Label120.TabIndex = 60
        '
        'Label137
        '
        Me.Label137.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label137.Location = New System.Drawing.Point(749, 5)
        Me.Label137.Name = "Label137"
        Me.Label137.Size = New System.Drawing.Size(2, 459)
        Me.Label137.TabIndex = 58
        '
        'Label138
        '
        Me.Label138.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label138.Location = New System.Drawing.Point(4, 5)
        Me.Label138.Name = "Label138"
        Me.Label138.Size = New System.Drawing.Size(745, 2)
        Me.Label138.TabIndex = 59
        '
        'Apotheke
        '
        Me.Apotheke.Controls.Add(Me.EscritorioSequenciaTextBox)
        Me.Apotheke.Controls.Add(Me.Label372)
        Me.Apotheke.Controls.Add(Me.CaixaSequenciaTextBox)
        Me.Apotheke.Controls.Add(Me.Label180)
        Me.Apotheke.Controls.Add(Me.Label367)
        Me.Apotheke.Controls.Add(Me.CadastroRecepcaoTextBox)
        Me.Apotheke.Controls.Add(Me.Label368)
        Me.Apotheke.Controls.Add(Me.Label356)
        Me.Apotheke.Controls.Add(Me.ForcaSugTextBox)
        Me.Apotheke.Controls.Add(Me.Label357)
        Me.Apotheke.Controls.Add(Me.Label350)
        Me.Apotheke.Controls.Add(Me.TextBoxPrimTeclaOrc)
        Me.Apotheke.Controls.Add(Me.LabelPrimTeclaOrc)
        Me.Apotheke.Controls.Add(Me.Label345)
        Me.Apotheke.Controls.Add(Me.ForcaLinhaTextBox)
        Me.Apotheke.Controls.Add(Me.Label346)
        Me.Apotheke.Controls.Add(Me.Label344)
        Me.Apotheke.Controls.Add(Me.LabelEmpresa5_msgprodpertorcSN)
        Me.Apotheke.Controls.Add(Me.TextBoxEmpresa5_msgprodpertorc)
        Me.Apotheke.Controls.Add(Me.LabelEmpresa5_msgprodpertorc)
        Me.Apotheke.Controls.Add(Me.LabelEmpresa5_CheckOut)
        Me.Apotheke.Controls.Add(Me.Label283)
        Me.Apotheke.Controls.Add(Me.RelArqTextBox)
        Me.Apotheke.Controls.Add(Me.Label284)
        Me.Apotheke.Controls.Add(Me.Label275)
        Me.Apotheke.Controls.Add(Me.MultAtendTextBox)
        Me.Apotheke.Controls.Add(Me.Label276)
        Me.Apotheke.Controls.Add(Me.Label255)
        Me.Apotheke.Controls.Add(Me.VerificaHistoricoTextBox)
        Me.Apotheke.Controls.Add(Me.Label256)
        Me.Apotheke.Controls.Add(Me.Label252)
        Me.Apotheke.Controls.Add(Me.Label251)
        Me.Apotheke.Controls.Add(Me.CpaHisTextBox)
        Me.Apotheke.Controls.Add(Me.Label233)
        Me.Apotheke.Controls.Add(Me.CpaOrcTextBox)
        Me.Apotheke.Controls.Add(Me.Label209)
        Me.Apotheke.Controls.Add(Me.Label191)
        Me.Apotheke.Controls.Add(Me.codigofilialTextBox)
        Me.Apotheke.Controls.Add(Me.codigoredeTextBox)
        Me.Apotheke.Controls.Add(Me.Label193)
        Me.Apotheke.Controls.Add(Me.Label192)
        Me.Apotheke.Controls.Add(Me.ColetorSaidaComboBox)
        Me.Apotheke.Controls.Add(Me.ColetorEntradaComboBox)
        Me.Apotheke.Controls.Add(Me.f6AlteraTextBox)
        Me.Apotheke.Controls.Add(Me.ComprasDebitoTextBox)
        Me.Apotheke.Controls.Add(Me.ComprasSomaTextBox)
        Me.Apotheke.Controls.Add(Me.ComprasExtensaoTextBox)
        Me.Apotheke.Controls.Add(Me.ComprasPrecoTextBox)
        Me.Apotheke.Controls.Add(Me.ComprasEstoqueTextBox)
        Me.Apotheke.Controls.Add(Me.BoletoExecutavelTextBox)
        Me.Apotheke.Controls.Add(Me.BoletoDiretorioTextBox)
        Me.Apotheke.Controls.Add(Me.PrincipalTextBox)
        Me.Apotheke.Controls.Add(Me.Label7)
        Me.Apotheke.Controls.Add(Me.Label10)
        Me.Apotheke.Controls.Add(Me.Label16)
        Me.Apotheke.Controls.Add(Me.Label44)
        Me.Apotheke.Controls.Add(Me.Label35)
        Me.Apotheke.Controls.Add(Me.Label36)
        Me.Apotheke.Controls.Add(Me.Label38)
        Me.Apotheke.Controls.Add(Me.Label39)
        Me.Apotheke.Controls.Add(Me.Label40)
        Me.Apotheke.Controls.Add(Me.Label41)
        Me.Apotheke.Controls.Add(Me.Label42)
        Me.Apotheke.Controls.Add(Me.Label31)
        Me.Apotheke.Controls.Add(Me.Label33)
        Me.Apotheke.Controls.Add(Me.Label34)
        Me.Apotheke.Controls.Add(Me.Label30)
        Me.Apotheke.Controls.Add(Me.Label27)
        Me.Apotheke.Controls.Add(Me.Label28)
        Me.Apotheke.Controls.Add(Me.Label26)
        Me.Apotheke.Controls.Add(Me.Label25)
        Me.Apotheke.Controls.Add(Me.Label13)
        Me.Apotheke.Controls.Add(Me.Label12)
        Me.Apotheke.Location = New System.Drawing.Point(4, 24)
        Me.Apotheke.Name = "Apotheke"
        Me.Apotheke.Padding = New System.Windows.Forms.Padding(3)
        Me.Apotheke.Size = New System.Drawing.Size(755, 468)
        Me.Apotheke.TabIndex = 3
        Me.Apotheke.Text = "Empresa 1"
        Me.Apotheke.UseVisualStyleBackColor = True
        '
        'EscritorioSequenciaTextBox
        '
        Me.EscritorioSequenciaTextBox.Location = New System.Drawing.Point(212, 273)
        Me.EscritorioSequenciaTextBox.MaxLength = 200
        Me.EscritorioSequenciaTextBox.Name = "EscritorioSequenciaTextBox"
        Me.EscritorioSequenciaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.EscritorioSequenciaTextBox.TabIndex = 72
        '
        'Label372
        '
        Me.Label372.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label372.Location = New System.Drawing.Point(8, 275)
        Me.Label372.Name = "Label372"
        Me.Label372.Size = New System.Drawing.Size(140, 17)
        Me.Label372.TabIndex = 71
        Me.Label372.Text = "Escritório Sequencial"
        Me.Label372.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CaixaSequenciaTextBox
        '
        Me.CaixaSequenciaTextBox.Location = New System.Drawing.Point(213, 248)
        Me.CaixaSequenciaTextBox.MaxLength = 200
        Me.CaixaSequenciaTextBox.Name = "CaixaSequenciaTextBox"
        Me.CaixaSequenciaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.CaixaSequenciaTextBox.TabIndex = 70
        '
        'Label180
        '
        Me.Label180.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label180.Location = New System.Drawing.Point(9, 250)
        Me.Label180.Name = "Label180"
        Me.Label180.Size = New System.Drawing.Size(140, 17)
        Me.Label180.TabIndex = 69
        Me.Label180.Text = "Caixa Sequencial"
        Me.Label180.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label367
        '
        Me.Label367.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label367.Location = New System.Drawing.Point(624, 354)
        Me.Label367.Name = "Label367"
        Me.Label367.Size = New System.Drawing.Size(50, 17)
        Me.Label367.TabIndex = 68
        Me.Label367.Text = "(E/F/I)"
        Me.Label367.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CadastroRecepcaoTextBox
        '
        Me.CadastroRecepcaoTextBox.Location = New System.Drawing.Point(585, 352)
        Me.CadastroRecepcaoTextBox.MaxLength = 200
        Me.CadastroRecepcaoTextBox.Name = "CadastroRecepcaoTextBox"
        Me.CadastroRecepcaoTextBox.Size = New System.Drawing.Size(27, 21)
        Me.CadastroRecepcaoTextBox.TabIndex = 67
        '
        'Label368
        '
        Me.Label368.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label368.Location = New System.Drawing.Point(381, 354)
        Me.Label368.Name = "Label368"
        Me.Label368.Size = New System.Drawing.Size(195, 17)
        Me.Label368.TabIndex = 66
        Me.Label368.Text = "Código de Cadastro na Recepção"
        Me.Label368.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label356
        '
        Me.Label356.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label356.Location = New System.Drawing.Point(624, 329)
        Me.Label356.Name = "Label356"
        Me.Label356.Size = New System.Drawing.Size(50, 17)
        Me.Label356.TabIndex = 55
        Me.Label356.Text = "(S/N)"
        Me.Label356.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ForcaSugTextBox
        '
        Me.ForcaSugTextBox.Location = New System.Drawing.Point(585, 327)
        Me.ForcaSugTextBox.MaxLength = 200
        Me.ForcaSugTextBox.Name = "ForcaSugTextBox"
        Me.ForcaSugTextBox.Size = New System.Drawing.Size(27, 21)
        Me.ForcaSugTextBox.TabIndex = 54
        '
        'Label357
        '
        Me.Label357.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label357.Location = New System.Drawing.Point(381, 329)
        Me.Label357.Name = "Label357"
        Me.Label357.Size = New System.Drawing.Size(195, 17)
        Me.Label357.TabIndex = 53
        Me.Label357.Text = "Força Sugestão"
        Me.Label357.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label350
        '
        Me.Label350.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label350.Location = New System.Drawing.Point(251, 147)
        Me.Label350.Name = "Label350"
        Me.Label350.Size = New System.Drawing.Size(35, 17)
        Me.Label350.TabIndex = 11
        Me.Label350.Text = "(S/N)"
        Me.Label350.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxPrimTeclaOrc
        '
        Me.TextBoxPrimTeclaOrc.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBoxPrimTeclaOrc.Location = New System.Drawing.Point(213, 145)
        Me.TextBoxPrimTeclaOrc.MaxLength = 1
        Me.TextBoxPrimTeclaOrc.Name = "TextBoxPrimTeclaOrc"
        Me.TextBoxPrimTeclaOrc.Size = New System.Drawing.Size(30, 21)
        Me.TextBoxPrimTeclaOrc.TabIndex = 10
        Me.TextBoxPrimTeclaOrc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelPrimTeclaOrc
        '
        Me.LabelPrimTeclaOrc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrimTeclaOrc.Location = New System.Drawing.Point(9, 147)
        Me.LabelPrimTeclaOrc.Name = "LabelPrimTeclaOrc"
        Me.LabelPrimTeclaOrc.Size = New System.Drawing.Size(192, 17)
        Me.LabelPrimTeclaOrc.TabIndex = 9
        Me.LabelPrimTeclaOrc.Text = "Primeira Tecla Orçamento"
        Me.LabelPrimTeclaOrc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label345
        '
        Me.Label345.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label345.Location = New System.Drawing.Point(252, 348)
        Me.Label345.Name = "Label345"
        Me.Label345.Size = New System.Drawing.Size(34, 17)
        Me.Label345.TabIndex = 20
        Me.Label345.Text = "(S/N)"
        Me.Label345.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ForcaLinhaTextBox
        '
        Me.ForcaLinhaTextBox.Location = New System.Drawing.Point(214, 346)
        Me.ForcaLinhaTextBox.MaxLength = 1
        Me.ForcaLinhaTextBox.Name = "ForcaLinhaTextBox"
        Me.ForcaLinhaTextBox.Size = New System.Drawing.Size(29, 21)
        Me.ForcaLinhaTextBox.TabIndex = 19
        Me.ForcaLinhaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label346
        '
        Me.Label346.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label346.Location = New System.Drawing.Point(9, 348)
        Me.Label346.Name = "Label346"
        Me.Label346.Size = New System.Drawing.Size(191, 17)
        Me.Label346.TabIndex = 18
        Me.Label346.Text = "Força Cadastro com Linha"
        Me.Label346.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label344
        '
        Me.Label344.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label344.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label344.Location = New System.Drawing.Point(9, 318)
        Me.Label344.Name = "Label344"
        Me.Label344.Size = New System.Drawing.Size(361, 17)
        Me.Label344.TabIndex = 17
        Me.Label344.Text = "Cadastro de Produto"
        Me.Label344.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelEmpresa5_msgprodpertorcSN
        '
        Me.LabelEmpresa5_msgprodpertorcSN.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEmpresa5_msgprodpertorcSN.Location = New System.Drawing.Point(335, 403)
        Me.LabelEmpresa5_msgprodpertorcSN.Name = "LabelEmpresa5_msgprodpertorcSN"
        Me.LabelEmpresa5_msgprodpertorcSN.Size = New System.Drawing.Size(34, 17)
        Me.LabelEmpresa5_msgprodpertorcSN.TabIndex = 24
        Me.LabelEmpresa5_msgprodpertorcSN.Text = "(S/N)"
        Me.LabelEmpresa5_msgprodpertorcSN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxEmpresa5_msgprodpertorc
        '
        Me.TextBoxEmpresa5_msgprodpertorc.Location = New System.Drawing.Point(301, 401)
        Me.TextBoxEmpresa5_msgprodpertorc.MaxLength = 1
        Me.TextBoxEmpresa5_msgprodpertorc.Name = "TextBoxEmpresa5_msgprodpertorc"
        Me.TextBoxEmpresa5_msgprodpertorc.Size = New System.Drawing.Size(28, 21)
        Me.TextBoxEmpresa5_msgprodpertorc.TabIndex = 23
        Me.TextBoxEmpresa5_msgprodpertorc.Text = "S"
        Me.TextBoxEmpresa5_msgprodpertorc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelEmpresa5_msgprodpertorc
        '
        Me.LabelEmpresa5_msgprodpertorc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEmpresa5_msgprodpertorc.Location = New System.Drawing.Point(9, 403)
        Me.LabelEmpresa5_msgprodpertorc.Name = "LabelEmpresa5_msgprodpertorc"
        Me.LabelEmpresa5_msgprodpertorc.Size = New System.Drawing.Size(275, 17)
        Me.LabelEmpresa5_msgprodpertorc.TabIndex = 22
        Me.LabelEmpresa5_msgprodpertorc.Text = "Mensagem Produto Pertence ao Orçamento"
        Me.LabelEmpresa5_msgprodpertorc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEmpresa5_CheckOut
        '
        Me.LabelEmpresa5_CheckOut.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelEmpresa5_CheckOut.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEmpresa5_CheckOut.Location = New System.Drawing.Point(9, 378)
        Me.LabelEmpresa5_CheckOut.Name = "LabelEmpresa5_CheckOut"
        Me.LabelEmpresa5_CheckOut.Size = New System.Drawing.Size(360, 17)
        Me.LabelEmpresa5_CheckOut.TabIndex = 21
        Me.LabelEmpresa5_CheckOut.Text = "Check-Out"
        Me.LabelEmpresa5_CheckOut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label283
        '
        Me.Label283.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label283.Location = New System.Drawing.Point(624, 305)
        Me.Label283.Name = "Label283"
        Me.Label283.Size = New System.Drawing.Size(50, 17)
        Me.Label283.TabIndex = 52
        Me.Label283.Text = "(S/N)"
        Me.Label283.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RelArqTextBox
        '
        Me.RelArqTextBox.Location = New System.Drawing.Point(585, 303)
        Me.RelArqTextBox.MaxLength = 200
        Me.RelArqTextBox.Name = "RelArqTextBox"
        Me.RelArqTextBox.Size = New System.Drawing.Size(27, 21)
        Me.RelArqTextBox.TabIndex = 51
        '
        'Label284
        '
        Me.Label284.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label284.Location = New System.Drawing.Point(381, 305)
        Me.Label284.Name = "Label284"
        Me.Label284.Size = New System.Drawing.Size(195, 17)
        Me.Label284.TabIndex = 50
        Me.Label284.Text = "Relatório Arquivo Texto"
        Me.Label284.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label275
        '
        Me.Label275.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label275.Location = New System.Drawing.Point(251, 120)
        Me.Label275.Name = "Label275"
        Me.Label275.Size = New System.Drawing.Size(34, 17)
        Me.Label275.TabIndex = 8
        Me.Label275.Text = "(S/N)"
        Me.Label275.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MultAtendTextBox
        '
        Me.MultAtendTextBox.Location = New System.Drawing.Point(213, 118)
        Me.MultAtendTextBox.MaxLength = 1
        Me.MultAtendTextBox.Name = "MultAtendTextBox"
        Me.MultAtendTextBox.Size = New System.Drawing.Size(29, 21)
        Me.MultAtendTextBox.TabIndex = 7
        Me.MultAtendTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label276
        '
        Me.Label276.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label276.Location = New System.Drawing.Point(9, 120)
        Me.Label276.Name = "Label276"
        Me.Label276.Size = New System.Drawing.Size(191, 17)
        Me.Label276.TabIndex = 6
        Me.Label276.Text = "Múltiplo"
        Me.Label276.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label255
        '
        Me.Label255.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label255.Location = New System.Drawing.Point(624, 281)
        Me.Label255.Name = "Label255"
        Me.Label255.Size = New System.Drawing.Size(50, 17)
        Me.Label255.TabIndex = 49
        Me.Label255.Text = "(S/N)"
        Me.Label255.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VerificaHistoricoTextBox
        '
        Me.VerificaHistoricoTextBox.Location = New System.Drawing.Point(585, 279)
        Me.VerificaHistoricoTextBox.MaxLength = 200
        Me.VerificaHistoricoTextBox.Name = "VerificaHistoricoTextBox"
        Me.VerificaHistoricoTextBox.Size = New System.Drawing.Size(27, 21)
        Me.VerificaHistoricoTextBox.TabIndex = 48
        '
        'Label256
        '
        Me.Label256.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label256.Location = New System.Drawing.Point(381, 281)
        Me.Label256.Name = "Label256"
        Me.Label256.Size = New System.Drawing.Size(140, 17)
        Me.Label256.TabIndex = 47
        Me.Label256.Text = "Histórico na Entrada"
        Me.Label256.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label252
        '
        Me.Label252.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label252.Location = New System.Drawing.Point(623, 257)
        Me.Label252.Name = "Label252"
        Me.Label252.Size = New System.Drawing.Size(50, 17)
        Me.Label252.TabIndex = 46
        Me.Label252.Text = "(C/P)"
        Me.Label252.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label251
        '
        Me.Label251.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label251.Location = New System.Drawing.Point(626, 185)
        Me.Label251.Name = "Label251"
        Me.Label251.Size = New System.Drawing.Size(45, 17)
        Me.Label251.TabIndex = 39
        Me.Label251.Text = "(E/V/C)"
        Me.Label251.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CpaHisTextBox
        '
        Me.CpaHisTextBox.Location = New System.Drawing.Point(585, 255)
        Me.CpaHisTextBox.MaxLength = 200
        Me.CpaHisTextBox.Name = "CpaHisTextBox"
        Me.CpaHisTextBox.Size = New System.Drawing.Size(27, 21)
        Me.CpaHisTextBox.TabIndex = 45
        '
        'Label233
        '
        Me.Label233.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label233.Location = New System.Drawing.Point(381, 257)
        Me.Label233.Name = "Label233"
        Me.Label233.Size = New System.Drawing.Size(140, 17)
        Me.Label233.TabIndex = 44
        Me.Label233.Text = "F2-Histórico"
        Me.Label233.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CpaOrcTextBox
        '
        Me.CpaOrcTextBox.Location = New System.Drawing.Point(585, 183)
        Me.CpaOrcTextBox.MaxLength = 1
        Me.CpaOrcTextBox.Name = "CpaOrcTextBox"
        Me.CpaOrcTextBox.Size = New System.Drawing.Size(31, 21)
        Me.CpaOrcTextBox.TabIndex = 38
        Me.CpaOrcTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label209
        '
        Me.Label209.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label209.Location = New System.Drawing.Point(381, 185)
        Me.Label209.Name = "Label209"
        Me.Label209.Size = New System.Drawing.Size(137, 17)
        Me.Label209.TabIndex = 37
        Me.Label209.Text = "Orçamento"
        Me.Label209.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label191
        '
        Me.Label191.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label191.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label191.Location = New System.Drawing.Point(382, 10)
        Me.Label191.Name = "Label191"
        Me.Label191.Size = New System.Drawing.Size(361, 17)
        Me.Label191.TabIndex = 25
        Me.Label191.Text = "CLOSE-UP"
        Me.Label191.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'codigofilialTextBox
        '
        Me.codigofilialTextBox.Location = New System.Drawing.Point(587, 57)
        Me.codigofilialTextBox.MaxLength = 200
        Me.codigofilialTextBox.Name = "codigofilialTextBox"
        Me.codigofilialTextBox.Size = New System.Drawing.Size(157, 21)
        Me.codigofilialTextBox.TabIndex = 29
        '
        'codigoredeTextBox
        '
        Me.codigoredeTextBox.Location = New System.Drawing.Point(587, 34)
        Me.codigoredeTextBox.MaxLength = 200
        Me.codigoredeTextBox.Name = "codigoredeTextBox"
        Me.codigoredeTextBox.Size = New System.Drawing.Size(157, 21)
        Me.codigoredeTextBox.TabIndex = 27
        '
        'Label193
        '
        Me.Label193.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label193.Location = New System.Drawing.Point(382, 59)
        Me.Label193.Name = "Label193"
        Me.Label193.Size = New System.Drawing.Size(194, 17)
        Me.Label193.TabIndex = 28
        Me.Label193.Text = "Código da Filial"
        Me.Label193.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label192
        '
        Me.Label192.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label192.Location = New System.Drawing.Point(382, 36)
        Me.Label192.Name = "Label192"
        Me.Label192.Size = New System.Drawing.Size(194, 17)
        Me.Label192.TabIndex = 26
        Me.Label192.Text = "Código da Rede"
        Me.Label192.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColetorSaidaComboBox
        '
        Me.ColetorSaidaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColetorSaidaComboBox.FormattingEnabled = True
        Me.ColetorSaidaComboBox.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.ColetorSaidaComboBox.Location = New System.Drawing.Point(586, 407)
        Me.ColetorSaidaComboBox.Name = "ColetorSaidaComboBox"
        Me.ColetorSaidaComboBox.Size = New System.Drawing.Size(52, 23)
        Me.ColetorSaidaComboBox.TabIndex = 58
        '
        'ColetorEntradaComboBox
        '
        Me.ColetorEntradaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColetorEntradaComboBox.FormattingEnabled = True
        Me.ColetorEntradaComboBox.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "10"})
        Me.ColetorEntradaComboBox.Location = New System.Drawing.Point(586, 435)
        Me.ColetorEntradaComboBox.Name = "ColetorEntradaComboBox"
        Me.ColetorEntradaComboBox.Size = New System.Drawing.Size(52, 23)
        Me.ColetorEntradaComboBox.TabIndex = 60
        '
        'f6AlteraTextBox
        '
        Me.f6AlteraTextBox.Location = New System.Drawing.Point(213, 91)
        Me.f6AlteraTextBox.MaxLength = 200
        Me.f6AlteraTextBox.Name = "f6AlteraTextBox"
        Me.f6AlteraTextBox.Size = New System.Drawing.Size(157, 21)
        Me.f6AlteraTextBox.TabIndex = 5
        '
        'ComprasDebitoTextBox
        '
        Me.ComprasDebitoTextBox.Location = New System.Drawing.Point(585, 112)
        Me.ComprasDebitoTextBox.MaxLength = 200
        Me.ComprasDebitoTextBox.Name = "ComprasDebitoTextBox"
        Me.ComprasDebitoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ComprasDebitoTextBox.TabIndex = 32
        '
        'ComprasSomaTextBox
        '
        Me.ComprasSomaTextBox.Location = New System.Drawing.Point(585, 231)
        Me.ComprasSomaTextBox.MaxLength = 200
        Me.ComprasSomaTextBox.Name = "ComprasSomaTextBox"
        Me.ComprasSomaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ComprasSomaTextBox.TabIndex = 43
        '
        'ComprasExtensaoTextBox
        '
        Me.ComprasExtensaoTextBox.Location = New System.Drawing.Point(585, 159)
        Me.ComprasExtensaoTextBox.MaxLength = 200
        Me.ComprasExtensaoTextBox.Name = "ComprasExtensaoTextBox"
        Me.ComprasExtensaoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ComprasExtensaoTextBox.TabIndex = 36
        '
        'ComprasPrecoTextBox
        '
        Me.ComprasPrecoTextBox.Location = New System.Drawing.Point(585, 207)
        Me.ComprasPrecoTextBox.MaxLength = 200
        Me.ComprasPrecoTextBox.Name = "ComprasPrecoTextBox"
        Me.ComprasPrecoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ComprasPrecoTextBox.TabIndex = 41
        '
        'ComprasEstoqueTextBox
        '
        Me.ComprasEstoqueTextBox.Location = New System.Drawing.Point(585, 136)
        Me.ComprasEstoqueTextBox.MaxLength = 200
        Me.ComprasEstoqueTextBox.Name = "ComprasEstoqueTextBox"
        Me.ComprasEstoqueTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ComprasEstoqueTextBox.TabIndex = 34
        '
        'BoletoExecutavelTextBox
        '
        Me.BoletoExecutavelTextBox.Location = New System.Drawing.Point(213, 223)
        Me.BoletoExecutavelTextBox.MaxLength = 200
        Me.BoletoExecutavelTextBox.Name = "BoletoExecutavelTextBox"
        Me.BoletoExecutavelTextBox.Size = New System.Drawing.Size(157, 21)
        Me.BoletoExecutavelTextBox.TabIndex = 16
        '
        'BoletoDiretorioTextBox
        '
        Me.BoletoDiretorioTextBox.Location = New System.Drawing.Point(213, 199)
        Me.BoletoDiretorioTextBox.MaxLength = 200
        Me.BoletoDiretorioTextBox.Name = "BoletoDiretorioTextBox"
        Me.BoletoDiretorioTextBox.Size = New System.Drawing.Size(157, 21)
        Me.BoletoDiretorioTextBox.TabIndex = 14
        '
        'PrincipalTextBox
        '
        Me.PrincipalTextBox.Location = New System.Drawing.Point(213, 36)
        Me.PrincipalTextBox.MaxLength = 200
        Me.PrincipalTextBox.Name = "PrincipalTextBox"
        Me.PrincipalTextBox.Size = New System.Drawing.Size(157, 21)
        Me.PrincipalTextBox.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(376, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(2, 459)
        Me.Label7.TabIndex = 61
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(9, 93)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(140, 17)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "F6 Altera C/ Browser"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(9, 66)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(361, 17)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "Atendimento"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label44
        '
        Me.Label44.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(382, 437)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(192, 17)
        Me.Label44.TabIndex = 59
        Me.Label44.Text = "Layout Entrada"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(382, 410)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(192, 17)
        Me.Label35.TabIndex = 57
        Me.Label35.Text = "Layout Saída"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label36.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(382, 384)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(358, 17)
        Me.Label36.TabIndex = 56
        Me.Label36.Text = "Coletor"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label38
        '
        Me.Label38.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(381, 114)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(140, 17)
        Me.Label38.TabIndex = 31
        Me.Label38.Text = "Debita ICMS Custo"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(381, 233)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(140, 17)
        Me.Label39.TabIndex = 42
        Me.Label39.Text = "Soma IPI Custo"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label40
        '
        Me.Label40.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(381, 161)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(137, 17)
        Me.Label40.TabIndex = 35
        Me.Label40.Text = "Extensão do TXT"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label41
        '
        Me.Label41.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(381, 209)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(140, 17)
        Me.Label41.TabIndex = 40
        Me.Label41.Text = "Preço no TXT"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label42
        '
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(381, 138)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(140, 17)
        Me.Label42.TabIndex = 33
        Me.Label42.Text = "Estoque no TXT"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label31.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(381, 89)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(361, 17)
    End Sub

End Class
