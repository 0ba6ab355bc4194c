' Turns the products grid of the receiving form into database work for a supplier order and for
' the product lines of a received note. InsertPedido reads the next order number, sums the
' selected grid rows and inserts one order header. It then reads that order back into _drPedido.
' InsertProdNota goes through the grid row by row, fills _itens and adds each row's insert text to
' _sAux, calling AdicionarLote once for each distinct code and lot pair; it executes none of that
' text itself. Both methods share the _oComando object, so each step sets its own CommandText and
' clears the parameters before it adds new ones.
Imports Auxiliares
Imports Conexao
Imports XmlDown
Imports Almevik
Imports Almevik.StringConexao
Imports Almevik.XmlDownload
Imports FormPro001

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the number query fails, when the totals are not both positive, or when
    ''' the insert reports failure. With bFalta False it uses every row's received values and the
    ''' header "RECEPÇÃO". With bFalta True it uses only the rows that have shortages and the header
    ''' "AUTOMÁTICO". SQL errors are shown to the user and then thrown again.
    ''' </summary>
    Private Function InsertPedido(ByVal bFalta As Boolean) As Boolean
        Dim dSubstituicao As Decimal = 0
        Dim dBruto As Decimal = 0
        Dim dLiquido As Decimal = 0
        Dim dDesconto As Decimal = 0
        Dim dIpi As Decimal = 0
        Dim dt As New DataTable
        Dim bSelecao As Boolean = True

        Try
            ' _sNroPed is cleared here, so the empty test below always passes and the number
            ' always comes from this query.
            _sNroPed = String.Empty
            InsertPedido = True


            ' The next order number is asked for per store and per manufacturer. The parameters
            ' are cleared first because _oComando still holds the parameters of any earlier
            ' command.
            _oComando.CommandText = StringConexao.NextPed()
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", _sCodLoja)
            _oComando.Parameters.AddWithValue("@CODRELACIONA", _drFabricante("COD_FABRICANTE"))
            If _oAdo.GenericReadSql(dt, _oComando, "Pedido", Nothing, True) Then
                If _sNroPed = String.Empty Then
                    If dt.Rows.Count > 0 Then
                        _sNroPed = dt.Rows(0)("NRO_PEDIDO")
                    Else
                        ' When the query returns no rows, numbering starts at 1.
                        _sNroPed = 1
                    End If
                End If
            Else
                InsertPedido = False
                Exit Function
            End If

            ' Only the command text is set here; its parameters are added after the loop, because
            ' the loop only reads the grid.
            _oComando.CommandText = StringConexao.InsertPedido()

            ' In shortage mode a row is skipped when FALTAS is zero or negative; Val turns an
            ' empty or non-numeric cell into 0, so such a row is skipped too.
            For baixa = 0 To ProdutosDataGridView.Rows.Count - 1
                If bFalta AndAlso Val(ProdutosDataGridView.Rows(baixa).Cells("FALTAS").Value) <= 0 Then
                    bSelecao = False
                Else
                    bSelecao = True
                End If
                If bSelecao Then
                    If Not bFalta Then
                        ' In receipt mode the gross total is unit price times received quantity,
                        ' and LIQUIDO is taken from the cell as it is. The discount is unit price
                        ' times percent over 100 and is not multiplied by quantity: a unit price
                        ' of 10 with DESCONTO 5 adds 0.5, whatever the received amount.
                        dSubstituicao += ProdutosDataGridView.Rows(baixa).Cells("SUBSTITUICAO").Value
                        dBruto += ProdutosDataGridView.Rows(baixa).Cells("UNITARIO").Value * ProdutosDataGridView.Rows(baixa).Cells("RECEBIDO").Value
                        dLiquido += ProdutosDataGridView.Rows(baixa).Cells("LIQUIDO").Value
                        dDesconto += (ProdutosDataGridView.Rows(baixa).Cells("UNITARIO").Value * ProdutosDataGridView.Rows(baixa).Cells("DESCONTO").Value) / 100
                        dIpi += ProdutosDataGridView.Rows(baixa).Cells("IPI").Value
                    Else
                        ' In shortage mode gross and net are both unit price times missing
                        ' quantity, so 2 missing at 7.50 adds 15 to each. The discount is reset to
                        ' 0 on every selected row.
                        dSubstituicao += ProdutosDataGridView.Rows(baixa).Cells("SUBSTITUICAO").Value
                        dBruto += ProdutosDataGridView.Rows(baixa).Cells("UNITARIO").Value * ProdutosDataGridView.Rows(baixa).Cells("FALTAS").Value
                        dLiquido += ProdutosDataGridView.Rows(baixa).Cells("UNITARIO").Value * ProdutosDataGridView.Rows(baixa).Cells("FALTAS").Value
                        dDesconto = 0
                        dIpi += ProdutosDataGridView.Rows(baixa).Cells("IPI").Value
                    End If
                End If
            Next

            ' The insert only happens when both totals are positive. For example, shortage mode
            ' with no row having FALTAS leaves both at 0, and the method returns False without
            ' writing.
            If dBruto > 0 AndAlso dLiquido > 0 Then
                With _oComando.Parameters
                    ' These parameters replace the ones from the number query. Only substitution,
                    ' gross, net, IPI and the first discount value carry computed totals; the
                    ' other fields are fixed flags, zeros or nulls.
                    .Clear()
                    .AddWithValue("@NROPEDIDO", _sNroPed)
                    .AddWithValue("@CODRELACIONA", _drFabricante("cod_fabricante"))
                    .AddWithValue("@CODUSER", Almevik.ProPublicas.sUser)
                    ' The emission date is read from the masked text box and converted by
                    ' _oData.CToS before it is stored.
                    .AddWithValue("@DTAEMISSAO", _oData.CToS(EmissaoMaskedTextBox.Text))
                    If bFalta = False Then
                        .AddWithValue("@DSCCABECARIO", "RECEPÇÃO")
                    Else
                        .AddWithValue("@DSCCABECARIO", "AUTOMÁTICO")
                    End If
                    .AddWithValue("@DTAENTREGA", DBNull.Value)
                    .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
                    .AddWithValue("@FLAGTAB", "G")
                    .AddWithValue("@STATUSPEDIDO", "G")
                    .AddWithValue("@PERDESF", 0)
                    .AddWithValue("@PERDES1", 0)
                    .AddWithValue("@PERDES2", 0)
                    .AddWithValue("@PERDES3", 0)
                    .AddWithValue("@VLRFRETE", 0)
                    .AddWithValue("@VLRRETIDO", 0)
                    .AddWithValue("@VLROUTROS", 0)
                    .AddWithValue("@VLRSUBSTITUICAO", dSubstituicao) 'soma valor substituicao produtos
                    .AddWithValue("@VLRBRUTO", dBruto) 'soma unitario * recebido
                    .AddWithValue("@VLRLIQUIDO", dLiquido)
                    .AddWithValue("@VLRIPI", dIpi)
                    .AddWithValue("@VLRREPASSE", 0)
                    .AddWithValue("@VLRDESF", 0)
                    .AddWithValue("@VLRDES1", dDesconto)
                    .AddWithValue("@VLRDES2", 0)
                    .AddWithValue("@VLRDES3", 0)
                    .AddWithValue("@FLAGPEDIDO", "G")
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@FLAGRELACIONA", "F")
                End With
                ' When the insert reports failure the method returns False, and _drPedido is not
                ' refreshed.
                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    InsertPedido = False
                Else

                    ' The general order query for this manufacturer and store is narrowed to the
                    ' new number, so _drPedido holds the row just inserted. If that read fails or
                    ' finds nothing, _drPedido keeps its old value and the method still returns
                    ' True.
                    _oComando.CommandText = Pedido(_drFabricante("COD_FABRICANTE"), "F", _sCodLoja, String.Empty, False)
                    _oComando.CommandText &= " AND NRO_PEDIDO = @NROPEDIDO "
                    _oComando.Parameters.Clear()
                    _oComando.Parameters.AddWithValue("@NROPEDIDO", _sNroPed)
                    dt = New DataTable
                    If _oAdo.GenericReadSql(dt, _oComando, "Pedido", Nothing, True) Then
                        If dt.Rows.Count > 0 Then
                            _drPedido = dt.Rows(0)
                        End If
                    End If

                End If

            Else
                InsertPedido = False
            End If
        Catch sqlExc As SqlClient.SqlException
            ' Error 2627 is SQL Server's unique-key violation, here a duplicate order number. It
            ' sets _bDuplicado so the caller can tell this case apart. In both branches the
            ' exception is thrown again after the message.
            If sqlExc.Number = 2627 Then
                MessageBox.Show(Me, "Numero de Pedido já Existente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                _bDuplicado = True
            Else
                MessageBox.Show(Me, "Mensagem: " _
                                & sqlExc.Message _
                                & vbNewLine _
                                & "Código De Erro: " _
                                & sqlExc.ErrorCode.ToString _
                                & vbNewLine _
                                & "Erro: " _
                                & sqlExc.Errors.ToString _
                                & vbNewLine _
                                & "Linha: " _
                                & sqlExc.LineNumber.ToString _
                                & vbNewLine _
                                & "Exceção: " _
                                & If(sqlExc.InnerException IsNot Nothing, sqlExc.InnerException.Message, String.Empty) _
                                & vbNewLine _
                                , "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
            Throw sqlExc
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the note product text for each grid row that has a nonzero received quantity and
    ''' appends it to _sAux. Returns False when no command text was produced or when AdicionarLote
    ''' fails; text already flushed to _sAux by earlier rows stays there.
    ''' </summary>
    Private Function InsertProdNota() As Boolean
        Dim sCodTrib As String = New String("")
        Dim sDtIni As String = New String("")
        Dim sDtFin As String = New String("")
        Dim sPrimento As String = New String("")
        Dim sComando As String = New String("")
        Dim sLote As String = String.Empty
        Dim dt As New DataTable
        Dim dtAux As New DataTable
        Dim drNew() As DataRow
        Dim bAddLote As Boolean = False


        Try
            ' Any earlier alert is closed before a new progress window opens; the Finally block
            ' closes this one on every exit.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert()
            _oMsg.lblMSG.Text = "Gravando Produto na Nota..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            ' dtAux holds the product codes already handled in this call, so only the first row of
            ' a code can be marked as a first entry.
            dtAux.Columns.Add("COD_PRODUTO")


            For cont = 0 To ProdutosDataGridView.RowCount - 1
                ' A row with zero received quantity is logged as an occurrence and skipped, so it
                ' adds no note line and no lot. This also keeps the per-unit divisions further
                ' down from dividing by zero.
                If ProdutosDataGridView.Rows(cont).Cells("RECEBIDO").Value = 0 Then
                    Util.Registra_Ocor("Produto " + Trim(ProdutosDataGridView.Rows(cont).Cells("CODIGO").Value) + " Com Quantidade Zerada!", _oData.DToST(Publicas.drEmpresa("DTA_FATURAMENTO"), False), _sCodLoja, "G", NotaTextBox.Text, Almevik.ProPublicas.sUser, Nothing)
                    Continue For
                End If
                ' The first eight characters of _sDtNota are taken as the note date, so _sDtNota
                ' must have at least eight characters. The two values give the start and end of
                ' that day for the query.
                sDtIni = _sDtNota.Substring(0, 8) + " 00:00:00"
                sDtFin = _sDtNota.Substring(0, 8) + " 23:59:59"

                _oComando.CommandText = StringConexao.VerificaPrimeiro(Almevik.ProPublicas.sCodLoja, Trim(ProdutosDataGridView.Rows(cont).Cells("CODIGO").Value), sDtIni, sDtFin)
                dt = New DataTable
                sPrimento = "N"
                drNew = Nothing
                drNew = dtAux.Select("COD_PRODUTO ='" & Trim(ProdutosDataGridView.Rows(cont).Cells("CODIGO").Value) & "'")
                ' sPrimento becomes "S" when the query fails, returns no rows, or its first row
                ' has a null COD_PRODUTO, and the code was not seen earlier in this call. In every
                ' other case it is "N".
                If _oAdo.GenericReadSql(dt, _oComando, "Produto", Nothing, True) AndAlso dt.Rows.Count > 0 Then

                    If dt.Rows(0)("COD_PRODUTO") IsNot DBNull.Value OrElse drNew.Length > 0 Then
                        sPrimento = "N"
                    Else
                        sPrimento = "S"
                    End If

                Else
                    sPrimento = "S"
                End If
                ' A code that already appears in dtAux is always forced to "N", whatever the query
                ' returned.
                If drNew.Length > 0 Then
                    sPrimento = "N"
                End If

                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                With _itens
                    .sNroCnpj = Trim(CnpjTextBox.Text)
                    .sNroMod = Trim(ModeloTextBox.Text)
                    .sNroSerie = Trim(SerieTextBox.Text)
                    .sNroNota = Trim(NotaTextBox.Text)
                    .sNroCFOP = Trim(ProdutosDataGridView.Rows(cont).Cells("CFOP").Value)
                    .sCodProd = Trim(ProdutosDataGridView.Rows(cont).Cells("CODIGO").Value)
                    .sDscProd = Trim(ProdutosDataGridView.Rows(cont).Cells("DESCRICAO").Value)
                    .dQtaPed = ProdutosDataGridView.Rows(cont).Cells("RECEBIDO").Value
                    .dVlrItem = ProdutosDataGridView.Rows(cont).Cells("UNITARIO").Value
                    .dVlrDesc = ProdutosDataGridView.Rows(cont).Cells("DESCONTO").Value
                    ' The tax code is found by looking up the TRIBUTADO cell in the TRIBUTACAO
                    ' table, and is upper-cased before it is stored.
                    sCodTrib = ProPublicas.GetCodTab(ProdutosDataGridView.Rows(cont).Cells("TRIBUTADO").Value, "TRIBUTACAO", "", Nothing)
                    sCodTrib = sCodTrib.ToUpper
                    .dVlrBase = ProdutosDataGridView.Rows(cont).Cells("BASE").Value
                    .dVlrBaseRet = ProdutosDataGridView.Rows(cont).Cells("BASERET").Value
                    .dVlrBaseST = ProdutosDataGridView.Rows(cont).Cells("BASEST").Value

                    ' fcp
                    .dPerFcp = ProdutosDataGridView.Rows(cont).Cells("PERFCP").Value
                    .dVlrFCP = ProdutosDataGridView.Rows(cont).Cells("VLRFCP").Value

                    ' When the BASE cell is zero, the row's LIQUIDO value is used as the base
                    ' instead.
                    If .dVlrBase = 0 Then

                        .dVlrBase = ProdutosDataGridView.Rows(cont).Cells("LIQUIDO").Value
                    End If
                    .dVlrSubst = ProdutosDataGridView.Rows(cont).Cells("SUBSTITUICAO").Value
                    .dVLrIPI = ProdutosDataGridView.Rows(cont).Cells("IPI").Value
                    .sCodTrib = sCodTrib
                    .dTributa = ProdutosDataGridView.Rows(cont).Cells("TRIBUTACAO").Value
                    .sCodUni = Trim(ProdutosDataGridView.Rows(cont).Cells("UNIDADE").Value)
                    .sCodSit = Trim(ProdutosDataGridView.Rows(cont).Cells("SITUACAO").Value)
                    .dVlrIPIL = ProdutosDataGridView.Rows(cont).Cells("LIQUIDO").Value

                    .dVlrICMS = ProdutosDataGridView.Rows(cont).Cells("ICMS").Value
                    .sCodLoja = _sCodLoja
                    .sDtNota = _sDtNota
                    .sFlgMov = "R"
                    .sIdeSeqFis = ProdutosDataGridView.Rows(cont).Cells("ORDEM").Value
                    ' Stock after receipt is the current stock plus received quantity times
                    ' package size. With ESTOQUE 10, RECEBIDO 3 and EMBALAGEM 12 this gives 10 +
                    ' 36 = 46.
                    .dQtaEst = ProdutosDataGridView.Rows(cont).Cells("ESTOQUE").Value + (ProdutosDataGridView.Rows(cont).Cells("RECEBIDO").Value * ProdutosDataGridView.Rows(cont).Cells("EMBALAGEM").Value)
                    .dQtaEmb = ProdutosDataGridView.Rows(cont).Cells("EMBALAGEM").Value
                    .dQtaEstAnt = ProdutosDataGridView.Rows(cont).Cells("ESTOQUE").Value
                    .sFlgOpe = "E"
                    .dVlrPMU = ProdutosDataGridView.Rows(cont).Cells("PMU").Value
                    .sFlgPrim = sPrimento
                    .sFlgControl = ProdutosDataGridView.Rows(cont).Cells("PSICO").Value
                    .sDscClasfis = ProdutosDataGridView.Rows(cont).Cells("NCM").Value
                    .sLote = ProdutosDataGridView.Rows(cont).Cells("LOTE").Value
                    .dVlrOutros = CType(ProdutosDataGridView.Rows(cont).Cells("OUTROS").Value, Decimal)
                    .dVlrFrete = CType(ProdutosDataGridView.Rows(cont).Cells("FRETE").Value, Decimal)
                    .dVlrMVA = ProdutosDataGridView.Rows(cont).Cells("MVA").Value

                    ' st
                    .dPerReducao = ProdutosDataGridView.Rows(cont).Cells("PERREDUCAO").Value
                    ' The retained base, the retained ICMS and the substitute ICMS are turned into
                    ' per-unit values by dividing by the received quantity, so BASERET 120 with
                    ' RECEBIDO 4 gives 30. When a cell is empty or not positive the field is not
                    ' set here and keeps whatever _itens already held.
                    If ProdutosDataGridView.Rows(cont).Cells("BASERET").Value IsNot Nothing AndAlso ProdutosDataGridView.Rows(cont).Cells("BASERET").Value > 0 Then
                        .dBaseRetida = ProdutosDataGridView.Rows(cont).Cells("BASERET").Value / ProdutosDataGridView.Rows(cont).Cells("RECEBIDO").Value
                    End If
                    If ProdutosDataGridView.Rows(cont).Cells("ICMSRET").Value IsNot Nothing AndAlso ProdutosDataGridView.Rows(cont).Cells("ICMSRET").Value > 0 Then
                        .dIcmsRetido = ProdutosDataGridView.Rows(cont).Cells("ICMSRET").Value / ProdutosDataGridView.Rows(cont).Cells("RECEBIDO").Value
                    End If
                    If ProdutosDataGridView.Rows(cont).Cells("ICMSSUBSTITUTO").Value IsNot Nothing AndAlso ProdutosDataGridView.Rows(cont).Cells("ICMSSUBSTITUTO").Value > 0 Then
                        .dIcmsSubstituto = ProdutosDataGridView.Rows(cont).Cells("ICMSSUBSTITUTO").Value / ProdutosDataGridView.Rows(cont).Cells("RECEBIDO").Value
                    End If

                    ' The insert text for this row is added to whatever earlier rows with an
                    ' already handled lot left in sComando.
                    sComando &= ClassComando.InsertNotaProduto(
                                    .sNroCnpj, .sNroNota, .sNroCFOP, .sCodProd, .dQtaPed, .dVlrItem, _
                                    .dVlrDesc, .dVlrBase, .dVlrSubst, .dVLrIPI, .dTributa, _
                                    .sCodTrib, .sDscProd, .sCodUni, .sCodSit, .dVlrIPIL, .dVlrICMS, _
                                    .dVlrMVA, .sCodLoja, .sDtNota, .sFlgMov, .sIdeSeqFis, _
                                    .dQtaEst, .dQtaEstAnt, .sFlgOpe, .dVlrPMU, .dQtaEmb, _
                                    .sFlgPrim, .sFlgControl, .sDscClasfis, .sLote,
                                    .dVlrOutros, .dVlrFrete, .dVlrBaseRet, .dVlrBaseST,
                                    .dPerFcp, .dVlrFCP, .dPerReducao, .dBaseRetida, .dIcmsRetido, .dIcmsSubstituto)

                    ' Kit products also pass through AdicionarKit, which receives the product, the
                    ' sequence, the quantity and the text gathered so far.
                    If ProdutosDataGridView.Rows(cont).Cells("kit").Value.ToString.ToUpper = "S" Then
                        AdicionarKit(.sCodProd, .sIdeSeqFis, .dQtaPed, sComando)
                    End If
                    ' Empty text means nothing was produced for the row, so the method stops and
                    ' returns False.
                    If sComando = String.Empty Then
                        InsertProdNota = False
                        Exit Function
                    End If
                    bAddLote = False
                    ' Earlier rows are searched for the same code and lot. If one is found, that
                    ' lot was already registered, and this row's text waits in sComando until the
                    ' next flush.
                    For x As Integer = 0 To cont - 1
                        If ProdutosDataGridView.Rows(x).Cells("CODIGO").Value = ProdutosDataGridView.Rows(cont).Cells("CODIGO").Value _
                           AndAlso ProdutosDataGridView.Rows(x).Cells("LOTE").Value = ProdutosDataGridView.Rows(cont).Cells("LOTE").Value Then
                            bAddLote = True
                            Exit For

                        End If
                    Next
                    If Not bAddLote Then
                        ' The text gathered so far is moved into _sAux before AdicionarLote runs
                        ' for this code, sequence and lot.
                        _sAux &= sComando
                        sComando = String.Empty
                        If Not AdicionarLote(New DataTable, True, Trim(ProdutosDataGridView.Rows(cont).Cells("CODIGO").Value), False, False, Trim(ProdutosDataGridView.Rows(cont).Cells("ORDEM").Value), Trim(ProdutosDataGridView.Rows(cont).Cells("LOTE").Value)) Then
                            InsertProdNota = False
                            Exit Function
                        End If
                    End If
                    ' The code is recorded so that later rows with the same code get "N" as their
                    ' first-entry flag.
                    dtAux.Rows.Add(ProdutosDataGridView.Rows(cont).Cells("CODIGO").Value)

                End With

            Next
            ' This flushes any text still waiting from rows whose lot was already registered.
            _sAux &= sComando

            InsertProdNota = True

        Catch sqlExc As SqlClient.SqlException
            ' SQL errors are wrapped, with their details, in a plain Exception, so callers only
            ' ever receive that one type from this method.
            Throw New Exception("Erro Insert Prod Nota(sql)" _
                                & vbNewLine _
                                & "Mensagem: " _
                                & sqlExc.Message _
                                & vbNewLine _
                                & "Código De Erro: " _
                                & sqlExc.ErrorCode.ToString _
                                & vbNewLine _
                                & "Erro: " _
                                & sqlExc.Errors.ToString _
                                & vbNewLine _
                                & "Linha: " _
                                & sqlExc.LineNumber.ToString _
                                & vbNewLine _
                                & "Exceção: " _
                                & If(sqlExc.InnerException IsNot Nothing, sqlExc.InnerException.Message, String.Empty) _
                                & vbNewLine _
                                & "Class: " _
                                & sqlExc.Class _
                                & vbNewLine _
                                )
        Catch ex As Exception
            InsertProdNota = False
            ' Other errors are wrapped with a fixed prefix; the False set just above has no effect
            ' for the caller, because the exception propagates.
            Throw New Exception("Erro Insert Prod Nota" & vbNewLine & ex.Message)

        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

End Class
