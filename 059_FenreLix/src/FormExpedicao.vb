' Runs the expedition check of a quote: its items load into a grid, and each product, quantity and
' batch entered raises the met quantity of a matching row, splitting rows when another batch is
' used. _drOrc holds the chosen quote, _dtItens the items as loaded, and the grid is the working
' copy that GravaOrc turns into one batch of ClassComando updates. F12 needs every row fully met,
' asks for volume data and writes the items with quote status 'C'; F9 abandons, optionally saving
' the items without a status change. F7 prints the report and sets the expedition flag, or opens a
' label dialog for a quote with an invoice number.
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Conexao
Imports Conexao.Util
Imports Almevik.Formbrowser
Imports Almevik.ProPublicas
Imports Auxiliares
Imports System.Windows.Forms

Public Class FormExpedicao
    ''' <summary>
    ''' One command object serves every query and update on this screen: each step overwrites
    ''' CommandText before running it. Its Connection is handed to VerDadosInicial at load.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Row of the quote picked in the search, or Nothing while no quote is loaded. Most handlers
    ''' branch on it. DadosAntesConfirmacao writes the transport fields into it before UpdateOrc
    ''' reads them, and LimpaTela resets it.
    ''' </summary>
    Private _drOrc As DataRow = Nothing
    ''' <summary>
    ''' Status window shared by F7 and VerificaItensOrc. Preenche and PesquisaProduto declare their
    ''' own local window of the same name instead.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Product found by the last product search. The lot and quantity boxes do nothing until it is
    ''' set, and LimpaProd resets it to Nothing.
    ''' </summary>
    Private _drProd As DataRow
    Private _dsLote As New DataSet
    ''' <summary>
    ''' Items exactly as Preenche loaded them. VerificaItensOrc compares the grid against this
    ''' snapshot to decide whether to offer a save.
    ''' </summary>
    Private _dtItens As New DataTable
    ''' <summary>
    ''' Mirrors whether the quantity box is enabled. When it is not, a found product is entered with
    ''' quantity 1 without stopping at the quantity box.
    ''' </summary>
    Private _bF4 As Boolean
    ''' <summary>
    ''' Toggled by Alt+C only while no quote is loaded. When True, a quote number typed in the box
    ''' is searched with flag 'C' instead of 'V'.
    ''' </summary>
    Private bFinalizado As Boolean


    ''' <summary>
    ''' Setting EXPEDICAO/QUANTIDADE; with 'S', LimpaTela turns typed-quantity mode back on after
    ''' every clear.
    ''' </summary>
    Private _sQtd As New String(String.Empty)
    ''' <summary>
    ''' Setting EXPEDICAO/DESCRICAO TECNICA; with 'S', the grid shows the technical description and
    ''' the report is told to use it.
    ''' </summary>
    Private _sTecnica As New String(String.Empty)
    ''' <summary>
    ''' Setting EXPEDICAO/EXIBIR ENDERECO; with 'C' or 'Q', F7 replaces the delivery address fields
    ''' of the report with the contract's.
    ''' </summary>
    Private _sExibirEndereco As New String(String.Empty)

    ''' <summary>
    ''' Opens the quote search with no number, date or flag, so any quotes found are shown in the
    ''' browser for selection. The button stays disabled during the search, so a second F3 arriving
    ''' through the form's KeyDown, which calls this handler directly, fails the Enabled check and
    ''' is ignored.
    ''' </summary>
    Private Sub F3Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F3Button.Click
        Try
            If F3Button.Enabled Then
                F3Button.Enabled = False
                PesquisaOrcamento(String.Empty, String.Empty, String.Empty)
                F3Button.Enabled = True
            End If

        Catch ex As Exception
            F3Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Switches typed-quantity mode on or off, but only while the grid has rows; with an empty grid
    ''' it just sends focus to the quote box. The button text turns blue while the mode is on.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F4Button.Click
        Try
            If ProdutoDataGridView.RowCount > 0 Then
                _bF4 = Not _bF4
                QuantidadeTextBox.Enabled = _bF4
                ' If the quantity box is disabled and still reports focus, focus moves to the lot
                ' box; in every other case it goes to the product box.
                If QuantidadeTextBox.Enabled = False AndAlso QuantidadeTextBox.Focused Then
                    LoteTextBox.Select()
                Else
                    ProdutoTextBox.Select()
                End If
                If _bF4 = False Then
                    F4Button.ForeColor = Color.Black
                Else
                    F4Button.ForeColor = Color.Blue
                End If
            Else
                OrcamentoTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' With a quote loaded, prints the expedition report. If the quote row has a non-blank NRO_NOTA
    ''' column, it opens the NF-e volume label dialog with that row instead. The button is disabled
    ''' during the work and re-enabled afterwards or on error. The Finally block closes the status
    ''' window and disposes the report form on every path.
    ''' </summary>
    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7Button.Click


        Dim frmrel As FormReport = Nothing
        Dim dt As New DataTable
        Dim ds As New DataSet
        Try
            If F7Button.Enabled Then
                F7Button.Enabled = False
                If Not _drOrc Is Nothing AndAlso _drOrc("NRO_ORCAMENTO").ToString() <> String.Empty Then
                    Auxiliar.FechaShowAndNull(_oMsg)
                    Dim iIdx As Integer = 1
                    ' NRO_NOTA is checked only when the row has that column; a quote row without
                    ' it always takes the report branch.
                    If _drOrc.Table.Columns.Contains("NRO_NOTA") AndAlso _drOrc("NRO_NOTA").ToString().Trim <> "" Then iIdx = 2

                    Select Case iIdx
                        Case 1
                            _oMsg = New FrmShowAlert
                            _oMsg.lblMSG.Text = "Gerando Relatorio"
                            _oMsg.Show(Me)
                            _oMsg.Refresh()

                            ' The quote date goes through DToST and the store comes from
                            ' ProPublicas.sCodLoja, matching the form used when the items were
                            ' loaded.
                            _oComando.CommandText = ClassComando.Expedicao(CStr(_drOrc("NRO_ORCAMENTO")), _oData.DToST(CDate(_drOrc("DTA_ORCAMENTO"))), Almevik.ProPublicas.sCodLoja)
                            If _oAdo.GenericReadSql(dt, _oComando, "Expedicao") Then
                                If dt.Rows.Count > 0 Then

                                    ' When the landline is blank, the cellphone number takes its
                                    ' place and the area code is cleared. Like the address edits
                                    ' below, this changes row 0 only.
                                    If dt.Rows(0)("nro_fone").ToString = String.Empty Then
                                        dt.Rows(0)("nro_ddd") = ""
                                        dt.Rows(0)("nro_fone") = dt.Rows(0)("nro_celular").ToString
                                    End If


                                    ' The delivery CEP is normalised to 8 digits with a hyphen
                                    ' after the fifth. Example: "1310100" loses nothing to the
                                    ' Replace, becomes "01310100" after PadLeft, and ends as
                                    ' "01310-100"; "01310-100" comes out unchanged.
                                    Dim sStrCep As String
                                    sStrCep = dt.Rows(0)("cep_entrega").ToString.Trim

                                    If sStrCep <> String.Empty Then
                                        sStrCep = sStrCep.Replace("-", "").PadLeft(8, "0")
                                        sStrCep = sStrCep.Insert(5, "-")
                                        dt.Rows(0)("cep_entrega") = sStrCep
                                    End If


                                    dt.Rows(0)("mun_entrega") = dt.Rows(0)("mun_entrega").ToString

                                    ' With 'C', the contract's CEP, neighbourhood and municipality
                                    ' always replace the delivery ones. With 'Q', they do so only
                                    ' when end_entrega is blank. Any other value, including 'E'
                                    ' set before the settings are read, keeps the delivery fields.
                                    ' A blank contract CEP is still written, leaving cep_entrega
                                    ' empty.
                                    If _sExibirEndereco = "C" OrElse _sExibirEndereco = "Q" Then
                                        If _sExibirEndereco = "C" OrElse dt.Rows(0)("end_entrega").ToString = String.Empty Then
                                            sStrCep = dt.Rows(0)("nro_cep").ToString.Trim

                                            If sStrCep <> String.Empty Then
                                                sStrCep = sStrCep.Replace("-", "").PadLeft(8, "0")
                                                sStrCep = sStrCep.Insert(5, "-")
                                            End If

                                            dt.Rows(0)("cep_entrega") = sStrCep
                                            dt.Rows(0)("bai_entrega") = dt.Rows(0)("bairro").ToString
                                            dt.Rows(0)("mun_entrega") = dt.Rows(0)("municipio").ToString

                                        End If
                                    End If


                                    ' The report form receives the whole dataset. Its
                                    ' technical-description switch follows the same setting as the
                                    ' grid.
                                    frmrel = New FormReport
                                    frmrel._dtReport = dt
                                    frmrel._bTecnica = (_sTecnica.ToUpper() = "S")
                                    frmrel._iRel = FormRelatorio.Relatorio.Expedicao
                                    frmrel.WindowState = FormWindowState.Maximized
                                    frmrel.StartPosition = FormStartPosition.CenterScreen
                                    Auxiliar.FechaShowAndNull(_oMsg)
                                    frmrel.ShowDialog(Me)

                                    ' The expedition flag is set to "S" only after the report
                                    ' dialog closes, and only when the query returned rows. The
                                    ' result of the update is not checked.
                                    _oComando.CommandText = ClassComando.UpdateExpedicao(Almevik.ProPublicas.sCodLoja, _drOrc("NRO_ORCAMENTO"), _oData.DToST(CDate(_drOrc("DTA_ORCAMENTO"))), "S")
                                    _oAdo.GenericExecSqlNonQuery(_oComando)

                                End If

                                End If
                        Case 2

                            ' The label path passes the quote row as it stands and makes no
                            ' database change here.
                            Dim frmEtq As New TorneRia.FormImpEtqNFeVolume
                            frmEtq.odrInfo = _drOrc
                            frmEtq.ShowDialog(Me)

                    End Select


                Else
                    MessageBox.Show(Me, "Não Existe Orçamento Selecionado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                F7Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
            If frmrel IsNot Nothing Then frmrel.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' With a quote loaded, asks before abandoning it. Without a quote, closes the form.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Dim sMsg As String
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False

                If Not _drOrc Is Nothing Then

                    If _drOrc.Table.Columns.Contains("NRO_NOTA") AndAlso _drOrc("NRO_NOTA").ToString().Trim <> "" Then
                        sMsg = "Abandonar Operação ?"
                    Else
                        sMsg = "Abandonar Conferência ?"
                    End If
                    If MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' A save is offered only when VerificaItensOrc finds a grid quantity that
                        ' differs from the load. GravaOrc(False) writes the item rows but not the
                        ' quote status or transport data. The screen is cleared and product entry
                        ' disabled whether or not anything was saved.
                        If VerificaItensOrc() Then
                            If MessageBox.Show(Me, "Grava as Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                GravaOrc(False)
                            End If
                        End If

                        LimpaTela()
                        HabilitaCampo(False)
                    Else

                        ' Answering No keeps the quote loaded and returns to product entry.
                        ProdutoTextBox.Select()
                    End If

                Else
                    sair()
                End If
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the expedition in a fixed order. VerificaProd must find every row fully met. The
    ''' volume dialog must close with OK. Only then does GravaOrc(True) write the quote status and
    ''' items together. Cancelling the dialog leaves the quote and grid as they were. A failed write
    ''' keeps the screen so the user can retry.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim sMsg As String
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False

                ' sMsg comes back with one line per row whose met quantity differs from its
                ' ordered quantity, and is shown below.
                If VerificaProd(sMsg) Then

                    If DadosAntesConfirmacao() Then
                        If GravaOrc(True) Then
                            LimpaProd()
                            LimpaTela()
                            HabilitaCampo(False)
                            OrcamentoTextBox.Select()
                        Else
                            MessageBox.Show(Me, "Não Foi Possível Gravar Orcamento!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Else
                    MessageBox.Show(Me, "Existe Produto Com Quantidades Diferentes!" & vbCrLf & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                F12Button.Enabled = True

            End If
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Moves an entered quantity of the batch in drlote onto another grid row of the same product
    ''' already holding that batch. If that row has room, only its met quantity grows. Otherwise, if
    ''' the row at iPosicao has room, its ordered quantity moves as well. Example: row iPosicao at
    ''' 10 ordered/4 met, other row at 2/2, entry 3: the other row becomes 5/5 and row iPosicao 7
    ''' ordered, so the total ordered stays 12. A True result tells Preenchegrid that no new row is
    ''' needed.
    ''' </summary>
    Private Function BuscaLote(ByVal sCodProd As String, ByVal drlote As DataRow, ByVal iPosicao As Integer, ByVal dQtdEntrada As Decimal) As Boolean
        Dim bAchou As Boolean
        Dim dQtdPed As Decimal
        Dim dQtdAte As Decimal
        Try
            bAchou = False
            ' The source row's quantities are read once. dQtdPed is reduced locally as quantity
            ' moves away, and is written back after the loop.
            dQtdPed = ProdutoDataGridView.Rows(iPosicao).Cells("QTD_PEDIDO").Value
            dQtdAte = ProdutoDataGridView.Rows(iPosicao).Cells("QTD_ATENDIDO").Value
            For iIdx As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                With ProdutoDataGridView.Rows(iIdx)
                    If iIdx <> iPosicao AndAlso sCodProd = .Cells("COD_PRODUTO").Value AndAlso .Cells("NRO_LOTE").Value = drlote("NRO_LOTE").ToString Then

                        ' Room means ordered is at least met plus the entry: a row at 5 ordered/3
                        ' met takes 2 but not 3.
                        If .Cells("QTD_PEDIDO").Value >= dQtdEntrada + .Cells("QTD_ATENDIDO").Value Then
                            bAchou = True
                            .Cells("QTD_ATENDIDO").Value = objAUX.FormatDec(.Cells("QTD_ATENDIDO").Value + dQtdEntrada, ProPublicas.iCasasQtd, True)
                            .Cells("NRO_LOTE").Value = drlote("NRO_LOTE").ToString
                            .Cells("DTA_FABRICACAO").Value = _oData.DToS(CDate(drlote("DTA_FABRICACAO")))
                            .Cells("DTA_VENCIMENTO").Value = _oData.DToS(CDate(drlote("DTA_VENCIMENTO")))
                        Else
                            If dQtdPed >= dQtdEntrada + dQtdAte Then
                                bAchou = True
                                dQtdPed -= dQtdEntrada
                                .Cells("QTD_PEDIDO").Value = objAUX.FormatDec(.Cells("QTD_PEDIDO").Value + dQtdEntrada, ProPublicas.iCasasQtd, True)
                                .Cells("QTD_ATENDIDO").Value = objAUX.FormatDec(.Cells("QTD_ATENDIDO").Value + dQtdEntrada, ProPublicas.iCasasQtd, True)
                                .Cells("NRO_LOTE").Value = drlote("NRO_LOTE").ToString
                                .Cells("DTA_FABRICACAO").Value = _oData.DToS(CDate(drlote("DTA_FABRICACAO")))
                                .Cells("DTA_VENCIMENTO").Value = _oData.DToS(CDate(drlote("DTA_VENCIMENTO")))
                            End If
                        End If
                    End If
                End With
            Next
            ' The source row is rewritten and repainted only when its ordered quantity actually
            ' dropped.
            If bAchou Then
                If ProdutoDataGridView.Rows(iPosicao).Cells("QTD_PEDIDO").Value <> dQtdPed Then
                    ProdutoDataGridView.Rows(iPosicao).Cells("QTD_PEDIDO").Value = objAUX.FormatDec(dQtdPed, ProPublicas.iCasasQtd, True)
                    ProdutoDataGridView.Refresh()
                    Application.DoEvents()
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro " & vbCrLf & ex.Message)
        End Try
        Return bAchou
    End Function

    ''' <summary>
    ''' Shows the volume and weight dialog, prefilled from the quote. It returns True only when the
    ''' dialog closes with OK, and on OK it writes the values back into _drOrc, where UpdateOrc
    ''' reads them. Any exception is reported and makes it return False.
    ''' </summary>
    Private Function DadosAntesConfirmacao()

        Dim frm As FormTRAVolumeInfo = Nothing

        DadosAntesConfirmacao = True
        Try
            frm = New FormTRAVolumeInfo
            frm.oDadosVolumeInfo = New FormTRAVolumeInfo.DadosVolumeInfo()


            ' The dialog is prefilled from _drOrc with the weights at three decimals and the
            ' volume count at none; UpdateOrc later writes the weights with two.
            frm.oDadosVolumeInfo.nvol = _drOrc("tra_nvol").ToString()
            frm.oDadosVolumeInfo.pesoB_transp = objAUX.FormatDec(_drOrc("tra_pesob").ToString(), 3, True)
            frm.oDadosVolumeInfo.pesoL_transp = objAUX.FormatDec(_drOrc("tra_pesol").ToString(), 3, True)
            frm.oDadosVolumeInfo.qvol = objAUX.FormatDec(_drOrc("tra_qvol").ToString(), 0, True)
            DadosAntesConfirmacao = (frm.ShowDialog(Me) = DialogResult.OK)

            If DadosAntesConfirmacao Then

                ' These writes change only the in-memory quote row. They reach the database when
                ' GravaOrc passes that row to UpdateOrc.
                _drOrc("tra_nvol") = frm.oDadosVolumeInfo.nvol.Trim()
                _drOrc("tra_pesob") = frm.oDadosVolumeInfo.pesoB_transp
                _drOrc("tra_pesol") = frm.oDadosVolumeInfo.pesoL_transp
                _drOrc("tra_qvol") = frm.oDadosVolumeInfo.qvol


            End If


        Catch ex As Exception
            DadosAntesConfirmacao = False
            MessageBox.Show(Me, ex.Message, "Erro DadosAntesConfirmacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Function


    ''' <summary>
    ''' Creates the grid columns in a fixed order. The Rows.Add calls in Preenche and Preenchegrid
    ''' pass values by position, so adding, removing or reordering a column must be mirrored there.
    ''' Visible widths grow by the same percentage as the form's width beyond its base size.
    ''' </summary>
    Private Sub DesenharGrid()
        Try
            Dim iTam As Integer
            ' iTam is the extra width in percent. Example: a form 1557 wide gives (1557 - 43) *
            ' 100 / 757 = 200, minus 100 = 100, so CODIGO gets 100 + 100 = 200. A form 800 wide
            ' gives 0 and the base widths. The division is floating point and is rounded back on
            ' assignment to Integer.
            iTam = Me.Size.Width - 43
            iTam = (iTam * 100) / 757
            iTam -= 100

            With ProdutoDataGridView
                .Columns.Add("COD_PRODUTO", "CÓDIGO")
                .Columns("COD_PRODUTO").Width = 100 + ((iTam * 100) / 100)

                .Columns.Add("DSC_PRODUTO", "DESCRIÇÃO")
                .Columns("DSC_PRODUTO").Width = 225 + ((iTam * 225) / 100)

                .Columns.Add("QTD_PEDIDO", "PEDIDO")
                .Columns("QTD_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_PEDIDO").Width = 100 + ((iTam * 100) / 100)
                .Columns("QTD_PEDIDO").ValueType = GetType(System.Decimal)

                .Columns.Add("QTD_ATENDIDO", "ATENDIDO")
                .Columns("QTD_ATENDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_ATENDIDO").Width = 100 + ((iTam * 100) / 100)
                .Columns("QTD_ATENDIDO").ValueType = GetType(System.Decimal)

                .Columns.Add("DSC_FANTASIA", "FABRICANTE")
                .Columns("DSC_FANTASIA").Width = 150 + ((iTam * 225) / 100)

                .Columns.Add("NRO_LOTE", "LOTE")
                .Columns("NRO_LOTE").Width = 100 + ((iTam * 100) / 100)

                ' The value, discount, date and sequence columns are hidden, yet they hold what
                ' Preenchegrid uses to compute VLR_LIQUIDO and what GravaOrc writes back and uses
                ' to match each item row.
                .Columns.Add("VLR_ITEM", "VENDA")
                .Columns("VLR_ITEM").ValueType = GetType(System.Decimal)
                .Columns("VLR_ITEM").Visible = False

                .Columns.Add("VLR_DESCONTO", "DESCONTO")
                .Columns("VLR_DESCONTO").ValueType = GetType(System.Decimal)
                .Columns("VLR_DESCONTO").Visible = False

                .Columns.Add("VLR_LIQUIDO", "VALOR")
                .Columns("VLR_LIQUIDO").ValueType = GetType(System.Decimal)
                .Columns("VLR_LIQUIDO").Visible = False

                .Columns.Add("DTA_FABRICACAO", "FABRICAÇÃO")
                .Columns("DTA_FABRICACAO").Visible = False

                .Columns.Add("DTA_VENCIMENTO", "VENCIMENTO")
                .Columns("DTA_VENCIMENTO").Visible = False

                .Columns.Add("PER_DESC_1", "")
                .Columns("PER_DESC_1").ValueType = GetType(System.Decimal)
                .Columns("PER_DESC_1").Visible = False

                .Columns.Add("PER_DESC_2", "")
                .Columns("PER_DESC_2").ValueType = GetType(System.Decimal)
                .Columns("PER_DESC_2").Visible = False

                .Columns.Add("PER_DESC_3", "")
                .Columns("PER_DESC_3").ValueType = GetType(System.Decimal)
                .Columns("PER_DESC_3").Visible = False

                .Columns.Add("VLR_DESC_1", "")
                .Columns("VLR_DESC_1").ValueType = GetType(System.Decimal)
                .Columns("VLR_DESC_1").Visible = False

                .Columns.Add("VLR_DESC_2", "")
                .Columns("VLR_DESC_2").ValueType = GetType(System.Decimal)
                .Columns("VLR_DESC_2").Visible = False

                .Columns.Add("VLR_DESC_3", "")
                .Columns("VLR_DESC_3").ValueType = GetType(System.Decimal)
                .Columns("VLR_DESC_3").Visible = False

                .Columns.Add("IDE_SEQFIS", "")
                .Columns("IDE_SEQFIS").Visible = False
                .Columns("IDE_SEQFIS").ValueType = GetType(System.Int32)

                .Columns.Add("DSC_OBSERVACAO", "OBSERVACAO")
                .Columns("DSC_OBSERVACAO").Width = 150 + ((iTam * 225) / 100)
            End With
        Catch ex As Exception
            Throw New Exception("Erro DesenhaGrid" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts with typed-quantity mode on and address mode 'E', then connects through
    ''' VerDadosInicial. If the connection fails, the form reports it and closes. Otherwise the
    ''' three EXPEDICAO settings are read in mode "R" for the current store, and the window is
    ''' maximised.
    ''' </summary>
    Private Sub FormExpedicao_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oSrv As Server
        Try
            _bF4 = True
            _sExibirEndereco = "E"

            If Not Almevik.ProPublicas.VerDadosInicial(Me, oSrv, _oComando.Connection, False, False, sCodLoja, True) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.sair()
            Else
                Almevik.ProPublicas.Configuracao(Me, "EXPEDICAO", "QUANTIDADE", _sQtd, Almevik.ProPublicas.ConfiguracaoEnum.Participante, String.Empty, Almevik.ProPublicas.sCodLoja, , "R")
                Almevik.ProPublicas.Configuracao(Me, "EXPEDICAO", "DESCRICAO TECNICA", _sTecnica, Almevik.ProPublicas.ConfiguracaoEnum.Participante, String.Empty, Almevik.ProPublicas.sCodLoja, , "R")
                Almevik.ProPublicas.Configuracao(Me, "EXPEDICAO", "EXIBIR ENDERECO", _sExibirEndereco, Almevik.ProPublicas.ConfiguracaoEnum.Participante, String.Empty, Almevik.ProPublicas.sCodLoja, , "R")

                WindowState = FormWindowState.Maximized
            End If
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one UpdateOrcItem statement per grid row, split rows included, concatenates them in
    ''' _oComando.CommandText and runs them all in one call. With bConfirma, the quote update with
    ''' status 'C' is placed first in the same batch. It returns the result of
    ''' GenericExecSqlNonQuery. It returns False when no quote is loaded or the grid is empty, in
    ''' which case nothing is sent. Exceptions are rethrown with the method name prefixed.
    ''' </summary>
    Private Function GravaOrc(ByVal bConfirma As Boolean) As Boolean
        Dim oItem As New Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO
        Try
            GravaOrc = False
            ' CommandText is cleared because the loop below appends to it with &=; otherwise the
            ' previous command would be sent again.
            _oComando.CommandText = String.Empty
            If Not _drOrc Is Nothing Then
                For iIdx As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    oItem = New Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO

                    With ProdutoDataGridView.Rows(iIdx)
                        oItem.sNRO_ORCAMENTO = _drOrc("NRO_ORCAMENTO").ToString()
                        oItem.sDTA_ORCAMENTO = _oData.DToST(CDate(_drOrc("DTA_ORCAMENTO")))
                        ' Store, number and date come from the quote, not the grid. The seller is
                        ' the quote row's COD_VENDEDOR and must equal the stored item's seller for
                        ' the row to be matched.
                        oItem.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
                        oItem.sCOD_PRODUTO = .Cells("COD_PRODUTO").Value
                        oItem.sIDE_SEQFIS = .Cells("IDE_SEQFIS").Value
                        oItem.sDSC_PRODUTO = .Cells("DSC_PRODUTO").Value
                        oItem.sCOD_VENDEDOR = _drOrc("COD_VENDEDOR").ToString()
                        oItem.sSTS_ITEM_ORCAMENTO = _drOrc("STS_ORCAMENTO").ToString()
                        oItem.sNRO_LOTE = .Cells("NRO_LOTE").Value
                        ' Dates go through CToS and the quantities and values through CDec, so an
                        ' empty or non-numeric grid cell raises an exception here and nothing is
                        ' sent.
                        oItem.sDTA_FABRICACAO = _oData.CToS(CStr(.Cells("DTA_FABRICACAO").Value))
                        oItem.sDTA_VENCIMENTO = _oData.CToS(CStr(.Cells("DTA_VENCIMENTO").Value))
                        oItem.sFLG_OPERACAO = "S"
                        oItem.dQTD_ATENDIDO = CDec(.Cells("QTD_ATENDIDO").Value)
                        oItem.dQTD_PEDIDO = CDec(.Cells("QTD_PEDIDO").Value)
                        oItem.dPER_DESC_1 = CDec(.Cells("PER_DESC_1").Value)
                        oItem.dPER_DESC_2 = CDec(.Cells("PER_DESC_2").Value)
                        oItem.dPER_DESC_3 = CDec(.Cells("PER_DESC_3").Value)
                        oItem.dVLR_DESC_1 = CDec(.Cells("VLR_DESC_1").Value)
                        oItem.dVLR_DESC_2 = CDec(.Cells("VLR_DESC_2").Value)
                        oItem.dVLR_DESC_3 = CDec(.Cells("VLR_DESC_3").Value)
                        oItem.dVLR_ITEM = CDec(.Cells("VLR_ITEM").Value)
                        oItem.dVLR_LIQUIDO = CDec(.Cells("VLR_LIQUIDO").Value)

                        _oComando.CommandText &= ClassComando.UpdateOrcItem(oItem)
                    End With
                Next

                If _oComando.CommandText <> String.Empty Then

                    ' The quote update goes ahead of the item updates, with vbCrLf between them,
                    ' so header and items travel in one command.
                    If bConfirma Then _oComando.CommandText = ClassComando.UpdateOrc(sCodLoja, _drOrc, "C") & vbCrLf & _oComando.CommandText


                    GravaOrc = _oAdo.GenericExecSqlNonQuery(_oComando)
                End If
            Else
                MessageBox.Show(Me, "Não Existe Um Orcamento Selecionado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            Throw New Exception("Erro GravaOrc" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables product and lot entry together. Enabling also puts focus on the product
    ''' box.
    ''' </summary>
    Private Sub HabilitaCampo(ByVal bHab As Boolean)
        Try
            ProdutoTextBox.Enabled = bHab
            LoteTextBox.Enabled = bHab

            If bHab Then
                ProdutoTextBox.Select()
            End If
        Catch ex As Exception
            Throw New Exception("Erro HabiliaProd" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the given controls and sets Enabled on every Button except F7 and F9, recursing into a
    ''' child whose control collection passes the Form.ControlCollection check. Disabling leaves
    ''' only printing labels and abandoning available for a quote with an invoice number.
    ''' </summary>
    Private Sub HabilitarControles(ByVal oControls As Control.ControlCollection, ByVal bEnabled As Boolean)
        For Each oControl As Control In oControls
            If TypeOf oControl.Controls Is Form.ControlCollection AndAlso oControl.Controls.Count > 0 Then
                HabilitarControles(oControl.Controls, bEnabled)
            End If

            If TypeOf oControl Is Button AndAlso oControl IsNot F7Button AndAlso oControl IsNot F9Button Then
                oControl.Enabled = bEnabled
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears the product in progress. Quantity is reset to a formatted zero and focus returns to
    ''' the product box.
    ''' </summary>
    Private Sub LimpaProd()
        Try
            _drProd = Nothing
            ProdutoTextBox.Text = String.Empty
            QuantidadeTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
            LoteTextBox.Text = String.Empty
            ProdutoTextBox.Select()
        Catch ex As Exception
            Throw New Exception("Erro LimpaProd" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the screen to its empty state: header boxes, product entry, grid rows, _drOrc, the
    ''' item snapshot and the batch set are all reset. PesquisaOrcamento relies on this running
    ''' before it assigns the new quote, because this method sets _drOrc to Nothing.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            Me.Text = "Expedição"
            OrcamentoTextBox.Text = String.Empty
            VendedorTextBox.Text = String.Empty
            ClienteTextBox.Text = String.Empty
            DependenteTextBox.Text = String.Empty
            ProdutoTextBox.Text = String.Empty
            QuantidadeTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
            LoteTextBox.Text = String.Empty
            ProdutoDataGridView.Rows.Clear()
            _drOrc = Nothing
            _dtItens = New DataTable
            _dsLote = New DataSet
            ' F3, F4, F7 and F12 are re-enabled here because HabilitarControles may have disabled
            ' them for an invoiced quote.
            F4Button.Enabled = True
            F3Button.Enabled = True
            F7Button.Enabled = True
            F12Button.Enabled = True

            ' When the setting is not 'S', _bF4 and the quantity box keep whatever state they had
            ' before the clear.
            If _sQtd.ToUpper = "S" Then
                _bF4 = True
                QuantidadeTextBox.Enabled = True
                F4Button.ForeColor = Color.Blue
            End If

            ' Alt+C mode goes back to off, so each new quote search starts with flag 'V'.
            bFinalizado = False
            OrcamentoTextBox.Enabled = True
            OrcamentoTextBox.Select()
        Catch ex As Exception
            Throw New Exception("Erro Limpatela" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the header boxes from drOrc and loads the quote's items, both into _dtItens as the
    ''' change-detection snapshot and into the grid as the working copy. It returns True only when
    ''' at least one item row came back. It does not clear the grid itself, so the caller must run
    ''' LimpaTela first.
    ''' </summary>
    Private Function Preenche(ByVal drOrc As DataRow) As Boolean
        Dim sDesc As String = New String(String.Empty)
        ' This local status window shadows the field and is closed in the Finally block, whatever
        ' the outcome.
        Dim _oMsg As New FrmShowAlert
        Dim dtDtaFab As String = New String(String.Empty)
        Dim dtDtaVen As String = New String(String.Empty)

        Try
            Preenche = False

            _oMsg.lblMSG.Text = "Verificando Produto"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' Columns are created once, on the first load. Later loads reuse them.
            If ProdutoDataGridView.ColumnCount = 0 Then
                DesenharGrid()
            End If

            OrcamentoTextBox.Text = drOrc("NRO_ORCAMENTO").ToString()
            ClienteTextBox.Text = drOrc("NOME_FANTASIA").ToString()
            DependenteTextBox.Text = drOrc("NOME_CONSUMIDOR").ToString()
            VendedorTextBox.Text = drOrc("DSC_USUARIO_SISTEMA").ToString()

            _oMsg.lblMSG.Text = "Consultando Produto"
            _oMsg.Refresh()

            _oComando.CommandText = ClassComando.SelectItensOrc(sCodLoja, CStr(drOrc("NRO_ORCAMENTO")), _oData.DToST(CDate(drOrc("DTA_ORCAMENTO"))))
            _dtItens = New DataTable
            If _oAdo.GenericReadSql(_dtItens, _oComando, "Itens") Then
                If _dtItens.Rows.Count > 0 Then
                    For Each drItem As DataRow In _dtItens.Rows
                        ' Dates stay empty strings when NULL; otherwise the database value is
                        ' assigned to the String variable and converted to text.
                        If drItem("DTA_FABRICACAO") IsNot DBNull.Value Then
                            dtDtaFab = drItem("DTA_FABRICACAO")
                        Else
                            dtDtaFab = String.Empty
                        End If
                        If drItem("DTA_VENCIMENTO") IsNot DBNull.Value Then
                            dtDtaVen = drItem("DTA_VENCIMENTO")
                        Else
                            dtDtaVen = String.Empty
                        End If

                        ' The description column shows the technical description when the setting
                        ' is 'S'. This text is also what GravaOrc later puts into UpdateOrcItem's
                        ' DSC_PRODUTO condition.
                        If _sTecnica.ToUpper() = "S" Then
                            sDesc = drItem("DSC_TECNICO").ToString
                        Else
                            sDesc = drItem("DSC_PRODUTO").ToString
                        End If

                        ' Values follow DesenharGrid's column order. The VLR_DESCONTO column
                        ' always starts at 0, whatever the item's stored discount.
                        ProdutoDataGridView.Rows.Add( _
                                                    drItem("COD_PRODUTO").ToString, _
                                                    sDesc, _
                                                    objAUX.FormatDec(CStr(drItem("QTD_PEDIDO")), ProPublicas.iCasasQtd, True), _
                                                    objAUX.FormatDec(CStr(drItem("QTD_ATENDIDO")), ProPublicas.iCasasQtd, True), _
                                                    drItem("DSC_FANTASIA").ToString, _
                                                    drItem("NRO_LOTE").ToString, _
                                                    objAUX.FormatDec(CStr(drItem("VLR_ITEM")), ProPublicas.iCasasVlr, True), _
                                                    objAUX.FormatDec(CStr(0), ProPublicas.iCasasVlr, True), _
                                                    objAUX.FormatDec(CStr(drItem("VLR_LIQUIDO")), ProPublicas.iCasasVlr, True), _
                                                    dtDtaFab, _
                                                    dtDtaVen, _
                                                    objAUX.FormatDec(CStr(drItem("PER_dESC_1")), 2, True), _
                                                    objAUX.FormatDec(CStr(drItem("PER_dESC_2")), 2, True), _
                                                    objAUX.FormatDec(CStr(drItem("PER_dESC_3")), 2, True), _
                                                    objAUX.FormatDec(CStr(drItem("VLR_DESC_1")), ProPublicas.iCasasVlr, True), _
                                                    objAUX.FormatDec(CStr(drItem("VLR_DESC_2")), ProPublicas.iCasasVlr, True), _
                                                    objAUX.FormatDec(CStr(drItem("VLR_DESC_3")), ProPublicas.iCasasVlr, True), _
                                                    drItem("IDE_SEQFIS"), _
                                                    drItem("DSC_OBSERVACAO_ITEM").ToString _
                                                )

                        ' Rows already fully met when loaded are painted aqua. This is the only
                        ' place the file sets a row colour, so it does not follow later changes.
                        If drItem("QTD_PEDIDO") = drItem("QTD_ATENDIDO") Then
                            ProdutoDataGridView.Rows(ProdutoDataGridView.RowCount - 1).DefaultCellStyle.BackColor = Color.Aqua
                        End If
                    Next

                    Preenche = True
                End If
            End If


            ' Once items are loaded, the quote box is locked so the number cannot change until
            ' LimpaTela re-enables it.
            If Preenche Then
                OrcamentoTextBox.Enabled = False
                ProdutoTextBox.Select()
            End If

        Catch ex As Exception
            Throw New Exception("Erro Preenche" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Reads two search settings, runs PesquisaOrcamentos, and lets the user pick from the browser
    ''' when no number was given or several quotes matched. It then clears the screen and loads the
    ''' chosen quote. For a quote whose row carries an invoice number, buttons are disabled except
    ''' F7 and F9; otherwise product entry is enabled. Exceptions are rethrown with the method name
    ''' prefixed.
    ''' </summary>
    Private Sub PesquisaOrcamento(ByVal sNroOrc As String, ByVal sDtOrc As String, ByVal sFlgExp As String)
        Dim oForm As New Formbrowser
        Dim sEspecial As String = New String(String.Empty)
        Dim sDias As String = New String(String.Empty)
        Dim dtOrc As New DataTable

        Try
            ' An empty "Especial" setting counts as 'S'.
            Almevik.ProPublicas.Configuracao(Me, "Expedicao", "Especial", sEspecial, Almevik.ProPublicas.ConfiguracaoEnum.Participante, String.Empty, Almevik.ProPublicas.sCodLoja, , "R")
            If sEspecial = String.Empty Then
                sEspecial = "S"
            End If

            ' With 'S' and no flag from the caller, the flag defaults to 'V'. The flag reaches
            ' PesquisaOrcamentos only when the setting is 'S'; otherwise an empty string is
            ' passed.
            If sEspecial.ToUpper = "S" AndAlso sFlgExp = String.Empty Then
                sFlgExp = "V"
            End If

            ' "Dias Orcamento" defaults to 7 when empty. A non-integer value is replaced by 7 and
            ' written back to the settings in mode "W".
            Almevik.ProPublicas.Configuracao(Me, "Expedicao", "Dias Orcamento", sDias, Almevik.ProPublicas.ConfiguracaoEnum.Participante, String.Empty, Almevik.ProPublicas.sCodLoja, , "R")
            If sDias = String.Empty Then
                sDias = "7"
            ElseIf objAUX.TestNumeroInt(sDias) = False Then
                sDias = "7"
                Almevik.ProPublicas.Configuracao(Me, "Expedicao", "Dias Orcamento", sDias, Almevik.ProPublicas.ConfiguracaoEnum.Participante, String.Empty, Almevik.ProPublicas.sCodLoja, , "W")
            End If

            ' The last argument is the company's DTA_FATURAMENTO, or now when it is DBNull, minus
            ' the configured days, formatted with DToS and suffixed with " 00:00:00". Example:
            ' billing date day 10 with 7 days gives day 3 at midnight.
            _oComando.CommandText = ClassComando.PesquisaOrcamentos(Almevik.ProPublicas.sCodLoja, sNroOrc, sDtOrc, If(sEspecial.ToUpper = "S", sFlgExp, String.Empty), objDATA.DToS(CDate(objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"), Date.Now)).AddDays(Convert.ToInt32(sDias) * -1)) & " 00:00:00")

            If _oAdo.GenericReadSql(dtOrc, _oComando, "TB_ORCAMENTO") AndAlso dtOrc.Rows.Count > 0 Then
                Dim bMostrandtSel As Boolean = False

                ' A typed number that matches exactly one quote is loaded directly; an empty
                ' number or several matches go through the browser.
                If sNroOrc = String.Empty Then
                    bMostrandtSel = True
                ElseIf dtOrc.Rows.Count > 1 Then
                    bMostrandtSel = True
                End If

                If bMostrandtSel Then
                    With oForm
                        ._sTipo = "O1"
                        ._sTitulo = "Orçamentos"
                        ._objData = dtOrc
                        .ShowDialog(Me)
                        dtOrc = New DataTable()
                        ' The browser's selection replaces the list, and its first row becomes the
                        ' quote loaded below.
                        dtOrc = ._dtSel
                    End With
                End If

                ' LimpaTela must run before _drOrc is assigned, because it sets _drOrc to Nothing.
                If dtOrc.Rows.Count > 0 Then
                    LimpaTela()
                    _drOrc = dtOrc.Rows(0)
                    If Not Preenche(_drOrc) Then
                        MessageBox.Show(Me, "Produto Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else


                        ' The NRO_NOTA check runs only when the selected row has that column.
                        If _drOrc.Table.Columns.Contains("NRO_NOTA") AndAlso _drOrc("NRO_NOTA").ToString().Trim <> "" Then
                            HabilitarControles(Me.Controls, False)
                        Else
                            HabilitaCampo(True)

                        End If
                    End If
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possível Localizar Orçamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            Throw New Exception("Erro PesquisaOrcamento" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the text typed or scanned in the product box to a product row through PsqProduto,
    ''' showing a status window meanwhile. drProd is always reset first and stays Nothing when
    ''' nothing is found. It returns False in that case and True otherwise. A not-found message is
    ''' shown only when the text was non-blank and PsqProduto did not flag the case itself through
    ''' bProdNaoLocaliz.
    ''' </summary>
    Private Function PesquisaProduto(ByRef drProd As DataRow, ByRef sPesquisa As String) As Boolean
        Dim bProdNaoLocaliz As Boolean
        Dim _oSelecao As New ProPublicas.PadraoSelecao
        Dim _oMsg As New FrmShowAlert
        Dim _Barra As New ProPublicas.Barra
        Dim bCon As Boolean

        Try

            PesquisaProduto = True
            drProd = Nothing

            ' A text that VerificaBarra decodes into a non-empty product code is replaced by that
            ' code before the search.
            If sPesquisa <> String.Empty AndAlso ProPublicas.VerificaBarra(sPesquisa, _Barra) AndAlso _Barra.sCodProd <> String.Empty Then
                sPesquisa = _Barra.sCodProd
            End If

            Auxiliar.FechaShowAndNull(_oMsg)

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Produto"
            _oMsg.Show()
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Stock is passed to the search as considered unless the company's FLG_ESTOQUE is 'N'.
            bCon = Auxiliares.Publicas.drEmpresa("FLG_ESTOQUE").ToString() <> "N"
            ProPublicas.PsqProduto(sPesquisa, "A", True, _oSelecao, drProd, _oComando, ProPublicas.sCodLoja, bProdNaoLocaliz, False, bCon)

            If drProd Is Nothing Then
                If Trim(sPesquisa) <> String.Empty Then

                    If Not bProdNaoLocaliz Then
                        Auxiliar.FechaShowAndNull(_oMsg)
                        MessageBox.Show(Me, "Produto Não Localizado No Cadastro De Ativo.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                PesquisaProduto = False
            End If
        Catch ex As Exception
            Throw New Exception("Erro PesquisaProduto" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Applies an entered quantity to the first grid row of the product where it fits, filling or
    ''' splitting by batch. If it fits in none, it warns. A quantity of zero or less offers to clear
    ''' the row. It returns True when the grid was changed or the clear was asked.
    ''' </summary>
    Private Function Preenchegrid(ByVal drProd As DataRow, ByVal dQtd As Decimal, ByVal dtLote As DataTable) As Boolean
        Dim sCodLote As String = New String(String.Empty)
        Dim bAchou As Boolean
        Dim dVlrLiq As Decimal = New Decimal
        Try
            Preenchegrid = False
            If Not drProd Is Nothing Then

                'verifica se existe produto na grid, considerando agrupamentos
                For iIdx As Integer = 0 To ProdutoDataGridView.RowCount - 1


                    With ProdutoDataGridView.Rows(iIdx)
                        ' Rows are scanned top to bottom and only rows of this product are
                        ' considered. The first one with room takes the entry.
                        If .Cells("COD_PRODUTO").Value = drProd("COD_PRODUTO") Then
                            If dQtd > 0 Then
                                ' A row without room only marks the product as present, and the
                                ' scan moves on. Example: a row at 10 ordered/8 met rejects an
                                ' entry of 3; if no later row of the product has room, the "Maior
                                ' que a Solicitada" message follows the loop.
                                If .Cells("QTD_PEDIDO").Value >= dQtd + .Cells("QTD_ATENDIDO").Value Then
                                    'se for só um lote
                                    If dtLote.Rows.Count = 1 Then
                                        ' A row with no batch yet, or with the same batch, simply
                                        ' takes the quantity and the batch with its dates.
                                        If .Cells("NRO_LOTE").Value = String.Empty OrElse .Cells("NRO_LOTE").Value = dtLote.Rows(0)("NRO_LOTE").ToString Then
                                            .Cells("QTD_ATENDIDO").Value = objAUX.FormatDec(.Cells("QTD_ATENDIDO").Value + dQtd, ProPublicas.iCasasQtd, True)
                                            .Cells("NRO_LOTE").Value = dtLote.Rows(0)("NRO_LOTE").ToString
                                            .Cells("DTA_FABRICACAO").Value = _oData.SToC(CStr(dtLote.Rows(0)("DTA_FABRICACAO")))
                                            .Cells("DTA_VENCIMENTO").Value = _oData.SToC(CStr(dtLote.Rows(0)("DTA_VENCIMENTO")))

                                            ' VLR_LIQUIDO is met quantity times the unit value
                                            ' minus met quantity times the three discount amounts.
                                            ' Example: 3 met at 10.00 with discounts 1.00, 0.50
                                            ' and 0 gives 30.00 - 4.50 = 25.50.
                                            dVlrLiq = .Cells("QTD_ATENDIDO").Value * .Cells("VLR_ITEM").Value
                                            dVlrLiq -= (.Cells("QTD_ATENDIDO").Value * (Convert.ToDecimal(.Cells("VLR_DESC_1").Value) + Convert.ToDecimal(.Cells("VLR_DESC_2").Value) + Convert.ToDecimal(.Cells("VLR_DESC_3").Value)))

                                            .Cells("VLR_LIQUIDO").Value = objAUX.FormatDec(dVlrLiq, ProPublicas.iCasasVlr, True)

                                            Preenchegrid = True
                                            bAchou = True
                                            Exit For
                                        Else  'se não estiver, procura outra linha ou cria uma linha nova pra ele
                                            ' A row holding another batch is split. BuscaLote
                                            ' first tries a row of the same product already on the
                                            ' entered batch; failing that, the quantity leaves
                                            ' this row's ordered amount and a new row is added for
                                            ' the new batch.
                                            If Not BuscaLote(.Cells("COD_PRODUTO").Value, dtLote.Rows(0), iIdx, dQtd) Then
                                                ' Example: a row at 10 ordered/4 met on batch A,
                                                ' with 3 entered on batch B, becomes 7 ordered. The
                                                ' new row is 3 ordered/3 met on B with its liquid
                                                ' value computed from those 3.
                                                .Cells("QTD_PEDIDO").Value = objAUX.FormatDec(.Cells("QTD_PEDIDO").Value - dQtd, ProPublicas.iCasasQtd, True)
                                                dVlrLiq = dQtd * .Cells("VLR_ITEM").Value
                                                dVlrLiq = dVlrLiq - (dQtd * (Convert.ToDecimal(.Cells("VLR_DESC_1").Value) + Convert.ToDecimal(.Cells("VLR_DESC_2").Value) + Convert.ToDecimal(.Cells("VLR_DESC_3").Value)))
                                                ' The new row copies the source row's product,
                                                ' description, prices and discounts. Its sequence is
                                                ' RowCount + 1 and its observation column is left
                                                ' empty.
                                                ProdutoDataGridView.Rows.Add( _
                                                                            .Cells("COD_PRODUTO").Value, _
                                                                            .Cells("DSC_PRODUTO").Value, _
                                                                            objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True), _
                                                                            objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True), _
                                                                            .Cells("DSC_FANTASIA").Value, _
                                                                            dtLote.Rows(0)("NRO_LOTE").ToString, _
                                                                            objAUX.FormatDec(.Cells("VLR_ITEM").Value, ProPublicas.iCasasVlr, True), _
                                                                            objAUX.FormatDec(0, ProPublicas.iCasasVlr, True), _
                                                                            objAUX.FormatDec(dVlrLiq, ProPublicas.iCasasVlr, True), _
                                                                            _oData.SToC(CStr(dtLote.Rows(0)("DTA_FABRICACAO"))), _
                                                                            _oData.SToC(CStr(dtLote.Rows(0)("DTA_VENCIMENTO"))), _
                                                                            objAUX.FormatDec(.Cells("PER_dESC_1").Value, 2, True), _
                                                                            objAUX.FormatDec(.Cells("PER_dESC_2").Value, 2, True), _
                                                                            objAUX.FormatDec(.Cells("PER_dESC_3").Value, 2, True), _
                                                                            objAUX.FormatDec(.Cells("VLR_DESC_1").Value, ProPublicas.iCasasVlr, True), _
                                                                            objAUX.FormatDec(.Cells("VLR_DESC_2").Value, ProPublicas.iCasasVlr, True), _
                                                                            objAUX.FormatDec(.Cells("VLR_DESC_3").Value, ProPublicas.iCasasVlr, True), _
                                                                            ProdutoDataGridView.RowCount + 1 _
                                                                            )
                                                Preenchegrid = True
                                                bAchou = True
                                                Exit For
                                            Else
                                                bAchou = True
                                                Preenchegrid = True
                                                Exit For
                                            End If
                                        End If
                                    ElseIf dtLote.Rows.Count > 1 Then
                                        ' Each batch picked in FormLote is applied with its own
                                        ' QTD_ATENDIDO, while the room check above used dQtd. The
                                        ' first batch that matches fills an empty row and sets its
                                        ' batch, so every later batch with another number goes to
                                        ' the split branch.
                                        For iLote As Integer = 0 To dtLote.Rows.Count - 1
                                            If .Cells("NRO_LOTE").Value = String.Empty OrElse .Cells("NRO_LOTE").Value = dtLote.Rows(iLote)("NRO_LOTE").ToString Then
                                                .Cells("QTD_ATENDIDO").Value = objAUX.FormatDec(.Cells("QTD_ATENDIDO").Value + dtLote.Rows(iLote)("QTD_ATENDIDO"), ProPublicas.iCasasQtd, True)
                                                .Cells("NRO_LOTE").Value = dtLote.Rows(iLote)("NRO_LOTE").ToString
                                                .Cells("DTA_FABRICACAO").Value = _oData.SToC(CStr(dtLote.Rows(iLote)("DTA_FABRICACAO")))
                                                .Cells("DTA_VENCIMENTO").Value = _oData.SToC(CStr(dtLote.Rows(iLote)("DTA_VENCIMENTO")))

                                                dVlrLiq = .Cells("QTD_ATENDIDO").Value * .Cells("VLR_ITEM").Value
                                                dVlrLiq -= (.Cells("QTD_ATENDIDO").Value * (Convert.ToDecimal(.Cells("VLR_DESC_1").Value) + Convert.ToDecimal(.Cells("VLR_DESC_2").Value) + Convert.ToDecimal(.Cells("VLR_DESC_3").Value)))

                                                .Cells("VLR_LIQUIDO").Value = objAUX.FormatDec(dVlrLiq, ProPublicas.iCasasVlr, True)
                                            Else  'se não estiver, procura outra linha ou cria uma linha nova pra ele
                                                If Not BuscaLote(.Cells("COD_PRODUTO").Value, dtLote.Rows(iLote), iIdx, CDec(dtLote.Rows(iLote)("QTD_ATENDIDO"))) Then
                                                    .Cells("QTD_PEDIDO").Value = objAUX.FormatDec(.Cells("QTD_PEDIDO").Value - dtLote.Rows(iLote)("QTD_ATENDIDO"), ProPublicas.iCasasQtd, True)
                                                    dVlrLiq = dtLote.Rows(iLote)("QTD_ATENDIDO") * .Cells("VLR_ITEM").Value
                                                    dVlrLiq = dVlrLiq - (dtLote.Rows(iLote)("QTD_ATENDIDO") * (Convert.ToDecimal(.Cells("VLR_DESC_1").Value) + Convert.ToDecimal(.Cells("VLR_DESC_2").Value) + Convert.ToDecimal(.Cells("VLR_DESC_3").Value)))
                                                    ProdutoDataGridView.Rows.Add( _
                                                                                .Cells("COD_PRODUTO").Value, _
                                                                                .Cells("DSC_PRODUTO").Value, _
                                                                                objAUX.FormatDec(CStr(dtLote.Rows(iLote)("QTD_ATENDIDO")), ProPublicas.iCasasQtd, True), _
                                                                                objAUX.FormatDec(CStr(dtLote.Rows(iLote)("QTD_ATENDIDO")), ProPublicas.iCasasQtd, True), _
                                                                                .Cells("DSC_FANTASIA").Value, _
                                                                                dtLote.Rows(iLote)("NRO_LOTE").ToString, _
                                                                                objAUX.FormatDec(.Cells("VLR_ITEM").Value, ProPublicas.iCasasVlr, True), _
                                                                                objAUX.FormatDec(0, ProPublicas.iCasasVlr, True), _
                                                                                objAUX.FormatDec(dVlrLiq, ProPublicas.iCasasVlr, True), _
                                                                                _oData.SToC(CStr(dtLote.Rows(iLote)("DTA_FABRICACAO"))), _
                                                                                _oData.SToC(CStr(dtLote.Rows(iLote)("DTA_VENCIMENTO"))), _
                                                                                objAUX.FormatDec(.Cells("PER_dESC_1").Value, 2, True), _
                                                                                objAUX.FormatDec(.Cells("PER_dESC_2").Value, 2, True), _
                                                                                objAUX.FormatDec(.Cells("PER_dESC_3").Value, 2, True), _
                                                                                objAUX.FormatDec(.Cells("VLR_DESC_1").Value, ProPublicas.iCasasVlr, True), _
                                                                                objAUX.FormatDec(.Cells("VLR_DESC_2").Value, ProPublicas.iCasasVlr, True), _
                                                                                objAUX.FormatDec(.Cells("VLR_DESC_3").Value, ProPublicas.iCasasVlr, True), _
                                                                                ProdutoDataGridView.RowCount + 1 _
                                                                            )
                                                    Preenchegrid = True
                                                    bAchou = True
                                                Else
                                                    bAchou = True
                                                    Preenchegrid = True
                                                End If
                                            End If
                                        Next
                                        ' The row loop stops once any batch was placed on or split
                                        ' from this row.
                                        If Preenchegrid Then Exit For
                                    Else
                                        ' With no batch given, the quantity is added to the met
                                        ' amount and the row's batch and dates stay as they were.
                                        .Cells("QTD_ATENDIDO").Value = objAUX.FormatDec(.Cells("QTD_ATENDIDO").Value + dQtd, ProPublicas.iCasasQtd, True)
                                        dVlrLiq = .Cells("QTD_ATENDIDO").Value * .Cells("VLR_ITEM").Value
                                        dVlrLiq -= (.Cells("QTD_ATENDIDO").Value * (Convert.ToDecimal(.Cells("VLR_DESC_1").Value) + Convert.ToDecimal(.Cells("VLR_DESC_2").Value) + Convert.ToDecimal(.Cells("VLR_DESC_3").Value)))
                                        .Cells("VLR_LIQUIDO").Value = objAUX.FormatDec(dVlrLiq, ProPublicas.iCasasVlr, True)
                                    End If
                                    Preenchegrid = True
                                    bAchou = True
                                    Exit For
                                Else
                                    bAchou = True
                                End If
                            Else
                                ' A quantity of zero or less offers to clear only the first row of
                                ' the product. Either answer returns True. ZeraProd is the method
                                ' that clears every row.
                                If MessageBox.Show(Me, "Deseja Zerar a Quantidade do Produto " & drProd("DSC_PRODUTO").ToString() & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    .Cells("QTD_ATENDIDO").Value = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
                                    .Cells("NRO_LOTE").Value = String.Empty
                                    .Cells("DTA_FABRICACAO").Value = String.Empty
                                    .Cells("DTA_VENCIMENTO").Value = String.Empty

                                End If
                                Preenchegrid = True
                                bAchou = True
                                Exit For
                            End If
                        End If
                    End With
                Next

                ' A row of the product found without a fill means the quantity fitted in none.
                If bAchou AndAlso Not Preenchegrid Then
                    MessageBox.Show(Me, "Quantidade Informada Maior que a Solicitada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If Not bAchou Then
                    MessageBox.Show(Me, "Produto Não Pertence ao Orçamento Selecionado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro PreencheGrid" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Closes the form. Any exception is rethrown with the method name prefixed.
    ''' </summary>
    Private Sub sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Queries the stock batches of the current product, filtered by the lot box text when bLote is
    ''' True, or all batches with a positive balance otherwise. It returns True only when the query
    ''' ran and returned at least one row; dtLote is replaced in either case. _drProd must be set
    ''' before calling.
    ''' </summary>
    Private Function VerificaLote(ByVal bLote As Boolean, ByRef dtLote As DataTable) As Boolean
        Try
            VerificaLote = False
            dtLote = New DataTable

            If bLote Then
                _oComando.CommandText = ClassComando.Lote(sCodLoja, CStr(_drProd("COD_PRODUTO")), LoteTextBox.Text.Trim)
            Else
                _oComando.CommandText = ClassComando.Lote(sCodLoja, CStr(_drProd("COD_PRODUTO")), String.Empty)
            End If

            VerificaLote = _oAdo.GenericReadSql(dtLote, _oComando, "Lote") AndAlso dtLote.Rows.Count > 0
        Catch ex As Exception
            Throw New Exception("Erro VerificaLote" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' True as soon as any grid row's met or ordered quantity differs from the loaded one for the same product
    ''' and sequence. Rows with no loaded match, such as split rows, are not counted.
    ''' </summary>
    Private Function VerificaItensOrc() As Boolean
        Dim drItens() As DataRow

        Try
            VerificaItensOrc = False

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Alterações"
            _oMsg.Show()
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            If Not _drOrc Is Nothing Then
                If ProdutoDataGridView.RowCount > 0 AndAlso _dtItens.Rows.Count > 0 Then
                    For iIdx As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        With ProdutoDataGridView.Rows(iIdx)

                            _oMsg.Refresh()
                            _oMsg.lblMSG.Refresh()

                            ' The filter looks like COD_PRODUTO = 'X' AND IDE_SEQFIS = 3, and only
                            ' the first match is compared. A row added by a split carries a
                            ' sequence that may match another loaded item of the same product, or
                            ' none.
                            drItens = _dtItens.Select("COD_PRODUTO = '" & .Cells("COD_PRODUTO").Value & "' AND IDE_SEQFIS = " & .Cells("IDE_SEQFIS").Value)
                            If Not drItens Is Nothing AndAlso drItens.Length > 0 AndAlso _
                                (drItens(0)("QTD_ATENDIDO") <> .Cells("QTD_ATENDIDO").Value OrElse drItens(0)("QTD_PEDIDO") <> .Cells("QTD_PEDIDO").Value) Then
                                VerificaItensOrc = True
                                Exit Function
                            End If
                        End With
                    Next

                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaItensOrc" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Collects one line per row whose ordered and met quantities differ into sProduto. It returns
    ''' False if any row differs, and True for an empty grid.
    ''' </summary>
    Private Function VerificaProd(ByRef sProduto As String) As Boolean
        Try
            VerificaProd = True
            sProduto = String.Empty

            For iIdx As Integer = 0 To ProdutoDataGridView.RowCount - 1
                With ProdutoDataGridView.Rows(iIdx)
                    If .Cells("QTD_PEDIDO").Value <> .Cells("QTD_ATENDIDO").Value Then
                        sProduto &= .Cells("DSC_PRODUTO").Value & " Pedido:     " & .Cells("QTD_PEDIDO").Value & " Atendido: " & .Cells("QTD_ATENDIDO").Value & vbCrLf
                        VerificaProd = False
                    End If
                End With
            Next
        Catch ex As Exception
            Throw New Exception("Erro VerificaProd" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Checks an entry against the product's totals across all its rows, not per row. Example: rows
    ''' at 7/4 and 3/3 give 10 ordered and 7 met, so 2 fits and 4 does not. With an empty grid it
    ''' returns False.
    ''' </summary>
    Private Function VerificaQtd(ByVal sCodProd As String, ByVal dQtdEnt As Decimal) As Boolean
        Dim dQtdAtend As Decimal = 0
        Dim dQtdPend As Decimal = 0
        Try
            VerificaQtd = False
            If ProdutoDataGridView.RowCount > 0 Then
                For iIdx As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    With ProdutoDataGridView.Rows(iIdx)
                        If sCodProd = .Cells("COD_PRODUTO").Value Then
                            dQtdAtend += Convert.ToDecimal(.Cells("QTD_ATENDIDO").Value)
                            dQtdPend += Convert.ToDecimal(.Cells("QTD_PEDIDO").Value)
                        End If
                    End With
                Next
                VerificaQtd = (dQtdPend >= (dQtdAtend + dQtdEnt))
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaQtd" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Clears the met quantity, batch and dates of every row of the product that has anything met,
    ''' and leaves ordered quantities as they are, split rows included. It returns True when at
    ''' least one row changed.
    ''' </summary>
    Private Function ZeraProd(ByVal sCodProd As String) As Boolean
        Try
            ZeraProd = False
            For iIdx As Integer = 0 To ProdutoDataGridView.RowCount - 1
                With ProdutoDataGridView.Rows(iIdx)
                    If .Cells("COD_PRODUTO").Value = sCodProd AndAlso .Cells("QTD_ATENDIDO").Value > 0 Then
                        .Cells("QTD_ATENDIDO").Value = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
                        .Cells("NRO_LOTE").Value = String.Empty
                        .Cells("DTA_FABRICACAO").Value = String.Empty
                        .Cells("DTA_VENCIMENTO").Value = String.Empty
                        ZeraProd = True
                    End If
                End With
            Next
        Catch ex As Exception
            Throw New Exception("Erro ZeraProd" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps function keys to the button handlers, whose Enabled checks still apply. F5, F6 and F8
    ''' are caught and do nothing.
    ''' </summary>
    Private Sub FormExpedicao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Windows.Forms.Keys.C
                    ' Alt+C toggles the 'C' search flag only while no quote is loaded. The title
                    ' shows when the mode is on.
                    If Control.ModifierKeys = Keys.Alt AndAlso _drOrc Is Nothing Then
                        bFinalizado = Not bFinalizado

                        If bFinalizado Then
                            Me.Text = "Expedição - (ALT + C)"
                        Else
                            Me.Text = "Expedição"
                        End If
                        OrcamentoTextBox.Select()
                    End If
                Case Windows.Forms.Keys.F3
                    F3Button_Click(sender, New EventArgs)
                Case Windows.Forms.Keys.F4
                    F4Button_Click(sender, New EventArgs)
                Case Windows.Forms.Keys.F5
                Case Windows.Forms.Keys.F6
                Case Windows.Forms.Keys.F7
                    F7Button_Click(sender, New EventArgs)
                Case Windows.Forms.Keys.F8
                Case Windows.Forms.Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Windows.Forms.Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormExpedicao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' One Enter handler serves the quote, product, quantity and lot boxes, switching on the
    ''' sender's name. Any other key is ignored. Errors from the steps it calls are shown in a
    ''' message box here.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OrcamentoTextBox.KeyDown, ProdutoTextBox.KeyDown, QuantidadeTextBox.KeyDown, LoteTextBox.KeyDown
        Dim bDif As Boolean
        Dim sNro As String = New String(String.Empty)
        Dim sFlg As String = New String(String.Empty)

        Dim dtLote As New DataTable
        Dim _frmLote As New FormLote

        Try
            If e.KeyValue = Windows.Forms.Keys.Enter Then
                Select Case sender.name
                    Case "LoteTextBox"
                        If Not _drProd Is Nothing Then
                            ' An empty lot box fills the grid without a batch. A typed batch must
                            ' exist in stock, partial text allowed, before it is applied.
                            ' Otherwise the lot box is cleared for another try.
                            If LoteTextBox.Text.Trim = String.Empty Then
                                Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), New DataTable)
                                LimpaProd()
                            ElseIf VerificaLote(True, dtLote) Then
                                Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), dtLote)
                                LimpaProd()
                            Else
                                MessageBox.Show(Me, "Lote Inexistente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                LoteTextBox.Text = String.Empty
                                LoteTextBox.Select()
                            End If
                        Else
                            ProdutoTextBox.Select()
                        End If
                    Case "OrcamentoTextBox"
                        If OrcamentoTextBox.Text.Trim <> String.Empty Then
                            ' The number is left-padded with zeros to seven digits, e.g. "123"
                            ' becomes "0000123", which is the form compared with the loaded
                            ' quote's number below.
                            sNro = objSTR.PadL(OrcamentoTextBox.Text.Trim, 7, "0")

                            If _drOrc Is Nothing Then
                                bDif = True
                            Else
                                bDif = (_drOrc("NRO_ORCAMENTO").ToString <> sNro)
                            End If

                            If bFinalizado Then
                                sFlg = "C"
                            Else
                                sFlg = "V"
                            End If

                            ' The search runs only when no quote is loaded or the typed number
                            ' differs from the loaded one, so pressing Enter again on the same
                            ' number does nothing.
                            If bDif Then
                                PesquisaOrcamento(sNro, String.Empty, sFlg)
                            End If
                        End If
                    Case "ProdutoTextBox"
                        If PesquisaProduto(_drProd, ProdutoTextBox.Text.Trim) Then
                            If Not _drProd Is Nothing Then
                                ProdutoTextBox.Text = _drProd("DSC_PRODUTO").ToString
                                ' A found product starts with quantity 1. In typed-quantity mode
                                ' the user edits it next; otherwise it is applied at once.
                                QuantidadeTextBox.Text = objAUX.FormatDec(CStr(1), ProPublicas.iCasasQtd, True)

                                If QuantidadeTextBox.Enabled Then
                                    QuantidadeTextBox.Select()
                                Else
                                    ' Without stock batches the quantity is applied with no batch.
                                    ' With batches, FormLote lets the user pick them. If the
                                    ' dialog is left with F9 or with nothing picked, the quantity
                                    ' is applied with no batch.
                                    If Not VerificaLote(False, dtLote) Then
                                        If Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), New DataTable) Then
                                            LimpaProd()
                                        End If
                                    ElseIf Convert.ToDecimal(QuantidadeTextBox.Text) >= 1 Then
                                        _frmLote._dQtd = Convert.ToDecimal(QuantidadeTextBox.Text)
                                        _frmLote._sCodProd = _drProd("COD_PRODUTO").ToString
                                        _frmLote.ShowDialog(Me)
                                        If Not _frmLote._bF9 AndAlso _frmLote._dtLote.Rows.Count > 0 Then
                                            dtLote = _frmLote._dtLote
                                            If Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), dtLote) Then
                                                LimpaProd()
                                            End If
                                        Else
                                            If Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), New DataTable) Then
                                                LimpaProd()
                                            End If
                                        End If
                                    Else
                                        LoteTextBox.Select()
                                    End If
                                End If
                            End If
                        Else
                            LimpaProd()
                            ProdutoTextBox.Select()
                        End If
                    Case "QuantidadeTextBox"
                        ' The typed text is reformatted with iCasasQtd decimals before it is
                        ' tested and converted.
                        Call FormatVal.Valor(Nothing, sender, True, ProPublicas.iCasasQtd)
                        If Not _drProd Is Nothing Then
                            If objAUX.TestNumero(QuantidadeTextBox.Text) AndAlso Convert.ToDecimal(QuantidadeTextBox.Text) > 0 Then

                                ' The product's combined totals must have room before any row is
                                ' touched. Otherwise a message is shown and the quantity box keeps
                                ' focus.
                                If VerificaQtd(_drProd("COD_PRODUTO"), Convert.ToDecimal(QuantidadeTextBox.Text)) Then
                                    If Not VerificaLote(False, dtLote) Then
                                        If Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), New DataTable) Then
                                            LimpaProd()
                                        End If
                                    ElseIf Convert.ToDecimal(QuantidadeTextBox.Text) >= 1 Then
                                        _frmLote._dQtd = Convert.ToDecimal(QuantidadeTextBox.Text)
                                        _frmLote._sCodProd = _drProd("COD_PRODUTO").ToString
                                        _frmLote.ShowDialog(Me)
                                        If Not _frmLote._bF9 AndAlso _frmLote._dtLote.Rows.Count > 0 Then
                                            dtLote = _frmLote._dtLote
                                            If Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), dtLote) Then
                                                LimpaProd()
                                            End If
                                        Else
                                            If Preenchegrid(_drProd, Convert.ToDecimal(QuantidadeTextBox.Text), New DataTable) Then
                                                LimpaProd()
                                            End If
                                        End If
                                    Else
                                        LoteTextBox.Select()
                                    End If
                                Else
                                    MessageBox.Show(Me, "Quantidade Do Produto " & _drProd("DSC_PRODUTO").ToString() & " Maior Que Solicitado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    QuantidadeTextBox.Select()
                                End If
                            Else
                                ' A zero, negative or non-numeric quantity offers to clear every
                                ' row of the product. Declining returns to the quantity box when
                                ' it is enabled, and to the lot box otherwise.
                                If MessageBox.Show(Me, "Zera Quantidade do Produto " & _drProd("DSC_PRODUTO").ToString() & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    ZeraProd(_drProd("COD_PRODUTO"))
                                    LimpaProd()
                                ElseIf QuantidadeTextBox.Enabled Then
                                    QuantidadeTextBox.SelectAll()
                                    QuantidadeTextBox.Select()
                                Else
                                    LoteTextBox.Select()
                                End If
                            End If
                        Else
                            ProdutoTextBox.Select()
                        End If
                End Select

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OrcamentoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only digits and control keys reach the quote box; any other character is swallowed.
    ''' </summary>
    Private Sub OrcamentoTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OrcamentoTextBox.KeyPress
        Try
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OrcamentoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each key press goes through FormatVal.Valor with the event and iCasasQtd, so the typed text
    ''' follows the quantity decimals.
    ''' </summary>
    Private Sub QuantidadeTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles QuantidadeTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, sender, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QuantidadeTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On leaving the box the text is formatted again, with the same arguments Enter uses.
    ''' </summary>
    Private Sub QuantidadeTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuantidadeTextBox.Validated
        Try
            Call FormatVal.Valor(Nothing, sender, True, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QuantidadeTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Turns any letter key character into its upper-case form before it goes further.
    ''' </summary>
    Private Sub FormExpedicao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
