' Builds a pipe-delimited PIS/COFINS SPED text file for one store and period, or passes the period
' to a critique form instead. Main collects the dates and the user's choice. Gerar_EFD_PIS_COFINS
' then builds blocks 0, A, C, D, F, M, 1 and 9 in that order, concatenating the text each record
' function returns. Each record function from Reg0000 to RegM810 queries through the shared
' _oComando and _oAdo, adds the lines it emits to _iLinha for the current block's closing record,
' and logs its register code and count in _dtItem. Reg9900 runs last and turns that tally into the
' 9900, 9990 and 9999 lines.
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports System.Text
Imports System.IO
Public Class EFD_PIS_COFINS

#Region "DECLARAÇÕES"

    ''' <summary>
    ''' _sDtaInicial and _sDtaFinal hold the period read from FormData001 in Main. The period
    ''' queries receive them unchanged, and FormataData reorders their characters for the two date
    ''' fields of the 0000 record.
    ''' </summary>
    Private _sDtaInicial As String
    Private _sDtaFinal As String
    ''' <summary>
    ''' _sCaminho first holds the output folder. After _sArquivo is appended it holds the full file
    ''' path used for the delete, the write and the Explorer selection.
    ''' </summary>
    Private _sCaminho As String
    Private _sArquivo As String
    ''' <summary>
    ''' _sLinha accumulates the entire file text in Gerar_EFD_PIS_COFINS. Reg0000 starts it with an
    ''' assignment, and every later block is concatenated onto it.
    ''' </summary>
    Private _sLinha As String
    ''' <summary>
    ''' _sNota holds the document number of the C100, C500 or D500 row being written, so that row's
    ''' child lines can be matched or queried.
    ''' </summary>
    Private _sNota As String
    ''' <summary>
    ''' Most query functions replace _oComando with a new GenericCommand and connection. The lazy
    ''' bulk loads in RegC100, RegC500 and Regd500 only swap CommandText on whichever instance is
    ''' current at that moment.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' _sbDados receives the finished _sLinha once, after Reg9900. In this class it is only ever
    ''' appended to, so text from an earlier run on the same instance would still sit in front of
    ''' the next one.
    ''' </summary>
    Private _sbDados As New System.Text.StringBuilder
    Private oWrite As StreamWriter = Nothing
    ''' <summary>
    ''' _iLinha counts the lines of the block being built, so each xx990 record can print it plus
    ''' one for itself. Gerar_EFD_PIS_COFINS sets it to 1 at the C, D, F, M and 1 blocks to count
    ''' their opening xx001 line, and the record functions add every row they emit. Block 0 starts
    ''' from the field's current value, which is zero on a new instance.
    ''' </summary>
    Private _iLinha As Integer = 0
    ''' <summary>
    ''' oShowAlert is the progress window. Reg0500, RegC100, RegC500 and Regd500 write to its label
    ''' directly, so it must be assigned and shown before they run.
    ''' </summary>
    Private oShowAlert As FrmShowAlert
    ''' <summary>
    ''' _dtItem is the tally that Reg9900 turns into 9900 lines. Each row holds a register code
    ''' (ITEM), a line count (QUANTIDADE) and a text sort key (ID). The same code may appear on
    ''' several rows, and Reg9900 sums them.
    ''' </summary>
    Private _dtItem As New DataTable
    ''' <summary>
    ''' _drow holds the row that Reg9900 is preparing to add to its grouping table.
    ''' </summary>
    Private _drow As DataRow
    ''' <summary>
    ''' _sLoja is the store code passed to the store-specific queries. It is public so a caller can
    ''' set it before Main; otherwise Main fills it from ProPublicas.sCodLoja, but only on the Gerar
    ''' path.
    ''' </summary>
    Public _sLoja As New String(String.Empty)
    ''' <summary>
    ''' _oData supplies DToST and DToCT. DToST builds the note-date text used to match child rows in
    ''' C100, C500 and D500.
    ''' </summary>
    Private _oData As New Auxiliares.Data
#End Region

    ''' <summary>
    ''' Asks for the period, then offers two buttons. Yes runs full generation and No opens the
    ''' critique form. Cancelling the date form, or any other dialog result, ends without action,
    ''' and any failure is rethrown with this method's prefix.
    ''' </summary>
    Public Sub Main(ByVal wTela As IWin32Window, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)
        Dim frmDt As New FormData001
        Dim rResultado As New System.Windows.Forms.DialogResult
        Dim oSMSG As New Auxiliares.SMessages
        Try

            frmDt.TipoDataDefault = "MA"

            ' Only an OK result continues; the start and end dates are read from the form after it
            ' closes.
            If frmDt.ShowDialog(wTela) = Windows.Forms.DialogResult.OK Then

                _sDtaInicial = frmDt.sDtInicio
                _sDtaFinal = frmDt.sDtFinal

                rResultado = oSMSG.SvMsgBox("Atenção", "Geração de SPED PIS/COFINS:", MessageBoxIcon.Question, "Yes;No;", "Gerar;Crítica;", wTela,
                                            System.Windows.Forms.DialogResult.Yes, ContentAlignment.MiddleCenter)

                ' DialogResult.Yes and MsgBoxResult.Yes both have the value 6, and No is 7 in both
                ' enums. Comparing the DialogResult against MsgBoxResult therefore matches by the
                ' underlying value.
                If rResultado = MsgBoxResult.Yes Then

                    ' The store code is defaulted only here, before generation. The critique
                    ' branch receives the dates, supplier and bHomol, but no store code from this
                    ' method.
                    If _sLoja = String.Empty Then
                        _sLoja = ProPublicas.sCodLoja
                    End If

                    ' Generation reads the period from the fields set just above, so those
                    ' assignments must happen before this call.
                    Call Gerar_EFD_PIS_COFINS(_sDtaInicial, _sDtaFinal, sForne, bHomol)
                ElseIf rResultado = MsgBoxResult.No Then
                    Call Gerar_EFD_PIS_COFINS_Critica(_sDtaInicial, _sDtaFinal, wTela, sForne, bHomol)
                End If
            End If

        Catch EX As Exception
            ' Only the message text travels upward. A failure deep in the record functions
            ' therefore arrives as stacked prefixes, one per line, such as Main, then
            ' Gerar_EFD_PIS_COFINS, then RegC100, then RegC170, followed by the original message.
            Throw New Exception("EFD_PIS_COFINS Main -" & vbCrLf & EX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the whole file in memory, block by block, and only then deletes any previous
    ''' PIS_COFINS.txt and writes the new one. It then selects the file in Explorer and shows a
    ''' confirmation. The record functions read the period and store from the class fields set by
    ''' Main, not from this method's date parameters.
    ''' </summary>
    Protected Sub Gerar_EFD_PIS_COFINS(ByRef sDtaInicio As String, ByRef sDtaFim As String, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)
        Dim bVerD500 As Boolean

        Try

            _sArquivo = "PIS_COFINS.txt"
            ' CurDir() is the process's current directory at the moment of the call, so the output
            ' folder follows whatever directory the application last switched to.
            _sCaminho = CurDir() & "\PIS_COFINS"

            objAUX.AjeitaPath(_sCaminho, "\")
            If Not Directory.Exists(_sCaminho) Then Directory.CreateDirectory(_sCaminho)

            ' The file name is appended with no separator of its own, so this relies on _sCaminho
            ' ending in a backslash after objAUX.AjeitaPath.
            _sCaminho &= _sArquivo

            ' The progress window is created before any query because several record functions
            ' update its label. The Finally block hands it to Auxiliar.FechaShow whatever the
            ' outcome.
            oShowAlert = New FrmShowAlert

            oShowAlert.lblMSG.Text = "Gerando SPED ..."
            oShowAlert.Show()
            ' Refreshing the label and the form forces an immediate repaint. The queries that
            ' follow run on the calling thread, and only Reg0500 pumps messages while it works.
            oShowAlert.lblMSG.Refresh()

            oShowAlert.Refresh()


            ' A fresh tally table replaces any left from an earlier run. The opening and closing
            ' lines written literally in this method are logged into it by hand further down,
            ' because no record function logs them.
            _dtItem = DesenhaDataTable()

            '==============
            'REGISTRO 0000
            '=============

            oShowAlert.lblMSG.Text = "Gerando Registro 0000 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            ' Reg0000 contributes its own row count to _iLinha, and its output becomes the first
            ' text of the file.
            _sLinha = Reg0000()

            ' The 0001 line, and the 0110 line below, are literal text, so each needs a manual
            ' _iLinha += 1 to be included in the 0990 count.
            _sLinha &= "|0001|0|" & vbCrLf
            _iLinha += 1

            '==============
            'REGISTRO 0100
            '=============

            oShowAlert.lblMSG.Text = "Gerando Registro 0100 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            _sLinha &= Reg0100()
            _sLinha &= "|0110|1|1|1||" & vbCrLf
            _iLinha += 1


            '==============
            'REGISTRO 0140
            '=============
            oShowAlert.lblMSG.Text = "Gerando Registro 0140 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            _sLinha &= Reg0140()

            '==============
            'REGISTRO 0150
            '==============

            oShowAlert.lblMSG.Text = "Gerando Registro 0150 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            ' sForne reaches the participant, unit, item, nature and account queries of block 0.
            ' Reg0000, Reg0100 and Reg0140 do not take it.
            _sLinha &= Reg0150(sForne)

            '==============
            'REGISTRO 0190
            '=============

            oShowAlert.lblMSG.Text = "Gerando Registro 0190 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            _sLinha &= Reg0190(sForne)


            '==============
            'REGISTRO 0200
            '=============

            oShowAlert.lblMSG.Text = "Gerando Registro 0200!"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            _sLinha &= Reg0200(sForne)

            '==============
            'REGISTRO 0400
            '=============

            oShowAlert.lblMSG.Text = "Gerando Registro 0400 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            _sLinha &= Reg0400(sForne)

            '==============
            'REGISTRO 0500
            '=============

            oShowAlert.lblMSG.Text = "Gerando Registro 0500 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            ' Reg0500 is called with bHomol set to False, whatever value Main received.
            _sLinha &= Reg0500(sForne, False)

            ' 0990 prints the block-0 line count plus one for itself. For example, one 0000, 0001,
            ' one 0100, 0110, one 0140, three 0150, two 0190, ten 0200, one 0400 and four 0500
            ' leave _iLinha at 25, so the line reads |0990|26|.
            _sLinha &= "|0990|" & CStr(_iLinha + 1) & "|" & vbCrLf

            ' The keys B, D and K interleave these rows with A, C and E through J, which the
            ' record functions logged. The 9900 list therefore follows file order even though
            ' these rows are added last.
            _dtItem.Rows.Add("0001", 1, "B")
            _dtItem.Rows.Add("0110", 1, "D")
            _dtItem.Rows.Add("0990", 1, "K")

            '==============
            'REGISTRO A001
            '=============
            _sLinha &= "|A001|1|" & vbCrLf
            ' Block A is fixed text: A001 with indicator 1, and A990 with 2, the count of those
            ' two lines. _iLinha is not involved.
            _sLinha &= "|A990|2|" & vbCrLf
            _dtItem.Rows.Add("A001", 1, "L")
            _dtItem.Rows.Add("A990", 1, "M")

            '==============
            'REGISTRO C001
            '=============

            _iLinha = 1
            ' _iLinha was just set to 1 to count this C001 line. The C functions then add their
            ' own lines, including the C170, C175, C405, C481, C485, C501 and C505 children.
            _sLinha &= "|C001|0|" & vbCrLf

            oShowAlert.lblMSG.Text = "Gerando Registro C010 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' RegC010 reuses the 0000 store query only to get the CNPJ for the single C010 line.
            _sLinha &= RegC010()

            oShowAlert.lblMSG.Text = "Gerando Registro C100 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' RegC100 writes each note followed immediately by that note's C170 or C175 lines, so
            ' its output is already in file order.
            _sLinha &= RegC100(sForne)

            oShowAlert.lblMSG.Text = "Gerando Registro C400 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' RegC400 nests C405 under each printer, and C481 and C485 under each reduction, all
            ' in one string.
            _sLinha &= RegC400()


            oShowAlert.lblMSG.Text = "Gerando Registro C500 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' RegC500 receives String.Empty as its supplier argument here, while the block-0
            ' functions receive sForne.
            _sLinha &= RegC500(String.Empty)



            '==============
            'REGISTRO C990
            '=============


            _sLinha &= "|C990|" & CStr(_iLinha + 1) & "|" & vbCrLf
            ' C990 prints _iLinha + 1. For example, C001, one C010, two C100 with three C170 each,
            ' and nothing from C400 or C500 give 1+1+2+6 = 10, so the line reads |C990|11|.
            _dtItem.Rows.Add("C001", 1, "N")
            _dtItem.Rows.Add("C990", 1, "R")
            '==============
            'REGISTRO D001
            '=============

            _iLinha = 1

            ' VerD500 runs the D500 query only to learn whether any row exists, and Regd500 runs
            ' the same query again to write them. The answer chooses the D001 indicator (0 when
            ' there is data, 1 when there is none) and how D990 is computed.
            bVerD500 = Me.VerD500(sForne)

            If bVerD500 Then
                _sLinha &= "|D001|0|" & vbCrLf
            Else
                _sLinha &= "|D001|1|" & vbCrLf

            End If
            ' D001 is logged whichever indicator was written.
            _dtItem.Rows.Add("D001", 1, "S")

            '==============
            'REGISTRO D010
            '=============
            If bVerD500 Then


                ' _iLinha already holds 1 for D001; this counts the literal D010 line, whose CNPJ
                ' comes from drEmpresa.
                _iLinha += 1
                _sLinha &= "|D010|" & drEmpresa("NRO_CNPJ").ToString & "|" & vbCrLf
                _dtItem.Rows.Add("D010", 1, "S0")

                '==============
                'REGISTRO D500
                '=============

                oShowAlert.lblMSG.Text = "Gerando Registro D500 !"
                oShowAlert.lblMSG.Refresh()
                oShowAlert.Refresh()

                _sLinha &= Regd500(String.Empty)

            End If

            If bVerD500 Then
                _sLinha &= "|D990|" & CStr(_iLinha + 1) & "|" & vbCrLf
            Else
                ' Without D500 data the D block contains only D001 and D990, hence the fixed count
                ' of 2.
                _sLinha &= "|D990|" & 2 & "|" & vbCrLf
            End If
            ' The keys S, S0, S1, S2, S3 and S4 keep D001, D010, D500, D501, D505 and D990 in file
            ' order in the 9900 list, whether or not the optional registers were logged.
            _dtItem.Rows.Add("D990", 1, "S4")
            '==============
            'REGISTRO F001
            '=============
            _iLinha = 1
            ' Block F is fixed. _iLinha is set to 1 above only so that F990 prints 2, counting
            ' F001 and itself.
            _sLinha &= "|F001|1|" & vbCrLf
            _sLinha &= "|F990|" & CStr(_iLinha + 1) & "|" & vbCrLf
            _dtItem.Rows.Add("F001", 1, "U")
            _dtItem.Rows.Add("F990", 1, "V")

            '==============
            'REGISTRO M001
            '=============

            _iLinha = 1

            ' M001 is written with indicator 0 unconditionally, even when RegM400 and RegM800
            ' return nothing.
            _sLinha &= "|M001|0|" & vbCrLf


            oShowAlert.lblMSG.Text = "Gerando Registro M400 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sLinha &= RegM400()

            oShowAlert.lblMSG.Text = "Gerando Registro M800 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sLinha &= RegM800()

            ' M990 prints the lines counted since M001 plus one. For example, two M400 with three
            ' M410 each, and one M800 with two M810, give 1+2+6+1+2 = 12, so the line reads
            ' |M990|13|.
            _sLinha &= "|M990|" & CStr(_iLinha + 1) & "|" & vbCrLf
            _dtItem.Rows.Add("M001", 1, "W")

            _dtItem.Rows.Add("M990", 1, "Z")

            '==============
            'REGISTRO 1001
            '=============
            _iLinha = 1

            ' Block 1 is fixed like block F: 1001 with indicator 1, then 1990 with 2.
            _sLinha &= "|1001|1|" & vbCrLf
            _sLinha &= "|1990|" & CStr(_iLinha + 1) & "|" & vbCrLf
            _dtItem.Rows.Add("1001", 1, "ZA")
            _dtItem.Rows.Add("1990", 1, "ZB")

            '==============
            'REGISTRO 9001
            '=============

            _sLinha &= "|9001|0|" & vbCrLf
            ' 9001 is logged here. 9900, 9990 and 9999 are logged and written by Reg9900, which
            ' must run after every other register has been tallied.
            _dtItem.Rows.Add("9001", 1, "ZC")
            oShowAlert.lblMSG.Text = "Gerando Registro 9900 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            _sLinha &= Reg9900()

            ' The text reaches the builder only after Reg9900 returns. A failure in any block
            ' therefore throws before the old file is deleted or a new one is written.
            _sbDados.Append(_sLinha)

            oShowAlert.Close()


            If _sbDados.ToString <> String.Empty Then

                ' The old file is deleted first because FileMode.OpenOrCreate does not truncate. A
                ' longer leftover file would otherwise keep its tail bytes after the new text.
                If File.Exists(_sCaminho) Then
                    File.Delete(_sCaminho)
                End If


                ' Encoding.Default writes with the platform's default encoding, which on the .NET
                ' Framework is the system ANSI code page rather than UTF-8.
                oWrite = New StreamWriter(New FileStream(_sCaminho, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                ' WriteLine supplies the final line break after the 9999 line, which Reg9900
                ' returns without one.
                oWrite.WriteLine(_sbDados.ToString)
                oWrite.Close()

                ' Explorer is started with "/select," and the quoted path so the new file is
                ' highlighted in its folder. UseShellExecute lets the shell resolve the name
                ' "explorer".
                Dim process As New System.Diagnostics.Process()

                With process
                    .StartInfo.UseShellExecute = True
                    .StartInfo.FileName = "explorer"
                    .StartInfo.Arguments = "/select," + objSTR.QuotedStr(_sCaminho, False)
                    .StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
                    .Start()
                End With

                ' The store description shown in the confirmation comes from drEmpresa, not from
                ' the queries run here.
                MessageBox.Show("Sped Gerado com Sucesso !" & vbCrLf & "Loja " & drEmpresa("DSC_LOJA") & vbCrLf & _sCaminho, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If

        Catch EX As Exception
            Throw New Exception("Gerar_EFD_PIS_COFINS -" & vbCrLf & EX.Message())
        Finally

            ' Runs on both success and failure, so the progress window created above is always
            ' handed to Auxiliar.FechaShow.
            Call Auxiliar.FechaShow(oShowAlert)
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormArquivoCSV modally with the period, supplier and bHomol; nothing is generated in
    ''' this class on this path. Finally passes oShowAlert to Auxiliar.FechaShowAndNull; here it
    ''' holds Nothing unless an earlier generation on the same instance assigned it.
    ''' </summary>
    Protected Sub Gerar_EFD_PIS_COFINS_Critica(ByRef sDtaInicio As String, ByRef sDtaFim As String, ByVal wTela As IWin32Window, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)
        Try
            Dim frmCritica As New FormArquivoCSV
            frmCritica.sDataInicial = sDtaInicio
            frmCritica.sDataFinal = sDtaFim
            frmCritica.sForne = sForne
            frmCritica.bHomol = bHomol
            frmCritica.ShowDialog(wTela)
        Catch EX As Exception
            Throw New Exception("Gerar_EFD_PIS_COFINS_Critica: " & vbCrLf & EX.Message)

        Finally
            Call Auxiliar.FechaShowAndNull(oShowAlert)
        End Try


    End Sub

    ''' <summary>
    ''' Formats the 0000 record from the first row of the store header query. The period dates,
    ''' reordered by FormataData, go between NUM_REC_ANTERIOR and NOME. An empty result returns an
    ''' empty string and logs nothing, yet the caller still appends the 0001 line after it.
    ''' </summary>
    Protected Function Reg0000() As String
        Dim dtRegistro As New DataTable
        Dim sxLinha As New String(String.Empty)
        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0000(_sLoja)
            ' When GenericReadSql returns False, formatting is skipped. The count checks further
            ' down then see whatever the local table holds.
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG0000", Nothing, True) Then
                If dtRegistro.Rows.Count > 0 Then
                    ' Only row 0 is written, but the whole row count is added to _iLinha and
                    ' logged. This query must therefore return one row for the 0990 and 9900
                    ' totals to match the file.
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    With dtRegistro.Rows(0)
                        sxLinha = "|" & .Item("REG_0000").ToString & "|" &
                        .Item("COD_VER").ToString & "|" &
                        .Item("TIPO_ESCRIT").ToString & "|" &
                        .Item("IND_SIT_ESP").ToString & "|" &
                        .Item("NUM_REC_ANTERIOR").ToString & "|" &
                        FormataData(_sDtaInicial) & "|" &
                        FormataData(_sDtaFinal) & "|" &
                        .Item("NOME").ToString & "|" &
                        .Item("CNPJ").ToString & "|" &
                        .Item("UF").ToString & "|" &
                        .Item("COD_MUN").ToString & "|" &
                        .Item("SUFRAMA").ToString & "|" &
                        .Item("IND_NAT_PJ").ToString & "|" &
                        .Item("IND_ATIV").ToString & "|" & vbCrLf
                    End With


                End If
            End If

            If dtRegistro.Rows.Count > 0 Then
                ' Key A makes 0000 the first entry of the 9900 list.
                _dtItem.Rows.Add("0000", Convert.ToInt32(dtRegistro.Rows.Count), "A")
            End If

            Return sxLinha

        Catch EX As Exception
            Throw New Exception("Reg0000 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the 0100 record from the first row of the Reg0100 query, which takes no store or
    ''' period argument. The same one-row rule as Reg0000 applies to its count.
    ''' </summary>
    Protected Function Reg0100() As String
        Dim dtRegistro As New DataTable
        Dim sxLinha As New String(String.Empty)
        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0100
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG0100", Nothing, True) Then
                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    With dtRegistro.Rows(0)
                        ' objSTR.RetString is called on DSC_CONTAB_COMPL with "@" and positions 1,
                        ' 2 and 3. Position 1 fills the field after CRC, and positions 2 and 3
                        ' fill the two fields after ENDE.
                        sxLinha &= "|" & .Item("REG_0100").ToString & "|" &
                        .Item("NOME").ToString & "|" &
                        .Item("CPF").ToString & "|" &
                        .Item("CRC").ToString & "|" &
                        objSTR.RetString(.Item("DSC_CONTAB_COMPL").ToString, "@", 1) & "|" &
                        .Item("CEP").ToString & "|" &
                        .Item("ENDE").ToString & "|" &
                        objSTR.RetString(.Item("DSC_CONTAB_COMPL").ToString, "@", 2) & "|" &
                        objSTR.RetString(.Item("DSC_CONTAB_COMPL").ToString, "@", 3) & "|" &
                        .Item("BAIRRO").ToString & "|" &
                        .Item("FONE").ToString & "|" &
                        .Item("FAX").ToString & "|" &
                        .Item("EMAIL").ToString & "|" &
                        .Item("COD_MUNI").ToString & "|" & vbCrLf

                    End With


                End If
            End If

            If dtRegistro.Rows.Count > 0 Then

                _dtItem.Rows.Add("0100", Convert.ToInt32(dtRegistro.Rows.Count), "C")

            End If

            Return sxLinha

        Catch EX As Exception
            Throw New Exception("Reg0100 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the 0140 establishment record from row 0 of the store query. Its count follows the
    ''' same one-row rule as Reg0000, and it is logged under key E.
    ''' </summary>
    Protected Function Reg0140() As String
        Dim dtRegistro As New DataTable
        Dim sxLinha As New String(String.Empty)
        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0140(_sLoja)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG0140", Nothing, True) Then
                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    With dtRegistro.Rows(0)
                        sxLinha &= "|" & .Item("REG_0140").ToString & "|" &
                         .Item("COD_EST").ToString & "|" &
                         .Item("NOME").ToString & "|" &
                         .Item("CNPJ").ToString & "|" &
                         .Item("UF").ToString & "|" &
                         .Item("IE").ToString & "|" &
                         .Item("COD_MUN").ToString & "|" &
                         .Item("IM").ToString & "|" &
                         .Item("SUFRAMA").ToString & "|" & vbCrLf

                    End With

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("0140", Convert.ToInt32(dtRegistro.Rows.Count), "E")

            End If

            Return sxLinha

        Catch EX As Exception
            Throw New Exception("Reg0100 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Merges participants from the first three result sets of one command and writes one 0150 line
    ''' per distinct COD_PART, keeping the first row seen for each code. Skipped duplicates are
    ''' removed from both _iLinha and the logged count.
    ''' </summary>
    Protected Function Reg0150(ByVal sForne As String) As String
        Dim dsRegistro As New DataSet
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder
        Dim sLocalizaCod As New StringBuilder
        Dim iDuplicado As Integer = 0
        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0150(_sDtaInicial, _sDtaFinal, _sLoja, sForne)
            If _oAdo.GenericReadSql(dsRegistro, _oComando, "Participantes", Nothing, True) Then

                If dsRegistro.Tables.Count > 0 Then

                    ' Cloning the first table gives the merged table its columns. ImportRow then
                    ' copies values from all three sets by column name, so they must share the
                    ' names read below.
                    If dtRegistro.Columns.Count = 0 Then
                        dtRegistro = dsRegistro.Tables(0).Clone
                    End If


                    If dsRegistro.Tables(0).Rows.Count > 0 Then

                        Dim iLinha As Integer = dsRegistro.Tables(0).Rows.Count - 1

                        For iRow As Integer = 0 To iLinha
                            dtRegistro.ImportRow(dsRegistro.Tables(0).Rows(iRow))
                        Next

                    End If

                    ' Tables(1) and Tables(2) are read after checking only Tables.Count > 0, so
                    ' the command must return at least three result sets.
                    If dsRegistro.Tables(1).Rows.Count > 0 Then

                        Dim iLinha As Integer = dsRegistro.Tables(1).Rows.Count - 1

                        For iRow As Integer = 0 To iLinha
                            dtRegistro.ImportRow(dsRegistro.Tables(1).Rows(iRow))
                        Next

                    End If

                    If dsRegistro.Tables(2).Rows.Count > 0 Then
                        Dim iLinha As Integer = dsRegistro.Tables(2).Rows.Count - 1

                        For iRow As Integer = 0 To iLinha
                            dtRegistro.ImportRow(dsRegistro.Tables(2).Rows(iRow))
                        Next


                    End If

                End If

            End If
            If dtRegistro.Rows.Count > 0 Then
                _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                For Each drLinha As DataRow In dtRegistro.Rows
                    ' Wrapping each code in pipes stops one code from matching inside another. For
                    ' example, codes 10, 10 and 20 build "|10|,|20|," and count one duplicate, and
                    ' "|1|" would never match inside "|10|". Three rows give two lines and a
                    ' logged count of 2.
                    If sLocalizaCod.ToString.IndexOf("|" & drLinha("COD_PART").ToString & "|") >= 0 Then
                        iDuplicado += 1
                    Else
                        sLocalizaCod.Append("|" & drLinha("COD_PART").ToString & "|,")
                        sBuilder.Append("|" & drLinha("REG_0150").ToString & "|" &
                            drLinha("COD_PART").ToString & "|" &
                            drLinha("NOME").ToString & "|" &
                            drLinha("COD_PAIS").ToString & "|" &
                            drLinha("CNPJ").ToString & "|" &
                            drLinha("CPF").ToString & "|" &
                            drLinha("IE").ToString & "|" &
                            drLinha("COD_MUN").ToString & "|" &
                            drLinha("SUFRAMA").ToString & "|" &
                            drLinha("ENDE").ToString & "|" &
                            drLinha("NUM").ToString & "|" &
                            drLinha("COMPL").ToString & "|" &
                            drLinha("BAIRRO").ToString & "|" & vbCrLf)
                    End If
                Next

            End If

            ' Adding all rows earlier and subtracting the duplicates here leaves _iLinha raised by
            ' exactly the distinct lines written.
            _iLinha -= iDuplicado

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("0150", Convert.ToInt32(dtRegistro.Rows.Count) - iDuplicado, "F")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("Reg0150 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes one 0190 unit line per row of the period query, adds that row count to _iLinha, and
    ''' logs it under key G. No deduplication is done here.
    ''' </summary>
    Protected Function Reg0190(ByVal sForne As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder
        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0190(_sDtaInicial, _sDtaFinal, _sLoja, sForne)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG0190", Nothing, True) Then
                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    If dtRegistro.Rows.Count > 0 Then
                        For Each drLinha As DataRow In dtRegistro.Rows
                            sBuilder.Append("|" & drLinha("REG_0190").ToString & "|" &
                                            drLinha("UNID").ToString & "|" &
                                            drLinha("DESCR").ToString & "|" & vbCrLf)
                        Next


                    End If

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then

                _dtItem.Rows.Add("0190", Convert.ToInt32(dtRegistro.Rows.Count), "G")

            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("Reg0190 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the 0200 item records sorted by DESCR_ITEM. The query fills dtItem, which is sorted
    ''' into dtRegistro. An empty result leaves dtRegistro as an empty table, so nothing is written,
    ''' counted or logged.
    ''' </summary>
    Protected Function Reg0200(ByVal sForne As String) As String
        Dim dtRegistro As New DataTable
        Dim dtItem As New DataTable
        Dim sBuilder As New StringBuilder
        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0200(_sDtaInicial, _sDtaFinal, _sLoja, sForne, False)
            If _oAdo.GenericReadSql(dtItem, _oComando, "Itens", Nothing, True) Then
                If dtItem.Rows.Count > 0 Then
                    If dtItem.Rows.Count > 0 Then
                        ' CopyToDataTable throws on an empty row set, which is why the sort runs
                        ' only when rows exist. The empty filter keeps every row, and the sort
                        ' expression only orders them.
                        dtRegistro = dtItem.Select("", "DESCR_ITEM ASC").CopyToDataTable
                    End If

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                For Each drLinha As DataRow In dtRegistro.Rows

                    sBuilder.Append("|" & drLinha("REG_0200").ToString & "|" &
                                     drLinha("COD_ITEM").ToString & "|" &
                                     drLinha("DESCR_ITEM").ToString & "|" &
                                     drLinha("COD_BARRA").ToString & "|" &
                                     drLinha("COD_ANT_ITEM").ToString & "|" &
                                     drLinha("UNID_INV").ToString & "|" &
                                     drLinha("TIPO_ITEM").ToString & "|" &
                                     drLinha("COD_NCM").ToString & "|" &
                                     drLinha("EX_IPI").ToString & "|" &
                                     drLinha("COD_GEN").ToString & "|" &
                                     drLinha("COD_LST").ToString & "|" &
                                     drLinha("ALIQ_ICMS").ToString & "|" & vbCrLf)


                Next


            End If


            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("0200", Convert.ToInt32(dtRegistro.Rows.Count), "H")

            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("Reg0200 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes one 0400 line per operation-nature row of the period query, counting and logging them
    ''' under key I.
    ''' </summary>
    Protected Function Reg0400(ByVal sForne As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder
        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0400(_sDtaInicial, _sDtaFinal, _sLoja, sForne)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG0400", Nothing, True) Then
                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For Each drLinha As DataRow In dtRegistro.Rows
                        sBuilder.Append("|" & drLinha("REG_0400").ToString & "|" &
                                    drLinha("COD_NAT").ToString & "|" &
                                    drLinha("DESCR_NAT").ToString & "|" & vbCrLf)
                    Next
                End If

            End If

            If dtRegistro.Rows.Count > 0 Then

                _dtItem.Rows.Add("0400", Convert.ToInt32(dtRegistro.Rows.Count), "I")

            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("Reg0400 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes 0500 account lines from every result set the command returns, updating the progress
    ''' label per row. Each table's row count is added to _iLinha as it is reached. The local iLinha
    ''' total across all tables is logged once under key J.
    ''' </summary>
    Protected Function Reg0500(sForne As String, Optional bHomol As Boolean = False) As String
        Dim dtRegistro As New DataTable
        Dim dsRegistro As New DataSet
        Dim sxLinha As New String(String.Empty)
        Dim sNota As String = String.Empty
        Dim sData As String = String.Empty
        Dim iTab As Integer, iLinha As Integer
        Dim sBuilder As New StringBuilder
        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            iLinha = 0

            _oComando.CommandText = Comandos_PIS_COFINS.Reg0500(_sDtaInicial, _sDtaFinal, _sLoja, sForne, bHomol)

            If _oAdo.GenericReadSql(dsRegistro, _oComando, "NtaFiscal", Nothing, True) Then

                If dsRegistro.Tables.Count > 0 Then


                    'VARRER TABELAS
                    sBuilder.Clear()


                    For iTab = 0 To dsRegistro.Tables.Count - 1

                        If dsRegistro.Tables(iTab).Rows.Count > 0 Then

                            _iLinha += Convert.ToInt32(dsRegistro.Tables(iTab).Rows.Count)

                            For iRow As Integer = 0 To dsRegistro.Tables(iTab).Rows.Count - 1

                                oShowAlert.lblMSG.Text = "Gerando Registro 0500 (" & iRow + 1 & " de " & dsRegistro.Tables(iTab).Rows.Count & ")"
                                oShowAlert.lblMSG.Refresh()
                                oShowAlert.Refresh()

                                With dsRegistro.Tables(iTab).Rows(iRow)

                                    iLinha += 1

                                    ' DT_ALT must have at least eight characters. It is rearranged
                                    ' as characters 7–8, 5–6, then 1–4, so "12345678" becomes
                                    ' "78561234". Unlike FormataData, Substring throws on shorter
                                    ' text.
                                    sBuilder.Append("|" & .Item("REG_0500").ToString & "|" &
                                          .Item("DT_ALT").ToString.Substring(6, 2) & .Item("DT_ALT").ToString.Substring(4, 2) & .Item("DT_ALT").ToString.Substring(0, 4) & "|" &
                                          .Item("COD_NAT_CC").ToString & "|" &
                                          .Item("IND_CTA").ToString & "|" &
                                          .Item("NIVEL").ToString & "|" &
                                          .Item("COD_CTA").ToString & "|" &
                                          .Item("NOME_CTA").ToString & "|" &
                                          .Item("COD_CTA_REF").ToString & "|" &
                                          .Item("CNPJ_EST").ToString & "|" & vbCrLf)

                                End With

                                ' The UI processes pending messages on rows 50, 100 and so on. Row
                                ' 0 is excluded because 0 Mod 50 is also 0.
                                If iRow > 0 Then
                                    If iRow Mod 50 = 0 Then
                                        Application.DoEvents()
                                    End If
                                End If

                            Next

                        End If

                    Next
                    'END VARRER TABELAS

                End If


            End If

            If iLinha > 0 Then
                _dtItem.Rows.Add("0500", iLinha, "J")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("Reg0500 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the single C010 line with the CNPJ from the 0000 query, leaving the following field
    ''' empty. The tally logs C010 with a count of 1 even when no row returns, while _iLinha grows
    ''' only by the rows actually returned.
    ''' </summary>
    Protected Function RegC010() As String
        Dim dtRegistro As New DataTable
        Dim sxLinha As New String(String.Empty)
        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()
            _oComando.CommandText = Comandos_PIS_COFINS.Reg0000(_sLoja)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REGC010", Nothing, True) Then
                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    With dtRegistro.Rows(0)
                        sxLinha = "|C010|" & .Item("CNPJ").ToString & "||" & vbCrLf
                    End With

                End If
            End If


            _dtItem.Rows.Add("C010", 1, "O")

            Return sxLinha

        Catch EX As Exception
            Throw New Exception("RegC010 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes every C100 note with its items directly after it: C170 for model 55, C175 for model
    ''' 65, and none for other models. All result sets are merged first. Items come from one bulk
    ''' query, loaded on the first note that needs it and filtered by note number and date. When the
    ''' filter finds nothing, a per-note overload queries the database instead.
    ''' </summary>
    Protected Function RegC100(ByVal sForne As String) As String
        Dim dtRegistro As New DataTable
        Dim dsRegistro As New DataSet
        Dim sTempo As New String(String.Empty)
        Dim sxLinha As New String(String.Empty)
        Dim iTab As Integer
        Dim sData As String = String.Empty
        Dim sSit As String = String.Empty

        Dim dtItens As New DataTable
        Dim dtServicos As New DataTable

        Dim drLinha() As DataRow
        Dim sCodMod As New String(String.Empty)
        Dim sIndEmiss As New String(String.Empty)
        Dim sDtaNota As New String(String.Empty)

        Dim sBuilder As New StringBuilder

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegC100(_sDtaInicial, _sDtaFinal, _sLoja, sForne)

            If _oAdo.GenericReadSql(dsRegistro, _oComando, "NtaFiscal", Nothing, True) Then

                If dsRegistro.Tables.Count > 0 Then

                    'VARRER TABELAS
                    sTempo = _oData.DToCT(Date.Now) & vbCrLf

                    For iTab = 0 To dsRegistro.Tables.Count - 1

                        ' The merged layout comes from the first result set. ImportRow copies the
                        ' later sets' values into it by column name.
                        If dtRegistro.Columns.Count = 0 Then
                            dtRegistro = dsRegistro.Tables(iTab).Clone
                        End If

                        For iLinha As Integer = 0 To dsRegistro.Tables(iTab).Rows.Count - 1
                            dtRegistro.ImportRow(dsRegistro.Tables(iTab).Rows(iLinha))

                        Next


                    Next

                End If


            End If

            sTempo &= _oData.DToCT(Date.Now) & vbCrLf

            If dtRegistro.Rows.Count > 0 Then
                ' The C100 lines are counted up front; the child functions add their own lines as
                ' they emit them.
                _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)

                For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1
                    oShowAlert.lblMSG.Text = "Gerando Registro C100 (" & iLinha + 1 & " de " & dtRegistro.Rows.Count & ")"
                    oShowAlert.lblMSG.Refresh()
                    oShowAlert.Refresh()

                    With dtRegistro.Rows(iLinha)

                        sBuilder.Append("|" & .Item("REG_C100").ToString & "|" &
                                          .Item("IND_OPER").ToString & "|" &
                                          .Item("IND_EMIT").ToString & "|" &
                                          .Item("COD_PART").ToString & "|" &
                                          .Item("COD_MOD").ToString & "|" &
                                          .Item("COD_SIT").ToString & "|" &
                                          .Item("SER").ToString & "|" &
                                          .Item("ID_NOTA").ToString.Replace(",", "") & "|" &
                                          .Item("CHV_NFE").ToString & "|" &
                                          FormataData(.Item("DT_DOC").ToString) & "|" &
                                          FormataData(.Item("DT_E_S").ToString) & "|" &
                                          objAUX.FormatDec(.Item("VL_DOC").ToString, 2, True) & "|" &
                                          .Item("IND_PGTO").ToString & "|" &
                                          objAUX.FormatDec(.Item("VL_DESC").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_ABAT_NT").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_MERC").ToString, 2, True) & "|" &
                                          .Item("IND_FRT").ToString & "|" &
                                          objAUX.FormatDec(.Item("VL_FRT").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_SEG").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_OUT_DA").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_BC_ICMS").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_ICMS").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_BC_ICMS_ST").ToString, 2, True) & "|" &
                                          .Item("VL_ICMS_ST").ToString & "|" &
                                          objAUX.FormatDec(.Item("VL_IPI").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                          objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                                          .Item("VL_PIS_ST").ToString & "|" &
                                          .Item("VL_COFINS_ST").ToString & "|" & vbCrLf)

                        ' Child rows are matched on NUM_DOC, while the C100 line itself prints
                        ' ID_NOTA with commas removed.
                        _sNota = .Item("NUM_DOC").ToString

                        'EFD PIS/COFINS
                        sCodMod = .Item("COD_MOD").ToString
                        sIndEmiss = .Item("IND_EMIT").ToString
                        ' DToST turns the note's DTA_HRA_NOTA into the text compared against
                        ' DTA_MOVIMENTACAO in the item filters below.
                        sDtaNota = _oData.DToST(CType(.Item("DTA_HRA_NOTA"), Date), False)

                        If sCodMod = "55" Then

                            ' The bulk C170 load passes an empty movement number and runs only
                            ' while dtItens has no rows. Once filled it serves every later
                            ' model-55 note; if it returns nothing, the load is repeated on the
                            ' next such note.
                            If dtItens.Rows.Count = 0 Then
                                _oComando.CommandText = Comandos_PIS_COFINS.RegC170(_sDtaInicial, _sDtaFinal, _sLoja, String.Empty)
                                _oAdo.GenericReadSql(dtItens, _oComando, "C170", Nothing, True)
                            End If

                            drLinha = Nothing

                            If dtItens.Rows.Count > 0 Then
                                ' Both keys are inlined as quoted text in the filter expression,
                                ' comparing NRO_MOVIMENTACAO with _sNota and DTA_MOVIMENTACAO with
                                ' the DToST result.
                                drLinha = dtItens.Select("NRO_MOVIMENTACAO = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & sDtaNota & "'")
                            End If

                            ' A match writes the preloaded rows. No match falls back to
                            ' RegC170(_sNota), which queries by number within the period and does
                            ' not use the note date.
                            If drLinha IsNot Nothing AndAlso drLinha.Count > 0 Then
                                sBuilder.Append(RegC170(drLinha))
                            Else
                                sBuilder.Append(RegC170(_sNota))
                            End If


                        End If

                        ' Model 65 repeats the pattern with C175. Its per-note fallback also
                        ' passes the note date.
                        If sCodMod = "65" Then

                            If dtServicos.Rows.Count = 0 Then
                                _oComando.CommandText = Comandos_PIS_COFINS.RegC175(_sDtaInicial, _sDtaFinal, _sLoja, String.Empty, String.Empty)
                                _oAdo.GenericReadSql(dtServicos, _oComando, "C175", Nothing, True)
                            End If

                            drLinha = Nothing

                            If dtServicos.Rows.Count > 0 Then
                                drLinha = dtServicos.Select("NRO_MOVIMENTACAO = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & sDtaNota & "'")
                            End If

                            If drLinha IsNot Nothing AndAlso drLinha.Count > 0 Then
                                sBuilder.Append(RegC175(drLinha))
                            Else
                                sBuilder.Append(RegC175(_sNota, sDtaNota))
                            End If

                        End If


                    End With


                Next


            End If


            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("C100", Convert.ToInt32(dtRegistro.Rows.Count), "P")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC100 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Queries one note's items by number within the period and writes one C170 line per row,
    ''' numbering them from 1. IPI fields are copied straight from the row, and VL_DESC uses
    ''' FormatDec with True as the third argument. Each call adds a separate C170 tally row, which
    ''' Reg9900 later sums.
    ''' </summary>
    Protected Function RegC170(ByRef sNumMov As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder


        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegC170(_sDtaInicial, _sDtaFinal, _sLoja, sNumMov)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REGC170", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)

                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            ' The item number restarts at 1 on every call because each call covers
                            ' a single note.
                            sBuilder.Append("|" & .Item("REGC170").ToString & "|" &
                              (iLinha + 1) & "|" &
                              .Item("COD_ITEM").ToString & "|" &
                              .Item("DESCR_COMPL").ToString & "|" &
                              objAUX.FormatDec(.Item("QTD").ToString, 0, True) & "|" &
                              .Item("UNID").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("VL_DESC").ToString, 2, True) & "|" &
                              .Item("IND_MOV").ToString & "|" &
                                .Item("CST_ICMS").ToString & "|" &
                                .Item("CFOP").ToString & "|" &
                                .Item("COD_NAT").ToString & "|" &
                                .Item("VL_BC_ICMS").ToString & "|" &
                                .Item("ALIQ_ICMS").ToString & "|" &
                                objAUX.FormatDec(.Item("VL_ICMS").ToString, 2, True) & "|" &
                                objAUX.FormatDec(.Item("VL_BC_ICMS_ST").ToString, 2, True) & "|" &
                                .Item("ALIQ_ST").ToString & "|" &
                                .Item("VL_ICMS_ST").ToString & "|" &
                                .Item("IND_APUR").ToString & "|" &
                                .Item("CST_IPI").ToString & "|" &
                                .Item("COD_ENQ").ToString & "|" &
                                .Item("VL_BC_IPI").ToString & "|" &
                                .Item("ALIQ_IPI").ToString & "|" &
                                .Item("VL_IPI").ToString & "|" &
                                .Item("CST_PIS").ToString & "|" &
                                objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                                objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                                .Item("QUANT_BC_PIS").ToString & "|" &
                                .Item("ALIQ_PIS_QUANT").ToString & "|" &
                                objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                .Item("CST_COFINS").ToString & "|" &
                                objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                                objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                                .Item("QUANT_BC_COFINS").ToString & "|" &
                                .Item("ALIQ_COFINS_QUANT").ToString & "|" &
                                objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                                .Item("COD_CTA").ToString & "|" & vbCrLf)


                        End With

                    Next


                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("C170", Convert.ToInt32(dtRegistro.Rows.Count), "PA")

            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC170 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes C170 lines for one note from rows already filtered out of the bulk load, so no query
    ''' runs. The IPI fields depend on the setting read from online.ini in the current directory.
    ''' VL_DESC uses FormatDec with False as the third argument here.
    ''' </summary>
    Protected Function RegC170(ByVal drItem() As DataRow) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder
        Dim sCstIpi As New String(String.Empty)
        Dim sBaseIpi As New String(String.Empty)
        Dim sAliqIpi As New String(String.Empty)
        Dim sValorIpi As New String(String.Empty)
        Dim sImpDentro As New String(String.Empty)


        Try
            sImpDentro = "N"

            ' sImpDentro starts as "N" and is passed to objINI.VarInis for section "EFD
            ' PIS/COFINS", key "Empresa Contribuinte do IPI". The value it holds afterwards is
            ' compared case-insensitively below.
            objINI.VarInis("EFD PIS/COFINS", "Empresa Contribuinte do IPI", sImpDentro, CurDir() & "\online.ini", "RW")

            If drItem.Count > 0 Then

                _iLinha += Convert.ToInt32(drItem.Count)

                For iLinha As Integer = 0 To drItem.Count - 1

                    With drItem(iLinha)

                        ' With "N", CST_IPI is written as 00 and the IPI base, rate and value as
                        ' 0,00 with a comma decimal. Any other value writes the row's raw IPI
                        ' values without FormatDec.
                        If sImpDentro.ToUpper = "N" Then
                            sCstIpi = "00"
                            sBaseIpi = "0,00"
                            sAliqIpi = "0,00"
                            sValorIpi = "0,00"
                        Else
                            sCstIpi = .Item("CST_IPI").ToString
                            sBaseIpi = .Item("VL_BC_IPI").ToString
                            sAliqIpi = .Item("ALIQ_IPI").ToString
                            sValorIpi = .Item("VL_IPI").ToString
                        End If


                        sBuilder.Append("|" & .Item("REGC170").ToString & "|" &
                          (iLinha + 1) & "|" &
                          .Item("COD_ITEM").ToString & "|" &
                          .Item("DESCR_COMPL").ToString & "|" &
                          objAUX.FormatDec(.Item("QTD").ToString, 0, True) & "|" &
                          .Item("UNID").ToString & "|" &
                          objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                          objAUX.FormatDec(.Item("VL_DESC").ToString, 2, False) & "|" &
                          .Item("IND_MOV").ToString & "|" &
                            .Item("CST_ICMS").ToString & "|" &
                            .Item("CFOP").ToString & "|" &
                            .Item("COD_NAT").ToString & "|" &
                            .Item("VL_BC_ICMS").ToString & "|" &
                            .Item("ALIQ_ICMS").ToString & "|" &
                            objAUX.FormatDec(.Item("VL_ICMS").ToString, 2, True) & "|" &
                            objAUX.FormatDec(.Item("VL_BC_ICMS_ST").ToString, 2, True) & "|" &
                            .Item("ALIQ_ST").ToString & "|" &
                            .Item("VL_ICMS_ST").ToString & "|" &
                            .Item("IND_APUR").ToString & "|" &
                            sCstIpi & "|" &
                            .Item("COD_ENQ").ToString & "|" &
                            sBaseIpi & "|" &
                            sAliqIpi & "|" &
                            sValorIpi & "|" &
                            .Item("CST_PIS").ToString & "|" &
                            objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                            objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                            .Item("QUANT_BC_PIS").ToString & "|" &
                            .Item("ALIQ_PIS_QUANT").ToString & "|" &
                            objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                            .Item("CST_COFINS").ToString & "|" &
                            objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                            objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                            .Item("QUANT_BC_COFINS").ToString & "|" &
                            .Item("ALIQ_COFINS_QUANT").ToString & "|" &
                            objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                            .Item("COD_CTA").ToString & "|" & vbCrLf)


                    End With

                Next


            End If

            If drItem.Count > 0 Then
                ' Each call logs its own C170 tally row, so many notes produce many rows that
                ' Reg9900 sums into one 9900 line.
                _dtItem.Rows.Add("C170", Convert.ToInt32(drItem.Count), "PA")

            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC170 (datarow) - " & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Per-note fallback for model 65: queries C175 rows by note number and note date within the
    ''' period and writes one line each. The PIS quantity base is read from column QUANT_BC_PI, as
    ''' in the DataRow overload.
    ''' </summary>
    Protected Function RegC175(ByRef sNumMov As String, ByVal sDtMov As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegC175(_sDtaInicial, _sDtaFinal, _sLoja, sNumMov, sDtMov)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REGC175", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_C175").ToString & "|" &
                              .Item("CFOP").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_OPR").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("VL_DESC").ToString, 2, True) & "|" &
                              .Item("CST_PIS").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                              .Item("QUANT_BC_PI").ToString & "|" &
                              .Item("ALIQ_PIS_QUANT").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                              .Item("CST_COFINS").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                              .Item("QUANT_BC_COFINS").ToString & "|" &
                              .Item("ALIQ_COFINS_QUANT").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                              .Item("COD_CTA").ToString & "|" &
                              .Item("INFO_COMPL").ToString & "|" & vbCrLf)


                        End With
                    Next


                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("C175", Convert.ToInt32(dtRegistro.Rows.Count), "PB")

            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC175 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes C175 lines from rows already filtered out of the bulk load, so no query runs. Each
    ''' call logs its own C175 tally row under key PB.
    ''' </summary>
    Protected Function RegC175(ByVal drItem() As DataRow) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try


            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iLinha As Integer = 0 To drItem.Count - 1
                    With drItem(iLinha)

                        sBuilder.Append("|" & .Item("REG_C175").ToString & "|" &
                          .Item("CFOP").ToString & "|" &
                          objAUX.FormatDec(.Item("VL_OPR").ToString, 2, True) & "|" &
                          objAUX.FormatDec(.Item("VL_DESC").ToString, 2, True) & "|" &
                          .Item("CST_PIS").ToString & "|" &
                          objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                          objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                          .Item("QUANT_BC_PI").ToString & "|" &
                          .Item("ALIQ_PIS_QUANT").ToString & "|" &
                          objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                          .Item("CST_COFINS").ToString & "|" &
                          objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                          objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                          .Item("QUANT_BC_COFINS").ToString & "|" &
                          .Item("ALIQ_COFINS_QUANT").ToString & "|" &
                          objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                          .Item("COD_CTA").ToString & "|" &
                          .Item("INFO_COMPL").ToString & "|" & vbCrLf)


                    End With

                Next
            End If


            If drItem.Count > 0 Then
                _dtItem.Rows.Add("C175", Convert.ToInt32(drItem.Count), "PB")

            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC175 (DATAROW) -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes one C400 line per fiscal printer found for the period. Each printer's C405 reductions
    ''' follow it, looked up by NRO_SERIE, so parents and children interleave in file order.
    ''' </summary>
    Protected Function RegC400() As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegC400(_sDtaInicial, _sDtaFinal, _sLoja)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_C400", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_C400").ToString & "|" &
                              .Item("COD_MOD").ToString & "|" &
                              .Item("ECF_MOD").ToString & "|" &
                              .Item("NRO_SERIE").ToString & "|" &
                              .Item("ECF_CX").ToString & "|" & vbCrLf)


                            ' The child text is appended straight after its C400 line, before the
                            ' next printer is written.
                            sBuilder.Append(RegC405(.Item("NRO_SERIE").ToString))

                        End With
                    Next

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("C400", Convert.ToInt32(dtRegistro.Rows.Count), "Q")

            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC190 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the C405 reduction lines of one printer serial within the period. DT_DOC is reordered
    ''' by FormataData, and GT_FIN and VL_BRT are formatted with two decimals. Each C405 is followed
    ''' by its PIS and COFINS children.
    ''' </summary>
    Protected Function RegC405(ByVal sNumSerie As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.Regc405(_sDtaInicial, _sDtaFinal, _sLoja, sNumSerie)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_C405", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_C405").ToString & "|" &
                              FormataData(.Item("DT_DOC").ToString) & "|" &
                              .Item("CRO").ToString & "|" &
                              .Item("CRZ").ToString & "|" &
                              .Item("NUM_COO_FIN").ToString & "|" &
                              objAUX.FormatDec(.Item("GT_FIN").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("VL_BRT").ToString, 2, True) & "|" & vbCrLf)


                            ' CRZ, the reduction number, is the key for C481 and C485. PIS lines are
                            ' written first, then COFINS lines, under each C405.
                            sBuilder.Append(RegC481(.Item("CRZ").ToString))  'Método para criar filhos
                            sBuilder.Append(RegC485(.Item("CRZ").ToString))  'Método para criar filhos

                        End With
                    Next

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("C405", Convert.ToInt32(dtRegistro.Rows.Count), "QA")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC405 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the C481 PIS lines of one reduction. The query is filtered by store and CRZ only, not
    ''' by the period, and the lines are logged under key QB.
    ''' </summary>
    Protected Function RegC481(ByVal sNroRedZ As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.Regc481(_sLoja, sNroRedZ)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_C481", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REGC481").ToString & "|" &
                              .Item("CST_PIS").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                              .Item("QUANT_BC_PIS").ToString & "|" &
                              .Item("ALIQ_PIS_QUANT").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                              .Item("COD_ITEM").ToString & "|" &
                              .Item("COD_CTA").ToString & "|" & vbCrLf)

                        End With
                    Next


                End If

            End If

            If dtRegistro.Rows.Count > 0 Then

                _dtItem.Rows.Add("C481", Convert.ToInt32(dtRegistro.Rows.Count), "QB")

            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC481 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' COFINS counterpart of RegC481 for the same CRZ. It is logged under key QC, so it sorts after
    ''' C481 and before C500 in the 9900 list.
    ''' </summary>
    Protected Function RegC485(ByRef sNroRedZ As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.Regc485(_sLoja, sNroRedZ)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_C481", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REGC485").ToString & "|" &
                              .Item("CST_COFINS").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                              objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                              .Item("QUANT_BC_COFINS").ToString & "|" &
                              .Item("ALIQ_COFINS_QUANT").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                              .Item("COD_ITEM").ToString & "|" &
                              .Item("COD_CTA").ToString & "|" & vbCrLf)

                        End With
                    Next


                End If

            End If

            If dtRegistro.Rows.Count > 0 Then

                _dtItem.Rows.Add("C485", Convert.ToInt32(dtRegistro.Rows.Count), "QC")

            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC481 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the C500 documents and, after each one, its C501 and C505 children. All result sets
    ''' are merged first. One set of matched rows feeds both children, so the bulk load must carry
    ''' both the PIS and the COFINS columns. Without a match, each child's per-document overload
    ''' runs its own query.
    ''' </summary>
    Protected Function RegC500(ByVal sForne As String) As String
        Dim dtRegistro As New DataTable
        Dim dsRegistro As New DataSet
        Dim sTempo As New String(String.Empty)
        Dim sxLinha As New String(String.Empty)
        Dim iTab As Integer
        Dim sData As String = String.Empty
        Dim sSit As String = String.Empty
        Dim dtItens As New DataTable
        Dim drLinha() As DataRow
        Dim sCodMod As New String(String.Empty)
        Dim sIndEmiss As New String(String.Empty)
        Dim sDtaNota As New String(String.Empty)

        Dim sBuilder As New StringBuilder

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegC500(_sDtaInicial, _sDtaFinal, _sLoja, sForne, False)

            If _oAdo.GenericReadSql(dsRegistro, _oComando, "NtaFiscal", Nothing, True) Then

                If dsRegistro.Tables.Count > 0 Then

                    'VARRER TABELAS
                    sTempo = _oData.DToCT(Date.Now) & vbCrLf

                    If dsRegistro.Tables.Count > 0 Then

                        For iTabela As Integer = 0 To dsRegistro.Tables.Count - 1

                            ' The layout is cloned from the first result set that actually has
                            ' rows.
                            If dtRegistro.Columns.Count = 0 Then
                                If dsRegistro.Tables(iTabela).Rows.Count > 0 Then
                                    dtRegistro = dsRegistro.Tables(iTabela).Clone
                                End If
                            End If

                            If dsRegistro.Tables(iTabela).Rows.Count > 0 Then
                                For iLinha As Integer = 0 To dsRegistro.Tables(iTabela).Rows.Count - 1
                                    dtRegistro.ImportRow(dsRegistro.Tables(iTabela).Rows(iLinha))
                                Next
                            End If

                        Next

                    End If

                End If


            End If

            sTempo &= _oData.DToCT(Date.Now) & vbCrLf

            If dtRegistro.Rows.Count > 0 Then
                _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)

                For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                    oShowAlert.lblMSG.Text = "Gerando Registro C500 (" & iLinha + 1 & " de " & dtRegistro.Rows.Count & ")"
                    oShowAlert.lblMSG.Refresh()
                    oShowAlert.Refresh()

                    With dtRegistro.Rows(iLinha)

                        ' The second date field is DTA_HRA_NOTA converted by DToST and then
                        ' reordered by FormataData, so it follows the character layout DToST
                        ' produces.
                        sBuilder.Append("|" & .Item("REG_C500").ToString & "|" &
                                        .Item("COD_PART").ToString & "|" &
                                        .Item("COD_MOD").ToString & "|" &
                                        .Item("COD_SIT").ToString & "|" &
                                        .Item("SER").ToString & "|" &
                                        .Item("COD_SUB").ToString & "|" &
                                        .Item("NUM_DOC2").ToString & "|" &
                                        FormataData(.Item("DT_DOC").ToString) & "|" &
                                        FormataData(_oData.DToST(CType(.Item("DTA_HRA_NOTA"), Date), False)) & "|" &
                                        objAUX.FormatDec(.Item("VL_DOC").ToString, 2, True) & "|" &
                                        objAUX.FormatDec(.Item("VL_ICMS").ToString, 2, True) & "|" &
                                        .Item("COD_INF").ToString & "|" &
                                        objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                        objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                                        .Item("CHV_NFE").ToString & "|" & vbCrLf)

                        ' Children are keyed on NUM_DOC2, the same number printed in the C500
                        ' line.
                        _sNota = .Item("NUM_DOC2").ToString

                        'EFD PIS/COFINS
                        sCodMod = .Item("COD_MOD").ToString
                        sIndEmiss = .Item("IND_EMIT").ToString
                        sDtaNota = _oData.DToST(CType(.Item("DTA_HRA_NOTA"), Date), False)

                        'C501
                        If dtItens.Rows.Count = 0 Then

                            ' The bulk child load passes empty number and date. Like the C100
                            ' loads, it runs only while dtItens has no rows.
                            _oComando.CommandText = Comandos_PIS_COFINS.RegC501(String.Empty, String.Empty, _sLoja, _sDtaInicial, _sDtaFinal)
                            _oAdo.GenericReadSql(dtItens, _oComando, "C501", Nothing, True)

                        End If

                        drLinha = Nothing

                        If dtItens.Rows.Count > 0 Then
                            ' The match column here is NUM_DOC2, while the C100 and D500 matches
                            ' use NRO_MOVIMENTACAO.
                            drLinha = dtItens.Select("NUM_DOC2 = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & sDtaNota & "'")
                        End If

                        If drLinha IsNot Nothing AndAlso drLinha.Count > 0 Then
                            sBuilder.Append(RegC501(drLinha))
                        Else
                            sBuilder.Append(RegC501(_sNota, sDtaNota))
                        End If

                        'C505
                        If drLinha IsNot Nothing AndAlso drLinha.Count > 0 Then
                            sBuilder.Append(RegC505(drLinha))
                        Else
                            sBuilder.Append(RegC505(_sNota, sDtaNota))
                        End If

                    End With

                Next

            End If


            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("C500", Convert.ToInt32(dtRegistro.Rows.Count), "QD")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC500 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes C501 lines from preloaded rows. Both C501 overloads keep a single C501 tally row: if
    ''' one exists, its count is increased; otherwise a new row is added with key QD1.
    ''' </summary>
    Protected Function RegC501(ByVal drItem() As DataRow) As String
        Dim sBuilder As New StringBuilder
        Dim bLocaliza As Boolean
        Dim iLocaliza As Integer = 0

        Try

            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iLinha As Integer = 0 To drItem.Count - 1
                    With drItem(iLinha)

                        sBuilder.Append("|" & .Item("REG_C501").ToString & "|" &
                                            .Item("CST_PIS").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                            .Item("NAT_BC_CRED").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                            .Item("COD_CTA").ToString & "|" & vbCrLf)


                    End With

                Next
            End If


            If drItem.Count > 0 Then

                ' The scan keeps the index of the last match. Since only the two C501 overloads
                ' log this code, and both merge, at most one such row exists.
                For iI As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iI)("ITEM").ToString = "C501" Then
                        bLocaliza = True
                        iLocaliza = iI
                    End If
                Next

                If bLocaliza Then
                    _dtItem.Rows(iLocaliza)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iLocaliza)("QUANTIDADE")) + Convert.ToInt32(drItem.Count)
                Else
                    _dtItem.Rows.Add("C501", Convert.ToInt32(drItem.Count), "QD1")
                End If

            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC501 (datarow) - " & vbCrLf & EX.Message)
        End Try

    End Function
    ''' <summary>
    ''' Per-document fallback: queries C501 rows by number and date within the period, writes them,
    ''' and merges their count into the single C501 tally row.
    ''' </summary>
    Protected Function RegC501(ByRef sNumMov As String, ByVal sDtMov As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder
        Dim bLocaliza As Boolean
        Dim iLocaliza As Integer = 0

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegC501(sNumMov, sDtMov, _sLoja, _sDtaInicial, _sDtaFinal)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REGC501", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_C501").ToString & "|" &
                                                .Item("CST_PIS").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                                .Item("NAT_BC_CRED").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                                .Item("COD_CTA").ToString & "|" & vbCrLf)


                        End With

                    Next
                End If

            End If

            If dtRegistro.Rows.Count > 0 Then

                For iI As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iI)("ITEM").ToString = "C501" Then
                        bLocaliza = True
                        iLocaliza = iI
                    End If
                Next

                If bLocaliza Then
                    _dtItem.Rows(iLocaliza)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iLocaliza)("QUANTIDADE")) + Convert.ToInt32(dtRegistro.Rows.Count)
                Else
                    _dtItem.Rows.Add("C501", Convert.ToInt32(dtRegistro.Rows.Count), "QD1")
                End If


            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC501 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes C505 lines from the same preloaded rows used for C501. Unlike C501, each call adds a
    ''' new QD2 tally row, which Reg9900 sums.
    ''' </summary>
    Protected Function RegC505(ByVal drItem() As DataRow) As String
        Dim sBuilder As New StringBuilder
        'EFD PIS/COFINS
        Try

            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iLinha As Integer = 0 To drItem.Count - 1
                    With drItem(iLinha)

                        sBuilder.Append("|" & .Item("REG_C505").ToString & "|" &
                                            .Item("CST_COFINS").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                            .Item("NAT_BC_CRED").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                                            .Item("COD_CTA").ToString & "|" & vbCrLf)


                    End With
                Next
            End If


            If drItem.Count > 0 Then
                _dtItem.Rows.Add("C505", Convert.ToInt32(drItem.Count), "QD2")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC505 (datarow) - " & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Per-document fallback for C505: queries by number and date, writes the COFINS columns of
    ''' each row, and adds a new QD2 tally row.
    ''' </summary>
    Protected Function RegC505(ByRef sNumMov As String, ByVal sDtMov As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegC501(sNumMov, sDtMov, _sLoja, _sDtaInicial, _sDtaFinal)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REGC505", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)

                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_C505").ToString & "|" &
                                                .Item("CST_COFINS").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                                .Item("NAT_BC_CRED").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                                                .Item("COD_CTA").ToString & "|" & vbCrLf)


                        End With
                    Next


                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("C505", Convert.ToInt32(dtRegistro.Rows.Count), "QD2")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegC505 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Mirrors RegC500 for D500 documents with D501 and D505 children. It merges the result sets,
    ''' lazily loads one bulk child set, matches on NRO_MOVIMENTACAO and note date, and falls back
    ''' to per-document queries when nothing matches.
    ''' </summary>
    Protected Function Regd500(ByVal sForne As String) As String

        Dim dtRegistro As New DataTable
        Dim dsRegistro As New DataSet
        Dim sTempo As New String(String.Empty)
        Dim sxLinha As New String(String.Empty)
        Dim iTab As Integer
        Dim sData As String = String.Empty
        Dim sSit As String = String.Empty
        Dim dtItens As New DataTable
        Dim drLinha() As DataRow
        Dim sCodMod As New String(String.Empty)
        Dim sIndEmiss As New String(String.Empty)
        Dim sDtaNota As New String(String.Empty)

        Dim sBuilder As New StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegD500(_sDtaInicial, _sDtaFinal, _sLoja, sForne, False)

            If _oAdo.GenericReadSql(dsRegistro, _oComando, "NtaFiscal", Nothing, True) Then

                If dsRegistro.Tables.Count > 0 Then

                    'VARRER TABELAS
                    sTempo = _oData.DToCT(Date.Now) & vbCrLf

                    If dsRegistro.Tables.Count > 0 Then

                        For iTabela As Integer = 0 To dsRegistro.Tables.Count - 1

                            If dtRegistro.Columns.Count = 0 Then
                                If dsRegistro.Tables(iTabela).Rows.Count > 0 Then
                                    dtRegistro = dsRegistro.Tables(iTabela).Clone
                                End If
                            End If

                            If dsRegistro.Tables(iTabela).Rows.Count > 0 Then
                                For iLinha As Integer = 0 To dsRegistro.Tables(iTabela).Rows.Count - 1
                                    dtRegistro.ImportRow(dsRegistro.Tables(iTabela).Rows(iLinha))
                                Next
                            End If

                        Next

                    End If

                End If

            End If

            sTempo &= _oData.DToCT(Date.Now) & vbCrLf

            If dtRegistro.Rows.Count > 0 Then
                _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)

                For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                    oShowAlert.lblMSG.Text = "Gerando Registro D500 (" & iLinha + 1 & " de " & dtRegistro.Rows.Count & ")"
                    oShowAlert.lblMSG.Refresh()
                    oShowAlert.Refresh()

                    With dtRegistro.Rows(iLinha)

                        ' Between the second VL_DOC value and COD_INF, the literal "||||||" leaves
                        ' five empty fields.
                        sBuilder.Append("|" & .Item("REG_D500").ToString & "|" &
                                            .Item("IND_OPER").ToString & "|" &
                                            .Item("IND_EMIT").ToString & "|" &
                                            .Item("COD_PART").ToString & "|" &
                                            .Item("COD_MOD").ToString & "|" &
                                            .Item("COD_SIT").ToString & "|" &
                                            .Item("SER").ToString & "|" &
                                            .Item("COD_SUB").ToString & "|" &
                                            .Item("NUM_DOC").ToString & "|" &
                                            FormataData(.Item("DT_DOC").ToString) & "|" &
                                            FormataData(.Item("DT_E_S").ToString) & "|" &
                                            objAUX.FormatDec(.Item("VL_DOC").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("VL_DESC").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("VL_DOC").ToString, 2, True) & "||||||" &
                                            .Item("COD_INF").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" & vbCrLf)

                        ' _sNota takes NUM_DOC, which the child filter compares with
                        ' NRO_MOVIMENTACAO.
                        _sNota = .Item("NUM_DOC").ToString

                        'EFD PIS/COFINS
                        sCodMod = .Item("COD_MOD").ToString
                        sIndEmiss = .Item("IND_EMIT").ToString
                        sDtaNota = _oData.DToST(CType(.Item("DTA_HRA_NOTA"), Date), False)


                        'D501
                        If dtItens.Rows.Count = 0 Then

                            _oComando.CommandText = Comandos_PIS_COFINS.RegD501(String.Empty, String.Empty, _sLoja, _sDtaInicial, _sDtaFinal)
                            _oAdo.GenericReadSql(dtItens, _oComando, "D501", Nothing, True)

                        End If


                        drLinha = Nothing

                        If dtItens.Rows.Count > 0 Then
                            drLinha = dtItens.Select("NRO_MOVIMENTACAO = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & sDtaNota & "'")
                        End If

                        If drLinha IsNot Nothing AndAlso drLinha.Count > 0 Then
                            sBuilder.Append(RegD501(drLinha))
                        Else
                            sBuilder.Append(RegD501(_sNota, sDtaNota))
                        End If

                        'D505
                        If drLinha IsNot Nothing AndAlso drLinha.Count > 0 Then
                            sBuilder.Append(RegD505(drLinha))
                        Else
                            sBuilder.Append(RegD505(_sNota, sDtaNota))
                        End If

                    End With

                Next

            End If


            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("D500", Convert.ToInt32(dtRegistro.Rows.Count), "S1")
            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("Regd500 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes D501 lines from preloaded rows and merges their count into one D501 tally row under
    ''' key S2, increasing it when it already exists.
    ''' </summary>
    Protected Function RegD501(ByVal drItem() As DataRow) As String
        Dim sBuilder As New StringBuilder
        Dim bLocaliza As Boolean
        Dim iLocaliza As Integer = 0
        'EFD PIS/COFINS
        Try

            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iLinha As Integer = 0 To drItem.Count - 1
                    With drItem(iLinha)

                        sBuilder.Append("|" & .Item("REG_D501").ToString & "|" &
                                            .Item("CST_COFINS").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                            .Item("NAT_BC_CRED").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                            .Item("COD_CTA").ToString & "|" & vbCrLf)


                    End With

                Next
            End If


            If drItem.Count > 0 Then

                For iI As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iI)("ITEM").ToString = "D501" Then
                        bLocaliza = True
                        iLocaliza = iI
                    End If
                Next

                If bLocaliza Then
                    _dtItem.Rows(iLocaliza)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iLocaliza)("QUANTIDADE")) + Convert.ToInt32(drItem.Count)
                Else
                    _dtItem.Rows.Add("D501", Convert.ToInt32(drItem.Count), "S2")
                End If


            End If


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegD501 (datarow) - " & vbCrLf & EX.Message)
        End Try

    End Function
    ''' <summary>
    ''' Per-document fallback for D501: queries by number and date within the period, writes the
    ''' rows, and merges the count into the single D501 tally row.
    ''' </summary>
    Protected Function RegD501(ByRef sNumMov As String, ByVal sDtMov As String) As String


        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder
        Dim bLocaliza As Boolean
        Dim iLocaliza As Integer = 0
        'EFD PIS/COFINS
        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegD501(sNumMov, sDtMov, _sLoja, _sDtaInicial, _sDtaFinal)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REGD501", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_D501").ToString & "|" &
                                                .Item("CST_COFINS").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                                .Item("NAT_BC_CRED").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_BC_PIS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("ALIQ_PIS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("VL_PIS").ToString, 2, True) & "|" &
                                                .Item("COD_CTA").ToString & "|" & vbCrLf)


                        End With
                    Next


                End If

            End If

            If dtRegistro.Rows.Count > 0 Then

                For iI As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iI)("ITEM").ToString = "D501" Then
                        bLocaliza = True
                        iLocaliza = iI
                    End If
                Next

                If bLocaliza Then
                    _dtItem.Rows(iLocaliza)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iLocaliza)("QUANTIDADE")) + Convert.ToInt32(dtRegistro.Rows.Count)
                Else
                    _dtItem.Rows.Add("D501", Convert.ToInt32(dtRegistro.Rows.Count), "S2")
                End If


            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegD501 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes D505 lines from the same preloaded rows as D501. Unlike C505, it merges into a single
    ''' D505 tally row under key S3. Reg9900 reaches the same total either way.
    ''' </summary>
    Protected Function RegD505(ByVal drItem() As DataRow) As String
        Dim sBuilder As New StringBuilder
        Dim bLocaliza As Boolean
        Dim iLocaliza As Integer = 0
        'EFD PIS/COFINS
        Try
            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iLinha As Integer = 0 To drItem.Count - 1
                    With drItem(iLinha)

                        sBuilder.Append("|" & .Item("REG_D505").ToString & "|" &
                                            .Item("CST_COFINS").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                            .Item("NAT_BC_CRED").ToString & "|" &
                                            objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                                            objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                                            .Item("COD_CTA").ToString & "|" & vbCrLf)


                    End With

                Next
            End If


            If drItem.Count > 0 Then

                For iI As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iI)("ITEM").ToString = "D505" Then
                        bLocaliza = True
                        iLocaliza = iI
                    End If
                Next

                If bLocaliza Then
                    _dtItem.Rows(iLocaliza)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iLocaliza)("QUANTIDADE")) + Convert.ToInt32(drItem.Count)
                Else
                    _dtItem.Rows.Add("D505", Convert.ToInt32(drItem.Count), "S3")
                End If

            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegD505 (datarow) - " & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Per-document fallback for D505: queries by number and date, writes each row's COFINS
    ''' columns, and merges the count into the single D505 tally row.
    ''' </summary>
    Protected Function RegD505(ByRef sNumMov As String, ByVal sDtMov As String) As String
        'EFD PIS/COFINS
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder
        Dim bLocaliza As Boolean
        Dim iLocaliza As Integer = 0

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegD501(sNumMov, sDtMov, _sLoja, _sDtaInicial, _sDtaFinal)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REGD505", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)

                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_D505").ToString & "|" &
                                                .Item("CST_COFINS").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_ITEM").ToString, 2, True) & "|" &
                                                .Item("NAT_BC_CRED").ToString & "|" &
                                                objAUX.FormatDec(.Item("VL_BC_COFINS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("ALIQ_COFINS").ToString, 2, True) & "|" &
                                                objAUX.FormatDec(.Item("VL_COFINS").ToString, 2, True) & "|" &
                                                .Item("COD_CTA").ToString & "|" & vbCrLf)


                        End With
                    Next

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then

                For iI As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iI)("ITEM").ToString = "D505" Then
                        bLocaliza = True
                        iLocaliza = iI
                    End If
                Next

                If bLocaliza Then
                    _dtItem.Rows(iLocaliza)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iLocaliza)("QUANTIDADE")) + Convert.ToInt32(dtRegistro.Rows.Count)
                Else
                    _dtItem.Rows.Add("D505", Convert.ToInt32(dtRegistro.Rows.Count), "S3")
                End If

            End If

            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("RegD505 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes one M400 line per PIS code in the period. Each is followed immediately by its M410
    ''' detail lines for that COD_PIS, so parent and children stay adjacent.
    ''' </summary>
    Protected Function RegM400() As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegM400(_sDtaInicial, _sDtaFinal, _sLoja)
            Dim sPisCod As String

            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_M400", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_M400").ToString & "|" &
                              .Item("COD_PIS").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_TOT_REC").ToString, 2, True) & "|" &
                              .Item("COD_CTA").ToString & "|" &
                              .Item("DESC_COMPL").ToString & "|" & vbCrLf)

                            sPisCod = .Item("COD_PIS").ToString
                            ' The child query runs once per M400 row, so the number of queries
                            ' grows with the number of PIS codes.
                            sBuilder.Append(RegM410(sPisCod))

                        End With
                    Next


                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("M400", Convert.ToInt32(dtRegistro.Rows.Count), "X")
            End If

            Return sBuilder.ToString

        Catch ex As Exception
            ' Any error stops the generation, as in the other record functions.
            Throw New Exception("RegM400 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Queries the M410 rows of one PIS code within the period and writes them. Each call logs a
    ''' new XA tally row, summed later by Reg9900.
    ''' </summary>
    Protected Function RegM410(ByRef sCodPis As String) As String
        Dim dtRegistro As New DataTable
        Dim sBuilder As New StringBuilder


        Try


            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegM410(_sDtaInicial, _sDtaFinal, _sLoja, sCodPis)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_M410", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_M410").ToString & "|" &
                              .Item("NAT_REC").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_REC").ToString, 2, True) & "|" &
                              .Item("COD_CTA").ToString & "|" &
                              .Item("DESC_COMPL").ToString & "|" & vbCrLf)

                        End With

                    Next

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("M410", Convert.ToInt32(dtRegistro.Rows.Count), "XA")

            End If

            Return sBuilder.ToString

        Catch ex As Exception
            ' Errors stop the generation here too.
            Throw New Exception("RegM410 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes one M800 line per COFINS code. Each is followed immediately by its M810 details, the
    ''' COFINS counterpart of RegM400.
    ''' </summary>
    Protected Function RegM800() As String
        Dim dtRegistro As New DataTable

        Dim sBuilder As New StringBuilder

        Try


            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegM800(_sDtaInicial, _sDtaFinal, _sLoja)
            Dim sCofins As String
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_M800", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_M800").ToString & "|" &
                              .Item("COD_COFINS").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_TOT_REC").ToString, 2, True) & "|" &
                              .Item("COD_CTA").ToString & "|" &
                              .Item("DESC_COMPL").ToString & "|" & vbCrLf)
                            sCofins = .Item("COD_COFINS").ToString

                            sBuilder.Append(RegM810(sCofins))


                        End With

                    Next

                End If

            End If

            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("M800", Convert.ToInt32(dtRegistro.Rows.Count), "Y")
            End If

            Return sBuilder.ToString


        Catch ex As Exception
            ' Same rule as M400: failures stop the generation.
            Throw New Exception("RegM800 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Queries the M810 rows of one COFINS code within the period. Each call logs a new YA tally
    ''' row, which Reg9900 sums.
    ''' </summary>
    Protected Function RegM810(ByRef sCodCofins As String) As String
        Dim dtRegistro As New DataTable

        Dim sBuilder As New StringBuilder

        Try


            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegM810(_sDtaInicial, _sDtaFinal, _sLoja, sCodCofins)
            If _oAdo.GenericReadSql(dtRegistro, _oComando, "REG_M810", Nothing, True) Then

                If dtRegistro.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtRegistro.Rows.Count)
                    For iLinha As Integer = 0 To dtRegistro.Rows.Count - 1

                        With dtRegistro.Rows(iLinha)

                            sBuilder.Append("|" & .Item("REG_M810").ToString & "|" &
                              .Item("NAT_REC").ToString & "|" &
                              objAUX.FormatDec(.Item("VL_REC").ToString, 2, True) & "|" &
                              .Item("COD_CTA").ToString & "|" &
                              .Item("DESC_COMPL").ToString & "|" & vbCrLf)


                        End With

                    Next

                End If

            End If


            If dtRegistro.Rows.Count > 0 Then
                _dtItem.Rows.Add("M810", Convert.ToInt32(dtRegistro.Rows.Count), "YA")
            End If

            Return sBuilder.ToString


        Catch ex As Exception
            Throw New Exception("RegM810 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the closing block from the tally. It writes one 9900 line per distinct register code
    ''' with its summed count in ID order, then the 9900 line for 9900 itself, then 9990 and 9999.
    ''' It first logs 9990 and 9999 with a count of 1 each so they appear both in the list and in
    ''' the grand total.
    ''' </summary>
    Protected Function Reg9900() As String
        Dim dtRegistro As New DataTable
        Dim dtFilho As New DataTable
        Dim drLinha As DataRow
        Dim sItem, sID As String
        Dim sBuilder As New StringBuilder
        Dim sTotal As Object
        Dim iQtd As Object
        Try

            _drow = Nothing
            dtRegistro = DesenhaDataTable()

            'INSERIR ULTIMA LINHA DO ARQUIVO - 9999
            _dtItem.Rows.Add("9990", 1, "ZD")
            ' Logging 9990 and 9999 before the scan also guarantees that the Select below returns
            ' rows, which CopyToDataTable requires.
            _dtItem.Rows.Add("9999", 1, "ZE")


            If _dtItem.Rows.Count > 0 Then
                For iLinha As Integer = 0 To _dtItem.Rows.Count - 1
                    With _dtItem(iLinha)
                        sItem = .Item("ITEM").ToString
                        ' Compute sums every tally row with this code. Codes logged once per note
                        ' therefore collapse into one entry; for example, C170 rows of 3 and 5
                        ' give 8. The code is inlined as quoted text in the filter.
                        iQtd = _dtItem.Compute("SUM(QUANTIDADE)", "ITEM ='" & sItem & "' ")
                        sID = .Item("ID").ToString

                        _drow = dtRegistro.NewRow
                        _drow("ITEM") = sItem
                        _drow("QUANTIDADE") = iQtd
                        _drow("ID") = sID

                        ' Only the first row seen for a code is added, so that row's ID decides
                        ' the code's position.
                        If dtRegistro.Select("ITEM = '" & sItem & "'").Length = 0 Then
                            dtRegistro.Rows.Add(_drow)
                        End If

                    End With
                Next
            End If

            ' Sorting on the ID text gives file order. For example, P (C100) comes before PA
            ' (C170) and PB (C175), then Q (C400), QA, QB, QC, QD (C500), QD1, QD2, and R (C990).
            dtFilho = dtRegistro.Select("ID IS NOT NULL", " ID  ASC").CopyToDataTable
            ' sTotal is the sum of every logged count, including 9001, 9990 and 9999. It is an
            ' Object returned by Compute and is added by late binding below.
            sTotal = dtFilho.Compute("SUM(QUANTIDADE)", "")


            If dtFilho.Rows.Count > 0 Then

                For iLinha As Integer = 0 To dtFilho.Rows.Count - 1
                    With dtFilho.Rows(iLinha)
                        sBuilder.Append("|9900|" &
                                        .Item("ITEM").ToString & "|" &
                                       .Item("QUANTIDADE").ToString & "|" & vbCrLf)

                    End With
                Next


            End If

            ' With N listed codes, the 9900 line for 9900 gives N + 1, the N lines plus itself.
            ' 9990 gives N + 4: 9001, the N lines, the self line, 9990 and 9999. 9999 adds N + 1
            ' to sTotal for the 9900 lines, which the tally never holds. For example, N = 30 and
            ' sTotal = 900 give 31, 34 and 931.
            sBuilder.Append("|9900|9900|" & CStr(Convert.ToInt32(dtFilho.Rows.Count) + 1) & "|" & vbCrLf &
                            "|9990|" & CStr(Convert.ToInt32(dtFilho.Rows.Count) + 4) & "|" & vbCrLf &
                            "|9999|" & sTotal + Convert.ToInt32(dtFilho.Rows.Count) + 1 & "|")


            Return sBuilder.ToString

        Catch EX As Exception
            Throw New Exception("Reg9900 -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Creates the empty tally layout used both for _dtItem and for Reg9900's grouping table. The
    ''' Rows.Add calls elsewhere pass values positionally in this column order: code, count, sort
    ''' key.
    ''' </summary>
    Protected Function DesenhaDataTable() As DataTable
        Try
            DesenhaDataTable = New DataTable
            DesenhaDataTable.TableName = "Table1"

            With DesenhaDataTable

                .Columns.Add("ITEM", GetType(String))
                .Columns.Add("QUANTIDADE", GetType(Integer))
                .Columns.Add("ID", GetType(String))
            End With

        Catch EX As Exception
            Throw New Exception("DesenhaDataTable -" & vbCrLf & EX.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reorders a value as characters 7–8, 5–6 and 1–4, so "12345678" becomes "78561234". Mid
    ''' returns an empty piece when its start lies past the end, so short or empty input yields a
    ''' shorter or empty result instead of an error.
    ''' </summary>
    Private Function FormataData(ByVal sData As String) As String
        Try

            Return Mid(sData, 7, 2) & Mid(sData, 5, 2) & Mid(sData, 1, 4)

        Catch EX As Exception
            Throw New Exception("FormataData -" & vbCrLf & EX.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the D500 query and returns True when any of its result sets holds a row. The merged
    ''' copy is built only to be counted, and Gerar_EFD_PIS_COFINS uses the answer to choose between
    ''' the full D block and the fixed D001/D990 pair.
    ''' </summary>
    Private Function VerD500(ByVal sForne As String) As Boolean
        Dim dtRegistro As New DataTable
        Dim dsRegistro As New DataSet
        Dim sTempo As New String(String.Empty)


        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection()

            _oComando.CommandText = Comandos_PIS_COFINS.RegD500(_sDtaInicial, _sDtaFinal, _sLoja, sForne, False)

            If _oAdo.GenericReadSql(dsRegistro, _oComando, "NtaFiscal", Nothing, True) Then

                If dsRegistro.Tables.Count > 0 Then

                    'VARRER TABELAS
                    sTempo = _oData.DToCT(Date.Now) & vbCrLf

                    If dsRegistro.Tables.Count > 0 Then

                        For iTabela As Integer = 0 To dsRegistro.Tables.Count - 1

                            If dtRegistro.Columns.Count = 0 Then
                                If dsRegistro.Tables(iTabela).Rows.Count > 0 Then
                                    dtRegistro = dsRegistro.Tables(iTabela).Clone
                                End If
                            End If

                            If dsRegistro.Tables(iTabela).Rows.Count > 0 Then
                                For iLinha As Integer = 0 To dsRegistro.Tables(iTabela).Rows.Count - 1
                                    dtRegistro.ImportRow(dsRegistro.Tables(iTabela).Rows(iLinha))
                                Next
                            End If

                        Next

                    End If

                End If

            End If

            ' Clone and import happen only for result sets that have rows, so an all-empty result
            ' leaves dtRegistro with no rows and the result is False.
            Return dtRegistro.Rows.Count > 0


        Catch EX As Exception
            Throw New Exception("VerD500 -" & vbCrLf & EX.Message)
        End Try

    End Function

End Class
