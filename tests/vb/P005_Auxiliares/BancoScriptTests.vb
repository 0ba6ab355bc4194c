Imports Auxiliares
Imports Conexao
Imports Xunit

Namespace P005

    ''' <summary>
    ''' The structure scripts on a store database, sent through the program's GenericSql as
    ''' Util.VerificaBanco sends them, against the SQL Server stand-in.
    ''' </summary>
    Public Class BancoScriptTests
        Implements IClassFixture(Of P021Banco.StandIn)

        ''' <summary>
        ''' xUnit builds this fixture once for the class and passes the same instance to each test's
        ''' constructor.
        ''' </summary>
        Private ReadOnly oBanco As P021Banco.StandIn
        ''' <summary>
        ''' xUnit creates the class anew for each test, so every test gets its own GenericSql.
        ''' </summary>
        Private ReadOnly oSql As New ADOSeven.GenericSql

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Runs the query into a fresh table and returns the first column of the first row as an
        ''' Integer. A query that returns no row throws, so callers pass COUNT queries or a catalog
        ''' lookup expected to match one row.
        ''' </summary>
        Private Function Contar(ByVal oCn As Object, ByVal sTexto As String) As Integer
            Dim dt As New DataTable
            oSql.GenericReadSql(dt, New GenericCommand(sTexto, oCn), "Tabela", Nothing, True)
            Return CInt(dt.Rows(0)(0))
        End Function

        <Fact>
        Public Sub PixEntraSemFaturamentoNumaLojaNova()
            Assert.True(oBanco.Estruturar())
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                ' The table is emptied first, so the count of 12 reflects only the rows
                ' Alimenta_MeioPagto inserts.
                Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand("DELETE FROM TB_MEIOS_PAGTO", oCn), False))
                Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(Script.Alimenta_MeioPagto, oCn), False))
                Assert.Equal(12, Contar(oCn, "SELECT COUNT(*) FROM TB_MEIOS_PAGTO"))
                ' The row with code '12' must not be flagged billable.
                Assert.Equal(0, Contar(oCn, "SELECT COUNT(*) FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '12' AND FLAG_FATURAVEL = 'S'"))
            End Using
        End Sub

        <Fact>
        Public Sub PbmDeVariasLojasFicaComUmaLinhaPorCodigo()
            Assert.True(oBanco.Estruturar())
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                ' The PBM list as it was kept before it was shared: one row per code and store.
                For Each sTexto As String In {Script.Alimenta_PBM, Script.Inicial, "UPDATE TB_PBM SET COD_LOJA = '0001'", "ALTER TABLE TB_PBM DROP CONSTRAINT TB_PBM_PK",
                                              "INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM, COD_LOJA) SELECT COD_PBM, DSC_PBM, STATUS_PBM, '0002' FROM TB_PBM"}
                    Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False))
                Next
                Dim iCodigos As Integer = Contar(oCn, "SELECT COUNT(DISTINCT COD_PBM) FROM TB_PBM")
                ' A nonzero count keeps the doubling check below from passing trivially as 0 = 0.
                Assert.NotEqual(0, iCodigos)
                Assert.Equal(2 * iCodigos, Contar(oCn, "SELECT COUNT(*) FROM TB_PBM"))

                Dim oCmd As New GenericCommand(Script.Alteracao, oCn)
                ' Alteracao takes the store code as @CODLOJA; 0001 is one of the two stores
                ' holding rows.
                oCmd.Parameters.AddWithValue("@CODLOJA", "0001")
                Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False, False, False, True))

                ' Alteracao must leave one row per code again, half of the 2 × iCodigos rows it
                ' found.
                Assert.Equal(iCodigos, Contar(oCn, "SELECT COUNT(*) FROM TB_PBM"))
            End Using
        End Sub

        <Fact>
        Public Sub PromocaoAntigaReferenciadaPelosProdutosTomaOCodigoDeSeteCaracteres()
            Assert.True(oBanco.Estruturar())
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                ' An older, longer promotion code, whose key the clients, the stores and the promotion products reference.
                For Each sTexto As String In {"ALTER TABLE TB_CLIENTE DROP CONSTRAINT TB_PROMOCAO_TB_CLIENTE_FK", "ALTER TABLE TB_EMPRESAS DROP CONSTRAINT TB_EMPRESAS_TB_PROMOCAO_FK",
                                              "ALTER TABLE TB_PROMOCAO DROP CONSTRAINT TB_PROMOCAO_PK", "ALTER TABLE TB_PROMOCAO ALTER COLUMN COD_PROMOCAO VARCHAR(10) NOT NULL",
                                              "ALTER TABLE TB_PROMOCAO ADD CONSTRAINT TB_PROMOCAO_PK PRIMARY KEY (COD_PROMOCAO)",
                                              "ALTER TABLE TB_CLIENTE ADD CONSTRAINT TB_PROMOCAO_TB_CLIENTE_FK FOREIGN KEY (COD_PROMOCAO) REFERENCES TB_PROMOCAO (COD_PROMOCAO)",
                                              "ALTER TABLE TB_EMPRESAS ADD CONSTRAINT TB_EMPRESAS_TB_PROMOCAO_FK FOREIGN KEY (COD_TABELA_PADRAO) REFERENCES TB_PROMOCAO (COD_PROMOCAO)",
                                              "ALTER TABLE TB_PROMO_PRODUTO ADD CONSTRAINT TB_PROMO_PRODUTO_TB_PROMOCAO_FK FOREIGN KEY (COD_PROMOCAO) REFERENCES TB_PROMOCAO (COD_PROMOCAO)"}
                    Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False))
                Next
                Dim oCmd As New GenericCommand(Script.Alteracao, oCn)
                oCmd.Parameters.AddWithValue("@CODLOJA", "0001")
                Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False, False, False, True))
                ' For VARCHAR, SYS.COLUMNS.MAX_LENGTH counts bytes, one per character, so 7 means
                ' Alteracao brought the column back to seven characters; the next line checks that
                ' the key was put back.
                Assert.Equal(7, Contar(oCn, "SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'COD_PROMOCAO' AND OBJECT_ID = OBJECT_ID('TB_PROMOCAO')"))
                Assert.Equal(1, Contar(oCn, "SELECT COUNT(*) FROM SYS.OBJECTS WHERE NAME = 'TB_PROMOCAO_PK'"))

                ' The general script that follows, built as at a first start, adds the clients' and stores' keys again.
                Dim drEmpresa As DataRow = Publicas.drEmpresa
                Publicas.drEmpresa = Nothing
                Try
                    Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(Script.ScriptGeral(False), oCn), True, False, False, True))
                Finally
                    Publicas.drEmpresa = drEmpresa
                End Try
                Assert.Equal(2, Contar(oCn, "SELECT COUNT(*) FROM SYS.OBJECTS WHERE NAME IN ('TB_PROMOCAO_TB_CLIENTE_FK', 'TB_EMPRESAS_TB_PROMOCAO_FK')"))
            End Using
        End Sub

        <Fact>
        Public Sub TabelasAntigasComLinhasRecebemAsColunasObrigatoriasEAChave()
            ' A separate database with no Estruturar call, so the scripts meet only the tables
            ' created here.
            Using oCn = oBanco.Conectar("ANTIGA")
                ' Tables of an older structure, with rows, that lack their NOT NULL columns.
                For Each sTexto As String In {"CREATE TABLE TB_DADOS_ECF (NRO_SERIE VARCHAR(30))", "INSERT INTO TB_DADOS_ECF (NRO_SERIE) VALUES ('1')",
                                              "CREATE TABLE TB_OPERACAO_FISCAL (DSC_OPERACAO VARCHAR(100))", "INSERT INTO TB_OPERACAO_FISCAL (DSC_OPERACAO) VALUES ('VENDA')",
                                              "CREATE TABLE TB_VENDAS (COD_CAIXA VARCHAR(5))", "INSERT INTO TB_VENDAS (COD_CAIXA) VALUES ('1')",
                                              "CREATE TABLE TB_TITULO_FINANCEIRO (VLR_TITULO DECIMAL(12,4))", "INSERT INTO TB_TITULO_FINANCEIRO (VLR_TITULO) VALUES (10)",
                                              "CREATE TABLE TB_DADOS_OPERACAO (IDE_CFOP INT)", "INSERT INTO TB_DADOS_OPERACAO (IDE_CFOP) VALUES (5102)"}
                    Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False))
                Next
                ' The scripts are built as at a first start, with no company row read (Script.Reducao takes the UF default
                ' from it), whatever an earlier test left there.
                Dim drEmpresa As DataRow = Publicas.drEmpresa
                Publicas.drEmpresa = Nothing
                Try
                    For Each sTexto As String In {Script.Inicial, Script.ScriptGeral(False)}
                        Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), True, False, False, True))
                    Next
                Finally
                    Publicas.drEmpresa = drEmpresa
                End Try
                ' Each of the five old tables must end with its primary key, even though rows
                ' already existed when the required columns were added.
                Assert.Equal(5, Contar(oCn, "SELECT COUNT(*) FROM SYS.OBJECTS WHERE NAME IN ('TB_DADOS_ECF_PK', 'TB_OPERACAO_FISCAL_PK', 'TB_VENDAS_PK', 'TB_TITULO_FINANCEIRO_PK', 'TB_DADOS_OPERACAO_PK')"))
                ' The existing row keeps its description and gets 0 in the new IDE_CFOP column.
                Assert.Equal(1, Contar(oCn, "SELECT COUNT(*) FROM TB_OPERACAO_FISCAL WHERE IDE_CFOP = 0 AND DSC_OPERACAO = 'VENDA'"))
            End Using
        End Sub

    End Class

End Namespace
