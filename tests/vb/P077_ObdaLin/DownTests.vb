Imports System.Reflection
Imports Conexao
Imports Xunit

Namespace P077

    Partial Public Class ObdaLinTests

        ''' <summary>
        ''' An online database whose structure an earlier version built (TB_DOWN.INF_VERSAO of 20 characters,
        ''' TB_OCORRENCIA.COD_USUARIO of 5): the structure's upgrade widens both, and the timer's first run (Geral, a full
        ''' load, which records its occurrences as user OBDALIN) records its download dates and the program's version in
        ''' TB_DOWN, with no error shown in the window.
        ''' </summary>
        <Fact>
        Public Sub DescidaGravaDataEVersaoEmTB_DOWN()
            Executar(oWeb, "ALTER TABLE TB_DOWN ALTER COLUMN INF_VERSAO VARCHAR(20) NULL DELETE FROM TB_DOWN WHERE COD_LOJA = '0001' " &
                           "DELETE FROM TB_OCORRENCIA WHERE LEN(COD_USUARIO) > 5 ALTER TABLE TB_OCORRENCIA ALTER COLUMN COD_USUARIO VARCHAR(5) NULL")
            Auxiliares.Publicas.drEmpresa = Nothing
            Dim oDados As New Util.Server With {.sIP = "127.0.0.1," & oBanco.Porta, .sPorta = CStr(oBanco.Porta), .sUser = "sa", .sPWD = "senha", .sBD = Online, .iTimer = 60}
            Assert.True(Util.VerificaBanco(Nothing, oDados, Auxiliares.Auxiliar.TipoConexao.Local, True, "0001", "N", ""))
            ' The version text as the window's start sets it (FormSol001_Load, which a test host's arguments skip).
            GetType(ObdaLin.FormSol001).GetField("_sVersao", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(oForm, "VERSÃO 2.0 01/04/2024")

            GetType(ObdaLin.FormSol001).GetMethod("Geral", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, Nothing)

            Dim sAvisos As String = oForm.Controls.Find("AvisoTextBox", True)(0).Text
            Assert.True(sAvisos.IndexOf("Erro", StringComparison.OrdinalIgnoreCase) < 0, sAvisos)
            Using oCmd As New SqlClient.SqlCommand("SELECT INF_VERSAO, DTA_TABDIV, DTA_PRDBAS FROM TB_DOWN WHERE COD_LOJA = '0001'", oWeb)
                Using oLeitor = oCmd.ExecuteReader()
                    Assert.True(oLeitor.Read(), sAvisos)
                    Assert.Equal("VERSÃO 2.0 01/04/2024", oLeitor.GetString(0))
                    Assert.Equal(Date.Today, oLeitor.GetDateTime(1).Date)
                    Assert.Equal(Date.Today, oLeitor.GetDateTime(2).Date)
                End Using
            End Using
        End Sub

    End Class

End Namespace
