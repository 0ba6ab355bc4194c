Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' A sale with the UltraCard benefit against stubs/UltraCard (card 6300000000000017, its group 1 at 20 %
        ''' related to product 400's line): at the counter the PBM button opens FormPBM, UltraCard is chosen, the card
        ''' typed and its holder asked for, the item authorised and the quote saved; at the checkout the PBM button's
        ''' FormPBM finds that authorisation and the sale is paid by the card at the programme's price, confirmed and
        ''' closed on the service; then Adm (FormAdm → ULTRACARD → Cancelamento TOTAL) cancels it by the number typed.
        ''' </summary>
        <Fact>
        Public Sub VendaUltraCardNoCheckOutCanceladaPeloAdm()
            Dim sRegistro As String = Path.Combine(oLoja.Pasta, "ultracard.txt")
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            ' The arguments are the port, the establishment code and password (matching the
            ' settings given below), and the log path in quotes so that a path with spaces stays
            ' one argument.
            Dim oServico As Process = P021Banco.StandIn.Iniciar("UltraCard", iPorta & " 900:SENHA_TESTE """ & sRegistro & """")
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM IN ('U', 'O') UPDATE TB_PRODUTO_BASICO SET COD_LINHA_PRODUTO = '91' WHERE COD_PRODUTO = '400'")
            Dim oDados As New PBM.clsUltraCard.WS.WSCfg01 With {.sURL = "http://127.0.0.1:" & iPorta & "/", .sNomeAdministradora = "ULTRACARD", .sCodigoEstabelecimento = "900", .sSenhaEstabelecimento = "SENHA_TESTE"}
            PBM.clsUltraCard.BuscarDadosWS(Nothing, oDados, "UltraCard", Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            ' One copy of the programme's receipt; line 91 in the service's group 1.
            Almevik.ProPublicas.Configuracao(Nothing, "UltraCard", "Vias", "1", Almevik.ProPublicas.ConfiguracaoEnum.INI, , "0001", , "W")
            Almevik.ProPublicas.Configuracao(Nothing, "UltraCard-Relacionar_Linhas", "91", "1", Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.Banco, "W")
            ' Stays Nothing until the checkout's payment step assigns it; it is read only after
            ' both modules have run.
            Dim oSat As Task(Of String()) = Nothing
            ' Filled with the Adm list's entries for the final comparison.
            Dim lsFuncoes As New List(Of String)
            Dim sMensagem As String = Nothing
            Try
                ' Module "A" is the counter, where only the quote with its authorisation is saved;
                ' payment happens later in "C".
                Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                     Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                     Na(Of Atendimento.FormPBM)(Sub(f)
                                                    Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "U"
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                     Quando(Of PBM.FormConsultarCliente)(AddressOf Mostrada, Sub(f)
                                                                                  ' The client screen is expected to hold exactly one
                                                                                  ' TextBox; Single fails the test if there are none
                                                                                  ' or several.
                                                                                  f.Controls.OfType(Of TextBox).Single.Text = "6300000000000017"
                                                                                  Tecla(f, Keys.F12)
                                                                              End Sub),
                     Quando(Of PBM.FormExibirProdutos)(AddressOf Mostrada, Sub(f) Controle(Of Button)(f, "F12Button").PerformClick()),
                     Aviso("Gerada com Sucesso!"),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
                ' The checkout's first screen is dismissed with F9 before the PBM button is used.
                Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                     Na(Of Atendimento.FormPBM)(Sub(f)
                                                    ' Choosing UltraCard again at the checkout finds the
                                                    ' counter's authorisation and loads its item, which
                                                    ' the next step waits for as one line.
                                                    Controle(Of ComboBox)(f, "PbmComboBox").SelectedValue = "U"
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f)
                                                                                     ' The SAT's answers (its wait starts with the payment): the CF-e, then the programme's receipt.
                                                                                     oSat = Integrador(2)
                                                                                     ' No payment-screen step is scripted before
                                                                                     ' "Confirma Pagamento ?", so F12 with the loaded
                                                                                     ' item leads straight to that confirmation.
                                                                                     Tecla(f, Keys.F12)
                                                                                 End Sub),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes"))
                ' FormAdm is shown modally, and the steps run while it is open; the last step
                ' cancels it so the dialog returns.
                Durante(Function() New Administracao.FormAdm().ShowDialog(),
                        Quando(Of Administracao.FormAdm)(AddressOf Mostrada, Sub(f)
                                                                                 Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "ULTRACARD"
                                                                                 Dim oLista = Controle(Of ListBox)(f, "AdmListBox")
                                                                                 lsFuncoes.AddRange(oLista.Items.Cast(Of String))
                                                                                 ' Index 0 is "Cancelamento TOTAL", per the list
                                                                                 ' recorded just above.
                                                                                 oLista.SelectedIndex = 0
                                                                                 Controle(Of Button)(f, "F12Button").PerformClick()
                                                                             End Sub),
                        Quando(Of PBM.FormCancelarTransacao)(AddressOf Mostrada, Sub(f)
                                                                                     ' 500002 is the number the service returned on
                                                                                     ' confirmation, not the pre-authorisation 500001
                                                                                     ' kept on the quote.
                                                                                     Controle(Of TextBox)(f, "TextBoxAutorizacao").Text = "500002"
                                                                                     Controle(Of TextBox)(f, "TextBoxMotivo").Text = "DESISTENCIA"
                                                                                     Controle(Of Button)(f, "F12Button").PerformClick()
                                                                                 End Sub),
                        Na(Of PBM.FormMsg)(Sub(f)
                                               sMensagem = CType(f, PBM.FormMsg).rtMensagem.Text
                                               ' Setting DialogResult closes the modal message so
                                               ' Adm takes the keys again.
                                               f.DialogResult = DialogResult.OK
                                           End Sub),
                        Na(Of Administracao.FormAdm)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))
            Finally
                Try
                    ' Process.Kill throws InvalidOperationException when the process has already
                    ' exited, which is ignored here; the wait is bounded to five seconds.
                    oServico.Kill()
                    oServico.WaitForExit(5000)
                Catch ex As InvalidOperationException
                End Try
                oServico.Dispose()
                ' UPPER with the prefix match removes both the "UltraCard" and
                ' "UltraCard-Relacionar_Linhas" sections, so no later test sees them.
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'ULTRACARD%'")
            End Try
            ' The CF-e: the item at 10,00 less the programme's 2,00, paid by the card (other means, 99); then its receipt.
            Dim sPedidos As String = String.Join(vbLf, oSat.Result)
            Assert.Contains("10|1|T1800|1.0000|10.000|D$|2.00|400|", sPedidos)
            Assert.Contains(vbLf & "14|99|8.00|", sPedidos)
            Assert.Contains("82|""AUTORIZACAO 500002", sPedidos)
            Dim drOrcamento As DataRow = oLoja.Ler("SELECT * FROM TB_ORCAMENTOS WHERE COD_PBM = 'U'").Rows(0)
            ' The quote keeps the pre-authorisation and the card typed at the counter.
            Assert.Equal({"500001", "6300000000000017"}, {drOrcamento("NRO_AUTORIZACAO").ToString.Trim, drOrcamento("NRO_CARTAO").ToString.Trim})
            ' 10,00 less the 20 % discount (2,00) leaves 8,00 as the sale's value.
            Assert.Equal(8D, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V'").Rows(0)
            Assert.Equal("U", drItem("COD_ADMINISTRADOR").ToString.Trim)
            ' Worked: 20 % of 10,00 is 2,00, leaving a net of 8,00 in the third discount columns.
            Assert.Equal({20D, 2D, 8D}, {CDec(drItem("PER_DESC_3")), CDec(drItem("VLR_DESC_3")), CDec(drItem("VLR_LIQUIDO"))})
            ' The service's record: confirmed with the receipt's number, closed, then cancelled from Adm, whose functions are listed once each.
            Dim sLog As String = File.ReadAllText(sRegistro)
            ' The confirmation sends the pre-authorisation and the 8,00 total, and it receives
            ' 500002.
            Assert.Contains("nsuPreAutorizacao=500001 numeroCupomFiscal=123 numeroParcelas=1 valorTotalVenda=8 -> nsuAutorizacao=500002", sLog)
            Assert.Contains("executarEncerrarTransacao codigo=900 nomeAdministradora=ULTRACARD impressoComSucesso=true nsuAutorizacao=500002", sLog)
            ' The reason DESISTENCIA is the one typed on the cancellation screen.
            Assert.Contains("executarCancelarTransacao codigo=900 nomeAdministradora=ULTRACARD motivo=DESISTENCIA nsuAutorizacao=500002 -> sucesso=true", sLog)
            Assert.Equal({"Cancelamento TOTAL", "Consultar Autorização", "Grupos de Produtos"}, lsFuncoes)
            ' The message quotes the number typed, 500002.
            Assert.Equal("Transação [500002], Cancelada com Sucesso", sMensagem)
        End Sub

    End Class

End Namespace
