Imports System.Windows.Forms
Imports Almevik
Imports Xunit

Namespace P003

    ''' <summary>
    ''' The picker screens other parts open and read back: the period (FormDat002) and the list
    ''' browser (FormbrowsePrd), driven through their own key handlers while shown as dialogs.
    ''' </summary>
    Public Class TelasTests
        Implements IDisposable

        Public Sub New()
            Dim dt As New DataTable
            dt.Columns.Add("DTA_FATURAMENTO", GetType(Date))
            Auxiliares.Publicas.drEmpresa = dt.Rows.Add(New Date(2024, 3, 15))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Auxiliares.Publicas.drEmpresa = Nothing
        End Sub

        Private Shared Function Periodo(ByVal responder As Action(Of Form)) As FormDat002
            Dim oForm As New FormDat002
            Tela.Durante(Function() oForm.ShowDialog(), responder)
            Return oForm
        End Function

        <Fact>
        Public Sub PeriodoDigitadoVoltaComoAnoMesDia()
            Dim oForm = Periodo(Sub(f)
                                    Tela.Controle(Of MaskedTextBox)(f, "InicioMaskedTextBox").Text = "01/03/2024"
                                    Dim oFinal = Tela.Controle(Of MaskedTextBox)(f, "FinalMaskedTextBox")
                                    oFinal.Text = "15/03/2024"
                                    Tela.Tecla(oFinal, Keys.Enter)
                                End Sub)
            Assert.False(oForm._bF9)
            Assert.Equal("20240301", oForm.sDtInicio)
            Assert.Equal("20240315", oForm.sDtFinal)
        End Sub

        <Fact>
        Public Sub PeriodoAbreNoDiaDoFaturamentoEF9Cancela()
            Dim sAberto As String = Nothing
            Dim oForm = Periodo(Sub(f)
                                    sAberto = Tela.Controle(Of MaskedTextBox)(f, "FinalMaskedTextBox").Text
                                    Tela.Tecla(f, Keys.F9)
                                End Sub)
            Assert.Equal("15/03/2024", sAberto)
            Assert.True(oForm._bF9)
            Assert.Equal(String.Empty, oForm.sDtInicio)
        End Sub

        <Fact>
        Public Sub PeriodoAcimaDoLimiteNaoFecha()
            Dim sAviso As String = Nothing
            Dim oForm As New FormDat002 With {._iMaxDia = 10}
            Tela.Durante(Function() oForm.ShowDialog(),
                         Sub(f)
                             If f Is oForm AndAlso sAviso Is Nothing Then
                                 Tela.Controle(Of MaskedTextBox)(f, "InicioMaskedTextBox").Text = "01/03/2024"
                                 Dim oFinal = Tela.Controle(Of MaskedTextBox)(f, "FinalMaskedTextBox")
                                 oFinal.Text = "15/03/2024"
                                 sAviso = ""
                                 Tela.Tecla(oFinal, Keys.Enter)
                                 Tela.Tecla(f, Keys.F9)
                             ElseIf f IsNot oForm Then
                                 sAviso = f.Text
                                 f.Close()
                             End If
                         End Sub)
            Assert.Equal("Atenção", sAviso)
            Assert.Equal(String.Empty, oForm.sDtFinal)
        End Sub

        ''' <summary>
        ''' The start date erased through the display and left with Tab: refused once, the billing date put back and the
        ''' focus back in the box, where the date typed then is kept.
        ''' </summary>
        <Fact>
        Public Sub PeriodoInicioApagadoRecusadoECorrigidoNaCaixa()
            ' Each message box counted once: the step runs on every tick while a box is still on the screen.
            Dim oAvisos As New HashSet(Of Form)
            Dim iPasso As Integer = 0
            Dim iEspera As Integer = 0
            Dim sVolta As String = Nothing
            Dim oForm As New FormDat002
            Tela.Durante(Function() oForm.ShowDialog(),
                         Sub(f)
                             If f.GetType().Name = "MessageBoxForm" Then
                                 oAvisos.Add(f)
                                 Tela.Botao(f, DialogResult.OK).PerformClick()
                             ElseIf f IsNot oForm Then
                                 ' Another test's window still on the screen is no message of this one.
                             ElseIf iPasso = 0 AndAlso P074.Roteiro.Mostrada(f) Then
                                 iPasso = 1
                                 Teclado.Tecla(f, "Home", "shift+End", "BackSpace")
                                 Teclado.Envia(f, "Tab")
                             ElseIf iPasso = 1 AndAlso oAvisos.Count = 1 AndAlso (Tela.Controle(Of MaskedTextBox)(f, "InicioMaskedTextBox").Focused OrElse Threading.Interlocked.Increment(iEspera) > 30) Then
                                 ' The handler gives the focus back once the box is gone, from the message loop: the date is typed after that
                                 ' (or after 3 s without it, so that a focus not given back fails below), not into the box Tab had reached.
                                 iPasso = 2
                                 Dim oInicio = Tela.Controle(Of MaskedTextBox)(f, "InicioMaskedTextBox")
                                 sVolta = f.ActiveControl.Name & " " & oInicio.Text
                                 ' The keyboard handed back to the window's active control, as a window manager does once the message is gone; the date typed over.
                                 f.ActiveControl.Focus()
                                 Teclado.Tecla(f, "Home", "shift+End")
                                 Teclado.Digita(f, "01032024")
                                 Teclado.Tecla(f, "Return", "Return")
                             End If
                         End Sub)
            Assert.Equal("InicioMaskedTextBox 15/03/2024", sVolta)
            Assert.Equal("Data Inválida !", String.Join(" | ", oAvisos.Select(Function(a) a.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Where(Function(q) q.FieldType Is GetType(String)).Select(Function(q) CStr(q.GetValue(a))).FirstOrDefault(Function(t) t IsNot Nothing AndAlso t.Contains("!")))))
            Assert.Equal("20240301", oForm.sDtInicio)
            Assert.Equal("20240315", oForm.sDtFinal)
        End Sub

        ''' <summary>The lots of a received product, 11 and then 1: F12 hands back both, each with its own quantity.</summary>
        <Fact>
        Public Sub LotesDeNumeroParecidoVoltamCadaUmComSuaQuantidade()
            Dim oForm As New FormPrVcto With {.dQtd = 8, .sCodProd = "L60"}
            oForm.Qtd1TextBox.Text = "5" : oForm.Lote1TextBox.Text = "11" : oForm.Venc1MaskedTextBox.Text = "31/12/2030"
            oForm.Qtd2TextBox.Text = "3" : oForm.Lote2TextBox.Text = "1" : oForm.Venc2MaskedTextBox.Text = "31/12/2030"
            Dim bF12 As Boolean = False
            Tela.Durante(Function() oForm.ShowDialog(),
                         Sub(f)
                             If f Is oForm AndAlso Not bF12 Then
                                 bF12 = True
                                 Tela.Tecla(f, Keys.F12)
                             End If
                         End Sub)
            Assert.False(oForm._bF9)
            Assert.Equal({"11 5", "1 3"}, oForm.dtLote.Rows.Cast(Of DataRow).Select(Function(r) r("LOTE") & " " & r("QTD")))
        End Sub

        <Fact>
        Public Sub ListaDevolveALinhaEscolhidaComEnter()
            Dim dt As New DataTable
            dt.Columns.Add("COD_LOJA")
            dt.Columns.Add("DSC_LOJA")
            dt.Rows.Add("0001", "CENTRO")
            dt.Rows.Add("0002", "BAIRRO")
            Dim oBrowse As New FormbrowsePrd
            Dim drEscolha = Tela.Durante(Function() oBrowse.BrowseTable(dt, "Lojas", "L"),
                                         Sub(f)
                                             Dim oGrade = Tela.Controle(Of DataGridView)(f, "DataGrid")
                                             oGrade.CurrentCell = oGrade.Rows(1).Cells("DSC_LOJA")
                                             Tela.Tecla(oGrade, Keys.Enter)
                                         End Sub)
            Assert.Same(dt.Rows(1), drEscolha)
            Assert.False(oBrowse._bEsc)
        End Sub

        ''' <summary>Two notes under one number, as the note lookups of 008 and 048 list them: the first one, picked with Enter, comes back.</summary>
        <Fact>
        Public Sub NotaFiscalEscolhidaEntreDuasComEnter()
            Dim dt As New DataTable
            For Each sColuna As String In {"NRO_NOTA", "DSC_FANTASIA", "VLR_NOTA", "TIPO", "NRO_SERIE", "NRO_CNPJ"}
                dt.Columns.Add(sColuna)
            Next
            dt.Columns.Add("DTA_HRA_NOTA", GetType(Date))
            dt.Rows.Add("123", "ALFA", "10,00", "E", "1", "11222333000181", New Date(2024, 3, 1, 10, 30, 0))
            dt.Rows.Add("123", "BETA", "20,00", "E", "1", "44555666000172", New Date(2024, 3, 2, 11, 0, 0))
            Dim drEscolha = Tela.Durante(Function() New FormbrowsePrd().BrowseTable(dt, "Nota Fiscal", "N"),
                                         Sub(f) Tela.Tecla(Tela.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter))
            Assert.Same(dt.Rows(0), drEscolha)
        End Sub

        <Fact>
        Public Sub ListaComEscNaoDevolveNada()
            Dim dt As New DataTable
            dt.Columns.Add("COD_LOJA")
            dt.Columns.Add("DSC_LOJA")
            dt.Rows.Add("0001", "CENTRO")
            Dim oBrowse As New FormbrowsePrd
            Assert.Null(Tela.Durante(Function() oBrowse.BrowseTable(dt, "Lojas", "L"),
                                     Sub(f) Tela.Tecla(Tela.Controle(Of DataGridView)(f, "DataGrid"), Keys.Escape)))
            Assert.True(oBrowse._bEsc)
        End Sub

        ''' <summary>
        ''' The suppliers' picker (040's Alt+F): ALFA's box clicked through the display, F6 clearing every box, then
        ''' BETA's box clicked; each box keeps the mark the screen gave it, and F12 hands on BETA alone.
        ''' </summary>
        <Fact>
        Public Sub FornecedoresMarcadosPeloCliqueEF6()
            Dim oForm As New FormFornecedor
            oForm._dtFor.Columns.Add("COD_FORNECEDOR")
            oForm._dtFor.Columns.Add("DSC_FANTASIA")
            oForm._dtFor.Rows.Add("11", "ALFA")
            oForm._dtFor.Rows.Add("12", "BETA")
            Dim lPassos As New List(Of Object())
            Tela.Durante(Function() oForm.ShowDialog(),
                         Sub(f)
                             Dim oGrade = Tela.Controle(Of DataGridView)(f, "FornecedorDataGridView")
                             Dim Anota = Sub() lPassos.Add({oGrade.Rows(0).Cells("check").Value, oGrade.Rows(1).Cells("check").Value})
                             Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(oGrade.Columns("check").Index, 0, False))
                             Anota()
                             Tela.Tecla(f, Keys.F6)
                             Anota()
                             Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(oGrade.Columns("check").Index, 1, False))
                             Anota()
                             Tela.Tecla(f, Keys.F12)
                         End Sub)
            Assert.Equal({New Object() {True, False}, New Object() {False, False}, New Object() {False, True}}, lPassos)
            Assert.False(oForm._bF9)
            Assert.Equal({"12"}, oForm._sCodFor)
        End Sub

    End Class

End Namespace
