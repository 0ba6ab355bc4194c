' Builds a fixed-width SINTEGRA text file for one store and period from database queries, and
' optionally a tab-separated criticism file that compares ECF day totals. Main collects the dates
' and the chosen record types from two dialogs. Gerar_Sintegra then always emits records 10 and
' 11, runs each selected builder in a fixed order, and calls S_99 last. Every builder returns its
' lines and registers its line count in _dt90, which S_99 turns into the 90 and 99 totals. The
' builders share _sAux, _oComando, the store identity from S_10 and flags set earlier in the run,
' so their order matters.
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports Auxiliares
Imports Almevik

''' <summary>
''' An instance can generate one file. Gerar_Sintegra adds the _dt90 columns, and adding the same
''' column names a second time raises. _dt90 rows and _sProduto also keep growing for as long as the
''' instance lives.
''' </summary>
Public Class Sintegra
    ''' <summary>
    ''' As String applies to every name in the list, so all ten are Strings. _sAux is scratch text
    ''' shared by the record builders. Most of them clear it before appending, so its value only
    ''' means something right after the builder that filled it. S_10 sets _sCNPJ and _sInscricao,
    ''' and S_99 reads them.
    ''' </summary>
    Dim _sDtaInicial, _sDtaFinal, _sCaminho, _sArquivo, _sLinha, _sAux, _sNota, _sCNPJ, _sInscricao, _sFileCritica As String
    ''' <summary>
    ''' Each builder replaces this with a fresh command. CriticaDadosECFVendas reuses whichever
    ''' command S_60 left here, together with the connection that S_60 bound to it.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' One reader serves every query. The Boolean that GenericReadSql returns decides whether a
    ''' builder looks at the filled table or data set at all.
    ''' </summary>
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Receives the whole file text in a single append once S_99 has run, and is then written to
    ''' disk as one string.
    ''' </summary>
    Dim _sbDados As New System.Text.StringBuilder
    ''' <summary>
    ''' Kept as a field so that the Finally block in Gerar_Sintegra can close the writer when the
    ''' write fails after it was opened.
    ''' </summary>
    Dim oWrite As StreamWriter = Nothing
    Dim oShowAlert As Auxiliares.FrmShowAlert
    Dim _oData As New Auxiliares.Data
    Dim _sContador As String
    ''' <summary>
    ''' Holds one row per emitted record type: ITEM is the two-character code and QUANTIDADE is the
    ''' number of lines written. A builder adds its row only when it wrote lines. S_99 walks the
    ''' rows in insertion order, so the 90 lines follow the order in which the records were emitted.
    ''' </summary>
    Dim _dt90 As New DataTable
    ''' <summary>
    ''' Holds the record types chosen in the filter dialog, one REGISTRO value per row. VerMarcado
    ''' filters on that column, so the table Main copies here must carry it before Gerar_Sintegra
    ''' runs.
    ''' </summary>
    Dim _dtSel As New DataTable
    ''' <summary>
    ''' Created with the instance and shown by Main. Its _dtSel replaces the one in this class only
    ''' when the selection is accepted.
    ''' </summary>
    Dim frmFiltro As New FormFiltro
    ''' <summary>
    ''' Set when record 74 is generated, and passed to the S_75 and S_88E queries. That is why 74
    ''' always runs before 75 and 88.
    ''' </summary>
    Dim _b74Marcado As Boolean = False
    ''' <summary>
    ''' A comma-separated list of quoted product codes, each followed by a line break. It is filled
    ''' from the record 54 rows and from the monthly product rows in S_60. For example, codes A then
    ''' B give 'A', a line break, then ,'B' and a line break.
    ''' </summary>
    Dim _sProduto As String = String.Empty
    ''' <summary>
    ''' _b50 and _b60 turn True when records 50 and 60 are generated, and both go into the S_75
    ''' query. Nothing in the class sets them back to False.
    ''' </summary>
    Dim _b50, _b60 As Boolean
    ''' <summary>
    ''' The store code used by every query. Main fills it from ProPublicas.sCodLoja only when it is
    ''' still empty, so a caller can pick another store by setting it before Main.
    ''' </summary>
    Public _sLoja As String = String.Empty

#Region " Funções Uteis "
    ''' <summary>
    ''' Reorders a date string by position using Mid. For example, 20240315 gives 15032024, and with
    ''' sMes True it gives only month and year, 032024. Mid returns an empty piece instead of
    ''' failing when the start lies past the end, so short input yields a shorter result.
    ''' </summary>
    Private Function FormataData(ByVal sData As String, Optional ByRef sMes As Boolean = False) As String
        Dim sAux As String
        Try
            If sMes Then
                sAux = Mid(sData, 5, 2) + Mid(sData, 1, 4)
            Else
                sAux = Mid(sData, 7, 2) + Mid(sData, 5, 2) + Mid(sData, 1, 4)
            End If
            FormataData = sAux
        Catch ex As Exception
            Throw New Exception("FormataData -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Sintegra "
    ''' <summary>
    ''' Assembles and writes the file to SINTEGRA\Sintegra.txt under the current directory. The
    ''' criticism file goes in the same folder under a name built with TimeStamp. Records 10 and 11
    ''' are always written. The others follow the filter selection but always in the order 50, 51,
    ''' 53, 54, 60, 74, 75, 88, whatever order the user picked. The builders read the period from
    ''' _sDtaInicial and _sDtaFinal, which Main sets before calling.
    ''' </summary>
    Protected Sub Gerar_Sintegra(ByVal wTela As IWin32Window, ByRef sDtaInicio As String, ByRef sDtaFim As String, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)
        Try
            _sArquivo = "Sintegra.txt"
            _sCaminho = CurDir() & "\SINTEGRA"
            ' The file name is appended further down by plain concatenation, with no separator
            ' added, so the folder string must end in the separator passed here.
            Publicas.objAUX.AjeitaPath(_sCaminho, "\")
            If Not IO.Directory.Exists(_sCaminho) Then IO.Directory.CreateDirectory(_sCaminho)
            ' Combined before the file name is appended to _sCaminho, so the criticism file lands
            ' in the folder itself, next to Sintegra.txt.
            _sFileCritica = IO.Path.Combine(_sCaminho, "critica_sintegra_" & Publicas.objDATA.TimeStamp(0) & ".txt")
            _sCaminho &= _sArquivo

            ' This progress window is closed after S_99 returns but before the file is written. An
            ' exception in a builder leaves it open.
            oShowAlert = New Auxiliares.FrmShowAlert
            oShowAlert.lblMSG.Text = "Gerando Sintegra ..."
            ' Show followed by both Refresh calls paints the label before the queries start. The
            ' builders run on this same thread and block it until they finish.
            oShowAlert.Show()
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' The columns are created here, before any builder runs, because every builder that
            ' writes lines adds a count row to _dt90.
            With _dt90.Columns
                .Add("ITEM", GetType(System.String))
                .Add("QUANTIDADE", GetType(System.Int32))
            End With
            ' Record 10 must come first. Besides its own line, it stores the CNPJ and INS_EST
            ' values that S_99 repeats on every 90 line.
            _sLinha = S_10()
            _sLinha &= S_11()

            ' In a single-line If, every statement after Then, including those after the colon,
            ' belongs to the condition. So the flag is set only when the record is actually
            ' generated.
            If VerMarcado(_dtSel, "50") Then _b50 = True : _sLinha &= S_50(sForne)
            If VerMarcado(_dtSel, "51") Then _sLinha &= S_51(sForne)
            If VerMarcado(_dtSel, "53") Then _sLinha &= S_53(sForne)
            If VerMarcado(_dtSel, "54") Then _sLinha &= S_54(sForne)
            If VerMarcado(_dtSel, "60") Then _b60 = True : _sLinha &= S_60(bHomol)
            ' Runs before 75 and 88 so that _b74Marcado already has its final value when those
            ' queries are built.
            If VerMarcado(_dtSel, "74") Then _b74Marcado = True : _sLinha &= S_74()
            If VerMarcado(_dtSel, "75") Then _sLinha &= S_75(sForne, bHomol)
            If VerMarcado(_dtSel, "88") Then _sLinha &= S_88E()

            ' Goes last because it reads the counts that every earlier builder placed in _dt90.
            _sLinha &= S_99()
            _sbDados.Append(_sLinha)
            oShowAlert.Close()
            ' The text is never empty, because S_99 always ends with a character, so any old file
            ' is removed. This matters because FileMode.OpenOrCreate does not truncate: a shorter
            ' text written over an existing file would leave the old tail in place.
            If _sbDados.ToString <> String.Empty AndAlso File.Exists(_sCaminho) Then File.Delete(_sCaminho)
            ' Encoding.Default writes the text in the platform's default encoding instead of the
            ' encoding StreamWriter uses when none is given.
            oWrite = New StreamWriter(New FileStream(_sCaminho, FileMode.OpenOrCreate), System.Text.Encoding.Default)
            ' One more line break after the end-of-file marker, CR LF as every record's.
            oWrite.Write(_sbDados.ToString & vbNewLine)
            ' Closed here so the file is complete before Explorer opens it. The Finally block
            ' closes the writer again, and a second Close or Dispose on a StreamWriter has no
            ' effect.
            oWrite.Close() : oWrite.Dispose()

            ' Opens an Explorer window with the new file selected. UseShellExecute lets the bare
            ' name explorer be resolved.
            Dim oProcess As New System.Diagnostics.Process
            With oProcess
                .StartInfo.UseShellExecute = True
                .StartInfo.FileName = "explorer"
                .StartInfo.Arguments = "/select," & Publicas.objSTR.QuotedStr(_sCaminho, False)
                .StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
                .Start()
            End With
            ' The criticism path is added only when that file exists. CriticaCriarArquivo creates
            ' it only when it has text to write.
            MessageBox.Show(wTela, "Arquivo Sintegra Gerado com Sucesso !" & vbNewLine & "Loja " & Publicas.drEmpresa("DSC_LOJA") & vbNewLine & _sCaminho & If(IO.File.Exists(_sFileCritica), vbNewLine + vbNewLine + "** Arquivo de Critica: " + vbNewLine + _sFileCritica, ""), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            ' Prefixes the method name, as most methods here do, so the final message lists the
            ' chain of failing methods one per line.
            Throw New Exception("Gerar_Sintegra -" & vbNewLine & ex.Message)
        Finally
            ' Closes the writer when a failure happens after it was created. Disposing it again
            ' after a successful close has no effect.
            If oWrite IsNot Nothing Then
                oWrite.Close() : oWrite.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The period dialog must return OK, and the filter dialog must give at least one record type
    ''' with _bf9 False. Otherwise nothing is generated and no message is shown.
    ''' </summary>
    Sub Main(ByVal wTela As IWin32Window, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)
        Dim oForm As New FormData001
        Dim oResult As Windows.Forms.DialogResult
        Dim bSel As Boolean = False
        Try
            oForm.TipoDataDefault = "MA"
            oResult = oForm.ShowDialog(wTela)
            If oResult = Windows.Forms.DialogResult.OK Then

                bSel = False
                ' The filter dialog's own result is not checked. Only its _bf9 flag and its
                ' selection table decide whether to continue.
                frmFiltro.ShowDialog(wTela)
                If Not frmFiltro._bf9 AndAlso frmFiltro._dtSel.Rows.Count > 0 Then
                    _dtSel = frmFiltro._dtSel
                    bSel = True
                End If

                If bSel Then
                    'Recupera a Loja
                    If _sLoja = String.Empty Then _sLoja = ProPublicas.sCodLoja

                    ' These strings are used verbatim in records 10, 74 and 75, passed into the
                    ' query builders, and extended with times in CriticaDadosECFVendas. Their
                    ' format is therefore whatever FormData001 returns.
                    _sDtaInicial = oForm.sDtInicio : _sDtaFinal = oForm.sDtFinal
                    Gerar_Sintegra(wTela, _sDtaInicial, _sDtaFinal, sForne, bHomol)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Main -" & vbNewLine & ex.Message)
        End Try
    End Sub

#Region " Registro_10 "
    ''' <summary>
    ''' Builds the single record 10 from the first row of the store query. Number fields are
    ''' zero-filled on the left, text fields are space-filled on the right, and the period dates and
    ''' three code columns follow as returned. _sAux is not cleared first, so when there is no row
    ''' the method returns whatever _sAux held, and _sCNPJ stays unset.
    ''' </summary>
    Protected Function S_10() As String
        Dim dt As New DataTable
        Try
            ' Every builder creates a new command but binds it to the shared GenericConnection, so
            ' all queries run through that one connection.
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_10(_sLoja)
            ' The Rows.Count test guards the Rows(0) access below. A failed read and an empty
            ' result are treated the same way.
            If _oAdo.GenericReadSql(dt, _oComando, "S_10", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                With dt.Rows(0)
                    _sAux = .Item("TIPO").ToString &
                            Publicas.objSTR.PadL(.Item("CNPJ").ToString, 14, "0"c) &
                            Publicas.objSTR.PadR(.Item("INS_EST").ToString, 14, " "c) &
                            Publicas.objSTR.PadR(.Item("NOME_CONTRIBUINTE").ToString, 35, " "c) &
                            Publicas.objSTR.PadR(.Item("MUNICIPIO").ToString, 30, " "c) &
                            Publicas.objSTR.PadR(.Item("UF").ToString, 2, " "c) &
                            Publicas.objSTR.PadL(.Item("FAX").ToString, 10, "0"c) &
                            _sDtaInicial & _sDtaFinal &
                            .Item("COD_ID").ToString & .Item("COD_NA").ToString & .Item("COD_FIN_MAG").ToString &
                            vbNewLine
                    ' Kept unpadded. S_99 pads both values to 14 with spaces on every 90 line.
                    _sCNPJ = .Item("CNPJ").ToString
                    _sInscricao = .Item("INS_EST").ToString
                End With
            End If
            S_10 = _sAux
            Exit Function
        Catch ex As Exception
            Throw New Exception("S_10 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_11 "
    ''' <summary>
    ''' Builds the single record 11, with address and contact, from the first row of the store
    ''' query. Text is space-filled on the right, and the number, CEP and phone are zero-filled on
    ''' the left. It returns an empty string when the read fails or finds no row.
    ''' </summary>
    Protected Function S_11() As String
        Dim dt As New DataTable
        Try
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_11(_sLoja)
            If _oAdo.GenericReadSql(dt, _oComando, "S_11", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                With dt.Rows(0)
                    _sAux = .Item("TIPO").ToString &
                            Publicas.objSTR.PadR(.Item("LOGRADOURO").ToString, 34, " "c) &
                            Publicas.objSTR.PadL(.Item("NRO_IMOVEL").ToString, 5, "0"c) &
                            Publicas.objSTR.PadR(.Item("DSC_COMPLEMENTO").ToString, 22, " "c) &
                            Publicas.objSTR.PadR(.Item("DSC_BAIRRO").ToString, 15, " "c) &
                            Publicas.objSTR.PadL(.Item("NRO_CEP").ToString, 8, "0"c) &
                            Publicas.objSTR.PadR(.Item("CONTATO").ToString, 28, " "c) &
                            Publicas.objSTR.PadL(.Item("TELEFONE").ToString, 12, "0"c) &
                            vbNewLine
                End With
            End If
            S_11 = _sAux
            Exit Function
        Catch ex As Exception
            Throw New Exception("S_11 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_50 "
    ''' <summary>
    ''' Builds one record 50 line per invoice row for the store, period and sForne filter. The query
    ''' must return at least two result sets with the columns of the first. They are merged and
    ''' sorted by DTA_EMISSAO so the rows of both sets interleave by date. The 50 count row is added
    ''' only when lines were written.
    ''' </summary>
    Protected Function S_50(ByVal sForne As String) As String
        Dim ds As New DataSet
        Dim dtInterno As New DataTable
        Dim dtDados As New DataTable

        Dim iLoop As Integer = 0
        Dim iQtd As Integer = 0

        Dim sNota As String = String.Empty

        Try
            dtInterno = New DataTable
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_50(_sLoja, _sDtaInicial, _sDtaFinal, sForne)
            If _oAdo.GenericReadSql(ds, _oComando, "S_50", Nothing, True) Then
                ' Requiring rows in either set keeps the merged table non-empty. CopyToDataTable
                ' needs that, because it throws on an empty row sequence.
                If ds.Tables(0).Rows.Count > 0 OrElse ds.Tables(1).Rows.Count > 0 Then
                    ' Clone copies only the schema of the first set, and the rows of both sets are
                    ' imported into it.
                    dtDados = ds.Tables(0).Clone
                    'Monta DataTable Unico
                    Do While iLoop < 2
                        For i = 0 To ds.Tables(iLoop).Rows.Count - 1
                            Dim dr As DataRow = ds.Tables(iLoop).Rows(i)
                            dtDados.ImportRow(ds.Tables(iLoop).Rows(i))
                        Next
                        iLoop += 1
                    Loop

                    ' The filter expression is blank, so only the sort applies: emission date
                    ' ascending across both sets.
                    dtInterno = dtDados.Select(" ", " DTA_EMISSAO ASC").CopyToDataTable
                    If dtInterno.Rows.Count > 0 Then
                        For i = 0 To dtInterno.Rows.Count - 1
                            With dtInterno.Rows(i)
                                sNota = .Item("NRO_NOTA").ToString
                                ' Only the last six characters of the invoice number fit the
                                ' field, so 1234567 becomes 234567. The PadL call below zero-fills
                                ' shorter numbers to six, so 123 becomes 000123.
                                If sNota.Length > 6 Then sNota = sNota.Substring(sNota.Length - 6, 6)

                                ' Amounts go through FormatDec with two decimals, lose the comma
                                ' and are zero-filled. A value formatted as 1234,56 becomes 123456
                                ' and is written 0000000123456 in the 13-wide field. ALIQUOTA
                                ' follows the same steps in four positions, so 17,00 becomes 1700.
                                _sAux &= .Item("TIPO").ToString &
                                        Publicas.objSTR.PadL(.Item("CNPJ").ToString, 14, "0"c) &
                                        Publicas.objSTR.PadR(.Item("INSEST").ToString, 14, " "c) &
                                        .Item("DTA_EMISSAO").ToString &
                                        Publicas.objSTR.PadR(.Item("UF").ToString, 2, " "c) &
                                        Publicas.objSTR.PadR(.Item("MODELO").ToString, 2, " "c) &
                                        Publicas.objSTR.PadR(.Item("SERIE").ToString, 3, " "c) &
                                        Publicas.objSTR.PadL(sNota, 6, "0"c) &
                                        Publicas.objSTR.PadL(.Item("CFOP").ToString, 4, "0"c) &
                                        .Item("EMITENTE").ToString &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_TOTAL").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_BASE").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_ICMS").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_ISENTO").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_OUTROS").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("ALIQUOTA").ToString, 2, True).Replace(",", ""), 4, "0"c) &
                                        .Item("SITUACAO").ToString.PadRight(1, " "c) &
                                        vbNewLine
                            End With
                        Next
                        ' Each merged row produced exactly one line, so the row count is the line
                        ' count.
                        iQtd = dtInterno.Rows.Count
                        _dt90.Rows.Add("50", iQtd)
                    End If
                End If
            End If
            S_50 = _sAux
        Catch ex As Exception
            Throw New Exception("S_50 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_51 "
    ''' <summary>
    ''' Builds record 51 lines in the same way as S_50: two merged result sets sorted by date, one
    ''' line per row. This record carries the IPI amount and a 20-space filler before SITUACAO. CNPJ
    ''' is space-filled on the right here, not zero-filled on the left.
    ''' </summary>
    Protected Function S_51(ByVal sForne As String) As String
        Dim ds As New DataSet
        Dim dtInterno As New DataTable
        Dim dtDados As New DataTable

        Dim iLoop As Integer = 0
        Dim iQtd As Integer = 0
        Try
            dtInterno = New DataTable
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_51(_sLoja, _sDtaInicial, _sDtaFinal, sForne)
            If _oAdo.GenericReadSql(ds, _oComando, "51", Nothing, True) Then
                ' The same guard as in S_50: either set must have rows, so that CopyToDataTable
                ' receives a non-empty sequence.
                If ds.Tables(0).Rows.Count > 0 OrElse ds.Tables(1).Rows.Count > 0 Then
                    dtDados = ds.Tables(0).Clone
                    'Monta DataTable Unico
                    Do While iLoop < 2
                        For i = 0 To ds.Tables(iLoop).Rows.Count - 1
                            Dim dr As DataRow = ds.Tables(iLoop).Rows(i)
                            dtDados.ImportRow(ds.Tables(iLoop).Rows(i))
                        Next
                        iLoop += 1
                    Loop

                    dtInterno = dtDados.Select(" ", " DTA_EMISSAO ASC").CopyToDataTable
                    If dtInterno.Rows.Count > 0 Then
                        For i = 0 To dtInterno.Rows.Count - 1
                            With dtInterno.Rows(i)
                                ' DTA_EMISSAO and SITUACAO use String.PadRight, which only adds
                                ' spaces and never shortens. The other fields go through the
                                ' Publicas.objSTR helpers.
                                _sAux &= .Item("TIPO").ToString &
                                        Publicas.objSTR.PadR(.Item("CNPJ").ToString, 14, " "c) &
                                        Publicas.objSTR.PadR(.Item("INSEST").ToString, 14, " "c) &
                                        .Item("DTA_EMISSAO").ToString.PadRight(8, " "c) &
                                        Publicas.objSTR.PadR(.Item("UF").ToString, 2, " "c) &
                                        Publicas.objSTR.PadR(.Item("SERIE").ToString, 3, " "c) &
                                        Publicas.objSTR.PadL(.Item("NRO_NOTA").ToString, 6, "0"c) &
                                        Publicas.objSTR.PadL(.Item("CFOP").ToString, 4, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_TOTAL").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_IPI").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_ISENTO").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_OUTROS").ToString, 2, True).Replace(",", ""), 13, "0"c) &
                                        Publicas.objSTR.PadR(String.Empty, 20, " "c) &
                                        .Item("SITUACAO").ToString.PadRight(1, " "c) &
                                        vbNewLine
                            End With
                        Next
                        iQtd = dtInterno.Rows.Count
                        _dt90.Rows.Add("51", iQtd)
                    End If
                End If
            End If
            S_51 = _sAux
        Catch ex As Exception
            Throw New Exception("S_51 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_53 "
    ''' <summary>
    ''' Builds record 53 lines from two merged result sets sorted by date, with the base, ICMS and
    ''' DESPESAS amounts. MODELO and EMITENTE are written exactly as the query returns them, so
    ''' their width comes from the query.
    ''' </summary>
    Protected Function S_53(ByVal sForne As String) As String
        Dim ds As New DataSet
        ' dtDados receives its table from Clone below and is only used inside that same branch.
        Dim dtInterno, dtDados As DataTable
        Dim iLoop As Integer = 0
        Dim iQtd As Integer = 0
        Try
            dtInterno = New DataTable
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_53(_sLoja, _sDtaInicial, _sDtaFinal, sForne)
            If _oAdo.GenericReadSql(ds, _oComando, "S_53", Nothing, True) Then
                If ds.Tables(0).Rows.Count > 0 OrElse ds.Tables(1).Rows.Count > 0 Then
                    dtDados = ds.Tables(0).Clone
                    'Monta DataTable Unico
                    Do While iLoop < 2
                        For i = 0 To ds.Tables(iLoop).Rows.Count - 1
                            Dim dr As DataRow = ds.Tables(iLoop).Rows(i)
                            dtDados.ImportRow(ds.Tables(iLoop).Rows(i))
                        Next
                        iLoop += 1
                    Loop
                    dtInterno = dtDados.Select(" ", " DTA_EMISSAO ASC").CopyToDataTable

                    If dtInterno.Rows.Count > 0 Then
                        For i = 0 To dtInterno.Rows.Count - 1
                            With dtInterno.Rows(i)
                                _sAux = _sAux & .Item("TIPO").ToString & _
                                                Publicas.objSTR.PadL(.Item("CNPJ").ToString, 14, "0"c) & _
                                                Publicas.objSTR.PadR(.Item("INSEST").ToString, 14, " "c) & _
                                                .Item("DTA_EMISSAO").ToString & _
                                                Publicas.objSTR.PadR(.Item("UF").ToString, 2, " "c) & _
                                                .Item("MODELO").ToString & _
                                                Publicas.objSTR.PadR(.Item("SERIE").ToString, 3, " "c) & _
                                                Publicas.objSTR.PadL(.Item("NRO_NOTA").ToString, 6, "0"c) & _
                                                Publicas.objSTR.PadL(.Item("CFOP").ToString, 4, "0"c) & _
                                                .Item("EMITENTE").ToString & _
                                                Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_BASE").ToString, 2, True).Replace(",", ""), 13, "0"c) & _
                                                Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_ICMS").ToString, 2, True).Replace(",", ""), 13, "0"c) & _
                                                Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("DESPESAS").ToString, 2, True).Replace(",", ""), 13, "0"c) & _
                                                Publicas.objSTR.PadR(.Item("SITUACAO").ToString, 1, " "c) & _
                                                Publicas.objSTR.PadR(.Item("BRANCO").ToString, 30, " "c) & _
                                                vbNewLine
                            End With
                        Next
                        ' iQtd starts at zero, so this equals the number of lines just written.
                        iQtd = iQtd + dtInterno.Rows.Count
                        _dt90.Rows.Add("53", iQtd)
                    End If
                End If
            End If
            S_53 = _sAux
        Catch ex As Exception
            Throw New Exception("S_53 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_54 "
    ''' <summary>
    ''' Builds record 54 item lines, one per row. The rows are sorted by CNPJ, SERIE, NOTA and
    ''' NUMERO so each invoice's items sit together in item order. Quantities use three decimals in
    ''' 11 positions, so 2,500 becomes 00000002500. Amounts use two decimals in 12 positions. Each
    ''' non-empty PRODUTO is also added to _sProduto.
    ''' </summary>
    Protected Function S_54(ByVal sForne As String) As String
        Dim ds As New DataSet
        Dim dtInterno As New DataTable
        Dim dtDados As New DataTable

        Dim iLoop As Integer = 0
        Dim iQtd As Integer = 0

        Dim sNota As String = String.Empty
        Try
            dtInterno = New DataTable
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_54(_sLoja, _sDtaInicial, _sDtaFinal, sForne)
            If _oAdo.GenericReadSql(ds, _oComando, "S_54", Nothing, True) Then
                If ds.Tables(0).Rows.Count > 0 OrElse ds.Tables(1).Rows.Count > 0 Then
                    dtDados = ds.Tables(0).Clone
                    'Monta DataTable Unico
                    Do While iLoop < 2
                        For i = 0 To ds.Tables(iLoop).Rows.Count - 1
                            Dim dr As DataRow = ds.Tables(iLoop).Rows(i)
                            dtDados.ImportRow(ds.Tables(iLoop).Rows(i))
                        Next
                        iLoop += 1
                    Loop

                    ' The sort uses the full NOTA value. The cut to six characters happens only
                    ' when the line is built.
                    dtInterno = dtDados.Select(" ", " CNPJ ASC ,SERIE ASC, NOTA ASC ,NUMERO ASC ").CopyToDataTable
                    If dtInterno.Rows.Count > 0 Then
                        For i = 0 To dtInterno.Rows.Count - 1
                            With dtInterno.Rows(i)
                                ' As in S_50, a number longer than six characters keeps only its
                                ' last six digits.
                                sNota = .Item("NOTA").ToString
                                If sNota.Length > 6 Then sNota = sNota.Substring(sNota.Length - 6, 6)

                                ' MODELO is right-filled with zeros rather than spaces, and
                                ' PER_TRIBUTACAO is packed into four digits; a rate formatted as
                                ' 12,00 is written 1200.
                                _sAux &=
                                        .Item("TIPO").ToString &
                                        Publicas.objSTR.PadL(.Item("CNPJ").ToString, 14, "0"c) &
                                        Publicas.objSTR.PadR(.Item("MODELO").ToString, 2, "0"c) &
                                        Publicas.objSTR.PadR(.Item("SERIE").ToString, 3, " "c) &
                                        Publicas.objSTR.PadL(sNota, 6, "0"c) &
                                        Publicas.objSTR.PadL(.Item("CFOP").ToString, 4, "0"c) &
                                        Publicas.objSTR.PadR(.Item("CST").ToString, 3, " "c) &
                                        Publicas.objSTR.PadL(.Item("NUMERO").ToString, 3, "0"c) &
                                        Publicas.objSTR.PadR(.Item("PRODUTO"), 14, " "c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("QUANTIDADE"), 3, True).ToString.Replace(",", ""), 11, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VALOR").ToString, 2, True).Replace(",", ""), 12, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("DESCONTO").ToString, 2, True).Replace(",", ""), 12, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VALOR_BASE").ToString, 2, True).Replace(",", ""), 12, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VALOR_SUBSTITUICAO").ToString, 2, True).Replace(",", ""), 12, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_IPI").ToString, 2, True).Replace(",", ""), 12, "0"c) &
                                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("PER_TRIBUTACAO").ToString, 2, True).Replace(",", ""), 4, "0"c) &
                                        vbNewLine

                                ' A comma goes before every code after the first, and each code
                                ' ends with a line break. A product that appears on several items
                                ' is added again each time.
                                If .Item("PRODUTO").ToString <> String.Empty Then
                                    If _sProduto <> String.Empty Then
                                        _sProduto &= ","
                                    End If
                                    _sProduto &= "'" & .Item("PRODUTO").ToString & "'" & vbNewLine
                                End If
                            End With
                        Next
                        ' One line per sorted row, so this is the record 54 line count.
                        iQtd = dtInterno.Rows.Count
                        _dt90.Rows.Add("54", iQtd)
                    End If
                End If
            End If
            S_54 = _sAux
        Catch ex As Exception
            Throw New Exception("S_54 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_60 "
    ''' <summary>
    ''' Builds the ECF records 60 from one query that returns six result sets. Set 0 lists each
    ''' serie, terminal and day; sets 1 to 4 hold the matching day totals, per-tax-code totals,
    ''' product rows and item rows. Set 5 holds monthly product rows, written after the day loop. It
    ''' also feeds per-serie, per-day amounts into CriticaSintegra entries for the criticism. It
    ''' returns an empty string when the read fails or set 0 is empty.
    ''' </summary>
    Protected Function S_60(Optional bHomol As Boolean = False) As String
        Dim ds As New DataSet
        Dim dtInterno As DataTable
        Dim dtFiltro() As DataRow
        Dim sRowFilter, sSerieECF, sData, sTributo, sNroSerieCricita, sCodigoTriburo As String
        sData = String.Empty : sSerieECF = String.Empty : sRowFilter = String.Empty : sNroSerieCricita = String.Empty
        ' Set before the Try so that a failed read, which reaches neither Return, still yields an
        ' empty string.
        S_60 = String.Empty
        ' iCont counts every line appended, across all days and set 5, and becomes the single
        ' count row for 60.
        Dim iCont As Integer = 0
        Dim oCriticaSintegra As CriticaSintegra
        Try
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_60(_sLoja, _sDtaInicial, _sDtaFinal, bHomol)
            If _oAdo.GenericReadSql(ds, _oComando, "60", Nothing, True) Then
                If ds.Tables(0).Rows.Count > 0 Then
                    oCriticaSintegra = New CriticaSintegra
                    ' Holds one entry per NroSerie and Data pair, created on demand as set-0 rows
                    ' are read.
                    oCriticaSintegra.ECFs = New List(Of CriticaSintegra.CSECFs)
                    For i = 0 To ds.Tables(0).Rows.Count - 1
                        With ds.Tables(0).Rows(i)
                            'Totais do Dia
                            'IMPORTANTE , NA QUERI 01 A DATA SERVE DE ENTRADA DE DADOS PARA BUSCAR 
                            'AS OUTRAS INFORMAÇÕES DAS QUERYS 02-03-04 E CUSTOMBOV

                            sData = .Item("DTA_EMISSAO").ToString
                            ' The terminal is used in the row filter but not in the entry key.
                            sSerieECF = .Item("NRO_TERMINAL").ToString
                            sNroSerieCricita = .Item("NRO_SERIE").ToString
                        End With

                        ' The entry key is serie and date only. Two set-0 rows with the same serie
                        ' and day but different terminals therefore share one entry while it is
                        ' still in the list, and their amounts add up.
                        Dim nPos As Integer = oCriticaSintegra.ECFs.FindIndex(Function(oECF As CriticaSintegra.CSECFs) oECF.NroSerie = sNroSerieCricita AndAlso oECF.Data = sData)
                        If nPos < 0 Then
                            oCriticaSintegra.ECFs.Add(New CriticaSintegra.CSECFs With {.Data = sData, .NroSerie = sNroSerieCricita})
                            nPos = oCriticaSintegra.ECFs.Count - 1
                        End If

                        ' Every detail set is filtered by the serie, terminal and date of the
                        ' current set-0 row. The values are quoted into the expression, so they
                        ' are compared as text.
                        sRowFilter = "NRO_SERIE ='" & sNroSerieCricita & "' AND NRO_TERMINAL ='" & sSerieECF & "' AND DTA_EMISSAO ='" & sData & "'"

                        'TOTAL-A diversas aliquotas - CASO NAO EXISTA ECF-VENDAS 
                        If ds.Tables(1).Rows.Count > 0 Then
                            ' Only the first matching set-1 row is written, as one line.
                            dtInterno = New DataTable
                            dtFiltro = ds.Tables(1).Select(sRowFilter)
                            If dtFiltro IsNot Nothing And dtFiltro.Length > 0 Then dtInterno = dtFiltro.CopyToDataTable
                            If dtInterno.Rows.Count > 0 Then
                                With dtInterno.Rows(0)
                                    _sAux &= .Item("TIPO").ToString &
                                            .Item("SUB_TIPO").ToString &
                                            .Item("DTA_EMISSAO").ToString &
                                            Publicas.objSTR.PadR(.Item("NRO_SERIE").ToString, 20, " "c) &
                                            Publicas.objSTR.PadL(.Item("NRO_TERMINAL").ToString, 3, "0"c) &
                                            .Item("MODELO").ToString &
                                            Publicas.objSTR.PadL(.Item("COO_INICIAL").ToString, 6, "0"c) &
                                            Publicas.objSTR.PadL(.Item("COO_REDUCAOZ").ToString, 6, "0"c) &
                                            Publicas.objSTR.PadL(.Item("NRO_REDUCAOZ").ToString, 6, "0"c) &
                                            Publicas.objSTR.PadL(.Item("NRO_REINICIO").ToString, 3, "0"c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_BRUTO"), 2, True).ToString.Replace(",", ""), 16, "0"c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_TOTAL"), 2, True).ToString.Replace(",", ""), 16, "0"c) &
                                            Publicas.objSTR.PadR(.Item("BRANCO").ToString, 37, " "c) &
                                            vbNewLine
                                    ' R60M is assigned, not added. For an entry shared by two
                                    ' set-0 rows, the later row's VLR_BRUTO replaces the earlier
                                    ' one, while the tax buckets keep accumulating.
                                    oCriticaSintegra.ECFs(nPos).R60M = Publicas.objAUX.FormatDec(.Item("VLR_BRUTO"), 2, True)
                                    iCont = iCont + 1
                                End With
                            End If
                        End If
                        'TOTAL - A (registro tipo 60A)
                        If ds.Tables(2).Rows.Count > 0 Then
                            ' Each matching set-2 row writes one 60A line per tax code. Its amount
                            ' is added to the entry's A buckets through CriticaTributo.
                            dtInterno = New DataTable
                            dtFiltro = Nothing
                            dtFiltro = ds.Tables(2).Select(sRowFilter)
                            If dtFiltro IsNot Nothing AndAlso dtFiltro.Length > 0 Then dtInterno = dtFiltro.CopyToDataTable
                            If dtInterno.Rows.Count > 0 Then
                                Dim sNumeroFab As String = String.Empty
                                For k = 0 To dtInterno.Rows.Count - 1
                                    With dtInterno.Rows(k)
                                        ' sNumeroFab keeps the first row's NRO_SERIE for the
                                        ' boundary test that decides where the DESC and CANC lines
                                        ' go.
                                        If k = 0 Then sNumeroFab = .Item("NRO_SERIE").ToString
                                        _sAux &= .Item("TIPO").ToString &
                                            .Item("SUB_TIPO").ToString &
                                            .Item("DTA_EMISSAO").ToString &
                                            Publicas.objSTR.PadR(.Item("NRO_SERIE").ToString, 20, " "c)

                                        ' A COD_TRIBUTADO starting with T is written as the rate
                                        ' in four digits, so 17,00 becomes 1700. Any other code is
                                        ' space-filled to four, so F becomes F followed by three
                                        ' spaces.
                                        If .Item("COD_TRIBUTADO").ToString.Substring(0, 1) = "T" Then
                                            sCodigoTriburo = Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("PER_TRIBUTACAO"), 2, True).ToString.Replace(",", ""), 4, "0"c)
                                        Else
                                            sCodigoTriburo = Publicas.objSTR.PadR(.Item("COD_TRIBUTADO").ToString, 4, " "c)
                                        End If
                                        _sAux &=
                                            sCodigoTriburo &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_VENDA"), 2, True).ToString.Replace(",", ""), 12, "0"c) &
                                            Publicas.objSTR.PadR(.Item("BRANCO").ToString, 79, " "c) &
                                            vbNewLine
                                        ' CriticaTributo trims the code, so padded letters still
                                        ' reach their bucket. A rate other than 1200, 1700 or 2500
                                        ' is written to the file but not accumulated.
                                        Call CriticaTributo(oCriticaSintegra.ECFs(nPos), "A", sCodigoTriburo, Publicas.objAUX.FormatDec(.Item("VLR_VENDA"), 2, True))

                                        'Registro 60A Desconto - registro tipo 60A 
                                        'Tratar Descontos e Cancelamentos
                                        If k + 1 <= dtInterno.Rows.Count - 1 AndAlso sNumeroFab <> dtInterno.Rows(k + 1).Item("NRO_SERIE").ToString OrElse k = dtInterno.Rows.Count - 1 Then
                                            ' AndAlso binds tighter than OrElse. The enclosing
                                            ' block runs when the next row's NRO_SERIE differs
                                            ' from the first row's, or on the last row. The DESC
                                            ' and CANC lines take VLR_DESCONTO and
                                            ' VLR_CANCELAMENTO from that row only, and a zero
                                            ' amount writes nothing.
                                            If .Item("VLR_DESCONTO") > 0 Then
                                                _sAux &=
                                                    .Item("TIPO").ToString &
                                                    .Item("SUB_TIPO").ToString &
                                                    .Item("DTA_EMISSAO").ToString &
                                                    Publicas.objSTR.PadR(.Item("NRO_SERIE").ToString, 20, " "c) &
                                                    "DESC" &
                                                    Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_DESCONTO"), 2, True).ToString.Replace(",", ""), 12, "0"c) &
                                                    Publicas.objSTR.PadR(.Item("BRANCO").ToString, 79, " "c) &
                                                    vbNewLine
                                                Call CriticaTributo(oCriticaSintegra.ECFs(nPos), "A", "DESC", Publicas.objAUX.FormatDec(.Item("VLR_DESCONTO"), 2, True))
                                                iCont = iCont + 1
                                            End If

                                            'Registro 60A Cancelamento - registro tipo 60A
                                            If .Item("VLR_CANCELAMENTO") > 0 Then

                                                ' A written CANC line is counted in iCont and also
                                                ' accumulates into R60ACanc, which CriticaTotais
                                                ' subtracts from R60M.
                                                _sAux &=
                                                    .Item("TIPO").ToString &
                                                    .Item("SUB_TIPO").ToString &
                                                    .Item("DTA_EMISSAO").ToString &
                                                    Publicas.objSTR.PadR(.Item("NRO_SERIE").ToString, 20, " "c) &
                                                    "CANC" &
                                                    Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_CANCELAMENTO"), 2, True).ToString.Replace(",", ""), 12, "0"c) &
                                                    Publicas.objSTR.PadR(.Item("BRANCO").ToString, 79, " "c) &
                                                    vbNewLine
                                                Call CriticaTributo(oCriticaSintegra.ECFs(nPos), "A", "CANC", Publicas.objAUX.FormatDec(.Item("VLR_CANCELAMENTO"), 2, True))
                                                iCont = iCont + 1
                                            End If
                                        End If
                                    End With
                                Next
                                ' Adds one line for each set-2 row. The DESC and CANC lines were
                                ' already counted inside the loop.
                                iCont = iCont + dtInterno.Rows.Count
                            Else
                                ' Reached only when set 2 has rows but none for this serie,
                                ' terminal and day; if set 2 is entirely empty this is skipped. A
                                ' set-1 cancellation is then written as a 60A CANC line using the
                                ' literal 60A and 79 blanks, and it does not reach CriticaTributo.
                                dtFiltro = ds.Tables(1).Select(sRowFilter)
                                If dtFiltro IsNot Nothing AndAlso dtFiltro.Length > 0 Then
                                    If dtFiltro(0).Item("VLR_CANCELAMENTO") > 0 Then
                                        With dtFiltro(0)
                                            _sAux &= "60A" &
                                                .Item("DTA_EMISSAO").ToString &
                                                Publicas.objSTR.PadR(.Item("NRO_SERIE").ToString, 20, " "c) &
                                                "CANC" &
                                                Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_CANCELAMENTO"), 2, True).ToString.Replace(",", ""), 12, "0"c) &
                                                Publicas.objSTR.PadR("", 79, " "c) &
                                                vbNewLine
                                        End With
                                        iCont = iCont + 1
                                    End If
                                End If
                            End If
                        End If

                        'Registro 60D
                        If ds.Tables(3).Rows.Count > 0 Then
                            'Registro 60D
                            dtInterno = New DataTable
                            dtFiltro = Nothing
                            ' Each matching set-3 row becomes one 60D line, and both 16-wide value
                            ' fields carry VALOR.
                            dtFiltro = ds.Tables(3).Select(sRowFilter)
                            If dtFiltro IsNot Nothing And dtFiltro.Length > 0 Then dtInterno = dtFiltro.CopyToDataTable
                            If dtInterno.Rows.Count > 0 Then
                                For k = 0 To dtInterno.Rows.Count - 1
                                    With dtInterno.Rows(k)
                                        _sAux &=
                                            .Item("TIPO").ToString &
                                            .Item("SUB_TIPO").ToString &
                                            .Item("DTA_EMISSAO").ToString &
                                            Publicas.objSTR.PadR(.Item("NRO_SERIE").ToString, 20, " "c) &
                                            Publicas.objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " "c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("QUANTIDADE"), 3, True).ToString.Replace(",", ""), 13, "0"c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VALOR"), 2, True).ToString.Replace(",", ""), 16, "0"c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VALOR"), 2, True).ToString.Replace(",", ""), 16, "0"c)

                                        ' Here COD_TRIBUTACAO must equal T exactly to be written
                                        ' as a rate. Other codes have commas stripped before
                                        ' padding.
                                        If .Item("COD_TRIBUTACAO").ToString = "T" Then
                                            sCodigoTriburo = Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("PER_TRIBUTACAO"), 2, True).ToString.Replace(",", ""), 4, "0"c)
                                        Else
                                            sCodigoTriburo = Publicas.objSTR.PadR(.Item("COD_TRIBUTACAO").ToString.Replace(",", ""), 4, " "c)
                                        End If
                                        _sAux &= sCodigoTriburo &
                                                Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_ICMS"), 2, True).ToString.Replace(",", ""), 13, "0"c) &
                                                Publicas.objSTR.PadR(.Item("BRANCO").ToString, 19, " "c) &
                                                vbNewLine
                                        ' The D buckets take VALOR, so the comparison with Liquido
                                        ' is on sale values, not on VLR_ICMS.
                                        Call CriticaTributo(oCriticaSintegra.ECFs(nPos), "D", sCodigoTriburo, Publicas.objAUX.FormatDec(.Item("VALOR"), 2, True))
                                    End With
                                Next
                                iCont = iCont + dtInterno.Rows.Count
                            End If
                        End If

                        'Registro 60I
                        If ds.Tables(4).Rows.Count > 0 Then
                            dtInterno = New DataTable
                            dtFiltro = Nothing
                            ' Each matching set-4 row becomes a 60I line with the model, COO,
                            ' sequence, a three-decimal quantity, and VLR_LIQUIDO in both the
                            ' 13-wide and 12-wide value fields.
                            dtFiltro = ds.Tables(4).Select(sRowFilter)
                            If dtFiltro IsNot Nothing And dtFiltro.Length > 0 Then dtInterno = dtFiltro.CopyToDataTable
                            If dtInterno.Rows.Count > 0 Then
                                For k = 0 To dtInterno.Rows.Count - 1
                                    With dtInterno.Rows(k)
                                        _sAux &= .Item("TIPO").ToString &
                                            .Item("SUB_TIPO").ToString &
                                            .Item("DTA_EMISSAO").ToString &
                                            Publicas.objSTR.PadR(.Item("NRO_SERIE").ToString, 20, " "c) &
                                            Publicas.objSTR.PadR(.Item("MODELO").ToString, 2, " "c) &
                                            Publicas.objSTR.PadL(.Item("COO").ToString, 6, "0"c) &
                                            Publicas.objSTR.PadL(.Item("IDE_SEQFIS").ToString, 3, "0"c) &
                                            Publicas.objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " "c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("QTD_PEDIDO"), 3, True).ToString.Replace(",", ""), 13, "0"c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_LIQUIDO"), 2, True).ToString.Replace(",", ""), 13, "0"c) &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_LIQUIDO"), 2, True).ToString.Replace(",", ""), 12, "0"c)

                                        If .Item("COD_TRIBUTACAO").ToString = "T" Then
                                            sCodigoTriburo = Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("PER_TRIBUTACAO"), 2, True).ToString.Replace(",", ""), 4, "0"c)
                                        Else
                                            sCodigoTriburo = Publicas.objSTR.PadR(.Item("COD_TRIBUTACAO").ToString.Replace(",", ""), 4, " "c)
                                        End If
                                        _sAux &=
                                            sCodigoTriburo &
                                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VLR_ICMS"), 2, True).ToString.Replace(",", ""), 12, "0"c) &
                                            Publicas.objSTR.PadR(.Item("BRANCO").ToString, 16, " "c) &
                                            vbNewLine
                                        Call CriticaTributo(oCriticaSintegra.ECFs(nPos), "I", sCodigoTriburo, Publicas.objAUX.FormatDec(.Item("VLR_LIQUIDO"), 2, True))
                                    End With
                                Next
                            End If
                            ' This sits outside the inner If. When nothing matched, dtInterno is
                            ' the new empty table, so this adds zero.
                            iCont = iCont + dtInterno.Rows.Count
                        End If

                        ' nPos is never negative here, since the entry was found or added above.
                        ' Totals are computed first because CriticaDiferencas compares them.
                        If nPos > -1 Then
                            Call CriticaTotais(oCriticaSintegra.ECFs(nPos))
                            Call CriticaDiferencas(oCriticaSintegra.ECFs(nPos))

                            If oCriticaSintegra.ECFs(nPos).Mensagem Is Nothing OrElse oCriticaSintegra.ECFs(nPos).Mensagem.Count < 1 OrElse String.IsNullOrWhiteSpace(oCriticaSintegra.ECFs(nPos).Mensagem(0)) Then
                                ' An entry without a message is dropped, so the list keeps only
                                ' days with differences. A later set-0 row with the same serie and
                                ' day then starts a fresh entry.
                                oCriticaSintegra.ECFs.RemoveAt(nPos)
                            End If
                        End If
                    Next

                    '----------------------------------------------------------------------------------
                    'Registro 60M não possui totalizadores - Sem Cruzamento com 60A 60D 60I
                    If ds.Tables(5).Rows.Count > 0 Then
                        ' Set-5 rows are written once, after all days, with the date reduced to
                        ' MMYYYY by FormataData, so 20240315 becomes 032024. Their quantity and
                        ' amounts use the same packing as 60D.
                        For i = 0 To ds.Tables(5).Rows.Count - 1
                            With ds.Tables(5).Rows(i)
                                _sAux &= .Item("TIPO").ToString &
                                    .Item("SUB_TIPO").ToString &
                                    FormataData(.Item("DTA_EMISSAO").ToString, True) &
                                    Publicas.objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " "c) &
                                    Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("QUANTIDADE"), 3, True).ToString.Replace(",", ""), 13, "0"c) &
                                    Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VALOR"), 2, True).ToString.Replace(",", ""), 16, "0"c) &
                                    Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("VALOR_BASE"), 2, True).ToString.Replace(",", ""), 16, "0"c)
                                ' The same tax-code rule as 60D: an exact T becomes the four-digit
                                ' rate, and any other code is comma-stripped and space-filled.
                                If .Item("COD_TRIBUTACAO").ToString = "T" Then
                                    _sAux &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("PER_TRIBUTACAO"), 2, True).ToString.Replace(",", ""), 4, "0"c)
                                Else
                                    _sAux &= Publicas.objSTR.PadR(.Item("COD_TRIBUTACAO").ToString.Replace(",", ""), 4, " "c)
                                End If

                                _sAux &= Publicas.objSTR.PadR(.Item("BRANCO").ToString, 54, " "c) &
                                        vbNewLine
                                ' Non-empty product codes join _sProduto in the S_54 format, after
                                ' any codes that S_54 added earlier in the run.
                                If .Item("COD_PRODUTO").ToString <> String.Empty Then
                                    If _sProduto <> String.Empty Then
                                        _sProduto &= ","
                                    End If
                                    _sProduto &= "'" & .Item("COD_PRODUTO").ToString & "'" & vbNewLine
                                End If
                            End With
                        Next
                        ' Adds one line per set-5 row, since each row produced exactly one line.
                        iCont = iCont + ds.Tables(5).Rows.Count
                    End If
                    '----------------------------------------------------------------------------------
                    Call CriticaDadosECFVendas(oCriticaSintegra)
                    Call CriticaCriarArquivo(oCriticaSintegra)
                    '----------------------------------------------------------------------------------
                    _dt90.Rows.Add("60", iCont)
                    ' The 60 count row exists only when set 0 has rows. With set 0 empty, nothing
                    ' is written for 60, not even the set-5 rows.
                    Return _sAux
                Else
                    Return _sAux
                End If
            End If
        Catch ex As Exception
            Throw New Exception("S_60 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_74 "
    ''' <summary>
    ''' Builds record 74 inventory lines, one per product row, dated with the period start. The
    ''' value field is QTD_ESTOQUE times VLR_COMPRA with two decimals: 3 units at 2,50 give 7,50,
    ''' written 0000000000750. A literal 1 precedes NRO_CNPJ, and 14 blanks sit between NRO_CNPJ and
    ''' UF.
    ''' </summary>
    Protected Function S_74() As String
        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Try
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_74(_sLoja, _sDtaInicial, _sDtaFinal)
            If _oAdo.GenericReadSql(dt, _oComando, "74", Nothing, False) AndAlso dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    With dt.Rows(i)
                        ' Uses a StringBuilder rather than _sAux. The _sAux reset above therefore
                        ' has no effect on the result.
                        sb.Append(.Item("TIPO").ToString &
                            _sDtaInicial &
                            Publicas.objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " "c) &
                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("QTD_ESTOQUE"), 3, True).ToString.Replace(",", ""), 13, "0"c) &
                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("QTD_ESTOQUE") * .Item("VLR_COMPRA"), 2, True).ToString.Replace(",", ""), 13, "0"c) &
                            "1" &
                            Publicas.objSTR.PadL(.Item("NRO_CNPJ").ToString, 14, "0"c) &
                            Publicas.objSTR.PadR(String.Empty, 14, " "c) &
                            .Item("UF").ToString &
                            Publicas.objSTR.PadR(.Item("BRANCO").ToString, 45, " "c) & vbNewLine)
                    End With
                Next
                ' One line per row, so the row count is the 74 count.
                _dt90.Rows.Add("74", dt.Rows.Count)
            End If
            S_74 = sb.ToString
        Catch ex As Exception
            Throw New Exception("S_74 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_75 "
    ''' <summary>
    ''' Builds record 75 product lines that cover the whole period. The query also receives _b50,
    ''' _b60 and _b74Marcado, telling it which of records 50, 60 and 74 this run produced, so it
    ''' must run after them, as Gerar_Sintegra orders it.
    ''' </summary>
    Protected Function S_75(ByVal sForne As String, Optional ByVal bHomol As Boolean = False) As String
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim iQtd As Integer = 0
        Dim sb As New StringBuilder
        Try
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_75(_sLoja, _sDtaInicial, _sDtaFinal, _b74Marcado, _b50, _b60, sForne, bHomol)
            If _oAdo.GenericReadSql(dt, _oComando, "75", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    With dt.Rows(i)
                        ' DSC_CLASSIFICACAO is space-filled on the left. The IPI, ICMS and REDUCAO
                        ' rates use two decimals in 5, 4 and 5 positions, and BASE uses 13.
                        sb.Append(.Item("TIPO").ToString &
                            _sDtaInicial &
                            _sDtaFinal &
                            Publicas.objSTR.PadR(.Item("PRODUTO").ToString, 14, " "c) &
                            Publicas.objSTR.PadL(.Item("DSC_CLASSIFICACAO").ToString, 8, " "c) &
                            Publicas.objSTR.PadR(.Item("DSC_PRODUTO").ToString, 53, " "c) &
                            Publicas.objSTR.PadR(.Item("COD_UNIDADE").ToString, 6, " "c) &
                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("ALIQ_IPI"), 2, True).ToString.Replace(",", ""), 5, "0"c) &
                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("ALIQ_ICMS"), 2, True).ToString.Replace(",", ""), 4, "0"c) &
                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("REDUCAO"), 2, True).ToString.Replace(",", ""), 5, "0"c) &
                            Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(.Item("BASE"), 2, True).ToString.Replace(",", ""), 13, "0"c) & vbNewLine)
                    End With
                Next
                iQtd = dt.Rows.Count
                _dt90.Rows.Add("75", iQtd)
            End If
            S_75 = sb.ToString
        Catch ex As Exception
            Throw New Exception("S75 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_88E "
    ''' <summary>
    ''' Builds record 88 product lines with String.PadRight, which never shortens a value, so an
    ''' over-long code or description widens its line. The query also receives _b74Marcado, so
    ''' record 74 must be generated first.
    ''' </summary>
    Protected Function S_88E() As String
        Dim dt As New DataTable
        Try
            _sAux = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_SINTEGRA.S_88E(_sLoja, _sDtaInicial, _sDtaFinal, _b74Marcado)
            If _oAdo.GenericReadSql(dt, _oComando, "S_88E", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    With dt.Rows(i)
                        ' COD_PRODUTO fills both 14-wide code fields. TIPO, SUBTIPO and VERSAO are
                        ' written as returned, with no padding.
                        _sAux &= .Item("TIPO").ToString &
                                .Item("SUBTIPO").ToString &
                                .Item("VERSAO").ToString &
                                .Item("COD_PRODUTO").ToString.PadRight(14, " "c) &
                                .Item("DSC_PRODUTO").ToString.PadRight(53, " "c) &
                                .Item("COD_UNIDADE").ToString.PadRight(6, " "c) &
                                .Item("COD_PRODUTO").ToString.PadRight(14, " "c) &
                                .Item("BRANCO").ToString.PadRight(32, " "c) &
                                vbNewLine
                    End With
                Next
                ' Registered under the two-character code 88, like the other codes, which keeps
                ' the 90 line layout in S_99 intact.
                _dt90.Rows.Add("88", dt.Rows.Count)
            End If
            S_88E = _sAux
        Catch ex As Exception
            Throw New Exception("T88E -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#Region " Registro_99 "
    ''' <summary>
    ''' Writes one 90 line per _dt90 row with the stored CNPJ and INS_EST, the record code and its
    ''' count in eight digits. The 99 total rides on the last 90 line and counts every line of the
    ''' file. Example: counts 50=3 and 54=10 give 13, plus 2 for the 90 lines and 2 for records 10
    ''' and 11, so 17. ChrW(26) is appended even when there are no rows.
    ''' </summary>
    Protected Function S_99() As String
        Dim sEspacos As String = String.Empty
        Dim iTotal, iQtd As Integer
        Try
            _sAux = String.Empty
            iTotal = 0 : iQtd = 0
            If _dt90.Rows.Count > 0 Then
                ' iTotal is the number of 90 lines. It is also written, unpadded, at the end of
                ' each of them.
                iTotal = _dt90.Rows.Count
                ' Compute returns an Object, and the assignment converts it to Integer.
                iQtd = _dt90.Compute("SUM(QUANTIDADE)", "")
                For i = 0 To _dt90.Rows.Count - 1
                    With _dt90.Rows(i)
                        ' Each line starts with 90 and 28 identity characters, then the code and
                        ' its count, so 50 with 3 lines becomes 5000000003.
                        _sAux &= "90" & _sCNPJ.PadRight(14, " "c) & _sInscricao.PadRight(14, " "c) &
                                .Item("ITEM") &
                                Publicas.objAUX.FormatDec(.Item("QUANTIDADE"), 0, True).ToString.Replace(",", "").PadLeft(8, "0"c)
                        If i = _dt90.Rows.Count - 1 Then
                            ' Plus two for records 10 and 11, which never get a _dt90 row.
                            iQtd = iQtd + (iTotal + 2)
                            _sAux &= "99" & iQtd.ToString.PadLeft(8, "0"c) & sEspacos.PadRight(75, " "c)
                        Else
                            ' 99 plus eight digits is ten characters. So 75 spaces after them, or
                            ' 85 spaces without them, keep every 90 line the same length before
                            ' iTotal.
                            _sAux &= sEspacos.PadRight(85, " "c)
                        End If
                        _sAux &= iTotal & vbNewLine
                    End With
                Next
            End If
            ' ChrW(26) is the SUB control character. It follows the last line's break.
            S_99 = _sAux & ChrW(26)
        Catch ex As Exception
            Throw New Exception("S_99 -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

#End Region

#Region " Critica Dados Arquivo "

    ''' <summary>
    ''' Writes the criticism text to _sFileCritica in two blocks. The first holds the total
    ''' differences from CriticaDiferencas under a column header. The second holds the ECF data
    ''' notes from CriticaDadosECFVendas under its own header. Each header is written once, before
    ''' the first entry that has lines for its block. Nothing is written when both blocks are empty.
    ''' </summary>
    Private Sub CriticaCriarArquivo(ByVal oCriticaSintegra As CriticaSintegra)

        If oCriticaSintegra IsNot Nothing AndAlso oCriticaSintegra.ECFs IsNot Nothing AndAlso oCriticaSintegra.ECFs.Count > 0 Then
            Dim sb As New System.Text.StringBuilder
            Dim clnh As String = ""
            For Each oECF As CriticaSintegra.CSECFs In oCriticaSintegra.ECFs
                ' Mensagem(0) is read directly. Any list present must hold at least one item,
                ' which S_60 ensures by dropping entries without one.
                If oECF.Mensagem IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(oECF.Mensagem(0)) Then
                    If clnh = "" Then
                        ' These widths, 10, 21 and then 10 per column, match those
                        ' CriticaDiferencas uses for its values. Every column ends in a space and
                        ' a tab.
                        clnh = Publicas.objSTR.PadC("Data", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadR("Nro Serie", 21, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60M", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60A", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60M#60A", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60D", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60M#60D", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60A#60D", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("IMPOSTO D", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60I", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60M#60I", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("60A#60I", 10, " "c) & " " + ChrW(9) +
                            Publicas.objSTR.PadL("IMPOSTO I", 10, " "c) & " " + ChrW(9)
                        sb.AppendLine(clnh)
                    End If

                    ' An entry can carry several lines when the same serie and day were compared
                    ' more than once during S_60.
                    For Each sMsg As String In oECF.Mensagem
                        sb.AppendLine(sMsg)
                    Next

                End If
            Next

            ' Reset so that the second block writes its own header the first time one of its
            ' entries has lines.
            clnh = ""
            For Each oECF As CriticaSintegra.CSECFs In oCriticaSintegra.ECFs
                If oECF.MensagemDadosECF IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(oECF.MensagemDadosECF(0)) Then
                    If clnh = "" Then
                        ' When the first block produced text, a line of blank columns separates
                        ' the two blocks.
                        If sb.ToString.Trim <> "" Then
                            clnh = Publicas.objSTR.PadC("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadR("", 21, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadR("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadR("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9)
                            sb.AppendLine(clnh)
                        End If
                        ' The second block's header names only the first three columns. The rest
                        ' stay blank so the tab layout matches the first block.
                        clnh = Publicas.objSTR.PadC("Data", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadR("Nro Serie", 21, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadR("Ajuste", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadR("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                           Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9)
                        sb.AppendLine(clnh)
                    End If

                    For Each sMsg As String In oECF.MensagemDadosECF
                        sb.AppendLine(sMsg)
                    Next

                End If

            Next

            ' WriteAllText replaces any existing file of this name. Because of the check, no empty
            ' criticism file is ever created.
            If sb.ToString.Trim <> "" Then
                IO.File.WriteAllText(_sFileCritica, sb.ToString)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs two more queries over the whole period and adds notes for the second criticism block.
    ''' Rows from Select60VendasxECF get an Informar, Dados Z note, and rows from Select60ECFxVendas
    ''' get a Sem Vendas, no Dia note. Entries are found or created with the same serie-and-date key
    ''' as in S_60. ByRef lets a container created here for a Nothing argument reach the caller.
    ''' </summary>
    Private Sub CriticaDadosECFVendas(ByRef oCriticaSintegra As CriticaSintegra)
        Try
            Dim dt As DataTable
            Dim nPos As Integer
            Dim sNroSerieCricita, sData As String

            ' Reuses the command S_60 left in _oComando, so the connection bound there stays in
            ' place. Only the text and the parameters change.
            _oComando.Parameters.Clear()
            _oComando.CommandText = Comandos_SINTEGRA_Critica.Select60VendasxECF
            _oComando.Parameters.AddWithValue("@pcodloja", _sLoja)
            ' The period strings are widened to whole-day bounds: the start gets 00:00:00 and the
            ' end 23:59:59.
            _oComando.Parameters.AddWithValue("@pdtinicio", _sDtaInicial & " 00:00:00")
            _oComando.Parameters.AddWithValue("@pdtfim", _sDtaFinal & " 23:59:59")

            dt = New DataTable
            If _oAdo.THGenericReadSql(dt, _oComando, "tb_60_vendasxecf", Nothing, True) Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    If oCriticaSintegra Is Nothing Then
                        oCriticaSintegra = New CriticaSintegra
                        oCriticaSintegra.ECFs = New List(Of CriticaSintegra.CSECFs)
                    End If
                    For Each dr As DataRow In dt.Rows
                        sNroSerieCricita = dr("nro_serie_ecf").ToString.Trim
                        ' The date text is parsed with CDate, which follows the current culture,
                        ' and then formatted by DToS for use in the key.
                        sData = Publicas.objDATA.DToS(CDate(dr("dta_venda").ToString.Trim))

                        nPos = oCriticaSintegra.ECFs.FindIndex(Function(oECF As CriticaSintegra.CSECFs) oECF.NroSerie = sNroSerieCricita AndAlso oECF.Data = sData)
                        If nPos < 0 Then
                            oCriticaSintegra.ECFs.Add(New CriticaSintegra.CSECFs With {.Data = sData, .NroSerie = sNroSerieCricita})
                            nPos = oCriticaSintegra.ECFs.Count - 1
                        End If
                        ' A new list replaces any earlier one. When both queries flag the same
                        ' serie and day, only the second query's note remains.
                        oCriticaSintegra.ECFs(nPos).MensagemDadosECF = New List(Of String)
                        oCriticaSintegra.ECFs(nPos).MensagemDadosECF.Add(
                                Publicas.objSTR.PadC(Publicas.objDATA.SToC(sData), 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadR(sNroSerieCricita, 21, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadR("Informar", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadR("Dados Z", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9)
                           )
                    Next
                End If
            End If

            _oComando.Parameters.Clear()
            _oComando.CommandText = Comandos_SINTEGRA_Critica.Select60ECFxVendas
            _oComando.Parameters.AddWithValue("@pcodloja", _sLoja)
            _oComando.Parameters.AddWithValue("@pdtinicio", _sDtaInicial & " 00:00:00")
            _oComando.Parameters.AddWithValue("@pdtfim", _sDtaFinal & " 23:59:59")

            dt = New DataTable
            If _oAdo.THGenericReadSql(dt, _oComando, "tb_60_ecfxvendas", Nothing, True) Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    If oCriticaSintegra Is Nothing Then
                        oCriticaSintegra = New CriticaSintegra
                        oCriticaSintegra.ECFs = New List(Of CriticaSintegra.CSECFs)
                    End If
                    For Each dr As DataRow In dt.Rows
                        sNroSerieCricita = dr("nro_serie").ToString.Trim
                        ' The second query supplies the serie and date as nro_serie and dta_ecf,
                        ' which are keyed the same way as above.
                        sData = Publicas.objDATA.DToS(CDate(dr("dta_ecf").ToString.Trim))

                        nPos = oCriticaSintegra.ECFs.FindIndex(Function(oECF As CriticaSintegra.CSECFs) oECF.NroSerie = sNroSerieCricita AndAlso oECF.Data = sData)
                        If nPos < 0 Then
                            oCriticaSintegra.ECFs.Add(New CriticaSintegra.CSECFs With {.Data = sData, .NroSerie = sNroSerieCricita})
                            nPos = oCriticaSintegra.ECFs.Count - 1
                        End If
                        oCriticaSintegra.ECFs(nPos).MensagemDadosECF = New List(Of String)
                        oCriticaSintegra.ECFs(nPos).MensagemDadosECF.Add(
                                Publicas.objSTR.PadC(Publicas.objDATA.SToC(sData), 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadR(sNroSerieCricita, 21, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadR("Sem Vendas", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadR("no Dia !", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9) +
                                Publicas.objSTR.PadL("", 10, " "c) & " " + ChrW(9)
                           )
                    Next
                End If
            End If
        Catch ex As Exception
        Finally
            ' The empty Catch absorbs any failure in these checks, so the file is still produced
            ' with fewer notes. The parameters are cleared either way, leaving none behind on the
            ' shared command.
            _oComando.Parameters.Clear()
        End Try

    End Sub

    Private Sub CriticaDiferencas(ByRef oECF As CriticaSintegra.CSECFs)
        Dim sCrica As String = "{DATAECF}" & " " + ChrW(9) +
                            "{SERIEECF}" & " " + ChrW(9) +
                            "{60M}" & " " + ChrW(9) +
                            "{60A}" & " " + ChrW(9) +
                            "{60M#60A}" & " " + ChrW(9) +
                            "{60D}" & " " + ChrW(9) +
                            "{60M#60D}" & " " + ChrW(9) +
                            "{60A#60D}" & " " + ChrW(9) +
                            "{IMPOSTOD}" & " " + ChrW(9) +
                            "{60I}" & " " + ChrW(9) +
                            "{60M#60I}" & " " + ChrW(9) +
                            "{60A#60I}" & " " + ChrW(9) +
                            "{IMPOSTOI}" & " " + ChrW(9)
        ' bTem records whether any of the three comparisons filled the line. It alone decides
        ' whether a message is kept.
        Dim bTem As Boolean = False

        ' Example: Liquido 950 with TotalA 940 fills 60M, 60A and a difference of 10. If TotalD
        ' and TotalI also equal 950, their columns end up blank.
        If oECF.Liquido <> oECF.TotalA Then

            sCrica = sCrica.Replace("{DATAECF}", Publicas.objSTR.PadC(Publicas.objDATA.SToC(oECF.Data), 10, " "c))
            sCrica = sCrica.Replace("{SERIEECF}", Publicas.objSTR.PadR(oECF.NroSerie.Trim, 21, " "c))

            sCrica = sCrica.Replace("{60M}", Publicas.objSTR.PadL(oECF.Liquido, 10, " "c))
            sCrica = sCrica.Replace("{60A}", Publicas.objSTR.PadL(oECF.TotalA, 10, " "c))
            sCrica = sCrica.Replace("{60M#60A}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.Liquido - oECF.TotalA), 2, True), 10, " "c))

            bTem = True
        End If

        If oECF.Liquido <> oECF.TotalD Then
            sCrica = sCrica.Replace("{DATAECF}", Publicas.objSTR.PadC(Publicas.objDATA.SToC(oECF.Data), 10, " "c))
            sCrica = sCrica.Replace("{SERIEECF}", Publicas.objSTR.PadR(oECF.NroSerie.Trim, 21, " "c))

            sCrica = sCrica.Replace("{60M}", Publicas.objSTR.PadL(oECF.Liquido, 10, " "c))
            sCrica = sCrica.Replace("{60D}", Publicas.objSTR.PadL(oECF.TotalD, 10, " "c))
            sCrica = sCrica.Replace("{60M#60D}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.Liquido - oECF.TotalD), 2, True), 10, " "c))
            bTem = True

            ' Bucket checks run only when the D total already differs from Liquido. Buckets A12
            ' 300, A17 650 against D12 350, D17 600 give equal totals and therefore no line.
            If oECF.R60A12 <> oECF.R60D12 Then
                sCrica = sCrica.Replace("{60A#60D}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60A12 - oECF.R60D12), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOD}", Publicas.objSTR.PadL("12%", 10, " "c))
            End If
            If oECF.R60A17 <> oECF.R60D17 Then
                sCrica = sCrica.Replace("{60A#60D}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60A17 - oECF.R60D17), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOD}", Publicas.objSTR.PadL("17%", 10, " "c))
            End If
            If oECF.R60A25 <> oECF.R60D25 Then
                sCrica = sCrica.Replace("{60A#60D}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60A25 - oECF.R60D25), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOD}", Publicas.objSTR.PadL("25%", 10, " "c))
            End If
            If oECF.R60AI <> oECF.R60DI Then
                sCrica = sCrica.Replace("{60A#60D}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60AI - oECF.R60DI), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOD}", Publicas.objSTR.PadL("I", 10, " "c))
            End If
            If oECF.R60AF <> oECF.R60DF Then
                sCrica = sCrica.Replace("{60A#60D}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60AF - oECF.R60DF), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOD}", Publicas.objSTR.PadL("F", 10, " "c))
            End If
        End If

        If oECF.Liquido <> oECF.TotalI Then
            sCrica = sCrica.Replace("{DATAECF}", Publicas.objSTR.PadC(Publicas.objDATA.SToC(oECF.Data), 10, " "c))
            sCrica = sCrica.Replace("{SERIEECF}", Publicas.objSTR.PadR(oECF.NroSerie.Trim, 21, " "c))

            sCrica = sCrica.Replace("{60M}", Publicas.objSTR.PadL(oECF.Liquido, 10, " "c))
            sCrica = sCrica.Replace("{60I}", Publicas.objSTR.PadL(oECF.TotalI, 10, " "c))
            sCrica = sCrica.Replace("{60M#60I}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.Liquido - oECF.TotalI), 2, True), 10, " "c))
            bTem = True

            If oECF.R60A12 <> oECF.R60I12 Then
                sCrica = sCrica.Replace("{60A#60I}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60A12 - oECF.R60I12), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOI}", Publicas.objSTR.PadL("12%", 10, " "c))
            End If
            If oECF.R60A17 <> oECF.R60I17 Then
                sCrica = sCrica.Replace("{60A#60I}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60A17 - oECF.R60I17), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOI}", Publicas.objSTR.PadL("17%", 10, " "c))
            End If
            If oECF.R60A25 <> oECF.R60I25 Then
                sCrica = sCrica.Replace("{60A#60I}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60A25 - oECF.R60I25), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOI}", Publicas.objSTR.PadL("25%", 10, " "c))
            End If
            If oECF.R60AI <> oECF.R60II Then
                sCrica = sCrica.Replace("{60A#60I}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60AI - oECF.R60II), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOI}", Publicas.objSTR.PadL("I", 10, " "c))
            End If
            If oECF.R60AF <> oECF.R60IF Then
                sCrica = sCrica.Replace("{60A#60I}", Publicas.objSTR.PadL(Publicas.objAUX.FormatDec((oECF.R60AF - oECF.R60IF), 2, True), 10, " "c))
                sCrica = sCrica.Replace("{IMPOSTOI}", Publicas.objSTR.PadL("F", 10, " "c))
            End If
        End If

        ' Only a line with at least one mismatch is kept. Its unfilled columns become spaces of
        ' the column width so the tabs still line up.
        If bTem Then
            If oECF.Mensagem Is Nothing Then oECF.Mensagem = New List(Of String)
            sCrica = sCrica.Replace("{DATAECF}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{SERIEECF}", " ".PadRight(21, " "c))

            sCrica = sCrica.Replace("{60M}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{60A}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{60M#60A}", " ".PadRight(10, " "c))

            sCrica = sCrica.Replace("{60D}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{60M#60D}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{60A#60D}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{IMPOSTOD}", " ".PadRight(10, " "c))

            sCrica = sCrica.Replace("{60I}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{60M#60I}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{60A#60I}", " ".PadRight(10, " "c))
            sCrica = sCrica.Replace("{IMPOSTOI}", " ".PadRight(10, " "c))

            oECF.Mensagem.Add(sCrica)
        End If
    End Sub

    Private Sub CriticaTotais(ByRef oECF As CriticaSintegra.CSECFs)
        oECF.Liquido = (oECF.R60M - oECF.R60ADesc) - oECF.R60ACanc
        oECF.TotalA = oECF.R60A12 + oECF.R60A17 + oECF.R60A25 + oECF.R60AF + oECF.R60AI
        oECF.TotalD = oECF.R60D12 + oECF.R60D17 + oECF.R60D25 + oECF.R60DF + oECF.R60DI
        oECF.TotalI = oECF.R60I12 + oECF.R60I17 + oECF.R60I25 + oECF.R60IF + oECF.R60II

        ' Each figure is reassigned through FormatDec with two decimals before CriticaDiferencas
        ' compares them.
        oECF.Liquido = Publicas.objAUX.FormatDec(oECF.Liquido, 2, True)
        oECF.TotalA = Publicas.objAUX.FormatDec(oECF.TotalA, 2, True)
        oECF.TotalD = Publicas.objAUX.FormatDec(oECF.TotalD, 2, True)
        oECF.TotalI = Publicas.objAUX.FormatDec(oECF.TotalI, 2, True)
    End Sub

    Private Sub CriticaTributo(ByRef oECF As CriticaSintegra.CSECFs, ByVal sREG As String, ByVal sTributacao As String, ByVal dValor As Decimal)
        Select Case sTributacao.Trim
            Case "1200"
                Select Case sREG
                    Case "A"
                        oECF.R60A12 += dValor
                    Case "D"
                        oECF.R60D12 += dValor
                    Case "I"
                        oECF.R60I12 += dValor
                End Select
            Case "1700"
                Select Case sREG
                    Case "A"
                        oECF.R60A17 += dValor
                    Case "D"
                        oECF.R60D17 += dValor
                    Case "I"
                        oECF.R60I17 += dValor
                End Select
            Case "2500"
                Select Case sREG
                    Case "A"
                        oECF.R60A25 += dValor
                    Case "D"
                        oECF.R60D25 += dValor
                    Case "I"
                        oECF.R60I25 += dValor
                End Select
            Case "I"
                Select Case sREG
                    Case "A"
                        oECF.R60AI += dValor
                    Case "D"
                        oECF.R60DI += dValor
                    Case "I"
                        oECF.R60II += dValor
                End Select
            Case "F"
                Select Case sREG
                    Case "A"
                        oECF.R60AF += dValor
                    Case "D"
                        oECF.R60DF += dValor
                    Case "I"
                        oECF.R60IF += dValor
                End Select
            Case "CANC"
                Select Case sREG
                    Case "A"
                        oECF.R60ACanc += dValor
                End Select
            Case "DESC"
                Select Case sREG
                    Case "A"
                        oECF.R60ADesc += dValor
                End Select
        End Select
    End Sub
#End Region

#Region " Funções "

    ''' <summary>
    ''' Returns True when _dtSel has a row whose REGISTRO equals sRegistro. The table needs a
    ''' REGISTRO column, otherwise Select throws and the exception is rewrapped.
    ''' </summary>
    Private Function VerMarcado(dtSel As DataTable, sRegistro As String) As Boolean
        Try
            VerMarcado = False
            VerMarcado = dtSel.Select("REGISTRO ='" & sRegistro & "'").Length > 0
        Catch ex As Exception
            Throw New Exception("VerMarcado -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Finds the month's last day by taking the first of the month, adding one month and stepping
    ''' back one day. For example, 15 February 2024 gives 1 March 2024, and then 29 February 2024.
    ''' </summary>
    Private Function UltimoDiaMes(ByVal sData As String) As String
        Dim sDtaFim As String
        Try
            Dim dtaCalc As DateTime = _oData.SToD(sData)
            ' The intermediate DateAdd result is stored in a String, so it goes through a text
            ' conversion before the next DateAdd and before DToS.
            sDtaFim = DateAdd("m", 1, DateSerial(Year(dtaCalc), Month(dtaCalc), 1))
            sDtaFim = DateAdd("d", -1, sDtaFim)
            UltimoDiaMes = _oData.DToS(sDtaFim)
        Catch ex As Exception
            Throw New Exception("UltimoDiaMes -" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

End Class
