Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>The counter's Falta button (FormFalta): product 400 and the quantity sQtd typed, and Enter.</summary>
        Private Shared Function Falta(ByVal sQtd As String) As Passo()
            Return {Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                    Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "FaltaButton").PerformClick()),
                    Na(Of Atendimento.FormFalta)(Sub(f)
                                                     Controle(Of TextBox)(f, "ProdutoTextBox").Text = "400"
                                                     Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                                 End Sub),
                    Quando(Of Atendimento.FormFalta)(Function(f) Controle(Of Control)(f, "F12Button").Enabled, Sub(f)
                                                                                                                Controle(Of TextBox)(f, "QuantidadeTextBox").Text = sQtd
                                                                                                                Tecla(Controle(Of Control)(f, "QuantidadeTextBox"), Keys.Enter)
                                                                                                            End Sub)}
        End Function

        ''' <summary>
        ''' A shortage at the counter (the Falta button, FormFalta): product 400 asked for twice and
        ''' missing is recorded against the store's stock row.
        ''' </summary>
        <Fact>
        Public Sub FaltaDeProdutoFicaRegistrada()
            ' The stock row's shortage starts at zero (the column takes NULL).
            oLoja.Executa("UPDATE TB_PRODUTO_ESTOQUE SET QTA_FALTA = 0 WHERE COD_PRODUTO = '400'")
            Abre("A", Falta("2").Concat({
                 Aviso("Grava Falta de 2 Para o Item DIPIRONA 500MG?", "Yes"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) True, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes")}).ToArray)
            Assert.Equal(2D, CDec(oLoja.Ler("SELECT QTA_FALTA FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '400'").Rows(0)(0)))
        End Sub

        ''' <summary>A shortage of no quantity is refused: the operator is told, nothing is recorded, and F9 leaves the screen.</summary>
        <Fact>
        Public Sub FaltaSemQuantidadeERecusada()
            oLoja.Executa("UPDATE TB_PRODUTO_ESTOQUE SET QTA_FALTA = 0 WHERE COD_PRODUTO = '400'")
            Abre("A", Falta("0").Concat({
                 Aviso("Informe a Quantidade ."),
                 Na(Of Atendimento.FormFalta)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) True, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes")}).ToArray)
            Assert.Equal(0D, CDec(oLoja.Ler("SELECT QTA_FALTA FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '400'").Rows(0)(0)))
        End Sub

        ''' <summary>The checkout's CPF button (FormCnpjCpf): sCpf typed, and F12.</summary>
        Private Shared Function Cpf(ByVal sCpf As String) As Passo()
            Return {Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                    Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "IdentificaCPFButton").PerformClick()),
                    Na(Of Atendimento.FormCnpjCpf)(Sub(f)
                                                       Controle(Of TextBox)(f, "CnpjCpfTextBox").Text = sCpf
                                                       Tecla(f, Keys.F12)
                                                   End Sub)}
        End Function

        ''' <summary>
        ''' The customer's CPF typed at the checkout (FormCnpjCpf) reaches the SAT receipt (line 02)
        ''' and the sale's data (TB_DADOS_VENDAS).
        ''' </summary>
        <Fact>
        Public Sub CpfDoClienteVaiAoCupomSat()
            oLoja.Executa("DELETE FROM TB_DADOS_VENDAS")
            Dim oSat = Integrador()
            Abre("C", Cpf("12345678909").Concat({Aviso("789")}).Concat(AtePagamento.Skip(1)).Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Contains(oSat.Result, Function(l) l.StartsWith("02|12345678909|"))
            Assert.Equal("12345678909", oLoja.Ler("SELECT NRO_CGCPF FROM TB_DADOS_VENDAS WHERE FLG_DADOS_VENDAS = 'N'").Rows(0)(0).ToString.Trim)
        End Sub

        ''' <summary>
        ''' The CPF identification typed for terminal 01 on the Sistema screen as "S;S;S;": the checkout's CPF button opens
        ''' FormCnpjCpf with the name and address boxes open to typing (closed by default).
        ''' </summary>
        <Fact>
        Public Sub IdentificacaoDeCpfDoSistemaAbreNomeEEndereco()
            Dim aAbertas As Boolean() = Nothing
            Try
                NoSistema({"IdentificacaocpfTextBox", "S;S;S;"})
                Abre("C", {Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                     Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "IdentificaCPFButton").PerformClick()),
                     Na(Of Atendimento.FormCnpjCpf)(Sub(f)
                                                        aAbertas = {Controle(Of Control)(f, "NomeTextBox").Enabled, Controle(Of Control)(f, "EnderecoTextBox").Enabled}
                                                        Tecla(f, Keys.F9)
                                                    End Sub),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) True, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")})
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'IDENTIFICACAO DE CPF'")
            End Try
            Assert.Equal({True, True}, aAbertas)
        End Sub

        ''' <summary>An invalid CPF is refused: the screen stays open on it, and F9 leaves the receipt without one.</summary>
        <Fact>
        Public Sub CpfInvalidoERecusado()
            Dim sCpf As String = Nothing
            Abre("C", Cpf("12345678900").Concat({
                 Aviso("CPF\CNPJ Inválido."),
                 Na(Of Atendimento.FormCnpjCpf)(Sub(f)
                                                    sCpf = Controle(Of Control)(f, "CnpjCpfTextBox").Text
                                                    Tecla(f, Keys.F9)
                                                End Sub),
                 Aviso("Confirma Cupom SEM CPF/CNPJ ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) True, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Equal("12345678900", sCpf)
        End Sub

    End Class

End Namespace
