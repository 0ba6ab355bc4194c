' Runs a keyboard-driven pick list whose grid layout and selection behaviour depend on the
' one-letter mode in _sOpcao: movement dates ("D"), pharmacists ("F"), prescribers ("M"),
' occurrences ("O") and a fixed report menu ("R"). The caller sets _sOpcao, and for data modes
' _dtPesquisa, before showing the form, because Load draws the grid once from them. Enter or a
' double-click goes through Selecionado. It stores the first cell in _sResultado, runs a movement
' search that fills _drResultado, _strUltimo, _bf9 and _bSEsc, or opens the chosen report, and
' then closes the form. Escape closes with _bSEsc set, so callers tell a cancel from a choice by
' that flag.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports Estoque_Controlado.ClassComandos

Public Class FormBrowse
    ''' <summary>
    ''' Mode letter set by the caller; Load and Selecionado both branch on it, and an empty value
    ''' makes Selecionado return without acting.
    ''' </summary>
    Public _sOpcao As String
    ''' <summary>
    ''' Filled only in modes F and M from the first cell of the chosen row; reset to empty at the
    ''' start of each selection.
    ''' </summary>
    Public _sResultado As String 'Descricao do Browse
    ''' <summary>
    ''' Rows shown in modes D, F, M and O; the grid is bound to a copy, so edits in the grid don't
    ''' reach this table. PsqMovimentacao replaces it.
    ''' </summary>
    Public _dtPesquisa As New DataTable

    ''' <summary>
    ''' Row returned by the movement browse in PsqMovimentacao; reset to Nothing at the start of
    ''' each search, so it stays Nothing when the search finds no rows.
    ''' </summary>
    Public _drResultado As DataRow

    ''' <summary>
    ''' Set True by Sair(False) from Escape in the grid, or copied from the movement browse's _bEsc;
    ''' a normal selection leaves it unchanged.
    ''' </summary>
    Public _bSEsc As Boolean 'Escape Não selecionou nada
    ''' <summary>
    ''' Copied from the movement browse's _bSair after PsqMovimentacao; not set anywhere else in
    ''' this class.
    ''' </summary>
    Public _bf9 As Boolean
    ''' <summary>
    ''' Passed through unchanged to the movement query built in PsqMovimentacao.
    ''' </summary>
    Public _bExcluido As Boolean

    Private oMsg As FrmShowAlert
    ''' <summary>
    ''' Single column added to the grid when mode R draws the report menu.
    ''' </summary>
    Private col As New DataGridViewTextBoxColumn()
    Private _sAux As String = String.Empty
    ''' <summary>
    ''' Index of the last selected row, -1 until a selection; in mode R it is also the Relatorio
    ''' value.
    ''' </summary>
    Private iCurrenRow As Integer = -1

    Private _oAdo As New GenericSql
    Private _oComando As New GenericCommand
    ''' <summary>
    ''' Store code read once when the form is created, so later changes to ProPublicas.sCodLoja
    ''' don't affect this instance's queries.
    ''' </summary>
    Private _sLoja As String = ProPublicas.sCodLoja

    ''' <summary>
    ''' One secondary browse instance reused by every PsqMovimentacao call.
    ''' </summary>
    Private _oBrowsePrd As New FormBrowseControlados

    ''' <summary>
    ''' Handed to the movement browse before it opens and read back after, so its value carries over
    ''' between searches.
    ''' </summary>
    Public _strUltimo As EstruturaControlados.Ultimo

    Public Enum Coluna
        ID
    End Enum

    ''' <summary>
    ''' Values 0 to 8 match the order in which mode R adds menu rows, because Selecionado passes the
    ''' row index straight to Relatorios; e.g. the fifth row, Saldo, has index 4, which is
    ''' Relatorio.Saldo. Reordering either side breaks the mapping.
    ''' </summary>
    Public Enum Relatorio
        Termo
        Capa
        BMPO
        Notificacao
        Saldo
        Inventario
        SNGPC
        Livro
        Movimentacao
    End Enum

    Public Sub New()
        InitializeComponent()
        ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' Lays out DGBrowse for a mode; the parameter shadows the field of the same name. Data modes
    ''' bind a copy of _dtPesquisa and return early, leaving the grid as it was, when it has no
    ''' rows. Every column name used must exist in _dtPesquisa: a missing name yields Nothing and
    ''' the property set throws, which reaches Load's handler.
    ''' </summary>
    Protected Sub DesenhaDataTable(ByRef _sOpcao As String, Optional ByVal dtTable As DataTable = Nothing)

        Dim fontTitulo As New System.Drawing.Font(DGBrowse.Font, System.Drawing.FontStyle.Bold)
        Dim sCaracter As String = New String(CType(String.Empty, Char()))

        Try
            Select Case _sOpcao

                Case "D" 'Pesquisa Movimentacao
                    Me.DGBrowse.RowHeadersVisible = False

                    ' Switches culture for the layout; the Finally block switches it back with "V"
                    ' on every exit, including the early Exit Sub below.
                    Call objDATA.CultureChange("A"c)

                    If _dtPesquisa.Rows.Count <= 0 Then
                        Exit Sub
                    End If

                    DGBrowse.Font = fontTitulo
                    DGBrowse.Columns.Clear()
                    Me.DGBrowse.DataSource = _dtPesquisa.Copy

                    ' Hides every column so only the ones named after the loop show; the
                    ' collection is 0-based, hence i - 1.
                    For i = 1 To Me.DGBrowse.Columns.Count
                        DGBrowse.Columns(i - 1).Visible = False
                    Next

                    Me.DGBrowse.ColumnHeadersVisible = False

                    ' With headers hidden, this date is the grid's only visible content.
                    Me.DGBrowse.Columns("DTA_MOVIMENTACAO").HeaderText = ""
                    Me.DGBrowse.Columns("DTA_MOVIMENTACAO").Visible = True
                    Me.DGBrowse.Columns("DTA_MOVIMENTACAO").Width = 200
                    Me.DGBrowse.Columns("DTA_MOVIMENTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "F"

                    Call objDATA.CultureChange("A"c)

                    If _dtPesquisa.Rows.Count <= 0 Then
                        Exit Sub
                    End If

                    DGBrowse.Font = fontTitulo
                    DGBrowse.Columns.Clear()
                    Me.DGBrowse.DataSource = _dtPesquisa.Copy

                    For i = 1 To Me.DGBrowse.Columns.Count
                        DGBrowse.Columns(i - 1).Visible = False
                    Next

                    Me.DGBrowse.Columns("CRF").Visible = True
                    Me.DGBrowse.Columns("CRF").HeaderText = "CRF"
                    Me.DGBrowse.Columns("CRF").Width = 100

                    Me.DGBrowse.Columns("DSC_USUARIO_SISTEMA").Visible = True
                    Me.DGBrowse.Columns("DSC_USUARIO_SISTEMA").HeaderText = "Farmáceutico"
                    Me.DGBrowse.Columns("DSC_USUARIO_SISTEMA").Width = 250
                    Me.DGBrowse.Columns("DSC_USUARIO_SISTEMA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    Me.DGBrowse.Columns("NRO_CGCPF").Visible = True
                    Me.DGBrowse.Columns("NRO_CGCPF").HeaderText = "CPF"
                    Me.DGBrowse.Columns("NRO_CGCPF").Width = 100
                    Me.DGBrowse.Columns("NRO_CGCPF").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "M"

                    Call objDATA.CultureChange("A"c)

                    If _dtPesquisa.Rows.Count <= 0 Then
                        Exit Sub
                    End If

                    DGBrowse.Font = fontTitulo
                    DGBrowse.Columns.Clear()
                    Me.DGBrowse.DataSource = _dtPesquisa.Copy

                    For i = 1 To Me.DGBrowse.Columns.Count
                        DGBrowse.Columns(i - 1).Visible = False
                    Next

                    Me.DGBrowse.Columns("CR").Visible = True
                    Me.DGBrowse.Columns("CR").HeaderText = "CR"
                    Me.DGBrowse.Columns("CR").Width = 50
                    Me.DGBrowse.Columns("CR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    Me.DGBrowse.Columns("PRESCRITOR").Visible = True
                    Me.DGBrowse.Columns("PRESCRITOR").HeaderText = "Médico"
                    Me.DGBrowse.Columns("PRESCRITOR").Width = 200
                    Me.DGBrowse.Columns("PRESCRITOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    Me.DGBrowse.Columns("ESPECIALIDADE").Visible = True
                    Me.DGBrowse.Columns("ESPECIALIDADE").HeaderText = "Especialidade"
                    Me.DGBrowse.Columns("ESPECIALIDADE").Width = 200
                    Me.DGBrowse.Columns("ESPECIALIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    Me.DGBrowse.Columns("ORGAO").Visible = True
                    Me.DGBrowse.Columns("ORGAO").HeaderText = "Órgão"
                    Me.DGBrowse.Columns("ORGAO").Width = 80
                    Me.DGBrowse.Columns("ORGAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                Case "O"

                    If _dtPesquisa.Rows.Count <= 0 Then
                        Exit Sub
                    End If

                    DGBrowse.RowHeadersVisible = False
                    DGBrowse.MultiSelect = False
                    DGBrowse.ScrollBars = ScrollBars.Both
                    DGBrowse.Font = fontTitulo
                    DGBrowse.Columns.Clear()
                    Me.DGBrowse.DataSource = _dtPesquisa.Copy

                    ' Unlike D, F and M, this mode hides no columns first, so any other columns of
                    ' _dtPesquisa stay visible; DTA_OCORRENCIA is hidden and DATA is shown under
                    ' the same header.
                    Me.DGBrowse.Columns("DTA_OCORRENCIA").HeaderText = "DATA"
                    Me.DGBrowse.Columns("DTA_OCORRENCIA").Visible = False
                    Me.DGBrowse.Columns("DTA_OCORRENCIA").Width = 80
                    Me.DGBrowse.Columns("DTA_OCORRENCIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    Me.DGBrowse.Columns("DATA").HeaderText = "DATA"
                    Me.DGBrowse.Columns("DATA").Visible = True
                    Me.DGBrowse.Columns("DATA").Width = 80
                    Me.DGBrowse.Columns("DATA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    Me.DGBrowse.Columns("DSC_OCORRENCIA").HeaderText = "DESCRIÇÃO"
                    Me.DGBrowse.Columns("DSC_OCORRENCIA").Visible = True
                    Me.DGBrowse.Columns("DSC_OCORRENCIA").Width = 350
                    Me.DGBrowse.Columns("DSC_OCORRENCIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    Me.DGBrowse.Columns("COD_USUARIO").HeaderText = "USUÁRIO"
                    Me.DGBrowse.Columns("COD_USUARIO").Visible = True
                    Me.DGBrowse.Columns("COD_USUARIO").Width = 80
                    Me.DGBrowse.Columns("COD_USUARIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "R"

                    ' Builds a fixed menu with no data source, so this mode ignores _dtPesquisa.
                    Me.DGBrowse.DefaultCellStyle.Font = New Font("Arial", 12, FontStyle.Bold)
                    col.HeaderText = String.Empty
                    col.Name = "Relatorios"
                    Me.DGBrowse.Columns.Add(col)
                    Me.DGBrowse.ColumnHeadersVisible = False
                    Me.DGBrowse.RowHeadersVisible = False

                    Me.DGBrowse.Columns("Relatorios").Width = 210
                    Me.DGBrowse.Columns("Relatorios").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    ' Row order must stay in step with the Relatorio enum.
                    Me.DGBrowse.Rows.Add("Termo")
                    Me.DGBrowse.Rows.Add("Capa")
                    Me.DGBrowse.Rows.Add("BMPO")
                    Me.DGBrowse.Rows.Add("Notificação-Receita")
                    Me.DGBrowse.Rows.Add("Saldo")
                    Me.DGBrowse.Rows.Add("Inventário SNGPC")
                    Me.DGBrowse.Rows.Add("Arquivo SNGPC")
                    Me.DGBrowse.Rows.Add("Livro")
                    Me.DGBrowse.Rows.Add("Movimentação")

            End Select

        Catch ex As Exception
            ' Rethrown as is; Load wraps it with its own name.
            Throw ex
        Finally
            Call objDATA.CultureChange("V"c)
        End Try
    End Sub

    Private Sub FormBrowse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Draws once from the fields set before showing; later changes to _dtPesquisa need
            ' another DesenhaDataTable call to appear.
            Call DesenhaDataTable(_sOpcao)

        Catch ex As Exception
            Throw New Exception("FormBrowse_Load -" & ControlChars.NewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Queries movements for sData in this store. With bPage False the user picks one in the
    ''' secondary browse and the result and exit flags are copied into fields, and the returned
    ''' table is empty. With bPage True the rows are kept in _dtPesquisa and returned. A failed read
    ''' or no rows also returns an empty table.
    ''' </summary>
    Public Function PsqMovimentacao(ByRef sData As String, Optional ByVal bPage As Boolean = False) As DataTable

        Dim _dtTbl As New DataTable
        Dim dtAux As New DataTable

        Try

            ' Resetting first means an empty or failed search leaves no stale rows or selection
            ' behind.
            _dtPesquisa = New DataTable
            _dtTbl = New DataTable
            _drResultado = Nothing

            _oComando = New GenericCommand
            ' Uses the shared connection held by GenericCommand rather than opening one here.
            _oComando.Connection = GenericCommand.GenericConnection

            ' Only the date, store and _bExcluido vary between calls; the other arguments are
            ' fixed.
            _oComando.CommandText = ClassComandos.ListaMovimentacao(sData, _sLoja, String.Empty, String.Empty, -1, String.Empty, _bExcluido)

            If Me._oAdo.GenericReadSql(_dtTbl, Me._oComando, "Movimentacao", Nothing, True) Then
                If _dtTbl.Rows.Count > 0 Then
                    If Not bPage Then
                        ' _strUltimo goes in before BrowseTable and is read back after it, so
                        ' whatever the browse updates is kept for the next call.
                        _oBrowsePrd._strUltimo = _strUltimo
                        _drResultado = _oBrowsePrd.BrowseTable(_dtTbl)
                        _strUltimo = _oBrowsePrd._strUltimo
                        _bf9 = _oBrowsePrd._bSair
                        _bSEsc = _oBrowsePrd._bEsc
                    Else
                        _dtPesquisa = _dtTbl.Copy()
                        dtAux = _dtTbl
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("PsqMovimentacao -" & ControlChars.NewLine & ex.Message)
        End Try

        Return dtAux

    End Function

    ''' <summary>
    ''' Opens the report flow for a Relatorio value, mostly by showing another form modally. Helper
    ''' forms are created up front so Finally can dispose them whichever branch ran; oData is
    ''' disposed inside its branch. A value outside the enum does nothing.
    ''' </summary>
    Protected Sub Relatorios(ByVal escolha As Integer)

        Dim oMtz As New FormRelTermo
        Dim oBMPO As New FormBMPO
        Dim oLvr As New FormLivro
        Dim oRlt As New RelatNotificao
        Dim oSld As New FormSaldo
        Dim oData As FormData
        Dim oXml As Gerar_XML

        Dim oInvent As New Almevik.FormDat002

        Dim oData2 As New FormDat003

        Dim strCapaLivro As New FormRelatorio

        Try

            Select Case escolha

                Case Relatorio.Termo
                    ' "0" and "1" select the two uses of FormRelTermo; "1" is also used for the
                    ' cover offered in the Livro branch.
                    oMtz._opcao = "0"

                    oMtz.ShowDialog(Me)

                Case Relatorio.Capa
                    oMtz._opcao = "1"

                    oMtz.ShowDialog(Me)

                Case Relatorio.BMPO

                    oBMPO.ShowDialog(Me)

                Case Relatorio.Notificacao

                    oLvr.ShowDialog(Me)

                    ' Needs a book or a list from FormLivro; with neither, the browse closes
                    ' through Sair(True), so it is not flagged as an Escape.
                    If Not String.IsNullOrEmpty(oLvr._sLivro) OrElse Not String.IsNullOrEmpty(oLvr._sLista) Then

                        oRlt.sLivro = oLvr._sLivro
                        oRlt._sLista = oLvr._sLista.Trim()
                        oData2.ShowDialog(Me)
                        ' Without a start date the report is not shown; Return still runs the
                        ' Finally disposals, and Selecionado then closes the browse.
                        If oData2.sDtaInicio <> String.Empty Then
                            oRlt.sData = objDATA.CToS(oData2.sDtaInicio)
                            oRlt.ShowDialog(Me)
                        Else
                            MessageBox.Show("Informe o Período !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return
                        End If
                    Else
                        Call Me.Sair(True)
                    End If

                Case Relatorio.Saldo
                    oSld.ShowDialog(Me)

                Case Relatorio.Inventario

                    oData = New FormData
                    ' Prefilled with today's date; the text is converted with CToS before it
                    ' reaches the XML generator.
                    oData.TEditDataInformada.Text = objDATA.DToC(Now)
                    oData.LabelData.Text = "Data do Inventário"
                    If oData.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        oXml = New Gerar_XML(Me)
                        oXml._opcao = "I"
                        oXml._sDataInicio = objDATA.CToS(oData.TEditDataInformada.Text)
                        oXml.Main()
                    End If
                    oData.Dispose()
                    oData = Nothing

                Case Relatorio.SNGPC

                    oInvent.ShowDialog(Me)

                    ' The SNGPC file is generated only when FormDat002 reports _bF9 False, using
                    ' the start and end dates it collected.
                    If Not oInvent._bF9 Then
                        oXml = New Gerar_XML(Me)

                        oXml._sDataInicio = oInvent.sDtInicio
                        oXml._sDataFim = oInvent.sDtFinal
                        oXml._opcao = "S"
                        oXml.Main()
                    End If

                Case Relatorio.Livro
                    strCapaLivro._sTipo = "L"

                    strCapaLivro.ShowDialog(Me)

                    ' Button2 makes No the default, so pressing Enter skips the cover.
                    If MessageBox.Show(Me, "Imprime Capa?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        oMtz = New FormRelTermo
                        oMtz._opcao = "1"

                        oMtz.ShowDialog(Me)
                    End If
                Case Relatorio.Movimentacao

                    strCapaLivro._sTipo = "M"

                    strCapaLivro.ShowDialog(Me)

            End Select

        Catch ex As Exception
            Throw New Exception("Relatorios -" & ControlChars.NewLine & ex.Message)
        Finally
            oMtz.Dispose()
            oBMPO.Dispose()
            oLvr.Dispose()
            oRlt.Dispose()
            oSld.Dispose()
            oInvent.Dispose()
            oData2.Dispose()
            strCapaLivro.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form; False marks the close as an Escape through _bSEsc, while True leaves the
    ''' flag untouched.
    ''' </summary>
    Protected Sub Sair(ByRef bf9 As Boolean)

        Try
            If Not bf9 Then
                _bSEsc = True
            End If
            Me.Close()

        Catch ex As Exception
            Throw New Exception("Sair -" & ControlChars.NewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Acts on the current row for the active mode, then closes the form; it returns without
    ''' closing when no mode is set or no row is current. Cells(0) is the first column of the bound
    ''' table, which in modes D, F and M may be a hidden column rather than the one on screen.
    ''' </summary>
    Private Sub Selecionado()

        _sAux = String.Empty
        _sResultado = String.Empty
        If String.IsNullOrEmpty(_sOpcao) Then
            Exit Sub
        End If

        If DGBrowse.CurrentRow Is Nothing Then
            Exit Sub
        End If

        iCurrenRow = DGBrowse.CurrentRow.Index
        Dim theRow As DataGridViewRow = DGBrowse.Rows(iCurrenRow)

        Select Case _sOpcao

            Case "D"
                ' The date from the row is converted with CToS before the search; an empty result
                ' only shortens the wait message.
                _sAux = objDATA.CToS(theRow.Cells(0).Value.ToString)

                Try
                    ' The wait message is closed in Finally so it disappears even when the search
                    ' throws.
                    Call IniciaShow(oMsg, "Verificando Movimentações" & If(_sAux <> String.Empty, " dia " & theRow.Cells(0).Value.ToString(), "") & " !", Me, 0, True)

                    ' Return value is ignored; with bPage False the outcome arrives through the
                    ' fields PsqMovimentacao sets.
                    Call PsqMovimentacao(_sAux)

                Finally
                    Call FechaShowAndNull(oMsg)
                End Try


            Case "F"
                _sResultado = theRow.Cells(0).Value.ToString

            Case "M"
                _sResultado = theRow.Cells(0).Value.ToString

            Case "R"
                ' Row index used as the Relatorio value.
                Call Relatorios(iCurrenRow)


        End Select

        ' Closing with True keeps _bSEsc as it is, so a selection reads as a cancel only if the
        ' movement browse set it.
        Call Me.Sair(True)
        theRow = Nothing
    End Sub

    Protected Sub DGBrowse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGBrowse.KeyDown

        Try
            ' KeyData includes modifiers, so only a bare Enter or Escape matches.
            Select Case e.KeyData

                Case Keys.Return
                    Call Me.Selecionado()

                Case Keys.Escape

                    ' Sets Cancel before closing so a caller using ShowDialog sees the cancel as
                    ' well as the flag.
                    DialogResult = Windows.Forms.DialogResult.Cancel

                    Call Me.Sair(False)

            End Select
        Catch ex As Exception
            Throw New Exception("DGBrowse_KeyDown -" & ControlChars.NewLine & ex.Message)
        End Try

    End Sub

    Private Sub FormBrowse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try

            ' F9 and F12 close the browse only in mode O, without flagging an Escape.
            If _sOpcao <> "O" Then Exit Sub

            Select Case e.KeyValue
                Case Keys.F9, Keys.F12
                    Call Me.Sair(True)

            End Select

        Catch ex As Exception
            ' Errors here are swallowed rather than wrapped like the other handlers.
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Double-click takes the same path as Enter.
    ''' </summary>
    Private Sub DGBrowse_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGBrowse.CellDoubleClick
        Call Me.Selecionado()
    End Sub

End Class
