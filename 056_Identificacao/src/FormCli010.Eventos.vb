' Event handlers and helpers for the client identification form. Enter in the client box runs
' Pesquisar, which loads publica.oCliDataRow. It then may show the client's observation and call
' encomenda. Enter in the dependent box runs pesquisardep, which loads publica.oDepDataRow, and
' may show a points balance. The other fields move focus on Enter, and the CEP box fills blank
' address fields from a lookup. Function keys are routed to the enabled buttons, and focus events
' colour the active field. Validated events check the birth date and check the CPF/CNPJ for format
' and for another client already using it, running queries through _oComando and _oADO.
Imports Auxiliares.clsEnumeradores
Imports Auxiliares.clsEnumeradores.enumTipoCont
Imports Conexao
Imports Auxiliares
Imports System.Windows.Forms
Imports TorneRia
Imports TorneRia.ComandoTxt
Imports Almevik
Imports Auxiliares.clsEnumeradores.enumindIEDest
Imports Auxiliares.clsEnum
Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

#Region " Declaração de Variaveis "

#End Region

#Region " Subrotina "
    ''' <summary>
    ''' Fills blank address fields from a CEP lookup, but only when _sCep is "S", the CEP box is not
    ''' blank and its text differs from the CEP stored on the loaded record. Fields the user already
    ''' typed are never overwritten.
    ''' </summary>
    Private Sub VerificaCep()
        Dim codCep As String = New String(String.Empty)
        Dim cepAPI As Auxiliar.CEP = New Auxiliar.CEP()
        Try
            ' The dependent row is checked before the client row, so a dependent's stored CEP wins
            ' when both are loaded. If neither is loaded, codCep stays empty and any typed CEP
            ' triggers a lookup.
            If Not publica.oDepDataRow Is Nothing Then
                codCep = TorneRia.Publicas.GetValueDBNull(publica.oDepDataRow("NRO_CEP"), "").ToString()
            ElseIf Not publica.oCliDataRow Is Nothing Then
                codCep = TorneRia.Publicas.GetValueDBNull(publica.oCliDataRow("NRO_CEP"), "").ToString()
            End If
            ' ToUpper makes the flag check case-insensitive, so "s" also enables the lookup.
            If _sCep.ToUpper() = "S" Then
                If nr_cepTextBox.Text.Trim <> String.Empty Then
                    If codCep <> nr_cepTextBox.Text.Trim Then
                        Try
                            ' The API lookup runs first, and a non-empty sErro falls back to the
                            ' XML lookup. Exceptions from either call are swallowed, so cepAPI
                            ' keeps its last value, which is the freshly created CEP if the first
                            ' call threw.
                            cepAPI = objAUX.VerificaCep_API(Me, nr_cepTextBox.Text.Trim)
                            If cepAPI.sErro <> String.Empty Then
                                cepAPI = objAUX.VerificaCep_XML(Me, nr_cepTextBox.Text.Trim)
                            End If
                        Catch ex As Exception
                        End Try

                        ' A Nothing or empty sCep means no address was found, and nothing is
                        ' filled in.
                        If Not cepAPI.sCep Is Nothing AndAlso cepAPI.sCep <> String.Empty Then
                            If ds_endTextBox.Text.Trim = String.Empty Then ds_endTextBox.Text = objSTR.PadL(cepAPI.sRua, 50, " "c).Trim()
                            If ds_municTextBox.Text.Trim = String.Empty Then ds_municTextBox.Text = objSTR.PadL(cepAPI.sCidade, 30, " "c).Trim()
                            ' The UF box gets the result of looking up cepAPI.sUf in the "UF"
                            ' table through GetNomeTab.
                            If ufComboBox.Text.Trim = String.Empty Then ufComboBox.Text = ProPublicas.GetNomeTab(cepAPI.sUf, "UF", String.Empty)
                            If ds_bairTextBox.Text.Trim = String.Empty Then ds_bairTextBox.Text = objSTR.PadL(cepAPI.sBairro, 25, " "c).Trim()
                        End If
                    End If
                End If

            End If
        Catch exp As Exception
            ' Only failures outside the inner Try reach this message, such as reading the record
            ' rows; lookup errors never do.
            MessageBox.Show(Me, exp.Message, "Erro VerificaCep", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Always returns the selected UF's code through the ByRef sUFSigla. It picks a default
    ''' indIEDest only when a document number is typed and the combo has no selection or holds -99.
    ''' Example: an 11-character document gives NFeNaoContribuinteISENTO. A 14-character one with
    ''' nr_doc2 "ISENTO" gives NFeNaoContribuinteISENTO if the UF is in sUFsContribIsentos,
    ''' otherwise NFeContribuinteISENTO. Any other nr_doc2 gives NFeContribuinteICMS.
    ''' </summary>
    Private Sub VerificarDadosAdicionais(ByRef sUFSigla As String)

        ' sUFSigla is assigned on every call, even when the combo is left alone.
        sUFSigla = Diversos.GetCodTab(ufComboBox.Text, "UF", "")

        If nr_cfcpfTextBox.Text.Trim <> "" Then
            ' A choice the user already made is kept, because only an index below zero or the -99
            ' value count as unset.
            If ComboBoxFlagindIEDest.SelectedIndex < 0 OrElse GetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest) = -99 Then
                ' Count is the character count of the trimmed text, so any separators typed into
                ' the number count toward the 11.
                If nr_cfcpfTextBox.Text.Trim.Count <= 11 Then
                    SetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest, enumindIEDest.NFeNaoContribuinteISENTO)
                Else
                    ' The match is a case-insensitive substring test, so "Isento" or "ISENTO"
                    ' qualify, and a blank nr_doc2 is treated the same way.
                    If nr_doc2TextBox.Text.Trim = "" OrElse nr_doc2TextBox.Text.Trim.IndexOf("isento", StringComparison.InvariantCultureIgnoreCase) > -1 Then
                        ' sUFsContribIsentos is read as a ";"-separated list of UF codes.
                        If objSTR.InList(sUFSigla, sUFsContribIsentos, ";") Then
                            SetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest, enumindIEDest.NFeNaoContribuinteISENTO)
                        Else
                            SetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest, enumindIEDest.NFeContribuinteISENTO)
                        End If
                    Else
                        SetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest, enumindIEDest.NFeContribuinteICMS)
                    End If
                End If
            End If
        End If

    End Sub

