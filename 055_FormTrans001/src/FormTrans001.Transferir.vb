' Handles key and selection events on a stock transfer form whose product grid lists quantities
' for an origin and a destination store. Up, Down and Enter in the transfer box move through the
' grid via NavegaGrid. The TransferirTextBox handlers record the box's value in _dAnterior and
' reformat it to iCasasQtd decimal places. A change of grid row calls PreencheTabPage for the
' store picked by PegaLoja, then PreenchePrimeiro for that row. Every method catches its own
' exceptions and shows them in an error message box instead of letting them propagate.
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

#Region "Enumeradores"

    ''' <ano>2016</ano>
    Structure StrRelatorio
        Dim sDias As String
        Dim sDscLoja As String
        Dim sDscPrd As String
        Dim sDtCompra As String
        Dim sDtVenda As String
        Dim dQtdEst As Decimal
        Dim dQtdPend As Decimal
        Dim dQtdDem As Decimal
        Dim dQtdExc As Decimal
        Dim dQtdTrans As Decimal
    End Structure

    ''' <summary>
    ''' Members run contiguously from 0 to 47 as column positions, so inserting or reordering a
    ''' member shifts every later index.
    ''' </summary>
    Enum ColunasGrid
        'visiveis
        '...LojaOr
        CODIGO = 0
        DESCRICAO = 1
        ESTOQUELOJAOR = 2
        PENDENTELOJAOR = 3
        ESTOQUEMINIMOLOJAOR = 4
        DEMANDAINFORMADALOJAOR = 5
        DEMANDACALCULADALOJAOR = 6
        DEMANDAINFORMADADIALOJAOR = 7
        DEMANDACALCULADADIALOJAOR = 8
        ULTIMACOMPRALOJAOR = 9
        ULTIMAVENDALOJAOR = 10
        PMULOJAOR = 11
        EMBALAGEMLOJAOR = 12
        COMPRALOJAOR = 13
        QTD_PEDIDO = 14
        LOJAOR = 15
        '...LojaDest
        EXCESSOLOJADEST = 16
        UNITARIOLOJADEST = 17
        COMPRALOJADEST = 18
        TOTAL = 19
        LINHA = 20
        FABRICANTE = 21
        TRIBUTACAOLOJADEST = 22
        ATRIBUTO1 = 23
        ATRIBUTO2 = 24
        ABCQTDLOJADEST = 25
        ABCVLRLOJADEST = 26
        RANKINGQTDLOJADEST = 27
        RANKINGVLRLOJADEST = 28
        VALORCOMPRALOJADEST = 29
        VALORVENDALOJADEST = 30
        TRIBUTADO = 31
        SEQ = 32
        FALTAS = 33
        PMULOJADEST = 34
        '...fim dos visiveis
        Sel = 35
        DEMANDAINFORMADALOJADEST = 36
        DEMANDACALCULADALOJADEST = 37
        DEMANDAINFORMADADIALOJADEST = 38
        DEMANDACALCULADADIALOJADEST = 39
        LOJADEST = 40
        ESTOQUELOJADEST = 41
        PENDENTELOJADEST = 42
        MARGEMLOJADEST = 43
        EMBALAGEMLOJADEST = 44
        ESTOQUEMINIMOLOJADEST = 45
        ULTIMACOMPRALOJADEST = 46
        ULTIMAVENDALOJADEST = 47
    End Enum

    ''' <ano>2016 e 2021</ano>
    Private Sub Transferir(ByRef txtTrans As TextBox, ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim ex As Exception

        Try

            ' Up passes "A" and Down or Enter passes "P" to NavegaGrid, along with the box by
            ' reference; all other keys are ignored.
            Select Case e.KeyValue

                Case System.Windows.Forms.Keys.Up

                    NavegaGrid(sender, "A", txtTrans)

                Case System.Windows.Forms.Keys.Down, Windows.Forms.Keys.Enter

                    NavegaGrid(sender, "P", txtTrans)

            End Select


        Catch ex

            MessageBox.Show(Me, ex.Message, "Erro Transferir", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <ano>2021</ano>
    Private Sub TransferirTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TransferirTextBox.KeyPress
        Dim ex As Exception

        Try

            ' An empty box is set to "0" so that Convert.ToDecimal below does not throw on empty
            ' text.
            If TransferirTextBox.Text = String.Empty Then
                TransferirTextBox.Text = 0
            End If

            ' KeyPress fires before the typed character reaches Text, so _dAnterior holds the
            ' value as it was before this keystroke.
            _dAnterior = Convert.ToDecimal(TransferirTextBox.Text)
            objAUX.FormatDec(sender.text, iCasasQtd, True)

        Catch ex

            MessageBox.Show(Me, ex.Message, "Erro TransferirTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <ano>2021</ano>
    Private Sub LojaTabControl_VisibleChanged(sender As Object, e As EventArgs) Handles LojaTabControl.VisibleChanged
        Dim ex As Exception

        Try

            Dim sNome As String = LojaTabControl.SelectedTab.Name
            ' The tab name must have at least eleven leading characters followed by only the store
            ' code; a name of eleven prefix characters plus "12" gives store 12. A shorter name or
            ' a non-numeric suffix throws and reaches the message box.
            sNome = sNome.Substring(11)

            _iLojaSel = Convert.ToInt32(sNome)

        Catch ex

            MessageBox.Show(Me, ex.Message, "Erro LojaTabControl_VisibleChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <ano>2016 e 2021</ano>
    Private Sub ProdutosDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ProdutosDataGridView.SelectionChanged

        Dim iLinha As Integer = 0
        Dim iCodLoja As Integer = -1
        Dim sDscLoja As String = String.Empty
        Dim ex As Exception

        Try
            ' Leaves with no rows, a disabled grid, or a row whose CODIGO cell is still unset.
            If ProdutosDataGridView.Rows.Count = 0 Then Exit Sub
            If ProdutosDataGridView.Enabled = False Then Exit Sub
            ' Mono raises SelectionChanged inside Rows.Add before the row's values are set.
            If ProdutosDataGridView.CurrentRow.Cells("CODIGO").Value Is Nothing Then Exit Sub

            iLinha = ProdutosDataGridView.CurrentRow.Index

            ' With at most one table in _dsLoja the per-store tab fill is skipped entirely.
            If _dsLoja.Tables.Count > 1 Then

                PegaLoja(iCodLoja)

                ' iCodLoja starts at -1, so the tab page is filled only when PegaLoja sets it to a
                ' positive code.
                If iCodLoja > 0 Then
                    PreencheTabPage(iLinha, iCodLoja, True)
                End If

            End If

            ' Runs for every accepted row change, whether or not a store tab was filled.
            PreenchePrimeiro(iLinha, True)

        Catch ex
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub TransferirTextBox_Validated(sender As Object, e As EventArgs) Handles TransferirTextBox.Validated

        Dim ex As Exception

        Try

            ' Whenever focus leaves the box, its text is rewritten to iCasasQtd decimal places.
            TransferirTextBox.Text = objAUX.FormatDec(TransferirTextBox.Text, iCasasQtd, True)

        Catch ex

            MessageBox.Show(Me, ex.Message, "Erro ValidaCasas_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

End Class
