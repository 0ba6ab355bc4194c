' Drives keyboard entry on the receiving form: Enter in each header box moves focus along a chain
' of boxes, and at some boxes it also runs that step's work. Enter on the state-registration box
' does the most: it sets the entry and due dates, opens the order picker and the XML download
' dialog, and loads the chosen XML into the products grid. Enter on the product and
' received-quantity boxes finds a product, looks up its operation row and passes the quantity to
' PreencheDados, sometimes through a values dialog first. The grid handlers lock some columns,
' recompute unit values typed into columns 6 and 7, and record the first edit of column 9. Shared
' state lives in form fields such as _drFabricante, _drProduto, _sGetData and _oMsg.
Imports System.Xml
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Almevik.ProPublicas

Partial Public Class FormRecPen
    Inherits Form

#Region "Control"

    ''' <summary>
    ''' One handler serves every header box and picks its branch by the sender's control name in
    ''' upper case. Renaming a control without updating its Case makes it fall into Case Else, so
    ''' Enter on that box does nothing.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles FabricanteTextBox.KeyDown,
        CnpjTextBox.KeyDown, InscricaoTextBox.KeyDown, DataMaskedTextBox.KeyDown, NotaTextBox.KeyDown,
        SerieTextBox.KeyDown, ModeloTextBox.KeyDown, UFComboBox.KeyDown, ChaveTextBox.KeyDown,
        EmissaoMaskedTextBox.KeyDown, CfopTextBox.KeyDown, ProdutoTextBox.KeyDown, RecebidoTextBox.KeyDown
        Dim dtTemp As New DataTable()
        Dim dtData As Date = New Date
        Dim sSimplesFed As String = New String(String.Empty)
        Dim sSimplesEst As String = New String(String.Empty)
        Dim sClassificacao As String = New String(String.Empty)
        Dim sNomeProduto As String = New String(String.Empty)
        ' bNaoLocConsignacao is passed to PsqProduto and read again once the search ends. When it
        ' is True after a failed search, the not-found message is not shown.
        Dim bNaoLocConsignacao As Boolean = False

        Try
            If e.KeyValue = Keys.Enter Then
                Select Case sender.Name.ToString.ToUpper
                    Case "FABRICANTETEXTBOX"
                        ' PesquisaFabricante fills _drFabricante on success, and the three
                        ' supplier boxes are copied from that row. Later branches rely on
                        ' _drFabricante being set this way.
                        If PesquisaFabricante() Then ' Pesquisa e seleção do fornecedor
                            FabricanteLabel.Text = "Fabricante"
                            FabricanteTextBox.Text = _drFabricante("DSC_FANTASIA").ToString
                            CnpjTextBox.Text = _drFabricante("CNPJCPF").ToString
                            InscricaoTextBox.Text = _drFabricante("INSCRICAO_ESTADUAL").ToString
                            CnpjTextBox.Focus()
                            CnpjTextBox.Select()
                        End If
                    Case "CNPJTEXTBOX"
                        If InscricaoTextBox.Enabled Then
                            InscricaoTextBox.Select()
                        End If
                    Case "INSCRICAOTEXTBOX"
                        ' The later steps index _drFabricante and would fail without it, so the
                        ' user is sent back to the supplier box first.
                        If _drFabricante Is Nothing Then
                            MessageBox.Show(Me, "Selecione um Fornecedor !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            FabricanteTextBox.Select()
                            Return
                        End If

                        ' This inner Try only reports a failure to read the date. _sGetData then
                        ' keeps whatever value it already had, and the handler goes on.
                        Try
                            dtData = Util.PegaData()

                            ' Tratamento - 1 Vez
                            If objAUX.TestData(dtData) Then
                                _sGetData = _oData.DToST(dtData, False)
                            Else

                                ' When the date test fails, the company's billing date is used if
                                ' the row and field are present. Otherwise today's date is used.
                                If drEmpresa IsNot Nothing AndAlso drEmpresa("DTA_FATURAMENTO") IsNot DBNull.Value Then
                                    _sGetData = _oData.DToCT(CType(drEmpresa("DTA_FATURAMENTO"), Date))
                                Else
                                    _sGetData = _oData.DToCT(Date.Now)
                                End If
                            End If

                        Catch ex As Exception
                            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown PegaData", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try

                        ' When _sGetData is empty, the entry date comes straight from the
                        ' company's DTA_FATURAMENTO. A DBNull there makes CDate raise, and the
                        ' error is shown by the outer Catch.
                        If _sGetData <> String.Empty Then

                            DataMaskedTextBox.Text = _oData.SToC(_sGetData, True)

                            ' A masked box that was never typed in holds only its slashes.
                            ' Removing them and trimming gives an empty string, so the due date is
                            ' filled only when the user left it blank.
                            If Trim(VenMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                                VenMaskedTextBox.Text = _oData.SToC(_sGetData, True)
                            End If
                        Else
                            DataMaskedTextBox.Text = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")), True)

                            If Trim(VenMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                                VenMaskedTextBox.Text = _oData.SToC(drEmpresa("DTA_FATURAMENTO"), True)
                            End If

                        End If

                        ' EmissaoTMaskedTextBox mirrors the emission date when one was typed, and
                        ' falls back to the company billing date when the box is blank.
                        If Trim(EmissaoMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                            EmissaoTMaskedTextBox.Text = EmissaoMaskedTextBox.Text.Trim
                        Else
                            EmissaoTMaskedTextBox.Text = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")), True)
                        End If

                        ' The order picker is modal and receives the supplier row. In multi-store
                        ' mode it is also limited to the current store.
                        _oFrmSel = New FormPedido()
                        If Almevik.ProPublicas.bMultiloja Then
                            _oFrmSel.sLoja = _sCodLoja
                        End If

                        _oFrmSel.drFabricante = _drFabricante
                        _oFrmSel.ShowDialog()
                        ' When bF9 stays False, the picked order is taken and the flow goes on to
                        ' download. Otherwise focus goes back to the supplier box and nothing else
                        ' runs.
                        If Not _oFrmSel.bF9 Then
                            _drPedido = _oFrmSel.drPedido
                            FabTextBox.Text = FabricanteTextBox.Text
                            _sCodFab = _drFabricante("COD_FABRICANTE")

                            ' Inicializar runs only when an order row came back. A confirmed
                            ' picker with no order still goes through download and XML reading.
                            If _drPedido IsNot Nothing Then
                                Inicializar()
                            End If

                            ' Fecha janela de mensagem
                            FechaShow(_oMsg)
                            ' Exibe mensagem
                            _oMsg = New Auxiliares.FrmShowAlert
                            _oMsg.lblMSG.Text = "Aguarde"
                            _oMsg.Show(Me)
                            _oMsg.Refresh()
                            ' The wait message stays open during VerificaPedido and the download
                            ' dialog, and it is closed only after the dialog returns.
                            VerificaPedido()

                            ' Download do Xml
                            _frmDown = New XmlDown.FormDown
                            _frmDown.ShowDialog(Me)
                            ' Fecha janela de mensagem
                            FechaShow(_oMsg)

                            ' An empty path means no XML was chosen, so _bXml is set to False and
                            ' the form goes on with manual entry.
                            If _frmDown._sPath <> String.Empty Then
                                ' The grid is enabled only while LerXml fills it and is disabled
                                ' again afterwards, so the user cannot edit rows during this step.
                                ProdutosDataGridView.Enabled = True
                                _bXml = LerXml(False, _frmDown._sPath)
                                ProdutosDataGridView.Enabled = False
                                ' When the XML read fails, the grid is emptied and IniciaTela
                                ' resets the screen. The supplier boxes are then refilled from
                                ' _drFabricante, so the user can press Enter on the registration
                                ' box to try again without choosing the supplier again.
                                If Not _bXml Then
                                    ' Se leu e der erro, não pode continuar
                                    ProdutosDataGridView.Rows.Clear()
                                    IniciaTela()
                                    ' Refaz os dados do fornecedor
                                    FabricanteTextBox.Text = _drFabricante("DSC_FANTASIA").ToString
                                    CnpjTextBox.Text = _drFabricante("CNPJCPF").ToString
                                    InscricaoTextBox.Text = _drFabricante("INSCRICAO_ESTADUAL").ToString
                                    InscricaoTextBox.Select()
                                    Return
                                End If
                                If Trim(EmissaoMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                                    EmissaoMaskedTextBox.Text = _oData.DToC(drEmpresa("DTA_FATURAMENTO"), True)
                                End If
                            Else
                                _bXml = False

                            End If
                            ' After an order is taken, the form switches to the financial tab and
                            ' shows the item and quantity totals gathered during the XML read.
                            RecTabControl.SelectedTab = FinanceiroTabPage
                            QuantidadeLabel.Text = _dQtde
                            ItensLabel.Text = _dItens
                        Else
                            FabricanteTextBox.Select()
                        End If
                    Case "DATAMASKEDTEXTBOX"
                        If NotaTextBox.Enabled Then
                            NotaTextBox.Select()
                        ElseIf ProdutoTextBox.Enabled Then
                            ProdutoTextBox.Select()
                        End If
                    ' Leaving the emission date also fills a blank entry date, using the same
                    ' source order as the registration step: _sGetData first, then the company
                    ' billing date.
                    Case "EMISSAOMASKEDTEXTBOX"
                        If NotaTextBox.Enabled Then
                            NotaTextBox.Select()
                        ElseIf ProdutoTextBox.Enabled Then
                            ProdutoTextBox.Select()
                        End If
                        If Trim(DataMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                            If _sGetData <> String.Empty Then
                                DataMaskedTextBox.Text = _oData.SToC(_sGetData, True)
                            Else
                                DataMaskedTextBox.Text = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")), True)
                            End If
                            If Trim(EmissaoMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                                EmissaoTMaskedTextBox.Text = EmissaoMaskedTextBox.Text.Trim
                            End If
                        End If
                    Case "NOTATEXTBOX"
                        If ChaveTextBox.Enabled Then
                            ' When the access-key box is disabled, Enter on the invoice number
                            ' skips the key and goes straight to enabling product entry.
                            If ChaveTextBox.Text.Trim = String.Empty Then
                                ' Builds a default access key only when the box is blank. Lengths
                                ' are 2 + 4 + 14 + 2 + 3 + 9 + 10 = 44 characters. Substring(2, 4)
                                ' raises if the converted entry date is shorter than 6 characters,
                                ' and that error lands in the outer Catch.
                                ChaveTextBox.Text = objSTR.PadL(_drFabricante("COD_UF").ToString, 2, "0") & _oData.CToS(DataMaskedTextBox.Text).Substring(2, 4) &
                                    objSTR.PadL(CnpjTextBox.Text.Trim, 14, "0") & objSTR.PadL(ModeloTextBox.Text.Trim, 2, "0") &
                                    objSTR.PadL(SerieTextBox.Text.Trim, 3, "0") & objSTR.PadL(NotaTextBox.Text.Trim, 9, "0") & "1000000000"
                            End If

                            ChaveTextBox.Select()
                        Else
                            habilita(True, False)
                            ' Val of a blank or zero label is 0, so CarregarValores loads the
                            ' totals only once, before any value is shown.
                            If Val(LiquidoLabel.Text) = 0 Then
                                CarregarValores()
                            End If
                            If ProdutoTextBox.Enabled Then
                                ProdutoTextBox.Select()
                            End If
                        End If
                    ' Enter on the key box takes the same path as the disabled-key branch of the
                    ' invoice number: enable the product fields, load the totals if they are
                    ' empty, then focus the product box.
                    Case "CHAVETEXTBOX"
                        habilita(True, False)
                        If Val(LiquidoLabel.Text) = 0 Then
                            CarregarValores()
                        End If
                        If ProdutoTextBox.Enabled Then
                            ProdutoTextBox.Select()
                        End If
                    Case "MODELOTEXTBOX"
                        If UFComboBox.Enabled Then
                            UFComboBox.Select()
                        ElseIf DataMaskedTextBox.Enabled Then
                            DataMaskedTextBox.Select()
                        End If
                    Case "UFCOMBOBOX"
                        If EmissaoMaskedTextBox.Enabled Then
                            If Trim(EmissaoMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                                EmissaoMaskedTextBox.Text = _oData.DToC(drEmpresa("DTA_FATURAMENTO"), True)
                            End If
                            EmissaoMaskedTextBox.Select()
                            EmissaoMaskedTextBox.Focus()
                        End If
                    Case "CFOPTEXTBOX"
                        ' An empty CFOP box is filled with 1102 and the user is asked to confirm.
                        ' The default button is No, so a second Enter keeps focus on the CFOP box
                        ' with 1102 already filled in.
                        If CfopTextBox.Text = String.Empty Then
                            CfopTextBox.Text = "1102"
                            If MessageBox.Show("Confirma CFOP 1102 Para Geração do Sintegra ?", "Atenção",
                                MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                CfopTextBox.Select()
                                ' Exit Select leaves the Select but still reaches the line that
                                ' suppresses the key press.
                                Exit Select
                            End If
                        End If
                        If SerieTextBox.Enabled Then
                            SerieTextBox.Select()
                        End If
                    Case "PRODUTOTEXTBOX" ' Produto
                        ' _bVal records whether the typed text is all digits. It is used later to
                        ' decide whether quantity 1 is accepted automatically.
                        _bVal = False
                        _bVal = objAUX.TestNumero(Trim(ProdutoTextBox.Text))
                        ' The search runs only when VerificaPesquisa allows this text. Otherwise
                        ' the branch ends without touching _drProduto.
                        If Not CBool(VerificaPesquisa(Trim(ProdutoTextBox.Text))) Then Exit Select
                        PsqProduto(Trim(ProdutoTextBox.Text), _drFabricante("COD_FABRICANTE"), "A", _oComando, _drProduto, _sCodLoja, 1, bNaoLocConsignacao, _bTecnica, "P", False, False)
                        If _drProduto Is Nothing Then
                            ' When the first search finds nothing and the document model is one of
                            ' the listed codes, a second search is run with "E" in place of "A".
                            If ModeloTextBox.Text.Trim = "06" OrElse ModeloTextBox.Text.Trim = "21" OrElse
                                ModeloTextBox.Text.Trim = "22" OrElse ModeloTextBox.Text.Trim = "28" OrElse
                                ModeloTextBox.Text.Trim = "29" OrElse ModeloTextBox.Text.Trim = "66" Then
                                PsqProduto(Trim(ProdutoTextBox.Text), _drFabricante("COD_FABRICANTE"), "E", _oComando, _drProduto, _sCodLoja, 1, bNaoLocConsignacao, _bTecnica, "P", False, False)
                            End If
                        End If
                        If Not _drProduto Is Nothing Then
                            dtTemp = New DataTable
                            _drOperacao = Nothing

                            sClassificacao = _drProduto("COD_CLASSIFICACAO").ToString

                            ' The operation lookup needs a classification. A product without one
                            ' keeps _drOperacao as Nothing, which was set just above.
                            If sClassificacao.Trim <> String.Empty Then

                                ' The two flags passed to the operation query are derived here. A
                                ' supplier in a different state from the company gives "F", and
                                ' the same state gives "D". A trimmed CNPJ box of 11 or fewer
                                ' characters gives "N", and 14 characters gives "S".
                                If _drFabricante("UF").ToString <> drEmpresa("UF").ToString Then
                                    sSimplesEst = "F"
                                Else
                                    sSimplesEst = "D"
                                End If

                                If Trim(CnpjTextBox.Text).Length <= 11 Then
                                    sSimplesFed = "N"
                                Else
                                    sSimplesFed = "S"
                                End If

                                _oComando.CommandText = ClassComando.Operacao(drEmpresa("COD_LOJA"), sSimplesFed, sSimplesEst, sClassificacao)

                                ' Only the first returned row is used. When the read fails,
                                ' _drOperacao stays Nothing.
                                If _oAdo.GenericReadSql(dtTemp, _oComando, "Operacao", Nothing, True) Then
                                    If dtTemp.Rows.Count > 0 Then
                                        _drOperacao = dtTemp.Rows(0)
                                    Else
                                        _drOperacao = Nothing
                                    End If
                                End If
                            End If

                            ' _bTecnica decides whether the technical or the commercial
                            ' description is shown in the product box.
                            If _bTecnica Then
                                sNomeProduto = _drProduto("DSC_TECNICO").ToString
                            Else
                                sNomeProduto = _drProduto("DSC_PRODUTO").ToString
                            End If

                            ProdutoTextBox.Text = sNomeProduto
                            EstoqueLabel.Text = objAUX.FormatDec(_drProduto("QTA_ESTOQUE").ToString, 3, True)
                            EmbalagemLabel.Text = objAUX.FormatDec(_drProduto("QTA_EMBALAGEM").ToString, 3, True)
                            ' The received quantity starts at 1, formatted with iCasasQtd decimal
                            ' places.
                            RecebidoTextBox.Text = Convert.ToDecimal(objAUX.FormatDec("1,000", iCasasQtd, True))

                            ' For a numeric code with _sQtd set to "S", the handler calls itself
                            ' as if Enter were pressed on the quantity box, so quantity 1 is
                            ' recorded without stopping. Any other case leaves the cursor in the
                            ' quantity box.
                            If _bVal AndAlso _sQtd.ToUpper = "S" Then
                                Enter_KeyDown(RecebidoTextBox, e)
                            Else
                                RecebidoTextBox.Select()
                            End If
                        Else
                            ' The box is cleared and refocused so the user can type another code.
                            If Not bNaoLocConsignacao Then
                                MessageBox.Show(Me, "Produto Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If
                            ProdutoTextBox.Text = String.Empty
                            ProdutoTextBox.Select()
                        End If
                    Case "RECEBIDOTEXTBOX"
                        ' With no product found, Enter on the quantity box does nothing.
                        If _drProduto Is Nothing Then
                            Exit Select
                        End If

                        ' With _bValores set, the previous values form is disposed of, and a new
                        ' one is filled from the product row and the typed quantity. The discount
                        ' starts at 0 and the unit value equals the purchase value.
                        If _bValores Then
                            _strValores = Nothing
                            If _frmValores IsNot Nothing Then _frmValores.Dispose()
                            _frmValores = New FormValores

                            With _strValores
                                .sCodProduto = _drProduto("COD_PRODUTO")
                                .dCompra = _drProduto("VALOR_COMPRA")
                                .dDesconto = 0
                                .dEmbalagem = _drProduto("QTA_EMBALAGEM")
                                .dMargem = _drProduto("PER_MARGEM")
                                .dRecebido = Convert.ToDecimal(RecebidoTextBox.Text)
                                .dUnitario = _drProduto("VALOR_COMPRA")
                                .dVenda = _drProduto("VALOR_VENDA")
                                .sFlgMargem = _drProduto("FLG_MARGEM").ToString
                                .dConversor = _drProduto("PER_CONVERSOR")
                            End With

                            If _bTecnica Then
                                sNomeProduto = _drProduto("DSC_TECNICO").ToString
                            Else
                                sNomeProduto = _drProduto("DSC_PRODUTO").ToString
                            End If

                            _frmValores.ProdutoLabel.Text = _drProduto("COD_PRODUTO").ToString & "-" & sNomeProduto
                            _frmValores._strValores = _strValores
                            ' The dialog is modal. Its _strValores is read back after it closes,
                            ' so edits made in the dialog reach PreencheDados.
                            _frmValores.ShowDialog(Me)
                            _strValores = _frmValores._strValores
                            PreencheDados(True, _strValores)
                        Else
                            ' Without the values dialog, PreencheDados runs with False and no
                            ' values, so it works from the current product and quantity alone.
                            PreencheDados(False, Nothing)
                        End If
                    Case "SERIETEXTBOX"
                        If ModeloTextBox.Enabled Then
                            ModeloTextBox.Select()
                        ElseIf UFComboBox.Enabled Then
                            UFComboBox.Select()
                        End If
                    Case Else

                End Select
                ' This suppresses the Enter key press that would otherwise follow. The early
                ' Return paths and any exception skip this line.
                e.SuppressKeyPress = True ' Nao faz o som de ENTER
            End If
        Catch ex As Exception
            ' The outer Catch turns any failure in a branch into a message that names the control
            ' that was active.
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown Rec001 " & sender.name, MessageBoxButtons.OK, MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        Finally
            ' Finally closes the wait message on every exit, including the early Returns and the
            ' recursive call for the quantity box.
            FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub ModeloTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ModeloTextBox.KeyPress
        Try
            ' Only digits and control characters such as Backspace reach the model box. Every
            ' other typed character is dropped.
            If Not Char.IsDigit(e.KeyChar) AndAlso
                Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ' The error is rethrown with the handler name in front, which the caller receives.
            Throw New Exception("ModeloTextBox_KeyPress -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub ProdutosDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles _
        ProdutosDataGridView.CellBeginEdit
        Try
            ' Editing is cancelled for columns 0 to 4, 8 and 21, so the user can type only in the
            ' other columns.
            If e.ColumnIndex = 0 OrElse e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 3 OrElse
                    e.ColumnIndex = 4 OrElse e.ColumnIndex = 21 OrElse e.ColumnIndex = 8 Then
                e.Cancel = True
            ElseIf e.ColumnIndex = 9 Then
                ' Only the first edit of column 9 is recorded. While _bSubs stays True, later
                ' edits leave _sSubs unchanged. For example, row 2 with a TRIBUTADO value of S
                ' gives "2;S;".
                If Not _bSubs Then
                    _sSubs = e.RowIndex & ";" & ProdutosDataGridView.Rows(e.RowIndex).Cells("TRIBUTADO").Value & ";"
                    _bSubs = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("ProdutosDataGridView_CellBeginEdit -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub ProdutosDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutosDataGridView.KeyDown
        Dim iColuna As Integer
        Dim iLinha As Integer
        Dim dValor As Decimal
        Dim bAtualiza As Boolean

        Try
            ' Enter is handled only when the grid has rows, since CurrentCell and CurrentRow are
            ' read next.
            If e.KeyValue = Keys.Enter AndAlso ProdutosDataGridView.RowCount > 0 Then
                iColuna = ProdutosDataGridView.CurrentCell.ColumnIndex
                iLinha = ProdutosDataGridView.CurrentRow.Index

                If iColuna = 21 Then
                    e.Handled = True
                ElseIf iColuna = 7 Then
                    ' Column 3 must be greater than zero. This also keeps the division below from
                    ' dividing by zero.
                    If ProdutosDataGridView.Rows(iLinha).Cells(3).Value > 0 Then
                        If ProdutosDataGridView.Rows(iLinha).Cells(7).IsInEditMode Then
                            bAtualiza = True
                            dValor = ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value
                            ' The typed column 7 value is divided by column 3 to give the value
                            ' per unit. When column 5 is positive, the result is grossed up by
                            ' that percentage. For example, 100 with column 3 at 4 gives 25, and
                            ' with column 5 at 20 this becomes 25 × 100 / 80 = 31.25, which is
                            ' then rounded to iCasasVlr places in column 6.
                            dValor = CDec(dValor / ProdutosDataGridView.Rows(iLinha).Cells(3).Value)
                            If ProdutosDataGridView.Rows(iLinha).Cells(5).Value > 0 Then
                                dValor = CDec((dValor * 100) / (100 - ProdutosDataGridView.Rows(iLinha).Cells(5).Value))
                            End If

                            ProdutosDataGridView.Rows(iLinha).Cells(6).Value = Convert.ToDecimal(objAUX.FormatDec(dValor, iCasasVlr, True))
                        End If
                    End If
                ElseIf iColuna = 6 Then
                    If ProdutosDataGridView.Rows(iLinha).Cells(3).Value > 0 Then
                        ' For column 6, the typed value is only rounded to iCasasVlr places and
                        ' written back.
                        If ProdutosDataGridView.Rows(iLinha).Cells(6).IsInEditMode Then
                            bAtualiza = True
                            dValor = ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value
                            ProdutosDataGridView.Rows(iLinha).Cells(6).Value = Convert.ToDecimal(objAUX.FormatDec(dValor, iCasasVlr, True))
                        End If
                    End If
                End If

                ' _bMudou is set False on every handled Enter that changed nothing.
                ' Calcula_Digitado runs only after column 6 or 7 was actually recomputed.
                _bMudou = bAtualiza
                If bAtualiza Then
                    Calcula_Digitado()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    Private Sub ProdutosDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ProdutosDataGridView.KeyPress
        Try
            ' The Enter character is marked as handled in KeyPress as well, so only the KeyDown
            ' logic above acts on it.
            If e.KeyChar = ChrW(Keys.Enter) Then
                e.Handled = True
            End If
        Catch ex As Exception
            Throw New Exception("ProdutosDataGridView_KeyPress -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub CnpjTextBox_Validated(sender As Object, e As EventArgs) Handles CnpjTextBox.Validated
        Try
            ' CNPJ runs after the box passes validation, once focus leaves it. Its errors are
            ' shown as a message, not thrown to the form.
            CNPJ()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnpjTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

End Class
