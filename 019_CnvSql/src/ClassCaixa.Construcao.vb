' Holds the shared routines of ClassCaixa that classify a cash operation from its record status
' and payment type, look up DBF files for an existing sale note or for account titles, and build
' DataTables with fixed string column layouts. Both DBF lookups call VerificaPath first, which
' settles ClassCaixa._sPath and starts the DBF layer; each then opens a table by handle, walks or
' searches it, and closes the handle in Finally. VerificaTitulo shapes its result with Tabcta and
' fills it by position, so the column order there must match its Rows.Add call. Most builders
' replace the caller's reference through ByRef, while ConstrucaoNota and ConstrucaoTabdiv add
' columns to a table the caller already created. Errors are mostly rethrown with a prefix naming
' the method, though several builders swallow them.
Imports Auxiliares
Imports Conexao.ADOSeven
Partial Public Class ClassCaixa
    ''' <summary>
    ''' Sets two ByRef outputs. tOperacao is "E" for a cancelled (C) or returned (D) record and "S"
    ''' for anything else, and sOperacao names the case. For any other status the trimmed payment
    ''' type decides: "CC", "CN" or "RE" give "ABERTO" and anything else gives "QUITADO". Example:
    ''' sStsReg "V" with sTpPgt "CC " trims to "CC", so sOperacao = "ABERTO" and tOperacao = "S".
    ''' </summary>
    Public Shared Sub TipoOperacao(ByVal sStsReg As Char, ByRef sOperacao As String, ByRef tOperacao As String, CodNatf As String, sTpPgt As String)
        Try
            If sStsReg = "C" OrElse sStsReg = "D" Then
                tOperacao = "E"
                If sStsReg = "C" Then sOperacao = "CANCELAMENTO" Else sOperacao = "DEVOLUÇÃO"
            Else
                ' The comparison is case-sensitive after Trim, so "cc" falls through to QUITADO. A
                ' Nothing sTpPgt throws here and is rewrapped by the Catch, but the C/D branch
                ' never touches sTpPgt.
                If sTpPgt.Trim() = "CC" OrElse sTpPgt.Trim() = "CN" OrElse sTpPgt.Trim() = "RE" Then
                    sOperacao = "ABERTO"
                Else
                    sOperacao = "QUITADO"
                End If
                tOperacao = "S"
            End If
        Catch ex As Exception
            Throw New Exception("Erro TipoOepracao" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Answers whether DB_NOTAS.dbf holds a note for the given sale number and date by seeking the
    ''' combined key of its nr_vda+dt_emis index. It returns False when no table handle is obtained
    ''' or no key matches, and any failure is rethrown with an "Erro VerificaNota" prefix.
    ''' </summary>
    Public Shared Function VerificaNota(ByRef sNroVenda As String, sDtaVenda As String) As Boolean
        Dim iTabDbf As Integer
        Try
            VerificaNota = False
            VerificaPath()
            Call DBF.Iniciar(ClassCaixa._sPath)
            ' A value of -1 marks that no handle is held. Used or AbreTMP fill it in, and both the
            ' search below and the close in Finally are skipped while it stays negative.
            iTabDbf = -1
            ' Reuses the "ntf" alias if it is already open. Otherwise it opens DB_NOTAS.dbf from
            ' sPathDBFE under that alias with an nr_vda+dt_emis index, which is the key the Find
            ' below searches.
            If Not (DBF.Used("ntf", iTabDbf)) Then Call DBF.AbreTMP(iTabDbf, "ntf", sPathDBFE & "DB_NOTAS.dbf", sPathDBF, "nr_vda+dt_emis;", "ntf", "", False, True, True, False)
            If iTabDbf >= 0 Then
                ' The sale number is left-padded with spaces to one less than the declared nr_vda
                ' width, and the date is then appended to form the key. Example: if nr_vda is 10
                ' wide, tamnota is 9, so "123" becomes six spaces plus "123", followed by
                ' sDtaVenda exactly as given.
                Dim tamnota As Integer = DBF.LengthCampo(iTabDbf, "nr_vda") - 1
                Call DBF.RFirst(iTabDbf)
                ' sDtaVenda is not reformatted, so it has to match how dt_emis appears in the
                ' index key for Find to hit. RFirst above positions the table before the search.
                VerificaNota = DBF.Find(iTabDbf, objSTR.PadL(sNroVenda, tamnota, " "c) & sDtaVenda, True, False)
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaNota" & vbNewLine & ex.Message)
        Finally
            ' Closes the handle whenever one was obtained, whether it came from Used or from
            ' AbreTMP.
            If iTabDbf >= 0 Then Call DBF.CloseDBF(iTabDbf)
        End Try
    End Function
    ''' <summary>
    ''' Ensures ClassCaixa._sPath is set and normalized, then starts the DBF layer on it. An empty
    ''' path falls back to the process's current directory. Any failure is rethrown rather than
    ''' returned, so True is the only value that reaches callers normally, and their checks for
    ''' False never fire.
    ''' </summary>
    Public Shared Function VerificaPath() As Boolean
        Try
            VerificaPath = False
            If ClassCaixa._sPath = System.String.Empty Then ClassCaixa._sPath = CurDir()
            Call Publicas.objAUX.AjeitaPath(ClassCaixa._sPath, "\")
            Call DBF.Iniciar(ClassCaixa._sPath)
            VerificaPath = True
        Catch ex As Exception
            VerificaPath = False
            Throw New Exception("Erro VerificaPath" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads TABCTA.DBF from sPathDBFE and returns matching titles as rows of string values. A "P"
    ''' type (either case) keeps PD titles filtered by date as described below. An "R" type keeps
    ''' every IN or IV title with no date filter. Any other sTipo leaves bInserir False for every
    ''' record, so the table comes back with its columns but no rows. If the file cannot be opened,
    ''' the shaped but empty table is returned instead of an error.
    ''' </summary>
    Public Shared Function VerificaTitulo(sDtEmiss As String, sDtPagt As String, sTipo As String) As DataTable
        Dim iTabDbf As Integer
        ' Declared outside the loop, but both "P" and "R" assign it on every pass, so no decision
        ' carries over from the previous record.
        Dim bInserir As Boolean
        Try
            VerificaTitulo = New DataTable
            iTabDbf = -1
            If Not VerificaPath() Then Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaTabcta")
            ' drEmpresa is only checked here as a precondition and is not read anywhere else in
            ' this method.
            If drEmpresa Is Nothing Then Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaTabcta")
            Dim sArqDbf As String = sPathDBFE & "TABCTA.DBF"
            ' SvAbreArq reports success in bOK and the handle in iTabDbf, and both are tested
            ' before any record is read.
            Dim bOK As Boolean = DBF.SvAbreArq(iTabDbf, "Tabcta", sArqDbf, sPathDBF, False, False, False)
            ' Tabcta receives the new table before any row is added. The 30 values in Rows.Add
            ' below map to its columns by position, so adding, removing or reordering a column
            ' there shifts every field.
            Call ClassCaixa.Tabcta(VerificaTitulo)
            If bOK AndAlso iTabDbf >= 0 Then
                Call DBF.RFirst(iTabDbf)
                Do While Not DBF.EOF(iTabDbf)
                    ' ToUpper runs once per record. A Nothing sTipo therefore throws as soon as
                    ' the first record is reached and surfaces as "Erro VerificaTitulo", while an
                    ' empty file returns without error.
                    Select Case sTipo.ToUpper
                        Case "P"
                            If DBF.FieldAsString(iTabDbf, "tp_serv") = "PD" Then
                                ' A PD record is kept when sDtPagt is given and equals dt_pgtit,
                                ' or when sDtEmiss is given and equals dt_emis. If both filters
                                ' are empty, nothing is kept. For example, with sDtPagt set and
                                ' sDtEmiss empty, only PD titles whose dt_pgtit equals sDtPagt are
                                ' listed, whatever their dt_emis.
                                If Not ((sDtPagt = System.String.Empty OrElse DBF.FieldAsString(iTabDbf, "dt_pgtit") <> sDtPagt) AndAlso (sDtEmiss = System.String.Empty OrElse DBF.FieldAsString(iTabDbf, "dt_emis") <> sDtEmiss)) Then
                                    bInserir = True
                                Else
                                    bInserir = False
                                End If
                            Else
                                bInserir = False
                            End If
                        Case "R"
                            If DBF.FieldAsString(iTabDbf, "tp_serv") = "IN" OrElse DBF.FieldAsString(iTabDbf, "tp_serv") = "IV" Then
                                bInserir = True
                            Else
                                bInserir = False
                            End If
                    End Select
                    If bInserir = True Then
                        ' Every field, including amounts and dates, is stored as the string
                        ' FieldAsString returns, and no conversion is done here.
                        VerificaTitulo.Rows.Add(DBF.FieldAsString(iTabDbf, "cd_bco"), DBF.FieldAsString(iTabDbf, "cd_ccf"), DBF.FieldAsString(iTabDbf, "cd_emp"), DBF.FieldAsString(iTabDbf, "cd_baixa"),
                        DBF.FieldAsString(iTabDbf, "id_dtfix"), DBF.FieldAsString(iTabDbf, "dt_pgant"), DBF.FieldAsString(iTabDbf, "dt_pgtit"), DBF.FieldAsString(iTabDbf, "dt_venc"),
                        DBF.FieldAsString(iTabDbf, "dt_emis"), DBF.FieldAsString(iTabDbf, "ds_obs"), DBF.FieldAsString(iTabDbf, "hr_stamp"), DBF.FieldAsString(iTabDbf, "nr_docpg"),
                        DBF.FieldAsString(iTabDbf, "nr_titbc"), DBF.FieldAsString(iTabDbf, "nr_tit"), DBF.FieldAsString(iTabDbf, "nr_parc"), DBF.FieldAsString(iTabDbf, "nr_paratu"),
                        DBF.FieldAsString(iTabDbf, "nr_perio"), DBF.FieldAsString(iTabDbf, "st_reg"), DBF.FieldAsString(iTabDbf, "tp_cta"), DBF.FieldAsString(iTabDbf, "tp_pgt"),
                        DBF.FieldAsString(iTabDbf, "tp_serv"), DBF.FieldAsString(iTabDbf, "vl_nmdsc"), DBF.FieldAsString(iTabDbf, "vl_nmmor"), DBF.FieldAsString(iTabDbf, "vl_nmmul"),
                        DBF.FieldAsString(iTabDbf, "vl_nmtit"), DBF.FieldAsString(iTabDbf, "vl_pgt"), DBF.FieldAsString(iTabDbf, "cd_cli"), DBF.FieldAsString(iTabDbf, "nr_ped"), DBF.FieldAsString(iTabDbf, "vl_ped"), DBF.FieldAsString(iTabDbf, "cd_sld"))
                    End If
                    ' RNext must run for every record, kept or not. Without it, EOF would never
                    ' turn true and the loop would not end.
                    Call DBF.RNext(iTabDbf)
                Loop
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaTitulo" & vbNewLine & ex.Message)
        Finally
            If iTabDbf >= 0 Then Call DBF.CloseDBF(iTabDbf)
        End Try
    End Function
    ''' <summary>
    ''' Replaces the caller's reference with a new table of 34 columns. Columns.Add with only a name
    ''' creates a String column, so every value is held as text. Failures are rethrown with a "cxc"
    ''' prefix.
    ''' </summary>
    Private Shared Sub Cxc(ByRef dtCxc As DataTable)
        Try
            dtCxc = New DataTable
            With dtCxc
                .Columns.Add("cd_bco")
                .Columns.Add("cd_fin")
                .Columns.Add("cd_trn")
                .Columns.Add("cd_parc")
                .Columns.Add("id_trans")
                .Columns.Add("cd_user")
                .Columns.Add("dt_apre")
                .Columns.Add("dt_venc")
                .Columns.Add("nr_aut")
                .Columns.Add("nr_cgcpf")
                .Columns.Add("nr_doc")
                .Columns.Add("nr_doc2")
                .Columns.Add("nr_fone")
                .Columns.Add("nr_vda")
                .Columns.Add("qt_parc")
                .Columns.Add("st_reg")
                .Columns.Add("tp_doc")
                .Columns.Add("tp_opcx")
                .Columns.Add("vl_doc")
                .Columns.Add("hr_stamp")
                .Columns.Add("dt_aux")
                .Columns.Add("nr_tr2")
                .Columns.Add("nr_doc3")
                .Columns.Add("cd_moe")
                .Columns.Add("id_comm")
                .Columns.Add("nr_agen")
                .Columns.Add("nr_bco")
                .Columns.Add("tx_serv")
                .Columns.Add("tp_car")
                .Columns.Add("id_conex")
                .Columns.Add("tipo_oper")
                .Columns.Add("nr_ctrl")
                .Columns.Add("nr_ddd")
                .Columns.Add("praca")
            End With
        Catch ex As Exception
            Throw New Exception("cxc " & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Allocates before the Try, so a failure while adding columns still hands back a table. The
    ''' Catch swaps in a new one with no columns, and no error reaches the caller.
    ''' </summary>
    Private Shared Sub Cxm(ByRef dtCxm As DataTable)
        dtCxm = New DataTable
        Try
            With dtCxm
                .Columns.Add("cd_user")
                .Columns.Add("ds_hist")
                .Columns.Add("nr_doc")
                .Columns.Add("st_reg")
                .Columns.Add("tp_mvcx")
                .Columns.Add("tp_opcx")
                .Columns.Add("vl_mvcx")
                .Columns.Add("dt_mvcx")
                .Columns.Add("hr_mvcx")
                .Columns.Add("cd_cli")
                .Columns.Add("cd_depn")
                .Columns.Add("vl_troco")
                .Columns.Add("hr_stamp")
            End With
        Catch ex As Exception
            dtCxm = New DataTable
        End Try
    End Sub
    ''' <summary>
    ''' Builds 60 String columns. The empty Catch swallows any error, so a failure partway through
    ''' leaves the caller holding the new table with only the columns added up to that point.
    ''' </summary>
    Private Shared Sub ContrucaoCliente(ByRef dtCliente As DataTable)
        Try
            dtCliente = New DataTable
            dtCliente.Columns.Add("cd_bco")
            dtCliente.Columns.Add("cd_cart")
            dtCliente.Columns.Add("cd_cli")
            dtCliente.Columns.Add("cd_sqent")
            dtCliente.Columns.Add("cd_tprc")
            dtCliente.Columns.Add("cd_trans")
            dtCliente.Columns.Add("cd_uf")
            dtCliente.Columns.Add("ds_bair")
            dtCliente.Columns.Add("ds_compl")
            dtCliente.Columns.Add("ds_end")
            dtCliente.Columns.Add("ds_munic")
            dtCliente.Columns.Add("ds_pais")
            dtCliente.Columns.Add("ds_razsc")
            dtCliente.Columns.Add("dt_exc")
            dtCliente.Columns.Add("gr_blq")
            dtCliente.Columns.Add("id_hist")
            dtCliente.Columns.Add("nr_cep")
            dtCliente.Columns.Add("nr_cgcpf")
            dtCliente.Columns.Add("nr_doc")
            dtCliente.Columns.Add("nr_doc2")
            dtCliente.Columns.Add("nr_fax")
            dtCliente.Columns.Add("tp_doc")
            dtCliente.Columns.Add("tp_doc2")
            dtCliente.Columns.Add("hr_stamp")
            dtCliente.Columns.Add("st_reg")
            dtCliente.Columns.Add("cd_clirel")
            dtCliente.Columns.Add("cd_setor")
            dtCliente.Columns.Add("cd_vend")
            dtCliente.Columns.Add("ds_contt")
            dtCliente.Columns.Add("ds_fanta")
            dtCliente.Columns.Add("dt_nasc")
            dtCliente.Columns.Add("dt_venc")
            dtCliente.Columns.Add("gr_cli")
            dtCliente.Columns.Add("id_dsc")
            dtCliente.Columns.Add("id_blqm")
            dtCliente.Columns.Add("id_clipr")
            dtCliente.Columns.Add("id_corr")
            dtCliente.Columns.Add("id_limcr")
            dtCliente.Columns.Add("id_arqsai")
            dtCliente.Columns.Add("id_arqent")
            dtCliente.Columns.Add("id_acucli")
            dtCliente.Columns.Add("id_forca")
            dtCliente.Columns.Add("id_tkdeb")
            dtCliente.Columns.Add("id_tksim")
            dtCliente.Columns.Add("id_entr")
            dtCliente.Columns.Add("nr_cel")
            dtCliente.Columns.Add("nr_fone")
            dtCliente.Columns.Add("nr_bkpinf")
            dtCliente.Columns.Add("nr_carenc")
            dtCliente.Columns.Add("pc_dsc")
            dtCliente.Columns.Add("pc_cms")
            dtCliente.Columns.Add("pc_acresc")
            dtCliente.Columns.Add("pc_pgtdp")
            dtCliente.Columns.Add("pc_encg")
            dtCliente.Columns.Add("tab_pad")
            dtCliente.Columns.Add("tp_cli")
            dtCliente.Columns.Add("tp_pgt")
            dtCliente.Columns.Add("vl_penpg")
            dtCliente.Columns.Add("vl_limcr")
            dtCliente.Columns.Add("vl_entr")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Seven String columns: product code, EAN and description, followed by cl_abcq, cl_abcv,
    ''' cl_rankq and cl_rankv. Errors are swallowed after the table has already been assigned.
    ''' </summary>
    Private Shared Sub ConstrucaoCurva(ByRef dtPesquisa As DataTable)
        dtPesquisa = New DataTable
        Try
            dtPesquisa.Columns.Add("cd_prd")
            dtPesquisa.Columns.Add("cd_eanpr")
            dtPesquisa.Columns.Add("ds_prd")
            dtPesquisa.Columns.Add("cl_abcq")
            dtPesquisa.Columns.Add("cl_abcv")
            dtPesquisa.Columns.Add("cl_rankq")
            dtPesquisa.Columns.Add("cl_rankv")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shares its first three columns and cl_abcq/cl_abcv with ConstrucaoCurva, but carries qt_demc
    ''' and qt_demf where that table has the rank columns. Errors are swallowed.
    ''' </summary>
    Private Shared Sub ConstrucaoDemanda(ByRef dtPesquisa As DataTable)
        dtPesquisa = New DataTable
        Try
            'Campos para retono do Demanda 
            dtPesquisa.Columns.Add("cd_prd")
            dtPesquisa.Columns.Add("cd_eanpr")
            dtPesquisa.Columns.Add("ds_prd")
            dtPesquisa.Columns.Add("qt_demc")
            dtPesquisa.Columns.Add("qt_demf")
            dtPesquisa.Columns.Add("cl_abcq")
            dtPesquisa.Columns.Add("cl_abcv")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Allocates inside the Try and then adds 30 columns. An error is swallowed, leaving the caller
    ''' with the new, possibly partial table.
    ''' </summary>
    Private Shared Sub ConstrucaoEmpbas(ByRef table As DataTable)
        Try
            table = New DataTable
            table.Columns.Add("cd_emp")
            table.Columns.Add("cd_ramo")
            table.Columns.Add("dt_fatan")
            table.Columns.Add("dt_fatat")
            table.Columns.Add("id_arred")
            table.Columns.Add("id_cdcli")
            table.Columns.Add("id_cddep")
            table.Columns.Add("id_cdfor")
            table.Columns.Add("id_cdprd")
            table.Columns.Add("id_csdc")
            table.Columns.Add("id_csdcvl")
            table.Columns.Add("id_pgcms")
            table.Columns.Add("nr_diacx")
            table.Columns.Add("id_dsd")
            table.Columns.Add("cd_user")
            table.Columns.Add("id_acu")
            table.Columns.Add("tab_pad")
            table.Columns.Add("id_serv")
            table.Columns.Add("id_prdvda")
            table.Columns.Add("id_cdorc")
            table.Columns.Add("id_cpacli")
            table.Columns.Add("id_conf")
            table.Columns.Add("id_estat")
            table.Columns.Add("tp_vda")
            table.Columns.Add("id_fixmg")
            table.Columns.Add("id_prdsm")
            table.Columns.Add("id_estoq")
            table.Columns.Add("nr_diaor")
            table.Columns.Add("id_troco")
            table.Columns.Add("pc_limpr")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Unlike most builders here, this one rethrows a failure with an "Erro Construcaofalta"
    ''' prefix. The caller's reference still points at the new table, since it was assigned before
    ''' the Try.
    ''' </summary>
    Private Shared Sub Construcaofalta(ByRef dtPesquisa As DataTable)
        dtPesquisa = New DataTable
        Try
            'Campos para retono 
            dtPesquisa.Columns.Add("cd_prd")
            dtPesquisa.Columns.Add("cd_eanpr")
            dtPesquisa.Columns.Add("qt_falta")
        Catch ex As Exception
            Throw New Exception("Erro Construcaofalta" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds 40 columns. On failure the Catch hands back a fresh table with no columns rather than a
    ''' partial one, and the error goes no further.
    ''' </summary>
    Private Shared Sub ConstrucaoForbas(ByRef dtForbas As DataTable)
        dtForbas = New DataTable
        Try
            dtForbas.Columns.Add("cd_for")
            dtForbas.Columns.Add("cd_int")
            dtForbas.Columns.Add("cd_cfop")
            dtForbas.Columns.Add("cd_mod")
            dtForbas.Columns.Add("cd_ser")
            dtForbas.Columns.Add("ds_bair")
            dtForbas.Columns.Add("ds_contt")
            dtForbas.Columns.Add("ds_end")
            dtForbas.Columns.Add("ds_fanta")
            dtForbas.Columns.Add("ds_munic")
            dtForbas.Columns.Add("ds_razsc")
            dtForbas.Columns.Add("id_estq")
            dtForbas.Columns.Add("id_emis")
            dtForbas.Columns.Add("id_ufemis")
            dtForbas.Columns.Add("nr_cep")
            dtForbas.Columns.Add("nr_cgcpf")
            dtForbas.Columns.Add("nr_doc")
            dtForbas.Columns.Add("nr_fax")
            dtForbas.Columns.Add("nr_fone")
            dtForbas.Columns.Add("pz_ent")
            dtForbas.Columns.Add("st_reg")
            dtForbas.Columns.Add("tp_for")
            dtForbas.Columns.Add("cd_pre")
            dtForbas.Columns.Add("cd_ped")
            dtForbas.Columns.Add("cd_not")
            dtForbas.Columns.Add("cd_presys")
            dtForbas.Columns.Add("cd_pedsys")
            dtForbas.Columns.Add("cd_notsys")
            dtForbas.Columns.Add("ds_compre")
            dtForbas.Columns.Add("ds_compede")
            dtForbas.Columns.Add("ds_compedr")
            dtForbas.Columns.Add("ds_comnot")
            dtForbas.Columns.Add("nr_cel")
            dtForbas.Columns.Add("nr_ag")
            dtForbas.Columns.Add("nr_cc")
            dtForbas.Columns.Add("ds_email")
            dtForbas.Columns.Add("ds_site")
            dtForbas.Columns.Add("cd_uf")
            dtForbas.Columns.Add("nr_bco")
            dtForbas.Columns.Add("hr_stamp")
        Catch ex As Exception
            dtForbas = New DataTable
        End Try
    End Sub
    ''' <summary>
    ''' Builds 28 String columns covering the product fields together with the demand and cl_
    ''' columns used by the smaller builders above. Errors are swallowed.
    ''' </summary>
    Private Shared Sub Construcaofuncao(ByRef dtPesquisa As DataTable)
        dtPesquisa = New DataTable
        Try
            dtPesquisa.Columns.Add("cd_prd")
            dtPesquisa.Columns.Add("cd_eanpr")
            dtPesquisa.Columns.Add("ds_prd")
            dtPesquisa.Columns.Add("st_reg")
            dtPesquisa.Columns.Add("vl_cpa")
            dtPesquisa.Columns.Add("cd_unva")
            dtPesquisa.Columns.Add("vl_prcat")
            dtPesquisa.Columns.Add("cd_endpr")
            dtPesquisa.Columns.Add("cd_sittrib")
            dtPesquisa.Columns.Add("cd_clasfis")
            dtPesquisa.Columns.Add("gr_fis")
            dtPesquisa.Columns.Add("qt_est")
            dtPesquisa.Columns.Add("qt_pend")
            dtPesquisa.Columns.Add("vl_ipi")
            dtPesquisa.Columns.Add("cd_secao")
            dtPesquisa.Columns.Add("cd_orig")
            dtPesquisa.Columns.Add("vl_pmu")
            dtPesquisa.Columns.Add("pc_cnvcp")
            dtPesquisa.Columns.Add("id_kit")
            dtPesquisa.Columns.Add("cd_mva")
            dtPesquisa.Columns.Add("qt_demc")
            dtPesquisa.Columns.Add("qt_demf")
            dtPesquisa.Columns.Add("cl_abcq")
            dtPesquisa.Columns.Add("cl_abcv")
            dtPesquisa.Columns.Add("cl_rankq")
            dtPesquisa.Columns.Add("cl_rankv")
            dtPesquisa.Columns.Add("pc_mark")
            dtPesquisa.Columns.Add("cd_linpr")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Identical to Construcaofuncao for its first 28 columns, in the same order, and then appends
    ''' cd_kit and qt_ped. Code that addresses columns by position up to cd_linpr therefore works on
    ''' both tables.
    ''' </summary>
    Private Shared Sub ConstrucaofuncaoKit(ByRef dtPesquisa As DataTable)
        dtPesquisa = New DataTable
        Try
            dtPesquisa.Columns.Add("cd_prd")
            dtPesquisa.Columns.Add("cd_eanpr")
            dtPesquisa.Columns.Add("ds_prd")
            dtPesquisa.Columns.Add("st_reg")
            dtPesquisa.Columns.Add("vl_cpa")
            dtPesquisa.Columns.Add("cd_unva")
            dtPesquisa.Columns.Add("vl_prcat")
            dtPesquisa.Columns.Add("cd_endpr")
            dtPesquisa.Columns.Add("cd_sittrib")
            dtPesquisa.Columns.Add("cd_clasfis")
            dtPesquisa.Columns.Add("gr_fis")
            dtPesquisa.Columns.Add("qt_est")
            dtPesquisa.Columns.Add("qt_pend")
            dtPesquisa.Columns.Add("vl_ipi")
            dtPesquisa.Columns.Add("cd_secao")
            dtPesquisa.Columns.Add("cd_orig")
            dtPesquisa.Columns.Add("vl_pmu")
            dtPesquisa.Columns.Add("pc_cnvcp")
            dtPesquisa.Columns.Add("id_kit")
            dtPesquisa.Columns.Add("cd_mva")
            dtPesquisa.Columns.Add("qt_demc")
            dtPesquisa.Columns.Add("qt_demf")
            dtPesquisa.Columns.Add("cl_abcq")
            dtPesquisa.Columns.Add("cl_abcv")
            dtPesquisa.Columns.Add("cl_rankq")
            dtPesquisa.Columns.Add("cl_rankv")
            dtPesquisa.Columns.Add("pc_mark")
            dtPesquisa.Columns.Add("cd_linpr")
            dtPesquisa.Columns.Add("cd_kit")
            dtPesquisa.Columns.Add("qt_ped")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Does not allocate, so the caller must pass an existing DataTable. With no Try, a Nothing
    ''' table raises NullReferenceException to the caller. Calling it twice on the same table fails
    ''' at the first repeated name, because DataColumnCollection rejects duplicate names with
    ''' DuplicateNameException.
    ''' </summary>
    Private Shared Sub ConstrucaoNota(ByRef table As DataTable)
        table.Columns.Add("nr_vda")
        table.Columns.Add("dt_emis")
        table.Columns.Add("nr_nota")
        table.Columns.Add("cd_maq")
        table.Columns.Add("qt_itens")
        table.Columns.Add("vl_brt")
        table.Columns.Add("vl_dsc")
        table.Columns.Add("vl_liq")
        table.Columns.Add("qt_prd")
        table.Columns.Add("st_reg")
        table.Columns.Add("nr_cgcpf")
        table.Columns.Add("ds_fanta")
        table.Columns.Add("ds_bair")
        table.Columns.Add("ds_compl")
        table.Columns.Add("ds_end")
        table.Columns.Add("ds_munic")
        table.Columns.Add("cd_uf")
        table.Columns.Add("nr_cep")
        table.Columns.Add("nr_fone")
        table.Columns.Add("vl_fret")
        table.Columns.Add("vl_segu")
        table.Columns.Add("vl_desp")
        table.Columns.Add("inf_adic1")
        table.Columns.Add("inf_adic2")
        table.Columns.Add("inf_adic3")
        table.Columns.Add("qt_parc")
        table.Columns.Add("vl_parc")
        table.Columns.Add("nr_perio")
        table.Columns.Add("dt_venc")
        table.Columns.Add("ntf_ser")
        table.Columns.Add("ntf_mod")
        table.Columns.Add("tr_razsc")
        table.Columns.Add("tr_placa")
        table.Columns.Add("tr_ufcar")
        table.Columns.Add("tr_cgcpf")
        table.Columns.Add("tr_ender")
        table.Columns.Add("tr_munic")
        table.Columns.Add("tr_dest")
        table.Columns.Add("tr_ies")
        table.Columns.Add("tr_qtde")
        table.Columns.Add("tr_espec")
        table.Columns.Add("tr_marca")
        table.Columns.Add("tr_num")
        table.Columns.Add("tr_pbrut")
        table.Columns.Add("tr_pliq")
        table.Columns.Add("tr_frpc")
        table.Columns.Add("ch_aces")
    End Sub
    ''' <summary>
    ''' The names mix cases ("Nr_CgCpf", "CD_PRDMS"). DataTable lookup by column name ignores case
    ''' when only one column matches, so either spelling resolves. There is no Try, so failures
    ''' propagate.
    ''' </summary>
    Private Shared Sub ConstrucaoProd(ByRef dtProd As DataTable)
        dtProd = New DataTable
        dtProd.Columns.Add("st_reg")
        dtProd.Columns.Add("cd_eanpr")
        dtProd.Columns.Add("ds_prd")
        dtProd.Columns.Add("ds_fab")
        dtProd.Columns.Add("vl_prcat")
        dtProd.Columns.Add("pc_dsc")
        dtProd.Columns.Add("qt_est")
        dtProd.Columns.Add("Nr_CgCpf")
        dtProd.Columns.Add("CD_PRDMS")
    End Sub
    ''' <summary>
    ''' Five String columns with no Try, so any failure reaches the caller unwrapped.
    ''' </summary>
    Private Shared Sub ConstrucaoRet(ByRef dtRet As DataTable)
        dtRet = New DataTable
        dtRet.Columns.Add("nr_ecomm")
        dtRet.Columns.Add("cd_eanpr")
        dtRet.Columns.Add("qt_aten")
        dtRet.Columns.Add("qt_ped")
        dtRet.Columns.Add("st_reg")
    End Sub
    ''' <summary>
    ''' Adds columns to the table the caller passes. Because the empty Catch swallows everything, a
    ''' Nothing table or an already-present column name returns silently, leaving the table
    ''' unchanged or only partly extended.
    ''' </summary>
    Private Shared Sub ConstrucaoTabdiv(ByRef dtTabdiv As DataTable)
        Try
            dtTabdiv.Columns.Add("cd_aux1")
            dtTabdiv.Columns.Add("cd_aux2")
            dtTabdiv.Columns.Add("cd_tab")
            dtTabdiv.Columns.Add("ds_tab")
            dtTabdiv.Columns.Add("tp_tab")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds 32 columns with upper-case names. There is no Try, so any error propagates to the
    ''' caller as raised.
    ''' </summary>
    Private Shared Sub DVenda(ByRef dtVda As DataTable)
        dtVda = New DataTable
        dtVda.Columns.Add("CD_ADM")
        dtVda.Columns.Add("CD_CPG")
        dtVda.Columns.Add("CD_CRM")
        dtVda.Columns.Add("CD_PRD")
        dtVda.Columns.Add("CD_PRM")
        dtVda.Columns.Add("CD_RCTA")
        dtVda.Columns.Add("CD_USER")
        dtVda.Columns.Add("CD_USU")
        dtVda.Columns.Add("DT_RCTA")
        dtVda.Columns.Add("DS_END")
        dtVda.Columns.Add("ID_SEQFIS")
        dtVda.Columns.Add("NR_VDA")
        dtVda.Columns.Add("NR_DOC")
        dtVda.Columns.Add("NR_DUR")
        dtVda.Columns.Add("NR_LOTE")
        dtVda.Columns.Add("DT_VENC")
        dtVda.Columns.Add("DT_FAB")
        dtVda.Columns.Add("PC_DSC1")
        dtVda.Columns.Add("PC_DSC2")
        dtVda.Columns.Add("PC_DSC3")
        dtVda.Columns.Add("QT_PED")
        dtVda.Columns.Add("QT_ATEN")
        dtVda.Columns.Add("QT_CAN")
        dtVda.Columns.Add("ST_REG")
        dtVda.Columns.Add("VL_VDA")
        dtVda.Columns.Add("VL_REEMB")
        dtVda.Columns.Add("VL_LIQ")
        dtVda.Columns.Add("NR_IDA")
        dtVda.Columns.Add("ID_SEX")
        dtVda.Columns.Add("DS_PAC")
        dtVda.Columns.Add("ID_CID")
        dtVda.Columns.Add("ID_USP")
    End Sub
End Class
