' Defines the empty DataTable layouts that ClassDbf fills, with one shared builder per record
' kind. Each builder takes a DataTable ByRef and adds named columns to it. Every builder except
' ConstrucaoDbNota first assigns a new table to that argument, so the caller's variable ends up
' holding a fresh table with columns and no rows. Columns are added by name only, which makes them
' String columns; the one exception is dt_emis in ConstrucaoC, which is switched to DateTime. The
' builders handle a failing Add in three different ways: some swallow it, some reset to a
' column-less table, and three rethrow it with a tagged message.
Partial Public Class ClassDbf

    ''' <summary>
    ''' Public and shared, so one path value is seen by every caller. It starts as String.Empty
    ''' rather than Nothing, so string operations on it work before anything assigns it.
    ''' </summary>
    Public Shared _sPath As String = String.Empty
    ''' <summary>
    ''' Shared, so a single row reference serves the whole class rather than one per call; it is
    ''' Nothing until something in the class assigns it.
    ''' </summary>
    Private Shared drEmpbas As DataRow

#Region "Construcao Tabelas"

    ''' <summary>
    ''' The table is created before the Try, so the caller always gets a DataTable back. Because the
    ''' Catch is empty, a failure in Add is swallowed and the columns added before it stay in the
    ''' table. The only Add failure these literal names could cause is a DuplicateNameException,
    ''' which would happen if a name were listed twice after an edit.
    ''' </summary>
    Private Shared Sub ConstrucaoTabAdm(ByRef dtPesquisa As DataTable)
        dtPesquisa = New DataTable()
        Try

            dtPesquisa.Columns.Add("cd_bco")
            dtPesquisa.Columns.Add("ds_adm")
            dtPesquisa.Columns.Add("nr_cgcpf")
            dtPesquisa.Columns.Add("nr_dias")
            dtPesquisa.Columns.Add("nr_diaprc")
            dtPesquisa.Columns.Add("nr_maq")
            dtPesquisa.Columns.Add("pc_txfin")
            dtPesquisa.Columns.Add("vl_lim")
            dtPesquisa.Columns.Add("st_reg")
            dtPesquisa.Columns.Add("id_trans")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a movement layout keyed by client and dependent, with dt_emis at zero-based ordinal 5
    ''' because cd_cli, cd_depn, cd_user, cd_emp and ds_obs come before it. On any failure the Catch
    ''' replaces the partial table with a column-less one instead of raising, so lookups by column
    ''' name fail later rather than here.
    ''' </summary>
    Private Shared Sub ConstrucaoC(ByRef dtc As DataTable)
        dtc = New DataTable()
        Try
            dtc.Columns.Add("cd_cli")
            dtc.Columns.Add("cd_depn")
            dtc.Columns.Add("cd_user")
            dtc.Columns.Add("cd_emp")
            dtc.Columns.Add("ds_obs")
            dtc.Columns.Add("dt_emis")
            ' Changing DataType is allowed here only because the column holds no data yet; once
            ' rows exist, the change would throw. From this point, values assigned to dt_emis must
            ' convert to DateTime, or the assignment raises an exception.
            dtc.Columns("dt_emis").DataType = GetType(DateTime)
            dtc.Columns.Add("hr_stamp")
            dtc.Columns.Add("id_acucli")
            dtc.Columns.Add("id_mark")
            dtc.Columns.Add("nr_aut")
            dtc.Columns.Add("nr_tit")
            dtc.Columns.Add("nr_vda")
            dtc.Columns.Add("pc_dsc")
            dtc.Columns.Add("pc_dscx")
            dtc.Columns.Add("pc_pgtdp")
            dtc.Columns.Add("st_reg")
            dtc.Columns.Add("tp_opcx")
            dtc.Columns.Add("vl_doc")
            dtc.Columns.Add("cd_depn1")
            dtc.Columns.Add("dt_venc")
            dtc.Columns.Add("nr_titq")
        Catch ex As Exception
            ' The column-less replacement keeps the caller's reference non-Nothing, but every
            ' column added before the failure is discarded.
            dtc = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Here the new table is created inside the Try, so the reset in the Catch is what guarantees a
    ''' non-Nothing result if a failure happens. The With block adds seven fiscal-classification
    ''' columns, all of which also appear in ConstrucaoPrdestd.
    ''' </summary>
    Private Shared Sub ConstrucaoClasProd(ByRef dtClasProd As DataTable)
        Try
            dtClasProd = New DataTable()
            With dtClasProd.Columns
                .Add("cd_clasfis")
                .Add("cd_secao")
                .Add("gr_fis")
                .Add("cd_sitrib")
                .Add("cd_mva")
                .Add("vl_ipi")
                .Add("cd_orig")
            End With
        Catch ex As Exception
            dtClasProd = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try, so an exception propagates to the caller. The caller's variable has already been
    ''' assigned the new table by then, so it is left holding whatever columns were added before the
    ''' failure.
    ''' </summary>
    Private Shared Sub ConstrucaoClibas(ByRef clibas As DataTable)
        clibas = New DataTable()
        clibas.Columns.Add("cd_bco")
        clibas.Columns.Add("cd_cart")
        clibas.Columns.Add("cd_cli")
        clibas.Columns.Add("cd_sqent")
        clibas.Columns.Add("cd_tprc")
        clibas.Columns.Add("cd_trans")
        clibas.Columns.Add("cd_uf")
        clibas.Columns.Add("ds_bair")
        clibas.Columns.Add("ds_compl")
        clibas.Columns.Add("ds_end")
        clibas.Columns.Add("ds_munic")
        clibas.Columns.Add("ds_pais")
        clibas.Columns.Add("ds_razsc")
        clibas.Columns.Add("dt_exc")
        clibas.Columns.Add("gr_blq")
        clibas.Columns.Add("id_hist")
        clibas.Columns.Add("nr_cep")
        clibas.Columns.Add("nr_cgcpf")
        clibas.Columns.Add("nr_doc")
        clibas.Columns.Add("nr_doc2")
        clibas.Columns.Add("nr_fax")
        clibas.Columns.Add("tp_doc")
        clibas.Columns.Add("tp_doc2")
        clibas.Columns.Add("hr_stamp")
        clibas.Columns.Add("st_reg")
    End Sub

    ''' <summary>
    ''' Has no Try either, so errors reach the caller. Its cd_cli, cd_uf, hr_stamp, nr_cgcpf and
    ''' st_reg columns also exist in ConstrucaoClibas, and ContrucaoCliente includes each of them
    ''' only once.
    ''' </summary>
    Private Shared Sub ConstrucaoClidet(ByRef clidet As DataTable)
        clidet = New DataTable()
        clidet.Columns.Add("cd_cli")
        clidet.Columns.Add("cd_clirel")
        clidet.Columns.Add("cd_uf")
        clidet.Columns.Add("cd_setor")
        clidet.Columns.Add("cd_vend")
        clidet.Columns.Add("ds_contt")
        clidet.Columns.Add("ds_fanta")
        clidet.Columns.Add("dt_nasc")
        clidet.Columns.Add("dt_venc")
        clidet.Columns.Add("gr_cli")
        clidet.Columns.Add("hr_stamp")
        clidet.Columns.Add("id_dsc")
        clidet.Columns.Add("id_blqm")
        clidet.Columns.Add("id_clipr")
        clidet.Columns.Add("id_corr")
        clidet.Columns.Add("id_limcr")
        clidet.Columns.Add("id_arqsai")
        clidet.Columns.Add("id_arqent")
        clidet.Columns.Add("id_acucli")
        clidet.Columns.Add("id_forca")
        clidet.Columns.Add("id_tkdep")
        clidet.Columns.Add("id_tksim")
        clidet.Columns.Add("id_entr")
        clidet.Columns.Add("nr_cel")
        clidet.Columns.Add("nr_fone")
        clidet.Columns.Add("nr_bkpinf")
        clidet.Columns.Add("nr_carenc")
        clidet.Columns.Add("nr_cgcpf")
        clidet.Columns.Add("pc_dsc")
        clidet.Columns.Add("pc_cms")
        clidet.Columns.Add("pc_acresc")
        clidet.Columns.Add("pc_pgtdp")
        clidet.Columns.Add("pc_encg")
        clidet.Columns.Add("st_reg")
        clidet.Columns.Add("tab_pad")
        clidet.Columns.Add("tp_cli")
        clidet.Columns.Add("tp_pgt")
        clidet.Columns.Add("vl_penpg")
        clidet.Columns.Add("vl_limcr")
        clidet.Columns.Add("vl_entr")
    End Sub

    ''' <summary>
    ''' Lays out one combined client row. It starts with the ConstrucaoClibas columns in the same
    ''' order, then adds most of the ConstrucaoClidet columns. Because DataTable column names must
    ''' be unique, the clidet fields that the first block already holds are left out. Errors are
    ''' swallowed, leaving a partial table.
    ''' </summary>
    Private Shared Sub ContrucaoCliente(ByRef dtCliente As DataTable)
        Try
            dtCliente = New DataTable()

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
            ' The second block starts here at zero-based ordinal 25, since the 25 columns from
            ' cd_bco to st_reg come before it. Positional code that reads cd_clirel must therefore
            ' use index 25.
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
    ''' A purchase-order header layout that pairs with the item layout from ConstrucaoCpapedd
    ''' through nr_ped.
    ''' </summary>
    Private Shared Sub ConstrucaoCpapedc(ByRef dtCpapedc As DataTable)
        Try


            dtCpapedc = New DataTable()
            With dtCpapedc
                .Columns.Add("nr_ped")
                .Columns.Add("cd_for")
                .Columns.Add("cd_user")
                .Columns.Add("dt_emis")
                .Columns.Add("ds_cab")
                .Columns.Add("dt_entpr")
                .Columns.Add("id_tab")
                .Columns.Add("st_reg")
                .Columns.Add("hr_stamp")
                .Columns.Add("pc_desf")
                .Columns.Add("pc_dsc1")
                .Columns.Add("pc_dsc2")
                .Columns.Add("pc_dsc3")
                .Columns.Add("vl_fre")
                .Columns.Add("vl_seg")
                .Columns.Add("vl_out")
                .Columns.Add("vl_imp")
                .Columns.Add("vl_tot")
                .Columns.Add("vl_totprd")
                .Columns.Add("vl_impr")
                .Columns.Add("vl_repa")
                .Columns.Add("vl_desf")
                .Columns.Add("vl_dsc1")
                .Columns.Add("vl_dsc2")
                .Columns.Add("vl_dsc3")
                .Columns.Add("id_ped")
                .Columns.Add("nr_nota")
                .Columns.Add("dt_venc")
            End With
        Catch ex As Exception
            ' Instead of swallowing the error, the Catch rethrows it as a plain Exception. Its
            ' Message is "Erro contrucaoCpapedc", a CR/LF line break, and then the original
            ' message, so the caller can see which builder failed.
            Throw New Exception("Erro contrucaoCpapedc" & vbCrLf & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' The purchase-order item layout; each row carries nr_ped to tie it to its header, plus
    ''' product, quantities and discounts.
    ''' </summary>
    Private Shared Sub ConstrucaoCpapedd(ByRef dtCpapedd As DataTable)
        Try


            dtCpapedd = New DataTable()
            With dtCpapedd
                .Columns.Add("nr_ped")
                .Columns.Add("cd_prd")
                .Columns.Add("ds_prd")
                .Columns.Add("nr_lindt")
                .Columns.Add("qt_aten")
                .Columns.Add("qt_embc")
                .Columns.Add("qt_ped")
                .Columns.Add("st_reg")
                .Columns.Add("qt_pend")
                .Columns.Add("vl_dsc1")
                .Columns.Add("vl_dsc2")
                .Columns.Add("vl_dsc3")
                .Columns.Add("vl_vda")
            End With
        Catch ex As Exception
            ' Rethrows in the same way as ConstrucaoCpapedc, using its own tag so that the two
            ' builders' failures can be told apart from the message.
            Throw New Exception("Erro contrucaoCpapedd" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a three-column table, so every row built from it has exactly the three String fields
    ''' pc_abc, tp_abc and id_abc. Failures are swallowed, and if the failure happens before the
    ''' assignment, the argument keeps whatever it held before.
    ''' </summary>
    Private Shared Sub ConstrucaoCurva(ByRef dtCurva As DataTable)
        Try


            dtCurva = New DataTable()
            dtCurva.Columns.Add("pc_abc")
            dtCurva.Columns.Add("tp_abc")
            dtCurva.Columns.Add("id_abc")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Has the same shape and error handling as ConstrucaoCurva, with five columns. Because the new
    ''' table is assigned inside the Try, a failure of the constructor itself would leave the
    ''' caller's previous value in place.
    ''' </summary>
    Private Shared Sub ConstrucaoCrediario(ByRef dtCrediario As DataTable)
        Try


            dtCrediario = New DataTable()
            dtCrediario.Columns.Add("qt_tparc")
            dtCrediario.Columns.Add("qt_perio")
            dtCrediario.Columns.Add("qt_iparc")
            dtCrediario.Columns.Add("pc_juros")
            dtCrediario.Columns.Add("vl_minim")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Holds a subset of the client address and contact fields under the same column names used in
    ''' ContrucaoCliente, so values can be copied across by name. Errors are swallowed after the
    ''' table exists.
    ''' </summary>
    Private Shared Sub ConstrucaoDadosBco(ByRef dtDadosBanco As DataTable)
        dtDadosBanco = New DataTable()
        Try
            dtDadosBanco.Columns.Add("cd_cli")
            dtDadosBanco.Columns.Add("cd_uf")
            dtDadosBanco.Columns.Add("ds_bair")
            dtDadosBanco.Columns.Add("ds_compl")
            dtDadosBanco.Columns.Add("ds_end")
            dtDadosBanco.Columns.Add("ds_munic")
            dtDadosBanco.Columns.Add("nr_cep")
            dtDadosBanco.Columns.Add("nr_doc2")
            dtDadosBanco.Columns.Add("ds_contt")
            dtDadosBanco.Columns.Add("nr_fone")
            dtDadosBanco.Columns.Add("tp_cli")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Has the same columns as ConstrucaoDependente, except that the first key is cd_depn1 instead
    ''' of cd_cli. On failure, it discards the partial table and returns a column-less one.
    ''' </summary>
    Private Shared Sub ConstrucaoDepDep(ByRef dtDependente As DataTable)
        dtDependente = New DataTable()
        Try
            dtDependente.Columns.Add("cd_depn1")
            dtDependente.Columns.Add("cd_depn")
            dtDependente.Columns.Add("ds_depn")
            dtDependente.Columns.Add("st_reg")
            dtDependente.Columns.Add("tp_depn")
            dtDependente.Columns.Add("vl_limcr")
            dtDependente.Columns.Add("vl_penpg")
            dtDependente.Columns.Add("hr_stamp")

        Catch ex As Exception
            dtDependente = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Keyed by cd_cli, and unlike ConstrucaoDepDep its empty Catch keeps any partial table. A
    ''' caller therefore cannot rely on every column being present after an error.
    ''' </summary>
    Private Shared Sub ConstrucaoDependente(ByRef dtDependente As DataTable)
        dtDependente = New DataTable()
        Try
            dtDependente.Columns.Add("cd_cli")
            dtDependente.Columns.Add("cd_depn")
            dtDependente.Columns.Add("ds_depn")
            dtDependente.Columns.Add("st_reg")
            dtDependente.Columns.Add("tp_depn")
            dtDependente.Columns.Add("vl_limcr")
            dtDependente.Columns.Add("vl_penpg")
            dtDependente.Columns.Add("hr_stamp")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A bank-account layout combining agency, account, address and balance fields. It is created
    ''' before the Try, and Add errors are swallowed.
    ''' </summary>
    Private Shared Sub ContrucaoContasBco(ByRef dtContas As DataTable)
        dtContas = New DataTable()
        Try
            dtContas.Columns.Add("cd_bco")
            dtContas.Columns.Add("nr_agen")
            dtContas.Columns.Add("dg_agen")
            dtContas.Columns.Add("nr_moda")
            dtContas.Columns.Add("nr_cta")
            dtContas.Columns.Add("dg_conta")
            dtContas.Columns.Add("nr_cart")
            dtContas.Columns.Add("cd_uf")
            dtContas.Columns.Add("cd_bair")
            dtContas.Columns.Add("ds_compl")
            dtContas.Columns.Add("ds_end")
            dtContas.Columns.Add("ds_munic")
            dtContas.Columns.Add("nr_cep")
            dtContas.Columns.Add("nr_fone")
            dtContas.Columns.Add("nr_fax")
            dtContas.Columns.Add("st_reg")
            dtContas.Columns.Add("ds_email")
            dtContas.Columns.Add("ds_contt")
            dtContas.Columns.Add("vl_sld")
            dtContas.Columns.Add("cd_sld")
            dtContas.Columns.Add("nr_dias")
            dtContas.Columns.Add("vl_ini")
            dtContas.Columns.Add("dt_ini")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Has no Try, so any Add failure reaches the caller. The resulting table has exactly the three
    ''' columns cd_modul, cd_aplic and cd_user.
    ''' </summary>
    Private Shared Sub ConstrucaoDbAccess(ByRef table As DataTable)
        table = New DataTable()
        table.Columns.Add("cd_modul")
        table.Columns.Add("cd_aplic")
        table.Columns.Add("cd_user")
    End Sub

    ''' <summary>
    ''' Unlike every other builder, this one never creates a table; it adds columns to the one it is
    ''' given. The caller must pass a non-Nothing table, or the first Add raises
    ''' NullReferenceException. The table also must not already hold any of these names, so calling
    ''' this twice on the same table raises DuplicateNameException at nr_vda.
    ''' </summary>
    Private Shared Sub ConstrucaoDbNota(ByRef table As DataTable)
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
        table.Columns.Add("vl_seg")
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
        table.Columns.Add("tr_cgcf")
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
    ''' Builds a user layout with no Try, so any failure propagates to the caller. Every column,
    ''' including cd_senha, is a plain String.
    ''' </summary>
    Private Shared Sub ConstrucaoDbUser(ByRef table As DataTable)
        table = New DataTable()
        table.Columns.Add("cd_senha")
        table.Columns.Add("cd_user")
        table.Columns.Add("cd_autori")
        table.Columns.Add("cd_autori2")
        table.Columns.Add("ds_fanta")
        table.Columns.Add("hr_stamp")
        table.Columns.Add("id_logon")
        table.Columns.Add("id_termcx")
        table.Columns.Add("dt_termcx")
        table.Columns.Add("pc_cms")
        table.Columns.Add("st_reg")
        table.Columns.Add("tp_fun")
        table.Columns.Add("cd_mat")
    End Sub

    ''' <summary>
    ''' Creates the table inside the Try, so if creation itself fails, the caller's previous value
    ''' stays in place before the rethrow. The column list is fixed and does not vary from call to
    ''' call.
    ''' </summary>
    Private Shared Sub ConstrucaoEmpbas(ByRef table As DataTable, sTipo As String)
        Try


            table = New DataTable()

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
            ' Rethrows with the tag "Erro Construcaoempbas" and a line break before the original
            ' message. Only that message is carried into the new exception.
            Throw New Exception("Erro Construcaoempbas" & vbCrLf & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Puts the five ConstrucaoPrdbas columns first and all nine ConstrucaoPrdest columns among the
    ''' rest, so a single row can carry both basic and stock data. It also adds price, unit, kit and
    ''' cd_mva columns. Errors are swallowed.
    ''' </summary>
    Private Shared Sub Construcaofuncao(ByRef dtPesquisa As DataTable)
        dtPesquisa = New DataTable()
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
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A sale-item layout joined to its sale through nr_vda, with three discount percentages plus
    ''' pc_dscx. On failure it resets to a column-less table, like ConstrucaoC.
    ''' </summary>
    Private Shared Sub ConstrucaoI(ByRef dtI As DataTable)
        dtI = New DataTable()
        Try

            dtI.Columns.Add("cd_prd")
            dtI.Columns.Add("cd_user")

            dtI.Columns.Add("dt_emis")
            dtI.Columns.Add("hr_stamp")
            dtI.Columns.Add("id_mark")
            dtI.Columns.Add("id_seqfis")
            dtI.Columns.Add("id_crm")
            dtI.Columns.Add("nr_vda")
            dtI.Columns.Add("nr_dur")
            dtI.Columns.Add("pc_dscx")
            dtI.Columns.Add("pc_dsc1")
            dtI.Columns.Add("pc_dsc2")
            dtI.Columns.Add("pc_dsc3")
            dtI.Columns.Add("qt_ped")
            dtI.Columns.Add("st_reg")
            dtI.Columns.Add("vl_vda")
            dtI.Columns.Add("ds_prd")

        Catch ex As Exception
            dtI = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Cash-movement layout. Creation happens inside the Try, and the Catch guarantees a
    ''' non-Nothing, column-less table if anything fails.
    ''' </summary>
    Private Shared Sub ConstrucaoPgt(ByRef dtPgt As DataTable)
        Try


            dtPgt = New DataTable()
            With dtPgt.Columns
                .Add("cd_user")

                .Add("ds_hist")
                .Add("nr_doc")
                .Add("st_reg")
                .Add("tp_mvcx")
                .Add("tp_opcx")
                .Add("vl_mvcx")
                .Add("dt_mvcx")
                .Add("hr_mvcx")
                .Add("cd_cli")

                .Add("hr_stamp")

            End With
        Catch ex As Exception
            ' Replacing the table here drops any columns already added, so a caller that needs
            ' hr_stamp must not assume it exists after a failure.
            dtPgt = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' The narrowest product layout, with only code, EAN and status. Its three columns are the
    ''' first, second and fourth columns of ConstrucaoPrdbas, under the same names.
    ''' </summary>
    Private Shared Sub ConstrucaoPrd(ByRef dtPrd As DataTable)
        Try
            dtPrd = New DataTable()
            dtPrd.Columns.Add("cd_prd")
            dtPrd.Columns.Add("cd_eanpr")
            dtPrd.Columns.Add("st_reg")
        Catch ex As Exception
            dtPrd = New DataTable()
        End Try
    End Sub

    ''' <summary>
    ''' Adds ds_prd and vl_cpa to the ConstrucaoPrd fields. The table exists before the Try, so a
    ''' swallowed error still leaves a usable object.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdbas(ByRef dtPrdbas As DataTable)
        dtPrdbas = New DataTable()
        Try


            dtPrdbas.Columns.Add("cd_prd")
            dtPrdbas.Columns.Add("cd_eanpr")
            dtPrdbas.Columns.Add("ds_prd")
            dtPrdbas.Columns.Add("st_reg")
            dtPrdbas.Columns.Add("vl_cpa")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The only Public builder in this class, so code outside ClassDbf can call it directly to get
    ''' an order-reservation layout. Failures are swallowed, and if a failure happens after the
    ''' assignment, the table is left partial.
    ''' </summary>
    Public Shared Sub ConstrucaoPrdEnc(ByRef table As DataTable)
        Try


            table = New DataTable()
            table.Columns.Add("cd_prd")
            table.Columns.Add("cd_cli")
            table.Columns.Add("qt_enc")
            table.Columns.Add("dt_enc")
            table.Columns.Add("st_reg")
            table.Columns.Add("nr_ped")
            table.Columns.Add("qt_aten")
            table.Columns.Add("ds_obs")
            table.Columns.Add("qt_entr")
            table.Columns.Add("cd_user")
            table.Columns.Add("nr_vda")
            table.Columns.Add("vl_vda")
            table.Columns.Add("dt_prev")
            table.Columns.Add("dt_emis")
            table.Columns.Add("dt_entr")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Has no cd_prd column, so rows built from it do not identify their product by themselves. The
    ''' caller has to keep track of the product code alongside each row.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdest(ByRef dtPrdest As DataTable)
        dtPrdest = New DataTable()
        Try


            dtPrdest.Columns.Add("cd_endpr")
            dtPrdest.Columns.Add("cd_sittrib")
            dtPrdest.Columns.Add("cd_clasfis")
            dtPrdest.Columns.Add("cd_secao")
            dtPrdest.Columns.Add("gr_fis")
            dtPrdest.Columns.Add("qt_est")
            dtPrdest.Columns.Add("qt_pend")
            dtPrdest.Columns.Add("vl_ipi")
            dtPrdest.Columns.Add("cd_orig")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A detailed stock layout that is keyed by cd_prd, unlike ConstrucaoPrdest, and holds ABC
    ''' class, ranking, last-movement dates and demand quantities. The table is created before the
    ''' Try, and Add errors are swallowed, leaving a partial table.
    ''' </summary>
    Private Shared Sub ConstrucaoPrdestd(ByRef dtPrdestd As DataTable)
        dtPrdestd = New DataTable()
        Try
            dtPrdestd.Columns.Add("cd_prd")
            dtPrdestd.Columns.Add("cd_endpr")
            dtPrdestd.Columns.Add("cd_secao")
            dtPrdestd.Columns.Add("cd_sittrib")
            dtPrdestd.Columns.Add("cd_clasfis")
            dtPrdestd.Columns.Add("cd_mva")
            dtPrdestd.Columns.Add("cl_abcq")
            dtPrdestd.Columns.Add("cl_abcv")
            dtPrdestd.Columns.Add("cl_rankq")
            dtPrdestd.Columns.Add("cl_rankv")
            dtPrdestd.Columns.Add("dt_estzr")
            dtPrdestd.Columns.Add("dt_ultcp")
            dtPrdestd.Columns.Add("dt_ultin")
            dtPrdestd.Columns.Add("dt_ultvd")
            dtPrdestd.Columns.Add("gt_fis")
            dtPrdestd.Columns.Add("hr_stamp")
            dtPrdestd.Columns.Add("id_apres")
            dtPrdestd.Columns.Add("qt_demc")
            dtPrdestd.Columns.Add("qt_demf")
            dtPrdestd.Columns.Add("qt_empe")
            dtPrdestd.Columns.Add("qt_falta")
            dtPrdestd.Columns.Add("qt_est")
            dtPrdestd.Columns.Add("qt_estmi")
            dtPrdestd.Columns.Add("qt_pend")
            dtPrdestd.Columns.Add("vl_pmu")
            dtPrdestd.Columns.Add("vl_ipi")
        Catch ex As Exception

        End Try
    End Sub

#End Region


End Class
