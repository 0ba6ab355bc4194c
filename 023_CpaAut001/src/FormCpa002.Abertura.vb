' Handles the form's opening and closing, saves the grid to a restore file and fills the detail
' panel for a product. Load reads the store's "Verifica Historico", "Descricao Tecnica" and "Forca
' Sugestao" settings and the "Sugestão Venda" INI entry into form fields. It then builds the
' multi-store or single-store view and enables the buttons. Shown starts the backup and focus
' timers and, when the grid already has rows, runs F8Button_Click and refreshes the labels.
' GravaBackup and Grid_Loja both read ProdutosDataGridView. Closing goes through Sair unless
' _bSair is already set.
Imports System.IO
Imports System.Threading
Imports System.Text
Imports Conexao
Imports Conexao.GenericClass
Imports Conexao.GenericCommand
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the number of decimal places to use for a suggestion. It returns iCasasQtd, except
    ''' -1 when iCasasQtd is 0, the unit is "UN" or "CX", or the packaging is above 1. For example,
    ''' iCasasQtd 3 with unit "KG" and dEmbalagem 1 gives 3, and the same product with dEmbalagem 6
    ''' gives -1. oSugestao is passed ByRef but only read.
    ''' </summary>
    Private Function FormatarSugestao(ByRef oSugestao As CalcSugestao) As Integer
        FormatarSugestao = iCasasQtd
        If iCasasQtd = 0 OrElse (oSugestao.sCodUnidade = "UN" OrElse oSugestao.sCodUnidade = "CX" OrElse oSugestao.dEmbalagem > 1) Then
            FormatarSugestao = -1
        End If
    End Function

    ''' <summary>
    ''' When _bSair is False, Sair(True, True) decides, and a False answer cancels the close. The
    ''' empty Catch discards any exception, and in that case the handler leaves e.Cancel unchanged.
    ''' </summary>
    Private Sub FormCpa002_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not _bSair AndAlso Not Sair(True, True) Then
                e.Cancel = True
            End If
        Catch
        End Try
    End Sub

    '#####################################################################################################
    '#####################################################################################################
    '#####################################################################################################
    '#####################################################################################################

    Private Sub FormCpa011_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _sErro As String
        Dim _sTexto As String
        Dim _sMLoja As String
        Dim _dtFabricante As DataTable
        Dim _dtLojas As DataTable

        _dtFabricante = New DataTable()
        _dtLojas = New DataTable()
        _sErro = New String(CType(String.Empty, Char()))
        _sTexto = New String(CType(String.Empty, Char()))
        _sMLoja = New String(CType(String.Empty, Char()))

        Try
            ' Cleared on every load, so closing the form asks Sair again until something sets
            ' _bSair.
            _bSair = False
            _dsSelecao = New DataSet()
            _oComando.Connection = GenericConnection
            ' Reads the store-level setting for sCodLoja into _sHist. A blank result is treated as
            ' "N".
            Configuracao(Me, "Compra", "Verifica Historico", _sHist, ConfiguracaoEnum.Loja, String.Empty, sCodLoja, TipoConexao.Read, "R")
            If _sHist = String.Empty Then
                _sHist = "N"
            End If
            _sTexto = "N"
            Configuracao(Me, "GERAL", "Descricao Tecnica", _sTexto, ConfiguracaoEnum.Loja, String.Empty, sCodLoja, TipoConexao.Read, "R")
            ' Only "S", in any letter case, turns on _bTecnica. Any other value, including blank,
            ' leaves it False.
            _bTecnica = _sTexto.ToUpper = "S"
            Configuracao(Me, "Compra", "Forca Sugestao", _sMLoja, ConfiguracaoEnum.Loja, String.Empty, sCodLoja, TipoConexao.Read, "R")
            ' _sMLoja starts empty, so _bForca is True only when the setting comes back as "S".
            _bForca = _sMLoja.ToUpper = "S"
            ' "S" is set before VarIni is called in "RW" mode on ONLINE.INI in the current
            ' directory.
            _sSugestao = "S"
            objINI.VarIni("COMPRA", "Sugestão Venda", _sSugestao, CurDir() & "\ONLINE.INI", "RW")
            ' If(...) turns Nothing into an empty string before Trim. A blank INI value then falls
            ' back to "S" below, so _sSugestao always ends non-empty and upper case.
            _sSugestao = If(_sSugestao, String.Empty).Trim().ToUpper()
            If _sSugestao = String.Empty Then
                _sSugestao = "S"
            End If
            ' bMultiloja selects which grid layout is built. Grid_Loja and GravaBackup branch on
            ' the same flag later.
            If bMultiloja Then
                Multiloja()
            Else
                Loja()
            End If

            ' Reached only when everything above succeeded. An exception skips it and is shown
            ' with the "Erro Load" caption.
            Botao(True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' FechaShow(_oMsg) runs in Finally, after both a successful and a failed load.
            FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub FormCpa002_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' Each timer is enabled only if it is off. Showing the form again does not restart a
            ' running timer.
            If Me.BackupTimer.Enabled = False Then Me.BackupTimer.Enabled = True
            If Me.FocusTimer.Enabled = False Then Me.FocusTimer.Enabled = True

            ' Runs only when rows already exist at show time. In that case F8Button_Click is
            ' called directly with a new EventArgs, and then the labels are refreshed from the
            ' first row (bPrimeiro True, bEntrada False) or by Grid_Multiloja.
            If Me.ProdutosDataGridView.RowCount > 0 Then

                F8Button_Click(sender, New System.EventArgs())
                If Not bMultiloja Then
                    Grid_Loja(True, False)
                Else
                    Grid_Multiloja()
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "Erro FormCpa002_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormCom002 modally only when _drFabricante is set. It passes the manufacturer row, the
    ''' optional drCotefacil (Nothing when omitted) and the order number. The dialog is disposed in
    ''' Finally even when it was never shown.
    ''' </summary>
    Private Sub GeraTxt(ByVal sNroPedido As String, Optional ByVal drCotefacil As DataRow = Nothing)
        Dim oFormCom002 As FormCom001.FormCom002
        '---------------------------------------------------------------------------------------
        oFormCom002 = New FormCom001.FormCom002()
        '---------------------------------------------------------------------------------------
        Try
            If _drFabricante IsNot Nothing Then
                oFormCom002._drFabricante = _drFabricante
                oFormCom002._drCoteFacil = drCotefacil
                oFormCom002._sNroPedido = sNroPedido
                oFormCom002.ShowDialog(Me)
            End If
        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "Erro GeraTXT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oFormCom002.Dispose()
        End Try
        '---------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Writes one record per grid row to _sRestore. A multi-store row becomes
    ''' "M;code;Name-Value;...", and a single-store row becomes "L;code;purchase qty;". Each sTexto
    ''' already ends with vbNewLine before AppendLine adds another, so every record is followed by
    ''' an empty line. An empty grid writes nothing and leaves the existing restore file as it was.
    ''' </summary>
    Private Sub GravaBackup()
        Dim sErro As New String(CType(String.Empty, Char()))
        Dim sTexto As New String(CType(String.Empty, Char()))
        Dim oTexto As New StringBuilder()
        Dim i As Integer
        Dim j As Integer
        Dim Cell As DataGridViewRow
        Dim bGravado As Boolean = False
        '#############################################################################################
        Try
            If Me.ProdutosDataGridView.RowCount > 0 Then
                If Not Directory.Exists(sPathArq) Then Directory.CreateDirectory(sPathArq)
                ' Moves the previous restore file to CPA<sUser>.BKP, replacing any older copy, and
                ' deletes it. AppendAllText below therefore creates a fresh file that holds only
                ' this snapshot. sPathArq is joined without a separator, so with sPathArq "C:\X\"
                ' and sUser "01" the copy is "C:\X\CPA01.BKP".
                If File.Exists(_sRestore) Then
                    If File.Exists(sPathArq & "CPA" & sUser & ".BKP") Then File.Delete(sPathArq & "CPA" & sUser & ".BKP")
                    File.Copy(_sRestore, sPathArq & "CPA" & sUser & ".BKP")
                    File.Delete(_sRestore)
                End If
                For i = 0 To Me.ProdutosDataGridView.RowCount - 1
                    sTexto = String.Empty
                    If bMultiloja Then
                        Cell = Me.ProdutosDataGridView.Rows(i)
                        sTexto &= "M;"
                        sTexto &= Cell.Cells("CODIGO").Value & ";"
                        For j = 0 To Me.ProdutosDataGridView.ColumnCount - 1
                            ' Selects the per-store columns to save. A name qualifies when, in
                            ' upper case, it contains "COMPRA" but not "DTCOMPRA" or "VCOMPRA", or
                            ' contains "TOTAL" but not "QTDTOTAL" or "VALORTOTAL", or contains
                            ' "UNITARIO". For example, "COMPRA1" is written and "DTCOMPRA1" is
                            ' not.
                            If (Me.ProdutosDataGridView.Columns(j).Name.ToUpper.IndexOf("DTCOMPRA") < 0 AndAlso
                                  Me.ProdutosDataGridView.Columns(j).Name.ToUpper.IndexOf("VCOMPRA") < 0 AndAlso
                                  Me.ProdutosDataGridView.Columns(j).Name.ToUpper.IndexOf("COMPRA") >= 0) OrElse
                                  ((Me.ProdutosDataGridView.Columns(j).Name.ToUpper.IndexOf("QTDTOTAL") < 0 AndAlso
                                  Me.ProdutosDataGridView.Columns(j).Name.ToUpper.IndexOf("VALORTOTAL") < 0 AndAlso
                                  Me.ProdutosDataGridView.Columns(j).Name.ToUpper.IndexOf("TOTAL") >= 0) OrElse
                                  Me.ProdutosDataGridView.Columns(j).Name.ToUpper.IndexOf("UNITARIO") >= 0) Then
                                ' Stored as ColumnName-Value. Concatenating with & turns a Nothing
                                ' cell value into an empty text.
                                sTexto &= Me.ProdutosDataGridView.Columns(j).Name & "-" & Cell.Cells(j).Value & ";"
                            End If
                        Next j
                        sTexto &= vbNewLine
                        Cell = Nothing
                    Else
                        Cell = Me.ProdutosDataGridView.Rows(i)
                        sTexto &= "L;"
                        sTexto &= Cell.Cells("CODIGO").Value & ";"
                        sTexto &= Cell.Cells("COMPRA").Value & ";"
                        sTexto &= vbNewLine
                        Cell = Nothing
                    End If
                    oTexto.AppendLine(sTexto)
                Next i
                ' AppendAllText creates the file when it does not exist. bGravado is set only
                ' after this call returns, so the .BKP copy is deleted only after a complete
                ' write.
                File.AppendAllText(_sRestore, oTexto.ToString())
                bGravado = True
            End If
        Catch exc1 As ThreadAbortException
        Catch exc As Exception
            MessageBox.Show(Me, exc.Message, "GravaBuckup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The .BKP copy is deleted only after the new restore file was written, so a failed
            ' write keeps it. Ativa(True) is always called, even when the
            ' grid is empty.
            If bGravado AndAlso File.Exists(sPathArq & "CPA" & sUser & ".BKP") Then File.Delete(sPathArq & "CPA" & sUser & ".BKP")
            Ativa(True)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the product detail labels and totals the selected rows. With bEntrada True, the values
    ''' come from _drProduto and the suggestion labels are zeroed. Otherwise they come from a grid
    ''' row: the first row when bPrimeiro is True, or the current cell's row when it is False. If
    ''' bPrimeiro is True and the grid is empty, iLinha stays -1 and no label is updated.
    ''' </summary>
    Private Sub Grid_Loja(ByVal bPrimeiro As Boolean, ByVal bEntrada As Boolean)
        '-----------------------------------------------------------CORPO-----------------------------------------
        Dim iLinha As Integer
        Dim dQtd As Decimal
        Dim dTotal As Decimal
        Dim dDias As Decimal
        Dim dDemanda As Decimal

        iLinha = -1
        dQtd = 0
        dTotal = 0
        dDias = 0
        dDemanda = 0
        Try
            ' Sums COMPRA and TOTAL only over rows whose SEL cell converts to True. These sums
            ' feed QtdLabel and TotalLabel in both branches.
            For i As Integer = 0 To Me.ProdutosDataGridView.Rows.Count - 1
                If CBool(Me.ProdutosDataGridView.Rows(i).Cells("SEL").Value) Then
                    dQtd += Me.ProdutosDataGridView.Rows(i).Cells("COMPRA").Value
                    dTotal += Me.ProdutosDataGridView.Rows(i).Cells("TOTAL").Value
                End If
            Next i
            If bEntrada = True Then
                Me.EmbalagemLabel.Text = objAUX.FormatDec(CStr(_drProduto("QTA_EMBALAGEM")), iCasasQtd, True)
                Me.SugestaoLabel.Text = objAUX.FormatDec("0,00", iCasasQtd, True)
                Me.CalcSugLabel.Text = objAUX.FormatDec("0,00", iCasasQtd, True)
                Me.LinhaLabel.Text = _drProduto("DSC_LINHA_PRODUTO").ToString()
                Me.FabricanteLabel.Text = _drProduto("DSC_FANTASIA").ToString()
                Me.MargemLabel.Text = objAUX.FormatDec(CStr(_drProduto("PER_MARGEM")), 4, True)
                Me.Atributo1Label.Text = _drProduto("DSC_ATRIBUTO_1").ToString()
                ' QTD_VENDA and QTD_ORCAMENTO may be absent from _drProduto's table. When either
                ' column is missing, the label is cleared instead of read.
                If _drProduto.Table.Columns.IndexOf("QTD_VENDA") >= 0 AndAlso
                _drProduto.Table.Columns.IndexOf("QTD_ORCAMENTO") >= 0 Then
                    VdaOrcLabel.Text = _drProduto("QTD_VENDA").ToString() & " / " & _drProduto("QTD_ORCAMENTO").ToString()
                Else
                    VdaOrcLabel.Text = String.Empty
                End If
                Me.AbcQLabel.Text = _drProduto("CURVA_ABCQ").ToString()
                Me.RankQLabel.Text = _drProduto("CURVA_RANKQ").ToString()
                ' A DBNull date shows as an empty label instead of being passed to CDate.
                If _drProduto("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                    Me.dtCompraLabel.Text = objDATA.DToC(CDate(_drProduto("DTA_ULTIMA_COMPRA")))
                Else
                    Me.dtCompraLabel.Text = String.Empty
                End If
                Me.CompraLabel.Text = objAUX.FormatDec(CStr(_drProduto("VALOR_COMPRA")), iCasasVlr, True)
                Me.QtdGridLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows.Count), iCasasQtd, True)
                Me.QtdLabel.Text = objAUX.FormatDec(CStr(dQtd), iCasasQtd, True)
                Me.AbcVLabel.Text = _drProduto("CURVA_ABCV").ToString()
                Me.RankVLabel.Text = _drProduto("CURVA_RANKV").ToString()
                If _drProduto("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                    Me.dtVendaLabel.Text = objDATA.DToC(CDate(_drProduto("DTA_ULTIMA_VENDA")))
                Else
                    Me.dtVendaLabel.Text = String.Empty
                End If
                Me.VendaLabel.Text = objAUX.FormatDec(CStr(_drProduto("VALOR_VENDA")), iCasasVlr, True)
                ' Zero demand shows "*" and skips the division. Otherwise the days of stock are
                ' rounded up, so stock 10 with demand 3 gives 3.33, shown as 4. A product that was
                ' just entered has no purchase quantity yet, so the days after purchase equal the
                ' days of stock.
                If Convert.ToDecimal(_drProduto("QTA_DEMANDA_CALCULADA")) = 0 Then
                    Me.DiasEstoqueLabel.Text = "*"
                    Me.CompraDemLabel.Text = "*"
                Else
                    dDias = _drProduto("QTA_ESTOQUE") / _drProduto("QTA_DEMANDA_CALCULADA")
                    dDias = Math.Ceiling(dDias)
                    Me.DiasEstoqueLabel.Text = objAUX.FormatDec(CStr(dDias), 0, True)
                    Me.CompraDemLabel.Text = Me.DiasEstoqueLabel.Text
                End If
                Me.TotalLabel.Text = objAUX.FormatDec(CStr(dTotal), iCasasVlr, True)
                Me.DemDiaLabel.Text = objAUX.FormatDec(CStr(_drProduto("QTA_DEMANDA_CALCULADA")), 4, True)
                Me.DemMultLabel.Text = objAUX.FormatDec(CStr(_drProduto("QTA_DEMANDA_CALCULADA_DIA")), 4, True)
                Me.InformadaLabel.Text = objAUX.FormatDec(CStr(_drProduto("QTA_DEMANDA_INFORMADA")), 4, True)
                Me.MinimoLabel.Text = objAUX.FormatDec(CStr(_drProduto("QTA_ESTOQUE_MINIMO")), 4, True)
                Me.EstoqueLabel.Text = objAUX.FormatDec(CStr(_drProduto("QTA_ESTOQUE")), iCasasQtd, True)
                CodigoLabel.Text = _drProduto("COD_PRODUTO").ToString.Trim
            Else
                ' bPrimeiro True reads row 0 only when a row exists. bPrimeiro False reads the row
                ' of CurrentCell.
                If bPrimeiro AndAlso Me.ProdutosDataGridView.Rows.Count > 0 Then
                    iLinha = 0
                ElseIf bPrimeiro = False Then
                    iLinha = Me.ProdutosDataGridView.CurrentCell.RowIndex
                End If
                If iLinha >= 0 Then
                    Me.EmbalagemLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("EMBALAGEM").Value), iCasasQtd, True)
                    Me.SugestaoLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("SUGESTAO").Value), iCasasQtd, True)
                    Me.CalcSugLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("CALCSUG").Value), iCasasQtd, True)
                    Me.LinhaLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("LINHA").Value.ToString()
                    Me.FabricanteLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("FABRICANTE").Value.ToString()
                    Me.MargemLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("MARGEM").Value), 4, True)
                    Me.Atributo1Label.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("ATRIBUTO1").Value.ToString()
                    Me.VdaOrcLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("venda").Value & " / " & Me.ProdutosDataGridView.Rows(iLinha).Cells("orcamento").Value
                    Me.AbcQLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("ABCQTD").Value.ToString()
                    Me.RankQLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("RANKINGQTD").Value.ToString()
                    Me.dtCompraLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("ULTIMACOMPRA").Value.ToString()
                    Me.CompraLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("VALORCOMPRA").Value), iCasasVlr, True)
                    Me.QtdGridLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows.Count), iCasasQtd, True)
                    Me.QtdLabel.Text = objAUX.FormatDec(CStr(dQtd), iCasasQtd, True)
                    Me.AbcVLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("ABCVALOR").Value.ToString()
                    Me.RankVLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("RANKINGVALOR").Value.ToString()
                    Me.dtVendaLabel.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("ULTIMAVENDA").Value.ToString()
                    Me.VendaLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("VALORVENDA").Value), iCasasVlr, True)
                    ' A DEMANDACALCULADADIA of zero shows "*" in both day labels instead of
                    ' dividing.
                    If Convert.ToDecimal(Me.ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADADIA").Value) = 0 Then
                        Me.DiasEstoqueLabel.Text = "*"
                        Me.CompraDemLabel.Text = "*"
                    Else
                        dDemanda = Me.ProdutosDataGridView.Rows(iLinha).Cells("ESTOQUE").Value / Me.ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADADIA").Value
                        dDemanda = Math.Ceiling(dDemanda)
                        Me.DiasEstoqueLabel.Text = objAUX.FormatDec(CStr(dDemanda), 0, True)
                        ' Adds the purchase in units, which is purchase quantity times packaging,
                        ' before dividing by daily demand and rounding up. For example, stock 10,
                        ' purchase 2, packaging 6 and demand 4 give (10+12)/4 = 5.5, shown as 6,
                        ' while stock alone gives 2.5, shown as 3.
                        dDias = (Me.ProdutosDataGridView.Rows(iLinha).Cells("ESTOQUE").Value + Me.ProdutosDataGridView.Rows(iLinha).Cells("COMPRA").Value * Me.ProdutosDataGridView.Rows(iLinha).Cells("EMBALAGEM").Value) / Me.ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADADIA").Value
                        dDias = Math.Ceiling(dDias)
                        Me.CompraDemLabel.Text = objAUX.FormatDec(CStr(dDias), 0, True)
                    End If
                    Me.TotalLabel.Text = objAUX.FormatDec(CStr(dTotal), iCasasVlr, True)
                    Me.DemDiaLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADADIA").Value), 4, True)
                    ' In grid mode this label is the daily demand multiplied by the row's DIAS. In
                    ' entry mode it shows QTA_DEMANDA_CALCULADA_DIA as stored.
                    Me.DemMultLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADADIA").Value * Me.ProdutosDataGridView.Rows(iLinha).Cells("DIAS").Value), 4, True)
                    Me.InformadaLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("DEMANDAINFORMADADIA").Value), 4, True)
                    Me.MinimoLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("QTAESTOQUEMINIMO").Value), 4, True)
                    Me.EstoqueLabel.Text = objAUX.FormatDec(CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("ESTOQUE").Value), iCasasQtd, True)
                    Me.ProdutoTextBox.Text = CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("DESCRICAO").Value)
                    Me.CodigoLabel.Text = CStr(Me.ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value)
                End If
            End If
            '----------------------------------------------------------------------------------------------------
        Catch exc As System.Exception
            ' The caption includes bEntrada so the message shows which branch raised the error.
            MessageBox.Show(Me, exc.Message, "Erro Grid_Loja " & bEntrada, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
