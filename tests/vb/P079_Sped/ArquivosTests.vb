Imports Sped
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P079

    ''' <summary>
    ''' The fiscal files' generators on cases beside the period's plain run: an inventory without
    ''' stock, and the SINTEGRA record types chosen on a grid the user sorted.
    ''' </summary>
    Public Class ArquivosTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' EFD-ICMS/IPI with an inventory chosen while the store has no active product: no H005 is
        ''' written and none is counted (H990, 9900 and 9999 match the file); the March note's C170
        ''' leaves the per-unit PIS and COFINS rates empty after the rates in percent.
        ''' </summary>
        <Fact>
        Public Sub IcmsIpiComInventarioSemEstoque()
            Using oLoja As New Escrituracao(oBanco)
                oLoja.Programa.Executar("UPDATE TB_PRODUTO_ESTOQUE SET STATUS_PRODUTO = 'I' WHERE COD_LOJA = @LOJA", "@LOJA", oLoja.Loja)
                Roteiro.Durante(Function() Executa(Sub() Call New EFD_ICMS_IPI().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                Roteiro.Aviso("Geração de SPED ICMS/IPI:", "Gerar"),
                                Roteiro.Aviso("Geração de Inventário:", "Compra"),
                                Roteiro.Aviso("Motivo do Inventário:", "02"),
                                Roteiro.Aviso("Arquivo Sped Gerado com Sucesso"))
                Dim aLinhas As String() = oLoja.Linhas("SPED", "SPED.txt")
                Assert.Empty(Escrituracao.Registros(aLinhas, "H005"))
                Escrituracao.ConfereTotais(aLinhas)
                Dim rC170 = Escrituracao.Registros(aLinhas, "C170").Single
                Assert.Equal({"0,00", "", "", "0,00"}, rC170.Skip(27).Take(4))
                Assert.Equal({"0,00", "", "", "0,00"}, rC170.Skip(33).Take(4))
            End Using
        End Sub

        ''' <summary>
        ''' SINTEGRA: on the record types' grid the user sorts by description (a click on its header,
        ''' which clears the marks) and clicks the mark of the inventory (74): the file holds type 74
        ''' and none of the notes' types.
        ''' </summary>
        <Fact>
        Public Sub SintegraComTiposEscolhidosNaGradeOrdenada()
            Using oLoja As New Escrituracao(oBanco)
                Roteiro.Durante(Function() Executa(Sub() Call New Sintegra().Main(Nothing, String.Empty, False)),
                                Escrituracao.Marco(),
                                New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormFiltro AndAlso Roteiro.Mostrada(f),
                                                        .Faz = Sub(f)
                                                                   Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "DataGrid")
                                                                   Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(0, -1, False))
                                                                   Assert.NotEqual("50", oGrade.Rows(0).Cells("REGISTRO").Value)
                                                                   Dim oLinha As DataGridViewRow = oGrade.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("REGISTRO").Value) = "74")
                                                                   Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(2, oLinha.Index, False))
                                                                   Teclado.Tecla(f, "F12")
                                                               End Sub},
                                Roteiro.Aviso("Arquivo Sintegra Gerado com Sucesso"))
                Dim aTipos = oLoja.Linhas("SINTEGRA", "Sintegra.txt").Where(Function(s) s <> ChrW(26)).Select(Function(s) s.Substring(0, 2)).ToArray
                Assert.Contains("74", aTipos)
                Assert.DoesNotContain("50", aTipos)
                Assert.DoesNotContain("54", aTipos)
            End Using
        End Sub

        ''' <summary>The menu's call (a Sub) as the function Roteiro.Durante runs.</summary>
        Private Shared Function Executa(ByVal chamada As Action) As Boolean
            chamada()
            Return True
        End Function

    End Class

End Namespace
