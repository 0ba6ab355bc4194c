' Sets up store 0001, its INI files and the key the test service accepts, then runs issuing and
' the Adm jobs against that setup, checking the XML files left in the NFE folder and the rows in
' TB_NOTA, TB_NFE and stock. Emite builds the issuer, the customer and one item and runs
' Nota.GravaNotaFiscal inside Passos.Executar, with handlers that answer or fail on each dialog;
' most tests begin with it. Envio builds the request every Adm call takes, and Adm runs
' Executar_ADM and returns any FormMsg text. ClassPublicas._sININTFG is shared static state: the
' constructor points it at the test's folder, and Dispose puts back the value saved by the field
' initializer.
Imports System.IO
Imports Almevik
Imports Auxiliares.Publicas
Imports ClassNota
Imports Xunit

Namespace P008

    ''' <summary>
    ''' The NF-e jobs against the service stand-in: a note issued from a sale's rows as the credit
    ''' settlement (072 FormQui001.PNota) hands them to Nota.GravaNotaFiscal, then what the Adm menu
    ''' (001 FormAdm) runs on it through clsInvoicy.Executar_ADM. Store 0001 issues in SP (CNPJ
    ''' 11222333000181, series 1, model 55) to a customer in Campinas.
    ''' </summary>
    Partial Public Class NotaTests
        Implements IClassFixture(Of P021Banco.StandIn), IClassFixture(Of Servico), IDisposable

        ''' <summary>
        ''' Per-test store: its folder (Pasta) holds the INI files and the NFE output read by the
        ''' assertions, and Executa/Ler reach its database. It is disposed in Dispose.
        ''' </summary>
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Shared class fixture; Configura sets the company key it accepts, which RecusasDoServico
        ''' changes and restores.
        ''' </summary>
        Private ReadOnly oServico As Servico
        ''' <summary>
        ''' The field initializer runs before the constructor body replaces _sININTFG, so this holds
        ''' the earlier value that Dispose restores.
        ''' </summary>
        Private ReadOnly sNotasIni As String = ClassPublicas._sININTFG

        Public Sub New(ByVal oFixture As P021Banco.StandIn, ByVal oServicoNFe As Servico)
            oLoja = New P042.Loja(oFixture)
            oServico = oServicoNFe
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' " &
                          "DELETE FROM TB_NFE_CAD " &
                          "INSERT INTO TB_NFE_CAD (COD_LOJA, COD_NFE, DSC_NFE, STATUS_NFE) VALUES ('0001', 'I', 'InvoicyWS', 'A') " &
                          "UPDATE TB_EMPRESAS SET UF = 'SP', NRO_CNPJ = @CNPJ, DSC_RAZAO_SOCIAL = 'DROGARIA CENTRO LTDA', DSC_ENDERECO = 'RUA DIREITA', DSC_BAIRRO = 'SE', " &
                          "DSC_MUNICIPIO = 'SAO PAULO', NRO_CEP = '01002000', DSC_INSCRICAO_ESTADUAL = '110042490114', DSC_COMPLEMENTO = '', DSC_EMAIL = '', NRO_TELEFONE = '1133334444', DTA_FATURAMENTO = @HOJE WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_CEP WHERE NRO_CEP IN ('01002000', '13010000') " &
                          "INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('01002000', 'RUA DIREITA', 'SAO PAULO', 'SP', '3550308') " &
                          "INSERT INTO TB_CEP (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO) VALUES ('13010000', 'RUA BARAO', 'CAMPINAS', 'SP', '3509502') " &
                          "IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SP') INSERT INTO TB_UF (UF, DSC_UF, COD_UF) VALUES ('SP', 'SAO PAULO', '35')",
                          "@CNPJ", Servico.CNPJ, "@HOJE", Date.Today)
            ' Emptied before VerDadosInicial is handed it. The assertion stops the test here if
            ' the store's initial data can't be loaded.
            ProPublicas.sCodLoja = String.Empty
            Assert.True(ProPublicas.VerDadosInicial(Nothing, New Conexao.Util.Server, Conexao.GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True))
            ' Both online.ini values are written in the test's own folder: emission on and CRT 3.
            objINI.VarIni("NFe Geral", "Habilitar Emissao de NFe", "S", Path.Combine(oLoja.Pasta, "online.ini"), "W")
            objINI.VarIni("NFe Emitente DSV", "CRT", "3", Path.Combine(oLoja.Pasta, "online.ini"), "W")
            ' The store values its stock movements at the sale price.
            ProPublicas.Configuracao(Nothing, "ESTOQUE", "TIPO DE VALOR NA MOVIMENTACAO", "V", , String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Geral, "W")
            ' The key this class's notes are issued with; a test that changes it must set it back
            ' to this.
            oServico.Configura("CHAVE01")
            ' The program's NOTAS.INI, named once from its working folder: here each test's folder.
            ClassPublicas._sININTFG = Path.Combine(oLoja.Pasta, "NOTAS.INI")
        End Sub

        ''' <summary>The offer to print the DANFE, declined.</summary>
        Private Shared ReadOnly NaoImprime As Func(Of Form, Boolean) =
            Function(f)
                ' The print offer is cancelled through BeginInvoke, so DialogResult is set from
                ' the form's message loop after this handler returns; True marks the form as
                ' handled.
                If TypeOf f Is Auxiliares.FormMessage Then
                    f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
                    Return True
                End If
                ' Any other modal form except the waiting screen is unexpected here. The exception
                ' carries its type and its text, taken from Passos.Mensagem, else FormMsg's box,
                ' else the caption. Non-modal forms return False and are left alone.
                If f.Modal AndAlso Not TypeOf f Is FormAguarde Then Throw New Exception(f.GetType.Name & ": " & If(P043.Passos.Mensagem(f), If(TypeOf f Is FormMsg, CType(f, FormMsg).rtMensagem.Text, f.Text)))
                Return False
            End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Restored first so later tests see the original path even if the cleanup below fails.
            ' The XML section is removed as well as ESTOQUE.
            ClassPublicas._sININTFG = sNotasIni
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' OR DSC_SECAO IN ('ESTOQUE', 'XML') DELETE FROM TB_NFE_CAD")
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' The settlement's note of one sale of two boxes at 10,00 less 0,50 each: issuer from the
        ''' store's row, customer from its register, items with the fiscal data of the product query.
        ''' </summary>
        Private Function Emite(ByRef oNota As Nota.DadosNota, ByVal sSerie As String, ByVal sMunicipio As String, ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As Boolean
            ' Issuer fields are copied from the store's row, so the note's issuer matches
            ' TB_EMPRESAS as the constructor set it.
            Dim dr As DataRow = drEmpresa
            Dim Emitente As New Nota.NotaCliente With {
                .sCodCliente = "0001", .sBairro = dr("DSC_BAIRRO").ToString, .sComplemento = "", .sDscEndereco = dr("DSC_ENDERECO").ToString,
                .sDscEstadual = dr("DSC_INSCRICAO_ESTADUAL").ToString, .sDscRazao = dr("DSC_RAZAO_SOCIAL").ToString, .sEmail = "",
                .sMunicipio = dr("DSC_MUNICIPIO").ToString, .sNroCep = dr("NRO_CEP").ToString, .sNroCnpj = dr("NRO_CNPJ").ToString,
                .sNroDDD = "", .sNroImovel = "", .sNroTel = dr("NRO_TELEFONE").ToString, .sUF = dr("UF").ToString}
            ' Fixed customer 000072, with only the town coming from the caller.
            Dim Destinatario As New Nota.NotaCliente With {
                .sCodCliente = "000072", .sBairro = "CENTRO", .sComplemento = "", .sDscEndereco = "RUA BARÃO", .sDscEstadual = "ISENTO",
                .sDscRazao = "PADARIA SOL LTDA", .sEmail = "", .sMunicipio = sMunicipio, .sNroCep = "13010000", .sNroCnpj = "11444777000161",
                .sNroDDD = "19", .sNroImovel = "10", .sNroTel = "32323232", .sUF = "SP", .sFlagCliente = "C", .sCodSuframa = ""}
            ' Two boxes at 10,00 with dDesc1 0,50 each: 2 × (10,00 − 0,50) = 19,00, the note total
            ' that NotaDaVendaAutorizadaEGravada checks.
            Dim oItem As New Nota.NotaProduto With {
                .iSeqFis = 1, .dDesc1 = 0.5D, .dDesc2 = 0D, .dDesc3 = 0D, .dDescCx = 0D, .dQtde = 2D, .sCodProduto = "7891000000017",
                .dVlrCpa = 10D, .dVlrVda = 10D, .sDscProduto = "DIPIRONA 500MG", .sNroVenda = "000701", .dCoo = 0D, .sCdMaq = "1",
                .sOperacao = "V", .sControle = "", .dEmbalagem = 1D, .dDespesas = 0D, .dFrete = 0D, .sCEST = "", .scProdANVISA = "",
                .dVlrIpi = 0D, .sCodTipoProduto = "1", .sCodBarra = "7891000000017", .sCodClassificacao = "30049099", .sCodSituacao = "0",
                .sTributado = "T", .dTributacao = 18D, .sCdOrigem = "0", .sCdPis = "01", .sCdCofins = "01", .dPerPis = 1.65D, .dPerCofins = 7.6D,
                .sDscClassificacao = "", .sCfop = "5929", .sDscCfop = "VENDA", .sCdUnidade = "CX", .dProdUf = 19D, .dIcmsUf = 0D, .dInterEst = 0D}
            ' Number, key and date start empty and are filled by GravaNotaFiscal. An empty series
            ' makes it throw, as ConferenciasAntesDoEnvio expects.
            oNota = New Nota.DadosNota With {.sUsuario = "ADMIN", .sCodOperacao = "V", .sIdePedido = "", .sNroSerie = sSerie, .sNroModelo = "55",
                                             .sNroNota = "", .sNrNfe = "", .sData = "", .sOperacao = "S", .sChave = "", .sMsg = ""}
            Dim bRet As Boolean
            ' A VB lambda can't use a ByRef parameter, so the note goes through this local and is
            ' copied back to oNota afterwards.
            Dim oDados As Nota.DadosNota = oNota
            ' Runs under Passos.Executar so that each dialog the issue opens is offered to
            ' aPassos; the result reaches the caller through bRet.
            P043.Passos.Executar(Sub() bRet = Nota.GravaNotaFiscal(Nothing, Emitente, Destinatario, New List(Of Nota.NotaProduto) From {oItem}, oDados, New Nota.Transportador,
                                        Auxiliares.Auxiliar.TipoConexao.Geral, Nothing, "S", String.Empty, Nothing, "7", False, "5929", 0D), aPassos)
            oNota = oDados
            ' False when the issue is refused with a message, for example a town without code. It
            ' throws when GravaNotaFiscal itself throws.
            Return bRet
        End Function

        <Fact>
        Public Sub NotaDaVendaAutorizadaEGravada()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            ' Trimmed because the column may come back padded; the key is also the name of the
            ' authorised XML.
            Dim sChave As String = CStr(oLoja.Ler("SELECT KEY_ELETRONICA FROM TB_NOTA WHERE NRO_NOTA = @N", "@N", oNota.sNrNfe).Rows(0)(0)).Trim
            Assert.Equal(44, sChave.Length)
            Dim sXml As String = File.ReadAllText(Path.Combine(oLoja.Pasta, "NFE", sChave & "-nfeProc.xml"))
            Assert.Contains("<cStat>100</cStat>", sXml)
            Assert.Contains("<nNF>" & oNota.sNrNfe & "</nNF>", sXml)
            ' Only the prefix is matched, so the decimals' format doesn't matter: 2 × (10,00 −
            ' 0,50) = 19.
            Assert.Contains("<vNF>19", sXml)
            ' The service's XML comes back in UTF-8: the customer's accents are kept.
            Assert.Contains("<xLgr_dest>RUA BARÃO</xLgr_dest>", sXml)
            ' The status the issue leaves in TB_NFE for this number.
            Assert.Equal("Q", oLoja.Ler("SELECT STS_NFE FROM TB_NFE WHERE NRO_NFE = @N", "@N", oNota.sNrNfe).Rows(0)(0))
            Assert.Equal(1D, CDec(oLoja.Ler("SELECT QTA_PRODUTO FROM TB_NOTA WHERE NRO_NOTA = @N", "@N", oNota.sNrNfe).Rows(0)(0)))
        End Sub

        ''' <summary>
        ''' The ST of FormDiferencialST: the rate on the base raised by the MVA, less the item's own ICMS, and
        ''' nothing when that ICMS is the larger.
        ''' </summary>
        <Fact>
        Public Sub SubstituicaoTributariaMenosIcmsProprio()
            Dim dBase As Decimal = 0D, dST As Decimal, dMVA As Decimal = 40D
            ' Base 100 raised by MVA 40 is 140; ST = 140 × 18% − 100 × 18% = 25,2 − 18 = 7,2.
            Nota.CalcularVlST(New Nota.NotaProduto, 100D, 18D, dBase, 18D, dST, dMVA)
            Assert.Equal(140D, dBase)
            Assert.Equal(7.2D, dST)
            ' dBase comes back filled (140) and is passed again, so it is reset first.
            dBase = 0D
            dMVA = 10D
            ' Base 100 × 1,10 = 110, and 110 × 18% = 19,8 is below the item's own ICMS of 100 ×
            ' 30% = 30, so the ST is 0.
            Nota.CalcularVlST(New Nota.NotaProduto, 100D, 30D, dBase, 18D, dST, dMVA)
            Assert.Equal(0D, dST)
        End Sub

        ''' <summary>An item's PIS CST as GetCodigoCST reads it, the item left as it was.</summary>
        <Fact>
        Public Sub CstDoPisDoItem()
            Dim oPis As New NFeSefaz.TNFeInfNFeDetImpostoPISPISAliq With {.CST = NFeSefaz.TNFeInfNFeDetImpostoPISPISAliqCST.Item01}
            Assert.Equal("01", Nota.GetCodigoCST(New NFeSefaz.TNFeInfNFeDetImposto With {.PIS = New NFeSefaz.TNFeInfNFeDetImpostoPIS With {.Item = oPis}}, "PIS"))
            ' Reading the CST must leave the enum value on the item unchanged.
            Assert.Equal(NFeSefaz.TNFeInfNFeDetImpostoPISPISAliqCST.Item01, oPis.CST)
        End Sub

        ''' <summary>What the Adm functions receive from their callers (as 008 Nota.CancelaNfe builds it for 048).</summary>
        Private Shared Function Envio(ByVal sNumeroInicial As String, ByVal sNumeroFinal As String, ByVal sJustificativa As String) As ClassPublicas.strEnvio
            ' CNPJ, terminal, user, series and model are fixed. Numbers and justification come
            ' from the caller and stay empty when the screen asks for them.
            Return New ClassPublicas.strEnvio With {.sCodInt = "I", .sDscInt = clsInvoicy.WS._sSecaoCfg, .sCNPJEmissor = Servico.CNPJ, .sCodTerminal = "999",
                                                   .sCodVendedorSistema = "ADMIN", .sSerie = "1", .sModelo = "55", .sNumeroInicial = sNumeroInicial,
                                                   .sNumeroFinal = sNumeroFinal, .sJustificativa = sJustificativa}
        End Function

        ''' <summary>An Adm function; a refusal's message, shown in FormMsg, comes back in sMsg.</summary>
        Private Shared Function Adm(ByVal eFuncao As clsInvoicy.enum_ADM, ByVal strEnvio As ClassPublicas.strEnvio, ByRef sMsg As String) As Boolean
            Dim strResposta As New ClassPublicas.strResposta With {.Status = "", .Msg = ""}
            Dim bRet As Boolean
            Dim sTexto As String = Nothing
            Dim oEnvio As ClassPublicas.strEnvio = strEnvio
            ' Keeps the FormMsg text and closes it through BeginInvoke, after the handler returns.
            Dim oLeMensagem As Func(Of Form, Boolean) =
                P043.Passos.Em(Of FormMsg)(Sub(f)
                                               sTexto = f.rtMensagem.Text
                                               f.BeginInvoke(New Action(AddressOf f.Close))
                                           End Sub)
            Try
                ' Mode 3 is passed as in the other direct Adm calls.
                P043.Passos.Executar(Sub() bRet = clsInvoicy.Executar_ADM(Nothing, Auxiliares.clsEnum.ToDescriptionFromEnum(eFuncao), 3, oEnvio, strResposta), oLeMensagem)
            Catch ex As Exception When sTexto Is Nothing AndAlso bRet
            End Try
            ' Nothing when no FormMsg was shown, which NotaCanceladaUmaSoVez asserts after a
            ' successful cancellation.
            sMsg = sTexto
            Return bRet
        End Function

        <Fact>
        Public Sub NotaCanceladaUmaSoVez()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            Dim sMsg As String = Nothing
            Assert.True(Adm(clsInvoicy.enum_ADM.Cancelamento, Envio(oNota.sNrNfe, "", "Cancelado pelo Usuario ADMIN em Movimentacao Estoque"), sMsg))
            Assert.Null(sMsg)
            ' Single proves that exactly one cancellation file was written.
            Assert.Contains("<tpEvento>110111</tpEvento>", File.ReadAllText(Directory.GetFiles(Path.Combine(oLoja.Pasta, "NFE"), "canc-*.xml").Single))

            ' The same request again must come back False, with the service's refusal shown to the
            ' operator.
            Assert.False(Adm(clsInvoicy.enum_ADM.Cancelamento, Envio(oNota.sNrNfe, "", "Cancelado pelo Usuario ADMIN em Movimentacao Estoque"), sMsg))
            Assert.Contains("218 -    NF-e já está cancelada", sMsg)
        End Sub

        ''' <summary>
        ''' Nota.CancelaNfe as the stock movements (048 FormMovPrint) call it, on a note whose exit movement took 2
        ''' boxes out, keeping the stock return (No to the first question): cancelled, the boxes come back.
        ''' </summary>
        <Fact>
        Public Sub NotaCanceladaComRetornoDoEstoque()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            ' Stock is set to 28, a sale row is copied from the note so that the cancellation
            ' finds it, and the note's movement items are marked S. Returning the 2 boxes gives 28
            ' + 2 = 30.
            oLoja.Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000017' " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('0001', '7891000000017', 8, 10, 1, 28, 'A') " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, IDE_NOTA) SELECT NRO_NOTA, DTA_HRA_NOTA, COD_LOJA, 'A', IDE_NOTA FROM TB_NOTA WHERE NRO_NOTA = @N " &
                          "UPDATE TB_ITENS_MOVIMENTACAO SET FLG_OPERACAO = 'S' WHERE NRO_MOVIMENTACAO = @N", "@N", oNota.sNrNfe)
            Dim bRet As Boolean
            ' Passing No to the first question keeps the stock return.
            P043.Passos.Executar(Sub() bRet = Nota.CancelaNfe(Nothing, Conexao.GenericCommand.GenericConnection, Auxiliares.Auxiliar.TipoConexao.GenericConnection, "0001", "V", oNota.sNrNfe, "1", "O"),
                                 P043.Passos.Responde("Cancelamento de Nota SEM Movimentação de Estoque ?", "No"),
                                 P043.Passos.Responde("Cancelamento Efetuado com Sucesso !", "OK"))
            Assert.True(bRet)
            Assert.Equal(30D, CDec(oLoja.Ler("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000017'").Rows(0)(0)))
        End Sub

        ''' <summary>
        ''' Adm → Cancelamento on FormCancelInutiNFe of a note authorised 24 hours and 40 minutes ago: past the
        ''' 24 hours of Ato COTEPE 35/10 it is refused before anything is asked or sent.
        ''' </summary>
        <Fact>
        Public Sub CancelamentoRecusadoPassadasVinteQuatroHoras()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            ' 24 × 60 + 40 = 1480 minutes back, just past the limit.
            oLoja.Executa("UPDATE TB_NOTA SET DTA_HRA_NOTA = @D WHERE NRO_NOTA = @N", "@D", Date.Now.AddMinutes(-24 * 60 - 40), "@N", oNota.sNrNfe)
            Dim strResposta As New ClassPublicas.strResposta With {.Status = "", .Msg = ""}
            P043.Passos.Executar(Sub() clsInvoicy.Executar_ADM(Nothing, Auxiliares.clsEnum.ToDescriptionFromEnum(clsInvoicy.enum_ADM.Cancelamento), 3, Envio("", "", ""), strResposta),
                P043.Passos.Em(Of FormCancelInutiNFe)(Sub(f)
                                                          P043.Passos.Controle(Of TextBox)(f, "NotaInicialTextBox").Text = oNota.sNrNfe
                                                          P043.Passos.Clica(f, "F12Button")
                                                      End Sub),
                P043.Passos.Responde("Conforme Ato COTEPE 35/10:" & vbCrLf & "Nota " & oNota.sNrNfe & " Excedeu o Tempo Limite de 24 Horas." & vbCrLf & "Cancelamento não Autorizado !", "OK"),
                P043.Passos.Em(Of FormCancelInutiNFe)(Sub(f) P043.Passos.Clica(f, "F9Button")))
            ' No cancellation file proves that nothing was sent.
            Assert.Empty(Directory.GetFiles(Path.Combine(oLoja.Pasta, "NFE"), "canc-*.xml"))
        End Sub

        <Fact>
        Public Sub CartaDeCorrecaoRegistradaNaNota()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            ' The event as the events screen (FormEventos) fills it.
            Dim oEvento As New Invoicy.EnvioEvento
            oEvento.Evento.EveInf.EveTp = "110110"
            oEvento.Evento.EveInf.EvenSeq = "1"
            oEvento.Evento.EveInf.Evedet.EveCorrecao = "Endereco do destinatario: Rua Barao, 10"
            ' The note number travels as sNumeroInicial; the event goes in oEnvio.
            Dim strEnvio As ClassPublicas.strEnvio = Envio(oNota.sNrNfe, "", "")
            strEnvio.oEnvio = oEvento
            Dim sMsg As String = Nothing
            Assert.True(Adm(clsInvoicy.enum_ADM.CCe, strEnvio, sMsg))
            ' Single proves one event file, so the refused call below writes none with this
            ' pattern or fails the test.
            Dim sXml As String = File.ReadAllText(Directory.GetFiles(Path.Combine(oLoja.Pasta, "NFE"), "eve-*.xml").Single)
            Assert.Contains("<tpEvento>110110</tpEvento><nSeqEvento>1</nSeqEvento><xJust>Endereco do destinatario: Rua Barao, 10</xJust>", sXml)

            ' A correction under 15 characters is refused by the service.
            oEvento.Evento.EveInf.Evedet.EveCorrecao = "Rua Barao"
            ' The shorter correction must come back False with the service's schema refusal.
            Assert.False(Adm(clsInvoicy.enum_ADM.CCe, strEnvio, sMsg))
            Assert.Contains("225 -    Falha no Schema XML", sMsg)
        End Sub

        <Fact>
        Public Sub FaixaDeNumerosInutilizada()
            Dim sMsg As String = Nothing
            ' Three numbers, 50 to 52, in one request.
            Assert.True(Adm(clsInvoicy.enum_ADM.Inutilizacao, Envio("50", "52", "Inutilizado pelo Usuario ADMIN em Movimentacao Estoque"), sMsg))
            Assert.Contains("<nNFIni>50</nNFIni><nNFFin>52</nNFFin>", File.ReadAllText(Directory.GetFiles(Path.Combine(oLoja.Pasta, "NFE"), "inut-*.xml").Single))

            ' A range that meets it is refused.
            Assert.False(Adm(clsInvoicy.enum_ADM.Inutilizacao, Envio("52", "54", "Inutilizado pelo Usuario ADMIN em Movimentacao Estoque"), sMsg))
            Assert.Contains("256 -    Uma NF-e da faixa já está inutilizada", sMsg)
        End Sub


        ''' <summary>
        ''' 035's FormDown as the purchase reception (025) and the stock movements (048) open it: the
        ''' service option, a note's key, F5 downloads its XML into the XML folder typed on the Sistema
        ''' screen and hands the file back.
        ''' </summary>
        <Fact>
        Public Sub XmlBaixadoPelaTelaDeDownload()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            Dim sChave As String = CStr(oLoja.Ler("SELECT KEY_ELETRONICA FROM TB_NOTA WHERE NRO_NOTA = @N", "@N", oNota.sNrNfe).Rows(0)(0)).Trim
            Dim sPasta As String = Path.Combine(oLoja.Pasta, "NOTAS")
            ' Sets the XML folder on the Sistema screen, where FormDown saves the download.
            P004.AtendimentoTests.NoSistema({"CaminhoxmlTextBox", sPasta})
            Using oTela As New XmlDown.FormDown
                P043.Passos.Executar(Sub() oTela.ShowDialog(),
                    P043.Passos.Em(Of XmlDown.FormDown)(Sub(f)
                                                            ' Selects the service option before the key is typed
                                                            ' and F5 pressed.
                                                            P043.Passos.Controle(Of RadioButton)(f, "MigrateRadioButton").PerformClick()
                                                            P043.Passos.Controle(Of TextBox)(f, "ChaveTextBox").Text = sChave
                                                            P043.Passos.Clica(f, "F5Button")
                                                        End Sub))
                ' The backslashes in the returned path become slashes so that it compares with
                ' Path.Combine when the separator is a slash.
                Assert.Equal(Path.Combine(sPasta, sChave & "-nfeProc.xml"), oTela._sPath.Replace("\", "/"))
            End Using
            Assert.Contains("<chNFe>" & sChave & "</chNFe>", File.ReadAllText(Path.Combine(sPasta, sChave & "-nfeProc.xml")))
        End Sub

        ''' <summary>
        ''' The Adm menu's DANFE reprint (FormReimprimirDanfe): the store's notes of the last 180 days, the one just
        ''' issued among them; its key's link offers the XML and the PDF, and the PDF it hands on is the DANFE
        ''' written when the note was authorised. The screen closes only through F9, so every way out of the
        ''' steps presses it.
        ''' </summary>
        <Fact>
        Public Sub ReimpressaoDaDanfe()
            Dim oNota As Nota.DadosNota
            Assert.True(Emite(oNota, "1", "CAMPINAS", NaoImprime))
            Dim sChave As String = CStr(oLoja.Ler("SELECT KEY_ELETRONICA FROM TB_NOTA WHERE NRO_NOTA = @N", "@N", oNota.sNrNfe).Rows(0)(0)).Trim
            Dim sPdf As String = Nothing
            Dim sOpcoes As String = Nothing
            Dim oSai As Action(Of Form) = Sub(f) P043.Passos.Clica(f, "F9Button")
            ' The screen is visible while its Load still pumps messages: the step waits for the note's row.
            Dim oTela As Func(Of Form, Boolean) =
                Function(f)
                    ' Any other form is left to the later steps.
                    If Not TypeOf f Is FormReimprimirDanfe Then Return False
                    Try
                        Dim oGrade As DataGridView = P043.Passos.Controle(Of DataGridView)(f, "dgvDados")
                        ' Matched by key, since the last 180 days may list other notes; no row yet
                        ' means Load has not filled the grid, so the step waits.
                        Dim oLinha As DataGridViewRow = oGrade.Rows.Cast(Of DataGridViewRow).SingleOrDefault(Function(r) CStr(r.Cells("key_eletronica").Value) = sChave)
                        If oLinha Is Nothing Then Return False
                        Assert.Equal(oNota.sNrNfe, CStr(oLinha.Cells("nro_nota").Value).Trim)
                        sPdf = CStr(oLinha.Cells("file_pdf").Value)
                        ' Enter on the key cell opens the choice dialog read by oEscolha.
                        oGrade.CurrentCell = oLinha.Cells("key_eletronica")
                        P043.Passos.Tecla(f, Keys.Enter)
                        Return True
                    Catch
                        ' A failed assertion presses F9 before rethrowing, otherwise the screen
                        ' would stay open.
                        oSai(f)
                        Throw
                    End Try
                End Function
            Dim oEscolha As Func(Of Form, Boolean) =
                P043.Passos.Em(Of Auxiliares.FormMessage)(
                    Sub(f)
                        ' The buttons are reversed so that the joined text reads XML;PDF;Cancelar.
                        sOpcoes = String.Join(";", f.Controls.OfType(Of FlowLayoutPanel).Single.Controls.OfType(Of Button).Reverse.Select(Function(b) b.Text))
                        ' Cancelled, so nothing is opened and the screen comes back for F9.
                        f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
                    End Sub)
            Dim strResposta As New ClassPublicas.strResposta
            Dim bRet As Boolean
            ' Past the steps' own time limit, whose way out the screen refuses, F9 ends it.
            Dim oRelogio As Stopwatch = Stopwatch.StartNew
            Using oGuarda As New Timer With {.Interval = 1000}
                ' The 120 seconds are counted from just before the timer starts.
                AddHandler oGuarda.Tick, Sub() If oRelogio.Elapsed.TotalSeconds > 120 Then Application.OpenForms.OfType(Of FormReimprimirDanfe).ToList.ForEach(oSai)
                oGuarda.Start()
                ' Mode 1 here, unlike the 3 the other Adm calls pass.
                P043.Passos.Executar(Sub() bRet = clsInvoicy.Executar_ADM(Nothing, Auxiliares.clsEnum.ToDescriptionFromEnum(clsInvoicy.enum_ADM.ReimprimirDanfe), 1, Envio("", "", ""), strResposta),
                                     oTela, oEscolha, P043.Passos.Em(Of FormReimprimirDanfe)(oSai))
            End Using
            Assert.True(bRet)
            Assert.Equal("XML;PDF;Cancelar", sOpcoes)
            ' A relative path under NFE, combined with the test's folder below.
            Assert.Equal(Path.Combine("NFE", sChave & ".pdf"), sPdf)
            Dim sDanfe As String = File.ReadAllText(Path.Combine(oLoja.Pasta, sPdf))
            Assert.StartsWith("%PDF", sDanfe)
            Assert.Contains(sChave, sDanfe)
        End Sub

        ''' <summary>The service's refusals reach the operator: another company key, an access key whose check digit is wrong.</summary>
        <Fact>
        Public Sub RecusasDoServico()
            Dim sMsg As String = Nothing
            ' Another company key makes every request fail with the service's refusal.
            oServico.Configura("OUTRA")
            Assert.False(Adm(clsInvoicy.enum_ADM.Inutilizacao, Envio("20", "20", "Inutilizado pelo Usuario ADMIN em Movimentacao Estoque"), sMsg))
            Assert.Contains("203 -    Chave da empresa inválida", sMsg)

            ' Restored before the download, so only the key's check digit is wrong.
            oServico.Configura("CHAVE01")
            ' Starts True, so the False asserted below must come from the call.
            Dim bBaixou As Boolean = True
            P043.Passos.Executar(Sub() bBaixou = Nota.DownLoadXMLNFe(Nothing, clsInvoicy.WS._sSecaoCfg, "35240411222333000181550010000000011000000010"),
                                 P043.Passos.Em(Of FormMsg)(Sub(f)
                                                                sMsg = f.rtMensagem.Text
                                                                f.BeginInvoke(New Action(AddressOf f.Close))
                                                            End Sub))
            Assert.False(bBaixou)
            Assert.Contains("236 -    Chave de Acesso inválida", sMsg)
        End Sub

        ''' <summary>The code's own checks before anything is sent: a note without series, a customer whose town has no IBGE code, a download without key.</summary>
        <Fact>
        Public Sub ConferenciasAntesDoEnvio()
            Dim sMsg As String = Nothing
            ' Takes the message from Passos.Mensagem or FormMsg and closes that form; forms
            ' without a message return False and are left alone.
            Dim oAviso As Func(Of Form, Boolean) =
                Function(f)
                    sMsg = If(P043.Passos.Mensagem(f), If(TypeOf f Is FormMsg, CType(f, FormMsg).rtMensagem.Text, Nothing))
                    If sMsg Is Nothing Then Return False
                    f.BeginInvoke(New Action(AddressOf f.Close))
                    Return True
                End Function
            Dim oNota As Nota.DadosNota
            ' No dialog handlers are given, so the empty series surfaces as the exception thrown
            ' from Emite.
            Assert.Contains("Número de Série Não Preenchido", Assert.ThrowsAny(Of Exception)(Function() Emite(oNota, "", "CAMPINAS")).Message)
            ' Same note, but the customer's town has no code, so Emite returns False after the
            ' warning.
            Assert.False(Emite(oNota, "1", "VILA SEM CODIGO", oAviso))
            Assert.Contains("Não Existe Código IBGE Cadastrado para o Município-Cliente", sMsg)
            Dim bBaixou As Boolean = True
            P043.Passos.Executar(Sub() bBaixou = Nota.DownLoadXMLNFe(Nothing, clsInvoicy.WS._sSecaoCfg, ""), oAviso)
            Assert.False(bBaixou)
            ' Matched exactly, including the trailing space of the message.
            Assert.Equal("Necessário Informar a Chave da NFe ", sMsg)
        End Sub

    End Class

End Namespace
