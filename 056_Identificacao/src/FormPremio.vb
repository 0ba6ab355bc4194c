' Loads a client's reward-point balance and lists the rewards it can afford, then lets the user
' tick rewards and save them. On load, VerificaPonto reads the balance row into _drBrinde and
' _dPontos, and VerificaPremio fills the grid from it or closes the form when no row was found.
' Marcar keeps _dPontos as a running balance while rows are ticked and unticked. F12 turns the
' ticked rows and the remaining balance into one SQL batch on the shared _oComando, and F9 closes
' without saving.
Imports Conexao
Imports Auxiliares.Publicas

Public Class FormPremio
    ''' <summary>
    ''' Set by the caller before the form loads; an empty or Nothing consumer code compares equal to
    ''' String.Empty in VB, so the queries then filter by client only.
    ''' </summary>
    Public _sNomeCliente As String
    Public _sCodCliente As String
    Public _sCodConsumidor As String
    Public _sNomeConsumidor As String
    Public _sUsuario As String
    ''' <summary>
    ''' Shared by every query; each method overwrites CommandText before running it.
    ''' </summary>
    Dim _oComando As New GenericCommand
    Dim _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' First TB_BRINDE row for the client, or Nothing if none matched; its IDE_BRINDE links every
    ''' inserted reward.
    ''' </summary>
    Dim _drBrinde As DataRow = Nothing
    ''' <summary>
    ''' Running balance: the stored points minus the points of the rewards ticked so far, and what
    ''' F12 writes back.
    ''' </summary>
    Dim _dPontos As Decimal

#Region "EVENTOS"
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ButtonF9_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the ticked rewards and the new balance in one batch; the form closes only if the batch
    ''' succeeds or the grid is empty.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bMark As Boolean = False
        Try
            ' Cleared so that an empty text afterwards means no row was ticked.
            _oComando.CommandText = String.Empty
            If PremioDataGridView.Rows.Count > 0 Then
                For iLinha As Integer = 0 To PremioDataGridView.Rows.Count - 1 Step 1
                    Dim row As DataGridViewRow = PremioDataGridView.Rows(iLinha)
                    If CBool(row.Cells("chk").Value) Then
                        bMark = True
                        ' One INSERT per ticked row; quotes are doubled for the SQL literals, and
                        ' the decimal comma becomes a dot, e.g. 12,50 is written as 12.50.
                        _oComando.CommandText &= _
                        "INSERT INTO TB_BRINDE_PREMIO( " & vbNewLine &
                        " IDE_BRINDE, " & vbNewLine &
                        " DTA_BRINDE_PREMIO, " & vbNewLine &
                        " COD_BRINDE_PREMIO, " & vbNewLine &
                        " DSC_OBSERVACAO, " & vbNewLine &
                        " QTD_PONTO_USADO) " & vbNewLine &
                        " VALUES( " & vbNewLine &
                        "" & _drBrinde("IDE_BRINDE") & " , " & vbNewLine &
                        " GETDATE(), " & vbNewLine &
                        "'" & Replace(Convert.ToString(row.Cells("CODIGO").Value), "'", "''") & "', " & vbNewLine &
                        "'Entregue Pelo Usuário " & Replace(_sUsuario, "'", "''") & "', " & vbNewLine &
                        "" & row.Cells("PONTOS").Value.ToString.Replace(",", ".") & ")" & vbNewLine
                    End If
                    row = Nothing
                Next
                ' The balance is written back only when at least one reward was ticked, so that an
                ' unchanged balance is not rewritten.
                If bMark Then
                    _oComando.CommandText &= " UPDATE TB_BRINDE SET " & vbNewLine &
                    " QTD_PONTO = " & _dPontos.ToString.Replace(",", ".") & vbNewLine &
                    " WHERE " & vbNewLine &
                    " COD_CLIENTE = '" & Replace(_sCodCliente, "'", "''") & "'" & vbNewLine
                    If Not _sCodConsumidor = String.Empty Then
                        _oComando.CommandText &= " AND COD_CONSUMIDOR ='" & Replace(_sCodConsumidor, "'", "''") & "' "
                    End If
                End If
                ' With rows shown but none ticked, nothing runs and the form stays open.
                If Not _oComando.CommandText = String.Empty Then
                    If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                        MessageBox.Show(Me, "Não Foi Possível Gravar Dados do Premio.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        Sair()
                    End If
                End If
            Else
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ButtonF12_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the grid's current row whichever column's content was clicked, not only the check
    ''' column.
    ''' </summary>
    Private Sub PremioDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles PremioDataGridView.CellContentClick
        Try
            If Not Marcar() Then e = Nothing
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Marcar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormPremio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando.Connection = GenericCommand.GenericConnection
            ' Must run first: VerificaPremio depends on the _drBrinde row that this call sets.
            VerificaPonto()
            VerificaPremio()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPremio_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "METODOS UTILITARIOS"
    ''' <summary>
    ''' Rebuilds the grid columns in the same order as the value arrays that VerificaPremio adds.
    ''' </summary>
    Private Sub Desenhar()
        Dim cCheck As New DataGridViewCheckBoxColumn
        Try
            cCheck.Name = "chk" : cCheck.HeaderText = ""
            cCheck.TrueValue = True : cCheck.FalseValue = False : cCheck.Width = 30
            ' Clearing first keeps repeated calls from adding the columns twice.
            If PremioDataGridView.ColumnCount > 0 Then
                PremioDataGridView.Rows.Clear()
                PremioDataGridView.Columns.Clear()
            End If
            With PremioDataGridView
                ' Later lookups use "CODIGO", "PONTOS" and "CHK"; they rely on the grid matching
                ' column names without regard to case.
                .Columns.Add("Codigo", "Código") : .Columns("Codigo").Visible = False
                .Columns.Add("Descricao", "Descrição") : .Columns("Descricao").Width = 250
                .Columns.Add("Pontos", "Pontos") : .Columns("Pontos").Width = 80
                .Columns.Add(cCheck)
            End With
        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the current row against _dPontos and returns True only if the tick changed, so the
    ''' label is refreshed only then.
    ''' </summary>
    Private Function Marcar() As Boolean
        Dim iRow As Integer = -1
        Try
            Marcar = False
            If PremioDataGridView.Rows.Count > 0 Then
                iRow = PremioDataGridView.CurrentRow.Index
                If iRow >= 0 Then
                    Dim row As DataGridViewRow = PremioDataGridView.Rows(iRow)
                    ' Unticking gives the reward's points back to the balance.
                    If CBool(row.Cells("CHK").Value) = True Then
                        _dPontos += row.Cells("PONTOS").Value
                        row.Cells("CHK").Value = False
                        Marcar = True
                    Else
                        ' A tick is allowed only if the balance covers it: with a balance of 100,
                        ' a 40-point reward leaves 60, and a 70-point reward is then refused with
                        ' nothing changed.
                        If _dPontos >= row.Cells("PONTOS").Value Then
                            row.Cells("CHK").Value = True
                            _dPontos -= row.Cells("PONTOS").Value
                            Marcar = True
                        Else
                            Marcar = False
                        End If
                    End If
                    row = Nothing
                End If
            End If
            If Marcar Then
                LabelMsg.Text = "Você Possui " & objAUX.FormatDec(_dPontos, 2, True) & " Ponto(s)."
            End If
        Catch ex As Exception
            Throw New Exception("Erro Marcar" & vbNewLine & ex.Message)
        End Try
    End Function
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the balance and, if a row exists, shows it with the client and consumer names; on no
    ''' row or a failed read, _drBrinde stays Nothing.
    ''' </summary>
    Private Sub VerificaPonto()
        Dim dtBrinde As New DataTable
        Try
            _oComando.CommandText = " SELECT " & _
            " IDE_BRINDE, " & _
            " ISNULL(QTD_PONTO,0) AS QTD_PONTO " & _
            " FROM TB_BRINDE " & _
            " WHERE " & _
            " COD_CLIENTE = '" & Replace(_sCodCliente, "'", "''") & "' "
            If _sCodConsumidor <> String.Empty Then
                _oComando.CommandText &= " AND COD_CONSUMIDOR = '" & Replace(_sCodConsumidor, "'", "''") & "'"
            End If
            If _oAdo.GenericReadSql(dtBrinde, _oComando, "Brinde", Nothing, True) Then
                If dtBrinde.Rows.Count > 0 Then
                    _drBrinde = dtBrinde.Rows(0)
                    ' NULL points were already mapped to 0 by the query.
                    _dPontos = _drBrinde("QTD_PONTO")
                    LabelMsg.Text = "Você Possui " & objAUX.FormatDec(_drBrinde("QTD_PONTO"), 2, True) & " Ponto(s)."
                    LabelCliente.Text = _sNomeCliente
                    If _sNomeConsumidor <> String.Empty Then
                        LabelConsumidor.Text = _sNomeConsumidor
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaPonto" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the grid with the rewards whose cost does not exceed the stored points, or closes the
    ''' form when there is no balance row.
    ''' </summary>
    Private Sub VerificaPremio()
        Dim dtBrinde As New DataTable
        Try
            If _drBrinde IsNot Nothing Then
                ' The limit is the balance stored at load time; later ticks are limited by Marcar
                ' against _dPontos instead.
                _oComando.CommandText = " SELECT " & vbNewLine & _
                " COD_MILHAGEM_PREMIO," & vbNewLine & _
                " DSC_MILHAGEM_PREMIO," & vbNewLine & _
                " ISNULL(QTD_MILHAGEM_PREMIO,0) AS QTD_MILHAGEM_PREMIO" & vbNewLine & _
                " FROM TB_MILHAGEM_PREMIO" & vbNewLine & _
                " WHERE" & vbNewLine & _
                " QTD_MILHAGEM_PREMIO <=" & _drBrinde("QTD_PONTO").ToString.Replace(",", ".") & vbNewLine
                If _oAdo.GenericReadSql(dtBrinde, _oComando, "Premio", Nothing, True) Then
                    If dtBrinde.Rows.Count > 0 Then
                        Desenhar()
                        For iLinha As Integer = 0 To dtBrinde.Rows.Count - 1 Step 1
                            Dim row As DataRow = dtBrinde.Rows(iLinha)
                            PremioDataGridView.Rows.Add(New Object() {row("COD_MILHAGEM_PREMIO"), row("DSC_MILHAGEM_PREMIO"), row("QTD_MILHAGEM_PREMIO"), False})
                            row = Nothing
                        Next
                    End If
                End If
            Else
                Sair()
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaPremio" & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Key values 120 and 123 are F9 and F12, so the keys run the same code as the buttons.
    ''' </summary>
    Private Sub FormPremio_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case 120
                    F9Button_Click(sender, New EventArgs)
                Case 123
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPremio_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The rewards are ticked by code alone (Marcar): no cell opens an editing box.
    ''' </summary>
    Private Sub PremioDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles PremioDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

    Private Sub PremioDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles PremioDataGridView.KeyDown
        Try
            If PremioDataGridView.Rows.Count > 0 AndAlso e.KeyCode = Keys.Space Then
                ' Marks Space as handled and toggles through Marcar, so that the balance check
                ' applies to keyboard ticks too.
                e.Handled = True
                If Not Marcar() Then e = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PremioDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
