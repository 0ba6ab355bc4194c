Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Xunit

Namespace P077

    ''' <summary>
    ''' How one download step writes a row the store's database already holds in another form: the
    ''' upsert finds the row by its key, and stock is taken from the head office only where it asks.
    ''' </summary>
    Partial Public Class ObdaLinTests

        Private Function Valor(ByVal sTexto As String) As Object
            Using oCmd As New SqlCommand(sTexto, oLocal)
                Return oCmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>A classification renamed at the head office is renamed in the store (it was inserted again under its code).</summary>
        <Fact>
        Public Sub ClassificacaoRenomeadaNoOnlineMudaNaLoja()
            Executar(oLocal, "DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = '7Z' INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO) VALUES ('7Z', 'ANTIGA')")
            Executar(oWeb, "DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = '7Z' INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO, DTA_ULT_ALTERACAO) VALUES ('7Z', 'NOVA', GETDATE())")

            Dim sLinha As String = String.Empty
            Assert.True(Atualizar("AtuClassificacao", sLinha, Date.Today.AddDays(-1).ToString("yyyyMMdd HH:mm:ss")), sLinha)

            Assert.Equal("NOVA", Valor("SELECT DSC_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = '7Z'"))
        End Sub

        ''' <summary>The store's scale is written even when another store's scale has the same code in its database.</summary>
        <Fact>
        Public Sub BalancaDaLojaEntraComOMesmoCodigoDeOutraLoja()
            Executar(oLocal, "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0002') INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0002', 'BAIRRO', 'F', 'SP') " &
                             "DELETE FROM TB_BALANCA WHERE COD_BALANCA = '77' INSERT INTO TB_BALANCA (COD_LOJA, COD_BALANCA, DSC_BALANCA) VALUES ('0002', '77', 'BAIRRO')")
            Executar(oWeb, "DELETE FROM TB_BALANCA WHERE COD_BALANCA = '77' INSERT INTO TB_BALANCA (COD_LOJA, COD_BALANCA, DSC_BALANCA, DTA_ULT_ALTERACAO) VALUES ('0001', '77', 'CENTRO', GETDATE())")

            Dim sLinha As String = String.Empty
            Assert.True(Atualizar("AtuBalancas", sLinha, String.Empty), sLinha)

            Assert.Equal("CENTRO", Valor("SELECT DSC_BALANCA FROM TB_BALANCA WHERE COD_BALANCA = '77' AND COD_LOJA = '0001'"))
            Assert.Equal("BAIRRO", Valor("SELECT DSC_BALANCA FROM TB_BALANCA WHERE COD_BALANCA = '77' AND COD_LOJA = '0002'"))
        End Sub

        ''' <summary>
        ''' A dated stock download takes the head office's quantity only for the product flagged for
        ''' reconciliation; the product after it keeps the store's own count.
        ''' </summary>
        <Fact>
        Public Sub EstoqueSoDoProdutoConciliadoVemDoOnline()
            For Each oCn As SqlConnection In {oLocal, oWeb}
                Executar(oCn, "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('7771', '7772') DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('7771', '7772') " &
                              "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('7771', 'CONCILIADO') " &
                              "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('7772', 'CONTADO NA LOJA')")
            Next
            Executar(oLocal, "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE) VALUES ('7771', '0001', 5) " &
                             "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE) VALUES ('7772', '0001', 5)")
            Executar(oWeb, "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, FLG_CONCILIACAO, DTA_ULT_ALTERACAO) VALUES ('7771', '0001', 100, 'S', GETDATE()) " &
                           "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, FLG_CONCILIACAO, DTA_ULT_ALTERACAO) VALUES ('7772', '0001', 100, 'N', GETDATE())")
            ' The store's row, as the window's start reads it (the reconciliation names its store).
            Dim dtEmpresa As New DataTable
            Using oLeitor As New SqlDataAdapter("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '0001'", oLocal)
                oLeitor.Fill(dtEmpresa)
            End Using
            Auxiliares.Publicas.drEmpresa = dtEmpresa.Rows(0)

            Dim aArgumentos As Object() = {String.Empty, Date.Now.ToString("yyyyMMdd HH:mm:ss"), Date.Today.AddDays(-1).ToString("yyyyMMdd HH:mm:ss"), String.Empty}
            Assert.True(CBool(GetType(ObdaLin.FormSol001).GetMethod("AtuPrdEst", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, aArgumentos)), CStr(aArgumentos(0)))

            Assert.Equal(100D, CDec(Valor("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7771' AND COD_LOJA = '0001'")))
            Assert.Equal(5D, CDec(Valor("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7772' AND COD_LOJA = '0001'")))
        End Sub

        ''' <summary>
        ''' A product code changed at the head office (its deletion row, as AtuPrdbas reads it) moves the
        ''' store's stock row to the new code also where the store's database lacks the stock table's key.
        ''' </summary>
        <Fact>
        Public Sub TrocaDeCodigoLevaOEstoqueSemAChaveDaTabela()
            Executar(oLocal, "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('7781', '7782') DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('7781', '7782') " &
                             "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('7781', 'CODIGO ANTIGO') " &
                             "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE) VALUES ('7781', '0001', 3) " &
                             "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK') ALTER TABLE TB_PRODUTO_ESTOQUE DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK")
            Dim dtTroca As New DataTable
            dtTroca.Columns.Add("COD_DELETADO") : dtTroca.Columns.Add("COD_AUXILIAR")
            dtTroca.Rows.Add("7781", "7782")

            Assert.True(ObdaLin.ClassLocal.AlteraCodigo(dtTroca))

            Assert.Equal(3D, CDec(Valor("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7782' AND COD_LOJA = '0001'")))
            Assert.Equal(0, CInt(Valor("SELECT COUNT(*) FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7781'")))
        End Sub

        ''' <summary>A fiscal printer downloaded from the head office keeps its complement in the store.</summary>
        <Fact>
        Public Sub ImpressoraFiscalDesceComOComplemento()
            For Each oCn As SqlConnection In {oLocal, oWeb}
                Executar(oCn, "DELETE FROM TB_IMPRESSORAS_FISCAL WHERE COD_IMPRESSORAS_FISCAL = 'Z'")
            Next
            Executar(oWeb, "INSERT INTO TB_IMPRESSORAS_FISCAL (COD_IMPRESSORAS_FISCAL, DSC_IMPRESSORAS_FISCAL, DSC_COMPLEMENTO, DSC_AUXILIAR, COD_LOJA, DTA_ULT_ALTERACAO) " &
                           "VALUES ('Z', 'BEMATECH MP4000', 'S', '9600;8;0;0;16393', '0001', GETDATE())")

            Dim sLinha As String = String.Empty
            Assert.True(Atualizar("AtuImpressorasFiscal", sLinha, Date.Today.AddDays(-1).ToString("yyyyMMdd HH:mm:ss")), sLinha)

            Assert.Equal("S", Valor("SELECT DSC_COMPLEMENTO FROM TB_IMPRESSORAS_FISCAL WHERE COD_IMPRESSORAS_FISCAL = 'Z' AND COD_LOJA = '0001'"))
        End Sub

        ''' <summary>
        ''' A user's access rights refreshed while the online database can't be read (its connection dropped) stay in
        ''' the store as they were; read again, the rights the head office no longer holds for the user go.
        ''' </summary>
        <Fact>
        Public Sub AcessosFicamSeOOnlineCaiESaemQuandoOOnlineNaoOsTem()
            Executar(oLocal, "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = 'A7' DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'A7' " &
                             "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG) VALUES ('A7', 'ANA', 'A') " &
                             "INSERT INTO TB_ACESSOS (COD_LOJA, COD_USUARIO_SISTEMA, ID_MODULO) VALUES ('0001', 'A7', 601)")
            Executar(oWeb, "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = 'A7'")
            Dim oComando As Conexao.GenericCommand = CType(GetType(ObdaLin.FormSol001).GetField("_oComandoOnline", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm), Conexao.GenericCommand)
            Dim oAcessos As MethodInfo = GetType(ObdaLin.FormSol001).GetMethod("AtuAcessos", BindingFlags.Instance Or BindingFlags.NonPublic)

            Dim oFechada As Socket = P021Banco.StandIn.PortaFechada()
            oComando.Connection = New SqlConnection("Data Source=127.0.0.1," & CType(oFechada.LocalEndPoint, IPEndPoint).Port & ";Initial Catalog=" & Online & ";User ID=sa;Password=senha;Connect Timeout=5")
            Dim ex = Assert.Throws(Of TargetInvocationException)(Function() oAcessos.Invoke(oForm, {"A7"}))
            Assert.StartsWith("Erro AtuAcessos", ex.InnerException.Message)
            Assert.Equal(1, CInt(Valor("SELECT COUNT(*) FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = 'A7'")))
            oFechada.Close()

            oComando.Connection = oWeb
            Assert.True(CBool(oAcessos.Invoke(oForm, {"A7"})))
            Assert.Equal(0, CInt(Valor("SELECT COUNT(*) FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = 'A7'")))
        End Sub

    End Class

End Namespace
