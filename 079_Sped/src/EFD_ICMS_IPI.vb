' Builds the SPED EFD ICMS/IPI text file for one store and period, or opens a review form for that
' period instead. Main gathers the period and options through dialogs into fields.
' Gerar_EFD_ICMS_IPI then calls the register writers in file order, block 0 through block 9, and
' appends the text each returns to one buffer. Most writers run a query on the shared connection,
' add the lines they emit to the running counter _iLinha that feeds each block's closing record,
' and log the register code and count in _dtItem. Reg9900 runs last: it turns that log into the
' 9900 totals and the 9990 and 9999 closing lines, and the buffer is then written to SPED.txt.
Imports System.IO

Public Class EFD_ICMS_IPI

    ''' <summary>
    ''' Period bounds as yyyymmdd strings taken from the date dialog in Main. Writers pass them to
    ''' the queries and to FormataData, and code reads characters 5-6 as the month and 1-4 as the
    ''' year. The month check in Main throws on a string shorter than six characters.
    ''' </summary>
    Private _sDtaInicial As String
    Private _sDtaFinal As String
    ''' <summary>
    ''' Starts as the output folder under the working directory. _sArquivo is appended to it so that
    ''' it becomes the full path of the file that is deleted, written and then selected in Explorer.
    ''' </summary>
    Private _sCaminho As String
    Private _sArquivo As String
    ''' <summary>
    ''' Number of the note whose children are being written inside the C100, C500 and D500 loops. It
    ''' feeds both the DataTable filters and the per-note queries. Reg0500 declares a local with the
    ''' same name, which hides this field inside that function.
    ''' </summary>
    Private _sNota As String
    ''' <summary>
    ''' Most writers replace this command with a new one bound to the shared connection before
    ''' setting its text, so text and parameters from one register do not reach the next. The C100,
    ''' C500, C800 and D500 loops reuse it for their bulk child queries by changing only the text.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Shared reader. GenericReadSql fills the given table or DataSet and returns a Boolean that
    ''' the writers test before reading rows. The bulk child queries in the C and D loops ignore
    ''' that result and rely on the row count instead.
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Whole file text in output order. Gerar_EFD_ICMS_IPI renews it at the start of each run and
    ''' writes it out only at the end, so nothing reaches disk when any writer throws.
    ''' </summary>
    Private _sbDados As New Text.StringBuilder
    Private oWrite As StreamWriter = Nothing
    ''' <summary>
    ''' Store code copied from the shared program settings in Main and passed to most queries. The
    ''' C405 family of writers and the H005 query read the shared value directly instead of this
    ''' field.
    ''' </summary>
    Private _sLoja As New String(String.Empty)
    ''' <summary>
    ''' Inventory reason '01' to '05' chosen in Main, or empty when no inventory was asked for. H005
    ''' prints it. Any non-empty value other than '01' makes RegH010 add an H020 after each H010,
    ''' and makes the H990 count include those lines.
    ''' </summary>
    Private _sMotivo As New String(String.Empty)
    ''' <summary>
    ''' Code read from the SPED.INI key BANCO PIX, or '00' when the key is missing or empty. It is
    ''' passed to the 0150 and 1601 queries.
    ''' </summary>
    Private _sCodPix As New String(String.Empty)
    ''' <summary>
    ''' Running line count for the block being written. Writers add the lines they emit, and the
    ''' caller writes the closing record (0990, C990, 1990) as _iLinha + 1 so that the record counts
    ''' itself. It is set to 1 before C001 and to 2 before 1001, and Reg1600 and Reg1601 each reset
    ''' it to 2 plus their own rows. Blocks B, D, E, G, H and K use fixed or locally computed counts
    ''' instead.
    ''' </summary>
    Private _iLinha As Integer = 0
    ''' <summary>
    ''' Progress window created by Gerar_EFD_ICMS_IPI and closed in its Finally block. The writers
    ''' set its label directly, so they expect it to have been created before they run.
    ''' </summary>
    Private oShowAlert As Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Register log built with DesenhaDataTable("A"). ITEM is the register code, QUANTIDADE its
    ''' line count, and ID a text key whose ascending order sets where the register appears in the
    ''' 9900 list. A code can have several rows, one per call of its writer (C170, C190, C850), and
    ''' Reg9900 sums them; RegC590 instead merges into a single row.
    ''' </summary>
    Private _dtItem As New DataTable
    ''' <summary>
    ''' Scratch row reused by Reg9900 while it copies summed entries into its own table.
    ''' </summary>
    Private _drow As DataRow
    ''' <summary>
    ''' ICMS total accumulated by RegC490 across all reductions of the period, with each value
    ''' rounded to two places first. The E110 and E116 lines print it, so block C must be written
    ''' before block E.
    ''' </summary>
    Dim dVlrICMS As Decimal = 0.0
    ''' <summary>
    ''' Decides whether Reg1600 runs and whether Reg1010 writes S or N in its card field.
    ''' </summary>
    Dim _bCartao As Boolean = False
    ''' <summary>
    ''' Date helper. Its SToD results feed the year checks and the annual cut-off, and its DToS and
    ''' DToST calls produce the date strings used in lines and in row filters.
    ''' </summary>
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' True when the user picked Compra or Custo in Main. It switches block H between the empty
    ''' form and the H005/H010/H020 inventory, and it is also passed to the 0190 and 0200 queries.
    ''' </summary>
    Dim _bInventario As Boolean
    ''' <summary>
    ''' Moves the inventory cut-off to 31 December of the year before the period end. Main asks for
    ''' it only when the period ends in February.
    ''' </summary>
    Dim _bAnual As Boolean
    ''' <summary>
    ''' When True, stock is valued at VALOR_COMPRA divided by QTA_EMBALAGEM; when False, H005 and
    ''' H010 use VALOR_PMU.
    ''' </summary>
    Dim _bCompra As Boolean


    ''' <summary>
    ''' User entry point. Shows the period dialog, then message boxes whose results become option
    ''' fields, and starts either generation or the review form. Cancelling the period dialog ends
    ''' without action, and a first choice that is neither Yes nor No also does nothing. Any
    ''' exception is rethrown as a new Exception whose message is prefixed with the method name, a
    ''' pattern the other methods repeat.
    ''' </summary>
    Public Overloads Sub Main(ByVal wTela As IWin32Window, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)

        Dim _fTDta As New FormData001
        Dim m As New Auxiliares.SMessages
        Dim i As System.Windows.Forms.DialogResult = Nothing

        Try

            ' The store code is captured before any dialog, so every writer of this run that reads
            ' _sLoja uses the same value.
            _sLoja = Almevik.ProPublicas.sCodLoja
            _fTDta.TipoDataDefault = "MA"
            If _fTDta.ShowDialog(wTela) = Windows.Forms.DialogResult.OK Then

                _sDtaInicial = _fTDta.sDtInicio
                _sDtaFinal = _fTDta.sDtFinal

                ' The two semicolon lists pair up by position: Yes is labelled Gerar and leads to
                ' the file build, and No is labelled Crítica and leads to the review form. Yes is
                ' the default.
                i = m.SvMsgBox("Atenção", "Geração de SPED ICMS/IPI:", MessageBoxIcon.Question, "Yes" & ";" & "No" & ";", "Gerar" & ";" & "Crítica" & ";", wTela, Windows.Forms.DialogResult.Yes, ContentAlignment.MiddleCenter)
                If i = Windows.Forms.DialogResult.Yes Then

                    ' Three buttons map to three inventory modes: OK is Compra, Yes is Custo and
                    ' No is Não, with Não as the default.
                    i = m.SvMsgBox("Atenção", "Geração de Inventário:", MessageBoxIcon.Question, "OK" & ";" & "Yes" & ";" & "No" & ";", "Compra" & ";" & "Custo" & ";" & "Não" & ";", wTela, Windows.Forms.DialogResult.No, ContentAlignment.MiddleCenter)
                    ' Example: choosing Custo returns Yes, giving _bInventario True and _bCompra
                    ' False, so stock is valued at VALOR_PMU. Compra returns OK and sets both
                    ' True. Não leaves both False, and block H is written empty.
                    _bInventario = If(i = Windows.Forms.DialogResult.No, False, True)
                    _bCompra = If(i = Windows.Forms.DialogResult.OK, True, False)

                    If _bInventario Then

                        ' Five buttons carry the reason codes by position, and the Select below
                        ' maps each DialogResult back to the same code: OK is 01, Yes 02, No 03,
                        ' Ignore 04 and None 05. A result outside these leaves _sMotivo as it was.
                        i = m.SvMsgBox("Atenção", "Motivo do Inventário: ", MessageBoxIcon.Question, "OK" & ";" & "Yes" & ";" & "No" & ";" & "Ignore" & ";" & "None" & ";", "01" & ";" & "02" & ";" & "03" & ";" & "04" & ";" & "05" & ";", wTela, Windows.Forms.DialogResult.OK, ContentAlignment.MiddleCenter)
                        Select Case i
                            Case Windows.Forms.DialogResult.Ignore
                                _sMotivo = "04"
                            Case Windows.Forms.DialogResult.No
                                _sMotivo = "03"
                            Case Windows.Forms.DialogResult.None
                                _sMotivo = "05"
                            Case Windows.Forms.DialogResult.OK
                                _sMotivo = "01"
                            Case Windows.Forms.DialogResult.Yes
                                _sMotivo = "02"
                        End Select

                        ' Characters 5-6 of the yyyymmdd end date are the month. For '20240229'
                        ' they are '02', so the annual question is asked only for periods ending
                        ' in February; any other month sets _bAnual False.
                        If _sDtaFinal.Substring(4, 2) = "02" Then
                            i = m.SvMsgBox("Atenção", "Inventário ANUAL ?", MessageBoxIcon.Question, "Yes" & ";" & "No" & ";", "Sim" & ";" & "Não" & ";", wTela, Windows.Forms.DialogResult.Yes, ContentAlignment.MiddleCenter)
                            _bAnual = If(i = Windows.Forms.DialogResult.Yes, True, False)
                        Else
                            _bAnual = False
                        End If

                    End If

                    ' Both dates are passed ByRef. The generator reads the start argument only in
                    ' the block B year check and takes everything else from the _sDtaInicial and
                    ' _sDtaFinal fields.
                    Call Gerar_EFD_ICMS_IPI(_sDtaInicial, _sDtaFinal, wTela, sForne, bHomol)

                Else
                    ' No from the first box opens the review form for the same period without
                    ' asking the inventory questions.
                    If i = Windows.Forms.DialogResult.No Then
                        Call Gerar_EFD_ICMS_IPI_Critica(_sDtaInicial, _sDtaFinal, wTela, sForne, bHomol)
                    End If
                End If

            End If
        Catch ex As Exception
            Throw New Exception("Gerar_EFD_ICMS_IPI Main -" & vbCrLf & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Builds the whole file in memory in layout order: block 0, the optional block B, block C, the
    ''' fixed blocks D, E and G, the inventory-dependent block H, then K, block 1 and finally block
    ''' 9. Each call is framed by a progress label update and DoEvents so the window repaints.
    ''' Registers written earlier must have updated _dtItem and _iLinha before Reg9900 runs, because
    ''' 9900, 9990 and 9999 are derived only from them.
    ''' </summary>
    Protected Sub Gerar_EFD_ICMS_IPI(ByRef sDtaInicio As String, ByRef sDtaFim As String, ByVal wTela As IWin32Window, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)

        Dim dtRegh As New DataTable
        Dim iRegH As Integer
        Dim sReg1601 As String = New String(String.Empty)

        Try

            ' The file goes to a SPED subfolder of the current working directory, so the output
            ' location depends on the folder the program is running from.
            _sArquivo = "SPED.txt"
            _sCaminho = CurDir() & "\SPED"
            Auxiliares.Publicas.objAUX.AjeitaPath(_sCaminho, "\")
            Dim bReg1601 As Boolean = False
            _sCodPix = "00"
            ' VarIni fills _sCodPix from SPED.INI in the working directory. The value is checked
            ' again afterwards because the read can leave it empty.
            Auxiliares.Publicas.objINI.VarIni("SPED", "BANCO PIX", _sCodPix, CurDir() & "\SPED.INI", "RW")
            If _sCodPix = String.Empty Then _sCodPix = "00"

            ' The value is upper-cased, so 's' in the INI file works as well as 'S'. Anything
            ' else, or an empty value, means N and skips Reg1601.
            sReg1601 = "N"
            Auxiliares.Publicas.objINI.VarIni("SPED", "1601", sReg1601, CurDir() & "\SPED.INI", "RW")
            If sReg1601 = String.Empty Then sReg1601 = "N"
            sReg1601 = sReg1601.ToUpper

            ' The folder is created when missing so that the FileStream below can open the file.
            If Not System.IO.Directory.Exists(_sCaminho) Then
                System.IO.Directory.CreateDirectory(_sCaminho)
            End If

            ' From here on _sCaminho holds the full file path, not the folder.
            _sCaminho &= _sArquivo

            ' Abrindo Show de alerta
            oShowAlert = New Auxiliares.FrmShowAlert
            oShowAlert.lblMSG.Text = "Gerando SPED"
            oShowAlert.Show(wTela)
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            ' The register log is recreated on every run with the ITEM, QUANTIDADE and ID columns
            ' that the writers and Reg9900 expect.
            _dtItem = DesenhaDataTable("A")

            _sbDados = New System.Text.StringBuilder

            ' Registro 0000
            oShowAlert.lblMSG.Text = "Gerando Registro 0000 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' Reg0000 writes both 0000 and 0001 and adds 2 to _iLinha. The block 0 writers must
            ' stay in this order, because their text is concatenated exactly as returned.
            _sbDados.Append(Reg0000())
            Application.DoEvents()

            ' Registro 0005
            oShowAlert.lblMSG.Text = "Gerando Registro 0005 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(Reg0005())
            Application.DoEvents()

            ' Registro 0100
            oShowAlert.lblMSG.Text = "Gerando Registro 0100 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(Reg0100())
            Application.DoEvents()

            ' Registro 0150
            oShowAlert.lblMSG.Text = "Gerando Registro 0150 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' Reg0150 also receives the 1601 flag, so the participant query can change with that
            ' setting.
            _sbDados.Append(Reg0150(sForne, sReg1601))
            Application.DoEvents()

            ' Registro 0190
            oShowAlert.lblMSG.Text = "Gerando Registro 0190 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(Reg0190(sForne))
            Application.DoEvents()

            ' Registro 0200
            oShowAlert.lblMSG.Text = "Gerando Registro 0200 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(Reg0200(sForne, bHomol))
            Application.DoEvents()

            ' Registro 0400
            oShowAlert.lblMSG.Text = "Gerando Registro 0400 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(Reg0400(sForne))
            Application.DoEvents()

            ' Registro 0500
            oShowAlert.lblMSG.Text = "Gerando Registro 0500 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(Reg0500(sForne))
            Application.DoEvents()

            ' 0990 is the block 0 line count plus itself. Example: 0000, 0001, 0005, 0100, 12
            ' participants, 4 units, 30 items, 5 natures and 3 accounts give _iLinha 58 and the
            ' line '|0990|59|'.
            _sbDados.AppendLine("|0990|" & _iLinha + 1 & "|")
            _dtItem.Rows.Add("0990", 1, "I")

            ' Block B is written as just its opening and closing lines, 2 in total, and only for
            ' periods starting in 2019 or later. The start year also decides the extra C170 field
            ' and the 1010 layout.
            If _oData.SToD(sDtaInicio).Year >= 2019 Then
                _sbDados.AppendLine("|B001|1|")
                _dtItem.Rows.Add("B001", 1, "I1")

                _sbDados.AppendLine("|B990|2|")
                _dtItem.Rows.Add("B990", 1, "I2")
            End If

            ' Starting the C counter at 1 accounts for the C001 line. The writers below add their
            ' own lines, including nested C170, C190, C405 to C490, C590 and C850 rows.
            _iLinha = 1
            _sbDados.AppendLine("|C001|0|")
            _dtItem.Rows.Add("C001", 1, "J")

            ' Registro C100
            oShowAlert.lblMSG.Text = "Gerando Registro C100 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(RegC100(sForne, bHomol))
            Application.DoEvents()

            ' Registro C400
            oShowAlert.lblMSG.Text = "Gerando Registro C400 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(RegC400(bHomol))
            Application.DoEvents()

            ' Registro C500
            oShowAlert.lblMSG.Text = "Gerando Registro C500 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(RegC500(sForne, bHomol))
            Application.DoEvents()

            ' Registro C800
            oShowAlert.lblMSG.Text = "Gerando Registro C800 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            _sbDados.Append(RegC800(bHomol))
            Application.DoEvents()

            ' Example: 1 for C001, plus 40 C100, 120 C170 and 60 C190 lines, gives 221, so the
            ' line is '|C990|222|'.
            _sbDados.AppendLine("|C990|" & _iLinha + 1 & "|")
            _dtItem.Rows.Add("C990", 1, "W")

            ' Blocks D, G and K are written without content: indicator 1 on the opening line and a
            ' closing count of 2, because those two lines are the whole block.
            _sbDados.AppendLine("|D001|1|")
            _sbDados.AppendLine("|D990|2|")
            _dtItem.Rows.Add("D001", 1, "X")
            _dtItem.Rows.Add("D990", 1, "Y")

            _sbDados.AppendLine("|E001|0|")
            ' Block E has a fixed five lines, which is why E990 is 5. E100 gives the period as
            ' ddmmyyyy. E110 and E116 repeat the ICMS total dVlrICMS, summed from the C490 lines,
            ' in several fields, with zeros elsewhere.
            _sbDados.AppendLine("|E100|" & FormataData(_sDtaInicial) & "|" & FormataData(_sDtaFinal) & "|")
            _sbDados.AppendLine("|E110|" & dVlrICMS & "|0|0|0|0|0|0|0|0|" & dVlrICMS & "|0|" & dVlrICMS & "|0|0|")
            ' The last E116 field uses the month form of FormataData, so a period starting
            ' 20240101 gives 012024.
            _sbDados.AppendLine("|E116|000|" & dVlrICMS & "|" & FormataData(_sDtaFinal) & "|6106|||||" & FormataData(_sDtaInicial, True) & "|")
            _sbDados.AppendLine("|E990|5|")
            _dtItem.Rows.Add("E001", 1, "Z")
            _dtItem.Rows.Add("E100", 1, "ZA")
            _dtItem.Rows.Add("E110", 1, "ZB")
            _dtItem.Rows.Add("E116", 1, "ZB")
            _dtItem.Rows.Add("E990", 1, "ZC")

            _sbDados.AppendLine("|G001|1|")
            _sbDados.AppendLine("|G990|2|")
            _dtItem.Rows.Add("G001", 1, "ZD")
            _dtItem.Rows.Add("G990", 1, "ZE")

            ' Without inventory, block H is only H001 with indicator 1 and H990 with 2.
            If Not _bInventario Then

                _sbDados.AppendLine("|H001|1|")
                _sbDados.AppendLine("|H990|2|")
                _dtItem.Rows.Add("H001", 1, "ZF")
                _dtItem.Rows.Add("H990", 1, "ZH")

            Else

                ' Indicator 0 on H001 marks that inventory lines follow.
                _sbDados.AppendLine("|H001|0|")
                _dtItem.Rows.Add("H001", 1, "ZF")

                ' Registro H005
                oShowAlert.lblMSG.Text = "Gerando Registro H005 !"
                oShowAlert.lblMSG.Refresh()
                oShowAlert.Refresh()
                ' RegH005 fills dtRegh through ByRef and counts the items with positive stock into
                ' iRegH. RegH010 then reuses the same table, so H005 must be built first.
                Dim sH005 As String = RegH005(dtRegh, iRegH)
                _sbDados.Append(sH005)
                Application.DoEvents()
                ' H005 is tallied only when RegH005 returned a line; an empty stock query gives
                ' none.
                Dim iH005 As Integer = If(sH005 <> String.Empty, 1, 0)
                If iH005 > 0 Then _dtItem.Rows.Add("H005", 1, "ZF1")

                ' Registro H010
                oShowAlert.lblMSG.Text = "Gerando Registro H010 !"
                oShowAlert.lblMSG.Refresh()
                oShowAlert.Refresh()
                ' iRegH is zeroed because RegH005 has already counted the items once; RegH010
                ' counts them again while it writes the H010 lines.
                iRegH = 0
                _sbDados.Append(RegH010(dtRegh, iRegH))
                Application.DoEvents()
                If iRegH > 0 Then _dtItem.Rows.Add("H010", iRegH, "ZF2")

                Dim iTmp As Integer = iRegH

                ' When the reason is not 01, RegH010 wrote an H020 after each H010, so those item
                ' lines count twice. Example: 15 items, reason 02 and an H005 line give 15 H020
                ' log rows and H990 = 15*2 + 2 + 1 = 33 (H001, H005, 30 item lines, H990). With
                ' reason 01 the count would be 15 + 2 + 1 = 18.
                If _sMotivo <> String.Empty AndAlso _sMotivo <> "01" Then
                    If iRegH > 0 Then _dtItem.Rows.Add("H020", iRegH, "ZF3")
                    _dtItem.Rows.Add("H990", 1, "ZH")
                    _sbDados.AppendLine("|H990|" & iTmp * 2 + 2 + iH005 & "|")
                Else
                    _dtItem.Rows.Add("H990", 1, "ZH")
                    _sbDados.AppendLine("|H990|" & iTmp + 2 + iH005 & "|")
                End If

            End If

            _sbDados.AppendLine("|K001|1|")
            _sbDados.AppendLine("|K990|2|")
            _dtItem.Rows.Add("K001", 1, "ZH")
            _dtItem.Rows.Add("K990", 1, "ZI")

            ' Block 1 starts at 2 because the 1001 line and the 1010 line from Reg1010 are written
            ' without touching _iLinha.
            _iLinha = 2

            _sbDados.AppendLine("|1001|0|")

            'Habilitação/Informativo 1010
            oShowAlert.lblMSG.Text = "Gerando Registro 1010 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' Reg1010 leaves a {{bReg1601}} placeholder, because whether 1601 lines exist is only
            ' known after Reg1601 runs. The placeholder is replaced when the file is written.
            _sbDados.Append(Reg1010())

            'Informações de Outras Entidades - Totalização de Cartão de Débito ou Crédito. 1600
            If _bCartao Then
                oShowAlert.lblMSG.Text = "Gerando Registro 1600 !"
                oShowAlert.lblMSG.Refresh()
                oShowAlert.Refresh()
                _sbDados.Append(Reg1600())
                Application.DoEvents()
            End If

            'Informações de Outras Entidades - ISSQN e FCI.
            If sReg1601 = "S" Then
                oShowAlert.lblMSG.Text = "Gerando Registro 1601 !"
                oShowAlert.lblMSG.Refresh()
                oShowAlert.Refresh()
                _sbDados.Append(Reg1601(bReg1601))
                Application.DoEvents()
            End If

            ' With no 1600 or 1601 lines this gives '|1990|3|', counting 1001, 1010 and 1990.
            _sbDados.AppendLine("|1990|" & _iLinha + 1 & "|")
            ' The fixed block 1 log rows are added here, after the optional writers, each with a
            ' count of 1.
            _dtItem.Rows.Add("1001", 1, "ZJ")
            _dtItem.Rows.Add("1010", 1, "ZK")
            _dtItem.Rows.Add("1990", 1, "ZL")

            _sbDados.AppendLine("|9001|0|")
            _dtItem.Rows.Add("9001", 1, "ZM")

            ' Registro 9900
            oShowAlert.lblMSG.Text = "Gerando Registro 9900 !"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' Reg9900 adds the 9990 and 9999 log rows itself. It must be the last writer, because
            ' it reads the complete log.
            _sbDados.Append(Reg9900())
            Application.DoEvents()

            ' The progress window closes before the file is written; the Finally block calls
            ' FechaShow again.
            Auxiliares.Auxiliar.FechaShow(oShowAlert)

            If _sbDados.ToString <> String.Empty Then

                ' The old file is deleted because FileMode.OpenOrCreate does not truncate, so a
                ' shorter new text would otherwise leave the end of the previous file behind.
                If System.IO.File.Exists(_sCaminho) Then
                    System.IO.File.Delete(_sCaminho)
                End If

                oWrite = New StreamWriter(New FileStream(_sCaminho, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                ' The placeholder left by Reg1010 becomes S or N here. WriteLine adds a line break
                ' after the final 9999 line, which Reg9900 returns without one.
                oWrite.WriteLine(_sbDados.ToString().Replace("{{bReg1601}}", If(bReg1601, "S", "N")))
                oWrite.Close()

                ' Explorer is started with /select and the quoted path so the user sees the new
                ' file highlighted.
                Dim p As New Process
                p.StartInfo.UseShellExecute = True
                p.StartInfo.FileName = "explorer"
                p.StartInfo.Arguments = "/select," & Auxiliares.Publicas.objSTR.QuotedStr(_sCaminho, False)
                p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                p.Start()

                MessageBox.Show("Arquivo Sped Gerado com Sucesso !" & vbCrLf & "Loja " & Auxiliares.Publicas.drEmpresa("DSC_LOJA") & vbCrLf & _sCaminho, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            ' Exit Sub still passes through the Finally block, which closes the progress window
            ' whether the run succeeded or failed.
            Exit Sub

        Catch ex As Exception
            Throw New Exception("Gerar_EFD_ICMS_IPI -" & vbCrLf & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(oShowAlert)
        End Try

    End Sub

    ''' <summary>
    ''' Alternative to generation. Passes the period, sForne and bHomol to the FormArquivoCSV dialog
    ''' and waits for it to close. The Finally block hands oShowAlert to FechaShowAndNull whether or
    ''' not the dialog succeeded.
    ''' </summary>
    Protected Sub Gerar_EFD_ICMS_IPI_Critica(ByRef sDtaInicio As String, ByRef sDtaFim As String, ByVal wTela As IWin32Window, ByVal sForne As String, Optional ByVal bHomol As Boolean = False)

        Try
            Dim spedICMS As New FormArquivoCSV
            spedICMS.sDataInicial = sDtaInicio
            spedICMS.sDataFinal = sDtaFim
            spedICMS.sForne = sForne
            spedICMS.bHomol = bHomol
            spedICMS.ShowDialog(wTela)
        Catch ex As Exception
            Throw New Exception("Gerar_EFD_ICMS_IPI_Critica: " & vbNewLine & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShowAndNull(oShowAlert)
        End Try

    End Sub

#Region "Registros"

#Region "Bloco 0"

    ''' <summary>
    ''' Registro 0000, retorna uma string com as informações de todas as empresas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0000() As String

        ' Reads the company row for the store and writes 0000 with the period converted to
        ' ddmmyyyy, followed by the fixed 0001 opening line with indicator 0. Only the first row
        ' is used, even when the query returns more. A failed or empty query returns an empty
        ' string and logs neither register.
        Dim dtReg0000 As New DataTable
        Dim sbReg0000 As New Text.StringBuilder
        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.Reg0000(_sLoja)

            If _oAdo.GenericReadSql(dtReg0000, _oComando, "0000", Nothing, True) Then
                If dtReg0000.Rows.Count > 0 Then
                    Dim drRow As DataRow = dtReg0000.Rows(0)
                    sbReg0000.Append("|" & drRow("REG").ToString & "|" _
                                     & drRow("COD_VER").ToString & "|" _
                                     & drRow("COD_FIN").ToString & "|" _
                                     & FormataData(_sDtaInicial) & "|" _
                                     & FormataData(_sDtaFinal) & "|" _
                                     & drRow("NOME").ToString & "|" _
                                     & drRow("CNPJ").ToString & "|" _
                                     & drRow("CPF").ToString & "|" _
                                     & drRow("UF").ToString & "|" _
                                     & drRow("IE").ToString & "|" _
                                     & drRow("COD_MUN").ToString & "|" _
                                     & drRow("IM").ToString & "|" _
                                     & drRow("SUFRAMA").ToString & "|" _
                                     & drRow("IND_PERFIL").ToString & "|" _
                                     & drRow("IND_ATIV").ToString & "|" & vbCrLf)
                    sbReg0000.Append("|0001|0|" & vbCrLf)
                    drRow = Nothing
                End If

            End If
            If dtReg0000.Rows.Count > 0 Then
                ' Two lines were written, 0000 and 0001, so the counter rises by 2 and the log
                ' gets two entries.
                _iLinha += 2
                _dtItem.Rows.Add("0000", 1, "A")
                _dtItem.Rows.Add("0001", 1, "B")
            End If
            Return sbReg0000.ToString
        Catch ex As Exception
            Throw New Exception("Reg0000 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Registro 0005, retorna uma string com as informações de todas as empresas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0005() As String

        ' Writes the single 0005 line from the first row of the store's complementary data.
        ' Nothing is written or counted when the query fails or returns nothing.
        Dim dtReg0005 As New DataTable
        Dim sbReg0005 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = Comandos_ICMS_IPI.Reg0005(_sLoja)

            If _oAdo.GenericReadSql(dtReg0005, _oComando, "0005", Nothing, True) Then
                If dtReg0005.Rows.Count > 0 Then
                    Dim drRow As DataRow = dtReg0005.Rows(0)
                    sbReg0005.Append("|" & drRow("REG").ToString & "|" _
                                     & drRow("FANTASIA").ToString & "|" _
                                     & drRow("CEP").ToString & "|" _
                                     & drRow("ENDE").ToString & "|" _
                                     & drRow("NUM").ToString & "|" _
                                     & drRow("COMPL").ToString & "|" _
                                     & drRow("BAIRRO").ToString & "|" _
                                     & drRow("FONE").ToString & "|" _
                                     & drRow("FAX").ToString & "|" _
                                     & drRow("EMAIL").ToString & "|" & vbCrLf)
                    drRow = Nothing
                End If

            End If
            If dtReg0005.Rows.Count > 0 Then
                _iLinha += 1
                _dtItem.Rows.Add("0005", 1, "C")
            End If
            Return sbReg0005.ToString
        Catch ex As Exception
            Throw New Exception("Reg0005 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Registro 0100
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0100() As String

        ' Writes the single 0100 line from the first row of a query that takes no store or period.
        Dim dtReg0100 As New DataTable
        Dim sbReg0100 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.Reg0100()

            If _oAdo.GenericReadSql(dtReg0100, _oComando, "0100", Nothing, True) Then
                If dtReg0100.Rows.Count > 0 Then
                    Dim drRow As DataRow = dtReg0100.Rows(0)
                    ' DSC_CONTAB_COMPL packs several values separated by '@'. RetString takes its
                    ' first, second and third pieces for the fifth, eighth and ninth fields of the
                    ' line.
                    sbReg0100.Append("|" & drRow("REG_100").ToString & "|" _
                                     & drRow("NOME").ToString & "|" _
                                     & drRow("CPF").ToString & "|" _
                                     & drRow("CRC").ToString & "|" _
                                     & Auxiliares.Publicas.objSTR.RetString(drRow("DSC_CONTAB_COMPL").ToString, "@", 1) & "|" _
                                     & drRow("CEP").ToString & "|" _
                                     & drRow("ENDE").ToString & "|" _
                                     & Auxiliares.Publicas.objSTR.RetString(drRow("DSC_CONTAB_COMPL").ToString, "@", 2) & "|" _
                                     & Auxiliares.Publicas.objSTR.RetString(drRow("DSC_CONTAB_COMPL").ToString, "@", 3) & "|" _
                                     & drRow("BAIRRO").ToString & "|" _
                                     & drRow("FONE").ToString & "|" _
                                     & drRow("FAX").ToString & "|" _
                                     & drRow("EMAIL").ToString & "|" _
                                     & drRow("COD_MUNI").ToString & "|" & vbCrLf)
                    drRow = Nothing
                End If

            End If
            If dtReg0100.Rows.Count > 0 Then
                _iLinha += 1
                _dtItem.Rows.Add("0100", Convert.ToInt32(dtReg0100.Rows.Count), "D")
            End If
            Return sbReg0100.ToString

        Catch ex As Exception
            Throw New Exception("Reg0100 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Registro 0150
    ''' </summary>
    ''' <param name="sForne">Se sForn = Fornecedor = NotaEntrada, senão sForn = Cliente = NotaSaída</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0150(sForne As String, ByVal s1601 As String) As String

        ' Writes one 0150 line per distinct participant across every result set the query returns;
        ' the query takes the period, store, sForne, the PIX code and the 1601 flag. Duplicates
        ' are dropped in two steps, first by participant code and then by identical line text.
        ' Only lines that are actually written are counted and logged.
        Dim dtReg0150 As New DataSet
        Dim dtRegs As New DataTable
        Dim iTotal0150 As Integer = 0
        Dim sbReg0150 As New Text.StringBuilder
        Dim sbCodPart As New Text.StringBuilder
        Dim sCodPart As String

        Try

            Reg0150 = String.Empty
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.Reg0150(_sDtaInicial, _sDtaFinal, _sLoja, sForne, _sCodPix, s1601)

            If _oAdo.GenericReadSql(dtReg0150, _oComando, "0150", Nothing, True) Then

                If dtReg0150.Tables.Count > 0 Then
                    For Each dt As DataTable In dtReg0150.Tables
                        For Each drRow As DataRow In dt.Rows
                            ' sbCodPart holds '|code|,' markers for codes already written, and the
                            ' pipes keep one code from matching inside another. Example: after F10
                            ' the markers are '|F10|,', so a later F10 row is skipped, while F1 is
                            ' still written because '|F1|' does not occur.
                            If sbCodPart.ToString.IndexOf("|" & drRow("COD_PART").ToString & "|") < 0 Then
                                sbCodPart.Append("|" & drRow("COD_PART").ToString & "|,")
                                sCodPart = "|" & drRow("REG_0150").ToString & "|" _
                                         & drRow("COD_PART").ToString & "|" _
                                         & drRow("NOME").ToString & "|" _
                                         & drRow("COD_PAIS").ToString & "|" _
                                         & drRow("CNPJ").ToString & "|" _
                                         & drRow("CPF").ToString & "|" _
                                         & drRow("IE").ToString & "|" _
                                         & Trim(drRow("COD_MUN").ToString) & "|" _
                                         & drRow("SUFRAMA").ToString & "|" _
                                         & drRow("ENDE").ToString.Trim & "|" _
                                         & drRow("NUM").ToString & "|" _
                                         & drRow("COMPL").ToString & "|" _
                                         & drRow("BAIRRO").ToString & "|"

                                ' A line whose full text is already in the output is skipped as
                                ' well. The counter rises only when a line is appended.
                                If Not sbReg0150.ToString.Contains(sCodPart) Then
                                    sbReg0150.AppendLine(sCodPart)
                                    iTotal0150 += 1
                                End If
                            End If
                        Next
                    Next
                    If iTotal0150 > 0 Then
                        _dtItem.Rows.Add("0150", Convert.ToInt32(iTotal0150), "E")
                    End If
                    _iLinha += Convert.ToInt32(iTotal0150)
                End If

            End If
            Return sbReg0150.ToString
        Catch ex As Exception
            Throw New Exception("Reg0150 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Registro 0190, Identificação das Unidades de Medida
    ''' </summary>
    ''' <param name="sForne">String com a informação da origem da Nota, pode ser Cliente ou Fornecedor </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0190(ByVal sForne As String) As String

        ' Writes one 0190 unit line per row of the unit query, which takes the period, store,
        ' inventory choice and sForne. Rows are written in query order with no deduplication, and
        ' the count added to _iLinha and to the log equals the row count.
        Dim dtNota As New DataTable
        Dim dtReg0190 As New DataTable
        Dim drRow As DataRow
        Dim sReg0190 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.Reg0190(_sDtaInicial, _sDtaFinal, _sLoja, _bInventario, sForne)

            If _oAdo.GenericReadSql(dtReg0190, _oComando, "0190", Nothing, True) Then

                If dtReg0190.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtReg0190.Rows.Count)

                    If dtReg0190.Rows.Count > 0 Then
                        For iCont As Integer = 0 To dtReg0190.Rows.Count - 1
                            drRow = dtReg0190.Rows(iCont)
                            sReg0190.AppendLine("|" & drRow("REG_0190").ToString & "|" _
                                                & drRow("UNID").ToString & "|" _
                                                & drRow("DESCR").ToString & "|")
                            drRow = Nothing
                        Next iCont
                    End If

                End If

            End If

            If dtReg0190.Rows.Count > 0 Then
                _dtItem.Rows.Add("0190", Convert.ToInt32(dtReg0190.Rows.Count), "F")
            End If

            Return sReg0190.ToString

        Catch ex As Exception
            Throw New Exception("Reg0190 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Registro 0200
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0200(sForne As String, Optional ByVal bHomol As Boolean = False) As String

        ' Writes one 0200 item line per row of the item query, sorted by description. Besides the
        ' period, store, inventory choice, sForne and bHomol, the query receives a stock cut-off
        ' date that differs from the period end when the inventory is annual.
        Dim dtNota As New DataTable
        Dim dtReg0200 As New DataTable
        Dim drRow As DataRow
        Dim sReg0200 As New Text.StringBuilder
        Dim sDtaFinal As String = New String(String.Empty)
        Dim dtAno As Date = Nothing

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            ' Example: an annual inventory with end date 20240229 gives 2023 after AddYears(-1),
            ' so the cut-off is 20231231. Otherwise the cut-off is the period end itself.
            If _bAnual Then

                dtAno = _oData.SToD(_sDtaFinal).AddYears(-1)
                sDtaFinal = dtAno.Year & "1231"

            Else
                sDtaFinal = _sDtaFinal & ""
            End If

            _oComando.CommandText = Comandos_ICMS_IPI.Reg0200(_sDtaInicial, _sDtaFinal, _sLoja, _bInventario, sForne, bHomol, sDtaFinal)
            If _oAdo.GenericReadSql(dtReg0200, _oComando, "Itens", Nothing, True) AndAlso dtReg0200.Rows.Count > 0 AndAlso dtReg0200.Rows.Count > 0 Then
                ' The sort is done in memory through Select with an empty filter. CopyToDataTable
                ' throws on an empty row set, which the row-count test before it prevents; in that
                ' case dtNota stays the empty table declared above.
                dtNota = dtReg0200.Select("", "DESCR_ITEM ASC").CopyToDataTable
            End If
            If dtNota.Rows.Count > 0 Then
                _iLinha += Convert.ToInt32(dtNota.Rows.Count)

                For iCont As Integer = 0 To dtNota.Rows.Count - 1
                    drRow = dtNota.Rows(iCont)
                    ' Description, barcode, NCM and CEST values are trimmed, which removes
                    ' surrounding spaces before the values are placed between the pipes.
                    sReg0200.AppendLine("|" & drRow("REG_0200").ToString & "|" _
                                        & drRow("COD_ITEM").ToString & "|" _
                                        & drRow("DESCR_ITEM").ToString.Trim & "|" _
                                        & drRow("COD_BARRA").ToString.Trim & "|" _
                                        & drRow("COD_ANT_ITEM").ToString & "|" _
                                        & drRow("UNID_INV").ToString & "|" _
                                        & drRow("TIPO_ITEM").ToString & "|" _
                                        & drRow("COD_NCM").ToString.Trim & "|" _
                                        & drRow("EX_IPI").ToString & "|" _
                                        & drRow("COD_GEN").ToString & "|" _
                                        & drRow("COD_LST").ToString & "|" _
                                        & drRow("ALIQ_ICMS").ToString & "|" _
                                        & drRow("CEST").ToString.Trim & "|")

                    drRow = Nothing
                Next iCont
            End If

            If dtNota.Rows.Count > 0 Then
                _dtItem.Rows.Add("0200", Convert.ToInt32(dtNota.Rows.Count), "H")
            End If

            Reg0200 = sReg0200.ToString

        Catch ex As Exception
            Throw New Exception("Reg0200 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Registro 0400
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0400(sForne As String) As String

        ' Writes one 0400 line per nature row, with the register code fixed in the text rather
        ' than read from the row, and counts the lines in _iLinha and in the log.
        Dim dtReg0400 As New DataTable
        Dim sReg0400 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.Reg0400(_sDtaInicial, _sDtaFinal, _sLoja, sForne)

            If _oAdo.GenericReadSql(dtReg0400, _oComando, "0400", Nothing, True) Then
                If dtReg0400.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtReg0400.Rows.Count)

                    For iCont As Integer = 0 To dtReg0400.Rows.Count - 1
                        Dim dtRegRow As DataRow = dtReg0400.Rows(iCont)
                        sReg0400.AppendLine("|0400|" & dtRegRow("COD_NAT").ToString & "|" & dtRegRow("DSC_CFOP").ToString & "|")
                        dtRegRow = Nothing
                    Next iCont
                End If
            End If

            If dtReg0400.Rows.Count > 0 Then
                _dtItem.Rows.Add("0400", Convert.ToInt32(dtReg0400.Rows.Count), "H")
            End If

            Reg0400 = sReg0400.ToString

        Catch ex As Exception
            Throw New Exception("Reg0400 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro 0500
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg0500(sForne As String, Optional ByVal bHomol As Boolean = False) As String

        ' Writes one 0500 account line for every row of every result set the query returns.
        ' _iLinha rises by each set's row count before that set's rows are written, while iTotal
        ' keeps the running total across all sets for the log.
        Dim dtReg0500 As New DataTable
        Dim dsReg0500 As New DataSet
        Dim _sNota As New String(String.Empty)
        Dim sNro As String = New String(String.Empty)
        Dim sSer As String = New String(String.Empty)
        Dim iCont As Integer
        Dim iTotal As Integer
        Dim iLinha As Integer
        Dim sbRegs As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            iTotal = 0
            _oComando.CommandText = Comandos_ICMS_IPI.Reg0500(_sDtaInicial, _sDtaFinal, _sLoja, sForne, bHomol)

            If _oAdo.GenericReadSql(dsReg0500, _oComando, "NtaFiscal", Nothing, True) Then
                If dsReg0500.Tables.Count > 0 Then
                    sbRegs.Clear()
                    Do While iCont <= dsReg0500.Tables.Count - 1
                        If dsReg0500.Tables(iCont).Rows.Count > 0 Then
                            _iLinha += Convert.ToInt32(dsReg0500.Tables(iCont).Rows.Count)

                            For iLinha = 0 To dsReg0500.Tables(iCont).Rows.Count - 1
                                oShowAlert.lblMSG.Text = "Gerando Registro 0500 (" & iLinha + 1 & " de " & dsReg0500.Tables(iCont).Rows.Count & ")"
                                oShowAlert.lblMSG.Refresh()
                                oShowAlert.Refresh()
                                Dim drRow As DataRow = dsReg0500.Tables(iCont).Rows(iLinha)

                                iTotal += 1
                                ' DT_ALT arrives as yyyymmdd text and is reordered by substrings
                                ' to ddmmyyyy, so '20230115' becomes '15012023'. A value shorter
                                ' than eight characters makes Substring throw, which ends the run
                                ' through the catch.
                                sbRegs.Append("|" & drRow("REG_0500").ToString & "|" _
                                            & drRow("DT_ALT").ToString.Substring(6, 2) & drRow("DT_ALT").ToString.Substring(4, 2) & drRow("DT_ALT").ToString.Substring(0, 4) & "|" _
                                            & drRow("COD_NAT_CC").ToString & "|" _
                                            & drRow("IND_CTA").ToString & "|" _
                                            & drRow("NIVEL").ToString & "|" _
                                            & drRow("COD_CTA").ToString & "|" _
                                            & drRow("NOME_CTA").ToString & "|" & vbCrLf)
                                drRow = Nothing
                                ' DoEvents runs every 50 rows, which keeps the progress window
                                ' responsive during long sets without pumping messages on every
                                ' row.
                                If (iLinha > 0) AndAlso (iLinha Mod 50 = 0) Then
                                    Application.DoEvents()
                                End If
                            Next iLinha
                        End If
                        iCont += 1
                    Loop
                End If
            End If

            If iTotal > 0 Then
                _dtItem.Rows.Add("0500", iTotal, "H1")
            End If

            Return sbRegs.ToString
        Catch ex As Exception
            Throw New Exception("Reg0500 -" & vbCrLf & ex.Message)
        End Try

    End Function
#End Region

#Region "Bloco C"

    ''' <summary>
    ''' Registro C100
    ''' </summary>
    ''' <param name="sForne"></param>
    ''' <param name="bHomol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC100(sForne As String, Optional ByVal bHomol As Boolean = False) As String

        ' Writes every note of the period as a C100 line followed by its children: C170 item lines
        ' for model 55 notes with IND_EMIT 1, and C190 summary lines for every note. Child rows
        ' come from one bulk query for the whole period, loaded on first need and filtered in
        ' memory by note number and date. When the filter finds nothing, the per-note query
        ' overloads are used instead. Each note is built in sbTmp and appended whole, so its
        ' children follow it directly.
        Dim dtNota As New DataTable
        Dim dtReg0200 As New DataTable
        Dim dsReg0200 As New DataSet
        Dim dtReg As New DataTable
        Dim sNro As String = New String(String.Empty)
        Dim sSer As String = New String(String.Empty)
        Dim iCont, iLinha, iTotal As Integer
        Dim sbRegs, sbTmp As New Text.StringBuilder
        Dim DtaSaida As String = New String(String.Empty)
        Dim sTpoNota As String = New String(String.Empty)
        Dim sModelo As String
        Dim sMes12 As String = New String(String.Empty)
        Dim dtRows() As DataRow
        Dim drNota As DataRow
        Dim dVlrIPI As Decimal = 0.0
        Dim dVlrTotal As Decimal = 0.0

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = Comandos_ICMS_IPI.RegC100(_sDtaInicial, _sDtaFinal, _sLoja, sForne, bHomol)

            If _oAdo.GenericReadSql(dsReg0200, _oComando, "NtaFiscal", Nothing, True) Then

                If dsReg0200.Tables.Count > 0 Then

                    ' The IPI flag comes from online.ini. N zeroes IPI and uses VL_DOC1 as the
                    ' document total; anything else uses VL_IPI and VL_DOC. The same flag goes to
                    ' the C170 and C190 writers. The test against N is case-sensitive here.
                    sMes12 = "N"
                    Auxiliares.Publicas.objINI.VarInis("EFD PIS/COFINS", "Empresa Contribuinte do IPI", sMes12, CurDir() & "\online.ini", "RW")

                    ' The query may return several result sets, and all are walked. _iLinha rises
                    ' by each set's row count before its notes are written, and the child writers
                    ' add their own lines later.
                    Do While iCont <= dsReg0200.Tables.Count - 1

                        If dsReg0200.Tables(iCont).Rows.Count > 0 Then

                            _iLinha += Convert.ToInt32(dsReg0200.Tables(iCont).Rows.Count)

                            For iLinha = 0 To dsReg0200.Tables(iCont).Rows.Count - 1

                                sbTmp.Clear()
                                oShowAlert.lblMSG.Text = "Gerando Registro C100 (" & iLinha + 1 & " de " & dsReg0200.Tables(iCont).Rows.Count & ")"
                                oShowAlert.lblMSG.Refresh()
                                oShowAlert.Refresh()

                                drNota = dsReg0200.Tables(iCont).Rows(iLinha)
                                iTotal += 1

                                ' Model 65 notes take a shorter form: the participant field is
                                ' empty, ICMS comes from VL_ICMS instead of VL_ICMS2, and the
                                ' seven fields after it (ICMS ST base and value, IPI, PIS, COFINS
                                ' and their ST values) are written empty.
                                If drNota("COD_MOD").ToString <> "65" Then

                                    If sMes12 = "N" Then
                                        dVlrIPI = 0.0
                                        dVlrTotal = drNota("VL_DOC1")

                                    Else
                                        dVlrIPI = drNota("VL_IPI")
                                        dVlrTotal = drNota("VL_DOC")
                                    End If

                                    ' ID_NOTA has its commas removed, so a value such as '1,234'
                                    ' is written as '1234'.
                                    sbTmp.Append("|" & drNota("REG_C100").ToString & "|" _
                                                 & drNota("IND_OPER").ToString & "|" _
                                                 & drNota("IND_EMIT").ToString & "|" _
                                                 & drNota("COD_PART").ToString & "|" _
                                                 & drNota("COD_MOD").ToString & "|" _
                                                 & drNota("COD_SIT").ToString & "|" _
                                                 & drNota("SER").ToString & "|" _
                                                 & drNota("ID_NOTA").ToString.Replace(",", "") & "|" _
                                                 & drNota("CHV_NFE").ToString & "|" _
                                                 & FormataData(drNota("DT_DOC").ToString) & "|" _
                                                 & FormataData(drNota("DT_E_S").ToString) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) & "|" _
                                                 & drNota("IND_PGTO").ToString & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_DESC").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_ABAT_NT").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_MERC").ToString, 2, True) & "|" _
                                                 & drNota("IND_FRT").ToString & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_FRT").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_SEG").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_OUT_DA").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_BC_ICMS").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_ICMS2").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_BC_ICMS_ST").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_ICMS_ST").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(dVlrIPI, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_PIS").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_COFINS").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_PIS_ST").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_COFINS_ST").ToString, 2, True) & "|" & vbCrLf)

                                Else

                                    If sMes12 = "N" Then
                                        dVlrIPI = 0.0
                                        dVlrTotal = drNota("VL_DOC1")

                                    Else
                                        dVlrIPI = drNota("VL_IPI")
                                        dVlrTotal = drNota("VL_DOC")
                                    End If

                                    sbTmp.Append("|" & drNota("REG_C100").ToString & "|" _
                                                 & drNota("IND_OPER").ToString & "|" _
                                                 & drNota("IND_EMIT").ToString & "||" _
                                                 & drNota("COD_MOD").ToString & "|" _
                                                 & drNota("COD_SIT").ToString & "|" _
                                                 & drNota("SER").ToString & "|" _
                                                 & drNota("ID_NOTA").ToString.Replace(",", "") & "|" _
                                                 & drNota("CHV_NFE").ToString & "|" _
                                                 & FormataData(drNota("DT_DOC").ToString) & "|" _
                                                 & FormataData(drNota("DT_E_S").ToString) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) & "|" _
                                                 & drNota("IND_PGTO").ToString & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_DESC").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_ABAT_NT").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_MERC").ToString, 2, True) & "|" _
                                                 & drNota("IND_FRT").ToString & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_FRT").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_SEG").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_OUT_DA").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_BC_ICMS").ToString, 2, True) & "|" _
                                                 & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_ICMS").ToString, 2, True) & "||||||||" & vbCrLf)
                                End If

                                ' These keys must match the text in the bulk child tables: _sNota
                                ' is compared with NRO_MOVIMENTACAO, and DtaSaida, built from
                                ' DTA_HRA_NOTA with DToST, with DTA_MOVIMENTACAO.
                                _sNota = drNota("NUM_DOC").ToString
                                sModelo = drNota("COD_MOD").ToString
                                sTpoNota = drNota("IND_EMIT").ToString
                                DtaSaida = _oData.DToST(CDate(drNota("DTA_HRA_NOTA")), False)

                                If sModelo = "55" AndAlso sTpoNota = "1" Then
                                    ' The bulk C170 table is filtered only by store and period and
                                    ' is loaded while it is still empty. An empty result therefore
                                    ' leaves it empty, and the bulk query runs again on the next
                                    ' qualifying note.
                                    If dtReg0200.Rows.Count = 0 Then
                                        _oComando.CommandText = Comandos_ICMS_IPI.RegC170(String.Empty, String.Empty, _sLoja, _sDtaInicial, _sDtaFinal)
                                        _oAdo.GenericReadSql(dtReg0200, _oComando, "C170", Nothing, True)
                                    End If
                                    dtRows = Nothing
                                    If dtReg0200.Rows.Count > 0 Then
                                        ' The filter places both values inside quotes, so the keys
                                        ' are compared as text.
                                        dtRows = dtReg0200.Select("NRO_MOVIMENTACAO = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & DtaSaida & "'")
                                    End If
                                    ' Rows found in the bulk table go to the DataRow overload,
                                    ' which numbers the items itself. Otherwise RegC170 queries
                                    ' this note alone and keeps NUM_ITEM from the data.
                                    If (Not dtRows Is Nothing) AndAlso dtRows.Count > 0 Then
                                        sbTmp.Append(RegC170(dtRows, sMes12))
                                    Else
                                        sbTmp.Append(RegC170(_sNota, DtaSaida, sMes12))
                                    End If
                                End If

                                dtRows = Nothing
                                ' C190 uses the same load-once-then-filter scheme with its own
                                ' bulk table, dtReg, for every note regardless of model or issuer.
                                If dtReg.Rows.Count = 0 Then
                                    _oComando.CommandText = Comandos_ICMS_IPI.RegC190(String.Empty, String.Empty, _sLoja, _sDtaInicial, _sDtaFinal)
                                    _oAdo.GenericReadSql(dtReg, _oComando, "C190", Nothing, True)
                                End If
                                If dtReg.Rows.Count > 0 Then
                                    dtRows = dtReg.Select("NRO_MOVIMENTACAO = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & DtaSaida & "'")
                                End If
                                If (Not dtRows Is Nothing) AndAlso dtRows.Count > 0 Then
                                    sbTmp.Append(RegC190(dtRows, sMes12))
                                Else
                                    sbTmp.Append(RegC190(_sNota, DtaSaida, sMes12))
                                End If

                                sbRegs.Append(sbTmp.ToString)

                                drNota = Nothing

                                If (iLinha > 0) AndAlso (iLinha Mod 50 = 0) Then
                                    Application.DoEvents()
                                End If
                            Next iLinha

                        End If
                        iCont += 1
                    Loop

                End If
            End If
            If iTotal > 0 Then
                _dtItem.Rows.Add("C100", iTotal, "L1")
            End If
            Return sbRegs.ToString
        Catch ex As Exception
            Throw New Exception("RegC100 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Computes a modulo 11 check digit over a string of digits. Weights 2 to 9 are applied from
    ''' the rightmost digit leftwards, restarting at 2 after 9. A weighted-sum remainder r gives the
    ''' digit 11 - r, or 0 when r is 0 or 1. Example: '123' gives 3*2 + 2*3 + 1*4 = 16, remainder 5,
    ''' digit 6. A non-digit character makes CInt throw.
    ''' </summary>
    Protected Function CalcDVNFe(ByVal sKey As String) As Integer

        Dim iVlr As Integer = 0
        Dim bMod As Byte = 2

        Try
            For i As Integer = sKey.Length To 1 Step -1
                ' The weight goes back to 2 once it has passed 9, so the ninth digit from the
                ' right is weighted 2 again.
                If bMod = 10 Then
                    bMod = 2
                End If
                iVlr += CInt(Mid(sKey, i, 1)) * bMod
                bMod += 1
            Next

            ' Remainders 0 and 1 would give 11 or 10, which are not single digits, so both map to
            ' 0.
            If iVlr Mod 11 = 0 Or iVlr Mod 11 = 1 Then
                CalcDVNFe = 0
            Else
                CalcDVNFe = 11 - (iVlr Mod 11)
            End If

            Exit Function

        Catch ex As Exception
            Throw New Exception("CalcDVNFe -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro C170
    ''' </summary>
    ''' <param name="sNumNota">Recebe o Número da Nota</param>
    ''' <param name="sDtaNota">Recebe a Data da Nota</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC170(ByVal sNumNota As String, ByVal sDtaNota As String, ByVal sIpi As String) As String

        ' Per-note fallback for C170. Queries the items of one note by number and date for the
        ' store and writes one line each, keeping NUM_ITEM as returned. When sIpi is 'N' in any
        ' case, the IPI situation becomes '00' and the IPI base, rate and value become 0;
        ' otherwise they come from the row. Each call adds its own C170 log row, which Reg9900
        ' later sums.
        Dim dtItemNota As New DataTable
        Dim sbRegItem As String = New String(String.Empty)
        Dim oData As New Auxiliares.Data


        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC170(sNumNota, sDtaNota, _sLoja, "", "")

            If _oAdo.GenericReadSql(dtItemNota, _oComando, "REG_C170", Nothing, True) Then
                If dtItemNota.Rows.Count > 0 Then
                    ' _iLinha rises by the rows returned; the C100 caller has already counted the
                    ' note line itself.
                    _iLinha += Convert.ToInt32(dtItemNota.Rows.Count)
                    For iCont = 0 To dtItemNota.Rows.Count - 1
                        Dim drItemNota As DataRow = dtItemNota.Rows(iCont)
                        ' CST_ICMS is left-padded to three digits, so '60' becomes '060'.
                        ' Quantities are formatted with no decimals and amounts with two, while
                        ' the PIS and COFINS quantity fields are written as returned.
                        sbRegItem += "|" & drItemNota("REG_C170").ToString _
                                            & "|" & drItemNota("NUM_ITEM").ToString _
                                            & "|" & drItemNota("COD_ITEM").ToString _
                                            & "|" & drItemNota("DESCR_COMPL").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("QTD").ToString, 0, True) _
                                            & "|" & drItemNota("UNID").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_ITEM").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_DESC").ToString, 2, True) _
                                            & "|" & drItemNota("IND_MOV").ToString _
                                            & "|" & drItemNota("CST_ICMS").ToString.PadLeft(3, "0"c) _
                                            & "|" & drItemNota("CFOP").ToString _
                                            & "|" & drItemNota("COD_NAT").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_BC_ICMS").ToString, 2, True) _
                                            & "|" & drItemNota("ALIQ_ICMS").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_ICMS2").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_BC_ICMS_ST").ToString, 2, True) _
                                            & "|" & drItemNota("ALIQ_ST").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_ICMS_ST").ToString, 2, True) _
                                            & "|" & drItemNota("IND_APUR").ToString _
                                            & "|" & If(sIpi.ToUpper = "N", "00", drItemNota("CST_IPI").ToString) _
                                            & "|" & drItemNota("COD_ENQ").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(If(sIpi.ToUpper = "N", "0", drItemNota("VL_BC_IPI").ToString), 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(If(sIpi.ToUpper = "N", "0", drItemNota("ALIQ_IPI").ToString), 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(If(sIpi.ToUpper = "N", "0", drItemNota("VL_IPI").ToString), 2, True) _
                                            & "|" & drItemNota("CST_PIS").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_BC_PIS").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("ALIQ_PIS").ToString, 2, True) _
                                            & "|" & drItemNota("QUANT_BC_PIS").ToString _
                                            & "|" & drItemNota("ALIQ_PIS_QUANT").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_PIS").ToString, 2, True) _
                                            & "|" & drItemNota("CST_COFINS").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_BC_COFINS").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("ALIQ_COFINS").ToString, 2, True) _
                                            & "|" & drItemNota("QUANT_BC_COFINS").ToString _
                                            & "|" & drItemNota("ALIQ_COFINS_QUANT").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_COFINS").ToString, 2, True) _
                                            & "|" & drItemNota("COD_CTA").ToString & "|"
                        ' Periods starting in 2019 or later get one more trailing field after
                        ' COD_CTA, a formatted zero; earlier periods end at COD_CTA.
                        If oData.SToD(_sDtaInicial).Year >= 2019 Then
                            sbRegItem &= Auxiliares.Publicas.objAUX.FormatDec("0", 2, True) & "|"
                        End If
                        sbRegItem &= vbCrLf
                        drItemNota = Nothing
                    Next iCont
                End If
            End If
            If dtItemNota.Rows.Count > 0 Then
                _dtItem.Rows.Add("C170", Convert.ToInt32(dtItemNota.Rows.Count), "L")
            End If

            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegC170 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes C170 lines from rows already filtered out of the bulk item table. Item numbers are
    ''' assigned 1, 2, 3 in row order instead of being read from the data, so the order of the
    ''' filtered rows decides the numbering. IPI handling and the extra 2019 field match the
    ''' per-note overload.
    ''' </summary>
    Protected Function RegC170(ByVal drItem() As DataRow, ByVal sIpi As String) As String

        Dim dtItemNota As New DataTable
        Dim sbRegItem As String
        Dim oData As New Auxiliares.Data
        Dim iLinha As Integer = 0
        Dim cdIPI, vlIPIBC, aqIPI, vlIPI As String

        Try
            sbRegItem = ""
            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iCont = 0 To drItem.Count - 1
                    Dim drX = drItem(iCont)
                    iLinha += 1
                    ' The IPI flag test upper-cases the value, so 'n' counts as N here; the C100
                    ' and C190 writers compare it exactly.
                    If sIpi.ToUpper = "N" Then
                        cdIPI = "00"
                        vlIPIBC = "0.00"
                        aqIPI = "0.00"
                        vlIPI = "0.00"
                    Else
                        cdIPI = drX("CST_IPI").ToString
                        vlIPIBC = drX("VL_BC_IPI").ToString
                        aqIPI = drX("ALIQ_IPI").ToString
                        vlIPI = drX("VL_IPI").ToString
                    End If
                    sbRegItem &= "|" & drX("REG_C170").ToString _
                            & "|" & iLinha _
                            & "|" & drX("COD_ITEM").ToString _
                            & "|" & drX("DESCR_COMPL").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("QTD").ToString, 0, True) _
                            & "|" & drX("UNID").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_ITEM").ToString, 2, True) _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_DESC").ToString, 2, True) _
                            & "|" & drX("IND_MOV").ToString _
                            & "|" & drX("CST_ICMS").ToString.PadLeft(3, "0"c) _
                            & "|" & drX("CFOP").ToString _
                            & "|" & drX("COD_NAT").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_BC_ICMS").ToString, 2, True) _
                            & "|" & drX("ALIQ_ICMS").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_ICMS2").ToString, 2, True) _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_BC_ICMS_ST").ToString, 2, True) _
                            & "|" & drX("ALIQ_ST").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_ICMS_ST").ToString, 2, True) _
                            & "|" & drX("IND_APUR").ToString _
                            & "|" & cdIPI _
                            & "|" & drX("COD_ENQ").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(vlIPIBC, 2, True) _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(aqIPI, 2, True) _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(vlIPI, 2, True) _
                            & "|" & drX("CST_PIS").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_BC_PIS").ToString, 2, True) _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("ALIQ_PIS").ToString, 2, True) _
                            & "|" & drX("QUANT_BC_PIS").ToString _
                            & "|" & drX("ALIQ_PIS_QUANT").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_PIS").ToString, 2, True) _
                            & "|" & drX("CST_COFINS").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_BC_COFINS").ToString, 2, True) _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("ALIQ_COFINS").ToString, 2, True) _
                            & "|" & drX("QUANT_BC_COFINS").ToString _
                            & "|" & drX("ALIQ_COFINS_QUANT").ToString _
                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_COFINS").ToString, 2, True) _
                            & "|" & drX("COD_CTA").ToString & "|"
                    If oData.SToD(_sDtaInicial).Year >= 2019 Then
                        sbRegItem &= Auxiliares.Publicas.objAUX.FormatDec("0", 2, True) & "|"
                    End If
                    sbRegItem &= vbCrLf
                    drX = Nothing
                Next
            End If
            If drItem.Count > 0 Then
                _dtItem.Rows.Add("C170", Convert.ToInt32(drItem.Count), "L")
            End If
            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegC170 (datarow)-" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Registro C190
    ''' </summary>
    ''' <param name="sNumNota">Recebe o Número da Nota</param>
    ''' <param name="sDtaNota">Recebe a Data da Nota</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC190(ByVal sNumNota As String, ByVal sDtaNota As String, ByVal sIpi As String) As String

        ' Per-note fallback for C190. Queries the note's summary rows and writes one line each.
        ' When sIpi is exactly 'N', the operation value comes from VL_OPR1 and IPI is 0; otherwise
        ' VL_OPR and VL_IPI are used, mirroring the choice between VL_DOC1 and VL_DOC in C100.
        Dim dtItemNota As New DataTable
        Dim sbRegItem As String = New String(String.Empty)

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC190(sNumNota, sDtaNota, _sLoja, "", "")
            If _oAdo.GenericReadSql(dtItemNota, _oComando, "REG_C190", Nothing, True) Then
                If dtItemNota.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtItemNota.Rows.Count)
                    For iCont = 0 To dtItemNota.Rows.Count - 1
                        Dim drItemNota As DataRow = dtItemNota.Rows(iCont)
                        sbRegItem += "|" & drItemNota("REG_C190").ToString _
                                            & "|" & drItemNota("CST_ICMS").ToString.PadLeft(3, "0"c) _
                                            & "|" & drItemNota("CFOP").ToString _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("ALIQ_ICMS").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(If(sIpi = "N", drItemNota("VL_OPR1").ToString, drItemNota("VL_OPR").ToString), 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_BC_ICMS").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_ICMS2").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_BC_ICMS_ST").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_ICMS_ST").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_RED_BC").ToString, 2, True) _
                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(If(sIpi = "N", "0", drItemNota("VL_IPI").ToString), 2, True) _
                                            & "|" & drItemNota("COD_OBS").ToString & "|" & vbCrLf
                        drItemNota = Nothing
                    Next iCont
                End If
            End If
            If dtItemNota.Rows.Count > 0 Then
                _dtItem.Rows.Add("C190", Convert.ToInt32(dtItemNota.Rows.Count), "M")
            End If

            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegC190 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Same layout as the per-note overload, taking rows already filtered from the bulk C190 table.
    ''' The values are read into Decimal variables first, so a DBNull in VL_OPR, VL_OPR1 or VL_IPI
    ''' fails the conversion and ends in the catch.
    ''' </summary>
    Protected Function RegC190(ByVal drItem() As DataRow, ByVal sIpi As String) As String

        Dim dtItemNota As New DataTable
        Dim sbRegItem As String = New String(String.Empty)
        Dim vlIPI, vlOpr As Decimal

        Try
            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iCont = 0 To drItem.Count - 1
                    Dim drX = drItem(iCont)
                    If sIpi = "N" Then
                        vlIPI = 0.0
                        vlOpr = drX("VL_OPR1")
                    Else
                        vlIPI = drX("VL_IPI")
                        vlOpr = drX("VL_OPR")
                    End If
                    sbRegItem &= "|" & drX("REG_C190").ToString _
                                        & "|" & drX("CST_ICMS").ToString.PadLeft(3, "0"c) _
                                        & "|" & drX("CFOP").ToString _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("ALIQ_ICMS").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(vlOpr.ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_BC_ICMS").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_ICMS2").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_BC_ICMS_ST").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_ICMS_ST").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drX("VL_RED_BC").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(vlIPI, 2, True) _
                                        & "|" & drX("COD_OBS").ToString & "|" & vbCrLf
                    drX = Nothing
                Next iCont
            End If
            If drItem.Count > 0 Then
                _dtItem.Rows.Add("C190", Convert.ToInt32(drItem.Count), "M")
            End If
            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegC190 (datarow)-" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C400: EQUIPAMENTO ECF
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC400(Optional ByVal bHomol As Boolean = False) As String

        ' Writes one C400 line per fiscal printer of the store and period, and follows each
        ' directly with its C405 reductions and their children, which RegC405 fetches by
        ' COD_TERMINAL. _iLinha rises by the printer count before the loop, and the nested writers
        ' add their own lines.
        Dim dtEcf As New DataTable, sbRegC400_405 As New Text.StringBuilder

        Try
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = Comandos_ICMS_IPI.RegC400(_sDtaInicial, _sDtaFinal, _sLoja, bHomol)
            If _oAdo.GenericReadSql(dtEcf, _oComando, "REG_C400", Nothing, True) Then

                If dtEcf.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtEcf.Rows.Count)
                    For iCnt As Integer = 0 To dtEcf.Rows.Count - 1

                        Dim drEcf As DataRow = dtEcf.Rows(iCnt)

                        oShowAlert.lblMSG.Text = "Gerando Registro C400"
                        oShowAlert.lblMSG.Refresh()
                        oShowAlert.Refresh()

                        sbRegC400_405.AppendLine("|" & drEcf("REG_C400").ToString _
                                                      & "|" & drEcf("COD_MOD").ToString _
                                                      & "|" & drEcf("ECF_MOD").ToString _
                                                      & "|" & drEcf("NRO_SERIE").ToString _
                                                      & "|" & drEcf("ECF_CX").ToString & "|")

                        ' The C405 text is appended right after its C400 line, so each printer's
                        ' reductions follow it in the file.
                        sbRegC400_405.Append(RegC405(drEcf("COD_TERMINAL").ToString, bHomol))

                        drEcf = Nothing

                    Next
                End If

            End If

            If dtEcf.Rows.Count > 0 Then
                _dtItem.Rows.Add("C400", Convert.ToInt32(dtEcf.Rows.Count), "N")
            End If

            Return sbRegC400_405.ToString

        Catch ex As Exception
            Throw New Exception("RegC400 -" & vbCrLf & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' REGISTRO C405: REDUÇÃO Z
    ''' </summary>
    ''' <param name="sTerminal">Código do terminal</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC405(ByVal sTerminal As String, Optional ByVal bHomol As Boolean = False) As String

        ' Writes one C405 line per reduction of the terminal in the period. After each line come
        ' its C410 and C420 lines, then C460 sales when the company profile is A, and C490 when
        ' COO_FINAL is not empty. The reduction date is handed to the children as a single day,
        ' which they widen to the whole day with 23:59:59.
        Dim dtReduZ As New DataTable
        Dim sbC405_420_460 As New Text.StringBuilder
        Dim dBrtEcf As Decimal

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            ' The end date gets 23:59:59 so reductions on the last day are included. The store
            ' comes from Almevik.ProPublicas.sCodLoja, the same value Main copied into _sLoja.
            _oComando.CommandText = Comandos_ICMS_IPI.Regc405(Almevik.ProPublicas.sCodLoja, _sDtaInicial, _sDtaFinal & " 23:59:59", sTerminal, bHomol)

            If _oAdo.GenericReadSql(dtReduZ, _oComando, "REG_C405", Nothing, True) Then
                If dtReduZ.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtReduZ.Rows.Count)

                    For iCnt As Integer = 0 To dtReduZ.Rows.Count - 1

                        Dim drReduZ As DataRow = dtReduZ.Rows(iCnt)

                        oShowAlert.lblMSG.Text = "Gerando Registro C405"
                        oShowAlert.lblMSG.Refresh()
                        oShowAlert.Refresh()

                        Application.DoEvents()

                        ' The gross amount is kept as a Decimal and passed to RegC420, which uses
                        ' it to work out the part not covered by the partial totals.
                        dBrtEcf = CDec(drReduZ("VLR_BRUTO"))

                        ' The restart, reduction and final COO counters go through
                        ' Convert.ToInt32, so stored leading zeros are dropped: '000123' is
                        ' written as 123.
                        sbC405_420_460.AppendLine("|" & drReduZ("DSC_REGISTRO").ToString _
                                                  & "|" & FormataData(_oData.DToS(CDate(drReduZ("DTA_ECF").ToString))) _
                                                  & "|" & Convert.ToInt32(drReduZ("NRO_REINICIO")) _
                                                  & "|" & Convert.ToInt32(drReduZ("NRO_REDUCAOZ")) _
                                                  & "|" & Convert.ToInt32(drReduZ("COO_FINAL")) _
                                                  & "|" & Auxiliares.Publicas.objAUX.FormatDec(drReduZ("NRO_GTFINAL"), 2, True) _
                                                  & "|" & Auxiliares.Publicas.objAUX.FormatDec(drReduZ("VLR_BRUTO"), 2, True) & "|")

                        ' C410 and C420 receive the reduction date from DToS. C420 also receives
                        ' the cancellation total and the gross amount for its adjustments.
                        sbC405_420_460.Append(RegC410(sTerminal, _oData.DToS(drReduZ("DTA_ECF")), bHomol))
                        sbC405_420_460.Append(RegC420(sTerminal, _oData.DToS(drReduZ("DTA_ECF")), drReduZ("VLR_CANCELAMENTO"), dBrtEcf, bHomol))

                        ' The profile letter comes from the company row and is upper-cased, so 'a'
                        ' and 'A' both enable C460 and, through it, C470.
                        If Auxiliares.Publicas.drEmpresa("COD_PERFIL").ToString.ToUpper = "A" Then
                            sbC405_420_460.Append(RegC460(sTerminal, _oData.DToS(CDate(drReduZ("DTA_ECF").ToString))))
                        End If

                        If drReduZ("COO_FINAL").ToString <> String.Empty Then
                            sbC405_420_460.Append(RegC490(sTerminal, _oData.DToS(CDate(drReduZ("DTA_ECF").ToString))))
                        End If

                        drReduZ = Nothing

                    Next
                End If
            End If

            If dtReduZ.Rows.Count > 0 Then
                _dtItem.Rows.Add("C405", Convert.ToInt32(dtReduZ.Rows.Count), "O")
            End If

            Return sbC405_420_460.ToString

        Catch ex As Exception
            Throw New Exception("RegC405 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C410: PIS E COFINS DUMP DE ECF
    ''' </summary>
    ''' <param name="sTerminal">Código do terminal</param>
    ''' <param name="sData">Data do dump, enviar formatado yyyymmdd</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC410(ByVal sTerminal As String, ByVal sData As String, Optional ByVal bHomol As Boolean = False) As String

        ' Writes the PIS and COFINS lines for one terminal and day, querying from the given
        ' yyyymmdd date to 23:59:59 of the same day.
        Dim dtC410 As New DataTable, sbC410 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.REGC410(Almevik.ProPublicas.sCodLoja, sData, sData & " 23:59:59", sTerminal, bHomol)

            oShowAlert.lblMSG.Text = "Gerando Registro C410"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            If _oAdo.GenericReadSql(dtC410, _oComando, "REG_C410", Nothing, True) Then
                If dtC410.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtC410.Rows.Count)

                    For iCnt As Integer = 0 To dtC410.Rows.Count - 1

                        Dim drC410 As DataRow = dtC410.Rows(iCnt)

                        sbC410.AppendLine("|" & drC410("DSC_REGISTRO").ToString.Trim _
                                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC410("VLR_PIS"), 2, True) _
                                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC410("VLR_COFINS"), 2, True) & "|")

                        drC410 = Nothing

                    Next
                End If
            End If
            If dtC410.Rows.Count > 0 Then
                _dtItem.Rows.Add("C410", Convert.ToInt32(dtC410.Rows.Count), "P1")
            End If
            Return sbC410.ToString

        Catch ex As Exception
            Throw New Exception("RegC410 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C420: REGISTRO DOS TOTALIZADORES PARCIAIS DA REDUÇÃO Z (COD. 02, 2D E 60)
    ''' </summary>
    ''' <param name="sTerminal">Código do terminal</param>
    ''' <param name="sData">Data da redução Z, enviar formatado yyyymmdd</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC420(ByVal sTerminal As String, ByVal sData As String, ByVal dCancel As Decimal, ByVal dBrtEcf As Decimal, Optional ByVal bHomol As Boolean = False) As String

        ' Writes the partial totals of one reduction. The query returns several result sets. Each
        ' row of the first set, the taxed totals, becomes a C420 line, followed by its C425 items
        ' for company profile B. The other sets hold totals by situation and are written only when
        ' positive. The cancellation total decides the CAN-T line, and the gross amount decides a
        ' difference that is added to the first taxed total.
        Dim dtC420 As New DataSet
        Dim iTot As Integer, iCnt, iC As Integer, sCodTrib, Percent As String
        Dim sbC420 As New Text.StringBuilder
        Dim dCanc, dDif As Decimal, bCanc As Boolean

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.REGC420(Almevik.ProPublicas.sCodLoja, sData, sData & " 23:59:59", sTerminal, bHomol)

            oShowAlert.lblMSG.Text = "Gerando Registro C420"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            If _oAdo.GenericReadSql(dtC420, _oComando, "REG_C420", Nothing, True) Then

                ' Everything depends on the first result set having rows. When it is empty nothing
                ' is written, not even the CAN-T line.
                If dtC420.Tables(0).Rows.Count > 0 Then

                    For iTab = 0 To dtC420.Tables.Count - 1

                        If iTab = 0 Then

                            dDif = 0.0

                            For iDtRow As Integer = 0 To dtC420.Tables(iTab).Rows.Count - 1
                                dDif += dtC420.Tables(iTab).Rows(iDtRow)("VLR_BRUTO")
                            Next

                            ' dDif is the part of the reduction's gross amount not explained by
                            ' the taxed totals and the cancellations, floored at zero. Example:
                            ' gross 1000.00, taxed gross sum 950.00 and cancellations 30.00 give
                            ' 20.00, so a first total of 400.00 is written as 420.00.
                            dDif = dBrtEcf - (dDif + dCancel)
                            If dDif < 0 Then dDif = 0.0

                            ' Every row of the first set is counted, including zero totals. The
                            ' other sets count only the positive rows they write.
                            _iLinha += Convert.ToInt32(dtC420.Tables(iTab).Rows.Count)

                            For iCnt = 0 To dtC420.Tables(iTab).Rows.Count - 1

                                Dim drC420 As DataRow = dtC420.Tables(iTab).Rows(iCnt)

                                ' Taxed totals get a code built from 'T' and the rate without its
                                ' comma, padded to four digits, plus a two-digit sequence within
                                ' this reduction. Rate '18,00' gives T1800 and '7,00' gives T0700,
                                ' with sequences 01, 02 and so on.
                                If drC420("COD_TRIBUTACAO").ToString = "T" Then
                                    iC += 1
                                    Percent = Auxiliares.Publicas.objSTR.PadL(iC, 2, "0"c)
                                    sCodTrib = drC420("COD_TRIBUTACAO").ToString & Auxiliares.Publicas.objSTR.PadL(drC420("PER_TRIBUTACAO").ToString.Replace(",", ""), 4, "0"c)
                                Else
                                    sCodTrib = drC420("COD_TRIBUTACAO").ToString
                                    Percent = String.Empty
                                End If

                                If iCnt = 0 Then
                                    sbC420.AppendLine("|" & drC420("DSC_REGISTRO").ToString _
                                                      & "|" & sCodTrib _
                                                      & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC420("VLR_LIQUIDO") + dDif, 2, True) _
                                                      & "|" & Percent & "||")
                                Else
                                    sbC420.AppendLine("|" & drC420("DSC_REGISTRO").ToString _
                                                      & "|" & sCodTrib _
                                                      & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC420("VLR_LIQUIDO"), 2, True) _
                                                      & "|" & Percent & "||")
                                End If

                                ' C425 items are written under each taxed total only for company
                                ' profile B, compared upper-cased, while profile A gets C460 and
                                ' C470 in RegC405 instead.
                                If Auxiliares.Publicas.drEmpresa("COD_PERFIL").ToString.ToUpper = "B" Then

                                    If iCnt = 0 Then
                                        ' Only the first C425 call receives dDif, so the
                                        ' difference lands on the items of the same total it was
                                        ' added to.
                                        sbC420.Append(RegC425(sTerminal, sData, drC420("COD_TRIBUTACAO"), drC420("PER_TRIBUTACAO"), dDif))
                                    Else
                                        sbC420.Append(RegC425(sTerminal, sData, drC420("COD_TRIBUTACAO"), drC420("PER_TRIBUTACAO"), 0))
                                    End If

                                End If

                                drC420 = Nothing

                            Next

                            If dtC420.Tables(iTab).Rows.Count > 0 Then
                                _dtItem.Rows.Add("C420", Convert.ToInt32(dtC420.Tables(iTab).Rows.Count), "P")
                            End If

                        Else

                            iTot = 0

                            For iCnt = 0 To dtC420.Tables(iTab).Rows.Count - 1

                                Dim drC420 As DataRow = dtC420.Tables(iTab).Rows(iCnt)

                                ' Rows of the other sets with zero or negative totals are skipped
                                ' entirely and are not counted.
                                If drC420("VLR_LIQUIDO") > 0 Then

                                    iTot += 1

                                    ' A positive CAN-T row is overwritten in memory with the
                                    ' reduction's cancellation total. Example: a value of 25.00
                                    ' and dCancel of 30.00 give dCanc 5.00, so 30.00 is written.
                                    ' bCanc records that this happened.
                                    If drC420("COD_SITUACAO").ToString = "CAN-T" AndAlso drC420("VLR_LIQUIDO") > 0 Then
                                        bCanc = True
                                        dCanc = CDec(drC420("VLR_LIQUIDO"))
                                        dCanc = dCancel - dCanc
                                        drC420("VLR_LIQUIDO") = drC420("VLR_LIQUIDO") + dCanc
                                    End If

                                    sbC420.AppendLine("|" & drC420("DSC_REGISTRO").ToString _
                                                      & "|" & drC420("COD_SITUACAO").ToString.Trim _
                                                      & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC420("VLR_LIQUIDO"), 2, True) & "|||")

                                End If

                                drC420 = Nothing

                            Next

                            ' Each additional set adds its own log row, and Reg9900 sums all the
                            ' C420 rows into one 9900 count.
                            If iTot > 0 Then
                                _iLinha += Convert.ToInt32(iTot)
                                _dtItem.Rows.Add("C420", iTot, "P")
                            End If

                        End If

                    Next

                    ' When no CAN-T row was found but the reduction has cancellations, a CAN-T
                    ' line carrying the full amount is added and counted on its own.
                    If Not bCanc AndAlso dCancel > 0 Then
                        sbC420.AppendLine("|C420|CAN-T|" & Auxiliares.Publicas.objAUX.FormatDec(dCancel, 2, True) & "|||")
                        _iLinha += 1
                        _dtItem.Rows.Add("C420", 1, "P")
                    End If

                End If
            End If

            Return sbC420.ToString

        Catch ex As Exception
            Throw New Exception("RegC420 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C425: RESUMO DE ITENS DO MOVIMENTO DIÁRIO
    ''' </summary>
    ''' <param name="sTerminal">Código do terminal</param>
    ''' <param name="sData">Data da redução Z, enviar formatado yyyymmdd</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC425(ByVal sTerminal As String, ByVal sData As String, ByVal sCodTrib As String, ByVal dPerTrib As String, ByVal dDif As Decimal) As String

        ' Writes the item lines behind one taxed total of a reduction, selected by terminal, day,
        ' tax code and rate. The rate arrives as text and goes through CDec. The first item also
        ' receives dDif, so the difference given to the first C420 total also appears on its first
        ' item.
        Dim dtC425 As New DataTable, sbC425 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC425(Almevik.ProPublicas.sCodLoja, sData, sData & " 23:59:59", sTerminal, sCodTrib, CDec(dPerTrib))

            If _oAdo.GenericReadSql(dtC425, _oComando, "REG_C425", Nothing, True) Then

                If dtC425.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtC425.Rows.Count)

                    For iCnt As Integer = 0 To dtC425.Rows.Count - 1

                        Dim drC425 As DataRow = dtC425.Rows(iCnt)

                        If iCnt = 0 Then
                            sbC425.AppendLine("|" & drC425("DSC_REGISTRO").ToString _
                                                            & "|" & drC425("COD_PRODUTO").ToString _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("QTD_PEDIDO"), 3, True) _
                                                            & "|" & drC425("COD_UNIDADE").ToString _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("VLR_LIQUIDO") + dDif, 2, True) _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("VLR_PIS"), 2, True) _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("VLR_COFINS"), 2, True) & "|")
                        Else
                            sbC425.AppendLine("|" & drC425("DSC_REGISTRO").ToString _
                                                            & "|" & drC425("COD_PRODUTO").ToString _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("QTD_PEDIDO"), 3, True) _
                                                            & "|" & drC425("COD_UNIDADE").ToString _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("VLR_LIQUIDO"), 2, True) _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("VLR_PIS"), 2, True) _
                                                            & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC425("VLR_COFINS"), 2, True) & "|")
                        End If

                        drC425 = Nothing

                    Next

                End If
            End If
            If dtC425.Rows.Count > 0 Then
                _dtItem.Rows.Add("C425", Convert.ToInt32(dtC425.Rows.Count), "Q")
            End If
            Return sbC425.ToString

        Catch ex As Exception
            Throw New Exception("RegC425 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C460: DOCUMENTO FISCAL EMITIDO POR ECF (COD. 2D, 02)
    ''' </summary>
    ''' <param name="sTerminal">Código do terminal</param>
    ''' <param name="sData">Data da redução Z, enviar formatado yyyymmdd</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC460(ByVal sTerminal As String, ByVal sData As String) As String

        ' Writes one C460 line per sale of the terminal and day, followed directly by that sale's
        ' C470 items. The sale date is written as ddmmyyyy. The sale number and the DToST form of
        ' the sale time are passed to RegC470 as its keys.
        Dim dtC460 As New DataTable
        Dim sbC460 As New Text.StringBuilder
        Dim sNroVen As String = New String(String.Empty)
        Dim sDtaVen As String = New String(String.Empty)

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC460(Almevik.ProPublicas.sCodLoja, sData, sData & " 23:59:59", sTerminal)

            If _oAdo.GenericReadSql(dtC460, _oComando, "REG_C460", Nothing, True) Then

                If dtC460.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtC460.Rows.Count)

                    For iCnt As Integer = 0 To dtC460.Rows.Count - 1

                        Dim drC460 As DataRow = dtC460.Rows(iCnt)

                        oShowAlert.lblMSG.Text = "Gerando Registro C460"
                        oShowAlert.lblMSG.Refresh()
                        oShowAlert.Refresh()

                        sbC460.AppendLine("|" & drC460("DSC_REGISTRO").ToString _
                                          & "|" & drC460("DSC_MODELO").ToString _
                                          & "|" & drC460("COD_SITUACAO").ToString _
                                          & "|" & drC460("COO").ToString _
                                          & "|" & FormataData(_oData.DToS(CDate(drC460("DTA_HRA_VENDA")))) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC460("VLR_VENDA").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC460("VLR_PIS").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC460("VLR_COFINS").ToString, 2, True) _
                                          & "|" & drC460("CNPJ_CPF").ToString _
                                          & "|" & drC460("NOME_FANTASIA").ToString & "|")

                        sNroVen = String.Empty
                        sDtaVen = String.Empty
                        ' NRO_VENDA is converted to String by assignment, so a DBNull value makes
                        ' the conversion throw.
                        sNroVen = drC460("NRO_VENDA")
                        sDtaVen = _oData.DToST(CDate(drC460("DTA_HRA_VENDA")), False)

                        sbC460.Append(RegC470(sNroVen, sDtaVen, sTerminal))

                        drC460 = Nothing

                    Next
                End If
            End If
            If dtC460.Rows.Count > 0 Then
                _dtItem.Rows.Add("C460", Convert.ToInt32(dtC460.Rows.Count), "R")
            End If
            Return sbC460.ToString
        Catch ex As Exception
            Throw New Exception("RegC460 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C470: ITENS DO DOCUMENTO (COD. 2D, 02 E 60)
    ''' </summary>
    ''' <param name="sNroVenda">Número da venda</param>
    ''' <param name="sDtaVenda">Data da venda, formatada yyyymmdd</param>
    ''' <param name="sTerminal">Código do terminal</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC470(ByVal sNroVenda As String, ByVal sDtaVenda As String, ByVal sTerminal As String) As String

        ' Writes the items of one sale, found by store, sale number, date and terminal. Quantities
        ' and cancelled quantities have three decimals, amounts and rate two, and the situation
        ' and CFOP are trimmed.
        Dim dtC470 As New DataTable
        Dim sbC470 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC470(Almevik.ProPublicas.sCodLoja, sNroVenda, sDtaVenda, sTerminal)

            oShowAlert.lblMSG.Text = "Gerando Registro C470"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            If _oAdo.GenericReadSql(dtC470, _oComando, "REG_C470", Nothing, True) Then
                If dtC470.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtC470.Rows.Count)

                    For iCnt As Integer = 0 To dtC470.Rows.Count - 1

                        Dim drC470 As DataRow = dtC470.Rows(iCnt)

                        sbC470.AppendLine("|" & drC470("DSC_REGISTRO").ToString _
                                          & "|" & drC470("COD_PRODUTO").ToString _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC470("QTD_PEDIDO"), 3, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC470("QTD_CANCELADO"), 3, True) _
                                          & "|" & drC470("COD_UNIDADE").ToString _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC470("VLR_LIQUIDO"), 2, True) _
                                          & "|" & drC470("COD_SITUACAO").ToString.Trim _
                                          & "|" & drC470("NRO_CFOP").ToString.Trim _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC470("PER_TRIBUTACAO"), 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC470("VLR_PIS"), 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC470("VLR_COFINS"), 2, True) & "|")

                        drC470 = Nothing

                    Next
                End If
            End If
            If dtC470.Rows.Count > 0 Then
                _dtItem.Rows.Add("C470", Convert.ToInt32(dtC470.Rows.Count), "S")
            End If
            Return sbC470.ToString
        Catch ex As Exception
            Throw New Exception("RegC470 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C490: REGISTRO DE DOCUMENTOS EMTIDOS POR ECF (CÓDIGO 02, 2D e 60)
    ''' </summary>
    ''' <param name="sTerminal">Código do terminal</param>
    ''' <param name="sData">Data da redução Z, enviar formatado yyyymmdd</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC490(ByVal sTerminal As String, ByVal sData As String) As String

        ' Writes the analytic lines of one terminal and day.
        Dim dtC490 As New DataTable, sbC490 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC490(Almevik.ProPublicas.sCodLoja, sData, sData & " 23:59:59", sTerminal)

            oShowAlert.lblMSG.Text = "Gerando Registro C490"
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            If _oAdo.GenericReadSql(dtC490, _oComando, "REG_C490", Nothing, True) Then
                If dtC490.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtC490.Rows.Count)

                    For iCnt As Integer = 0 To dtC490.Rows.Count - 1

                        Dim drC490 As DataRow = dtC490.Rows(iCnt)

                        sbC490.AppendLine("|" & drC490("DSC_REGISTRO").ToString _
                                          & "|" & drC490("COD_SITUACAO").ToString _
                                          & "|" & drC490("NRO_CFOP").ToString _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC490("PER_TRIBUTACAO"), 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC490("VLR_LIQUIDO").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC490("VLR_LIQUIDO_ICMS").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC490("VLR_ICMS").ToString, 2, True) & "||")

                        ' Each line's ICMS is rounded to two places and added to the class total
                        ' dVlrICMS, which block E prints later. A DBNull VLR_ICMS makes
                        ' Convert.ToDecimal throw.
                        dVlrICMS += Auxiliares.Publicas.objAUX.FormatDec(Convert.ToDecimal(drC490("VLR_ICMS")), 2, True)

                        drC490 = Nothing

                    Next
                End If
            End If
            If dtC490.Rows.Count > 0 Then
                _dtItem.Rows.Add("C490", Convert.ToInt32(dtC490.Rows.Count), "T")
            End If

            Return sbC490.ToString
        Catch ex As Exception
            Throw New Exception("RegC490 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro C500
    ''' </summary>
    ''' <param name="sForne"></param>
    ''' <param name="bHomol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC500(sForne As String, Optional ByVal bHomol As Boolean = False) As String

        ' Writes the C500 documents of the period, each followed by its C590 lines. It uses the
        ' same bulk-then-fallback scheme as C100: a bulk C590 table is loaded on first need and
        ' filtered by NUM_DOC2 and date. Most C500 amount fields are fixed zeros or empty, and
        ' VL_DOC fills the document total as well as one more amount field.
        Dim dtNota As New DataTable
        Dim dsReg0200 As New DataSet
        Dim dtReg As New DataTable
        Dim sNro As String = New String(String.Empty)
        Dim sSer As String = New String(String.Empty)
        Dim iCont, iLinha, iTotal As Integer
        Dim sbRegs, sbTmp As New Text.StringBuilder
        Dim DtaNota As String = New String(String.Empty)
        Dim DtaSaida As String = New String(String.Empty)
        Dim sTpoNota As String
        Dim sModelo As String
        Dim dtRows() As DataRow
        Dim drNota As DataRow
        Dim dVlrTotal As Decimal = 0.0

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = Comandos_ICMS_IPI.RegC500(_sDtaInicial, _sDtaFinal, _sLoja, sForne, bHomol)

            If _oAdo.GenericReadSql(dsReg0200, _oComando, "NtaFiscal", Nothing, True) Then

                If dsReg0200.Tables.Count > 0 Then

                    Do While iCont <= dsReg0200.Tables.Count - 1

                        If dsReg0200.Tables(iCont).Rows.Count > 0 Then

                            _iLinha += Convert.ToInt32(dsReg0200.Tables(iCont).Rows.Count)

                            For iLinha = 0 To dsReg0200.Tables(iCont).Rows.Count - 1

                                sbTmp.Clear()
                                oShowAlert.lblMSG.Text = "Gerando Registro C500 (" & iLinha + 1 & " de " & dsReg0200.Tables(iCont).Rows.Count & ")"
                                oShowAlert.lblMSG.Refresh()
                                oShowAlert.Refresh()

                                drNota = dsReg0200.Tables(iCont).Rows(iLinha)
                                iTotal += 1

                                ' VL_DOC is assigned to a Decimal, so a DBNull there makes the
                                ' conversion throw.
                                dVlrTotal = drNota("VL_DOC")

                                sbTmp.Append("|" & drNota("REG_C500").ToString & "|" _
                                           & drNota("IND_OPER").ToString & "|" _
                                           & drNota("IND_EMIT").ToString & "|" _
                                           & drNota("COD_PART").ToString & "|" _
                                           & drNota("COD_MOD").ToString & "|" _
                                           & drNota("COD_SIT").ToString & "|" _
                                           & drNota("SER").ToString & "|" _
                                           & drNota("COD_SUB").ToString & "|" _
                                           & drNota("COD_CONS").ToString & "|" _
                                           & drNota("NUM_DOC2").ToString & "|" _
                                           & FormataData(drNota("DT_DOC").ToString) & "|" _
                                           & FormataData(drNota("DT_E_S").ToString) & "|" _
                                           & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) & "|" _
                                           & "0|0|" _
                                           & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) & "|" _
                                           & "0|0|0|0|0|0||0|0|" _
                                           & drNota("TIP_LIGACAO").ToString & "|" _
                                           & drNota("COD_GRUPO_TENSAO").ToString & "||||||" _
                                           & drNota("COD_CTA").ToString & "||||||0|0|" & vbCrLf)

                                ' NUM_DOC2, not NUM_DOC, is the key here, matching the NUM_DOC2
                                ' column of the bulk C590 table.
                                _sNota = drNota("NUM_DOC2").ToString
                                sModelo = drNota("COD_MOD").ToString
                                sTpoNota = drNota("IND_EMIT").ToString
                                DtaSaida = _oData.DToST(CDate(drNota("DTA_HRA_NOTA")), False)

                                dtRows = Nothing
                                ' The bulk C590 query receives empty number and date with the
                                ' store and no period arguments, unlike the C170 and C190 bulk
                                ' queries. As in C100, an empty result is requested again on the
                                ' next document.
                                If dtReg.Rows.Count = 0 Then
                                    _oComando.CommandText = Comandos_ICMS_IPI.RegC590(String.Empty, String.Empty, _sLoja)
                                    _oAdo.GenericReadSql(dtReg, _oComando, "C590", Nothing, True)
                                End If
                                If dtReg.Rows.Count > 0 Then
                                    dtRows = dtReg.Select("NUM_DOC2 = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & DtaSaida & "'")
                                End If
                                If (Not dtRows Is Nothing) AndAlso dtRows.Count > 0 Then
                                    sbTmp.Append(RegC590(dtRows))
                                Else
                                    sbTmp.Append(RegC590(_sNota, DtaSaida))
                                End If

                                sbRegs.Append(sbTmp.ToString)

                                drNota = Nothing

                                If (iLinha > 0) AndAlso (iLinha Mod 50 = 0) Then
                                    Application.DoEvents()
                                End If
                            Next iLinha

                        End If
                        iCont += 1
                    Loop

                End If
            End If
            If iTotal > 0 Then
                _dtItem.Rows.Add("C500", iTotal, "L1")
            End If
            Return sbRegs.ToString
        Catch ex As Exception
            Throw New Exception("RegC500 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C590: REGISTRO ANALÍTICO DO DOCUMENTO (COD. 06, 28, 29 E 29)
    ''' </summary>
    ''' <param name="drItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC590(ByVal drItem() As DataRow) As String

        ' Writes C590 lines from filtered bulk rows: the CST padded to three digits, the CFOP, the
        ' rate and the operation value, then fixed zeros and one empty field. Instead of adding a
        ' log row per document, it adds its count to an existing C590 row in _dtItem, or creates
        ' that row the first time.
        Dim dtItemNota As New DataTable
        Dim sbRegItem As String = New String(String.Empty)
        Dim dVlrTotal As Decimal
        Dim bItemExist As Boolean
        Dim iPos As Integer

        Try

            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iCont = 0 To drItem.Count - 1
                    Dim drRow = drItem(iCont)
                    ' A DBNull VL_OPR makes CDec throw.
                    dVlrTotal = CDec(drRow("VL_OPR"))
                    sbRegItem += "|" & drRow("REG_C590").ToString _
                                        & "|" & drRow("CST_ICMS").ToString.PadLeft(3, "0"c) _
                                        & "|" & drRow("CFOP").ToString _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drRow("ALIQ_ICMS").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) _
                                        & "|0|0|0|0|0||" & vbCrLf
                    drRow = Nothing
                Next iCont
            End If
            If drItem.Count > 0 Then
                ' The scan keeps the last matching row. Only this overload and the per-note one
                ' add C590 rows, and both merge, so there is at most one. Example: calls with 2
                ' and 3 rows leave one C590 entry with QUANTIDADE 5.
                For iCont As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iCont)("ITEM").ToString = "C590" Then
                        bItemExist = True
                        iPos = iCont
                    End If
                Next
                If bItemExist Then
                    _dtItem.Rows(iPos)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iPos)("QUANTIDADE")) + Convert.ToInt32(drItem.Count)
                Else
                    _dtItem.Rows.Add("C590", Convert.ToInt32(drItem.Count), "M")
                End If
            End If

            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegC590 (datarow)-" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C590: REGISTRO ANALÍTICO DO DOCUMENTO (COD. 06, 28, 29 E 29)
    ''' </summary>
    ''' <param name="sNumNota"></param>
    ''' <param name="sDtaNota"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC590(ByVal sNumNota As String, ByVal sDtaNota As String) As String

        ' Per-document fallback for C590. Queries by document number and date for the store, and
        ' merges its count into the single C590 log row the same way as the DataRow overload.
        Dim dtItemNota As New DataTable
        Dim sbRegItem As String = New String(String.Empty)
        Dim bItemExist As Boolean
        Dim iPos As Integer

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC590(sNumNota, sDtaNota, _sLoja)

            If _oAdo.GenericReadSql(dtItemNota, _oComando, "REG_C590", Nothing, True) Then
                If dtItemNota.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtItemNota.Rows.Count)
                    For iCont = 0 To dtItemNota.Rows.Count - 1
                        Dim drItemNota As DataRow = dtItemNota.Rows(iCont)
                        sbRegItem += "|" & drItemNota("REG_C590").ToString _
                                    & "|" & drItemNota("CST_ICMS").ToString.PadLeft(3, "0"c) _
                                    & "|" & drItemNota("CFOP").ToString _
                                    & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("ALIQ_ICMS").ToString, 2, True) _
                                    & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_OPR").ToString, 2, True) _
                                    & "|0|0|0|0|0||" & vbCrLf
                        drItemNota = Nothing
                    Next iCont
                End If
            End If

            If dtItemNota.Rows.Count > 0 Then
                For iCont As Integer = 0 To _dtItem.Rows.Count - 1
                    If _dtItem.Rows(iCont)("ITEM").ToString = "C590" Then
                        bItemExist = True
                        iPos = iCont
                    End If
                Next
                If bItemExist Then
                    _dtItem.Rows(iPos)("QUANTIDADE") = Convert.ToInt32(_dtItem.Rows(iPos)("QUANTIDADE")) + Convert.ToInt32(dtItemNota.Rows.Count)
                Else
                    _dtItem.Rows.Add("C590", Convert.ToInt32(dtItemNota.Rows.Count), "M")
                End If
            End If

            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegC590 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro C800
    ''' </summary>
    ''' <param name="bHomol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC800(Optional ByVal bHomol As Boolean = False) As String

        ' Writes one C800 line per SAT receipt of the period, each followed by its C850 lines.
        ' These come from a bulk C850 table loaded on first need and filtered by sale number and
        ' DT_DOC, or from a per-sale query when the filter finds nothing. DoEvents runs every 50
        ' receipts.
        Dim dtC800 As New DataTable
        Dim sbC800 As New Text.StringBuilder
        Dim dr850() As DataRow
        Dim dt850 As New DataTable

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC800(_sDtaInicial, _sDtaFinal, _sLoja, bHomol)

            If _oAdo.GenericReadSql(dtC800, _oComando, "REG_C800", Nothing, True) Then
                If dtC800.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtC800.Rows.Count)

                    For iCont = 0 To dtC800.Rows.Count - 1

                        Dim drC800 As DataRow = dtC800.Rows(iCont)

                        oShowAlert.lblMSG.Text = "Gerando Registro C800"
                        oShowAlert.lblMSG.Refresh()
                        oShowAlert.Refresh()

                        ' NR_SAT contributes only the nine characters starting at position 23, as
                        ' Mid is 1-based. A shorter value gives a shorter or empty field rather
                        ' than an error.
                        sbC800.AppendLine("|" & drC800("REG_C800").ToString _
                                          & "|" & drC800("COD_MOD").ToString _
                                          & "|" & drC800("COD_SIT").ToString _
                                          & "|" & drC800("NUM_CFE").ToString _
                                          & "|" & FormataData(drC800("DT_DOC").ToString) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_CFE").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_PIS").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_COFINS").ToString, 2, True) _
                                          & "||" & Mid(drC800("NR_SAT").ToString, 23, 9) _
                                          & "|" & drC800("CHV_CFE").ToString _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_DESC").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_MERC").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_OUT_DA").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_ICMS").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_PIS_ST").ToString, 2, True) _
                                          & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC800("VL_COFINS_ST").ToString, 2, True) & "|")

                        oShowAlert.lblMSG.Text = "Gerando Registro C850"
                        oShowAlert.lblMSG.Refresh()
                        oShowAlert.Refresh()

                        ' As in C100, an empty bulk result is requested again for the next
                        ' receipt.
                        If dt850.Rows.Count = 0 Then
                            _oComando.CommandText = Comandos_ICMS_IPI.RegC850(_sLoja, String.Empty, String.Empty, _sDtaInicial, _sDtaFinal)
                            _oAdo.GenericReadSql(dt850, _oComando, "C850", Nothing, True)
                        End If
                        dr850 = Nothing

                        If dt850.Rows.Count > 0 Then
                            ' The filter compares DT_DOC as text, exactly as it comes from the
                            ' C800 row, and not in the reordered form FormataData writes.
                            dr850 = dt850.Select("NRO_MOVIMENTACAO = '" & drC800("NRO_VENDA").ToString & "' AND DT_DOC = '" & drC800("DT_DOC").ToString & "'")
                        End If

                        If (Not dr850 Is Nothing) AndAlso dr850.Count > 0 Then
                            sbC800.Append(RegC850(dr850))
                        Else
                            sbC800.Append(RegC850(drC800("NRO_VENDA").ToString, drC800("DT_DOC").ToString))
                        End If

                        drC800 = Nothing

                        If (iCont > 0) AndAlso (iCont Mod 50 = 0) Then
                            Application.DoEvents()
                        End If

                    Next iCont
                End If
            End If
            If dtC800.Rows.Count > 0 Then
                _dtItem.Rows.Add("C800", Convert.ToInt32(dtC800.Rows.Count), "U")
            End If
            Return sbC800.ToString

        Catch ex As Exception
            Throw New Exception("RegC800 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C850: REGISTRO ANALÍTICO DO DOCUMENTO (COD 59)
    ''' </summary>
    ''' <param name="sNroVenda"></param>
    ''' <param name="sDtaVenda"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC850(ByRef sNroVenda As String, ByVal sDtaVenda As String) As String

        ' Per-receipt fallback. Queries the receipt's analytic rows by store, sale number and date
        ' and writes one C850 line each, with the rate as stored and amounts with two decimals.
        ' sNroVenda is ByRef but is not changed.
        Dim dtC850 As New DataTable
        Dim sbC850 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC850(_sLoja, sNroVenda, sDtaVenda)

            If _oAdo.GenericReadSql(dtC850, _oComando, "REG_C850", Nothing, True) Then
                If dtC850.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtC850.Rows.Count)

                    For iCont = 0 To dtC850.Rows.Count - 1
                        Dim drC850 As DataRow = dtC850.Rows(iCont)
                        sbC850.Append("|" & drC850("REG_C850").ToString _
                                      & "|" & drC850("CST_ICMS").ToString _
                                      & "|" & drC850("CFOP").ToString _
                                      & "|" & drC850("ALIQ_ICMS").ToString _
                                      & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC850("VL_OPR").ToString, 2, True) _
                                      & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC850("VL_BC_ICMS").ToString, 2, True) _
                                      & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC850("VL_ICMS").ToString, 2, True) & "||" & vbCrLf)
                        drC850 = Nothing
                    Next
                End If
            End If
            If dtC850.Rows.Count > 0 Then
                _dtItem.Rows.Add("C850", Convert.ToInt32(dtC850.Rows.Count), "V")
            End If
            Return sbC850.ToString
        Catch ex As Exception
            Throw New Exception("RegC850 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C850: REGISTRO ANALÍTICO DO DOCUMENTO (COD 59)
    ''' </summary>
    ''' <param name="dr850"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC850(ByVal dr850() As DataRow) As String

        ' Writes the same layout as the per-receipt overload from rows filtered out of the bulk
        ' table, adding one log row per receipt.
        Dim sbC850 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _iLinha += Convert.ToInt32(dr850.Count)

            For iCont = 0 To dr850.Count - 1
                Dim drC850 As DataRow = dr850(iCont)
                sbC850.Append("|" & drC850("REG_C850").ToString _
                              & "|" & drC850("CST_ICMS").ToString _
                              & "|" & drC850("CFOP").ToString _
                              & "|" & drC850("ALIQ_ICMS").ToString _
                              & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC850("VL_OPR").ToString, 2, True) _
                              & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC850("VL_BC_ICMS").ToString, 2, True) _
                              & "|" & Auxiliares.Publicas.objAUX.FormatDec(drC850("VL_ICMS").ToString, 2, True) & "||" & vbCrLf)
                drC850 = Nothing
            Next

            If dr850.Count > 0 Then
                _dtItem.Rows.Add("C850", Convert.ToInt32(dr850.Count), "V")
            End If
            Return sbC850.ToString
        Catch ex As Exception
            Throw New Exception("RegC850 (datarow)-" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C860: IDENTIFICAÇÃO DO EQUIPAMENTO SAT-CF-E (CÓDIGO 59)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC860() As String

        ' Writes the C860 equipment lines. For each SAT serial returned by DtPsqSat, it runs a
        ' query built around that serial, with the period and store passed as parameters. It adds
        ' to _iLinha but does not log in _dtItem.
        Dim dtSAT, dtC860 As New DataTable
        Dim sbRegC860 As New Text.StringBuilder

        Try

            dtSAT = New DataTable
            dtSAT = DtPsqSat()

            If dtSAT.Rows.Count > 0 Then

                For iSat As Integer = 0 To dtSAT.Rows.Count - 1

                    Dim drSAT As DataRow = dtSAT.Rows(iSat)

                    _oComando = New Conexao.GenericCommand
                    _oComando.Connection = Conexao.GenericCommand.GenericConnection
                    _oComando.CommandText = Comandos_ICMS_IPI.RegC860(drSAT("NRO_SERIE").ToString)
                    With _oComando.Parameters
                        .Clear()
                        ' Unlike most writers this one uses named parameters. The start gets
                        ' 00:00:00 and the end 23:59:59, so both boundary days are included whole.
                        .AddWithValue("@DTINICIAL", _sDtaInicial & " 00:00:00")
                        .AddWithValue("@DTFINAL", _sDtaFinal & " 23:59:59")
                        .AddWithValue("@CODLOJA", _sLoja)
                    End With

                    If _oAdo.GenericReadSql(dtC860, _oComando, "REG_C860", Nothing, True) Then

                        If dtC860.Rows.Count > 0 Then

                            _iLinha += Convert.ToInt32(dtC860.Rows.Count)

                            For iCont As Integer = 0 To dtC860.Rows.Count - 1

                                Dim drC860 As DataRow = dtC860.Rows(iCont)

                                sbRegC860.Append("|" & drC860("REG_C860").ToString _
                                           & "|" & drC860("COD_MOD").ToString _
                                           & "|" & drC860("NR_SAT").ToString _
                                           & "|" & FormataData(drC860("DT_DOC").ToString) _
                                           & "|" & drC860("DOC_INI").ToString _
                                           & "|" & drC860("DOC_FIM").ToString & "|" & vbCrLf)

                                drC860 = Nothing

                            Next

                        End If

                    End If

                    drSAT = Nothing

                Next iSat

            End If

            Return sbRegC860.ToString

        Catch ex As Exception
            Throw New Exception("RegC860 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO C890: DETALHE DO EQUIPAMENTO SAT-CF-E (CÓDIGO 59)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegC890(Optional ByVal bHomol As Boolean = False) As String

        ' Writes C890 lines for the store and period through named parameters. The values are
        ' written with ToString as they come from the query, without FormatDec, and nothing is
        ' logged in _dtItem.
        Dim dtC890 As New DataTable
        Dim sbRegC890 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegC890(bHomol)
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@DTINICIAL", _sDtaInicial & " 00:00:00")
                .AddWithValue("@DTFINAL", _sDtaFinal & " 23:59:59")
                .AddWithValue("@CODLOJA", _sLoja)
            End With

            If _oAdo.GenericReadSql(dtC890, _oComando, "REG_C890", Nothing, True) Then

                If dtC890.Rows.Count > 0 Then

                    _iLinha += Convert.ToInt32(dtC890.Rows.Count)

                    For iCont As Integer = 0 To dtC890.Rows.Count - 1
                        Dim drC890 As DataRow = dtC890.Rows(iCont)
                        sbRegC890.Append("|" & drC890("REG_C890").ToString _
                                      & "|" & drC890("CST_ICMS").ToString _
                                      & "|" & drC890("ALIQ_ICMS").ToString _
                                      & "|" & drC890("VL_OPR").ToString _
                                      & "|" & drC890("VL_BC_ICMS").ToString _
                                      & "|" & drC890("VL_ICMS").ToString & "|" & vbCrLf)
                        drC890 = Nothing
                    Next

                End If
            End If

            Return sbRegC890.ToString

        Catch ex As Exception
            Throw New Exception("RegC890 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro D500
    ''' </summary>
    ''' <param name="sForne"></param>
    ''' <param name="bHomol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegD500(sForne As String, Optional ByVal bHomol As Boolean = False) As String

        ' Writes the D500 documents of the period, each followed by D590 lines from a bulk table
        ' loaded on first need and filtered by number and date, or from a per-document query.
        ' Several amount fields are fixed zeros, VL_DOC fills two of them, and the line ends with
        ' COD_CTA and a fixed value.
        Dim dtNota As New DataTable
        Dim dsReg0200 As New DataSet
        Dim dtReg As New DataTable
        Dim sNro As String = New String(String.Empty)
        Dim sSer As String = New String(String.Empty)
        Dim iCont, iLinha, iTotal As Integer
        Dim sbRegs, sbTmp As New Text.StringBuilder
        Dim DtaNota As String = New String(String.Empty)
        Dim DtaSaida As String = New String(String.Empty)
        Dim sTpoNota As String
        Dim sModelo As String
        Dim dtRows() As DataRow
        Dim drNota As DataRow
        Dim dVlrTotal As Decimal = 0.0

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = Comandos_ICMS_IPI.RegD500(_sDtaInicial, _sDtaFinal, _sLoja, sForne, bHomol)

            If _oAdo.GenericReadSql(dsReg0200, _oComando, "NtaFiscal", Nothing, True) Then

                If dsReg0200.Tables.Count > 0 Then

                    Do While iCont <= dsReg0200.Tables.Count - 1

                        If dsReg0200.Tables(iCont).Rows.Count > 0 Then

                            _iLinha += Convert.ToInt32(dsReg0200.Tables(iCont).Rows.Count)

                            For iLinha = 0 To dsReg0200.Tables(iCont).Rows.Count - 1

                                sbTmp.Clear()
                                oShowAlert.lblMSG.Text = "Gerando Registro D500 (" & iLinha + 1 & " de " & dsReg0200.Tables(iCont).Rows.Count & ")"
                                oShowAlert.lblMSG.Refresh()
                                oShowAlert.Refresh()

                                drNota = dsReg0200.Tables(iCont).Rows(iLinha)
                                iTotal += 1


                                dVlrTotal = drNota("VL_DOC")

                                sbTmp.Append("|" & drNota("REG_D500").ToString & "|" _
                                           & drNota("IND_OPER").ToString & "|" _
                                           & drNota("IND_EMIT").ToString & "|" _
                                           & drNota("COD_PART").ToString & "|" _
                                           & drNota("COD_MOD").ToString & "|" _
                                           & drNota("COD_SIT").ToString & "|" _
                                           & drNota("SER").ToString & "|" _
                                           & drNota("COD_SUB").ToString & "|" _
                                           & drNota("NUM_DOC").ToString & "|" _
                                           & FormataData(drNota("DT_DOC").ToString) & "|" _
                                           & FormataData(drNota("DT_E_S").ToString) & "|" _
                                           & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) & "|" _
                                           & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_DESC"), 2, True) & "|" _
                                           & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) & "|" _
                                           & "0|0|0|0|0||" _
                                           & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_PIS"), 2, True) & "|" _
                                           & Auxiliares.Publicas.objAUX.FormatDec(drNota("VL_COFINS"), 2, True) & "|" _
                                           & drNota("COD_CTA").ToString & "|6|" & vbCrLf)

                                _sNota = drNota("NUM_DOC").ToString
                                sModelo = drNota("COD_MOD").ToString
                                sTpoNota = drNota("IND_EMIT").ToString
                                DtaSaida = _oData.DToST(CDate(drNota("DTA_HRA_NOTA")), False)

                                dtRows = Nothing
                                If dtReg.Rows.Count = 0 Then
                                    _oComando.CommandText = Comandos_ICMS_IPI.RegD590(String.Empty, String.Empty, _sLoja)
                                    _oAdo.GenericReadSql(dtReg, _oComando, "C590", Nothing, True)
                                End If
                                If dtReg.Rows.Count > 0 Then
                                    dtRows = dtReg.Select("NRO_MOVIMENTACAO = '" & _sNota & "' AND DTA_MOVIMENTACAO = '" & DtaSaida & "'")
                                End If
                                If (Not dtRows Is Nothing) AndAlso dtRows.Count > 0 Then
                                    sbTmp.Append(RegD590(dtRows))
                                Else
                                    sbTmp.Append(RegD590(_sNota, DtaSaida))
                                End If

                                sbRegs.Append(sbTmp.ToString)

                                drNota = Nothing

                                If (iLinha > 0) AndAlso (iLinha Mod 50 = 0) Then
                                    Application.DoEvents()
                                End If
                            Next iLinha

                        End If
                        iCont += 1
                    Loop

                End If
            End If
            If iTotal > 0 Then
                _dtItem.Rows.Add("D500", iTotal, "L1")
            End If

            Return sbRegs.ToString

        Catch ex As Exception
            Throw New Exception("RegD500 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO D590: REGISTRO ANALÍTICO DO DOCUMENTO (CÓDIGO 07)
    ''' </summary>
    ''' <param name="drItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegD590(ByVal drItem() As DataRow) As String

        ' Writes D590 lines from filtered bulk rows with the same field pattern as C590. It adds a
        ' separate log row per call instead of merging, and Reg9900 sums them either way.
        Dim dtItemNota As New DataTable
        Dim sbRegItem As String = New String(String.Empty)
        Dim dVlrTotal As Decimal

        Try

            If drItem.Count > 0 Then
                _iLinha += Convert.ToInt32(drItem.Count)
                For iCont = 0 To drItem.Count - 1
                    Dim drRow = drItem(iCont)
                    dVlrTotal = CDec(drRow("VL_OPR"))
                    sbRegItem += "|" & drRow("REG_D590").ToString _
                                        & "|" & drRow("CST_ICMS").ToString.PadLeft(3, "0"c) _
                                        & "|" & drRow("CFOP").ToString _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(drRow("ALIQ_ICMS").ToString, 2, True) _
                                        & "|" & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal.ToString, 2, True) _
                                        & "|0|0|0|0|0||" & vbCrLf
                    drRow = Nothing
                Next iCont
            End If
            If drItem.Count > 0 Then
                _dtItem.Rows.Add("D590", Convert.ToInt32(drItem.Count), "M")
            End If

            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegD590 (datarow)-" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO D590: REGISTRO ANALÍTICO DO DOCUMENTO (CÓDIGO 07)
    ''' </summary>
    ''' <param name="sNumNota"></param>
    ''' <param name="sDtaNota"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegD590(ByVal sNumNota As String, ByVal sDtaNota As String) As String

        ' Per-document fallback for D590, querying by number and date for the store.
        Dim dtItemNota As New DataTable
        Dim sbRegItem As String = New String(String.Empty)

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.RegD590(sNumNota, sDtaNota, _sLoja)

            If _oAdo.GenericReadSql(dtItemNota, _oComando, "REG_D590", Nothing, True) Then
                If dtItemNota.Rows.Count > 0 Then
                    _iLinha += Convert.ToInt32(dtItemNota.Rows.Count)
                    For iCont = 0 To dtItemNota.Rows.Count - 1
                        Dim drItemNota As DataRow = dtItemNota.Rows(iCont)
                        sbRegItem += "|" & drItemNota("REG_D590").ToString _
                                    & "|" & drItemNota("CST_ICMS").ToString.PadLeft(3, "0"c) _
                                    & "|" & drItemNota("CFOP").ToString _
                                    & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("ALIQ_ICMS").ToString, 2, True) _
                                    & "|" & Auxiliares.Publicas.objAUX.FormatDec(drItemNota("VL_OPR").ToString, 2, True) _
                                    & "|0|0|0|0|0||" & vbCrLf
                        drItemNota = Nothing
                    Next iCont
                End If
            End If
            If dtItemNota.Rows.Count > 0 Then
                _dtItem.Rows.Add("D590", Convert.ToInt32(dtItemNota.Rows.Count), "M")
            End If

            Return sbRegItem

        Catch ex As Exception
            Throw New Exception("RegD590 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' REGISTRO H005: INVENTARIO
    ''' </summary>
    ''' <param name="dtRegh"></param>
    ''' <param name="iRegH"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegH005(ByRef dtRegh As DataTable, ByRef iRegH As Integer) As String

        ' Reads the store's stock at the cut-off moment into dtRegh, for RegH010 to reuse, and
        ' counts the items with positive stock into iRegH. It returns one H005 line with the
        ' cut-off date and the total stock value, or an empty string when the query fails or
        ' returns no rows.
        Dim sNow As String = New String(String.Empty)
        Dim dVlrTotal, dVlrEstoq As Decimal
        Dim dta As Date = Nothing

        Try

            RegH005 = String.Empty
            dtRegh = New DataTable
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            ' Annual inventories are taken at 31 December of the year before the period end: an
            ' end of 20240229 gives '20231231 23:59:59'. Otherwise the period end at 23:59:59 is
            ' used.
            If _bAnual Then
                dta = _oData.SToD(_sDtaFinal).AddYears(-1)
                sNow = dta.Year & "1231 23:59:59"
            Else
                sNow = _sDtaFinal & " 23:59:59"
            End If

            ' The query text comes from Comandos_ICMS_IPI.RegH010, so H005 and H010 read the same
            ' rows.
            _oComando.CommandText = Comandos_ICMS_IPI.RegH010(Almevik.ProPublicas.sCodLoja, sNow)
            If _oAdo.GenericReadSql(dtRegh, _oComando, "RegH005", Nothing, True) Then
                If dtRegh.Rows.Count > 0 Then
                    dVlrTotal = 0.0
                    For iCont As Integer = 0 To dtRegh.Rows.Count - 1
                        Dim drRow As DataRow = dtRegh.Rows(iCont)
                        ' The quantity falls back from QTD_ESTOQUE to QTD_ESTOQUE2 to QTA_ESTOQUE,
                        ' taking the first value that is not DBNull. If all three are null, CDec
                        ' throws.
                        If drRow("QTD_ESTOQUE") IsNot DBNull.Value Then
                            dVlrEstoq = CDec(drRow("QTD_ESTOQUE"))
                        ElseIf drRow("QTD_ESTOQUE2") IsNot DBNull.Value Then
                            dVlrEstoq = CDec(drRow("QTD_ESTOQUE2"))
                        Else
                            dVlrEstoq = CDec(drRow("QTA_ESTOQUE"))
                        End If
                        ' Items with zero or negative stock are left out of both the count and the
                        ' total, matching the H010 lines that RegH010 writes.
                        If dVlrEstoq > 0 Then
                            iRegH += 1
                            ' Each item's value is rounded to two places before it is added.
                            ' Example with Compra: stock 10, VALOR_COMPRA 24.00 and QTA_EMBALAGEM
                            ' 12 give 10 * 2.00 = 20.00. With Custo, the same stock at VALOR_PMU
                            ' 1.85 gives 18.50.
                            If _bCompra Then
                                dVlrTotal += Auxiliares.Publicas.objAUX.FormatDec(dVlrEstoq * (drRow("VALOR_COMPRA") / drRow("QTA_EMBALAGEM")), 2, True)
                            Else
                                dVlrTotal += Auxiliares.Publicas.objAUX.FormatDec(dVlrEstoq * drRow("VALOR_PMU"), 2, True)
                            End If

                        End If
                        drRow = Nothing
                    Next

                    ' The date is cut from sNow by position, so '20231231 23:59:59' becomes
                    ' 31122023.
                    RegH005 = "|H005|" & sNow.Substring(6, 2) & sNow.Substring(4, 2) & sNow.Substring(0, 4) & "|" & Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal, 2, True) & "|" & _sMotivo & "|" & vbCrLf
                End If
            End If

        Catch ex As Exception
            Throw New Exception("RegH005 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro H010
    ''' </summary>
    ''' <param name="dtRegh"></param>
    ''' <param name="iRegH"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RegH010(ByRef dtRegh As DataTable, ByRef iRegH As Integer) As String

        ' Writes one H010 line per item of dtRegh with positive stock and, when the reason is not
        ' 01, an H020 line right after it. The rows come from RegH005, so it must run after that
        ' function, and an empty table gives an empty string. iRegH counts the H010 lines for the
        ' caller's log and for H990.
        Dim sbRegh As New Text.StringBuilder
        Dim dVlrUnit, dVlrEstoq, dVlrItem As Decimal
        Dim sCtaH010 As New String(String.Empty)

        Try

            RegH010 = String.Empty

            ' The account field comes from the SPED.INI key 'Conta Contábil Registro H010', or
            ' '55' when the key is empty.
            sCtaH010 = "55"
            Auxiliares.Publicas.objINI.VarIni("SPED", "Conta Contábil Registro H010", sCtaH010, CurDir() & "\SPED.INI", "RW")
            If sCtaH010 = String.Empty Then sCtaH010 = "55"

            If dtRegh.Rows.Count > 0 Then
                For iCont As Integer = 0 To dtRegh.Rows.Count - 1
                    Dim drRow As DataRow = dtRegh.Rows(iCont)
                    If drRow("QTD_ESTOQUE") IsNot DBNull.Value Then
                        dVlrEstoq = CDec(drRow("QTD_ESTOQUE"))
                    ElseIf drRow("QTD_ESTOQUE2") IsNot DBNull.Value Then
                        dVlrEstoq = CDec(drRow("QTD_ESTOQUE2"))
                    Else
                        dVlrEstoq = CDec(drRow("QTA_ESTOQUE"))
                    End If
                    ' The unit value is computed for every row, before the stock test, with the
                    ' same choice as H005: purchase price per package unit, or VALOR_PMU.
                    If _bCompra Then
                        dVlrUnit = CDec(drRow("VALOR_COMPRA") / drRow("QTA_EMBALAGEM"))
                    Else
                        dVlrUnit = CDec(drRow("VALOR_PMU"))
                    End If

                    If dVlrEstoq > 0 Then
                        iRegH += 1
                        ' The item value is rounded to two places into dVlrItem for use in H020;
                        ' the H010 line formats the unrounded product directly.
                        dVlrItem = Auxiliares.Publicas.objAUX.FormatDec(CDec(dVlrUnit * dVlrEstoq), 2, True)
                        sbRegh.AppendLine("|H010|" & drRow("COD_PRODUTO").ToString & "|" _
                                          & drRow("COD_UNIDADE").ToString & "|" _
                                          & Auxiliares.Publicas.objAUX.FormatDec(dVlrEstoq, 3, True) & "|" _
                                          & Auxiliares.Publicas.objAUX.FormatDec(dVlrUnit, 2, True) & "|" _
                                          & Auxiliares.Publicas.objAUX.FormatDec(CDec(dVlrUnit * dVlrEstoq), 2, True) _
                                          & "|0|||" & sCtaH010 & "|0|")

                        ' H020 takes COD_SITUACAO, the item value as its base, and the ICMS at
                        ' PER_TRIBUTACAO percent. Example: an item of 20.00 at 18 gives 20.00 * 18
                        ' / 100 = 3.60.
                        If _sMotivo <> String.Empty AndAlso _sMotivo <> "01" Then
                            sbRegh.AppendLine("|H020|" & drRow("COD_SITUACAO").ToString & "|" _
                                              & Auxiliares.Publicas.objAUX.FormatDec(dVlrItem, 2, True) & "|" _
                                              & Auxiliares.Publicas.objAUX.FormatDec(dVlrItem * drRow("PER_TRIBUTACAO") / 100, 2, True) & "|")

                        End If
                    End If
                    drRow = Nothing
                Next
                RegH010 = sbRegh.ToString
            End If

        Catch ex As Exception
            Throw New Exception("RegH010 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro 1010
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg1010() As String

        ' Builds the 1010 line without a query. The first five flags are N, the sixth follows
        ' _bCartao, the seventh is the {{bReg1601}} placeholder that Gerar_EFD_ICMS_IPI replaces
        ' with S or N on writing, and the eighth is N. The start year then adds more N flags. The
        ' function neither adds to _iLinha nor logs anything, because its caller accounts for the
        ' line.
        Dim sbReg1010 As New Text.StringBuilder

        Try

            sbReg1010.Append("|1010|")
            sbReg1010.Append("N|N|N|N|N|")

            If _bCartao Then
                sbReg1010.Append("S|")
            Else
                sbReg1010.Append("N|")
            End If

            ' Reg 1601
            sbReg1010.Append("{{bReg1601}}|N|")

            ' Year rule example: 2021 or later adds five N fields (13 in all), 2020 adds four
            ' (12), 2019 adds three (11), and earlier years add none (8).
            If _oData.SToD(_sDtaInicial).Year >= 2021 Then
                sbReg1010.Append("N|N|N|N|N|" & vbCrLf)
            ElseIf _oData.SToD(_sDtaInicial).Year >= 2020 Then
                sbReg1010.Append("N|N|N|N|" & vbCrLf)
            ElseIf _oData.SToD(_sDtaInicial).Year = 2019 Then
                sbReg1010.Append("N|N|N|" & vbCrLf)
            Else
                sbReg1010.Append(vbCrLf)
            End If


            Reg1010 = sbReg1010.ToString

        Catch ex As Exception
            Throw New Exception("Reg1010 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro 1600
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg1600() As String

        ' Writes one 1600 line per bank row of the store and period, with credit and debit totals
        ' in two decimals. When rows exist, it resets _iLinha to 2 (for 1001 and 1010) plus its
        ' own rows, replacing the block 1 count.
        Dim dtReg1600 As New DataTable
        Dim sReg1600 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.Reg1600(_sDtaInicial, _sDtaFinal, _sLoja)

            If _oAdo.GenericReadSql(dtReg1600, _oComando, "REG1600", Nothing, True) Then

                If dtReg1600.Rows.Count > 0 Then

                    _iLinha = 2
                    _iLinha += Convert.ToInt32(dtReg1600.Rows.Count)
                    For iCont As Integer = 0 To dtReg1600.Rows.Count - 1
                        Dim dtCont As DataRow = dtReg1600.Rows(iCont)
                        sReg1600.Append("|" & dtCont("REG_1600").ToString & "|" _
                                        & dtCont("COD_BANCO").ToString & "|" _
                                        & Auxiliares.Publicas.objAUX.FormatDec(dtCont("TOT_CREDITO").ToString, 2, True) & "|" _
                                        & Auxiliares.Publicas.objAUX.FormatDec(dtCont("TOT_DEBITO").ToString, 2, True) & "|" & vbCrLf)
                        dtCont = Nothing
                    Next
                End If
            End If

            If dtReg1600.Rows.Count > 0 Then
                _dtItem.Rows.Add("1600", Convert.ToInt32(dtReg1600.Rows.Count), "ZK")
            End If
            Return sReg1600.ToString

        Catch ex As Exception
            Throw New Exception("Reg1600 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro 1601
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg1601(ByRef bReg1601 As Boolean, Optional ByVal bHomol As Boolean = False) As String

        ' Writes the 1601 lines for the store and period from a query that also takes the PIX code
        ' and bHomol. bReg1601 is set True only when rows exist, and the caller uses it to fill
        ' the 1010 placeholder.
        Dim dtReg1601 As New DataTable
        Dim sReg1601 As New Text.StringBuilder

        Try

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.Reg1601(_sDtaInicial, _sDtaFinal, _sLoja, _sCodPix, bHomol)

            If _oAdo.GenericReadSql(dtReg1601, _oComando, "REG1601", Nothing, True) Then

                If dtReg1601.Rows.Count > 0 Then

                    ' Reset to 2, for 1001 and 1010, plus the 1601 rows, so the 1990 count is
                    ' recomputed here.
                    _iLinha = 2
                    _iLinha += Convert.ToInt32(dtReg1601.Rows.Count)
                    bReg1601 = True
                    For iCont As Integer = 0 To dtReg1601.Rows.Count - 1
                        Dim drRow As DataRow = dtReg1601.Rows(iCont)
                        sReg1601.Append("|" & drRow("REG_1601").ToString & "|" _
                                            & drRow("COD_PART_IP").ToString & "|" _
                                            & drRow("COD_PART_IT").ToString & "|" _
                                            & Auxiliares.Publicas.objAUX.FormatDec(drRow("TOT_VS").ToString, 2, True) & "|" _
                                            & Auxiliares.Publicas.objAUX.FormatDec(drRow("TOT_ISS").ToString, 2, True) & "|" _
                                            & Auxiliares.Publicas.objAUX.FormatDec(drRow("TOT_OUTROS").ToString, 2, True) & "|" & vbCrLf)
                        drRow = Nothing
                    Next iCont

                End If
            End If

            If dtReg1601.Rows.Count > 0 Then
                _dtItem.Rows.Add("1601", Convert.ToInt32(dtReg1601.Rows.Count), "ZK1")
            End If

            Return sReg1601.ToString

        Catch ex As Exception
            Throw New Exception("Reg1601 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Registro 9900
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Reg9900() As String

        ' Turns the register log into the closing block. It first logs 9990 and 9999, then builds
        ' one entry per distinct ITEM with QUANTIDADE summed over all its log rows and the ID of
        ' its first row. The entries are sorted by ID and each gets a 9900 line, followed by the
        ' line for 9900 itself, the 9990 block count and the 9999 file count.
        Dim dMaster, dt9900 As New DataTable
        Dim countVlr, AllCont As Object
        Dim Buscar, DscCnt As String
        Dim sb9900 As New Text.StringBuilder

        Try

            _drow = Nothing

            ' dMaster gets the same three columns as _dtItem, so the distinct entries can be
            ' copied across.
            dMaster = DesenhaDataTable("A")

            ' These rows are logged here so that 9990 and 9999 get their own 9900 lines and are
            ' included in the file total.
            _dtItem.Rows.Add("9990", 1, "ZL")
            _dtItem.Rows.Add("9999", 1, "ZM")

            If _dtItem.Rows.Count > 0 Then
                For iCnt As Integer = 0 To _dtItem.Rows.Count - 1
                    With _dtItem
                        Dim dR As DataRow = .AsEnumerable.ElementAtOrDefault(iCnt)
                        Buscar = dR("ITEM").ToString
                        ' Compute sums every row of this code. Example: C170 logged per note with
                        ' 3, 2 and 4 gives 9.
                        countVlr = _dtItem.Compute("SUM(QUANTIDADE)", "ITEM ='" & Buscar & "' ")
                        DscCnt = dR("ID").ToString

                        _drow = dMaster.NewRow
                        _drow("ITEM") = Buscar
                        _drow("QUANTIDADE") = countVlr
                        _drow("ID") = DscCnt

                        ' Only the first row of each code is kept, so a code logged several times
                        ' still gives one 9900 line, and its ID is the one logged first.
                        If dMaster.Select("ITEM = '" & Buscar & "'").Length = 0 Then
                            dMaster.Rows.Add(_drow)
                        End If
                    End With
                Next
            End If

            ' Entries are sorted by ID text, so 'H' comes before 'H1', 'I' before 'I1' and 'ZF'
            ' before 'ZF1', which orders the registers by the keys the writers chose.
            ' CopyToDataTable throws on an empty set, but the two rows added above make sure rows
            ' exist.
            dt9900 = dMaster.Select("ID IS NOT NULL", " ID  ASC").CopyToDataTable

            ' AllCont is the sum of the counts of every logged register, 9001, 9990 and 9999
            ' included, which is every line except the 9900 lines.
            AllCont = dt9900.Compute("SUM(QUANTIDADE)", "")

            If dt9900.Rows.Count > 0 Then
                For iCnt As Integer = 0 To dt9900.Rows.Count - 1
                    With dt9900
                        Dim dR As DataRow = .Rows(iCnt)
                        sb9900.Append("|9900|" & dR("ITEM").ToString & "|" & dR("QUANTIDADE").ToString & "|" & vbCrLf)
                        dR = Nothing
                    End With
                Next
            End If

            ' With N entries there are N + 1 9900 lines, because they include this one. Block 9
            ' holds 9001, those N + 1 lines, 9990 and 9999, hence N + 4. The file total adds the N
            ' + 1 lines to AllCont. Example: N of 30 and AllCont of 500 give 31, 34 and 531.
            sb9900.Append("|9900|9900|" & Convert.ToInt32(dt9900.Rows.Count) + 1 & "|" & vbCrLf _
                          & "|9990|" & Convert.ToInt32(dt9900.Rows.Count) + 4 & "|" & vbCrLf _
                          & "|9999|" & AllCont + Convert.ToInt32(dt9900.Rows.Count) + 1 & "|")

            Reg9900 = sb9900.ToString

        Catch ex As Exception
            Throw New Exception("Reg9900 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the SAT equipment rows for the store. The return value is set to a new table first,
    ''' so when the read fails or finds nothing the caller gets that table rather than Nothing, and
    ''' RegC860 can test its row count directly.
    ''' </summary>
    Protected Function DtPsqSat() As DataTable

        Try

            DtPsqSat = New DataTable
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = Comandos_ICMS_IPI.PsqNroSat
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sLoja)
            End With

            If _oAdo.GenericReadSql(DtPsqSat, _oComando, "Psq_NroSat", Nothing, True) Then
                If DtPsqSat.Rows.Count > 0 Then
                    Return DtPsqSat
                End If
            End If

        Catch ex As Exception
            Throw New Exception("DtPsqSat -" & vbCrLf & ex.Message)
        End Try

    End Function

