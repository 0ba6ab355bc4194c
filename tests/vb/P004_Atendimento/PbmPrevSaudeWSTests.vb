Imports System.IO
Imports System.Net
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' PrevSaude WS (D) the only benefit program active in the store, and its service stand-in
        ''' (stubs/PrevSaudeWS) with plan 10, beneficiary MARIA (card 900123) and product 400 at 30 %
        ''' off, pointed at as FormConfigPBM saves it; gives the stand-in's address.
        ''' </summary>
        Private Function PrevSaudeWS(ByVal sPlanos As String, ByRef oServico As Process) As String
            ' Only D is set active here. The counter script below goes from the PBM button
            ' straight to PrevSaude's own screen, with no FormPBM choice step.
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM = 'D'")
            ' Plan 10 holds one beneficiary, card 900123, and product 400 at 30 % off with at most
            ' 2 units. 30 % of 10,00 gives the 3,00 discount and 7,00 net asserted at the end.
            File.WriteAllText(sPlanos, "{""planos"":[{""codigo"":10,""nome"":""PLANO EMPRESA"",""carteirinha"":"""",""comunicado"":"""",""descontoFolha"":true," &
                              """beneficiarios"":[{""nome"":""MARIA DA SILVA"",""cartao"":""900123"",""cpf"":""52998224725"",""nascimento"":""19801225""}]," &
                              """produtos"":[{""ean"":400,""descricao"":""DIPIRONA 500MG"",""desconto"":30,""qtdeMaxima"":2,""receita"":false}]}]}")
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            oServico = P021Banco.StandIn.Iniciar("PrevSaudeWS", iPorta & " loja01 segredo tk-01 """ & sPlanos & """")
            Dim oDados As New PBM.clsPrevSaudeWS.WC.WSCfg With {.sURL = "http://127.0.0.1:" & iPorta & "/", .sUsuario = "loja01", .sSenha = "segredo", .sToken = "tk-01"}
            PBM.clsPrevSaudeWS.BuscarDadosWC(Nothing, oDados, PBM.clsPrevSaudeWS._sSecaoCfg, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            ' One copy of the program's receipt.
            Almevik.ProPublicas.Configuracao(Nothing, PBM.clsPrevSaudeWS._sSecaoCfg, "Vias", "1", Almevik.ProPublicas.ConfiguracaoEnum.INI, , "0001", , "W")
            Return oDados.sURL
        End Function

        ''' <summary>The stand-in's record of an authorisation: its state (mensagem: AUTORIZADA, FECHADA, CONFIRMADA) or its item's (situacao).</summary>
        Private Shared Function EstadoPrevSaude(ByVal sURL As String, ByVal sAutorizacao As String, ByVal sCampo As String) As String
            Using oCliente As New WebClient With {.Encoding = Text.Encoding.UTF8}
                ' Basic authentication is the Base64 of "user:password" in UTF-8.
                oCliente.Headers.Add("Authorization", "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("loja01:segredo")))
                oCliente.Headers.Add("token", "tk-01")
                ' The regex takes the first "campo":"value" pair whose value is made only of word
                ' characters. For "mensagem":"CONFIRMADA" it gives CONFIRMADA. If there is no
                ' match, Groups(1).Value is an empty string, which fails the caller's assertion.
                Return Text.RegularExpressions.Regex.Match(oCliente.DownloadString(sURL & "autorizacoes/" & sAutorizacao), """" & sCampo & """:""(\w+)""").Groups(1).Value
            End Using
        End Function

        ''' <summary>
        ''' A sale with the PrevSaude WS benefit: at the counter the PBM button runs the only program
        ''' active, the plan and the beneficiary's card are given and the authorised item accepted, and
        ''' the quote is saved with it; at the checkout the PBM button's FormPBM picks that quote up in
        ''' its Load, the sale is paid at the plan's price and closed and confirmed on the service, its
        ''' receipt going to the SAT; then Adm → PREVSAUDEWS → Devolução de Itens da Venda returns the item.
        ''' </summary>
        <Fact>
        Public Sub VendaComAutorizacaoPrevSaudeWSFechadaNoCheckOut()
            Dim sPlanos As String = Path.Combine(oLoja.Pasta, "prevsaudews.json")
            Dim oServico As Process = Nothing
            Dim sURL As String = PrevSaudeWS(sPlanos, oServico)
            ' oSat and sDevolucao are declared outside the Try so the assertions after Finally can
            ' still read them.
            Dim oSat As Task(Of String()) = Nothing
            Dim sDevolucao As String = Nothing
            Try
                ' At the counter, F12 is pressed once the plan combo is enabled, then once the
                ' identification box is enabled, so each press waits for the screen's previous
                ' step to finish.
                Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                     Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                     Quando(Of PBM.FormPSBuscarClienteExibir)(Function(f) Controle(Of ComboBox)(f, "ComboBoxPlanos").Enabled, Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                     Quando(Of PBM.FormPSBuscarClienteExibir)(Function(f) Controle(Of TextBox)(f, "TextBoxIdentificacao").Enabled,
                                                              Sub(f)
                                                                  Controle(Of TextBox)(f, "TextBoxIdentificacao").Text = "900123"
                                                                  Controle(Of Button)(f, "F12Button").PerformClick()
                                                              End Sub),
                     Na(Of PBM.FormPSAutorizarVendaExibir)(Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                     Aviso("Gerada com Sucesso!"),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
                ' The integrator is started before the checkout opens so it collects the two SAT
                ' requests made while closing the sale.
                oSat = Integrador(2)
                ' There is no FormPBM step here: the checkout's PBM button reaches the counter's
                ' quote through FormPBM's Load.
                Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes"))
                Assert.Equal("CONFIRMADA", EstadoPrevSaude(sURL, "1001", "mensagem"))
                ' Adm → PREVSAUDEWS → Devolução de Itens da Venda: the authorisation, then the item returned.
                Durante(Function()
                            ' FormAdm is shown modally inside Durante, so the steps that follow
                            ' drive it while ShowDialog blocks.
                            Call New Administracao.FormAdm().ShowDialog()
                            Return True
                        End Function,
                        Quando(Of Administracao.FormAdm)(AddressOf Mostrada,
                                                         Sub(f)
                                                             Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "PREVSAUDEWS"
                                                             Controle(Of ListBox)(f, "AdmListBox").SelectedItem = "Devolução de Itens da Venda"
                                                             Controle(Of Button)(f, "F12Button").PerformClick()
                                                         End Sub),
                        Quando(Of PBM.FormGetAutorizacao)(AddressOf Mostrada,
                                                          Sub(f)
                                                              ' This is the same authorisation, 1001, that was
                                                              ' confirmed at the checkout.
                                                              CType(f, PBM.FormGetAutorizacao).AutorizacaoMaskedTextBox.Text = "1001"
                                                              Tecla(f, Keys.F12)
                                                          End Sub),
                        Quando(Of PBM.FormPbmCancelamento)(AddressOf Mostrada,
                                                           Sub(f)
                                                               Controle(Of TextBox)(f, "txtProduto").Text = "400"
                                                               ' Enter on the product field lets the screen take
                                                               ' product 400 before the quantity and value are
                                                               ' typed.
                                                               Tecla(Controle(Of Control)(f, "txtProduto"), Keys.Enter)
                                                               Controle(Of TextBox)(f, "txtQuantidade").Text = "1"
                                                               ' The returned unit net value is 7,00, which is
                                                               ' 10,00 less the plan's 3,00.
                                                               Controle(Of TextBox)(f, "txtVlrUnitLiq").Text = "7,00"
                                                               Tecla(Controle(Of Control)(f, "txtVlrUnitLiq"), Keys.Enter)
                                                               Controle(Of Button)(f, "F12Button").PerformClick()
                                                           End Sub),
                        Aviso("Confirma Produtos ?", "Yes"),
                        Na(Of PBM.FormMsg)(Sub(f)
                                               sDevolucao = CType(f, PBM.FormMsg).rtMensagem.Text
                                               ' Setting DialogResult closes the message so the
                                               ' script can move on to FormAdm.
                                               f.DialogResult = DialogResult.OK
                                           End Sub),
                        Quando(Of Administracao.FormAdm)(AddressOf Mostrada, Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))
                Assert.Equal("Devolução de 1 unidade(s) da autorização 1001 registrada.", sDevolucao)
                Assert.Equal("DEVOLVIDO", EstadoPrevSaude(sURL, "1001", "situacao"))
            Finally
                Try
                    oServico.Kill()
                    oServico.WaitForExit(5000)
                Catch ex As InvalidOperationException
                End Try
                oServico.Dispose()
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = @S", "@S", PBM.clsPrevSaudeWS._sSecaoCfg)
            End Try
            ' The CF-e: the item at 10,00 less the plan's 3,00; then the service's receipt as free text.
            Dim sPedidos As String = String.Join(vbLf, oSat.Result)
            ' The item line shows unit price 10,000 with a D$ discount of 3.00, and the payment
            ' line below shows 7.00.
            Assert.Contains("10|1|T1800|1.0000|10.000|D$|3.00|400|", sPedidos)
            Assert.Contains(vbLf & "14|01|7.00|", sPedidos)
            ' The service's receipt is sent as free text, starting with the authorisation number.
            Assert.Contains(vbLf & "82|""AUTORIZACAO: 1001", sPedidos)
            Dim drOrcamento As DataRow = oLoja.Ler("SELECT * FROM TB_ORCAMENTOS WHERE COD_PBM = 'D'").Rows(0)
            ' The quote keeps the authorisation and the beneficiary's card number from the
            ' counter.
            Assert.Equal({"1001", "900123"}, {drOrcamento("NRO_AUTORIZACAO").ToString.Trim, drOrcamento("NRO_CARTAO").ToString.Trim})
            Assert.Equal("1001", oLoja.Ler("SELECT NRO_AUTORIZACAO FROM TB_ITENS_ORCAMENTO WHERE COD_PRODUTO = '400'").Rows(0)(0).ToString.Trim)
            ' The sale total is 7,00, the price after the plan's discount.
            Assert.Equal(7D, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V'").Rows(0)
            Assert.Equal("D", drItem("COD_ADMINISTRADOR").ToString.Trim)
            ' The discount is recorded as 30 %, 3,00 off and 7,00 net on the sold item, under
            ' administrator D.
            Assert.Equal({30D, 3D, 7D}, {CDec(drItem("PER_DESC_3")), CDec(drItem("VLR_DESC_3")), CDec(drItem("VLR_LIQUIDO"))})
        End Sub

    End Class

End Namespace
