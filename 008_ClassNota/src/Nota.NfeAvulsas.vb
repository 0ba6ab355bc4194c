' Issues a standalone NF-e from an NFeSefaz.TNFe object by building a fixed-layout text file,
' running an external emitter program on it and reading back the answer file. The optional partner
' path hands the whole job to NotaParceiros. Otherwise the steps run in order: read settings, fill
' the header, emitter, recipient, product, freight, transport and reference lines in sTemp,
' reserve a note number, write the file, run the process, then parse the answer and store the
' note. The shared fields _oMsg, _oTela and _enumTipoConexao of Nota are set here and read by the
' helpers it calls. A reserved number is handed back to UpdateNfe on every failure path that knows
' of it.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows.Forms
Imports Conexao
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports SelecionaCfop
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Almevik

Partial Class Nota

    ''' <summary>
    ''' Returns True only when the emitter's answer was accepted and the note was stored, or when
    ''' the partner path reports success. Errors are rethrown wrapped with the method name, after
    ''' any reserved number has been passed back to UpdateNfe.
    ''' </summary>
    Public Shared Function GravaNfeAvulsas(ByVal wtela As IWin32Window, _
                                           ByVal oXML As NFeSefaz.TNFe, ByVal bGravarMovimentacao As Boolean, ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao) As Boolean
        Dim bResult As Boolean
        Dim drEmit As DataRow
        Dim hdlr As FileStream = Nothing
        Dim dvDados As DataView = New DataView
        Dim dtDados As DataTable = New DataTable
        Dim Arquivo As SFiles = New SFiles
        Dim Db_Nota As Db_Nota = New Db_Nota
        Dim oCmd As GenericCommand = New GenericCommand
        Dim objServer As Util.Server = New Util.Server
        Dim NotaEmitente As NotaCliente = New NotaCliente
        Dim Cliente As NotaCliente = New NotaCliente
        Dim lstProdutos As List(Of NotaProduto) = New List(Of NotaProduto)
        Dim oDadosNota As DadosNota = New DadosNota
        Dim lstFaturas As List(Of Fatura) = New List(Of Fatura)
        Dim lstFormaPagamento As List(Of FormaPagamentoNFe) = New List(Of FormaPagamentoNFe)
        Dim strArqIni As String = New String(CType(String.Empty, Char()))
        Dim sTemp As String = New String(CType(String.Empty, Char()))
        Dim BDNFeNome As String = New String(CType(String.Empty, Char()))
        Dim sArqTxt As String = New String(CType(String.Empty, Char()))
        Dim sCFOP As String = New String(CType(String.Empty, Char()))
        Dim sCfopPadrao As String = New String(CType(String.Empty, Char()))
        Dim sPedido As String = New String(CType(String.Empty, Char()))
        Dim ArqText As String = New String(CType(String.Empty, Char()))
        Dim sPosic As String = New String(CType(String.Empty, Char()))
        Dim sNota As String = New String(CType(String.Empty, Char()))
        Dim sTemp1 As String = New String(CType(String.Empty, Char()))
        Dim sCmpBoleto As String = New String(CType(String.Empty, Char()))
        Dim sCmpFatura As String = New String(CType(String.Empty, Char()))
        Dim sPath As String = New String(CType(String.Empty, Char()))
        Dim sMostra As String = New String(CType(String.Empty, Char()))
        Dim sOper As String = New String(CType(String.Empty, Char()))
        Dim sError As String = New String(CType(String.Empty, Char()))
        Dim sDestinoNota As String = New String(CType(String.Empty, Char()))
        Dim DadosAdicionais As String = New String(CType(String.Empty, Char()))
        Dim Transportador As Transportador
        Dim bVerificarNotaGerada As Boolean
        Dim bHabIxrovelNfe As Boolean
        Dim bVerificarEstoque As Boolean
        ' Line width passed to MontaProdutosAvulsas; it becomes 50 when the boleto setting read
        ' from the ini is "S".
        Dim iTamanho As Integer = 30

        bResult = False

        ' Closes any progress window left open by an earlier call before a new one is created.
        FechaShowAndNull(_oMsg)

        Try

            ' These shared fields are read by helpers called further down, so they must be set
            ' before any of those calls.
            _oTela = wtela
            _enumTipoConexao = tpConexao
            bVerificarNotaGerada = False

            bVerificarEstoque = True

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Nota..."
            _oMsg.Show()

            _oMsg.lblMSG.Refresh()

            _oMsg.Refresh()

            With oCmd
                ' Loads the initial data and opens oCmd.Connection for this store; every later
                ' database call reuses that connection.
                bResult = Almevik.ProPublicas.VerDadosInicial(Nothing, objServer, .Connection, , , Almevik.ProPublicas.sCodLoja, eTipo:=tpConexao)
            End With

            If Not bResult Then Throw New Exception("GravaNfeAvulsas" & vbNewLine & "Não Foi Possível Conectar ao Banco de Dados Para Geração de Nota.")

            ' When NFeExterno accepts the emitter and online.ini has the partner setting "S", the
            ' partner service does the whole emission and the text-file path is skipped; the
            ' Finally block still closes the progress window.
            If NFeExterno(oCmd, drEmit) Then

                sTemp1 = "N"

                objINI.VarInis("NFe Geral", _
                               "Habilitar Emissao de NFe Avulsas WS Invoicy", _
                               sTemp1, _
                               Path.Combine(CurDir, "online.ini"), _
                               "R")

                If sTemp1 = "S" Then

                    FechaShowAndNull(_oMsg)

                    bResult = NotaParceiros.EmitirNFeAvulsas(wtela, oCmd, drEmit, oXML, tpConexao)

                    GoTo Sair

                End If

                ' Clears the flag so that the freight parsing below does not start from "S".
                sTemp1 = ""

            End If

            ' Joins each non-empty sDadAdic1..3 of the freshly created Db_Nota, each followed by a
            ' period; for example "A" and "C" give "A.C.". The result goes to DadosNfe as
            ' additional data.
            If Not Db_Nota.sDadAdic1 Is Nothing AndAlso Db_Nota.sDadAdic1 <> String.Empty OrElse _
               Not Db_Nota.sDadAdic2 Is Nothing AndAlso Db_Nota.sDadAdic2 <> String.Empty OrElse _
               Not Db_Nota.sDadAdic3 Is Nothing AndAlso Db_Nota.sDadAdic3 <> String.Empty Then

                If Not Db_Nota.sDadAdic1 Is Nothing AndAlso Db_Nota.sDadAdic1 <> String.Empty Then

                    DadosAdicionais &= Db_Nota.sDadAdic1 & "."

                End If

                If Not Db_Nota.sDadAdic2 Is Nothing AndAlso Db_Nota.sDadAdic2 <> String.Empty Then

                    DadosAdicionais &= Db_Nota.sDadAdic2 & "."

                End If

                If Not Db_Nota.sDadAdic3 Is Nothing AndAlso Db_Nota.sDadAdic3 <> String.Empty Then

                    DadosAdicionais &= Db_Nota.sDadAdic3 & "."

                End If

            End If

            objAUX.GetWindowsDir(sWinDir, "")

            ' Defaults seeded before LerIni, which may overwrite them from the configuration at
            ' strArqIni.
            sCmpBoleto = "N"
            sCmpFatura = "N"
            bHabIxrovelNfe = False
            bResult = False

            ArqText = "NTFLAY.EXE"
            strArqIni = "c:\tempntf\"
            BDNFeNome = "NTFIMP.EXE"

            ' Reads or writes the stock movement value type into the shared _sValor for this
            ' store, before any products are built.
            Configuracao(Nothing, _
                         "ESTOQUE", _
                         "TIPO DE VALOR NA MOVIMENTACAO", _
                         _sValor, _
                         ConfiguracaoEnum.chave_ini, _
                         , _
                         sCodLoja, _
                         tpConexao, "RW")

            oDadosNota.sUsuario = ""

            Call LerIni(strArqIni, _
                       BDNFeNome, _
                       ArqText, _
                       sCmpBoleto, _
                       sCmpFatura, _
                       oDadosNota.sUsuario, _
                       tpConexao)

            ' strArqIni is later joined to file names by plain concatenation, so it must be in the
            ' form AjeitaPath gives it.
            objAUX.AjeitaPath(strArqIni)

            'Verificar uso do IxrovelNfe
            bHabIxrovelNfe = (BDNFeNome.ToUpper.IndexOf("SHPNFE") >= 0)

            ' The program is taken relative to the current directory; an empty name falls back to
            ' NTFIMP.EXE.
            If BDNFeNome <> String.Empty Then
                BDNFeNome = CurDir() & "\" & BDNFeNome
            Else
                BDNFeNome = CurDir() & "\NTFIMP.EXE"
            End If

            If sCmpBoleto = "S" Then
                iTamanho = 50
            End If

            With oDadosNota
                ' The model is always 55, and the serie comes from the XML ide block.
                .sNroModelo = clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TMod)(NFeSefaz.TMod.Item55)
                .sNroSerie = oXML.infNFe.ide.serie
                ' tpNF Item0 marks an entry note ("E"); any other value is an exit ("S").
                .sOperacao = If(oXML.infNFe.ide.tpNF = NFeSefaz.TNFeInfNFeIdeTpNF.Item0, "E", "S")

                ' Maps the purpose: Item2 gives "4", Item3 gives "3", Item4 gives "D", and any
                ' other value gives "V". Later branches test these codes.
                Select Case oXML.infNFe.ide.finNFe
                    Case NFeSefaz.TFinNFe.Item2
                        .sCodOperacao = "4"
                    Case NFeSefaz.TFinNFe.Item3
                        .sCodOperacao = "3"
                    Case NFeSefaz.TFinNFe.Item4
                        .sCodOperacao = "D"
                    Case Else
                        .sCodOperacao = "V"
                End Select

                If .sNroModelo <> String.Empty Then
                    ' Converting through Int64 drops leading zeros, so a serie "001" becomes "1".
                    ' A non-numeric value throws here and reaches the Catch.
                    .sNroModelo = CStr(System.Convert.ToInt64(.sNroModelo))
                End If

                If .sNroSerie <> String.Empty Then
                    .sNroSerie = CStr(System.Convert.ToInt64(.sNroSerie))
                End If

            End With

            'Montar cabecalho
            sTemp = "000000000" & Publicas.objDATA.DToS(drEmpresa("DTA_FATURAMENTO")) & Publicas.objSTR.PadL(oDadosNota.sUsuario, 5, " "c) & Publicas.objDATA.HorarioAtual & "T" & vbCrLf
            ' The header line above holds nine zeros, the billing date, the user padded left to
            ' five characters, the current time and "T". The emitter data below comes from the
            ' loaded company row.
            With NotaEmitente
                .sBairro = drEmpresa("DSC_BAIRRO").ToString
                .sCodCliente = drEmpresa("COD_LOJA")
                .sComplemento = drEmpresa("DSC_COMPLEMENTO").ToString
                .sDscEndereco = drEmpresa("DSC_ENDERECO").ToString
                .sDscEstadual = drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString
                .sDscRazao = drEmpresa("DSC_RAZAO_SOCIAL").ToString
                .sEmail = drEmpresa("DSC_EMAIL").ToString
                .sMunicipio = drEmpresa("DSC_MUNICIPIO").ToString
                .sNroCep = drEmpresa("NRO_CEP").ToString
                .sNroCnpj = drEmpresa("NRO_CNPJ").ToString
                .sNroDDD = drEmpresa("NRO_DDD").ToString
                .sNroImovel = drEmpresa("NRO_IMOVEL").ToString
                .sNroTel = drEmpresa("NRO_TELEFONE").ToString
                .sUF = drEmpresa("UF").ToString
            End With

            With Cliente
                ' dest.xNome is expected as "code - name": field 1 becomes the client code and
                ' field 2 the company name, each trimmed.
                .sCodCliente = objSTR.RetString(oXML.infNFe.dest.xNome, " - ", 1).Trim
                .sDscRazao = objSTR.RetString(oXML.infNFe.dest.xNome, " - ", 2).Trim
                .sNroCnpj = oXML.infNFe.dest.Item.Trim
                .sDscEndereco = oXML.infNFe.dest.enderDest.xLgr.Trim
                .sNroImovel = oXML.infNFe.dest.enderDest.nro.Trim
                .sBairro = oXML.infNFe.dest.enderDest.xBairro.Trim
                .sNroCep = oXML.infNFe.dest.enderDest.CEP.Trim
                .sMunicipio = oXML.infNFe.dest.enderDest.xMun.Trim
                ' A missing ISUF becomes an empty string, so no SUFRAMA line is written later.
                .sCodSuframa = If(oXML.infNFe.dest.ISUF, "").Trim

                ' Both fields start as the full phone number and are narrowed below.
                .sNroTel = oXML.infNFe.dest.enderDest.fone
                .sNroDDD = oXML.infNFe.dest.enderDest.fone

                ' Eight or nine digits means there is no area code. Eleven or more keeps the
                ' last nine digits; any other length keeps the last eight. The area code is what
                ' remains once the number is removed. For example, "1133334444" gives the number
                ' "33334444" and the area code "11".
                If .sNroTel.ToString.Length = 9 OrElse .sNroTel.ToString.Length = 8 Then
                    .sNroDDD = ""
                ElseIf .sNroTel.ToString.Length >= 11 Then
                    .sNroTel = Microsoft.VisualBasic.Right(oXML.infNFe.dest.enderDest.fone, 9)
                Else
                    .sNroTel = Microsoft.VisualBasic.Right(oXML.infNFe.dest.enderDest.fone, 8)
                End If

                If .sNroTel <> String.Empty Then
                    .sNroDDD = .sNroDDD.ToString.Replace(.sNroTel, "")
                End If

                .sUF = CStr(oXML.infNFe.dest.enderDest.UF.ToString)

                .sDscEstadual = oXML.infNFe.dest.IE

                .sDependente = ""

                .sEmail = oXML.infNFe.dest.email

            End With

            ' MontaDestEmit runs only when both parties have a code and a name; otherwise no
            ' recipient or emitter lines are added.
            If Not Cliente.sCodCliente Is Nothing AndAlso Not Cliente.sDscRazao Is Nothing AndAlso Not NotaEmitente.sCodCliente Is Nothing AndAlso Not NotaEmitente.sDscRazao Is Nothing Then
                MontaDestEmit(sTemp, Cliente, NotaEmitente, oDadosNota.sUsuario)
            End If

            'Montar os dados dos produtos avulsos
            If Not oXML.infNFe.det Is Nothing AndAlso oXML.infNFe.det.Count > 0 Then
                ' The first item's CFOP is used for the record that InsertNota writes on the
                ' emitter-answer paths.
                sCFOP = oXML.infNFe.det(0).prod.CFOP
                ' Appends the product lines to sTemp and fills lstProdutos, which InsertNota later
                ' stores.
                MontaProdutosAvulsas(sTemp, oXML, lstProdutos, iTamanho, sUser, _oMsg, Db_Nota, oDadosNota.sOperacao)
            End If

            With Cliente
                ' Defaults the client flag to "F"; the additional info below can switch it to "C".
                .sFlagCliente = "F"
            End With

            Dim decFrete As Decimal = 0
            sTemp1 = ""

            If Not oXML.infNFe.infAdic Is Nothing AndAlso oXML.infNFe.infAdic.infCpl <> String.Empty Then

                ' infCpl is read as "freight|flag". For "15|True" the freight is 15 and the client
                ' flag becomes "C". Text without "|" gives no freight and leaves the flag as "F".
                sTemp1 = oXML.infNFe.infAdic.infCpl

                If sTemp1.IndexOf("|") >= 0 Then
                    Cliente.sFlagCliente = If(objSTR.RetString(sTemp1, "|", 2) = "True", "C", "F")

                    sTemp1 = objSTR.RetString(sTemp1, "|", 1).Trim
                Else
                    sTemp1 = ""
                End If
            End If

            ' A failed parse leaves decFrete at 0, so no freight line is written.
            Decimal.TryParse(sTemp1, decFrete)

            'Trailer Avulso
            If decFrete > 0 Then
                ' Record "04" carries the freight value, padded left with zeros to 12 characters.
                sTemp &= "04" & _
                    objSTR.PadL(objSTR.SetPoint(CStr(decFrete), 2, 0, " "c), 12, "0"c) & _
                    vbCrLf
            End If

            If oDadosNota.sOperacao <> String.Empty Then

                ' Record "05" carries the entry or exit letter, and record "06" below carries the
                ' SUFRAMA code.
                sTemp &= "05" & _
                        oDadosNota.sOperacao & _
                    vbCrLf

            End If

            If Not Cliente.sCodSuframa Is Nothing AndAlso _
               Cliente.sCodSuframa <> String.Empty Then

                sTemp &= "06" & Cliente.sCodSuframa & vbCrLf

            End If

            'Procedimento enviar dados da transportadora caso nao seja carta de correcao ou cancelamento
            If oDadosNota.sCodOperacao <> "C" AndAlso _
               oDadosNota.sCodOperacao <> "X" AndAlso _
               oDadosNota.sCodOperacao <> "4" Then

                ' The transporter dialog is shown only when Notas.ini has the transporter setting
                ' "S". Its plain "Transportador" key is then set to "N".
                sDestinoNota = "N"

                objINI.VarIni("Gerais", _
                              "Transportador Kuiper", _
                              sDestinoNota, _
                              IO.Path.Combine(strArqIni, "Notas.ini"), _
                              "RW")

                If sDestinoNota = "S" Then
                    objINI.VarIni("Gerais", _
                                  "Transportador", _
                                  "N", _
                                  IO.Path.Combine(strArqIni, "Notas.ini"), _
                                  "W")

                    With New FormTransportadora
                        ._oCNX = oCmd.Connection
                        ._sDadosPadrao = ""
                        .sDiretorioArquivoTexto = strArqIni
                        ._strTransport = Transportador
                        ._tpConexao = tpConexao

                        ' Cancelling the dialog throws, which aborts the emission through the
                        ' Catch.
                        If .ShowDialog(wtela) <> DialogResult.OK Then
                            Throw New Exception("Abandonado Pelo Operador.")
                        Else
                            Transportador = ._strTransport
                            ' Keeps only the code before " - " in the chosen freight modality.
                            Transportador.sFreteModalidade = objSTR.RetString(Transportador.sFreteModalidade, " - ", 1)
                        End If

                    End With

                End If

            End If

            ' Transport lines are written in every case, whether or not the dialog ran.
            Call MontaTransportadora(sTemp, Transportador)

            sPosic = ""

            ' ECF references become "15B20J=" lines with the model, the ECF number padded to 3 and
            ' the last six digits of the COO padded to 6. NF-e references are collected in
            ' lstNrRef for DadosNfe.
            If Not oXML.infNFe.ide.NFref Is Nothing Then
                For Each objNFref As NFeSefaz.TNFeInfNFeIdeNFref In oXML.infNFe.ide.NFref
                    Select Case objNFref.ItemElementName
                        Case NFeSefaz.ItemChoiceType1.refECF
                            sTemp1 = DirectCast(objNFref.Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nECF
                            sTemp1 = objSTR.RetString(sTemp1, " - ", 1).Trim

                            sTemp = sTemp & _
                                "15" & "B20J=" & clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeIdeNFrefRefECFMod)(DirectCast(objNFref.Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).[mod]) & "|" & _
                                objSTR.PadL(sTemp1, 3, "0"c) & "|"

                            sTemp1 = Microsoft.VisualBasic.Right(DirectCast(objNFref.Item, NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nCOO, 6)

                            sTemp = sTemp & _
                                objSTR.PadL(sTemp1, 6, "0"c) & "|" & _
                                vbCrLf

                            ' Builds a comma-separated list of COOs passed to DadosNfe; two
                            ' references with COO "123456" and "000789" give "123456, 000789".
                            sPosic = sPosic & If(sPosic = String.Empty, "", ", ") & sTemp1

                        Case NFeSefaz.ItemChoiceType1.refNFe
                            If oDadosNota.lstNrRef Is Nothing Then
                                oDadosNota.lstNrRef = New List(Of String)
                            End If

                            oDadosNota.lstNrRef.Add(objNFref.Item.ToString())

                    End Select

                Next
            End If

            If sArqTxt.Trim = String.Empty Then
                ' sArqTxt is still empty here, so the file is always named NFEA_ plus the user
                ' plus .TXT.
                sArqTxt = "NFEA_" & sUser & ".TXT"
            End If

            ' Ten spaces stand for the number until one is reserved.
            oDadosNota.sNrNfe = Space(10)

            If oDadosNota.sCodOperacao <> "C" AndAlso _
               oDadosNota.sCodOperacao <> "X" Then

                If oDadosNota.sNroSerie Is Nothing OrElse oDadosNota.sNroSerie = String.Empty Then
                    Throw New Exception("Erro GravaNfeAvulsas - Número de Serie Não Preenchido.")
                End If

                If oDadosNota.sNroModelo Is Nothing OrElse oDadosNota.sNroModelo = String.Empty Then
                    Throw New Exception("Erro GravaNfeAvulsas - Número de Modelo Não Preenchido.")
                End If

                ' GetnNFe with "M" reserves the next number for this emitter, serie and model. A
                ' non-empty result arms bVerificarNotaGerada, so later failures hand the number
                ' back to UpdateNfe.
                oDadosNota.sNrNfe = GetnNFe(NotaEmitente.sCodCliente, oDadosNota.sNroSerie, oDadosNota.sNroModelo, oCmd.Connection, tpConexao, "M")

                bVerificarNotaGerada = oDadosNota.sNrNfe.ToString.Trim <> String.Empty

                ' DadosNfe adds the remaining note lines, payments and invoices. When it fails,
                ' the reserved number goes back to UpdateNfe and no file is written.
                bResult = DadosNfe(wtela, _
                                   sTemp, _
                                   oDadosNota.sNrNfe, _
                                   oDadosNota.sNroSerie, _
                                   sPosic, _
                                   oDadosNota.sCodOperacao, _
                                   oDadosNota.sChave, _
                                   oDadosNota.lstNrRef, _
                                   NotaEmitente, _
                                   Cliente, _
                                   oDadosNota.sMsg, _
                                   oCmd.Connection, _
                                   lstFormaPagamento, , _
                                   lstFaturas, bVerificarEstoque, DadosAdicionais)

                If Not bResult Then
                    If bVerificarNotaGerada Then
                        UpdateNfe(NotaEmitente.sCodCliente, _
                                  oDadosNota.sNroSerie, oDadosNota.sNroModelo, oDadosNota.sNrNfe, , oCmd.Connection, tpConexao)
                    End If
                    GoTo Sair
                End If

                ' Change is written with two decimals and a dot as the decimal sign.
                sTemp = sTemp & "15" & "vTroco=" & objAUX.FormatDec(oDadosNota.vTroco.ToString, 2, True).Replace(",", ".") & vbCrLf

            Else
                If oDadosNota.sCodOperacao = "4" AndAlso Not oDadosNota.sCodEvento Is Nothing Then

                    ' For code "4" with an event code set, the event fields are sent after the
                    ' IBGE data; a failure in PreencheDadosIbge ends the method with bResult
                    ' False.
                    If Not PreencheDadosIbge(wtela, sTemp, NotaEmitente.sCodCliente, NotaEmitente, False, oCmd.Connection) Then GoTo Sair

                    sTemp = sTemp & "15" & "EveCodigo=" & Trim(oDadosNota.sCodEvento) & vbCrLf
                    sTemp = sTemp & "15" & "EveDescricao=" & Trim(oDadosNota.sDscEvento) & vbCrLf
                    sTemp = sTemp & "15" & "EvenSeq=" & Trim(oDadosNota.sSeqEvento.ToString) & vbCrLf

                    If Not oDadosNota.sCorrecaoCC Is Nothing AndAlso _
                        oDadosNota.sCorrecaoCC.Trim <> String.Empty Then
                        sTemp = sTemp & "15" & "EveCorrecaoCC=" & Trim(oDadosNota.sCorrecaoCC.ToString) & vbCrLf
                    End If
                    If Not oDadosNota.sJustificativa Is Nothing AndAlso _
                        oDadosNota.sJustificativa.Trim <> String.Empty Then
                        sTemp = sTemp & "15" & "EveJust=" & Trim(oDadosNota.sJustificativa.ToString) & vbCrLf
                    End If
                End If

                ' This branch sends the note's existing number and serie instead of reserving a
                ' new one.
                oDadosNota.sNrNfe = oDadosNota.sNroNota

                sTemp = sTemp & "15" & "nfNumero=" & Trim(oDadosNota.sNroNota) & vbCrLf
                sTemp = sTemp & "15" & "nfSerie=" & Trim(oDadosNota.sNroSerie) & vbCrLf

            End If

            If Not oXML.infNFe.infAdic Is Nothing AndAlso _
               oXML.infNFe.infAdic.infAdFisco <> String.Empty Then

                sTemp = sTemp & "15" & "infAdFisco=" & oXML.infNFe.infAdic.infAdFisco & vbCrLf

            End If

            ' Reset so that only the answer handling below can report success.
            bResult = False

            ' For IxrovelNfe the file path is appended directly. Other emitters receive it after a
            ' space, as a command-line argument.
            If bHabIxrovelNfe Then
                ' For IxrovelNfe the file path is joined straight to the program name; other
                ' emitters receive it after a space.
                BDNFeNome = BDNFeNome & strArqIni & sArqTxt
            Else
                BDNFeNome = BDNFeNome & " " & strArqIni & sArqTxt
            End If

            ' Removes a stale request file so the emitter never reads an older note.
            If File.Exists(strArqIni & sArqTxt) Then File.Delete(strArqIni & sArqTxt)

            If Arquivo.CriarArquivo(strArqIni & sArqTxt, hdlr, 5000) Then

                Arquivo.AddText(hdlr, sTemp)

                hdlr.Close()

                ' Records the layout program name in NOTAS.INI in the current directory.
                objINI.VarIni("LAYOUT", "APLICATIVO", ArqText, String.Concat(CurDir, "\NOTAS.INI"), "RW")

                If File.Exists(String.Concat(CurDir, "\DEBUG.INI")) Then
                    ' When DEBUG.INI exists, the command is rebuilt from its Path and the
                    ' configured main program, defaulting to "SHPNFeSI.Exe Migrate|". Only
                    ' NTFIMP.EXE gets the file after a space.
                    BDNFeNome = String.Empty
                    objINI.VarIni("Geral", "Path", sPath, String.Concat(CurDir, "\DEBUG.INI"), "R")
                    objAUX.AjeitaPath(sPath)
                    Configuracao(Nothing, _
                                 "ARQUIVO TEXTO", _
                                 "PRINCIPAL", _
                                 BDNFeNome, _
                                 ConfiguracaoEnum.chave_ini, _
                                 , _
                                 sCodLoja, _
                                 tpConexao, "RW")
                    objINI.VarIni("Geral", "Mostra", sMostra, String.Concat(CurDir, "\DEBUG.INI"), "R")
                    If BDNFeNome <> String.Empty Then
                        BDNFeNome = sPath & BDNFeNome
                    Else
                        BDNFeNome = sPath & "SHPNFeSI.Exe Migrate|"
                    End If
                    If BDNFeNome.ToUpper.IndexOf("NTFIMP.EXE") >= 0 Then
                        BDNFeNome = BDNFeNome & " " & strArqIni & sArqTxt
                    Else
                        BDNFeNome = BDNFeNome & strArqIni & sArqTxt
                    End If
                End If

                Try
                    ' Runs the process on a pool thread and blocks the calling thread until
                    ' ExecutarProcesso returns. Any exception is rewrapped with the command text.
                    Task.Factory.StartNew( _
                                       Sub()
                                           ExecutarProcesso(BDNFeNome)
                                       End Sub).Wait()

                    ' For IxrovelNfe commands this also waits for the process to end, found by its
                    ' short file name.
                    If BDNFeNome.ToUpper.IndexOf("SHPNFE") >= 0 Then
                        ' GetShortNameFile derives the process name from the full command, so that
                        ' the wait follows the right process.
                        Call EsperarProcessoTerminar(GetShortNameFile(BDNFeNome))
                    End If
                Catch ex As Exception
                    Throw New Exception("GravaNfeAvulsas [ExecutarProcesso]: " & vbNewLine & BDNFeNome & vbNewLine & ex.Message)
                End Try

                If bHabIxrovelNfe Then

                    ' Checks once a second for the .OK answer file. Answering No repeats the
                    ' question on the next pass until the file appears.
                    While True
                        Thread.Sleep(1000)

                        If Not File.Exists(strArqIni & Path.GetFileNameWithoutExtension(sArqTxt) & ".OK") Then

                            If MessageBox.Show(wtela, "Arquivo de Resposta Não Localizado, Abandona NFE ?", _
                                               "Atenção", _
                                               MessageBoxButtons.YesNo, _
                                               MessageBoxIcon.Information, _
                                               MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                                ' Abandoning hands the number back and jumps to FimRetorno with
                                ' bResult still False, so nothing is logged.
                                UpdateNfe(NotaEmitente.sCodCliente, _
                                          oDadosNota.sNroSerie, oDadosNota.sNroModelo, oDadosNota.sNrNfe, , oCmd.Connection, tpConexao)

                                GoTo FimRetorno
                            End If

                            Continue While
                        Else
                            Exit While
                        End If

                    End While

                    ' Parses the answer into Db_Nota, filling the products, client, number and
                    ' invoices passed by reference.
                    Db_Nota = LerNfe("A", strArqIni & Path.GetFileNameWithoutExtension(sArqTxt) & ".OK", lstProdutos, Cliente, oDadosNota.sNrNfe, oDadosNota.sCodOperacao, oDadosNota.sOperacao, oDadosNota.sCodMaq, lstFaturas)

                    If oDadosNota.sCodOperacao = "4" AndAlso Not oDadosNota.sCodEvento Is Nothing Then
                        ' An event counts as done only when the return code is "1" and the
                        ' situation code is "135"; a missing value is read as empty.
                        bResult = CBool(If(Db_Nota.sCodRetorno, "").ToString = "1" AndAlso If(Db_Nota.sCodRetornoSit, "") = "135")
                    ElseIf Not Db_Nota.sCodRetorno Is Nothing AndAlso Val(Db_Nota.sCodRetorno) = 1 Then
                        If oDadosNota.sCodOperacao <> "C" Then
                            ' On an accepted note the number is marked with "Q" and the flag is
                            ' cleared before InsertNota, so a later failure does not hand back a
                            ' number already used.
                            UpdateNfe(NotaEmitente.sCodCliente, _
                                      oDadosNota.sNroSerie, oDadosNota.sNroModelo, oDadosNota.sNrNfe, "Q", oCmd.Connection, tpConexao)
                            oDadosNota.sData = String.Empty
                            bVerificarNotaGerada = False

                            bResult = InsertNota(wtela, Db_Nota, lstProdutos, Cliente, sCFOP, oDadosNota, tpConexao = Auxiliar.TipoConexao.Normal, oCmd.Connection, bGravarMovimentacao)
                        Else
                            ' For code "C", only the existing note identified by sIdeNota is
                            ' updated.
                            bResult = UpdateNota(NotaEmitente.sCodCliente, oDadosNota.sIdeNota, oDadosNota.sCodOperacao, oCmd.Connection, tpConexao)
                        End If

                    Else
                        If oDadosNota.sCodOperacao <> "C" AndAlso oDadosNota.sCodOperacao <> "X" AndAlso oDadosNota.sCodOperacao <> "4" Then
                            ' A rejected new note hands back its number, and the emitter's
                            ' message, or a generic one, is shown to the user.
                            UpdateNfe(NotaEmitente.sCodCliente, _
                                      oDadosNota.sNroSerie, oDadosNota.sNroModelo, oDadosNota.sNrNfe, , oCmd.Connection, tpConexao)
                        Else
                            bResult = False
                        End If

                        If Not Db_Nota.sMensagem Is Nothing Then
                            MessageBox.Show(wtela, CStr(Db_Nota.sMensagem), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show(wtela, "Não Foi Possivel Obter Retorno !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
FimRetorno:
                    ' Successful emissions are logged as occurrence "B1" with the serie, number,
                    ' gross value and client.
                    If bResult Then
                        Util.Registra_Ocor("Usuário " & sUser & " Emitiu NFe Avulsas (Serie: " & _
                             oDadosNota.sNroSerie & " Nota: " & _
                             oDadosNota.sNrNfe & " Valor: " & objAUX.FormatDec(Db_Nota.dVlBrt.ToString, 2, True) & " Cliente: " & Cliente.sCodCliente & "-" & Cliente.sDscRazao & ")", _
                          objDATA.DToST(drEmpresa("DTA_FATURAMENTO")), _
                          sCodLoja, "B1", oDadosNota.sNrNfe, sUser, oCmd.Connection)
                    End If

                Else
                    ' Without IxrovelNfe there is no polling. The .OK answer is read right after the
                    ' process has finished.
                    Db_Nota = LerNfi(strArqIni & Path.GetFileNameWithoutExtension(sArqTxt) & ".OK", _
                      oDadosNota.sCodOperacao)

                    'Analise da constituição da nota
                    Call VerificaNota(Db_Nota, DBNull.Value)

                    ' Here the answer is used without a return-code check; VerificaNota reviews
                    ' its contents, and then the note is stored.
                    oDadosNota.sData = String.Empty
                    bVerificarNotaGerada = False

                    bResult = InsertNota(wtela, Db_Nota, lstProdutos, Cliente, sCFOP, oDadosNota, tpConexao = Auxiliar.TipoConexao.Normal, oCmd.Connection, bGravarMovimentacao)

                End If

                ' Removes the request file and every answer file the emitter may leave;
                ' File.Delete does not throw when a file is absent.
                File.Delete(strArqIni & sArqTxt)
                File.Delete(strArqIni & Path.GetFileNameWithoutExtension(sArqTxt) & ".OK")
                File.Delete(strArqIni & Path.GetFileNameWithoutExtension(sArqTxt) & ".STG")
                File.Delete(strArqIni & Path.GetFileNameWithoutExtension(sArqTxt) & ".001")
            End If

            ' A failure that carries a return code is logged as "D1" with the code, any message
            ' and the full text that was sent.
            If Not bResult AndAlso sTemp <> String.Empty AndAlso Not Db_Nota.sCodRetorno Is Nothing AndAlso Db_Nota.sCodRetorno <> String.Empty Then
                sError = "retorno:" & Db_Nota.sCodRetorno

                If Not Db_Nota.sMensagem Is Nothing AndAlso Db_Nota.sMensagem <> String.Empty Then
                    sError &= " Mensagem: " & Db_Nota.sMensagem
                End If
                Util.Registra_Ocor("Não Foi Possível Gravar a nota!" & sError & vbNewLine & sTemp, _
                        objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), _
                        sCodLoja, "D1", sCodLoja, sUser, oCmd.Connection)
            End If

        Catch ex As Exception
            ' Exceptions raised after the reservation hand the number back before rethrowing.
            If bVerificarNotaGerada Then
                UpdateNfe(NotaEmitente.sCodCliente, _
                          oDadosNota.sNroSerie, oDadosNota.sNroModelo, oDadosNota.sNrNfe, , oCmd.Connection, tpConexao)
            End If

            Throw New Exception("Erro GravaNfeAvulsas - " & vbNewLine & ex.Message)

        Finally
            ' Runs on every exit from the Try, including the GoTo jumps, so the progress window
            ' never stays open.
            FechaShowAndNull(_oMsg)
        End Try
Sair:
        ' The GoTo Sair paths land here with whatever bResult held when they jumped.
        Return bResult

    End Function

End Class
