Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The benefit programs ElloMais (M) and WSConvenio (B) active in the store, and the ElloMais
        ''' service stand-in (stubs/ElloMais) with customer ANA SILVA and product 400 at 20 % off,
        ''' pointed at as FormConfigPBM saves it; gives the stand-in, to be ended by the test.
        ''' </summary>
        Private Function ElloMais(ByVal sPrograma As String) As Process
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM IN ('M', 'B')")
            File.WriteAllText(sPrograma, "{""clientes"":[{""nome"":""ANA SILVA"",""numero_cartao"":""5000001"",""cpf"":""52998224725"",""telefone"":"""",""endereco"":""""}]," &
                              """produtos"":[{""ean"":""400"",""desconto"":20}]}")
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Dim oServico As Process = P021Banco.StandIn.Iniciar("ElloMais", iPorta & " tk-ello """ & sPrograma & """")
            For Each aChave As String() In {({"URL", "http://127.0.0.1:" & iPorta & "/"}), ({"Token", "tk-ello"})}
                Almevik.ProPublicas.Configuracao(Nothing, "ElloMais", aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.enumAguarde, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.conWSPBM, "W")
            Next
            ' One copy of the program's receipt.
            Almevik.ProPublicas.Configuracao(Nothing, "ElloMais", "Vias", "1", Almevik.ProPublicas.ConfiguracaoEnum.INI, , "0001", , "W")
            Return oServico
        End Function

        Private Sub FimElloMais(ByVal oServico As Process, ByVal sPrograma As String)
            Try
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            oServico.Dispose()
            File.Delete(sPrograma)
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'ELLOMAIS'")
        End Sub

        ''' <summary>
        ''' The ElloMais sale as the program makes it: at the counter the PBM button opens FormPBM, ElloMais is chosen,
        ''' the customer found by name and the authorisation accepted, and the quote is saved with it; at the checkout
        ''' the PBM button's FormPBM finds that authorisation, and the sale is paid at the program's price and closed
        ''' on the service. Gives the lines of the SAT's requests (the receipt, then the operator's).
        ''' </summary>
        Private Function VendaElloMais() As String()
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                 Na(Of Atendimento.FormPBM)(Sub(f)
                                                Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "M"
                                                Tecla(f, Keys.F12)
                                            End Sub),
                 Na(Of PBM.FormPSBuscarCliente)(Sub(f)
                                                    Controle(Of TextBox)(f, "TextBoxBeneficiario").Text = "silva"
                                                    Controle(Of Button)(f, "F12Button").PerformClick()
                                                End Sub),
                 Na(Of PBM.FormBuscarClienteExibir)(Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                 Aviso("Pagamento em Crediário/Convênio ?", "No"),
                 Na(Of PBM.FormAutorizarVendaExibir)(Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Dim oSat As Task(Of String()) = Integrador(2)
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                 Na(Of Atendimento.FormPBM)(Sub(f)
                                                Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "M"
                                                Tecla(f, Keys.F12)
                                            End Sub),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            Return oSat.Result
        End Function

        ''' <summary>
        ''' A sale with the ElloMais benefit (VendaElloMais): the program's discount on the item, the
        ''' authorisation on the quote and its item, and the service's receipt on the SAT and the quote.
        ''' </summary>
        <Fact>
        Public Sub VendaComAutorizacaoPbmGravaODesconto()
            Dim sPrograma As String = Path.Combine(oLoja.Pasta, "ellomais.json")
            Dim oServico As Process = ElloMais(sPrograma)
            Dim sPedidos As String = Nothing
            Try
                sPedidos = String.Join(vbLf, VendaElloMais())
            Finally
                FimElloMais(oServico, sPrograma)
            End Try
            ' The CF-e: the item at 10,00 less the program's 2,00; then the operator's receipt as free text.
            Assert.Contains("10|1|T1800|1.0000|10.000|D$|2.00|400|", sPedidos)
            Assert.Contains(vbLf & "14|01|8.00|", sPedidos)
            Assert.Contains("82|""AUTORIZACAO: 7001", sPedidos)
            Dim drOrcamento As DataRow = oLoja.Ler("SELECT * FROM TB_ORCAMENTOS WHERE COD_PBM = 'M'").Rows(0)
            Assert.Equal({"7001", "52998224725"}, {drOrcamento("NRO_AUTORIZACAO").ToString.Trim, drOrcamento("NRO_CARTAO").ToString.Trim})
            Assert.Contains("CLIENTE: ANA SILVA", drOrcamento("DSC_COMPROVANTE").ToString)
            Assert.Equal("7001", oLoja.Ler("SELECT NRO_AUTORIZACAO FROM TB_ITENS_ORCAMENTO WHERE COD_PRODUTO = '400'").Rows(0)(0).ToString.Trim)
            Assert.Equal(8D, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V'").Rows(0)
            Assert.Equal("M", drItem("COD_ADMINISTRADOR").ToString.Trim)
            Assert.Equal({20D, 2D, 8D}, {CDec(drItem("PER_DESC_3")), CDec(drItem("VLR_DESC_3")), CDec(drItem("VLR_LIQUIDO"))})
        End Sub

        ''' <summary>
        ''' The ElloMais authorisation abandoned at the counter (the name searched holds no customer): the
        ''' operator is told, and the quote is saved at the full price with no program on it or its item.
        ''' </summary>
        <Fact>
        Public Sub AutorizacaoPbmAbandonadaDeixaAVendaSemDesconto()
            Dim sPrograma As String = Path.Combine(oLoja.Pasta, "ellomais.json")
            Dim oServico As Process = ElloMais(sPrograma)
            Dim lsMsg As New List(Of String)
            Dim Responde As Action(Of Form) = Sub(f)
                                                  lsMsg.Add(CType(f, PBM.FormMsg).rtMensagem.Text)
                                                  f.DialogResult = DialogResult.OK
                                              End Sub
            Try
                Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                     Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                     Na(Of Atendimento.FormPBM)(Sub(f)
                                                    Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "M"
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                     Na(Of PBM.FormPSBuscarCliente)(Sub(f)
                                                        Controle(Of TextBox)(f, "TextBoxBeneficiario").Text = "oliveira"
                                                        Controle(Of Button)(f, "F12Button").PerformClick()
                                                    End Sub),
                     Na(Of PBM.FormMsg)(Responde),
                     Na(Of PBM.FormPSBuscarCliente)(Sub(f) Controle(Of Button)(f, "F9Button").PerformClick()),
                     Na(Of PBM.FormMsg)(Responde),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Controle(Of Control)(f, "PbmButton").Enabled, Sub(f) Tecla(f, Keys.F12)),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                     Aviso("Gerada com Sucesso!"),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Finally
                FimElloMais(oServico, sPrograma)
            End Try
            Assert.Equal({"Nenhum Beneficiário Localizado !", "-2 - Abandonado Pelo Usuário"}, lsMsg)
            Dim drOrcamento As DataRow = oLoja.Ler("SELECT * FROM TB_ORCAMENTOS WHERE VLR_ORCAMENTO > 0").Rows(0)
            Assert.Equal({"", "", "10"}, {drOrcamento("COD_PBM").ToString.Trim, drOrcamento("NRO_AUTORIZACAO").ToString.Trim, CDec(drOrcamento("VLR_ORCAMENTO")).ToString("0.##")})
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_ORCAMENTO WHERE COD_PRODUTO = '400'").Rows(0)
            Assert.Equal({"", "0"}, {drItem("COD_ADMINISTRADOR").ToString.Trim, CDec(drItem("VLR_DESC_3")).ToString("0.##")})
        End Sub

    End Class

End Namespace
