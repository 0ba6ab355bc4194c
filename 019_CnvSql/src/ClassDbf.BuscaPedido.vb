' Reads dBase tables through the Conexao.ADOSeven.DBF layer and copies their records into
' DataTables whose columns are prepared by the matching Construcao helper. Each method first calls
' VerificaPath, then opens a file under an alias into an integer handle that stays at -1 while
' nothing is open. It walks the records from RFirst with RNext until EOF and, in Finally, closes
' every handle that is not negative. The shared paths _sPath, sPathDBF and sPathDBFE choose where
' files are looked up, and BuscaPgt also fills the shared drEmpbas row once and keeps it. In every
' Rows.Add the arguments must stay in the same order as the columns built by the Construcao method
' that the same function calls.
Imports Auxiliares.Publicas
Imports System.IO

Partial Public Class ClassDbf

#Region "CRUD cpapedc.dbf"
    ''' <summary>
    ''' Returns the orders in cpapedc.dbf whose dt_emis is on or after sDtEmis, each paired with
    ''' nr_tit and dt_venc from tabcta.dbf. Both sides are converted with SToD before comparing, so
    ''' the test is a date comparison rather than a text comparison. Every order record is visited,
    ''' because the scan has no early exit.
    ''' </summary>
    Public Shared Function BuscaPedido(sDtEmis As String) As DataTable
        Dim iArquivoPdc As Integer
        Dim iArquivoCta As Integer
        Dim lAbriu As Boolean
        Dim dData As New Auxiliares.Data
        Dim sNroDoc As String = New [String](String.Empty)
        Dim sDtVenc As String = New [String](String.Empty)
        Dim sSitua As String = New [String](String.Empty)
        Try
            lAbriu = False
            Dim I As Integer = 0
            iArquivoPdc = -1
            iArquivoCta = -1
            Dim DtTempPdc As New DataTable
            VerificaPath()
            If Not lAbriu Then
                lAbriu = Conexao.ADOSeven.DBF.SvAbreArq(iArquivoPdc, "pdc", _sPath & "cpapedc.dbf", _sPath, False, True, False)
            End If
            If I = 0 Then
                Conexao.ADOSeven.DBF.SvAbreArq(iArquivoCta, "cta", _sPath & "tabcta.dbf", _sPath, False, True, False)
            End If
            If lAbriu AndAlso iArquivoPdc >= 0 Then
                ' pdc2 gives the order in which orders are walked, and cta2 is the key order that
                ' the Find below searches in tabcta.
                Conexao.ADOSeven.DBF.Index(iArquivoPdc, "pdc2")
                Conexao.ADOSeven.DBF.RFirst(iArquivoPdc)
                Conexao.ADOSeven.DBF.Index(iArquivoCta, "cta2")
                ConstrucaoCpapedc(DtTempPdc)
                While Not Conexao.ADOSeven.DBF.EOF(iArquivoPdc)
                    With DtTempPdc.Rows
                        ' A record whose date is earlier than sDtEmis is skipped, but it still
                        ' reaches RNext at the bottom of the loop.
                        If dData.SToD(Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "dt_emis")) >= dData.SToD(sDtEmis) Then
                            ' tabcta is rewound before each Find. The key is cd_for followed by
                            ' nr_ped left-padded with spaces to 8 characters, so cd_for "123" and
                            ' nr_ped "45" give "123" followed by six spaces and then "45".
                            Conexao.ADOSeven.DBF.RFirst(iArquivoCta)
                            If Conexao.ADOSeven.DBF.Find(iArquivoCta,
                                                         Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "cd_for") & objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "nr_ped"), 8, " "c), False, False) Then
                                sNroDoc = Conexao.ADOSeven.DBF.FieldAsString(iArquivoCta, "nr_tit").Trim()
                                sDtVenc = Conexao.ADOSeven.DBF.FieldAsString(iArquivoCta, "dt_venc").Trim()
                            Else
                                ' The values are cleared so that an order without a title never
                                ' shows the previous order's title number and due date.
                                sNroDoc = String.Empty
                                sDtVenc = String.Empty
                            End If
                            ' An st_reg of "A", after Trim and ToUpper, is stored as "G". Any
                            ' other status is copied trimmed as it stands, so "a " also becomes
                            ' "G".
                            If Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "st_reg").Trim.ToUpper() = "A" Then
                                sSitua = "G"
                            Else
                                sSitua = Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "st_reg").Trim()
                            End If
                            ' Order number, supplier, user, description and id_ped are trimmed.
                            ' Dates, the timestamp, percentages and amounts are passed as the raw
                            ' field text.
                            .Add(Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "nr_ped").Trim, Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "cd_for").Trim, Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "cd_user").Trim, Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "dt_emis"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "ds_cab").Trim, Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "dt_entpr"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "id_tab"), sSitua, Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "hr_stamp"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "pc_desf"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "pc_dsc1"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "pc_dsc2"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "pc_dsc3"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_fre"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_seg"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_out"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_imp"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_tot"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_totprd"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_impr"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_repa"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_desf"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_dsc1"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_dsc2"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "vl_dsc3"), Conexao.ADOSeven.DBF.FieldAsString(iArquivoPdc, "id_ped").Trim, sNroDoc, sDtVenc)
                        End If
                    End With
                    ' The record pointer advances outside the date test, so the loop ends only at
                    ' EOF.
                    Conexao.ADOSeven.DBF.RNext(iArquivoPdc)
                End While
            End If
            Return DtTempPdc
        Catch ex As Exception
            BuscaPedido = New DataTable()
            Throw ex
        Finally
            ' Both handles are closed here whether the scan finished or threw.
            If iArquivoPdc >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivoPdc)
            End If
            If iArquivoCta >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivoCta)
            End If
        End Try
    End Function

