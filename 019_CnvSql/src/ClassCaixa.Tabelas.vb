' Defines three plain value-type records and a set of private shared builders, each of which
' creates an empty DataTable with a fixed list of column names. Venda holds a sale header, Produto
' holds a sale line, and strValores holds discount and amount figures together with a few codes.
' Every builder is a ByRef Sub: it replaces the caller's variable with a new table, so any table
' the caller held before is dropped rather than cleared. Each column is added by name only, so
' each one is String-typed and holds its values as text. Most builders hand back a column-less
' table if adding a column throws; Prdenc and BuildProductMovementTable instead leave the partly
' built table in place.
#Region "[ Imports ]"

Imports Auxiliares.Util
Imports Conexao.ClassConexao
Imports System.Data.SqlClient

#End Region

Partial Public Class ClassCaixa

#Region "[ Struct ] "

    ''' <summary>
    ''' Sale-header record whose 37 fields match the 37 columns Vdapedc builds, though not in the
    ''' same order. Being a Structure, it is copied whole on assignment or when passed ByVal, so
    ''' changes made to a copy never reach the original.
    ''' </summary>
    Structure Venda
        Dim ClientCode As String 
        Dim sCD_DEPN As String 
        Dim sCD_DEPN1 As String 
        Dim IrregularCode As String 
        Dim MachineCode As String 
        Dim sCD_NATF As String 
        Dim sCD_TRANS As String 
        Dim sCD_USER As String 
        Dim sCD_USER2 As String 
        Dim sCD_USER3 As String 
        Dim sDT_EMIS As String 
        Dim MovementTime As String 
        Dim sHR_STAMP As String 
        Dim SaleNumber As String 
        Dim TaxIdNumber As String 
        Dim sST_REG As String 
        Dim PaymentType As String 
        Dim ExtraOptionType As String 
        Dim EntryDate As String 
        Dim OrderNumber As String 
        Dim SeriesNumber As String 
        Dim SubSeriesNumber As String 
        Dim PreSaleNumber As String 
        Dim ProvisionalNumber As String 
        Dim CcfCode As String 
        Dim sDS_FANTA As String 
        ''' <summary>
        ''' These two Integer fields and the Decimal fields below start at zero, so an unassigned
        ''' value cannot be told apart from a real zero. The String fields start as Nothing, not as
        ''' an empty string.
        ''' </summary>
        Dim ID_ACUCLI As Integer 
        Dim ClientId As Integer 
        Dim FinalDiscountPercent As Decimal 
        Dim SaleDiscountPercent1 As Decimal 
        Dim SaleDiscountPercent2 As Decimal 
        Dim SaleDiscountPercent3 As Decimal 
        Dim dPC_SERV As Decimal 
        Dim CashDiscountValue As Decimal 
        Dim dVL_FRET As Decimal 
        Dim InsuranceValue As Decimal 
        Dim SaleNetValue As Decimal 
    End Structure

    ''' <summary>
    ''' Sale-line record: 22 String fields, one Integer and eight Decimals. Like Venda it is a value
    ''' type, so a copy taken from a list or array must be written back for any change to persist.
    ''' </summary>
    Structure Produto
    
        Dim AdmissionCode As String  
        Dim PaymentTermCode As String  
        Dim CrmCode As String  
        Dim ProductCode As String  
        Dim ProductParamCode As String  
        Dim scd_rcta As String  
        Dim sCd_user As String  
        Dim OperatorCode As String  
        Dim sDt_rcta As String  
        Dim sDs_end As String  
        Dim SaleNumber As String  
        Dim sNr_Doc As String  
        Dim DurationNumber As String  
        Dim sNr_Lote As String  
        Dim sDt_Venc As String  
        Dim ManufactureDate As String  
        Dim sSt_Reg As String  
        Dim AgeValue As String  
        Dim SexId As String  
        Dim PatientDescription As String  
        Dim CityId As String  
        Dim ServiceUnitId As String  
        Dim iId_Seqfis As Integer 
        Dim DiscountPercent1 As Decimal 
        Dim DiscountPercent2 As Decimal 
        Dim DiscountPercent3 As Decimal 
        Dim OrderQuantity As Decimal 
        Dim dQt_Aten As Decimal 
        Dim dQt_Can As Decimal 
        Dim SaleValue As Decimal 
        Dim dVl_Reemb As Decimal 
        Dim NetValue As Decimal 
    
    End Structure

    ''' <summary>
    ''' Groups intermediate money values (five rate-style fields, six amount fields and six per-unit
    ''' or total fields), two Integer ids and four String codes. All numeric fields default to zero,
    ''' so a calculation that skips a field silently contributes 0.
    ''' </summary>
    Structure strValores
        Dim vDescCx As Decimal
        Dim vDesc1 As Decimal
        Dim vDesc2 As Decimal
        Dim vDesc3 As Decimal
        Dim vDescTv As Decimal

        Dim CashDiscountAmount As Decimal
        Dim SaleAmount As Decimal
        Dim Discount1Amount As Decimal
        Dim Discount2Amount As Decimal
        Dim Discount3Amount As Decimal
        Dim TotalDiscountAmount As Decimal

        Dim desc_u As Decimal
        Dim valliqu As Decimal
        Dim valdesc As Decimal
        Dim desctot As Decimal
        Dim valo_u As Decimal
        Dim MovementQuantity As Decimal

        Dim idor As Integer
        Dim ReceiptId As Integer

        Dim sTipo As String
        Dim sCodNatf As String
        Dim sStsReg As String
        ''' <summary>
        ''' Declared as String here, whereas the field of the same name in Venda is an Integer, so
        ''' moving a value between the two needs a conversion.
        ''' </summary>
        Dim id_acucli As String
    End Structure

#End Region

    
#Region "[ Estruturadores ]"


    ''' <summary>
    ''' Builds the 26-column sale-line layout. The new table is assigned before the Try, so the
    ''' caller always gets a non-Nothing table even when a column add fails.
    ''' </summary>
    Private Shared Sub Vdre(ByRef dtVdre As DataTable)
        dtVdre = New DataTable

        Try
            dtVdre.Columns.Add("CD_ADM")
            dtVdre.Columns.Add("CD_CRM")
            dtVdre.Columns.Add("CD_PRD")
            dtVdre.Columns.Add("CD_PRM")
            dtVdre.Columns.Add("CD_RCTA")
            dtVdre.Columns.Add("CD_USER")
            dtVdre.Columns.Add("CD_USU")
            dtVdre.Columns.Add("DT_RCTA")
            dtVdre.Columns.Add("DS_END")
            dtVdre.Columns.Add("ID_SEQFIS")
            dtVdre.Columns.Add("NR_VDA")
            dtVdre.Columns.Add("NR_DOC")
            dtVdre.Columns.Add("NR_DUR")
            dtVdre.Columns.Add("NR_LOTE")
            dtVdre.Columns.Add("DT_VENC")
            dtVdre.Columns.Add("ST_REG")
            dtVdre.Columns.Add("VL_VDA")
            dtVdre.Columns.Add("VL_LIQ")
            dtVdre.Columns.Add("VLR_DESC1")
            dtVdre.Columns.Add("VLR_DESC2")
            dtVdre.Columns.Add("VLR_DESC3")
            dtVdre.Columns.Add("QTD_VEND")
            dtVdre.Columns.Add("VL_DSCF")
            dtVdre.Columns.Add("ID_ACUCLI")
            dtVdre.Columns.Add("VLR_DESCX")
            dtVdre.Columns.Add("VLR_FRETE")
        Catch ex As Exception
            ' Discards any columns added before the failure, so the caller sees either the full
            ' layout or an empty table, never a partial one. DataColumnCollection.Add throws on a
            ' name already in the table, compared without regard to case.
            dtVdre = New DataTable
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as Vdre plus nine more columns. CD_CPG is inserted as the second column, so
    ''' every column after CD_ADM sits one ordinal position later than in Vdre. For example, CD_CRM
    ''' is index 1 in Vdre but index 2 here, which matters to any code that reads columns by index.
    ''' </summary>
    Private Shared Sub Item(ByRef dtVdre As DataTable)
        dtVdre = New DataTable

        Try
            dtVdre.Columns.Add("CD_ADM")
            dtVdre.Columns.Add("CD_CPG")
            dtVdre.Columns.Add("CD_CRM")
            dtVdre.Columns.Add("CD_PRD")
            dtVdre.Columns.Add("CD_PRM")
            dtVdre.Columns.Add("CD_RCTA")
            dtVdre.Columns.Add("CD_USER")
            dtVdre.Columns.Add("CD_USU")
            dtVdre.Columns.Add("DT_RCTA")
            dtVdre.Columns.Add("DS_END")
            dtVdre.Columns.Add("ID_SEQFIS")
            dtVdre.Columns.Add("NR_VDA")
            dtVdre.Columns.Add("NR_DOC")
            dtVdre.Columns.Add("NR_DUR")
            dtVdre.Columns.Add("NR_LOTE")
            dtVdre.Columns.Add("DT_VENC")
            dtVdre.Columns.Add("ST_REG")
            dtVdre.Columns.Add("VL_VDA")
            dtVdre.Columns.Add("VL_LIQ")
            dtVdre.Columns.Add("VLR_DESC1")
            dtVdre.Columns.Add("VLR_DESC2")
            dtVdre.Columns.Add("VLR_DESC3")
            dtVdre.Columns.Add("QTD_VEND")
            dtVdre.Columns.Add("VL_DSCF")
            dtVdre.Columns.Add("ID_ACUCLI")
            dtVdre.Columns.Add("VLR_DESCX")
            dtVdre.Columns.Add("VLR_FRETE")
            ' From here to DT_FAB the columns exist only in this layout; everything above matches
            ' Vdre by name.
            dtVdre.Columns.Add("DS_PRD")
            dtVdre.Columns.Add("ID_CID")
            dtVdre.Columns.Add("DS_PAC")
            dtVdre.Columns.Add("ID_USP")
            dtVdre.Columns.Add("ID_SEX")
            dtVdre.Columns.Add("VL_REEMB")
            dtVdre.Columns.Add("QT_ATEN")
            dtVdre.Columns.Add("DT_FAB")
        Catch ex As Exception
            dtVdre = New DataTable
        End Try
    End Sub

    ''' <summary>
    ''' Builds the 37-column sale-header layout that pairs with the Venda record. The column names
    ''' run alphabetically only up to VL_LIQ; DT_ENT through DS_FANTA are appended after it.
    ''' </summary>
    Private Shared Sub Vdapedc(ByRef dtVdapedc As DataTable)
        dtVdapedc = New DataTable

        Try
            dtVdapedc.Columns.Add("CD_CLI")
            dtVdapedc.Columns.Add("CD_DEPN")
            dtVdapedc.Columns.Add("CD_DEPN1")
            dtVdapedc.Columns.Add("CD_IRR")
            dtVdapedc.Columns.Add("CD_MAQ")
            dtVdapedc.Columns.Add("CD_NATF")
            dtVdapedc.Columns.Add("CD_TRANS")
            dtVdapedc.Columns.Add("CD_USER")
            dtVdapedc.Columns.Add("CD_USER2")
            dtVdapedc.Columns.Add("CD_USER3")
            dtVdapedc.Columns.Add("DT_EMIS")
            dtVdapedc.Columns.Add("HR_MOV")
            dtVdapedc.Columns.Add("HR_STAMP")
            dtVdapedc.Columns.Add("ID_ACUCLI")
            dtVdapedc.Columns.Add("ID_CLI")
            dtVdapedc.Columns.Add("NR_VDA")
            dtVdapedc.Columns.Add("NR_CGCPF")
            dtVdapedc.Columns.Add("PC_DSCF")
            dtVdapedc.Columns.Add("PC_DSC1")
            dtVdapedc.Columns.Add("PC_DSC2")
            dtVdapedc.Columns.Add("PC_DSC3")
            dtVdapedc.Columns.Add("PC_SERV")
            dtVdapedc.Columns.Add("ST_REG")
            dtVdapedc.Columns.Add("TP_PGT")
            dtVdapedc.Columns.Add("TP_OPCX")
            dtVdapedc.Columns.Add("VL_DSCCX")
            dtVdapedc.Columns.Add("VL_FRET")
            dtVdapedc.Columns.Add("VL_SEG")
            dtVdapedc.Columns.Add("VL_LIQ")
            dtVdapedc.Columns.Add("DT_ENT")
            dtVdapedc.Columns.Add("NR_ORD")
            dtVdapedc.Columns.Add("NR_SER")
            dtVdapedc.Columns.Add("NR_SSE")
            dtVdapedc.Columns.Add("NR_DAV")
            dtVdapedc.Columns.Add("NR_PVD")
            dtVdapedc.Columns.Add("CD_CCF")
            dtVdapedc.Columns.Add("DS_FANTA")
        Catch ex As Exception
            ' As in the other builders, a failed add leaves the caller a table with no columns
            ' rather than a partial header layout.
            dtVdapedc = New DataTable
        End Try
    
    End Sub

    ''' <summary>
    ''' Unlike most builders, the table is created inside the Try and the catch is empty. If an add
    ''' fails, the caller keeps the table with the columns added so far. If the constructor itself
    ''' failed, the caller's original reference would be left unchanged.
    ''' </summary>
    Private Shared Sub Prdenc(ByRef dtPrdenc As DataTable)
        Try
            dtPrdenc = New DataTable

            ' Names are lower-case here. DataTable column lookups ignore case when no exact match
            ' exists, so "CD_PRD" would still find "cd_prd".
            With dtPrdenc.Columns
                .Add("cd_prd")
                .Add("cd_cli")
                .Add("qt_enc")
                .Add("dt_enc")
                .Add("st_reg")
                .Add("nr_ped")
                .Add("qt_aten")
                .Add("ds_obs")
                .Add("qt_entr")
                .Add("cd_user")
                .Add("nr_vda")
                .Add("vl_vda")
                .Add("dt_prev")
                .Add("dt_emis")
                .Add("dt_entr")
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Four-column layout that pairs a kit code with a product code and a quantity, plus a
    ''' timestamp column. It follows the create-before-Try, reset-on-failure pattern.
    ''' </summary>
    Private Shared Sub Prdkit(ByRef dtPrdKit As DataTable)
        dtPrdKit = New DataTable

        Try
            dtPrdKit.Columns.Add("CD_KIT")
            dtPrdKit.Columns.Add("CD_PRD")
            dtPrdKit.Columns.Add("QT_PED")
            dtPrdKit.Columns.Add("HR_STAMP")
        Catch ex As Exception
            dtPrdKit = New DataTable
        End Try
    End Sub

    ''' <summary>
    ''' Builds a 30-column account-entry layout. The With block adds to dtTabCta.Columns after the
    ''' new table has been assigned, so the block targets the table the caller will receive.
    ''' </summary>
    Private Shared Sub Tabcta(ByRef dtTabCta As DataTable)
        dtTabCta = New DataTable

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
            ' A failure leaves the caller a table with no columns, so code that fills rows must
            ' not assume the layout exists.
            dtTabCta = New DataTable
        End Try
    End Sub

    ''' <summary>
    ''' Builds a 21-column header layout whose names all start with "ecf_". The first three
    ''' (ecf_dat, ecf_trm, ecf_nro) are also the first three columns of BuildEcfDetailTable, so
    ''' header and detail rows share those names.
    ''' </summary>
    Private Shared Sub BuildEcfHeaderTable(ByRef Ecfc As DataTable)
        Ecfc = New DataTable

        Try
            Ecfc.Columns.Add("ecf_dat")
            Ecfc.Columns.Add("ecf_trm")
            Ecfc.Columns.Add("ecf_nro")
            Ecfc.Columns.Add("ecf_hrz")
            Ecfc.Columns.Add("ecf_dtz")
            Ecfc.Columns.Add("ecf_cro")
            Ecfc.Columns.Add("ecf_coi")
            Ecfc.Columns.Add("ecf_cof")
            Ecfc.Columns.Add("ecf_coz")
            Ecfc.Columns.Add("ecf_nvi")
            Ecfc.Columns.Add("ecf_nvf")
            Ecfc.Columns.Add("ecf_gti")
            Ecfc.Columns.Add("ecf_gtf")
            Ecfc.Columns.Add("ecf_vdb")
            Ecfc.Columns.Add("ecf_onf")
            Ecfc.Columns.Add("ecf_qtc")
            Ecfc.Columns.Add("ecf_acr")
            Ecfc.Columns.Add("ecf_vlc")
            Ecfc.Columns.Add("ecf_dsc")
            Ecfc.Columns.Add("ecf_cre")
            Ecfc.Columns.Add("ecf_crz")
        Catch ex As Exception
            Ecfc = New DataTable
        End Try
    End Sub

    ''' <summary>
    ''' Seven-column detail layout. Its first three columns repeat the header's ecf_dat, ecf_trm and
    ''' ecf_nro, which lets rows from the two tables be matched on those fields.
    ''' </summary>
    Private Shared Sub BuildEcfDetailTable(ByRef Ecfd As DataTable)

        Ecfd = New DataTable

        Try
            Ecfd.Columns.Add("ecf_dat")
            Ecfd.Columns.Add("ecf_trm")
            Ecfd.Columns.Add("ecf_nro")
            Ecfd.Columns.Add("ecf_cdt")
            Ecfd.Columns.Add("ecf_trb")
            Ecfd.Columns.Add("ecf_vlr")
            Ecfd.Columns.Add("ecf_icm")
        Catch ex As Exception
            Ecfd = New DataTable
        End Try
    End Sub

    ''' <summary>
    ''' Builds a 19-column header layout prefixed "Ntf_". Ntf_cgc, Ntf_mod, Ntf_ser, Ntf_sser,
    ''' Ntf_nro, Ntf_cfop and Ntf_cfop1 also appear in BuildInvoiceDetailTable, as do Ntf_bas,
    ''' Ntf_trb and Ntf_sub.
    ''' </summary>
    Private Shared Sub BuildInvoiceHeaderTable(ByRef dtNtfc As DataTable)

        dtNtfc = New DataTable

        Try
            dtNtfc.Columns.Add("Ntf_cgc")
            dtNtfc.Columns.Add("Ntf_ies")
            dtNtfc.Columns.Add("Ntf_dat")
            dtNtfc.Columns.Add("Ntf_uf")
            dtNtfc.Columns.Add("Ntf_mod")
            dtNtfc.Columns.Add("Ntf_ser")
            dtNtfc.Columns.Add("Ntf_sser")
            dtNtfc.Columns.Add("Ntf_nro")
            dtNtfc.Columns.Add("Ntf_cfop")
            dtNtfc.Columns.Add("Ntf_cfop1")
            dtNtfc.Columns.Add("Ntf_vlt")
            dtNtfc.Columns.Add("Ntf_bas")
            dtNtfc.Columns.Add("Ntf_icm")
            dtNtfc.Columns.Add("Ntf_ise")
            dtNtfc.Columns.Add("Ntf_out")
            dtNtfc.Columns.Add("Ntf_trb")
            dtNtfc.Columns.Add("Ntf_sit")
            dtNtfc.Columns.Add("Ntf_bsb")
            dtNtfc.Columns.Add("Ntf_sub")
        Catch ex As Exception
            dtNtfc = New DataTable
        End Try
    
    End Sub
    ''' <summary>
    ''' Builds a 32-column detail layout. Its first seven columns repeat header columns in the same
    ''' relative order, then product-level Ntf_ columns follow, then eight columns without the Ntf_
    ''' prefix.
    ''' </summary>
    Private Shared Sub BuildInvoiceDetailTable(ByRef dtNtfd As DataTable)

        dtNtfd = New DataTable

        Try
            dtNtfd.Columns.Add("Ntf_cgc")
            dtNtfd.Columns.Add("Ntf_mod")
            dtNtfd.Columns.Add("Ntf_ser")
            dtNtfd.Columns.Add("Ntf_sser")
            dtNtfd.Columns.Add("Ntf_nro")
            dtNtfd.Columns.Add("Ntf_cfop")
            dtNtfd.Columns.Add("Ntf_cfop1")
            dtNtfd.Columns.Add("Ntf_prd")
            dtNtfd.Columns.Add("Ntf_qtd")
            dtNtfd.Columns.Add("Ntf_vlp")
            dtNtfd.Columns.Add("Ntf_dsc")
            dtNtfd.Columns.Add("Ntf_bas")
            dtNtfd.Columns.Add("Ntf_sub")
            dtNtfd.Columns.Add("Ntf_ipi")
            dtNtfd.Columns.Add("Ntf_trb")
            dtNtfd.Columns.Add("Ntf_des")
            dtNtfd.Columns.Add("Ntf_unva")
            dtNtfd.Columns.Add("Ntf_stb")
            dtNtfd.Columns.Add("Ntf_cst")
            dtNtfd.Columns.Add("Ntf_vlpl")
            dtNtfd.Columns.Add("Ntf_vlicm")
            dtNtfd.Columns.Add("Ntf_lote")
            dtNtfd.Columns.Add("Ntf_dfab")
            dtNtfd.Columns.Add("Ntf_dval")
            ' The eight columns from here on use mixed case (cd_For, nr_Cgcpf, ds_Prd, cd_Ean,
            ' qt_Est, qt_Emb). Because lookups fall back to a case-insensitive match, reading them
            ' in another case still works.
            dtNtfd.Columns.Add("ds_fanta")
            dtNtfd.Columns.Add("cd_For")
            dtNtfd.Columns.Add("nr_Cgcpf")
            dtNtfd.Columns.Add("ds_Prd")
            dtNtfd.Columns.Add("cd_Ean")
            dtNtfd.Columns.Add("qt_Est")
            dtNtfd.Columns.Add("qt_Emb")
            dtNtfd.Columns.Add("vl_pmu")
        Catch ex As Exception
            dtNtfd = New DataTable
        End Try
    
    End Sub
    ''' <summary>
    ''' Five-column layout made of a table code, a description and two auxiliary codes with an
    ''' auxiliary type. It follows the reset-on-failure pattern used by most builders.
    ''' </summary>
    Private Shared Sub TabDiv(ByRef dtTabdiv As DataTable)
        dtTabdiv = New DataTable

        Try
            dtTabdiv.Columns.Add("CD_AUX1")
            dtTabdiv.Columns.Add("CD_AUX2")
            dtTabdiv.Columns.Add("CD_TAB")
            dtTabdiv.Columns.Add("DS_TAB")
            dtTabdiv.Columns.Add("TP_AUX1")
        Catch ex As Exception
            dtTabdiv = New DataTable
        End Try
    
    End Sub


    ''' <summary>
    ''' Builds a 28-column layout, creating the table inside the Try with an empty catch, as Prdenc
    ''' does. A failed add therefore leaves the caller a partly built table.
    ''' </summary>
    Private Shared Sub BuildProductMovementTable(ByRef dtPrdMov As DataTable)

        Try
            dtPrdMov = New DataTable

            With dtPrdMov
                .Columns.Add("cd_prd")
                .Columns.Add("cd_user")
                .Columns.Add("ds_hist")
                .Columns.Add("qt_estan")
                .Columns.Add("qt_mov")
                .Columns.Add("tp_mov")
                .Columns.Add("cd_ocest") 
                .Columns.Add("vl_op")
                .Columns.Add("dt_mov")
                .Columns.Add("nr_ped")
                .Columns.Add("st_flag")
                .Columns.Add("cd_cli")
                .Columns.Add("vl_cpa")
                .Columns.Add("st_rom")
                .Columns.Add("hr_stamp")
                .Columns.Add("nr_lote")
                .Columns.Add("vl_pmu")
                .Columns.Add("nr_nota")
                .Columns.Add("dt_nota")
                .Columns.Add("cd_user2")
                .Columns.Add("nr_not2")
                ' ds_fanta, cd_for, nr_cgcpf, ds_prd, qt_est and vl_pmu match names in the
                ' invoice-detail layout, ignoring case. The barcode-style column is cd_eanpr here
                ' but cd_Ean there, so copying between the two tables by column name misses it.
                .Columns.Add("ds_fanta")
                .Columns.Add("cd_for")
                .Columns.Add("nr_cgcpf")
                .Columns.Add("ds_prd")
                .Columns.Add("cd_eanpr")
                .Columns.Add("qt_est")
                ' Last column. Because all columns are String-typed, a numeric value stored here
                ' comes back as text and must be converted by any reader that needs a number.
                .Columns.Add("pc_cnvcp")
            End With
        Catch ex As Exception

        End Try
    
    End Sub

#End Region

End Class
