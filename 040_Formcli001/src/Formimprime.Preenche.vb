' Produces the client reports. preenche builds a SQL query from the report number espec and the
' filters held on Formrelcli, and reads the result rows into drPesquisa. It then walks those rows
' and hands each one to a RelCli writer that appends text to a file stream, while oShowAlert shows
' progress. The rows, the row index i and the running totals are form fields shared with those
' writers, so preenche resets them at the start of each run. MontaLoja and SomaTotal build and
' print totals per store, VerificaSaldo sums a client's open titles with optional interest, and
' the key handlers send Enter, Space, Escape and F9 to Chamada or Close.
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports TorneRia
Imports TorneRia.ComandoTxt
Imports Auxiliares
Imports Auxiliares.Publicas
Imports System.IO


Partial Public Class Formimprime
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Replaces dtLoja with a new table whose first column is Loja_Qui, followed by one column per
    ''' COD_LOJA that Lojas_Vendas returns. If the query returns no rows, dtLoja has no columns. If
    ''' anything throws, the caller still gets an empty table instead of a half-built one.
    ''' </summary>
    Private Sub MontaLoja(ByRef dtLoja As DataTable)
        Dim dt As New DataTable

        Try
            dtLoja = New DataTable
            oComando.CommandText = ComandoTxt.Lojas_Vendas()
            oAdo.GenericReadSql(dt, oComando, "Loja", Nothing, True)

            If dt.Rows.Count > 0 Then
                ' Two stores that share a COD_LOJA would make Columns.Add throw, and the Catch
                ' would then hand back an empty table.
                dtLoja.Columns.Clear()
                With dtLoja
                    ' Variaveis comum a todas as empresas
                    .Columns.Add("Loja_Qui")

                    For j As Integer = 0 To dt.Rows.Count - 1
                        .Columns.Add(dt.Rows(j)("COD_LOJA"))
                    Next

                End With
            End If

        Catch ex As Exception
            dtLoja = New DataTable

        End Try

    End Sub

    ''' <summary>
    ''' espec chooses the report: 0 and 8 only count rows, 2 and 3 are sales listings, 4 is the ABC
    ''' curve, 5 is by fantasy name, 7 reuses drPesquisa as it stands, and 9 totals products per
    ''' client. Any exception comes back out with "Preenche" added in front of its message.
    ''' </summary>
    Public Sub preenche(ByVal espec As Integer)

        Dim bControlaRetorno As Boolean
        Dim fs As FileStream = Nothing
        Dim strArquivo As String = New String("")
        Dim strLinha As String = New String("")
        Dim sTipoPosicao As String = New String("")
        Dim sGetCaminho As String = New String("")

        Dim iTotPedido As Integer = 0
        Dim iTotMenos30 As Integer = 0

        Dim oFrmRel As New FormRelatorio()

        ' These form fields carry state between report runs, so they are cleared before any query
        ' or writer touches them.
        sAuxValor = String.Empty
        iLinha = 0
        bgrava = Nothing
        sPath = String.Empty

        Dim sMSG As String = LTrim(oShowAlert.lblMSG.Text)
        dtTable = New DataTable
        sCodCli = String.Empty
        dValor = Nothing

        Try

            ' For espec 7 no query is built or run, and the loop below works on whatever rows
            ' drPesquisa already holds.
            If espec <> 7 Then

                drPesquisa = Nothing
                sDep = Dados_Cliente()

                ' Each report number maps to a letter for Tipo_Relatorio, which returns the
                ' report-specific part of the query. It is appended to the client part from
                ' Dados_Cliente. Only 2 and 3 pass the store code.
                Select Case espec

                    Case 0
                        ' Ordem De Cadastro Resumido
                        sDep += Tipo_Relatorio("A", datainicio, datafinal, sPesPro, String.Empty)
                    Case 2

                        ' Ordem de Venda
                        sDep += Tipo_Relatorio("B", datainicio, datafinal, sPesPro, _sCodLoja)
                    Case 3

                        ' Ordem de Venda
                        sDep += Tipo_Relatorio("C", datainicio, datafinal, sPesPro, _sCodLoja)

                    Case 4 'Ordem Cadastro ABC

                        sDep += Tipo_Relatorio("D", datainicio, datafinal, sPesPro, String.Empty)

                    Case 5 'Ordem Nome Fantasia no Cadastro ABC

                        sDep += Tipo_Relatorio("E", datainicio, datafinal, sPesPro, String.Empty)
                    Case 8
                        ' Ordem CGC
                        sDep += Tipo_Relatorio("F", datainicio, datafinal, sPesPro, String.Empty)

                    Case 9
                        ' Ordem CGC
                        sDep = ComandoTxt.RelCli010(_frmSel.dtSel, _frmSel.bTodos, datainicio, datafinal, bControlaRetorno)
                End Select


                ' The group, sector, type and sex filters and the ORDER BY apply only to the
                ' listings built by Tipo_Relatorio. Report 9 gets its GROUP BY instead.
                If espec = 0 OrElse espec = 8 OrElse espec = 2 OrElse espec = 3 OrElse espec = 4 OrElse espec = 5 Then


                    If TorneRia.Formrelcli.sGrupo <> String.Empty Then

                        ' Typing NULL in a filter field selects clients whose code is missing,
                        ' whether stored as NULL or as an empty string.
                        If TorneRia.Formrelcli.sGrupo.ToUpper = "NULL" Then
                            sDep += " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbNewLine
                        Else
                            ' Single quotes are doubled so the value stays one literal, e.g.
                            ' O'Neil becomes 'O''Neil'.
                            sDep += " AND TB_CLIENTE.COD_GRUPO = '" + TorneRia.Formrelcli.sGrupo.Replace("'", "''") + "'" & vbNewLine
                        End If
                    End If

                    If TorneRia.Formrelcli.sSetor <> String.Empty Then
                        If TorneRia.Formrelcli.sSetor.ToUpper = "NULL" Then
                            sDep += " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbNewLine
                        Else
                            sDep += " AND TB_CLIENTE.COD_SETOR = '" + TorneRia.Formrelcli.sSetor.Replace("'", "''") + "'" & vbNewLine
                        End If
                    End If

                    If TorneRia.Formrelcli.sTipo <> String.Empty Then

                        If TorneRia.Formrelcli.sTipo.ToUpper() = "NULL" Then
                            sDep += " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbNewLine
                        Else
                            sDep += " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" + TorneRia.Formrelcli.sTipo.Replace("'", "''") + "'" & vbNewLine
                        End If

                    End If

                    ' Only NULL, MASCULINO and FEMININO add a condition. Any other text leaves the
                    ' sex filter out.
                    If TorneRia.Formrelcli.sSexo <> String.Empty Then

                        If TorneRia.Formrelcli.sSexo.ToUpper() = "NULL" Then
                            sDep += " AND (TB_CLIENTE.FLAG_SEXO IS NULL OR TB_CLIENTE.FLAG_SEXO = '')" & vbNewLine
                        ElseIf TorneRia.Formrelcli.sSexo.ToUpper() = "MASCULINO" Then
                            sDep += " AND TB_CLIENTE.FLAG_SEXO = 'M'" & vbNewLine
                        ElseIf TorneRia.Formrelcli.sSexo.ToUpper() = "FEMININO" Then
                            sDep += " AND TB_CLIENTE.FLAG_SEXO = 'F'" & vbNewLine
                        End If

                    End If

                    Select Case espec
                        Case 2
                            sDep += " ORDER BY TB_CLIENTE.NOME_FANTASIA, DTA_HRA_VENDA"
                        Case 4

                            ' The ABC report runs the query twice. The first run, ordered by
                            ' quantity, assigns each client a curve letter in dtOffline. The
                            ' second run, ordered by total, feeds the main loop.
                            Dim Alcance As Integer = 0, SicCad As Integer = 0
                            Dim strLinhaAbc As String = New String("")
                            Dim strArquivoAbc As String = New String("")
                            drDepe = Nothing
                            dtTable = New DataTable
                            dtOffline = New DataTable
                            dtOffline.Rows.Clear()
                            dtOffline.Columns.Clear()
                            dtOffline.Columns.Add("COD_CLIENTE")
                            dtOffline.Columns.Add("CURVA")

                            ' strArquivoAbc takes the filtered query before ORDER BY TOTAL is
                            ' appended, so the two copies differ only in their ordering.
                            strArquivoAbc = sDep + " ORDER BY QTD DESC"
                            sDep += " ORDER BY TOTAL DESC"

                            oComando.Connection = GenericConnection
                            oComando.CommandText = strArquivoAbc

                            oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)
                            drDepe = dtTable.Select()
                            For Alcance = 0 To drDepe.Length - 1
                                ' SicCad picks the curve class, and a class is used only if
                                ' dtTababc has a row for it. With two rows in dtTababc, only
                                ' classes A and B can be assigned, and rows at a higher SicCad get
                                ' no letter.
                                If SicCad = 0 AndAlso dtTababc.Rows.Count > 0 Then
                                    dtOffline.Rows.Add(drDepe(Alcance)("COD_CLIENTE"), "A")
                                    CompCli008("antes", Alcance, strLinhaAbc, SicCad)

                                ElseIf SicCad = 1 AndAlso dtTababc.Rows.Count > 1 Then
                                    dtOffline.Rows.Add(drDepe(Alcance)("COD_CLIENTE"), "B")
                                    CompCli008("antes", Alcance, strLinhaAbc, SicCad)

                                ElseIf SicCad = 2 AndAlso dtTababc.Rows.Count > 2 Then
                                    dtOffline.Rows.Add(drDepe(Alcance)("COD_CLIENTE"), "C")
                                    CompCli008("antes", Alcance, strLinhaAbc, SicCad)

                                ElseIf SicCad = 3 AndAlso dtTababc.Rows.Count > 3 Then
                                    dtOffline.Rows.Add(drDepe(Alcance)("COD_CLIENTE"), "D")
                                    CompCli008("antes", Alcance, strLinhaAbc, SicCad)
                                End If
                            Next
                            ' The classification table is released. The same field is filled again
                            ' by the ordered-by-total read below.
                            dtTable = Nothing
                        Case 5
                            ' Ordem Nome Fantasia no Cadastro ABC
                            sDep += " ORDER BY TB_CLIENTE.NOME_FANTASIA "
                        Case Else
                            'Order By Sequencia de Ligaçôes
                            sDep += " ORDER BY TB_CLIENTE.NOME_FANTASIA"
                    End Select

                ElseIf espec = 9 Then

                    ' The grouping keeps one row per client and product, and HAVING drops pairs
                    ' whose summed order quantity is zero or less.
                    sDep += "GROUP BY  TB_CLIENTE.NOME_FANTASIA, " & vbNewLine &
                     " TB_CLIENTE.COD_CLIENTE, " & vbNewLine &
                     " TB_CLIENTE.NRO_FONE, " & vbNewLine &
                     " TB_CLIENTE.NRO_DDD, " & vbNewLine &
                     " TB_CLIENTE.NRO_CELULAR, " & vbNewLine &
                     " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO," & vbNewLine &
                     " TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbNewLine &
                     " HAVING  SUM(ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0)) > 0 " & vbNewLine &
                     " ORDER BY NOME_FANTASIA,DSC_PRODUTO " & vbNewLine

                    oComando.CommandText = sDep
                End If

                ' Every branch that builds a query ends here, so a single read fills dtTable and
                ' drPesquisa for the loop.
                oComando.CommandText = sDep
                oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)
                drPesquisa = dtTable.Select()
            End If


            ' When there are no rows, the user is told and the alert closes before any writer
            ' runs. The Finally block still closes fs and resets the culture.
            If drPesquisa.Length = 0 Then
                MessageBox.Show("Não há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                oShowAlert.Close()
                Return
            End If


            oShowAlert.lblMSG.Text = "Gerando Relatório..."
            oShowAlert.lblMSG.Refresh()


            dAuxSoma = Nothing
            dValor = Nothing

            ' The culture is switched with A for report formatting. The Finally block switches it
            ' back with V on every exit path.
            oData.CultureChange("A"c)

            If espec = 9 AndAlso drPesquisa.Length > 0 Then
                iSomPro = 0

                ' The grand total for report 9 is summed before the loop, because the TOTAL line
                ' written after the last row needs it.
                For iQtd As Integer = 0 To drPesquisa.Count - 1

                    iSomPro += drPesquisa(iQtd)("QTD")

                Next


            End If


            ' i is a form field, not a local. It is reset to 0 before the loop, so every run
            ' starts from the first row.
            i = 0
            While i < drPesquisa.Length

                Dim IProgressBar As Integer
                ' The percentage is the share of rows already processed. For example, i = 25 of
                ' 200 gives 12.5, which CInt rounds to 12 (to the even number).
                IProgressBar = CInt((i * 100) / drPesquisa.Length)

                oShowAlert.lblMSG.Text = "Gerando....." & CStr(Integer.Parse(IProgressBar)) & "%"

                oShowAlert.Refresh()
                ' DoEvents lets the alert repaint and the form answer input during long reports.
                Application.DoEvents()


                Select Case espec

                    Case 2


                        RelCli009(sLinha, iTotPedido, iTotMenos30, i, fs, espec)

                        i = i + 1

                    Case 3

                        RelCli009T(sLinha, iTotPedido, iTotMenos30, i, fs, espec)

                        ' After the last row of report 3, the running sum in dAuxSoma is written
                        ' as a total with two decimals, padded on the left to 11 characters.
                        If (i + 1) >= drPesquisa.Length Then
                            sLinha = vbNewLine & "Total ...................................................................... " & _
                                    objSTR.PadL(objAUX.FormatDec(dAuxSoma.ToString(), 2, True), 11, " "c)
                            oSfile.AddText(fs, sLinha & vbNewLine)

                        End If
                        i = i + 1


                    Case 4

                        RelCli008(CInt(i), espec, fs)

                        i = i + 1


                    Case 5

                        ' Unlike the other cases, i is not advanced here. The loop moves past a
                        ' row only if RelCli002 changes i through its argument.
                        RelCli002(sLinha, espec, fs, iTotPedido, i)


                    ' Reports 0 and 8 write no lines in this loop. Their rows are only stepped
                    ' over.
                    Case 0, 8

                        i = i + 1

                    Case 9

                        RelCli010(sLinha, espec, strLinha, fs, sPath, i)

                        ' After the last row, a blank line and then the TOTAL line are written.
                        ' The label is padded to 59 characters, the quantity to 4 characters, and
                        ' the share is always shown as 100%.
                        If i = drPesquisa.Length - 1 Then

                            sLinha = " "
                            oSfile.AddText(fs, sLinha + vbNewLine)

                            sLinha = objSTR.PadR("TOTAL", 59, " "c) & " " & _
                               objSTR.PadL(objAUX.FormatDec(iSomPro, 0, True), 4, " "c) & _
                               "   " & "100%"

                            oSfile.AddText(fs, sLinha + vbNewLine)

                        End If

                        i += 1


                End Select

            End While

            oShowAlert.Close()
            i = 0


        Catch ex As Exception

            ' The message is wrapped so the caller can see the failure came from this method.
            Throw New Exception("Preenche" & vbNewLine & ex.Message)

        Finally
            ' fs starts as Nothing and is passed to the writers. It is closed here only if one of
            ' them left an open stream in it.
            If fs IsNot Nothing Then
                fs.Close()
            End If
            oData.CultureChange("V"c)
        End Try

    End Sub


    ''' <summary>
    ''' Expects dtLoja rows grouped by the store in LOJA_QUI. Each store gets a heading with the
    ''' date range, followed by one line for each later column whose value is positive. Example:
    ''' rows L1 {X=10} and L2 {X=7} give "Loja L1 Posição De…" with a line for X, a blank line, then
    ''' the same for L2. If the table is empty, the result is an empty string.
    ''' </summary>
    Private Function SomaTotal(ByVal dtLoja As DataTable, ByVal sDatade As String, ByVal sDataAte As String) As String

        Dim sLojaAtual, sTexto, sLojaName As String

        sLojaAtual = String.Empty
        sTexto = String.Empty
        sLojaName = String.Empty

        Try

            SomaTotal = String.Empty

            For iLoj As Integer = 0 To dtLoja.Rows.Count - 1

                ' Verifica Loja Atual
                If sLojaAtual = String.Empty Then sLojaAtual = dtLoja.Rows(iLoj)("LOJA_QUI")

                ' Se for loja diferente, grava array e limpa variavel controle
                If sLojaAtual <> dtLoja.Rows(iLoj)("LOJA_QUI") Then

                    ' A change of store flushes the previous store's text. Rows of one store that
                    ' are not next to each other produce a second heading for that store.
                    SomaTotal += "Loja " & sLojaAtual & " Posição De " & _
                                 sDatade & " Ate " & sDataAte & vbNewLine & _
                                 sTexto & vbNewLine

                    sLojaAtual = dtLoja.Rows(iLoj)("LOJA_QUI")
                    sTexto = String.Empty

                    ' Column 0 holds the store key, so only columns from index 1 onward are
                    ' treated as totals. DBNull and values of zero or less print nothing.
                    For jLoj As Integer = 1 To dtLoja.Columns.Count - 1
                        If Not dtLoja.Rows(iLoj)(jLoj) Is DBNull.Value Then
                            If dtLoja.Rows(iLoj)(jLoj) > 0 Then
                                ' Columns whose name contains "Column" are treated as having no
                                ' store name, so the line is printed without one.
                                If dtLoja.Columns(jLoj).ColumnName.IndexOf("Column") >= 0 Then
                                    sLojaName = String.Empty
                                Else
                                    sLojaName = dtLoja.Columns(jLoj).ColumnName
                                End If
                                sTexto += "Total Da Loja " & sLojaName & ": " & objAUX.FormatDec(dtLoja.Rows(iLoj)(jLoj), 2, True) & vbNewLine
                            End If
                        End If

                    Next


                Else

                    ' This branch handles rows of the current store, including the first row. It
                    ' prints the column name directly, whatever sLojaName holds.
                    For jLoj As Integer = 1 To dtLoja.Columns.Count - 1

                        If Not dtLoja.Rows(iLoj)(jLoj) Is DBNull.Value Then
                            If dtLoja.Rows(iLoj)(jLoj) > 0 Then
                                If dtLoja.Columns(jLoj).ColumnName.IndexOf("Column") > 0 Then
                                    sLojaName = String.Empty
                                Else
                                    sLojaName = dtLoja.Columns(jLoj).ColumnName
                                End If
                                sTexto += "Total Da Loja " & dtLoja.Columns(jLoj).ColumnName & ": " & objAUX.FormatDec(dtLoja.Rows(iLoj)(jLoj), 2, True) & vbNewLine
                            End If
                        End If
                    Next

                End If

                ' Se for último
                If iLoj = dtLoja.Rows.Count - 1 Then
                    ' The last row flushes the open store, because no later change of store would
                    ' do it.
                    SomaTotal += "Loja " & sLojaAtual & " Posição De " & _
                                     sDatade & " Ate " & sDataAte & vbNewLine & _
                                     sTexto
                End If

            Next

        Catch ex As Exception
            ' On error, the user sees the message and the caller gets an empty string instead of
            ' partial text.
            MessageBox.Show(ex.Message, "Erro SomaTotal", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            SomaTotal = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' The timer is turned off first so WinTop000 runs once. If the call throws, the timer is
    ''' turned back on and the call is tried again on the next tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Try
            objAUX.WinTop000(Me.Handle.ToInt32)
        Catch ex As Exception
            Timer1.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Sums valor_total of the client's titles that match the S and A codes. When dJuros is above
    ''' zero, each value is passed through oJuros. A failed read returns 0, and so does any
    ''' exception.
    ''' </summary>
    Private Function VerificaSaldo(ByVal sCodCli As String, ByVal dCarencia As Decimal, ByVal dJuros As Decimal, ByVal sDtaVenc As String) As Decimal

        Dim dtTitulo As New DataTable

        VerificaSaldo = Nothing

        Try
            oComando.CommandText = Saldo_Titulo()
            oComando.Parameters.Clear()
            With oComando.Parameters
                .AddWithValue("@CODRELACIONADO", sCodCli)
                .AddWithValue("@CODESTADOTITULO", "S")
                .AddWithValue("@STSTITULOFINANCEIRO", "A")
            End With

            If oAdo.GenericReadSql(dtTitulo, oComando, "Cliente", Nothing, True) Then

                For jValor As Integer = 0 To dtTitulo.Rows.Count - 1

                    ' Interest is applied only for a positive rate. Otherwise the raw title values
                    ' are added up.
                    If dJuros > 0 Then
                        dDias = Nothing
                        ' A valid sDtaVenc is used as the due date for every title, measured
                        ' against the company's DTA_FATURAMENTO. Without one, each title's own
                        ' DTA_TITULO_FINANCEIRO is used instead.
                        If oData.ValidaData(sDtaVenc) Then
                            VerificaSaldo += oJuros.Atraso(oData.DToC(drEmpresa.Item("DTA_FATURAMENTO")), oData.DToC(CDate(sDtaVenc)), _
                            dJuros, dCarencia, dtTitulo.Rows(jValor)("valor_total"), "", False)
                        Else

                            VerificaSaldo += oJuros.AtrasoVenda(oData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))), dJuros, _
                            dCarencia, dtTitulo.Rows(jValor)("valor_total"), dtTitulo.Rows(jValor)("DTA_TITULO_FINANCEIRO"))

                        End If
                    Else
                        VerificaSaldo += dtTitulo.Rows(jValor)("valor_total")
                    End If
                Next

            End If

            Return VerificaSaldo

        Catch ex As Exception

            VerificaSaldo = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Enter and Space on the checkbox both run Chamada, and Escape closes the form. Any error is
    ''' shown as a warning instead of propagating.
    ''' </summary>
    Private Sub ckMilhagem_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ckMilhagem.KeyDown

        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    Chamada()
                Case Keys.Space
                    Chamada()
                Case Keys.Escape
                    Me.Close()
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ckMilhagem_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub

    ''' <summary>
    ''' Escape and F9 both close the form.
    ''' </summary>
    Private Sub Formimprime_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyValue

            Case Keys.Escape
                Me.Close()
            Case Keys.F9
                Me.Close()

        End Select

    End Sub

    ''' <summary>
    ''' Gives the grid the same keys as the checkbox: Enter and Space run Chamada, and Escape
    ''' closes.
    ''' </summary>
    Private Sub RelatorioDataGridView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RelatorioDataGridView.KeyDown
        Dim sDescricao As String = New String("")

        Try
            Select Case e.KeyValue

                Case Keys.Enter
                    Chamada()
                Case Keys.Space
                    Chamada()
                Case Keys.Escape
                    Me.Close()

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    ''' <summary>
    ''' While the progress alert is visible, focus returning to this form is handed back to the
    ''' alert. Any failure is ignored.
    ''' </summary>
    Private Sub Formimprime_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        Try

            If oShowAlert.Visible Then
                oShowAlert.Focus()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub RelatorioDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RelatorioDataGridView.SelectionChanged

        Try

            ' The mileage checkbox is shown only when grid row 0 or row 8 is selected.
            ckMilhagem.Visible = RelatorioDataGridView.CurrentCell.RowIndex = 0 OrElse RelatorioDataGridView.CurrentCell.RowIndex = 8

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RelatorioDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub
End Class
