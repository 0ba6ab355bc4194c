Imports System.IO
Imports Auxiliares
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports Xunit

Namespace P005

    ''' <summary>
    ''' The scripts the program sends to build and upgrade a store database (Conexao.Util runs
    ''' Inicial, Alteracao, ScriptGeral, DeletaTabela and Alimenta_Tabelas in that order): each must
    ''' be one batch SQL Server accepts, whose table and column changes are guarded, so a second run
    ''' on the same database does not fail.
    ''' </summary>
    Public Class ScriptTests

        Private Shared Function Lotes(ByVal sScript As String) As TSqlScript
            Dim lErros As IList(Of ParseError) = Nothing
            Dim oScript As TSqlFragment = New TSql160Parser(True).Parse(New StringReader(sScript), lErros)
            Assert.True(lErros.Count = 0, String.Join(vbCrLf, lErros.Select(Function(e) "linha " & e.Line & ": " & e.Message)))
            Return DirectCast(oScript, TSqlScript)
        End Function

        ''' <summary>
        ''' Statements that would fail on a second run unless an IF guards them: creating or dropping
        ''' a table and adding a column. Work tables (#) are left aside.
        ''' </summary>
        Private Class SemGuarda
            Inherits TSqlFragmentVisitor

            Public ReadOnly Lista As New List(Of String)
            Private _iNivel As Integer

            Public Overrides Sub ExplicitVisit(ByVal node As IfStatement)
                _iNivel += 1
                MyBase.ExplicitVisit(node)
                _iNivel -= 1
            End Sub

            Private Sub Anotar(ByVal node As TSqlStatement, ByVal oTabela As SchemaObjectName)
                If _iNivel = 0 AndAlso Not oTabela.BaseIdentifier.Value.StartsWith("#") Then Lista.Add(node.GetType.Name & " " & oTabela.BaseIdentifier.Value & " (linha " & node.StartLine & ")")
            End Sub

            Public Overrides Sub ExplicitVisit(ByVal node As CreateTableStatement)
                Anotar(node, node.SchemaObjectName)
                MyBase.ExplicitVisit(node)
            End Sub

            Public Overrides Sub ExplicitVisit(ByVal node As DropTableStatement)
                If Not node.IsIfExists Then
                    For Each oTabela As SchemaObjectName In node.Objects
                        Anotar(node, oTabela)
                    Next
                End If
                MyBase.ExplicitVisit(node)
            End Sub

            Public Overrides Sub ExplicitVisit(ByVal node As AlterTableAddTableElementStatement)
                If node.Definition.ColumnDefinitions.Count > 0 Then Anotar(node, node.SchemaObjectName)
                MyBase.ExplicitVisit(node)
            End Sub

            Public Shared Function Em(ByVal oScript As TSqlScript) As List(Of String)
                Dim oVisitor As New SemGuarda
                oScript.Accept(oVisitor)
                Return oVisitor.Lista
            End Function
        End Class

        <Fact>
        Public Sub EstruturaGeralEUmLoteGuardadoNaOrdemDasTabelas()
            Dim sScript As String = Script.ScriptGeral(False)
            Dim oScript As TSqlScript = Lotes(sScript)
            Assert.Empty(SemGuarda.Em(oScript))

            ' The order header is created before its items, and each key entry follows its table.
            Dim iEcomc As Integer = sScript.IndexOf("CREATE TABLE TB_ECOMC")
            Dim iChaveEcomc As Integer = sScript.IndexOf("ADD CONSTRAINT tb_ecomc_PK PRIMARY KEY (cod_loja, dta_orcamento, nro_orcamento, nro_ecommerce, cod_ecommerce, sts_ecommerce)")
            Dim iEcomd As Integer = sScript.IndexOf("CREATE TABLE TB_ECOMD")
            Dim iChaveEcomd As Integer = sScript.IndexOf("ADD CONSTRAINT tb_ecomd_PK PRIMARY KEY (")
            Assert.True(iEcomc >= 0 AndAlso iEcomc < iChaveEcomc AndAlso iChaveEcomc < iEcomd AndAlso iEcomd < iChaveEcomd)
        End Sub

        <Fact>
        Public Sub AlteracaoDeclaraAsVariaveisUmaVezEGuardaCadaPasso()
            Dim sScript As String = Script.Alteracao()
            Dim oScript As TSqlScript = Lotes(sScript)
            Assert.Empty(SemGuarda.Em(oScript))
            Assert.Single(oScript.Batches)
            Assert.Single(oScript.Batches(0).Statements.OfType(Of DeclareVariableStatement))

            ' A retired column loses its default constraint before it is dropped.
            Dim iDefault As Integer = sScript.IndexOf("SELECT @SQL = 'ALTER TABLE TB_ECOMC DROP CONSTRAINT ' + NAME")
            Dim iColuna As Integer = sScript.IndexOf("ALTER TABLE TB_ECOMC DROP COLUMN ide_transportadora")
            Assert.True(iDefault >= 0 AndAlso iDefault < iColuna)

            ' ide_produto is widened while it still has its old size, then made NOT NULL.
            Dim iTamanho As Integer = sScript.IndexOf("ALTER TABLE TB_ECOMD ALTER COLUMN ide_produto varchar(70) NOT NULL")
            Dim iNulo As Integer = sScript.IndexOf("EXEC ('UPDATE TB_ECOMD SET ide_produto = '''' WHERE ide_produto IS NULL')")
            Assert.True(iTamanho >= 0 AndAlso iTamanho < iNulo)

            ' The terminal key takes the store only after the store column exists.
            Dim iLoja As Integer = sScript.IndexOf("ALTER TABLE TB_TEF ADD cod_loja varchar(10) NOT NULL DEFAULT ''")
            Dim iChave As Integer = sScript.IndexOf("ALTER TABLE TB_TEF ADD CONSTRAINT tb_tef_PK PRIMARY KEY (cod_tef, cod_loja)")
            Assert.True(iLoja >= 0 AndAlso iLoja < iChave)
        End Sub

        <Fact>
        Public Sub CargaInsereSoAsLinhasQueFaltamDaLoja()
            Dim sCarga As String = Script.Alimenta_Tabelas(True)
            Lotes("DECLARE @CODLOJA VARCHAR(10) " & sCarga)

            ' One guarded insert per terminal code, matched by store and code, and no update, so a
            ' terminal switched on at the store stays on.
            For Each eTef As Publicas.enumTEF In [Enum].GetValues(GetType(Publicas.enumTEF))
                Dim sCodigo As String = Publicas.EnumDescription(eTef)
                Dim iGuarda As Integer = sCarga.IndexOf("IF NOT EXISTS (SELECT * FROM TB_TEF WHERE (COD_LOJA = @CODLOJA) AND (COD_LOJA = @CODLOJA AND COD_TEF = '" & sCodigo & "'))")
                Assert.True(iGuarda >= 0, sCodigo)
                Assert.True(sCarga.IndexOf("VALUES ('" & sCodigo & "', '" & eTef.ToString.ToUpper.Replace("_", " ") & "', 'I', '', @CODLOJA, GETDATE())", iGuarda) > iGuarda, sCodigo)
            Next
            Assert.DoesNotContain("UPDATE TB_TEF", sCarga)
            Assert.DoesNotContain("UPDATE TB_ECOMMERCE_CONFIG", sCarga)

            ' The PBM list comes after the hand-written blocks, so the GETNET rename runs first.
            Dim sPbm As String = Script.Alimenta_PBM()
            Lotes(sPbm)
            Assert.True(sPbm.IndexOf("AND DSC_PBM = 'GETNET'") < sPbm.IndexOf("IF NOT EXISTS (SELECT * FROM TB_PBM WHERE (COD_PBM = 'O'))"))
        End Sub

        <Fact>
        Public Sub RemocaoDeTabelasPodeRodarDeNovo()
            Dim oScript As TSqlScript = Lotes(Script.DeletaTabela())
            Assert.NotEmpty(oScript.Batches(0).Statements)
            Assert.Empty(SemGuarda.Em(oScript))
        End Sub

    End Class

End Namespace
