Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Epharma (E) and Funcional Card (N) active in the store, product 7891000000019 (20,00) that
        ''' their stand-ins cover, its class's operation the principal one (which the PBM's item reads), and the programme's folder setting for terminal 01 as FormConfigPBM
        ''' saves it; gives the folder.
        ''' </summary>
        Private Function PbmArquivo(ByVal sSecao As String, ByVal ParamArray aChaves() As String) As String
            Dim sPasta As String = Path.Combine(oLoja.Pasta, sSecao)
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM IN ('E', 'N') " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000019' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '7891000000019' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO) VALUES ('7891000000019', 'LOSARTANA 50MG', 'UN', '40') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO, PORCENTO_DESCONTO, VALOR_DESCONTO_1) VALUES ('7891000000019', '0001', 20, 5, 'A', 0, 0) " &
                          "UPDATE TB_OPERACAO_FISCAL SET FLG_PRINCIPAL = 'S' WHERE COD_CLASSIFICACAO = '40'")
            For Each sChave As String In aChaves
                Almevik.ProPublicas.Configuracao(Nothing, sSecao, sChave, Path.Combine(sPasta, sChave), Almevik.ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "01", "0001", Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            Next
            Return sPasta
        End Function

        Private Sub FimPbmArquivo(ByVal sSecao As String)
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = @S", "@S", sSecao.ToUpper)
        End Sub

        ''' <summary>
        ''' The checkout's PBM button with sPbm the store's one active programme, which FormPBM confirms at once, its capture
        ''' screen (TCaptura) typed through the display: seller V1 and first the refused authorisation, whose
        ''' message the exchange screen (TTela) shows, then the good one over it, of iItens items; the sale paid in cash and closed.
        ''' </summary>
        Private Sub VendaPbmArquivo(Of TCaptura As Form, TTela As Form)(ByVal sPbm As String, ByVal sRecusada As String, ByVal sAutorizada As String, ByVal lsMsg As List(Of String), Optional ByVal iItens As Integer = 1)
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'I' WHERE COD_PBM <> @P", "@P", sPbm)
            Abre("C", Quando(Of Atendimento.FormPosicaoPix)(AddressOf Mostrada, Sub(f) Teclado.Tecla(f, "F9")),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f)
                                                                          Dim oPbm As Control = Controle(Of Control)(f, "PbmButton")
                                                                          Teclado.Clica(oPbm, oPbm.ClientRectangle)
                                                                      End Sub),
                 Quando(Of TCaptura)(AddressOf Mostrada, Sub(f)
                                                             Teclado.Digita(f, "V1")
                                                             Teclado.Tecla(f, "Return")
                                                             Teclado.Digita(f, sRecusada)
                                                             Teclado.Tecla(f, "F12")
                                                         End Sub),
                 Quando(Of TTela)(Function(f) Controle(Of Control)(f, "OkButton").Visible, Sub(f)
                                                                                            lsMsg.Add(Controle(Of Control)(f, "MsgLabel").Text)
                                                                                            Controle(Of Button)(f, "OkButton").PerformClick()
                                                                                        End Sub),
                 Na(Of TCaptura)(Sub(f)
                                     ' A click on the seller first: the keyboard goes nowhere after the exchange screen closes until a field is focused.
                                     Dim oVendedor As Control = Controle(Of Control)(f, "VendedorTextBox")
                                     Teclado.Clica(oVendedor, oVendedor.ClientRectangle)
                                     Teclado.Tecla(f, {"Return", "End"}.Concat(Enumerable.Repeat("BackSpace", 12)).ToArray)
                                     Teclado.Digita(f, sAutorizada)
                                     Teclado.Tecla(f, "F12")
                                 End Sub),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = iItens, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
        End Sub

        ''' <summary>The sale's item as the programme priced it: code, its administrator, net value and discount.</summary>
        Private Sub ItemPbm(ByVal sPbm As String, ByVal dLiquido As Decimal, ByVal dDesconto As Decimal)
            Assert.Equal(dLiquido, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V'").Rows(0)
            Assert.Equal({"7891000000019", sPbm}, {drItem("COD_PRODUTO").ToString.Trim, drItem("COD_ADMINISTRADOR").ToString.Trim})
            Assert.Equal({dDesconto, dLiquido}, {CDec(drItem("VLR_DESC_3")), CDec(drItem("VLR_LIQUIDO"))})
        End Sub

        ''' <summary>
        ''' Epharma at the checkout against stubs/Epharma: an authorisation it refused (a card it doesn't
        ''' know) is shown with its reason; the one it issued is consulted, its item loaded at the
        ''' beneficiary's 15,00, the sale paid and confirmed to it with the CF-e's key.
        ''' </summary>
        <Fact>
        Public Sub EpharmaAutorizaEConfirmaAVendaNoCheckOut()
            Dim sPasta As String = PbmArquivo("EPHARMA", "ENVIO", "RESPOSTA")
            Dim lsMsg As New List(Of String)
            Dim oSat = Integrador(2)
            Using oEpharma As New Global.Epharma.Autorizador(Path.Combine(sPasta, "ENVIO"), Path.Combine(sPasta, "RESPOSTA"),
                                                             {"cartao 6000000000000001 50.00 MARIA SOUZA", "produto 7891000000019 20.00 15.00 0.00"})
                Try
                    Assert.Equal("autorizacao 100001 recusada: CARTAO NAO CADASTRADO", oEpharma.Comando("autoriza 6000000000000099 7891000000019:1"))
                    Assert.Equal("autorizacao 100002", oEpharma.Comando("autoriza 6000000000000001 7891000000019:1"))
                    VendaPbmArquivo(Of PBM.FormEpharmaCapturaPreAutorizacao, PBM.FormEpharma)("E", "100001", "100002", lsMsg)
                Finally
                    FimPbmArquivo("EPHARMA")
                End Try
                Assert.Equal({"CARTAO NAO CADASTRADO"}, lsMsg)
                Assert.True(oEpharma.Autorizacoes("100002").Vendida)
                Assert.Equal("35241212345678000195590000012340001234567890", oEpharma.Autorizacoes("100002").Cupom)
            End Using
            Assert.Contains("AUTORIZACAO: 100002", String.Join(vbLf, oSat.Result))
            ItemPbm("E", 15D, 5D)
        End Sub

        ''' <summary>
        ''' Funcional Card at the checkout against stubs/FuncionalCard: a transaction it refused (a card it
        ''' doesn't know) is not found in its file of the day; the one it approved is read, its two items loaded
        ''' at the card's 12,00 and 18,00 (20,00 and 24,00 in the store), the sale paid and its receipt printed
        ''' with the purchase and the sum of both items' discounts.
        ''' </summary>
        <Fact>
        Public Sub FuncionalCardAutorizaAVendaNoCheckOut()
            Dim sPasta As String = PbmArquivo("FuncionalCard", "RESPOSTA")
            oLoja.Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000026' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '7891000000026' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO) VALUES ('7891000000026', 'ATENOLOL 25MG', 'UN', '40') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO, PORCENTO_DESCONTO, VALOR_DESCONTO_1) VALUES ('7891000000026', '0001', 24, 5, 'A', 0, 0)")
            Dim lsMsg As New List(Of String)
            Dim oSat = Integrador(2)
            Dim oCliente As New Global.FuncionalCard.Cliente(Path.Combine(sPasta, "RESPOSTA"), {"cartao 6370000000000001 0 JOAO LIMA", "produto 7891000000019 12.00", "produto 7891000000026 18.00"})
            Try
                Assert.Equal("autorizacao 200001 recusada: CARTAO NAO CADASTRADO", oCliente.Comando("autoriza 6370000000000099 7891000000019:1"))
                Assert.Equal("autorizacao 200002", oCliente.Comando("autoriza 6370000000000001 7891000000019:1 7891000000026:1"))
                VendaPbmArquivo(Of PBM.FormFuncionalCardCapturaPreAutorizacao, PBM.FormFuncionalCard)("N", "200001", "200002", lsMsg, 2)
            Finally
                FimPbmArquivo("FuncionalCard")
            End Try
            Assert.Equal({"Autorização Não Localizada !"}, lsMsg)
            Dim sRecibo As String = String.Join(vbLf, oSat.Result)
            Assert.Contains("AUTORIZACAO: 000200002", sRecibo)
            Assert.Contains("COMPRA $ : 44,00", sRecibo)
            Assert.Contains("DESCONTO : 14,00", sRecibo)
            Assert.Equal(30D, CDec(oLoja.Ler("SELECT VLR_VENDA FROM TB_VENDAS").Rows(0)(0)))
            Dim dtItens As DataTable = oLoja.Ler("SELECT COD_PRODUTO, COD_ADMINISTRADOR, VLR_DESC_3, VLR_LIQUIDO FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V' ORDER BY COD_PRODUTO")
            Assert.Equal({"7891000000019|N|8|12", "7891000000026|N|6|18"},
                         dtItens.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r(0).ToString.Trim, r(1).ToString.Trim, CDec(r(2)).ToString("0.##"), CDec(r(3)).ToString("0.##"))))
        End Sub

    End Class

End Namespace
