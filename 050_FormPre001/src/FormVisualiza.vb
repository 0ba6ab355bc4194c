' Shows the rows of a DataTable in a grid with a trailing checkbox column, so the user can mark
' rows and hand the marked grid back to the caller. The caller fills _dtRegistro before the form
' loads. On Load, VerificaColunas builds one grid column per data column, sizes and centres the
' form, orders the visible columns and copies the values in. The F5/F6 buttons, keys and cell
' clicks then flip the marks through Seleciona. F12 publishes the grid through dgResult before
' closing, while F9 and Escape close without publishing, and SelectionChanged copies fields of the
' current row into labels.
Imports Auxiliares

Public Class FormVisualiza
    ''' <summary>
    ''' Set only by sair(True), which points it at this form's own grid rather than a copy. After
    ''' any other way of closing it keeps whatever it held before, Nothing unless the caller set it,
    ''' so the caller can test it to learn whether the user confirmed.
    ''' </summary>
    Public dgResult As DataGridView
    Public sTipoPromo As String = String.Empty

    ''' <summary>
    ''' Progress popup shared by VerificaColunas and Seleciona(True). Each replaces it with a fresh
    ''' instance before showing it and hands it to Auxiliar.FechaShow in its Finally block.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Source rows, read once by VerificaColunas during Load, so it must be filled before the form
    ''' is shown. An empty table leaves the grid with no columns at all, not even the checkbox
    ''' column.
    ''' </summary>
    Public _dtRegistro As New DataTable

    Private Sub DadosDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DadosDataGridView.CellContentClick
        Try
            ' RowIndex is -1 for the header, so only clicks on data rows toggle a mark. The toggle
            ' goes through F5Button_Click so it shares that button's enabled guard.
            If e.RowIndex >= 0 Then
                F5Button_Click(sender, New System.EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DadosDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            ' The button is disabled while Seleciona runs, so a repeated press, or a key routed
            ' here from KeyDown, does nothing until the toggle finishes. Select first takes focus
            ' off the grid.
            If F5Button.Enabled Then
                F5Button.Select()
                F5Button.Enabled = False
                Seleciona(False)
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            ' Same guard pattern as F5, but Seleciona(True) sets every row at once instead of
            ' flipping only the current one.
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                Seleciona(True)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                ' Closes without assigning dgResult, so the caller sees no result from this
                ' session.
                sair(False)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                ' Confirming close: dgResult is assigned before the form closes.
                sair(True)
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormVisualiza_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' All column building and data loading happens here, once per form instance.
            VerificaColunas()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormVisualiza_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub sair(bGrava As Boolean)
        Try
            ' The New DataGridView is replaced at once by the form's own grid. The caller
            ' therefore reads the rows and the Seleciona marks from that same grid after the form
            ' closes.
            If bGrava Then
                dgResult = New DataGridView
                dgResult = DadosDataGridView
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' bTodos False flips only the current row's mark. True sets every row to the opposite of row
    ''' 0's mark. Does nothing when the grid has no rows.
    ''' </summary>
    Private Sub Seleciona(ByVal bTodos As Boolean)
        Dim iRowAtual As Integer = -1
        Dim bDadoInverso As Boolean = False
        Try
            If DadosDataGridView.RowCount > 0 Then
                iRowAtual = DadosDataGridView.CurrentRow.Index
                ' Computed in both modes but used only when bTodos is True. Example: if row 0 is
                ' checked, F6 unchecks every row whatever each row held; if row 0 is unchecked, F6
                ' checks every row.
                bDadoInverso = Not DadosDataGridView.Rows(0).Cells("Seleciona").Value
                If bTodos Then
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Selecionando Produtos... "
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' The loop runs on the UI thread, so the explicit Refresh calls are what
                    ' repaint the counter label between rows.
                    For X As Integer = 0 To DadosDataGridView.RowCount - 1
                        _oMsg.lblMSG.Text = "Selecionando Produtos " & (X + 1)
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        DadosDataGridView.Rows(X).Cells("SELECIONA").Value = bDadoInverso
                    Next
                Else
                    ' Only the current row flips, reading its own value rather than row 0's.
                    DadosDataGridView.Rows(iRowAtual).Cells("Seleciona").Value = Not DadosDataGridView.Rows(iRowAtual).Cells("Seleciona").Value
                End If
                ' Gives focus back to the grid after the button's Select took it, so keyboard
                ' navigation continues on the rows.
                DadosDataGridView.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Seleciona", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error, so the popup handed over here is always released,
            ' including in single-toggle mode where this call showed none.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid from _dtRegistro. It adds one grid column per data column, in source order,
    ''' plus a final checkbox column. It then sizes and centres the form, moves known columns to a
    ''' fixed display order and copies every value by column position.
    ''' </summary>
    Private Sub VerificaColunas()

        ' Becomes the last grid column, named Seleciona, holding each row's mark.
        Dim oColumn As New DataGridViewCheckBoxColumn
        ' Running total of the widths of the visible known columns, used for the form width. It is
        ' later reused to hold the form's new left coordinate.
        Dim iColunas As Integer
        Dim I As Integer
        ' Names of known columns, each followed by a semicolon. The ordering loop searches it to
        ' learn which columns exist.
        Dim sColunasGrid As String = String.Empty
        ' Names already placed by the ordering loop, in the same semicolon format, so each column
        ' is placed only once.
        Dim sColunasDado As String = String.Empty

        Try
            iColunas = 0
            I = 0

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Produtos"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' With no rows, no columns are built either, and the grid stays empty.
            If _dtRegistro.Rows.Count > 0 Then
                For iColuna As Integer = 0 To _dtRegistro.Columns.Count - 1
                    With _dtRegistro.Columns(iColuna)
                        ' Source names are matched in upper case, so their casing does not matter.
                        ' Each case creates the grid column under the uppercase literal that
                        ' SelectionChanged and the ordering loop look up.
                        Select Case .ColumnName.ToUpper
                            Case "COD_FABRICANTE"
                                ' Hidden columns still get a grid column so the positions stay
                                ' aligned with the source for the copy loop. They add nothing to
                                ' iColunas.
                                DadosDataGridView.Columns.Add("COD_FABRICANTE", "C.FAB")
                                DadosDataGridView.Columns("COD_FABRICANTE").Width = 100
                                DadosDataGridView.Columns("COD_FABRICANTE").Visible = False
                                sColunasGrid &= "COD_FABRICANTE" & ";"
                            Case "COD_LINHA_PRODUTO"
                                DadosDataGridView.Columns.Add("COD_LINHA_PRODUTO", "LINHA")
                                DadosDataGridView.Columns("COD_LINHA_PRODUTO").Width = 60
                                iColunas = iColunas + 60
                                sColunasGrid &= "COD_LINHA_PRODUTO" & ";"
                                DadosDataGridView.Columns("COD_LINHA_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                            Case "COD_PRODUTO"
                                DadosDataGridView.Columns.Add("COD_PRODUTO", "CÓDIGO")
                                DadosDataGridView.Columns("COD_PRODUTO").Width = 150
                                sColunasGrid &= "COD_PRODUTO" & ";"
                                iColunas = iColunas + 150

                            Case "COD_TRIBUTACAO"
                                DadosDataGridView.Columns.Add("COD_TRIBUTACAO", "T")
                                DadosDataGridView.Columns("COD_TRIBUTACAO").Width = 30
                                iColunas = iColunas + 30
                                sColunasGrid &= "COD_TRIBUTACAO" & ";"
                                DadosDataGridView.Columns("COD_TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter


                            Case "DSC_FANTASIA"
                                DadosDataGridView.Columns.Add("DSC_FANTASIA", "FABRICANTE")
                                DadosDataGridView.Columns("DSC_FANTASIA").Width = 150
                                sColunasGrid &= "DSC_FANTASIA" & ";"
                                iColunas = iColunas + 150
                            Case "DSC_PRODUTO"
                                DadosDataGridView.Columns.Add("DSC_PRODUTO", "DESCRIÇÃO")
                                DadosDataGridView.Columns("DSC_PRODUTO").Width = 300
                                sColunasGrid &= "DSC_PRODUTO" & ";"
                                iColunas = iColunas + 300

                            Case "NRO_DESCONTO"
                                DadosDataGridView.Columns.Add("NRO_DESCONTO", "Desconto % ")
                                DadosDataGridView.Columns("NRO_DESCONTO").Width = 150
                                sColunasGrid &= "NRO_DESCONTO" & ";"
                                iColunas = iColunas + 150
                            Case "QTA_EMBALAGEM"
                                DadosDataGridView.Columns.Add("QTA_EMBALAGEM", "Embalagem")
                                DadosDataGridView.Columns("QTA_EMBALAGEM").Width = 100
                                DadosDataGridView.Columns("QTA_EMBALAGEM").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "QTA_EMBALAGEM" & ";"
                                DadosDataGridView.Columns("QTA_EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                iColunas += 100
                            Case "STATUS_PRODUTO"
                                DadosDataGridView.Columns.Add("STATUS_PRODUTO", "S")
                                DadosDataGridView.Columns("STATUS_PRODUTO").Width = 30
                                sColunasGrid &= "STATUS_PRODUTO" & ";"
                                iColunas = iColunas + 30
                                DadosDataGridView.Columns("STATUS_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                            Case "CADASTRO_COMPRA"
                                DadosDataGridView.Columns.Add("CADASTRO_COMPRA", "CADASTRO COMPRA")
                                DadosDataGridView.Columns("CADASTRO_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                DadosDataGridView.Columns("CADASTRO_COMPRA").Width = 100
                                DadosDataGridView.Columns("CADASTRO_COMPRA").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "CADASTRO_COMPRA;"
                                DadosDataGridView.Columns("CADASTRO_COMPRA").Visible = False

                            Case "MARGEM"
                                DadosDataGridView.Columns.Add("MARGEM", "MARGEM")
                                DadosDataGridView.Columns("MARGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                                DadosDataGridView.Columns("MARGEM").Width = 60
                                DadosDataGridView.Columns("MARGEM").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "MARGEM" & ";"
                                DadosDataGridView.Columns("MARGEM").Visible = False
                            Case "CADASTRO_VENDA"
                                DadosDataGridView.Columns.Add("CADASTRO_VENDA", "CADASTRO VENDA")
                                DadosDataGridView.Columns("CADASTRO_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                DadosDataGridView.Columns("CADASTRO_VENDA").Width = 100
                                DadosDataGridView.Columns("CADASTRO_VENDA").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "CADASTRO_VENDA" & ";"
                                DadosDataGridView.Columns("CADASTRO_VENDA").Visible = False
                            Case "VALOR_COMPRA"
                                DadosDataGridView.Columns.Add("VALOR_COMPRA", "COMPRA")
                                DadosDataGridView.Columns("VALOR_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                                DadosDataGridView.Columns("VALOR_COMPRA").Width = 100
                                DadosDataGridView.Columns("VALOR_COMPRA").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "VALOR_COMPRA" & ";"
                                iColunas = iColunas + 100
                            Case "VALOR_VENDA"
                                DadosDataGridView.Columns.Add("VALOR_VENDA", "VENDA")
                                DadosDataGridView.Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                                DadosDataGridView.Columns("VALOR_VENDA").Width = 100
                                DadosDataGridView.Columns("VALOR_VENDA").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "VALOR_VENDA" & ";"
                                iColunas = iColunas + 100
                            Case "FIXA"
                                DadosDataGridView.Columns.Add("FIXA", "F")
                                DadosDataGridView.Columns("FIXA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                DadosDataGridView.Columns("FIXA").Width = 30
                                sColunasGrid &= "FIXA" & ";"
                                iColunas = iColunas + 30
                            Case "INDICE"
                                DadosDataGridView.Columns.Add("INDICE", "%")
                                DadosDataGridView.Columns("INDICE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                DadosDataGridView.Columns("INDICE").Width = 60
                                DadosDataGridView.Columns("INDICE").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "INDICE" & ";"
                                iColunas = iColunas + 60
                                I = I + 1
                            Case "DSC_DETALHE"
                                DadosDataGridView.Columns.Add("DSC_DETALHE", "SUBSTANCIA")
                                DadosDataGridView.Columns("DSC_DETALHE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                DadosDataGridView.Columns("DSC_DETALHE").Width = 150
                                DadosDataGridView.Columns("DSC_DETALHE").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "DSC_DETALHE" & ";"
                                iColunas = iColunas + 150
                            Case "COD_GRUPO_PRODUTO"
                                DadosDataGridView.Columns.Add("COD_GRUPO_PRODUTO", "GRUPO")
                                DadosDataGridView.Columns("COD_GRUPO_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                DadosDataGridView.Columns("COD_GRUPO_PRODUTO").Width = 70
                                DadosDataGridView.Columns("COD_GRUPO_PRODUTO").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "COD_GRUPO_PRODUTO;"
                                iColunas = iColunas + 70
                            Case "LINHA"
                                DadosDataGridView.Columns.Add("LINHA", "LINHA")
                                DadosDataGridView.Columns("LINHA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                DadosDataGridView.Columns("LINHA").Width = 70
                                DadosDataGridView.Columns("LINHA").Visible = False
                                ' Columns used only by SelectionChanged append just a semicolon,
                                ' so the ordering loop never moves them.
                                sColunasGrid &= ";"
                            Case "ATRIBUTO1"
                                DadosDataGridView.Columns.Add("ATRIBUTO1", "ATRIBUTO 1")
                                DadosDataGridView.Columns("ATRIBUTO1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                DadosDataGridView.Columns("ATRIBUTO1").Width = 70
                                DadosDataGridView.Columns("ATRIBUTO1").Visible = False
                                sColunasGrid &= ";"
                            Case "ATRIBUTO2"
                                DadosDataGridView.Columns.Add("ATRIBUTO2", "ATRIBUTO 2")
                                DadosDataGridView.Columns("ATRIBUTO2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                DadosDataGridView.Columns("ATRIBUTO2").Width = 70
                                DadosDataGridView.Columns("ATRIBUTO2").Visible = False
                                sColunasGrid &= ";"
                            Case "CUSTO"
                                DadosDataGridView.Columns.Add("CUSTO", "CUSTO")
                                DadosDataGridView.Columns("CUSTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                DadosDataGridView.Columns("CUSTO").Width = 70
                                DadosDataGridView.Columns("CUSTO").ValueType = GetType(System.Decimal)
                                DadosDataGridView.Columns("CUSTO").Visible = False
                                sColunasGrid &= ";"
                            Case "FABRICANTE"
                                DadosDataGridView.Columns.Add("FABRICANTE", "")
                                DadosDataGridView.Columns("FABRICANTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                DadosDataGridView.Columns("FABRICANTE").Width = 70
                                DadosDataGridView.Columns("FABRICANTE").Visible = False
                                sColunasGrid &= ";"
                            Case "CADASTRO_EMBALAGEM"
                                DadosDataGridView.Columns.Add("CADASTRO_EMBALAGEM", "CADASTRO EMBALAGEM")
                                DadosDataGridView.Columns("CADASTRO_EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                DadosDataGridView.Columns("CADASTRO_EMBALAGEM").Width = 100
                                DadosDataGridView.Columns("CADASTRO_EMBALAGEM").ValueType = GetType(System.Decimal)
                                sColunasGrid &= "CADASTRO_EMBALAGEM" & ";"
                                DadosDataGridView.Columns("CADASTRO_EMBALAGEM").Visible = False
                            Case Else
                                ' Any unrecognised source column is shown under its uppercase name
                                ' at width 70. That width is not added to iColunas, so the form
                                ' width ignores it.
                                DadosDataGridView.Columns.Add(.ColumnName.ToUpper, .ColumnName.ToUpper)
                                DadosDataGridView.Columns(.ColumnName.ToUpper).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                                DadosDataGridView.Columns(.ColumnName.ToUpper).Width = 70
                                DadosDataGridView.Columns(.ColumnName.ToUpper).Visible = True
                                sColunasGrid &= ";"
                        End Select
                    End With
                Next
                ' Added after every data column, so the checkbox is always at index Columns.Count
                ' - 1, the slot the copy loop fills with False.
                With oColumn
                    .Name = "Seleciona"
                    .HeaderText = ""
                    .TrueValue = True
                    .FalseValue = False
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Width = 30
                    ' 70 pixels are reserved for this column in the form width even though the
                    ' column itself is 30 wide.
                    iColunas += 60
                    iColunas += 10
                    DadosDataGridView.Columns.Add(oColumn)
                End With


                ' Extra margin. Example: COD_PRODUTO 150 + DSC_PRODUTO 300 + VALOR_VENDA 100 =
                ' 550, plus 70 for the checkbox and 25 here, gives 645.
                iColunas += 25

                ' The form width changes only when the total fits the screen's working area.
                ' Otherwise the designer width stays.
                If iColunas < My.Computer.Screen.WorkingArea.Width Then
                    Me.Size = New Size(iColunas, Me.Size.Height)
                End If
                ' Centres the form horizontally and keeps Y. Example: a working area of 1920 and a
                ' form of 645 give 1275 / 2 = 637.5, which CType rounds to even, 638.
                iColunas = My.Computer.Screen.WorkingArea.Width - Me.Size.Width
                iColunas = CType(iColunas / 2, Integer)
                Me.Location = New Point(iColunas, Me.Location.Y)

                '=== Organiza as colunas
                For I = 0 To DadosDataGridView.Columns.Count - 1
                    If sColunasGrid.IndexOf("COD_PRODUTO;") >= 0 AndAlso sColunasDado.IndexOf("COD_PRODUTO;") < 0 Then
                        sColunasDado &= "COD_PRODUTO" & ";"
                        DadosDataGridView.Columns("COD_PRODUTO").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("DSC_PRODUTO;") >= 0 AndAlso sColunasDado.IndexOf("DSC_PRODUTO;") < 0 Then
                        sColunasDado &= "DSC_PRODUTO;"
                        DadosDataGridView.Columns("DSC_PRODUTO").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("COD_FABRICANTE;") >= 0 AndAlso sColunasDado.IndexOf("COD_FABRICANTE;") < 0 Then
                        sColunasDado &= "COD_FABRICANTE;"
                        DadosDataGridView.Columns("COD_FABRICANTE").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("DSC_FANTASIA;") >= 0 AndAlso sColunasDado.IndexOf("DSC_FANTASIA;") < 0 Then
                        sColunasDado &= "DSC_FANTASIA;"
                        DadosDataGridView.Columns("DSC_FANTASIA").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("CADASTRO_COMPRA;") >= 0 AndAlso sColunasDado.IndexOf("CADASTRO_COMPRA;") < 0 Then
                        sColunasDado &= "CADASTRO_COMPRA;"
                        DadosDataGridView.Columns("CADASTRO_COMPRA").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("MARGEM;") >= 0 AndAlso sColunasDado.IndexOf("MARGEM;") < 0 Then
                        sColunasDado &= "MARGEM;"
                        DadosDataGridView.Columns("MARGEM").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("CADASTRO_VENDA;") >= 0 AndAlso sColunasDado.IndexOf("CADASTRO_VENDA;") < 0 Then
                        sColunasDado &= "CADASTRO_VENDA;"
                        DadosDataGridView.Columns("CADASTRO_VENDA").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("VALOR_COMPRA;") >= 0 AndAlso sColunasDado.IndexOf("VALOR_COMPRA;") < 0 Then
                        sColunasDado &= "VALOR_COMPRA;"
                        DadosDataGridView.Columns("VALOR_COMPRA").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("QTA_EMBALAGEM;") >= 0 AndAlso sColunasDado.IndexOf("QTA_EMBALAGEM;") < 0 Then
                        sColunasDado &= "QTA_EMBALAGEM;"
                        DadosDataGridView.Columns("QTA_EMBALAGEM").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("VALOR_VENDA;") >= 0 AndAlso sColunasDado.IndexOf("VALOR_VENDA;") < 0 Then
                        sColunasDado &= "VALOR_VENDA;"
                        DadosDataGridView.Columns("VALOR_VENDA").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("INDICE;") >= 0 AndAlso sColunasDado.IndexOf("INDICE;") < 0 Then
                        sColunasDado &= "INDICE;"
                        DadosDataGridView.Columns("INDICE").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("NRO_DESCONTO;") >= 0 AndAlso sColunasDado.IndexOf("NRO_DESCONTO;") < 0 Then
                        sColunasDado &= "NRO_DESCONTO;"
                        DadosDataGridView.Columns("NRO_DESCONTO").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("COD_TRIBUTACAO;") >= 0 AndAlso sColunasDado.IndexOf("COD_TRIBUTACAO;") < 0 Then
                        sColunasDado &= "COD_TRIBUTACAO;"
                        DadosDataGridView.Columns("COD_TRIBUTACAO").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("COD_LINHA_PRODUTO;") >= 0 AndAlso sColunasDado.IndexOf("COD_LINHA_PRODUTO;") < 0 Then
                        sColunasDado &= "COD_LINHA_PRODUTO;"
                        DadosDataGridView.Columns("COD_LINHA_PRODUTO").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("STATUS_PRODUTO;") >= 0 AndAlso sColunasDado.IndexOf("STATUS_PRODUTO;") < 0 Then
                        sColunasDado &= "STATUS_PRODUTO;"
                        DadosDataGridView.Columns("STATUS_PRODUTO").DisplayIndex = I
                    ElseIf sColunasGrid.IndexOf("FIXA;") >= 0 AndAlso sColunasDado.IndexOf("FIXA;") < 0 Then
                        sColunasDado &= "FIXA;"
                        DadosDataGridView.Columns("FIXA").DisplayIndex = I
                    End If
                Next


                ' Copying uses Cells(X) by collection index, which DisplayIndex does not change.
                ' Grid column X therefore still matches source item X.
                Dim iRow As Integer = 0
                For iRowDado As Integer = 0 To _dtRegistro.Rows.Count - 1
                    ' The popup counts rows as they load, for example "Produto 3" on the third
                    ' row.
                    _oMsg.lblMSG.Text = "Produto " & (iRowDado + 1)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    With _dtRegistro.Rows(iRowDado)
                        DadosDataGridView.Rows.Add()
                        iRow = DadosDataGridView.Rows.Count - 1

                        For X As Integer = 0 To DadosDataGridView.Columns.Count - 1
                            If X < DadosDataGridView.Columns.Count - 1 Then
                                ' Every column before the last receives the source item at the
                                ' same position, DBNull included.
                                DadosDataGridView.Rows(iRow).Cells(X).Value = .Item(X)
                            Else
                                ' The last column is the checkbox, so every row starts unmarked.
                                DadosDataGridView.Rows(iRow).Cells(X).Value = False
                            End If
                        Next
                    End With
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaColunas", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Releases the popup whether loading finished or failed part-way.
            Auxiliar.FechaShow(_oMsg)

        End Try
    End Sub

    ''' <summary>
    ''' KeyData includes modifiers, so, for example, Shift+F5 matches no case. Enter and Space
    ''' toggle the current row like F5.
    ''' </summary>
    Private Sub FormVisualiza_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown


        Try
            Select Case e.KeyData
                Case Keys.F5, Keys.Enter, Keys.Space
                    F5Button_Click(sender, New System.EventArgs)
                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs)
                Case Keys.Escape
                    ' Closes directly instead of through F9Button_Click, so the Escape path does
                    ' not check F9Button.Enabled.
                    sair(False)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors fields of the current row into the detail labels each time the selection moves.
    ''' </summary>
    Private Sub DadosDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles DadosDataGridView.SelectionChanged
        Dim iRowAtual As Integer = -1
        Dim dc As New DataGridViewColumn

        Try
            If DadosDataGridView.Rows.Count > 0 Then
                iRowAtual = DadosDataGridView.CurrentRow.Index
                dc.Name = "VALOR_VENDA"
                ' Skips rows whose description cell holds no value yet, such as a row
                ' VerificaColunas has added but not filled.
                If DadosDataGridView.Rows(iRowAtual).Cells("DSC_PRODUTO").Value Is Nothing Then
                    Exit Sub
                End If
                With DadosDataGridView.Rows(iRowAtual)
                    ProdutoLabel.Text = .Cells("DSC_PRODUTO").Value

                    ' Columns("FABRICANTE") yields Nothing when that column was never built, and
                    ' IndexOf(Nothing) is -1. Each label here is therefore set only when its
                    ' source column exists, and a DBNull value shows as empty text.
                    If DadosDataGridView.Columns.IndexOf(DadosDataGridView.Columns("FABRICANTE")) >= 0 Then FabricanteLabel.Text = .Cells("FABRICANTE").Value.ToString
                    If DadosDataGridView.Columns.IndexOf(DadosDataGridView.Columns("ATRIBUTO1")) >= 0 Then Atributo1Label.Text = .Cells("ATRIBUTO1").Value.ToString
                    If DadosDataGridView.Columns.IndexOf(DadosDataGridView.Columns("ATRIBUTO2")) >= 0 Then Atributo2Label.Text = .Cells("ATRIBUTO2").Value.ToString
                    If DadosDataGridView.Columns.IndexOf(DadosDataGridView.Columns("LINHA")) >= 0 Then LinhaLabel.Text = .Cells("LINHA").Value.ToString
                    If DadosDataGridView.Columns.IndexOf(DadosDataGridView.Columns("CUSTO")) >= 0 Then custoLabel.Text = .Cells("CUSTO").Value.ToString

                    ' AndAlso keeps the cell from being read when the column is absent. A missing
                    ' column or a DBNull value shows the fallback "0,00", written with a comma
                    ' decimal separator.
                    If DadosDataGridView.Columns("MARGEM") IsNot Nothing AndAlso
                            .Cells("MARGEM").Value IsNot DBNull.Value Then
                        MargemLabel.Text = .Cells("MARGEM").Value
                    Else
                        MargemLabel.Text = "0,00"
                    End If

                    ' Same fallback rule as MARGEM, applied to the CADASTRO_COMPRA value.
                    If DadosDataGridView.Columns("CADASTRO_COMPRA") IsNot Nothing AndAlso
                            .Cells("CADASTRO_COMPRA").Value IsNot DBNull.Value Then
                        CompraLabel.Text = .Cells("CADASTRO_COMPRA").Value
                    Else
                        CompraLabel.Text = "0,00"
                    End If

                    ' Same fallback rule again, for CADASTRO_VENDA.
                    If DadosDataGridView.Columns("CADASTRO_VENDA") IsNot Nothing AndAlso
                           .Cells("CADASTRO_VENDA").Value IsNot DBNull.Value Then
                        VendaLabel.Text = .Cells("CADASTRO_VENDA").Value
                    Else
                        VendaLabel.Text = "0,00"
                    End If
                End With

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DadosDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
