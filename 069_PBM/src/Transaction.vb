' Builds request records for an external transaction service, writes them as "tag = value" text
' files into a request folder, then polls a response folder and parses the reply back into the
' same structure. A caller fills a Dados value and an optional product list, and AlimentaEstru
' turns them into a Comunicacao. Envia picks the request file, named after the terminal in
' s941_000, and hands it to GravaPre. VerRetorno then waits for a reply file named from the
' terminal it is given; LerRetorno parses and deletes that file, and VerStatusRet judges its
' status codes through TrataRetorno. When the TRACE setting is "S", each request and reply is also
' appended to a per-terminal log under the current directory. MontaMsg renders the same fields as
' one semicolon-separated string with a length prefix.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports Auxiliares.Publicas
Imports Almevik
''' <summary>
''' The Shared methods keep no state between calls except the _oData helper; each one takes the
''' Comunicacao it works on as a parameter.
''' </summary>
Public Class Transaction

    ''' <summary>
    ''' Holds one string per protocol tag, and is used for both requests and replies: field sNNN_MMM
    ''' maps to the tag "NNN-MMM". The request path fills only the tags AlimentaEstru sets, while
    ''' LerRetorno can also fill reply-only tags such as s009_000 and s030_000.
    ''' </summary>
    Public Structure Comunicacao
        Dim s000_000 As String
        Dim s001_000 As String
        Dim s002_000 As String
        Dim s003_000 As String
        Dim s004_000 As String
        Dim s005_000 As String
        Dim s007_000 As String
        Dim s009_000 As String
        Dim s011_000 As String
        Dim s012_000 As String
        Dim s013_000 As String
        Dim s014_000 As String
        Dim s015_000 As String
        Dim s022_000 As String
        Dim s023_000 As String
        Dim s028_000 As String
        Dim s029_000 As String
        ''' <summary>
        ''' s029_001 to s029_003 are only cleared by ZeraEstrutura here; LerRetorno gathers every
        ''' "029-" line into s029_000 instead.
        ''' </summary>
        Dim s029_001 As String
        Dim s029_002 As String
        Dim s029_003 As String
        Dim s030_000 As String
        Dim s040_000 As String
        Dim s900_000 As String
        Dim s901_000 As String
        Dim s921_000 As String
        Dim s922_000 As String
        Dim s940_000 As String
        Dim s941_000 As String
        Dim s942_000 As String
        Dim s948_000 As String
        Dim s949_000 As String
        Dim s953_000 As String
        ''' <summary>
        ''' Product records. ZeraEstrutura does not touch this list, and AlimentaEstru replaces it
        ''' only when products are passed in. LerRetorno always gives it a new list.
        ''' </summary>
        Dim strProduto As List(Of ProdComunicacao)
    End Structure

    ''' <summary>
    ''' One product entry. GravaPre writes its tags with a zero-based three-digit index and MontaMsg
    ''' with a one-based one. LerRetorno ignores the index and groups fields by the 902 line that
    ''' opens each product.
    ''' </summary>
    Public Structure ProdComunicacao
        Dim s902_000 As String
        Dim s905_000 As String
        Dim s906_000 As String
        Dim s909_000 As String
        Dim s910_000 As String
        Dim s911_000 As String
        Dim s912_000 As String
        Dim s914_000 As String
        Dim s919_000 As String
    End Structure

    ''' <summary>
    ''' Caller input for AlimentaEstru. String fields may be Nothing, because VB string comparison
    ''' treats Nothing as equal to String.Empty. sDtMov is read as a date in its first eight
    ''' characters, followed by eight more characters starting at index 9.
    ''' </summary>
    Public Structure Dados
        Dim sOperadora As String
        Dim sNsuLoja As String
        Dim sNsuAdm As String
        Dim sCnpjLoja As String
        Dim sTerminal As String
        Dim sDtMov As String
        Dim sCartao As String
        Dim sComplementar As String
        Dim sNroDocFiscal As String
        Dim sCheque As String
        Dim dVlrPagamento As Decimal
    End Structure

    ''' <summary>
    ''' Chooses the fixed header codes that AlimentaEstru writes into s000_000, s011_000, s940_000
    ''' and, for two of the values, s004_000.
    ''' </summary>
    Public Enum Procedimento
        RecuperaPreAutorizacao
        EfetivaTransacao
        ConfirmacaoTransacao
        AnulaTransacao
        PagamentoTransacao
    End Enum

    Private _frmProtador As FormPortador = New FormPortador()

    <DllImport("C:\TRNCENTR\TC32_PIN.dll", EntryPoint:="GetTrack")>
    Public Shared Function GetTrack(sbBuffer As StringBuilder, sOperadora As String) As Object
    End Function

    <DllImport("C:\TRNCENTR\TC32_cli.dll", EntryPoint:="Process")>
    Public Shared Function Process(ByRef sbBuffer As String, sOperadora As String, sTipoOper As String) As Integer
    End Function

    ''' <summary>
    ''' Used only to turn the DTA_FATURAMENTO date of drEmpresa into the extension of the trace log
    ''' name, in both GravaPre and LerRetorno.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data()

    ''' <summary>
    ''' Resets strDados, sets the header by procedure, copies each non-empty input field to its tag
    ''' and copies the products. It returns True whenever it completes. Any exception is rethrown
    ''' with a prefix, so the caller never sees False.
    ''' </summary>
    Public Shared Function AlimentaEstru(strInfo As Dados, strProduto As List(Of ProdComunicacao), tpProcedimaento As Procedimento, ByRef strDados As Comunicacao) As Boolean
        Dim bRet As Boolean
        Dim strProd As ProdComunicacao = Nothing

        Try

            bRet = False

            ' Clearing first means every tag the input does not supply stays empty, and GravaPre
            ' then leaves it out of the file.
            ZeraEstrutura(strDados)

            ' All five procedures set s940_000 to "003". PagamentoTransacao and
            ' RecuperaPreAutorizacao also set s004_000 to "REA". A value outside the enum matches
            ' no case and leaves the header empty.
            Select Case tpProcedimaento
                Case Procedimento.AnulaTransacao
                    strDados.s000_000 = "0420"
                    strDados.s011_000 = "800300"
                    strDados.s940_000 = "003"
                Case Procedimento.ConfirmacaoTransacao
                    strDados.s000_000 = "0202"
                    strDados.s011_000 = "800300"
                    strDados.s940_000 = "003"
                Case Procedimento.EfetivaTransacao
                    strDados.s000_000 = "0200"
                    strDados.s011_000 = "800300"
                    strDados.s940_000 = "003"
                Case Procedimento.PagamentoTransacao
                    strDados.s000_000 = "0200"
                    strDados.s011_000 = "900300"
                    strDados.s940_000 = "003"
                    strDados.s004_000 = "REA"
                Case Procedimento.RecuperaPreAutorizacao
                    strDados.s000_000 = "0100"
                    strDados.s011_000 = "800500"
                    strDados.s940_000 = "003"
                    strDados.s004_000 = "REA"
            End Select

            ' Because Nothing compares equal to String.Empty in VB, unset input fields are skipped
            ' here without raising.
            If strInfo.sNsuLoja <> String.Empty Then strDados.s001_000 = strInfo.sNsuLoja

            If strInfo.sNroDocFiscal <> String.Empty Then strDados.s002_000 = strInfo.sNroDocFiscal

            ' Both separators are removed so the amount becomes digits only, whatever the
            ' culture's decimal mark. The amount is formatted with two decimals first, so 12,
            ' 12.5 and 12.50 become "1200", "1250" and "1250".
            If strInfo.dVlrPagamento > 0 Then strDados.s003_000 = strInfo.dVlrPagamento.ToString("0.00").Replace(".", "").Replace(",", "")

            ' The cheque text is copied as given. GravaPre and MontaMsg later pass it to PadL with
            ' width 70.
            If strInfo.sCheque <> String.Empty Then strDados.s005_000 = strInfo.sCheque

            If strInfo.sNsuAdm <> String.Empty Then strDados.s012_000 = strInfo.sNsuAdm

            ' The card goes to s953_000 only when no s012_000 was set, which means only when
            ' sNsuAdm was empty. A card of only spaces is ignored, but a card that has content is
            ' stored untrimmed.
            If Not strInfo.sCartao Is Nothing Then
                If strInfo.sCartao.Trim <> String.Empty Then
                    If (strDados.s012_000 Is Nothing) OrElse (strDados.s012_000 = String.Empty) Then strDados.s953_000 = strInfo.sCartao
                End If
            End If

            ' For a value shaped like "12345678 abcdefgh", tag 022 gets "12345678". The next line
            ' gives tag 023 the eight characters from index 9, which skips the separator at index
            ' 8.
            If strInfo.sDtMov <> String.Empty AndAlso strInfo.sDtMov.Length >= 8 Then strDados.s022_000 = strInfo.sDtMov.Substring(0, 8)

            If strInfo.sDtMov <> String.Empty AndAlso strInfo.sDtMov.Length >= 16 Then strDados.s023_000 = strInfo.sDtMov.Substring(9, 8)

            ' The copies from here on go straight to their tags. GravaPre decides the widths and
            ' the order later.
            If strInfo.sOperadora <> String.Empty Then strDados.s040_000 = strInfo.sOperadora

            If strInfo.sTerminal <> String.Empty Then strDados.s941_000 = strInfo.sTerminal

            If strInfo.sCnpjLoja <> String.Empty Then strDados.s942_000 = strInfo.sCnpjLoja

            If strInfo.sComplementar <> String.Empty Then strDados.s949_000 = strInfo.sComplementar

            ' With products, s900_000 is "1" for more than 12 entries and "0" otherwise, and
            ' s901_000 holds the count. For example, 3 products give "0" and "3"; 13 products give
            ' "1" and "13".
            If Not strProduto Is Nothing AndAlso strProduto.Count > 0 Then
                strDados.strProduto = New List(Of ProdComunicacao)

                If strProduto.Count > 12 Then
                    strDados.s900_000 = "1"
                Else
                    strDados.s900_000 = "0"
                End If
                strDados.s901_000 = objSTR.PadL(CStr(strProduto.Count), 2, " "c).Trim

                ' strProd is a structure that is reused across passes. Each of its nine fields is
                ' reassigned every time, so nothing from the previous product carries over. Add
                ' stores a copy of the structure.
                For iCont As Integer = 0 To strProduto.Count - 1
                    ' Each field is copied when it has text and set to String.Empty otherwise, so
                    ' GravaPre and MontaMsg can test the copied fields without hitting Nothing.
                    If (Not strProduto.Item(iCont).s902_000 Is Nothing) AndAlso (strProduto.Item(iCont).s902_000 <> String.Empty) Then
                        strProd.s902_000 = strProduto.Item(iCont).s902_000
                    Else
                        strProd.s902_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s905_000 Is Nothing) AndAlso (strProduto.Item(iCont).s905_000 <> String.Empty) Then
                        strProd.s905_000 = strProduto.Item(iCont).s905_000
                    Else
                        strProd.s905_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s906_000 Is Nothing) AndAlso (strProduto.Item(iCont).s906_000 <> String.Empty) Then
                        strProd.s906_000 = strProduto.Item(iCont).s906_000
                    Else
                        strProd.s906_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s909_000 Is Nothing) AndAlso (strProduto.Item(iCont).s909_000 <> String.Empty) Then
                        strProd.s909_000 = strProduto.Item(iCont).s909_000
                    Else
                        strProd.s909_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s910_000 Is Nothing) AndAlso (strProduto.Item(iCont).s910_000 <> String.Empty) Then
                        strProd.s910_000 = strProduto.Item(iCont).s910_000
                    Else
                        strProd.s910_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s911_000 Is Nothing) AndAlso (strProduto.Item(iCont).s911_000 <> String.Empty) Then
                        strProd.s911_000 = strProduto.Item(iCont).s911_000
                    Else
                        strProd.s911_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s912_000 Is Nothing) AndAlso (strProduto.Item(iCont).s912_000 <> String.Empty) Then
                        strProd.s912_000 = strProduto.Item(iCont).s912_000
                    Else
                        strProd.s912_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s914_000 Is Nothing) AndAlso (strProduto.Item(iCont).s914_000 <> String.Empty) Then
                        strProd.s914_000 = strProduto.Item(iCont).s914_000
                    Else
                        strProd.s914_000 = String.Empty
                    End If

                    If (Not strProduto.Item(iCont).s919_000 Is Nothing) AndAlso (strProduto.Item(iCont).s919_000 <> String.Empty) Then
                        strProd.s919_000 = strProduto.Item(iCont).s919_000
                    Else
                        strProd.s919_000 = String.Empty
                    End If

                    strDados.strProduto.Add(strProd)
                Next
            Else
                ' With no products, s900_000 is set to "0", except for AnulaTransacao. There it
                ' stays empty, and GravaPre writes no 900 line.
                If tpProcedimaento <> Procedimento.AnulaTransacao Then strDados.s900_000 = "0"
            End If

            bRet = True
        Catch ex As Exception
            ' Only the original message text is passed on, prefixed with the label; the original
            ' exception object is not attached.
            Throw New Exception("Erro AlimentaEstPre" & vbCrLf & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Writes the request for strDados into the configured request folder. It returns False when
    ''' the folder does not exist, and otherwise returns whatever GravaPre returns.
    ''' </summary>
    Public Shared Function Envia(wTela As IWin32Window, strDados As Comunicacao) As Boolean
        Dim bRet As Boolean
        Dim sPath As String = New String(String.Empty)
        Dim sTrace As String = New String(String.Empty)

        Try
            bRet = False

            ' These two values are passed, already set, to ProPublicas.Configuracao under section
            ' TRANSACTION with keys ENVIO and TRACE. The values they hold after the calls are the
            ' ones used.
            sPath = "C:\TRNCENTR\REQ\"
            sTrace = "N"
            ProPublicas.Configuracao(wTela, "TRANSACTION", "ENVIO", sPath, ProPublicas.ConfiguracaoEnum.Convencional, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(wTela, "TRANSACTION", "TRACE", sTrace, ProPublicas.ConfiguracaoEnum.Convencional, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ' The file name is appended directly to sPath after this call, so sPath must end up as
            ' a folder prefix.
            objAUX.AjeitaPath(sPath, "\")

            ' When the folder is missing, the user is warned, False is returned and no file is
            ' written.
            If Not Directory.Exists(sPath) Then
                MessageBox.Show(wTela, "Caminho " & sPath & " Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                bRet = False
                Return bRet
            End If

            ' The request file name comes from s941_000 through PadL with width 7 and "0", plus
            ' ".001". VerRetorno builds the reply name with the same expression from its sTerminal
            ' argument, so both must carry the same terminal value.
            sPath = sPath & objSTR.PadL(strDados.s941_000, 7, "0"c) & ".001"

            ' Tracing is turned on only by the setting "S", in either case. Any other value,
            ' including the "N" set above, turns it off.
            bRet = GravaPre(sPath, strDados, sTrace.ToUpper = "S")
        Catch ex As Exception
            Throw New Exception("Erro Envia" & vbCrLf & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Writes each non-empty field of strDados as a "NNN-MMM = value" line, in a fixed order that
    ''' does not follow tag number, then the product lines. It replaces any file already there and
    ''' returns True only when at least one line was produced.
    ''' </summary>
    Private Shared Function GravaPre(sArquivo As String, strDados As Comunicacao, bTrace As Boolean) As Boolean
        Dim bRet As Boolean
        Dim sValor As String = New String(String.Empty)
        Dim sPos As String = New String(String.Empty)
        Dim sTrace As String = New String(String.Empty)
        Dim oStream As StreamWriter = Nothing
        Dim sb As New StringBuilder

        Try
            bRet = False

            ' Each header value is passed to PadL with a width that differs per tag, then trimmed,
            ' and is written only when non-empty.
            If (Not strDados.s000_000 Is Nothing) AndAlso (strDados.s000_000 <> String.Empty) Then sb.AppendLine("000-000 = " & objSTR.PadL(strDados.s000_000, 4, " "c).Trim)

            If (Not strDados.s011_000 Is Nothing) AndAlso (strDados.s011_000 <> String.Empty) Then sb.AppendLine("011-000 = " & objSTR.PadL(strDados.s011_000, 6, " "c).Trim)

            ' For NSU values that are longer than six characters after trimming: when the value
            ' starts with "0", the zero is dropped and the next six characters are kept. For
            ' example, "0123456" becomes "123456", and "01234567" also becomes "123456". Other
            ' long values go through PadR with width 6 untrimmed. Values of six characters or
            ' fewer go through PadR after trimming.
            If (Not strDados.s001_000 Is Nothing) AndAlso (strDados.s001_000 <> String.Empty) Then
                If strDados.s001_000.Trim.Length > 6 Then
                    If strDados.s001_000.Trim.Substring(0, 1) = "0" Then
                        sb.AppendLine("001-000 = " & strDados.s001_000.Trim.Substring(1, 6))
                    Else
                        sb.AppendLine("001-000 = " & objSTR.PadR(strDados.s001_000, 6, " "c).Trim)
                    End If
                Else
                    sb.AppendLine("001-000 = " & objSTR.PadR(strDados.s001_000.Trim, 6, " "c).Trim)
                End If
            End If

            If (Not strDados.s040_000 Is Nothing) AndAlso (strDados.s040_000 <> String.Empty) Then sb.AppendLine("040-000 = " & objSTR.PadL(strDados.s040_000, 20, " "c).Trim)

            If (Not strDados.s012_000 Is Nothing) AndAlso (strDados.s012_000 <> String.Empty) Then sb.AppendLine("012-000 = " & objSTR.PadL(strDados.s012_000, 12, " "c).Trim)

            If (Not strDados.s940_000 Is Nothing) AndAlso (strDados.s940_000 <> String.Empty) Then sb.AppendLine("940-000 = " & objSTR.PadL(strDados.s940_000, 3, " "c).Trim)

            If (Not strDados.s942_000 Is Nothing) AndAlso (strDados.s942_000 <> String.Empty) Then sb.AppendLine("942-000 = " & objSTR.PadL(strDados.s942_000, 15, " "c).Trim)

            If (Not strDados.s941_000 Is Nothing) AndAlso (strDados.s941_000 <> String.Empty) Then sb.AppendLine("941-000 = " & objSTR.PadL(strDados.s941_000, 8, " "c).Trim)

            ' A time longer than six characters has its colons removed, so "12:34:56" becomes
            ' "123456". A value already six characters or shorter is written as it is, after PadL
            ' and Trim.
            If (Not strDados.s023_000 Is Nothing) AndAlso (strDados.s023_000 <> String.Empty) Then
                sValor = strDados.s023_000
                If sValor.Length > 6 Then sValor = sValor.Replace(":", "").Trim
                sb.AppendLine("023-000 = " & objSTR.PadL(sValor, 6, " "c).Trim)
            End If

            ' A value of 5 to 8 characters keeps only the four characters from index 4, so
            ' "12345678" is written as "5678". Values of four characters or fewer, or longer than
            ' eight, are passed to PadL unchanged.
            If (Not strDados.s022_000 Is Nothing) AndAlso (strDados.s022_000 <> String.Empty) Then
                sValor = strDados.s022_000
                If sValor.Length > 4 AndAlso sValor.Length <= 8 Then sValor = sValor.Substring(4, 4)
                sb.AppendLine("022-000 = " & objSTR.PadL(sValor, 4, " "c).Trim)
            End If

            ' Card data longer than 200 characters is passed to PadL with width 200. Shorter data
            ' is only trimmed.
            If (Not strDados.s953_000 Is Nothing) AndAlso (strDados.s953_000 <> String.Empty) Then
                If strDados.s953_000.Length > 200 Then
                    sb.AppendLine("953-000 = " & objSTR.PadL(strDados.s953_000, 200, " "c).Trim)
                Else
                    sb.AppendLine("953-000 = " & strDados.s953_000.Trim)
                End If
            End If

            If (Not strDados.s002_000 Is Nothing) AndAlso (strDados.s002_000 <> String.Empty) Then sb.AppendLine("002-000 = " & objSTR.PadL(strDados.s002_000, 10, " "c).Trim)

            ' s003_000 holds the amount as digits only, since AlimentaEstru stripped the
            ' separators. Here it goes through PadL with width 12 and spaces.
            If (Not strDados.s003_000 Is Nothing) AndAlso (strDados.s003_000 <> String.Empty) Then sb.AppendLine("003-000 = " & objSTR.PadL(strDados.s003_000, 12, " "c).Trim)

            If (Not strDados.s005_000 Is Nothing) AndAlso (strDados.s005_000 <> String.Empty) Then sb.AppendLine("005-000 = " & objSTR.PadL(strDados.s005_000, 70, " "c).Trim)

            If (Not strDados.s004_000 Is Nothing) AndAlso (strDados.s004_000 <> String.Empty) Then sb.AppendLine("004-000 = " & objSTR.PadL(strDados.s004_000, 3, " "c).Trim)

            If (Not strDados.s949_000 Is Nothing) AndAlso (strDados.s949_000 <> String.Empty) Then sb.AppendLine("949-000 = " & objSTR.PadL(strDados.s949_000, 999, " "c).Trim)

            ' The 900 and 901 lines appear only when AlimentaEstru set them, so an annulment
            ' without products has neither.
            If (Not strDados.s900_000 Is Nothing) AndAlso (strDados.s900_000 <> String.Empty) Then sb.AppendLine("900-000 = " & objSTR.PadL(strDados.s900_000, 1, " "c).Trim)

            If (Not strDados.s901_000 Is Nothing) AndAlso (strDados.s901_000 <> String.Empty) Then sb.AppendLine("901-000 = " & objSTR.PadL(strDados.s901_000, 2, " "c).Trim)

            ' Products get a zero-based three-digit index, so the first product writes "902-000"
            ' and the second "902-001". Within each product the fields come out in the order 902,
            ' 906, 905, 909, 910, 911, 912, 914, 919.
            If Not strDados.strProduto Is Nothing Then
                For iCont As Integer = 0 To strDados.strProduto.Count - 1
                    Dim prProd As ProdComunicacao = strDados.strProduto.Item(iCont)

                    If (Not prProd.s902_000 Is Nothing) AndAlso (prProd.s902_000 <> String.Empty) Then sb.AppendLine("902-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s902_000, 13, " "c).Trim)

                    If (Not prProd.s906_000 Is Nothing) AndAlso (prProd.s906_000 <> String.Empty) Then sb.AppendLine("906-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s906_000, 1, " "c).Trim)

                    If (Not prProd.s905_000 Is Nothing) AndAlso (prProd.s905_000 <> String.Empty) Then sb.AppendLine("905-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s905_000, 3, " "c).Trim)

                    If (Not prProd.s909_000 Is Nothing) AndAlso (prProd.s909_000 <> String.Empty) Then sb.AppendLine("909-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s909_000, 5, " "c).Trim)

                    If (Not prProd.s910_000 Is Nothing) AndAlso (prProd.s910_000 <> String.Empty) Then sb.AppendLine("910-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s910_000, 7, " "c).Trim)

                    If (Not prProd.s911_000 Is Nothing) AndAlso (prProd.s911_000 <> String.Empty) Then sb.AppendLine("911-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s911_000, 7, " "c).Trim)

                    If (Not prProd.s912_000 Is Nothing) AndAlso (prProd.s912_000 <> String.Empty) Then sb.AppendLine("912-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s912_000, 7, " "c).Trim)

                    If (Not prProd.s914_000 Is Nothing) AndAlso (prProd.s914_000 <> String.Empty) Then sb.AppendLine("914-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s914_000, 16, " "c).Trim)

                    If (Not prProd.s919_000 Is Nothing) AndAlso (prProd.s919_000 <> String.Empty) Then sb.AppendLine("919-" & objSTR.PadL(CStr(iCont), 3, "0"c) & " = " & objSTR.PadL(prProd.s919_000, 2, " "c).Trim)
                Next
            End If

            ' An existing file is deleted first because FileMode.OpenOrCreate does not truncate.
            ' Without the delete, a shorter request would leave the tail of an older one in the
            ' file. Encoding.ASCII writes any non-ASCII character as "?".
            If sb.ToString.Trim <> String.Empty Then
                If File.Exists(sArquivo) Then File.Delete(sArquivo)

                oStream = New StreamWriter(New FileStream(sArquivo, FileMode.OpenOrCreate), Encoding.ASCII)
                oStream.WriteLine(sb.ToString())
                ' The stream is closed here so the file is complete before the trace step. The
                ' Finally block closes it again only if something failed after it was reopened,
                ' and closing twice does no harm.
                oStream.Close()

                oStream.Dispose()

                ' The trace log sits in a "Transaction" folder under the current directory. It is
                ' named from the terminal padded to seven characters and an extension built from
                ' the DTA_FATURAMENTO date of drEmpresa, and it is opened for append when it
                ' exists. Each entry is a label line with the request path, the request text and a
                ' blank line.
                If bTrace Then
                    sTrace = CurDir() & "\Transaction\"
                    If Not Directory.Exists(sTrace) Then Directory.CreateDirectory(sTrace)
                    sTrace = sTrace & objSTR.PadL(strDados.s941_000, 7, "0"c) & "." & _oData.ConvData(_oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))), "T"c)

                    If File.Exists(sTrace) Then
                        oStream = New StreamWriter(New FileStream(sTrace, FileMode.Append), Encoding.Default)
                    Else
                        oStream = New StreamWriter(New FileStream(sTrace, FileMode.Create), Encoding.Default)
                    End If
                    oStream.WriteLine("FenreLix (" & sArquivo & ")")
                    oStream.WriteLine(sb.ToString)
                    oStream.WriteLine()
                    oStream.Close()
                    oStream.Dispose()

                End If

                ' True is reached only after the request file was written, whether or not a trace
                ' entry was added.
                bRet = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro MontaMsg" & vbCrLf & ex.Message)
        Finally
            If Not oStream Is Nothing Then
                oStream.Close()
                oStream.Dispose()
            End If
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Parses a reply file into strDados, copies it to the trace log when asked, and deletes it. It
    ''' returns False only when the file does not exist; a parse or I/O failure is rethrown instead.
    ''' Each non-blank line must hold at least ten characters, as "NNN-MMM = ", before its value.
    ''' </summary>
    Private Shared Function LerRetorno(sArquivo As String, ByRef strDados As Comunicacao, sTerminal As String, bTrace As Boolean) As Boolean
        Dim bRet As Boolean
        Dim oStreamReader As StreamReader = Nothing
        Dim oStreamWriter As StreamWriter = Nothing
        Dim sReg As String = New String(String.Empty)
        Dim sTag As String = New String(String.Empty)
        Dim sValor As String = New String(String.Empty)
        Dim sNomeArq As String = New String(String.Empty)
        Dim prProd As New ProdComunicacao
        Dim bAddProd As Boolean = False

        Try
            bRet = False

            If File.Exists(sArquivo) Then
                ' The file is read with Encoding.Default, while requests are written as ASCII.
                oStreamReader = New StreamReader(New FileStream(sArquivo, FileMode.Open), Encoding.Default)

                ' A new list is made on every call, so strProduto holds only the products from
                ' this reply.
                strDados.strProduto = New List(Of ProdComunicacao)

                While Not oStreamReader.EndOfStream
                    sReg = oStreamReader.ReadLine

                    ' Blank lines are skipped before any substring is taken, so they never raise.
                    If sReg.Trim = String.Empty Then Continue While
                    ' The tag is the first seven characters, and the value is everything from
                    ' index 10, after the fixed "NNN-MMM = " prefix.
                    sTag = sReg.Substring(0, 7)
                    sValor = sReg.Substring(10, sReg.Length - 10)

                    ' A product is open from its 902 line until a 919 line, the next 902 line, or
                    ' any non-product tag. Whichever comes first adds it to the list. A product
                    ' still open when the file ends is added after the last line.
                    If bAddProd Then
                        If sTag.Substring(0, 4) <> "902-" AndAlso sTag.Substring(0, 4) <> "905-" AndAlso sTag.Substring(0, 4) <> "906-" AndAlso sTag.Substring(0, 4) <> "909-" AndAlso sTag.Substring(0, 4) <> "910-" AndAlso sTag.Substring(0, 4) <> "911-" AndAlso sTag.Substring(0, 4) <> "912-" AndAlso sTag.Substring(0, 4) <> "914-" AndAlso sTag.Substring(0, 4) <> "919-" Then
                            strDados.strProduto.Add(prProd)
                            bAddProd = False
                        End If
                    End If

                    ' Tags are matched on their first four characters, so the index part is
                    ' ignored and a later line with the same code overwrites an earlier one.
                    ' Unknown codes are dropped.
                    Select Case sTag.Substring(0, 4)
                        Case "000-"
                            strDados.s000_000 = sValor
                        Case "001-"
                            strDados.s001_000 = sValor
                        Case "002-"
                            strDados.s002_000 = sValor
                        Case "003-"
                            strDados.s003_000 = sValor
                        Case "004-"
                            strDados.s004_000 = sValor
                        Case "005-"
                            strDados.s005_000 = sValor
                        Case "007-"
                            strDados.s007_000 = sValor
                        Case "009-"
                            strDados.s009_000 = sValor
                        Case "011-"
                            strDados.s011_000 = sValor
                        Case "012-"
                            strDados.s012_000 = sValor
                        Case "013-"
                            strDados.s013_000 = sValor
                        Case "014-"
                            strDados.s014_000 = sValor
                        Case "015-"
                            strDados.s015_000 = sValor
                        Case "022-"
                            strDados.s022_000 = sValor
                        Case "023-"
                            strDados.s023_000 = sValor
                        Case "028-"
                            strDados.s028_000 = sValor
                        Case "029-"
                            ' "029-000" restarts the text, and every 029 line is then appended
                            ' with CRLF. For example, lines "029-000 = A" and "029-001 = B" give
                            ' "A" + CRLF + "B" + CRLF.
                            If sTag = "029-000" Then strDados.s029_000 = String.Empty
                            strDados.s029_000 &= sValor & vbCrLf
                        Case "030-"
                            strDados.s030_000 = sValor
                        Case "040-"
                            strDados.s040_000 = sValor
                        Case "900-"
                            strDados.s900_000 = sValor
                        Case "901-"
                            strDados.s901_000 = sValor
                        Case "902-"
                            ' A new 902 line first stores the product still open, then starts a
                            ' fresh one. This way two products without a 919 between them both
                            ' reach the list.
                            If bAddProd Then strDados.strProduto.Add(prProd)
                            prProd = New ProdComunicacao
                            prProd.s902_000 = sValor
                            bAddProd = True
                        Case "905-"
                            prProd.s905_000 = sValor
                        Case "906-"
                            prProd.s906_000 = sValor
                        Case "909-"
                            prProd.s909_000 = sValor
                        Case "910-"
                            prProd.s910_000 = sValor
                        Case "911-"
                            prProd.s911_000 = sValor
                        Case "912-"
                            prProd.s912_000 = sValor
                        Case "914-"
                            prProd.s914_000 = sValor
                        Case "919-"
                            prProd.s919_000 = sValor
                            ' 919 closes the product. Product fields that arrive after it and
                            ' before the next 902 change only prProd, which is not added again, so
                            ' they are lost.
                            strDados.strProduto.Add(prProd)
                            bAddProd = False
                        Case "921-"
                            strDados.s921_000 = sValor
                        Case "922-"
                            strDados.s922_000 = sValor
                        Case "940-"
                            strDados.s940_000 = sValor
                        Case "941-"
                            strDados.s941_000 = sValor
                        Case "942-"
                            strDados.s942_000 = sValor
                        Case "948-"
                            strDados.s948_000 = sValor
                        Case "949-"
                            strDados.s949_000 = sValor
                        Case "953-"
                            strDados.s953_000 = sValor
                    End Select

                End While

                If bAddProd Then
                    strDados.strProduto.Add(prProd)
                    bAddProd = False
                End If

                ' The reader is closed before the file is opened again for the trace and before it
                ' is deleted, because both need the file free.
                oStreamReader.Close()
                oStreamReader.Dispose()

                ' The trace copies the raw reply text, not the parsed fields, into the same
                ' per-terminal log that GravaPre uses, here written as ASCII.
                If bTrace Then
                    oStreamReader = New StreamReader(New FileStream(sArquivo, FileMode.Open), Encoding.Default)

                    sNomeArq = CurDir() & "\Transaction\"
                    If Not Directory.Exists(sNomeArq) Then Directory.CreateDirectory(sNomeArq)
                    sNomeArq = sNomeArq & objSTR.PadL(sTerminal, 7, "0"c) & "." & _oData.ConvData(_oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))), "T"c)

                    If File.Exists(sNomeArq) Then
                        oStreamWriter = New StreamWriter(New FileStream(sNomeArq, FileMode.Append), Encoding.ASCII)
                    Else
                        oStreamWriter = New StreamWriter(New FileStream(sNomeArq, FileMode.Create), Encoding.ASCII)
                    End If
                    oStreamWriter.WriteLine("Transaction (" & sArquivo & ")")
                    oStreamWriter.WriteLine(oStreamReader.ReadToEnd)
                    oStreamWriter.WriteLine()
                    oStreamWriter.Close()
                    oStreamWriter.Dispose()

                    oStreamReader.Close()
                    oStreamReader.Dispose()
                End If

                ' The reply is deleted only after a full parse, so the next poll cannot read it
                ' twice. If parsing throws, the file stays in place.
                File.Delete(sArquivo)

                bRet = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro LerRetorno" & vbCrLf & ex.Message)
        Finally
            ' This cleanup matters when an exception leaves a stream open. On the normal path both
            ' streams were already closed, and closing them again does no harm.
            If Not oStreamReader Is Nothing Then
                oStreamReader.Close()
                oStreamReader.Dispose()
            End If
            If Not oStreamWriter Is Nothing Then
                oStreamWriter.Close()
                oStreamWriter.Dispose()
            End If
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Renders strDados as one string of "NNN-MMM = value;" items, prefixed with a four-character
    ''' length. strDados is a structure passed ByVal, so the reassignments below change only the
    ''' local copy. Unlike GravaPre, the 900 item is always present, set to "0" when empty, and the
    ''' amount is padded with "0" and not trimmed.
    ''' </summary>
    Private Function MontaMsg(strDados As Comunicacao) As StringBuilder
        Dim sValor As String = New String(String.Empty)

        Try
            MontaMsg = New StringBuilder

            If (Not strDados.s000_000 Is Nothing) AndAlso (strDados.s000_000 <> String.Empty) Then
                ' A value longer than the width is passed to PadL before it is trimmed and
                ' appended. The same pattern repeats for each header tag below.
                If strDados.s000_000.Trim.Length > 4 Then strDados.s000_000 = objSTR.PadL(strDados.s000_000, 4, " "c)
                MontaMsg.Append("000-000 = " & strDados.s000_000.Trim & ";")
            End If
            If (Not strDados.s011_000 Is Nothing) AndAlso (strDados.s011_000 <> String.Empty) Then
                If strDados.s011_000.Trim.Length > 6 Then strDados.s011_000 = objSTR.PadL(strDados.s011_000, 6, " "c)
                MontaMsg.Append("011-000 = " & strDados.s011_000.Trim & ";")
            End If
            If (Not strDados.s001_000 Is Nothing) AndAlso (strDados.s001_000 <> String.Empty) Then
                If strDados.s001_000.Trim.Length > 6 Then strDados.s001_000 = objSTR.PadL(strDados.s001_000, 6, " "c)
                MontaMsg.Append("001-000 = " & strDados.s001_000.Trim & ";")
            End If
            If (Not strDados.s040_000 Is Nothing) AndAlso (strDados.s040_000 <> String.Empty) Then
                If strDados.s040_000.Trim.Length > 20 Then strDados.s040_000 = objSTR.PadL(strDados.s040_000, 20, " "c)
                MontaMsg.Append("040-000 = " & strDados.s040_000.Trim & ";")
            End If
            If (Not strDados.s012_000 Is Nothing) AndAlso (strDados.s012_000 <> String.Empty) Then
                If strDados.s012_000.Trim.Length > 12 Then strDados.s012_000 = objSTR.PadL(strDados.s012_000, 12, " "c)
                MontaMsg.Append("012-000 = " & strDados.s012_000.Trim & ";")
            End If
            If (Not strDados.s940_000 Is Nothing) AndAlso (strDados.s940_000 <> String.Empty) Then
                If strDados.s940_000.Trim.Length > 3 Then strDados.s940_000 = objSTR.PadL(strDados.s940_000, 3, " "c)
                MontaMsg.Append("940-000 = " & strDados.s940_000.Trim & ";")
            End If
            If (Not strDados.s942_000 Is Nothing) AndAlso (strDados.s942_000 <> String.Empty) Then
                If strDados.s942_000.Trim.Length > 15 Then strDados.s942_000 = objSTR.PadL(strDados.s942_000, 15, " "c)
                MontaMsg.Append("942-000 = " & strDados.s942_000.Trim & ";")
            End If
            If (Not strDados.s941_000 Is Nothing) AndAlso (strDados.s941_000 <> String.Empty) Then
                If strDados.s941_000.Trim.Length > 8 Then strDados.s941_000 = objSTR.PadL(strDados.s941_000, 8, " "c)
                MontaMsg.Append("941-000 = " & strDados.s941_000.Trim & ";")
            End If
            If (Not strDados.s023_000 Is Nothing) AndAlso (strDados.s023_000 <> String.Empty) Then
                sValor = strDados.s023_000
                If sValor.Length > 6 Then sValor = sValor.Replace(":", "").Trim
                MontaMsg.Append("023-000 = " & objSTR.PadL(sValor, 6, " "c).Trim & ";")
            End If
            If (Not strDados.s022_000 Is Nothing) AndAlso (strDados.s022_000 <> String.Empty) Then
                sValor = strDados.s022_000
                If sValor.Length > 4 AndAlso sValor.Length <= 8 Then sValor = sValor.Substring(4, 4)
                MontaMsg.Append("022-000 = " & objSTR.PadL(sValor, 4, " "c).Trim & ";")
            End If
            If (Not strDados.s953_000 Is Nothing) AndAlso (strDados.s953_000 <> String.Empty) Then
                If strDados.s953_000.Trim.Length > 200 Then strDados.s953_000 = objSTR.PadL(strDados.s953_000, 200, " "c)
                MontaMsg.Append("953-000 = " & strDados.s953_000.Trim & ";")
            End If
            If (Not strDados.s004_000 Is Nothing) AndAlso (strDados.s004_000 <> String.Empty) Then MontaMsg.Append("004-000 = " & objSTR.PadL(strDados.s004_000, 3, " "c).Trim & ";")
            If (Not strDados.s003_000 Is Nothing) AndAlso (strDados.s003_000 <> String.Empty) Then MontaMsg.Append("003-000 = " & objSTR.PadL(strDados.s003_000, 12, "0"c) & ";")
            If (Not strDados.s002_000 Is Nothing) AndAlso (strDados.s002_000 <> String.Empty) Then
                If strDados.s002_000.Trim.Length > 10 Then strDados.s002_000 = objSTR.PadL(strDados.s002_000, 10, " "c)
                MontaMsg.Append("002-000 = " & strDados.s002_000.Trim & ";")
            End If
            If (Not strDados.s005_000 Is Nothing) AndAlso (strDados.s005_000 <> String.Empty) Then
                If strDados.s005_000.Trim.Length > 70 Then strDados.s005_000 = objSTR.PadL(strDados.s005_000, 70, " "c)
                MontaMsg.Append("005-000 = " & strDados.s005_000.Trim & ";")
            End If
            If (Not strDados.s949_000 Is Nothing) AndAlso (strDados.s949_000 <> String.Empty) Then
                If strDados.s949_000.Trim.Length > 999 Then strDados.s949_000 = objSTR.PadL(strDados.s949_000, 999, " "c)
                MontaMsg.Append("949-000 = " & strDados.s949_000.Trim & ";")
            End If

            If (Not strDados.s900_000 Is Nothing) AndAlso (strDados.s900_000 <> String.Empty) Then
                MontaMsg.Append("900-000 = " & objSTR.PadL(strDados.s900_000, 1, " "c).Trim & ";")
            Else
                MontaMsg.Append("900-000 = 0;")
            End If
            If (Not strDados.s901_000 Is Nothing) AndAlso (strDados.s901_000 <> String.Empty) Then MontaMsg.Append("901-000 = " & objSTR.PadL(strDados.s901_000, 2, "0"c).Trim & ";")

            If Not strDados.strProduto Is Nothing Then
                For iCont As Integer = 0 To strDados.strProduto.Count - 1
                    Dim prProd As ProdComunicacao = strDados.strProduto.Item(iCont)

                    ' Products are numbered by appending iCont + 1 after "00", so the first
                    ' product writes "902-001". Only six product fields are included here.
                    If (Not prProd.s902_000 Is Nothing) AndAlso (prProd.s902_000 <> String.Empty) Then MontaMsg.Append("902-00" & CStr(iCont + 1) & " = " & objSTR.PadL(prProd.s902_000, 13, " "c).Trim & ";")

                    If (Not prProd.s906_000 Is Nothing) AndAlso (prProd.s906_000 <> String.Empty) Then MontaMsg.Append("906-00" & CStr(iCont + 1) & " = " & objSTR.PadL(prProd.s906_000, 1, " "c).Trim & ";")

                    If (Not prProd.s905_000 Is Nothing) AndAlso (prProd.s905_000 <> String.Empty) Then MontaMsg.Append("905-00" & CStr(iCont + 1) & " = " & objSTR.PadL(prProd.s905_000, 3, " "c).Trim & ";")

                    If (Not prProd.s910_000 Is Nothing) AndAlso (prProd.s910_000 <> String.Empty) Then MontaMsg.Append("910-00" & CStr(iCont + 1) & " = " & objSTR.PadL(prProd.s910_000, 7, " "c).Trim & ";")

                    If (Not prProd.s911_000 Is Nothing) AndAlso (prProd.s911_000 <> String.Empty) Then MontaMsg.Append("911-00" & CStr(iCont + 1) & " = " & objSTR.PadL(prProd.s911_000, 7, " "c).Trim & ";")

                    If (Not prProd.s914_000 Is Nothing) AndAlso (prProd.s914_000 <> String.Empty) Then MontaMsg.Append("914-00" & CStr(iCont + 1) & " = " & objSTR.PadL(prProd.s914_000, 16, " "c).Trim & ";")

                Next
            End If

            ' The prefix counts the body plus the four prefix characters. For a 30-character body,
            ' the number 34 is padded with "0" to four characters and placed in front.
            If MontaMsg.ToString.Trim <> String.Empty Then
                sValor = MontaMsg.ToString
                MontaMsg.Clear()
                sValor = objSTR.PadL(CStr(sValor.Length + 4), 4, "0"c) & sValor
                MontaMsg.Append(sValor)
            End If
        Catch ex As Exception
            Throw New Exception("Erro MontaMsg" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps a status code to success and a message. "V" judges the whole reply and "P" judges one
    ''' product, with sCodProd used in the refusal text. sRetorno is overwritten only when a message
    ''' applies; codes without a case, such as 10 to 20, 36 to 40 or negative codes, return False
    ''' and leave it unchanged.
    ''' </summary>
    Private Shared Function TrataRetorno(iRetorno As Integer, ByRef sRetorno As String, sTipo As String, sCodProd As String) As Boolean
        Dim bRet As Boolean

        Try
            bRet = False
            If sTipo = "V" Then
                Select Case iRetorno
                    Case 0 To 9 '0=OK 1 A 9 Advertência
                        bRet = True
                    Case 21
                        sRetorno = "Solicitação Dados Complementares de Portador."
                    Case 22 To 24
                        sRetorno = "Pré-Autorização não encontrada – Informações Inválidas."
                    Case 25 To 29
                        ' Codes 25 to 29 count as success but still give a message, so
                        ' VerStatusRet shows a box even on a successful reply.
                        sRetorno = "Iniciado um processo de autorização direta."
                        bRet = True
                    Case 30 To 35
                        sRetorno = "Processamento recusado!"
                    Case Is > 40
                        sRetorno = "Processamento recusado!"
                End Select
            ElseIf sTipo = "P" Then
                Select Case iRetorno
                    Case 0 To 9 '0=OK 1 A 9 Advertência
                        bRet = True
                    Case 21
                        sRetorno = "Solicitação Dados Complementares de Portador."
                    ' For products, only 0 to 9 succeed. Code 21 and any code above 40 give a
                    ' message; the others fail without one.
                    Case Is > 40
                        sRetorno = "Produto " & sCodProd & " Recusado"
                End Select
            End If
        Catch ex As Exception
            Throw New Exception("Erro AlimentaEstPre" & vbCrLf & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Judges the parsed reply and shows any messages it collects. Convert.ToInt32 returns 0 for a
    ''' Nothing string, so a reply with no 009 line counts as success. An empty or non-numeric value
    ''' raises and is rethrown.
    ''' </summary>
    Private Shared Function VerStatusRet(wTela As IWin32Window, strRet As Comunicacao) As Boolean
        Dim bRet As Boolean
        Dim sMsg As String = New String(String.Empty)
        Dim sProd As String = New String(String.Empty)

        Try
            bRet = False

            bRet = TrataRetorno(Convert.ToInt32(strRet.s009_000), sMsg, "V", String.Empty)
            ' When the reply carries 030 text, that text is added and the products are not
            ' checked. Otherwise every product with a 919 code is judged: the first product with a
            ' message turns the result to False, and every product message is collected.
            If Not strRet.s030_000 Is Nothing AndAlso strRet.s030_000 <> String.Empty Then
                sMsg &= vbCrLf & strRet.s030_000
            ElseIf strRet.strProduto.Count > 0 Then
                For iCont As Integer = 0 To strRet.strProduto.Count - 1
                    Dim prProd As ProdComunicacao = strRet.strProduto.Item(iCont)
                    If (Not prProd.s919_000 Is Nothing) AndAlso (prProd.s919_000.ToString <> String.Empty) Then
                        sProd = String.Empty
                        TrataRetorno(Convert.ToInt32(prProd.s919_000), sProd, "P", prProd.s902_000)
                        If sProd <> String.Empty AndAlso bRet <> False Then
                            bRet = False
                            sMsg &= sProd & vbCrLf
                        ElseIf sProd <> String.Empty Then
                            sMsg &= sProd & vbCrLf
                        End If
                    End If
                Next
            End If

            ' A message box appears whenever any text was collected, whether the result is success
            ' or failure.
            If sMsg <> String.Empty Then MessageBox.Show(wTela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            Throw New Exception("Erro RecuperaPreAutorizacao" & vbCrLf & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Waits for the reply of sTerminal while a progress form is shown, then parses and judges it.
    ''' strDados is replaced only when both steps succeed, so on failure the caller keeps its
    ''' request data. sMsg is set only on cancel or timeout; status messages are shown by
    ''' VerStatusRet instead.
    ''' </summary>
    Public Shared Function VerRetorno(wTela As IWin32Window, ByRef strDados As Comunicacao, sTerminal As String, ByRef sMsg As String, sMsgShow As String) As Boolean
        Dim bRet As Boolean
        Dim sPath As String = New String(String.Empty)
        Dim sTrace As String = New String(String.Empty)
        Dim strRet As New Comunicacao
        Dim oFrm As New FormTrnMsg

        Try
            bRet = False

            ' With an empty sMsgShow, the form shows "Verificando Retorno"; otherwise it shows the
            ' caller's text.
            If sMsgShow = String.Empty Then
                oFrm._sMsg = "Verificando Retorno"
                oFrm.MsgLabel.Text = "Verificando Retorno"
            Else
                oFrm._sMsg = sMsgShow
                oFrm.MsgLabel.Text = sMsgShow
            End If
            oFrm.Show(wTela)
            oFrm.MsgLabel.Refresh()
            oFrm.Refresh()

            ' The response folder and the trace flag are handled like in Envia, but under key
            ' RESPOSTA, and the reply name is built from sTerminal padded to seven characters plus
            ' ".001".
            sPath = "C:\TRNCENTR\RESP\"
            sTrace = "N"
            ProPublicas.Configuracao(wTela, "TRANSACTION", "RESPOSTA", sPath, ProPublicas.ConfiguracaoEnum.Convencional, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            ProPublicas.Configuracao(wTela, "TRANSACTION", "TRACE", sTrace, ProPublicas.ConfiguracaoEnum.Convencional, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            objAUX.AjeitaPath(sPath, "\")
            sPath = sPath & objSTR.PadL(sTerminal, 7, "0"c) & ".001"

            ' The loop sleeps one second between checks and gives up once more than 60 whole
            ' seconds have passed. If no file ever arrives, it stops after about 61 seconds with
            ' the timeout message and False.
            Dim dIni As Date = Date.Now
            Dim dFim As Date

            Do
                ' DoEvents lets the form process the user's click, which sets _bSair. Cancel is
                ' checked before the file check, so a cancel wins even when the reply is already
                ' there.
                System.Windows.Forms.Application.DoEvents()
                If oFrm._bSair Then
                    bRet = False
                    sMsg = "Operação Cancelada Pelo Usuário"
                    Exit Do
                End If

                oFrm.Refresh()
                If File.Exists(sPath) Then
                    ' The loop ends as soon as the file exists, even if the service is still
                    ' writing it.
                    bRet = LerRetorno(sPath, strRet, sTerminal, sTrace.ToUpper = "S")
                    Exit Do
                Else
                    dFim = Date.Now
                    If DateDiff(DateInterval.Second, dIni, dFim) > 60 Then
                        sMsg = "Não Foi Possível Encontrar Arquivo de Retorno!"
                        Exit Do
                    End If
                    Threading.Thread.Sleep(1000)
                End If
            Loop

            ' The status is checked only after a successful parse, and strRet is copied to the
            ' caller only after the status also passes.
            If bRet Then bRet = VerStatusRet(wTela, strRet)
            If bRet Then strDados = strRet
        Catch ex As Exception
            Throw New Exception("Erro VerRetorno" & vbCrLf & ex.Message)
        Finally
            ' The form is closed on every path, including cancel, timeout and exceptions.
            oFrm.Close()
            oFrm.Dispose()
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Sets every string field of the structure to String.Empty. strProduto is left untouched.
    ''' AlimentaEstru relies on this so that tags it does not set stay empty and are skipped when
    ''' the file is written.
    ''' </summary>
    Private Shared Sub ZeraEstrutura(ByRef strDados As Comunicacao)
        Try
            strDados.s000_000 = String.Empty
            strDados.s001_000 = String.Empty
            strDados.s002_000 = String.Empty
            strDados.s003_000 = String.Empty
            strDados.s004_000 = String.Empty
            strDados.s005_000 = String.Empty
            strDados.s007_000 = String.Empty
            strDados.s009_000 = String.Empty
            strDados.s011_000 = String.Empty
            strDados.s012_000 = String.Empty
            strDados.s013_000 = String.Empty
            strDados.s014_000 = String.Empty
            strDados.s015_000 = String.Empty
            strDados.s022_000 = String.Empty
            strDados.s023_000 = String.Empty
            strDados.s028_000 = String.Empty
            strDados.s029_000 = String.Empty
            strDados.s029_001 = String.Empty
            strDados.s029_002 = String.Empty
            strDados.s029_003 = String.Empty
            strDados.s030_000 = String.Empty
            strDados.s040_000 = String.Empty
            strDados.s900_000 = String.Empty
            strDados.s901_000 = String.Empty
            strDados.s921_000 = String.Empty
            strDados.s922_000 = String.Empty
            strDados.s940_000 = String.Empty
            strDados.s941_000 = String.Empty
            strDados.s942_000 = String.Empty
            strDados.s948_000 = String.Empty
            strDados.s949_000 = String.Empty
            strDados.s953_000 = String.Empty
        Catch ex As Exception
            Throw New Exception("Erro ZeraEstrutura" & vbCrLf & ex.Message)
        End Try
    End Sub

End Class
