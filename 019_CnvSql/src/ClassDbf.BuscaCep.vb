' Reads records from DBF tables in the shared folder _sPath and copies them into DataTables, or
' into one delimited string for a single CEP lookup. Most methods follow the same sequence:
' VerificaPath, DBF.Iniciar, open the table into a work area if DBF.Used reports the alias as not
' in use, select an index tag, then walk from RFirst to EOF with RNext. A Finally block then
' closes the area when its number is non-negative. Column layouts come from the Construcao
' helpers, except in the CEP listing, which builds them inline. Error handling differs per method:
' some rethrow, some wrap the message, and some return Nothing or an empty table.
Imports System.IO
Imports Conexao.BraneRo
Imports Auxiliares.Publicas
Imports AlmeVik.Produto
Imports TorneRia.Padrao
Imports System.Windows.Forms
Imports TorneRia.Usuario

Partial Public Class ClassDbf

    ''' <summary>
    ''' Returns every record of TABCEP.dbf in CEP1 tag order as five string columns. If the work
    ''' area is not opened, the caller gets the table with columns but no rows. Exceptions are
    ''' rethrown to the caller.
    ''' </summary>
    Public Shared Function BuscaCep() As DataTable

        Dim nArea As Integer = 0


        Try

            ' The area starts at -1 so that Finally closes only an area that was actually opened.
            nArea = -1
            VerificaPath()

            BuscaCep = New DataTable

            BuscaCep.Columns.Add("NR_CEP")
            BuscaCep.Columns.Add("DS_END")
            BuscaCep.Columns.Add("DS_MUNIC")
            BuscaCep.Columns.Add("CD_UF")
            BuscaCep.Columns.Add("CD_MUNIC")

            DBF.Iniciar(_sPath)

            If Not DBF.Used("cep", nArea) Then
                DBF.SvAbreArq(nArea, "cep", _sPath & "TABCEP.dbf", _sPath, False, True, True)
            End If
            ' A negative area after the open attempt means the table is unavailable. The function
            ' then exits with the empty table that already has its columns.
            If nArea < 0 Then
                Exit Function
            End If

            DBF.Index(nArea, "CEP1")

            DBF.RFirst(nArea)

            Do While Not DBF.EOF(nArea)
                ' Columns added by name alone default to String, so every field is stored as the
                ' text FieldAsString returns, untrimmed.
                BuscaCep.Rows.Add(DBF.FieldAsString(nArea, "NR_CEP"), DBF.FieldAsString(nArea, "DS_END"), DBF.FieldAsString(nArea, "DS_MUNIC"), DBF.FieldAsString(nArea, "CD_UF"), DBF.FieldAsString(nArea, "CD_MUNIC"))
                DBF.RNext(nArea)
            Loop

        Catch thEx As System.Threading.ThreadAbortException
            Throw thEx
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on normal exit, on early Exit Function and on a rethrow, so the work area is
            ' released in every path.
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try

    End Function

    ''' <summary>
    ''' Looks up one CEP and returns "cep;endereco;municipio;uf;codmunic;S;" when the municipality
    ''' code test passes, or "cep;endereco;municipio;uf;;N;" when it fails. An empty input, a record
    ''' that is not found or any exception yields String.Empty.
    ''' </summary>
    Public Shared Function BuscaCep(sNroCep As String) As String
        Dim nArea As Integer = 0
        Dim bOK As Boolean = False
        Dim sRet As String = String.Empty

        Try
            If sNroCep <> String.Empty Then

                nArea = -1
                VerificaPath()

                DBF.Iniciar(_sPath)

                If Not DBF.Used("cep", nArea) Then
                    DBF.SvAbreArq(nArea, "cep", _sPath & "TABCEP.dbf", _sPath, False, True, True)
                End If
                If nArea >= 0 Then

                    DBF.Index(nArea, "CEP1")

                    ' The key is trimmed and left-padded to 8 characters so it has the same width
                    ' as the CEP1 key. For example, "1234" becomes an 8-character key before the
                    ' search.
                    bOK = DBF.Find(nArea, objSTR.PadL(Trim(sNroCep), 8), True, False)

                    If bOK Then
                        ' From here on bOK no longer means "record found". It decides the tail of
                        ' the result string. Any exception while evaluating the cd_munic test is
                        ' caught and counts as false.
                        Try
                            If Trim(DBF.FieldCampo(nArea, "cd_munic")) Then
                                bOK = True
                            Else
                                bOK = False
                            End If
                        Catch ex As Exception
                            bOK = False
                        End Try

                        ' Only the municipality name goes through SemAcento; the other fields are
                        ' copied as stored. Each field is followed by ";", so the string always
                        ' ends with a separator.
                        sRet = DBF.FieldAsString(nArea, "nr_cep") & ";" & DBF.FieldAsString(nArea, "ds_end") & ";" & objSTR.SemAcento(DBF.FieldAsString(nArea, "ds_munic")) & ";" & DBF.FieldAsString(nArea, "cd_uf") & ";"

                        If bOK Then
                            sRet = sRet & DBF.FieldAsString(nArea, "cd_munic") & ";S;"
                        Else
                            ' Without a usable municipality code that slot is left empty, giving
                            ' ";;N;" at the end.
                            sRet = sRet & ";N;"
                        End If
                    End If
                End If
            End If
            Return sRet
        Catch thEx As System.Threading.ThreadAbortException
            Return String.Empty
        Catch ex As Exception
            Return String.Empty
        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try

    End Function

    ''' <summary>
    ''' Reads a caller-named temporary DBF opened through AbreTMP with key expression "nr_vda;" and
    ''' tag "cli". When the file does not exist, it returns a table without columns, because
    ''' ConstrucaoC runs only inside the File.Exists branch.
    ''' </summary>
    Public Shared Function BuscaC(ByVal sArquivo As String) As DataTable
        Dim nArea As Integer = -1
        Dim oData As New Auxiliares.Data

        Try

            VerificaPath()

            BuscaC = New DataTable

            If File.Exists(_sPath & sArquivo) Then
                nArea = -1
                DBF.Iniciar(_sPath)
                ConstrucaoC(BuscaC)
                If Not DBF.Used("cli", nArea) Then
                    DBF.AbreTMP(nArea, "cli", _sPath & sArquivo, _sPath, "nr_vda;", "cli", "", False, True, True, False)
                End If
                If nArea < 0 Then
                    Exit Function
                End If
                DBF.RFirst(nArea)

                Do While Not DBF.EOF(nArea)

                    ' Rows.Add maps values by position, so these 21 values must stay in the order
                    ' of the columns ConstrucaoC creates. Text codes are trimmed, dt_emis is
                    ' converted through SToDT, and numeric and flag fields are left as raw text.
                    BuscaC.Rows.Add(DBF.FieldAsString(nArea, "cd_cli").Trim, DBF.FieldAsString(nArea, "cd_depn").Trim, DBF.FieldAsString(nArea, "cd_user").Trim, DBF.FieldAsString(nArea, "cd_emp").Trim, DBF.FieldAsString(nArea, "ds_obs").Trim, oData.SToDT(DBF.FieldAsString(nArea, "dt_emis")), DBF.FieldAsString(nArea, "hr_stamp"), DBF.FieldAsString(nArea, "id_acucli"), DBF.FieldAsString(nArea, "id_mark"), DBF.FieldAsString(nArea, "nr_aut").Trim,
                                          DBF.FieldAsString(nArea, "nr_tit").Trim, DBF.FieldAsString(nArea, "nr_vda").Trim,
                                          DBF.FieldAsString(nArea, "pc_dsc"), DBF.FieldAsString(nArea, "pc_dscx"), DBF.FieldAsString(nArea, "pc_pgtdp"), DBF.FieldAsString(nArea, "st_reg").Trim, DBF.FieldAsString(nArea, "tp_opcx").Trim, DBF.FieldAsString(nArea, "vl_doc"), DBF.FieldAsString(nArea, "cd_depn1").Trim, DBF.FieldAsString(nArea, "dt_venc1"),
                                          DBF.FieldAsString(nArea, "nr_titq").Trim)

                    DBF.RNext(nArea)
                Loop
            End If


        Catch ex As Exception

            ' The fresh table is assigned just before the rethrow, so the caller sees only the
            ' exception.
            BuscaC = New DataTable
            Throw ex
        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try
    End Function

    ''' <summary>
    ''' Scans prdest.dbf in pr21 order and returns at most one row: the first record whose trimmed
    ''' cd_clasfis equals sClassificacao exactly. The parameter itself is not trimmed, so
    ''' surrounding spaces in it prevent any match.
    ''' </summary>
    Public Shared Function buscaClasProd(sClassificacao As String) As DataTable

        Dim nAreaPr2 As Integer

        Dim sOrigem As String = String.Empty

        Try
            nAreaPr2 = -1
            VerificaPath()

            buscaClasProd = New DataTable

            DBF.Iniciar(_sPath)
            ConstrucaoClasProd(buscaClasProd)

            If Not DBF.Used("PR2", nAreaPr2) Then
                DBF.SvAbreArq(nAreaPr2, "pr2", _sPath & "prdest.dbf", _sPath, False, False, False)
            End If
            If nAreaPr2 < 0 Then
                Exit Function
            End If

            DBF.Index(nAreaPr2, "pr21")

            DBF.RFirst(nAreaPr2)

            Do While Not DBF.EOF(nAreaPr2)
                If Trim(DBF.FieldAsString(nAreaPr2, "cd_clasfis")) = sClassificacao Then

                    ' The origin falls back to "0" when the cd_orig test fails or when the trimmed
                    ' field is blank. For example, a stored "  " trims to "" and becomes "0".
                    If DBF.FieldCampo(nAreaPr2, "cd_orig") Then
                        sOrigem = DBF.FieldAsString(nAreaPr2, "cd_orig").Trim

                        If sOrigem = String.Empty Then
                            sOrigem = "0"
                        End If

                    Else
                        sOrigem = "0"
                    End If
                    buscaClasProd.Rows.Add(DBF.FieldAsString(nAreaPr2, "cd_clasfis"), DBF.FieldAsString(nAreaPr2, "cd_secao"), DBF.FieldAsString(nAreaPr2, "gr_fis"), DBF.FieldAsString(nAreaPr2, "cd_sittrib"), DBF.FieldAsString(nAreaPr2, "cd_mva"), DBF.FieldAsString(nAreaPr2, "vl_ipi"), sOrigem)
                    ' The scan stops at the first match, so later records with the same
                    ' classification are ignored.
                    Exit Do
                End If
                DBF.RNext(nAreaPr2)
            Loop

        Catch ex As Exception
            buscaClasProd = New DataTable
            Throw ex
        Finally
            If nAreaPr2 >= 0 Then DBF.CloseDBF(nAreaPr2)
        End Try

    End Function


    ''' <summary>
    ''' Returns every prdcod.dbf record that has both a non-blank cd_prd and a non-blank cd_cod, in
    ''' prc1 tag order.
    ''' </summary>
    Public Shared Function BuscaCodAlternativo() As DataTable

        Dim nArea As Integer
        ' The table is created before Try, so the early exit returns the table with its
        ' ConstrucaoCodAlt columns and no rows.
        BuscaCodAlternativo = New DataTable

        Try
            nArea = -1
            VerificaPath()

            DBF.Iniciar(_sPath)
            ConstrucaoCodAlt(BuscaCodAlternativo)

            If Not DBF.Used("prc", nArea) Then
                DBF.SvAbreArq(nArea, "prc", _sPath & "prdcod.dbf", _sPath, False, False, False)
            End If
            If nArea < 0 Then
                Exit Function
            End If

            DBF.Index(nArea, "prc1")
            DBF.RFirst(nArea)

            Do While Not DBF.EOF(nArea)

                If Trim(DBF.FieldAsString(nArea, "cd_prd")) <> String.Empty Then
                    If Trim(DBF.FieldAsString(nArea, "cd_cod")) <> String.Empty Then
                        BuscaCodAlternativo.Rows.Add(DBF.FieldAsString(nArea, "cd_prd"), DBF.FieldAsString(nArea, "cd_cod"), DBF.FieldAsString(nArea, "ds_cod"), DBF.FieldAsString(nArea, "cd_for"), DBF.FieldAsString(nArea, "st_reg"))
                    End If
                End If

                DBF.RNext(nArea)
            Loop

            Return BuscaCodAlternativo

        Catch thEx As System.Threading.ThreadAbortException
            Return New DataTable
        Catch ex As Exception
            ' Only the original message text is carried into the new exception, prefixed with the
            ' method name.
            Throw New Exception("Erro BuscaAlternativo" & vbCrLf & ex.Message)
        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try

    End Function

    ''' <summary>
    ''' Returns the installment plan rows of TABPARC.dbf. When the table cannot be opened, it
    ''' returns a table without columns, because ConstrucaoCrediario runs only after a successful
    ''' open.
    ''' </summary>
    Public Shared Function BuscaCrediario() As DataTable

        Dim nArea As Integer

        Try

            nArea = -1
            VerificaPath()

            DBF.Iniciar(_sPath)

            BuscaCrediario = New DataTable

            ' Any existing TABPARC.cdx is deleted before the table is opened, so the open never
            ' finds that index file already present.
            If File.Exists(_sPath & "TABPARC.cdx") Then
                File.Delete(_sPath & "TABPARC.cdx")
            End If

            ' Unlike the other methods, success here is judged from SvAbreArq's return value
            ' rather than from the area number.
            If Not DBF.SvAbreArq(nArea, "PARC", _sPath & "TABPARC.dbf", _sPath, False, False, False) Then
                Exit Function
            End If

            DBF.Index(nArea, "par1")

            DBF.RFirst(nArea)

            ConstrucaoCrediario(BuscaCrediario)

            Do While Not DBF.EOF(nArea)

                BuscaCrediario.Rows.Add(DBF.FieldAsString(nArea, "qt_tparc"), DBF.FieldAsString(nArea, "qt_perio"), DBF.FieldAsString(nArea, "qt_iparc"), DBF.FieldAsString(nArea, "pc_juros"), DBF.FieldAsString(nArea, "vl_minim"))
                DBF.RNext(nArea)
            Loop

        Catch ex As Exception
            ' Callers must handle Nothing, because every exception is swallowed here instead of
            ' rethrown.
            BuscaCrediario = Nothing
            Exit Function
        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try
    End Function

    ''' <summary>
    ''' Returns the pc_abc, tp_abc and id_abc rows of TABABC.dbf with the same open sequence as
    ''' BuscaCrediario. It also deletes the .cdx file first, returns a column-less table if the open
    ''' fails, and returns Nothing on any exception.
    ''' </summary>
    Public Shared Function BuscaCurvas() As DataTable

        Dim nArea As Integer

        Try

            nArea = -1
            VerificaPath()

            DBF.Iniciar(_sPath)

            BuscaCurvas = New DataTable

            If File.Exists(_sPath & "TABABC.cdx") Then
                File.Delete(_sPath & "TABABC.cdx")
            End If

            If Not DBF.SvAbreArq(nArea, "ABC1", _sPath & "TABABC.dbf", _sPath, False, False, False) Then
                Exit Function
            End If

            DBF.Index(nArea, "abc1")
            DBF.RFirst(nArea)

            ConstrucaoCurva(BuscaCurvas)

            Do While Not DBF.EOF(nArea)

                BuscaCurvas.Rows.Add(DBF.FieldAsString(nArea, "pc_abc"), DBF.FieldAsString(nArea, "tp_abc"), DBF.FieldAsString(nArea, "id_abc"))
                DBF.RNext(nArea)
            Loop

        Catch ex As Exception
            BuscaCurvas = Nothing
            Exit Function
        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try
    End Function

    ''' <summary>
    ''' Collects account records for one title and one client. Unlike its neighbours, it does not
    ''' call DBF.Iniciar before opening tabcta.dbf.
    ''' </summary>
    Public Shared Function BuscaDadosTabCta(sNroTit As String, sCodCliente As String) As DataTable

        Dim nAreaCta As Integer = -1
        Dim oDta As New Auxiliares.Data
        Dim bArqLibre As Boolean = False

        Try
            bArqLibre = False
            BuscaDadosTabCta = New DataTable
            ' The title is prefixed with "S" and the search key adds "R" in front. For example,
            ' "123" is compared with nr_tit as "S123" and sought with key "RS123".
            sNroTit = "S" & sNroTit
            VerificaPath()

            ' bArqLibre is always False at this point, so the open is always attempted.
            If Not bArqLibre Then bArqLibre = DBF.SvAbreArq(nAreaCta, "cta", _sPath & "tabcta.dbf", _sPath, False, True, False)

            If bArqLibre AndAlso nAreaCta >= 0 Then

                DBF.Index(nAreaCta, "cta1")
                DBF.RFirst(nAreaCta)

                ConstrucaoTabCta(BuscaDadosTabCta)

                If DBF.Find(nAreaCta, "R" & Trim(sNroTit), False, False) Then
                    ' Only the run of consecutive records after the found position is collected.
                    ' The loop stops at the first record whose trimmed nr_tit or cd_cli differs
                    ' from the requested pair.
                    Do While Not DBF.EOF(nAreaCta)
                        If Trim(sNroTit) <> DBF.FieldAsString(nAreaCta, "nr_tit").Trim Then
                            Exit Do
                        End If
                        If Trim(sCodCliente) <> DBF.FieldAsString(nAreaCta, "cd_cli").Trim Then
                            Exit Do
                        End If

                        BuscaDadosTabCta.Rows.Add(DBF.FieldAsString(nAreaCta, "cd_bco"), DBF.FieldAsString(nAreaCta, "cd_ccf"), DBF.FieldAsString(nAreaCta, "cd_emp"), DBF.FieldAsString(nAreaCta, "cd_baixa"), DBF.FieldAsString(nAreaCta, "id_dtfix"), DBF.FieldAsString(nAreaCta, "dt_pgant"), DBF.FieldAsString(nAreaCta, "dt_pgtit"), DBF.FieldAsString(nAreaCta, "dt_venc"), DBF.FieldAsString(nAreaCta, "dt_emis"), DBF.FieldAsString(nAreaCta, "ds_obs"), DBF.FieldAsString(nAreaCta, "hr_stamp"), DBF.FieldAsString(nAreaCta, "nr_docpg"), DBF.FieldAsString(nAreaCta, "nr_titbc"), DBF.FieldAsString(nAreaCta, "nr_tit"), DBF.FieldAsString(nAreaCta, "nr_parc"), DBF.FieldAsString(nAreaCta, "nr_paratu"), DBF.FieldAsString(nAreaCta, "nr_perio"), DBF.FieldAsString(nAreaCta, "st_reg"), DBF.FieldAsString(nAreaCta, "tp_cta"), DBF.FieldAsString(nAreaCta, "tp_pgt"), DBF.FieldAsString(nAreaCta, "tp_serv"), DBF.FieldAsString(nAreaCta, "vl_nmdsc"), DBF.FieldAsString(nAreaCta, "vl_nmmor"), DBF.FieldAsString(nAreaCta, "vl_nmmul"), DBF.FieldAsString(nAreaCta, "vl_nmtit"), DBF.FieldAsString(nAreaCta, "vl_pgt"), DBF.FieldAsString(nAreaCta, "cd_cli"), DBF.FieldAsString(nAreaCta, "nr_ped"), DBF.FieldAsString(nAreaCta, "vl_ped"), DBF.FieldAsString(nAreaCta, "cd_sld"))

                        DBF.RNext(nAreaCta)

                    Loop
                End If
            End If

        Catch ex As Exception

            BuscaDadosTabCta = New DataTable
            Throw ex

        Finally
            If nAreaCta >= 0 Then DBF.CloseDBF(nAreaCta)
        End Try

    End Function

    ''' <summary>
    ''' Returns the cd_modul, cd_aplic and cd_user rows of dbAccess.dbf for one user. An empty user
    ''' code returns the function's own column-less table, not dtAcess.
    ''' </summary>
    Public Shared Function BuscaDbAccess(sCdUsu As String) As DataTable

        Dim nArea As Integer
        Dim dtAcess As New DataTable

        Try

            nArea = -1

            BuscaDbAccess = New DataTable
            If sCdUsu = String.Empty Then
                Exit Function
            End If

            VerificaPath()
            DBF.Iniciar(_sPath)
            ConstrucaoDbAccess(dtAcess)
            If Not DBF.Used("ace", nArea) Then
                DBF.SvAbreArq(nArea, "ace", _sPath & "dbAccess.dbf", _sPath, False, False, False)
            End If

            If nArea >= 0 Then
                DBF.Index(nArea, "ace1")
                DBF.RFirst(nArea)
                ' Both the search key and each record's trimmed cd_user are padded to 5
                ' characters, so the comparison in the loop uses the same width as the Find key.
                sCdUsu = objSTR.PadL(sCdUsu, 5)
                If DBF.Find(nArea, sCdUsu, False, False) Then
                    Do While Not DBF.EOF(nArea)
                        ' The loop ends at the first record belonging to another user, so only the
                        ' contiguous block after the found position is returned.
                        If objSTR.PadL(Trim(DBF.FieldAsString(nArea, "cd_user")), 5) <> sCdUsu Then
                            Exit Do
                        End If

                        dtAcess.Rows.Add(DBF.FieldAsString(nArea, "cd_modul"), DBF.FieldAsString(nArea, "cd_aplic"), DBF.FieldAsString(nArea, "cd_user"))
                        DBF.RNext(nArea)
                    Loop
                End If
            End If
            Return dtAcess
        Catch ex As Exception
            Throw New Exception("Erro BuscaDbaccess" & vbCrLf & ex.Message)
        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try

    End Function

    ''' <summary>
    ''' With a user code, returns only the first record whose trimmed cd_user equals it. Without
    ''' one, returns every record with a non-blank cd_user, in usr1 order.
    ''' </summary>
    Public Shared Function BuscaDbUser(Optional sCdUsu As String = "") As DataTable


        Dim nArea As Integer
        Dim dtUser As New DataTable

        Try

            nArea = -1

            VerificaPath()

            DBF.Iniciar(_sPath)
            ConstrucaoDbUser(dtUser)
            If Not DBF.Used("usu", nArea) Then
                DBF.SvAbreArq(nArea, "usu", _sPath & "dbUser.dbf", _sPath, False, False, False)
            End If

            If nArea >= 0 Then

                If sCdUsu <> String.Empty Then
                    ' The result of this Find is not used. RFirst below moves to the first record,
                    ' so the scan always covers the whole table.
                    DBF.Find(nArea, "usu", True, False)
                End If

                DBF.Index(nArea, "usr1")

                DBF.RFirst(nArea)

                Do While Not DBF.EOF(nArea)

                    If sCdUsu <> String.Empty Then

                        If Trim(DBF.FieldAsString(nArea, "cd_user")) = sCdUsu Then
                            dtUser.Rows.Add(DBF.FieldAsString(nArea, "cd_senha"), DBF.FieldAsString(nArea, "cd_user"), DBF.FieldAsString(nArea, "cd_autori"), DBF.FieldAsString(nArea, "cd_autori2"), DBF.FieldAsString(nArea, "ds_fanta"), DBF.FieldAsString(nArea, "hr_stamp"), DBF.FieldAsString(nArea, "id_logon"), DBF.FieldAsString(nArea, "id_termcx"), DBF.FieldAsString(nArea, "dt_termcx"), DBF.FieldAsString(nArea, "Pc_Cms"), DBF.FieldAsString(nArea, "st_reg"), DBF.FieldAsString(nArea, "tp_fun"), DBF.FieldAsString(nArea, "cd_mat"))
                            ' Returning inside Try still runs Finally, so the area is closed after
                            ' the single match.
                            Return dtUser
                        End If
                    Else
                        If Trim(DBF.FieldAsString(nArea, "cd_user")) <> String.Empty Then
                            dtUser.Rows.Add(DBF.FieldAsString(nArea, "cd_senha"), DBF.FieldAsString(nArea, "cd_user"), DBF.FieldAsString(nArea, "cd_autori"), DBF.FieldAsString(nArea, "cd_autori2"), DBF.FieldAsString(nArea, "ds_fanta"), DBF.FieldAsString(nArea, "hr_stamp"), DBF.FieldAsString(nArea, "id_logon"), DBF.FieldAsString(nArea, "id_termcx"), DBF.FieldAsString(nArea, "dt_termcx"), DBF.FieldAsString(nArea, "Pc_Cms"), DBF.FieldAsString(nArea, "st_reg"), DBF.FieldAsString(nArea, "tp_fun"), DBF.FieldAsString(nArea, "cd_mat"))
                        End If
                    End If
                    DBF.RNext(nArea)
                Loop
            End If

            Return dtUser

        Catch thEx As System.Threading.ThreadAbortException
            ' A thread abort yields an empty table without the ConstrucaoDbUser columns.
            Return New DataTable
        Catch ex As Exception
            Throw New Exception("Erro Dbuser" & vbCrLf & ex.Message)

        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try
    End Function

    ''' <summary>
    ''' Reads a caller-named temporary DBF through AbreTMP with key "cd_depn;" and tag "ddpn".
    ''' Records with a blank cd_depn are skipped. A missing file returns a table without columns,
    ''' since ConstrucaoDependente runs only when the file exists.
    ''' </summary>
    Public Shared Function BuscaDep(ByVal sArquivo As String) As DataTable
        Dim nArea As Integer = -1


        Try

            VerificaPath()

            BuscaDep = New DataTable

            If File.Exists(_sPath & sArquivo) Then

                nArea = -1
                DBF.Iniciar(_sPath)
                ConstrucaoDependente(BuscaDep)
                If Not DBF.Used("dpn", nArea) Then
                    DBF.AbreTMP(nArea, "dpn", _sPath & sArquivo, _sPath, "cd_depn;", "ddpn", "", False, True, True, False)
                End If
                If nArea < 0 Then
                    Exit Function
                End If


                DBF.RFirst(nArea)

                Do While Not DBF.EOF(nArea)
                    If DBF.FieldAsString(nArea, "cd_depn").Trim <> String.Empty Then
                        BuscaDep.Rows.Add(DBF.FieldAsString(nArea, "cd_cli"), DBF.FieldAsString(nArea, "cd_depn"),
                                          DBF.FieldAsString(nArea, "ds_depn"), DBF.FieldAsString(nArea, "st_reg"), DBF.FieldAsString(nArea, "tp_depn"), DBF.FieldAsString(nArea, "vl_limcr"),
                                          DBF.FieldAsString(nArea, "vl_penpg"), DBF.FieldAsString(nArea, "hr_stamp"))
                    End If
                    DBF.RNext(nArea)
                Loop
            End If

        Catch ex As Exception
            ' As in BuscaC, the empty table is discarded by the rethrow that follows.
            BuscaDep = New DataTable
            Throw ex

        Finally
            If nArea >= 0 Then DBF.CloseDBF(nArea)
        End Try

    End Function


End Class
