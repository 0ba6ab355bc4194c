' Writes an array of sale records to the database, one SQL batch per record. For each record it
' reads the current rows through the ClassCommand selects and _sqlAdapter, then appends an insert
' or update to spMovimento. The parts are handled in a fixed order: note and sale, extra sale
' data, items, commissions, payments, titles and cash movement. The batch is executed once at the
' end of the record. All reads and the final execute share oComando, so each step overwrites the
' previous CommandText. A failed record is logged in spErro and the loop moves on, so one bad sale
' does not stop the others.
Imports System.IO
Imports System.Text
Imports Conexao.ADOSeven
Imports Conexao

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when every record's batch ran or had nothing to run. Otherwise it returns False
    ''' and fills sVdaErro with the failed scripts and sDtaErro with sDtVenda. Exceptions outside
    ''' the per-record handler are rethrown with an "Erro GravaDados" prefix.
    ''' </summary>
    Private Function GravaDados(ByVal strVda() As ClassEstrutura.Dados, ByVal bGrava As Boolean, ByRef sVdaErro As String, ByRef sDtaErro As String, ByVal sDtVenda As String) As Boolean

        Dim spMovimento As New StringBuilder()
        Dim spErro As New StringBuilder()

        Dim sSQL As String = New [String](String.Empty.ToCharArray())
        Dim sMovimento As String = New [String](String.Empty.ToCharArray())
        Dim sVenda As String = New [String](String.Empty.ToCharArray())
        Dim sMovCaixa As String = New [String](String.Empty.ToCharArray())
        Dim sItens As String = New [String](String.Empty.ToCharArray())
        Dim sPagamento As String = New [String](String.Empty.ToCharArray())
        Dim sComissao As String = New [String](String.Empty.ToCharArray())
        Dim sEstoque As String = New [String](String.Empty.ToCharArray())
        Dim sError As String = New [String](String.Empty.ToCharArray())
        Dim sDataBase As String = New [String](String.Empty.ToCharArray())
        Dim sTitulo As String = New [String](String.Empty.ToCharArray())
        Dim iSeq As Integer
        Dim dtDados As New DataTable
        Dim dtBuffer As New DataTable
        Dim dtVda As New DataTable
        With Me
            Dim trwLog As StreamWriter = Nothing
            Dim ds As New DataSet()
            Try
                ' Set first so that an exception before any record finishes leaves the result
                ' False.
                GravaDados = False

                ' A null or empty array skips the loop and returns True.
                If Not strVda Is Nothing AndAlso strVda.Length > 0 Then
                    Dim bTipoVda As Boolean

                    ' Read once before the loop, so changing the checkbox during the run has no
                    ' effect on it.
                    bTipoVda = VdaExisteCheckBox.Checked
                    For index As Integer = 0 To strVda.Length - 1
                        MostrarNatela("Enviando Venda " & sDtVenda & " (" & CType(index, String) & ")", strVda.Length, index)
                        spMovimento.Clear()

                        sDataBase = String.Empty
                        sVenda = String.Empty
                        sComissao = String.Empty
                        ' Resets the offset used to number new financial titles; numbering starts
                        ' again for each record.
                        iSeq = 1
                        sEstoque = String.Empty

                        With strVda(index)

                            ' A record without a sale number or without items skips the sale,
                            ' items, commission and payment steps. Only titles and cash movement
                            ' are processed for it, and sVenda stays empty, which is what lets the
                            ' settlement branch for titles run.
                            If Not .strVenda.sNRO_VENDA Is Nothing AndAlso Not .strItens Is Nothing AndAlso .strItens.Length > 0 Then
                                ' Gerar Script de Venda, TituloVenda, ItemVenda, PrestacaoTitulo, QuitacaoTitulo

                                sVenda = .strVenda.sNRO_VENDA

                                ' Verificando Se Nota Existe
                                If Not .strNota.sNRO_NOTA Is Nothing Then

                                    dtDados = New DataTable
                                    oComando.CommandText = ClassCommand.SelecionaNota(.strNota)
                                    ' The note is inserted only when the read succeeds and finds
                                    ' no row. A failed read adds no ClassCommand insert.
                                    If _sqlAdapter.GenericReadSql(dtDados, oComando, "Nota", Nothing, False) AndAlso dtDados.Rows.Count = 0 Then
                                        spMovimento.AppendLine(ClassCommand.InserirNota(.strNota))
                                    End If
                                    ' Appended whether or not the note already exists.
                                    spMovimento.AppendLine(CommandCnvsql.InsertNota(.strNota.sCOD_LOJA, .strNota.sCOD_RELACIONA, .strNota.sDTA_HRA_NOTA, .strNota.sNRO_CNPJ, .strNota.sNRO_NOTA, .strNota.sFLAG_RELACIONA))
                                    dtDados = New DataTable
                                    oComando.CommandText = ClassCommand.SelecionaVenda(.strVenda.sCOD_LOJA, .strVenda.sNRO_VENDA, .strVenda.sDTA_HRA_VENDA)
                                    If _sqlAdapter.GenericReadSql(dtDados, oComando, "Venda", Nothing, False) AndAlso dtDados.Rows.Count > 0 Then
                                        ' An existing sale is changed only when the incoming
                                        ' status is cancelled ("C") and the stored status differs.
                                        ' In every other case the stored sale is left as it is.
                                        If .strVenda.sSTS_VENDA = "C" AndAlso dtDados.Rows(0).Item("STS_VENDA") <> .strVenda.sSTS_VENDA Then
                                            spMovimento.AppendLine(ClassCommand.AtualizaVenda("A", .strVenda, .strNota.sNRO_NOTA, .strNota.sDTA_HRA_NOTA))
                                        End If
                                    Else
                                        spMovimento.AppendLine(ClassCommand.InserirVenda(.strVenda, .strNota.sNRO_NOTA, .strNota.sDTA_HRA_NOTA))
                                    End If
                                Else
                                    ' Verificando se a Venda Existe
                                    dtDados = New DataTable
                                    oComando.CommandText = ClassCommand.SelecionaVenda(.strVenda.sCOD_LOJA, .strVenda.sNRO_VENDA, .strVenda.sDTA_HRA_VENDA)
                                    If _sqlAdapter.GenericReadSql(dtDados, oComando, "Venda", Nothing, False) AndAlso dtDados.Rows.Count > 0 Then
                                        ' When the checkbox is checked, an existing sale with no
                                        ' note skips the whole record. Continue For also bypasses
                                        ' titles, cash movement and the execute, and spMovimento
                                        ' is cleared at the next iteration. The note branch above
                                        ' does not check this box.
                                        If bTipoVda Then
                                            Continue For
                                        End If
                                        If .strVenda.sSTS_VENDA = "C" AndAlso dtDados.Rows(0).Item("STS_VENDA") <> .strVenda.sSTS_VENDA Then
                                            spMovimento.AppendLine(ClassCommand.AtualizaVenda("A", .strVenda, .strNota.sNRO_NOTA, .strNota.sDTA_HRA_NOTA))
                                        End If
                                    Else
                                        spMovimento.AppendLine(ClassCommand.InserirVenda(.strVenda, .strNota.sNRO_NOTA, .strNota.sDTA_HRA_NOTA))
                                    End If
                                End If

                                If Not .strDados Is Nothing AndAlso .strDados.Length > 0 Then
                                    For indexdados As Integer = 0 To .strDados.Length - 1
                                        ds = New DataSet
                                        oComando.CommandText = ClassCommand.SelecionaDadosVenda(.strDados(indexdados))
                                        ' The result holds two tables. Table 0 holds the matching
                                        ' row. When table 0 has no row, table 1 decides the mode:
                                        ' "A" if its first row is not cancelled, and "B" if it is
                                        ' cancelled or table 1 is empty.
                                        If _sqlAdapter.GenericReadSql(ds, oComando, "Dados", Nothing, False) AndAlso ds.Tables(0).Rows.Count > 0 Then
                                            If .strDados(indexdados).sSTS_VENDA = "C" AndAlso ds.Tables(0).Rows(0).Item("STS_VENDA") <> .strDados(indexdados).sSTS_VENDA Then
                                                spMovimento.AppendLine(ClassCommand.AtualizaDadosVendas("A", .strDados(indexdados)))
                                            End If
                                        ElseIf ds.Tables(1).Rows.Count > 0 AndAlso ds.Tables(1).Rows(0).Item("STS_VENDA").ToString.ToUpper <> "C" Then
                                            spMovimento.AppendLine(ClassCommand.InserirDadosVendas("A", .strDados(indexdados)))
                                        Else
                                            spMovimento.AppendLine(ClassCommand.InserirDadosVendas("B", .strDados(indexdados)))
                                        End If
                                    Next
                                End If

                                ' Gerar Script de Itens
                                If Not .strItens Is Nothing AndAlso .strItens.Length > 0 Then
                                    sItens = String.Empty

                                    For indexItem As Integer = 0 To .strItens.Length - 1
                                        sSQL = String.Empty

                                        ' sEstoque lists product codes already seen in this
                                        ' record, separated by semicolons. A leading ";" makes the
                                        ' match exact: with sEstoque "12;345;", the text
                                        ' ";12;345;" contains ";345;" but not ";45;". So code 45
                                        ' is treated as new.
                                        If (";" & sEstoque).IndexOf(";" & .strItens(indexItem).sCOD_PRODUTO & ";") < 0 Then
                                            sEstoque = sEstoque & .strItens(indexItem).sCOD_PRODUTO & ";"

                                            dtDados = New DataTable
                                            oComando.CommandText = ClassCommand.SelecionaProduto(.strItens(indexItem))
                                            With .strItens(indexItem)

                                                ' A product found in the database supplies stock and
                                                ' flags. An unknown product is marked first ("S")
                                                ' with control flag "X".
                                                If _sqlAdapter.GenericReadSql(dtDados, oComando, "Produto", Nothing, False) AndAlso dtDados.Rows.Count > 0 Then
                                                    .dQTD_ESTOQUE = dtDados.Rows(0).Item("QTA_ESTOQUE")
                                                    .sFLG_PRIMEIRO = dtDados.Rows(0).Item("FLG_PRIMEIRO")
                                                    .sFLG_CONTROLE = dtDados.Rows(0).Item("FLG_CONTROLE")
                                                Else
                                                    .sFLG_PRIMEIRO = "S"
                                                    .sFLG_CONTROLE = "X"
                                                End If
                                            End With
                                        Else
                                            ' A repeated product takes its stock from the earlier
                                            ' item with the same code, minus that item's ordered
                                            ' quantity. For example, stock 10 and an earlier order
                                            ' of 3 give 7. The loop does not stop at the first
                                            ' match, so the last earlier item with that code wins.
                                            For Index2 As Integer = 0 To indexItem - 1
                                                If .strItens(indexItem).sCOD_PRODUTO = .strItens(Index2).sCOD_PRODUTO Then
                                                    .strItens(indexItem).dQTD_ESTOQUE = .strItens(Index2).dQTD_ESTOQUE - .strItens(Index2).dQTD_PEDIDO
                                                    .strItens(indexItem).sFLG_PRIMEIRO = "N"
                                                    .strItens(indexItem).sFLG_CONTROLE = .strItens(Index2).sFLG_CONTROLE
                                                End If
                                            Next
                                        End If

                                        dtDados = New DataTable
                                        oComando.CommandText = ClassCommand.SelecionaItem(.strItens(indexItem).sNRO_MOVIMENTACAO, .strItens(indexItem).sDTA_MOVIMENTACAO, .strItens(indexItem).iIDE_SEQFIS, .strItens(indexItem).sFLG_MOVIMENTACAO, .strItens(indexItem).sCOD_LOJA, .strItens(indexItem).sCOD_PRODUTO)
                                        ' An existing item is updated only when the incoming
                                        ' status is cancelled ("C") and the stored status differs.
                                        ' The branch for the other stored statuses appends
                                        ' nothing.
                                        If _sqlAdapter.GenericReadSql(dtDados, oComando, "Itens", Nothing, False) AndAlso dtDados.Rows.Count > 0 Then ' se tive registro
                                            If .strItens(indexItem).sSTS_ITEM_MOVIMENTACAO = "C" AndAlso dtDados.Rows(0).Item("STS_ITEM_MOVIMENTACAO") <> .strItens(indexItem).sSTS_ITEM_MOVIMENTACAO Then
                                                spMovimento.AppendLine(ClassCommand.AtualizaItem("A", .strItens(indexItem), .strVenda.sCOD_CAIXA, sSQL))
                                            ElseIf dtDados.Rows(0).Item("STS_ITEM_MOVIMENTACAO") <> "C" AndAlso _
                                                dtDados.Rows(0).Item("STS_ITEM_MOVIMENTACAO") <> "D" AndAlso _
                                                dtDados.Rows(0).Item("STS_ITEM_MOVIMENTACAO") <> "Q" AndAlso _
                                                dtDados.Rows(0).Item("STS_ITEM_MOVIMENTACAO") <> "T" Then
                                            End If
                                        Else 'se não tiver registro
                                            'Inserir Itens
                                            spMovimento.AppendLine(ClassCommand.InserirItem(.strItens(indexItem), .strVenda.sCOD_CAIXA, sSQL))
                                        End If

                                    Next

                                End If

                                If Not .strComissao Is Nothing AndAlso .strComissao.Length > 0 Then
                                    For indexComum As Integer = 0 To .strComissao.Length - 1
                                        dtDados = New DataTable
                                        oComando.CommandText = ClassCommand.SelecionaComissao(.strComissao(indexComum))
                                        ' A failed read counts as "not found", so the commission
                                        ' insert is appended in that case too.
                                        If Not _sqlAdapter.GenericReadSql(dtDados, oComando, "Comissao", Nothing, True) OrElse dtDados.Rows.Count = 0 Then
                                            spMovimento.AppendLine(ClassCommand.InserirComissao(.strComissao(indexComum)))
                                        End If
                                    Next
                                End If

                                ' Gerar Pagamento
                                If .strPag Is Nothing OrElse .strPag.Length <= 0 Then
                                    ' With no payments, Continue For skips the titles, cash
                                    ' movement and the execute for this record. The statements
                                    ' built so far for it are not run.
                                    Continue For
                                End If
                                For indexPag As Integer = 0 To .strPag.Length - 1
                                    dtDados = New DataTable
                                    oComando.CommandText = ClassCommand.SelecionaPagamento(.strPag(indexPag).sCOD_LOJA, .strPag(indexPag).sNRO_PAGAMENTO, .strPag(indexPag).sDTA_HRA_MOVIMENTACAO, .strPag(indexPag).sCOD_MEIO_PAGAMENTO, .strPag(indexPag).iIDE_SEQFIS)
                                    ' An existing payment is updated only when its stored status
                                    ' differs from the incoming one. Otherwise a new payment is
                                    ' inserted.
                                    If _sqlAdapter.GenericReadSql(dtDados, oComando, "Pagamento", Nothing, False) AndAlso dtDados.Rows.Count > 0 Then
                                        If dtDados.Rows(0).Item("STS_PAGAMENTO") <> .strPag(indexPag).sSTS_PAGAMENTO Then
                                            spMovimento.AppendLine(ClassCommand.AtualizaPagamento("A", .strPag(indexPag)))
                                        End If
                                    Else
                                        spMovimento.AppendLine(ClassCommand.InserirPagamento(.strPag(indexPag)))
                                    End If
                                Next

                            End If

                            If Not .strTitulo Is Nothing Then
                                'Buscando próximo Numero Titulo
                                For indexTitulo As Integer = 0 To .strTitulo.Length - 1
                                    ' Settlement applies only to titles with status "Q" and a
                                    ' non-empty number, and only in records without a sale.
                                    If .strTitulo(indexTitulo).sSTS_TITULO_FINANCEIRO = "Q" AndAlso _
                                        Not .strTitulo(indexTitulo).sNRO_TITULO_FINANCEIRO Is Nothing AndAlso _
                                        Not .strTitulo(indexTitulo).sNRO_TITULO_FINANCEIRO = String.Empty AndAlso _
                                        sVenda = String.Empty Then

                                        'Verificar Quitação
                                        dtDados = New DataTable
                                        oComando.CommandText = ClassCommand.SelecionaQuitacao(.strTitulo(indexTitulo).sNRO_TITULO_FINANCEIRO, .strTitulo(indexTitulo).sFLG_TITULO_FINANCEIRO, .strTitulo(indexTitulo).sCOD_RELACIONADO)
                                        If _sqlAdapter.GenericReadSql(dtDados, oComando, "Quitacao", Nothing, False) AndAlso dtDados.Rows.Count > 0 Then
                                            ' A settlement already present makes
                                            ' VerificaVendaTitulo build the statement. The title
                                            ' date read here is formatted by oData.DToST and
                                            ' passed to it.
                                            spMovimento.AppendLine(VerificaVendaTitulo(oComando, .strTitulo(indexTitulo).sNRO_TITULO_FINANCEIRO, .strTitulo(indexTitulo).sCOD_RELACIONADO, .strTitulo(indexTitulo).sDTA_PAGAMENTO, oData.DToST(CDate(dtDados.Rows(0).Item("DTA_TITULO_FINANCEIRO")), False)))
                                        Else
                                            ' Inserir registro de Quitacao
                                            spMovimento.AppendLine(ClassCommand.InserirQuitacao(.strTitulo(indexTitulo)))
                                        End If

                                    ' strTitVda is read at the same index as strTitulo, so it
                                    ' needs at least as many entries as strTitulo for "RE" titles.
                                    ElseIf .strTitulo(indexTitulo).sFLG_SERVICO = "RE" Then

                                        dtDados = New DataTable
                                        oComando.CommandText = ClassCommand.SelecionaTituloVenda(.strTitVda(indexTitulo))

                                        If _sqlAdapter.GenericReadSql(dtDados, oComando, "TitVda", Nothing, False) AndAlso dtDados.Rows.Count = 0 Then
                                            spMovimento.AppendLine(ClassCommand.InserirTituloVenda(.strTitVda(indexTitulo)))
                                        End If

                                        oComando.CommandText = (ClassCommand.SelecionaTitulo(.strTitulo(indexTitulo).sCOD_LOJA, .strTitulo(indexTitulo).sDTA_HRA_MOVIMENTACAO, .strTitulo(indexTitulo).sCOD_RELACIONADO, .strTitulo(indexTitulo).sFLG_TITULO_FINANCEIRO, .strTitulo(indexTitulo).sNRO_PAGAMENTO, .strTitulo(indexTitulo).iIDE_SEQFIS))
                                        dtDados = New DataTable
                                        If _sqlAdapter.GenericReadSql(dtDados, oComando, "Titulo", Nothing, False) AndAlso dtDados.Rows.Count > 0 Then
                                            ' An existing title with incoming status "D" is marked
                                            ' "X" in memory. An existing title is never inserted
                                            ' again.
                                            If (dtDados.Rows(0).Item("STS_TITULO_FINANCEIRO").ToString = .strTitulo(indexTitulo).sSTS_TITULO_FINANCEIRO OrElse .strTitulo(indexTitulo).sSTS_TITULO_FINANCEIRO = "D") AndAlso .strTitulo(indexTitulo).sSTS_TITULO_FINANCEIRO = "D" Then
                                                .strTitulo(indexTitulo).sSTS_TITULO_FINANCEIRO = "X"
                                            End If
                                        Else
                                            spMovimento.AppendLine(ClassCommand.InserirTitulo(.strTitulo(indexTitulo)))
                                        End If

                                    Else

                                        ' Card titles resolve the bank code. First a lookup by
                                        ' card description ("A"); if found, its COD_BANCO is used.
                                        ' Otherwise lookup "B" runs on the bank code. If "B" finds
                                        ' a row, lookup "C" supplies NOVO as the new code and a
                                        ' card statement is appended. If "B" finds nothing, the
                                        ' card statement uses the current code.
                                        If .strTitulo(indexTitulo).sFLG_SERVICO = "CA" Then
                                            oComando.CommandText = ClassCommand.SelectCartao(.strTitulo(indexTitulo).sDSC_CARTAO, "A")
                                            dtBuffer = New DataTable
                                            If _sqlAdapter.GenericReadSql(dtBuffer, oComando, "Titulo", Nothing, False) AndAlso dtBuffer.Rows.Count > 0 Then
                                                .strTitulo(indexTitulo).sCOD_BANCO = dtBuffer.Rows(0).Item("COD_BANCO")
                                            Else
                                                oComando.CommandText = ClassCommand.SelectCartao(.strTitulo(indexTitulo).sCOD_BANCO, "B")
                                                dtBuffer = New DataTable
                                                If _sqlAdapter.GenericReadSql(dtBuffer, oComando, "Titulo", Nothing, False) AndAlso dtBuffer.Rows.Count > 0 Then
                                                    oComando.CommandText = ClassCommand.SelectCartao(.strTitulo(indexTitulo).sCOD_BANCO, "C")
                                                    dtBuffer = New DataTable
                                                    If _sqlAdapter.GenericReadSql(dtBuffer, oComando, "Titulo", Nothing, False) AndAlso dtBuffer.Rows.Count > 0 Then
                                                        .strTitulo(indexTitulo).sCOD_BANCO = dtBuffer.Rows(0).Item("NOVO")
                                                        spMovimento.AppendLine(ClassCommand.Cartao(.strTitulo(indexTitulo).sDSC_CARTAO, .strTitulo(indexTitulo).sCOD_BANCO))
                                                    End If
                                                Else
                                                    spMovimento.AppendLine(ClassCommand.Cartao(.strTitulo(indexTitulo).sDSC_CARTAO, .strTitulo(indexTitulo).sCOD_BANCO))
                                                End If
                                            End If
                                        End If

                                        oComando.CommandText = ClassCommand.PegaTitulo(.strTitulo(indexTitulo).sFLG_SERVICO)
                                        dtBuffer = New DataTable
                                        If _sqlAdapter.GenericReadSql(dtBuffer, oComando, "Titulo", Nothing, False) AndAlso dtBuffer.Rows.Count > 0 Then
                                            ' Reads in this record do not see the inserts still
                                            ' waiting in spMovimento. That is why the number read
                                            ' by PegaTitulo is offset by iSeq: if it returns 500,
                                            ' the first new title gets 501 and the next 502. If
                                            ' that read fails or is empty, the title gets no
                                            ' number and no insert.
                                            .strTitulo(indexTitulo).sNRO_TITULO_FINANCEIRO = CType(Convert.ToInt64(dtBuffer.Rows(0).Item("NRO_TITULO_FINANCEIRO")) + iSeq, String)
                                            iSeq = iSeq + 1
                                            oComando.CommandText = (ClassCommand.SelecionaTitulo(.strTitulo(indexTitulo).sCOD_LOJA, .strTitulo(indexTitulo).sDTA_HRA_MOVIMENTACAO, .strTitulo(indexTitulo).sCOD_RELACIONADO, .strTitulo(indexTitulo).sFLG_TITULO_FINANCEIRO, .strTitulo(indexTitulo).sNRO_PAGAMENTO, .strTitulo(indexTitulo).iIDE_SEQFIS))

                                            dtDados = New DataTable
                                            ' The duplicate check uses the newly assigned number
                                            ' still in the structure. A failed read counts as "not
                                            ' found", so the title is inserted.
                                            If Not _sqlAdapter.GenericReadSql(dtDados, oComando, "Titulo", Nothing, False) OrElse dtDados.Rows.Count <= 0 Then ' Se Existir Não Grava
                                                spMovimento.AppendLine(ClassCommand.InserirTitulo(.strTitulo(indexTitulo)))
                                            End If

                                        End If
                                    End If
                                Next
                            End If


                            'Movimentação de Caixa
                            If Not .strMovCx.sNRO_MOVCAIXA Is Nothing _
                                AndAlso .strMovCx.sDSC_MOVCAIXA.Trim.ToUpper <> "FECHAMENTO" Then


                                oComando.CommandText = (ClassCommand.SelecionaMovCaixa(.strMovCx.sCOD_LOJA, .strMovCx.sDTA_HRA_MOVCAIXA, .strMovCx.sTIPO_MOVCAIXA, .strMovCx.sCOD_MEIO_PAGAMENTO))

                                dtDados = New DataTable
                                ' Inserted when no matching movement exists. A failed read also
                                ' leads to the insert.
                                If Not _sqlAdapter.GenericReadSql(dtDados, oComando, "MovCaixa", Nothing, False) OrElse dtDados.Rows.Count <= 0 Then ' Se Existir Não Grava
                                    spMovimento.AppendLine(ClassCommand.InserirMovCaixa(.strMovCx))
                                End If

                            End If

                            ' Caso Exista Erro no Insert Salvar Indetificador
                            Try
                                ' The record's statements go to the server as one batch, so they
                                ' run together rather than step by step between the reads above.
                                oComando.CommandText = sDataBase & vbCrLf & spMovimento.ToString

                                ' A record that produced no statements counts as success without
                                ' calling the database.
                                If oComando.CommandText.Trim <> String.Empty Then
                                    GravaDados = _sqlAdapter.GenericExecSqlNonQuery(oComando, False, False, False, True)
                                Else
                                    GravaDados = True
                                End If

                                ' The failed script is kept for sVdaErro, and the loop moves on to
                                ' the next record.
                                If Not GravaDados AndAlso oComando.CommandText <> String.Empty Then
                                    spErro.AppendLine("Não Executou: " & vbCrLf & oComando.CommandText)
                                End If

                            Catch ex As Exception
                                ' The message names the sale if there is one; otherwise the cash
                                ' movement; otherwise the first title's number. The script that
                                ' raised the error is added after the message.
                                sError = "Não Foi Possivel Gravar Dados." & vbCrLf
                                If Not .strVenda.sNRO_VENDA Is Nothing Then
                                    sError = sError & " Venda: " & .strVenda.sNRO_VENDA.ToString & vbCrLf & " Data: " & .strVenda.sDTA_HRA_VENDA.ToString
                                ElseIf Not .strMovCx.sNRO_MOVCAIXA Is Nothing Then
                                    sError = sError & " Movimentação: " & .strMovCx.sNRO_MOVCAIXA.ToString & vbCrLf & " Data: " & .strMovCx.sDTA_HRA_MOVCAIXA.ToString
                                ElseIf Not .strTitulo Is Nothing AndAlso Not .strTitulo(0).sNRO_TITULO_FINANCEIRO Is Nothing Then
                                    sError = sError & " Quitação: " & .strTitulo(0).sNRO_TITULO_FINANCEIRO.ToString & vbCrLf
                                End If
                                sError = sError & ex.Message & vbCrLf
                                spErro.AppendLine(sError & vbCrLf & oComando.CommandText)
                            End Try

                        End With
                    Next

                    ' A single failure anywhere makes the function return False, even when later
                    ' records succeeded.
                    If Not spErro.ToString = String.Empty Then
                        sVdaErro = spErro.ToString
                        sDtaErro = sDtVenda
                        GravaDados = False
                    End If

                Else
                    GravaDados = True

                End If

            Catch ex As Threading.ThreadAbortException
                GravaDados = True
            Catch ex As Exception
                ' The original exception is not kept as the inner exception; only its message is
                ' carried over.
                Throw New Exception("Erro GravaDados" & vbCrLf & ex.Message)
            Finally
                If Not trwLog Is Nothing Then
                    trwLog.Close()
                End If
            End Try

        End With

    End Function

End Class
