' Exercises the program's data access against a live SQL Server started by the StandIn fixture.
' xUnit shares that fixture across every test in the class, so the LOJA database that Estruturar
' builds once persists between tests, while the PARAMETROS, TRANSACAO and ERROS tests work in
' databases of their own. Every query and write goes through the private helpers: Comando turns a
' flat name/value list into a GenericCommand, Ler fills a DataTable through GenericReadSql, and
' Gravar saves through GenericExecSqlNonQuery. Estrutura snapshots the catalog so the test can
' check that running the update scripts twice changes nothing.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Conexao
Imports Xunit

Namespace P021Banco

    ''' <summary>
    ''' The program's database jobs through its own Conexao classes (GenericConnect, GenericCommand,
    ''' GenericSql, Util, ComandoConexao) and the structure scripts of Auxiliares, against the SQL
    ''' Server stand-in started for the test run.
    ''' </summary>
    Public Class BancoTests
        Implements IClassFixture(Of StandIn)

        ''' <summary>
        ''' The shared fixture, so a test must not assume it is the first or only one to touch the
        ''' LOJA database.
        ''' </summary>
        Private ReadOnly oBanco As StandIn
        ''' <summary>
        ''' One GenericSql serves every helper call within a test; xUnit builds a new class instance
        ''' for each test, so it is not carried from one test to the next.
        ''' </summary>
        Private ReadOnly oSql As New ADOSeven.GenericSql

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        Private Shared Function Comando(ByVal oCn As Object, ByVal sTexto As String, ByVal aParametros() As Object) As GenericCommand
            Dim oCmd As New GenericCommand(sTexto, oCn)
            For i As Integer = 0 To aParametros.Length - 1 Step 2
                oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
            Next
            Return oCmd
        End Function

        ''' <summary>
        ''' ParamArray lets callers list name/value pairs inline. The table name and flags given to
        ''' GenericReadSql are the same for every read here, and a server error reaches the caller
        ''' as the SqlException that the error test catches.
        ''' </summary>
        Private Function Ler(ByVal oCn As Object, ByVal sTexto As String, ParamArray aParametros() As Object) As DataTable
            Dim dt As New DataTable
            oSql.GenericReadSql(dt, Comando(oCn, sTexto, aParametros), "Tabela", Nothing, True)
            Return dt
        End Function

        ''' <summary>As the screens save: in a transaction, True only when a row was affected.</summary>
        Private Function Gravar(ByVal oCn As Object, ByVal sTexto As String, ParamArray aParametros() As Object) As Boolean
            ' A server error is thrown rather than returned as False, as the failing-batch test
            ' shows; a write that matches nothing returns False, as the COD = 'ZZ' update shows.
            Return oSql.GenericExecSqlNonQuery(Comando(oCn, sTexto, aParametros), False, True, True, True)
        End Function

        ''' <summary>Tables, columns with their types, objects and key columns, as the catalog views show them.</summary>
        Private Function Estrutura(ByVal oCn As Object) As String
            ' Each catalog row becomes one line of values joined by "|", in a fixed ORDER BY. Two
            ' snapshots are therefore equal only when tables, column types, nullability, identity,
            ' default-constraint names, objects and key columns all match.
            Dim sb As New Text.StringBuilder
            For Each sConsulta As String In {
                "SELECT T.NAME AS TABELA, C.NAME AS COLUNA, C.SYSTEM_TYPE_ID, C.MAX_LENGTH, C.PRECISION, C.SCALE, C.IS_NULLABLE, C.IS_IDENTITY, " &
                "ISNULL(D.NAME, '') AS PADRAO FROM SYS.COLUMNS C INNER JOIN SYS.TABLES T ON T.OBJECT_ID = C.OBJECT_ID " &
                "LEFT JOIN SYS.OBJECTS D ON D.OBJECT_ID = C.DEFAULT_OBJECT_ID ORDER BY T.NAME, C.COLUMN_ID",
                "SELECT O.NAME, O.TYPE, ISNULL(P.NAME, '') AS PAI FROM SYS.OBJECTS O LEFT JOIN SYS.OBJECTS P ON P.OBJECT_ID = O.PARENT_OBJECT_ID ORDER BY O.NAME",
                "SELECT CONSTRAINT_NAME, TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE ORDER BY CONSTRAINT_NAME, ORDINAL_POSITION"}
                ' Called with no parameters, so Comando's loop is skipped.
                For Each r As DataRow In Ler(oCn, sConsulta).Rows
                    sb.AppendLine(String.Join("|", r.ItemArray))
                Next
            Next
            Return sb.ToString
        End Function

        ''' <summary>What VerificaBanco runs on a database that already has the tables.</summary>
        Private Sub Atualizar(ByVal oCn As Object)
            ' A single command object on the caller's open connection is reused for Limpancm and
            ' every script.
            Dim oCmd As New GenericCommand With {.Connection = oCn}
            Util.Limpancm(oCmd)
            ' The scripts run in this order, the general script with False. Each must report
            ' success, or the test fails at that script.
            For Each sScript As String In {Script.Inicial, Script.Alteracao, Script.ScriptGeral(False), Script.DeletaTabela}
                oCmd.CommandText = sScript
                ' Parameters are cleared on each pass, so @CODLOJA, added only for
                ' Script.Alteracao, is not sent with the scripts that follow it.
                oCmd.Parameters.Clear()
                If sScript = Script.Alteracao Then oCmd.Parameters.AddWithValue("@CODLOJA", "0001")
                Assert.True(oSql.GenericExecSqlNonQuery(oCmd, True, False, False, True))
            Next
        End Sub

        <Fact>
        Public Sub EstruturaDoProgramaSobeNumBancoVazioESegundaPassagemNaoMuda()
            ' Estruturar builds LOJA only on its first call in the fixture's life, so this test
            ' passes whether it runs first or after another LOJA test.
            Assert.True(oBanco.Estruturar())
            Using oCn = oBanco.Conectar(StandIn.Loja)
                ' Verifica_Tabela returns a count in its TABELA column; more than five tables
                ' shows that the structure scripts ran.
                Assert.True(CInt(Ler(oCn, Script.Verifica_Tabela).Rows(0)("TABELA")) > 5)
                Assert.Equal(1, Ler(oCn, "SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE MASTER = 'S'").Rows.Count)
                ' The first update pass brings the database to the state the update leaves. The
                ' snapshot is taken only after it, so differences between the first build and the
                ' update do not count.
                Atualizar(oCn)
                Dim sAntes As String = Estrutura(oCn)
                ' A second pass must change nothing in the catalog. A script that re-adds a
                ' column, changes a type or recreates a default under a new name would make the
                ' two snapshots differ.
                Atualizar(oCn)
                Assert.Equal(sAntes, Estrutura(oCn))
            End Using
        End Sub

        <Fact>
        Public Sub ValoresGravadosComParametrosVoltamComSeusTipos()
            Using oCn = oBanco.Conectar("PARAMETROS")
                ' The result is not asserted. The table definition fixes the types that the reads
                ' below check: INT, DECIMAL(12,2), DATETIME and BIT.
                oSql.GenericExecSqlNonQuery(New GenericCommand("CREATE TABLE TB_TESTE (COD VARCHAR(10) NOT NULL PRIMARY KEY, NOME VARCHAR(40) NULL, " &
                                                               "QTD INT NULL, VALOR DECIMAL(12,2) NULL, DATA DATETIME NULL, ATIVO BIT NULL)", oCn), False)
                Dim dData As New Date(2026, 3, 15, 14, 30, 5)
                Const sInsere As String = "INSERT INTO TB_TESTE (COD, NOME, QTD, VALOR, DATA, ATIVO) VALUES (@COD, @NOME, @QTD, @VALOR, @DATA, @ATIVO)"
                ' A1 has every column set, including an accented name, to check that each value
                ' round-trips through parameters.
                Assert.True(Gravar(oCn, sInsere, "@COD", "A1", "@NOME", "Pão de Açúcar", "@QTD", 12, "@VALOR", 1234.56D, "@DATA", dData, "@ATIVO", True))
                ' DBNull.Value sends SQL NULL for every nullable column of A2. ATIVO gets False so
                ' that the final delete picks out only A2.
                Assert.True(Gravar(oCn, sInsere, "@COD", "A2", "@NOME", DBNull.Value, "@QTD", DBNull.Value, "@VALOR", DBNull.Value, "@DATA", DBNull.Value, "@ATIVO", False))

                ' The lowercase 'a1' still finds A1, so the test relies on the database comparing
                ' keys without regard to case.
                Dim r As DataRow = Ler(oCn, "SELECT NOME, QTD, VALOR, DATA, ATIVO FROM TB_TESTE WHERE COD = @COD", "@COD", "a1").Rows(0)
                Assert.Equal("Pão de Açúcar", CStr(r("NOME")))
                ' Assert.IsType checks that INT, DECIMAL, DATETIME and BIT come back as Integer,
                ' Decimal, Date and Boolean, not merely as equal values.
                Assert.Equal(12, Assert.IsType(Of Integer)(r("QTD")))
                Assert.Equal(1234.56D, Assert.IsType(Of Decimal)(r("VALOR")))
                Assert.Equal(dData, Assert.IsType(Of Date)(r("DATA")))
                Assert.True(Assert.IsType(Of Boolean)(r("ATIVO")))
                r = Ler(oCn, "SELECT NOME, QTD, VALOR, DATA, ATIVO FROM TB_TESTE WHERE COD = @COD", "@COD", "A2").Rows(0)
                Assert.True(IsDBNull(r("NOME")) AndAlso IsDBNull(r("QTD")) AndAlso IsDBNull(r("VALOR")) AndAlso IsDBNull(r("DATA")))
                Assert.False(CBool(r("ATIVO")))

                ' A date in text, as the screens pass it, compared with a DATETIME column.
                Assert.True(Gravar(oCn, "UPDATE TB_TESTE SET VALOR = VALOR + @MAIS, NOME = NULL WHERE DATA >= @DESDE", "@MAIS", 0.44D, "@DESDE", "2026-03-01T00:00:00"))
                ' Only A1 has a DATA on or after the text date. A2's NULL DATA makes the
                ' comparison unknown, so A2 is left alone. A1's VALOR becomes 1234.56 + 0.44 =
                ' 1235.00 and its NOME becomes NULL.
                r = Ler(oCn, "SELECT NOME, VALOR FROM TB_TESTE WHERE COD = 'A1'").Rows(0)
                Assert.Equal(1235D, CDec(r("VALOR")))
                Assert.True(IsDBNull(r("NOME")))
                ' No row has COD ZZ, so nothing is affected and Gravar returns False without
                ' throwing.
                Assert.False(Gravar(oCn, "UPDATE TB_TESTE SET QTD = 1 WHERE COD = @COD", "@COD", "ZZ"))

                ' Only A2 has ATIVO False, so one row is removed and A1 remains.
                Assert.True(Gravar(oCn, "DELETE FROM TB_TESTE WHERE ATIVO = @ATIVO", "@ATIVO", False))
                Assert.Equal(1, CInt(Ler(oCn, "SELECT COUNT(*) AS N FROM TB_TESTE").Rows(0)("N")))
            End Using
        End Sub

        <Fact>
        Public Sub UsuarioDoProgramaLidoPelasConsultasDoLogin()
            Assert.True(oBanco.Estruturar())
            Using oCn = oBanco.Conectar(StandIn.Loja)
                ' The lowercase 'admin' returns the stored 'ADMIN' code. MODULO is NULL because no
                ' TB_ACESSOS row exists yet for module 7.
                Dim dt As DataTable = Ler(oCn, ComandoConexao.VerificaUsuario, "@CODUSUARIOSISTEMA", "admin", "@CODLOJA", "0001", "@IDMODULO", 7)
                Assert.Equal("ADMIN", CStr(dt.Rows(0)("COD_USUARIO_SISTEMA")))
                Assert.Equal("S", CStr(dt.Rows(0)("MASTER")))
                Assert.Equal("N", CStr(dt.Rows(0)("ACESSO_TOTAL")))
                Assert.True(IsDBNull(dt.Rows(0)("MODULO")))
                Assert.Equal(0D, Assert.IsType(Of Decimal)(dt.Rows(0)("PC_CMS")))

                ' Granting module 7 in store 0001 with ACESSO_TOTAL 'S' gives Autoriza_Modulo a
                ' row to return below.
                Assert.True(Gravar(oCn, "INSERT INTO TB_ACESSOS (COD_USUARIO_SISTEMA, ID_MODULO, COD_LOJA, ACESSO_TOTAL, DTA_ULT_ALTERACAO) " &
                                        "VALUES (@USUARIO, @MODULO, @LOJA, 'S', GETDATE())", "@USUARIO", "ADMIN", "@MODULO", 7, "@LOJA", "0001"))
                dt = Ler(oCn, ComandoConexao.Autoriza_Modulo, "@CODUSUARIOSISTEMA", "ADMIN", "@CODLOJA", "0001", "@IDMODULO", 7)
                Assert.Equal(7, CInt(dt.Rows(0)("MODULO")))
                Assert.Equal("S", CStr(dt.Rows(0)("ACESSO_TOTAL")))
                ' An unknown user code gives an empty table, not an error.
                Assert.Equal(0, Ler(oCn, ComandoConexao.Usuario, "@CODUSUARIOSISTEMA", "NINGUEM").Rows.Count)

                ' PegaData with a connection is only required to lie within one minute of the
                ' local clock, either way.
                Assert.InRange(Util.PegaData(oCn), Date.Now.AddMinutes(-1), Date.Now.AddMinutes(1))
            End Using
        End Sub

        <Fact>
        Public Sub ClassificacoesRepetidasSaoUnidasPeloLimpaNcm()
            Assert.True(oBanco.Estruturar())
            Using oCn = oBanco.Conectar(StandIn.Loja)
                ' A1, B1 and C1 share one description and D1 has its own, so only the first three
                ' are duplicates.
                For Each a As String() In {New String() {"A1", "30049099"}, New String() {"B1", "30049099"}, New String() {"C1", "30049099"}, New String() {"D1", "21069090"}}
                    Assert.True(Gravar(oCn, "INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO, DTA_ULT_ALTERACAO) VALUES (@COD, @DSC, GETDATE())", "@COD", a(0), "@DSC", a(1)))
                Next
                ' Among the duplicates, B1 is used by two products, A1 by one and C1 by none; D1
                ' is used by one.
                For Each a As String() In {New String() {"P1", "B1"}, New String() {"P2", "B1"}, New String() {"P3", "A1"}, New String() {"P4", "D1"}}
                    Assert.True(Gravar(oCn, "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, COD_CLASSIFICACAO) VALUES (@COD, @CLASSE)", "@COD", a(0), "@CLASSE", a(1)))
                Next

                Util.Limpancm(New GenericCommand With {.Connection = oCn})

                ' The code most products use stays for the description; the others are removed.
                Dim dt As DataTable = Ler(oCn, "SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO <> 'ZZ' ORDER BY COD_CLASSIFICACAO")
                ' B1, the most used of the duplicates, survives; A1 and C1 are removed, and D1 is
                ' untouched.
                Assert.Equal({"B1", "D1"}, dt.Rows.Cast(Of DataRow).Select(Function(x) CStr(x(0))).ToArray())
                dt = Ler(oCn, "SELECT COD_CLASSIFICACAO, COUNT(*) AS N FROM TB_PRODUTO_BASICO GROUP BY COD_CLASSIFICACAO ORDER BY COD_CLASSIFICACAO")
                ' P3 moved from A1 to B1, giving B1 three products (P1, P2, P3) and D1 one.
                Assert.Equal({"B1:3", "D1:1"}, dt.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & x(1)).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub LoteQueFalhaEDesfeitoEOQueDaCertoFicaGravado()
            Using oCn = oBanco.Conectar("TRANSACAO")
                oSql.GenericExecSqlNonQuery(New GenericCommand("CREATE TABLE TB_LOTE (COD INT NOT NULL PRIMARY KEY, DSC VARCHAR(20))", oCn), False)
                Assert.True(Gravar(oCn, "INSERT INTO TB_LOTE (COD, DSC) VALUES (1, 'um')"))

                ' Both inserts go in one command: the first would succeed, and the second repeats
                ' key 1. Because Gravar runs them in a transaction, the failure undoes row 2 as
                ' well.
                Dim ex = Assert.Throws(Of SqlException)(Function() Gravar(oCn, "INSERT INTO TB_LOTE (COD, DSC) VALUES (2, 'dois') " &
                                                                             "INSERT INTO TB_LOTE (COD, DSC) VALUES (1, 'repetido')"))
                ' 2627 is SQL Server's violation of a primary key or unique constraint.
                Assert.Equal(2627, ex.Number)
                Dim dt As DataTable = Ler(oCn, "SELECT COD, DSC FROM TB_LOTE ORDER BY COD")
                ' Only the row written before the batch remains, which shows that the rollback
                ' also covered the insert that had succeeded.
                Assert.Equal(1, dt.Rows.Count)
                Assert.Equal("um", CStr(dt.Rows(0)("DSC")))
            End Using
        End Sub

        <Fact>
        Public Sub ComandoInvalidoChegaComoSqlExceptionComAMensagem()
            Using oCn = oBanco.Conectar("ERROS")
                ' A read of a missing table throws rather than returning an empty table; 208 is
                ' SQL Server's invalid object name.
                Dim ex = Assert.Throws(Of SqlException)(Function() Ler(oCn, "SELECT COD FROM TB_NAO_EXISTE WHERE COD = @COD", "@COD", 1))
                Assert.Equal(208, ex.Number)
                ' The server's text reaches both the first error and the exception message
                ' unchanged.
                Assert.Equal("Invalid object name 'TB_NAO_EXISTE'.", ex.Errors(0).Message)
                Assert.Contains("Invalid object name 'TB_NAO_EXISTE'.", ex.Message)
            End Using
        End Sub

    End Class

End Namespace
