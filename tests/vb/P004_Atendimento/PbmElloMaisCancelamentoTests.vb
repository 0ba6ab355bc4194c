Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' An ElloMais sale (VendaElloMais) cancelled from Adm: the cash position's F5 opens Adm, where
        ''' ELLOMAIS → Cancelamento TOTAL asks for the authorisation and cancels it on the service,
        ''' which refuses a second cancellation of it.
        ''' </summary>
        <Fact>
        Public Sub VendaPbmElloMaisCanceladaNoAdm()
            Dim sPrograma As String = Path.Combine(oLoja.Pasta, "ellomais.json")
            Dim oServico As Process = ElloMais(sPrograma)
            Dim lsMsg As New List(Of String)
            Try
                VendaElloMais()
                ' The cash position's F5: Adm → ELLOMAIS → Cancelamento TOTAL of authorisation 7001, then again, with Adm's
                ' window the active one, as the user's keys make it (no window manager does it here): the screens it opens
                ' must close all the same, as Mono closes no screen through Close while another modal one is active.
                Dim Cancela As Action(Of Form) = Sub(f)
                                                     Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "ELLOMAIS"
                                                     Controle(Of ListBox)(f, "AdmListBox").SelectedItem = "Cancelamento TOTAL"
                                                     Tecla(f, Keys.F12)
                                                 End Sub
                Dim Autorizacao As Action(Of Form) = Sub(f)
                                                         CType(f, PBM.FormGetAutorizacao).AutorizacaoMaskedTextBox.Text = "7001"
                                                         Tecla(f, Keys.F12)
                                                     End Sub
                Dim Responde As Action(Of Form) = Sub(f)
                                                      lsMsg.Add(CType(f, PBM.FormMsg).rtMensagem.Text)
                                                      f.DialogResult = DialogResult.OK
                                                  End Sub
                Abre("C", Quando(Of Atendimento.FormPosicaoPix)(AddressOf Mostrada, Sub(f) Tecla(f, Keys.F5)),
                     Quando(Of Administracao.FormAdm)(AddressOf Mostrada, Sub(f) Process.Start("xdotool", "windowfocus " & f.Handle.ToInt64()).Dispose()),
                     Quando(Of Administracao.FormAdm)(Function(f) Form.ActiveForm Is f, Cancela),
                     Quando(Of PBM.FormGetAutorizacao)(AddressOf Mostrada, Autorizacao),
                     Na(Of PBM.FormMsg)(Responde),
                     Quando(Of Administracao.FormAdm)(AddressOf Mostrada, Cancela),
                     Quando(Of PBM.FormGetAutorizacao)(AddressOf Mostrada, Autorizacao),
                     Na(Of PBM.FormMsg)(Responde),
                     Quando(Of Administracao.FormAdm)(AddressOf Mostrada, Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormPosicaoPix)(Function(f) f.Enabled, Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            Finally
                FimElloMais(oServico, sPrograma)
            End Try
            ' The service cancelled the sale once and refused it the second time; the sale's rows keep
            ' the authorisation and the program's price.
            Assert.Equal("Transação [7001], Cancelada com Sucesso", lsMsg(0))
            Assert.Contains("Venda 7001 já cancelada", lsMsg(1))
            Assert.Equal("7001", oLoja.Ler("SELECT NRO_AUTORIZACAO FROM TB_ORCAMENTOS WHERE COD_PBM = 'M'").Rows(0)(0).ToString.Trim)
            Assert.Equal(8D, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
        End Sub

    End Class

End Namespace
