' Reads product data from DBF files through the DBF wrapper and copies the records into DataTables
' whose columns are first laid out by the matching Construcao routines. Every method follows the
' same path: VerificaPath, open a file to get a handle, select an index, walk from RFirst to EOF
' with RNext, add rows, and close the handle in Finally. The handle stays -1 until an open
' succeeds, and every close is guarded by that value. Failures come back as a new Exception whose
' message names the method, except that a thread abort in three methods returns an empty table.
Imports Conexao.ADOSeven
Imports Auxiliares
Imports System.IO


Partial Public Class ClassDbf

    ''' <summary>
    ''' Returns a table for the whole file when sCdPrd is empty, one row when the code is found, and
    ''' a table with columns but no rows when it is not found.
    ''' </summary>
    Public Shared Function BuscaPrdEstd(ByVal sData As String, sCdPrd As String) As DataTable
        Dim objData As New Auxiliares.Data
        Dim arq As Integer
        Try
            BuscaPrdEstd = New DataTable
            Dim ibuscar As Boolean = False
            arq = -1


            VerificaPath()
            ' Reads the file for the day before sData, so a date on the first of a month resolves
            ' to the last day of the previous month.
            Dim sDtNew As String = objData.DToS(objData.SToD(sData).AddDays(-1))
            Dim stabela As String = "PRDESTD." & objData.ConvData(sDtNew, "T"c)

            ' Any existing PRDESTD.CDX in the sPathDBFE folder is deleted before the file is
            ' opened.
            If File.Exists(Publicas.sPathDBFE & "PRDESTD.CDX") Then
                File.Delete(Publicas.sPathDBFE & "PRDESTD.CDX")
            End If

            If File.Exists(Publicas.sPathDBFE & stabela) Then

                ' AbreTMP sets arq to the handle; the branch below treats any value under zero as
                ' a failed open.
                DBF.AbreTMP(arq, "prds", Publicas.sPathDBFE & stabela, Publicas.sPathDBF, "cd_prd;", "prds", "", False, True, False, False)
                If arq >= 0 Then
                    ' The columns are built only after a good open, so the failure paths return no
                    ' table at all and throw instead.
                    ConstrucaoPrdestd(BuscaPrdEstd)
                    Dim iLen As Integer
                    DBF.Index(arq, "PRDS1")
                    DBF.RFirst(arq)
                    ' The field width of cd_prd is read once so that the search key below can be
                    ' padded to the same length.
                    iLen = DBF.LengthCampo(arq, "cd_prd")
                    Do While Not DBF.EOF(arq)
                        With BuscaPrdEstd.Rows
                            If sCdPrd = String.Empty Then
                                ibuscar = True
                            ElseIf sCdPrd <> String.Empty Then
                                ' A specific code is looked up once through the PRDS1 index
                                ' instead of by scanning; a miss ends the loop and leaves the
                                ' table empty.
                                ibuscar = DBF.Find(arq, objSTR.PadL(sCdPrd, iLen), True, False)
                                If Not ibuscar Then
                                    Exit Do
                                End If
                            Else : ibuscar = False
                            End If

                            If ibuscar Then

                                ' The order of these 26 values must match the column order set by
                                ' ConstrucaoPrdestd, since Rows.Add fills columns by position.
                                .Add(DBF.FieldAsString(arq, "cd_prd"),
                                            DBF.FieldAsString(arq, "cd_endpr"),
                                            DBF.FieldAsString(arq, "cd_secao"),
                                            DBF.FieldAsString(arq, "cd_sittrib"),
                                            DBF.FieldAsString(arq, "cd_clasfis"),
                                            DBF.FieldAsString(arq, "cd_mva"),
                                            DBF.FieldAsString(arq, "cl_abcq"),
                                            DBF.FieldAsString(arq, "cl_abcv"),
                                            DBF.FieldAsString(arq, "cl_rankq"),
                                            DBF.FieldAsString(arq, "cl_rankv"),
                                            DBF.FieldAsString(arq, "dt_estzr"),
                                            DBF.FieldAsString(arq, "dt_ultcp"),
                                            DBF.FieldAsString(arq, "dt_ultin"),
                                            DBF.FieldAsString(arq, "dt_ultvd"),
                                            DBF.FieldAsString(arq, "gt_fis"),
                                            DBF.FieldAsString(arq, "hr_stamp"),
                                            DBF.FieldAsString(arq, "id_apres"),
                                            DBF.FieldAsString(arq, "qt_demc"),
                                            DBF.FieldAsString(arq, "qt_demf"),
                                            DBF.FieldAsString(arq, "qt_empe"),
                                            DBF.FieldAsString(arq, "qt_falta"),
                                            DBF.FieldAsString(arq, "qt_est"),
                                            DBF.FieldAsString(arq, "qt_estmi"),
                                            DBF.FieldAsString(arq, "qt_pend"),
                                            DBF.FieldAsString(arq, "vl_pmu"),
                                            DBF.FieldAsString(arq, "vl_ipi"))
                                ' With a single code only the found record is wanted, so the loop
                                ' stops after adding it instead of moving on to the next record.
                                If sCdPrd <> String.Empty Then
                                    Exit Do
                                End If
                            End If
                        End With
                        DBF.RNext(arq)
                    Loop
                Else
                    Throw New Exception("BuscaPrdestd" & vbNewLine & " Não é Possível Ler o Arquivo : " & Publicas.sPathDBFE & stabela & "!")
                End If
            Else
                Throw New Exception("BuscaPrdestd" & vbNewLine & "Arquivo Não Localizado : " & Publicas.sPathDBFE & stabela & "!")
            End If

        Catch ex As Exception
            ' Both "not found" and "cannot read" messages from above pass through here too, so
            ' they reach the caller prefixed with "Erro BuscaPrdestd".
            Throw New Exception("Erro BuscaPrdestd" & vbNewLine & ex.Message)
        Finally
            If arq >= 0 Then :  DBF.CloseDBF(arq)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lists every prdfor.dbf record with a non-blank cd_for as rows of cd_for, cd_prd and st_reg
    ''' in prf1 index order.
    ''' </summary>
    Public Shared Function BuscaPrdFor() As DataTable
        Dim arq As Integer
        Dim dtPrdFor As DataTable = New DataTable
        Try
            arq = -1

            VerificaPath()
            Call DBF.Iniciar(_sPath)

            ' Monto Estrutura DataTable
            ConstrucaoPrdFor(dtPrdFor)

            ' When the alias "prf" is already in use, Used supplies its handle in arq and the file
            ' is not opened a second time.
            If Not DBF.Used("prf", arq) Then
                DBF.SvAbreArq(arq, "prf",
                Publicas.sPathDBF & "prdfor.dbf",
                Publicas.sPathDBF, False, False, False)
            End If

            If arq >= 0 Then
                DBF.Index(arq, "prf1")
                DBF.RFirst(arq)
                While Not DBF.EOF(arq)
                    ' Records whose cd_for is blank or only spaces are skipped; the other values
                    ' are copied without trimming.
                    If Trim(DBF.FieldAsString(arq, "cd_for")) <> "" Then
                        dtPrdFor.Rows.Add(DBF.FieldAsString(arq, "cd_for"),
                                          DBF.FieldAsString(arq, "cd_prd"),
                                          DBF.FieldAsString(arq, "st_reg"))
                    End If
                    DBF.RNext(arq)
                End While
            End If
            Return dtPrdFor
        Catch exThread As System.Threading.ThreadAbortException
            ' A thread abort yields a table with no columns, unlike the normal path, which always
            ' has the PrdFor structure.
            Return New DataTable
        Catch ex As Exception
            Throw New Exception("Erro BuscaPrdfor" & vbNewLine & ex.Message)
        Finally
            ' The handle in arq is closed whenever it is non-negative, whether this call opened it
            ' or got it from Used.
            If arq >= 0 Then :  DBF.CloseDBF(arq)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Joins each purchase record of prdpmu.dbf with its product description from prdbas.dbf and
    ''' with the nr_cgcpf of each of its five suppliers from forbas.dbf.
    ''' </summary>
    Public Shared Function BuscaPrdPmu() As DataTable
        Dim arqPmu As Integer
        Dim arqPr1 As Integer
        Dim arqForBas As Integer
        Dim ilenPr1 As Integer
        Dim ilenFor1 As Integer
        Dim bPmu As Boolean = False
        Dim bFor As Boolean
        ' These two flags record whether this call itself opened forbas and prdbas, so that
        ' Finally closes only those files and leaves handles that were already open to their
        ' owner.
        Dim bForAberto As Boolean = False
        Dim bPr1Aberto As Boolean = False

        ' The array is declared with six slots, but only indexes 0 to 4 are written and read, one
        ' per purchase slot.
        Dim fornecedor() As String = New String(5) {}
        Dim bEncontrou As Boolean = False
        Dim cDescricao As String

        Try
            arqPmu = -1
            arqPr1 = -1
            BuscaPrdPmu = New DataTable
            VerificaPath()

            DBF.Iniciar(_sPath)

            ' Monto Estrutura DataTable

            ConstrucaoPrdPmu(BuscaPrdPmu)

            bPmu = DBF.Used("pmu", arqPmu)
            bFor = DBF.Used("for", arqForBas)

            Dim bPr1Used As Boolean = DBF.Used("pr1", arqPr1)


            If Not bPmu Then
                bPmu = DBF.SvAbreArq(arqPmu, "pmu", Publicas.sPathDBFE & "prdpmu.dbf",
                                     Publicas.sPathDBF, False, False, False)
            End If

            If Not bFor Then
                bFor = DBF.SvAbreArq(arqForBas, "for", Publicas.sPathDBF & "forbas.dbf",
                                          Publicas.sPathDBF, False, False, False)
                bForAberto = bFor
            End If

            If Not bPr1Used Then
                bPr1Aberto = DBF.SvAbreArq(arqPr1, "pr1",
                                   Publicas.sPathDBF & "prdbas.dbf",
                                   Publicas.sPathDBF, False, False, False)
            End If

            ' All three files must be open; if any one is not, the table is returned with its
            ' columns and no rows.
            If arqPmu >= 0 AndAlso arqForBas >= 0 AndAlso arqPr1 >= 0 Then
                DBF.Index(arqPmu, "pmu1")
                DBF.Index(arqForBas, "for1")
                DBF.Index(arqPr1, "pr11")
                DBF.RFirst(arqPmu)
                ilenFor1 = DBF.LengthCampo(arqForBas, "cd_for")
                ilenPr1 = DBF.LengthCampo(arqPr1, "cd_prd")
                Do While Not DBF.EOF(arqPmu)
                    With BuscaPrdPmu.Rows
                        ' Only records with a filled dt_cpa01, the first purchase date, produce a
                        ' row.
                        If Trim(DBF.FieldAsString(arqPmu, "dt_cpa01").ToString) <> "" Then
                            ' The key is one prefix character followed by the trimmed code padded
                            ' with spaces to ilenPr1 characters; with a width of 6 the key is 7
                            ' characters long. The prefixes "A", "E" and " " are tried in that
                            ' order, and the first hit wins.
                            bEncontrou = DBF.Find(arqPr1, "A" & objSTR.PadL(Trim(DBF.FieldAsString(arqPmu, "cd_prd")), ilenPr1, " "c), True, False)
                            If Not bEncontrou Then
                                bEncontrou = DBF.Find(arqPr1, "E" & objSTR.PadL(Trim(DBF.FieldAsString(arqPmu, "cd_prd")), ilenPr1, " "c), True, False)
                            End If
                            If Not bEncontrou Then
                                bEncontrou = DBF.Find(arqPr1, " " & objSTR.PadL(Trim(DBF.FieldAsString(arqPmu, "cd_prd")), ilenPr1, " "c), True, False)
                            End If
                            If bEncontrou Then
                                cDescricao = Trim(DBF.FieldAsString(arqPr1, "ds_prd"))
                            Else
                                ' When no prefix matches, the row still appears, with this text in
                                ' place of the description.
                                cDescricao = "Produto Não Localizado !"
                            End If
                            ' The field names are built as "cd_for0" & i, which gives cd_for01
                            ' through cd_for05. All five slots are rewritten for every record, so
                            ' a supplier from an earlier record never carries over.
                            For i As Integer = 1 To 5
                                ' The supplier file is rewound before each lookup, and the three
                                ' prefixed keys are tried in the same order as for the product.
                                DBF.RFirst(arqForBas)
                                If (DBF.Find(arqForBas, "A" & objSTR.PadL(DBF.FieldAsString(arqPmu, "cd_for0" & i.ToString), ilenFor1, " "c), True, False) _
                                                    OrElse DBF.Find(arqForBas, "E" & objSTR.PadL(DBF.FieldAsString(arqPmu, "cd_for0" & i.ToString), ilenFor1, " "c), True, False) _
                                                    OrElse DBF.Find(arqForBas, " " & objSTR.PadL(DBF.FieldAsString(arqPmu, "cd_for0" & i.ToString), ilenFor1, " "c), True, False)) Then

                                    fornecedor(i - 1) = DBF.FieldAsString(arqForBas, "nr_cgcpf").Trim

                                Else
                                    ' A supplier code that matches none of the keys, or a blank
                                    ' one, leaves an empty string in that slot.
                                    fornecedor(i - 1) = String.Empty
                                End If
                            Next
                            ' Thirty-four values go in by position: cd_prd, then date, quantity,
                            ' value, supplier code, invoice and nr_cgcpf for each of the five
                            ' slots, then vl_pmu, pc_cnvcp and the description. This order must
                            ' match ConstrucaoPrdPmu.
                            .Add(DBF.FieldAsString(arqPmu, "cd_prd"),
                                DBF.FieldAsString(arqPmu, "dt_cpa01"),
                                DBF.FieldAsString(arqPmu, "qt_cpa01"),
                                DBF.FieldAsString(arqPmu, "vl_cpa01"),
                                DBF.FieldAsString(arqPmu, "cd_for01"),
                                DBF.FieldAsString(arqPmu, "nr_nota01"),
                                fornecedor(0),
                                DBF.FieldAsString(arqPmu, "dt_cpa02"),
                                DBF.FieldAsString(arqPmu, "qt_cpa02"),
                                DBF.FieldAsString(arqPmu, "vl_cpa02"),
                                DBF.FieldAsString(arqPmu, "cd_for02"),
                                DBF.FieldAsString(arqPmu, "nr_nota02"),
                                fornecedor(1),
                                DBF.FieldAsString(arqPmu, "dt_cpa03"),
                                DBF.FieldAsString(arqPmu, "qt_cpa03"),
                                DBF.FieldAsString(arqPmu, "vl_cpa03"),
                                DBF.FieldAsString(arqPmu, "cd_for03"),
                                DBF.FieldAsString(arqPmu, "nr_nota03"),
                                fornecedor(2),
                                DBF.FieldAsString(arqPmu, "dt_cpa04"),
                                DBF.FieldAsString(arqPmu, "qt_cpa04"),
                                DBF.FieldAsString(arqPmu, "vl_cpa04"),
                                DBF.FieldAsString(arqPmu, "cd_for04"),
                                DBF.FieldAsString(arqPmu, "nr_nota04"),
                                fornecedor(3),
                                DBF.FieldAsString(arqPmu, "dt_cpa05"),
                                DBF.FieldAsString(arqPmu, "qt_cpa05"),
                                DBF.FieldAsString(arqPmu, "vl_cpa05"),
                                DBF.FieldAsString(arqPmu, "cd_for05"),
                                DBF.FieldAsString(arqPmu, "nr_nota05"),
                                fornecedor(4),
                                DBF.FieldAsString(arqPmu, "vl_pmu"),
                                DBF.FieldAsString(arqPmu, "pc_cnvcp"),
                                cDescricao)
                        End If
                    End With
                    DBF.RNext(arqPmu)
                Loop
            End If
            Return BuscaPrdPmu

        Catch exThread As System.Threading.ThreadAbortException
            Return New DataTable
        Catch ex As Exception
            Throw New Exception("Erro BuscaPrdpmu" & vbNewLine & ex.Message)
        Finally
            ' prdpmu is closed even when it came from Used, while the other two files are closed
            ' only when this call opened them.
            If arqPmu >= 0 Then : DBF.CloseDBF(arqPmu)
            End If
            If bForAberto AndAlso arqForBas >= 0 Then : DBF.CloseDBF(arqForBas)
            End If
            If bPr1Aberto AndAlso arqPr1 >= 0 Then : DBF.CloseDBF(arqPr1)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies prdrel.dbf into rows of trimmed cd_prd, cd_det and tp_prd plus a numeric qt_prd, in
    ''' pdr1 index order.
    ''' </summary>
    Public Shared Function BuscaPrdRel() As DataTable
        Dim arq As Integer
        Dim dt As DataTable = New DataTable
        Try
            arq = -1
            VerificaPath()
            Call DBF.Iniciar(_sPath)

            ' Monto Estrutura DataTable
            ConstrucaoPrdRel(dt)

            If Not DBF.Used("pdr", arq) Then
                DBF.SvAbreArq(arq, "pdr",
                Publicas.sPathDBF & "prdrel.dbf",
                Publicas.sPathDBF, False, False, False)
            End If

            If arq >= 0 Then
                DBF.Index(arq, "pdr1")
                DBF.RFirst(arq)
                While Not DBF.EOF(arq)
                    ' A record with a blank cd_prd is skipped.
                    If Trim(DBF.FieldAsString(arq, "cd_prd")) <> "" Then
                        ' Val reads only the leading number, so "  12.5" gives 12.5, "12,5" gives
                        ' 12 and text that is not numeric gives 0.
                        dt.Rows.Add(Trim(DBF.FieldAsString(arq, "cd_prd")),
                                    Trim(DBF.FieldAsString(arq, "cd_det")),
                                    Trim(DBF.FieldAsString(arq, "tp_prd")),
                                    Val(DBF.FieldAsString(arq, "qt_prd")))
                    End If
                    DBF.RNext(arq)
                End While
            End If
            Return dt

        Catch exThread As System.Threading.ThreadAbortException
            ' As in BuscaPrdFor, a thread abort returns a table with no columns.
            Return New DataTable
        Catch ex As Exception
            Throw New Exception("Erro BuscaPrdrel" & vbNewLine & ex.Message)
        Finally
            If arq >= 0 Then : DBF.CloseDBF(arq)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the lines of cpapedd.dbf whose nr_ped appears in dtPedido, which must have an nr_ped
    ''' column for Select to work.
    ''' </summary>
    Public Shared Function BuscaProdPedido(dtPedido As DataTable) As DataTable
        Dim arq As Integer = -1
        Dim objData As New Auxiliares.Data

        Try
            Dim bOpen = False
            BuscaProdPedido = New DataTable

            VerificaPath()

            ' bOpen is still False at this point, so the file is always opened here. It comes from
            ' _sPath under the alias "pdd" and not through a Used check.
            If Not bOpen Then : bOpen = Conexao.ADOSeven.DBF.SvAbreArq(arq, "pdd", _sPath & "cpapedd.dbf", _sPath, False, True, False)
            End If

            If bOpen Then
                If arq >= 0 Then
                    Conexao.ADOSeven.DBF.Index(arq, "pdd1")
                    Conexao.ADOSeven.DBF.RFirst(arq)
                    ' If the open fails, the structure is never built and the caller gets a
                    ' DataTable with no columns.
                    ConstrucaoCpapedd(BuscaProdPedido)

                    Do While Not Conexao.ADOSeven.DBF.EOF(arq)
                        With BuscaProdPedido.Rows
                            ' The trimmed order number becomes a filter string, so a record
                            ' holding " 1234 " queries nr_ped = '1234'. dtPedido is searched once
                            ' for every record in the file.
                            Dim DW As DataRow() =
                                dtPedido.Select("nr_ped = '" & Conexao.ADOSeven.DBF.FieldAsString(arq, "nr_ped").Trim & "'")
                            If DW IsNot Nothing AndAlso DW.Count > 0 Then
                                ' Order number, product code, description and st_reg are trimmed,
                                ' and the other fields are passed as read.
                                .Add(Conexao.ADOSeven.DBF.FieldAsString(arq, "nr_ped").Trim,
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "cd_prd").Trim,
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "ds_prd").Trim,
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "nr_lindt"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "qt_aten"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "qt_embc"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "qt_ped"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "st_reg").Trim,
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "qt_pend"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "vl_dsc1"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "vl_dsc2"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "vl_dsc3"),
                                Conexao.ADOSeven.DBF.FieldAsString(arq, "vl_vda"))
                            End If

                        End With
                        Conexao.ADOSeven.DBF.RNext(arq)
                    Loop

                End If
            End If

        Catch ex As Exception
            ' The return value is reset before the exception is rethrown as it is, with no method
            ' name added to it.
            BuscaProdPedido = New DataTable
            Throw ex
        Finally
            ' The handle opened above is closed on every path once it is non-negative.
            If arq >= 0 Then : Conexao.ADOSeven.DBF.CloseDBF(arq)
            End If
        End Try
    End Function

End Class
