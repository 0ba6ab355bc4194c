' Drives sales and administrative operations against the ElloMais loyalty web API, sending JSON
' bodies by HTTP POST and reading JSON answers. The public entry points (PreAutorizacao,
' FecharVenda and the ADM_ methods) set up the shared wait form, reload settings into the shared
' _strWSCfg, open the shared WebClient held in WC, and set it back to Nothing in their Finally
' blocks. They hand off to WC_ methods, which call JSON builders that fill a request object,
' serialize it, log it, post it through WC.Comunicar to the base URL plus a function name taken
' from an enum, log the answer and pass it to VerificaRetorno. VerificaRetorno turns the answer's
' status into success or into an error code and message. Outcomes travel back through ByRef
' strRetorno structures, whose bTrnOk and sMsg each layer sets and the next layer reads. A sale
' runs in this order: open a transaction, authorize its products and show them for acceptance,
' then close and confirm the sale.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization
Imports Conexao.Conexao
Imports Auxiliares
Imports TorneRia.Padrao
Imports Almevik
Imports AlmeVik.ProPublicas
Imports PBM.ClassPBM

''' <summary>
''' Every member is Shared, so _strWSCfg, _sTerminal and the client in WC are process-wide. Each
''' entry point overwrites them, so two operations running at the same time would share one
''' configuration and one client.
''' </summary>
Public Class clsElloMais

    ''' <summary>
    ''' A structure value: Configuracao writes its sURL, sToken and UserName fields in place. The
    ''' JSON builders read UserName, and WC reads sURL and sToken.
    ''' </summary>
    Public Shared _strWSCfg As WSCfg
    Public Shared _sBalconista As String = "ADMIN"
    Public Shared _sCODACESSO As String = "ACCESS_CODE_PLACEHOLDER"
    Public Shared _sOperador As String = "WELSAREL [1.0]"
    Public Shared _sSENHA As String = "PASSWORD_PLACEHOLDER"
    ''' <summary>
    ''' Every entry point that receives a non-empty sCodTerminal replaces this with the trimmed
    ''' value, and every CriaLog call receives it. When sCodTerminal is missing or empty, the value
    ''' left by the previous operation stays in use.
    ''' </summary>
    Public Shared _sTerminal As String = ""

    ''' <summary>
    ''' Supplies the timestamp text for request bodies through DToST and for log lines through
    ''' DToCT.
    ''' </summary>
    Public Shared _oData As New Data

    ''' <summary>
    ''' The Description attributes carry display text. The member names carry the function name,
    ''' because JSONHistoricoCliente posts to historico_cliente.ToString.
    ''' </summary>
    Public Enum enumElloMais_ADM

        <Description("Cancelamento TOTAL")>
        Cancelamento_TOTAL

        <Description("Cancelamento PARCIAL")>
        Cancelamento_PARCIAL

        <Description("Histórico de Cliente")>
        historico_cliente

        ' The names FormAguarde reads the functions under.
        CancelamentoTOTAL = Cancelamento_TOTAL
        CancelamentoPARCIAL = Cancelamento_PARCIAL
        HistoricoCliente = historico_cliente

    End Enum

    ''' <summary>
    ''' Each member's ToString result is both the function segment that WC.Comunicar appends to the
    ''' base URL and the label in the request log, so renaming a member changes the endpoint called.
    ''' For example, iniciar_venda is posted to the configured URL ending in /pvt/ followed by
    ''' iniciar_venda.
    ''' </summary>
    Public Enum enumElloMais_METODOS

        <Description("Autorizar Venda")>
        autorizar_venda

        <Description("Cancelar Produtos")>
        cancelar_produtos

        <Description("Cancelar Venda")>
        cancelar_venda

        <Description("Confirmar Venda")>
        confirmar_venda

        <Description("Consultar Clientes")>
        consultar_clientes

        <Description("Fechar Venda")>
        fechar_venda

        <Description("Iniciar Venda")>
        iniciar_venda

        <Description("Iniciar Venda Completo")>
        iniciar_venda_completo

    End Enum

    ''' <summary>
    ''' Resets URL, token and user to built-in defaults, then calls ProPublicas.Configuracao once
    ''' per setting under section ElloMais with keys URL, Token and Usuario, passing store code
    ''' sCodLoja and the PBM web-service connection type. Every entry point and every WC_ step calls
    ''' this before opening the client, so settings are re-read for each operation. The client's
    ''' headers, however, are built only when WC.wcElloMais is Nothing.
    ''' </summary>
    Public Shared Sub Configuracao(ByVal wTela As IWin32Window)

        _strWSCfg.sURL = "https://appgrupoellomais.com/api/ello/v01/fidelidade/pvt/"
        _strWSCfg.sToken = ""
        _strWSCfg.UserName = "1"

        Call ProPublicas.Configuracao(wTela, "ElloMais", "URL", _strWSCfg.sURL, ConfiguracaoEnum.enumAguarde, , sCodLoja, Auxiliar.TipoConexao.conWSPBM)
        Call ProPublicas.Configuracao(wTela, "ElloMais", "Token", _strWSCfg.sToken, ConfiguracaoEnum.enumAguarde, , sCodLoja, Auxiliar.TipoConexao.conWSPBM)
        Call ProPublicas.Configuracao(wTela, "ElloMais", "Usuario", _strWSCfg.UserName, ConfiguracaoEnum.enumAguarde, , sCodLoja, Auxiliar.TipoConexao.conWSPBM)

        ' WC.Comunicar joins sURL and the function name with nothing between them, so the default
        ' ending in /pvt/ gives a request path ending in /pvt/iniciar_venda.
        objAUX.AjeitaPath(_strWSCfg.sURL, "/")

    End Sub

    ''' <summary>
    ''' Takes the string's UTF-16 bytes, converts them to UTF-8 bytes and decodes those bytes with
    ''' the system default code page. Text made only of ASCII characters comes back unchanged.
    ''' </summary>
    Private Shared Function ConverterToUTF8(ByVal dados As String) As String
        Dim bytesString As Byte() = System.Text.Encoding.Unicode.GetBytes(dados)
        Dim bytesStringUTF8 As Byte() = System.Text.Encoding.Convert(System.Text.Encoding.Unicode, System.Text.Encoding.UTF8, bytesString)
        Return System.Text.Encoding.Default.GetString(bytesStringUTF8)

    End Function

    ''' <summary>
    ''' Shows sMsg1 followed directly by sMsg2, with no separator, in a modal FormMsg. Any error
    ''' while building or showing the form is swallowed, and the form is disposed whenever it was
    ''' created.
    ''' </summary>
    Public Shared Sub DisplayMsgPBM(ByVal wTela As IWin32Window, ByVal sMsg1 As String, ByVal sMsg2 As String)

        Dim ofrmMsg As FormMsg = Nothing

        Try

            ofrmMsg = New FormMsg

            ' The no-response text is used only when both parts are empty. A single non-empty part
            ' is shown alone.
            If String.IsNullOrEmpty(sMsg1) AndAlso String.IsNullOrEmpty(sMsg2) Then
                sMsg1 = "(PBM) Sem Resposta"
            End If

            ofrmMsg.rtMensagem.Text = sMsg1 & sMsg2

            ofrmMsg.ShowDialog(wTela)
        Catch ex As Exception

        Finally

            If (ofrmMsg IsNot Nothing) Then
                ofrmMsg.Dispose()
                ' Processes pending window messages right after the dialog is disposed, while the
                ' owner window regains focus.
                Application.DoEvents()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Sends to autorizar_venda only the items whose sCOD_ADMINISTRADOR is empty, reusing the card
    ''' from strDadosPadrao and the authorization number already in strRetorno. WC_ValidarProdutos
    ''' marks approved products with M and rejected ones with an empty code, so the empty ones are
    ''' those not yet approved. Returns True at once, with no request, when every item already has a
    ''' code.
    ''' </summary>
    Private Shared Function EnviarProdutosNovos(ByVal wTela As IWin32Window, ByVal strPar As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean

        Dim oProdNovos As New Solicitacao
        Dim oApp As New ConfirmacaoAutorizacao
        Dim oSolic As Object = Nothing

        Try

            EnviarProdutosNovos = False

            ' FindIndex returns -1 when no item lacks a code. Any index of 0 or more means at
            ' least one item must be sent.
            If (strPar.strItemPadrao.FindIndex(Function(oItem As MedicamentoPadrao) String.IsNullOrEmpty(oItem.sCOD_ADMINISTRADOR)) >= 0) Then

                For Each oItem In strPar.strItemPadrao

                    If (String.IsNullOrEmpty(oItem.sCOD_ADMINISTRADOR)) Then
                        oProdNovos.strItemPadrao.Add(oItem)
                    End If

                Next

                ' The CPF argument is empty, and server errors land in the local oApp, not in
                ' strRetorno. A failed request therefore leaves strRetorno as it was and the
                ' result False. This call also shows the payment-type question from
                ' JSONValidarProdutos.
                oSolic = JSONValidarProdutos(oAguarde, strPar.strDadosPadrao.sCartao, "", strRetorno.sNroAutorizacao, oProdNovos, oApp)

                If (oSolic IsNot Nothing) Then

                    Dim oAutorizar As clsAUTORIZAR_VENDA_RET.Rootobject = oSolic

                    ' Status 0 counts as success. Any other status clears bTrnOk and puts the
                    ' server's msg in sMsg.
                    EnviarProdutosNovos = (oAutorizar.status = "0")

                    If (Not EnviarProdutosNovos) Then
                        strRetorno.bTrnOk = False
                        strRetorno.sMsg = oAutorizar.msg
                    End If

                    oAutorizar = Nothing

                End If

            Else

                EnviarProdutosNovos = True

            End If

        Catch ex As Exception

            ' Any exception marks the receipt result failed, prefixed with this method's name.
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro EnviarProdutosNovos - " & ex.Message

        End Try

    End Function

    ''' <summary>
    ''' Passes the request and the current result to FormAutorizarVendaExibir and returns whether
    ''' the user closed it with OK. On OK the strRetorno passed in is marked successful. On any
    ''' other result, the form's _strRetorno is copied back and given the abandonment message with
    ''' code -2.
    ''' </summary>
    Public Shared Function ExibirProdutosConsultados(ByVal wTela As IWin32Window, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean

        Dim oFormApp As FormAutorizarVendaExibir = Nothing

        ExibirProdutosConsultados = False
        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try

            oFormApp = New FormAutorizarVendaExibir

            ' _oAguarde is filled from wTela, which is why PreAutorizacao passes its wait form as
            ' the owner window here.
            oFormApp._oAguarde = wTela
            oFormApp._strPar = strPar
            oFormApp._strRetorno = strRetorno

            If (oFormApp.ShowDialog(wTela) = DialogResult.OK) Then
                ExibirProdutosConsultados = True
                strRetorno.bTrnOk = True
            Else
                strRetorno = oFormApp._strRetorno
                strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
            End If

        Catch ex As Exception

            ExibirProdutosConsultados = False
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "ElloMais.ExibirProdutosConsultados: " & ex.Message

        Finally

            If (oFormApp IsNot Nothing) Then
                oFormApp.Dispose()
                oFormApp = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Closes a sale in two server steps: fechar_venda, which returns the receipt lines, then
    ''' confirmar_venda, which runs only when closing succeeded. Both WC_ calls reuse the client
    ''' opened here. Finally clears that client, so the next operation builds a new one with freshly
    ''' loaded headers.
    ''' </summary>
    Public Shared Function FecharVenda(ByVal wTela As IWin32Window, ByVal strPar As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean

        Dim sDesconto As String = New String(String.Empty)
        Dim sComprovante As String = New String(String.Empty)

        FecharVenda = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Envio de Fechamento de Venda"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            strRetorno.bTrnOk = False

            ' Only a non-empty terminal code replaces the shared one used by the log calls below.
            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(wTela)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                WC_FecharVenda(strPar, strRetorno, oAguarde)

                ' The -888 text is set before confirming. If confirmation ends without writing its
                ' own message, this text stands instead of the empty message a successful close
                ' leaves behind.
                If strRetorno.bTrnOk Then
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = "-888 - (I) Erro ao Confirmar Venda"
                    WC_ConfirmarVenda(strPar, strRetorno, oAguarde)
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro FecharVenda - " & ex.Message

        Finally
            ' The client is cleared whatever the outcome, so the next IniciarWC creates a new one
            ' from the configuration loaded at that time.
            WC.wcElloMais = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Serializes any object with JavaScriptSerializer. Any serialization error returns an empty
    ''' string, which every JSON builder reports as -400 - Erro ao Gerar JSON.
    ''' </summary>
    Public Shared Function GerarJSON(Of T)(objeto As T) As String

        Dim oJSON As New JavaScriptSerializer

        GerarJSON = ""

        Try
            GerarJSON = oJSON.Serialize(objeto)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Deserializes XML with an XmlSerializer built for the runtime type of objeto, reading the
    ''' text as ISO-8859-1 bytes. objeto must not be Nothing, or GetType fails. Any failure,
    ''' including that one, returns Nothing.
    ''' </summary>
    Public Shared Function GerarClasse(Of T)(sXML As String, ByRef objeto As T)

        Try

            Dim sr As New System.IO.MemoryStream(System.Text.ASCIIEncoding.GetEncoding("iso-8859-1").GetBytes(sXML))
            Dim xs As New XmlSerializer(objeto.GetType)

            Return CType(xs.Deserialize(sr), T)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Deserializes JSON into T and does not read objeto. Any parse failure returns Nothing, which
    ''' VerificaRetorno reports as status -501.
    ''' </summary>
    Public Shared Function GerarClasseJSON(Of T)(ByVal sDados As String, ByRef objeto As T)

        Dim oJSON As New JavaScriptSerializer

        Try

            Return oJSON.Deserialize(Of T)(sDados)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Asks for a CPF in FormGetCliente and returns it in sCPF without separators. sCPF and the
    ''' result are cleared first, so a cancelled dialog leaves sCPF empty, the result False and the
    ''' message -2.
    ''' </summary>
    Public Shared Function PegarCPF(ByVal wTela As IWin32Window, ByRef sCPF As String, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean

        Dim oFormApp As FormGetCliente = Nothing

        PegarCPF = False
        sCPF = ""

        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try

            oFormApp = New FormGetCliente

            If (oFormApp.ShowDialog(wTela) = DialogResult.OK) Then

                ' Dots, dashes and slashes are removed, so 111.222.333-44 becomes 11122233344.
                sCPF = oFormApp.TextBoxCPF.Text.Replace(".", "").Replace("-", "").Replace("/", "")

                PegarCPF = True
                strRetorno.bTrnOk = True

            Else
                strRetorno.sMsg = " -2 -  Abandonado Pelo Usuário"
            End If

        Catch ex As Exception

            PegarCPF = False
            strRetorno.bTrnOk = False
            strRetorno.sMsg = " ElloMais.PegarCPF: " & ex.Message

        Finally

            If (oFormApp IsNot Nothing) Then
                oFormApp.Dispose()
                oFormApp = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Asks for a transaction number in FormGetAutorizacao. Cancelling leaves sNroAutorizacao empty
    ''' and returns False with the -2 message, and the ADM_ methods then skip the cancellation.
    ''' </summary>
    Public Shared Function PegarNroAutorizacao(ByVal wTela As IWin32Window, ByRef sNroAutorizacao As String, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean

        Dim oFormApp As FormGetAutorizacao = Nothing

        PegarNroAutorizacao = False
        sNroAutorizacao = ""

        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try

            oFormApp = New FormGetAutorizacao

            If (oFormApp.ShowDialog(wTela) = DialogResult.OK) Then

                ' Removing spaces, as in 12 34 becoming 1234, leaves the text the cancel builders
                ' convert with CInt. Text that is not a whole number makes that conversion throw,
                ' which is reported as -999.
                sNroAutorizacao = oFormApp.AutorizacaoMaskedTextBox.Text.Replace(" ", "")

                PegarNroAutorizacao = True
                strRetorno.bTrnOk = True

            Else
                strRetorno.sMsg = " -2 -  Abandonado Pelo Usuário"
            End If

        Catch ex As Exception

            PegarNroAutorizacao = False
            strRetorno.bTrnOk = False
            strRetorno.sMsg = " ElloMais.PegarNroAutorizacao: " & ex.Message

        Finally

            If (oFormApp IsNot Nothing) Then
                oFormApp.Dispose()
                oFormApp = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Lets the user pick the products to cancel in FormPbmCancelamento, turns each grid row into a
    ''' cancel item and sums a cancel amount. The list is created on the first row, so on OK with an
    ''' empty grid oProdutos stays Nothing and sValorCanc holds a zero amount.
    ''' </summary>
    Public Shared Function PegarProdTrans(ByVal wTela As IWin32Window, ByRef sValorCanc As String, ByRef oProdutos As List(Of clsCANCELAR_PRODUTOS.Produto), ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean

        Dim oFormApp As FormPbmCancelamento = Nothing
        Dim dValorCanc As Decimal = 0

        PegarProdTrans = False

        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try

            sValorCanc = ""

            oProdutos = Nothing

            oFormApp = New FormPbmCancelamento

            oFormApp.Text = " Cancelamento Parcial - Produtos"

            ' The net unit value fields are shown only for this partial-cancel use of the shared
            ' form.
            oFormApp.lblVlrUnitLiq.Visible = True
            oFormApp.txtVlrUnitLiq.Visible = True

            If (oFormApp.ShowDialog(wTela) = DialogResult.OK) Then

                For Each oItem As DataRow In oFormApp._dtItens.Rows

                    If (oProdutos Is Nothing) Then
                        oProdutos = New List(Of clsCANCELAR_PRODUTOS.Produto)()
                    End If

                    oProdutos.Add(New clsCANCELAR_PRODUTOS.Produto)

                    With oProdutos(oProdutos.Count - 1)

                        ' COD_PRODUTO fills both codigo_interno and ean, so the server sees the
                        ' same code in both fields.
                        .codigo_interno = oItem("COD_PRODUTO").ToString
                        .ean = oItem("COD_PRODUTO").ToString
                        ' Int rounds down, so a quantity of 2.7 is sent as 2. The amount summed
                        ' below uses the unrounded QTD_PEDIDO.
                        .quantidade_cancelada = Int(oItem("QTD_PEDIDO"))
                        .preco_liquido = oItem("VLR_ITEM")

                        ' Adds the row value that ProPublicas.Arredondar returns for VLR_ITEM and
                        ' QTD_PEDIDO with mode V and flag S. The same call produces the line
                        ' totals in WC_ValidarProdutos.
                        dValorCanc += ProPublicas.Arredondar("V", oItem("VLR_ITEM"), oItem("QTD_PEDIDO"), "", "S")

                    End With

                Next

                ' The total is formatted to two decimals and every dot and comma is removed,
                ' giving an amount in hundredths. A total formatted as 12,50 is sent as 1250.
                sValorCanc = objAUX.FormatDec(dValorCanc.ToString, 2, True).Replace(".", "").Replace(",", "")

                PegarProdTrans = True
                strRetorno.bTrnOk = True

            Else
                strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
            End If

        Catch ex As Exception

            PegarProdTrans = False
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "ElloMais.PegarProdTrans: " & ex.Message

        Finally

            If (oFormApp IsNot Nothing) Then
                oFormApp.Dispose()
                oFormApp = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Runs the authorization half of a sale: identify the beneficiary, open a transaction with
    ''' iniciar_venda, authorize the products with autorizar_venda, and show them for acceptance.
    ''' Each step runs only if the one before left strRetorno.bTrnOk True. The result is True only
    ''' when the user accepts the displayed products.
    ''' </summary>
    Public Shared Function PreAutorizacao(ByVal wTela As IWin32Window, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean

        Dim sNroCartao As String = New String(String.Empty)
        Dim sNroCPF As String = New String(String.Empty)

        Dim oFormCli As FormPSBuscarCliente

        PreAutorizacao = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações do Beneficiário"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            strRetorno.bTrnOk = False

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(wTela)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                ' Clearing the number sends the call down the new-transaction path below.
                strPar.sNroAutorizacao = ""

                If (String.IsNullOrEmpty(strPar.sNroAutorizacao)) Then

                    ' With no card or CPF in strPar, the beneficiary is chosen in
                    ' FormPSBuscarCliente, which gives both card and CPF. A value already in
                    ' sCartao is treated as the CPF, and the card number is left empty.
                    If (String.IsNullOrEmpty(strPar.sCartao)) Then

                        oFormCli = New FormPSBuscarCliente

                        oFormCli._oAguarde = oAguarde
                        oFormCli._oBeneficiario = Nothing

                        If (oFormCli.ShowDialog(wTela) = DialogResult.OK) Then

                            sNroCartao = oFormCli._oBeneficiario.numero_cartao
                            sNroCPF = oFormCli._oBeneficiario.cpf

                        Else
                            strRetorno.bTrnOk = False
                            strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                        End If

                    Else

                        sNroCartao = ""
                        sNroCPF = strPar.sCartao

                    End If

                    ' A cancelled search leaves both values empty, so the abandonment message is
                    ' written and, with bTrnOk False, the product steps below are skipped.
                    If (Not String.IsNullOrEmpty(sNroCartao) OrElse Not String.IsNullOrEmpty(sNroCPF)) Then
                        ' WC_AbrirTransacao receives sNroCartao and sNroCPF ByRef and replaces
                        ' them with the card and CPF the server returns. The product request and
                        ' the final strRetorno.sCartao therefore use the server's values.
                        WC_AbrirTransacao(sNroCartao, sNroCPF, strPar, strRetorno, oAguarde)
                    Else
                        strRetorno.bTrnOk = False
                        strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                    End If

                Else

                    strRetorno.bTrnOk = True
                    strRetorno.sNroAutorizacao = strPar.sNroAutorizacao

                    sNroCartao = ""
                    sNroCPF = strPar.sCartao

                End If

                If (strRetorno.bTrnOk) Then

                    strRetorno.bTrnOk = False
                    ' The -888 text stands if validation returns without writing its own message.
                    strRetorno.sMsg = "-888 - (I) Erro ao Validar Produto"

                    WC_ValidarProdutos(sNroCartao, sNroCPF, strPar, strRetorno, oAguarde)

                    If (strRetorno.bTrnOk) Then
                        ' The wait form is passed as the owner window, and
                        ' ExibirProdutosConsultados hands it on to the display form.
                        PreAutorizacao = ExibirProdutosConsultados(oAguarde, strPar, strRetorno)
                    End If

                    If PreAutorizacao Then
                        ' On acceptance strRetorno.sCartao holds the CPF, not the card number that
                        ' WC_ValidarProdutos had put there.
                        strRetorno.sCartao = sNroCPF
                    End If

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro PreAutorizacao - " & ex.Message

        Finally
            ' The shared client is dropped here for every outcome. The WC_ steps called above
            ' reuse it but never clear it.
            WC.wcElloMais = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Turns a raw response into success or into a status and message. The status advances as each
    ''' stage passes: -500 for no data, -501 when the text cannot be parsed into T, -502 once
    ''' parsed, -509 when the status field is empty, the server's own status otherwise, and -999 for
    ''' any exception. Only status 0 succeeds, and then both outputs are emptied in Finally. objeto
    ''' is late-bound, so T must expose status and msg, or transacao.status and transacao.msg for
    ''' the complete-start type.
    ''' </summary>
    Private Shared Function VerificaRetorno(Of T)(ByVal sDados As String, ByRef objeto As Object, ByRef sStatus As String, ByRef sMsg As String) As Boolean

        VerificaRetorno = False

        Try

            sStatus = "-500"
            sMsg = "Sem Resposta"

            If Not String.IsNullOrEmpty(sDados) Then

                sStatus = "-501"
                sMsg = "Erro Lendo JSON (Retorno)"

                ' The placeholder object passed in is replaced by the parsed one, or by Nothing
                ' when parsing fails.
                objeto = GerarClasseJSON(Of T)(sDados, objeto)

                If (objeto IsNot Nothing) Then

                    sStatus = "-502"
                    sMsg = "Erro Lendo JSON (Carregando)"

                    ' The complete-start response nests its status and message under transacao, so
                    ' they are read there. Every other type carries them at the top level.
                    If TypeOf objeto Is clsINICIAR_VENDA_COMPLETO_RET.Rootobject Then

                        If String.IsNullOrEmpty(objeto.transacao.status) Then
                            sStatus = "-509"
                            sMsg = "LayOut JSON Inválido"
                        Else
                            ' The same rule as the generic branch applies: any status other than 0
                            ' copies transacao.msg into sMsg.
                            sStatus = objeto.transacao.status.ToString
                        End If

                        If sStatus = "0" Then
                            VerificaRetorno = True
                        Else
                            sMsg = objeto.transacao.msg.ToString
                        End If

                    Else

                        ' After -509, the status is still not 0, so the msg read below replaces
                        ' the layout text. A missing msg then fails in ToString and ends as -999.
                        If String.IsNullOrEmpty(objeto.status) Then
                            sStatus = "-509"
                            sMsg = "LayOut JSON Inválido"
                        Else
                            sStatus = objeto.status.ToString
                        End If

                        If sStatus = "0" Then
                            VerificaRetorno = True
                        Else
                            ' For an answer such as status 3 with msg x, sStatus becomes 3 and
                            ' sMsg x, and callers join them as 3 - x.
                            sMsg = objeto.msg.ToString
                        End If

                    End If

                End If

            End If

        Catch ex As Exception

            ' Covers late-binding failures such as a type without the expected status or msg
            ' members.
            sStatus = "-999"
            sMsg = ex.Message

        Finally

            ' On success both outputs are empty. Callers that pass strRetorno.sMsg here therefore
            ' start from a blank message, which ADM_CancelamentoPARCIAL then builds on.
            If (VerificaRetorno) Then
                sStatus = ""
                sMsg = ""
            End If

        End Try

    End Function

    ''' <summary>
    ''' Cancels a whole transaction through cancelar_venda. A number already in
    ''' strPar.sNroAutorizacao is used as given. Otherwise FormGetAutorizacao asks for one, and
    ''' cancelling that dialog ends with its -2 message and a False result.
    ''' </summary>
    Public Shared Function ADM_CancelamentoTOTAL(ByVal sQuemChama As String, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean

        Dim oRetorno As Object = Nothing
        Dim sNroCartao As String = New String(String.Empty)

        ADM_CancelamentoTOTAL = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações da Transacao"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            ' The wait form doubles as the owner window for any configuration prompt.
            Configuracao(oAguarde)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                ' OrElse skips the dialog when a number is already present. The dialog writes the
                ' entered number straight into strPar.sNroAutorizacao.
                If (Not String.IsNullOrEmpty(strPar.sNroAutorizacao)) OrElse (PegarNroAutorizacao(FormAguarde._wMe, strPar.sNroAutorizacao, strRetorno)) Then

                    oRetorno = JSONCancelamentoTOTAL(oAguarde, strPar.sNroAutorizacao, strRetorno)

                    If oRetorno IsNot Nothing Then
                        oAguarde.sTpMsg = "4"
                        oAguarde.Display("Cancelamento OK")
                        strRetorno.bTrnOk = True
                        ' An empty server msg is replaced by a local success text naming the
                        ' transaction. Otherwise the server's msg becomes the result message.
                        If String.IsNullOrEmpty(CType(oRetorno, clsCANCELAR_VENDA_RET.Rootobject).msg) Then
                            strRetorno.sMsg = "Transação [" & strPar.sNroAutorizacao & "], Cancelada com Sucesso"
                        Else
                            strRetorno.sMsg = CType(oRetorno, clsCANCELAR_VENDA_RET.Rootobject).msg
                        End If
                        ADM_CancelamentoTOTAL = True
                    End If

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_CancelamentoTOTAL - " & ex.Message

        Finally
            WC.wcElloMais = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Cancels chosen products of a transaction through cancelar_produtos. The transaction number
    ''' is always asked for, and the product picker opens only if that dialog returns OK. The server
    ''' call can succeed while single products fail, and the result is False whenever any product
    ''' fails.
    ''' </summary>
    Public Shared Function ADM_CancelamentoPARCIAL(ByVal sQuemChama As String, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean

        Dim oRetorno As Object = Nothing
        Dim sNroCartao As String = New String(String.Empty)
        Dim oProdutos As List(Of clsCANCELAR_PRODUTOS.Produto)
        Dim sValorCancelamento As String = New String(String.Empty)

        ADM_CancelamentoPARCIAL = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações Para Cancelamento"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(oAguarde)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                oProdutos = Nothing

                If (PegarNroAutorizacao(FormAguarde._wMe, strPar.sNroAutorizacao, strRetorno)) AndAlso
                   (PegarProdTrans(FormAguarde._wMe, sValorCancelamento, oProdutos, strRetorno)) Then

                    ' sValorCancelamento is built by PegarProdTrans, but this builder does not
                    ' place it in the request.
                    oRetorno = JSONCancelarProdTrans(oAguarde, strPar.sNroAutorizacao, sValorCancelamento, oProdutos, strRetorno)

                    If (oRetorno IsNot Nothing) Then

                        oAguarde.sTpMsg = "4"
                        oAguarde.Display("Cancelamento OK - Verificando Itens")
                        strRetorno.bTrnOk = True

                        ' Each returned product is checked on its own. A product with an empty
                        ' status, or a status other than 0, clears bTrnOk and adds a line to sMsg.
                        For Each oItem As clsCANCELAR_PRODUTOS_RET.Produto In CType(oRetorno, clsCANCELAR_PRODUTOS_RET.Rootobject).produtos

                            If String.IsNullOrEmpty(oItem.status) OrElse
                               (oItem.status <> "0") Then

                                If String.IsNullOrEmpty(oItem.status) Then
                                    ' An empty product status is shown as -509 with the layout
                                    ' message, so it reads like the whole-response check in
                                    ' VerificaRetorno.
                                    oItem.status = "-509"
                                    oItem.msg = "LayOut JSON Inválido"
                                End If

                                strRetorno.bTrnOk = False
                                ' Each failing product appends two lines, such as Produto: 789
                                ' followed by an indented 2 - x, to sMsg. VerificaRetorno emptied
                                ' sMsg on the successful call, so the list starts blank.
                                strRetorno.sMsg += "Produto: " & oItem.ean & (ControlChars.Cr) & "   " & oItem.status & " - " & oItem.msg & (ControlChars.Cr)

                            End If

                        Next

                        ' The header, either the local success text or the server's msg, goes
                        ' before the product list with a blank line between them. It appears even
                        ' when products failed.
                        If String.IsNullOrEmpty(CType(oRetorno, clsCANCELAR_PRODUTOS_RET.Rootobject).msg) Then
                            strRetorno.sMsg = "Transação [" & strPar.sNroAutorizacao & "], Cancelada com Sucesso" & (ControlChars.Cr) & (ControlChars.Cr) & strRetorno.sMsg
                        Else
                            strRetorno.sMsg = CType(oRetorno, clsCANCELAR_PRODUTOS_RET.Rootobject).msg & (ControlChars.Cr) & (ControlChars.Cr) & strRetorno.sMsg
                        End If

                        ' The result follows bTrnOk after the product loop, so one rejected
                        ' product makes the whole operation report failure.
                        ADM_CancelamentoPARCIAL = strRetorno.bTrnOk

                    End If

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_CancelamentoPARCIAL - " & ex.Message

        Finally
            WC.wcElloMais = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Asks for a CPF, writes it into strPar.sCartao, requests historico_cliente with it, and shows
    ''' the returned list in FormEMGridGenerica. An answer with no history, or an empty one, counts
    ''' as failure with a no-history message, even when the server reported status 0.
    ''' </summary>
    Public Shared Function ADM_HistoricoCliente(ByVal sQuemChama As String, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean

        Dim oRetorno As Object = Nothing
        Dim sNroCartao As String = New String(String.Empty)

        ADM_HistoricoCliente = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações Para Historico de Cliente"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(oAguarde)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                ' PegarCPF writes the cleaned CPF into strPar.sCartao, the field
                ' JSONHistoricoCliente reads.
                If PegarCPF(FormAguarde._wMe, strPar.sCartao, strRetorno) Then

                    oRetorno = JSONHistoricoCliente(oAguarde, strPar, strRetorno)

                    If (oRetorno IsNot Nothing) Then

                        oAguarde.sTpMsg = "4"
                        oAguarde.Display("Consulta OK - Verificando Itens")
                        ' JSONHistoricoCliente set bTrnOk True on status 0. This line can turn
                        ' that into failure: historico must exist and hold at least one entry.
                        strRetorno.bTrnOk = (CType(oRetorno, clsHISTORICO_CLIENTE_RET.Rootobject).historico IsNot Nothing AndAlso CType(oRetorno, clsHISTORICO_CLIENTE_RET.Rootobject).historico.Count > 0)

                        If (strRetorno.bTrnOk) Then

                            Dim ofrmExibir As New FormEMGridGenerica
                            ofrmExibir._oAguarde = oAguarde
                            ofrmExibir._oDados = CType(oRetorno, clsHISTORICO_CLIENTE_RET.Rootobject).historico

                            ' The grid is shown modally over the wait form and receives the
                            ' history list itself as its data.
                            ofrmExibir.ShowDialog(oAguarde)

                        Else
                            strRetorno.sMsg = "CPF [" & strPar.sCartao & "], sem Histórico de Compras"
                        End If

                        ADM_HistoricoCliente = strRetorno.bTrnOk

                    End If

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_HistoricoCliente - " & ex.Message

        Finally
            WC.wcElloMais = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Opens a transaction through iniciar_venda and stores the returned authorization number and
    ''' card in strRetorno. sCartao and sCPF are ByRef and are overwritten with the server's card
    ''' and CPF, so the caller's variables change. The client is reused when already open and is not
    ''' cleared here. The calling entry point does that.
    ''' </summary>
    Public Shared Function WC_AbrirTransacao(ByRef sCartao As String, ByRef sCPF As String, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean

        Dim oAutorizar As Object = Nothing
        Dim sDados As String = New String(String.Empty)

        WC_AbrirTransacao = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Abrir Transação"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(oAguarde)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                ' The operator CPF comes from strPar.sCPFVendedorSistema, and an empty one is sent
                ' as an empty string.
                oAutorizar = JSONAbrirTransacao(oAguarde, sCartao, sCPF, strPar.sCPFVendedorSistema, strRetorno)

                If (oAutorizar IsNot Nothing) Then

                    oAguarde.sTpMsg = "4"
                    oAguarde.Display("Autorização " & CType(oAutorizar, clsINICIAR_VENDA_RET.Rootobject).autorizacao)

                    With CType(oAutorizar, clsINICIAR_VENDA_RET.Rootobject)
                        strRetorno.sNroAutorizacao = .autorizacao
                        strRetorno.sCartao = .cartao
                        sCPF = .cpf
                    End With

                    oAutorizar = Nothing
                    ' sCartao takes the server's card through strRetorno, so card and CPF both
                    ' reach the caller as the server returned them.
                    sCartao = strRetorno.sCartao

                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""

                    WC_AbrirTransacao = True

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_AbrirTransacao - " & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Confirms a closed sale through confirmar_venda. On success it leaves bTrnOk True and an
    ''' empty message, and FecharVenda's -888 text is overwritten in both outcomes.
    ''' </summary>
    Public Shared Function WC_ConfirmarVenda(ByVal strPar As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean

        Dim sRetorno As String = New String(String.Empty)

        WC_ConfirmarVenda = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Confirmar Venda"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(oAguarde)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                Dim oAutorizar As Object = JSONConfirmarVenda(oAguarde, strPar, strRetorno)

                If (oAutorizar IsNot Nothing) Then

                    oAguarde.sTpMsg = "4"
                    oAguarde.Display("Venda Confirmada" & strPar.sNroAutorizacao)

                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""

                    WC_ConfirmarVenda = True

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_ConfirmarVenda - " & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Closes a sale through fechar_venda and stores the receipt text the server returns in
    ''' strRetorno.sComprovante. FecharVenda confirms the sale only after this returns success.
    ''' </summary>
    Public Shared Function WC_FecharVenda(ByVal strPar As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean

        Dim sRetorno As String = New String(String.Empty)
        Dim oAutorizar As Object = Nothing

        WC_FecharVenda = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Fechar Venda"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(oAguarde)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                oAutorizar = JSONFecharVenda(oAguarde, strPar, strRetorno)

                If (oAutorizar IsNot Nothing) Then

                    oAguarde.sTpMsg = "4"
                    oAguarde.Display("Confirmando Venda " & strPar.sNroAutorizacao)

                    With CType(oAutorizar, clsFECHAR_VENDA_RET.Rootobject)

                        ' Receipt lines are joined with CRLF, so a cupom of A and B becomes A, a
                        ' line break, then B. A missing or empty cupom gives an empty receipt.
                        If (.cupom IsNot Nothing AndAlso .cupom.Count > 0) Then
                            strRetorno.sComprovante = String.Join(vbCrLf, .cupom)
                        Else
                            strRetorno.sComprovante = ""
                        End If

                    End With

                    oAutorizar = Nothing

                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""

                    WC_FecharVenda = True

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_FecharVenda - " & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Sends the sale's products to autorizar_venda and rebuilds strRetorno.strItemPadrao from the
    ''' answer. Returned products are paired with request items by position: entry iPos of the
    ''' answer is matched with item iPos of strPar.strItemPadrao. The server must return them in the
    ''' same order, and an answer with more entries than the request makes Item(iPos) throw,
    ''' reported as a WC_ValidarProdutos error.
    ''' </summary>
    Public Shared Function WC_ValidarProdutos(ByVal sCartao As String, ByVal sCPF As String, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean

        Dim oAutorizar As Object = Nothing
        Dim oOut As New MedicamentoPadrao

        WC_ValidarProdutos = False

        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Validação Produtos"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para ElloMais")
            oAguarde.Start()

            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If

            Configuracao(oAguarde)

            oAguarde.Display("Iniciando Serviço (ElloMais)")

            WC.wcElloMais = WC.IniciarWC

            If (WC.wcElloMais IsNot Nothing) Then

                ' sID is the transaction number that WC_AbrirTransacao just placed in strRetorno.
                oAutorizar = JSONValidarProdutos(oAguarde, sCartao, sCPF, strRetorno.sNroAutorizacao, strPar, strRetorno)

                If (oAutorizar IsNot Nothing) Then

                    oAguarde.sTpMsg = "4"
                    oAguarde.Display("Retorno ElloMais - OK ")

                    ' The item list is rebuilt from scratch, so items the server did not return
                    ' disappear from the result.
                    strRetorno.strItemPadrao = New List(Of MedicamentoPadrao)

                    With CType(oAutorizar, clsAUTORIZAR_VENDA_RET.Rootobject)

                        strRetorno.sNroAutorizacao = .autorizacao

                        For iPos As Integer = 0 To .produtos.Count - 1

                            oOut = Nothing

                            ' M marks a product approved with status 0, and an empty code marks a
                            ' rejected one. EnviarProdutosNovos later resends exactly the items
                            ' with an empty code.
                            oOut.sCOD_ADMINISTRADOR = IIf(.produtos.Item(iPos).status <> "0", "", "M")
                            oOut.sCodEAN = .produtos.Item(iPos).ean
                            oOut.sCodPrd = oOut.sCodEAN

                            oOut.sStatus = .produtos.Item(iPos).status
                            oOut.sMensagem01 = .produtos.Item(iPos).msg

                            oOut.dAssumirVlrPrdBrutoPBM = .produtos.Item(iPos).preco_bruto

                            ' The line totals for net, discount and gross come from Arredondar
                            ' applied to the server's unit value and quantity. The unit fields
                            ' keep the server's per-unit figures as they came.
                            oOut.dVlrPrdLiq = Arredondar("V", .produtos.Item(iPos).preco_liquido, .produtos.Item(iPos).quantidade, "", "S")
                            oOut.dQtdAutorizada = .produtos.Item(iPos).quantidade

                            oOut.dDescontoPercentual = .produtos.Item(iPos).perc_desconto
                            oOut.dDescontoValorUnit = .produtos.Item(iPos).valor_desconto
                            oOut.dDescontoValor = Arredondar("V", .produtos.Item(iPos).valor_desconto, .produtos.Item(iPos).quantidade, "", "S")

                            oOut.dVlrPrcAtUnit = .produtos.Item(iPos).preco_bruto
                            oOut.dVlrPrdBruto = Arredondar("V", .produtos.Item(iPos).preco_bruto, .produtos.Item(iPos).quantidade, "", "S")

                            ' No reimbursement value is taken from this API, so it is always zero.
                            oOut.dVlrReembolso = 0

                            ' Description, requested quantity, sequence and prescription data are
                            ' not taken from the answer. They are copied from the request item in
                            ' the same position.
                            oOut.sDscPrd = strPar.strItemPadrao.Item(iPos).sDscPrd
                            oOut.dQtdSolicitada = strPar.strItemPadrao.Item(iPos).dQtdSolicitada
                            oOut.iSequencial = strPar.strItemPadrao.Item(iPos).iSequencial

                            oOut.strReceita.sDATARECEITA = strPar.strItemPadrao.Item(iPos).strReceita.sDATARECEITA
                            oOut.strReceita.sNUMPRESCRITOR = strPar.strItemPadrao.Item(iPos).strReceita.sNUMPRESCRITOR
                            oOut.strReceita.sNUMRECEITA = strPar.strItemPadrao.Item(iPos).strReceita.sNUMRECEITA
                            oOut.strReceita.sTIPOPRESCRITOR = strPar.strItemPadrao.Item(iPos).strReceita.sTIPOPRESCRITOR
                            oOut.strReceita.sUFPRESCRITOR = strPar.strItemPadrao.Item(iPos).strReceita.sUFPRESCRITOR

                            strRetorno.strItemPadrao.Add(oOut)

                        Next

                    End With

                    oAutorizar = Nothing

                    ' The card passed in is the one WC_AbrirTransacao already replaced with the
                    ' server's value.
                    strRetorno.sCartao = sCartao

                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""

                    WC_ValidarProdutos = True

                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If

            oAguarde.subStop()

        Catch ex As Exception

            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_ValidarProdutos - " & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Builds the iniciar_venda request, posts it and returns the parsed clsINICIAR_VENDA_RET
    ''' object. On any failure it returns Nothing, with bTrnOk False and sMsg in the form status -
    ''' message. Each builder below follows the same order: wait text, user from configuration,
    ''' timestamp, serialize, convert, log the request, post, log the answer, verify. Each one ends
    ''' by setting sTpMsg to 3 in Finally.
    ''' </summary>
    Public Shared Function JSONAbrirTransacao(ByVal oAguarde As FormAguarde, ByVal sCartao As String, ByVal sCPF As String, ByVal sCPFVendedor As String, ByRef strRetorno As ConfirmacaoAutorizacao) As Object

        Dim obj As New clsINICIAR_VENDA.Rootobject

        JSONAbrirTransacao = Nothing

        Try

            oAguarde.sTpMsg = "0"
            oAguarde.Display("Aguardando Resposta do ElloMais")

            obj.acesso = New clsINICIAR_VENDA.Acesso
            obj.acesso.usuario = _strWSCfg.UserName

            obj.cartao = sCartao
            obj.cpf = sCPF

            ' A missing or empty operator CPF is sent as an empty string.
            obj.cpf_operador = IIf(String.IsNullOrEmpty(sCPFVendedor), "", sCPFVendedor)

            ' Spaces and colons are removed from the text DToST returns before it is sent as the
            ' local date and time.
            obj.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")

            Dim sDados As String = GerarJSON(Of clsINICIAR_VENDA.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            ' The request is logged before the empty-body check, so a serialization failure still
            ' writes an AC >> WC entry with an empty body.
            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.iniciar_venda.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.iniciar_venda.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ElloMais")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                ' A new result object is placed in the return value only so it can be passed
                ' ByRef. VerificaRetorno replaces it with the parsed object or with Nothing.
                JSONAbrirTransacao = New clsINICIAR_VENDA_RET.Rootobject
                If (Not VerificaRetorno(Of clsINICIAR_VENDA_RET.Rootobject)(sDados, JSONAbrirTransacao, strRetorno.sStatus, strRetorno.sMsg)) Then
                    JSONAbrirTransacao = Nothing
                    strRetorno.bTrnOk = False
                    ' Joins the code and text from VerificaRetorno, for example -501 - Erro Lendo
                    ' JSON (Retorno).
                    strRetorno.sMsg = strRetorno.sStatus & " - " & strRetorno.sMsg
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONAbrirTransacao = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Looks up clients by chave and tipo through consultar_clientes. It reports only through sMsg,
    ''' not through a result structure: on success sMsg is empty and the parsed
    ''' clsBUSCAR_CLIENTE_RET object is returned.
    ''' </summary>
    Public Shared Function JSONBuscarCliente(ByVal oAguarde As FormAguarde, ByVal sNome As String, ByVal iTipo As Integer, ByRef sMsg As String) As Object

        Dim obj As New clsBUSCAR_CLIENTE.Rootobject

        JSONBuscarCliente = Nothing

        Try

            Dim sStatus As String = ""

            sMsg = ""

            oAguarde.sTpMsg = "999"
            oAguarde.Display("Aguardando Resposta do ELLOMAIS")

            obj.chave = sNome
            obj.tipo = iTipo

            Dim sDados As String = GerarJSON(Of clsBUSCAR_CLIENTE.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.consultar_clientes.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.consultar_clientes.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ELLOMAIS")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                JSONBuscarCliente = New clsBUSCAR_CLIENTE_RET.Rootobject

                ' Status goes to a local variable, so callers see only the combined status -
                ' message text.
                If (Not VerificaRetorno(Of clsBUSCAR_CLIENTE_RET.Rootobject)(sDados, JSONBuscarCliente, sStatus, sMsg)) Then
                    JSONBuscarCliente = Nothing
                    sMsg = sStatus & " - " & sMsg
                Else
                    sMsg = ""
                End If

            Else
                sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            sMsg = "-999 - " & ex.Message
            JSONBuscarCliente = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Builds the cancelar_venda request from the transaction number, the configured user and the
    ''' operator CPF held in strRetorno, posts it and returns the parsed clsCANCELAR_VENDA_RET
    ''' object, or Nothing on failure.
    ''' </summary>
    Private Shared Function JSONCancelamentoTOTAL(ByVal oAguarde As FormAguarde, ByVal sId As String, ByRef strRetorno As ConfirmacaoAutorizacao) As Object

        Dim obj As New clsCANCELAR_VENDA.Rootobject

        JSONCancelamentoTOTAL = Nothing

        Try

            oAguarde.sTpMsg = "999"
            oAguarde.Display("Aguardando Resposta do ElloMais")

            obj.acesso = New clsCANCELAR_VENDA.Acesso
            obj.acesso.usuario = _strWSCfg.UserName

            ' A number that CInt cannot convert throws here and is reported as -999 before any
            ' request is sent.
            obj.autorizacao = CInt(sId)

            obj.cpf_operador = IIf(String.IsNullOrEmpty(strRetorno.sCPFVendedorSistema), "", strRetorno.sCPFVendedorSistema)

            obj.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")

            Dim sDados As String = GerarJSON(Of clsCANCELAR_VENDA.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.cancelar_venda.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.cancelar_venda.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ElloMais")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                JSONCancelamentoTOTAL = New clsCANCELAR_VENDA_RET.Rootobject

                If (Not VerificaRetorno(Of clsCANCELAR_VENDA_RET.Rootobject)(sDados, JSONCancelamentoTOTAL, strRetorno.sStatus, strRetorno.sMsg)) Then
                    JSONCancelamentoTOTAL = Nothing
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = strRetorno.sStatus & " - " & strRetorno.sMsg
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONCancelamentoTOTAL = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Builds the cancelar_produtos request from the transaction number and the products picked in
    ''' PegarProdTrans, posts it and returns the parsed clsCANCELAR_PRODUTOS_RET object, whose
    ''' per-product statuses ADM_CancelamentoPARCIAL checks.
    ''' </summary>
    Private Shared Function JSONCancelarProdTrans(ByVal oAguarde As FormAguarde, ByVal sId As String, ByVal sValorCanc As String, ByVal oProdutos As List(Of clsCANCELAR_PRODUTOS.Produto), ByRef strRetorno As ConfirmacaoAutorizacao) As Object

        Dim obj As New clsCANCELAR_PRODUTOS.Rootobject

        JSONCancelarProdTrans = Nothing

        Try

            oAguarde.sTpMsg = "999"
            oAguarde.Display("Aguardando Resposta do ElloMais")

            obj.acesso = New clsCANCELAR_PRODUTOS.Acesso
            obj.produtos = New List(Of clsCANCELAR_PRODUTOS.Produto)()
            obj.acesso.usuario = _strWSCfg.UserName

            obj.autorizacao = CInt(sId)

            obj.cpf_operador = IIf(String.IsNullOrEmpty(strRetorno.sCPFVendedorSistema), "", strRetorno.sCPFVendedorSistema)

            obj.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")

            ' The list from PegarProdTrans replaces the empty one created above. If that list is
            ' Nothing, produtos is serialized as null.
            obj.produtos = oProdutos

            Dim sDados As String = GerarJSON(Of clsCANCELAR_PRODUTOS.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.cancelar_produtos.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.cancelar_produtos.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ElloMais")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                ' Removes three spaces after produtos, so an answer whose key reads produtos
                ' followed by three spaces still fills the produtos list.
                sDados = sDados.Replace("produtos   ", "produtos")

                JSONCancelarProdTrans = New clsCANCELAR_PRODUTOS_RET.Rootobject

                If (Not VerificaRetorno(Of clsCANCELAR_PRODUTOS_RET.Rootobject)(sDados, JSONCancelarProdTrans, strRetorno.sStatus, strRetorno.sMsg)) Then
                    JSONCancelarProdTrans = Nothing
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = strRetorno.sStatus & " - " & strRetorno.sMsg
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONCancelarProdTrans = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Sends the transaction number, terminal, document type and document number (sNroCupom) to
    ''' confirmar_venda. The card goes empty and the CPF comes from strDadosPadrao.sCartao. Status
    ''' goes to a local variable, so only the combined message reaches strRetorno.
    ''' </summary>
    Public Shared Function JSONConfirmarVenda(ByVal oAguarde As FormAguarde, ByVal strPar As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento) As Object

        Dim obj As New clsCONFIRMAR_VENDA.Rootobject

        JSONConfirmarVenda = Nothing

        Try

            Dim sStatus As String = ""

            oAguarde.sTpMsg = "0"
            oAguarde.Display("Aguardando Resposta do ElloMais")

            obj.acesso = New clsCONFIRMAR_VENDA.Acesso
            obj.acesso.usuario = _strWSCfg.UserName

            obj.cartao = ""
            obj.cpf = strPar.strDadosPadrao.sCartao

            obj.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")

            ' Both transaction number and document type pass through CInt, so each must be a whole
            ' number or the call ends as -999.
            obj.autorizacao = CInt(strPar.sNroAutorizacao)
            obj.terminal = strPar.sCodTerminal
            obj.tipodocumento = CInt(strPar.strDadosPadrao.sTipoDocumento)
            obj.documento = strPar.sNroCupom

            Dim sDados As String = GerarJSON(Of clsCONFIRMAR_VENDA.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.confirmar_venda.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.confirmar_venda.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ElloMais")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                JSONConfirmarVenda = New clsCONFIRMAR_VENDA_RET.Rootobject

                If (Not VerificaRetorno(Of clsCONFIRMAR_VENDA_RET.Rootobject)(sDados, JSONConfirmarVenda, sStatus, strRetorno.sMsg)) Then
                    JSONConfirmarVenda = Nothing
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = sStatus & " - " & strRetorno.sMsg
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONConfirmarVenda = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Sends only the configured user, the CPF from strDadosPadrao.sCartao, an empty card, the
    ''' timestamp and the transaction number to fechar_venda. The answer's cupom lines become the
    ''' receipt in WC_FecharVenda.
    ''' </summary>
    Public Shared Function JSONFecharVenda(ByVal oAguarde As FormAguarde, ByVal strPar As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento) As Object

        Dim obj As New clsFECHAR_VENDA.Rootobject

        JSONFecharVenda = Nothing

        Try

            Dim sStatus As String = ""

            oAguarde.sTpMsg = "0"
            oAguarde.Display("Aguardando Resposta do ElloMais")

            obj.acesso = New clsFECHAR_VENDA.Acesso
            obj.acesso.usuario = _strWSCfg.UserName

            obj.cartao = ""
            obj.cpf = strPar.strDadosPadrao.sCartao

            obj.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")
            obj.autorizacao = CInt(strPar.sNroAutorizacao)

            Dim sDados As String = GerarJSON(Of clsFECHAR_VENDA.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.fechar_venda.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.fechar_venda.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ElloMais")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                JSONFecharVenda = New clsFECHAR_VENDA_RET.Rootobject

                If (Not VerificaRetorno(Of clsFECHAR_VENDA_RET.Rootobject)(sDados, JSONFecharVenda, sStatus, strRetorno.sMsg)) Then
                    JSONFecharVenda = Nothing
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = sStatus & " - " & strRetorno.sMsg
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONFecharVenda = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other builders, this one sets bTrnOk True and clears sMsg on success, and
    ''' ADM_HistoricoCliente then narrows that by checking the list. The request carries just the
    ''' CPF, with no access block or timestamp.
    ''' </summary>
    Public Shared Function JSONHistoricoCliente(ByVal oAguarde As FormAguarde, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao) As Object

        Dim obj As New clsHISTORICO_CLIENTE.Rootobject

        JSONHistoricoCliente = Nothing

        Try

            oAguarde.sTpMsg = "999"
            oAguarde.Display("Aguardando Resposta do ELLOMAIS")

            obj.cpf = strPar.sCartao

            Dim sDados As String = GerarJSON(Of clsHISTORICO_CLIENTE.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            ' The ADM enum, not the METODOS enum, supplies historico_cliente as both the log label
            ' and the function name.
            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_ADM.historico_cliente.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_ADM.historico_cliente.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ELLOMAIS")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                JSONHistoricoCliente = New clsHISTORICO_CLIENTE_RET.Rootobject

                If (Not VerificaRetorno(Of clsHISTORICO_CLIENTE_RET.Rootobject)(sDados, JSONHistoricoCliente, strRetorno.sStatus, strRetorno.sMsg)) Then
                    JSONHistoricoCliente = Nothing
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = strRetorno.sStatus & " - " & strRetorno.sMsg
                Else
                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONHistoricoCliente = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Works like JSONAbrirTransacao but posts to iniciar_venda_completo and parses
    ''' clsINICIAR_VENDA_COMPLETO_RET. That type keeps its status under transacao, the case
    ''' VerificaRetorno handles separately.
    ''' </summary>
    Public Shared Function JSONIniciarVendaCompleto(ByVal oAguarde As FormAguarde, ByVal sCartao As String, ByVal sCPF As String, ByVal sCPFVendedor As String, ByRef strRetorno As ConfirmacaoAutorizacao) As Object

        Dim obj As New clsINICIAR_VENDA_COMPLETO.Rootobject

        JSONIniciarVendaCompleto = Nothing

        Try

            oAguarde.sTpMsg = "0"
            oAguarde.Display("Aguardando Resposta do ElloMais")

            obj.acesso = New clsINICIAR_VENDA_COMPLETO.Acesso
            obj.acesso.usuario = _strWSCfg.UserName

            obj.cartao = sCartao
            obj.cpf = sCPF

            obj.cpf_operador = IIf(String.IsNullOrEmpty(sCPFVendedor), "", sCPFVendedor)

            obj.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")

            Dim sDados As String = GerarJSON(Of clsINICIAR_VENDA_COMPLETO.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.iniciar_venda_completo.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.iniciar_venda_completo.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ElloMais")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                JSONIniciarVendaCompleto = New clsINICIAR_VENDA_COMPLETO_RET.Rootobject
                If (Not VerificaRetorno(Of clsINICIAR_VENDA_COMPLETO_RET.Rootobject)(sDados, JSONIniciarVendaCompleto, strRetorno.sStatus, strRetorno.sMsg)) Then
                    JSONIniciarVendaCompleto = Nothing
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = strRetorno.sStatus & " - " & strRetorno.sMsg
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONIniciarVendaCompleto = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Builds the autorizar_venda request from every item in strPar.strItemPadrao and the current
    ''' transaction number, posts it and returns the parsed clsAUTORIZAR_VENDA_RET object. The
    ''' caller maps the returned products back by position.
    ''' </summary>
    Public Shared Function JSONValidarProdutos(ByVal oAguarde As FormAguarde, ByVal sCartao As String, ByVal sCPF As String, ByVal sID As String, ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao) As Object

        Dim obj As New clsAUTORIZAR_VENDA.Rootobject

        JSONValidarProdutos = Nothing

        Try

            oAguarde.sTpMsg = "0"
            oAguarde.Display("Aguardando Resposta do ElloMais" & (ControlChars.Cr) & "ID: " & sID)

            Dim oProdutos As List(Of clsAUTORIZAR_VENDA.Produto) = Nothing

            obj.acesso = New clsAUTORIZAR_VENDA.Acesso
            obj.produtos = New List(Of clsAUTORIZAR_VENDA.Produto)()
            obj.acesso.usuario = _strWSCfg.UserName

            obj.cartao = sCartao
            obj.cpf = sCPF
            obj.cpf_operador = If(strPar.sCPFVendedorSistema Is Nothing, "", strPar.sCPFVendedorSistema)

            ' sID must convert with CInt, so the transaction must already be open.
            obj.autorizacao = CInt(sID)
            obj.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")

            ' Asks, with No as the default button, whether payment is on store credit or
            ' agreement, and Yes sets sem_desconto. The question appears on every product
            ' validation, including the resend in EnviarProdutosNovos.
            obj.sem_desconto = (MessageBox.Show(oAguarde, "Pagamento em Crediário/Convênio ?",
                                                "Atenção",
                                                MessageBoxButtons.YesNo,
                                                MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes)

            For Each oItem As MedicamentoPadrao In strPar.strItemPadrao

                ' The list is created on the first item, so an empty item list leaves it Nothing
                ' and produtos is serialized as null, not as an empty array.
                If (oProdutos Is Nothing) Then
                    oProdutos = New List(Of clsAUTORIZAR_VENDA.Produto)()
                End If

                oProdutos.Add(New clsAUTORIZAR_VENDA.Produto)

                With oProdutos(oProdutos.Count - 1)

                    .ean = oItem.sCodEAN
                    ' The EAN code is also sent as the internal code, matching how PegarProdTrans
                    ' fills cancel items.
                    .codigo_interno = oItem.sCodEAN
                    .descricao = oItem.sDscPrd
                    ' Int rounds down before CInt, so a requested quantity of 3.9 is sent as 3.
                    .quantidade = CInt(Int(oItem.dQtdSolicitada))
                    ' Discounts and prices pass through FormatDec with two decimals before they go
                    ' into the request product.
                    .perc_desconto = objAUX.FormatDec(oItem.dDescontoPercentualEnviado.ToString, 2, True)
                    .valor_desconto = objAUX.FormatDec(oItem.dDescontoValorEnviado.ToString, 2, True)
                    .preco_bruto = objAUX.FormatDec(oItem.dVlrPrcAtUnit.ToString, 2, True)
                    .preco_liquido = objAUX.FormatDec(oItem.dVlrPrdDscUnit.ToString, 2, True)

                End With

            Next

            obj.produtos = oProdutos

            Dim sDados As String = GerarJSON(Of clsAUTORIZAR_VENDA.Rootobject)(obj)

            If (Not String.IsNullOrEmpty(sDados)) Then
                sDados = ConverterToUTF8(sDados)
            Else
                sDados = ""
            End If

            CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & enumElloMais_METODOS.autorizar_venda.ToString & (ControlChars.CrLf) & "   " & sDados, "Y", _sTerminal, "M")

            If Not String.IsNullOrEmpty(sDados) Then

                sDados = WC.Comunicar(enumElloMais_METODOS.autorizar_venda.ToString, sDados)

                oAguarde.sTpMsg = "4"
                oAguarde.Display("Verificando Retorno do ElloMais")

                CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.CrLf) & "   " & sDados & (ControlChars.CrLf), "Y", _sTerminal, "M")

                JSONValidarProdutos = New clsAUTORIZAR_VENDA_RET.Rootobject
                If (Not VerificaRetorno(Of clsAUTORIZAR_VENDA_RET.Rootobject)(sDados, JSONValidarProdutos, strRetorno.sStatus, strRetorno.sMsg)) Then
                    JSONValidarProdutos = Nothing
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = strRetorno.sStatus & " - " & strRetorno.sMsg
                End If

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar JSON"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "-999 - " & ex.Message
            JSONValidarProdutos = Nothing
        Finally
            oAguarde.sTpMsg = "3"
        End Try

    End Function

    ''' <summary>
    ''' Holds the single shared WebClient and the two operations on it. Entry points create it
    ''' through IniciarWC and set it back to Nothing when they finish.
    ''' </summary>
    Public Class WC

        Friend Shared wcElloMais As WebClient

        ''' <summary>
        ''' Posts the body to sURL followed by sFuncao and returns the answer text. Any transport or
        ''' HTTP error is rethrown with a WC-Comunicar prefix, which the builders' Catch turns into
        ''' -999 - WC-Comunicar followed by the error text in sMsg.
        ''' </summary>
        Public Shared Function Comunicar(ByVal sFuncao As String, ByVal sDadosEnvio As String) As String

            Dim sRetorno As String = ""

            Try

                sRetorno = wcElloMais.UploadString(_strWSCfg.sURL & sFuncao, "POST", sDadosEnvio)

            Catch ex As Exception

                Throw New Exception("WC-Comunicar - " & (ControlChars.CrLf) & ex.Message)

            End Try

            Return sRetorno

        End Function

        ''' <summary>
        ''' Creates the client only when none exists and returns the existing one otherwise. Headers
        ''' are therefore fixed by the configuration loaded when the client was first created in an
        ''' operation.
        ''' </summary>
        Public Shared Function IniciarWC() As WebClient

            Try

                If (wcElloMais Is Nothing) Then

                    wcElloMais = New WebClient
                    wcElloMais.Headers.Add("Accept", "application/json")
                    wcElloMais.Headers.Add("Content-Type", "application/json; charset=utf-8")
                    ' The token is sent wrapped in braces, so a token abc goes out as {abc}.
                    wcElloMais.Headers.Add("api-token", "{" & _strWSCfg.sToken & "}")

                    ' The log shows asterisks in place of the token whenever a token is set, so
                    ' the secret is never written.
                    CriaLog("IniciarWC (" & _oData.DToCT(Date.Now) & ")" & (ControlChars.Cr) &
                            "   URL  : " & _strWSCfg.sURL & (ControlChars.Cr) &
                            "   TOKEN: " & If(String.IsNullOrEmpty(_strWSCfg.sToken), "", "********") & (ControlChars.Cr), "Y", _sTerminal, "M")
                End If

                Return wcElloMais

            Catch ex As Exception
                Throw New Exception("WC-IniciarWC - " & (ControlChars.Cr) & ex.Message)
            End Try

        End Function

    End Class

    ''' <summary>
    ''' Connection settings kept in the shared _strWSCfg. As a structure, it is changed field by
    ''' field in place through that shared field.
    ''' </summary>
    Public Structure WSCfg

        Public sURL As String
        Public sPublicacaoWS As String
        Public sCadCartoes As String
        Public sToken As String
        Public Servico As String
        Public PassWord As String
        Public UserName As String
        Public Port As String
        Public TimeOut As Integer

        Public sConnectionType As String
        Public sProxy As String
        Public sProxyConnection As String
        Public sProxyPassWord As String
        Public sProxyPort As String
        Public sProxyUserName As String

    End Structure

End Class
