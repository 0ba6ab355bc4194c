' Belongs to the settings form. It builds a single text snapshot of nearly every field, grid row
' and option on the settings screen, and it filters keystrokes for several boxes. It also maps
' form-wide keys to search, focus movement and the F9/F12 buttons, and fetches an integration
' token on Alt+T. The remaining handlers format two money fields through a shared helper and open
' the partner ERP configuration. Two numbered enums close the file, and VerTela writes the
' ModoCalrelia digits into its snapshot.
Imports System.Data.SqlClient
Imports Auxiliares.Auxiliar
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel

Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the snapshot through the ByRef argument as one string, with values joined back to
    ''' back and no separators. The string cannot be split back into fields, so it only has meaning
    ''' as a whole, and the append order must stay fixed for two snapshots to be comparable. Most
    ''' values are trimmed. InformaProduto, Entrega, PbmReceita and TextBoxImpostoIBPT are not
    ''' trimmed, so spaces added or removed in those boxes change the result.
    ''' </summary>
    Private Sub VerTela(ByRef sTela As String)
        Try
            ' Discards whatever the caller passed in, so the result depends only on the screen.
            sTela = String.Empty

            sTela = sTela & CodigoBancoTextBox.Text.Trim()
            sTela = sTela & AgenciaTextBox.Text.Trim()
            sTela = sTela & ContaTextBox.Text.Trim()
            sTela = sTela & CarteiraTextBox.Text.Trim()
            sTela = sTela & EnderecoApiTextBox.Text.Trim()
            sTela = sTela & TokenTextBox.Text.Trim()
            sTela = sTela & EtiquetaSaidaTextBox.Text.Trim()
            sTela = sTela & RecepcaoIdentificaTextBox.Text.Trim()
            sTela = sTela & HorarioReducaozTextBox.Text.Trim()
            sTela = sTela & IdentificacaocpfTextBox.Text.Trim()
            sTela = sTela & QtdeValorTextBox.Text.Trim()
            sTela = sTela & VendaCartaoTextBox.Text.Trim()
            sTela = sTela & ExecutaNoCheckoutTextBox.Text.Trim()
            sTela = sTela & BarraTextBox.Text.Trim()
            sTela = sTela & InformaProdutoTextBox.Text
            sTela = sTela & VSemEstoqueTextBox.Text.Trim()
            sTela = sTela & EntregaTextBox.Text
            sTela = sTela & PbmReceitaTextBox.Text
            sTela = sTela & TextBoxImpostoIBPT.Text
            sTela = sTela & ValorMaxTextBox.Text.Trim()
            sTela = sTela & DiretorioDefaultTextBox.Text.Trim()

            ' Only cells 1 and 2 of each row are used; cell 0 is ignored. With Object operands, &
            ' turns a Nothing cell into an empty string here. Because nothing separates the
            ' values, rows ("AB","C") and ("A","BC") both add "ABC".
            If DescontoDataGridView.RowCount > 0 Then
                For x As Integer = 0 To DescontoDataGridView.RowCount - 1
                    Dim Linha As DataGridViewRow = DescontoDataGridView.Rows(x)
                    ' Each row's two cells are concatenated before being added, so the row order
                    ' of the grid is part of the snapshot.
                    sTela = sTela & (Linha.Cells(1).Value & Linha.Cells(2).Value)
                Next
            End If

            If EnderecoDataGridView.RowCount > 0 Then
                For x As Integer = 0 To EnderecoDataGridView.RowCount - 1
                    Dim Linha As DataGridViewRow = EnderecoDataGridView.Rows(x)
                    sTela = sTela & (Linha.Cells(1).Value & Linha.Cells(2).Value)
                Next
            End If

            If MargemDataGridView.RowCount > 0 Then
                For x As Integer = 0 To MargemDataGridView.RowCount - 1
                    Dim Linha As DataGridViewRow = MargemDataGridView.Rows(x)
                    sTela = sTela & (Linha.Cells(1).Value & Linha.Cells(2).Value)
                Next
            End If

            sTela = sTela & PrincipalTextBox.Text.Trim()
            sTela = sTela & BoletoDiretorioTextBox.Text.Trim()
            sTela = sTela & BoletoExecutavelTextBox.Text.Trim()
            sTela = sTela & ComprasEstoqueTextBox.Text.Trim()
            sTela = sTela & ComprasPrecoTextBox.Text.Trim()
            sTela = sTela & ComprasExtensaoTextBox.Text.Trim()
            sTela = sTela & ComprasSomaTextBox.Text.Trim()
            sTela = sTela & ComprasDebitoTextBox.Text.Trim()
            sTela = sTela & codigoredeTextBox.Text.Trim()
            sTela = sTela & codigofilialTextBox.Text.Trim()
            sTela = sTela & ColetorEntradaComboBox.Text.Trim()
            sTela = sTela & ColetorSaidaComboBox.Text.Trim()
            sTela = sTela & ComissaoMargemTextBox.Text.Trim()
            sTela = sTela & ConvenioNotaTextBox.Text.Trim()
            sTela = sTela & CurvasValoresTextBox.Text.Trim()
            sTela = sTela & CustoCfopTextBox.Text.Trim()
            sTela = sTela & CustoPonderadoTextBox.Text.Trim()
            sTela = sTela & DescSobreCustoTextBox.Text.Trim()
            sTela = sTela & DescMargemTextBox.Text.Trim()
            sTela = sTela & DescLinhaTextBox.Text.Trim()
            sTela = sTela & DuracaoVencerTextBox.Text.Trim()
            sTela = sTela & DuracaoVencidosTextBox.Text.Trim()
            sTela = sTela & FechamentoAntesTextBox.Text.Trim()
            sTela = sTela & FechamentoDepoisTextBox.Text.Trim()
            sTela = sTela & ForcaLinhaTextBox.Text.Trim()
            sTela = sTela & EmailTextBox.Text.Trim()
            sTela = sTela & TextBoxFechamentoAutomatico.Text.Trim()
            sTela = sTela & FiltroSetorTextBox.Text.Trim()
            sTela = sTela & GeralLoteTextBox.Text.Trim()
            sTela = sTela & TextBoxEmpresa5_msgprodpertorc.Text.Trim()
            sTela = sTela & ColPra102TextBox.Text.Trim()
            sTela = sTela & ToledoArquivoSaidaTextBox.Text.Trim()
            sTela = sTela & ToledoExecutavelTextBox.Text.Trim()
            sTela = sTela & ToledoLayoutComboBox.Text.Trim()
            sTela = sTela & f6AlteraTextBox.Text.Trim()
            sTela = sTela & ComissaoSobrePromocaoTextBox.Text.Trim()
            sTela = sTela & VendaCartaoTextBox.Text.Trim()
            sTela = sTela & DiferenciadaPeloDescontoTextBox.Text.Trim()
            sTela = sTela & EnderecoProdutoTextBox.Text.Trim()
            sTela = sTela & FormadePagamentoTextBox.Text.Trim()
            sTela = sTela & ProdutoQuantidadeTextBox.Text.Trim()
            sTela = sTela & TaxadeVendaTextBox.Text.Trim()
            sTela = sTela & ResponsavelPorTotalTextBox.Text.Trim()
            sTela = sTela & DuracaoTextBox.Text.Trim()
            ' The cast throws InvalidCastException unless this control is a TextBox or derives
            ' from one. The Catch below reports that as a VerTela error.
            sTela = sTela & CType(TEditDuracaoTelaLogin, TextBox).Text.Trim()
            sTela = sTela & IdentificaCFPTextBox.Text.Trim()
            sTela = sTela & IdentificaSaldoTextBox.Text.Trim()
            sTela = sTela & PosologiaTextBox.Text.Trim()
            sTela = sTela & QtCupomTextBox.Text.Trim()
            sTela = sTela & IdentificaMilhasTextBox.Text.Trim()
            sTela = sTela & QuantidadesViasTextBox.Text.Trim()
            sTela = sTela & ControleTextBox.Text.Trim()
            sTela = sTela & AlteraValorTextBox.Text.Trim()
            sTela = sTela & ValidaReceitaTextBox.Text.Trim()
            sTela = sTela & SerieTextBox.Text.Trim()
            sTela = sTela & ModeloTextBox.Text.Trim()
            sTela = sTela & codigoimsTextBox.Text.Trim()
            sTela = sTela & codigoclienteTextBox.Text.Trim()
            sTela = sTela & DiretorioProdTextBox.Text.Trim()
            sTela = sTela & DiretorioVdaTextBox.Text.Trim()
            sTela = sTela & DiretorioCliTextBox.Text.Trim()
            sTela = sTela & DiretorioCpaTextBox.Text.Trim()
            sTela = sTela & DiretorioEstTextBox.Text.Trim()
            sTela = sTela & DiretorioPedTextBox.Text.Trim()
            sTela = sTela & DiretorioEntTextBox.Text.Trim()
            sTela = sTela & ftpimshealtTextBox.Text.Trim()
            sTela = sTela & UsuarioimshealtTextBox.Text.Trim()

            sTela = sTela & SenhaimshealtTextBox.Text.Trim()
            sTela = sTela & DadosEspecialTextBox.Text.Trim()
            sTela = sTela & TraceEtqTextBox.Text.Trim()
            sTela = sTela & AtuValSubsTextBox.Text.Trim()
            sTela = sTela & AtuValIpiTextBox.Text.Trim()
            sTela = sTela & AtuValDescTextBox.Text.Trim()
            sTela = sTela & ValorFCPTextBox.Text.Trim()
            sTela = sTela & AtuPmuSubsTextBox.Text.Trim()
            sTela = sTela & AtuPmuIpiTextBox.Text.Trim()
            sTela = sTela & AtuPmuDescTextBox.Text.Trim()
            sTela = sTela & CustoFCPTextBox.Text.Trim()

            sTela = sTela & TextBoxFFNomeRede.Text.Trim()
            sTela = sTela & TextBoxFFLayout.Text.Trim()
            sTela = sTela & TextBoxFFNomeArquivo.Text.Trim()
            sTela = sTela & TextBoxFFDiretorioDestino.Text.Trim()

            ' Appends "S" or "N" for the PBM choice. When neither radio button is checked, nothing
            ' is added, so "none checked" and the following value run together.
            If SimPbmRadioButton.Checked = True Then
                sTela = sTela & "S"
            ElseIf NaoPbmRadioButton.Checked = True Then
                sTela = sTela & "N"
            End If

            ' Same S/N rule for the CFOP selection; an unchecked pair contributes nothing.
            If SimSelCFOPRadioButton.Checked = True Then
                sTela = sTela & "S"
            ElseIf NaoSelCFOPRadioButton.Checked = True Then
                sTela = sTela & "N"
            End If
            sTela = sTela & ArqExternoInvComboBox.Text.Trim()
            sTela = sTela & DespesasTextBox.Text.Trim()
            sTela = sTela & CpaOrcTextBox.Text.Trim()
            sTela = sTela & ExpQtdTextBox.Text.Trim()
            sTela = sTela & ExpDescricaoTextBox.Text.Trim()
            sTela = sTela & CpaHisTextBox.Text.Trim()
            sTela = sTela & RelOrcTextBox.Text.Trim()
            sTela = sTela & VerificaHistoricoTextBox.Text.Trim()
            sTela = sTela & AvaliacaoTextBox.Text.Trim()
            sTela = sTela & QuantidadeTextBox.Text.Trim()
            sTela = sTela & InvCodAltTextBox.Text.Trim()
            sTela = sTela & MultAtendTextBox.Text.Trim()
            sTela = sTela & TextBoxPrimTeclaOrc.Text.Trim()
            sTela = sTela & DepNotaTextBox.Text.Trim()
            sTela = sTela & BloqueioTextBox.Text.Trim()
            sTela = sTela & RelArqTextBox.Text.Trim()
            sTela = sTela & PathFidelTextBox.Text.Trim()
            sTela = sTela & FidelidadeComboBox.Text.Trim()
            sTela = sTela & CodFidelTextBox.Text.Trim()
            sTela = sTela & BuscaCepTextBox.Text.Trim()
            sTela = sTela & EspecialTextBox.Text.Trim()
            sTela = sTela & RelObsTextBox.Text.Trim()
            sTela = sTela & PathLinkedTextBox.Text.Trim()
            sTela = sTela & FTPLinkedTextBox.Text.Trim()
            sTela = sTela & UsuarioLinkedTextBox.Text.Trim()
            sTela = sTela & SenhaLinkedTextBox.Text.Trim()
            sTela = sTela & PedAdicTextBox.Text.Trim()
            sTela = sTela & ObsAdicTextBox.Text.Trim()
            sTela = sTela & TecnicaTextBox.Text.Trim()
            sTela = sTela & ColunaImpostoTextBox.Text.Trim()
            sTela = sTela & ColunaImpostoLucroTextBox.Text.Trim()
            sTela = sTela & ForcaSugTextBox.Text.Trim()
            ' "1" and "2" match the values of ModoCalrelia. When neither option is checked, nothing
            ' is appended.
            If CalreliaXmlRadioButton.Checked Then
                sTela = sTela & "1"
            ElseIf CalreliaJsonRadioButton.Checked Then
                sTela = sTela & "2"
            End If
            sTela = sTela & CalreliaURLTextBox.Text.Trim()
            sTela = sTela & ForcaCadastroTextBox.Text.Trim()
            sTela = sTela & CadastroRecepcaoTextBox.Text.Trim()
            sTela = sTela & DeliveryTextBox.Text.Trim()
            sTela = sTela & CaixaSequenciaTextBox.Text.Trim()
            sTela = sTela & EscritorioSequenciaTextBox.Text.Trim()
            sTela = sTela & UrlFidelidadeTextBox.Text.Trim()
            sTela = sTela & BandeiraTextBox.Text.Trim()
            sTela = sTela & CupomFidelTextBox.Text.Trim()
            sTela = sTela & DEspecialTextBox.Text.Trim()
            sTela = sTela & OnlineQtdMesTextBox.Text.Trim()
            sTela = sTela & OnlineMesTextBox.Text.Trim()
            sTela = sTela & OnlineTimeoutTextBox.Text.Trim()
            sTela = sTela & OnlineMaqTextBox.Text.Trim()
            sTela = sTela & OnlineDataTextBox.Text.Trim()
            sTela = sTela & OnlineMaqLocalTextBox.Text.Trim()
            sTela = sTela & OnlineDataLocalTextBox.Text.Trim()
            sTela = sTela & WebTextBox.Text.Trim()
            sTela = sTela & UrlTextBox.Text.Trim()
            sTela = sTela & CaminhoxmlTextBox.Text.Trim()
            sTela = sTela & CertificadoTextBox.Text.Trim()
            sTela = sTela & IPTextBox.Text.Trim()
            sTela = sTela & ArqProdTextBox.Text.Trim()
            sTela = sTela & CodIniCliTextBox.Text.Trim()
            sTela = sTela & CodIniProdTextBox.Text.Trim()
            sTela = sTela & GrupoAltTextBox.Text.Trim()
            sTela = sTela & GrupoCadTextBox.Text.Trim()
            sTela = sTela & ObdalinAlteracaoTextBox.Text.Trim
            sTela = sTela & ObdalinDataTextBox.Text.Trim
            sTela = sTela & ObdalinTransferenciaTextBox.Text.Trim
            sTela = sTela & ObdalinNotificacaoTextBox.Text.Trim
            sTela = sTela & ValnevikArquivoTextBox.Text.Trim
            sTela = sTela & valnevikLogTraceTextBox.Text.Trim
            sTela = sTela & ValnevikObdalinTextBox.Text.Trim
            sTela = sTela & TipoFidelComboBox.Text.Trim()
            sTela = sTela & EndFideTextBox.Text.Trim()
            sTela = sTela & TokenFideTextBox.Text.Trim()
            sTela = sTela & FidelidadeLogTextBox.Text.Trim()
            sTela = sTela & TipoIntegracaoComboBox.Text.Trim
            sTela = sTela & EndIntegracaoTextBox.Text.Trim
            sTela = sTela & TokenIntegracaoTextBox.Text.Trim
            sTela = sTela & IntegracaoLogTextBox.Text.Trim
            ' Uses the index, not the text. With no selection, SelectedIndex is -1, so "-1" is
            ' appended.
            sTela = sTela & CStr(TlsComboBox.SelectedIndex)
            sTela = sTela & GravaOrcTextBox.Text.Trim()
            sTela = sTela & TipoBarraTextBox.Text.Trim()
            sTela = sTela & MsgPadraoTextBox.Text.Trim
            sTela = sTela & MsgCopiaTextBox.Text.Trim
            sTela = sTela & MsgValidadeTextBox.Text.Trim
            sTela = sTela & SSLTextBox.Text.Trim()
            sTela = sTela & GeralIdentificaTextBox.Text.Trim()
            sTela = sTela & ASemEstoqueTextBox.Text.Trim()
            If ImpressaoDataGridView.Rows.Count > 0 Then
                For x = 0 To ImpressaoDataGridView.Rows.Count - 1
                    Dim Linha As DataGridViewRow = ImpressaoDataGridView.Rows(x)
                    ' Unlike the grids above, this loop calls ToString on the cell values, so an
                    ' empty (Nothing) cell throws NullReferenceException. The Catch then turns
                    ' that into a VerTela error. Both cells are trimmed here.
                    sTela = sTela & Linha.Cells(1).Value.ToString.Trim & Linha.Cells(2).Value.ToString.Trim
                Next
            End If
            sTela = sTela & PesquisaOrcTextBox.Text.Trim()
            sTela = sTela & enderecodependenteTextBox.Text.Trim()
            sTela = sTela & ValorCpfTextBox.Text.Trim()
            sTela = sTela & TextBoxEconomiaCupom.Text.Trim()
            sTela = sTela & CartaoQuitadoTextBox.Text.Trim()
            sTela = sTela & TicketDescTextBox.Text.Trim()

        Catch ex As Exception
            ' Only the message survives: the caller gets a plain Exception with "Erro VerTela -"
            ' and a line break in front, without the original type or stack trace.
            Throw New Exception("Erro VerTela - " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for boxes attached to it with AddHandler.
    ''' Char.IsNumber accepts any Unicode numeric character, not just 0 to 9, and IsControl lets
    ''' Backspace and Ctrl shortcuts through. Text pasted in is not checked because only KeyPress is
    ''' filtered.
    ''' </summary>
    Private Sub Campos_Numerico(sender As Object, e As KeyPressEventArgs)
        Try
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Numerico", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Allows letters and digits only. Control characters fail both tests, so, unlike
    ''' Campos_Numerico, Backspace is also swallowed.
    ''' </summary>
    Private Sub ConvenioNotaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsLetter(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConvenioNotaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only for TextBoxEmpresa5_msgprodpertorc; keys in other boxes wired to it pass
    ''' untouched. The box ends up holding a single upper-case S or N.
    ''' </summary>
    Private Sub EventTextBoxKeys(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        If TypeOf sender Is System.Windows.Forms.TextBox Then

            If sender.Equals(TextBoxEmpresa5_msgprodpertorc) Then

                'Caso não seja uma letra, ponto ou backspace anula o evento.
                If Not Char.IsLetter(e.KeyChar) And e.KeyChar <> "."c And e.KeyChar <> ChrW(8) Then
                    'Anula o evento
                    e.Handled = True
                    ' A key that is not a letter, period or Backspace stops here.
                    Exit Sub
                End If

                ' Letters, period and Backspace reach this Select. Only S and N do anything, so
                ' Backspace and the period are swallowed as well. Typing "s" sets the text to "S"
                ' and selects it, so the next S or N replaces it.
                Select Case CStr(e.KeyChar).ToUpper
                    Case "S", "N"
                        CType(sender, TextBox).Text = CStr(e.KeyChar).ToUpper
                        CType(sender, TextBox).SelectAll()
                        e.Handled = True

                    Case Else
                        e.Handled = True
                End Select

            End If

        End If
    End Sub

    ''' <summary>
    ''' As a form-level KeyDown, it sees keys typed in child controls only when the form's
    ''' KeyPreview is on.
    ''' </summary>
    Private Sub FormSistema_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Compares for equality, so only plain Ctrl+F opens the search; Ctrl+Shift+F falls
            ' through to nothing.
            If (e.Modifiers = Keys.Control) Then
                Select Case e.KeyCode
                    Case Keys.F    'Ctrl+F localizar
                        LocalizarControles()
                End Select
            Else
                Select Case (e.KeyCode)
                    ' Makes Enter act like Tab. SuppressKeyPress also stops the KeyPress that
                    ' would otherwise reach the focused box.
                    Case Keys.Enter
                        e.Handled = True
                        e.SuppressKeyPress = True

                        ' Grids and buttons keep focus on Enter. The key is still marked handled
                        ' before this return.
                        If TypeOf Me.ActiveControl Is DataGridView OrElse TypeOf Me.ActiveControl Is Button Then
                            Return
                        End If

                        ' Moves forward among tab stops, including nested containers, and wraps
                        ' from the last control to the first.
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    Case Keys.F9
                        ' Calls the button handlers directly, passing the form as sender and an
                        ' empty EventArgs.
                        F9Button_Click(sender, New EventArgs)
                    Case Keys.F12
                        F12Button_Click(sender, New EventArgs)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormSistema_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills TokenIntegracaoTextBox when Alt+T is pressed in it. The request runs only while
    ''' TokenTextBox, a different box, is empty.
    ''' </summary>
    Private Sub TokenIntegracaoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TokenIntegracaoTextBox.KeyDown
        Dim FrmEspera As New Auxiliares.FrmShowAlert()
        Dim DadosIntegracao As New Integracao.ClassYandeh.DadosApi
        ' Starts empty. Its value after Token returns is what lands in the box on success.
        Dim sToken As String = New String("")
        Try
            Select Case e.KeyCode
                Case Keys.T
                    ' Keys.Alt must be the only modifier held, so Ctrl+Alt+T does nothing. The
                    ' If(..., True, False) yields the same result as the comparison alone.
                    If (If(TokenTextBox.Text.Trim() = String.Empty, True, False) AndAlso Control.ModifierKeys = Keys.Alt) Then
                        ' Preset connection data for the token request; the API's token and address are
                        ' the program's settings. The store's own CNPJ is passed separately, from drEmpresa.
                        DadosIntegracao.sCnpj = "00000000000000"
                        ' The token comes from the app settings. Without a "YandehToken" entry it
                        ' is Nothing.
                        DadosIntegracao.sToken = System.Configuration.ConfigurationManager.AppSettings("YandehToken")
                        ' A missing "YandehEndereco" setting makes AppSettings return Nothing, so
                        ' the built-in address is used instead.
                        DadosIntegracao.sUrl = If(System.Configuration.ConfigurationManager.AppSettings("YandehEndereco"), "https://integration-new.yandeh.com.br")

                        ' The wait window is shown modeless, and Refresh paints its text before
                        ' the blocking token call runs on the UI thread.
                        FrmEspera.Show(Me)
                        FrmEspera.lblMSG.Text = "Verificando Token"
                        FrmEspera.Refresh()

                        ' The store CNPJ is read from drEmpresa at call time. A row without
                        ' NRO_CNPJ throws, and the Catch reports it.
                        If Integracao.ClassYandeh.Token(Me, Auxiliares.Publicas.drEmpresa("NRO_CNPJ").ToString.Trim, DadosIntegracao, True, sToken) Then
                            TokenIntegracaoTextBox.Text = sToken
                        Else
                            ' Closes the wait window before the message box so the notice is not
                            ' hidden behind it. Finally closes it again on every path.
                            Auxiliares.Auxiliar.FechaShow(FrmEspera)
                            MessageBox.Show(Me, "Não Foi Possível Verificar Token!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TokenIntegracaoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(FrmEspera)
        End Try
    End Sub

    ''' <summary>
    ''' Each keystroke in either money box goes through FormatVal.Valor with the event, False and 2.
    ''' </summary>
    Private Sub Valor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ValorCpfTextBox.KeyPress, ValorMaxTextBox.KeyPress
        Try
            Auxiliares.FormatVal.Valor(e, sender, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorCpfTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs when either box loses focus. It calls the same helper with no key event and True, so
    ''' the helper is used in two modes. e.Cancel is never set, so focus always leaves.
    ''' </summary>
    Private Sub Valor_Validating(sender As Object, e As CancelEventArgs) Handles ValorCpfTextBox.Validating, ValorMaxTextBox.Validating
        Try
            Dim eTecla As KeyPressEventArgs = Nothing
            ' The helper must accept Nothing for the key event in this mode.
            Auxiliares.FormatVal.Valor(eTecla, sender, True, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorCpfTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' An Async Sub handler, so the form does not wait for the configuration to finish. Errors
    ''' thrown by the awaited call are caught here instead of escaping to the message loop.
    ''' </summary>
    Private Async Sub llblConfigurarERPParceiros_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblConfigurarERPParceiros.LinkClicked
        ' The With block keeps the Configuracao instance alive until the awaited call completes.
        With New IntegracaoERP.Configuracao.Configuracao()
            Try
                Await .ConfigurarIntegracaoERP(Me, Auxiliares.Auxiliar.TipoConexao.Remota)
            Catch ex As Exception
                ' Shown without an owner window, unlike the other error messages in this file.
                MessageBox.Show(ex.Message, "Erro-llblConfigurarERPParceiros", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End With
    End Sub

#Region " Enumers "

    ''' <summary>
    ''' Values start at 1, so a TipoConfig variable left at its default of 0 matches no member.
    ''' </summary>
    Enum TipoConfig
        Apotheke = 1
        Seteshop = 2
        Nota = 3
        Clien = 4
        Online = 5
        obdalin = 6
        valnevik = 7
        cobranca = 8
        Comissao = 9
    End Enum

#End Region

    ''' <summary>
    ''' Starts at 1, so an unset ModoCalrelia of 0 matches neither XML nor JSON.
    ''' </summary>
    Public Enum ModoCalrelia
        XML = 1
        JSON = 2
    End Enum

End Class
