' Looks up one product's stock in every store and lists the other stores in a grid, where the user
' types a requested quantity; F12 then records a store-transfer request for each row with a
' positive quantity. Inicio connects, reads the PegaQtd result for _sCodBarra into _dtPesquisa,
' then LimpaForm, Desenhar and Preenche rebuild the grid, holding back the current store's row and
' keeping its stock in _dEst. GravaPedido walks the rows, calling InsertTrans to write and re-read
' a transfer header (kept in _drTrans), then InsertTransProd to write the product line, deleting
' the header when that second step fails. Grid key, cell and selection handlers edit the request
' column, index 9, guided by the _bSol and _bPri flags.
Imports Auxiliares.Publicas

Public Class FormEstOnl

    Public _sCodBarra As String = String.Empty
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    Private _dtPesquisa As New DataTable
    Private _strDados As New Conexao.Util.Server
    Private _oPro As New ProPublicas
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Transfer header row read back by InsertTrans; InsertTransProd takes the transfer number,
    ''' origin store and request date from it, and GravaPedido uses it to delete the header when the
    ''' product line fails.
    ''' </summary>
    Private _drTrans As DataRow
    ''' <summary>
    ''' Timestamp taken once per F12 press, so every header in one batch carries the same request
    ''' date, which InsertTrans also uses to find the header it just wrote.
    ''' </summary>
    Private _sDtAtual As New String(String.Empty)
    Private _sCodLoja As New String(String.Empty)
    ''' <summary>
    ''' True while the current cell is the request column, set by SelectionChanged and cleared on
    ''' leaving the cell; KeyPress edits the value only while it is set.
    ''' </summary>
    Private _bSol As Boolean
    ''' <summary>
    ''' Marks the first keystroke after entering the request cell, so that keystroke replaces the
    ''' old value instead of being added to it.
    ''' </summary>
    Private _bPri As Boolean
    ''' <summary>
    ''' Stock of the current store, taken from the row Preenche leaves out of the grid;
    ''' InsertTransProd writes it as both the previous and the current stock.
    ''' </summary>
    Private _dEst As Decimal = 0
    Private _oConexao = New Object

    ''' <summary>
    ''' Column positions for reading cells by index; they must follow the order in which Desenhar
    ''' adds the columns, so Solicitacao is 9, the index the grid handlers use. EMBALAGEM and PSICO
    ''' come after it, at 10 and 11, with no entry here.
    ''' </summary>
    Public Enum CamposGrid
        Codigo
        Descricao
        CODLOJA
        Loja
        Telefone
        VENDA
        PMU
        COMPRA
        Estoque
        Solicitacao
    End Enum

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Checking Enabled and disabling the button while it runs stops the F9 key from firing
            ' the same action again before the first call returns.
            If F9Button.Enabled Then
                F9Button.Focus()
                F9Button.Enabled = False
                Call Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub F11Button_Click(sender As Object, e As EventArgs) Handles F11Button.Click
        Try
            If F11Button.Enabled Then
                F11Button.Focus()
                F11Button.Enabled = False
                ' Reloads the stock from the database and rebuilds the grid, which throws away any
                ' quantities already typed.
                Call Inicio()
                Application.DoEvents()
                Refresh()
                F11Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' Taken before any row is written so the header insert and the header lookup in
                ' InsertTrans use the same value.
                _sDtAtual = _oData.DToST(Conexao.Util.PegaData, False)
                ' The form closes only when GravaPedido reports at least one product line saved;
                ' otherwise it stays open with the typed quantities.
                If GravaPedido() Then
                    Call Sair()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every column from scratch on each load; the order of the Add calls fixes the
    ''' indexes in CamposGrid and must match the order of the twelve values Preenche puts in each
    ''' row.
    ''' </summary>
    Private Sub Desenhar()
        Try
            ProdDataGridView.Rows.Clear()
            ProdDataGridView.Columns.Clear()
            Application.DoEvents()
            Refresh()

            ' Hidden columns still hold the prices, package quantity and control flag that
            ' InsertTransProd copies into the product line.
            With ProdDataGridView
                .Columns.Add("Codigo", "Código")
                .Columns("Codigo").Visible = False

                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Visible = False
                .Columns("Descricao").Width = 150

                .Columns.Add("CODLOJA", "Empresa")
                .Columns("CODLOJA").Visible = True
                .Columns("CODLOJA").Width = 70

                .Columns.Add("Loja", "Loja")
                .Columns("Loja").Width = 250

                .Columns.Add("Telefone", "Telefone")
                .Columns("Telefone").Width = 100

                .Columns.Add("VENDA", "VENDA")
                .Columns("VENDA").Visible = False
                .Columns("VENDA").ValueType = Type.GetType("Decimal")

                .Columns.Add("PMU", "PMU")
                .Columns("PMU").Visible = False
                .Columns("PMU").ValueType = Type.GetType("Decimal")

                .Columns.Add("COMPRA", "COMPRA")
                .Columns("COMPRA").Visible = False
                .Columns("COMPRA").ValueType = Type.GetType("Decimal")

                .Columns.Add("Estoque", "Estoque")
                .Columns("Estoque").ValueType = Type.GetType("Decimal")
                .Columns("Estoque").Width = 90
                .Columns("Estoque").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("Solicitacao", "Solicitação")
                .Columns("Solicitacao").ValueType = Type.GetType("Decimal")
                .Columns("Solicitacao").Width = 90
                .Columns("Solicitacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("EMBALAGEM", "EMBALAGEM")
                .Columns("EMBALAGEM").Visible = False
                .Columns("EMBALAGEM").ValueType = Type.GetType("Decimal")

                .Columns.Add("PSICO", "PSICO")
                .Columns("PSICO").Visible = False
                .Columns("PSICO").ValueType = Type.GetType("Decimal")

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the data on first display rather than in the constructor, so the connection and
    ''' messages happen with the window already on screen.
    ''' </summary>
    Private Sub FormEstOnl_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Inicio()
            Call objAUX.WinTop000(Me.Handle)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormEstOnl_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True once any row's product line is saved and never resets it, so a later failed row
    ''' does not undo the result; when a header cannot be created the function exits at once with
    ''' whatever value it already has.
    ''' </summary>
    Public Function GravaPedido() As Boolean
        Dim oDadosErro As String = String.Empty
        Try
            GravaPedido = False
            ' Every row with a request above zero gets its own header and product line, so three
            ' rows with quantities give three separate transfers, one per destination store.
            For x As Integer = 0 To ProdDataGridView.RowCount - 1
                If ProdDataGridView.Rows(x).Cells(CamposGrid.Solicitacao).Value > 0 Then
                    If ProdDataGridView.RowCount > 0 Then
                        ' InsertTrans clears _drTrans before writing, so a false return here
                        ' always leaves it Nothing and stops the whole loop, leaving rows not yet
                        ' reached unsaved.
                        If Not InsertTrans(x) Then
                            If _drTrans Is Nothing Then
                                MessageBox.Show("Transferência Não Concretizada  !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Function
                            End If
                        End If
                        If Not InsertTransProd(Me, x) Then
                            ' The failing insert text is saved before CommandText is replaced by
                            ' the delete, so the log entry shows the statement that failed.
                            oDadosErro = _oComando.CommandText
                            ' Removes the header just written for this row, so a failed product
                            ' line does not leave a transfer with no products.
                            _oComando.CommandText = StringConexao.DeleteTransLoja(ProPublicas.sCodLoja, _drTrans("NRO_TRANSLOJA"))
                            _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                            ' Records the transfer number, the failed statement, the batch
                            ' timestamp, the store, the product code and the user.
                            Call Conexao.Util.Registra_Ocor("Transferência " & _drTrans("NRO_TRANSLOJA") & " Não Adicionada ==> " & oDadosErro, _sDtAtual, ProPublicas.sCodLoja, "N", ProdDataGridView.Rows(x).Cells("CODIGO").Value, ProPublicas.sUser, Nothing)
                            MessageBox.Show(Me, "Produto Não Gravado na Transferência !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            GravaPedido = True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GravaPedido", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the connection succeeds, the stock query returns data and the grid is
    ''' rebuilt; on either failure it shows a message and closes the form through the F9 handler.
    ''' </summary>
    Private Function Inicio() As Boolean
        Dim _strDados As New Conexao.Util.Server
        Try
            Inicio = False
            ' Opens the connection into _oConexao, which is then given to the shared command used
            ' by every later query and insert on this form.
            If ProPublicas.VerDadosInicial(Me, _strDados, _oConexao, False, False, _sCodLoja) Then
                _oComando.Connection = _oConexao
                _oComando.CommandText = StringConexao.PegaQtd
                _oComando.Parameters.Clear()
                ' Parameters are cleared first because the shared command may still carry those of
                ' an earlier call.
                _oComando.Parameters.AddWithValue("@CODPRODUTO", _sCodBarra)
                _dtPesquisa = New DataTable
                If Not _oAdo.GenericReadSql(_dtPesquisa, _oComando) Then
                    MessageBox.Show("Produto Não Localizado ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    F9Button_Click(New Object, New EventArgs)
                Else
                    ' Clearing the form also drops any header kept from an earlier save and resets
                    ' both edit flags before the grid is refilled.
                    Call LimpaForm()
                    Call Desenhar()
                    Call Preenche()
                    Inicio = True
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco Remoto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                F9Button_Click(New Object, New EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Inicio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Writes a pending transfer header (flag P) from the current store to the row's store, then
    ''' reads it back to get its number. Returns True only when that read finds exactly one match,
    ''' so zero or two matching headers count as failure.
    ''' </summary>
    Private Function InsertTrans(iRow As Integer) As Boolean
        Dim dtTransLoja As New DataTable
        Try
            InsertTrans = False
            ' Cleared first so a failed insert or read can never leave the previous row's header
            ' here.
            _drTrans = Nothing
            _oComando.CommandText = StringConexao.InsertTrans
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJAORIGEM", ProPublicas.sCodLoja)
                .AddWithValue("@CODLOJADESTINO", ProdDataGridView.Rows(iRow).Cells("CODLOJA").Value)
                .AddWithValue("@DTAPEDIDO", _sDtAtual)
                .AddWithValue("@DTAATENDIDO", System.DBNull.Value)
                .AddWithValue("@DTARECEBIDO", System.DBNull.Value)
                .AddWithValue("@CODUSUARIOPEDIDO", ProPublicas.sUser)
                .AddWithValue("@CODUSUARIOATENDIDO", System.DBNull.Value)
                .AddWithValue("@CODUSUARIORECEBIDO", System.DBNull.Value)
                .AddWithValue("@CODENTREGADO", System.DBNull.Value)
                .AddWithValue("@DSCOBSERVACAO", System.DBNull.Value)
                .AddWithValue("@FLAGTRANSLOJA", "P")
            End With
            ' The read below reuses the parameters of the insert, since they are not cleared, so
            ' @CODLOJADESTINO, @DTAPEDIDO and @CODUSUARIOPEDIDO pick out the header just written.
            If _oAdo.GenericExecSqlNonQuery(_oComando) Then
                _oComando.CommandText = StringConexao.Trans(True)
                ' The ORDER BY is removed so the extra conditions land in the filter and not after
                ' the sort, then it is added back at the end; the base text must already hold a
                ' WHERE clause for the appended AND to be valid.
                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY DTA_PEDIDO ", "")
                _oComando.CommandText &= " AND COD_LOJA_DESTINO =@CODLOJADESTINO AND  DTA_PEDIDO = @DTAPEDIDO AND  COD_USUARIO_PEDIDO = @CODUSUARIOPEDIDO  "
                _oComando.CommandText &= " ORDER BY DTA_PEDIDO "
                If _oAdo.GenericReadSql(dtTransLoja, _oComando) Then
                    ' Any count other than one leaves _drTrans Nothing, which the return line
                    ' turns into False.
                    If dtTransLoja.Rows.Count = 1 Then
                        _drTrans = dtTransLoja.Rows(0)
                    End If
                End If
            End If
            InsertTrans = Not _drTrans Is Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro InsertTrans", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Writes the product line of the current header for one grid row, flagging whether the product
    ''' had no other movement on the store's billing date. Needs _drTrans from a successful
    ''' InsertTrans, because the transfer number, origin store and movement date come from it.
    ''' </summary>
    Private Function InsertTransProd(wTela As IWin32Window, iRow As Integer) As Boolean
        Dim _sPrimeiro As New String(String.Empty)
        Dim _sDtaInicial As New String(String.Empty)
        Dim _sDtaFinal As New String(String.Empty)
        Dim dtProduto As New DataTable
        Dim _strDados As New Conexao.Util.Server
        Dim _oConexao = New Object
        Try
            ' drEmpresa supplies the billing date below, so the store data is loaded here when it
            ' is not yet present.
            If drEmpresa Is Nothing Then ProPublicas.VerDadosInicial(wTela, _strDados, _oConexao, False, False, ProPublicas.sCodLoja)
            ' Builds one whole day around the billing date, from 00:00:00 to 23:59:59, for the
            ' first-movement check.
            _sDtaFinal = _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))) & " 23:59:59"
            _sDtaInicial = _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))) & " 00:00:00"
            _oComando.CommandText = StringConexao.VerificaPrimeiro(ProPublicas.sCodLoja, Trim(ProdDataGridView.Rows(iRow).Cells("CODIGO").Value), _sDtaInicial, _sDtaFinal)
            ' Starts as first movement (S) and turns to N when the check returns any row for this
            ' product, store and day; a failed read keeps S.
            _sPrimeiro = "S"
            If _oAdo.GenericReadSql(dtProduto, _oComando) Then
                If dtProduto.Rows.Count > 0 Then
                    _sPrimeiro = "N"
                End If
            End If
            InsertTransProd = False
            _oComando.CommandText = StringConexao.InserirTransLojaProd
            With _oComando.Parameters
                .Clear()
                ' The parameters are cleared above because the shared command still holds the
                ' header parameters from InsertTrans.
                .AddWithValue("@NROTRANSLOJA", _drTrans("NRO_TRANSLOJA"))
                .AddWithValue("@QTEPEDIDO", ProdDataGridView.Rows(iRow).Cells("SOLICITACAO").Value)
                .AddWithValue("@QTEATENDIDO", 0)
                .AddWithValue("@QTERECEBIDO", 0)
                .AddWithValue("@VLRVENDA", ProdDataGridView.Rows(iRow).Cells("VENDA").Value)
                .AddWithValue("@VLRCOMPRA", ProdDataGridView.Rows(iRow).Cells("COMPRA").Value)
                .AddWithValue("@VLRPMU", ProdDataGridView.Rows(iRow).Cells("PMU").Value)
                .AddWithValue("@CODPRODUTO", ProdDataGridView.Rows(iRow).Cells("CODIGO").Value)
                .AddWithValue("@FLGMOVIMENTACAO", "T")
                .AddWithValue("@CODLOJA", _drTrans("COD_LOJA_ORIGEM"))
                .AddWithValue("@DTAMOVIMENTACAO", _drTrans("DTA_PEDIDO"))
                .AddWithValue("@IDESEQFIS", 1)
                ' The current store's own stock is written unchanged as both values, since a
                ' request at this stage does not move stock.
                .AddWithValue("@QTDESTOQUEANTERIOR", _dEst)
                .AddWithValue("@QTDESTOQUE", _dEst)
                .AddWithValue("@QTDEMBALAGEM", ProdDataGridView.Rows(iRow).Cells("EMBALAGEM").Value)
                .AddWithValue("@FLGOPERACAO", "P")
                .AddWithValue("@DSCPRODUTO", ProdDataGridView.Rows(iRow).Cells("DESCRICAO").Value)
                .AddWithValue("@FLGPRIMEIRO", _sPrimeiro)
                .AddWithValue("@NROLOTE", System.DBNull.Value)
                .AddWithValue("@FLGCONTROLE", ProdDataGridView.Rows(iRow).Cells("PSICO").Value)
                .AddWithValue("@DTAFABRICACAO", System.DBNull.Value)
                .AddWithValue("@DTAVENCIMENTO", System.DBNull.Value)
            End With
            ' The result is just whether the insert ran; GravaPedido deletes the header when it is
            ' False.
            InsertTransProd = _oAdo.GenericExecSqlNonQuery(_oComando)
        Catch ex As Exception
            InsertTransProd = False
            MessageBox.Show(ex.Message, "Erro InsertTransProd", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Resets the product label, the grid rows, the kept header and the edit flags, but not the
    ''' columns, which Desenhar rebuilds on its own.
    ''' </summary>
    Private Sub LimpaForm()
        Try
            ProdutoLabel.Text = String.Empty
            ProdDataGridView.Rows.Clear()
            ProdDataGridView.Refresh()
            Application.DoEvents()
            _drTrans = Nothing
            _bSol = False
            _bPri = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaForm", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' The label takes the description of the first result row; each row of another store becomes a
    ''' grid line with its stock shown to iCasasQtd decimals and a request starting at zero, while
    ''' the current store's row only sets _dEst.
    ''' </summary>
    Private Sub Preenche()
        Try
            If _dtPesquisa.Rows.Count > 0 Then
                ProdutoLabel.Text = _dtPesquisa.Rows(0)("DSC_PRODUTO").ToString
                For Ix As Integer = 0 To _dtPesquisa.Rows.Count - 1
                    ' The current store is left out because it cannot request a transfer from
                    ' itself; when the result holds no row for it, _dEst keeps its previous value.
                    If _dtPesquisa.Rows(Ix)("COD_LOJA") <> ProPublicas.sCodLoja Then
                        ProdDataGridView.Rows.Add(New Object() {_dtPesquisa.Rows(Ix)("COD_PRODUTO"),
                                                            _dtPesquisa.Rows(Ix)("DSC_PRODUTO"),
                                                            _dtPesquisa.Rows(Ix)("COD_LOJA"),
                                                            _dtPesquisa.Rows(Ix)("DSC_LOJA"),
                                                            _dtPesquisa.Rows(Ix)("NRO_TELEFONE"),
                                                            _dtPesquisa.Rows(Ix)("VALOR_VENDA"),
                                                            _dtPesquisa.Rows(Ix)("VALOR_PMU"),
                                                            _dtPesquisa.Rows(Ix)("VALOR_COMPRA"),
                                                            Convert.ToDecimal(objAUX.FormatDec(_dtPesquisa.Rows(Ix)("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True)),
                                                            Convert.ToDecimal(objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True)),
                                                            _dtPesquisa.Rows(Ix)("QTA_EMBALAGEM"),
                                                           _dtPesquisa.Rows(Ix)("FLAG_CONTROLE")})
                    Else
                        _dEst = _dtPesquisa.Rows(Ix)("QTA_ESTOQUE")
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the function keys to the same handlers as the buttons, so the Enabled checks in those
    ''' handlers also guard the keys.
    ''' </summary>
    Private Sub FormEstOnl_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F11
                    F11Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormEstOnl_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Edits the request cell through a scratch TextBox: the cell value is copied in, the key is
    ''' passed to FormatVal.Valor with iCasasQtd decimals, and the resulting text is written back,
    ''' so the cell holds text until CellLeave turns it into a Decimal.
    ''' </summary>
    Private Sub ProdDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ProdDataGridView.KeyPress
        Dim _txValor As New TextBox
        Try
            If _bSol Then
                _txValor.Text = ProdDataGridView.Rows(ProdDataGridView.CurrentRow.Index).Cells(9).Value
                ' On the first key after entering the cell the whole text is selected, so typing 5
                ' over a value of 0,00 replaces it rather than adding to it.
                If _bPri Then
                    _txValor.SelectAll()
                    _bPri = False
                End If
                Auxiliares.FormatVal.Valor(e, _txValor, False, ProPublicas.iCasasQtd)
                ProdDataGridView.Rows(ProdDataGridView.CurrentRow.Index).Cells(9).Value = _txValor.Text
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub LojaTextBox_Validated(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' On leaving the request column, turns the typed text back into a Decimal so GravaPedido can
    ''' compare it with zero.
    ''' </summary>
    Private Sub ProdDataGridView_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ProdDataGridView.CellLeave
        Dim _txValor As New TextBox
        Try
            ' During CellLeave the current cell is still the one being left, so this checks the
            ' column the user was editing.
            If ProdDataGridView.CurrentCell.ColumnIndex = 9 Then
                _txValor.Text = ProdDataGridView.Rows(ProdDataGridView.CurrentRow.Index).Cells(9).Value
                ' An empty cell becomes 0 before formatting, so it converts to zero instead of
                ' failing.
                If Trim(_txValor.Text) = String.Empty Then
                    _txValor.Text = "0"
                End If
                Auxiliares.FormatVal.Valor(Nothing, _txValor, True, ProPublicas.iCasasQtd)
                _bSol = False
                ProdDataGridView.Rows(ProdDataGridView.CurrentRow.Index).Cells(9).Value = Convert.ToDecimal(_txValor.Text)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdDataGridView_CellLeave", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Turns request editing on only when the selection lands in column 9, and marks the first
    ''' keystroke so it replaces the old value.
    ''' </summary>
    Private Sub ProdDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ProdDataGridView.SelectionChanged
        Try
            If ProdDataGridView.CurrentCell.ColumnIndex = 9 Then
                _bSol = True
                _bPri = True
            Else
                _bSol = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