#End Region

#Region "CRUD forbas.dbf"

    ''' <summary>
    ''' Loads every supplier record of forbas.dbf in for1 order, skipping those whose cd_for is
    ''' blank. The values are copied untrimmed into the columns built by ConstrucaoForbas.
    ''' </summary>
    Public Shared Function BuscaForbas() As DataTable
        Dim iArquivo As Integer
        Dim DtFor As New DataTable
        Try
            iArquivo = -1
            VerificaPath()
            ' The DBF layer is started on _sPath before the alias is checked or the file is
            ' opened.
            Conexao.ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoForbas(DtFor)
            ' When the alias "for" is already in use, its handle is taken from Used instead of
            ' opening the file again.
            If Not Conexao.ADOSeven.DBF.Used("for", iArquivo) Then
                Conexao.ADOSeven.DBF.SvAbreArq(iArquivo, "for", _sPath & "forbas.dbf", _sPath, False, False, False)
            End If
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.Index(iArquivo, "for1")
                Conexao.ADOSeven.DBF.RFirst(iArquivo)
                While Not Conexao.ADOSeven.DBF.EOF(iArquivo)
                    ' Only the emptiness test trims cd_for. The value placed in the row keeps its
                    ' padding.
                    If Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_for")) <> String.Empty Then
                        DtFor.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_for"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_int"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_cfop"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_mod"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_ser"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_bair"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_contt"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_end"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_fanta"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_munic"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_razsc"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "id_estq"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "id_emis"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "id_ufemis"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_cep"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_cgcpf"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_doc"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_fax"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_fone"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "pz_ent"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "tp_for"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_pre"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_ped"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_not"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_presys"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_pedsys"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_notsys"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_compre"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_compede"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_compedr"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_comnot"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_cel"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_ag"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_cc"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_email"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_site"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_uf"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_bco"))
                    End If
                    Conexao.ADOSeven.DBF.RNext(iArquivo)
                End While
            End If
            Return DtFor
        Catch ex As Threading.ThreadAbortException
            ' A thread abort returns an empty table with no columns instead of an error.
            Return New DataTable
        Catch ex As Exception
            ' Any other failure is rethrown as a new exception whose message is "Erro
            ' BuscaForbas", a line break, and the original message.
            Throw New Exception("Erro BuscaForbas" & vbCrLf & ex.Message)
        Finally
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivo)
            End If
        End Try
    End Function

#End Region

