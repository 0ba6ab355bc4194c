' Drives the stand-alone note screens step by step, then checks the issued note in the database
' and in its authorised XML; a second test checks the fiscal rule query on its own. Quando and
' Enter build steps for Passos.Executar. Each step is a function of the form on top that returns
' True only once it has acted, and returns False while that form is of another type or not ready.
' A WinForms timer started with the dialog cancels both screens after 120 seconds, and the pt-BR
' culture set for the run is restored in Finally. Seeded rows are removed before insertion so
' reruns start from the same data.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Auxiliares.Publicas
Imports ClassNota
Imports Xunit

Namespace P008

    Partial Public Class NotaTests

        ''' <summary>A step for a form of type T once bPronto holds for it.</summary>
        Private Shared Function Quando(Of T As Form)(ByVal bPronto As Func(Of T, Boolean), ByVal acao As Action(Of T)) As Func(Of Form, Boolean)
            ' The form is checked by type first, so bPronto never sees a form it cannot handle;
            ' when either check fails nothing is done and False is returned.
            Return Function(f)
                       If Not TypeOf f Is T OrElse Not bPronto(CType(f, T)) Then Return False
                       acao(CType(f, T))
                       Return True
                   End Function
        End Function

        ''' <summary>Enter in the field once it has the focus (the screens' Enter reads the active control).</summary>
        Private Shared Function Enter(Of T As Form)(ByVal sCampo As String) As Func(Of Form, Boolean)
            Return Function(f)
                       If Not TypeOf f Is T Then Return False
                       Dim oCampo As Control = P043.Passos.Controle(Of Control)(f, sCampo)
                       ' Enter is pressed only when the field already has the focus: a first call
                       ' moves the focus and returns False, and a later call presses Enter.
                       If f.ActiveControl IsNot oCampo Then
                           oCampo.Focus()
                           Return False
                       End If
                       P043.Passos.Tecla(f, Keys.Enter)
                       Return True
                   End Function
        End Function

        ''' <summary>
        ''' A stand-alone note through Operação's Notas Avulsas (FormNotasAvulsas), issued through the
        ''' service: series, purpose and nature, the customer found by its code, a product found by its
        ''' code on the product screen (FormNAProdutos) with the CFOP and ICMS situation its register
        ''' leaves to the operator, F12 and the stock question; the note is authorised and recorded.
        ''' Both screens close only through their own F9, so past the steps' time limit they are let go.
        ''' </summary>
        <Fact>
        Public Sub NotaAvulsaAutorizadaEGravada()
            ' Seeds customer 000072 and product 7891000000017 (sale value 10, 30 in stock,
            ' classification P8); earlier notes for the customer's CNPJ are deleted so the Single
            ' query below finds exactly one.
            oLoja.Executa("DELETE FROM TB_NOTA WHERE NRO_CNPJ = '11444777000161' DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '000072' " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, FLAG_GERA_COD_DEPENDENTE, SENHA, STATUS_CLIENTE, " &
                          "CNPJ_CPF, INSC_ESTADUAL, NOME_LOGRADOURO, NRO_IMOVEL, BAIRRO, MUNICIPIO, NRO_CEP, UF, NRO_DDD, NRO_FONE) " &
                          "VALUES ('000072', 'PADARIA SOL', 'PADARIA SOL LTDA', 2, '20240101', 'N', '', 'A', '11444777000161', 'ISENTO', 'RUA BARAO', '10', 'CENTRO', 'CAMPINAS', '13010000', 'SP', '19', '32323232') " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000017' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '7891000000017' " &
                          "DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = 'P8' INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO) VALUES ('P8', '30049099') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO, DSC_CEST) VALUES ('7891000000017', 'DIPIRONA 500MG', 'CX', 'P8', '1300100') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('0001', '7891000000017', 8, 10, 1, 30, 'A')")
            ' Turns on the service issue option in online.ini in the store folder, so F12 sends
            ' the note for authorisation.
            objINI.VarIni("NFe Geral", "Habilitar Emissao de NFe Avulsas WS Invoicy", "S", Path.Combine(oLoja.Pasta, "online.ini"), "W")
            Dim sResposta As String = Nothing
            Dim oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
            ' Started before the screens open; the guard timer measures the 120 seconds from here.
            Dim oRelogio As Stopwatch = Stopwatch.StartNew
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Try
                ' A Windows.Forms.Timer raises Tick on the UI thread, so its handler can touch the
                ' open forms directly while the dialog runs.
                Using oTela As New FormNotasAvulsas, oGuarda As New Windows.Forms.Timer With {.Interval = 1000}
                    AddHandler oGuarda.Tick,
                        Sub()
                            If oRelogio.Elapsed.TotalSeconds < 120 Then Return
                            ' ToList copies OpenForms first, because closing a form removes it
                            ' from the live collection that would otherwise be iterated.
                            For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) TypeOf x Is FormNotasAvulsas OrElse TypeOf x Is FormNAProdutos).ToList
                                ' The private bClose field is looked up by name through
                                ' reflection; if it is renamed, GetField returns Nothing and this
                                ' line throws.
                                f.GetType.GetField("bClose", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, True)
                                f.DialogResult = DialogResult.Cancel
                            Next
                        End Sub
                    oGuarda.Start()
                    ' Each screen is ready once its Load has put the focus on its first field.
                    P043.Passos.Executar(Sub() oTela.ShowDialog(),
                        Quando(Of FormNotasAvulsas)(Function(f) f.ActiveControl Is P043.Passos.Controle(Of TextBox)(f, "TextBoxNatureza"),
                            Sub(f)
                                P043.Passos.Controle(Of TextBox)(f, "TextBoxSerie").Text = "1"
                                Dim oFinalidade As ComboBox = P043.Passos.Controle(Of ComboBox)(f, "ComboBoxFinalidadeEmissao")
                                ' FindString returns the first item that starts with "1 -", or -1
                                ' when none does, which leaves no purpose selected.
                                oFinalidade.SelectedIndex = oFinalidade.FindString("1 -")
                                P043.Passos.Controle(Of TextBox)(f, "TextBoxNatureza").Text = "VENDA"
                                P043.Passos.Controle(Of TabControl)(f, "TabControlDadosNFe").SelectedTab = P043.Passos.Controle(Of TabPage)(f, "TabPageDestinatario")
                                P043.Passos.Controle(Of RadioButton)(f, "RadioButtonCliente").Checked = True
                                ' Selecting the recipient tab and the customer option before
                                ' typing the code puts the field in the state the Enter step below
                                ' expects.
                                P043.Passos.Controle(Of TextBox)(f, "TextBoxDestinatario").Text = "000072"
                            End Sub),
                        Enter(Of FormNotasAvulsas)("TextBoxDestinatario"),
                        Quando(Of FormNotasAvulsas)(Function(f) P043.Passos.Controle(Of TextBox)(f, "TextBoxDocumento").Text <> "",
                            Sub(f)
                                ' TextBoxDocumento being filled shows the customer lookup has run;
                                ' the products tab is selected before ButtonProduto opens
                                ' FormNAProdutos.
                                P043.Passos.Controle(Of TabControl)(f, "TabControlDadosNFe").SelectedTab = P043.Passos.Controle(Of TabPage)(f, "TabPageProdutos")
                                P043.Passos.Clica(f, "ButtonProduto")
                            End Sub),
                        Quando(Of FormNAProdutos)(Function(f) f.ActiveControl Is P043.Passos.Controle(Of TextBox)(f, "TextBoxxProd"),
                            Sub(f) P043.Passos.Controle(Of TextBox)(f, "TextBoxxProd").Text = "7891000000017"),
                        Enter(Of FormNAProdutos)("TextBoxxProd"),
                        Quando(Of FormNAProdutos)(Function(f) P043.Passos.Controle(Of TextBox)(f, "TextBoxcProd").Text <> "",
                            Sub(f)
                                P043.Passos.Controle(Of TextBox)(f, "TextBoxCFOP").Text = "5102"
                                P043.Passos.Controle(Of TextBox)(f, "TextBoxSituacaoTributaria").Text = "00"
                                ' ButtonF12 adds the item; the next step waits until
                                ' ListViewProdutos holds exactly that one item before pressing the
                                ' note's F12.
                                P043.Passos.Clica(f, "ButtonF12")
                            End Sub),
                        Quando(Of FormNotasAvulsas)(Function(f) P043.Passos.Controle(Of ListView)(f, "ListViewProdutos").Items.Count = 1,
                            Sub(f) P043.Passos.Clica(f, "ButtonF12")),
                        P043.Passos.Responde("Esta Operação NÃO FARÁ Movimentação de Estoque !" & vbNewLine & "Confirma ?", "Yes"),
                        P043.Passos.Em(Of Auxiliares.FormMessage)(
                            Sub(f)
                                ' The first Label on FormMessage holds the service's answer;
                                ' Cancel is set through BeginInvoke so the form closes after this
                                ' step returns.
                                sResposta = f.Controls.OfType(Of Label).First.Text
                                f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
                            End Sub),
                        Quando(Of FormNotasAvulsas)(Function(f) P043.Passos.Controle(Of Button)(f, "ButtonF12").Enabled,
                            Sub(f) P043.Passos.Clica(f, "ButtonF9")))
                End Using
            Finally
                ' Runs even if a step throws, so a failed run cannot leave pt-BR on the thread for
                ' later tests.
                Thread.CurrentThread.CurrentCulture = oCultura
            End Try
            Assert.Equal("Autorizado o uso da NF-e", sResposta)
            ' Single fails if no note, or more than one, was recorded for the customer's CNPJ.
            Dim dr As DataRow = oLoja.Ler("SELECT NRO_NOTA, KEY_ELETRONICA, VLR_NOTA, NRO_CNPJ FROM TB_NOTA WHERE NRO_CNPJ = '11444777000161'").Rows.Cast(Of DataRow).Single
            Assert.Equal(10D, CDec(dr("VLR_NOTA")))
            ' The authorised file sits in the NFE folder under the store folder, named by the
            ' trimmed access key plus "-nfeProc.xml".
            Dim sXml As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "NFE", CStr(dr("KEY_ELETRONICA")).Trim & "-nfeProc.xml"))
            ' cStat 100 is the authorisation status in the returned XML, matching the message
            ' checked above.
            Assert.Contains("<cStat>100</cStat>", sXml)
            ' The product as the product screen gave it, with the operator's CFOP.
            Assert.Contains("<cProd>7891000000017</cProd>", sXml)
            Assert.Contains("<CFOP>5102</CFOP>", sXml)
            ' The TB_NFE row is found by the note number read from TB_NOTA, and must have status
            ' Q.
            Assert.Equal("Q", oLoja.Ler("SELECT STS_NFE FROM TB_NFE WHERE NRO_NFE = @N", "@N", dr("NRO_NOTA")).Rows(0)(0))
        End Sub

        ''' <summary>
        ''' The fiscal rule the product screen of a stand-alone note (FormNAProdutos.OperacaoFiscal) reads
        ''' for a product found by its classification's description: a rule kept for that very product in
        ''' TB_DADOS_OPERACAO comes before the classification's own one.
        ''' </summary>
        <Fact>
        Public Sub OperacaoFiscalDoProduto()
            ' Two rules for classification P8 are seeded: the classification's own rule in
            ' TB_OPERACAO_FISCAL (tributação T, CFOP 5102) and a product rule in TB_DADOS_OPERACAO
            ' (F, CFOP 5405).
            oLoja.Executa("DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = 'P8' INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO) VALUES ('P8', '30049099') " &
                          "DELETE FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = 'P8' DELETE FROM TB_DADOS_OPERACAO WHERE COD_CLASSIFICACAO = 'P8' " &
                          "INSERT INTO TB_OPERACAO_FISCAL (COD_CLASSIFICACAO, IDE_CFOP, COD_TRIBUTACAO, COD_SITUACAO, FLG_TIPO_OPERACAO, FLG_OPERACAO, PER_TRIBUTACAO, FLG_CGCPF, FLG_ESTADO, COD_LOJA) " &
                          "VALUES ('P8', 5102, 'T', '000', 'V', 'S', 18, 'S', 'D', '0001') " &
                          "INSERT INTO TB_DADOS_OPERACAO (COD_CLASSIFICACAO, COD_TRIBUTACAO, COD_SITUACAO, FLG_TIPO_OPERACAO, FLG_OPERACAO, PER_TRIBUTACAO, FLG_CGCPF, FLG_ESTADO, COD_LOJA, COD_PRODUTO, IDE_CFOP) " &
                          "VALUES ('P8', 'F', '060', 'V', 'S', 0, 'S', 'D', '0001', '7891000000017', 5405)")
            Dim dt As New DataTable
            ' The flag values passed are the same ones both seeded rows carry, so both rules could
            ' match and only their precedence decides the result.
            Dim oComando As New Conexao.GenericCommand(ClassComando.SelectOperacaoFiscal("30049099", "V", "S", "D", "S", "0001", "7891000000017", "SP"), Conexao.GenericCommand.GenericConnection)
            Try
                Assert.True(New Conexao.ADOSeven.GenericSql().GenericReadSql(dt, oComando, "TB_OPERACAO_FISCAL", Nothing, True))
            Finally
                ' Both rules are removed even when the read throws, so later tests see no P8 rule.
                oLoja.Executa("DELETE FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = 'P8' DELETE FROM TB_DADOS_OPERACAO WHERE COD_CLASSIFICACAO = 'P8'")
            End Try
            ' Assert.Single fails if both rules come back; the one row must carry the product's F,
            ' not the classification's T.
            Assert.Equal("F", Assert.Single(dt.Rows.Cast(Of DataRow))("COD_TRIBUTACAO").ToString)
        End Sub

    End Class

End Namespace
