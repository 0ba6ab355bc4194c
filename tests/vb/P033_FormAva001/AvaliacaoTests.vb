Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Almevik
Imports Microsoft.Reporting.WinForms
Imports Xunit

Namespace P033

    ''' <summary>
    ''' The inventory valuation as the stock menu opens it (060 FormEstoque bt_avaliacao_Click): the
    ''' period asked in FormDat002, the posted counts of the period read, and the computed table
    ''' handed to the report.
    ''' </summary>
    Public Class AvaliacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            oLoja.Executa("DELETE FROM TB_INVENTARIO_PRODUTO WHERE NRO_INVENTARIO LIKE '33%' " &
                          "DELETE FROM TB_INVENTARIO WHERE NRO_INVENTARIO LIKE '33%' " &
                          "DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO LIKE '33%' " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO LIKE '33%' " &
                          "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0002') " &
                          "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0002', 'BAIRRO', 'F', 'SP') " &
                          "INSERT INTO TB_INVENTARIO (NRO_INVENTARIO, COD_LOJA, STATUS_INVENTARIO, DTA_MOVIMENTACAO) VALUES ('331', '0001', 'F', '20240415') " &
                          "INSERT INTO TB_INVENTARIO (NRO_INVENTARIO, COD_LOJA, STATUS_INVENTARIO, DTA_MOVIMENTACAO) VALUES ('332', '0001', 'F', '20240320') " &
                          "INSERT INTO TB_INVENTARIO (NRO_INVENTARIO, COD_LOJA, STATUS_INVENTARIO, DTA_MOVIMENTACAO) VALUES ('333', '0002', 'F', '20240415')")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>A counted product of an inventory, with its prices in the store.</summary>
        Private Sub Contado(ByVal sInventario As String, ByVal sLoja As String, ByVal sProduto As String, ByVal dEstoque As Decimal, ByVal dInformado As Decimal, ByVal sStatus As String, ByVal dVenda As Decimal, ByVal dCompra As Decimal, ByVal dEmbalagem As Decimal)
            oLoja.Executa("INSERT INTO TB_INVENTARIO_PRODUTO (NRO_INVENTARIO, COD_LOJA, COD_PRODUTO, DSC_PRODUTO, QTD_ESTOQUE, QTD_INFORMADO, STATUS_INVENTARIO_PRODUTO, COD_USUARIO) " &
                          "VALUES (@INV, @LOJA, @PROD, @DSC, @EST, @INF, @STS, 'ADMIN') " &
                          "IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD AND COD_LOJA = @LOJA) " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, VALOR_COMPRA, QTA_EMBALAGEM) VALUES (@PROD, @LOJA, @VDA, @CPA, @EMB)",
                          "@INV", sInventario, "@LOJA", sLoja, "@PROD", sProduto, "@DSC", "PRODUTO " & sProduto, "@EST", dEstoque, "@INF", dInformado,
                          "@STS", sStatus, "@VDA", dVenda, "@CPA", dCompra, "@EMB", dEmbalagem)
        End Sub

        ''' <summary>A stock movement of the product in the store.</summary>
        Private Sub Movimento(ByVal sLoja As String, ByVal sProduto As String, ByVal sNumero As String, ByVal sFlgMov As String, ByVal sOperacao As String, ByVal dData As Date, ByVal dQtd As Decimal, Optional ByVal sStatus As String = Nothing)
            oLoja.Executa("INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, FLG_OPERACAO, STS_ITEM_MOVIMENTACAO) " &
                          "VALUES (@LOJA, @PROD, @NRO, @MOV, @DATA, 1, @QTD, @OPE, @STS)",
                          "@LOJA", sLoja, "@PROD", sProduto, "@NRO", sNumero, "@MOV", sFlgMov, "@DATA", dData, "@QTD", dQtd, "@OPE", sOperacao,
                          "@STS", If(sStatus, CObj(DBNull.Value)))
        End Sub

        ''' <summary>
        ''' Opens the valuation as the stock menu does and answers the period dialog with April 2024;
        ''' noutro plays the user on any other window. Gives the table handed to the report, or
        ''' Nothing when the report got none, and the report's text.
        ''' </summary>
        Private Function Avaliar(Optional ByVal noutro As Action(Of Form) = Nothing) As Tuple(Of DataTable, String, FormAva001.FormAva001)
            Dim dt As DataTable = Nothing
            Dim sTexto As String = Nothing
            Dim oForm As New FormAva001.FormAva001
            P003.Tela.Durante(Function() oForm.ShowDialog(),
                              Sub(f)
                                  If P003.Tela.Carregando(f) Then Return
                                  If TypeOf f Is FormDat002 Then
                                      Dim oData As FormDat002 = CType(f, FormDat002)
                                      oData.InicioMaskedTextBox.Text = "01/04/2024"
                                      oData.FinalMaskedTextBox.Text = "30/04/2024"
                                      P003.Tela.Tecla(oData.FinalMaskedTextBox, Keys.Enter)
                                  ElseIf f Is oForm Then
                                      Dim oViewer = P003.Tela.Controle(Of ReportViewer)(f, "rpvAval001")
                                      If oViewer.LocalReport.DataSources.Count > 0 Then dt = CType(oViewer.LocalReport.DataSources(0).Value, DataTable)
                                      sTexto = oViewer.Controls(0).Text
                                      f.Close()
                                  ElseIf noutro IsNot Nothing Then
                                      noutro(f)
                                  End If
                              End Sub)
            Return Tuple.Create(dt, sTexto, oForm)
        End Function

        Private Shared Function Linha(ByVal dt As DataTable, ByVal sProduto As String) As DataRow
            Return dt.Select("COD_PRODUTO = '" & sProduto & "'").Single
        End Function

        <Fact>
        Public Sub AvaliacaoDoPeriodoCalculaDiferencasEValores()
            ' Counted 12 against 10 in stock; sold at 4,00; bought at 30,00 for a box of 10.
            Contado("331", "0001", "3301", 10, 12, "F", 4D, 30D, 10D)
            Movimento("0001", "3301", "E1", "C", "E", New Date(2024, 4, 10), 5)
            Movimento("0001", "3301", "V1", "V", "S", New Date(2024, 4, 12), 3)

            Dim oResultado = Avaliar()

            Dim dt As DataTable = oResultado.Item1
            Assert.NotNull(dt)
            Assert.Equal(1, dt.Rows.Count)
            With dt.Rows(0)
                Assert.Equal("CENTRO", .Item("DSC_LOJA").ToString)
                Assert.Equal(5D, CDec(.Item("QTD_ENTRADA")))
                Assert.Equal(0D, CDec(.Item("QTD_SAIDA")))
                Assert.Equal(3D, CDec(.Item("QTD_VDA")))
                Assert.Equal(3D, CDec(.Item("VALOR_COMPRA1")))
                Assert.Equal("20", .Item("DIF").ToString)
                Assert.Equal("2", .Item("DIF_QTD").ToString)
                Assert.Equal("8,00", .Item("VALOR").ToString)
                Assert.Equal("6,00", .Item("VALORC").ToString)
                Assert.Equal("40,00", .Item("VLR_EST").ToString)
                Assert.Equal("30,00", .Item("VLR_ESTC").ToString)
                Assert.Equal("48,00", .Item("VLR_INF").ToString)
                Assert.Equal("36,00", .Item("VLR_INFC").ToString)
                Assert.Equal("12,00", .Item("VLR_QTD_VDA").ToString)
                Assert.Equal(-300D, CDec(.Item("QTD_VDA_PER")))
                Assert.Equal(8D, CDec(.Item("VLR_INV")))
                Assert.Equal(6D, CDec(.Item("VLR_INVC")))
            End With
            ' The embedded definition takes the rows under its data set's name.
            Assert.Contains("PRODUTO 3301", oResultado.Item2)
            Assert.Contains("sValor", oResultado.Item2)
        End Sub

        <Fact>
        Public Sub SoContagensLancadasDoPeriodoEDaLojaEMovimentosQueNaoSaoDoInventario()
            Contado("331", "0001", "3301", 10, 10, "F", 1D, 1D, 0D)
            ' A count not yet posted, a count of March and one of the other store are left out.
            Contado("331", "0001", "3302", 10, 10, "P", 1D, 1D, 0D)
            Contado("332", "0001", "3303", 10, 10, "F", 1D, 1D, 0D)
            Contado("333", "0002", "3304", 10, 10, "F", 1D, 1D, 0D)
            Movimento("0001", "3301", "E1", "C", "E", New Date(2024, 4, 10), 5)
            ' The count's own adjustment, a movement of May, one of the other store and a cancelled
            ' and a returned sale are not counted.
            Movimento("0001", "3301", "I1", "I", "E", New Date(2024, 4, 15), 7)
            Movimento("0001", "3301", "E2", "C", "E", New Date(2024, 5, 2), 11)
            Movimento("0002", "3301", "E3", "C", "E", New Date(2024, 4, 10), 13)
            Movimento("0001", "3301", "S1", "T", "S", New Date(2024, 4, 11), 2)
            Movimento("0001", "3301", "V1", "V", "S", New Date(2024, 4, 12), 1)
            Movimento("0001", "3301", "V2", "V", "S", New Date(2024, 4, 12), 17, "C")
            Movimento("0001", "3301", "V3", "V", "S", New Date(2024, 4, 12), 19, "D")
            ' The whole last day counts.
            Movimento("0001", "3301", "V4", "V", "S", New Date(2024, 4, 30, 22, 0, 0), 4)

            Dim dt As DataTable = Avaliar().Item1

            Assert.Equal({"3301"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("COD_PRODUTO").ToString))
            With dt.Rows(0)
                Assert.Equal(5D, CDec(.Item("QTD_ENTRADA")))
                Assert.Equal(2D, CDec(.Item("QTD_SAIDA")))
                Assert.Equal(5D, CDec(.Item("QTD_VDA")))
                ' No box size: the purchase price is the unit price.
                Assert.Equal(1D, CDec(.Item("VALOR_COMPRA1")))
            End With
        End Sub

        <Fact>
        Public Sub DiferencaSobreEstoqueZeroELimitadaA999()
            Contado("331", "0001", "3301", 0, 5, "F", 1D, 1D, 1D)
            Contado("331", "0001", "3302", 2, 30, "F", 1D, 1D, 1D)
            Contado("331", "0001", "3303", 30, 0, "F", 1D, 1D, 1D)

            Dim dt As DataTable = Avaliar().Item1

            ' With no stock the difference itself is the percentage; beyond ±999 it is held there.
            Assert.Equal("500", Linha(dt, "3301")("DIF").ToString)
            Assert.Equal("999", Linha(dt, "3302")("DIF").ToString)
            Assert.Equal("-100", Linha(dt, "3303")("DIF").ToString)
            ' No sales: no share of them.
            Assert.Equal(0D, CDec(Linha(dt, "3301")("QTD_VDA_PER")))
        End Sub

        <Fact>
        Public Sub MultilojaAvaliaALojaEscolhida()
            Contado("331", "0001", "3301", 10, 10, "F", 1D, 1D, 1D)
            Contado("333", "0002", "3304", 10, 9, "F", 1D, 1D, 1D)
            ' The contract's multi-store setting, read again when the screen connects.
            Auxiliares.Publicas.objINI.VarIni("Contrato", "Multiloja", "S", IO.Path.Combine(oLoja.Pasta, "Dados.cfg"), "W")

            Dim dt As DataTable = Avaliar(Sub(f)
                                              If TypeOf f Is FormLoja Then
                                                  For Each oLinha As DataGridViewRow In CType(f, FormLoja).LojasDataGridView.Rows
                                                      oLinha.Cells("check").Value = oLinha.Cells("cod_loja").Value.ToString.Trim = "0002"
                                                  Next
                                                  f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.F12)))
                                              End If
                                          End Sub).Item1

            Assert.Equal({"3304"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("COD_PRODUTO").ToString))
            Assert.Equal("BAIRRO", dt.Rows(0)("DSC_LOJA").ToString)
        End Sub

        <Fact>
        Public Sub SemContagensNoPeriodoAvisaEFecha()
            Contado("332", "0001", "3303", 10, 10, "F", 1D, 1D, 0D)
            Dim lAvisos As New List(Of String)

            Dim oResultado = Avaliar(Sub(f)
                                         lAvisos.Add(f.Text)
                                         f.DialogResult = DialogResult.OK
                                     End Sub)

            Assert.Equal({"Atenção"}, lAvisos)
            Assert.Null(oResultado.Item1)
            Assert.False(oResultado.Item3.Visible)
        End Sub

    End Class

End Namespace
