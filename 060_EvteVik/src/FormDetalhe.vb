' Shows a breakdown of a set of product rows passed in by the caller, one grid line per row with
' quantity, sale, cost, gross, discount, tax, commission and net values. On load, Desenhar builds
' the twelve grid columns first and Carregar then fills them, so the column order in Desenhar must
' match the value order in Carregar's Rows.Add. The caller sets _drProd and _bImposto before the
' form loads, and _bImposto decides both whether the tax column is visible and whether tax is
' subtracted from the net value. A progress alert is shown while rows load, and FechaShow is
' reached on every exit path through Finally.
Imports Almevik.ProPublicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas


Public Class FormDetalhe
    ''' <summary>
    ''' Rows to display, set by the caller before Load; Nothing or an empty array leads to a notice
    ''' instead of grid rows, and the heading label takes its text from the first row only.
    ''' </summary>
    Public _drProd As DataRow()

    ''' <summary>
    ''' Progress alert; Carregar replaces it with a new instance at the start of each run, so
    ''' FechaShow acts on the alert shown in that run.
    ''' </summary>
    Dim _oMsg As New Auxiliares.FrmShowAlert
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' When True, tax is shown and subtracted from the net value; when False, the tax column is
    ''' hidden and tax is left out of the net.
    ''' </summary>
    Public _bImposto As Boolean


    ''' <summary>
    ''' Carrega os detalhes dos produtos no Grid
    ''' </summary>
    Private Function Carregar() As Boolean

        Try

            Carregar = False

            '     Mensagem ***********************************
            _oMsg = New Auxiliares.FrmShowAlert
            ' The Refresh calls make the alert paint now, because the loop below runs on the UI
            ' thread without yielding to the message loop.
            _oMsg.lblMSG.Text = "Verificando Detalhes..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show()
            _oMsg.Refresh()
            '     Mensagem **********************************


            If Not _drProd Is Nothing AndAlso _drProd.Count > 0 Then

                ' The heading uses the first row's description, since the description column
                ' itself is hidden in the grid.
                ProdutoLabel.text = _drProd(0)("DSC_PRODUTO").ToString

                For x As Integer = 0 To _drProd.Count - 1
                    With _drProd(x)

                        ' The counter is 1-based for display, so the third of five rows shows
                        ' "Produto 3 De 5".
                        _oMsg.lblMSG.Text = "Produto " & (x + 1) & " De " & _drProd.Count
                        _oMsg.lblMSG.Refresh()

                        ' Commission is computed per row from that row's own fields; vCom starts
                        ' at zero, so it holds just this row's result.
                        Dim vCom As Decimal = 0
                        vCom = vCom + Almevik.ProPublicas.CalculaComissao(.Item("VLR_LIQUIDO"), .Item("QTD_PEDIDO"), .Item("VL_PERC_COMISSAO"), .Item("PER_DESC_3"), .Item("FLG_PRODUTO_QUANTIDADE"), .Item("PER_RESPONSAVEL"), .Item("FLG_SOBRE_PROMOCAO"), .Item("PER_ENDERECO"), .Item("PER_MARGEM"), .Item("PER_DESCONTO"))

                        Dim vLiq As Decimal
                        ' Net is sale minus cost, discount and commission, and also tax when
                        ' _bImposto is set: with sale 100, cost 60, discount 5, tax 10 and
                        ' commission 3, net is 22 when True and 32 when False.
                        If _bImposto Then
                            vLiq = .Item("VLR_VENDA") - .Item("VLR_PMU") - .Item("VLR_DESCONTO") - .Item("VLR_IMPOSTO") - vCom
                        Else
                            vLiq = .Item("VLR_VENDA") - .Item("VLR_PMU") - .Item("VLR_DESCONTO") - vCom
                        End If

                        ' Values are positional and must follow the twelve columns added by
                        ' Desenhar; numeric values pass through FormatDec with iCasasQtd or
                        ' iCasasVlr and are converted back to Decimal to match each column's
                        ' Decimal ValueType.
                        ProdutoDataGridView.Rows.Add(.Item("COD_PRODUTO").ToString,
                                                     .Item("DSC_PRODUTO").ToString,
                                                     _oData.DToC(.Item("DTA_MOVIMENTACAO")),
                                                     .Item("NRO_MOVIMENTACAO").ToString,
                                                     Convert.ToDecimal(objAUX.FormatDec(.Item("QTD_PEDIDO"), iCasasQtd, True)),
                                                     Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_VENDA"), iCasasVlr, True)),
                                                     Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_PMU"), iCasasVlr, True)),
                                                     Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_LUCRO_BRUTO"), iCasasVlr, True)),
                                                     Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_DESCONTO"), iCasasVlr, True)),
                                                     Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_IMPOSTO"), iCasasVlr, True)),
                                                     Convert.ToDecimal(objAUX.FormatDec(vCom, iCasasVlr, True)),
                                                     Convert.ToDecimal(objAUX.FormatDec(vLiq, iCasasVlr, True))
                                                     )

                    End With
                Next

                ' Gives the grid focus once it is filled, so keyboard navigation starts there.
                ProdutoDataGridView.Select()

            Else

                ' The alert is closed before the message box so it does not stay over the notice;
                ' Finally calls FechaShow again afterwards.
                FechaShow(_oMsg)
                MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception

            FechaShow(_oMsg)
            ' Prefixes the error with the method name; FormDetalhe_Load catches it and shows it in
            ' a message box.
            Throw New Exception("Erro Carregar" & vbNewLine & ex.Message)
        Finally
            FechaShow(_oMsg)

        End Try

    End Function


    ''' <summary>
    ''' Desenha o GridView
    ''' </summary>
    Private Sub Desenhar()

        Dim oDataGridViewCheckBoxColumn As New DataGridViewCheckBoxColumn
        ' One bold font instance is shared by every column's cell style.
        Dim FontDefault As Drawing.Font = New Drawing.Font("Arial", 10, FontStyle.Bold)

        oDataGridViewCheckBoxColumn.FalseValue = False
        oDataGridViewCheckBoxColumn.TrueValue = True
        oDataGridViewCheckBoxColumn.Name = "Sel"
        oDataGridViewCheckBoxColumn.HeaderText = ""
        oDataGridViewCheckBoxColumn.Width = 30
        oDataGridViewCheckBoxColumn.DefaultCellStyle.Font = FontDefault

        Try

            With ProdutoDataGridView

                .Columns.Add("COD_PRODUTO", "Código")
                .Columns.Item("COD_PRODUTO").Width = 80
                ' The code and description columns are still added, because Carregar fills values
                ' by position, but they are hidden; the description appears in ProdutoLabel
                ' instead.
                .Columns.Item("COD_PRODUTO").Visible = False
                .Columns.Item("COD_PRODUTO").DefaultCellStyle.Font = FontDefault

                .Columns.Add("DSC_PRODUTO", "Descrição")
                .Columns.Item("DSC_PRODUTO").Width = 140
                .Columns.Item("DSC_PRODUTO").DefaultCellStyle.Font = FontDefault
                .Columns.Item("DSC_PRODUTO").Visible = False


                .Columns.Add("DTA_MOVIMENTACAO", "Data")
                .Columns.Item("DTA_MOVIMENTACAO").Width = 90
                .Columns.Item("DTA_MOVIMENTACAO").DefaultCellStyle.Font = FontDefault

                .Columns.Add("NRO_MOVIMENTACAO", "Número")
                .Columns.Item("NRO_MOVIMENTACAO").Width = 80
                .Columns.Item("NRO_MOVIMENTACAO").DefaultCellStyle.Font = FontDefault

                .Columns.Add("QTD_PEDIDO", "Qtde.")
                ' Declares the column as Decimal to match the Decimal values Carregar inserts;
                ' numeric columns are also right-aligned.
                .Columns.Item("QTD_PEDIDO").ValueType = GetType(Decimal)
                .Columns.Item("QTD_PEDIDO").Width = 70
                .Columns.Item("QTD_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("QTD_PEDIDO").DefaultCellStyle.Font = FontDefault

                .Columns.Add("VLR_VENDA", "Venda")
                .Columns.Item("VLR_VENDA").ValueType = GetType(Decimal)
                .Columns.Item("VLR_VENDA").Width = 70
                .Columns.Item("VLR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_VENDA").DefaultCellStyle.Font = FontDefault

                .Columns.Add("VLR_PMU", "Custo")
                .Columns.Item("VLR_PMU").ValueType = GetType(Decimal)
                .Columns.Item("VLR_PMU").Width = 70
                .Columns.Item("VLR_PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_PMU").DefaultCellStyle.Font = FontDefault

                .Columns.Add("VLR_LUCRO_BRUTO", "Bruto")
                .Columns.Item("VLR_LUCRO_BRUTO").ValueType = GetType(Decimal)
                .Columns.Item("VLR_LUCRO_BRUTO").Width = 70
                .Columns.Item("VLR_LUCRO_BRUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_LUCRO_BRUTO").DefaultCellStyle.Font = FontDefault

                .Columns.Add("VLR_DESCONTO", "Desc.")
                .Columns.Item("VLR_DESCONTO").ValueType = GetType(Decimal)
                .Columns.Item("VLR_DESCONTO").Width = 70
                .Columns.Item("VLR_DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_DESCONTO").DefaultCellStyle.Font = FontDefault

                .Columns.Add("VLR_IMPOSTO", "Imp.")
                .Columns.Item("VLR_IMPOSTO").ValueType = GetType(Decimal)
                .Columns.Item("VLR_IMPOSTO").Width = 70
                .Columns.Item("VLR_IMPOSTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_IMPOSTO").DefaultCellStyle.Font = FontDefault
                ' Visibility follows _bImposto, which Carregar also uses to include or exclude tax
                ' from the net value; the tax cell is filled in either case.
                .Columns.Item("VLR_IMPOSTO").Visible = _bImposto

                .Columns.Add("VLR_COMISSAO", "Comis.")
                .Columns.Item("VLR_COMISSAO").ValueType = GetType(Decimal)
                .Columns.Item("VLR_COMISSAO").Width = 70
                .Columns.Item("VLR_COMISSAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_COMISSAO").DefaultCellStyle.Font = FontDefault

                .Columns.Add("VLR_LUCRO_LIQUIDO", "Liquido")
                .Columns.Item("VLR_LUCRO_LIQUIDO").ValueType = GetType(Decimal)
                .Columns.Item("VLR_LUCRO_LIQUIDO").Width = 70
                .Columns.Item("VLR_LUCRO_LIQUIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_LUCRO_LIQUIDO").DefaultCellStyle.Font = FontDefault

            End With

        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)
        End Try
    End Sub


    Private Sub FormDetalhe_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Order matters, because Carregar adds rows by position and needs the columns from
            ' Desenhar to exist first. Errors from either method are shown here, and the form
            ' stays open.
            Desenhar()
            Carregar()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDetalhe_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub Sair()
        Me.Close()
    End Sub

    Private Sub FormDetalhe_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try

            ' Escape and F9 both close the form through Sair; other keys are ignored here.
            Select Case e.KeyValue

                Case Keys.Escape, Keys.F9
                    Sair()

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDetalhe_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ProdutoDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ProdutoDataGridView.SelectionChanged
        Try

            ' CurrentRow is read only when the grid has at least one row.
            If ProdutoDataGridView.Rows.Count > 0 Then

                '   Pega Indice do Grid
                Dim IndiceG As Integer = ProdutoDataGridView.CurrentRow.Index

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDetalhe_SizeChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
