' Reads dBase-style tables through ADOSeven.DBF and copies their records into DataTables, or into
' one DataRow, whose column layouts come from the Construcao/Contrucao helper routines. Most
' methods follow the same sequence: VerificaPath, then usually ADOSeven.DBF.Iniciar with _sPath,
' then building the layout, then getting a handle either from Used or from SvAbreArq. After that
' comes selecting an index tag, walking records with EOF/RNext and reading every field as text
' with FieldAsString. Handles start at -1 so the Finally blocks close only a handle that was
' actually obtained. The methods differ in what a failure yields: some rethrow a wrapped
' exception, others return Nothing or a table with no columns.
Imports System.IO
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Almevik

Partial Public Class ClassDbf
#Region "Funções que retornam um DataTable"

    ''' <summary>
    ''' Função que retorna a TabCta em um DataTable DT-26-02-2015
    ''' </summary>
    ''' <returns>DataTable com as colunas padrões de TabCta </returns>
    Public Shared Function BuscaTabCta(sData As String) As DataTable

        Dim xTab As DataTable
        ' -1 means "no file open"; SvAbreArq fills it by reference, and the Finally block closes
        ' the file only when it became zero or more.
        Dim intTab As Integer = -1
        Dim fResp As Boolean
        Dim fContem As Boolean

        ' objData supplies SToD, which turns both the dt_emis text and sData into values that can
        ' be compared with >=.
        Dim objData As New Data

        Try
            ' fResp is only ever set by the open below, so the open at the next step is always
            ' attempted.
            fResp = False
            fContem = False
            xTab = New DataTable
            ' VerificaPath runs before sPathDBF is concatenated into the file name, so the path
            ' variable is ready when SvAbreArq needs it.
            VerificaPath()
            If (Not fResp) Then
                ' SvAbreArq takes the handle by reference, an alias, the full file name, the
                ' directory and three flags, and reports success as a Boolean.
                fResp = ADOSeven.DBF.SvAbreArq(intTab, "cta", sPathDBF & "tabcta.dbf",
                                               sPathDBF, False, True, False)
            End If


            ' If the open fails, ConstrucaoTabCta is never called, so the caller receives a
            ' DataTable with no columns and no rows rather than an exception.
            If (fResp AndAlso intTab >= 0) Then
                ' The tag "cta1" fixes the order in which RFirst and RNext visit records, which
                ' becomes the row order of xTab.
                ADOSeven.DBF.Index(intTab, "cta1")
                ADOSeven.DBF.RFirst(intTab)
                ConstrucaoTabCta(xTab)

                Do While Not ADOSeven.DBF.EOF(intTab)
                    ' A record is kept when its dt_emis converts to a value on or after sData;
                    ' otherwise it is kept only when sData is empty.
                    If objData.SToD(ADOSeven.DBF.FieldAsString(intTab, "dt_emis")) >= objData.SToD(sData) Then
                        fContem = True
                    Else
                        ' With sData empty, every record whose date test failed is still accepted,
                        ' so an empty sData returns the whole file, as long as SToD accepts the
                        ' empty string.
                        If sData = String.Empty Then
                            fContem = True
                        Else
                            fContem = False
                        End If
                    End If

                    If fContem Then
                        ' Rows.Add assigns values by position, so these 30 fields must stay in the
                        ' same order and count as the columns ConstrucaoTabCta creates; a longer
                        ' list makes Rows.Add throw.
                        xTab.Rows.Add(ADOSeven.DBF.FieldAsString(intTab, "cd_bco"),
                                      ADOSeven.DBF.FieldAsString(intTab, "cd_ccf"),
                                      ADOSeven.DBF.FieldAsString(intTab, "cd_emp"),
                                      ADOSeven.DBF.FieldAsString(intTab, "cd_baixa"),
                                      ADOSeven.DBF.FieldAsString(intTab, "id_dtfix"),
                                      ADOSeven.DBF.FieldAsString(intTab, "dt_pgant"),
                                      ADOSeven.DBF.FieldAsString(intTab, "dt_pgtit"),
                                      ADOSeven.DBF.FieldAsString(intTab, "dt_venc"),
                                      ADOSeven.DBF.FieldAsString(intTab, "dt_emis"),
                                      ADOSeven.DBF.FieldAsString(intTab, "ds_obs"),
                                      ADOSeven.DBF.FieldAsString(intTab, "hr_stamp"),
                                      ADOSeven.DBF.FieldAsString(intTab, "nr_docpg"),
                                      ADOSeven.DBF.FieldAsString(intTab, "nr_titbc"),
                                      ADOSeven.DBF.FieldAsString(intTab, "nr_tit"),
                                      ADOSeven.DBF.FieldAsString(intTab, "nr_parc"),
                                      ADOSeven.DBF.FieldAsString(intTab, "nr_paratu"),
                                      ADOSeven.DBF.FieldAsString(intTab, "nr_perio"),
                                      ADOSeven.DBF.FieldAsString(intTab, "st_reg"),
                                      ADOSeven.DBF.FieldAsString(intTab, "tp_cta"),
                                      ADOSeven.DBF.FieldAsString(intTab, "tp_pgt"),
                                      ADOSeven.DBF.FieldAsString(intTab, "tp_serv"),
                                      ADOSeven.DBF.FieldAsString(intTab, "vl_nmdsc"),
                                      ADOSeven.DBF.FieldAsString(intTab, "vl_nmmor"),
                                      ADOSeven.DBF.FieldAsString(intTab, "vl_nmmul"),
                                      ADOSeven.DBF.FieldAsString(intTab, "vl_nmtit"),
                                      ADOSeven.DBF.FieldAsString(intTab, "vl_pgt"),
                                      ADOSeven.DBF.FieldAsString(intTab, "cd_cli"),
                                      ADOSeven.DBF.FieldAsString(intTab, "nr_ped"),
                                      ADOSeven.DBF.FieldAsString(intTab, "vl_ped"),
                                      ADOSeven.DBF.FieldAsString(intTab, "cd_sld"))
                    End If

                    ' Advancing the record pointer on every pass, kept or not, is what lets EOF
                    ' eventually end the loop.
                    ADOSeven.DBF.RNext(intTab)
                Loop
            End If


            ' The Finally block runs before the caller receives xTab, so the file is already
            ' closed when the table is used.
            Return xTab

        Catch ex As Exception
            xTab = New DataTable
            ' The exception reaches the caller after the Finally block has closed the file; VB's
            ' Throw ex restarts the stack trace at this line.
            Throw ex

        Finally
            If intTab >= 0 Then
                ADOSeven.DBF.CloseDBF(intTab)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Função que retorna a TabDiv em um DataTable
    ''' </summary>
    ''' <param name="sCdTab">Código da tabela</param>
    ''' <param name="sTbTab">Aqui você informa quais você deseja buscar</param>
    ''' <returns>DataTable com as colunas padrões de TabDiv </returns>
    Public Shared Function BuscaTabdiv(sCdTab As String, sTbTab As String) As DataTable


        'Declaração das variáveis
        Dim TblDiv As New DataTable
        ' The value 0 is replaced by -1 inside the Try before any file work, so the Finally test
        ' behaves as in the other methods.
        Dim intTab As Integer = 0

        Try
            intTab = -1
            ' Continua is recomputed for every record and decides whether that record becomes a
            ' row.
            Dim Continua As Boolean = False

            VerificaPath()
            ' Iniciar is given _sPath before the alias lookup and the open that follow.
            ADOSeven.DBF.Iniciar(_sPath)

            ' Constrói o layout da tabela TabDiv
            ConstrucaoTabdiv(TblDiv)

            ' When Used reports the alias "tbd" as already open, its handle is used as is; the
            ' Finally block closes that handle whether it came from Used or from SvAbreArq.
            If Not ADOSeven.DBF.Used("tbd", intTab) Then
                ADOSeven.DBF.SvAbreArq(intTab, "tbd", sPathDBF + "tabdiv.dbf", sPathDBF,
                               False, False, False)
            End If

            ' The open's Boolean result is not kept; only a handle of zero or more lets the scan
            ' run, otherwise the table is returned with its columns but no rows.
            If (intTab >= 0) Then
                ADOSeven.DBF.Index(intTab, "tbd1")
                ADOSeven.DBF.RFirst(intTab)

                Do While Not (ADOSeven.DBF.EOF(intTab))
                    Continua = False
                    ' The filter has four cases: both arguments filled means both fields must
                    ' match, one filled means only that field is compared, and both empty accepts
                    ' every record.
                    If sCdTab <> String.Empty AndAlso sTbTab <> String.Empty Then
                        ' nos dois
                        If Trim(ADOSeven.DBF.FieldAsString(intTab, "cd_tab")).ToUpper = Trim(sCdTab).ToUpper AndAlso
                           Trim(ADOSeven.DBF.FieldAsString(intTab, "tp_tab")).ToUpper = Trim(sTbTab).ToUpper Then
                            ' Both sides are trimmed and upper-cased, so sCdTab " ab " matches a
                            ' stored cd_tab of "AB".
                            Continua = True
                        End If
                    Else
                        ' In VB a Nothing string compares equal to String.Empty, so a Nothing
                        ' argument falls into the same branch as an empty one.
                        If sCdTab <> String.Empty Then
                            ' só o codigo
                            If Trim(ADOSeven.DBF.FieldAsString(intTab, "cd_tab")).ToUpper = Trim(sCdTab).ToUpper Then
                                Continua = True
                            End If
                        Else
                            If sTbTab <> String.Empty Then
                                ' só o tipo
                                If Trim(ADOSeven.DBF.FieldAsString(intTab, "tp_tab")).ToUpper = Trim(sTbTab).ToUpper Then
                                    Continua = True
                                End If
                            Else
                                ' tudo
                                Continua = True
                            End If
                        End If
                    End If

                    If Continua Then
                        ' Se chegou até aqui é porque deve retorná-lo
                        TblDiv.Rows.Add(ADOSeven.DBF.FieldAsString(intTab, "cd_aux1"),
                                        ADOSeven.DBF.FieldAsString(intTab, "cd_aux2"),
                                        ADOSeven.DBF.FieldAsString(intTab, "cd_tab"),
                                        ADOSeven.DBF.FieldAsString(intTab, "ds_tab"),
                                        ADOSeven.DBF.FieldAsString(intTab, "tp_tab"))
                    End If

                    ' The pointer moves on for matching and non-matching records alike; without it
                    ' the loop would never reach EOF.
                    ADOSeven.DBF.RNext(intTab)
                Loop
            End If

            Return TblDiv

        Catch eThr As Threading.ThreadAbortException
            ' On .NET Framework a ThreadAbortException is raised again by the runtime at the end
            ' of this handler unless the abort is reset, so the caller may not receive this value.
            Return New DataTable
        Catch ex As Exception
            ' Only the message text is carried into the new exception, prefixed with the method
            ' name; the original exception is not attached as InnerException.
            Throw New Exception("BuscaTabDiv-" & vbNewLine & ex.Message)
        Finally
            If intTab >= 0 Then
                ADOSeven.DBF.CloseDBF(intTab)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Função que retorna a TktMsg em um DataTable
    ''' </summary>
    ''' <returns>DataTable com as colunas padrões de TktMsg </returns>
    Public Shared Function BuscaTktMsg() As DataTable

        'Declaração das variáveis
        Dim TblTKT As DataTable
        ' -1 marks the handle as not obtained, so the Finally block skips CloseDBF when neither
        ' Used nor SvAbreArq supplied one.
        Dim intTKT As Integer = -1

        Try
            TblTKT = New DataTable
            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)

            ' Constrói o layout da tabela TKTMSG
            ConstrucaoTktMsg(TblTKT)

            ' The file name comes from sPathDBFE while the directory argument is sPathDBF, the
            ' same pairing used by Contas, DadosBanco and empbas.
            If Not ADOSeven.DBF.Used("tkt", intTKT) Then
                ADOSeven.DBF.SvAbreArq(intTKT, "tkt", sPathDBFE + "TKTMSG.dbf", sPathDBF,
                               False, False, False)
            End If


            If (intTKT >= 0) Then
                ' No RFirst follows Index here, so the scan starts at whatever record is current
                ' once the tag "tkt1" is selected.
                ADOSeven.DBF.Index(intTKT, "tkt1")

                Do While Not ADOSeven.DBF.EOF(intTKT)
                    ' Three values are added by position, in the column order defined by
                    ' ConstrucaoTktMsg.
                    TblTKT.Rows.Add(ADOSeven.DBF.FieldAsString(intTKT, "tp_tkt"),
                                    ADOSeven.DBF.FieldAsString(intTKT, "nr_lin"),
                                    ADOSeven.DBF.FieldAsString(intTKT, "ds_mens"))
                    ADOSeven.DBF.RNext(intTKT)
                Loop
            End If

            Return TblTKT

        Catch ex As Exception
            ' Any failure produces Nothing instead of an exception, so callers must test for
            ' Nothing as well as for an empty table.
            TblTKT = Nothing
            Return TblTKT
        Finally
            If intTKT >= 0 Then ADOSeven.DBF.CloseDBF(intTKT)
        End Try

    End Function

    ''' <summary>
    ''' Função que retorna a VenCom em um DataTable
    ''' </summary>
    ''' <returns>DataTable com as colunas padrões de VenCom</returns>
    Public Shared Function BuscaVenCom() As DataTable

        Dim intVCO As Integer
        Dim TblVCO As DataTable

        Try
            intVCO = -1
            Dim fJaAberto As Boolean = False
            TblVCO = New DataTable

            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ' Used returns whether the alias "VCO" is open and sets intVCO by reference.
            fJaAberto = ADOSeven.DBF.Used("VCO", intVCO)

            ' The layout is built before the open, so even when no handle is obtained the returned
            ' table has its four columns.
            ConstrucaoVencom(TblVCO)

            ' When Used reports the alias VCO as open, SvAbreArq is skipped and intVCO holds the
            ' handle Used returned.
            If Not fJaAberto Then
                fJaAberto = ADOSeven.DBF.SvAbreArq(intVCO, "VCO", sPathDBF & "venCom.dbf", sPathDBF, False, False, False)
            End If

            If (intVCO >= 0) Then
                ' "Vco1" sets the record order; RFirst then starts from the first record in that
                ' order.
                ADOSeven.DBF.Index(intVCO, "Vco1")
                ADOSeven.DBF.RFirst(intVCO)
                Do While Not (ADOSeven.DBF.EOF(intVCO))
                    ' The four values map positionally onto the columns created by
                    ' ConstrucaoVencom.
                    TblVCO.Rows.Add(ADOSeven.DBF.FieldAsString(intVCO, "Gr_com_p"),
                                 ADOSeven.DBF.FieldAsString(intVCO, "Gr_com_v"),
                                 ADOSeven.DBF.FieldAsString(intVCO, "Pc_com"),
                                 ADOSeven.DBF.FieldAsString(intVCO, "Pc_vend"))
                    ADOSeven.DBF.RNext(intVCO)
                Loop
            End If

            Return TblVCO

        Catch ex As Exception
            ' Errors are rethrown with a method prefix and the original message; the Finally block
            ' still closes the handle first.
            Throw New Exception("Erro BuscaVenCom" & vbNewLine & ex.Message)
        Finally
            If intVCO >= 0 Then
                ADOSeven.DBF.CloseDBF(intVCO)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Função que retorna as contas de um banco em um DataTable
    ''' </summary>
    ''' <param name="CodBco"></param>
    ''' <returns>DataTable com as colunas padrões de TabCtBco </returns>
    Public Shared Function Contas(CodBco As String) As DataTable


        Dim intBCO As Integer
        Dim TblCtBco As DataTable

        Try
            intBCO = -1
            TblCtBco = New DataTable
            VerificaPath()
            ' Iniciar is called before the index file is deleted and the table opened below.
            ADOSeven.DBF.Iniciar(_sPath)

            'apaga o arquivo

            If IO.File.Exists(sPathDBFE + "TABCTBCO.cdx") Then
                ' Any existing TABCTBCO.cdx compound index is deleted before the table is opened;
                ' tag "cto1" is then selected on the newly opened handle.
                IO.File.Delete(sPathDBFE + "TABCTBCO.cdx")
            End If

            ' The alias passed here, "cto1", is the same text as the index tag selected on the
            ' next line.
            If ADOSeven.DBF.SvAbreArq(intBCO, "cto1", sPathDBFE + "TABCTBCO.dbf", sPathDBF, False, True, False) Then
                ADOSeven.DBF.Index(intBCO, "cto1")
                ADOSeven.DBF.RFirst(intBCO)

                ' Verifica se existe o Banco correspondente
                '==========================================
                If ADOSeven.DBF.Find(intBCO, CodBco, False, False) Then

                    ' Constrói o layout da tabela TabCtBco
                    '=======================================
                    ContrucaoContasBco(TblCtBco)

                    ' The loop runs from the record Find positioned on and stops at end of file or
                    ' at the first record whose cd_bco differs from CodBco.
                    Do While Not ADOSeven.DBF.EOF(intBCO) AndAlso
                             Trim(ADOSeven.DBF.FieldAsString(intBCO, "cd_bco")) = Trim(CodBco)

                        ' Twenty-three values are added by position and must match
                        ' ContrucaoContasBco's column order.
                        TblCtBco.Rows.Add(ADOSeven.DBF.FieldAsString(intBCO, "cd_bco"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_agen"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "dg_agen"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_moda"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_cta"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "dg_conta"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_cart"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "cd_uf"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "cd_bair"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "ds_compl"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "ds_end"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "ds_munic"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_cep"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_fone"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_fax"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "st_reg"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "ds_email"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "ds_contt"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "vl_sld"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "cd_sld"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "nr_dias"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "vl_ini"),
                                            ADOSeven.DBF.FieldAsString(intBCO, "dt_ini"))

                        ' RNext moves to the next record so the while condition can test its
                        ' cd_bco.
                        ADOSeven.DBF.RNext(intBCO)

                    Loop
                Else
                    ' When Find fails, Exit Try jumps past the Try, the Finally closes the file
                    ' and the final Return hands back a table with no columns, because
                    ' ContrucaoContasBco was never reached.
                    Exit Try
                End If
            End If

            Return TblCtBco

        Catch ex As Exception
            ' Callers can therefore see three outcomes: a filled table, a table with no columns
            ' when the bank was not found or the open failed, and Nothing after an exception.
            TblCtBco = Nothing
            Return TblCtBco
        Finally
            If intBCO >= 0 Then
                ADOSeven.DBF.CloseDBF(intBCO)
            End If
        End Try

        ' Reached only through Exit Try; TblCtBco at this point is the column-less table created
        ' at the start.
        Return TblCtBco
    End Function

    ''' <summary>
    ''' Função que retorna os dados do banco em um datatable
    ''' </summary>
    ''' <param name="CodBco"></param>
    ''' <returns>DataTable com as colunas padrões busca banco </returns>
    Public Shared Function DadosBanco(CodBco As String, stReg As String) As DataTable

        Dim intBCO As Integer
        Dim intCDT As Integer
        Dim TblBco As DataTable

        Try
            intBCO = -1
            intCDT = -1
            Dim ok As Boolean = False
            TblBco = New DataTable

            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)

            ' The .cdx files of both CLIBAS and CLIDET are deleted before their tables are opened
            ' with tags "cbs1" and "cdt1".
            If IO.File.Exists(sPathDBFE + "CLIBAS.cdx") Then
                IO.File.Delete(sPathDBFE + "CLIBAS.cdx")
            End If

            If IO.File.Exists(sPathDBFE + "CLIDET.cdx") Then
                IO.File.Delete(sPathDBFE + "CLIDET.cdx")
            End If

            ' Each handle is checked on its own in Finally, so if only one of the two opens
            ' succeeds, that one is still closed.
            Dim fAbriuBco As Boolean = ADOSeven.DBF.SvAbreArq(intBCO, "cbs", sPathDBFE + "CLIBAS.dbf", sPathDBF, False, True, False)
            ok = ADOSeven.DBF.SvAbreArq(intCDT, "cdt", sPathDBFE + "CLIDET.dbf", sPathDBF, False, True, False)

            ' Both files must open for any row to be produced; otherwise Exit Try leads to the
            ' final Return with a table that has no columns.
            If fAbriuBco AndAlso ok Then
                ADOSeven.DBF.Index(intBCO, "cbs1")
                ADOSeven.DBF.Index(intCDT, "cdt1")
                ADOSeven.DBF.RFirst(intBCO)
                ADOSeven.DBF.RFirst(intCDT)

                ' Posiciona no Banco correspondente
                '==========================================
                ADOSeven.DBF.Find(intBCO, stReg & "CA0" & CodBco, True, False)
                ' The search key joins stReg, the literal "CA0" and CodBco; for stReg "A" and
                ' CodBco "001" it is "ACA0001", and the same key is looked up in both files.
                ok = ADOSeven.DBF.Find(intCDT, stReg & "CA0" & CodBco, True, False)

                ConstrucaoDadosBco(TblBco)

                ' One row is added whatever Find returned, with values read from the record each
                ' handle is on: eight fields from CLIBAS and three from CLIDET, in
                ' ConstrucaoDadosBco's column order.
                TblBco.Rows.Add(ADOSeven.DBF.FieldAsString(intBCO, "cd_cli"),
                                ADOSeven.DBF.FieldAsString(intBCO, "cd_uf"),
                                ADOSeven.DBF.FieldAsString(intBCO, "ds_bair"),
                                ADOSeven.DBF.FieldAsString(intBCO, "ds_compl"),
                                ADOSeven.DBF.FieldAsString(intBCO, "ds_end"),
                                ADOSeven.DBF.FieldAsString(intBCO, "ds_munic"),
                                ADOSeven.DBF.FieldAsString(intBCO, "nr_cep"),
                                ADOSeven.DBF.FieldAsString(intBCO, "nr_doc2"),
                                ADOSeven.DBF.FieldAsString(intCDT, "ds_contt"),
                                ADOSeven.DBF.FieldAsString(intCDT, "nr_fone"),
                                ADOSeven.DBF.FieldAsString(intCDT, "tp_cli"))
            Else
                Exit Try
            End If


            Return TblBco

        Catch ex As Exception
            ' An exception yields Nothing, which callers have to tell apart from the column-less
            ' table returned when an open fails.
            TblBco = Nothing
            Return TblBco
        Finally
            If intBCO >= 0 Then
                ADOSeven.DBF.CloseDBF(intBCO)
            End If

            If intCDT >= 0 Then
                ADOSeven.DBF.CloseDBF(intCDT)
            End If
        End Try

        Return TblBco
    End Function

    ''' <summary>
    ''' Busca os dados da loja
    ''' </summary>
    ''' <param name="sCodcli">Codigo do cliente dba loja</param>
    ''' <param name="sTipo">tipo de contrução a ser feita em dodos, soa nao fazer nada</param>
    ''' <returns>retorna o datarow com os dados da loja</returns>
    Public Shared Function DadosLoja(sCodcli As String, sTipo As String) As DataRow

        Dim intExe As Integer = 0
        Dim intMap As Integer = 0
        Dim tabela As New DataTable

        Try
            ' Assigning to the function name sets the default return value; every path below
            ' either returns explicitly or throws.
            DadosLoja = Nothing
            intExe = -1
            intMap = -1
            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)

            ' The padded code is compared exactly, without Trim, with cd_cli in both files, so it
            ' must have the same width and fill as the stored values.
            sCodcli = objSTR.PadL(sCodcli, 7, " "c)

            ' The layout is built before any file is opened, and the rows added later must match
            ' its column order.
            ContrucaoCliente(tabela)

            ' Each alias is either reused through Used or opened here; no Index or RFirst is
            ' called, so both scans begin at whatever record is current.
            If Not ADOSeven.DBF.Used("CBS", intExe) Then
                ADOSeven.DBF.SvAbreArq(intExe, "CBS", sPathDBF + "Clibas.dbf", sPathDBF, False, False, False)
            End If

            If Not ADOSeven.DBF.Used("CDT", intMap) Then
                ADOSeven.DBF.SvAbreArq(intMap, "CDT", sPathDBF + "Clidet.dbf", sPathDBF, False, False, False)

            End If

            ' Both files need a valid handle; otherwise the table stays empty and the method
            ' returns Nothing.
            If (intExe >= 0 AndAlso intMap >= 0) Then
                Do While Not ADOSeven.DBF.EOF(intExe)
                    ' The outer loop walks CBS records until the first one whose cd_cli equals the
                    ' padded code.
                    If ADOSeven.DBF.FieldAsString(intExe, "cd_cli") = sCodcli Then
                        ' For that record, the inner loop walks CDT from its current position
                        ' until a matching cd_cli appears, and only then is a row added.
                        Do While Not ADOSeven.DBF.EOF(intMap)
                            If ADOSeven.DBF.FieldAsString(intMap, "cd_cli") = sCodcli Then
                                ' Sixty-one values are added by position, twenty-five from CBS and
                                ' thirty-six from CDT, in the column order set by
                                ' ContrucaoCliente.
                                tabela.Rows.Add(ADOSeven.DBF.FieldAsString(intExe, "cd_bco"),
                                                ADOSeven.DBF.FieldAsString(intExe, "cd_cart"),
                                                ADOSeven.DBF.FieldAsString(intExe, "cd_cli"),
                                                ADOSeven.DBF.FieldAsString(intExe, "cd_sqent"),
                                                ADOSeven.DBF.FieldAsString(intExe, "cd_tprc"),
                                                ADOSeven.DBF.FieldAsString(intExe, "cd_trans"),
                                                ADOSeven.DBF.FieldAsString(intExe, "cd_uf"),
                                                ADOSeven.DBF.FieldAsString(intExe, "ds_bair"),
                                                ADOSeven.DBF.FieldAsString(intExe, "ds_compl"),
                                                ADOSeven.DBF.FieldAsString(intExe, "ds_end"),
                                                ADOSeven.DBF.FieldAsString(intExe, "ds_munic"),
                                                ADOSeven.DBF.FieldAsString(intExe, "ds_pais"),
                                                ADOSeven.DBF.FieldAsString(intExe, "ds_razsc"),
                                                ADOSeven.DBF.FieldAsString(intExe, "dt_exc"),
                                                ADOSeven.DBF.FieldAsString(intExe, "gr_blq"),
                                                ADOSeven.DBF.FieldAsString(intExe, "id_hist"),
                                                ADOSeven.DBF.FieldAsString(intExe, "nr_cep"),
                                                ADOSeven.DBF.FieldAsString(intExe, "nr_cgcpf"),
                                                ADOSeven.DBF.FieldAsString(intExe, "nr_doc"),
                                                ADOSeven.DBF.FieldAsString(intExe, "nr_doc2"),
                                                ADOSeven.DBF.FieldAsString(intExe, "nr_fax"),
                                                ADOSeven.DBF.FieldAsString(intExe, "tp_doc"),
                                                ADOSeven.DBF.FieldAsString(intExe, "tp_doc2"),
                                                ADOSeven.DBF.FieldAsString(intExe, "hr_stamp"),
                                                ADOSeven.DBF.FieldAsString(intExe, "st_reg"),
                                                ADOSeven.DBF.FieldAsString(intMap, "cd_clirel"),
                                                ADOSeven.DBF.FieldAsString(intMap, "cd_setor"),
                                                ADOSeven.DBF.FieldAsString(intMap, "cd_vend"),
                                                ADOSeven.DBF.FieldAsString(intMap, "ds_contt"),
                                                ADOSeven.DBF.FieldAsString(intMap, "ds_fanta"),
                                                ADOSeven.DBF.FieldAsString(intMap, "dt_nasc"),
                                                ADOSeven.DBF.FieldAsString(intMap, "dt_venc"),
                                                ADOSeven.DBF.FieldAsString(intMap, "gr_cli"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_dsc"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_blqm"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_clipr"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_corr"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_limcr"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_arqsai"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_arqent"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_acucli"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_forca"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_tkdeb"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_tksim"),
                                                ADOSeven.DBF.FieldAsString(intMap, "id_entr"),
                                                ADOSeven.DBF.FieldAsString(intMap, "nr_cel"),
                                                ADOSeven.DBF.FieldAsString(intMap, "nr_fone"),
                                                ADOSeven.DBF.FieldAsString(intMap, "nr_bkpinf"),
                                                ADOSeven.DBF.FieldAsString(intMap, "nr_carenc"),
                                                ADOSeven.DBF.FieldAsString(intMap, "pc_dsc"),
                                                ADOSeven.DBF.FieldAsString(intMap, "pc_cms"),
                                                ADOSeven.DBF.FieldAsString(intMap, "pc_acresc"),
                                                ADOSeven.DBF.FieldAsString(intMap, "pc_pgtdp"),
                                                ADOSeven.DBF.FieldAsString(intMap, "pc_encg"),
                                                ADOSeven.DBF.FieldAsString(intMap, "tab_pad"),
                                                ADOSeven.DBF.FieldAsString(intMap, "tp_cli"),
                                                ADOSeven.DBF.FieldAsString(intMap, "tp_pgt"),
                                                ADOSeven.DBF.FieldAsString(intMap, "vl_penpg"),
                                                ADOSeven.DBF.FieldAsString(intMap, "vl_limcr"),
                                                ADOSeven.DBF.FieldAsString(intMap, "vl_entr"))

                                ' Leaving after the first CDT match means at most one row is ever
                                ' added.
                                Exit Do
                            End If

                            ADOSeven.DBF.RNext(intMap)

                        Loop
                        ' The outer scan also stops after the first CBS match, even when CDT had
                        ' no matching record; in that case the table stays empty and Nothing is
                        ' returned.
                        Exit Do
                    End If

                    ADOSeven.DBF.RNext(intExe)
                Loop

            End If

            ' Rows(0) is the only row that can exist; the returned DataRow still belongs to
            ' tabela.
            If tabela.Rows.Count > 0 Then
                Return tabela.Rows(0)
            Else
                Return Nothing
            End If


        Catch ex As Exception
            ' The exception is wrapped with a method prefix and the original message only; both
            ' handles are closed in Finally before it reaches the caller.
            Throw New Exception("Erro DadosLoja" & vbNewLine & ex.Message)


        Finally
            If intExe >= 0 Then ADOSeven.DBF.CloseDBF(intExe)
            If intMap >= 0 Then ADOSeven.DBF.CloseDBF(intMap)

        End Try
    End Function

    ''' <summary>
    ''' Busca dados da empresa
    ''' </summary>
    ''' <param name="tabela">DataTable por ref que será preenchido</param>
    ''' <param name="sTipo">Tipo de busca</param>
    Public Shared Sub empbas(ByRef tabela As DataTable, ByVal sTipo As String)
        ' Becomes zero or more only when Used or SvAbreArq supplies a handle, which the Finally
        ' block then closes.
        Dim intEmp As Integer

        Try
            intEmp = -1

            VerificaPath()
            ADOSeven.DBF.Iniciar(_sPath)
            ' The layout is added to the caller's table and sTipo is passed to ConstrucaoEmpbas,
            ' so the 30 values added below must fit whatever columns that call creates.
            ConstrucaoEmpbas(tabela, sTipo)

            ' If alias "ctb" is already open, its handle from Used is read and then closed in
            ' Finally like one opened here.
            If Not ADOSeven.DBF.Used("ctb", intEmp) Then
                ADOSeven.DBF.SvAbreArq(intEmp, "ctb", sPathDBFE + "EMPBAS.dbf", sPathDBF, False, False, False)
            End If


            If (intEmp >= 0) Then
                ' No RFirst follows the tag selection, so reading starts at the record that is
                ' current after Index.
                ADOSeven.DBF.Index(intEmp, "ctb1")
                Do While Not ADOSeven.DBF.EOF(intEmp)
                    ' Every record from there to EOF is appended to the caller's table by
                    ' position; nothing is returned, since the rows reach the caller through the
                    ' ByRef parameter.
                    tabela.Rows.Add(ADOSeven.DBF.FieldAsString(intEmp, "cd_emp"),
                               ADOSeven.DBF.FieldAsString(intEmp, "cd_ramo"),
                               ADOSeven.DBF.FieldAsString(intEmp, "dt_fatan"),
                               ADOSeven.DBF.FieldAsString(intEmp, "dt_fatat"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_arred"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_cdcli"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_cddep"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_cdfor"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_cdprd"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_csdc"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_csdcvl"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_pgcms"),
                               ADOSeven.DBF.FieldAsString(intEmp, "nr_diacx"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_dsd"),
                               ADOSeven.DBF.FieldAsString(intEmp, "cd_user"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_acu"),
                               ADOSeven.DBF.FieldAsString(intEmp, "tab_pad"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_serv"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_prdvda"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_cdorc"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_cpacli"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_conf"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_estat"),
                               ADOSeven.DBF.FieldAsString(intEmp, "tp_vda"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_fixmg"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_prdsm"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_estoq"),
                               ADOSeven.DBF.FieldAsString(intEmp, "nr_diaor"),
                               ADOSeven.DBF.FieldAsString(intEmp, "id_troco"),
                               ADOSeven.DBF.FieldAsString(intEmp, "pc_limpr"))

                    ADOSeven.DBF.RNext(intEmp)
                Loop
            End If

        Catch ex As Exception
            ' Rows added before the failure stay in the caller's table, and the wrapped exception
            ' carries only the original message.
            Throw New Exception("Erro Empbas" & vbNewLine & ex.Message)

        Finally
            If intEmp >= 0 Then
                ADOSeven.DBF.CloseDBF(intEmp)
            End If
        End Try

    End Sub
#End Region

End Class
