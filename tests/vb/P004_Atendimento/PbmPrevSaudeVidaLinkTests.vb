Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The file-exchanged programmes PrevSaude (S) and VidaLink (4) active in the store (product 400's fiscal
        ''' operation its principal one, which the authorised items are read with), their folders on
        ''' terminal 01 as FormConfigPBM saves them, and the programme's data for its stand-in: authorisation
        ''' 123456 of MARIA SOUZA's card for one unit of product 400 at 25 % off; gives the stand-in's folders.
        ''' </summary>
        Private Function Programa(ByVal sSecao As String) As String()
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM IN ('S', '4') UPDATE TB_OPERACAO_FISCAL SET FLG_PRINCIPAL = 'S'")
            Dim aPastas As String() = {Path.Combine(oLoja.Pasta, sSecao & "envio"), Path.Combine(oLoja.Pasta, sSecao & "resposta"), Path.Combine(oLoja.Pasta, sSecao & ".txt")}
            For Each aChave As String() In {({"ENVIO", aPastas(0)}), ({"RESPOSTA", aPastas(1)}), ({"TIMEOUT", "30"})}
                Almevik.ProPublicas.Configuracao(Nothing, sSecao, aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "01", "0001", Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            Next
            File.WriteAllText(aPastas(2), "123456;6000111122223333;MARIA SOUZA;400;1;10.00;25")
            Return aPastas
        End Function

        ''' <summary>
        ''' The checkout's PBM button, the programme chosen in FormPBM (with sCodigo Nothing, the store's one active
        ''' programme, which FormPBM confirms at once), then the programme's own screens (aCaptura).
        ''' </summary>
        Private Shared Function PbmNoCheckOut(ByVal sCodigo As String, ByVal ParamArray aCaptura() As Passo) As Passo()
            Return {Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                    Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick())}.Concat(
                    If(sCodigo Is Nothing, New Passo() {}, {Na(Of Atendimento.FormPBM)(Sub(f)
                                                                                         Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = sCodigo
                                                                                         Tecla(f, Keys.F12)
                                                                                     End Sub)})).Concat(aCaptura).ToArray
        End Function

        ''' <summary>The authorisation's seller and number typed on the programme's capture screen once it is shown (its Load connects), then F12.</summary>
        Private Shared Function Captura(Of TForm As Form)(ByVal sAutorizacao As String) As Passo
            Return Quando(Of TForm)(AddressOf Mostrada, Sub(f)
                                                            Controle(Of TextBox)(f, "VendedorTextBox").Text = "V1"
                                                            Controle(Of MaskedTextBox)(f, "AutorizacaoMaskedTextBox").Text = sAutorizacao
                                                            Tecla(f, Keys.F12)
                                                        End Sub)
        End Function

        ''' <summary>The sale loaded by the authorisation, paid in cash and closed with the programme; gives the SAT's requests.</summary>
        Private Function PagaAutorizada(ByVal sCodigo As String, ByVal aCaptura As Passo()) As String
            Dim oSat = Integrador(2)
            Abre("C", PbmNoCheckOut(sCodigo, aCaptura).Concat({
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Return String.Join(vbLf, oSat.Result)
        End Function

        ''' <summary>The sale's rows: 7,50 paid for product 400 at 10,00 less the programme's 2,50, under its code and authorisation.</summary>
        Private Sub VendaDoPrograma(ByVal sCodigo As String, ByVal sPedidos As String)
            Assert.Contains("10|1|T1800|1.0000|10.000|D$|2.50|400|", sPedidos)
            Assert.Contains(vbLf & "14|01|7.50|", sPedidos)
            Assert.Equal(7.5D, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V'").Rows(0)
            Assert.Equal(sCodigo, drItem("COD_ADMINISTRADOR").ToString.Trim)
            Assert.Equal({25D, 2.5D, 7.5D}, {CDec(drItem("PER_DESC_3")), CDec(drItem("VLR_DESC_3")), CDec(drItem("VLR_LIQUIDO"))})
        End Sub

        ''' <summary>
        ''' PrevSaude (the file form): the checkout's PBM button, PrevSaude chosen, the seller and the
        ''' authorisation typed and queried on the stand-in, whose item comes in at the programme's price; the
        ''' sale paid in cash is confirmed on the stand-in with its receipt number.
        ''' </summary>
        <Fact>
        Public Sub VendaAutorizadaPelaPrevSaudeNoCheckOut()
            Dim aPastas As String() = Programa("PREVSAUDE")
            Using oPrograma As New PrevSaudeArquivo.Autorizador(aPastas(0), aPastas(1), aPastas(2))
                VendaDoPrograma("S", PagaAutorizada("S", {Captura(Of PBM.FormPrevSaudeCapturaPreAutorizacao)("123456")}))
                Assert.Single(oPrograma.Confirmadas)
                Assert.StartsWith("123456;", oPrograma.Confirmadas(0))
            End Using
        End Sub

        ''' <summary>An authorisation PrevSaude doesn't know: its message is shown and the checkout stays empty.</summary>
        <Fact>
        Public Sub AutorizacaoDesconhecidaRecusadaPelaPrevSaude()
            Dim aPastas As String() = Programa("PREVSAUDE")
            Dim sMensagem As String = String.Empty
            Using oPrograma As New PrevSaudeArquivo.Autorizador(aPastas(0), aPastas(1), aPastas(2))
                Abre("C", PbmNoCheckOut("S", Captura(Of PBM.FormPrevSaudeCapturaPreAutorizacao)("999"),
                     Quando(Of PBM.FormPrevSaude)(Function(f) Controle(Of Control)(f, "OkButton").Visible, Sub(f)
                                                                                                          sMensagem = Controle(Of Control)(f, "MsgLabel").Text
                                                                                                          Controle(Of Button)(f, "OkButton").PerformClick()
                                                                                                      End Sub),
                     Na(Of PBM.FormPrevSaudeCapturaPreAutorizacao)(Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Controle(Of Control)(f, "PbmButton").Enabled AndAlso Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")))
                Assert.Equal("AUTORIZACAO NAO ENCONTRADA", sMensagem)
                Assert.Empty(oPrograma.Confirmadas)
            End Using
        End Sub

        ''' <summary>
        ''' VidaLink: the checkout's PBM button, VidaLink chosen, the seller and the authorisation typed and
        ''' queried on the stand-in, whose item comes in at the programme's price; the sale paid in cash is
        ''' confirmed on the stand-in and its receipt kept on the sale's quote.
        ''' </summary>
        <Fact>
        Public Sub VendaAutorizadaPelaVidaLinkNoCheckOut()
            Dim aPastas As String() = Programa("VIDALINK")
            Using oPrograma As New VidaLinkArquivo.Autorizador(aPastas(0), aPastas(1), aPastas(2))
                VendaDoPrograma("4", PagaAutorizada("4", {Captura(Of PBM.FormVidaLink)("123456")}))
                Assert.Single(oPrograma.Confirmadas)
                Assert.StartsWith("123456;", oPrograma.Confirmadas(0))
            End Using
        End Sub

        ''' <summary>An authorisation VidaLink doesn't know: its message is shown on the capture screen, left with F9.</summary>
        <Fact>
        Public Sub AutorizacaoDesconhecidaRecusadaPelaVidaLink()
            Dim aPastas As String() = Programa("VIDALINK")
            Using oPrograma As New VidaLinkArquivo.Autorizador(aPastas(0), aPastas(1), aPastas(2))
                Abre("C", PbmNoCheckOut("4", Captura(Of PBM.FormVidaLink)("999"),
                     Aviso("AUTORIZACAO NAO ENCONTRADA"),
                     Quando(Of PBM.FormVidaLink)(AddressOf Mostrada, Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Controle(Of Control)(f, "PbmButton").Enabled AndAlso Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")))
                Assert.Empty(oPrograma.Confirmadas)
            End Using
        End Sub

    End Class

End Namespace
