Partial Class FormCli001
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCli001))
        Me.ComissaodeEntregaMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.ComissaodevendaMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.EncargosMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.JurosdiaMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.DescontoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.FaturaMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.NumeroTextBox = New System.Windows.Forms.TextBox()
        Me.NumeroLabel = New System.Windows.Forms.Label()
        Me.LimiteMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.AtivaButton = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.TipoDocumentoLabel = New System.Windows.Forms.Label()
        Me.DocLabel = New System.Windows.Forms.Label()
        Me.DocumentoTextBox = New System.Windows.Forms.TextBox()
        Me.SetorComboBox = New System.Windows.Forms.ComboBox()
        Me.SetorLabel = New System.Windows.Forms.Label()
        Me.ContatoLabel = New System.Windows.Forms.Label()
        Me.ContatoTextBox = New System.Windows.Forms.TextBox()
        Me.GrupoComboBox = New System.Windows.Forms.ComboBox()
        Me.GrupoLabel = New System.Windows.Forms.Label()
        Me.FaxLabel = New System.Windows.Forms.Label()
        Me.CelularLabel = New System.Windows.Forms.Label()
        Me.FaxTextBox = New System.Windows.Forms.TextBox()
        Me.CelularTextBox = New System.Windows.Forms.TextBox()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.DataLabel = New System.Windows.Forms.Label()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.EstadoComboBox = New System.Windows.Forms.ComboBox()
        Me.EstadoLabel = New System.Windows.Forms.Label()
        Me.CidadeLabel = New System.Windows.Forms.Label()
        Me.CidadeTextBox = New System.Windows.Forms.TextBox()
        Me.BairroLabel = New System.Windows.Forms.Label()
        Me.BairroTextBox = New System.Windows.Forms.TextBox()
        Me.ComplementoLabel = New System.Windows.Forms.Label()
        Me.ComplementoTextBox = New System.Windows.Forms.TextBox()
        Me.EnderecoTextBox = New System.Windows.Forms.TextBox()
        Me.EnderecoLabel = New System.Windows.Forms.Label()
        Me.CepTextBox = New System.Windows.Forms.TextBox()
        Me.CepLabel = New System.Windows.Forms.Label()
        Me.FoneLabel = New System.Windows.Forms.Label()
        Me.CnpjCpfTextBox = New System.Windows.Forms.TextBox()
        Me.CnpfCpfLabel = New System.Windows.Forms.Label()
        Me.F11Button = New System.Windows.Forms.Button()
        Me.F10Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.TicketSimplificadoCheckBox = New System.Windows.Forms.CheckBox()
        Me.ComissaoEntregaLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComissaoLabel = New System.Windows.Forms.Label()
        Me.ResponsavelLabel = New System.Windows.Forms.Label()
        Me.ResponsavelTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DiasBackupTextBox = New System.Windows.Forms.TextBox()
        Me.DebitonoCupomCheckBox = New System.Windows.Forms.CheckBox()
        Me.MoedaLabel = New System.Windows.Forms.Label()
        Me.ValorCorrigidoCheckBox = New System.Windows.Forms.CheckBox()
        Me.LimiteCreditoCheckBox = New System.Windows.Forms.CheckBox()
        Me.PercentualEncargosLabel = New System.Windows.Forms.Label()
        Me.EncargosLabel = New System.Windows.Forms.Label()
        Me.PercentoJurosLabel = New System.Windows.Forms.Label()
        Me.JurosDiaLabel = New System.Windows.Forms.Label()
        Me.PromocaosnLabel = New System.Windows.Forms.Label()
        Me.PromocaoDescricaoLabel = New System.Windows.Forms.Label()
        Me.PromocaoTextBox = New System.Windows.Forms.TextBox()
        Me.SobrepoeLabel = New System.Windows.Forms.Label()
        Me.PromocaoLabel = New System.Windows.Forms.Label()
        Me.SobreComboBox = New System.Windows.Forms.ComboBox()
        Me.LimitadorLabel = New System.Windows.Forms.Label()
        Me.PercentoDescontoLabel = New System.Windows.Forms.Label()
        Me.DescontoLabel = New System.Windows.Forms.Label()
        Me.PercentagemLabel = New System.Windows.Forms.Label()
        Me.FatutaLabel = New System.Windows.Forms.Label()
        Me.DiasdeCarenciaTextBox = New System.Windows.Forms.TextBox()
        Me.DiasdeCarenciaLabel = New System.Windows.Forms.Label()
        Me.VencimentoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.VencimentoLabel = New System.Windows.Forms.Label()
        Me.BloqueadoCheckBox = New System.Windows.Forms.CheckBox()
        Me.TipoClienteComboBox = New System.Windows.Forms.ComboBox()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.ClienteTextBox = New System.Windows.Forms.TextBox()
        Me.ClienteLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AtivoLabel = New System.Windows.Forms.Label()
        Me.tipocontatoLabel = New System.Windows.Forms.Label()
        Me.TipoContatoComboBox = New System.Windows.Forms.ComboBox()
        Me.DDDTextBox = New System.Windows.Forms.TextBox()
        Me.TipoDocumentoComboBox = New System.Windows.Forms.ComboBox()
        Me.OnlineLabel = New System.Windows.Forms.Label()
        Me.OnLineTextBox = New System.Windows.Forms.TextBox()
        Me.LimpezaButton = New System.Windows.Forms.Button()
        Me.MilhagemCheckBox = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.AlteracaoLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SexoLabel = New System.Windows.Forms.Label()
        Me.MasculinoRadioButton = New System.Windows.Forms.RadioButton()
        Me.FemininoRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TransportadorTextBox = New System.Windows.Forms.TextBox()
        Me.FoneTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SuframaTextBox = New System.Windows.Forms.TextBox()
        Me.ComboBoxRisco = New System.Windows.Forms.ComboBox()
        Me.LabelRisco = New System.Windows.Forms.Label()
        Me.ComboBoxCondicao = New System.Windows.Forms.ComboBox()
        Me.LabelCondicao = New System.Windows.Forms.Label()
        Me.InscricaoLabel = New System.Windows.Forms.Label()
        Me.InscricaoTextBox = New System.Windows.Forms.TextBox()
        Me.ComboBoxFlagindIEDest = New System.Windows.Forms.ComboBox()
        Me.LabelTracoIE = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComissaodeEntregaMaskedTextBox
        '
        Me.ComissaodeEntregaMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ComissaodeEntregaMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComissaodeEntregaMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComissaodeEntregaMaskedTextBox.Location = New System.Drawing.Point(356, 163)
        Me.ComissaodeEntregaMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ComissaodeEntregaMaskedTextBox.Name = "ComissaodeEntregaMaskedTextBox"
        Me.ComissaodeEntregaMaskedTextBox.Size = New System.Drawing.Size(99, 22)
        Me.ComissaodeEntregaMaskedTextBox.TabIndex = 45
        Me.ComissaodeEntregaMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComissaodevendaMaskedTextBox
        '
        Me.ComissaodevendaMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComissaodevendaMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComissaodevendaMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComissaodevendaMaskedTextBox.Location = New System.Drawing.Point(685, 134)
        Me.ComissaodevendaMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ComissaodevendaMaskedTextBox.Name = "ComissaodevendaMaskedTextBox"
        Me.ComissaodevendaMaskedTextBox.Size = New System.Drawing.Size(56, 22)
        Me.ComissaodevendaMaskedTextBox.TabIndex = 41
        Me.ComissaodevendaMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EncargosMaskedTextBox
        '
        Me.EncargosMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.EncargosMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.EncargosMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EncargosMaskedTextBox.Location = New System.Drawing.Point(263, 105)
        Me.EncargosMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.EncargosMaskedTextBox.Name = "EncargosMaskedTextBox"
        Me.EncargosMaskedTextBox.Size = New System.Drawing.Size(56, 22)
        Me.EncargosMaskedTextBox.TabIndex = 29
        Me.EncargosMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'JurosdiaMaskedTextBox
        '
        Me.JurosdiaMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.JurosdiaMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JurosdiaMaskedTextBox.Location = New System.Drawing.Point(91, 105)
        Me.JurosdiaMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.JurosdiaMaskedTextBox.Name = "JurosdiaMaskedTextBox"
        Me.JurosdiaMaskedTextBox.Size = New System.Drawing.Size(56, 22)
        Me.JurosdiaMaskedTextBox.TabIndex = 26
        Me.JurosdiaMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescontoMaskedTextBox
        '
        Me.DescontoMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DescontoMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoMaskedTextBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DescontoMaskedTextBox.Location = New System.Drawing.Point(91, 75)
        Me.DescontoMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.DescontoMaskedTextBox.Name = "DescontoMaskedTextBox"
        Me.DescontoMaskedTextBox.Size = New System.Drawing.Size(49, 22)
        Me.DescontoMaskedTextBox.TabIndex = 16
        Me.DescontoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FaturaMaskedTextBox
        '
        Me.FaturaMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FaturaMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FaturaMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FaturaMaskedTextBox.Location = New System.Drawing.Point(501, 47)
        Me.FaturaMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.FaturaMaskedTextBox.Name = "FaturaMaskedTextBox"
        Me.FaturaMaskedTextBox.Size = New System.Drawing.Size(56, 22)
        Me.FaturaMaskedTextBox.TabIndex = 11
        Me.FaturaMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumeroTextBox
        '
        Me.NumeroTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NumeroTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.NumeroTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumeroTextBox.Location = New System.Drawing.Point(694, 272)
        Me.NumeroTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.NumeroTextBox.MaxLength = 10
        Me.NumeroTextBox.Name = "NumeroTextBox"
        Me.NumeroTextBox.Size = New System.Drawing.Size(69, 22)
        Me.NumeroTextBox.TabIndex = 72
        Me.NumeroTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumeroLabel
        '
        Me.NumeroLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NumeroLabel.AutoSize = True
        Me.NumeroLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.NumeroLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumeroLabel.Location = New System.Drawing.Point(661, 275)
        Me.NumeroLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.NumeroLabel.Name = "NumeroLabel"
        Me.NumeroLabel.Size = New System.Drawing.Size(22, 16)
        Me.NumeroLabel.TabIndex = 71
        Me.NumeroLabel.Text = "Nº"
        '
        'LimiteMaskedTextBox
        '
        Me.LimiteMaskedTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LimiteMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.LimiteMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LimiteMaskedTextBox.Location = New System.Drawing.Point(527, 105)
        Me.LimiteMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.LimiteMaskedTextBox.Name = "LimiteMaskedTextBox"
        Me.LimiteMaskedTextBox.Size = New System.Drawing.Size(101, 22)
        Me.LimiteMaskedTextBox.TabIndex = 33
        Me.LimiteMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AtivaButton
        '
        Me.AtivaButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.AtivaButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.AtivaButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.AtivaButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.AtivaButton.Image = CType(resources.GetObject("AtivaButton.Image"), System.Drawing.Image)
        Me.AtivaButton.Location = New System.Drawing.Point(181, 504)
        Me.AtivaButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.AtivaButton.Name = "AtivaButton"
        Me.AtivaButton.Size = New System.Drawing.Size(65, 38)
        Me.AtivaButton.TabIndex = 105
        Me.AtivaButton.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F6Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(459, 504)
        Me.F6Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(65, 38)
        Me.F6Button.TabIndex = 109
        Me.F6Button.Text = "F6"
        Me.F6Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(599, 504)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 38)
        Me.F12Button.TabIndex = 111
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(530, 504)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(65, 38)
        Me.F9Button.TabIndex = 110
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F4Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F4Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(319, 504)
        Me.F4Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(65, 38)
        Me.F4Button.TabIndex = 107
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'ExcluirButton
        '
        Me.ExcluirButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ExcluirButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ExcluirButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ExcluirButton.Image = CType(resources.GetObject("ExcluirButton.Image"), System.Drawing.Image)
        Me.ExcluirButton.Location = New System.Drawing.Point(43, 504)
        Me.ExcluirButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(65, 38)
        Me.ExcluirButton.TabIndex = 103
        Me.ExcluirButton.UseVisualStyleBackColor = True
        '
        'CancelarButton
        '
        Me.CancelarButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelarButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CancelarButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CancelarButton.Image = CType(resources.GetObject("CancelarButton.Image"), System.Drawing.Image)
        Me.CancelarButton.Location = New System.Drawing.Point(112, 504)
        Me.CancelarButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(65, 38)
        Me.CancelarButton.TabIndex = 104
        Me.CancelarButton.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F7Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F7Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(390, 504)
        Me.F7Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(65, 38)
        Me.F7Button.TabIndex = 108
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'TipoDocumentoLabel
        '
        Me.TipoDocumentoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TipoDocumentoLabel.AutoSize = True
        Me.TipoDocumentoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TipoDocumentoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoDocumentoLabel.Location = New System.Drawing.Point(259, 461)
        Me.TipoDocumentoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TipoDocumentoLabel.Name = "TipoDocumentoLabel"
        Me.TipoDocumentoLabel.Size = New System.Drawing.Size(36, 16)
        Me.TipoDocumentoLabel.TabIndex = 100
        Me.TipoDocumentoLabel.Text = "Tipo"
        '
        'DocLabel
        '
        Me.DocLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DocLabel.AutoSize = True
        Me.DocLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DocLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocLabel.Location = New System.Drawing.Point(15, 461)
        Me.DocLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.DocLabel.Name = "DocLabel"
        Me.DocLabel.Size = New System.Drawing.Size(36, 16)
        Me.DocLabel.TabIndex = 98
        Me.DocLabel.Text = "Doc."
        '
        'DocumentoTextBox
        '
        Me.DocumentoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentoTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DocumentoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentoTextBox.Location = New System.Drawing.Point(91, 458)
        Me.DocumentoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.DocumentoTextBox.MaxLength = 25
        Me.DocumentoTextBox.Name = "DocumentoTextBox"
        Me.DocumentoTextBox.Size = New System.Drawing.Size(153, 22)
        Me.DocumentoTextBox.TabIndex = 99
        '
        'SetorComboBox
        '
        Me.SetorComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SetorComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SetorComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SetorComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.SetorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SetorComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetorComboBox.FormattingEnabled = True
        Me.SetorComboBox.Location = New System.Drawing.Point(605, 425)
        Me.SetorComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.SetorComboBox.Name = "SetorComboBox"
        Me.SetorComboBox.Size = New System.Drawing.Size(158, 24)
        Me.SetorComboBox.TabIndex = 97
        '
        'SetorLabel
        '
        Me.SetorLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SetorLabel.AutoSize = True
        Me.SetorLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.SetorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetorLabel.Location = New System.Drawing.Point(553, 428)
        Me.SetorLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.SetorLabel.Name = "SetorLabel"
        Me.SetorLabel.Size = New System.Drawing.Size(42, 16)
        Me.SetorLabel.TabIndex = 96
        Me.SetorLabel.Text = "Setor"
        '
        'ContatoLabel
        '
        Me.ContatoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ContatoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ContatoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContatoLabel.Location = New System.Drawing.Point(15, 428)
        Me.ContatoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ContatoLabel.Name = "ContatoLabel"
        Me.ContatoLabel.Size = New System.Drawing.Size(110, 19)
        Me.ContatoLabel.TabIndex = 93
        Me.ContatoLabel.Text = "Contato / E-mail"
        '
        'ContatoTextBox
        '
        Me.ContatoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContatoTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ContatoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContatoTextBox.Location = New System.Drawing.Point(139, 425)
        Me.ContatoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ContatoTextBox.MaxLength = 50
        Me.ContatoTextBox.Name = "ContatoTextBox"
        Me.ContatoTextBox.Size = New System.Drawing.Size(298, 22)
        Me.ContatoTextBox.TabIndex = 94
        '
        'GrupoComboBox
        '
        Me.GrupoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GrupoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.GrupoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.GrupoComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.GrupoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrupoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrupoComboBox.FormattingEnabled = True
        Me.GrupoComboBox.Location = New System.Drawing.Point(569, 365)
        Me.GrupoComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.GrupoComboBox.Name = "GrupoComboBox"
        Me.GrupoComboBox.Size = New System.Drawing.Size(194, 24)
        Me.GrupoComboBox.TabIndex = 88
        '
        'GrupoLabel
        '
        Me.GrupoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GrupoLabel.AutoSize = True
        Me.GrupoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.GrupoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrupoLabel.Location = New System.Drawing.Point(518, 369)
        Me.GrupoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.GrupoLabel.Name = "GrupoLabel"
        Me.GrupoLabel.Size = New System.Drawing.Size(47, 16)
        Me.GrupoLabel.TabIndex = 87
        Me.GrupoLabel.Text = "Grupo"
        '
        'FaxLabel
        '
        Me.FaxLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FaxLabel.AutoSize = True
        Me.FaxLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FaxLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FaxLabel.Location = New System.Drawing.Point(441, 247)
        Me.FaxLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FaxLabel.Name = "FaxLabel"
        Me.FaxLabel.Size = New System.Drawing.Size(32, 16)
        Me.FaxLabel.TabIndex = 63
        Me.FaxLabel.Text = "Fax"
        '
        'CelularLabel
        '
        Me.CelularLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CelularLabel.AutoSize = True
        Me.CelularLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CelularLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CelularLabel.Location = New System.Drawing.Point(608, 247)
        Me.CelularLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CelularLabel.Name = "CelularLabel"
        Me.CelularLabel.Size = New System.Drawing.Size(33, 16)
        Me.CelularLabel.TabIndex = 65
        Me.CelularLabel.Text = "Cel."
        '
        'FaxTextBox
        '
        Me.FaxTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FaxTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FaxTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FaxTextBox.Location = New System.Drawing.Point(478, 244)
        Me.FaxTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.FaxTextBox.MaxLength = 15
        Me.FaxTextBox.Name = "FaxTextBox"
        Me.FaxTextBox.Size = New System.Drawing.Size(120, 22)
        Me.FaxTextBox.TabIndex = 64
        '
        'CelularTextBox
        '
        Me.CelularTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CelularTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CelularTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CelularTextBox.Location = New System.Drawing.Point(648, 244)
        Me.CelularTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CelularTextBox.MaxLength = 15
        Me.CelularTextBox.Name = "CelularTextBox"
        Me.CelularTextBox.ShortcutsEnabled = False
        Me.CelularTextBox.Size = New System.Drawing.Size(115, 22)
        Me.CelularTextBox.TabIndex = 66
        '
        'DataMaskedTextBox
        '
        Me.DataMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DataMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DataMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(413, 366)
        Me.DataMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.DataMaskedTextBox.Mask = "00/00/0000"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(96, 22)
        Me.DataMaskedTextBox.TabIndex = 86
        Me.DataMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataMaskedTextBox.ValidatingType = GetType(Date)
        '
        'DataLabel
        '
        Me.DataLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DataLabel.AutoSize = True
        Me.DataLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DataLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataLabel.Location = New System.Drawing.Point(366, 369)
        Me.DataLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.DataLabel.Name = "DataLabel"
        Me.DataLabel.Size = New System.Drawing.Size(37, 16)
        Me.DataLabel.TabIndex = 85
        Me.DataLabel.Text = "Data"
        '
        'F3Button
        '
        Me.F3Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F3Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F3Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(250, 504)
        Me.F3Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(65, 38)
        Me.F3Button.TabIndex = 106
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'EstadoComboBox
        '
        Me.EstadoComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EstadoComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.EstadoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstadoComboBox.FormattingEnabled = True
        Me.EstadoComboBox.Location = New System.Drawing.Point(555, 335)
        Me.EstadoComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.EstadoComboBox.Name = "EstadoComboBox"
        Me.EstadoComboBox.Size = New System.Drawing.Size(208, 24)
        Me.EstadoComboBox.TabIndex = 80
        '
        'EstadoLabel
        '
        Me.EstadoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EstadoLabel.AutoSize = True
        Me.EstadoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.EstadoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstadoLabel.Location = New System.Drawing.Point(486, 338)
        Me.EstadoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.EstadoLabel.Name = "EstadoLabel"
        Me.EstadoLabel.Size = New System.Drawing.Size(50, 16)
        Me.EstadoLabel.TabIndex = 79
        Me.EstadoLabel.Text = "Estado"
        '
        'CidadeLabel
        '
        Me.CidadeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CidadeLabel.AutoSize = True
        Me.CidadeLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CidadeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CidadeLabel.Location = New System.Drawing.Point(15, 338)
        Me.CidadeLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CidadeLabel.Name = "CidadeLabel"
        Me.CidadeLabel.Size = New System.Drawing.Size(53, 16)
        Me.CidadeLabel.TabIndex = 77
        Me.CidadeLabel.Text = "Cidade"
        '
        'CidadeTextBox
        '
        Me.CidadeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CidadeTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CidadeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CidadeTextBox.Location = New System.Drawing.Point(91, 335)
        Me.CidadeTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CidadeTextBox.MaxLength = 30
        Me.CidadeTextBox.Name = "CidadeTextBox"
        Me.CidadeTextBox.Size = New System.Drawing.Size(336, 22)
        Me.CidadeTextBox.TabIndex = 78
        '
        'BairroLabel
        '
        Me.BairroLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BairroLabel.AutoSize = True
        Me.BairroLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.BairroLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BairroLabel.Location = New System.Drawing.Point(268, 305)
        Me.BairroLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.BairroLabel.Name = "BairroLabel"
        Me.BairroLabel.Size = New System.Drawing.Size(47, 16)
        Me.BairroLabel.TabIndex = 75
        Me.BairroLabel.Text = "Bairro"
        '
        'BairroTextBox
        '
        Me.BairroTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BairroTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.BairroTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BairroTextBox.Location = New System.Drawing.Point(319, 302)
        Me.BairroTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.BairroTextBox.MaxLength = 25
        Me.BairroTextBox.Name = "BairroTextBox"
        Me.BairroTextBox.Size = New System.Drawing.Size(279, 22)
        Me.BairroTextBox.TabIndex = 76
        '
        'ComplementoLabel
        '
        Me.ComplementoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ComplementoLabel.AutoSize = True
        Me.ComplementoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComplementoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComplementoLabel.Location = New System.Drawing.Point(15, 305)
        Me.ComplementoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ComplementoLabel.Name = "ComplementoLabel"
        Me.ComplementoLabel.Size = New System.Drawing.Size(61, 16)
        Me.ComplementoLabel.TabIndex = 73
        Me.ComplementoLabel.Text = "Comple."
        '
        'ComplementoTextBox
        '
        Me.ComplementoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComplementoTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComplementoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComplementoTextBox.Location = New System.Drawing.Point(91, 302)
        Me.ComplementoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ComplementoTextBox.MaxLength = 15
        Me.ComplementoTextBox.Name = "ComplementoTextBox"
        Me.ComplementoTextBox.Size = New System.Drawing.Size(152, 22)
        Me.ComplementoTextBox.TabIndex = 74
        '
        'EnderecoTextBox
        '
        Me.EnderecoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EnderecoTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.EnderecoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoTextBox.Location = New System.Drawing.Point(271, 272)
        Me.EnderecoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.EnderecoTextBox.MaxLength = 50
        Me.EnderecoTextBox.Name = "EnderecoTextBox"
        Me.EnderecoTextBox.Size = New System.Drawing.Size(387, 22)
        Me.EnderecoTextBox.TabIndex = 70
        '
        'EnderecoLabel
        '
        Me.EnderecoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EnderecoLabel.AutoSize = True
        Me.EnderecoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.EnderecoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoLabel.Location = New System.Drawing.Point(197, 275)
        Me.EnderecoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.EnderecoLabel.Name = "EnderecoLabel"
        Me.EnderecoLabel.Size = New System.Drawing.Size(68, 16)
        Me.EnderecoLabel.TabIndex = 69
        Me.EnderecoLabel.Text = "Endereço"
        '
        'CepTextBox
        '
        Me.CepTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CepTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CepTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CepTextBox.Location = New System.Drawing.Point(91, 272)
        Me.CepTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CepTextBox.MaxLength = 8
        Me.CepTextBox.Name = "CepTextBox"
        Me.CepTextBox.Size = New System.Drawing.Size(88, 22)
        Me.CepTextBox.TabIndex = 68
        '
        'CepLabel
        '
        Me.CepLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CepLabel.AutoSize = True
        Me.CepLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CepLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CepLabel.Location = New System.Drawing.Point(15, 275)
        Me.CepLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CepLabel.Name = "CepLabel"
        Me.CepLabel.Size = New System.Drawing.Size(34, 16)
        Me.CepLabel.TabIndex = 67
        Me.CepLabel.Text = "CEP"
        '
        'FoneLabel
        '
        Me.FoneLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FoneLabel.AutoSize = True
        Me.FoneLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FoneLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FoneLabel.Location = New System.Drawing.Point(260, 247)
        Me.FoneLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FoneLabel.Name = "FoneLabel"
        Me.FoneLabel.Size = New System.Drawing.Size(40, 16)
        Me.FoneLabel.TabIndex = 60
        Me.FoneLabel.Text = "Fone"
        '
        'CnpjCpfTextBox
        '
        Me.CnpjCpfTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CnpjCpfTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CnpjCpfTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnpjCpfTextBox.Location = New System.Drawing.Point(91, 244)
        Me.CnpjCpfTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CnpjCpfTextBox.MaxLength = 15
        Me.CnpjCpfTextBox.Name = "CnpjCpfTextBox"
        Me.CnpjCpfTextBox.Size = New System.Drawing.Size(152, 22)
        Me.CnpjCpfTextBox.TabIndex = 59
        '
        'CnpfCpfLabel
        '
        Me.CnpfCpfLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CnpfCpfLabel.AutoSize = True
        Me.CnpfCpfLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CnpfCpfLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnpfCpfLabel.Location = New System.Drawing.Point(15, 247)
        Me.CnpfCpfLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CnpfCpfLabel.Name = "CnpfCpfLabel"
        Me.CnpfCpfLabel.Size = New System.Drawing.Size(72, 16)
        Me.CnpfCpfLabel.TabIndex = 58
        Me.CnpfCpfLabel.Text = "CNPJ/CPF"
        '
        'F11Button
        '
        Me.F11Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F11Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F11Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F11Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F11Button.Image = CType(resources.GetObject("F11Button.Image"), System.Drawing.Image)
        Me.F11Button.Location = New System.Drawing.Point(699, 191)
        Me.F11Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F11Button.Name = "F11Button"
        Me.F11Button.Size = New System.Drawing.Size(65, 36)
        Me.F11Button.TabIndex = 56
        Me.F11Button.Text = "F11"
        Me.F11Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F11Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F11Button.UseVisualStyleBackColor = True
        '
        'F10Button
        '
        Me.F10Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F10Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F10Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F10Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F10Button.Image = CType(resources.GetObject("F10Button.Image"), System.Drawing.Image)
        Me.F10Button.Location = New System.Drawing.Point(632, 191)
        Me.F10Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F10Button.Name = "F10Button"
        Me.F10Button.Size = New System.Drawing.Size(65, 36)
        Me.F10Button.TabIndex = 55
        Me.F10Button.Text = "F10"
        Me.F10Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F10Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F8Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F8Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F8Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F8Button.Location = New System.Drawing.Point(565, 191)
        Me.F8Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(65, 36)
        Me.F8Button.TabIndex = 54
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F5Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F5Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Image = CType(resources.GetObject("F5Button.Image"), System.Drawing.Image)
        Me.F5Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F5Button.Location = New System.Drawing.Point(498, 191)
        Me.F5Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(65, 36)
        Me.F5Button.TabIndex = 53
        Me.F5Button.Text = "F5"
        Me.F5Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F5Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'TicketSimplificadoCheckBox
        '
        Me.TicketSimplificadoCheckBox.AutoSize = True
        Me.TicketSimplificadoCheckBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TicketSimplificadoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TicketSimplificadoCheckBox.Location = New System.Drawing.Point(18, 165)
        Me.TicketSimplificadoCheckBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.TicketSimplificadoCheckBox.Name = "TicketSimplificadoCheckBox"
        Me.TicketSimplificadoCheckBox.Size = New System.Drawing.Size(149, 20)
        Me.TicketSimplificadoCheckBox.TabIndex = 43
        Me.TicketSimplificadoCheckBox.Text = "Ticket Simplificado"
        Me.TicketSimplificadoCheckBox.UseVisualStyleBackColor = True
        '
        'ComissaoEntregaLabel
        '
        Me.ComissaoEntregaLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ComissaoEntregaLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComissaoEntregaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComissaoEntregaLabel.Location = New System.Drawing.Point(205, 166)
        Me.ComissaoEntregaLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ComissaoEntregaLabel.Name = "ComissaoEntregaLabel"
        Me.ComissaoEntregaLabel.Size = New System.Drawing.Size(143, 19)
        Me.ComissaoEntregaLabel.TabIndex = 44
        Me.ComissaoEntregaLabel.Text = "Comissão Entrega R$"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(750, 137)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(18, 16)
        Me.Label9.TabIndex = 42
        Me.Label9.Text = "%"
        '
        'ComissaoLabel
        '
        Me.ComissaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComissaoLabel.AutoSize = True
        Me.ComissaoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComissaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComissaoLabel.Location = New System.Drawing.Point(544, 137)
        Me.ComissaoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ComissaoLabel.Name = "ComissaoLabel"
        Me.ComissaoLabel.Size = New System.Drawing.Size(133, 16)
        Me.ComissaoLabel.TabIndex = 40
        Me.ComissaoLabel.Text = "Comissão de Venda"
        '
        'ResponsavelLabel
        '
        Me.ResponsavelLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResponsavelLabel.AutoSize = True
        Me.ResponsavelLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ResponsavelLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResponsavelLabel.Location = New System.Drawing.Point(367, 137)
        Me.ResponsavelLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ResponsavelLabel.Name = "ResponsavelLabel"
        Me.ResponsavelLabel.Size = New System.Drawing.Size(88, 16)
        Me.ResponsavelLabel.TabIndex = 38
        Me.ResponsavelLabel.Text = "Responsável"
        '
        'ResponsavelTextBox
        '
        Me.ResponsavelTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResponsavelTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ResponsavelTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResponsavelTextBox.Location = New System.Drawing.Point(482, 134)
        Me.ResponsavelTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ResponsavelTextBox.MaxLength = 3
        Me.ResponsavelTextBox.Name = "ResponsavelTextBox"
        Me.ResponsavelTextBox.Size = New System.Drawing.Size(34, 22)
        Me.ResponsavelTextBox.TabIndex = 39
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label8.AutoSize = True
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(182, 137)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 16)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Dias de Back-up"
        '
        'DiasBackupTextBox
        '
        Me.DiasBackupTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DiasBackupTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DiasBackupTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasBackupTextBox.Location = New System.Drawing.Point(297, 134)
        Me.DiasBackupTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.DiasBackupTextBox.MaxLength = 3
        Me.DiasBackupTextBox.Name = "DiasBackupTextBox"
        Me.DiasBackupTextBox.Size = New System.Drawing.Size(44, 22)
        Me.DiasBackupTextBox.TabIndex = 37
        Me.DiasBackupTextBox.Text = "35"
        '
        'DebitonoCupomCheckBox
        '
        Me.DebitonoCupomCheckBox.AutoSize = True
        Me.DebitonoCupomCheckBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DebitonoCupomCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebitonoCupomCheckBox.ForeColor = System.Drawing.Color.Black
        Me.DebitonoCupomCheckBox.Location = New System.Drawing.Point(18, 136)
        Me.DebitonoCupomCheckBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.DebitonoCupomCheckBox.Name = "DebitonoCupomCheckBox"
        Me.DebitonoCupomCheckBox.Size = New System.Drawing.Size(137, 20)
        Me.DebitonoCupomCheckBox.TabIndex = 35
        Me.DebitonoCupomCheckBox.Text = "Débito no Cupom"
        Me.DebitonoCupomCheckBox.UseVisualStyleBackColor = True
        '
        'MoedaLabel
        '
        Me.MoedaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoedaLabel.AutoSize = True
        Me.MoedaLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.MoedaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MoedaLabel.Location = New System.Drawing.Point(499, 108)
        Me.MoedaLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.MoedaLabel.Name = "MoedaLabel"
        Me.MoedaLabel.Size = New System.Drawing.Size(24, 16)
        Me.MoedaLabel.TabIndex = 32
        Me.MoedaLabel.Text = "R$"
        Me.MoedaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValorCorrigidoCheckBox
        '
        Me.ValorCorrigidoCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValorCorrigidoCheckBox.AutoSize = True
        Me.ValorCorrigidoCheckBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ValorCorrigidoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValorCorrigidoCheckBox.Location = New System.Drawing.Point(648, 107)
        Me.ValorCorrigidoCheckBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ValorCorrigidoCheckBox.Name = "ValorCorrigidoCheckBox"
        Me.ValorCorrigidoCheckBox.Size = New System.Drawing.Size(123, 20)
        Me.ValorCorrigidoCheckBox.TabIndex = 34
        Me.ValorCorrigidoCheckBox.Text = "Valor Corrigido"
        Me.ValorCorrigidoCheckBox.UseVisualStyleBackColor = True
        '
        'LimiteCreditoCheckBox
        '
        Me.LimiteCreditoCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LimiteCreditoCheckBox.AutoSize = True
        Me.LimiteCreditoCheckBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.LimiteCreditoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LimiteCreditoCheckBox.Location = New System.Drawing.Point(351, 107)
        Me.LimiteCreditoCheckBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.LimiteCreditoCheckBox.Name = "LimiteCreditoCheckBox"
        Me.LimiteCreditoCheckBox.Size = New System.Drawing.Size(143, 20)
        Me.LimiteCreditoCheckBox.TabIndex = 31
        Me.LimiteCreditoCheckBox.Text = "Limite de Créditos"
        Me.LimiteCreditoCheckBox.UseVisualStyleBackColor = True
        '
        'PercentualEncargosLabel
        '
        Me.PercentualEncargosLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PercentualEncargosLabel.AutoSize = True
        Me.PercentualEncargosLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PercentualEncargosLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercentualEncargosLabel.Location = New System.Drawing.Point(320, 108)
        Me.PercentualEncargosLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PercentualEncargosLabel.Name = "PercentualEncargosLabel"
        Me.PercentualEncargosLabel.Size = New System.Drawing.Size(18, 16)
        Me.PercentualEncargosLabel.TabIndex = 30
        Me.PercentualEncargosLabel.Text = "%"
        '
        'EncargosLabel
        '
        Me.EncargosLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.EncargosLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.EncargosLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EncargosLabel.Location = New System.Drawing.Point(182, 108)
        Me.EncargosLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.EncargosLabel.Name = "EncargosLabel"
        Me.EncargosLabel.Size = New System.Drawing.Size(67, 19)
        Me.EncargosLabel.TabIndex = 28
        Me.EncargosLabel.Text = "Encargos"
        '
        'PercentoJurosLabel
        '
        Me.PercentoJurosLabel.AutoSize = True
        Me.PercentoJurosLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PercentoJurosLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercentoJurosLabel.Location = New System.Drawing.Point(151, 108)
        Me.PercentoJurosLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PercentoJurosLabel.Name = "PercentoJurosLabel"
        Me.PercentoJurosLabel.Size = New System.Drawing.Size(18, 16)
        Me.PercentoJurosLabel.TabIndex = 27
        Me.PercentoJurosLabel.Text = "%"
        '
        'JurosDiaLabel
        '
        Me.JurosDiaLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.JurosDiaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JurosDiaLabel.Location = New System.Drawing.Point(15, 107)
        Me.JurosDiaLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.JurosDiaLabel.Name = "JurosDiaLabel"
        Me.JurosDiaLabel.Size = New System.Drawing.Size(70, 19)
        Me.JurosDiaLabel.TabIndex = 25
        Me.JurosDiaLabel.Text = "Juros Dia"
        Me.JurosDiaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PromocaosnLabel
        '
        Me.PromocaosnLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PromocaosnLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PromocaosnLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PromocaosnLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromocaosnLabel.Location = New System.Drawing.Point(748, 77)
        Me.PromocaosnLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PromocaosnLabel.Name = "PromocaosnLabel"
        Me.PromocaosnLabel.Size = New System.Drawing.Size(16, 19)
        Me.PromocaosnLabel.TabIndex = 24
        Me.PromocaosnLabel.Text = "N"
        Me.PromocaosnLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PromocaoDescricaoLabel
        '
        Me.PromocaoDescricaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PromocaoDescricaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PromocaoDescricaoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PromocaoDescricaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromocaoDescricaoLabel.Location = New System.Drawing.Point(572, 77)
        Me.PromocaoDescricaoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PromocaoDescricaoLabel.Name = "PromocaoDescricaoLabel"
        Me.PromocaoDescricaoLabel.Size = New System.Drawing.Size(169, 19)
        Me.PromocaoDescricaoLabel.TabIndex = 23
        '
        'PromocaoTextBox
        '
        Me.PromocaoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PromocaoTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PromocaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromocaoTextBox.Location = New System.Drawing.Point(497, 75)
        Me.PromocaoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.PromocaoTextBox.MaxLength = 6
        Me.PromocaoTextBox.Name = "PromocaoTextBox"
        Me.PromocaoTextBox.Size = New System.Drawing.Size(70, 22)
        Me.PromocaoTextBox.TabIndex = 22
        Me.PromocaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SobrepoeLabel
        '
        Me.SobrepoeLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.SobrepoeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SobrepoeLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.SobrepoeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SobrepoeLabel.Location = New System.Drawing.Point(387, 77)
        Me.SobrepoeLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.SobrepoeLabel.Name = "SobrepoeLabel"
        Me.SobrepoeLabel.Size = New System.Drawing.Size(16, 19)
        Me.SobrepoeLabel.TabIndex = 20
        Me.SobrepoeLabel.Text = "N"
        Me.SobrepoeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PromocaoLabel
        '
        Me.PromocaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PromocaoLabel.AutoSize = True
        Me.PromocaoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PromocaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromocaoLabel.Location = New System.Drawing.Point(423, 78)
        Me.PromocaoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PromocaoLabel.Name = "PromocaoLabel"
        Me.PromocaoLabel.Size = New System.Drawing.Size(73, 16)
        Me.PromocaoLabel.TabIndex = 21
        Me.PromocaoLabel.Text = "Promoção"
        '
        'SobreComboBox
        '
        Me.SobreComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.SobreComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SobreComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SobreComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.SobreComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SobreComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SobreComboBox.FormattingEnabled = True
        Me.SobreComboBox.Location = New System.Drawing.Point(208, 75)
        Me.SobreComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.SobreComboBox.Name = "SobreComboBox"
        Me.SobreComboBox.Size = New System.Drawing.Size(170, 24)
        Me.SobreComboBox.TabIndex = 19
        '
        'LimitadorLabel
        '
        Me.LimitadorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LimitadorLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.LimitadorLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LimitadorLabel.Location = New System.Drawing.Point(178, 77)
        Me.LimitadorLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LimitadorLabel.Name = "LimitadorLabel"
        Me.LimitadorLabel.Size = New System.Drawing.Size(16, 19)
        Me.LimitadorLabel.TabIndex = 18
        Me.LimitadorLabel.Text = "S"
        Me.LimitadorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PercentoDescontoLabel
        '
        Me.PercentoDescontoLabel.AutoSize = True
        Me.PercentoDescontoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PercentoDescontoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercentoDescontoLabel.Location = New System.Drawing.Point(144, 78)
        Me.PercentoDescontoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PercentoDescontoLabel.Name = "PercentoDescontoLabel"
        Me.PercentoDescontoLabel.Size = New System.Drawing.Size(18, 16)
        Me.PercentoDescontoLabel.TabIndex = 17
        Me.PercentoDescontoLabel.Text = "%"
        '
        'DescontoLabel
        '
        Me.DescontoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DescontoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoLabel.Location = New System.Drawing.Point(15, 77)
        Me.DescontoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.DescontoLabel.Name = "DescontoLabel"
        Me.DescontoLabel.Size = New System.Drawing.Size(68, 19)
        Me.DescontoLabel.TabIndex = 15
        Me.DescontoLabel.Text = "Desconto"
        Me.DescontoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PercentagemLabel
        '
        Me.PercentagemLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PercentagemLabel.AutoSize = True
        Me.PercentagemLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PercentagemLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercentagemLabel.Location = New System.Drawing.Point(560, 50)
        Me.PercentagemLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PercentagemLabel.Name = "PercentagemLabel"
        Me.PercentagemLabel.Size = New System.Drawing.Size(18, 16)
        Me.PercentagemLabel.TabIndex = 12
        Me.PercentagemLabel.Text = "%"
        '
        'FatutaLabel
        '
        Me.FatutaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FatutaLabel.AutoSize = True
        Me.FatutaLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FatutaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FatutaLabel.Location = New System.Drawing.Point(449, 50)
        Me.FatutaLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FatutaLabel.Name = "FatutaLabel"
        Me.FatutaLabel.Size = New System.Drawing.Size(49, 16)
        Me.FatutaLabel.TabIndex = 10
        Me.FatutaLabel.Text = "Fatura"
        '
        'DiasdeCarenciaTextBox
        '
        Me.DiasdeCarenciaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiasdeCarenciaTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DiasdeCarenciaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasdeCarenciaTextBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DiasdeCarenciaTextBox.Location = New System.Drawing.Point(397, 47)
        Me.DiasdeCarenciaTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.DiasdeCarenciaTextBox.MaxLength = 3
        Me.DiasdeCarenciaTextBox.Name = "DiasdeCarenciaTextBox"
        Me.DiasdeCarenciaTextBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DiasdeCarenciaTextBox.Size = New System.Drawing.Size(46, 22)
        Me.DiasdeCarenciaTextBox.TabIndex = 9
        Me.DiasdeCarenciaTextBox.Text = "0"
        '
        'DiasdeCarenciaLabel
        '
        Me.DiasdeCarenciaLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiasdeCarenciaLabel.AutoSize = True
        Me.DiasdeCarenciaLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DiasdeCarenciaLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiasdeCarenciaLabel.Location = New System.Drawing.Point(298, 50)
        Me.DiasdeCarenciaLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.DiasdeCarenciaLabel.Name = "DiasdeCarenciaLabel"
        Me.DiasdeCarenciaLabel.Size = New System.Drawing.Size(96, 16)
        Me.DiasdeCarenciaLabel.TabIndex = 8
        Me.DiasdeCarenciaLabel.Text = "Dias Carência"
        Me.DiasdeCarenciaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VencimentoMaskedTextBox
        '
        Me.VencimentoMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.VencimentoMaskedTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.VencimentoMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VencimentoMaskedTextBox.Location = New System.Drawing.Point(200, 47)
        Me.VencimentoMaskedTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.VencimentoMaskedTextBox.Mask = "00/00/0000"
        Me.VencimentoMaskedTextBox.Name = "VencimentoMaskedTextBox"
        Me.VencimentoMaskedTextBox.Size = New System.Drawing.Size(93, 22)
        Me.VencimentoMaskedTextBox.TabIndex = 7
        Me.VencimentoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.VencimentoMaskedTextBox.ValidatingType = GetType(Date)
        '
        'VencimentoLabel
        '
        Me.VencimentoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.VencimentoLabel.AutoSize = True
        Me.VencimentoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.VencimentoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VencimentoLabel.Location = New System.Drawing.Point(114, 50)
        Me.VencimentoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.VencimentoLabel.Name = "VencimentoLabel"
        Me.VencimentoLabel.Size = New System.Drawing.Size(83, 16)
        Me.VencimentoLabel.TabIndex = 6
        Me.VencimentoLabel.Text = "Vencimento"
        '
        'BloqueadoCheckBox
        '
        Me.BloqueadoCheckBox.AutoSize = True
        Me.BloqueadoCheckBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.BloqueadoCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BloqueadoCheckBox.Location = New System.Drawing.Point(18, 49)
        Me.BloqueadoCheckBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.BloqueadoCheckBox.Name = "BloqueadoCheckBox"
        Me.BloqueadoCheckBox.Size = New System.Drawing.Size(96, 20)
        Me.BloqueadoCheckBox.TabIndex = 5
        Me.BloqueadoCheckBox.Text = "Bloqueado"
        Me.BloqueadoCheckBox.UseVisualStyleBackColor = True
        '
        'TipoClienteComboBox
        '
        Me.TipoClienteComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipoClienteComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TipoClienteComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoClienteComboBox.FormattingEnabled = True
        Me.TipoClienteComboBox.Location = New System.Drawing.Point(591, 20)
        Me.TipoClienteComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.TipoClienteComboBox.Name = "TipoClienteComboBox"
        Me.TipoClienteComboBox.Size = New System.Drawing.Size(173, 24)
        Me.TipoClienteComboBox.TabIndex = 4
        '
        'TipoLabel
        '
        Me.TipoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipoLabel.AutoSize = True
        Me.TipoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TipoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoLabel.Location = New System.Drawing.Point(550, 23)
        Me.TipoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(36, 16)
        Me.TipoLabel.TabIndex = 3
        Me.TipoLabel.Text = "Tipo"
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CodigoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoTextBox.Location = New System.Drawing.Point(81, 20)
        Me.CodigoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.CodigoTextBox.MaxLength = 7
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(77, 22)
        Me.CodigoTextBox.TabIndex = 1
        Me.CodigoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ClienteTextBox
        '
        Me.ClienteTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClienteTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ClienteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteTextBox.Location = New System.Drawing.Point(166, 20)
        Me.ClienteTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ClienteTextBox.MaxLength = 50
        Me.ClienteTextBox.Name = "ClienteTextBox"
        Me.ClienteTextBox.Size = New System.Drawing.Size(377, 22)
        Me.ClienteTextBox.TabIndex = 2
        '
        'ClienteLabel
        '
        Me.ClienteLabel.AutoSize = True
        Me.ClienteLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ClienteLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteLabel.Location = New System.Drawing.Point(15, 23)
        Me.ClienteLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ClienteLabel.Name = "ClienteLabel"
        Me.ClienteLabel.Size = New System.Drawing.Size(53, 16)
        Me.ClienteLabel.TabIndex = 0
        Me.ClienteLabel.Text = "Cliente"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 232)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(757, 3)
        Me.Label6.TabIndex = 118
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 497)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(759, 2)
        Me.Label5.TabIndex = 117
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 546)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(759, 2)
        Me.Label4.TabIndex = 116
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(11, 15)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(758, 2)
        Me.Label3.TabIndex = 115
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(768, 15)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 534)
        Me.Label2.TabIndex = 114
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 534)
        Me.Label1.TabIndex = 113
        '
        'AtivoLabel
        '
        Me.AtivoLabel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.AtivoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AtivoLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.AtivoLabel.ForeColor = System.Drawing.Color.Red
        Me.AtivoLabel.Location = New System.Drawing.Point(299, 223)
        Me.AtivoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.AtivoLabel.Name = "AtivoLabel"
        Me.AtivoLabel.Size = New System.Drawing.Size(182, 17)
        Me.AtivoLabel.TabIndex = 57
        Me.AtivoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tipocontatoLabel
        '
        Me.tipocontatoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tipocontatoLabel.AutoSize = True
        Me.tipocontatoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.tipocontatoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tipocontatoLabel.Location = New System.Drawing.Point(486, 397)
        Me.tipocontatoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.tipocontatoLabel.Name = "tipocontatoLabel"
        Me.tipocontatoLabel.Size = New System.Drawing.Size(109, 16)
        Me.tipocontatoLabel.TabIndex = 91
        Me.tipocontatoLabel.Text = "Tipo do Contato"
        '
        'TipoContatoComboBox
        '
        Me.TipoContatoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TipoContatoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TipoContatoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TipoContatoComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TipoContatoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoContatoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoContatoComboBox.FormattingEnabled = True
        Me.TipoContatoComboBox.Items.AddRange(New Object() {"Farmais", "RalraRo", "Apotheke"})
        Me.TipoContatoComboBox.Location = New System.Drawing.Point(605, 394)
        Me.TipoContatoComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.TipoContatoComboBox.Name = "TipoContatoComboBox"
        Me.TipoContatoComboBox.Size = New System.Drawing.Size(158, 24)
        Me.TipoContatoComboBox.TabIndex = 92
        '
        'DDDTextBox
        '
        Me.DDDTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DDDTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DDDTextBox.Location = New System.Drawing.Point(307, 244)
        Me.DDDTextBox.MaxLength = 3
        Me.DDDTextBox.Name = "DDDTextBox"
        Me.DDDTextBox.Size = New System.Drawing.Size(32, 22)
        Me.DDDTextBox.TabIndex = 61
        '
        'TipoDocumentoComboBox
        '
        Me.TipoDocumentoComboBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TipoDocumentoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TipoDocumentoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TipoDocumentoComboBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TipoDocumentoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoDocumentoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoDocumentoComboBox.FormattingEnabled = True
        Me.TipoDocumentoComboBox.Location = New System.Drawing.Point(299, 458)
        Me.TipoDocumentoComboBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.TipoDocumentoComboBox.Name = "TipoDocumentoComboBox"
        Me.TipoDocumentoComboBox.Size = New System.Drawing.Size(194, 24)
        Me.TipoDocumentoComboBox.TabIndex = 101
        '
        'OnlineLabel
        '
        Me.OnlineLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OnlineLabel.AutoSize = True
        Me.OnlineLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OnlineLabel.Location = New System.Drawing.Point(584, 50)
        Me.OnlineLabel.Name = "OnlineLabel"
        Me.OnlineLabel.Size = New System.Drawing.Size(50, 16)
        Me.OnlineLabel.TabIndex = 13
        Me.OnlineLabel.Text = "Cartão"
        '
        'OnLineTextBox
        '
        Me.OnLineTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OnLineTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OnLineTextBox.Location = New System.Drawing.Point(641, 47)
        Me.OnLineTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.OnLineTextBox.MaxLength = 15
        Me.OnLineTextBox.Name = "OnLineTextBox"
        Me.OnLineTextBox.Size = New System.Drawing.Size(123, 22)
        Me.OnLineTextBox.TabIndex = 14
        '
        'LimpezaButton
        '
        Me.LimpezaButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LimpezaButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.LimpezaButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.LimpezaButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LimpezaButton.Image = CType(resources.GetObject("LimpezaButton.Image"), System.Drawing.Image)
        Me.LimpezaButton.Location = New System.Drawing.Point(668, 504)
        Me.LimpezaButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.LimpezaButton.Name = "LimpezaButton"
        Me.LimpezaButton.Size = New System.Drawing.Size(65, 38)
        Me.LimpezaButton.TabIndex = 112
        Me.LimpezaButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.LimpezaButton.UseVisualStyleBackColor = True
        '
        'MilhagemCheckBox
        '
        Me.MilhagemCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MilhagemCheckBox.AutoSize = True
        Me.MilhagemCheckBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MilhagemCheckBox.Location = New System.Drawing.Point(443, 427)
        Me.MilhagemCheckBox.Name = "MilhagemCheckBox"
        Me.MilhagemCheckBox.Size = New System.Drawing.Size(90, 20)
        Me.MilhagemCheckBox.TabIndex = 95
        Me.MilhagemCheckBox.Text = "Milhagem"
        Me.MilhagemCheckBox.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'AlteracaoLabel
        '
        Me.AlteracaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AlteracaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AlteracaoLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlteracaoLabel.ForeColor = System.Drawing.Color.Red
        Me.AlteracaoLabel.Location = New System.Drawing.Point(503, 459)
        Me.AlteracaoLabel.Name = "AlteracaoLabel"
        Me.AlteracaoLabel.Size = New System.Drawing.Size(260, 32)
        Me.AlteracaoLabel.TabIndex = 102
        Me.AlteracaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.SexoLabel)
        Me.Panel1.Controls.Add(Me.MasculinoRadioButton)
        Me.Panel1.Controls.Add(Me.FemininoRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(509, 160)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(254, 28)
        Me.Panel1.TabIndex = 46
        '
        'SexoLabel
        '
        Me.SexoLabel.AutoSize = True
        Me.SexoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SexoLabel.ForeColor = System.Drawing.Color.Blue
        Me.SexoLabel.Location = New System.Drawing.Point(6, 6)
        Me.SexoLabel.Name = "SexoLabel"
        Me.SexoLabel.Size = New System.Drawing.Size(41, 16)
        Me.SexoLabel.TabIndex = 0
        Me.SexoLabel.Text = "Sexo"
        '
        'MasculinoRadioButton
        '
        Me.MasculinoRadioButton.AutoSize = True
        Me.MasculinoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MasculinoRadioButton.Location = New System.Drawing.Point(67, 5)
        Me.MasculinoRadioButton.Name = "MasculinoRadioButton"
        Me.MasculinoRadioButton.Size = New System.Drawing.Size(90, 20)
        Me.MasculinoRadioButton.TabIndex = 1
        Me.MasculinoRadioButton.TabStop = True
        Me.MasculinoRadioButton.Text = "Masculino"
        Me.MasculinoRadioButton.UseVisualStyleBackColor = True
        '
        'FemininoRadioButton
        '
        Me.FemininoRadioButton.AutoSize = True
        Me.FemininoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FemininoRadioButton.Location = New System.Drawing.Point(174, 5)
        Me.FemininoRadioButton.Name = "FemininoRadioButton"
        Me.FemininoRadioButton.Size = New System.Drawing.Size(86, 20)
        Me.FemininoRadioButton.TabIndex = 2
        Me.FemininoRadioButton.TabStop = True
        Me.FemininoRadioButton.Text = "Feminino"
        Me.FemininoRadioButton.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label7.AutoSize = True
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 397)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.TabIndex = 89
        Me.Label7.Text = "Transportador"
        '
        'TransportadorTextBox
        '
        Me.TransportadorTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TransportadorTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TransportadorTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransportadorTextBox.Location = New System.Drawing.Point(139, 394)
        Me.TransportadorTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.TransportadorTextBox.MaxLength = 30
        Me.TransportadorTextBox.Name = "TransportadorTextBox"
        Me.TransportadorTextBox.Size = New System.Drawing.Size(333, 22)
        Me.TransportadorTextBox.TabIndex = 90
        '
        'FoneTextBox
        '
        Me.FoneTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FoneTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FoneTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FoneTextBox.Location = New System.Drawing.Point(356, 244)
        Me.FoneTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.FoneTextBox.MaxLength = 9
        Me.FoneTextBox.Name = "FoneTextBox"
        Me.FoneTextBox.Size = New System.Drawing.Size(78, 22)
        Me.FoneTextBox.TabIndex = 62
        '
        'Label10
        '
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(15, 194)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 19)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "Suframa"
        '
        'SuframaTextBox
        '
        Me.SuframaTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.SuframaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuframaTextBox.Location = New System.Drawing.Point(91, 191)
        Me.SuframaTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.SuframaTextBox.MaxLength = 9
        Me.SuframaTextBox.Name = "SuframaTextBox"
        Me.SuframaTextBox.Size = New System.Drawing.Size(89, 22)
        Me.SuframaTextBox.TabIndex = 48
        '
        'ComboBoxRisco
        '
        Me.ComboBoxRisco.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxRisco.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComboBoxRisco.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxRisco.FormattingEnabled = True
        Me.ComboBoxRisco.Location = New System.Drawing.Point(230, 189)
        Me.ComboBoxRisco.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ComboBoxRisco.Name = "ComboBoxRisco"
        Me.ComboBoxRisco.Size = New System.Drawing.Size(50, 24)
        Me.ComboBoxRisco.TabIndex = 50
        '
        'LabelRisco
        '
        Me.LabelRisco.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelRisco.AutoSize = True
        Me.LabelRisco.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.LabelRisco.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRisco.Location = New System.Drawing.Point(184, 194)
        Me.LabelRisco.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelRisco.Name = "LabelRisco"
        Me.LabelRisco.Size = New System.Drawing.Size(42, 16)
        Me.LabelRisco.TabIndex = 49
        Me.LabelRisco.Text = "Risco"
        '
        'ComboBoxCondicao
        '
        Me.ComboBoxCondicao.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxCondicao.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComboBoxCondicao.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxCondicao.FormattingEnabled = True
        Me.ComboBoxCondicao.Location = New System.Drawing.Point(400, 189)
        Me.ComboBoxCondicao.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ComboBoxCondicao.Name = "ComboBoxCondicao"
        Me.ComboBoxCondicao.Size = New System.Drawing.Size(55, 24)
        Me.ComboBoxCondicao.TabIndex = 52
        '
        'LabelCondicao
        '
        Me.LabelCondicao.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCondicao.AutoSize = True
        Me.LabelCondicao.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.LabelCondicao.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCondicao.Location = New System.Drawing.Point(328, 194)
        Me.LabelCondicao.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelCondicao.Name = "LabelCondicao"
        Me.LabelCondicao.Size = New System.Drawing.Size(68, 16)
        Me.LabelCondicao.TabIndex = 51
        Me.LabelCondicao.Text = "Condição"
        '
        'InscricaoLabel
        '
        Me.InscricaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.InscricaoLabel.AutoSize = True
        Me.InscricaoLabel.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.InscricaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InscricaoLabel.Location = New System.Drawing.Point(15, 369)
        Me.InscricaoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.InscricaoLabel.Name = "InscricaoLabel"
        Me.InscricaoLabel.Size = New System.Drawing.Size(63, 16)
        Me.InscricaoLabel.TabIndex = 81
        Me.InscricaoLabel.Text = "Insc. Est."
        '
        'InscricaoTextBox
        '
        Me.InscricaoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InscricaoTextBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.InscricaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InscricaoTextBox.Location = New System.Drawing.Point(91, 366)
        Me.InscricaoTextBox.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.InscricaoTextBox.MaxLength = 25
        Me.InscricaoTextBox.Name = "InscricaoTextBox"
        Me.InscricaoTextBox.Size = New System.Drawing.Size(125, 22)
        Me.InscricaoTextBox.TabIndex = 82
        '
        'ComboBoxFlagindIEDest
        '
        Me.ComboBoxFlagindIEDest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxFlagindIEDest.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ComboBoxFlagindIEDest.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxFlagindIEDest.FormattingEnabled = True
        Me.ComboBoxFlagindIEDest.Location = New System.Drawing.Point(237, 366)
        Me.ComboBoxFlagindIEDest.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ComboBoxFlagindIEDest.Name = "ComboBoxFlagindIEDest"
        Me.ComboBoxFlagindIEDest.Size = New System.Drawing.Size(119, 24)
        Me.ComboBoxFlagindIEDest.TabIndex = 84
        '
        'LabelTracoIE
        '
        Me.LabelTracoIE.AutoSize = True
        Me.LabelTracoIE.Location = New System.Drawing.Point(219, 367)
        Me.LabelTracoIE.Name = "LabelTracoIE"
        Me.LabelTracoIE.Size = New System.Drawing.Size(14, 19)
        Me.LabelTracoIE.TabIndex = 83
        Me.LabelTracoIE.Text = "-"
        '
        'FormCli001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 564)
        Me.Controls.Add(Me.LabelTracoIE)
        Me.Controls.Add(Me.ComboBoxFlagindIEDest)
        Me.Controls.Add(Me.InscricaoLabel)
        Me.Controls.Add(Me.InscricaoTextBox)
        Me.Controls.Add(Me.ComboBoxCondicao)
        Me.Controls.Add(Me.LabelCondicao)
        Me.Controls.Add(Me.ComboBoxRisco)
        Me.Controls.Add(Me.LabelRisco)
        Me.Controls.Add(Me.SuframaTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.FoneTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TransportadorTextBox)
        Me.Controls.Add(Me.AlteracaoLabel)
        Me.Controls.Add(Me.MilhagemCheckBox)
        Me.Controls.Add(Me.LimpezaButton)
        Me.Controls.Add(Me.OnLineTextBox)
        Me.Controls.Add(Me.OnlineLabel)
        Me.Controls.Add(Me.TipoDocumentoComboBox)
        Me.Controls.Add(Me.DDDTextBox)
        Me.Controls.Add(Me.TipoContatoComboBox)
        Me.Controls.Add(Me.tipocontatoLabel)
        Me.Controls.Add(Me.AtivoLabel)
        Me.Controls.Add(Me.ComissaodeEntregaMaskedTextBox)
        Me.Controls.Add(Me.ComissaodevendaMaskedTextBox)
        Me.Controls.Add(Me.EncargosMaskedTextBox)
        Me.Controls.Add(Me.JurosdiaMaskedTextBox)
        Me.Controls.Add(Me.DescontoMaskedTextBox)
        Me.Controls.Add(Me.FaturaMaskedTextBox)
        Me.Controls.Add(Me.NumeroTextBox)
        Me.Controls.Add(Me.NumeroLabel)
        Me.Controls.Add(Me.LimiteMaskedTextBox)
        Me.Controls.Add(Me.AtivaButton)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.ExcluirButton)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.TipoDocumentoLabel)
        Me.Controls.Add(Me.DocLabel)
        Me.Controls.Add(Me.DocumentoTextBox)
        Me.Controls.Add(Me.SetorComboBox)
        Me.Controls.Add(Me.SetorLabel)
        Me.Controls.Add(Me.ContatoLabel)
        Me.Controls.Add(Me.ContatoTextBox)
        Me.Controls.Add(Me.GrupoComboBox)
        Me.Controls.Add(Me.GrupoLabel)
        Me.Controls.Add(Me.FaxLabel)
        Me.Controls.Add(Me.CelularLabel)
        Me.Controls.Add(Me.FaxTextBox)
        Me.Controls.Add(Me.CelularTextBox)
        Me.Controls.Add(Me.DataMaskedTextBox)
        Me.Controls.Add(Me.DataLabel)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.EstadoComboBox)
        Me.Controls.Add(Me.EstadoLabel)
        Me.Controls.Add(Me.CidadeLabel)
        Me.Controls.Add(Me.CidadeTextBox)
        Me.Controls.Add(Me.BairroLabel)
        Me.Controls.Add(Me.BairroTextBox)
        Me.Controls.Add(Me.ComplementoLabel)
        Me.Controls.Add(Me.ComplementoTextBox)
        Me.Controls.Add(Me.EnderecoTextBox)
        Me.Controls.Add(Me.EnderecoLabel)
        Me.Controls.Add(Me.CepTextBox)
        Me.Controls.Add(Me.CepLabel)
        Me.Controls.Add(Me.CnpjCpfTextBox)
        Me.Controls.Add(Me.CnpfCpfLabel)
        Me.Controls.Add(Me.F11Button)
        Me.Controls.Add(Me.F10Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.TicketSimplificadoCheckBox)
        Me.Controls.Add(Me.ComissaoEntregaLabel)
        Me.Controls.Add(Me.ComissaoLabel)
        Me.Controls.Add(Me.ResponsavelLabel)
        Me.Controls.Add(Me.ResponsavelTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DiasBackupTextBox)
        Me.Controls.Add(Me.DebitonoCupomCheckBox)
        Me.Controls.Add(Me.MoedaLabel)
        Me.Controls.Add(Me.LimiteCreditoCheckBox)
        Me.Controls.Add(Me.PercentualEncargosLabel)
        Me.Controls.Add(Me.EncargosLabel)
        Me.Controls.Add(Me.PercentoJurosLabel)
        Me.Controls.Add(Me.JurosDiaLabel)
        Me.Controls.Add(Me.PromocaosnLabel)
        Me.Controls.Add(Me.PromocaoDescricaoLabel)
        Me.Controls.Add(Me.PromocaoTextBox)
        Me.Controls.Add(Me.SobrepoeLabel)
        Me.Controls.Add(Me.PromocaoLabel)
        Me.Controls.Add(Me.SobreComboBox)
        Me.Controls.Add(Me.LimitadorLabel)
        Me.Controls.Add(Me.PercentoDescontoLabel)
        Me.Controls.Add(Me.DescontoLabel)
        Me.Controls.Add(Me.PercentagemLabel)
        Me.Controls.Add(Me.FatutaLabel)
        Me.Controls.Add(Me.DiasdeCarenciaTextBox)
        Me.Controls.Add(Me.DiasdeCarenciaLabel)
        Me.Controls.Add(Me.VencimentoMaskedTextBox)
        Me.Controls.Add(Me.VencimentoLabel)
        Me.Controls.Add(Me.BloqueadoCheckBox)
        Me.Controls.Add(Me.TipoClienteComboBox)
        Me.Controls.Add(Me.TipoLabel)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.ClienteTextBox)
        Me.Controls.Add(Me.ClienteLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FoneLabel)
        Me.Controls.Add(Me.ValorCorrigidoCheckBox)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label9)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(797, 600)
        Me.Name = "FormCli001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cadastro de Cliente"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
