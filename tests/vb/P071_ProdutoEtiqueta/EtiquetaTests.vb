Imports Conexao
Imports Tests.P043
Imports Tests.P021Banco
Imports Xunit

Namespace P071

    ''' <summary>
    ''' The label screen as the purchase and price screens open it (FormEtq001 with the products they hand over),
    ''' on a store of the SQL Server stand-in.
    ''' </summary>
    Public Class EtiquetaTests
        Implements IClassFixture(Of StandIn), IDisposable

        Private ReadOnly oCn As Object

        Public Sub New(ByVal oBanco As StandIn)
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            GenericCommand.GenericConnection = oCn
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oCn.Dispose()
        End Sub

        ''' <summary>F6 on a marked row asks before it zeroes every quantity; No leaves the grid as the user left it.</summary>
        <Fact>
        Public Sub TodosRecusadoNaoMudaAGrade()
            Using oForm As New Produto_Etiqueta.FormEtq001 With {._bExterno = True}
                Almevik.ProPublicas.TableEtiqueta(oForm._dtProdEtq)
                oForm._dtProdEtq.Rows.Add("P71A", "DIPIRONA", "", "2,50", "CENTRO", "", "2")
                oForm._dtProdEtq.Rows.Add("P71B", "PARACETAMOL", "", "3,10", "CENTRO", "", "3")
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of Produto_Etiqueta.FormEtq001)(Sub(f)
                                                                              Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "ProdutoDataGridView")
                                                                              ' The user took the second product off the print.
                                                                              dg.Rows(1).Cells("SEL").Value = False
                                                                              dg.CurrentCell = dg.Rows(0).Cells("QTD")
                                                                              Passos.Clica(f, "F6Button")
                                                                          End Sub),
                                Passos.Responde("As Quantidades serão Zeradas !" & vbNewLine & "Continuar mesmo Assim ?", "No"),
                                Passos.Em(Of Produto_Etiqueta.FormEtq001)(Sub(f)
                                                                              Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "ProdutoDataGridView")
                                                                              Assert.Equal({True, False}, dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CBool(r.Cells("SEL").Value)))
                                                                              Assert.Equal({"2", "3"}, dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("QTD").Value.ToString))
                                                                              f.DialogResult = DialogResult.Cancel
                                                                          End Sub))
            End Using
        End Sub

    End Class

End Namespace
