' Opens the price lookup screen as a modal dialog, scripts it through Passos and checks what it
' shows for products seeded in the LOJA database. xUnit creates a new instance for each test, so
' the constructor's setup runs before every test. That setup sets pt-BR culture for the comma
' decimals the labels show. It makes a temp folder the current directory, holding the Dados.cfg
' and online.ini the screen connects from. It also resets the product and promotion tables and
' seeds three products. Dispose restores the folder and culture. Consultar turns a list of
' searches into Passos steps and returns one "text|DevLabel|ValorLabel" line per search.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Almevik
Imports Auxiliares.Publicas
Imports Conexao
Imports Tests.P003
Imports Tests.P043
Imports Xunit

Namespace P022

    ''' <summary>
    ''' The counter's price lookup (Consulta.FormConsulta) as the point of sale opens it: it connects
    ''' itself from the store's Dados.cfg, asks whether to show promotions, and looks a product up on
    ''' Enter, against the SQL Server stand-in.
    ''' </summary>
    Public Class ConsultaTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "consulta_" & Guid.NewGuid.ToString("N"))
        ''' <summary>
        ''' The current directory and culture are captured when the fields initialize, before the
        ''' constructor changes them, so Dispose can restore them.
        ''' </summary>
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        Private ReadOnly oSql As New ADOSeven.GenericSql

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            ' pt-BR formats 10 as "10,00", the form that every expected label value uses.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Assert.True(oBanco.Estruturar())
            Directory.CreateDirectory(sPasta)
            ' The screen reads its settings from files in the current directory, so this folder
            ' must be current before the screen opens.
            Environment.CurrentDirectory = sPasta
            Dim sDados As String = Path.Combine(sPasta, "Dados.cfg")
            ' Each IXROVEL key is written through Cript with 'X'; the IP key carries host and port
            ' together as one value.
            For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                objINI.VarIni("IXROVEL", aChave(0), objAUX.Cript(aChave(1), "X"c), sDados, "W")
            Next
            objINI.VarIni("Contrato", "Loja", "0001", sDados, "W")
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")
            ' Every test starts from the same products. The deletes clear what an earlier test
            ' left in the shared LOJA database, the company row is inserted only if missing, and
            ' its billing date and decimal settings are set on every run. Product 100 has a
            ' barcode, 200 a 10 percent discount and 300 a 3,00 discount.
            Executa("DELETE FROM TB_PRODUTO_ESTOQUE DELETE FROM TB_PRODUTO_BASICO DELETE FROM TB_CODIGO_ALTERNATIVO " &
                    "DELETE FROM TB_PROMOCAO DELETE FROM TB_PROMO_PRODUTO DELETE FROM TB_PROMO_LOJA " &
                    "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240315', IDE_CASAS_QUANTIDADE = 3, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE() " &
                    "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES ('100', 'DIPIRONA 500MG', 'UN') " &
                    "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES ('200', 'PARACETAMOL 750MG', 'UN') " &
                    "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES ('300', 'PARACETAMOL GOTAS', 'FR') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE) VALUES ('100', '0001', 10, 5) " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, PORCENTO_DESCONTO) VALUES ('200', '0001', 20, 5, 10) " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, VALOR_DESCONTO_1) VALUES ('300', '0001', 15, 5, 3) " &
                    "INSERT INTO TB_CODIGO_ALTERNATIVO (COD_PRODUTO, COD_ALTERNATIVO, COD_LOJA) VALUES ('100', '7891000100103', '0001')")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.CurrentDirectory = sAnterior
            Thread.CurrentThread.CurrentCulture = oCultura
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

        Private Sub Executa(ByVal sTexto As String)
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False, False, True, False))
            End Using
        End Sub

        ''' <summary>Opens the screen as FormCaixa does, answers the promotion question, then runs each lookup and reads the screen.</summary>
        Private Shared Function Consultar(ByVal bPromo As Boolean, ByVal aBuscas() As String, ParamArray aRespostas() As Func(Of Form, Boolean)) As List(Of String)
            Dim lTelas As New List(Of String)
            ' The promotion question is the first dialog, so its answer heads the step list.
            Dim lPassos As New List(Of Func(Of Form, Boolean)) From {Passos.Responde("Valor com Promoção ?", If(bPromo, "Yes", "No"))}
            For Each sBusca As String In aBuscas
                lPassos.Add(Passos.Em(Of Consulta.FormConsulta)(
                            Sub(oForm)
                                Dim oTexto = Tela.Controle(Of TextBox)(oForm, "ProdutoTextBox")
                                oTexto.Text = sBusca
                                ' BeginInvoke queues Enter on the form's message loop, so this
                                ' step returns at once. A dialog the lookup opens, such as the
                                ' not-found message or the product list, can then be handled by a
                                ' later step. The labels are read only after Tela.Tecla returns.
                                oForm.BeginInvoke(New Action(Sub()
                                                                 Tela.Tecla(oTexto, Keys.Enter)
                                                                 lTelas.Add(oTexto.Text & "|" & Tela.Controle(Of Label)(oForm, "DevLabel").Text & "|" & Tela.Controle(Of Label)(oForm, "ValorLabel").Text)
                                                             End Sub))
                            End Sub))
            Next
            ' Extra answers are placed after all searches and before the closing F9.
            lPassos.AddRange(aRespostas)
            ' The last step presses F9 in the product box, so the dialog ends and Passos.Executar
            ' can return.
            lPassos.Add(Passos.Em(Of Consulta.FormConsulta)(Sub(oForm) oForm.BeginInvoke(New Action(Sub() Tela.Tecla(Tela.Controle(Of TextBox)(oForm, "ProdutoTextBox"), Keys.F9)))))
            Using oForm As New Consulta.FormConsulta
                Passos.Executar(Sub() oForm.ShowDialog(), lPassos.ToArray)
            End Using
            Return lTelas
        End Function

        <Fact>
        Public Sub ProdutoPeloCodigoPeloCodigoDeBarrasEPeloNome()
            ' The code, the barcode and a lowercase partial name all reach product 100; with no
            ' promotion, DevLabel stays 0,00.
            Dim lTelas = Consultar(False, {"100", "7891000100103", "dipi"})
            Assert.Equal({"DIPIRONA 500MG|0,00|10,00", "DIPIRONA 500MG|0,00|10,00", "DIPIRONA 500MG|0,00|10,00"}, lTelas.ToArray)
        End Sub

        <Fact>
        Public Sub DescontoDoProdutoSemPromocaoPercentualAntesDoValor()
            ' 10 percent off 20,00; 3,00 off 15,00.
            Dim lTelas = Consultar(False, {"200", "300"})
            ' Only the name and the final price are compared here.
            Assert.Equal({"PARACETAMOL 750MG", "PARACETAMOL GOTAS"}, lTelas.Select(Function(s) s.Split("|"c)(0)).ToArray)
            Assert.Equal({"18,00", "12,00"}, lTelas.Select(Function(s) s.Split("|"c)(2)).ToArray)
        End Sub

        <Fact>
        Public Sub PromocaoEmVigorNaDataDeFaturamentoMostraDeEPor()
            ' Promotion 1 covers the billing date set in the constructor and is linked to store
            ' 0001. Promotion 2 ends before that date and has no store row, so its lower price of
            ' 5 is not used.
            Executa("INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_SHARE) VALUES ('1', 'MARCO', '20240301', '20240315', 'A', 'L') " &
                    "INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_SHARE) VALUES ('2', 'VENCIDA', '20240101', '20240131', 'A', 'M') " &
                    "INSERT INTO TB_PROMO_LOJA (COD_PROMOCAO, COD_LOJA) VALUES ('1', '0001') " &
                    "INSERT INTO TB_PROMO_PRODUTO (COD_PROMOCAO, COD_PRODUTO, VLR_FINAL, QTD_COMPRE, QTD_PAGUE) VALUES ('1', '100', 8, 0, 0) " &
                    "INSERT INTO TB_PROMO_PRODUTO (COD_PROMOCAO, COD_PRODUTO, VLR_FINAL, QTD_COMPRE, QTD_PAGUE) VALUES ('2', '100', 5, 0, 0)")
            ' In promotion mode, DevLabel shows the normal 10,00 and ValorLabel shows the
            ' promotion's VLR_FINAL of 8,00.
            Assert.Equal({"DIPIRONA 500MG|10,00|8,00"}, Consultar(True, {"100"}).ToArray)
            ' Without promotion mode the same product shows its own price.
            Assert.Equal("10,00", Consultar(False, {"100"})(0).Split("|"c)(2))
        End Sub

        <Fact>
        Public Sub ProdutoInexistenteAvisaELimpaATela()
            ' 999 matches nothing. The not-found message is answered with OK, and the screen read
            ' after it has empty text and zero values.
            Dim lTelas = Consultar(False, {"999"}, Passos.Responde("Produto não Localizado", "OK"))
            Assert.Equal({"|0,00|0,00"}, lTelas.ToArray)
        End Sub

        <Fact>
        Public Sub VariosProdutosPeloNomeEscolhidosNaLista()
            ' PARA matches products 200 and 300, so the lookup opens a list to choose from.
            Dim lTelas = Consultar(False, {"PARA"},
                                   Passos.Em(Of FormbrowsePrd)(Sub(oLista)
                                                                   Dim oGrade = Tela.Controle(Of DataGridView)(oLista, "DataGrid")
                                                                   Assert.Equal(2, oGrade.Rows.Count)
                                                                   ' Enter on the second row chooses it; the test
                                                                   ' expects that row to be PARACETAMOL GOTAS.
                                                                   oGrade.CurrentCell = oGrade.Rows(1).Cells("DSC_PRODUTO")
                                                                   Tela.Tecla(oGrade, Keys.Enter)
                                                               End Sub))
            Assert.Equal("PARACETAMOL GOTAS", lTelas(0).Split("|"c)(0))
        End Sub

    End Class

End Namespace
