' Lets the user mark, for each product line, whether the client in codigo is blocked, and then
' saves those marks. On load the form may ask for a store through FormLoja, reads the client's
' lines into dtLinha and fills LinhasDataGridView, ticking each row whose BLOQUEIO is "A". Ticks
' change only through Marcar, which is reached from clicks, Space, F5 and F6. F12 turns every row
' into one statement, runs them all in one call and then closes the form. oComando is shared: it
' carries the read query on load and the appended save statements later.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik


Public Class FormClh001
    Public Shared codigo As String
    Dim oMsg As New Auxiliares.FrmShowAlert()
    Dim oFuncao As New TorneRia.SFuncoes
    Dim dtLinha As DataTable = New DataTable
    ''' <summary>
    ''' One command is reused for the read in Preenche and for the batch in F12Button_Click. Its
    ''' connection is set in the Load handler, so nothing may run it before then.
    ''' </summary>
    Dim oComando As GenericCommand = New GenericCommand()
    Dim oAdo As GenericSql = New GenericSql()
    Dim oData As Auxiliares.Data = New Auxiliares.Data

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            ' The key handlers also call this handler directly. Turning the button off while it
            ' runs makes a repeated call in the meantime fall through this check.
            If F5Button.Enabled Then
                F5Button.Enabled = False
                Marcar(False)
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            ' Same guard as F5, but Marcar(True) sets every row from the first one.
            If F6Button.Enabled Then
                F6Button.Enabled = False
                Marcar(True)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub


    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sBloq As String = String.Empty
        oMsg = New Auxiliares.FrmShowAlert()
        Try
            oMsg.lblMSG.Text = "Gravando Bloqueios..."
            oMsg.Show(Me)
            oMsg.Refresh()

            ' Cleared because the command still holds the read query from Preenche. Each row's
            ' statement is then appended to it.
            oComando.CommandText = String.Empty

            '*****************************************************************************************
            'BLOQUEIO DE LINHAS GERAL
            '*****************************************************************************************
            Dim drLinhas As DataGridViewRow
            For i As Integer = 0 To LinhasDataGridView.Rows.Count - 1 Step 1
                oMsg.lblMSG.Refresh()
                drLinhas = LinhasDataGridView.Rows(i)

                ' A ticked row saves "A" and an unticked one saves "E", so every row is written,
                ' not only the changed ones.
                If CBool(drLinhas.Cells("MARCAR").Value) = True Then
                    sBloq = "A"
                Else
                    sBloq = "E"
                End If
                ' The store code is taken from drEmpresa("cod_loja"), and the date is its
                ' DTA_FATURAMENTO passed through DToST.
                oComando.CommandText &= TorneRia.ComandoTxt.Inserir_Linha_Bloueada(CStr(Auxiliares.Publicas.drEmpresa("cod_loja")), codigo, CStr(drLinhas.Cells("CODIGO").Value), oData.DToST(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), False), sBloq, "")
                drLinhas = Nothing
            Next

            ' All appended statements go in one call. After a failure the message is shown and the
            ' dialog stays open, so the ticks are kept and the save can be tried again.
            If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                Auxiliares.Auxiliar.FechaShow(oMsg)
                MessageBox.Show("Não Foi Possivel Atualização de Linhas Bloqueadas !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If

            ' On success the alert is closed before the form closes. Finally closes it again in
            ' every case.
            Auxiliares.Auxiliar.FechaShow(oMsg)

            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Any click on any cell toggles the current row and moves on, because Marcar(False) works on
    ''' CurrentCell rather than on e.
    ''' </summary>
    Private Sub LinhasDataGridView_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles LinhasDataGridView.CellClick
        Try
            Marcar(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LinhasDataGridView_CellClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LinhasDataGridView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles LinhasDataGridView.ColumnHeaderMouseClick

        Try
            If e.ColumnIndex = 2 Then
                e = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LinhasDataGridView_ColumnHeaderMouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the columns in the order LINHA, CODIGO (hidden), MARCAR. Preenche's Rows.Add fills
    ''' them in this same order.
    ''' </summary>
    Private Sub Desenhar()
        Dim cbMARCAR_Col As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
        Try
            LinhasDataGridView.Rows.Clear()

            With cbMARCAR_Col
                .Name = "MARCAR"
                .HeaderText = ""
                .TrueValue = True
                .FalseValue = False
                .Name = "MARCAR"
                .HeaderText = ""
                ' ReadOnly here, and CellBeginEdit cancels edits as well, so the box can only
                ' change through Marcar.
                .ReadOnly = True
            End With

            With LinhasDataGridView
                .Columns.Clear()

                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns.Add("LINHA", "Linha(s)")
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns.Add("CODIGO", "Codigo")
                .Columns("CODIGO").Visible = False
                .Columns.Add(cbMARCAR_Col)

                ' The widths 282 + 18 fit the 320-wide grid.
                .Columns("LINHA").Width = 282
                .Columns("MARCAR").Width = 18
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormClh001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            oComando.Connection = GenericCommand.GenericConnection
            ' Preenche rethrows its errors with its name in front, and they are shown here.
            Preenche()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormClh001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormClh001_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' WinTop000 runs from the timer once the form has been shown, so the call happens only
        ' after the first display.
        Timer1.Enabled = True
    End Sub

    Private Sub LinhasDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles LinhasDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

    Private Sub Linhasdatagridview_Gotfocus(sender As Object, e As EventArgs) Handles LinhasDataGridView.GotFocus
        If LinhasDataGridView.CurrentRow IsNot Nothing Then
            LinhasDataGridView.CurrentRow.Selected = True
        End If
    End Sub


    ''' <summary>
    ''' With bTodos False it flips the current row and moves the current cell one row down, staying
    ''' put on the last row. With three rows, ticking row 1 moves to row 2, and ticking row 2 stays
    ''' on row 2. With bTodos True every row gets the opposite of row 0: if row 0 is ticked, all
    ''' become unticked whatever the others held. An empty grid is left as is.
    ''' </summary>
    Private Sub Marcar(bTodos As Boolean)
        Dim iLinha As Integer = 0
        Dim bSel As Boolean = False

        Try
            If LinhasDataGridView.RowCount > 0 Then
                If bTodos = False Then
                    iLinha = LinhasDataGridView.CurrentCell.RowIndex
                    LinhasDataGridView.Rows(iLinha).Cells("MARCAR").Value = Not LinhasDataGridView.Rows(iLinha).Cells("MARCAR").Value
                    If iLinha = LinhasDataGridView.Rows.Count - 1 Then
                        ' Cells(0) is the LINHA column, the first visible one.
                        LinhasDataGridView.CurrentCell = LinhasDataGridView.Rows(iLinha).Cells(0)
                    Else
                        LinhasDataGridView.CurrentCell = LinhasDataGridView.Rows(iLinha + 1).Cells(0)
                    End If
                    LinhasDataGridView.CurrentRow.Selected = True
                Else
                    bSel = CBool(Not LinhasDataGridView.Rows(0).Cells("MARCAR").Value)
                    For iLinha = 0 To LinhasDataGridView.Rows.Count - 1
                        LinhasDataGridView.Rows(iLinha).Cells("MARCAR").Value = bSel
                    Next
                End If
                LinhasDataGridView.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Marcar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Preenche()
        Dim sCodLoja As String = String.Empty
        Dim form As New FormLoja

        Try
            dtLinha = New DataTable()
            Desenhar()

            ' With several stores the user picks one in FormLoja. Leaving it (bSair) or choosing
            ' none falls back to ProPublicas.sCodLoja.
            If ProPublicas.bMultiloja Then
                form.bUnico = True
                form.ShowDialog()
                If Not form.bSair AndAlso form.arrCodLojas.Count > 0 Then
                    sCodLoja = CStr(form.arrCodLojas(0))
                Else
                    sCodLoja = ProPublicas.sCodLoja
                End If
            Else
                sCodLoja = ProPublicas.sCodLoja
            End If

            oComando.CommandText = TorneRia.ComandoTxt.Linha_Bloqueada()
            With oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@CODCLIENTE", codigo)
            End With

            Dim drLinhas As DataRow
            If oAdo.GenericReadSql(dtLinha, oComando, "Linha", Nothing, True) Then
                If dtLinha.Rows.Count > 0 Then
                    For i As Integer = 0 To dtLinha.Rows.Count - 1 Step 1
                        drLinhas = dtLinha.Rows(i)
                        ' The arguments follow the column order from Desenhar. The tick is True
                        ' only when BLOQUEIO is exactly "A".
                        LinhasDataGridView.Rows.Add(drLinhas("DSC_LINHA_PRODUTO"), drLinhas("COD_LINHA_PRODUTO"), drLinhas("BLOQUEIO").ToString = "A")
                        drLinhas = Nothing
                    Next
                End If
            End If
            LinhasDataGridView.Select()
        Catch ex As Exception
            ' Wrapped so that the message shown by FormClh001_Load names this step.
            Throw New Exception("Preenche" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped first, and only a failing WinTop000 turns it back on. The call is
    ''' therefore retried on each tick until it succeeds, then never again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Try
            Timer1.Enabled = False

            Auxiliares.Publicas.objAUX.WinTop000(CInt(Me.Handle))

        Catch ex As Exception
            Timer1.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' F-keys call the button handlers directly, so each handler's own Enabled check decides
    ''' whether the action runs.
    ''' </summary>
    Private Sub Formclh001_keydown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyValue
            Case Keys.F5
                F5Button_Click(sender, New EventArgs())
            Case Keys.F6
                F6Button_Click(sender, New EventArgs())
            Case Keys.F9
                F9Button_Click(sender, New EventArgs())
            Case Keys.F12
                F12Button_Click(sender, New EventArgs())
        End Select
    End Sub
    Private Sub LinhasDataGridView_Keydown(sender As Object, e As KeyEventArgs) Handles LinhasDataGridView.KeyDown
        Select Case e.KeyValue
            Case Keys.Space
                ' Space toggles like a click. F5Button is off meanwhile, so an F5 arriving then is
                ' skipped by its Enabled check.
                F5Button.Enabled = False
                LinhasDataGridView_CellClick(LinhasDataGridView, Nothing)
                LinhasDataGridView.Select()
                F5Button.Enabled = True
            Case Keys.Up
                ' Up and Down reapply the full-row selection to the current row.
                If LinhasDataGridView.CurrentRow IsNot Nothing Then
                    LinhasDataGridView.CurrentRow.Selected = True
                End If
            Case Keys.Down
                If LinhasDataGridView.CurrentRow IsNot Nothing Then
                    LinhasDataGridView.CurrentRow.Selected = True
                End If
        End Select
    End Sub
End Class
