' Edits per-state (UF) reduction percentages for one product across one or more stores, and saves
' them to tb_reducao. Load checks that the caller set sCodProduto and asCodLoja and opens the
' connection. DesenharTela then reads the existing reductions (for the first store only) and the
' UF list, and fills a three-column grid with the company's own UF first. The percentage column is
' edited through a floating TEdit laid over the cell. The CellBeginEdit, CellEndEdit, CellEnter
' and Scroll handlers keep that overlay positioned, shown or hidden, and write its text back to
' the cell. F12 runs Confirmar, which sends one delete-plus-insert batch per store; F9 and every
' close attempt ask for confirmation, and bClose decides whether FormClosing lets the form go.
Imports Conexao.ADOSeven
Imports TorneRia
Imports Conexao
Imports Auxiliares
Imports Almevik

Public Class FormRed002
   ''' <summary>
   ''' Must be set by the caller before Load. Load trims it, and an empty or Nothing value aborts
   ''' the form.
   ''' </summary>
   Public sCodProduto As String
   ''' <summary>
   ''' Store codes. Confirmar builds a separate batch for each one, but GetDadosReducao reads
   ''' existing data for element 0 only.
   ''' </summary>
   Public asCodLoja As ArrayList
   Dim oComando As GenericCommand
   Dim oAdo As GenericSql
   ''' <summary>
   ''' Overlay editor for the per_reducao column. It is created and parented to the grid in
   ''' DesenharTela, so the grid handlers that use it depend on DesenharTela having run.
   ''' </summary>
   Dim oColumnEditPerR As ZenreRa.TEdit
   ''' <summary>
   ''' Existing reductions of the first store. It is Nothing when the read fails or returns no rows,
   ''' and GetPerReducao and InUF treat that as "no UF has a value".
   ''' </summary>
   Dim dtDadosRed As DataTable
   'Variaveis de Controle
   Dim bClose As Boolean = False

   Public Sub New()
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

      Me.KeyPreview = True
      Me.MinimizeBox = True
      Me.ShowIcon = False
      Me.StartPosition = FormStartPosition.CenterScreen
      Me.Text = "Reduções"
      ' The designer size becomes the minimum, so the form can only grow; the anchors below decide
      ' how the grid and border labels follow.
      Me.MinimumSize = New Size(Me.Width, Me.Height)
      Me.ShowInTaskbar = False
      Me.ControlBox = True

      ' Only direct children of the form are visited, and the match is on the exact type, so
      ' nested controls and subclasses of TextBox or ComboBox keep their settings.
      For Each ctl As Control In Me.Controls
         If ctl.GetType() Is GetType(TextBox) Then
            DirectCast(ctl, TextBox).CharacterCasing = CharacterCasing.Upper
         ElseIf ctl.GetType() Is GetType(ComboBox) Then
            DirectCast(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
         End If
      Next

      ' Without Left or Right, the grid stretches vertically but is not widened when the form
      ' grows sideways.
      Me.DataGridViewUF.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom

      Me.lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
      Me.lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
      Me.lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
      Me.lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
      Me.lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

      ' Anchored only to the bottom, the buttons follow the bottom edge and keep their relative
      ' horizontal position.
      Me.F9Button.Anchor = AnchorStyles.Bottom
      Me.F12Button.Anchor = AnchorStyles.Bottom

   End Sub

   ''' <summary>
   ''' A minimize request from the title bar or system menu (SC_MINIMIZE) calls MostrarDesktop and
   ''' returns without calling the base, so this form itself is never minimized.
   ''' </summary>
   Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      Select Case m.Msg
         Case &H112  '' WM_SYSCOMMAND
            If m.WParam.ToInt32 = &HF020 Then '' Minimizar
               Auxiliares.Publicas.objAUX.MostrarDesktop()
               Exit Sub
            End If
      End Select
      MyBase.WndProc(m)
   End Sub

   ''' <summary>
   ''' Adding CS_NOCLOSE to the window class disables the Close entry of the system menu and the
   ''' title-bar close box, so closing normally goes through F9 or F12.
   ''' </summary>
   Protected Overrides ReadOnly Property CreateParams As CreateParams
      Get
         Dim param As CreateParams = MyBase.CreateParams
         Const CS_NOCLOSE As Integer = &H200
         param.ClassStyle = (param.ClassStyle Or CS_NOCLOSE)
         Return param
      End Get
   End Property

   ''' <summary>
   ''' Called by the button, by the F9 key and by FormClosing (with e as Nothing). The Enabled test
   ''' stops a second entry while the question box is open, because both buttons are disabled right
   ''' below.
   ''' </summary>
   Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
      Try
         If Not Me.F9Button.Enabled Then
            Exit Sub
         End If

         ' Remembers the focused control so focus can be put back if the user answers No.
         Dim cClick As Control = Me.ActiveControl

         Me.F9Button.Enabled = False
         Me.F12Button.Enabled = False

         ' Moving focus off the overlay ends the cell edit, and CellEndEdit copies the overlay
         ' text into the cell before the question is asked.
         If Me.DataGridViewUF.IsCurrentCellInEditMode AndAlso Me.oColumnEditPerR.Focused Then
            Me.F9Button.Select()
         End If

         If MessageBox.Show(Me, "Abandonar Cadastro de Reduções ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' Set before Close so that FormClosing sees True and does not ask the same question
            ' again.
            bClose = True
            Me.Close()
         End If

         ' Only reached with bClose still False when the user declined; the buttons and the
         ' previous focus are restored.
         If Not bClose Then
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
            Me.ActiveControl = cClick
            cClick.Focus()
            cClick.Select()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
         Me.F9Button.Enabled = True
         Me.F12Button.Enabled = True
      End Try
   End Sub

   ''' <summary>
   ''' Saves the grid. It uses the same Enabled guard against re-entry as F9Button_Click.
   ''' </summary>
   Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
      Try
         If Not Me.F12Button.Enabled Then
            Exit Sub
         End If

         Me.F9Button.Enabled = False
         Me.F12Button.Enabled = False
         ' Starts as Yes, so an empty grid skips the question and goes straight to Confirmar,
         ' which then builds no SQL.
         Dim dsRet As DialogResult = Windows.Forms.DialogResult.Yes

         ' Forces the overlay edit to end so the cell holds the typed value before Confirmar reads
         ' it.
         If Me.DataGridViewUF.IsCurrentCellInEditMode AndAlso Me.oColumnEditPerR.Focused Then
            Me.F12Button.Select()
         End If

         If Me.DataGridViewUF.Rows.Count > 0 Then
            dsRet = MessageBox.Show(Me, "Confirma Reduções Cadastradas ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
         End If

         If dsRet = Windows.Forms.DialogResult.Yes Then
            ' Confirmar reports a failed store in its own message box without throwing, so the
            ' form still closes with OK. Only an exception escaping Confirmar reaches the Catch,
            ' which keeps the form open.
            Me.Confirmar()
            bClose = True
            ' Setting DialogResult closes a modal form; bClose is already True, so FormClosing
            ' lets it through.
            Me.DialogResult = Windows.Forms.DialogResult.OK
         End If

         If Not bClose Then
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
         End If


      Catch ex As Exception
         MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
         Me.F9Button.Enabled = True
         Me.F12Button.Enabled = True
      End Try
   End Sub

   ''' <summary>
   ''' Column 2 (per_reducao) is the only editable column. The overlay is sized and placed on the
   ''' cell's display rectangle, and the rectangle is grid-relative, which matches because the
   ''' overlay is a child of the grid.
   ''' </summary>
   Private Sub DataGridViewUF_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridViewUF.CellBeginEdit
      If e.RowIndex > -1 AndAlso e.ColumnIndex = 2 Then

         Dim rRect As Rectangle = DataGridViewUF.GetCellDisplayRectangle(2, e.RowIndex, True)

         oColumnEditPerR.Location = rRect.Location

         oColumnEditPerR.Size = rRect.Size

         If DataGridViewUF(2, e.RowIndex).Value IsNot Nothing Then
            oColumnEditPerR.Text = DataGridViewUF(2, e.RowIndex).Value.ToString()
         End If

         ' The styling, showing and focusing are deferred until the grid has finished its own
         ' begin-edit processing. Copying the row's font and color makes the overlay match row 0,
         ' which DesenharTela draws in bold blue.
         Me.BeginInvoke(Sub()
                           oColumnEditPerR.Font = DataGridViewUF.Rows(e.RowIndex).DefaultCellStyle.Font
                           oColumnEditPerR.ForeColor = DataGridViewUF.Rows(e.RowIndex).DefaultCellStyle.ForeColor
                           oColumnEditPerR.Visible = True
                           oColumnEditPerR.Focus()
                           oColumnEditPerR.Select()
                        End Sub)

      End If
   End Sub

   ''' <summary>
   ''' Only acts when the overlay is showing. Its text is stored in CurrentCell, which is assumed to
   ''' still be the per_reducao cell whose edit just ended.
   ''' </summary>
   Private Sub DataGridViewUF_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewUF.CellEndEdit
      If oColumnEditPerR.Visible Then
         Dim cClick As Control = Nothing

         Me.DataGridViewUF.CurrentCell.Value = oColumnEditPerR.Text


         ' If F9 or F12 took focus to end the edit, focus is handed back to that button; otherwise
         ' it goes back to the grid.
         If Me.F9Button.Focused Then
            cClick = Me.F9Button
         ElseIf Me.F12Button.Focused Then
            cClick = Me.F12Button
         End If

         ' Hidden through a deferred call, so the overlay can still be visible when the next
         ' cell's CellEnter fires.
         Me.BeginInvoke(Sub()
                           oColumnEditPerR.Visible = False
                        End Sub)

         If cClick IsNot Nothing Then
            cClick.Focus()
            cClick.Select()
         Else
            Me.DataGridViewUF.Select()
         End If

      End If

   End Sub

   ''' <summary>
   ''' Moving to column 0 or 1 while the overlay still shows, for example by clicking, hides it at
   ''' once instead of waiting for the deferred hide from CellEndEdit.
   ''' </summary>
   Private Sub DataGridViewUF_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewUF.CellEnter
      If e.RowIndex > -1 AndAlso e.ColumnIndex <> 2 AndAlso oColumnEditPerR.Visible Then
         oColumnEditPerR.Visible = False
         Me.DataGridViewUF.Select()
      End If
   End Sub

   ''' <summary>
   ''' Keeps the overlay over the current cell when the grid scrolls. Only the location is updated,
   ''' because the size does not change with scrolling.
   ''' </summary>
   Private Sub DataGridViewUF_Scroll(sender As Object, e As ScrollEventArgs) Handles DataGridViewUF.Scroll
      If oColumnEditPerR.Visible Then
         Dim rRect As Rectangle = DataGridViewUF.GetCellDisplayRectangle(DataGridViewUF.CurrentCell.ColumnIndex, DataGridViewUF.CurrentCell.RowIndex, True)
         oColumnEditPerR.Location = rRect.Location
      End If
   End Sub

   ''' <summary>
   ''' Any close not approved through bClose, such as Alt+F4 or a close from outside the form, goes
   ''' through the F9 question. A No answer cancels the close.
   ''' </summary>
   Private Sub FormRed002_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
      If Not bClose Then
         F9Button_Click(sender, Nothing)
         If Not bClose Then
            e.Cancel = True
         End If
      End If
   End Sub

   Private Sub FormRed002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      Dim oDadosPro As Util.Server = Nothing

      Try

         ' Appending "" turns Nothing into an empty string, so an unset code reaches the message
         ' below instead of failing on Trim.
         Me.sCodProduto = (Me.sCodProduto + "").Trim

         If Me.sCodProduto = String.Empty Then
            Throw New Exception("Código do Produto não Informado !")
         End If

         If Me.asCodLoja Is Nothing OrElse Me.asCodLoja.Count < 1 Then
            Throw New Exception("Código da Loja não Informado !")
         End If
         ' The command object must exist before VerDadosInicial, which receives its Connection.
         ' Note that the store passed there is ProPublicas.sCodLoja, not asCodLoja.
         oComando = New GenericCommand
         If ProPublicas.VerDadosInicial(Me,
                                        oDadosPro,
                                        oComando.Connection,
                                        False,
                                        True,
                                        ProPublicas.sCodLoja,
                                        True,
                                        True,
                                        False,
                                        Auxiliar.TipoConexao.Servidor,
                                        False) Then

            ' oAdo is created only after the connection check succeeds; DesenharTela and Confirmar
            ' both depend on it.
            oAdo = New GenericSql

            DesenharTela()

         Else
            Throw New Exception("Não foi Possível Conectar ao Bando de Dados !")
         End If
      Catch ex As Exception
         ' Any failure in validation, connection or drawing shows the message and closes without
         ' the F9 question, because bClose is set first.
         MessageBox.Show("FormRed002" & vbCr & ex.Message)
         bClose = True
         Me.Close()
      End Try
   End Sub

   ''' <summary>
   ''' While the overlay (a TEdit) is focused and a cell is in edit mode, only Return, Tab and Down
   ''' go to the base processing. Every other key returns False so the overlay handles it itself.
   ''' </summary>
   Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
      If Me.ActiveControl.GetType() Is GetType(ZenreRa.TEdit) Then
         If Me.DataGridViewUF.IsCurrentCellInEditMode AndAlso
            (keyData = Keys.Return OrElse keyData = Keys.Tab OrElse
             keyData = Keys.Down) Then
            Dim Linha As Int16 = CShort(Me.DataGridViewUF.CurrentCell.RowIndex)
            Dim Coluna As Int16 = CShort(Me.DataGridViewUF.CurrentCell.ColumnIndex)
            Try

               'Terminou a Última Linha
               If Linha = Me.DataGridViewUF.Rows.Count - 1 AndAlso Coluna = 2 AndAlso Linha > -1 Then
                  Me.F12Button.Focus()
               End If

            Catch ex As Exception

            End Try

            Return MyBase.ProcessCmdKey(msg, keyData)
         Else
            Return False
         End If
      Else
         Return MyBase.ProcessCmdKey(msg, keyData)
      End If


   End Function

   ''' <summary>
   ''' Returns the SQL text that CommandProduto.AtualizaReducao builds for one store, UF and
   ''' percentage. Errors are rethrown with this function's name as a prefix.
   ''' </summary>
   Private Function GetSelectReducao(sCodProduto As String, sCodLojaAux As String, sUF As String, dPerRed As Decimal) As String
      Dim sRet As String = ""

      Try
         sRet = CommandProduto.AtualizaReducao(sCodProduto, sCodLojaAux, sUF, dPerRed)
      Catch ex As Exception
         sRet = ""
         Throw New Exception("GetSelectReducao: " & vbCrLf & ex.Message)
      End Try

      Return sRet
   End Function

   ''' <summary>
   ''' For each store it walks every grid row. A positive percentage appends insert SQL, while zero
   ''' or an unparseable value may add the UF to a delete list. The store's batch is then sent as
   ''' deletes first and inserts after. A batch that fails is reported and the loop moves on to the
   ''' next store.
   ''' </summary>
   Private Sub Confirmar()
      Dim sCodLoja As String = ""
      Dim sDelete As String
      Dim sInsert As String
      Dim sRetErr As String
      Dim iUF As Integer

      Dim dPerRed As Decimal

      Try

         For Each sCodLoja In Me.asCodLoja
            oComando.CommandText = ""
            sInsert = ""
            sDelete = ""

            For iUF = 0 To Me.DataGridViewUF.Rows.Count - 1

               ' TryParse uses the current culture and stores 0 when it fails, so the -1 seed
               ' never survives. The default text "0,0000" and any non-numeric text therefore give
               ' 0 and take the delete branch.
               dPerRed = -1
               Decimal.TryParse(Me.DataGridViewUF.Rows(iUF).Cells(2).Value.ToString.Trim, dPerRed)

               If dPerRed > 0 Then
                  sInsert &= GetSelectReducao(Me.sCodProduto, sCodLoja, Me.DataGridViewUF.Rows(iUF).Cells(0).Value.ToString.Trim, dPerRed)
               Else
                  ' With a single store, a delete is only issued for UFs that already had a row
                  ' in dtDadosRed. That table was read for the first store in asCodLoja only, so
                  ' with several stores every zero UF gets a delete.
                  If Me.asCodLoja.Count > 1 OrElse InUF(Me.DataGridViewUF.Rows(iUF).Cells(0).Value.ToString.Trim, Me.dtDadosRed) Then
                     ' Builds a comma-separated list of quoted UF codes, with no separator before
                     ' the first one, for the IN clause below.
                     sDelete &= If(sDelete = String.Empty, "", ", ") & Auxiliares.Publicas.objSTR.QuotedStr(Me.DataGridViewUF.Rows(iUF).Cells(0).Value.ToString.Trim, True)
                  End If

               End If


            Next

            ' The delete comes before the inserts in the same command text for this store.
            If sDelete <> String.Empty Then
               Me.oComando.CommandText &= "delete from tb_reducao " & vbCrLf &
                                         "   where " & vbCrLf &
                                          "      cod_produto = " & Auxiliares.Publicas.objSTR.QuotedStr(sCodProduto, True) & vbCrLf &
                                          "      and cod_loja = " & Auxiliares.Publicas.objSTR.QuotedStr(sCodLoja, True) & vbCrLf &
                                          "      and uf in (" & sDelete & ") " & vbCrLf &
                                          " " & vbCrLf

            End If

            If sInsert <> String.Empty Then
               Me.oComando.CommandText &= sInsert
            End If

            If Me.oComando.CommandText <> String.Empty Then

               ' The whole store batch is sent as one command text, framed by begin tran and
               ' commit.
               oComando.CommandText = "begin tran" & vbCrLf &
                                     oComando.CommandText &
                                     "commit" & vbCrLf &
                                     " " & vbCrLf

               sRetErr = ""

               ' A False return and an exception both only produce a message naming the store, so
               ' the remaining stores are still processed.
               Try
                  If Not oAdo.GenericExecSqlNonQuery(Me.oComando,
                                               True,
                                               False,
                                               True,
                                               True) Then
                     sRetErr = "Erro ao Salvar Informação de Redução de Base !" & vbCrLf &
                               "Loja " & sCodLoja
                  End If
               Catch ex As Exception
                  sRetErr = "Erro ao Salvar Informação de Redução de Base !" & vbCrLf &
                            "Loja " & sCodLoja & vbCrLf &
                            "Detalhe: " & ex.Message
               End Try

               If sRetErr <> String.Empty Then
                  MessageBox.Show(Me, sRetErr, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
               End If
            End If

         Next
      Catch ex As Exception
         ' Only exceptions outside the inner Try, such as those from GetSelectReducao, land here.
         ' They stop the remaining stores and name the store being processed.
         Throw New Exception("Confirmar: " & vbCrLf & If(sCodLoja <> String.Empty, "Loja: " & sCodLoja & vbCrLf, "") & ex.Message)
      End Try


   End Sub

   ''' <summary>
   ''' Rebuilds the grid from scratch: existing reductions, UF list, three columns and the overlay
   ''' editor. The company's UF goes in row 0 and the other UFs follow in query order. It throws
   ''' when no UF is returned or the company UF is not found, and Load turns either into a close.
   ''' </summary>
   Private Sub DesenharTela()
      Dim dtAux As New DataTable
      Dim rAux() As DataRow
      Dim iLoop As Integer

      dtDadosRed = GetDadosReducao()

      dtAux = New DataTable
      oComando.CommandText = ComandoTxt.UF(String.Empty)
      If oAdo.GenericReadSql(dtAux,
                             oComando,
                             "TB_UF",
                             Nothing,
                             True) AndAlso
         dtAux.Rows.Count > 0 Then
         Me.DataGridViewUF.Columns.Clear()
         Me.DataGridViewUF.Rows.Clear()

         Me.DataGridViewUF.EnableHeadersVisualStyles = False
         Me.DataGridViewUF.RowHeadersVisible = False
         Me.DataGridViewUF.AllowUserToAddRows = False
         Me.DataGridViewUF.AllowUserToDeleteRows = False
         Me.DataGridViewUF.AllowUserToResizeColumns = False
         Me.DataGridViewUF.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
         ' With EditOnEnter, entering a cell starts its edit at once, so arriving on a percentage
         ' cell raises CellBeginEdit and shows the overlay.
         Me.DataGridViewUF.EditMode = DataGridViewEditMode.EditOnEnter
         Me.DataGridViewUF.ScrollBars = ScrollBars.None

         oColumnEditPerR = New ZenreRa.TEdit With {.Visible = False}
         oColumnEditPerR.MaxLength = 8
         oColumnEditPerR.InputType = 2
         oColumnEditPerR.Decimais = 4
         oColumnEditPerR.TextAlign = HorizontalAlignment.Right
         oColumnEditPerR.Name = "EditPerReducao"
         oColumnEditPerR.Visible = False

         Me.DataGridViewUF.Columns.Add("uf", "UF")
         Me.DataGridViewUF.Columns.Add("dsc_uf", "Descrição")
         Me.DataGridViewUF.Columns.Add("per_reducao", "Red (%)")
         ' Adding the overlay to the grid's Controls makes GetCellDisplayRectangle coordinates
         ' usable directly as its Location.
         Me.DataGridViewUF.Controls.Add(oColumnEditPerR)

         Me.DataGridViewUF.Columns("uf").Width = 40
         Me.DataGridViewUF.Columns("uf").ReadOnly = True
         Me.DataGridViewUF.Columns("uf").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
         Me.DataGridViewUF.Columns("uf").SortMode = DataGridViewColumnSortMode.NotSortable


         Me.DataGridViewUF.Columns("dsc_uf").Width = 180
         Me.DataGridViewUF.Columns("dsc_uf").ReadOnly = True
         Me.DataGridViewUF.Columns("dsc_uf").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
         Me.DataGridViewUF.Columns("dsc_uf").SortMode = DataGridViewColumnSortMode.NotSortable

         Me.DataGridViewUF.Columns("per_reducao").Width = 70
         Me.DataGridViewUF.Columns("per_reducao").ReadOnly = False
         Me.DataGridViewUF.Columns("per_reducao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
         Me.DataGridViewUF.Columns("per_reducao").SortMode = DataGridViewColumnSortMode.NotSortable
         Me.DataGridViewUF.Columns("per_reducao").Frozen = True

         Me.DataGridViewUF.Columns("uf").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
         Me.DataGridViewUF.Columns("dsc_uf").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
         Me.DataGridViewUF.Columns("per_reducao").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

         ' Looks up the company's UF, taken from drEmpresa, in the UF list.
         rAux = dtAux.Select("uf = " & Auxiliares.Publicas.objSTR.QuotedStr(Auxiliares.Publicas.drEmpresa("uf").ToString.Trim, True))

         If rAux IsNot Nothing AndAlso rAux.Count > 0 Then

            Me.DataGridViewUF.Rows.Add()
            Me.DataGridViewUF.Rows(0).Cells("uf").Value = rAux(0).Item("uf").ToString.Trim
            Me.DataGridViewUF.Rows(0).Cells("dsc_uf").Value = rAux(0).Item("dsc_uf").ToString.Trim
            Me.DataGridViewUF.Rows(0).Cells("per_reducao").Value = GetPerReducao(rAux(0).Item("uf").ToString.Trim, dtDadosRed)


            Me.DataGridViewUF.Rows(0).DefaultCellStyle.Font = New Font(Me.DataGridViewUF.Font, FontStyle.Bold)
            Me.DataGridViewUF.Rows(0).DefaultCellStyle.ForeColor = Color.Blue

            ' Makes the company's percentage cell the starting point, so editing starts there.
            Me.DataGridViewUF.CurrentCell = Me.DataGridViewUF.Rows(0).Cells(2)
            ' Removing the row stops it from appearing twice. For example, with 27 UFs, row 0
            ' holds the company's UF, and the 26 left in dtAux fill grid rows 1 to 26 (dtAux index
            ' iLoop goes to grid row iLoop + 1).
            dtAux.Rows.Remove(rAux(0))

         Else

            Throw New Exception("UF da Empresa não Localizada !")
         End If

         For iLoop = 0 To dtAux.Rows.Count - 1
            Me.DataGridViewUF.Rows.Add()
         Next

         For iLoop = 0 To dtAux.Rows.Count - 1
            Me.DataGridViewUF.Rows(iLoop + 1).Cells("uf").Value = dtAux.Rows(iLoop).Item("uf").ToString.Trim
            Me.DataGridViewUF.Rows(iLoop + 1).Cells("dsc_uf").Value = dtAux.Rows(iLoop).Item("dsc_uf").ToString.Trim
            Me.DataGridViewUF.Rows(iLoop + 1).Cells("per_reducao").Value = GetPerReducao(dtAux.Rows(iLoop).Item("uf").ToString.Trim, dtDadosRed)
         Next

      Else
         Throw New Exception("UFs não Cadastradas !")
      End If
   End Sub

   ''' <summary>
   ''' Reads reductions for sCodProduto and the first store only. It returns Nothing when the read
   ''' fails or finds no rows, and wraps exceptions with its own name.
   ''' </summary>
   Private Function GetDadosReducao() As DataTable
      Dim dtAux As DataTable = Nothing

      Try

         dtAux = New DataTable
         Me.oComando.CommandText = CommandProduto.Reducao(Me.sCodProduto, Me.asCodLoja(0))
         If Not (Me.oAdo.GenericReadSql(dtAux,
                               oComando,
                               "TB_REDUCAO",
                               Nothing,
                               True)) OrElse dtAux.Rows.Count < 1 Then
            dtAux = Nothing
         End If

      Catch ex As Exception
         dtAux = Nothing
         Throw New Exception("GetDadosReducao: " & vbCrLf & ex.Message)
      End Try

      Return dtAux
   End Function

   ''' <summary>
   ''' Returns "0,0000" when there is no table or no row for the UF. Otherwise it returns the stored
   ''' per_reducao formatted by FormatDec with 4 decimals.
   ''' </summary>
   Private Function GetPerReducao(sUF As String, dtDados As DataTable) As String
      Dim sRet As String = "0,0000"
      Dim rAux() As DataRow
      If dtDados IsNot Nothing Then
         rAux = dtDados.Select("UF = " & Auxiliares.Publicas.objSTR.QuotedStr(sUF, True))
         If rAux IsNot Nothing AndAlso rAux.Count > 0 Then
            sRet = Auxiliares.Publicas.objAUX.FormatDec(rAux(0).Item("per_reducao").ToString.Trim, 4, True)
         End If
      End If

      Return sRet
   End Function

   ''' <summary>
   ''' True only when dtDados is not Nothing and has a row for the UF. Confirmar uses it to decide
   ''' whether a single store needs a delete.
   ''' </summary>
   Private Function InUF(sUF As String, dtDados As DataTable) As Boolean
      Dim bRet As Boolean = False
      Dim rAux() As DataRow
      If dtDados IsNot Nothing Then
         rAux = dtDados.Select("UF = " & Auxiliares.Publicas.objSTR.QuotedStr(sUF, True))
         bRet = (rAux IsNot Nothing AndAlso rAux.Count > 0)
      End If

      Return bRet
   End Function

   Private Sub oColumnEditPerR_KeyPress(sender As Object, e As KeyPressEventArgs)
   End Sub

   ''' <summary>
   ''' KeyPreview lets the form see these keys before the focused control. F9 and F12 call the
   ''' button handlers directly, which still go through their Enabled guards, while Escape and F2
   ''' are only marked handled.
   ''' </summary>
   Private Sub FormRed002_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
      If e.Modifiers = 0 Then
         Select Case e.KeyCode
            Case Keys.Enter
               If sender.GetType() Is Me.GetType() Then
                  Me.F12Button.Select()
               End If
            Case Keys.Escape
               e.Handled = True
            Case Keys.F2
               e.Handled = True
            Case Keys.F9
               Me.F9Button_Click(sender, New EventArgs)
            Case Keys.F12
               Me.F12Button_Click(sender, New EventArgs)
            Case Else
               Return
         End Select
      End If

   End Sub
   ''' <summary>
   ''' Return and Escape characters are marked handled, and so never reach the active control,
   ''' unless its exact type is Button, RichTextBox or DataGridView. This includes the overlay
   ''' TEdit.
   ''' </summary>
   Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
      If e.KeyChar = Convert.ToChar(Keys.Return) OrElse e.KeyChar = Convert.ToChar(Keys.Escape) Then

         If Me.ActiveControl.GetType IsNot GetType(Button) AndAlso
               Me.ActiveControl.GetType IsNot GetType(RichTextBox) AndAlso
            Me.ActiveControl.GetType IsNot GetType(DataGridView) Then
            e.Handled = True
         End If
      End If

      MyBase.OnKeyPress(e)
   End Sub


   ''' <summary>
   ''' While a cell is being edited, Enter's key press is suppressed but the key itself stays
   ''' unhandled.
   ''' </summary>
   Private Sub DataGridViewUF_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewUF.KeyDown
      If e.Modifiers = 0 Then
         If e.KeyCode = Keys.Enter AndAlso Me.DataGridViewUF.IsCurrentCellInEditMode = True Then
            e.Handled = False
            e.SuppressKeyPress = True
         End If
      End If

   End Sub
End Class
