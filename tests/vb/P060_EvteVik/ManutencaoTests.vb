' Tests that walk the Manutenção sub-menu of the FormEvteVik menu with the licence block lifted,
' one test per button. Each builds its run through Abre, which chains the fixed steps (unblock the
' menu, open Manutenção, click the button) with the test's own screen steps and the closing ones.
' The steps are played in order on whichever form is on top. Tests that change data put their rows
' in first and, where they use generated codes, delete them in a Finally block. They then read the
' result back through Ler or from the exported file.
Imports System.IO
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Manutenção's own screens, reached from the menu as the user does (it opens on a blocked licence too).</summary>
    Public Class ManutencaoTests
        Inherits Programa

        ''' <summary>
        ''' True asks the base class for a configured working folder, with a Dados.cfg that points
        ''' at the fixture's database and store 0001.
        ''' </summary>
        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' The screen steps in aTela run between opening the sub-menu and closing it, so they must
        ''' leave the sub-menu on top again when they end.
        ''' </summary>
        Private Sub Abre(ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            ' Order matters: Liberado must clear _bBloqueado before the Manutenção button is
            ' clicked. Fecha then presses F9 on FormManutencao, and Sair closes the menu through
            ' its button.
            Abrir({Liberado(), Botao("ConfiguracaoButton"), Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, sBotao))}.
                  Concat(aTela).Concat({Fecha(Of EvteVik.FormManutencao)(), Sair()}).ToArray)
        End Sub

        ''' <summary>Sistema: a setting changed on the screen and saved with F12 lands in TB_CONFIGURACAO.</summary>
        <Fact>
        Public Sub SistemaGravaAConfiguracao()
            Abre("SistemaButtonRedim",
                 Pronta(Of EvteVik.FormSistema)(Sub(oTela)
                                                    ' The "30" comes from the GravaConfig call in the
                                                    ' base constructor, so this also checks that the
                                                    ' screen loads the stored setting.
                                                    Assert.Equal("30", Passos.Controle(Of ZenreRa.TEdit)(oTela, "TEditDuracaoTelaLogin").Text)
                                                    Passos.Controle(Of ZenreRa.TEdit)(oTela, "TEditDuracaoTelaLogin").Text = "45"
                                                    ' F12 asks for confirmation; the next step answers
                                                    ' that question with Yes, and only then is the row
                                                    ' written.
                                                    Passos.Clica(oTela, "F12Button")
                                                End Sub),
                 Passos.Responde("Deseja Gravar as Alterações?", "Yes"),
                 Fecha(Of EvteVik.FormSistema)())
            ' The query filters on the same store, section, key and type "1" that GravaConfig
            ' used, so Rows(0) is the single row the screen just saved.
            Assert.Equal("45", Ler("SELECT DSC_VALOR FROM TB_CONFIGURACAO WHERE COD_LOJA = '0001' AND DSC_SECAO = 'GERAL' AND DSC_CHAVE = 'DURACAO TELA LOGIN' AND FLG_TIPO = '1'").Rows(0)(0).ToString)
        End Sub

        ''' <summary>Banco de Dados: the connection settings (038).</summary>
        <Fact>
        Public Sub BancoDeDadosAbreAsConfiguracoes()
            ' The screen is only reached and left through its F9 button; nothing is saved or
            ' checked.
            Abre("DadosButtonRedim", Pronta(Of OnDados.FormOnline)(Sub(f) Passos.Clica(f, "F9Button")))
        End Sub

        ''' <summary>Lojas: the stores' register (061).</summary>
        <Fact>
        Public Sub LojasAbre()
            ' Fechada closes the register with Close(), the way the title bar does, instead of
            ' with a key.
            Abre("LojaButtonRedim", Fechada(Of Lojas.FormLojas)())
        End Sub

        ''' <summary>Parâmetros: the parameters' screen (049).</summary>
        <Fact>
        Public Sub ParametrosAbre()
            Abre("ParametroButtonRedim", Fechada(Of Configuracao_Parametro.FormPar001)())
        End Sub

        ''' <summary>Sistema, Configurar NFe: with the NF-e service active for the store, its settings screen (008).</summary>
        <Fact>
        Public Sub SistemaAbreAConfiguracaoNFe()
            ' Deleting first leaves exactly one active ('A') NF-e row for store 0001, whatever
            ' earlier runs left. The screen's link depends on that row.
            Executa("DELETE FROM TB_NFE_CAD WHERE COD_LOJA = '0001' INSERT INTO TB_NFE_CAD (COD_NFE, DSC_NFE, STATUS_NFE, DSC_DESCRICAO, DTA_ULT_ALTERACAO, COD_LOJA) VALUES ('I', 'Invoicy WS', 'A', '', GETDATE(), '0001')")
            ' The protected OnLinkClicked is invoked by reflection and posted with BeginInvoke.
            ' This lets the step return before the modal FormConfigNFe opens, so that screen is
            ' handled by the next step.
            Abre("SistemaButtonRedim",
                 Pronta(Of EvteVik.FormSistema)(Sub(f) f.BeginInvoke(New Action(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Passos.Controle(Of LinkLabel)(f, "llblConfigurarNFe"), {New LinkLabelLinkClickedEventArgs(Nothing)})))),
                 Pronta(Of ClassNota.FormConfigNFe)(Sub(f) Passos.Clica(f, "F9Button")),
                 Fecha(Of EvteVik.FormSistema)())
        End Sub

        ''' <summary>Limpeza opens on the store it cleans.</summary>
        <Fact>
        Public Sub LimpezaAbreNaLoja()
            ' "0001 - CENTRO" is the code and name that the base constructor inserts into
            ' TB_EMPRESAS.
            Abre("LimpezaButtonRedim", Fecha(Of EvteVik.FormLimpeza)(Sub(oTela) Assert.Equal("Limpeza de Banco de Dados (0001 - CENTRO)", oTela.Text)))
        End Sub

        ''' <summary>Conciliação opens the stock adjustment screen.</summary>
        <Fact>
        Public Sub ConciliacaoAbreOAcerto()
            Abre("ConciliacaoButtonRedim", Fecha(Of EvteVik.FormAcerto)())
        End Sub

        ''' <summary>
        ''' Inativação: a product without stock that the selection picks comes listed and marked;
        ''' F12 leaves it excluded from the store's stock.
        ''' </summary>
        <Fact>
        Public Sub InativacaoExcluiOsProdutosMarcados()
            ' "I60" plus nine hex digits of a new Guid gives a 12-character code, so repeated runs
            ' never reuse a product.
            Dim sProduto As String = "I60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            ' The product has zero stock and status 'A', which is the kind of product the
            ' inactivation selection is expected to list.
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'INATIVO TESTE') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('0001', @PROD, 0, 'A')", "@PROD", sProduto)
            ' The Try starts after the insert, so the Finally cleanup runs even when a screen step
            ' or an assertion fails.
            Try
                Abre("InativaButtonRedim",
                     Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                        ' The selection is narrowed by the unique
                                                        ' description, so no other product in the database
                                                        ' can reach the grid.
                                                        Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "INATIVO TESTE"
                                                        Passos.Controle(Of Control)(f, "DiasNVdaTextBox").Text = "30"
                                                        Passos.Controle(Of Control)(f, "DiasCpaTextBox").Text = "30"
                                                        ' F12 on the selection runs it and hands the result
                                                        ' to FormInativa, which the next step waits for.
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                     Pronta(Of EvteVik.FormInativa)(Sub(oTela)
                                                        Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(oTela, "ProdutoDataGridView")
                                                        ' This asserts the whole sequence of first-column
                                                        ' values, so the grid must list exactly this one
                                                        ' product.
                                                        Assert.Equal({sProduto}, oGrade.Rows.Cast(Of DataGridViewRow).Select(Function(l) CStr(l.Cells(0).Value)))
                                                        Passos.Clica(oTela, "F12Button")
                                                    End Sub))
                ' After F12 the stock row's status is expected to be "E" instead of the inserted
                ' "A".
                Assert.Equal("E", Ler("SELECT STATUS_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '0001' AND COD_PRODUTO = '" & sProduto & "'").Rows(0)(0).ToString)
            Finally
                ' This removes both inserted rows by the generated code, the stock row first.
                Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
        End Sub

        ''' <summary>
        ''' Inativação, Data em Branco: the listed product, with neither sale nor purchase, is unmarked and the
        ''' selected count follows it down to 0.
        ''' </summary>
        <Fact>
        Public Sub InativacaoDataEmBrancoDesmarcaEConta()
            Dim sProduto As String = "I60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'INATIVO DATA') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('0001', @PROD, 0, 'A')", "@PROD", sProduto)
            Try
                ' This uses the same selection as the previous test, with its own description
                ' "INATIVO DATA" so the two tests do not pick each other's product.
                Abre("InativaButtonRedim",
                     Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                        Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "INATIVO DATA"
                                                        Passos.Controle(Of Control)(f, "DiasNVdaTextBox").Text = "30"
                                                        Passos.Controle(Of Control)(f, "DiasCpaTextBox").Text = "30"
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                     Pronta(Of EvteVik.FormInativa)(Sub(oTela) Passos.Clica(oTela, "DataButton")),
                     Fecha(Of EvteVik.FormInativa)(Sub(oTela)
                                                       ' Column 4 is the mark column, which DataButton
                                                       ' cleared for a product with neither sale nor
                                                       ' purchase.
                                                       Assert.False(CBool(Passos.Controle(Of DataGridView)(oTela, "ProdutoDataGridView").Rows(0).Cells(4).Value))
                                                       ' With the only row unmarked, the selected count
                                                       ' label reads "0". Fecha then presses F9 to leave.
                                                       Assert.Equal("0", Passos.Controle(Of Label)(oTela, "QtdSelecionadoLabel").Text)
                                                   End Sub))
            Finally
                Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
        End Sub

        ''' <summary>
        ''' Exportar: the FEBRAFAR file for the day, written in the folder of the store's FEBRAFAR setting,
        ''' holds the store's sale of that day: its line begins with the store (no customer) and the product sold.
        ''' </summary>
        <Fact>
        Public Sub ExportarGravaOArquivoDaVenda()
            ' This gives "X" plus six digits, for example "X123456". The same value serves as the
            ' sale number and as the product code.
            Dim sVenda As String = "X" & New Random().Next(100000, 999999)
            ' The file name below uses the day as yyyyMMdd twice, because the export range starts
            ' and ends today.
            Dim sDia As String = Date.Today.ToString("yyyyMMdd")
            ' The sale is stamped at 10:00 today so it falls inside today's range. The item sells
            ' 3 at 5 for a net of 15. The appended GravaConfig points the FEBRAFAR destination
            ' folder at the test's own "febrafar" folder.
            Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, NRO_ORCAMENTO, DTA_ORCAMENTO) VALUES (@VENDA, @DATA, '0001', 'A', @VENDA, @DATA) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, DSC_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, STS_ITEM_MOVIMENTACAO) " &
                    "VALUES ('0001', @VENDA, 'EXPORTA TESTE', @VENDA, 'V', @DATA, 1, 3, 5, 15, 'A') " &
                    EvteVik.LandeZaOn.GravaConfig("0001", "FEBRAFAR", "DIRETORIO DESTINO DO ARQUIVO GERADO", "1", "", Arquivo("febrafar"), Usuario),
                    "@VENDA", sVenda, "@DATA", Date.Today.AddHours(10))
            ' The expected path is the store code followed by the start and end days, for example
            ' FEBRAFAR_0001_<day>_<day>.txt.
            Dim sGerado As String = Path.Combine(Arquivo("febrafar"), "FEBRAFAR_0001_" & sDia & "_" & sDia & ".txt")
            ' The folder is created before the export, which writes into it.
            Directory.CreateDirectory(Arquivo("febrafar"))
            Try
                Abre("ExportarButtonRedim",
                     Pronta(Of EvteVik.FormExportar)(Sub(oTela)
                                                         ' Picking FEBRAFAR in the combo selects the layout;
                                                         ' F12 then opens the date screen that the next step
                                                         ' fills.
                                                         Passos.Controle(Of ComboBox)(oTela, "TipoComboBox").SelectedItem = "FEBRAFAR"
                                                         Passos.Tecla(oTela, Keys.F12)
                                                     End Sub),
                     Passos.Em(Of Almevik.FormDat002)(Sub(oData)
                                                          oData.InicioMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          oData.FinalMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          ' Enter on the final date confirms the range. The
                                                          ' program then reports the written path, which the
                                                          ' next step must match exactly.
                                                          Passos.Tecla(oData.FinalMaskedTextBox, Keys.Enter)
                                                      End Sub),
                     Passos.Responde("Arquivo Gerado:" & vbNewLine & sGerado, "OK"),
                     Fecha(Of EvteVik.FormExportar)())
                ' Single requires the file to hold exactly one line: the store, then the sale's
                ' product code and description.
                Assert.Contains("0001;" & sVenda & ";EXPORTA TESTE;", File.ReadAllLines(sGerado).Single)
            Finally
                ' This also deletes the FEBRAFAR setting, so later tests do not inherit the
                ' destination folder.
                Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = @VENDA DELETE FROM TB_VENDAS WHERE NRO_VENDA = @VENDA DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'FEBRAFAR'", "@VENDA", sVenda)
            End Try
        End Sub

    End Class

End Namespace
