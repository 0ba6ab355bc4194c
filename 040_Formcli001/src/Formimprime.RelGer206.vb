' Builds two fixed-width text reports and writes them through oSfile to the stream passed by
' reference: a daily payment report grouped by store and payment day, and a listing of pending
' titles. Both run a query built by TorneRia.ComandoTxt through the shared oComando and oAdo
' objects. Both write the CAB= header lines only while the shared bgrava flag is False and then
' set it. Rows are laid out with objSTR padding and objAUX.FormatDec. The payment report calls
' SomaLoja to keep per-store sums for the current group, and SomaLoja passes each amount, with the
' caller's dtloja table, to AlimentaLoja; that same table is later handed to SomaTotal.
Imports ADOSeven = Conexao.ADOSeven
Imports System.Windows.Forms
Imports Conexao
Imports Auxiliares
Imports System.IO

Partial Public Class Formimprime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole report body is built up in slinha and written with a single AddText at the end,
    ''' and only when the grand quantity and grand value are both positive. The stream is closed in
    ''' the Finally on every exit, whether the report succeeds or fails.
    ''' </summary>
    Public Sub RelGer206(ByRef slinha As String, ByRef sfile As FileStream, ByRef path As String, Optional ByVal DataDe As String = "", Optional ByVal DataAte As String = "")
        Dim ods As New Auxiliares.Data
        Try
            Dim dtRel As New DataTable
            Dim dtLojas As New DataTable
            Dim dtTitulo As New DataTable
            Dim dtloja As New DataTable
            Dim dtProdu As New DataTable
            Dim dtSoma As New DataTable
            Dim dsPedido As New DataSet
            Dim dTotal As Decimal = 0
            Dim dValorPerdcao As Decimal = 0
            Dim dTotalJuros As Decimal = 0
            Dim oFun As New TorneRia.SFuncoes
            Dim nQtd As Integer
            Dim dVlrLoja As Decimal = 0
            Dim nQtdLoja As Integer
            Dim nQtdTotalLoja As Integer
            Dim dtemp() As DataRow

            Dim sLojas As New String(String.Empty)
            Dim sTotal As New String(String.Empty)
            Dim sDtaPara As New String(String.Empty)

            ' The culture is switched for the duration of the report and switched back in the
            ' Finally, on every way out.
            ods.CultureChange("A")

            ' The query takes its period from datainicio and datafinal. DataDe and DataAte only
            ' appear as text in the header and in the SomaTotal call.
            oComando.Connection = GenericCommand.GenericConnection
            oComando.Parameters.Clear()
            oComando.CommandText = TorneRia.ComandoTxt.RelGer206(datainicio, datafinal)
            oComando.Parameters.AddWithValue("@status", "Q")

            ' When the query fails or returns no rows, nothing is written to the file, not even
            ' the header.
            If oAdo.GenericReadSql(dtRel, oComando, "Titulo", Nothing, True) AndAlso dtRel.Rows.Count > 0 Then

                ' oComando is reused without clearing its parameters, so @status "Q" is still
                ' attached when this second query runs.
                oComando.CommandText = TorneRia.ComandoTxt.ValorPorLoja(datainicio, datafinal)

                ' Executando
                oAdo.GenericReadSql(dtTitulo, oComando, "Titulo", Nothing, True)

                ' Monta a tabela onde será sumarizada a venda por JV - Loja
                MontaLoja(dtloja)

                oShowAlert.lblMSG.Text = "Aguarde, Gerando Relatório..."
                oShowAlert.lblMSG.Refresh()

                ' Called with bLimpa True, SomaLoja replaces dtSoma with an empty table that has
                ' cod_loja and vlr_compra columns, ready for the first group.
                SomaLoja(sTotal, dtSoma, "", 0, True, dtloja)
                ' The header is written only while bgrava is False; setting it afterwards makes
                ' later calls that share the flag skip the header.
                If Not bgrava Then
                    sPath = CurDir() & "\" & "GER206" & FormCli001.sUser & ".TXT"
                    sImp = "GER206"
                    oSfile.CriarArquivo(path, sfile, 5000)
                    slinha = "CAB=" & objSTR.PadR("SISTEMA WELSAREL", 68, " ") & "Data da Geração " & ods.DToC(drEmpresa("DTA_FATURAMENTO")) & " " & ods.DToHS(Date.Now)
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = "CAB=" & "RELATÓRIO QUITAÇÃO DIÁRIA                 >Ger206<                  Posição: " & DataDe & " a " & DataAte
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = String.Empty
                    slinha = "CAB=" & "____________________________________________________________________________________________________"
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = String.Empty
                    slinha = "CAB=" & "        Data        Nro Titulo user. Cod.Cli Nome                           Qtd.       Valor   Juros"
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = String.Empty
                    slinha = "CAB=" & "____________________________________________________________________________________________________"
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    bgrava = True
                    slinha = String.Empty
                End If

                ' Rows are grouped by store code and payment day. dVlrLoja and nQtdTotalLoja hold
                ' the group totals, while dValorPerdcao, nQtdLoja and dTotalJuros run over the
                ' whole report.
                For x As Integer = 0 To dtRel.Rows.Count - 1

                    dTotal = 0
                    nQtd = 0

                    dtProdu = New DataTable

                    ' The first row only opens the first group heading. Later rows take the Else
                    ' path.
                    If sTotal Is String.Empty Then
                        sTotal = dtRel.Rows(x).Item("cod_loja")
                        sDtaPara = ods.DToS(dtRel.Rows(x).Item("dta_pagamento"))
                        slinha = "Quitação da Loja " & sTotal & " do Dia " & ods.DToC(dtRel.Rows(x).Item("dta_pagamento")) & vbCrLf
                    Else
                        ' A change in either the store code or the payment day, with days compared
                        ' as DToS strings, closes the previous group before the current row is
                        ' added.
                        If sTotal <> dtRel.Rows(x).Item("cod_loja") OrElse sDtaPara <> ods.DToS(dtRel.Rows(x).Item("dta_pagamento")) Then
                            slinha = slinha & vbCrLf

                            ' Imprimindo o total de cada loja que contem no título.
                            For k As Integer = 0 To dtSoma.Rows.Count - 1
                                slinha = slinha & "Total de Venda(s) da Loja " & objSTR.PadL(dtSoma.Rows(k).Item("cod_loja"), 4) & " - " & objSTR.PadL(objAUX.FormatDec(dtSoma.Rows(k).Item("vlr_compra").ToString, 2, True), 10, " ") & vbCrLf
                            Next

                            ' Imprimindo o total da loja
                            slinha = slinha & "Sub-Total Loja: " & objSTR.PadR(sTotal, 60) & objSTR.PadL(nQtdTotalLoja, 5) & "  " & objSTR.PadL(objAUX.FormatDec(dVlrLoja.ToString, 2, True), 10, " ") & vbCrLf & vbCrLf & vbCrLf & vbCrLf
                            ' The new group key is taken from the current row, so the row is
                            ' printed under its own heading.
                            sTotal = dtRel.Rows(x).Item("cod_loja")
                            sDtaPara = ods.DToS(dtRel.Rows(x).Item("dta_pagamento"))
                            slinha = slinha & "Quitação da Loja " & objSTR.PadL(sTotal, 4) & " do dia " & ods.DToC(dtRel.Rows(x).Item("dta_pagamento")) & vbCrLf

                            ' Limpando a tabela dos totais das Lojas
                            SomaLoja(sTotal, dtSoma, "", 0, True, dtloja)
                            ' The group totals are reset here but not the report-wide ones, which
                            ' feed the Total Geral line.
                            dVlrLoja = 0
                            nQtdTotalLoja = 0
                        End If
                    End If

                    ' PegaVendaTitulo fills dtProdu with one row per store that took part in this
                    ' title's sale. The row count and qtd values drive the per-store lines and the
                    ' quantity counts.
                    If TorneRia.SFuncoes.PegaVendaTitulo(dtRel.Rows(x).Item("nro_titulo_FINANCEIRO"), dtRel.Rows(x).Item("cod_cliente"), dtProdu, False) Then
                        ' Example: valor_total 100, valor_encargos 5 and valor_acrescimo 2 give
                        ' dTotal 107, which is added to both the group total and the grand total.
                        ' valor_juros is kept apart in its own column.
                        dTotal = dtRel.Rows(x).Item("valor_total") + dtRel.Rows(x).Item("valor_encargos") + dtRel.Rows(x).Item("valor_acrescimo")
                        dVlrLoja += dTotal
                        dValorPerdcao += dTotal
                        sLojas = String.Empty
                        For i As Integer = 0 To dtProdu.Rows.Count - 1
                            sLojas = sLojas & "Loja " & objSTR.PadL(dtProdu.Rows(i).Item("cod_loja").ToString, 4) & Space(4) & objSTR.PadL(objAUX.FormatDec(dtProdu.Rows(i).Item("VLR_PAGAMENTO").ToString, 2, True), 10, " ") & "  " & vbCrLf

                            ' Soma total da Loja
                            SomaLoja(sTotal, dtSoma, objSTR.PadL(dtProdu.Rows(i).Item("cod_loja").ToString, 4), CDec(dtProdu.Rows(i).Item("VLR_PAGAMENTO")), False, dtloja)
                            ' The same qtd goes into three counters: this title, the current
                            ' group, and the whole report.
                            nQtd = nQtd + dtProdu.Rows(i).Item("qtd")
                            nQtdTotalLoja = nQtdTotalLoja + dtProdu.Rows(i).Item("qtd")
                            nQtdLoja = nQtdLoja + dtProdu.Rows(i).Item("qtd")
                        Next
                        ' Column widths 19+1+10+1+5+1+7+1+30+1 place the quantity at column 76,
                        ' followed by the value (10) and the interest (7), for a 100-character
                        ' line. The per-store lines in sLojas follow underneath.
                        slinha = slinha & objSTR.PadR(ods.DToCT(dtRel.Rows(x).Item("dta_pagamento")), 19, " ") & " " & objSTR.PadL(dtRel.Rows(x).Item("NRO_TITULO_FINANCEIRO").ToString, 10, " ") & " " & objSTR.PadL(dtRel.Rows(x).Item("cod_caixa").ToString, 5, " ") & " " & objSTR.PadL(dtRel.Rows(x).Item("cod_cliente").ToString, 7, " ") & " " & objSTR.PadR(dtRel.Rows(x).Item("nome_fantasia").ToString, 30, " ") & " " & objSTR.PadL(nQtd, 5, " ") & " " & objSTR.PadL(objAUX.FormatDec(dTotal.ToString, 2, True), 10, " ") & " " & objSTR.PadL(objAUX.FormatDec(dtRel.Rows(x).Item("valor_juros").ToString, 2, True), 7, " ") & vbCrLf & sLojas

                        ' Matches rows of the ValorPorLoja result by title number, client and
                        ' title generation date, the date converted by DToST. Each match adds an
                        ' indented store line.
                        dtemp = dtTitulo.Select("NRO_TITULO = '" & dtRel.Rows(x).Item("NRO_TITULO_FINANCEIRO").ToString & "' AND COD_CLIENTE = '" & dtRel.Rows(x).Item("cod_cliente").ToString & "' AND DTA_GERACAO_TITULO = '" & ods.DToST(dtRel.Rows(x).Item("DTA_TITULO_FINANCEIRO").ToString, False) & "'")

                        If dtemp.Count > 0 Then
                            For i As Integer = 0 To dtemp.Count - 1
                                slinha = slinha & Space(10) & dtemp(i).Item("COD_LOJA") & "-" & objSTR.PadR(dtemp(i).Item("DSC_LOJA"), 50, " ") & Space(1) & objSTR.PadL(objAUX.FormatDec(dtemp(i).Item("VLR_PAGAMENTO"), 2, True), 7, " ") & vbCrLf
                            Next
                        End If

                        dTotalJuros += dtRel.Rows(x).Item("valor_juros")
                        ' There is no group change after the last row, so the closing store totals
                        ' and subtotal are written here instead.
                        If x = dtRel.Rows.Count - 1 Then
                            slinha = slinha & vbCrLf
                            ' Imprimindo o total de cada loja que contem no título.
                            For k As Integer = 0 To dtSoma.Rows.Count - 1
                                slinha = slinha & "Total de Venda(s) da Loja " & objSTR.PadL(dtSoma.Rows(k).Item("cod_loja"), 4) & " - " & objSTR.PadL(objAUX.FormatDec(dtSoma.Rows(k).Item("vlr_compra").ToString, 2, True), 10, " ") & vbCrLf
                            Next
                            slinha = slinha & "Sub-Total Loja: " & objSTR.PadR(dtRel.Rows(x).Item("cod_loja").ToString, 60) & objSTR.PadL(nQtdTotalLoja, 5) & "  " & objSTR.PadL(objAUX.FormatDec(dVlrLoja.ToString, 2, True), 10, " ") & vbCrLf & vbCrLf & vbCrLf & vbCrLf
                        End If
                    Else
                        ' When PegaVendaTitulo returns False, the title still counts in the value
                        ' totals but counts as quantity 1. It adds nothing to dtSoma and prints no
                        ' per-store sales lines.
                        dTotal = dtRel.Rows(x).Item("valor_total") + dtRel.Rows(x).Item("valor_encargos") + dtRel.Rows(x).Item("valor_acrescimo")
                        dVlrLoja += dTotal
                        dValorPerdcao += dTotal
                        sLojas = String.Empty

                        nQtdTotalLoja = nQtdTotalLoja + 1
                        nQtdLoja = nQtdLoja + 1

                        slinha = slinha & objSTR.PadR(ods.DToCT(dtRel.Rows(x).Item("dta_pagamento")), 19, " ") & " " & objSTR.PadL(dtRel.Rows(x).Item("nro_titulo_FINANCEIRO").ToString, 10, " ") & " " & objSTR.PadL(dtRel.Rows(x).Item("cod_caixa").ToString, 5, " ") & " " & objSTR.PadL(dtRel.Rows(x).Item("cod_cliente").ToString, 7, " ") & " " & objSTR.PadR(dtRel.Rows(x).Item("nome_fantasia").ToString, 30, " ") & " " & objSTR.PadL("1", 5, " ") & " " & objSTR.PadL(objAUX.FormatDec(dTotal.ToString, 2, True), 10, " ") & " " & objSTR.PadL(objAUX.FormatDec(dtRel.Rows(x).Item("valor_juros").ToString, 2, True), 7, " ") & vbCrLf & sLojas

                        dtemp = dtTitulo.Select("NRO_TITULO = '" & dtRel.Rows(x).Item("NRO_TITULO_FINANCEIRO").ToString & "' AND COD_CLIENTE = '" & dtRel.Rows(x).Item("cod_cliente").ToString & "' AND DTA_GERACAO_TITULO = '" & ods.DToST(dtRel.Rows(x).Item("DTA_TITULO_FINANCEIRO").ToString, False) & "'")

                        If dtemp.Count > 0 Then
                            For i As Integer = 0 To dtemp.Count - 1
                                slinha = slinha & Space(10) & dtemp(i).Item("COD_LOJA") & "-" & objSTR.PadR(dtemp(i).Item("DSC_LOJA"), 50, " ") & Space(1) & objSTR.PadL(objAUX.FormatDec(dtemp(i).Item("VLR_PAGAMENTO"), 2, True), 7, " ") & vbCrLf
                            Next
                        End If

                        dTotalJuros += dtRel.Rows(x).Item("valor_juros")
                        If x = dtRel.Rows.Count - 1 Then
                            ' In this branch the closing subtotal has no per-store total lines,
                            ' even when earlier rows of the same group added entries to dtSoma.
                            slinha = slinha & vbCrLf & "Sub-Total Loja: " & objSTR.PadR(dtRel.Rows(x).Item("cod_loja").ToString, 60) & objSTR.PadL(nQtdTotalLoja, 5) & "  " & objSTR.PadL(objAUX.FormatDec(dVlrLoja.ToString, 2, True), 10, " ") & vbCrLf & vbCrLf & vbCrLf & vbCrLf
                        End If
                    End If
                Next

                ' When no title was counted or the grand value is zero or negative, the
                ' accumulated body is discarded and the file keeps only its header.
                If nQtdLoja > 0 AndAlso dValorPerdcao > 0 Then
                    ' The 76-character label lines the grand quantity up with the detail quantity
                    ' column, followed by the grand value and the total interest.
                    slinha = slinha & objSTR.PadR("Total Geral: ", 76, " ") & objSTR.PadL(nQtdLoja, 5, " ") & " " & objSTR.PadL(objAUX.FormatDec(dValorPerdcao.ToString, 2, True), 10, " ") & " " & objSTR.PadL(objAUX.FormatDec(dTotalJuros.ToString, 2, True), 7, " ") & vbCrLf & vbCrLf & vbCrLf
                    ' The text SomaTotal returns from the report-wide dtloja table is appended
                    ' after the grand total.
                    slinha = slinha & SomaTotal(dtloja, DataDe, DataAte)
                    oSfile.AddText(sfile, slinha)
                End If

            End If

        Catch ex As Exception
            Try
                If sfile IsNot Nothing Then
                    sfile.Close()
                End If
            Catch exc As Exception

            End Try
            ' The original message is rethrown inside a new exception prefixed with Ger2006. Any
            ' failure while closing the stream is ignored so that it cannot hide the original
            ' error.
            Throw New Exception("Ger2006" & vbCrLf & ex.Message)
        Finally
            ' The stream is closed here even after a successful run, so it cannot be written again
            ' once this method returns.
            If sfile IsNot Nothing Then
                sfile.Close()
            End If
            ' The culture is switched back to "V" on every exit.
            ods.CultureChange("V")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps a running sum per store in dtloja, which the caller passes as dtSoma and holds the
    ''' current group only. dtLojasoma, the caller's report-wide dtloja, is passed on to
    ''' AlimentaLoja together with sLojaQui, the current group's store code.
    ''' </summary>
    Private Sub SomaLoja(ByVal sLojaQui As String, ByRef dtloja As DataTable, ByVal sLoja As String, ByVal dCompra As Decimal, ByVal bLimpa As Boolean, ByRef dtLojasoma As DataTable)
        Try
            ' Qdo começa tem que limpar a tabela
            If bLimpa Then
                ' dtloja is ByRef, so the caller's variable now points to a fresh, empty table.
                ' The other arguments are ignored on this path.
                dtloja = New DataTable
                dtloja.Columns.Add("cod_loja")
                dtloja.Columns.Add("vlr_compra")
            Else
                ' Example: with one row ("1", 50), adding ("1", 20) finds the match at i=0 and
                ' makes it 70. Adding ("2", 30) finds no match at i=0, which is also the last
                ' index, so a new row is appended.
                If dtloja.Rows.Count >= 1 Then
                    For i As Integer = 0 To dtloja.Rows.Count - 1
                        ' The store code is trimmed before comparing and storing, so padded codes
                        ' such as those built with PadL match their unpadded rows.
                        If i <= dtloja.Rows.Count - 1 AndAlso dtloja.Rows(i).Item("cod_loja") = Trim(sLoja) Then
                            dtloja.Rows(i).Item("vlr_compra") = dCompra + dtloja.Rows(i).Item("vlr_compra")
                            AlimentaLoja(sLojaQui, dtLojasoma, dtloja.Rows(i).Item("cod_loja"), dCompra)
                            Exit For
                        ElseIf i = dtloja.Rows.Count - 1 Then
                            dtloja.Rows.Add(Trim(sLoja), dCompra)
                            AlimentaLoja(sLojaQui, dtLojasoma, Trim(sLoja), dCompra)
                        End If
                    Next
                Else
                    ' An empty table takes the first store directly.
                    dtloja.Rows.Add(Trim(sLoja), dCompra)
                    AlimentaLoja(sLojaQui, dtLojasoma, Trim(sLoja), dCompra)
                End If
            End If
        Catch ex As Exception
            ' Errors are shown in a message box and swallowed, so the report continues without
            ' that amount.
            MessageBox.Show(ex.Message, "Erro SomaLoja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Lists pending titles (status "A") with due date, title number, client, name, client type and
    ''' value, and writes each row to the stream as soon as it is formatted. The total line and the
    ''' closing of the stream follow the loop.
    ''' </summary>
    Public Sub RelCat006(ByRef slinha As String, ByRef sfile As FileStream, ByRef path As String, Optional ByVal DataDe As String = "", Optional ByVal DataAte As String = "")
        Dim dtRel As New DataTable
        Dim dTotal As Decimal = 0
        Try
            oComando.Connection = GenericCommand.GenericConnection
            oComando.Parameters.Clear()
            oComando.CommandText = TorneRia.ComandoTxt.RelCat006(datainicio, datafinal)
            oComando.Parameters.AddWithValue("@status", "A")
            ' Only the success of the read is checked. A query with no rows still writes the
            ' header and a Total Geral line of zero.
            If oAdo.GenericReadSql(dtRel, oComando, "Titulo", Nothing, True) Then
                oShowAlert.lblMSG.Text = "Aguarde, Gerando Relatório..."
                oShowAlert.lblMSG.Refresh()
                If Not bgrava Then
                    sPath = CurDir() & "\" & "CTA006" & FormCli001.sUser & ".TXT"
                    sImp = "GER206"
                    oSfile.CriarArquivo(path, sfile, 5000)
                    slinha = "CAB=" & "SISTEMA WELSAREL"
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    ' The culture is switched only while the generation date is formatted for the
                    ' header, then switched back.
                    oData.CultureChange("A")
                    slinha = "CAB=" & "RELATÓRIO TITULO PENDENTE                >CTA006<               DATA DA GERAÇÃO " & oData.DToCT(Date.Now)
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    oData.CultureChange("V")
                    slinha = String.Empty
                    slinha = "CAB=" & "___________________________________________________________________________________________________"
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = String.Empty
                    slinha = "CAB=" & "  Data Vencimento    Nro Titulo   Cod.Cli   Nome                                     Tp    Valor   "
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = String.Empty
                    slinha = "CAB=" & "___________________________________________________________________________________________________"
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    bgrava = True
                End If
                For x As Integer = 0 To dtRel.Rows.Count - 1
                    slinha = String.Empty
                    slinha = objSTR.PadR(oData.DToCT(dtRel.Rows(x).Item("DTA_VENCIMENTO")), 20, " ") & " "
                    slinha = slinha & objSTR.PadR(dtRel.Rows(x).Item("NRO_TITULO_FINANCEIRO").ToString, 12, " ") & " "
                    slinha = slinha & objSTR.PadR(dtRel.Rows(x).Item("COD_CLIENTE").ToString, 9, " ") & " "
                    slinha = slinha & objSTR.PadR(dtRel.Rows(x).Item("NOME_FANTASIA").ToString, 40, " ") & " "
                    ' Client type codes 1 to 5 map to fixed three-character tags. Any other value,
                    ' including a missing one, prints OU.
                    Select Case dtRel.Rows(x).Item("COD_TIPO_CLIENTE")
                        Case 1
                            slinha = slinha & "NO "
                        Case 2
                            slinha = slinha & "RE "
                        Case 3
                            slinha = slinha & "CC "
                        Case 4
                            slinha = slinha & "CN "
                        Case 5
                            slinha = slinha & "PB "
                        Case Else
                            slinha = slinha & "OU "
                    End Select
                    ' The row value is printed with its plain ToString, while the total below goes
                    ' through FormatDec.
                    slinha = slinha & objSTR.PadL(dtRel.Rows(x).Item("VALOR_TOTAL").ToString, 11, " ") & " "
                    dTotal = dTotal + dtRel.Rows(x).Item("VALOR_TOTAL")
                    oSfile.AddText(sfile, slinha & vbCrLf)
                Next
                slinha = " " & vbCrLf
                oSfile.AddText(sfile, slinha & vbCrLf)
                ' The total label is padded to 90 characters and followed by the 11-character
                ' formatted sum of VALOR_TOTAL.
                slinha = objSTR.PadR("Total Geral", 90, " ")
                slinha = slinha & objSTR.PadL(objAUX.FormatDec(dTotal.ToString, 2, True), 11, " ") & " "
                oSfile.AddText(sfile, slinha & vbCrLf)
                ' The stream is released here after a successful run, so the file holds only this
                ' report.
                sfile.Dispose()
                sfile.Close()
            End If
        Catch ex As Exception
            Try
                sfile.Dispose()
                sfile.Close()
            Catch exc As Exception
            End Try
            ' The stream is released first, ignoring any failure to do so, and then the caught
            ' exception is thrown again unchanged.
            Throw ex
        End Try
    End Sub


End Class
