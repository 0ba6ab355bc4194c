Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Gerência's own screens, reached from the menu behind the licence check.</summary>
    Public Class GerenciaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        Private Sub Abre(ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            Abrir({Liberado(), Botao("GerenciaButton"), Pronta(Of EvteVik.FormGerencia)(Sub(f) Passos.Clica(f, sBotao))}.
                  Concat(aTela).Concat({Fecha(Of EvteVik.FormGerencia)(), Sair()}).ToArray)
        End Sub

        ''' <summary>Relatórios opens the management reports' screen.</summary>
        <Fact>
        Public Sub RelatoriosAbre()
            Abre("RelatorioButton", Fecha(Of EvteVik.FormRelatorio)())
        End Sub

        ''' <summary>
        ''' Relatórios, Alteração de Preço: the products picked in the selection whose sale price
        ''' changed in the period reach the report viewer through the report's layout.
        ''' </summary>
        <Fact>
        Public Sub AlteracaoDePrecoMostraOProdutoAlterado()
            Dim sProduto As String = "P60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'PRECO NOVO TESTE') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_VENDA_ANTERIOR, VALOR_VENDA, DTA_ALTERACAO_VENDA, STATUS_PRODUTO, QTA_EMBALAGEM) " &
                    "VALUES ('0001', @PROD, 10, 12.5, @DATA, 'A', 1)", "@PROD", sProduto, "@DATA", Date.Now)
            Dim sRelatorio As String = Nothing
            Try
                Abre("RelatorioButton",
                     Pronta(Of EvteVik.FormRelatorio)(Sub(oTela)
                                                          Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(oTela, "RelatorioDataGrid")
                                                          oGrade.CurrentCell = oGrade.Rows(7).Cells(0)
                                                          Passos.Tecla(oTela, Keys.Enter)
                                                      End Sub),
                     Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                        Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "PRECO NOVO TESTE"
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                     Passos.Em(Of Almevik.FormDat002)(Sub(oData)
                                                          oData.InicioMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          oData.FinalMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          Passos.Tecla(oData.FinalMaskedTextBox, Keys.Enter)
                                                      End Sub),
                     Pronta(Of EvteVik.FormReport)(Sub(oTela)
                                                       sRelatorio = Passos.Controle(Of Microsoft.Reporting.WinForms.ReportViewer)(oTela, "ReportViewer1").Controls(0).Text
                                                       oTela.Close()
                                                   End Sub))
            Finally
                Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
            Assert.Contains(sProduto & " | PRECO NOVO TESTE", sRelatorio)
        End Sub

    End Class

End Namespace
