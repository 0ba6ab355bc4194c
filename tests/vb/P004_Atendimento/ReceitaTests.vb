Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Controlled product 401 (FLAG_CONTROLE, its TB_CONTROLADO registry) in the pharmacy store and
        ''' prescriber CRM 5544 (a TB_FABRICANTE row of type 'O'); with bCria False, all of it and the
        ''' prescriptions written are removed.
        ''' </summary>
        Private Sub Controlado(Optional ByVal bCria As Boolean = True)
            oLoja.Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '401' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '401' " &
                          "DELETE FROM TB_CONTROLADO WHERE COD_PRODUTO = '401' DELETE FROM TB_ITENS_RECEITA DELETE FROM TB_ITENS_CONTROLADO DELETE FROM TB_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'O' " &
                          If(Not bCria, String.Empty, "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO) VALUES ('401', 'CLONAZEPAM 2MG', 'UN', '40') " &
                          "INSERT INTO TB_CONTROLADO (COD_PRODUTO, COD_MS, QTD_PADRAO, COD_LOJA) VALUES ('401', '1012345670011', 1, '0001') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO, PORCENTO_DESCONTO, VALOR_DESCONTO_1, FLAG_CONTROLE) " &
                          "VALUES ('401', '0001', 10, 5, 'A', 0, 0, 'S') " &
                          "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, COD_INTERNO, DSC_FANTASIA, DSC_RAZAO, COD_ORGAO, COD_ORGAOUF, STATUS_FABRICANTE, COD_TIPO_FABRICANTE) " &
                          "VALUES ('90001', '5544', 'DR PRESCRITOR', 'DR PRESCRITOR', 'CRM', 'SP', 'A', 'O')"))
        End Sub

        ''' <summary>The prescription screen filled in: prescriber, date, buyer, document and notification.</summary>
        Private Shared Sub PreencheReceita(ByVal f As Form, ByVal sCrm As String)
            Controle(Of TextBox)(f, "CRTextBox").Text = sCrm
            Controle(Of TextBox)(f, "NomeCRTextBox").Text = "DR PRESCRITOR"
            Controle(Of MaskedTextBox)(f, "PrescricaoMaskedTextBox").Text = Date.Today.ToString("dd/MM/yyyy")
            Controle(Of TextBox)(f, "PacienteTextBox").Text = "JOSE PACIENTE"
            Controle(Of TextBox)(f, "CompradorTextBox").Text = "MARIA COMPRADORA"
            Controle(Of TextBox)(f, "DocumentoTextBox").Text = "123456789"
            Controle(Of TextBox)(f, "NotificacaoTextBox").Text = "SP1234567"
        End Sub

        ''' <summary>The checkout up to the prescription that controlled product 401 opens, filled in with sCrm as the prescriber's registration and confirmed (F12).</summary>
        Private Shared Function ReceitaNoCheckOut(ByVal sCrm As String) As Passo()
            Return {Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                    Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f)
                                                                             Controle(Of TextBox)(f, "ProdutoTextBox").Text = "401"
                                                                             Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                                                         End Sub),
                    Aviso("Controlado SEM Identificação de Cliente e/ou Receita !"),
                    Na(Of Atendimento.FormReceita)(Sub(f)
                                                       PreencheReceita(f, sCrm)
                                                       Tecla(f, Keys.F12)
                                                   End Sub)}
        End Function

        ''' <summary>
        ''' The counter: controlled product 401 typed opens the prescription, where naReceita (if any) acts first; filled in
        ''' with prescriber 5544 and confirmed, the product enters the quote, the quote is saved (F12) and the module abandoned.
        ''' </summary>
        Private Sub OrcamentoComReceita(Optional ByVal naReceita As Action(Of Form) = Nothing)
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                              Controle(Of TextBox)(f, "ProdutoTextBox").Text = "401"
                                                                              Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                                                          End Sub),
                 Aviso("CONTROLADO, " & vbCrLf & "Sem Identificação de Cliente e/ou Receita !"),
                 Na(Of Atendimento.FormReceita)(Sub(f)
                                                    If naReceita IsNot Nothing Then naReceita(f)
                                                    PreencheReceita(f, "5544")
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                 Aviso("Confirma Dados?", "Yes"),
                 Na(Of Atendimento.FormDuracao)(Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Confirma Dados Informados?", "Yes"),
                 Aviso("Produto CONTROLADO Confirma Lote Em Branco ?", "Yes"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
        End Sub

        ''' <summary>
        ''' A controlled product typed at the checkout opens the prescription (F10); filled in and
        ''' confirmed, the sale is paid in cash and the item's prescription and its controlled
        ''' movement are written with the prescriber, the buyer and the notification.
        ''' </summary>
        <Fact>
        Public Sub ControladoVendidoComReceitaGravaAReceita()
            Controlado()
            Try
                Dim oSat = Integrador()
                Abre("C", ReceitaNoCheckOut("5544").Concat({
                     Aviso("Confirma Dados?", "Yes"),
                     Na(Of Atendimento.FormDuracao)(Sub(f) Tecla(f, Keys.F12)),
                     Aviso("Confirma Dados Informados?", "Yes"),
                     Aviso("Produto CONTROLADO Confirma Lote Em Branco ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                Assert.Contains("14|01|10.00|", oSat.Result)
                Dim drReceita As DataRow = Assert.Single(oLoja.Ler("SELECT * FROM TB_ITENS_RECEITA").Rows.Cast(Of DataRow))
                Assert.Equal({"401", "5544", "MARIA COMPRADORA", "123456789", "SP1234567", "JOSE PACIENTE"},
                             {"COD_PRODUTO", "NRO_CRM", "DSC_COMPRADOR", "NRO_DOCUMENTO", "DSC_NOTIFICACAO", "DSC_PACIENTE"}.Select(Function(c) drReceita(c).ToString.Trim))
                Assert.Equal(Date.Today, CDate(drReceita("DTA_RECEITA")).Date)
                Dim drControlado As DataRow = Assert.Single(oLoja.Ler("SELECT * FROM TB_ITENS_CONTROLADO").Rows.Cast(Of DataRow))
                Assert.Equal({"401", "1012345670011", "MARIA COMPRADORA", "SP1234567"}, {"COD_PRODUTO", "COD_MS", "DSC_COMPRADOR", "DSC_NOTIFICACAO"}.Select(Function(c) drControlado(c).ToString.Trim))
            Finally
                Controlado(False)
            End Try
        End Sub


        ''' <summary>
        ''' The counter: a controlled product typed opens the prescription (F10); once it is filled in,
        ''' the product enters the quote tied to it, and the quote (F12) saves the item's prescription.
        ''' </summary>
        <Fact>
        Public Sub ControladoComReceitaNoBalcaoGravaOOrcamento()
            Controlado()
            Try
                OrcamentoComReceita()
                Dim drReceita As DataRow = Assert.Single(oLoja.Ler("SELECT R.* FROM TB_ITENS_RECEITA R JOIN TB_ORCAMENTOS O ON O.NRO_ORCAMENTO = R.NRO_ORCAMENTO").Rows.Cast(Of DataRow))
                Assert.Equal({"401", "5544", "MARIA COMPRADORA", "SP1234567"},
                             {"COD_PRODUTO", "NRO_CRM", "DSC_COMPRADOR", "DSC_NOTIFICACAO"}.Select(Function(c) drReceita(c).ToString.Trim))
            Finally
                Controlado(False)
            End Try
        End Sub

        ''' <summary>
        ''' The prescription confirmed without the prescriber's registration (CR) is refused and the
        ''' screen stays open; abandoned, the controlled product does not enter the sale.
        ''' </summary>
        <Fact>
        Public Sub ReceitaSemRegistroDoPrescritorRecusada()
            Controlado()
            Try
                Dim iLinhas As Integer = -1
                Abre("C", ReceitaNoCheckOut(String.Empty).Concat({
                     Aviso("Informe o Registro/CR ."),
                     Na(Of Atendimento.FormReceita)(Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f)
                                                                              iLinhas = Linhas(f)
                                                                              Tecla(f, Keys.F9)
                                                                          End Sub),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                Assert.Equal(0, iLinhas)
                Assert.Equal(0, CInt(oLoja.Ler("SELECT COUNT(*) FROM TB_ITENS_RECEITA").Rows(0)(0)))
            Finally
                Controlado(False)
            End Try
        End Sub

        ''' <summary>
        ''' The counter with OnLine N in Clien.ini, the store's own base only: the prescription opens on the local base
        ''' and, filled in and confirmed, the quote saves the item's prescription.
        ''' </summary>
        <Fact>
        Public Sub ReceitaSemBaseOnlineUsaABaseLocal()
            Controlado()
            Try
                Auxiliares.Publicas.objINI.VarIni("Geral", "OnLine", "N", IO.Path.Combine(oLoja.Pasta, "Clien.ini"), "W")
                Dim sTitulo As String = Nothing
                OrcamentoComReceita(Sub(f) sTitulo = f.Text)
                Assert.Equal("Identificação (Local)", sTitulo)
                Assert.Equal("5544", Assert.Single(oLoja.Ler("SELECT R.NRO_CRM FROM TB_ITENS_RECEITA R JOIN TB_ORCAMENTOS O ON O.NRO_ORCAMENTO = R.NRO_ORCAMENTO").Rows.Cast(Of DataRow))(0).ToString.Trim)
            Finally
                Controlado(False)
            End Try
        End Sub

    End Class

End Namespace
