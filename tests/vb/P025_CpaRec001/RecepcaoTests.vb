Imports Almevik
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P025

    ''' <summary>
    ''' The receiving screen as 060's formCompras opens it (New CpaRec001.FormRecPen, ShowDialog): the
    ''' supplier, its order, then the note received.
    ''' </summary>
    Public Class RecepcaoTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Store 251, a pharmacy (COD_RAMO F), as the screen reads it from drEmpresa.</summary>
        Private Sub Abrir(ParamArray aPassos() As Roteiro.Passo)
            Dim bMultiloja As Boolean = ProPublicas.bMultiloja
            Dim sUser As String = ProPublicas.sUser
            Dim sCodLoja As String = ProPublicas.sCodLoja
            Dim drEmpresa As DataRow = Auxiliares.Publicas.drEmpresa
            ProPublicas.bMultiloja = False
            ProPublicas.sUser = "00025"
            Try
                Using oProg As New Programa(oBanco, "251")
                    oProg.Executar("DELETE FROM TB_EMPRESAS WHERE COD_LOJA = '251' " &
                                   "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, COD_RAMO, UF, DTA_FATURAMENTO) VALUES ('251', 'CENTRO', 'M', 'F', 'SP', '20240320')")
                    Auxiliares.Publicas.drEmpresa = oProg.Executar("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '251'").Rows(0)
                    ' The steps wait for the screen's first showing: Mono shows it before its Load ends, and a key
                    ' pressed then would meet the fields that Load is still clearing.
                    Dim oTela As New CpaRec001.FormRecPen()
                    Dim bMostrada As Boolean = False
                    AddHandler oTela.Shown, Sub() bMostrada = True
                    Roteiro.Durante(Function() oTela.ShowDialog(), {New Roteiro.Passo With {.Quando = Function(f) bMostrada, .Faz = Sub(f)
                                                                                                                                  End Sub}}.Concat(aPassos).ToArray())
                End Using
            Finally
                ProPublicas.bMultiloja = bMultiloja
                ProPublicas.sUser = sUser
                ProPublicas.sCodLoja = sCodLoja
                Auxiliares.Publicas.drEmpresa = drEmpresa
            End Try
        End Sub

        Private Shared Function Campo(ByVal oForm As Form, ByVal sNome As String) As Control
            Return Roteiro.Controle(Of Control)(oForm, sNome)
        End Function

        ''' <summary>
        ''' The supplier is checked: an empty one asks before the long search (No keeps the field), and
        ''' the order can't be asked for without one ("Selecione um Fornecedor !"); F9 then leaves (Mono's
        ''' Close validates every box, so the empty CNPJ's question comes, and Yes lets the screen go).
        ''' </summary>
        <Fact>
        Public Sub SemFornecedorNaoHaPedido()
            Abrir(Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(Campo(f, "FabricanteTextBox"), Keys.Enter)),
                  Roteiro.Aviso("Sua Pesquisa Pode Demorar", "No"),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(Campo(f, "InscricaoTextBox"), Keys.Enter)),
                  Roteiro.Aviso("Selecione um Fornecedor !"),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Roteiro.Aviso("Cnpj/Cpf Inválido", "Yes"))
        End Sub

    End Class

End Namespace
