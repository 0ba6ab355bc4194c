' Handles keyboard input for the FormInv006 movement screen. An Enter press on a data-entry
' control moves focus to the next field or runs the lookup tied to that field. The action for the
' code box and for the grid's editable column depends on the FLAG_OPERACAO and
' TIP_OCORRENCIA_ESTOQUE values of the selected occurrence row _drOcor, so an occurrence must be
' chosen before those fields are used. Function keys are routed to the button click handlers, and
' typed letters are upper-cased. Value boxes and the editable grid cell filter keystrokes through
' FormatVal.Valor. State shared with the rest of the class includes _oComando, _oAdo, _oBrow,
' _sLoja, _drProduto and the grid caret counter _iPosicao.
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Auxiliares
Imports CColetor.Apoio
Imports XmlDown.Download
Imports Almevik
Imports Almevik.Produto
Imports Conexao

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes Enter presses from thirteen controls by the upper-cased Name of the sender, so
    ''' renaming a control removes it from the Select Case without any error. Every branch that
    ''' leaves early with Exit Sub still passes through Finally, so FechaShow(_oMsg) runs after
    ''' every key event. Exceptions from any branch, including null rows or bad casts, are reported
    ''' in a single message box.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodigoTextBox.KeyDown, _
                                                                                                                      QtdeTextBox.KeyDown, _
                                                                                                                      PrecoTextBox.KeyDown, _
                                                                                                                      DescontoTextBox.KeyDown, _
                                                                                                                      AliquotaTextBox.KeyDown, _
                                                                                                                      IndiceFiscalTextBox.KeyDown, _
                                                                                                                      DescricaoTextBox.KeyDown, _
                                                                                                                      SerieTextBox.KeyDown, _
                                                                                                                      HistoricoTextBox.KeyDown, _
                                                                                                                      LoteTextBox.KeyDown, _
                                                                                                                      OcorrenciaComboBox.KeyDown, _
                                                                                                                      BaseSTTextBox.KeyDown, _
                                                                                                                      DespesasTextBox.KeyDown

        Dim sCodP As String = New String(String.Empty)
        Dim sLote As String = New String(String.Empty)
        Dim sLote1 As String = New String(String.Empty)
        Dim oPrVcto As New FormPrVcto
        ' dEstoque and dtProd are only handed to SelecionaLote in the LOTETEXTBOX branch, and
        ' dEstoque is reset to zero at the start of every key event.
        Dim dEstoque As Decimal
        Dim dtProd As New DataTable
        Dim bAtiva As Boolean = False

        Dim drNota As DataRow = Nothing
        Dim blnGrid As Boolean = False

        Try
            dEstoque = 0

            ' Only Enter is acted on. Any other key reaches Case Else and the handler ends without
            ' changing anything.
            Select Case e.KeyValue

                Case Keys.Enter
                    Select Case sender.name.ToString.ToUpper


                        Case "SERIETEXTBOX"

                            ' An empty series stops the flow with a warning, and focus stays on
                            ' the series box.
                            If Trim(Me.SerieTextBox.Text) = String.Empty Then
                                If Me.F9Button.Focused = True And Me.F12Button.Focused = True Then
                                Else
                                    MessageBox.Show(Me, "É Necessário Informar Número de Série da Nota !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                            End If

                            ' Here the Boolean result of CancelaNfe is ignored, while the "C" call
                            ' in the code branch uses it to keep focus on the code box.
                            CancelaNfe("X")

                        Case "OCORRENCIACOMBOBOX"
                            ' Selecting an occurrence is mandatory. An empty combo keeps focus
                            ' there, and a filled one advances to the history box.
                            If Trim(Me.OcorrenciaComboBox.Text) = String.Empty Then
                                MessageBox.Show(Me, "Por Favor selecione uma Ocorrência !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.OcorrenciaComboBox.Select()
                                Exit Sub
                            Else
                                Me.HistoricoTextBox.Select()
                            End If

                        Case "INDICEFISCALTEXTBOX"
                            ' Unlike the price, discount and aliquot steps, this jump to the
                            ' expenses box does not check whether the target is enabled.
                            Me.DespesasTextBox.Select()

                        Case "CODIGOTEXTBOX"

                            ' Nothing happens when no occurrence is selected or when its flag is
                            ' not T, D, C or I. For the flags that are handled, the code box means
                            ' a store code for T, a note number for D, a cancellation for C, and
                            ' it opens series entry for I.
                            If _drOcor IsNot Nothing Then
                                'Caso seja Transferencia de Loja
                                If _drOcor("FLAG_OPERACAO").ToString = "T" Or _drOcor("FLAG_OPERACAO").ToString = "D" Or _drOcor("FLAG_OPERACAO").ToString = "C" Or _drOcor("FLAG_OPERACAO").ToString = "I" Then
                                    Select Case _drOcor("FLAG_OPERACAO").ToString
                                        Case "T"

                                            _dtLoja = New DataTable
                                            _drLoja = Nothing

                                            ' Builds the store query from the typed code and
                                            ' splices in a filter that excludes the current store
                                            ' _sLoja. For example, "... ORDER BY E.DSC_LOJA" with
                                            ' no WHERE becomes "... WHERE COD_LOJA <>
                                            ' @CODLOJAATUAL ORDER BY DSC_LOJA". If the query
                                            ' already has a WHERE, AND is used instead. The splice
                                            ' only happens when the text contains that exact ORDER
                                            ' BY clause.
                                            _oComando.CommandText = StringConexao.Loja(Trim(Me.CodigoTextBox.Text))

                                            If _oComando.CommandText.IndexOf("WHERE") < 0 Then
                                                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY E.DSC_LOJA", " WHERE COD_LOJA <> @CODLOJAATUAL ORDER BY DSC_LOJA")
                                            Else
                                                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY E.DSC_LOJA", " AND COD_LOJA <> @CODLOJAATUAL ORDER BY DSC_LOJA")
                                            End If

                                            ' _oComando is a form-level command reused by every
                                            ' query, so its parameters are cleared before this
                                            ' query's single parameter is added.
                                            _oComando.Parameters.Clear()
                                            _oComando.Parameters.AddWithValue("@CODLOJAATUAL", _sLoja)

                                            If _oAdo.GenericReadSql(_dtLoja, _oComando, "Loja", Nothing, True) AndAlso _dtLoja.Rows.Count > 0 Then

                                                ' The user picks a store from a browse of the rows
                                                ' found. A Nothing result clears the code box and
                                                ' returns focus to it.
                                                _drLoja = _oBrow.BrowseTable(_dtLoja, "Lojas", "L", False, False, False, True, True, False, False)

                                                If _drLoja IsNot Nothing Then
                                                    ' The chosen store's code replaces whatever was
                                                    ' typed, and its description is shown in the label.
                                                    CodigoTextBox.Text = _drLoja("cod_loja")
                                                    DescricaoLabel.Text = (_drLoja("dsc_loja"))
                                                    _bPrimeiro = False

                                                    Habilita()


                                                    ' This repeats the enclosing Case "T" test, so
                                                    ' AdicGridView is always called here with "T" and
                                                    ' "S".
                                                    If _drOcor("FLAG_OPERACAO").ToString = "T" Then
                                                        AdicGridView(_drOcor("FLAG_OPERACAO").ToString, "S")
                                                    End If

                                                Else
                                                    CodigoTextBox.Text = String.Empty
                                                    CodigoTextBox.Select()
                                                    Exit Sub
                                                End If
                                            Else
                                                ' This is reached when the read fails or returns no
                                                ' rows. A non-empty code is selected in full, so the
                                                ' next keystroke overwrites it.
                                                MessageBox.Show(Me, "Loja Não Encontrada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                                If Me.CodigoTextBox.Text.Trim = String.Empty Then
                                                    Me.CodigoTextBox.Select()
                                                    Exit Sub
                                                Else
                                                    Me.CodigoTextBox.Select()
                                                    Me.CodigoTextBox.SelectAll()
                                                    Exit Sub
                                                End If
                                            End If

                                        Case "D"

                                            ' Devolution works in two steps. First, NotaMov finds
                                            ' notes with this number for the current store, using
                                            ' movement "R" and situation "C". Then DevolMov loads
                                            ' the items of the chosen note, matched by its number
                                            ' and date/time with situation "F".
                                            _dtDevNota = New DataTable

                                            drNota = Nothing

                                            If Trim(Me.CodigoTextBox.Text) <> String.Empty Then

                                                _oComando.CommandText = CommandMovimentacao.NotaMov
                                                With _oComando.Parameters
                                                    .Clear()
                                                    .AddWithValue("@NRONOTA", Trim(Me.CodigoTextBox.Text))
                                                    .AddWithValue("@CODLOJA", _sLoja)
                                                    .AddWithValue("@FLGMOVIMENTACAO", "R")
                                                    .AddWithValue("@FLAGSITUACAO", "C")
                                                End With

                                                'Se vier mais de uma Ocorrencia, chamar o Browse para o Usuarios ecolher
                                                If _oAdo.GenericReadSql(_dtDevNota, _oComando, "Nota", Nothing, True) AndAlso _dtDevNota.Rows.Count > 0 Then
                                                    ' A single matching note is taken directly. With
                                                    ' several matches, the user chooses one through the
                                                    ' browse.
                                                    If _dtDevNota.Rows.Count = 1 Then
                                                        drNota = _dtDevNota.Rows(0)
                                                    Else
                                                        drNota = _oBrow.BrowseTable(_dtDevNota, "Nota", "N", False, False, False, True, True, False, False)
                                                    End If

                                                Else
                                                    MessageBox.Show(Me, "Nota Não Encontrada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    Me.CodigoTextBox.Select()
                                                    Exit Sub
                                                End If

                                            Else
                                                ' With an empty number, only a message is shown.
                                                ' drNota stays Nothing, so the item load below is
                                                ' skipped.
                                                MessageBox.Show(Me, "Informe Número de Nota Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Me.CodigoTextBox.Select()
                                            End If

                                            If drNota IsNot Nothing Then

                                                _dtDevNota = New DataTable
                                                'Carregar a Nota de Saida Selecionada
                                                _oComando.CommandText = CommandMovimentacao.DevolMov
                                                With _oComando.Parameters
                                                    .Clear()
                                                    .AddWithValue("@NRONOTA", drNota("NRO_NOTA"))
                                                    .AddWithValue("@CODLOJA", _sLoja)
                                                    .AddWithValue("@FLAGSITUACAO", "F")
                                                    .AddWithValue("@FLGMOVIMENTACAO", "R")
                                                    .AddWithValue("@DTAHRANOTA", drNota("DTA_HRA_NOTA"))
                                                End With

                                                If _oAdo.GenericReadSql(_dtDevNota, _oComando, "PEDIDO", Nothing, True) = False And _dtDevNota.Rows.Count = 0 Then
                                                    MessageBox.Show(Me, "Número da Nota Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    Me.CodigoTextBox.Select()
                                                    Exit Sub
                                                End If

                                                If _dtDevNota.Rows.Count > 0 Then

                                                    'Depois de rodada a consulta da NF_SAIDA , montar Grid com os Produtos obtidos da NOTA

                                                    DescricaoLabel.Text = _dtDevNota.Rows(0).Item("NRO_NOTA").ToString + " - " + _dtDevNota.Rows(0).Item("DSC_FANTASIA").ToString

                                                    ' Existing grid rows are discarded. A disabled grid
                                                    ' is enabled only while rows are added, and blnGrid
                                                    ' records that so it can be disabled again
                                                    ' afterwards.
                                                    ProdMovDataGridView.Rows.Clear()
                                                    If Not ProdMovDataGridView.Enabled Then
                                                        blnGrid = True
                                                        ProdMovDataGridView.Enabled = True
                                                    End If

                                                    ' Each note item becomes one grid row, with y+1 as a
                                                    ' 1-based sequence in the sixth column. The argument
                                                    ' order must match the grid's column order.
                                                    ' Quantities are rounded through FormatDec with
                                                    ' iCasasQtd and money values with iCasasVlr. The
                                                    ' fourth column, index 3, starts at zero; it is the
                                                    ' column the grid KeyPress handler makes editable
                                                    ' for flag D. A DBNull DTA_HRA_NOTA is kept as
                                                    ' DBNull, but a DBNull fabrication or expiry date
                                                    ' makes CDate throw, which the outer Catch reports.
                                                    For y As Integer = 0 To _dtDevNota.Rows.Count - 1
                                                        With _dtDevNota.Rows(y)
                                                            ProdMovDataGridView.Rows.Add(.Item("COD_PRODUTO"), .Item("DSC_PRODUTO"), _
                                                                                 Convert.ToDecimal(objAUX.FormatDec(.Item("QTD_PEDIDO"), iCasasQtd, True)), Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasQtd, True)), _
                                                                                 .Item("IDE_PEDIDO"), y + 1, Convert.ToDecimal(objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr, True)), _
                                                                                 .Item("COD_FABRICANTE"), _
                                                                                                Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_DESC"), iCasasVlr, True)), _
                                                                                                Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_SUBSTITUICAO"), iCasasVlr, True)), _
                                                                                                Convert.ToDecimal(objAUX.FormatDec(.Item("TRIBUTACAO"), iCasasVlr, True)), .Item("COD_TRIBUTACAO"), _
                                                                                                Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_IPI"), iCasasVlr, True)), .Item("NRO_CFOP"), _
                                                                                                    .Item("COD_CLASSIFICACAO"), .Item("DSC_CLASSIFICACAO"), .Item("COD_SITUACAO"), _
                                                                                                    .Item("COD_TIPO_PRODUTO"), .Item("QTA_ESTOQUE"), _
                                                                                                    .Item("VLR_PRODUTO"), .Item("VALOR_PMU"), .Item("NRO_NOTA"), _
                                                                                                    IIf(.Item("DTA_HRA_NOTA") Is DBNull.Value, DBNull.Value, _oData.DToST(CDate(.Item("DTA_HRA_NOTA")), False)), _
                                                                                                    .Item("FLG_CONTROLE").ToString, _
                                                                                                    .Item("COD_UNIDADE").ToString, _
                                                                                                    .Item("NRO_LOTE").ToString, _
                                                                                                    .Item("QTD_EMBALAGEM"), .Item("VLR_DESPESAS"), _
                                                                                                    .Item("FLG_KIT").ToString, .Item("VLR_BASE"), .Item("VLR_BASE_RETIDA"), _
                                                                                                    .Item("VLR_BASEST"), _
                                                                                                    _oData.DToS(CDate(.Item("DTA_FABRICACAO"))), _
                                                                                                                                                        _oData.DToS(CDate(.Item("DTA_VENCIMENTO"))))
                                                        End With
                                                    Next

                                                    If blnGrid Then
                                                        ProdMovDataGridView.Enabled = False
                                                    End If

                                                    ' Once the note's items are loaded,
                                                    ' HabilitaBotoes(False) is called.
                                                    If ProdMovDataGridView.Rows.Count > 0 Then
                                                        HabilitaBotoes(False)
                                                    End If

                                                End If
                                                ' _bPrimeiro is cleared and Habilita runs for any
                                                ' selected note, even when the item query returned
                                                ' no rows.
                                                _bPrimeiro = False
                                                Habilita()

                                            End If

                                        Case "C"

                                            ' When CancelaNfe("C") returns False, focus goes back
                                            ' to the code box.
                                            If CancelaNfe("C") = False Then
                                                Me.CodigoTextBox.Select()
                                                Exit Sub
                                            End If

                                        Case "I"

                                            ' Enables the series field and moves focus to it. Its
                                            ' own Enter press then calls CancelaNfe("X").
                                            Me.SerieLabel.Text = "Serie"
                                            Me.SerieLabel.Enabled = True
                                            Me.SerieTextBox.Enabled = True
                                            Me.SerieTextBox.Select()

                                    End Select
                                End If
                            End If


                        Case "PRECOTEXTBOX"
                            ' Price, discount and aliquot each hand focus to the next field in the
                            ' chain only when that field is enabled; otherwise focus stays where
                            ' it is.
                            If Me.DescontoTextBox.Enabled Then
                                Me.DescontoTextBox.Select()
                            End If
                        Case "DESCONTOTEXTBOX"
                            If Me.AliquotaTextBox.Enabled Then
                                Me.AliquotaTextBox.Select()
                            End If
                        Case "QTDETEXTBOX"
                            ' Quantity has no focus step here; Quantidade decides what happens
                            ' after it.
                            Quantidade()
                        Case "ALIQUOTATEXTBOX"
                            If Me.IndiceFiscalTextBox.Enabled = True Then
                                Me.IndiceFiscalTextBox.Select()
                            End If

                        Case "DESPESASTEXTBOX"
                            ' With the ST base box enabled, focus moves there. Otherwise the item
                            ' is committed here: it is added to the grid, the running total is
                            ' increased, and the screen is reset.
                            If Me.BaseSTTextBox.Enabled Then
                                Me.BaseSTTextBox.Select()
                            Else
                                AdicGridView(_drOcor("FLAG_OPERACAO").ToString, "")

                                If Me.OperacaoTextBox.Text.Trim = String.Empty Then
                                    Me.OperacaoTextBox.Text = "0,00"
                                End If

                                ' Val accepts only "." as the decimal point and stops at the first
                                ' character it cannot read, so commas are replaced first. For
                                ' example, a total of "10,50" with quantity "2" and price "3,25"
                                ' gives 10.5 + 2 * 3.25 = 17. That Double is implicitly converted
                                ' to text, then FormatVal.Valor reformats it to iCasasVlr
                                ' decimals. The quantity and price boxes are read before
                                ' InicializaTela runs.
                                Me.OperacaoTextBox.Text = Val(Me.OperacaoTextBox.Text.Replace(",", ".")) + (Val(Me.QtdeTextBox.Text.Replace(",", ".")) * Val(PrecoTextBox.Text.Replace(",", ".")))

                                FormatVal.Valor(Nothing, Me.OperacaoTextBox, True, iCasasVlr)

                                InicializaTela()
                            End If

                        Case "BASESTTEXTBOX"
                            ' The ST base box is the last field in the chain, so Enter here always
                            ' commits the item, with the same steps as the expenses branch.
                            AdicGridView(_drOcor("FLAG_OPERACAO").ToString, "")

                            If Me.OperacaoTextBox.Text.Trim = String.Empty Then
                                Me.OperacaoTextBox.Text = "0,00"
                            End If

                            Me.OperacaoTextBox.Text = Val(Me.OperacaoTextBox.Text.Replace(",", ".")) + (Val(Me.QtdeTextBox.Text.Replace(",", ".")) * Val(PrecoTextBox.Text.Replace(",", ".")))

                            FormatVal.Valor(Nothing, Me.OperacaoTextBox, True, iCasasVlr)

                            InicializaTela()

                        Case "DESCRICAOTEXTBOX"
                            ' bAtiva is declared False and never changed, so Produto always
                            ' receives False from this handler.
                            Produto(bAtiva)

                        Case "HISTORICOTEXTBOX"

                            ' Enter in the history box runs the Validated handler directly, with a
                            ' new empty EventArgs.
                            HistoricoTextBox_Validated(sender, New EventArgs)

                        Case "LOTETEXTBOX"
                            ' A product whose FLAG_CONTROLE is "S" must have a lot. _drProduto
                            ' must already hold the selected product, otherwise the lookup throws
                            ' and the outer Catch reports it.
                            If _drProduto("FLAG_CONTROLE").ToString = "S" Then
                                If Me.LoteTextBox.Text = String.Empty Then
                                    MessageBox.Show(Me, "É Obrigatório Informar Número de Lote Para Produto Controlado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Me.LoteTextBox.Select()
                                    Exit Sub

                                End If
                            End If


                            If Not Me.LoteTextBox.Text = String.Empty Then
                                ' For stock-out occurrences (TIP_OCORRENCIA_ESTOQUE "S"), the lot
                                ' must be found by SelecionaLote before PreencheGridS runs. For
                                ' other occurrence types, PreencheGridE runs without any lookup.
                                ' An empty lot on a product that is not controlled skips both
                                ' paths.
                                If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "S" Then

                                    sCodP = _drProduto("COD_PRODUTO")

                                    sLote1 = LoteTextBox.Text

                                    If Not SelecionaLote(sCodP, sLote1, String.Empty, String.Empty, dEstoque, dtProd, True) Then
                                        MessageBox.Show(Me, "Lote Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Me.LoteTextBox.Select()
                                        Me.LoteTextBox.SelectAll()
                                        Exit Sub

                                    Else
                                        PreencheGridS()
                                    End If

                                Else

                                    PreencheGridE()

                                End If

                            End If

                            ' After the lot step, focus goes to the price box when it is enabled.
                            ' Otherwise the item is committed with the same add, total and reset
                            ' sequence used by the expenses branch.
                            If Me.PrecoTextBox.Enabled Then
                                Me.PrecoTextBox.Select()
                            Else
                                AdicGridView(_drOcor("FLAG_OPERACAO").ToString, "")

                                ' Unlike the other two commit paths, an empty total is not
                                ' defaulted to "0,00" first. Val of an empty string returns 0, so
                                ' the sum is the same.
                                Me.OperacaoTextBox.Text = Val(Me.OperacaoTextBox.Text.Replace(",", ".")) + (Val(Me.QtdeTextBox.Text.Replace(",", ".")) * Val(PrecoTextBox.Text.Replace(",", ".")))

                                FormatVal.Valor(Nothing, Me.OperacaoTextBox, True, iCasasVlr)

                                InicializaTela()
                            End If

                    End Select
                Case Else

                    Exit Select

            End Select


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path out of the handler, including early exits and exceptions.
            FechaShow(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Maps F2, F6, F7, F9 and F12 to their button click handlers, passing a new EventArgs. Other
    ''' keys are ignored.
    ''' </summary>
    Private Sub FormInv002_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F2
                    F2Button_Click(sender, New EventArgs)
                Case Keys.F6
                    F6Button_Click(sender, New EventArgs)
                Case Keys.F7
                    F7Button_Click(sender, New EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInv002_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormInv002_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Assigning e.KeyChar inside KeyPress replaces the character the focused control
            ' receives, so letters arrive upper-cased.
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInv001_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrecoTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles PrecoTextBox.KeyPress, DespesasTextBox.KeyPress, BaseSTTextBox.KeyPress
        Try

            ' Only the price, expenses and ST base boxes use this filter, with iCasasVlr decimals.
            ' The quantity and discount boxes are not wired to it.
            FormatVal.Valor(e, sender, False, iCasasVlr)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Allows typing in only one grid column, chosen by the occurrence flag. In that column, only
    ''' digits, control characters and the comma get through. Each accepted key is applied to a
    ''' scratch TextBox that holds the cell value, with the caret placed at _iPosicao.
    ''' FormatVal.Valor then formats it with iCasasQtd decimals, and the result is written back to
    ''' the cell.
    ''' </summary>
    Private Sub ProdMovDataGridView_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProdMovDataGridView.KeyPress
        Dim bCol As Boolean
        Dim tb As New TextBox()
        Dim iRow As Integer, iCol As Integer
        Try
            If Me.ProdMovDataGridView.RowCount > 0 Then
                If _drOcor IsNot Nothing Then

                    iRow = Me.ProdMovDataGridView.CurrentRow.Index
                    iCol = Me.ProdMovDataGridView.CurrentCell.ColumnIndex

                    Select Case _drOcor("FLAG_OPERACAO").ToString

                        'DEVOLUÇÃO
                        Case "D"
                            ' For devolution, column index 3 is editable; it is the column the
                            ' note load fills with zero.
                            bCol = If(iCol = 3, True, False)

                        Case "N"
                            bCol = If(iCol = 2, True, False)

                        Case "T"
                            ' For T, the editable column depends on the stock occurrence type:
                            ' index 4 for "E", index 2 for "P", and index 3 for anything else.
                            If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToUpper = "E" Then
                                bCol = If(iCol = 4, True, False)
                            ElseIf _drOcor("TIP_OCORRENCIA_ESTOQUE").ToUpper = "P" Then
                                bCol = If(iCol = 2, True, False)
                            Else
                                bCol = If(iCol = 3, True, False)
                            End If

                        Case Else
                            ' Every flag without its own case, including C and I, makes column
                            ' index 22 the editable one.
                            bCol = If(iCol = 22, True, False)
                    End Select

                    If bCol Then

                        ' Setting Handled discards the keystroke, so letters and other symbols
                        ' never reach the cell.
                        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "," Then
                            e.Handled = True
                        Else

                            tb.Text = Me.ProdMovDataGridView.CurrentRow.Cells(Me.ProdMovDataGridView.CurrentCell.ColumnIndex).Value

                            ' When the caret counter is at the start, the scratch text is selected
                            ' in full before the caret position is applied.
                            If _iPosicao = 0 Then
                                tb.SelectAll()
                            End If

                            tb.SelectionStart = _iPosicao

                            FormatVal.Valor(e, tb, False, iCasasQtd)

                            Me.ProdMovDataGridView.CurrentRow.Cells(Me.ProdMovDataGridView.CurrentCell.ColumnIndex).Value = tb.Text

                            ' RefreshEdit makes the grid show the value just written to the
                            ' current cell.
                            ProdMovDataGridView.RefreshEdit()

                            ' _iPosicao follows the caret across keystrokes: it goes up by one for
                            ' each digit or comma and down by one for each backspace, and it is
                            ' clamped at zero. For example, typing "1", "," and "5" from 0 gives
                            ' 3, and two backspaces then give 1.
                            If e.KeyChar = Chr(8) Then
                                _iPosicao -= 1

                            ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = "," Then
                                _iPosicao += 1

                            End If

                            If _iPosicao < 0 Then
                                _iPosicao = 0
                            End If

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            ' Unlike the other handlers in this class, this message box is shown without the form
            ' as its owner.
            MessageBox.Show(ex.Message, "Erro ProdMovDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
