' Drives the point of sale's administration screens and its receipt printing through scripted
' window steps, against one store's database per test. The constructor empties TB_TERMINAL and
' points the process's WINDIR at the store's folder, where the tests write and read 7shop.ini and
' ssintg.ini. Each test adds the terminal it needs through Terminal. Passos.Executar then runs the
' opening action, and the Passos.Em and Passos.Responde steps act in turn on the windows and
' message boxes it brings up. Tests that change shared tables put them back in a Finally. Dispose
' restores WINDIR, clears drEmpresa and disposes the store.
Imports System.IO
Imports Administracao
Imports Auxiliares.Publicas
Imports Tests.P043
Imports Xunit

Namespace P001

    ''' <summary>
    ''' The point of sale's administration (FormAdm, as 059 Operação → Adm and 004's F5 open it) and
    ''' the receipt printing that 004 calls (FuncaoClass.ImprimirTexto), on a store in the SQL
    ''' Server stand-in.
    ''' </summary>
    Public Class AdministracaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Read once, before the constructor changes it, so Dispose can restore a variable that the
        ''' whole process shares.
        ''' </summary>
        Private ReadOnly sWindirAnterior As String = Environment.GetEnvironmentVariable("WINDIR")

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' Every test starts with no terminal: the no-terminal test relies on the empty table,
            ' and the others add exactly the one row they use.
            oLoja.Executa("DELETE FROM TB_TERMINAL")
            Environment.SetEnvironmentVariable("WINDIR", oLoja.Pasta)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.SetEnvironmentVariable("WINDIR", sWindirAnterior)
            ' drEmpresa is not a member of this class, so it outlives the instance; clearing it
            ' keeps the pharmacy company set by the WSConvenio test from reaching the next test.
            drEmpresa = Nothing
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' Adds terminal '01' of store '0001' with the given printer code and terminal type. The
        ''' tests pass "0"/"S" for the SAT screens, "M" for a receipt shown on screen and "B" for a
        ''' fiscal printer.
        ''' </summary>
        Private Function Terminal(ByVal sImpressora As String, ByVal sTipo As String) As DataRow
            oLoja.Executa("INSERT INTO TB_TERMINAL (COD_LOJA, COD_TERMINAL, DSC_TERMINAL, COD_IMPRESSORA_FISCAL, FLG_TIPO_TERMINAL, NRO_SERIE, NRO_MODELO, IDE_PORTA, QTD_VIAS_CUPOM) " &
                          "VALUES ('0001', '01', 'CAIXA 1', @I, @T, '001', '59', '1', 1)", "@I", sImpressora, "@T", sTipo)
            ' The row is read back rather than built, so ImprimirTexto gets every TB_TERMINAL
            ' column, the table's defaults included.
            Return oLoja.Ler("SELECT * FROM TB_TERMINAL WHERE COD_TERMINAL = '01'").Rows(0)
        End Function

        <Fact>
        Public Sub SatListaSuasFuncoesEConfiguraAsPastasDoIntegrador()
            Terminal("0", "S")
            Dim lsFuncoes As New List(Of String)
            ' The dialog call blocks until the last step closes FormAdm, so everything below runs
            ' only after the whole walk-through.
            Passos.Executar(Sub() Call New FormAdm().ShowDialog(),
                            Passos.Em(Of FormAdm)(Sub(f)
                                                      ' The "S" terminal type is what makes the screen
                                                      ' open on SAT.
                                                      Assert.Equal("SAT", Passos.Controle(Of ComboBox)(f, "AdmComboBox").Text)
                                                      Dim oLista = Passos.Controle(Of ListBox)(f, "AdmListBox")
                                                      lsFuncoes.AddRange(oLista.Items.Cast(Of String))
                                                      ' Selecting by the enum value ties list positions to
                                                      ' FormAdm.Sat; both of them are checked by name
                                                      ' after the dialog closes.
                                                      oLista.SelectedIndex = FormAdm.Sat.ConfigurarTerminal
                                                      Passos.Clica(f, "F12Button")
                                                  End Sub),
                            Passos.Em(Of FormConfiguracaoSat)(Sub(f)
                                                                  Passos.Controle(Of TextBox)(f, "ENVIOTextBox").Text = "C:\SAT\Req"
                                                                  Passos.Controle(Of TextBox)(f, "RESPOSTATextBox").Text = "C:\SAT\Resp"
                                                                  ' F12 saves the two folders, which are then read
                                                                  ' back from 7shop.ini in the store's folder.
                                                                  Passos.Tecla(f, Keys.F12)
                                                              End Sub),
                            Passos.Em(Of FormAdm)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))
            ' The SAT list holds 14 functions, so an entry added or dropped moves this count.
            Assert.Equal(14, lsFuncoes.Count)
            Assert.Equal("Configurar Terminal", lsFuncoes(FormAdm.Sat.ConfigurarTerminal))
            Assert.Equal("Exportar XMLs", lsFuncoes(FormAdm.Sat.ExportarXMLs))
            Dim sEnvio As String = String.Empty
            objINI.VarIni("SAT", "ENVIO", sEnvio, Path.Combine(oLoja.Pasta, "7shop.ini"), "R")
            Assert.Equal("C:\SAT\Req", sEnvio)
        End Sub

        ''' <summary>
        ''' SAT → Exportar XMLs on the SAT terminal: the last month's receipts in the integrator's folder listed, and a click on F12 writes
        ''' them into the folder's Compactados\AAAAMM.zip.
        ''' </summary>
        <Fact>
        Public Sub SatExportaOsXmlsDoMes()
            Terminal("0", "S")
            ' Yields the last day of the previous month: from the 15th, AddDays(1 - 15) gives the
            ' 1st, and AddDays(-1) gives the day before it.
            Dim dMes As Date = Date.Today.AddDays(1 - Date.Today.Day).AddDays(-1)
            Dim sPasta As String = Path.Combine(oLoja.Pasta, "xmlsat")
            Directory.CreateDirectory(sPasta)
            ' The file's name carries dMes as yyMM, and it is the only file in the folder, so the
            ' export screen's list should hold exactly one item.
            File.WriteAllText(Path.Combine(sPasta, "CFe3" & dMes.ToString("yyMM") & "0001.xml"), "<CFe/>")
            ' The SAT integrator's settings name the receipts' folder, which the screen opens on.
            objINI.VarIni("SAT Geral", "Path XML", sPasta, Path.Combine(oLoja.Pasta, "ssintg.ini"), "W")
            ' Filled inside the step and compared only after Executar returns, since assertions
            ' inside a step would run on the screen's thread.
            Dim sListados As String = Nothing
            Passos.Executar(Sub() Call New FormAdm().ShowDialog(),
                            Passos.Em(Of FormAdm)(Sub(f)
                                                      Passos.Controle(Of ListBox)(f, "AdmListBox").SelectedIndex = FormAdm.Sat.ExportarXMLs
                                                      Passos.Clica(f, "F12Button")
                                                  End Sub),
                            Passos.Em(Of ClassSAT.FormSatExportarXMLs)(Sub(f)
                                                                           sListados = Passos.Controle(Of TextBox)(f, "TextBoxPathXMLs").Text & "|" & Passos.Controle(Of ListBox)(f, "ListBoxXMLs").Items.Count
                                                                           Dim oF12 As Button = Passos.Controle(Of Button)(f, "ButtonF12")
                                                                           ' The click is queued on the form's message loop, so
                                                                           ' this step returns first and the next step can
                                                                           ' reach the same window.
                                                                           f.BeginInvoke(New Action(Sub() Teclado.Clica(oF12, oF12.ClientRectangle)))
                                                                       End Sub),
                            Passos.Em(Of ClassSAT.FormSatExportarXMLs)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))),
                            Passos.Em(Of FormAdm)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))
            ' Both the folder the screen opened on and the item count are checked in one string,
            ' "folder|count".
            Assert.Equal(sPasta & "|1", sListados)
            ' The archive is named with dMes as yyyyMM under the receipts folder's Compactados,
            ' which ties the listed month to the file written.
            Assert.True(File.Exists(Path.Combine(sPasta, "Compactados", dMes.ToString("yyyyMM") & ".zip")))
        End Sub

        ''' <summary>A pharmacy's WSConvenio lists each of its functions once, though the enum carries two spellings of each.</summary>
        <Fact>
        Public Sub WSConvenioListaCadaFuncaoUmaVez()
            Terminal("0", "S")
            ' Branch 'M' plus an active PBM 'B' named WSCONVENIO put WSCONVENIO in the combo; the
            ' DELETE first keeps the INSERT from colliding with a leftover row.
            oLoja.Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001' DELETE FROM TB_PBM WHERE COD_PBM = 'B' " &
                          "INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM, DTA_ULT_ALTERACAO) VALUES ('B', 'WSCONVENIO', 'A', GETDATE())")
            ' Read again after the UPDATE so that drEmpresa carries COD_RAMO 'M' into the screen.
            drEmpresa = oLoja.Ler("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '0001'").Rows(0)
            Dim lsFuncoes As New List(Of String)
            Try
                Passos.Executar(Sub() Call New FormAdm().ShowDialog(),
                                Passos.Em(Of FormAdm)(Sub(f)
                                                          Passos.Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "WSCONVENIO"
                                                          lsFuncoes.AddRange(Passos.Controle(Of ListBox)(f, "AdmListBox").Items.Cast(Of String))
                                                          f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
                                                      End Sub))
            Finally
                ' Runs even when a step fails, so the following tests see the store's branch and
                ' PBM table as they were.
                oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'B' UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001'")
            End Try
            ' Six names in this order, each once; a duplicate from the enum's second spelling
            ' would make the list longer and fail the comparison.
            Assert.Equal({"Cancelamento TOTAL", "Cancelamento PARCIAL", "Consultar Transação", "Transações Pendentes", "Pagamentos Realizados", "Grupos de Produtos"}, lsFuncoes)
        End Sub

        ''' <summary>
        ''' TEF → Administrativo, F12 clicked on the display: 018's waiting window sends the pending check and the
        ''' administrative request to the store's TEF client (stubs/TefCliente), whose answer is shown.
        ''' </summary>
        <Fact>
        Public Sub TefAdministrativoChegaAoClienteTEF()
            Terminal("0", "S")
            oLoja.Executa("DELETE FROM TB_TEF INSERT INTO TB_TEF (COD_LOJA, COD_TEF, DSC_TEF, STATUS_TEF, DSC_DESCRICAO, DTA_ULT_ALTERACAO) VALUES ('0001', 'D', 'DIAL', 'A', 'REDE TESTE', GETDATE())")
            Dim sReq As String = Path.Combine(oLoja.Pasta, "tefreq"), sResp As String = Path.Combine(oLoja.Pasta, "tefresp")
            ' The folders end with a separator, so the request and answer file names are appended
            ' to them directly; TIMER goes in as the text "10".
            For Each aChave As String() In {({"REQ", sReq & Path.DirectorySeparatorChar}), ({"RESP", sResp & Path.DirectorySeparatorChar}), ({"ARQUIVO", "intpos.001"}), ({"TIMER", "10"})}
                Almevik.ProPublicas.Configuracao(Nothing, "TEF DIAL", aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.SeteShop, "", "0001", Auxiliares.Auxiliar.TipoConexao.Local, "W")
            Next
            Dim sMostrada As String = Nothing
            Try
                ' The client answers, in sResp, the requests written to sReq while the Using block
                ' lasts, and stops when the steps end.
                Using New TefCliente.Cliente(sReq, sResp, 10000)
                    Passos.Executar(Sub() Call New FormAdm().ShowDialog(),
                                    Passos.Em(Of FormAdm)(Sub(f)
                                                              Passos.Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "TEF"
                                                              Passos.Controle(Of ListBox)(f, "AdmListBox").SelectedIndex = 0
                                                              ' The click goes through the display and the screen's own message loop, as the user's mouse does.
                                                              Dim oBotao As Button = Passos.Controle(Of Button)(f, "F12Button")
                                                              ' The button's centre, in screen coordinates,
                                                              ' because the pointer tool works on the whole
                                                              ' display.
                                                              Dim oPonto As Drawing.Point = oBotao.PointToScreen(New Drawing.Point(oBotao.Width \ 2, oBotao.Height \ 2))
                                                              ' --sync makes xdotool wait for the pointer to
                                                              ' arrive before clicking; Dispose only releases the
                                                              ' process handle and does not wait for the tool to
                                                              ' exit.
                                                              Diagnostics.Process.Start("xdotool", "mousemove --sync " & oPonto.X & " " & oPonto.Y & " click 1").Dispose()
                                                          End Sub),
                                    Passos.Em(Of wfrmMsgRetorno.frmMsgDisplay)(Sub(f)
                                                                                   sMostrada = Passos.Controle(Of RichTextBox)(f, "rtbMsg").Text.Trim
                                                                                   ' Close is queued so the step returns before the
                                                                                   ' display window shuts.
                                                                                   f.BeginInvoke(New Action(Sub() f.Close()))
                                                                               End Sub),
                                    Passos.Em(Of FormAdm)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))
                End Using
            Finally
                ' Removes the TEF rows and the whole TEF DIAL settings section written above, even
                ' when a step failed.
                oLoja.Executa("DELETE FROM TB_TEF DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'TEF DIAL'")
            End Try
            ' The client takes no administrative function: its refusal is the answer shown.
            Assert.Equal("5 - FUNCAO NAO SUPORTADA", sMostrada)
        End Sub

        <Fact>
        Public Sub SemTerminalCadastradoAAdministracaoAvisaEFecha()
            ' Nothing follows the answered message: the test passes only if FormAdm closes by
            ' itself after the OK.
            Passos.Executar(Sub() Call New FormAdm().ShowDialog(),
                            Passos.Responde("Não Existem Terminais Cadastrados, Verifique !", "OK"))
        End Sub

        ''' <summary>The TEF receipt as 004's checkout hands it over: shown on the screen ("M"), it counts as printed.</summary>
        <Fact>
        Public Sub ComprovanteMostradoNaTelaContaComoImpresso()
            Dim drTerminal As DataRow = Terminal("M", "")
            Dim sTexto As String = Nothing
            Dim bImpresso As Boolean
            ' Printer "M" sends the lines to a FormObs window instead of a device; the step reads
            ' that window's text and closes it.
            Passos.Executar(Sub() bImpresso = FuncaoClass.ImprimirTexto(Nothing, drTerminal, "TEF", New List(Of String) From {"VIA CLIENTE", "VALOR 10,00"}, False, "", 10D, "", Nothing),
                            Passos.Em(Of Almevik.FormObs)(Sub(f)
                                                              sTexto = f.ObsTextBox.Text
                                                              f.BeginInvoke(New Action(Sub() f.Close()))
                                                          End Sub))
            Assert.True(bImpresso)
            ' Each line is followed by one vbNewLine, the last one included.
            Assert.Equal("VIA CLIENTE" & vbNewLine & "VALOR 10,00" & vbNewLine, sTexto)
        End Sub

        ''' <summary>On a fiscal printer that holds a receipt still open the report fails, says why and, when no retry is asked, is not printed.</summary>
        <Fact>
        Public Sub EcfComCupomAbertoNaoImprimeOComprovante()
            Dim drTerminal As DataRow = Terminal("B", "")
            ' The receipt is opened and checked first, so the later failure can come only from the
            ' receipt already open on printer "B".
            Assert.True(ImpressoraFiscal.Fiscal.AbrirCupom("B", New ImpressoraFiscal.Fiscal.Identificacao, New ImpressoraFiscal.Fiscal.EstAbreCupom, "", "01"))
            ' Starts as True, so the assertion below shows that ImprimirTexto itself returned
            ' False.
            Dim bImpresso As Boolean = True
            Passos.Executar(Sub() bImpresso = FuncaoClass.ImprimirTexto(Nothing, drTerminal, "TEF", New List(Of String) From {"VIA CLIENTE"}, False, "", 10D, "", Nothing),
                            Passos.Responde("Documento Aberto na Impressora !", "OK"),
                            Passos.Responde("Erro ao Imprimir Comprovante" & vbCr & "Tentar Novamente ?", "No"))
            Assert.False(bImpresso)
        End Sub

        ''' <summary>
        ''' SAT → Cancelamento's receipt look-up (FormCfe, as FormAdm opens it), a sale the store doesn't hold taken anyway with
        ''' only its access key typed: the control number handed back is the key's six-digit receipt number (nCFe).
        ''' </summary>
        <Fact>
        Public Sub CancelamentoSatTiraOControleDaChaveDigitada()
            ' With TB_CFEC empty, no sale matches the key, so the screen must ask before it
            ' accepts the key.
            oLoja.Executa("DELETE FROM TB_CFEC")
            Dim fCfe As New FormCfe With {._bSat = True}
            Passos.Executar(Sub() fCfe.ShowDialog(),
                            Passos.Em(Of FormCfe)(Sub(f)
                                                      ' Forty-four digits: after 2 + 4 + 14 + 2 + 9
                                                      ' leading digits, the receipt number sits at
                                                      ' characters 32 to 37, here "000123".
                                                      Passos.Controle(Of MaskedTextBox)(f, "ChaveMaskTextBox").Text = "35240412345678000195590000012340001234567890"
                                                      Passos.Tecla(f, Keys.F12)
                                                  End Sub),
                            Passos.Responde("Venda Não Localizada ! Confirma Mesmo Assim ?", "Yes"))
            Assert.Equal("35240412345678000195590000012340001234567890", fCfe._strSat.sChAcesso)
            Assert.Equal("000123", fCfe._strSat.sNrNum)
            ' The form is disposed only after its fields are read, since ShowDialog does not
            ' dispose it.
            fCfe.Dispose()
        End Sub

    End Class

End Namespace
