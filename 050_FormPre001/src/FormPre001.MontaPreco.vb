' Imports a supplier price list held in _dtCorpo into the product tables by building and running
' T-SQL. MontaPreco turns the drCampos rows into insert and update templates through
' StringInserir, StringUpdate and StringAuxiliar. It wraps them in an existence check chosen by
' the selected supplier's FLAG_CADASTRO, then fills the placeholders row by row with
' CalculaValores and the row's own values. Statements pile up in sUpdatePreco and run in batches
' of sQtdVez rows, each batch prefixed with a header that creates the store's TB_EMPRESAS row when
' missing. The last committed product code is kept under the Preco section through Configuracao so
' an interrupted run can resume after it, and on an unexpected error the pending SQL is written to
' preco.cfg.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven
Imports Almevik
Imports Almevik.ProPublicas
Imports System.Data.SqlClient
Imports Conexao
Imports System.IO
Imports System.Text

Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the final batch executes; early exits, the SqlException path and a
    ''' refused retry all return the function's default False. Reads the form fields _dtCorpo
    ''' (imported rows), _dtProdutos (current products), _iRow (selected row of
    ''' FornecedorDataGridView) and sCodLoja, and expects each drCampos row to carry an IDE_CAMPO
    ''' column.
    ''' </summary>
    Private Function MontaPreco(ByVal drCampos As DataRow()) As Boolean
        Dim sValor As New String(String.Empty)
        Dim sValida As New String(String.Empty)
        Dim sHeader As New String(String.Empty)
        Dim sUpdatePreco As New String(String.Empty)
        Dim sInsertColumn As New String(String.Empty)
        Dim sUpdateColumn As New String(String.Empty)
        Dim sDados As New String(String.Empty)
        ' Code of the last product whose placeholders were filled; it is saved as the resume point
        ' after each committed batch.
        Dim Field As New String(String.Empty)
        ' The code later treats a non-empty value as the product at which an earlier run for this
        ' supplier paused; rows are skipped up to and including that code.
        Dim sCodPro As New String(String.Empty)
        Dim sPrecoFixa As New String(String.Empty)
        Dim sValCampo As New String(String.Empty)
        Dim sPrecos As New String(String.Empty)
        ' Semicolon-terminated list of each processed product code, written to the occurrence log
        ' at the end.
        Dim sProdutos As New String(String.Empty)
        Dim sResultPre As New String(String.Empty)
        Dim sCamposLoja As New String(String.Empty)
        ' Filled by StringAuxiliar and later read as a semicolon-separated list of _dtCorpo column
        ' names.
        Dim sSql1 As New String(String.Empty)
        ' Batch size as text, 200 unless the Configuracao call in RW mode replaces it.
        Dim sQtdVez As New String(String.Empty)
        Dim dtNewValor As New DataTable
        Dim dtNewUpdate As New DataTable
        Dim dtNewAll As New DataTable
        Dim dtLoja As New DataTable
        Dim bPreco As Boolean
        Dim bEtiqueta As Boolean
        Dim bUpdate As Boolean
        Dim bExec As Boolean
        Dim bEstoque As Boolean
        Dim bExecPreco As Boolean
        Dim bExecProduto As Boolean
        Dim iPos As Integer = 0
        Try
            bPreco = False
            bEtiqueta = False
            bUpdate = False
            bExec = False
            bEstoque = False
            bExecPreco = True
            bExecProduto = True
            sQtdVez = "200"
            ' An empty mapping array returns False at once, before any dialog is shown.
            If drCampos.Length > 0 Then
                If _dtCorpo.Columns.IndexOf("COD_PRODUTO") >= 0 AndAlso _dtCorpo.Columns.IndexOf("DSC_PRODUTO") >= 0 Then
                    If Not _dtCorpo.Columns.IndexOf("VALOR_VENDA") = 0 OrElse Not _dtCorpo.Columns.IndexOf("VALOR_COMPRA") = 0 Then
                        ' The alert window stays open for the whole run as a progress display and
                        ' is closed in the Finally block.
                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Aguarde..."
                        _oMsg.Show(Me)
                        _oMsg.Refresh()
                        Configuracao(Me, "Preco", FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value, sCodPro, 5, String.Empty, sCodLoja, 1, "RW")
                        Configuracao(Me, "Preco", "Qtd Vez", sQtdVez, 5, String.Empty, sCodLoja, 1, "RW")
                        ' Answering No deletes this supplier's key from online.ini and clears
                        ' sCodPro, so every row is processed from the start; answering Yes keeps
                        ' it and rows up to that code are skipped.
                        If sCodPro <> String.Empty AndAlso MessageBox.Show(Me, "A Atualização de Preço Está Pausada no Produto  " & sCodPro & ". Continua ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            objINI.DelChave("Preco", FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value, CurDir() & "/online.ini")
                            sCodPro = String.Empty
                        End If

                        ' Single-column tables that collect SQL fragments: dtNewValor for inserts,
                        ' dtNewAll for updates, and dtNewUpdate for the shared fragments later
                        ' joined into sCamposLoja.
                        dtNewUpdate.Columns.Add("INSERIR")
                        dtNewValor.Columns.Add("INSERIR")
                        dtNewAll.Columns.Add("UPDATE")
                        ' Prepended to every executed batch so the current store exists in
                        ' TB_EMPRESAS before any product statement runs.
                        sHeader = " IF NOT EXISTS(SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '" & sCodLoja & "' ) " &
                                  vbNewLine & " BEGIN " &
                                  vbNewLine & "      INSERT INTO TB_EMPRESAS(COD_LOJA) VALUES ('" & sCodLoja & "') " &
                                  vbNewLine & " END " & vbNewLine

                        ' FLAG_CADASTRO picks the per-product template: A updates only existing
                        ' products, C inserts only missing ones, and T inserts when missing and
                        ' updates otherwise. @CODPRODUTO, @INSERT and @UPDATE are filled per row
                        ' later, and any other flag value leaves sValida empty.
                        If FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value Is System.DBNull.Value Then
                            MessageBox.Show(Me, "Não Existe Opção de Atualização de Preço ou Inserção de Produto Para o Fabricante. Verifique o Cadastro !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        ElseIf FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "A" Then
                            sValida = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '@CODPRODUTO') " &
                                      vbNewLine & " BEGIN " &
                                      vbNewLine & "       @UPDATE " &
                                      vbNewLine & " END " & vbNewLine
                        ElseIf FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "C" Then
                            sValida = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '@CODPRODUTO') " &
                                      vbNewLine & " BEGIN " &
                                      vbNewLine & "       @INSERT " &
                                      vbNewLine & " END " & vbNewLine
                        ElseIf FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "T" Then
                            sValida = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '@CODPRODUTO') " &
                                      vbNewLine & " BEGIN " &
                                      vbNewLine & "       @INSERT " &
                                      vbNewLine & " END " &
                                      vbNewLine & " ELSE " &
                                      vbNewLine & " BEGIN " &
                                      vbNewLine & "       @UPDATE " &
                                      vbNewLine & " END " & vbNewLine
                        End If
                        ' Cleared so that only the StringAuxiliar calls below contribute to it.
                        sSql1 = String.Empty
                        ' bExecPreco enables the insert path (C or T) and bExecProduto enables the
                        ' update path (A or T), so T enables both.
                        bExecPreco = ((FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "C") OrElse (FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "T"))
                        bExecProduto = ((FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "A") OrElse (FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "T"))
                        For iCampos As Integer = 0 To drCampos.Length - 1
                            ' Mapping rows with IDE_CAMPO 12 contribute no fragment to any of the
                            ' three tables.
                            If Not drCampos(iCampos).Item("IDE_CAMPO") = 12 Then
                                If bExecPreco Then
                                    StringInserir(dtNewValor, drCampos(iCampos), bPreco, bEtiqueta)
                                End If
                                If bExecProduto Then
                                    StringUpdate(dtNewAll, drCampos(iCampos), bPreco, bUpdate)
                                End If
                                If bExecPreco OrElse bExecProduto Then
                                    StringAuxiliar(dtNewUpdate, drCampos(iCampos), sSql1, dtNewValor, dtNewAll)
                                End If

                            End If
                        Next
                        ' Every store is loaded into dtLoja; stock and promotion statements are
                        ' later repeated per store, falling back to sCodLoja when the table is
                        ' empty.
                        _oComando.CommandText = StringConexao.Loja(String.Empty)
                        _oAdo.GenericReadSql(dtLoja, _oComando, "Lojas", Nothing, True)
                        sInsertColumn = String.Empty
                        sUpdateColumn = String.Empty
                        sCamposLoja = String.Empty
                        sUpdatePreco = String.Empty

                        ' sCamposLoja joins the shared fragments once; it is placed before a row's
                        ' statements only when that row brings a key value not yet in the pending
                        ' batch.
                        For iCont As Integer = 0 To dtNewUpdate.Rows.Count - 1
                            sCamposLoja &= dtNewUpdate.Rows(iCont).Item("INSERIR") & vbNewLine
                        Next

                        If bExecPreco Then
                            For iRow As Integer = 0 To dtNewValor.Rows.Count - 1
                                sValor = dtNewValor.Rows(iRow).Item("INSERIR") & vbNewLine
                                ' The offsets 33 and 12 are the lengths of the matched texts '
                                ' INSERT INTO TB_PRODUTO_BASICO ( ' and ' ) VALUES ( ', so the
                                ' three default columns and their literal values go first in each
                                ' list. This relies on the fragment using exactly that spacing,
                                ' and the rewritten text is stored back into dtNewValor.
                                If sValor.IndexOf("TB_PRODUTO_BASICO") >= 0 Then
                                    iPos = sValor.IndexOf(" INSERT INTO TB_PRODUTO_BASICO ( ") + 33
                                    sValor = sValor.Substring(0, iPos) & " COD_UNIDADE, COD_TIPO_PRODUTO, COD_CLASSIFICACAO, " & sValor.Substring(iPos, sValor.Length - iPos)
                                    iPos = sValor.IndexOf(" ) VALUES ( ") + 12
                                    sValor = sValor.Substring(0, iPos) & " 'UN', 'N', 'ZZ', " & sValor.Substring(iPos, sValor.Length - iPos)
                                    dtNewValor.Rows(iRow).Item("INSERIR") = sValor
                                End If
                                ' bEstoque records that the mapping already produced a stock
                                ' insert. STATUS_PRODUTO 'A' is added as the first column unless
                                ' the fragment already sets it; offset 34 is the length of the
                                ' matched text.
                                If sValor.IndexOf("TB_PRODUTO_ESTOQUE") >= 0 Then
                                    bEstoque = True
                                    If sValor.IndexOf("STATUS_PRODUTO") < 0 Then
                                        iPos = sValor.IndexOf(" INSERT INTO TB_PRODUTO_ESTOQUE ( ") + 34
                                        sValor = sValor.Substring(0, iPos) & " STATUS_PRODUTO, " & sValor.Substring(iPos, sValor.Length - iPos)
                                        iPos = sValor.IndexOf(" ) VALUES ( ") + 12
                                        sValor = sValor.Substring(0, iPos) & " 'A', " & sValor.Substring(iPos, sValor.Length - iPos)
                                        dtNewValor.Rows(iRow).Item("INSERIR") = sValor
                                    End If
                                End If
                                ' sInsertColumn becomes the insert template that CalculaValores
                                ' fills for each row.
                                sInsertColumn &= sValor
                            Next

                            ' Without a mapped stock insert, a bare stock row is added for the
                            ' current store and for each other store in dtLoja, all keyed by the
                            ' @CODPRODUTO placeholder.
                            If bEstoque = False Then
                                sInsertColumn &= vbNewLine
                                sInsertColumn &= "INSERT INTO TB_PRODUTO_ESTOQUE(COD_PRODUTO, COD_LOJA)VALUES('@CODPRODUTO', '" & sCodLoja & "')"
                                If dtLoja.Rows.Count > 0 Then
                                    For iCodLoja As Integer = 0 To dtLoja.Rows.Count - 1
                                        If dtLoja.Rows(iCodLoja).Item("cod_loja") <> sCodLoja Then
                                            sInsertColumn &= "INSERT INTO TB_PRODUTO_ESTOQUE(COD_PRODUTO, COD_LOJA)VALUES('@CODPRODUTO', '" & dtLoja.Rows(iCodLoja).Item("COD_LOJA") & "')"
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' sUpdateColumn is the update template. Stock updates get STATUS_PRODUTO =
                        ' 'A' as their first assignment when it is missing, inserted 30 characters
                        ' after the start of the matched 'UPDATE TB_PRODUTO_ESTOQUE SET' text.
                        If bExecProduto Then
                            For iCampos As Integer = 0 To dtNewAll.Rows.Count - 1
                                sValor = dtNewAll.Rows(iCampos).Item("UPDATE") & vbNewLine
                                If sValor.IndexOf("TB_PRODUTO_ESTOQUE") >= 0 Then
                                    If sValor.IndexOf("STATUS_PRODUTO") < 0 Then
                                        iPos = sValor.IndexOf("UPDATE TB_PRODUTO_ESTOQUE SET") + 30
                                        sValor = sValor.Substring(0, iPos) & " STATUS_PRODUTO = 'A', " & sValor.Substring(iPos, sValor.Length - iPos)
                                        dtNewAll.Rows(iCampos).Item("UPDATE") = sValor
                                    End If
                                End If
                                sUpdateColumn &= sValor & vbNewLine
                            Next
                        End If
                        ' Each imported row is validated, turned into SQL in sValor and appended
                        ' to sUpdatePreco, which is flushed every sQtdVez rows.
                        For iRow As Integer = 0 To _dtCorpo.Rows.Count - 1
                            ' The counter is zero-based, so the last row reads as Count - 1 of
                            ' Count - 1.
                            _oMsg.lblMSG.Text = "Verificando Produtos " & iRow & " De " & _dtCorpo.Rows.Count - 1
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()
                            ' Reset for each row, so a skipped row adds nothing to the batch.
                            sValor = String.Empty
                            ' bExec starts False and stays False until the saved code is met. The
                            ' matching row itself is skipped and sCodPro is cleared, so processing
                            ' restarts with the following row. Example: saved code 123 with rows
                            ' 100, 123 and 150 processes only 150.
                            If sCodPro = String.Empty Then
                                bExec = True
                            Else
                                If sCodPro = Trim(_dtCorpo.Rows(iRow).Item("COD_PRODUTO")) Then
                                    bExec = False
                                    sCodPro = String.Empty
                                End If
                            End If


                            If bExec AndAlso _dtCorpo.Columns.IndexOf("COD_PRODUTO") >= 0 Then
                                ' When objAUX.TestNumero returns False for the code, the row is
                                ' still accepted if _dtProdutos already contains that code;
                                ' otherwise an error is shown and the row is skipped.
                                bExec = objAUX.TestNumero(_dtCorpo.Rows(iRow).Item("COD_PRODUTO"))
                                If bExec = False Then
                                    Dim dr As DataRow() = Nothing
                                    dr = _dtProdutos.Select("COD_PRODUTO = '" & _dtCorpo.Rows(iRow).Item("COD_PRODUTO") & "'")
                                    If Not dr Is Nothing Then
                                        bExec = dr.Length > 0
                                    End If
                                    If bExec = False Then
                                        MessageBox.Show(Me, "Produto de  Código " & _dtCorpo.Rows(iRow).Item("COD_PRODUTO") & " Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If

                            End If


                            If bExec Then
                                ' For each column named in sSql1, the row's value is searched as
                                ' "= 'value'" in the pending batch. The first value not yet
                                ' present places sCamposLoja before this row's statements, so
                                ' shared fragments are emitted only for new values within a batch.
                                If Not sSql1 = String.Empty Then
                                    For iCod As Integer = 1 To objSTR.Occurs(sSql1, ";")
                                        If sUpdatePreco.IndexOf("= '" & _dtCorpo.Rows(iRow).Item(objSTR.RetString(sSql1, ";", iCod)) & "'") < 0 Then
                                            sValor = sCamposLoja & vbNewLine
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' The template chosen by FLAG_CADASTRO follows, with its
                                ' placeholders still unfilled at this point.
                                sValor &= sValida
                                Dim dPrecoVenda As Decimal = 0
                                Dim dPrecoCompra As Decimal = 0
                                Dim dPerMargem As Decimal = 0
                                Dim dQtdEmbalagem As Decimal = 0
                                sPrecoFixa = "N"
                                ' The first pass reads this row's numeric fields, matching column
                                ' names by substring. A cell containing a comma goes through
                                ' Convert.ToDecimal, which follows the current culture, while
                                ' other cells use Val, which reads a period as the decimal point;
                                ' under a comma-decimal culture both 12,50 and 12.50 give 12.5.
                                ' Negative margins become 0, and any column whose upper-cased name
                                ' contains FIXA sets sPrecoFixa, which defaults to N.
                                For Each cod As DataColumn In _dtCorpo.Columns
                                    If cod.ColumnName.ToString.IndexOf("VALOR_VENDA") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dPrecoVenda = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dPrecoVenda = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                    ElseIf cod.ColumnName.ToString.IndexOf("VALOR_COMPRA") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dPrecoCompra = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dPrecoCompra = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                    ElseIf cod.ColumnName.ToString.IndexOf("QTA_EMBALAGEM") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dQtdEmbalagem = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dQtdEmbalagem = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                    ElseIf cod.ColumnName.ToString.IndexOf("PER_MARGEM") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dPerMargem = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dPerMargem = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                        If dPerMargem < 0 Then
                                            dPerMargem = 0
                                        End If
                                    ElseIf cod.ColumnName.ToString.ToUpper.IndexOf("FIXA") >= 0 Then
                                        sPrecoFixa = _dtCorpo.Rows(iRow).Item(cod.ColumnName)
                                    End If
                                Next
                                ' Previous prices come from the first matching row of _dtProdutos,
                                ' or 0 for a new product. Packaging quantity and margin fall back
                                ' to the stored values only when the file gave 0 for them.
                                Dim dr As DataRow() = Nothing
                                If _dtProdutos.Rows.Count > 0 Then
                                    dr = _dtProdutos.Select("COD_PRODUTO = '" & _dtCorpo.Rows(iRow).Item("COD_PRODUTO") & "'")
                                End If
                                Dim dPrecoVendaAnt As Decimal
                                Dim dPrecoCompraAnt As Decimal
                                If dr Is Nothing OrElse dr.Length = 0 Then
                                    dPrecoVendaAnt = 0
                                    dPrecoCompraAnt = 0
                                Else
                                    dPrecoVendaAnt = dr(0).Item("VALOR_VENDA")
                                    dPrecoCompraAnt = dr(0).Item("VALOR_COMPRA")
                                    If dQtdEmbalagem = 0 Then
                                        dQtdEmbalagem = dr(0).Item("QTA_EMBALAGEM")
                                    End If
                                    If dPerMargem = 0 Then
                                        dPerMargem = dr(0).Item("PER_MARGEM")
                                    End If
                                End If

                                If bExecPreco Then
                                    sPrecos = String.Empty
                                    ' CalculaValores fills the insert template with this row's
                                    ' values. When the result still contains @CODLOJA, the first
                                    ' store gets the whole text and each further store gets only
                                    ' the part from INSERT INTO TB_PRODUTO_ESTOQUE onward, so the
                                    ' product is inserted once with one stock row per store. That
                                    ' text must be present whenever dtLoja has more than one row.
                                    sPrecos = CalculaValores(sInsertColumn, "INSERIR", sPrecoFixa, dPrecoVenda, dPrecoCompra, dQtdEmbalagem, dPerMargem, dPrecoVendaAnt, dPrecoCompraAnt)
                                    If sPrecos.IndexOf("@CODLOJA") >= 0 Then
                                        sResultPre = String.Empty
                                        If dtLoja.Rows.Count > 0 Then
                                            For iLoja As Integer = 0 To dtLoja.Rows.Count - 1
                                                If iLoja = 0 Then
                                                    sResultPre &= sPrecos.Replace("@CODLOJA", dtLoja.Rows(iLoja).Item("COD_LOJA")) & vbNewLine
                                                Else
                                                    sResultPre &= sPrecos.Substring(sPrecos.IndexOf("INSERT INTO TB_PRODUTO_ESTOQUE"), sPrecos.Length - sPrecos.IndexOf("INSERT INTO TB_PRODUTO_ESTOQUE")).Replace("@CODLOJA", dtLoja.Rows(iLoja).Item("COD_LOJA")) & vbNewLine
                                                End If
                                            Next
                                        Else
                                            sResultPre = sPrecos.Replace("@CODLOJA", sCodLoja)
                                        End If

                                        sValor = sValor.Replace("@INSERT", sResultPre)
                                    Else
                                        sValor = sValor.Replace("@INSERT", sPrecos)
                                    End If
                                End If
                                If bExecProduto Then
                                    sPrecos = String.Empty
                                    ' The update result is repeated in full for each store when it
                                    ' contains @CODLOJA. An empty result with no store placeholder
                                    ' removes the ELSE BEGIN @UPDATE END block that the T template
                                    ' carries, leaving only the insert branch.
                                    sPrecos = CalculaValores(sUpdateColumn, "UPDATE", sPrecoFixa, dPrecoVenda, dPrecoCompra, dQtdEmbalagem, dPerMargem, dPrecoVendaAnt, dPrecoCompraAnt)
                                    If sPrecos.IndexOf("@CODLOJA") >= 0 Then
                                        sResultPre = String.Empty
                                        If dtLoja.Rows.Count > 0 Then
                                            For iLoja As Integer = 0 To dtLoja.Rows.Count - 1
                                                sResultPre &= sPrecos.Replace("@CODLOJA", dtLoja.Rows(iLoja).Item("COD_LOJA")) & vbNewLine
                                            Next
                                        Else
                                            sResultPre = sPrecos.Replace("@CODLOJA", sCodLoja)
                                        End If
                                        sValor = sValor.Replace("@UPDATE", sResultPre)

                                    Else
                                        If sPrecos <> String.Empty Then
                                            sValor = sValor.Replace("@UPDATE", sPrecos)
                                        Else
                                            sValor = sValor.Replace(" ELSE " &
                                                                    vbNewLine & " BEGIN " &
                                                                    vbNewLine & "       @UPDATE " &
                                                                    vbNewLine & " END ", "")
                                        End If

                                    End If
                                End If
                                ' In the second pass the numeric fields are read again, a
                                ' non-blank DSC_DETALHE appends AdicionaSubstancia's SQL, and
                                ' every other column replaces its @ColumnName placeholder. Because
                                ' the first pass already read the prices, dPrecoCompra holds this
                                ' row's value when COD_PRODUTO is reached, whatever the column
                                ' order.
                                For Each cod As DataColumn In _dtCorpo.Columns
                                    If cod.ColumnName.ToString.IndexOf("VALOR_VENDA") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dPrecoVenda = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dPrecoVenda = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                    ElseIf cod.ColumnName.ToString.IndexOf("VALOR_COMPRA") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dPrecoCompra = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dPrecoCompra = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                    ElseIf cod.ColumnName.ToString.IndexOf("QTA_EMBALAGEM") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dQtdEmbalagem = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dQtdEmbalagem = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                    ElseIf cod.ColumnName.ToString.IndexOf("PER_MARGEM") >= 0 Then
                                        If _dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString.IndexOf(",") >= 0 Then
                                            dPerMargem = Convert.ToDecimal(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        Else
                                            dPerMargem = Val(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                        If dPerMargem < 0 Then
                                            dPerMargem = 0
                                        End If
                                    ElseIf cod.ColumnName.ToString.IndexOf("FIXA") >= 0 Then
                                        sPrecoFixa = _dtCorpo.Rows(iRow).Item(cod.ColumnName)
                                    ElseIf cod.ColumnName.ToString.IndexOf("DSC_DETALHE") >= 0 Then
                                        If Not Trim(_dtCorpo.Rows(iRow).Item(cod.ColumnName)) = String.Empty Then
                                            sValor &= AdicionaSubstancia(_dtCorpo.Rows(iRow).Item("COD_PRODUTO"), _dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                        End If
                                    Else

                                        sDados = String.Empty
                                        ' Values are trimmed and single quotes doubled before
                                        ' substitution, so O'Neil becomes O''Neil inside the SQL
                                        ' literal. Placeholders are replaced as plain substrings,
                                        ' so a column name that is a prefix of another also
                                        ' matches inside the longer placeholder.
                                        sDados = Trim(_dtCorpo.Rows(iRow).Item(cod.ColumnName).ToString).Replace("'", "''")
                                        sValor = sValor.Replace("@" & cod.ColumnName, sDados)
                                        ' The product code also fills @CODPRODUTO, becomes the
                                        ' resume point in Field, joins the log list and appends
                                        ' the statements returned by AdicionaFornecedor.
                                        If cod.ColumnName = "COD_PRODUTO" Then
                                            sProdutos &= Trim(_dtCorpo.Rows(iRow).Item(cod.ColumnName)) & ";"
                                            sValor = sValor.Replace("@CODPRODUTO", sDados)
                                            Field = Trim(_dtCorpo.Rows(iRow).Item(cod.ColumnName))
                                            sValor &= AdicionaFornecedor(Trim(_dtCorpo.Rows(iRow).Item(cod.ColumnName)))
                                            Dim dPromoPreco As Decimal
                                            ' A promotion percentage is computed only when the
                                            ' file has no VALOR_VENDA column but has VALOR_COMPRA,
                                            ' the price is not fixed, and the new cost is above a
                                            ' positive stored cost. Example: stored cost 10.00 and
                                            ' new cost 12.50 give (1250 / 10) - 100 = 25, passed
                                            ' through objAUX.FormatDec with 2; every other case
                                            ' passes 0.
                                            If _dtCorpo.Columns.IndexOf("VALOR_VENDA") >= 0 Then
                                                dPromoPreco = 0
                                            ElseIf _dtCorpo.Columns.IndexOf("VALOR_COMPRA") >= 0 Then
                                                Dim drProduto As DataRow() = _dtProdutos.Select("COD_PRODUTO = '" & Field & "'")
                                                If drProduto.Count > 0 Then
                                                    If sPrecoFixa = "N" AndAlso dPrecoCompra <> drProduto(0).Item("VALOR_COMPRA") Then
                                                        If dPrecoCompra > drProduto(0).Item("VALOR_COMPRA") AndAlso drProduto(0).Item("VALOR_COMPRA") > 0 Then
                                                            dPromoPreco = objAUX.FormatDec((((dPrecoCompra * 100) / drProduto(0).Item("VALOR_COMPRA")) - 100), 2, True)
                                                        Else
                                                            dPromoPreco = 0
                                                        End If
                                                    Else
                                                        dPromoPreco = 0
                                                    End If
                                                Else
                                                    dPromoPreco = 0
                                                End If
                                            Else
                                                dPromoPreco = 0
                                            End If

                                            ' AtualizaPromocao output is appended once per store
                                            ' in dtLoja, or once for sCodLoja when no store was
                                            ' loaded.
                                            If dtLoja.Rows.Count > 0 Then
                                                For iLoja As Integer = 0 To dtLoja.Rows.Count - 1
                                                    sValor &= AtualizaPromocao(Field, dtLoja.Rows(iLoja).Item("COD_LOJA"), _oComando.Connection, dPromoPreco)
                                                Next
                                            Else
                                                sValor &= AtualizaPromocao(Field, sCodLoja, _oComando.Connection, dPromoPreco)
                                            End If
                                        End If
                                    End If
                                Next

                                ' With the default 200, the row with index 200 sends rows 0 to 200
                                ' together, then the row with index 400 sends rows 201 to 400. Val
                                ' returns a Double, so a zero or non-numeric Qtd Vez makes the Mod
                                ' result NaN; nothing is flushed here and all rows go in the final
                                ' batch.
                                If iRow > 0 AndAlso iRow Mod Val(sQtdVez) = 0 Then
                                    _oMsg.lblMSG.Text = "Gravando Produtos " & iRow & " De " & _dtCorpo.Rows.Count - 1
                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Refresh()
                                    Application.DoEvents()
                                    Me.Refresh()

                                    _sTime = "Gravando Produtos " & iRow & " De " & _dtCorpo.Rows.Count - 1

                                    ' The current row is appended before the flush so it travels
                                    ' in this batch, and the header is repeated for each batch.
                                    sUpdatePreco &= sValor & vbNewLine
                                    sValor = String.Empty
                                    _oComando.CommandText = sHeader & vbNewLine & sUpdatePreco
                                    Threading.Thread.Sleep(100)
                                    ' On success the buffer is cleared and the last filled product
                                    ' code is saved as the resume point.
                                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, True, False, True) Then
                                        sUpdatePreco = String.Empty
                                        Configuracao(Me, "Preco", FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value, Field, 5, String.Empty, sCodLoja, 0, "W")
                                    Else
                                        ' For flag T a failed batch asks whether to go on. No
                                        ' leaves with False, while Yes keeps sUpdatePreco so the
                                        ' failed statements are sent again with the next batch.
                                        ' The range shown starts 9999 rows back, floored at 0. For
                                        ' other flags the failed batch is discarded and its last
                                        ' code is saved.
                                        If FornecedorDataGridView.Rows(_iRow).Cells("FLAG_CADASTRO").Value = "T" Then
                                            If iRow - 9999 < 0 Then
                                                sValCampo = 0
                                            Else
                                                sValCampo = iRow - 9999
                                            End If
                                            If MessageBox.Show(Me, "Não Foi Possível Enviar Informações no intervalo de " & sValCampo & " A " & iRow & "." & vbNewLine & "Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                                Exit Function
                                            End If
                                        Else
                                            sUpdatePreco = String.Empty
                                            Configuracao(Me, "Preco", FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value, Field, 5, String.Empty, sCodLoja, 1, "W")
                                        End If
                                    End If
                                Else
                                    sUpdatePreco &= sValor & vbNewLine
                                End If
                            End If
                        Next
                        If sUpdatePreco.Trim = String.Empty Then
                            sUpdatePreco &= sValor & vbNewLine
                        End If
                        ' The final batch runs on GenericCommand.GenericConnection and includes
                        ' the header even when no rows remain.
                        _oComando.Connection = GenericCommand.GenericConnection
                        _oComando.CommandText = sHeader & vbNewLine & sUpdatePreco
                        _oMsg.lblMSG.Text = "Gravando Informações..."
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        Application.DoEvents()
                        Me.Refresh()
                        ' Only this success returns True. The saved resume point is then written
                        ' as an empty code, which the start of this method treats as no pending
                        ' pause.
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) Then
                            MontaPreco = True
                            sCodPro = ""
                            Configuracao(Me, "Preco", FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value, sCodPro, 5, String.Empty, sCodLoja, 1, "W")
                        End If

                        ' The occurrence log is written whether or not the final batch succeeded,
                        ' listing the machine name and each processed code.
                        Util.Registra_Ocor("Atualizou Preço " & My.Computer.Name & vbNewLine & sProdutos, _oData.DToST(drEmpresa("DTA_FATURAMENTO"), False), sCodLoja, "H", sCodLoja, sUser, Nothing)

                        ' Label printing, when accepted, selects status A with both date limits
                        ' set to the company's DTA_FATURAMENTO.
                        If MessageBox.Show(Me, "Imprime Etiqueta ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                            _strRel = Nothing
                            _strRel.sStatus = "A"
                            _strRel.sDataprecode = objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))
                            _strRel.sDataprecoate = objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))
                            oEtiq._strSel = _strRel
                            oEtiq.sResult = "Selecao"
                            oEtiq.Etiqueta(Me)
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch Exc As SqlException
            MessageBox.Show(Me, "Erro: " & Exc.Errors.ToString & vbNewLine &
                            "Código: " & Exc.ErrorCode.ToString & vbNewLine &
                            "Linha: " & Exc.LineNumber & vbNewLine &
                            "Numero: " & Exc.Number.ToString & vbNewLine &
                            "Mensagem: " & Exc.Message, "Erro MontaPreco Sql", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch Exc As Exception
            ' Any other error saves the last command text to preco.cfg in the current directory,
            ' replacing an earlier file, so the unsent SQL can be inspected. Failures while
            ' writing the file are ignored.
            Dim sw As StreamWriter = Nothing
            Try
                If _oComando.CommandText <> String.Empty Then
                    If File.Exists(CurDir() & "\preco.cfg") Then
                        File.Delete(CurDir() & "\preco.cfg")
                    End If
                    sw = New StreamWriter(New FileStream(CurDir() & "\preco.cfg", FileMode.Create), Encoding.Default)
                    sw.WriteLine(_oComando.CommandText)
                    sw.Close()
                End If
            Catch exe As Exception

            Finally
                If sw IsNot Nothing Then
                    sw.Close()
                End If
            End Try
            MontaPreco = False
            MessageBox.Show(Me, Exc.Message, "Erro MontaPreco", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit path, including the early returns, to close the progress window
            ' and stop MsgTimer.
            FechaShow(_oMsg)
            If MsgTimer.Enabled Then MsgTimer.Enabled = False
        End Try
    End Function

End Class
