Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Funcional Card WS (C) the store's one active programme, and its service stand-in
        ''' (stubs/FuncionalCardWS) with login LOJA:segredo, card 12345678901 of JOAO DA SILVA and product 400
        ''' at 25 % off, which issued 300001 for a card it doesn't know (refused) and 300002 for that card's
        ''' unit of product 400; pointed at as FormConfigPBM saves it (URL, Usuario, Senha) with one copy of
        ''' its receipt. Gives the stand-in, to be ended by the test; its record is FuncionalCardWS.txt.
        ''' </summary>
        Private Function FuncionalCardWS() As Process
            oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'C' INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM, DTA_ULT_ALTERACAO) VALUES ('C', 'FUNCIONAL CARD WS', 'A', GETDATE()) " &
                          "UPDATE TB_OPERACAO_FISCAL SET FLG_PRINCIPAL = 'S'")
            Dim sDados As String = Path.Combine(oLoja.Pasta, "FuncionalCardWS.dat")
            File.WriteAllLines(sDados, {"cartao 12345678901 JOAO DA SILVA", "produto 400 10.00 25 DIPIRONA 500MG", "autoriza 99999999999 400:1", "autoriza 12345678901 400:1"})
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Dim oServico As Process = P021Banco.StandIn.Iniciar("FuncionalCardWS", iPorta & " LOJA:segredo """ & sDados & """ """ & Path.Combine(oLoja.Pasta, "FuncionalCardWS.txt") & """")
            Dim oDados As New PBM.clsFuncionalCardWS.WC.WSCfg With {.sURL = "http://127.0.0.1:" & iPorta & "/", .sUsuario = "LOJA", .sSenha = "segredo"}
            PBM.clsFuncionalCardWS.BuscarDadosWC(Nothing, oDados, PBM.clsFuncionalCardWS._sSecaoCfg, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            Almevik.ProPublicas.Configuracao(Nothing, PBM.clsFuncionalCardWS._sSecaoCfg, "Vias", "1", Almevik.ProPublicas.ConfiguracaoEnum.INI, , "0001", , "W")
            Return oServico
        End Function

        Private Sub FimFuncionalCardWS(ByVal oServico As Process)
            Try
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            oServico.Dispose()
            oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'C' DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'FUNCIONALCARDWS'")
        End Sub

        ''' <summary>The programme's capture screen once shown, typed through the display: seller V1, the card, the authorisation and its date and time, each ended with Enter, then F12.</summary>
        Private Shared Function CapturaWS(ByVal sCartao As String, ByVal sAutorizacao As String) As Passo
            Return Quando(Of PBM.FormFuncionalCardWSCapturaPreAutorizacao)(AddressOf Mostrada, Sub(f)
                                                                                                   For Each sCampo As String In {"V1", sCartao, sAutorizacao, Now.ToString("ddMMyyyyHHmmss")}
                                                                                                       Teclado.Digita(f, sCampo)
                                                                                                       Teclado.Tecla(f, "Return")
                                                                                                   Next
                                                                                                   Teclado.Tecla(f, "F12")
                                                                                               End Sub)
        End Function

        ''' <summary>
        ''' Funcional Card WS: the checkout's PBM button, the programme confirmed at once as the only one, the card and authorisation typed
        ''' and the pre-authorisation read from the stand-in, whose item comes in at the programme's price; the
        ''' sale paid in cash is confirmed on the stand-in, its CF-e's key sent to it with the sale's day and its receipt printed.
        ''' </summary>
        <Fact>
        Public Sub VendaAutorizadaPelaFuncionalCardWSNoCheckOut()
            Dim oServico As Process = FuncionalCardWS()
            Dim sPedidos As String
            Try
                sPedidos = PagaAutorizada(Nothing, {CapturaWS("12345678901", "300002")})
            Finally
                FimFuncionalCardWS(oServico)
            End Try
            VendaDoPrograma("C", sPedidos)
            Assert.Contains("AUTORIZACAO: 300002", sPedidos)
            Dim sRegistro As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "FuncionalCardWS.txt"))
            Assert.Contains("Sales_confirmPreAuthorizedSale storeCode=", sRegistro)
            Assert.Contains("customerCode=12345678901 authorizationID=300002 -> CONFIRMADA", sRegistro)
            Assert.Matches("authorizationID=300002 saleDate=\d{4}-\d\d-\d\d -> NOTA 35241212345678000195590000012340001234567890", sRegistro)
        End Sub

        ''' <summary>The authorisation the stand-in issued for a card it doesn't know: its reason is shown and the checkout stays empty.</summary>
        <Fact>
        Public Sub CartaoDesconhecidoRecusadoPelaFuncionalCardWS()
            Dim oServico As Process = FuncionalCardWS()
            Dim sMensagem As String = String.Empty
            Try
                Abre("C", PbmNoCheckOut(Nothing, CapturaWS("99999999999", "300001"),
                     Na(Of PBM.FormMsg)(Sub(f)
                                            sMensagem = CType(f, PBM.FormMsg).rtMensagem.Text
                                            f.DialogResult = DialogResult.OK
                                        End Sub),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Controle(Of Control)(f, "PbmButton").Enabled AndAlso Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")))
            Finally
                FimFuncionalCardWS(oServico)
            End Try
            Assert.Equal("Cartão 99999999999 não cadastrado no programa.", sMensagem)
            Assert.DoesNotContain("CONFIRMADA", File.ReadAllText(Path.Combine(oLoja.Pasta, "FuncionalCardWS.txt")))
        End Sub

    End Class

End Namespace
