''' <summary>
''' Displays the pending issues held in the public _oResp response object, which callers must assign
''' before the form loads. On Load, Preenche fills the header text boxes, builds the ECF grid
''' through Desenhar and writes the stock tab's text. It prefixes errors with its name so that Load
''' can report them and close the form. Clicking a row's image cell, or pressing Enter on the grid's
''' current cell, passes the row and column to ListarDetalhes, which finds the ECF with that serial
''' and writes its pendencies and warnings into RichTextBoxReducaoZ. Preenche also flags tabs red in
''' asColors, and the owner-drawn tab header reads those flags to paint bold red titles.
''' </summary>
Public Class FormExibirPendencias
    ''' <summary>
    ''' Preenche and ListarDetalhes read this without checking the object itself, so it must be set
    ''' before Show; if it is unset, Preenche fails and Load closes the form after a message.
    ''' </summary>
    Public _oResp As XML_Resposta_CPC.RespostaConsultarPendenciasContribuinte
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Holds one title colour for each tab after the first: the DrawItem handler reads item 0 for
    ''' tab 1 and item 1 for tab 2. Preenche only ever turns an item Red, and only Red makes that
    ''' tab's title bold.
    ''' </summary>
    Private asColors() As Drawing.Color = {Drawing.Color.Black, Drawing.Color.Black}
    '
    Public Sub New()

        ' Esta chamada é exigida pelo designer.
        InitializeComponent()
        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Pendências"
        '
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
        '
        For Each oTab As System.Windows.Forms.TabPage In Me.TabControlPendencias.TabPages
            oTab.BackColor = Drawing.SystemColors.Control
        Next
        '
        Me.RichTextBoxReducaoZ.Clear()
        Me.RichTextBoxEstoque.Clear()
        '
        Me.TabControlPendencias.DrawMode = TabDrawMode.OwnerDrawFixed
        '
        Me.RichTextBoxReducaoZ.ReadOnly = True
        Me.RichTextBoxEstoque.ReadOnly = True
        '
        Me.TextBoxSitOperCodigo.TextAlign = HorizontalAlignment.Center
        Me.TextBoxDataInicioObrigacao.TextAlign = HorizontalAlignment.Center
        Me.TextBoxTransmiteEstoque.TextAlign = HorizontalAlignment.Center
        Me.TextBoxQuantidadeAvisos.TextAlign = HorizontalAlignment.Center
        Me.TextBoxQuantidadePendencias.TextAlign = HorizontalAlignment.Center
        '
        Me.TextBoxSitOperCodigo.ReadOnly = True
        Me.TextBoxSitOperDescricao.ReadOnly = True
        Me.TextBoxDataInicioObrigacao.ReadOnly = True
        Me.TextBoxTransmiteEstoque.ReadOnly = True
        Me.TextBoxQuantidadeAvisos.ReadOnly = True
        Me.TextBoxQuantidadePendencias.ReadOnly = True
        '
        Me.TextBoxSitOperCodigo.BackColor = Me.BackColor
        Me.TextBoxSitOperDescricao.BackColor = Me.BackColor
        Me.TextBoxDataInicioObrigacao.BackColor = Me.BackColor
        Me.TextBoxTransmiteEstoque.BackColor = Me.BackColor
        Me.TextBoxQuantidadeAvisos.BackColor = Me.BackColor
        Me.TextBoxQuantidadePendencias.BackColor = Me.BackColor
        '
        Me.RichTextBoxReducaoZ.BackColor = Drawing.Color.White
        Me.RichTextBoxEstoque.BackColor = Drawing.Color.White
        '
        Me.TextBoxSitOperCodigo.ForeColor = Drawing.Color.Maroon
        Me.TextBoxSitOperDescricao.ForeColor = Drawing.Color.Maroon
        Me.TextBoxDataInicioObrigacao.ForeColor = Drawing.Color.Maroon
        Me.TextBoxTransmiteEstoque.ForeColor = Drawing.Color.Maroon
        Me.TextBoxQuantidadeAvisos.ForeColor = Drawing.Color.Maroon
        Me.TextBoxQuantidadePendencias.ForeColor = Drawing.Color.Maroon
        '
        Me.RichTextBoxReducaoZ.ForeColor = Me.ForeColor
        Me.RichTextBoxEstoque.ForeColor = Me.ForeColor
        '
        Me.RichTextBoxReducaoZ.Visible = False
        '
        Me.TabControlPendencias.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Bottom _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
        ' These border labels stretch with the form, as do the tab control and the description box
        ' anchored nearby; MinimumSize was fixed to the designer size above, so the form can only
        ' grow from there.
        Me.lblTopLine.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
        Me.lblLeftLine.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Bottom _
                Or System.Windows.Forms.AnchorStyles.Left
        Me.lblRightLine.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Bottom _
                Or System.Windows.Forms.AnchorStyles.Right
        Me.lblMiddleLine.Anchor = System.Windows.Forms.AnchorStyles.Bottom _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
        Me.lblBottomLine.Anchor = System.Windows.Forms.AnchorStyles.Bottom _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
        Me.TextBoxSitOperDescricao.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
        ' Anchored only to the bottom, the close button keeps its distance from the bottom edge
        ' and shifts by half of any width change, so a centred button stays centred.
        Me.ButtonF9.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.DataGridViewECF.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
        Me.RichTextBoxReducaoZ.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Bottom _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
        Me.RichTextBoxEstoque.Anchor = System.Windows.Forms.AnchorStyles.Top _
                Or System.Windows.Forms.AnchorStyles.Bottom _
                Or System.Windows.Forms.AnchorStyles.Left _
                Or System.Windows.Forms.AnchorStyles.Right
    End Sub
    '
    Private Sub ButtonF9_Click(sender As System.Object, e As System.EventArgs) Handles ButtonF9.Click
        ' Besides the button, the F9 key and a failed Load also close the form through this
        ' handler.
        Me.Close()
    End Sub
    '
    Private Sub Desenhar()
        ' Builds the columns only when the grid has none, so Preenche clears the columns first to
        ' get a fresh set. The five column names created here are the keys that Preenche,
        ' ListarDetalhes and CellMouseMove use to look up cells.
        Try
            Dim oImg As New DataGridViewImageColumn
            '
            With Me.DataGridViewECF
                If .Columns.Count <= 0 Then
                    .ColumnHeadersVisible = True
                    .RowHeadersVisible = False
                    .BackgroundColor = Drawing.Color.White
                    .ScrollBars = ScrollBars.None
                    .Font = New Drawing.Font("Courier New", 9, FontStyle.Bold)
                    .AllowUserToAddRows = False
                    ' AllCells row sizing together with cell wrapping lets long Retorno text make
                    ' a row taller instead of being cut off.
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                    .DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .MultiSelect = False
                    .SelectionMode = DataGridViewSelectionMode.CellSelect
                    .ReadOnly = True
                    oImg.Name = "img_detalhes"
                    oImg.HeaderText = ""
                    With .Columns
                        .Add("nro_serie", "Nr. Série")
                        .Item("nro_serie").Width = 160
                        .Add("retorno", "Retorno")
                        .Item("retorno").Width = 140
                        .Add("qtd_pendencias", "Qt. Pend.")
                        .Item("qtd_pendencias").Width = 60
                        .Add("qtd_avisos", "Qt. Avisos")
                        .Item("qtd_avisos").Width = 60
                        ' The image column is added as an object rather than by name and header,
                        ' so it is the only column whose cells hold images; it stays last, after
                        ' the four text columns.
                        .Add(oImg)
                        .Item("img_detalhes").Width = 30
                        .Item("nro_serie").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .Item("retorno").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .Item("qtd_pendencias").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .Item("qtd_avisos").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .Item("img_detalhes").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End With
                End If
            End With
        Catch ex As Exception
            ' Prefixes the method name so the message shown by Load tells where the failure
            ' happened; Preenche wraps it again with its own name.
            Throw New Exception("Desenhar" & vbCrLf & ex.Message)
        End Try
    End Sub
    '
    Private Sub FormExibirPendencias_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Any failure while filling the form is caught here; the message is shown and the form
            ' then closes itself through the same handler as the F9 button.
            Me.Preenche()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormExibirPendencias_Load", MessageBoxButtons.OK)
            Me.ButtonF9_Click(sender, e)
        End Try
    End Sub
    '
    Private Sub ListarDetalhes(ByVal iRow As Integer, ByVal iCol As Integer)
        Dim oECF As XML_Resposta_CPC.Ecf = Nothing
        Try
            ' Header clicks give -1 indexes and are ignored. A click in any column other than the
            ' image column leaves the current text untouched, so the Finally block keeps showing
            ' the previous details.
            If iCol >= 0 AndAlso iRow >= 0 AndAlso iCol = Me.DataGridViewECF.Rows(iRow).Cells("img_detalhes").ColumnIndex Then
                Me.RichTextBoxReducaoZ.Clear()
                '
                Dim sNumeroSerieEcf As String = Me.DataGridViewECF.Rows(iRow).Cells("nro_serie").Value.ToString
                oECF = Me._oResp.ReducoesZ.FirstOrDefault(Function(oItem) oItem.NumeroFabricacaoEcf = sNumeroSerieEcf)
                If oECF IsNot Nothing Then
                    If oECF.Pendencias IsNot Nothing AndAlso oECF.Pendencias.Count > 0 Then
                        For Each oPend As XML_Resposta_CPC.Pendencia In oECF.Pendencias
                            ' Each pendency adds a header with its quantity, then an indented code
                            ' and description, then its receipts one per line when there are any.
                            Me.RichTextBoxReducaoZ.Text += "Pendência (" & oPend.Quantidade.ToString & ")" & vbCrLf & "   Código: " & oPend.Codigo & vbCrLf & "      - " & oPend.Descricao & vbCrLf
                            '
                            If oPend.Recibos IsNot Nothing AndAlso oPend.Recibos.Count > 0 Then
                                Me.RichTextBoxReducaoZ.Text += "      Recibo(s): " & vbCrLf
                                For Each sRecibo As String In oPend.Recibos
                                    Me.RichTextBoxReducaoZ.Text += "         - " & sRecibo & vbCrLf
                                Next
                            End If
                        Next
                    End If
                    '
                    Me.RichTextBoxReducaoZ.Text += If(Me.RichTextBoxReducaoZ.Text <> String.Empty, vbCrLf, "")
                    '
                    If oECF.Avisos IsNot Nothing AndAlso oECF.Avisos.Count > 0 Then
                        Me.RichTextBoxReducaoZ.Text += "Aviso(s): " & vbCrLf
                        For Each oAviso As XML_Resposta_CPC.Aviso In oECF.Avisos
                            Me.RichTextBoxReducaoZ.Text += "   Código: " & oAviso.Codigo & vbCrLf & "      - " & oAviso.Descricao & vbCrLf
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are reported here and not rethrown, because this method runs from click and
            ' key events.
            MessageBox.Show(Me, ex.Message, "Erro ListarDetalhes", MessageBoxButtons.OK)
        Finally
            ' This runs even after an error, which the Catch reports. The box is shown only
            ' if some text was actually written.
            Me.RichTextBoxReducaoZ.Visible = Me.RichTextBoxReducaoZ.Text.Trim <> String.Empty
        End Try
    End Sub
    '
    Private Sub Preenche()
        Try
            Me.TextBoxSitOperCodigo.Text = Me._oResp.SituacaoOperacaoCodigo
            Me.TextBoxSitOperDescricao.Text = Me._oResp.SituacaoOperacaoDescricao
            '
            If Not String.IsNullOrEmpty(Me._oResp.DataInicioObrigacao) Then
                ' The dashes are stripped before the date text is passed to SToC. TransmiteEstoque
                ' is written only in this branch, so with no start date its box keeps whatever
                ' text it already had.
                Me.TextBoxDataInicioObrigacao.Text = Me._oData.SToC(Me._oResp.DataInicioObrigacao.Replace("-", ""))
                Me.TextBoxTransmiteEstoque.Text = If(Me._oResp.TransmiteEstoque, "Sim", "Não")
            End If
            '
            Me.DataGridViewECF.Columns.Clear()
            Me.DataGridViewECF.Rows.Clear()
            If Me._oResp.ReducoesZ IsNot Nothing AndAlso Me._oResp.ReducoesZ.Count > 0 Then
                '
                Me.Desenhar()
                '
                For Each oEcf As XML_Resposta_CPC.Ecf In Me._oResp.ReducoesZ
                    ' One ECF with any pendency or warning is enough to mark tab 1 red. For
                    ' example, counts of 0 and 2 give Red, and a later ECF with zero counts does
                    ' not undo it.
                    If oEcf.QuantidadePendencias > 0 OrElse oEcf.QuantidadeAvisos > 0 Then
                        Me.asColors(0) = Drawing.Color.Red
                    End If
                    '
                    Me.DataGridViewECF.Rows.Add()
                    ' Each row is added empty and then filled through index Rows.Count - 1;
                    ' because AllowUserToAddRows is off, that index is the row just added.
                    Me.DataGridViewECF.Rows.Item(Me.DataGridViewECF.Rows.Count - 1).Cells("nro_serie").Value = oEcf.NumeroFabricacaoEcf
                    Me.DataGridViewECF.Rows.Item(Me.DataGridViewECF.Rows.Count - 1).Cells("retorno").Value = oEcf.SituacaoPafEcfCodigo & " - " & oEcf.SituacaoPafEcfDescricao
                    Me.DataGridViewECF.Rows.Item(Me.DataGridViewECF.Rows.Count - 1).Cells("qtd_pendencias").Value = oEcf.QuantidadePendencias
                    Me.DataGridViewECF.Rows.Item(Me.DataGridViewECF.Rows.Count - 1).Cells("qtd_avisos").Value = oEcf.QuantidadeAvisos
                    ' Every row shows the second image of ImageListBlocoX as the clickable details
                    ' cell.
                    Me.DataGridViewECF.Rows.Item(Me.DataGridViewECF.Rows.Count - 1).Cells("img_detalhes").Value = Me.ImageListBlocoX.Images(1)
                    Me.DataGridViewECF.Rows.Item(Me.DataGridViewECF.Rows.Count - 1).Cells("img_detalhes").ToolTipText = "Ver Detalhes"
                Next
            End If
            '
            If Me._oResp.Estoques IsNot Nothing Then
                ' Applies the same rule as for the ECFs, but for the stock tab: any stock pendency
                ' or warning marks tab 2 red.
                If Me._oResp.Estoques.QuantidadePendencias > 0 OrElse Me._oResp.Estoques.QuantidadeAvisos > 0 Then
                    Me.asColors(1) = Drawing.Color.Red
                End If
                '
                Me.TextBoxQuantidadeAvisos.Text = Me._oResp.Estoques.QuantidadeAvisos.ToString
                Me.TextBoxQuantidadePendencias.Text = Me._oResp.Estoques.QuantidadePendencias.ToString
                If Me._oResp.Estoques.Estoque IsNot Nothing AndAlso Me._oResp.Estoques.Estoque.Count > 0 Then
                    For Each oEstoque As XML_Resposta_CPC.clsEstoque In _oResp.Estoques.Estoque
                        ' Each stock entry adds its reference date when present, then its
                        ' pendencies and warnings indented one level deeper than in the ECF
                        ' details, and ends with a separator line.
                        If Not String.IsNullOrEmpty(oEstoque.DataReferencia) Then
                            Me.RichTextBoxEstoque.Text += "Data Referência (" & Me._oData.SToC(oEstoque.DataReferencia.Replace("-", "")) & ")" & vbCrLf
                        End If
                        If oEstoque.Pendencias IsNot Nothing AndAlso oEstoque.Pendencias.Count > 0 Then
                            For Each oPend As XML_Resposta_CPC.Pendencia In oEstoque.Pendencias
                                Me.RichTextBoxEstoque.Text += "   . Pendência (" & oPend.Quantidade.ToString & ")" & vbCrLf & "      Código: " & oPend.Codigo & vbCrLf & "         - " & oPend.Descricao & vbCrLf
                                '
                                If oPend.Recibos IsNot Nothing AndAlso oPend.Recibos.Count > 0 Then
                                    Me.RichTextBoxEstoque.Text += "      Recibo(s): " & vbCrLf
                                    For Each sRecibo As String In oPend.Recibos
                                        Me.RichTextBoxEstoque.Text += "         - " & sRecibo & vbCrLf
                                    Next
                                End If
                            Next
                        End If
                        If oEstoque.Avisos IsNot Nothing AndAlso oEstoque.Avisos.Count > 0 Then
                            Me.RichTextBoxEstoque.Text += "   . Aviso(s): " & vbCrLf
                            For Each oAviso As XML_Resposta_CPC.Aviso In oEstoque.Avisos
                                Me.RichTextBoxEstoque.Text += "      Código: " & oAviso.Codigo & vbCrLf & "         - " & oAviso.Descricao & vbCrLf
                            Next
                        End If
                        ' Passes "-" and 10 to Replicate to build the separator between stock
                        ' entries, followed by a blank line.
                        Me.RichTextBoxEstoque.Text += Auxiliares.Publicas.objSTR.Replicate("-", 10) & vbCrLf & vbCrLf
                    Next
                End If
                ' The stock box is shown only when some text was written. When Estoques is null
                ' this line is skipped and the box keeps its current visibility.
                Me.RichTextBoxEstoque.Visible = Me.RichTextBoxEstoque.Text.Trim <> String.Empty
            End If
        Catch ex As Exception
            Throw New Exception("Preenche" & vbCrLf & ex.Message)
        End Try
    End Sub
    '
    Private Sub DataGridViewECF_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewECF.CellClick
        ' Every cell click is passed on; ListarDetalhes itself decides whether the click was on
        ' the details image.
        Me.ListarDetalhes(e.RowIndex, e.ColumnIndex)
    End Sub
    '
    Private Sub DataGridViewECF_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewECF.CellMouseMove
        ' The hand cursor appears only over the image column of a data row. Moves over the header
        ' (row -1) leave the cursor as it was.
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = Me.DataGridViewECF.Rows(e.RowIndex).Cells("img_detalhes").ColumnIndex Then
                Me.DataGridViewECF.Cursor = Cursors.Hand
            Else
                Me.DataGridViewECF.Cursor = Cursors.Arrow
            End If
        End If
    End Sub
    '
    Private Sub FormExibirPendencias_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' The constructor sets KeyPreview, so these keys reach the form before the focused
            ' control. Only unmodified keys act: Enter opens the details for the grid's current
            ' cell as if it were clicked, and F9 closes the form.
            If e.Modifiers = 0 Then
                Select Case e.KeyValue
                    Case Keys.Enter
                        e.Handled = True
                        DataGridViewECF_CellClick(sender, New DataGridViewCellEventArgs(Me.DataGridViewECF.CurrentCell.ColumnIndex, Me.DataGridViewECF.CurrentCell.RowIndex))
                    Case Keys.F9
                        ButtonF9_Click(sender, New EventArgs)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormExibirPendencias_KeyDown", MessageBoxButtons.OK)
        End Try
    End Sub
    '
    Private Sub TerminalDataGridView_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DataGridViewECF.KeyPress
        ' Marks the carriage-return character as handled inside the grid and blanks it, so it is
        ' not processed further as typed input.
        If e.KeyChar = Convert.ToChar(13) Then
            e.Handled = True
            e.KeyChar = Nothing
        End If
    End Sub
    '
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControlPendencias.DrawItem
        ' Código para mudar cor de Texto do Tab
        Dim tabMp As TabControl = CType(sender, TabControl)
        '
        Dim graphicsObj As Graphics = e.Graphics
        ' Tab 0 is always drawn in black with the control's font. Tab n reads asColors(n - 1), and
        ' only Red switches to a bold copy of the font.
        Dim tabFont As Drawing.Font = tabMp.Font
        Dim solidBrushObj As SolidBrush = New SolidBrush(Color.Black)
        Dim layoutRectangleObj As RectangleF = tabMp.GetTabRect(e.Index)
        If e.Index > 0 AndAlso asColors(e.Index - 1) = Drawing.Color.Red Then
            tabFont = New Drawing.Font(tabFont, Drawing.FontStyle.Bold)
            solidBrushObj.Color = asColors(e.Index - 1)
        End If
        '
        graphicsObj.DrawString(tabMp.TabPages(e.Index).Text, tabFont, solidBrushObj, layoutRectangleObj)
        solidBrushObj.Dispose()
        ' Only the bold copy created above is disposed; the control's own font must stay alive for
        ' later drawing.
        If tabFont IsNot tabMp.Font Then
            tabFont.Dispose()
        End If
    End Sub
End Class
