Imports Auxiliares
Imports DadosEcf
Imports Tests.P074
Imports Xunit

Namespace P037

    ''' <summary>
    ''' The ECF data of a terminal (FormEcf, ShowDialog, as the terminal screen opens it for its
    ''' terminal): one day's reading of the fiscal printer saved into TB_ECF and TB_DADOS_ECF of the
    ''' stand-in, read back, and the checks that keep a wrong reading out.
    ''' </summary>
    Public Class EcfTests
        Implements IClassFixture(Of P021Banco.StandIn)

        Private ReadOnly oBanco As P021Banco.StandIn

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Opens the screen on terminal 01 of store 0001 (with sData, on that day), plays aPassos, then verificar.</summary>
        Private Sub Abrir(ByVal sData As String, ByVal aPassos() As Roteiro.Passo, Optional ByVal preparar As Action(Of P042.Loja) = Nothing, Optional ByVal verificar As Action(Of P042.Loja) = Nothing)
            Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Using oLoja As New P042.Loja(oBanco)
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
                Try
                    oLoja.Executa("DELETE FROM TB_DADOS_ECF DELETE FROM TB_ECF DELETE FROM TB_TERMINAL WHERE COD_LOJA = '0001' " &
                                  "INSERT INTO TB_TERMINAL (COD_TERMINAL, COD_LOJA, DSC_TERMINAL) VALUES ('01', '0001', 'CAIXA 1')")
                    If preparar IsNot Nothing Then preparar(oLoja)
                    Using oForm As New FormEcf With {._tpConexao = Auxiliar.TipoConexao.SqlServer, ._sNroTerminal = "01", ._sData = sData}
                        Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                    End Using
                    If verificar IsNot Nothing Then verificar(oLoja)
                Finally
                    Threading.Thread.CurrentThread.CurrentCulture = oCultura
                End Try
            End Using
        End Sub

        Private Shared Sub Preencher(ByVal oForm As Form, ParamArray aCampos() As String)
            For i As Integer = 0 To aCampos.Length - 1 Step 2
                Roteiro.Controle(Of Control)(oForm, aCampos(i)).Text = aCampos(i + 1)
            Next
        End Sub

        ''' <summary>The day's counters and totals: grand total 12.000,00 to 15.250,00, gross sales 3.250,00.</summary>
        Private Shared ReadOnly aLeitura() As String = {"NumSerieTextBox", "BE0123456789", "CooInicialTextBox", "100", "CooFinalTextBox", "180",
                                                        "CooReducaoZTextBox", "181", "NumCFInicialTextBox", "50", "NumCFFinalTextBox", "120",
                                                        "ContadorRedZTextBox", "33", "GTInicialTextBox", "12000,00", "GtFinalTextBox", "15250,00",
                                                        "VendaBrutaTextBox", "3250,00"}

        ''' <summary>The screen once its own loading has ended (the reading searched and the terminal chosen).</summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormEcf AndAlso Roteiro.Controle(Of ComboBox)(f, "TerminalComboBox").Text = "01", .Faz = acao}
        End Function


        ''' <summary>The reading of 29/04/2024 as the screen saves it: counters, totals and two tax lines.</summary>
        Private Shared Sub Semear(ByVal oLoja As P042.Loja)
            oLoja.Executa("INSERT INTO TB_ECF (DTA_ECF, NRO_TERMINAL, COD_LOJA, NRO_SERIE, DTA_REDUCAO, COO_INICIAL, COO_FINAL, COO_REDUCAOZ, NRO_VENDA_INICIAL, NRO_VENDA_FINAL, NRO_GTINICIAL, NRO_GTFINAL, VLR_BRUTO, QTD_CANCELADO) " &
                          "VALUES ('20240429', '01', '0001', 'BE0123456789', '20240429 22:10:00', '100', '180', '181', '50', '120', 12000, 15250, 3250, 0) " &
                          "INSERT INTO TB_DADOS_ECF (DTA_ECF, NRO_TERMINAL, COD_LOJA, NRO_SERIE, COD_TRIBUTADO, PER_TRIBUTACAO, VLR_VENDA, VLR_ICM) VALUES " &
                          "('20240429', '01', '0001', 'BE0123456789', 'T18', 18, 250.50, 45.09), ('20240429', '01', '0001', 'BE0123456789', 'T07', 7, 100, 7)")
        End Sub

        ''' <summary>
        ''' A day with no reading: the screen says so, the reading is typed with two tax lines and F12
        ''' confirmed; TB_ECF and TB_DADOS_ECF hold it (the ICMS of each line is rate x sales / 100).
        ''' Opened again without a day, the screen finds the terminal's latest reading and shows it.
        ''' </summary>
        <Fact>
        Public Sub LeituraGravadaELida()
            Abrir("20240429",
                  {Roteiro.Aviso("Não Localizado Informações Ecf"),
                   Tela(Sub(f)
                            Preencher(f, aLeitura)
                            Preencher(f, "Cod1TextBox", "T18", "Aliq1TextBox", "18,00", "Vlr1TextBox", "250,50",
                                         "Cod2TextBox", "T07", "Aliq2TextBox", "7,00", "Vlr2TextBox", "100,00")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Confirma Dados ?", "Yes"),
                   Roteiro.Aviso("Dados da ECF Atualizado com Sucesso !"),
                   Tela(Sub(f) f.DialogResult = DialogResult.Cancel)},
                  verificar:=Sub(oLoja)
                                 With oLoja.Ler("SELECT DTA_ECF, NRO_SERIE, COO_INICIAL, COO_FINAL, NRO_GTINICIAL, NRO_GTFINAL, VLR_BRUTO FROM TB_ECF WHERE COD_LOJA = '0001' AND NRO_TERMINAL = '01'")
                                     Assert.Equal(1, .Rows.Count)
                                     Assert.Equal(New Date(2024, 4, 29), CDate(.Rows(0)("DTA_ECF")))
                                     Assert.Equal("BE0123456789", .Rows(0)("NRO_SERIE"))
                                     Assert.Equal("180", .Rows(0)("COO_FINAL"))
                                     Assert.Equal(15250D, CDec(.Rows(0)("NRO_GTFINAL")))
                                     Assert.Equal(3250D, CDec(.Rows(0)("VLR_BRUTO")))
                                 End With
                                 With oLoja.Ler("SELECT COD_TRIBUTADO, PER_TRIBUTACAO, VLR_VENDA, VLR_ICM FROM TB_DADOS_ECF WHERE COD_LOJA = '0001' AND NRO_TERMINAL = '01' ORDER BY COD_TRIBUTADO")
                                     Assert.Equal({"T07", "T18"}, .Rows.Cast(Of DataRow).Select(Function(r) CStr(r("COD_TRIBUTADO"))).ToArray)
                                     Assert.Equal(7D, CDec(.Rows(0)("VLR_ICM")))
                                     Assert.Equal(45.09D, CDec(.Rows(1)("VLR_ICM")))
                                 End With
                             End Sub)
            Abrir(Nothing,
                  {Tela(Sub(f)
                            Assert.Equal("29/04/2024", Roteiro.Controle(Of MaskedTextBox)(f, "ReducaoMaskedTextBox").Text)
                            Assert.Equal("BE0123456789", Roteiro.Controle(Of TextBox)(f, "NumSerieTextBox").Text)
                            Assert.Equal(15250D, CDec(Roteiro.Controle(Of TextBox)(f, "GtFinalTextBox").Text))
                            Assert.Equal("T07", Roteiro.Controle(Of TextBox)(f, "Cod1TextBox").Text)
                            Assert.Equal("T18", Roteiro.Controle(Of TextBox)(f, "Cod2TextBox").Text)
                            Assert.Equal(45.09D, CDec(Roteiro.Controle(Of TextBox)(f, "Icm2TextBox").Text))
                            f.DialogResult = DialogResult.Cancel
                        End Sub)},
                  preparar:=AddressOf Semear)
        End Sub

        ''' <summary>
        ''' A tax line typed through the display: leaving its base box writes rate x base / 100 into the line's ICMS box
        ''' (the boxes were looked for by the upper-cased name, which no box bears, so nothing was written).
        ''' </summary>
        <Fact>
        Public Sub LinhaDigitadaCalculaOIcms()
            Dim sIcm As String = Nothing
            Abrir("20240429",
                  {Roteiro.Aviso("Não Localizado Informações Ecf"),
                   Tela(Sub(f)
                            Dim oCod As Control = Roteiro.Controle(Of Control)(f, "Cod1TextBox")
                            Teclado.Clica(oCod, oCod.ClientRectangle)
                            Teclado.Digita(f, "T18")
                            Teclado.Tecla(f, "Return")
                            Teclado.Digita(f, "18,00")
                            Teclado.Tecla(f, "Return")
                            Teclado.Digita(f, "250,50")
                            Teclado.Tecla(f, "Return")
                            sIcm = Roteiro.Controle(Of TextBox)(f, "Icm1TextBox").Text
                            f.DialogResult = DialogResult.Cancel
                        End Sub)})
            Assert.Equal("45,09", sIcm)
        End Sub

        ''' <summary>
        ''' A reading saved again with a tax line emptied: the day's lines are replaced, not added to, so the
        ''' emptied line is gone.
        ''' </summary>
        <Fact>
        Public Sub NovaGravacaoSubstituiAsLinhas()
            Abrir("20240429",
                  {Tela(Sub(f)
                            Assert.Equal("T18", Roteiro.Controle(Of TextBox)(f, "Cod2TextBox").Text)
                            Preencher(f, "Cod2TextBox", "")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Confirma Dados ?", "Yes"),
                   Roteiro.Aviso("Dados da ECF Atualizado com Sucesso !"),
                   Tela(Sub(f) f.DialogResult = DialogResult.Cancel)},
                  AddressOf Semear,
                  Sub(oLoja) Assert.Equal({"T07"}, oLoja.Ler("SELECT COD_TRIBUTADO FROM TB_DADOS_ECF WHERE COD_LOJA = '0001' AND NRO_TERMINAL = '01'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("COD_TRIBUTADO"))).ToArray))
        End Sub

        ''' <summary>
        ''' A wrong reading is refused with its reason and nothing is saved: an hour of 24, gross sales that differ from the
        ''' grand total's growth, an initial COO above the final one, a day after the store's billing day.
        ''' The terminal has no reading yet, so the screen opens on the store's previous billing day.
        ''' </summary>
        <Fact>
        Public Sub LeituraErradaRecusada()
            Abrir(Nothing,
                  {Tela(Sub(f)
                            Preencher(f, aLeitura)
                            Preencher(f, "HoraEmissaoMaskedTextBox", "24:10:00")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Horário Inválido"),
                   Tela(Sub(f)
                            Preencher(f, "HoraEmissaoMaskedTextBox", "22:10:00", "VendaBrutaTextBox", "3000,00")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Confirma Dados ?", "Yes"),
                   Roteiro.Aviso("Calculo do Dia Difere do Valor Bruto Informado."),
                   Tela(Sub(f)
                            Preencher(f, "VendaBrutaTextBox", "3250,00", "CooInicialTextBox", "200")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Coo Inicial Maior Que Coo Final"),
                   Tela(Sub(f)
                            Preencher(f, "CooInicialTextBox", "100")
                            Dim oData As MaskedTextBox = Roteiro.Controle(Of MaskedTextBox)(f, "ReducaoMaskedTextBox")
                            oData.Text = "30/04/2024"
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Data da Redução Deve Ser Menor/Igual a Data de Faturamento da Loja"),
                   Tela(Sub(f) f.DialogResult = DialogResult.Cancel)},
                  Sub(oLoja) Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO_ANTERIOR") = New Date(2024, 4, 28),
                  Sub(oLoja)
                                 Assert.Equal(0, oLoja.Ler("SELECT NRO_SERIE FROM TB_ECF").Rows.Count)
                                 Assert.Equal(0, oLoja.Ler("SELECT NRO_SERIE FROM TB_DADOS_ECF").Rows.Count)
                             End Sub)
        End Sub

    End Class

End Namespace
