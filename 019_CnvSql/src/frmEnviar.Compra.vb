' Uploads purchase invoices from a store's local dBase files into a SQL Server database one day at
' a time, and separately reads a product stock file into a table. SobeCompra walks each day of the
' form's date range and calls VerificaNota to load that day's header, item and note tables from
' DBF files. It then matches header and item rows to each note by its number, looks up the
' manufacturer with PesquisaFab, and sends the note and its items as one SQL batch through the
' shared oComando. Connection errors trigger a reconnect and a retry of the same note, and
' duplicate-key errors are reported as already registered.
Imports System.Data.SqlClient
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads PRDEST.dbf from the current working directory into a new three-column table of product
    ''' code, stock quantity and unit value. The result comes back through dtEst. If the file cannot
    ''' be opened, dtEst is left as the caller passed it. Errors are shown in a message box rather
    ''' than thrown, so the caller cannot tell a failure from an empty file.
    ''' </summary>
    Private Sub LerArq(ByRef dtEst As DataTable)

        Dim i As Int32 = -1      'POSIÇÃO DA TABELA

        Try
            ' The alias PR2 may still be open from an earlier call, so it is closed before the
            ' file is reopened into a fresh slot.
            If DBF.Used("PR2", i) Then DBF.CloseDBF(i)

            If Not DBF.SvAbreArq(i, "PR2", CurDir() & "\PRDEST.dbf", CurDir() & "\", False, True, False) Then Exit Sub

            ' Columns are added without a type, so they default to String and the decimal values
            ' read below are stored as their string form.
            dtEst = New DataTable
            dtEst.Columns.Add("COD_PRODUTO")
            dtEst.Columns.Add("QTD_ESTOQUE")
            dtEst.Columns.Add("VLR_PMU")

            ' Copies every record in file order until end of file, with no filtering.
            While Not DBF.EOF(i)
                dtEst.Rows.Add(
                               DBF.FieldAsString(i, "cd_prd"),
                               DBF.FieldAsDecimal(i, "qt_est"),
                               DBF.FieldAsDecimal(i, "vl_pmu"))
                ' Advancing is required on every pass, otherwise EOF never becomes true and the
                ' loop never ends.
                DBF.RNext(i)
            End While

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Finds a manufacturer row, first by CNPJ/CPF and, only if that finds nothing, by fantasy
    ''' name. drFab ends as Nothing when both inputs are empty or neither query matches. When
    ''' several rows match, the first row returned is used.
    ''' </summary>
    Private Sub PesquisaFab(ByVal sCnpj As String, ByVal sNome As String, ByRef drFab As DataRow)
        Dim dtDados As New DataTable
        ' A separate command shares oComando's connection, so the insert text that SobeCompra
        ' builds in oComando.CommandText is not overwritten by these lookups.
        Dim ocm As New Conexao.GenericCommand

        Try

            ocm.Connection = oComando.Connection
            ' Reset first so that a value from an earlier call never survives a lookup that finds
            ' nothing.
            drFab = Nothing

            If sCnpj <> String.Empty Then
                ' Doubling each apostrophe keeps the value inside the SQL string literal; for
                ' example O'Brien becomes O''Brien.
                ocm.CommandText = "SELECT * FROM TB_FABRICANTE WHERE CNPJCPF = '" & sCnpj.Replace("'", "''") & "' "
                If _sqlAdapter.GenericReadSql(dtDados, ocm, "Fabricante", Nothing, False) Then
                    If dtDados.Rows.Count > 0 Then drFab = dtDados.Rows(0)
                End If
            End If

            If sNome <> String.Empty Then
                ' The name search runs only as a fallback, so a CNPJ match always wins over a name
                ' match.
                If drFab Is Nothing Then
                    ocm.CommandText = "SELECT * FROM TB_FABRICANTE WHERE DSC_FANTASIA = '" & sNome.Replace("'", "''") & "' "
                    If _sqlAdapter.GenericReadSql(dtDados, ocm, "Fabricante", Nothing, False) Then
                        If dtDados.Rows.Count > 0 Then drFab = dtDados.Rows(0)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Wraps the error with a prefix and rethrows it, which ends SobeCompra's whole run
            ' through its outer handler.
            Throw New Exception("Erro PesquisaFab" & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Sends every purchase note found for each day between the two date fields to the database,
    ''' reporting progress and per-note outcomes through Mensagem. A note is sent only when it has
    ''' both header and item rows and both AlimentaNota and AlimentaitemNota succeed. Any error
    ''' outside the per-note handler stops the whole run.
    ''' </summary>
    Private Sub SobeCompra()

        Dim dtDadosNTFC As DataTable = New DataTable
        Dim dtDadosNTFD As DataTable = New DataTable
        Dim dtDadosNTF As DataTable = New DataTable
        Dim sDataAtu As New String(CType(String.Empty, Char()))
        Dim sDataSobe As String = New String(CType(String.Empty, Char()))
        Dim sPathEst As String = New String(CType(String.Empty, Char()))
        Dim oAdo As New Conexao.ADOSeven.GenericSql
        Dim iDiflOja As Integer
        Dim oData As New Auxiliares.Data
        Dim sCondicao As String
        Dim drItens() As DataRow
        Dim drNotas() As DataRow
        Dim drFab As DataRow
        Dim oNota As New TB_NOTA
        Dim LotaItens As New List(Of TB_ITENS_MOVIMENTACAO)
        Try

            drNotas = Nothing
            drItens = Nothing
            drFab = Nothing

            ' Counts the days in the range inclusively. For example, 01/03 to 03/03 gives a
            ' DateDiff of 2, plus 1, so three days. If the end date is before the start date, the
            ' count is zero or less and no day is processed.
            iDiflOja = DateDiff(DateInterval.Day, oData.CToD(Me.CompradeMaskedTextBox.Text.Trim), oData.CToD(Me.CompraateMaskedTextBox.Text.Trim)) + 1

            For ix As Integer = 0 To iDiflOja - 1
                ' Each pass converts the start date plus ix days to the string form that
                ' VerificaNota uses to build file names and to compare with dt_emis.
                sDataAtu = oData.DToS(oData.CToD(CompradeMaskedTextBox.Text.Trim).AddDays(ix))
                MostrarNatela("Verificando Compras " & sDataAtu, iDiflOja, ix)
                Mensagem("Compra " & sDataAtu, False)

                ' Days whose DBF files are missing, fail to open or contain no matching rows are
                ' skipped with no message.
                If VerificaNota(sCodLoja, sDataAtu, dtDadosNTFC, dtDadosNTFD, dtDadosNTF) Then
                    For i As Integer = 0 To dtDadosNTF.Rows.Count - 1
                        MostrarNatela("Enviando Compras " & sDataAtu, dtDadosNTF.Rows.Count, i)
                        ' Header rows and item rows are picked from the day's tables by the note
                        ' number of the current note row, trimmed to match the trimmed values
                        ' stored by VerificaNota.
                        drNotas = dtDadosNTFC.Select("NRO_NOTA ='" & dtDadosNTF.Rows(i)("NR_NOTA").ToString.Trim & "'")
                        drItens = dtDadosNTFD.Select("NRO_MOVIMENTACAO = '" & dtDadosNTF.Rows(i)("NR_NOTA").ToString.Trim & "'")
                        ' Looked up before the checks below, so drFab is ready when AlimentaNota
                        ' builds the note.
                        PesquisaFab(dtDadosNTF.Rows(i)("nr_cgcpf").ToString.Trim, dtDadosNTF.Rows(i)("ds_fanta").ToString.Trim, drFab)
                        ' A note needs at least one header row and one item row; otherwise it is
                        ' reported as not found and nothing is sent.
                        If drItens.Count > 0 AndAlso drNotas.Count > 0 Then
                            ' AndAlso means items are built only after the note header has been
                            ' built successfully, and the note's date and time are passed so that
                            ' items can take them.
                            If AlimentaNota(drNotas, dtDadosNTF.Rows(i), drFab, oNota) AndAlso AlimentaitemNota(drItens, LotaItens, oNota.sDTA_HRA_NOTA) Then
                                ' The note insert comes first and each item insert is appended
                                ' after it, so the database receives the note and all its items in
                                ' one command.
                                oComando.CommandText = InserirNota(oNota)
                                For x As Integer = 0 To LotaItens.Count - 1
                                    oComando.CommandText &= InserirItem(LotaItens(x))
                                Next

                                If oComando.CommandText <> String.Empty Then
                                    Try
                                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, False, True) Then
                                            Mensagem("Não Foi Possível Adicionar Compra " & oNota.sNRO_NOTA & "-" & oNota.sDTA_HRA_NOTA, False)
                                        Else
                                            ' Cleared only on success, which leaves the text in
                                            ' place when the execution reports failure.
                                            oComando.CommandText = String.Empty
                                        End If
                                    Catch ex As SqlException
                                        ' SqlException numbers select the recovery. For -1, 0 and
                                        ' -2 (timeout), the code reconnects and decrements i.
                                        ' Because For then increments i, the same note is
                                        ' processed again on the next pass. If reconnecting fails,
                                        ' the whole upload ends.
                                        If ex.Number = -1 Then
                                            Mensagem("Não Foi Possível Adicionar Compra " & oNota.sNRO_NOTA & "-" & oNota.sDTA_HRA_NOTA & vbCrLf & _sMsgQueda, False)
                                            If Not Conectar("COMPRA") Then Exit Sub
                                            i -= 1
                                        ElseIf ex.Number = 0 OrElse ex.Number = -2 Then
                                            If Not Conectar("COMPRA") Then Exit Sub
                                            i -= 1
                                        ElseIf ex.Number = 2627 Then
                                            Mensagem("Compra " & oNota.sNRO_NOTA & "-" & oNota.sDTA_HRA_NOTA & " Já Cadastrada", False)
                                        Else
                                            Mensagem("Não Foi Possível Adicionar Compra " & oNota.sNRO_NOTA & "-" & oNota.sDTA_HRA_NOTA & vbCrLf & ex.Message, False)
                                        End If
                                    Catch ex As Exception
                                        Mensagem("Não Foi Possível Adicionar Compra " & oNota.sNRO_NOTA & "-" & oNota.sDTA_HRA_NOTA & vbCrLf & ex.Message, False)
                                    End Try
                                End If
                            ElseIf oNota.sNRO_NOTA <> String.Empty Then
                                Mensagem("Não Foi Possível Adicionar Compra " & oNota.sNRO_NOTA & "-" & oNota.sDTA_HRA_NOTA, False)
                            Else
                                Mensagem("Não Foi Possível Adicionar Compra " & dtDadosNTF.Rows(i)("NR_NOTA") & "-" & dtDadosNTF.Rows(i)("DT_EMIS"), False)
                            End If
                        Else
                            Mensagem("Não Foi Possível Localizar Dados da Compra " & dtDadosNTF.Rows(i)("NR_NOTA") & "-" & dtDadosNTF.Rows(i)("DT_EMIS"), False)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' An error outside the per-note handler, such as from VerificaNota or PesquisaFab,
            ' ends all remaining days and notes. It is reported with the last note's number and
            ' date.
            Mensagem("Não Foi Possível Adicionar Compra " & oNota.sNRO_NOTA & "-" & oNota.sDTA_HRA_NOTA & vbCrLf & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' Verifica se já Existe  Arquivo de Notas Fiscais Para Carga dos Itens da Tabela de Itens De Compra
    ''' </summary>
    Public Function VerificaNota(ByVal sCodLoja As String, ByVal sDtNota As String, ByRef dtNTFC As DataTable, ByRef dtNTFD As DataTable, ByRef dtNota As DataTable) As Boolean

        ' Returns True only when the day's header file, item file and DB_NOTAS file all open and
        ' each of the three tables gets at least one row. The tables are rebuilt by the Construcao
        ' methods, so earlier contents are not kept.
        Dim dtConferencia As New DataTable
        Dim oCommand As Conexao.GenericCommand
        Dim iPosição_Ntfd As Integer
        Dim iPosição_Ntfc As Integer
        Dim iPosicao_NtfX As Integer
        Dim oDbConteiner As DataBaseConteiner = Nothing
        Dim oData As New Auxiliares.Data
        Dim sCondicao As New String(CType(String.Empty, Char()))
        Dim sArquivoNTFC As String = New String(CType(String.Empty, Char()))
        Dim sArquivoNTFD As String = New String(CType(String.Empty, Char()))
        Try

            oCommand = New Conexao.GenericCommand


            VerificaNota = False


            ' sPathDBF is joined directly to the file names below, so the path typed in the form
            ' must end with a directory separator.
            sPathDBF = Me.CaminhoTextBox.Text.Trim
            Conexao.ADOSeven.DBF.Iniciar(sPathDBF)

            ' -1 marks a slot as not opened. The Finally block relies on this to close only the
            ' tables that were actually opened.
            iPosição_Ntfc = -1
            iPosição_Ntfd = -1
            iPosicao_NtfX = -1

            VerificaNota = False
            ' File names combine the prefix, the store code and an extension derived from the
            ' date. For store 01 this gives ntfc01 with that date's extension, and the matching
            ' ntfd01 name for the items.
            sArquivoNTFC = "ntfc" & sCodLoja & "." & oData.ConvData(sDtNota, "T"c)
            sArquivoNTFD = "ntfd" & sCodLoja & "." & oData.ConvData(sDtNota, "T"c)

            ' Any .cdx index beside each day's file is deleted before the file is opened, so the
            ' open never uses an index file left from an earlier run.
            If System.IO.File.Exists(sPathDBF & IO.Path.GetFileNameWithoutExtension(sArquivoNTFC) & ".cdx") Then System.IO.File.Delete(sPathDBF & IO.Path.GetFileNameWithoutExtension(sArquivoNTFC) & ".cdx")
            If System.IO.File.Exists(sPathDBF & IO.Path.GetFileNameWithoutExtension(sArquivoNTFD) & ".cdx") Then System.IO.File.Delete(sPathDBF & IO.Path.GetFileNameWithoutExtension(sArquivoNTFD) & ".cdx")

            ' Both the header file and the item file must exist; if either is missing, the result
            ' stays False without an error.
            If System.IO.File.Exists(sPathDBF & sArquivoNTFC) Then
                If System.IO.File.Exists(sPathDBF & sArquivoNTFD) Then
                    Conexao.ADOSeven.DBF.AbreTMP(iPosição_Ntfc, "ntfc", sPathDBF & sArquivoNTFC, sPathDBF, "", "ntfc", "", False, True, True, True)
                    Conexao.ADOSeven.DBF.AbreTMP(iPosição_Ntfd, "ntfd", sPathDBF & sArquivoNTFD, sPathDBF, "", "ntfd", "", False, True, True, True)
                    ' DB_NOTAS.dbf is read from sPathDBFE, not from the day's folder, and is
                    ' opened with dt_emis passed as its key.
                    Conexao.ADOSeven.DBF.AbreTMP(iPosicao_NtfX, "ntf", sPathDBFE & "DB_NOTAS.dbf", sPathDBF, "dt_emis;", "ntf", "", False, True, True, False)
                    ' AbreTMP reports failure by leaving the slot below zero, so all three slots
                    ' must be valid before any table is built.
                    If iPosição_Ntfc >= 0 AndAlso iPosição_Ntfd >= 0 AndAlso iPosicao_NtfX >= 0 Then
                        ConstrucaoNtfc(dtNTFC)
                        ConstrucaoNtfd(dtNTFD)
                        ConstrucaoDbNota(dtNota)
                        ' Rewinds each table so that reading starts at the first record.
                        Conexao.ADOSeven.DBF.RFirst(iPosição_Ntfc)
                        Conexao.ADOSeven.DBF.RFirst(iPosição_Ntfd)
                        Conexao.ADOSeven.DBF.RFirst(iPosicao_NtfX)

                        While Not Conexao.ADOSeven.DBF.EOF(iPosição_Ntfc)
                            ' Values are passed by position, so their order must match the column
                            ' order that ConstrucaoNtfc defines. The whole day file is copied,
                            ' because the file name already selects the date.
                            dtNTFC.Rows.Add(
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_cfop").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_cfop1").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_cgc").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_dat").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_ies").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_mod").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_nro").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_ser").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_sit"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_sser").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_trb"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_uf").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_bas"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_bsb"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_icm"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_ise"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_out"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_sub"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfc, "Ntf_vlt")
                                            )
                            Conexao.ADOSeven.DBF.RNext(iPosição_Ntfc)
                        End While

                        ' Copies every item record in the same positional way, in the column order
                        ' defined by ConstrucaoNtfd.
                        While Not Conexao.ADOSeven.DBF.EOF(iPosição_Ntfd)
                            dtNTFD.Rows.Add(
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_cfop").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_cfop1").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_cgc").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_cst").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_des").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_dfab"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_dval"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_lote").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_mod").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_nro").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_prd").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_ser").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_sser").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_stb").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_trb"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_unva").Trim,
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_bas"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_dsc"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_ipi"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_qtd"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_sub"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_vlicm"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_vlp"),
                                            Conexao.ADOSeven.DBF.FieldAsString(iPosição_Ntfd, "Ntf_vlpl")
                                            )
                            Conexao.ADOSeven.DBF.RNext(iPosição_Ntfd)
                        End While

                        While Not Conexao.ADOSeven.DBF.EOF(iPosicao_NtfX)

                            ' Only note records whose dt_emis equals the requested date exactly,
                            ' untrimmed, and whose ST_REG trimmed and upper-cased is E are kept.
                            If Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "dt_emis") = sDtNota AndAlso Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ST_REG").Trim.ToUpper = "E" Then
                                ' These rows later supply NR_NOTA, DT_EMIS, nr_cgcpf and ds_fanta
                                ' to SobeCompra, so their positions in ConstrucaoDbNota's columns
                                ' must stay aligned with this list.
                                dtNota.Rows.Add(
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "nr_vda").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "dt_emis").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "nr_nota").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "cd_maq").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "qt_itens"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "vl_brt"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "vl_dsc"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "vl_liq"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "qt_prd"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "st_reg").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "nr_cgcpf").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ds_fanta").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ds_bair").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ds_compl").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ds_end").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ds_munic").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "cd_uf").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "nr_cep").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "nr_fone").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "vl_fret"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "vl_segu"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "vl_desp"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "inf_adic1").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "inf_adic2").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "inf_adic3").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "qt_parc"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "vl_parc"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "nr_perio"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "dt_venc"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ntf_ser").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ntf_mod").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_razsc").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_placa").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_ufcar").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_cgcpf").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_ender").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_munic").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_dest").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_ies").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_qtde"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_espec"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_marca").Trim,
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_num"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_pbrut"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_pliq"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "tr_frpc"),
                                                 Conexao.ADOSeven.DBF.FieldAsString(iPosicao_NtfX, "ch_aces").Trim
                                                )
                            End If
                            Conexao.ADOSeven.DBF.RNext(iPosicao_NtfX)
                        End While
                        ' All three tables need rows. For example, a day with headers and items
                        ' but no E-status note in DB_NOTAS returns False, and SobeCompra skips it.
                        VerificaNota = (dtNTFC.Rows.Count > 0 AndAlso dtNTFD.Rows.Count > 0 AndAlso dtNota.Rows.Count > 0)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Sets False and rethrows, so the caller sees the error rather than a False result.
            VerificaNota = False
            Throw ex
        Finally
            ' Runs on success and on error alike, closing only the slots that were opened, so each
            ' call leaves no DBF table open.
            If iPosição_Ntfc >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iPosição_Ntfc)
            If iPosição_Ntfd >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iPosição_Ntfd)
            If iPosicao_NtfX >= 0 Then Conexao.ADOSeven.DBF.CloseDBF(iPosicao_NtfX)
        End Try


    End Function

End Class
