' Windows Forms screen that maintains a store's selection patterns. Each pattern has a header
' (code, description, status "A" or "E") and lines (days, product line, manufacturer, curve, stock
' range), all read and written through SQL from StringConexao run by GenericSql. A pattern picked
' in FormPesquisa becomes drSel, and Preencher loads its lines into the grid; with none picked,
' the form opens for a new code. Function keys reach the F3 to F12 button handlers, which share
' oComando, drSel and _drFab. Button Enabled flags act as reentry guards and as mode flags: F4
' stays disabled while a new header is unsaved.
Imports Auxiliares
Imports Conexao.ADOSeven
Imports Conexao
Imports System
Imports System.Data.SqlClient
Imports Almevik
Public Class FormPped01
    ''' <summary>
    ''' Product lines read by CarregarLinhas. Only their descriptions reach LinhaComboBox; codes are
    ''' later obtained from ProPublicas.GetCodTab with the chosen description.
    ''' </summary>
    Private dtLinha As New DataTable
    Private oAux As New Auxiliar
    Private oStr As New SStrings
    ''' <summary>
    ''' Single command shared by the handlers. Load binds its connection, and handlers set
    ''' CommandText and, where they bind parameters, clear Parameters first.
    ''' </summary>
    Private oComando As New GenericCommand
    Private oAdo As New GenericSql
    ''' <summary>
    ''' Search dialog, replaced by a new instance before each showing. Its drSelecao is read after
    ''' it closes, and the code treats Nothing as no choice.
    ''' </summary>
    Private oPsq As New FormPesquisa
    ''' <summary>
    ''' Header row of the pattern on screen, or Nothing in new-entry mode. Its FLAG_STATUS decides
    ''' the status label, F6's branch and F10, and handlers write new statuses back into it after a
    ''' successful update instead of rereading the header.
    ''' </summary>
    Private drSel As DataRow
    ''' <summary>
    ''' Manufacturer row picked through selecionarFabricante from FabricanteTextBox. Nothing means
    ''' no manufacturer, which is saved as DBNull and shown as empty cells.
    ''' </summary>
    Private _drFab As DataRow
    Private oAlerta As New SMessages
    ''' <summary>
    ''' Wait alert, recreated per operation and closed by Auxiliar.FechaShow in Finally blocks.
    ''' </summary>
    Private oMsg As New FrmShowAlert
    ''' <summary>
    ''' Duplicate-code message, set in Load and shown by F12 and TipoTextBox_Validated.
    ''' </summary>
    Private _sMsg As New String(String.Empty)

#Region "Botões"
    ''' <summary>
    ''' Runs the search again: a new choice replaces drSel and is loaded, a cancelled search reloads
    ''' the pattern already on screen, and with no pattern at all the form switches to new-entry
    ''' mode. Like each F-button handler, it acts only while its button is enabled and disables the
    ''' button while working, so a repeated key press through FormPped01_KeyDown does nothing.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Try
            If F3Button.Enabled Then
                F3Button.Select()
                F3Button.Enabled = False
                oPsq = New FormPesquisa
                oPsq.ShowDialog(Me)
                If Not oPsq.drSelecao Is Nothing Then
                    drSel = oPsq.drSelecao
                    ' Botoes runs before Preencher, which then sets F10 again from the status of
                    ' the new row.
                    Botoes(True)
                    Preencher(True)
                ElseIf Not drSel Is Nothing Then
                    Preencher(True)
                Else
                    Habilita(True)
                    VerBotoes(False)
                    StatusLabel.Text = "ATIVO"
                    TipoTextBox.Select()
                End If
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            F3Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a new pattern after confirmation: the screen and grid are cleared, drSel is dropped,
    ''' the fields open, and F4, F6, F8 and F10 go off. F4 stays disabled until a first line is
    ''' saved, and F12 and TipoTextBox_Validated read that as a header not yet in the database.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Try
            If F4Button.Enabled Then
                F4Button.Select()
                F4Button.Enabled = False
                If MessageBox.Show(Me, "Inclui Novo Padrão de Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    LimpaTela(True)
                    StatusLabel.Text = "ATIVO"
                    drSel = Nothing
                    Habilita(True)
                    VerBotoes(False)
                    TipoTextBox.Select()
                Else
                    F4Button.Enabled = True
                    ' Declining with nothing loaded keeps the fields locked, so the user must
                    ' search or confirm a new pattern first.
                    If drSel Is Nothing Then Habilita(False)
                End If
            End If
        Catch ex As Exception
            F4Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Works in two stages. On an active pattern, a three-way box lets the user mark the whole
    ''' pattern "E" or delete the checked grid lines. On a pattern already marked "E", it offers to
    ''' delete the pattern itself, after which the search opens again. Only one statement or batch
    ''' runs per click.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim dsR As New DialogResult
        Dim bVal As Boolean = False
        Try
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                If Not drSel Is Nothing AndAlso drSel.Item("FLAG_STATUS") <> "E" Then
                    ' The Select below treats OK as the whole pattern, No as the checked lines and
                    ' Cancel as no action.
                    dsR = oAlerta.SvMsgBox("Atenção", "Confirma Exclusão ?", 64, "1;7;2;", "Padrão Seleção;Linha Selecionada;Cancelar", Me, DialogResult.None, ContentAlignment.MiddleCenter)
                    Select Case dsR
                        Case DialogResult.OK
                            oMsg = New FrmShowAlert
                            ' Marks the header "E" through the same statement F10 uses with "A",
                            ' so the pattern can later be reactivated.
                            oComando.CommandText = StringConexao.StringStatusSelecao
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                .AddWithValue("@CODSELECAO", Trim(TipoTextBox.Text))
                                .AddWithValue("@FLAGSTATUS", "E")
                            End With
                        Case DialogResult.No
                            oMsg = New FrmShowAlert
                            If SelecaoDataGridView.RowCount > 0 Then
                                ' One delete statement per checked row is appended to a single
                                ' CommandText and run as one batch. Each is built from the store,
                                ' the code, the hidden CODIGO cell and the CURVA cell.
                                oComando.CommandText = String.Empty
                                For I As Integer = 0 To SelecaoDataGridView.RowCount - 1
                                    ' Rows never clicked keep a Nothing SEL value, which CBool
                                    ' turns into False, so only rows toggled on count.
                                    If CBool(SelecaoDataGridView.Rows(I).Cells("SEL").Value) Then
                                        bVal = True
                                        oComando.CommandText &= StringConexao.StringDeleteLinhaSelecao(ProPublicas.sCodLoja, Trim(TipoTextBox.Text), CStr(SelecaoDataGridView.Rows(I).Cells("CODIGO").Value), CStr(SelecaoDataGridView.Rows(I).Cells("CURVA").Value), True)
                                    End If
                                Next
                            End If
                            ' With no row checked nothing runs. F6 is re-enabled here because Exit
                            ' Sub skips the re-enable at the end of the handler; Finally still
                            ' closes oMsg.
                            If Not bVal Then
                                MessageBox.Show(Me, "É Necessário Selecionar Linha !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                If Not TipoTextBox.Enabled Then
                                    F6Button.Enabled = True
                                End If
                                Exit Sub
                            End If
                        Case DialogResult.Cancel
                            F6Button.Enabled = True
                            DiasTextBox.Select()
                            Exit Sub
                    End Select
                    ' Runs whichever command the chosen case prepared, and on success reloads the
                    ' grid from the database. For OK, the new status is first copied into drSel,
                    ' so Preencher shows EXCLUIDO and enables F10.
                    If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                        If dsR = DialogResult.OK Then
                            drSel.Item("FLAG_STATUS") = "E"
                            F6Button.Enabled = False
                            F10Button.Enabled = True
                        End If

                        SelecaoDataGridView.Refresh()
                        Preencher(True)
                    Else
                        MessageBox.Show(Me, Publicas.objSTR.PadC("Não Foi Possivel Efetuar a Exclusão , ", 33, " "c) & vbNewLine & "Entre Em Contato com Seu Suporte !", "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                ElseIf Not drSel Is Nothing AndAlso drSel.Item("FLAG_STATUS") = "E" Then
                    If MessageBox.Show(Me, "Exclui o Padrão de Seleção ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        oComando.CommandText = StringConexao.StringDelPadraoSel
                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@codloja", ProPublicas.sCodLoja)
                            .AddWithValue("@codselecao", Trim(TipoTextBox.Text))
                            .AddWithValue("@dscselecao", Trim(DescricaoTextBox.Text))
                        End With
                        If Not oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possível Excluir Padrao de Seleção, " & vbNewLine & Publicas.objSTR.PadC("Entre Em Contato com Seu Suporte !", 43, " "c), "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            LimpaTela(True)
                            drSel = Nothing
                            F3Button_Click(sender, New EventArgs)
                            ' F3 leaves its dialog in oPsq; if nothing was picked there, the form
                            ' falls back to new-entry mode.
                            If oPsq.drSelecao Is Nothing Then
                                Habilita(True)
                                VerBotoes(False)
                                StatusLabel.Text = "ATIVO"
                                TipoTextBox.Select()
                            End If
                        End If
                    End If
                End If
                ' A locked code box means a loaded pattern, so F6 comes back on; in new-entry mode
                ' it stays off.
                If Not TipoTextBox.Enabled Then
                    F6Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            F6Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Switches between selection mode and entry mode. In selection mode the grid is enabled for
    ''' checking rows, and the action buttons and fields are off. In entry mode the grid is off, the
    ''' fields are on and focus is on days. The grid's Enabled flag is flipped first because Botoes
    ''' derives the field states from it.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Try
            If F8Button.Enabled Then
                F8Button.Select()
                F8Button.Enabled = False
                SelecaoDataGridView.Enabled = Not SelecaoDataGridView.Enabled
                If SelecaoDataGridView.Enabled Then
                    Botoes(False)
                    SelecaoDataGridView.Select()
                Else
                    Botoes(True)
                    DiasTextBox.Select()
                    DiasTextBox.SelectAll()
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            F8Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                Me.Close()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Reactivates an excluded pattern. The status is set to "A" in the database and copied into
    ''' drSel, then Preencher reloads the screen, showing ATIVO and disabling F10. Nothing happens
    ''' when no pattern is loaded.
    ''' </summary>
    Private Sub F10Button_Click(sender As Object, e As EventArgs) Handles F10Button.Click
        Try
            If F10Button.Enabled Then
                F10Button.Select()
                F10Button.Enabled = False
                If drSel Is Nothing Then
                    F10Button.Enabled = True
                    Exit Sub
                End If
                oComando.CommandText = StringConexao.StringStatusSelecao
                With oComando.Parameters
                    .Clear()
                    .AddWithValue("@codloja", ProPublicas.sCodLoja)
                    .AddWithValue("@codselecao", Trim(TipoTextBox.Text))
                    .AddWithValue("@flagstatus", "A")
                End With
                If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    drSel.Item("FLAG_STATUS") = "A"
                    Preencher(True)
                End If
            End If
        Catch ex As Exception
            F10Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F10Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Saves one line, first inserting the header when the pattern is new (F4 disabled).
    ''' VerificaDados checks the entry fields. In new mode, VerificaPadrao rejects a code already
    ''' used, and the header is inserted as active and read back into drSel. VerificaLinha then
    ''' rejects a repeat of days, line and curve already in the grid. The line is inserted and
    ''' appended to the grid without a reload, and the F8 toggle returns to entry mode.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bRt As Boolean = True
        Dim bOk As Boolean = False
        Dim dtP As New DataTable
        Dim sMsg As New String(String.Empty)
        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                bOk = VerificaDados(False, sMsg)
                If bOk Then
                    ' The grid is enabled here so the F8 toggle near the end flips it back off,
                    ' returning to entry mode through Botoes(True).
                    SelecaoDataGridView.Enabled = True
                    If Not F4Button.Enabled Then
                        If Not VerificaPadrao() Then
                            oComando.CommandText = StringConexao.StringInsertPadraoSel()
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODSELECAO", Trim(TipoTextBox.Text))
                                .AddWithValue("@DSCSELECAO ", Trim(DescricaoTextBox.Text))
                                .AddWithValue("@FLAGSTATUS", "A")
                                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                bRt = oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                            End With
                            If bRt Then
                                oComando.CommandText = StringConexao.StringPadraoSel(True)
                                With oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                    .AddWithValue("@CODSELECAO", Trim(TipoTextBox.Text))
                                End With
                                dtP = New DataTable
                                ' The header just inserted becomes drSel, so later saves, F6 and
                                ' F10 work on it; if the read returns no row, drSel stays Nothing.
                                If oAdo.GenericReadSql(dtP, oComando, True, Nothing, True) AndAlso dtP.Rows.Count >= 1 Then
                                    drSel = dtP.Rows(0)
                                End If
                            End If
                        Else
                            ' Code already in use: nothing is inserted, and the duplicate-code
                            ' message is shown below.
                            bRt = False
                        End If
                    End If
                    If bRt Then
                        If Not VerificaLinha() Then
                            oComando.CommandText = StringConexao.StringInsertPadraoLin
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODSELECAO", Trim(TipoTextBox.Text))
                                ' Line code comes from ProPublicas.GetCodTab with the chosen
                                ' description and DBNull.Value as third argument; Preencher's grid
                                ' copy passes an empty string there instead.
                                .AddWithValue("@CODLINHAPRODUTO", ProPublicas.GetCodTab(LinhaComboBox.Text, "LINHA", DBNull.Value, Nothing))
                                .AddWithValue("@NRODIAS", Val(DiasTextBox.Text))
                                .AddWithValue("@CURVAABCQ", Trim(CurvaTextBox.Text))
                                ' Val reads only a period as decimal point, so commas are replaced
                                ' first: "2,5" becomes "2.5" and gives 2.5, where Val("2,5") would
                                ' give 2.
                                .AddWithValue("@QTAESTOQUEDE", Val(EstoquedeTextBox.Text.Replace(",", ".")))
                                .AddWithValue("@QTAESTOQUEATE", Val(EstoqueateTextBox.Text.Replace(",", ".")))
                                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                ' With no manufacturer chosen, the parameter gets DBNull rather
                                ' than an empty string.
                                If Not _drFab Is Nothing Then
                                    .AddWithValue("@CODFABRICANTE", _drFab("COD_FABRICANTE"))
                                Else
                                    .AddWithValue("@CODFABRICANTE", DBNull.Value)
                                End If
                            End With
                            If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                ' After the first line of a new pattern, F4 is turned back on, so
                                ' later F12 presses skip the header insert and no longer check the
                                ' code as new.
                                If Not F4Button.Enabled Then F4Button.Enabled = True
                                ' Adds the grid row from the entry fields and _drFab; LimpaTela
                                ' inside Preencher then resets the fields to their defaults.
                                Preencher(False)
                                Botoes(True)
                            End If
                        Else
                            MessageBox.Show(Me, "Linha e/ou Curva Já Cadastrada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If
                        ' Acts only when F8 is enabled, toggling the grid back off.
                        F8Button_Click(sender, New EventArgs)
                    Else
                        SelecaoDataGridView.Enabled = False
                        MessageBox.Show(Me, _sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TipoTextBox.Select()
                    End If
                Else
                    If Not bOk Then
                        SelecaoDataGridView.Enabled = False
                        MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
                ' Silent recheck that sets F12's enabled state. After a successful add, LimpaTela
                ' has blanked the line box, so F12 ends disabled until a line is chosen again.
                VerificaDados(True, sMsg)
            End If

        Catch ex As SqlException
            F12Button.Enabled = True
            SelecaoDataGridView.Enabled = False
            ' This server error number is shown as a duplicate-line message; other SQL errors show
            ' their own text.
            If ex.Number = 2667 Then
                MessageBox.Show(Me, "Linha já Cadastrada Com Estas Configurações !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            F12Button.Enabled = True
            SelecaoDataGridView.Enabled = False
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Header clicks have RowIndex -1 and are ignored. A data-cell click toggles the current row's
    ''' check, and Check does nothing unless the grid is in selection mode.
    ''' </summary>
    Private Sub SelecaoDataGridView_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles SelecaoDataGridView.CellClick
        Try
            If e.RowIndex >= 0 Then Check(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro SelecaoDataGridView_CellClick", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Sets F3, F4, F6 and F9 to bHab and always turns F8 on. F10 follows bHab only while the
    ''' loaded pattern is excluded; otherwise it keeps its current state. Entry fields take the
    ''' opposite of the grid's Enabled flag, so this must run after that flag is set.
    ''' </summary>
    Private Sub Botoes(ByVal bHab As Boolean)
        Try
            F3Button.Enabled = bHab
            F4Button.Enabled = bHab
            F6Button.Enabled = bHab
            F9Button.Enabled = bHab
            F8Button.Enabled = True
            If Not drSel Is Nothing AndAlso drSel.Item("flag_status") = "E" Then F10Button.Enabled = bHab
            TipoTextBox.Enabled = Not SelecaoDataGridView.Enabled
            DescricaoTextBox.Enabled = Not SelecaoDataGridView.Enabled
            DiasTextBox.Enabled = Not SelecaoDataGridView.Enabled
            LinhaComboBox.Enabled = Not SelecaoDataGridView.Enabled
            CurvaTextBox.Enabled = Not SelecaoDataGridView.Enabled
            EstoquedeTextBox.Enabled = Not SelecaoDataGridView.Enabled
            EstoqueateTextBox.Enabled = Not SelecaoDataGridView.Enabled
            ' With the grid off, the lines above enabled code and description; they are turned off
            ' again here. After Botoes both stay locked in either grid state, and only Habilita
            ' reopens them.
            If Not SelecaoDataGridView.Enabled Then
                TipoTextBox.Enabled = False
                DescricaoTextBox.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Botôes", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Fills LinhaComboBox with a blank first item and every product line description. Items are
    ''' not cleared here, and it is called only from Shown.
    ''' </summary>
    Private Sub CarregarLinhas()
        dtLinha = New DataTable
        Try
            oComando.CommandText = StringConexao.StringLinhaProduto(String.Empty)
            LinhaComboBox.Items.Add("")
            If oAdo.GenericReadSql(dtLinha, oComando, "LINHA", Nothing, True) AndAlso dtLinha.Rows.Count > 0 Then
                For I As Integer = 0 To dtLinha.Rows.Count - 1
                    LinhaComboBox.Items.Add(dtLinha.Rows(I).Item("DSC_LINHA_PRODUTO").ToString)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregarLinhas", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the SEL checkbox of the current row. With bTodos, it sets every row to the opposite
    ''' of the first row's value: a checked first row clears all rows, and a False first row checks
    ''' all. It acts only while the grid is enabled and has rows.
    ''' </summary>
    Private Sub Check(ByVal bTodos As Boolean)
        Dim iR As Integer = -1
        Dim bSel As Boolean = False
        Try
            If SelecaoDataGridView.Enabled AndAlso SelecaoDataGridView.Rows.Count > 0 AndAlso _
                SelecaoDataGridView.CurrentCell.RowIndex >= 0 Then
                If Not bTodos Then
                    iR = SelecaoDataGridView.CurrentCell.RowIndex
                    SelecaoDataGridView.Rows(iR).Cells("SEL").Value = Not SelecaoDataGridView.Rows(iR).Cells("SEL").Value
                Else
                    bSel = Not SelecaoDataGridView.Rows(0).Cells("SEL").Value
                    For I As Integer = 0 To SelecaoDataGridView.Rows.Count - 1
                        SelecaoDataGridView.Rows(I).Cells("SEL").Value = bSel
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Check", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Other methods find the cells by name in other casing ("SEL", "DIAS", "LINHA", "CURVA",
    ''' "CODIGO"), which cell lookups allow; columns are looked up here as added, since Mono's column
    ''' collection matches names with their case. The order of the columns must match the argument
    ''' order of every Rows.Add in Preencher, with the checkbox last and left unset.
    ''' </summary>
    Private Sub Desenhar()
        Dim cb As New DataGridViewCheckBoxColumn
        Try
            ' Clearing rows before columns lets a repeated call rebuild the columns instead of
            ' adding them twice.
            If SelecaoDataGridView.Columns.Count > 0 Then
                SelecaoDataGridView.Rows.Clear()
                SelecaoDataGridView.Columns.Clear()
            End If
            cb.Name = "SEL"
            cb.HeaderText = ""
            cb.TrueValue = True
            cb.FalseValue = False
            cb.Width = 30
            With Me.SelecaoDataGridView
                .Columns.Add("Dias", "Número Dias")
                .Columns("Dias").Width = 120
                .Columns("Dias").ValueType = Type.GetType("Decimal")
                .Columns.Add("Linha", "Linha Produto")
                .Columns("Linha").Width = 140
                .Columns.Add("DSC_FANTASIA", "Fabricante")
                .Columns("DSC_FANTASIA").Width = 150
                .Columns.Add("Curva", "Curva")
                .Columns("Curva").Width = 100
                .Columns.Add("EstoqueDe", "Est. De")
                .Columns("EstoqueDe").Width = 100
                .Columns("EstoqueDe").ValueType = Type.GetType("Decimal")
                .Columns.Add("EstoqueAte", "Est. Ate")
                .Columns("EstoqueAte").Width = 100
                .Columns("EstoqueAte").ValueType = Type.GetType("Decimal")
                ' Hidden key columns: F6 reads CODIGO to build line deletes, and COD_FABRICANTE
                ' holds each row's manufacturer code.
                .Columns.Add("Codigo", "Codigo_Linha")
                .Columns("Codigo").Width = 100
                .Columns("Codigo").Visible = False
                .Columns.Add("COD_FABRICANTE", "COD_FABRICANTE")
                .Columns("COD_FABRICANTE").Width = 100
                .Columns("COD_FABRICANTE").Visible = False
                .Columns.Add(cb)
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Binds the shared command to the shared connection before Shown runs any query through
    ''' oComando.
    ''' </summary>
    Private Sub FormPped01_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me._sMsg = "Código já Ultilizado Por Outro Padrão de Seleção !"
            oComando.Connection = GenericCommand.GenericConnection
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPped01_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the search first, then sets default field values, loads the product lines and builds
    ''' the grid columns; the columns must exist before Preencher adds rows. With a pattern chosen,
    ''' it is loaded; otherwise the form opens for a new code.
    ''' </summary>
    Private Sub FormPped01_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            oPsq = New FormPesquisa
            oPsq.ShowDialog()
            LimpaTela(False)
            CarregarLinhas()
            Desenhar()
            If Not oPsq.drSelecao Is Nothing Then
                drSel = oPsq.drSelecao
                Preencher(True)
                ' Runs after Preencher's LimpaTela has blanked the line box, so it returns False,
                ' disables F12 and moves focus to LinhaComboBox.
                VerificaDados(False, String.Empty)
            Else
                Habilita(True)
                VerBotoes(False)
                StatusLabel.Text = "ATIVO"
                TipoTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPped01_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Opens or locks all entry fields and the grid together; FabricanteTextBox is not among them.
    ''' </summary>
    Private Sub Habilita(ByVal bHab As Boolean)
        Try
            TipoTextBox.Enabled = bHab
            DescricaoTextBox.Enabled = bHab
            DiasTextBox.Enabled = bHab
            LinhaComboBox.Enabled = bHab
            CurvaTextBox.Enabled = bHab
            EstoquedeTextBox.Enabled = bHab
            EstoqueateTextBox.Enabled = bHab
            SelecaoDataGridView.Enabled = bHab
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Habilita", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' With bInicial, this also clears code, description and grid rows. Otherwise only the line
    ''' fields go back to their defaults: 1 day, no line, curve A and stock 0 to 0.
    ''' FabricanteTextBox and _drFab are left as they are, so the last manufacturer carries into the
    ''' next line.
    ''' </summary>
    Private Sub LimpaTela(ByVal bInicial As Boolean)
        Try
            If bInicial Then
                TipoTextBox.Text = String.Empty
                DescricaoTextBox.Text = String.Empty
                If SelecaoDataGridView.RowCount > 0 Then SelecaoDataGridView.Rows.Clear()
            End If
            DiasTextBox.Text = "1"
            LinhaComboBox.Text = ""
            CurvaTextBox.Text = "A"
            EstoquedeTextBox.Text = "0"
            EstoqueateTextBox.Text = "0"
            DiasTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' With bSel True, rebuilds the screen from drSel: header fields are locked, the status label
    ''' and F10 follow FLAG_STATUS, F6 goes on, and lines are read from the database into the grid.
    ''' With bSel False, it appends one row from the entry fields without any query. Either way,
    ''' Finally closes the wait alert and resets the line fields through LimpaTela.
    ''' </summary>
    Private Sub Preencher(ByVal bSel As Boolean)
        Dim dt As New DataTable
        Dim sFab As New String(String.Empty)
        Dim sCod As New String(String.Empty)
        Try
            If bSel Then
                If Not drSel Is Nothing Then
                    oMsg = New FrmShowAlert
                    oMsg.lblMSG.Text = "Aguarde ..."
                    oMsg.lblMSG.Refresh()
                    oMsg.Show(Me)
                    oMsg.Refresh()

                    TipoTextBox.Text = drSel("COD_SELECAO").ToString
                    DescricaoTextBox.Text = drSel("DSC_SELECAO").ToString
                    TipoTextBox.Enabled = False
                    DescricaoTextBox.Enabled = False
                    ' Any status other than "A" is shown as EXCLUIDO.
                    If drSel("FLAG_STATUS") = "A" Then
                        F10Button.Enabled = False
                        StatusLabel.Text = "ATIVO"
                    Else
                        StatusLabel.Text = "EXCLUIDO"
                        F10Button.Enabled = True
                    End If
                    F6Button.Enabled = True
                    oComando.CommandText = StringConexao.StringPadraoLin
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                        .AddWithValue("@CODSELECAO", drSel("COD_SELECAO"))
                    End With
                    ' Rows are cleared before the query, so a failed or empty read leaves the grid
                    ' empty.
                    SelecaoDataGridView.Rows.Clear()
                    SelecaoDataGridView.Refresh()
                    If oAdo.GenericReadSql(dt, oComando, "Selecao", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        For I As Integer = 0 To dt.Rows.Count - 1
                            ' Manufacturer values go through ToString, so a line without a
                            ' manufacturer shows empty manufacturer cells.
                            SelecaoDataGridView.Rows.Add(Val(dt.Rows(I).Item("NRO_DIAS")), Trim(dt.Rows(I).Item("DSC_LINHA_PRODUTO").ToString), Trim(dt.Rows(I).Item("DSC_FANTASIA").ToString), Trim(dt.Rows(I).Item("CURVA_ABCQ").ToString), Val(dt.Rows(I).Item("QTA_ESTOQUE_DE")), Val(dt.Rows(I).Item("QTA_ESTOQUE_ATE")), Trim(dt.Rows(I).Item("COD_LINHA_PRODUTO")), Trim(dt.Rows(I).Item("COD_FABRICANTE").ToString))
                        Next
                    End If
                End If
            Else
                ' Without a manufacturer, the name and code cells get empty strings.
                If Not _drFab Is Nothing Then
                    sFab = CStr(_drFab("DSC_FANTASIA"))
                    sCod = CStr(_drFab("COD_FABRICANTE"))
                End If
                SelecaoDataGridView.Rows.Add(Val(DiasTextBox.Text), Trim(LinhaComboBox.Text), sFab, Trim(CurvaTextBox.Text), Val(EstoquedeTextBox.Text), Val(EstoqueateTextBox.Text), ProPublicas.GetCodTab(LinhaComboBox.Text, "LINHA", "", Nothing), sCod)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preencher", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliar.FechaShow(oMsg)
            LimpaTela(False)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up manufacturers matching sDescricao and lets the user pick one in FormbrowsePrd. It
    ''' returns True only when rows were found and the browse returned a row. drFab is overwritten
    ''' with the browse result only when the query found rows, and is left unchanged otherwise.
    ''' Errors are rethrown with the method name for the caller's handler.
    ''' </summary>
    Public Function selecionarFabricante(ByVal sDescricao As String, ByRef drFab As DataRow) As Boolean
        Dim oBrowse As New FormbrowsePrd
        Dim dtF As New DataTable
        Try
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Aguarde ..."
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()
            selecionarFabricante = False
            dtF = New DataTable
            oComando.CommandText = StringConexao.Fabricante(sDescricao, "C", "", True, False, False)
            If oAdo.GenericReadSql(dtF, oComando, "FABRICANTE", Nothing, True) Then
                If dtF.Rows.Count > 0 Then
                    ' The wait alert is closed before the browse window opens, so it is gone while
                    ' the user picks; Finally closes it again on every path.
                    Auxiliar.FechaShow(oMsg)
                    drFab = oBrowse.BrowseTable(dtF, "FABRICANTE", "F", False, False, False, True, True, False, False)
                    selecionarFabricante = Not drFab Is Nothing
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro SelecionarFabricante" & vbNewLine & ex.Message)
        Finally
            Auxiliar.FechaShow(oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Turns F4, F6, F8 and F10 on or off together; it is called with False to enter new-entry
    ''' mode.
    ''' </summary>
    Private Sub VerBotoes(ByRef bStatus As Boolean)
        Try
            F4Button.Enabled = bStatus
            F6Button.Enabled = bStatus
            F8Button.Enabled = bStatus
            F10Button.Enabled = bStatus
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Checks line, days, stock-from and stock-to in that order, stopping at the first empty one;
    ''' it tests only for empty text, not for numbers. The result also sets F12Button.Enabled, which
    ''' gates saving. With bF12 False, the failing field gets focus and sMsg gets its text; with
    ''' bF12 True the check is silent. Example: a line chosen but days blank gives False, the days
    ''' message and focus on DiasTextBox.
    ''' </summary>
    Private Function VerificaDados(ByVal bF12 As Boolean, ByRef sMsg As String) As Boolean
        Try
            sMsg = String.Empty
            VerificaDados = False
            VerificaDados = LinhaComboBox.Text <> String.Empty
            If Not VerificaDados AndAlso Not bF12 Then
                sMsg = "Por Favor Selecione Uma Linha."
                LinhaComboBox.Select()
            End If
            If VerificaDados Then
                VerificaDados = DiasTextBox.Text <> String.Empty
                If Not VerificaDados AndAlso Not bF12 Then
                    sMsg = "Por Favor Preencha Quantidade de Dia(s)."
                    DiasTextBox.Select()
                End If
            End If

            If VerificaDados Then
                VerificaDados = EstoquedeTextBox.Text <> String.Empty
                If Not VerificaDados AndAlso Not bF12 Then
                    sMsg = "Por Favor Preencha a Quantidade e Estoque."
                    EstoquedeTextBox.Select()
                End If
            End If
            If VerificaDados Then
                VerificaDados = EstoqueateTextBox.Text <> String.Empty
                If Not VerificaDados AndAlso Not bF12 Then
                    sMsg = "Por Favor Preencha a Quantidade e Estoque."
                    EstoqueateTextBox.Select()
                End If
            End If
            F12Button.Enabled = VerificaDados
        Catch ex As Exception
            Throw New Exception("Erro VerificaDados - " & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the header query finds a pattern with this store and code. It uses its own
    ''' command, leaving oComando's text and parameters untouched. It queries only while the code
    ''' box is open (new entry); a locked box returns False.
    ''' </summary>
    Private Function VerificaPadrao() As Boolean
        Dim dtV As New DataTable
        Dim cmd As New GenericCommand
        Try
            VerificaPadrao = False
            If TipoTextBox.Enabled Then
                cmd.Connection = GenericCommand.GenericConnection
                cmd.CommandText = StringConexao.StringPadraoSel(True)
                With cmd.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@CODSELECAO", Trim(TipoTextBox.Text))
                End With
                VerificaPadrao = oAdo.GenericReadSql(dtV, cmd, "Padrao", Nothing, True) AndAlso dtV.Rows.Count > 0
            End If
        Catch ex As Exception
            Throw New Exception("VerificaPadrao - " & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when a grid row already has the same line description, curve and days; stock
    ''' range and manufacturer are not compared. Example: a row 30 / LINE X / A blocks entering 30,
    ''' LINE X, A but not 30, LINE X, B. Falling out of the loop returns the function's default,
    ''' False.
    ''' </summary>
    Private Function VerificaLinha() As Boolean
        Try
            If SelecaoDataGridView.RowCount > 0 Then
                For I As Integer = 0 To SelecaoDataGridView.RowCount - 1
                    If Trim(LinhaComboBox.Text) = Trim(CStr(SelecaoDataGridView.Rows(I).Cells("LINHA").Value)) AndAlso _
                    Trim(CurvaTextBox.Text) = Trim(CStr(SelecaoDataGridView.Rows(I).Cells("CURVA").Value)) AndAlso Val(DiasTextBox.Text) = SelecaoDataGridView.Rows(I).Cells("DIAS").Value Then
                        Return True
                    End If
                Next
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaLinha", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Enter moves focus through code, description, days, line, manufacturer, curve, stock-from and
    ''' stock-to. From stock-to it moves to F12 once VerificaDados has enabled it, and each step is
    ''' skipped if the next control is disabled.
    ''' </summary>
    Private Sub Enter_Campos(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TipoTextBox.KeyDown, DescricaoTextBox.KeyDown, DiasTextBox.KeyDown, LinhaComboBox.KeyDown, CurvaTextBox.KeyDown, EstoquedeTextBox.KeyDown, EstoqueateTextBox.KeyDown, FabricanteTextBox.KeyDown
        Try
            If e.KeyValue = Windows.Forms.Keys.Enter Then
                Select Case sender.name.toupper
                    Case "CURVATEXTBOX"
                        If EstoquedeTextBox.Enabled Then EstoquedeTextBox.Select()
                    Case "DESCRICAOTEXTBOX"
                        If DiasTextBox.Enabled Then DiasTextBox.Select()
                    Case "DIASTEXTBOX"
                        If LinhaComboBox.Enabled Then LinhaComboBox.Select()
                    Case "ESTOQUEATETEXTBOX"
                        VerificaDados(False, String.Empty)
                        If F12Button.Enabled Then F12Button.Select()
                    Case "ESTOQUEDETEXTBOX"
                        If EstoqueateTextBox.Enabled Then EstoqueateTextBox.Select()
                    Case "FABRICANTETEXTBOX"
                        ' Emptying the manufacturer box drops _drFab, so the next line is saved
                        ' without a manufacturer.
                        If FabricanteTextBox.Text = String.Empty Then
                            _drFab = Nothing
                            If CurvaTextBox.Enabled Then CurvaTextBox.Select()
                        Else
                            ' When the browse returns no row, _drFab becomes Nothing and the typed
                            ' text stays; when the lookup finds no rows, _drFab keeps its previous
                            ' row.
                            If selecionarFabricante(Trim(FabricanteTextBox.Text), _drFab) Then FabricanteTextBox.Text = _drFab("DSC_FANTASIA")
                            If CurvaTextBox.Enabled Then CurvaTextBox.Select()
                        End If
                    Case "LINHACOMBOBOX"
                        If FabricanteTextBox.Enabled Then FabricanteTextBox.Select()
                    Case "TIPOTEXTBOX"
                        If TipoTextBox.Text = String.Empty Then
                            MessageBox.Show(Me, " É Necessário Informar o Código da Tabela !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TipoTextBox.Select()
                            ' An empty code keeps focus in the box; Exit Sub also skips the
                            ' SuppressKeyPress below.
                            Exit Sub
                        Else
                            If DescricaoTextBox.Enabled Then DescricaoTextBox.Select()
                        End If
                End Select
                ' Suppresses the Enter keypress after focus has been moved.
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Enter_Campos", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Form-level keys. F3, F4, F8, F9, F10 and F12 call their button handlers, whose Enabled
    ''' checks decide whether anything happens. Escape and F5 toggle the current row's check. F6
    ''' runs the delete handler when its button is on and otherwise, in selection mode, toggles all
    ''' rows. Tab is suppressed in selection mode, and F7, F11 and other keys do nothing.
    ''' </summary>
    Private Sub FormPped01_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape
                    Check(False)
                Case Keys.F3 : F3Button_Click(sender, New EventArgs)
                Case Keys.F4 : F4Button_Click(sender, New EventArgs)
                Case Keys.F5 : Check(False)
                Case Keys.F6
                    If F6Button.Enabled Then
                        F6Button_Click(sender, New EventArgs)
                    ElseIf SelecaoDataGridView.Enabled Then
                        Check(True)
                    End If
                Case Keys.F8 : F8Button_Click(sender, New EventArgs)
                Case Keys.F9 : F9Button_Click(sender, New EventArgs)
                Case Keys.F10 : F10Button_Click(sender, New EventArgs)
                Case Keys.F12 : F12Button_Click(sender, New EventArgs)
                Case Keys.Tab
                    If SelecaoDataGridView.Enabled Then
                        e.SuppressKeyPress = True
                    End If
                Case Keys.F7
                Case Keys.F11
                Case Else
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Letters reaching this form-level handler are replaced by their uppercase form.
    ''' </summary>
    Private Sub FormPped01_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            If System.Char.IsLetter(e.KeyChar) Then
                e.KeyChar = System.Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Days and stock boxes accept only digits, control keys and '-'. The '-' itself is never
    ''' inserted: it removes a minus already present, or prefixes one when the text is a positive
    ''' integer, then moves the caret to the end. Example: "15" becomes "-15", a second '-' gives
    ''' "15", and "0" or an empty box stays unchanged.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiasTextBox.KeyPress, EstoquedeTextBox.KeyPress, EstoqueateTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" Then
                e.Handled = True
            ElseIf e.KeyChar = "-" Then
                If sender.text.trim.indexof("-") >= 0 Then
                    sender.text = sender.text.replace("-", "")
                    sender.selectionstart = sender.text.trim.length
                    e.Handled = True
                Else
                    If sender.text.trim <> String.Empty Then
                        If Convert.ToInt32(sender.text.trim) > 0 Then
                            sender.text = "-" & sender.text
                            sender.selectionstart = sender.text.trim.length
                        End If
                    End If
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro TextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Rejects a negative day count once TestNumero accepts the text. Refocusing through
    ''' BeginInvoke defers the Select until the validation events have finished.
    ''' </summary>
    Private Sub DiasTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiasTextBox.Validated
        Try
            If Publicas.objAUX.TestNumero(DiasTextBox.Text) Then
                If Val(DiasTextBox.Text) < 0 Then
                    MessageBox.Show(Me, "Número de Dias Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    BeginInvoke(New MethodInvoker(AddressOf DiasTextBox.Select))
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DiasTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Recalculates F12's state. When F12 was already on the check is silent; otherwise focus moves
    ''' to the first empty field.
    ''' </summary>
    Private Sub EstoqueateTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles EstoqueateTextBox.Validated
        Try
            VerificaDados(F12Button.Enabled, String.Empty)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EstoqueateTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Only in new-entry mode (F4 off), checks the typed code against existing patterns and sends
    ''' focus back if the code is taken.
    ''' </summary>
    Private Sub TipoTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipoTextBox.Validated
        Try
            If Not F4Button.Enabled AndAlso TipoTextBox.Text <> String.Empty Then
                If VerificaPadrao() Then
                    MessageBox.Show(Me, Me._sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    BeginInvoke(New MethodInvoker(AddressOf TipoTextBox.Select))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro TipoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
