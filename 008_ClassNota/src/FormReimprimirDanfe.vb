' Lists issued electronic invoices in a read-only grid and lets the user open each one's XML or
' PDF file by clicking its key. Load either draws a caller-supplied table through
' DesenharComDados, or queries the database through BuscarNotasEmitidas, loads the web-service
' settings through BuscarDadosCfg and then draws through Desenhar. Desenhar needs both _dtDados
' and _strCfg filled first. Both drawing paths put file paths and availability flags in hidden
' columns, and VisualizarArquivos reads them when a link cell is clicked or Enter is pressed.
' FormClosing blocks closing unless _bClose is set, which happens in F9Button_Click or when the
' query finds nothing.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares.Formularios
Imports Auxiliares.Auxiliar
Imports System.Data.SqlClient
Imports Almevik
Imports Almevik.ProPublicas
Imports System.IO
Imports System.ComponentModel
Imports clsInvoicy
Imports clsInvoicy.WS
Imports Auxiliares

Public Class FormReimprimirDanfe

    ''' <summary>
    ''' Created in Load and used by VisualizarArquivos to show the XML/PDF choice.
    ''' </summary>
    Private _oMsg As SMessages
    ''' <summary>
    ''' Gate read by FormClosing: while False, every close request, including the title-bar button,
    ''' is cancelled.
    ''' </summary>
    Private _bClose As Boolean = False
    ''' <summary>
    ''' Query result filled by BuscarNotasEmitidas and read row by row in Desenhar.
    ''' </summary>
    Private _dtDados As DataTable
    ''' <summary>
    ''' Settings filled by BuscarDadosCfg; Desenhar takes the folder of the XML and PDF files from
    ''' its sPathXMLPDF.
    ''' </summary>
    Private _strCfg As WS.WSCfg

    ''' <summary>
    ''' When a caller fills this with at least one row before the form loads, the database query is
    ''' skipped and these rows are shown instead; the table must have the columns read in
    ''' DesenharComDados.
    ''' </summary>
    Public dtNFes As DataTable
    Public _sTerminal As String

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Reimprimir Danfe"
        ' Makes the designer size the smallest allowed, so the later resize in DesenharComDados
        ' can grow the form but not shrink it below this.
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False

        ' Only the form's direct children are visited: labels stay pinned to the left and text
        ' boxes stretch with the form's width; other control types keep their designer anchors.
        For Each oControl As Control In Me.Controls
            oControl.GetType.ToString()
            If oControl.GetType = GetType(Label) Then
                DirectCast(oControl, Label).Anchor = AnchorStyles.Left
            ElseIf oControl.GetType = GetType(TextBox) Then
                DirectCast(oControl, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            End If
        Next

        ' The grid stretches in both directions, while each border label below stretches along its
        ' own edge only.
        Me.dgvDados.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or
                             AnchorStyles.Top Or AnchorStyles.Bottom

        Me.lblTopLine.Anchor = AnchorStyles.Left Or
                               AnchorStyles.Top Or
                               AnchorStyles.Right
        Me.lblLeftLine.Anchor = AnchorStyles.Left Or
                                AnchorStyles.Top Or
                                AnchorStyles.Bottom

        Me.lblRightLine.Anchor = AnchorStyles.Top Or
                                 AnchorStyles.Right Or
                                 AnchorStyles.Bottom

        Me.lblMiddleLineBottom.Anchor = AnchorStyles.Left Or
                                        AnchorStyles.Right Or
                                        AnchorStyles.Bottom
        Me.lblBottomLine.Anchor = AnchorStyles.Bottom Or
                                  AnchorStyles.Left Or
                                  AnchorStyles.Right

        ' With neither Left nor Right set, the button stays at the bottom and keeps its position
        ' relative to the form's horizontal center.
        Me.F9Button.Anchor = AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' Resets _strCfg to defaults and then fills it from the configuration section with the "R"
    ''' argument; returns False and shows the error if either call throws.
    ''' </summary>
    Function BuscarDadosCfg() As Boolean

        Dim oRet As Boolean = False

        Try

            DefaultDadosWS(_strCfg)
            BuscarDadosWS(Me, _strCfg, _sSecaoCfg, TipoConexao.Web, "R")

            oRet = True

        Catch ex As Exception

            oRet = False
            MessageBox.Show(Me, ex.Message, "Erro BuscarDadosCfg", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Return oRet
    End Function


    ''' <summary>
    ''' Loads the issued invoices of the current store into _dtDados and returns True only when the
    ''' read succeeds and gives at least one row; a False result makes Load close the form.
    ''' </summary>
    Function BuscarNotasEmitidas() As Boolean
        Dim oRet As Boolean
        Dim oADOSeven As New GenericSql
        Dim oSrv As Util.Server
        Dim oComm As New GenericCommand
        Dim cnNetPdv As New SqlConnection
        Dim oShow As FrmShowAlert = Nothing

        oRet = False

        Try

            ' The progress alert opened here is closed in Finally, so it goes away on success, on
            ' an empty result and on an exception alike.
            Auxiliares.Auxiliar.IniciaShow(oShow, "Consultando Informações das NFes", Me)

            ' The query runs only when this check returns True, on the connection it hands back in
            ' cnNetPdv; otherwise the method returns False.
            If ProPublicas.VerDadosInicial(Me, oSrv, cnNetPdv) Then

                oComm.Connection = cnNetPdv

                oComm.CommandText = ClassComando.SelectNotaEmitidas(0, 180, ProPublicas.sCodLoja)

                _dtDados = New DataTable

                oRet = oADOSeven.GenericReadSql(_dtDados, oComm, "TB_NOTAS_EMITIDAS") AndAlso _dtDados.Rows.Count > 0


            End If
        Catch ex As Exception

            oRet = False
            MessageBox.Show(Me, ex.Message, "Erro BuscarNotasEmitidas", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            Auxiliares.Auxiliar.FechaShow(oShow)

        End Try

        Return oRet
    End Function

    ''' <summary>
    ''' Rebuilds the grid from _dtDados, working out each invoice's file paths from the configured
    ''' folder and checking on disk whether each file exists.
    ''' </summary>
    Private Sub Desenhar()

        Me.dgvDados.Columns.Clear()
        Me.dgvDados.Rows.Clear()

        ' AllowUserToAddRows is switched off before dRowCount is read, so no blank entry row is
        ' counted or drawn.
        Me.dgvDados.RowHeadersVisible = False
        Me.dgvDados.AllowUserToAddRows = False
        Me.dgvDados.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvDados.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.dgvDados.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvDados.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvDados.ReadOnly = True

        Me.dgvDados.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.dgvDados.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        ' Read after Columns.Clear, which also removes every row, so this is 0 and the loops below
        ' cover all rows of _dtDados; with 3 rows iRow runs 0 to 2.
        Dim dRowCount As Integer
        dRowCount = Me.dgvDados.Rows.Count

        Me.dgvDados.Columns.Add("dta_emissao", "Dt Emissao")
        Me.dgvDados.Columns.Add("nro_nota", "Nr Nota")
        Me.dgvDados.Columns.Add("dsc_fantasia_trans", "Destinatário")
        ' The link column is added without a name and then named by position: it is the fourth
        ' column, index 3.
        Me.dgvDados.Columns.Add(New DataGridViewLinkColumn)
        Me.dgvDados.Columns.Add("flg_xml", "XML")
        Me.dgvDados.Columns.Add("flg_pdf", "PDF")
        Me.dgvDados.Columns.Add("file_xml", "PDF")
        Me.dgvDados.Columns.Add("file_pdf", "PDF")

        Me.dgvDados.Columns(3).Name = "key_eletronica"
        Me.dgvDados.Columns(3).HeaderText = "Chave"

        Me.dgvDados.Columns(3).Width = 285
        Me.dgvDados.Columns("dta_emissao").Width = 88
        Me.dgvDados.Columns("nro_nota").Width = 78
        Me.dgvDados.Columns("dsc_fantasia_trans").Width = 245
        Me.dgvDados.Columns("dsc_fantasia_trans").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        ' The flags and paths are hidden but kept, because VisualizarArquivos reads them from the
        ' selected row.
        Me.dgvDados.Columns("flg_xml").Visible = False
        Me.dgvDados.Columns("flg_pdf").Visible = False
        Me.dgvDados.Columns("file_xml").Visible = False
        Me.dgvDados.Columns("file_pdf").Visible = False

        ' All rows are added first so that the second loop can address each one by index.
        For iRow As Integer = 0 To (Me._dtDados.Rows.Count - 1 - dRowCount)
            Me.dgvDados.Rows.Add()
        Next

        Dim sChave As String

        For iRow As Integer = 0 To (Me._dtDados.Rows.Count - 1 - dRowCount)

            sChave = Me._dtDados.Rows(iRow).Item("key_eletronica").ToString()

            Me.dgvDados.Rows(iRow).Cells("dta_emissao").Value = Auxiliares.Publicas.objDATA.DToC(CDate(Me._dtDados.Rows(iRow).Item("dta_emissao")))
            Me.dgvDados.Rows(iRow).Cells("nro_nota").Value = Me._dtDados.Rows(iRow).Item("nro_nota").ToString()
            Me.dgvDados.Rows(iRow).Cells("dsc_fantasia_trans").Value = Me._dtDados.Rows(iRow).Item("dsc_fantasia_trans").ToString()
            ' For a key "K" and folder D, the paths are D\K-nfeProc.xml and D\K.pdf; the key is
            ' trimmed so padding in the database column does not end up in the file name.
            Me.dgvDados.Rows(iRow).Cells("file_xml").Value = System.IO.Path.Combine(Me._strCfg.sPathXMLPDF, sChave.Trim() & "-nfeProc.xml")
            Me.dgvDados.Rows(iRow).Cells("file_pdf").Value = System.IO.Path.Combine(Me._strCfg.sPathXMLPDF, sChave.Trim() & ".pdf")
            ' These flags decide which buttons VisualizarArquivos offers, and they reflect the
            ' files present when the grid was drawn.
            Me.dgvDados.Rows(iRow).Cells("flg_xml").Value = System.IO.File.Exists(dgvDados.Rows(iRow).Cells("file_xml").Value)
            Me.dgvDados.Rows(iRow).Cells("flg_pdf").Value = System.IO.File.Exists(dgvDados.Rows(iRow).Cells("file_pdf").Value)

            ' The link column's own cell takes the key (a new cell set in its place is inserted by
            ' Mono, which shifts the row's later cells); TrackVisitedState marks keys already opened.
            CType(Me.dgvDados.Rows(iRow).Cells("key_eletronica"), DataGridViewLinkCell).TrackVisitedState = True

            Me.dgvDados.Rows(iRow).Cells("key_eletronica").Value = Me._dtDados.Rows(iRow).Item("key_eletronica").ToString()

        Next

    End Sub

    ''' <summary>
    ''' Draws the caller-supplied table, which carries its own file paths and amount, and then
    ''' resizes the grid and form so all visible columns fit without horizontal scrolling.
    ''' </summary>
    Private Sub DesenharComDados(ByVal pdtNFes As DataTable)

        ' Saved so the anchors can be restored after the temporary Top|Left anchoring below.
        Dim oAnchors As AnchorStyles = dgvDados.Anchor

        Me.dgvDados.Columns.Clear()
        Me.dgvDados.Rows.Clear()

        Me.dgvDados.RowHeadersVisible = False
        Me.dgvDados.AllowUserToAddRows = False
        Me.dgvDados.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvDados.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.dgvDados.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvDados.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvDados.ReadOnly = True

        Me.dgvDados.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.dgvDados.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        Dim dRowCount As Integer
        dRowCount = Me.dgvDados.Rows.Count

        Me.dgvDados.Columns.Add("dta_emissao", "Dt Emissao")
        Me.dgvDados.Columns.Add("nro_nota", "Nr Nota")
        Me.dgvDados.Columns.Add("dsc_razao", "Destinatário")
        Me.dgvDados.Columns.Add("vlr_nota", "Valor")
        ' The added value column pushes the link column to index 4 here, unlike in Desenhar.
        Me.dgvDados.Columns.Add(New DataGridViewLinkColumn)
        Me.dgvDados.Columns.Add("flg_xml", "XML")
        Me.dgvDados.Columns.Add("flg_pdf", "PDF")
        Me.dgvDados.Columns.Add("file_xml", "PDF")
        Me.dgvDados.Columns.Add("file_pdf", "PDF")

        Me.dgvDados.Columns(4).Name = "key_eletronica"
        Me.dgvDados.Columns(4).HeaderText = "Chave"

        Me.dgvDados.Columns(4).Width = 285

        Me.dgvDados.Columns("dta_emissao").Width = 88
        Me.dgvDados.Columns("nro_nota").Width = 78
        Me.dgvDados.Columns("dsc_razao").Width = 245
        Me.dgvDados.Columns("dsc_razao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Me.dgvDados.Columns("vlr_nota").Width = 78
        Me.dgvDados.Columns("vlr_nota").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.dgvDados.Columns("flg_xml").Visible = False
        Me.dgvDados.Columns("flg_pdf").Visible = False
        Me.dgvDados.Columns("file_xml").Visible = False
        Me.dgvDados.Columns("file_pdf").Visible = False

        For iRow As Integer = 0 To (pdtNFes.Rows.Count - 1 - dRowCount)
            Me.dgvDados.Rows.Add()
        Next

        For iRow As Integer = 0 To (pdtNFes.Rows.Count - 1 - dRowCount)

            Dim sChave As String

            sChave = pdtNFes.Rows(iRow).Item("key_eletronica").ToString()

            Me.dgvDados.Rows(iRow).Cells("dta_emissao").Value = Auxiliares.Publicas.objDATA.DToC(CDate(pdtNFes.Rows(iRow).Item("dta_emissao")))
            Me.dgvDados.Rows(iRow).Cells("nro_nota").Value = pdtNFes.Rows(iRow).Item("nro_nota").ToString()
            Me.dgvDados.Rows(iRow).Cells("dsc_razao").Value = pdtNFes.Rows(iRow).Item("dsc_razao").ToString()
            Me.dgvDados.Rows(iRow).Cells("vlr_nota").Value = Auxiliares.Publicas.objAUX.FormatDec(pdtNFes.Rows(iRow).Item("vlr_nota").ToString(), 2, True)
            ' Unlike Desenhar, the paths come straight from the table, and a flag is True whenever
            ' its path is non-empty, without checking that the file exists.
            Me.dgvDados.Rows(iRow).Cells("file_xml").Value = pdtNFes.Rows(iRow).Item("path_xml").ToString()
            Me.dgvDados.Rows(iRow).Cells("file_pdf").Value = pdtNFes.Rows(iRow).Item("path_pdf").ToString()
            Me.dgvDados.Rows(iRow).Cells("flg_xml").Value = (Me.dgvDados.Rows(iRow).Cells("file_xml").Value <> String.Empty)
            Me.dgvDados.Rows(iRow).Cells("flg_pdf").Value = (Me.dgvDados.Rows(iRow).Cells("file_pdf").Value <> String.Empty)

            CType(Me.dgvDados.Rows(iRow).Cells("key_eletronica"), DataGridViewLinkCell).TrackVisitedState = True

            Me.dgvDados.Rows(iRow).Cells("key_eletronica").Value = pdtNFes.Rows(iRow).Item("key_eletronica").ToString()

        Next

        ' Counts the visible columns: date, number, recipient, value and key, so 5.
        Dim iColumnCount As Integer = dgvDados.Columns.Cast(Of DataGridViewColumn).Count(Function(c) c.Visible)

        ' Half of the row-header width spread over the visible columns; with a 40-pixel row header
        ' and 5 columns this is 40 / 5 / 2 = 4.
        Dim iVerticalBorderWitdh As Decimal = (dgvDados.RowHeadersWidth / iColumnCount) / 2
        ' From here on the variable is reused for the vertical scroll bar's width, which stays 0
        ' unless the grid shows one.
        iColumnCount = 0

        For Each oControl As VScrollBar In dgvDados.Controls.OfType(Of VScrollBar)

            If oControl.Visible = True Then
                iColumnCount = SystemInformation.VerticalScrollBarWidth
            End If
        Next

        ' Anchoring only Top and Left keeps the form resize below from stretching the grid again
        ' after its width is set.
        Me.dgvDados.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        ' With the widths set above, the visible columns add up to 88 + 78 + 245 + 78 + 285 = 774;
        ' without a scroll bar and with a border share of 4, the grid becomes 774 + 0 + 4 + 2 =
        ' 780 pixels wide.
        Me.dgvDados.Width = dgvDados.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Sum(Function(c) c.Width) + iColumnCount + iVerticalBorderWitdh + 2

        ' The form's client width gives the grid the same margin on the right as on the left; the
        ' height is left as is.
        Me.ClientSize = New Size(Me.dgvDados.Width + (Me.dgvDados.Left * 2), Me.ClientSize.Height)

        Me.dgvDados.Anchor = oAnchors

        ' Centering comes last so it uses the final size.
        Me.CenterToScreen()

    End Sub

    ''' <summary>
    ''' Cancels every close request while _bClose is False.
    ''' </summary>
    Private Sub FormReimprimirDanfe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        If Not _bClose Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' dtNFes takes precedence: when it has rows, no query is run and _bClose keeps its initial
    ''' False, so only F9 closes the form.
    ''' </summary>
    Private Sub FormReimprimirDanfe_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        _oMsg = New SMessages

        If Me.dtNFes IsNot Nothing AndAlso Me.dtNFes.Rows.Count > 0 Then
            DesenharComDados(Me.dtNFes)
            Exit Sub
        End If

        ' When the query fails or returns no rows, _bClose is set first so that FormClosing lets
        ' the Close through.
        If Not BuscarNotasEmitidas() Then
            _bClose = True
            Me.Close()
            Exit Sub
        End If


        _bClose = False

        ' The configuration must be loaded before Desenhar, which builds file paths from _strCfg.
        BuscarDadosCfg()
        Desenhar()

    End Sub

    ''' <summary>
    ''' Offers a choice between the XML and PDF files of the given grid row and opens the chosen
    ''' one; when neither flag is set, no dialog is shown.
    ''' </summary>
    Private Sub VisualizarArquivos(ByVal iRow As Integer)

        Dim oResp As DialogResult = DialogResult.None
        Dim sAcoesToString As String = ""
        Dim SAtitude As String = ""

        ' Two parallel lists are built, result names and captions, one pair per available file:
        ' with both files present they become "Yes;OK;Cancel" and "XML;PDF;Cancelar".
        If Me.dgvDados.Rows(iRow).Cells("flg_xml").Value Then
            sAcoesToString &= "Yes;"
            SAtitude &= "XML;"
        End If

        If Me.dgvDados.Rows(iRow).Cells("flg_pdf").Value Then
            sAcoesToString &= "OK;"
            SAtitude &= "PDF;"
        End If

        If Not String.IsNullOrEmpty(sAcoesToString) Then

            sAcoesToString &= "Cancel"
            SAtitude &= "Cancelar"
            ' Cancel is passed as the default result; only Yes opens the XML and only OK opens the
            ' PDF, and any other answer opens nothing.
            oResp = _oMsg.SvMsgBox("Atenção", "Escolha a Opção Desejada", MessageBoxIcon.Question, sAcoesToString, SAtitude, Me, DialogResult.Cancel)

            If oResp = DialogResult.Yes Then
                clsInvoicy.AbrirArquivosNFe(Me.dgvDados.Rows(iRow).Cells("file_xml").Value)
            ElseIf oResp = DialogResult.OK Then
                clsInvoicy.AbrirArquivosNFe(Me.dgvDados.Rows(iRow).Cells("file_pdf").Value)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Because the constructor sets KeyPreview, the form sees keys before the focused control; any
    ''' key pressed with Shift, Ctrl or Alt is ignored.
    ''' </summary>
    Private Sub FormReimprimirDanfe_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        If CInt(e.Modifiers) <> 0 Then Return

        Select Case e.KeyValue

            Case Keys.Enter
                e.Handled = True
                ' Enter acts like a click on the current cell, so it opens the file choice only
                ' when that cell is in the link column.
                dgvDados_CellContentClick(sender, New DataGridViewCellEventArgs(Me.dgvDados.CurrentCell.ColumnIndex, Me.dgvDados.CurrentCell.RowIndex))
            ' F9 has the same effect as clicking the button.
            Case Keys.F9
                Me.F9Button_Click(sender, New EventArgs)
            Case Else
        End Select

    End Sub

    Private Sub dgvDados_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDados.CellContentClick

        If e Is Nothing Then Return
        ' Header clicks come with index -1 and are ignored.
        If (e.ColumnIndex < 0) OrElse (e.RowIndex < 0) Then Return

        ' Only the key column is a link column, so clicks on any other column do nothing.
        If Me.dgvDados.Columns(e.ColumnIndex).GetType = GetType(DataGridViewLinkColumn) Then
            VisualizarArquivos(e.RowIndex)
        End If

    End Sub

    ''' <summary>
    ''' The button is disabled before closing so a second click or F9 press cannot run this again;
    ''' if Close throws, the error is shown and the button is enabled again.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            If Me.F9Button.Enabled Then

                Me.F9Button.Enabled = False

                ' Must be set before Close, or FormClosing would cancel it.
                _bClose = True
                Me.Close()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
        End Try

    End Sub

End Class
