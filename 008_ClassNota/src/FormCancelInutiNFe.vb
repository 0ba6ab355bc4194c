''' <summary>
''' Runs one administrative action, either cancelling an issued electronic invoice or voiding
''' (inutilização) an unused invoice number, chosen by the public _enumFuncao field. The caller must
''' set _strEnvio, _strResposta, _enumFuncao and _oAguarde before the form is shown. The load
''' handler must also run first, because it gives _oComando the shared connection used when the
''' voiding is recorded. F12, either the button or the key, checks that a number was typed and calls
''' AtualizaNFe. AtualizaNFe looks the note up, builds the justification, hides this form during the
''' clsInvoicy call, then shows it again and displays the reply.
''' </summary>
Public Class FormCancelInutiNFe

    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oComando As New Conexao.GenericCommand

    Dim _sOperacao As String

    Public _oAguarde As FormAguarde

    Public _strEnvio As ClassPublicas.strEnvio
    Public _strResposta As ClassPublicas.strResposta
    Public _enumFuncao As clsInvoicy.enum_ADM

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Sair()
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' F12 can also arrive from the form KeyDown handler, which calls this method directly, so
        ' the Enabled check skips a second request while one is still running.
        If Not F12Button.Enabled Then Exit Sub

        Try

            F9Button.Enabled = False
            F12Button.Enabled = False

            If NotaInicialTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe o Número da Nota", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                NotaInicialTextBox.Select()

            Else
                ' The return value is ignored here, because AtualizaNFe reports its own outcome
                ' through message boxes.
                AtualizaNFe()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Runs on every path, including after an exception, so the form never stays with both
            ' buttons disabled.
            F9Button.Enabled = True
            F12Button.Enabled = True

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when a voiding was sent and recorded. The cancellation branch never sets
    ''' bRet, and any value of _enumFuncao other than the two handled ones does nothing and returns
    ''' False.
    ''' </summary>
    Private Function AtualizaNFe() As Boolean

        Dim drNota As DataRow
        Dim bRet As Boolean = False

        Dim _ClassNota As New Nota.NotaCliente

        Try
            ' Clears the reply text left by an earlier call, so DisplayMsg shows only messages
            ' from this request.
            clsInvoicy.LimparMensagens(_strResposta)

            _ClassNota.sCodCliente = Auxiliares.Publicas.drEmpresa("COD_LOJA")

            Select Case _enumFuncao

                Case clsInvoicy.enum_ADM.Cancelamento
                    If Nota.IniciarCancelamento(Me,
                                                NotaInicialTextBox.Text.Trim,
                                                _strEnvio.sSerie,
                                                _strEnvio.sModelo,
                                                drNota) Then

                        ' Strips CR, LF and tab without putting in spaces, then trims. For
                        ' example, "Erro de" + CRLF + "valor " becomes "Erro devalor".
                        _strEnvio.sJustificativa = rtbJustificativa.Text _
                                                                   .Replace(vbCr, "") _
                                                                   .Replace(vbLf, "") _
                                                                   .Replace(vbTab, "") _
                                                                   .Trim

                        ' The cancellation sends the number read from the row that
                        ' IniciarCancelamento found, not the text typed in the box.
                        _strEnvio.sNumeroInicial = drNota("NRO_NOTA")

                        ' An empty or all-whitespace justification falls back to a fixed sentence
                        ' followed by the seller code from _strEnvio.
                        If String.IsNullOrEmpty(_strEnvio.sJustificativa) Then
                            _strEnvio.sJustificativa = "Cancelado pelo Usuario " & _strEnvio.sCodVendedorSistema
                        End If

                        ' Hides this form so only the waiting form is seen. DoEvents lets the hide
                        ' repaint before the blocking clsInvoicy call runs.
                        Me.Hide()
                        Application.DoEvents()

                        clsInvoicy.XMLCancelamento(_oAguarde, _strEnvio, _strResposta)

                        Me.Show()

                        clsInvoicy.DisplayMsg(Me, _strResposta, "")
                    End If

                Case clsInvoicy.enum_ADM.Inutilizacao
                    If Nota.IniciarInutilizacao(Me,
                                                NotaInicialTextBox.Text.Trim,
                                                _strEnvio.sSerie,
                                                _strEnvio.sModelo,
                                                drNota) Then

                        _strEnvio.sJustificativa = rtbJustificativa.Text _
                                                                   .Replace(vbCr, "") _
                                                                   .Replace(vbLf, "") _
                                                                   .Replace(vbTab, "") _
                                                                   .Trim

                        ' Start and end are the same typed value, so exactly one number is voided.
                        ' For example, "123" gives the range 123 to 123.
                        _strEnvio.sNumeroInicial = NotaInicialTextBox.Text.Trim
                        _strEnvio.sNumeroFinal = NotaInicialTextBox.Text.Trim

                        If String.IsNullOrEmpty(_strEnvio.sJustificativa) Then
                            _strEnvio.sJustificativa = "Inutilizado pelo Usuario " & _strEnvio.sCodVendedorSistema
                        End If

                        Me.Hide()
                        Application.DoEvents()

                        ' The voiding is written to the database only when XMLInutilizacao returns
                        ' True. The first argument tells GravarNFeAdmExt whether the lookup
                        ' produced a row, and "I" marks the record as a voiding.
                        If clsInvoicy.XMLInutilizacao(_oAguarde, _strEnvio, _strResposta) Then
                            bRet = Nota.GravarNFeAdmExt(Me,
                                                        Not IsNothing(drNota),
                                                        _ClassNota.sCodCliente,
                                                        _strEnvio.sSerie,
                                                        _strEnvio.sModelo,
                                                        _strEnvio.sNumeroInicial,
                                                        "I",
                                                        _oComando.Connection,
                                                        Auxiliares.Auxiliar.TipoConexao.Padrao)
                        End If

                        ' Shows the reply even on failure, before the success box, so the user
                        ' sees any rejection text.
                        clsInvoicy.DisplayMsg(Me, _strResposta, "")

                        If bRet Then
                            MessageBox.Show(Me,
                                        "Inutilização Efetuada com Sucesso !",
                                        "Atenção",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        End If

                    End If

            End Select

        Catch ex As Exception
            bRet = False
            MessageBox.Show(Me, ex.Message, "Erro AtualizaNfe", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' If an exception was thrown while the form was hidden, this brings it back into view.
            If Not Me.Visible Then
                Me.Show()
            End If

        End Try

        Return bRet

    End Function

    Private Sub FormCancelInutiNFe_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' Must run before AtualizaNFe, because the voiding record is saved through this
            ' command's connection.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            lblNotaInicial.Text = "Nota"
            NotaInicialTextBox.TextAlign = HorizontalAlignment.Right

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCancelInutiNFe_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Picks the wording by _enumFuncao, then shows a success or failure message for the given note
    ''' number.
    ''' </summary>
    Private Sub MensagemRetorno(sNroNota As String, bRealizou As String)
        Try
            Select Case _enumFuncao

                Case clsInvoicy.enum_ADM.Cancelamento
                    If bRealizou Then
                        MessageBox.Show(Me,
                                        "Nota " & sNroNota & " Cancelada Com Sucesso !",
                                        "Atenção",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Me,
                                        "Nota " & sNroNota & " Não Cancelada !",
                                        "Atenção",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                    End If

                Case clsInvoicy.enum_ADM.Inutilizacao
                    If bRealizou Then
                        MessageBox.Show(Me,
                                        "Nota " & sNroNota & " Inutilizada Com Sucesso !",
                                        "Atenção",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Me,
                                        "Nota " & sNroNota & " Não Inutilizada !",
                                        "Atenção",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MensagemRetorno", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub Sair()
        Me.Close()
    End Sub

    Private Sub NotaInicialTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NotaInicialTextBox.KeyPress
        ' Limits the box to digits, so the value passed to the lookups and sent as the number
        ' range is numeric.
        SomenteNumero_KeyPress(sender, e)
    End Sub

    ''' <summary>
    ''' Pressing Enter in the number box moves focus to the justification box. The name is compared
    ''' in upper case, and other senders are ignored.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaInicialTextBox.KeyDown

        If e.KeyValue <> CInt(Keys.Enter) Then Exit Sub

        Try
            Select Case sender.name.ToString.ToUpper()
                Case "NOTAINICIALTEXTBOX" : rtbJustificativa.Select()
                Case Else : Exit Sub
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub FormCancelInutiNFe_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            ' F9 closes the form and F12 runs the same path as the F12 button, including its
            ' Enabled guard.
            Select Case e.KeyValue
                Case CInt(Keys.F9) : F9Button_Click(sender, New EventArgs)
                Case CInt(Keys.F12) : F12Button_Click(sender, New EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCancelInutiNFe_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SomenteNumero_KeyPress(sender As Object, e As KeyPressEventArgs)
        Try
            ' Control characters such as Backspace still pass, so editing keys keep working. Every
            ' other non-digit key is discarded.
            If (Not Char.IsDigit(e.KeyChar)) And (Not Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SomenteNumero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
