Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Farmácia Popular (F) the store's one active programme, with the authoriser stand-in
        ''' (P069.Autorizador) pointed at and the logins as its settings screens save them (the store's
        ''' and seller V1's), its promotion table set, prescriber CRM 5544 in SP, a valid CNPJ for the
        ''' store and the station library in the working folder; gives the stand-in, to be disposed by
        ''' the test.
        ''' </summary>
        Private Function FarmaciaPopular() As P069.Autorizador
            Controlado()
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'A' WHERE COD_PBM = 'F' UPDATE TB_EMPRESAS SET NRO_CNPJ = '11222333000181'")
            Faturamento(Date.Today)
            Dim oAutorizador As New P069.Autorizador
            Almevik.ProPublicas.Configuracao(Nothing, "Farmacia Popular", "URL", oAutorizador.Url, Almevik.ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.ADM, "W")
            For Each aChave As String() In {({"Usuario Farmacia", "farmacia01"}), ({"Senha Farmacia", "segredo"})}
                Almevik.ProPublicas.Configuracao(Nothing, "Farmacia Popular", aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.Local, "", "0001", , "W")
            Next
            For Each aChave As String() In {({"Usuario FP V1", "vendedor1"}), ({"Senha FP V1", "senha1"})}
                Almevik.ProPublicas.Configuracao(Nothing, "Farmacia Popular", aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.Vendedor, "", "0001", , "W")
            Next
            Almevik.ProPublicas.Configuracao(Nothing, "Farmacia Popular", "Promocao", "FP", Almevik.ProPublicas.ConfiguracaoEnum.TB_CONFIGURACAO, String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.LOCAL, "W")
            ' One copy of the authoriser's receipt.
            Almevik.ProPublicas.Configuracao(Nothing, "Farmacia Popular", "Vias", "1", Almevik.ProPublicas.ConfiguracaoEnum.BANCO, , "0001", , "W")
            Dim sCopia As String = Path.Combine(Path.GetDirectoryName(GetType(Auxiliares.cppInterop).Assembly.Location), "libkernel32.so")
            If Not File.Exists(sCopia) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libkernel32.so"), sCopia)
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gbasmsb_library.dll"), Path.Combine(oLoja.Pasta, "gbasmsb_library.dll"), True)
            Return oAutorizador
        End Function

        Private Sub FimFarmaciaPopular(ByVal oAutorizador As P069.Autorizador)
            oAutorizador.Dispose()
            Controlado(False)
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'Farmacia Popular'")
        End Sub

        ''' <summary>
        ''' The Farmácia Popular quote: at the counter product 400 (after sSemReceita, if given) is typed, 400 is
        ''' tied to the beneficiary's prescription (F10: CPF, prescriber, date), the PBM button opens the items
        ''' screen, whose F12 gets the authoriser's authorisation, and the quote is saved with it.
        ''' </summary>
        Private Sub OrcamentoFarmaciaPopular(Optional ByVal sSemReceita As String = Nothing)
            Dim iLinhas As Integer = If(sSemReceita Is Nothing, 1, 2)
            Dim aOutro As Passo() = If(sSemReceita Is Nothing, New Passo() {}, {Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                                                                                     Controle(Of TextBox)(f, "ProdutoTextBox").Text = sSemReceita
                                                                                                                                     Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                                                                                                                 End Sub)})
            Abre("A", {Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12))}.Concat(aOutro).Concat({
                 Produto400(Of Atendimento.FormAtendimento)(Function(f) Pronta(f) AndAlso Linhas(f) = iLinhas - 1),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = iLinhas, Sub(f) Tecla(f, Keys.F10)),
                 Na(Of Atendimento.FormReceita)(Sub(f) Tecla(f, Keys.F5)),
                 Na(Of Almevik.Formbrowser)(Sub(f)
                                                Tecla(f, Keys.Space)
                                                Tecla(f, Keys.F12)
                                            End Sub),
                 Aviso("Confirma Seleção de Produtos para Receita Identificada ?", "Yes"),
                 Na(Of Atendimento.FormReceita)(Sub(f)
                                                    PreencheReceita(f, "5544")
                                                    Controle(Of TextBox)(f, "DocumentoTextBox").Text = "52998224725"
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                 Aviso("Confirma Dados?", "Yes"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = iLinhas, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                 Quando(Of PBM.FormPbmItens)(AddressOf Mostrada, Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Confirma ?", "Yes"),
                 Na(Of PBM.FormMsg)(Sub(f) f.DialogResult = DialogResult.OK),
                 Quando(Of PBM.FormPbmItens)(AddressOf Mostrada, Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes")}).ToArray)
        End Sub

        ''' <summary>
        ''' A Farmácia Popular sale: the quote of product 400 (OrcamentoFarmaciaPopular); at the checkout the
        ''' PBM button loads that quote and the sale is paid, the Ministry's share (the whole price, as
        ''' the stand-in pays it) as the programme's payment; gives the authorisation number.
        ''' </summary>
        Private Function VendaFarmaciaPopular() As String
            OrcamentoFarmaciaPopular()
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "PbmButton").PerformClick()),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            Return oLoja.Ler("SELECT NRO_AUTORIZACAO FROM TB_ORCAMENTOS WHERE COD_PBM = 'F'").Rows(0)(0).ToString.Trim
        End Function

        ''' <summary>
        ''' The Farmácia Popular sale closed with its authorisation: the CF-e gives the Ministry's
        ''' 10,00 as the programme's payment, then the authoriser's receipt; the
        ''' authorisation is on the quote, its item (with the Ministry's share) and the sale's item;
        ''' the authoriser holds it as effected (confirmed and received after the coupon), so a
        ''' further confirmation is refused.
        ''' </summary>
        <Fact>
        Public Sub FarmaciaPopularAutorizaNoBalcaoEConfirmaNoCheckOut()
            Dim oAutorizador As P069.Autorizador = FarmaciaPopular()
            Try
                Dim oSat As Task(Of String()) = Integrador(2)
                Dim sNro As String = VendaFarmaciaPopular()
                Dim sPedidos As String = String.Join(vbLf, oSat.Result)
                Assert.Contains(vbLf & "14|99|10.00|", sPedidos)
                Assert.Contains("82|""AUTORIZACAO " & sNro & vbLf & "82|""CUPOM 000123", sPedidos)
                Dim drOrcamento As DataRow = oLoja.Ler("SELECT * FROM TB_ORCAMENTOS WHERE COD_PBM = 'F'").Rows(0)
                Assert.Contains("AUTORIZACAO " & sNro, drOrcamento("DSC_COMPROVANTE").ToString)
                Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_ORCAMENTO WHERE COD_PRODUTO = '400'").Rows(0)
                Assert.Equal({sNro, "F", "10"}, {drItem("NRO_AUTORIZACAO").ToString.Trim, drItem("COD_ADMINISTRADOR").ToString.Trim, CDec(drItem("VLR_REEMBOLSO")).ToString("0.##")})
                Assert.Equal("F", oLoja.Ler("SELECT COD_ADMINISTRADOR FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'V'").Rows(0)(0).ToString.Trim)
                Assert.Equal({"5:10"}, oLoja.Ler("SELECT COD_MEIO_PAGAMENTO, VLR_PAGAMENTO FROM TB_PAGAMENTOS ORDER BY COD_MEIO_PAGAMENTO").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & ":" & CDec(r(1)).ToString("0.##")))

                Dim oAut As New PBM.ClassPBM.Autorizacao With {.sNroAutorizacao = sNro, .sNroCupom = "000123", .sCodTerminal = "01", .sCodVendedorSistema = "V1"}
                oAut.strPopular.sFCodigoFar = CDate(drOrcamento("DTA_ORCAMENTO")).ToString("yyMMddHHmmss")
                Dim oConf As New PBM.ClassPBM.ConfirmacaoAutorizacao
                Assert.False(New PBM.ClassPBM().ConfirmaPreAutorizacao(Nothing, "F", oAut, oConf))
                Assert.Equal("43A", oConf.strPopular.sFCodigoRet)
            Finally
                FimFarmaciaPopular(oAutorizador)
            End Try
        End Sub

        ''' <summary>
        ''' A Farmácia Popular quote of LOSARTANA (35,00) without a prescription and product 400 with one: the
        ''' authoriser is sent 400 alone, and LOSARTANA comes back to the counter and is saved at its own price.
        ''' </summary>
        <Fact>
        Public Sub FarmaciaPopularGuardaOPrecoDoItemSemReceita()
            Dim oAutorizador As P069.Autorizador = FarmaciaPopular()
            oLoja.Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000019' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '7891000000019' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO) VALUES ('7891000000019', 'LOSARTANA 50MG', 'UN', '40') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO, PORCENTO_DESCONTO, VALOR_DESCONTO_1) VALUES ('7891000000019', '0001', 35, 5, 'A', 0, 0)")
            Try
                OrcamentoFarmaciaPopular("7891000000019")
            Finally
                FimFarmaciaPopular(oAutorizador)
            End Try
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_ORCAMENTO WHERE COD_PRODUTO = '7891000000019'").Rows(0)
            Assert.Equal({"", "35"}, {drItem("COD_ADMINISTRADOR").ToString.Trim, CDec(drItem("VLR_LIQUIDO")).ToString("0.##")})
            Assert.Equal("45", CDec(oLoja.Ler("SELECT VLR_ORCAMENTO FROM TB_ORCAMENTOS WHERE COD_PBM = 'F'").Rows(0)(0)).ToString("0.##"))
        End Sub

        ''' <summary>
        ''' The Farmácia Popular sale cancelled from Adm (FormAdm → FARMACIA POPULAR → Cancelamento):
        ''' the authorisation typed, its item listed and confirmed (F12), the authoriser reverses it and
        ''' its reversal number is written on the quote's item; a second reversal finds nothing left.
        ''' </summary>
        <Fact>
        Public Sub FarmaciaPopularCanceladaNaAdm()
            Dim oAutorizador As P069.Autorizador = FarmaciaPopular()
            Try
                Integrador(2)
                Dim sNro As String = VendaFarmaciaPopular()
                Durante(Function() New Administracao.FormAdm().ShowDialog(),
                        Na(Of Administracao.FormAdm)(Sub(f)
                                                         Controle(Of ComboBox)(f, "AdmComboBox").SelectedItem = "FARMACIA POPULAR"
                                                         Controle(Of Button)(f, "F12Button").PerformClick()
                                                     End Sub),
                        Na(Of Administracao.FormPbm)(Sub(f)
                                                         Controle(Of MaskedTextBox)(f, "AutorizacaoMaskedTextBox").Text = sNro
                                                         Tecla(f, Keys.F12)
                                                     End Sub),
                        Quando(Of PBM.FormPbmItens)(AddressOf Mostrada, Sub(f) Tecla(f, Keys.F12)),
                        Aviso("Confirma ?", "Yes"),
                        Aviso("ESTORNO AUTORIZADO. (00E)"),
                        Quando(Of Administracao.FormAdm)(Function(f) f.Visible, Sub(f) f.DialogResult = DialogResult.Cancel))
                Dim sEstorno As String = oLoja.Ler("SELECT NRO_AUTORIZACAO FROM TB_ITENS_ORCAMENTO WHERE COD_PRODUTO = '400'").Rows(0)(0).ToString.Trim
                Assert.NotEqual(sNro, sEstorno)
                Assert.NotEqual("", sEstorno)

                Dim oItem As New PBM.ClassPBM.Medicamento With {.sCodPrd = "400"}
                oItem.strItemPopular.dFqtDevolvida = 1
                Dim oEstorno As New PBM.ClassPBM.Estorno With {.sNroAutorizacao = sNro, .sCodVendedorSistema = "V1", .strItem = New List(Of PBM.ClassPBM.Medicamento) From {oItem}}
                oEstorno.strPopular.sFCnpj = "11222333000181"
                Dim oRetorno As New PBM.ClassPBM.ConfirmacaoEstorno
                Assert.False(New PBM.ClassPBM().EstornoPbm(Nothing, "F", oEstorno, oRetorno))
                Assert.Equal("02E", oRetorno.strPopular.sFCodigoRet)
            Finally
                FimFarmaciaPopular(oAutorizador)
            End Try
        End Sub

    End Class

End Namespace
