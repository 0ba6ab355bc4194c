' Builds the stock-lot, kit-component and fiscal-registration data for the note being entered on
' FormInv006, using the form's shared state: _strNota for the note header, _strProd for its items,
' drEmpresa for the company row, _dsLote for lot tables and _sLote for queued lot SQL.
' AdicionarLote works in two passes: first it merges lot rows into a _dsLote table keyed by table
' name plus item sequence, then a later call with bGrava set turns that table into lot insert SQL.
' AdicionarKit only appends insert text to the caller's command string and executes nothing.
' CadastraFiscal and CadastraFiscalLocal look up NCM, PIS, COFINS and operation records and run
' their inserts right away. CalculaBaseICMS adds the items' ICMS and taxable totals into the
' caller's variables.
Imports Conexao.ADOSeven
Imports Conexao
Imports CColetor
Imports Auxiliares.Publicas
Imports Almevik

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region "Declaração"

#End Region

#Region "Funções"

#Region "3. Funções Nota"

    ''' <summary>
    ''' Adicionar Lote Produto
    ''' </summary>
    Private Function AdicionarLote(dtLote As DataTable, bGrava As Boolean, sCodProd As String, bSoma As Boolean, bZera As Boolean, iSeq As Integer, Optional lote As String = "") As Boolean

        ' Has two modes. With bGrava False it stores or merges lot rows into _dsLote under the
        ' name dtLote.TableName & iSeq. With bGrava True it reads that stored table back and
        ' appends lot insert SQL to _sLote. Any error is rethrown as a new exception whose message
        ' is prefixed with "Erro AdicionaLote".
        Dim bFound As Boolean
        Dim bExiste As Boolean
        Dim i As Integer = 0
        Dim sLote As String = New String("")
        Dim sQuery As String = New String("")
        Dim sDtFab As String = New String("")
        Dim sDtVenc As String = New String("")
        Dim iTabela As Integer = -1
        Dim dtEstq As New DataTable
        Dim iQtd As Decimal = 0

        Try

            bExiste = False
            bFound = False

            ' Merge mode: nothing touches the database here; _dsLote only holds the lots until the
            ' save pass.
            If bGrava = False Then

                For i = 0 To _dsLote.Tables.Count - 1
                    ' A table for this item already exists, so the incoming lots are merged into
                    ' it rather than added as a second table.
                    If _dsLote.Tables(i).TableName = dtLote.TableName & iSeq Then

                        bFound = True

                        ' Passing an empty dtLote for an existing item removes that item's lot
                        ' table altogether.
                        If dtLote.Rows.Count = 0 Then
                            _dsLote.Tables.Remove(dtLote.TableName & iSeq)

                            Exit For
                        End If

                        ' With bZera the stored lots are cleared first, so the incoming rows
                        ' replace them instead of merging.
                        If bZera Then
                            _dsLote.Tables(i).Rows.Clear()
                        End If

                        For a As Integer = 0 To dtLote.Rows.Count - 1

                            ' bExiste starts True, meaning "not yet stored"; a match on LOTE below
                            ' flips it so the row is updated instead of appended.
                            bExiste = True

                            For j As Integer = 0 To _dsLote.Tables(i).Rows.Count - 1
                                With _dsLote.Tables(i).Rows(j)
                                    If .Item("LOTE") = dtLote.Rows(a).Item("LOTE") Then
                                        bExiste = False

                                        ' A matching lot either takes the new quantity or, with
                                        ' bSoma, adds it as Int32 values: a stored 4 plus an
                                        ' incoming 3 gives 7.
                                        If bSoma = False Then
                                            .Item("QTD") = dtLote.Rows(a).Item("QTD")
                                        Else
                                            .Item("QTD") = Convert.ToInt32(.Item("QTD")) + Convert.ToInt32(dtLote.Rows(a).Item("QTD"))
                                        End If

                                        Exit For
                                    End If
                                End With
                            Next

                            ' The values are passed in column order QTD, VENCIMENTO, FABRICACAO,
                            ' LOTE, so the stored table must keep that layout.
                            If bExiste Then
                                _dsLote.Tables(i).Rows.Add(dtLote.Rows(a).Item("QTD"), dtLote.Rows(a).Item("VENCIMENTO"),
                                                           dtLote.Rows(a).Item("FABRICACAO"), dtLote.Rows(a).Item("LOTE"))
                            End If
                        Next

                        Exit For

                    End If
                Next

                ' No table for this item yet: the lots are added as a new table.
                If bFound = False Then

                    ' A single row is added as is: dtLote itself is renamed with the sequence
                    ' suffix and placed into _dsLote, so the caller's table object now belongs to
                    ' the dataset.
                    If dtLote.Rows.Count = 1 Then

                        dtLote.TableName = dtLote.TableName & iSeq

                        _dsLote.Tables.Add(dtLote)

                        Return True

                    Else
                        ' With more than one row, or none, a fresh table is built that holds one
                        ' row per distinct LOTE with the quantities summed.
                        dtEstq = New DataTable

                        dtEstq.Columns.Add("QTD")
                        dtEstq.Columns.Add("VENCIMENTO")
                        dtEstq.Columns.Add("FABRICACAO")
                        dtEstq.Columns.Add("LOTE")

                        dtEstq.TableName = dtLote.TableName & iSeq

                        For i = 0 To dtLote.Rows.Count - 1

                            sLote = dtLote.Rows(i).Item("LOTE")

                            iQtd = 0
                            ' bExiste goes False when this lot is already in dtEstq, so a lot that
                            ' repeats further down is not added twice.
                            bExiste = True

                            For j As Integer = 0 To dtLote.Rows.Count - 1

                                With dtLote

                                    ' dtEstq does not change inside the j loop, so this check
                                    ' gives the same answer on every j.
                                    If dtEstq.Rows.Count > 0 Then
                                        For b As Integer = 0 To dtEstq.Rows.Count - 1
                                            If sLote = dtEstq.Rows(b).Item("LOTE") Then
                                                bExiste = False

                                                Exit For
                                            End If
                                        Next
                                    End If

                                    If sLote = .Rows(j).Item("LOTE") Then
                                        If bExiste Then
                                            iQtd += Convert.ToInt32(.Rows(j).Item("QTD"))
                                        End If
                                    End If

                                End With

                            Next

                            ' Rows A 2, B 3, A 5 give A 7 and B 3; the dates come from the first A
                            ' row. An empty dtLote adds an empty table.
                            If bExiste = True Then
                                dtEstq.Rows.Add(iQtd, dtLote.Rows(i).Item("VENCIMENTO"),
                                                dtLote.Rows(i).Item("FABRICACAO"), dtLote.Rows(i).Item("LOTE"))
                            End If

                        Next

                        ' Reached only when no table existed for the item; the method then falls
                        ' through to return True.
                        _dsLote.Tables.Add(dtEstq)

                    End If

                End If

            Else
                _oData.DToST(Conexao.Util.PegaData, False)
                iTabela = -1

                ' In save mode an empty lot means there is nothing to write, and the method
                ' returns at once.
                If lote = String.Empty Then
                    Return True
                End If

                For i = 0 To _dsLote.Tables.Count - 1
                    ' Table names are the product code followed by the sequence, so "123" & 7 gives
                    ' "1237". Only the table of this product and sequence that holds the lot is used.
                    If _dsLote.Tables(i).TableName = Trim(sCodProd) & iSeq Then
                        If _dsLote.Tables(i).Select("LOTE ='" & lote.Replace("'", "''") & "'").Length > 0 Then
                            iTabela = i
                            Exit For
                        End If
                    End If
                Next

                ' iTabela stays -1 when no table matches or none holds the lot; _sLote is then
                ' left unchanged.
                If iTabela >= 0 Then
                    sQuery = String.Empty

                    ' Every row of the matched table is written, not just the lot that was passed
                    ' in; the lot value only selects the table.
                    For i = 0 To _dsLote.Tables(iTabela).Rows.Count - 1

                        ' Both dates must pass objAUX.TestData before they are converted with
                        ' CToDT; the first row that fails stops the whole pass with an exception
                        ' naming the lot and product.
                        If objAUX.TestData(_dsLote.Tables(iTabela).Rows(i).Item("VENCIMENTO")) AndAlso
                           objAUX.TestData(_dsLote.Tables(iTabela).Rows(i).Item("FABRICACAO")) Then

                            ' The last argument joins the table index and row index as text, so
                            ' table 2, row 3 gives "23".
                            sQuery = sQuery & StringConexao.InsertLote(_dsLote.Tables(iTabela).Rows(i).Item("LOTE"),
                                                                       Trim(sCodProd),
                                                                       "A", _dsLote.Tables(iTabela).Rows(i).Item("QTD"),
                                                                       _oData.CToDT(_dsLote.Tables(iTabela).Rows(i).Item("VENCIMENTO")),
                                                                       _oData.CToDT(_dsLote.Tables(iTabela).Rows(i).Item("FABRICACAO")),
                                                                       ProPublicas.sCodLoja, _strNota.sNroNota, _strNota.sDtNota, CStr(iTabela) & i, True)
                        Else
                            Throw New Exception("Erro AdicionaLote" & Chr(13) & Chr(10) _
                                                & "Data Fab:" & _dsLote.Tables(iTabela).Rows(i).Item("FABRICACAO") _
                                                & " Venc:" & _dsLote.Tables(iTabela).Rows(i).Item("VENCIMENTO") _
                                                & " do Lote " & _dsLote.Tables(iTabela).Rows(i).Item("LOTE") _
                                                & " Inválido Para o Produto " & Trim(sCodProd) & "!")
                        End If

                    Next

                    ' Each batch is wrapped in CR LF and appended to the form-level _sLote, which
                    ' builds up across calls.
                    _sLote &= Chr(13) & Chr(10) & sQuery & Chr(13) & Chr(10)

                End If

            End If

            Return True

        Catch Ex As Exception
            ' This also wraps the date-validation exception above, so that message carries the
            ' prefix twice.
            Throw New Exception("Erro AdicionaLote" & Chr(13) & Chr(10) & Ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Adiciona Kit
    ''' </summary>
    Private Sub AdicionarKit(sCodProduto As String, iIdeSeqfis As Integer, dRecebido As Decimal, ByRef sCommand As String)

        ' For each component of the kit given by sCodProduto, builds one note-item insert and
        ' appends it to sCommand. It runs no SQL itself, and sCommand stays unchanged when the kit
        ' query fails or returns no rows.
        Dim sDtIni As String = New String("")
        Dim sDtFin As String = New String("")
        Dim sRet As String = New String("")
        Dim sFiltro As String = New String("")
        Dim sEmpresa As String = New String("")
        Dim sOpera As String = New String("")
        Dim sTipo As String = New String("")
        Dim dtProd As New DataTable
        Dim dtTpOpera As New DataTable
        Dim oProduto As New Produtos

        Try

            ' Takes the first eight characters of sDtNota and adds midnight and end-of-day times,
            ' so the "first" check spans the whole note day.
            sDtIni = Me._strNota.sDtNota.Substring(0, 8) & " 00:00:00"
            sDtFin = Me._strNota.sDtNota.Substring(0, 8) & " 23:59:59"

            ' A document longer than 11 characters after trimming is taken as a CNPJ (tipo "S");
            ' 11 or fewer as a CPF (tipo "N").
            If Trim(Me._strNota.sNroCnpj).Length > 11 Then
                sTipo = "S"
            Else
                sTipo = "N"
            End If

            ' A note from a state other than the company's UF is an interstate operation ("F");
            ' from the same state it is "D".
            If Me._strNota.sUfNota <> drEmpresa("UF").ToString Then
                sOpera = "F"
            Else
                sOpera = "D"
            End If

            sEmpresa = "E"

            Me._oComando.CommandText = CommandMovimentacao.ProdutoKit(sCodProduto, ProPublicas.sCodLoja, sTipo, sOpera, sEmpresa)

            If Me._oAdo.GenericReadSql(dtTpOpera, Me._oComando, "Kit") Then

                If dtTpOpera.Rows.Count > 0 Then

                    For i As Integer = 0 To dtTpOpera.Rows.Count - 1

                        '1 - Verifica primeiro produto do kit
                        Me._oComando.CommandText = StringConexao.VerificaPrimeiro(ProPublicas.sCodLoja,
                                                                                  Trim(dtTpOpera.Rows(i).Item("COD_PRODUTO")),
                                                                                  sDtIni, sDtFin)
                        dtProd = New DataTable

                        ' sFiltro ends as "S" when the query fails, returns no rows or returns a
                        ' null COD_PRODUTO. It becomes the item's sFlgPrim.
                        sFiltro = "N"
                        If Me._oAdo.GenericReadSql(dtProd, Me._oComando, "Produto") Then
                            If dtProd.Rows.Count > 0 Then
                                If Not IsDBNull(dtProd.Rows(0).Item("COD_PRODUTO")) Then
                                    sFiltro = "N"
                                Else
                                    sFiltro = "S"
                                End If
                            Else
                                sFiltro = "S"
                            End If
                        Else
                            sFiltro = "S"
                        End If

                        'Cadastro
                        Me._oMsg.lblMSG.Refresh()
                        Me._oMsg.Refresh()

                        '1 - Identificação do Emitente
                        oProduto.sNroCnpj = Trim(Me._strNota.sNroCnpj)
                        oProduto.sNroMod = Trim(Me._strNota.sNroMod)
                        oProduto.sNroSerie = Trim(Me._strNota.sNroSerie)
                        oProduto.sNroNota = Trim(Me._strNota.sNroNota)

                        '2 - Produtos
                        oProduto.sNroCFOP = Trim(dtTpOpera.Rows(i).Item("COD_CFOP").ToString)
                        oProduto.sCodProd = Trim(dtTpOpera.Rows(i).Item("COD_PRODUTO").ToString)
                        oProduto.sDscProd = Trim(dtTpOpera.Rows(i).Item("DSC_PRODUTO").ToString)
                        ' The component quantity scales with the quantity received: 2 kits
                        ' received with QTA_PEDIDO 3 gives 6.
                        oProduto.dQtaPed = dRecebido * dtTpOpera.Rows(i).Item("QTA_PEDIDO")
                        oProduto.dVlrItem = CDec(dtTpOpera.Rows(i).Item("VALOR_VENDA"))
                        oProduto.dVlrDesc = 0
                        oProduto.dVlrBase = 0
                        oProduto.dVlrBaseRet = 0
                        oProduto.dVlrBaseST = 0
                        oProduto.dVlrSubst = 0
                        oProduto.dVLrIPI = 0
                        oProduto.sCodTrib = dtTpOpera.Rows(i).Item("COD_TRIBUTACAO").ToString
                        oProduto.dTributa = CDec(dtTpOpera.Rows(i).Item("PER_TRIBUTACAO"))
                        oProduto.sCodUni = dtTpOpera.Rows(i).Item("COD_UNIDADE").ToString
                        oProduto.sCodSit = dtTpOpera.Rows(i).Item("COD_SITUACAO").ToString
                        oProduto.dVlrLiquido = 0
                        oProduto.dVlrICMS = 0
                        oProduto.sCodLoja = ProPublicas.sCodLoja
                        oProduto.sDtNota = Me._strNota.sDtNota

                        oProduto.dVlrMVA = 0
                        oProduto.sFlgMov = "N"
                        ' The sequence is negated, so parent sequence 5 is stored as -5 on each
                        ' component line.
                        oProduto.sIdeSeqFis = iIdeSeqfis * -1

                        '3 - Estoque
                        oProduto.dQtaEst = dtTpOpera.Rows(i).Item("QTA_ESTOQUE") + (dRecebido * dtTpOpera.Rows(i).Item("QTA_PEDIDO") * dtTpOpera.Rows(i).Item("QTA_EMBALAGEM"))
                        oProduto.dQtaEmb = CDec(dtTpOpera.Rows(i).Item("QTA_EMBALAGEM"))
                        oProduto.dQtaEstAnt = CDec(dtTpOpera.Rows(i).Item("QTA_ESTOQUE"))
                        oProduto.sFlgOpe = "E"

                        oProduto.dVlrPMU = CDec(dtTpOpera.Rows(i).Item("VALOR_PMU"))

                        ' oProduto is reused across components, and dPerFcp and dVlrFCP are not
                        ' assigned in this method, so those two arguments carry whatever values
                        ' oProduto already holds.
                        oProduto.sFlgPrim = sFiltro
                        oProduto.sFlgControl = dtTpOpera.Rows(i).Item("FLAG_CONTROLE").ToString
                        oProduto.sDscClasfis = dtTpOpera.Rows(i).Item("DSC_CLASSIFICACAO").ToString

                        ' Each pass appends one more insert to the ByRef sCommand, which the
                        ' caller must execute.
                        oProduto.dPerReducao = 0

                        'Insert
                        sCommand = sCommand & CommandMovimentacao.InsertNotaProduto(oProduto.sNroCnpj,
                                                                oProduto.sNroNota,
                                                                oProduto.sNroCFOP,
                                                                oProduto.sCodProd,
                                                                oProduto.dQtaPed,
                                                                oProduto.dVlrItem,
                                                                oProduto.dVlrDesc,
                                                                oProduto.dVlrBase,
                                                                oProduto.dVlrSubst,
                                                                oProduto.dVLrIPI,
                                                                oProduto.dTributa,
                                                                oProduto.sCodTrib,
                                                                oProduto.sDscProd,
                                                                oProduto.sCodUni,
                                                                oProduto.sCodSit,
                                                                oProduto.dVlrLiquido,
                                                                oProduto.dVlrICMS,
                                                                oProduto.dVlrMVA,
                                                                oProduto.sCodLoja,
                                                                oProduto.sDtNota,
                                                                oProduto.sFlgMov,
                                                                oProduto.sIdeSeqFis,
                                                                oProduto.dQtaEst,
                                                                oProduto.dQtaEstAnt,
                                                                oProduto.sFlgOpe,
                                                                oProduto.dVlrPMU,
                                                                oProduto.dQtaEmb,
                                                                oProduto.sFlgPrim,
                                                                oProduto.sFlgControl,
                                                                oProduto.sDscClasfis,
                                                                String.Empty,
                                                                Decimal.Zero, Decimal.Zero,
                                                                oProduto.dVlrBaseRet,
                                                                oProduto.dVlrBaseST,
                                                                oProduto.dPerFcp,
                                                                oProduto.dVlrFCP,
                                                                oProduto.dPerReducao)

                    Next

                End If

            End If

        Catch ex As Exception
            ' Errors are rethrown with the "Erro AdicionarKit" prefix, and any inserts already
            ' appended stay in sCommand.
            Throw New Exception("Erro AdicionarKit" & Chr(13) & Chr(10) & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Atualiza Produto
    ''' </summary>
    Private Function CadastraFiscal(sNcm As String, sCodProd As String, sCodPis As String, dPis As Decimal, sCodCofins As String, dCofins As Decimal) As Boolean

        ' Runs each step right away through _oComandoFiscal, apart from _oComando. Returns True
        ' only when the product's NCM update succeeds; otherwise it returns the default False.
        Dim dtTabela As New DataTable
        Dim dtPisCofins As New DataTable
        Dim sCodClass As String = New String("")

        Try

            '1.Verifica NCM
            Me._oComandoFiscal.CommandText = CommandMovimentacao.Classificacao(sNcm.Trim)
            ' If NCM lookup is done first; only when it finds no row is a new classification code
            ' fetched and inserted.
            If Me._oAdo.GenericReadSql(dtTabela, Me._oComandoFiscal, "NCM") Then
                If dtTabela.Rows.Count > 0 Then
                    sCodClass = dtTabela.Rows(0).Item("COD_CLASSIFICACAO").ToString.Trim
                Else
                    'Não tem classificacao
                    Me._oComandoFiscal.CommandText = StringConexao.CodClassfis()
                    ' If neither query yields a row, sCodClass stays empty and step 2 still runs
                    ' with that empty code.
                    If Me._oAdo.GenericReadSql(dtTabela, Me._oComandoFiscal, "NCM") Then
                        If dtTabela.Rows.Count > 0 Then
                            sCodClass = dtTabela.Rows(0).Item("CODIGO").ToString

                            ' The insert result is not checked; the code is used in step 2 either
                            ' way.
                            Me._oComandoFiscal.CommandText = CommandMovimentacao.InsertClassificacao(sCodClass, sNcm.Trim)
                            Me._oAdo.GenericExecSqlNonQuery(Me._oComandoFiscal)
                        End If
                    End If
                End If
            End If

            '2.Atualiza Produto
            Me._oComandoFiscal.CommandText = CommandMovimentacao.AtuNcm(sCodProd, sCodClass)
            ' PIS, COFINS and the trigger step run only when the NCM update succeeds and the
            ' company row has a UF.
            If Me._oAdo.GenericExecSqlNonQuery(Me._oComandoFiscal) Then

                CadastraFiscal = True

                '3.Cadastro PIS / Cofins
                If drEmpresa("UF").ToString <> String.Empty Then

                    '3.1.Verifica PIS
                    If sCodPis <> String.Empty Then
                        dtPisCofins = New DataTable
                        ' PIS and COFINS are looked up by code, entry flag "E" and company UF.
                        ' They are inserted only when absent, so an existing rate is never
                        ' overwritten with dPis or dCofins.
                        Me._oComandoFiscal.CommandText = CommandMovimentacao.Pis(sCodPis, "E", drEmpresa("UF").ToString)
                        If Me._oAdo.GenericReadSql(dtPisCofins, Me._oComandoFiscal, "PIS") Then
                            If dtPisCofins.Rows.Count = 0 Then
                                Me._oComandoFiscal.CommandText =
                                    CommandMovimentacao.InsertPis(sCodPis, dPis, "E", drEmpresa("UF").ToString)

                                Me._oAdo.GenericExecSqlNonQuery(Me._oComandoFiscal)
                            End If
                        End If
                    End If

                    '3.2.Verifica Cofins
                    If sCodCofins <> String.Empty Then
                        dtPisCofins = New DataTable
                        Me._oComandoFiscal.CommandText = CommandMovimentacao.Cofins(sCodCofins, "E", drEmpresa("UF").ToString)
                        If Me._oAdo.GenericReadSql(dtPisCofins, Me._oComandoFiscal, "COFINS") Then
                            If dtPisCofins.Rows.Count = 0 Then
                                Me._oComandoFiscal.CommandText =
                                    CommandMovimentacao.InsertCofins(sCodCofins, dCofins, "E", drEmpresa("UF").ToString)

                                Me._oAdo.GenericExecSqlNonQuery(Me._oComandoFiscal)
                            End If
                        End If
                    End If

                    '3.3.Trigger
                    If drEmpresa("COD_REGIME").ToString <> String.Empty Then
                        ' The DadosProduto command needs a tax regime on the company row and at
                        ' least one of the PIS or COFINS codes.
                        If sCodPis <> String.Empty OrElse sCodCofins <> String.Empty Then
                            Me._oComandoFiscal.CommandText = CommandMovimentacao.DadosProduto(sCodProd, drEmpresa("UF").ToString, "E",
                                                                                              drEmpresa("COD_REGIME").ToString,
                                                                                              sCodPis, sCodCofins)
                            Me._oAdo.GenericExecSqlNonQuery(Me._oComandoFiscal)
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' All failures surface as one exception with the "Erro CadastraFiscal" prefix.
            Throw New Exception("Erro CadastraFiscal" & Chr(13) & Chr(10) & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Atualiza Produto Local
    ''' </summary>
    Private Function CadastraFiscalLocal(sNcm As String,
                                         sCodPis As String,
                                         sCodCofins As String,
                                         sCpf As String,
                                         sCfop As String,
                                         sTrib As String,
                                         sSit As String,
                                         dPis As Decimal,
                                         dCofins As Decimal,
                                         dTrib As Decimal,
                                         dIpi As Decimal)

        ' Declared without a return type, so it returns Object. The value is that of the last
        ' insert that ran, or False if none ran, so an earlier failed insert can be hidden by a
        ' later success.
        Dim dtTabela As New DataTable
        Dim sCodClass As String = New String("")

        Try

            ' Set first so that a call that finds everything already registered returns False.
            CadastraFiscalLocal = False

            '1.Verifica NCM
            Me._oComando.CommandText = CommandMovimentacao.Classificacao(sNcm.Trim)
            If Me._oAdo.GenericReadSql(dtTabela, Me._oComando, "NCM") Then

                If dtTabela.Rows.Count > 0 Then

                    sCodClass = dtTabela.Rows(0).Item("COD_CLASSIFICACAO").ToString.Trim

                Else

                    'Não tem classificacao
                    Me._oComando.CommandText = StringConexao.CodClassfis()
                    If Me._oAdo.GenericReadSql(dtTabela, Me._oComando, "NCM") Then

                        If dtTabela.Rows.Count > 0 Then

                            sCodClass = dtTabela.Rows(0).Item("CODIGO").ToString

                            Me._oComando.CommandText = CommandMovimentacao.InsertClassificacao(sCodClass, sNcm.Trim)
                            ' The NCM lookup and insert repeat CadastraFiscal's step 1 but use
                            ' _oComando and record the insert result.
                            CadastraFiscalLocal = Me._oAdo.GenericExecSqlNonQuery(Me._oComando)

                        End If

                    End If

                End If

            End If

            '2.Verifica PIS
            If sCodPis <> String.Empty Then

                dtTabela = New DataTable

                ' Unlike CadastraFiscal, PIS and COFINS are checked and inserted without a UF
                ' argument.
                Me._oComando.CommandText = CommandMovimentacao.Pis(sCodPis, "E")
                If Me._oAdo.GenericReadSql(dtTabela, Me._oComando, "PIS") Then
                    If dtTabela.Rows.Count = 0 Then
                        Me._oComando.CommandText =
                            CommandMovimentacao.InsertPis(sCodPis, dPis, "E")
                        CadastraFiscalLocal = Me._oAdo.GenericExecSqlNonQuery(Me._oComando)
                    End If
                End If

            End If

            '3.Verifica Cofins
            If sCodCofins <> String.Empty Then

                dtTabela = New DataTable

                Me._oComando.CommandText = CommandMovimentacao.Cofins(sCodCofins, "E")
                If Me._oAdo.GenericReadSql(dtTabela, Me._oComando, "COFINS") Then
                    If dtTabela.Rows.Count = 0 Then
                        Me._oComando.CommandText =
                            CommandMovimentacao.InsertCofins(sCodCofins, dCofins, "E")
                        CadastraFiscalLocal = Me._oAdo.GenericExecSqlNonQuery(Me._oComando)
                    End If
                End If

            End If

            '4.Verifica Situação
            dtTabela = New DataTable

            ' The trimmed CST is kept in sSit, so step 5 inserts the same trimmed value.
            sSit = Trim(sSit)
            Me._oComando.CommandText = CommandMovimentacao.Situacao(sSit)
            ' An unknown CST throws and stops the method before any operation is inserted; if the
            ' query itself fails, the check is skipped.
            If Me._oAdo.GenericReadSql(dtTabela, Me._oComando, "CST") Then
                If dtTabela.Rows.Count < 1 Then
                    Throw New Exception("Situação Tributária [" & sSit & "] não Localizada !")
                End If
            End If

            '5.Verifica Operacao
            dtTabela = New DataTable

            ' The operation record needs a store code, classification, document, NCM and CFOP; if
            ' any one is empty, step 5 is skipped without error.
            If ProPublicas.sCodLoja <> String.Empty Then
                If sCodClass <> String.Empty Then
                    If sCpf <> String.Empty Then
                        If sNcm <> String.Empty Then
                            If sCfop <> String.Empty Then
                                Me._oComando.CommandText = CommandMovimentacao.Operacao(ProPublicas.sCodLoja, sCpf, "E", "B", sCodClass, "D")
                                If Me._oAdo.GenericReadSql(dtTabela, Me._oComando, "Operacao") Then
                                    If dtTabela.Rows.Count = 0 Then
                                        Me._oComando.CommandText =
                                            CommandMovimentacao.InserirOperacao(sCodClass, sCfop, sTrib, sSit, dTrib, sCpf, dIpi, sCodPis, sCodCofins, ProPublicas.sCodLoja)

                                        ' Inserted only when the store, document and
                                        ' classification have no matching operation yet, so
                                        ' repeated calls do not duplicate it.
                                        CadastraFiscalLocal = Me._oAdo.GenericExecSqlNonQuery(Me._oComando, True)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors, including the unknown CST, are rethrown with the "Erro CadastraFiscalLocal -
            ' " prefix.
            Throw New Exception("Erro CadastraFiscalLocal - " & Chr(13) & Chr(10) & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Adds to the ByRef totals instead of resetting them, so the caller must start them at zero.
    ''' Errors are shown in a message box, not rethrown, so the caller gets partial sums on failure.
    ''' </summary>
    Private Sub CalculaBaseICMS(ByRef dBase As Decimal, ByRef dIcms As Decimal, ByRef dIsento As Decimal)

        Dim sBase As String = String.Empty

        Try

            ' Each note item in _strProd adds its ICMS value no matter how it is taxed.
            For i As Integer = 0 To Me._strProd.Count - 1

                dIcms += Convert.ToDecimal(Me._strProd.Item(i).dVlrICMS)

                ' The item's taxation code is mapped through the TRIBUTACAO table to a type
                ' letter, and case is ignored.
                sBase = ProPublicas.GetCodTab(Me._strProd.Item(i).sCodTrib, "TRIBUTACAO", "", Nothing)
                sBase = sBase.ToUpper

                ' Types "F" and "I" are left out of the base: items of 100 (other type), 50 ("I")
                ' and 30 ("F") give base 100 and exempt 50.
                If sBase <> "F" AndAlso sBase <> "I" Then
                    dBase += Convert.ToDecimal(Me._strProd.Item(i).dVlrLiquido)
                End If

                ' Only type "I" counts as exempt; the "F" amount goes into neither total.
                If sBase = "I" Then
                    dIsento += Convert.ToDecimal(Me._strProd.Item(i).dVlrLiquido)
                End If

            Next

        Catch ex As Exception
            ' The message box is owned by the form, and the loop stops at the failing item.
            MessageBox.Show(Me, ex.Message, "Erro CalculaBaseICMS", MessageBoxButtons.OK, MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try

    End Sub

#End Region

#End Region

End Class
