' Checks that an upload run sends a payable title even when another title of the same day is
' already marked sent in the control file. It writes two open payable titles, points the
' integration at the test's own service and activates it, and seeds the control file with the
' second title. It then runs the upload and checks the control file and the JSON the service kept.
Imports System.IO
Imports Auxiliares.Publicas
Imports Integracao
Imports Xunit

Namespace P057

    Partial Public Class LocAppTests

        ''' <summary>
        ''' SolleNix's accounts payable of the day before billing: a title not yet sent, followed on the same day by one the
        ''' control file already marks sent, still goes to the service in the day's batch and is marked sent.
        ''' </summary>
        <Fact>
        Public Sub ContasPagarEnviadasApesarDeTituloJaEnviado()
            ' The Using disposes the service even when an assertion fails; its address and key
            ' feed the integration settings below.
            Using oServico As New P078.ServicoIntegracoes
                Executa("DELETE FROM TB_TITULO_FINANCEIRO WHERE FLG_CTA = 'P' " &
                        "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_RELACIONADO, VLR_TITULO, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, FLG_CTA, COD_LOJA, NRO_PARCELA_ATUAL, DTA_VENCIMENTO) VALUES " &
                        "('8001', '20240509 10:00:00', 'F1', 50, 'A', 'F', 'P', '0001', 1, '20240609'), ('8002', '20240509 11:00:00', 'F1', 70, 'A', 'F', 'P', '0001', 1, '20240609')")
                Dim oIntegracoes As New ClassIntegracoes(Nothing, Auxiliares.Auxiliar.TipoConexao.Local)
                ' Find returns Nothing when no integration has this description, so the
                ' assignments below would then throw.
                Dim oSolleNix As ClassIntegracoes.IntegracoesAtivas = oIntegracoes.GetIntegracoes("").Find(Function(o) o.Descricao = "SolleNix")
                oSolleNix.URL = oServico.sEndereco & "sollenix/"
                oSolleNix.Chave = P078.ServicoIntegracoes.Chave
                oSolleNix.TimeOutUP = 60
                oSolleNix.Status = "A"
                oIntegracoes.PutIntegracoes(oSolleNix)
                Assert.True(oIntegracoes.Ativo())
                Dim sControle As String = Path.Combine(sPasta, "Integracao", "SolleNix.ini")
                ' The INI write needs the Integracao folder to exist first.
                Directory.CreateDirectory(Path.GetDirectoryName(sControle))
                ' Pre-marks the second title under the section for the titles' shared day, so only
                ' the first one is left unsent.
                objINI.VarInis("dados_contas_pagar 20240509", "A_8002110000_F1_1", "O", sControle, "W")
                ' The lambda is true once the first title's key is marked "O" in the control file.
                Dim sMsg As String = Rodar(oIntegracoes, "U",
                                           Function() File.ReadAllText(sControle).Contains("A_8001100000_F1_1=O"))
                ' On failure, the message joins the text returned by Rodar with the whole control
                ' file.
                Assert.True(File.ReadAllText(sControle).Contains("A_8001100000_F1_1=O"), sMsg & File.ReadAllText(sControle))
                Assert.Contains("""chave_pagar"": ""8001100000_F1_1""", oServico.Guardado("SolleNix", Cnpj, "dados_contas_pagar.json"))
            End Using
        End Sub

    End Class

End Namespace
