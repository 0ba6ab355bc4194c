Imports Almevik
Imports Sel001
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P052

    ''' <summary>
    ''' The promotion screen as 060's FormProduto opens it (New FormPrm001.FormPrm001, ShowDialog), played
    ''' through its keys against the SQL Server stand-in: a table typed in, its products from the selection
    ''' screen, the discount entered on the grid, F12 to save; what it writes is read back from the database.
    ''' </summary>
    Public Class PromocaoTests
        Implements IClassFixture(Of StandIn)

        Private Const Loja As String = "52"
        Private Const Produto As String = "5200001"
        Private ReadOnly oBanco As StandIn
        Private Shared ReadOnly oMostrados As New HashSet(Of Form)

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Runs the screen in the program's working folder, with one product of the store on sale at 15,00.</summary>
        Private Sub Abrir(ByVal acao As Action(Of Programa), ParamArray aPassos() As Roteiro.Passo)
            Dim oPrograma As New Programa(oBanco, Loja)
            Try
                oPrograma.Executar("DELETE FROM TB_PROMO_PRODUTO DELETE FROM TB_PROMO_LINHA DELETE FROM TB_PROMO_LOJA WHERE COD_PROMOCAO <> '0' DELETE FROM TB_PROMOCAO WHERE COD_PROMOCAO <> '0' " &
                                   "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = @LOJA) INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES (@LOJA, 'PROMO', 'M', 'SP') " &
                                   "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240320', IDE_CASAS_QUANTIDADE = 0, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE() WHERE COD_LOJA = @LOJA " &
                                   "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD " &
                                   "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_LINHA_PRODUTO) VALUES (@PROD, 'PROMO PRODUTO', '52') " &
                                   "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_PMU, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) " &
                                   "VALUES (@LOJA, @PROD, 10, 10, 50, 15, 1, 4, 'A')", "@PROD", Produto, "@LOJA", Loja)
                If acao IsNot Nothing Then acao(oPrograma)
                Roteiro.Durante(Function()
                                    Using oForm As New FormPrm001.FormPrm001
                                        AddHandler oForm.Shown, Sub() oMostrados.Add(oForm)
                                        Return oForm.ShowDialog()
                                    End Using
                                End Function, aPassos)
            Finally
                oPrograma.Dispose()
            End Try
        End Sub

        ''' <summary>A step on the promotion screen once it is shown (its Load already lets the timer in, and Shown clears the screen).</summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) oMostrados.Contains(f), .Faz = acao}
        End Function

        Private Shared Sub Texto(ByVal oForm As Form, ByVal sNome As String, ByVal sTexto As String)
            Roteiro.Controle(Of Control)(oForm, sNome).Text = sTexto
        End Sub

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            Return Roteiro.Controle(Of DataGridView)(oForm, "ProdutoDataGridView")
        End Function

        ''' <summary>The table code typed and Enter: a code not yet used offers a new table.</summary>
        Private Shared Function NovaTabela(ByVal sCodigo As String) As Roteiro.Passo()
            Return {Tela(Sub(f)
                             Texto(f, "Tabela1TextBox", sCodigo)
                             Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "Tabela1TextBox"), Keys.Enter)
                         End Sub),
                    Roteiro.Aviso("Inclui  Nova Tabela ?", "Yes")}
        End Function

        ''' <summary>The selection screen picks the store's product by its description.</summary>
        Private Shared Function Selecao() As Roteiro.Passo
            Return Roteiro.Na(Of FrmSel001)(Sub(f)
                                                Texto(f, "DescricaodeTextBox", "PROMO PRODUTO")
                                                Texto(f, "descricaoateTextBox", "PROMO PRODUTO")
                                                Roteiro.Tecla(f, Keys.F12)
                                            End Sub)
        End Function

        <Fact>
        Public Sub PromocaoPorProdutoGravadaComDescontoNaLoja()
            Dim dtPromo, dtProd, dtLoja As DataTable
            Abrir(Nothing,
                  NovaTabela("521").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Assert.Equal(1, Grade(f).Rows.Count)
                           Texto(f, "Tabela2TextBox", "SEMANA DO TESTE")
                           Texto(f, "InicioMaskedTextBox", "01/03/2024")
                           Texto(f, "FinalMaskedTextBox", "31/03/2024")
                           Roteiro.Tecla(f, Keys.F4)
                           Grade(f).CurrentCell.Value = 10D
                           Grade(f).CurrentRow.Cells("CHK").Value = True
                           Roteiro.Tecla(Grade(f), Keys.Enter)
                           Assert.Equal(13.5D, CDec(Grade(f).CurrentRow.Cells("Final").Value))
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Tela(Sub(f)
                           Assert.Equal("", Roteiro.Controle(Of Control)(f, "Tabela1TextBox").Text)
                           Roteiro.Tecla(f, Keys.Escape)
                       End Sub)}).ToArray)
            Using oCn As New Programa(oBanco, Loja)
                dtPromo = oCn.Executar("SELECT DSC_PROMOCAO, STATUS_PROMOCAO, FLAG_TABELA, FLAG_PROMOCAO, FLAG_SHARE, DTA_INIVAL, DTA_FIMVAL FROM TB_PROMOCAO WHERE COD_PROMOCAO = '521'")
                dtProd = oCn.Executar("SELECT COD_PRODUTO, NRO_DESCONTO, VLR_FINAL, STATUS_PRODUTO FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = '521'")
                dtLoja = oCn.Executar("SELECT COD_LOJA FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '521'")
            End Using
            Assert.Equal(1, dtPromo.Rows.Count)
            With dtPromo.Rows(0)
                Assert.Equal("SEMANA DO TESTE", .Item("DSC_PROMOCAO"))
                Assert.Equal("A|P|D|L", String.Join("|", .Item("STATUS_PROMOCAO"), .Item("FLAG_TABELA"), .Item("FLAG_PROMOCAO"), .Item("FLAG_SHARE")))
                Assert.Equal(New Date(2024, 3, 1), CDate(.Item("DTA_INIVAL")).Date)
                Assert.Equal(New Date(2024, 3, 31), CDate(.Item("DTA_FIMVAL")).Date)
            End With
            Assert.Equal(1, dtProd.Rows.Count)
            Assert.Equal(Produto, dtProd.Rows(0).Item("COD_PRODUTO"))
            Assert.Equal(10D, CDec(dtProd.Rows(0).Item("NRO_DESCONTO")))
            Assert.Equal(13.5D, CDec(dtProd.Rows(0).Item("VLR_FINAL")))
            Assert.Equal(Loja, dtLoja.Rows(0).Item("COD_LOJA"))
        End Sub

    End Class

End Namespace
