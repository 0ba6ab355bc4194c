' Drives the login screen through Passos to release a cashier, then checks the database. The test
' seeds a cashier left in use by user 21 in store 0021 and marks that user as logged into it. It
' swaps the shared GenericCommand.GenericConnection and Publicas.drEmpresa for its own connection
' and company row, then runs the screen. Finally it restores both globals before reading
' TB_DADOS_CAIXA joined to TB_USUARIO_SISTEMA back.
Imports Auxiliares
Imports Conexao
Imports Tests.P043
Imports Xunit

Namespace P021

    ''' <summary>
    ''' The login (Permissao.Login, FormLogSql) releasing a cashier: the user's code typed, then Alt+L
    ''' on the user field, against the SQL Server stand-in.
    ''' </summary>
    Public Class LiberaCaixaTests
        Implements IClassFixture(Of P021Banco.StandIn)

        Private ReadOnly oBanco As P021Banco.StandIn

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            ' Every test in the class needs the LOJA tables that the seed writes to, so the
            ' constructor builds them first.
            Assert.True(oBanco.Estruturar())
        End Sub

        ''' <summary>The cashier left in use by user 21 is free again, and the user's session in the store is cleared.</summary>
        <Fact>
        Public Sub AltLLiberaOCaixaEASessaoDoUsuario()
            Dim oSql As New ADOSeven.GenericSql
            Dim oAnterior As Object = GenericCommand.GenericConnection
            Dim drAnterior As DataRow = Publicas.drEmpresa
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Dim dtEmpresa As New DataTable
                ' A company row holding only DTA_FATURAMENTO, given to the login through
                ' Publicas.drEmpresa.
                dtEmpresa.Columns.Add("DTA_FATURAMENTO", GetType(Date))
                dtEmpresa.Rows.Add(New Date(2024, 3, 20))
                ' Delete-then-insert makes the seed repeatable: the STS_CAIXA 'U' row and the user
                ' logged into 0021 are recreated on every run.
                Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(
                    "DELETE FROM TB_DADOS_CAIXA WHERE COD_LOJA = '0021' " &
                    "INSERT INTO TB_DADOS_CAIXA (COD_LOJA, COD_USUARIO_SISTEMA, DTA_ABERTURA, STS_CAIXA) VALUES ('0021', '21', '20240320', 'U') " &
                    "DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = '21' " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, COD_LOJA_LOGADO) VALUES ('21', 'CAIXA', 'A', '0021')", oCn), False, False, True, False))
                Try
                    ' The globals are set inside Try, so even a failing step is followed by
                    ' restoring the values other tests share.
                    GenericCommand.GenericConnection = oCn
                    Publicas.drEmpresa = dtEmpresa.Rows(0)
                    Passos.Executar(Sub() Permissao.Login(300, "", False, "0021", Nothing),
                                    Passos.Em(Of FormLogSql)(Sub(f)
                                                                 f.UsuarioTextBox.Text = "21"
                                                                 Teclado.Envia(f, "alt+l")
                                                             End Sub),
                                    Passos.Responde("Caixa 21 Liberado !", "OK"),
                                    Passos.Em(Of FormLogSql)(Sub(f) Passos.Clica(f, "F9Button")))
                Finally
                    GenericCommand.GenericConnection = oAnterior
                    Publicas.drEmpresa = drAnterior
                End Try
                Dim dtCaixa As New DataTable
                oSql.GenericReadSql(dtCaixa, New GenericCommand("SELECT C.STS_CAIXA, U.COD_LOJA_LOGADO FROM TB_DADOS_CAIXA C INNER JOIN TB_USUARIO_SISTEMA U " &
                                                                "ON U.COD_USUARIO_SISTEMA = C.COD_USUARIO_SISTEMA WHERE C.COD_LOJA = '0021'", oCn))
                ' A released cashier reads STS_CAIXA 'A', trimmed so that trailing padding does
                ' not matter, and an empty COD_LOJA_LOGADO. ToString turns a NULL into "", so "A|"
                ' accepts either NULL or empty.
                Assert.Equal("A|", CStr(dtCaixa.Rows(0)(0)).Trim & "|" & dtCaixa.Rows(0)(1).ToString)
            End Using
        End Sub

    End Class

End Namespace
