' Runs the account-settlement screen for one client and optional dependent. On load it calls
' oData.CultureChange with "A" (with "V" on close), resets the totals, fills the client and
' dependent labels and draws the grids. Clicks on the product and sale grids toggle their mark
' columns, and marking a sale recomputes the totals. Pagamento asks for confirmation and a due
' date, queues insert commands for a total title plus optional balance and charge titles, checks
' that the numbers are free, and then runs the batch. Shared state such as oComando, oTitulo, oMsg
' and the TorneRia.Publicas.Quitacao flag carries across these calls.
Imports Conexao
Imports AUXILIARES
Imports TorneRia
Imports TorneRia.publica
Imports ALMEVIK

Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

    Private Sub FormQui001_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors from restoring the culture are swallowed so that closing the form can never fail.
        Try
            oData.CultureChange("V")

        Catch ex As Exception

        End Try

    End Sub

    Private Sub FormQui001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Try
                ' The culture switch sits in its own Try, so a failure here does not stop the rest
                ' of the load.
                oData.CultureChange("A")
            Catch ex As Exception

            End Try

            sGrupo = String.Empty

            ' The separator is read after the culture switch, so it reflects whatever UICulture is
            ' in effect at that point.
            sGrupo = My.Application.UICulture.NumberFormat.CurrencyGroupSeparator

            ' The settlement flag starts False and only becomes True once Pagamento has a
            ' confirmed due date.
            TorneRia.Publicas.Quitacao = False


            oComando.Connection = GenericCommand.GenericConnection

            ' An empty terminal code defaults to "00".
            If sTerminal = String.Empty Then
                sTerminal = "00"
            End If


            oValores.dAcrescPc = 0

            Desenhar()
            DesenharGridVazio(produtoDataGridView)

            Inivar()

            DepLabel.Text = String.Empty
            clienteLabel.Text = String.Empty

            ' The dependent is filled first, because the client call below takes the dependent's
            ' COD_CONSUMIDOR as an argument; with no dependent, an empty string is passed.
            If Not oDepDataRow Is Nothing Then
                PreencheForm(oDepDataRow, "D", False, "")
            End If

            If Not oDepDataRow Is Nothing Then
                PreencheForm(oCliDataRow, "C", True, oDepDataRow("COD_CONSUMIDOR").ToString)
            Else
                PreencheForm(oCliDataRow, "C", True, "")
            End If

            oPub.StructureManager("I"c, "C"c, oCliDataRow)

            produtoDataGridView.Font = New Font(produtoDataGridView.Font, FontStyle.Bold)
            vendaDataGridView.Font = New Font(vendaDataGridView.Font, FontStyle.Bold)

            ' F7 is unavailable while bCheckOut is set.
            F7Button.Enabled = Not bCheckOut
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormQui001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Finally runs even after a load error, so a surcharge already present always
            ' locks the surcharge field against editing.
            If Val(AcrescimoTextBox.Text.Replace(", ", ".")) > 0 Then
                AcrescimoTextBox.Enabled = False
            End If


        End Try

    End Sub

    ''' <summary>
    ''' Puts every amount display back to zero with two decimals, clears the percentage labels and
    ''' starts a fresh list of marked sales.
    ''' </summary>
    Private Sub Inivar()
        comprasLabel.Text = objAUX.FormatDec("0", 2, True)
        PercentagemAcrescimoLabel.Text = String.Empty
        PercentagemDescontoLabel.Text = String.Empty
        AcrescimoTextBox.Text = objAUX.FormatDec("0", 2, True)
        DescontoTextBox.Text = objAUX.FormatDec("0", 2, True)
        valorTotalLabel.Text = objAUX.FormatDec("0", 2, True)
        PagamentoTextBox.Text = objAUX.FormatDec("0", 2, True)
        lVendasMarcadas = New List(Of String)

    End Sub


    ''' <summary>
    ''' Toggles the mark on the current product row, the one clicked (Mono raises CellClick before it moves the
    ''' selection there). Nothing happens on an empty grid.
    ''' </summary>
    Private Sub MarcaProduto()
        Try
            If produtoDataGridView.RowCount > 0 Then
                ' A cell whose value is Nothing does not equal True, so the first click on an
                ' unmarked row sets it to True.
                If produtoDataGridView.CurrentRow.Cells("MARCARPRD").Value = True Then
                    produtoDataGridView.CurrentRow.Cells("MARCARPRD").Value = False
                Else
                    produtoDataGridView.CurrentRow.Cells("MARCARPRD").Value = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro MarcaProduto" + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the current sale, the one clicked (as for MarcaProduto), only when the current cell is in the MARCAR
    ''' column, then recomputes totals without the checks used by Pagamento.
    ''' </summary>
    Private Sub MarcaVenda()

        Try
            Dim iLinhas As Integer = vendaDataGridView.RowCount
            Dim iCol As Integer = vendaDataGridView.CurrentCell.ColumnIndex

            ' Clicks outside the MARCAR column change nothing, but focus still goes back to the
            ' grid below.
            If vendaDataGridView.Columns("MARCAR").Index = iCol Then

                If vendaDataGridView.CurrentRow.Cells("MARCAR").Value = True Then
                    vendaDataGridView.CurrentRow.Cells("MARCAR").Value = False
                Else
                    vendaDataGridView.CurrentRow.Cells("MARCAR").Value = True
                End If

                PreencheValoresTextBox()
                AtualizaValores(False)

            End If
            vendaDataGridView.Focus()

        Catch ex As Exception
            Throw New Exception("Erro MarcaVenda" + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the account in one batch. Each title's insert text is appended to
    ''' oComando.CommandText. The batch is saved in oSB, the generated numbers are checked against
    ''' existing titles, and only then is the saved batch executed. The form closes only when that
    ''' execution succeeds.
    ''' </summary>
    Private Sub Pagamento()

        Dim dTotal As Decimal = 0
        Dim dTitCre As Decimal = 0
        Dim dTitDeb As Decimal = 0
        Dim dtaVenc As Date = Nothing
        Dim oMsg As New FrmShowAlert
        Dim sTit As New String("")
        Dim sTitCre As New String("")
        Dim sVendas As New String("")
        Dim iCount As Integer = 0
        Dim lTitulo As New List(Of String)
        Dim oSB As New System.Text.StringBuilder
        Dim oDt As New DataTable
        Dim oFrmDtaPgto As FormDatPgt = Nothing
        Try
            dTitCre = 0
            dTitDeb = 0
            dTotal = 0
            PreencheValoresTextBox()

            ' AtualizaValores(True) is the gate: when it returns False, nothing is asked or
            ' written.
            If AtualizaValores(True) Then
                ' The default button is No (Button2), so pressing Enter does not close the
                ' account.
                If MessageBox.Show("Confirma Fechamento de Conta ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                    oFrmDtaPgto = New FormDatPgt

                    If oFrmDtaPgto.ShowDialog() = Windows.Forms.DialogResult.OK Then

                        ' The flag is set before any SQL is built. It goes back to False on the
                        ' cancel, number-in-use and failed-execution paths, but the exception
                        ' handlers leave it unchanged.
                        TorneRia.Publicas.Quitacao = True

                        oMsg.lblMSG.Text = "Aguarde..."
                        oMsg.Show()
                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()

                        dtaVenc = oFrmDtaPgto.DtaVenc

                        oComando.CommandText = String.Empty
                        oComando.Parameters.Clear()

                        IniStruct("T"c)

                        ' Surcharge and discount are passed only when positive; otherwise 0 is
                        ' sent.
                        PreencheStruturaTitulo(oTitulo, "T"c, _
                        lTituloVendas, dtaVenc, oData.DToS(drEmpresa("DTA_FATURAMENTO")), bCheckOut, _
                        0, 0, dGlobalEncargo, dGlobalSaldo, dGlobalJuros, _
                        IIf(oValores.dAcresc > 0, oValores.dAcresc, 0), IIf(oValores.dDesc > 0, oValores.dDesc, 0), _
                        oValores.dPagamento, "SQL", sCaixa, "0", cConvenio)

                        ' iCount offsets each title's number by how many titles were queued before
                        ' it. If each fill produced 500, the total title is 500, the balance title
                        ' 501, and the charge title 502, or 501 when no balance title was made.
                        oTitulo.nroTitulo = Convert.ToInt32(oTitulo.nroTitulo + iCount)
                        lTitulo.Add(oTitulo.nroTitulo)

                        ' A title with no generating store takes the company's COD_LOJA.
                        If oTitulo.codLojaGeracao = Nothing OrElse oTitulo.codLojaGeracao = String.Empty Then
                            oTitulo.codLojaGeracao = drEmpresa("COD_LOJA").ToString
                        End If

                        oComando.CommandText += ComandoTxt.Inserir_Titulo(oTitulo)

                        ConverterVendaTitulo(False)

                        ' The total title is held here because oTitulo is reused for the balance
                        ' and charge titles, and sTit keeps its number so they can point back to
                        ' it.
                        Dim oTituloTotal As Titulo = oTitulo

                        sTit = oTitulo.nroTitulo

                        iCount += 1
                        '------------------------------------
                        IniStruct("T"c)

                        ' A balance title is queued only when dGlobalSaldo is positive.
                        If dGlobalSaldo > 0 Then
                            PreencheStruturaTitulo(oTitulo, "S"c, _
                                                 lTituloVendas, dtaVenc, oData.DToS(drEmpresa("DTA_FATURAMENTO")), bCheckOut, _
                                                 0, 0, dGlobalEncargo, dGlobalSaldo, dGlobalJuros, _
                                                 IIf(oValores.dAcresc > 0, oValores.dAcresc, 0), IIf(oValores.dDesc > 0, oValores.dDesc, 0), _
                                                 oValores.dPagamento, "SQL", sCaixa, "0", cConvenio)        'TITULO SALDO ABERTO



                            oTitulo.nroTitulo = Convert.ToInt32(oTitulo.nroTitulo + iCount)
                            lTitulo.Add(oTitulo.nroTitulo)

                            If oTitulo.codLojaGeracao = Nothing OrElse oTitulo.codLojaGeracao = String.Empty Then
                                oTitulo.codLojaGeracao = drEmpresa("COD_LOJA").ToString
                            End If

                            ' Links the balance title to the total title through its number.
                            oTitulo.NroTituloGerado = sTit

                            oComando.CommandText += ComandoTxt.Inserir_Titulo(oTitulo)
                            iCount += 1
                        End If
                        '-----------------------------------------------------
                        IniStruct("T"c)
                        ' A charge title is queued only when dGlobalEncargo is positive, and it is
                        ' linked to the total title in the same way.
                        If dGlobalEncargo > 0 Then
                            PreencheStruturaTitulo(oTitulo, "E"c, _
                                                 lTituloVendas, dtaVenc, oData.DToS(drEmpresa("DTA_FATURAMENTO")), bCheckOut, _
                                                 0, 0, dGlobalEncargo, dGlobalSaldo, dGlobalJuros, _
                                                 IIf(oValores.dAcresc > 0, oValores.dAcresc, 0), IIf(oValores.dDesc > 0, oValores.dDesc, 0), _
                                                 oValores.dPagamento, "SQL", sCaixa, "0", cConvenio)

                            oTitulo.nroTitulo = Convert.ToInt32(oTitulo.nroTitulo + iCount)
                            lTitulo.Add(oTitulo.nroTitulo)

                            If oTitulo.codLojaGeracao = Nothing OrElse oTitulo.codLojaGeracao = String.Empty Then
                                oTitulo.codLojaGeracao = drEmpresa("COD_LOJA").ToString
                            End If

                            oTitulo.NroTituloGerado = sTit

                            oComando.CommandText += ComandoTxt.Inserir_Titulo(oTitulo)

                            iCount += 1
                        End If
                        oTitulo = New Titulo
                        ' oTitulo is set back to the value held in oTituloTotal after the extra
                        ' titles are queued.
                        oTitulo = oTituloTotal

                        If oMsg.Visible Then
                            oMsg.Close()
                        End If

                        oMsg = New FrmShowAlert
                        oMsg.lblMSG.Text = "Gravando Titulo..."
                        oMsg.Show()
                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()
                        ' The insert batch must be saved before CommandText is overwritten by the
                        ' number check below; it is restored from oSB before execution.
                        oSB.AppendLine(oComando.CommandText)

                        ' Builds a quoted, comma-separated list of the generated numbers, for
                        ' example '500', '501'. The variable is named sVendas but holds title
                        ' numbers.
                        For i = 0 To lTitulo.Count - 1
                            If Not sVendas = String.Empty Then
                                sVendas += ", "
                            End If
                            sVendas += "'" & lTitulo.Item(i) & "'"
                        Next

                        oComando.CommandText = ClassCommand.VerTitulo(oCliDataRow("COD_CLIENTE"), sVendas)

                        If oADOSeven.GenericReadSql(oDt, oComando, "Titulo", Nothing, True) Then
                            ' If any of the numbers already exists for this client, nothing is
                            ' written and the user is asked to try again.
                            If oDt.Rows.Count > 0 Then

                                FechaShow(oMsg)
                                MessageBox.Show(Me, "Número de Titulo " & sVendas & " em Uso! Tente Novamente.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                TorneRia.Publicas.Quitacao = False
                                Exit Sub
                            End If
                        End If

                        oComando.CommandText = oSB.ToString

                        If oADOSeven.GenericExecSqlNonQuery(oComando, False, False, False, True) Then
                            oMsg.Refresh()
                            oMsg.lblMSG.Refresh()

                            ' In checkout mode, bF12 is set and the client's debit and balance
                            ' figures are fetched into the local totals before closing.
                            If bCheckOut Then

                                oMsg.Refresh()
                                oMsg.lblMSG.Refresh()

                                bF12 = True

                                Diversos.GetDebitoSaldoCliente(sCodCliente, dTotal, dTitCre, dTitDeb, GenericCommand.GenericConnection)

                                oMsg.Refresh()
                                oMsg.lblMSG.Refresh()
                                oMsg.Refresh()
                                oMsg.lblMSG.Refresh()
                            End If
                            Me.Close()
                        Else
                            TorneRia.Publicas.Quitacao = False
                        End If
                    End If

                Else
                    TorneRia.Publicas.Quitacao = False
                End If


            End If


        Catch sqle As SqlClient.SqlException
            ' SQL Server error 2627 is a unique-key violation. Here it means the titles were
            ' written by someone else first, so the sales are reloaded for the client, with the
            ' dependent code or an empty string.
            If sqle.Number = 2627 Then
                MessageBox.Show(Me, "Operação Executada Por Outro Usuário!", "Erro Pagamento SQL", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                If Not oDepDataRow Is Nothing Then
                    PegaVendaTitulo(oCliDataRow("COD_CLIENTE"), oDepDataRow("COD_DEPENDENTE"), oPub.dateDe, oPub.dateAte)
                Else
                    PegaVendaTitulo(oCliDataRow("COD_CLIENTE"), "", oPub.dateDe, oPub.dateAte)
                End If

            Else
                MessageBox.Show(Me, sqle.Message, "Erro Pagamento SQL", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pagamento", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        Finally
            ' The wait alert is closed and the date dialog disposed on every exit path, including
            ' the early Exit Sub.
            FechaShow(oMsg)
            If oFrmDtaPgto IsNot Nothing Then oFrmDtaPgto.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Handles only the first selected row, and only when its TIPO is "V". With no selected row,
    ''' the SelectedRows(0) access throws and is rethrown with the "Parcela" prefix.
    ''' </summary>
    Private Function Parcela(ByVal Sender As Object) As Boolean
        Dim oFrmVct As New FormAltVct

        Try

            If vendaDataGridView.SelectedRows(0).Cells("TIPO").Value = "V" Then

                oFrmVct.ParcelaTextBox.Text = "1"
                ' The dialog shows the sale's date read-only and a single installment, together
                ' with the sale's value and number from the grid columns.
                oFrmVct.DataMaskedTextBox.Text = oData.DToC(vendaDataGridView.SelectedRows(0).Cells("coluna4").Value)
                oFrmVct.DataMaskedTextBox.Enabled = False
                oFrmVct.DependenteLabel.Text = DepLabel.Text

                oFrmVct.ValorLabel.Text = objAUX.FormatDec(vendaDataGridView.SelectedRows(0).Cells("coluna2").Value, ProPublicas.iCasasVlr, True)
                oFrmVct.VendaTextBox.Text = vendaDataGridView.SelectedRows(0).Cells("coluna1").Value
                oFrmVct._dgvVenda = vendaDataGridView
                oFrmVct.ShowDialog(Me)

                ' When the dialog reports a change, the whole load routine is run again, which
                ' resets the totals and repaints the grids.
                If oFrmVct._bAlterar Then
                    FormQui001_Load(Sender, New EventArgs)
                End If

                oFrmVct.Close()
                oFrmVct.Dispose()
            End If


        Catch ex As Exception
            Throw New Exception("Parcela" + vbCrLf + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Gathers every marked row whose TIPO is "V" into one OR'ed filter. It asks
    ''' ClassCommand.InfoVda for their details and shows them in FormReport only when rows come
    ''' back.
    ''' </summary>
    Private Sub ParcelaSel()
        Dim oFrmVct As New FormAltVct
        Dim oDt As New DataTable
        Dim oSB As New System.Text.StringBuilder
        Dim oForm As New FormReport

        Try
            ' Any alert still open from earlier is closed before a new one is assigned to the
            ' shared oMsg.
            FechaShow(oMsg)

            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Verificando vendas!"
            oMsg.Show(Me)


            For c = 0 To vendaDataGridView.RowCount - 1
                If vendaDataGridView.Rows(c).Cells("MARCAR").Value AndAlso _
                    vendaDataGridView.Rows(c).Cells("TIPO").Value = "V" Then

                    ' An " OR " goes before each condition after the first, so the filter joins
                    ' all marked sales.
                    If Not oSB.ToString.Trim = String.Empty Then
                        oSB.Append(" OR ")
                    End If

                    With vendaDataGridView.Rows(c)
                        oMsg.lblMSG.Text = "Venda " & .Cells("coluna1").Value

                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()

                        ' Each sale is matched on number, date and time, and store, with single
                        ' quotes doubled. For example, sale 123 becomes ( V.NRO_VENDA = '123' AND
                        ' V.DTA_HRA_VENDA = '...' AND V.COD_LOJA = '...').
                        oSB.AppendLine("( V.NRO_VENDA = '" & Convert.ToString(.Cells("coluna1").Value).Replace("'", "''") & "'" & _
                        " AND V.DTA_HRA_VENDA = '" & oData.DToST(.Cells("coluna4").Value, False) & "'" & _
                        " AND V.COD_LOJA = '" & Convert.ToString(.Cells("COD_LOJA").Value).Replace("'", "''") & "')")
                    End With
                End If
            Next

            ' When no eligible sale is marked, no query runs and no report appears.
            If Not oSB.ToString.Trim = String.Empty Then

                oMsg.lblMSG.Text = "Verificando !"

                oMsg.Refresh()
                oMsg.lblMSG.Refresh()
                oComando.CommandText = ClassCommand.InfoVda(oCliDataRow("COD_CLIENTE"), oSB.ToString)

                If oADOSeven.GenericReadSql(oDt, oComando, "Vendas", Nothing, True) Then

                    If oDt.Rows.Count > 0 Then
                        oForm._dtDados = oDt
                        ' The alert is closed before the modal report so that it does not stay on
                        ' top of it.
                        FechaShow(oMsg)
                        oForm.ShowDialog(Me)
                    End If
                End If

            End If


        Catch ex As Exception
            Throw New Exception("Parcela" + vbCrLf + ex.Message)

        Finally
            ' The alert is closed again here so that it never outlives this routine, even after an
            ' error.
            FechaShow(oMsg)
        End Try
    End Sub

End Class
