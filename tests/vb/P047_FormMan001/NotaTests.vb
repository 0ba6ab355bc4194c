Imports System.Reflection
Imports Almevik
Imports FormMan001
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P047

    ''' <summary>
    ''' Note maintenance as the stock menu opens it (FormSped001, ShowDialog): the search that opens
    ''' first finds a supplier's note, its items fill the grid, and F12 writes the corrections through
    ''' CommandSped into the stand-in's TB_NOTA and TB_ITENS_MOVIMENTACAO, on a store of its own.
    ''' </summary>
    Public Class NotaTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn
        Private ReadOnly sLoja As String = "M" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        Private ReadOnly sFab As String = Guid.NewGuid.ToString("N").Substring(0, 7).ToUpper
        Private ReadOnly sProd As String = Guid.NewGuid.ToString("N").Substring(0, 12)
        Private Shared ReadOnly dNota As New Date(2026, 3, 2)

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Opens the screen on the notes 1234 (one item: 10 units at 10,00, taxed 18%) and 5678 of one supplier
        ''' (sRel F, items received: R) or one client (sRel C, items sold: V), plays aPassos from the search on,
        ''' then checks the database.
        ''' </summary>
        Private Sub Abrir(ByVal aPassos() As Roteiro.Passo, ByVal verificar As Action(Of Programa), Optional ByVal sRel As String = "F")
            Using oPrograma As New Programa(oBanco, sLoja)
                ProPublicas.bMultiloja = False
                ProPublicas.sUser = "00001"
                oPrograma.Executar(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", sLoja)
                Try
                    oPrograma.Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, DSC_ESPECIALISTA, COD_TIPO_FABRICANTE, STATUS_FABRICANTE, FLAG_PRECO, FLAG_SISTEMA_PRECO, FLAG_PEDIDO, FLAG_SISTEMA_PEDIDO, FLAG_NOTA, FLAG_SISTEMA_NOTA, FLAG_CONSIGNADO, FLAG_PEDIDO_TXT, DSC_PEDIDO_PROGRAMA, INSCRICAO_ESTADUAL) " &
                                       "VALUES (@FAB, 'DISTRIBUIDORA', 'DISTRIBUIDORA LTDA', '', 'D', 'A', 'N', 'N', 'N', 'N', 'N', 'N', 'N', 'N', '', '123456')", "@FAB", sFab)
                    oPrograma.Executar("INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, FLAG_GERA_COD_DEPENDENTE, SENHA, STATUS_CLIENTE) " &
                                       "VALUES (@FAB, 'MERCADO BOM', 'MERCADO BOM LTDA', 2, '20240101', 'N', '', 'A')", "@FAB", sFab)
                    oPrograma.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'DIPIRONA 500MG')", "@PROD", sProd)
                    oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES (@LOJA, @PROD, 10, 15, 1, 30, 'A')",
                                       "@LOJA", sLoja, "@PROD", sProd)
                    For Each sNro As String In {"1234", "5678"}
                        oPrograma.Executar("INSERT INTO TB_NOTA (COD_LOJA, COD_RELACIONA, FLAG_RELACIONA, NRO_CNPJ, NRO_NOTA, DTA_HRA_NOTA, DTA_EMISSAO, NRO_SERIE, NRO_MODELO, UF_NOTA, NRO_CFOP, " &
                                           "VLR_BRUTO, VLR_LIQUIDO, VLR_NOTA, VLR_BASE, VLR_ICMS, FLAG_SITUACAO) " &
                                           "VALUES (@LOJA, @FAB, @REL, '11222333000181', @NRO, @DATA, @EMISSAO, '1', '55', 'SP', '1102', 100, 100, 100, 100, 18, 'F')",
                                           "@LOJA", sLoja, "@FAB", sFab, "@REL", sRel, "@NRO", sNro, "@DATA", dNota, "@EMISSAO", dNota.AddDays(-1))
                        oPrograma.Executar("INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, " &
                                           "QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, VLR_BASE, COD_TRIBUTACAO, PER_TRIBUTACAO, VLR_ICMS, NRO_CFOP, COD_SITUACAO, FLG_OPERACAO, QTD_EMBALAGEM, NRO_CGCPF) " &
                                           "VALUES (@LOJA, @PROD, @NRO, @MOV, @DATA, 1, 'DIPIRONA 500MG', 10, 10, 100, 100, 'T', 18, 18, '1102', '000', @OPER, 1, '11222333000181')",
                                           "@LOJA", sLoja, "@PROD", sProd, "@NRO", sNro, "@MOV", If(sRel = "F", "R", "V"), "@DATA", dNota, "@OPER", If(sRel = "F", "E", "S"))
                    Next
                    Using oForm As New FormSped001
                        Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                    End Using
                    verificar(oPrograma)
                Finally
                    oPrograma.Executar("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA " &
                                       "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = @FAB DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = @FAB",
                                       "@LOJA", sLoja, "@PROD", sProd, "@FAB", sFab)
                End Try
            End Using
        End Sub

        ''' <summary>The search the screen opens first: note sNota of a supplier (the search's default) or, with bCliente, of a client; Enter.</summary>
        Private Shared Function Busca(ByVal sNota As String, Optional ByVal bCliente As Boolean = False) As Roteiro.Passo
            Return Roteiro.Na(Of FormPesquisa)(
                Sub(f)
                    If bCliente Then Roteiro.Controle(Of RadioButton)(f, "ClienteRadioButton").Checked = True
                    Dim oNota As TextBox = Roteiro.Controle(Of TextBox)(f, "NotaTextBox")
                    oNota.Text = sNota
                    Roteiro.Tecla(oNota, Keys.Enter)
                End Sub)
        End Function

        ''' <summary>The search that F3 (and a save) opens again, left with F9: the screen goes on as a new note.</summary>
        Private Shared ReadOnly SairDaBusca As Roteiro.Passo = Roteiro.Na(Of FormPesquisa)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of TextBox)(f, "NotaTextBox"), Keys.F9))

        ''' <summary>A step on the screen once it has loaded the note's items into the grid and opened them for work (F12 enabled).</summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {
                .Quando = Function(f) TypeOf f Is FormSped001 AndAlso Grade(f).Rows.Count > 0 AndAlso Roteiro.Controle(Of Button)(f, "F12ConfirmaButton").Enabled,
                .Faz = acao}
        End Function

        ''' <summary>A step on the screen once the grid is empty again (a new note begun).</summary>
        Private Shared Function TelaVazia(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormSped001 AndAlso Grade(f).Rows.Count = 0, .Faz = acao}
        End Function

        ''' <summary>The screen, back on a new empty note, left.</summary>
        Private Shared ReadOnly Fechar As Roteiro.Passo = TelaVazia(Sub(f) f.DialogResult = DialogResult.Cancel)

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            Return Roteiro.Controle(Of DataGridView)(oForm, "ProdutoNotaDataGridView")
        End Function

        ''' <summary>Keys typed on the screen as the user types them into the grid's current cell (the form previews them).</summary>
        Private Shared Sub Digitar(ByVal oForm As Form, ByVal sTexto As String)
            Dim oOnKeyPress = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each c As Char In sTexto
                oOnKeyPress.Invoke(oForm, {New KeyPressEventArgs(c)})
            Next
        End Sub

        ''' <summary>F8 opens the grid, the unit price of the first item is typed anew, and F8 goes back to product entry.</summary>
        Private Shared Sub CorrigirUnitario(ByVal f As Form, ByVal sValor As String)
            Roteiro.Tecla(f, Keys.F8)
            Dim oGrade As DataGridView = Grade(f)
            Assert.True(oGrade.Enabled)
            oGrade.CurrentCell = oGrade.Rows(0).Cells("UNITARIO")
            Digitar(f, sValor)
            oGrade.CurrentCell = oGrade.Rows(0).Cells("DESCRICAO")
            Roteiro.Tecla(f, Keys.F8)
        End Sub

        ''' <summary>
        ''' The number typed wrong (1234 for 1243) and the unit price (10,00 for 12,00) are corrected:
        ''' the item's net value follows, and F12 moves the note and its item to the new number.
        ''' </summary>
        <Fact>
        Public Sub NotaCorrigidaEGravada()
            Abrir({Busca("1234"),
                   Tela(Sub(f)
                            Assert.Equal("DISTRIBUIDORA", Roteiro.Controle(Of TextBox)(f, "RelacionadoTextBox").Text)
                            Assert.Equal(10D, CDec(Grade(f).Rows(0).Cells("UNITARIO").Value))
                            CorrigirUnitario(f, "12")
                            Assert.Equal(120D, CDec(Grade(f).Rows(0).Cells("LIQUIDO").Value))
                            Roteiro.Controle(Of TextBox)(f, "NotaTextBox").Text = "1243"
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Diferença", "OK"),
                   Roteiro.Aviso("Nota Atualizada com Sucesso !"),
                   SairDaBusca,
                   Fechar},
                  Sub(p)
                      Assert.Equal(0, p.Executar("SELECT NRO_NOTA FROM TB_NOTA WHERE COD_LOJA = @LOJA AND NRO_NOTA = '1234'", "@LOJA", sLoja).Rows.Count)
                      With p.Executar("SELECT VLR_BASE, VLR_ICMS, NRO_SERIE, DTA_HRA_NOTA, DTA_EMISSAO FROM TB_NOTA WHERE COD_LOJA = @LOJA AND NRO_NOTA = '1243'", "@LOJA", sLoja).Rows(0)
                          Assert.Equal(120D, CDec(.Item("VLR_BASE")))
                          Assert.Equal("1", .Item("NRO_SERIE"))
                          Assert.Equal(dNota, CDate(.Item("DTA_HRA_NOTA")))
                          Assert.Equal(dNota.AddDays(-1), CDate(.Item("DTA_EMISSAO")))
                      End With
                      With p.Executar("SELECT VLR_ITEM, VLR_LIQUIDO, VLR_BASE, DTA_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND NRO_MOVIMENTACAO = '1243'", "@LOJA", sLoja).Rows(0)
                          Assert.Equal(12D, CDec(.Item("VLR_ITEM")))
                          Assert.Equal(120D, CDec(.Item("VLR_LIQUIDO")))
                          Assert.Equal(dNota, CDate(.Item("DTA_MOVIMENTACAO")))
                      End With
                  End Sub)
        End Sub

        ''' <summary>The carrier's CNPJ, typed on its tab, stays the document number typed, not a value with decimals.</summary>
        <Fact>
        Public Sub CnpjDoTransportadorFicaComoDigitado()
            Abrir({Busca("1234"),
                   Tela(Sub(f)
                            Dim oAbas As TabControl = Roteiro.Controle(Of TabControl)(f, "NotaTabControl")
                            Teclado.Clica(oAbas, oAbas.GetTabRect(oAbas.TabPages.IndexOfKey("TransTabPage")))
                            Dim oCnpj As TextBox = Roteiro.Controle(Of TextBox)(f, "CnpjCpfTransTextBox")
                            Teclado.Clica(oCnpj, oCnpj.ClientRectangle)
                            Teclado.Digita(f, "11222333000181")
                            Assert.Equal("11222333000181", oCnpj.Text)
                            f.DialogResult = DialogResult.Cancel
                        End Sub)},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>What the note and item 1234 hold after a run that must not have saved.</summary>
        Private Sub NadaGravado(ByVal p As Programa)
            With p.Executar("SELECT N.NRO_CNPJ, N.VLR_BASE, I.VLR_ITEM, I.VLR_LIQUIDO FROM TB_NOTA N, TB_ITENS_MOVIMENTACAO I " &
                            "WHERE N.COD_LOJA = @LOJA AND N.NRO_NOTA = '1234' AND I.COD_LOJA = N.COD_LOJA AND I.NRO_MOVIMENTACAO = N.NRO_NOTA", "@LOJA", sLoja).Rows(0)
                Assert.Equal("11222333000181", .Item("NRO_CNPJ"))
                Assert.Equal(100D, CDec(.Item("VLR_BASE")))
                Assert.Equal(10D, CDec(.Item("VLR_ITEM")))
                Assert.Equal(100D, CDec(.Item("VLR_LIQUIDO")))
            End With
        End Sub

        ''' <summary>The CNPJ/CPF is required: F12 without it asks for it and opens the header fields (F7); nothing is saved.</summary>
        <Fact>
        Public Sub SemCnpjPedeCnpjEAbreCabecalho()
            Abrir({Busca("1234"),
                   Tela(Sub(f)
                            CorrigirUnitario(f, "12")
                            Roteiro.Controle(Of TextBox)(f, "CnpjTextBox").Text = ""
                            Roteiro.Tecla(f, Keys.F12)
                            Assert.True(Roteiro.Controle(Of TextBox)(f, "CnpjTextBox").Enabled)
                            Assert.False(Roteiro.Controle(Of TextBox)(f, "DscProdutoTextBox").Enabled)
                            f.DialogResult = DialogResult.Cancel
                        End Sub),
                   Roteiro.Aviso("Informe  CNPJ\CPF Válido !")},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>A number changed to one the supplier's other note already has is refused after the totals check; nothing is saved.</summary>
        <Fact>
        Public Sub NumeroDeOutraNotaRecusado()
            Abrir({Busca("1234"),
                   Tela(Sub(f)
                            CorrigirUnitario(f, "12")
                            Roteiro.Controle(Of TextBox)(f, "NotaTextBox").Text = "5678"
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Diferença", "OK"),
                   Roteiro.Aviso("Número de Nota Já Existente."),
                   Tela(Sub(f) f.DialogResult = DialogResult.Cancel)},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>"Acerta" on the totals check sends the user back to the grid to fix the items; nothing is saved.</summary>
        <Fact>
        Public Sub AcertaVoltaParaOsItens()
            Abrir({Busca("1234"),
                   Tela(Sub(f)
                            CorrigirUnitario(f, "12")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Diferença", "Acerta"),
                   New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormSped001 AndAlso Grade(f).Enabled,
                                           .Faz = Sub(f)
                                                      Assert.False(Roteiro.Controle(Of Button)(f, "F12ConfirmaButton").Enabled)
                                                      f.DialogResult = DialogResult.Cancel
                                                  End Sub}},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>
        ''' A save the database refuses (a tax id longer than the note's column) shows the server's error and
        ''' leaves F12 for another try: the whole batch is rolled back, the note and its item unchanged.
        ''' </summary>
        <Fact>
        Public Sub GravacaoRecusadaNaoAlteraNada()
            Abrir({Busca("1234"),
                   Tela(Sub(f)
                            CorrigirUnitario(f, "12")
                            Roteiro.Controle(Of TextBox)(f, "CnpjTextBox").Text = "1122233300018199"
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Diferença", "OK"),
                   Roteiro.Aviso("truncated"),
                   Tela(Sub(f) f.DialogResult = DialogResult.Cancel)},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>A client's note is found through the client search and corrected the same way; it stays the client's.</summary>
        <Fact>
        Public Sub NotaDeClienteCorrigidaContinuaDoCliente()
            Abrir({Busca("1234", True),
                   Tela(Sub(f)
                            Assert.Equal("MERCADO BOM", Roteiro.Controle(Of TextBox)(f, "RelacionadoTextBox").Text)
                            CorrigirUnitario(f, "12")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Diferença", "OK"),
                   Roteiro.Aviso("Nota Atualizada com Sucesso !"),
                   SairDaBusca,
                   Fechar},
                  Sub(p)
                      Assert.Equal(sFab, p.Executar("SELECT COD_RELACIONA FROM TB_NOTA WHERE COD_LOJA = @LOJA AND NRO_NOTA = '1234'", "@LOJA", sLoja).Rows(0)(0))
                      Assert.Equal(120D, CDec(p.Executar("SELECT VLR_LIQUIDO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND NRO_MOVIMENTACAO = '1234' AND FLG_MOVIMENTACAO = 'V'", "@LOJA", sLoja).Rows(0)(0)))
                  End Sub, "C")
        End Sub

    End Class

End Namespace
