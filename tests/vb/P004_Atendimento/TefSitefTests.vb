Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The card paid through SiTef, set up as 060 Configurar TEF saves it: its client (stubs/TefCliente) approves 10,00
        ''' exchanged through 018's SiTef files (the amount with its decimal comma), the card slip goes to the SAT and the client gets
        ''' the confirmation.
        ''' </summary>
        <Fact>
        Public Sub CartaoAprovadoPeloSitefNoCheckOut()
            CartaoPeloTef("C", "SITEF", "intpos.001")
        End Sub

        ''' <summary>The same sale through ConvCard's client, which acknowledges each request with its .ok file.</summary>
        <Fact>
        Public Sub CartaoAprovadoPeloConvCardNoCheckOut()
            CartaoPeloTef("V", "CONVCARD", "crtsol.001", ".ok")
        End Sub

        Private Sub CartaoPeloTef(ByVal sCodigo As String, ByVal sTef As String, ByVal sArquivo As String, Optional ByVal sConfirmacao As String = ".sts")
            oLoja.Executa("INSERT INTO TB_TEF (COD_LOJA, COD_TEF, DSC_TEF, STATUS_TEF, DSC_DESCRICAO, DTA_ULT_ALTERACAO) VALUES ('0001', @C, @D, 'A', 'REDE TESTE', GETDATE())", "@C", sCodigo, "@D", sTef)
            Dim sReq As String = Path.Combine(oLoja.Pasta, "tefreq"), sResp As String = Path.Combine(oLoja.Pasta, "tefresp")
            For Each aChave As String() In {({"REQ", sReq & Path.DirectorySeparatorChar}), ({"RESP", sResp & Path.DirectorySeparatorChar}), ({"ARQUIVO", sArquivo}), ({"TIMER", "10"})}
                Almevik.ProPublicas.Configuracao(Nothing, "TEF " & sTef, aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.SeteShop, "", "0001", Auxiliares.Auxiliar.TipoConexao.Local, "W")
            Next
            Using oTef As New TefCliente.Cliente(sReq, sResp, 100000, sConfirmacao)
                Dim oSat = Integrador(2)
                Abre("C", AtePagamento.Concat({
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                                  Controle(Of TextBox)(f, "CartaoOnTextBox").Text = "10,00"
                                                                                  Tecla(Controle(Of Control)(f, "CartaoOnTextBox"), Keys.Enter)
                                                                              End Sub),
                     Na(Of wfrmMsgRetorno.frmMsgDisplay)(Sub(f) Tecla(f, Keys.Escape)),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                Assert.Equal({"000001"}, oTef.Confirmadas)
                Assert.Contains("NSU 000001", String.Join(vbLf, oSat.Result))
                Assert.Equal(10D, CDec(oLoja.Ler("SELECT VLR_PAGAMENTO FROM TB_PAGAMENTOS").Rows(0)(0)))
            End Using
        End Sub

    End Class

End Namespace
