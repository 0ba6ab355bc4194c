Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The loyalty programme of type 3 (settings section FIDELIDADE) on the loyalty service's stand-in
        ''' (stubs/Fidelidade, brand BR1), whose data file gives card 7001's holder 10 % off product 400: the
        ''' URL as host:port, as the first commit's default writes it, the brand sBandeira, the service's
        ''' receipt text printed (CUPOM S) and the folder of the sales to send again; product 400 in the
        ''' programme and customer 4301 with card 7001. Gives the stand-in and the folder it keeps.
        ''' </summary>
        Private Function Fidelidade(ByVal sBandeira As String, ByRef sRecebidas As String) As Process
            Dim sDados As String = Path.Combine(oLoja.Pasta, "fidelidade.json")
            sRecebidas = Path.Combine(oLoja.Pasta, "fidelidade")
            If Directory.Exists(sRecebidas) Then Directory.Delete(sRecebidas, True)
            File.WriteAllText(sDados, "{""clientes"":[{""cartao"":""7001""}],""produtos"":[{""ean"":""400"",""desconto"":10}]}")
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Dim oServico As Process = P021Banco.StandIn.Iniciar("Fidelidade", iPorta & " BR1 """ & sRecebidas & """ """ & sDados & """")
            For Each aChave As String() In {({"TIPO", "3"}), ({"URL", "127.0.0.1:" & iPorta}), ({"BANDEIRA", sBandeira}), ({"CUPOM", "S"}), ({"PASTA", Path.Combine(oLoja.Pasta, "BRPOUPA")})}
                Almevik.ProPublicas.Configuracao(Nothing, "FIDELIDADE", aChave(0), aChave(1), , , "0001", , "W")
            Next
            oLoja.Executa("UPDATE TB_PRODUTO_ESTOQUE SET FLAG_FIDELIDADE = 'S' WHERE COD_PRODUTO = '400' DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '4301' " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, FLAG_DEBITO_CUPOM, SENHA, CNPJ_CPF, COD_EXTERNO) " &
                          "VALUES ('4301', 'CARLA FIEL', 'CARLA FIEL', 2, '20240101', 'A', 'N', 'N', 'N', 'N', '', '72451736054', '7001')")
            objINI.VarIni("Geral", "OnLine", "N", Path.Combine(oLoja.Pasta, "Clien.ini"), "W")
            Return oServico
        End Function

        Private Sub FimFidelidade(ByVal oServico As Process)
            Try
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            oServico.Dispose()
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'FIDELIDADE'")
        End Sub

        ''' <summary>
        ''' The loyal customer at the counter: customer 4301 identified with F5 (FormCli010), product 400 typed, the
        ''' service's discount on it, and the quote saved (F12, Enter).
        ''' </summary>
        Private Sub OrcamentoDoClienteFiel()
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F5)),
                 New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.FormCli010 AndAlso Controle(Of Control)(f, "clienteTextBox").Enabled,
                                 .Faz = Sub(f)
                                            Controle(Of Control)(f, "clienteTextBox").Text = "4301"
                                            Tecla(Controle(Of Control)(f, "clienteTextBox"), Keys.Enter)
                                        End Sub},
                 New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.FormCli010 AndAlso TorneRia.publica.oCliDataRow IsNot Nothing AndAlso Controle(Of Control)(f, "f12Button").Enabled,
                                 .Faz = Sub(f) Controle(Of Button)(f, "f12Button").PerformClick()},
                 Produto400(Of Atendimento.FormAtendimento)(Function(f) Pronta(f) AndAlso Not Controle(Of Control)(f, "F5Button").Enabled),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
        End Sub

        ''' <summary>The checkout of the loyal customer's quote: picked with F3 and paid in cash.</summary>
        Private Function CheckOutDoClienteFiel() As Passo()
            Return {Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                    Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F3)),
                    Na(Of Almevik.Formbrowser)(Sub(f) Tecla(Controle(Of Control)(f, "DataGrid"), Keys.Enter)),
                    Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                    Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                    Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                    Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                    Aviso("Confirma Pagamento ?", "Yes")}
        End Function

        ''' <summary>
        ''' The loyal customer's sale: at the counter the service is asked for product 400's discount with the
        ''' customer's CPF and card, and the quote keeps its 10 %; at the checkout the sale goes to the service
        ''' with the brand, the customer and the item, and the points it answers are printed on the SAT.
        ''' </summary>
        <Fact>
        Public Sub ClienteFielTemODescontoEAVendaVaiAoServico()
            Dim sRecebidas As String = Nothing
            Dim oServico As Process = Fidelidade("BR1", sRecebidas)
            Try
                OrcamentoDoClienteFiel()
                Dim sDesconto As String = File.ReadAllText(Assert.Single(Directory.GetFiles(sRecebidas, "*-desconto.json")))
                Assert.Contains("""sCpf"":""72451736054""", sDesconto)
                Assert.Contains("""sCartao"":""7001""", sDesconto)
                Assert.Contains("""sEan"":""400""", sDesconto)
                Assert.Equal(9D, CDec(oLoja.Ler("SELECT VLR_ORCAMENTO FROM TB_ORCAMENTOS").Rows(0)(0)))

                Dim oSat = Integrador(2)
                Abre("C", CheckOutDoClienteFiel.Concat({
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                Dim sVenda As String = File.ReadAllText(Assert.Single(Directory.GetFiles(sRecebidas, "*-venda.json")))
                Assert.Contains("""sBandeira"":""BR1""", sVenda)
                Assert.Contains("""scpf"":""72451736054""", sVenda)
                Assert.Contains("""sean"":""400""", sVenda)
                Assert.Contains("""dValor"":9", sVenda)
                Assert.Contains(oSat.Result, Function(l) l.StartsWith("82|""Saldo de pontos: 9"))
            Finally
                FimFidelidade(oServico)
            End Try
        End Sub

        ''' <summary>
        ''' A brand the service does not know: it refuses the sale and keeps nothing, and the checkout keeps the
        ''' message in the folder of sales to send again (VDA file) for its next sale.
        ''' </summary>
        <Fact>
        Public Sub BandeiraRecusadaGuardaAVendaParaReenvio()
            Dim sRecebidas As String = Nothing
            Dim oServico As Process = Fidelidade("OUTRA", sRecebidas)
            Try
                OrcamentoDoClienteFiel()
                Dim oSat = Integrador()
                Abre("C", CheckOutDoClienteFiel.Concat({
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                Assert.Empty(Directory.GetFiles(sRecebidas, "*-venda.json"))
                Dim sPendente As String = File.ReadAllText(Assert.Single(Directory.GetFiles(Path.Combine(oLoja.Pasta, "BRPOUPA"), "VDA*")))
                Assert.Contains("""sBandeira"":""OUTRA""", sPendente)
                Assert.Contains("""scpf"":""72451736054""", sPendente)
            Finally
                FimFidelidade(oServico)
            End Try
        End Sub

    End Class

End Namespace
