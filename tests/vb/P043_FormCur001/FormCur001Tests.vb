' Tests for the curve screen, each opened modally through Passos.Executar with a list of steps
' that the timer plays against the topmost form. The constructor seeds this test's own store with
' Script.Alimenta_Curva and points the shared connection and drEmpresa at that store. Bandas then
' reads what the screen saved. Dispose deletes the store's curves and restores the thread culture.
' Steps type and assert in pt-BR form ("60,00"), so the culture switch has to come before the
' screen opens.
Imports System.Globalization
Imports System.Threading
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Tests.P021Banco
Imports Xunit

Namespace P043

    ''' <summary>
    ''' The curve screen as the Cadastro menu opens it (ShowDialog), on a store whose twenty bands
    ''' Script.Alimenta_Curva seeded, against the SQL Server stand-in.
    ''' </summary>
    Public Class FormCur001Tests
        Implements IClassFixture(Of StandIn), IDisposable

        ''' <summary>
        ''' xUnit builds a new instance for each fact, so every test has its own connection and
        ''' store code.
        ''' </summary>
        Private ReadOnly oCn As Object
        Private ReadOnly oSql As New ADOSeven.GenericSql
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' "C" plus six hex digits, seven characters, so rows of different tests never mix in
        ''' Bandas.
        ''' </summary>
        Private ReadOnly sLoja As String = "C" & Guid.NewGuid.ToString("N").Substring(0, 6)

        Public Sub New(ByVal oBanco As StandIn)
            ' Makes the comma the decimal separator the screen's texts use.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            ' The screen works through this shared connection, so it now sees this test's store.
            GenericCommand.GenericConnection = oCn
            Dim oCmd As New GenericCommand(Script.Alimenta_Curva, oCn)
            oCmd.Parameters.AddWithValue("@CODLOJA", sLoja)
            Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False))
            ProPublicas.sCodLoja = sLoja
            Dim dtEmpresa As New DataTable
            dtEmpresa.Columns.Add("COD_LOJA")
            ' A one-column row is enough to carry the store code the screen takes from drEmpresa.
            Publicas.drEmpresa = dtEmpresa.Rows.Add(sLoja)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dim oCmd As New GenericCommand("DELETE FROM TB_CURVAS WHERE COD_LOJA = @CODLOJA", oCn)
            oCmd.Parameters.AddWithValue("@CODLOJA", sLoja)
            ' The result is ignored, so a failed cleanup doesn't replace the test's own outcome.
            oSql.GenericExecSqlNonQuery(oCmd, False)
            ' Disposed only after the delete above, which still needs it.
            oCn.Dispose()
            Thread.CurrentThread.CurrentCulture = oCultura
        End Sub

        ''' <summary>PER_ABC of each band of the store, keyed "Q-A" … "V-J".</summary>
        Private Function Bandas() As Dictionary(Of String, Decimal)
            Dim dt As New DataTable
            Dim oCmd As New GenericCommand("SELECT IDE_ABC, FLG_ABC, PER_ABC FROM TB_CURVAS WHERE COD_LOJA = @CODLOJA", oCn)
            oCmd.Parameters.AddWithValue("@CODLOJA", sLoja)
            oSql.GenericReadSql(dt, oCmd, "Curvas", Nothing, True)
            ' IDE_ABC "Q" with FLG_ABC "A" gives key "Q-A". ToDictionary throws on a repeated key,
            ' so two rows for one band fail the test.
            Return dt.Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("IDE_ABC")) & "-" & CStr(r("FLG_ABC")), Function(r) CDec(r("PER_ABC")))
        End Function

        ''' <summary>Opens the screen as the menu does and plays the steps on it.</summary>
        Private Shared Sub Abrir(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Using oForm As New FormCur001.FormCur001
                ' ShowDialog blocks while the timer plays the steps; the form is disposed once the
                ' dialog ends.
                Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
            End Using
        End Sub

        Private Shared Function Caixa(ByVal oForm As Form, ByVal sNome As String) As TextBox
            ' Searches nested controls as well and takes the first control of that name.
            Return Passos.Controle(Of TextBox)(oForm, sNome)
        End Function

        <Fact>
        Public Sub FaixasPorQuantidadeGravadasEReabertas()
            Abrir(Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          Passos.Controle(Of RadioButton)(oForm, "QuantidadeRadioButton").Checked = True
                          Caixa(oForm, "aQtdTextBox").Text = "60,00"
                          Caixa(oForm, "bQtdTextBox").Text = "40,00"
                          Passos.Clica(oForm, "F12Button")
                      End Sub),
                  Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          ' The save reloads the screen from the table and leaves no mode chosen.
                          Assert.Equal("60,00", Caixa(oForm, "aQtdTextBox").Text)
                          Assert.Equal("40,00", Caixa(oForm, "bQtdTextBox").Text)
                          ' 60 + 40 gives the "100,00" total.
                          Assert.Equal("100,00", Passos.Controle(Of Label)(oForm, "PerQTdLabel").Text)
                          Assert.False(Caixa(oForm, "aQtdTextBox").Enabled)
                          Passos.Clica(oForm, "F9Button")
                      End Sub))

            Dim dBandas = Bandas()
            ' All twenty seeded bands are still there after the save.
            Assert.Equal(20, dBandas.Count)
            Assert.Equal(60D, dBandas("Q-A"))
            Assert.Equal(40D, dBandas("Q-B"))
            Assert.Equal(0D, dBandas("Q-C"))
            ' Only quantity was saved, so every value band keeps zero.
            Assert.True(dBandas.Where(Function(b) b.Key.StartsWith("V")).All(Function(b) b.Value = 0D))
        End Sub

        <Fact>
        Public Sub TotalAcimaDeCemPorCentoNaoGrava()
            Abrir(Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          Passos.Controle(Of RadioButton)(oForm, "ValorRadioButton").Checked = True
                          Caixa(oForm, "aVlrTextBox").Text = "60,00"
                          ' 60 + 50 = 110, over the limit, which brings up the warning answered in
                          ' the next step.
                          Caixa(oForm, "bVlrTextBox").Text = "50,00"
                          Passos.Clica(oForm, "F12Button")
                      End Sub),
                  Passos.Responde("O Valor Supera 100% !", "OK"),
                  Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          ' The total keeps the last accepted sum.
                          Assert.Equal("0,00", Passos.Controle(Of Label)(oForm, "PerVlrLabel").Text)
                          ' Setting DialogResult ends ShowDialog without going through F9 and its
                          ' abandon question.
                          oForm.DialogResult = DialogResult.Cancel
                      End Sub))

            ' The refused total wrote nothing.
            Assert.True(Bandas().Values.All(Function(d) d = 0D))
        End Sub

        <Fact>
        Public Sub SairComAlteracaoPerguntaEDescartaOuMantem()
            Abrir(Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          Passos.Controle(Of RadioButton)(oForm, "QuantidadeRadioButton").Checked = True
                          Caixa(oForm, "cQtdTextBox").Text = "10,00"
                          Passos.Clica(oForm, "F9Button")
                      End Sub),
                  Passos.Responde("Confirma Abandono?", "No"),
                  Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          ' Answering No keeps the typed value on screen.
                          Assert.Equal("10,00", Caixa(oForm, "cQtdTextBox").Text)
                          Passos.Clica(oForm, "F9Button")
                      End Sub),
                  Passos.Responde("Confirma Abandono?", "Yes"),
                  Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          ' Discarding reloads the stored bands and locks the boxes; with nothing
                          ' chosen, F9 closes without asking.
                          Assert.Equal("0,00", Caixa(oForm, "cQtdTextBox").Text)
                          ' After discarding, saving is disabled until a mode is chosen again.
                          Assert.False(Passos.Controle(Of Button)(oForm, "F12Button").Enabled)
                          Passos.Clica(oForm, "F9Button")
                      End Sub))

            ' Neither the kept nor the discarded edit reached the table.
            Assert.True(Bandas().Values.All(Function(d) d = 0D))
        End Sub

        ''' <summary>
        ''' Bands over 100 % typed as a user does (A 70, Enter, B 40, Enter): the warning shows once and
        ''' the focus goes back to B, the total staying at what was accepted.
        ''' </summary>
        <Fact>
        Public Sub CentoEDezPorCentoDigitadoRecusadoUmaVez()
            Abrir(Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          Passos.Controle(Of RadioButton)(oForm, "ValorRadioButton").Checked = True
                          Caixa(oForm, "aVlrTextBox").Select()
                          ' Posted so the typing runs after this step returns; the warning that
                          ' the second Enter opens then reaches the next step instead of blocking
                          ' inside this one.
                          oForm.BeginInvoke(New Action(Sub()
                                                           Teclado.Digita(oForm, "70")
                                                           Teclado.Tecla(oForm, "Return")
                                                           Teclado.Digita(oForm, "40")
                                                           Teclado.Tecla(oForm, "Return")
                                                       End Sub))
                      End Sub),
                  Passos.Responde("O Valor Supera 100% !", "OK"),
                  Passos.Em(Of FormCur001.FormCur001)(
                      Sub(oForm)
                          Assert.Equal("bVlrTextBox", oForm.ActiveControl.Name)
                          ' 70 was accepted, 70 + 40 = 110 was refused, so the total stays at
                          ' 70,00.
                          Assert.Equal("70,00", Passos.Controle(Of Label)(oForm, "PerVlrLabel").Text)
                          oForm.DialogResult = DialogResult.Cancel
                      End Sub))

            ' The dialog was cancelled, so nothing was written.
            Assert.True(Bandas().Values.All(Function(d) d = 0D))
        End Sub

    End Class

End Namespace
