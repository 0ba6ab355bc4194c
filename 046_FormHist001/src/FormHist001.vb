' Shows how a product's stock moved in one store over a chosen period, one grid row per day or per
' month, and can print that history. Load fixes the grid layout, picks the store and reads the
' technical-description setting. Pressing Enter in the description box finds the product, asks for
' a date range and queries its movements. Preenche then fills the grid with a running balance and
' marks the last row ERRO when that balance does not match the product's stock. F7 writes the grid
' to a text file for the printer, and F1 on a row opens a detail form for that day or month. Store
' code, product code, _sNroLote, the date dialog and _bMensal are fields that these steps share.
Imports System.IO
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar

Public Class FormHist001
    ''' <summary>
    ''' Indexes of the daily layout's columns in the order Desenhar adds them: Data, hidden
    ''' Anterior, Compras, Entradas, Saidas, Vendas, hidden Status and hidden Date. The monthly
    ''' layout starts with the hidden NRO_MES column, so every index shifts by one. That is why the
    ''' monthly print branch uses literal indexes 1 to 7 instead.
    ''' </summary>
    Enum colunas
        DataMov = 0
        EstInicial
        Compra
        Entrada
        Saida
        Venda
        Status
        DataMoveDate
    End Enum

    '-- Declaração de variaveis
    Private _frmData As New FormDat002
    ''' <summary>
    ''' Movement rows from the most recent query, handed to Preenche.
    ''' </summary>
    Private _dtProduto As New DataTable
    Private _sCodProd As String = String.Empty
    Private _sCodLoja As String = String.Empty
    ''' <summary>
    ''' Empty in normal search mode and set to the typed text in F2 mode. It is passed to the
    ''' movement query and to the detail form.
    ''' </summary>
    Private _sNroLote As String = String.Empty

    ''' <summary>
    ''' _oAdo runs the queries built into _oCmd, whose connection is assigned in Load before any
    ''' query.
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oCmd As New Conexao.GenericCommand
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' The "Aguarde" wait window. It is recreated each time it is shown and closed through
    ''' FechaShow.
    ''' </summary>
    Private _oMsg As New Auxiliares.FrmShowAlert

    ''' <summary>
    ''' Chooses the layout: True gives month rows (NRO_MES, DSC_MES), False gives day rows (Data,
    ''' Date). Desenhar builds the columns only once, so the value in force at Load decides the
    ''' layout.
    ''' </summary>
    Public _bMensal As Boolean
    ''' <summary>
    ''' Loaded from the "Descricao Tecnica" configuration in Load and passed to the product search
    ''' and the browse.
    ''' </summary>
    Public _bTecnica As Boolean
    ''' <summary>
    ''' Toggled by the F2 key; when True, Enter searches through CommandSQLHist.Produto instead of
    ''' PsqProduto.
    ''' </summary>
    Public _bF2 As Boolean

    ''' <summary>
    ''' Builds the whole report as one string, writes it to a per-user text file and hands that file
    ''' to EnvImp. When the grid is empty, Exit Try skips everything, so nothing is written.
    ''' </summary>
    Private Sub F7ImprimirButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7ImprimirButton.Click
        '-- Cria objetos para impressão
        Dim st As String = String.Empty
        Dim sFile As String = String.Empty
        Dim oFile As StreamWriter = Nothing

        Try
            st = String.Empty
            ' The file lives in the current directory, and sUser in its name gives each user a
            ' separate file.
            sFile = CurDir() & "\GER703" & sUser & ".TXT"

            '-- Adiciona cabeçalho para impressão em arquivo
            If ProdutoDataGridView.RowCount > 0 Then
                ' Lines prefixed "CAB=" form the report header; data lines carry no prefix.
                st = st & "CAB=SISTEMA WELSAREL" & Auxiliares.Publicas.objSTR.PadL("", 11, " ") & "- GER703" & " -" & Space(3) & "Histórico por Produto" & Space(8) & "Geração em:" & _oData.DToC(drEmpresa("DTA_FATURAMENTO")) & vbNewLine
                st = st & "CAB=Produto - " & Auxiliares.Publicas.objSTR.PadR(DescricaoTextBox.Text.Trim, 45, " ") & "Posição de " & dtaInicialLabel.Text & " até " & dtaFinalLabel.Text & vbNewLine
                st = st & "CAB=" & Auxiliares.Publicas.objSTR.PadL("_", 100, "_") & vbNewLine
                ' Header widths (16 for the label, 12 for each quantity) match the data lines
                ' below, so a width changed in one place must also be changed in the other.
                st = st & "CAB=" & Auxiliares.Publicas.objSTR.PadR("Mês / Data", 16, " ") & Auxiliares.Publicas.objSTR.PadL("Inicial", 12, " ")
                st = st & Auxiliares.Publicas.objSTR.PadL("Compras", 12, " ") & Auxiliares.Publicas.objSTR.PadL("Entradas", 12, " ") & Auxiliares.Publicas.objSTR.PadL("Saídas", 12, " ") & Auxiliares.Publicas.objSTR.PadL("Vendas", 12, " ") & vbNewLine

                For oReg As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    With ProdutoDataGridView.Rows(oReg)
                        ' In the daily layout, the enum indexes pick Data, the hidden Anterior
                        ' (printed as "Inicial"), the four movement columns and Status. In the
                        ' monthly layout, cell 0 (NRO_MES) is skipped, so cell 1 is the month
                        ' description and cell 7 is Status.
                        If Not _bMensal Then
                            st = st & Auxiliares.Publicas.objSTR.PadR(.Cells(colunas.DataMov).Value, 16, " ") & Auxiliares.Publicas.objSTR.PadL(.Cells(colunas.EstInicial).Value, 12, " ") &
                                Auxiliares.Publicas.objSTR.PadL(.Cells(colunas.Compra).Value, 12, " ") & Auxiliares.Publicas.objSTR.PadL(.Cells(colunas.Entrada).Value, 12, " ") &
                                Auxiliares.Publicas.objSTR.PadL(.Cells(colunas.Saida).Value, 12, " ") & Auxiliares.Publicas.objSTR.PadL(.Cells(colunas.Venda).Value, 12, " ") & Space(5) & .Cells(colunas.Status).Value & vbNewLine
                        Else
                            st = st & Auxiliares.Publicas.objSTR.PadR(.Cells(1).Value, 16, " ") & Auxiliares.Publicas.objSTR.PadL(.Cells(2).Value, 12, " ") &
                               Auxiliares.Publicas.objSTR.PadL(.Cells(3).Value, 12, " ") & Auxiliares.Publicas.objSTR.PadL(.Cells(4).Value, 12, " ") &
                               Auxiliares.Publicas.objSTR.PadL(.Cells(5).Value, 12, " ") & Auxiliares.Publicas.objSTR.PadL(.Cells(6).Value, 12, " ") & Space(5) & .Cells(7).Value & vbNewLine
                        End If
                    End With
                Next

                ' The old file is deleted first because FileMode.OpenOrCreate does not truncate; a
                ' longer earlier report would otherwise leave stale text after the new content.
                If System.IO.File.Exists(sFile) Then
                    System.IO.File.Delete(sFile)
                End If
                oFile = New StreamWriter(New FileStream(sFile, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                oFile.WriteLine(st)

                '-- função que envia arquivo para impressora
                oFile.Close()

                Auxiliares.SReport.EnvImp("Relatório gerado com sucesso.", "CLI001", sFile, Me, "")
            Else
                Exit Try
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F7ImprimirButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Only reached with an open writer if an exception came before the Close above;
            ' closing an already closed StreamWriter does no harm.
            If oFile IsNot Nothing Then
                oFile.Close()
            End If
        End Try
    End Sub

    Private Sub F9SairButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9SairButton.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9SairButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the grid and, only on the first call, adds the columns for the current _bMensal
    ''' layout. Later calls from IniTela, the Enter handler and Preenche only clear rows.
    ''' </summary>
    Private Sub Desenhar()
        Try
            If ProdutoDataGridView.RowCount > 0 Then
                ProdutoDataGridView.Rows.Clear()
            End If
            ' ColumnCount is converted to Boolean, so any nonzero count means the columns already
            ' exist and the method stops.
            If ProdutoDataGridView.ColumnCount Then Exit Sub
            With ProdutoDataGridView
                If Not _bMensal Then
                    .Columns.Add("Data", "Data")
                    .Columns("Data").Width = 100
                Else
                    .Columns.Add("NRO_MES", "NRO_MES")
                    .Columns("NRO_MES").Width = 150
                    .Columns("NRO_MES").Visible = False

                    .Columns.Add("DSC_MES", "MÊS")
                    .Columns("DSC_MES").Width = 150
                End If

                ' Hidden, but holds each row's opening balance, which the printout shows as
                ' "Inicial".
                .Columns.Add("Anterior", "Anterior")
                .Columns("Anterior").ValueType = GetType(Decimal)
                .Columns("Anterior").Width = 118
                .Columns("Anterior").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Anterior").Visible = False

                .Columns.Add("Compras", "Compras")
                .Columns("Compras").ValueType = GetType(Decimal)
                .Columns("Compras").Width = 150
                .Columns("Compras").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("Entradas", "Entradas")
                .Columns("Entradas").ValueType = GetType(Decimal)
                .Columns("Entradas").Width = 150
                .Columns("Entradas").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("Saidas", "Saídas")
                .Columns("Saidas").ValueType = GetType(Decimal)
                .Columns("Saidas").Width = 150
                .Columns("Saidas").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("Vendas", "Vendas")
                .Columns("Vendas").ValueType = GetType(Decimal)
                .Columns("Vendas").Width = 150
                .Columns("Vendas").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                ' Hidden. Preenche writes OK or ERRO here, so the status appears only in the
                ' printed report.
                .Columns.Add("Status", "")
                .Columns("Status").Width = 56
                .Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("Status").Visible = False

                ' Hidden Date column with real Date values. SortCompare uses it to sort the text
                ' Data column chronologically.
                If Not _bMensal Then
                    .Columns.Add("Date", "Data")
                    .Columns("Date").ValueType = GetType(Date)
                    .Columns("Date").Visible = False
                End If

                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormHist001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim frmLoja As New FormLoja

        Dim sMsg As String = String.Empty
        Try
            ' The command must have its connection before any query in the lookup or in Preenche.
            _oCmd.Connection = Conexao.GenericCommand.GenericConnection

            '-- desenha grid
            Desenhar()

            ' With several stores, the store dialog allows a single choice and its first code is
            ' used; cancelling or choosing nothing closes the form.
            If bMultiloja Then
                frmLoja.bUnico = True
                frmLoja.ShowDialog(Me)
                If Not frmLoja.bSair AndAlso frmLoja.arrCodLojas.Count > 0 Then
                    _sCodLoja = frmLoja.arrCodLojas(0)
                Else
                    Sair()
                End If
            Else
                _sCodLoja = sCodLoja
            End If

            ' sMsg starts as "N" and is read again after the call; only "S", in either case, turns
            ' on _bTecnica.
            sMsg = "N"
            Configuracao(Me, "GERAL", "Descricao Tecnica", sMsg, ConfiguracaoEnum.RetornarConfiguracao, String.Empty, _sCodLoja, , "R")
            _bTecnica = sMsg.ToUpper = "S"

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormHist001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the screen to its empty state: no rows, no period labels, printing disabled, stock
    ''' shown as a formatted zero, focus on the description.
    ''' </summary>
    Private Sub IniTela()
        Try
            '-- redesenha tela
            Desenhar()
            dtaInicialLabel.Text = String.Empty
            dtaFinalLabel.Text = String.Empty
            F7ImprimirButton.Enabled = False
            DescricaoTextBox.Text = String.Empty
            EstoqueLabel.Text = objAUX.FormatDec("0", iCasasQtd, True)
            DescricaoTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro IniTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a balance through the movement rows. Example: initial stock 10 and a row with compra 5,
    ''' entrada 2, devolution 1, troca 0, saida 3, venda 4. That row shows Anterior 10 and Entradas
    ''' 3, and the next row starts from 10+5+3-3-4 = 11.
    ''' </summary>
    Private Sub Preenche(ByVal dtProd As DataTable, ByVal bAnual As Boolean)
        ' -9999 marks that the initial stock has not been read yet. It is set to 0 before the
        ' query, so a failed or empty read starts the balance at zero.
        Dim cProduto As Decimal = -9999
        Dim sStatus As String = String.Empty
        Dim sDtUltimo As String = String.Empty
        Dim dtEstInicial As New DataTable
        Try
            If dtProd.Rows.Count > 0 Then

                '-- redesenha tela
                Desenhar()
                sStatus = "OK"

                For Each drProd As DataRow In dtProd.Rows

                    If cProduto = -9999 Then
                        cProduto = 0
                        ' The initial stock is read once, for the period's start date. DTA_ULTIMO,
                        ' when present, is kept as a DToS string to compare with the last row's
                        ' date.
                        _oCmd.CommandText = CommandSQLHist.EstoqueInicial(_sCodLoja, _sCodProd, _frmData.sDtInicio)

                        If _oAdo.GenericReadSql(dtEstInicial, _oCmd, "Inicial", Nothing, True) Then
                            If dtEstInicial.Rows.Count > 0 Then
                                cProduto = dtEstInicial.Rows(0)("QTD_ESTOQUE_ANTERIOR")
                                If dtEstInicial.Rows(0).Item("DTA_ULTIMO") IsNot DBNull.Value Then
                                    sDtUltimo = _oData.DToS(dtEstInicial.Rows(0).Item("DTA_ULTIMO"))
                                End If
                            End If
                        End If
                    End If

                    ' Each array matches its layout's column order (8 values daily, 8 monthly).
                    ' Entradas always adds QTD_ENTRADA, QTD_VENDA_DEVOL and QTD_TROCA, and the
                    ' balance below uses the same sum.
                    If Not bAnual Then
                        ProdutoDataGridView.Rows.Add(New Object() {_oData.SToCT(drProd("DTA_MOVIMENTACAO").ToString), objAUX.FormatDec(cProduto, iCasasQtd, True), objAUX.FormatDec(drProd("QTD_COMPRA"), iCasasQtd, True),
                                                                   objAUX.FormatDec(drProd("QTD_ENTRADA") + drProd("QTD_VENDA_DEVOL") + drProd("QTD_TROCA"), iCasasQtd, True), objAUX.FormatDec(drProd("QTD_SAIDA"), iCasasQtd, True),
                                                                   objAUX.FormatDec(drProd("QTD_VENDA"), iCasasQtd, True),
                                                                   sStatus, _oData.SToD(drProd("DTA_MOVIMENTACAO").ToString)})
                    Else
                        ProdutoDataGridView.Rows.Add(New Object() {drProd("NRO_MES").ToString, drProd("DSC_MES").ToString, objAUX.FormatDec(cProduto, iCasasQtd, True), objAUX.FormatDec(drProd("QTD_COMPRA"), iCasasQtd, True),
                                                                   objAUX.FormatDec(drProd("QTD_ENTRADA") + drProd("QTD_VENDA_DEVOL") + drProd("QTD_TROCA"), iCasasQtd, True), objAUX.FormatDec(drProd("QTD_SAIDA"), iCasasQtd, True),
                                                                   objAUX.FormatDec(drProd("QTD_VENDA"), iCasasQtd, True),
                                                                   sStatus})
                    End If

                    ' The balance is updated after the row is added, so each row's Anterior shows
                    ' the stock before that row's movements.
                    cProduto += drProd("QTD_COMPRA")
                    cProduto += drProd("QTD_ENTRADA") + drProd("QTD_VENDA_DEVOL") + drProd("QTD_TROCA")
                    cProduto -= drProd("QTD_SAIDA")
                    cProduto -= drProd("QTD_VENDA")

                    '-- validar o estoque atual com o estoque anterior mais as movimentações
                    If Not _bMensal Then
                        ' IndexOf finds the final row. The cell is looked up as "STATUS", and that
                        ' works for the column named "Status" because DataGridView name lookups
                        ' ignore case.
                        If dtProd.Rows.IndexOf(drProd) = dtProd.Rows.Count - 1 Then
                            If drProd("DTA_MOVIMENTACAO").ToString = sDtUltimo Then
                                If cProduto <> drProd("QTA_ESTOQUE") Then
                                    ProdutoDataGridView.Rows.Item(ProdutoDataGridView.RowCount - 1).Cells("STATUS").Value = "ERRO"
                                End If
                            End If
                        End If
                    Else
                        If dtProd.Rows.IndexOf(drProd) = dtProd.Rows.Count - 1 Then
                            If cProduto <> drProd("QTA_ESTOQUE") Then
                                ProdutoDataGridView.Rows.Item(ProdutoDataGridView.RowCount - 1).Cells("STATUS").Value = "ERRO"
                            End If
                        End If
                    End If
                Next

                ' The period labels are filled only when rows existed; an empty table leaves the
                ' screen unchanged.
                dtaInicialLabel.Text = _frmData.InicioMaskedTextBox.Text.Trim
                dtaFinalLabel.Text = _frmData.FinalMaskedTextBox.Text.Trim

            End If

        Catch ex As Exception
            ' The error is wrapped and rethrown so that the caller's Catch shows it with the "Erro
            ' Preenche" prefix.
            Throw New Exception("Erro Preenche" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Typing restores the white background that Campos_GotFocus replaced with blue.
    ''' </summary>
    Private Sub Campos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DescricaoTextBox.KeyPress
        Try
            If CType(sender.BackColor, Color) <> Color.White Then
                sender.BackColor = Color.White
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, finds the product, asks for the period and loads its history. Printing stays
    ''' disabled until the grid has rows.
    ''' </summary>
    Private Sub DescricaoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DescricaoTextBox.KeyDown
        Dim frmBrowsecli As New FormbrowsePrd
        Dim bProduto, bExc As Boolean
        Dim drProduto As DataRow = Nothing
        Dim dtProduto As New DataTable
        Dim oPadraoSelecao As New PadraoSelecao

        '-- aumenta brw
        Dim frmPrd As New FormbrowsePrd
        Try
            bProduto = False
            ' 13 is the Enter key.
            If e.KeyValue = 13 Then

                F7ImprimirButton.Enabled = False

                '-- abre mensagem
                _oMsg = New Auxiliares.FrmShowAlert
                ' The wait window is shown and refreshed explicitly so its text is painted before
                ' the blocking search runs.
                _oMsg.lblMSG.Text = "Aguarde . . ."
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                dtProduto = New DataTable
                _sNroLote = String.Empty

                ' Normal mode searches active products ("A") through PsqProduto. F2 mode queries
                ' CommandSQLHist.Produto and takes a single result directly, or lets the user pick
                ' from a browse when there are several.
                If Not _bF2 Then
                    oPadraoSelecao.sStatus = "A"
                    PsqProduto(Trim(DescricaoTextBox.Text), "A", True, oPadraoSelecao, drProduto, _oCmd, _sCodLoja, bProduto, False, True, False, False, False, _bTecnica, String.Empty, "P")

                    '-- se não localizar procura por excluido
                    If drProduto Is Nothing AndAlso bProduto = False Then
                        FechaShow(_oMsg)

                        If MessageBox.Show(Me, "Produto Não Localizado. Procura como Excluido?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                            '-- abre mensagem
                            _oMsg = New Auxiliares.FrmShowAlert
                            _oMsg.lblMSG.Text = "Aguarde . . ."
                            _oMsg.Show(Me)
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            '-- se localizou produto
                            oPadraoSelecao.sStatus = "E"
                            PsqProduto(Trim(DescricaoTextBox.Text), "E", True, oPadraoSelecao, drProduto, _oCmd, _sCodLoja, bProduto, False, True, False, False, False, False, "", "P")
                            bExc = drProduto IsNot Nothing
                        End If
                    End If
                Else

                    _oCmd.CommandText = CommandSQLHist.Produto(Trim(DescricaoTextBox.Text), _sCodLoja, False, True)
                    If _oAdo.GenericReadSql(dtProduto, _oCmd, "Produto", Nothing, True) Then
                        If dtProduto.Rows.Count > 0 Then
                            If dtProduto.Rows.Count = 1 Then
                                drProduto = dtProduto.Rows(0)
                            Else
                                drProduto = frmPrd.BrowseTable(dtProduto, "Produto", "P", False, False, False, True, False, False, _bTecnica)
                            End If
                        End If
                    End If
                End If

                ' Closes the wait window before the result messages and the date dialog appear.
                FechaShow(_oMsg)

                '-- se localizou
                If drProduto IsNot Nothing Then
                    If Not _bF2 Then
                        _sNroLote = String.Empty
                    Else
                        _sNroLote = DescricaoTextBox.Text.Trim
                    End If

                    _sCodProd = drProduto("COD_PRODUTO").ToString
                    DescricaoTextBox.Text = drProduto("DSC_PRODUTO").ToString
                    If bExc Then DescricaoTextBox.Text &= " (Excluido)"
                    EstoqueLabel.Text = objAUX.FormatDec(drProduto("QTA_ESTOQUE").ToString, iCasasQtd, True)

                    '-- solicita data inicio e fim
                    _frmData = New FormDat002
                    _frmData.faturamentoLabel.Text = "Data de Faturamento"
                    If _bMensal Then _frmData._iMaxDia = 365

                    _frmData.ShowDialog(Me)

                    '-- se existe data
                    If _frmData.sDtInicio <> String.Empty AndAlso _frmData.sDtFinal <> String.Empty Then

                        ' The times widen the range to cover the whole start and end days.
                        _oCmd.CommandText = CommandSQLHist.MovProd(_sCodLoja, _sCodProd, _frmData.sDtInicio & " 00:00:00", _frmData.sDtFinal & " 23:59:59", _bMensal, _sNroLote)

                        _dtProduto = New DataTable
                        '-- abre mensagem
                        _oMsg = New Auxiliares.FrmShowAlert
                        _oMsg.lblMSG.Text = "Aguarde . . ."
                        _oMsg.Show(Me)
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        If _oAdo.GenericReadSql(_dtProduto, _oCmd, "Produto", Nothing, False) AndAlso _dtProduto.Rows.Count > 0 Then
                            FechaShow(_oMsg)
                            Desenhar()
                            Preenche(_dtProduto, _bMensal)
                        Else
                            FechaShow(_oMsg)
                            MessageBox.Show("Não Há Movimentação Para o Período Informado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            ' When the period has no movements, the screen is cleared only if old
                            ' rows are still showing.
                            If ProdutoDataGridView.Rows.Count > 0 Then
                                IniTela()
                            End If
                        End If
                    End If
                Else
                    FechaShow(_oMsg)
                    ' When bProduto came back True without a row, the "not found" message is
                    ' skipped.
                    If Not bProduto Then
                        MessageBox.Show("Produto Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                    If ProdutoDataGridView.Rows.Count > 0 Then
                        IniTela()
                    End If
                    Exit Try
                End If

                If ProdutoDataGridView.Rows.Count > 0 Then
                    F7ImprimirButton.Enabled = True
                Else
                    F7ImprimirButton.Enabled = False
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescricaoTextBox_KeyDown.", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        Finally
            ' Closes the wait window on every path, including errors; FechaShow is called on
            ' windows that may already be closed.
            FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub FormHist001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Raw key codes: 113 is F2, 120 is F9 and 118 is F7.
            Select Case e.KeyValue
                Case 113 '--F2
                    ' F2 switches the search mode; F2Label turns red while F2 mode is on.
                    _bF2 = Not _bF2
                    If _bF2 = False Then
                        F2Label.ForeColor = Color.Black
                    Else
                        F2Label.ForeColor = Color.Red
                    End If

                Case 120 '--F9
                    F9SairButton_Click(sender, New EventArgs)

                Case 118 '--F7
                    F7ImprimirButton_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormHist001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' F1 opens the detail form for the current row with the product, store, _sNroLote and that
    ''' row's period.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutoDataGridView.KeyDown
        Dim iLinha As Integer = -1
        Dim frmDetail As New FormDet001
        Dim dtMov As New Date
        Try

            Select Case e.KeyValue
                Case Keys.F1
                    If ProdutoDataGridView.Rows.Count > 0 Then
                        iLinha = ProdutoDataGridView.CurrentRow.Index
                        If iLinha >= 0 Then
                            frmDetail._sProduto = _sCodProd
                            frmDetail._sCodLoja = _sCodLoja
                            frmDetail._sNroLote = _sNroLote

                            If Not _bMensal Then
                                ' Daily rows pass the Data column's text as the movement date.
                                frmDetail._sDtMov = ProdutoDataGridView.Rows(iLinha).Cells.Item("data").Value
                            Else
                                ' Monthly rows pass NRO_MES followed by "01" as the first day. The
                                ' last day is NRO_MES followed by the month's day count padded to
                                ' two digits, so a 30-day month ends in "30" and a 9-day count
                                ' would become "09".
                                frmDetail._sDtMov = (ProdutoDataGridView.Rows(iLinha).Cells("NRO_MES").Value & "01")
                                dtMov = _oData.SToD(frmDetail._sDtMov)
                                frmDetail._sDtMovFinal = (ProdutoDataGridView.Rows(iLinha).Cells("NRO_MES").Value & Auxiliares.Publicas.objSTR.PadL(Date.DaysInMonth(dtMov.Year, dtMov.Month), 2, "0"))
                            End If

                            frmDetail.ShowDialog(Me)
                        End If
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Focus turns the box cornflower blue; Validating and KeyPress set it back to white.
    ''' </summary>
    Private Sub Campos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescricaoTextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Campos_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescricaoTextBox.Validating
        Try
            sender.BackColor = Color.White

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only the daily "Data" column gets a custom comparison; every other column, and the monthly
    ''' layout, keeps the grid's default sort. An exception leaves e.Handled False, so the default
    ''' comparison is used instead.
    ''' </summary>
    Private Sub ProdutoDataGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles ProdutoDataGridView.SortCompare
        Try
            If e.Column.Name = "Data" Then
                ' Data holds display text, so its rows are compared by the hidden Date cells; the
                ' grid applies the sort direction.
                e.SortResult = System.Collections.Comparer.Default.Compare(ProdutoDataGridView.Rows(e.RowIndex1).Cells("Date").Value, ProdutoDataGridView.Rows(e.RowIndex2).Cells("Date").Value)
                e.Handled = True
                Exit Try
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
