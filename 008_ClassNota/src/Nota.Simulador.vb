' Emits an NF-e by turning an NF-e XML object into a line-based text file, running an external
' emitter program on that file, and recording the note from the program's reply.
' GravaNFeFromXMLWithSimulador first connects through VerDadosInicial. It then maps issuer,
' recipient, items, freight, transport, references and numbering into sTexto, using helpers such
' as MontaDestEmit, MontaProdutosAvulsas, MontaTransportadora and DadosNfe. It writes sTexto to a
' file under sPath, runs the command and polls for a matching .OK reply file. The reply is parsed,
' stored with InsertNota or UpdateNota, logged with Registra_Ocor, and the temporary files are
' deleted. Shared class state (_oTela, _enumTipoConexao, _oMsg, sCodLoja) is set here and read by
' those helpers.
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.clsEnum
Imports Auxiliares.Publicas
Imports Conexao.Util
Imports ClassNota.NFeSefaz
Imports System.IO
Imports System.Threading
Partial Public Class Nota

    ''' <summary>
    ''' Returns True only after the emitter's reply is read and the note is stored; returning False
    ''' or throwing means nothing was recorded. The progress alert in _oMsg is closed in Finally on
    ''' every exit path, including the early Exit Function calls.
    ''' </summary>
    Public Shared Function GravaNFeFromXMLWithSimulador(ByVal wtela As System.Windows.Forms.IWin32Window, ByVal oXML As NFeSefaz.TNFe, ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao) As Boolean

        Dim oTransp As Transportador
        Dim oArq As System.IO.FileStream = Nothing
        Dim dvConsulta As New DataView
        Dim dtConsulta As New DataTable
        Dim objSFile As New SFiles
        Dim s As Db_Nota = Nothing
        Dim oCmd As New Conexao.GenericCommand
        Dim oBanco As New Conexao.Util.Server
        Dim lProds As New List(Of NotaProduto)
        Dim oDadosNfe As New DadosNota
        Dim listFatura As New List(Of Fatura)
        Dim lstForma As New List(Of FormaPagamentoNFe)
        Dim sPath As New String(String.Empty)
        Dim sTexto As New String(String.Empty)
        Dim sArqNfe As New String(String.Empty)
        Dim sNFeArq As New String(String.Empty)
        Dim sCodCFOP As New String(String.Empty)
        Dim sDado3 As New String(String.Empty)
        Dim sTipoValor As New String(String.Empty)
        Dim sLnFile As New String(String.Empty)
        Dim sNrNfeRef As New String(String.Empty)
        Dim sPrinter As New String(String.Empty)
        Dim sValorFrete As New String(String.Empty)
        Dim sPathNfe As New String(String.Empty)
        Dim sRet As New String(String.Empty)
        Dim sPath_Deb As New String(String.Empty)
        Dim sCmd As New String(String.Empty)
        Dim sLoja As New String(String.Empty)
        Dim sMsgErr As New String(String.Empty)
        Dim sOpera As New String(String.Empty)
        Dim bOk As Boolean
        Dim bCriaNota As Boolean
        Dim iTime_Wait As Integer

        ' Wait value passed to MontaProdutosAvulsas; it stays 30 unless LerIni sets sPathNfe to
        ' "S", which raises it to 50.
        iTime_Wait = 30

        ' Closes any alert left open by an earlier call before a new one is created.
        GravaNFeFromXMLWithSimulador = False
        Auxiliar.FechaShowAndNull(_oMsg)
        Try

            _oTela = wtela
            _enumTipoConexao = tpConexao
            bCriaNota = True
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Nota..."
            _oMsg.Show()
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Opens the connection held by oCmd and fills sCodLoja; later configuration reads and
            ' database writes depend on both, so a failure stops the method here.
            GravaNFeFromXMLWithSimulador = VerDadosInicial(Nothing, oBanco, oCmd.Connection, False, False, sCodLoja, False, False, False, tpConexao, False)
            If Not GravaNFeFromXMLWithSimulador Then
                Throw New Exception("GravaNFeFromXMLWithSimulador" & vbCrLf & "Não Foi Possível Conectar ao Banco de Dados Para Geração de Nota.")
            End If

            ' Joins each non-blank additional-data field with a trailing "." (for example "A" and
            ' "B" give "A.B."); the result is passed to DadosNfe.
            If If(s.sDadAdic1, "").Trim <> String.Empty Then : sOpera &= s.sDadAdic1 & "." : End If
            If If(s.sDadAdic2, "").Trim <> String.Empty Then : sOpera &= s.sDadAdic2 & "." : End If
            If If(s.sDadAdic3, "").Trim <> String.Empty Then : sOpera &= s.sDadAdic3 & "." : End If

            objAUX.GetWindowsDir(sWinDir, "")
            '* Path do Arquivo TXT do ERP
            sPathNfe = "N"
            sRet = "N"
            bOk = False
            ' Reset so that the VerDadosInicial result cannot count as a successful emission.
            GravaNFeFromXMLWithSimulador = False
            '* Path Do Programa de Lay-Out
            sLnFile = "NTFLAY.EXE"
            '* Path Do Arquivo TXT
            sPath = "c:\tempntf\"
            '* Parametro passado para impressão
            sArqNfe = "NTFIMP.EXE"
            '* Configuração de Valor
            Configuracao(Nothing, "ESTOQUE", "TIPO DE VALOR NA MOVIMENTACAO", _sValor, ConfiguracaoEnum.BD, String.Empty, sCodLoja, tpConexao, "RW")
            oDadosNfe.sUsuario = ""
            ' LerIni may overwrite the defaults just assigned to sPath, sArqNfe, sLnFile, sPathNfe
            ' and the user.
            LerIni(sPath, sArqNfe, sLnFile, sPathNfe, sRet, oDadosNfe.sUsuario, tpConexao, "")
            objAUX.AjeitaPath(sPath, "\")
            ' The command is replaced by this literal, so bOk is True here. A True bOk selects the
            ' no-space join of command and file path and the .OK polling branch further down.
            sArqNfe = "SHPNFESI.EXE Migrate|"
            bOk = sArqNfe.ToUpper.IndexOf("SHPNFE") >= 0

            If Not sArqNfe = String.Empty Then
                ' Makes the program path absolute to the current directory, for example
                ' "<CurDir>\SHPNFESI.EXE Migrate|".
                sArqNfe = (CurDir() & "\" & sArqNfe)
            Else
                sArqNfe = (CurDir() & "\" & "NTFIMP.EXE")
            End If

            '* Solicita o Nr. do Pedido para Impressão
            If sPathNfe = "S" Then iTime_Wait = 50
            oDadosNfe.sNroModelo = ToNameXmlAttrNameFromEnum(Of TMod)(TMod.Item55)
            oDadosNfe.sNroSerie = oXML.infNFe.ide.serie
            ' tpNF Item0 maps to "E"; any other value maps to "S". An "05" line later carries this
            ' value.
            oDadosNfe.sOperacao = If(oXML.infNFe.ide.tpNF = NFeSefaz.TNFeInfNFeIdeTpNF.Item0, "E", "S")

            ' Maps the XML purpose to an internal operation code: Item2 gives "4", Item3 gives
            ' "3", Item4 gives "D", and everything else gives "V". Later branches test this code.
            Select Case oXML.infNFe.ide.finNFe
                Case NFeSefaz.TFinNFe.Item2
                    oDadosNfe.sCodOperacao = "4"
                Case NFeSefaz.TFinNFe.Item3
                    oDadosNfe.sCodOperacao = "3"
                Case NFeSefaz.TFinNFe.Item4
                    oDadosNfe.sCodOperacao = "D"
                Case Else
                    oDadosNfe.sCodOperacao = "V"
            End Select

            ' The Int64 round trip removes leading zeros, so a series "001" is stored as "1".
            If Not oDadosNfe.sNroModelo = String.Empty Then : oDadosNfe.sNroModelo = Convert.ToInt64(oDadosNfe.sNroModelo) : End If
            If Not oDadosNfe.sNroSerie = String.Empty Then : oDadosNfe.sNroSerie = Convert.ToInt64(oDadosNfe.sNroSerie) : End If

            ' dhEmi of the form "YYYY-MM-DDThh:mm:ss..." becomes "YYYYMMDD hh:mm:ss...". Cutting
            ' it to 17 characters keeps only the date, a space and the time.
            sValorFrete = oXML.infNFe.ide.dhEmi.Replace("-", "").Replace("T", " ")
            sValorFrete = sValorFrete.Substring(0, 17)

            '* Criando Arquivo TXT
            sTexto = "000000000" & objSTR.RetString(sValorFrete, " ", 1) & objSTR.PadL(oDadosNfe.sUsuario, 5, " ") & objSTR.RetString(sValorFrete, " ", 2) & "T" & vbCrLf

            '* Dados do Emitente

            Dim dEmit As New NotaCliente

            dEmit.sBairro = oXML.infNFe.emit.enderEmit.xBairro
            ' xNome is expected as "code - name": "123 - NAME" gives code "123" and razão "NAME".
            dEmit.sCodCliente = objSTR.RetString(oXML.infNFe.emit.xNome, " - ", 1).Trim
            dEmit.sDscRazao = objSTR.RetString(oXML.infNFe.emit.xNome, " - ", 2).Trim
            dEmit.sComplemento = oXML.infNFe.emit.enderEmit.xCpl
            dEmit.sDscEndereco = oXML.infNFe.emit.enderEmit.xLgr
            dEmit.sDscEstadual = oXML.infNFe.emit.IE
            dEmit.sEmail = ""
            dEmit.sMunicipio = oXML.infNFe.emit.enderEmit.xMun
            dEmit.sNroCep = oXML.infNFe.emit.enderEmit.CEP
            dEmit.sNroCnpj = oXML.infNFe.emit.Item
            dEmit.sNroImovel = oXML.infNFe.emit.enderEmit.nro
            dEmit.sNroTel = oXML.infNFe.emit.enderEmit.fone
            dEmit.sNroDDD = oXML.infNFe.emit.enderEmit.fone

            ' Splits phone and area code. A length of 8 or 9 is a bare number. More than 11 keeps
            ' the last 9 digits. Any other length keeps the last 8, so "1133334444" gives phone
            ' "33334444".
            If dEmit.sNroTel.ToString.Length = 9 OrElse dEmit.sNroTel.ToString.Length = 8 Then
                dEmit.sNroDDD = ""                                              ' Nro Telefone Sem DDD
            ElseIf dEmit.sNroTel.ToString.Length > 11 Then                      ' Nro Telefone Com DDD
                dEmit.sNroTel = Right(oXML.infNFe.emit.enderEmit.fone, 9)
            Else
                dEmit.sNroTel = Right(oXML.infNFe.emit.enderEmit.fone, 8)      ' Nro Telefone Sem DDD
            End If

            If dEmit.sNroTel <> String.Empty Then
                ' The area code is the full number with the phone part removed; in the example
                ' above that leaves "11".
                dEmit.sNroDDD = dEmit.sNroDDD.ToString.Replace(dEmit.sNroTel, "")
            End If
            dEmit.sUF = oXML.infNFe.emit.enderEmit.UF.ToString
            dEmit.CRT = ToNameXmlAttrNameFromEnum(Of TNFeInfNFeEmitCRT)(oXML.infNFe.emit.CRT)
            dEmit.cUF = oXML.infNFe.ide.cUF
            dEmit.cMunFg = oXML.infNFe.emit.enderEmit.cMun
            '* Dados do Destinario
            Dim dDest As New NotaCliente
            dDest.sCodCliente = objSTR.RetString(oXML.infNFe.dest.xNome, " - ", 1).Trim
            dDest.sDscRazao = objSTR.RetString(oXML.infNFe.dest.xNome, " - ", 2).Trim
            dDest.sNroCnpj = oXML.infNFe.dest.Item.Trim
            dDest.sDscEndereco = oXML.infNFe.dest.enderDest.xLgr.Trim
            dDest.sNroImovel = oXML.infNFe.dest.enderDest.nro.Trim
            dDest.sBairro = oXML.infNFe.dest.enderDest.xBairro.Trim
            dDest.sNroCep = oXML.infNFe.dest.enderDest.CEP.Trim
            dDest.sMunicipio = oXML.infNFe.dest.enderDest.xMun.Trim
            dDest.sCodSuframa = (oXML.infNFe.dest.ISUF & "").Trim
            dDest.sNroTel = (oXML.infNFe.dest.enderDest.fone & "").ToString.Trim
            dDest.sNroDDD = (oXML.infNFe.dest.enderDest.fone & "").ToString.Trim

            ' Applies the same phone and area-code split as for the issuer. The fields were built
            ' with & "", so a missing phone becomes an empty string.
            If dDest.sNroTel.ToString.Length = 9 OrElse dDest.sNroTel.ToString.Length = 8 Then
                dDest.sNroDDD = ""                                              ' Nro Telefone Sem DDD
            ElseIf dDest.sNroTel.ToString.Length > 11 Then                      ' Nro Telefone Com DDD
                dDest.sNroTel = Right(oXML.infNFe.dest.enderDest.fone, 9)
            Else
                dDest.sNroTel = Right(oXML.infNFe.dest.enderDest.fone, 8)      ' Nro Telefone Sem DDD
            End If

            If dDest.sNroTel <> String.Empty Then
                dDest.sNroDDD = dDest.sNroDDD.ToString.Replace(dDest.sNroTel, "")
            End If

            dDest.cUF = ""
            dDest.cMunFg = oXML.infNFe.dest.enderDest.cMun
            dDest.sUF = oXML.infNFe.dest.enderDest.UF.ToString
            dDest.sDscEstadual = oXML.infNFe.dest.IE
            dDest.sDependente = ""
            dDest.sEmail = oXML.infNFe.dest.email

            '* Lendo dados do destinatário
            If dDest.sCodCliente IsNot Nothing AndAlso dDest.sDscRazao IsNot Nothing AndAlso
               dEmit.sCodCliente IsNot Nothing AndAlso dEmit.sDscRazao IsNot Nothing _
               Then
                MontaDestEmit(sTexto, dDest, dEmit, oDadosNfe.sUsuario)
            End If

            '* Montando Nota (TXT) - Produtos Avulsos

            If oXML.infNFe.det IsNot Nothing AndAlso oXML.infNFe.det.Count > 0 Then
                ' Only the first item's CFOP is kept; it is later passed to InsertNota for the
                ' whole note.
                sCodCFOP = oXML.infNFe.det(0).prod.CFOP
                ' Appends the item lines to sTexto and fills lProds, which InsertNota and LerNfe
                ' later use.
                MontaProdutosAvulsas(sTexto, oXML, lProds, iTime_Wait, Almevik.ProPublicas.sUser, _oMsg, s, oDadosNfe.sOperacao)
            End If


            ' Default client flag. A pipe-form infCpl below can change it to "C".
            dDest.sFlagCliente = "F"

            ' ------------ Procura Se Tem Valor de Frete na Mensagem da NFE --------------
            Dim dValorFrete As Decimal
            sValorFrete = ""

            ' infCpl in the form "value|True" carries the freight and the client flag: "150|True"
            ' gives freight 150 and flag "C". Text without "|" gives no freight.
            If Not oXML.infNFe.infAdic Is Nothing AndAlso oXML.infNFe.infAdic.infCpl <> String.Empty Then
                sValorFrete = oXML.infNFe.infAdic.infCpl
                If sValorFrete.IndexOf("|") >= 0 Then
                    dDest.sFlagCliente = If(objSTR.RetString(sValorFrete, "|", 2) = "True", "C", "F")
                    sValorFrete = objSTR.RetString(sValorFrete, "|", 1).Trim
                Else
                    sValorFrete = ""
                End If
            End If

            ' A failed parse leaves dValorFrete at 0, so no freight line is written.
            Decimal.TryParse(sValorFrete, dValorFrete)
            If dValorFrete > 0 Then
                ' Freight line "04": the value with 2 decimals, left-padded with zeros to 12
                ' characters.
                sTexto = sTexto & "04" & objSTR.PadL(objSTR.SetPoint(dValorFrete, 2, 0, " "), 12, "0") & vbCrLf
            End If

            If Not oDadosNfe.sOperacao = String.Empty Then
                sTexto = sTexto & "05" & oDadosNfe.sOperacao & vbCrLf
            End If

            If Not (dDest.sCodSuframa Is Nothing) AndAlso dDest.sCodSuframa <> String.Empty Then
                sTexto &= "06" & dDest.sCodSuframa & vbCrLf
            End If

            ' Freight modality is copied only when the XML has transport data and the code is not
            ' "C", "X" or "4"; MontaTransportadora always runs.
            If oDadosNfe.sCodOperacao <> "C" AndAlso oDadosNfe.sCodOperacao <> "X" AndAlso oDadosNfe.sCodOperacao <> "4" AndAlso Not oXML.infNFe.transp Is Nothing Then
                oTransp.sFreteModalidade = ToNameXmlAttrNameFromEnum(Of TNFeInfNFeTranspModFrete)(oXML.infNFe.transp.modFrete)
            End If

            Call MontaTransportadora(sTexto, oTransp)

            sNrNfeRef = ""
            ' Referenciando a Nota
            If oXML.infNFe.ide.NFref IsNot Nothing Then

                For Each oNFeRef As TNFeInfNFeIdeNFref In oXML.infNFe.ide.NFref
                    ' refECF entries add a "15B20J=" line and collect their COO numbers; refNFe
                    ' entries go to lstNrRef, which is created on first use; other kinds are
                    ' ignored.
                    Select Case oNFeRef.ItemElementName

                        Case ItemChoiceType1.refECF
                            sValorFrete = CType(oNFeRef.Item, TNFeInfNFeIdeNFrefRefECF).nECF
                            sValorFrete = objSTR.RetString(sValorFrete, " - ", 1).Trim
                            ' Line layout is model|ECF number padded to 3|COO padded to 6|, using
                            ' the part of nECF before " - ".
                            sTexto &= "15B20J=" & ToNameXmlAttrNameFromEnum(Of TNFeInfNFeIdeNFrefRefECFMod)(CType(oNFeRef.Item, TNFeInfNFeIdeNFrefRefECF).mod) &
                                                 "|" & objSTR.PadL(sValorFrete, 3, "0") & "|"
                            sValorFrete = Right(CType(oNFeRef.Item, TNFeInfNFeIdeNFrefRefECF).nCOO, 6)

                            sTexto &= objSTR.PadL(sValorFrete, 6, "0") & "|" & vbCrLf

                            ' COO numbers are joined with ", ", for example "000123, 000456", and
                            ' passed to DadosNfe.
                            sNrNfeRef &= If(sNrNfeRef = String.Empty, "", ", ") & sValorFrete

                        Case ItemChoiceType1.refNFe
                            If oDadosNfe.lstNrRef Is Nothing Then oDadosNfe.lstNrRef = New List(Of String)
                            oDadosNfe.lstNrRef.Add(oNFeRef.Item.ToString)
                        Case Else

                    End Select
                Next
            End If

            If sNFeArq.Trim = String.Empty Then
                ' The working file name includes the user name, for example "NFEA_<user>.TXT".
                sNFeArq = "NFEA_" & Almevik.ProPublicas.sUser & ".TXT"
            End If

            ' Ten-space placeholder, replaced by nNF or sNroNota in the branches below.
            oDadosNfe.sNrNfe = Space(10)

            ' Emission path: series and model are required, and DadosNfe appends the remaining
            ' note data to sTexto. If DadosNfe fails, the method returns False and writes no file.
            If oDadosNfe.sCodOperacao <> "C" AndAlso oDadosNfe.sCodOperacao <> "X" Then

                If oDadosNfe.sNroSerie Is Nothing OrElse oDadosNfe.sNroSerie = String.Empty Then
                    Throw New Exception("Erro GravaNFeFromXMLWithSimulador - Número de Serie Não Preenchido.")
                End If

                If oDadosNfe.sNroModelo Is Nothing OrElse oDadosNfe.sNroModelo = String.Empty Then
                    Throw New Exception("Erro GravaNFeFromXMLWithSimulador - Número de Modelo Não Preenchido.")
                End If

                oDadosNfe.sNrNfe = oXML.infNFe.ide.nNF

                '* Pesquisando Nota Fiscal Pelo Arq. Fiscal (TXT)
                GravaNFeFromXMLWithSimulador = DadosNfe(wtela, sTexto, oDadosNfe.sNrNfe, oDadosNfe.sNroSerie, sNrNfeRef, oDadosNfe.sCodOperacao, oDadosNfe.sChave, oDadosNfe.lstNrRef, dEmit, dDest, oDadosNfe.sMsg, oCmd.Connection, lstForma, Nothing, listFatura, bCriaNota, sOpera)
                If Not GravaNFeFromXMLWithSimulador Then
                    Exit Function
                End If

                ' Change line "vTroco", with the decimal comma turned into a dot.
                sTexto = sTexto & "15vTroco=" & objAUX.FormatDec(oDadosNfe.vTroco.ToString, 2, True).Replace(",", ".") & vbCrLf
            Else
                ' Event data: the client IBGE lines are appended first, then code, description and
                ' sequence; correction and justification lines are added only when non-blank.
                If oDadosNfe.sCodOperacao = "4" AndAlso oDadosNfe.sCodEvento IsNot Nothing Then
                    '  = 15 (Informar)
                    '     EveCodigo = (numero código do Evento) 
                    '     EveDescricao = (aplicar texto correspondente ao código do Evento) 
                    '     EvenSeq = (número de sequência da NF ajustada ) 
                    '* Buscando IBGE do Cliente 
                    If Not PreencheDadosIbge(wtela, sTexto, dEmit.sCodCliente, dEmit, False, oCmd.Connection) Then Exit Function
                    sTexto = sTexto & "15EveCodigo=" & Trim(oDadosNfe.sCodEvento) & vbCrLf
                    sTexto = sTexto & "15EveDescricao=" & Trim(oDadosNfe.sDscEvento) & vbCrLf
                    sTexto = sTexto & "15EvenSeq=" & Trim(oDadosNfe.sSeqEvento.ToString) & vbCrLf

                    If oDadosNfe.sCorrecaoCC IsNot Nothing AndAlso oDadosNfe.sCorrecaoCC.Trim <> String.Empty Then
                        ' 15EveCorrecaoCC = (numero correção da NF) 
                        sTexto = sTexto & "15EveCorrecaoCC=" & Trim(oDadosNfe.sCorrecaoCC.ToString) & vbCrLf
                    End If

                    If oDadosNfe.sJustificativa IsNot Nothing AndAlso oDadosNfe.sJustificativa.Trim <> String.Empty Then
                        '15EveJust = (texto da justificativa) 
                        sTexto = sTexto & "15EveJust=" & Trim(oDadosNfe.sJustificativa.ToString) & vbCrLf
                    End If
                End If


                ' Uses the stored note number and series instead of the XML number.
                oDadosNfe.sNrNfe = oDadosNfe.sNroNota
                sTexto = sTexto & "15nfNumero=" & Trim(oDadosNfe.sNroNota) & vbCrLf
                sTexto = sTexto & "15nfSerie=" & Trim(oDadosNfe.sNroSerie) & vbCrLf
            End If

            ' Tax-authority information from the XML is passed on as-is in a "15infAdFisco=" line.
            If Not oXML.infNFe.infAdic Is Nothing AndAlso Not oXML.infNFe.infAdic.infAdFisco = String.Empty Then
                sTexto = sTexto & "15infAdFisco=" & oXML.infNFe.infAdic.infAdFisco & vbCrLf
            End If

            ' From here on, only a confirmed reply sets the result to True.
            GravaNFeFromXMLWithSimulador = False

            ' With the default path this gives "<CurDir>\SHPNFESI.EXE
            ' Migrate|c:\tempntf\NFEA_<user>.TXT"; other programs get a space before the path.
            If bOk Then
                sArqNfe = sArqNfe & sPath & sNFeArq
            Else
                sArqNfe = sArqNfe & " " & sPath & sNFeArq
            End If

            ' Deletes any earlier file with the same name so the program never reads stale
            ' content. If CriarArquivo fails, none of the steps below run and the result stays
            ' False.
            If IO.File.Exists(sPath & sNFeArq) Then
                IO.File.Delete(sPath & sNFeArq)
            End If

            '* Criando Arquivo TXT
            If objSFile.CriarArquivo(sPath & sNFeArq, oArq, 5000) Then
                objSFile.AddText(oArq, sTexto)
                oArq.Close()

                ' Writes the layout program name under LAYOUT/APLICATIVO in NOTAS.INI in the
                ' current directory.
                objINI.VarIni("LAYOUT", "APLICATIVO", sLnFile, CurDir() & "\NOTAS.INI", "RW")

                ' When DEBUG.INI exists, the command is rebuilt. Its folder comes from Geral/Path
                ' and its program from the "ARQUIVO TEXTO"/"PRINCIPAL" setting, falling back to
                ' "SHPNFeSI.Exe Migrate|".
                If IO.File.Exists(CurDir() & "\DEBUG.INI") Then
                    sArqNfe = String.Empty
                    objINI.VarIni("Geral", "Path", sPath_Deb, CurDir() & "\DEBUG.INI", "R")
                    objAUX.AjeitaPath(sPath_Deb, "\")
                    Configuracao(Nothing, "ARQUIVO TEXTO", "PRINCIPAL", sArqNfe, ConfiguracaoEnum.BD, String.Empty, sCodLoja, tpConexao, "RW")
                    objINI.VarIni("Geral", "Mostra", sCmd, CurDir() & "\DEBUG.INI", "R")

                    If Not sArqNfe = String.Empty Then
                        sArqNfe = sPath_Deb & sArqNfe
                    Else
                        sArqNfe = sPath_Deb & "SHPNFeSI.Exe Migrate|"
                    End If

                    ' NTFIMP.EXE takes the file as a separate argument; other programs get the
                    ' path appended directly.
                    If sArqNfe.ToUpper.IndexOf("NTFIMP.EXE") >= 0 Then
                        sArqNfe = (sArqNfe & " " & sPath & sNFeArq)
                    Else
                        sArqNfe = sArqNfe & sPath & sNFeArq
                    End If
                End If

                Try

                    ' Runs the command on a task and blocks until ExecutarProcesso returns. For
                    ' SHPNFE commands, it also waits for the process named by GetShortNameFile to
                    ' end, so the reply file is complete.
                    Task.Factory.StartNew(Sub() ExecutarProcesso(sArqNfe)).Wait()

                    If sArqNfe.ToUpper.IndexOf("SHPNFE") >= 0 Then
                        Call EsperarProcessoTerminar(GetShortNameFile(sArqNfe))
                    End If

                Catch ex As Exception
                    ' The failing command line is included in the error text.
                    Throw New Exception("GravaNFeFromXMLWithSimulador [ExecutarProcesso]: " & vbCrLf & sArqNfe & vbCrLf & ex.Message)
                End Try

                If bOk Then
                    ' Checks once per second for "<name>.OK". Answering Yes jumps to RegistraNota
                    ' with the result still False and without reading a reply. Answering No keeps
                    ' waiting indefinitely.
                    Do
                        Thread.Sleep(1000)
                        If Not IO.File.Exists(sPath & Path.GetFileNameWithoutExtension(sNFeArq) & ".OK") Then
                            If MessageBox.Show(wtela, "Arquivo de Resposta Não Localizado, Abandona NFE ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                                GoTo RegistraNota
                            End If
                        Else
                            Exit Do
                        End If
                    Loop

                    ' LerNfe parses the reply into s and fills lProds, dDest, the note number, the
                    ' operation codes and listFatura.
                    s = LerNfe("S", sPath & Path.GetFileNameWithoutExtension(sNFeArq) & ".OK", lProds, dDest,
                               oDadosNfe.sNrNfe, oDadosNfe.sCodOperacao, oDadosNfe.sOperacao, oDadosNfe.sCodMaq, listFatura)

                    If oDadosNfe.sCodOperacao = "4" AndAlso oDadosNfe.sCodEvento IsNot Nothing Then
                        ' Event success requires sCodRetorno "1" together with sCodRetornoSit
                        ' "135".
                        GravaNFeFromXMLWithSimulador = (If(s.sCodRetorno, "").ToString = "1" AndAlso If(s.sCodRetornoSit, "") = "135")
                    Else
                        ' Val turns sCodRetorno into a number, so "1" and "01" both count as
                        ' success.
                        If s.sCodRetorno IsNot Nothing AndAlso Val(s.sCodRetorno) = 1 Then
                            If oDadosNfe.sCodOperacao <> "C" Then
                                ' Id is "NFe" followed by the 44-digit key. Lower-casing and
                                ' removing "nfe" leaves only the key.
                                s.sChacesso = oXML.infNFe.Id.ToLower.Replace("nfe", "")
                                oDadosNfe.sData = oXML.infNFe.ide.dhEmi.Replace("-", "").Replace("T", " ")
                                oDadosNfe.sData = oDadosNfe.sData.Substring(0, 17)
                                s.sDtEmis = "DataEmissao-" & objSTR.RetString(oDadosNfe.sData, " ", 1).Trim
                                ' -------- Alterar Data da Nota
                                UpdateNfe(dEmit.sCodCliente, oDadosNfe.sNroSerie, oDadosNfe.sNroModelo, oDadosNfe.sNrNfe, "Q", oCmd.Connection, tpConexao)
                                ' Stores the note, items and recipient. The last-but-one argument
                                ' is True only for a local connection.
                                GravaNFeFromXMLWithSimulador = InsertNota(wtela, s, lProds, dDest, sCodCFOP, oDadosNfe, (tpConexao = Auxiliares.Auxiliar.TipoConexao.enumLocal), oCmd.Connection, False)
                            Else
                                'por canc nasce = 2 e na autorização passa para = 0 cancelado
                                GravaNFeFromXMLWithSimulador = UpdateNota(dEmit.sCodCliente, oDadosNfe.sIdeNota, oDadosNfe.sCodOperacao, oCmd.Connection, tpConexao)
                            End If
                        Else
                            ' Failure path: the result stays False, and the reply message, or a
                            ' generic text when none is present, is shown to the user.
                            If oDadosNfe.sCodOperacao = "C" OrElse oDadosNfe.sCodOperacao = "X" OrElse oDadosNfe.sCodOperacao = "4" Then
                                GravaNFeFromXMLWithSimulador = False
                            End If

                            If s.sMensagem IsNot Nothing Then
                                MessageBox.Show(wtela, CStr(s.sMensagem), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                MessageBox.Show(wtela, "Não Foi Possivel Obter Retorno !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If

RegistraNota:
                    If GravaNFeFromXMLWithSimulador Then
                        ' Success is logged with type "B1", including series, number, gross value
                        ' and client, under the company's billing date.
                        Registra_Ocor("Usuário " & Almevik.ProPublicas.sUser & " Emitiu NFe Avulsas (Serie: " & oDadosNfe.sNroSerie & " Nota: " & oDadosNfe.sNrNfe & " Valor: " & objAUX.FormatDec(s.dVlBrt.ToString, 2, True) & " Cliente: " & dDest.sCodCliente & "-" & dDest.sDscRazao & ")", objDATA.DToST(drEmpresa("DTA_FATURAMENTO"), False), sCodLoja, "B1", oDadosNfe.sNrNfe, Almevik.ProPublicas.sUser, oCmd.Connection)
                    End If
                Else
                    'RESPOSTA DA AUTORIZAÇÃO SEFAZ .INI
                    s = LerNfi(sPath & Path.GetFileNameWithoutExtension(sNFeArq) & ".OK", oDadosNfe.sCodOperacao)

                    Call VerificaNota(s, DBNull.Value)
                    oDadosNfe.sData = String.Empty

                    GravaNFeFromXMLWithSimulador = InsertNota(wtela, s, lProds, dDest, sDado3, oDadosNfe, (tpConexao = Auxiliares.Auxiliar.TipoConexao.enumLocal), oCmd.Connection, False)
                End If

                ' Removes the text file and its .OK, .STG and .001 companions whether emission
                ' succeeded or not. File.Delete raises no error for files that are absent.
                IO.File.Delete(sPath & sNFeArq)
                IO.File.Delete(sPath & Path.GetFileNameWithoutExtension(sNFeArq) & ".OK")
                IO.File.Delete(sPath & Path.GetFileNameWithoutExtension(sNFeArq) & ".STG")
                IO.File.Delete(sPath & Path.GetFileNameWithoutExtension(sNFeArq) & ".001")
            End If

            ' Failures are logged with type "D1" only when the reply carried a return code. The
            ' log includes that code, any message and the full text sent.
            If Not GravaNFeFromXMLWithSimulador AndAlso sTexto <> String.Empty AndAlso Not s.sCodRetorno Is Nothing AndAlso s.sCodRetorno <> String.Empty Then
                sMsgErr = "retorno:" & s.sCodRetorno
                If Not s.sMensagem Is Nothing AndAlso s.sMensagem <> String.Empty Then
                    sMsgErr = sMsgErr & " Mensagem: " & s.sMensagem
                End If
                Registra_Ocor("Não Foi Possível Gravar a nota!" & sMsgErr & vbCrLf & sTexto, objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "D1", sCodLoja, Almevik.ProPublicas.sUser, oCmd.Connection)
            End If

        Catch ex As Exception
            ' Every error is rethrown with this method's name added to the front of the message.
            Throw New Exception("Erro GravaNFeFromXMLWithSimulador - " & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try

    End Function


End Class
