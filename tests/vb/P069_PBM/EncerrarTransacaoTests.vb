Imports System.IO
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The checkout's closing of a programme's transaction once its receipt is printed
    ''' (ClassPBM.EncerrarTransacao), against the UltraCard service stand-in (stubs/UltraCard) started on
    ''' a free loopback port for each test; the section "UltraCard" points the program at it.
    ''' </summary>
    Public Class EncerrarTransacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oServico As Process
        Private ReadOnly sRegistro As String = Path.Combine(Path.GetTempPath(), "ultracard_" & Guid.NewGuid.ToString("N") & ".txt")

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            oServico = P021Banco.StandIn.Iniciar("UltraCard", iPorta & " 900:SENHA_TESTE """ & sRegistro & """")
            Dim oDados As New clsUltraCard.WS.WSCfg01 With {.sURL = "http://127.0.0.1:" & iPorta & "/", .sNomeAdministradora = "ULTRACARD",
                                                             .sCodigoEstabelecimento = "900", .sSenhaEstabelecimento = "SENHA_TESTE"}
            clsUltraCard.BuscarDadosWS(Nothing, oDados, "UltraCard", Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            File.Delete(sRegistro)
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'ULTRACARD'")
            oLoja.Dispose()
        End Sub

        ''' <summary>A closing the service refuses (a sale it never confirmed) is told to the operator and reaches the checkout as not done.</summary>
        <Fact>
        Public Sub EncerramentoRecusadoNaoValeComoFeito()
            Dim strAut As New ClassPBM.ConfirmacaoAutorizacao With {.sCodPbm = ClassPBM.ULTRACARD, .sCodTerminal = "1", .sNroAutorizacao = "999999", .bImprimiuCpv = True}
            Dim strRec As New ClassPBM.Recebimento With {.sCodTerminal = "1", .sNroAutorizacao = "999999"}
            Dim sMensagem As String = Nothing
            Dim bEncerrou As Boolean = True
            P043.Passos.Executar(Sub() bEncerrou = ClassPBM.EncerrarTransacao(Nothing, strRec, strAut),
                                 P043.Passos.Em(Of FormMsg)(Sub(f)
                                                                sMensagem = f.rtMensagem.Text
                                                                f.DialogResult = DialogResult.OK
                                                            End Sub))
            Assert.False(bEncerrou)
            Assert.False(strAut.bTrnOk)
            Assert.Contains("Transação 999999 Não Encontrada", sMensagem)
        End Sub

    End Class

End Namespace
