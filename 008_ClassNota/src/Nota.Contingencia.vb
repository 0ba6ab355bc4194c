' Parses key=value response files from the NFe emitter into numeric outcome codes, normalizes
' database and address values, decides whether freight joins the tax base, and handles contingency
' re-emission. The contingency path writes a request file, runs the external emitter, polls for a
' response file with the .OK extension, reads it through LerNFeCTG, and then updates both the
' original and the replacement note through UpdateNfe. Request lines and the lines RetornoOK reads
' both use two-character prefixes such as "15" before each key. Besides the connection it is
' given, the contingency routine also uses the shared _oMsg and drEmpresa.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms

Imports Auxiliares
Imports Auxiliares.Auxiliar

Partial Public Class Nota

    ''' <summary>
    ''' Scans the response file for three values: the type under prefix "09", and the status
    ''' (GNFE_23) and code (GNFE_46) under prefix "15". It maps them to a result: -1 when the type
    ''' is not "1", 0 for a plain type 1, 1 when the status is "100", 5 for codes 100/101/102/135,
    ''' and 11 for 108/109. An empty file gives -888888 and any exception gives -999999. For
    ''' example, type 1 with status 100 and code 135 yields 5, because the code check runs after the
    ''' status check and overrides it.
    ''' </summary>
    Public Shared Function RetornoOK(ByVal sFile As String) As Integer
        Dim iRetorno As Integer
        Dim sCompara As String
        Dim sCodigo As String
        Dim sStatus As String
        Dim sTipo As String
        Dim aLinhas() As String

        iRetorno = -1

        Try

            aLinhas = IO.File.ReadAllLines(sFile)

            If Not aLinhas Is Nothing AndAlso aLinhas.Count > 0 Then

                sTipo = ""
                sStatus = ""
                sCodigo = ""

                For Each sLinha As String In aLinhas

                    If sLinha.Trim() <> "" Then
                        sCompara = objSTR.RetString(sLinha, "="C, 1).Trim()
                        ' PadRight(5) keeps Substring(0, 2) from throwing on keys shorter than two
                        ' characters. For example, "15gNFe_23" gives "15" and "9" gives "9".
                        sCompara = sCompara.PadRight(5).Substring(0, 2).Trim()

                        Select Case sCompara
                            Case "09"
                                sTipo = objSTR.RetString(sLinha, "="C, 2).Trim()

                            Case "15"
                                ' Drops the two-character prefix and uppercases the rest, so
                                ' "15gNFe_23" matches "GNFE_23" regardless of letter case.
                                sCompara = objSTR.RetString(sLinha, "="C, 1).Trim().Substring(2).ToUpper()

                                Select Case sCompara
                                    Case "GNFE_23"
                                        sStatus = objSTR.RetString(sLinha, "="C, 2).Trim()

                                    Case "GNFE_46"
                                        sCodigo = objSTR.RetString(sLinha, "="C, 2).Trim()

                                End Select

                        End Select

                        ' Stops at the first line where all three values are known, so later
                        ' repeats of the same keys are ignored.
                        If sTipo <> "" AndAlso sStatus <> "" AndAlso sCodigo <> "" Then
                            Exit For
                        End If
                    End If
                Next

                If sTipo = "1" Then

                    'Normal
                    iRetorno = 0

                    If sStatus = "100" Then
                        iRetorno = 1
                    End If

                    'Emitida e Marca NFe OK
                    If sCodigo = "100" OrElse sCodigo = "101" OrElse sCodigo = "102" OrElse sCodigo = "135" Then
                        iRetorno = 5

                        'Contingencia
                    ElseIf sCodigo = "108" OrElse sCodigo = "109" Then
                        iRetorno = 11

                    End If

                End If

            Else
                ' This value is reached only when the file has no lines; a missing file throws and
                ' ends up as -999999 instead.
                iRetorno = -888888

            End If

        Catch ex As Exception
            iRetorno = -999999

            clsInvoicy.CriaLog(Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [RetornoOK]: " & vbNewLine & sFile & vbNewLine & ex.Message & vbNewLine, "ERR")

        End Try

        Return iRetorno

    End Function

    ''' <summary>
    ''' Returns oDefault for Nothing or DBNull; any other object is converted implicitly to String.
    ''' </summary>
    Public Shared Function EmptyIfNullDbNull(ByVal oObject As Object, Optional ByVal oDefault As String = "") As String

        Return If(oObject Is Nothing OrElse IsDBNull(oObject), oDefault, oObject)

    End Function

    ''' <summary>
    ''' Trims the input and returns Nothing only when it is Nothing or exactly "". A whitespace-only
    ''' string is not equal to "", so it comes back as a trimmed empty string.
    ''' </summary>
    Public Shared Function ReturnNullIfEmpty(ByVal sString As String) As String
        Dim oReturn As String

        oReturn = If(sString, "").Trim()

        If sString = "" Then
            oReturn = Nothing
        End If

        Return oReturn
    End Function

    ''' <summary>
    ''' Splits a street line in place into description, number and complement. The number is taken
    ''' from after the comma and before any hyphen, and the complement from after the hyphen. When
    ''' that yields no number, trailing digits are pulled off the description instead. An empty or
    ''' "0" number ends as "S/N".
    ''' </summary>
    Public Shared Sub SeparaLogradouro(ByRef sDescricao As String, ByRef sNumero As String, ByRef sComplemento As String)
        Dim iPos As Int32

        Try
            sDescricao = sDescricao.Trim()

            ' An explicit "S/N" wins over any comma parsing and is removed from the description.
            If sDescricao.IndexOf("S/N") >= 0 Then
                sDescricao = sDescricao.Replace("S/N", "")
                sNumero = "S/N"
            Else
                sNumero = objSTR.RetString(sDescricao, ","C, 2).Trim()
                sNumero = objSTR.RetString(sNumero, "-"C, 1).Trim()
            End If

            sComplemento = objSTR.RetString(sDescricao, "-"C, 2).Trim()

            sDescricao = objSTR.RetString(sDescricao, ","C, 1).Trim()

            If sNumero <> String.Empty AndAlso sNumero <> "S/N" Then
                ' Deletes these characters anywhere in the number, so "n. 45" becomes "45" and
                ' "12N" becomes "12".
                Dim sRemover As String = ".,noN"
                For i As Int32 = 0 To sRemover.Length - 1
                    sNumero = sNumero.Replace(sRemover.Substring(i, 1), "").Trim()
                Next
            End If

            If sNumero = "" Then

                'Recupera o Numero (Caso existir), da Descricao do Logradouro
                For iPos = sDescricao.Length - 1 To 0 Step -1

                    ' Walking backwards, each digit is prepended, so "Rua B 250" collects "2",
                    ' "5", "0" into "250". At the space, the third branch cuts the description to
                    ' "Rua B".
                    If IsNumeric(sDescricao.Substring(iPos, 1)) Then
                        sNumero = sDescricao.Substring(iPos, 1) & sNumero

                    Else
                        If sDescricao.Length > 1 AndAlso sDescricao.Substring(iPos).Trim() = "," Then
                            sDescricao = sDescricao.Substring(0, iPos - 2)
                            Exit For

                        Else
                            ' Handles a trailing "N" marker: for "Rua B N 250", the pair at the
                            ' space trims to "N" and the description is cut just before that "N".
                            If sDescricao.Length > 2 AndAlso iPos > 0 AndAlso sDescricao.Substring(iPos - 1, 2).Trim() = "N" Then
                                sDescricao = sDescricao.Substring(0, iPos - 1)
                                Exit For

                            Else
                                sDescricao = sDescricao.Substring(0, iPos + 1).Trim()
                                Exit For

                            End If

                        End If

                    End If

                Next

            End If

            sNumero = sNumero.Trim()
            If sNumero = String.Empty OrElse sNumero = "0" Then
                sNumero = "S/N"
            End If

        Catch ex As Exception
            ' Rewraps any failure with the method name. Because the arguments are ByRef, they may
            ' already hold partial results when this throws.
            Throw New Exception("SeparaLogradouro: " & vbNewLine & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Freight modes "0" and "3" always add freight to the base. Any other non-blank mode defers to
    ''' the SomarFreteBC entry under Gerais in notas.ini in the current directory, and only "S"
    ''' enables it. A blank or Nothing mode returns False without reading the file.
    ''' </summary>
    Public Shared Function SomarFreteBC(ByVal sModFrete As String) As Boolean
        Dim bSomarFrete As Boolean = False

        sModFrete = If(sModFrete, "").Trim()

        If sModFrete <> "" Then

            bSomarFrete = sModFrete = "0" OrElse sModFrete = "3"

            If bSomarFrete = False Then
                Dim sMdlFrete As String

                ' Preset so that "N" is the value in effect if the INI call leaves the variable
                ' unchanged.
                sMdlFrete = "N"

                objINI.VarInis("Gerais", "SomarFreteBC", sMdlFrete, Path.Combine(CurDir(), "notas.ini"), "RW")

                bSomarFrete = sMdlFrete = "S"
            End If
        End If

        Return bSomarFrete
    End Function

    ''' <summary>
    ''' Marks the current NFe, obtains a replacement number, and hands both to the external emitter
    ''' through sArquivo. It waits for the matching .OK response, then records the outcome in the
    ''' Finally block. That block runs even on the early Exit Sub or on an exception, so number and
    ''' status updates always happen once sNumeroNfe is known.
    ''' </summary>
    Private Shared Sub TratarContingencia(ByVal wtela As IWin32Window, ByVal sCodLoja As String, ByRef strDadosNota As DadosNota, ByRef strNota As Db_Nota,
                                          ByVal sExe As String, ByVal sArquivo As String,
                                          ByVal oConexao As Object, ByVal tpConexao As Auxiliar.TipoConexao)
        Dim sNota As String
        Dim sNumeroNfe As String
        Dim sTipoAmbiente As String
        Dim sStatus As String

        Auxiliar.FechaShowAndNull(_oMsg)

        sTipoAmbiente = "P" 'Produção
        sNota = ""
        sNumeroNfe = ""
        sStatus = ""

        Try

            If IO.File.Exists(sArquivo) Then IO.File.Delete(sArquivo)

            sNota = strDadosNota.sNrNfe

            'Altera a NFe para Tipo de Ambiente "P"
            UpdateNfe(sCodLoja, strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, sTipoAmbiente, oConexao, tpConexao)

            ' Cleared so the Finally block restores the original note only when the response below
            ' reports success and sets it to "S".
            sTipoAmbiente = ""

            'Retorna o Numero desta NFe ou se já não possuir, Atualiza uma Nova
            sNumeroNfe = GetnNFe(sCodLoja, strDadosNota.sNroSerie, strDadosNota.sNroModelo, oConexao, tpConexao, "M", "")

            'XMLInvoicy
            strNota.XMLInvoicy = If(strNota.XMLInvoicy, "").Trim()
            ' A trailing "@" is removed before the XML is written as a single request line.
            If Right(strNota.XMLInvoicy, 1) = "@" Then
                strNota.XMLInvoicy = strNota.XMLInvoicy.Substring(0, strNota.XMLInvoicy.Count - 1)
            End If

            '00 0000000 DtaSaida HoraSaida S
            IO.File.WriteAllText(sArquivo, "00" & objSTR.PadL("", 7, "0"C) & objDATA.DToS(drEmpresa("DTA_FATURAMENTO")) & objSTR.PadL("", 5, " "C) & objDATA.HorarioAtual(0) &
                                        "S" & vbNewLine &
                                        "15AppName=Welsarel" & vbNewLine &
                                        "15nfNumero=" & strDadosNota.sNrNfe.Trim & vbNewLine &
                                        "15nfNumeroFinal=" & sNumeroNfe.Trim & vbNewLine &
                                        "15nfSerie=" & strDadosNota.sNroSerie.Trim & vbNewLine &
                                        "15XMLINVOICY=" & strNota.XMLInvoicy & vbNewLine)

            Try
                ' Runs the emitter on a task and blocks until the task ends. For SHPNFE
                ' executables it additionally waits for the process, looked up by its short file
                ' name, to exit.
                System.Threading.Tasks.Task.Factory.StartNew(Sub() ExecutarProcesso(sExe)).Wait()

                'Aguarda o Processo IxrovelNFe Terminar
                If sExe.ToUpper.IndexOf("SHPNFE") >= 0 Then EsperarProcessoTerminar(GetShortNameFile(sExe))

            Catch ex As Exception
                Throw New Exception("TratarContingencia [ExecutarProcesso]: " & vbNewLine & sExe & vbNewLine & ex.Message)

            End Try

            'Aguarda o Processo IxrovelNFe Terminar
            If sExe.ToUpper.IndexOf("SHPNFE") >= 0 Then EsperarProcessoTerminar(GetShortNameFile(sExe))

            'Aguarda o Arquivo de Resposta
            Do

                ' Checks once per second for the .OK file that shares sArquivo's base name. Each
                ' miss asks the operator: Yes abandons the process, No keeps waiting indefinitely.
                Threading.Thread.Sleep(1000)

                If Not IO.File.Exists(Path.ChangeExtension(sArquivo, ".OK")) Then

                    If MessageBox.Show(wtela, "Arquivo de Resposta não Localizado !" & vbNewLine &
                                              "Abandona NFe (Contingência) ?", "Atenção",
                                        System.Windows.Forms.MessageBoxButtons.YesNo,
                                        System.Windows.Forms.MessageBoxIcon.Information,
                                        System.Windows.Forms.MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                        MessageBox.Show(wtela, "NFe " & strDadosNota.sNrNfe & " Emitida em Contingência !" & vbNewLine &
                                              "Não foi Possível Substituir pela NFe " & sNumeroNfe & vbNewLine &
                                              "Operação não Realizada, Verifique !", "Atenção",
                                        System.Windows.Forms.MessageBoxButtons.OK,
                                        System.Windows.Forms.MessageBoxIcon.Exclamation)

                        ' Leaving here still runs Finally with sStatus empty, so the new number is
                        ' stored and updated with an empty status and the original note is not
                        ' restored.
                        Exit Sub
                    End If

                Else

                    Exit Do
                End If

            Loop

            '=================================================
            'Lê o Retorno

            '-sRetorno: Código do Retorno
            strNota.sCodRetorno = ""

            '-sMsg: Mensagem do Erro
            strNota.sMensagem = ""
            strNota.sCodRetornoSit = "" '-sCodRetornoSit: Código da Situação da Nota no ERP (1=OK, (9)=Rejeitada)
            strNota.sCodRetornoInvoicy = "" '-sCodRetornoInvoicy: Número da Nota Ok
            LerNFeCTG(Path.ChangeExtension(sArquivo, ".OK"), strDadosNota, strNota)

            strNota.sCodRetorno = If(strNota.sCodRetorno, "").Trim
            strNota.sCodRetornoSit = If(strNota.sCodRetornoSit, "")
            strNota.sCodRetornoInvoicy = If(strNota.sCodRetornoInvoicy, "")

            ' Codes 108/109 mean the emitter itself fell back to contingency, giving status "P"
            ' and an operator message. A numeric return code of 1 means success and gives status
            ' "Q".
            If strNota.sCodRetornoInvoicy = "108" OrElse strNota.sCodRetornoInvoicy = "109" Then

                'Nota Emitida em Contingência pelo Invoicy
                sStatus = "P"
                strNota.sMensagem = "Notas " & strDadosNota.sNrNfe & " e " & sNumeroNfe & ", Emitidas em CONTINGÊNCIA !" & vbNewLine &
                                "Verifique o INVOICY e caso as Mesmas Estejam AUTORIZADAS," & vbNewLine &
                                "Cancelar as NFes e Tentar Emitir Novamente pelo Sistema"

            ElseIf strNota.sCodRetorno <> String.Empty AndAlso Val(strNota.sCodRetorno) = 1 Then
                'Nota Ok
                sTipoAmbiente = "S"

                'Emitida com Sucesso
                sStatus = "Q"

            End If

        Catch ex As Exception
            Throw New Exception("TratarContingencia: " & vbNewLine & ex.Message)

        Finally
            ' On completion, the note structures switch to the replacement number, so callers
            ' continue with the new NFe.
            If sNumeroNfe <> "" Then
                strNota.sNrNota = sNumeroNfe
                strDadosNota.sNrNfe = strNota.sNrNota
            End If

            'Volta a Nota para Producao
            If sNota <> "" AndAlso sTipoAmbiente <> "" Then _
                UpdateNfe(sCodLoja, strDadosNota.sNroSerie, strDadosNota.sNroModelo, sNota, sTipoAmbiente, oConexao, tpConexao)

            'Altera o Status da NFe Nova
            If sNumeroNfe <> "" Then _
                UpdateNfe(sCodLoja, strDadosNota.sNroSerie, strDadosNota.sNroModelo, sNumeroNfe, sStatus, oConexao, tpConexao)

            Auxiliar.FechaShowAndNull(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the origin is one of PR, SC, RS, MG, RJ or SP and the destination is
    ''' in the second list. For example, SP to BA is True and BA to SP is False. Appending "" turns
    ''' Nothing into an empty string, and any exception simply yields False.
    ''' </summary>
    Private Shared Function UFOrigemDestino(ByVal sUFOrigem As String, ByVal sUFDestino As String) As Boolean
        Dim bReturn As Boolean = False

        Try

            sUFOrigem = (sUFOrigem & "").Trim()
            sUFDestino = (sUFDestino & "").Trim()

            If sUFOrigem <> "ES" AndAlso objSTR.InList(sUFOrigem, "PR;SC;RS;MG;RJ;SP;", ";") AndAlso
               objSTR.InList(sUFDestino, "ES;AC;AP;AM;PA;RO;RR;TO;AL;BA;CE;MA;PB;PE;PI;RN;SE;DF;GO;MT;MS;", ";") Then
                bReturn = True
            End If

        Catch ex As Exception

        End Try

        Return bReturn
    End Function

End Class