#Region "CRUD prdkit.dbf"
    ''' <summary>
    ''' Loads product and kit pairs from prdkit.dbf in prk1 order. It keeps only records where both
    ''' cd_prd and cd_kit are non-blank and turns qt_ped into a number.
    ''' </summary>
    Public Shared Function BuscaKit() As DataTable
        Dim iArquivo As Integer
        Dim Dt As New DataTable
        Try
            iArquivo = -1
            VerificaPath()
            Conexao.ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoKit(Dt)
            If Not Conexao.ADOSeven.DBF.Used("prk", iArquivo) Then
                Conexao.ADOSeven.DBF.SvAbreArq(iArquivo, "prk", _sPath & "prdkit.dbf", _sPath, False, False, False)
            End If
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.Index(iArquivo, "prk1")
                Conexao.ADOSeven.DBF.RFirst(iArquivo)
                While Not Conexao.ADOSeven.DBF.EOF(iArquivo)
                    If Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_prd")) <> String.Empty AndAlso
                        Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_kit")) <> String.Empty Then
                        ' Val reads the leading numeric part using a period as the decimal
                        ' separator, so "2.5" gives 2.5 and text that does not start with a number
                        ' gives 0.
                        Dt.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_prd"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_kit"),
                                    Val(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "qt_ped")))
                    End If
                    Conexao.ADOSeven.DBF.RNext(iArquivo)
                End While
            End If
            Return Dt
        Catch ex As Threading.ThreadAbortException
            ' As in BuscaForbas, a thread abort yields an empty table and other errors are wrapped
            ' with the function name.
            Return New DataTable
        Catch ex As Exception
            Throw New Exception("Erro BuscaKit" & vbCrLf & ex.Message)
        Finally
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivo)
            End If
        End Try
    End Function
#End Region

#Region "CRUD depdep.dbf"
    ''' <summary>
    ''' sArquivo is a file name relative to _sPath. When that file does not exist, the result is a
    ''' table with no columns, because ConstrucaoDepDep is only called after the existence check.
    ''' </summary>
    Public Shared Function BuscaDepDep(sArquivo As String) As DataTable
        Dim iArquivo As Integer = -1
        Dim Dt As DataTable
        Try
            VerificaPath()
            Dt = New DataTable()
            If File.Exists(_sPath & sArquivo) Then
                iArquivo = -1
                Conexao.ADOSeven.DBF.Iniciar(_sPath)
                ConstrucaoDepDep(Dt)
                If Not Conexao.ADOSeven.DBF.Used("dpn", iArquivo) Then
                    ' The file is opened with AbreTMP and the key list "cd_depn;", and no Index
                    ' call follows, so records are read in the order AbreTMP leaves the file.
                    Conexao.ADOSeven.DBF.AbreTMP(iArquivo, "dpn", _sPath & sArquivo, _sPath, "cd_depn;", "ddpn", "", False, True, True, False)
                End If
                If iArquivo >= 0 Then
                    Conexao.ADOSeven.DBF.RFirst(iArquivo)
                    While Not Conexao.ADOSeven.DBF.EOF(iArquivo)
                        ' The blank test uses cd_depn, while the row receives cd_depn1 first and
                        ' cd_depn second.
                        If Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_depn").Trim <> String.Empty Then
                            Dt.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_depn1"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_depn"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_depn"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "tp_depn"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "vl_limcr"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "vl_penpg"),
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "hr_stamp"))
                        End If
                        Conexao.ADOSeven.DBF.RNext(iArquivo)
                    End While
                End If
            End If

        Catch ex As Exception
            Dt = New DataTable
            Throw ex
        Finally
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivo)
            End If
        End Try
        ' The return sits after the Try block, so the missing-file path also returns the empty
        ' table.
        Return Dt
    End Function

#End Region

