' Builds and runs a single T-SQL batch that rewrites a promotion, its product rows and its store
' links from imported header and body tables. It also shapes those in-memory tables from a field
' layout, drives a supplier price import over FTP or a web service, and fills the supplier grid.
' MontaEstrutura must run before the tables are filled. MontaPromocao then relies on MontaCampo
' producing text with exact "INSERT INTO TB_PROMOCAO ( ", " ) VALUES ( " and "UPDATE TB_PROMOCAO
' SET " markers. Shared state includes _oMsg, _oComando, _oAdo, _sCodPromo and _frmLoja, and
' MsgTimer animates the progress window.
Imports System.Text
Imports Conexao.Util
Imports System.IO
Imports Auxiliares
Imports Almevik
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form


    Private Function MontaPromocao(ByVal dtCabecario As DataTable, ByVal dtCorpo As DataTable, ByVal dtCampos As DataTable) As Boolean

        Dim sSql As New StringBuilder
        Dim sCampos As New String(CType(String.Empty, Char()))
        Dim sCampoVal As New String(CType(String.Empty, Char()))
        Dim sValor As String = New [String](CType(String.Empty, Char()))
        Dim sSqlMaster As String = New [String](CType(String.Empty, Char()))
        Dim sInserts As String = New [String](CType(String.Empty, Char()))
        Dim sUpdate As String = New [String](CType(String.Empty, Char()))
        Dim sInsertProdutos As String = New [String](CType(String.Empty, Char()))
        Dim sUpdateProduto As String = New [String](CType(String.Empty, Char()))
        Dim sInsertPromoLoja As String = New [String](CType(String.Empty, Char()))
        Dim sMsg = New [String](CType(String.Empty, Char()))
        Dim sFlagIdentifica = New [String](CType(String.Empty, Char()))
        Dim iPos As Int32 = 0
        Dim arrCampos() As DataRow = Nothing
        Dim arrCampoProduto() As DataRow = Nothing
        Try

            ' Set first so every early Exit Function below reports failure.
            MontaPromocao = False

            ' Every header template is keyed on '@COD_PROMOCAO', so a header without that column
            ' could not address any promotion.
            If (dtCabecario.Columns.IndexOf("COD_PROMOCAO") < 0) Then
                MessageBox.Show(Me, "Não Existe Código de Promoção no Layout de Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            ' Product statements are keyed on '@COD_PRODUTO', filled from the body rows.
            If (dtCorpo.Columns.IndexOf("COD_PRODUTO") < 0) Then
                MessageBox.Show(Me, "Não Existe Código de Produto no Layout de Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            ' The default button is No, and the answer becomes "S" or "N". It is spliced into
            ' FLAG_IDENTIFICA only by the branches below that edit the insert or update text.
            If MessageBox.Show(Me, "Identifica Promoção?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                sFlagIdentifica = "S"
            Else
                sFlagIdentifica = "N"
            End If

            ' The progress window is shown before the long work and is always closed in Finally.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' When the promotion is already linked to stores, clients and companies pointing at it
            ' are detached and its product, line and promotion rows are deleted. The NOT EXISTS
            ' test that follows then takes the insert branch and recreates it.
            sSqlMaster = " IF EXISTS(SELECT COD_PROMOCAO FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '@COD_PROMOCAO') " & vbCrLf & " BEGIN" & vbCrLf & _
                            "   UPDATE TB_CLIENTE SET COD_PROMOCAO = NULL WHERE COD_PROMOCAO = '@COD_PROMOCAO' " & vbCrLf & _
                            "   UPDATE TB_EMPRESAS SET COD_TABELA_PADRAO = NULL WHERE COD_TABELA_PADRAO = '@COD_PROMOCAO' " & vbCrLf & _
                            "   DELETE TB_PROMO_PRODUTO WHERE COD_PROMOCAO='@COD_PROMOCAO' " & vbCrLf & _
                            "   DELETE TB_PROMO_LINHA WHERE COD_PROMOCAO='@COD_PROMOCAO' " & vbCrLf & _
                            "   DELETE TB_PROMOCAO WHERE COD_PROMOCAO='@COD_PROMOCAO' " & vbCrLf

            ' The extra deletions from AlimentaDeletado run inside the same BEGIN...END, so they
            ' happen only for promotions with store links.
            sSqlMaster += AlimentaDeletado() & vbCrLf & " END" & vbCrLf

            ' MONTA INSERT OU UPDATE PARA PROMOCAO....
            sSqlMaster += " IF NOT EXISTS(SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO = '@COD_PROMOCAO') " & vbCrLf & " BEGIN " & vbCrLf & "       @INSERT " & vbCrLf & " END " & vbCrLf & " ELSE " & vbCrLf & " BEGIN " & vbCrLf & "       @UPDATE " & vbCrLf & " END " & vbCrLf

            ' The store-link template uses _sCodPromo directly, not a header placeholder. A link
            ' is inserted only when it is absent and the promotion's FLAG_PROMOCAO is not 'M'.
            ' '@COD_LOJA' is filled per store below.
            sInsertPromoLoja = " IF NOT EXISTS(SELECT COD_LOJA FROM TB_PROMO_LOJA " & vbCrLf & _
                   "                   WHERE COD_LOJA = '@COD_LOJA' AND COD_PROMOCAO = '" & TextoSql(_sCodPromo) & "' ) AND " & vbCrLf & _
                   "                   (SELECT FLAG_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO = '" & TextoSql(_sCodPromo) & "' ) <> 'M' " & vbCrLf & " BEGIN " & vbCrLf & "      INSERT INTO TB_PROMO_LOJA ( COD_LOJA, COD_PROMOCAO, DTA_ULT_ALTERACAO) VALUES          ('@COD_LOJA','" & TextoSql(_sCodPromo) & "', GETDATE()) " & vbCrLf & " END " & vbCrLf

            ' IDENTIFICA CAMPOS PARA PROMOCAO....
            arrCampos = dtCampos.Select("FLAG_REGISTRO='C'")
            ' Layout rows flagged 'C' describe promotion columns and rows flagged 'P' describe
            ' product columns. MontaCampo turns each set into insert and update text.
            arrCampoProduto = dtCampos.Select("FLAG_REGISTRO='P'")

            ' MONTA CAMPOS PARA PROM_CABEÇARIO...
            If Not MontaCampo(arrCampos, sInserts, sUpdate, False) Then Exit Function

            ' CAMPOS PARA PRODUTOS....
            If Not MontaCampo(arrCampoProduto, sInsertProdutos, sUpdateProduto, True) Then Exit Function

            ' CONTROLE MULTI LOJA....
            If ProPublicas.bMultiloja Then
                ' Specific stores chosen: the link template is repeated once per store code and
                ' the promotion is marked FLAG_SHARE 'L'.
                If Not _frmLoja.bGeral AndAlso _frmLoja.arrCodLojas.Count > 0 Then
                    sMsg = String.Empty
                    For iCont As Int32 = 0 To _frmLoja.arrCodLojas.Count - 1
                        sMsg += sInsertPromoLoja.Replace("@COD_LOJA", TextoSql(Trim(_frmLoja.arrCodLojas(iCont))))
                    Next
                    sInsertPromoLoja = sMsg
                    iPos = -1
                    ' 26 is the length of "INSERT INTO TB_PROMOCAO ( ", so the two flag columns
                    ' land right after the opening parenthesis. For example, "...( A, B ) VALUES (
                    ' 1, 2 )" becomes "...( FLAG_SHARE , FLAG_IDENTIFICA , A, B ) VALUES ( 1, 2
                    ' )".
                    iPos = sInserts.IndexOf("INSERT INTO TB_PROMOCAO ( ") + 26
                    sInserts = sInserts.Substring(0, iPos) & " FLAG_SHARE , FLAG_IDENTIFICA , " & sInserts.Substring(iPos, sInserts.Length - iPos)
                    iPos = -1
                    ' 12 is the length of " ) VALUES ( ". The two values are placed first,
                    ' matching the order of the columns added just above.
                    iPos = sInserts.IndexOf(" ) VALUES ( ") + 12
                    sInserts = sInserts.Substring(0, iPos) & " 'L' , '" & sFlagIdentifica & "' , " & sInserts.Substring(iPos, sInserts.Length - iPos)

                    iPos = -1
                    ' 23 is the length of "UPDATE TB_PROMOCAO SET ", so the flag assignments come
                    ' before the layout's own assignments.
                    iPos = sUpdate.IndexOf("UPDATE TB_PROMOCAO SET ") + 23
                    sUpdate = sUpdate.Substring(0, iPos) & " FLAG_SHARE = 'L', " & " FLAG_IDENTIFICA ='" & sFlagIdentifica & "' , " & sUpdate.Substring(iPos, sUpdate.Length - iPos)

                ElseIf (_frmLoja.bGeral) Then
                    ' General mode: no store links are written and the promotion is marked 'M'.
                    ' The link template's <> 'M' test agrees with this, and the update also
                    ' removes existing links.
                    sInsertPromoLoja = String.Empty
                    iPos = -1
                    iPos = sInserts.IndexOf("INSERT INTO TB_PROMOCAO ( ") + 26
                    sInserts = sInserts.Substring(0, iPos) & " FLAG_SHARE , FLAG_IDENTIFICA , " & sInserts.Substring(iPos, sInserts.Length - iPos)
                    iPos = -1
                    iPos = sInserts.IndexOf(" ) VALUES ( ") + 12
                    sInserts = sInserts.Substring(0, iPos) & " 'M' , '" & sFlagIdentifica & "' ," & sInserts.Substring(iPos, sInserts.Length - iPos)

                    iPos = -1
                    iPos = sUpdate.IndexOf("UPDATE TB_PROMOCAO SET ") + 23
                    sUpdate = sUpdate.Substring(0, iPos) & " FLAG_SHARE = 'M', FLAG_IDENTIFICA ='" & sFlagIdentifica & "' , " & sUpdate.Substring(iPos, sUpdate.Length - iPos)

                    sUpdate += " DELETE TB_PROMO_LOJA WHERE COD_PROMOCAO = '" & TextoSql(_sCodPromo) & "'"
                Else
                    ' Multi-store mode with neither general mode nor any store selected aborts
                    ' before anything is sent.
                    MessageBox.Show(Me, "É Necessário Selecionar Loja para Atualizar Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
            Else
                ' Single-store mode links only the current store. The update text is left
                ' untouched, so FLAG_SHARE and FLAG_IDENTIFICA are set only when the promotion is
                ' first inserted.
                sInsertPromoLoja = sInsertPromoLoja.Replace("@COD_LOJA", ProPublicas.sCodLoja)

                iPos = -1
                iPos = sInserts.IndexOf("INSERT INTO TB_PROMOCAO ( ") + 26
                sInserts = sInserts.Substring(0, iPos) & " FLAG_SHARE , " & " FLAG_IDENTIFICA , " & sInserts.Substring(iPos, sInserts.Length - iPos)
                iPos = -1
                iPos = sInserts.IndexOf(" ) VALUES ( ") + 12
                sInserts = sInserts.Substring(0, iPos) & " 'L' , '" & sFlagIdentifica & "' , " & sInserts.Substring(iPos, sInserts.Length - iPos)
            End If

            ' MONTA INSERT OU UPDATE PARA PRODUTO....
            sMsg = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '@COD_PRODUTO') " & vbCrLf & " BEGIN " & vbCrLf & " @TROCA " & vbCrLf & " END "

            ' Product statements run only for products present in TB_PRODUTO_BASICO. Rows for
            ' unknown products produce no change and no error.
            sInsertProdutos = sMsg.Replace("@TROCA", sInsertProdutos)
            sUpdateProduto = sMsg.Replace("@TROCA", sUpdateProduto)

            sMsg = [String].Empty

            ' One IF block is produced per header row. Each value is trimmed and quote-escaped,
            ' then substituted for "@" plus its column name. A placeholder with no matching column
            ' stays in the text as literal.
            For i As Integer = 0 To dtCabecario.Rows.Count - 1
                sMsg = sSqlMaster
                sMsg = sMsg.Replace("@INSERT", sInserts)
                sMsg = sMsg.Replace("@UPDATE", sUpdate)


                For icont As Integer = 0 To dtCabecario.Columns.Count - 1
                    Dim Coluna As DataColumn
                    Coluna = dtCabecario.Columns(icont)
                    sValor = String.Empty
                    sValor = Trim(dtCabecario.Rows(i)(Coluna.ColumnName).ToString())
                    sMsg = sMsg.Replace("@" & Coluna.ColumnName, TextoSql(sValor))
                    Coluna = Nothing
                Next
                sSql.AppendLine(sMsg)

            Next
            ' atualiza flag comunicacao filial...

            sSql.AppendLine(sInsertPromoLoja)

            ' MONTA INSERT OU UPDATE PARA PROMO_PRODUTO....
            sSqlMaster = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = '@COD_PROMOCAO' AND COD_PRODUTO = '@COD_PRODUTO') " & vbCrLf & " BEGIN " & vbCrLf & "       @INSERT " & vbCrLf & " END " & vbCrLf & " ELSE " & vbCrLf & " BEGIN " & vbCrLf & "       @UPDATE " & vbCrLf & " END " & vbCrLf

            ' One insert-or-update block is produced per body row, keyed on promotion plus
            ' product. The progress label shows the zero-based row index against the last index.
            For sLinha As Integer = 0 To dtCorpo.Rows.Count - 1
                _oMsg.lblMSG.Text = "Gravando Produtos " & sLinha & " De " & _dtCorpo.Rows.Count - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                sMsg = sSqlMaster
                sMsg = sMsg.Replace("@INSERT", sInsertProdutos)
                sMsg = sMsg.Replace("@UPDATE", sUpdateProduto)

                For itcont As Int32 = 0 To dtCorpo.Columns.Count - 1
                    Dim Coluna As DataColumn
                    Coluna = dtCorpo.Columns(itcont)
                    sValor = String.Empty
                    sValor = Trim(dtCorpo.Rows(sLinha)(Coluna.ColumnName).ToString())
                    ' A decimal comma becomes a dot so the value parses as a SQL numeric literal,
                    ' e.g. "12,50" becomes "12.50".
                    If Coluna.ColumnName = "VALOR_VENDA" OrElse Coluna.ColumnName = "NRO_DESCONTO" Then
                        sValor = sValor.Replace(",", ".")
                    End If
                    sMsg = sMsg.Replace("@" & Coluna.ColumnName, TextoSql(sValor))
                    Coluna = Nothing
                Next

                ' This runs after the column loop, so a body column named COD_PROMOCAO would
                ' already have filled these placeholders. Otherwise the promotion code comes from
                ' _sCodPromo.
                sMsg = sMsg.Replace("@COD_PROMOCAO", TextoSql(_sCodPromo))
                sSql.AppendLine(sMsg)
            Next

            ' Any remaining "@PER_INDICE" anywhere in the batch becomes "0".
            sSql = sSql.Replace("@PER_INDICE", 0)

            ' The whole accumulated batch, header blocks, store links and products, is sent as one
            ' command text.
            _oComando.CommandText = sSql.ToString()

            _oMsg.lblMSG.Text = "Gravando Informações..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            ' DoEvents lets the progress window repaint before the blocking execution call.
            Application.DoEvents()

            Refresh()


            MontaPromocao = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

        Catch ex As Exception
            MontaPromocao = False
            MessageBox.Show(Me, ex.Message, "Erro MontaPromocao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The progress window is closed and the timer stopped on success, failure or exception
            ' alike.
            Auxiliar.FechaShow(_oMsg)
            If MsgTimer.Enabled Then
                MsgTimer.Enabled = False
            End If
        End Try

    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' SQL literal, e.g. D'Agua becomes
    ''' D''Agua. Nothing yields an empty string.
    ''' </summary>
    Private Shared Function TextoSql(ByVal sValor As String) As String
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds the four module tables from layout rows: 'C' header, 'P' body, 'R' footer, 'T'
    ''' table. It returns True when at least one column was added and False on an empty layout or an
    ''' error.
    ''' </summary>
    Private Function MontaEstrutura(ByVal dtCampos As DataTable) As Boolean

        Try
            _dtCorpo = New DataTable
            _dtCabecalho = New DataTable
            _dtRodape = New DataTable
            _dtTabela = New DataTable

            If dtCampos.Rows.Count > 0 Then
                For i As Integer = 0 To dtCampos.Rows.Count - 1

                    Dim dr As DataRow = dtCampos.Rows(i)

                    Select Case dr("FLAG_REGISTRO")

                        Case "C"
                            ' A repeated DSC_CAMPO_TABELA within one group makes Columns.Add
                            ' throw. The Catch then shows the message and returns False.
                            _dtCabecalho.Columns.Add(dr("DSC_CAMPO_TABELA").ToString)
                            Select Case dr("FLAG_TIPO").ToString
                                Case "D"
                                    _dtCabecalho.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.Decimal)
                                Case "I"
                                    _dtCabecalho.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.Int32)
                                Case "S"
                                    _dtCabecalho.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.String)
                            End Select

                        Case "P"
                            _dtCorpo.Columns.Add(dr("DSC_CAMPO_TABELA").ToString)
                            Select Case dr("FLAG_TIPO").ToString
                                Case "D"
                                    _dtCorpo.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.Decimal)
                                Case "I"
                                    _dtCorpo.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.Int32)
                                Case "S"
                                    _dtCorpo.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.String)
                            End Select

                        Case "R"
                            _dtRodape.Columns.Add(dr("DSC_CAMPO_TABELA").ToString)
                            Select Case dr("FLAG_TIPO").ToString
                                Case "D"
                                    _dtRodape.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.Decimal)
                                Case "I"
                                    _dtRodape.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.Int32)
                                Case "S"
                                    _dtRodape.Columns(dr("DSC_CAMPO_TABELA").ToString).DataType = GetType(System.String)
                            End Select

                        Case "T"
                            ' Table columns take their name from DSC_CAMPO and keep the default
                            ' String type.
                            _dtTabela.Columns.Add(dr("DSC_CAMPO").ToString)

                    End Select

                    dr = Nothing
                Next

                MontaEstrutura = (_dtCabecalho.Columns.Count > 0 OrElse _dtCorpo.Columns.Count > 0 OrElse _dtRodape.Columns.Count > 0 OrElse _dtTabela.Columns.Count > 0)
            Else
                MontaEstrutura = False
            End If
        Catch ex As Exception
            MontaEstrutura = False
            MessageBox.Show(Me, ex.Message, "Erro MontaEstrutura", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Alternates the progress label between the saved text in _sTime and "Aguarde....". For
    ''' example, the first tick saves "Gravando Informações..." and shows "Aguarde....", and the
    ''' next tick restores the saved text. Any exception disables the timer.
    ''' </summary>
    Private Sub MsgTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MsgTimer.Tick


        Try

            If _oMsg.Visible Then
                If _sTime = String.Empty Then _sTime = _oMsg.lblMSG.Text

                If _sTime = _oMsg.lblMSG.Text Then
                    _oMsg.lblMSG.Text = "Aguarde...."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                Else
                    _oMsg.lblMSG.Text = _sTime
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                End If


            End If
        Catch ex As Exception
            MsgTimer.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Asks whether margins are fixed: Yes gives "S", No gives "N", and Cancel (labelled Loja)
    ''' gives an empty string in _sFixa. It then loads the price layout ("P") for the supplier in
    ''' grid row _iRow, fetches the file over FTP or the web service, builds the tables, loads it
    ''' into _dtCorpo and may delete the file afterward.
    ''' </summary>
    Private Sub Preco()
        Dim ds As New DataTable
        Dim oDialog As New DialogResult
        Dim oMessage As New FormMessage
        Dim bRet As Boolean = False
        Dim sApagar As String = New [String](CType(String.Empty, Char()))

        Try
            _sTipo = String.Empty

            oDialog = _oMessage.SvMsgBox("Atenção", "Fixa Margem nos Produtos?", MessageBoxIcon.Question, "Cancel;Yes;No;", "Loja;Sim;Não;", Me, System.Windows.Forms.DialogResult.Cancel, System.Drawing.ContentAlignment.MiddleCenter)

            If oDialog = Windows.Forms.DialogResult.Yes Then
                _sFixa = "S"
            ElseIf oDialog = Windows.Forms.DialogResult.No Then
                _sFixa = "N"
            Else
                _sFixa = String.Empty
            End If

            _sTipo = "P"

            _oComando.CommandText = StringConexao.CamposFornecedor()

            Dim _oParam As GenericParameter = _oComando.Parameters
            _oParam.Clear()
            _oParam.AddWithValue("@CODFABRICANTE", FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value)
            _oParam.AddWithValue("@FLAGARQUIVOFTP", _sTipo)

            If _oAdo.GenericReadSql(ds, _oComando, "Preco", Nothing, True) AndAlso ds.Rows.Count > 0 Then
                ' _sPasta is replaced only by a non-empty path; otherwise the previous folder is
                ' kept.
                If FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value IsNot Nothing AndAlso FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value IsNot DBNull.Value AndAlso FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value <> String.Empty Then
                    _sPasta = FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value
                End If

                ' "F" selects the FTP transfer and every other value selects the web service.
                ' Nothing more happens when the transfer returns False.
                If FornecedorDataGridView.Rows(_iRow).Cells("FLG_COMUNICACAO").Value = "F" Then
                    bRet = ftp()
                Else
                    bRet = WS()
                End If

                If bRet Then
                    If MontaEstrutura(ds) Then
                        If CarregaProd() Then
                            PreencheTable(ds, _sPasta & _strFtp.sNomeArq, "P", _dtCorpo, True, True)
                        End If
                        ' Starts as "S", so the downloaded file is deleted unless the online.ini
                        ' Preco/Apagar setting leaves "N" (case-insensitive).
                        sApagar = "S"
                        Publicas.objINI.VarIni("Preco", "Apagar", sApagar, CurDir() + "\online.ini", "R")
                        If sApagar.ToUpper() <> "N" Then
                            If System.IO.File.Exists(_sPasta & _strFtp.sNomeArq) Then System.IO.File.Delete(_sPasta & _strFtp.sNomeArq)
                        End If
                    End If
                End If

            Else
                MessageBox.Show(Me, "Não Existe Layout De Preço Configurado Para " & FornecedorDataGridView.Rows(_iRow).Cells("DESCRICAO").Value & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preco", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Clears the supplier grid and adds one row per _dtFor row. The ten values go in a fixed order
    ''' that must match the grid's column order, because other code reads cells by name such as
    ''' CODIGO, DSC_CAMINHO and FLG_COMUNICACAO.
    ''' </summary>
    Private Function Preenche() As Boolean
        Try
            Dim _rows As DataGridViewRowCollection = FornecedorDataGridView.Rows

            _rows.Clear()

            For i As Integer = 0 To _dtFor.Rows.Count - 1

                _rows.Add(New Object() {_dtFor.Rows(i)("COD_FABRICANTE"), _dtFor.Rows(i)("DSC_FANTASIA"), _dtFor.Rows(i)("DSC_ARQUIVO_FTP"), _
                                        _dtFor.Rows(i)("DSC_ARQUIVO"), _dtFor.Rows(i)("PWD_ARQUIVO_FTP"), _dtFor.Rows(i)("DSC_USUARIO"), _dtFor.Rows(i)("FLAG_CADASTRO"), _dtFor.Rows(i)("DSC_CAMINHO"), _dtFor.Rows(i)("FLG_PASSIVE"), _dtFor.Rows(i)("FLG_COMUNICACAO")})

            Next
            _rows = Nothing
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function


End Class
