' Builds Brazilian electronic invoices (NFe) for the Invoicy integration, sends them, and records
' the issued note locally. EmitirNFe works from store, customer and product structures prepared by
' the caller. EmitirNFeAvulsas starts from a parsed NFe XML. Both paths fill a
' ClassPublicas.strEnvio envelope, reserve a number with GetnNFe and send the envelope. They then
' turn the reply into a Db_Nota with LerRespostaNFe and store it with InsertNota or UpdateNota.
' MontaProdutosNFeExt merges runs of identical product rows into envelope items and adds ICMStot
' totals, which the callers later sum into vNF. The shared _sValor field decides which price each
' item uses.
Imports System.Text
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports ClassNota.Nota
Imports PDVVUF

''' <summary>
''' Has only shared members, so it keeps no per-instance state. The one shared field below is
''' written by the emission methods and read by the product and reply methods, so the order of calls
''' across invoices matters.
''' </summary>
Public Class NotaParceiros

#Region "Struct"

    ''' <summary>
    ''' Chooses which stored price becomes each item's dVlrUnit: V takes dVlrVda, C takes dVlrCpa, U
    ''' takes dVlPmc, and any other value leaves dVlrUnit unchanged. EmitirNFe loads it from the
    ''' ESTOQUE setting and EmitirNFeAvulsas forces V. Because the field is shared, the value stays
    ''' in place for later invoices. LerRespostaNFe calls ToUpper on it, so it must be set before
    ''' that method runs.
    ''' </summary>
    Private Shared _sValor As String

    ''' <summary>
    ''' One additional-message record: a code, an included flag and the text. strCfgAdicionais keeps
    ''' a list of these in oMsgAdicionais.
    ''' </summary>
    Public Structure strMsgsAdicionais
        Public sCodigo As String
        Public sIncluido As String
        Public sMensagem As String
    End Structure

    ''' <summary>
    ''' Pairs a CST with a code. strCfgAdicionais.ocBenef holds a list of these pairs.
    ''' </summary>
    Public Class clscBenef
        Public Property CST As String
        Public Property Codigo As String
    End Class


    ''' <summary>
    ''' Per-terminal NFe settings. DefaultCfgAdicionais fills the defaults, and BuscarCfgAdicionais
    ''' replaces them for the terminal in sCodMaq. The emission methods compare these text fields
    ''' with S or A, so any other value, including an empty one, leaves the optional step off.
    ''' </summary>
    Public Structure strCfgAdicionais

        ''' <summary>
        ''' S opens FormTransportadora before the note number is reserved. Closing that form with
        ''' anything other than OK aborts the emission with an exception.
        ''' </summary>
        Public sTransportadora As String

        ''' <summary>
        ''' S shows FormFatura in EmitirNFeAvulsas for operations other than D and 4. The
        ''' instalments it returns reach the envelope through PutDadosFaturaFromStruct.
        ''' </summary>
        Public sFaturamento As String

        ''' <summary>
        ''' Starting text handed to FormTransportadora through its _sDadosPadrao property.
        ''' </summary>
        Public sDadosAdicionaisPadrao As String

        ''' <summary>
        ''' S appends the dependent's name, street and house number from
        ''' TorneRia.publica.oDepDataRow to the additional data, but only when that row exists.
        ''' </summary>
        Public sDependenteNosDadosAdicionais As String

        ''' <summary>
        ''' A or S asks for the entry/exit date in EmitirNFeAvulsas. A also makes that date the
        ''' emission date; S only sets sDataEntradaSaida.
        ''' </summary>
        Public sDataEmiEntSai As String

        ''' <summary>
        ''' Passed to PutDadosDestinatarioFromStruct when EmitirNFeAvulsas builds the recipient
        ''' block.
        ''' </summary>
        Public sUFsContribIsentos As String

        Public sNFeComValorLiquido As String

        Public sIPICFOP As String

        Public sEANInvalidosPrefixo As String

        Public scBenefCSTssemBeneficio As String

        Public scBenefCodigo As String

        Public sTpEmp As String
        Public ocBenef As List(Of clscBenef)


        Public oMsgAdicionais As List(Of strMsgsAdicionais)
    End Structure

#End Region

#Region "Nota"

    ''' <summary>
    ''' Issues a note from structures prepared by the caller, or cancels one when the operation is
    ''' C. Returns True only when the integration accepted the note and the local record was
    ''' written. strProduto and strDadosNota are ByRef: the first product may receive expenses, and
    ''' the series, model, date, operation code and note number are rewritten here. Nothing is sent
    ''' unless DSC_NFE, with spaces removed, equals clsInvoicy.WS._sSecaoCfg. Exceptions are
    ''' rethrown with the prefix Erro EmitirNFe.
    ''' </summary>
    Public Shared Function EmitirNFe(ByVal wtela As System.Windows.Forms.IWin32Window, ByVal ocomando As Conexao.GenericCommand, ByVal drGNFe As DataRow, ByVal strLoja As Nota.NotaCliente, ByVal strCliente As Nota.NotaCliente,
                                            ByRef strProduto As List(Of Nota.NotaProduto), ByRef strDadosNota As Nota.DadosNota, ByVal strTrans As Nota.Transportador,
                                            ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao,
                                    ByVal lstPagamento As List(Of FormaPagamentoNFe),
                                    Optional sDespesas As String = "N", Optional ByRef strFatura As List(Of Nota.Fatura) = Nothing,
                                    Optional ByVal bForcaCfop As Boolean = False, Optional sCfopPadrao As String = "") As Boolean

        Dim strEnvio As New ClassPublicas.strEnvio
        Dim strCfgAdicionais As New NotaParceiros.strCfgAdicionais
        Dim bResult As Boolean = False
        Dim autoFechar As FrmShowAlert = Nothing
        Dim oMsg As SMessages
        Dim oFCfop As SelecionaCfop.FormBrowser
        Dim frmComplemento As New FormComplemento
        Dim objPDVVUF As New PDVVUF.clsPDVVUF()
        Dim sCodNatureza As New String(String.Empty)
        Dim sNomeNatureza As New String(String.Empty)
        Dim strResponse As ClassPublicas.strResposta
        Dim sCfop As New String(String.Empty)
        Dim sDscCfop As New String(String.Empty)
        Dim sNroVda As New String(String.Empty)
        Dim sCoo As New String(String.Empty)
        Dim sFlagPMC As New String(String.Empty)
        Dim sFlagSelCfop As New String(String.Empty)
        Dim sDadosCliente As New System.Data.DataTable
        Dim sCodPropriet As New String(String.Empty)
        Dim sCodVendedor As New String(String.Empty)
        Dim sUFNfe As New String(String.Empty)
        Dim tsOffSet As TimeSpan
        Dim bTestaAreaNota As Boolean = False
        Dim bReferencia As Boolean
        Dim bNFeValida As Boolean
        Dim objDATA As New Auxiliares.Data
        Dim objFiles As New Auxiliares.SFiles
        Dim oNota As New Db_Nota
        Dim dValorDesp As Decimal
        Dim oProduto As New Nota.NotaProduto
        Try

            ' sDscInt is shown in the wait alert and, with spaces removed, compared with
            ' clsInvoicy.WS._sSecaoCfg before every envelope step.
            With drGNFe
                strEnvio.sCodInt = .Item("COD_NFE").ToString
                strEnvio.sDscInt = .Item("DSC_NFE").ToString
            End With

            IniciaShow(autoFechar, "Aguarde, Gerando NFe (" & strEnvio.sDscInt & ")", wtela, 0, True)

            oMsg = New SMessages
            bReferencia = True
            bNFeValida = False
            dValorDesp = 0

            ' Offset of the local time zone at this moment, later formatted as fusoHorario.
            ' Because it is taken from Date.Now, it follows daylight-saving changes on the
            ' emitting machine.
            tsOffSet = System.TimeZone.CurrentTimeZone.GetUtcOffset(Date.Now)

            ' The shared PAF.ClassFuncoes._oKuiper object is loaded once. The MD5 of its main
            ' executable is computed only outside PAF mode, only while the hash is still empty,
            ' and only if the file exists. Later notes reuse the stored hash in the MD-5 prefix of
            ' the additional data.
            If PAF.ClassFuncoes._oKuiper.sCNPJ Is Nothing Then PAF.ClassFuncoes.AlimentaKuiper(PAF.ClassFuncoes._oKuiper)
            If Not Almevik.ProPublicas._bPaf AndAlso String.IsNullOrEmpty(PAF.ClassFuncoes._oKuiper.sMD5) AndAlso IO.File.Exists(PAF.ClassFuncoes._oKuiper.sExePrincipal) Then
                PAF.ClassFuncoes._oKuiper.sMD5 = PAF.clsEAD.FileMD5(PAF.ClassFuncoes._oKuiper.sExePrincipal)
            End If

            objAUX.GetWindowsDir(Auxiliares.Publicas.sWinDir, "")

            sFlagSelCfop = "N"
            strTrans.sDadosAdicionais = ""

            ' Defaults come first so every field has a value. Terminal settings replace them only
            ' when the caller supplied sCodMaq; otherwise the defaults stand.
            ClassPublicas.DefaultCfgAdicionais(strCfgAdicionais)

            If Not String.IsNullOrEmpty(strDadosNota.sCodMaq) Then
                ClassPublicas.BuscarCfgAdicionais(wtela, strCfgAdicionais, "NFE", strDadosNota.sCodMaq, tpConexao, "RW")
            End If
            ' Loads the shared _sValor used later by MontaProdutosNFeExt and LerRespostaNFe. Also
            ' loads the SELECIONA CFOP flag, which together with bForcaCfop opens the CFOP picker.
            Almevik.ProPublicas.Configuracao(Nothing, "ESTOQUE", "TIPO DE VALOR NA MOVIMENTACAO", _sValor, , String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, "RW")
            Almevik.ProPublicas.Configuracao(Nothing, "NOTA FISCAL", "SELECIONA CFOP", sFlagSelCfop, , String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, "RW")

            ClassPublicas.MontaDestEmit(strCliente, strLoja)

            ' The caller's S only triggers a lookup. sDespesas is reset to N and then overwritten
            ' by the CONVENIO/DESPESAS setting, so the expenses form below appears only when that
            ' setting itself is S.
            If sDespesas.ToUpper = "S" Then
                sDespesas = "N"
                Almevik.ProPublicas.Configuracao(Nothing, "CONVENIO", "DESPESAS", sDespesas, , String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, "RW")
            End If

            '*** CFOP ***
            If sFlagSelCfop.ToUpper = "S" OrElse bForcaCfop Then
                ' Operations C, X and 4 never see the picker. For other operations, the chosen
                ' CFOP and its description are later forced onto every product row by
                ' MontaProdutosNFeExt.
                If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" AndAlso strDadosNota.sCodOperacao <> "4" Then
                    oFCfop = New SelecionaCfop.FormBrowser()
                    oFCfop._bTodos = True

                    If sCfopPadrao IsNot Nothing AndAlso sCfopPadrao <> String.Empty Then
                        oFCfop._sCfopPadrao = sCfopPadrao
                    End If

                    ' oNota was just created, so this reads the operation a new Db_Nota carries.
                    ' When it is empty, the picker is filtered with type S.
                    If oNota.sOperacao IsNot Nothing AndAlso oNota.sOperacao <> String.Empty Then
                        oFCfop._sTipo = oNota.sOperacao
                    Else
                        oFCfop._sTipo = "S"
                    End If
                    oFCfop.ShowDialog(wtela)
                    sCfop = oFCfop._oCfop.sCodigo
                    sDscCfop = oFCfop._oCfop.sDescricao
                    Dim sCfopTipo = oFCfop._oCfop.sTipo

                    ' An empty selection asks for confirmation. Answering No returns False, and
                    ' the Finally block still closes the wait alert.
                    If sCfop = String.Empty Then
                        If MessageBox.Show("Não há CFOP Selecionado. Continua mesmo assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                            bResult = False
                            Exit Function
                        End If
                    End If

                    ' The selected CFOP's type overrides the operation code. All later branches
                    ' then follow the CFOP's type instead of the caller's: number reservation,
                    ' envelope type and database writes.
                    If sCfopTipo <> String.Empty Then
                        strDadosNota.sCodOperacao = sCfopTipo
                    End If
                End If
            End If
            '*** Fim CFOP ***

            If sDespesas.ToUpper = "S" Then
                frmComplemento = New FormComplemento
                frmComplemento.ShowDialog(wtela)

                ' The expense value goes only to the first product. MontaProdutosNFeExt later sums
                ' dDespesas into dValorDesp, which becomes vOutro when the transport data has no
                ' other expenses. The element is read, changed and written back so the list keeps
                ' the new value.
                If frmComplemento.dDespesas > 0 Then
                    If strProduto.Count > 0 Then
                        oProduto = strProduto(0)
                        oProduto.dDespesas = frmComplemento.dDespesas
                        strProduto(0) = oProduto
                    End If
                End If

            End If

            ' Series and model must be present before any number is reserved. An empty one throws
            ' here, and since no number exists yet, no number is written back.
            If String.IsNullOrEmpty(strDadosNota.sNroSerie) Then Throw New Exception("Número de Série Não Preenchido.")
            If String.IsNullOrEmpty(strDadosNota.sNroModelo) Then Throw New Exception("Número de Modelo Não Preenchido.")
            ' TryParse writes its Integer result back into the ByRef text field, so 055 becomes 55
            ' and a non-numeric value becomes 0.
            Int32.TryParse(strDadosNota.sNroModelo, strDadosNota.sNroModelo)
            Int32.TryParse(strDadosNota.sNroSerie, strDadosNota.sNroSerie)

            ' Without a date, the company's DTA_FATURAMENTO from drEmpresa is converted by DToS
            ' and used.
            If String.IsNullOrEmpty(strDadosNota.sData) Then strDadosNota.sData = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO").ToString)

            '18/02/2013 - Chamado 5159
            If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" Then
                ' IBGE data is filled for the store and then the recipient on the command's
                ' connection. If either call returns False, the function exits with False before a
                ' number is reserved.
                If Not ClassPublicas.PreencheDadosIBGEExt(strLoja.sCodCliente, strLoja, False, ocomando.Connection) Then Exit Function
                If Not ClassPublicas.PreencheDadosIBGEExt(strLoja.sCodCliente, strCliente, True, ocomando.Connection) Then Exit Function
            End If

            If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" AndAlso strDadosNota.sCodOperacao <> "4" Then
                ' The form edits a copy of strTrans and hands it back through _strTransport. Any
                ' result other than OK aborts the whole emission.
                If strCfgAdicionais.sTransportadora = "S" Then
                    Dim oTransp As New FormTransportadora
                    oTransp._oCNX = ocomando.Connection
                    oTransp._sDadosPadrao = strCfgAdicionais.sDadosAdicionaisPadrao
                    oTransp._strTransport = strTrans
                    oTransp._tpConexao = tpConexao
                    If oTransp.ShowDialog(wtela) <> DialogResult.OK Then Throw New Exception("Abandonado Pelo Operador.")
                    strTrans = oTransp._strTransport
                End If

                ' With existing text T, the result is T; consumer name; street, number. Without
                ' existing text, the separator is left out.
                If strCfgAdicionais.sDependenteNosDadosAdicionais = "S" AndAlso Not TorneRia.publica.oDepDataRow Is Nothing Then
                    If Not String.IsNullOrEmpty(strTrans.sDadosAdicionais) Then strTrans.sDadosAdicionais &= "; "
                    strTrans.sDadosAdicionais &= TorneRia.publica.oDepDataRow.Item("NOME_CONSUMIDOR").ToString & "; " & TorneRia.publica.oDepDataRow.Item("NOME_LOGRADOURO").ToString & ", " & TorneRia.publica.oDepDataRow.Item("NRO_IMOVEL").ToString
                End If
            End If

            If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" AndAlso strDadosNota.sCodOperacao <> "4" Then
                ' Reserves the next number for this store, series and model with mode M.
                ' bTestaAreaNota records that a reservation exists. Success later writes the
                ' number with flag Q, and every failure path writes it back with an empty flag.
                strDadosNota.sNrNfe = GetnNFe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, ocomando.Connection, tpConexao, "M", "")
                bTestaAreaNota = (strDadosNota.sNrNfe.ToString.Trim <> String.Empty)
            End If

            ' The wait alert is reopened with the reserved number. For C, X and 4, sNrNfe keeps
            ' whatever the caller supplied.
            IniciaShow(autoFechar, "Aguarde, Gerando NFe Nr. " & strDadosNota.sNrNfe.ToString & " (" & strEnvio.sDscInt & ")", wtela, 0, True)
            ' sUFNfe is state-specific text from clsPDVVUF for the store's UF. When it is empty,
            ' nothing extra is appended below.
            sUFNfe = objPDVVUF.Executar(eFuncao.fUF, strLoja.sUF, "")

            ' Example: hash abc, existing text Frete pago and UF text X give MD-5: abc; Frete
            ' pago; X;. With both empty, the result is just MD-5: abc;. The whole string later
            ' becomes infCpl.
            strTrans.sDadosAdicionais = "MD-5: " & PAF.ClassFuncoes._oKuiper.sMD5 & "; " & strTrans.sDadosAdicionais & If(strTrans.sDadosAdicionais = String.Empty, "", "; ") &
                                              sUFNfe & If(sUFNfe = String.Empty, "", "; ")

            If strDadosNota.sCodOperacao = "V" OrElse strDadosNota.sCodOperacao = "D" Then
                ' The envelope is built only for the matching integration. With any other
                ' integration, oEnvio stays Nothing, nothing is sent and the function returns
                ' False.
                If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                    strEnvio.oEnvio = New Invoicy.Envio
                    With DirectCast(strEnvio.oEnvio, Invoicy.Envio)

                        'Id da Nota
                        .ide = New Invoicy.EnvioIde
                        With .ide
                            .cMunFg = strLoja.cMunFg
                            .cUF = clsEnum.ToEnumFromString(Of Invoicy.EnvioIdeCUF)(strLoja.cUF.ToString)

                            ' Joins the note date with the current short time, so the time part
                            ' always comes from the machine clock.
                            .dhEmi = objDATA.SToDT(strDadosNota.sData & " " & Date.Now.ToShortTimeString)
                            ' V selects finality 1 and D selects 4, both by XML attribute name.
                            ' IIf evaluates both conversions before choosing.
                            .finNFe = IIf(strDadosNota.sCodOperacao = "V", clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioIdeFinNFe)(1), clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioIdeFinNFe)(4))
                            ' Keeps the first two colon-separated pieces: an offset of -03:00:00
                            ' becomes -03:00. A positive TimeSpan prints without a plus sign, so
                            ' 02:00:00 becomes 02:00.
                            .fusoHorario = tsOffSet.ToString
                            .fusoHorario = objSTR.RetString(.fusoHorario, ":", 1) & ":" & objSTR.RetString(.fusoHorario, ":", 2)
                            .indFinal = Invoicy.EnvioIdeIndFinal.Item1
                            .[mod] = strDadosNota.sNroModelo
                            .nNF = strDadosNota.sNrNfe
                            .serie = strDadosNota.sNroSerie
                            .tpEmis = Invoicy.EnvioIdeTpEmis.Item2
                            .tpImp = Invoicy.EnvioIdeTpImp.Item2

                            ' V maps to type 1. Only D otherwise reaches this point, and it maps
                            ' to 0.
                            .tpNf = If(strDadosNota.sCodOperacao <> "V", clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioIdeTpNf)(0), clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioIdeTpNf)(1))

                            ' Store and recipient in different states get Item3 for both idDest
                            ' and indPres. The same state gets Item2 and Item1.
                            If strLoja.sUF <> strCliente.sUF Then
                                .idDest = Invoicy.EnvioIdeIdDest.Item3
                                .indPres = Invoicy.EnvioIdeIndPres.Item3
                            Else
                                .idDest = Invoicy.EnvioIdeIdDest.Item2
                                .indPres = Invoicy.EnvioIdeIndPres.Item1
                            End If
                        End With

                        'Emitente
                        .emit = New Invoicy.EnvioEmit
                        With .emit
                            .xNome = strLoja.sDscRazao
                            .xFant = strLoja.xFant

                            ' A registration of isento, in any letter case, is sent as an empty
                            ' IE.
                            If strLoja.sDscEstadual.ToString.ToLower = "isento" Then
                                .IE = ""
                            Else
                                .IE = strLoja.sDscEstadual
                            End If

                            .CRT = strLoja.CRT

                            ' The element is chosen by length alone: up to 11 characters is CPF,
                            ' more is CNPJ. The text is only trimmed, so 12.345.678/0001-90 counts
                            ' 18 characters and is sent as CNPJ.
                            .Item = strLoja.sNroCnpj.Trim
                            If .Item.Length <= 11 Then
                                .ItemElementName = Invoicy.ItemChoiceType.CPF_emit
                            Else
                                .ItemElementName = Invoicy.ItemChoiceType.CNPJ_emit
                            End If

                            .enderEmit = New Invoicy.EnvioEmitEnderEmit
                            With .enderEmit
                                .xLgr = strLoja.sDscEndereco

                                ' A missing house number is sent as S/N. The recipient block below
                                ' applies the same rule.
                                If Not String.IsNullOrEmpty(strLoja.sNroImovel) Then
                                    .nro = strLoja.sNroImovel
                                Else
                                    .nro = "S/N"
                                End If

                                .xCpl = strLoja.sComplemento
                                .xBairro = strLoja.sBairro
                                .cMun = strLoja.cMunFg
                                .xMun = strLoja.sMunicipio
                                .UF = clsEnum.ToEnumFromString(Of Invoicy.EnvioEmitEnderEmitUF)(strLoja.sUF)
                                .CEP = strLoja.sNroCep
                                .fone = strLoja.sNroDDD & strLoja.sNroTel
                                .Email = strLoja.sEmail
                                .cPais = "1058"
                                .xPais = "BRASIL"
                            End With
                        End With

                        'Destinatário
                        .dest = New Invoicy.EnvioDest
                        With .dest
                            If strCliente.sDscEstadual.ToString.ToLower = "isento" Then
                                .IE_dest = ""
                            Else
                                .IE_dest = strCliente.sDscEstadual
                            End If

                            .Item = strCliente.sNroCnpj.Trim
                            If .Item.Length <= 11 Then
                                .ItemElementName = Invoicy.ItemChoiceType1.CPF_dest
                            Else
                                .ItemElementName = Invoicy.ItemChoiceType1.CNPJ_dest
                            End If

                            .xNome_dest = strCliente.sDscRazao

                            .enderDest = New Invoicy.EnvioDestEnderDest
                            With .enderDest
                                .xLgr_dest = strCliente.sDscEndereco

                                If Not String.IsNullOrEmpty(strCliente.sNroImovel) Then
                                    .nro_dest = strCliente.sNroImovel
                                Else
                                    .nro_dest = "S/N"
                                End If

                                .xCpl_dest = strCliente.sComplemento
                                .xBairro_dest = strCliente.sBairro
                                .cMun_dest = strCliente.cMunFg
                                .xMun_dest = strCliente.sMunicipio
                                .UF_dest = clsEnum.ToEnumFromString(Of Invoicy.EnvioDestEnderDestUF_dest)(strCliente.sUF)
                                .CEP_dest = strCliente.sNroCep
                                .fone_dest = strCliente.sNroDDD & strCliente.sNroTel
                                .cPais_dest = "1058"
                                .xPais_dest = "BRASIL"
                                ' An empty phone becomes Nothing, so the serializer normally
                                ' leaves the element out instead of writing an empty tag.
                                If String.IsNullOrEmpty(.fone_dest) Then .fone_dest = Nothing
                                If strCliente.sEmail.IndexOf("/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
                                    .xEmail_dest = objSTR.RetString(strCliente.sEmail, "/", 2).Trim
                                    If .xEmail_dest.IndexOf("@", StringComparison.InvariantCultureIgnoreCase) <= 0 Then .xEmail_dest = objSTR.RetString(strCliente.sEmail, "/", 1).Trim
                                Else
                                    .xEmail_dest = strCliente.sEmail.Trim
                                End If
                            End With

                            ' ClassPublicas.IndIEDest derives the recipient's IE indicator from
                            ' the customer structure.
                            .indIEDest = ClassPublicas.IndIEDest(strCliente, "")
                        End With

                        'Dados Transportadora
                        .transp = New Invoicy.EnvioTransp
                        With .transp
                            .modFrete = Nothing
                            ' The modality text has the form code - description, and only the code
                            ' is kept. Example: 1 - Destinatario gives 1. An empty or missing
                            ' modality becomes 9.
                            If Not String.IsNullOrEmpty(strTrans.sFreteModalidade) Then
                                .modFrete = objSTR.RetString(strTrans.sFreteModalidade, " - ", 1).Trim
                            End If
                            If String.IsNullOrEmpty(.modFrete) Then
                                .modFrete = 9.ToString
                            End If

                            ' The carrier block is written only when both name and document exist.
                            ' Punctuation is stripped first, so 12.345.678/0001-90 becomes 14
                            ' digits and is sent as CNPJ; 11 or fewer digits are sent as CPF.
                            If Not String.IsNullOrEmpty(strTrans.sRazao) AndAlso Not String.IsNullOrEmpty(strTrans.sCnpj) Then
                                .transporta = New Invoicy.EnvioTranspTransporta
                                .transporta.Item = strTrans.sCnpj.Replace(".", "").Replace("-", "").Replace("/", "")

                                If .transporta.Item.Length <= 11 Then
                                    .transporta.ItemElementName = Invoicy.ItemChoiceType6.CPF_transp
                                Else
                                    .transporta.ItemElementName = Invoicy.ItemChoiceType6.CNPJ_transp
                                End If

                                .transporta.IE_transp = strTrans.sInscricao
                                .transporta.UF_transp = clsEnum.ToEnumFromString(Of Invoicy.EnvioTranspTransportaUF_transp)(strTrans.sUf)
                                .transporta.xEnder = strTrans.sEndereco
                                .transporta.xMun_transp = strTrans.sMunicipio
                                .transporta.xNome_transp = strTrans.sRazao

                                ' Spaces are removed from the plate before the test, so a blank
                                ' plate adds no vehicle block. The cleaned plate is also written
                                ' back into strTrans.
                                strTrans.strTranspVeiculo.sPlaca = strTrans.strTranspVeiculo.sPlaca.Replace(" ", "")
                                If Not String.IsNullOrEmpty(strTrans.strTranspVeiculo.sPlaca) Then
                                    .veicTransp = New Invoicy.EnvioTranspVeicTransp
                                    .veicTransp.placa = strTrans.strTranspVeiculo.sPlaca
                                    .veicTransp.RNTC = strTrans.strTranspVeiculo.srNTC
                                    .veicTransp.UF_veictransp = clsEnum.ToEnumFromString(Of Invoicy.EnvioTranspVeicTranspUF_veictransp)(strTrans.strTranspVeiculo.sUF)
                                End If

                                ' A volume entry is added only when the quantity text converts to
                                ' more than zero. The array is then resized to exactly one
                                ' element.
                                If objAUX.IXROVELStrToFloat(strTrans.strTranspVolume.sQuantidade) > 0 Then
                                    ReDim Preserve .vol(0)
                                    .vol(.vol.Count - 1) = New Invoicy.EnvioTranspVolItem
                                    With .vol(.vol.Count - 1)
                                        .esp = strTrans.strTranspVolume.sEspecie
                                        .marca = strTrans.strTranspVolume.sMarca
                                        .nVol = strTrans.strTranspVolume.sNumero
                                        .qVol = strTrans.strTranspVolume.sQuantidade
                                        .pesoB_transp = strTrans.strTranspVolume.dPesoBruto
                                        ' The Specified flags keep zero weights out of the
                                        ' serialized XML.
                                        .pesoB_transpSpecified = .pesoB_transp > 0
                                        .pesoL_transp = strTrans.strTranspVolume.dPesoLiquido
                                        .pesoL_transpSpecified = .pesoL_transp > 0

                                        ' Each seal grows the array by one, using the current
                                        ' length as the new index, so three seals end at indices
                                        ' 0, 1 and 2.
                                        If Not strTrans.strTranspVolume.lstLacres Is Nothing AndAlso strTrans.strTranspVolume.lstLacres.Count > 0 Then
                                            For Each lacre In strTrans.strTranspVolume.lstLacres
                                                Dim indice As Integer = If(.lacres Is Nothing, 0, .lacres.Count)
                                                ReDim Preserve .lacres(indice)
                                                .lacres(indice) = New Invoicy.EnvioTranspVolItemLacresItem
                                                .lacres(indice).nLacre = lacre
                                            Next
                                        End If
                                    End With
                                End If
                            End If
                        End With

                        ' Totals must exist before MontaProdutosNFeExt runs, because it adds
                        ' vDesc_ttlnfe and vProd_ttlnfe for each emitted item.
                        .total = New Invoicy.EnvioTotal
                        .total.ICMStot = New Invoicy.EnvioTotalICMStot
                    End With
                End If
            ElseIf strDadosNota.sCodOperacao = "C" Then
                If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                    strEnvio.oEnvio = New Invoicy.EnvioEvento
                    strEnvio.sNumeroInicial = strDadosNota.sNrNfe
                    strEnvio.sJustificativa = "Cancelado pelo Usuario " & strDadosNota.sUsuario & " no CheckOut"
                End If
            End If

            ' Lets the UI repaint the wait alert before the product loop and the send.
            Application.DoEvents()

            ' Products are processed only when the list has entries and the first one has a code.
            ' Otherwise the product totals stay at zero.
            If Not strProduto Is Nothing AndAlso strProduto.Count > 0 AndAlso strProduto(0).sCodProduto IsNot Nothing Then
                MontaProdutosNFeExt(strEnvio, strDadosNota, strProduto, sNroVda, sCoo, sCfop, sDscCfop, strDadosNota.sUsuario,
                                    autoFechar, oNota, strDadosNota.sOperacao, dValorDesp, bReferencia)
            End If

            ' Here the issuer document comes from the company row, uppercased, not from strLoja.
            strEnvio.sCNPJEmissor = drEmpresa.Item("NRO_CNPJ").ToString.ToUpper
            strEnvio.sCodTerminal = strDadosNota.sCodMaq
            strEnvio.sCodVendedorSistema = strDadosNota.sUsuario
            strEnvio.sSerie = strDadosNota.sNroSerie
            strEnvio.sModelo = strDadosNota.sNroModelo

            ' The reply structure is reset to its defaults and given an empty Status and Msg
            ' before the call fills it.
            strResponse = Nothing
            strResponse.Status = ""
            strResponse.Msg = ""

            If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                If strDadosNota.sCodOperacao = "V" OrElse strDadosNota.sCodOperacao = "D" Then
                    ' Freight comes from strTrans. Other expenses use strTrans.dOutrasDespesas,
                    ' falling back to dValorDesp (the product expenses) only when that value is
                    ' zero or negative.
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vFrete_ttlnfe = strTrans.dFreteValor
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vOutro = If(strTrans.dOutrasDespesas <= 0, dValorDesp, strTrans.dOutrasDespesas)
                    ' vNF adds products, ST, FCP-ST, freight, insurance, other, II, IPI and
                    ' returned IPI, then subtracts discounts and relieved ICMS. Example: products
                    ' 100, freight 10, other 5 and discount 3, with the rest zero, give 112.
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vNF = DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vProd_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vST_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vFCPST_ttlnfe +
                                                                                        DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vFrete_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vSeg_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vOutro +
                                                                                        DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vII_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vIPI_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vIPIDevol_ttlnfe -
                                                                                        (DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vDesc_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vICMSDeson_ttlnfe)

                    ' The payments go once the total is known: with none, the one entry "90" carries vNF.
                    clsInvoicy.PutDadosPagamentosFromStruct(CType(strEnvio.oEnvio, Invoicy.Envio), lstPagamento, strDadosNota)
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).infAdic = New Invoicy.EnvioInfAdic
                    ' Carriage returns are removed and line feeds become spaces, so infCpl is a
                    ' single line.
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).infAdic.infCpl = strTrans.sDadosAdicionais.Replace(vbCr, "").Replace(vbLf, " ")

                    ' A successful call is not enough: RetornoOk must also accept the reply, or
                    ' bResult becomes False.
                    bResult = clsInvoicy.Executar_FuncoesPadrao(wtela, clsEnum.ToDescriptionFromEnum(clsInvoicy.enumFuncoesPadroes.EnviarNFe), 1, strEnvio, strResponse)

                    If bResult Then
                        bResult = clsInvoicy.WS.RetornoOk(strResponse)
                    Else
                        bResult = False
                    End If

                    ' bNFeValida requires both the XML and PDF paths to be filled and both files
                    ' to exist. Printing is offered only then.
                    If bResult AndAlso Not String.IsNullOrEmpty(strResponse.sFileXML) AndAlso Not String.IsNullOrEmpty(strResponse.sFilePDF) AndAlso IO.File.Exists(strResponse.sFileXML) Then
                        bNFeValida = IO.File.Exists(strResponse.sFilePDF)
                    Else
                        bNFeValida = False
                    End If

                    ' LerRespostaNFe rebuilds a Db_Nota from the envelope and the reply, and
                    ' replaces strFatura with the envelope's instalments. If it fails, it returns
                    ' Nothing.
                    If bResult Then oNota = LerRespostaNFe(strEnvio, strResponse, strProduto, strCliente, strDadosNota.sNrNfe, strDadosNota.sCodOperacao, strDadosNota.sOperacao, strDadosNota.sCodMaq, strFatura)
                Else
                    ' Operations other than V and D use the administrative cancellation call with
                    ' the event envelope.
                    bResult = clsInvoicy.Executar_ADM(wtela, clsEnum.ToDescriptionFromEnum(clsInvoicy.enum_ADM.Cancelamento), 1, strEnvio, strResponse)
                End If

                If bResult Then
                    If strDadosNota.sCodOperacao = "X" Then
                        If NFe_Range("I", strLoja.sCodCliente, strDadosNota, ocomando.Connection, tpConexao) Then
                            If Not strProduto Is Nothing Then
                                ' The boolean argument is True only when tpConexao is 0.
                                bResult = InsertNota(wtela, oNota, strProduto, strCliente, sCfop, strDadosNota, If(tpConexao = 0, True, False), ocomando.Connection, False)
                            End If
                        End If
                    ElseIf strDadosNota.sCodOperacao <> "C" Then
                        UpdateNfe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, "Q", ocomando.Connection, tpConexao)
                        bResult = InsertNota(wtela, oNota, strProduto, strCliente, sCfop, strDadosNota, If(tpConexao = 0, True, False), ocomando.Connection, False)
                    Else
                        bResult = UpdateNota(strLoja.sCodCliente, strDadosNota.sIdeNota, strDadosNota.sCodOperacao, ocomando.Connection, tpConexao)
                    End If
                ElseIf bTestaAreaNota Then
                    UpdateNfe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, "", ocomando.Connection, tpConexao)
                End If

                ' Shows the SEFAZ description; OK opens the PDF. Both the recording result and the
                ' files must be good for the prompt to appear.
                If bResult AndAlso bNFeValida Then
                    If oMsg.SvMsgBox("Atenção", strResponse.SitDescricaoSefaz, MessageBoxIcon.Question, "OK;Cancel", "Imprimir;Cancelar", wtela, DialogResult.OK, System.Drawing.ContentAlignment.MiddleCenter) = DialogResult.OK Then clsInvoicy.AbrirArquivosNFe(strResponse.sFilePDF)
                End If
            End If
        Catch ex As Exception
            ' After a reservation, any exception writes the number back with an empty flag. The
            ' error is then rethrown with only its message, prefixed. The Finally block closes the
            ' alert in every case.
            If bTestaAreaNota Then
                UpdateNfe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, String.Empty, ocomando.Connection, tpConexao)
            End If

            Throw New Exception("Erro EmitirNFe - " & vbCrLf & ex.Message)
        Finally
            FechaShow(autoFechar)
        End Try

        Return bResult
    End Function


    ''' <summary>
    ''' Issues a note whose content comes from a parsed NFe XML, reusing the numbering, sending and
    ''' recording steps of EmitirNFe. The operation comes from the XML's finNFe, the recipient from
    ''' dest, and freight plus a customer flag may be encoded in infCpl. It sets _sValor to V for
    ''' itself and for later callers. It logs a B1 occurrence when the XML and PDF files exist.
    ''' Exceptions are rethrown with the prefix Erro EmitirNFeAvulsas, after a reserved number is
    ''' written back with an empty flag.
    ''' </summary>
    Public Shared Function EmitirNFeAvulsas(ByVal wtela As System.Windows.Forms.IWin32Window, ByVal ocomando As Conexao.GenericCommand, ByVal drGNFe As DataRow, ByVal oXML As ClassNota.NFeSefaz.TNFe, tpConexao As Auxiliares.Auxiliar.TipoConexao) As Boolean
        Dim strLoja As Nota.NotaCliente
        Dim strCliente As Nota.NotaCliente
        Dim strProdutos As List(Of Nota.NotaProduto)
        Dim strDadosNota As Nota.DadosNota
        Dim strTrans As Nota.Transportador
        Dim strEnvio As ClassPublicas.strEnvio
        Dim strCfgAdicionais As NotaParceiros.strCfgAdicionais
        Dim bResult As Boolean = False
        Dim frmTela As FormDataEntradaSaida
        Dim autoFechar As FrmShowAlert = Nothing
        Dim sDadosCliente As New System.Data.DataTable
        Dim oNota As New Db_Nota
        Dim oMsg As SMessages
        Dim objPDVVUF As New PDVVUF.clsPDVVUF()
        Dim arrPagamentosNFe As New List(Of FormaPagamentoNFe)
        Dim strResponse As ClassPublicas.strResposta
        Dim strFatura As List(Of Nota.Fatura) = Nothing
        Dim sCodNatureza As New String(String.Empty)
        Dim sNomeNatureza As New String(String.Empty)
        Dim sCfop As New String(String.Empty)
        Dim sDscCfop As New String(String.Empty)
        Dim sNroVda As New String(String.Empty)
        Dim sCoo As New String(String.Empty)
        Dim sFlagPMC As New String(String.Empty)
        Dim sFlagSelCfop As New String(String.Empty)
        Dim sCodPropriet As New String(String.Empty)
        Dim sCodVendedor As New String(String.Empty)
        Dim sUFNfe As New String(String.Empty)
        Dim sDadosAdicionais As String = String.Empty
        Dim sUFFrontDest As String
        Dim sNumOrcamento As String
        Dim bTestaAreaNota As Boolean = False
        Dim bNFeValida As Boolean
        Dim dValorDesp As Decimal

        Try

            strEnvio.sCodInt = drGNFe.Item("COD_NFE").ToString
            strEnvio.sDscInt = drGNFe.Item("DSC_NFE").ToString

            IniciaShow(autoFechar, "Aguarde, Gerando NFe (" & strEnvio.sDscInt & ")", wtela, 0, True)

            oMsg = New SMessages
            ' The shared price selector is forced to sale price here and stays V for later callers
            ' until EmitirNFe reloads it.
            _sValor = "V"
            bNFeValida = False
            dValorDesp = 0
            sUFFrontDest = ""

            ' strDadosNota is a fresh structure, so sCodMaq is changed from Nothing to empty
            ' before BuscarCfgAdicionais. In this method that call always runs.
            strDadosNota.sCodMaq = If(strDadosNota.sCodMaq, "")

            If PAF.ClassFuncoes._oKuiper.sCNPJ Is Nothing Then PAF.ClassFuncoes.AlimentaKuiper(PAF.ClassFuncoes._oKuiper)
            If Not Almevik.ProPublicas._bPaf AndAlso String.IsNullOrEmpty(PAF.ClassFuncoes._oKuiper.sMD5) AndAlso IO.File.Exists(PAF.ClassFuncoes._oKuiper.sExePrincipal) Then
                PAF.ClassFuncoes._oKuiper.sMD5 = PAF.clsEAD.FileMD5(PAF.ClassFuncoes._oKuiper.sExePrincipal)
            End If

            objAUX.GetWindowsDir(Auxiliares.Publicas.sWinDir, "")

            strTrans.sDadosAdicionais = ""

            ' dest.xNome is expected as code - name: the first piece becomes sCodCliente and the
            ' second sDscRazao.
            strCliente.sCodCliente = objSTR.RetString(oXML.infNFe.dest.xNome, " - ", 1).Trim
            strCliente.sDscRazao = objSTR.RetString(oXML.infNFe.dest.xNome, " - ", 2).Trim
            strCliente.sNroCnpj = oXML.infNFe.dest.Item.Trim
            strCliente.sDscEndereco = oXML.infNFe.dest.enderDest.xLgr.Trim
            strCliente.sNroImovel = oXML.infNFe.dest.enderDest.nro.Trim
            strCliente.sBairro = oXML.infNFe.dest.enderDest.xBairro.Trim
            strCliente.sNroCep = oXML.infNFe.dest.enderDest.CEP.Trim
            strCliente.sMunicipio = oXML.infNFe.dest.enderDest.xMun.Trim
            ' The phone field is split by length into area code and number. Eight or nine digits
            ' are a bare number, and DDD is cleared. More than eleven digits keep the last nine;
            ' otherwise the last eight. DDD is then the full text with the number removed.
            ' Example: 1133334444 gives number 33334444 and DDD 11.
            strCliente.sNroTel = oXML.infNFe.dest.enderDest.fone
            strCliente.sNroDDD = oXML.infNFe.dest.enderDest.fone
            If strCliente.sNroTel.ToString.Length = 9 OrElse strCliente.sNroTel.ToString.Length = 8 Then
                strCliente.sNroDDD = ""
            ElseIf strCliente.sNroTel.ToString.Length > 11 Then
                strCliente.sNroTel = Right(oXML.infNFe.dest.enderDest.fone, 9)
            Else
                strCliente.sNroTel = Right(oXML.infNFe.dest.enderDest.fone, 8)
            End If
            If strCliente.sNroTel <> String.Empty Then
                strCliente.sNroDDD = strCliente.sNroDDD.ToString.Replace(strCliente.sNroTel, "")
            End If
            ' An empty number falls back to sNroCelular. If that is also empty, DDD is cleared.
            If strCliente.sNroTel = String.Empty Then
                strCliente.sNroTel = strCliente.sNroCelular
                If strCliente.sNroDDD <> String.Empty Then
                    If strCliente.sNroTel = String.Empty Then
                        strCliente.sNroDDD = ""
                    End If
                End If
            End If
            strCliente.sUF = oXML.infNFe.dest.enderDest.UF.ToString
            strCliente.sDscEstadual = oXML.infNFe.dest.IE
            strCliente.sDependente = ""
            strCliente.sEmail = oXML.infNFe.dest.email
            ' strLoja starts empty and goes to MontaDestEmit together with the recipient. Later
            ' steps read the store fields from it.
            ClassPublicas.MontaDestEmit(strCliente, strLoja)

            ClassPublicas.DefaultCfgAdicionais(strCfgAdicionais)
            ClassPublicas.BuscarCfgAdicionais(wtela, strCfgAdicionais, "NFE", strDadosNota.sCodMaq, tpConexao, "RW")

            strDadosNota.sNroSerie = oXML.infNFe.ide.serie
            ' The model is always the XML attribute name of TMod.Item55, whatever the source XML
            ' says.
            strDadosNota.sNroModelo = clsEnum.ToNameXmlAttrNameFromEnum(Of ClassNota.NFeSefaz.TMod)(ClassNota.NFeSefaz.TMod.Item55)
            ' finNFe maps to internal codes: Item2 to 4, Item3 to 3, Item4 to D, and anything else
            ' to V.
            Select Case oXML.infNFe.ide.finNFe
                Case ClassNota.NFeSefaz.TFinNFe.Item2
                    strDadosNota.sCodOperacao = "4"
                Case ClassNota.NFeSefaz.TFinNFe.Item3
                    strDadosNota.sCodOperacao = "3"
                Case ClassNota.NFeSefaz.TFinNFe.Item4
                    strDadosNota.sCodOperacao = "D"
                Case Else
                    strDadosNota.sCodOperacao = "V"
            End Select
            strCliente.sFlagCliente = "F"
            Dim dblValorFrete As Decimal = 0
            ' infCpl may carry freight|flag. Example: 12,50|True sets the customer flag to C and
            ' freight to 12.50 under a comma-decimal culture. Without a pipe, the flag stays F and
            ' freight stays 0. Decimal.TryParse uses the current culture and leaves 0 on failure.
            If Not oXML.infNFe.infAdic Is Nothing AndAlso oXML.infNFe.infAdic.infCpl <> String.Empty Then
                sDadosAdicionais = oXML.infNFe.infAdic.infCpl
                If sDadosAdicionais.IndexOf("|") >= 0 Then
                    strCliente.sFlagCliente = If(objSTR.RetString(sDadosAdicionais, "|", 2) = "True", "C", "F")
                    sDadosAdicionais = objSTR.RetString(sDadosAdicionais, "|", 1).Trim
                    Decimal.TryParse(sDadosAdicionais, dblValorFrete)
                End If
            End If

            ' The parsed text is cleared so it does not reach the additional data built later.
            sDadosAdicionais = ""
            sNumOrcamento = ""

            If String.IsNullOrEmpty(strDadosNota.sNroSerie) Then Throw New Exception("Número de Série Não Preenchido.")
            If String.IsNullOrEmpty(strDadosNota.sNroModelo) Then Throw New Exception("Número de Modelo Não Preenchido.")
            If String.IsNullOrEmpty(strDadosNota.sData) Then strDadosNota.sData = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO").ToString)

            '18/02/2013 - Chamado 5266
            If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" Then
                If Not ClassPublicas.PreencheDadosIBGEExt(strLoja.sCodCliente, strLoja, False, ocomando.Connection) Then Exit Function
                If Not ClassPublicas.PreencheDadosIBGEExt(strLoja.sCodCliente, strCliente, True, ocomando.Connection) Then Exit Function
            End If

            'Apenas InvoicyNFe
            If strDadosNota.sCodOperacao = "V" OrElse strDadosNota.sCodOperacao = "D" OrElse strDadosNota.sCodOperacao = "4" Then
                ' Only V, D and 4 ask for the date, and only when sDataEmiEntSai is A or S.
                ' Cancelling the form aborts the emission.
                If strCfgAdicionais.sDataEmiEntSai = "A" OrElse strCfgAdicionais.sDataEmiEntSai = "S" Then
                    frmTela = New FormDataEntradaSaida()
                    frmTela.Text = If(strCfgAdicionais.sDataEmiEntSai = "S", "Data Entrada/Saida", "Data Emissão/Entrada/Saida")
                    frmTela.TEditDataEntradaSaida.Text = objDATA.SToC(strDadosNota.sData)
                    If frmTela.ShowDialog(wtela) <> DialogResult.OK Then Throw New Exception("Abandonado Pelo Operador")

                    strDadosNota.sDataEntradaSaida = objDATA.CToS(frmTela.TEditDataEntradaSaida.Value)

                    If strCfgAdicionais.sDataEmiEntSai = "A" Then
                        strDadosNota.sData = strDadosNota.sDataEntradaSaida
                    End If
                End If

                ' The envelope is filled from the XML by the Put helpers. sUFFrontDest goes to
                ' PutDadosIdNfeFromXML, and whatever it holds afterwards is appended to the
                ' additional data.
                If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                    If strEnvio.oEnvio Is Nothing Then strEnvio.oEnvio = New Invoicy.Envio

                    clsInvoicy.PutDadosIdNfeFromXML(strEnvio.oEnvio, oXML, strDadosNota, strLoja, strCliente, sUFFrontDest)
                    clsInvoicy.PutDadosEmitenteFromStruct(strEnvio.oEnvio, strLoja)
                    clsInvoicy.PutDadosDestinatarioFromStruct(strEnvio.oEnvio, strCliente, strCfgAdicionais.sUFsContribIsentos)

                    ' The totals objects are created here, and vNF is summed from them just before
                    ' sending.
                    With DirectCast(strEnvio.oEnvio, Invoicy.Envio)
                        .total = New Invoicy.EnvioTotal
                        .total.ICMStot = New Invoicy.EnvioTotalICMStot
                    End With
                End If
            ElseIf strDadosNota.sCodOperacao = "C" Then
                If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                    strEnvio.oEnvio = New Invoicy.EnvioEvento
                    strEnvio.sNumeroInicial = strDadosNota.sNrNfe
                    strEnvio.sJustificativa = "Cancelado pelo Usuario " & strDadosNota.sUsuario & " no CheckOut"
                End If
            End If

            ' Unlike EmitirNFe, operation 4 also gets the transport form here.
            If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" Then
                If strCfgAdicionais.sTransportadora = "S" Then
                    Dim oTransp As New FormTransportadora
                    oTransp._oCNX = ocomando.Connection
                    oTransp._sDadosPadrao = strCfgAdicionais.sDadosAdicionaisPadrao
                    oTransp._strTransport = strTrans
                    oTransp._tpConexao = tpConexao
                    If oTransp.ShowDialog(wtela) <> DialogResult.OK Then Throw New Exception("Abandonado Pelo Operador.")
                    strTrans = oTransp._strTransport
                End If


                If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg AndAlso Not oXML.infNFe.det Is Nothing AndAlso oXML.infNFe.det.Count > 0 Then
                    ' The wait alert is closed and its reference cleared before the product step.
                    ' It is reopened once the number is reserved.
                    Call FechaShowAndNull(autoFechar)

                    ' The first item's CFOP is kept for InsertNota.
                    sCfop = oXML.infNFe.det(0).prod.CFOP
                    clsInvoicy.PutDadosProdutosFromXML(CType(strEnvio.oEnvio, Invoicy.Envio), oXML, strCfgAdicionais, strProdutos, strDadosNota, oNota, strTrans, dblValorFrete)
                    ' That fills the envelope only: the item list the note is recorded from is built as the layout path builds it.
                    Nota.MontaProdutosAvulsas("", oXML, strProdutos, 30, strDadosNota.sUsuario, Nothing, New Nota.Db_Nota, strDadosNota.sOperacao)
                End If

                ' Totals are read from the XML into strTrans and oNota for every operation other
                ' than C and X, even when no products were read.
                ClassPublicas.TotaisNFeByXML(oXML, strTrans, oNota)

            End If


            If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" Then
                If strDadosNota.sCodOperacao <> "4" Then
                    If strCfgAdicionais.sDependenteNosDadosAdicionais = "S" AndAlso Not TorneRia.publica.oDepDataRow Is Nothing Then
                        If Not String.IsNullOrEmpty(strTrans.sDadosAdicionais) Then strTrans.sDadosAdicionais &= "; "
                        strTrans.sDadosAdicionais &= TorneRia.publica.oDepDataRow.Item("NOME_CONSUMIDOR").ToString & "; " & TorneRia.publica.oDepDataRow.Item("NOME_LOGRADOURO").ToString & ", " & TorneRia.publica.oDepDataRow.Item("NRO_IMOVEL").ToString
                    End If
                End If

                ' Billing instalments are asked for only outside D and 4. The form sees the
                ' envelope, starts from strFatura (Nothing at this point), and returns the edited
                ' list.
                If strDadosNota.sCodOperacao <> "D" AndAlso strDadosNota.sCodOperacao <> "4" Then
                    If strCfgAdicionais.sFaturamento = "S" Then
                        Dim oFatura As New FormFatura
                        oFatura._oXMLNFe = strEnvio.oEnvio
                        oFatura._strFatura = strFatura
                        If oFatura.ShowDialog(wtela) <> DialogResult.OK Then Throw New Exception("Abandonado Pelo Operador.")
                        strFatura = oFatura._strFatura
                    End If
                End If
                ' Here operation 4 also reserves a number, whereas EmitirNFe skips it.
                strDadosNota.sNrNfe = GetnNFe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, ocomando.Connection, tpConexao, "M", "")
                bTestaAreaNota = (strDadosNota.sNrNfe.ToString.Trim <> String.Empty)
            End If

            IniciaShow(autoFechar, "Aguarde, Gerando NFe Nr. " & strDadosNota.sNrNfe.ToString & " (" & strEnvio.sDscInt & ")", wtela, 0, True)

            sUFNfe = objPDVVUF.Executar(eFuncao.fUF, strLoja.sUF, "")

            ' Example: hash abc, no existing text, front text F and UF text U give MD-5: abc; F;
            ' U;.
            strTrans.sDadosAdicionais = "MD-5: " & PAF.ClassFuncoes._oKuiper.sMD5 & "; " & If(strTrans.sDadosAdicionais = String.Empty, "", strTrans.sDadosAdicionais & "; ") &
                                              If(sUFFrontDest = String.Empty, "", sUFFrontDest & "; ") & If(sUFNfe = String.Empty, "", sUFNfe & "; ")

            If strDadosNota.sCodOperacao = "V" OrElse strDadosNota.sCodOperacao = "D" OrElse strDadosNota.sCodOperacao = "4" Then
                If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                    ' The envelope was built before numbering, so nNF is filled only now.
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.nNF = strDadosNota.sNrNfe.Trim
                    clsInvoicy.PutDadosTransportadorFromStruct(strEnvio.oEnvio, strTrans)
                    clsInvoicy.PutDadosFaturaFromStruct(DirectCast(strEnvio.oEnvio, Invoicy.Envio), strFatura)
                    ' arrPagamentosNFe is created empty in this method and passed unchanged.
                    clsInvoicy.PutDadosPagamentosFromStruct(DirectCast(strEnvio.oEnvio, Invoicy.Envio), arrPagamentosNFe, strDadosNota)
                End If
            ElseIf strDadosNota.sCodOperacao = "C" Then
                If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                    strEnvio.oEnvio = New Invoicy.EnvioEvento
                    strEnvio.sNumeroInicial = strDadosNota.sNrNfe
                    strEnvio.sJustificativa = "Cancelado pelo Usuario " & strDadosNota.sUsuario & " no CheckOut"
                End If
            End If

            Application.DoEvents()

            ' Here the issuer document comes from strLoja.
            strEnvio.sCNPJEmissor = strLoja.sNroCnpj
            strEnvio.sCodTerminal = strDadosNota.sCodMaq
            strEnvio.sCodVendedorSistema = strDadosNota.sUsuario
            strEnvio.sSerie = strDadosNota.sNroSerie
            strEnvio.sModelo = strDadosNota.sNroModelo

            strResponse = Nothing
            strResponse.Status = ""
            strResponse.Msg = ""

            If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                If strDadosNota.sCodOperacao = "V" OrElse strDadosNota.sCodOperacao = "D" OrElse strDadosNota.sCodOperacao = "4" Then
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vFrete_ttlnfe = strTrans.dFreteValor
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vOutro = If(strTrans.dOutrasDespesas <= 0, dValorDesp, strTrans.dOutrasDespesas)
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vNF = DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vProd_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vST_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vFCPST_ttlnfe +
                                                                                   DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vFrete_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vSeg_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vOutro +
                                                                                   DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vII_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vIPI_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vIPIDevol_ttlnfe -
                                                                                       (DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vDesc_ttlnfe + DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vICMSDeson_ttlnfe)
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).infAdic = New Invoicy.EnvioInfAdic
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).infAdic.infCpl = strTrans.sDadosAdicionais.Replace(vbCr, "").Replace(vbLf, " ")

                    ' The tax authority text is copied from the source XML only when present.
                    If oXML.infNFe.infAdic IsNot Nothing AndAlso oXML.infNFe.infAdic.infAdFisco <> String.Empty Then
                        DirectCast(strEnvio.oEnvio, Invoicy.Envio).infAdic.infAdFisco = oXML.infNFe.infAdic.infAdFisco
                    End If

                    bResult = clsInvoicy.Executar_FuncoesPadrao(wtela, clsEnum.ToDescriptionFromEnum(clsInvoicy.enumFuncoesPadroes.EnviarNFe), 1, strEnvio, strResponse)
                    bResult = bResult AndAlso clsInvoicy.WS.RetornoOk(strResponse)

                    ' Same rule as in EmitirNFe, in one expression: send accepted, both paths set
                    ' and both files present.
                    bNFeValida = bResult AndAlso Not String.IsNullOrEmpty(strResponse.sFileXML) AndAlso Not String.IsNullOrEmpty(strResponse.sFilePDF) AndAlso IO.File.Exists(strResponse.sFileXML) AndAlso IO.File.Exists(strResponse.sFilePDF)

                    ' strFatura is not updated on this path; Nothing is passed in its place.
                    If bResult Then oNota = LerRespostaNFe(strEnvio, strResponse, strProdutos, strCliente, strDadosNota.sNrNfe, strDadosNota.sCodOperacao, strDadosNota.sOperacao, strDadosNota.sCodMaq, Nothing)
                Else
                    bResult = clsInvoicy.Executar_ADM(wtela, clsEnum.ToDescriptionFromEnum(clsInvoicy.enum_ADM.Cancelamento), 1, strEnvio, strResponse)
                End If

                ' Recording follows the same branches as EmitirNFe: X through NFe_Range, C through
                ' UpdateNota, and others marked Q and inserted. A failed send writes a reserved
                ' number back with an empty flag.
                If bResult Then
                    If strDadosNota.sCodOperacao = "X" Then
                        If NFe_Range("I", strLoja.sCodCliente, strDadosNota, ocomando.Connection, tpConexao) Then
                            If Not strProdutos Is Nothing Then
                                bResult = InsertNota(wtela, oNota, strProdutos, strCliente, sCfop, strDadosNota, If(tpConexao = 0, True, False), ocomando.Connection, False)
                            End If
                        End If
                    ElseIf strDadosNota.sCodOperacao <> "C" Then
                        UpdateNfe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, "Q", ocomando.Connection, tpConexao)
                        bResult = InsertNota(wtela, oNota, strProdutos, strCliente, sCfop, strDadosNota, If(tpConexao = 0, True, False), ocomando.Connection, False)
                    Else
                        bResult = UpdateNota(strLoja.sCodCliente, strDadosNota.sIdeNota, strDadosNota.sCodOperacao, ocomando.Connection, tpConexao)
                    End If
                ElseIf bTestaAreaNota Then
                    UpdateNfe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, "", ocomando.Connection, tpConexao)
                End If

                If bResult Then
                    If bNFeValida Then
                        ' Logs occurrence B1 with user, series, number, gross value and customer,
                        ' dated with the company's DTA_FATURAMENTO. Logging and printing happen
                        ' only when both files exist.
                        Conexao.Util.Registra_Ocor("Usuário " & Almevik.ProPublicas.sUser & " Emitiu NFe Avulsas (Serie: " & strDadosNota.sNroSerie & " Nota: " & strDadosNota.sNrNfe & " Valor: " & objAUX.FormatDec(oNota.dVlBrt.ToString(), 2, True) & " Cliente: " &
                                      strCliente.sCodCliente & "-" & strCliente.sDscRazao & ")", objDATA.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False), Almevik.ProPublicas.sCodLoja, "B1", strDadosNota.sNrNfe, Almevik.ProPublicas.sUser, ocomando.Connection)

                        If oMsg.SvMsgBox("Atenção", strResponse.SitDescricaoSefaz, MessageBoxIcon.Question, "OK;Cancel", "Imprimir;Cancelar", wtela, DialogResult.OK, System.Drawing.ContentAlignment.MiddleCenter) = DialogResult.OK Then clsInvoicy.AbrirArquivosNFe(strResponse.sFilePDF)
                    End If
                End If
            End If
        Catch ex As Exception
            If bTestaAreaNota Then
                UpdateNfe(strLoja.sCodCliente, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, String.Empty, ocomando.Connection, tpConexao)
            End If

            Throw New Exception("Erro EmitirNFeAvulsas - " & vbCrLf & ex.Message)
        Finally
            FechaShow(autoFechar)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Turns the sent envelope and the reply into a Db_Nota for InsertNota, and replaces strFatura
    ''' with the instalments found in the envelope. The envelope must be an Invoicy.Envio with
    ''' infAdic and total set, as both emission paths leave it. Any exception makes the method
    ''' return Nothing. Item prices are reassigned from _sValor and written back into strProduto, so
    ''' the caller's list changes.
    ''' </summary>
    Public Shared Function LerRespostaNFe(ByVal strEnvio As ClassPublicas.strEnvio, ByVal strResposta As ClassPublicas.strResposta, ByVal strProduto As List(Of Nota.NotaProduto), ByVal strcliente As Nota.NotaCliente, ByVal sNfe As String,
                                    ByVal sCodNatureza As String, ByVal sOperacao As String,
                                    ByVal sCodMaq As String, ByRef strFatura As List(Of Nota.Fatura)) As ClassNota.Nota.Db_Nota

        Dim itemNota As New Nota.NotaProduto
        Dim Fatura As New Nota.Fatura
        Dim sOrigem As New String(String.Empty)
        Dim sDest As New String(String.Empty)
        Dim sFlagCfop As New String(String.Empty)
        Dim strNota As New Db_Nota

        Try
            ' strFatura is always replaced, so the caller gets an empty list when the envelope has
            ' no duplicates.
            strFatura = New List(Of Nota.Fatura)

            strNota.sCodRetorno = strResposta.SitCodigoSefaz
            strNota.sMensagem = strResposta.SitDescricaoSefaz
            strNota.sChacesso = strResposta.sChave
            strNota.sNtfSer = strResposta.sSerie
            strNota.sNtfMod = strEnvio.sModelo

            ' Transport fields are copied only when the matching envelope blocks exist. Volume
            ' data comes from the first volume only.
            If DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp IsNot Nothing Then
                If DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.transporta IsNot Nothing Then
                    strNota.sTrRazSc = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.transporta.xNome_transp
                    strNota.sTrCgcpf = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.transporta.Item
                    strNota.sTrEnder = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.transporta.xEnder
                    strNota.sTrMunic = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.transporta.xMun_transp
                    strNota.sTrDest = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.transporta.UF_transp
                    strNota.sTrIes = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.transporta.IE_transp
                End If

                If DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.veicTransp IsNot Nothing Then
                    strNota.sTrPlaca = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.veicTransp.placa
                    strNota.sTrUfCar = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.veicTransp.UF_veictransp
                End If

                If DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol IsNot Nothing AndAlso DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol.Count > 0 Then
                    strNota.dTrQtde = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).qVol
                    strNota.sTrEspec = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).esp
                    strNota.sTrMarca = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).marca
                    strNota.sTrNum = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).nVol
                    strNota.dTrPbrut = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).pesoB_transp
                    ' The Specified flags are recomputed on the envelope itself, so zero weights
                    ' stay out of any later serialization.
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).pesoB_transpSpecified = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).pesoB_transp > 0
                    strNota.dTrPliq = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).pesoL_transp
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).pesoL_transpSpecified = DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.vol(0).pesoL_transp > 0
                End If

                ' The same freight modality text fills three note fields.
                strNota.sTrFrpc = clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioTranspModFrete)(DirectCast(strEnvio.oEnvio, Invoicy.Envio).transp.modFrete)
                strNota.sCodFrete = strNota.sTrFrpc
                strNota.sCodTrFrete = strNota.sTrFrpc
            End If

            ' Freight is taken from the envelope total here, while dVlFret further down is set to
            ' 0.
            strNota.dTrFrete = DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vFrete_ttlnfe
            strNota.sDadAdic1 = DirectCast(strEnvio.oEnvio, Invoicy.Envio).infAdic.infCpl
            strNota.dVlOutros = DirectCast(strEnvio.oEnvio, Invoicy.Envio).total.ICMStot.vOutro

            If DirectCast(strEnvio.oEnvio, Invoicy.Envio).cobr IsNot Nothing AndAlso DirectCast(strEnvio.oEnvio, Invoicy.Envio).cobr.dup IsNot Nothing AndAlso DirectCast(strEnvio.oEnvio, Invoicy.Envio).cobr.dup.Count > 0 Then
                strFatura = New List(Of Nota.Fatura)
                For Each item As Invoicy.EnvioCobrDupDupItem In DirectCast(strEnvio.oEnvio, Invoicy.Envio).cobr.dup
                    If Not item Is Nothing Then
                        ' Each instalment starts from a reset structure, and empty array entries
                        ' are skipped. nDup, dVenc (converted by DToS) and vDup become iParcela,
                        ' sDtaVenc and dValor.
                        Fatura = Nothing
                        Fatura.iParcela = item.nDup
                        Fatura.sDtaVenc = objDATA.DToS(item.dVenc)
                        Fatura.dValor = item.vDup
                        strFatura.Add(Fatura)
                    End If
                Next
            End If

            Dim objDesc As New Decimal
            Dim vTotBruto As New Decimal
            Dim vTotQtItens As New Decimal
            Dim vTotDesc1 As New Decimal

            If Not strProduto Is Nothing Then
                For xCt As Integer = 0 To strProduto.Count - 1
                    itemNota = strProduto(xCt)

                    ' Picks the unit price from _sValor, as MontaProdutosNFeExt does. Other values
                    ' keep the existing dVlrUnit.
                    Select Case _sValor.ToUpper
                        Case "V"
                            itemNota.dVlrUnit = itemNota.dVlrVda
                        Case "C"
                            itemNota.dVlrUnit = itemNota.dVlrCpa
                        Case "U"
                            itemNota.dVlrUnit = itemNota.dVlPmc
                        Case Else
                    End Select

                    vTotQtItens += itemNota.dQtde

                    vTotBruto += (itemNota.dQtde * itemNota.dVlrUnit)

                    ' Example: quantity 2, unit price 10, discounts 1, 0.5 and 0 per unit, and
                    ' cash discount 0.3 add 20 to gross, 3.3 to discount and 16.7 to net.
                    vTotDesc1 += (((itemNota.dDesc1 + itemNota.dDesc2 + itemNota.dDesc3) * itemNota.dQtde) + (itemNota.dDescCx))

                    objDesc += (((itemNota.dQtde * itemNota.dVlrUnit) - (((itemNota.dDesc1 + itemNota.dDesc2 + itemNota.dDesc3) * itemNota.dQtde) + (itemNota.dDescCx))))

                    ' The changed item is written back into the list so the chosen price persists.
                    strProduto(xCt) = itemNota

                Next

                strNota.dQtItens = vTotQtItens
                strNota.dVlBrt = vTotBruto
                strNota.dVlDsc = vTotDesc1
                strNota.dVlLiq = objDesc
                ' dQtPrd counts list rows while dQtItens sums quantities: rows of 2 and 3 give 2
                ' and 5.
                strNota.dQtPrd = strProduto.Count
                strNota.sNrNota = sNfe

                strNota.sDtSai = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO"))

                strNota.sDsFanta = strcliente.sDscRazao
                strNota.sNrCpf = strcliente.sNroCnpj
                strNota.sDsEnd = strcliente.sDscEndereco
                strNota.sDsBair = strcliente.sBairro
                strNota.sNrCep = strcliente.sNroCep
                strNota.sDsMunic = strcliente.sMunicipio

                strNota.sNrFone = strcliente.sNroTel
                strNota.sCdUf = strcliente.sUF

                ' dVlFret is zeroed; the freight value is held in dTrFrete, set above.
                strNota.dVlFret = 0

                strNota.sDtParc = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO"))
                ' The note is recorded as one instalment of the net value, dated with
                ' DTA_FATURAMENTO like the emission and exit dates.
                strNota.dQtParc = 1
                strNota.dVlParc = strNota.dVlLiq
                strNota.dNrPerio = 1
                strNota.sDtEmis = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO"))
                strNota.sCdMaq = sCodMaq
                strNota.dQtPrd = strProduto.Count
                strNota.sNrPerio = String.Empty
                strNota.sNaturez = sCodNatureza
                strNota.sNrVenda = String.Empty
                strNota.sOperacao = sOperacao
            End If

            ' The totals are reset and computed again over the same list with the same formulas.
            ' Since the prices were already assigned, the fields end with the values of this pass.
            vTotBruto = 0
            vTotQtItens = 0
            vTotDesc1 = 0
            objDesc = 0
            If Not strProduto Is Nothing Then

                For xCt As Integer = 0 To strProduto.Count - 1
                    itemNota = strProduto(xCt)

                    Select Case _sValor.ToUpper
                        Case "V"
                            itemNota.dVlrUnit = itemNota.dVlrVda
                        Case "C"
                            itemNota.dVlrUnit = itemNota.dVlrCpa
                        Case "U"
                            itemNota.dVlrUnit = itemNota.dVlPmc
                        Case Else
                    End Select

                    vTotQtItens += itemNota.dQtde

                    vTotBruto += (itemNota.dQtde * itemNota.dVlrUnit)

                    vTotDesc1 += (((itemNota.dDesc1 + itemNota.dDesc2 + itemNota.dDesc3) * itemNota.dQtde) + (itemNota.dDescCx))

                    objDesc += (((itemNota.dQtde * itemNota.dVlrUnit) - (((itemNota.dDesc1 + itemNota.dDesc2 + itemNota.dDesc3) * itemNota.dQtde) + (itemNota.dDescCx))))

                    strProduto(xCt) = itemNota

                Next

                strNota.dQtItens = vTotQtItens
                strNota.dVlBrt = vTotBruto
                strNota.dVlDsc = vTotDesc1
                strNota.dVlLiq = objDesc
                strNota.dQtPrd = strProduto.Count
                strNota.sNrNota = sNfe

                strNota.sDtSai = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO"))

                strNota.sDsFanta = strcliente.sDscRazao
                strNota.sNrCpf = strcliente.sNroCnpj
                strNota.sDsEnd = strcliente.sDscEndereco
                strNota.sDsBair = strcliente.sBairro
                strNota.sNrCep = strcliente.sNroCep
                strNota.sDsMunic = strcliente.sMunicipio

                strNota.sNrFone = strcliente.sNroTel
                strNota.sCdUf = strcliente.sUF

                strNota.dVlFret = 0


                strNota.sDtParc = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO"))
                strNota.dQtParc = 1
                strNota.dVlParc = strNota.dVlLiq
                strNota.dNrPerio = 1
                strNota.sDtEmis = objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO"))
                strNota.sCdMaq = sCodMaq
                strNota.dQtPrd = strProduto.Count
                strNota.sNrPerio = String.Empty
                strNota.sNaturez = sCodNatureza
                strNota.sNrVenda = String.Empty
                strNota.sOperacao = sOperacao
            End If

        Catch ex As Exception
            ' Any failure, such as an envelope that is not an Invoicy.Envio or a missing infAdic,
            ' returns Nothing instead of throwing.
            strNota = Nothing
        End Try

        Return strNota

    End Function

