' Saves edits to a client record and drives the keyboard and validation behaviour of the client
' form. UpdateRow builds a parameterized UPDATE on TB_CLIENTE from the form's controls and runs
' it. Only if that succeeds does it sync the consumer mileage flag and the contact row, and copy
' the edited values back into publica.oCliDataRow so the cached row matches the database.
' COD_SETOR and COD_GRUPO are written only while the cached row has none. Enter in the client or
' dependent box starts a search; function keys press the matching enabled button; the birth date
' and CPF/CNPJ fields are checked as they are left.
Imports Conexao
Imports Auxiliares
Imports TorneRia
Imports Almevik
Imports System.Data.SqlClient
Partial Public Class FormCli006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once the TB_CLIENTE update succeeded and the cached row was refreshed. Returns
    ''' False, after a message box, when the main update fails. Errors in the mileage step are
    ''' swallowed; errors in the contact step are rethrown.
    ''' </summary>
    Private Function UpdateRow() As Boolean
        Dim oSqlCommand As New SqlCommand
        Dim sCNPJ_CPF As String
        Dim sNrCep As String
        Dim sComando As String
        Dim oComando As New GenericCommand


        ' Only "-" and "/" are removed, so dots stay: "12.345.678/0001-90" becomes
        ' "12.345.678000190".
        sCNPJ_CPF = nr_cfcpfTextBox.Text.Replace("-", "").Replace("/", "")
        ' Removes "-" and "." from the CEP, e.g. "01.310-100" becomes "01310100".
        sNrCep = nr_cepTextBox.Text.Replace("-", "").Replace(".", "")
        ' Each piece ends with ", " so the optional COD_SETOR and COD_GRUPO assignments can be
        ' appended before the last piece, which closes the SET list and adds the WHERE.
        sComando = "Update TB_CLIENTE SET CNPJ_CPF=@cnpjcpf,NRO_CEP=@nrocep,NOME_LOGRADOURO=@nomeLogradouro, " &
            "NRO_IMOVEL=@nroimovel, COMPLEMENTO=@complemento, BAIRRO=@bairro, MUNICIPIO=@municipio, UF=@uf, INSC_ESTADUAL=@inscEstadual, " &
            "COD_TIPO_DOCUMENTO=@codTipoDocumento, NRO_DOCUMENTO=@nroDocumento, NRO_DDD=@nroDDD, NRO_fone=@nroTel, " &
            "NRO_FAX=@nroFax, NRO_Celular=@nroCel, DTA_NASCIMENTO=@dtaNasc, "

        ' An existing sector is never overwritten from the combo. This test is repeated when the
        ' parameter is added and when the cached row is refreshed; all three must agree, or the
        ' SQL would name @codSetor with no value bound, or the reverse.
        If publica.oCliDataRow.Item("COD_SETOR") Is DBNull.Value OrElse publica.oCliDataRow.Item("COD_SETOR").ToString = String.Empty Then

            sComando = sComando & "COD_SETOR=@codSetor, "
        End If


        If publica.oCliDataRow.Item("COD_GRUPO") Is DBNull.Value OrElse publica.oCliDataRow.Item("COD_GRUPO").ToString = String.Empty Then

            sComando = sComando & "COD_GRUPO=@codGrupo, "
        End If

        ' DTA_ALTERACAO comes from the server's GETDATE(), not from the client clock.
        sComando = sComando & "COD_LOJA=@CODLOJA, COD_USER=@CODUSER, " &
                        "FLAG_MILHAGEM=@MILHAGEM, FLAG_SEXO=@FLAGSEXO, " &
                        "DTA_ALTERACAO=GETDATE() Where COD_CLIENTE=@codCliente"


        ' Runs on the shared GenericCommand.GenericConnection rather than on a connection owned by
        ' this form.
        oComando.Connection = GenericCommand.GenericConnection
        oComando.CommandText = sComando

        ' SqlClient binds parameters by name, so the order of AddWithValue calls need not follow
        ' the SQL text; @dtaNasc, for example, is added before @nroDDD.
        With oComando.Parameters
            .AddWithValue("@cnpjcpf", sCNPJ_CPF)
            ' IIf evaluates both branches and yields an Object: either the cleaned CEP string or
            ' DBNull, depending on objAUX.TestNumero.
            .AddWithValue("@nrocep", IIf(objAUX.TestNumero(sNrCep), sNrCep, DBNull.Value))
            .AddWithValue("@nomeLogradouro", ds_endTextBox.Text)
            .AddWithValue("@nroimovel", IIf(objAUX.TestNumero(nro_imovelTextBox.Text), nro_imovelTextBox.Text, DBNull.Value))
            .AddWithValue("@complemento", ds_complTextBox.Text)
            .AddWithValue("@bairro", ds_bairTextBox.Text)
            .AddWithValue("@municipio", ds_municTextBox.Text)
            .AddWithValue("@uf", Diversos.GetCodTab(ufComboBox.SelectedItem, "UF", DBNull.Value))
            .AddWithValue("@inscEstadual", nr_doc2TextBox.Text)
            .AddWithValue("@codTipodocumento", Diversos.GetCodTab(tpDocComboBox.SelectedItem, "DOCUMENTO", DBNull.Value))
            .AddWithValue("@nroDocumento", nr_docTextBox.Text)
            .AddWithValue("@nroTel", nr_foneTextBox.Text)
            ' The birth date is converted with _oData.CToS only when objAUX.TestData accepts the
            ' masked text. Otherwise NULL is written, so a blank date clears the stored value.
            If objAUX.TestData(dt_nscMaskedTextBox.Text) Then
                .AddWithValue("@dtaNasc", _oData.CToS(dt_nscMaskedTextBox.Text))
            Else
                .AddWithValue("@dtaNasc", DBNull.Value)
            End If
            .AddWithValue("@nroDDD", nr_DDDTextBox.Text)
            .AddWithValue("@nroFax", nr_faxTextBox.Text)
            .AddWithValue("@nroCel", nr_celTextBox.Text)

            If publica.oCliDataRow.Item("COD_SETOR") Is DBNull.Value OrElse publica.oCliDataRow.Item("COD_SETOR").ToString = String.Empty Then
                .AddWithValue("@codSetor", Diversos.GetCodTab(setorComboBox.SelectedItem, "SETOR", DBNull.Value))
            End If

            If publica.oCliDataRow.Item("COD_GRUPO") Is DBNull.Value OrElse publica.oCliDataRow.Item("COD_GRUPO").ToString = String.Empty Then
                .AddWithValue("@codGrupo", Diversos.GetCodTab(grupoComboBox.SelectedItem, "GRUPO", DBNull.Value))
            End If

            ' codClienteString selects the row here. The follow-up statements take COD_CLIENTE
            ' from publica.oCliDataRow instead.
            .AddWithValue("@codCliente", codClienteString)
            ' When no drEmpresa row is loaded, COD_LOJA is set to NULL.
            If Not drEmpresa Is Nothing Then
                .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
            Else
                .AddWithValue("@CODLOJA", DBNull.Value)
            End If

            .AddWithValue("@CODUSER", ProPublicas.sUser)
            If MilhagemCheckBox.Checked = True Then
                .AddWithValue("@MILHAGEM", "S")
            Else
                .AddWithValue("@MILHAGEM", "N")
            End If
            ' The selected item is upper-cased before comparing: "Feminino" gives "F" and
            ' "Masculino" gives "M". No selection, or any other text, stores NULL.
            If Not SexoComboBox.SelectedItem Is Nothing AndAlso SexoComboBox.SelectedItem.ToUpper = "FEMININO" Then
                .AddWithValue("@FLAGSEXO", "F")
            ElseIf Not SexoComboBox.SelectedItem Is Nothing AndAlso SexoComboBox.SelectedItem.ToUpper = "MASCULINO" Then
                .AddWithValue("@FLAGSEXO", "M")
            Else
                .AddWithValue("@FLAGSEXO", DBNull.Value)
            End If

        End With

        ' Every later step, including the cache refresh, depends on this statement returning True.
        If _oADO.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
            Try
                ' TB_COnsumidor_princ is updated only when the checkbox is ticked and the client
                ' type is Consumidor. Unticking never writes "N" there. Any failure here is
                ' ignored so the save still completes.
                If VerMilha.ToString.ToUpper = "S" AndAlso publica.oCliDataRow.Item("cod_tipo_cliente") = Auxiliar.tipoClienteEnum.Consumidor Then
                    sComando = "Update TB_COnsumidor_princ SET FLAG_MILHAGEM=@MILHAGEM Where COD_CLIENTE=@codCliente "
                    ' The same command object is reused, so its old parameters are cleared before
                    ' the new text is set.
                    oComando.Parameters.RemoveAll()
                    oComando.CommandText = sComando
                    With oComando.Parameters
                        .AddWithValue("@MILHAGEM", VerMilha)

                        .AddWithValue("@codCliente", publica.oCliDataRow.Item("COD_CLIENTE"))
                    End With
                    _oADO.GenericExecSqlNonQuery(oComando, True, False, True, True)
                End If
            Catch ex As Exception
            End Try

            Try
                ' Three contact cases. If a contact sequence exists, that row is updated. If none
                ' exists and both the type and the name are filled, a row is inserted with
                ' sequence "1". If none exists and the name is empty but the cached row had a
                ' name, the contacts are deleted.
                If Not publica.oCliDataRow.Item("NS_CONTATO") Is DBNull.Value Then
                    sComando = "Update TB_CONTATO SET NOME_CONTATO=@nomeContato, " &
                        "COD_TIPO_CONTATO=@codTipoContato Where COD_CLIENTE=@codCliente And NS_CONTATO=@nsContato"

                    oComando.Parameters.RemoveAll()
                    oComando.CommandText = sComando


                    With oComando.Parameters
                        .AddWithValue("@nomeContato", Trim(contatoTextBox.Text))
                        .AddWithValue("@codTipoContato", Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value))
                        .AddWithValue("@codCliente", publica.oCliDataRow.Item("COD_CLIENTE"))
                        .AddWithValue("@nsContato", publica.oCliDataRow.Item("NS_CONTATO"))
                    End With

                    _oADO.GenericExecSqlNonQuery(oComando, True, False, True, True)

                ElseIf tpContComboBox.Text <> String.Empty AndAlso contatoTextBox.Text <> String.Empty Then
                    ' DSC_CONTATO receives the type combo's display text, while COD_TIPO_CONTATO
                    ' receives the code looked up for the same selection.
                    sComando = "insert INTO TB_CONTATO (COD_CLIENTE, NOME_CONTATO, COD_TIPO_CONTATO, DSC_CONTATO, NS_CONTATO) " & _
                    "Values (@codCliente, @nomeContato, @codTipoContato, @dscContato, @nsContato)"

                    oComando.Parameters.RemoveAll()
                    oComando.CommandText = sComando


                    With oComando.Parameters
                        .AddWithValue("@nomeContato", contatoTextBox.Text)
                        .AddWithValue("@codTipoContato", Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value))
                        .AddWithValue("@codCliente", publica.oCliDataRow.Item("COD_CLIENTE"))
                        .AddWithValue("@dscContato", tpContComboBox.Text)
                        .AddWithValue("@nsContato", "1")
                    End With

                    If _oADO.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                        ' Recording sequence "1" in the cached row makes the next save take the
                        ' update branch instead of inserting again.
                        publica.oCliDataRow.Item("NS_CONTATO") = "1"
                    End If

                ElseIf contatoTextBox.Text = "" OrElse contatoTextBox.Text = String.Empty Then
                    If publica.oCliDataRow.Item("NOME_CONTATO") IsNot DBNull.Value Then
                        ' Deletes every TB_CONTATO row of the client, not only one sequence.
                        sComando = "Delete from tb_contato where cod_cliente = @codCliente"
                        oComando.Parameters.RemoveAll()
                        oComando.CommandText = sComando

                        oComando.Parameters.AddWithValue("@codCliente", publica.oCliDataRow.Item("COD_CLIENTE"))
                        _oADO.GenericExecSqlNonQuery(oComando, True, False, True, True)
                    End If

                End If

            Catch ex As Exception
                ' The caller receives a message prefixed with "UpdateRow". The cached row below is
                ' then not refreshed, even though TB_CLIENTE was already updated.
                Throw New Exception("UpdateRow" & vbCrLf & ex.Message)
            End Try

            ' Mirrors the saved values into the cached row, trimmed. Phone, fax, cellphone, DDD,
            ' birth date, mileage and sex are not copied back here.
            With publica.oCliDataRow
                .Item("CNPJ_CPF") = Trim(sCNPJ_CPF)
                .Item("NRO_CEP") = Trim(sNrCep)
                .Item("NOME_LOGRADOURO") = Trim(ds_endTextBox.Text)
                ' Val turns the accepted text into a number, e.g. " 12 " becomes 12. The SQL
                ' parameter for this column received the raw text instead.
                .Item("NRO_IMOVEL") = IIf(objAUX.TestNumero(nro_imovelTextBox.Text), Val(Trim(nro_imovelTextBox.Text)), DBNull.Value)
                .Item("COMPLEMENTO") = Trim(ds_complTextBox.Text)
                .Item("BAIRRO") = Trim(ds_bairTextBox.Text)
                .Item("MUNICIPIO") = Trim(ds_municTextBox.Text)
                .Item("UF") = Diversos.GetCodTab(ufComboBox.SelectedItem, "UF", DBNull.Value)
                ' The cached row still holds its old value here, so this check matches the one
                ' used when the SQL was built.
                If publica.oCliDataRow.Item("COD_GRUPO") Is DBNull.Value OrElse publica.oCliDataRow.Item("COD_GRUPO").ToString = String.Empty Then
                    .Item("COD_GRUPO") = Diversos.GetCodTab(grupoComboBox.SelectedItem, "GRUPO", DBNull.Value)
                End If
                .Item("INSC_ESTADUAL") = nr_doc2TextBox.Text
                .Item("COD_TIPO_DOCUMENTO") = Diversos.GetCodTab(tpDocComboBox.SelectedItem, "DOCUMENTO", DBNull.Value)
                .Item("NRO_DOCUMENTO") = Trim(nr_docTextBox.Text)
                If publica.oCliDataRow.Item("COD_SETOR") Is DBNull.Value OrElse publica.oCliDataRow.Item("COD_SETOR").ToString = String.Empty Then
                    .Item("COD_SETOR") = Diversos.GetCodTab(setorComboBox.SelectedItem, "SETOR", DBNull.Value)
                End If
                .Item("COD_TIPO_CONTATO") = Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value)
                .Item("NOME_CONTATO") = Trim(contatoTextBox.Text)
            End With

            Return True
        Else
            MessageBox.Show(Me, "Problemas na Atualização de Cadastro", _
                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

    End Function


    ''' <summary>
    ''' Maps the mileage checkbox to "S" or "N"; UpdateRow calls it after the main update succeeds.
    ''' </summary>
    Public Function VerMilha() As Char

        Try


            If MilhagemCheckBox.Checked = True Then
                Return "S"
            Else
                Return "N"
            End If

        Catch ex As Exception
            Return "N"
        End Try
    End Function

    ''' <summary>
    ''' Enter runs the client search. The box is disabled while the search runs. On failure it is
    ''' re-enabled with its text selected for retyping; on success it stays disabled.
    ''' </summary>
    Private Sub clienteTextBox_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles clienteTextBox.KeyDown

        Dim sObs As String
        Dim frmObs As FormObs

        sObs = New String("")
        If e.KeyValue = Keys.Enter Then

            clienteTextBox.Enabled = False

            Try
                ' Accents are stripped from the trimmed text before it is searched, and the text
                ' box shows the stripped form.
                clienteTextBox.Text = objSTR.SemAcento(clienteTextBox.Text.Trim)
                _bLimite = False

                If Not Me.Pesquisar(Trim$(clienteTextBox.Text), _sTipo, _sOnline) Then
                    clienteTextBox.Enabled = True
                    clienteTextBox.Focus()
                    clienteTextBox.SelectionStart = 0
                    clienteTextBox.SelectionLength = clienteTextBox.Text.Length
                    clienteTextBox.SelectAll()
                Else
                    clienteTextBox.Enabled = False
                    ' The observation dialog and encomenda run only when _sOnline is not "2" and
                    ' the client type is not 6.
                    If _sOnline <> "2" AndAlso publica.oCliDataRow.Item("COD_TIPO_CLIENTE") <> 6 Then
                        If TorneRia.Publicas.CheckObs(publica.sCodCliente, "1", sObs) Then
                            frmObs = New FormObs
                            frmObs.textObs.Text = sObs
                            frmObs.ShowDialog(Me)
                            ' The modal dialog is disposed explicitly, since ShowDialog does not
                            ' dispose it on close.
                            frmObs.Dispose()
                        End If
                        encomenda()
                    End If


                End If

            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro clienteTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
                clienteTextBox.Enabled = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Any typed character found in sCaracteres is swallowed by setting Handled, e.g. "/" or "("
    ''' never reach the box. Letters, digits and spaces pass through.
    ''' </summary>
    Private Sub clienteTextBox_KeyPress(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles clienteTextBox.KeyPress

        Dim sCaracteres As String

        sCaracteres = "-/*+,.!@#$%¨&*`´^~:;?|\]}{[><'()"

        Try

            If sCaracteres.IndexOf(e.KeyChar) >= 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro clienteTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
            clienteTextBox.Enabled = True
        End Try
    End Sub


    ''' <summary>
    ''' Enter searches for a dependent of the current client. On success, points are shown only when
    ''' mileage is active (cMilhas is "S") and both the client and the dependent rows have
    ''' flag_milhagem "S".
    ''' </summary>
    Private Sub dependTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dependTextBox.KeyPress
        Dim dt As New DataTable
        Try

            If e.KeyChar = Chr(Keys.Enter) Then

                dependTextBox.Enabled = False

                If Not pesquisardep(codClienteString, Trim$(dependTextBox.Text), _sTipo, _sOnline) Then

                    dependTextBox.Enabled = True
                    dependTextBox.Focus()
                    dependTextBox.SelectionStart = 0
                    dependTextBox.SelectionLength = dependTextBox.Text.Length
                    dependTextBox.SelectAll()
                Else
                    dependTextBox.Enabled = False
                    'verificar ponto depender
                    If Not TorneRia.publica.oCliDataRow Is Nothing AndAlso Not TorneRia.publica.oDepDataRow Is Nothing AndAlso cMilhas.ToString.ToUpper = "S" AndAlso TorneRia.publica.oCliDataRow.Item("flag_milhagem").ToString = "S" AndAlso TorneRia.publica.oDepDataRow.Item("flag_milhagem").ToString = "S" Then
                        ' Reset to 0 so that a query with no rows still reports "0 ponto(s)". The
                        ' message appears for any non-negative QTD_PONTO.
                        dMilhas = 0
                        _oComando.CommandText = TorneRia.ComandoTxt.Brinde(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE").ToString, TorneRia.publica.oDepDataRow.Item("COD_CONSUMIDOR").ToString)
                        If _oADO.GenericReadSql(dt, _oComando, "Milhas", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                            dMilhas = dt.Rows(0).Item("QTD_PONTO")

                        End If
                        If dMilhas >= 0 Then
                            MessageBox.Show(Me, String.Concat(TorneRia.publica.oDepDataRow.Item("nome_consumidor").ToString, " possui ", CStr(dMilhas), " ponto(s)"), "Brinde", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
            dependTextBox.Enabled = True

        End Try

    End Sub

    ''' <summary>
    ''' A function key acts only when its button is enabled, so the keyboard cannot bypass a
    ''' disabled action. Any exception is silently dropped.
    ''' </summary>
    Private Sub FormCli005_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyValue

                Case Keys.F3
                    If f3Button.Enabled Then
                        f3Button_Click(F6Button, New System.EventArgs)
                    End If

                Case Keys.F5
                    If f5Button.Enabled Then
                        f5Button_Click(F6Button, New System.EventArgs)
                    End If

                Case Keys.F6
                    If F6Button.Enabled Then
                        F6Button_Click(F6Button, New System.EventArgs)
                    End If

                Case Keys.F7
                    If f7Button.Enabled Then
                        F7Button_Click(f7Button, New System.EventArgs)
                    End If

                Case Keys.F8
                    If f8Button.Enabled Then
                        F8Button_Click(f8Button, New System.EventArgs)
                    End If

                Case Keys.F9
                    If f9Button.Enabled Then
                        F9Button_Click(f9Button, New System.EventArgs)
                    End If

                Case Keys.F12
                    If f12Button.Enabled Then
                        F12Button_Click(f12Button, New System.EventArgs)
                    End If

            End Select

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves on to the cellphone box only when that box is not empty and the date is valid.
    ''' An invalid date keeps focus on the date field.
    ''' </summary>
    Private Sub dt_nscMaskedTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dt_nscMaskedTextBox.KeyPress

        Try
            If e.KeyChar = Chr(Keys.Enter) Then
                If nr_celTextBox.Text.Replace("/", "") <> String.Empty AndAlso nr_celTextBox.Text.Replace("/", "") <> "" Then
                    If Me.VerdtNasc = True Then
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
    ''' A typed birth date is checked when the field is left with the mouse or Tab.
    ''' </summary>
    Private Sub dt_nscMaskedTextBox_Validated(sender As Object, e As EventArgs) Handles dt_nscMaskedTextBox.Validated
        Try

            ' A mask holding only slashes and spaces counts as empty and is not checked.
            If dt_nscMaskedTextBox.Text.Replace("/", "").Trim() <> String.Empty Then
                If Me.VerdtNasc = True Then
                    nr_celTextBox.Focus()

                Else
                    ' BeginInvoke defers the Select until the current focus change finishes;
                    ' selecting directly inside Validated would be overridden by that change.
                    BeginInvoke(New MethodInvoker(AddressOf dt_nscMaskedTextBox.Select))
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' A blank value is skipped. An invalid CPF/CNPJ, or one already used by another client, shows
    ''' a warning and sends focus back to the field. The other client's code and NOME_FANTASIA are
    ''' named in the warning.
    ''' </summary>
    Private Sub nr_cfcpfTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles nr_cfcpfTextBox.Validated
        Dim dt As New DataTable
        Dim dr As DataRow

        Try

            If Trim(nr_cfcpfTextBox.Text) <> String.Empty Then

                If objAUX.ValidCGCPF(Trim(nr_cfcpfTextBox.Text)) = False Then
                    MessageBox.Show(Me, "CPF\CNPJ Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    BeginInvoke(New MethodInvoker(AddressOf nr_cfcpfTextBox.Select))
                    nr_cfcpfTextBox.SelectAll()

                Else
                    'confirma se esta cadastrado
                    _oComando.CommandText = TorneRia.ComandoTxt.Cnpj_Cpf(Trim(nr_cfcpfTextBox.Text), String.Empty, String.Empty, True)
                    If _oADO.GenericReadSql(dt, _oComando, "TB_CLIENTE", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        dr = dt.Rows(0)


                        MessageBox.Show(Me, "CPF\CNPJ Já Cadastrado Para Cliente " & vbCrLf & dr.Item("COD_CLIENTE") & " - " & dr.Item("NOME_FANTASIA") & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        dr = Nothing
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
    ''' Returns True for a blank date or one accepted by objAUX.TestData. Otherwise it shows "Data
    ''' inválida." and returns False. Exceptions are rethrown to the caller.
    ''' </summary>
    Public Function VerdtNasc() As Boolean
        Try
            If dt_nscMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                If Not objAUX.TestData(dt_nscMaskedTextBox.Text) Then

                    MessageBox.Show(Me, "Data inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

End Class
