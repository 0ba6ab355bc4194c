Partial Class FormSped001
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label101, Label113, Label112, Label111, Label109, Label105, Label104, Label103 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSped001))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.FabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.TransTabPage = New System.Windows.Forms.TabPage()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label213 = New System.Windows.Forms.Label()
        Me.Label211 = New System.Windows.Forms.Label()
        Me.ModTransTextBox = New System.Windows.Forms.TextBox()
        Me.FreteTransTextBox = New System.Windows.Forms.TextBox()
        Me.PesoBrutoTextBox = New System.Windows.Forms.TextBox()
        Me.PesoLiquidoTextBox = New System.Windows.Forms.TextBox()
        Me.NumeroTextBox = New System.Windows.Forms.TextBox()
        Me.MarcaTextBox = New System.Windows.Forms.TextBox()
        Me.EspecieTextBox = New System.Windows.Forms.TextBox()
        Me.RazaoTransTextBox = New System.Windows.Forms.TextBox()
        Me.QtdeTextBox = New System.Windows.Forms.TextBox()
        Me.PlacaTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjCpfTransTextBox = New System.Windows.Forms.TextBox()
        Me.DadosTextBox = New System.Windows.Forms.TextBox()
        Me.InscricaoTransTextBox = New System.Windows.Forms.TextBox()
        Me.EndTransTextBox = New System.Windows.Forms.TextBox()
        Me.MunTransTextBox = New System.Windows.Forms.TextBox()
        Me.Label190 = New System.Windows.Forms.Label()
        Me.Label191 = New System.Windows.Forms.Label()
        Me.Label214 = New System.Windows.Forms.Label()
        Me.Label192 = New System.Windows.Forms.Label()
        Me.Label193 = New System.Windows.Forms.Label()
        Me.Label194 = New System.Windows.Forms.Label()
        Me.Label210 = New System.Windows.Forms.Label()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.Label195 = New System.Windows.Forms.Label()
        Me.Label209 = New System.Windows.Forms.Label()
        Me.Label196 = New System.Windows.Forms.Label()
        Me.Label197 = New System.Windows.Forms.Label()
        Me.Label208 = New System.Windows.Forms.Label()
        Me.Label198 = New System.Windows.Forms.Label()
        Me.UfVeiculoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label207 = New System.Windows.Forms.Label()
        Me.Label206 = New System.Windows.Forms.Label()
        Me.Label202 = New System.Windows.Forms.Label()
        Me.Label205 = New System.Windows.Forms.Label()
        Me.Label201 = New System.Windows.Forms.Label()
        Me.Label200 = New System.Windows.Forms.Label()
        Me.Label204 = New System.Windows.Forms.Label()
        Me.Label199 = New System.Windows.Forms.Label()
        Me.Label203 = New System.Windows.Forms.Label()
        Me.UfEndComboBox = New System.Windows.Forms.ComboBox()
        Me.NotaTabPage = New System.Windows.Forms.TabPage()
        Me.DanfeTextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.VendaRadioButton = New System.Windows.Forms.RadioButton()
        Me.TransfenciaRadioButton = New System.Windows.Forms.RadioButton()
        Me.CompraRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SaidaContaRadioButton = New System.Windows.Forms.RadioButton()
        Me.EntradaRadioButton = New System.Windows.Forms.RadioButton()
        Me.CfopTextBox = New System.Windows.Forms.TextBox()
        Me.ModeloFreteTextBox = New System.Windows.Forms.TextBox()
        Me.FreteNotaTextBox = New System.Windows.Forms.TextBox()
        Me.VlrIPITextBox = New System.Windows.Forms.TextBox()
        Me.VlrOutrosTextBox = New System.Windows.Forms.TextBox()
        Me.VlrLiquidoTextBox = New System.Windows.Forms.TextBox()
        Me.VlrRepasseTextBox = New System.Windows.Forms.TextBox()
        Me.VlrBrutoTextBox = New System.Windows.Forms.TextBox()
        Me.VlrSubsTextBox = New System.Windows.Forms.TextBox()
        Me.DescGeralTextBox = New System.Windows.Forms.TextBox()
        Me.RetidoTextBox = New System.Windows.Forms.TextBox()
        Me.NotaTextBox = New System.Windows.Forms.TextBox()
        Me.ModeloTextBox = New System.Windows.Forms.TextBox()
        Me.SerieTextBox = New System.Windows.Forms.TextBox()
        Me.InscricaoTextBox = New System.Windows.Forms.TextBox()
        Me.TaxIdBox = New System.Windows.Forms.TextBox()
        Me.RelacionadoTextBox = New System.Windows.Forms.TextBox()
        Me.SubstituicaoTextBox = New System.Windows.Forms.TextBox()
        Me.IPITextBox = New System.Windows.Forms.TextBox()
        Me.IsentoTextBox = New System.Windows.Forms.TextBox()
        Me.PercTextBox = New System.Windows.Forms.TextBox()
        Me.OutrosTextBox = New System.Windows.Forms.TextBox()
        Me.BaseTextBox = New System.Windows.Forms.TextBox()
        Me.RecebidoTextBox = New System.Windows.Forms.TextBox()
        Me.DscProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.SubstituidoTextBox = New System.Windows.Forms.TextBox()
        Me.VlrDescTextBox = New System.Windows.Forms.TextBox()
        Me.CfopLabel = New System.Windows.Forms.Label()
        Me.F3PesquisaButton = New System.Windows.Forms.Button()
        Me.F4InserirButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VlrProdLabel = New System.Windows.Forms.Label()
        Me.QtdProdLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.QtdeLabel = New System.Windows.Forms.Label()
        Me.ItensLabel = New System.Windows.Forms.Label()
        Me.VlrTotalLabel = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.F12ConfirmaButton = New System.Windows.Forms.Button()
        Me.ProdutoNotaDataGridView = New System.Windows.Forms.DataGridView()
        Me.EmissaoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.F8AlteraButton = New System.Windows.Forms.Button()
        Me.EstLabel = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.PercLabel = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.UFComboBox = New System.Windows.Forms.ComboBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.F2AlternaButton = New System.Windows.Forms.Button()
        Me.F7DadosButton = New System.Windows.Forms.Button()
        Me.F9SairButton = New System.Windows.Forms.Button()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.EmbLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.LojaRadioButton = New System.Windows.Forms.RadioButton()
        Me.FabricanteRadioButton = New System.Windows.Forms.RadioButton()
        Me.ClienteRadioButton = New System.Windows.Forms.RadioButton()
        Me.NotaTabControl = New System.Windows.Forms.TabControl()
        Label101 = New System.Windows.Forms.Label()
        Label113 = New System.Windows.Forms.Label()
        Label112 = New System.Windows.Forms.Label()
        Label111 = New System.Windows.Forms.Label()
        Label109 = New System.Windows.Forms.Label()
        Label105 = New System.Windows.Forms.Label()
        Label104 = New System.Windows.Forms.Label()
        Label103 = New System.Windows.Forms.Label()
        Me.TransTabPage.SuspendLayout()
        Me.NotaTabPage.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ProdutoNotaDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.NotaTabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label84
        '
        Me.Label84.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label84.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label84.Location = New System.Drawing.Point(5, 631)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(775, 2)
        Me.Label84.TabIndex = 690
        '
        'FabricanteTextBox
        '
        Me.FabricanteTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FabricanteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.FabricanteTextBox.Enabled = False
        Me.FabricanteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteTextBox.Location = New System.Drawing.Point(12, 28)
        Me.FabricanteTextBox.MaxLength = 50
        Me.FabricanteTextBox.Name = "FabricanteTextBox"
        Me.FabricanteTextBox.Size = New System.Drawing.Size(382, 22)
        Me.FabricanteTextBox.TabIndex = 691
        '
        'TransTabPage
        '
        Me.TransTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.TransTabPage.Controls.Add(Me.Label16)
        Me.TransTabPage.Controls.Add(Me.Label15)
        Me.TransTabPage.Controls.Add(Me.Label12)
        Me.TransTabPage.Controls.Add(Me.Label11)
        Me.TransTabPage.Controls.Add(Me.Label10)
        Me.TransTabPage.Controls.Add(Me.Label9)
        Me.TransTabPage.Controls.Add(Me.Label213)
        Me.TransTabPage.Controls.Add(Me.Label211)
        Me.TransTabPage.Controls.Add(Me.ModTransTextBox)
        Me.TransTabPage.Controls.Add(Me.FreteTransTextBox)
        Me.TransTabPage.Controls.Add(Me.PesoBrutoTextBox)
        Me.TransTabPage.Controls.Add(Me.PesoLiquidoTextBox)
        Me.TransTabPage.Controls.Add(Me.NumeroTextBox)
        Me.TransTabPage.Controls.Add(Me.MarcaTextBox)
        Me.TransTabPage.Controls.Add(Me.EspecieTextBox)
        Me.TransTabPage.Controls.Add(Me.RazaoTransTextBox)
        Me.TransTabPage.Controls.Add(Me.QtdeTextBox)
        Me.TransTabPage.Controls.Add(Me.PlacaTextBox)
        Me.TransTabPage.Controls.Add(Me.CnpjCpfTransTextBox)
        Me.TransTabPage.Controls.Add(Me.DadosTextBox)
        Me.TransTabPage.Controls.Add(Me.InscricaoTransTextBox)
        Me.TransTabPage.Controls.Add(Me.EndTransTextBox)
        Me.TransTabPage.Controls.Add(Me.MunTransTextBox)
        Me.TransTabPage.Controls.Add(Me.Label190)
        Me.TransTabPage.Controls.Add(Me.Label191)
        Me.TransTabPage.Controls.Add(Me.Label214)
        Me.TransTabPage.Controls.Add(Me.Label192)
        Me.TransTabPage.Controls.Add(Me.Label193)
        Me.TransTabPage.Controls.Add(Me.Label194)
        Me.TransTabPage.Controls.Add(Me.Label210)
        Me.TransTabPage.Controls.Add(Me.F6Button)
        Me.TransTabPage.Controls.Add(Me.Label195)
        Me.TransTabPage.Controls.Add(Me.Label209)
        Me.TransTabPage.Controls.Add(Me.Label196)
        Me.TransTabPage.Controls.Add(Me.Label197)
        Me.TransTabPage.Controls.Add(Me.Label208)
        Me.TransTabPage.Controls.Add(Me.Label198)
        Me.TransTabPage.Controls.Add(Me.UfVeiculoComboBox)
        Me.TransTabPage.Controls.Add(Me.Label207)
        Me.TransTabPage.Controls.Add(Me.Label206)
        Me.TransTabPage.Controls.Add(Me.Label202)
        Me.TransTabPage.Controls.Add(Me.Label205)
        Me.TransTabPage.Controls.Add(Me.Label201)
        Me.TransTabPage.Controls.Add(Me.Label200)
        Me.TransTabPage.Controls.Add(Me.Label204)
        Me.TransTabPage.Controls.Add(Me.Label199)
        Me.TransTabPage.Controls.Add(Me.Label203)
        Me.TransTabPage.Controls.Add(Me.UfEndComboBox)
        Me.TransTabPage.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransTabPage.Location = New System.Drawing.Point(4, 25)
        Me.TransTabPage.Name = "TransTabPage"
        Me.TransTabPage.Size = New System.Drawing.Size(780, 534)
        Me.TransTabPage.TabIndex = 3
        Me.TransTabPage.Text = "Transportador"
        '
        'Label16
        '
        Me.Label16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(773, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(2, 515)
        Me.Label16.TabIndex = 835
        '
        'Label15
        '
        Me.Label15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(1, 5)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(2, 515)
        Me.Label15.TabIndex = 834
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(0, 5)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(770, 2)
        Me.Label12.TabIndex = 833
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(0, 522)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(770, 2)
        Me.Label11.TabIndex = 832
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(2, 479)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(770, 2)
        Me.Label10.TabIndex = 831
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(5, 266)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(770, 2)
        Me.Label9.TabIndex = 830
        '
        'Label213
        '
        Me.Label213.AutoSize = True
        Me.Label213.Location = New System.Drawing.Point(15, 214)
        Me.Label213.Name = "Label213"
        Me.Label213.Size = New System.Drawing.Size(85, 19)
        Me.Label213.TabIndex = 733
        Me.Label213.Text = "Mod Frete"
        '
        'Label211
        '
        Me.Label211.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label211.Font = New System.Drawing.Font("Arial Black", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label211.ForeColor = System.Drawing.Color.Red
        Me.Label211.Location = New System.Drawing.Point(9, 13)
        Me.Label211.Name = "Label211"
        Me.Label211.Size = New System.Drawing.Size(760, 34)
        Me.Label211.TabIndex = 731
        Me.Label211.Text = "Dados Transportador"
        Me.Label211.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ModTransTextBox
        '
        Me.ModTransTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ModTransTextBox.Location = New System.Drawing.Point(19, 236)
        Me.ModTransTextBox.MaxLength = 3
        Me.ModTransTextBox.Name = "ModTransTextBox"
        Me.ModTransTextBox.Size = New System.Drawing.Size(41, 26)
        Me.ModTransTextBox.TabIndex = 706
        Me.ModTransTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FreteTransTextBox
        '
        Me.FreteTransTextBox.Location = New System.Drawing.Point(92, 236)
        Me.FreteTransTextBox.Name = "FreteTransTextBox"
        Me.FreteTransTextBox.Size = New System.Drawing.Size(88, 26)
        Me.FreteTransTextBox.TabIndex = 707
        Me.FreteTransTextBox.Text = "0,00"
        Me.FreteTransTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PesoBrutoTextBox
        '
        Me.PesoBrutoTextBox.Location = New System.Drawing.Point(632, 180)
        Me.PesoBrutoTextBox.Name = "PesoBrutoTextBox"
        Me.PesoBrutoTextBox.Size = New System.Drawing.Size(133, 26)
        Me.PesoBrutoTextBox.TabIndex = 705
        Me.PesoBrutoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PesoLiquidoTextBox
        '
        Me.PesoLiquidoTextBox.Location = New System.Drawing.Point(486, 180)
        Me.PesoLiquidoTextBox.Name = "PesoLiquidoTextBox"
        Me.PesoLiquidoTextBox.Size = New System.Drawing.Size(133, 26)
        Me.PesoLiquidoTextBox.TabIndex = 704
        Me.PesoLiquidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumeroTextBox
        '
        Me.NumeroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NumeroTextBox.Location = New System.Drawing.Point(369, 180)
        Me.NumeroTextBox.MaxLength = 15
        Me.NumeroTextBox.Name = "NumeroTextBox"
        Me.NumeroTextBox.Size = New System.Drawing.Size(108, 26)
        Me.NumeroTextBox.TabIndex = 703
        '
        'MarcaTextBox
        '
        Me.MarcaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.MarcaTextBox.Location = New System.Drawing.Point(241, 180)
        Me.MarcaTextBox.MaxLength = 20
        Me.MarcaTextBox.Name = "MarcaTextBox"
        Me.MarcaTextBox.Size = New System.Drawing.Size(108, 26)
        Me.MarcaTextBox.TabIndex = 702
        '
        'EspecieTextBox
        '
        Me.EspecieTextBox.Location = New System.Drawing.Point(122, 180)
        Me.EspecieTextBox.Name = "EspecieTextBox"
        Me.EspecieTextBox.Size = New System.Drawing.Size(106, 26)
        Me.EspecieTextBox.TabIndex = 701
        '
        'RazaoTransTextBox
        '
        Me.RazaoTransTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.RazaoTransTextBox.Location = New System.Drawing.Point(12, 76)
        Me.RazaoTransTextBox.MaxLength = 100
        Me.RazaoTransTextBox.Name = "RazaoTransTextBox"
        Me.RazaoTransTextBox.Size = New System.Drawing.Size(371, 26)
        Me.RazaoTransTextBox.TabIndex = 692
        '
        'QtdeTextBox
        '
        Me.QtdeTextBox.Location = New System.Drawing.Point(12, 180)
        Me.QtdeTextBox.Name = "QtdeTextBox"
        Me.QtdeTextBox.Size = New System.Drawing.Size(98, 26)
        Me.QtdeTextBox.TabIndex = 700
        Me.QtdeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PlacaTextBox
        '
        Me.PlacaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.PlacaTextBox.Location = New System.Drawing.Point(394, 76)
        Me.PlacaTextBox.MaxLength = 8
        Me.PlacaTextBox.Name = "PlacaTextBox"
        Me.PlacaTextBox.Size = New System.Drawing.Size(99, 26)
        Me.PlacaTextBox.TabIndex = 693
        Me.PlacaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CnpjCpfTransTextBox
        '
        Me.CnpjCpfTransTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CnpjCpfTransTextBox.Location = New System.Drawing.Point(570, 76)
        Me.CnpjCpfTransTextBox.MaxLength = 14
        Me.CnpjCpfTransTextBox.Name = "CnpjCpfTransTextBox"
        Me.CnpjCpfTransTextBox.Size = New System.Drawing.Size(197, 26)
        Me.CnpjCpfTransTextBox.TabIndex = 695
        Me.CnpjCpfTransTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DadosTextBox
        '
        Me.DadosTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DadosTextBox.Location = New System.Drawing.Point(8, 303)
        Me.DadosTextBox.Multiline = True
        Me.DadosTextBox.Name = "DadosTextBox"
        Me.DadosTextBox.Size = New System.Drawing.Size(758, 170)
        Me.DadosTextBox.TabIndex = 708
        '
        'InscricaoTransTextBox
        '
        Me.InscricaoTransTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.InscricaoTransTextBox.Location = New System.Drawing.Point(606, 127)
        Me.InscricaoTransTextBox.MaxLength = 20
        Me.InscricaoTransTextBox.Name = "InscricaoTransTextBox"
        Me.InscricaoTransTextBox.Size = New System.Drawing.Size(163, 26)
        Me.InscricaoTransTextBox.TabIndex = 699
        Me.InscricaoTransTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EndTransTextBox
        '
        Me.EndTransTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EndTransTextBox.Location = New System.Drawing.Point(12, 127)
        Me.EndTransTextBox.MaxLength = 100
        Me.EndTransTextBox.Name = "EndTransTextBox"
        Me.EndTransTextBox.Size = New System.Drawing.Size(291, 26)
        Me.EndTransTextBox.TabIndex = 696
        '
        'MunTransTextBox
        '
        Me.MunTransTextBox.Location = New System.Drawing.Point(314, 127)
        Me.MunTransTextBox.MaxLength = 50
        Me.MunTransTextBox.Name = "MunTransTextBox"
        Me.MunTransTextBox.Size = New System.Drawing.Size(213, 26)
        Me.MunTransTextBox.TabIndex = 697
        '
        'Label190
        '
        Me.Label190.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label190.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label190.Location = New System.Drawing.Point(1, 5)
        Me.Label190.Name = "Label190"
        Me.Label190.Size = New System.Drawing.Size(777, 0)
        Me.Label190.TabIndex = 710
        '
        'Label191
        '
        Me.Label191.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label191.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label191.Location = New System.Drawing.Point(1, 525)
        Me.Label191.Name = "Label191"
        Me.Label191.Size = New System.Drawing.Size(777, 0)
        Me.Label191.TabIndex = 711
        '
        'Label214
        '
        Me.Label214.AutoSize = True
        Me.Label214.Location = New System.Drawing.Point(115, 214)
        Me.Label214.Name = "Label214"
        Me.Label214.Size = New System.Drawing.Size(48, 19)
        Me.Label214.TabIndex = 732
        Me.Label214.Text = "Frete"
        '
        'Label192
        '
        Me.Label192.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label192.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label192.Location = New System.Drawing.Point(1, 7)
        Me.Label192.Name = "Label192"
        Me.Label192.Size = New System.Drawing.Size(2, 518)
        Me.Label192.TabIndex = 712
        '
        'Label193
        '
        Me.Label193.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label193.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label193.Location = New System.Drawing.Point(777, 6)
        Me.Label193.Name = "Label193"
        Me.Label193.Size = New System.Drawing.Size(2, 518)
        Me.Label193.TabIndex = 713
        '
        'Label194
        '
        Me.Label194.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label194.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label194.Location = New System.Drawing.Point(1, 479)
        Me.Label194.Name = "Label194"
        Me.Label194.Size = New System.Drawing.Size(777, 0)
        Me.Label194.TabIndex = 714
        '
        'Label210
        '
        Me.Label210.AutoSize = True
        Me.Label210.Location = New System.Drawing.Point(629, 160)
        Me.Label210.Name = "Label210"
        Me.Label210.Size = New System.Drawing.Size(95, 19)
        Me.Label210.TabIndex = 730
        Me.Label210.Text = "Peso Bruto"
        '
        'F6Button
        '
        Me.F6Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F6Button.Image = CType(resources.GetObject("F6Button.Image"), System.Drawing.Image)
        Me.F6Button.Location = New System.Drawing.Point(336, 486)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(91, 33)
        Me.F6Button.TabIndex = 709
        Me.F6Button.Text = "F6 - Nota"
        Me.F6Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'Label195
        '
        Me.Label195.AutoSize = True
        Me.Label195.Location = New System.Drawing.Point(9, 56)
        Me.Label195.Name = "Label195"
        Me.Label195.Size = New System.Drawing.Size(166, 19)
        Me.Label195.TabIndex = 715
        Me.Label195.Text = "Nome / Razão Social"
        '
        'Label209
        '
        Me.Label209.AutoSize = True
        Me.Label209.Location = New System.Drawing.Point(483, 160)
        Me.Label209.Name = "Label209"
        Me.Label209.Size = New System.Drawing.Size(110, 19)
        Me.Label209.TabIndex = 729
        Me.Label209.Text = "Peso Líquido"
        '
        'Label196
        '
        Me.Label196.AutoSize = True
        Me.Label196.Location = New System.Drawing.Point(380, 54)
        Me.Label196.Name = "Label196"
        Me.Label196.Size = New System.Drawing.Size(135, 19)
        Me.Label196.TabIndex = 716
        Me.Label196.Text = "Placa do Veículo"
        '
        'Label197
        '
        Me.Label197.AutoSize = True
        Me.Label197.Location = New System.Drawing.Point(521, 54)
        Me.Label197.Name = "Label197"
        Me.Label197.Size = New System.Drawing.Size(31, 19)
        Me.Label197.TabIndex = 717
        Me.Label197.Text = "UF"
        '
        'Label208
        '
        Me.Label208.AutoSize = True
        Me.Label208.Location = New System.Drawing.Point(366, 160)
        Me.Label208.Name = "Label208"
        Me.Label208.Size = New System.Drawing.Size(70, 19)
        Me.Label208.TabIndex = 728
        Me.Label208.Text = "Número"
        '
        'Label198
        '
        Me.Label198.AutoSize = True
        Me.Label198.Location = New System.Drawing.Point(567, 58)
        Me.Label198.Name = "Label198"
        Me.Label198.Size = New System.Drawing.Size(98, 19)
        Me.Label198.TabIndex = 718
        Me.Label198.Text = "CNPJ / CPF"
        '
        'UfVeiculoComboBox
        '
        Me.UfVeiculoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UfVeiculoComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UfVeiculoComboBox.FormattingEnabled = True
        Me.UfVeiculoComboBox.Location = New System.Drawing.Point(504, 76)
        Me.UfVeiculoComboBox.Name = "UfVeiculoComboBox"
        Me.UfVeiculoComboBox.Size = New System.Drawing.Size(54, 24)
        Me.UfVeiculoComboBox.TabIndex = 694
        '
        'Label207
        '
        Me.Label207.AutoSize = True
        Me.Label207.Location = New System.Drawing.Point(238, 160)
        Me.Label207.Name = "Label207"
        Me.Label207.Size = New System.Drawing.Size(55, 19)
        Me.Label207.TabIndex = 727
        Me.Label207.Text = "Marca"
        '
        'Label206
        '
        Me.Label206.AutoSize = True
        Me.Label206.Location = New System.Drawing.Point(120, 160)
        Me.Label206.Name = "Label206"
        Me.Label206.Size = New System.Drawing.Size(70, 19)
        Me.Label206.TabIndex = 726
        Me.Label206.Text = "Espécie"
        '
        'Label202
        '
        Me.Label202.AutoSize = True
        Me.Label202.Location = New System.Drawing.Point(9, 107)
        Me.Label202.Name = "Label202"
        Me.Label202.Size = New System.Drawing.Size(83, 19)
        Me.Label202.TabIndex = 719
        Me.Label202.Text = "Endereço"
        '
        'Label205
        '
        Me.Label205.AutoSize = True
        Me.Label205.Location = New System.Drawing.Point(9, 160)
        Me.Label205.Name = "Label205"
        Me.Label205.Size = New System.Drawing.Size(45, 19)
        Me.Label205.TabIndex = 725
        Me.Label205.Text = "Qtde"
        '
        'Label201
        '
        Me.Label201.AutoSize = True
        Me.Label201.Location = New System.Drawing.Point(311, 107)
        Me.Label201.Name = "Label201"
        Me.Label201.Size = New System.Drawing.Size(83, 19)
        Me.Label201.TabIndex = 720
        Me.Label201.Text = "Município"
        '
        'Label200
        '
        Me.Label200.AutoSize = True
        Me.Label200.Location = New System.Drawing.Point(557, 108)
        Me.Label200.Name = "Label200"
        Me.Label200.Size = New System.Drawing.Size(31, 19)
        Me.Label200.TabIndex = 721
        Me.Label200.Text = "UF"
        '
        'Label204
        '
        Me.Label204.AutoSize = True
        Me.Label204.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label204.Location = New System.Drawing.Point(13, 275)
        Me.Label204.Name = "Label204"
        Me.Label204.Size = New System.Drawing.Size(142, 19)
        Me.Label204.TabIndex = 724
        Me.Label204.Text = "Dados Adicionais"
        '
        'Label199
        '
        Me.Label199.AutoSize = True
        Me.Label199.Location = New System.Drawing.Point(601, 108)
        Me.Label199.Name = "Label199"
        Me.Label199.Size = New System.Drawing.Size(150, 19)
        Me.Label199.TabIndex = 722
        Me.Label199.Text = "Inscrição Estadual"
        '
        'Label203
        '
        Me.Label203.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label203.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label203.Location = New System.Drawing.Point(2, 265)
        Me.Label203.Name = "Label203"
        Me.Label203.Size = New System.Drawing.Size(777, 0)
        Me.Label203.TabIndex = 723
        '
        'UfEndComboBox
        '
        Me.UfEndComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UfEndComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UfEndComboBox.FormattingEnabled = True
        Me.UfEndComboBox.Location = New System.Drawing.Point(540, 127)
        Me.UfEndComboBox.Name = "UfEndComboBox"
        Me.UfEndComboBox.Size = New System.Drawing.Size(54, 24)
        Me.UfEndComboBox.TabIndex = 698
        '
        'NotaTabPage
        '
        Me.NotaTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.NotaTabPage.Controls.Add(Me.DanfeTextBox)
        Me.NotaTabPage.Controls.Add(Me.Label17)
        Me.NotaTabPage.Controls.Add(Me.Label8)
        Me.NotaTabPage.Controls.Add(Me.Label7)
        Me.NotaTabPage.Controls.Add(Me.Panel1)
        Me.NotaTabPage.Controls.Add(Me.Label6)
        Me.NotaTabPage.Controls.Add(Me.Panel2)
        Me.NotaTabPage.Controls.Add(Me.CfopTextBox)
        Me.NotaTabPage.Controls.Add(Me.ModeloFreteTextBox)
        Me.NotaTabPage.Controls.Add(Me.FreteNotaTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrIPITextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrOutrosTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrLiquidoTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrRepasseTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrBrutoTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrSubsTextBox)
        Me.NotaTabPage.Controls.Add(Me.DescGeralTextBox)
        Me.NotaTabPage.Controls.Add(Me.RetidoTextBox)
        Me.NotaTabPage.Controls.Add(Me.NotaTextBox)
        Me.NotaTabPage.Controls.Add(Me.ModeloTextBox)
        Me.NotaTabPage.Controls.Add(Me.SerieTextBox)
        Me.NotaTabPage.Controls.Add(Me.InscricaoTextBox)
        Me.NotaTabPage.Controls.Add(Me.TaxIdBox)
        Me.NotaTabPage.Controls.Add(Me.RelacionadoTextBox)
        Me.NotaTabPage.Controls.Add(Me.SubstituicaoTextBox)
        Me.NotaTabPage.Controls.Add(Me.IPITextBox)
        Me.NotaTabPage.Controls.Add(Me.IsentoTextBox)
        Me.NotaTabPage.Controls.Add(Me.PercTextBox)
        Me.NotaTabPage.Controls.Add(Me.OutrosTextBox)
        Me.NotaTabPage.Controls.Add(Me.BaseTextBox)
        Me.NotaTabPage.Controls.Add(Me.RecebidoTextBox)
        Me.NotaTabPage.Controls.Add(Me.DscProdutoTextBox)
        Me.NotaTabPage.Controls.Add(Me.SubstituidoTextBox)
        Me.NotaTabPage.Controls.Add(Me.VlrDescTextBox)
        Me.NotaTabPage.Controls.Add(Me.CfopLabel)
        Me.NotaTabPage.Controls.Add(Me.F3PesquisaButton)
        Me.NotaTabPage.Controls.Add(Me.F4InserirButton)
        Me.NotaTabPage.Controls.Add(Me.Label3)
        Me.NotaTabPage.Controls.Add(Me.Label5)
        Me.NotaTabPage.Controls.Add(Me.Label2)
        Me.NotaTabPage.Controls.Add(Me.VlrProdLabel)
        Me.NotaTabPage.Controls.Add(Me.QtdProdLabel)
        Me.NotaTabPage.Controls.Add(Me.Label14)
        Me.NotaTabPage.Controls.Add(Me.Label13)
        Me.NotaTabPage.Controls.Add(Me.QtdeLabel)
        Me.NotaTabPage.Controls.Add(Me.ItensLabel)
        Me.NotaTabPage.Controls.Add(Me.VlrTotalLabel)
        Me.NotaTabPage.Controls.Add(Me.Label66)
        Me.NotaTabPage.Controls.Add(Me.Label100)
        Me.NotaTabPage.Controls.Add(Me.Label102)
        Me.NotaTabPage.Controls.Add(Label103)
        Me.NotaTabPage.Controls.Add(Label104)
        Me.NotaTabPage.Controls.Add(Label105)
        Me.NotaTabPage.Controls.Add(Me.Label106)
        Me.NotaTabPage.Controls.Add(Me.Label107)
        Me.NotaTabPage.Controls.Add(Me.Label110)
        Me.NotaTabPage.Controls.Add(Me.Label119)
        Me.NotaTabPage.Controls.Add(Label109)
        Me.NotaTabPage.Controls.Add(Label111)
        Me.NotaTabPage.Controls.Add(Me.Label115)
        Me.NotaTabPage.Controls.Add(Me.Label116)
        Me.NotaTabPage.Controls.Add(Me.Label118)
        Me.NotaTabPage.Controls.Add(Me.Label108)
        Me.NotaTabPage.Controls.Add(Label112)
        Me.NotaTabPage.Controls.Add(Label113)
        Me.NotaTabPage.Controls.Add(Me.Label114)
        Me.NotaTabPage.Controls.Add(Me.Label117)
        Me.NotaTabPage.Controls.Add(Me.Label62)
        Me.NotaTabPage.Controls.Add(Me.F12ConfirmaButton)
        Me.NotaTabPage.Controls.Add(Me.ProdutoNotaDataGridView)
        Me.NotaTabPage.Controls.Add(Me.EmissaoMaskedTextBox)
        Me.NotaTabPage.Controls.Add(Me.Label63)
        Me.NotaTabPage.Controls.Add(Me.DataMaskedTextBox)
        Me.NotaTabPage.Controls.Add(Me.Label64)
        Me.NotaTabPage.Controls.Add(Me.F8AlteraButton)
        Me.NotaTabPage.Controls.Add(Me.EstLabel)
        Me.NotaTabPage.Controls.Add(Me.Label68)
        Me.NotaTabPage.Controls.Add(Me.Label69)
        Me.NotaTabPage.Controls.Add(Me.Label70)
        Me.NotaTabPage.Controls.Add(Me.Label71)
        Me.NotaTabPage.Controls.Add(Me.Label73)
        Me.NotaTabPage.Controls.Add(Me.PercLabel)
        Me.NotaTabPage.Controls.Add(Me.Label75)
        Me.NotaTabPage.Controls.Add(Me.Label76)
        Me.NotaTabPage.Controls.Add(Me.Label77)
        Me.NotaTabPage.Controls.Add(Me.Label81)
        Me.NotaTabPage.Controls.Add(Me.Label82)
        Me.NotaTabPage.Controls.Add(Me.Label1)
        Me.NotaTabPage.Controls.Add(Me.Label85)
        Me.NotaTabPage.Controls.Add(Me.Label88)
        Me.NotaTabPage.Controls.Add(Me.UFComboBox)
        Me.NotaTabPage.Controls.Add(Me.Label92)
        Me.NotaTabPage.Controls.Add(Me.Label93)
        Me.NotaTabPage.Controls.Add(Me.Label94)
        Me.NotaTabPage.Controls.Add(Me.Label95)
        Me.NotaTabPage.Controls.Add(Me.Label96)
        Me.NotaTabPage.Controls.Add(Me.F2AlternaButton)
        Me.NotaTabPage.Controls.Add(Me.F7DadosButton)
        Me.NotaTabPage.Controls.Add(Me.F9SairButton)
        Me.NotaTabPage.Controls.Add(Me.Label98)
        Me.NotaTabPage.Controls.Add(Me.EmbLabel)
        Me.NotaTabPage.Controls.Add(Label101)
        Me.NotaTabPage.Controls.Add(Me.Label4)
        Me.NotaTabPage.Controls.Add(Me.Panel3)
        Me.NotaTabPage.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaTabPage.Location = New System.Drawing.Point(4, 25)
        Me.NotaTabPage.Name = "NotaTabPage"
        Me.NotaTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.NotaTabPage.Size = New System.Drawing.Size(780, 534)
        Me.NotaTabPage.TabIndex = 0
        Me.NotaTabPage.Text = "Nota"
        '
        'DanfeTextBox
        '
        Me.DanfeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DanfeTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DanfeTextBox.Location = New System.Drawing.Point(337, 181)
        Me.DanfeTextBox.MaxLength = 100
        Me.DanfeTextBox.Name = "DanfeTextBox"
        Me.DanfeTextBox.Size = New System.Drawing.Size(432, 22)
        Me.DanfeTextBox.TabIndex = 25
        Me.DanfeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(341, 159)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 22)
        Me.Label17.TabIndex = 898
        Me.Label17.Text = "Danfe"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(770, 2)
        Me.Label8.TabIndex = 896
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(6, 531)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(770, 2)
        Me.Label7.TabIndex = 895
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.VendaRadioButton)
        Me.Panel1.Controls.Add(Me.TransfenciaRadioButton)
        Me.Panel1.Controls.Add(Me.CompraRadioButton)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(306, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(285, 28)
        Me.Panel1.TabIndex = 1
        '
        'VendaRadioButton
        '
        Me.VendaRadioButton.Enabled = False
        Me.VendaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendaRadioButton.Location = New System.Drawing.Point(87, 1)
        Me.VendaRadioButton.Name = "VendaRadioButton"
        Me.VendaRadioButton.Size = New System.Drawing.Size(67, 18)
        Me.VendaRadioButton.TabIndex = 5
        Me.VendaRadioButton.Text = "Venda"
        Me.VendaRadioButton.UseVisualStyleBackColor = True
        '
        'TransfenciaRadioButton
        '
        Me.TransfenciaRadioButton.Enabled = False
        Me.TransfenciaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransfenciaRadioButton.Location = New System.Drawing.Point(163, 1)
        Me.TransfenciaRadioButton.Name = "TransfenciaRadioButton"
        Me.TransfenciaRadioButton.Size = New System.Drawing.Size(112, 18)
        Me.TransfenciaRadioButton.TabIndex = 4
        Me.TransfenciaRadioButton.Text = "Transferência"
        Me.TransfenciaRadioButton.UseVisualStyleBackColor = True
        '
        'CompraRadioButton
        '
        Me.CompraRadioButton.Enabled = False
        Me.CompraRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompraRadioButton.Location = New System.Drawing.Point(4, -1)
        Me.CompraRadioButton.Name = "CompraRadioButton"
        Me.CompraRadioButton.Size = New System.Drawing.Size(77, 23)
        Me.CompraRadioButton.TabIndex = 3
        Me.CompraRadioButton.Text = "Compra"
        Me.CompraRadioButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(4, 311)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(770, 2)
        Me.Label6.TabIndex = 893
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.SaidaContaRadioButton)
        Me.Panel2.Controls.Add(Me.EntradaRadioButton)
        Me.Panel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(597, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(170, 25)
        Me.Panel2.TabIndex = 2
        '
        'SaidaContaRadioButton
        '
        Me.SaidaContaRadioButton.Enabled = False
        Me.SaidaContaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaidaContaRadioButton.Location = New System.Drawing.Point(93, 0)
        Me.SaidaContaRadioButton.Name = "SaidaContaRadioButton"
        Me.SaidaContaRadioButton.Size = New System.Drawing.Size(65, 18)
        Me.SaidaContaRadioButton.TabIndex = 4
        Me.SaidaContaRadioButton.Text = "Saída"
        Me.SaidaContaRadioButton.UseVisualStyleBackColor = True
        '
        'EntradaRadioButton
        '
        Me.EntradaRadioButton.Enabled = False
        Me.EntradaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EntradaRadioButton.Location = New System.Drawing.Point(7, -2)
        Me.EntradaRadioButton.Name = "EntradaRadioButton"
        Me.EntradaRadioButton.Size = New System.Drawing.Size(75, 23)
        Me.EntradaRadioButton.TabIndex = 3
        Me.EntradaRadioButton.Text = "Entrada"
        Me.EntradaRadioButton.UseVisualStyleBackColor = True
        '
        'CfopTextBox
        '
        Me.CfopTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CfopTextBox.Enabled = False
        Me.CfopTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CfopTextBox.Location = New System.Drawing.Point(14, 181)
        Me.CfopTextBox.MaxLength = 4
        Me.CfopTextBox.Name = "CfopTextBox"
        Me.CfopTextBox.Size = New System.Drawing.Size(47, 22)
        Me.CfopTextBox.TabIndex = 20
        Me.CfopTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ModeloFreteTextBox
        '
        Me.ModeloFreteTextBox.Enabled = False
        Me.ModeloFreteTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModeloFreteTextBox.Location = New System.Drawing.Point(273, 135)
        Me.ModeloFreteTextBox.MaxLength = 3
        Me.ModeloFreteTextBox.Name = "ModeloFreteTextBox"
        Me.ModeloFreteTextBox.Size = New System.Drawing.Size(53, 22)
        Me.ModeloFreteTextBox.TabIndex = 16
        Me.ModeloFreteTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FreteNotaTextBox
        '
        Me.FreteNotaTextBox.Enabled = False
        Me.FreteNotaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FreteNotaTextBox.Location = New System.Drawing.Point(337, 135)
        Me.FreteNotaTextBox.Name = "FreteNotaTextBox"
        Me.FreteNotaTextBox.Size = New System.Drawing.Size(73, 22)
        Me.FreteNotaTextBox.TabIndex = 17
        Me.FreteNotaTextBox.Text = "0,00"
        Me.FreteNotaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrIPITextBox
        '
        Me.VlrIPITextBox.Enabled = False
        Me.VlrIPITextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrIPITextBox.Location = New System.Drawing.Point(192, 135)
        Me.VlrIPITextBox.Name = "VlrIPITextBox"
        Me.VlrIPITextBox.Size = New System.Drawing.Size(60, 22)
        Me.VlrIPITextBox.TabIndex = 15
        Me.VlrIPITextBox.Text = "0,00"
        Me.VlrIPITextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrOutrosTextBox
        '
        Me.VlrOutrosTextBox.Enabled = False
        Me.VlrOutrosTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrOutrosTextBox.Location = New System.Drawing.Point(111, 135)
        Me.VlrOutrosTextBox.Name = "VlrOutrosTextBox"
        Me.VlrOutrosTextBox.Size = New System.Drawing.Size(61, 22)
        Me.VlrOutrosTextBox.TabIndex = 14
        Me.VlrOutrosTextBox.Text = "0,00"
        Me.VlrOutrosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrLiquidoTextBox
        '
        Me.VlrLiquidoTextBox.Enabled = False
        Me.VlrLiquidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrLiquidoTextBox.Location = New System.Drawing.Point(317, 86)
        Me.VlrLiquidoTextBox.Name = "VlrLiquidoTextBox"
        Me.VlrLiquidoTextBox.Size = New System.Drawing.Size(103, 22)
        Me.VlrLiquidoTextBox.TabIndex = 9
        Me.VlrLiquidoTextBox.Text = "0,00"
        Me.VlrLiquidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrRepasseTextBox
        '
        Me.VlrRepasseTextBox.Enabled = False
        Me.VlrRepasseTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrRepasseTextBox.Location = New System.Drawing.Point(220, 88)
        Me.VlrRepasseTextBox.Name = "VlrRepasseTextBox"
        Me.VlrRepasseTextBox.Size = New System.Drawing.Size(66, 22)
        Me.VlrRepasseTextBox.TabIndex = 8
        Me.VlrRepasseTextBox.Text = "0,00"
        Me.VlrRepasseTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrBrutoTextBox
        '
        Me.VlrBrutoTextBox.Enabled = False
        Me.VlrBrutoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrBrutoTextBox.Location = New System.Drawing.Point(14, 86)
        Me.VlrBrutoTextBox.Name = "VlrBrutoTextBox"
        Me.VlrBrutoTextBox.Size = New System.Drawing.Size(103, 22)
        Me.VlrBrutoTextBox.TabIndex = 6
        Me.VlrBrutoTextBox.Text = "0,00"
        Me.VlrBrutoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrSubsTextBox
        '
        Me.VlrSubsTextBox.Enabled = False
        Me.VlrSubsTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrSubsTextBox.Location = New System.Drawing.Point(647, 85)
        Me.VlrSubsTextBox.Name = "VlrSubsTextBox"
        Me.VlrSubsTextBox.Size = New System.Drawing.Size(88, 22)
        Me.VlrSubsTextBox.TabIndex = 12
        Me.VlrSubsTextBox.Text = "0,00"
        Me.VlrSubsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescGeralTextBox
        '
        Me.DescGeralTextBox.Enabled = False
        Me.DescGeralTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescGeralTextBox.Location = New System.Drawing.Point(435, 86)
        Me.DescGeralTextBox.Name = "DescGeralTextBox"
        Me.DescGeralTextBox.Size = New System.Drawing.Size(88, 22)
        Me.DescGeralTextBox.TabIndex = 10
        Me.DescGeralTextBox.Text = "0,00"
        Me.DescGeralTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RetidoTextBox
        '
        Me.RetidoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RetidoTextBox.Enabled = False
        Me.RetidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RetidoTextBox.Location = New System.Drawing.Point(538, 85)
        Me.RetidoTextBox.Name = "RetidoTextBox"
        Me.RetidoTextBox.Size = New System.Drawing.Size(94, 22)
        Me.RetidoTextBox.TabIndex = 11
        Me.RetidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NotaTextBox
        '
        Me.NotaTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NotaTextBox.Enabled = False
        Me.NotaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaTextBox.Location = New System.Drawing.Point(233, 181)
        Me.NotaTextBox.MaxLength = 14
        Me.NotaTextBox.Name = "NotaTextBox"
        Me.NotaTextBox.Size = New System.Drawing.Size(92, 22)
        Me.NotaTextBox.TabIndex = 24
        Me.NotaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ModeloTextBox
        '
        Me.ModeloTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ModeloTextBox.Enabled = False
        Me.ModeloTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModeloTextBox.Location = New System.Drawing.Point(122, 181)
        Me.ModeloTextBox.MaxLength = 2
        Me.ModeloTextBox.Name = "ModeloTextBox"
        Me.ModeloTextBox.Size = New System.Drawing.Size(34, 22)
        Me.ModeloTextBox.TabIndex = 22
        Me.ModeloTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SerieTextBox
        '
        Me.SerieTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SerieTextBox.Enabled = False
        Me.SerieTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerieTextBox.Location = New System.Drawing.Point(70, 181)
        Me.SerieTextBox.MaxLength = 3
        Me.SerieTextBox.Name = "SerieTextBox"
        Me.SerieTextBox.Size = New System.Drawing.Size(48, 22)
        Me.SerieTextBox.TabIndex = 21
        Me.SerieTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'InscricaoTextBox
        '
        Me.InscricaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InscricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.InscricaoTextBox.Enabled = False
        Me.InscricaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InscricaoTextBox.Location = New System.Drawing.Point(620, 33)
        Me.InscricaoTextBox.MaxLength = 13
        Me.InscricaoTextBox.Name = "InscricaoTextBox"
        Me.InscricaoTextBox.Size = New System.Drawing.Size(149, 22)
        Me.InscricaoTextBox.TabIndex = 5
        Me.InscricaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TaxIdBox
        '
        Me.TaxIdBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TaxIdBox.Enabled = False
        Me.TaxIdBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaxIdBox.Location = New System.Drawing.Point(378, 34)
        Me.TaxIdBox.MaxLength = 16
        Me.TaxIdBox.Name = "CnpjTextBox"
        Me.TaxIdBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TaxIdBox.Size = New System.Drawing.Size(134, 22)
        Me.TaxIdBox.TabIndex = 4
        Me.TaxIdBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RelacionadoTextBox
        '
        Me.RelacionadoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RelacionadoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.RelacionadoTextBox.Enabled = False
        Me.RelacionadoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RelacionadoTextBox.Location = New System.Drawing.Point(12, 34)
        Me.RelacionadoTextBox.MaxLength = 50
        Me.RelacionadoTextBox.Name = "RelacionadoTextBox"
        Me.RelacionadoTextBox.Size = New System.Drawing.Size(288, 22)
        Me.RelacionadoTextBox.TabIndex = 3
        '
        'SubstituicaoTextBox
        '
        Me.SubstituicaoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SubstituicaoTextBox.Enabled = False
        Me.SubstituicaoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstituicaoTextBox.Location = New System.Drawing.Point(290, 284)
        Me.SubstituicaoTextBox.Name = "SubstituicaoTextBox"
        Me.SubstituicaoTextBox.Size = New System.Drawing.Size(112, 22)
        Me.SubstituicaoTextBox.TabIndex = 32
        Me.SubstituicaoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IPITextBox
        '
        Me.IPITextBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IPITextBox.Enabled = False
        Me.IPITextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IPITextBox.Location = New System.Drawing.Point(525, 257)
        Me.IPITextBox.Name = "IPITextBox"
        Me.IPITextBox.Size = New System.Drawing.Size(87, 22)
        Me.IPITextBox.TabIndex = 30
        Me.IPITextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IsentoTextBox
        '
        Me.IsentoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.IsentoTextBox.Enabled = False
        Me.IsentoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsentoTextBox.Location = New System.Drawing.Point(94, 284)
        Me.IsentoTextBox.Name = "IsentoTextBox"
        Me.IsentoTextBox.Size = New System.Drawing.Size(81, 22)
        Me.IsentoTextBox.TabIndex = 31
        Me.IsentoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PercTextBox
        '
        Me.PercTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PercTextBox.Enabled = False
        Me.PercTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercTextBox.Location = New System.Drawing.Point(290, 257)
        Me.PercTextBox.Name = "PercTextBox"
        Me.PercTextBox.Size = New System.Drawing.Size(112, 22)
        Me.PercTextBox.TabIndex = 29
        Me.PercTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OutrosTextBox
        '
        Me.OutrosTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutrosTextBox.Enabled = False
        Me.OutrosTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutrosTextBox.Location = New System.Drawing.Point(682, 257)
        Me.OutrosTextBox.Name = "OutrosTextBox"
        Me.OutrosTextBox.Size = New System.Drawing.Size(85, 22)
        Me.OutrosTextBox.TabIndex = 826
        Me.OutrosTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BaseTextBox
        '
        Me.BaseTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BaseTextBox.Enabled = False
        Me.BaseTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BaseTextBox.Location = New System.Drawing.Point(94, 257)
        Me.BaseTextBox.Name = "BaseTextBox"
        Me.BaseTextBox.Size = New System.Drawing.Size(107, 22)
        Me.BaseTextBox.TabIndex = 28
        Me.BaseTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RecebidoTextBox
        '
        Me.RecebidoTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RecebidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecebidoTextBox.Location = New System.Drawing.Point(380, 230)
        Me.RecebidoTextBox.Name = "RecebidoTextBox"
        Me.RecebidoTextBox.Size = New System.Drawing.Size(116, 22)
        Me.RecebidoTextBox.TabIndex = 27
        Me.RecebidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DscProdutoTextBox
        '
        Me.DscProdutoTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DscProdutoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DscProdutoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DscProdutoTextBox.Location = New System.Drawing.Point(10, 230)
        Me.DscProdutoTextBox.MaxLength = 50
        Me.DscProdutoTextBox.Name = "DscProdutoTextBox"
        Me.DscProdutoTextBox.Size = New System.Drawing.Size(359, 22)
        Me.DscProdutoTextBox.TabIndex = 26
        '
        'SubstituidoTextBox
        '
        Me.SubstituidoTextBox.Enabled = False
        Me.SubstituidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstituidoTextBox.Location = New System.Drawing.Point(14, 135)
        Me.SubstituidoTextBox.Name = "SubstituidoTextBox"
        Me.SubstituidoTextBox.Size = New System.Drawing.Size(79, 22)
        Me.SubstituidoTextBox.TabIndex = 13
        Me.SubstituidoTextBox.Text = "0,00"
        Me.SubstituidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VlrDescTextBox
        '
        Me.VlrDescTextBox.Enabled = False
        Me.VlrDescTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrDescTextBox.Location = New System.Drawing.Point(134, 88)
        Me.VlrDescTextBox.Name = "VlrDescTextBox"
        Me.VlrDescTextBox.Size = New System.Drawing.Size(68, 22)
        Me.VlrDescTextBox.TabIndex = 7
        Me.VlrDescTextBox.Text = "0,00"
        Me.VlrDescTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CfopLabel
        '
        Me.CfopLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CfopLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CfopLabel.Location = New System.Drawing.Point(15, 164)
        Me.CfopLabel.Name = "CfopLabel"
        Me.CfopLabel.Size = New System.Drawing.Size(46, 17)
        Me.CfopLabel.TabIndex = 890
        Me.CfopLabel.Text = "CFOP"
        '
        'F3PesquisaButton
        '
        Me.F3PesquisaButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3PesquisaButton.Image = CType(resources.GetObject("F3PesquisaButton.Image"), System.Drawing.Image)
        Me.F3PesquisaButton.Location = New System.Drawing.Point(213, 314)
        Me.F3PesquisaButton.Name = "F3PesquisaButton"
        Me.F3PesquisaButton.Size = New System.Drawing.Size(90, 25)
        Me.F3PesquisaButton.TabIndex = 34
        Me.F3PesquisaButton.Text = "F3"
        Me.F3PesquisaButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3PesquisaButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3PesquisaButton.UseVisualStyleBackColor = True
        '
        'F4InserirButton
        '
        Me.F4InserirButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4InserirButton.Image = CType(resources.GetObject("F4InserirButton.Image"), System.Drawing.Image)
        Me.F4InserirButton.Location = New System.Drawing.Point(308, 314)
        Me.F4InserirButton.Name = "F4InserirButton"
        Me.F4InserirButton.Size = New System.Drawing.Size(90, 25)
        Me.F4InserirButton.TabIndex = 35
        Me.F4InserirButton.Text = "F4"
        Me.F4InserirButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4InserirButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4InserirButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, -2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 884
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(775, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 530)
        Me.Label5.TabIndex = 886
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 551)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 883
        '
        'VlrProdLabel
        '
        Me.VlrProdLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VlrProdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrProdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrProdLabel.Location = New System.Drawing.Point(648, 230)
        Me.VlrProdLabel.Name = "VlrProdLabel"
        Me.VlrProdLabel.Size = New System.Drawing.Size(119, 23)
        Me.VlrProdLabel.TabIndex = 834
        Me.VlrProdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'QtdProdLabel
        '
        Me.QtdProdLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.QtdProdLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdProdLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdProdLabel.Location = New System.Drawing.Point(525, 230)
        Me.QtdProdLabel.Name = "QtdProdLabel"
        Me.QtdProdLabel.Size = New System.Drawing.Size(105, 23)
        Me.QtdProdLabel.TabIndex = 833
        Me.QtdProdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(517, 116)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(38, 16)
        Me.Label14.TabIndex = 882
        Me.Label14.Text = "Qtde"
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(575, 116)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 16)
        Me.Label13.TabIndex = 881
        Me.Label13.Text = "Itens"
        '
        'QtdeLabel
        '
        Me.QtdeLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.QtdeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.QtdeLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QtdeLabel.Location = New System.Drawing.Point(520, 135)
        Me.QtdeLabel.Name = "QtdeLabel"
        Me.QtdeLabel.Size = New System.Drawing.Size(52, 20)
        Me.QtdeLabel.TabIndex = 880
        Me.QtdeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ItensLabel
        '
        Me.ItensLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ItensLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ItensLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItensLabel.Location = New System.Drawing.Point(578, 135)
        Me.ItensLabel.Name = "ItensLabel"
        Me.ItensLabel.Size = New System.Drawing.Size(52, 20)
        Me.ItensLabel.TabIndex = 879
        Me.ItensLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VlrTotalLabel
        '
        Me.VlrTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrTotalLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VlrTotalLabel.ForeColor = System.Drawing.Color.Red
        Me.VlrTotalLabel.Location = New System.Drawing.Point(418, 135)
        Me.VlrTotalLabel.Name = "VlrTotalLabel"
        Me.VlrTotalLabel.Size = New System.Drawing.Size(94, 23)
        Me.VlrTotalLabel.TabIndex = 878
        Me.VlrTotalLabel.Text = "0,00"
        Me.VlrTotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.Location = New System.Drawing.Point(450, 116)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(39, 16)
        Me.Label66.TabIndex = 877
        Me.Label66.Text = "Total"
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label100.Location = New System.Drawing.Point(11, 116)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(79, 16)
        Me.Label100.TabIndex = 876
        Me.Label100.Text = "Substituido"
        '
        'Label102
        '
        Me.Label102.AutoSize = True
        Me.Label102.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label102.Location = New System.Drawing.Point(271, 116)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(55, 16)
        Me.Label102.TabIndex = 874
        Me.Label102.Text = "Modelo"
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label106.Location = New System.Drawing.Point(341, 116)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(41, 16)
        Me.Label106.TabIndex = 870
        Me.Label106.Text = "Frete"
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        Me.Label107.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label107.Location = New System.Drawing.Point(196, 116)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(25, 16)
        Me.Label107.TabIndex = 869
        Me.Label107.Text = "IPI"
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label110.Location = New System.Drawing.Point(112, 116)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(49, 16)
        Me.Label110.TabIndex = 868
        Me.Label110.Text = "Outros"
        '
        'Label119
        '
        Me.Label119.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label119.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label119.Location = New System.Drawing.Point(7, 61)
        Me.Label119.Name = "Label119"
        Me.Label119.Size = New System.Drawing.Size(770, 2)
        Me.Label119.TabIndex = 867
        '
        'Label115
        '
        Me.Label115.AutoSize = True
        Me.Label115.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label115.Location = New System.Drawing.Point(321, 69)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(56, 16)
        Me.Label115.TabIndex = 864
        Me.Label115.Text = "Líquido"
        '
        'Label116
        '
        Me.Label116.AutoSize = True
        Me.Label116.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label116.Location = New System.Drawing.Point(225, 70)
        Me.Label116.Name = "Label116"
        Me.Label116.Size = New System.Drawing.Size(61, 16)
        Me.Label116.TabIndex = 863
        Me.Label116.Text = "Repasse"
        '
        'Label118
        '
        Me.Label118.AutoSize = True
        Me.Label118.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label118.Location = New System.Drawing.Point(15, 70)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(42, 16)
        Me.Label118.TabIndex = 862
        Me.Label118.Text = "Bruto"
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label108.Location = New System.Drawing.Point(646, 66)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(86, 16)
        Me.Label108.TabIndex = 861
        Me.Label108.Text = "Substituição"
        '
        'Label114
        '
        Me.Label114.AutoSize = True
        Me.Label114.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label114.Location = New System.Drawing.Point(438, 66)
        Me.Label114.Name = "Label114"
        Me.Label114.Size = New System.Drawing.Size(81, 16)
        Me.Label114.TabIndex = 858
        Me.Label114.Text = "Desc. Geral"
        '
        'Label117
        '
        Me.Label117.AutoSize = True
        Me.Label117.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label117.Location = New System.Drawing.Point(136, 69)
        Me.Label117.Name = "Label117"
        Me.Label117.Size = New System.Drawing.Size(66, 16)
        Me.Label117.TabIndex = 857
        Me.Label117.Text = "Desconto"
        '
        'Label62
        '
        Me.Label62.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label62.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(119, 164)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(55, 22)
        Me.Label62.TabIndex = 856
        Me.Label62.Text = "Modelo"
        '
        'F12ConfirmaButton
        '
        Me.F12ConfirmaButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F12ConfirmaButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12ConfirmaButton.Image = CType(resources.GetObject("F12ConfirmaButton.Image"), System.Drawing.Image)
        Me.F12ConfirmaButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12ConfirmaButton.Location = New System.Drawing.Point(682, 315)
        Me.F12ConfirmaButton.Name = "F12ConfirmaButton"
        Me.F12ConfirmaButton.Size = New System.Drawing.Size(90, 25)
        Me.F12ConfirmaButton.TabIndex = 39
        Me.F12ConfirmaButton.Text = "F12"
        Me.F12ConfirmaButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12ConfirmaButton.UseVisualStyleBackColor = True
        '
        'ProdutoNotaDataGridView
        '
        Me.ProdutoNotaDataGridView.AllowUserToAddRows = False
        Me.ProdutoNotaDataGridView.AllowUserToDeleteRows = False
        Me.ProdutoNotaDataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoNotaDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ProdutoNotaDataGridView.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProdutoNotaDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ProdutoNotaDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProdutoNotaDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.ProdutoNotaDataGridView.Location = New System.Drawing.Point(12, 349)
        Me.ProdutoNotaDataGridView.Name = "ProdutoNotaDataGridView"
        Me.ProdutoNotaDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoNotaDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.ProdutoNotaDataGridView.Size = New System.Drawing.Size(760, 178)
        Me.ProdutoNotaDataGridView.StandardTab = True
        Me.ProdutoNotaDataGridView.TabIndex = 40
        '
        'EmissaoMaskedTextBox
        '
        Me.EmissaoMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EmissaoMaskedTextBox.Enabled = False
        Me.EmissaoMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmissaoMaskedTextBox.Location = New System.Drawing.Point(640, 135)
        Me.EmissaoMaskedTextBox.Mask = "00/00/00"
        Me.EmissaoMaskedTextBox.Name = "EmissaoMaskedTextBox"
        Me.EmissaoMaskedTextBox.Size = New System.Drawing.Size(61, 22)
        Me.EmissaoMaskedTextBox.TabIndex = 18
        Me.EmissaoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label63
        '
        Me.Label63.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label63.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(635, 116)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(44, 18)
        Me.Label63.TabIndex = 854
        Me.Label63.Text = "Emiss"
        '
        'DataMaskedTextBox
        '
        Me.DataMaskedTextBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DataMaskedTextBox.Enabled = False
        Me.DataMaskedTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(707, 135)
        Me.DataMaskedTextBox.Mask = "00/00/00"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(61, 22)
        Me.DataMaskedTextBox.TabIndex = 19
        Me.DataMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label64
        '
        Me.Label64.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label64.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(704, 116)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(37, 18)
        Me.Label64.TabIndex = 853
        Me.Label64.Text = "Data"
        '
        'F8AlteraButton
        '
        Me.F8AlteraButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F8AlteraButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8AlteraButton.Image = CType(resources.GetObject("F8AlteraButton.Image"), System.Drawing.Image)
        Me.F8AlteraButton.Location = New System.Drawing.Point(497, 314)
        Me.F8AlteraButton.Name = "F8AlteraButton"
        Me.F8AlteraButton.Size = New System.Drawing.Size(90, 25)
        Me.F8AlteraButton.TabIndex = 37
        Me.F8AlteraButton.Text = "F8"
        Me.F8AlteraButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8AlteraButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8AlteraButton.UseVisualStyleBackColor = True
        '
        'EstLabel
        '
        Me.EstLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EstLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EstLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstLabel.Location = New System.Drawing.Point(577, 284)
        Me.EstLabel.Name = "EstLabel"
        Me.EstLabel.Size = New System.Drawing.Size(80, 23)
        Me.EstLabel.TabIndex = 844
        Me.EstLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label68
        '
        Me.Label68.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label68.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.Location = New System.Drawing.Point(438, 291)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(139, 22)
        Me.Label68.TabIndex = 843
        Me.Label68.Text = "Estoque/Embalagem"
        '
        'Label69
        '
        Me.Label69.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label69.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.Location = New System.Drawing.Point(197, 291)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(87, 22)
        Me.Label69.TabIndex = 842
        Me.Label69.Text = "Substituição"
        '
        'Label70
        '
        Me.Label70.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label70.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.Location = New System.Drawing.Point(494, 260)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(25, 22)
        Me.Label70.TabIndex = 841
        Me.Label70.Text = "IPI"
        '
        'Label71
        '
        Me.Label71.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label71.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label71.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label71.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label71.Location = New System.Drawing.Point(10, 317)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(83, 23)
        Me.Label71.TabIndex = 840
        Me.Label71.Text = "Digitação"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label73
        '
        Me.Label73.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label73.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label73.Location = New System.Drawing.Point(11, 291)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(48, 22)
        Me.Label73.TabIndex = 839
        Me.Label73.Text = "Isento"
        '
        'PercLabel
        '
        Me.PercLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PercLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PercLabel.Location = New System.Drawing.Point(234, 260)
        Me.PercLabel.Name = "PercLabel"
        Me.PercLabel.Size = New System.Drawing.Size(50, 22)
        Me.PercLabel.TabIndex = 838
        Me.PercLabel.Text = "%"
        Me.PercLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label75
        '
        Me.Label75.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label75.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.Location = New System.Drawing.Point(625, 260)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(52, 22)
        Me.Label75.TabIndex = 837
        Me.Label75.Text = "Outros"
        '
        'Label76
        '
        Me.Label76.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label76.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label76.Location = New System.Drawing.Point(10, 261)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(81, 22)
        Me.Label76.TabIndex = 836
        Me.Label76.Text = "Base ICMS"
        '
        'Label77
        '
        Me.Label77.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label77.AutoSize = True
        Me.Label77.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label77.Location = New System.Drawing.Point(648, 211)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(41, 16)
        Me.Label77.TabIndex = 835
        Me.Label77.Text = "Valor"
        '
        'Label81
        '
        Me.Label81.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label81.AutoSize = True
        Me.Label81.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label81.Location = New System.Drawing.Point(377, 211)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(68, 16)
        Me.Label81.TabIndex = 832
        Me.Label81.Text = "Recebido"
        '
        'Label82
        '
        Me.Label82.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label82.AutoSize = True
        Me.Label82.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label82.Location = New System.Drawing.Point(7, 211)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(58, 16)
        Me.Label82.TabIndex = 831
        Me.Label82.Text = "Produto"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 344)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(770, 2)
        Me.Label1.TabIndex = 830
        '
        'Label85
        '
        Me.Label85.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label85.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label85.Location = New System.Drawing.Point(6, 209)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(770, 2)
        Me.Label85.TabIndex = 829
        '
        'Label88
        '
        Me.Label88.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label88.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label88.Location = New System.Drawing.Point(543, 69)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(87, 15)
        Me.Label88.TabIndex = 852
        Me.Label88.Text = "ICMS Retido"
        '
        'UFComboBox
        '
        Me.UFComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UFComboBox.Enabled = False
        Me.UFComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UFComboBox.FormattingEnabled = True
        Me.UFComboBox.Location = New System.Drawing.Point(175, 181)
        Me.UFComboBox.Name = "UFComboBox"
        Me.UFComboBox.Size = New System.Drawing.Size(47, 24)
        Me.UFComboBox.TabIndex = 23
        '
        'Label92
        '
        Me.Label92.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label92.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label92.Location = New System.Drawing.Point(233, 164)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(37, 22)
        Me.Label92.TabIndex = 851
        Me.Label92.Text = "Nota"
        '
        'Label93
        '
        Me.Label93.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label93.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label93.Location = New System.Drawing.Point(180, 165)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(25, 18)
        Me.Label93.TabIndex = 850
        Me.Label93.Text = "UF"
        '
        'Label94
        '
        Me.Label94.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label94.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label94.Location = New System.Drawing.Point(67, 165)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(42, 22)
        Me.Label94.TabIndex = 849
        Me.Label94.Text = "Serie"
        '
        'Label95
        '
        Me.Label95.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label95.AutoSize = True
        Me.Label95.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label95.Location = New System.Drawing.Point(522, 37)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(88, 16)
        Me.Label95.TabIndex = 848
        Me.Label95.Text = "Ins. Estadual"
        '
        'Label96
        '
        Me.Label96.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label96.AutoSize = True
        Me.Label96.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.Location = New System.Drawing.Point(305, 37)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(72, 16)
        Me.Label96.TabIndex = 847
        Me.Label96.Text = "CNPJ/CPF"
        '
        'F2AlternaButton
        '
        Me.F2AlternaButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F2AlternaButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2AlternaButton.Image = CType(resources.GetObject("F2AlternaButton.Image"), System.Drawing.Image)
        Me.F2AlternaButton.Location = New System.Drawing.Point(100, 314)
        Me.F2AlternaButton.Name = "F2AlternaButton"
        Me.F2AlternaButton.Size = New System.Drawing.Size(110, 26)
        Me.F2AlternaButton.TabIndex = 33
        Me.F2AlternaButton.Text = "F2 Alternativo"
        Me.F2AlternaButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F2AlternaButton.UseVisualStyleBackColor = True
        '
        'F7DadosButton
        '
        Me.F7DadosButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F7DadosButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7DadosButton.Location = New System.Drawing.Point(401, 314)
        Me.F7DadosButton.Name = "F7DadosButton"
        Me.F7DadosButton.Size = New System.Drawing.Size(90, 25)
        Me.F7DadosButton.TabIndex = 36
        Me.F7DadosButton.Text = "F7 Dados"
        Me.F7DadosButton.UseVisualStyleBackColor = True
        '
        'F9SairButton
        '
        Me.F9SairButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9SairButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9SairButton.Image = CType(resources.GetObject("F9SairButton.Image"), System.Drawing.Image)
        Me.F9SairButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9SairButton.Location = New System.Drawing.Point(589, 315)
        Me.F9SairButton.Name = "F9SairButton"
        Me.F9SairButton.Size = New System.Drawing.Size(90, 25)
        Me.F9SairButton.TabIndex = 38
        Me.F9SairButton.Text = "F9"
        Me.F9SairButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9SairButton.UseVisualStyleBackColor = True
        '
        'Label98
        '
        Me.Label98.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label98.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label98.Location = New System.Drawing.Point(663, 284)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(10, 22)
        Me.Label98.TabIndex = 846
        Me.Label98.Text = "/"
        '
        'EmbLabel
        '
        Me.EmbLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EmbLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EmbLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbLabel.Location = New System.Drawing.Point(679, 284)
        Me.EmbLabel.Name = "EmbLabel"
        Me.EmbLabel.Size = New System.Drawing.Size(88, 23)
        Me.EmbLabel.TabIndex = 845
        Me.EmbLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 530)
        Me.Label4.TabIndex = 885
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.LojaRadioButton)
        Me.Panel3.Controls.Add(Me.FabricanteRadioButton)
        Me.Panel3.Controls.Add(Me.ClienteRadioButton)
        Me.Panel3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(14, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(286, 27)
        Me.Panel3.TabIndex = 0
        '
        'LojaRadioButton
        '
        Me.LojaRadioButton.Enabled = False
        Me.LojaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LojaRadioButton.Location = New System.Drawing.Point(197, -2)
        Me.LojaRadioButton.Name = "LojaRadioButton"
        Me.LojaRadioButton.Size = New System.Drawing.Size(57, 25)
        Me.LojaRadioButton.TabIndex = 6
        Me.LojaRadioButton.Text = "&Loja"
        Me.LojaRadioButton.UseVisualStyleBackColor = True
        '
        'FabricanteRadioButton
        '
        Me.FabricanteRadioButton.Enabled = False
        Me.FabricanteRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FabricanteRadioButton.Location = New System.Drawing.Point(91, 1)
        Me.FabricanteRadioButton.Name = "FabricanteRadioButton"
        Me.FabricanteRadioButton.Size = New System.Drawing.Size(94, 17)
        Me.FabricanteRadioButton.TabIndex = 4
        Me.FabricanteRadioButton.Text = "&Fabricante"
        Me.FabricanteRadioButton.UseVisualStyleBackColor = True
        '
        'ClienteRadioButton
        '
        Me.ClienteRadioButton.Enabled = False
        Me.ClienteRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteRadioButton.Location = New System.Drawing.Point(9, 1)
        Me.ClienteRadioButton.Name = "ClienteRadioButton"
        Me.ClienteRadioButton.Size = New System.Drawing.Size(71, 17)
        Me.ClienteRadioButton.TabIndex = 3
        Me.ClienteRadioButton.Text = "&Cliente"
        Me.ClienteRadioButton.UseVisualStyleBackColor = True
        '
        'NotaTabControl
        '
        Me.NotaTabControl.Controls.Add(Me.NotaTabPage)
        Me.NotaTabControl.Controls.Add(Me.TransTabPage)
        Me.NotaTabControl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotaTabControl.Location = New System.Drawing.Point(-1, 2)
        Me.NotaTabControl.Name = "NotaTabControl"
        Me.NotaTabControl.SelectedIndex = 0
        Me.NotaTabControl.Size = New System.Drawing.Size(788, 563)
        Me.NotaTabControl.TabIndex = 1
        '
        'Label101
        '
        Label101.BackColor = System.Drawing.Color.Transparent
        Label101.CausesValidation = False
        Label101.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label101.Location = New System.Drawing.Point(744, 85)
        Label101.Name = "Label101"
        Label101.Size = New System.Drawing.Size(11, 21)
        Label101.TabIndex = 875
        Label101.Text = "+"
        Label101.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label101.UseMnemonic = False
        '
        'Label113
        '
        Label113.BackColor = System.Drawing.Color.Transparent
        Label113.CausesValidation = False
        Label113.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label113.Location = New System.Drawing.Point(119, 87)
        Label113.Name = "Label113"
        Label113.Size = New System.Drawing.Size(9, 21)
        Label113.TabIndex = 859
        Label113.Text = "-"
        Label113.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label113.UseMnemonic = False
        '
        'Label112
        '
        Label112.BackColor = System.Drawing.Color.Transparent
        Label112.CausesValidation = False
        Label112.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label112.Location = New System.Drawing.Point(402, 86)
        Label112.Name = "Label112"
        Label112.Size = New System.Drawing.Size(11, 21)
        Label112.TabIndex = 860
        Label112.Text = "-"
        Label112.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label112.UseMnemonic = False
        '
        'Label111
        '
        Label111.BackColor = System.Drawing.Color.Transparent
        Label111.CausesValidation = False
        Label111.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label111.Location = New System.Drawing.Point(294, 89)
        Label111.Name = "Label111"
        Label111.Size = New System.Drawing.Size(12, 21)
        Label111.TabIndex = 866
        Label111.Text = "="
        Label111.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label111.UseMnemonic = False
        '
        'Label109
        '
        Label109.BackColor = System.Drawing.Color.Transparent
        Label109.CausesValidation = False
        Label109.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label109.Location = New System.Drawing.Point(210, 86)
        Label109.Name = "Label109"
        Label109.Size = New System.Drawing.Size(11, 21)
        Label109.TabIndex = 865
        Label109.Text = "-"
        Label109.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label109.UseMnemonic = False
        '
        'Label105
        '
        Label105.BackColor = System.Drawing.Color.Transparent
        Label105.CausesValidation = False
        Label105.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label105.Location = New System.Drawing.Point(97, 138)
        Label105.Name = "Label105"
        Label105.Size = New System.Drawing.Size(11, 21)
        Label105.TabIndex = 871
        Label105.Text = "+"
        Label105.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label105.UseMnemonic = False
        '
        'Label104
        '
        Label104.BackColor = System.Drawing.Color.Transparent
        Label104.CausesValidation = False
        Label104.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label104.Location = New System.Drawing.Point(177, 137)
        Label104.Name = "Label104"
        Label104.Size = New System.Drawing.Size(10, 21)
        Label104.TabIndex = 872
        Label104.Text = "+"
        Label104.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label104.UseMnemonic = False
        '
        'Label103
        '
        Label103.BackColor = System.Drawing.Color.Transparent
        Label103.CausesValidation = False
        Label103.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label103.Location = New System.Drawing.Point(257, 137)
        Label103.Name = "Label103"
        Label103.Size = New System.Drawing.Size(13, 21)
        Label103.TabIndex = 873
        Label103.Text = "+"
        Label103.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label103.UseMnemonic = False
        '
        'FormSped001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.NotaTabControl)
        Me.Controls.Add(Me.Label84)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FormSped001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manutenção de Nota"
        Me.TransTabPage.ResumeLayout(False)
        Me.TransTabPage.PerformLayout()
        Me.NotaTabPage.ResumeLayout(False)
        Me.NotaTabPage.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.ProdutoNotaDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.NotaTabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
