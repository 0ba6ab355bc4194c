' Drives the delivery form through its keys against a database seeded in the constructor, then
' reads the tables back to check what each key wrote. The constructor switches the thread to
' pt-BR, builds the structure, points GenericCommand at this test's connection, sets store 0001,
' user C1 and the billing date, and seeds one sale with its delivery, payments, register and
' items. Dispose closes the connection and restores the culture. Entregas opens the form with the
' menu or checkout flags and plays step functions in order, built by Tecla and Linhas, and each
' test then queries the tables through Ler.
Imports System.Globalization
Imports System.Threading
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Tests.P003
Imports Tests.P043
Imports Tests.P021Banco
Imports Xunit

Namespace P028

    ''' <summary>
    ''' The delivery screen (Entregas.FormEntregas) as the menu and the checkout open it, on one
    ''' delivery sale of 15/03/2024 paid 30,00 in cash and 20,00 by card, against the SQL Server
    ''' stand-in.
    ''' </summary>
    Public Class EntregasTests
        Implements IClassFixture(Of StandIn), IDisposable

        Private ReadOnly oCn As Object
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>
        ''' Captured before the constructor changes the culture, so that Dispose can put the
        ''' thread's own culture back for whatever runs next on this thread.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oBanco As StandIn)
            ' pt-BR gives day/month date order and a comma decimal separator to anything the form
            ' formats or parses during the test.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            ' Shared static state, assigned so that it refers to the connection seeded below;
            ' Dispose closes that connection but does not reset this field.
            GenericCommand.GenericConnection = oCn
            ProPublicas.sCodLoja = "0001"
            ProPublicas.sUser = "C1"
            Dim dt As New DataTable
            dt.Columns.Add("DTA_FATURAMENTO", GetType(Date))
            ' drEmpresa gets a row holding only DTA_FATURAMENTO, 15/03/2024, the same day as the
            ' seeded sale, its delivery and the register opening.
            Publicas.drEmpresa = dt.Rows.Add(New Date(2024, 3, 15))
            ' One batch whose statements are only separated by spaces. It clears the tables the
            ' form writes, so every test starts alike, then seeds deliverer E1 (FLG_ENTREGADOR
            ' 'S') and cashier C1 (not a deliverer), and sale 000001 of 50 tied to quote 10 and
            ' its address. The two payments of 30 (method 1) and 20 (method 3) add up to the sale
            ' value, C1's register opens with balance 100 and every outflow at 0, and of the two
            ' items only the second has FLG_CONTROLE 'S'.
            Executa("DELETE FROM TB_VENDAS DELETE FROM TB_ENTREGAS DELETE FROM TB_PAGAMENTOS DELETE FROM TB_CAIXA DELETE FROM TB_DADOS_CAIXA DELETE FROM TB_ITENS_MOVIMENTACAO " &
                    "DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA IN ('E1', 'C1') " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, FLG_ENTREGADOR) VALUES ('E1', 'JOAO', 'A', 'S') " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, FLG_ENTREGADOR) VALUES ('C1', 'ANA', 'A', 'N') " &
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, NRO_ORCAMENTO, DTA_ORCAMENTO) " &
                    "VALUES ('000001', '20240315 10:00:00', '0001', 'A', 50, 'C1', '10', '20240315 09:50:00') " &
                    "INSERT INTO TB_ENTREGAS (COD_LOJA, DTA_ORCAMENTO, NRO_ORCAMENTO, DSC_ENDERECO) VALUES ('0001', '20240315 09:50:00', '10', 'RUA DAS FLORES') " &
                    "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO) VALUES ('000001', '0001', '20240315 10:00:00', 1, 1, 30) " &
                    "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO) VALUES ('000001', '0001', '20240315 10:00:00', 2, 3, 20) " &
                    "INSERT INTO TB_DADOS_CAIXA (COD_LOJA, COD_USUARIO_SISTEMA, DTA_ABERTURA, VLR_SALDO, VLR_DINHEIRO_SAIDA, VLR_CARTAO_SAIDA, VLR_CHEQUE_SAIDA, VLR_CARTAOON_SAIDA, " &
                    "VLR_CONVENIO_SAIDA, VLR_CLIENTE_SAIDA, VLR_CORRENTE_SAIDA, VLR_OUTROS_SAIDA) VALUES ('0001', 'C1', '20240315 08:00:00', 100, 0, 0, 0, 0, 0, 0, 0, 0) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, FLG_CONTROLE) " &
                    "VALUES ('0001', '100', '000001', 'V', '20240315 10:00:00', 1, 'DIPIRONA', 2, 10, 20, 'N') " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, FLG_CONTROLE) " &
                    "VALUES ('0001', '200', '000001', 'V', '20240315 10:00:00', 2, 'CLONAZEPAM', 1, 30, 30, 'S')")
            ' Runs as its own batch, and through Executa's assert the constructor fails if it does
            ' not succeed.
            Executa(Script.Alimenta_MeioPagto)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Closing the connection and restoring the culture keep this test's state from
            ' reaching the next one on the thread.
            oCn.Dispose()
            Thread.CurrentThread.CurrentCulture = oCultura
        End Sub

        Private Sub Executa(ByVal sTexto As String)
            ' Every statement is asserted, so a failed write stops the test at that point instead
            ' of at a later, less telling comparison.
            Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False, False, True, False))
        End Sub

        Private Function Ler(ByVal sTexto As String) As DataTable
            Dim dt As New DataTable
            ' A fresh table on each call, so callers can index Rows(0) without earlier rows mixed
            ' in; an empty result makes Rows(0) throw.
            oSql.GenericReadSql(dt, New GenericCommand(sTexto, oCn), "Tabela", Nothing, True)
            Return dt
        End Function

        Private Function Venda() As DataRow
            ' The left join returns the sale even while it has no matching delivery row, and with
            ' one sale seeded, Rows(0) is always sale 000001.
            Return Ler("SELECT V.*, E.DTA_ENTREGA FROM TB_VENDAS V LEFT OUTER JOIN TB_ENTREGAS E ON E.NRO_ORCAMENTO = V.NRO_ORCAMENTO").Rows(0)
        End Function

        ''' <summary>Opens the screen as the menu (or, with bCaixa, the checkout) sets it up and plays the steps.</summary>
        Private Shared Sub Entregas(ByVal bCaixa As Boolean, ByVal bAutori As Boolean, ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            ' _bOnline is always the opposite of _bCaixa, and the register code and name match
            ' cashier C1 as seeded. Using disposes the form once ShowDialog returns.
            Using oForm As New Entregas.FormEntregas With {._bAutori = bAutori, ._bCaixa = bCaixa, ._bOnline = Not bCaixa, ._sCodCaixa = "C1", ._sDscCaixa = "ANA"}
                Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
            End Using
        End Sub

        ''' <summary>A step that sets the deliverer (when given) and presses the key once the step has returned.</summary>
        Private Shared Function Tecla(ByVal eTecla As Keys, Optional ByVal sEntregador As String = Nothing) As Func(Of Form, Boolean)
            Return Passos.Em(Of Entregas.FormEntregas)(
                Sub(f)
                    ' The deliverer code is typed before the key is queued, so the key's handler
                    ' finds it already in the box.
                    If sEntregador IsNot Nothing Then Tela.Controle(Of TextBox)(f, "EntregadorTextBox").Text = sEntregador
                    ' Queued with BeginInvoke, the key's handler runs on the form's message loop
                    ' after this lambda ends, not inside the step itself.
                    f.BeginInvoke(New Action(Sub() Tela.Tecla(f, eTecla)))
                End Sub)
        End Function

        Private Shared Function Linhas(ByVal iLinhas As Integer) As Func(Of Form, Boolean)
            ' Counts the rows the grid shows at that moment, which tells which deliveries are
            ' still listed after the previous key.
            Return Passos.Em(Of Entregas.FormEntregas)(Sub(f) Assert.Equal(iLinhas, Tela.Controle(Of DataGridView)(f, "EntregasDataGridView").Rows.Count))
        End Function

        <Fact>
        Public Sub EntregaLiberadaAoEntregadorEDepoisRecebida()
            ' From the menu, with authorization, the open delivery stays listed after F6 with E1,
            ' drops out after F7, and F9 closes the form.
            Entregas(False, True, Linhas(1), Tecla(Keys.F6, "E1"), Linhas(1), Tecla(Keys.F7), Linhas(0), Tecla(Keys.F9))
            Dim dr As DataRow = Venda()
            ' F6 records E1 as deliverer and the logged user C1 as releaser, and F7 records C1 as
            ' receiver.
            Assert.Equal("E1", dr("COD_ENTREGADOR"))
            Assert.Equal("C1", dr("COD_USUARIO_LIBERADO"))
            Assert.Equal("C1", dr("COD_USUARIO_RECEBIDO"))
            Assert.NotEqual(DBNull.Value, dr("DTA_LIBERADO"))
            Assert.NotEqual(DBNull.Value, dr("DTA_RECEBIDO"))
            Assert.NotEqual(DBNull.Value, dr("DTA_ENTREGA"))
            ' No register is touched from the menu.
            Assert.Equal(0, Ler("SELECT * FROM TB_CAIXA").Rows.Count)
        End Sub

        <Fact>
        Public Sub NoCaixaALiberacaoTiraCadaPagamentoDoCaixa()
            ' From the checkout without authorization, F6 alone must leave the delivery listed
            ' and, for each payment, take its value out of register C1.
            Entregas(True, False, Tecla(Keys.F6, "E1"), Linhas(1), Tecla(Keys.F9))
            Dim dtCaixa As DataTable = Ler("SELECT COD_MEIO_PAGAMENTO, VLR_MOVCAIXA, TIPO_MOVCAIXA, DSC_MOVCAIXA, COD_CAIXA FROM TB_CAIXA ORDER BY COD_MEIO_PAGAMENTO")
            ' Each line reads method|value|type|description|register, ordered by method, so 1|30
            ' and 3|20 match the two seeded payments.
            Assert.Equal({"1|30|S|SANGRIA ENTREGA|C1", "3|20|S|SANGRIA ENTREGA|C1"},
                         dtCaixa.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & "|" & CDec(r(1)).ToString("0") & "|" & String.Join("|", r.ItemArray.Skip(2))).ToArray)
            Dim drDados As DataRow = Ler("SELECT VLR_SALDO, VLR_DINHEIRO_SAIDA, VLR_CARTAO_SAIDA FROM TB_DADOS_CAIXA").Rows(0)
            ' Balance 100 minus 30 and 20 leaves 50, with the cash outflow at 30 (method 1) and
            ' the card outflow at 20 (method 3).
            Assert.Equal({50D, 30D, 20D}, drDados.ItemArray.Select(Function(o) CDec(o)).ToArray)
        End Sub

        <Fact>
        Public Sub EntregadorDesconhecidoOuEntregaNaoLiberadaNaoGrava()
            ' ZZ is no user and C1 exists but is not a deliverer, so both get the same not-found
            ' message; F7 on a delivery never released is refused as well.
            Entregas(False, False, Tecla(Keys.F6, "ZZ"), Passos.Responde("Entregador Não Localizado !", "OK"),
                     Tecla(Keys.F6, "C1"), Passos.Responde("Entregador Não Localizado !", "OK"),
                     Tecla(Keys.F7), Passos.Responde("Entrega Não Liberada !", "OK"), Tecla(Keys.F9))
            Dim dr As DataRow = Venda()
            ' After the three refusals, neither a deliverer nor a receipt was written.
            Assert.Equal(DBNull.Value, dr("COD_ENTREGADOR"))
            Assert.Equal(DBNull.Value, dr("DTA_RECEBIDO"))
        End Sub

        <Fact>
        Public Sub EstornoDoRecebimentoSoComAutorizacao()
            ' A delivery already released at 11:00 and received at 12:00, so the list of open
            ' deliveries starts empty.
            Executa("UPDATE TB_VENDAS SET COD_ENTREGADOR = 'E1', COD_USUARIO_LIBERADO = 'C1', DTA_LIBERADO = '20240315 11:00:00', COD_USUARIO_RECEBIDO = 'C1', DTA_RECEBIDO = '20240315 12:00:00'")
            ' Unchecking AbertasCheckBox and pressing F5 reloads the grid with every delivery, not
            ' just the open ones.
            Dim Todas = Passos.Em(Of Entregas.FormEntregas)(Sub(f)
                                Tela.Controle(Of CheckBox)(f, "AbertasCheckBox").Checked = False
                                f.BeginInvoke(New Action(Sub() Tela.Tecla(f, Keys.F5)))
                            End Sub)
            ' Without authorization F8Button is disabled and pressing F8 asks nothing, so the
            ' receipt stays.
            Entregas(False, False, Linhas(0), Todas, Linhas(1),
                     Passos.Em(Of Entregas.FormEntregas)(Sub(f) Assert.False(Tela.Controle(Of Button)(f, "F8Button").Enabled)), Tecla(Keys.F8), Tecla(Keys.F9))
            Assert.NotEqual(DBNull.Value, Venda()("DTA_RECEBIDO"))
            ' With authorization F8 asks for confirmation naming the sale; after Yes the row is
            ' still shown, since the all-deliveries filter is on.
            Entregas(False, True, Todas, Tecla(Keys.F8), Passos.Responde("Confirma Estorno do Recebimento da Venda 000001 ?", "Yes"), Linhas(1), Tecla(Keys.F9))
            Dim dr As DataRow = Venda()
            ' Only the receipt is undone: the deliverer and the release time stay as seeded.
            Assert.Equal(DBNull.Value, dr("DTA_RECEBIDO"))
            Assert.Equal(DBNull.Value, dr("COD_USUARIO_RECEBIDO"))
            Assert.Equal("E1", dr("COD_ENTREGADOR"))
            Assert.Equal(New Date(2024, 3, 15, 11, 0, 0), CDate(dr("DTA_LIBERADO")))
        End Sub

        <Fact>
        Public Sub ProdutosDaVendaComControladoEmVerde()
            Dim aLinhas() As String = Nothing
            ' The first grid row is expected in LightGreen, and its sale is the one holding an
            ' item with FLG_CONTROLE 'S'.
            Entregas(False, False,
                     Passos.Em(Of Entregas.FormEntregas)(Sub(f) Assert.Equal(Color.LightGreen, Tela.Controle(Of DataGridView)(f, "EntregasDataGridView").Rows(0).DefaultCellStyle.BackColor)),
                     Tecla(Keys.F3),
                     Function(oTopo)
                         ' The products load in Shown, after a DoEvents: wait until they are there.
                         If Not TypeOf oTopo Is Entregas.FormInfo OrElse CType(oTopo.Controls("ProdutosDataGridView"), DataGridView).RowCount = 0 Then Return False
                         Dim f As Form = oTopo
                         Dim oGrade As DataGridView = CType(f.Controls("ProdutosDataGridView"), DataGridView)
                         Dim lLinhas As New List(Of String)
                         For i As Integer = 0 To oGrade.Rows.Count - 1
                             ' Cell 0 is the product code and cell 6 the control flag, followed by
                             ' the row colour's Name; an unset back colour is Color.Empty, whose
                             ' Name is "0".
                             lLinhas.Add(CStr(oGrade.Rows(i).Cells(0).Value) & "|" & CStr(oGrade.Rows(i).Cells(6).Value) & "|" & oGrade.Rows(i).DefaultCellStyle.BackColor.Name)
                         Next
                         aLinhas = lLinhas.ToArray
                         ' Closing the info form hands control back to the delivery form, where
                         ' the next step presses F9.
                         f.Close()
                         ' Returning True marks the step done; the False return above leaves it
                         ' pending until the info form is on top with its grid filled.
                         Return True
                     End Function,
                     Tecla(Keys.F9))
            ' Product 100 (flag N) keeps the default colour, while 200 (flag S) is LightGreen.
            Assert.Equal({"100|N|0", "200|S|LightGreen"}, aLinhas)
        End Sub

    End Class

End Namespace
