' Builds two fixed-width text reports, one line per call, writing through oSfile into a stream
' that is passed by reference and kept across calls. RelCli009T is called with a row index i into
' drPesquisa and groups consecutive rows by client code. It adds each row's value to dValor
' through complemento009t, and when the code changes it writes a line for the previous client. The
' last row gets its own line. RelCli010 writes one line per row of the product-by-client report.
' Both write their CAB= header only while bgrava is False, then set it, so later calls only append
' rows.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Data
Imports Auxiliares.SFiles
Imports Auxiliares.STR
Imports Auxiliares.Publicas
Imports TorneRia
Imports TorneRia.ComandoTxt
Imports AlmeVik
Imports Microsoft.Reporting.WinForms

Partial Public Class Formimprime
    Inherits Form


    ''' Objetivo.....: Imprimir no arquivo TXT o Relatorio dos Clientes com o telefone, nome fantasia.
    Private Sub RelCli009T(ByRef slinha As String, ByRef y As Integer, ByRef x As Integer, ByRef i As Integer, ByRef sfile As IO.Stream, ByRef espec As Integer)

        ' Each call starts with an empty line buffer and x at zero. Client state (sCodCli, dValor,
        ' dAuxSoma) lives outside the method and carries over between rows.
        Dim ch As New String(String.Empty)
        dtTable = Nothing
        slinha = String.Empty
        x = 0

        Try


            'MONTANDO O RELATORIO
            If bgrava = False Then

                ' The file name joins the current directory, the report id and sUser, so each user
                ' gets a separate CLI009 file.
                sPath = CurDir() & "\CLI009" & sUser & ".TXT"
                sImp = "CLI009"
                'abrindo Arquivo 
                oSfile.CriarArquivo(sPath, sfile)

                ''Mont=Montagem Cabecalho
                ''CAB=CABECA DA FOLHA

                'inserindo informacoes no arquivo Cabeca
                slinha = "CAB=SISTEMA WELSAREL"
                ' Header lines carry the CAB= prefix. The column titles below line up with the
                ' widths used for the detail lines.
                oSfile.AddText(sfile, slinha & vbNewLine)
                slinha = "CAB=RELATÓRIO CONTAS TOTALIZADAS        >CLI009<        DATA DA GERAÇÃO: " & oData.DToCT(Date.Now)
                oSfile.AddText(sfile, slinha & vbNewLine)
                slinha = "CAB=________________________________________________________________________________________"
                oSfile.AddText(sfile, slinha & vbNewLine)
                slinha = "CAB=CÓDIGO  NOME DO CLIENTE                TIPO CLIENTE   TELEFONE  DATA VENCIMENTO    TOTAL"
                oSfile.AddText(sfile, slinha & vbNewLine)

                ' Set after the header so the file is created and headed only once per run.
                bgrava = True
            End If

            slinha = String.Empty
            ' First row of a run: takes this row's client as the current one and starts its total
            ' at zero.
            If sCodCli Is String.Empty Then

                sCodCli = drPesquisa(i)("COD_CLIENTE").ToString
                dValor = 0

            End If

            ' Same client as before: only this row's amount is added to dValor, and nothing is
            ' written.
            If sCodCli = drPesquisa(i)("COD_CLIENTE").ToString Then

                complemento009t()

            ElseIf sCodCli <> drPesquisa(i)("COD_CLIENTE").ToString Then

                ' Client changed: returns are added first, while sCodCli still holds the previous
                ' code. All printed fields come from row i-1, the last row of that client.
                complemento009t(True)

                ' Code column is 7 wide. A 7-character code is used as is, and a shorter one is
                ' padded, e.g. "123" becomes "123    ".
                If drPesquisa(i - 1)("COD_CLIENTE").ToString.Length = 7 Then

                    slinha &= drPesquisa(i - 1)("COD_CLIENTE").ToString & " "

                Else

                    sNome = drPesquisa(i - 1)("COD_CLIENTE").ToString
                    sNome = objSTR.PadR(sNome, 7, " ")
                    slinha &= sNome & " "

                End If

                ' With espec 0 or 8 the name column is 23 wide, otherwise 30. Longer names are
                ' cut, so a 29-character name under espec 0 keeps its first 23 characters. Shorter
                ' names are padded.
                If espec = 0 Or espec = 8 Then
                    'Ordem por "1" Ordem Alfabética
                    If drPesquisa(i - 1)("NOME_FANTASIA").ToString.Length = 23 Then

                        slinha &= drPesquisa(i - 1)("NOME_FANTASIA").ToString & " "

                    ElseIf drPesquisa(i - 1)("NOME_FANTASIA").ToString.Length > 23 Then

                        slinha &= drPesquisa(i - 1)("NOME_FANTASIA").ToString.Substring(0, 23) & " "

                    Else
                        sNome = drPesquisa(i - 1)("NOME_FANTASIA").ToString
                        sNome = objSTR.PadR(sNome, 23, " ")
                        slinha &= sNome & " "
                    End If

                Else ' Ordem por Codigo 

                    If drPesquisa(i - 1)("NOME_FANTASIA").ToString.Length = 30 Then

                        slinha &= drPesquisa(i - 1)("NOME_FANTASIA").ToString & " "

                    ElseIf drPesquisa(i - 1)("NOME_FANTASIA").ToString.Length > 30 Then

                        slinha &= drPesquisa(i - 1)("NOME_FANTASIA").ToString.Substring(0, 30) & " "

                    Else
                        sNome = drPesquisa(i - 1)("NOME_FANTASIA").ToString
                        sNome = objSTR.PadR(sNome, 30, " ")
                        slinha &= sNome & " "
                    End If

                End If

                ' With espec 0 or 8 the upper-cased type becomes a two-letter code, and any
                ' unlisted description prints "OU". Otherwise the description is padded or cut to
                ' 14.
                If espec = 0 Or espec = 8 Then

                    sNome = drPesquisa(i - 1)("DSC_TIPO_CLIENTE").ToString.ToUpper()

                    If sNome = "NORMAL" Then
                        slinha &= "NO "
                    ElseIf sNome = "CONTA CORRENTE" Then
                        slinha &= "CC "
                    ElseIf sNome = "CONVÊNIO" Then
                        slinha &= "CN "
                    ElseIf sNome = "CREDIÁRIO" Then
                        slinha &= "RE "
                    ElseIf sNome = "PBM" Then
                        slinha &= "PB "
                    Else
                        slinha &= "OU "
                    End If

                Else
                    If drPesquisa(i - 1)("DSC_TIPO_CLIENTE").ToString.Length < 14 Then

                        sNome = drPesquisa(i - 1)("DSC_TIPO_CLIENTE").ToString
                        sNome = objSTR.PadR(sNome, 14, " ")
                        slinha &= sNome & " "

                    Else
                        slinha &= drPesquisa(i - 1)("DSC_TIPO_CLIENTE").ToString.Substring(0, 14) & " "

                    End If
                End If

                ' Phone column is 8 characters followed by two spaces.
                If drPesquisa(i - 1)("NRO_FONE").ToString.Length = 8 Then
                    slinha &= drPesquisa(i - 1)("NRO_FONE").ToString & "  "
                Else
                    sNome = drPesquisa(i - 1)("NRO_FONE").ToString
                    sNome = objSTR.PadR(sNome, 8, " ")
                    slinha &= sNome & "  "
                End If

                ' A missing due date prints a placeholder of the same 10-character width as a
                ' formatted date.
                If drPesquisa(i - 1)("DTA_VENCIMENTO").ToString.Length = 0 Then

                    slinha &= "__/__/____"

                Else

                    sNome = oData.DToC(drPesquisa(i - 1)("DTA_VENCIMENTO"))
                    sNome = objSTR.PadR(sNome, 10, " ")
                    slinha &= sNome

                End If

                ' Total is written with two decimals, right-aligned in 8 characters after six
                ' spaces.
                slinha &= "      " & objSTR.PadL(objAUX.FormatDec(dValor.ToString, 2), 8, " ")
                oSfile.AddText(sfile, slinha & vbNewLine)
                slinha = String.Empty

                ' dAuxSoma keeps the grand total over all clients written so far.
                dAuxSoma += dValor

                x = 0
                dValor = 0

                ' Order matters here: dValor is reset before the current row, the first of the new
                ' client, is added. sCodCli then moves to the new client.
                complemento009t()

                sCodCli = drPesquisa(i)("COD_CLIENTE").ToString

            End If

            ' The last row has no following client change to trigger output, so the final client's
            ' line is written here. VerificaSaldo's result and the client's returns are added
            ' first.
            If i = drPesquisa.Length - 1 Then

                ' Commas become dots so Val reads the decimal part, e.g. "2,5" grace days becomes
                ' 2.5.
                dValor += VerificaSaldo(sCodCli, Val(drPesquisa(i)("DIAS_CARENCIA").ToString.Replace(",", ".")), drPesquisa(i)("JUROS_DIA"), drPesquisa(i)("DTA_VENCIMENTO").ToString)

                complemento009t(True)
                Tipo_Cliente(slinha, 99)

                If drPesquisa(i)("NRO_FONE").ToString.Length = 8 Then
                    slinha &= drPesquisa(i)("NRO_FONE").ToString & "  "
                Else
                    sNome = drPesquisa(i)("NRO_FONE").ToString
                    sNome = objSTR.PadR(sNome, 8, " ")
                    slinha &= sNome & "  "
                End If

                If drPesquisa(i)("DTA_VENCIMENTO").ToString.Length = 0 Then

                    slinha &= "__/__/____"

                Else

                    sNome = oData.DToC(drPesquisa(i)("DTA_VENCIMENTO"))
                    sNome = objSTR.PadR(sNome, 10, " ")
                    slinha &= sNome

                End If

                slinha &= "      " & objSTR.PadL(objAUX.FormatDec(dValor.ToString, 2), 8, " ")
                oSfile.AddText(sfile, slinha & vbNewLine)
                slinha = String.Empty

                dAuxSoma += dValor

                x = 0

            End If

        Catch ex As Exception
            ' Rethrown with the method name prefixed, so the message shows which report routine
            ' failed.
            Throw New Exception("Relcli009T" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adjusts dValor. In normal mode it adds or subtracts the amount of row i. With bFim True it
    ''' subtracts the current client's returns, read from the database.
    ''' </summary>
    Private Sub complemento009t(Optional ByVal bFim As Boolean = False)


        Dim dtTable As New DataTable
        Dim oCmd As New GenericCommand

        Try
            oCmd.Connection = Conexao.GenericCommand.GenericConnection

            If bFim = False Then

                'Vendas
                If (Not drPesquisa(i)("JUROS_DIA") Is DBNull.Value) Then


                    ' dDias is the number of days from the due date to the company billing date,
                    ' e.g. due on the 10th and billed on the 15th gives 5. It stays 0 when there
                    ' is no due date.
                    dDias = 0
                    If (Not drPesquisa(i)("DTA_VENCIMENTO") Is DBNull.Value) Then
                        dDias = DateDiff(DateInterval.Day, drPesquisa(i)("DTA_VENCIMENTO"), drEmpresa("DTA_FATURAMENTO"))
                    End If

                    If (Not drPesquisa(i)("DTA_VENCIMENTO") Is DBNull.Value) Then

                        'Verifica se o Status e Devolucao D= Devolucao
                        If drPesquisa(i)("STS_VENDA").ToString <> "D" And drPesquisa(i)("STS_DEVOLUCAO").ToString <> "D" Then

                            ' A sale with a due date adds the value returned by oJuros.Atraso.
                            ' That call receives the billing date, the due date, the daily
                            ' interest, the grace days and the sale amount.
                            dValor += oJuros.Atraso(oData.DToC(drEmpresa("DTA_FATURAMENTO")), oData.DToC(drPesquisa(i)("DTA_VENCIMENTO")), drPesquisa(i)("JUROS_DIA"), Val(drPesquisa(i)("DIAS_CARENCIA").ToString.Replace(",", ".")), Val(drPesquisa(i)("VLR_VENDA").ToString.Replace(",", ".")))

                        Else     'Caso for Devolucao
                            ' A row counts as a return when STS_VENDA or STS_DEVOLUCAO is "D". Its
                            ' plain amount is subtracted, with no interest.
                            dValor -= Val(drPesquisa(i)("VLR_VENDA").ToString.Replace(",", "."))
                        End If

                    Else

                        'Verifica se o Status e Devolucao D= Devolucao
                        If drPesquisa(i)("STS_VENDA").ToString <> "D" And drPesquisa(i)("STS_DEVOLUCAO").ToString <> "D" Then

                            ' Without a due date, AtrasoVenda works from the billing date
                            ' (formatted with DToS) and the sale timestamp instead.
                            dValor += oJuros.AtrasoVenda(oData.DToS(drEmpresa("DTA_FATURAMENTO")), drPesquisa(i)("JUROS_DIA"), drPesquisa(i)("DIAS_CARENCIA"), drPesquisa(i)("VLR_VENDA"), drPesquisa(i)("DTA_HRA_VENDA"))

                        Else 'Caso for Devolucao 

                            dValor -= Val(drPesquisa(i)("VLR_VENDA").ToString.Replace(",", "."))
                        End If

                    End If

                Else

                    'Verifica se o Status e Devolucao D= Devolucao
                    If drPesquisa(i)("STS_VENDA").ToString <> "D" And drPesquisa(i)("STS_DEVOLUCAO").ToString <> "D" Then

                        ' Without a daily interest rate, the amount is added exactly as stored.
                        dValor += Val(drPesquisa(i)("VLR_VENDA").ToString.Replace(",", "."))

                    Else                                                                    'Caso for Devolucao

                        dValor -= Val(drPesquisa(i)("VLR_VENDA").ToString.Replace(",", "."))

                    End If

                End If

            Else
                'para imprimir devolucao no ultimo registro
                oCmd.CommandText = ComandoTxt.RelCli009()

                With oCmd.Parameters

                    ' The query is filtered by the current client and by return status "D".
                    .AddWithValue("@codcliente", sCodCli)
                    .AddWithValue("@status", "D")

                End With

                ' If the read fails or finds no rows, dValor is unchanged. Only the first row's
                ' vlr_venda is used, e.g. 35.00 lowers dValor by 35.
                If oAdo.GenericReadSql(dtTable, oCmd, "Devolucao") Then

                    If dtTable.Rows.Count > 0 Then

                        dValor += (dtTable.Rows(0)("vlr_venda") * -1)

                    End If

                End If

            End If

        Catch ex As Exception

            Throw New Exception("complemento009t" & vbNewLine & ex.Message)

        End Try

    End Sub

    ''' Objetivo.....: Imprimir no arquivo TXT o Relatorio por Produto por Clientes.
    Private Sub RelCli010(ByRef slinha As String, ByRef espec As Integer, ByRef saldo As String, ByRef sfile As IO.Stream, ByRef path As String, ByRef i As Integer)
        'Atribuindo as Variaveis.
        Dim dPerc As Decimal
        dPerc = 0

        Try

            'Montando o arquivo para Imprimir.
            If bgrava = False Then

                ' sPath and sImp are set, but the file itself is created at the path argument.
                sPath = CurDir() & "\CLI010" & sUser & ".TXT"
                sImp = "CLI010"

                'Abrindo Arquivo 
                oSfile.CriarArquivo(path, sfile)

                'Inserindo informacoes no arquivo Cabeca
                slinha = "CAB=SISTEMA WELSAREL"
                oSfile.AddText(sfile, slinha & vbNewLine)
                slinha = "CAB=RELATÓRIO PRODUTO POR CLIENTE             >CLI010<                 Data da Geração " & oData.DToCT(Date.Now)
                oSfile.AddText(sfile, slinha & vbNewLine)

                slinha = String.Empty
                slinha = "CAB=_______________________________________________________________________________________________________"
                oSfile.AddText(sfile, slinha & vbNewLine)

                If sPesPro <> String.Empty Then

                    ' A centered band 102 wide shows the searched product code and name, or a
                    ' generic selection title when no product was searched.
                    slinha = "CAB=" & objSTR.PadC(sPesPro & " - " & sNomPro, 102)

                Else

                    slinha = "CAB=" & objSTR.PadC("SELEÇÃO DE PRODUTOS", 102)

                End If

                oSfile.AddText(sfile, slinha & vbNewLine)

                slinha = String.Empty
                slinha = "CAB=_______________________________________________________________________________________________________"
                oSfile.AddText(sfile, slinha & vbNewLine)


                slinha = String.Empty
                slinha = "CAB=CÓDIGO  NOME DO CLIENTE           PRODUTO                   QTDE    %   COMPRA         TELEFONE"
                oSfile.AddText(sfile, slinha & vbNewLine)


                bgrava = True

            End If
            ' iLinha counts the detail lines written.
            iLinha += 1
            slinha = String.Empty
            ' Columns are code 7, client name 25, product 25 and quantity 4 (no decimals), each
            ' followed by a space.
            slinha = objSTR.PadR(drPesquisa(i)("COD_CLIENTE").ToString, 7, " ") & " "
            slinha &= objSTR.PadR(drPesquisa(i)("NOME_FANTASIA").ToString, 25, " ") & " "
            slinha &= objSTR.PadR(drPesquisa(i)("DSC_PRODUTO").ToString, 25, " ") & " "
            slinha &= objSTR.PadL(objAUX.FormatDec(drPesquisa(i)("QTD").ToString, 0), 4, " ") & " "

            dPerc = 0
            ' The row's share of iSomPro in percent, e.g. QTD 5 with iSomPro 20 gives 25 with two
            ' decimals. When iSomPro is zero or less, the division is skipped and 0 is printed.
            If iSomPro > 0 Then
                dPerc = 100 * objAUX.IXROVELStrToInt(drPesquisa(i)("QTD")) / iSomPro
            End If
            slinha &= objSTR.PadL(objAUX.FormatDec(dPerc, 2), 5, " ") & "% "

            ' The purchase date is written with DToC(..., True). A null or empty value writes 9
            ' spaces instead, so the columns after it stay aligned.
            If (Not drPesquisa(i)("DATA") Is DBNull.Value) Then
                If drPesquisa(i)("DATA").ToString <> String.Empty Then
                    slinha &= oData.DToC(drPesquisa(i)("DATA").ToString, True)
                Else
                    slinha &= Space(9)
                End If
            Else
                slinha &= Space(9)
            End If

            ' Phone is right-aligned in 12 characters, then a slash, then the mobile number padded
            ' to 11.
            slinha &= objSTR.PadL(drPesquisa(i)("NRO_FONE").ToString, 12, " ") & "/"
            slinha &= objSTR.PadR(drPesquisa(i)("NRO_CELULAR").ToString, 11, " ") & " "

            oSfile.AddText(sfile, slinha & vbNewLine)
            slinha = String.Empty

        Catch ex As Exception
            ' Unlike RelCli009T, errors here are shown in a dialog and not rethrown, so the caller
            ' carries on.
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
