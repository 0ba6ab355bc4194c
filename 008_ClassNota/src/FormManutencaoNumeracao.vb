' Lets the user choose a numbering series, either a local terminal or an online office series, and
' a range of up to 50 invoice numbers, then shows and edits a one-letter status for each number
' and writes the statuses back to the database. The form has two modes, and
' ComboBoxNroSerie.Enabled is the flag that marks them. In selection mode, F12 checks the range,
' connects, fills the grid through DesenharTela and locks the selectors through Habilitar(False).
' In editing mode, F12 saves through Confirmar and then IniciarTela returns to selection mode. F9
' and any close request both pass through the same abandon prompt, and bClose decides whether the
' form may actually close.
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Almevik.ProPublicas
Imports Almevik.modGeral


Public Class FormManutencaoNumeracao


#Region "Declaração"
    ''' <summary>
    ''' Must be set before the form loads and needs the columns nro_serie, dsc_terminal and
    ''' cod_terminal. sTerminal is matched against cod_terminal to preselect an entry. If either is
    ''' Nothing, Load throws and the form closes itself.
    ''' </summary>
    Public dtTerminais As DataTable
    Public sTerminal As String

    ''' <summary>
    ''' oMSG is the shared progress popup, opened by IniciaShow and released by FechaShowAndNull.
    ''' oComando is created in Load and reused for both the select and the update. oAdo is only
    ''' created in DesenharTela, so Confirmar relies on editing mode having been reached through a
    ''' successful DesenharTela.
    ''' </summary>
    Dim oMSG As FrmShowAlert
    Dim oComando As GenericCommand
    Dim oAdo As GenericSql
    ''' <summary>
    ''' Set to True only when closing is intended, so FormClosing lets the close through without
    ''' asking again.
    ''' </summary>
    Dim bClose As Boolean = False
    ''' <summary>
    ''' Makes the OnShown body run a single time, even if the form is shown again.
    ''' </summary>
    Dim bShow As Boolean = False
