''' <summary>
''' Dialog that collects one invoice reference (number, series, issue date and a 44-character access
''' key) and returns it through public fields. On load it copies any values already in _Ref into the
''' text boxes, locks the ones that were given, and builds a draft key from those fields plus the
''' sCodUf and sCnpf values held in _Ref. Leaving the number, series or date box rebuilds the draft
''' key. F12 checks the fields in order and, if all pass, appends _Ref to _strRef and closes with
''' _bSair False. F9 closes with _bSair True and appends nothing.
''' </summary>
Public Class FormReferencia

    ''' <summary>
    ''' Receives _Ref each time F12 succeeds, so the caller reads accepted references from here
    ''' after the form closes.
    ''' </summary>
    Public _strRef As New List(Of Referencia) 'Retorna todas as notas Informadas
    ''' <summary>
    ''' Read by PreencheTela during Load, so the caller must fill it before the form is shown. F12
    ''' then writes the typed values back into it.
    ''' </summary>
    Public _Ref As New Referencia
    ''' <summary>
    ''' After closing, True means the user left with F9 and False means a reference was accepted
    ''' with F12.
    ''' </summary>
    Public _bSair As Boolean = False

    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql

    '*** DataTable
    Private _dtNota As New DataTable
    Private _drNota As DataRow
    Private _oData As New Auxiliares.Data

    ''' <summary>
    ''' sCodUf and sCnpf are never set on this form; MontaChave only reads them to start the draft
    ''' key.
    ''' </summary>
    Public Structure Referencia
        Dim sSerie As String
        Dim sNota As String
        Dim sDtaEmissao As String
        Dim sChave As String
        Dim sTipo As String
        Dim sCodUf As String
        Dim sCnpf As String
    End Structure

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' The button is disabled while the handler runs, so a repeated click or a second F9
            ' press has no effect until it finishes.
            If F9Button.Enabled Then
                F9Button.Enabled = False

                Sair(True)

                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim Msg As String = String.Empty

        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False

                With _Ref
                    ' Checks run in screen order and stop at the first empty field. That field
                    ' gets focus and its message is shown, so only one problem is reported per
                    ' press.
                    If NotaTextBox.Text.Trim <> String.Empty Then
                        .sNota = NotaTextBox.Text
                    Else
                        Msg = "Preencha o Campo Nota Fiscal."

                        NotaTextBox.Select()
                    End If

                    If Msg = String.Empty Then
                        If SerieTextBox.Text.Trim <> String.Empty Then
                            .sSerie = SerieTextBox.Text
                        Else
                            Msg = "Preencha o Campo Serie."

                            SerieTextBox.Select()
                        End If
                    End If

                    If Msg = String.Empty Then
                        ' The mask's slashes are stripped before the empty test, so an untouched
                        ' date box counts as empty.
                        If EmissaoMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                            .sDtaEmissao = EmissaoMaskedTextBox.Text
                        Else
                            Msg = "Preencha o Campo Data de Emissão."

                            EmissaoMaskedTextBox.Select()
                        End If
                    End If

                    If Msg = String.Empty Then
                        ' Dashes and spaces are removed only for the length test. For example, a
                        ' full key shown with separators passes only if 44 characters remain.
                        If ChaveMaskedTextBox.Text.Trim.Replace("-", "") <> String.Empty AndAlso ChaveMaskedTextBox.Text.Trim.Replace("-", "").Replace(" ", "").Length = 44 Then
                            ' The stored key has its dashes removed but keeps any inner spaces.
                            .sChave = ChaveMaskedTextBox.Text.Trim.Replace("-", "")
                        Else
                            Msg = "Preencha o Campo Chave de Acesso Corretamente."

                            ChaveMaskedTextBox.Select()
                        End If
                    End If

                    If Msg = String.Empty Then
                        Sair(False)
                    Else
                        MessageBox.Show(Me, Msg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End With

                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' LimpaTela runs before PreencheTela so that boxes not supplied by _Ref start blank.
    ''' MontaChave reads from the boxes, so it has to run after they are filled.
    ''' </summary>
    Private Sub FormReverencia_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            LimpaTela()
            PreencheTela()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReverencia_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LimpaTela()
        Try
            NotaTextBox.Text = String.Empty
            SerieTextBox.Text = String.Empty
            EmissaoMaskedTextBox.Text = String.Empty
            ChaveMaskedTextBox.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the key left to right from fixed-width parts: 2 for sCodUf, 4 from the date, 14 for
    ''' sCnpf, the literal "55", 3 for the series, 9 for the number and 10 trailing spaces. That
    ''' makes 44 characters when every part fits its width. A missing part becomes spaces of the
    ''' same width, so later parts stay in place.
    ''' </summary>
    Private Sub MontaChave()
        Dim sEmis As New String(String.Empty)
        Dim sChave As New String(String.Empty)

        Try
            With _Ref
                ' A non-empty sCodUf is used as is and is not padded or cut, so its length shifts
                ' every later part.
                If .sCodUf <> String.Empty Then
                    sEmis = .sCodUf
                Else
                    sEmis = Space(2)
                End If

                If EmissaoMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                    sChave = _oData.DToC(_oData.CToDT(EmissaoMaskedTextBox.Text), True)
                    sChave = sChave.Replace("/", "")
                    ' Takes four characters starting at index 2 of the formatted date once its
                    ' slashes are removed.
                    sChave = sChave.Substring(2, 4)
                    sEmis += sChave
                Else
                    sEmis += Space(4)
                End If

                ' PadL fills with zeros on the left, for example "123" becomes eleven zeros
                ' followed by "123".
                If .sCnpf <> String.Empty Then
                    sEmis += Auxiliares.Publicas.objSTR.PadL(.sCnpf, 14, "0"c)
                Else
                    sEmis += Space(14)
                End If

                sEmis += "55"

                If SerieTextBox.Text <> String.Empty Then
                    ' The series "1" becomes "001". The number "123" becomes "000000123" two lines
                    ' below.
                    sEmis += Auxiliares.Publicas.objSTR.PadL(SerieTextBox.Text, 3, "0"c)
                Else
                    sEmis += Space(3)
                End If

                If NotaTextBox.Text <> String.Empty Then
                    sEmis += Auxiliares.Publicas.objSTR.PadL(NotaTextBox.Text, 9, "0"c)
                Else
                    sEmis += Space(9)
                End If

                ' The last ten positions are left as spaces for the user to type.
                sEmis += Space(10)

                ChaveMaskedTextBox.Text = sEmis
                ' Places the cursor right after the filled part, so typing continues into the
                ' blank positions.
                ChaveMaskedTextBox.SelectionStart = sEmis.Trim.Length
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MontaChave", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PreencheTela()
        Try
            With _Ref
                ' A field passed in through _Ref is shown and locked. An empty one stays editable.
                If .sNota <> String.Empty Then
                    NotaTextBox.Text = .sNota
                    NotaTextBox.Enabled = False
                Else
                    NotaTextBox.Enabled = True
                End If

                If .sSerie <> String.Empty Then
                    SerieTextBox.Text = .sSerie
                    SerieTextBox.Enabled = False
                Else
                    SerieTextBox.Enabled = True
                End If

                If .sDtaEmissao <> String.Empty Then
                    EmissaoMaskedTextBox.Text = .sDtaEmissao
                    EmissaoMaskedTextBox.Enabled = False
                Else
                    EmissaoMaskedTextBox.Enabled = True
                End If

                ' A key passed in is kept. Otherwise a draft is built from the boxes just filled.
                If .sChave <> String.Empty Then
                    ChaveMaskedTextBox.Text = .sChave
                Else
                    MontaChave()
                End If

                ' When all three fields came prefilled, only the key is left to enter, so focus
                ' starts there.
                If NotaTextBox.Enabled = False AndAlso SerieTextBox.Enabled = False AndAlso EmissaoMaskedTextBox.Enabled = False Then
                    ChaveMaskedTextBox.Select()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Used by both buttons. Only the F12 path, with bSair False, appends _Ref before closing.
    ''' </summary>
    Private Sub Sair(bSair As Boolean)
        Try
            If bSair = False Then
                If Not IsNothing(_Ref) Then _strRef.Add(_Ref)
            End If

            _bSair = bSair

            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus in the order number, series, date, key, then the F12 button.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaTextBox.KeyDown, SerieTextBox.KeyDown, EmissaoMaskedTextBox.KeyDown, ChaveMaskedTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' The control's name is read through late binding on the sender object.
                Select Case sender.NAME
                    Case "NotaTextBox"
                        SerieTextBox.Select()
                    Case "SerieTextBox"
                        EmissaoMaskedTextBox.Select()
                    Case "EmissaoMaskedTextBox"
                        ChaveMaskedTextBox.Select()
                    Case "ChaveMaskedTextBox"
                        F12Button.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NotaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' F9 and F12 call the click handlers directly, so they follow the same Enabled guard as the
    ''' buttons.
    ''' </summary>
    Private Sub FormReferencia_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs())
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs())
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReferencia_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilding the key after each of these fields is validated keeps the draft in step with the
    ''' typed number, series and date. It also overwrites anything already typed into the key box.
    ''' </summary>
    Private Sub Campos_Validated(sender As Object, e As EventArgs) Handles NotaTextBox.Validated, SerieTextBox.Validated, EmissaoMaskedTextBox.Validated
        Try
            MontaChave()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
