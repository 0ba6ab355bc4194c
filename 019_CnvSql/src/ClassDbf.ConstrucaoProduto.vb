' Defines empty DataTable schemas for product, price, sales, supplier and related tables, and
' reads two dBase files into such tables. Every column is added by name only, so each one is a
' String column. The two readers follow the same path. They start the DBF helper on _sPath, open a
' .dbf under an alias, select a named index and move to the first record. Then they call a
' Construcao method for the columns and add one row per record, passing the FieldAsString values
' in column order, and they close the handle in Finally. Most builders swap in a new table through
' ByRef, but the ones that only add columns need a table from the caller.
Imports Conexao.ADOSeven
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Partial Public Class ClassDbf

    ''' <summary>
    ''' Builds 34 string columns: cd_prd, then five groups of six columns with the suffixes 01 to
    ''' 05, then vl_pmu, pc_cnvcp and ds_prd. Rows added by position must follow this order; for
    ''' example, index 7 is dt_cpa02.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdPmu(ByRef dtPrdPmu As DataTable)

        Try

            ' The parameter is ByRef, so the caller's variable now points to this new table, and
            ' any table that was passed in is dropped.
            dtPrdPmu = New DataTable
            With dtPrdPmu.Columns
                .Add("cd_prd")
                .Add("dt_cpa01")
                .Add("qt_cpa01")
                .Add("vl_cpa01")
                .Add("cd_for01")
                .Add("nr_nota01")
                .Add("nr_cgcpf01")
                .Add("dt_cpa02")
                .Add("qt_cpa02")
                .Add("vl_cpa02")
                .Add("cd_for02")
                .Add("nr_nota02")
                .Add("nr_cgcpf02")
                .Add("dt_cpa03")
                .Add("qt_cpa03")
                .Add("vl_cpa03")
                .Add("cd_for03")
                .Add("nr_nota03")
                .Add("nr_cgcpf03")
                .Add("dt_cpa04")
                .Add("qt_cpa04")
                .Add("vl_cpa04")
                .Add("cd_for04")
                .Add("nr_nota04")
                .Add("nr_cgcpf04")
                .Add("dt_cpa05")
                .Add("qt_cpa05")
                .Add("vl_cpa05")
                .Add("cd_for05")
                .Add("nr_nota05")
                .Add("nr_cgcpf05")
                .Add("vl_pmu")
                .Add("pc_cnvcp")
                .Add("ds_prd")

            End With
        Catch ex As Exception
            ' Unlike the other builders in this class, a failure goes back to the caller with the
            ' method name added in front of the message, instead of being turned into an empty or
            ' partial table.
            Throw New Exception("Erro ConstrucaoPrdPmu" & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Creates eight columns. Values such as Pc_dsc or vl_prcat are kept as text because no column
    ''' type is given.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdprcp(ByRef dtPrdprcp As DataTable)

        dtPrdprcp = New DataTable
        Try
            With dtPrdprcp
                .Columns.Add("Cd_prd")
                .Columns.Add("Cd_prm")
                .Columns.Add("St_reg")
                .Columns.Add("Pc_dsc")
                .Columns.Add("Qt_nives")
                .Columns.Add("vl_prcat")
                .Columns.Add("vl_cpa")
                .Columns.Add("cd_cpg")
            End With
        Catch ex As Exception
            ' If a column add fails, the half-built table is dropped and the caller gets a table
            ' with no columns. A positional Rows.Add on that table would then fail.
            dtPrdprcp = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates nine columns, from Cd_prm to Id_crm, in a new table. If it fails, it falls back to
    ''' an empty table in the same way as ConstrucaoPrdprcp.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdprcpb(ByRef dtPrdprcpb As DataTable)

        dtPrdprcpb = New DataTable
        Try
            With dtPrdprcpb
                .Columns.Add("Cd_prm")
                .Columns.Add("Ds_prm")
                .Columns.Add("Dt_fimvl")
                .Columns.Add("Dt_inval")
                .Columns.Add("St_reg")
                .Columns.Add("Tp_tab")
                .Columns.Add("Id_cli")
                .Columns.Add("Id_prm")
                .Columns.Add("Id_crm")
            End With
        Catch ex As Exception
            dtPrdprcpb = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates 19 columns, from cd_prd to id_sngpc, in a new table, which is handed back through
    ''' the dtPrdprcpb parameter.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdpsi(ByRef dtPrdprcpb As DataTable)

        dtPrdprcpb = New DataTable
        Try
            With dtPrdprcpb
                .Columns.Add("cd_prd")
                .Columns.Add("cd_prdms")
                .Columns.Add("cd_atrb1")
                .Columns.Add("cd_atrb2")
                .Columns.Add("cd_linpr")
                .Columns.Add("cd_dcb")
                .Columns.Add("ds_prd")
                .Columns.Add("ds_resum")
                .Columns.Add("ds_apresen")
                .Columns.Add("ds_substan")
                .Columns.Add("cd_tprec")
                .Columns.Add("tp_receita")
                .Columns.Add("lista")
                .Columns.Add("rel_prd")
                .Columns.Add("livro")
                .Columns.Add("st_reg")
                .Columns.Add("qt_padrao")
                .Columns.Add("rel_men")
                .Columns.Add("id_sngpc")
            End With
        Catch ex As Exception
            dtPrdprcpb = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates seven columns, from cd_prd to dt_fab. If it fails, the caller gets an empty table
    ''' with no columns.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdvenc(ByRef dtPrdVenc As DataTable)

        dtPrdVenc = New DataTable
        Try
            With dtPrdVenc
                .Columns.Add("cd_prd")
                .Columns.Add("cd_amd")
                .Columns.Add("qt_est")
                .Columns.Add("nr_lote")
                .Columns.Add("st_reg")
                .Columns.Add("nr_nota")
                .Columns.Add("dt_fab")
            End With
        Catch ex As Exception
            dtPrdVenc = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates eight columns. There is no Try block here, so any exception from Columns.Add goes
    ''' straight up to the caller.
    ''' </summary>
    Private Shared Sub ConstrucaoProd(ByRef dtProd As DataTable)

        dtProd = New DataTable
        With dtProd
            .Columns.Add("st_reg")
            .Columns.Add("cd_eanpr")
            .Columns.Add("ds_prd")
            .Columns.Add("vl_prcat")
            .Columns.Add("pc_dsc")
            .Columns.Add("qt_est")
            .Columns.Add("Nr_CgCpf")
            .Columns.Add("cd_prdms")
        End With
    End Sub
    ''' <summary>
    ''' Creates twelve columns, from dt_dn to nr_vda. There is no Try, so failures reach the caller.
    ''' </summary>
    Private Shared Sub ConstrucaoRetorno(ByRef dtRet As DataTable)

        dtRet = New DataTable
        With dtRet
            .Columns.Add("dt_dn")
            .Columns.Add("nr_ecomm")
            .Columns.Add("nr_envio")
            .Columns.Add("nr_track")
            .Columns.Add("id_item")
            .Columns.Add("cd_eanpr")
            .Columns.Add("ctr_reg")
            .Columns.Add("st_reg")
            .Columns.Add("st_track")
            .Columns.Add("qt_aten")
            .Columns.Add("qt_ped")
            .Columns.Add("nr_vda")
        End With
    End Sub
    ''' <summary>
    ''' Does not create a table; it adds ten columns to the one passed in, so the caller must supply
    ''' a table first, as BuscaBrinde does. If the caller passes Nothing, the NullReferenceException
    ''' is caught here and the variable stays Nothing. If it runs twice on the same table, the
    ''' second Add of cd_cli throws DuplicateNameException, which is swallowed, and the table keeps
    ''' its first ten columns.
    ''' </summary>
    Private Shared Sub ConstrucaoTabbrind(ByRef dtTabbrind As DataTable)
        Try
            ' This column order (cd_cli through hr_stamp) is the order of the ten values in
            ' BuscaBrinde's Rows.Add call.
            dtTabbrind.Columns.Add("cd_cli")
            dtTabbrind.Columns.Add("cd_depn")
            dtTabbrind.Columns.Add("qt_pont")
            dtTabbrind.Columns.Add("id_pre1")
            dtTabbrind.Columns.Add("dt_pre1")
            dtTabbrind.Columns.Add("id_pre2")
            dtTabbrind.Columns.Add("dt_pre2")
            dtTabbrind.Columns.Add("id_pre3")
            dtTabbrind.Columns.Add("dt_pre3")
            dtTabbrind.Columns.Add("hr_stamp")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds 30 columns to the table the caller provides. An error partway through leaves only the
    ''' columns added before the error. For example, if the table already has cd_emp, only cd_bco
    ''' and cd_ccf are added.
    ''' </summary>
    Private Shared Sub ConstrucaoTabCta(ByRef dtTabCta As DataTable)

        Try
            With dtTabCta.Columns
                .Add("cd_bco")
                .Add("cd_ccf")
                .Add("cd_emp")
                .Add("cd_baixa")
                .Add("id_dtfix")
                .Add("dt_pgant")
                .Add("dt_pgtit")
                .Add("dt_venc")
                .Add("dt_emis")
                .Add("ds_obs")
                .Add("hr_stamp")
                .Add("nr_docpg")
                .Add("nr_titbc")
                .Add("nr_tit")
                .Add("nr_parc")
                .Add("nr_paratu")
                .Add("nr_perio")
                .Add("st_reg")
                .Add("tp_cta")
                .Add("tp_pgt")
                .Add("tp_serv")
                .Add("vl_nmdsc")
                .Add("vl_nmmor")
                .Add("vl_nmmul")
                .Add("vl_nmtit")
                .Add("vl_pgt")
                .Add("cd_cli")
                .Add("nr_ped")
                .Add("vl_ped")
                .Add("cd_sld")
            End With
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Adds five columns to the table the caller provides, which must not be Nothing. Any error is
    ''' swallowed and leaves the table partly built.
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
    ''' Adds tp_tkt, nr_lin and ds_mens to the table the caller provides. The parameter name is the
    ''' same as in ConstrucaoTabdiv, but the table schema is different.
    ''' </summary>
    Private Shared Sub ConstrucaoTktMsg(ByRef dtTabdiv As DataTable)
        Try

            dtTabdiv.Columns.Add("tp_tkt")
            dtTabdiv.Columns.Add("nr_lin")
            dtTabdiv.Columns.Add("ds_mens")

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When bVdre is True, cd_adm is added first, which moves every later column right by one
    ''' position. With True there are 16 columns and cd_cli is at index 1; with False there are 15
    ''' and cd_cli is at index 0. Positional row values must match the flag that was used.
    ''' </summary>
    Private Shared Sub ConstrucaoVdapedc(ByRef dtVdapedc As DataTable, ByVal bVdre As Boolean)

        ' The new table is created before the Try, so if the empty Catch swallows an error, the
        ' caller gets a table with only the columns added up to that point.
        dtVdapedc = New DataTable
        Try
            If bVdre Then
                dtVdapedc.Columns.Add("cd_adm")
            End If
            dtVdapedc.Columns.Add("cd_cli")
            dtVdapedc.Columns.Add("cd_depn")
            dtVdapedc.Columns.Add("cd_depn1")
            dtVdapedc.Columns.Add("nr_vda")
            dtVdapedc.Columns.Add("st_reg")
            dtVdapedc.Columns.Add("ds_fanta")
            dtVdapedc.Columns.Add("cd_maq")
            dtVdapedc.Columns.Add("dt_emis")
            dtVdapedc.Columns.Add("nr_cgcpf")
            dtVdapedc.Columns.Add("vl_dsccx")
            dtVdapedc.Columns.Add("vl_seg")
            dtVdapedc.Columns.Add("cd_natf")
            dtVdapedc.Columns.Add("hr_mov")
            dtVdapedc.Columns.Add("tp_opcx")
            dtVdapedc.Columns.Add("tp_pgt")

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates 21 columns, from cd_cli to cd_natf. Errors are swallowed, so the result can be
    ''' partial, but it is never Nothing.
    ''' </summary>
    Private Shared Sub ConstrucaoVdre(ByRef dtVre As DataTable)

        dtVre = New DataTable
        Try

            dtVre.Columns.Add("cd_cli")
            dtVre.Columns.Add("cd_depn")
            dtVre.Columns.Add("cd_depn1")
            dtVre.Columns.Add("cd_prd")
            dtVre.Columns.Add("cd_irr")
            dtVre.Columns.Add("cd_crm")
            dtVre.Columns.Add("cd_user")
            dtVre.Columns.Add("cd_user2")
            dtVre.Columns.Add("cd_user3")
            dtVre.Columns.Add("id_seqfis")
            dtVre.Columns.Add("nr_doc")
            dtVre.Columns.Add("nr_vda")
            dtVre.Columns.Add("qt_aten")
            dtVre.Columns.Add("st_reg")
            dtVre.Columns.Add("vl_dsc1")
            dtVre.Columns.Add("vl_dsc2")
            dtVre.Columns.Add("vl_dsc3")
            dtVre.Columns.Add("vl_dsccx")
            dtVre.Columns.Add("vl_vda")
            dtVre.Columns.Add("nr_cgcpf")
            dtVre.Columns.Add("cd_natf")

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates nine columns in a new table. The empty Catch means a failure leaves only the columns
    ''' added before it.
    ''' </summary>
    Private Shared Sub ConstrucaoVdae(ByRef dtVda As DataTable)

        dtVda = New DataTable
        Try

            dtVda.Columns.Add("cd_maq")
            dtVda.Columns.Add("cd_natf")
            dtVda.Columns.Add("cd_trans")
            dtVda.Columns.Add("dt_emis")
            dtVda.Columns.Add("hr_mov")
            dtVda.Columns.Add("nr_vda")
            dtVda.Columns.Add("st_reg")
            dtVda.Columns.Add("vl_liq")
            dtVda.Columns.Add("vl_seg")

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates ten columns, from cd_user to vl_pgcom, in a new table that is handed back through
    ''' dtVre.
    ''' </summary>
    Private Shared Sub ConstrucaoVenestr(ByRef dtVre As DataTable)

        dtVre = New DataTable
        Try

            dtVre.Columns.Add("cd_user")
            dtVre.Columns.Add("cd_regvd")
            dtVre.Columns.Add("gr_com_v")
            dtVre.Columns.Add("id_altvl")
            dtVre.Columns.Add("pc_limd1")
            dtVre.Columns.Add("id_vdpra")
            dtVre.Columns.Add("hr_stamp")
            dtVre.Columns.Add("vl_accom")
            dtVre.Columns.Add("vl_acvda")
            dtVre.Columns.Add("vl_pgcom")

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates five columns, from gr_com_p to hr_stamp, in a new table that is handed back through
    ''' dtVre.
    ''' </summary>
    Private Shared Sub ConstrucaoVencom(ByRef dtVre As DataTable)

        dtVre = New DataTable
        Try

            dtVre.Columns.Add("gr_com_p")
            dtVre.Columns.Add("gr_com_v")
            dtVre.Columns.Add("pc_com")
            dtVre.Columns.Add("pc_vend")
            dtVre.Columns.Add("hr_stamp")

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates 54 columns, from cd_prd to cd_cest. If any Add fails, the caller gets an empty table
    ''' with no columns, never a partial one.
    ''' </summary>
    Private Shared Sub ConstrucaoProduto(ByRef dtPrdbas As DataTable)

        dtPrdbas = New DataTable
        Try

            dtPrdbas.Columns.Add("cd_prd")
            dtPrdbas.Columns.Add("cd_eanpr")
            dtPrdbas.Columns.Add("cd_linpr")
            dtPrdbas.Columns.Add("cd_atrb1")
            dtPrdbas.Columns.Add("cd_atrb2")
            dtPrdbas.Columns.Add("cd_fabpr")
            dtPrdbas.Columns.Add("cd_uncp")
            dtPrdbas.Columns.Add("id_prdsp")
            dtPrdbas.Columns.Add("id_arred")
            dtPrdbas.Columns.Add("id_prop")
            dtPrdbas.Columns.Add("cd_unva")
            dtPrdbas.Columns.Add("ds_prd")
            dtPrdbas.Columns.Add("ds_tec")
            dtPrdbas.Columns.Add("pc_cnvcp")
            dtPrdbas.Columns.Add("pc_cnprc")
            dtPrdbas.Columns.Add("pc_mark")
            dtPrdbas.Columns.Add("st_reg")
            dtPrdbas.Columns.Add("dt_prcan")
            dtPrdbas.Columns.Add("dt_prcat")
            dtPrdbas.Columns.Add("dt_valdsc")
            dtPrdbas.Columns.Add("id_kit")
            dtPrdbas.Columns.Add("id_prctl")
            dtPrdbas.Columns.Add("id_dscmax")
            dtPrdbas.Columns.Add("pc_prdsc1")
            dtPrdbas.Columns.Add("pc_dscmax")
            dtPrdbas.Columns.Add("vl_prcan")
            dtPrdbas.Columns.Add("vl_prcat")
            dtPrdbas.Columns.Add("vl_prdsc1")
            dtPrdbas.Columns.Add("vl_cpa")
            dtPrdbas.Columns.Add("cd_endpr")
            dtPrdbas.Columns.Add("cd_sittrib")
            dtPrdbas.Columns.Add("cd_clasfis")
            dtPrdbas.Columns.Add("cd_secao")
            dtPrdbas.Columns.Add("cd_mva")
            dtPrdbas.Columns.Add("cl_abcq")
            dtPrdbas.Columns.Add("cl_abcv")
            dtPrdbas.Columns.Add("cl_rankq")
            dtPrdbas.Columns.Add("cl_rankv")
            dtPrdbas.Columns.Add("dt_estzr")
            dtPrdbas.Columns.Add("dt_ultcp")
            dtPrdbas.Columns.Add("dt_ultin")
            dtPrdbas.Columns.Add("dt_ultvd")
            dtPrdbas.Columns.Add("gr_fis")
            dtPrdbas.Columns.Add("id_apres")
            dtPrdbas.Columns.Add("qt_demc")
            dtPrdbas.Columns.Add("qt_demf")
            dtPrdbas.Columns.Add("qt_empe")
            dtPrdbas.Columns.Add("qt_falta")
            dtPrdbas.Columns.Add("qt_est")
            dtPrdbas.Columns.Add("qt_estmi")
            dtPrdbas.Columns.Add("qt_pend")
            dtPrdbas.Columns.Add("vl_pmu")
            dtPrdbas.Columns.Add("vl_ipi")
            dtPrdbas.Columns.Add("cd_cest")
        Catch ex As Exception
            dtPrdbas = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates five columns, from cd_prd to st_reg. If it fails, the table is reset to empty.
    ''' </summary>
    Private Shared Sub ConstrucaoCodAlt(ByRef dtCodAlt As DataTable)

        dtCodAlt = New DataTable
        Try

            dtCodAlt.Columns.Add("cd_prd")
            dtCodAlt.Columns.Add("cd_cod")
            dtCodAlt.Columns.Add("ds_cod")
            dtCodAlt.Columns.Add("cd_for")
            dtCodAlt.Columns.Add("st_reg")

        Catch ex As Exception
            dtCodAlt = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates the three columns cd_prd, cd_kit and qt_ped. If it fails, the table is reset to
    ''' empty.
    ''' </summary>
    Private Shared Sub ConstrucaoKit(ByRef dtKit As DataTable)

        dtKit = New DataTable
        Try

            dtKit.Columns.Add("cd_prd")
            dtKit.Columns.Add("cd_kit")
            dtKit.Columns.Add("qt_ped")
            dtKit.Columns("qt_ped").DefaultValue = "Decimal"

        Catch ex As Exception
            dtKit = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates 39 columns, from cd_for to nr_bco. If it fails, the caller gets an empty table with
    ''' no columns.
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

        Catch ex As Exception
            dtForbas = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates three columns: cd_for, cd_prd and st_reg. If it fails, the table is reset to empty.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdFor(ByRef dtPrdFor As DataTable)

        dtPrdFor = New DataTable
        Try
            dtPrdFor.Columns.Add("cd_for")
            dtPrdFor.Columns.Add("cd_prd")
            dtPrdFor.Columns.Add("st_reg")
        Catch ex As Exception
            dtPrdFor = New DataTable
        End Try

    End Sub
    ''' <summary>
    ''' Creates six columns, from cd_det to st_reg. If it fails, the table is reset to empty.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdDet(ByRef dtPrdDet As DataTable)

        dtPrdDet = New DataTable
        Try
            dtPrdDet.Columns.Add("cd_det")
            dtPrdDet.Columns.Add("ds_det")
            dtPrdDet.Columns.Add("ds_obs1")
            dtPrdDet.Columns.Add("ds_obs2")
            dtPrdDet.Columns.Add("ds_obs3")
            dtPrdDet.Columns.Add("st_reg")
        Catch ex As Exception
            dtPrdDet = New DataTable
        End Try

    End Sub

    ''' <summary>
    ''' Creates the four columns cd_prd, cd_det, tp_prd and qt_prd. If it fails, the table is reset
    ''' to empty.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdRel(ByRef dtPrdRel As DataTable)

        dtPrdRel = New DataTable
        Try
            dtPrdRel.Columns.Add("cd_prd")
            dtPrdRel.Columns.Add("cd_det")
            dtPrdRel.Columns.Add("tp_prd")
            dtPrdRel.Columns.Add("qt_prd")
            dtPrdRel.Columns("qt_prd").DefaultValue = "Decimal"
        Catch ex As Exception
            dtPrdRel = New DataTable
        End Try

    End Sub

    ''' <summary>
    ''' Reads TABBRIND.dbf into a table with one string row per record, in bri1 index order. There
    ''' are three possible results. Nothing means an exception happened. A table with no columns
    ''' means the file did not open. Otherwise the table has ten columns and one row for each
    ''' record.
    ''' </summary>
    Public Shared Function BuscaBrinde() As DataTable

        Dim iArq As Integer
        Try

            ' -1 marks that no handle is open. Finally closes the handle only when iArq is 0 or
            ' higher.
            iArq = -1
            DBF.Iniciar(_sPath)
            ' The function-name variable holds the table that is built here and is returned at End
            ' Function. Because it already exists, ConstrucaoTabbrind can add columns to it.
            BuscaBrinde = New DataTable
            ' If the bri alias is already in use, the handle kept in iArq is closed first, so the
            ' open below starts from a fresh state.
            If DBF.Used("bri", iArq) Then
                DBF.CloseDBF(iArq)
            End If
            ' If this open fails, the loop is skipped and ConstrucaoTabbrind is never called, so
            ' the caller gets an empty table with no columns.
            If DBF.SvAbreArq(iArq, "bri", _sPath & "TABBRIND.dbf", _sPath, False, False, False) Then
                DBF.Index(iArq, "bri1")
                ' Moves to the first record in bri1 order before the columns are built and the
                ' rows are read.
                DBF.RFirst(iArq)
                ConstrucaoTabbrind(BuscaBrinde)
                Do While Not DBF.EOF(iArq)
                    ' The values are passed in the same order as ConstrucaoTabbrind's columns,
                    ' because Rows.Add fills columns by position. Each field is read with
                    ' FieldAsString to match the String columns.
                    BuscaBrinde.Rows.Add(DBF.FieldAsString(iArq, "cd_cli"), DBF.FieldAsString(iArq, "cd_depn"), DBF.FieldAsString(iArq, "qt_pont"), DBF.FieldAsString(iArq, "id_pre1"), DBF.FieldAsString(iArq, "dt_pre1"), DBF.FieldAsString(iArq, "id_pre2"), DBF.FieldAsString(iArq, "dt_pre2"), DBF.FieldAsString(iArq, "id_pre3"), DBF.FieldAsString(iArq, "dt_pre3"), DBF.FieldAsString(iArq, "hr_stamp"))
                    DBF.RNext(iArq)
                Loop
            End If

        Catch ex As Exception
            ' Any exception during reading changes the result to Nothing, even if some rows were
            ' already added.
            BuscaBrinde = Nothing
        Finally
            ' This runs on every exit, including the exception path. Each successful open is
            ' therefore closed once the reading is done.
            If iArq >= 0 Then
                DBF.CloseDBF(iArq)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Reads TABADM.dbf into a table built by ConstrucaoTabAdm, with one string row per record in
    ''' adm1 index order. It returns Nothing on any exception, and a table with no columns if the
    ''' file does not open.
    ''' </summary>
    Public Shared Function BuscaBancos() As DataTable

        Dim iArq As Integer
        Try

            iArq = -1
            ' VerificaPath runs before the DBF helper is started with _sPath.
            VerificaPath()
            DBF.Iniciar(_sPath)
            BuscaBancos = New DataTable
            ' Any existing TABADM.cdx is deleted before opening. If the delete throws, for example
            ' because the file is locked, the function returns Nothing.
            If File.Exists(_sPath & "TABADM.cdx") Then
                File.Delete(_sPath & "TABADM.cdx")
            End If
            ' The alias used here is ADM1. There is no Used check before opening, unlike in
            ' BuscaBrinde.
            If DBF.SvAbreArq(iArq, "ADM1", _sPath & "TABADM.dbf", _sPath, False, False, False) Then
                DBF.Index(iArq, "adm1")
                DBF.RFirst(iArq)
                ' Rows.Add below fills the columns that ConstrucaoTabAdm defines, by position. The
                ' ten field values must stay in that method's column order.
                ConstrucaoTabAdm(BuscaBancos)
                Do While Not DBF.EOF(iArq)
                    ' The values from cd_bco to id_trans are copied as strings, one row per
                    ' record, until EOF.
                    BuscaBancos.Rows.Add(DBF.FieldAsString(iArq, "cd_bco"), DBF.FieldAsString(iArq, "ds_adm"), DBF.FieldAsString(iArq, "nr_cgcpf"), DBF.FieldAsString(iArq, "nr_dias"), DBF.FieldAsString(iArq, "nr_diaprc"),
                                       DBF.FieldAsString(iArq, "nr_maq"), DBF.FieldAsString(iArq, "pc_txfin"), DBF.FieldAsString(iArq, "vl_lim"), DBF.FieldAsString(iArq, "st_reg"), DBF.FieldAsString(iArq, "id_trans"))
                    DBF.RNext(iArq)
                Loop
            Else
                ' If the open fails, the method still returns a table, but with no columns and no
                ' rows.
                Return BuscaBancos
            End If

            ' Return inside Try still runs Finally, so the handle is closed before the table
            ' reaches the caller.
            Return BuscaBancos

        Catch ex As Exception
            ' If any step throws, from the delete to the last row, the caller gets Nothing instead
            ' of a partly filled table.
            BuscaBancos = Nothing
        Finally
            ' The handle is closed only when iArq is not -1, which happens once SvAbreArq has
            ' given it a value.
            If iArq >= 0 Then
                DBF.CloseDBF(iArq)
            End If
        End Try

    End Function


End Class
