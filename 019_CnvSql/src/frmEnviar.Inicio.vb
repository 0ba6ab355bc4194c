' Connects the form at load and holds the send steps that copy DBF data into the store's SQL
' tables. Each table step reads its source rows through ClassDbf and shows progress with
' MostrarNatela. It then looks each row up through the shared oComando and _sqlAdapter and reuses
' the same command for an update or an insert. A row that throws is logged through Mensagem and
' the loop moves on, while an error outside the loop ends the step with False. EnviaArquivo
' instead groups each day's cash movements into ClassEstrutura.Dados elements for GravaDados.
' F12Botao, PegaMsg and PararThread check InvokeRequired, so a thread other than the form's can
' call them.
Imports Conexao.Util

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connects to the store's database from Dados.cfg, as the reconnection in Mensagem does, so that
    ''' the send finds strDados filled in. Without a connection the screen stays open and says so.
    ''' </summary>
    Private Sub frmEnviar_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            strDados = New Server
            If VerDadosInicial(Me, strDados, GenericCommand.GenericConnection, sCodLoja:=sCodLoja) Then
                ' Kit, Financeiro, Fabricante, Psicotropico, Lote_Vencimento and Linha run their
                ' SQL through oComando. It must share this connection before any of them runs.
                oComando.Connection = GenericCommand.GenericConnection
            Else
                ' The message goes to rtError, the same box whose text PegaMsg later returns for
                ' the log.
                rtError.Text = "Não Esta Conectado"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro frmEnviar_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Gives the send button back once a run ends (the run disables it).</summary>
    Private Sub F12Botao()
        ' Checks InvokeRequired and marshals the call onto the form's thread through Invoke, so
        ' the button is changed only on the thread that owns it.
        If Me.InvokeRequired Then
            Me.Invoke(New HabBnt(AddressOf F12Botao))
        Else
            btnEnviar.Enabled = True
        End If
    End Sub

    ''' <summary>The run's messages as the screen shows them, for the closing log entry.</summary>
    Private Function PegaMsg() As String
        ' Invoke returns the delegate's result as Object, which is why CStr wraps it. On the
        ' form's thread the text is read directly.
        If Me.InvokeRequired Then Return CStr(Me.Invoke(New GetMsg(AddressOf PegaMsg)))
        Return rtError.Text
    End Function

    ''' <summary>After the reconnection failed: logs the step that lost the database and, with bParar, stops the run.</summary>
    Private Sub PararThread(ByVal bParar As Boolean, ByVal sFuncao As String)
        If Me.InvokeRequired Then
            ' Both arguments are passed along, so the call repeated on the form's thread sees the
            ' same bParar and sFuncao.
            Me.Invoke(New dlParar(AddressOf PararThread), bParar, sFuncao)
        Else
            Mensagem(sFuncao & " --> " & _sMsgQueda, False)
            ' When bParar is False, the lost connection is only logged and the caller carries on.
            If bParar Then Sair(False)
        End If
    End Sub

    ''' <summary>Copies the kit lines of prdkit.dbf into TB_KIT for the store, updating a line it already holds.</summary>
    Private Function Kit() As Boolean
        Dim dtKit As DataTable
        Dim dtTem As DataTable
        Try
            MostrarNatela("Kit")
            dtKit = ClassDbf.BuscaKit()
            For I As Integer = 0 To dtKit.Rows.Count - 1
                ' Progress is reported as the last index and the current index, so the final row
                ' shows the two as equal.
                MostrarNatela("Kit", dtKit.Rows.Count - 1, I)
                Try
                    dtTem = New DataTable
                    oComando.CommandText = CommandCnvsql.SelectPrdKit
                    With oComando.Parameters
                        .Clear()
                        ' DBF character fields are space-padded. The codes are trimmed so they
                        ' match the values held in SQL.
                        .AddWithValue("@CODPRODUTO", Trim(dtKit.Rows(I).Item("cd_prd")))
                        .AddWithValue("@CODKIT", Trim(dtKit.Rows(I).Item("cd_kit")))
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").Trim)
                    End With
                    ' A failed lookup counts the same as a missing row, so it leads to an insert.
                    If _sqlAdapter.GenericReadSql(dtTem, oComando, "Kit") AndAlso dtTem.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdatePrdKit
                    Else
                        oComando.CommandText = CommandCnvsql.InsertPrdKit
                    End If
                    ' The parameters are not cleared here. The three lookup keys stay bound and
                    ' @QTAPEDIDO is added after them, so both the update and the insert receive
                    ' CODPRODUTO, CODKIT, CODLOJA and QTAPEDIDO.
                    oComando.Parameters.AddWithValue("@QTAPEDIDO", CDec(dtKit.Rows(I).Item("qt_ped")))
                    ' Each row overwrites the function's value, so the step reports only the last
                    ' row's execution. With no rows in prdkit, it returns False.
                    Kit = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As Exception
                    ' The failing row is logged with its kit and product codes, and the loop goes
                    ' on with the next row.
                    Mensagem("KIT -->" & vbNewLine & "Kit = " & Trim(dtKit.Rows(I).Item("cd_kit")) & " e Produto = " & Trim(dtKit.Rows(I).Item("cd_prd")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next
        Catch ex As Exception
            ' Reached only when something outside the row loop throws, such as reading prdkit.
            Mensagem("ERRO KIT -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
    End Function

    ''' <summary>Sends the titles of tabcta.dbf issued from the typed date on through CadastraFinanceiro; a title already held only has its status updated.</summary>
    Private Function Financeiro() As Boolean
        Dim dtFin As DataTable
        Dim sSql As String
        Try
            MostrarNatela("Financeiro")
            ' The titles issued from the date typed on the screen on, which the send asks for when Financeiro is ticked.
            dtFin = ClassDbf.BuscaTabCta(oData.CToS(DataMaskedTextBox.Text))
            For I As Integer = 0 To dtFin.Rows.Count - 1
                MostrarNatela("Financeiro", dtFin.Rows.Count - 1, I)
                Try
                    ' An empty statement means the title gives nothing to run. The row is then
                    ' skipped and the step's return value is left as it was.
                    sSql = CadastraFinanceiro(dtFin.Rows(I))
                    If sSql <> String.Empty Then
                        oComando.CommandText = sSql
                        ' No parameters are bound for this statement. Clearing drops the ones left
                        ' by the previous command.
                        oComando.Parameters.Clear()
                        Financeiro = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                    End If
                Catch ex As Exception
                    Mensagem("FINANCEIRO -->" & vbNewLine & "Titulo = " & Trim(dtFin.Rows(I).Item("nr_tit")) & " e Cliente = " & Trim(dtFin.Rows(I).Item("cd_cli")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next
        Catch ex As Exception
            Mensagem("ERRO FINANCEIRO -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the suppliers of forbas.dbf into TB_FABRICANTE, then the product-supplier links of
    ''' prdfor.dbf into TB_PRODUTO_FORNECEDOR for the store, updating what each already holds.
    ''' </summary>
    Private Function Fabricante() As Boolean
        Dim dtFor As DataTable
        Dim dtTem As DataTable
        Try
            MostrarNatela("Fabricante")
            dtFor = ClassDbf.BuscaForbas()
            For I As Integer = 0 To dtFor.Rows.Count - 1
                MostrarNatela("Fabricante", dtFor.Rows.Count - 1, I)
                Try
                    With dtFor.Rows(I)
                        dtTem = New DataTable
                        oComando.CommandText = CommandCnvsql.SelectForbas
                        oComando.Parameters.Clear()
                        ' @CODFABRICANTE stays bound after the lookup and serves as the key of the
                        ' update or insert that follows.
                        oComando.Parameters.AddWithValue("@CODFABRICANTE", Trim(.Item("cd_for")))
                        If _sqlAdapter.GenericReadSql(dtTem, oComando, "Fabricante") AndAlso dtTem.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdateForbas
                        Else
                            oComando.CommandText = CommandCnvsql.InsertForbas
                        End If
                        With oComando.Parameters
                            .AddWithValue("@DSCFANTASIA", Trim(dtFor.Rows(I).Item("ds_fanta")))
                            ' Optional text fields go through TextoOuNulo, so a blank one is sent
                            ' as NULL.
                            .AddWithValue("@CODTIPOFABRICANTE", TextoOuNulo(dtFor.Rows(I).Item("tp_for")))
                            .AddWithValue("@DSCRAZAO", Trim(dtFor.Rows(I).Item("ds_razsc")))
                            .AddWithValue("@CODINTERNO", TextoOuNulo(dtFor.Rows(I).Item("cd_int")))
                            .AddWithValue("@DSCESPECIALISTA", Trim(dtFor.Rows(I).Item("ds_contt")))
                            ' Each triple names the DBF field, then the DDD parameter, then the
                            ' number parameter.
                            For Each aFone As String() In {({"nr_fax", "@DDDFAX", "@NROFAX"}), ({"nr_fone", "@DDDTELEFONE", "@NROTELEFONE"}), ({"nr_cel", "@DDDCELULAR", "@NROCELULAR"})}
                                ' As Contas sends its phones: a number opening with 0 carries its DDD in
                                ' the first three characters, and a longer number keeps its last eight.
                                Dim sFone As String = Trim(dtFor.Rows(I).Item(aFone(0)))
                                ' For example, "01112345678" gives DDD "011" and number
                                ' "12345678", and "12345678" gives a NULL DDD and "12345678". A
                                ' blank field gives NULL for both.
                                .AddWithValue(aFone(1), If(sFone.StartsWith("0"), CObj(Strings.Left(sFone, 3)), DBNull.Value))
                                .AddWithValue(aFone(2), If(sFone = String.Empty, DBNull.Value, CObj(Strings.Right(sFone, 8))))
                            Next
                            .AddWithValue("@NROBANCO", TextoOuNulo(dtFor.Rows(I).Item("nr_bco")))
                            .AddWithValue("@NROCONTA", TextoOuNulo(dtFor.Rows(I).Item("nr_cc")))
                            .AddWithValue("@NROAGENCIA", TextoOuNulo(dtFor.Rows(I).Item("nr_ag")))
                            .AddWithValue("@CNPJ", TextoOuNulo(dtFor.Rows(I).Item("nr_cgcpf")))
                            .AddWithValue("@INSCRICAOESTADUAL", TextoOuNulo(dtFor.Rows(I).Item("nr_doc")))
                            .AddWithValue("@CODORGAO", TextoOuNulo(dtFor.Rows(I).Item("id_emis")))
                            .AddWithValue("@CODORGAOUF", TextoOuNulo(dtFor.Rows(I).Item("id_ufemis")))
                            .AddWithValue("@DSCENDERECO", TextoOuNulo(dtFor.Rows(I).Item("ds_end")))
                            .AddWithValue("@DSCBAIRRO", TextoOuNulo(dtFor.Rows(I).Item("ds_bair")))
                            .AddWithValue("@NROCEP", TextoOuNulo(dtFor.Rows(I).Item("nr_cep")))
                            .AddWithValue("@DSCMUNICIPIO", TextoOuNulo(dtFor.Rows(I).Item("ds_munic")))
                            .AddWithValue("@CODUF", TextoOuNulo(dtFor.Rows(I).Item("cd_uf")))
                            .AddWithValue("@DSCEMAIL", TextoOuNulo(dtFor.Rows(I).Item("ds_email")))
                            .AddWithValue("@DSCSITE", TextoOuNulo(dtFor.Rows(I).Item("ds_site")))
                            ' Status and flag fields are trimmed but never turned into NULL, so a
                            ' blank flag is sent as an empty string.
                            .AddWithValue("@STATUSFABRICANTE", Trim(dtFor.Rows(I).Item("st_reg")))
                            .AddWithValue("@FLAGPRECO", Trim(dtFor.Rows(I).Item("cd_pre")))
                            .AddWithValue("@FLAGSISTEMAPRECO", Trim(dtFor.Rows(I).Item("cd_presys")))
                            .AddWithValue("@DSCPRECO", TextoOuNulo(dtFor.Rows(I).Item("ds_compre")))
                            .AddWithValue("@FLAGPEDIDO", Trim(dtFor.Rows(I).Item("cd_ped")))
                            .AddWithValue("@FLAGSISTEMAPEDIDO", Trim(dtFor.Rows(I).Item("cd_pedsys")))
                            .AddWithValue("@DSCPEDIDOENVIAR", TextoOuNulo(dtFor.Rows(I).Item("ds_compede")))
                            .AddWithValue("@DSCPEDIDORECEBER", TextoOuNulo(dtFor.Rows(I).Item("ds_compedr")))
                            .AddWithValue("@FLAGNOTA", Trim(dtFor.Rows(I).Item("cd_not")))
                            .AddWithValue("@DSCNOTA", TextoOuNulo(dtFor.Rows(I).Item("ds_comnot")))
                            .AddWithValue("@FLAGCONSIGNADO", Trim(dtFor.Rows(I).Item("id_estq")))
                            .AddWithValue("@FLAGSISTEMANOTA", Trim(dtFor.Rows(I).Item("cd_notsys")))
                        End With
                    End With
                    Fabricante = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As Exception
                    Mensagem("FABRICANTE -->" & vbNewLine & "Fabricante = " & Trim(dtFor.Rows(I).Item("cd_for")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next

            ' The product-supplier links are sent even when some or all suppliers failed. The
            ' step's value ends up as the last link's result.
            MostrarNatela("Produto Fornecedor")
            dtFor = ClassDbf.BuscaPrdFor()
            For I As Integer = 0 To dtFor.Rows.Count - 1
                MostrarNatela("Produto Fornecedor", dtFor.Rows.Count - 1, I)
                Try
                    dtTem = New DataTable
                    oComando.CommandText = CommandCnvsql.SelectPrdFor
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODPRODUTO", Trim(dtFor.Rows(I).Item("cd_prd")))
                        .AddWithValue("@CODFABRICANTE", Trim(dtFor.Rows(I).Item("cd_for")))
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").Trim)
                    End With
                    ' The three key parameters of the lookup stay bound, as in Kit, and
                    ' @STATUSPROFAB is added for either statement.
                    If _sqlAdapter.GenericReadSql(dtTem, oComando, "PrdFor") AndAlso dtTem.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdatePrdFor
                    Else
                        oComando.CommandText = CommandCnvsql.InsertPrdFor
                    End If
                    oComando.Parameters.AddWithValue("@STATUSPROFAB", Trim(dtFor.Rows(I).Item("st_reg")))
                    Fabricante = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As Exception
                    Mensagem("PRODUTO FORNECEDOR -->" & vbNewLine & "Fabricante = " & Trim(dtFor.Rows(I).Item("cd_for")) & " e Produto = " & Trim(dtFor.Rows(I).Item("cd_prd")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next
        Catch ex As Exception
            Mensagem("ERRO FABRICANTE -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
    End Function

    ''' <summary>The DBF field without its padding, or NULL when it is blank.</summary>
    Private Shared Function TextoOuNulo(ByVal oCampo As Object) As Object
        ' For example, "  ABC  " gives "ABC" and "    " gives DBNull.Value, so the column is
        ' written as NULL.
        Return IIf(Trim(oCampo) = String.Empty, DBNull.Value, Trim(oCampo))
    End Function

    ''' <summary>Marks as controlled, in the store's stock, each product of prdpsi.dbf.</summary>
    Private Function Psicotropico() As Boolean
        Dim dtPsi As DataTable
        Try
            MostrarNatela("Psicotropico")
            dtPsi = ClassDbf.BuscaPsico()
            For I As Integer = 0 To dtPsi.Rows.Count - 1
                MostrarNatela("Psicotropico", dtPsi.Rows.Count - 1, I)
                Try
                    ' The product code goes into the statement text that UpdatePsico returns
                    ' rather than into a parameter, and the code is not trimmed.
                    oComando.CommandText = CommandCnvsql.UpdatePsico(dtPsi.Rows(I).Item("cd_prd"))
                    oComando.Parameters.Clear()
                    Psicotropico = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As Exception
                    Mensagem("PSICOTROPICO -->" & vbNewLine & "Produto = " & dtPsi.Rows(I).Item("cd_prd") & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next
        Catch ex As Exception
            Mensagem("ERRO PSICOTROPICO -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the lots of prdvenc.dbf into TB_LOTE for the store: a lot already held for the product
    ''' is updated, a new one is entered under the store's next movement number.
    ''' </summary>
    Private Function Lote_Vencimento() As Boolean
        Dim dtVenc As DataTable
        Dim dtTem As DataTable
        Try
            MostrarNatela("Lote/Vencimento")
            dtVenc = ClassDbf.BuscaPrdVenc()
            For I As Integer = 0 To dtVenc.Rows.Count - 1
                MostrarNatela("Lote/Vencimento", dtVenc.Rows.Count - 1, I)
                Try
                    With dtVenc.Rows(I)
                        dtTem = New DataTable
                        oComando.CommandText = CommandCnvsql.SelectPrdVenc(False)
                        oComando.Parameters.Clear()
                        ' Unlike the other steps, the product and lot values are bound as the DBF
                        ' returns them, without trimming.
                        oComando.Parameters.AddWithValue("@CODPRODUTO", .Item("cd_prd"))
                        oComando.Parameters.AddWithValue("@NROLOTE", .Item("nr_lote"))
                        oComando.Parameters.AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").Trim)
                        If _sqlAdapter.GenericReadSql(dtTem, oComando, "Lote") AndAlso dtTem.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdatePrdVenc(False)
                        Else
                            ' A new lot needs the store's next movement number. dtTem is replaced
                            ' and SelectLoteMov runs with the key parameters still bound. The
                            ' first row of its result supplies NRO_MOVIMENTACAO. If there is no
                            ' row, Rows(0) throws, and the lot is logged and skipped.
                            dtTem = New DataTable
                            oComando.CommandText = CommandCnvsql.SelectLoteMov(drEmpresa("COD_LOJA").Trim)
                            _sqlAdapter.GenericReadSql(dtTem, oComando, "Lote")
                            oComando.CommandText = CommandCnvsql.InsertPrdVenc
                            oComando.Parameters.AddWithValue("@NROMOVIMENTACAO", dtTem.Rows(0).Item("NRO_MOVIMENTACAO").ToString)
                        End If
                        ' The lot's stock quantity fills both its lot quantity and its entry
                        ' quantity.
                        oComando.Parameters.AddWithValue("@QTALOTE", .Item("qt_est"))
                        oComando.Parameters.AddWithValue("@QTAENTRADA", .Item("qt_est"))
                        ' A blank expiry or manufacture date is sent as NULL. Otherwise the DBF
                        ' text is sent as it stands.
                        oComando.Parameters.AddWithValue("@DTAVENCIMENTO", IIf(.Item("cd_amd") = String.Empty, DBNull.Value, .Item("cd_amd")))
                        oComando.Parameters.AddWithValue("@DTAFABRICACAO", IIf(.Item("dt_fab") = String.Empty, DBNull.Value, .Item("dt_fab")))
                    End With
                    Lote_Vencimento = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As Exception
                    Mensagem("LOTE VENCIMENTO -->" & vbNewLine & "Lote = " & dtVenc.Rows(I).Item("nr_lote") & " e Produto = " & dtVenc.Rows(I).Item("cd_prd") & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next
        Catch ex As Exception
            Mensagem("ERRO LOTE VENCIMENTO -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the product lines into TB_LINHA_PRODUTO, updating a line it already holds: tabdiv.dbf keeps
    ''' them under the product's field name cd_linpr, as it keeps units under cd_unva.
    ''' </summary>
    Private Function Linha() As Boolean
        Dim dtLinha As DataTable
        Dim dtTem As DataTable
        Try
            MostrarNatela("Linha")
            dtLinha = ClassDbf.BuscaTabdiv("cd_linpr", String.Empty)
            For I As Integer = 0 To dtLinha.Rows.Count - 1
                MostrarNatela("Linha", dtLinha.Rows.Count - 1, I)
                Try
                    dtTem = New DataTable
                    oComando.CommandText = CommandCnvsql.SelectLinpr
                    oComando.Parameters.Clear()
                    ' tp_tab holds the line's code within the tabdiv records that BuscaTabdiv
                    ' returns for cd_linpr.
                    oComando.Parameters.AddWithValue("@CODLINHAPRODUTO", Trim(dtLinha.Rows(I).Item("tp_tab")))
                    If _sqlAdapter.GenericReadSql(dtTem, oComando, "Linha") AndAlso dtTem.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateLinpr
                    Else
                        oComando.CommandText = CommandCnvsql.InsertLinpr
                    End If
                    ' As for the MVA rates, the record's two auxiliary fields carry the line's discount rate and flag.
                    With oComando.Parameters
                        .AddWithValue("@DSCLINHAPRODUTO", Trim(dtLinha.Rows(I).Item("ds_tab")))
                        ' Val reads the leading number with "." as the decimal sign and gives 0
                        ' for blank text. So "12.5" sends 12.5 and a blank rate sends 0.
                        .AddWithValue("@PERDESCONTO", Val(dtLinha.Rows(I).Item("cd_aux1")))
                        .AddWithValue("@FLAGDESCONTO", Trim(dtLinha.Rows(I).Item("cd_aux2")))
                    End With
                    Linha = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As Exception
                    Mensagem("LINHA -->" & vbNewLine & "Linha = " & Trim(dtLinha.Rows(I).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next
        Catch ex As Exception
            Mensagem("ERRO LINHA -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the sales of each day from Venda de to Venda até. The day's cash movements (cxm) name
    ''' each sale by its document number; its record (vdae), invoice (db_notas), items (vdre, with
    ''' their products from prdbas/prdest) and each movement's payment fill one ClassEstrutura.Dados
    ''' through Venda, PreencheItens and Pagamento. A cancellation or return is a movement of its own
    ''' and takes the date of the sale before it. The day's sales go through VerificaComissao into GravaDados.
    ''' </summary>
    Private Function EnviaArquivo() As Boolean
        Dim strVda() As ClassEstrutura.Dados
        Dim dtCxm, dtVdae, dtVdre, dtProd, dtTabdiv As DataTable
        Dim dtKit As DataTable = Nothing
        Dim drVdae As DataRow
        Dim sDtVenda, sNroVda, sStsVda, sDtCanc As String
        Dim sVdaErro As String = String.Empty
        Dim sDtaErro As String = String.Empty
        Dim sMsgDebug As String = String.Empty
        ' The day count includes both ends. From 01/03 to 03/03, DateDiff gives 2, so three days
        ' are sent. If the end date is before the start, the count is zero or less and no day
        ' runs.
        Dim iDias As Integer = DateDiff(DateInterval.Day, oData.CToD(VendadeMaskedTextBox.Text), oData.CToD(VendaAteMaskedTextBox.Text)) + 1

        ' Only a day that fails to save, or throws, clears this value. Every day is still
        ' attempted.
        EnviaArquivo = True
        For iDia As Integer = 0 To iDias - 1
            ' The day is the start date plus iDia, turned into the DToS form that every lookup of
            ' that day receives.
            sDtVenda = oData.DToS(oData.CToD(VendadeMaskedTextBox.Text).AddDays(iDia))
            Try
                MostrarNatela("Vendas " & sDtVenda)
                ' Emptied for each day, so GravaDados receives only that day's sales.
                strVda = Nothing
                dtCxm = ClassCaixa.BuscaCxm(sDtVenda, String.Empty)
                dtVdae = ClassCaixa.BuscaVdae(String.Empty, sDtVenda)
                dtVdre = ClassCaixa.BuscaVdre(String.Empty, sDtVenda)
                dtProd = ClassCaixa.PesqProduto(dtVdre, dtKit, sDtVenda, sMsgDebug)
                ' Loaded once per day and passed to every PreencheItens call.
                dtTabdiv = ClassCaixa.BuscaTabdiv("cd_clasfis", String.Empty)
                For Each drCxm As DataRow In dtCxm.Rows
                    sNroVda = drCxm("nr_doc").ToString.Trim
                    drVdae = dtVdae.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) r("NR_VDA").ToString.Trim = sNroVda)
                    ' An empty status means the movement is not one the send handles. C and D are
                    ' the statuses that get their own element below.
                    sStsVda = VerificaStatus(drCxm("tp_opcx").ToString.Trim, drCxm("st_reg").ToString.Trim, drCxm("tp_mvcx").ToString.Trim, drCxm("ds_hist").ToString.Trim)
                    ' A movement with no document number, no matching vdae record or no status is
                    ' skipped without a log entry.
                    If sNroVda = String.Empty OrElse drVdae Is Nothing OrElse sStsVda = String.Empty Then Continue For
                    Try
                        ' A sale paid in several ways has one movement per payment, all on the same element.
                        If strVda Is Nothing OrElse strVda(strVda.Length - 1).strVenda.sNRO_VENDA <> sNroVda OrElse
                           ((sStsVda = "C" OrElse sStsVda = "D") AndAlso strVda(strVda.Length - 1).strVenda.sSTS_VENDA <> sStsVda) Then
                            ' This is read before the array grows, so it is the date and time of
                            ' the last element already held. A cancellation or return right after
                            ' its sale takes that sale's date, and the day's first element gets an
                            ' empty one.
                            sDtCanc = If(strVda Is Nothing, String.Empty, strVda(strVda.Length - 1).strVenda.sDTA_HRA_VENDA)
                            ' The array grows by one. Nothing becomes one element at index 0, and
                            ' n elements become n+1 with the new one at index n.
                            ReDim Preserve strVda(If(strVda Is Nothing, 0, strVda.Length))
                            ' Venda fills the new last element. If it fails, that element is
                            ' removed: an array of one goes back to Nothing, and an array of four
                            ' keeps its first three.
                            If Not Venda(drCxm, sStsVda, strVda, drVdae, ClassCaixa.Nota_Venda(sNroVda, drVdae("DT_EMIS").ToString.Trim), sDtVenda, sDtCanc, sCodLoja) Then
                                strVda = If(strVda.Length = 1, Nothing, strVda.Take(strVda.Length - 1).ToArray)
                                Continue For
                            End If
                            With strVda(strVda.Length - 1)
                                ' Each vdre item with this sale number is added to the element's
                                ' strItens. A new element opened for a C or D movement receives
                                ' the items again.
                                For Each drVdre As DataRow In dtVdre.Rows.Cast(Of DataRow).Where(Function(r) r("NR_VDA").ToString.Trim = sNroVda)
                                    Dim drItem As DataRow = dtProd.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) r("cd_prd").ToString.Trim = drVdre("CD_PRD").ToString.Trim)
                                    ' A product missing from dtProd passes Nothing for both the
                                    ' item and its kit rows. Quotes in the code are doubled, so
                                    ' A'B filters as 'A''B' and the filter literal stays closed.
                                    PreencheItens(.strVenda.sDTA_HRA_VENDA, drVdre, .strVenda.sSTS_VENDA, drVdae("CD_NATF").ToString.Trim, drVdae("NR_CGCPF").ToString.Trim, drVdae("TP_PGT").ToString.Trim,
                                                  CInt(Val(drVdae("CD_MAQ"))), Val(drVdae("VL_DSCCX")), Val(drVdae("PC_DSCF")), drVdae("ID_ACUCLI").ToString.Trim, .strItens, drItem,
                                                  If(drItem Is Nothing, Nothing, dtKit.Select("cd_kit = '" & drItem("cd_prd").ToString.Replace("'", "''") & "'")), dtTabdiv)
                                Next
                            End With
                        End If
                        ' Runs for every movement that passed the checks, whether it opened an
                        ' element or joined the last one. Its payment is added to the last
                        ' element.
                        Pagamento(drCxm("cd_user").ToString.Trim, drCxm("tp_opcx").ToString.Trim, Val(drCxm("vl_mvcx")), drCxm("tp_mvcx").ToString.Trim, drCxm("hr_stamp").ToString.Trim, strVda(strVda.Length - 1))
                    Catch ex As Exception
                        ' A sale that can't be read whole is left out of the day's send.
                        If strVda IsNot Nothing AndAlso strVda(strVda.Length - 1).strVenda.sNRO_VENDA = sNroVda Then strVda = If(strVda.Length = 1, Nothing, strVda.Take(strVda.Length - 1).ToArray)
                        ' The movement is logged with its sale number and day, and the loop moves
                        ' on to the next movement.
                        Mensagem("VENDAS -->" & vbNewLine & "Venda = " & sNroVda & " e Data = " & sDtVenda & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                    End Try
                Next
                ' A day with no sale left after the checks writes nothing and leaves the result as
                ' it was.
                If strVda IsNot Nothing Then
                    ' Commissions are checked on the whole day's array before it is saved.
                    VerificaComissao(strVda)
                    ' A failed save marks the run False, but the next day is still sent.
                    If Not GravaDados(strVda, True, sVdaErro, sDtaErro, sDtVenda) Then
                        Mensagem("VENDAS --> " & sDtVenda & " Não Foi Possível Gravar Todas as Vendas.", False)
                        EnviaArquivo = False
                    End If
                End If
            Catch ex As Exception
                ' An error while reading the day's tables ends only that day. The run is marked
                ' False and the loop goes on to the next date.
                Mensagem("ERRO VENDAS -->" & vbNewLine & "Data = " & sDtVenda & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                EnviaArquivo = False
            End Try
        Next
    End Function

#Region "Etapas sem conversão nestes arquivos"

    ''' <summary>A step the list offers whose conversion no file of this part holds: the log says so and nothing is sent.</summary>
    Private Function EtapaAusente(ByVal sEtapa As String) As Boolean
        ' Returns False, the same value a step returns when it fails, after writing the step's
        ' name to the log.
        Mensagem(sEtapa & " --> Conversão não disponível nesta versão.", False)
        Return False
    End Function


    ''' <summary>
    ''' Each step function here only passes its display name to EtapaAusente.
    ''' </summary>
    Private Function Gavetas() As Boolean
        Return EtapaAusente("Gavetas")
    End Function

    Private Function ImpCheques() As Boolean
        Return EtapaAusente("Impressoras de Cheque")
    End Function

    Private Function ImpFiscais() As Boolean
        Return EtapaAusente("Impressoras Fiscais")
    End Function

    Private Function Parametros() As Boolean
        Return EtapaAusente("Parâmetros")
    End Function

    Private Function PBM() As Boolean
        Return EtapaAusente("PBM")
    End Function

    Private Function PlanoContas() As Boolean
        Return EtapaAusente("Plano de Contas")
    End Function

#End Region

End Class