#End Region

#Region "Produto"

    ''' <summary>
    ''' Walks the product rows in order and merges each run of consecutive rows with the same code,
    ''' discounts and prices into one envelope item. The item's quantity is the sum over the run,
    ''' and its values are added to strNota and to the envelope totals. Rows lacking code,
    ''' description or tributado are skipped. dOutras is reset and receives the item expenses, and
    ''' sNroVda and sCoo collect each sale reference once. Exceptions are rethrown with the prefix
    ''' MontaProdutosNFeExt.
    ''' </summary>
    Friend Shared Sub MontaProdutosNFeExt(ByRef strEnvio As ClassPublicas.strEnvio,
                                            ByRef strDadosNFe As Nota.DadosNota,
                                            ByRef strProduto As List(Of Nota.NotaProduto),
                                            ByRef sNroVda As String, ByRef sCoo As String,
                                            ByVal sCodCfop As String, ByVal sDesCfop As String, ByVal sUsuario As String,
                                            ByRef oMsg As FrmShowAlert, ByRef strNota As Nota.Db_Nota, ByVal sOperacao As String, ByRef dOutras As Decimal, ByRef bReferencia As Boolean)

        Dim item As Nota.NotaProduto
        Dim sb As New StringBuilder
        Dim vNada As Object = New Object
        Dim vTotal As Decimal
        Dim vUnitC As Decimal = 0
        Dim vTotPis As Decimal = 0
        Dim vQtbm As Decimal = 0
        Dim vQtbr As Decimal = 0
        Dim sCFop As New String(String.Empty)
        Dim sCod As String
        Dim sReferencia As New String(String.Empty)
        Dim sSelReferencia As New String(String.Empty)
        Dim sCooProduto As New String(String.Empty)

        Dim iTamDscPro As Integer

        Try

            ' vNada is an empty string that replaces Nothing in the item's text fields, so later
            ' ToString, Trim and padding calls do not fail on null.
            vNada = String.Empty
            Dim bLiberaUni As Boolean = False
            dOutras = 0
            Dim sLinha As New String(String.Empty)

            iTamDscPro = 50

            For i As Integer = 0 To strProduto.Count - 1
                item = strProduto(i)

                ' Rows without code, description or tributado are ignored entirely, and their
                ' quantity never enters a run.
                If Not String.IsNullOrEmpty(item.sCodProduto) AndAlso Not String.IsNullOrEmpty(item.sDscProduto) AndAlso Not String.IsNullOrEmpty(item.sTributado) Then

                    sSelReferencia = String.Empty

                    ' A missing tax situation code only shows a warning; the row is still
                    ' processed.
                    If String.IsNullOrEmpty(item.sCodSituacao) Then MessageBox.Show("Não há Código de Situação Tributária para o Produto" & vbCr & item.sDscProduto & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    If String.IsNullOrEmpty(item.sTributado) Then MessageBox.Show("Produto " & item.sDscProduto & " sem Tributação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    item.sDscProduto = objAUX.TiraCaracter(item.sDscProduto.ToString).Trim

                    ' A CFOP chosen by the operator overrides each row's own CFOP and description.
                    If Not String.IsNullOrEmpty(sCodCfop) Then
                        item.sCfop = sCodCfop
                    End If

                    If Not String.IsNullOrEmpty(sDesCfop) Then
                        item.sDscCfop = sDesCfop
                    End If

                    item.sCdCrm = If(item.sCdCrm, vNada)
                    item.sCdMaq = If(item.sCdMaq, vNada)
                    item.sCdRcta = If(item.sCdRcta, vNada)
                    item.sCfop = If(item.sCfop, vNada)
                    item.sDscCfop = If(item.sDscCfop, vNada)
                    item.sCdUsu = If(item.sCdUsu, vNada)
                    item.sCodBarra = If(item.sCodBarra, vNada)
                    item.sCodClassificacao = If(item.sCodClassificacao, vNada)
                    item.sCodProduto = If(item.sCodProduto, vNada)
                    item.sCodSituacao = If(item.sCodSituacao, vNada)
                    item.sCodTipoProduto = If(item.sCodTipoProduto, vNada)
                    item.sDesVen = If(item.sDesVen, vNada)
                    item.sDscClassificacao = If(item.sDscClassificacao, vNada)
                    item.sDscProduto = If(item.sDscProduto, vNada)
                    item.sDtFab = If(item.sDtFab, vNada)
                    item.sDtRcta = If(item.sDtRcta, vNada)
                    item.sDtVal = If(item.sDtVal, vNada)
                    item.sNroLote = If(item.sNroLote, vNada)
                    item.sNroVenda = If(item.sNroVenda, vNada)
                    item.sTributado = If(item.sTributado, vNada)
                    item.sCdSecao = If(item.sCdSecao, vNada)
                    ' An empty origin becomes 0, and an empty operation takes the method's
                    ' sOperacao. The other fields only have Nothing replaced.
                    item.sCdOrigem = If(String.IsNullOrEmpty(item.sCdOrigem), "0", item.sCdOrigem)
                    item.sControle = If(item.sControle, vNada)
                    item.sCdUnidade = If(item.sCdUnidade, vNada)
                    item.sOperacao = If(String.IsNullOrEmpty(item.sOperacao), sOperacao, item.sOperacao)
                    item.sCEST = If(item.sCEST, vNada)
                    item.sCodAlt = If(item.sCodAlt, vNada)

                    bLiberaUni = True

                    ' Decides whether this row closes its run. bLiberaUni becomes False when the
                    ' next row matches in code, all discounts, and sale and purchase price. For
                    ' the final pair, the next row must also have code, description and tributado.
                    ' Example with three identical rows of quantity 1: the first two only add to
                    ' vQtbm, and the third emits one item of quantity 3.
                    If ((i + 1) < strProduto.Count - 1 AndAlso item.sCodProduto = strProduto(i + 1).sCodProduto AndAlso item.dDesc1 = strProduto(i + 1).dDesc1 AndAlso item.dDesc2 = strProduto(i + 1).dDesc2 AndAlso item.dDesc3 = strProduto(i + 1).dDesc3 AndAlso item.dDescCx = strProduto(i + 1).dDescCx AndAlso item.dVlrVda = strProduto(i + 1).dVlrVda AndAlso item.dVlrCpa = strProduto(i + 1).dVlrCpa) Then
                        bLiberaUni = False
                    ElseIf ((i + 1) = strProduto.Count - 1 AndAlso Not strProduto(i + 1).sCodProduto Is Nothing AndAlso Not strProduto(i + 1).sDscProduto Is Nothing AndAlso Not strProduto(i + 1).sTributado Is Nothing AndAlso item.sCodProduto = strProduto(i + 1).sCodProduto AndAlso item.dDesc1 = strProduto(i + 1).dDesc1 AndAlso item.dDesc2 = strProduto(i + 1).dDesc2 AndAlso item.dDesc3 = strProduto(i + 1).dDesc3 AndAlso item.dDescCx = strProduto(i + 1).dDescCx AndAlso item.dVlrVda = strProduto(i + 1).dVlrVda AndAlso item.dVlrCpa = strProduto(i + 1).dVlrCpa) Then
                        bLiberaUni = False
                    End If

                    ' vQtbm holds the current run's quantity and is cleared when the run is
                    ' emitted.
                    vQtbm += item.dQtde

                    ' The key is sale number, then COO, then a semicolon, so each sale enters sCoo
                    ' once: the COO when positive, otherwise the sale number. Example: sale 123
                    ' with COO 0 adds key 1230; and text 123.
                    If sNroVda.IndexOf(item.sNroVenda & item.dCoo.ToString() & ";") < 0 Then

                        If item.dCoo > 0 Then
                            sCoo += item.dCoo.ToString & " "
                        ElseIf Not item.sNroVenda Is Nothing Then
                            sCoo += item.sNroVenda & " "
                        End If

                        sNroVda += item.sNroVenda & item.dCoo.ToString() & ";"

                    End If

                    ' Only the closing row assigns dVlrUnit from _sValor, so the run is priced
                    ' with that row's value.
                    If bLiberaUni Then
                        Select Case _sValor.ToUpper
                            Case "V"
                                item.dVlrUnit = item.dVlrVda
                            Case "C"
                                item.dVlrUnit = item.dVlrCpa
                            Case "U"
                                item.dVlrUnit = item.dVlPmc
                            Case Else
                        End Select

                        ' Values cover the whole run: vTotal is quantity times dDesc1 plus dDesc3,
                        ' and dVlDscTv is quantity times dDesc2. Example: quantity 3, unit 10,
                        ' dDesc1 0.5, dDesc3 0.2, dDesc2 0.1 and dDescCx 0.4 give gross 30, vTotal
                        ' 2.1, dVlPro 27.9, dVlDscTv 0.3, net added 27.5 and discount added 2.5.
                        vTotPis = vQtbm
                        vQtbm = 0
                        vTotal = (vTotPis * (item.dDesc1 + item.dDesc3))
                        vUnitC = (vTotPis * item.dVlrUnit)
                        vQtbr += item.dDescCx

                        sCod = Trim(item.sTributado.ToString())

                        item.dVldscPro = vTotal
                        item.dVlPro = vUnitC - item.dVldscPro

                        item.dVlDscTv = (vTotPis * (item.dDesc2))

                        strNota.dVlBrt += vUnitC
                        strNota.dVlLiq += item.dVlPro - item.dDescCx
                        strNota.dVlDsc += item.dDescCx + vTotal

                        If item.sTributado.ToString() = "I" Then
                            strNota.dVlIsento += item.dVlPro - item.dDescCx
                        ElseIf item.sTributado.ToString() = "F" Then
                            strNota.dVlrSubst += item.dVlPro - item.dDescCx
                        ElseIf item.sTributado.ToString() = "T" Then
                            strNota.dVlIcms += item.dVlPro - item.dDescCx
                        End If

                        If strEnvio.sDscInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                            With DirectCast(strEnvio.oEnvio, Invoicy.Envio)
                                ' det grows by one element per emitted run. The first emitted
                                ' item's CFOP description becomes natOp if natOp is still empty.
                                ReDim Preserve .det(If(.det Is Nothing, 0, .det.Count))
                                .det(.det.Count - 1) = New Invoicy.EnvioDetItem

                                If String.IsNullOrEmpty(.ide.natOp) Then
                                    .ide.natOp = item.sDscCfop
                                End If

                                .det(.det.Count - 1).prod = New Invoicy.EnvioDetItemProd
                                With .det(.det.Count - 1).prod
                                    .cProd = item.sCodProduto
                                    ' ValidaEAN is applied to the product code. A failure sends
                                    ' SEM GTIN and success sends the stored barcode; the taxable
                                    ' EAN copies the same value.
                                    If ValidaEAN(item.sCodProduto) = False Then
                                        .cEAN = "SEM GTIN"
                                    Else
                                        .cEAN = item.sCodBarra
                                    End If
                                    .cEANTrib = .cEAN
                                    .xProd = objAUX.TiraCaracter(item.sDscProduto.Trim())
                                    .uTrib = item.sCdUnidade
                                    .uCOM = .uTrib
                                    ' Commercial and taxable quantity, unit and price are
                                    ' identical, so vProd equals vUnitC for the run.
                                    .qTrib = vTotPis
                                    .qCOM = .qTrib
                                    .vUnTrib = item.dVlrUnit
                                    .vUnCom = .vUnTrib
                                    ' A zero unit price is left out of the XML through
                                    ' vUnTribSpecified, while vDesc is always sent, even when
                                    ' zero.
                                    .vUnTribSpecified = .vUnTrib > 0
                                    .vProd = .qTrib * .vUnTrib
                                    .vDesc = vTotal
                                    .vDescSpecified = True
                                    .nTipoItem = "0"
                                    .dProd = "0"
                                    .indTot = "1"

                                    .CFOP = item.sCfop
                                    .CEST = item.sCEST
                                    .NCM = item.sDscClassificacao

                                    prcCSTs(strEnvio, item)
                                End With

                                ' These running totals feed the vNF sum in the caller.
                                .total.ICMStot.vDesc_ttlnfe += vTotal
                                .total.ICMStot.vProd_ttlnfe += .det(.det.Count - 1).prod.vProd

                            End With
                        End If

                        sLinha &= "10" & objSTR.PadL(Trim(item.sCodProduto.ToString), 16, " ") & objSTR.PadR(Trim(item.sDscProduto.ToString), iTamDscPro, " ") & "0" & objSTR.PadR(item.sTributado.ToString, 2, " ") & objSTR.PadR(Trim(item.sCdUnidade.ToString), 2, " ") & objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(vTotPis, 3, True), 3, 0, " "), 9, "0") & objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(item.dVlrUnit, 2, True), 2, 0, " "), 12, "0") & objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(vTotal, 2, True), 2, 0, " "), 12, "0") & objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(vUnitC - vTotal, 2, True), 2, 0, " "), 12, "0")

                        If item.dTributacao > 0 AndAlso item.sTributado.ToString = "T" Then
                            sLinha &= objSTR.PadR(objSTR.SetPoint(objAUX.FormatDec(item.dTributacao, 2, True), 2, 0, " "), 4, " ")
                        Else
                            sLinha &= objSTR.PadR("0000", 4, " ")
                        End If

                        sLinha &= "0000"
                        sLinha &= objSTR.PadL(sUsuario, 5, " ")
                        sLinha &= objSTR.PadL(item.sDesVen.ToString, 20, " ")
                        sLinha &= objSTR.PadL(item.sCdCrm.ToString, 20, " ")
                        sLinha &= objSTR.PadL(item.sCdUsu.ToString, 20, " ")
                        sLinha &= objSTR.PadL(item.sCdRcta.ToString, 20, " ")
                        sLinha &= objSTR.PadL(item.sDtRcta.ToString, 8, " ")
                        sLinha &= objSTR.PadR(item.sDscClassificacao.ToString, 10, " ")

                        sLinha &= objSTR.PadL(item.sCfop.ToString, 4, " ")
                        sLinha &= objSTR.PadR(item.sDscCfop, 20, " ")
                        sLinha &= objSTR.PadL(item.sCodSituacao.ToString, 3, " ")
                        sLinha &= Space(2)
                        sLinha &= objSTR.PadL(sCod, 1, " ")
                        sLinha &= objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(item.dVlrIpi, 2, True), 2, 0, " "), 4, "0")
                        sLinha &= " "
                        sLinha &= objSTR.PadR(item.sNroLote.ToString, 30, " ")
                        sLinha &= objSTR.PadL(item.sCodProduto.ToString, 16, " ")
                        sLinha &= objSTR.PadL(item.sCodBarra.ToString, 16, " ")

                        sLinha &= "|"
                        sLinha &= item.sDtFab.ToString()
                        sLinha &= ";"
                        sLinha &= item.sDtVal.ToString()
                        sLinha &= ";"
                        sLinha &= objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(item.dQtLot, 0, True), 2, 0, " "), 9, "0")
                        sLinha &= ";"
                        sLinha &= objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(item.dVlPmc, 2, True), 2, 0, " "), 9, "0")
                        sLinha &= ";"
                        sLinha &= Trim(objSTR.SetPoint(objAUX.FormatDec(item.dVlPro, 2, True), 2, 0, " "))
                        sLinha &= ";"
                        sLinha &= Trim(objSTR.SetPoint(objAUX.FormatDec(item.dVldscPro, 2, True), 2, 0, " "))
                        sLinha &= ";"
                        sLinha &= Trim(objSTR.SetPoint(objAUX.FormatDec(item.dVlDscTv, 2, True), 2, 0, " "))
                        sLinha &= ";"

                        If item.sTributado.ToString() = "F" Then
                            sLinha &= objSTR.PadR(objSTR.SetPoint(objAUX.FormatDec(item.dTributacao, 2, True), 2, 0, " "), 4, "0")
                            sLinha &= ";"
                        Else
                            sLinha &= objSTR.PadR("0", 4, "0")
                            sLinha &= ";"
                        End If

                        sLinha &= Trim(objSTR.SetPoint(objAUX.FormatDec(item.dVlrUnit, 4, True), 4, 0, " "))
                        sLinha &= ";"

                        sLinha &= Trim(objSTR.PadL(item.sCdOrigem.ToString, 1, " "))
                        sLinha &= ";"

                        If drEmpresa.Item("FLG_ARREDONDAMENTO").ToString = "S" Then
                            sLinha &= Trim(objSTR.SetPoint(objAUX.FormatDec(objAUX.Arred(vUnitC, 2), 2, True), 2, 0, " "))
                            sLinha &= ";"
                        Else
                            sLinha &= Trim(objSTR.SetPoint(objAUX.FormatDec(objAUX.Trunca(vUnitC, 2), 2, True), 2, 0, " "))
                            sLinha &= ";"
                        End If

                        sLinha &= item.sCdPis & ";"
                        sLinha &= objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(item.dPerPis, 2, True), 2, 0, " "), 5, "0")
                        sLinha &= ";"

                        sLinha &= item.sCdCofins
                        sLinha &= ";"
                        sLinha &= objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(item.dPerCofins, 2, True), 2, 0, " "), 5, "0")
                        sLinha &= ";"
                        sLinha &= "0000"
                        sLinha &= ";"
                        sLinha &= "0000"
                        sLinha &= ";"
                        sLinha &= objSTR.SetPoint(objAUX.FormatDec(item.dDespesas, 2, True), 2, 0, " ")
                        sLinha &= ";"
                        sLinha &= item.sNroPedido & ";"
                        sLinha &= item.iSeqFis & ";"
                        sLinha &= item.sCodAlt & ";"
                        sLinha &= item.sCEST & ";"
                        sLinha &= objAUX.FormatDec(item.dProdUf, 2, True).Replace(",", "").Replace(".", "") & ";"
                        sLinha &= objAUX.FormatDec(item.dIcmsUf, 4, True).Replace(",", "").Replace(".", "") & ";"
                        sLinha &= objAUX.FormatDec(item.dInterEst, 4, True).Replace(",", "").Replace(".", "") & ";"
                        sLinha &= objAUX.FormatDec(item.dInterPart, 4, True).Replace(",", "").Replace(".", "") & ";"
                        sLinha &= objAUX.FormatDec(item.dValorIcmsRem, 2, True).Replace(",", "").Replace(".", "") & ";"
                        sLinha &= objAUX.FormatDec(item.dValorIcmsUf, 2, True).Replace(",", "").Replace(".", "") & ";"

                        sLinha &= objAUX.FormatDec(item.dFCPUF, 4, True).Replace(",", "").Replace(".", "") & ";"
                        sLinha &= objAUX.FormatDec(item.dValorFCPUF, 2, True).Replace(",", "").Replace(".", "") & ";"
                        sLinha &= vbCrLf

                        ' dOutras returns to the caller as the expense total used for vOutro.
                        dOutras += item.dDespesas

                        ' vTotPis is cleared so the next run starts from zero.
                        vTotPis = 0

                        ' The sale reference is the COO, or else the sale number, padded to six
                        ' digits. Convert.ToInt32 throws on a non-numeric sale number, and the
                        ' exception leaves the method.
                        If item.dCoo > 0 Then
                            sCooProduto = objSTR.PadL(Convert.ToInt32(item.dCoo), 6, "0")
                        ElseIf Not String.IsNullOrEmpty(item.sNroVenda.ToString.Trim()) Then
                            sCooProduto = objSTR.PadL(Convert.ToInt32((item.sNroVenda)), 6, "0")
                        End If

                        ' Each reference is handled once. When characters 2 to 4 of the CFOP are
                        ' 929, as in 5929, the machine code is chosen: 1 when empty or zero,
                        ' padded to three digits. Otherwise the first such reference clears the
                        ' caller's bReferencia. A CFOP shorter than four characters makes
                        ' Substring throw.
                        If sCooProduto <> String.Empty AndAlso sReferencia.IndexOf(sCooProduto & ";") < 0 Then
                            sReferencia &= sCooProduto & ";"

                            If item.sCfop <> String.Empty AndAlso item.sCfop.ToString.Substring(1, 3) = "929" Then

                                If item.sCdMaq.ToString = String.Empty OrElse (item.sCdMaq.ToString <> String.Empty AndAlso Convert.ToInt32(item.sCdMaq) = 0) Then
                                    sSelReferencia = "1"
                                Else
                                    sSelReferencia = item.sCdMaq.ToString
                                End If

                                sb.AppendLine("15B20J=2D|" & objSTR.PadL(sSelReferencia, 3, "0") & "|" & objSTR.PadL(Convert.ToInt32(sCooProduto), 6, "0") & "|")
                            ElseIf bReferencia Then
                                bReferencia = False
                            End If
                        End If

                    End If

                End If
            Next

        Catch ex As Exception
            Throw New Exception("MontaProdutosNFeExt - " & vbCrLf & ex.Message)
        End Try

    End Sub

#End Region

End Class
