' Drives the program's screens end to end: each test opens a form modally and, through Passos,
' runs ordered steps against it while it is open, answering its message boxes by their text, then
' checks what the form hands back. xUnit shares one class fixture across all the tests, while the
' constructor builds a fresh store, switches the thread to pt-BR and shows a menu form, and
' Dispose undoes each of these. The label test writes printer settings and layout files into the
' store's folder and compares the printed file's text, and the customer test clears a shared
' filter that it leaves set.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Almevik
Imports Tests.P043
Imports TorneRia
Imports Xunit

Namespace P002

    ''' <summary>
    ''' TorneRia's screens as the point of sale, the shipping screen and the customer screens open
    ''' them over the program's menu, in a store started against the SQL Server stand-in.
    ''' </summary>
    Public Class TelasTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' Built anew for each test from the shared fixture; its Pasta folder receives the ini
        ''' files and the printer output file.
        ''' </summary>
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Field initializers run before the constructor body, so this holds the thread's culture
        ''' from before the switch to pt-BR, and Dispose restores it.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' Shown in the constructor so the screens under test have an open menu form beneath them;
        ''' hiding it from the taskbar does not stop it being shown.
        ''' </summary>
        Private ReadOnly oMenu As New Form With {.ShowInTaskbar = False}

        ''' <summary>
        ''' xUnit calls this once per test, so every test gets its own store and pt-BR culture.
        ''' </summary>
        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' The screens are tested in pt-BR, so dates are typed as dd/MM/yyyy and "31/02/2024"
            ' counts as an invalid date.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            oMenu.Show()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Removes the ETIQUETA settings that the label test writes, so no later test prints to
            ' its file; the menu is closed before the store is disposed.
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'ETIQUETA'")
            Thread.CurrentThread.CurrentCulture = oCultura
            oMenu.Dispose()
            oLoja.Dispose()
        End Sub

        ''' <summary>The invoice row the checkout hands in: customer, carrier and the number of volumes.</summary>
        Private Shared Function Nota() As DataRow
            ' The columns are untyped, so every value is a string, and the screen reads "3" from
            ' QTA_TRANS as the volume count.
            Dim dt As New DataTable
            For Each sColuna As String In {"NOME_FANTASIA", "MUNICIPIO_CLIENTE", "UF_CLIENTE", "NRO_NOTA", "DSC_FANTASIA_TRANS", "QTA_TRANS"}
                dt.Columns.Add(sColuna)
            Next
            ' Rows.Add returns the row it appends, and that row is what the form receives.
            Return dt.Rows.Add("FARMACIA BOA", "SANTOS", "SP", "4567", "RAPIDO SUL", "3")
        End Function

        <Fact>
        Public Sub EtiquetasDeVolumeDaNotaSaemNaImpressoraDeEtiquetas()
            Dim sSaida As String = Path.Combine(oLoja.Pasta, "volumes.prn")
            ' Sends the label printer's output to a file in the store's folder, so the printed
            ' text can be read back at the end.
            ProPublicas.Configuracao(Nothing, "Etiqueta", "Saida da Impressora", sSaida, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "W")
            File.AppendAllLines(Path.Combine(oLoja.Pasta, "online.ini"), {"[Etiqueta Volume]", "Codigo=VOL", "Tipo Modelo=ppla"})
            File.WriteAllLines(Path.Combine(oLoja.Pasta, "Etiqueta.ini"), {
                "[VOL]", "Columns=3", "CMDIMPRESSORA1=T=L;", "[VOL_RP]", "CMDIMPRESSORA1=T=E;",
                "[VOL_01]", "Campo1=C=DSC_VOLUME;X=A;", "[VOL_02]", "Campo1=C=DSC_VOLUME;X=B;", "[VOL_03]", "Campo1=C=NRO_NOTA;X=C;", "Campo2=C=DSC_FANTASIA_TRANS;X=D;"})

            ' odrInfo must be set before ShowDialog, because the screen fills its fields from this
            ' row when it opens.
            Using oForm As New FormImpEtqNFeVolume With {.odrInfo = Nota()}
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of FormImpEtqNFeVolume)(
                                    Sub(f)
                                        ' The carrier and the volume count come from the invoice.
                                        Assert.Equal("RAPIDO SUL", Passos.Controle(Of TextBox)(f, "TextBoxTransportador").Text)
                                        Assert.Equal("3", Passos.Controle(Of Control)(f, "EditTotalVolume").Text)
                                        Passos.Clica(f, "F12Button")
                                    End Sub),
                                Passos.Em(Of FormImpEtqNFeVolume)(Sub(f) f.Close()))
            End Using
            ' Three volumes fit in Columns=3, so all of them print in one row: Chr(2) and the
            ' header command L come first, then VOL_01 gives "A1/3", VOL_02 gives "B2/3", VOL_03
            ' gives the invoice number and the carrier, and VOL_RP's E ends the row.
            Assert.Equal(Chr(2) & "L" & vbCrLf & "A1/3" & vbCrLf & "B2/3" & vbCrLf & "C4567" & vbCrLf & "DRAPIDO SUL" & vbCrLf & "E" & vbCrLf, File.ReadAllText(sSaida))
        End Sub

        <Fact>
        Public Sub VolumeInicialAlemDoTotalNaoImprime()
            Using oForm As New FormImpEtqNFeVolume With {.odrInfo = Nota()}
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of FormImpEtqNFeVolume)(
                                    Sub(f)
                                        ' Starting at volume 4 when the invoice has 3 is refused
                                        ' with the Volumes message, and nothing is printed.
                                        Passos.Controle(Of Control)(f, "EditIniciarEm").Text = "4"
                                        Passos.Clica(f, "F12Button")
                                    End Sub),
                                Passos.Responde("F12Button_Click: " & vbCrLf & "Campo [Volumes] Inválido !", "OK"),
                                Passos.Em(Of FormImpEtqNFeVolume)(Sub(f) f.Close()))
            End Using
            ' F9 leaves only once the user confirms.
            Using oForm As New FormImpEtqNFeVolume With {.odrInfo = Nota()}
                ' Once Yes is answered the dialog closes itself, so no Close step follows.
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of FormImpEtqNFeVolume)(Sub(f) Passos.Clica(f, "F9Button")),
                                Passos.Responde("Confirma Abandono ?", "Yes"))
            End Using
        End Sub

        <Fact>
        Public Sub PeriodoDigitadoVoltaAoChamadorEDataInvalidaEAvisada()
            Using oForm As New Formdat001
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of Formdat001)(
                                    Sub(f)
                                        Passos.Controle(Of MaskedTextBox)(f, "InicioMaskedTextBox").Text = "01/03/2024"
                                        Passos.Controle(Of MaskedTextBox)(f, "FinalMaskedTextBox").Text = "31/02/2024"
                                        ' The Enter is queued with BeginInvoke so that this step
                                        ' returns before the modal warning opens, which lets the
                                        ' next step answer it.
                                        f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(Passos.Controle(Of MaskedTextBox)(f, "FinalMaskedTextBox"), Keys.Enter)))
                                    End Sub),
                                Passos.Responde("Data Final Inválida !", "OK"),
                                Passos.Em(Of Formdat001)(
                                    Sub(f)
                                        Passos.Controle(Of MaskedTextBox)(f, "FinalMaskedTextBox").Text = "31/03/2024"
                                        ' A valid final date closes the screen without a message,
                                        ' so the Enter can be sent directly.
                                        P003.Tela.Tecla(Passos.Controle(Of MaskedTextBox)(f, "FinalMaskedTextBox"), Keys.Enter)
                                    End Sub))
                ' bF9 stays False when the screen closes through Enter, and both dates come back
                ' exactly as typed after the correction.
                Assert.False(oForm.bF9)
                Assert.Equal("01/03/2024", oForm.sDtInicio)
                Assert.Equal("31/03/2024", oForm.sDtFinal)
            End Using
        End Sub

        <Fact>
        Public Sub F9LimpaOPeriodoSemAvisoDeDataInvalida()
            ' F9 from the start date, where the screen opens: both dates come back empty, with no
            ' message for the start date it has just cleared.
            Using oForm As New Formdat001
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of Formdat001)(Sub(f) P003.Tela.Tecla(f, Keys.F9)))
                ' bF9 is True and both dates come back empty.
                Assert.True(oForm.bF9)
                Assert.Equal(String.Empty, oForm.sDtInicio)
                Assert.Equal(String.Empty, oForm.sDtFinal)
            End Using
        End Sub

        <Fact>
        Public Sub ObservacaoEditadaSoVoltaComF12()
            ' _sTitulo becomes the window caption, as the first step checks.
            Using oForm As New TorneRia.FormObs With {._sTexto = "ENTREGAR NA PORTARIA", ._sTitulo = "Observação"}
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of TorneRia.FormObs)(
                                    Sub(f)
                                        Assert.Equal("Observação", f.Text)
                                        Passos.Controle(Of TextBox)(f, "textObs").Text = "  ENTREGAR AO ZELADOR  "
                                        ' F9 discards the edit, so _sTexto keeps its original
                                        ' text.
                                        P003.Tela.Tecla(f, Keys.F9)
                                    End Sub))
                Assert.Equal("ENTREGAR NA PORTARIA", oForm._sTexto)
            End Using
            Using oForm As New TorneRia.FormObs With {._sTexto = "ENTREGAR NA PORTARIA"}
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of TorneRia.FormObs)(
                                    Sub(f)
                                        Passos.Controle(Of TextBox)(f, "textObs").Text = "  ENTREGAR AO ZELADOR  "
                                        P003.Tela.Tecla(f, Keys.F12)
                                    End Sub))
                ' F12 keeps the edit, and the surrounding spaces are trimmed off.
                Assert.Equal("ENTREGAR AO ZELADOR", oForm._sTexto)
            End Using
        End Sub

        <Fact>
        Public Sub SelecaoDeClientesSemNinguemAvisa()
            ' As the menu's customer button opens it: the filter runs the customer query, and a
            ' selection that finds nobody says so before the screen closes.
            oLoja.Executa("DELETE FROM TB_CLIENTE WHERE FLAG_SEXO = 'M'")
            Using oForm As New Formrelcli
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of Formrelcli)(
                                    Sub(f)
                                        ' The male customers were deleted before the screen
                                        ' opened, so this filter matches nobody.
                                        Passos.Controle(Of ComboBox)(f, "SexoComboBox").SelectedItem = "Masculino"
                                        Passos.Clica(f, "F12Button")
                                    End Sub),
                                Passos.Responde("Não Há Cliente Para Esta Seleção !", "OK"))
                ' Nobody found is handed back as F9, so the customer register does not open.
                Assert.True(oForm.bF9)
            End Using
            ' sSexo is Shared, so it keeps the selection after the form is disposed.
            Assert.Equal("Masculino", Formrelcli.sSexo)
            ' The filter is shared and carries over to the next customer screen: the next test starts without it.
            Formrelcli.sSexo = String.Empty
        End Sub

        <Fact>
        Public Sub ServidorDoConvenioVemDoDadosCfgDecifrado()
            Dim oHost As New publica.DadosHost
            ' ConfigHost returns True for the 'O'c option and fills the host record passed to it
            ' with the database, user, server, timeout and SSL values checked below.
            Assert.True(New publica().ConfigHost(oHost, "O"c))
            Assert.Equal(P021Banco.StandIn.Loja, oHost.DB)
            Assert.Equal("sa", oHost.UID)
            ' The server is given as "address,port", the SQL Server form, so only the fixed
            ' address part is checked.
            Assert.StartsWith("127.0.0.1,", oHost.IP)
            Assert.Equal("30", oHost.TimeOut)
            Assert.False(oHost.SSL)
        End Sub

    End Class

End Namespace
