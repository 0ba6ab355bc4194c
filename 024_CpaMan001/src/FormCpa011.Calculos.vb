' Recalculates the amounts on a purchase order's note screen: each product line's net value and
' ICMS in the note grid, the note's net and grand totals, and the percentages kept in strNota.
' Amounts are read from text boxes that use dots for thousands and a comma for decimals. They are
' rewritten with a dot decimal so Val can parse them, then shown again through objAUX.FormatDec
' with ProPublicas.iCasasVlr places. Calcula depends on the bCalc and bMudou flags, which are set
' outside this file, and it clears them. Opening the Nota tab of a finalized order, after a
' permission check, refreshes the grid and calls CarregarValores. CNPJ looks up the supplier for
' the typed CPF/CNPJ and falls back to drPedido's values.
Imports System.Data.Odbc
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas
Imports Auxiliares.FormatVal
Imports Almevik
Imports System.Globalization.CultureInfo
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the grid's current cell. An edit to quantity received, discount or unit price
    ''' rebuilds LIQUIDO, and an edit to the TRIBUTACAO column rebuilds ICMS. Any change still
    ''' pending in bMudou afterwards is pushed through AtualizaGridNota.
    ''' </summary>
    Private Sub Calcula()
        Dim oText As New System.Windows.Forms.TextBox
        Dim iRow As Int32 = -1
        Dim iCol As Int32
        Dim dcValor As Decimal

        Dim sTribut As String = String.Empty


        Try
            iRow = Me.ProdutoNotaDataGridView.CurrentCell.RowIndex
            iCol = Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex

            dcValor = 0
            ' Edits to the LIQUIDO, ICMS, IPI and TRIBUTACAO columns never enter the LIQUIDO
            ' rebuild below.
            If Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.LIQUIDO _
                AndAlso Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.ICMS _
                AndAlso Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.IPI _
                AndAlso Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.TRIBUTACAO Then


                dcValor = CDec(Me.ProdutoNotaDataGridView.CurrentRow.Cells("LIQUIDO").Value)
                If (Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO OrElse Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO) AndAlso bCalc Then 'Quantidade
                    ' For example, RECEBIDO 10 and UNITARIO 4.50 give 45.00. DESCONTO is a
                    ' percentage, so a DESCONTO of 10 takes 4.50 off and leaves 40.50 in LIQUIDO.
                    dcValor = Me.ProdutoNotaDataGridView.Rows(iRow).Cells("RECEBIDO").Value * Me.ProdutoNotaDataGridView.Rows(iRow).Cells("UNITARIO").Value

                    If Me.ProdutoNotaDataGridView.Rows(iRow).Cells("DESCONTO").Value > 0 Then
                        dcValor -= (dcValor * Me.ProdutoNotaDataGridView.Rows(iRow).Cells("DESCONTO").Value) / 100

                        Me.ProdutoNotaDataGridView.Rows(iRow).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(CStr(dcValor), ProPublicas.iCasasVlr, True))
                    Else    'Desconto
                        Me.ProdutoNotaDataGridView.Rows(iRow).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(CStr(dcValor), ProPublicas.iCasasVlr, True))
                    End If  'Desconto

                    dcValor = 0
                    ' Clearing both flags stops the AtualizaGridNota step below from running for
                    ' this edit. A later call does not recompute LIQUIDO until bCalc is set again.
                    bCalc = False
                    bMudou = False
                End If  'Quantidade
            ElseIf Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO Then
                sTribut = CStr(ProPublicas.GetCodTab(CStr(Me.ProdutoNotaDataGridView.Rows(Me.ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("TRIBUTADO").Value), "TRIBUTACAO", "", Nothing))
                If sTribut <> "F" AndAlso sTribut <> "I" Then
                    ' ICMS is LIQUIDO times the TRIBUTACAO rate over 100, so 40.50 at 18 gives
                    ' 7.29. The result is formatted in a scratch text box and passed through Valor
                    ' before being stored as a Decimal.
                    oText.Text = CStr(objAUX.FormatDec(CStr(((Me.ProdutoNotaDataGridView.CurrentRow.Cells("LIQUIDO").Value * Me.ProdutoNotaDataGridView.Rows(iRow).Cells("TRIBUTACAO").Value) / 100)), ProPublicas.iCasasVlr, True))

                    Dim e As System.Windows.Forms.KeyPressEventArgs = Nothing
                    Valor(e, oText, True, ProPublicas.iCasasVlr)

                    Me.ProdutoNotaDataGridView.Rows(iRow).Cells("ICMS").Value = Convert.ToDecimal(oText.Text)
                End If

                bMudou = False

            ElseIf Me.ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO AndAlso _isNetValue Then
                dcValor = _auxLiquid
                _isNetValue = False
            End If


            ' Only edits not already consumed above reach this point, such as edits on ICMS, IPI
            ' or LIQUIDO, or on quantity columns while bCalc is off. The row is redrawn only while
            ' the grid is enabled.
            If bMudou Then
                iRow = -1

                iRow = Me.ProdutoNotaDataGridView.CurrentCell.RowIndex
                If Me.ProdutoNotaDataGridView.Enabled Then
                    AtualizaGridNota(iRow)
                End If
                bMudou = False
            End If

        Catch ex As Exception
            ' Any failure, such as a cell that cannot be multiplied, is only reported. Cells
            ' already written keep their new values.
            MessageBox.Show(ex.Message, "Erro Calcula", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Net is gross minus product discount minus repasse. Total is net minus general discount, plus
    ''' substitution, substituted, others, IPI and freight. For example, 1.000,00 minus 50,00 gives
    ''' 950,00 net, and adding 30,00 of freight gives 980,00 total.
    ''' </summary>
    Private Sub CalcLiquido()
        Dim dcValor As Decimal = 0

        Try
            ' The dots must be removed before the comma becomes a dot: 1.234,56 becomes 1234.56,
            ' which Val reads as one number.
            dcValor = Val(Me.VlrBrutoTextBox.Text.Replace(".", "").Replace(",", "."))
            dcValor -= Val(Me.VlrDescTextBox.Text.Replace(".", "").Replace(",", "."))
            dcValor -= Val(Me.VlrRepasseTextBox.Text.Replace(".", "").Replace(",", "."))

            Me.VlrLiquidoTextBox.Text = objAUX.FormatDec(dcValor, ProPublicas.iCasasVlr, True)
            Valor(Nothing, Me.VlrLiquidoTextBox, True, ProPublicas.iCasasVlr)

            ' The running total continues from the unrounded net value, not from the text just
            ' written.
            dcValor -= Val(Me.DescGeralTextBox.Text.Replace(".", "").Replace(",", "."))
            dcValor += Val(Me.VlrSubsTextBox.Text.Replace(".", "").Replace(",", "."))
            dcValor += Val(Me.SubstituidoTextBox.Text.Replace(".", "").Replace(",", "."))
            dcValor += Val(Me.VlrOutrosTextBox.Text.Replace(".", "").Replace(",", "."))
            dcValor += Val(Me.VlrIPITextBox.Text.Replace(".", "").Replace(",", "."))
            dcValor += Val(Me.FreteNotaTextBox.Text.Replace(".", "").Replace(",", "."))

            Me.VlrTotalLabel.Text = objAUX.FormatDec(dcValor, ProPublicas.iCasasVlr, True)
            Valor(Nothing, Me.VlrTotalLabel.Text, 15, ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CalcLiquido", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>Whether the note's products (dtNotaProd, read when a finalized order loads) hold any line.</summary>
    Private Function ExisteTb(ByVal sTabela As String) As Boolean
        Return dtNotaProd IsNot Nothing AndAlso dtNotaProd.Rows.Count > 0
    End Function

    Private Sub CpaTabControl_Selected(sender As Object, e As TabControlEventArgs) Handles CpaTabControl.Selected
        Try


            If StatusLabel.Text = "FINALIZADO" AndAlso CpaTabControl.SelectedTab.Text = "Nota" Then
                If ExisteTb("NotaPro") Then
                    ' The module permission is checked for the current user and store over the SQL
                    ' Server connection behind oComando. Without it, the user is sent back to the
                    ' Pedido tab.
                    If Conexao.Permissao.Autoriza_Modulo_Funcao(463, ProPublicas.sUser, ProPublicas.sCodLoja, CType(Me.oComando.Connection, SqlClient.SqlConnection), False, "", False) Then


                        If dtNotaProd Is Nothing Then
                            MessageBox.Show(Me, "A Nota Não Foi Localizada.Por Favor Entre em Contato com seu Suporte.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Me.CpaTabControl.SelectedTab = Me.PedidoTabPage
                        Else
                            If Me.ProdutoNotaDataGridView.Rows.Count < 0 Then
                                CpaTabControl.SelectedTab.Name = "Pedido"
                                Exit Sub
                            End If
                            ' The grid is refreshed starting at row 0 and focus moves to the
                            ' product description before the header amounts are copied into
                            ' strNota.
                            AtualizaGridNota(0)
                            DscProdutoTextBox.Select()
                            DscProdutoTextBox.SelectAll()

                            CarregarValores()
                        End If

                    Else
                        MessageBox.Show(Me, "Usuário Sem Permissão Para Alteração de Nota!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.CpaTabControl.SelectedTab = Me.PedidoTabPage
                    End If

                End If

            ElseIf CpaTabControl.SelectedTab.Text = "Nota" Then
                ' An order whose status label is not FINALIZADO cannot stay on the Nota tab.
                MessageBox.Show("O Pedido Não Foi Finalizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.CpaTabControl.SelectedTab = Me.PedidoTabPage
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CpaTabControl_Selected", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the note's header amounts from the screen into strNota, using the same separator
    ''' handling as CalcLiquido. It then derives three percentages rounded to 2 places, each only
    ''' when its own amount is positive and otherwise 0.
    ''' </summary>
    Private Sub CarregarValores()
        Try
            strNota.dBruto = CDec(Val(Me.VlrBrutoTextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dDescPro = CDec(Val(Me.VlrDescTextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dRepasse = CDec(Val(Me.VlrRepasseTextBox.Text.Replace(".", "").Replace(",", ".")))

            strNota.dLiquido = CDec(Val(Me.VlrLiquidoTextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dDescGeral = CDec(Val(Me.DescGeralTextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dSubstituicao = CDec(Val(Me.VlrSubsTextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dOutros = CDec(Val(Me.VlrOutrosTextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dIpi = CDec(Val(Me.IPITextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dFrete = CDec(Val(Me.FreteNotaTextBox.Text.Replace(".", "").Replace(",", ".")))
            strNota.dBaseIcms = CDec(Val(Me.RetidoTextBox.Text.Replace(".", "").Replace(",", ".")))

            strNota.dTotal = CDec(Val(Me.VlrTotalLabel.Text.Replace(".", "").Replace(",", ".")))

            If Val(Me.VlrDescTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                strNota.dPercGeral = Val(Me.VlrDescTextBox.Text.Replace(".", "").Replace(",", "."))
                ' This is the discount as a percentage of gross: 50,00 off 1.000,00 gives 5.00.
                strNota.dPercGeral = CDec(objAUX.FormatDec((strNota.dPercGeral * 100) / strNota.dBruto, 2, True))
            Else
                strNota.dPercGeral = 0
            End If


            If Val(Me.VlrSubsTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                strNota.dPerSubs = CDec(Val(Me.VlrLiquidoTextBox.Text.Replace(".", "").Replace(",", ".")))
                ' This is the substitution as a percentage of the net value: 19,00 on 950,00 gives
                ' 2.00.
                strNota.dPerSubs = objAUX.FormatDec(((Val(Me.VlrSubsTextBox.Text.Replace(".", "").Replace(",", ".")) * 100) / CDbl(strNota.dPerSubs)), 2, True)
            Else
                strNota.dPerSubs = 0
            End If


            If Val(Me.VlrRepasseTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                strNota.dPerRepasse = CDec(Val(Me.VlrTotalLabel.Text.Replace(".", "").Replace(",", ".")))
                ' Repasse is measured against the grand total label, not against gross: 49,00 on
                ' 980,00 gives 5.00.
                strNota.dPerRepasse = objAUX.FormatDec((Val(Me.VlrRepasseTextBox.Text.Replace(".", "").Replace(",", ".")) * 100) / CDbl(strNota.dPerRepasse), 2, True)
            Else
                strNota.dPerRepasse = 0
            End If

            With strNota
                ' bDados is true when any listed amount is non-zero. dBaseIcms, dTotal and the
                ' three percentages do not count toward it.
                .bDados = .dBruto <> Decimal.Zero OrElse .dDescPro <> Decimal.Zero OrElse .dRepasse <> Decimal.Zero _
                     OrElse .dLiquido <> Decimal.Zero OrElse .dDescGeral <> Decimal.Zero OrElse .dSubstituicao <> Decimal.Zero _
                     OrElse .dOutros <> Decimal.Zero OrElse .dIpi <> Decimal.Zero OrElse .dLiquido <> Decimal.Zero OrElse .dFrete <> Decimal.Zero
            End With


            If strNota.dOutros > 0 Then
                ' A positive dOutros is written back in the standard value format.
                Me.VlrOutrosTextBox.Text = objAUX.FormatDec(strNota.dOutros, ProPublicas.iCasasVlr, True)
                Valor(Nothing, Me.OutrosTextBox, True, ProPublicas.iCasasVlr)

            End If

            If strNota.dSubstituicao > 0 AndAlso Val(Me.VlrSubsTextBox.Text.Replace(".", "").Replace(",", ".")) = 0 Then
                Me.VlrSubsTextBox.Text = objAUX.FormatDec(strNota.dSubstituicao, ProPublicas.iCasasVlr, True)
                Valor(Nothing, Me.SubstituicaoTextBox, True, ProPublicas.iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregarValores", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the typed CPF/CNPJ and loads the matching supplier's trade name and state
    ''' registration. If the user declines an invalid number, or no supplier matches, the order's
    ''' own values from drPedido are put back.
    ''' </summary>
    Private Sub CNPJ()
        Dim dt As New DataTable

        Try
            If Not objAUX.ValidCGCPF(Me.CnpjTextBox.Text) Then
                ' No is the default button, so pressing Enter restores the order's values.
                ' Choosing Yes keeps the invalid number and still queries it.
                If MessageBox.Show("CPF/CNPJ Inválido! Confirma", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Me.CnpjTextBox.Text = Me.drPedido.Item("CNPJCPF").ToString
                    Me.FabricanteTextBox.Text = Me.drPedido.Item("DSC_FANTASIA").ToString
                    Me.InscricaoTextBox.Text = Me.drPedido.Item("INSCRICAO_ESTADUAL").ToString
                    Exit Sub
                End If
            End If

            Me.oComando.CommandText = CommandManutencao.Fabricante(False)
            With Me.oComando.Parameters
                .Clear()
                ' The lookup uses the number as typed, trimmed, with any punctuation left in
                ' place.
                .AddWithValue("@CNPJCPF", Me.CnpjTextBox.Text.Trim)
            End With
            dt = New DataTable()

            ' When GenericReadSql returns False, the fields are left as the user typed them. When
            ' several suppliers match, only the first row is used.
            If Me._adoSql.GenericReadSql(dt, Me.oComando, "Fabricante", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    Me.FabricanteTextBox.Text = String.Empty
                    Me.InscricaoTextBox.Text = String.Empty
                    Me.drFabricante = dt.Rows(0)

                    Me.FabricanteTextBox.Text = Me.drFabricante.Item("DSC_FANTASIA").ToString
                    Me.InscricaoTextBox.Text = Me.drFabricante.Item("INSCRICAO_ESTADUAL").ToString
                Else
                    MessageBox.Show("CPF/CNPJ Não Cadastrado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' drFabricante is cleared so that no earlier lookup stays attached to the
                    ' restored order number.
                    Me.drFabricante = Nothing
                    Me.CnpjTextBox.Text = Me.drPedido.Item("CNPJCPF").ToString
                    Me.FabricanteTextBox.Text = Me.drPedido.Item("DSC_FANTASIA").ToString
                    Me.InscricaoTextBox.Text = Me.drPedido.Item("INSCRICAO_ESTADUAL").ToString
                    Me.CnpjTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CNPJ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
