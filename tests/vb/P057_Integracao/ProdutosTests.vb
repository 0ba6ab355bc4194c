Imports System.Windows.Forms
Imports Integracao
Imports Xunit

Namespace P057

    Partial Public Class LocAppTests

        ''' <summary>
        ''' Conciliadora's products screen as the settings screen's "Produtos" link opens it: a product picked through the
        ''' display in the grid's list is shown by its name and kept by its code, which F12 saves as the card's link.
        ''' </summary>
        <Fact>
        Public Sub ProdutoEscolhidoGravaSeuCodigo()
            Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'INTEGRACOESOUTRAS_PRODUTOS_CONCILIADORA'")
            Dim dtADM As New DataTable
            dtADM.Columns.AddRange({New DataColumn("COD_BANCO"), New DataColumn("DSC_BANCO"), New DataColumn("DSC_MODALIDADE")})
            dtADM.Rows.Add("3", "VISA", "CREDITO")
            Dim oForm As New FormProdutos With {
                .oClassIntegracoes = New ClassIntegracoes(Nothing, Auxiliares.Auxiliar.TipoConexao.Local), .dtADM = dtADM,
                .oEnumIntegracao = ClassIntegracoes.enumIntegracao.Conciliadora,
                .oProdutos = New API.ClassRetornoProdutos With {.value = New List(Of API.Value) From {
                    New API.Value With {.Codigo = 11, .Nome = "MASTERCARD CREDITO", .Modalidade = "CREDITO"},
                    New API.Value With {.Codigo = 12, .Nome = "VISA CREDITO", .Modalidade = "CREDITO"}}}}
            Dim oGrade As DataGridView = P074.Roteiro.Controle(Of DataGridView)(oForm, "dgvGrupos")
            Dim sMostrado As String = Nothing
            P074.Roteiro.Durante(Function() oForm.ShowDialog(),
                New P074.Roteiro.Passo With {
                    .Quando = Function(f) f Is oForm AndAlso P074.Roteiro.Mostrada(f),
                    .Faz = Sub(f)
                               ' A click on the current product cell opens its list; the second item is clicked, then the card's name.
                               Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(3, 0, False))
                               ' F12 and F9 close the screen, which refuses any other close, also when the pick went wrong.
                               Dim oLista As ComboBox = TryCast(oGrade.EditingControl, ComboBox)
                               If oLista IsNot Nothing Then Teclado.Clica(oLista, New Drawing.Rectangle(0, oLista.Height + oLista.ItemHeight, oLista.Width, oLista.ItemHeight))
                               Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(1, 0, False))
                               sMostrado = CStr(oGrade.Rows(0).Cells(3).FormattedValue)
                               Teclado.Tecla(f, "F12")
                               Teclado.Tecla(f, "F9")
                           End Sub})
            Assert.Equal("VISA CREDITO", sMostrado)
            Assert.Equal("12", Ler("SELECT DSC_VALOR FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'INTEGRACOESOUTRAS_PRODUTOS_CONCILIADORA' AND DSC_CHAVE = 'CODIGO_3'").Rows(0)(0).ToString.Trim)
        End Sub

        ''' <summary>Two cards' links saved with their modalidades: reloaded, each card's link carries its own product and modalidade.</summary>
        <Fact>
        Public Sub ModalidadeVoltaComOSeuProduto()
            Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'INTEGRACOESOUTRAS_PRODUTOS_CONCILIADORA'")
            Dim oIntegracoes As New ClassIntegracoes(Nothing, Auxiliares.Auxiliar.TipoConexao.Local)
            Dim sCodigo As String = Auxiliares.Publicas.EnumDescription(ClassIntegracoes.enumIntegracao.Conciliadora)
            oIntegracoes.PutIntegracoesDadosProdutos(New List(Of ClassIntegracoes.IntegracoesDadosProdutos) From {
                New ClassIntegracoes.IntegracoesDadosProdutos With {.CodigoIntegracao = sCodigo, .DescricaoIntegracao = "Conciliadora", .CodigoWelsarel = "3", .Codigo = "12", .Modalidade = "CREDITO"},
                New ClassIntegracoes.IntegracoesDadosProdutos With {.CodigoIntegracao = sCodigo, .DescricaoIntegracao = "Conciliadora", .CodigoWelsarel = "4", .Codigo = "21", .Modalidade = "DEBITO"}})
            oIntegracoes.GetIntegracoes("")
            Assert.Equal({"3 12 CREDITO", "4 21 DEBITO"}, oIntegracoes.DadosProdutos.Where(Function(o) o.CodigoIntegracao = sCodigo).
                         Select(Function(o) o.CodigoWelsarel & " " & o.Codigo & " " & o.Modalidade).OrderBy(Function(t) t))
        End Sub

    End Class

End Namespace
