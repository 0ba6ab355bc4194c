' Keyboard and field-entry handlers for the FormFor001 manufacturer form. Function keys call the
' toolbar button handlers, typed letters are uppercased, and each listed text box turns blue on
' focus and white when it validates. The Validated handlers for postal code, internal code and
' CPF/CNPJ query through the shared _oComando and _database and compare against _drFabricante,
' which is Nothing when no stored record is loaded. The postal code fills empty address fields
' from an API lookup, with an XML lookup as fallback, and then opens FormCep001. The two code
' checks show the _oMsg alert while querying and close it in Finally.
Imports Auxiliares
Imports Almevik
Imports Conexao

Partial Public Class FormFor001
    Inherits System.Windows.Forms.Form

#Region "DECLARAÇÃO"

#End Region

    ''' <summary>
    ''' Keys other than the eight listed do nothing here, and e.Handled is never set, so the key
    ''' still reaches the focused control after the button handler runs.
    ''' </summary>
    Private Sub FormFab_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Each function key is routed to the matching button handler with a fresh EventArgs.
            ' Any exception raised by a handler is reported in a message box.
            Select Case e.KeyValue
                Case Keys.F3
                    F3Button_Click(sender, New System.EventArgs)
                Case Keys.F4
                    F4Button_Click(sender, New System.EventArgs)
                Case Keys.F5
                    F5Button_Click(sender, New System.EventArgs)
                Case Keys.F7
                    F7Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F10
                    ' F10 calls no handler; it shows the connection string of the shared command
                    ' object.
                    MessageBox.Show("Conexão = " & _oComando.Connection.connectionstring, "Conexão", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case Keys.F11
                    F11Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFab_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Letters are uppercased by rewriting KeyChar, so every text box on the form receives
    ''' uppercase text. Marking Enter as handled keeps the control from processing that keystroke.
    ''' Any exception is swallowed without a message.
    ''' </summary>
    Private Sub FormFab_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If (Char.IsLetter(e.KeyChar)) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            ElseIf e.KeyChar = Chr(Keys.Enter) Then
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' BackColor is resolved late-bound on the Object sender, which works because every subscribed
    ''' control has that property. Campos_Validating turns the same box white again, so the blue
    ''' marks the box that has focus.
    ''' </summary>
    Private Sub Campos_GotFocus(sender As Object, e As System.EventArgs) Handles EspecialidadeTextBox.GotFocus, NotaTextBox.GotFocus, CInternoTextBox.GotFocus, RazaoTextBox.GotFocus, CodigoTextBox.GotFocus, PedidoReceberTextBox.GotFocus, PedidoEnviarTextBox.GotFocus, PrecoTextBox.GotFocus, FaxdddTextBox.GotFocus, FaxNroTextBox.GotFocus, TelNroTextBox.GotFocus, TeldddTextBox.GotFocus, CelNroTextBox.GotFocus, CeldddTextBox.GotFocus, BancoTextBox.GotFocus, ContaCorrenteTextBox.GotFocus, AgenciaTextBox.GotFocus, CpfCnpjTextBox.GotFocus, IeCcmTextBox.GotFocus, OrgaoTextBox.GotFocus, EstadoTextBox.GotFocus, CepTextBox.GotFocus, BairroTextBox.GotFocus, EnderecoTextBox.GotFocus, CidadeTextBox.GotFocus, EmailTextBox.GotFocus, SiteTextBox.GotFocus, DescricaoTextBox.GotFocus, ProgramaTextBox.GotFocus, ParamEnviarTextBox.GotFocus, ParamReceberTextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' e.Cancel is never set, so this only restores the colour and never stops focus from leaving.
    ''' </summary>
    Private Sub Campos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles EspecialidadeTextBox.Validating, NotaTextBox.Validating, CInternoTextBox.Validating, RazaoTextBox.Validating, CodigoTextBox.Validating, PedidoReceberTextBox.Validating, PedidoEnviarTextBox.Validating, PrecoTextBox.Validating, FaxdddTextBox.Validating, FaxNroTextBox.Validating, TelNroTextBox.Validating, TeldddTextBox.Validating, CelNroTextBox.Validating, CeldddTextBox.Validating, BancoTextBox.Validating, ContaCorrenteTextBox.Validating, AgenciaTextBox.Validating, CpfCnpjTextBox.Validating, IeCcmTextBox.Validating, OrgaoTextBox.Validating, EstadoTextBox.Validating, CepTextBox.Validating, BairroTextBox.Validating, EnderecoTextBox.Validating, CidadeTextBox.Validating, EmailTextBox.Validating, SiteTextBox.Validating, DescricaoTextBox.Validating, ProgramaTextBox.Validating, ParamEnviarTextBox.Validating, ParamReceberTextBox.Validating
        Try
            sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Nothing happens for a blank postal code. Otherwise it may look the code up and fill empty
    ''' fields, then always opens the FormCep001 dialog, whether or not a lookup ran or found
    ''' anything.
    ''' </summary>
    Private Sub CepTextBox_Validated(sender As Object, e As System.EventArgs) Handles CepTextBox.Validated
        Dim Cep As New FormCep001()
        Dim dtCep As New DataTable
        Dim oCep As Auxiliar.CEP
        Try
            If Trim(CepTextBox.Text) <> String.Empty Then
                If _zipCode.ToUpper = "S" Then
                    ' The lookup runs when no record is loaded or when the typed code differs from
                    ' the stored NRO_CEP. For example, if the stored value is 01001000 and the
                    ' same value is typed, the lookup is skipped. The comparison uses the
                    ' untrimmed text.
                    If (_drFabricante Is Nothing) OrElse (_drFabricante IsNot Nothing AndAlso CepTextBox.Text <> _drFabricante("NRO_CEP").ToString) Then
                        If CepTextBox.Text.Trim <> String.Empty Then
                            Try
                                oCep = objAUX.VerificaCep_API(Me, CepTextBox.Text.Trim)
                                ' A non-empty sErro from the API result triggers the XML lookup.
                                ' Exceptions from either lookup are swallowed, so a failed lookup
                                ' just leaves the fields unfilled.
                                If oCep.sErro <> String.Empty Then
                                    oCep = objAUX.VerificaCep_XML(Me, CepTextBox.Text.Trim)
                                End If
                            Catch ex As Exception
                            End Try

                            If oCep.sCep IsNot Nothing AndAlso oCep.sCep <> String.Empty Then
                                ' Only empty fields are filled, so text the user already typed is
                                ' never overwritten. Street, city and district each pass through
                                ' objSTR.PadL with their own width (50, 25, 20) and are then
                                ' trimmed.
                                If EnderecoTextBox.Text.Trim = String.Empty Then
                                    EnderecoTextBox.Text = objSTR.PadL(oCep.sRua, 50, " ").Trim
                                End If

                                If CidadeTextBox.Text.Trim = String.Empty Then
                                    CidadeTextBox.Text = objSTR.PadL(oCep.sCidade, 25, " ").Trim
                                End If

                                If EstadoComboBox.Text.Trim = String.Empty Then
                                    EstadoComboBox.Text = GetNomeTab(oCep.sUf, "UF", String.Empty)
                                End If

                                If BairroTextBox.Text.Trim = String.Empty Then
                                    BairroTextBox.Text = objSTR.PadL(oCep.sBairro, 20, " ").Trim
                                End If
                            End If

                        End If
                    End If
                End If
                ' The dialog gets trimmed values. The state goes into the _sEstado field, not into
                ' its combo box.
                Cep.CepTextBox.Text = Trim(CepTextBox.Text)
                Cep.EnderecoTextBox.Text = Trim(EnderecoTextBox.Text)
                Cep.MunicipioTextBox.Text = Trim(CidadeTextBox.Text)
                Cep._sEstado = EstadoComboBox.Text
                Cep.ShowDialog(Me)
                ' After the dialog closes, its street, city and state are copied back only into
                ' fields that are still empty. The district is not copied back.
                If Trim(EnderecoTextBox.Text) = String.Empty Then
                    EnderecoTextBox.Text = Cep.EnderecoTextBox.Text
                End If
                If Trim(CidadeTextBox.Text) = String.Empty Then
                    CidadeTextBox.Text = Cep.MunicipioTextBox.Text
                End If
                If Trim(EstadoComboBox.Text) = String.Empty Then
                    EstadoComboBox.Text = Cep.EstadoComboBox.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CepTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' on every path.
            Cep.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The duplicate check runs only when _bPessoas is True. It then needs either a loaded record
    ''' whose COD_INTERNO differs from the non-blank typed code, or a disabled F4Button with a
    ''' non-blank code.
    ''' </summary>
    Private Sub CInternoTextBox_Validated(sender As Object, e As System.EventArgs) Handles CInternoTextBox.Validated
        Dim dtINt As New DataTable
        Try
            If _bPessoas = True Then
                If (_drFabricante IsNot Nothing AndAlso Not _drFabricante("COD_INTERNO").ToString = CInternoTextBox.Text.Trim AndAlso Not CInternoTextBox.Text.Trim = String.Empty) OrElse (F4Button.Enabled = False AndAlso CInternoTextBox.Text.Trim <> String.Empty) Then
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde"
                    _oMsg.Show()
                    _oMsg.Refresh()
                    ' Any row returned means another manufacturer holds the code. The first row
                    ' supplies the code and name shown in the question.
                    _oComando.CommandText = CommandFabricante.CodigoInterno(CInternoTextBox.Text.Trim, "O")
                    If _database.GenericReadSql(dtINt, _oComando, "Interno") Then
                        If dtINt.Rows.Count > 0 Then
                            ' No is the default button. Answering No clears the code, while Yes
                            ' keeps the duplicate. If GenericReadSql returns False, nothing is
                            ' reported.
                            If MessageBox.Show(Me, "Código Interno Já Utilizado Por Outro Usuário !" & Chr(13) & Chr(10) & dtINt.Rows(0).Item("COD_FABRICANTE").ToString & " - " & dtINt.Rows(0).Item("DSC_FANTASIA").ToString & Chr(13) & Chr(10) & "Permite Inclusão Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                CInternoTextBox.Text = String.Empty
                                ' Select is queued with BeginInvoke so it runs after the current
                                ' focus change finishes. Calling it directly inside Validated
                                ' would lose to the focus move already under way.
                                BeginInvoke(New MethodInvoker(AddressOf CInternoTextBox.Select))
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CInternoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub CpfCnpjTextBox_Validated(sender As Object, e As System.EventArgs) Handles CpfCnpjTextBox.Validated
        Dim dtFab As New DataTable
        Try
            If CpfCnpjTextBox.Text <> String.Empty Then
                ' Dots, dashes and slashes are stripped. For example, 12.345.678/0001-90 becomes
                ' 12345678000190, which is 14 characters.
                CpfCnpjTextBox.Text = CpfCnpjTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", "")
            End If

            If CpfCnpjTextBox.Text <> String.Empty Then
                ' Only values longer than 15 characters go through objSTR.PadL with width 15.
                If CpfCnpjTextBox.Text.Length > 15 Then
                    CpfCnpjTextBox.Text = objSTR.PadL(CpfCnpjTextBox.Text, 15, " ")
                End If
            End If

            ' While F9Button has focus, both the validity and duplicate checks are skipped, so
            ' moving to that button shows no CPF/CNPJ messages.
            If Not F9Button.Focused Then
                ' For an invalid number, the caret moves to the end and focus is queued back to
                ' the box. Return skips the duplicate query, but Finally still runs.
                If CpfCnpjTextBox.Text <> String.Empty AndAlso Not objAUX.ValidCGCPF(Trim(CpfCnpjTextBox.Text)) Then
                    MessageBox.Show("CPF\CNPJ Inválido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    CpfCnpjTextBox.SelectionStart = CpfCnpjTextBox.Text.Length
                    BeginInvoke(New MethodInvoker(AddressOf CpfCnpjTextBox.Select))
                    Return
                End If

                ' The condition has the same shape as the internal-code check. It applies to a
                ' disabled F4Button with a non-blank value, or to a loaded record whose CNPJCPF
                ' differs from the non-blank typed value.
                If (F4Button.Enabled = False AndAlso CpfCnpjTextBox.Text <> String.Empty) OrElse (_drFabricante IsNot Nothing AndAlso Not _drFabricante("CNPJCPF").ToString = Trim(CpfCnpjTextBox.Text) AndAlso Not CpfCnpjTextBox.Text.Trim = String.Empty) Then
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Verificando CPF\CNPJ"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Show(Me)
                    _oMsg.Refresh()
                    ' Pesquisa Fabricante Sem Parametrização do Usuário
                    _oComando.CommandText = CommandFabricante.Fabricante(Trim(CpfCnpjTextBox.Text), "B", "", False)
                    If _database.GenericReadSql(dtFab, _oComando, "Fabricante") Then
                        If dtFab.Rows.Count > 0 Then
                            ' A duplicate only produces a warning. The value is kept and focus is
                            ' returned to the box, unlike the internal-code check, which can clear
                            ' it.
                            MessageBox.Show("CPF\CNPJ Já Utilizado Para " & dtFab.Rows(0).Item("DSC_FANTASIA"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            CpfCnpjTextBox.SelectionStart = CpfCnpjTextBox.Text.Length
                            BeginInvoke(New MethodInvoker(AddressOf CpfCnpjTextBox.Select))
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro CpfCnpjTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub TipoFabComboBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TipoFabComboBox.Validating
        Dim scodinterno As String = String.Empty
        Try
            ' The internal-code label and box are visible only when the selected type maps to code
            ' "O" in TIPO_FABRICANTE. Hiding the box leaves its text in place.
            If GetCodTab(TipoFabComboBox.Text, "TIPO_FABRICANTE", "", Nothing) = "O" Then
                CinternoLabel.Visible = True
                CInternoTextBox.Visible = True
            Else
                CinternoLabel.Visible = False
                CInternoTextBox.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro TipoFabComboBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ContaCorrenteLabel_Leave(sender As Object, e As System.EventArgs) Handles ContaCorrenteLabel.Leave

    End Sub

End Class