#Region "CRUD itens de venda"
    ''' <summary>
    ''' Reads the sale-item file sArquivo under _sPath and adds a row for every record, including
    ''' blank ones. Each row gets a product description looked up in PRDBAS.dbf.
    ''' </summary>
    Public Shared Function BuscaI(sArquivo As String) As DataTable
        Dim iArquivo As Integer
        Dim iArquivoPrd As Integer
        Dim bAchou As Boolean
        Dim Dt As DataTable
        Dim iTamanho As Integer
        Dim lAbriuPrd As Boolean
        Dim sDescricao As String = String.Empty
        Try
            iArquivo = -1
            iArquivoPrd = -1
            lAbriuPrd = False
            VerificaPath()
            Dt = New DataTable()
            If File.Exists(_sPath & sArquivo) Then
                iArquivo = -1
                Conexao.ADOSeven.DBF.Iniciar(_sPath)
                ConstrucaoI(Dt)
                ' Both aliases are checked before anything is opened. An alias already in use
                ' keeps the handle that Used supplies, and only the missing ones are opened.
                Dim lAbriuCli As Boolean = Conexao.ADOSeven.DBF.Used("cli", iArquivo)
                lAbriuPrd = Conexao.ADOSeven.DBF.Used("pr1", iArquivoPrd)
                If Not lAbriuCli Then
                    Conexao.ADOSeven.DBF.AbreTMP(iArquivo, "cli", _sPath & sArquivo, _sPath, "nr_vda;", "cli", "", False, True, True, False)
                End If
                If Not lAbriuPrd Then
                    lAbriuPrd = Conexao.ADOSeven.DBF.SvAbreArq(iArquivoPrd, "PR1", _sPath & "PRDBAS.dbf", _sPath, False, False, False)
                End If
                If iArquivo >= 0 Then
                    ' pr11 is the order that the Find calls below search in PRDBAS.
                    Conexao.ADOSeven.DBF.Index(iArquivoPrd, "pr11")
                    Conexao.ADOSeven.DBF.RFirst(iArquivo)
                    ' iTamanho is the width of cd_prd in PRDBAS. The item's code is left-padded to
                    ' that width so that it lines up with the indexed key.
                    iTamanho = Conexao.ADOSeven.DBF.LengthCampo(iArquivoPrd, "cd_prd")
                    While Not Conexao.ADOSeven.DBF.EOF(iArquivo)
                        bAchou = False
                        ' The lookup tries the key "A" plus the padded code first, and only then
                        ' "E" plus the padded code. With a width of 6 and code "12", it tries "A"
                        ' followed by "    12", then "E" followed by the same padded code.
                        If Conexao.ADOSeven.DBF.Find(iArquivoPrd, "A" & objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_prd"), iTamanho, " "c), True, False) Then
                            bAchou = True
                        End If
                        If Not bAchou AndAlso Conexao.ADOSeven.DBF.Find(iArquivoPrd, "E" & objSTR.PadL(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_prd"), iTamanho, " "c), True, False) Then
                            bAchou = True
                        End If
                        ' When neither key matches, the description is an empty string and the
                        ' item row is still added.
                        If bAchou Then
                            sDescricao = Conexao.ADOSeven.DBF.FieldAsString(iArquivoPrd, "ds_prd").ToString().Trim()
                        Else
                            sDescricao = ""
                        End If
                        Dt.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_prd"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_user"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "dt_emis"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "hr_stamp"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "id_mark"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "id_seqfis"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "id_crm"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_vda"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_dur"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "pc_dscx"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "pc_dsc1"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "pc_dsc2"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "pc_dsc3"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "qt_ped"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg"),
                                    Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "vl_vda"),
                                    sDescricao)
                        Conexao.ADOSeven.DBF.RNext(iArquivo)
                    End While
                End If
            End If

        Catch ex As Exception
            Dt = New DataTable
            Throw ex
        Finally
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivo)
            End If
            If iArquivoPrd >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivoPrd)
            End If
        End Try
        Return Dt
    End Function
#End Region

