' Validates quantities, books product lots, picks pending transfers and checks permissions for the
' stock movement form, all driven by the selected occurrence row _drOcor. Its FLAG_OPERACAO and
' TIP_OCORRENCIA_ESTOQUE values choose which grid columns and rules apply. Quantidade checks the
' typed quantity against _drProduto and, for returns, against the note rows in _dtDevNota. It then
' either moves focus to the lot field or adds the item to ProdMovDataGridView at once. UpdateLote
' does not run SQL: it appends lot statements to a caller-owned string, taking the lots from
' _dsLote, from SelecionaLote queries or from the grid. VerIni loads the configuration flags that
' the rest of the form reads.
Imports Conexao.ADOSeven
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.SQL
Imports Conexao.SQLite
Imports Conexao.Oracle
Imports Almevik
Imports Almevik.ProPublicas
Imports Almevik.StringConexao
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.FormatVal
Imports System.Data.SqlClient
Imports ClassNota
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic


Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    'classes padrões

    Private Sub Quantidade()
        ' Flags the method keeps: bVez means focus must return to an input at the end (set only
        ' when no product is chosen), bCerto means a return quantity fits some note row, and
        ' bSaida means the quantity meets the unit's minimum.
        Try
            Dim bVez As Boolean = False
            Dim bSaida As Boolean = False
            Dim bCerto As Boolean = False

            ' With no product selected, the message is shown and bVez later sends focus back to
            ' DescricaoTextBox.
            If _drProduto Is Nothing Then
                MessageBox.Show(Me, "Selecione Produto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                bVez = True
            Else
                ' Convert.ToDecimal throws on non-numeric text, and the Catch below rethrows it
                ' wrapped. A negative quantity skips all checks and only resets OperacaoTextBox to
                ' "0,00".
                If Convert.ToDecimal(QtdeTextBox.Text) >= 0 Then
                    ' For returns, the room left on note row _iAux is its QTD_PEDIDO minus grid
                    ' column 3 of the same index, so _dtDevNota rows and grid rows must stay
                    ' aligned by position. Example: QTD_PEDIDO 10, column 3 holding 7 and a typed
                    ' 5 give 10 - 7 = 3 < 5, so other rows are searched.
                    If _drOcor.Item("FLAG_OPERACAO").ToString = "D" Then
                        If _dtDevNota.Rows(_iAux).Item("QTD_PEDIDO") - ProdMovDataGridView.Rows(_iAux).Cells(3).Value < Convert.ToDecimal(QtdeTextBox.Text) Then
                            bCerto = False
                            ' Looks for another note row of the same product with enough room. The
                            ' first one found becomes _iAux and the jump skips the rest of the
                            ' search. If none is found, bCerto stays False.
                            For i As Integer = 0 To _dtDevNota.Rows.Count - 1
                                If _drProduto.Item("COD_PRODUTO") = _dtDevNota.Rows(i).Item("COD_PRODUTO") Then
                                    If _iAux <> i Then
                                        If _dtDevNota.Rows(i).Item("QTD_PEDIDO") - ProdMovDataGridView.Rows(i).Cells(3).Value >= Convert.ToDecimal(QtdeTextBox.Text) Then
                                            _iAux = i
                                            bCerto = True
                                            GoTo Proximo
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            ' The current row already has room for the typed quantity.
                            bCerto = True
                        End If
                    End If

Proximo:
                    ' The rejection applies only to returns. For other operations bCerto is still
                    ' False here, but the first test fails, so the Else branch runs.
                    If _drOcor.Item("FLAG_OPERACAO").ToString = "D" AndAlso _iAux >= 0 AndAlso bCerto = False Then
                        MessageBox.Show(Me, "Quantidade Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        QtdeTextBox.Select()
                    Else
                        ' The minimum quantity depends on the stock type. "A" accepts zero.
                        ' Otherwise an empty unit or UN, CX or BL needs at least 1, and any other
                        ' unit needs more than 0. For example, 0.5 passes for a unit outside those
                        ' four but fails for UN.
                        Select Case _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                            Case "A"
                                bSaida = Convert.ToDecimal(QtdeTextBox.Text) >= 0
                            Case Else
                                If _drProduto.Item("COD_UNIDADE").ToString = String.Empty OrElse _drProduto.Item("COD_UNIDADE").ToString = "UN" OrElse _drProduto.Item("COD_UNIDADE").ToString = "CX" OrElse _drProduto.Item("COD_UNIDADE").ToString = "BL" Then
                                    bSaida = Convert.ToDecimal(QtdeTextBox.Text) >= 1
                                Else
                                    bSaida = Convert.ToDecimal(QtdeTextBox.Text) > 0
                                End If
                        End Select

                        If bSaida Then
                            ' A quantity of 1 or more goes on to lot entry. A smaller accepted
                            ' quantity is added to the grid at once with an empty lot, and the
                            ' running total grows by quantity times price. Commas become dots
                            ' because Val reads only a dot as the decimal mark. Example: total
                            ' "10,00", quantity "2" and price "1,50" give 10 + 2 * 1.5 = 13.
                            If Convert.ToDecimal(QtdeTextBox.Text) >= 1 Then
                                LoteTextBox.Enabled = True
                                LoteTextBox.Select()
                            Else
                                AdicGridView(_drOcor.Item("FLAG_OPERACAO").ToString, "")
                                InicializaTela()
                                OperacaoTextBox.Text = Val(OperacaoTextBox.Text.Replace(",", ".")) + Val(QtdeTextBox.Text.Replace(",", ".")) * Val(PrecoTextBox.Text.Replace(",", "."))
                            End If
                        Else
                            MessageBox.Show(Me, "Quantidade Inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    OperacaoTextBox.Text = "0,00"
                End If
                ' Reformats the running total with iCasasVlr decimals, whichever branch above ran.
                FormatVal.Valor(Nothing, OperacaoTextBox, True, iCasasVlr)
            End If
            If bVez Then
                If _drProduto Is Nothing Then
                    DescricaoTextBox.Select()
                Else
                    QtdeTextBox.Select()
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown, not shown, so the caller must catch them.
            Throw New Exception("Erro Quantidade" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds to the ByRef dQtd the quantity of grid row icont, but only if that row holds the
    ''' selected product. Transfers ("T") read ATENDIDO for exits ("S") and RECEBIDO otherwise,
    ''' returns read DEVOLVIDO, and everything else reads QTDE. Calling it for each row with the
    ''' same dQtd gives a product total; for example, two rows with QTDE 3 and 4 give 7.
    ''' </summary>
    Private Sub QtdLote(ByRef dQtd As Decimal, ByVal icont As Integer)
        Try
            If _drProduto.Item("COD_PRODUTO") = ProdMovDataGridView.Rows(icont).Cells("CODIGO").Value Then
                If _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                    If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "S" Then
                        dQtd = dQtd + ProdMovDataGridView.Rows(icont).Cells("ATENDIDO").Value
                    Else
                        dQtd = dQtd + ProdMovDataGridView.Rows(icont).Cells("RECEBIDO").Value
                    End If
                ElseIf _drOcor.Item("FLAG_OPERACAO").ToString = "D" Then
                    dQtd = dQtd + ProdMovDataGridView.Rows(icont).Cells("DEVOLVIDO").Value
                Else
                    dQtd = dQtd + ProdMovDataGridView.Rows(icont).Cells("QTDE").Value
                End If
            End If
        Catch ex As Exception
            ' On error, dQtd keeps what was added before the failure.
            MessageBox.Show(Me, ex.Message, "Erro Quantidade", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Looks up lots of the product in store _sLoja using SQL built by
    ''' CommandMovimentacao.SelectLote from the lot, dates and bAtivo. It returns True only when at
    ''' least one row comes back. In that case dQtaLote receives the first row's QTA_LOTE and dtLote
    ''' holds every row. Errors are shown and the function returns False.
    ''' </summary>
    Private Function SelecionaLote(ByVal sCodProd As String,
                                   ByVal sLote As String,
                                   ByVal sDtFab As String,
                                   ByVal sDtVenc As String,
                                   Optional ByRef dQtaLote As Decimal = Nothing,
                                   Optional ByRef dtLote As DataTable = Nothing,
                                   Optional ByRef bAtivo As Boolean = False) As Boolean

        Dim comando As GenericCommand
        comando = New GenericCommand

        Try
            SelecionaLote = False
            ' A new table on every call, so a caller's dtLote never keeps rows from an earlier
            ' lookup, even when this call fails.
            dtLote = New DataTable
            comando.Connection = _oAdo.DBS

            With comando.Parameters
                .Clear()
                .AddWithValue("@CODPRODUTO", sCodProd.Trim())
                .AddWithValue("@CODLOJA", _sLoja)
            End With

            comando.CommandText = CommandMovimentacao.SelectLote(sLote, sDtFab, sDtVenc, bAtivo)

            If _oAdo.GenericReadSql(dtLote, comando, "LOTE") Then
                If dtLote.Rows.Count > 0 Then
                    SelecionaLote = True
                    dQtaLote = dtLote.Rows(0).Item("QTA_LOTE")
                End If
            End If

            comando = Nothing
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro  SelecionaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Lists pending transfers between stores and lets the user pick one into _drTrans through
    ''' FormbrowsePrd. Entries ("E") query transfers with this store as origin and flag "S", exits
    ''' ("S") query those with this store as destination and flag "P", and any other type returns
    ''' without a query.
    ''' </summary>
    Private Sub TransPendente()
        Dim dtTrans As DataTable = New DataTable
        Try
            Dim objParm As GenericParameter
            objParm = _oComando.Parameters
            objParm.Clear()
            Select Case _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                Case "E"
                    _oComando.CommandText = Trans(True)
                    objParm.AddWithValue("@CODLOJAORIGEM", _sLoja)
                    objParm.AddWithValue("@FLAGTRANSLOJA", "S")
                Case "S"
                    _oComando.CommandText = Trans(False)
                    objParm.AddWithValue("@CODLOJADESTINO", _sLoja)
                    objParm.AddWithValue("@FLAGTRANSLOJA", "P")
                Case Else
                    Exit Sub
            End Select

            ' objParm only aliases _oComando.Parameters, so clearing the variable leaves the added
            ' parameters on the command.
            objParm = Nothing

            If _oAdo.GenericReadSql(dtTrans, _oComando, "Transferencia") AndAlso dtTrans.Rows.Count > 0 Then
                _oBrow = New FormbrowsePrd
                _drTrans = _oBrow.BrowseTable(dtTrans, "Transferencia", "Q", False, False, False, True, True, False, False)
                ' _bEsc marks that the user escaped the browser. The loop asks for confirmation
                ' and reopens the browser until the user either confirms leaving, which is logged
                ' through Util.Registra_Ocor, or closes it without escaping.
                If _oBrow._bEsc Then
                    Do
                        If MessageBox.Show(Me, "Abandona Seleção de Transferências ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            Call Util.Registra_Ocor("Usuário " & ProPublicas.sUser & " Abandonou Seleçao de transferencia! ", _oData.DToS(_drEmpresa.Item("DTA_FATURAMENTO")), _sLoja, "O", _sLoja, _sLoja, Nothing)
                            Exit Do
                        End If
                        _oBrow = New FormbrowsePrd
                        _drTrans = _oBrow.BrowseTable(dtTrans, "Transferencia", "Q", False, False, False, True, True, False, False)
                    Loop While _oBrow._bEsc
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TransPendente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads products with stock for the store and splits the count into pages of 900. When no
    ''' product has stock, a message is shown and the function returns True.
    ''' </summary>
    Private Function TransTotal() As Boolean
        Dim dtProduto As DataTable = New DataTable
        Try
            Dim iQtdReg As Integer = 900
            Dim iPaginas As Integer
            _oComando.CommandText = CommandMovimentacao.ProdEst(ProPublicas.sCodLoja)

            If _oAdo.GenericReadSql(dtProduto, _oComando, "Produto") AndAlso dtProduto.Rows.Count > 0 Then
                ' The page count rounds up: 1801 rows give 1801 Mod 900 = 1, then (1801 - 1) / 900
                ' = 2, then 3 pages. Exactly 1800 rows give 2.
                iPaginas = dtProduto.Rows.Count Mod iQtdReg
                If iPaginas > 0 Then
                    iPaginas = ((dtProduto.Rows.Count - iPaginas) / iQtdReg)
                    iPaginas = iPaginas + 1
                Else
                    iPaginas = dtProduto.Rows.Count / iQtdReg
                End If

                For x As Integer = 0 To iPaginas - 1
                    For y As Integer = 0 To (iPaginas * iQtdReg) - 1

                    Next
                Next
            Else
                MessageBox.Show(Me, "Não Existe Produto Com Estoque Maior que Zero!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return True
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Appends lot quantity updates for one product, built by CommandMovimentacao.UpdateQtdLote, to
    ''' the ByRef sComando. The caller later executes the whole string. The lots come from one of
    ''' three sources: the rows the user typed in _dsLote, lots queried from the database for exits
    ''' and returns, or the grid rows for entries.
    ''' </summary>
    Private Sub UpdateLote(ByVal sCodProd As String,
                           ByVal sNroMov As String,
                           ByVal sDtMov As String,
                           ByVal sTipoMov As String,
                           ByVal sNroLote As String,
                           ByVal iProd As Integer,
                           ByRef sComando As String)

        Dim sFabricacao As String = String.Empty
        Dim sVencimento As String = String.Empty
        Dim sLote As String = String.Empty
        Dim dQtdMovLote As Decimal
        Dim dQtaLote As Decimal
        Dim dtLote As DataTable = New DataTable

        Try
            ' Typed lots are used only when _dsLote has a table and its first table has rows.
            If _dsLote.Tables.Count > 0 AndAlso _dsLote.Tables(0).Rows.Count > 0 Then
                dQtdMovLote = 0
                dQtaLote = 0
                Select Case sTipoMov
                    ' For entries, every typed lot row of the product with QTD above zero produces
                    ' one update, carrying its own lot number and dates.
                    Case "E"
                        For x As Integer = 0 To _dsLote.Tables.Count - 1
                            ' Lot tables are named after the product code and compared with dashes
                            ' removed; for example, a table "123-4" matches product "1234".
                            If sCodProd = _dsLote.Tables(x).TableName.ToString.Replace("-", "") Then
                                For y As Integer = 0 To _dsLote.Tables(x).Rows.Count - 1
                                    sFabricacao = _dsLote.Tables(x).Rows(y).Item("FABRICACAO").ToString
                                    sVencimento = _dsLote.Tables(x).Rows(y).Item("VENCIMENTO").ToString
                                    sLote = _dsLote.Tables(x).Rows(y).Item("LOTE").ToString
                                    dQtdMovLote = CDec(_dsLote.Tables(x).Rows(y).Item("QTD"))
                                    If dQtdMovLote > 0 Then
                                        sComando = sComando & CommandMovimentacao.UpdateQtdLote(dQtdMovLote, sCodProd, sLote, _sLoja, sNroMov, sDtMov, sTipoMov, sVencimento, sFabricacao)
                                    End If
                                Next
                            End If
                        Next
                    ' For exits and returns, only the typed row whose LOTE equals sNroLote is
                    ' used. SelecionaLote, restricted to active lots, must find it, and one update
                    ' with that row's QTD is appended for each row the lookup returns.
                    Case "S", "D"
                        For x As Integer = 0 To _dsLote.Tables.Count - 1
                            If sCodProd = _dsLote.Tables(x).TableName.ToString.Replace("-", "") Then
                                For y As Integer = 0 To _dsLote.Tables(x).Rows.Count - 1
                                    sLote = _dsLote.Tables(x).Rows(y).Item("LOTE").ToString
                                    sFabricacao = _dsLote.Tables(x).Rows(y).Item("FABRICACAO").ToString
                                    sVencimento = _dsLote.Tables(x).Rows(y).Item("VENCIMENTO").ToString
                                    If sLote = sNroLote Then
                                        dQtdMovLote = CDec(_dsLote.Tables(x).Rows(y).Item("QTD"))
                                        If SelecionaLote(sCodProd, sLote, sFabricacao, sVencimento, dQtaLote, dtLote, True) Then
                                            For z As Integer = 0 To dtLote.Rows.Count - 1
                                                sComando = sComando & CommandMovimentacao.UpdateQtdLote(dQtdMovLote, sCodProd, sLote, _sLoja, sNroMov, sDtMov, sTipoMov, sVencimento, sFabricacao)
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Next
                End Select
            Else
                ' With no typed lots, exits and returns draw the quantity from the store's
                ' existing lots, in the order the lookup returns them. Empty lot and date filters
                ' are passed. The quantity comes from DEVOLVIDO, ATENDIDO or QTDE, depending on
                ' the operation.
                If sTipoMov = "S" OrElse sTipoMov = "D" Then
                    If SelecionaLote(sCodProd, sLote, sFabricacao, sVencimento, dQtaLote, dtLote, True) Then
                        If _drOcor.Item("FLAG_OPERACAO").ToString = "D" Then
                            dQtdMovLote = ProdMovDataGridView.Rows(iProd).Cells("DEVOLVIDO").Value
                        ElseIf _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                            dQtdMovLote = ProdMovDataGridView.Rows(iProd).Cells("ATENDIDO").Value
                        Else
                            dQtdMovLote = ProdMovDataGridView.Rows(iProd).Cells("QTDE").Value
                        End If

                        For x As Integer = 0 To dtLote.Rows.Count - 1
                            ' Each lot takes what it can and carries the rest to the next lot.
                            ' Example: moving 10 with lot A at 6 gives 6 - 10 = -4, so 10 + (-4) =
                            ' 6 is booked and 4 carries over. Lot B at 8 gives 8 - 4 = 4, so 4 is
                            ' booked and the loop ends. A quantity still left after the last lot
                            ' gets no update.
                            dQtaLote = dtLote.Rows(x).Item("QTA_LOTE").ToString - dQtdMovLote
                            sLote = dtLote.Rows(x).Item("NRO_LOTE").ToString
                            ' Dates from the query pass through _oData.CToST before they go into
                            ' the SQL text.
                            sFabricacao = _oData.CToST(dtLote.Rows(x).Item("FABRICACAO").ToString)
                            sVencimento = _oData.CToST(dtLote.Rows(x).Item("VENCIMENTO").ToString)

                            If dQtaLote < 0 Then
                                sComando = sComando & CommandMovimentacao.UpdateQtdLote(dQtdMovLote + dQtaLote, sCodProd, sLote, _sLoja, sNroMov, sDtMov, sTipoMov, sVencimento, sFabricacao)
                                dQtdMovLote = -dQtaLote
                            Else
                                sComando = sComando & CommandMovimentacao.UpdateQtdLote(dQtdMovLote, sCodProd, sLote, _sLoja, sNroMov, sDtMov, sTipoMov, sVencimento, sFabricacao)
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' Any type other than exit or return is booked as an entry. It adds one update
                    ' per grid row of the product with a nonzero quantity, taking the lot and
                    ' dates from that row.
                    sTipoMov = "E"
                    For x As Integer = 0 To ProdMovDataGridView.RowCount - 1
                        With ProdMovDataGridView.Rows(x)
                            If sCodProd = .Cells("CODIGO").Value Then
                                sFabricacao = .Cells("DTA_FABRICACAO").Value
                                sVencimento = .Cells("DTA_VENCIMENTO").Value
                                sLote = .Cells("LOTE").Value
                                dQtdMovLote = 0
                                ' The quantity comes from the first of these columns present in
                                ' the grid, checked in order: Qtd, Qtde, RECEBIDO, DEVOLVIDO. If
                                ' none exists, the quantity stays 0 and nothing is appended.
                                If ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("Qtd")) >= 0 Then
                                    dQtdMovLote = .Cells("QTD").Value
                                ElseIf ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("Qtde")) >= 0 Then
                                    dQtdMovLote = .Cells("QTDE").Value
                                ElseIf ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("RECEBIDO")) >= 0 Then
                                    dQtdMovLote = .Cells("RECEBIDO").Value
                                ElseIf ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("DEVOLVIDO")) >= 0 Then
                                    dQtdMovLote = .Cells("DEVOLVIDO").Value
                                End If
                                If dQtdMovLote <> 0 Then
                                    sComando = sComando & CommandMovimentacao.UpdateQtdLote(dQtdMovLote, sCodProd, sLote, _sLoja, sNroMov, sDtMov, sTipoMov, sVencimento, sFabricacao)
                                End If
                            End If
                        End With
                    Next
                End If
            End If

        Catch ex As Exception
            ' On error, sComando keeps whatever was appended before the failure.
            MessageBox.Show(Me, ex.Message, "Erro UpdateLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads store configuration through ProPublicas.Configuracao and sets the form flags. _bLote
    ''' is set when "Informa Lote" is "S". _bNfe is set when the main text-file setting contains
    ''' "SHPNFE". _bClien is set when "Modulo de Clientes" is not blank. _bTecnica is set when
    ''' "Descricao Tecnica" is "S". The lot, NFe and client flags are reset first, so an error
    ''' leaves them False.
    ''' </summary>
    Private Sub VerIni()
        Dim sLote As String = New String("")
        Dim sArqPrinc As String = New String("")
        Dim sClientes As String = New String("")
        Dim sTecnica As String = New String("")

        Try

            _bLote = False
            _bNfe = False
            _bClien = False
            Call ProPublicas.Configuracao(Me, "Geral", "Informa Lote", sLote, ProPublicas.ConfiguracaoEnum.SolnoviaString, String.Empty, ProPublicas.sCodLoja, TipoConexao.DefaultX64, "RW")

            Call ProPublicas.Configuracao(Me, "Arquivo Texto", "Principal", sArqPrinc, ProPublicas.ConfiguracaoEnum.SolnoviaString, String.Empty, ProPublicas.sCodLoja, TipoConexao.DefaultX64, "RW")

            Call ProPublicas.Configuracao(Me, "Geral", "Modulo de Clientes", sClientes, ProPublicas.ConfiguracaoEnum.SolnoviaString, String.Empty, ProPublicas.sCodLoja, TipoConexao.DefaultX64, "RW")

            ' The technical description value is seeded with "N" before its read-only lookup, and
            ' only "S" in any case turns the flag on.
            sTecnica = "N"
            ProPublicas.Configuracao(Me, "GERAL", "Descricao Tecnica", sTecnica, ConfiguracaoEnum.SolnoviaString, Nothing, ProPublicas.sCodLoja, TipoConexao.DefaultX64, "R")
            _bTecnica = sTecnica.ToUpper = "S"
            _bLote = Trim(sLote).ToString.ToUpper = "S"
            _bNfe = sArqPrinc.ToUpper.IndexOf("SHPNFE") >= 0
            _bClien = Trim(sClientes) <> String.Empty


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerIni", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Without the general movement permission, each grid row must match a specific right. A row
    ''' with QTDE above ESTOQUE counts as an entry and needs bEntrada; any other row counts as an
    ''' exit and needs bSaida. Example: QTDE 12 against ESTOQUE 10 is an entry, while 10 against 10
    ''' is an exit. The first denied row stops the check with False.
    ''' </summary>
    Private Function VerificaAcerto() As Boolean
        Try
            VerificaAcerto = True
            If Not _strPermis.bMovimentacao Then
                For i As Integer = 0 To ProdMovDataGridView.Rows.Count - 1
                    If (ProdMovDataGridView.Rows(i).Cells("QTDE").Value - ProdMovDataGridView.Rows(i).Cells("ESTOQUE").Value) > 0 Then
                        If Not _strPermis.bEntrada Then
                            MessageBox.Show(Me, "Usuário Não Tem Permissão Para Fazer Entrada De Mercadoria.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If
                    ElseIf ProdMovDataGridView.Rows(i).Cells("QTDE").Value - ProdMovDataGridView.Rows(i).Cells("ESTOQUE").Value <= 0 Then
                        If Not _strPermis.bSaida Then
                            MessageBox.Show(Me, "Usuário Não Tem Permissão Para Fazer Saida De Mercadoria.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any error, such as a non-numeric cell, counts as not allowed.
            VerificaAcerto = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaAcerto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' For returns, the result is True when at least one grid row has DEVOLVIDO above zero. Other
    ''' operations always pass. A conversion error returns False.
    ''' </summary>
    Private Function VerificaDevolvido() As Boolean
        Try
            VerificaDevolvido = False
            If _drOcor.Item("FLAG_OPERACAO").ToString.ToUpper = "D" Then
                For i As Integer = 0 To ProdMovDataGridView.Rows.Count - 1
                    If Convert.ToDecimal(ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value) > 0 Then
                        VerificaDevolvido = True
                    End If
                Next
            Else
                VerificaDevolvido = True
            End If
        Catch ex As Exception
            VerificaDevolvido = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaDevolvido", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the query fills dtKit with at least one row. dtKit is replaced on every
    ''' call, and errors are rethrown with the method name in front.
    ''' </summary>
    Private Function VerificaKit(ByVal sCodProd As String, ByRef dtKit As DataTable) As Boolean
        Dim comando As GenericCommand = New GenericCommand
        Try
            dtKit = New DataTable
            comando.Connection = _oAdo.DBS
            comando.CommandText = ""
            Return _oAdo.GenericReadSql(dtKit, comando, "KIT") AndAlso dtKit.Rows.Count > 0
        Catch ex As Exception
            Throw New Exception("VerificaKit" & Chr(13) & ex.Message)
        End Try
    End Function

End Class
