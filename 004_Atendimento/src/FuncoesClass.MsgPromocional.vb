' Builds the extra text lines of a sale coupon from the function code `sFuncao`, sending each
' formatted line to `MontaMsgPromocional` along with a mode letter, the code and the coupon type
' `sTipoCupom`. Most cases read shared state instead of parameters: `drEmpresa`, `oCliDataRow`,
' `oDepDataRow`, `oDadosCli` and `_sObservacaoAPrazo`. The last of these is truncated in place.
' Text fields are fitted to fixed widths by padding them past the target length before
' `Substring`, so short or empty values never make `Substring` throw. Case "0" prints a hash line
' and then re-enters the method as case "1". `MyClone` copies one row per call and expects callers
' to run the index from 0 up to the last row.
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Ports
Imports System.Drawing.Printing
Imports System.Net.Mail

Imports System.Security.Cryptography
Imports Conexao.ConexaoClass
Imports TorneRia
Imports Entregas
Imports Quitacao
Imports Auxiliares
Imports PBM
Imports PDVVUF
Imports ClassePai = Atendimento.TelaVenda
Imports Microsoft.Reporting.WinForms
Imports clsTEF
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Almevik
Imports clsBarrasQrCode
Imports Boleto
Imports clsBalanca
Imports GeraPaf

