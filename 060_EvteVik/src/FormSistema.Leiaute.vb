Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form
    
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Checkout = New System.Windows.Forms.TabPage()
        Me.LabelImpostoIBPTSimNao = New System.Windows.Forms.Label()
        Me.TextBoxImpostoIBPT = New System.Windows.Forms.TextBox()
        Me.LabelImpostoIBPT = New System.Windows.Forms.Label()
        Me.LabelVendaCartaoInfo = New System.Windows.Forms.Label()
        Me.llblConfigurarPIXTerminal = New System.Windows.Forms.LinkLabel()
        Me.ValorMaxTextBox = New System.Windows.Forms.TextBox()
        Me.Label351 = New System.Windows.Forms.Label()
        Me.Label352 = New System.Windows.Forms.Label()
        Me.Label335 = New System.Windows.Forms.Label()
        Me.PbmReceitaTextBox = New System.Windows.Forms.TextBox()
        Me.Label334 = New System.Windows.Forms.Label()
        Me.Label328 = New System.Windows.Forms.Label()
        Me.EntregaTextBox = New System.Windows.Forms.TextBox()
        Me.Label329 = New System.Windows.Forms.Label()
        Me.Label311 = New System.Windows.Forms.Label()
        Me.llblConfigurarNFeTerminal = New System.Windows.Forms.LinkLabel()
        Me.llblConfigurarPBMTerminal = New System.Windows.Forms.LinkLabel()
        Me.CarteiraTextBox = New System.Windows.Forms.TextBox()
        Me.Label181 = New System.Windows.Forms.Label()
        Me.TokenTextBox = New System.Windows.Forms.TextBox()
        Me.Label179 = New System.Windows.Forms.Label()
        Me.EnderecoApiTextBox = New System.Windows.Forms.TextBox()
        Me.ContaTextBox = New System.Windows.Forms.TextBox()
        Me.AgenciaTextBox = New System.Windows.Forms.TextBox()
        Me.CodigoBancoTextBox = New System.Windows.Forms.TextBox()
        Me.Label174 = New System.Windows.Forms.Label()
        Me.Label175 = New System.Windows.Forms.Label()
        Me.Label176 = New System.Windows.Forms.Label()
        Me.Label177 = New System.Windows.Forms.Label()
        Me.Label178 = New System.Windows.Forms.Label()
        Me.VSemEstoqueTextBox = New System.Windows.Forms.TextBox()
        Me.Label203 = New System.Windows.Forms.Label()
        Me.Label202 = New System.Windows.Forms.Label()
        Me.InformaProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.Label170 = New System.Windows.Forms.Label()
        Me.Label171 = New System.Windows.Forms.Label()
        Me.BarraTextBox = New System.Windows.Forms.TextBox()
        Me.ExecutaPagamentoTextBox = New System.Windows.Forms.TextBox()
        Me.VendaCartaoTextBox = New System.Windows.Forms.TextBox()
        Me.QtdeValorTextBox = New System.Windows.Forms.TextBox()
        Me.IdentificacaocpfTextBox = New System.Windows.Forms.TextBox()
        Me.HorarioReducaozTextBox = New System.Windows.Forms.TextBox()
        Me.ExecutaNoCheckoutTextBox = New System.Windows.Forms.TextBox()
        Me.Label144 = New System.Windows.Forms.Label()
        Me.Label145 = New System.Windows.Forms.Label()
        Me.Label129 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.TerminalComboBox = New System.Windows.Forms.ComboBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Valnevik = New System.Windows.Forms.TabPage()
        Me.llblConfigurarOutrasIntegracoes = New System.Windows.Forms.LinkLabel()
        Me.TlsComboBox = New System.Windows.Forms.ComboBox()
        Me.Label304 = New System.Windows.Forms.Label()
        Me.GravaOrcTextBox = New System.Windows.Forms.TextBox()
        Me.Label189 = New System.Windows.Forms.Label()
        Me.FidelidadeLogTextBox = New System.Windows.Forms.TextBox()
        Me.Label168 = New System.Windows.Forms.Label()
        Me.IntegracaoLogTextBox = New System.Windows.Forms.TextBox()
        Me.Label167 = New System.Windows.Forms.Label()
        Me.TipoFidelComboBox = New System.Windows.Forms.ComboBox()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.TokenFideTextBox = New System.Windows.Forms.TextBox()
        Me.EndFideTextBox = New System.Windows.Forms.TextBox()
        Me.Label164 = New System.Windows.Forms.Label()
        Me.Label165 = New System.Windows.Forms.Label()
        Me.Label166 = New System.Windows.Forms.Label()
        Me.TipoIntegracaoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.TokenIntegracaoTextBox = New System.Windows.Forms.TextBox()
        Me.EndIntegracaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.ValnevikObdalinTextBox = New System.Windows.Forms.TextBox()
        Me.valnevikLogTraceTextBox = New System.Windows.Forms.TextBox()
        Me.ValnevikArquivoTextBox = New System.Windows.Forms.TextBox()
        Me.Label247 = New System.Windows.Forms.Label()
        Me.Label260 = New System.Windows.Forms.Label()
        Me.Label261 = New System.Windows.Forms.Label()
        Me.Label262 = New System.Windows.Forms.Label()
        Me.Label264 = New System.Windows.Forms.Label()
        Me.Label265 = New System.Windows.Forms.Label()
        Me.Label266 = New System.Windows.Forms.Label()
        Me.Label267 = New System.Windows.Forms.Label()
        Me.Label268 = New System.Windows.Forms.Label()
        Me.Label269 = New System.Windows.Forms.Label()
        Me.Obdalin = New System.Windows.Forms.TabPage()
        Me.ObdalinNotificacaoTextBox = New System.Windows.Forms.TextBox()
        Me.ObdalinTransferenciaTextBox = New System.Windows.Forms.TextBox()
        Me.ObdalinDataTextBox = New System.Windows.Forms.TextBox()
        Me.ObdalinAlteracaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label133 = New System.Windows.Forms.Label()
        Me.Label218 = New System.Windows.Forms.Label()
        Me.Label219 = New System.Windows.Forms.Label()
        Me.Label221 = New System.Windows.Forms.Label()
        Me.Label222 = New System.Windows.Forms.Label()
        Me.Label223 = New System.Windows.Forms.Label()
        Me.Label224 = New System.Windows.Forms.Label()
        Me.Label225 = New System.Windows.Forms.Label()
        Me.Label226 = New System.Windows.Forms.Label()
        Me.Label227 = New System.Windows.Forms.Label()
        Me.Label228 = New System.Windows.Forms.Label()
        Me.Online = New System.Windows.Forms.TabPage()
        Me.CodIniCliTextBox = New System.Windows.Forms.TextBox()
        Me.Label366 = New System.Windows.Forms.Label()
        Me.Label369 = New System.Windows.Forms.Label()
        Me.CodIniProdTextBox = New System.Windows.Forms.TextBox()
        Me.Label365 = New System.Windows.Forms.Label()
        Me.Label349 = New System.Windows.Forms.Label()
        Me.Label347 = New System.Windows.Forms.Label()
        Me.DEspecialTextBox = New System.Windows.Forms.TextBox()
        Me.Label348 = New System.Windows.Forms.Label()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.LabelURL = New System.Windows.Forms.Label()
        Me.ArqProdTextBox = New System.Windows.Forms.TextBox()
        Me.Label289 = New System.Windows.Forms.Label()
        Me.Label290 = New System.Windows.Forms.Label()
        Me.IPTextBox = New System.Windows.Forms.TextBox()
        Me.Label291 = New System.Windows.Forms.Label()
        Me.Label292 = New System.Windows.Forms.Label()
        Me.Label250 = New System.Windows.Forms.Label()
        Me.CertificadoTextBox = New System.Windows.Forms.TextBox()
        Me.CaminhoxmlTextBox = New System.Windows.Forms.TextBox()
        Me.Label205 = New System.Windows.Forms.Label()
        Me.Label206 = New System.Windows.Forms.Label()
        Me.Label207 = New System.Windows.Forms.Label()
        Me.WebTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.OnlineDataLocalTextBox = New System.Windows.Forms.TextBox()
        Me.OnlineMaqLocalTextBox = New System.Windows.Forms.TextBox()
        Me.OnlineDataTextBox = New System.Windows.Forms.TextBox()
        Me.OnlineMaqTextBox = New System.Windows.Forms.TextBox()
        Me.OnlineTimeoutTextBox = New System.Windows.Forms.TextBox()
        Me.OnlineMesTextBox = New System.Windows.Forms.TextBox()
        Me.OnlineQtdMesTextBox = New System.Windows.Forms.TextBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.Apotheke2 = New System.Windows.Forms.TabPage()
        Me.Label375 = New System.Windows.Forms.Label()
        Me.CupomFidelTextBox = New System.Windows.Forms.TextBox()
        Me.Label376 = New System.Windows.Forms.Label()
        Me.BandeiraTextBox = New System.Windows.Forms.TextBox()
        Me.Label374 = New System.Windows.Forms.Label()
        Me.UrlFidelidadeTextBox = New System.Windows.Forms.TextBox()
        Me.Label373 = New System.Windows.Forms.Label()
        Me.TEditDuracaoTelaLogin = New ZenreRa.TEdit(Me.components)
        Me.LabelDuracaoTelaLogin = New System.Windows.Forms.Label()
        Me.LabelFechamentoAutomaticoSimNao = New System.Windows.Forms.Label()
        Me.TextBoxFechamentoAutomatico = New System.Windows.Forms.TextBox()
        Me.LabelFechamentoAutomatico = New System.Windows.Forms.Label()
        Me.Label360 = New System.Windows.Forms.Label()
        Me.CalreliaURLTextBox = New System.Windows.Forms.TextBox()
        Me.Label359 = New System.Windows.Forms.Label()
        Me.Label358 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.CalreliaJsonRadioButton = New System.Windows.Forms.RadioButton()
        Me.CalreliaXmlRadioButton = New System.Windows.Forms.RadioButton()
        Me.TextBoxFFDiretorioDestino = New System.Windows.Forms.TextBox()
        Me.LabelFFDiretorioDestino = New System.Windows.Forms.Label()
        Me.LabelFFNomeRede = New System.Windows.Forms.Label()
        Me.TextBoxFFNomeArquivo = New System.Windows.Forms.TextBox()
        Me.LabelFFNomeArquivo = New System.Windows.Forms.Label()
        Me.TextBoxFFLayout = New System.Windows.Forms.TextBox()
        Me.LabelFFLayout = New System.Windows.Forms.Label()
        Me.TextBoxFFNomeRede = New System.Windows.Forms.TextBox()
        Me.LabelFebraFar = New System.Windows.Forms.Label()
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.FechamentoDepoisTextBox = New System.Windows.Forms.TextBox()
        Me.FechamentoAntesTextBox = New System.Windows.Forms.TextBox()
        Me.Label163 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label336 = New System.Windows.Forms.Label()
        Me.TecnicaTextBox = New System.Windows.Forms.TextBox()
        Me.Label337 = New System.Windows.Forms.Label()
        Me.CodFidelTextBox = New System.Windows.Forms.TextBox()
        Me.Label288 = New System.Windows.Forms.Label()
        Me.PathFidelTextBox = New System.Windows.Forms.TextBox()
        Me.FiltroSetorTextBox = New System.Windows.Forms.TextBox()
        Me.Label287 = New System.Windows.Forms.Label()
        Me.FidelidadeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label285 = New System.Windows.Forms.Label()
        Me.Label286 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Label305 = New System.Windows.Forms.Label()
        Me.BuscaCepTextBox = New System.Windows.Forms.TextBox()
        Me.Label306 = New System.Windows.Forms.Label()
        Me.QtCupomTextBox = New System.Windows.Forms.TextBox()
        Me.PosologiaTextBox = New System.Windows.Forms.TextBox()
        Me.IdentificaCFPTextBox = New System.Windows.Forms.TextBox()
        Me.DuracaoTextBox = New System.Windows.Forms.TextBox()
        Me.GeralLoteTextBox = New System.Windows.Forms.TextBox()
        Me.IdentificaSaldoTextBox = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label120 = New System.Windows.Forms.Label()
        Me.Label137 = New System.Windows.Forms.Label()
        Me.Label138 = New System.Windows.Forms.Label()
        Me.Apotheke = New System.Windows.Forms.TabPage()
        Me.EscritorioSequenciaTextBox = New System.Windows.Forms.TextBox()
        Me.Label372 = New System.Windows.Forms.Label()
        Me.CaixaSequenciaTextBox = New System.Windows.Forms.TextBox()
        Me.Label180 = New System.Windows.Forms.Label()
        Me.Label367 = New System.Windows.Forms.Label()
        Me.CadastroRecepcaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label368 = New System.Windows.Forms.Label()
        Me.Label356 = New System.Windows.Forms.Label()
        Me.ForcaSugTextBox = New System.Windows.Forms.TextBox()
        Me.Label357 = New System.Windows.Forms.Label()
        Me.Label350 = New System.Windows.Forms.Label()
        Me.TextBoxPrimTeclaOrc = New System.Windows.Forms.TextBox()
        Me.LabelPrimTeclaOrc = New System.Windows.Forms.Label()
        Me.Label345 = New System.Windows.Forms.Label()
        Me.ForcaLinhaTextBox = New System.Windows.Forms.TextBox()
        Me.Label346 = New System.Windows.Forms.Label()
        Me.Label344 = New System.Windows.Forms.Label()
        Me.LabelEmpresa5_msgprodpertorcSN = New System.Windows.Forms.Label()
        Me.TextBoxEmpresa5_msgprodpertorc = New System.Windows.Forms.TextBox()
        Me.LabelEmpresa5_msgprodpertorc = New System.Windows.Forms.Label()
        Me.LabelEmpresa5_CheckOut = New System.Windows.Forms.Label()
        Me.Label283 = New System.Windows.Forms.Label()
        Me.RelArqTextBox = New System.Windows.Forms.TextBox()
        Me.Label284 = New System.Windows.Forms.Label()
        Me.Label275 = New System.Windows.Forms.Label()
        Me.MultAtendTextBox = New System.Windows.Forms.TextBox()
        Me.Label276 = New System.Windows.Forms.Label()
        Me.Label255 = New System.Windows.Forms.Label()
        Me.VerificaHistoricoTextBox = New System.Windows.Forms.TextBox()
        Me.Label256 = New System.Windows.Forms.Label()
        Me.Label252 = New System.Windows.Forms.Label()
        Me.Label251 = New System.Windows.Forms.Label()
        Me.CpaHisTextBox = New System.Windows.Forms.TextBox()
        Me.Label233 = New System.Windows.Forms.Label()
        Me.CpaOrcTextBox = New System.Windows.Forms.TextBox()
        Me.Label209 = New System.Windows.Forms.Label()
        Me.Label191 = New System.Windows.Forms.Label()
        Me.codigofilialTextBox = New System.Windows.Forms.TextBox()
        Me.codigoredeTextBox = New System.Windows.Forms.TextBox()
        Me.Label193 = New System.Windows.Forms.Label()
        Me.Label192 = New System.Windows.Forms.Label()
        Me.ColetorSaidaComboBox = New System.Windows.Forms.ComboBox()
        Me.ColetorEntradaComboBox = New System.Windows.Forms.ComboBox()
        Me.f6AlteraTextBox = New System.Windows.Forms.TextBox()
        Me.ComprasDebitoTextBox = New System.Windows.Forms.TextBox()
        Me.ComprasSomaTextBox = New System.Windows.Forms.TextBox()
        Me.ComprasExtensaoTextBox = New System.Windows.Forms.TextBox()
        Me.ComprasPrecoTextBox = New System.Windows.Forms.TextBox()
        Me.ComprasEstoqueTextBox = New System.Windows.Forms.TextBox()
        Me.BoletoExecutavelTextBox = New System.Windows.Forms.TextBox()
        Me.BoletoDiretorioTextBox = New System.Windows.Forms.TextBox()
        Me.PrincipalTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Comissao = New System.Windows.Forms.TabPage()
        Me.Label141 = New System.Windows.Forms.Label()
        Me.DescontoAteTextBox = New System.Windows.Forms.TextBox()
        Me.MargemAteTextBox = New System.Windows.Forms.TextBox()
        Me.PerComissaoETextBox = New System.Windows.Forms.TextBox()
        Me.PerComissaoDTextBox = New System.Windows.Forms.TextBox()
        Me.DescontoDeTextBox = New System.Windows.Forms.TextBox()
        Me.PerComissaoMTextBox = New System.Windows.Forms.TextBox()
        Me.MargemDeTextBox = New System.Windows.Forms.TextBox()
        Me.Label140 = New System.Windows.Forms.Label()
        Me.Label139 = New System.Windows.Forms.Label()
        Me.Label136 = New System.Windows.Forms.Label()
        Me.EnderecoDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescontoDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MargemDataGridView = New System.Windows.Forms.DataGridView()
        Me.DSC_SECAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DSC_CHAVE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DSC_VALOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnderecoComboBox = New System.Windows.Forms.ComboBox()
        Me.Label134 = New System.Windows.Forms.Label()
        Me.Label135 = New System.Windows.Forms.Label()
        Me.ComissaoELabel = New System.Windows.Forms.Label()
        Me.Label142 = New System.Windows.Forms.Label()
        Me.Label143 = New System.Windows.Forms.Label()
        Me.ComissaoDLabel = New System.Windows.Forms.Label()
        Me.Label152 = New System.Windows.Forms.Label()
        Me.Label153 = New System.Windows.Forms.Label()
        Me.ComissaoMLabel = New System.Windows.Forms.Label()
        Me.Label155 = New System.Windows.Forms.Label()
        Me.Label156 = New System.Windows.Forms.Label()
        Me.Label157 = New System.Windows.Forms.Label()
        Me.Label158 = New System.Windows.Forms.Label()
        Me.Label159 = New System.Windows.Forms.Label()
        Me.AddEnderButton = New System.Windows.Forms.Button()
        Me.AddDescButton = New System.Windows.Forms.Button()
        Me.AddMargemButton = New System.Windows.Forms.Button()
        Me.cobranca = New System.Windows.Forms.TabPage()
        Me.DiretorioDefaultTextBox = New System.Windows.Forms.TextBox()
        Me.Label125 = New System.Windows.Forms.Label()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.Label124 = New System.Windows.Forms.Label()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Apotheke1 = New System.Windows.Forms.TabPage()
        Me.Label364 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ProdutoQuantidadeTextBox = New System.Windows.Forms.TextBox()
        Me.ResponsavelPorTotalTextBox = New System.Windows.Forms.TextBox()
        Me.TaxadeVendaTextBox = New System.Windows.Forms.TextBox()
        Me.FormadePagamentoTextBox = New System.Windows.Forms.TextBox()
        Me.EnderecoProdutoTextBox = New System.Windows.Forms.TextBox()
        Me.DiferenciadaPeloDescontoTextBox = New System.Windows.Forms.TextBox()
        Me.DataVendaCartaoTextBox = New System.Windows.Forms.TextBox()
        Me.ComissaoSobrePromocaoTextBox = New System.Windows.Forms.TextBox()
        Me.ComissaoMargemTextBox = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label321 = New System.Windows.Forms.Label()
        Me.RelObsTextBox = New System.Windows.Forms.TextBox()
        Me.Label322 = New System.Windows.Forms.Label()
        Me.Label319 = New System.Windows.Forms.Label()
        Me.EspecialTextBox = New System.Windows.Forms.TextBox()
        Me.Label320 = New System.Windows.Forms.Label()
        Me.Label248 = New System.Windows.Forms.Label()
        Me.Label246 = New System.Windows.Forms.Label()
        Me.ExpDescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label232 = New System.Windows.Forms.Label()
        Me.ExpQtdTextBox = New System.Windows.Forms.TextBox()
        Me.Label215 = New System.Windows.Forms.Label()
        Me.Label216 = New System.Windows.Forms.Label()
        Me.TraceEtqTextBox = New System.Windows.Forms.TextBox()
        Me.Label214 = New System.Windows.Forms.Label()
        Me.DescLinhaTextBox = New System.Windows.Forms.TextBox()
        Me.DescMargemTextBox = New System.Windows.Forms.TextBox()
        Me.DescSobreCustoTextBox = New System.Windows.Forms.TextBox()
        Me.Label169 = New System.Windows.Forms.Label()
        Me.Label182 = New System.Windows.Forms.Label()
        Me.Label183 = New System.Windows.Forms.Label()
        Me.Label184 = New System.Windows.Forms.Label()
        Me.DespesasTextBox = New System.Windows.Forms.TextBox()
        Me.Label190 = New System.Windows.Forms.Label()
        Me.ModeloTextBox = New System.Windows.Forms.TextBox()
        Me.SerieTextBox = New System.Windows.Forms.TextBox()
        Me.ConvenioNotaTextBox = New System.Windows.Forms.TextBox()
        Me.Label128 = New System.Windows.Forms.Label()
        Me.Label127 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.EtiquetaSaidaTextBox = New System.Windows.Forms.TextBox()
        Me.DuracaoVencidosTextBox = New System.Windows.Forms.TextBox()
        Me.DuracaoVencerTextBox = New System.Windows.Forms.TextBox()
        Me.CustoCfopTextBox = New System.Windows.Forms.TextBox()
        Me.CustoPonderadoTextBox = New System.Windows.Forms.TextBox()
        Me.CurvasValoresTextBox = New System.Windows.Forms.TextBox()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Apotheke3 = New System.Windows.Forms.TabPage()
        Me.DiretorioEstTextBox = New System.Windows.Forms.TextBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.DiretorioCpaTextBox = New System.Windows.Forms.TextBox()
        Me.Label282 = New System.Windows.Forms.Label()
        Me.DiretorioCliTextBox = New System.Windows.Forms.TextBox()
        Me.Label272 = New System.Windows.Forms.Label()
        Me.Label271 = New System.Windows.Forms.Label()
        Me.DiretorioVdaTextBox = New System.Windows.Forms.TextBox()
        Me.Label149 = New System.Windows.Forms.Label()
        Me.DiretorioProdTextBox = New System.Windows.Forms.TextBox()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.codigoclienteTextBox = New System.Windows.Forms.TextBox()
        Me.codigoimsTextBox = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label370 = New System.Windows.Forms.Label()
        Me.DeliveryTextBox = New System.Windows.Forms.TextBox()
        Me.Label371 = New System.Windows.Forms.Label()
        Me.Label361 = New System.Windows.Forms.Label()
        Me.ForcaCadastroTextBox = New System.Windows.Forms.TextBox()
        Me.Label362 = New System.Windows.Forms.Label()
        Me.Label363 = New System.Windows.Forms.Label()
        Me.DiretorioEntTextBox = New System.Windows.Forms.TextBox()
        Me.Label313 = New System.Windows.Forms.Label()
        Me.DiretorioPedTextBox = New System.Windows.Forms.TextBox()
        Me.Label312 = New System.Windows.Forms.Label()
        Me.SenhaimshealtTextBox = New System.Windows.Forms.TextBox()
        Me.Label303 = New System.Windows.Forms.Label()
        Me.UsuarioimshealtTextBox = New System.Windows.Forms.TextBox()
        Me.Label302 = New System.Windows.Forms.Label()
        Me.ftpimshealtTextBox = New System.Windows.Forms.TextBox()
        Me.Label301 = New System.Windows.Forms.Label()
        Me.Label273 = New System.Windows.Forms.Label()
        Me.InvCodAltTextBox = New System.Windows.Forms.TextBox()
        Me.Label274 = New System.Windows.Forms.Label()
        Me.ArqExternoInvComboBox = New System.Windows.Forms.ComboBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.Label172 = New System.Windows.Forms.Label()
        Me.Label343 = New System.Windows.Forms.Label()
        Me.ColunaImpostoLucroTextBox = New System.Windows.Forms.TextBox()
        Me.Label341 = New System.Windows.Forms.Label()
        Me.Label342 = New System.Windows.Forms.Label()
        Me.Label332 = New System.Windows.Forms.Label()
        Me.ObsAdicTextBox = New System.Windows.Forms.TextBox()
        Me.Label333 = New System.Windows.Forms.Label()
        Me.Label330 = New System.Windows.Forms.Label()
        Me.PedAdicTextBox = New System.Windows.Forms.TextBox()
        Me.Label331 = New System.Windows.Forms.Label()
        Me.SenhaLinkedTextBox = New System.Windows.Forms.TextBox()
        Me.Label327 = New System.Windows.Forms.Label()
        Me.UsuarioLinkedTextBox = New System.Windows.Forms.TextBox()
        Me.Label326 = New System.Windows.Forms.Label()
        Me.FTPLinkedTextBox = New System.Windows.Forms.TextBox()
        Me.PathLinkedTextBox = New System.Windows.Forms.TextBox()
        Me.Label323 = New System.Windows.Forms.Label()
        Me.Label324 = New System.Windows.Forms.Label()
        Me.Label325 = New System.Windows.Forms.Label()
        Me.Label277 = New System.Windows.Forms.Label()
        Me.DepNotaTextBox = New System.Windows.Forms.TextBox()
        Me.Label278 = New System.Windows.Forms.Label()
        Me.Label254 = New System.Windows.Forms.Label()
        Me.RelOrcTextBox = New System.Windows.Forms.TextBox()
        Me.Label253 = New System.Windows.Forms.Label()
        Me.Label249 = New System.Windows.Forms.Label()
        Me.DadosEspecialTextBox = New System.Windows.Forms.TextBox()
        Me.Label210 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NaoSelCFOPRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimSelCFOPRadioButton = New System.Windows.Forms.RadioButton()
        Me.IdentificaMilhasTextBox = New System.Windows.Forms.TextBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.QuantidadesViasTextBox = New System.Windows.Forms.TextBox()
        Me.Label160 = New System.Windows.Forms.Label()
        Me.Label154 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label217 = New System.Windows.Forms.Label()
        Me.Label220 = New System.Windows.Forms.Label()
        Me.Label229 = New System.Windows.Forms.Label()
        Me.Label230 = New System.Windows.Forms.Label()
        Me.Label231 = New System.Windows.Forms.Label()
        Me.Apotheke4 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.NaoPbmRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimPbmRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label161 = New System.Windows.Forms.Label()
        Me.Label162 = New System.Windows.Forms.Label()
        Me.Label259 = New System.Windows.Forms.Label()
        Me.QuantidadeTextBox = New System.Windows.Forms.TextBox()
        Me.Label263 = New System.Windows.Forms.Label()
        Me.Label270 = New System.Windows.Forms.Label()
        Me.ValidaReceitaTextBox = New System.Windows.Forms.TextBox()
        Me.ControleTextBox = New System.Windows.Forms.TextBox()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label299 = New System.Windows.Forms.Label()
        Me.ValorFCPTextBox = New System.Windows.Forms.TextBox()
        Me.Label300 = New System.Windows.Forms.Label()
        Me.Label297 = New System.Windows.Forms.Label()
        Me.CustoFCPTextBox = New System.Windows.Forms.TextBox()
        Me.Label298 = New System.Windows.Forms.Label()
        Me.Label245 = New System.Windows.Forms.Label()
        Me.Label244 = New System.Windows.Forms.Label()
        Me.Label243 = New System.Windows.Forms.Label()
        Me.Label242 = New System.Windows.Forms.Label()
        Me.Label241 = New System.Windows.Forms.Label()
        Me.Label240 = New System.Windows.Forms.Label()
        Me.AtuPmuIpiTextBox = New System.Windows.Forms.TextBox()
        Me.Label237 = New System.Windows.Forms.Label()
        Me.AtuPmuSubsTextBox = New System.Windows.Forms.TextBox()
        Me.Label238 = New System.Windows.Forms.Label()
        Me.AtuPmuDescTextBox = New System.Windows.Forms.TextBox()
        Me.Label239 = New System.Windows.Forms.Label()
        Me.AtuValIpiTextBox = New System.Windows.Forms.TextBox()
        Me.Label236 = New System.Windows.Forms.Label()
        Me.AtuValSubsTextBox = New System.Windows.Forms.TextBox()
        Me.Label235 = New System.Windows.Forms.Label()
        Me.AtuValDescTextBox = New System.Windows.Forms.TextBox()
        Me.Label234 = New System.Windows.Forms.Label()
        Me.RecepcaoIdentificaTextBox = New System.Windows.Forms.TextBox()
        Me.Label109 = New System.Windows.Forms.Label()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label339 = New System.Windows.Forms.Label()
        Me.ColunaImpostoTextBox = New System.Windows.Forms.TextBox()
        Me.Label340 = New System.Windows.Forms.Label()
        Me.Label338 = New System.Windows.Forms.Label()
        Me.Label258 = New System.Windows.Forms.Label()
        Me.AvaliacaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label257 = New System.Windows.Forms.Label()
        Me.ColPra102TextBox = New System.Windows.Forms.TextBox()
        Me.Label131 = New System.Windows.Forms.Label()
        Me.Label132 = New System.Windows.Forms.Label()
        Me.ToledoExecutavelTextBox = New System.Windows.Forms.TextBox()
        Me.ToledoArquivoSaidaTextBox = New System.Windows.Forms.TextBox()
        Me.ToledoLayoutComboBox = New System.Windows.Forms.ComboBox()
        Me.Label151 = New System.Windows.Forms.Label()
        Me.Label146 = New System.Windows.Forms.Label()
        Me.Label147 = New System.Windows.Forms.Label()
        Me.Label148 = New System.Windows.Forms.Label()
        Me.Label279 = New System.Windows.Forms.Label()
        Me.BloqueioTextBox = New System.Windows.Forms.TextBox()
        Me.Label280 = New System.Windows.Forms.Label()
        Me.Label281 = New System.Windows.Forms.Label()
        Me.AlteraValorTextBox = New System.Windows.Forms.TextBox()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label314 = New System.Windows.Forms.Label()
        Me.Label315 = New System.Windows.Forms.Label()
        Me.Label316 = New System.Windows.Forms.Label()
        Me.Label317 = New System.Windows.Forms.Label()
        Me.Label318 = New System.Windows.Forms.Label()
        Me.Terminal = New System.Windows.Forms.TabPage()
        Me.Label355 = New System.Windows.Forms.Label()
        Me.PesquisaOrcTextBox = New System.Windows.Forms.TextBox()
        Me.Label353 = New System.Windows.Forms.Label()
        Me.Label354 = New System.Windows.Forms.Label()
        Me.llblConfigurarERPParceiros = New System.Windows.Forms.LinkLabel()
        Me.LabelEconomiaCupomOpcao = New System.Windows.Forms.Label()
        Me.TextBoxEconomiaCupom = New System.Windows.Forms.TextBox()
        Me.LabelEconomiaCupom = New System.Windows.Forms.Label()
        Me.Label310 = New System.Windows.Forms.Label()
        Me.Label307 = New System.Windows.Forms.Label()
        Me.Label308 = New System.Windows.Forms.Label()
        Me.TicketDescTextBox = New System.Windows.Forms.TextBox()
        Me.Label309 = New System.Windows.Forms.Label()
        Me.Label296 = New System.Windows.Forms.Label()
        Me.Label294 = New System.Windows.Forms.Label()
        Me.CartaoQuitadoTextBox = New System.Windows.Forms.TextBox()
        Me.Label295 = New System.Windows.Forms.Label()
        Me.ValorCpfTextBox = New System.Windows.Forms.TextBox()
        Me.Label293 = New System.Windows.Forms.Label()
        Me.llblConfigurareCommerce = New System.Windows.Forms.LinkLabel()
        Me.SSLTextBox = New System.Windows.Forms.TextBox()
        Me.Label208 = New System.Windows.Forms.Label()
        Me.ImpressoraTextBox = New System.Windows.Forms.TextBox()
        Me.ImpressaoDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndProdComboBox = New System.Windows.Forms.ComboBox()
        Me.Label211 = New System.Windows.Forms.Label()
        Me.Label212 = New System.Windows.Forms.Label()
        Me.Label213 = New System.Windows.Forms.Label()
        Me.ImpressaoButton = New System.Windows.Forms.Button()
        Me.llblConfigurarNFe = New System.Windows.Forms.LinkLabel()
        Me.MsgValidadeTextBox = New System.Windows.Forms.TextBox()
        Me.MsgCopiaTextBox = New System.Windows.Forms.TextBox()
        Me.MsgPadraoTextBox = New System.Windows.Forms.TextBox()
        Me.Label185 = New System.Windows.Forms.Label()
        Me.Label186 = New System.Windows.Forms.Label()
        Me.Label187 = New System.Windows.Forms.Label()
        Me.Label188 = New System.Windows.Forms.Label()
        Me.llblConfigurarTEF = New System.Windows.Forms.LinkLabel()
        Me.llblConfigurarPBM = New System.Windows.Forms.LinkLabel()
        Me.Label173 = New System.Windows.Forms.Label()
        Me.enderecodependenteTextBox = New System.Windows.Forms.TextBox()
        Me.Label150 = New System.Windows.Forms.Label()
        Me.ASemEstoqueTextBox = New System.Windows.Forms.TextBox()
        Me.Label204 = New System.Windows.Forms.Label()
        Me.GeralIdentificaTextBox = New System.Windows.Forms.TextBox()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.Label201 = New System.Windows.Forms.Label()
        Me.TipoBarraTextBox = New System.Windows.Forms.TextBox()
        Me.Label200 = New System.Windows.Forms.Label()
        Me.Label199 = New System.Windows.Forms.Label()
        Me.Label198 = New System.Windows.Forms.Label()
        Me.Label197 = New System.Windows.Forms.Label()
        Me.Label196 = New System.Windows.Forms.Label()
        Me.Label195 = New System.Windows.Forms.Label()
        Me.Label194 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.GrupoCadTextBox = New System.Windows.Forms.TextBox()
        Me.Label377 = New System.Windows.Forms.Label()
        Me.GrupoAltTextBox = New System.Windows.Forms.TextBox()
        Me.Label378 = New System.Windows.Forms.Label()
        Me.Checkout.SuspendLayout()
        Me.Valnevik.SuspendLayout()
        Me.Obdalin.SuspendLayout()
        Me.Online.SuspendLayout()
        Me.Apotheke2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Apotheke.SuspendLayout()
        Me.Comissao.SuspendLayout()
        CType(Me.EnderecoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescontoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargemDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cobranca.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Apotheke1.SuspendLayout()
        Me.Apotheke3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Apotheke4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Terminal.SuspendLayout()
        CType(Me.ImpressaoDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(773, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 556)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(773, 2)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 553)
        Me.Label3.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(775, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(3, 553)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 509)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(773, 2)
        Me.Label5.TabIndex = 5
        '
        'Checkout
        '
        Me.Checkout.Controls.Add(Me.LabelImpostoIBPTSimNao)
        Me.Checkout.Controls.Add(Me.TextBoxImpostoIBPT)
        Me.Checkout.Controls.Add(Me.LabelImpostoIBPT)
        Me.Checkout.Controls.Add(Me.LabelVendaCartaoInfo)
        Me.Checkout.Controls.Add(Me.llblConfigurarPIXTerminal)
        Me.Checkout.Controls.Add(Me.ValorMaxTextBox)
        Me.Checkout.Controls.Add(Me.Label351)
        Me.Checkout.Controls.Add(Me.Label352)
        Me.Checkout.Controls.Add(Me.Label335)
        Me.Checkout.Controls.Add(Me.PbmReceitaTextBox)
        Me.Checkout.Controls.Add(Me.Label334)
        Me.Checkout.Controls.Add(Me.Label328)
        Me.Checkout.Controls.Add(Me.EntregaTextBox)
        Me.Checkout.Controls.Add(Me.Label329)
        Me.Checkout.Controls.Add(Me.Label311)
        Me.Checkout.Controls.Add(Me.llblConfigurarNFeTerminal)
        Me.Checkout.Controls.Add(Me.llblConfigurarPBMTerminal)
        Me.Checkout.Controls.Add(Me.CarteiraTextBox)
        Me.Checkout.Controls.Add(Me.Label181)
        Me.Checkout.Controls.Add(Me.TokenTextBox)
        Me.Checkout.Controls.Add(Me.Label179)
        Me.Checkout.Controls.Add(Me.EnderecoApiTextBox)
        Me.Checkout.Controls.Add(Me.ContaTextBox)
        Me.Checkout.Controls.Add(Me.AgenciaTextBox)
        Me.Checkout.Controls.Add(Me.CodigoBancoTextBox)
        Me.Checkout.Controls.Add(Me.Label174)
        Me.Checkout.Controls.Add(Me.Label175)
        Me.Checkout.Controls.Add(Me.Label176)
        Me.Checkout.Controls.Add(Me.Label177)
        Me.Checkout.Controls.Add(Me.Label178)
        Me.Checkout.Controls.Add(Me.VSemEstoqueTextBox)
        Me.Checkout.Controls.Add(Me.Label203)
        Me.Checkout.Controls.Add(Me.Label202)
        Me.Checkout.Controls.Add(Me.InformaProdutoTextBox)
        Me.Checkout.Controls.Add(Me.Label170)
        Me.Checkout.Controls.Add(Me.Label171)
        Me.Checkout.Controls.Add(Me.BarraTextBox)
        Me.Checkout.Controls.Add(Me.ExecutaPagamentoTextBox)
        Me.Checkout.Controls.Add(Me.VendaCartaoTextBox)
        Me.Checkout.Controls.Add(Me.QtdeValorTextBox)
        Me.Checkout.Controls.Add(Me.IdentificacaocpfTextBox)
        Me.Checkout.Controls.Add(Me.HorarioReducaozTextBox)
        Me.Checkout.Controls.Add(Me.ExecutaNoCheckoutTextBox)
        Me.Checkout.Controls.Add(Me.Label144)
        Me.Checkout.Controls.Add(Me.Label145)
        Me.Checkout.Controls.Add(Me.Label129)
        Me.Checkout.Controls.Add(Me.Label86)
        Me.Checkout.Controls.Add(Me.Label8)
        Me.Checkout.Controls.Add(Me.Label9)
        Me.Checkout.Controls.Add(Me.Label85)
        Me.Checkout.Controls.Add(Me.Label84)
        Me.Checkout.Controls.Add(Me.TerminalComboBox)
        Me.Checkout.Controls.Add(Me.Label83)
        Me.Checkout.Controls.Add(Me.Label74)
        Me.Checkout.Controls.Add(Me.Label81)
        Me.Checkout.Controls.Add(Me.Label24)
        Me.Checkout.Controls.Add(Me.Label23)
        Me.Checkout.Controls.Add(Me.Label15)
        Me.Checkout.Controls.Add(Me.Label14)
        Me.Checkout.Location = New System.Drawing.Point(4, 24)
        Me.Checkout.Name = "Checkout"
        Me.Checkout.Padding = New System.Windows.Forms.Padding(3)
        Me.Checkout.Size = New System.Drawing.Size(755, 468)
        Me.Checkout.TabIndex = 0
        Me.Checkout.Text = "Checkout"
        Me.Checkout.UseVisualStyleBackColor = True
        '
        'LabelImpostoIBPTSimNao
        '
        Me.LabelImpostoIBPTSimNao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelImpostoIBPTSimNao.Location = New System.Drawing.Point(261, 427)
        Me.LabelImpostoIBPTSimNao.Name = "LabelImpostoIBPTSimNao"
        Me.LabelImpostoIBPTSimNao.Size = New System.Drawing.Size(45, 17)
        Me.LabelImpostoIBPTSimNao.TabIndex = 29
        Me.LabelImpostoIBPTSimNao.Text = "(S/N)"
        Me.LabelImpostoIBPTSimNao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBoxImpostoIBPT
        '
        Me.TextBoxImpostoIBPT.Location = New System.Drawing.Point(213, 425)
        Me.TextBoxImpostoIBPT.MaxLength = 200
        Me.TextBoxImpostoIBPT.Name = "TextBoxImpostoIBPT"
        Me.TextBoxImpostoIBPT.Size = New System.Drawing.Size(42, 21)
        Me.TextBoxImpostoIBPT.TabIndex = 28
        '
        'LabelImpostoIBPT
        '
        Me.LabelImpostoIBPT.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelImpostoIBPT.Location = New System.Drawing.Point(10, 427)
        Me.LabelImpostoIBPT.Name = "LabelImpostoIBPT"
        Me.LabelImpostoIBPT.Size = New System.Drawing.Size(197, 17)
        Me.LabelImpostoIBPT.TabIndex = 27
        Me.LabelImpostoIBPT.Text = "Imposto IBPT"
        Me.LabelImpostoIBPT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVendaCartaoInfo
        '
        Me.LabelVendaCartaoInfo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVendaCartaoInfo.Location = New System.Drawing.Point(261, 372)
        Me.LabelVendaCartaoInfo.Name = "LabelVendaCartaoInfo"
        Me.LabelVendaCartaoInfo.Size = New System.Drawing.Size(45, 17)
        Me.LabelVendaCartaoInfo.TabIndex = 23
        Me.LabelVendaCartaoInfo.Text = "(S/N)"
        Me.LabelVendaCartaoInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llblConfigurarPIXTerminal
        '
        Me.llblConfigurarPIXTerminal.AutoSize = True
        Me.llblConfigurarPIXTerminal.Location = New System.Drawing.Point(656, 403)
        Me.llblConfigurarPIXTerminal.Name = "llblConfigurarPIXTerminal"
        Me.llblConfigurarPIXTerminal.Size = New System.Drawing.Size(89, 15)
        Me.llblConfigurarPIXTerminal.TabIndex = 53
        Me.llblConfigurarPIXTerminal.TabStop = True
        Me.llblConfigurarPIXTerminal.Text = "Configurar PIX"
        '
        'ValorMaxTextBox
        '
        Me.ValorMaxTextBox.Location = New System.Drawing.Point(583, 239)
        Me.ValorMaxTextBox.MaxLength = 200
        Me.ValorMaxTextBox.Name = "ValorMaxTextBox"
        Me.ValorMaxTextBox.Size = New System.Drawing.Size(159, 21)
        Me.ValorMaxTextBox.TabIndex = 42
        Me.ValorMaxTextBox.Text = "0,00"
        Me.ValorMaxTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label351
        '
        Me.Label351.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label351.Location = New System.Drawing.Point(383, 239)
        Me.Label351.Name = "Label351"
        Me.Label351.Size = New System.Drawing.Size(155, 17)
        Me.Label351.TabIndex = 41
        Me.Label351.Text = "Valor Máximo"
        Me.Label351.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label352
        '
        Me.Label352.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label352.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label352.Location = New System.Drawing.Point(384, 208)
        Me.Label352.Name = "Label352"
        Me.Label352.Size = New System.Drawing.Size(359, 17)
        Me.Label352.TabIndex = 40
        Me.Label352.Text = "Sangria"
        Me.Label352.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label335
        '
        Me.Label335.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label335.Location = New System.Drawing.Point(261, 399)
        Me.Label335.Name = "Label335"
        Me.Label335.Size = New System.Drawing.Size(45, 17)
        Me.Label335.TabIndex = 26
        Me.Label335.Text = "(S/N)"
        Me.Label335.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PbmReceitaTextBox
        '
        Me.PbmReceitaTextBox.Location = New System.Drawing.Point(213, 397)
        Me.PbmReceitaTextBox.MaxLength = 200
        Me.PbmReceitaTextBox.Name = "PbmReceitaTextBox"
        Me.PbmReceitaTextBox.Size = New System.Drawing.Size(42, 21)
        Me.PbmReceitaTextBox.TabIndex = 25
        '
        'Label334
        '
        Me.Label334.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label334.Location = New System.Drawing.Point(10, 399)
        Me.Label334.Name = "Label334"
        Me.Label334.Size = New System.Drawing.Size(197, 17)
        Me.Label334.TabIndex = 24
        Me.Label334.Text = "PBM com Receita"
        Me.Label334.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label328
        '
        Me.Label328.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label328.Location = New System.Drawing.Point(628, 364)
        Me.Label328.Name = "Label328"
        Me.Label328.Size = New System.Drawing.Size(60, 17)
        Me.Label328.TabIndex = 50
        Me.Label328.Text = "(S/N)"
        Me.Label328.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EntregaTextBox
        '
        Me.EntregaTextBox.Location = New System.Drawing.Point(563, 363)
        Me.EntregaTextBox.MaxLength = 200
        Me.EntregaTextBox.Name = "EntregaTextBox"
        Me.EntregaTextBox.Size = New System.Drawing.Size(56, 21)
        Me.EntregaTextBox.TabIndex = 49
        '
        'Label329
        '
        Me.Label329.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label329.Location = New System.Drawing.Point(383, 363)
        Me.Label329.Name = "Label329"
        Me.Label329.Size = New System.Drawing.Size(159, 17)
        Me.Label329.TabIndex = 48
        Me.Label329.Text = "Entrega"
        Me.Label329.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label311
        '
        Me.Label311.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label311.Location = New System.Drawing.Point(648, 165)
        Me.Label311.Name = "Label311"
        Me.Label311.Size = New System.Drawing.Size(60, 17)
        Me.Label311.TabIndex = 39
        Me.Label311.Text = "(S/N/P)"
        Me.Label311.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llblConfigurarNFeTerminal
        '
        Me.llblConfigurarNFeTerminal.AutoSize = True
        Me.llblConfigurarNFeTerminal.Location = New System.Drawing.Point(383, 403)
        Me.llblConfigurarNFeTerminal.Name = "llblConfigurarNFeTerminal"
        Me.llblConfigurarNFeTerminal.Size = New System.Drawing.Size(91, 15)
        Me.llblConfigurarNFeTerminal.TabIndex = 51
        Me.llblConfigurarNFeTerminal.TabStop = True
        Me.llblConfigurarNFeTerminal.Text = "Configurar NFe"
        '
        'llblConfigurarPBMTerminal
        '
        Me.llblConfigurarPBMTerminal.AutoSize = True
        Me.llblConfigurarPBMTerminal.Location = New System.Drawing.Point(511, 403)
        Me.llblConfigurarPBMTerminal.Name = "llblConfigurarPBMTerminal"
        Me.llblConfigurarPBMTerminal.Size = New System.Drawing.Size(96, 15)
        Me.llblConfigurarPBMTerminal.TabIndex = 52
        Me.llblConfigurarPBMTerminal.TabStop = True
        Me.llblConfigurarPBMTerminal.Text = "Configurar PBM"
        '
        'CarteiraTextBox
        '
        Me.CarteiraTextBox.Location = New System.Drawing.Point(213, 152)
        Me.CarteiraTextBox.MaxLength = 200
        Me.CarteiraTextBox.Name = "CarteiraTextBox"
        Me.CarteiraTextBox.Size = New System.Drawing.Size(157, 21)
        Me.CarteiraTextBox.TabIndex = 9
        '
        'Label181
        '
        Me.Label181.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label181.Location = New System.Drawing.Point(9, 156)
        Me.Label181.Name = "Label181"
        Me.Label181.Size = New System.Drawing.Size(197, 17)
        Me.Label181.TabIndex = 8
        Me.Label181.Text = "Carteira"
        Me.Label181.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TokenTextBox
        '
        Me.TokenTextBox.Location = New System.Drawing.Point(213, 206)
        Me.TokenTextBox.MaxLength = 200
        Me.TokenTextBox.Name = "TokenTextBox"
        Me.TokenTextBox.Size = New System.Drawing.Size(157, 21)
        Me.TokenTextBox.TabIndex = 13
        '
        'Label179
        '
        Me.Label179.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label179.Location = New System.Drawing.Point(10, 210)
        Me.Label179.Name = "Label179"
        Me.Label179.Size = New System.Drawing.Size(197, 17)
        Me.Label179.TabIndex = 12
        Me.Label179.Text = "Token"
        Me.Label179.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EnderecoApiTextBox
        '
        Me.EnderecoApiTextBox.Location = New System.Drawing.Point(213, 179)
        Me.EnderecoApiTextBox.MaxLength = 200
        Me.EnderecoApiTextBox.Name = "EnderecoApiTextBox"
        Me.EnderecoApiTextBox.Size = New System.Drawing.Size(157, 21)
        Me.EnderecoApiTextBox.TabIndex = 11
        '
        'ContaTextBox
        '
        Me.ContaTextBox.Location = New System.Drawing.Point(213, 127)
        Me.ContaTextBox.MaxLength = 200
        Me.ContaTextBox.Name = "ContaTextBox"
        Me.ContaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.ContaTextBox.TabIndex = 7
        '
        'AgenciaTextBox
        '
        Me.AgenciaTextBox.Location = New System.Drawing.Point(213, 101)
        Me.AgenciaTextBox.MaxLength = 200
        Me.AgenciaTextBox.Name = "AgenciaTextBox"
        Me.AgenciaTextBox.Size = New System.Drawing.Size(157, 21)
        Me.AgenciaTextBox.TabIndex = 5
        '
        'CodigoBancoTextBox
        '
        Me.CodigoBancoTextBox.Location = New System.Drawing.Point(213, 76)
        Me.CodigoBancoTextBox.MaxLength = 200
        Me.CodigoBancoTextBox.Name = "CodigoBancoTextBox"
        Me.CodigoBancoTextBox.Size = New System.Drawing.Size(157, 21)
        Me.CodigoBancoTextBox.TabIndex = 3
        '
        'Label174
        '
        Me.Label174.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label174.Location = New System.Drawing.Point(10, 183)
        Me.Label174.Name = "Label174"
        Me.Label174.Size = New System.Drawing.Size(197, 17)
        Me.Label174.TabIndex = 10
        Me.Label174.Text = "Endereço"
        Me.Label174.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label175
        '
        Me.Label175.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label175.Location = New System.Drawing.Point(10, 131)
        Me.Label175.Name = "Label175"
        Me.Label175.Size = New System.Drawing.Size(159, 17)
        Me.Label175.TabIndex = 6
        Me.Label175.Text = "Número da Conta"
        Me.Label175.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label176
        '
        Me.Label176.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label176.Location = New System.Drawing.Point(10, 105)
        Me.Label176.Name = "Label176"
        Me.Label176.Size = New System.Drawing.Size(159, 17)
        Me.Label176.TabIndex = 4
        Me.Label176.Text = "Agência"
        Me.Label176.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label177
        '
        Me.Label177.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label177.Location = New System.Drawing.Point(10, 80)
        Me.Label177.Name = "Label177"
        Me.Label177.Size = New System.Drawing.Size(159, 17)
        Me.Label177.TabIndex = 2
        Me.Label177.Text = "Código Banco"
        Me.Label177.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label178
        '
        Me.Label178.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label178.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label178.Location = New System.Drawing.Point(8, 48)
        Me.Label178.Name = "Label178"
        Me.Label178.Size = New System.Drawing.Size(362, 17)
        Me.Label178.TabIndex = 1
        Me.Label178.Text = "Boleto"
        Me.Label178.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VSemEstoqueTextBox
        '
        Me.VSemEstoqueTextBox.Location = New System.Drawing.Point(583, 164)
        Me.VSemEstoqueTextBox.MaxLength = 200
        Me.VSemEstoqueTextBox.Name = "VSemEstoqueTextBox"
        Me.VSemEstoqueTextBox.Size = New System.Drawing.Size(56, 21)
        Me.VSemEstoqueTextBox.TabIndex = 38
        '
        'Label203
        '
        Me.Label203.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label203.Location = New System.Drawing.Point(383, 164)
        Me.Label203.Name = "Label203"
        Me.Label203.Size = New System.Drawing.Size(159, 17)
        Me.Label203.TabIndex = 37
        Me.Label203.Text = "Venda sem Estoque"
        Me.Label203.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label202
        '
        Me.Label202.BackColor = System.Drawing.Color.Transparent
        Me.Label202.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label202.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label202.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label202.Location = New System.Drawing.Point(383, 138)
        Me.Label202.Name = "Label202"
        Me.Label202.Size = New System.Drawing.Size(357, 17)
        Me.Label202.TabIndex = 36
        Me.Label202.Text = "Geral"
        Me.Label202.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InformaProdutoTextBox
        '
        Me.InformaProdutoTextBox.Location = New System.Drawing.Point(583, 104)
        Me.InformaProdutoTextBox.MaxLength = 200
        Me.InformaProdutoTextBox.Name = "InformaProdutoTextBox"
        Me.InformaProdutoTextBox.Size = New System.Drawing.Size(159, 21)
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
        Me.InitializeComponentPart6()
    End Sub

End Class
