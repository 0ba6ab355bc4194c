' Writes two fixed-width text reports, one source row per call, reading rows from the form-level
' array drPesquisa and appending to a stream opened on the first call. RelCli008 lists each
' client's quantity and total and labels it with a letter from A to D. CompCli008 keeps a running
' total in sAuxValor and moves iAuxCount to the next letter once that total reaches the Valor_abc
' threshold of the current dtTababc row, advancing only between rows whose totals differ; a second
' letter column comes from dtOffline. RelCli009 lists overdue sales grouped by client, with a
' heading per new client, a subtotal when the client changes and a grand total at the last row,
' and hands each sale line to complementocli009. Both reports rely on form-level state carried
' between calls (bgrava, the running sums, the current client code), so rows must be fed in order
' from index 0.
Imports Auxiliares.Publicas
Imports Conexao.Conexao

Partial Public Class Formimprime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' COMANDO CLI008 ENVIA UM INT COM INDICE DE 0 A N DO DATAROW COM DADOS DE INCIO AO FIM NA ORDEM DECRESCELNTE DE TOTAL
    ''' RETORNAR VALOR_ABC QTD_ITENS_ABC = DADOS NORMAIS DO SQL
    ''' RETORNA QTD VALOR
    ''' </summary>
    Private Sub RelCli008(ByVal i As Integer, espec As Integer, ByRef sfile As IO.Stream)
        Dim Values As String = New [String](String.Empty)
        Dim nome As String = New [String](String.Empty)
        Dim curva As String = New [String](String.Empty)
        Dim qtd As String = New [String](String.Empty)
        Dim valor As String = New [String](String.Empty)
        Dim auxcurva As String = New [String](String.Empty)
        Dim curvaEmp As String = New [String](String.Empty)
        Dim auxcodigo As String = New [String](String.Empty)

        x = 0
        Try
            sLinha = String.Empty
            drDepe = Nothing
            dtTable = Nothing
            ' A row is written only when its Total is not null; a null Total skips the row
            ' entirely, so it neither appears nor feeds the running sum behind the letters.
            If drPesquisa IsNot DBNull.Value AndAlso drPesquisa(i).Item("Total") IsNot DBNull.Value Then
                ' The file and its headings are created once per run: with bgrava False, the first
                ' printable row opens CLI008<user>.TXT in the current directory and sets bgrava
                ' True, and later rows only append.
                If bgrava = False And drPesquisa.Length > 0 Then
                    sPath = CurDir() & "\CLI008" & sUser & ".TXT"
                    sImp = "CLI001"

                    ' Heading lines carry the CAB= prefix, which the data lines written below do
                    ' not.
                    oSfile.CriarArquivo(sPath, sfile, 5000)
                    sLinha = "CAB=SISTEMA WELSAREL"
                    oSfile.AddText(sfile, sLinha + vbNewLine)
                    sLinha = "CAB=RELATÓRIO CURVA QUANTIDADE E VALOR   >CLI008<   DATA DA GERAÇÃO: " & oData.DToCT(Date.Now)
                    oSfile.AddText(sfile, sLinha + vbNewLine)

                    sLinha = "CAB=_____________________________________________________________________________________"
                    oSfile.AddText(sfile, sLinha + vbNewLine)
                    sLinha = "CAB=CÓDIGO  NOME DO CLIENTE                     ITENS      TOTAL      VALOR    QTDE "
                    oSfile.AddText(sfile, sLinha + vbNewLine)

                    bgrava = True
                End If

                sLinha = String.Empty

                ' A code of exactly 7 characters gets a trailing space; any other length is passed
                ' to objSTR.PadR with width 7.
                If drPesquisa(i).Item("COD_CLIENTE").ToString.Length = 7 Then
                    auxcodigo = drPesquisa(i).Item("COD_CLIENTE").ToString & " "
                Else
                    sNome = drPesquisa(i).Item("COD_CLIENTE").ToString()
                    auxcodigo = objSTR.PadR(sNome, 7, " ")
                End If
                ' The name is fitted to 30 characters. Exactly 30 gets a trailing space, and
                ' longer names are cut to their first 30 plus a space, so a 35-character name
                ' keeps characters 0 to 29. Shorter names go through objSTR.PadR with width 30.
                If drPesquisa(i).Item("NOME_FANTASIA").ToString.Length = 30 Then
                    nome = drPesquisa(i).Item("NOME_FANTASIA").ToString & " "
                ElseIf drPesquisa(i).Item("NOME_FANTASIA").ToString.Length > 30 Then
                    nome = drPesquisa(i).Item("NOME_FANTASIA").ToString.Substring(0, 30) & " "
                Else
                    sNome = drPesquisa(i).Item("NOME_FANTASIA").ToString
                    nome = objSTR.PadR(sNome, 30, " ")
                End If
                If drPesquisa.Length > 0 Then
                    ' Quantity and total use the decimal places set in iCasasQtd and iCasasVlr,
                    ' right-aligned in 10-character fields.
                    Values = objAUX.FormatDec(drPesquisa(i)("qtd"), Almevik.ProPublicas.iCasasQtd, True)
                    qtd = objSTR.PadL(Values, 10, " ") & " "
                    Values = objAUX.FormatDec(drPesquisa(i).Item("total").ToString(), Almevik.ProPublicas.iCasasVlr, True)
                    valor = objSTR.PadL(Values, 10, " ")
                    'faz logica para indicar qual a curva do programa de acordo com a ordem de insercao da linha
                    'logica com inicio no 0, ou seja, indice 1 = verificar se existe uma linha acima (comparar qtd de itens) e indice (x)= verificar se existe linha acima e abaixo (desempate, nao verifica soma)
                    If iAuxCount = 0 And dtTababc.Rows.Count > 0 Then
                        auxcurva = "A"
                        ' The parentheses around iAuxCount pass a copy to the ByRef count
                        ' parameter, so count's increment inside CompCli008 does not reach
                        ' iAuxCount; the letter advances only where CompCli008 changes iAuxCount
                        ' itself.
                        CompCli008("depois", 0, "", (iAuxCount))
                    ElseIf iAuxCount = 1 And dtTababc.Rows.Count > 1 Then
                        auxcurva = "B"
                        CompCli008("depois", 0, "", (iAuxCount))
                    ElseIf iAuxCount = 2 And dtTababc.Rows.Count > 2 Then
                        auxcurva = "C"
                        CompCli008("depois", 0, "", (iAuxCount))
                    ElseIf iAuxCount = 3 And dtTababc.Rows.Count > 3 Then
                        auxcurva = "D"
                        CompCli008("depois", 0, "", (iAuxCount))
                    End If
                    ' The second letter column is looked up by client code in dtOffline and stays
                    ' empty when no row matches.
                    drDepe = dtOffline.Select("COD_CLIENTE = '" & drPesquisa(i).Item("COD_CLIENTE") & "'")

                    curvaEmp = String.Empty
                    If drDepe.Length > 0 Then curvaEmp = drDepe(0)("curva").ToString()

                Else
                    qtd = "0"
                    valor = "0,00"
                    auxcurva = dtTababc.Rows(dtTababc.Rows.Count - 1).Item("Valor_abc")
                    curvaEmp = dtTababc.Rows(dtTababc.Rows.Count - 1).Item("Itens_abc")

                End If
                dtTable = Nothing ' limpa a table de comparação de itens (desempata empate sobre os valores)
                ' Final columns are code, name, quantity, total, the value letter padded left to 8
                ' and the dtOffline letter padded left to 7, separated by single spaces.
                sLinha = objSTR.PadL(auxcodigo, 7, " ") & " " & objSTR.PadL(nome, 30, " ") & " " & objSTR.PadL(qtd, 10, " ") & " " & objSTR.PadL(valor, 10, " ") & " " & objSTR.PadL(auxcurva, 8, " ") & " " & objSTR.PadL(curvaEmp, 7, " ")

                oSfile.AddText(sfile, sLinha + vbNewLine)
            End If
        Catch ex As Exception
            ' Errors, including those rethrown by CompCli008, are shown in a box and swallowed.
            ' Every write for the row comes after the failing step, so the row is skipped and the
            ' caller goes on with the next index.
            MessageBox.Show(Me, ex.Message, "Erro RelCli008", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' usa como parâmetro o indice da tabela empresa que indica no dtTababc o valor e qtd necessaria para a curva
    ''' </summary>
    Private Sub CompCli008(ByVal posicao As String, Optional ByRef AuxCur As Integer = 0, Optional ByRef Soma As String = "", Optional ByRef count As Integer = 0)
        ' The DEPOIS branch reads the row at the form-level index i and updates sAuxValor and
        ' iAuxCount directly, while the ANTES branch walks drDepe and changes only its ByRef Soma
        ' and count.
        Try
            ' posicao is matched case-insensitively, and any other value does nothing.
            Select Case posicao.ToUpper
                Case "ANTES"

                    '== IF PEGAR O VALOR E CODIGO DO PRODUTO ANTERIOR
                    If drDepe.Length > AuxCur + 1 AndAlso Val(Soma) + Val(drDepe(AuxCur).Item("QTD").ToString()) >= Val(dtTababc.Rows(count)("itens_abc")) Then
                        If (drDepe(AuxCur + 1).Item("QTD").ToString()) <> drDepe(AuxCur).Item("QTD").ToString() Then
                            Soma = String.Empty
                            count = count + 1
                        End If
                    ElseIf drDepe.Length > AuxCur + 1 AndAlso Val(Soma) + Val(drDepe(AuxCur).Item("QTD").ToString()) >= Val(dtTababc.Rows(count)("itens_abc")) AndAlso drDepe(AuxCur + 1).Item("QTD").ToString() = drDepe(AuxCur).Item("QTD").ToString() Then
                        Soma = Val(Soma) + Val(drDepe(AuxCur).Item("qtd").ToString())
                    ElseIf drDepe.Length > AuxCur + 1 AndAlso Val(Soma) + Val(drDepe(AuxCur).Item("QTD").ToString()) <= Val(dtTababc.Rows(count)("itens_abc")) Then
                        Soma = Val(Soma) + Val(drDepe(AuxCur).Item("qtd").ToString())

                    ElseIf Val(Soma) + Val(drDepe(AuxCur).Item("QTD").ToString()) < Val(dtTababc.Rows(count)("itens_abc")) Then
                        Soma = Val(Soma) + Val(drDepe(AuxCur).Item("qtd").ToString())

                    End If
                Case "DEPOIS"
                    ' Tests whether the running value plus this row's Total reaches the current
                    ' letter's Valor_abc, reading both with Val, which accepts only a dot as
                    ' decimal separator. Example: threshold 1000, sAuxValor 800 and Total 300 give
                    ' 1100. If the next Total is 250, the sum is cleared and iAuxCount goes from 0
                    ' to 1, so the next row prints B. If the next Total is also 300, the sum
                    ' becomes 1100 and the next row stays A.
                    If Val(sAuxValor.ToString()) + Val(drPesquisa(i).Item("Total").ToString()) >= Val(dtTababc.Rows(count)("Valor_abc")) Then

                        If drPesquisa.Length > i + 1 AndAlso drPesquisa(i + 1).Item("Total").ToString() <> drPesquisa(i).Item("Total").ToString() Then

                            sAuxValor = String.Empty
                            iAuxCount = iAuxCount + 1
                        ElseIf drPesquisa.Length > i + 1 AndAlso drPesquisa(i + 1).Item("Total").ToString() = drPesquisa(i).Item("Total").ToString() Then
                            sAuxValor = Val(sAuxValor.ToString()) + Val(drPesquisa(i).Item("Total").ToString())
                        Else
                            ' On the last row the sum is simply kept, since no later row needs a
                            ' letter.
                            sAuxValor = Val(sAuxValor.ToString()) + Val(drPesquisa(i).Item("Total").ToString())

                        End If
                        ' This increment changes only the copy passed in by RelCli008.
                        count = count + 1
                    ElseIf Val(sAuxValor.ToString()) + Val(drPesquisa(i).Item("Total").ToString()) <= Val(dtTababc.Rows(count)("Valor_abc")) Then
                        sAuxValor = Val(sAuxValor.ToString()) + Val(drPesquisa(i).Item("Total").ToString())

                    End If

            End Select
        Catch ex As Exception
            ' The message is wrapped and rethrown for RelCli008 to display.
            Throw New Exception("Erro " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one row of the overdue-accounts report per call and resets the caller's x and
    ''' sLinhaRel through its ByRef parameters. Rows must arrive grouped by COD_CLIENTE, because a
    ''' heading and a subtotal are written whenever the code differs from the last printed row's
    ''' code.
    ''' </summary>
    Private Sub RelCli009(ByRef sLinhaRel As String, ByRef y As Integer, ByRef x As Integer, ByRef i As Integer, ByRef sfile As IO.Stream, ByRef espec As Integer)
        Dim Values As String = New [String](String.Empty)
        Try
            dtTable = Nothing
            sLinhaRel = String.Empty
            x = 0
            dDias = 0
            bImpri = False

            ' The first call of a run opens CLI009<user>.TXT, writes the headings and zeroes
            ' dValor, the grand total that complementocli009 adds to.
            If bgrava = False And drPesquisa.Length > 0 Then
                sPath = CurDir() & "\CLI009" & sUser & ".TXT"
                sImp = "CLI009"


                oSfile.CriarArquivo(sPath, sfile, 5000)

                sLinhaRel = "CAB=SISTEMA WELSAREL"
                oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                sLinhaRel = "CAB=RELATÓRIO DE CONTAS VENCIDAS   >CLI009<      DATA DA GERAÇÃO: " & oData.DToCT(Date.Now)
                oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                sLinhaRel = "CAB=_________________________________________________________________________________"
                oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                sLinhaRel = "CAB=CÓDIGO  NOME DO CLIENTE                TIPO CLIENTE   TELEFONE  DATA VENCIMENTO"
                oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                sLinhaRel = String.Empty
                bgrava = True
                dValor = 0
            End If
            'traz todos os pagamentos com data vencidad menor que data atual / dia carencia = 0
            dDias = Val(drPesquisa(i).Item("DIAS_CARENCIA").ToString.Replace(",", "."))
            ' A row with a due date is always printed. One without is printed only if sale date
            ' plus grace days falls before the company's DTA_FATURAMENTO; a sale on day 1 with 30
            ' grace days comes out as day 31 and prints once the billing date is later.
            If drPesquisa(i).Item("DTA_VENCIMENTO") IsNot DBNull.Value Then

                bImpri = True
            Else
                Dim oDate As Date = New Date
                oDate = drPesquisa(i).Item("DTA_HRA_VENDA")
                oDate = oDate.AddDays(dDias)
                If oDate < drEmpresa("DTA_FATURAMENTO") Then ' verificar vencimento dos COnvênios
                    bImpri = True
                End If
            End If


            If bImpri Then ' aqui começa a impressão
                ' A new client code closes the previous client's block, writing its subtotal if
                ' above zero, and then writes the heading line for the new client.
                If sCodCli <> drPesquisa(i).Item("COD_CLIENTE").ToString Then

                    If dAuxSoma > 0 Then
                        sLinhaRel = "Total   " & objSTR.PadR(sDscCli, 32, " ") & Space(14) & objSTR.PadL(objAUX.FormatDec(dAuxSoma.ToString, 2, True), 12, " ")
                        oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                        sLinhaRel = " " + vbNewLine
                        dAuxSoma = 0
                    End If
                    sCodCli = drPesquisa(i).Item("COD_CLIENTE").ToString
                    sDscCli = drPesquisa(i).Item("NOME_FANTASIA").ToString
                    ' Tipo_Cliente receives sLinhaRel by reference, and the phone and due date are
                    ' appended to whatever it leaves there.
                    Tipo_Cliente(sLinhaRel, 99)
                    ' Phones of exactly 8 characters are copied as they are; others go through
                    ' objSTR.PadR with width 8.
                    If drPesquisa(i).Item("NRO_FONE").ToString.Length = 8 Then
                        sLinhaRel = sLinhaRel & drPesquisa(i).Item("NRO_FONE").ToString() & "  "
                    Else
                        sNome = drPesquisa(i).Item("NRO_FONE").ToString()
                        sNome = objSTR.PadR(sNome, 8, " ")
                        sLinhaRel = sLinhaRel & sNome & "  "
                    End If

                    ' A missing due date prints the placeholder __/__/____ instead.
                    If drPesquisa(i).Item("DTA_VENCIMENTO").ToString.Length = 0 Then
                        sLinhaRel &= "__/__/____"
                    Else
                        sLinhaRel = sLinhaRel & oData.DToC(CDate(drPesquisa(i).Item("DTA_VENCIMENTO").ToString()))
                    End If
                    oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                    sLinhaRel = String.Empty
                    ' Column headings for the sale lines that complementocli009 writes under this
                    ' client.
                    sLinhaRel = Space(7) + "Loja      Venda/Titulo      Data                      Valor"
                    oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                End If
                ' bVenci is set for each row before its sale line is written, following that
                ' row's own due date.
                bVenci = drPesquisa(i).Item("DTA_VENCIMENTO").ToString.Length > 0
                ' complementocli009 builds its line in sLinha for the row at the form-level i, and
                ' adds each printed amount to both dValor and dAuxSoma.
                complementocli009(espec, sfile)

            End If
            'complemento de impressão com o valor total depois de ir para cada impressão do cliente

            If i = drPesquisa.Length - 1 Then

                ' At the last index the final client's subtotal and the grand total are written,
                ' even when that last row itself was not printed.
                If dAuxSoma > 0 Then
                    sLinhaRel = "Total   " & objSTR.PadR(sDscCli, 32, " ") & Space(14) & objSTR.PadL(objAUX.FormatDec(dAuxSoma.ToString, 2, True), 12, " ")
                    oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                    sLinhaRel = " " + vbNewLine
                    dAuxSoma = 0
                End If
                ' Writes a line holding one space followed by an empty line, separating the grand
                ' total from the last client block.
                sLinhaRel = " " + vbNewLine
                oSfile.AddText(sfile, sLinhaRel + vbNewLine)
                sLinhaRel = objSTR.PadR("Total Geral ", 55, " ") & objSTR.PadL(objAUX.FormatDec(dValor.ToString, 2, True), 11, " ")
                oSfile.AddText(sfile, sLinhaRel + vbNewLine)
            End If


        Catch ex As Exception
            ' Prefixes the method name and rethrows to the caller.
            Throw New Exception("RelCli009" + vbNewLine + ex.Message)
        End Try
    End Sub

    Private Sub complementocli009(ByRef espec As String, ByRef sfile As IO.Stream)
        ' bg is never changed, so the first case below handles rows with a due date and the second
        ' handles rows without one.
        Dim bg As Boolean = True
        Dim auxDate As DateTime = New DateTime
        Dim auxV As Decimal = 0
        Try
            Select Case bVenci
                Case bg
                    sLinha = String.Empty
                    sNome = drPesquisa(i).Item("NRO_VENDA").ToString()
                    sNome = objSTR.PadR(sNome, 7, " ")
                    sLinha &= Space(7) & objSTR.PadR(drPesquisa(i).Item("COD_LOJA").ToString, 4, " ") & "       " & sNome
                    If drPesquisa(i).Item("DTA_HRA_VENDA").ToString.Length = 0 Then
                        sLinha &= "       __/__/____  "

                    Else
                        sNome = oData.DToC(CDate(drPesquisa(i).Item("DTA_HRA_VENDA").ToString()))
                        sNome = objSTR.PadR(sNome, 10, " ")
                        sLinha &= "       " & sNome & " "
                    End If
                    If drPesquisa(i).Item("JUROS_DIA") IsNot DBNull.Value Then

                        ' With JUROS_DIA present, the amount is the oJuros.Atraso result for
                        ' billing date, due date, daily rate, grace days and payment value,
                        ' formatted to 2 decimals; otherwise the raw VLR_PAGAMENTO is printed
                        ' without formatting.
                        sNome = objAUX.FormatDec(oJuros.Atraso(oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO"))), drPesquisa(i).Item("DTA_VENCIMENTO"), drPesquisa(i).Item("JUROS_DIA"), dDias, drPesquisa(i).Item("VLR_PAGAMENTO"), "", False), 2, True)
                    Else
                        sNome = drPesquisa(i).Item("VLR_PAGAMENTO")
                    End If

                    sNome = objSTR.PadL(sNome, 12, " ")
                    sLinha &= Space(11) & sNome
                    ' The padded text is read back after turning the comma into a dot, so "
                    ' 150,75" gives 150.75; auxV starts at 0 and therefore holds just this amount.
                    auxV += Val(sNome.Replace(",", "."))
                    dValor += auxV
                    dAuxSoma += auxV
                Case False
                    auxDate = drPesquisa(i).Item("DTA_HRA_VENDA")
                    auxDate = auxDate.AddDays(Val(drPesquisa(i).Item("DIAS_CARENCIA").ToString.Replace(",", ".")))
                    ' Rows without a due date repeat the grace-day test from RelCli009, and a row
                    ' failing it leaves through Exit Sub without writing a line.
                    If auxDate < drEmpresa("DTA_FATURAMENTO") Then
                        sLinha = String.Empty

                        sNome = drPesquisa(i).Item("NRO_VENDA").ToString()
                        sNome = objSTR.PadR(sNome, 7, " ")
                        sLinha &= Space(7) & objSTR.PadR(drPesquisa(i).Item("COD_LOJA").ToString, 4, " ") & "       " & sNome
                        If drPesquisa(i).Item("DTA_HRA_VENDA").ToString.Length = 0 Then
                            sLinha &= "       __/__/____  "

                        Else
                            sNome = oData.DToC(CDate(drPesquisa(i).Item("DTA_HRA_VENDA").ToString()))
                            sNome = objSTR.PadR(sNome, 10, " ")
                            sLinha &= "       " & sNome & " "
                        End If
                        'verifica se existe juros e faz o calculo para total
                        If drPesquisa(i).Item("JUROS_DIA") IsNot DBNull.Value AndAlso drPesquisa(i).Item("JUROS_DIA") > 0 Then

                            sNome = oJuros.AtrasoVenda(oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), drPesquisa(i).Item("JUROS_DIA"), drPesquisa(i).Item("DIAS_CARENCIA"), drPesquisa(i).Item("VLR_PAGAMENTO"), drPesquisa(i).Item("DTA_HRA_VENDA"))
                        Else
                            sNome = drPesquisa(i).Item("VLR_PAGAMENTO").ToString()
                        End If
                        sNome = objAUX.FormatDec(sNome, 2, True) ' = > faz a formatação da string
                        sNome = objSTR.PadL(sNome, 12, " ")
                        sLinha &= Space(11) & sNome
                        dValor += Val(sNome.Replace(",", "."))
                        dAuxSoma += Val(sNome.Replace(",", "."))

                        If drPesquisa(i).Item("VLR_VENDA").ToString <> String.Empty Then
                            If drPesquisa(i).Item("PROMOCAO").ToString <> String.Empty Then
                                auxV = auxV + drPesquisa(i).Item("VLR_VENDA") + drPesquisa(i).Item("PROMOCAO")
                            Else
                                auxV += drPesquisa(i).Item("VLR_VENDA")
                            End If

                        End If
                    Else ' pula o cliente que não tem dta vencimento maior que dta atual
                        Exit Sub
                    End If
                Case Else

            End Select
            ' Both cases reach this write; the Exit Sub above is the only path on which a row
            ' produces no line.
            oSfile.AddText(sfile, sLinha + vbNewLine)
        Catch ex As Exception
            Throw ex
        End Try


    End Sub
End Class
