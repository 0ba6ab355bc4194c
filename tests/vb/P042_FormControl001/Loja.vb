Imports System.IO
Imports Almevik
Imports Auxiliares.Publicas
Imports Conexao
Imports Xunit

Namespace P042

    ''' <summary>
    ''' A store as the stock screens find it after the program's start: a working folder holding
    ''' Dados.cfg and online.ini that point at the SQL Server stand-in, store 0001 in TB_EMPRESAS (in BA,
    ''' outside the PAF-ECF rules), and the shared connection opened by ProPublicas.VerDadosInicial,
    ''' which reads the store's PAF-ECF flag afresh. Used by the tests of 033,
    ''' 039, 041 and 042.
    ''' </summary>
    Friend NotInheritable Class Loja
        Implements IDisposable

        ''' <summary>
        ''' Named with 32 hex digits, so each instance gets its own folder and no two stores share
        ''' config files.
        ''' </summary>
        Public ReadOnly Pasta As String
        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly oSql As New ADOSeven.GenericSql

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            ' The schema must exist before anything below touches it; a failure stops the
            ' constructor here.
            Assert.True(oBanco.Estruturar())
            Pasta = Path.Combine(Path.GetTempPath(), "estoque_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Pasta)
            Environment.CurrentDirectory = Pasta
            Dim sDados As String = Path.Combine(Pasta, "Dados.cfg")
            For Each sSecao As String In {"IXROVEL", "Online"}
                For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                    objINI.VarIni(sSecao, aChave(0), objAUX.Cript(aChave(1), "X"c), sDados, "W")
                Next
            Next
            objINI.VarIni("Contrato", "Loja", "0001", sDados, "W")
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(Pasta, "online.ini"), "W")
            ProPublicas.sUser = "ADMIN"
            ProPublicas.bMultiloja = False
            ' The insert runs only when the row is missing, but the update always runs, so a row
            ' left by an earlier test is reset to the same values.
            Executa("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'BA') " &
                    "UPDATE TB_EMPRESAS SET UF = 'BA', DTA_FATURAMENTO = @DATA, IDE_CASAS_QUANTIDADE = 0, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE() WHERE COD_LOJA = '0001'",
                    "@DATA", New Date(2024, 4, 29))
            ' Cleared, along with the PAF flag, so nothing set by a previous test carries into
            ' this start.
            ProPublicas.sCodLoja = String.Empty
            ProPublicas._bPaf = False
            ' Asserted, so a start that fails ends construction and no test runs on a half-built
            ' store.
            Assert.True(ProPublicas.VerDadosInicial(Nothing, New Util.Server, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True))
        End Sub

        Public Sub Executa(ByVal sTexto As String, ParamArray aParametros() As Object)
            ' Each call opens and closes its own connection to the store database, apart from the
            ' shared GenericConnection.
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Dim oCmd As New GenericCommand(sTexto, oCn)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                ' The SQL text is the assertion message, so a failing statement shows up in the
                ' test output.
                Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False, False, True, False), sTexto)
            End Using
        End Sub

        ''' <summary>
        ''' Binds pairs as Executa does; the read is not asserted, and an empty result gives an
        ''' empty table.
        ''' </summary>
        Public Function Ler(ByVal sTexto As String, ParamArray aParametros() As Object) As DataTable
            Dim dt As New DataTable
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Dim oCmd As New GenericCommand(sTexto, oCn)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                oSql.GenericReadSql(dt, oCmd, "Tabela")
            End Using
            Return dt
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Closes the shared connection that the start opened in the constructor.
            oSql.GenericDisconnect(GenericCommand.GenericConnection)
            ' The folder is left before it is deleted, since Windows won't delete a process's
            ' current directory.
            Environment.CurrentDirectory = sAnterior
            Try
                Directory.Delete(Pasta, True)
            Catch ex As IOException
            End Try
        End Sub

    End Class

End Namespace