Partial Public Class FuncoesClass

    ''' <summary>
    ''' Dispatches on `sFuncao`; any code not listed prints nothing. Every exception raised inside
    ''' is rethrown as a new `Exception` whose message carries the function code and the inner
    ''' message.
    ''' </summary>
    Public Shared Sub MsgGeralPromocional(ByVal sFuncao As String, Optional ByVal drDados As DataRow = Nothing, Optional ByVal drDados2 As DataRow = Nothing, Optional ByVal sAux As String = "", Optional sTipoCupom As String = "F")
        Dim sMd5 As String
        Dim sVlr2 As String
        Dim sEst As String

        Try

            Select Case sFuncao
                Case "0" 'MD-5
                    ' Case "0": `AlimentaKuiper` fills `oKp`. Its `sMD5` is used when `_bPaf` is
                    ' set; otherwise the main executable is hashed with `FileMD5`. If that file is
                    ' missing, `sMd5` stays Nothing and the printed line reads just "MD-5: ".
                    Dim oKp As GeraPaf.ClassFuncoes.DadosKuiper = New GeraPaf.ClassFuncoes.DadosKuiper
                    GeraPaf.ClassFuncoes.AlimentaKuiper(oKp)

                    If ProPublicas._bPaf Then
                        sMd5 = oKp.sMD5
                    Else
                        If File.Exists(oKp.sExePrincipal) Then
                            sMd5 = FileMD5(oKp.sExePrincipal)
                        End If
                    End If

                    MontaMsgPromocional("I", sFuncao, "MD-5: " & sMd5, sTipoCupom)

                    ' The recursion prints the operator line right after the hash, so case "0"
                    ' needs `drDados` and `drDados2` just as case "1" does.
                    MsgGeralPromocional("1", drDados, drDados2, sAux, sTipoCupom)

                Case "1" 'Operador Atendente
                    ' The name is padded to 30 and cut to 15, and the code is left-padded to 5
                    ' before "-". For example, code "7" and name "Ana" give "    7-Ana" plus
                    ' trailing spaces, which the later `Trim` turns into "7-Ana".
                    sMd5 = drDados("DSC_USUARIO_SISTEMA").ToString.Trim.PadRight(30)
                    sMd5 = sMd5.Substring(0, 15)
                    sMd5 = drDados("COD_USUARIO_SISTEMA").ToString.Trim.PadLeft(5) & "-" & sMd5

                    ' The user codes are compared as strings. When they differ, two lines are
                    ' printed: the seller from `drDados2` followed by `sAux`, then the cashier
                    ' from `drDados`. Otherwise one combined "Cx/Vd" line is printed. `drDados2`
                    ' is read in both paths, so it must not be Nothing.
                    If drDados("COD_USUARIO_SISTEMA").ToString <> drDados2("COD_USUARIO_SISTEMA").ToString Then
                        Dim sMd52 As String = drDados2("DSC_USUARIO_SISTEMA").ToString.Trim.PadRight(30)
                        sMd52 = sMd52.Substring(0, 15)
                        sMd52 = drDados2("COD_USUARIO_SISTEMA").ToString.Trim.PadLeft(5) & "-" & sMd52
                        MontaMsgPromocional("M", sFuncao, "Vd: " & sMd52.Trim & "   " & sAux.Trim, sTipoCupom)
                        MontaMsgPromocional("M", sFuncao, "Cx: " & sMd5.Trim, sTipoCupom)
                    Else
                        MontaMsgPromocional("M", sFuncao, "Cx/Vd: " & sMd5.Trim & "   " & sAux.Trim, sTipoCupom)
                    End If

                Case "4" 'Mensagem Tributária
                    ' Case "4": the tax message for the company's UF comes from `clsPDVVUF`. A
                    ' Nothing result is treated as empty, and a non-empty one is appended to the
                    ' end of `sAux` after ". " before `sAux` is split on ';'.
                    sMd5 = New clsPDVVUF().Executar(PDVVUF.eFuncao.MSG_TRIBUTARIA, drEmpresa("UF").ToString.Trim, "")

                    If sMd5 Is Nothing Then
                        sMd5 = ""
                    End If

                    If sMd5 <> String.Empty Then
                        sAux &= ". " & sMd5
                    End If

                    ' The first two ';' fields are formatted with `iCasasVlr` decimals, and the
                    ' third and fourth fields are printed as text. All of them go into a single
                    ' line.
                    sMd5 = objSTR.RetString(sAux, ";", 1)
                    sVlr2 = objSTR.RetString(sAux, ";", 2)
                    sEst = objSTR.RetString(sAux, ";", 3)
                    sAux = objSTR.RetString(sAux, ";", 4)
                    MontaMsgPromocional("M", sFuncao, "Trib $" & objAUX.FormatDec(sMd5, ProPublicas.iCasasVlr, True) & "Fed $" & objAUX.FormatDec(sVlr2, ProPublicas.iCasasVlr, True) & "Est-" & sEst & " " & sAux, sTipoCupom)

                Case "6" 'Mensagem Campanha de Moradores

                    ' Case "6" leaves the whole method silently when no client row is loaded.
                    If oCliDataRow Is Nothing Then Exit Sub

                    Dim Bairro As String = ""
                    Dim sLogra As String = ""
                    Dim sComp As String = ""
                    ' `sAux` carries two '|' fields. Field 1 enables the observation and debt
                    ' block further down. Field 2 enables the address lines, but only when a
                    ' dependent row is present.
                    Dim sTipoImpressao As String = objSTR.RetString(sAux, "|", 2).Trim
                    sAux = objSTR.RetString(sAux, "|", 1).Trim

                    'Dados Cliente
                    sMd5 = oCliDataRow("NOME_FANTASIA").ToString.Trim
                    ' With a dependent, the client name is labelled "Empresa:" and the dependent
                    ' is printed below it; without one it is labelled "Nome...:". In both cases
                    ' the name is cut to 39 characters.
                    If oDepDataRow IsNot Nothing Then
                        sMd5 = "Empresa:" & " " & sMd5.PadRight(50).Substring(0, 39).Trim
                    Else
                        sMd5 = "Nome...:" & " " & sMd5.PadRight(50).Substring(0, 39).Trim
                    End If
                    MontaMsgPromocional("M", sFuncao, sMd5, sTipoCupom)

                    ' The phone line is printed only if the field holds at least one digit. The
                    ' printed value is the raw field, not the digits-only copy. The DDD is cut to
                    ' 9 characters and joined with a space, so "11" and "3333-4444" print as "11
                    ' 3333-4444", limited to 40 characters.
                    Dim sTelefone2 As String = objAUX.GetValueDBNull(oCliDataRow("NRO_FONE"), "").ToString.Trim.Replace(" ", "")
                    sTelefone2 = New String(sTelefone2.Where(Function(cDig As Char) Char.IsDigit(cDig)).ToArray).Trim
                    If sTelefone2 <> String.Empty Then
                        sTelefone2 = oCliDataRow("NRO_FONE").ToString.Trim
                        Dim sDDD As String = objAUX.GetValueDBNull(oCliDataRow("NRO_DDD"), "").ToString.Trim.Replace(" ", "").Trim.PadRight(10)
                        sDDD = sDDD.Substring(0, 9).Trim
                        sTelefone2 = (sDDD & If(sDDD <> String.Empty, " ", "") & sTelefone2).Trim.PadRight(50).Substring(0, 40).Trim
                        MontaMsgPromocional("M", sFuncao, RTrim("Fone...: " & sTelefone2), sTipoCupom)
                    End If

                    ' The cell phone uses the same digit test, but it is printed without a DDD and
                    ' cut to 31 characters.
                    Dim sTelefone As String = objAUX.GetValueDBNull(oCliDataRow("NRO_CELULAR"), "").ToString.Trim
                    sTelefone = New String(sTelefone.Where(Function(cDig As Char) Char.IsDigit(cDig)).ToArray).Trim
                    If sTelefone <> String.Empty Then
                        sTelefone2 = oCliDataRow("NRO_CELULAR").ToString.Trim
                        sTelefone2 = sTelefone2.Trim.PadRight(50).Substring(0, 31).Trim
                        MontaMsgPromocional("M", sFuncao, RTrim("Celular: " & sTelefone2), sTipoCupom)
                    End If

                    ' The dependent line holds the code (up to 15 characters), " - ", and the name
                    ' (up to 21 characters). The dependent's phone uses the same digit test as the
                    ' client's.
                    If oDepDataRow IsNot Nothing Then
                        sMd5 = oDepDataRow("COD_DEPENDENTE").ToString.Trim
                        sMd5 = sMd5.PadRight(30).Substring(0, 15).Trim
                        Dim NContro As String = oDepDataRow("NOME_CONSUMIDOR").ToString.Trim
                        NContro = NContro.PadRight(50).Substring(0, 21).Trim
                        MontaMsgPromocional("M", sFuncao, RTrim("Nome...: " & sMd5 & " - " & NContro), sTipoCupom)

                        Dim sTelefone1 As String = objAUX.GetValueDBNull(oDepDataRow("NRO_FONE"), "").ToString.Trim
                        sTelefone1 = New String(sTelefone1.Where(Function(cDig As Char) Char.IsDigit(cDig)).ToArray).Trim
                        If sTelefone1 <> String.Empty Then
                            NContro = oDepDataRow("NRO_FONE").ToString.Trim
                            NContro = NContro.PadRight(50).Substring(0, 31).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Fone...: " & NContro), sTipoCupom)
                        End If

                        'Dados Enderecos
                        If sTipoImpressao = "S" Then
                            sLogra = oDepDataRow("NOME_LOGRADOURO").ToString.Trim

                            Bairro = oDepDataRow("BAIRRO").ToString.Trim

                            If sLogra <> String.Empty Then
                                sLogra = sLogra.PadRight(32).Substring(0, 31).Trim
                                sMd5 = oDepDataRow("NRO_IMOVEL").ToString.Trim
                                sLogra &= If(sMd5 <> String.Empty, ", ", "") & sMd5
                            End If

                            If Bairro <> String.Empty Then Bairro = Bairro.PadRight(50).Substring(0, 39).Trim

                        End If
                    Else
                        ' The client's own address is always read on this path. It follows the
                        ' same street rule, and the complement and district are cut to 39
                        ' characters each.
                        sLogra = oCliDataRow("NOME_LOGRADOURO").ToString.Trim
                        sComp = oCliDataRow("COMPLEMENTO").ToString.Trim
                        Bairro = oCliDataRow("BAIRRO").ToString.Trim

                        If sLogra <> String.Empty Then
                            sLogra = sLogra.PadRight(32).Substring(0, 31).Trim
                            sMd5 = oCliDataRow("NRO_IMOVEL").ToString.Trim
                            sLogra &= If(sMd5 <> String.Empty, ", ", "") & sMd5
                        End If

                        If sComp <> String.Empty Then
                            sComp = sComp.PadRight(50).Substring(0, 39).Trim
                        End If

                        If Bairro <> String.Empty Then
                            Bairro = Bairro.PadRight(50).Substring(0, 39).Trim
                        End If

                    End If

                    ' Each address line is printed only when its value ended up non-empty, so
                    ' missing parts leave no blank labelled lines.
                    If sLogra <> String.Empty Then
                        MontaMsgPromocional("M", sFuncao, RTrim("Rua....: " & sLogra), sTipoCupom)
                    End If

                    If sComp <> String.Empty Then
                        MontaMsgPromocional("M", sFuncao, RTrim("Compl..: " & sComp), sTipoCupom)
                    End If

                    If Bairro <> String.Empty Then
                        MontaMsgPromocional("M", sFuncao, RTrim("Bairro.: " & Bairro), sTipoCupom)
                    End If


                    sMd5 = ""
                    sVlr2 = ""
                    sEst = ""

                    If sAux = "S" Then

                        ' Truncating `_sObservacaoAPrazo` to 39 characters changes the shared
                        ' field itself, so any later reader sees the shortened text.
                        If Not String.IsNullOrEmpty(_sObservacaoAPrazo) Then
                            _sObservacaoAPrazo = _sObservacaoAPrazo.PadRight(50).Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Obs....: " & _sObservacaoAPrazo), sTipoCupom)
                        End If

                        Dim Debito As String = String.Empty

                        ' The debt comes from `depDebito` when there is a dependent and from
                        ' `cliDebito` otherwise. It is used only when the client's
                        ' `FLAG_DEBITO_CUPOM` is "S" and the value is non-empty, and it is
                        ' formatted with 2 decimals.
                        If oDepDataRow IsNot Nothing Then
                            If oCliDataRow("FLAG_DEBITO_CUPOM") = "S" Then
                                If oDadosCli.depDebito IsNot Nothing AndAlso oDadosCli.depDebito <> String.Empty Then Debito = objAUX.FormatDec(oDadosCli.depDebito, 2, True)
                            End If
                        Else
                            If oCliDataRow("FLAG_DEBITO_CUPOM") = "S" Then
                                If oDadosCli.cliDebito IsNot Nothing AndAlso oDadosCli.cliDebito <> String.Empty Then Debito = objAUX.FormatDec(oDadosCli.cliDebito, 2, True)
                            End If
                        End If

                        If Debito <> String.Empty Then
                            MontaMsgPromocional("M", sFuncao, RTrim("Debitos: " & Debito.Trim), sTipoCupom)
                        End If

                    End If


                ' Case "7" has two layouts. When `sAux` is "S" it prints the name lines, the
                ' observation and the debts. Otherwise it prints the name, phone and address
                ' lines, with no observation or debt. Both layouts exit silently when there is no
                ' client row.
                Case "7"
                    If sAux = "S" Then

                        Dim Debito As String = String.Empty

                        If oCliDataRow Is Nothing Then Exit Sub

                        If oDepDataRow IsNot Nothing Then
                            sMd5 = oCliDataRow("NOME_FANTASIA").ToString.Trim.PadRight(50)
                            sMd5 = sMd5.Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, "Empresa: " & sMd5, sTipoCupom)
                            sMd5 = oDepDataRow("COD_DEPENDENTE").ToString.Trim.PadRight(30)
                            sMd5 = sMd5.Substring(0, 15).Trim
                            Dim Nome_Cli As String = oDepDataRow("NOME_CONSUMIDOR").ToString.Trim.PadRight(50)
                            ' In this layout the dependent name is cut to 21 characters and joined
                            ' with " - ". The other layout cuts it to 23 characters and joins it
                            ' with "-".
                            Nome_Cli = Nome_Cli.Substring(0, 21).Trim
                            MontaMsgPromocional("M", sFuncao, "Nome...: " & sMd5 & " - " & Nome_Cli, sTipoCupom)

                            If oCliDataRow("FLAG_DEBITO_CUPOM") = "S" Then
                                If oDadosCli.depDebito IsNot Nothing AndAlso oDadosCli.depDebito <> String.Empty Then Debito = objAUX.FormatDec(oDadosCli.depDebito, 2, True)
                            End If

                        Else
                            sMd5 = oCliDataRow("NOME_FANTASIA").ToString.Trim.PadRight(50)
                            sMd5 = sMd5.Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, "Nome...: " & sMd5, sTipoCupom)

                            If oCliDataRow("FLAG_DEBITO_CUPOM") = "S" Then
                                If oDadosCli.cliDebito IsNot Nothing AndAlso oDadosCli.cliDebito <> String.Empty Then Debito = objAUX.FormatDec(oDadosCli.cliDebito, 2, True)
                            End If
                        End If

                        If Not String.IsNullOrEmpty(_sObservacaoAPrazo) Then
                            _sObservacaoAPrazo = _sObservacaoAPrazo.PadRight(50)
                            _sObservacaoAPrazo = _sObservacaoAPrazo.Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Obs....: " & _sObservacaoAPrazo), sTipoCupom)
                        End If

                        If Not String.IsNullOrEmpty(Debito) Then
                            MontaMsgPromocional("M", sFuncao, RTrim("Debitos: " & Debito.Trim), sTipoCupom)
                        End If
                    Else
                        If oCliDataRow Is Nothing Then Exit Sub

                        If oDepDataRow IsNot Nothing Then
                            sMd5 = oCliDataRow("NOME_FANTASIA").ToString.Trim.PadRight(50)
                            sMd5 = sMd5.Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Empresa: " & sMd5), sTipoCupom)

                            sMd5 = oDepDataRow("COD_DEPENDENTE").ToString.Trim.PadRight(30)
                            sMd5 = sMd5.Substring(0, 15).Trim
                            Dim Nome_Cli As String = oDepDataRow("NOME_CONSUMIDOR").ToString.Trim.PadRight(50)
                            Nome_Cli = Nome_Cli.Substring(0, 23).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Nome...: " & sMd5 & "-" & Nome_Cli), sTipoCupom)

                            ' Hyphens are removed before the emptiness test, so a phone made only
                            ' of '-' prints nothing. The printed value also drops '-' and '.'
                            ' characters.
                            If oDepDataRow("NRO_FONE").ToString.Trim.Replace("-", "") <> String.Empty Then
                                Nome_Cli = oDepDataRow("NRO_FONE").ToString.Replace("-", "").Replace(".", "")
                                Nome_Cli = Nome_Cli.Trim.PadRight(50)
                                Nome_Cli = Nome_Cli.Substring(0, 39).Trim
                                MontaMsgPromocional("M", sFuncao, RTrim("Fone...: " & Nome_Cli), sTipoCupom)
                            End If
                        Else
                            sMd5 = oCliDataRow("NOME_FANTASIA").ToString.Trim.PadRight(50)
                            sMd5 = sMd5.Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Nome...: " & sMd5), sTipoCupom)

                            If oCliDataRow("NRO_FONE").ToString.Trim.Replace("-", "") <> String.Empty Then
                                ' The DDD is placed directly before the number with no space, so
                                ' "11" and "3333-4444" print as "1133334444".
                                sMd5 = oCliDataRow("NRO_DDD").ToString.Trim.PadRight(10)
                                sMd5 = sMd5.Substring(0, 9).Trim
                                Dim Nome_Cli As String = oCliDataRow("NRO_FONE").ToString.Replace("-", "").Replace(".", "")
                                Nome_Cli = Nome_Cli.Trim.PadRight(50)
                                Nome_Cli = Nome_Cli.Substring(0, 30).Trim
                                MontaMsgPromocional("M", sFuncao, RTrim("Fone...: " & sMd5 & Nome_Cli), sTipoCupom)
                            End If
                        End If

                        If oCliDataRow("NOME_LOGRADOURO").ToString.Trim <> String.Empty Then
                            ' The street and the number each pass through `objSTR.PadR` and are
                            ' joined by one space. When the number is empty, the trailing space is
                            ' removed by `RTrim`. These address lines always come from the client
                            ' row, even when a dependent is present.
                            sMd5 = objSTR.PadR(oCliDataRow("NOME_LOGRADOURO").ToString.Trim, 31, " "c).Trim
                            sMd5 &= " " & objSTR.PadR(oCliDataRow("NRO_IMOVEL").ToString.Trim, 5, " "c).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Rua....: " & sMd5), sTipoCupom)
                        End If

                        If oCliDataRow("COMPLEMENTO").ToString.Trim <> String.Empty Then
                            sMd5 = oCliDataRow("COMPLEMENTO").ToString.Trim.PadRight(50)
                            sMd5 = sMd5.Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Compl..: " & sMd5), sTipoCupom)
                        End If

                        If oCliDataRow("BAIRRO").ToString.Trim <> String.Empty Then
                            sMd5 = oCliDataRow("BAIRRO").ToString.Trim.PadRight(50)
                            sMd5 = sMd5.Substring(0, 39).Trim
                            MontaMsgPromocional("M", sFuncao, RTrim("Bairro.: " & sMd5), sTipoCupom)
                        End If
                    End If

                ' Case "8" first writes the raw `sAux` (both '|' fields) to key "MSG Promocional
                ' 8" of section "Geral" in Online.ini in the current directory. It does this
                ' whether or not a line is printed.
                Case "8"
                    'Grava Msg de economia
                    objINI.VarInis("Geral", "MSG Promocional 8", sAux, CurDir() & "\Online.ini", "W")

                    sMd5 = objSTR.RetString(sAux, "|", 2)
                    sAux = objSTR.RetString(sAux, "|", 1)

                    Dim decVlr As Decimal
                    ' A failed parse leaves `decVlr` at 0, and the line needs field 1 to be "S"
                    ' and a positive amount. For example, "N|5" or "S|abc" print nothing. The
                    ' parse uses the current culture's number format.
                    Decimal.TryParse(sMd5, decVlr)
                    If sAux = "S" AndAlso decVlr > 0 Then
                        MontaMsgPromocional("M", sFuncao, "Voce Economizou R$ " & objAUX.FormatDec(decVlr, 2, True), sTipoCupom)
                    End If

                ' Case "9" prints the company's installment text when `sAux` is "S` and its cash
                ' text otherwise, with trailing spaces removed.
                Case "9"
                    If sAux = "S" Then
                        MontaMsgPromocional("M", sFuncao, RTrim(drEmpresa("DSC_PRAZO").ToString), sTipoCupom)
                    Else
                        MontaMsgPromocional("M", sFuncao, RTrim(drEmpresa("DSC_AVISTA").ToString), sTipoCupom)
                    End If

                ' Case "10" prints the "NF:" line only when `sAux` is non-empty.
                Case "10"
                    If sAux <> String.Empty Then
                        MontaMsgPromocional("M", sFuncao, RTrim("NF: " & sAux), sTipoCupom)
                    End If

            End Select

        Catch ex As Exception
            Throw New Exception("Erro MsgGeralPromocional(" & sFuncao & ")" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds `dtDestino` one source row per call. Index 0 replaces `dtDestino` with a schema clone
    ''' of `dtOrigem`, which drops whatever the caller passed in. Any index inside the row range
    ''' imports that row, and an out-of-range index imports nothing. The call for the last index
    ''' runs `AcceptChanges`, which marks every imported row Unchanged. For 3 source rows, calls
    ''' with 0, 1 and 2 leave 3 accepted rows. If `dtOrigem` is Nothing, nothing changes and True is
    ''' returned. False is returned only when an exception is caught.
    ''' </summary>
    Public Shared Function MyClone(ByVal dtOrigem As DataTable, ByRef dtDestino As DataTable, ByVal iIndex As Integer) As Boolean
        Dim bRet As Boolean = True

        Try
            If dtOrigem IsNot Nothing Then
                If dtDestino Is Nothing Then dtDestino = New DataTable
                If iIndex = 0 Then
                    dtDestino = dtOrigem.Clone
                    dtDestino.Rows.Clear()
                End If
                If iIndex >= 0 AndAlso iIndex <= dtOrigem.Rows.Count - 1 Then
                    dtDestino.ImportRow(dtOrigem.Rows(iIndex))
                End If
                If iIndex = dtOrigem.Rows.Count - 1 Then
                    dtDestino.AcceptChanges()
                End If
            End If
        Catch ex As Exception
            bRet = False
        End Try

        Return bRet
    End Function

End Class
