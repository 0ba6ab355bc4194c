' Lets the user edit the components of one kit product (_sCodPrd): each component is a row holding
' a code, a description, a quantity and a price. On load, the grid is filled from the database for
' the current store, and the codes it holds are saved as a snapshot in _sTabela. New components
' are found with the product box, checked in the quantity box, and added only to the grid. F9 or
' F12 compares the grid against the snapshot and, once the user confirms, writes the new rows for
' every store in _arrLoja. F8 deletes the marked rows from the database at once. Every write is
' sent as one batch of SQL text and logged through GravaOcor.
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Public Class FormKit001

    ''' <summary>
    ''' Concatenated component codes as last read from, or written to, the database. Verifica
    ''' compares it with _sTela to decide whether anything needs saving.
    ''' </summary>
    Private _sTabela As String = String.Empty
    Private _sTela As String = String.Empty
    ''' <summary>
    ''' Kit rows loaded from the database by Inicio. An empty table sends Verifica to Inserir
    ''' instead of Atualizar, and VerTabela(..., True) uses it to tell saved rows from rows added
    ''' only to the grid.
    ''' </summary>
    Private _dtKit As New DataTable
    ''' <summary>
    ''' Result of the last product search. InsertData only adds a row while this is not Nothing, and
    ''' it replaces it with a new empty table after each added row.
    ''' </summary>
    Private _dtAux As New DataTable
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _oBrowser As New FormbrowsePrd
    ''' <summary>
    ''' Kit product code used by every query and statement built here, so it must be set before Load
    ''' runs.
    ''' </summary>
    Public _sCodPrd As String = String.Empty
    ''' <summary>
    ''' Set on closing to whether the grid holds at least one row.
    ''' </summary>
    Public _bKit As Boolean = False
    Private _bUnidade As Boolean = False
    ''' <summary>
    ''' Product row chosen by the last search. QtdTextBox_KeyDown reads its unit, code, description
    ''' and price, and does nothing while it is Nothing.
    ''' </summary>
    Private _drPesquisa As DataRow = Nothing
    Private _oMsg As New FrmShowAlert
    Private _oData As New Data
    ''' <summary>
    ''' Store codes that every insert, delete and log entry is repeated for. If it is still empty at
    ''' Load, it gets the current store.
    ''' </summary>
    Public _arrLoja As New ArrayList
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            If F5Button.Enabled Then
                F5Button.Select()
                F5Button.Enabled = False
                ' Toggles only the current row's mark.
                Marcar(False)
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F5Button.Enabled = True
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                ' Sets every row's mark, to the opposite of the first row's mark.
                Marcar(True)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F6Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every marked row from every store in _arrLoja in one batch, then logs the change and
    ''' reloads the grid from the database, keeping the unmarked rows not saved yet.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Dim dta As New DataTable
        Dim sBuffer As String = String.Empty
        Dim arrNovos As New ArrayList
        Try
            If F8Button.Enabled Then
                F8Button.Select()
                F8Button.Enabled = False
                _oComando.CommandText = String.Empty
                ' One pass both queues the deletes for the marked rows and saves the unmarked rows
                ' that are only in the grid. Those rows would otherwise be lost when Inicio clears
                ' and reloads the grid.
                For i As Integer = 0 To ProdDataGridView.RowCount - 1
                    ' A row that is marked but was never saved is neither kept nor deleted from
                    ' any table, so it simply disappears from the grid after the reload.
                    If Not ProdDataGridView.Rows(i).Cells("MarcaR").Value AndAlso Not VerTabela(Trim(ProdDataGridView.Rows(i).Cells("codigo").Value), True) Then
                        ' The values are in the grid's column order (CODIGO, DESCRICAO, QTD,
                        ' VALOR), so Rows.Add below puts them back in the same cells and leaves
                        ' MARCAR empty.
                        arrNovos.Add(New Object() {ProdDataGridView.Rows(i).Cells("CODIGO").Value, ProdDataGridView.Rows(i).Cells("DESCRICAO").Value, ProdDataGridView.Rows(i).Cells("QTD").Value, ProdDataGridView.Rows(i).Cells("VALOR").Value})
                    End If
                    If ProdDataGridView.Rows(i).Cells("MarcaR").Value Then
                        For J As Integer = 0 To _arrLoja.Count - 1
                            ' One delete per store. With two stores and one marked row, the batch
                            ' holds two deletes, each followed by the text that
                            ' CommandProduto.Deletado returns.
                            _oComando.CommandText &= " delete tb_kit  where  cod_kit = '" & SqlTexto(_sCodPrd) & "' and  cod_produto = '" & SqlTexto(Trim(ProdDataGridView.Rows(i).Cells("codigo").Value)) & "'  AND  COD_LOJA = '" & SqlTexto(_arrLoja(J)) & " '"
                            _oComando.CommandText += CommandProduto.Deletado(_sCodPrd, "K", Trim(ProdDataGridView.Rows(i).Cells("codigo").Value), _arrLoja(J), i, "Produto KIT")
                        Next
                        sBuffer &= " Deletou Produto do Kit:  Codigo: " & Trim(ProdDataGridView.Rows(i).Cells("codigo").Value) & " Quantidade: " & ProdDataGridView.Rows(i).Cells("qtd").Value.Replace(",", ".") & Space(1)
                    End If
                Next i
                ' With nothing marked, the command stays empty and execution goes straight to the
                ' Else branch, which just reloads the grid.
                If _oComando.CommandText <> String.Empty AndAlso Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    MessageBox.Show(Me, "Não Foi Possível Deletar Produto!", "ATENÇÃO", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If sBuffer <> String.Empty Then GravaOcor(sBuffer)
                    ' Inicio resets _sTabela from the database rows before the unsaved rows are
                    ' added back, so Verifica still sees those rows as pending changes.
                    Inicio()
                    For Each oNovo As Object() In arrNovos
                        ProdDataGridView.Rows.Add(oNovo)
                    Next
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F8Button.Enabled = True
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                ' Verifica saves only after the user confirms. Inicio then reloads, so the grid
                ' shows what is actually stored before the form closes.
                Verifica()
                Inicio()
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                ' Same sequence as F9: save if confirmed, reload, close.
                Verifica()
                Inicio()
                Sair()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub ProdDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ProdDataGridView.CellContentClick
        Try
            ' Clicking the content of any cell toggles the mark of the current row.
            Marcar(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used when the kit already has saved rows: only grid rows whose code is not in _dtKit are
    ''' inserted. Rows that are already saved are left as they are, so a changed quantity on such a
    ''' row is not written.
    ''' </summary>
    Private Sub Atualizar()
        Dim sBuffer As String = String.Empty
        Try
            _oComando.CommandText = String.Empty
            For ct As Integer = 0 To ProdDataGridView.RowCount - 1
                ' Each new row produces one IF NOT EXISTS ... BEGIN INSERT ... END block per
                ' store. This means a store that already has the component is skipped instead of
                ' getting a duplicate.
                If Not VerTabela(Trim(ProdDataGridView.Rows(ct).Cells("codigo").Value), True) Then
                    For J As Integer = 0 To _arrLoja.Count - 1
                        _oComando.CommandText += " IF NOT EXISTS(SELECT COD_KIT FROM TB_KIT  WHERE  COD_PRODUTO = '" & SqlTexto(Trim(ProdDataGridView.Rows(ct).Cells("codigo").Value)) & "'" &
                            " AND  COD_KIT = '" & SqlTexto(_sCodPrd) & "' AND  COD_LOJA = '" & SqlTexto(Trim(_arrLoja(J))) & "')" & vbCrLf & " BEGIN " & vbCrLf
                        ' The quantity goes into the SQL as a number, with the decimal comma
                        ' turned into a point. For example, "2,500" is written as 2.500.
                        _oComando.CommandText &= " INSERT INTO TB_KIT( " & " COD_KIT, " & " COD_PRODUTO, " & " QTA_PEDIDO, " & " COD_LOJA, " & " DTA_ULT_ALTERACAO ) VALUES( " & " '" & SqlTexto(_sCodPrd) & "', " & " '" & SqlTexto(Trim(ProdDataGridView.Rows(ct).Cells("codigo").Value)) & "', " & " " & ProdDataGridView.Rows(ct).Cells("qtd").Value.Replace(",", ".") & ", " & " '" & SqlTexto(Trim(_arrLoja(J))) & "', " & " GETDATE())" & vbCrLf
                        _oComando.CommandText += " END " & vbCrLf
                    Next
                    sBuffer &= " Inseriu Produto Kit: "
                    sBuffer &= " Codigo: " & Trim(ProdDataGridView.Rows(ct).Cells("codigo").Value) & " Quantidade: " & ProdDataGridView.Rows(ct).Cells("qtd").Value.Replace(",", ".") & Space(1)
                End If
            Next ct
            ' The Else branch is also reached when no new row produced a statement.
            If _oComando.CommandText <> String.Empty AndAlso Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                MessageBox.Show(Me, "Não Foi Possível Gravar Alterações !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                GravaOcor(sBuffer)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Atualizar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormKit001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            'Se Tem Pelo Menos Um Kit Então Grava
            If ProdDataGridView.Rows.Count > 0 Then
                _bKit = True
            Else
                _bKit = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub FormKit001_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Letters are turned to upper case before the focused control receives them.
            If Char.IsLetter(e.KeyChar) = True Then e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub FormKit001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The grid columns must exist before Inicio adds rows by column name.
            MontaGrid()
            _oComando = New GenericCommand
            ' The command is recreated and bound to the shared connection before the first query
            ' in Inicio.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            Inicio()
            LerDados(_sTabela)
            ProdutoTextBox.Select()
            QtdTextBox.Text = "0,000"
            QtdTextBox.Enabled = False
            ' Inicio reads only the current store (sCodLoja), so this default only affects the
            ' later writes and log entries.
            If _arrLoja.Count = 0 Then _arrLoja.Add(Almevik.ProPublicas.sCodLoja)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormKit001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Inicio()
        Try
            ' Loads the kit's rows for the current store only, even when _arrLoja lists more
            ' stores.
            _oComando.CommandText = Almevik.StringConexao.Kit(_sCodPrd, Almevik.ProPublicas.sCodLoja)
            _dtKit = New DataTable
            ' Clearing the grid here drops any row that was added but not saved. F8 works around
            ' this by keeping those rows itself.
            ProdDataGridView.Rows.Clear()
            If _oAdo.GenericReadSql(_dtKit, _oComando, "KIT") Then
                For i As Integer = 0 To _dtKit.Rows.Count - 1
                    ' InsertData is called with bLimpa left at True, so loading also clears both
                    ' text boxes and moves focus to the product box.
                    InsertData(_dtKit.Rows(i)("cod_produto"), _dtKit.Rows(i)("dsc_produto").ToString, Auxiliares.Publicas.objAUX.FormatDec(_dtKit.Rows(i)("qta_pedido"), 3), Auxiliares.Publicas.objAUX.FormatDec(_dtKit.Rows(i)("valor_VENDA"), 2))
                Next
            End If
            ' Takes a new snapshot, so a freshly loaded grid counts as unchanged.
            LerDados(_sTabela)
        Catch ex As Exception
            Throw New Exception("Erro Inicio" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used when the kit has no saved rows: every grid row is inserted for every store. For
    ''' example, three rows and two stores give six guarded insert blocks in one batch.
    ''' </summary>
    Private Sub Inserir()
        Dim sBuffer As String = String.Empty
        Try
            _oComando.CommandText = String.Empty
            ' An empty grid sends no SQL and shows a message instead.
            If ProdDataGridView.RowCount >= 1 Then
                sBuffer &= " Inseriu Produto Kit: "
                For i As Integer = 0 To ProdDataGridView.RowCount - 1
                    For J As Integer = 0 To _arrLoja.Count - 1
                        _oComando.CommandText += " IF NOT EXISTS(SELECT COD_KIT FROM TB_KIT  WHERE  COD_PRODUTO = '" & SqlTexto(Trim(ProdDataGridView.Rows(i).Cells("codigo").Value)) & "'" &
                            " AND  COD_KIT = '" & SqlTexto(_sCodPrd) & "' AND  COD_LOJA = '" & SqlTexto(Trim(_arrLoja(J))) & "')" & vbCrLf & " BEGIN " & vbCrLf
                        _oComando.CommandText &= " INSERT INTO TB_KIT( " & " COD_KIT, " & " COD_PRODUTO, " & " QTA_PEDIDO, " & " COD_LOJA, " & " DTA_ULT_ALTERACAO) VALUES( " & " '" & SqlTexto(_sCodPrd) & "', " & " '" & SqlTexto(Trim(ProdDataGridView.Rows(i).Cells("codigo").Value)) & "', " & " " & ProdDataGridView.Rows(i).Cells("qtd").Value.Replace(",", ".") & ", " & " '" & SqlTexto(Trim(_arrLoja(J))) & "', " & " GETDATE())" & vbCrLf
                        _oComando.CommandText += " END " & vbCrLf
                    Next J
                    sBuffer &= " Codigo: " & Trim(ProdDataGridView.Rows(i).Cells("codigo").Value) & " Quantidade: " & ProdDataGridView.Rows(i).Cells("qtd").Value.Replace(",", ".") & Space(1)
                Next
                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    MessageBox.Show(Me, "Não Foi Possível Inserir Produto No Kit!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If sBuffer <> String.Empty Then GravaOcor(sBuffer)
                End If
            Else
                MessageBox.Show(Me, "Não Existe Produto a Ser Inserido No Kit!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw New Exception("Erro Inserir" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub InsertData(ByVal sCodigo As String, ByVal sDescricao As String, ByVal dQta As Decimal, ByVal dValor As Decimal, Optional ByVal bLimpa As Boolean = True)
        Try
            ' The search table must not be Nothing, otherwise the row is not added. Because bLimpa
            ' replaces it with a new, non-Nothing table, later calls still pass this check.
            If Not _dtAux Is Nothing Then
                ' Both the quantity and the value are shown with three decimals.
                ProdDataGridView.Rows.Add(sCodigo, sDescricao, Publicas.objAUX.FormatDec(dQta.ToString, 3, True), Publicas.objAUX.FormatDec(dValor.ToString, 3, True))
                If bLimpa Then
                    _dtAux = New DataTable
                    ProdutoTextBox.Text = String.Empty
                    QtdTextBox.Text = String.Empty
                    ProdutoTextBox.Select()
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro InsertData" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same text once for each store in _arrLoja. The result is that of the last
    ''' Registra_Ocor call. An exception inside is rethrown with a prefix.
    ''' </summary>
    Private Function GravaOcor(ByVal sOcorrencia As String) As Boolean
        Try
            GravaOcor = False
            If Not GravaOcor Then
                ' When there is more than one store, the entry is tagged with the company's store
                ' code, so each store's log shows that the change was made for several stores.
                If _arrLoja.Count > 1 Then sOcorrencia &= " Multiloja (" & Publicas.drEmpresa("COD_LOJA").ToString & ") "
                For i As Integer = 0 To _arrLoja.Count - 1
                    GravaOcor = Conexao.Util.Registra_Ocor(sOcorrencia, _oData.DToST(CDate(Publicas.drEmpresa("dta_faturamento")), False), _arrLoja(i), "P", _sCodPrd, Almevik.ProPublicas.sUser, Nothing)
                Next
            End If
        Catch ex As Exception
            Throw New Exception("GravaOcor" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the code snapshot by joining every CODIGO cell with no separator. For example, rows
    ''' "001" and "002" give "001002". The snapshot reflects only which codes are present and in
    ''' what order, not their quantities.
    ''' </summary>
    Private Sub LerDados(ByRef sArmazena As String)
        Try
            sArmazena = String.Empty
            If ProdDataGridView.RowCount > 0 Then
                For i As Integer = 0 To ProdDataGridView.RowCount - 1
                    sArmazena &= ProdDataGridView.Rows(i).Cells("CODIGO").Value
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With bTodos False, only the current row is toggled. With bTodos True, every row gets the
    ''' opposite of row 0's mark: if the first row is checked, all rows become unchecked.
    ''' </summary>
    Private Sub Marcar(ByVal bTodos As Boolean)
        Dim bMarca As Boolean = False
        Dim iRow As Integer = -1
        Try
            If ProdDataGridView.Rows.Count > 0 Then
                iRow = ProdDataGridView.CurrentRow.Index
                If Not bTodos Then
                    If iRow >= 0 Then ProdDataGridView.Rows(iRow).Cells("marcar").Value = Not ProdDataGridView.Rows(iRow).Cells("marcar").Value
                Else
                    If ProdDataGridView.RowCount >= 1 Then bMarca = Not ProdDataGridView.Rows(0).Cells("marcar").Value
                    For i As Integer = 0 To ProdDataGridView.RowCount - 1
                        ProdDataGridView.Rows(i).Cells("marcar").Value = bMarca
                    Next
                End If
                ProdDataGridView.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The column names set here are the keys that every other method uses to look up cells. MARCAR
    ''' is the only editable checkbox column, with True and False as its checked and unchecked
    ''' values.
    ''' </summary>
    Private Sub MontaGrid()
        Try
            Dim DGVCmc As New DataGridViewCheckBoxColumn
            ProdDataGridView.Columns.Add("CODIGO", "Código")
            ProdDataGridView.Columns("CODIGO").Width = 100
            ProdDataGridView.Columns.Add("DESCRICAO", "Descrição")
            ProdDataGridView.Columns("DESCRICAO").Width = 200
            ProdDataGridView.Columns.Add("QTD", "QTD.")
            ProdDataGridView.Columns("QTD").Width = 80
            ProdDataGridView.Columns("QTD").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdDataGridView.Columns.Add("VALOR", "Valor")
            ProdDataGridView.Columns("VALOR").Width = 80
            ProdDataGridView.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            DGVCmc.Name = "MARCAR"
            DGVCmc.HeaderText = ""
            DGVCmc.TrueValue = True
            DGVCmc.FalseValue = False
            DGVCmc.Width = 25
            DGVCmc.ReadOnly = False
            ProdDataGridView.Columns.Add(DGVCmc)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Sair()
        Try
            ' Closing raises FormClosing, which sets _bKit.
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Sair" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL literal. For example, D'AGUA
    ''' becomes D''AGUA. Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlTexto(ByVal oValor As Object) As String
        Return Convert.ToString(oValor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Saves only when the current codes differ from _sTabela and the user answers Yes; the default
    ''' button is No. It chooses Inserir when no kit rows were loaded and Atualizar otherwise, then
    ''' takes a new snapshot. Errors are shown here, not rethrown, so F9 and F12 go on to reload and
    ''' close.
    ''' </summary>
    Private Sub Verifica()
        Try
            LerDados(_sTela)
            If _sTabela <> _sTela Then
                If MessageBox.Show(Me, "Confirma Alterações ?", "Atenção",
                                     MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) =
                                         System.Windows.Forms.DialogResult.Yes Then
                    If _dtKit.Rows.Count = 0 Then
                        Inserir()
                    Else
                        Atualizar()
                    End If
                    LerDados(_sTabela)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With bTabela True, looks for the code among the saved kit rows in _dtKit. With bTabela
    ''' False, looks among the codes currently in the grid. Returns True on the first match found,
    ''' and False when there is no match.
    ''' </summary>
    Private Function VerTabela(ByVal sCod As String, ByVal bTabela As Boolean)
        Try
            VerTabela = False
            If bTabela Then
                For i As Integer = 0 To _dtKit.Rows.Count - 1
                    If _dtKit.Rows(i)("COD_PRODUTO") = sCod Then
                        VerTabela = True
                        Exit For
                    End If
                Next
            Else
                For i As Integer = 0 To ProdDataGridView.RowCount - 1
                    If ProdDataGridView.Rows(i).Cells("CODIGO").Value = sCod Then VerTabela = True
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerTabela" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Sub ProdDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ProdutoTextBox.Select()
                    ' Stops the grid from handling Enter itself, so Enter only sends focus back to
                    ' the product box.
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so these keys fire from any control, including both text boxes. Space
    ''' in the grid toggles the mark just like F5.
    ''' </summary>
    Private Sub FormKit001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F5
                    F5Button_Click(sender, New EventArgs)
                Case Keys.Space
                    If ProdDataGridView.Focused Then F5Button_Click(sender, New EventArgs)
                Case Keys.F6
                    F6Button_Click(sender, New EventArgs)
                Case Keys.F8
                    F8Button_Click(sender, New EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                ' F7, F10 and F11 are matched here but do nothing.
                Case Keys.F7
                Case Keys.F10
                Case Keys.F11
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormKit001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ProdutoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoTextBox.KeyDown
        Dim bVal As Boolean = True
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    _drPesquisa = Nothing
                    ' An empty search text is allowed, but only after the user confirms that the
                    ' search may be slow.
                    If Trim(ProdutoTextBox.Text) = String.Empty Then
                        If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar," & vbCrLf &
                                           "             Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            bVal = False
                        End If
                    End If
                    If bVal Then
                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Aguarde..."
                        _oMsg.Show(Me)
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        ' Searches products of the current store that match the typed text. The
                        ' parameter list is cleared because the same command object is reused by
                        ' every query.
                        _oComando.CommandText = Almevik.StringConexao.RecProduto(ProPublicas.sCodLoja, ProdutoTextBox.Text, False, String.Empty, String.Empty, String.Empty)
                        _oComando.Parameters.Clear()
                        _dtAux = New DataTable
                        If _oAdo.GenericReadSql(_dtAux, _oComando, "Produto") Then
                            ' Several matches open the browser for the user to pick one, a single
                            ' match is taken directly, and no match leaves _drPesquisa as Nothing.
                            If _dtAux.Rows.Count > 1 Then
                                _drPesquisa = _oBrowser.BrowseTable(_dtAux, "Produtos", "P")

                            ElseIf _dtAux.Rows.Count = 1 Then
                                _drPesquisa = _dtAux.Rows(0)
                            End If
                        Else
                            ProdutoTextBox.Text = String.Empty
                            ProdutoTextBox.Select()
                        End If
                        ' The wait message is closed here before any dialog is shown, and again in
                        ' Finally in case an exception skipped this line.
                        Auxiliares.Auxiliar.FechaShow(_oMsg)
                        If Not _drPesquisa Is Nothing Then
                            ' A product already in the grid cannot be added twice. Quantity entry
                            ' is only enabled for a product that is not yet in the kit.
                            If Not VerTabela(Trim(_drPesquisa("COD_PRODUTO")), False) Then

                                ProdutoTextBox.Text = _drPesquisa("DSC_PRODUTO")
                                QtdTextBox.Enabled = True

                                QtdTextBox.Select()
                                QtdTextBox.SelectAll()
                            Else
                                MessageBox.Show(Me, "Já Existe Esse Produto no Kit.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                ProdutoTextBox.Select()
                                ProdutoTextBox.Text = String.Empty
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub QtdTextBox_GotFocus(sender As Object, e As EventArgs) Handles QtdTextBox.GotFocus
        Try
            QtdTextBox.SelectAll()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub QtdTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles QtdTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                _bUnidade = False
                If Not _drPesquisa Is Nothing Then
                    ' Both sides drop the thousands points. The left side then turns the decimal
                    ' comma into a point, while Val on the right stops at the comma. For "2,000",
                    ' both sides give 2, so a whole quantity passes. For "2,500", they give 2.5
                    ' and 2, so the quantity is refused for unit UN.
                    If Trim(_drPesquisa("COD_UNIDADE").ToString) = "UN" AndAlso Val(QtdTextBox.Text.Replace(".", "").Replace(",", ".")) = Val(QtdTextBox.Text.Replace(".", "")) Then
                        _bUnidade = True
                    ElseIf Trim(_drPesquisa("COD_UNIDADE").ToString) = "UN" AndAlso Val(QtdTextBox.Text.Replace(".", "").Replace(",", ".")) <> Val(QtdTextBox.Text.Replace(".", "")) Then
                        _bUnidade = False
                    Else
                        _bUnidade = True
                    End If
                    ' A zero or negative quantity is refused for every unit.
                    If _bUnidade AndAlso Val(QtdTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                        InsertData(_drPesquisa("cod_produto").ToString, _drPesquisa("dsc_produto").ToString, Val(QtdTextBox.Text.Replace(".", "").Replace(",", ".")), Val(_drPesquisa("valor_venda")), True)
                        QtdTextBox.Enabled = False
                        ProdutoTextBox.Select()
                    Else
                        MessageBox.Show(Me, "Quantidade Inválida.")
                        ' A refused quantity is reset to zero, formatted with the configured
                        ' number of quantity decimals, and selected so the user can type over it.
                        QtdTextBox.Text = Publicas.objAUX.FormatDec("0,00", Almevik.ProPublicas.iCasasQtd, True)
                        QtdTextBox.SelectAll()
                        QtdTextBox.Select()
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub QtdTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles QtdTextBox.KeyPress
        Try
            ' Every keystroke in the quantity box goes through FormatVal.Valor with the configured
            ' number of quantity decimals.
            FormatVal.Valor(e, QtdTextBox, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub QtdTextBox_Validated(sender As Object, e As EventArgs) Handles QtdTextBox.Validated
        Try
            ' On leaving the box, the same helper is called again with no key event and the flag
            ' set to True.
            FormatVal.Valor(Nothing, QtdTextBox, True, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