#End Region


    ''' <summary>
    ''' Recebe a data no formato yyyymmdd e retorna ddmmyyyy (ou mmyyyy quando sMes)
    ''' Ex: assim  20180209  vira 09022018
    ''' </summary>
    ''' <param name="sData">Data a formatar</param>
    ''' <returns>Data formatada</returns>
    ''' <remarks></remarks>
    Private Function FormataData(ByVal sData As String, Optional ByRef sMes As Boolean = False) As String
        ' Reorders a yyyymmdd string by position with Mid: '20180209' gives '09022018', and with
        ' sMes True gives '022018'. Mid tolerates short input, so a shorter or empty string gives
        ' shorter or empty output instead of an error.
        Dim sdtem As String

        Try

            If sMes Then
                sdtem = Mid(sData, 5, 2) & Mid(sData, 1, 4)
            Else
                sdtem = Mid(sData, 7, 2) & Mid(sData, 5, 2) & Mid(sData, 1, 4)
            End If
            Return sdtem
        Catch ex As Exception
            Throw New Exception("FormataData -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Creates an empty table with a fixed column layout. Option 'A' gives the ITEM, QUANTIDADE and
    ''' ID log used by _dtItem and Reg9900, and 'N' gives a note layout with text fields and Double
    ''' amounts. Any other option returns a table with no columns.
    ''' </summary>
    Protected Function DesenhaDataTable(ByRef sOpcao As String) As DataTable

        Try

            DesenhaDataTable = New DataTable

            Select Case sOpcao
                Case "A"
                    DesenhaDataTable.TableName = "Table1"
                    With DesenhaDataTable
                        .Columns.Add("ITEM", GetType(String))
                        .Columns.Add("QUANTIDADE", GetType(Integer))
                        .Columns.Add("ID", GetType(String))
                    End With
                Case "N"
                    DesenhaDataTable.TableName = "Nota"
                    With DesenhaDataTable
                        .Columns.Add("REG_C100", Type.GetType("System.String"))
                        .Columns.Add("IND_OPER", GetType(String))
                        .Columns.Add("IND_EMIT", GetType(String))
                        .Columns.Add("COD_PART", GetType(String))

                        .Columns.Add("COD_MOD", GetType(String))
                        .Columns.Add("COD_SIT", GetType(String))
                        .Columns.Add("SER", GetType(String))
                        .Columns.Add("ID_NOTA", GetType(String))
                        .Columns.Add("NUM_DOC", GetType(String))
                        .Columns.Add("CHV_NFE", GetType(String))
                        .Columns.Add("DT_DOC", GetType(String))
                        .Columns.Add("DT_E_S", GetType(String))
                        .Columns.Add("VL_DOC", Type.GetType("System.Double"))
                        .Columns.Add("IND_PGTO", GetType(String))
                        .Columns.Add("VL_DESC", Type.GetType("System.Double"))
                        .Columns.Add("VL_ABAT_NT", Type.GetType("System.Double"))
                        .Columns.Add("VL_MERC", Type.GetType("System.Double"))
                        .Columns.Add("IND_FRT", GetType(String))
                        .Columns.Add("VLR_FRT", Type.GetType("System.Double"))
                        .Columns.Add("VL_SEG", Type.GetType("System.Double"))
                        .Columns.Add("VL_OUT_DA", Type.GetType("System.Double"))

                        .Columns.Add("VL_BC_ICMS", Type.GetType("System.Double"))
                        .Columns.Add("VL_ICMS", Type.GetType("System.Double"))
                        .Columns.Add("VL_BC_ICMS_ST", Type.GetType("System.Double"))
                        .Columns.Add("VL_ICMS_ST", Type.GetType("System.Double"))
                        .Columns.Add("VL_IPI", Type.GetType("System.Double"))
                        .Columns.Add("VL_PIS", Type.GetType("System.Double"))
                        .Columns.Add("VL_COFINS", Type.GetType("System.Double"))
                        .Columns.Add("VL_PIS_ST", Type.GetType("System.Double"))
                        .Columns.Add("VL_COFINS_ST", Type.GetType("System.Double"))
                    End With
                Case Else

            End Select

        Catch ex As Exception
            Throw New Exception("DesenhaDataTable -" & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

End Class
