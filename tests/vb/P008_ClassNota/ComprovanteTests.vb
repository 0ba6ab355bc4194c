Imports System.IO
Imports Auxiliares.Publicas
Imports ClassNota
Imports Tests.P043
Imports Xunit

Namespace P008

    Partial Public Class NotaTests

        ''' <summary>
        ''' Adm → NF-e → Comprovante de Entrega, as 001 FormAdm opens it: the note looked up by series and
        ''' number, the receiver, place, time and the proof's image given, F12 registers the delivery
        ''' receipt (event 110130) with the service and keeps its protocol on the note; looked up again, the
        ''' receipt is cancelled.
        ''' </summary>
        <Fact>
        Public Sub ComprovanteDeEntregaRegistradoPelaTela()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            ' The store's integration for the events, read from ELLEVAN.INI in the Windows folder (here the working folder).
            objINI.VarIni("NFe Migrate", "Exe Integrador", "InvoicyWS", Path.Combine(oLoja.Pasta, "ELLEVAN.INI"), "W")
            ' The proof's image in the screen's own folder, picked there by name in the file dialog.
            Directory.CreateDirectory(Path.Combine(oLoja.Pasta, "imagem", "comprovante", "nfe"))
            File.WriteAllBytes(Path.Combine(oLoja.Pasta, "imagem", "comprovante", "nfe", "entrega.png"), {137, 80, 78, 71, 13, 10, 26, 10})
            Dim dtTerminais As New DataTable
            dtTerminais.Columns.Add("nro_serie") : dtTerminais.Columns.Add("dsc_terminal") : dtTerminais.Columns.Add("cod_terminal")
            dtTerminais.Rows.Add("1", "NOTA FISCAL", "999")
            Dim lsDialogos As New List(Of Form)
            Dim sProtocolo As String = Nothing
            Using oTela As New FormComprovanteEntrega With {.dtTerminais = dtTerminais, .sTerminal = "999"}
                Passos.Executar(Sub() oTela.ShowDialog(),
                    Passos.Em(Of FormComprovanteEntrega)(Sub(f)
                                                             Passos.Controle(Of Control)(f, "TEditNroNota").Text = oNota.sNrNfe
                                                             Passos.Clica(f, "F12Button")
                                                         End Sub),
                    Passos.Em(Of FormComprovanteEntrega)(Sub(f)
                                                             Assert.False(Passos.Controle(Of ComboBox)(f, "ComboBoxNroSerie").Enabled)
                                                             ' Typed through the display from the document the screen gives the focus to: the place with a comma and a sign.
                                                             Teclado.Digita(f, "12345678909")
                                                             Teclado.Tecla(f, "Return")
                                                             Teclado.Digita(f, "MARIA DA SILVA")
                                                             Teclado.Tecla(f, "Return")
                                                             Teclado.Digita(f, "22,9056-")
                                                             Teclado.Tecla(f, "Return")
                                                             Teclado.Digita(f, "47,0608-")
                                                             Assert.Equal("-22,9056", Passos.Controle(Of Control)(f, "TEditLatitude").Text)
                                                             Assert.Equal("-47,0608", Passos.Controle(Of Control)(f, "TEditLongitude").Text)
                                                             Passos.Controle(Of MaskedTextBox)(f, "MaskedTextBoxdhEntrega").Text = Date.Now.ToString("dd/MM/yyyy HH:mm:ss")
                                                             Passos.Controle(Of MaskedTextBox)(f, "MaskedTextBoxFusoEntrega").Text = "-03:00"
                                                             Passos.Clica(f, "ButtonAnexar")
                                                         End Sub),
                    Function(oTopo)
                        If oTopo.Text <> "Arquivo Imagem Entrega" Then Return False
                        lsDialogos.Add(oTopo)
                        Teclado.Digita(oTopo, "entrega.png")
                        Teclado.Envia(oTopo, "Return")
                        Return True
                    End Function,
                    Passos.Em(Of FormComprovanteEntrega)(Sub(f) Passos.Clica(f, "F12Button")),
                    Passos.Responde("Comprovante de Entrega Enviado com Sucesso", "OK"),
                    Passos.Em(Of FormComprovanteEntrega)(Sub(f)
                                                             sProtocolo = CStr(oLoja.Ler("SELECT NRO_PROTOCOLO_COMPROVANTE FROM TB_NOTA WHERE NRO_NOTA = @N", "@N", oNota.sNrNfe).Rows(0)(0)).Trim
                                                             Passos.Controle(Of Control)(f, "TEditNroNota").Text = oNota.sNrNfe
                                                             Passos.Clica(f, "F12Button")
                                                         End Sub),
                    Passos.Responde("Comprovante já Entregue !" & vbNewLine & "Deseja Cancelar a Entrega do Comprovante ?", "Yes"),
                    Passos.Responde("Cancelamento do Comprovante de Entrega Enviado com Sucesso", "OK"),
                    Passos.Em(Of FormComprovanteEntrega)(Sub(f) Passos.Clica(f, "F9Button")),
                    Passos.Responde("Abandonar Emissão ?", "Yes"))
            End Using
            lsDialogos.ForEach(Sub(f) f.Dispose())
            Assert.NotEqual("", sProtocolo)
            Dim sXml As String = File.ReadAllText(Directory.GetFiles(Path.Combine(oLoja.Pasta, "NFE"), "comprent-*.xml").Single)
            Assert.Contains("<tpEvento>110130</tpEvento><nSeqEvento>1</nSeqEvento>", sXml)
            Assert.Contains("<nProt>" & sProtocolo & "</nProt>", sXml)
            ' The receipt cancelled through the same screen (event 110131 naming its protocol), and the note's protocol cleared.
            Assert.Contains("<tpEvento>110131</tpEvento>", File.ReadAllText(Directory.GetFiles(Path.Combine(oLoja.Pasta, "NFE"), "comprentcanc-*.xml").Single))
            Assert.Equal("", CStr(oLoja.Ler("SELECT NRO_PROTOCOLO_COMPROVANTE FROM TB_NOTA WHERE NRO_NOTA = @N", "@N", oNota.sNrNfe).Rows(0)(0)).Trim)
        End Sub

    End Class

End Namespace