#Region "CRUD cxm000.dbf"

    ''' <summary>
    ''' Returns the cash-movement records whose NR_DOC equals sNroVda. They come from a per-store
    ''' archive file when the sale date is before the company's dt_fatat, and otherwise from the
    ''' per-user cxm file.
    ''' </summary>
    Public Shared Function BuscaPgt(sDtVda As String, sNroVda As String, sCodUser As String, sCodLoja As String) As DataTable
        Dim sNomeArq As String
        Dim dData As New Auxiliares.Data
        Dim iArquivoCXM As Integer = -1
        Dim lAbriu As Boolean = False
        Dim sPathArq As String = New [String](String.Empty)
        Dim TroArq As String = New [String](String.Empty)
        Dim dtEmpbas As New DataTable
        Dim dtCxm As DataTable
        Try
            Dim bAchou As Boolean = True
            VerificaPath()
            ' drEmpbas is loaded once through empbas with "P" and then reused by later calls. If
            ' empbas returns no rows, drEmpbas stays Nothing and the dt_fatat read below raises an
            ' exception.
            If drEmpbas Is Nothing Then
                empbas(dtEmpbas, "P")
                If dtEmpbas.Rows.Count > 0 Then
                    drEmpbas = dtEmpbas.Rows(0)
                End If
            End If
            ' Unlike most methods here, this one starts the DBF layer and opens its file under
            ' sPathDBF.
            Conexao.ADOSeven.DBF.Iniciar(sPathDBF)
            dtCxm = New DataTable
            'verificando se existe arquivo com o código do usuario
            If dData.SToD(sDtVda) < (dData.SToD(drEmpbas.Item("dt_fatat").ToString().Trim())) Then
                TroArq = "cxme" & sCodLoja & "." & dData.ConvData(sDtVda, "T"c)
            Else
                TroArq = "cxm" & sCodUser & ".dbf"
            End If
            sPathArq = sPathDBF & TroArq
            bAchou = File.Exists(sPathArq)
            If bAchou = False Then
                ' The retry applies only to the archive name. Converting the store code to Int32
                ' drops leading zeros, so "007" becomes "7" and the name is rebuilt with the
                ' shorter code. A store code that is not numeric makes Convert.ToInt32 throw.
                If TroArq = "cxme" & sCodLoja & "." & dData.ConvData(sDtVda, "T"c) Then
                    sCodLoja = Convert.ToInt32(sCodLoja)
                    TroArq = "cxme" & sCodLoja & "." & dData.ConvData(sDtVda, "T"c)
                    sPathArq = sPathDBF & TroArq
                    bAchou = File.Exists(sPathArq)
                End If
            End If
            If Not bAchou Then
                ' The exception message names the last path that was tried.
                Throw New Exception("Não Foi Possível Encontrar o Arquivo " & sPathArq)
            End If
            sNomeArq = sPathArq
            ' An index file with the movement file's base name is removed from sPathDBFE before
            ' opening, so no earlier index of that name remains when AbreTMP runs.
            If File.Exists(sPathDBFE & Path.GetFileNameWithoutExtension(TroArq) & ".cdx") Then
                File.Delete(sPathDBFE & Path.GetFileNameWithoutExtension(TroArq) & ".cdx")
            End If
            lAbriu = Conexao.ADOSeven.DBF.Used("cxm", iArquivoCXM)
            If lAbriu = False Then
                ' AbreTMP receives two key expressions separated by ";": Tp_opcx, and
                ' Nr_doc+Tp_mvcx.
                lAbriu = Conexao.ADOSeven.DBF.AbreTMP(iArquivoCXM, "Cxm", sNomeArq, sPathDBF, "Tp_opcx;Nr_doc+Tp_mvcx;", "Cxm", "", False, True, True, True)
            End If
            If lAbriu = True AndAlso iArquivoCXM >= 0 Then
                ConstrucaoPgt(dtCxm)
                Conexao.ADOSeven.DBF.RFirst(iArquivoCXM)
                While Not Conexao.ADOSeven.DBF.EOF(iArquivoCXM)
                    ' NR_DOC is trimmed and compared exactly with sNroVda. Records before the
                    ' first match are passed over, and once at least one row has been collected,
                    ' the first record that does not match ends the scan. This assumes that a
                    ' sale's movements sit next to each other in the order being read.
                    If sNroVda = Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "NR_DOC").Trim Then
                        dtCxm.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "cd_user").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "ds_hist").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "NR_DOC").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "st_reg").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "tp_mvcx").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "tp_opcx").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "vl_mvcx").Trim,
                                         Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "dt_mvcx").Trim,
                                         Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "hr_mvcx").Trim,
                                      Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "cd_cli").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivoCXM, "hr_stamp").Trim)

                    Else
                        If dtCxm.Rows.Count > 0 Then
                            Exit While
                        End If
                    End If
                    Conexao.ADOSeven.DBF.RNext(iArquivoCXM)
                End While
            End If
            Return dtCxm
        Catch ex As Exception
            Throw ex
        Finally
            If iArquivoCXM >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivoCXM)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds payment-shaped rows for sale sNroVda from the file "C" + sArquivo + ".dbf" in
    ''' sPathDBFE, so "123" becomes C123.dbf. The rows use the same ConstrucaoPgt columns as
    ''' BuscaPgt, which lets callers treat both results the same way.
    ''' </summary>
    Public Shared Function BuscaPgtC(sArquivo As String, sNroVda As String) As DataTable
        Dim Dt As DataTable
        Dim iArquivo As Integer = -1
        Dim sTipoOp As String = String.Empty
        Try
            sArquivo = "C" & sArquivo & ".dbf"
            VerificaPath()
            Dt = New DataTable()
            If File.Exists(sPathDBFE & sArquivo) Then
                iArquivo = -1
                ' The layer is started on _sPath, while AbreTMP is given sPathDBF as its working
                ' path.
                Conexao.ADOSeven.DBF.Iniciar(_sPath)
                If Not Conexao.ADOSeven.DBF.Used("cli", iArquivo) Then
                    Conexao.ADOSeven.DBF.AbreTMP(iArquivo, "cli", sPathDBFE & sArquivo, sPathDBF, "nr_vda;", "cli", "", False, True, True, False)
                End If
                If iArquivo >= 0 Then
                    ConstrucaoPgt(Dt)
                    Conexao.ADOSeven.DBF.RFirst(iArquivo)
                    While Not Conexao.ADOSeven.DBF.EOF(iArquivo)
                        ' Only records of this sale with status "A" or "Q" are taken. For "A" the
                        ' payment type is tp_opcx, and for "Q" it is forced to "DN".
                        If sNroVda = Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_vda").Trim AndAlso
                            (Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg").Trim = "A" OrElse Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg").Trim = "Q") Then
                            If Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg").Trim = "A" Then
                                sTipoOp = Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "tp_opcx").Trim
                            ElseIf Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg").Trim = "Q" Then
                                sTipoOp = "DN"
                            End If
                            ' The fixed text "Venda" fills the history column and "V" fills the
                            ' movement type. vl_doc serves as the amount and dt_emis as the date,
                            ' and hr_stamp fills both the time column and the stamp column.
                            Dt.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_user").Trim,
                                        "Venda",
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "nr_vda").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg").Trim,
                                        "V",
                                        sTipoOp,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "vl_doc").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "dt_emis").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "hr_stamp").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_cli").Trim,
                                        Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "hr_stamp").Trim)
                        ElseIf Dt.Rows.Count > 0 Then
                            ' This branch also catches a record of the same sale whose status is
                            ' neither "A" nor "Q". Once rows exist, such a record ends the scan as
                            ' well.
                            Exit While
                        End If
                        Conexao.ADOSeven.DBF.RNext(iArquivo)
                    End While
                End If
            End If

        Catch ex As Exception
            Dt = New DataTable
            Throw ex
        Finally
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivo)
            End If
        End Try
        Return Dt
    End Function
