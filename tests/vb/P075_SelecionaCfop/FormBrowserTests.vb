' Tests SelecionaCfop.FormBrowser against the shared database, using CFOP rows tagged with a flag
' of their own. The constructor connects, publishes the connection on GenericCommand, clears the
' flag's rows, and makes a fresh temporary folder the working directory, with an ini pointing
' there. Dispose deletes the rows again, closes the connection, restores the directory and removes
' the folder. Each test seeds the rows with Cfops if it needs them, opens the picker through
' Abrir, and reads _oCfop, _bSair or Notas.ini afterwards.
Imports System.IO
Imports Auxiliares.Publicas
Imports Conexao
Imports Tests.P021Banco
Imports Xunit

Namespace P075

    ''' <summary>
    ''' The CFOP picker as the note emission opens it (008 Nota.GravaNota / NotaParceiros), on CFOPs of an
    ''' operation flag of the test's own, against the SQL Server stand-in.
    ''' </summary>
    Public Class FormBrowserTests
        Implements IClassFixture(Of StandIn), IDisposable

        ''' <summary>
        ''' Every delete, insert and the picker's _sTipo use this flag, so the tests only see and
        ''' remove their own CFOP rows.
        ''' </summary>
        Private Const Operacao As String = "Q"
        Private ReadOnly oCn As Object
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>
        ''' xUnit builds a new instance for each test, so each test gets its own folder.
        ''' </summary>
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "cfop_" & Guid.NewGuid.ToString("N"))
        ''' <summary>
        ''' The working directory is captured before the constructor changes it, so Dispose can put
        ''' it back.
        ''' </summary>
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory

        Public Sub New(ByVal oBanco As StandIn)
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            ' The connection is set as the shared GenericConnection before any picker is opened.
            GenericCommand.GenericConnection = oCn
            ' Rows left by an interrupted run are removed before a test seeds its own.
            Executa("DELETE FROM TB_CFOP WHERE FLAG_CFOP = @FLAG")
            Directory.CreateDirectory(sPasta)
            ' The picker's ini files land in the folder. The first test reads Notas.ini from
            ' there.
            Environment.CurrentDirectory = sPasta
            ' The directory value ends with a separator so file names can be appended to it.
            objINI.VarIni("Arquivo Texto", "Diretorio", sPasta & Path.DirectorySeparatorChar, Path.Combine(sPasta, "Apotheke.ini"), "W")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Executa("DELETE FROM TB_CFOP WHERE FLAG_CFOP = @FLAG")
            oCn.Dispose()
            ' The working directory is moved back before the folder is deleted.
            Environment.CurrentDirectory = sAnterior
            Directory.Delete(sPasta, True)
        End Sub

        Private Sub Executa(ByVal sTexto As String)
            Dim oCmd As New GenericCommand(sTexto, oCn)
            oCmd.Parameters.AddWithValue("@FLAG", Operacao)
            ' Each command carries @FLAG, and a failed execution fails the test at once.
            Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False))
        End Sub

        Private Sub Cfops()
            ' There is one CFOP of each type, V, D and O. The sale, 5102, is the one hidden when
            ' bTodos is False.
            Executa("INSERT INTO TB_CFOP (COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP) VALUES ('5102', 'VENDA DE MERCADORIA', 'V', @FLAG) " &
                    "INSERT INTO TB_CFOP (COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP) VALUES ('5202', 'DEVOLUCAO DE COMPRA', 'D', @FLAG) " &
                    "INSERT INTO TB_CFOP (COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP) VALUES ('5949', 'OUTRA SAIDA', 'O', @FLAG)")
        End Sub

        ''' <summary>Opens the picker as the note emission does and plays the steps on it.</summary>
        Private Shared Function Abrir(ByVal bTodos As Boolean, ByVal sPadrao As String, ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As SelecionaCfop.FormBrowser
            Dim oForm As New SelecionaCfop.FormBrowser
            oForm._bTodos = bTodos
            ' These fields are set before ShowDialog so the grid is built with them.
            oForm._sCfopPadrao = sPadrao
            oForm._sTipo = Operacao
            P043.Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
            Return oForm
        End Function

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            Return P043.Passos.Controle(Of DataGridView)(oForm, "SelecaoDataGridView")
        End Function

        <Fact>
        Public Sub EnterEscolheOCfopPadraoParaANota()
            Cfops()
            Dim oForm = Abrir(True, "5202",
                P043.Passos.Em(Of SelecionaCfop.FormBrowser)(Sub(f)
                                                                 ' With bTodos True, all three seeded rows are
                                                                 ' listed.
                                                                 Assert.Equal(3, Grade(f).RowCount)
                                                                 ' Return on the grid picks the current row. The
                                                                 ' default "5202" must be the row positioned there.
                                                                 P043.Passos.Tecla(Grade(f), Keys.Return)
                                                             End Sub))
            Assert.Equal("5202", oForm._oCfop.sCodigo)
            Assert.Equal("DEVOLUCAO DE COMPRA", oForm._oCfop.sDescricao)
            Assert.Equal("D", oForm._oCfop.sTipo)
            Dim sCodigo As String = Nothing
            ' The choice is also written to Notas.ini's [CFOP] Codigo in the working folder.
            objINI.VarIni("CFOP", "Codigo", sCodigo, Path.Combine(sPasta, "Notas.ini"))
            Assert.Equal("5202", sCodigo)
        End Sub

        <Fact>
        Public Sub SemTodosDeixaForaOsCfopsDeVenda()
            Cfops()
            Dim lsCodigos As New List(Of String)
            Dim oForm = Abrir(False, "",
                P043.Passos.Em(Of SelecionaCfop.FormBrowser)(Sub(f)
                                                                 For Each oLinha As DataGridViewRow In Grade(f).Rows
                                                                     ' Column 1 of the grid holds the CFOP code.
                                                                     lsCodigos.Add(CStr(oLinha.Cells(1).Value))
                                                                 Next
                                                                 ' Closing without choosing leaves _oCfop with no
                                                                 ' code.
                                                                 f.Close()
                                                             End Sub))
            ' Only the non-sale codes remain. The list is sorted because grid order is not
            ' asserted.
            Assert.Equal({"5202", "5949"}, lsCodigos.OrderBy(Function(s) s))
            Assert.Null(oForm._oCfop.sCodigo)
        End Sub

        <Fact>
        Public Sub SemCfopParaAOperacaoAvisaEFechaSemEscolha()
            ' Without Cfops(), the flag has no rows, so the picker warns and closes. The step
            ' answers OK.
            Dim oForm = Abrir(True, "", P043.Passos.Responde("Não Existe CFOP Para Essa Operação", "OK"))
            Assert.True(oForm._bSair)
            Assert.Null(oForm._oCfop.sCodigo)
        End Sub

    End Class

End Namespace