#End Region
    Public Sub New()
        InitializeComponent()
        ' KeyPreview lets the form's KeyDown and OnKeyPress see F9, F12, Enter and the status
        ' letters before the focused control does.
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Text = ("Manutenção (Numerações)")
        MinimumSize = New Size(Width, Height)
        ShowInTaskbar = False
        ControlBox = True

        ' Only direct children of the form are visited, so text boxes or combos nested inside
        ' containers keep their designer settings.
        For Each oControl As Control In Controls
            If oControl.GetType Is GetType(TextBox) Then
                CType(oControl, TextBox).CharacterCasing = CharacterCasing.Upper
            ElseIf oControl.GetType Is GetType(ComboBox) Then
                CType(oControl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
            End If
        Next
        TEditNroNota.MaxLength = 15
        TEditNroNota.InputType = ZenreRa.TEdit._ITipo.Telefone
        ' The final number field copies the initial field's length and input type, so both bounds
        ' of the range accept the same input.
        TEditNroNotaFinal.MaxLength = TEditNroNota.MaxLength
        TEditNroNotaFinal.InputType = Me.TEditNroNota.InputType


        ' Anchoring to Top only, with neither Left nor Right, keeps these controls horizontally
        ' centred when the form is widened.
        Me.LabelNroSerie.Anchor = AnchorStyles.Top
        Me.LabelNroNota.Anchor = Me.LabelNroSerie.Anchor
        Me.LabelNroNotaFinal.Anchor = Me.LabelNroSerie.Anchor

        Me.ComboBoxNroSerie.Anchor = Me.LabelNroSerie.Anchor
        Me.TEditNroNota.Anchor = Me.LabelNroSerie.Anchor
        Me.TEditNroNotaFinal.Anchor = Me.LabelNroSerie.Anchor

        ' The grid stretches vertically with the form but keeps its width and centred position.
        Me.DataGridViewNFe.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom

        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' Anchored to Bottom only, the buttons follow the bottom edge and stay centred
        ' horizontally.
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
    End Sub

#Region "Form Override"
    ''' <summary>
    ''' A WM_SYSCOMMAND carrying SC_MINIMIZE is answered with MostrarDesktop and returned early, so
    ''' the base handler never minimizes the form itself.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case &H112     'WM_SYSCOMMAND
                If m.WParam.ToInt32 = &HF020 Then
                    Publicas.objAUX.MostrarDesktop()
                    Return
                End If
        End Select
        MyBase.WndProc(m)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If Not bShow Then
            bShow = True


            ' Sends WM_UPDATEUISTATE with UIS_CLEAR and UISF_HIDEFOCUS, which makes the focus cue
            ' on the series combo visible without keyboard navigation. The base OnShown is also
            ' reached only on this first pass.
            clsWin32.SendMessage(Me.ComboBoxNroSerie.Handle, &H128, clsWin32.MakeParam(2, 1), 0)

            MyBase.OnShown(e)
        End If
    End Sub
    ''' <summary>
    ''' CS_NOCLOSE disables the window's close command, so leaving the form goes through F9 or
    ''' through FormClosing.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            Const CS_NOCLOSE As Integer = &H200
            cp.ClassStyle = cp.ClassStyle Or CS_NOCLOSE
            Return cp
        End Get
    End Property

#End Region


#Region "Botões"
    ''' <summary>
    ''' F9 abandons the current work. In editing mode it asks whether to drop the loaded range and
    ''' resets the screen. In selection mode it asks whether to close the form. The Enabled check
    ''' stops a second run while the buttons are disabled during processing.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If Not F9Button.Enabled Then
                Exit Sub
            End If
            ' The focused control is kept so focus can be restored after the dialog when the user
            ' answers No.
            Dim Control As Control = ActiveControl
            If Me.DataGridViewNFe.IsCurrentCellInEditMode Then
                ' Selecting the button forces the grid to leave edit mode before the prompt
                ' appears.
                F9Button.Select()
            End If

            F9Button.Enabled = False
            F12Button.Enabled = False

            If Not Me.ComboBoxNroSerie.Enabled Then
                If MessageBox.Show(Me, "Abandonar Manutenção Selecionada ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    IniciarTela()
                Else
                    Me.DataGridViewNFe.Focus()
                    ' Returns the cursor to the status column, column 1, of the current row. Row 0
                    ' is used when there is no valid row index.
                    If Me.DataGridViewNFe.CurrentCell.RowIndex > -1 Then
                        Me.DataGridViewNFe.CurrentCell = Me.DataGridViewNFe.Rows(Me.DataGridViewNFe.CurrentCell.RowIndex).Cells(1)
                    Else
                        Me.DataGridViewNFe.CurrentCell = Me.DataGridViewNFe.Rows(0).Cells(1)
                    End If
                    Me.DataGridViewNFe.BeginEdit(False)
                End If
                F9Button.Enabled = True
                F12Button.Enabled = True
            Else
                If MessageBox.Show(Me, "Abandonar Manutenção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' bClose is set before Close so that FormClosing does not call this handler
                    ' again.
                    bClose = True
                    Close()
                End If

                If Not bClose Then
                    F9Button.Enabled = True
                    F12Button.Enabled = True
                    ActiveControl = Control
                    Control.Focus()
                    Control.Select()
                End If
            End If
        Catch ex As Exception
            ' The buttons are re-enabled on any error, so the form never stays locked.
            MessageBox.Show(Me, "F9Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' F12 works in two steps. In selection mode it validates the range, connects to the local or
    ''' online base and loads the grid. In editing mode it asks for confirmation, saves and resets
    ''' the screen.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If Not F12Button.Enabled Then
                Exit Sub
            End If
            Dim Control As Control = ActiveControl
            If Me.DataGridViewNFe.IsCurrentCellInEditMode Then
                F12Button.Select()
            End If

            F9Button.Enabled = False
            F12Button.Enabled = False

            If ComboBoxNroSerie.Enabled Then
                Dim oServer As New Util.Server
                Dim tpConn As Auxiliar.TipoConexao

                tpConn = TipoConexao.Local

                'VERIFICA NUMS DE NOTAS
                Dim xNumNota As Integer =
                Integer.Parse(TEditNroNotaFinal.Text.Trim) - Integer.Parse(TEditNroNota.Text.Trim)
                ' Example: initial 100 and final 149 gives 49, which is accepted and produces 50
                ' rows. A final of 150 gives 50 and is rejected, as is any final below the initial
                ' or a final of zero or less. Text that is not a number makes Integer.Parse throw,
                ' and the error is shown by the catch below.
                If xNumNota < 0 OrElse xNumNota >= 50 OrElse
                    Integer.Parse(TEditNroNotaFinal.Text.Trim) <= 0 Then
                    TEditNroNota.Focus()
                    TEditNroNota.Select()
                    Throw New Exception("Intervalo Inválido !" & vbNewLine & "Máximo 50")
                End If

                ' The text after the tab in a combo entry is "(O)" only for the online series
                ' added in Load. Every other entry uses the local connection.
                If Auxiliares.Publicas.objSTR.RetString(Me.ComboBoxNroSerie.Text, vbTab, 2).Trim = "(O)" Then
                    tpConn = TipoConexao.OnLine
                End If

                IniciaShow(oMSG, "Conectando a Base de Dados" & vbNewLine &
                                   "(" & If(tpConn = TipoConexao.Local, "Local", "OnLine") & ")",
                   Me, 0, True)

                ' Prepares oComando.Connection for the chosen connection type. A False result
                ' aborts before any query runs.
                If Not Almevik.ProPublicas.VerDadosInicial(Nothing, oServer,
                                                              oComando.Connection,
                                                              False, False,
                                                              sCodLoja,
                                                              False, False, False,
                                                              tpConn, False) Then
                    Throw New Exception("Erro ao Conectar na Base de Dados !" & vbNewLine &
                                        "(" & If(tpConn = TipoConexao.Local, "Local", "OnLine") & ")")
                End If

                ' The popup is closed here because DesenharTela opens its own.
                FechaShowAndNull(oMSG)


                ' Editing mode is entered only when the grid loaded. On failure, DesenharTela has
                ' already shown the error and cleared the grid, so the form stays in selection
                ' mode.
                If DesenharTela() Then
                    Habilitar(False)
                    Me.DataGridViewNFe.Focus()
                    Me.DataGridViewNFe.CurrentCell = Me.DataGridViewNFe.Rows(0).Cells(1)
                End If

            Else
                ' Defaults to Yes, so an empty grid skips the question. Confirmar then builds no
                ' SQL and the screen is simply reset.
                Dim oResultMsg As DialogResult = Windows.Forms.DialogResult.Yes

                If DataGridViewNFe.Rows.Count > 0 Then
                    oResultMsg = MessageBox.Show(Me, "Confirma Manutenção das Numerações da NFe ?", "Atenção",
                                                  MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                                  MessageBoxDefaultButton.Button2)

                End If
                If oResultMsg = Windows.Forms.DialogResult.Yes Then
                    ' Confirmar throws on failure, which skips IniciarTela and leaves the grid in
                    ' place so the user can try again after the error message.
                    Confirmar()
                    IniciarTela()
                Else
                    Me.DataGridViewNFe.Focus()
                    If Me.DataGridViewNFe.CurrentCell.RowIndex > -1 Then
                        Me.DataGridViewNFe.CurrentCell = Me.DataGridViewNFe.Rows(Me.DataGridViewNFe.CurrentCell.RowIndex).Cells(1)
                    Else
                        Me.DataGridViewNFe.CurrentCell = Me.DataGridViewNFe.Rows(0).Cells(1)
                    End If
                    Me.DataGridViewNFe.BeginEdit(False)
                End If
            End If

            F9Button.Enabled = True
            F12Button.Enabled = True

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True
        Finally
            ' Guarantees the popup closes even when an exception interrupts the connection or the
            ' load.
            FechaShowAndNull(oMSG)
        End Try
    End Sub

#End Region
#Region "DataGrid"

    Private Sub DataGridViewUF_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewNFe.CellEnter
    End Sub

    Private Sub DataGridViewUF_Scroll(sender As Object, e As ScrollEventArgs) Handles DataGridViewNFe.Scroll
    End Sub
#End Region

#Region "Form Load and Close"

    ''' <summary>
    ''' Any close that was not flagged goes through the F9 prompt. In editing mode F9 only resets
    ''' the screen and leaves bClose False, so the close is cancelled. The user must then close
    ''' again from selection mode.
    ''' </summary>
    Private Sub FormManutencaoNumeracao_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not bClose Then
            F9Button_Click(sender, Nothing)
            If Not bClose Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the series combo. Each entry has the form "series padded to 3 - description padded to
    ''' 100, a tab, then (L) or (O)". Confirmar and DesenharTela later split this text on "-" to get
    ''' the series and on the tab to get the connection marker.
    ''' </summary>
    Private Sub FormManutencaoNumeracao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            oComando = New GenericCommand
            IniciaShow(oMSG, "Aguarde, Verificando Configurações !",
                       Me, 0, True)

            Habilitar(True)

            Me.ComboBoxNroSerie.Items.Clear()

            ' Widens the drop-down so more of the padded description fits.
            Me.ComboBoxNroSerie.DropDownWidth += 100

            'COMBO BOX NUMERO SERIE TERMINAL
            For Each oitem As DataRow In dtTerminais.Rows
                Me.ComboBoxNroSerie.Items.Add(oitem("nro_serie").ToString.PadLeft(3) & " - " & oitem("dsc_terminal").ToString.PadRight(100) & vbTab & "(L)")
                ' Preselects the caller's terminal. If several rows match, the last one wins.
                If oitem("cod_terminal").ToString.Trim = sTerminal.Trim Then
                    Me.ComboBoxNroSerie.SelectedIndex = Me.ComboBoxNroSerie.Items.Count - 1
                End If
            Next
            'COMBO BOX NUMERO SERIE ONLINE
            If Not VerBancos() Then
                Dim sSerie As String = ""
                ' Reads the SERIE setting for the store from the online configuration. A blank or
                ' missing value means no online entry is added.
                Configuracao(Me, "Convenio", "SERIE", sSerie, ConfiguracaoEnum.Loja, String.Empty, sCodLoja, TipoConexao.OnLine, "R")
                sSerie = If(sSerie, "").Trim
                If sSerie <> "" Then
                    Me.ComboBoxNroSerie.Items.Add(sSerie.PadLeft(3) & " - " & "Escritório/NFe Avulsas".PadRight(100) & vbTab & "(O)")
                End If
            End If

        Catch ex As Exception
            ' Any failure while loading closes the form with bClose set, so no abandon prompt
            ' appears.
            MessageBox.Show(Me, "FormManutencaoNumeracao: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bClose = True
            Close()
        Finally
            FechaShowAndNull(oMSG)
        End Try
    End Sub
#End Region

#Region "Controles"
    ''' <summary>
    ''' While the grid's text editor has focus, only Enter, Tab and Down reach the base command
    ''' processing. Every other key returns False, so the editor handles it as ordinary input.
    ''' Outside the grid editor, keys follow the normal path.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message,
            ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If ActiveControl.GetType Is GetType(DataGridViewTextBoxEditingControl) Then
            If Me.DataGridViewNFe.IsCurrentCellInEditMode Then
                If keyData = Keys.Enter OrElse keyData = Keys.Tab OrElse
                        keyData = Keys.Down Then
                    Dim iRowIndex As Short = CShort(Me.DataGridViewNFe.CurrentCell.RowIndex)
                    Dim iColumnIndex As Short = CShort(Me.DataGridViewNFe.CurrentCell.ColumnIndex)

                    Try

                        ' On the last row's status cell, focus moves to F12 so that leaving the
                        ' final status takes the user to the save button. The key is still passed
                        ' to base processing afterwards.
                        If iRowIndex = Me.DataGridViewNFe.Rows.Count - 1 AndAlso iColumnIndex = 1 AndAlso
                           iRowIndex > -1 Then
                            F12Button.Focus()
                        End If
                    Catch ex As Exception
                    End Try
                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
            End If
            Return False
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function
#End Region

#Region "Funçoes Sub"
    ''' <summary>
    ''' Builds a single SQL batch by appending the AtualizaDadosNFe template once per grid row with
    ''' its values filled in. The model is fixed at "55" and the user is taken from sUser. It then
    ''' connects and runs the whole batch in one call. Errors are rethrown with a prefix so F12
    ''' shows them.
    ''' </summary>
    Private Sub Confirmar()
        Dim oServer As New Util.Server
        Dim tpConn As Auxiliar.TipoConexao

        tpConn = TipoConexao.Local

        Try
            IniciaShow(oMSG, "Verificando Informações das NFes !",
                   Me, 0, True)

            Dim sSQL As String = ""
            Dim xNroSerie As String = ""

            If Auxiliares.Publicas.objSTR.RetString(Me.ComboBoxNroSerie.Text, vbTab, 2).Trim = "(O)" Then
                tpConn = TipoConexao.OnLine
            End If
            ' The series is the text before the first "-". Parsing it as an integer removes the
            ' padding, so "  1 - Caixa" becomes "1".
            xNroSerie = Auxiliares.Publicas.objSTR.RetString(Me.ComboBoxNroSerie.Text, "-", 1).Trim
            Dim iAux As Integer = Integer.Parse(xNroSerie)
            xNroSerie = iAux.ToString

            For Each oRow As DataGridViewRow In Me.DataGridViewNFe.Rows
                sSQL &= ClassComando.AtualizaDadosNFe()
                ' Each substitution runs on the whole accumulated text, so only the template just
                ' appended still holds unfilled placeholders.
                sSQL = sSQL.Parametro("nronfe", oRow.Cells("nro_nfe").Value.ToString, False, False)
                sSQL = sSQL.Parametro("codloja", sCodLoja, False, False)
                ' An empty status cell is sent as an empty string.
                sSQL = sSQL.Parametro("stsnfe", If(oRow.Cells(1).Value, ""), False, False)
                sSQL = sSQL.Parametro("nroserie", xNroSerie, False, False)
                sSQL = sSQL.Parametro("nromodelo", "55".ToString, False, False)
                sSQL = sSQL.Parametro("codusuariosistema", Almevik.ProPublicas.sUser, False, False)
            Next
            If sSQL <> String.Empty Then

                IniciaShow(oMSG, "Conectando a Base de Dados" & vbNewLine &
                                 "(" & If(tpConn = TipoConexao.Local, "Local", "OnLine") & ")",
                           Me, 0, True)

                If Not Almevik.ProPublicas.VerDadosInicial(Nothing, oServer,
                                                              oComando.Connection,
                                                              False, False,
                                                              sCodLoja,
                                                              False, False, False,
                                                              tpConn, False) Then
                    Throw New Exception("Erro ao Conectar na Base de Dados !" & vbNewLine &
                                        "(" & If(tpConn = TipoConexao.Local, "Local", "OnLine") & ")")
                End If

                IniciaShow(oMSG, "Atualizando Informações das NFes !" & vbNewLine &
                                    "(" & If(tpConn = TipoConexao.Local, "Local", "OnLine") & ")",
                   Me, 0, True)

                ' The values are already written into the SQL text, so no command parameters are
                ' used.
                oComando.Parameters.Clear()
                oComando.CommandText = sSQL

                If Not oAdo.THGenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    Throw New Exception("Erro ao Atualizar Dados das NFes !")
                End If
            End If
            Exit Sub
        Catch ex As Exception
            Throw New Exception("Confirmar: " & vbNewLine & ex.Message)
        Finally
            FechaShowAndNull(oMSG)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the chosen series and range. It creates one row per number from
    ''' initial to final and fills it from the query result. Numbers the query does not return are
    ''' shown in bold red with an empty status. It returns True on success. On any error it returns
    ''' False, clears the grid and shows a message.
    ''' </summary>
    Private Function DesenharTela() As Boolean
        Dim oDtTable As New DataTable
        DesenharTela = False
        Try
            Dim sNroSerie As String = ""

            IniciaShow(oMSG, "Aguarde, Verificando Notas !",
                   Me, 0, True)

            sNroSerie = Auxiliares.Publicas.objSTR.RetString(Me.ComboBoxNroSerie.Text, "-", 1).Trim

            Dim iAux As Integer = Integer.Parse(sNroSerie)
            sNroSerie = iAux.ToString

            ' The query is limited to the current store, the parsed series and the typed range.
            oComando.CommandText = ClassComando.SelectNumeracaoNFe(sCodLoja, sNroSerie,
                                                        Me.TEditNroNota.Text.Trim,
                                                        Me.TEditNroNotaFinal.Text.Trim)

            If oAdo Is Nothing Then
                oAdo = New Conexao.ADOSeven.GenericSql
            End If

            Me.DataGridViewNFe.Columns.Clear()
            Me.DataGridViewNFe.Rows.Clear()

            Me.DataGridViewNFe.EnableHeadersVisualStyles = False
            Me.DataGridViewNFe.RowHeadersVisible = False
            Me.DataGridViewNFe.AllowUserToAddRows = False
            Me.DataGridViewNFe.AllowUserToDeleteRows = False
            Me.DataGridViewNFe.AllowUserToResizeColumns = False

            Me.DataGridViewNFe.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            ' EditOnEnter starts editing as soon as a status cell gets focus. Scroll bars are off,
            ' and rows are auto-sized.
            Me.DataGridViewNFe.EditMode = DataGridViewEditMode.EditOnEnter
            Me.DataGridViewNFe.ScrollBars = ScrollBars.None

            Dim oColumnTextBoxStsNFe As New DataGridViewTextBoxColumn
            oColumnTextBoxStsNFe.ReadOnly = False
            oColumnTextBoxStsNFe.HeaderText = "Status"
            oColumnTextBoxStsNFe.Width = 50
            ' The status is a single letter, filtered further by the key handlers.
            oColumnTextBoxStsNFe.MaxInputLength = 1
            oColumnTextBoxStsNFe.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            Me.DataGridViewNFe.Columns.Add("nro_nfe", "Número")
            Me.DataGridViewNFe.Columns.Add(oColumnTextBoxStsNFe)

            Me.DataGridViewNFe.Columns("nro_nfe").Width = 170

            Me.DataGridViewNFe.Columns("nro_nfe").ReadOnly = True
            Me.DataGridViewNFe.Columns("nro_nfe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Me.DataGridViewNFe.Columns("nro_nfe").SortMode = DataGridViewColumnSortMode.NotSortable
            Me.DataGridViewNFe.Columns("nro_nfe").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Me.DataGridViewNFe.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            DataGridViewNFe.Columns(1).ToolTipText = "(C) Cancelada" & vbNewLine & "(Q) Emitida" & vbNewLine & "(X) Inutilizada" & vbNewLine

            ' A failed read and an empty result are handled the same way: every number in the
            ' range is marked as missing.
            If oAdo.THGenericReadSql(oDtTable, oComando, "TB_NFE", Nothing, True) AndAlso oDtTable.Rows.Count > 0 Then

                'Preenche as Linhas em Branco
                For i = Integer.Parse(TEditNroNota.Text.Trim) To Integer.Parse(TEditNroNotaFinal.Text.Trim)
                    Me.DataGridViewNFe.Rows.Add()
                Next

                ' ix is the grid row and i is the invoice number, so row ix always holds number
                ' initial + ix.
                Dim ix As Integer = 0
                For i = Integer.Parse(TEditNroNota.Text.Trim) To Integer.Parse(TEditNroNotaFinal.Text.Trim)
                    ' Example: for the range 10 to 12 where only 11 exists, rows 0 and 2 show 10
                    ' and 12 in red with no status, and row 1 shows the stored number and sts_nfe.
                    Dim FiltroNotaFiscalPesquisa As DataRow() =
                                                oDtTable.Select("nro_nfe = " & Auxiliares.Publicas.objSTR.QuotedStr(CStr(i), True))
                    If FiltroNotaFiscalPesquisa Is Nothing OrElse
                        Not FiltroNotaFiscalPesquisa.Count > 0 Then
                        Me.DataGridViewNFe.Rows(ix).DefaultCellStyle.Font = New Font(Me.DataGridViewNFe.Font, FontStyle.Bold)
                        Me.DataGridViewNFe.Rows(ix).DefaultCellStyle.ForeColor = Color.Red
                        Me.DataGridViewNFe.Rows(ix).Cells("nro_nfe").Value = i.ToString
                        Me.DataGridViewNFe.Rows(ix).Cells(1).Value = ""
                    Else
                        Me.DataGridViewNFe.Rows(ix).Cells("nro_nfe").Value = FiltroNotaFiscalPesquisa(0)("nro_nfe").ToString
                        Me.DataGridViewNFe.Rows(ix).Cells(1).Value = FiltroNotaFiscalPesquisa(0)("sts_nfe").ToString
                    End If
                    ix += 1
                Next
            Else
                'Preenche as Linhas em Branco
                For i = Integer.Parse(TEditNroNota.Text.Trim) To Integer.Parse(TEditNroNotaFinal.Text.Trim)
                    Me.DataGridViewNFe.Rows.Add()
                Next

                Dim ix As Integer = 0
                For i = Integer.Parse(TEditNroNota.Text.Trim) To Integer.Parse(TEditNroNotaFinal.Text.Trim)
                    Me.DataGridViewNFe.Rows(ix).DefaultCellStyle.Font = New Font(Me.DataGridViewNFe.Font, FontStyle.Bold)
                    Me.DataGridViewNFe.Rows(ix).DefaultCellStyle.ForeColor = Color.Red
                    Me.DataGridViewNFe.Rows(ix).Cells("nro_nfe").Value = i.ToString
                    Me.DataGridViewNFe.Rows(ix).Cells(1).Value = ""
                    ix += 1
                Next
            End If
            DesenharTela = True
            Exit Function
        Catch ex As Exception
            DesenharTela = False
            Me.DataGridViewNFe.Columns.Clear()
            Me.DataGridViewNFe.Rows.Clear()
            MessageBox.Show(Me, "DesenharTela: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShowAndNull(oMSG)
        End Try
    End Function

    ''' <summary>
    ''' The selectors and the grid are never enabled together. ComboBoxNroSerie.Enabled is the mode
    ''' flag that F9, F12 and Confirmar read.
    ''' </summary>
    Private Sub Habilitar(bHabilitar As Boolean)
        ComboBoxNroSerie.Enabled = bHabilitar
        TEditNroNota.Enabled = ComboBoxNroSerie.Enabled
        TEditNroNotaFinal.Enabled = ComboBoxNroSerie.Enabled
        Me.DataGridViewNFe.Enabled = Not ComboBoxNroSerie.Enabled
    End Sub

    ''' <summary>
    ''' Returns to selection mode with both bounds set to "0". Pressing F12 straight away therefore
    ''' fails the range check, because the final value is not above zero.
    ''' </summary>
    Private Sub IniciarTela()
        Try
            Me.DataGridViewNFe.Rows.Clear()
            Me.DataGridViewNFe.Columns.Clear()
            Me.TEditNroNota.Text = "0"
            Me.TEditNroNotaFinal.Text = "0"
            Habilitar(True)
            Me.ComboBoxNroSerie.Focus()
            Me.ComboBoxNroSerie.Select()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "TextBox"
    Private Sub oColumnTextBoxStsNFe_KeyPress(sender As Object, e As KeyPressEventArgs)
        If (e.KeyChar = ChrW(Keys.Enter)) Then Return
        If (e.KeyChar = "."c) Or (e.KeyChar = ChrW(Keys.Back)) Then Return
        If Not Char.IsLetter(e.KeyChar) Then
            e.Handled = True

        Else
            If ((e.KeyChar = "."c) Or (e.KeyChar = ChrW(Keys.Back))) Then Exit Sub
            If Not Auxiliares.Publicas.objSTR.InList(e.KeyChar, "C;Q;X;c;q;x;", ";") Then
                e.Handled = True
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Handles keys pressed without modifiers. Enter on the final number field starts the F12 load,
    ''' and Enter elsewhere moves to the next control. Escape and F2 are swallowed. F9 and F12 call
    ''' the button handlers, which do nothing while their buttons are disabled.
    ''' </summary>
    Private Sub FormManutencaoNumeracao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.Modifiers = Nothing Then
            'Formulario
            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True
                    Dim Controle As Control = ActiveControl

                    e.SuppressKeyPress = True
                    If Controle Is Me.TEditNroNotaFinal Then
                        Me.F12Button.Select()
                        F12Button_Click(sender, Nothing)
                    Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
                Case Keys.Escape
                    e.Handled = True
                Case Keys.F2
                    e.Handled = True

                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)

                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Enter and Escape characters are marked handled unless a button, RichTextBox or DataGridView
    ''' has focus. When the grid's current cell is in the status column, only C, I, Q and X are let
    ''' through, in either case, and they are converted to upper case; "." and Backspace always
    ''' pass. The check looks at the grid's current cell, not at the control that has focus.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If e.KeyChar = Convert.ToChar(Keys.Return) OrElse e.KeyChar = Convert.ToChar(Keys.Escape) Then
            'DATA GRID E ENTER?
            If Not Me.ActiveControl.GetType Is GetType(Button) AndAlso
               Not Me.ActiveControl.GetType Is GetType(RichTextBox) AndAlso
               Not Me.ActiveControl.GetType Is GetType(DataGridView) Then

                e.Handled = True
            End If
        Else
            If Me.DataGridViewNFe IsNot Nothing AndAlso
               Me.DataGridViewNFe.CurrentCell IsNot Nothing AndAlso
               Me.DataGridViewNFe.CurrentCell.RowIndex > -1 AndAlso
               Me.DataGridViewNFe.CurrentCell.ColumnIndex = 1 AndAlso
               (Not (e.KeyChar = "."c) And Not (e.KeyChar = ChrW(Keys.Back))) Then
                If Not Char.IsLetter(e.KeyChar) Then
                    e.Handled = True
                Else
                    If Not Auxiliares.Publicas.objSTR.InList(e.KeyChar,
                                                             "C;I;Q;X;c;i;q;x;", ";") Then
                        e.Handled = True
                    Else
                        e.KeyChar = e.KeyChar.ToString.ToUpper()(0)
                    End If
                End If
            End If

        End If
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' An Enter pressed while a cell is being edited is suppressed, so it does not reach the grid's
    ''' own KeyPress handling.
    ''' </summary>
    Private Sub DataGridViewUF_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewNFe.KeyDown
        If e.Modifiers = Nothing Then
            If e.KeyCode = Keys.Enter Then
                If Me.DataGridViewNFe.IsCurrentCellInEditMode Then
                    e.Handled = False
                    e.SuppressKeyPress = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same status-letter filter to characters that reach the grid itself while no cell
    ''' editor is active.
    ''' </summary>
    Private Sub DataGridViewNFe_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DataGridViewNFe.KeyPress
        If Me.DataGridViewNFe.CurrentCell.RowIndex > -1 AndAlso
           Me.DataGridViewNFe.CurrentCell.ColumnIndex = 1 AndAlso
           (Not (e.KeyChar = "."c) And Not (e.KeyChar = ChrW(Keys.Back))) Then
            If Not Char.IsLetter(e.KeyChar) Then
                e.Handled = True
            Else
                If Not (e.KeyChar = "."c) And Not (e.KeyChar = ChrW(Keys.Back)) Then
                    If Not Auxiliares.Publicas.objSTR.InList(e.KeyChar,
                                                             "C;I;Q;X;c;i;q;x;", ";") Then
                        e.Handled = True
                    Else
                        e.KeyChar = e.KeyChar.ToString.ToUpper()(0)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives every status cell the tooltip that lists the status codes.
    ''' </summary>
    Private Sub DataGridViewNFe_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridViewNFe.CellFormatting
        If e.ColumnIndex = Me.DataGridViewNFe.Columns(1).Index Then
            Me.DataGridViewNFe.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = "(C) Cancelada" & vbNewLine & "(Q) Emitida" & vbNewLine & "(X) Inutilizada" & vbNewLine
        End If
    End Sub

End Class
