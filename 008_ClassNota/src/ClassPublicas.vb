' Shared helpers for preparing an NF-e: reading the note's extra settings from INI files and the
' store or terminal configuration, filling issuer and recipient data, totalling a note from its
' XML object, and choosing the recipient IE indicator, GTIN and cBenef code. DefaultCfgAdicionais
' is the main read path. It sets _sININTFL from the directory named in APOTHEKE.INI, reads both
' NOTAS.INI files, then calls VerificarCfgcBenef and VerificarCfgMensagensAdicionais to fill the
' cBenef list and the message list that GetcBenef and callers read later. Several methods read the
' shared drEmpresa row and online.ini, so that row must be loaded before they run. The _o fields
' keep one connection for the whole process.
Imports System.Xml
Imports System.IO
Imports ClassNota.PDVVUF
Imports ClassNota.Invoicy
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Publicas
Imports System.Runtime.InteropServices
Imports System.ServiceModel

Public Class ClassPublicas
    Public Shared _oAdo As Conexao.ADOSeven.GenericSql

    ''' <summary>
    ''' Shared command whose Connection Conectar checks and reopens; Conectar creates it the first
    ''' time it is needed.
    ''' </summary>
    Public Shared _oComando As Conexao.GenericCommand

    ''' <summary>
    ''' Path of the NOTAS.INI in the text-file directory; it stays Nothing until
    ''' DefaultCfgAdicionais sets it, so that call must come first.
    ''' </summary>
    Public Shared _sININTFL As String

    ''' <summary>
    ''' Both paths are built from CurDir() once, when the class is first initialized, so a later
    ''' change of working directory does not move them; online.ini, by contrast, is located from
    ''' CurDir() on every use.
    ''' </summary>
    Public Shared _sININTFG As String = Path.Combine(CurDir(), "NOTAS.INI")
    Public Shared _sINIAPO As String = Path.Combine(CurDir(), "APOTHEKE.INI")

    ''' <summary>
    ''' Passes five fields of strCfg, plus one cBenef entry per CST when writing, to the shared
    ''' Configuracao routine under section sSecao, with sGravarLer as the mode, so the same call
    ''' serves both loading and saving.
    ''' </summary>
    Public Shared Sub BuscarCfgAdicionais(ByVal wTela As IWin32Window, ByRef strCfg As NotaParceiros.strCfgAdicionais, ByVal sSecao As String, ByVal sTerminal As String, ByVal sTipoConexao As Auxiliares.Auxiliar.TipoConexao, ByVal sGravarLer As String)
        Dim dtCfg As DataTable = Nothing
        ' A Nothing or empty sTerminal gives store-level configuration; any terminal code gives
        ' terminal-level configuration for that terminal.
        Dim eConfig As Almevik.ProPublicas.ConfiguracaoEnum = If(String.IsNullOrEmpty(sTerminal), Almevik.ProPublicas.ConfiguracaoEnum.Loja, Almevik.ProPublicas.ConfiguracaoEnum.Terminal)

        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Transportadora", strCfg.sTransportadora, eConfig, sTerminal, Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Faturamento", strCfg.sFaturamento, eConfig, sTerminal, Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Dados Adicionais Padrao", strCfg.sDadosAdicionaisPadrao, eConfig, sTerminal, Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Dependente Nos Adicionais Padrao", strCfg.sDependenteNosDadosAdicionais, eConfig, sTerminal, Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Altera Data da Entrada Saida", strCfg.sDataEmiEntSai, eConfig, sTerminal, Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)

        ' cBenef entries are handled only when the mode contains an upper-case "W", such as "W" or
        ' "RW"; a pure "R" call skips this block.
        If sGravarLer.IndexOf("W") > -1 Then
            If dtCfg Is Nothing OrElse dtCfg.Rows.Count < 1 Then
                If strCfg.ocBenef IsNot Nothing AndAlso strCfg.ocBenef.Count > 0 Then
                    strCfg.ocBenef.ForEach(
                        Sub(oItem As NotaParceiros.clscBenef)
                            ' This sets the "null" marker on the objects of the caller's list only
                            ' for the write. It is turned back into Nothing right after each key is
                            ' stored, as VerificarCfgcBenef does on read.
                            If oItem.Codigo Is Nothing Then oItem.Codigo = "null"
                        End Sub)

                    ' Each entry is stored in the section name plus " cBenef", with the CST as the
                    ' key, e.g. section "X" and CST "20" give section "X cBenef", key "20".
                    For Each oItem As NotaParceiros.clscBenef In strCfg.ocBenef
                        Almevik.ProPublicas.Configuracao(wTela, sSecao & " cBenef", oItem.CST, oItem.Codigo, eConfig, sTerminal, Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
                        If oItem.Codigo = "null" Then oItem.Codigo = Nothing
                    Next
                End If
            End If
        End If

        dtCfg = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when the shared command's connection is already open; otherwise asks
    ''' VerDadosInicial to open a local connection for the current store code and returns its
    ''' result. Any failure is rethrown as a plain Exception whose message starts with "Conectar: ".
    ''' </summary>
    Public Shared Function Conectar(ByVal wTela As Form) As Boolean
        Dim bConectado As Boolean = False
        Dim oServer As Conexao.Util.Server = Nothing

        Try
            ' A missing command or a missing connection both count as not connected, so State is
            ' read only when both exist.
            If _oComando IsNot Nothing AndAlso _oComando.Connection IsNot Nothing Then
                bConectado = (_oComando.Connection.State = ConnectionState.Open)
            End If

            If Not bConectado Then
                ' The command is created only once; later reconnections reuse it and hand its
                ' existing Connection to VerDadosInicial.
                If _oComando Is Nothing Then _oComando = New Conexao.GenericCommand
                bConectado = Almevik.ProPublicas.VerDadosInicial(wTela, oServer, _oComando.Connection, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, Auxiliares.Auxiliar.TipoConexao.Local, False)
            End If
        Catch ex As Exception
            Throw New Exception("Conectar: " & ex.Message)
        End Try

        Return bConectado
    End Function

    ''' <summary>
    ''' Carrega os dados adicionais padrões da nota, baseado na informação do arquivo NOTAS.INI
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub DefaultCfgAdicionais(ByRef strCfg As NotaParceiros.strCfgAdicionais)
        Dim sDiretorio As String = ""

        ' Every field is blanked first, so the empty-string tests below see only what the INI
        ' reads put into them.
        strCfg.sDadosAdicionaisPadrao = ""
        strCfg.sDataEmiEntSai = ""
        strCfg.sDependenteNosDadosAdicionais = ""
        strCfg.sFaturamento = ""
        strCfg.sIPICFOP = ""
        strCfg.sNFeComValorLiquido = ""
        strCfg.sTransportadora = ""
        strCfg.sUFsContribIsentos = ""
        strCfg.sEANInvalidosPrefixo = ""
        strCfg.sTpEmp = ""

        ' APOTHEKE.INI gives the directory that holds the second NOTAS.INI, and also the "IPI x
        ' CFOP" value.
        Auxiliares.Publicas.objINI.VarInis("Arquivo Texto", "Diretorio", sDiretorio, _sINIAPO)

        Auxiliares.Publicas.objINI.VarInis("Geral", "IPI x CFOP", strCfg.sIPICFOP, _sINIAPO)

        If sDiretorio = String.Empty Then
            sDiretorio = "C:\TEMPNTF\"
        End If

        ' _sININTFL is set here and nowhere else in the class.
        _sININTFL = Path.Combine(sDiretorio, "NOTAS.INI")

        ' These four keys come from the directory's NOTAS.INI; the keys below come from the
        ' NOTAS.INI in the working directory.
        Auxiliares.Publicas.objINI.VarInis("Gerais", "Transportador", strCfg.sTransportadora, _sININTFL)
        Auxiliares.Publicas.objINI.VarInis("Gerais", "Altera Data da Entrada Saida", strCfg.sDataEmiEntSai, _sININTFL)
        Auxiliares.Publicas.objINI.VarInis("Gerais", "Fatura", strCfg.sFaturamento, _sININTFL)
        Auxiliares.Publicas.objINI.VarInis("Gerais", "Dados do Dependente", strCfg.sDependenteNosDadosAdicionais, _sININTFL)


        Auxiliares.Publicas.objINI.VarInis("Dados Adicionais", "Padrao", strCfg.sDadosAdicionaisPadrao, _sININTFG)
        Auxiliares.Publicas.objINI.VarInis("Gerais", "NFe Com Valor Liquido", strCfg.sNFeComValorLiquido, _sININTFG)
        Auxiliares.Publicas.objINI.VarInis("Gerais", "UFs Nao Aceitam Contribuinte Isento", strCfg.sUFsContribIsentos, _sININTFG)

        Auxiliares.Publicas.objINI.VarInis("Produtos EAN Invalidos", "Prefixo", strCfg.sEANInvalidosPrefixo, _sININTFG)


        ' Both calls read drEmpresa and _sININTFG; VerificarCfgMensagensAdicionais also overwrites
        ' the sTpEmp blanked above.
        VerificarCfgcBenef(strCfg)
        VerificarCfgMensagensAdicionais(strCfg)

        ' Flags missing from the INI files fall back to "N".
        If strCfg.sTransportadora = String.Empty Then
            strCfg.sTransportadora = "N"
        End If

        If strCfg.sFaturamento = String.Empty Then
            strCfg.sFaturamento = "N;0"
        End If

        If strCfg.sDadosAdicionaisPadrao = String.Empty Then
            strCfg.sDadosAdicionaisPadrao = "N"
        End If

        If strCfg.sDependenteNosDadosAdicionais = String.Empty Then
            strCfg.sDependenteNosDadosAdicionais = "N"
        End If

        If strCfg.sDataEmiEntSai = String.Empty Then
            strCfg.sDataEmiEntSai = "N"
        End If

        If strCfg.sNFeComValorLiquido = String.Empty Then
            strCfg.sNFeComValorLiquido = "N"
        End If

        If strCfg.sUFsContribIsentos = String.Empty Then
            ' Default list of UFs, ';'-separated and ending in ';', that IndIEDest checks with
            ' InList.
            strCfg.sUFsContribIsentos = "AM;BA;CE;GO;MG;MS;MT;PA;PB;PE;RN;SE;SP;"
        End If

        ' Keeps only the second ';'-separated field and turns it into a flag: "N;0" gives "0" and
        ' then "N", "S;1" gives "1" and then "S"; anything other than "1" becomes "N".
        strCfg.sFaturamento = objSTR.RetString(strCfg.sFaturamento, ";", 2)

        strCfg.sFaturamento = If(strCfg.sFaturamento = "1", "S", "N")
    End Sub

    ''' <summary>
    ''' Computes the liquid value, freight, other costs and discount of strNota from the NF-e object
    ''' and transporter. dVlrSubst and dVlIpi are not reset here, so the caller must have set them
    ''' before the final sum uses them.
    ''' </summary>
    Public Shared Sub TotaisNFeByXML(ByVal oXML As NFeSefaz.TNFe, ByVal strTrans As Nota.Transportador, ByRef strNota As Nota.Db_Nota)

        Dim sCFOP As String = ""


        strNota.dVlLiq = 0
        strNota.dVlFret = 0
        strNota.dTrFrete = strNota.dVlFret
        strNota.dVlOutros = 0
        strNota.dVlDsc = 0

        ' Returns with the four values at zero when there is no XML or no infNFe.
        If oXML Is Nothing OrElse oXML.infNFe Is Nothing Then Exit Sub

        ' The text of infCpl before the first "|" is taken as a starting discount, e.g. "12,50 |
        ' OBS" gives "12,50", which TryParse reads under the current culture.
        If oXML.infNFe.infAdic IsNot Nothing AndAlso oXML.infNFe.infAdic.infCpl <> String.Empty Then
            sCFOP = oXML.infNFe.infAdic.infCpl

            If sCFOP.IndexOf("|") >= 0 Then
                sCFOP = objSTR.RetString(sCFOP, "|", 1).Trim
            Else
                ' With no "|" the text is cleared; a failed TryParse writes 0, so missing or
                ' non-numeric text leaves the discount at zero.
                sCFOP = ""
            End If
        End If

        Decimal.TryParse(sCFOP, strNota.dVlDsc)

        ' Freight is taken only when positive; zero or negative leaves both freight fields at 0.
        If strTrans.dFreteValor > 0 Then
            strNota.dVlFret = strTrans.dFreteValor
            strNota.dTrFrete = strNota.dVlFret
        End If

        ' With no items the method ends before the final sum, so dVlLiq stays 0 even when freight
        ' was set.
        If oXML.infNFe.det Is Nothing OrElse oXML.infNFe.det.Count <= 0 Then
            Exit Sub
        End If

        For Each oItem As NFeSefaz.TNFeInfNFeDet In oXML.infNFe.det

            ' XML values use '.' as the decimal point; it is swapped for ',' and multiplied by 1
            ' to force a numeric conversion under the current culture, e.g. "10.50" becomes
            ' "10,50", read as 10.5 where ',' is the decimal separator.
            If oItem.prod.vOutro <> String.Empty Then
                strNota.dVlOutros += (oItem.prod.vOutro.Replace(".", ",") * 1)
            End If

            If oItem.prod.vDesc <> String.Empty Then
                strNota.dVlDsc += (oItem.prod.vDesc.Replace(".", ",") * 1)
            End If

            ' finNFe is converted to its XML value; the product value is left out of the sum when
            ' it is 2 or 3 (complementary or adjustment NF-e in the SEFAZ layout).
            sCFOP = clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TFinNFe)(oXML.infNFe.ide.finNFe)

            If CInt(sCFOP) <> 2 Then
                If CInt(sCFOP) <> 3 Then
                    strNota.dVlLiq += (oItem.prod.vProd.Replace(".", ",") * 1)
                End If
            End If

            If oItem.prod.CFOP.Substring(1, 3) <> "929" Then

            End If

        Next

        ' Example: products 100, freight 10, substitution 5, IPI 2, others 3 and discount 20 give
        ' 100 + 10 + 5 + 2 + 3 − 20 = 100.
        strNota.dVlLiq = (strNota.dVlLiq + strNota.dVlFret) + strNota.dVlrSubst + strNota.dVlIpi + strNota.dVlOutros

        strNota.dVlLiq -= strNota.dVlDsc
    End Sub

    ''' <summary>
    ''' Picks the recipient's indIEDest from the length of its CNPJ/CPF, its state registration text
    ''' and its UF, returning the enum member whose XML value is "1", "2" or "9".
    ''' </summary>
    Public Shared Function IndIEDest(ByVal strCliente As Nota.NotaCliente, ByVal sUFsContribIsentos As String) As EnvioDestIndIEDest

        IndIEDest = EnvioDestIndIEDest.Item1


        ' A recipient without a CNPJ/CPF, or with a CPF, is reported as a non-taxpayer (9), so no
        ' IE should be sent for it.
        If String.IsNullOrEmpty(strCliente.sNroCnpj) OrElse strCliente.sNroCnpj.ToString.Trim.Length <= 11 Then

            Return clsEnum.ToEnumFromXmlAttrName(Of EnvioDestIndIEDest)("9") 'NOTA: Cliente não contribuinte não pode ter o campo IE informado

        ElseIf String.IsNullOrEmpty(strCliente.sDscEstadual) OrElse strCliente.sDscEstadual.ToString.ToLower = "isento" Then

            ' An exempt or blank IE ("isento" in any letter case) gives 9 when the UF is in the
            ' list and 2 otherwise; with the default list, "SP" gives 9 and "RJ" gives 2.
            If objSTR.InList(strCliente.sUF, sUFsContribIsentos, ";") Then
                Return clsEnum.ToEnumFromXmlAttrName(Of EnvioDestIndIEDest)("9")
            Else
                Return clsEnum.ToEnumFromXmlAttrName(Of EnvioDestIndIEDest)("2")
            End If

        Else
            ' Any other IE text means a taxpayer with IE, so 1.
            Return clsEnum.ToEnumFromXmlAttrName(Of EnvioDestIndIEDest)("1")
        End If

    End Function

    ''' <summary>
    ''' Replaces null customer fields with empty strings, refills the store from the shared
    ''' drEmpresa row, and then lets the "NFe Emitente DSV" section of online.ini override store
    ''' fields one key at a time.
    ''' </summary>
    Public Shared Sub MontaDestEmit(ByRef strCliente As Nota.NotaCliente, ByRef strLoja As Nota.NotaCliente)
        Try
            strCliente.sBairro = If(strCliente.sBairro Is Nothing, String.Empty, strCliente.sBairro)
            strCliente.sComplemento = If(strCliente.sComplemento Is Nothing, String.Empty, strCliente.sComplemento)
            strCliente.sDependente = If(strCliente.sDependente Is Nothing, String.Empty, strCliente.sDependente)
            strCliente.sDscEndereco = If(strCliente.sDscEndereco Is Nothing, String.Empty, strCliente.sDscEndereco)
            strCliente.sDscEstadual = If(strCliente.sDscEstadual Is Nothing, String.Empty, strCliente.sDscEstadual)
            strCliente.sDscRazao = If(strCliente.sDscRazao Is Nothing, String.Empty, strCliente.sDscRazao)
            strCliente.sEmail = If(strCliente.sEmail Is Nothing, String.Empty, strCliente.sEmail)
            strCliente.sMunicipio = If(strCliente.sMunicipio Is Nothing, String.Empty, strCliente.sMunicipio)
            strCliente.sNroCep = If(strCliente.sNroCep Is Nothing, String.Empty, strCliente.sNroCep)
            strCliente.sNroCnpj = If(strCliente.sNroCnpj Is Nothing, String.Empty, strCliente.sNroCnpj)
            strCliente.sNroDDD = If(strCliente.sNroDDD Is Nothing, String.Empty, strCliente.sNroDDD)
            ' A missing house number becomes "S/N" instead of an empty string.
            strCliente.sNroImovel = If(strCliente.sNroImovel Is Nothing, "S/N", strCliente.sNroImovel)
            strCliente.sNroTel = If(strCliente.sNroTel Is Nothing, String.Empty, strCliente.sNroTel)
            strCliente.sUF = If(strCliente.sUF Is Nothing, String.Empty, strCliente.sUF)
            strCliente.sFlagCliente = If(strCliente.sFlagCliente Is Nothing, String.Empty, strCliente.sFlagCliente)
            strCliente.sCodCliente = If(strCliente.sCodCliente Is Nothing, String.Empty, strCliente.sCodCliente)
            strCliente.sNroCelular = If(strCliente.sNroCelular Is Nothing, String.Empty, strCliente.sNroCelular)

            ' Store values always come from drEmpresa, replacing whatever strLoja held; DBNull
            ' columns become empty strings.
            strLoja.sBairro = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DSC_BAIRRO"), String.Empty)
            strLoja.sCodCliente = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("COD_LOJA"), String.Empty)
            strLoja.sComplemento = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DSC_COMPLEMENTO"), String.Empty)
            strLoja.sDscEndereco = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DSC_ENDERECO"), String.Empty)
            strLoja.sDscEstadual = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DSC_INSCRICAO_ESTADUAL"), String.Empty)
            strLoja.sDscRazao = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DSC_RAZAO_SOCIAL"), String.Empty)
            strLoja.sEmail = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DSC_EMAIL"), String.Empty)
            strLoja.sMunicipio = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DSC_MUNICIPIO"), String.Empty)
            strLoja.sNroCep = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("NRO_CEP"), String.Empty)
            strLoja.sNroCnpj = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("NRO_CNPJ"), String.Empty)
            strLoja.sNroDDD = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("NRO_DDD"), String.Empty)
            strLoja.sNroImovel = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("NRO_IMOVEL"), String.Empty)
            strLoja.sNroTel = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("NRO_TELEFONE"), String.Empty)
            strLoja.sUF = objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("UF"), String.Empty)
            ' These three fields have no drEmpresa column, so they are only null-normalized.
            strLoja.sDependente = If(strLoja.sDependente Is Nothing, String.Empty, strLoja.sDependente)
            strLoja.sFlagCliente = If(strLoja.sFlagCliente Is Nothing, String.Empty, strLoja.sFlagCliente)
            strLoja.sNroCelular = If(strLoja.sNroCelular Is Nothing, String.Empty, strLoja.sNroCelular)

            Dim sLinhasCfg As String = ""
            Dim sDscTag As String = ""
            Dim sDscValor As String = ""

            ' Read with a Nothing key, the loop treats the result as the section's key names
            ' separated by vbNullChar; the block is skipped if the read reports failure or returns
            ' nothing.
            If Auxiliares.Publicas.objINI.VarInis("NFe Emitente DSV", Nothing, sLinhasCfg, Path.Combine(CurDir(), "online.ini")) AndAlso Not String.IsNullOrEmpty(sLinhasCfg) Then

                ' Runs once per null character; each pass takes the i-th field as a key and reads
                ' its value from the same section.
                For i As Integer = 1 To objSTR.Occurs(sLinhasCfg, vbNullChar) Step 1
                    sDscTag = objSTR.RetString(sLinhasCfg, vbNullChar, i)
                    sDscValor = ""

                    Auxiliares.Publicas.objINI.VarInis("NFe Emitente DSV", sDscTag, sDscValor, Path.Combine(CurDir(), "online.ini"))

                    ' Keys are matched trimmed and in upper case, so "NroCnpj" matches NROCNPJ;
                    ' unknown keys are ignored, and CRT is set only from here.
                    Select Case sDscTag.Trim.ToUpper
                        Case "DSCRAZAO" : strLoja.sDscRazao = sDscValor
                        Case "NROCNPJ" : strLoja.sNroCnpj = sDscValor
                        Case "DSCENDERECO" : strLoja.sDscEndereco = sDscValor
                        Case "NROIMOVEL" : strLoja.sNroImovel = sDscValor
                        Case "BAIRRO" : strLoja.sBairro = sDscValor
                        Case "NROCEP" : strLoja.sNroCep = sDscValor
                        Case "MUNICIPIO" : strLoja.sMunicipio = sDscValor
                        Case "NRODDD" : strLoja.sNroDDD = sDscValor
                        Case "NROTEL" : strLoja.sNroTel = sDscValor
                        Case "UF" : strLoja.sUF = sDscValor
                        Case "DSCESTADUAL" : strLoja.sDscEstadual = sDscValor
                        Case "CRT" : strLoja.CRT = sDscValor
                    End Select
                Next
            End If

        Catch ex As Exception
            ' Errors are rethrown with the method name and a line break before the original
            ' message.
            Throw New Exception("MontaDestEmit - " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks that UF, municipality and CEP are filled, then looks up the IBGE codes of the
    ''' municipality and the UF through oConexao. Returns True only when both codes are found; in
    ''' every other case it shows a message box and returns False, so it needs a UI thread.
    ''' </summary>
    Public Shared Function PreencheDadosIBGEExt(ByVal sLoja As String, ByRef strIbge As Nota.NotaCliente, ByVal bCliente As Boolean, _
                                                ByVal oConexao As Object) As Boolean
        Dim sTexto As New String(CType(String.Empty, Char()))
        Dim sLabBase As New String(CType(String.Empty, Char()))
        Dim sMuni As New String(CType(String.Empty, Char()))

        Try
            PreencheDadosIBGEExt = False

            sTexto = If(bCliente, "Cliente", "Loja")

            ' Both codes are cleared first, so a failed call leaves them empty or only partly
            ' filled.
            strIbge.cUF = ""
            strIbge.cMunFg = ""

            strIbge.sUF = If(strIbge.sUF Is Nothing, String.Empty, strIbge.sUF)
            strIbge.sMunicipio = If(strIbge.sMunicipio Is Nothing, String.Empty, strIbge.sMunicipio)

            ' Checks run in order UF, municipality, CEP, and only the first missing one is
            ' reported; VB Trim turns a Nothing CEP into an empty string, so a null CEP counts as
            ' missing.
            If String.IsNullOrEmpty(CType(strIbge.sUF, String)) Then
                sTexto = "Não Existe UF Cadastrada para " & sTexto & " !"
            ElseIf String.IsNullOrEmpty(CType(strIbge.sMunicipio, String)) Then
                sTexto = "Não Existe Município Cadastrada para " & sTexto
            ElseIf Trim(CType(strIbge.sNroCep, String)) = String.Empty Then
                sTexto = "Não Existe CEP Cadastrado para " & sTexto & " !"
            Else
                ' Both lookups run; when both fail, the municipality message is shown.
                strIbge.cMunFg = Nota.BuscaCodMunic(strIbge.sUF.trim, strIbge.sMunicipio.trim, oConexao)
                strIbge.cUF = Nota.BuscaCodUf(Trim(strIbge.sUF), oConexao)

                If String.IsNullOrEmpty(strIbge.cMunFg) Then
                    sTexto = "Não Existe Código IBGE Cadastrado para o Município-" & sTexto
                ElseIf String.IsNullOrEmpty(strIbge.cUF) Then
                    sTexto = "Não Existe Código IBGE Cadastrado para o UF-" & sTexto
                Else
                    PreencheDadosIBGEExt = True
                End If

            End If

            If PreencheDadosIBGEExt = False Then
                If sTexto <> String.Empty Then
                    MessageBox.Show(sTexto, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            ' Any exception also gives False, with the exception text in an error box.
            PreencheDadosIBGEExt = False
            MessageBox.Show(ex.Message, "Erro PreencheDadosIBGEExt", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Returns False when sCodProduto starts with any entry of the ';'-separated prefix list, and
    ''' True when none match or the list is empty; empty entries such as the one in "789;;20" are
    ''' skipped.
    ''' </summary>
    Public Shared Function ValidarPrefixoSufixo(sCodProduto As String, sEANInvalidosPrefixo As String) As Boolean
        Dim sPref As String

        ValidarPrefixoSufixo = True

        If Not String.IsNullOrEmpty(sEANInvalidosPrefixo) Then
            For Each sItem As String In sEANInvalidosPrefixo.Split(";"c)
                If Not String.IsNullOrEmpty(sItem) Then
                    sItem = sItem.Trim
                    ' Padding to 50 keeps Substring in range for short codes: code "789" with
                    ' prefix "7891" gives "789 ", trimmed to "789", which does not match.
                    sPref = sCodProduto.PadRight(50).Substring(0, sItem.Length).Trim

                    If sItem = sPref Then 'Validações se iniciar ESPECIAL
                        Return False
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the product code unchanged when it is a valid EAN and has no blocked prefix;
    ''' otherwise "SEM GTIN" when a semgtin.txt file exists in the working directory, else an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetGTIN(sCodProduto As String, strCfgAdic As NotaParceiros.strCfgAdicionais) As String
        GetGTIN = sCodProduto

        If Not Auxiliares.Auxiliar.ValidaEAN(sCodProduto) OrElse Not ValidarPrefixoSufixo(sCodProduto, strCfgAdic.sEANInvalidosPrefixo) Then
            GetGTIN = If(File.Exists("semgtin.txt"), "SEM GTIN", "")
        End If
    End Function

    ''' <summary>
    ''' Rebuilds oMsgAdicionais in a fixed order: the Simples Nacional message first (if any), then
    ''' each "MSG CFOP" entry, then each "MSG CFOP CST" entry, each marked with sIncluido "N". Also
    ''' sets sTpEmp, which selects the Simples message.
    ''' </summary>
    Public Shared Sub VerificarCfgMensagensAdicionais(ByRef strCfg As NotaParceiros.strCfgAdicionais)
        Dim sRegime As String = "", sValue As String = "", sDefault As String = ""

        sRegime = Auxiliares.Publicas.drEmpresa("COD_REGIME").ToString

        Auxiliares.Publicas.objINI.VarInis("NFe Emitente DSV", "CRT", sValue, Path.Combine(CurDir(), "online.ini"))
        ' A CRT in online.ini overrides the regime in drEmpresa.
        If sValue <> String.Empty Then sRegime = sValue

        strCfg.sTpEmp = "N|0;0;0;"
        ' Read in "RW" mode with "N|0;0;0;" as the starting value; only the part after "|" is kept
        ' and given a trailing ';', e.g. "S|3;1;1" becomes "3;1;1;".
        Auxiliares.Publicas.objINI.VarInis("Gerais", "Tipo da Empresa", strCfg.sTpEmp, _sININTFG, "RW")
        strCfg.sTpEmp = objSTR.RetString(strCfg.sTpEmp, "|", 2)
        If strCfg.sTpEmp <> String.Empty Then
            If strCfg.sTpEmp.Substring(strCfg.sTpEmp.Length - 1, 1) <> ";" Then
                strCfg.sTpEmp += ";"
            End If
        End If

        strCfg.oMsgAdicionais = New List(Of NotaParceiros.strMsgsAdicionais)()

        ' Regime "3" gets no Simples message; any other regime gets one chosen by sTpEmp, and the
        ' INI entry keyed by sTpEmp, read in "RW" mode, replaces that default text.
        If sRegime <> "3" Then

            sDefault = "DOCUMENTO EMITIDO POR ME OU EPP OPTANTE PELO SIMPLES NACIONAL; "
            If strCfg.sTpEmp = "3;1;1;" OrElse _
                strCfg.sTpEmp = "3;2;1;" Then
                ' %1 and %2 are left in the text for the caller to fill with the credit value and
                ' rate.
                sDefault &= "NAO GERA DIREITO A CREDITO FISCAL DE IPI.PERMITE O APROVEITAMENTO DO CREDITO DE ICMS NO VALOR DE R$ %1; CORRESPONDENTE A ALIQUOTA DE %2%, NOS TERMOS DO ART. 23 DA LC 123/2006"
            ElseIf strCfg.sTpEmp = "3;1;2;" OrElse _
                    strCfg.sTpEmp = "3;2;2;" OrElse _
                    strCfg.sTpEmp = "3;3;1;" Then
                sDefault &= "NAO GERA DIREITO A CREDITO FISCAL DE IPI."
            Else
                sDefault &= "ESTABELECIMENTO IMPEDIDO DE RECOLHER O ICMS/ISS PELO SIMPLES NACIONAL, NOS TERMOS Do § 1º Do ART. 20 DA LC 123/2006 NAO GERA DIREITO A CREDITO FISCAL DE IPI."
            End If
            Auxiliares.Publicas.objINI.VarInis("NFe MSG Simples Nacional", strCfg.sTpEmp, sDefault, _sININTFG, "RW")

            strCfg.oMsgAdicionais.Add(New NotaParceiros.strMsgsAdicionais() With
                                      {.sCodigo = strCfg.sTpEmp, .sIncluido = "N", .sMensagem = sDefault})
        End If

        sDefault = ""
        ' Each key of the section is used as the message code; keys with an empty value are
        ' skipped.
        Auxiliares.Publicas.objINI.VarInis("MSG CFOP", Nothing, sDefault, _sININTFG)

        For Each sItem As String In sDefault.Split(CChar(vbNullChar))
            If sItem <> String.Empty Then
                sValue = ""
                Auxiliares.Publicas.objINI.VarInis("MSG CFOP", sItem, sValue, _sININTFG)
                If sValue <> String.Empty Then
                    strCfg.oMsgAdicionais.Add(New NotaParceiros.strMsgsAdicionais() With
                                              {.sCodigo = sItem, .sIncluido = "N", .sMensagem = sValue})
                End If
            End If
        Next

        sDefault = ""
        Auxiliares.Publicas.objINI.VarInis("MSG CFOP CST", Nothing, sDefault, _sININTFG)

        For Each sItem As String In sDefault.Split(CChar(vbNullChar))
            If sItem <> String.Empty Then
                sValue = ""
                Auxiliares.Publicas.objINI.VarInis("MSG CFOP CST", sItem, sValue, _sININTFG)
                If sValue <> String.Empty Then
                    strCfg.oMsgAdicionais.Add(New NotaParceiros.strMsgsAdicionais() With
                                              {.sCodigo = sItem, .sIncluido = "N", .sMensagem = sValue})
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills ocBenef only when the regime is "3" and the UF is DF, PR, RJ or RS; in every other
    ''' case ocBenef is left as it was. On the first run it builds a CST-to-cBenef table from UF
    ''' rules and writes it to "cBenef x CST"; once that section exists, it is read back instead.
    ''' </summary>
    Public Shared Sub VerificarCfgcBenef(ByRef strCfg As NotaParceiros.strCfgAdicionais)
        Dim sIni As String = "", sRegime As String = "", sUFEmp As String = "", sValue As String = ""
        Dim sDefaultcBenef As String = ""

        sRegime = Auxiliares.Publicas.drEmpresa("COD_REGIME").ToString
        sUFEmp = Auxiliares.Publicas.drEmpresa("UF").ToString

        Auxiliares.Publicas.objINI.VarInis("NFe Emitente DSV", "CRT", sValue, Path.Combine(CurDir(), "online.ini"))
        ' CRT and UF from online.ini override the drEmpresa values, as in MontaDestEmit.
        If sValue <> String.Empty Then sRegime = sValue

        sValue = ""
        Auxiliares.Publicas.objINI.VarInis("NFe Emitente DSV", "UF", sValue, Path.Combine(CurDir(), "online.ini"))
        If sValue <> String.Empty Then sUFEmp = sValue

        sValue = ""
        '2º passo - Caso for Lucro Presumido ou Lucro Real, carrego as informações do INI e envio no XML
        If sRegime = "3" AndAlso objSTR.InList(sUFEmp, "DF;PR;RJ;RS;", ";") Then
            ' Defaults are built only when the section read fails and returns nothing; an existing
            ' section, even one with edited values, goes to the read branch.
            If Auxiliares.Publicas.objINI.VarInis("cBenef x CST", Nothing, sIni, _sININTFG) = False AndAlso String.IsNullOrEmpty(sIni) Then

                'Busco os CBEFS
                sValue = ""
                Auxiliares.Publicas.objINI.VarInis("Gerais", "cBenef Finalidade", sValue, _sININTFG)
                ' The three INI pieces are trimmed and joined in order with no separator to form
                ' the default code.
                If sValue <> String.Empty Then sDefaultcBenef &= sValue.Trim

                sValue = ""
                Auxiliares.Publicas.objINI.VarInis("Gerais", "cBenef Beneficio", sValue, _sININTFG)
                If sValue <> String.Empty Then sDefaultcBenef &= sValue.Trim

                sValue = ""
                Auxiliares.Publicas.objINI.VarInis("Gerais", "cBenef Sequencia", sValue, _sININTFG)
                If sValue <> String.Empty Then sDefaultcBenef &= sValue.Trim

                ' When none of the pieces is set, a fixed code per UF is used; PR takes the last
                ' branch.
                If sDefaultcBenef.Trim = String.Empty Then
                    If sUFEmp = "RS" Then
                        sDefaultcBenef = "052999"
                    ElseIf sUFEmp = "DF" Then
                        sDefaultcBenef = "890000"
                    ElseIf sUFEmp = "RJ" Then
                        sDefaultcBenef = "800000"
                    Else
                        sDefaultcBenef = "800000"
                    End If
                End If

                ' Eleven CST entries are created with Codigo Nothing; the UF rules below fill only
                ' some of them, and the rest stay Nothing.
                strCfg.ocBenef = New List(Of NotaParceiros.clscBenef)
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "00"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "10"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "20"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "30"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "40"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "41"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "50"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "51"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "60"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "70"})
                strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = "90"})

                ' DF: the default code for CST 20, 30, 40, 41, 50 and 70.
                If sUFEmp = "DF" Then
                    strCfg.ocBenef.ForEach(
                        Sub(oItem As NotaParceiros.clscBenef)
                            If oItem.CST = "20" OrElse oItem.CST = "30" OrElse oItem.CST = "40" OrElse oItem.CST = "41" OrElse oItem.CST = "50" OrElse oItem.CST = "70" Then
                                oItem.Codigo = sDefaultcBenef
                            End If
                        End Sub)

                ElseIf sUFEmp = "PR" Then

                    ' PR: the default code for CST 20, 30, 40, 41, 50, 51 and 70, and "SEM CBENEF"
                    ' for 90.
                    strCfg.ocBenef.ForEach(
                        Sub(oItem As NotaParceiros.clscBenef)
                            Select Case oItem.CST
                                Case "20", "30", "40", "41", "50", "51", "70" : oItem.Codigo = sDefaultcBenef
                            End Select
                        End Sub)

                    strCfg.ocBenef.ForEach(
                        Sub(oItem As NotaParceiros.clscBenef)
                            If oItem.CST = "90" Then oItem.Codigo = "SEM CBENEF"
                        End Sub)

                ElseIf sUFEmp = "RJ" Then
                    ' RJ: the default code for CST 20, 40, 51 and 70.
                    strCfg.ocBenef.ForEach(
                        Sub(oItem As NotaParceiros.clscBenef)
                            If oItem.CST = "20" OrElse oItem.CST = "40" OrElse oItem.CST = "51" OrElse oItem.CST = "70" Then
                                oItem.Codigo = sDefaultcBenef
                            End If
                        End Sub)
                ElseIf sUFEmp = "RS" Then
                    ' RS: "SEM CBENEF" for CST 10, 30, 40, 41, 50, 51, 60 and 90, and the default
                    ' code for 20 and 70.
                    strCfg.ocBenef.ForEach(
                        Sub(oItem As NotaParceiros.clscBenef)
                            Select Case oItem.CST
                                Case "10", "30", "40", "41", "50", "51", "60", "90" : oItem.Codigo = "SEM CBENEF"
                            End Select
                        End Sub)

                    strCfg.ocBenef.ForEach(
                        Sub(oItem As NotaParceiros.clscBenef)
                            If oItem.CST = "20" OrElse oItem.CST = "70" Then
                                oItem.Codigo = sDefaultcBenef
                            End If
                        End Sub)
                End If

                For Each oItem As NotaParceiros.clscBenef In strCfg.ocBenef
                    ' A Nothing code is written as "null", which the read branch below turns back
                    ' into Nothing.
                    Auxiliares.Publicas.objINI.VarInis("cBenef x CST", oItem.CST, If(oItem.Codigo, "null"), _sININTFG, "W")
                Next
            Else
                strCfg.ocBenef = New List(Of NotaParceiros.clscBenef)
                ' Each CST key in the section is read into sDefaultcBenef, which here only serves
                ' as the read buffer.
                For Each sCST As String In sIni.Split(CChar(vbNullChar))
                    If sCST <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarInis("cBenef x CST", sCST, sDefaultcBenef, _sININTFG, "R")
                        strCfg.ocBenef.Add(New NotaParceiros.clscBenef() With {.CST = sCST, .Codigo = If(sDefaultcBenef = "null", Nothing, sDefaultcBenef)})
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the Codigo of the first entry whose CST matches after both are left-padded with
    ''' zeros to four characters, so "20", "020" and "0020" match; returns Nothing when the list is
    ''' empty or absent or no entry matches.
    ''' </summary>
    Public Shared Function GetcBenef(sCST As String, strCfgAdic As NotaParceiros.strCfgAdicionais) As String
        GetcBenef = Nothing

        If strCfgAdic.ocBenef IsNot Nothing AndAlso strCfgAdic.ocBenef.Count > 0 Then
            Dim oBenef As NotaParceiros.clscBenef = strCfgAdic.ocBenef.FirstOrDefault(Function(oItem) oItem.CST.PadLeft(4, "0"c) = sCST.PadLeft(4, "0"c))
            If oBenef IsNot Nothing Then GetcBenef = oBenef.Codigo
        End If
    End Function

    ''' <summary>
    ''' Groups the values for one request: key, issuer CNPJ, terminal and sale, seller, series,
    ''' model, number range, justification, environment, XML path, connection type and an untyped
    ''' payload in oEnvio.
    ''' </summary>
    Public Structure strEnvio
        Public sCodInt As String
        Public sDscInt As String
        Public sChave As String
        Public sCNPJEmissor As String
        Public sCodTerminal As String
        Public sNroVda As String
        Public sCodVendedorSistema As String
        Public sCPFVendedorSistema As String
        Public sSerie As String
        Public sModelo As String
        Public sNumeroInicial As String
        Public sNumeroFinal As String
        Public sJustificativa As String
        Public sTpAmb As String
        Public sPathXML As String
        Public oEnvio As Object
        Public tpConexao As Auxiliares.Auxiliar.TipoConexao
    End Structure

    ''' <summary>
    ''' Holds the result of a request: status and message, the service's and SEFAZ's codes and
    ''' descriptions, protocol and key, the echoed request data, XML texts, file paths and links,
    ''' digest value, receipt time and the DANFE PDF bytes.
    ''' </summary>
    Public Structure strResposta
        Public Status As String
        Public Msg As String
        Public CodigoInvoicy As String
        Public DescricaoInvoicy As String
        Public SitCodigoSefaz As String
        Public SitDescricaoSefaz As String
        Public sCodTerminal As String
        Public sNroVda As String
        Public sCodVendedorSistema As String
        Public sCPFVendedorSistema As String
        Public sProtocolo As String
        Public sChave As String
        Public sModelo As String
        Public sSerie As String
        Public sNumeroInicial As String
        Public sNumeroFinal As String
        Public sJustificativa As String
        Public sXMLInvoicy As String
        Public sXMLNFe As String
        Public sFileXML As String
        Public sFilePDF As String
        Public sLinkPDF As String
        Public sLinkXML As String
        Public sdigVal As String
        Public dhRecbto As String
        Public byDanfePDF() As Byte
    End Structure
End Class
