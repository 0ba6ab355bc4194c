' Runs the function-key buttons and helper routines of a customer identification form: it opens a
' product dialog for the chosen customer or dependent, exits, cancels, and saves edited fields
' back into a shared customer DataRow. The customer and dependent rows and codes live in
' TorneRia.publica, which these handlers read, overwrite and clear. Each click handler disables
' its own button while it runs and shows any error in a message box, while the helper methods put
' their own name in front of the error and rethrow it to the caller. CarregaCombo fills the lookup
' combos through the shared _oComando and _oADO. Conectar chooses an online or a local connection
' and attaches it to _oComando, which those reads then use.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Threading.Thread
Imports Conexao.ADOSeven
Imports Conexao
Imports Conexao.Util
Imports Auxiliares
Imports Almevik.ProPublicas
Imports FormDep001.frmDepen001
Imports FormCli001

Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

#Region "Botões"

    ''' <summary>
    ''' Função que executa a crítica e preenchimento do pedido
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f7Button.Click
        ' The product form is created before the Try so the Finally block disposes it on every
        ' path, including when the dialog never opens.
        Dim oProduto As New produtosForm
        Try
            ' Skips the work if the button is already disabled; the button stays disabled while
            ' the modal dialog is open.
            If Me.f7Button.Enabled Then
                Me.f7Button.Enabled = False

                oProduto._sCodCliente = TorneRia.publica.sCodCliente

                ' The dependent code comes from oDepDepDataRow first and from oDepDataRow only as
                ' a fallback; when both are Nothing, _sCodDependente is left unset and the dialog
                ' gets only the customer code.
                If Not TorneRia.publica.oDepDepDataRow Is Nothing Then
                    oProduto._sCodDependente = TorneRia.publica.oDepDepDataRow.Item("COD_CONSUMIDOR")
                ElseIf Not TorneRia.publica.oDepDataRow Is Nothing Then
                    oProduto._sCodDependente = TorneRia.publica.oDepDataRow.Item("COD_CONSUMIDOR")
                End If
                oProduto.ShowDialog(Me)
            End If
            ' Sits outside the If, so it runs whether or not the dialog was shown, but an
            ' exception skips it.
            Me.f7Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oProduto.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Evento click sair da janela
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f9Button.Click
        Try
            If Me.f9Button.Enabled Then
                Me.f9Button.Enabled = False

                ' The shared customer and dependent rows are cleared only when _sChamada is empty
                ' or "I"; in any other call mode they stay set after the form exits.
                If String.IsNullOrEmpty(_sChamada) OrElse _sChamada = "I" Then
                    TorneRia.publica.oCliDataRow = Nothing
                    TorneRia.publica.oDepDataRow = Nothing
                    TorneRia.publica.oDepDepDataRow = Nothing
                End If

                Me._bSair = True
                Me.Sair()
                Me.f9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Evento click cancela pedido
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub F8Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f8Button.Click
        Try
            If Me.f8Button.Enabled Then
                Me.f8Button.Enabled = False
                ' Passing True makes cancelaOperacao ask for Yes/No confirmation before it resets
                ' anything.
                Me.cancelaOperacao(True)
                Me.f8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Salvar Alterações do cadastro
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f12Button.Click

        Try
            If Me.f12Button.Enabled Then
                Me.f12Button.Enabled = False

                ' There are three cases: a typed code with a loaded row saves and exits, a typed
                ' code without a row triggers the lookup, and an empty code with no row just
                ' exits; an empty code with a row already loaded does nothing.
                If Me.clienteTextBox.Text.Trim <> String.Empty _
                   AndAlso Not TorneRia.publica.oCliDataRow Is Nothing Then
                    ' Columns are written only when NeedUpdate reports a change, and then only the
                    ' columns whose trimmed screen value differs from the stored one, so unchanged
                    ' columns are never assigned.
                    If NeedUpdate() Then
                        UpdateRow()
                        'salva
                        With TorneRia.publica.oCliDataRow
                            ' Mask characters are stripped before the comparison, e.g.
                            ' "123.456.789-09" becomes "12345678909", so a masked entry equal to
                            ' the stored digits causes no write.
                            Dim nr_cfcpf As String = Me.nr_cfcpfTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", "")
                            If Trim(nr_cfcpf) <> Trim(.Item("CNPJ_CPF").ToString) Then .Item("CNPJ_CPF") = Trim(nr_cfcpf)

                            If Trim(nr_foneTextBox.Text) <> Trim(.Item("NRO_FONE").ToString) Then .Item("NRO_FONE") = Trim(nr_foneTextBox.Text)
                            If Trim(nr_DDDTextBox.Text) <> Trim(.Item("NRO_DDD").ToString) Then .Item("NRO_DDD") = Trim(nr_DDDTextBox.Text)
                            If Trim(nr_celTextBox.Text) <> Trim(.Item("NRO_CELULAR").ToString) Then .Item("NRO_CELULAR") = Trim(nr_celTextBox.Text)
                            If Trim(nr_faxTextBox.Text) <> Trim(.Item("NRO_FAX").ToString) Then .Item("NRO_FAX") = Trim(nr_faxTextBox.Text)
                            ' Same treatment for the postal code: "01234-567" is compared and
                            ' stored as "01234567".
                            Dim nr_cep As String = Me.nr_cepTextBox.Text.Replace("-", "").Replace(".", "")
                            If Trim(nr_cep) <> Trim(.Item("NRO_CEP").ToString) Then .Item("NRO_CEP") = Trim(nr_cep)

                            If Trim(ds_endTextBox.Text) <> Trim(.Item("NOME_LOGRADOURO").ToString) Then .Item("NOME_LOGRADOURO") = Trim(ds_endTextBox.Text)
                            If Trim(nro_imovelTextBox.Text) <> Trim(.Item("NRO_IMOVEL").ToString) Then .Item("NRO_IMOVEL") = Trim(nro_imovelTextBox.Text)
                            If Trim(ds_complTextBox.Text) <> Trim(.Item("COMPLEMENTO").ToString) Then .Item("COMPLEMENTO") = Trim(ds_complTextBox.Text)
                            If Trim(ds_bairTextBox.Text) <> Trim(.Item("BAIRRO").ToString) Then .Item("BAIRRO") = Trim(ds_bairTextBox.Text)
                            If Trim(ds_municTextBox.Text) <> Trim(.Item("MUNICIPIO").ToString) Then .Item("MUNICIPIO") = Trim(ds_municTextBox.Text)
                            ' Combo-backed columns compare the trimmed value that oPub.GetValuecbo
                            ' returns for the selected item against the stored text.
                            If Trim(oPub.GetValuecbo(ufComboBox.SelectedItem, "")) <> Trim(.Item("DSC_UF").ToString) Then .Item("DSC_UF") = Trim(oPub.GetValuecbo(ufComboBox.SelectedItem, ""))

                            If Trim(oPub.GetValuecbo(grupoComboBox.SelectedItem, "")) <> Trim(.Item("DSC_GRUPO").ToString) Then .Item("DSC_GRUPO") = Trim(oPub.GetValuecbo(grupoComboBox.SelectedItem, ""))
                            If Trim(nr_doc2TextBox.Text) <> Trim(.Item("INSC_ESTADUAL").ToString) Then .Item("INSC_ESTADUAL") = Trim(nr_doc2TextBox.Text)
                            If Trim(nr_docTextBox.Text) <> Trim(.Item("NRO_DOCUMENTO").ToString) Then .Item("NRO_DOCUMENTO") = Trim(nr_docTextBox.Text)
                            If Trim(contatoTextBox.Text) <> Trim(.Item("NOME_CONTATO").ToString) Then .Item("NOME_CONTATO") = Trim(contatoTextBox.Text)

                            If Trim(oPub.GetValuecbo(tpDocComboBox.SelectedItem, "")) <> Trim(.Item("DSC_TIPO_DOCUMENTO").ToString) Then .Item("DSC_TIPO_DOCUMENTO") = Trim(oPub.GetValuecbo(tpDocComboBox.SelectedItem, ""))
                            If Trim(oPub.GetValuecbo(setorComboBox.SelectedItem, "")) <> Trim(.Item("DSC_SETOR").ToString) Then .Item("DSC_SETOR") = Trim(oPub.GetValuecbo(setorComboBox.SelectedItem, ""))
                            If Trim(oPub.GetValuecbo(tpContComboBox.SelectedItem, "")) <> Trim(.Item("DSC_TIPO_CONTATO").ToString) Then .Item("DSC_TIPO_CONTATO") = Trim(oPub.GetValuecbo(tpContComboBox.SelectedItem, ""))
                            If Trim(CartaoTextBox.Text) <> Trim(.Item("COD_EXTERNO").ToString) Then .Item("COD_EXTERNO") = Trim(CartaoTextBox.Text)
                        End With
                    End If
                    ' Exits after a save whether or not any column was actually changed.
                    Me.Sair()
                ElseIf Me.clienteTextBox.Text.Trim <> String.Empty Then
                    ' A synthetic Enter key press reuses the lookup logic of the clienteTextBox
                    ' KeyPress handler instead of duplicating it.
                    clienteTextBox_KeyPress(Me.clienteTextBox, New KeyPressEventArgs(ChrW(Keys.Enter)))
                ElseIf TorneRia.publica.oCliDataRow Is Nothing Then
                    Me.Sair()
                End If
                Me.f12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' evento click no milhagem
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MilhagemCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MilhagemCheckBox.CheckedChanged
        Try
            ' Red text marks the option while it is checked; unchecking restores black.
            If Me.MilhagemCheckBox.Checked Then
                Me.MilhagemCheckBox.ForeColor = Color.Red
            Else
                Me.MilhagemCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MilhagemCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Metodos Publicos"

    ''' <summary>
    ''' Gives one background colour to the address, document, phone and combo fields; a value equal
    ''' to Nothing (Color.Empty) leaves all of them unchanged.
    ''' </summary>
    Private Sub AlterarCor(ByVal oColor As Color)
        Try
            If oColor <> Nothing Then
                Me.nr_cfcpfTextBox.BackColor = oColor
                Me.nr_cepTextBox.BackColor = oColor
                Me.ds_endTextBox.BackColor = oColor
                Me.nro_imovelTextBox.BackColor = oColor
                Me.ds_complTextBox.BackColor = oColor
                Me.ds_bairTextBox.BackColor = oColor
                Me.ds_municTextBox.BackColor = oColor
                Me.nr_foneTextBox.BackColor = oColor
                Me.dt_nscMaskedTextBox.BackColor = oColor
                Me.ufComboBox.BackColor = oColor
                Me.grupoComboBox.BackColor = oColor
                Me.setorComboBox.BackColor = oColor
                Me.SexoComboBox.BackColor = oColor
            End If
        Catch ex As Exception
            ' The method name is put in front of the message so the calling handler's message box
            ' shows where the failure happened.
            Throw New Exception("AlterarCor" & vbNewLine & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' bDisplayMsg changes meaning here: on entry it means "ask the user", and after the first If
    ''' it means "proceed". With False the reset always runs; with True it runs only on Yes, and No
    ''' is the default button.
    ''' </summary>
    Public Sub cancelaOperacao(ByVal bDisplayMsg As Boolean)
        Try
            If bDisplayMsg Then
                bDisplayMsg = (MessageBox.Show(Me, "Cancela Operação ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
            Else
                bDisplayMsg = True
            End If

            If bDisplayMsg Then
                ' Clears the customer and dependent codes and rows held in TorneRia.publica, then
                ' calls oPub.StructureManager with 'L'.
                codClienteString = String.Empty
                TorneRia.publica.oCliDataRow = Nothing
                TorneRia.publica.sCodCliente = String.Empty
                TorneRia.publica.oDepDataRow = Nothing
                TorneRia.publica.sCodDependente = String.Empty
                TorneRia.publica.oDepDepDataRow = Nothing
                oPub.StructureManager("L"c, Nothing, Nothing)

                ' Empties the form and disables the data fields before the buttons are reset.
                LimpaForm()
                HabilitaDesabilitaCampo(False)

                ' Returns the form to its starting state: only F12 and the customer code box stay
                ' enabled, and focus moves to that box for a new code.
                _bNovoCliente = False
                Me.f3Button.Enabled = False
                Me.f5Button.Enabled = False
                Me.F6Button.Enabled = False
                Me.f7Button.Enabled = False
                Me.f8Button.Enabled = False
                Me.f12Button.Enabled = True
                Me.dependTextBox.Enabled = False
                Me.clienteTextBox.Enabled = True
                Me.clienteTextBox.Focus()

            End If

        Catch ex As Exception
            ' Rethrows with the method name, leaving the message box to F8Button_Click.
            Throw New Exception("CancelaOperacao" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each lookup is read into a new DataTable through the shared _oComando, and every description
    ''' is added trimmed; the combos are never cleared first, so a second call adds the items again.
    ''' </summary>
    Public Sub CarregaCombo()
        Try
            Dim dt As DataTable

            dt = New DataTable

            _oComando.CommandText = TorneRia.ComandoTxt.UF(String.Empty)

            ' If the read fails or returns no rows, the combo still ends up with the empty item
            ' added below.
            If _oADO.GenericReadSql(dt, _oComando, "UF", Nothing, True) Then
                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        ufComboBox.Items.Add(dt.Rows(i).Item("DSC_UF").ToString.Trim)
                    Next
                End If
            End If
            ' The empty item at the end of the list lets the user pick "no value".
            ufComboBox.Items.Add("")

            '1
            dt = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Grupo(String.Empty)

            If _oADO.GenericReadSql(dt, _oComando, "TB_GRUPO", Nothing, True) Then
                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        grupoComboBox.Items.Add(dt.Rows(i).Item("DSC_GRUPO").ToString.Trim)
                    Next
                End If
            End If
            grupoComboBox.Items.Add("")

            '2
            dt = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Setor(String.Empty)

            If _oADO.GenericReadSql(dt, _oComando, "TB_SETOR", Nothing, True) Then
                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        setorComboBox.Items.Add(dt.Rows(i).Item("DSC_SETOR").ToString.Trim)
                    Next
                End If
            End If
            setorComboBox.Items.Add("")

            '3
            dt = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Tipo_Documento(String.Empty)

            If _oADO.GenericReadSql(dt, _oComando, "TB_SETOR", Nothing, True) Then
                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        tpDocComboBox.Items.Add(dt.Rows(i).Item("DSC_TIPO_DOCUMENTO").ToString.Trim)
                    Next
                End If
            End If
            tpDocComboBox.Items.Add("")

            ' This condition is always true because the empty item was just added, so the default
            ' lookup runs every time. It queries with "2" and sets the combo text from the first
            ' row returned.
            If tpDocComboBox.Items.Count > 0 Then
                _oComando.CommandText = TorneRia.ComandoTxt.Tipo_Documento("2")
                If _oADO.GenericReadSql(dt, _oComando, "Documento", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        Me.tpDocComboBox.Text = dt.Rows(0).Item("DSC_TIPO_DOCUMENTO").ToString
                    End If
                End If
            End If

            '4
            dt = New DataTable
            _oComando.CommandText = TorneRia.ComandoTxt.Tipo_Contato(String.Empty)

            If _oADO.GenericReadSql(dt, _oComando, "TB_TIPO_CONTATO", Nothing, True) Then
                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        tpContComboBox.Items.Add(dt.Rows(i).Item("DSC_TIPO_CONTATO").ToString.Trim)
                    Next
                End If
            End If
            tpContComboBox.Items.Add("")

        Catch ex As Exception
            ' Rethrows with the method name so the caller knows which routine failed.
            Throw New Exception("CarregaCombo" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draw handler: the selected item gets a LightSeaGreen background, other items the
    ''' control's back colour. When Index is -1 only the background and focus rectangle are drawn.
    ''' sender is late-bound, so it must expose Items.
    ''' </summary>
    Private Sub ComboBoxDrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Try
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim g As Graphics = e.Graphics
                Dim itemTextBrush As Brush = New SolidBrush(e.ForeColor)
                Dim itemBackgroundBrush As Brush
                If e.State.HasFlag(DrawItemState.Selected) Then
                    itemBackgroundBrush = New SolidBrush(Color.LightSeaGreen)
                Else
                    itemBackgroundBrush = New SolidBrush(e.BackColor)
                End If
                g.FillRectangle(itemBackgroundBrush, e.Bounds)
                e.Graphics.DrawString(sender.Items(e.Index).ToString(), e.Font, itemTextBrush, e.Bounds, StringFormat.GenericDefault)
                ' Both brushes are created for each item, so they are disposed right after each
                ' item is drawn.
                itemBackgroundBrush.Dispose()
                itemTextBrush.Dispose()
            End If
            e.DrawFocusRectangle()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComboBoxDrawItem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Tries the online database only when bOnline is True on entry and falls back to local. By
    ''' reference it reports: online success gives bOnline True and sOnline "0", local success gives
    ''' False and "1", and total failure gives "2". Example: online throws, local succeeds, so the
    ''' result is True with "1".
    ''' </summary>
    Private Function Conectar(ByRef bOnline As Boolean, ByRef sOnline As String) As Boolean
        Dim oServer As Server = Nothing
        Try

            ' DoEvents and Refresh repaint the form before the blocking connection attempt.
            Application.DoEvents()
            Me.Refresh()

            Conectar = False

            ' A False bOnline skips this block, leaving Conectar False so that only the local
            ' attempt runs.
            If bOnline Then
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Conectando Banco Online"
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' An exception from the online attempt is swallowed so control falls through to
                ' the local attempt.
                Try
                    Conectar = VerDadosInicial(Me, oServer, GenericCommand.GenericConnection, False, False, sCodLoja, False, False, False, Auxiliar.TipoConexao.Online, False)
                    ' Set even when VerDadosInicial returns False; the local branch then
                    ' overwrites it, so _tpConexao always reflects the last attempt.
                    _tpConexao = Auxiliar.TipoConexao.Online
                    _oMsg.Close()
                Catch ex As Exception
                    Conectar = False
                    _oMsg.Close()
                End Try

            End If

            If Conectar = False Then

                Application.DoEvents()
                Me.Refresh()

                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Conectando Banco Local"
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                oServer = Nothing
                Conectar = VerDadosInicial(Me, oServer, GenericCommand.GenericConnection, False, False, sCodLoja, False, False, False, Auxiliar.TipoConexao.Local, False)
                _tpConexao = Auxiliar.TipoConexao.Local
                _oMsg.Close()
                If Conectar Then
                    bOnline = False
                    sOnline = "1"
                Else
                    sOnline = "2"
                End If
            Else
                bOnline = True
                sOnline = "0"
            End If

            ' The shared command gets GenericCommand.GenericConnection after any attempt, even
            ' when both attempts failed.
            _oComando.Connection = GenericCommand.GenericConnection

        Catch ex As Exception
            ' Rethrows with the method name so the caller's message shows which step failed.
            Throw New Exception("Conectar" & vbNewLine & ex.Message)
        Finally
            ' FechaShow gets the alert on every exit, including exceptions thrown before the
            ' explicit Close calls.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

#End Region

End Class
