Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' WSConvenio (B) beside ElloMais in the store, pointed at the service stand-in (stubs/WSConvenio) as
        ''' FormConfigPBM saves it, and product 400's line related to the service's group 1 (GENERICOS, 20 %) as
        ''' Adm's "Grupos de Produtos" saves it. At the counter the PBM button's FormPBM takes WSConvenio, the
        ''' company's beneficiary is found by name and the validated products accepted; the quote is saved with the
        ''' authorisation. At the checkout the PBM button picks it up, F12 takes the company's form of payment for
        ''' the whole (the card pays it), and the receipt printed confirms the transaction. Adm then shows it
        ''' confirmed on the service, cancels it and shows it cancelled.
        ''' </summary>
        <Fact>
        Public Sub VendaWSConvenioFechadaNoCheckOutECanceladaNoAdm()
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Dim oServico As Process = P021Banco.StandIn.Iniciar("WSConvenio", iPorta & " LOJA01:segredo")
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM IN ('M', 'B') UPDATE TB_PRODUTO_BASICO SET COD_LINHA_PRODUTO = '91' WHERE COD_PRODUTO = '400'")
            For Each aChave As String() In {({"URL", "http://127.0.0.1:" & iPorta & "/"}), ({"Publicacao WS", "wsconvenio.asmx"}), ({"Operador", "CAIXA 1"}),
                                            ({"Codigo Acesso", "LOJA01"}), ({"Senha Acesso", "segredo"}), ({"Vias", "1"})}
                Almevik.ProPublicas.Configuracao(Nothing, "WSConvenio", aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            Next
            Almevik.ProPublicas.Configuracao(Nothing, "WSConvenio-Relacionar_Linhas", "91", "1", Almevik.ProPublicas.ConfiguracaoEnum.Grava, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.ConexaoDB2, "W")
            Dim oSat As Task(Of String()) = Nothing
            Dim lsHistorico As New List(Of String)
            Dim sTransacao As String = Nothing
            Dim lsMsg As New List(Of String)
            Try
                Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                     Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                     Na(Of Atendimento.FormPBM)(Sub(f)
                                                    Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "B"
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                     Na(Of PBM.FormMListarEmpresas)(Sub(f)
                                                        Controle(Of TextBox)(f, "TextBoxBeneficiario").Text = "maria"
                                                        Controle(Of Button)(f, "F12Button").PerformClick()
                                                    End Sub),
                     Na(Of PBM.FormMConsultarCartoes)(Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                     Na(Of PBM.FormMValidarProdutos)(Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                     Aviso("Gerada com Sucesso!"),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
                oSat = Integrador(2)
                Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                     Na(Of Atendimento.FormPBM)(Sub(f)
                                                    Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "B"
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                     Na(Of PBM.FormMValidarFormasPagto)(Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes"))
                sTransacao = oLoja.Ler("SELECT NRO_AUTORIZACAO FROM TB_ORCAMENTOS WHERE COD_PBM = 'B'").Rows(0)(0).ToString.Trim
                ' Adm (the program's own TB_PBM row names it CONVENIO WS): the transaction consulted, cancelled, consulted again.
                Durante(Function() New Administracao.FormAdm().ShowDialog(),
                        FuncaoAdm(2), Transacao(sTransacao), Historico(lsHistorico), FuncaoAdm(0), Transacao(sTransacao),
                        Na(Of PBM.FormMsg)(Sub(f)
                                               lsMsg.Add(CType(f, PBM.FormMsg).rtMensagem.Text)
                                               f.BeginInvoke(New Action(AddressOf f.Close))
                                           End Sub),
                        FuncaoAdm(2), Transacao(sTransacao), Historico(lsHistorico),
                        Na(Of Administracao.FormAdm)(Sub(f) f.DialogResult = DialogResult.Cancel))
            Finally
                oServico.Kill()
                oServico.WaitForExit(5000)
                oServico.Dispose()
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'WSCONVENIO%'")
            End Try
            ' The sale: product 400 at 10,00 less the service's 2,00, all of it on the card (99 on the CF-e), its receipt on the SAT.
            Dim sPedidos As String = String.Join(vbLf, oSat.Result)
            Assert.Contains("10|1|T1800|1.0000|10.000|D$|2.00|400|", sPedidos)
            Assert.Contains(vbLf & "14|99|8.00|", sPedidos)
            Assert.Contains("82|""TRANSACAO: " & sTransacao, sPedidos)
            Dim drOrcamento As DataRow = oLoja.Ler("SELECT * FROM TB_ORCAMENTOS WHERE COD_PBM = 'B'").Rows(0)
            Assert.Equal("6037000000000011", drOrcamento("NRO_CARTAO").ToString.Trim)
            Assert.Contains("VALOR: 8.00", drOrcamento("DSC_COMPROVANTE").ToString)
            Assert.Equal(8D, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V'").Rows(0)
            Assert.Equal("B", drItem("COD_ADMINISTRADOR").ToString.Trim)
            Assert.Equal({20D, 2D, 8D}, {CDec(drItem("PER_DESC_3")), CDec(drItem("VLR_DESC_3")), CDec(drItem("VLR_LIQUIDO"))})
            ' The service's record: confirmed at 8,00 once the receipt printed, then cancelled from Adm.
            Assert.Equal({sTransacao, "8,00", "CONFIRMADA", sTransacao, "8,00", "CANCELADA"}, lsHistorico)
            Assert.Equal({"Transação [" & sTransacao & "], Cancelada com Sucesso"}, lsMsg)
        End Sub

        ''' <summary>Adm's WSConvenio function at that place in its list, run with F12.</summary>
        Private Shared Function FuncaoAdm(ByVal iFuncao As Integer) As Passo
            Return Na(Of Administracao.FormAdm)(Sub(f)
                                                    Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "CONVENIO WS"
                                                    Controle(Of ListBox)(f, "AdmListBox").SelectedIndex = iFuncao
                                                    Controle(Of Button)(f, "F12Button").PerformClick()
                                                End Sub)
        End Function

        ''' <summary>The transaction's number and a reason typed on WSConvenio's screen, F12.</summary>
        Private Shared Function Transacao(ByVal sTransacao As String) As Passo
            Return Na(Of PBM.FormCancelarTransacao)(Sub(f)
                                                        Controle(Of TextBox)(f, "TextBoxAutorizacao").Text = sTransacao
                                                        Controle(Of TextBox)(f, "TextBoxMotivo").Text = "DEVOLUCAO"
                                                        Controle(Of Button)(f, "F12Button").PerformClick()
                                                    End Sub)
        End Function

        ''' <summary>The consultation's first instalment as shown (number, value, state), then F9.</summary>
        Private Shared Function Historico(ByVal lsHistorico As List(Of String)) As Passo
            Return Na(Of PBM.FormMObterTransacoesPendentes)(Sub(f)
                                                                Dim oLinha As DataGridViewRow = Controle(Of DataGridView)(f, "dgvGrupos").Rows(0)
                                                                lsHistorico.AddRange({CStr(oLinha.Cells("AUTORIZACAO_NUM").Value), CStr(oLinha.Cells("VALOR").Value), CStr(oLinha.Cells("HISTORICO").Value)})
                                                                Controle(Of Button)(f, "F9Button").PerformClick()
                                                            End Sub)
        End Function

    End Class

End Namespace
