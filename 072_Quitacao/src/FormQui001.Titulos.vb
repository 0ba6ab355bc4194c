' Cancels a consolidated financial title, builds the SQL that ties marked sales to a new title,
' and lays out the form's two grids. CancelarTitutlo sets the title's status to "C", puts each of
' its sales and their items back to "A", reopens the titles that had been folded into it, and then
' reloads the grid through PegaVendaTitulo using the customer, department and date range held in
' publica. ConverterVendaTitulo runs no SQL itself: it appends statements to the form-level
' oComando, so a caller must execute that batch afterwards, with TorneRia.Publicas.oTitulo already
' filled. Desenhar creates every grid column by name, and the conversion loop and the other layout
' routines look up cells and columns by those same names, so Desenhar must run before any of them.
Imports TorneRia

Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

#Region "Declaracoes"

#End Region

#Region "Rotinas"

    ''' <summary>
    ''' Runs four steps in a fixed order: cancel the title, revert its sales, reopen its child
    ''' titles, then refresh the grid. Only a failure in the first step stops the method early. A
    ''' failure in a later step shows a message and the loop moves on to the next row, so some rows
    ''' can end up reverted while others are not.
    ''' </summary>
    Private Sub CancelarTitutlo(ByVal nroTitulo As String, ByVal dtaGeracaoTitulo As Date, ByVal codCliente As String)

        ' This local command hides the form-level oComando and is reused for every step. Its
        ' CommandText is replaced and its parameters are reset before each new statement.
        Dim oComando As New Conexao.GenericCommand()
        Dim oTab As New DataTable()
        Dim oReg As DataRow

        Try

            Dim strSql As String
            Dim codDepartamento As String
            Dim MensagemInMessageBox As String
            Dim MensagemExceptionMessageBox As String

            'Iniciando
            '---------------------------------------------------------------------
            MensagemInMessageBox = "Iniciando Cancelamento do Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            ' These two message strings are reassigned before each step, so that each always
            ' describes the step currently running.
            MensagemExceptionMessageBox = "Problemas ao Iniciar Cancelamento do Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            '----------------------------------------------------------------------------------------------------------------

            'Atualiza o titulo gerado
            '----------------------------------------------------------------------------------------------------------------
            strSql = ComandoTxt.Atualiza_Titulo("B")

            ' Every statement in this method runs on the shared GenericConnection, not on a
            ' connection of its own.
            oComando.Connection = Conexao.GenericCommand.GenericConnection

            oComando.CommandText = strSql
            With oComando.Parameters
                ' "C" marks the consolidated title as cancelled. The loop further down writes "A"
                ' through this same Atualiza_Titulo("B") statement to reopen the child titles.
                .AddWithValue("@STSTITULOFINANCEIRO", "C")
                .AddWithValue("@NROTITULOFINANCEIRO", nroTitulo)
                .AddWithValue("@DTATITULOFINANCEIRO", dtaGeracaoTitulo)
                .AddWithValue("@CODRELACIONADO", codCliente)
            End With
            '----------------------------------------------------------------
            MensagemInMessageBox = "Atualizando o Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            MensagemExceptionMessageBox = "Problemas na Atualização do Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            '----------------------------------------------------------------
            If Not oADOSeven.GenericExecSqlNonQuery(oComando) Then
                ' Leaving here keeps the sales and child titles untouched whenever the main title
                ' could not be cancelled.
                MessageBox.Show(Me, "Erro ao Cancelar o Titulo", "Erro CancelaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            '------------------------------------------------------------------

            'Pegando as vendas de titulo do cliente
            '------------------------------------------------------------------------
            MensagemInMessageBox = "Verificando Vendas que pertencem ao Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            MensagemExceptionMessageBox = "Problemas ao verificar as Vendas que pertencem ao Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            '------------------------------------------------------------------------------------
            strSql = ComandoTxt.Venda_Titulo("A")
            oComando.CommandText = strSql
            oComando.Parameters.RemoveAt("@statusTitulo")
            ' When the read returns False, no sale is reverted and the method goes straight on to
            ' the child titles.
            If oADOSeven.GenericReadSql(oTab, oComando, "VENDAS") Then
                For Each oReg In oTab.Rows
                    '----------------------------------------------------------------------------------------------------
                    MensagemInMessageBox = "Atualizando Venda '" & oReg("NRO_VENDA") & "' pertencente ao Título '" & nroTitulo & "' para o Cliente '" & codCliente & "' ."
                    MensagemExceptionMessageBox = "Problemas na Atualização da Venda '" & oReg("NRO_VENDA") & "' pertencente ao Título '" & nroTitulo & "' para o Cliente '" & codCliente & "' ."
                    '-----------------------------------------------------------------------------------------------------
                    strSql = ComandoTxt.Atualiza_Vendas("A", oReg("NRO_VENDA"), oReg("COD_LOJA"), oReg("DTA_HRA_VENDA"), "")
                    oComando.CommandText = strSql
                    oComando.Parameters.Clear()
                    If oADOSeven.GenericExecSqlNonQuery(oComando) Then
                        ' A sale's items are reverted only after the sale itself was updated.
                        ' COD_CONSUMIDOR goes through ToString, so a DBNull value arrives as an
                        ' empty string.
                        If Not ConverterProdutosVenda(oReg("COD_CONSUMIDOR").ToString(), oReg("COD_CLIENTE"), oReg("NRO_VENDA"), oReg("DTA_HRA_VENDA"), oReg("COD_LOJA"), "A") Then
                            MessageBox.Show(Me, "Problemas na Atualização dos Itens de Venda da Venda " & oReg("NRO_VENDA"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        ' Only this sale is reported here; the loop carries on with the next row.
                        MessageBox.Show(Me, "Problemas na Atualização da Venda " & oReg("NRO_VENDA"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Next
            End If
            '---------------------------------------------------------------------------------------------------------


            'Atualizando os titulos gerados para o cliente
            '-------------------------------------------------------------------------------------------------------------------------
            MensagemInMessageBox = "Verificando Títulos que pertencem ao Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            MensagemExceptionMessageBox = "Problemas ao Verificar os Títulos que pertencem ao Título '" + nroTitulo + "' para o Cliente '" + codCliente + "' ."
            '-------------------------------------------------------------------------------------------------------------------------------------
            strSql = ComandoTxt.Titulo("A")
            oComando.CommandText = strSql
            oComando.Parameters.Clear()
            ' Selects the titles whose generating title is the one being cancelled, meaning the
            ' titles that were merged into it.
            oComando.Parameters.AddWithValue("@nroTituloGerado", nroTitulo)
            ' Removes the sales rows before the table is refilled, so the title loop sees only the
            ' title rows.
            oTab.Clear()
            If oADOSeven.GenericReadSql(oTab, oComando, "TITULOS") Then
                For Each oReg In oTab.Rows
                    '----------------------------------------------------------------------------------------------------
                    MensagemInMessageBox = "Atualizando Título '" & oReg("NRO_TITULO_FINANCEIRO") & "' pertencente ao Título '" & nroTitulo & "' para o Cliente '" & codCliente & "' ."
                    MensagemExceptionMessageBox = "Problemas na Atualização do Título '" & oReg("NRO_TITULO_FINANCEIRO") & "' pertencente ao Título '" & nroTitulo & "' para o Cliente '" & codCliente & "' ."
                    '-----------------------------------------------------------------------------------------------------
                    strSql = ComandoTxt.Atualiza_Titulo("B")
                    oComando.CommandText = strSql
                    oComando.Parameters.Clear()
                    With oComando.Parameters
                        ' "A" reopens each child title. Its keys come from the row that was read,
                        ' not from the method's arguments.
                        .AddWithValue("@STSTITULOFINANCEIRO", "A")
                        .AddWithValue("@NROTITULOFINANCEIRO", oReg("NRO_TITULO_FINANCEIRO"))
                        .AddWithValue("@DTATITULOFINANCEIRO", oReg("DTA_TITULO_FINANCEIRO"))
                        .AddWithValue("@CODRELACIONADO", oReg("COD_CLIENTE"))
                    End With
                    ' A failure on one child title is shown to the user and the remaining titles
                    ' are still processed.
                    If Not oADOSeven.GenericExecSqlNonQuery(oComando) Then
                        MessageBox.Show(Me, "Problemas na Atualização da Venda '" & oReg("NRO_TITULO_FINANCEIRO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Next
            End If

            ' Repassando os Valores para a rotina PegaVendaTitulo
            '-----------------------------------------------------------------------------------------
            If (publica.oDepDataRow IsNot Nothing) Then
                ' When a department row is selected, its COD_CONSUMIDOR narrows the reload.
                ' Otherwise an empty code is passed.
                codDepartamento = publica.oDepDataRow("COD_CONSUMIDOR").ToString()
            Else
                codDepartamento = ""
            End If

            ' Reloads the sales with the same customer and date range the form is already showing.
            ' publica.oCliDataRow must therefore be set before this method is called.
            Call PegaVendaTitulo(CStr(publica.oCliDataRow("COD_CLIENTE")), codDepartamento, publica.dateDe, publica.dateAte)

        Catch ex As Exception
            ' Nothing in this method rolls back, so any statements that ran before the exception
            ' stay applied.
            MessageBox.Show(Me, ex.Message, "Erro CancelarTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Builds, but does not run, the settlement batch for every marked row.
    ''' TorneRia.Publicas.oTitulo must already hold the new title's number and generation date,
    ''' because each sale is tied to it.
    ''' </summary>
    Private Sub ConverterVendaTitulo(Optional ByVal bNota As Boolean = False)

        ' Row index for the loop over the sales grid.
        Dim dia As Integer = 0
        Dim Live As Integer = 0
        Dim Ped As Integer = 0
        Dim oCommand As New Conexao.GenericCommand
        Dim Loja As String = String.Empty
        Dim oControlTime As New System.Windows.Forms.DateTimePicker
        Dim strTipo As String = String.Empty
        Dim TipoRel As String = String.Empty
        Dim codVenda As String = String.Empty
        Dim frmAlert As New Auxiliares.FrmShowAlert
        Dim strMessage As String = String.Empty

        Try
            frmAlert = New Auxiliares.FrmShowAlert
            frmAlert.lblMSG.Text = "Verificando as Vendas..."
            ' The alert stays on screen while rows are scanned, and is closed once the first sale
            ' has been appended.
            frmAlert.Show()
            frmAlert.lblMSG.Refresh()
            frmAlert.Refresh()
            ' verifica se clique da grade é no true ou false
            '-------------------------------------------------------------------------------------
            For dia = 0 To vendaDataGridView.RowCount() - 1 Step 1

                ' TIPO decides the branch. "V" and "D" rows are treated as sales, and any other
                ' value as a title row.
                strTipo = CStr(vendaDataGridView.Rows(dia).Cells("TIPO").Value)

                ' CBool turns an empty (Nothing) cell into False, so a row whose box was never
                ' touched is skipped.
                If CBool(vendaDataGridView.Rows(dia).Cells("MARCAR").Value) Then

                    If strTipo = "V" OrElse strTipo = "D" Then


                        ' AtualizaVenda is handed the shared oComando with status "T". The
                        ' settlement and title-sale statements are appended only when it returns
                        ' True. An empty date cell makes CDate throw, and that exception ends up
                        ' in the Catch below.
                        If ClassFuncao.AtualizaVenda(CStr(TorneRia.Publicas.GetValueNothing(vendaDataGridView.Rows(dia).Cells("coluna1").Value, "")), CDate(TorneRia.Publicas.GetValueNothing(vendaDataGridView.Rows(dia).Cells("coluna4").Value, "")), CStr(TorneRia.Publicas.GetValueNothing(vendaDataGridView.Rows(dia).Cells("COD_LOJA").Value, "")), "T", strTipo, oComando) Then


                            ' += appends to the batch, so the statements keep the order of the
                            ' grid rows. Dates are turned into text by oData.DToST, and the new
                            ' title number comes from oTitulo.
                            oComando.CommandText += ComandoTxt.Inserir_Quitacao(CStr(vendaDataGridView.Rows(dia).Cells("COD_CLIENTE").Value), CStr(vendaDataGridView.Rows(dia).Cells("coluna1").Value), CStr(vendaDataGridView.Rows(dia).Cells("COD_LOJA").Value), oData.DToST(CDate(vendaDataGridView.Rows(dia).Cells("coluna4").Value)), CStr(TorneRia.Publicas.oTitulo.nroTitulo))

                            ' Records the sale-to-title link with both the new title's number and
                            ' its generation date, which is why oTitulo must be filled before this
                            ' method runs.
                            oComando.CommandText += ComandoTxt.Inserir_Titulo_Venda(vendaDataGridView.Rows(dia).Cells("COD_CONSUMIDOR").Value.ToString(), CStr(vendaDataGridView.Rows(dia).Cells("COD_CLIENTE").Value), CStr(TorneRia.Publicas.oTitulo.nroTitulo), CStr(TorneRia.Publicas.oTitulo.dtaGeracao), CStr(vendaDataGridView.Rows(dia).Cells("COD_LOJA").Value), CStr(vendaDataGridView.Rows(dia).Cells("coluna1").Value), oData.DToST(CDate(vendaDataGridView.Rows(dia).Cells("coluna4").Value)))
                            Try
                                ' The Finally closes the alert only if it is still visible, so
                                ' closing it here does not lead to a second close.
                                If frmAlert.Validate() Then frmAlert.Close()
                                ' Selecting the row shows the user which sales were added to the
                                ' batch.
                                vendaDataGridView.Rows(dia).Selected = True

                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try


                        End If
                    Else

                        ' bCheckOut only picks the word written into the note: "Quitado" when set,
                        ' "Fechado" otherwise.
                        If bCheckOut Then
                            strMessage = "Quitado"
                        Else
                            strMessage = "Fechado"
                        End If

                        ' Adds the user name to the note, for example "Quitado pelo usuário"
                        ' followed by the name. The literal placeholder is passed as the fallback
                        ' when sUser is not available.
                        strMessage = CStr(strMessage + " pelo usuário " & TorneRia.Publicas.GetValueNothing(Almevik.ProPublicas.sUser, "<USUARIO DESCONHECIDO>"))

                        ' A title row is not converted. Instead an update is appended that links
                        ' it to the new title number and carries the note built above.
                        oComando.CommandText += ComandoTxt.Atualiza_Titulo(CStr(TorneRia.Publicas.oTitulo.nroTitulo), strMessage, CStr(vendaDataGridView.Rows(dia).Cells("coluna1").Value), CStr(vendaDataGridView.Rows(dia).Cells("COD_CLIENTE").Value), oData.DToST(CDate(vendaDataGridView.Rows(dia).Cells("coluna4").Value)), CStr(vendaDataGridView.Rows(dia).Cells("COD_LOJA").Value))

                    End If
                End If
            Next dia
        Catch ex As Exception
            ' The exception is rethrown with the method name in front. Statements appended before
            ' the failure remain in oComando.CommandText.
            Throw New Exception("Erro ConverteVendaTitulo - " + Chr(13) + Chr(10) + ex.Message)
        Finally
            ' Closes the alert on every exit path, including exceptions, unless it was already
            ' closed.
            If frmAlert.Visible Then frmAlert.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Updates the items of one sale to statusVenda and returns whether the statement succeeded.
    ''' CancelarTitutlo calls it with "A".
    ''' </summary>
    Private Function ConverterProdutosVenda(ByVal codConsumidor As String, ByVal codCliente As String, ByVal nroVenda As String, ByVal dtaHraVenda As String, ByVal codLoja As String, ByVal statusVenda As String) As Boolean

        Dim strComando As String = String.Empty
        Dim oComando As New Conexao.GenericCommand
        Try

            oComando.Connection = Conexao.GenericCommand.GenericConnection
            ' dtaHraVenda arrives as text, goes through CDate and then oData.DToST, so it must be
            ' a date string that CDate can parse.
            oComando.CommandText = ComandoTxt.Atualiza_Itens(statusVenda, nroVenda, codLoja, oData.DToST(CDate(dtaHraVenda)))

            ' Assigning to the function name sets the return value, which the caller then tests.
            ConverterProdutosVenda = oADOSeven.GenericExecSqlNonQuery(oComando)
            If Not ConverterProdutosVenda Then
                ' This message is shown in addition to the one CancelarTitutlo displays when this
                ' returns False.
                MessageBox.Show(Me, "Problemas Ao Converter Venda Em Titulo!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            ' Rethrown with the method name in front, so the caller's own Catch reports it.
            Throw New Exception("Erro ConverterProdutoVenda - " + Chr(13) + Chr(10) + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Makes the sales grid the default focused object.
    ''' </summary>
    Private Sub DefaultObjectGrid()
        ' Compares runtime types, not instances. If oFocused already holds any DataGridView, it is
        ' left as it is, and only a control of another type is replaced by the sales grid.
        ' oFocused must not be Nothing here.
        If oFocused.GetType() IsNot vendaDataGridView.GetType() Then
            oFocused = vendaDataGridView
        End If
    End Sub

    ''' <summary>
    ''' Deletes one sale through Deletar_Vendas and returns whether the statement succeeded. An
    ''' occurrence is logged only when it did.
    ''' </summary>
    Private Function DeletaVenda(ByVal sNroVenda As String, ByVal sCodLoja As String, ByVal sDataVenda As String, ByVal sCodCliente As String, ByVal sCodConsumidor As String) As Boolean

        Dim oCommand As New Conexao.GenericCommand
        Dim strComando As String
        Try

            strComando = ComandoTxt.Deletar_Vendas()
            oCommand.CommandText = strComando
            oCommand.Connection = Conexao.GenericCommand.GenericConnection

            oCommand.Parameters.Clear()
            With oCommand.Parameters
                .AddWithValue("@CODCLIENTE", sCodCliente)
                .AddWithValue("@CODCONSUMIDOR", sCodConsumidor)
                .AddWithValue("@NROVENDA", sNroVenda)
                ' The sale number is also passed as the movement number, and the sale date fills
                ' all three date parameters below, so the movement rows are matched by the same
                ' keys as the sale.
                .AddWithValue("@NROMOVIMENTACAO", sNroVenda)
                .AddWithValue("@DTAHRAVENDA", sDataVenda)
                .AddWithValue("@DTAMOVIMENTACAO", sDataVenda)
                .AddWithValue("@DTAHRAMOVIMENTACAO", sDataVenda)
                .AddWithValue("@codloja", sCodLoja)
                ' "V" restricts the matched movements to the flag that marks sales.
                .AddWithValue("@FLGMOVIMENTACAO", "V")
            End With

            DeletaVenda = oADOSeven.GenericExecSqlNonQuery(oCommand)
            If DeletaVenda Then
                ' The log entry uses the company's billing date and store from drEmpresa, not the
                ' date or store of the deleted sale.
                Conexao.Util.Registra_Ocor("Deletou Venda Duplicada Cliente: " & sCodCliente & " Venda: " & sNroVenda & " Data: " & sDataVenda & " Loja: " & sCodLoja, _
                                           oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), CStr(Auxiliares.Publicas.drEmpresa("COD_LOJA")), _
                                           "A", "", Almevik.ProPublicas.sUser, Nothing)
            End If

        Catch ex As Exception
            ' Rethrown with the method name in front. The occurrence is logged only after a
            ' successful delete, so a failure leaves no log entry.
            Throw New Exception("DeletaVenda- " + Chr(13) + Chr(10) + ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Rebuilds both grids from scratch. Every later cell lookup depends on the column names
    ''' created here.
    ''' </summary>
    Private Sub Desenhar()
        Dim oCheckColumn As New DataGridViewCheckBoxColumn
        Dim oCheckColumnPrd As New DataGridViewCheckBoxColumn

        ' Hidden on each rebuild; it is made visible again elsewhere only when the loaded data
        ' calls for it.
        atrasadoLabel.Visible = False

        ' Rows are cleared before columns, so that removing the columns leaves no rows behind.
        vendaDataGridView.Rows.Clear()
        vendaDataGridView.Columns.Clear()
        vendaDataGridView.ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 8, FontStyle.Bold)

        ' coluna1 holds the sale or title number, which ConverterVendaTitulo reads as the record
        ' key.
        Call vendaDataGridView.Columns.Add("coluna1", "Compras")
        vendaDataGridView.Columns("coluna1").Width = 60
        Call vendaDataGridView.Columns.Add("coluna2", "Valor")
        vendaDataGridView.Columns("coluna2").Width = 65
        vendaDataGridView.Columns("coluna2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Call vendaDataGridView.Columns.Add("coluna3", "%")
        vendaDataGridView.Columns("coluna3").Width = 40
        vendaDataGridView.Columns("coluna3").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' coluna4 holds the sale date and time. ConverterVendaTitulo passes it through CDate, so
        ' each cell must contain a parseable date.
        Call vendaDataGridView.Columns.Add("coluna4", "Data")
        vendaDataGridView.Columns("coluna4").Width = 90
        vendaDataGridView.Columns("coluna4").ValueType = Type.GetType("Date")
        vendaDataGridView.Columns("coluna4").DefaultCellStyle.Format = "dd/MM/yyyy HH:mm:ss"
        ' TIPO carries "V", "D" or a title code, and that value selects the branch in
        ' ConverterVendaTitulo.
        Call vendaDataGridView.Columns.Add("TIPO", "Tipo")
        vendaDataGridView.Columns("TIPO").Width = 17
        ' The hidden key columns that follow travel with each row so that batch statements can be
        ' built without querying again.
        Call vendaDataGridView.Columns.Add("COD_CONSUMIDOR", "")
        vendaDataGridView.Columns("COD_CONSUMIDOR").Visible = False
        Call vendaDataGridView.Columns.Add("COD_CLIENTE", "")
        vendaDataGridView.Columns("COD_CLIENTE").Visible = False
        Call vendaDataGridView.Columns.Add("COD_LOJA", "LOJA")
        vendaDataGridView.Columns("COD_LOJA").Visible = True
        vendaDataGridView.Columns("COD_LOJA").Width = 40
        Call vendaDataGridView.Columns.Add("DESCONTO", "")
        vendaDataGridView.Columns("DESCONTO").Visible = False
        Call vendaDataGridView.Columns.Add("FLAG", "")
        vendaDataGridView.Columns("FLAG").Visible = False
        Call vendaDataGridView.Columns.Add("USER", "")
        vendaDataGridView.Columns("USER").Visible = False


        ' Coluna marca para incluir no bordero
        oCheckColumn.Name = "MARCAR"
        ' The TrueValue and FalseValue settings make MARCAR hold Boolean values, which the CBool
        ' check in the conversion loop expects.
        oCheckColumn.HeaderText = ""
        oCheckColumn.TrueValue = True
        oCheckColumn.FalseValue = False
        oCheckColumn.Width = 25

        ' Added last, so the checkbox is the rightmost sales column.
        vendaDataGridView.Columns.Add(oCheckColumn)

        ' The item grid uses generic names coluna1 to coluna8. Their headers and widths are set
        ' afterwards by DesenharTituloVendaGrid or DesenharProdutoGrid, depending on what the grid
        ' is showing.
        produtoDataGridView.Rows.Clear()
        produtoDataGridView.Columns.Clear()
        produtoDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Call produtoDataGridView.Columns.Add("coluna1", "coluna1")
        Call produtoDataGridView.Columns.Add("coluna2", "coluna2")
        produtoDataGridView.Columns("coluna2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Call produtoDataGridView.Columns.Add("coluna3", "coluna3")
        produtoDataGridView.Columns("coluna3").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Call produtoDataGridView.Columns.Add("coluna4", "coluna4")
        produtoDataGridView.Columns("coluna4").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Call produtoDataGridView.Columns.Add("coluna5", "coluna5")
        produtoDataGridView.Columns("coluna5").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Call produtoDataGridView.Columns.Add("coluna6", "coluna6")
        produtoDataGridView.Columns("coluna6").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Call produtoDataGridView.Columns.Add("coluna7", "coluna7")
        produtoDataGridView.Columns("coluna7").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Call produtoDataGridView.Columns.Add("coluna8", "coluna8")
        Call produtoDataGridView.Columns.Add("TIPO", "")
        produtoDataGridView.Columns("TIPO").Visible = False
        Call produtoDataGridView.Columns.Add("DESC1", "")
        produtoDataGridView.Columns("DESC1").Visible = False
        Call produtoDataGridView.Columns.Add("DESC2", "")
        produtoDataGridView.Columns("DESC2").Visible = False
        Call produtoDataGridView.Columns.Add("DESC3", "")
        produtoDataGridView.Columns("DESC3").Visible = False
        Call produtoDataGridView.Columns.Add("DESCCAIXA", "")
        produtoDataGridView.Columns("DESCCAIXA").Visible = False
        Call produtoDataGridView.Columns.Add("VENDEDOR", "")
        produtoDataGridView.Columns("VENDEDOR").Visible = False
        Call produtoDataGridView.Columns.Add("CODIGO", "")
        produtoDataGridView.Columns("CODIGO").Visible = False
        Call produtoDataGridView.Columns.Add("VENDA", "")
        produtoDataGridView.Columns("VENDA").Visible = False
        Call produtoDataGridView.Columns.Add("LOJA", "")
        produtoDataGridView.Columns("LOJA").Visible = False
        Call produtoDataGridView.Columns.Add("DTAVENDA", "")
        produtoDataGridView.Columns("DTAVENDA").Visible = False

        ' Coluna marca para incluir no bordero
        oCheckColumnPrd.Name = "MARCARPRD"
        oCheckColumnPrd.HeaderText = ""
        oCheckColumnPrd.TrueValue = True
        oCheckColumnPrd.FalseValue = False
        produtoDataGridView.Columns.Add(oCheckColumnPrd)
        ' MARCARPRD is read-only and hidden. The layout routines here only change its width, never
        ' its visibility.
        produtoDataGridView.Columns("MARCARPRD").ReadOnly = True
        produtoDataGridView.Columns("MARCARPRD").Visible = False

    End Sub

    ''' <summary>
    ''' Relabels the eight generic item columns to list the sales or titles inside a title: number,
    ''' user, total, discount, surcharge, interest, amount due and type. The columns must already
    ''' exist, created by Desenhar.
    ''' </summary>
    Private Sub DesenharTituloVendaGrid(ByRef oDataGridView As DataGridView)
        Dim dgvColumns As DataGridViewColumnCollection = oDataGridView.Columns

        dgvColumns("coluna1").Visible = True
        dgvColumns("coluna1").HeaderText = "Vda.\Tít."
        dgvColumns("coluna1").Width = 64
        dgvColumns("coluna2").Visible = True
        dgvColumns("coluna2").HeaderText = "Usr"
        dgvColumns("coluna2").Width = 40
        dgvColumns("coluna3").Visible = True
        dgvColumns("coluna3").HeaderText = "Total"
        dgvColumns("coluna3").Width = 63
        dgvColumns("coluna4").Visible = True
        dgvColumns("coluna4").HeaderText = "Desconto"
        dgvColumns("coluna4").Width = 63
        dgvColumns("coluna5").Visible = True
        dgvColumns("coluna5").HeaderText = "Acréscimo"
        dgvColumns("coluna5").Width = 63
        dgvColumns("coluna6").Visible = True
        dgvColumns("coluna6").HeaderText = "Juros"
        dgvColumns("coluna6").Width = 63
        dgvColumns("coluna7").Visible = True
        dgvColumns("coluna7").HeaderText = "à Pagar"
        dgvColumns("coluna7").Width = 63
        dgvColumns("coluna8").Visible = True
        dgvColumns("coluna8").HeaderText = "T"
        dgvColumns("coluna8").Width = 17
        dgvColumns("MARCARPRD").Width = 18

    End Sub

    ''' <summary>
    ''' Item layout: description, quantity, unit price, discount and S are shown, and coluna6 to
    ''' coluna8 are hidden.
    ''' </summary>
    Private Sub DesenharProdutoGrid(ByRef oDataGridView As DataGridView)

        With oDataGridView

            .Columns("coluna1").Visible = True
            .Columns("coluna1").HeaderText = "Descrição"
            .Columns("coluna1").Width = 180
            .Columns("coluna2").Visible = True
            .Columns("coluna2").HeaderText = "Qde"
            .Columns("coluna2").Width = 70
            .Columns("coluna3").Visible = True
            .Columns("coluna3").HeaderText = "Unitário"
            .Columns("coluna3").Width = 70
            .Columns("coluna4").Visible = True
            .Columns("coluna4").HeaderText = "Desc."
            .Columns("coluna4").Width = 50
            .Columns("coluna5").Visible = True
            .Columns("coluna5").HeaderText = "S"
            .Columns("coluna5").Width = 17
            .Columns("coluna6").Visible = False
            .Columns("coluna7").Visible = False
            .Columns("coluna8").Visible = False
            .Columns("MARCARPRD").Width = 25
        End With

    End Sub

    ''' <summary>
    ''' Hides the eight data columns of produtoDataGridView itself, whatever grid is passed in.
    ''' Columns that were already hidden stay hidden.
    ''' </summary>
    Private Sub DesenharGridVazio(ByRef oGridView As DataGridView)

        produtoDataGridView.Columns("coluna1").Visible = False
        produtoDataGridView.Columns("coluna2").Visible = False
        produtoDataGridView.Columns("coluna3").Visible = False
        produtoDataGridView.Columns("coluna4").Visible = False
        produtoDataGridView.Columns("coluna5").Visible = False
        produtoDataGridView.Columns("coluna6").Visible = False
        produtoDataGridView.Columns("coluna7").Visible = False
        produtoDataGridView.Columns("coluna8").Visible = False

    End Sub

#End Region

End Class
