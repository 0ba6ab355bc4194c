' Shows a detail grid of a product's stock movements for one store, either on one date or over a
' date range. The caller sets the public filter fields before the form loads. On Load the title is
' set, the connection is assigned and a slash-formatted start date is converted. Desenhar then
' builds the columns, and Preenche queries the movements and adds one row per record. Whether
' _sDtMovFinal is empty decides both the column layout and the shape of each added row, so the two
' methods must stay in step. The F9 key or button closes the form.
Imports System.Windows.Forms
Imports System.Drawing
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports FormHist001.CommandSQLHist
Imports FormHist001.FormHist002

Public Class FormDet001
    ''' <summary>
    ''' Filter parameters filled by the caller before the form is shown. An empty _sDtMovFinal means
    ''' single-date mode, and any other value switches the grid and the query to a date range.
    ''' </summary>
    Public _sProduto As String = String.Empty
    Public _sDtMov As String = String.Empty
    Public _sDtMovFinal As String = String.Empty
    Public _sCodLoja As String = String.Empty
    Public _sNroLote As String = String.Empty

    ''' <summary>
    ''' Shared by the main movement query and the per-row lot query. Preenche overwrites its
    ''' CommandText inside the loop, which is harmless only because _dtProd has already been fully
    ''' read by then.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _dtProd As New DataTable
    Private _oData As New Auxiliares.Data

    ''' <summary>
    ''' Only closes the form; FormDet001_KeyDown also routes F9 here.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid columns from scratch, and the column order must match the value order
    ''' passed to Rows.Add in Preenche.
    ''' </summary>
    Private Sub Desenhar()
        Try
            With MovDataGridView
                .ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Bold)
                .RowsDefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Bold)

                ' Rows are cleared before columns, so any repeated call leaves an empty grid with
                ' a fresh layout.
                .Rows.Clear()
                .Columns.Clear()

                ' In range mode a leading Data column is added, because rows from different days
                ' appear together; in single-date mode every row shares the title date.
                If _sDtMovFinal <> String.Empty Then
                    .Columns.Add("DTA_MOVIMENTACAO", "Data")
                    .Columns("DTA_MOVIMENTACAO").Width = 80
                    .Columns("DTA_MOVIMENTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                End If

                .Columns.Add("Numero", "Número")
                .Columns("Numero").Width = 80
                .Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft

                .Columns.Add("Movimentacao", "Movimentação")
                .Columns("Movimentacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Movimentacao").Width = 120

                .Columns.Add("Operacao", "O")
                .Columns("Operacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Operacao").Width = 30

                .Columns.Add("QTD", "Qtde.")
                .Columns("QTD").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD").Width = 60

                .Columns.Add("Liquido", "Liquido")
                .Columns("Liquido").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Liquido").Width = 80

                .Columns.Add("Bruto", "Bruto")
                .Columns("Bruto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Bruto").Width = 80

                .Columns.Add("Usuario", "Usuário")
                .Columns("Usuario").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Usuario").Width = 80

                ' Fornecedor is 120 wide in range mode and 200 wide otherwise, so the 80 pixels
                ' freed by the missing Data column go to this column and the total width stays the
                ' same.
                If _sDtMovFinal <> String.Empty Then
                    .Columns.Add("Fornecedor", "Fornecedor/Cliente")
                    .Columns("Fornecedor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("Fornecedor").Width = 120
                Else
                    .Columns.Add("Fornecedor", "Fornecedor/Cliente")
                    .Columns("Fornecedor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("Fornecedor").Width = 200
                End If

                .Columns.Add("Lote", "Lote")
                .Columns("Lote").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Lote").Width = 80

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The title uses _sDtMov before any conversion, so it shows the date exactly as the caller
    ''' passed it.
    ''' </summary>
    Private Sub FormDet001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = "Detalhe do Histórico do Produto - " & _sDtMov

            If _sDtMovFinal <> String.Empty Then
                Me.Text = Me.Text & " até " & _sDtMovFinal
            End If

            ' The command must have its connection before Preenche runs any query.
            _oComando.Connection = GenericCommand.GenericConnection

            ' A date containing "/" is converted with CToS before being handed to
            ' CommandSQLHist.Detalhe; a date without a slash is passed through unchanged.
            If _sDtMov.IndexOf("/") >= 0 Then
                _sDtMov = _oData.CToS(_sDtMov)
            End If
            ' Columns must exist before Preenche, since Rows.Add expects a value for each column
            ' in order: 10 in range mode, 9 otherwise.
            Desenhar()
            Preenche()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDet001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the detail query and turns each movement into a display row, deriving the type label,
    ''' user, customer or supplier, and lot from the movement flags.
    ''' </summary>
    Private Sub Preenche()
        Dim sTipo As String = String.Empty
        Dim sOperacao As String = String.Empty
        Dim sUsuario As String = String.Empty
        Dim sLote As String = String.Empty
        Dim sFornecedor As String = String.Empty
        Dim dt As New DataTable

        Try
            ' A new table on each call keeps rows from an earlier query out of this one.
            _dtProd = New DataTable()
            _oComando.CommandText = CommandSQLHist.Detalhe(_sCodLoja, _sDtMov, _sDtMovFinal, _sProduto, _sNroLote)
            ' If the read fails or returns no rows, the grid stays empty and no message is shown
            ' here.
            If _oAdo.GenericReadSql(_dtProd, _oComando, "Movimentacao") Then
                If _dtProd.Rows.Count > 0 Then
                    For iCont As Integer = 0 To _dtProd.Rows.Count - 1
                        Dim _row As DataRow = _dtProd.Rows(iCont)
                        ' Only purchases ("R") and sales ("V") set a supplier or customer, so it
                        ' is reset on each row to keep the previous row's name from carrying over.
                        sFornecedor = String.Empty

                        Select Case _row("FLG_MOVIMENTACAO").ToString
                            Case "R" 'Compras
                                sTipo = "COMPRA"
                                sUsuario = _row("COD_USUARIO_SISTEMA").ToString
                                sFornecedor = _row("DSC_FANTASIA").ToString

                            Case "V" 'Vendas
                                ' The checks run in order, so a sale with status "D" shows
                                ' DEVOLUÇÃO even when FLG_TROCA is "S". TROCA appears only when
                                ' the status is neither "D" nor "C".
                                If _row("STS_ITEM_MOVIMENTACAO").ToString.ToUpper = "D" Then
                                    sTipo = "DEVOLUÇÃO"
                                ElseIf _row("STS_ITEM_MOVIMENTACAO").ToString.ToUpper = "C" Then
                                    sTipo = "CANCELAMENTO"
                                ElseIf _row("FLG_TROCA").ToString.ToUpper = "S" Then
                                    sTipo = "TROCA"
                                Else
                                    sTipo = "VENDA"
                                End If
                                sUsuario = _row("COD_VENDEDOR").ToString
                                sFornecedor = _row("NOME_FANTASIA").ToString

                            ' Manual movements take their label straight from the row's own
                            ' description instead of a fixed text.
                            Case "M" 'Movimentação manual
                                sTipo = _row("DSC_MOVIMENTACAO").ToString
                                sUsuario = _row("COD_USUARIO").ToString

                            Case "I"  'Inventario
                                sTipo = "INVENTÁRIO"
                                sUsuario = _row("COD_VENDEDOR").ToString

                            Case "T"  'Transferencia
                                sTipo = "TRANSFERÊNCIA"
                                sUsuario = _row("COD_TRANSLOJA").ToString

                            ' Any unknown flag, including an empty one, is shown as "---" for both
                            ' type and user.
                            Case Else
                                sTipo = "---"
                                sUsuario = "---"
                        End Select

                        ' Only "E" and "S" pass through, and every other value becomes "-".
                        Select Case _row("FLG_OPERACAO").ToString
                            Case "E"
                                sOperacao = "E"

                            Case "S"
                                sOperacao = "S"

                            Case Else
                                sOperacao = "-"

                        End Select

                        ' Purchases and inventories look up their lots with a separate query by
                        ' product, store, movement date and number. Every other type uses the
                        ' NRO_LOTE column of the row itself.
                        If _row("FLG_MOVIMENTACAO").ToString = "R" OrElse _row("FLG_MOVIMENTACAO").ToString = "I" Then
                            _oComando.CommandText = CommandSQLHist.Lote(_sProduto, _sCodLoja, _oData.DToST(_row("DTA_MOVIMENTACAO")), _row("NRO_MOVIMENTACAO"))
                            dt = New DataTable
                            ' For example, two lot rows "A1" and "B2" give "A1;B2". If the lookup
                            ' fails or finds nothing, the lot is empty.
                            If _oAdo.GenericReadSql(dt, _oComando, "Lote") And dt.Rows.Count > 0 Then
                                sLote = String.Empty
                                For iCont2 As Integer = 0 To dt.Rows.Count - 1
                                    If iCont2 = 0 Then
                                        sLote &= dt.Rows(iCont2)("nro_lote")
                                    Else
                                        sLote &= ";" & dt.Rows(iCont2)("nro_lote")
                                    End If

                                Next
                            Else
                                sLote = String.Empty
                            End If
                        Else
                            ' This column is read only for movement types other than "R" and "I".
                            sLote = _row("NRO_LOTE").ToString
                        End If

                        ' In range mode the date, formatted with DToCT, is added first to match
                        ' the extra leading column from Desenhar.
                        If _sDtMovFinal <> String.Empty Then
                            MovDataGridView.Rows.Add(_oData.DToCT(_row("DTA_MOVIMENTACAO")), _
                                                      _row("NRO_MOVIMENTACAO"), _
                                                     sTipo, _
                                                     sOperacao, _
                                                     objAUX.FormatDec(_row("QTD_PEDIDO"), iCasasQtd, True), _
                                                     objAUX.FormatDec(_row("VLR_LIQUIDO"), iCasasVlr, True), _
                                                     objAUX.FormatDec(_row("VLR_BRUTO"), iCasasVlr, True), _
                                                     sUsuario, _
                                                     sFornecedor, _
                                                     sLote)
                        Else
                            ' This is the same sequence without the date, giving nine values for
                            ' the nine single-date columns.
                            MovDataGridView.Rows.Add(_row("NRO_MOVIMENTACAO"), _
                                                     sTipo, _
                                                     sOperacao, _
                                                     objAUX.FormatDec(_row("QTD_PEDIDO"), iCasasQtd, True), _
                                                     objAUX.FormatDec(_row("VLR_LIQUIDO"), iCasasVlr, True), _
                                                     objAUX.FormatDec(_row("VLR_BRUTO"), iCasasVlr, True), _
                                                     sUsuario, _
                                                     sFornecedor, _
                                                     sLote)
                        End If

                    Next iCont
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Only F9 is handled, and it closes the form through the same path as the button.
    ''' </summary>
    Private Sub FormDet001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue

                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDet001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
