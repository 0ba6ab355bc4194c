' Builds DataTables from DBF files through ADOSeven.DBF: PegaCaixa gathers distinct cashier codes
' for a sale date, and PesqCurva and PesqDemanda join the product base file with a product
' statistics file to return curve or demand columns per active product. Every file choice compares
' the requested date with DToS of the store's DTA_FATURAMENTO: a match selects the live files,
' otherwise a dated file whose extension comes from ConvData(date, "T"). All three call Iniciar
' with the shared _sPath before opening anything; only the two searches reset _sPath first. Errors
' are rewrapped with the method name, and opened handles are closed in Finally.
Imports System.Threading
Imports Conexao
Imports System.IO
Imports Auxiliares

Partial Public Class ClassCaixa

    ''' <summary>
    ''' dtCaixa is always replaced by a new one-column table, so any table the caller passed in is
    ''' discarded; sDtVda must be in the same string form that _oData.DToS produces, or the
    ''' live-file branch is never taken.
    ''' </summary>
    Public Shared Sub PegaCaixa(ByVal sDtVda As String, ByRef dtCaixa As DataTable)
        Dim nArqCxo As Integer = -1
        Dim sArquivoCXM() As String
        Dim sCaixa As String
        Dim oData As New Auxiliares.Data

        Try
            ' These checks run before any file access, and their messages carry the tag BuscaCxm
            ' rather than this method's name.
            If VerificaPath() = False Then
                Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaCxm")
            End If
            If Auxiliares.Publicas.drEmpresa Is Nothing = True Then
                Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaCxm")
            End If
            ' On the billing date every CXM*.DBF in sPathDBFE is a candidate; on any other date
            ' the single candidate is CXME plus the trimmed COD_LOJA plus "." plus the converted
            ' date.
            If _oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")) = sDtVda Then
                sArquivoCXM = Directory.GetFiles(Auxiliares.Publicas.sPathDBFE, "CXM*.DBF")
            Else
                ReDim sArquivoCXM(0)
                sArquivoCXM(0) = (Auxiliares.Publicas.sPathDBFE & "CXME") & (Auxiliares.Publicas.drEmpresa.Item("COD_LOJA").trim & ("." & oData.ConvData(sDtVda, "T"c)))
            End If
            ADOSeven.DBF.Iniciar(_sPath)

            dtCaixa = New DataTable

            dtCaixa.Columns.Add("CAIXA")
            For i As Integer = 0 To sArquivoCXM.Length - 1
                sCaixa = String.Empty
                ' The full path strings are compared exactly, so CXM.DBF and CXME<store>.DBF are
                ' skipped only when their paths carry the same sPathDBFE prefix.
                If sArquivoCXM(i) <> Auxiliares.Publicas.sPathDBFE & "CXM.DBF" AndAlso Not (sArquivoCXM(i) = (Auxiliares.Publicas.sPathDBFE & "CXME") & (Auxiliares.Publicas.drEmpresa.Item("COD_LOJA").trim & ".DBF")) Then
                    If File.Exists(sArquivoCXM(i)) Then
                        If _oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")) = sDtVda Then
                            sCaixa = Path.GetFileNameWithoutExtension(sArquivoCXM(i))

                            ' Replace removes every "CXM" in the name, so CXM012.DBF yields
                            ' cashier "012".
                            sCaixa = sCaixa.Replace("CXM", "")

                            ' Doubling quotes keeps the Select filter valid for codes containing
                            ' an apostrophe, and an empty result means the code is new, which
                            ' keeps the column free of duplicates.
                            If dtCaixa.Select("CAIXA = '" & sCaixa.Replace("'", "''") & "'").Length = 0 Then
                                dtCaixa.Rows.Add(sCaixa)
                            End If
                        Else
                            ' Any .cdx beside the dated file is deleted before AbreTMP opens it.
                            If File.Exists(Auxiliares.Publicas.sPathDBFE & Path.GetFileNameWithoutExtension(sArquivoCXM(i)) & ".cdx") Then
                                File.Delete(Auxiliares.Publicas.sPathDBFE & Path.GetFileNameWithoutExtension(sArquivoCXM(i)) & ".cdx")
                            End If
                            ' The previous handle is closed and reset to -1 before reuse, so the
                            ' Finally block closes at most one file.
                            If nArqCxo >= 0 Then ADOSeven.DBF.CloseDBF(nArqCxo)
                            nArqCxo = -1
                            If ADOSeven.DBF.AbreTMP(nArqCxo, "Cxm", sArquivoCXM(i), Auxiliares.Publicas.sPathDBF, "Tp_opcx;Nr_doc+Tp_mvcx;", "Cxm", "", False, True, False, True) Then
                                ADOSeven.DBF.RFirst(nArqCxo)
                                ' Every record's trimmed cd_user becomes a cashier code,
                                ' deduplicated the same way as the file-name branch.
                                Do While ADOSeven.DBF.EOF(nArqCxo) = False
                                    sCaixa = Trim(ADOSeven.DBF.FieldAsString(nArqCxo, "cd_user"))

                                    If dtCaixa.Select("CAIXA = '" & sCaixa.Replace("'", "''") & "'").Length = 0 Then
                                        dtCaixa.Rows.Add(sCaixa)
                                    End If

                                    ADOSeven.DBF.RNext(nArqCxo)
                                Loop
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' The new exception carries only this method's name and the inner message.
            Throw New Exception("PegaCaixa - " & vbNewLine & ex.Message)
        Finally
            If nArqCxo >= 0 Then ADOSeven.DBF.CloseDBF(nArqCxo)
        End Try
    End Sub

    ' 15 - Curva da empresa.
    Public Shared Function PesqCurva(ByVal sdtVenda As String, ByRef sMsgDebug As String) As DataTable
        ' nArq holds the PR1 alias over PRDBAS.dbf and nArq1 the PR2 alias over the statistics
        ' file; -1 means not open.
        Dim nArq As Integer = -1
        Dim nArq1 As Integer
        Dim sMsg As New String("")
        Dim sNomeArquivo As New String("")
        Dim sVerificaDebug As New String("")
        Dim oData As New Auxiliares.Data
        Dim bNovoArquivo As Boolean
        Dim dtRetorno As New DataTable

        Try
            bNovoArquivo = True

            dtRetorno = New DataTable
            ' Debug tracing is on only when Debug/Verifica in online.ini in the current directory
            ' is "S"; the trace lines are appended to sMsgDebug.
            Publicas.objINI.VarInis("Debug", "Verifica", sVerificaDebug, Microsoft.VisualBasic.CurDir & "\online.ini", "RW")
            nArq = -1
            sMsgDebug = String.Empty
            ' _sPath is reset on every call, then taken from Geral/Path in debug.ini if that file
            ' exists, else from the current directory.
            _sPath = String.Empty

            If File.Exists(Microsoft.VisualBasic.CurDir & "\debug.ini") Then
                Publicas.objINI.VarInis("Geral", "Path", _sPath, Microsoft.VisualBasic.CurDir & "\debug.ini", "R")
            End If

            If _sPath = String.Empty Then
                _sPath = Microsoft.VisualBasic.CurDir()
            End If

            If sVerificaDebug = "S" Then
                sMsgDebug = sMsgDebug & "Verifica Path: " & _sPath & vbNewLine
            End If

            ADOSeven.DBF.Iniciar(_sPath)

            '============================================
            If ADOSeven.DBF.Used("PR1", nArq) = False Then
                ADOSeven.DBF.SvAbreArq(nArq, "PR1", Publicas.sPathDBF & "PRDBAS.dbf", Publicas.sPathDBF, False, False, False)
            End If

            ' A sale date equal to the billing date uses PRDEST; another date uses
            ' PRDESTD.<converted date> if it exists, and otherwise falls back to PRDEST, so a
            ' missing dated file silently gives current statistics.
            If _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) = sdtVenda Then
                sNomeArquivo = "PRDEST"
                bNovoArquivo = True
            Else
                sNomeArquivo = "PRDESTD." & oData.ConvData(sdtVenda, "T"c)

                If File.Exists(Publicas.sPathDBFE & sNomeArquivo) = False Then
                    sNomeArquivo = "PRDEST"
                    bNovoArquivo = True
                Else
                    bNovoArquivo = False
                End If

                If sVerificaDebug = "S" Then
                    sMsgDebug = sMsgDebug & "Arquivo: " & sNomeArquivo & vbNewLine
                End If

            End If

            ' The live file reuses an open PR2 alias or opens it with SvAbreArq; the dated file
            ' closes any open PR2, deletes PRDESTD.CDX and reopens with AbreTMP using cd_prd as
            ' its key expression.
            If bNovoArquivo = True Then
                Dim bUsed As Boolean
                nArq1 = -1
                bUsed = ADOSeven.DBF.Used("PR2", nArq1)

                If bUsed = False Then
                    bUsed = ADOSeven.DBF.SvAbreArq(nArq1, "PR2", Publicas.sPathDBFE & sNomeArquivo, Publicas.sPathDBF, False, False, False)
                End If
            Else
                Dim bUsed As Boolean
                bUsed = ADOSeven.DBF.Used("PR2", nArq1)

                If sVerificaDebug = "S" Then
                    sMsgDebug = sMsgDebug & "Verifica Uso: " & CStr(bUsed) & vbNewLine
                End If

                If bUsed = True Then
                    ADOSeven.DBF.CloseDBF(nArq1)
                End If

                If sVerificaDebug = "S" Then
                    If File.Exists(Publicas.sPathDBFE & "PRDESTD.CDX") = True Then
                        sMsgDebug = sMsgDebug & "Deletando cdx: " & Publicas.sPathDBFE & "PRDESTD.CDX" & vbNewLine
                    End If
                End If

                ' The deleted index is always PRDESTD.CDX, whatever date extension the data file
                ' carries.
                If File.Exists(Publicas.sPathDBFE & "PRDESTD.CDX") = True Then
                    File.Delete(Publicas.sPathDBFE & "PRDESTD.CDX")
                End If

                bUsed = ADOSeven.DBF.AbreTMP(nArq1, "PR2", Publicas.sPathDBFE & sNomeArquivo, Publicas.sPathDBF, "cd_prd", "PR2", "", False, True, False, False)

                If sVerificaDebug = "S" Then
                    sMsgDebug = sMsgDebug & "Abriu: " & CStr(bUsed) & vbNewLine
                End If
            End If
            '=================================================================================================================
            If nArq >= 0 AndAlso nArq1 >= 0 Then
                ' Find on nArq1 below searches by cd_prd under the pr21 order set here, so this
                ' must happen before the loop.
                ADOSeven.DBF.Index(nArq, "pr11")
                ADOSeven.DBF.Index(nArq1, "pr21")
                ADOSeven.DBF.RFirst(nArq)

                ' ConstrucaoCurva defines the columns, and the seven values in Rows.Add below must
                ' keep the same order.
                ConstrucaoCurva(dtRetorno)

                Do While ADOSeven.DBF.EOF(nArq) = False
                    ' Only records whose st_reg is "A" are kept, and a product with no matching
                    ' PR2 record is skipped rather than added with empty values.
                    If ADOSeven.DBF.FieldAsString(nArq, "st_reg").Trim.ToUpper = "A" Then

                        If ADOSeven.DBF.Find(nArq1, ADOSeven.DBF.FieldAsString(nArq, "cd_prd"), False, False) Then

                            ' Apostrophes are stripped from the description, while the statistics
                            ' fields are passed as returned by FieldAsGet.
                            dtRetorno.Rows.Add(ADOSeven.DBF.FieldAsString(nArq, "cd_prd"),
                                               ADOSeven.DBF.FieldAsString(nArq, "cd_eanpr"),
                                               ADOSeven.DBF.FieldAsString(nArq, "ds_prd").ToString.Replace("'", ""),
                                               ADOSeven.DBF.FieldAsGet(nArq1, "cl_abcq"),
                                               ADOSeven.DBF.FieldAsGet(nArq1, "cl_abcv"),
                                               ADOSeven.DBF.FieldAsGet(nArq1, "cl_rankq"),
                                               ADOSeven.DBF.FieldAsGet(nArq1, "cl_rankv"))
                        End If

                    End If
                    ADOSeven.DBF.RNext(nArq)
                Loop
            End If
            '==============================================================
        Catch ex As System.Threading.ThreadAbortException
            Throw ex
        Catch ex As Exception
            Throw New Exception("Erro PesqCurva " & vbNewLine & ex.Message)
        Finally
            ' This closes the aliases even when Used found them already open, so PR1 and PR2 do
            ' not stay open for later callers.
            If nArq >= 0 Then
                ADOSeven.DBF.CloseDBF(nArq)
            End If
            If nArq1 >= 0 Then
                ADOSeven.DBF.CloseDBF(nArq1)
            End If

        End Try
        Return dtRetorno
    End Function

    ' 20 - Demanda da empresa.
    Public Shared Function PesqDemanda(ByVal sdtVenda As String, ByRef sMsgDebug As String) As DataTable
        ' Follows the same path and file selection as PesqCurva; only the output columns differ.
        Dim nArq As Integer = -1
        Dim nArq1 As Integer
        Dim sMsg As New String("")
        Dim sNomeArquivo As New String("")
        Dim sVerificaDebug As New String("")
        Dim oData As New Auxiliares.Data
        Dim bNovoArquivo As Boolean = True
        Dim dtRetorno As New DataTable

        Try
            dtRetorno = New DataTable
            Publicas.objINI.VarInis("Debug", "Verifica", sVerificaDebug, Microsoft.VisualBasic.CurDir & "\online.ini", "RW")
            nArq = -1
            sMsgDebug = String.Empty
            _sPath = String.Empty

            If File.Exists(Microsoft.VisualBasic.CurDir & "\debug.ini") Then
                Publicas.objINI.VarInis("Geral", "Path", _sPath, Microsoft.VisualBasic.CurDir & "\debug.ini", "R")
            End If

            If _sPath = String.Empty Then
                _sPath = Microsoft.VisualBasic.CurDir()
            End If

            If sVerificaDebug = "S" Then
                sMsgDebug = sMsgDebug & "Verifica Path: " & _sPath & vbNewLine
            End If

            ADOSeven.DBF.Iniciar(_sPath)

            '============================================
            If ADOSeven.DBF.Used("PR1", nArq) = False Then
                ADOSeven.DBF.SvAbreArq(nArq, "PR1", Publicas.sPathDBF & "PRDBAS.dbf", Publicas.sPathDBF, False, False, False)
            End If

            ' The same rule as PesqCurva applies: a matching date or a missing PRDESTD.<date> file
            ' means PRDEST is read.
            If _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) = sdtVenda Then
                sNomeArquivo = "PRDEST"
                bNovoArquivo = True
            Else
                sNomeArquivo = "PRDESTD." & oData.ConvData(sdtVenda, "T"c)

                If File.Exists(Publicas.sPathDBFE & sNomeArquivo) = False Then
                    sNomeArquivo = "PRDEST"
                    bNovoArquivo = True
                Else
                    bNovoArquivo = False
                End If

                If sVerificaDebug = "S" Then
                    sMsgDebug = sMsgDebug & "Arquivo: " & sNomeArquivo & vbNewLine
                End If

            End If

            If bNovoArquivo = True Then
                Dim bUsed As Boolean
                nArq1 = -1
                bUsed = ADOSeven.DBF.Used("PR2", nArq1)

                If bUsed = False Then
                    bUsed = ADOSeven.DBF.SvAbreArq(nArq1, "PR2", Publicas.sPathDBFE & sNomeArquivo, Publicas.sPathDBF, False, False, False)
                End If
            Else
                Dim bUsed As Boolean
                bUsed = ADOSeven.DBF.Used("PR2", nArq1)

                If sVerificaDebug = "S" Then
                    sMsgDebug = sMsgDebug & "Verifica Uso: " & CStr(bUsed) & vbNewLine
                End If

                If bUsed = True Then
                    ADOSeven.DBF.CloseDBF(nArq1)
                End If

                If sVerificaDebug = "S" Then
                    If File.Exists(Publicas.sPathDBFE & "PRDESTD.CDX") = True Then
                        sMsgDebug = sMsgDebug & "Deletando cdx: " & Publicas.sPathDBFE & "PRDESTD.CDX" & vbNewLine
                    End If
                End If

                If File.Exists(Publicas.sPathDBFE & "PRDESTD.CDX") = True Then
                    File.Delete(Publicas.sPathDBFE & "PRDESTD.CDX")
                End If

                ' As in PesqCurva, PRDESTD.CDX was deleted just before this, and PR2 is reopened
                ' with cd_prd as its key expression.
                bUsed = ADOSeven.DBF.AbreTMP(nArq1, "PR2", Publicas.sPathDBFE & sNomeArquivo, Publicas.sPathDBF, "cd_prd", "PR2", "", False, True, False, False)

                If sVerificaDebug = "S" Then
                    sMsgDebug = sMsgDebug & "Abriu prdestd: " & CStr(bUsed) & vbNewLine
                End If
            End If
            '=================================================================================================================
            If nArq >= 0 AndAlso nArq1 >= 0 Then
                ADOSeven.DBF.Index(nArq, "pr11")
                ADOSeven.DBF.Index(nArq1, "pr21")
                ADOSeven.DBF.RFirst(nArq)

                ' ConstrucaoDemanda's column order must match the seven values added below: code,
                ' EAN, description, qt_demc, qt_demf, cl_abcq, cl_abcv.
                ConstrucaoDemanda(dtRetorno)

                Do While ADOSeven.DBF.EOF(nArq) = False
                    If ADOSeven.DBF.FieldAsString(nArq, "st_reg").Trim.ToUpper = "A" Then

                        If ADOSeven.DBF.Find(nArq1, ADOSeven.DBF.FieldAsString(nArq, "cd_prd"), False, False) Then

                            ' A row is added only for an active product that has a PR2 match under
                            ' the pr21 order.
                            dtRetorno.Rows.Add(ADOSeven.DBF.FieldAsString(nArq, "cd_prd"),
                                       ADOSeven.DBF.FieldAsString(nArq, "cd_eanpr"),
                                       ADOSeven.DBF.FieldAsString(nArq, "ds_prd").ToString.Replace("'", ""),
                                       ADOSeven.DBF.FieldAsGet(nArq1, "qt_demc"),
                                       ADOSeven.DBF.FieldAsGet(nArq1, "qt_demf"),
                                       ADOSeven.DBF.FieldAsGet(nArq1, "cl_abcq"),
                                       ADOSeven.DBF.FieldAsGet(nArq1, "cl_abcv"))
                        End If

                    End If
                    ADOSeven.DBF.RNext(nArq)
                Loop
            End If
            '==============================================================
        Catch ex As System.Threading.ThreadAbortException
            Throw ex
        Catch ex As Exception
            Throw New Exception("Erro PesqDemanda " & vbNewLine & ex.Message)
        Finally
            ' Both handles are closed here on every path, including handles that Used had found
            ' already open.
            If nArq >= 0 Then
                ADOSeven.DBF.CloseDBF(nArq)
            End If
            If nArq1 >= 0 Then
                ADOSeven.DBF.CloseDBF(nArq1)
            End If

        End Try
        ' A failure never reaches this return, because the Catch rethrows.
        Return dtRetorno
    End Function
End Class