#End Region

#Region " FUNÇÕES "
    ''' <summary>
    ''' Returns the milhagem checkbox as 'S' or 'N', and any exception gives 'N'.
    ''' </summary>
    Public Function VerMilha() As Char
        Try
            If MilhagemCheckBox.Checked Then
                VerMilha = "S"c
            Else
                VerMilha = "N"c
            End If
        Catch ex As Exception
            VerMilha = "N"c
        End Try
    End Function

    ''' <summary>
    ''' Any FLAG_SEXO other than "F" or "M", including DBNull read as "", keeps the default
    ''' "MASCULINO". For example, "f" becomes "F" after ToUpper and returns "FEMININO".
    ''' </summary>
    Public Function VerSexo(ByVal drData As DataRow) As String
        VerSexo = "MASCULINO"
        Try
            If TorneRia.Publicas.GetValueDBNull(drData("FLAG_SEXO"), "").ToString().ToUpper() = "F" Then
                Return "FEMININO"
            ElseIf TorneRia.Publicas.GetValueDBNull(drData("FLAG_SEXO"), "").ToString().ToUpper() = "M" Then
                Return "MASCULINO"
            End If
        Catch ex As Exception
            ' Errors such as a missing column are rethrown with the method name in front of the
            ' message.
            Throw New Exception("VerSexo" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region

#Region " Eventos "
    ''' <summary>
    ''' Enter starts the client search. The box is disabled during the search and stays disabled on
    ''' success; it is re-enabled with its text selected only when Pesquisar fails. Accents are
    ''' removed from the text before the search, and _bLimite is reset on every attempt.
    ''' </summary>
    Private Sub clienteTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles clienteTextBox.KeyDown
        Dim sObs As String = New String(String.Empty)
        Dim fObs As FormObs = Nothing
        Try
            If e.KeyValue = 13 Then 'codigo do enter
                clienteTextBox.Enabled = False
                clienteTextBox.Text = objSTR.SemAcento(clienteTextBox.Text.Trim())
                _bLimite = False
                If Not Me.Pesquisar(Trim(clienteTextBox.Text), _sTipo, _sOnline) Then
                    clienteTextBox.Enabled = True
                    clienteTextBox.Focus()
                    clienteTextBox.SelectionStart = 0
                    clienteTextBox.SelectionLength = clienteTextBox.Text.Length
                    clienteTextBox.SelectAll()
                Else
                    clienteTextBox.Enabled = False
                    ' When _sOnline is "2", the observation and encomenda steps are skipped. A
                    ' client whose COD_TIPO_CLIENTE is 6 also skips both.
                    If _sOnline <> "2" Then
                        If publica.oCliDataRow.Item("COD_TIPO_CLIENTE") <> 6 Then
                            If TorneRia.Publicas.CheckObs(publica.sCodCliente, "1", sObs) Then
                                fObs = New FormObs()
                                fObs.textObs.Text = sObs
                                ' ShowDialog blocks, so encomenda runs only after the observation
                                ' window is closed.
                                fObs.ShowDialog(Me)
                                fObs.Dispose()
                            End If
                            encomenda(Me)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro clienteTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Re-enabling the box after an error lets the user retry the search.
            clienteTextBox.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Marks the listed punctuation and symbol characters as handled so they never reach the box,
    ''' while letters, digits and spaces pass through. Color_KeyPress also handles this same event.
    ''' </summary>
    Private Sub clienteTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles clienteTextBox.KeyPress
        Dim sLetras As String = "-/*+,.!@#$%¨&*`´^~:;?|\]}{[><'()"
        Try

            If sLetras.IndexOf(e.KeyChar) >= 0 Then
                e.Handled = True
            End If
        Catch exp As Exception
            MessageBox.Show(Me, exp.Message, "Erro clienteTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
            clienteTextBox.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Enter runs the dependent search in the same way as the client box. On success, when cMilhas
    ''' is "S" and both the client and the dependent have flag_milhagem "S", it shows the
    ''' dependent's points.
    ''' </summary>
    Private Sub dependTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dependTextBox.KeyPress
        Dim oDtTabela As DataTable = New DataTable
        Try
            If e.KeyChar = ChrW(13) Then ''codigo do enter

                dependTextBox.Enabled = False
                If Not pesquisardep(codClienteString, Trim(dependTextBox.Text), _sTipo, _sOnline) Then
                    dependTextBox.Enabled = True
                    dependTextBox.Focus()
                    dependTextBox.SelectionStart = 0
                    dependTextBox.SelectionLength = dependTextBox.Text.Length
                    dependTextBox.SelectAll()
                Else
                    dependTextBox.Enabled = False
                    If Not publica.oCliDataRow Is Nothing AndAlso Not publica.oDepDataRow Is Nothing Then
                        If cMilhas.ToString.ToUpper = "S" Then
                            If publica.oCliDataRow("flag_milhagem").ToString = "S" AndAlso publica.oDepDataRow("flag_milhagem").ToString = "S" Then
                                ' Resetting dMilhas to 0 means the message shows 0 points when
                                ' _bFidelidade is set or the query returns no row.
                                dMilhas = 0
                                If Not _bFidelidade Then

                                    ' Brinde builds the query text from the client and consumer
                                    ' codes, and the result is read into oDtTabela under the name
                                    ' "Milhas".
                                    _oComando.CommandText = Brinde(publica.oCliDataRow("COD_CLIENTE").ToString(), publica.oDepDataRow("COD_CONSUMIDOR").ToString())

                                    If _oADO.GenericReadSql(oDtTabela, _oComando, "Milhas", Nothing, True) Then
                                        If oDtTabela.Rows.Count > 0 Then
                                            dMilhas = oDtTabela.Rows(0).Item("QTD_PONTO")
                                        End If
                                    End If

                                End If
                                ' A negative QTD_PONTO suppresses the message.
                                If dMilhas >= 0 Then
                                    MessageBox.Show(Me, publica.oDepDataRow("nome_consumidor").ToString() & " possui " & dMilhas & " Pontos", "Brinde", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "dependTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
            dependTextBox.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shared Enter handler for the data fields. CartaoTextBox jumps to the first enabled target
    ''' among the dependent box, the document box and F12. If none is enabled, it enables F7, F3 and
    ''' the fields. The CEP box runs the lookup instead, and every other field advances in tab
    ''' order.
    ''' </summary>
    Private Sub Enter_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SexoComboBox.KeyDown, MilhagemCheckBox.KeyDown, nro_imovelTextBox.KeyDown, tpDocComboBox.KeyDown, setorComboBox.KeyDown, nr_docTextBox.KeyDown, nr_doc2TextBox.KeyDown, contatoTextBox.KeyDown, grupoComboBox.KeyDown, nr_faxTextBox.KeyDown, nr_celTextBox.KeyDown, nr_DDDTextBox.KeyDown, dt_nscMaskedTextBox.KeyDown, nr_foneTextBox.KeyDown, CartaoTextBox.KeyDown, tpContComboBox.KeyDown, ufComboBox.KeyDown, ds_municTextBox.KeyDown, ds_endTextBox.KeyDown, nr_cfcpfTextBox.KeyDown, nr_cepTextBox.KeyDown, ComboBoxFlagindIEDest.KeyDown, ds_complTextBox.KeyDown, ds_bairTextBox.KeyDown
        Dim nome As Control 'armazena controle que esta em foco

        Try
            If e.KeyValue = 13 Then 'codigo do enter

                nome = Nothing
                ' sender is typed as Object, so its name is read through late binding.
                Select Case sender.name.ToString.ToUpper
                    Case "CARTAOTEXTBOX"
                        e.Handled = True
                        ' SuppressKeyPress stops the Enter from also reaching the control as a
                        ' KeyPress.
                        e.SuppressKeyPress = True
                        If dependTextBox.Enabled = True Then
                            dependTextBox.Select()
                        ElseIf nr_cfcpfTextBox.Enabled Then
                            nr_cfcpfTextBox.Focus()
                            nr_cfcpfTextBox.SelectAll()
                        ElseIf f12Button.Enabled Then
                            f12Button.Focus()
                            f12Button.Select()
                        Else
                            f7Button.Enabled = True
                            f3Button.Enabled = True
                            Me.HabilitaDesabilitaCampo(True)
                        End If
                    Case "NR_CEPTEXTBOX"
                        ' nome stays Nothing here, so focus does not move after the CEP lookup.
                        Me.VerificaCep()
                    Case Else
                        nome = Me.ActiveControl

                End Select

                If Not nome Is Nothing Then
                    e.Handled = True
                    e.SuppressKeyPress = True
                    ' The arguments mean forward, tab stops only, nested controls included and
                    ' wrap around, so the last field wraps back to the first.
                    Me.SelectNextControl(nome, True, True, True, True)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps function keys to the matching button Click handlers, but only while that button is
    ''' enabled, so keys cannot trigger disabled actions. The form receives keys pressed inside
    ''' child controls only when KeyPreview is on. Exceptions here are ignored.
    ''' </summary>
    Private Sub FormCli010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case 114 'tecla F3
                    If f3Button.Enabled Then
                        Call f3Button_Click(F6Button, New System.EventArgs)
                    End If
                Case 116 'tecla F5
                    If f5Button.Enabled Then
                        Call f5Button_Click(F6Button, New System.EventArgs)
                    End If
                Case 117 'tecla F6
                    If F6Button.Enabled Then
                        Call F6Button_Click(F6Button, New System.EventArgs)
                    End If
                Case 118 'tecla F7
                    If f7Button.Enabled Then
                        Call F7Button_Click(f7Button, New System.EventArgs)
                    End If
                Case 119 'tecla F8
                    If f8Button.Enabled Then
                        Call F8Button_Click(f8Button, New System.EventArgs)
                    End If
                Case 120 'tecla F9
                    If f9Button.Enabled Then
                        Call F9Button_Click(f9Button, New System.EventArgs)
                    End If
                Case 123 'tecla F12
                    If f12Button.Enabled Then
                        Call F12Button_Click(f12Button, New System.EventArgs)
                    End If
            End Select
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The focused field is highlighted in CornflowerBlue until it loses focus or the user types.
    ''' </summary>
    Private Sub Color_GotFocus(sender As Object, e As EventArgs) Handles clienteTextBox.GotFocus, dependTextBox.GotFocus, nr_cfcpfTextBox.GotFocus, CartaoTextBox.GotFocus, nr_foneTextBox.GotFocus, nr_DDDTextBox.GotFocus, nr_celTextBox.GotFocus, nr_faxTextBox.GotFocus, contatoTextBox.GotFocus, nr_doc2TextBox.GotFocus, nr_docTextBox.GotFocus, nro_imovelTextBox.GotFocus, ds_endTextBox.GotFocus, ds_complTextBox.GotFocus, ds_bairTextBox.GotFocus, ds_municTextBox.GotFocus, nr_cepTextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the normal white background when the field loses focus.
    ''' </summary>
    Private Sub color_LostFocus(sender As Object, e As EventArgs) Handles clienteTextBox.LostFocus, dependTextBox.LostFocus, nr_cfcpfTextBox.LostFocus, CartaoTextBox.LostFocus, nr_foneTextBox.LostFocus, nr_DDDTextBox.LostFocus, nr_celTextBox.LostFocus, nr_faxTextBox.LostFocus, contatoTextBox.LostFocus, nr_doc2TextBox.LostFocus, nr_docTextBox.LostFocus, nro_imovelTextBox.LostFocus, ds_endTextBox.LostFocus, ds_complTextBox.LostFocus, ds_bairTextBox.LostFocus, ds_municTextBox.LostFocus, nr_cepTextBox.LostFocus
        Try
            sender.BackColor = Color.White
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Typing clears the focus highlight at once, so the colour marks a field that was entered but
    ''' not yet edited.
    ''' </summary>
    Private Sub Color_KeyPress(sender As Object, e As KeyPressEventArgs) Handles clienteTextBox.KeyPress, dependTextBox.KeyPress, nr_cfcpfTextBox.KeyPress, CartaoTextBox.KeyPress, nr_foneTextBox.KeyPress, nr_DDDTextBox.KeyPress, nr_celTextBox.KeyPress, nr_faxTextBox.KeyPress, contatoTextBox.KeyPress, nr_doc2TextBox.KeyPress, nr_docTextBox.KeyPress, nro_imovelTextBox.KeyPress, ds_endTextBox.KeyPress, ds_complTextBox.KeyPress, ds_bairTextBox.KeyPress, ds_municTextBox.KeyPress, nr_cepTextBox.KeyPress
        Try
            ' BackColor is read by late binding, so CType is needed to compare it with a Color.
            If CType(sender.BackColor, Color) <> Color.White Then
                sender.BackColor = Color.White
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' When Enter is pressed, a date that passes VerdtNasc moves focus to the cellphone box;
    ''' otherwise focus stays on the date. Errors are ignored.
    ''' </summary>
    Private Sub dt_nscMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dt_nscMaskedTextBox.KeyPress
        Try
            If e.KeyChar = ChrW(13) Then ''codigo do enter

                If nr_celTextBox.Text.Replace("/", "") <> String.Empty AndAlso nr_celTextBox.Text.Replace("/", "") <> "" Then
                    If VerdtNasc() Then
                        nr_celTextBox.Focus()
                    Else
                        dt_nscMaskedTextBox.Focus()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs after the date field is left with something typed. An invalid date reselects the field
    ''' through BeginInvoke, so the Select happens after the focus change in progress has finished.
    ''' </summary>
    Private Sub dt_nscMaskedTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dt_nscMaskedTextBox.Validated
        Try
            If dt_nscMaskedTextBox.Text.Replace("/", "").Trim() <> String.Empty Then
                If VerdtNasc() Then
                    nr_celTextBox.Focus()
                Else
                    BeginInvoke(New MethodInvoker(AddressOf dt_nscMaskedTextBox.Select))
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks the CPF/CNPJ when the user leaves the field, first for a valid format and then for
    ''' another client with the same number. Blank input is skipped.
    ''' </summary>
    Private Sub nr_cfcpfTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles nr_cfcpfTextBox.Validated
        Dim oDtCliente As DataTable = New DataTable
        Dim drCli As DataRow
        Try
            If Trim(nr_cfcpfTextBox.Text) <> String.Empty Then


                If objAUX.ValidCGCPF(Trim(nr_cfcpfTextBox.Text)) = False Then
                    MessageBox.Show(Me, "CPF\CNPJ Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Select is deferred by BeginInvoke until focus has moved, while SelectAll
                    ' runs right away.
                    BeginInvoke(New MethodInvoker(AddressOf nr_cfcpfTextBox.Select))
                    nr_cfcpfTextBox.SelectAll()
                Else

                    ' Cnpj_Cpf builds the query from the number and publica.sCodCliente.
                    _oComando.CommandText = Cnpj_Cpf(Trim(nr_cfcpfTextBox.Text), String.Empty, publica.sCodCliente, True)

                    If _oADO.GenericReadSql(oDtCliente, _oComando, "TB_CLIENTE", Nothing, True) Then
                        If oDtCliente.Rows.Count > 0 Then
                            drCli = oDtCliente.Rows(0)
                            ' Only the first matching row is shown, with its code and
                            ' NOME_FANTASIA.
                            MessageBox.Show(Me, "CPF\CNPJ Já Cadastrado Para Cliente " & ControlChars.NewLine & drCli("COD_CLIENTE") & " - " & drCli("NOME_FANTASIA") & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            drCli = Nothing
                            BeginInvoke(New MethodInvoker(AddressOf nr_cfcpfTextBox.Select))
                            nr_cfcpfTextBox.SelectAll()
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "nr_cfcpfTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " FUNÇOES "
    ''' <summary>
    ''' Text that is empty once the slashes and spaces are removed counts as valid. Otherwise
    ''' TestData decides, and a date that fails shows a message and returns False.
    ''' </summary>
    Public Function VerdtNasc() As Boolean
        Try
            If dt_nscMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty AndAlso objAUX.TestData(dt_nscMaskedTextBox.Text) = False Then
                MessageBox.Show(Me, "Data inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
