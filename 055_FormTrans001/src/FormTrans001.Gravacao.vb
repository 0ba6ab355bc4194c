' Saves a store-to-store transfer in three ordered steps that share the form's _oComando command
' and the _drTrans and _sTransfer fields. InsertTrans inserts a pending transfer header and reads
' it back into _drTrans. InsertTransProd then runs once per chosen grid row and appends an item
' insert statement to _sTransfer, taking the transfer number from _drTrans. GravaProdutos runs the
' whole accumulated batch and deletes the header again if the batch fails. The other methods
' handle the product grid (marking rows, building its table, clearing the detail labels) and write
' a text report that is sent for printing.
Imports Almevik
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Conexao.GenericParameter

Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

    #Region "Propriedades Privadas"

    #End Region

    #Region "Métodos Privados"

    ''' <summary>
    ''' Runs the item statements gathered in _sTransfer as one command text. It returns False
    ''' without touching the database when nothing was gathered. It does not reset _sTransfer
    ''' afterwards.
    ''' </summary>
    Private Function GravaProdutos() As Boolean
        Dim bRetorno As Boolean

        Try
            bRetorno = False

            ' Stays empty until InsertTransProd has appended at least one item statement.
            If _sTransfer <> String.Empty Then
                _oComando.CommandText = _sTransfer
                bRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                If bRetorno = False Then
                    MessageBox.Show(Me, "Não Foi Possível Adicionar Nova Transfêrencia !", "Errom InsertMov", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' If the item batch fails, the header from InsertTrans would be left with no
                    ' items, so it is deleted by its transfer number. This needs _drTrans to still
                    ' hold that header row.
                    _oComando.CommandText = CommandTransferencia.DeleteTransferencia()
                    With _oComando.Parameters
                        ' The parameter list is cleared so the delete carries only its own
                        ' transfer number.
                        .Clear()
                        .AddWithValue("@NROTRANSLOJA", _drTrans("NRO_TRANSLOJA").ToString)
                    End With

                    ' The method still returns False after this cleanup, whether or not the delete
                    ' succeeds. A failed delete only adds a warning.
                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                        MessageBox.Show("Não Foi Possível Limpar Transferência, " & vbCrLf & "Entre em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If
        Catch ex As Exception
            bRetorno = False
            MessageBox.Show(Me, ex.Message, "Erro GravaProdutos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Writes sLinha to a per-user text file in the current directory and passes that file to
    ''' Auxiliares.SReport.EnvImp. An empty sLinha produces no file and shows a message instead.
    ''' </summary>
    Private Sub Imprimir(ByVal sLinha As String)
        Dim _oArq As New Auxiliares.SFiles
        Dim sCaminho As String
        Dim sCopias As String
        Dim oFileStream As System.IO.FileStream = Nothing

        Try
            If sLinha <> String.Empty Then

                ' The user code is part of the file name, so each user writes to their own file
                ' and an earlier report from the same user is overwritten.
                sCaminho = CurDir() & "\EXC002" & ProPublicas.sUser & ".TXT"
                If System.IO.File.Exists(sCaminho) = True Then
                    System.IO.File.Delete(sCaminho)
                End If
                _oArq.CriarArquivo(sCaminho, oFileStream, 5000)
                _oArq.AddText(oFileStream, sLinha)
                ' The stream is closed before the report call, so the file is complete when EnvImp
                ' reads it.
                If Not oFileStream Is Nothing Then
                    oFileStream.Close()
                End If

                'Imprimir Relatório
                sCopias = "CLI001"
                ' The form is hidden before the report is sent, and this method never shows it
                ' again.
                Me.Hide()
                Auxiliares.SReport.EnvImp("Relatório Gerado com Sucesso !", sCopias, sCaminho, Me, "")

            Else
                MessageBox.Show(Me, "Não Foi Possível Gerar Relatório !", vbCrLf & "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a pending ("P") transfer header for the stores in grid row icont and reads the new
    ''' row back into _drTrans. It returns True only when exactly one matching row is found.
    ''' sDtAtual is filled with the order timestamp, so the caller can pass that same value to
    ''' InsertTransProd.
    ''' </summary>
    Private Function InsertTrans(ByRef sDtAtual As String, ByRef icont As Integer) As Boolean
        Dim bRetorno As Boolean
        Dim dtDATA As New DataTable

        Try
            bRetorno = False
            ' _drTrans is cleared first, so a failure anywhere in this method leaves it as Nothing
            ' and the result False.
            _drTrans = Nothing

            ' The same string is used for @DTAPEDIDO in the insert and again in the read-back
            ' filter, so both refer to the same moment.
            sDtAtual = _oData.DToST(Util.PegaData(), False)

            _oComando.CommandText = StringConexao.InsertTrans()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJAORIGEM", ProdutosDataGridView.Rows(icont).Cells("LOJAOR").Value)
                .AddWithValue("@CODLOJADESTINO", ProdutosDataGridView.Rows(icont).Cells("LOJADEST").Value)
                .AddWithValue("@DTAPEDIDO", sDtAtual)
                ' Only the request side is filled here. The attended and received dates and users,
                ' the carrier and the remarks start as NULL.
                .AddWithValue("@DTAATENDIDO", DBNull.Value)
                .AddWithValue("@DTARECEBIDO", DBNull.Value)
                .AddWithValue("@CODUSUARIOPEDIDO", ProPublicas.sUser)
                .AddWithValue("@CODUSUARIOATENDIDO", DBNull.Value)
                .AddWithValue("@CODUSUARIORECEBIDO", DBNull.Value)
                .AddWithValue("@CODENTREGADO", DBNull.Value)
                .AddWithValue("@DSCOBSERVACAO", DBNull.Value)
                .AddWithValue("@FLAGTRANSLOJA", "P")
            End With
            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = True Then
                ' The list query ends in " ORDER BY DTA_PEDIDO ". That clause is removed so the
                ' extra filters can be appended, then added back. The Replace only works when the
                ' spaces match exactly. Otherwise the filters are appended after the ORDER BY.
                _oComando.CommandText = StringConexao.Trans(True)
                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY DTA_PEDIDO ", "")
                ' The parameters are not cleared, so @CODLOJADESTINO, @DTAPEDIDO and
                ' @CODUSUARIOPEDIDO keep their insert values. That lets the query find the header
                ' that was just written.
                _oComando.CommandText &= " AND COD_LOJA_DESTINO =@CODLOJADESTINO AND " & _
                    " DTA_PEDIDO = @DTAPEDIDO AND " & _
                    " COD_USUARIO_PEDIDO = @CODUSUARIOPEDIDO  "
                _oComando.CommandText &= " ORDER BY DTA_PEDIDO "

                If _oAdo.GenericReadSql(dtDATA, _oComando, "Transferencia", Nothing, True) = True Then
                    ' Zero rows, or two or more rows (for example, two headers with the same
                    ' destination, timestamp and user), leave _drTrans as Nothing, so the method
                    ' returns False.
                    If dtDATA.Rows.Count = 1 Then
                        _drTrans = dtDATA.Rows(0)
                    End If
                End If
            End If
            bRetorno = If(_drTrans Is Nothing, False, True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertTrans", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Builds the insert statement for grid row isel and appends it to _sTransfer. It also
    ''' increments iSeq and clears the row's Sel mark. InsertTrans must have set _drTrans first. If
    ''' it has not, the read at the transfer number throws, the error is shown and nothing is
    ''' appended.
    ''' </summary>
    Private Sub InsertTransProd(ByVal isel As Integer, ByVal sDtAtual As String, ByRef iSeq As Integer)
        Dim sExiste As String = String.Empty
        Dim sDTInicial As String = String.Empty
        Dim sDTFinal As String = String.Empty
        Dim sNRO_TRANSLOJA As String = String.Empty
        Dim sCOD_PRODUTO As String = String.Empty
        Dim sTIPO_PRODUTO As String = String.Empty
        Dim sFLAGTRANSLOJA As String = String.Empty
        Dim sDSCPRODUTO As String = String.Empty
        Dim dEstoque As Decimal
        Dim dQtdPedido As Decimal
        Dim dCompra As Decimal
        Dim dPMU As Decimal
        Dim dEMB As Decimal
        Dim dtPRODUTO As DataTable = New DataTable()

        Try
            dEstoque = 0
            dQtdPedido = 0
            dPMU = 0
            dCompra = 0
            dEMB = 0

            ' sDtAtual must be at least 8 characters long. Its first 8 characters become a
            ' whole-day range from 00:00:00 to 23:59:59, which is used in the VerificaPrimeiro
            ' check.
            sDTInicial = sDtAtual.Substring(0, 8) & " 00:00:00"
            sDTFinal = sDtAtual.Substring(0, 8) & " 23:59:59"

            _oComando.CommandText = StringConexao.VerificaPrimeiro(_sLojaOrigem, Trim(ProdutosDataGridView.Rows(isel).Cells("CODIGO").Value), sDTInicial, sDTFinal)
            dtPRODUTO = New DataTable
            ' sExiste ends as "N" only when the query succeeds and its first row has a non-null
            ' COD_PRODUTO. A failed read, no rows, or a null value all give "S".
            sExiste = "N"
            If _oAdo.GenericReadSql(dtPRODUTO, _oComando, "Produto", Nothing, True) Then
                If dtPRODUTO.Rows.Count > 0 Then
                    If (dtPRODUTO.Rows(0)("COD_PRODUTO") IsNot DBNull.Value) Then
                        sExiste = "N"
                    Else
                        sExiste = "S"
                    End If
                Else
                    sExiste = "S"
                End If
            Else
                sExiste = "S"
            End If

            ' A grid cell holding DBNull keeps its value at 0. Other values go through
            ' Convert.ToDecimal, which turns Nothing into 0 and throws on non-numeric text.
            If ProdutosDataGridView.Rows(isel).Cells("ESTOQUELOJAOR").Value IsNot DBNull.Value Then
                dEstoque = Convert.ToDecimal(ProdutosDataGridView.Rows(isel).Cells("ESTOQUELOJAOR").Value)
            End If
            If ProdutosDataGridView.Rows(isel).Cells("QTD_PEDIDO").Value IsNot DBNull.Value Then
                dQtdPedido = Convert.ToDecimal(ProdutosDataGridView.Rows(isel).Cells("QTD_PEDIDO").Value)
            End If
            If ProdutosDataGridView.Rows(isel).Cells("COMPRALOJAOR").Value IsNot DBNull.Value Then
                dCompra = Convert.ToDecimal(ProdutosDataGridView.Rows(isel).Cells("COMPRALOJAOR").Value)
            End If
            If ProdutosDataGridView.Rows(isel).Cells("PMULOJAOR").Value IsNot DBNull.Value Then
                dPMU = Convert.ToDecimal(ProdutosDataGridView.Rows(isel).Cells("PMULOJAOR").Value)
            End If
            If ProdutosDataGridView.Rows(isel).Cells("EMBALAGEMLOJAOR").Value IsNot DBNull.Value Then
                dEMB = Convert.ToDecimal(ProdutosDataGridView.Rows(isel).Cells("EMBALAGEMLOJAOR").Value)
            End If

            sCOD_PRODUTO = ProdutosDataGridView.Rows(isel).Cells("CODIGO").Value
            sDSCPRODUTO = ProdutosDataGridView.Rows(isel).Cells("DESCRICAO").Value
            sFLAGTRANSLOJA = "P"
            sTIPO_PRODUTO = "T"
            ' The sequence is incremented before it is used. If the caller starts iSeq at 0, the
            ' first item gets 1, the second gets 2, and so on.
            iSeq += 1

            sNRO_TRANSLOJA = _drTrans("NRO_TRANSLOJA").ToString
            _sTransfer &= CommandTransferencia.InserirTransLojaProd(dEstoque, dQtdPedido, 0, 0, dCompra, dPMU, sNRO_TRANSLOJA, sCOD_PRODUTO, sTIPO_PRODUTO,
                                             _sLojaOrigem, sDtAtual, iSeq, sFLAGTRANSLOJA, sExiste, sDSCPRODUTO, dEMB)
            ' Clearing Sel means a row already added is not added again in a later pass over the
            ' selected rows. This runs only when no exception occurred above.
            ProdutosDataGridView.Rows(isel).Cells("Sel").Value = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertTransProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Empties every product detail label and the transfer quantity box. It then sets whether the
    ''' grid can be used according to bGrid.
    ''' </summary>
    Private Sub LimpaCampo(ByVal bGrid As Boolean)
        Try
            ' The grid is first enabled unconditionally. Its final state is decided only by bGrid
            ' at the end.
            ProdutosDataGridView.Enabled = True
            ProdutoLabel.Text = String.Empty
            EstoqueLabel.Text = String.Empty
            PendenteLabel.Text = String.Empty

            FabricanteLabel.Text = String.Empty
            MargemLabel.Text = String.Empty
            Atributo1Label.Text = String.Empty
            Atributo2Label.Text = String.Empty

            DemandaLabel.Text = String.Empty
            DemMultLabel.Text = String.Empty
            LinhaLabel.Text = String.Empty
            EmbalagemLabel.Text = String.Empty

            AbcQtdLabel.Text = String.Empty
            RankQtdLabel.Text = String.Empty
            AbcVlrLabel.Text = String.Empty
            RankVlrLabel.Text = String.Empty

            InformadaLabel.Text = String.Empty
            MinimoLabel.Text = String.Empty
            VlrCompraLabel.Text = String.Empty
            VlrVendaLabel.Text = String.Empty

            dtCompraLabel.Text = String.Empty
            dtVendaLabel.Text = String.Empty
            ExcessoLabel.Text = String.Empty
            TransferirTextBox.Text = String.Empty
            DestinoLabel.Text = String.Empty

            ProdutosDataGridView.Enabled = bGrid

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaCampo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' With bTodoas False and a current cell, only that cell is toggled. Otherwise every row is set
    ''' to the opposite of the first markable row's column 35. Nothing changes unless the grid is enabled,
    ''' has rows, and VerificaLojas passes.
    ''' </summary>
    Private Sub Marcar(ByVal bTodoas As Boolean)
        Dim bMarcar As Boolean
        Dim iPosAtual As Integer = 0
        Try
            If (ProdutosDataGridView.Enabled = True AndAlso ProdutosDataGridView.RowCount > 0) Then
                If VerificaLojas() = True Then
                    bMarcar = False
                    If bTodoas = False AndAlso ProdutosDataGridView.CurrentCell IsNot Nothing Then
                        iPosAtual = ProdutosDataGridView.CurrentRow.Index
                        ' Rows whose LOJAOR or LOJADEST text contains "Descarte/Promoção" cannot be
                        ' marked.
                        If ProdutosDataGridView.Rows(iPosAtual).Cells(ColunasGrid.LOJAOR).Value.ToString.IndexOf("Descarte/Promoção") >= 0 OrElse
                            ProdutosDataGridView.Rows(iPosAtual).Cells(ColunasGrid.LOJADEST).Value.ToString.IndexOf("Descarte/Promoção") >= 0 Then
                            Exit Sub
                        End If
                        bMarcar = Not ProdutosDataGridView.CurrentCell.Value
                        ProdutosDataGridView.CurrentCell.Value = bMarcar
                    Else
                        Dim iPrimeira As Integer = 0
                        ' Skips rows that cannot be marked to find the row whose Sel value sets
                        ' the new state. The loop stops at the last row, so if every row is
                        ' excluded, the last row's value is used. The loop below still sets every
                        ' row to False in that case.
                        Do While iPrimeira < ProdutosDataGridView.RowCount - 1 AndAlso
                            (ProdutosDataGridView.Rows(iPrimeira).Cells(ColunasGrid.LOJAOR).Value.ToString.IndexOf("Descarte/Promoção") >= 0 OrElse
                            ProdutosDataGridView.Rows(iPrimeira).Cells(ColunasGrid.LOJADEST).Value.ToString.IndexOf("Descarte/Promoção") >= 0)
                            iPrimeira += 1
                        Loop
                        bMarcar = Not ProdutosDataGridView.Rows(iPrimeira).Cells(ColunasGrid.Sel).Value
                        ' Every row is written. Rows that can be marked all get the same value,
                        ' and excluded rows are always forced to False.
                        For iLinha As Integer = 0 To ProdutosDataGridView.RowCount - 1
                            With ProdutosDataGridView.Rows(iLinha)
                                If .Cells(ColunasGrid.LOJAOR).Value.ToString.IndexOf("Descarte/Promoção") < 0 AndAlso
                                    .Cells(ColunasGrid.LOJADEST).Value.ToString.IndexOf("Descarte/Promoção") < 0 Then
                                    .Cells(ColunasGrid.Sel).Value = bMarcar
                                Else
                                    .Cells(ColunasGrid.Sel).Value = False
                                End If
                            End With
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Unlike the other methods here, errors are wrapped and rethrown rather than shown, so
            ' the caller has to catch them.
            Throw New Exception("Erro Marcar - " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the caller's table with a new, empty one named after _sLojaDestino. It has 47
    ''' columns, all of type String because no column type is given. Names such as CODIGO,
    ''' QTD_PEDIDO, LOJAOR and LOJADEST match the grid cell names that InsertTrans and
    ''' InsertTransProd read.
    ''' </summary>
    Private Sub MontaTable(ByRef dtloja As DataTable)
        Try
            ' Because dtloja is passed ByRef, the caller's variable points to this new table, and
            ' any rows it held before are no longer referenced.
            dtloja = New DataTable
            dtloja.TableName = _sLojaDestino
            With dtloja.Columns
                .Add("CODIGO")
                .Add("DESCRICAO")
                .Add("ESTOQUELOJAOR")
                .Add("PENDENTELOJAOR")
                .Add("ESTOQUEMINIMOLOJAOR")
                .Add("DEMANDAINFORMADALOJAOR")
                .Add("DEMANDACALCULADALOJAOR")
                .Add("DEMANDAINFORMADADIALOJAOR")
                .Add("DEMANDACALCULADADIALOJAOR")
                .Add("ULTIMACOMPRALOJAOR")
                .Add("ULTIMAVENDALOJAOR")
                .Add("PMULOJAOR")
                .Add("EMBALAGEMLOJAOR")
                .Add("COMPRALOJAOR")
                .Add("QTD_PEDIDO")
                .Add("LOJAOR")
                .Add("EXCESSOLOJADEST")
                .Add("UNITARIOLOJADEST")
                .Add("COMPRALOJADEST")
                .Add("TOTAL")
                .Add("LINHA")
                .Add("FABRICANTE")
                .Add("TRIBUTACAOLOJADEST")
                .Add("ATRIBUTO1")
                .Add("ATRIBUTO2")
                .Add("ABCQTDLOJADEST")
                .Add("ABCVLRLOJADEST")
                .Add("RANKINGQTDLOJADEST")
                .Add("RANKINGVLRLOJADEST")
                .Add("VALORCOMPRALOJADEST")
                .Add("VALORVENDALOJADEST")
                .Add("TRIBUTADO")
                .Add("SEQ")
                .Add("FALTAS")
                .Add("PMULOJADEST")
                .Add("DEMANDAINFORMADALOJADEST")
                .Add("DEMANDACALCULADALOJADEST")
                .Add("DEMANDAINFORMADADIALOJADEST")
                .Add("DEMANDACALCULADADIALOJADEST")
                .Add("LOJADEST")
                .Add("ESTOQUELOJADEST")
                .Add("PENDENTELOJADEST")
                .Add("MARGEMLOJADEST")
                .Add("EMBALAGEMLOJADEST")
                .Add("ESTOQUEMINIMOLOJADEST")
                .Add("ULTIMACOMPRALOJADEST")
                .Add("ULTIMAVENDALOJADEST")

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MontaTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    #End Region

End Class
