' Shows a modal grid of controlled-stock movements and returns the detail row for the one the user
' picks. BrowseTable binds a copy of the caller's table, hides every column, then shows and labels
' a fixed set by name, reselects the row remembered in _strUltimo, and blocks in ShowDialog,
' during which the Load handler sizes grid and form to the visible columns. Enter runs PsqProduto,
' which reads the current row by the positions in Colunas, stores its key in _strUltimo, queries
' the database into _drProduto and closes the form, so BrowseTable returns that row. Escape clears
' the remembered key, and BrowseTable returns Nothing.
Imports Auxiliares.Publicas

''' <summary>
''' FORMBROWSECONTROLADO
''' </summary>
Public Class FormBrowseControlados
    ''' <summary>
    ''' INDICES DO GRID 
    ''' </summary>
    Enum Colunas
        ''' <summary>
        ''' These are positions, not names: PsqProduto reads cells by these indexes, so they hold
        ''' only while the bound table's columns come in this order (LOJA = 9 is the tenth column,
        ''' hidden or not).
        ''' </summary>
        INDICE = 0
        MOVIMENTACAO
        COD_PRODUTO
        NRO_CONTROLADO
        DSC_PRODUTO
        DATA
        FLG
        TIPO
        ISEQFIS
        LOJA
        LOTE

    End Enum
    ''' <summary>
    ''' DR
    ''' </summary>
    Public _drProduto As DataRow = Nothing

    ''' <summary>
    ''' BOOLEANO DE SAIDA
    ''' </summary>
    Public _bSair As Boolean = False

    ''' <summary>
    ''' BOOLEANO ESC
    ''' </summary>
    Public _bEsc As Boolean = False

    ''' <summary>
    ''' ULTIMO
    ''' </summary>
    Public _strUltimo As New EstruturaControlados.Ultimo
    ''' <summary>
    ''' ADO SEVEEN
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' COMANDO
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' DR
    ''' </summary>
    Private _drControlado As DataRow

    ''' <summary>
    ''' CONSTRUCTOR DEFAULT
    ''' </summary>
    Public Sub New()

        ' Esta chamada é exigida pelo Windows Form Designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Me.ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' BROWSE TABELA
    ''' </summary>
    ''' <param name="objDaDos">DATATABLE REF</param>
    ''' <returns>DATAROW</returns>
    Public Function BrowseTable(ByRef objDaDos As DataTable) As DataRow

        Dim oNormal As New Font(DGMovProdControl.Font, FontStyle.Bold)
        Dim sMensagem As String = String.Empty
        Dim iVerDes As Integer
        Try
            ' Set here and set back with "V"c in Finally, so the whole modal session, including
            ' the date parsing in PsqProduto, which runs from a key press inside ShowDialog,
            ' happens under the "A"c setting.
            objDATA.CultureChange("A"c)

            If objDaDos.Rows.Count > 0 Then
                Me.DGMovProdControl.Font = oNormal
                Me.DGMovProdControl.Columns.Clear()
                ' The grid's window is made first: Mono binds a grid again when its window is made, as the
                ' form is shown, and the columns laid out below would be made anew, all visible.
                Me.DGMovProdControl.Handle.ToString()
                ' Binding a copy keeps grid edits and sorting away from the caller's table;
                ' columns are generated in the table's column order, which Colunas relies on.
                Me.DGMovProdControl.DataSource = objDaDos.Copy

                'Formato do GRID
                iVerDes = Me.DGMovProdControl.Columns.Count

                ' Everything is hidden first so any column not named below stays invisible.
                For iI As Integer = 1 To iVerDes
                    Me.DGMovProdControl.Columns(iI - 1).Visible = False
                Next

                ' DESCRIÇÃO COLUNAS
                With Me.DGMovProdControl
                    ' Each name must exist in the bound table: an unknown name gives Nothing and
                    ' the property access throws into the Catch. The eleven visible columns add up
                    ' to 810 pixels, the figure the Load handler sizes the form from.
                    .Columns("NRO_MOVIMENTACAO").Visible = True
                    .Columns("NRO_MOVIMENTACAO").HeaderText = "Movim."
                    .Columns("NRO_MOVIMENTACAO").Width = 70

                    .Columns("COD_PRODUTO").Visible = True
                    .Columns("COD_PRODUTO").HeaderText = "Código"
                    .Columns("COD_PRODUTO").Width = 100

                    .Columns("DSC_PRODUTO").Visible = True
                    .Columns("DSC_PRODUTO").HeaderText = "Produto"
                    .Columns("DSC_PRODUTO").Width = 240

                    .Columns("MOVIMENTACAO").Visible = True
                    .Columns("MOVIMENTACAO").HeaderText = "Tipo"
                    .Columns("MOVIMENTACAO").Width = 60

                    .Columns("NRO_LOTE").Visible = True
                    .Columns("NRO_LOTE").HeaderText = "Lote"
                    .Columns("NRO_LOTE").Width = 65

                    ' These stay bound but hidden so the reselect loop and PsqProduto can still
                    ' read their values.
                    .Columns("DTA_MOVIMENTACAO").Visible = False
                    .Columns("DTA_MOVIMENTACAO").HeaderText = "Data"
                    .Columns("DTA_MOVIMENTACAO").Width = 140

                    .Columns("FLG_MOV").Visible = False
                    .Columns("FLG_MOV").HeaderText = "Flag"
                    .Columns("FLG_MOV").Width = 140

                    .Columns("IDE_SEQFIS").Visible = False
                    .Columns("IDE_SEQFIS").HeaderText = "IDE_SEQFIS"
                    .Columns("IDE_SEQFIS").Width = 140

                    .Columns("COD_LOJA").Visible = False
                    .Columns("COD_LOJA").HeaderText = "COD_LOJA"
                    .Columns("COD_LOJA").Width = 140

                    .Columns("NRO_CONTROLADO").Visible = False
                    .Columns("NRO_CONTROLADO").HeaderText = "CONTROLADO"
                    .Columns("NRO_CONTROLADO").Width = 140

                    .Columns("NRO_IDADE").Visible = True
                    .Columns("NRO_IDADE").HeaderText = "I"
                    .Columns("NRO_IDADE").Width = 25
                    .Columns("NRO_IDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns("FLG_SEXO").Visible = True
                    .Columns("FLG_SEXO").HeaderText = "S"
                    .Columns("FLG_SEXO").Width = 25
                    .Columns("FLG_SEXO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns("DSC_PBM").Visible = True
                    .Columns("DSC_PBM").HeaderText = "PBM"
                    .Columns("DSC_PBM").Width = 50
                    .Columns("DSC_PBM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns("DSC_TIPO_DOCUMENTO").Visible = True
                    .Columns("DSC_TIPO_DOCUMENTO").HeaderText = "DOC"
                    .Columns("DSC_TIPO_DOCUMENTO").Width = 50
                    .Columns("DSC_TIPO_DOCUMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns("NRO_DOCUMENTO").Visible = True
                    .Columns("NRO_DOCUMENTO").HeaderText = "Nr DOC"
                    .Columns("NRO_DOCUMENTO").Width = 100
                    .Columns("NRO_DOCUMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    .Columns("STS_CONTROLADO").Visible = True
                    .Columns("STS_CONTROLADO").HeaderText = "C"
                    .Columns("STS_CONTROLADO").Width = 25
                    .Columns("STS_CONTROLADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                End With

            End If

            ' sDtaMov is Nothing until PsqProduto has run, and Sair resets it on Escape, so
            ' reselection happens only after a pick made with Enter. The first row's date must
            ' equal the remembered one, both formatted by DToS.
            If (_strUltimo.sDtaMov IsNot Nothing) Then
                If (_strUltimo.sDtaMov = objDATA.DToS(CDate(Me.DGMovProdControl.Rows(0).Cells("DTA_MOVIMENTACAO").Value))) Then
                    For iI = 0 To Me.DGMovProdControl.Rows.Count - 1
                        With Me.DGMovProdControl.Rows(iI)
                            ' All four key parts must match. If several rows match, each is
                            ' selected and the current cell ends on the last of them.
                            If (.Cells("COD_LOJA").Value = _strUltimo.sCodLoja) AndAlso
                            (.Cells("COD_PRODUTO").Value = _strUltimo.sCodProd) AndAlso
                            (.Cells("NRO_MOVIMENTACAO").Value = _strUltimo.sNroMov) AndAlso
                            (.Cells("IDE_SEQFIS").Value = _strUltimo.iSeqfis) Then
                                Me.DGMovProdControl.CurrentCell = Me.DGMovProdControl.Rows(iI).Cells("NRO_MOVIMENTACAO")
                                Me.DGMovProdControl.Rows(iI).Selected = True
                            End If
                        End With
                    Next iI
                End If
            End If
            ' Cleared before showing so a dialog closed with Escape, or a query that finds
            ' nothing, makes the call return Nothing.
            BrowseTable = Nothing
            Me._drProduto = Nothing
            ' Blocks until PsqProduto or Sair closes the form; Load runs here, after the columns
            ' above are set.
            Me.ShowDialog()

            Return _drProduto
        Catch ex As Exception
            BrowseTable = Nothing
            Throw ex
        Finally
            ' Runs on success and on failure alike, so the culture setting is always restored.
            objDATA.CultureChange("V"c)
        End Try

    End Function

    ''' <summary>
    ''' PESQUISA PRODUTO
    ''' </summary>
    ''' <param name="iCurrenRow">ROW ATUAL INTEIRO</param>
    Public Sub PsqProduto(ByVal iCurrenRow As Integer)
        Dim oDt As New DataTable
        Dim oMov As New EstruturaControlados.MovimentacaoControlados
        Dim bRet As Boolean
        Try
            oDt = New DataTable
            ' Cleared first so a failed read or an empty result leaves no stale row for
            ' BrowseTable to return.
            Me._drProduto = Nothing
            ' A fresh key replaces the previous one; the date, store, product, movement number and
            ' seqfis stored here let the next BrowseTable call reselect this row.
            Me._strUltimo = New  _
                            EstruturaControlados.Ultimo

            ' Cells are read by Colunas position, not by name, so the row's values depend on the
            ' table's column order.
            With Me.DGMovProdControl.Rows(iCurrenRow)

                oMov.sLoja = .Cells(Colunas.LOJA).Value.ToString
                Me._strUltimo.sCodLoja = .Cells(Colunas.LOJA).Value.ToString
                oMov.sMovimentacao = .Cells(Colunas.MOVIMENTACAO).Value.ToString
                Me._strUltimo.sNroMov = .Cells(Colunas.MOVIMENTACAO).Value.ToString
                oMov.sProduto = .Cells(Colunas.COD_PRODUTO).Value.ToString
                Me._strUltimo.sCodProd = .Cells(Colunas.COD_PRODUTO).Value.ToString
                ' The cell text is parsed by CDate and reformatted by DToS; the same string goes
                ' into _strUltimo so the comparison in BrowseTable uses matching formats.
                oMov.sDataMovimentacao = objDATA.DToS(CDate(.Cells(Colunas.DATA).Value.ToString))
                Me._strUltimo.sDtaMov = objDATA.DToS(CDate(.Cells(Colunas.DATA).Value.ToString))
                oMov.iSeqfis = CInt(.Cells(Colunas.ISEQFIS).Value.ToString)
                Me._strUltimo.iSeqfis = CInt(.Cells(Colunas.ISEQFIS).Value.ToString)
                oMov.sFlag = .Cells(Colunas.FLG).Value.ToString
                oMov.sLote = .Cells(Colunas.LOTE).Value.ToString
            End With

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            ' The SQL text is built from the movement fields gathered above.
            _oComando.CommandText = ClassComandos.PsqControlados(oMov)

            ' Only the first returned row is kept; a false result or zero rows leaves _drProduto
            ' as Nothing.
            bRet = _oAdo.GenericReadSql(Of DataTable)(oDt, _oComando, "ProdControl")

            If (bRet AndAlso oDt.Rows.Count > 0) Then
                Me._drProduto = oDt.Rows(0)
            End If

            ' Closing ends ShowDialog in BrowseTable, which then returns _drProduto.
            Me.Close()

        Catch ex As Exception
            ' The method name is prefixed to the message so the caller sees where it failed.
            Throw New Exception("PsqProduto -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub DGMovProdControl_keyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGMovProdControl.KeyDown
        Dim f9 As Boolean
        Try
            ' KeyData includes modifiers, so Shift+Enter or Ctrl+Esc match neither case and are
            ' ignored here.
            Select Case e.KeyData

                Case System.Windows.Forms.Keys.Return

                    If (Me.DGMovProdControl.CurrentRow IsNot Nothing) Then
                        PsqProduto(Me.DGMovProdControl.CurrentRow.Index)
                    End If
                    ' True tells Sair to keep the key PsqProduto just stored, so the row is
                    ' reselected next time.
                    f9 = True
                    Sair(f9)

                Case System.Windows.Forms.Keys.Escape

                    ' Marks the dialog as cancelled; _drProduto stays Nothing from BrowseTable's
                    ' reset.
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    f9 = False
                    Sair(f9)

            End Select
        Catch ex As Exception
            Throw New Exception("DGMovProdControl_keyDown -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub Sair(ByRef f9 As Boolean)
        Try
            ' Only an Escape exit forgets the remembered row and raises _bEsc; both paths set
            ' _bSair.
            If (Not f9) Then
                _strUltimo = New EstruturaControlados.Ultimo
                _bEsc = True
            End If
            _bSair = True
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Sair -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormBrowseControlados_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'LAYOUT DO GRID NO FORM

        Dim bOldAnchor As AnchorStyles
        ' The designer's anchoring is kept so it can be restored once the grid has been resized.
        bOldAnchor = Me.DGMovProdControl.Anchor

        Dim iNewGridWidth As Integer
        Dim decExtraPixels As Decimal
        Dim decExtraSpace As Decimal
        Dim iScrollWidth As Integer = 0

        ' Counted and summed over the columns themselves: Mono's GetColumnCount/GetColumnsWidth
        ' with the Visible state answer 0 although columns are visible.
        iNewGridWidth = Me.DGMovProdControl.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Sum(Function(c) c.Width)

        'Guardar numero total de colunas visiveis no grid
        Dim iCnt As Integer
        ' The visible count scales the row-header share below.
        iCnt = Me.DGMovProdControl.Columns.Cast(Of DataGridViewColumn).Count(Function(c) c.Visible)

        'Calcular diferença de largura entre colunas
        If (Me.DGMovProdControl.RowHeadersVisible) Then
            ' With row headers 41 pixels wide and 11 visible columns this gives 41 / 11 / 2 ≈ 1.86
            ' extra pixels; without row headers a flat 2 is used.
            decExtraPixels = CDec(Me.DGMovProdControl.RowHeadersWidth / iCnt / 2)
        Else
            decExtraPixels = CDec(2)
        End If


        'Largura da barra de rolagem vertical, se estiver visivel
        For Each vScroll As VScrollBar In Me.DGMovProdControl.Controls.OfType(Of VScrollBar)()
            If vScroll.Visible Then
                ' Adds the system scroll bar width only when the grid's vertical bar is showing,
                ' so the last column is not covered.
                iScrollWidth = SystemInformation.VerticalScrollBarWidth
            End If
        Next vScroll

        If (iCnt > 1) Then
            iNewGridWidth = CInt(iNewGridWidth + ((Math.Round(decExtraPixels * 2) / 2) + iScrollWidth))
        Else
            iNewGridWidth = CInt(iNewGridWidth + (1 + 2) + iScrollWidth)
        End If

        'Change anchoring to Left for Form Resizing
        Me.DGMovProdControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left

        ' At the client origin, Left * 2 is 0, so the client width set below equals the grid width
        ' exactly.
        Me.DGMovProdControl.Left = 0
        Me.DGMovProdControl.Top = 0

        'Change the form client width
        Me.DGMovProdControl.Width = CInt(Me.DGMovProdControl.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Sum(Function(c) c.Width) + iScrollWidth + decExtraPixels + 2)
        Me.ClientSize = New System.Drawing.Size(Me.DGMovProdControl.Width + (Me.DGMovProdControl.Left * 2), Me.ClientSize.Height)


        ' Restored after sizing so later resizes of the form move the grid as the designer set it.
        Me.DGMovProdControl.Anchor = bOldAnchor
        ' Centring comes last, once the final client size is known.
        Me.CenterToScreen()
    End Sub


End Class
