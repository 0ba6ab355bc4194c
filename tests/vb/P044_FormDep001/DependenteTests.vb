' Tests for the dependents of a credit customer. Each one gets a new P042.Loja, with dependent
' numbering turned on both in TB_EMPRESAS and in the in-memory company row. It also gets a second
' customer whose dependent already holds code 1. Tests either drive the dependent screens through
' P043.Passos or call their classes directly, then check rows through Dependentes or Loja.Ler.
' Dispose removes every row keyed by either customer code before it disposes the store and
' restores the culture.
Imports System.Globalization
Imports System.Threading
Imports Xunit

Namespace P044

    ''' <summary>
    ''' The dependents of a customer's credit account, as the customer register (040 FormCli001)
    ''' and the identification screens (056) open them, on a store against the SQL Server stand-in.
    ''' </summary>
    Public Class DependenteTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' Both codes are seven characters with distinct prefixes, so this test's rows never clash
        ''' with other tests'.
        ''' </summary>
        Private ReadOnly sCliente As String = "D" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Private ReadOnly sOutro As String = "E" & Guid.NewGuid.ToString("N").Substring(0, 6)

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            oLoja.Executa("UPDATE TB_EMPRESAS SET FLG_CODIGO_DEPENDENTE = 'A' WHERE COD_LOJA = '0001'")
            ' The UPDATE does not touch the company row already held in memory, so the same flag
            ' is set there as well.
            Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE") = "A"
            ' A store in use: another customer's dependent already holds a consumer code.
            oLoja.Executa("INSERT INTO TB_CONSUMIDOR_PRINC (COD_CLIENTE, COD_CONSUMIDOR) VALUES (@CLI, '0000100') " &
                          "INSERT INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, FLAG_BLOQUEIO, COD_DEPENDENTE) " &
                          "VALUES (@CLI, '0000100', '0000100', 'OUTRO', 'X', 0, 'A', '1')", "@CLI", sOutro)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The debit test uses sCliente as the sale and movement number, so the same @CLI
            ' parameter also clears its sales, data and items.
            oLoja.Executa("DELETE FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE IN (@CLI, @OUTRO) DELETE FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE IN (@CLI, @OUTRO) " &
                          "DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = @CLI DELETE FROM TB_DADOS_VENDAS WHERE NRO_VENDA = @CLI DELETE FROM TB_VENDAS WHERE NRO_VENDA = @CLI", "@CLI", sCliente, "@OUTRO", sOutro)
            ' Store disposal comes after the deletes, and the culture is restored last.
            oLoja.Dispose()
            Thread.CurrentThread.CurrentCulture = oCultura
        End Sub

        ''' <summary>A step on the dependent screen (a Friend class of its part).</summary>
        Private Shared Function NaTela(ByVal acao As Action(Of Form)) As Func(Of Form, Boolean)
            Return Function(oTopo)
                       ' Matched by type name, because the type can't be referenced from here.
                       If oTopo.GetType().Name <> "FormDep001" Then Return False
                       acao(oTopo)
                       Return True
                   End Function
        End Function

        Private Function Dependentes() As DataTable
            Return oLoja.Ler("SELECT COD_DEPENDENTE, NOME_CONSUMIDOR, FLAG_BLOQUEIO, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = @CLI", "@CLI", sCliente)
        End Function

        <Fact>
        Public Sub CadastroDoClienteRegistraUmDependente()
            Dim sCodDep As String = ""
            ' The screen closes only through F9; should a step fail, F9 ends it.
            Dim oSaida As New Windows.Forms.Timer With {.Interval = 35000}
            ' Finds open dependent screens by type name and clicks F9 on each through
            ' Passos.Clica.
            AddHandler oSaida.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "FormDep001").ToList.ForEach(Sub(f) P043.Passos.Clica(f, "f9Button"))
            oSaida.Start()
            P043.Passos.Executar(
                Sub()
                    ' The screen's whole dialog runs inside this constructor call; the timer plays
                    ' the steps until it returns.
                    Dim oTela As New FormDep001.FormHandle(Nothing, sCliente, sCodDep, "WRITE", "ADMIN", 0D, True, False, "O"c)
                End Sub,
                NaTela(Sub(f)
                           ' Code 1 is offered even though the other customer's dependent already
                           ' holds 1, so numbering here is per customer.
                           Assert.Equal("1", P043.Passos.Controle(Of Control)(f, "codigoMaskEdit").Text.Trim)
                           P043.Passos.Controle(Of TextBox)(f, "nomeTextBox").Text = "MARIA DA SILVA"
                           P043.Passos.Clica(f, "f12Button")
                       End Sub),
                P043.Passos.Responde("Gravar Alterações ?", "Yes"),
                NaTela(Sub(f) P043.Passos.Clica(f, "f9Button")))
            ' The dialog is over, so the F9 fallback is stopped before it can fire.
            oSaida.Dispose()
            Dim dt As DataTable = Dependentes()
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal("1", dt.Rows(0)("COD_DEPENDENTE").ToString.Trim)
            Assert.Equal("MARIA DA SILVA", dt.Rows(0)("NOME_CONSUMIDOR"))
            ' A new dependent starts unblocked ("A"), related to itself through equal consumer
            ' codes.
            Assert.Equal("A", dt.Rows(0)("FLAG_BLOQUEIO"))
            Assert.Equal(dt.Rows(0)("COD_CONSUMIDOR"), dt.Rows(0)("COD_CONSUMIDOR_RELAC"))
            ' The save also creates the principal consumer row under the same consumer code.
            Assert.Equal(1, oLoja.Ler("SELECT COD_CONSUMIDOR FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE = @CLI AND COD_CONSUMIDOR = @CONS", "@CLI", sCliente, "@CONS", dt.Rows(0)("COD_CONSUMIDOR")).Rows.Count)
        End Sub

        <Fact>
        Public Sub RecusarOCadastroDoDependenteNaoLocalizadoDevolveFalso()
            Dim sAutorizacao As String = "S"
            Dim drDep As DataRow = Nothing
            Dim bAchou As Boolean = True
            ' Answering No to the prompt returns False, leaves sAutorizacao as passed in, and
            ' writes no dependent.
            P043.Passos.Executar(
                Sub() bAchou = New FormDep001.Cadastro().Cadastrardep(Nothing, sAutorizacao, sCliente, "JOAO", drDep, Conexao.GenericCommand.GenericConnection),
                P043.Passos.Responde("Dependente Não Localizado, Cadastrar ?", "No"))
            Assert.False(bAchou)
            Assert.Equal("S", sAutorizacao)
            Assert.Equal(0, Dependentes().Rows.Count)
        End Sub

        ''' <summary>The purge of the dependent on screen leaves the customer's other excluded dependents.</summary>
        <Fact>
        Public Sub LimpezaDoDependenteApagaSoEle()
            ' Two excluded ("E") dependents of the same customer; the screen below opens on the
            ' first.
            For Each aDep As String() In {({"0000201", "ANA", "1"}), ({"0000202", "RUI", "2"})}
                oLoja.Executa("INSERT INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, FLAG_BLOQUEIO, COD_DEPENDENTE) " &
                              "VALUES (@CLI, @CONS, @CONS, @NOME, 'X', 0, 'E', @DEP)", "@CLI", sCliente, "@CONS", aDep(0), "@NOME", aDep(1), "@DEP", aDep(2))
            Next
            Dim oForm As New FormDep001.FormLdep001 With {.CodCli = sCliente, .CodCon = "0000201", .sUser = "ADMIN"}
            P043.Passos.Executar(Sub() oForm.ShowDialog(), P043.Passos.Em(Of FormDep001.FormLdep001)(Sub(f) P043.Passos.Clica(f, "F12Button")))
            ' Only the dependent the screen was not opened on remains.
            Assert.Equal({"0000202"}, Dependentes().Rows.Cast(Of DataRow).Select(Function(r) r("COD_CONSUMIDOR").ToString))
        End Sub

        ''' <summary>The debit column of the dependents' report: the consumer's open sales less their discounts, not another consumer's.</summary>
        <Fact>
        Public Sub DebitoDoDependenteSaoAsVendasEmAbertoMenosOsDescontos()
            Dim dHora As New Date(2024, 4, 29, 10, 0, 0)
            ' Consumer 0000001 has a 100 sale with a 10 till discount; consumer 0000002 has a 40
            ' sale with a 5 till discount. Each item also carries a discount of 1.
            For Each aVenda As Object() In {New Object() {"0000001", 100D, 10D}, New Object() {"0000002", 40D, 5D}}
                oLoja.Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES (@CLI, @HORA, @CONS, 'A', @VALOR) " &
                              "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES (@CLI, @HORA, @CONS, 'A', 'I', @CLI, @CONS) " &
                              "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, VLR_DESC_CAIXA, VLR_DESC_1, STS_ITEM_MOVIMENTACAO) " &
                              "VALUES (@CONS, '7891', @CLI, 'V', @HORA, 1, @DESC, 1, 'A')",
                              "@CLI", sCliente, "@HORA", dHora, "@CONS", aVenda(0), "@VALOR", aVenda(1), "@DESC", aVenda(2))
            Next
            Dim sDebito As String = Nothing
            Dim oValores As New FormDep001.ClassComun.VlrStruct
            ' For consumer 0000001: balance 100, charges 10 + 1 = 11, debit 100 − 11 = 89, shown
            ' in pt-BR as "89,00". The other consumer's 40 and 5 stay out.
            FormDep001.ClassComun.AtualizaValores(sDebito, oValores, sCliente, "0000001", True)
            Assert.Equal(100D, oValores.dSaldo)
            Assert.Equal(11D, oValores.dEncargo)
            Assert.Equal("89,00", sDebito.Trim)
        End Sub

    End Class

End Namespace
