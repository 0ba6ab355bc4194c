' Resets the attendance form between sales and keeps its totals and logo display in step with the
' product grid. LimpaTela is the main reset: it may first release the current quote, then clears
' per-sale fields, the shared customer rows in TorneRia.publica, the grid, labels and button
' styles, and finally calls LimpaCamposProduto. LabelTotais lines the total labels up under their
' grid columns. LimpaTotais blanks the discount totals and rebuilds the grid from _dgvBkp. The
' grid's RowsAdded and RowsRemoved handlers move the background image between the grid and
' LogoPictureBox depending on whether the grid has rows.
Imports Almevik.Desconto
Imports Almevik.ClassNota
Imports Almevik.ClassEstrutura
Imports Almevik.ProVariaveis
Imports Almevik.ProPublicas

Imports Auxiliares
Imports Auxiliares.Formatacao
Imports Auxiliares.Publicas

Imports Conexao.GenericCommand

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

#Region "Daqui pra cima, se possível, NADA pode ser alterado para evitar conflito no git. Recomenda-se alterar próximo aos Eventos"
    '1. Não alterar a ordem ou o conteúdo das definições de variáveis

#End Region

#Region "Métodos Privados Críticos"
    'ATENÇÃO: Você pode alterar o que estiver aqui dentro, porém com enorme cuidado!
    Private Sub LabelTotais()
        ' Each rectangle comes from the header cell (row index -1) of columns 14, 15, 20, 22 and
        ' 30. With cutOverflow False, a partly visible column gives its full width. A column
        ' scrolled out of view gives an empty rectangle, so its label gets Left 0 and Width 0.
        ' Errors are only shown, never rethrown.
        Try
            'atualiza a posição dos totais
            Dim retLab1 As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(14, -1, False)
            Dim retLab2 As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(15, -1, False)
            Dim retLab3 As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(20, -1, False)
            Dim retLab4 As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(22, -1, False)
            Dim retLab5 As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(30, -1, False)

            TotalQtdLabel.Left = retLab1.Left
            TotalQtdLabel.Width = retLab1.Width
            TotalVlrLabel.Left = retLab2.Left
            TotalVlrLabel.Width = retLab2.Width
            TotalPerDescLabel.Left = retLab3.Left
            TotalPerDescLabel.Width = retLab3.Width
            TotalVlrDescLabel.Left = retLab4.Left
            TotalVlrDescLabel.Width = retLab4.Width
            TotalFinalLabel.Left = retLab5.Left
            TotalFinalLabel.Width = retLab5.Width
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    'ATENÇÃO: Você pode alterar o que estiver aqui dentro, porém com enorme cuidado!
    Private Sub LimpaCamposProduto()

        Try

            ProdutoTextBox.Text = String.Empty
            ' Quantity defaults to 1 and value to 0, formatted with the decimal places in
            ' iCasasQtd and iCasasVlr. The percentage fields use fixed comma-decimal literals.
            QtdTextBox.Text = objAUX.FormatDec(1, iCasasQtd, True)
            ValorTextBox.Text = objAUX.FormatDec(0, iCasasVlr, True)
            PercPromoLabel.Text = "0,00%"
            PerDescTextBox.Text = "0,00"
            VlrSubTotalLabel.Text = String.Empty

        Catch ex As Exception
            ' When called from LimpaTela, this message is wrapped again there, so the caller sees
            ' "Erro LimpaTela" followed by "Erro LimpaCamposProduto" and the original text.
            Throw New Exception("Erro LimpaCamposProduto" & vbNewLine & ex.Message)
        End Try

    End Sub
    'ATENÇÃO: Você pode alterar o que estiver aqui dentro, porém com enorme cuidado!
    Private Sub LimpaTela(bLimpaTudo As Boolean, Optional bOrcamento As Boolean = True)
        'faz a limpeza de todos os componetes para um novo atendimento
        Try
            ' This must run before _strOrcamento is set to Nothing further down, or the quote
            ' number and date passed to AlteraStsOrcamento would already be gone. Its own Try
            ' means a failure only shows a message and the reset continues.
            If bOrcamento Then
                Try
                    If _strOrcamento.sNRO_ORCAMENTO IsNot Nothing Then
                        FuncoesClass.AlteraStsOrcamento(_sVenda, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, False, _sComanda, False, sUser)
                    End If

                Catch ex As Exception
                    MessageBox.Show(Me, ex.Message & vbNewLine & vbNewLine & _sVenda & " - " & Trim(NroVendaTextBox.Text) & " - " & _oData.CToST(DataLabel.Text), "Erro LimpaTela - AlteraStsOrcamento", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

            ' Only _bF6 depends on bLimpaTudo; every other field below is reset on every call.
            If bLimpaTudo Then Me._bF6 = False

            Me._drProd = Nothing
            Me._drPromocao = Nothing
            Me._bTroca = False
            ' These shared customer and dependant rows are cleared so the next sale starts with no
            ' customer attached.
            TorneRia.publica.oCliDataRow = Nothing
            TorneRia.publica.oDepDataRow = Nothing
            TorneRia.publica.oDepDepDataRow = Nothing
            TorneRia.publica.oDadosCli = New TorneRia.publica.DadosCliente
            ' _dgvBkp is the source that LimpaTotais restores from, so after this reset it
            ' restores from an empty grid.
            Me._dgvTroca = New DataGridView
            Me._dgvBkp = New DataGridView
            Me._dtReceita = New DataTable
            Me._dtF3 = New DataTable

            Me._bConfirmaPbm = False
            Me._bFixaPromo = False
            Me._bReceitaIde = False
            Me._bSobrepoeDescCli = False
            Me._strEntrega = Nothing
            Me._strItensOrc = Nothing
            Me._strItensRec = Nothing
            Me._strOrcamento = Nothing
            Me._strOrcPbm = Nothing
            Me._strRetornoDesc = Nothing
            Me._strPbmAut = Nothing
            Me._oMsg = New Auxiliares.FrmShowAlert

            Me.DemoLabel.Text = ""
            ' Text was just set to empty, so this always hides the label here.
            Me.DemoLabel.Visible = Not Me.DemoLabel.Text.Trim = String.Empty

            Me._sComanda = String.Empty

            Me.PerDescTextBox.Enabled = False
            Me.ValorTextBox.Enabled = False

            ' Clearing the rows raises RowsRemoved, which swaps the images as handled below.
            ProdutoDataGridView.Rows.Clear()
            DscVendedorLabel.Text = String.Empty
            NroVendaTextBox.Text = String.Empty
            VendedorTextBox.Text = String.Empty
            PromoLabel.Text = String.Empty
            PerDescTotTextBox.Text = "0,00"
            VlrDescTLabel.Text = String.Empty
            TotalQtdLabel.Text = String.Empty
            TotalVlrLabel.Text = String.Empty
            TotalPerDescLabel.Text = String.Empty
            TotalVlrDescLabel.Text = String.Empty
            TotalFinalLabel.Text = String.Empty
            ' Combines the company's billing date with the time read from the local command's
            ' connection, so the time is not taken from this machine's clock.
            DataLabel.Text = _oData.DToC(CDate(drEmpresa.Item("DTA_FATURAMENTO"))) & " " & _oData.DToHS(Conexao.Util.PegaData(_oComandoLocal.Connection))
            EntregaButton.ForeColor = Color.Black
            F10Button.ForeColor = Color.Black
            PbmButton.ForeColor = Color.Black
            TrocaButton.ForeColor = Color.Black
            EntregaButton.FlatStyle = Windows.Forms.FlatStyle.Standard
            F10Button.FlatStyle = Windows.Forms.FlatStyle.Standard
            PbmButton.FlatStyle = Windows.Forms.FlatStyle.Standard
            TrocaButton.FlatStyle = Windows.Forms.FlatStyle.Standard
            ItensLabel.Text = String.Empty
            LiquidoLabel.Text = String.Empty
            PbmLabel.Text = String.Empty

            ' The discount type comes from company configuration, and a blank value falls back to
            ' PorDepartamento. Non-numeric text makes CInt throw, and the outer handler then wraps
            ' that error.
            If drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
                _EnumTipoDesconto = CInt(drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim)
            Else
                _EnumTipoDesconto = TipoDesconto.PorDepartamento
            End If

            LimpaCamposProduto()
            _drVendedor = Nothing
            _bCalcTroca = False
            _dTroco = New Decimal
            _dtCheque = New DataTable
            _dtCartao = New DataTable
            _bExiste = False
            _bCartaoNovo = False
            _dtUsuario = New DataTable

        Catch ex As Exception
            ' A failure stops the reset at that step, so fields after it keep their old values.
            Throw New Exception("Erro LimpaTela" & vbNewLine & ex.Message)
        End Try
    End Sub
    'ATENÇÃO: Você pode alterar o que estiver aqui dentro, porém com enorme cuidado!
    Private Sub LimpaTotais()
        'Limpa os valores dos totais, para um novo desconto efetuado
        Try
            ' Totals are blanked and focus returns to the product box before the grid is rebuilt
            ' from _dgvBkp with the last argument False.
            PerDescTotTextBox.Text = String.Empty
            VlrDescTLabel.Text = String.Empty
            LiquidoLabel.Text = String.Empty
            ProdutoTextBox.Select()
            FuncoesClass.VoltaInfoProdutos(_dgvBkp, ProdutoDataGridView, False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTotais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' With an empty grid and no background, the handler loads the image file from the working
    ''' directory if it exists and puts the resource logo back. With rows present and a background
    ''' set, the background moves into LogoPictureBox. For example, adding the first item moves the
    ''' image to the logo box, and removing the last one reloads it from the file. The moved image
    ''' is not disposed because the logo box now holds it.
    ''' </summary>
    Private Sub ProdutoDataGridView_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles ProdutoDataGridView.RowsAdded
        If ProdutoDataGridView.Rows.Count = 0 AndAlso ProdutoDataGridView.BackgroundImage Is Nothing Then
            If IO.File.Exists("logo_atendimento_grid.jpg") Then
                ProdutoDataGridView.BackgroundImage = New Bitmap("logo_atendimento_grid.jpg")
            End If
            Dim oLogoAnt As Image = LogoPictureBox.Image
            LogoPictureBox.Image = My.Resources.LogoPictureBox_Image
            ' The old logo is disposed only after the control points to its replacement, so the
            ' control never shows a disposed image.
            If oLogoAnt IsNot Nothing Then oLogoAnt.Dispose()
        ElseIf ProdutoDataGridView.BackgroundImage IsNot Nothing Then
            Dim oFundo As Image = ProdutoDataGridView.BackgroundImage
            ProdutoDataGridView.BackgroundImage = Nothing
            Dim oLogoAnt As Image = LogoPictureBox.Image
            LogoPictureBox.Image = oFundo
            If oLogoAnt IsNot Nothing Then oLogoAnt.Dispose()
        End If
    End Sub

    Private Sub ProdutoDataGridView_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles ProdutoDataGridView.RowsRemoved
        ' The RowsAdded handler never reads its event args, so passing Nothing is harmless.
        ProdutoDataGridView_RowsAdded(sender, Nothing)
    End Sub
#End Region

End Class
