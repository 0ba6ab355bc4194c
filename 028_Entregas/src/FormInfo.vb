''' <summary>
''' Shows the product lines of one sale in a grid and closes when the user asks or when nothing is
''' found. The caller fills the three public string fields, and may hand over a connection in
''' _oConexao, before the form loads. Load binds the shared command object to a connection. Shown
''' then calls CarregaDados, which rebuilds the grid columns through Desenhar, runs the query built
''' by ClassComando.Produto and adds one grid row per result row. The button and two key values all
''' end in Sair, which closes the form.
''' </summary>
Public Class FormInfo
    ''' <summary>
    ''' Passed with _sLoja and _sDtaVda as the arguments of ClassComando.Produto; none of the three
    ''' is checked for empty before the query runs.
    ''' </summary>
    Public _sNroVda As String = String.Empty
    Public _sDtaVda As String = String.Empty
    Public _sLoja As String = String.Empty

    ''' <summary>
    ''' Declared as Object, so the state check in FormInfo_Load is late bound; a plain Object has no
    ''' state member, so that check throws and the catch opens a new connection.
    ''' </summary>
    Public _oConexao = New Object
    Dim _oComando As New Conexao.GenericCommand
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Replaced with a fresh table on every load, so rows from an earlier query never carry over.
    ''' </summary>
    Dim _dtProd As New DataTable

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try

            ' Guards against a second run while one is in progress, which matters because the key
            ' handler calls this method directly rather than through a click.
            If F9Button.Enabled Then

                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CarregaDados()

        Dim FrmAlerta As New Auxiliares.FrmShowAlert

        Try

            My.Application.DoEvents()
            FrmAlerta.lblMSG.Text = "Verificando Venda!"
            FrmAlerta.Show(Me)
            ' The load runs on the UI thread and blocks it, so the alert and its label are
            ' refreshed here to paint the message before the query starts.
            FrmAlerta.Refresh()
            FrmAlerta.lblMSG.Refresh()

            ' Columns are rebuilt first, and the values added below are matched to them by
            ' position, so the column order here and the argument order of Rows.Add must stay in
            ' step.
            Desenhar()

            _oComando.CommandText = ClassComando.Produto(_sNroVda, _sLoja, _sDtaVda)

            _dtProd = New DataTable

            ' A failed read and an empty result are handled alike: both show the message and leave
            ' the grid empty, which then makes FormInfo_Shown close the form.
            If _oAdo.GenericReadSql(_dtProd, _oComando, "Itens", Nothing, True) AndAlso _dtProd.Rows.Count > 0 Then

                For I As Integer = 0 To _dtProd.Rows.Count - 1

                    With _dtProd.Rows(I)

                        ' Each numeric field goes through FormatDec with the configured decimal
                        ' places and is then converted to Decimal, matching the Decimal ValueType
                        ' that Desenhar sets on those columns.
                        ProdutosDataGridView.Rows.Add(.Item("COD_PRODUTO"),
                                                      .Item("DSC_PRODUTO"),
                                      Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("QTD_PEDIDO"), Almevik.ProPublicas.iCasasQtd, True)),
                                      Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("VLR_ITEM"), Almevik.ProPublicas.iCasasVlr, True)),
                                      Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("VLR_DESC_TOTAL"), Almevik.ProPublicas.iCasasVlr, True)),
                                      Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("VLR_LIQUIDO"), Almevik.ProPublicas.iCasasVlr, True)),
                                      .Item("FLG_CONTROLE"))

                        ' Only the exact text S marks a row green; any other value, including
                        ' lowercase s or blank, keeps the default colour.
                        If .Item("FLG_CONTROLE").ToString = "S" Then
                            ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).DefaultCellStyle.BackColor = Color.LightGreen
                        End If

                    End With

                Next

            Else

                MessageBox.Show(Me, "Não Foi Possível Encontrar os Produtos da Venda: " & _sNroVda & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            ' Wraps the error with the method name; FormInfo_Shown is where it is finally
            ' displayed.
            Throw New Exception("Erro CarregaDados" & vbNewLine & ex.Message)

        Finally
            ' Runs after success, empty result and error alike, so the alert is closed on every
            ' path.
            Auxiliares.Auxiliar.FechaShow(FrmAlerta)
        End Try

    End Sub

    Private Sub Desenhar()

        ' One font instance is shared by the cells and headers of every column.
        Dim font As New System.Drawing.Font("Arial", 10)

        Try

            ' Clearing rows and columns lets each call rebuild the grid from scratch without
            ' duplicate columns.
            ProdutosDataGridView.Rows.Clear()
            ProdutosDataGridView.Columns.Clear()

            With ProdutosDataGridView

                .Columns.Add("COD_PRODUTO", "Código")
                .Columns("COD_PRODUTO").Width = 120
                .Columns("COD_PRODUTO").DefaultCellStyle.Font = font
                .Columns("COD_PRODUTO").HeaderCell.Style.Font = font

                .Columns.Add("DSC_PRODUTO", "Descrição")
                .Columns("DSC_PRODUTO").Width = 180
                .Columns("DSC_PRODUTO").DefaultCellStyle.Font = font
                .Columns("DSC_PRODUTO").HeaderCell.Style.Font = font

                .Columns.Add("QTD_PEDIDO", "Qtd")
                .Columns("QTD_PEDIDO").Width = 70
                .Columns("QTD_PEDIDO").ValueType = GetType(System.Decimal)
                .Columns("QTD_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_PEDIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_PEDIDO").DefaultCellStyle.Font = font
                .Columns("QTD_PEDIDO").HeaderCell.Style.Font = font

                .Columns.Add("VLR_ITEM", "Unitario")
                .Columns("VLR_ITEM").Width = 90
                .Columns("VLR_ITEM").ValueType = GetType(System.Decimal)
                .Columns("VLR_ITEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_ITEM").DefaultCellStyle.Font = font
                .Columns("VLR_ITEM").HeaderCell.Style.Font = font

                .Columns.Add("VLR_DESC_TOTAL", "Desc.$")
                .Columns("VLR_DESC_TOTAL").Width = 70
                .Columns("VLR_DESC_TOTAL").ValueType = GetType(System.Decimal)
                .Columns("VLR_DESC_TOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_DESC_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_DESC_TOTAL").DefaultCellStyle.Font = font
                .Columns("VLR_DESC_TOTAL").HeaderCell.Style.Font = font

                .Columns.Add("VLR_LIQUIDO", "Líquido")
                .Columns("VLR_LIQUIDO").Width = 90
                .Columns("VLR_LIQUIDO").ValueType = GetType(System.Decimal)
                .Columns("VLR_LIQUIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_LIQUIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_LIQUIDO").DefaultCellStyle.Font = font
                .Columns("VLR_LIQUIDO").HeaderCell.Style.Font = font

                .Columns.Add("FLG_CONTROLE", "Controlado")
                .Columns("FLG_CONTROLE").Width = 90
                .Columns("FLG_CONTROLE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("FLG_CONTROLE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("FLG_CONTROLE").DefaultCellStyle.Font = font
                .Columns("FLG_CONTROLE").HeaderCell.Style.Font = font


            End With

        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub FormInfo_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try

            Try

                ' Reads as: if the connection is Closed, replace it with GenericConnection; a
                ' connection handed in already open is kept.
                If Not _oConexao.state <> ConnectionState.Closed Then _oConexao = Conexao.GenericCommand.GenericConnection

            Catch ex As Exception

                ' Reached when _oConexao is still the plain Object from its initializer or
                ' otherwise lacks a readable state member.
                _oConexao = Conexao.GenericCommand.GenericConnection

            End Try

            _oComando.Connection = _oConexao


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormInfo_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Try

            CarregaDados()

            ' No rows means nothing to show, so the form closes right after appearing.
            If ProdutosDataGridView.RowCount = 0 Then Sair()

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormInfo_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub Sair()

        Try
            Close()

        Catch ex As Exception
            ' Rethrows with the method name so the message box in F9Button_Click shows where the
            ' close failed.
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)

        End Try
    End Sub

    Private Sub FormInfo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            ' Key values 27 and 120 both act as the button; other keys pass through unhandled.
            Select Case e.KeyValue

                Case 27, 120
                    F9Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception

        End Try

    End Sub

End Class
