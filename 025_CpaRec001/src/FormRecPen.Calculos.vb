' Handles the calculations and fiscal-record setup for a goods-receipt form whose product grid
' holds each item's quantities, prices and taxes. CadastraFiscalLocal runs ClassComando queries
' through the shared _oComando and _oAdo to find the classification, PIS, COFINS, tax situation
' and fiscal operation records, and inserts the ones that are missing. Calcula and
' Calcula_Digitado recompute line net values and shortages and rebuild the typed total in
' _dDigitado and _dItens. They then refresh DigitadoLabel and DifLabel against LiquidoLabel and
' call AtualizaGrid. CalculaOutros spreads the note's other expenses and freight across the rows,
' CalculaBaseICMS adds ICMS totals into the caller's variables, and CNPJ checks the document
' number before moving focus.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports AlmeVik

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes sure every fiscal record the item needs exists, creating the missing ones in order:
    ''' classification, PIS, COFINS, then the operation. The return value starts False and is
    ''' overwritten by each insert that runs, so it reflects only the last insert executed, or False
    ''' if nothing was inserted. Any failure is rethrown with an "Erro CadastraFiscalLocal" prefix.
    ''' </summary>
    Private Function CadastraFiscalLocal(ByVal sNcm As String,
                                         ByVal sCodPis As String,
                                         ByVal sCodCofins As String,
                                         ByVal sCpf As String,
                                         ByVal sCfop As String,
                                         ByVal sTrib As String,
                                         ByVal sSit As String,
                                         ByVal dPis As Decimal,
                                         ByVal dCofins As Decimal,
                                         ByVal dTrib As Decimal,
                                         ByVal dIpi As Decimal)
        Dim oTable As New DataTable
        Dim sCodClassif As String = String.Empty.ToCharArray

        Try
            CadastraFiscalLocal = False

            ' When a classification already exists for the trimmed NCM, its code is reused and
            ' nothing is inserted.
            _oComando.CommandText = ClassComando.Classificacao(sNcm.Trim)
            If _oAdo.GenericReadSql(oTable, _oComando, "NCM") AndAlso _
                oTable.Rows.Count > 0 Then
                sCodClassif = oTable.Rows(0).Item("COD_CLASSIFICACAO").ToString.Trim
            Else
                ' Otherwise the code comes from the query held in StringConexao.CodClassfis and is
                ' inserted together with the NCM. If that query also returns no row, sCodClassif
                ' stays empty and the operation step further down is skipped.
                _oComando.CommandText = Almevik.StringConexao.CodClassfis
                If _oAdo.GenericReadSql(oTable, _oComando, "NCM") AndAlso _
                    oTable.Rows.Count > 0 Then
                    sCodClassif = oTable.Rows(0).Item("CODIGO").ToString

                    _oComando.CommandText = ClassComando.InsertClassificacao(sCodClassif, sNcm.Trim)
                    CadastraFiscalLocal = _oAdo.GenericExecSqlNonQuery(_oComando)
                End If
            End If

            ' PIS is checked only when a code is given. A failed read is treated the same as "not
            ' found", so the code is inserted with rate dPis. The same "E" flag is used for both
            ' the lookup and the insert.
            If sCodPis <> String.Empty Then
                oTable = New DataTable
                _oComando.CommandText = ClassComando.Pis(sCodPis, "E")
                If Not _oAdo.GenericReadSql(oTable, _oComando, "PIS") OrElse _
                    oTable.Rows.Count = 0 Then
                    _oComando.CommandText = ClassComando.InsertPis(sCodPis, dPis, "E")
                    CadastraFiscalLocal = _oAdo.GenericExecSqlNonQuery(_oComando)
                End If
            End If

            ' COFINS follows the same pattern as PIS, using dCofins as the rate.
            If sCodCofins <> String.Empty Then
                oTable = New DataTable
                _oComando.CommandText = ClassComando.Cofins(sCodCofins, "E")
                If Not _oAdo.GenericReadSql(oTable, _oComando, "COFINS") OrElse _
                    oTable.Rows.Count = 0 Then
                    _oComando.CommandText = ClassComando.InsertCofins(sCodCofins, dCofins, "E")
                    CadastraFiscalLocal = _oAdo.GenericExecSqlNonQuery(_oComando)
                End If
            End If

            oTable = New DataTable
            ' Appending String.Empty turns a Nothing argument into an empty string so that Trim
            ' cannot fail.
            sSit = (sSit & String.Empty).Trim
            _oComando.CommandText = ClassComando.Situacao(sSit)
            ' Unlike the other records, a tax situation is never created here. An unknown CST
            ' aborts the whole method, and the operation insert is never reached.
            If Not _oAdo.GenericReadSql(oTable, _oComando, "CST") OrElse _
                oTable.Rows.Count < 1 Then
                Throw New System.Exception("Situação Tributária [" & sSit & "] não Localizada !")
            End If

            oTable = New DataTable

            ' The automatic fiscal operation is created only when the store code, classification,
            ' CPF, NCM and CFOP are all non-empty.
            If ProPublicas.sCodLoja <> String.Empty AndAlso _
                sCodClassif <> String.Empty AndAlso _
                sCpf <> String.Empty AndAlso _
                sNcm <> String.Empty AndAlso _
                sCfop <> String.Empty Then

                ' Inclui Operação Fiscal Automática
                _oComando.CommandText = ClassComando.Operacao(ProPublicas.sCodLoja, sCpf, "E", "B", sCodClassif, "D")

                ' The lookup keys on store, CPF and classification; the insert runs only when no
                ' matching operation is found or the read fails.
                If Not _oAdo.GenericReadSql(oTable, _oComando, "Operacao") OrElse _
                    oTable.Rows.Count = 0 Then
                    _oComando.CommandText = ClassComando.InserirOperacao(sCodClassif,
                                                                         sCfop,
                                                                         sTrib,
                                                                         sSit,
                                                                         dTrib,
                                                                         sCpf,
                                                                         dIpi,
                                                                         sCodPis,
                                                                         sCodCofins,
                                                                         ProPublicas.sCodLoja)
                    CadastraFiscalLocal = _oAdo.GenericExecSqlNonQuery(_oComando, True)
                End If

            End If

        Catch ex As System.Exception

            Throw New System.Exception("Erro CadastraFiscalLocal - " & _
                               vbNewLine & _
                               ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Recomputes the net value of row iPosicao from its quantity, price and discount, then
    ''' rebuilds every row's shortage and value and the form totals. It refreshes _oMsg without
    ''' creating it, so the caller must already have shown that alert.
    ''' </summary>
    Private Sub Calcula(iPosicao As Integer)
        Dim dValor As Decimal = 0, sSql As String = String.Empty
        Dim oFormat As New TextBox
        Try

            _dDigitado = 0
            dValor = 0
            _dItens = 0
            ' Example: 10 received at 5.00 with a 10% discount gives 50 − 5 = 45.00, rounded to
            ' iCasasVlr decimals.
            dValor = ProdutosDataGridView.Rows(iPosicao).Cells("RECEBIDO").Value * ProdutosDataGridView.Rows(iPosicao).Cells("UNITARIO").Value
            If ProdutosDataGridView.Rows(iPosicao).Cells("DESCONTO").Value > 0 Then
                dValor = dValor - ((dValor * ProdutosDataGridView.Rows(iPosicao).Cells("DESCONTO").Value) / 100)
                ProdutosDataGridView.Rows(iPosicao).Cells("LIQUIDO").Value = _
                Convert.ToDecimal(objAUX.FormatDec(CStr(dValor), ProPublicas.iCasasVlr, True))
            Else
                ProdutosDataGridView.Rows(iPosicao).Cells("LIQUIDO").Value = _
                Convert.ToDecimal(objAUX.FormatDec(CStr(dValor), ProPublicas.iCasasVlr, True))
            End If

            For I = 0 To ProdutosDataGridView.RowCount - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                With ProdutosDataGridView.Rows(I)

                    ' This total adds net value, substitution, IPI and FCP. Unlike
                    ' Calcula_Digitado, it applies no packaging multiplier and leaves out the
                    ' "Outros" column.
                    _dDigitado += .Cells("LIQUIDO").Value + .Cells("SUBSTITUICAO").Value + .Cells("IPI").Value + .Cells("VLRFCP").Value


                    ' The shortage is clamped at zero. Ordering 12 and receiving 10 gives 2, while
                    ' receiving 15 gives 0.
                    If (.Cells("PEDIDO").Value - .Cells("RECEBIDO").Value) > 0 Then
                        .Cells("FALTAS").Value = .Cells("PEDIDO").Value - .Cells("RECEBIDO").Value
                    Else
                        .Cells("FALTAS").Value = 0
                    End If
                    ' A hidden TextBox serves as a buffer because FormatVal.Valor formats the Text
                    ' of a control in place; this rounds the value to iCasasQtd decimals.
                    oFormat.Text = .Cells("FALTAS").Value
                    Auxiliares.FormatVal.Valor(Nothing, oFormat, True, ProPublicas.iCasasQtd)
                    .Cells("FALTAS").Value = Convert.ToDecimal(oFormat.Text)

                    .Cells("VALOR").Value = ProdutosDataGridView.Rows(I).Cells("LIQUIDO").Value

                    _dItens += .Cells("RECEBIDO").Value

                End With
            Next

            DigitadoLabel.Text = objAUX.FormatDec(CStr(_dDigitado), ProPublicas.iCasasVlr, True)

            ' LiquidoLabel shows "." for thousands and "," for decimals. Removing the dots and
            ' turning the comma into a dot lets Val, which only reads dot decimals, parse it, so
            ' "1.234,56" becomes 1234.56. The difference is the note's net total minus the typed
            ' total.
            DifLabel.Text = objAUX.FormatDec(Val((LiquidoLabel.Text.Replace(".", "")).Replace(",", ".")) - _dDigitado, ProPublicas.iCasasVlr, True)

            AtualizaGrid(False)

        Catch ex As System.Exception
            Throw New System.Exception("Erro Calcula" & vbNewLine & _
                                       ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds to the ByRef totals without resetting them, so the caller must pass zeroed variables.
    ''' Each row's TRIBUTADO value is mapped to a code via GetCodTab. Codes other than "F" and "I"
    ''' add to the base, while "I" adds to the exempt total instead. Errors appear in a message box
    ''' and are not rethrown, so the totals may be only partly summed.
    ''' </summary>
    Private Sub CalculaBaseICMS(ByRef dBase As Decimal, ByRef dIcms As Decimal, ByRef dIsento As Decimal)

        Dim sTributacao As String = String.Empty
        Try
            For I = 0 To ProdutosDataGridView.Rows.Count - 1
                ' ICMS is added for every row, whatever its tax code.
                dIcms += Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("ICMS").Value)

                sTributacao = ProPublicas.GetCodTab(ProdutosDataGridView.Rows(I).Cells("TRIBUTADO").Value, _
                                                                         "TRIBUTACAO", "", Nothing)
                sTributacao = sTributacao.ToUpper
                If sTributacao <> "F" AndAlso _
                   sTributacao <> "I" Then
                    dBase += Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("LIQUIDO").Value)
                End If
                If sTributacao = "I" Then
                    dIsento += Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("LIQUIDO").Value)
                End If
            Next

        Catch ex As System.Exception

            MessageBox.Show(Me, ex.Message, "Erro CalculaBaseICMS", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Runs only when _bMudou is set and the grid has rows. It first recomputes the current row,
    ''' depending on which column was edited, and then rebuilds the totals for all rows the same way
    ''' Calcula does.
    ''' </summary>
    Private Sub Calcula_Digitado()
        Dim dValor As Decimal = 0, dTotal As Decimal, dMult As Decimal = 0

        Dim sTrib As String = String.Empty

        Dim oFormat As New TextBox
        Try

            If _bMudou AndAlso _
                ProdutosDataGridView.RowCount > 0 Then

                ' Any earlier alert is closed before a new one is shown. The Finally block closes
                ' this one again on both success and failure.
                FechaShow(_oMsg)
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Calculando Valor Digitado..."
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                _dDigitado = 0
                dValor = 0
                _dItens = 0

                ' Columns 3, 5 and 6 recompute the row's net value with the same formula and
                ' rounding as Calcula.
                If ProdutosDataGridView.CurrentCell.ColumnIndex = 3 OrElse _
                    ProdutosDataGridView.CurrentCell.ColumnIndex = 5 OrElse _
                    ProdutosDataGridView.CurrentCell.ColumnIndex = 6 Then

                    dValor = ProdutosDataGridView.CurrentRow.Cells("RECEBIDO").Value * _
                         ProdutosDataGridView.CurrentRow.Cells("UNITARIO").Value

                    If ProdutosDataGridView.CurrentRow.Cells("DESCONTO").Value > 0 Then
                        dValor = dValor - (dValor * ProdutosDataGridView.CurrentRow.Cells("DESCONTO").Value / 100)
                        ProdutosDataGridView.CurrentRow.Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(CStr(dValor), ProPublicas.iCasasVlr, True))
                    Else
                        ProdutosDataGridView.CurrentRow.Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(CStr(dValor), ProPublicas.iCasasVlr, True))
                    End If


                ElseIf ProdutosDataGridView.CurrentCell.ColumnIndex = 10 Then
                    sTrib = ProPublicas.GetCodTab(ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("TRIBUTADO").Value, _
                                                                    "TRIBUTACAO", "", Nothing)

                    If sTrib <> "F" AndAlso _
                       sTrib <> "I" Then

                        ' ICMS is the net value times the TRIBUTACAO rate. For example, 200.00 at
                        ' 18% gives 36.00, and a 10% PERREDUCAO then removes 3.60, leaving 32.40.
                        oFormat.Text = objAUX.FormatDec((ProdutosDataGridView.CurrentRow.Cells("LIQUIDO").Value * _
                                                         ProdutosDataGridView.CurrentRow.Cells("TRIBUTACAO").Value) / 100, _
                                                        ProPublicas.iCasasVlr, True)

                        If ProdutosDataGridView.CurrentRow.Cells("PERREDUCAO").Value > 0 Then

                            dTotal = System.Convert.ToDecimal(oFormat.Text)
                            dTotal = (ProdutosDataGridView.CurrentRow.Cells("PERREDUCAO").Value * dTotal) / 100
                            dTotal = (System.Convert.ToDecimal(oFormat.Text)) - dTotal
                            oFormat.Text = objAUX.FormatDec(CStr(dTotal), ProPublicas.iCasasVlr, True)

                        End If
                        FormatVal.Valor(Nothing, oFormat, True, ProPublicas.iCasasVlr)
                        ProdutosDataGridView.CurrentRow.Cells("ICMS").Value = Convert.ToDecimal(oFormat.Text)

                    ElseIf sTrib = "F" Then

                        ' For substitution-coded ("F") rows, editing column 10 resets SUBSTITUICAO
                        ' to zero.
                        oFormat.Text = 0
                        FormatVal.Valor(Nothing, oFormat, True, ProPublicas.iCasasVlr)
                        ProdutosDataGridView.CurrentRow.Cells("SUBSTITUICAO").Value = Convert.ToDecimal(oFormat.Text)

                    End If
                ElseIf ProdutosDataGridView.CurrentCell.ColumnIndex = 45 Then

                    ' Editing column 45 fills the FCP value from the percentage only when no value
                    ' is set yet. Editing column 46 does the reverse, so an existing figure is
                    ' never overwritten.
                    If ProdutosDataGridView.CurrentRow.Cells("VLRFCP").Value Is Nothing _
                    OrElse ProdutosDataGridView.CurrentRow.Cells("VLRFCP").Value = 0 Then
                        oFormat.Text = objAUX.FormatDec((ProdutosDataGridView.CurrentRow.Cells("LIQUIDO").Value * _
                                                         ProdutosDataGridView.CurrentRow.Cells("PERFCP").Value) / 100, _
                                                        ProPublicas.iCasasVlr, True)
                        FormatVal.Valor(Nothing, oFormat, True, ProPublicas.iCasasVlr)
                        ProdutosDataGridView.CurrentRow.Cells("VLRFCP").Value = Convert.ToDecimal(oFormat.Text)
                    End If

                ElseIf ProdutosDataGridView.CurrentCell.ColumnIndex = 46 Then

                    If ProdutosDataGridView.CurrentRow.Cells("PERFCP").Value Is Nothing _
                        OrElse ProdutosDataGridView.CurrentRow.Cells("PERFCP").Value = 0 Then
                        ' The percentage is derived back from the value: an FCP of 4.00 on a net
                        ' value of 200.00 gives 2.00%.
                        oFormat.Text = objAUX.FormatDec((ProdutosDataGridView.CurrentRow.Cells("VLRFCP").Value * _
                                                     100) / _
                                                        ProdutosDataGridView.CurrentRow.Cells("LIQUIDO").Value _
                                                        , ProPublicas.iCasasVlr, True)
                        FormatVal.Valor(Nothing, oFormat, True, ProPublicas.iCasasVlr)
                        ProdutosDataGridView.CurrentRow.Cells("PERFCP").Value = Convert.ToDecimal(oFormat.Text)
                    End If
                End If

                For I = 0 To ProdutosDataGridView.RowCount - 1
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    With ProdutosDataGridView.Rows(I)
                        ' When there is no converter and the packaging size is positive,
                        ' substitution is taken per package unit. For example, 1.50 with a
                        ' packaging size of 12 adds 18.00 to the total.
                        If .Cells("CONVERSOR").Value <= 0 AndAlso _
                            .Cells("EMBALAGEM").Value > 0 Then
                            dMult = .Cells("EMBALAGEM").Value
                        Else
                            dMult = 1
                        End If
                        ' Besides the columns Calcula adds, this total also includes the "Outros"
                        ' column.
                        _dDigitado += .Cells("LIQUIDO").Value + (.Cells("SUBSTITUICAO").Value * dMult) + .Cells("IPI").Value + _
                                      .Cells("VLRFCP").Value + .Cells("Outros").Value

                        If (.Cells("PEDIDO").Value - .Cells("RECEBIDO").Value) > 0 Then
                            .Cells("FALTAS").Value = .Cells("PEDIDO").Value - .Cells("RECEBIDO").Value
                        Else
                            .Cells("FALTAS").Value = 0
                        End If
                        oFormat.Text = .Cells("FALTAS").Value
                        FormatVal.Valor(Nothing, oFormat, True, ProPublicas.iCasasQtd)
                        .Cells("FALTAS").Value = Convert.ToDecimal(oFormat.Text)

                        .Cells("VALOR").Value = ProdutosDataGridView.Rows(I).Cells("LIQUIDO").Value

                        _dItens += .Cells("RECEBIDO").Value

                    End With
                Next

                DigitadoLabel.Text = objAUX.FormatDec(CStr(_dDigitado), ProPublicas.iCasasVlr, True)

                DifLabel.Text = objAUX.FormatDec(Val((LiquidoLabel.Text.Replace(".", "")).Replace(",", ".")) - _dDigitado, ProPublicas.iCasasVlr, True)

                AtualizaGrid(False)

                ' The flag is cleared only on the success path. After an exception it stays set,
                ' so the next call recalculates.
                _bMudou = False

                ProdutosDataGridView.RefreshEdit()

            End If

        Catch ex As System.Exception
            MessageBox.Show(Me, ex.Message, "Erro Calcula", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Spreads the note's other-expenses amount into column 39 and the freight into column 40, in
    ''' proportion to each row's share of the column 7 total. Rounding residue goes to the last row.
    ''' Failures are rethrown with an "Erro CalculaOutros" prefix.
    ''' </summary>
    Private Sub CalculaOutros()
        Dim dTotalOutros As Decimal, dOutros As Decimal
        Dim dTotalFrete As Decimal, dFrete As Decimal
        Dim dPercentual As Decimal
        Dim dBase As Decimal

        Try

            ' The local amounts start at zero, so an empty box leaves that amount at zero and its
            ' column is set to 0 on every row.
            If OutrosTextBox.Text <> String.Empty Then
                dOutros = Convert.ToDecimal(OutTextBox.Text)
            End If

            If FreteNotaTextBox.Text <> String.Empty Then
                dFrete = Convert.ToDecimal(FreteNotaTextBox.Text)
            End If

            For I = 0 To ProdutosDataGridView.RowCount - 1
                With ProdutosDataGridView.Rows(I)
                    dBase += .Cells(7).Value
                End With
            Next

            'Vlr.Liquido /Base  * 100 * Vlr.Dig / 100 = Vlr.Ratiado 

            For I = 0 To ProdutosDataGridView.RowCount - 1
                With ProdutosDataGridView.Rows(I)
                    If dOutros > 0 Then

                        ' Each share is rounded to 2 decimals. With 100.00 to split across three
                        ' equal rows, each gets 33.33%, or 33.33. That totals 99.99, and the last
                        ' row then receives the extra 0.01.
                        dPercentual = objAUX.FormatDec(.Cells(7).Value * 100 / dBase, 2, True)

                        .Cells(39).Value = Convert.ToDecimal(objAUX.FormatDec((dOutros * dPercentual) / 100, ProPublicas.iCasasVlr, True))

                        dTotalOutros += .Cells(39).Value
                    Else
                        .Cells(39).Value = Convert.ToDecimal("0,00")
                    End If

                    If dFrete > 0 Then

                        dPercentual = objAUX.FormatDec(.Cells(7).Value * 100 / dBase, 2, True)

                        .Cells(40).Value = Convert.ToDecimal(objAUX.FormatDec((dFrete * dPercentual) / 100, ProPublicas.iCasasVlr, True))

                        dTotalFrete += .Cells(40).Value
                    Else
                        .Cells(40).Value = Convert.ToDecimal("0,00")
                    End If


                    ' Column 41 is normalised to a decimal zero when it is empty, DBNull or zero,
                    ' so later sums read a number.
                    If .Cells(41).Value Is Nothing OrElse _
                    .Cells(41).Value Is DBNull.Value OrElse _
                    .Cells(41).Value = 0 Then
                        .Cells(41).Value = Convert.ToDecimal("0,00")
                    End If

                    ' On the last row, any gap between the amount typed and the sum of the rounded
                    ' shares is added to that row, so the column totals match the note exactly.
                    If (I = ProdutosDataGridView.RowCount - 1) Then
                        If dOutros <> dTotalOutros Then
                            .Cells(39).Value += (dOutros - dTotalOutros)
                        End If

                        If dFrete <> dTotalFrete Then
                            .Cells(40).Value += (dFrete - dTotalFrete)
                        End If

                    End If
                End With
            Next

        Catch ex As System.Exception

            Throw New System.Exception("Erro CalculaOutros" & _
                               vbNewLine & _
                               ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Skipped while F9Button has focus. When the CNPJ/CPF is invalid, the user chooses: "No" sends
    ''' focus back to CnpjTextBox, and "Yes" moves on to the state registration box if it is
    ''' enabled. A valid number moves there directly.
    ''' </summary>
    Private Sub CNPJ()
        Try
            If Not F9Button.Focused Then
                If Not objAUX.ValidCGCPF(CnpjTextBox.Text) Then
                    If MessageBox.Show(Me, "Cnpj/Cpf Inválido, Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        CnpjTextBox.Select()
                    ElseIf InscricaoTextBox.Enabled Then
                        InscricaoTextBox.Select()
                    End If
                Else
                    If InscricaoTextBox.Enabled Then
                        InscricaoTextBox.Focus()
                        InscricaoTextBox.Select()
                    End If
                End If
            End If
        Catch ex As System.Exception
            MessageBox.Show(Me, ex.Message, "Erro CNPJ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
