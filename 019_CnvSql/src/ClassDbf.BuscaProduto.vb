' Reads product-related dBase tables through ADOSeven.DBF and copies their records into
' DataTables. Each Busca function follows the same sequence: VerificaPath, Iniciar with _sPath, a
' Construcao routine that shapes the result table, then reuse or open a table alias, select an
' index, walk records from RFirst to EOF with RNext, and close the handle in Finally. Rows are
' added by position, so the argument order of each Rows.Add must match the columns its Construcao
' routine creates. BuscaProduto joins the base product table with the stock table by product code,
' and BuscaPrdprcp adds prices obtained through PesquisaProduto to promotion rows.
Imports Conexao
Imports Auxiliares
Imports System.Data.SqlClient

Partial Public Class ClassDbf

    ''' <summary>
    ''' Returns one row per pr1 product that has a non-blank EAN, a matching pr2 record and a status
    ''' chosen by the flags. bAtivo admits st_reg "A", bInativo admits "E" (compared after trimming
    ''' and uppercasing), and both flags together admit either. Conversion errors in one product do
    ''' not stop the scan; they are appended to sErro, which is only added to and never cleared, so
    ''' any text the caller already put there remains.
    ''' </summary>
    Public Shared Function BuscaProduto(ByRef sErro As String, bAtivo As Boolean, bInativo As Boolean) As DataTable
        ' Both handles start at -1 and every later use is guarded by >= 0, so Finally closes only
        ' handles that became valid.
        Dim iPrd As Integer = -1
        Dim iPr2 As Integer = -1
        Dim dtRet As New DataTable
        Try
            Dim bOK As Boolean = False
            Dim dt As New DataTable

            ' With neither status requested nothing could match, so it returns before any table is
            ' touched. The value returned is the local dt, not dtRet, so it has none of the
            ' columns ConstrucaoProduto adds.
            If bAtivo = False AndAlso bInativo = False Then
                Return dt
            End If

            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoProduto(dtRet)

            ' pr2 is checked before pr1 is opened, and each table is opened with SvAbreArq only
            ' when Used did not find its alias. pr1 comes from prdbas.dbf under sPathDBF and pr2
            ' from prdest.dbf under sPathDBFE.
            bOK = ADOSeven.DBF.Used("pr1", iPrd)

            Dim iPR2Aberto As Boolean = ADOSeven.DBF.Used("PR2", iPr2)
            If bOK = False Then
                bOK = ADOSeven.DBF.SvAbreArq(iPrd, "pr1", Publicas.sPathDBF & "prdbas.dbf", Publicas.sPathDBF, False, False, False)
            End If

            If iPR2Aberto = False Then
                ADOSeven.DBF.SvAbreArq(iPr2, "pr2", Publicas.sPathDBFE & "prdest.dbf", Publicas.sPathDBF, False, False, False)
            End If

            ' If either handle is still negative, the scan is skipped and dtRet is returned with
            ' its columns but no rows.
            If iPrd >= 0 AndAlso iPr2 >= 0 Then
                ADOSeven.DBF.Index(iPrd, "pr13")
                ADOSeven.DBF.Index(iPr2, "pr21")

                ' These are parsed for each record and reset to zero before each accepted product,
                ' so a blank field never carries the previous product's value.
                Dim pcCNVCP As Decimal
                Dim pcCNPRC As Decimal
                Dim pcMARK As Decimal
                Dim pcPRDSC1 As Decimal
                Dim pcDSCMAX As Decimal
                Dim vlPRCAN As Decimal
                Dim vlPRCAT As Decimal
                Dim vlPRDSC1 As Decimal
                Dim vlCPA As Decimal
                Dim qtDEMC As Decimal
                Dim qtDEMF As Decimal
                Dim qtEMPE As Decimal
                Dim qtFALTA As Decimal
                Dim qtEST As Decimal
                Dim qtESTMI As Decimal
                Dim qtPEND As Decimal
                Dim vlIPI As Decimal

                Dim sCdUnva As String

                ' pr1 is walked in the order of index pr13; pr2 is only positioned by Find and
                ' never scanned.
                ADOSeven.DBF.RFirst(iPrd)
                Do Until ADOSeven.DBF.EOF(iPrd)

                    ' Find looks up the pr1 product code in pr2 after index pr21 was selected.
                    ' When the lookup fails, or the EAN is blank, the product is skipped silently
                    ' with nothing added to sErro.
                    If Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_eanpr")) <> String.Empty AndAlso ADOSeven.DBF.Find(iPr2, ADOSeven.DBF.FieldAsString(iPrd, "cd_prd"), True, False) Then

                        ' Catches the failure of a single product, so a bad field leaves out only
                        ' that product and the rest of the export continues.
                        Try
                            Dim ok As Boolean = False

                            ' ok starts False, so the active test always runs, and the inactive
                            ' test runs only when the record was not already accepted. Example:
                            ' with bAtivo=True and bInativo=False, an st_reg of " e " trims and
                            ' uppercases to "E" and is rejected.
                            If ok = False Then
                                If bAtivo Then
                                    If Trim(ADOSeven.DBF.FieldAsString(iPrd, "st_reg")).ToUpper = "A" Then
                                        ok = True
                                    End If
                                End If
                            End If

                            If ok = False Then
                                If bInativo Then
                                    If Trim(ADOSeven.DBF.FieldAsString(iPrd, "st_reg")).ToUpper = "E" Then
                                        ok = True
                                    End If
                                End If
                            End If

                            If ok Then
                                pcCNVCP = Decimal.Zero
                                pcCNPRC = Decimal.Zero
                                pcMARK = Decimal.Zero
                                pcPRDSC1 = Decimal.Zero
                                pcDSCMAX = Decimal.Zero
                                vlPRCAN = Decimal.Zero
                                vlPRCAT = Decimal.Zero
                                vlPRDSC1 = Decimal.Zero
                                vlCPA = Decimal.Zero
                                qtDEMC = Decimal.Zero
                                qtDEMF = Decimal.Zero
                                qtEMPE = Decimal.Zero
                                qtFALTA = Decimal.Zero
                                qtEST = Decimal.Zero
                                qtESTMI = Decimal.Zero
                                qtPEND = Decimal.Zero
                                vlIPI = Decimal.Zero

                                ' A blank sales unit is exported as "UN".
                                If Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_unva")) = String.Empty Then
                                    sCdUnva = "UN"
                                Else
                                    sCdUnva = Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_unva"))
                                End If

                                ' Every numeric field follows the same rule. Blank after trimming
                                ' gives zero; otherwise Convert.ToDecimal parses the text with the
                                ' current culture, and text it rejects throws into the per-product
                                ' catch. The pc_ fields and the vl_ fields up to vl_cpa come from
                                ' pr1; the qt_ fields and vl_ipi come from pr2.
                                If ADOSeven.DBF.FieldAsString(iPrd, "pc_cnvcp").Trim <> String.Empty Then
                                    pcCNVCP = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "pc_cnvcp"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "pc_cnprc").Trim <> String.Empty Then
                                    pcCNPRC = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "pc_cnprc"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "pc_mark").Trim <> String.Empty Then
                                    pcMARK = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "pc_mark"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "pc_prdsc1").Trim <> String.Empty Then
                                    pcPRDSC1 = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "pc_prdsc1"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "pc_dscmax").Trim <> String.Empty Then
                                    pcDSCMAX = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "pc_dscmax"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "vl_prcan").Trim <> String.Empty Then
                                    vlPRCAN = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "vl_prcan"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "vl_prcat").Trim <> String.Empty Then
                                    vlPRCAT = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "vl_prcat"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "vl_prdsc1").Trim <> String.Empty Then
                                    vlPRDSC1 = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "vl_prdsc1"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPrd, "vl_cpa").Trim <> String.Empty Then
                                    vlCPA = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrd, "vl_cpa"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "qt_demc").Trim <> String.Empty Then
                                    qtDEMC = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "qt_demc"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "qt_demf").Trim <> String.Empty Then
                                    qtDEMF = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "qt_demf"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "qt_empe").Trim <> String.Empty Then
                                    qtEMPE = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "qt_empe"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "qt_falta").Trim <> String.Empty Then
                                    qtFALTA = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "qt_falta"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "qt_est").Trim <> String.Empty Then
                                    qtEST = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "qt_est"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "qt_estmi").Trim <> String.Empty Then
                                    qtESTMI = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "qt_estmi"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "qt_pend").Trim <> String.Empty Then
                                    qtPEND = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "qt_pend"))
                                End If

                                If ADOSeven.DBF.FieldAsString(iPr2, "vl_ipi").Trim <> String.Empty Then
                                    vlIPI = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPr2, "vl_ipi"))
                                End If

                                ' Values are positional, with pr1 fields first and pr2 fields
                                ' after, and must keep the order of the columns ConstrucaoProduto
                                ' defines; dates are passed as trimmed text. vl_pmu and cd_cest
                                ' are read with FieldAsGet instead of FieldAsString, and vl_pmu
                                ' goes through GetValueDecimal with a zero fallback argument
                                ' instead of the blank check used above.
                                dtRet.Rows.Add(Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_prd")),
                                               Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_eanpr")),
                                               Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_linpr")),
                                               Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_atrb1")),
                                               Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_atrb2")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_fabpr")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_uncp")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "id_prdsp")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "id_arred")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "id_prop")),
               sCdUnva,
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "ds_prd")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "ds_tec")),
               pcCNVCP,
               pcCNPRC,
               pcMARK,
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "st_reg")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "dt_prcan")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "dt_prcat")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "dt_valdsc")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "id_kit")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "id_prctl")),
               Trim(ADOSeven.DBF.FieldAsString(iPrd, "id_dscmax")),
               pcPRDSC1,
               pcDSCMAX,
               vlPRCAN,
               vlPRCAT,
               vlPRDSC1,
               vlCPA,
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cd_endpr")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cd_sittrib")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cd_clasfis")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cd_secao")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cd_mva")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cl_abcq")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cl_abcv")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cl_rankq")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "cl_rankv")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "dt_estzr")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "dt_ultcp")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "dt_ultin")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "dt_ultvd")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "gr_fis")),
               Trim(ADOSeven.DBF.FieldAsString(iPr2, "id_apres")),
               qtDEMC,
               qtDEMF,
               qtEMPE,
               qtFALTA,
               qtEST,
               qtESTMI,
               qtPEND,
               Publicas.objAUX.GetValueDecimal(ADOSeven.DBF.FieldAsGet(iPr2, "vl_pmu").Trim, Decimal.Zero),
               vlIPI,
               ADOSeven.DBF.FieldAsGet(iPr2, "cd_cest").Trim)

                            End If
                        Catch ex As Exception
                            ' The pr1 cursor has not moved yet, so the product code logged is the
                            ' one whose fields failed.
                            sErro &= "Produto = " & Trim(ADOSeven.DBF.FieldAsString(iPrd, "cd_prd")) & vbCrLf & ex.Message & vbCrLf
                        End Try

                    End If
                    ' Advances on every record, whether accepted or not; the loop ends only when
                    ' EOF reports the end of pr1.
                    ADOSeven.DBF.RNext(iPrd)
                Loop
            End If

            Return dtRet

        Catch ex1 As Threading.ThreadAbortException
            Return New DataTable()
        Catch ex As Exception
            ' Failures outside the per-product catch, such as opening or indexing, are rethrown
            ' with their message and the product code at the current pr1 position.
            Throw New Exception("Erro BuscaProduto: " & vbCrLf & ex.Message & vbCrLf & "Produto = " & ADOSeven.DBF.FieldAsString(iPrd, "cd_prd"))
        Finally
            ' Runs on every exit, including the early return inside Try; handles still at -1 are
            ' left alone.
            If iPrd >= 0 Then
                ADOSeven.DBF.CloseDBF(iPrd)
            End If
            If iPr2 >= 0 Then
                ADOSeven.DBF.CloseDBF(iPr2)
            End If
        End Try


    End Function

    ''' <summary>
    ''' Returns one row per prp promotion item whose cd_prm and cd_prd are non-blank and whose
    ''' St_reg is "A" after trimming and uppercasing. The current price and cost come from
    ''' PesquisaProduto for that product code, and both are zero when it returns no rows.
    ''' </summary>
    Public Shared Function BuscaPrdprcp() As DataTable
        Dim dtRet As New DataTable
        Dim iPrp As Integer = -1
        Dim dt2 As New DataTable 'prdest
        Try
            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoPrdprcp(dtRet)

            ' prdprcp.dbf under sPathDBFE is opened only when alias prp is not already in use; a
            ' handle that stays negative skips the scan.
            If ADOSeven.DBF.Used("prp", iPrp) = False Then
                ADOSeven.DBF.SvAbreArq(iPrp, "prp", Publicas.sPathDBFE & "prdprcp.dbf", Publicas.sPathDBF, False, False, False)
            End If

            If iPrp >= 0 Then
                Dim nrNiv, cdCpg As Decimal

                ADOSeven.DBF.Index(iPrp, "prp1")

                ADOSeven.DBF.RFirst(iPrp)
                Do Until ADOSeven.DBF.EOF(iPrp)
                    If Trim(ADOSeven.DBF.FieldAsString(iPrp, "cd_prm")) <> String.Empty AndAlso
                       Trim(ADOSeven.DBF.FieldAsString(iPrp, "cd_prd")) <> String.Empty AndAlso
                       Trim(ADOSeven.DBF.FieldAsString(iPrp, "St_reg")).ToUpper = "A" Then

                        dt2 = New DataTable


                        ' Qt_nives and CD_CPG become zero when the field text is exactly empty;
                        ' otherwise Convert.ToDecimal parses it.
                        If ADOSeven.DBF.FieldAsString(iPrp, "Qt_nives") = String.Empty Then
                            nrNiv = 0
                        Else
                            nrNiv = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrp, "Qt_nives"))
                        End If

                        If ADOSeven.DBF.FieldAsString(iPrp, "CD_CPG") = String.Empty Then
                            cdCpg = 0
                        Else
                            cdCpg = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrp, "CD_CPG"))
                        End If

                        ' Only the first returned row is read, and its vl_prcat and vl_cpa values
                        ' are converted with Convert.ToDecimal from whatever type that table
                        ' holds.
                        dt2 = PesquisaProduto(Trim(ADOSeven.DBF.FieldAsString(iPrp, "cd_prd")), True)

                        If dt2.Rows.Count > 0 Then
                            ' Pc_dsc has no blank guard, so a value that Convert.ToDecimal rejects
                            ' ends the whole method through the outer catch instead of skipping
                            ' the row.
                            dtRet.Rows.Add(Trim(ADOSeven.DBF.FieldAsString(iPrp, "Cd_prd")),
                                           Trim(ADOSeven.DBF.FieldAsString(iPrp, "Cd_prm")),
                                           Trim(ADOSeven.DBF.FieldAsString(iPrp, "St_reg")),
                                           Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrp, "Pc_dsc")),
                                           nrNiv,
                                           Convert.ToDecimal(dt2.Rows(0).Item("vl_prcat")),
                                           Convert.ToDecimal(dt2.Rows(0).Item("vl_cpa")),
                                           cdCpg)
                        Else
                            ' Without a product match the promotion row is still kept, with price
                            ' and cost exported as 0.
                            dtRet.Rows.Add(Trim(ADOSeven.DBF.FieldAsString(iPrp, "Cd_prd")),
                                           Trim(ADOSeven.DBF.FieldAsString(iPrp, "Cd_prm")),
                                           Trim(ADOSeven.DBF.FieldAsString(iPrp, "St_reg")),
                                           Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrp, "Pc_dsc")),
                                           nrNiv, 0, 0, cdCpg)
                        End If
                    End If
                    ' Advances for every record, so skipped rows do not stall the loop.
                    ADOSeven.DBF.RNext(iPrp)
                Loop
            End If

            Return dtRet
        Catch ex1 As Threading.ThreadAbortException
            Return New DataTable
        Catch ex As Exception
            Throw New Exception("Erro BuscaPrdprcp" & vbCrLf & ex.Message)
        Finally
            If iPrp >= 0 Then
                ADOSeven.DBF.CloseDBF(iPrp)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies every ppb record with a non-blank cd_prm, in index ppb1 order, as nine trimmed text
    ''' values. Unlike the item export, no status filter applies, so every status is included, and
    ''' the dates stay as text.
    ''' </summary>
    Public Shared Function BuscaPrdprcpb() As DataTable
        Dim dtRet As New DataTable
        Dim iPpb As Integer = -1
        Try

            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoPrdprcpb(dtRet)

            ' prdprcpb.dbf under sPathDBFE is opened only when alias ppb is not already in use.
            If ADOSeven.DBF.Used("ppb", iPpb) = False Then
                ADOSeven.DBF.SvAbreArq(iPpb, "ppb", Publicas.sPathDBFE & "prdprcpb.dbf", Publicas.sPathDBF, False, False, False)
            End If

            If iPpb >= 0 Then
                ADOSeven.DBF.Index(iPpb, "ppb1")

                ADOSeven.DBF.RFirst(iPpb)
                Do Until ADOSeven.DBF.EOF(iPpb)
                    If Trim(ADOSeven.DBF.FieldAsString(iPpb, "cd_prm")) <> String.Empty Then
                        dtRet.Rows.Add(Trim(ADOSeven.DBF.FieldAsString(iPpb, "Cd_prm")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "Ds_prm")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "Dt_fimvl")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "Dt_inval")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "St_reg")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "Tp_tab")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "Id_cli")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "Id_prm")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPpb, "Id_crm")))
                    End If
                    ADOSeven.DBF.RNext(iPpb)
                Loop

            End If

            Return dtRet
        Catch ex1 As Threading.ThreadAbortException
            Return New DataTable
        Catch ex As Exception
            Throw New Exception("Erro Buscaprdprcpb" & vbCrLf & ex.Message)
        Finally
            ' Closes ppb on every exit once a handle was obtained.
            If iPpb >= 0 Then
                ADOSeven.DBF.CloseDBF(iPpb)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the active lots in prv, meaning records whose cd_prd and nr_lote are non-blank and
    ''' whose st_reg is exactly "A". This comparison is not uppercased, so a lowercase "a" is
    ''' skipped. Qt_est is the only numeric column.
    ''' </summary>
    Public Shared Function BuscaPrdVenc() As DataTable
        Dim dtRet As DataTable = New DataTable()
        Dim iPrv As Integer = -1
        Try
            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoPrdvenc(dtRet)

            ' prdvenc.dbf under sPathDBFE is opened only when alias prv is not already in use.
            If ADOSeven.DBF.Used("prv", iPrv) = False Then
                ADOSeven.DBF.SvAbreArq(iPrv, "prv", Publicas.sPathDBFE & "prdvenc.dbf", Publicas.sPathDBF, False, False, False)
            End If

            If iPrv >= 0 Then
                ADOSeven.DBF.Index(iPrv, "prv1")

                ADOSeven.DBF.RFirst(iPrv)
                Do Until ADOSeven.DBF.EOF(iPrv)

                    If Trim(ADOSeven.DBF.FieldAsString(iPrv, "cd_prd")) <> String.Empty AndAlso Trim(ADOSeven.DBF.FieldAsString(iPrv, "nr_lote")) <> String.Empty AndAlso Trim(ADOSeven.DBF.FieldAsString(iPrv, "st_reg")) = "A" Then
                        ' Column order must follow ConstrucaoPrdvenc, and Dt_fab stays as trimmed
                        ' text.
                        dtRet.Rows.Add(Trim(ADOSeven.DBF.FieldAsString(iPrv, "Cd_prd")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPrv, "Cd_amd")),
                                       Convert.ToDecimal(ADOSeven.DBF.FieldAsString(iPrv, "Qt_est")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPrv, "Nr_lote")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPrv, "St_reg")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPrv, "Nr_nota")),
                                       Trim(ADOSeven.DBF.FieldAsString(iPrv, "Dt_fab")))

                    End If
                    ADOSeven.DBF.RNext(iPrv)
                Loop
            End If

            Return dtRet
        Catch ex As Exception
            ' Any failure, including an unreadable Qt_est, is rethrown as "Erro BuscaPrdVenc".
            Throw New Exception("Erro BuscaPrdVenc" & vbCrLf & ex.Message)
        Finally
            ' Closes prv on every exit once a handle was obtained.
            If iPrv >= 0 Then
                ADOSeven.DBF.CloseDBF(iPrv)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies every psi record in index psi1 order with no filter, not even on status or blank
    ''' codes. All 19 fields are passed as trimmed text, including qt_padrao.
    ''' </summary>
    Public Shared Function BuscaPsico() As DataTable
        Dim dtRet As DataTable = New DataTable
        Dim iPrdPsi As Integer = -1
        Try
            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ConstrucaoPrdpsi(dtRet)

            If ADOSeven.DBF.Used("psi", iPrdPsi) = False Then
                ' prdpsi.dbf is read from sPathDBF rather than sPathDBFE, and this is the only
                ' SvAbreArq call in the file that passes True as its fifth argument.
                ADOSeven.DBF.SvAbreArq(iPrdPsi, "psi", Publicas.sPathDBF & "prdpsi.dbf", Publicas.sPathDBF, False, True, False)

            End If

            If iPrdPsi >= 0 Then
                ADOSeven.DBF.Index(iPrdPsi, "psi1")

                ADOSeven.DBF.RFirst(iPrdPsi)

                Do Until ADOSeven.DBF.EOF(iPrdPsi)

                    dtRet.Rows.Add(Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "cd_prd")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "cd_prdms")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "cd_atrb1")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "cd_atrb2")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "cd_linpr")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "cd_dcb")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "ds_prd")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "ds_resum")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "ds_apresen")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "ds_substan")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "cd_tprec")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "tp_receita")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "lista")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "rel_prd")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "livro")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "st_reg")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "qt_padrao")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "rel_men")),
                               Trim(ADOSeven.DBF.FieldAsString(iPrdPsi, "id_sngpc")))

                    ' The advance is unconditional because every record reaches dtRet.
                    ADOSeven.DBF.RNext(iPrdPsi)
                Loop


            End If

            Return dtRet
        Catch ex As Exception
            ' Any failure is rethrown as "Erro BuscaPsico".
            Throw New Exception("Erro BuscaPsico" & vbCrLf & ex.Message)
        Finally
            ' Closes psi on every exit once a handle was obtained.
            If iPrdPsi >= 0 Then
                ADOSeven.DBF.CloseDBF(iPrdPsi)
            End If
        End Try
    End Function
End Class
