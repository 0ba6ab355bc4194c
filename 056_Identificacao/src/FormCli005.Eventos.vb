' Event handlers for a customer identification form. Enter in the customer box runs a search, may
' show an observations dialog, and then starts the order step. Enter in the dependent box runs a
' dependent search and may report a point balance. Enter in the data fields moves focus along a
' fixed chain that ends at f12Button. Function keys fire the matching button handlers, focus
' events recolor the text boxes, and the CPF/CNPJ and birth date fields are checked on validation.
' The handlers share state through publica.oCliDataRow, publica.oDepDataRow, _sTipo, _sOnline,
' _oComando and _oADO, which the searches fill before the later steps read them.
Imports Conexao
Imports Conexao.ADOSeven
Imports TorneRia
Imports Auxiliares

Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "S" when the mileage box is ticked and "N" otherwise, and also "N" if reading the
    ''' checkbox throws.
    ''' </summary>
    Public Function VerMilha() As Char
        Try
            If MilhagemCheckBox.Checked Then Return "S"c Else Return "N"c
        Catch ex As Exception
            Return "N"c
        End Try
    End Function
    ''' <summary>
    ''' Compares FLAG_SEXO without regard to case and defaults to MASCULINO, so "f" gives FEMININO,
    ''' while "M", null, blank or any other code gives MASCULINO.
    ''' </summary>
    Public Function VerSexo(ByVal drData As DataRow) As String
        Dim Ret As String = "MASCULINO"
        Try
            If GetValueDBNull(drData("FLAG_SEXO"), "").ToString().ToUpper() = "F" Then
                Ret = "FEMININO"
            ElseIf GetValueDBNull(drData("FLAG_SEXO"), "").ToString().ToUpper() = "M" Then
                Ret = "MASCULINO"
            End If
        Catch ex As Exception
            ' A missing column or other failure is rethrown with "VerSexo" added in front of the
            ' original message, so callers can see where it came from.
            Throw New Exception("VerSexo" & vbNewLine & ex.Message)
        End Try
        Return Ret
    End Function
    Private Sub clienteTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles clienteTextBox.KeyDown
        Dim sMsgObs As String = New String(String.Empty)
        Dim msg As FormObs = Nothing
        Try
            If e.KeyValue = Keys.Enter Then
                ' The box is disabled while the search runs so a second Enter cannot start a
                ' search that overlaps the first.
                clienteTextBox.Enabled = False

                ' The box is overwritten with the trimmed, SemAcento-processed text, so the search
                ' and the visible value are the same string.
                clienteTextBox.Text = objSTR.SemAcento(clienteTextBox.Text.Trim())
                _bLimite = False

                ' If the search fails, the box is re-enabled and all its text is selected, so the
                ' next keystrokes replace the rejected value.
                If Pesquisar(Trim(clienteTextBox.Text), _sTipo, _sOnline) = False Then
                    clienteTextBox.Enabled = True
                    clienteTextBox.Focus()
                    clienteTextBox.SelectionStart = 0
                    clienteTextBox.SelectionLength = clienteTextBox.Text.Length
                    clienteTextBox.SelectAll()
                Else
                    clienteTextBox.Enabled = False

                    ' This step relies on Pesquisar having filled publica.oCliDataRow. It is
                    ' skipped when _sOnline is "2" or the customer type is ENT_PALM.
                    If _sOnline <> "2" AndAlso publica.oCliDataRow("COD_TIPO_CLIENTE") <> Auxiliar.tipoClienteEnum.ENT_PALM Then
                        ' CheckObs fills sMsgObs when it returns True; the modal dialog shows that
                        ' text and is disposed as soon as it closes.
                        If CheckObs(publica.sCodCliente, "1", sMsgObs) Then
                            msg = New FormObs()
                            msg.textObs.Text = sMsgObs
                            msg.ShowDialog(Me)
                            msg.Dispose()

                        End If
                        ' encomenda runs whether or not an observation was shown.
                        encomenda(Me)
                    End If
                End If
            End If
        Catch ex As Exception
            ' On any error the box is re-enabled so the user can retry; after a successful search
            ' it stays disabled.
            MessageBox.Show(Me, ex.Message, "Erro clienteTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
            clienteTextBox.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Setting Handled drops any character in this list before it reaches the box. Letters, digits,
    ''' spaces and control keys such as Enter and Backspace still get through.
    ''' </summary>
    Private Sub clienteTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles clienteTextBox.KeyPress
        Dim sCaracter As String = "-/*+,.!@#$%¨&*`´^~:;?|\]}{[><'()"

        Try

            If sCaracter.IndexOf(e.KeyChar) >= 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro clienteTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
            clienteTextBox.Enabled = True
        End Try
    End Sub

    Private Sub dependTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dependTextBox.KeyPress
        Dim dtbPesquisa = New DataTable()

        Try

            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                dependTextBox.Enabled = False

                ' The dependent is looked up under the shared codClienteString, so a customer
                ' search must have set that value first.
                If pesquisardep(FormCli005.codClienteString, Trim(dependTextBox.Text), _sTipo, _sOnline) = False Then
                    dependTextBox.Enabled = True
                    dependTextBox.Focus()
                    dependTextBox.SelectionStart = 0
                    dependTextBox.SelectionLength = dependTextBox.Text.Length
                    dependTextBox.SelectAll()
                Else
                    dependTextBox.Enabled = False
                    ' Points are shown only when both rows exist, cMilhas is "S" in any case, and
                    ' both rows carry flag_milhagem exactly "S".
                    If Not publica.oCliDataRow Is Nothing AndAlso Not publica.oDepDataRow Is Nothing AndAlso cMilhas.ToString().ToUpper() = "S" AndAlso publica.oCliDataRow("flag_milhagem").ToString() = "S" AndAlso publica.oDepDataRow("flag_milhagem").ToString() = "S" Then
                        ' Starts at zero, so when _bFidelidade is set or the query returns no row,
                        ' the message reports 0 points.
                        dMilhas = 0D
                        If _bFidelidade = False Then
                            ' Brinde builds the SQL from the customer and consumer codes, and only
                            ' QTD_PONTO from the first returned row is used.
                            _oComando.CommandText = Brinde(publica.oCliDataRow("COD_CLIENTE").ToString(), publica.oDepDataRow("COD_CONSUMIDOR").ToString())
                            If _oADO.GenericReadSql(dtbPesquisa, _oComando, "Milhas", Nothing, True) AndAlso dtbPesquisa.Rows.Count > 0 Then
                                dMilhas = dtbPesquisa.Rows(0)("QTD_PONTO")
                            End If
                        End If

                        ' A negative balance shows no message; for example, no row gives
                        ' "<nome_consumidor> possui 0 Pontos".
                        If dMilhas >= 0 Then MessageBox.Show(Me, publica.oDepDataRow("nome_consumidor").ToString() & " possui " & CStr(dMilhas) & " Pontos", "Brinde", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "dependTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
            dependTextBox.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' On Enter, each field passes focus to the next one: cfcpf, DDD, fone, cep, end, nro_imovel,
    ''' compl, bair, munic, uf, dt_nsc, cel, fax, Milhagem, Sexo, grupo, contato, tpCont, doc2, doc,
    ''' tpDoc, setor and finally f12Button. Adding a control means adding it to Handles and to this
    ''' Select.
    ''' </summary>
    Private Sub Enter_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nr_cfcpfTextBox.KeyDown, nr_foneTextBox.KeyDown, nr_cepTextBox.KeyDown, ds_endTextBox.KeyDown, ds_complTextBox.KeyDown, ds_bairTextBox.KeyDown, ds_municTextBox.KeyDown, ufComboBox.KeyDown, nr_celTextBox.KeyDown, nr_faxTextBox.KeyDown, grupoComboBox.KeyDown, contatoTextBox.KeyDown, nr_doc2TextBox.KeyDown, nr_docTextBox.KeyDown, setorComboBox.KeyDown, tpDocComboBox.KeyDown, nro_imovelTextBox.KeyDown, tpContComboBox.KeyDown, dt_nscMaskedTextBox.KeyDown, nr_DDDTextBox.KeyDown, SexoComboBox.KeyDown, MilhagemCheckBox.KeyDown, CartaoTextBox.KeyDown

        Try
            If e.KeyValue = Keys.Enter Then

                ' The control name is read through late binding and upper-cased, so the Case
                ' labels must be the upper-case control names.
                Select Case DirectCast(sender, Object).name.ToString.ToUpper

                    Case "CARTAOTEXTBOX"
                        ' CartaoTextBox moves to the first enabled target among the dependent box,
                        ' the CPF box and f12Button; if none is enabled, it enables f3/f7 and the
                        ' data fields.
                        If dependTextBox.Enabled Then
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
                            Call HabilitaDesabilitaCampo(True)
                        End If

                    Case "CONTATOTEXTBOX"
                        tpContComboBox.Select()

                    Case "DS_BAIRTEXTBOX"
                        ds_municTextBox.Select()


                    Case "DS_COMPLTEXTBOX"
                        ds_bairTextBox.Select()

                    Case "DS_ENDTEXTBOX"
                        nro_imovelTextBox.Select()

                    Case "DS_MUNICTEXTBOX"
                        ufComboBox.Select()

                    Case "DT_NSCMASKEDTEXTBOX"
                        nr_celTextBox.Select()

                    Case "GRUPOCOMBOBOX"
                        contatoTextBox.Select()

                    Case "MILHAGEMCHECKBOX"
                        SexoComboBox.Select()

                    Case "NR_CELTEXTBOX"
                        nr_faxTextBox.Select()

                    Case "NR_CEPTEXTBOX"
                        ' VerificaCep runs before focus moves, so it sees the postal code the user
                        ' just confirmed.
                        VerificaCep()
                        ds_endTextBox.Select()

                    Case "NR_CFCPFTEXTBOX"
                        nr_DDDTextBox.Select()

                    Case "NR_DDDTEXTBOX"
                        nr_foneTextBox.Select()

                    Case "NR_DOCTEXTBOX"
                        tpDocComboBox.Select()

                    Case "NR_DOC2TEXTBOX"
                        nr_docTextBox.Select()

                    Case "NR_FAXTEXTBOX"
                        MilhagemCheckBox.Select()

                    Case "NR_FONETEXTBOX"
                        nr_cepTextBox.Select()

                    Case "NRO_IMOVELTEXTBOX"
                        ds_complTextBox.Select()

                    Case "SEXOCOMBOBOX"
                        grupoComboBox.Select()

                    Case "TPCONTCOMBOBOX"
                        nr_doc2TextBox.Select()

                    Case "TPDOCCOMBOBOX"
                        setorComboBox.Select()

                    Case "SETORCOMBOBOX"
                        f12Button.Select()


                    Case "UFCOMBOBOX"
                        dt_nscMaskedTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each function key calls its button's click handler only while that button is enabled, so
    ''' keys follow the same rules as the buttons. Keys typed in child controls reach this handler
    ''' only when the form's KeyPreview is set. Errors are ignored.
    ''' </summary>
    Private Sub FormCli005_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyValue
                Case Keys.F3
                    If f3Button.Enabled Then f3Button_Click(F6Button, New EventArgs())
                Case Keys.F5
                    If f5Button.Enabled Then f5Button_Click(F6Button, New EventArgs())
                Case Keys.F6
                    If F6Button.Enabled Then F6Button_Click(F6Button, New EventArgs())
                Case Keys.F7
                    If f7Button.Enabled Then F7Button_Click(f7Button, New EventArgs())
                Case Keys.F8
                    If f8Button.Enabled Then F8Button_Click(f8Button, New EventArgs())
                Case Keys.F9
                    If f9Button.Enabled Then F9Button_Click(f9Button, New EventArgs())
                Case Keys.F12
                    If f12Button.Enabled Then F12Button_Click(f12Button, New EventArgs())
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A text box is highlighted when it gains focus; color_LostFocus sets it back to white, and
    ''' Color_KeyPress also resets it on the first keystroke.
    ''' </summary>
    Private Sub Color_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles clienteTextBox.GotFocus, dependTextBox.GotFocus, nr_cfcpfTextBox.GotFocus, nr_foneTextBox.GotFocus, nr_cepTextBox.GotFocus, ds_endTextBox.GotFocus, ds_complTextBox.GotFocus, ds_bairTextBox.GotFocus, ds_municTextBox.GotFocus, nr_celTextBox.GotFocus, nr_faxTextBox.GotFocus, contatoTextBox.GotFocus, nr_doc2TextBox.GotFocus, nr_docTextBox.GotFocus, nro_imovelTextBox.GotFocus, nr_DDDTextBox.GotFocus, CartaoTextBox.GotFocus
        Try
            DirectCast(sender, Object).BackColor = Color.CornflowerBlue
        Catch ex As Exception

        End Try
    End Sub

    Private Sub color_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles clienteTextBox.LostFocus, dependTextBox.LostFocus, nr_cfcpfTextBox.LostFocus, nr_foneTextBox.LostFocus, nr_cepTextBox.LostFocus, ds_endTextBox.LostFocus, ds_complTextBox.LostFocus, ds_bairTextBox.LostFocus, ds_municTextBox.LostFocus, nr_celTextBox.LostFocus, nr_faxTextBox.LostFocus, contatoTextBox.LostFocus, nr_doc2TextBox.LostFocus, nr_docTextBox.LostFocus, nro_imovelTextBox.LostFocus, nr_DDDTextBox.LostFocus, CartaoTextBox.LostFocus

        Try
            DirectCast(sender, Object).BackColor = Color.White
        Catch ex As Exception

        End Try
    End Sub

#Region "Aparencia"

    Private Sub FormCli005_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Any keystroke resets the highlight, so a blue box is one that has focus and has not been
    ''' typed in yet. The BackColor check avoids repainting on every key.
    ''' </summary>
    Private Sub Color_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles clienteTextBox.KeyPress, dependTextBox.KeyPress, nr_cfcpfTextBox.KeyPress, nr_foneTextBox.KeyPress, nr_cepTextBox.KeyPress, ds_endTextBox.KeyPress, ds_complTextBox.KeyPress, ds_bairTextBox.KeyPress, ds_municTextBox.KeyPress, nr_celTextBox.KeyPress, nr_faxTextBox.KeyPress, contatoTextBox.KeyPress, nr_doc2TextBox.KeyPress, nr_docTextBox.KeyPress, nro_imovelTextBox.KeyPress, nr_DDDTextBox.KeyPress, CartaoTextBox.KeyPress
        Try
            If CType(DirectCast(sender, Object).BackColor, Color) <> Color.White Then
                DirectCast(sender, Object).BackColor = Color.White
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' On Enter, VerdtNasc decides where focus goes: a valid or blank date moves focus to
    ''' nr_celTextBox, and an invalid date keeps it in the date box.
    ''' </summary>
    Private Sub dt_nscMaskedTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dt_nscMaskedTextBox.KeyPress
        Try
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) AndAlso nr_celTextBox.Text.Replace("/", "") <> String.Empty AndAlso nr_celTextBox.Text.Replace("/", "") <> "" Then
                If VerdtNasc() = True Then
                    nr_celTextBox.Focus()
                Else
                    dt_nscMaskedTextBox.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dt_nscMaskedTextBox_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dt_nscMaskedTextBox.Validated
        Try
            ' Removing the slashes and trimming turns an untouched mask such as "  /  /    " into
            ' an empty string, so a blank date is not checked.
            If dt_nscMaskedTextBox.Text.Replace("/", "").Trim() <> String.Empty Then
                If VerdtNasc() = True Then
                    nr_celTextBox.Focus()
                Else
                    dt_nscMaskedTextBox.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "Verificando dados"

    ''' <summary>
    ''' A blank entry is skipped. A value that fails objAUX.ValidCGCPF is rejected. Otherwise
    ''' Cnpj_Cpf is queried with the current customer code, and any returned row is reported as a
    ''' duplicate, naming its COD_CLIENTE and NOME_FANTASIA.
    ''' </summary>
    Private Sub nr_cfcpfTextBox_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nr_cfcpfTextBox.Validated
        Dim dtbCnpjCpf As New DataTable
        Dim drdCnpjCpf As DataRow

        Try
            If Trim(nr_cfcpfTextBox.Text) <> String.Empty Then

                If objAUX.ValidCGCPF(Trim(nr_cfcpfTextBox.Text)) = False Then
                    MessageBox.Show(Me, "CPF\CNPJ Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' BeginInvoke queues the Select until the current focus change finishes, so
                    ' the focus move that triggered Validated does not override it.
                    BeginInvoke(New MethodInvoker(AddressOf nr_cfcpfTextBox.Select))
                    nr_cfcpfTextBox.SelectAll()
                Else
                    _oComando.CommandText = Cnpj_Cpf(Trim(nr_cfcpfTextBox.Text), String.Empty, publica.sCodCliente, True)
                    If _oADO.GenericReadSql(dtbCnpjCpf, _oComando, "TB_CLIENTE", Nothing, True) AndAlso dtbCnpjCpf.Rows.Count > 0 Then
                        drdCnpjCpf = dtbCnpjCpf.Rows(0)
                        MessageBox.Show(Me, "CPF\CNPJ Já Cadastrado Para Cliente " & vbNewLine & drdCnpjCpf("COD_CLIENTE") & " - " & drdCnpjCpf("NOME_FANTASIA") & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        drdCnpjCpf = Nothing
                        BeginInvoke(New MethodInvoker(AddressOf nr_cfcpfTextBox.Select))
                        nr_cfcpfTextBox.SelectAll()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro nr_cfcpfTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for a blank date or one that objAUX.TestData accepts; otherwise it shows a
    ''' message and returns False. Exceptions go to the caller, and both date handlers ignore them.
    ''' </summary>
    Public Function VerdtNasc() As Boolean
        Try
            If dt_nscMaskedTextBox.Text.Replace("/", "").Trim() <> String.Empty AndAlso objAUX.TestData(dt_nscMaskedTextBox.Text) = False Then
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
