Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports Auxiliares.Publicas
Imports ClassSAT
Imports Tests.P043
Imports Xunit

Namespace P010

    ''' <summary>
    ''' A sale sent to the SAT as the checkout does (004 FormCheckOut GravaSat through SAT.Generico):
    ''' FormSat writes the request file into the integrator's request folder (7shop.ini [SAT] ENVIO),
    ''' waits for its reply in the reply folder and keeps the receipt in TB_CFEC. The test plays the
    ''' SAT integrator on those folders; the database is the SQL Server stand-in.
    ''' </summary>
    Public Class SatTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private Const Chave As String = "CFe35240412345678000195590000012340001234567890"
        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly sEnvio As String
        Private ReadOnly sResposta As String
        Private ReadOnly sWindirAnterior As String = Environment.GetEnvironmentVariable("WINDIR")
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        Private ReadOnly oLatin As Encoding = Encoding.GetEncoding("ISO-8859-1")

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa("UPDATE TB_EMPRESAS SET NRO_CNPJ = '12345678000195', DSC_RAZAO_SOCIAL = 'FARMACIA CENTRO LTDA', DSC_ENDERECO = 'RUA A', NRO_IMOVEL = '10', " &
                          "DSC_BAIRRO = 'CENTRO', DSC_MUNICIPIO = 'SAO PAULO', NRO_CEP = '01001000', DSC_INSCRICAO_ESTADUAL = '111222333444', DSC_FANTASIA = 'FARMACIA' " &
                          "WHERE COD_LOJA = '0001'")
            drEmpresa = oLoja.Ler("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '0001'").Rows(0)
            ' The shared settings (7shop.ini) sit in the Windows folder: here the test's own.
            Environment.SetEnvironmentVariable("WINDIR", oLoja.Pasta)
            sEnvio = Path.Combine(oLoja.Pasta, "Req")
            sResposta = Path.Combine(oLoja.Pasta, "Resp")
            objINI.VarIni("SAT", "ENVIO", sEnvio, Path.Combine(oLoja.Pasta, "7shop.ini"), "W")
            objINI.VarIni("SAT", "RESPOSTA", sResposta, Path.Combine(oLoja.Pasta, "7shop.ini"), "W")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.SetEnvironmentVariable("WINDIR", sWindirAnterior)
            sWinDir = String.Empty
            sINISHP = String.Empty
            drEmpresa = Nothing
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' The integrator: waits for the terminal's request (intpos.001, or sArquivo), answers with the lines
        ''' that resposta makes of it, and gives the request's lines.
        ''' </summary>
        Private Function Integrador(ByVal resposta As Func(Of String(), String), Optional ByVal sArquivo As String = "intpos.001") As Task(Of String())
            Return Task.Run(Function()
                                Dim sPedido As String = Path.Combine(sEnvio, sArquivo)
                                Dim sTexto As String = String.Empty
                                Dim dFim As Date = Now.AddSeconds(30)
                                Do Until sTexto.Contains("91|") OrElse Now > dFim
                                    Thread.Sleep(100)
                                    If File.Exists(sPedido) Then sTexto = File.ReadAllText(sPedido, oLatin)
                                Loop
                                Dim aLinhas As String() = sTexto.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                                Dim sTemp As String = Path.Combine(oLoja.Pasta, "resposta.tmp")
                                ' With no request the answer is a refusal, so the screen never waits on.
                                File.WriteAllText(sTemp, If(aLinhas.Length = 0, "09|0|" & vbCrLf & "30|sem pedido|", resposta(aLinhas)), oLatin)
                                File.Move(sTemp, Path.Combine(sResposta, sArquivo))
                                Return aLinhas
                            End Function)
        End Function

        ''' <summary>Item sSeq of the sale: two units at 5,00 less 0,50, at 18% ICMS.</summary>
        Private Shared Function Produto(ByVal sSeq As String, ByVal sCodPrd As String, ByVal sDscPrd As String) As SAT.ProdutoSat
            Return New SAT.ProdutoSat With {
                .sSeq = sSeq, .sIcms = "T1800", .sQtd = "2", .sVlrUnitario = "5", .sDesconto = "0,50", .sCodPrd = sCodPrd, .sNcm = "30049099",
                .sCfop = "5102", .sUnidade = "UN", .sDscPrd = sDscPrd, .sOrigemIcms = "0", .sCodSitIcms = "000", .sModBc = "0",
                .sCodPis = "01", .sPerPis = "1,65", .sCodCofins = "01", .sPerCofins = "7,60", .sIndRegra = "A", .sCest = "1300100",
                .sLeiImposto = "1,23", .svItem = "9,50"}
        End Function

        ''' <summary>Sends sale sVenda (a dipyrone, paid 4,50 in cash and 5,00 by card) as the checkout does.</summary>
        Private Function Vender(ByVal sVenda As String, ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As Boolean
            Return Vender(sVenda, {Produto("1", "7891000100103", "DIPIRONA 500MG")},
                          {New SAT.PagamentoSat With {.sFormaPgt = "03", .sValorPgt = "5,00", .sAdmC = "001", .dValor = 5D},
                           New SAT.PagamentoSat With {.sFormaPgt = "01", .sValorPgt = "4,50", .sAdmC = "", .dValor = 4.5D}}, aPassos)
        End Function

        Private Function Vender(ByVal sVenda As String, ByVal aProdutos As SAT.ProdutoSat(), ByVal aPagamentos As SAT.PagamentoSat(), ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As Boolean
            Dim oImpressora As New SAT.ImpressoraSat With {.sTerminal = "1", .sPorta = "", .sPortaCfg = "115200;"}
            Dim oVenda As New SAT.VendaSat With {
                .sNroVda = sVenda, .sDtaVda = "2024-04-29 10:30:00", .sAcrDesc = "D$", .sValorAcrDesc = "0,00", .sCnpj = "", .sNome = "",
                .sNrSerie = "001", .sInfo = "", .sValorLei12741 = "1,23", .sStReg = "V",
                .lsMsgPromocional = New List(Of String) From {"OBRIGADO PELA PREFERENCIA"}}
            Dim bRealizou As Boolean
            Passos.Executar(Sub() bRealizou = SAT.Generico(Nothing, SAT.TipoSat.EnviarDadosVenda, oImpressora, aPagamentos.ToList, aProdutos.ToList, oVenda, Nothing, New SAT.RetornoSat), aPassos)
            Return bRealizou
        End Function

        Private Function Cupom(ByVal sVenda As String) As DataTable
            Return oLoja.Ler("SELECT KEY_ACESSO, NRO_CONTROLE, NRO_MODELO, NRO_FABRICACAO, NRO_CNPJ, STS_CFEC FROM TB_CFEC WHERE COD_LOJA = '0001' AND NRO_VENDA = @V", "@V", sVenda)
        End Function

        <Fact>
        Public Sub VendaVaiAoSatEOCupomFicaGravado()
            Dim oSat = Integrador(Function(a) a(0) & vbCrLf & "09|1|" & vbCrLf & "30|Emitido com sucesso|" & vbCrLf & "71|12345678909|" & vbCrLf &
                                              "72|000123|" & vbCrLf & "73|" & Chave & "|" & vbCrLf & "79|59|" & vbCrLf & "80|1|" & vbCrLf)

            Assert.True(Vender("1001"))

            Dim aPedido As String() = oSat.Result
            Assert.Equal("00|EnviarDadosVenda| || |1001|11222333000181|001| |", aPedido(0))
            Assert.StartsWith("01|12345678000195||FARMACIA CENTRO LTDA|RUA A-10||CENTRO|", aPedido(1))
            Assert.Equal("10|1|T1800|2.0000|5.000|D$|0.50|7891000100103|30049099|5102|UN|DIPIRONA 500MG||0|000|0|01|1.65|01|7.60|A|1300100|1.23||9.50|", aPedido(2))
            Assert.Equal("12|D$|0.00|", aPedido(3))
            ' Payments go by value, the smaller first; the card's administrator only where there is one.
            Assert.Equal("14|01|4.50|", aPedido(4))
            Assert.Equal("14|03|5.00|001|", aPedido(5))
            Assert.Equal("15|1.23|", aPedido(6))
            ' Each promotional message fills the printer's 48 columns, ending in a point.
            Assert.Equal("16|" & "OBRIGADO PELA PREFERENCIA".PadRight(47) & ".|", aPedido(7))
            Assert.StartsWith("21|", aPedido(8))
            Assert.StartsWith("17||115200;|", aPedido(9))
            Assert.StartsWith("91|", aPedido(10))

            Assert.Equal(Chave, SAT._strRetorno.sChAcesso)
            Assert.True(SAT._bEmitiuSAT)
            Dim dt As DataTable = Cupom("1001")
            Assert.Equal(1, dt.Rows.Count)
            With dt.Rows(0)
                Assert.Equal(Chave, .Item("KEY_ACESSO").ToString)
                Assert.Equal("000123", .Item("NRO_CONTROLE").ToString)
                Assert.Equal("59", .Item("NRO_MODELO").ToString)
                ' The SAT's serial number, as the key carries it.
                Assert.Equal(Chave.Substring(25, 9), .Item("NRO_FABRICACAO").ToString)
                Assert.Equal("12345678909", .Item("NRO_CNPJ").ToString)
                Assert.Equal("V", .Item("STS_CFEC").ToString)
            End With
        End Sub

        ''' <summary>The CF-e the SAT issues for the request's items (10) and payments (14), as the integrator keeps it in its XML folder.</summary>
        Private Shared Function Extrato(ByVal aPedido As String()) As String
            Dim oPonto As CultureInfo = CultureInfo.InvariantCulture
            Dim sDet As String = String.Empty, sPgto As String = String.Empty, dBruto As Decimal = 0, dTotal As Decimal = 0
            For Each c As String() In aPedido.Where(Function(l) l.StartsWith("10|")).Select(Function(l) l.Split("|"c))
                Dim dProd As Decimal = Decimal.Parse(c(3), oPonto) * Decimal.Parse(c(4), oPonto)
                sDet &= "<det nItem=""" & c(1) & """><prod><cProd>" & c(7) & "</cProd><xProd>" & c(11) & "</xProd><CFOP>" & c(9) & "</CFOP><uCom>" & c(10) & "</uCom>" &
                    "<qCom>" & c(3) & "</qCom><vUnCom>" & c(4) & "</vUnCom><vProd>" & dProd.ToString("0.00", oPonto) & "</vProd>" &
                    "<indRegra>A</indRegra><vDesc>" & c(6) & "</vDesc><vItem>" & c(24) & "</vItem></prod><imposto><vItem12741>" & c(22) & "</vItem12741></imposto></det>"
                dBruto += dProd
                dTotal += Decimal.Parse(c(24), oPonto)
            Next
            For Each c As String() In aPedido.Where(Function(l) l.StartsWith("14|")).Select(Function(l) l.Split("|"c))
                sPgto &= "<MP><cMP>" & c(1) & "</cMP><vMP>" & c(2) & "</vMP></MP>"
            Next
            Dim sTotal As String = dTotal.ToString("0.00", oPonto)
            Return "<CFe><infCFe Id=""" & Chave & """ versao=""0.08""><ide><cUF>35</cUF><cNF>123456</cNF><mod>59</mod><nserieSAT>" & Chave.Substring(25, 9) & "</nserieSAT>" &
                "<nCFe>000123</nCFe><dEmi>20240429</dEmi><hEmi>103000</hEmi><cDV>0</cDV><tpAmb>1</tpAmb><CNPJ>11222333000181</CNPJ><signAC>AC</signAC>" &
                "<assinaturaQRCODE>QRSIG</assinaturaQRCODE><numeroCaixa>001</numeroCaixa></ide><emit><CNPJ>12345678000195</CNPJ><xNome>FARMACIA CENTRO LTDA</xNome>" &
                "<xFant>FARMACIA</xFant><enderEmit><xLgr>RUA A</xLgr><nro>10</nro><xBairro>CENTRO</xBairro><xMun>SAO PAULO</xMun><CEP>01001000</CEP></enderEmit>" &
                "<IE>111222333444</IE><cRegTrib>3</cRegTrib></emit><dest><CPF>12345678909</CPF></dest>" & sDet & "<total><ICMSTot><vProd>" & dBruto.ToString("0.00", oPonto) & "</vProd><vDesc>" & (dBruto - dTotal).ToString("0.00", oPonto) & "</vDesc><vOutro>0.00</vOutro></ICMSTot>" &
                "<vCFe>" & sTotal & "</vCFe><vCFeLei12741>1.23</vCFeLei12741></total><pgto>" & sPgto & "<vTroco>0.00</vTroco></pgto></infCFe>" &
                "<Signature><SignedInfo><Reference URI=""""><DigestValue>DV</DigestValue></Reference></SignedInfo></Signature></CFe>"
        End Function

        ''' <summary>
        ''' A terminal whose receipt prints on the local Control iD printer (7shop.ini [SAT] Impressora=LOCAL;PRINTID;;1;1): once the
        ''' SAT has issued the sale, 017 prints the CF-e's XML (the integrator's ssintg.ini [SAT Geral] Path XML) through clsPrintiD on
        ''' the printer's paper, Impressora.txt in the working folder, and the screen ends by itself.
        ''' </summary>
        <Fact>
        Public Sub CupomSaiNaImpressoraLocal()
            objINI.VarIni("SAT", "Impressora", "LOCAL;PRINTID;;1;1", Path.Combine(oLoja.Pasta, "7shop.ini"), "W")
            Dim sXml As String = Path.Combine(oLoja.Pasta, "SAT", "XML")
            Directory.CreateDirectory(sXml)
            objINI.VarIni("SAT Geral", "Path XML", sXml, Path.Combine(oLoja.Pasta, "ssintg.ini"), "W")
            Dim oSat = Integrador(Function(a)
                                      File.WriteAllText(Path.Combine(sXml, "AD" & Chave.Substring(3) & ".xml"), Extrato(a))
                                      Return a(0) & vbCrLf & "09|1|" & vbCrLf & "30|Emitido com sucesso|" & vbCrLf & "71|12345678909|" & vbCrLf &
                                             "72|000123|" & vbCrLf & "73|" & Chave & "|" & vbCrLf & "79|59|" & vbCrLf & "80|1|" & vbCrLf
                                  End Function)

            Assert.True(Vender("1003", {Produto("1", "7891000100103", "DIPIRONA 500MG"), Produto("2", "7891000100110", "PARACETAMOL 750MG")},
                               {New SAT.PagamentoSat With {.sFormaPgt = "01", .sValorPgt = "19,00", .sAdmC = "", .dValor = 19D}}))

            oSat.Wait()
            Dim sPapel As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "Impressora.txt"), Encoding.Default)
            Assert.Contains("001 7891000100103 DIPIRONA 500MG", sPapel)
            Assert.Contains("002 7891000100110 PARACETAMOL 750MG", sPapel)
            Assert.Matches("TOTAL R\$ +19,00", sPapel)
            Assert.Contains("[Code128] " & Chave.Substring(3), sPapel)
        End Sub

        ''' <summary>
        ''' A refusal, or an answer that names the sale but carries no access key, is a failed sale:
        ''' nothing is kept, and the screen shows the SAT's message until OK.
        ''' </summary>
        <Theory>
        <InlineData("09|0|")>
        <InlineData("09|1|")>
        Public Sub SemChaveOuRecusadaNaoGrava(ByVal sRetorno As String)
            Dim oSat = Integrador(Function(a) a(0) & vbCrLf & sRetorno & vbCrLf & "30|Rejeicao: 1999|" & vbCrLf)
            Dim sMensagem As String = Nothing

            Assert.False(Vender("1002",
                                Function(oTopo)
                                    If Not TypeOf oTopo Is FormSat OrElse Not Passos.Controle(Of Button)(oTopo, "OkButton").Visible Then Return False
                                    sMensagem = Passos.Controle(Of Label)(oTopo, "MsgLabel").Text
                                    Passos.Clica(oTopo, "OkButton")
                                    Return True
                                End Function))

            oSat.Wait()
            Assert.Contains("Rejeicao: 1999", sMensagem)
            Assert.False(SAT._bEmitiuSAT)
            Assert.Equal(0, Cupom("1002").Rows.Count)
        End Sub

        ''' <summary>
        ''' The complementary CF-e (FormCFeComplementar, 001 FormAdm's SAT menu): a receipt's XML picked from the SAT
        ''' XML folder, one of its two items chosen, and F12 sends that item with the receipt's taxes as a new sale
        ''' to the SAT, quoting the receipt it completes.
        ''' </summary>
        <Fact>
        Public Sub CupomComplementarDoXmlDeOrigem()
            Const Nova As String = "CFe35240412345678000195590000012350001234567891"
            oLoja.Executa("UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = @H WHERE COD_LOJA = '0001'", "@H", Date.Today)
            drEmpresa = oLoja.Ler("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '0001'").Rows(0)
            Dim sXml As String = Path.Combine(oLoja.Pasta, "SAT", "XML", "origem.xml")
            Directory.CreateDirectory(Path.GetDirectoryName(sXml))
            Dim sItem As String = "<det nItem=""{0}""><prod><cProd>{1}</cProd><cEAN>{2}</cEAN><xProd>{3}</xProd><NCM>30049099</NCM><CFOP>5405</CFOP><uCom>UN</uCom>" &
                "<qCom>2.0000</qCom><vUnCom>5.00</vUnCom><vProd>10.00</vProd><indRegra>A</indRegra><vDesc>0.50</vDesc><vItem>9.50</vItem></prod>" &
                "<imposto><ICMS><ICMS00><Orig>0</Orig><CST>00</CST><pICMS>18.00</pICMS></ICMS00></ICMS><PIS><PISOutr><CST>99</CST><vBC>9.50</vBC><pPIS>0.0165</pPIS></PISOutr></PIS>" &
                "<COFINS><COFINSOutr><CST>99</CST><vBC>9.50</vBC><pCOFINS>0.0760</pCOFINS></COFINSOutr></COFINS></imposto></det>"
            File.WriteAllText(sXml, "<CFe><infCFe Id=""" & Chave & """><ide><nCFe>000123</nCFe></ide>" &
                              String.Format(sItem, 1, "101", "7891000100103", "DIPIRONA 500MG") & String.Format(sItem, 2, "102", "", "PARACETAMOL 750MG") & "</infCFe></CFe>")
            Dim oSat As Task(Of String()) = Nothing
            Using oTela As New FormCFeComplementar
                Dim oDialogo As FileDialog = CType(GetType(FormCFeComplementar).GetField("_OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oTela), FileDialog)
                ' Past the steps' own time limit, whose way out the screen refuses, F9 ends it.
                Dim oRelogio As Stopwatch = Stopwatch.StartNew
                Using oGuarda As New Windows.Forms.Timer With {.Interval = 1000}
                    AddHandler oGuarda.Tick, Sub() If oRelogio.Elapsed.TotalSeconds > 100 AndAlso oTela.Visible Then Passos.Clica(oTela, "F9Button")
                    oGuarda.Start()
                    Passos.Executar(Sub() oTela.ShowDialog(),
                        Passos.Em(Of FormCFeComplementar)(Sub(f) Passos.Clica(f, "ButtonXML")),
                        Function(f)
                            ' The file dialog (Mono's own form): the receipt's path typed and Open pressed.
                            If f.GetType.Name <> "DialogForm" Then Return False
                            Dim oCampo As Func(Of String, Object) = Function(sNome) GetType(FileDialog).GetField(sNome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oDialogo)
                            CType(oCampo("fileNameComboBox"), ComboBox).Text = sXml
                            Dim oAbrir As Button = CType(oCampo("openSaveButton"), Button)
                            f.BeginInvoke(New Action(Sub() oAbrir.PerformClick()))
                            Return True
                        End Function,
                        Passos.Em(Of ClassNota.FormGridCheckBox)(Sub(f) Passos.Clica(f, "F5Button")),
                        Passos.Em(Of ClassNota.FormGridCheckBox)(Sub(f) Passos.Clica(f, "F12Button")),
                        Passos.Responde("Confirma Seleção ?", "Yes"),
                        Function(f)
                            If Not TypeOf f Is FormCFeComplementar Then Return False
                            Assert.Equal(Chave.Substring(3), Passos.Controle(Of TextBox)(f, "TextBoxChave").Text)
                            oSat = Integrador(Function(a) a(0) & vbCrLf & "09|1|" & vbCrLf & "30|Emitido com sucesso|" & vbCrLf & "71|12345678909|" & vbCrLf &
                                                          "72|000124|" & vbCrLf & "73|" & Nova & "|" & vbCrLf & "79|59|" & vbCrLf & "80|1|" & vbCrLf, "intpos.999")
                            Passos.Clica(f, "F12Button")
                            Return True
                        End Function,
                        Passos.Responde("Venda Enviada com Sucesso !", "OK"),
                        Passos.Em(Of FormCFeComplementar)(Sub(f) Passos.Clica(f, "F9Button")))
                End Using
            End Using

            Dim aPedido As String() = oSat.Result
            ' The chosen item: its code the EAN, the receipt's ICMS, PIS and COFINS rates (not their bases), and the value it had.
            Assert.StartsWith("10|1|T1800|0.0000|0.000|D$|0.50|7891000100103|30049099|5405|UN|DIPIRONA 500MG||0|000|0|99|1.00|99|7.00|", aPedido(2))
            Assert.EndsWith("|9.50|", aPedido(2))
            Assert.StartsWith("12|", aPedido(3))
            Assert.Equal("14|01|9.50|", aPedido(4))
            Assert.Contains(aPedido, Function(l) l.StartsWith("16|Cupom de Origem - 000123"))
            Assert.Equal(1, oLoja.Ler("SELECT STS_CFEC FROM TB_CFEC WHERE KEY_ACESSO = @K", "@K", Nova).Rows.Count)
        End Sub

    End Class

End Namespace
