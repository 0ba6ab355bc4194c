''' <summary>
''' The screen's events: Enter walks the fields, value boxes take the value format, the financial
''' tab adds up the note and its installments, and the F-keys search, edit values, save and leave.
''' </summary>
Partial Public Class FormRecPen

    ''' <summary>Enter goes to the next field; on the last installment field it opens the next installment while the note isn't covered.</summary>
    Private Sub Campo_KeyDown(sender As Object, e As KeyEventArgs) Handles BancarioTextBox.KeyDown, BancoTextBox.KeyDown, BrutoTextBox.KeyDown,
        CpfcnpjTextBox.KeyDown, DescGeralTextBox.KeyDown, DescProTextBox.KeyDown, DescontoTextBox.KeyDown, DupTabControl.KeyDown, DuplicataTextBox.KeyDown,
        EmissaoTMaskedTextBox.KeyDown, EspecieTextBox.KeyDown, FCPTextBox.KeyDown, FabTextBox.KeyDown, FreteCustoTextBox.KeyDown, FreteNotaTextBox.KeyDown,
        FreteTransTextBox.KeyDown, ImpTextBox.KeyDown, LiquidoTextBox.KeyDown, MarcaTextBox.KeyDown, ModNotaTextBox.KeyDown, ModTransTextBox.KeyDown,
        NumeroTextBox.KeyDown, ObservacaoTextBox.KeyDown, OutTextBox.KeyDown, PesoLiquidoTextBox.KeyDown, QtdeTextBox.KeyDown, RepasseTextBox.KeyDown,
        RetidoTextBox.KeyDown, SubsCustoTextBox.KeyDown, SubsTextBox.KeyDown, SubstituidoTextBox.KeyDown, TituloTextBox.KeyDown, ValorTextBox.KeyDown,
        VenMaskedTextBox.KeyDown
        If e.KeyCode <> Keys.Enter Then Return
        e.SuppressKeyPress = True
        Dim oCampo As Control = sender
        If oCampo.Name = "ObservacaoTextBox" Then
            oCampo.Parent.Controls("ObservacaoTextBox").Text = Trim(oCampo.Text)
            If SomaDuplicatas() < Val(TNotaLabel.Text.Replace(".", "").Replace(",", ".")) Then
                NovaDuplicata()
            Else
                F6Button_Click(sender, EventArgs.Empty)
            End If
        Else
            SelectNextControl(oCampo, True, True, True, True)
        End If
    End Sub

    ''' <summary>Value boxes take digits and one comma, with the program's value format.</summary>
    Private Sub Valor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles BaseTextBox.KeyPress, BrutoTextBox.KeyPress, DescGeralTextBox.KeyPress,
        DescProTextBox.KeyPress, DescontoTextBox.KeyPress, FCPTextBox.KeyPress, FreteCustoTextBox.KeyPress, FreteNotaTextBox.KeyPress, ImpTextBox.KeyPress,
        IpiTextBox.KeyPress, IsentoTextBox.KeyPress, LiquidoTextBox.KeyPress, OutTextBox.KeyPress, OutrosTextBox.KeyPress, PercTextBox.KeyPress,
        PesoLiquidoTextBox.KeyPress, QtdeTextBox.KeyPress, RecebidoTextBox.KeyPress, RepasseTextBox.KeyPress, RetidoTextBox.KeyPress, SubsCustoTextBox.KeyPress,
        SubsTextBox.KeyPress, SubstituicaoTextBox.KeyPress, SubstituidoTextBox.KeyPress, ValorTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then Return
        Auxiliares.FormatVal.Valor(e, CType(sender, TextBox), False, Casas(sender))
    End Sub

    ''' <summary>Codes, numbers and dates take digits only.</summary>
    Private Sub Numero_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CfopTextBox.KeyPress, CnpjTextBox.KeyPress, NotaTextBox.KeyPress,
        EmissaoMaskedTextBox.KeyPress, EmissaoTMaskedTextBox.KeyPress, VenMaskedTextBox.KeyPress
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    ''' <summary>Leaving a value box completes its decimals; the note's and the installment's totals follow.</summary>
    Private Sub Valor_Validated(sender As Object, e As EventArgs) Handles BrutoTextBox.Validated, DescGeralTextBox.Validated, DescProTextBox.Validated,
        DescontoTextBox.Validated, FCPTextBox.Validated, FreteCustoTextBox.Validated, FreteNotaTextBox.Validated, ImpTextBox.Validated, LiquidoTextBox.Validated,
        OutTextBox.Validated, PesoLiquidoTextBox.Validated, QtdeTextBox.Validated, RecebidoTextBox.Validated, RepasseTextBox.Validated, RetidoTextBox.Validated,
        SubsCustoTextBox.Validated, SubsTextBox.Validated, SubstituidoTextBox.Validated, ValorTextBox.Validated
        Dim oCampo As TextBox = sender
        Auxiliares.FormatVal.Valor(Nothing, oCampo, True, Casas(sender))
        Select Case oCampo.Name
            Case "BrutoTextBox", "DescProTextBox", "RepasseTextBox"
                LiquidoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(Dec(BrutoTextBox) - Dec(DescProTextBox) - Dec(RepasseTextBox), iCasasVlr, True)
            Case "ValorTextBox", "DescontoTextBox"
                oCampo.Parent.Controls("DtotalLabel").Text = oCampo.Parent.Controls("ValorTextBox").Text
        End Select
        TotalNota()
    End Sub

    ''' <summary>The note's total from the financial tab, against what the items add up to.</summary>
    Private Sub TotalNota()
        Dim dTotal As Decimal = Dec(LiquidoTextBox) - Dec(DescGeralTextBox) + Dec(SubsTextBox) + Dec(ImpTextBox) + Dec(OutTextBox) + Dec(FreteNotaTextBox) + Dec(FCPTextBox)
        TNotaLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dTotal, iCasasVlr, True)
        LiquidoLabel.Text = TNotaLabel.Text
        DifLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dTotal - _dDigitado, iCasasVlr, True)
    End Sub

    Private Shared Function Dec(oCampo As Control) As Decimal
        Return CDec(Val(oCampo.Text.Replace(".", "").Replace(",", ".")))
    End Function

    Private Shared Function Casas(oCampo As Control) As Integer
        Select Case oCampo.Name
            Case "RecebidoTextBox", "QtdeTextBox", "PesoLiquidoTextBox" : Return iCasasQtd
            Case "PercTextBox", "DescProTextBox" : Return 2
            Case Else : Return iCasasVlr
        End Select
    End Function

    Private Function SomaDuplicatas() As Decimal
        Dim dSoma As Decimal = 0
        For Each oPagina As TabPage In DupTabControl.TabPages
            dSoma += Dec(oPagina.Controls("ValorTextBox"))
        Next
        Return dSoma
    End Function

    ''' <summary>The next installment: a page like the first, numbered on, holding what is left of the note.</summary>
    Private Sub NovaDuplicata()
        Dim oPagina As New TabPage(CStr(DupTabControl.TabPages.Count + 1))
        Dim oAnterior As TabPage = DupTabControl.TabPages(DupTabControl.TabPages.Count - 1)
        For Each oModelo As Control In TabPage3.Controls
            Dim oNovo As Control = If(TypeOf oModelo Is MaskedTextBox, New MaskedTextBox() With {.Mask = CType(oModelo, MaskedTextBox).Mask}, If(TypeOf oModelo Is TextBox, New TextBox(), CType(New Label(), Control)))
            oNovo.Name = oModelo.Name
            oNovo.Bounds = oModelo.Bounds
            If Not TypeOf oModelo Is TextBox AndAlso Not TypeOf oModelo Is MaskedTextBox AndAlso oModelo.Name = String.Empty Then oNovo.Text = oModelo.Text
            oPagina.Controls.Add(oNovo)
            If TypeOf oNovo Is TextBoxBase Then
                AddHandler oNovo.KeyDown, AddressOf Campo_KeyDown
                If oNovo.Name = "ValorTextBox" OrElse oNovo.Name = "DescontoTextBox" Then
                    AddHandler oNovo.KeyPress, AddressOf Valor_KeyPress
                    AddHandler oNovo.Validated, AddressOf Valor_Validated
                ElseIf TypeOf oNovo Is MaskedTextBox Then
                    AddHandler oNovo.KeyPress, AddressOf Numero_KeyPress
                    If oNovo.Name = "VenMaskedTextBox" Then AddHandler oNovo.Validated, AddressOf Data_Validated
                End If
            End If
        Next
        For Each sCampo As String In {"TituloTextBox", "BancoTextBox", "CpfcnpjTextBox", "EmissaoTMaskedTextBox"}
            oPagina.Controls(sCampo).Text = oAnterior.Controls(sCampo).Text
        Next
        oPagina.Controls("DuplicataTextBox").Text = DupTabControl.TabPages.Count + 1
        oPagina.Controls("ValorTextBox").Text = Auxiliares.Publicas.objAUX.FormatDec(Val(TNotaLabel.Text.Replace(".", "").Replace(",", ".")) - SomaDuplicatas(), iCasasVlr, True)
        oPagina.Controls("DtotalLabel").Text = oPagina.Controls("ValorTextBox").Text
        oPagina.Controls("DescontoTextBox").Text = "0,00"
        DupTabControl.TabPages.Add(oPagina)
        DupTabControl.SelectedTab = oPagina
        oPagina.Controls("VenMaskedTextBox").Select()
    End Sub

    ''' <summary>A date that can't be read is cleared and asked again.</summary>
    Private Sub Data_Validated(sender As Object, e As EventArgs) Handles EmissaoMaskedTextBox.Validated, VenMaskedTextBox.Validated
        Dim oCampo As MaskedTextBox = sender
        If oCampo.Text.Replace("/", "").Trim <> String.Empty AndAlso _oData.CToD(oCampo.Text) = Date.MinValue Then
            MessageBox.Show(Me, "Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            oCampo.Clear()
            BeginInvoke(New MethodInvoker(AddressOf oCampo.Select))
        End If
    End Sub

    Private Sub Texto_Validated(sender As Object, e As EventArgs) Handles BancarioTextBox.Validated, BancoTextBox.Validated, CpfcnpjTextBox.Validated,
        DuplicataTextBox.Validated, ObservacaoTextBox.Validated, TituloTextBox.Validated, NotaTextBox.Validated
        Dim oCampo As Control = sender
        oCampo.Text = Trim(oCampo.Text)
        ' An installment with no title takes the note's number.
        If oCampo.Name = "TituloTextBox" AndAlso oCampo.Text = String.Empty Then oCampo.Text = Trim(NotaTextBox.Text)
    End Sub

    Private Sub FabricanteTextBox_Validated(sender As Object, e As EventArgs) Handles FabricanteTextBox.Validated
        If _drFabricante IsNot Nothing Then FabTextBox.Text = FabricanteTextBox.Text
    End Sub

    Private Sub RecebidoTextBox_Click(sender As Object, e As EventArgs) Handles RecebidoTextBox.Click
        RecebidoTextBox.SelectAll()
    End Sub

    Private Sub DupTabControl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DupTabControl.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then e.Handled = True
    End Sub

    ''' <summary>The screen's data are taken again at each tick, for the change check.</summary>
    Private Sub DadosTimer_Tick(sender As Object, e As EventArgs) Handles DadosTimer.Tick
        Lertela(False)
    End Sub

    Private Sub RecTabControl_Selected(sender As Object, e As TabControlEventArgs) Handles RecTabControl.Selected
        If e.TabPage Is FinanceiroTabPage Then
            FabTextBox.Text = FabricanteTextBox.Text
            TotalNota()
            ' Once the tab shows: Mono raises Selected before, when the box can't take the focus yet.
            BeginInvoke(New Action(AddressOf BrutoTextBox.Select))
        End If
    End Sub

    ''' <summary>The F-keys press the buttons of the tab on show.</summary>
    Private Sub FormRecPen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim oBotao As Button = Nothing
        Select Case e.KeyCode
            Case Keys.F3 : oBotao = F3Button
            Case Keys.F8 : oBotao = F8Button
            Case Keys.F12 : oBotao = F12Button
            Case Keys.F6
                oBotao = If(RecTabControl.SelectedTab Is FinanceiroTabPage, F6FinButton, If(RecTabControl.SelectedTab Is DestEmitTabPage, F6DestButton, F6TransButton))
            Case Keys.F9 : oBotao = If(RecTabControl.SelectedTab Is FinanceiroTabPage, F9FinButton, F9Button)
        End Select
        If oBotao IsNot Nothing AndAlso oBotao.Enabled Then
            e.Handled = True
            oBotao.PerformClick()
        End If
    End Sub

    Private Sub FormRecPen_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then e.Handled = True
    End Sub

    ''' <summary>Back to the note's tab, on its next field.</summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6FinButton.Click, F6TransButton.Click
        RecTabControl.SelectedTab = NotaTabPage
        If CfopTextBox.Enabled Then CfopTextBox.Select() Else ProdutoTextBox.Select()
    End Sub

    ''' <summary>The last installment goes; the only one is cleared.</summary>
    Private Sub F9FinButton_Click(sender As Object, e As EventArgs) Handles F9FinButton.Click
        If DupTabControl.TabPages.Count > 1 Then
            DupTabControl.TabPages.RemoveAt(DupTabControl.TabPages.Count - 1)
        Else
            LimpaDuplicata()
        End If
    End Sub

    ''' <summary>The product search, as an empty product code starts it.</summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        ProdutoTextBox.Text = String.Empty
        ProdutoTextBox.Select()
        Enter_KeyDown(ProdutoTextBox, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Preco()
    End Sub

    ''' <summary>Leaves: with a note under way, only after it is confirmed, and the screen starts over.</summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        If _drFabricante Is Nothing AndAlso ProdutosDataGridView.Rows.Count = 0 Then
            Close()
        ElseIf MessageBox.Show(Me, "Abandona a Recepção da Nota ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ApagaArq()
            NovaNota()
        End If
    End Sub

    Private Sub NovaNota()
        ProdutosDataGridView.Rows.Clear()
        IniciaTela()
        ResetBoolean()
        _drFabricante = Nothing
        _drPedido = Nothing
        PedLabel.Text = String.Empty
        _dDigitado = 0
        RecTabControl.SelectedTab = NotaTabPage
        FabricanteTextBox.Select()
    End Sub

    ''' <summary>
    ''' Saves the note: the difference with the items is authorised, the titles are
    ''' checked, then the order's products, the note and its items, the order and the stock go in one
    ''' batch, the payables after it, then the order of what is missing, and the screen starts over.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sData As String, sDuplicata As String = String.Empty
        If Not F12Button.Enabled Then Return
        F12Button.Enabled = False
        Try
            If _drFabricante Is Nothing OrElse ProdutosDataGridView.Rows.Count = 0 Then
                MessageBox.Show(Me, "Nenhum Produto Recebido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' An order's lines came in before the note's CFOP was known: they take it.
            For Each oLinha As DataGridViewRow In ProdutosDataGridView.Rows
                If Trim(oLinha.Cells("CFOP").Value) = String.Empty Then oLinha.Cells("CFOP").Value = Trim(CfopTextBox.Text)
            Next
            _bMudou = True
            Calcula_Digitado()
            TotalNota()
            ' The note's values, which the difference's authorisation shows, against the items'.
            sData = _oData.CToS(DataMaskedTextBox.Text)
            PedPen(False, sData)
            _dDif = Dec(DifLabel)
            _ProdDig = DigitadoLabel.Text
            If _dDif <> 0 AndAlso Not AutorizaDif() Then Return
            If VerificaDuplicata(sDuplicata) Then
                MessageBox.Show(Me, "Título(s) Já Cadastrado(s): " & sDuplicata, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            _sAux = String.Empty
            _slote = String.Empty
            ' A note without an order makes its own ("RECEPÇÃO") first.
            If (_drPedido IsNot Nothing OrElse InsertPedido(False)) AndAlso InsertProdPed(False) AndAlso AtualizaPedido(_drPedido("NRO_PEDIDO").ToString, _drPedido("IDE_PEDIDO").ToString) AndAlso AtualizaEstoque(sData, True) Then
                GravaFinanceiro(sData)
                ' What the order's lines lack is ordered anew ("AUTOMÁTICO"), its lines in a batch of their own.
                _sAux = String.Empty
                _slote = String.Empty
                If InsertPedido(True) AndAlso InsertProdPed(True) Then AtualizaEstoque(sData, False)
                ApagaArq()
                MessageBox.Show(Me, "Nota Gravada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                NovaNota()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Gravar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
            F12Button.Enabled = True
        End Try
    End Sub

End Class
