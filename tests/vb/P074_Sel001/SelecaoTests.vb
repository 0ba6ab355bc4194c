' Tests the product selection form FrmSel001 by showing it as a modal dialog and playing scripted
' steps on it. Abrir first seeds a product line, three benefit programmes and a manufacturer
' through a Programa opened on the shared fixture. It then hands ShowDialog and the steps to
' Roteiro.Durante and returns the closed form, so each test can read dtSel, oSelecionado, Sair and
' bNada. Steps are written in the order the dialog raises their windows: Tela for the selection
' screen, Roteiro.Na for the browse and programme windows, and Roteiro.Aviso for an expected
' message. One test drives FormPBM on its own.
Imports Almevik
Imports Sel001
Imports Tests.P021Banco
Imports Xunit

Namespace P074

    ''' <summary>
    ''' The product selection screen as the registers and reports open it: shown as a dialog with a
    ''' report type, filled in and confirmed, then read back through dtSel, oSelecionado and Sair.
    ''' </summary>
    Public Class SelecaoTests
        Implements IClassFixture(Of StandIn)

        ''' <summary>
        ''' xUnit builds one StandIn per test class, so every test here shares the same database and
        ''' must tolerate rows that earlier tests left.
        ''' </summary>
        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' sTipo is the report type the form reads, sLoja is the store handed to Programa, and
        ''' aPassos are the steps played while the dialog is open.
        ''' </summary>
        Private Function Abrir(ByVal sTipo As String, ByVal sLoja As String, ParamArray aPassos() As Roteiro.Passo) As FrmSel001
            ' The type is set in the initializer, before ShowDialog, so it is already in place
            ' when the form loads.
            Dim oForm As New FrmSel001 With {.sTipo = sTipo}
            ' The Programa stays open for the whole dialog and is disposed only after ShowDialog
            ' returns.
            Using oPrograma As New Programa(oBanco, sLoja)
                ' The IF NOT EXISTS guard makes the seed safe to repeat. The first test picks
                ' "GENERICOS" by name and expects code "74" in the row.
                oPrograma.Executar("IF NOT EXISTS (SELECT 1 FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '74') " &
                                   "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('74', 'GENERICOS')")
                ' TB_PBM is emptied and refilled each time, so the programme grid always shows
                ' exactly A, B and C. That is why unticking B gives "A;C".
                oPrograma.Executar("DELETE FROM TB_PBM INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM) VALUES ('A', 'PROGRAMA A', 'A'), ('B', 'PROGRAMA B', 'A'), ('C', 'PROGRAMA C', 'A')")
                ' The manufacturer's fantasy name "LAB SETENTA" is what the browse fills back in,
                ' and "740" is the code the filter row keeps.
                oPrograma.Executar("IF NOT EXISTS (SELECT 1 FROM TB_FABRICANTE WHERE COD_FABRICANTE = '740') " &
                                   "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, STATUS_FABRICANTE) VALUES ('740', 'LAB SETENTA', 'LAB SETENTA LTDA', 'A')")
                ' ShowDialog blocks until the form closes, so the steps must include the keystroke
                ' that closes it, or an answer to the message that does.
                Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
            End Using
            ' The form is returned closed but not disposed, so the tests can still read its public
            ' fields.
            Return oForm
        End Function

        ''' <summary>A step on the selection screen itself.</summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            ' The action gets the form typed only as Form, so controls are reached by name through
            ' Roteiro.Controle.
            Return Roteiro.Na(Of FrmSel001)(acao)
        End Function

        Private Shared Sub Texto(ByVal oForm As Form, ByVal sNome As String, ByVal sTexto As String)
            ' Setting Control.Text works the same way for text boxes, masked boxes and combo
            ' boxes, so one helper fills all of them.
            Roteiro.Controle(Of Control)(oForm, sNome).Text = sTexto
        End Sub

        ''' <summary>
        ''' Fills every kind of filter and confirms with F12 without F8. The single row must hold
        ''' codes such as the line and manufacturer codes, not the names typed.
        ''' </summary>
        <Fact>
        Public Sub EscolhasViramUmFiltroComOsCodigos()
            Dim oForm = Abrir("C", "1",
                              Tela(Sub(f)
                                       Texto(f, "DescricaodeTextBox", "A")
                                       ' The description range runs from "A" to "M". Both ends go
                                       ' into DESCRICAO_DE and DESCRICAO_ATE unchanged.
                                       Texto(f, "descricaoateTextBox", "M")
                                       ' The combo is chosen by its description. The row stores
                                       ' the matching code instead, "74".
                                       Texto(f, "LinhaComboBox", "GENERICOS")
                                       Texto(f, "CurvaqtdeComboBox", "B")
                                       ' "ATIVO" becomes FLAG_STATUS "A" in the row.
                                       Texto(f, "StatusComboBox", "ATIVO")
                                       Texto(f, "FabricanteTextBox", "LAB")
                                       ' Enter with the partial text "LAB" opens FormbrowsePrd.
                                       ' The next step picks its current grid row with Enter.
                                       Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "FabricanteTextBox"), Keys.Enter)
                                   End Sub),
                              Roteiro.Na(Of FormbrowsePrd)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter)),
                              Tela(Sub(f)
                                       ' After the browse closes, the box shows the manufacturer's
                                       ' fantasy name, while the row keeps its code "740".
                                       Assert.Equal("LAB SETENTA", Roteiro.Controle(Of Control)(f, "FabricanteTextBox").Text)
                                       Roteiro.Tecla(f, Keys.F12)
                                   End Sub))
            Assert.False(oForm.Sair)
            ' Without F8, confirming turns the screen's current filter into the only row.
            Assert.Equal(1, oForm.dtSel.Rows.Count)
            With oForm.dtSel.Rows(0)
                Assert.Equal("A", .Item("DESCRICAO_DE"))
                Assert.Equal("M", .Item("DESCRICAO_ATE"))
                Assert.Equal("74", .Item("COD_LINHA"))
                Assert.Equal("B", .Item("CURVA_ABCQ"))
                Assert.Equal("740", .Item("COD_FABRICANTE"))
                Assert.Equal("A", .Item("FLAG_STATUS"))
                ' The store code comes from the sLoja passed to Abrir.
                Assert.Equal("1", .Item("COD_LOJA"))
            End With
            ' oSelecionado carries the same line code as the row.
            Assert.Equal("74", oForm.oSelecionado.sLinha)
        End Sub

        ''' <summary>F8 keeps each filter as a row of its own (its expiry date and sales period too) and clears the screen for the next.</summary>
        <Fact>
        Public Sub F8GuardaCadaFiltroNumaLinha()
            Dim oForm = Abrir("C", "1",
                              Tela(Sub(f)
                                       Texto(f, "DescricaodeTextBox", "B")
                                       ' The expiry month "04/2024" is stored as "202404", year
                                       ' then month.
                                       Texto(f, "VencimentoMaskedTextBox", "04/2024")
                                       ' The sales period is widened to whole days: 01/03/2024
                                       ' becomes "20240301 00:00:00" and 15/03/2024 becomes
                                       ' "20240315 23:59:59".
                                       Texto(f, "VendasMaskedTextBox", "01/03/2024")
                                       Texto(f, "AteMaskedTextBox", "15/03/2024")
                                       ' F8 adds the current filter as a row and clears the
                                       ' fields. The next assertion checks that the description
                                       ' box is empty.
                                       Roteiro.Tecla(f, Keys.F8)
                                       Assert.Equal("", Roteiro.Controle(Of Control)(f, "DescricaodeTextBox").Text)
                                       Texto(f, "DescricaodeTextBox", "C")
                                       ' F12 adds the remaining filter "C" as the second row and
                                       ' closes the screen.
                                       Roteiro.Tecla(f, Keys.F12)
                                   End Sub))
            Assert.Equal(2, oForm.dtSel.Rows.Count)
            With oForm.dtSel.Rows(0)
                Assert.Equal("B", .Item("DESCRICAO_DE"))
                Assert.Equal("202404", .Item("DTA_VENCIMENTO"))
                Assert.Equal("20240301 00:00:00", .Item("VENDA_DE"))
                Assert.Equal("20240315 23:59:59", .Item("VENDA_ATE"))
                ' A sales period given on the screen sets FLG_VENDAS to "S".
                Assert.Equal("S", .Item("FLG_VENDAS"))
            End With
            Assert.Equal("C", oForm.dtSel.Rows(1).Item("DESCRICAO_DE"))
            ' The second row has an empty expiry, because F8 cleared the expiry field before "C"
            ' was typed.
            Assert.Equal("", oForm.dtSel.Rows(1).Item("DTA_VENCIMENTO"))
        End Sub

        ''' <summary>Confirming an empty screen gives no row (bNada); F9 and a missing store leave with Sair.</summary>
        <Fact>
        Public Sub SemFiltroNaoHaLinhaESairMarcaAbandono()
            ' The screen is confirmed with nothing filled in.
            Dim oVazio = Abrir("C", "1", Tela(Sub(f) Roteiro.Tecla(f, Keys.F12)))
            Assert.True(oVazio.bNada)
            Assert.False(oVazio.Sair)
            Assert.Equal(0, oVazio.dtSel.Rows.Count)

            ' F9 on an untouched screen abandons it.
            Assert.True(Abrir("C", "1", Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))).Sair)
            ' An empty store code raises the message about the store not being found, and no
            ' keystroke is needed to close the screen.
            Assert.True(Abrir("C", "", Roteiro.Aviso("Não Foi Possivel Localizar a Loja")).Sair)
        End Sub

        ''' <summary>Type T requires the days without sales; a minimum below 100% scales the stock days once confirmed.</summary>
        <Fact>
        Public Sub DiasSemVendaObrigatoriosEMinimoReduzOsDias()
            ' Under type T, the first F12 is refused because the days without sales are missing.
            Dim oForm = Abrir("T", "1",
                              Tela(Sub(f)
                                       Texto(f, "DescricaodeTextBox", "A")
                                       Texto(f, "DiaTextBox", "30")
                                       ' A minimum of 50 means 50%, and it scales the stock days.
                                       Texto(f, "MinimoTextBox", "50")
                                       Roteiro.Tecla(f, Keys.F12)
                                   End Sub),
                              Roteiro.Aviso("Dias Não Vendidos"),
                              Tela(Sub(f)
                                       ' The refused confirm added no row. Linhas reads dtSel
                                       ' while the dialog is still open.
                                       Assert.Equal(0, Linhas(f).Rows.Count)
                                       Texto(f, "DiasNVdaTextBox", "60")
                                       Texto(f, "DiasCpaTextBox", "90")
                                       ' The second F12 passes validation, then asks about the 50%
                                       ' need. The next step answers Yes.
                                       Roteiro.Tecla(f, Keys.F12)
                                   End Sub),
                              Roteiro.Aviso("50% da NECESSIDADE", "Yes"))
            Assert.Equal(1, oForm.dtSel.Rows.Count)
            ' The stock days are scaled by the minimum: 30 days × 50% = 15.
            Assert.Equal(15D, CDec(oForm.dtSel.Rows(0).Item("NRO_DIA")))
            ' The days without sales and without purchases are kept as the text typed.
            Assert.Equal("60", oForm.dtSel.Rows(0).Item("NRO_DIASVDA"))
            Assert.Equal("90", oForm.dtSel.Rows(0).Item("NRO_DIASCPA"))
        End Sub

        ''' <summary>F8 under type T keeps the days without sales and without purchases in the row it adds.</summary>
        <Fact>
        Public Sub F8GuardaOsDiasSemVendaNaLinha()
            Dim oForm = Abrir("T", "1",
                              Tela(Sub(f)
                                       Texto(f, "DescricaodeTextBox", "A")
                                       Texto(f, "DiasNVdaTextBox", "60")
                                       Texto(f, "DiasCpaTextBox", "90")
                                       Roteiro.Tecla(f, Keys.F8)
                                       ' F9 leaves the screen, but the row that F8 already added
                                       ' stays in dtSel.
                                       Roteiro.Tecla(f, Keys.F9)
                                   End Sub))
            Assert.Equal("60", oForm.dtSel.Rows(0).Item("NRO_DIASVDA"))
            Assert.Equal("90", oForm.dtSel.Rows(0).Item("NRO_DIASCPA"))
        End Sub

        ''' <summary>A sales period for type A asks, as the field is left, which benefit programmes count: none ticked is refused, the ticked ones join with ";" in the row confirmed. Mono validates every field again as the screen closes, so the period asks once more.</summary>
        <Fact>
        Public Sub VendasPorPbmGuardaOsProgramasMarcados()
            ' Type A with a sales period opens the programme picker when the period's end field is
            ' left.
            Dim oForm = Abrir("A", "1",
                              Tela(Sub(f)
                                       CType(Roteiro.Controle(Of Control)(f, "VendasRadioButton"), RadioButton).Checked = True
                                       Dim oAte = Roteiro.Controle(Of Control)(f, "AteMaskedTextBox")
                                       ' The end field gets focus first, so the Enter that follows
                                       ' leaves it and triggers the programme question.
                                       oAte.Select()
                                       oAte.Text = "15/03/2024"
                                       Roteiro.Tecla(oAte, Keys.Enter)
                                   End Sub),
                              Roteiro.Na(Of FormPBM)(Sub(f)
                                                         ' With "all" unticked, "with programmes" chosen and
                                                         ' every CHK cleared, F12 must be refused with the
                                                         ' message that follows.
                                                         Roteiro.Controle(Of CheckBox)(f, "TodasCheckBox").Checked = False
                                                         Roteiro.Controle(Of RadioButton)(f, "ComRadioButton").Checked = True
                                                         For Each oLinha As DataGridViewRow In Roteiro.Controle(Of DataGridView)(f, "PBMDataGridView").Rows
                                                             oLinha.Cells("CHK").Value = False
                                                         Next
                                                         Roteiro.Tecla(f, Keys.F12)
                                                     End Sub),
                              Roteiro.Aviso("Necessário Selecionar um PBM"),
                              Roteiro.Na(Of FormPBM)(Sub(f)
                                                         For Each oLinha As DataGridViewRow In Roteiro.Controle(Of DataGridView)(f, "PBMDataGridView").Rows
                                                             ' Every programme is ticked except B, so A and C
                                                             ' remain.
                                                             oLinha.Cells("CHK").Value = CStr(oLinha.Cells("COD_PBM").Value) <> "B"
                                                         Next
                                                         Roteiro.Tecla(f, Keys.F12)
                                                     End Sub),
                              Tela(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                              Roteiro.Na(Of FormPBM)(Sub(f) Roteiro.Tecla(f, Keys.F9)))
            ' The ticked codes are joined in grid order with ";" between them.
            Assert.Equal("A;C", oForm.dtSel.Rows(0).Item("COD_PBM"))
        End Sub

        ''' <summary>With the last programme left unticked, the ticked ones join with no separator after them.</summary>
        <Fact>
        Public Sub UltimoProgramaDesmarcadoNaoDeixaSeparador()
            ' FormPBM is shown on its own, without the selection screen, to check how the codes
            ' are joined.
            Dim oPbm As New FormPBM
            Using oPrograma As New Programa(oBanco, "1")
                ' The same three programmes are seeded here as in Abrir, so the grid order is A,
                ' B, C.
                oPrograma.Executar("DELETE FROM TB_PBM INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM) VALUES ('A', 'PROGRAMA A', 'A'), ('B', 'PROGRAMA B', 'A'), ('C', 'PROGRAMA C', 'A')")
                Roteiro.Durante(Function() oPbm.ShowDialog(),
                                Roteiro.Na(Of FormPBM)(Sub(f)
                                                           Roteiro.Controle(Of CheckBox)(f, "TodasCheckBox").Checked = False
                                                           Roteiro.Controle(Of RadioButton)(f, "ComRadioButton").Checked = True
                                                           For Each oLinha As DataGridViewRow In Roteiro.Controle(Of DataGridView)(f, "PBMDataGridView").Rows
                                                               ' Every programme is ticked except the last, C.
                                                               oLinha.Cells("CHK").Value = CStr(oLinha.Cells("COD_PBM").Value) <> "C"
                                                           Next
                                                           Roteiro.Tecla(f, Keys.F12)
                                                       End Sub))
            End Using
            ' Only A and B are ticked, giving "A;B" with no separator after B.
            Assert.Equal("A;B", oPbm._sCodPbm)
        End Sub

        ''' <summary>An IPI value box emptied (select all, Delete) confirms with no IPI filter.</summary>
        <Fact>
        Public Sub ValorIpiVazioConfirma()
            Dim oForm = Abrir("C", "1",
                              Tela(Sub(f)
                                       Texto(f, "DescricaodeTextBox", "A")
                                       ' The IPI value is set to empty text, as select-all
                                       ' followed by Delete leaves it.
                                       Texto(f, "ValorIpiTextBox", "")
                                       Roteiro.Tecla(f, Keys.F12)
                                   End Sub))
            Assert.Equal(1, oForm.dtSel.Rows.Count)
            ' An empty IPI box gives dValoripi 0 rather than refusing the confirm.
            Assert.Equal(0D, oForm.oSelecionado.dValoripi)
        End Sub

        Private Shared Function Linhas(ByVal oForm As Form) As DataTable
            ' The cast is needed because steps receive the form only as Form.
            Return CType(oForm, FrmSel001).dtSel
        End Function

    End Class

End Namespace
