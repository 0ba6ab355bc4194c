' Loads the items of an existing purchase order into the product grid and then saves the grid back
' as an order header. The Shown handler sets the status label from the order row, reads three
' configuration flags and fills dtProduto. When history checking is on, it also loads purchase
' history for every listed product. InsertPedido then totals the grid and either updates the
' current order or inserts a new one under the next order number. Both routines share drPedido,
' drFabricante, oComando and the alert window, so the grid must be filled before InsertPedido
' runs.
Imports System.Windows.Forms
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.Util
Imports Conexao.GenericCommand
Imports System.Text
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports ReportWindow
Imports System.IO
Imports Conexao.ADOSeven
Imports Microsoft.Reporting.WinForms
Imports Auxiliares
Imports Produto_Etiqueta
Imports Almevik

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after the form is first displayed and keeps an "Aguarde" alert open while the order's
    ''' items and history load.
    ''' </summary>
    Private Sub FormCpa011_Show(sender As Object, e As EventArgs) Handles Me.Shown
        Dim dtData As New DataTable
        Dim dtProd As New DataTable
        Dim sPath As String = New String("")
        Dim sTecnica As String = New String("")
        Dim sForca As String = New String("")
        Dim sbComando As New StringBuilder

        Try
            ' -1 means no grid row is selected, so later handlers do not act on a row from an
            ' earlier load.
            Me._selectedRowIndex = -1
            Me.iRow = -1
            ' Closes any alert still open before a new one is created, so only one alert window
            ' exists at a time.
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            Me._oComando.Connection = GenericConnection

            ' When debug.ini exists in the current directory, its Geral/Path entry is read into
            ' sPath. When the file is absent or the entry is empty, sPath falls back to the
            ' current directory.
            If IO.File.Exists(CurDir() & "\debug.ini") Then
                objINI.VarIni("Geral", "Path", sPath, CurDir() & "\debug.ini", "R")
            End If
            If sPath = String.Empty Then
                sPath = CurDir()
            End If

            ' Status F gives FINALIZADO and R gives RECEBIDO. Status G looks at FLAG_PEDIDO: R
            ' gives RECEBIDO, T gives TRANSMITIDO and anything else gives GERADO. Any other status
            ' leaves the label unchanged.
            If Me.drPedido("STATUS_PEDIDO") = "F" Then
                Me.StatusLabel.Text = "FINALIZADO"
            ElseIf Me.drPedido("STATUS_PEDIDO") = "G" Then
                If Me.drPedido("FLAG_PEDIDO") = "R" Then
                    Me.StatusLabel.Text = "RECEBIDO"
                ElseIf Me.drPedido("FLAG_PEDIDO") = "T" Then
                    Me.StatusLabel.Text = "TRANSMITIDO"
                Else
                    Me.StatusLabel.Text = "GERADO"
                End If
            ElseIf Me.drPedido("STATUS_PEDIDO") = "R" Then
                Me.StatusLabel.Text = "RECEBIDO"
            End If

            '*********************************************************************************
            Me.oComando.Connection = GenericConnection
            ' Clears parameters left from earlier commands so they are not sent with the item
            ' query built below.
            Me.oComando.Parameters.Clear()

            '*********************************************************************************
            Call Configuracao(Me, "Compra", "Verifica Historico", Me._sHist,
                                        ProPublicas.ConfiguracaoEnum.Registro, String.Empty, sCodLoja, TipoConexao.Cpa, "R")
            ' An empty setting is treated as "N", which turns the history lookup off.
            If Me._sHist = String.Empty Then
                Me._sHist = "N"
            End If

            '*********************************************************************************
            sTecnica = "N"
            Call Configuracao(Me, "GERAL", "Descricao Tecnica", sTecnica,
                                        ProPublicas.ConfiguracaoEnum.Registro, String.Empty, sCodLoja, TipoConexao.Cpa, "R")
            Me._bTecnica = sTecnica.ToUpper = "S"

            '*********************************************************************************
            Call Configuracao(Me, "Compra", "Forca Sugestao", sForca,
                                        ProPublicas.ConfiguracaoEnum.Registro, String.Empty, sCodLoja, TipoConexao.Cpa, "R")
            ' sForca starts empty, so _bForca is True only when the setting is "S" in either case.
            Me._bForca = sForca.ToUpper = "S"

            '*********************************************************************************

            If Me.drPedido("STATUS_PEDIDO") = "F" AndAlso Me.drPedido("NRO_NOTA") IsNot DBNull.Value Then
                ' A finalized order that has an invoice number reads its items through the invoice
                ' query, keyed by both the invoice and the order. Any other order reads its items
                ' by order id alone, with the values trimmed.
                Me.oComando.CommandText = CommandManutencao.ItensManutencao()
                Me.oComando.Parameters.AddWithValue("@NRONOTA", Trim(Me.drPedido("NRO_NOTA")))
                Me.oComando.Parameters.AddWithValue("@IDEPEDIDO", Trim(Me.drPedido("IDE_PEDIDO")))
            Else
                Me.oComando.CommandText = CommandManutencao.PedidoProdManutencao()
                Me.oComando.Parameters.AddWithValue("@IDEPEDIDO", Trim(Me.drPedido("IDE_PEDIDO")))
            End If

            ' The grid is filled only when the read reports success. Otherwise the user is told
            ' there are no items.
            If Me._adoSql.GenericReadSql(Me.dtProduto, Me.oComando, "Produto", Nothing, True) Then
                Call Me.Preencher(False)

                '******************************
                If Me._sHist.ToUpper = "S" Then
                    FechaShow(_oMsg)
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Verificando Produtos/Historico..."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    ' Builds a comma-separated list of quoted product codes with each single quote
                    ' doubled. For example, codes A1 and O'X give 'A1', then a new line starting
                    ' with ,'O''X'.
                    For i As Integer = 0 To Me.dtProduto.Rows.Count - 1
                        If sbComando.ToString.Trim <> String.Empty Then
                            sbComando.Append(",")
                        End If
                        sbComando.AppendLine("'" & Replace(Convert.ToString(Me.dtProduto.Rows(i)("cod_produto")), "'", "''") & "'")
                    Next

                    ' With no products the list stays empty, the history query is skipped and
                    ' _purchaseHistoryData keeps whatever it held before.
                    If sbComando.ToString.Trim <> String.Empty Then
                        _purchaseHistoryData = New DataSet
                        Me._oComando.CommandText = Almevik.StringConexao.Historico(Almevik.ProPublicas.sCodLoja, sbComando.ToString, String.Empty)
                        Me._historyAdo.GenericReadSql(Me._purchaseHistoryData, Me._oComando, "Prod", Nothing, False)
                    End If
                    FechaShow(_oMsg)
                End If
                '******************************
                If Me.ProdutosDataGridView.RowCount > 0 Then
                    ' Sorts by the description column ascending, but only when the grid has rows.
                    Me.ProdutosDataGridView.Sort(Me.ProdutosDataGridView.Columns(Colunas.Descricao), ListSortDirection.Ascending)
                End If
                Call AtualizaGrid(True, False)
                ' The grid is left disabled. Then Botao(True) runs and the F8 button's click
                ' handler is invoked directly.
                Me.ProdutosDataGridView.Enabled = False
                Call Botao(True)
                Call F8Button_Click(sender, New EventArgs)
            Else
                MessageBox.Show(Me, "Não Há Itens Para Esta Seleção.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa011_Show", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including errors, so the alert never stays open after loading.
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the order header is written. It returns False when there are no
    ''' items, when the command fails or when an exception occurs, and each of these cases shows a
    ''' message first.
    ''' </summary>
    Private Function InsertPedido() As Boolean
        Dim sDSC As String = String.Empty
        Dim dbTot As Decimal = 0
        Dim sNroPedido As String = String.Empty
        Dim dtPed As New DataTable
        Dim cmd As New GenericCommand
        Dim bOK As Boolean

        Try
            Me.oMsg = New FrmShowAlert
            Me.oMsg.lblMSG.Text = "Gravando Pedido"
            Me.oMsg.lblMSG.Refresh()
            Me.oMsg.Show(Me)
            Me.oMsg.Refresh()

            bOK = True
            ' _differs True means a new header will be inserted. It turns False only when the
            ' current order is reused.
            Me._differs = True

            ' The current order is reused only when its status is still G and its COD_RELACIONA
            ' matches the selected manufacturer. In that case its number is kept and it becomes
            ' drPedidoNew.
            If Me.drPedido IsNot Nothing AndAlso Me.drPedido("STATUS_PEDIDO") = "G" AndAlso Me.drFabricante("COD_FABRICANTE") = Me.drPedido("COD_RELACIONA") Then
                Me.drPedidoNew = Me.drPedido
                sNroPedido = Me.drPedido("NRO_PEDIDO")
                Me._differs = False
            Else
                Me.oComando.CommandText = StringConexao.NextPed()
                Me.oComando.Parameters.Clear()
                Me.oComando.Parameters.AddWithValue("@CODLOJA", Me.drPedido("cod_loja"))
                Me.oComando.Parameters.AddWithValue("@CODRELACIONA", Me.drFabricante("COD_FABRICANTE"))
                If Me._adoSql.GenericReadSql(dtPed, Me.oComando, "Pedido", Nothing, True) Then
                    ' sNroPedido is still empty in this branch, so it takes NextPed's number, or 1
                    ' when NextPed returns no row.
                    If sNroPedido = String.Empty Then
                        If dtPed.Rows.Count > 0 Then
                            sNroPedido = dtPed.Rows(0)("NRO_PEDIDO")
                        Else
                            sNroPedido = 1
                        End If
                    End If
                End If
            End If

            ' The emission date comes from Util.PegaData, converted to text by DToST.
            sDSC = Me.oData.DToST(Util.PegaData, False)
            Me.iQtdPedido = 0
            ' Sums the TOTAL and COMPRA cells of every grid row. For example, rows with totals
            ' 10.5 and 4.5 and purchases 3 and 2 give dbTot 15 and iQtdPedido 5.
            For i = 0 To Me.ProdutosDataGridView.Rows.Count - 1
                dbTot += Me.ProdutosDataGridView.Rows(i).Cells("TOTAL").Value
                Me.iQtdPedido += Me.ProdutosDataGridView.Rows(i).Cells("COMPRA").Value
            Next

            With Me.oComando.Parameters
                .Clear()
                .AddWithValue("@NROPEDIDO", sNroPedido)
                .AddWithValue("@CODRELACIONA", Me.drFabricante("cod_fabricante"))
                .AddWithValue("@CODUSER", Almevik.ProPublicas.sUser)
                .AddWithValue("@DTAEMISSAO", sDSC)
                ' A reused order keeps its own header text. A new order gets "MANUTENÇÃO".
                If Me.drPedido IsNot Nothing AndAlso Me.drPedido("STATUS_PEDIDO") = "G" AndAlso Me.drFabricante("COD_FABRICANTE") = Me.drPedido("COD_RELACIONA") Then
                    .AddWithValue("@DSCCABECARIO", Me.drPedido("DSC_CABECARIO"))
                Else
                    .AddWithValue("@DSCCABECARIO", "MANUTENÇÃO")
                End If

                .AddWithValue("@DTAENTREGA", DBNull.Value)
                .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
                .AddWithValue("@FLAGTAB", "G")
                .AddWithValue("@STATUSPEDIDO", "G")
                .AddWithValue("@PERDESF", 0)
                .AddWithValue("@PERDES1", 0)
                .AddWithValue("@PERDES2", 0)
                .AddWithValue("@PERDES3", 0)
                .AddWithValue("@VLRFRETE", 0)
                .AddWithValue("@VLRRETIDO", 0)
                .AddWithValue("@VLROUTROS", 0)
                .AddWithValue("@VLRSUBSTITUICAO", 0)
                ' Gross and net value are both the grid total, because every discount, freight and
                ' tax field is sent as zero.
                .AddWithValue("@VLRBRUTO", dbTot)
                .AddWithValue("@VLRLIQUIDO", dbTot)
                .AddWithValue("@VLRIPI", 0)
                .AddWithValue("@VLRREPASSE", 0)
                .AddWithValue("@VLRDESF", 0)
                .AddWithValue("@VLRDES1", 0)
                .AddWithValue("@VLRDES2", 0)
                .AddWithValue("@VLRDES3", 0)
                .AddWithValue("@FLAGPEDIDO", "G")
                .AddWithValue("@CODLOJA", Me.drPedido("cod_loja"))
                .AddWithValue("@FLAGRELACIONA", "F")
                ' @IDEPEDIDO is added only on the update path, where AtuPedido needs it to
                ' identify the existing order.
                If Not Me._differs Then .AddWithValue("@IDEPEDIDO", Me.drPedidoNew("IDE_PEDIDO"))
            End With

            If Me._differs Then
                Me.oComando.CommandText = StringConexao.InsertPedido()
                ' Both the total and the quantity must be positive. Otherwise nothing is written
                ' and the function returns False.
                If dbTot > 0 AndAlso Me.iQtdPedido > 0 Then
                    If Me._adoSql.GenericExecSqlNonQuery(Me.oComando, True, False, True, True) = False Then
                        bOK = False
                    Else
                        ' After a successful insert, the new order is read back by manufacturer,
                        ' store and number, with the number's quotes doubled. If no row comes
                        ' back, drPedidoNew keeps its previous value.
                        Me.oComando.CommandText = StringConexao.Pedido(Me.drFabricante("COD_FABRICANTE"), "F", Me.drPedido("cod_loja"), String.Empty, False)
                        Me.oComando.CommandText &= " AND NRO_PEDIDO = '" & Replace(sNroPedido, "'", "''") & "' "
                        dtPed = New DataTable
                        If Me._adoSql.GenericReadSql(dtPed, Me.oComando, "Pedido", Nothing, True) Then
                            If dtPed.Rows.Count > 0 Then
                                Me.drPedidoNew = dtPed.Rows(0)
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show("Não Há Itens Selecionado Para o Pedido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    bOK = False
                End If
            Else
                ' The update path reuses the same parameter set, which includes the existing
                ' order's IDE_PEDIDO.
                Me.oComando.CommandText = StringConexao.AtuPedido()
                If dbTot > 0 AndAlso Me.iQtdPedido > 0 Then
                    If Me._adoSql.GenericExecSqlNonQuery(Me.oComando, False, False, True, True) = False Then
                        bOK = False
                    End If
                Else
                    MessageBox.Show("Não Há Itens Selecionado Para o Pedido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    bOK = False
                End If
            End If
        Catch ex As SqlException
            ' SQL Server error 2627 is a unique or primary key violation, reported here as an
            ' order number that already exists.
            If ex.Number = 2627 Then
                MessageBox.Show("Numero de Pedido já Existente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show(ex.Message, "Erro Insert Pedido SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            bOK = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Insert Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bOK = False
        Finally
            ' Runs on every path, so the "Gravando Pedido" alert always closes before the result
            ' is returned.
            FechaShow(Me.oMsg)
        End Try
        Return bOK
    End Function

End Class
