Imports Almevik
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P053

    ''' <summary>
    ''' The product register as FormProduto's Cadastro opens it (New FormPro001.FormPro001, ShowDialog),
    ''' on a store of its own in the stand-in's LOJA database whose company row the program reads as
    ''' at its start.
    ''' </summary>
    Public Class ProdutoTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn
        Private ReadOnly sLoja As String = "P" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Opens the register with the menu's flags, plays aPassos and hands the program to verificar.</summary>
        Private Sub Abrir(ByVal aPassos() As Roteiro.Passo, Optional ByVal verificar As Action(Of Programa) = Nothing)
            Using oPrograma As New Programa(oBanco, sLoja)
                ProPublicas.bMultiloja = False
                ProPublicas.sUser = "00001"
                oPrograma.Executar("INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, DSC_FANTASIA, UF, NRO_CNPJ, COD_REGIME, FLG_FISCAL, FLG_CODIGO_PRODUTO, " &
                                   "DTA_FATURAMENTO, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, COD_RAMO) " &
                                   "VALUES (@LOJA, 'LOJA TESTE', 'LOJA TESTE', 'SP', '11222333000181', '3', 'N', 'N', GETDATE(), 2, 2, 'F')", "@LOJA", sLoja)
                Auxiliares.Publicas.drEmpresa = oPrograma.Executar(StringConexao.Empresas(sLoja)).Rows(0)
                Dim oForm As New FormPro001.FormPro001
                oForm._bAdmin = True
                oForm._bTotal = False
                oForm._bAtivacao = True
                Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                If verificar IsNot Nothing Then verificar(oPrograma)
            End Using
        End Sub

        ''' <summary>The register opens on the product selection; leaving it closes the register.</summary>
        <Fact>
        Public Sub AbreNaSelecaoESaiSemEscolher()
            Abrir({Roteiro.Na(Of Sel001.FrmSel001)(Sub(f) Roteiro.Tecla(f, Keys.F9)), Roteiro.Aviso("Permitir Desconto na Venda ?", "No")})
        End Sub

    End Class

End Namespace
