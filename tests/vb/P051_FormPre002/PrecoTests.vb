' Runs the automatic price-change screen against the StandIn fixture's database, using one product
' on a store code made fresh for each test instance. The constructor switches the thread to pt-BR
' and builds the database. It points the global connection, store, user and company row at that
' store, then seeds the product at cost 10, margin 50 and sale 15. Each test calls Abrir with
' steps built by Pronto and Passos, and reads the tables back through Ler once the dialog has
' closed. Dispose deletes every row of the product and restores the culture that was saved in
' oCultura.
Imports System.Globalization
Imports System.Threading
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Tests.P021Banco
Imports Tests.P043
Imports Xunit

Namespace P051

    ''' <summary>
    ''' The automatic price change on a product list as Inicio hands it to the screen (the selection's
    ''' query in _sSelecao), against the SQL Server stand-in, on a store of its own.
    ''' </summary>
    Public Class PrecoTests
        Implements IClassFixture(Of StandIn), IDisposable

        Private ReadOnly oCn As Object
        Private ReadOnly oSql As New ADOSeven.GenericSql
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' "R" plus six hex digits of a new GUID, so each test's rows sit on a store that no other
        ''' run uses.
        ''' </summary>
        Private ReadOnly sLoja As String = "R" & Guid.NewGuid.ToString("N").Substring(0, 6)
        ''' <summary>
        ''' Twelve hex digits of another GUID. Dispose deletes by this code alone, across every
        ''' store.
        ''' </summary>
        Private ReadOnly sProd As String = Guid.NewGuid.ToString("N").Substring(0, 12)

        Public Sub New(ByVal oBanco As StandIn)
            ' The dates typed below are dd/MM/yyyy and the screen's numbers use a decimal comma,
            ' both read under this culture. Dispose puts back the culture kept in oCultura.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            ' GenericCommand.GenericConnection is global, so the screen's own commands run on this
            ' connection too.
            GenericCommand.GenericConnection = oCn
            ProPublicas.sCodLoja = sLoja
            ProPublicas.sUser = "00001"
            ProPublicas.bMultiloja = False
            Dim dtEmpresa As New DataTable
            dtEmpresa.Columns.Add("COD_LOJA")
            dtEmpresa.Columns.Add("DSC_FANTASIA")
            dtEmpresa.Columns.Add("DTA_FATURAMENTO", GetType(Date))
            ' The company row's billing date is today. The dated tests set their change three days
            ' after it or three days before it.
            Publicas.drEmpresa = dtEmpresa.Rows.Add(sLoja, "LOJA", Date.Today)
            Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'PRODUTO TESTE')")
            ' Cost 10 at margin 50 gives the sale price 15. Tests where nothing is applied expect
            ' that price unchanged.
            Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, FLG_MARGEM, STATUS_PRODUTO) " &
                     "VALUES (@LOJA, @PROD, 10, 50, 15, 1, 'S', 'A')")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stock rows go first, then the basic row, then any TB_PRECO row, which
            ' MudancaDatadaFicaPendente leaves behind.
            Executar("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD")
            Executar("DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD")
            Executar("DELETE FROM TB_PRECO WHERE COD_PRODUTO = @PROD")
            oCn.Dispose()
            Thread.CurrentThread.CurrentCulture = oCultura
        End Sub

        Private Sub Executar(ByVal sSql As String)
            ' Both parameters are added to every statement, whether it names one of them, both or
            ' neither.
            Dim oCmd As New GenericCommand(sSql, oCn)
            oCmd.Parameters.AddWithValue("@LOJA", sLoja)
            oCmd.Parameters.AddWithValue("@PROD", sProd)
            ' A failed statement fails the test here, in setup and in cleanup alike.
            Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False))
        End Sub

        Private Function Ler(ByVal sSql As String) As DataRow
            Dim dt As New DataTable
            Dim oCmd As New GenericCommand(sSql, oCn)
            oCmd.Parameters.AddWithValue("@LOJA", sLoja)
            oCmd.Parameters.AddWithValue("@PROD", sProd)
            oSql.GenericReadSql(dt, oCmd, "Ler", Nothing, True)
            ' Returns Nothing when there are no rows, which MudancaComDataPassadaNaoGrava checks
            ' with Assert.Null; otherwise only the first row is returned.
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        Private Sub Abrir(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Dim oSel As New ProPublicas.PadraoSelecao
            ' Both bounds equal the seeded description, so the selection's range holds only
            ' products with that exact description.
            oSel.sDescricaode = "PRODUTO TESTE"
            oSel.sDescricaoate = "PRODUTO TESTE"
            Using oForm As New FormPre002.FormPre002
                ' Set before ShowDialog, so the screen has the query from the start. The store
                ' code is the test's own.
                oForm._sSelecao = StringConexao.Produto_Preco(oSel, sLoja, String.Empty)
                ' Hands the dialog and the steps to Passos.Executar; the Using disposes the form
                ' once that call returns.
                Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
            End Using
        End Sub

        ''' <summary>A step on the screen once its own loading has enabled the control sNome (the change panel first, then F12).</summary>
        Private Shared Function Pronto(ByVal sNome As String, ByVal acao As Action(Of FormPre002.FormPre002)) As Func(Of Form, Boolean)
            ' AndAlso short-circuits: acao runs only when the top form is this screen and the
            ' named control is enabled. Otherwise the step returns False without acting.
            Return Function(oTopo) TypeOf oTopo Is FormPre002.FormPre002 AndAlso Passos.Controle(Of Control)(oTopo, sNome).Enabled AndAlso
                                   Passos.Em(acao)(oTopo)
        End Function

        ''' <summary>A new margin on the whole list: the sale price follows cost and margin, and F12 saves it.</summary>
        <Fact>
        Public Sub MargemNovaRecalculaVendaEGrava()
            Abrir(Pronto("ValorTextBox",
                      Sub(oForm)
                          Passos.Controle(Of RadioButton)(oForm, "ValorRadioButton").Checked = True
                          Passos.Controle(Of RadioButton)(oForm, "MargemRadioButton").Checked = True
                          ' Margin 100 on cost 10 gives a sale price of 10 + 100% of 10 = 20. The
                          ' grid step checks it, and so does the table read afterwards.
                          Passos.Controle(Of TextBox)(oForm, "ValorTextBox").Text = "100"
                          ' Enter on the validity box leaves its loaded date in place. The next
                          ' step waits for F12 to be enabled.
                          Passos.Tecla(Passos.Controle(Of MaskedTextBox)(oForm, "ValidadeMaskedTextBox"), Keys.Enter)
                      End Sub),
                  Pronto("F12Button",
                      Sub(oForm)
                          Dim oLinha As DataGridViewRow = Passos.Controle(Of DataGridView)(oForm, "ProdutosDataGridView").Rows(0)
                          ' The row shows 20 instead of the seeded 15, and its Check cell marks
                          ' it.
                          Assert.Equal(20D, CDec(oLinha.Cells("VENDA").Value))
                          Assert.True(CBool(oLinha.Cells("Check").Value))
                          Passos.Clica(oForm, "F12Button")
                      End Sub),
                  Passos.Responde("Confirma Alterações ?", "Yes"),
                  Passos.Responde("Dados Salvos com Sucesso !" & vbCrLf & "Confirma Geração de Etiquetas ?", "No"))

            ' Read after Abrir returns, when the dialog is closed and the save is done.
            Dim oRow As DataRow = Ler("SELECT VALOR_VENDA, PER_MARGEM, VALOR_COMPRA FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD")
            Assert.Equal(20D, CDec(oRow("VALOR_VENDA")))
            Assert.Equal(100D, CDec(oRow("PER_MARGEM")))
            ' The cost stays at 10; only the margin and the sale price change.
            Assert.Equal(10D, CDec(oRow("VALOR_COMPRA")))
        End Sub

        ''' <summary>A change dated after the store's day is kept in TB_PRECO for that day, not applied.</summary>
        <Fact>
        Public Sub MudancaDatadaFicaPendente()
            Abrir(Pronto("ValorTextBox",
                      Sub(oForm)
                          Passos.Controle(Of RadioButton)(oForm, "ValorRadioButton").Checked = True
                          Passos.Controle(Of RadioButton)(oForm, "MargemRadioButton").Checked = True
                          Passos.Controle(Of TextBox)(oForm, "ValorTextBox").Text = "100"
                          Dim oData As MaskedTextBox = Passos.Controle(Of MaskedTextBox)(oForm, "ValidadeMaskedTextBox")
                          ' Three days after the company row's billing date, which is today.
                          oData.Text = Date.Today.AddDays(3).ToString("dd/MM/yyyy")
                          Passos.Tecla(oData, Keys.Enter)
                      End Sub),
                  Pronto("F12Button", Sub(oForm) Passos.Clica(oForm, "F12Button")),
                  Passos.Responde("Confirma Alterações ?", "Yes"),
                  Passos.Responde("Dados Salvos com Sucesso !" & vbCrLf & "Confirma Geração de Etiquetas ?", "No"))

            ' The stock keeps its sale price of 15, because the dated change is not applied.
            Assert.Equal(15D, CDec(Ler("SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD")("VALOR_VENDA")))
            Dim oPreco As DataRow = Ler("SELECT VLR_VENDA, PER_MARGEM, FLG_PRECO, FLG_VALOR FROM TB_PRECO WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD")
            Assert.NotNull(oPreco)
            ' The pending row holds the same 20 that margin 100 gives. Its flag columns are
            ' checked as stored.
            Assert.Equal(20D, CDec(oPreco("VLR_VENDA")))
            Assert.Equal("V", CStr(oPreco("FLG_PRECO")))
            Assert.Equal("M", CStr(oPreco("FLG_VALOR")))
        End Sub

        ''' <summary>A change dated before the store's day: F12 says nothing was changed, and nothing is.</summary>
        <Fact>
        Public Sub MudancaComDataPassadaNaoGrava()
            Abrir(Pronto("ValorTextBox",
                      Sub(oForm)
                          Passos.Controle(Of RadioButton)(oForm, "ValorRadioButton").Checked = True
                          Passos.Controle(Of RadioButton)(oForm, "MargemRadioButton").Checked = True
                          Passos.Controle(Of TextBox)(oForm, "ValorTextBox").Text = "100"
                          Dim oData As MaskedTextBox = Passos.Controle(Of MaskedTextBox)(oForm, "ValidadeMaskedTextBox")
                          ' Three days before the company row's billing date.
                          oData.Text = Date.Today.AddDays(-3).ToString("dd/MM/yyyy")
                          Passos.Tecla(oData, Keys.Enter)
                      End Sub),
                  Pronto("F12Button", Sub(oForm) Passos.Clica(oForm, "F12Button")),
                  Passos.Responde("Confirma Alterações ?", "Yes"),
                  Passos.Responde("Os Dados não Foram Alterados !", "OK"),
                  Pronto("F12Button", Sub(oForm) oForm.DialogResult = DialogResult.Cancel))

            Assert.Equal(15D, CDec(Ler("SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD")("VALOR_VENDA")))
            ' No pending price row was written either.
            Assert.Null(Ler("SELECT VLR_VENDA FROM TB_PRECO WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD"))
        End Sub

    End Class

End Namespace
