''' <summary>
''' The receiving screen's layout: the note (header, item entry, grid), the financial tab with its
''' installments, the issuer/recipient and the transport tabs, each control the code uses, plainly placed.
''' </summary>
Partial Public Class FormRecPen

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RecTabControl = New System.Windows.Forms.TabControl()
        Me.DadosTimer = New System.Windows.Forms.Timer(Me.components)
        Me.NotaTabPage = New System.Windows.Forms.TabPage()
        Me.FinanceiroTabPage = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.DestEmitTabPage = New System.Windows.Forms.TabPage()
        Me.TransTabPage = New System.Windows.Forms.TabPage()
        Me.FabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjTextBox = New System.Windows.Forms.TextBox()
        Me.InscricaoTextBox = New System.Windows.Forms.TextBox()
        Me.CfopTextBox = New System.Windows.Forms.TextBox()
        Me.ChaveTextBox = New System.Windows.Forms.TextBox()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.EmissaoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.NotaTextBox = New System.Windows.Forms.TextBox()
        Me.SerieTextBox = New System.Windows.Forms.TextBox()
        Me.ModeloTextBox = New System.Windows.Forms.TextBox()
        Me.UFComboBox = New System.Windows.Forms.ComboBox()
        Me.VencimentoCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.RecebidoTextBox = New System.Windows.Forms.TextBox()
        Me.BaseTextBox = New System.Windows.Forms.TextBox()
        Me.PercTextBox = New System.Windows.Forms.TextBox()
        Me.IpiTextBox = New System.Windows.Forms.TextBox()
        Me.OutrosTextBox = New System.Windows.Forms.TextBox()
        Me.IsentoTextBox = New System.Windows.Forms.TextBox()
        Me.SubstituicaoTextBox = New System.Windows.Forms.TextBox()
        Me.FabricanteLabel = New System.Windows.Forms.Label()
        Me.PedLabel = New System.Windows.Forms.Label()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.EmbalagemLabel = New System.Windows.Forms.Label()
        Me.EstoqueLabel = New System.Windows.Forms.Label()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.TotalLabel = New System.Windows.Forms.Label()
        Me.PercLabel = New System.Windows.Forms.Label()
        Me.LiquidoLabel = New System.Windows.Forms.Label()
        Me.DigitadoLabel = New System.Windows.Forms.Label()
        Me.DifLabel = New System.Windows.Forms.Label()
        Me.QuantidadeLabel = New System.Windows.Forms.Label()
        Me.ItensLabel = New System.Windows.Forms.Label()
        Me.ProdutosDataGridView = New System.Windows.Forms.DataGridView()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.FabTextBox = New System.Windows.Forms.TextBox()
        Me.BrutoTextBox = New System.Windows.Forms.TextBox()
        Me.DescProTextBox = New System.Windows.Forms.TextBox()
        Me.RepasseTextBox = New System.Windows.Forms.TextBox()
        Me.LiquidoTextBox = New System.Windows.Forms.TextBox()
        Me.DescGeralTextBox = New System.Windows.Forms.TextBox()
        Me.SubsTextBox = New System.Windows.Forms.TextBox()
        Me.SubstituidoTextBox = New System.Windows.Forms.TextBox()
        Me.OutTextBox = New System.Windows.Forms.TextBox()
        Me.ImpTextBox = New System.Windows.Forms.TextBox()
        Me.FreteNotaTextBox = New System.Windows.Forms.TextBox()
        Me.RetidoTextBox = New System.Windows.Forms.TextBox()
        Me.FreteCustoTextBox = New System.Windows.Forms.TextBox()
        Me.SubsCustoTextBox = New System.Windows.Forms.TextBox()
        Me.FCPTextBox = New System.Windows.Forms.TextBox()
        Me.PeLabel = New System.Windows.Forms.Label()
        Me.TNotaLabel = New System.Windows.Forms.Label()
        Me.DupTabControl = New System.Windows.Forms.TabControl()
        Me.F6FinButton = New System.Windows.Forms.Button()
        Me.F9FinButton = New System.Windows.Forms.Button()
        Me.TituloTextBox = New System.Windows.Forms.TextBox()
        Me.DuplicataTextBox = New System.Windows.Forms.TextBox()
        Me.ValorTextBox = New System.Windows.Forms.TextBox()
        Me.DescontoTextBox = New System.Windows.Forms.TextBox()
        Me.VenMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.EmissaoTMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.BancoTextBox = New System.Windows.Forms.TextBox()
        Me.CpfcnpjTextBox = New System.Windows.Forms.TextBox()
        Me.BancarioTextBox = New System.Windows.Forms.TextBox()
        Me.ObservacaoTextBox = New System.Windows.Forms.TextBox()
        Me.DtotalLabel = New System.Windows.Forms.Label()
        Me.NomeEmitTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjEmitTextBox = New System.Windows.Forms.TextBox()
        Me.IeEmitTextBox = New System.Windows.Forms.TextBox()
        Me.EndEmitTextBox = New System.Windows.Forms.TextBox()
        Me.NroEmitTextBox = New System.Windows.Forms.TextBox()
        Me.BairroEmitTextBox = New System.Windows.Forms.TextBox()
        Me.MunicEmitTextBox = New System.Windows.Forms.TextBox()
        Me.UFEmitTextBox = New System.Windows.Forms.TextBox()
        Me.CepEmitTextBox = New System.Windows.Forms.TextBox()
        Me.PaisEmitTextBox = New System.Windows.Forms.TextBox()
        Me.TelEmitTextBox = New System.Windows.Forms.TextBox()
        Me.NomeDestTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjDestTextBox = New System.Windows.Forms.TextBox()
        Me.IeDestTextBox = New System.Windows.Forms.TextBox()
        Me.EndDestTextBox = New System.Windows.Forms.TextBox()
        Me.NroDestTextBox = New System.Windows.Forms.TextBox()
        Me.BairroDestTextBox = New System.Windows.Forms.TextBox()
        Me.MunicDestTextBox = New System.Windows.Forms.TextBox()
        Me.UFDestTextBox = New System.Windows.Forms.TextBox()
        Me.CepDestTextBox = New System.Windows.Forms.TextBox()
        Me.PaisDestTextBox = New System.Windows.Forms.TextBox()
        Me.TelDestTextBox = New System.Windows.Forms.TextBox()
        Me.F6DestButton = New System.Windows.Forms.Button()
        Me.ModNotaTextBox = New System.Windows.Forms.TextBox()
        Me.RazaoTransTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjCpfTransTextBox = New System.Windows.Forms.TextBox()
        Me.InscricaoTransTextBox = New System.Windows.Forms.TextBox()
        Me.EndTransTextBox = New System.Windows.Forms.TextBox()
        Me.MunTransTextBox = New System.Windows.Forms.TextBox()
        Me.UfEndComboBox = New System.Windows.Forms.ComboBox()
        Me.ModTransTextBox = New System.Windows.Forms.TextBox()
        Me.FreteTransTextBox = New System.Windows.Forms.TextBox()
        Me.PlacaTextBox = New System.Windows.Forms.TextBox()
        Me.UfVeiculoComboBox = New System.Windows.Forms.ComboBox()
        Me.QtdeTextBox = New System.Windows.Forms.TextBox()
        Me.EspecieTextBox = New System.Windows.Forms.TextBox()
        Me.MarcaTextBox = New System.Windows.Forms.TextBox()
        Me.NumeroTextBox = New System.Windows.Forms.TextBox()
        Me.PesoBrutoTextBox = New System.Windows.Forms.TextBox()
        Me.PesoLiquidoTextBox = New System.Windows.Forms.TextBox()
        Me.DadosTextBox = New System.Windows.Forms.TextBox()
        Me.F6TransButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Dim NotaTabPageCaptions As New List(Of System.Windows.Forms.Control)
        Me.NotaTabPage.Name = "NotaTabPage"
        Me.NotaTabPage.Text = "Nota"
        Me.NotaTabPage.AutoScroll = True
        Me.FabricanteTextBox.SetBounds(8, 24, 230, 20)
        Me.FabricanteTextBox.Name = "FabricanteTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Fornecedor", .AutoSize = True, .Location = New System.Drawing.Point(8, 8)})
        Me.CnpjTextBox.SetBounds(250, 24, 230, 20)
        Me.CnpjTextBox.Name = "CnpjTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "CNPJ", .AutoSize = True, .Location = New System.Drawing.Point(250, 8)})
        Me.InscricaoTextBox.SetBounds(492, 24, 230, 20)
        Me.InscricaoTextBox.Name = "InscricaoTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Inscrição", .AutoSize = True, .Location = New System.Drawing.Point(492, 8)})
        Me.CfopTextBox.SetBounds(734, 24, 230, 20)
        Me.CfopTextBox.Name = "CfopTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "CFOP", .AutoSize = True, .Location = New System.Drawing.Point(734, 8)})
        Me.ChaveTextBox.SetBounds(8, 68, 230, 20)
        Me.ChaveTextBox.Name = "ChaveTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Chave", .AutoSize = True, .Location = New System.Drawing.Point(8, 52)})
        Me.DataMaskedTextBox.SetBounds(250, 68, 230, 20)
        Me.DataMaskedTextBox.Mask = "00/00/00"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Entrada", .AutoSize = True, .Location = New System.Drawing.Point(250, 52)})
        Me.EmissaoMaskedTextBox.SetBounds(492, 68, 230, 20)
        Me.EmissaoMaskedTextBox.Mask = "00/00/00"
        Me.EmissaoMaskedTextBox.Name = "EmissaoMaskedTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Emissão", .AutoSize = True, .Location = New System.Drawing.Point(492, 52)})
        Me.NotaTextBox.SetBounds(734, 68, 230, 20)
        Me.NotaTextBox.Name = "NotaTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Nota", .AutoSize = True, .Location = New System.Drawing.Point(734, 52)})
        Me.SerieTextBox.SetBounds(8, 112, 230, 20)
        Me.SerieTextBox.Name = "SerieTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Série", .AutoSize = True, .Location = New System.Drawing.Point(8, 96)})
        Me.ModeloTextBox.SetBounds(250, 112, 230, 20)
        Me.ModeloTextBox.Name = "ModeloTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Modelo", .AutoSize = True, .Location = New System.Drawing.Point(250, 96)})
        Me.UFComboBox.SetBounds(492, 112, 230, 20)
        Me.UFComboBox.Name = "UFComboBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "UF", .AutoSize = True, .Location = New System.Drawing.Point(492, 96)})
        Me.VencimentoCheckBox.SetBounds(734, 114, 230, 20)
        Me.VencimentoCheckBox.Text = "Lote/Vencimento"
        Me.VencimentoCheckBox.Name = "VencimentoCheckBox"
        Me.ProdutoTextBox.SetBounds(8, 156, 230, 20)
        Me.ProdutoTextBox.Name = "ProdutoTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Produto", .AutoSize = True, .Location = New System.Drawing.Point(8, 140)})
        Me.RecebidoTextBox.SetBounds(250, 156, 230, 20)
        Me.RecebidoTextBox.Name = "RecebidoTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Recebido", .AutoSize = True, .Location = New System.Drawing.Point(250, 140)})
        Me.BaseTextBox.SetBounds(492, 156, 230, 20)
        Me.BaseTextBox.Name = "BaseTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Base", .AutoSize = True, .Location = New System.Drawing.Point(492, 140)})
        Me.PercTextBox.SetBounds(734, 156, 230, 20)
        Me.PercTextBox.Name = "PercTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "ICMS %", .AutoSize = True, .Location = New System.Drawing.Point(734, 140)})
        Me.IpiTextBox.SetBounds(8, 200, 230, 20)
        Me.IpiTextBox.Name = "IpiTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "IPI", .AutoSize = True, .Location = New System.Drawing.Point(8, 184)})
        Me.OutrosTextBox.SetBounds(250, 200, 230, 20)
        Me.OutrosTextBox.Name = "OutrosTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Outros", .AutoSize = True, .Location = New System.Drawing.Point(250, 184)})
        Me.IsentoTextBox.SetBounds(492, 200, 230, 20)
        Me.IsentoTextBox.Name = "IsentoTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Isento", .AutoSize = True, .Location = New System.Drawing.Point(492, 184)})
        Me.SubstituicaoTextBox.SetBounds(734, 200, 230, 20)
        Me.SubstituicaoTextBox.Name = "SubstituicaoTextBox"
        NotaTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Substituição", .AutoSize = True, .Location = New System.Drawing.Point(734, 184)})
        Me.FabricanteLabel.SetBounds(8, 246, 230, 18)
        Me.FabricanteLabel.Name = "FabricanteLabel"
        Me.PedLabel.SetBounds(250, 246, 230, 18)
        Me.PedLabel.Name = "PedLabel"
        Me.ProdutoLabel.SetBounds(492, 246, 230, 18)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.EmbalagemLabel.SetBounds(734, 246, 230, 18)
        Me.EmbalagemLabel.Name = "EmbalagemLabel"
        Me.EstoqueLabel.SetBounds(8, 290, 230, 18)
        Me.EstoqueLabel.Name = "EstoqueLabel"
        Me.ValorLabel.SetBounds(250, 290, 230, 18)
        Me.ValorLabel.Name = "ValorLabel"
        Me.TotalLabel.SetBounds(492, 290, 230, 18)
        Me.TotalLabel.Name = "TotalLabel"
        Me.PercLabel.SetBounds(734, 290, 230, 18)
        Me.PercLabel.Name = "PercLabel"
        Me.LiquidoLabel.SetBounds(8, 334, 230, 18)
        Me.LiquidoLabel.Name = "LiquidoLabel"
        Me.DigitadoLabel.SetBounds(250, 334, 230, 18)
        Me.DigitadoLabel.Name = "DigitadoLabel"
        Me.DifLabel.SetBounds(492, 334, 230, 18)
        Me.DifLabel.Name = "DifLabel"
        Me.QuantidadeLabel.SetBounds(734, 334, 230, 18)
        Me.QuantidadeLabel.Name = "QuantidadeLabel"
        Me.ItensLabel.SetBounds(8, 378, 230, 18)
        Me.ItensLabel.Name = "ItensLabel"
        Me.ProdutosDataGridView.SetBounds(8, 404, 960, 260)
        Me.ProdutosDataGridView.Name = "ProdutosDataGridView"
        Me.ProdutosDataGridView.AllowUserToAddRows = False
        Me.ProdutosDataGridView.AllowUserToDeleteRows = False
        Me.F3Button.SetBounds(8, 682, 120, 26)
        Me.F3Button.Text = "F3 - Produtos"
        Me.F3Button.Name = "F3Button"
        Me.F8Button.SetBounds(250, 682, 120, 26)
        Me.F8Button.Text = "F8 - Valores"
        Me.F8Button.Name = "F8Button"
        Me.F9Button.SetBounds(492, 682, 120, 26)
        Me.F9Button.Text = "F9 - Sair"
        Me.F9Button.Name = "F9Button"
        Me.F12Button.SetBounds(734, 682, 120, 26)
        Me.F12Button.Text = "F12 - Gravar"
        Me.F12Button.Name = "F12Button"
        Me.NotaTabPage.Controls.AddRange(NotaTabPageCaptions.ToArray())
        Me.NotaTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.FabricanteTextBox, Me.CnpjTextBox, Me.InscricaoTextBox, Me.CfopTextBox, Me.ChaveTextBox, Me.DataMaskedTextBox, Me.EmissaoMaskedTextBox, Me.NotaTextBox, Me.SerieTextBox, Me.ModeloTextBox, Me.UFComboBox, Me.VencimentoCheckBox, Me.ProdutoTextBox, Me.RecebidoTextBox, Me.BaseTextBox, Me.PercTextBox, Me.IpiTextBox, Me.OutrosTextBox, Me.IsentoTextBox, Me.SubstituicaoTextBox, Me.FabricanteLabel, Me.PedLabel, Me.ProdutoLabel, Me.EmbalagemLabel, Me.EstoqueLabel, Me.ValorLabel, Me.TotalLabel, Me.PercLabel, Me.LiquidoLabel, Me.DigitadoLabel, Me.DifLabel, Me.QuantidadeLabel, Me.ItensLabel, Me.ProdutosDataGridView, Me.F3Button, Me.F8Button, Me.F9Button, Me.F12Button})
        Dim FinanceiroTabPageCaptions As New List(Of System.Windows.Forms.Control)
        Me.FinanceiroTabPage.Name = "FinanceiroTabPage"
        Me.FinanceiroTabPage.Text = "Financeiro"
        Me.FinanceiroTabPage.AutoScroll = True
        Me.FabTextBox.SetBounds(8, 24, 230, 20)
        Me.FabTextBox.Name = "FabTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Fornecedor", .AutoSize = True, .Location = New System.Drawing.Point(8, 8)})
        Me.BrutoTextBox.SetBounds(250, 24, 230, 20)
        Me.BrutoTextBox.Name = "BrutoTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Bruto", .AutoSize = True, .Location = New System.Drawing.Point(250, 8)})
        Me.DescProTextBox.SetBounds(492, 24, 230, 20)
        Me.DescProTextBox.Name = "DescProTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Desc. Produtos", .AutoSize = True, .Location = New System.Drawing.Point(492, 8)})
        Me.RepasseTextBox.SetBounds(734, 24, 230, 20)
        Me.RepasseTextBox.Name = "RepasseTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Repasse", .AutoSize = True, .Location = New System.Drawing.Point(734, 8)})
        Me.LiquidoTextBox.SetBounds(8, 68, 230, 20)
        Me.LiquidoTextBox.Name = "LiquidoTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Líquido", .AutoSize = True, .Location = New System.Drawing.Point(8, 52)})
        Me.DescGeralTextBox.SetBounds(250, 68, 230, 20)
        Me.DescGeralTextBox.Name = "DescGeralTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Desc. Geral", .AutoSize = True, .Location = New System.Drawing.Point(250, 52)})
        Me.SubsTextBox.SetBounds(492, 68, 230, 20)
        Me.SubsTextBox.Name = "SubsTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Substituição", .AutoSize = True, .Location = New System.Drawing.Point(492, 52)})
        Me.SubstituidoTextBox.SetBounds(734, 68, 230, 20)
        Me.SubstituidoTextBox.Name = "SubstituidoTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Substituído", .AutoSize = True, .Location = New System.Drawing.Point(734, 52)})
        Me.OutTextBox.SetBounds(8, 112, 230, 20)
        Me.OutTextBox.Name = "OutTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Outros", .AutoSize = True, .Location = New System.Drawing.Point(8, 96)})
        Me.ImpTextBox.SetBounds(250, 112, 230, 20)
        Me.ImpTextBox.Name = "ImpTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "IPI", .AutoSize = True, .Location = New System.Drawing.Point(250, 96)})
        Me.FreteNotaTextBox.SetBounds(492, 112, 230, 20)
        Me.FreteNotaTextBox.Name = "FreteNotaTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Frete", .AutoSize = True, .Location = New System.Drawing.Point(492, 96)})
        Me.RetidoTextBox.SetBounds(734, 112, 230, 20)
        Me.RetidoTextBox.Name = "RetidoTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Base Retido", .AutoSize = True, .Location = New System.Drawing.Point(734, 96)})
        Me.FreteCustoTextBox.SetBounds(8, 156, 230, 20)
        Me.FreteCustoTextBox.Name = "FreteCustoTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Frete Custo", .AutoSize = True, .Location = New System.Drawing.Point(8, 140)})
        Me.SubsCustoTextBox.SetBounds(250, 156, 230, 20)
        Me.SubsCustoTextBox.Name = "SubsCustoTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Subs. Custo", .AutoSize = True, .Location = New System.Drawing.Point(250, 140)})
        Me.FCPTextBox.SetBounds(492, 156, 230, 20)
        Me.FCPTextBox.Name = "FCPTextBox"
        FinanceiroTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "FCP", .AutoSize = True, .Location = New System.Drawing.Point(492, 140)})
        Me.PeLabel.SetBounds(734, 158, 230, 18)
        Me.PeLabel.Name = "PeLabel"
        Me.TNotaLabel.SetBounds(8, 202, 230, 18)
        Me.TNotaLabel.Name = "TNotaLabel"
        Me.DupTabControl.SetBounds(8, 228, 960, 220)
        Me.DupTabControl.Name = "DupTabControl"
        Me.DupTabControl.Controls.Add(Me.TabPage3)
        Me.F6FinButton.SetBounds(8, 506, 120, 26)
        Me.F6FinButton.Text = "F6 - Nota"
        Me.F6FinButton.Name = "F6FinButton"
        Me.F9FinButton.SetBounds(250, 506, 120, 26)
        Me.F9FinButton.Text = "F9 - Duplicata"
        Me.F9FinButton.Name = "F9FinButton"
        Me.FinanceiroTabPage.Controls.AddRange(FinanceiroTabPageCaptions.ToArray())
        Me.FinanceiroTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.FabTextBox, Me.BrutoTextBox, Me.DescProTextBox, Me.RepasseTextBox, Me.LiquidoTextBox, Me.DescGeralTextBox, Me.SubsTextBox, Me.SubstituidoTextBox, Me.OutTextBox, Me.ImpTextBox, Me.FreteNotaTextBox, Me.RetidoTextBox, Me.FreteCustoTextBox, Me.SubsCustoTextBox, Me.FCPTextBox, Me.PeLabel, Me.TNotaLabel, Me.DupTabControl, Me.F6FinButton, Me.F9FinButton})
        Dim TabPage3Captions As New List(Of System.Windows.Forms.Control)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "1"
        Me.TituloTextBox.SetBounds(8, 24, 230, 20)
        Me.TituloTextBox.Name = "TituloTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Título", .AutoSize = True, .Location = New System.Drawing.Point(8, 8)})
        Me.DuplicataTextBox.SetBounds(250, 24, 230, 20)
        Me.DuplicataTextBox.Name = "DuplicataTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Parcela", .AutoSize = True, .Location = New System.Drawing.Point(250, 8)})
        Me.ValorTextBox.SetBounds(492, 24, 230, 20)
        Me.ValorTextBox.Name = "ValorTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Valor", .AutoSize = True, .Location = New System.Drawing.Point(492, 8)})
        Me.DescontoTextBox.SetBounds(734, 24, 230, 20)
        Me.DescontoTextBox.Name = "DescontoTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Desconto", .AutoSize = True, .Location = New System.Drawing.Point(734, 8)})
        Me.VenMaskedTextBox.SetBounds(8, 68, 230, 20)
        Me.VenMaskedTextBox.Mask = "00/00/00"
        Me.VenMaskedTextBox.Name = "VenMaskedTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Vencimento", .AutoSize = True, .Location = New System.Drawing.Point(8, 52)})
        Me.EmissaoTMaskedTextBox.SetBounds(250, 68, 230, 20)
        Me.EmissaoTMaskedTextBox.Mask = "00/00/00"
        Me.EmissaoTMaskedTextBox.Name = "EmissaoTMaskedTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Emissão", .AutoSize = True, .Location = New System.Drawing.Point(250, 52)})
        Me.BancoTextBox.SetBounds(492, 68, 230, 20)
        Me.BancoTextBox.Name = "BancoTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Banco", .AutoSize = True, .Location = New System.Drawing.Point(492, 52)})
        Me.CpfcnpjTextBox.SetBounds(734, 68, 230, 20)
        Me.CpfcnpjTextBox.Name = "CpfcnpjTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "CPF/CNPJ", .AutoSize = True, .Location = New System.Drawing.Point(734, 52)})
        Me.BancarioTextBox.SetBounds(8, 112, 230, 20)
        Me.BancarioTextBox.Name = "BancarioTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Nº Bancário", .AutoSize = True, .Location = New System.Drawing.Point(8, 96)})
        Me.ObservacaoTextBox.SetBounds(250, 112, 230, 20)
        Me.ObservacaoTextBox.Name = "ObservacaoTextBox"
        TabPage3Captions.Add(New System.Windows.Forms.Label() With {.Text = "Observação", .AutoSize = True, .Location = New System.Drawing.Point(250, 96)})
        Me.DtotalLabel.SetBounds(492, 114, 230, 18)
        Me.DtotalLabel.Name = "DtotalLabel"
        Me.TabPage3.Controls.AddRange(TabPage3Captions.ToArray())
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.TituloTextBox, Me.DuplicataTextBox, Me.ValorTextBox, Me.DescontoTextBox, Me.VenMaskedTextBox, Me.EmissaoTMaskedTextBox, Me.BancoTextBox, Me.CpfcnpjTextBox, Me.BancarioTextBox, Me.ObservacaoTextBox, Me.DtotalLabel})
        Dim DestEmitTabPageCaptions As New List(Of System.Windows.Forms.Control)
        Me.DestEmitTabPage.Name = "DestEmitTabPage"
        Me.DestEmitTabPage.Text = "Emitente/Destinatário"
        Me.DestEmitTabPage.AutoScroll = True
        Me.NomeEmitTextBox.SetBounds(8, 24, 230, 20)
        Me.NomeEmitTextBox.Name = "NomeEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "NomeEmit", .AutoSize = True, .Location = New System.Drawing.Point(8, 8)})
        Me.CnpjEmitTextBox.SetBounds(250, 24, 230, 20)
        Me.CnpjEmitTextBox.Name = "CnpjEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "CnpjEmit", .AutoSize = True, .Location = New System.Drawing.Point(250, 8)})
        Me.IeEmitTextBox.SetBounds(492, 24, 230, 20)
        Me.IeEmitTextBox.Name = "IeEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "IeEmit", .AutoSize = True, .Location = New System.Drawing.Point(492, 8)})
        Me.EndEmitTextBox.SetBounds(734, 24, 230, 20)
        Me.EndEmitTextBox.Name = "EndEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "EndEmit", .AutoSize = True, .Location = New System.Drawing.Point(734, 8)})
        Me.NroEmitTextBox.SetBounds(8, 68, 230, 20)
        Me.NroEmitTextBox.Name = "NroEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "NroEmit", .AutoSize = True, .Location = New System.Drawing.Point(8, 52)})
        Me.BairroEmitTextBox.SetBounds(250, 68, 230, 20)
        Me.BairroEmitTextBox.Name = "BairroEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "BairroEmit", .AutoSize = True, .Location = New System.Drawing.Point(250, 52)})
        Me.MunicEmitTextBox.SetBounds(492, 68, 230, 20)
        Me.MunicEmitTextBox.Name = "MunicEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "MunicEmit", .AutoSize = True, .Location = New System.Drawing.Point(492, 52)})
        Me.UFEmitTextBox.SetBounds(734, 68, 230, 20)
        Me.UFEmitTextBox.Name = "UFEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "UFEmit", .AutoSize = True, .Location = New System.Drawing.Point(734, 52)})
        Me.CepEmitTextBox.SetBounds(8, 112, 230, 20)
        Me.CepEmitTextBox.Name = "CepEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "CepEmit", .AutoSize = True, .Location = New System.Drawing.Point(8, 96)})
        Me.PaisEmitTextBox.SetBounds(250, 112, 230, 20)
        Me.PaisEmitTextBox.Name = "PaisEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "PaisEmit", .AutoSize = True, .Location = New System.Drawing.Point(250, 96)})
        Me.TelEmitTextBox.SetBounds(492, 112, 230, 20)
        Me.TelEmitTextBox.Name = "TelEmitTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "TelEmit", .AutoSize = True, .Location = New System.Drawing.Point(492, 96)})
        Me.NomeDestTextBox.SetBounds(734, 112, 230, 20)
        Me.NomeDestTextBox.Name = "NomeDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "NomeDest", .AutoSize = True, .Location = New System.Drawing.Point(734, 96)})
        Me.CnpjDestTextBox.SetBounds(8, 156, 230, 20)
        Me.CnpjDestTextBox.Name = "CnpjDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "CnpjDest", .AutoSize = True, .Location = New System.Drawing.Point(8, 140)})
        Me.IeDestTextBox.SetBounds(250, 156, 230, 20)
        Me.IeDestTextBox.Name = "IeDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "IeDest", .AutoSize = True, .Location = New System.Drawing.Point(250, 140)})
        Me.EndDestTextBox.SetBounds(492, 156, 230, 20)
        Me.EndDestTextBox.Name = "EndDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "EndDest", .AutoSize = True, .Location = New System.Drawing.Point(492, 140)})
        Me.NroDestTextBox.SetBounds(734, 156, 230, 20)
        Me.NroDestTextBox.Name = "NroDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "NroDest", .AutoSize = True, .Location = New System.Drawing.Point(734, 140)})
        Me.BairroDestTextBox.SetBounds(8, 200, 230, 20)
        Me.BairroDestTextBox.Name = "BairroDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "BairroDest", .AutoSize = True, .Location = New System.Drawing.Point(8, 184)})
        Me.MunicDestTextBox.SetBounds(250, 200, 230, 20)
        Me.MunicDestTextBox.Name = "MunicDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "MunicDest", .AutoSize = True, .Location = New System.Drawing.Point(250, 184)})
        Me.UFDestTextBox.SetBounds(492, 200, 230, 20)
        Me.UFDestTextBox.Name = "UFDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "UFDest", .AutoSize = True, .Location = New System.Drawing.Point(492, 184)})
        Me.CepDestTextBox.SetBounds(734, 200, 230, 20)
        Me.CepDestTextBox.Name = "CepDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "CepDest", .AutoSize = True, .Location = New System.Drawing.Point(734, 184)})
        Me.PaisDestTextBox.SetBounds(8, 244, 230, 20)
        Me.PaisDestTextBox.Name = "PaisDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "PaisDest", .AutoSize = True, .Location = New System.Drawing.Point(8, 228)})
        Me.TelDestTextBox.SetBounds(250, 244, 230, 20)
        Me.TelDestTextBox.Name = "TelDestTextBox"
        DestEmitTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "TelDest", .AutoSize = True, .Location = New System.Drawing.Point(250, 228)})
        Me.F6DestButton.SetBounds(492, 242, 120, 26)
        Me.F6DestButton.Text = "F6 - Nota"
        Me.F6DestButton.Name = "F6DestButton"
        Me.DestEmitTabPage.Controls.AddRange(DestEmitTabPageCaptions.ToArray())
        Me.DestEmitTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.NomeEmitTextBox, Me.CnpjEmitTextBox, Me.IeEmitTextBox, Me.EndEmitTextBox, Me.NroEmitTextBox, Me.BairroEmitTextBox, Me.MunicEmitTextBox, Me.UFEmitTextBox, Me.CepEmitTextBox, Me.PaisEmitTextBox, Me.TelEmitTextBox, Me.NomeDestTextBox, Me.CnpjDestTextBox, Me.IeDestTextBox, Me.EndDestTextBox, Me.NroDestTextBox, Me.BairroDestTextBox, Me.MunicDestTextBox, Me.UFDestTextBox, Me.CepDestTextBox, Me.PaisDestTextBox, Me.TelDestTextBox, Me.F6DestButton})
        Dim TransTabPageCaptions As New List(Of System.Windows.Forms.Control)
        Me.TransTabPage.Name = "TransTabPage"
        Me.TransTabPage.Text = "Transporte"
        Me.TransTabPage.AutoScroll = True
        Me.ModNotaTextBox.SetBounds(8, 24, 230, 20)
        Me.ModNotaTextBox.Name = "ModNotaTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Mod. Frete", .AutoSize = True, .Location = New System.Drawing.Point(8, 8)})
        Me.RazaoTransTextBox.SetBounds(250, 24, 230, 20)
        Me.RazaoTransTextBox.Name = "RazaoTransTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Transportador", .AutoSize = True, .Location = New System.Drawing.Point(250, 8)})
        Me.CnpjCpfTransTextBox.SetBounds(492, 24, 230, 20)
        Me.CnpjCpfTransTextBox.Name = "CnpjCpfTransTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "CNPJ/CPF", .AutoSize = True, .Location = New System.Drawing.Point(492, 8)})
        Me.InscricaoTransTextBox.SetBounds(734, 24, 230, 20)
        Me.InscricaoTransTextBox.Name = "InscricaoTransTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Inscrição", .AutoSize = True, .Location = New System.Drawing.Point(734, 8)})
        Me.EndTransTextBox.SetBounds(8, 68, 230, 20)
        Me.EndTransTextBox.Name = "EndTransTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Endereço", .AutoSize = True, .Location = New System.Drawing.Point(8, 52)})
        Me.MunTransTextBox.SetBounds(250, 68, 230, 20)
        Me.MunTransTextBox.Name = "MunTransTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Município", .AutoSize = True, .Location = New System.Drawing.Point(250, 52)})
        Me.UfEndComboBox.SetBounds(492, 68, 230, 20)
        Me.UfEndComboBox.Name = "UfEndComboBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "UF", .AutoSize = True, .Location = New System.Drawing.Point(492, 52)})
        Me.ModTransTextBox.SetBounds(734, 68, 230, 20)
        Me.ModTransTextBox.Name = "ModTransTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Mod. Transp.", .AutoSize = True, .Location = New System.Drawing.Point(734, 52)})
        Me.FreteTransTextBox.SetBounds(8, 112, 230, 20)
        Me.FreteTransTextBox.Name = "FreteTransTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Frete", .AutoSize = True, .Location = New System.Drawing.Point(8, 96)})
        Me.PlacaTextBox.SetBounds(250, 112, 230, 20)
        Me.PlacaTextBox.Name = "PlacaTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Placa", .AutoSize = True, .Location = New System.Drawing.Point(250, 96)})
        Me.UfVeiculoComboBox.SetBounds(492, 112, 230, 20)
        Me.UfVeiculoComboBox.Name = "UfVeiculoComboBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "UF Veículo", .AutoSize = True, .Location = New System.Drawing.Point(492, 96)})
        Me.QtdeTextBox.SetBounds(734, 112, 230, 20)
        Me.QtdeTextBox.Name = "QtdeTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Quantidade", .AutoSize = True, .Location = New System.Drawing.Point(734, 96)})
        Me.EspecieTextBox.SetBounds(8, 156, 230, 20)
        Me.EspecieTextBox.Name = "EspecieTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Espécie", .AutoSize = True, .Location = New System.Drawing.Point(8, 140)})
        Me.MarcaTextBox.SetBounds(250, 156, 230, 20)
        Me.MarcaTextBox.Name = "MarcaTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Marca", .AutoSize = True, .Location = New System.Drawing.Point(250, 140)})
        Me.NumeroTextBox.SetBounds(492, 156, 230, 20)
        Me.NumeroTextBox.Name = "NumeroTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Número", .AutoSize = True, .Location = New System.Drawing.Point(492, 140)})
        Me.PesoBrutoTextBox.SetBounds(734, 156, 230, 20)
        Me.PesoBrutoTextBox.Name = "PesoBrutoTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Peso Bruto", .AutoSize = True, .Location = New System.Drawing.Point(734, 140)})
        Me.PesoLiquidoTextBox.SetBounds(8, 200, 230, 20)
        Me.PesoLiquidoTextBox.Name = "PesoLiquidoTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Peso Líquido", .AutoSize = True, .Location = New System.Drawing.Point(8, 184)})
        Me.DadosTextBox.SetBounds(250, 200, 230, 20)
        Me.DadosTextBox.Name = "DadosTextBox"
        TransTabPageCaptions.Add(New System.Windows.Forms.Label() With {.Text = "Dados Adicionais", .AutoSize = True, .Location = New System.Drawing.Point(250, 184)})
        Me.F6TransButton.SetBounds(492, 198, 120, 26)
        Me.F6TransButton.Text = "F6 - Nota"
        Me.F6TransButton.Name = "F6TransButton"
        Me.TransTabPage.Controls.AddRange(TransTabPageCaptions.ToArray())
        Me.TransTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.ModNotaTextBox, Me.RazaoTransTextBox, Me.CnpjCpfTransTextBox, Me.InscricaoTransTextBox, Me.EndTransTextBox, Me.MunTransTextBox, Me.UfEndComboBox, Me.ModTransTextBox, Me.FreteTransTextBox, Me.PlacaTextBox, Me.UfVeiculoComboBox, Me.QtdeTextBox, Me.EspecieTextBox, Me.MarcaTextBox, Me.NumeroTextBox, Me.PesoBrutoTextBox, Me.PesoLiquidoTextBox, Me.DadosTextBox, Me.F6TransButton})
        Me.RecTabControl.Name = "RecTabControl"
        Me.RecTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecTabControl.Controls.AddRange(New System.Windows.Forms.Control() {Me.NotaTabPage, Me.FinanceiroTabPage, Me.DestEmitTabPage, Me.TransTabPage})
        Me.DadosTimer.Interval = 30000
        Me.ClientSize = New System.Drawing.Size(1000, 680)
        Me.Controls.Add(Me.RecTabControl)
        Me.KeyPreview = True
        Me.Name = "FormRecPen"
        Me.Text = "Recepção de Notas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub

End Class
