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

        Private Const Produto As String = "2500001"
        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Store 251 holds 2 units of the product; supplier 2501 has order 1 for 10 of them.</summary>
        Private Sub Abrir(ParamArray aPassos() As Roteiro.Passo)
            Dim bMultiloja As Boolean = ProPublicas.bMultiloja
            Dim sUser As String = ProPublicas.sUser
            Dim drEmpresa As DataRow = Auxiliares.Publicas.drEmpresa
            ProPublicas.bMultiloja = False
            ProPublicas.sUser = "00025"
            Try
                Using oProg As New Programa(oBanco, "251")
                    oProg.Executar("DELETE FROM TB_PEDIDO_PRODUTO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PEDIDO WHERE COD_LOJA = '251' " &
                                   "DELETE FROM TB_EMPRESAS WHERE COD_LOJA = '251' " &
                                   "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, COD_RAMO, UF, DTA_FATURAMENTO) VALUES ('251', 'CENTRO', 'M', 'F', 'SP', '20240320') " &
                                   "DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '2501' " &
                                   "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, STATUS_FABRICANTE, COD_TIPO_FABRICANTE, CNPJCPF, INSCRICAO_ESTADUAL, UF) " &
                                   "VALUES ('2501', 'FORNECEDOR REC', 'FORNECEDOR REC LTDA', 'A', 'F', '11222333000181', '111222333444', 'SP') " &
                                   "DELETE FROM TB_PRODUTO_FORNECEDOR WHERE COD_PRODUTO = @PROD INSERT INTO TB_PRODUTO_FORNECEDOR (COD_PRODUTO, COD_FABRICANTE, COD_LOJA, STATUS_PROFAB) VALUES (@PROD, '2501', '251', 'A') " &
                                   "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD " &
                                   "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_FABRICANTE) VALUES (@PROD, 'RECEBE PRODUTO', 'UN', '2501') " &
                                   "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_EMBALAGEM, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) " &
                                   "VALUES ('251', @PROD, 2, 1, 5, 5, 9, 'A') " &
                                   "INSERT INTO TB_PEDIDO (COD_LOJA, COD_RELACIONA, NRO_PEDIDO, STATUS_PEDIDO, FLAG_RELACIONA, DTA_EMISSAO) VALUES ('251', '2501', '1', 'G', 'F', '20240318') " &
                                   "INSERT INTO TB_PEDIDO_PRODUTO (IDE_PEDIDO, COD_LOJA, NRO_PEDIDO, COD_PRODUTO, DSC_PRODUTO, QTA_PEDIDA, QTA_PENDENTE, QTA_EMBALAGEM, VLR_VENDA, NRO_CFOP) " &
                                   "SELECT IDE_PEDIDO, '251', '1', @PROD, 'RECEBE PRODUTO', 10, 10, 1, 9, '1102' FROM TB_PEDIDO WHERE COD_LOJA = '251'",
                                   "@PROD", Produto)
                    Auxiliares.Publicas.drEmpresa = oProg.Executar("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '251'").Rows(0)
                    Roteiro.Durante(Function() New CpaRec001.FormRecPen().ShowDialog(), aPassos)
                End Using
            Finally
                ProPublicas.bMultiloja = bMultiloja
                ProPublicas.sUser = sUser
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
