' Saves the client being edited or created and handles focus, caret and colour behaviour for
' several fields of the client form. The F12 handler has two paths. In new-client mode it checks
' the permission, looks up the typed code and CNPJ/CPF among existing clients, and then inserts,
' rejects a duplicate or offers a new code. In edit mode it rechecks a changed CNPJ/CPF before
' calling Verifica. Both paths then reconcile the mileage flag with its checkbox, reload the
' current row through oFuncao.Conferencia and refresh the table, using form-level state such as
' bF4, bIden, drpesquisar and oMsg.
Imports Almevik 'Chamada da Biblioteca de Funções Diversas...
Imports Conexao
Imports Conexao.ADOSeven
Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enabled again on every change of TipoClienteComboBox, and its whole text is selected on
    ''' focus by Campos_SelectAll.
    ''' </summary>
    Public WithEvents DiasdeCarenciaTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Opens the cleanup dialog only for users allowed function 423; see LimpezaButton_Click.
    ''' </summary>
    Public WithEvents LimpezaButton As System.Windows.Forms.Button

#Region "Botoes Anterior, Proximo, Primêiro, Ultimo e Novo"


    ''' <summary>
    ''' Runs the save in three stages: validation and insert or update according to bIden and bF4,
    ''' then mileage reconciliation, then reloading the row and table. Every early Exit Sub
    ''' re-enables F12Button first, and any new exit must do the same or the button stays disabled.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles F12Button.Click
        Dim bBloqCreditoCli As Boolean = True
        Dim dtClientes As New DataTable
        Dim dtCnpj As New DataTable
        Dim strsql As String = New String(String.Empty)

        ' Created up front so the Catch block and the later FechaShow calls always have an alert
        ' to close, even if no wait message was shown.
        oMsg = New Auxiliares.FrmShowAlert

        Try
            ' The Enabled check followed by disabling the button stops a second click from
            ' starting another save while this one runs.
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' The promotion check runs only when cConvenio converts to "O".
                If CStr(cConvenio) = "O" Then VerificaPromocao()
                ' When bIden is set, only the name and code are required and no duplicate lookups
                ' are made before Inserir.
                If Not bIden Then
                    ' A True bF4 is the new-client path; it is cleared at the end of a successful
                    ' insert, so later saves take the edit path.
                    Select Case bF4

                        Case True
                            If ClienteTextBox.Text = String.Empty Or _
                                CodigoTextBox.Text = String.Empty Then
                                MessageBox.Show("Nome ou Código do Cliente Não Informado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                If CodigoTextBox.Text = String.Empty Then
                                    CodigoTextBox.Focus()
                                Else
                                    ClienteTextBox.Focus()
                                End If
                                F12Button.Enabled = True
                                Exit Sub
                            Else
                                Dim strModulo As String = ""
                                ' Permission 616 makes CNPJ/CPF optional. Without it, an empty or
                                ' blank CNPJ/CPF stops the save and puts focus on that field.
                                If Conexao.Permissao.Autoriza_Modulo_Funcao(616, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, strModulo, False) Then
                                    'Comentado para cliente Cliente CNPJ/CPF Opcionais
                                Else
                                    If CnpjCpfTextBox.Text.Trim = String.Empty Then
                                        MessageBox.Show(Me, "CNPJ/CPF Não Informado ! Verifique.", _
                                      "Atenção", MessageBoxButtons.OK, _
                                      MessageBoxIcon.Information)
                                        CnpjCpfTextBox.Focus()
                                        F12Button.Enabled = True
                                        Exit Sub
                                    End If
                                End If

                                ' Single quotes are doubled so the value stays inside the SQL
                                ' literal; for example, O'NEIL is sent as 'O''NEIL'.
                                strsql = TorneRia.ComandoTxt.selectClienteProperty & "where tb_cliente.cod_cliente = '" & Trim(CodigoTextBox.Text).Replace("'", "''") & "'"
                                oComando.Connection = GenericCommand.GenericConnection
                                oComando.CommandText = strsql
                                _oAdo.GenericReadSql(dtClientes, oComando, "Cliente", , True)

                                ' When CNPJ/CPF is empty the second lookup is skipped, so dtCnpj
                                ' stays empty and cannot block the insert.
                                If Not (CnpjCpfTextBox.Text = String.Empty) Then
                                    strsql = TorneRia.ComandoTxt.selectClienteProperty & "where tb_cliente.cnpj_cpf = '" & Trim(CnpjCpfTextBox.Text).Replace("'", "''") & "'"
                                    oComando.Connection = GenericCommand.GenericConnection
                                    oComando.CommandText = strsql
                                    _oAdo.GenericReadSql(dtCnpj, oComando, "Cliente", , True)
                                End If
                                ' The two lookups give four cases. Neither found means insert;
                                ' only the CNPJ/CPF found means reject; only the code found means
                                ' offer a new code; both found means reject.
                                If dtClientes.Select.Length = 0 And _
                                    dtCnpj.Select.Length = 0 Then
                                    ' Replaces any earlier alert with a wait message. DoEvents
                                    ' lets it paint before the blocking insert work starts.
                                    Auxiliares.Auxiliar.FechaShow(oMsg)
                                    oMsg = New Auxiliares.FrmShowAlert
                                    oMsg.lblMSG.Text = "Aguarde..."
                                    oMsg.Show(Me)
                                    oMsg.Refresh()
                                    System.Windows.Forms.Application.DoEvents()
                                    ' The group combo is put back to _sDscGrupoCad before
                                    ' inserting, whenever that value is set and differs from the
                                    ' text shown.
                                    If _sDscGrupoCad <> String.Empty AndAlso GrupoComboBox.Text <> _sDscGrupoCad Then GrupoComboBox.Text = _sDscGrupoCad
                                    Inserir()
                                    bF4 = False
                                    ' Passing "atualizar" with the new code makes Conferencia
                                    ' position drpesquisar on the inserted client, which
                                    ' PreencheForm then shows.
                                    oFuncao.Conferencia(objTable, drpesquisar, Trim(CodigoTextBox.Text), "atualizar", TorneRia.Formrelcli.sGrupo, TorneRia.Formrelcli.sSetor, TorneRia.Formrelcli.sTipo, TorneRia.Formrelcli.sSexo)

                                    PreencheForm(drpesquisar)
                                    ClienteTextBox.Focus()
                                    Lertabela()
                                    habilitabotao(True)
                                    Auxiliares.Auxiliar.FechaShow(oMsg)

                                ElseIf dtClientes.Select.Length = 0 And _
                                    dtCnpj.Select.Length <> 0 Then
                                    Auxiliares.Auxiliar.FechaShow(oMsg)
                                    MessageBox.Show(Me, "CNPJ/CPF Já Cadastrado Para o Cliente : " & _
                                                    dtCnpj.Rows(0).Item("nome_fantasia").ToString & ".", _
                                           "Atenção", MessageBoxButtons.OK, _
                                           MessageBoxIcon.Information)
                                    CnpjCpfTextBox.SelectAll()
                                    F12Button.Enabled = True
                                    Exit Sub
                                ElseIf dtClientes.Select.Length <> 0 And _
                                   dtCnpj.Select.Length = 0 Then
                                    Auxiliares.Auxiliar.FechaShow(oMsg)
                                    ' The default button is No. No returns to the code field if it
                                    ' can be edited; otherwise it redisplays the current row, if
                                    ' one exists, and carries on.
                                    If MessageBox.Show(Me, "Código Já Cadastrado Para o Cliente " & _
                                          dtClientes.Rows(0).Item("nome_fantasia") & ", Gerar Novo Código ?", "Atenção", MessageBoxButtons.YesNo, _
                                          MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                        If CodigoTextBox.Enabled Then
                                            CodigoTextBox.Focus()
                                            CodigoTextBox.SelectAll()
                                            F12Button.Enabled = True
                                            Exit Sub
                                        Else
                                            If Not drpesquisar Is Nothing Then
                                                PreencheForm(drpesquisar)
                                                ClienteTextBox.Focus()
                                            End If
                                        End If
                                    Else
                                        Dim txtInt As String = New String(String.Empty)
                                        oMsg = New Auxiliares.FrmShowAlert
                                        ' CodMax writes a generated code into txtInt. The method
                                        ' then exits without saving, so the user must press F12
                                        ' again.
                                        CodMax(txtInt, False)
                                        CodigoTextBox.Text = txtInt
                                        ClienteTextBox.Select()
                                        ClienteTextBox.Focus()
                                        ClienteTextBox.SelectAll()
                                        F12Button.Enabled = True
                                        Exit Sub
                                    End If
                                Else
                                    Auxiliares.Auxiliar.FechaShow(oMsg)
                                    ' When both the code and the CNPJ/CPF exist, the name shown
                                    ' comes from the CNPJ/CPF match.
                                    MessageBox.Show(Me, "Código e CNPJ/CPF Já Cadastrados Para o Cliente : " & _
                                                    dtCnpj.Rows(0).Item("nome_fantasia").ToString & ".", _
                                           "Atenção", MessageBoxButtons.OK, _
                                           MessageBoxIcon.Information)
                                    CodigoTextBox.Focus()
                                    F12Button.Enabled = True
                                    Exit Sub
                                End If
                            End If
                        Case Else
                            ' In edit mode the CNPJ/CPF is rechecked only when a row is loaded,
                            ' the typed value differs from the stored one and is not empty. An
                            ' unchanged CNPJ/CPF skips the query.
                            If Not DirectCast(drpesquisar, DataRow) Is Nothing AndAlso _
                            drpesquisar("cnpj_cpf").ToString <> CnpjCpfTextBox.Text AndAlso _
                            CnpjCpfTextBox.Text <> String.Empty Then
                                strsql = TorneRia.ComandoTxt.selectClienteProperty & "where tb_cliente.cnpj_cpf = '" & Trim(CnpjCpfTextBox.Text).Replace("'", "''") & "'"
                                oComando.Connection = GenericCommand.GenericConnection
                                oComando.CommandText = strsql
                                _oAdo.GenericReadSql(dtCnpj, oComando, "Cliente", , True)
                                If dtCnpj.Rows.Count > 0 Then
                                    MessageBox.Show("CNPJ/CPF Já Cadastrado Para o Cliente : " & dtCnpj.Rows(0).Item("nome_fantasia").ToString & "!")
                                    CnpjCpfTextBox.Focus()
                                    F12Button.Enabled = True
                                    Exit Sub
                                End If
                            End If
                            ' Verifica is called here to carry out the update, then Lertabela
                            ' reloads the table.
                            Verifica()
                            Lertabela()
                    End Select
                    ' VerificaCliente runs only when _dtCliente holds at least one row.
                    If _dtCliente.Rows.Count > 0 Then
                        Call VerificaCliente(True, False)
                    End If
                    botoes(True)

                Else
                    ' The bIden path needs only name and code. Focus goes to the code field if it
                    ' is empty, otherwise to the name.
                    If ClienteTextBox.Text = String.Empty Or _
                        CodigoTextBox.Text = String.Empty Then
                        MessageBox.Show("Nome ou Código do Cliente Não Informado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If CodigoTextBox.Text = String.Empty Then
                            CodigoTextBox.Focus()
                        Else
                            ClienteTextBox.Focus()
                        End If
                    Else
                        If _sDscGrupoCad <> String.Empty AndAlso GrupoComboBox.Text <> _sDscGrupoCad Then GrupoComboBox.Text = _sDscGrupoCad
                        Inserir()
                    End If
                End If


                ' A DBNull flag is treated as "N" so that the string comparisons below never meet
                ' a null.
                If drpesquisar("FLAG_MILHAGEM") Is System.DBNull.Value Then
                    drpesquisar("FLAG_MILHAGEM") = "N"
                End If
                ' The prompt appears only when the checkbox and the stored flag disagree and the
                ' client type is neither "1" nor "5". For example, a checked box with flag "N" and
                ' type "3" asks to enrol all dependents and, on Yes, calls UpdateMilhagem("S").
                If MilhagemCheckBox.Checked = True AndAlso drpesquisar("FLAG_MILHAGEM") = "N" AndAlso drpesquisar("cod_tipo_cliente").ToString <> "1" AndAlso drpesquisar("cod_tipo_cliente").ToString <> "5" Then
                    If MessageBox.Show(Me, "Confirma Participação de Todos os " & vbNewLine & "Dependentes do Grupo Milhagem ?", "Atenção", MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        Call UpdateMilhagem("S")
                        'Atualiza Milhagem
                    End If
                ElseIf MilhagemCheckBox.Checked = False AndAlso drpesquisar("FLAG_MILHAGEM") = "S" AndAlso drpesquisar("cod_tipo_cliente").ToString <> "1" AndAlso drpesquisar("cod_tipo_cliente").ToString <> "5" Then
                    If MessageBox.Show(Me, "Confirma Exclusão de Todos" & vbNewLine & "Dependentes do Grupo Milhagem ?", "Atenção", MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        Call UpdateMilhagem("N")
                        'Atualiza Milhagem
                    End If

                End If


                ' Looks up the saved client by code and name. When Conferencia returns True the
                ' row is shown again; otherwise the form moves to the first record.
                If oFuncao.Conferencia(objTable, drpesquisar, _
                                    drpesquisar("cod_cliente").ToString, _
                                   "", _
                                   TorneRia.Formrelcli.sGrupo, _
                                   TorneRia.Formrelcli.sSetor, TorneRia.Formrelcli.sTipo, TorneRia.Formrelcli.sSexo, , ClienteTextBox.Text) = True Then
                    PreencheForm(drpesquisar)
                Else
                    Call Primeiro()
                End If

                ' The table is always reloaded and the button re-enabled at the end of a completed
                ' save.
                Lertabela()
                F12Button.Enabled = True

            End If
        Catch ex As Exception
            ' On any error the alert is closed and the button re-enabled, so the form stays usable
            ' after a failed save.
            Auxiliares.Auxiliar.FechaShow(oMsg)
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Puts the caret after the last character of the limit field on a mouse click, so typing adds
    ''' to the value instead of landing mid-mask.
    ''' </summary>
    Private Sub LimiteMaskedTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LimiteMaskedTextBox.MouseClick
        Try
            LimiteMaskedTextBox.SelectionStart = LimiteMaskedTextBox.Text.Length()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimiteMaskedTextBox_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same Enabled guard as F12. Verifica runs before the cleanup dialog opens, and
    ''' without permission 423 only a message is shown.
    ''' </summary>
    Private Sub LimpezaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimpezaButton.Click
        Dim objLimpeza As New FormMbd001
        Dim sSenha As String = String.Empty

        Try
            If LimpezaButton.Enabled Then
                LimpezaButton.Enabled = False
                Dim strModulo As String = ""
                If Conexao.Permissao.Autoriza_Modulo_Funcao(423, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, strModulo) Then
                    Call Verifica()
                    objLimpeza.sUser = sSenha
                    objLimpeza.ShowDialog(Me)
                Else
                    MessageBox.Show(Me, "Usuário Sem Permissão " & _
                                    "Para Efetuar Limpeza !", _
                                    "Atenção", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                End If
                LimpezaButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpezaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LimpezaButton.Enabled = True
        Finally
            ' The dialog form is disposed on every path, including when permission was refused and
            ' it was never shown.
            objLimpeza.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same caret-to-end behaviour as the limit field, for the daily interest field.
    ''' </summary>
    Private Sub JurosdiaMaskedTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles JurosdiaMaskedTextBox.MouseClick
        Try
            JurosdiaMaskedTextBox.SelectionStart = JurosdiaMaskedTextBox.Text.Length()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro JurosdiaMaskedTextBox_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Shows the mileage checkbox in red when checked and in black otherwise, so enrolment stands
    ''' out.
    ''' </summary>
    Private Sub MilhagemCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MilhagemCheckBox.CheckedChanged
        Try
            If MilhagemCheckBox.Checked = True Then
                MilhagemCheckBox.ForeColor = Drawing.Color.Red
            Else
                MilhagemCheckBox.ForeColor = Drawing.Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MilhagemCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub PbmCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub TipoClienteComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipoClienteComboBox.SelectedIndexChanged
        Dim sOptante As String = String.Empty
        Try
            ' Both fields are enabled on every selection change, whatever client type is chosen.
            DiasdeCarenciaTextBox.Enabled = True
            VencimentoMaskedTextBox.Enabled = True


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TipoClienteComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A single GotFocus handler for five controls. The late-bound sender.SelectAll call works for
    ''' each of them because all are text boxes or masked text boxes.
    ''' </summary>
    Private Sub Campos_SelectAll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClienteTextBox.GotFocus, FaturaMaskedTextBox.GotFocus, VencimentoMaskedTextBox.GotFocus, DiasdeCarenciaTextBox.GotFocus, OnLineTextBox.GotFocus
        Try
            sender.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_SelectAll", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the caret to the end of the text when a numeric, masked or CNPJ/CPF field gets focus.
    ''' Empty fields are left alone, since there is nothing to skip past.
    ''' </summary>
    Private Sub Campo_SelectStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComissaodeEntregaMaskedTextBox.GotFocus, ComissaodevendaMaskedTextBox.GotFocus, EncargosMaskedTextBox.GotFocus, JurosdiaMaskedTextBox.GotFocus, LimiteMaskedTextBox.GotFocus, CnpjCpfTextBox.GotFocus, DescontoMaskedTextBox.GotFocus
        Try
            If sender.Text <> String.Empty Then
                sender.SelectionStart = sender.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campo_SelectStart", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