#End Region

#Region "CRUD prddet.dbf"
    ''' <summary>
    ''' Loads prddet.dbf from sPathDBF in det1 order, skipping records with a blank cd_det. Unlike
    ''' the other loaders, every value is trimmed before it is added.
    ''' </summary>
    Public Shared Function BuscaPrdDet() As DataTable
        Dim iArquivo As Integer
        Dim Dt As New DataTable
        Try
            iArquivo = -1
            VerificaPath()
            ' Iniciar uses _sPath here even though the file itself is opened from sPathDBF.
            Conexao.ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoPrdDet(Dt)
            If Not Conexao.ADOSeven.DBF.Used("det", iArquivo) Then
                Conexao.ADOSeven.DBF.SvAbreArq(iArquivo, "det", sPathDBF & "prddet.dbf", sPathDBF, False, False, False)
            End If
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.Index(iArquivo, "det1")
                Conexao.ADOSeven.DBF.RFirst(iArquivo)
                While Not Conexao.ADOSeven.DBF.EOF(iArquivo)
                    If Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_det")) <> String.Empty Then
                        Dt.Rows.Add(Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "cd_det")),
                                    Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_det")),
                                    Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_obs1")),
                                    Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_obs2")),
                                    Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "ds_obs3")),
                                    Trim(Conexao.ADOSeven.DBF.FieldAsString(iArquivo, "st_reg")))
                    End If
                    Conexao.ADOSeven.DBF.RNext(iArquivo)
                End While
            End If
            Return Dt
        Catch ex As Threading.ThreadAbortException
            Return New DataTable
        Catch ex As Exception
            ' The wrapped message carries the prefix "Erro BuscaPrdet" followed by a line break
            ' and the original message.
            Throw New Exception("Erro BuscaPrdet" & vbCrLf & ex.Message)
        Finally
            If iArquivo >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iArquivo)
            End If
        End Try
    End Function
#End Region

End Class
