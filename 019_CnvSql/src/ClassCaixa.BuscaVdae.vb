' Reads legacy DBF tables into DataTables: supplier-style records from Forbas.dbf, pending product
' orders from prdenc.dbf, and sale records from the current-day VDAPEDC.DBF or a per-store,
' per-date archive file. Every method follows one pattern. It sets the handle nArq to -1, builds
' the table's columns with a schema helper (ConstrucaoForbas, Prdenc, Vdapedc) and opens the file
' into nArq. It then walks the records with EOF and RNext, adding one row of string values per
' accepted record, and closes the handle in Finally when nArq is non-negative. Errors are rethrown
' as new exceptions that carry only the message plus a method tag, so the inner exception and its
' stack trace are not passed on.
Imports Conexao.ADOSeven
Imports System.IO
Partial Public Class ClassCaixa

    ''' <summary>
    ''' Keeps only records whose trimmed CD_INT is non-blank and whose trimmed TP_FOR is "O" in any
    ''' case. Rows.Add fills columns by position, so the order of these values must match the
    ''' columns ConstrucaoForbas creates.
    ''' </summary>
    Public Shared Function BuscaMedico() As DataTable
        Dim nArq As Integer
        Dim dt As DataTable

        Try

            If Not VerificaPath() Then
                Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaCxm")
            End If
            If Auxiliares.Publicas.drEmpresa Is Nothing Then
                Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaCxm")
            End If

            ' The -1 start lets Finally tell whether a handle was ever assigned, so a failure
            ' before opening closes nothing.
            nArq = -1
            dt = New DataTable
            Call ConstrucaoForbas(dt)

            ' If the "for" alias is already in use, the handle Used leaves in nArq is closed, and
            ' SvAbreArq then opens a fresh one.
            If DBF.Used("for", nArq) Then
                Call DBF.CloseDBF(nArq)
            End If

            ' When the open fails, the loop is skipped and an empty table with the Forbas columns
            ' is returned, without an exception. No RFirst is issued, so reading starts wherever
            ' the open positions the file.
            If DBF.SvAbreArq(nArq, "for", Auxiliares.Publicas.sPathDBF & "Forbas.dbf", Auxiliares.Publicas.sPathDBF, False, False, False) Then
                While Not DBF.EOF(nArq)

                    If DBF.FieldAsString(nArq, "CD_INT").Trim() <> String.Empty Then

                        If DBF.FieldAsString(nArq, "TP_FOR").Trim().ToUpper = "O" Then

                            dt.Rows.Add(DBF.FieldAsString(nArq, "cd_for"), DBF.FieldAsString(nArq, "cd_int"), DBF.FieldAsString(nArq, "cd_cfop"), _
                                            DBF.FieldAsString(nArq, "cd_mod"), DBF.FieldAsString(nArq, "cd_ser"), DBF.FieldAsString(nArq, "ds_bair"), DBF.FieldAsString(nArq, "ds_contt"), _
                                            DBF.FieldAsString(nArq, "ds_end"), DBF.FieldAsString(nArq, "ds_fanta"), DBF.FieldAsString(nArq, "ds_munic"), _
                                            DBF.FieldAsString(nArq, "ds_razsc"), DBF.FieldAsString(nArq, "id_estq"), DBF.FieldAsString(nArq, "id_emis"), DBF.FieldAsString(nArq, "id_ufemis"), _
                                            DBF.FieldAsString(nArq, "nr_cep"), DBF.FieldAsString(nArq, "nr_cgcpf"), DBF.FieldAsString(nArq, "nr_doc"), DBF.FieldAsString(nArq, "nr_fax"), _
                                            DBF.FieldAsString(nArq, "nr_fone"), DBF.FieldAsString(nArq, "pz_ent"), DBF.FieldAsString(nArq, "st_reg"), DBF.FieldAsString(nArq, "tp_for"), _
                                            DBF.FieldAsString(nArq, "cd_pre"), DBF.FieldAsString(nArq, "cd_ped"), DBF.FieldAsString(nArq, "cd_not"), DBF.FieldAsString(nArq, "cd_presys"), _
                                            DBF.FieldAsString(nArq, "cd_pedsys"), DBF.FieldAsString(nArq, "cd_notsys"), DBF.FieldAsString(nArq, "ds_compre"), DBF.FieldAsString(nArq, "ds_compede"), _
                                            DBF.FieldAsString(nArq, "ds_compedr"), DBF.FieldAsString(nArq, "ds_comnot"), DBF.FieldAsString(nArq, "nr_cel"), DBF.FieldAsString(nArq, "nr_ag"), _
                                            DBF.FieldAsString(nArq, "nr_cc"), DBF.FieldAsString(nArq, "ds_email"), DBF.FieldAsString(nArq, "ds_site"), DBF.FieldAsString(nArq, "cd_uf"), DBF.FieldAsString(nArq, "nr_bco"), DBF.FieldAsString(nArq, "hr_stamp"))
                        End If
                    End If
                    DBF.RNext(nArq)
                End While
            End If

        Catch ex As Exception
            Throw New Exception("BuscaMedico - " & vbNewLine & ex.Message)
        Finally
            ' Runs on success and on error, so the handle is released even when Rows.Add or a
            ' field read throws.
            If nArq >= 0 Then
                Call DBF.CloseDBF(nArq)
            End If
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' sDtFatat is compared as plain text with the trimmed dt_enc and dt_entr fields, so it must
    ''' use the same format as the stored dates. Unlike the other methods, this one does not check
    ''' the path or drEmpresa, and it opens the file from sPathDBFE.
    ''' </summary>
    Public Shared Function BuscaPrdEnc(ByVal sDtFatat As String) As DataTable

        Dim _dt As DataTable
        Dim nArq As Integer

        Try

            _dt = New DataTable
            nArq = -1

            ' When alias "pre" is already in use, the handle Used leaves in nArq is reused instead
            ' of reopened, and Finally still closes it. The return value of SvAbreArq is ignored;
            ' the nArq check below decides whether reading happens.
            If Not DBF.Used("pre", nArq) Then
                Call DBF.SvAbreArq(nArq, "pre", Auxiliares.Publicas.sPathDBFE & "prdenc.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            End If

            If nArq >= 0 Then
                Call Prdenc(_dt)

                ' A reused handle may be positioned anywhere, so the scan is restarted from the
                ' first record.
                DBF.RFirst(nArq)
                While Not DBF.EOF(nArq)
                    Dim append As Boolean

                    ' Three cases admit a record. Example with sDtFatat "20240110": dt_enc
                    ' "20240110" with blank dt_prev is included. dt_entr "20240110" with any
                    ' dt_prev other than "ENTR" is included. Either date matching with dt_prev
                    ' "ENTR" is included only when the quantities differ, so qt_enc 5 and qt_entr
                    ' 3 pass, while 5 and 5 do not.
                    If DBF.FieldAsString(nArq, "dt_enc").Trim = sDtFatat AndAlso DBF.FieldAsString(nArq, "dt_prev").Trim = String.Empty Then
                        append = True
                    ElseIf DBF.FieldAsString(nArq, "dt_entr").Trim = sDtFatat AndAlso DBF.FieldAsString(nArq, "dt_prev").Trim <> "ENTR" Then
                        append = True
                    Else

                        append = False

                        ' Only reached by records that failed both checks above. A matching date
                        ' therefore still counts here only when dt_prev is "ENTR".
                        If DBF.FieldAsString(nArq, "dt_enc").Trim = sDtFatat OrElse DBF.FieldAsString(nArq, "dt_entr").Trim = sDtFatat Then
                            If DBF.FieldAsString(nArq, "dt_prev").Trim = "ENTR" Then
                                ' A blank or non-numeric quantity makes Convert.ToDecimal throw,
                                ' which ends the whole call through the Catch, not just this
                                ' record.
                                If Convert.ToDecimal(DBF.FieldAsString(nArq, "qt_enc")) <> Convert.ToDecimal(DBF.FieldAsString(nArq, "qt_entr")) Then
                                    append = True
                                End If
                            End If
                        End If

                    End If

                    If append Then
                        _dt.Rows.Add(DBF.FieldAsString(nArq, "cd_prd"), DBF.FieldAsString(nArq, "cd_cli"), _
                                            DBF.FieldAsString(nArq, "qt_enc"), DBF.FieldAsString(nArq, "dt_enc"), DBF.FieldAsString(nArq, "st_reg"), DBF.FieldAsString(nArq, "nr_ped"), _
                                            DBF.FieldAsString(nArq, "qt_aten"), DBF.FieldAsString(nArq, "ds_obs"), DBF.FieldAsString(nArq, "qt_entr"), DBF.FieldAsString(nArq, "cd_user"), _
                                            DBF.FieldAsString(nArq, "nr_vda"), DBF.FieldAsString(nArq, "vl_vda"), DBF.FieldAsString(nArq, "dt_prev"), DBF.FieldAsString(nArq, "dt_emis"), _
                                            DBF.FieldAsString(nArq, "dt_entr"))
                    End If

                    DBF.RNext(nArq)
                End While
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaPrdenc")
        Finally
            If nArq >= 0 Then
                Call DBF.CloseDBF(nArq)
            End If
        End Try

        Return _dt
    End Function

    ''' <summary>
    ''' Compares sDtaVda with DTA_FATURAMENTO run through DToS. When they are equal, the current-day
    ''' VDAPEDC.DBF is read with index tag vd11. Otherwise an archive named from COD_LOJA and the
    ''' converted date is read with tag vdae1.
    ''' </summary>
    Public Shared Function BuscaVdae(ByVal sNroVda As String, ByVal sDtaVda As String) As DataTable
        Dim nArq As Integer
        Dim dt As DataTable
        Dim nTam As Integer
        Dim bTem As Boolean
        Dim sArq As String = String.Empty

        Try

            dt = New DataTable
            nArq = -1
            bTem = False

            If Not VerificaPath() Then
                Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaVda")
            End If
            If Auxiliares.Publicas.drEmpresa Is Nothing Then
                Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaVda")
            End If

            If _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))) = sDtaVda Then
                sArq = "VDAPEDC.DBF"
                bTem = DBF.SvAbreArq(nArq, "Vd1", Auxiliares.Publicas.sPathDBFE & sArq, Auxiliares.Publicas.sPathDBF, False, False, False)
            Else
                ' The archive name is "VDAE", then the store code, then a dot, with ConvData's
                ' result for sDtaVda used as the extension.
                sArq = "VDAE" & Auxiliares.Publicas.drEmpresa("COD_LOJA") & "." & _oData.ConvData(sDtaVda, "T"c)

                ' Any .cdx file with the archive's base name is deleted before AbreTMP opens the
                ' archive with key expression "Nr_vda;" and tag "Vdae".
                If File.Exists(Auxiliares.Publicas.sPathDBFE & Path.GetFileNameWithoutExtension(sArq) & ".cdx") Then
                    File.Delete(Auxiliares.Publicas.sPathDBFE & Path.GetFileNameWithoutExtension(sArq) & ".cdx")
                End If

                bTem = DBF.AbreTMP(nArq, "Vdae", Auxiliares.Publicas.sPathDBFE & sArq, Auxiliares.Publicas.sPathDBF, "Nr_vda;", "Vdae", "", False, True, False, True)
            End If

            ' The columns are built even when the open failed, so the caller then gets an empty
            ' table with the Vdapedc schema and no exception.
            Call Vdapedc(dt)

            If bTem Then
                ' Recomputes the same comparison as above so the index tag matches the file that
                ' was opened.
                If _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))) = sDtaVda Then
                    DBF.Index(nArq, "vd11")
                Else
                    DBF.Index(nArq, "vdae1")
                End If

                DBF.RFirst(nArq)
                ' The field width pads the search key on the left with spaces. For example, width
                ' 7 and "123" give "    123".
                nTam = DBF.LengthCampo(nArq, "nr_vda")
                ' An empty sale number skips the search and returns the whole file from the first
                ' record. Otherwise only the records of the matched sale number are returned, in
                ' index order.
                If sNroVda = String.Empty OrElse DBF.Find(nArq, Auxiliares.Publicas.objSTR.PadL(sNroVda, nTam, " "c), True, False) Then
                    ' The loop stops at the first record whose trimmed NR_VDA differs, so it
                    ' depends on the index keeping all records of one sale next to each other.
                    While Not DBF.EOF(nArq) AndAlso (sNroVda = String.Empty OrElse DBF.FieldAsString(nArq, "NR_VDA").Trim = sNroVda.Trim)
                        dt.Rows.Add(DBF.FieldAsString(nArq, "CD_CLI"), DBF.FieldAsString(nArq, "CD_DEPN"), DBF.FieldAsString(nArq, "CD_DEPN1"), DBF.FieldAsString(nArq, "CD_IRR"), DBF.FieldAsString(nArq, "CD_MAQ"), _
                                DBF.FieldAsString(nArq, "CD_NATF"), DBF.FieldAsString(nArq, "CD_TRANS"), DBF.FieldAsString(nArq, "CD_USER"), DBF.FieldAsString(nArq, "CD_USER2"), DBF.FieldAsString(nArq, "CD_USER3"), _
                                DBF.FieldAsString(nArq, "DT_EMIS"), DBF.FieldAsString(nArq, "HR_MOV"), DBF.FieldAsString(nArq, "HR_STAMP"), DBF.FieldAsString(nArq, "ID_ACUCLI"), DBF.FieldAsString(nArq, "ID_CLI"), DBF.FieldAsString(nArq, "NR_VDA"), _
                                DBF.FieldAsString(nArq, "NR_CGCPF"), DBF.FieldAsString(nArq, "PC_DSCF"), DBF.FieldAsString(nArq, "PC_DSC1"), DBF.FieldAsString(nArq, "PC_DSC2"), DBF.FieldAsString(nArq, "PC_DSC3"), DBF.FieldAsString(nArq, "PC_SERV"), _
                                DBF.FieldAsString(nArq, "ST_REG"), DBF.FieldAsString(nArq, "TP_PGT"), DBF.FieldAsString(nArq, "TP_OPCX"), DBF.FieldAsString(nArq, "VL_DSCCX"), DBF.FieldAsString(nArq, "VL_FRET"), DBF.FieldAsString(nArq, "VL_SEG"), _
                                DBF.FieldAsString(nArq, "VL_LIQ"), DBF.FieldAsString(nArq, "DT_ENT"), DBF.FieldAsString(nArq, "NR_ORD"), DBF.FieldAsString(nArq, "NR_SER"), DBF.FieldAsString(nArq, "NR_SSE"), DBF.FieldAsString(nArq, "NR_DAV"), _
                                DBF.FieldAsString(nArq, "NR_PVD"), DBF.FieldAsString(nArq, "CD_CCF"), DBF.FieldAsString(nArq, "DS_FANTA"))

                        DBF.RNext(nArq)
                    End While
                Else
                    ' A non-empty sale number that Find cannot locate becomes an error naming the
                    ' sale and file. The Catch then adds " - BuscaVda" to the message.
                    Throw New Exception("Não Foi Possível Achar a Venda " & sNroVda & " no Arquivo " & sArq)
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaVda")
        Finally
            If nArq >= 0 Then
                Call DBF.CloseDBF(nArq)
            End If
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Reads only the current-day VDAPEDC.DBF. A record is kept when NR_VDA is non-blank with a raw
    ''' length of exactly 7 and ST_REG matches sStatus in any case. An empty sCdUser3 or sDtEmis
    ''' turns off that filter; otherwise CD_USER3 must match in any case and DT_EMIS must match
    ''' exactly.
    ''' </summary>
    Public Shared Function BuscaVdaeStatus(ByVal sStatus As String, ByVal sDtEmis As String, ByVal sCdUser3 As String) As DataTable

        Dim nArq As Integer
        Dim _dt As DataTable
        Dim bRet As Boolean
        Dim sArq As String = String.Empty

        Try

            _dt = New DataTable
            nArq = -1
            bRet = False

            If Not VerificaPath() Then
                Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaVdae")
            End If
            If Auxiliares.Publicas.drEmpresa Is Nothing Then
                Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaVdae")
            End If

            ' A blank status is rejected up front because it could only match records with blank
            ' ST_REG.
            If sStatus = String.Empty Then
                Throw New Exception("Variável status com Valor Branco - BuscaVdae")
            End If

            sArq = "VDAPEDC.DBF"

            ' If the open fails, Vdapedc is never called, so the returned table has no columns at
            ' all, unlike in BuscaVdae.
            If DBF.SvAbreArq(nArq, "Vd1", Auxiliares.Publicas.sPathDBFE & sArq, Auxiliares.Publicas.sPathDBF, False, True, False) Then

                Call Vdapedc(_dt)

                DBF.Index(nArq, "vd11")

                DBF.RFirst(nArq)

                While Not DBF.EOF(nArq)

                    ' The length test uses the untrimmed field value, so it depends on the width
                    ' FieldAsString returns.
                    If DBF.FieldAsString(nArq, "NR_VDA").Trim <> String.Empty AndAlso DBF.FieldAsString(nArq, "NR_VDA").Length = 7 Then
                        If DBF.FieldAsString(nArq, "ST_REG").Trim.ToUpper = sStatus.ToUpper Then
                            ' A Nothing sCdUser3 throws here, and the Catch reports it with the
                            ' "BuscaVda-Status" tag.
                            If sCdUser3.ToUpper <> String.Empty Then
                                bRet = (DBF.FieldAsString(nArq, "CD_USER3").Trim.ToUpper = sCdUser3.ToUpper)
                            Else
                                bRet = True
                            End If

                            If bRet Then
                                If sDtEmis <> String.Empty Then
                                    ' Trimmed DT_EMIS is compared as text, so sDtEmis must use the
                                    ' stored date format.
                                    bRet = (DBF.FieldAsString(nArq, "DT_EMIS").Trim = sDtEmis)
                                Else
                                    bRet = True
                                End If

                                If bRet Then
                                    _dt.Rows.Add(DBF.FieldAsString(nArq, "CD_CLI"), DBF.FieldAsString(nArq, "CD_DEPN"), DBF.FieldAsString(nArq, "CD_DEPN1"), DBF.FieldAsString(nArq, "CD_IRR"), DBF.FieldAsString(nArq, "CD_MAQ"), DBF.FieldAsString(nArq, "CD_NATF"), _
                                                  DBF.FieldAsString(nArq, "CD_TRANS"), DBF.FieldAsString(nArq, "CD_USER"), DBF.FieldAsString(nArq, "CD_USER2"), DBF.FieldAsString(nArq, "CD_USER3"), _
                                                  DBF.FieldAsString(nArq, "DT_EMIS"), DBF.FieldAsString(nArq, "HR_MOV"), DBF.FieldAsString(nArq, "HR_STAMP"), DBF.FieldAsString(nArq, "ID_ACUCLI"), DBF.FieldAsString(nArq, "ID_CLI"), _
                                                  DBF.FieldAsString(nArq, "NR_VDA"), DBF.FieldAsString(nArq, "NR_CGCPF"), DBF.FieldAsString(nArq, "PC_DSCF"), DBF.FieldAsString(nArq, "PC_DSC1"), DBF.FieldAsString(nArq, "PC_DSC2"), _
                                                  DBF.FieldAsString(nArq, "PC_DSC3"), DBF.FieldAsString(nArq, "PC_SERV"), DBF.FieldAsString(nArq, "ST_REG"), DBF.FieldAsString(nArq, "TP_PGT"), DBF.FieldAsString(nArq, "TP_OPCX"), _
                                                  DBF.FieldAsString(nArq, "VL_DSCCX"), DBF.FieldAsString(nArq, "VL_FRET"), DBF.FieldAsString(nArq, "VL_SEG"), DBF.FieldAsString(nArq, "VL_LIQ"), DBF.FieldAsString(nArq, "DT_ENT"), _
                                                  DBF.FieldAsString(nArq, "NR_ORD"), DBF.FieldAsString(nArq, "NR_SER"), DBF.FieldAsString(nArq, "NR_SSE"), DBF.FieldAsString(nArq, "NR_DAV"), DBF.FieldAsString(nArq, "NR_PVD"), DBF.FieldAsString(nArq, "CD_CCF"), DBF.FieldAsString(nArq, "DS_FANTA"))
                                End If
                            End If
                        End If
                    End If

                    DBF.RNext(nArq)

                End While
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaVda-Status")
        Finally
            If nArq >= 0 Then
                Call DBF.CloseDBF(nArq)
            End If
        End Try

        Return _dt

    End Function

End Class
