Imports System.Reflection
Imports Almevik
Imports FormMov001
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P048

    ''' <summary>
    ''' Stock movements as 060's FormEstoque opens them (FormInv006 with the user's four rights, ShowDialog):
    ''' an occurrence picked, products typed, F12 writes the movement into the stand-in.
    ''' </summary>
    Public Class MovimentacaoTests
        Implements IClassFixture(Of StandIn), IClassFixture(Of P008.Servico)

        Private ReadOnly oBanco As StandIn
        Private ReadOnly oServico As P008.Servico
        ' A store code of four characters at most (the other store adds D) that begins with a digit, as the
        ' program reads one: a code led by a letter is searched as a name.
        Private ReadOnly sLoja As String = "4" & Guid.NewGuid.GetHashCode.ToString("X8").Substring(0, 2)
        Private ReadOnly sProd As String = "48" & New Random().Next(10000000, 99999999).ToString

        Public Sub New(ByVal oFixture As StandIn, ByVal oServicoNFe As P008.Servico)
            oBanco = oFixture
            oServico = oServicoNFe
        End Sub

        Private Sub Abrir(ByVal bPermite As Boolean, ByVal aPassos() As Roteiro.Passo, ByVal verificar As Action(Of Programa), Optional ByVal preparar As Action(Of Programa) = Nothing)
            Using oPrograma As New Programa(oBanco, sLoja)
                ProPublicas.bMultiloja = False
                ProPublicas.sUser = "00001"
                Dim aAntes() As Object = {ProPublicas.sCodLoja, Auxiliares.Publicas.drEmpresa, ProPublicas.iCasasQtd, ProPublicas.iCasasVlr}
                Try
                    oPrograma.Executar("INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF, DTA_FATURAMENTO, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, NRO_CNPJ) VALUES (@LOJA, 'CENTRO', 'M', 'SP', '20240320', 3, 2, '11222333000181'), (@LOJA + 'D', 'BAIRRO ' + @LOJA, 'F', 'SP', '20240320', 3, 2, '11222333000262')", "@LOJA", sLoja)
                    oPrograma.Executar("INSERT INTO TB_OCORRENCIA_ESTOQUE (COD_OCORRENCIA_ESTOQUE, DSC_OCORRENCIA_ESTOQUE, TIP_OCORRENCIA_ESTOQUE, FLAG_OPERACAO, FLAG_PSICO) " &
                                       "VALUES (@C1, @D1, 'S', 'M', 'N'), (@C2, @D2, 'E', 'M', 'N'), (@C1 + 'T', 'TRANSF ' + @D1, 'S', 'T', 'N'), (@C2 + 'T', 'TRANSF ' + @D2, 'E', 'T', 'N')", "@C1", sLoja & "S", "@D1", "SAIDA " & sLoja, "@C2", sLoja & "E", "@D2", "ENTRADA " & sLoja)
                    oPrograma.Executar("IF NOT EXISTS (SELECT 1 FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '48') INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('48', 'MEDICAMENTOS')")
                    oPrograma.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@PROD, 'DIPIRONA 500MG', 'UN')", "@PROD", sProd)
                    oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES (@LOJA, @PROD, 10, 10, 15, 1, 30, 'A'), (@LOJA + 'D', @PROD, 10, 10, 15, 1, 0, 'A')",
                                       "@LOJA", sLoja, "@PROD", sProd)
                    If preparar IsNot Nothing Then preparar(oPrograma)
                    Auxiliares.Publicas.drEmpresa = oPrograma.Executar("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)
                    Using oForm As New FormInv006
                        oForm._strPermis.bEntrada = bPermite
                        oForm._strPermis.bSaida = bPermite
                        oForm._strPermis.bMovimentacao = bPermite
                        oForm._strPermis.bTransferencia = bPermite
                        Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                    End Using
                    verificar(oPrograma)
                Finally
                    ProPublicas.sUser = String.Empty
                    ProPublicas.sCodLoja = CStr(aAntes(0))
                    Auxiliares.Publicas.drEmpresa = CType(aAntes(1), DataRow)
                    ProPublicas.iCasasQtd = CInt(aAntes(2))
                    ProPublicas.iCasasVlr = CInt(aAntes(3))
                    ProPublicas.bMultiloja = False
                    oPrograma.Executar("DELETE FROM TB_EMPRESAS WHERE COD_LOJA IN (@LOJA, @LOJA + 'D') DELETE FROM TB_TRANSLOJA WHERE COD_LOJA_ORIGEM = @LOJA DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA DELETE FROM TB_MOVIMENTACAO WHERE COD_LOJA = @LOJA DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD " &
                                       "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD DELETE FROM TB_OCORRENCIA_ESTOQUE WHERE COD_OCORRENCIA_ESTOQUE LIKE @LOJA + '%' " &
                                       "DELETE FROM TB_NFE_CAD WHERE COD_LOJA = @LOJA DELETE FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @LOJA DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' OR DSC_SECAO = 'ESTOQUE'",
                                       "@LOJA", sLoja, "@PROD", sProd)
                End Try
            End Using
        End Sub

        ''' <summary>A private handler of the screen, called as its event calls it.</summary>
        Private Shared Sub Evento(ByVal oForm As Form, ByVal sMetodo As String, ByVal oControle As Object)
            oForm.GetType.GetMethod(sMetodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {oControle, EventArgs.Empty})
        End Sub

        ''' <summary>The occurrence chosen in the list and left (its Validated event).</summary>
        Private Shared Sub Ocorrencia(ByVal f As Form, ByVal sDsc As String)
            Dim oCombo As ComboBox = Roteiro.Controle(Of ComboBox)(f, "OcorrenciaComboBox")
            oCombo.Text = sDsc
            Evento(f, "OcorrenciaComboBox_Validated", oCombo)
        End Sub

        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormInv006 AndAlso Roteiro.Controle(Of ComboBox)(f, "OcorrenciaComboBox").Items.Count > 0, .Faz = acao}
        End Function

        ''' <summary>The occurrence, a history, the product by its code and its quantity typed, each field left with Enter up to the grid.</summary>
        Private Sub Lancar(ByVal f As Form, ByVal sOcorrencia As String, ByVal sQtde As String)
            Ocorrencia(f, sOcorrencia)
            Historico(f)
            Produto(f, sQtde)
        End Sub

        Private Sub Produto(ByVal f As Form, ByVal sQtde As String)
            Roteiro.Controle(Of TextBox)(f, "DescricaoTextBox").Text = sProd
            Roteiro.Tecla(Roteiro.Controle(Of TextBox)(f, "DescricaoTextBox"), Keys.Enter)
            Roteiro.Controle(Of TextBox)(f, "QtdeTextBox").Text = sQtde
            For Each sCampo In {"QtdeTextBox", "LoteTextBox", "PrecoTextBox", "DescontoTextBox", "AliquotaTextBox", "IndiceFiscalTextBox", "DespesasTextBox", "BaseSTTextBox"}
                If Roteiro.Controle(Of TextBox)(f, sCampo).Enabled Then Roteiro.Tecla(Roteiro.Controle(Of TextBox)(f, sCampo), Keys.Enter)
            Next
        End Sub

        ''' <summary>The history typed and left: the product fields open.</summary>
        Private Shared Sub Historico(ByVal f As Form)
            Dim oHist As TextBox = Roteiro.Controle(Of TextBox)(f, "HistoricoTextBox")
            oHist.Text = "AVARIA"
            Evento(f, "HistoricoTextBox_Validated", oHist)
        End Sub

        Private Shared Function Grade(ByVal f As Form) As DataGridView
            Return Roteiro.Controle(Of DataGridView)(f, "ProdMovDataGridView")
        End Function

        ''' <summary>The screen, emptied after a save, left.</summary>
        Private Shared ReadOnly Fechar As New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormInv006 AndAlso Grade(f).Rows.Count = 0, .Faz = Sub(f) f.DialogResult = DialogResult.Cancel}

        Private Function Estoque(ByVal p As Programa) As Decimal
            Return CDec(p.Executar("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD", "@LOJA", sLoja, "@PROD", sProd).Rows(0)(0))
        End Function

        ''' <summary>An exit by occurrence: 5 of the 30 in stock leave, the movement and its item are written.</summary>
        <Fact>
        Public Sub SaidaBaixaOEstoque()
            Abrir(True, {Tela(Sub(f)
                                  Lancar(f, "SAIDA " & sLoja, "5")
                                  Assert.Equal(1, Grade(f).Rows.Count)
                                  Roteiro.Tecla(f, Keys.F12)
                              End Sub),
                         Roteiro.Aviso("Confirma Movimentação ?", "Yes"),
                         Fechar},
                  Sub(p)
                      Assert.Equal(25D, Estoque(p))
                      With p.Executar("SELECT QTD_PEDIDO, QTD_ESTOQUE_ANTERIOR, FLG_OPERACAO, FLG_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD", "@LOJA", sLoja, "@PROD", sProd).Rows(0)
                          Assert.Equal(5D, CDec(.Item("QTD_PEDIDO")))
                          Assert.Equal(30D, CDec(.Item("QTD_ESTOQUE_ANTERIOR")))
                          Assert.Equal("S", .Item("FLG_OPERACAO"))
                          Assert.Equal("M", .Item("FLG_MOVIMENTACAO"))
                      End With
                      With p.Executar("SELECT DSC_MOVIMENTACAO, COD_USUARIO, COD_OCORRENCIA_ESTOQUE FROM TB_MOVIMENTACAO WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)
                          Assert.Equal("AVARIA", .Item("DSC_MOVIMENTACAO"))
                          Assert.Equal("00001", .Item("COD_USUARIO"))
                          Assert.Equal(sLoja & "S", .Item("COD_OCORRENCIA_ESTOQUE"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>An entry by occurrence: 4 units come in on top of the 30.</summary>
        <Fact>
        Public Sub EntradaSobeOEstoque()
            Abrir(True, {Tela(Sub(f)
                                  Lancar(f, "ENTRADA " & sLoja, "4")
                                  Roteiro.Tecla(f, Keys.F12)
                              End Sub),
                         Roteiro.Aviso("Confirma Movimentação ?", "Yes"),
                         Fechar},
                  Sub(p)
                      Assert.Equal(34D, Estoque(p))
                      Assert.Equal("E", p.Executar("SELECT FLG_OPERACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD", "@LOJA", sLoja, "@PROD", sProd).Rows(0)(0))
                  End Sub)
        End Sub

        ''' <summary>
        ''' A transfer to another store: the store picked from the list, 5 units leave this one's stock as a transfer item,
        ''' also of a product the other store has no stock row of.
        ''' </summary>
        <Theory, InlineData(True), InlineData(False)>
        Public Sub TransferenciaParaOutraLoja(ByVal bEstoqueNoDestino As Boolean)
            Abrir(True, {Tela(Sub(f)
                                  Ocorrencia(f, "TRANSF SAIDA " & sLoja)
                                  Historico(f)
                                  Roteiro.Controle(Of TextBox)(f, "CodigoTextBox").Text = "BAIRRO " & sLoja
                                  Roteiro.Tecla(Roteiro.Controle(Of TextBox)(f, "CodigoTextBox"), Keys.Enter)
                              End Sub),
                         Roteiro.Na(Of FormbrowsePrd)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter)),
                         Tela(Sub(f)
                                  Produto(f, "5")
                                  Roteiro.Tecla(f, Keys.F12)
                              End Sub),
                         Roteiro.Aviso("Confirma Movimentação ?", "Yes"),
                         Fechar},
                  Sub(p)
                      Assert.Equal(25D, Estoque(p))
                      With p.Executar("SELECT QTD_PEDIDO, FLG_MOVIMENTACAO, FLG_OPERACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD", "@LOJA", sLoja, "@PROD", sProd).Rows(0)
                          Assert.Equal(5D, CDec(.Item("QTD_PEDIDO")))
                          Assert.Equal("T", .Item("FLG_MOVIMENTACAO"))
                          Assert.Equal("S", .Item("FLG_OPERACAO"))
                      End With
                  End Sub,
                  Sub(p) If Not bEstoqueNoDestino Then p.Executar("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA + 'D'", "@LOJA", sLoja))
        End Sub

        ''' <summary>
        ''' A return of a received note (operation D), typed on the display once the screen is shown: the history, the
        ''' note's number, the product and 5 of its 10 units, Enter through the item's fields, F12. The return's item
        ''' keeps the note item's discount of 2,00, which the save reads from the return layout's column DESC (Mono
        ''' finds a grid column by name only in the case it was added with).
        ''' </summary>
        <Fact>
        Public Sub DevolucaoDaNotaLevaODesconto()
            Abrir(True, {New Roteiro.Passo With {
                             .Quando = Function(f) Tela(Nothing).Quando(f) AndAlso Roteiro.Mostrada(f),
                             .Faz = Sub(f)
                                        Ocorrencia(f, "DEVOLVE " & sLoja)
                                        Teclado.Tecla(f, "Return")
                                        Teclado.Digita(f, "AVARIA")
                                        Teclado.Tecla(f, "Return")
                                        Teclado.Digita(f, "789")
                                        Teclado.Tecla(f, "Return")
                                        Teclado.Digita(f, sProd)
                                        Teclado.Tecla(f, "Return")
                                        Teclado.Digita(f, "5")
                                        Teclado.Tecla(f, "Return", "Return", "Return", "Return", "Return", "Return", "Return", "Return")
                                        Teclado.Tecla(f, "F12")
                                    End Sub},
                         Roteiro.Aviso("Confirma Movimentação ?", "Yes"),
                         Fechar},
                  Sub(p)
                      With p.Executar("SELECT QTD_PEDIDO, VLR_DESC_TOTAL FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND FLG_MOVIMENTACAO = 'M'", "@LOJA", sLoja).Rows(0)
                          Assert.Equal(5D, CDec(.Item("QTD_PEDIDO")))
                          Assert.Equal(2D, CDec(.Item("VLR_DESC_TOTAL")))
                      End With
                  End Sub,
                  Sub(p) p.Executar("INSERT INTO TB_OCORRENCIA_ESTOQUE (COD_OCORRENCIA_ESTOQUE, DSC_OCORRENCIA_ESTOQUE, TIP_OCORRENCIA_ESTOQUE, FLAG_OPERACAO, FLAG_PSICO) VALUES (@LOJA + 'V', 'DEVOLVE ' + @LOJA, 'S', 'D', 'N') " &
                                    "INSERT INTO TB_NOTA (COD_LOJA, COD_RELACIONA, DTA_HRA_NOTA, NRO_CNPJ, NRO_NOTA, FLAG_SITUACAO) VALUES (@LOJA, 'F48', '20240319 10:00:00', '11222333000262', '789', 'F') " &
                                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, DSC_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_DESC_TOTAL) " &
                                    "VALUES (@LOJA, @PROD, '789', 'R', '20240319 10:00:00', 1, 'DIPIRONA 500MG', 10, 10, 2)", "@LOJA", sLoja, "@PROD", sProd))
        End Sub

        ''' <summary>An occurrence opened for editing (FormInsert with its row): its description typed over and F12 saves the change.</summary>
        <Fact>
        Public Sub OcorrenciaAlteradaGrava()
            Using oPrograma As New Programa(oBanco, sLoja)
                Try
                    oPrograma.Executar("INSERT INTO TB_OCORRENCIA_ESTOQUE (COD_OCORRENCIA_ESTOQUE, DSC_OCORRENCIA_ESTOQUE, TIP_OCORRENCIA_ESTOQUE, FLAG_OPERACAO, FLAG_PSICO) VALUES (@COD, 'QUEBRA', 'S', 'M', 'N')", "@COD", sLoja & "Q")
                    Using oForm As New FormInsert With {._sTipo = "O", ._sLoja = sLoja, ._drEmpresa = Auxiliares.Publicas.drEmpresa,
                                                        ._drHis = oPrograma.Executar("SELECT * FROM TB_OCORRENCIA_ESTOQUE WHERE COD_OCORRENCIA_ESTOQUE = @COD", "@COD", sLoja & "Q").Rows(0)}
                        Roteiro.Durante(Function() oForm.ShowDialog(),
                                        New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormInsert AndAlso Roteiro.Mostrada(f),
                                                                .Faz = Sub(f)
                                                                           Roteiro.Controle(Of TextBox)(f, "TextBox2").Select()
                                                                           Teclado.Tecla(f, "ctrl+a")
                                                                           Teclado.Digita(f, "QUEBRA NA LOJA")
                                                                           Teclado.Tecla(f, "F12")
                                                                       End Sub})
                    End Using
                    Assert.Equal("QUEBRA NA LOJA|S", String.Join("|", oPrograma.Executar("SELECT DSC_OCORRENCIA_ESTOQUE, TIP_OCORRENCIA_ESTOQUE FROM TB_OCORRENCIA_ESTOQUE WHERE COD_OCORRENCIA_ESTOQUE = @COD", "@COD", sLoja & "Q").Rows(0).ItemArray.Select(Function(o) o.ToString.Trim)))
                Finally
                    oPrograma.Executar("DELETE FROM TB_OCORRENCIA_ESTOQUE WHERE COD_OCORRENCIA_ESTOQUE = @COD", "@COD", sLoja & "Q")
                End Try
            End Using
        End Sub

        ''' <summary>The screen left as it stands.</summary>
        Private Shared ReadOnly Sair As Roteiro.Passo = Tela(Sub(f) f.DialogResult = DialogResult.Cancel)

        Private Sub NadaGravado(ByVal p As Programa)
            Assert.Equal(30D, Estoque(p))
            Assert.Equal(0, p.Executar("SELECT NRO_MOVIMENTACAO FROM TB_MOVIMENTACAO WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows.Count)
        End Sub

        ''' <summary>A transfer begun and left by F9 from the store field before a store is chosen: the screen closes, no store is asked for, nothing is written.</summary>
        <Fact>
        Public Sub TransferenciaAbandonadaPeloF9()
            Abrir(True, {Tela(Sub(f)
                                  Ocorrencia(f, "TRANSF SAIDA " & sLoja)
                                  Historico(f)
                                  Roteiro.Tecla(f, Keys.F9)
                              End Sub)},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>F12 with no product in the grid asks for one; nothing is written.</summary>
        <Fact>
        Public Sub SemProdutoNaoGrava()
            Abrir(True, {Tela(Sub(f)
                                  Ocorrencia(f, "SAIDA " & sLoja)
                                  Historico(f)
                                  Roteiro.Tecla(f, Keys.F12)
                              End Sub),
                         Roteiro.Aviso("Não Há Produto Informado !"),
                         Sair},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>A product sold by the unit can't move less than one: zero is refused and nothing reaches the grid.</summary>
        <Fact>
        Public Sub QuantidadeMenorQueUmaUnidadeRecusada()
            Dim iLinhas As Integer = -1
            Abrir(True, {Tela(Sub(f)
                                  Ocorrencia(f, "SAIDA " & sLoja)
                                  Historico(f)
                                  Roteiro.Controle(Of TextBox)(f, "DescricaoTextBox").Text = sProd
                                  Roteiro.Tecla(Roteiro.Controle(Of TextBox)(f, "DescricaoTextBox"), Keys.Enter)
                                  Roteiro.Controle(Of TextBox)(f, "QtdeTextBox").Text = "0,000"
                                  Roteiro.Tecla(Roteiro.Controle(Of TextBox)(f, "QtdeTextBox"), Keys.Enter)
                              End Sub),
                         Roteiro.Aviso("Quantidade Inválida."),
                         Tela(Sub(f)
                                  iLinhas = Grade(f).Rows.Count
                                  f.DialogResult = DialogResult.Cancel
                              End Sub)},
                  Sub(p)
                      Assert.Equal(0, iLinhas)
                      NadaGravado(p)
                  End Sub)
        End Sub

        Private Const ChaveDaOutraLoja As String = "35240311222333000262550010000004561000004567"

        ''' <summary>The other store's NF-e of 3 units of an item at 10,00 to this one, written to a file of its own.</summary>
        Private Shared Function XmlDaOutraLoja(ByVal sCodigo As String, ByVal sDescricao As String) As String
            Dim sXml As String = IO.Path.Combine(IO.Path.GetTempPath(), "nfe048_" & Guid.NewGuid.ToString("N") & ".xml")
            IO.File.WriteAllText(sXml, "<nfeProc><NFe><infNFe Id=""NFe" & ChaveDaOutraLoja & """><ide><mod>55</mod><serie>1</serie><nNF>456</nNF><dhEmi>2024-03-19T10:00:00-03:00</dhEmi></ide>" &
                "<emit><CNPJ>11222333000262</CNPJ><xNome>BAIRRO</xNome></emit><dest><CNPJ>11222333000181</CNPJ><xNome>CENTRO</xNome></dest>" &
                "<det nItem=""1""><prod><cProd>" & sCodigo & "</cProd><cEAN>" & sCodigo & "</cEAN><xProd>" & sDescricao & "</xProd><NCM>30049099</NCM><CFOP>5152</CFOP><uCom>UN</uCom><qCom>3.0000</qCom><vUnCom>10.00</vUnCom><vProd>30.00</vProd></prod>" &
                "<imposto><ICMS><ICMS00><orig>0</orig><CST>00</CST><vBC>30.00</vBC><pICMS>18.00</pICMS><vICMS>5.40</vICMS></ICMS00></ICMS></imposto></det>" &
                "<total><ICMSTot><vBC>30.00</vBC><vICMS>5.40</vICMS><vProd>30.00</vProd><vNF>30.00</vNF></ICMSTot></total></infNFe></NFe>" &
                "<protNFe><infProt><chNFe>" & ChaveDaOutraLoja & "</chNFe><cStat>100</cStat></infProt></protNFe></nfeProc>")
            Return sXml
        End Function

        ''' <summary>
        ''' The transfer entry picked and left for the history, as the user does (the XML step that its check
        ''' opens moves the focus on, which would check a list still holding it once more), "Entrada Via
        ''' Xml?" answered Yes and the file handed through 035's FormDown.
        ''' </summary>
        Private Function PeloXml(ByVal sXml As String) As Roteiro.Passo()
            Return {Tela(Sub(f)
                             Roteiro.Controle(Of ComboBox)(f, "OcorrenciaComboBox").Select()
                             Roteiro.Controle(Of ComboBox)(f, "OcorrenciaComboBox").Text = "TRANSF ENTRADA " & sLoja
                             Roteiro.Controle(Of TextBox)(f, "HistoricoTextBox").Select()
                         End Sub),
                    Roteiro.Aviso("Entrada Via Xml?", "Yes"),
                    Roteiro.Na(Of XmlDown.FormDown)(Sub(f)
                                                        Roteiro.Controle(Of TextBox)(f, "PesquisaTextBox").Text = sXml
                                                        Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                    End Sub)}
        End Function

        ''' <summary>The item listed with the note's quantity as received, F12 and its confirmation.</summary>
        Private Shared ReadOnly Receber As Roteiro.Passo() = {
            Tela(Sub(f)
                     Assert.Equal(1, Grade(f).Rows.Count)
                     Roteiro.Tecla(f, Keys.F12)
                 End Sub),
            Roteiro.Aviso("Confirma Movimentação de Entrada", "Yes"),
            Fechar}

        ''' <summary>The item's transfer entry written: 3 units, entry of a transfer.</summary>
        Private Sub EntradaGravada(ByVal p As Programa, ByVal sCodigo As String)
            With p.Executar("SELECT QTD_PEDIDO, FLG_MOVIMENTACAO, FLG_OPERACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD", "@LOJA", sLoja, "@PROD", sCodigo).Rows(0)
                Assert.Equal(3D, CDec(.Item("QTD_PEDIDO")))
                Assert.Equal("T", .Item("FLG_MOVIMENTACAO"))
                Assert.Equal("E", .Item("FLG_OPERACAO"))
            End With
        End Sub

        ''' <summary>
        ''' A transfer entry from the other store's NF-e (issuer a store of the chain, recipient this one):
        ''' 3 units come in on top of the 30.
        ''' </summary>
        <Fact>
        Public Sub EntradaPeloXmlDaOutraLoja()
            Dim sXml As String = XmlDaOutraLoja(sProd, "DIPIRONA 500MG")
            Try
                Abrir(True, PeloXml(sXml).Concat(Receber).ToArray,
                      Sub(p)
                          Assert.Equal(33D, Estoque(p))
                          EntradaGravada(p, sProd)
                      End Sub)
            Finally
                IO.File.Delete(sXml)
            End Try
        End Sub

        ''' <summary>
        ''' An item of the note that the store doesn't have: the master user is offered its register, 053's
        ''' FormPro001 opens with the note's code, description and cost (CadastroRecepcao); with its line
        ''' given, F12 saves it, and the note's item is read again and received.
        ''' </summary>
        <Fact>
        Public Sub ItemDesconhecidoCadastradoNaEntrada()
            Const sNovo As String = "7890480000019"
            Dim sXml As String = XmlDaOutraLoja(sNovo, "PARACETAMOL 750MG")
            Try
                Abrir(True, {Tela(Sub(f) ProPublicas.sUser = "ADMIN")}.Concat(PeloXml(sXml)).Concat({
                             Roteiro.Aviso("Não Localizado. " & vbNewLine & "Cadastra ?", "Yes"),
                             New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormPro001.FormPro001 AndAlso Roteiro.Controle(Of TextBox)(f, "CodigoTextBox").Text.Trim = sNovo,
                                                     .Faz = Sub(f)
                                                                Roteiro.Controle(Of Control)(f, "LinhaComboBox").Text = "MEDICAMENTOS"
                                                                Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                            End Sub},
                             Roteiro.Aviso("Campo Embalagem Esteja Informado Corretamente!", "OK"),
                             Roteiro.Na(Of FormPro001.FormPro001)(Sub(f) Roteiro.Controle(Of Button)(f, "F9Button").PerformClick()),
                             Roteiro.Aviso("Permitir Desconto na Venda ?", "No")}).Concat(Receber).ToArray,
                      Sub(p)
                          With p.Executar("SELECT B.DSC_PRODUTO, E.VALOR_COMPRA, E.QTA_ESTOQUE FROM TB_PRODUTO_BASICO B JOIN TB_PRODUTO_ESTOQUE E ON E.COD_PRODUTO = B.COD_PRODUTO WHERE B.COD_PRODUTO = @PROD AND E.COD_LOJA = @LOJA", "@PROD", sNovo, "@LOJA", sLoja).Rows(0)
                              Assert.Equal("PARACETAMOL 750MG", .Item("DSC_PRODUTO").ToString.Trim)
                              Assert.Equal(10D, CDec(.Item("VALOR_COMPRA")))
                              Assert.Equal(3D, CDec(.Item("QTA_ESTOQUE")))
                          End With
                          EntradaGravada(p, sNovo)
                      End Sub)
            Finally
                IO.File.Delete(sXml)
            End Try
        End Sub

        ''' <summary>
        ''' The collector's file through F6 (007's FormColetor for this store): in the store's entry layout
        ''' (0) its count of 4 is listed, and F12 there adds it to the 30 in stock.
        ''' </summary>
        <Fact>
        Public Sub ColetorSomaAContagemAoEstoque()
            Dim sArquivo As String = IO.Path.Combine(IO.Path.GetTempPath(), "coletor048_" & Guid.NewGuid.ToString("N") & ".txt")
            ' Code (13), date (5), history (10), quantity (11, with the store's three decimals), inventory (8), flag A at 47.
            IO.File.WriteAllText(sArquivo, sProd.PadRight(13) & "01/05" & "BALANCO".PadRight(10) & "00000004000" & Space(8) & "A" & vbCrLf)
            Try
                Abrir(True, {Tela(Sub(f)
                                      ProPublicas.Configuracao(Nothing, "COLETOR", "LayOut Entrada", "0", ProPublicas.ConfiguracaoEnum.ConfiguraçãoLocal,
                                                               String.Empty, sLoja, Auxiliares.Auxiliar.TipoConexao.ViaArquivoIni, "W")
                                      Roteiro.Tecla(f, Keys.F6)
                                  End Sub),
                             Roteiro.Na(Of CColetor.FormColetor)(Sub(f)
                                                                     Roteiro.Controle(Of TextBox)(f, "PesquisaTextBox").Text = sArquivo
                                                                     Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                                 End Sub),
                             Roteiro.Na(Of CColetor.FormVisualiza)(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                             Roteiro.Aviso("Confirma Alteração de Estoque ?", "Yes"),
                             Roteiro.Aviso("Movimentação Efetuada Com Sucesso !"),
                             Roteiro.Na(Of CColetor.FormColetor)(Sub(f) f.Close()),
                             Sair},
                      Sub(p) Assert.Equal(34D, Estoque(p)))
            Finally
                IO.File.Delete(sArquivo)
            End Try
        End Sub

        ''' <summary>
        ''' A user without the entry right picks an entry and leaves it for the history: refused once, and
        ''' nothing is written. (Called straight, the list's check leaves the list holding the focus, so the
        ''' check's own move to the history checks it again inside itself, and the refusal comes twice.)
        ''' </summary>
        <Fact>
        Public Sub EntradaSemPermissaoRecusada()
            Abrir(False, {Tela(Sub(f)
                                   Roteiro.Controle(Of ComboBox)(f, "OcorrenciaComboBox").Select()
                                   Roteiro.Controle(Of ComboBox)(f, "OcorrenciaComboBox").Text = "ENTRADA " & sLoja
                                   Roteiro.Controle(Of TextBox)(f, "HistoricoTextBox").Select()
                               End Sub),
                          Roteiro.Aviso("Não Tem Permissão Para Fazer Entrada"),
                          Sair},
                  AddressOf NadaGravado)
        End Sub

        ''' <summary>
        ''' The store set to issue its NF-e through the service stand-in, as P008's notes are: addresses of
        ''' both stores, today's billing, the service's settings, the series sSerie; an exit occurrence
        ''' with no flag (FormMovPrint's "other" note), a cancelling one, and the product's fiscal
        ''' operation, a return (CFOP 5202 of type D) with its PIS/COFINS CST.
        ''' </summary>
        Private Function ComNFe(ByVal sSerie As String) As Action(Of Programa)
            Return Sub(p)
                       p.Executar("UPDATE TB_EMPRESAS SET DSC_RAZAO_SOCIAL = DSC_LOJA + ' LTDA', DSC_ENDERECO = 'RUA DIREITA', DSC_BAIRRO = 'SE', DSC_MUNICIPIO = 'SAO PAULO', NRO_CEP = '01002000', " &
                                  "DSC_INSCRICAO_ESTADUAL = '110042490114', DSC_COMPLEMENTO = '', NRO_TELEFONE = '1133334444', DTA_FATURAMENTO = @HOJE WHERE COD_LOJA IN (@LOJA, @LOJA + 'D') " &
                                  "UPDATE TB_EMPRESAS SET DSC_MUNICIPIO = 'CAMPINAS', NRO_CEP = '13010000', DSC_INSCRICAO_ESTADUAL = 'ISENTO' WHERE COD_LOJA = @LOJA + 'D' " &
                                  "INSERT INTO TB_NFE_CAD (COD_LOJA, COD_NFE, DSC_NFE, STATUS_NFE) VALUES (@LOJA, 'I', 'InvoicyWS', 'A') " &
                                  "IF NOT EXISTS (SELECT NRO_CEP FROM TB_CEP WHERE NRO_CEP = '01002000') INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('01002000', 'RUA DIREITA', 'SAO PAULO', 'SP', '3550308') " &
                                  "IF NOT EXISTS (SELECT NRO_CEP FROM TB_CEP WHERE NRO_CEP = '13010000') INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('13010000', 'RUA BARAO', 'CAMPINAS', 'SP', '3509502') " &
                                  "IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SP') INSERT INTO TB_UF (UF, DSC_UF, COD_UF) VALUES ('SP', 'SAO PAULO', '35') " &
                                  "IF NOT EXISTS (SELECT COD_CFOP FROM TB_CFOP WHERE COD_CFOP = '5202') INSERT INTO TB_CFOP (COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP) VALUES ('5202', 'DEVOLUCAO', 'D', 'S') " &
                                  "IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = 'M8') INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO) VALUES ('M8', '30049099') " &
                                  "INSERT INTO TB_OPERACAO_FISCAL (COD_CLASSIFICACAO, IDE_CFOP, COD_TRIBUTACAO, PER_TRIBUTACAO, COD_SITUACAO, PER_SITUACAO, FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF, FLG_ESTADO, COD_ORIGEM, COD_LOJA, VLR_IPI, DSC_OPERACAO, COD_PIS, COD_COFINS) " &
                                  "SELECT 'M8', IDE_CFOP, 'T', 18, '000', 0, 'M', 'S', 'S', 'D', '0', @LOJA, 0, 'DEVOLUCAO', '49', '49' FROM TB_CFOP WHERE COD_CFOP = '5202' " &
                                  "UPDATE TB_PRODUTO_BASICO SET COD_CLASSIFICACAO = 'M8' WHERE COD_PRODUTO = @PROD " &
                                  "INSERT INTO TB_OCORRENCIA_ESTOQUE (COD_OCORRENCIA_ESTOQUE, DSC_OCORRENCIA_ESTOQUE, TIP_OCORRENCIA_ESTOQUE, FLAG_OPERACAO, FLAG_PSICO) VALUES (@LOJA + 'O', 'DEVOLUCAO ' + @LOJA, 'S', '', 'N'), (@LOJA + 'C', 'CANCELA ' + @LOJA, 'S', 'C', 'N')",
                                  "@LOJA", sLoja, "@PROD", sProd, "@HOJE", Date.Today)
                       ProPublicas.Configuracao(Nothing, "CONVENIO", "SERIE", sSerie, ProPublicas.ConfiguracaoEnum.Loja, , sLoja, Auxiliares.Auxiliar.TipoConexao.Local, "W")
                       ProPublicas.Configuracao(Nothing, "CONVENIO", "MODELO", "55", ProPublicas.ConfiguracaoEnum.Loja, , sLoja, Auxiliares.Auxiliar.TipoConexao.Local, "W")
                       ' The store values its stock movements at the sale price.
                       ProPublicas.Configuracao(Nothing, "ESTOQUE", "TIPO DE VALOR NA MOVIMENTACAO", "V", , String.Empty, sLoja, Auxiliares.Auxiliar.TipoConexao.Geral, "W")
                       Auxiliares.Publicas.objINI.VarIni("NFe Geral", "Habilitar Emissao de NFe", "S", IO.Path.Combine(CurDir(), "online.ini"), "W")
                       Auxiliares.Publicas.objINI.VarIni("NFe Emitente DSV", "CRT", "3", IO.Path.Combine(CurDir(), "online.ini"), "W")
                       oServico.Configura("CHAVE01")
                       ClassNota.ClassPublicas._sININTFG = IO.Path.Combine(CurDir(), "NOTAS.INI")
                   End Sub
        End Function

        ''' <summary>
        ''' 5 units leave by the unflagged exit occurrence; F7 opens its note screen (FormMovPrint), where
        ''' the occurrence's Nota is asked for the other store (FormPesquisa), for any period (F9 in
        ''' FormDat002), the returned note is referenced (FormReferencia) and 008's GravaNotaFiscal has it
        ''' authorised; the DANFE is not printed.
        ''' </summary>
        Private Function NotaDaSaida() As Roteiro.Passo()
            Return {Tela(Sub(f)
                             Lancar(f, "DEVOLUCAO " & sLoja, "5")
                             Roteiro.Tecla(f, Keys.F12)
                         End Sub),
                    Roteiro.Aviso("Confirma Movimentação ?", "Yes"),
                    New Roteiro.Passo With {.Quando = Fechar.Quando, .Faz = Sub(f) Roteiro.Tecla(f, Keys.F7)},
                    Roteiro.Na(Of FormMovPrint)(Sub(f)
                                                    Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "OcorDataGridView")
                                                    oGrade.CurrentCell = oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("CODIGO").Value) = sLoja & "O").Cells(0)
                                                    Roteiro.Tecla(oGrade, Keys.Enter)
                                                End Sub),
                    Roteiro.Aviso("Movimento De Estoque", "Yes"),
                    Roteiro.Na(Of FormPesquisa)(Sub(f)
                                                    Roteiro.Controle(Of RadioButton)(f, "LojaRadioButton").Checked = True
                                                    Roteiro.Controle(Of TextBox)(f, "DescricaoTextBox").Text = "BAIRRO " & sLoja
                                                    Roteiro.Tecla(Roteiro.Controle(Of TextBox)(f, "DescricaoTextBox"), Keys.Enter)
                                                End Sub),
                    Roteiro.Na(Of FormDat002)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                    Roteiro.Na(Of FormReferencia)(Sub(f)
                                                      Roteiro.Controle(Of TextBox)(f, "NotaTextBox").Text = "456"
                                                      Roteiro.Controle(Of TextBox)(f, "SerieTextBox").Text = "1"
                                                      Roteiro.Controle(Of MaskedTextBox)(f, "EmissaoMaskedTextBox").Text = "19/03/2024"
                                                      Roteiro.Controle(Of MaskedTextBox)(f, "ChaveMaskedTextBox").Text = ChaveDaOutraLoja
                                                      Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                  End Sub),
                    Roteiro.Aviso("Autorizado o uso da NF-e", "Cancel")}
        End Function

        ''' <summary>The note's row: number, key and situation.</summary>
        Private Function NotaEmitida(ByVal p As Programa) As DataRow
            Return p.Executar("SELECT NRO_NOTA, KEY_ELETRONICA, FLAG_SITUACAO FROM TB_NOTA WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)
        End Function

        ''' <summary>The return's NF-e authorised by the service, its XML kept, and the movement stamped with its number.</summary>
        <Fact>
        Public Sub NotaDeDevolucaoAutorizada()
            Dim sNotasIni As String = ClassNota.ClassPublicas._sININTFG
            Try
                Abrir(True, NotaDaSaida().Concat({Sair}).ToArray,
                      Sub(p)
                          Assert.Equal(25D, Estoque(p))
                          Dim sChave As String = NotaEmitida(p)("KEY_ELETRONICA").ToString.Trim
                          Assert.Equal(44, sChave.Length)
                          Dim sXml As String = IO.File.ReadAllText(IO.Path.Combine(CurDir(), "NFE", sChave & "-nfeProc.xml"))
                          Assert.Contains("<cStat>100</cStat>", sXml)
                          Assert.Contains("<CFOP>5202</CFOP>", sXml)
                          Assert.Contains("<finNFe>4</finNFe>", sXml)
                          Assert.Equal(NotaEmitida(p)("NRO_NOTA").ToString.Trim, p.Executar("SELECT NRO_NOTA FROM TB_MOVIMENTACAO WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)(0).ToString.Trim)
                      End Sub, ComNFe("2"))
            Finally
                ClassNota.ClassPublicas._sININTFG = sNotasIni
            End Try
        End Sub

        ''' <summary>
        ''' That note cancelled from the movement screen, as 048 does it: the cancelling occurrence, the
        ''' note's number and Enter typed on the screen, which keeps the keyboard while the wait box
        ''' opens, confirmed without a stock return; the service
        ''' (clsInvoicy.Executar_ADM) registers the cancellation, the note is marked cancelled and the
        ''' stock stays as the exit left it.
        ''' </summary>
        <Fact>
        Public Sub NotaDaMovimentacaoCancelada()
            Dim sNotasIni As String = ClassNota.ClassPublicas._sININTFG
            Dim sNota As String = Nothing
            Try
                Abrir(True, NotaDaSaida().Concat({
                      Tela(Sub(f)
                               Using oCmd As New SqlClient.SqlCommand("SELECT NRO_NOTA FROM TB_NOTA WHERE COD_LOJA = @LOJA", CType(Conexao.GenericCommand.GenericConnection, SqlClient.SqlConnection))
                                   oCmd.Parameters.AddWithValue("@LOJA", sLoja)
                                   sNota = CStr(oCmd.ExecuteScalar).Trim
                               End Using
                               Ocorrencia(f, "CANCELA " & sLoja)
                               Historico(f)
                               Roteiro.Controle(Of TextBox)(f, "CodigoTextBox").Text = sNota
                               Roteiro.Controle(Of TextBox)(f, "CodigoTextBox").Select()
                               Teclado.Envia(f, "Return")
                           End Sub),
                      Roteiro.Aviso("Cancelamento de Nota SEM Movimentação de Estoque ?", "Yes"),
                      Roteiro.Aviso("Confirma Mesmo Assim ?", "Yes"),
                      Roteiro.Aviso("OBS: Cancelamento sem Baixa de Estoque !"),
                      Sair}).ToArray,
                      Sub(p)
                          Assert.Equal("C", NotaEmitida(p)("FLAG_SITUACAO").ToString)
                          Assert.Equal(25D, Estoque(p))
                          Assert.Contains("<tpEvento>110111</tpEvento>", IO.File.ReadAllText(IO.Directory.GetFiles(IO.Path.Combine(CurDir(), "NFE"), "canc-*.xml").Single))
                      End Sub, ComNFe("3"))
            Finally
                ClassNota.ClassPublicas._sININTFG = sNotasIni
            End Try
        End Sub

        ''' <summary>
        ''' A cancelled note's products back in stock: each return of the day adds to the one manual stock-info row not
        ''' yet sent, and a row already sent keeps its quantity.
        ''' </summary>
        <Fact>
        Public Sub DevolucoesDoDiaSomamNaMesmaInformacao()
            Using p As New Programa(oBanco, sLoja)
                Try
                    p.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@PROD, 'DIPIRONA 500MG', 'UN')", "@PROD", sProd)
                    p.Executar("INSERT INTO TB_INFO_ESTOQUE (COD_PRODUTO, FLG_MOVIMENTACAO, QTA_INFO_ESTOQUE, FLG_INFO_ESTOQUE, FLG_STATUS, COD_LOJA, DTA_INFO_ESTOQUE, COD_USUARIO, DTA_DOWN) " &
                               "VALUES (@PROD, 'E', 7, 'M', 'A', @LOJA, CAST(CONVERT(DATE, GETDATE()) AS DATETIME), '00001', GETDATE())", "@PROD", sProd, "@LOJA", sLoja)
                    p.Executar(CommandMovimentacao.VoltaEstoque(sLoja, sProd, "S", 2D, "00001"))
                    p.Executar(CommandMovimentacao.VoltaEstoque(sLoja, sProd, "S", 3D, "00001"))
                    Dim dt As DataTable = p.Executar("SELECT QTA_INFO_ESTOQUE FROM TB_INFO_ESTOQUE WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD ORDER BY DTA_DOWN DESC", "@PROD", sProd, "@LOJA", sLoja)
                    Assert.Equal({7D, 5D}, dt.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))).ToArray)
                Finally
                    p.Executar("DELETE FROM TB_INFO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProd)
                End Try
            End Using
        End Sub

    End Class

End Namespace
