' Manages a receiving form's lot (batch) data, kit components, new product codes, alternative
' codes and product activation. Lot rows are staged in the shared DataSet _dsLote, one table per
' product and sequence. AdicionarLote later turns a staged table into insert text that accumulates
' in _slote. AlteraLote renames staged tables when a CFOP changes. AdicionarKit appends
' kit-component insert text to a caller-owned string instead of executing it. Most methods reuse
' the shared _oComando, so each one sets CommandText and clears Parameters before its own query.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.FileTXT
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Almevik
Imports Almevik.ProPublicas
Imports Almevik.StringConexao
Imports CpaRec001.ClassComando
Imports System.IO
Imports System.Data.SqlClient
Imports System.Drawing.Color

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two modes. With bGrava False it merges dtLote into the _dsLote table named
    ''' dtLote.TableName plus iSeq. With bGrava True it builds insert text for the staged table
    ''' holding the given lote and appends it to _slote.
    ''' </summary>
    Private Function AdicionarLote(dtLote As DataTable, bGrava As Boolean, sCodProd As String, bSoma As Boolean, bZera As Boolean, iSeq As Integer, Optional lote As String = "") As Boolean
        Dim bExiste, bprNota, bneTable As Boolean
        Dim I As Integer = 0, sLote As String = String.Empty, sddFab As String = String.Empty, sddVenc As String = String.Empty, sSeq As String = String.Empty
        Dim itemI As Integer = -1

        Dim dtBaixa As New DataTable, iQtdBx As Decimal = 0

        Dim drMaxLote As DataRow

        Try
            bneTable = False
            bExiste = False

            If bGrava = False Then

                For I = 0 To _dsLote.Tables.Count - 1

                    ' The staged table's name is the incoming name with the sequence appended,
                    ' e.g. "123" with iSeq 2 matches "1232".
                    If _dsLote.Tables(I).TableName = dtLote.TableName & CStr(iSeq) Then

                        bneTable = True
                        ' An incoming table with no rows drops the staged table for this sequence,
                        ' which discards all its lots.
                        If dtLote.Rows.Count = 0 Then
                            _dsLote.Tables.Remove(dtLote.TableName & CStr(iSeq))
                            Exit For
                        End If

                        ' bZera replaces the staged rows instead of merging into them.
                        If bZera = True Then
                            _dsLote.Tables(I).Rows.Clear()
                        End If

                        For j As Integer = 0 To dtLote.Rows.Count - 1

                            ' bExiste is used inverted here: True means the lot has not been found
                            ' yet and must be added as a new row.
                            bExiste = True

                            With _dsLote.Tables(I)
                                For k As Integer = 0 To .Rows.Count - 1

                                    With .Rows(k)


                                        If .Item("LOTE") = dtLote.Rows(j).Item("LOTE") Then

                                            bExiste = False

                                            ' When a lot already exists, its quantity is
                                            ' overwritten, or summed when bSoma is True. For
                                            ' example, a staged QTD of 5 and an incoming 3 gives
                                            ' 3, or 8 with bSoma.
                                            If bSoma = False Then
                                                .Item("QTD") = dtLote.Rows(j).Item("QTD")
                                            Else
                                                .Item("QTD") = Convert.ToInt32(.Item("QTD")) + Convert.ToInt32(dtLote.Rows(j).Item("QTD"))
                                            End If

                                            Exit For
                                        End If

                                    End With

                                Next

                            End With

                            If bExiste = True Then


                                ' Values are passed by position, so the staged table's columns
                                ' must be in the order QTD, VENCIMENTO, FABRICACAO, LOTE.
                                _dsLote.Tables(I).Rows.Add(dtLote.Rows(j).Item("QTD"), dtLote.Rows(j).Item("VENCIMENTO"), dtLote.Rows(j).Item("FABRICACAO"), dtLote.Rows(j).Item("LOTE"))

                            End If

                        Next
                        ' Only the first table with a matching name is processed.
                        Exit For
                    End If

                Next

                If bneTable = False Then

                    ' A single-row table is added as the same DataTable instance after being
                    ' renamed, so the caller's object becomes part of _dsLote.
                    If dtLote.Rows.Count = 1 Then

                        dtLote.TableName = dtLote.TableName & CStr(iSeq)
                        _dsLote.Tables.Add(dtLote)
                        Exit Function

                    End If

                    ' Columns added by name only are String columns, so quantities and dates are
                    ' stored here as text.
                    Dim dtLoteFab As New DataTable

                    dtLoteFab.Columns.Add("QTD")
                    dtLoteFab.Columns.Add("VENCIMENTO")
                    dtLoteFab.Columns.Add("FABRICACAO")
                    dtLoteFab.Columns.Add("LOTE")
                    dtLoteFab.TableName = dtLote.TableName & CStr(iSeq)

                    ' Collapses duplicate lots: each lot's quantities are summed over all rows,
                    ' and the dates come from its first row. For example, rows A:2, B:1, A:3 give
                    ' A:5 and B:1. The third row is skipped because A is already in dtLoteFab.
                    For I = 0 To dtLote.Rows.Count - 1

                        sLote = dtLote.Rows(I).Item("LOTE")

                        iQtdBx = 0

                        bExiste = True

                        With dtLote

                            For j As Integer = 0 To dtLote.Rows.Count - 1

                                If dtLoteFab.Rows.Count > 0 Then

                                    For k As Integer = 0 To dtLoteFab.Rows.Count - 1

                                        If sLote = dtLoteFab.Rows(k).Item("LOTE") Then

                                            bExiste = False
                                            Exit For

                                        End If

                                    Next

                                End If


                                If sLote = .Rows(j).Item("LOTE") Then
                                    If bExiste = True Then
                                        iQtdBx = iQtdBx + CDec(Convert.ToInt32(.Rows(j).Item("QTD")))
                                    End If
                                End If

                            Next
                        End With

                        If bExiste Then
                            dtLoteFab.Rows.Add(iQtdBx, dtLote.Rows(I).Item("VENCIMENTO"), dtLote.Rows(I).Item("FABRICACAO"), dtLote.Rows(I).Item("LOTE"))
                        End If

                    Next

                    _dsLote.Tables.Add(dtLoteFab)

                End If

            Else
                sddFab = _oData.DToST(PegaData, False)

                itemI = -1
                ' An empty lote writes nothing and reports success.
                If lote = String.Empty Then
                    Return True
                Else
                    For i = 0 To _dsLote.Tables.Count - 1

                        ' Removes as many trailing characters as iSeq has digits and compares the
                        ' rest to the product code, e.g. "7891" with iSeq 1 gives "789". A name
                        ' shorter than that raises an error that is wrapped below.
                        If _dsLote.Tables(i).TableName.Substring(0, _dsLote.Tables(i).TableName.Length - iSeq.ToString.Length) = Trim(sCodProd) Then

                            If _dsLote.Tables(i).Select("LOTE ='" & lote & "'").Length > 0 Then
                                itemI = i
                                Exit For
                            End If

                        End If

                    Next

                End If

                ' When no staged table holds the lot, itemI stays -1 and nothing is appended, but
                ' the result is still True.
                If (itemI >= 0) Then

                    sLote = String.Empty

                    ' Every row of the found table is written, not only the row for lote. Each
                    ' row's key is the table index followed by the row index, e.g. table 2, row 10
                    ' gives "210".
                    For i = 0 To _dsLote.Tables(itemI).Rows.Count - 1

                        If objAUX.TestData(_dsLote.Tables(itemI).Rows(i).Item("VENCIMENTO")) AndAlso objAUX.TestData(_dsLote.Tables(itemI).Rows(i).Item("FABRICACAO")) Then
                            sLote = sLote & InsertLote(_dsLote.Tables(itemI).Rows(i).Item("LOTE"), Trim(sCodProd), "A", _dsLote.Tables(itemI).Rows(i).Item("QTD"), _oData.CToDT(_dsLote.Tables(itemI).Rows(i).Item("VENCIMENTO")), _oData.CToDT(_dsLote.Tables(itemI).Rows(i).Item("FABRICACAO")), _sCodLoja, Trim(NotaTextBox.Text), _sDtNota, CStr(itemI) & CStr(i), True)
                        Else
                            ' One row with an invalid date aborts the whole call. Text built for
                            ' earlier rows in this call is discarded because _slote is only
                            ' extended afterwards.
                            Throw New Exception("Erro AdicionaLote" & vbCrLf & "Data Fab:" & _dsLote.Tables(itemI).Rows(i).Item("FABRICACAO") & " Venc:" & _dsLote.Tables(itemI).Rows(i).Item("VENCIMENTO") & " do Lote " & _dsLote.Tables(itemI).Rows(i).Item("LOTE") & " Inválido Para o Produto " & Trim(sCodProd) & "!")
                        End If

                    Next

                    ' _slote keeps growing across calls, with each block separated by line breaks.
                    _slote = _slote & vbCrLf & sLote & vbCrLf

                End If

            End If

            AdicionarLote = True


        Catch ex As Exception
            ' The wrapping repeats the prefix, so a date error reaches the caller with "Erro
            ' AdicionaLote" twice.
            Throw New Exception("Erro AdicionaLote" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads the components of a kit product and, for each one, fills the shared _itens and appends
    ''' InsertNotaProduto text to sCommand. Nothing is executed here; the caller runs the
    ''' accumulated text.
    ''' </summary>
    Private Sub AdicionarKit(sCodProduto As String, iIdeSeqfis As Integer, dRecebido As Decimal, ByRef sCommand As String)

        Dim sHrIni As String = String.Empty
        Dim sHrFin As String = String.Empty
        Dim sStatus As String = String.Empty
        Dim sTempo As String = String.Empty
        Dim sFlgUnitario As String = String.Empty
        Dim sFlgOrig As String = String.Empty
        Dim sTpItem As String = String.Empty

        Dim dtProduto As New DataTable
        Dim dtKit As New DataTable

        Try
            ' Uses the first eight characters of _sDtNota as the day, giving a range from midnight
            ' to 23:59:59. A shorter value makes Substring throw.
            sHrIni = _sDtNota.Substring(0, 8) & " 00:00:00"
            sHrFin = _sDtNota.Substring(0, 8) & " 23:59:59"

            ' The trimmed CNPJ text's length picks the origin flag: more than 11 characters gives
            ' "S", otherwise "N".
            If Trim(CnpjTextBox.Text).Length > 11 Then
                sFlgOrig = "S"
            Else
                sFlgOrig = "N"
            End If

            ' A manufacturer in a different UF from the company gives "F"; the same UF gives "D".
            If _drFabricante.Item("UF").ToString <> drEmpresa.Item("UF").ToString Then
                sFlgUnitario = "F"
            Else
                sFlgUnitario = "D"
            End If

            sTpItem = "E"

            _oComando.CommandText = ProdutoKit(sCodProduto, _sCodLoja, sFlgOrig, sFlgUnitario, sTpItem)

            ' And evaluates both sides, but dtKit is freshly created, so Rows.Count is safe even
            ' when the read fails.
            If _oAdo.GenericReadSql(dtKit, _oComando, "Kit", Nothing, True) = True And dtKit.Rows.Count > 0 Then

                For i = 0 To dtKit.Rows.Count - 1

                    _oComando.CommandText = VerificaPrimeiro(_sCodLoja, Trim(dtKit.Rows(i).Item("COD_PRODUTO")), sHrIni, sHrFin)
                    dtProduto = New DataTable

                    ' The flag stays "N" only when VerificaPrimeiro returns a row whose
                    ' COD_PRODUTO is not null. No row, a failed read or a null code give "S".
                    sStatus = "N"

                    If _oAdo.GenericReadSql(dtProduto, _oComando, "Produto", Nothing, True) = True And dtProduto.Rows.Count > 0 Then

                        If dtProduto.Rows(0).Item("COD_PRODUTO") IsNot DBNull.Value Then
                            sStatus = "N"
                        Else
                            sStatus = "S"
                        End If

                    Else
                        sStatus = "S"
                    End If

                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    With _itens
                        .sNroCnpj = Trim(CnpjTextBox.Text)
                        .sNroMod = Trim(ModeloTextBox.Text)
                        .sNroSerie = Trim(SerieTextBox.Text)
                        .sNroNota = Trim(NotaTextBox.Text)
                        .sNroCFOP = Trim(dtKit.Rows(i).Item("COD_CFOP").ToString)
                        .sCodProd = Trim(dtKit.Rows(i).Item("COD_PRODUTO").ToString)
                        .sDscProd = Trim(dtKit.Rows(i).Item("DSC_PRODUTO").ToString)
                        ' Ordered quantity is the received kit quantity times the component's
                        ' per-kit quantity, e.g. 4 kits × 3 = 12.
                        .dQtaPed = dRecebido * dtKit.Rows(i).Item("QTA_PEDIDO")
                        .dVlrItem = CDec(dtKit.Rows(i).Item("VALOR_VENDA"))
                        .dVlrDesc = 0
                        .dVlrBase = 0
                        .dVlrBaseRet = 0
                        .dVlrBaseST = 0

                        ' Both branches set the substitution value to zero, so the state
                        ' comparison has no effect on the result.
                        If _drFabricante.Item("COD_ESTADO") = drEmpresa.Item("COD_ESTADO") Then
                            .dVlrSubst = 0
                        Else
                            .dVlrSubst = 0
                        End If

                        .dVLrIPI = 0

                        .sCodTrib = dtKit.Rows(i).Item("COD_TRIBUTACAO").ToString
                        .dTributa = CDec(dtKit.Rows(i).Item("PER_TRIBUTACAO"))
                        .sCodUni = dtKit.Rows(i).Item("COD_UNIDADE").ToString
                        .sCodSit = dtKit.Rows(i).Item("COD_SITUACAO").ToString
                        .dVlrIPIL = 0
                        .dVlrICMS = 0

                        .sCodLoja = _sCodLoja
                        .sDtNota = _sDtNota
                        .dVlrMVA = 0
                        .sFlgMov = "R"
                        ' The fiscal sequence is stored negated, e.g. 5 becomes "-5".
                        .sIdeSeqFis = CStr(iIdeSeqfis * -1)

                        ' The new stock is the current stock plus received × per-kit × package
                        ' quantity, e.g. 10 + 4 × 3 × 6 = 82.
                        .dQtaEst = dtKit.Rows(i).Item("QTA_ESTOQUE") + (dRecebido * dtKit.Rows(i).Item("QTA_PEDIDO") * dtKit.Rows(i).Item("QTA_EMBALAGEM"))
                        .dQtaEmb = CDec(dtKit.Rows(i).Item("QTA_EMBALAGEM"))
                        .dQtaEstAnt = CDec(dtKit.Rows(i).Item("QTA_ESTOQUE"))
                        .sFlgOpe = "E"
                        .dVlrPMU = CDec(dtKit.Rows(i).Item("VALOR_PMU"))
                        .sFlgPrim = sStatus
                        .sFlgControl = dtKit.Rows(i).Item("FLAG_CONTROLE").ToString
                        .sDscClasfis = dtKit.Rows(i).Item("DSC_CLASSIFICACAO").ToString
                        .dPerReducao = 0
                        ' dPerFcp, dVlrFCP, dBaseRetida, dIcmsRetido and dIcmsSubstituto are not
                        ' set in this loop, so they carry whatever _itens last held.
                        sCommand = sCommand & ClassComando.InsertNotaProduto(.sNroCnpj, .sNroNota, .sNroCFOP, .sCodProd, .dQtaPed, .dVlrItem, .dVlrDesc, .dVlrBase, .dVlrSubst, .dVLrIPI, .dTributa, .sCodTrib, .sDscProd, .sCodUni, .sCodSit, .dVlrIPIL, .dVlrICMS, .dVlrMVA, .sCodLoja, .sDtNota, .sFlgMov, .sIdeSeqFis, .dQtaEst, .dQtaEstAnt, .sFlgOpe, .dVlrPMU, .dQtaEmb, .sFlgPrim, .sFlgControl, .sDscClasfis, String.Empty, Decimal.Zero, Decimal.Zero, .dVlrBaseRet, .dVlrBaseST, .dPerFcp, .dVlrFCP, .dPerReducao, .dBaseRetida, .dIcmsRetido, .dIcmsSubstituto)

                    End With

                Next

            End If

        Catch ex As Exception
            Throw New Exception("Erro AdicionarKit" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a product code: the value read by MaxProduto if that read succeeds, otherwise a
    ''' random code. Any exception gives an empty string.
    ''' </summary>
    Public Function AdicionarCodigo() As String

        Dim CodigoSoma As String = String.Empty

        Dim ds As New DataTable

        Try
            _oComando.CommandText = MaxProduto(sCodLoja, "1")
            _oComando.Parameters.Clear()
            If _oAdo.GenericReadSql(ds, _oComando, "Produto", Nothing, True) Then

                ' Val reads the leading number and yields 0 for non-numeric text, e.g. "00123"
                ' becomes "123".
                CodigoSoma = Val(ds.Rows(0).Item(0).ToString)
                Return CodigoSoma

            End If

            Do

                ' Rnd with a positive argument returns the next value in [0,1). Removing the
                ' leading "0," or "0." keeps the digits, e.g. 0.7055475 becomes "7055475".
                CodigoSoma = Rnd(100000000000000).ToString.Replace("0,", "").Replace("0.", "")

                _oComando.Parameters.Clear()
                _oComando.CommandText = "select cod_produto from tb_produto_basico where cod_produto = @CODPRODUTO"
                _oComando.Parameters.AddWithValue("@CODPRODUTO", CodigoSoma)

            Loop While _oAdo.GenericReadSql(ds, _oComando, "Produto", Nothing, True)
            ' The loop repeats while the lookup reports success and returns the first code for
            ' which it does not.
            Return CodigoSoma
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Renames staged lot tables for a CFOP change. With sCfopD set, "-sCfop" becomes "-sCfopD",
    ''' e.g. "123-5102" becomes "123-1102". Without it, everything after the first hyphen is
    ''' replaced by sCfop.
    ''' </summary>
    Private Sub AlteraLote(sCfop As String, sCfopD As String)
        Dim sTableName As String = String.Empty
        Dim itemI As Integer = -1


        Try

            If _dsLote.Tables.Count > 0 Then

                For i = 0 To _dsLote.Tables.Count - 1

                    With _dsLote.Tables(i)

                        If sCfopD <> String.Empty Then

                            If .TableName.IndexOf("-" & sCfop) >= 0 Then
                                .TableName = .TableName.Replace("-" & sCfop, "-" & sCfopD)
                            End If

                        Else
                            itemI = .TableName.IndexOf("-")

                            ' Only names with a hyphen after the first character are renamed;
                            ' names without one are left unchanged.
                            If itemI > 0 Then

                                sTableName = .TableName.Substring(0, itemI)
                                sTableName = sTableName & "-" & sCfop
                                .TableName = sTableName

                            End If

                        End If

                    End With

                Next

            End If

        Catch Ex As Exception
            ' Errors are shown rather than thrown. A rename that duplicates an existing table name
            ' stops the loop, so later tables keep their old names.
            MessageBox.Show(Me, Ex.Message, "Erro AlteraLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the per-user file made of sPathArq, "CPM" and the user name. Returns True when the
    ''' file is deleted or was already absent, and False after showing any error.
    ''' </summary>
    Private Function ApagaArq() As Boolean
        Dim itemI As Boolean
        Try
            itemI = False
            Dim F As DataTable

            If IO.File.Exists(sPathArq & "CPM" & ProPublicas.sUser) = True Then

                IO.File.Delete(sPathArq & "CPM" & ProPublicas.sUser)
                itemI = True
            Else
                itemI = True
            End If

        Catch Ex As Exception

            itemI = False
            MessageBox.Show(Me, Ex.Message, "Erro ApagaArq", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return itemI
    End Function

    ''' <summary>
    ''' Tells the user the product will be activated, runs AtivaProd and, on success, records an
    ''' occurrence dated by the company's billing date. Returns the execution result.
    ''' </summary>
    Private Function Ativa_Produto(sCodProd As String) As Boolean
        Dim bst As Boolean
        Dim msgEsc As String = String.Empty

        Try

            MessageBox.Show(Me, "O Produto Com Código " & sCodProd & " Está Inativo e Será Ativado Automaticamente. Verifique no Cadastro de Produto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

            If _bLojas = True Then
                ' This question is asked only when _bLojas is set and defaults to No. Answering
                ' Yes selects the all-stores command and adds the extra note to the log text.
                If MessageBox.Show(Me, " Confirma Ativar Produto Para Todas as Lojas ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    msgEsc = "Para Todas as Lojas."
                    _oComando.CommandText = AtivaProd(True)
                Else
                    _oComando.CommandText = AtivaProd(False)
                End If
            Else
                _oComando.CommandText = AtivaProd(False)
            End If

            With _oComando.Parameters

                .Clear()
                .AddWithValue("@CODPROD", sCodProd)
                .AddWithValue("@CODLOJA", _sCodLoja)

                bst = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                If bst = True Then

                    Registra_Ocor("Produto " & sCodProd & "Ativo na Recepção." & msgEsc & " Nota: " & NotaTextBox.Text & " Fornecedor " & _drFabricante.Item("COD_FABRICANTE").ToString, _oData.DToST(CDate(drEmpresa.Item("DTA_FATURAMENTO")), False), _sCodLoja, "G", sCodProd, ProPublicas.sUser, Nothing)

                End If


            End With

        Catch ex As Exception

            ' Failures are rethrown with the method name as a prefix, so the caller decides how to
            ' report them.
            Throw New Exception("Ativa_Produto" & vbCrLf & ex.Message)

        End Try

        Return bst

    End Function

    ''' <summary>
    ''' For each grid row with a non-blank ALTERNATIVO, reads the stored alternative for that
    ''' product, store and manufacturer. It updates the stored value when it differs and inserts one
    ''' when none exists. Blank cells are skipped, so nothing is ever removed.
    ''' </summary>
    Private Sub AtualizaAlternativo()
        Dim _DtAlt As New DataTable

        Try

            ' Closes any earlier progress window before opening a new one, and the Finally block
            ' closes this one on every exit.
            FechaShow(_oMsg)

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Codigo Alternativo"

            _oMsg.Show()

            _oMsg.Refresh()
            For Qprod = 0 To ProdutosDataGridView.Rows.Count - 1

                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()

                If Trim(ProdutosDataGridView.Rows(Qprod).Cells("ALTERNATIVO").Value.ToString) <> String.Empty Then

                    ' CommandText is reset on each row because an update or insert from the
                    ' previous row replaced it.
                    _oComando.CommandText = RecAlternativo()
                    _DtAlt = New DataTable

                    With _oComando.Parameters

                        .Clear()
                        .AddWithValue("@CODPRODUTO", ProdutosDataGridView.Rows(Qprod).Cells("CODIGO").Value)
                        .AddWithValue("@CODLOJA", _sCodLoja)
                        .AddWithValue("@CODFABRICANTE", _drFabricante.Item("COD_FABRICANTE"))

                        ' When the read fails, that row is skipped without notice.
                        If _oAdo.GenericReadSql(_DtAlt, _oComando, "Alternativo", Nothing, True) = True Then

                            If _DtAlt.Rows.Count > 0 Then

                                If ProdutosDataGridView.Rows(Qprod).Cells("ALTERNATIVO").Value <> _DtAlt.Rows(0).Item("COD_ALTERNATIVO") Then

                                    _oComando.CommandText = RecUpdateAlternativo()
                                    With _oComando.Parameters

                                        .Clear()
                                        .AddWithValue("@CODALTERNATIVO", ProdutosDataGridView.Rows(Qprod).Cells("ALTERNATIVO").Value)
                                        .AddWithValue("@CODPRODUTO", ProdutosDataGridView.Rows(Qprod).Cells("CODIGO").Value)
                                        .AddWithValue("@CODLOJA", _sCodLoja)
                                        .AddWithValue("@CODFABRICANTE", _drFabricante.Item("COD_FABRICANTE"))

                                        ' The execution result is ignored, so a failed update does
                                        ' not stop the loop.
                                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                                    End With

                                End If

                            Else

                                _oComando.CommandText = RecInsertAlternativo()

                                With _oComando.Parameters

                                    .Clear()
                                    .AddWithValue("@CODALTERNATIVO", ProdutosDataGridView.Rows(Qprod).Cells("ALTERNATIVO").Value)
                                    .AddWithValue("@CODPRODUTO", ProdutosDataGridView.Rows(Qprod).Cells("CODIGO").Value)
                                    .AddWithValue("@CODLOJA", _sCodLoja)
                                    .AddWithValue("@CODFABRICANTE", _drFabricante.Item("COD_FABRICANTE"))

                                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)


                                End With

                            End If

                        End If

                    End With

                End If

            Next


        Catch ex As Exception
            ' The first error stops the remaining rows; rows already updated or inserted stay
            ' written.
            MessageBox.Show(Me, ex.Message, "Erro Atualiza Alternativo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try

    End Sub

End Class
