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

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Store 251, a pharmacy (COD_RAMO F), as the screen reads it from drEmpresa, with its decimals
        ''' taken from that row as the program's start takes them (an earlier screen may have left 0).
        ''' </summary>
        Private Sub Abrir(ParamArray aPassos() As Roteiro.Passo)
            Abrir(Nothing, Nothing, aPassos)
        End Sub

        ''' <summary>With the store's data prepared first, and what the screen wrote checked after it closes.</summary>
        Private Sub Abrir(ByVal preparar As Action(Of Programa), ByVal verificar As Action(Of Programa), ParamArray aPassos() As Roteiro.Passo)
            Dim bMultiloja As Boolean = ProPublicas.bMultiloja
            Dim sUser As String = ProPublicas.sUser
            Dim sCodLoja As String = ProPublicas.sCodLoja
            Dim drEmpresa As DataRow = Auxiliares.Publicas.drEmpresa
            Dim iCasasQtd As Integer = ProPublicas.iCasasQtd
            Dim iCasasVlr As Integer = ProPublicas.iCasasVlr
            ProPublicas.bMultiloja = False
            ProPublicas.sUser = "00025"
            Try
                Using oProg As New Programa(oBanco, "251")
                    oProg.Executar("DELETE FROM TB_EMPRESAS WHERE COD_LOJA = '251' " &
                                   "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, COD_RAMO, UF, DTA_FATURAMENTO, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR) VALUES ('251', 'CENTRO', 'M', 'F', 'SP', '20240320', 2, 2)")
                    Auxiliares.Publicas.drEmpresa = oProg.Executar("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '251'").Rows(0)
                    ProPublicas.iCasasQtd = CInt(Auxiliares.Publicas.drEmpresa("IDE_CASAS_QUANTIDADE"))
                    ProPublicas.iCasasVlr = CInt(Auxiliares.Publicas.drEmpresa("IDE_CASAS_VALOR"))
                    If preparar IsNot Nothing Then preparar(oProg)
                    ' The steps wait for the screen's first showing: Mono shows it before its Load ends, and a key
                    ' pressed then would meet the fields that Load is still clearing.
                    Dim oTela As New CpaRec001.FormRecPen()
                    Dim bMostrada As Boolean = False
                    AddHandler oTela.Shown, Sub() bMostrada = True
                    Roteiro.Durante(Function() oTela.ShowDialog(), {New Roteiro.Passo With {.Quando = Function(f) bMostrada, .Faz = Sub(f)
                                                                                                                                  End Sub}}.Concat(aPassos).ToArray())
                    If verificar IsNot Nothing Then verificar(oProg)
                End Using
            Finally
                ProPublicas.bMultiloja = bMultiloja
                ProPublicas.sUser = sUser
                ProPublicas.sCodLoja = sCodLoja
                Auxiliares.Publicas.drEmpresa = drEmpresa
                ProPublicas.iCasasQtd = iCasasQtd
                ProPublicas.iCasasVlr = iCasasVlr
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

        ''' <summary>
        ''' A note typed by hand (no order ticked, no XML chosen): Enter on its number with the access key blank
        ''' proposes one whose year and month (its 3rd to 6th digits) are those of the entry date, today.
        ''' </summary>
        <Fact>
        Public Sub ChaveDaNotaDigitadaTemAnoEMesDaEntrada()
            Dim sChave As String = String.Empty
            Abrir(Sub(p) Preparar(p, {}),
                  Sub(p) Assert.Equal(Date.Today.ToString("yyMM"), sChave.Substring(2, 4)),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f)
                                                        Campo(f, "FabricanteTextBox").Text = "DISTRIB"
                                                        Roteiro.Tecla(Campo(f, "FabricanteTextBox"), Keys.Enter)
                                                    End Sub),
                  Roteiro.Aviso("Informa Valores de Cadastro ?", "No"),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(Campo(f, "InscricaoTextBox"), Keys.Enter)),
                  Roteiro.Na(Of CpaRec001.FormPedido)(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                  Roteiro.Na(Of XmlDown.FormDown)(Sub(f) Roteiro.Controle(Of Button)(f, "F9Button").PerformClick()),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f)
                                                        Roteiro.Tecla(f, Keys.F6)
                                                        Campo(f, "NotaTextBox").Text = "1234"
                                                        Roteiro.Tecla(Campo(f, "NotaTextBox"), Keys.Enter)
                                                        sChave = Campo(f, "ChaveTextBox").Text
                                                        Roteiro.Tecla(f, Keys.F9)
                                                    End Sub),
                  Roteiro.Aviso("Abandona a Recepção da Nota ?", "Yes"),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Roteiro.Aviso("Cnpj/Cpf Inválido", "Yes"))
        End Sub

        ''' <summary>The note, its additional text as the supplier wrote it (an apostrophe in a town's name), each item at its own price, the stock (10 + 4, 6 + 3), the order finished and attended, the payable of its installment, of that order.</summary>
        Private Shared Sub NotaGravada(ByVal p As Programa)
            Assert.Equal(14D, CDec(p.Executar("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '251' AND COD_PRODUTO = '7890000000251'").Rows(0)(0)))
            Assert.Equal(9D, CDec(p.Executar("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '251' AND COD_PRODUTO = '7890000000252'").Rows(0)(0)))
            With p.Executar("SELECT NRO_NOTA, COD_RELACIONA, KEY_ELETRONICA, DSC_ADICIONAL FROM TB_NOTA WHERE COD_LOJA = '251'").Rows(0)
                Assert.Equal("1234", .Item("NRO_NOTA").ToString.Trim)
                Assert.Equal("F251", .Item("COD_RELACIONA").ToString.Trim)
                Assert.Equal("35240344555666000181550010000012341000012345", .Item("KEY_ELETRONICA").ToString.Trim)
                Assert.Equal("ENTREGA EM SANTA BARBARA D'OESTE", .Item("DSC_ADICIONAL").ToString.Trim)
            End With
            With p.Executar("SELECT QTD_PEDIDO, VLR_ITEM, FLG_OPERACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '251' AND COD_PRODUTO = '7890000000251'").Rows(0)
                Assert.Equal(4D, CDec(.Item("QTD_PEDIDO")))
                Assert.Equal(2.5D, CDec(.Item("VLR_ITEM")))
                Assert.Equal("E", .Item("FLG_OPERACAO").ToString)
            End With
            With p.Executar("SELECT QTD_PEDIDO, VLR_ITEM FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '251' AND COD_PRODUTO = '7890000000252'").Rows(0)
                Assert.Equal(3D, CDec(.Item("QTD_PEDIDO")))
                Assert.Equal(4.5D, CDec(.Item("VLR_ITEM")))
            End With
            Assert.Equal("F", p.Executar("SELECT STATUS_PEDIDO FROM TB_PEDIDO WHERE COD_LOJA = '251'").Rows(0)(0))
            ' The order held none of the product: the 4 received are over it, and nothing is left pending (never less than 0).
            With p.Executar("SELECT QTA_ATENDIDA, QTA_PENDENTE FROM TB_PEDIDO_PRODUTO WHERE COD_LOJA = '251' AND COD_PRODUTO = '7890000000251'").Rows(0)
                Assert.Equal(4D, CDec(.Item("QTA_ATENDIDA")))
                Assert.Equal(0D, CDec(.Item("QTA_PENDENTE")))
            End With
            With p.Executar("SELECT NRO_TITULO_FINANCEIRO, VLR_TITULO, FLG_CTA, DTA_VENCIMENTO, NRO_DOCUMENTO_PAGO FROM TB_TITULO_FINANCEIRO WHERE COD_LOJA = '251' AND COD_RELACIONADO = 'F251'").Rows(0)
                Assert.Equal("1234", .Item("NRO_TITULO_FINANCEIRO").ToString.Trim)
                Assert.Equal(23.5D, CDec(.Item("VLR_TITULO")))
                Assert.Equal("P", .Item("FLG_CTA").ToString)
                Assert.Equal(New Date(2024, 4, 18), CDate(.Item("DTA_VENCIMENTO")).Date)
                Assert.Equal(p.Executar("SELECT NRO_PEDIDO FROM TB_PEDIDO WHERE COD_LOJA = '251'").Rows(0)(0).ToString.Trim, .Item("NRO_DOCUMENTO_PAGO").ToString.Trim)
            End With
        End Sub

        ''' <summary>
        ''' The supplier's note received: the supplier, its order 25001 (of the lines given, product:quantity)
        ''' ticked in FormPedido or none, the supplier's XML of the items given (product:quantity:unit value,
        ''' one installment of their total) handed through 035's FormDown and read into the note, then F12;
        ''' iNotas such notes, numbered from 1234, one after the other on the screen; antes runs before it opens.
        ''' </summary>
        Private Sub Receber(ByVal bPedido As Boolean, ByVal aLinhas As String(), ByVal aItens As String(), ByVal verificar As Action(Of Programa), Optional ByVal iNotas As Integer = 1, Optional ByVal antes As Action = Nothing)
            Dim sDets As String = String.Empty, dTotal As Decimal = 0
            For Each sItem As String In aItens
                Dim a As String() = sItem.Split(":"c)
                sDets &= "<det><prod><cProd>A</cProd><cEAN>" & a(0) & "</cEAN><CFOP>1102</CFOP><qCom>" & a(1) & "</qCom><vUnCom>" & a(2) & "</vUnCom></prod><imposto><ICMS/></imposto></det>"
                dTotal += Decimal.Parse(a(1), Globalization.CultureInfo.InvariantCulture) * Decimal.Parse(a(2), Globalization.CultureInfo.InvariantCulture)
            Next
            Dim sTotal As String = dTotal.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
            Dim aXml As String() = Enumerable.Range(1234, iNotas).Select(Function(iNota)
                                                                            Dim sXml As String = IO.Path.Combine(IO.Path.GetTempPath(), "nfe025_" & Guid.NewGuid.ToString("N") & ".xml")
                                                                            IO.File.WriteAllText(sXml, "<nfeProc><NFe><infNFe Id=""NFe352403445556660001815500100000" & iNota & "1000012345""><ide><mod>55</mod><serie>1</serie><nNF>" & iNota & "</nNF><dhEmi>2024-03-18T10:00:00-03:00</dhEmi></ide>" &
                "<emit><CNPJ>44555666000181</CNPJ><xNome>DISTRIBUIDORA</xNome><IE>111222333</IE><enderEmit><UF>SP</UF></enderEmit></emit><dest><CNPJ>11222333000181</CNPJ><xNome>CENTRO</xNome></dest>" & sDets &
                "<total><ICMSTot><vProd>" & sTotal & "</vProd><vDesc>0</vDesc><vST>0</vST><vIPI>0</vIPI><vFrete>0</vFrete><vOutro>0</vOutro></ICMSTot></total>" &
                "<cobr><dup><nDup>001</nDup><dVenc>2024-04-18</dVenc><vDup>" & sTotal & "</vDup></dup></cobr><infAdic><infCpl>ENTREGA EM SANTA BARBARA D'OESTE</infCpl></infAdic></infNFe></NFe></nfeProc>")
                                                                            Return sXml
                                                                        End Function).ToArray
            Try
                Abrir(Sub(p)
                          Preparar(p, aLinhas)
                          If antes IsNot Nothing Then antes()
                      End Sub,
                      verificar,
                      aXml.SelectMany(Function(sXml) Nota(bPedido, sXml)).Concat({
                      Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                      Roteiro.Aviso("Cnpj/Cpf Inválido", "Yes")}).ToArray)
            Finally
                For Each sXml As String In aXml
                    IO.File.Delete(sXml)
                Next
            End Try
        End Sub

        ''' <summary>Supplier F251 (DISTRIBUIDORA), the two products in store 251, and its order 25001 of the lines given (product:quantity), with what earlier tests left of them gone.</summary>
        Private Shared Sub Preparar(ByVal p As Programa, ByVal aLinhas As String())
            p.Executar("DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = 'F251' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('7890000000251', '7890000000252') DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('7890000000251', '7890000000252') DELETE FROM TB_PEDIDO WHERE COD_LOJA = '251' DELETE FROM TB_PEDIDO_PRODUTO WHERE COD_LOJA = '251' " &
                       "DELETE FROM TB_NOTA WHERE COD_LOJA = '251' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '251' DELETE FROM TB_TITULO_FINANCEIRO WHERE COD_LOJA = '251' " &
                       "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, CNPJCPF, INSCRICAO_ESTADUAL, UF, STATUS_FABRICANTE, COD_TIPO_FABRICANTE) VALUES ('F251', 'DISTRIBUIDORA', 'DISTRIBUIDORA LTDA', '44555666000181', '111222333', 'SP', 'A', 'F') " &
                       "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES ('7890000000251', 'DIPIRONA 500MG', 'UN'), ('7890000000252', 'PARACETAMOL 750MG', 'UN') " &
                       "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('251', '7890000000251', 2, 2, 5, 1, 10, 'A'), ('251', '7890000000252', 4, 4, 7.25, 1, 6, 'A') " &
                       "INSERT INTO TB_PEDIDO (COD_LOJA, COD_RELACIONA, FLAG_RELACIONA, NRO_PEDIDO, STATUS_PEDIDO, DTA_EMISSAO, VLR_BRUTO, VLR_LIQUIDO) VALUES ('251', 'F251', 'F', '25001', 'G', '20240315', 23.5, 23.5)")
            For Each sLinha As String In aLinhas
                p.Executar("INSERT INTO TB_PEDIDO_PRODUTO (COD_PRODUTO, DSC_PRODUTO, NRO_LINDT, IDE_PEDIDO, QTA_ATENDIDA, QTA_EMBALAGEM, QTA_PEDIDA, QTA_PENDENTE, STATUS_PEDIDO_PRODUTO, VLR_DESC1, VLR_DESC2, VLR_DESC3, VLR_VENDA, NRO_PEDIDO, COD_LOJA, NRO_CFOP) " &
                           "SELECT @PROD, 'PRODUTO', '001', IDE_PEDIDO, 0, 1, @QTD, @QTD, 'G', 0, 0, 0, 2, '25001', '251', '1102' FROM TB_PEDIDO WHERE COD_LOJA = '251'", "@PROD", sLinha.Split(":"c)(0), "@QTD", CDec(sLinha.Split(":"c)(1)))
            Next
        End Sub

        ''' <summary>One note on the screen: the supplier, order 25001 ticked or not, the XML sXml read, then F12.</summary>
        Private Shared Function Nota(ByVal bPedido As Boolean, ByVal sXml As String) As Roteiro.Passo()
            Return {
                      Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f)
                                                            Campo(f, "FabricanteTextBox").Text = "DISTRIB"
                                                            Roteiro.Tecla(Campo(f, "FabricanteTextBox"), Keys.Enter)
                                                        End Sub),
                      Roteiro.Aviso("Informa Valores de Cadastro ?", "No"),
                      Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(Campo(f, "InscricaoTextBox"), Keys.Enter)),
                      Roteiro.Na(Of CpaRec001.FormPedido)(Sub(f)
                                                              Roteiro.Controle(Of DataGridView)(f, "PedidosDataGridView").Rows(0).Cells("Marca").Value = bPedido
                                                              Roteiro.Tecla(f, Keys.F12)
                                                          End Sub),
                      Roteiro.Na(Of XmlDown.FormDown)(Sub(f)
                                                          Campo(f, "PesquisaTextBox").Text = sXml
                                                          Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                      End Sub),
                      Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f)
                                                              ' The XML leaves the screen on its financial tab: F6 goes back to the note, whose F12 saves.
                                                              Roteiro.Tecla(f, Keys.F6)
                                                              Roteiro.Tecla(f, Keys.F12)
                                                          End Sub),
                      Roteiro.Aviso("Nota Gravada !")}
        End Function

        ''' <summary>
        ''' Against an order of no lines: two items, 4 units at 2,50 where the product cost 2,00 and 3 at
        ''' 4,50 where it cost 4,00, each valued on its own row at the note's price; F12 saves the note, its
        ''' items, the order's lines, the stock and the payable.
        ''' </summary>
        <Fact>
        Public Sub NotaDoFornecedorRecebida()
            Receber(True, {}, {"7890000000251:4.0000:2.50", "7890000000252:3.0000:4.50"}, AddressOf NotaGravada)
        End Sub

        ''' <summary>The same note with no order chosen: its own order, headed "RECEPÇÃO", is made and finished with it.</summary>
        <Fact>
        Public Sub NotaSemPedidoGravada()
            Receber(False, {}, {"7890000000251:4.0000:2.50", "7890000000252:3.0000:4.50"},
                    Sub(p)
                        p.Executar("DELETE FROM TB_PEDIDO WHERE NRO_PEDIDO = '25001'")
                        NotaGravada(p)
                        Assert.Equal("RECEPÇÃO", p.Executar("SELECT DSC_CABECARIO FROM TB_PEDIDO WHERE COD_LOJA = '251'").Rows(0)(0).ToString.Trim)
                    End Sub)
        End Sub

        ''' <summary>
        ''' After an order's delivery date confirmed in 081's date box (023's FormEntrega, as the order's F12 opens
        ''' it), which leaves the culture as it found it: the note is entered today, and a second note of the same
        ''' products is saved too.
        ''' </summary>
        <Fact>
        Public Sub NotasRecebidasDepoisDaDataDoPedido()
            Receber(False, {}, {"7890000000251:4.0000:2.50", "7890000000252:3.0000:4.50"},
                    Sub(p) Assert.Equal({Date.Today, Date.Today}, p.Executar("SELECT DTA_HRA_NOTA FROM TB_NOTA WHERE COD_LOJA = '251' ORDER BY NRO_NOTA").Rows.Cast(Of DataRow).Select(Function(r) CDate(r(0)).Date)),
                    2, Sub() Roteiro.Durante(Function() New CpaAut001.FormEntrega().ShowDialog(),
                                            Roteiro.Na(Of CpaAut001.FormEntrega)(Sub(f)
                                                                                    Roteiro.Controle(Of Control)(f, "TEditData").Text = "30/03/2024"
                                                                                    Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                                                End Sub)))
        End Sub

        ''' <summary>
        ''' Order 25001 of 20 DIPIRONA and 15 PARACETAMOL received in part (20 and 10): its lines keep what
        ''' was ordered, with what came and what is pending, and the 5 missing are ordered anew, "AUTOMÁTICO".
        ''' </summary>
        <Fact>
        Public Sub PedidoRecebidoEmParte()
            Receber(True, {"7890000000251:20", "7890000000252:15"}, {"7890000000251:20.0000:2.50", "7890000000252:10.0000:4.50"},
                    Sub(p)
                        Assert.Equal(30D, CDec(p.Executar("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '251' AND COD_PRODUTO = '7890000000251'").Rows(0)(0)))
                        Assert.Equal(16D, CDec(p.Executar("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '251' AND COD_PRODUTO = '7890000000252'").Rows(0)(0)))
                        ' The order's lines came in before the note: its items take the note's CFOP.
                        Assert.Equal({"1102"}, p.Executar("SELECT DISTINCT NRO_CFOP FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '251'").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Trim).ToArray())
                        Dim dtLinhas As DataTable = p.Executar("SELECT QTA_PEDIDA, QTA_ATENDIDA, QTA_PENDENTE FROM TB_PEDIDO_PRODUTO WHERE NRO_PEDIDO = '25001' ORDER BY COD_PRODUTO")
                        Assert.Equal({20D, 20D, 0D, 15D, 10D, 5D}, dtLinhas.Rows.Cast(Of DataRow).SelectMany(Function(r) r.ItemArray.Select(Function(o) CDec(o))).ToArray())
                        With p.Executar("SELECT P.DSC_CABECARIO, P.STATUS_PEDIDO, I.COD_PRODUTO, I.QTA_PEDIDA, I.STATUS_PEDIDO_PRODUTO FROM TB_PEDIDO P INNER JOIN TB_PEDIDO_PRODUTO I ON I.IDE_PEDIDO = P.IDE_PEDIDO WHERE P.COD_LOJA = '251' AND P.NRO_PEDIDO <> '25001'")
                            Assert.Equal(1, .Rows.Count)
                            Assert.Equal({"AUTOMÁTICO", "G", "7890000000252", "5", "G"}, .Rows(0).ItemArray.Select(Function(o) If(TypeOf o Is String, o.ToString.Trim, CDec(o).ToString("0"))).ToArray())
                        End With
                    End Sub)
        End Sub

        ''' <summary>
        ''' Order 25001 of 4 DIPIRONA and a line of PARACETAMOL for none, deleted from FormPedido (ticked, F8, Yes): its
        ''' lines go, DIPIRONA's pending falls by the 4 (10 to 6) and PARACETAMOL's keeps its 7; FormPedido, left empty,
        ''' closes and the screen goes on to a typed note, which is left.
        ''' </summary>
        <Fact>
        Public Sub PedidoExcluidoTiraDoPendenteSoOPedido()
            Abrir(Sub(p)
                      Preparar(p, {"7890000000251:4", "7890000000252:0"})
                      p.Executar("UPDATE TB_PRODUTO_ESTOQUE SET QTA_PENDENTE = 10 WHERE COD_PRODUTO = '7890000000251' UPDATE TB_PRODUTO_ESTOQUE SET QTA_PENDENTE = 7 WHERE COD_PRODUTO = '7890000000252'")
                  End Sub,
                  Sub(p)
                      Assert.Equal(0, p.Executar("SELECT IDE_PEDIDO FROM TB_PEDIDO_PRODUTO WHERE NRO_PEDIDO = '25001'").Rows.Count)
                      Assert.Equal({6D, 7D}, p.Executar("SELECT QTA_PENDENTE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '251' ORDER BY COD_PRODUTO").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))).ToArray())
                  End Sub,
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f)
                                                        Campo(f, "FabricanteTextBox").Text = "DISTRIB"
                                                        Roteiro.Tecla(Campo(f, "FabricanteTextBox"), Keys.Enter)
                                                    End Sub),
                  Roteiro.Aviso("Informa Valores de Cadastro ?", "No"),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(Campo(f, "InscricaoTextBox"), Keys.Enter)),
                  Roteiro.Na(Of CpaRec001.FormPedido)(Sub(f)
                                                          Roteiro.Controle(Of DataGridView)(f, "PedidosDataGridView").Rows(0).Cells("Marca").Value = True
                                                          Roteiro.Tecla(f, Keys.F8)
                                                      End Sub),
                  Roteiro.Aviso("Confirma Exclusão do Pedido ?", "Yes"),
                  Roteiro.Na(Of XmlDown.FormDown)(Sub(f) Roteiro.Controle(Of Button)(f, "F9Button").PerformClick()),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f)
                                                        Roteiro.Tecla(f, Keys.F6)
                                                        Roteiro.Tecla(f, Keys.F9)
                                                    End Sub),
                  Roteiro.Aviso("Abandona a Recepção da Nota ?", "Yes"),
                  Roteiro.Na(Of CpaRec001.FormRecPen)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Roteiro.Aviso("Cnpj/Cpf Inválido", "Yes"))
        End Sub

        ''' <summary>The store's fiscal database is opened with the login and password that its row holds (Manutenção → Lojas) and that the check asks to be filled.</summary>
        <Fact>
        Public Sub BancoFiscalAbreComAContaDaLoja()
            Using oCmd As New SqlClient.SqlCommand("IF NOT EXISTS (SELECT name FROM sys.sql_logins WHERE name = 'Fiscalw') CREATE LOGIN Fiscalw WITH PASSWORD = 'Loja251' " &
                                                   "IF NOT EXISTS (SELECT name FROM sys.sysusers WHERE name = 'Fiscalw') CREATE USER Fiscalw FOR LOGIN Fiscalw", oBanco.Conectar("FISCAL251"))
                oCmd.ExecuteNonQuery()
                oCmd.Connection.Close()
            End Using
            Dim drEmpresa As DataRow = Auxiliares.Publicas.drEmpresa
            Dim dt As New DataTable
            For Each sColuna As String In {"FLG_FISCAL", "NRO_IP", "DSC_BANCO", "DSC_USUARIO", "PWD_BANCO"}
                dt.Columns.Add(sColuna)
            Next
            Auxiliares.Publicas.drEmpresa = dt.Rows.Add("B", "127.0.0.1," & oBanco.Porta, "FISCAL251", "Fiscalw", "Loja251")
            Try
                Using oTela As New CpaRec001.FormRecPen()
                    Assert.True(CBool(GetType(CpaRec001.FormRecPen).GetMethod("VerificaFiscal", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oTela, Nothing)))
                End Using
            Finally
                Auxiliares.Publicas.drEmpresa = drEmpresa
            End Try
        End Sub

    End Class

End Namespace
