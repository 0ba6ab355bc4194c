' Converts fiscal classification records from a legacy table into the SQL database for the current
' shop: one classification per source row, plus the sale or purchase operation statements tied to
' it. Defaults for taxation, situation and CFOP come from cnvsql.ini. The source rows come from
' ClassDbf.BuscaTabdiv, and per-classification product data comes from ClassDbf.buscaClasProd. If
' the shop has no "ZZ" classification, one is created before the loop. Every database step shares
' the form-level oComando and _sqlAdapter, so each step sets CommandText and clears Parameters
' before binding new values.
Imports Conexao
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.FuncoesTexto
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven
Partial Public Class frmEnviar
    Inherits Form

    ''' <summary>
    ''' Returns False when there are no source rows, when the outer Try catches an error, or when
    ''' the last write reports failure. Per-row errors are shown through Mensagem and do not stop
    ''' the loop unless reconnecting fails.
    ''' </summary>
    Private Function Classificacao() As Boolean

        Dim dtbTabdiv As New DataTable
        Dim dtbClass As New DataTable
        Dim dtbClasProd As New DataTable
        ' sCstIcms holds the third ";" field of CD_AUX2, which is bound as the COFINS code and
        ' rate below.
        Dim sCstIcms As String
        Dim sDadosPis As String
        Dim sFlgTrib As String
        Dim sCodPis As String
        Dim sCodCofins As String
        Dim sCodPisEnt As String
        Dim sCodCofinsEnt As String
        ' Object so it can hold either the IDE_CFOP value read from the CFOP table or DBNull.Value
        ' for the IDECFOP parameter when no CFOP row is found.
        Dim IdeCfop As Object
        Dim dIpi As Decimal


        Try
            dtbTabdiv = New DataTable
            MostrarNatela("Classificação", 0, 0)

            ' Literal values passed to VarInis for the [Tributacao] keys. The percentages use a
            ' comma as decimal separator, so Convert.ToDecimal on them relies on the current
            ' culture reading "," as the decimal point.
            Dim sTpTrib As String = "F"
            Dim sPerTrib As String = "0,00"
            Dim sCodSit As String = "060"
            Dim sCodSitPerc As String = "0,00"
            Dim sCfop As String = "5102"


            Dim sCst As String

            'Pegando Informacoes do arquivo Ini
            'Tributacao

            objINI.VarInis("Tributacao", "CodTrib", sTpTrib, CurDir() & "\" & "cnvsql.ini", "RW")
            objINI.VarInis("Tributacao", "PerTrib", sPerTrib, CurDir() & "\" & "cnvsql.ini", "RW")
            objINI.VarInis("Tributacao", "CodSit", sCodSit, CurDir() & "\" & "cnvsql.ini", "RW")
            objINI.VarInis("Tributacao", "PerSit", sCodSitPerc, CurDir() & "\" & "cnvsql.ini", "RW")
            objINI.VarInis("Tributacao", "Cfop", sCfop, CurDir() & "\" & "cnvsql.ini", "RW")
            ' sCfopIni keeps the ini CFOP, because sCfop may be replaced by "5102" in the "ZZ"
            ' block; each loop pass restores sCfop from it.
            Dim sCfopIni As String = sCfop

            ' Each "cd_clasfis" row supplies tp_tab as the classification code, ds_tab as its
            ' description, and CD_AUX1 and CD_AUX2 as the packed tax data parsed in the loop.
            dtbTabdiv = ClassDbf.BuscaTabdiv("cd_clasfis", "")

            If dtbTabdiv.Rows.Count > 0 Then
                MostrarNatela("Classificação - " & dtbTabdiv.Rows.Count, 0, 0)
            End If

            ' Lets the form repaint the row count before the long database work starts.
            Application.DoEvents()

            'INICIO DA CARGA

            oComando.CommandText = StringConexao.Classificacao("ZZ", "", "", sCodLoja)
            dtbClass = New DataTable
            ' Reads the shop's "ZZ" classification. When none exists, the block below creates it
            ' with the ini defaults, so the shop keeps a fallback classification.
            _sqlAdapter.GenericReadSql(dtbClass, oComando, "CLASFIS", Nothing, False)

            If dtbClass.Rows.Count = 0 Then
                'Verifica qual e o cfop cadastrado no sistema
                dtbClass = New DataTable
                ' An empty ini CFOP falls back to "5102". If that CFOP is not in the CFOP table,
                ' the lookup is retried with "5102", and failing that the insert binds DBNull for
                ' IDECFOP.
                If sCfop.Trim = String.Empty Then
                    sCfop = "5102"
                End If

                oComando.CommandText = CommandCnvsql.SelectCfopDsc(sCfop)
                If _sqlAdapter.GenericReadSql(dtbClass, oComando, "CFOP", Nothing, False) AndAlso dtbClass.Rows.Count > 0 Then
                    'Se achou cfop no sistema atual
                    IdeCfop = dtbClass.Rows(0).Item("IDE_CFOP")
                Else
                    sCst = "5102"
                    oComando.CommandText = CommandCnvsql.SelectCfopDsc(sCst)
                    If _sqlAdapter.GenericReadSql(dtbClass, oComando, "CFOP", Nothing, False) AndAlso dtbClass.Rows.Count > 0 Then
                        IdeCfop = dtbClass.Rows(0).Item("IDE_CFOP")
                    Else
                        IdeCfop = DBNull.Value
                    End If
                End If

                ' Both statements run in one batch with one parameter set, so the parameter names
                ' must match those used inside InserirClassificacao and InserirOperacaoSaida.
                oComando.CommandText = CommandCnvsql.InserirClassificacao() & vbNewLine & _
                                        CommandCnvsql.InserirOperacaoSaida()

                With oComando.Parameters
                    ' Clear is required because oComando still holds parameters from the previous
                    ' command.
                    .Clear()
                    .AddWithValue("@CODCLASSIFICACAO", "ZZ")
                    .AddWithValue("@DSCCLASSIFICACAO", "00000000")
                    .AddWithValue("@DTAULTALTERACAO", drEmpresa.Item("DTA_FATURAMENTO"))
                    .AddWithValue("@CODTRIBUTACAO", sTpTrib)
                    .AddWithValue("@PERTRIBUTACAO", Convert.ToDecimal(sPerTrib))
                    .AddWithValue("@CODSITUACAO", sCodSit)
                    .AddWithValue("@PERSITUACAO", Convert.ToDecimal(sCodSitPerc))
                    .AddWithValue("@VLRIPI", DBNull.Value)
                    .AddWithValue("@FLGTIPOOPERACAO", "V")
                    .AddWithValue("@FLGOPERACAO", "S")
                    .AddWithValue("@CODORIGEM", "0")
                    .AddWithValue("@IDEMVA", DBNull.Value)
                    .AddWithValue("@FLGCGCPF", "N")
                    .AddWithValue("@DSCOPERACAO", "VENDA SAÍDA")
                    .AddWithValue("@FLGDEFAULT", "S")
                    .AddWithValue("@FLGPRINCIPAL", "S")
                    .AddWithValue("@FLGESTADO", "D")
                    .AddWithValue("@CODPIS", DBNull.Value)
                    .AddWithValue("@FLGPIS", DBNull.Value)
                    .AddWithValue("@CODCOFINS", DBNull.Value)
                    .AddWithValue("@FLGCOFINS", DBNull.Value)
                    .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                    .AddWithValue("@IDECFOP", IdeCfop)

                End With

                ' The result of this insert is not stored, so it does not affect the return value.
                _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
            End If

            ' Each source row becomes one classification; a row with a blank tp_tab is skipped
            ' entirely.
            For iLin As Integer = 0 To dtbTabdiv.Rows.Count - 1
                ' Progress is shown with the last index as maximum and the current index as
                ' position.
                MostrarNatela("Classificação", dtbTabdiv.Rows.Count - 1, iLin)

                'Limpando Variaveis.
                sCst = String.Empty
                ' Reset on every pass so one classification's PIS, COFINS or CFOP values never
                ' carry into the next.
                sCstIcms = String.Empty
                sDadosPis = String.Empty
                sFlgTrib = String.Empty
                sCodPis = String.Empty
                sCodCofins = String.Empty
                sCodPisEnt = String.Empty
                sCodCofinsEnt = String.Empty
                IdeCfop = String.Empty
                sCfop = sCfopIni

                ' This inner Try isolates each row: a failure is reported and the loop moves on,
                ' except in the reconnect cases handled in the SqlException branch.
                Try
                    If Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")) <> String.Empty Then

                        ' CD_AUX1 is split on "/" and only its first field is kept in sCst as the
                        ' CFOP. For example, "1234/..." gives sCst "1234".
                        If Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX1")) <> String.Empty Then

                            'Retirando Pis Cofins e Ipi da Classificação Fiscal
                            sCst = objSTR.RetString(Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX1")), "/", 1)
                            objSTR.RetString(Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX1")), "/", 2)
                            objSTR.RetString(Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX1")), "/", 3)
                            objSTR.RetString(Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX1")), "/", 4)

                        End If
                        ' CD_AUX2 holds three ";" fields: flag, PIS data and COFINS data, each
                        ' data field being "code/rate". For "s;01/0165;01/0760" the flag becomes
                        ' "S", sDadosPis "01/0165" and sCstIcms "01/0760".
                        If Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX2")) <> String.Empty Then
                            'Regras de inserção de Trib, Aliq e Situacao
                            sFlgTrib = objSTR.RetString(Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX2")), ";", 1).ToUpper
                            sDadosPis = objSTR.RetString(Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX2")), ";", 2)
                            sCstIcms = objSTR.RetString(Trim(dtbTabdiv.Rows(iLin).Item("CD_AUX2")), ";", 3)

                            ' The COFINS step runs only when the third field has a non-empty code
                            ' before its "/".
                            If sCstIcms <> String.Empty AndAlso objSTR.RetString(sCstIcms, "/", 1) <> String.Empty Then
                                'Retirando Cofins da Classificação Fiscal
                                oComando.CommandText = CommandCnvsql.SelecionaCofins()
                                With oComando.Parameters
                                    .Clear()


                                    .AddWithValue("@CODCOFINS", objSTR.RetString(sCstIcms, "/", 1))
                                    ' A rate of six or more characters is read with four implied
                                    ' decimals, a shorter one with two: "0760" gives 760 / 100 =
                                    ' 7.6, and "076000" gives 76000 / 10000 = 7.6. Val reads
                                    ' leading digits only, so a non-numeric rate becomes 0.
                                    If objSTR.RetString(sCstIcms, "/", 2).Length >= 6 Then
                                        .AddWithValue("@PERCOFINS", (Val(objSTR.RetString(sCstIcms, "/", 2)) / 10000))
                                    Else
                                        .AddWithValue("@PERCOFINS", (Val(objSTR.RetString(sCstIcms, "/", 2)) / 100))
                                    End If
                                    .AddWithValue("@FLAGCOFINS", sFlgTrib)
                                    .AddWithValue("@DTAULTALTERACAO", drEmpresa.Item("DTA_FATURAMENTO"))

                                    ' Flag "S" stores the code for the sale operation; any other
                                    ' flag stores it for the purchase operation, which only flag
                                    ' "E" later adds.
                                    If sFlgTrib.ToUpper = "S" Then
                                        sCodCofins = objSTR.RetString(sCstIcms, "/", 1)
                                    Else 'Se for compra
                                        sCodCofinsEnt = objSTR.RetString(sCstIcms, "/", 1)
                                    End If
                                End With
                                dtbClass = New DataTable
                                ' UpdateCofins reuses the parameters bound for SelecionaCofins and
                                ' runs only when GenericReadSql returns False and the table is
                                ' still empty.
                                If Not _sqlAdapter.GenericReadSql(dtbClass, oComando, "COFINS", Nothing, False) AndAlso dtbClass.Rows.Count = 0 Then
                                    oComando.CommandText = CommandCnvsql.UpdateCofins()
                                    _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                End If
                            End If

                            ' PIS follows the same rules as COFINS, using the second field of
                            ' CD_AUX2 with the same rate scaling and the same split between sale
                            ' and purchase codes.
                            If sDadosPis <> String.Empty AndAlso objSTR.RetString(sDadosPis, "/", 1) <> String.Empty Then
                                'Retirando Pis da Classificação Fiscal
                                oComando.CommandText = CommandCnvsql.SelecionaPis()
                                With oComando.Parameters
                                    .Clear()

                                    .AddWithValue("@CODPIS", objSTR.RetString(sDadosPis, "/", 1))
                                    If objSTR.RetString(sDadosPis, "/", 2).Length >= 6 Then
                                        .AddWithValue("@PERPIS", (Val(objSTR.RetString(sDadosPis, "/", 2)) / 10000))
                                    Else
                                        .AddWithValue("@PERPIS", (Val(objSTR.RetString(sDadosPis, "/", 2)) / 100))
                                    End If
                                    .AddWithValue("@FLAGPIS", sFlgTrib)
                                    .AddWithValue("@DTAULTALTERACAO", drEmpresa.Item("DTA_FATURAMENTO"))
                                    If sFlgTrib.ToUpper = "S" Then
                                        sCodPis = objSTR.RetString(sDadosPis, "/", 1)
                                    Else 'Entrada
                                        sCodPisEnt = objSTR.RetString(sDadosPis, "/", 1)
                                    End If
                                End With

                                dtbClass = New DataTable
                                ' Same condition as the COFINS step; the update here comes from
                                ' StringConexao.UpdatePIS rather than CommandCnvsql.
                                If Not _sqlAdapter.GenericReadSql(dtbClass, oComando, "PIS", Nothing, False) AndAlso dtbClass.Rows.Count = 0 Then
                                    oComando.CommandText = StringConexao.UpdatePIS()
                                    _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                End If
                            End If

                        End If
                        ' A row with no CD_AUX2 data or an empty flag is treated as "S". It then
                        ' still gets the sale operation, with null PIS and COFINS codes.
                        If sFlgTrib.ToString.ToUpper = String.Empty Then
                            sFlgTrib = "S"
                        End If

                        'Atualizando a classificação
                        dtbClasProd = New DataTable
                        ' Only the first product row is used. Whether any rows exist decides both
                        ' the CFOP source and where the tax values come from.
                        dtbClasProd = ClassDbf.buscaClasProd(Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")))
                        dtbClass = New DataTable

                        ' With product data, the CFOP is the CD_AUX1 one, or "5102" when blank.
                        ' Without it, the CFOP is the ini one, or "5102", and CD_AUX1 is ignored:
                        ' CD_AUX1 "1234/..." with no product rows and ini Cfop "6000" gives
                        ' "6000".
                        If dtbClasProd.Rows.Count > 0 Then
                            If sCst.Trim = String.Empty Then

                                sCst = "5102"
                            End If
                        Else
                            'Acertando CFOP - Saida
                            If sCfop.Trim <> String.Empty Then
                                sCst = sCfop
                            Else
                                sCst = "5102"
                            End If
                        End If
                        oComando.CommandText = CommandCnvsql.SelectCfopDsc(sCst)
                        ' A CFOP missing from the table is created as a sale ("Venda", "S", "V")
                        ' and read back; if the reread still finds nothing, IDECFOP is bound as
                        ' DBNull.
                        If _sqlAdapter.GenericReadSql(dtbClass, oComando, "CFOP", Nothing, False) AndAlso dtbClass.Rows.Count > 0 Then
                            'Se achou cfop no sistema atual
                            IdeCfop = dtbClass.Rows(0).Item("IDE_CFOP")
                        Else
                            oComando.CommandText = CommandCnvsql.InsertCfop(sCst, "Venda", "S", "V")
                            _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                            oComando.CommandText = CommandCnvsql.SelectCfopDsc(sCst)
                            If _sqlAdapter.GenericReadSql(dtbClass, oComando, "CFOP", Nothing, False) AndAlso dtbClass.Rows.Count > 0 Then
                                IdeCfop = dtbClass.Rows(0).Item("IDE_CFOP")
                            Else
                                IdeCfop = DBNull.Value
                            End If
                        End If

                        dtbClass = New DataTable
                        oComando.CommandText = CommandCnvsql.Classificacao(Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")), "", "")

                        'realizar update no bd invés de insert no bd para corrigir diferenças
                        dtbClass = New DataTable
                        ' The existence check on tp_tab picks AtualizaClassificacao or
                        ' InserirClassificacao; both receive the same parameter set built below.
                        If _sqlAdapter.GenericReadSql(dtbClass, oComando, "CLASFIS", Nothing, False) AndAlso dtbClass.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.AtualizaClassificacao() & vbNewLine
                        Else
                            oComando.CommandText = CommandCnvsql.InserirClassificacao() & vbNewLine
                        End If

                        With oComando.Parameters
                            .Clear()
                            ' The parameters bound inside the If branches and the common ones
                            ' after them must together cover every name used by the statements
                            ' joined into CommandText.
                            .AddWithValue("@CODCLASSIFICACAO", Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")))
                            .AddWithValue("@DSCCLASSIFICACAO", Trim(dtbTabdiv.Rows(iLin).Item("ds_tab")))
                            .AddWithValue("@DTAULTALTERACAO", drEmpresa.Item("DTA_FATURAMENTO"))
                            If dtbClasProd.Rows.Count > 0 Then
                                With dtbClasProd.Rows(0)
                                    ' A blank vl_ipi becomes 0; a non-numeric one throws, and the
                                    ' generic Catch reports the row.
                                    If .Item("vl_ipi").ToString.Trim <> String.Empty Then
                                        dIpi = Convert.ToDecimal(.Item("vl_ipi").ToString)
                                    Else
                                        dIpi = 0
                                    End If

                                    ' Section "FF" or "SS" maps straight to "F" or "S". Otherwise
                                    ' gr_fis "I" or "N" is kept, and anything else, including a
                                    ' numeric rate, becomes "T".
                                    Select Case .Item("cd_secao").trim
                                        Case "FF"
                                            oComando.Parameters.AddWithValue("@CODTRIBUTACAO", "F")
                                        Case "SS"
                                            oComando.Parameters.AddWithValue("@CODTRIBUTACAO", "S")
                                        Case Else
                                            If .Item("gr_fis").trim = "I" Then
                                                oComando.Parameters.AddWithValue("@CODTRIBUTACAO", "I")
                                            ElseIf .Item("gr_fis").trim = "N" Then
                                                oComando.Parameters.AddWithValue("@CODTRIBUTACAO", "N")
                                            Else
                                                oComando.Parameters.AddWithValue("@CODTRIBUTACAO", "T")
                                            End If
                                    End Select


                                    ' A numeric gr_fis is a rate with two implied decimals: "1800"
                                    ' gives 18, with taxation code "T" unless the section is "FF"
                                    ' or "SS".
                                    If objAUX.TestNumero(.Item("gr_fis").trim) Then
                                        oComando.Parameters.AddWithValue("@PERTRIBUTACAO", Convert.ToDecimal(.Item("gr_fis").ToString) / 100)
                                    Else
                                        oComando.Parameters.AddWithValue("@PERTRIBUTACAO", 0)
                                    End If
                                    ' A blank cd_sitrib takes the ini situation code; the
                                    ' situation rate is always 0 on this path.
                                    If .Item("cd_sitrib").ToString.Trim <> String.Empty Then
                                        oComando.Parameters.AddWithValue("@CODSITUACAO", .Item("cd_sitrib").ToString.Trim)
                                    Else
                                        oComando.Parameters.AddWithValue("@CODSITUACAO", sCodSit)
                                    End If

                                    oComando.Parameters.AddWithValue("@PERSITUACAO", 0)
                                    oComando.Parameters.AddWithValue("@VLRIPI", dIpi)
                                    oComando.Parameters.AddWithValue("@CODORIGEM", .Item("cd_orig").ToString.Trim)
                                End With

                            Else
                                ' Without product data, all tax values come from the ini defaults,
                                ' with IPI 0 and origin "0".
                                oComando.Parameters.AddWithValue("@CODTRIBUTACAO", sTpTrib)
                                oComando.Parameters.AddWithValue("@PERTRIBUTACAO", Convert.ToDecimal(sPerTrib))
                                oComando.Parameters.AddWithValue("@CODSITUACAO", sCodSit)
                                oComando.Parameters.AddWithValue("@PERSITUACAO", Convert.ToDecimal(sCodSitPerc))
                                oComando.Parameters.AddWithValue("@VLRIPI", 0)
                                oComando.Parameters.AddWithValue("@CODORIGEM", "0")
                            End If

                            ' These operation values are the same for every classification.
                            oComando.Parameters.AddWithValue("@FLGTIPOOPERACAO", "V")
                            oComando.Parameters.AddWithValue("@FLGOPERACAO", "S")
                            oComando.Parameters.AddWithValue("@IDEMVA", DBNull.Value)
                            oComando.Parameters.AddWithValue("@FLGCGCPF", "N")
                            oComando.Parameters.AddWithValue("@DSCOPERACAO", "VENDA SAÍDA")
                            oComando.Parameters.AddWithValue("@FLGDEFAULT", "S")
                            oComando.Parameters.AddWithValue("@FLGESTADO", "D")
                            ' Only flag "S" appends the sale-operation statement and binds the PIS
                            ' and COFINS codes, each marked "S" when present. Other flags bind
                            ' nulls for those names.
                            If sFlgTrib.ToUpper = "S" Then
                                oComando.CommandText &= vbNewLine & CommandCnvsql.InserirOperacaoSaida()
                                oComando.Parameters.AddWithValue("@CODPIS", IIf(sCodPis = String.Empty, DBNull.Value, sCodPis))
                                oComando.Parameters.AddWithValue("@FLGPIS", IIf(sCodPis = String.Empty, DBNull.Value, "S"))
                                oComando.Parameters.AddWithValue("@CODCOFINS", IIf(sCodCofins = String.Empty, DBNull.Value, sCodCofins))
                                oComando.Parameters.AddWithValue("@FLGCOFINS", IIf(sCodCofins = String.Empty, DBNull.Value, "S"))
                            Else
                                oComando.Parameters.AddWithValue("@CODPIS", DBNull.Value)
                                oComando.Parameters.AddWithValue("@FLGPIS", DBNull.Value)
                                oComando.Parameters.AddWithValue("@CODCOFINS", DBNull.Value)
                                oComando.Parameters.AddWithValue("@FLGCOFINS", DBNull.Value)
                            End If

                            oComando.Parameters.AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                            oComando.Parameters.AddWithValue("@IDECFOP", IdeCfop)
                            ' Flag "E" appends the purchase-operation statement with its own "ENT"
                            ' parameters, fed by the non-"S" branches of the parsing above. A flag
                            ' other than "S" or "E" adds neither operation.
                            If sFlgTrib.ToUpper = "E" Then
                                oComando.CommandText &= CommandCnvsql.InserirOperacaoEntrada()
                                oComando.Parameters.AddWithValue("@FLGTIPOOPERACAOENT", "B")
                                oComando.Parameters.AddWithValue("@FLGOPERACAOENT", "E")
                                oComando.Parameters.AddWithValue("@DSCOPERACAOENT", "COMPRA")
                                oComando.Parameters.AddWithValue("@CODPISENT", IIf(sCodPisEnt = String.Empty, DBNull.Value, sCodPisEnt))
                                oComando.Parameters.AddWithValue("@FLGPISENT", IIf(sCodPisEnt = String.Empty, DBNull.Value, "E"))
                                oComando.Parameters.AddWithValue("@CODCOFINSENT", IIf(sCodCofinsEnt = String.Empty, DBNull.Value, sCodCofinsEnt))
                                oComando.Parameters.AddWithValue("@FLGCOFINSENT", IIf(sCodCofinsEnt = String.Empty, DBNull.Value, "E"))
                            End If

                        End With
                        If oComando.CommandText <> String.Empty Then
                            ' Each row's write overwrites the return value, so only the last
                            ' classification written decides the result.
                            Classificacao = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                        Else
                            Mensagem("Não Existe Dados Para Classificação " & Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")) _
                                    & " - " & Trim(dtbTabdiv.Rows(iLin).Item("ds_tab")), False)
                        End If

                    End If

                Catch ex As SqlException
                    ' Error -1 shows _sMsgQueda and decrements iLin, so the For step returns to
                    ' the same row and retries it.
                    If ex.Number = -1 Then
                        Mensagem("CLASFIS -->" & vbNewLine & _
                         "Cod_Classificacao = " & Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")) & vbNewLine & _
                         "Mensagem : " & vbNewLine & _sMsgQueda & vbNewLine, True)
                        iLin -= 1
                    ElseIf ex.Number = 0 OrElse ex.Number = -2 Then
                        ' Errors 0 and -2 try to reconnect. On success the row is retried the same
                        ' way; on failure the function returns at once with the last row's result.
                        If Not Conectar("NCM") Then
                            Exit Function
                        Else
                            iLin -= 1
                        End If
                    ElseIf ex.Number = 2627 Then
                    Else
                        ' Error 2627 is passed over without a message. Any other SQL error is
                        ' shown with its number, and the loop continues with the next row.
                        Mensagem("CLASFIS -->" & vbNewLine & _
                          "Cod_Classificacao = " & Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")) & vbNewLine & _
                          "Mensagem : " & vbNewLine & ex.Message & vbNewLine & "Numero: " & ex.Number, False)
                    End If

                Catch ex As Exception
                    ' Non-SQL errors, such as a failed decimal conversion, are shown with the
                    ' classification code, and the loop continues.
                    Mensagem("CLASFIS -->" & vbNewLine & _
                      "Cod_Classificacao = " & Trim(dtbTabdiv.Rows(iLin).Item("tp_tab")) & vbNewLine & _
                      "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)

                End Try

            Next

        Catch ex As Exception
            ' Reached only by errors outside the per-row Try, such as the ini read, the source
            ' load or the "ZZ" block; the whole conversion stops and returns False.
            Mensagem("ERRO CLASFIS -->" & vbNewLine & _
                         "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Classificacao = False
        End Try

    End Function

End Class
