' Form code for receiving goods from a supplier: it resets the entry fields, resolves the supplier
' typed by the user, and moves product values between the product grid and two modal dialogs.
' PesquisaFabricante sets _drFabricante, _sCodFab, _drIcmsEnt and possibly _bValores, and later
' steps read this shared state: Preco opens the values dialog only once _bValores is True, and
' PreencheDados reads _drFabricante when a product has several lots. PreencheDados expects
' _drProduto to be loaded beforehand and sets it to Nothing when it finishes, so each product must
' be looked up again before the next fill.
Imports System.Windows.Forms
Imports Conexao

Imports ClassComando

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Resets every product entry field to a formatted zero: money fields use iCasasVlr decimal
    ''' places and quantity fields use iCasasQtd. Any error is rethrown with the method name
    ''' prefixed, so the caller must handle it.
    ''' </summary>
    Private Sub LimpaDadosProd()
        Try
            Me.TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.ValorLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.BaseTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.PercTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.IpiTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.OutrosTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.IsentoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.SubstituicaoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.EstoqueLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasQtd, True)
            ' The packaging count is formatted with zero decimal places, unlike the other value
            ' and quantity fields.
            Me.EmbalagemLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0", 0, True)
            Me.RecebidoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasQtd, True)
            Me.ProdutoTextBox.Text = String.Empty

        Catch mEx As Exception
            Throw New Exception("Erro LimpaDadosProd" & vbNewLine & mEx.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Unlike LimpaDadosProd, this leaves the totals and the product fields alone, formats the
    ''' percentage with a fixed 2 decimals and also resets the item counter. Errors are shown in a
    ''' message box instead of being rethrown.
    ''' </summary>
    Private Sub LimpaInfo()
        Try
            Me.BaseTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.PercTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", 2, True)
            Me.IpiTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.OutrosTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.IsentoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.SubstituicaoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasVlr, True)
            Me.ItensLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0", Almevik.ProPublicas.iCasasQtd, True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaInfo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#Region "Rotinas de Pesquisa"

    ''' <summary>
    ''' Returns True only when a supplier row ends up in _drFabricante. Every not-found path clears
    ''' the supplier text box and puts the focus back on it.
    ''' </summary>
    Private Function PesquisaFabricante() As Boolean
        Dim dtResultado As New DataTable
        Dim bFechar As Boolean = False

        Try
            PesquisaFabricante = False
            ' If the cached supplier's DSC_FANTASIA still equals the trimmed text, the method
            ' returns True without querying again, so _sCodFab and _drIcmsEnt from the earlier
            ' lookup stay in place.
            If Not Me._drFabricante Is Nothing AndAlso Me._drFabricante("DSC_FANTASIA") = Me.FabricanteTextBox.Text.Trim Then
                PesquisaFabricante = True
                Exit Function
            End If

            ' This is cleared before a new supplier is looked up, so an earlier supplier's entry
            ' rate is never left behind after this method runs.
            Me._drIcmsEnt = Nothing

            ' When VerificaPesquisa rejects the text, nothing is queried and the method returns
            ' False, with only the ICMS row cleared.
            If VerificaPesquisa(Trim(Me.FabricanteTextBox.Text)) = True Then

                Me._oComando.CommandText = Almevik.StringConexao.Fabricante(Trim(Me.FabricanteTextBox.Text), "S", "", False, False, False)
                Me._oComando.Parameters.Clear()

                dtResultado = New DataTable
                If _oAdo.GenericReadSql(dtResultado, _oComando, "Fabricante", Nothing, True) Then
                    If dtResultado.Rows.Count > 0 Then
                        If dtResultado.Rows.Count > 1 Then
                            Me._drFabricante = Me._oBrowser.BrowseTable(dtResultado, "Fabricante", "F", False, False, False, True, True, False, False)
                        ElseIf dtResultado.Rows.Count = 1 Then
                            Me._drFabricante = dtResultado.Rows(0)
                        Else
                            MessageBox.Show(Me, "Fabricante Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Me._drFabricante = Nothing
                            Me.FabricanteTextBox.Text = String.Empty
                            Me.FabricanteTextBox.Select()
                        End If
                    Else
                        MessageBox.Show(Me, "Fabricante Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Me._drFabricante = Nothing
                        Me.FabricanteTextBox.Text = String.Empty
                        Me.FabricanteTextBox.Select()
                    End If
                Else
                    MessageBox.Show(Me, "Fabricante Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Me._drFabricante = Nothing
                    Me.FabricanteTextBox.Text = String.Empty
                    Me.FabricanteTextBox.Select()
                End If

                If Not Me._drFabricante Is Nothing Then
                    PesquisaFabricante = True
                    Me._sCodFab = Me._drFabricante("COD_FABRICANTE").ToString.Trim

                    ' The rate lookup runs only when the supplier's state differs from the
                    ' company's state, compared trimmed and case-insensitively. It is skipped
                    ' entirely when no company row is loaded.
                    If Not Auxiliares.Publicas.drEmpresa Is Nothing AndAlso Trim(Me._drFabricante("UF").ToString.ToUpper) <> Trim(Auxiliares.Publicas.drEmpresa.Item("UF").ToString.ToUpper) Then
                        Me._oComando.CommandText = Almevik.StringConexao.Inter_Estadual
                        With Me._oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                            ' Asks for the entry-direction ("E") interstate rate for the
                            ' supplier's state, and only the first returned row is kept.
                            .AddWithValue("@FLAGINTERESTADUAL", "E")
                            .AddWithValue("@CODINTERESTADUAL", Trim(Me._drFabricante("UF").ToString))
                        End With
                        dtResultado = New DataTable
                        If _oAdo.GenericReadSql(dtResultado, _oComando, "ICMS", Nothing, True) Then
                            If dtResultado.Rows.Count > 0 Then
                                Me._drIcmsEnt = dtResultado.Rows(0)
                            End If
                        End If

                        ' Example: supplier state SP and company state MG. If no rate row is
                        ' found, the warning says the product's own rate will be used. If a row is
                        ' found whose PER_ALIQUOTA is zero, bFechar keeps its initial False and no
                        ' warning appears.
                        If Not Me._drIcmsEnt Is Nothing AndAlso Me._drIcmsEnt("PER_ALIQUOTA") > 0 Then
                            bFechar = False
                        ElseIf Me._drIcmsEnt Is Nothing Then
                            bFechar = True
                        End If

                        If bFechar = True Then
                            MessageBox.Show(Me, "ICMS de Entrada Para " & Me._drFabricante("UF").ToString & " Não Cadastrada." & vbNewLine & "Sistema Utilizará Aliquota Cadastrada do Produto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If

                    End If

                    ' The question is asked only while _bValores is False. Once the user answers
                    ' Yes, the flag stays True for later lookups because nothing here resets it,
                    ' and Preco then opens the values dialog.
                    If Me._bValores = False Then
                        If MessageBox.Show(Me, "Informa Valores de Cadastro ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            Me._bValores = True
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("VerificaFabricante" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Edits the prices of the current grid row in FormValores. The ten columns are copied into
    ''' _strValores, the dialog is shown modally, and the edited values are written back only when
    ''' the dialog was not exited with _bSair.
    ''' </summary>
    Private Sub Preco()
        Dim iRow As Int32 = -1
        Try

            If Me._bValores = True AndAlso Me.ProdutosDataGridView.RowCount > 0 Then
                Me._strValores = Nothing
                ' Disposes of any earlier dialog instance so that each call works with a fresh
                ' form.
                If Not Me._frmValores Is Nothing Then Me._frmValores.Dispose()
                Me._frmValores = New FormValores

                iRow = Me.ProdutosDataGridView.CurrentRow.Index

                If iRow >= 0 Then
                    With Me.ProdutosDataGridView.Rows(iRow)
                        Me._strValores.sCodProduto = .Cells("CODIGO").Value
                        Me._strValores.dCompra = .Cells("COMPRA").Value
                        Me._strValores.dDesconto = .Cells("DESCONTO").Value
                        Me._strValores.dEmbalagem = .Cells("EMBALAGEM").Value
                        Me._strValores.dMargem = .Cells("MARGEM").Value
                        Me._strValores.dRecebido = .Cells("RECEBIDO").Value
                        Me._strValores.dUnitario = .Cells("UNITARIO").Value
                        Me._strValores.dVenda = .Cells("VENDA").Value
                        Me._strValores.sFlgMargem = .Cells("FIXA").Value
                        Me._strValores.dConversor = .Cells("CONVERSOR").Value

                        Me._frmValores.ProdutoLabel.Text = .Cells("CODIGO").Value & "-" & .Cells("DESCRICAO").Value

                        ' The structure is handed to the dialog and read back after it closes. The
                        ' read-back happens even on exit, but the grid cells change only inside
                        ' the If below.
                        Me._frmValores._strValores = Me._strValores
                        Me._frmValores.ShowDialog(Me)
                        Me._strValores = Me._frmValores._strValores
                        If Me._frmValores._bSair = False Then
                            .Cells("COMPRA").Value = Me._strValores.dCompra
                            .Cells("DESCONTO").Value = Me._strValores.dDesconto
                            .Cells("EMBALAGEM").Value = Me._strValores.dEmbalagem
                            .Cells("MARGEM").Value = Me._strValores.dMargem
                            .Cells("RECEBIDO").Value = Me._strValores.dRecebido
                            .Cells("UNITARIO").Value = Me._strValores.dUnitario
                            .Cells("VENDA").Value = Me._strValores.dVenda
                            .Cells("FIXA").Value = Me._strValores.sFlgMargem
                            ' ALTERACAD takes the dialog's sAltera flag, which is not one of the
                            ' columns read into the dialog.
                            .Cells("ALTERACAD").Value = Me._strValores.sAltera
                            Me._bMudou = True
                            ' Making UNITARIO the current cell before Calcula_Digitado runs means
                            ' the recalculation sees the unit-price cell as current.
                            Me.ProdutosDataGridView.CurrentCell = .Cells("UNITARIO")
                            Me.Calcula_Digitado()
                        End If

                    End With
                End If

            End If


        Catch ex As Exception
            Throw New Exception("Preco -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid from _drProduto. When bDados is True, the margin, purchase, sale and
    ''' packaging values from the dialog are first copied into the product row, and the change flag,
    ''' discount and unit price go to PreencherGrid. Otherwise "N" and zeros are passed.
    ''' </summary>
    Private Sub PreencheDados(ByVal bDados As Boolean, ByVal strDados As ClassComando.ValorCadastro)
        ' dQtd, iLinha and iColuna start at zero and are read only after PreencherGrid, so the lot
        ' dialog opens only if the fill leaves dQtd above zero.
        Dim dQtd As Decimal = 0I, iLinha As Integer, iColuna As Integer

        Try

            ' The grid is enabled only for the duration of the fill and is disabled again
            ' afterwards.
            Me.ProdutosDataGridView.Enabled = True
            If bDados = True Then

                Me._drProduto("PER_MARGEM") = strDados.dMargem
                Me._drProduto("VALOR_COMPRA") = strDados.dCompra
                Me._drProduto("VALOR_VENDA") = strDados.dVenda
                Me._drProduto("QTA_EMBALAGEM") = strDados.dEmbalagem

                ' The second argument is True only when _bVal is True and _sQtd is "S".
                Me.PreencherGrid(dQtd, Me._bVal = True AndAlso Me._sQtd = "S", strDados.sAltera, strDados.dDesconto, strDados.dUnitario, iLinha, iColuna)
            Else
                Me.PreencherGrid(dQtd, Me._bVal = True AndAlso Me._sQtd = "S", "N", 0, 0, iLinha, iColuna)
            End If
            Me.ProdutosDataGridView.Enabled = False

            Me.ProdutosDataGridView.Enabled = False
            ' Lot and expiry capture runs when the expiry check box is ticked or the product's
            ' FLAG_CONTROLE is "S". The same flag marks the lot form as psychotropic.
            If Me.VencimentoCheckBox.Checked = True OrElse Me._drProduto("FLAG_CONTROLE").ToString.ToUpper = "S" Then

                If dQtd > 0 Then

                    If Not Me._oVenc Is Nothing Then Me._oVenc.Dispose()
                    Me._oVenc = New Almevik.FormPrVcto

                    Me._oVenc.bPsicotropico = (Me._drProduto("FLAG_CONTROLE").ToString.ToUpper = "S")

                    Me._oVenc.sCodProd = Me._drProduto("COD_PRODUTO")
                    Me._oVenc._iPosicao = iColuna
                    Me._oVenc.dQtd = dQtd
                    Me._oVenc.dsLote = Me._dsLote
                    Me._oVenc.ShowDialog(Me)
                    ' With more than one lot, the product row is reloaded through PsqProduto using
                    ' the grid code and the supplier code, which requires _drFabricante to be set,
                    ' and the lots are then spread over the grid. With exactly one lot, it is
                    ' added directly and its code is written into column index 21 of that row.
                    If Me._oVenc.dtLote.Rows.Count > 0 Then
                        If Me._oVenc.dtLote.Rows.Count > 1 Then
                            Almevik.ProPublicas.PsqProduto(Trim(Me.ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value), Me._drFabricante.Item("COD_FABRICANTE"), "A", Me._oComando, Me._drProduto, Me._sCodLoja, 1, False, False, "P", False, False)
                            Me.PreencheGridLote(Me._oVenc.dtLote, iLinha, Me._drProduto)
                        Else
                            Me.AdicionarLote(Me._oVenc.dtLote, False, Me.ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value, False, False, iColuna, "")
                            Me.ProdutosDataGridView.Rows(iLinha).Cells(21).Value = Me._oVenc.dtLote.Rows(0).Item("LOTE").ToString
                        End If
                    End If

                End If
            End If

            ' The received-quantity box is reset for the next entry.
            Me.RecebidoTextBox.Text = Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec("0,000", Almevik.ProPublicas.iCasasQtd, True))
            Me.ProdutoTextBox.Text = String.Empty

            ' Clearing the product row means a new product lookup must fill _drProduto before this
            ' method is called again.
            Me._drProduto = Nothing

            Me.ProdutoTextBox.Select()

        Catch ex As Exception
            Throw New Exception("Erro PreencheDados" & vbNewLine & ex.Message)
        End Try
    End Sub

End Class
