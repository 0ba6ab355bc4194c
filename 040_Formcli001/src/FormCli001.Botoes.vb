' Handles the client form's function-key buttons, its cancel and delete buttons, and the mouse
' clicks on several masked amount boxes. Most button handlers do nothing while their button is
' disabled, disable it during the work and enable it again afterwards. Errors are caught and shown
' in a message box titled with the handler's name. Two pieces of shared state drive the flow: bF4
' is True once F4 has finished preparing a new client, and drpesquisar holds the client row
' currently shown. When bF4 is True, most handlers first call F12Button_Click and Verifica before
' opening their child screen for the current client.
Imports System.Windows.Forms
Imports TorneRia.SFuncoes
Imports TorneRia
Imports System.Drawing
Imports Auxiliares.Auxiliar
Imports Microsoft.Reporting.WinForms
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Conexao

Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

#Region "Inicio"
#End Region

#Region "Controles"
    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on DescontoMaskedTextBox_MouseClick can
    ''' attach to this box.
    ''' </summary>
    Public WithEvents DescontoMaskedTextBox As System.Windows.Forms.MaskedTextBox
#End Region

#Region "Botoes menu Esquerdo"
#Region " F4Button_Click "
    ''' <summary>
    ''' Prepares the form for a new client. It picks a default client type, clears the fields, sets
    ''' the term defaults, and either lets the user type the code or takes the next code from the
    ''' database. It then switches the buttons and reloads the table.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F4Button.Click
        ' sSql first holds the configured starting code and is later replaced by the SQL text that
        ' looks up the next client code.
        Dim sSql As New String(String.Empty)
        '*************************************************************************************
        '* Rotina para incluir um novo Cliente                                               *
        '*                                 18/08/2002                                        *
        '*                                                                                   *
        '*************************************************************************************
        Dim Drc As New String(String.Empty)
        ' dt receives the result of the next-code query, and drTipoDoc receives the document-type
        ' lookup.
        Dim dt As DataTable = New DataTable
        Dim drTipoDoc As DataTable = New DataTable
        Dim oComandoTemp1 As GenericCommand = New GenericCommand
        Try
            ' Nothing happens while F4Button is disabled. Unlike the other handlers, this one does
            ' not disable its own button while it runs.
            If F4Button.Enabled = True Then
                ' bF4 stays False while the form is being set up and becomes True only at the end.
                ' If any step throws, the Catch leaves it False.
                bF4 = False
                'indica inclusao
                Carregafillcombo()     'PR-0065481
                ' A default type is chosen only when the combo has items. An empty combo keeps
                ' whatever text it had.
                If TipoClienteComboBox.Items.Count > 0 Then
                    'salva o padrao de FISICA
                    oComando.CommandText = ClassComando.TipoDoc("2")
                    ' oComando is a shared command object, and only its CommandText is changed
                    ' here. The lookup uses the connection and parameters the object already
                    ' carries.
                    If _oAdo.GenericReadSql(drTipoDoc, oComando, "Documento", Nothing, True) AndAlso drTipoDoc.Rows.Count > 0 Then
                        ' The first returned row's DSC_TIPO_DOCUMENTO becomes the selected type.
                        TipoClienteComboBox.Text = drTipoDoc.Rows(0)("DSC_TIPO_DOCUMENTO").ToString 'FISICA
                    Else
                        ' If the lookup fails or returns no rows, the first item in the combo is
                        ' used instead.
                        TipoClienteComboBox.Text = CStr(TipoClienteComboBox.Items(0))
                    End If
                End If
                LimpaForm()

                ' Defaults for a new client: the caption reads "Dias a Prazo" and the day count
                ' starts at 35.
                DiasdeCarenciaLabel.Text = "Dias a Prazo"
                DiasBackupTextBox.Text = "35"
                'Cliente - PR-0065481
                If cConvenio = "O" AndAlso Auxiliares.Publicas.drEmpresa.Item("FLG_CODIGO_CLIENTE").ToString = "U" Then
                    ' In this case the code box stays editable and gets focus, so the user types
                    ' the code instead of having it generated.
                    CodigoTextBox.Enabled = True
                    CodigoTextBox.Focus()
                Else
                    ' sSql starts as "1" and is passed to Configuracao. If the value that comes
                    ' back is not an integer according to TestNumeroInt, it is reset to "1" before
                    ' being used as the starting code.
                    sSql = "1"
                    'Pega nome da nova instancia
                    Configuracao(Me, "CLIENTE", "CODIGO INICIAL", sSql, ConfiguracaoEnum.Value, String.Empty, sCodLoja, TipoConexao.Principal, "RW")
                    If Not Auxiliares.Publicas.objAUX.TestNumeroInt(sSql) Then
                        sSql = "1"
                    End If
                    ' CInt of the starting code is passed to ComandoTxt.Codigo_Cliente, which
                    ' returns the SQL that is run on the generic connection.
                    sSql = ComandoTxt.Codigo_Cliente(False, CInt(sSql))
                    oComandoTemp1.CommandText = sSql
                    oComandoTemp1.Connection = GenericCommand.GenericConnection
                    If _oAdo.GenericReadSql(dt, oComandoTemp1, "dep", Nothing, True) Then
                        ' Val keeps the leading numeric part of the "codigo" column, and the parse
                        ' turns it back into plain digits. For example, "00042" becomes 42 and
                        ' then "42", and an empty value becomes "0". Rows(0) requires at least one
                        ' row; with no rows the exception reaches the Catch.
                        Drc = CStr(Int32.Parse(CStr(Val(dt.Rows(0).Item("codigo").ToString))))
                        CodigoTextBox.Text = Drc
                        ClienteTextBox.Focus()
                        ' The generated code is locked against editing, and focus has already
                        ' moved to the name field.
                        CodigoTextBox.Enabled = False
                    End If
                End If

                ' botoes is called with False here. CancelarButton_Click calls it with True when
                ' it leaves the edit.
                botoes(False)
                'OK01
                bF4 = True
                ' Lertabela runs only after bF4 has been set to True.
                Lertabela()   'PR-0065481
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "F3Button_Click"
    ''' <summary>
    ''' Opens the client search dialog. If the dialog is closed without a choice, the previous
    ''' client row is kept. Otherwise the chosen row is loaded into the form.
    ''' </summary>
    Private Sub F3Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F3Button.Click
        ' drWk keeps the row shown before the search so it can be restored if the dialog is
        ' closed.
        Dim drWk As DataRow = Nothing
        '************************************************************************************
        '*                         Rotina para Pesquisar um Cliente                         *
        '*                                                                                  *
        '*                              05/05/2001                                          *
        '************************************************************************************
        Try
            If F3Button.Enabled = True Then
                ' The button is disabled until the end so a second click cannot open another
                ' search. The Catch enables it again.
                F3Button.Enabled = False
                bValPromocao = False
                'Indica Alteracao
                drWk = drpesquisar
                If Not bF4 Then  'desativa agora
                    Verifica()
                    ' A new Formsl004 is created on each search in this branch.
                    frmSl004 = New Formsl004       'PR-0065481
                    frmSl004.ShowDialog(Me)
                    bFecha = frmSl004.bfecha
                    ' drpesquisar takes the dialog's row whenever one is returned, even before
                    ' bfecha is checked. The next test restores drWk when the dialog reports it
                    ' was closed.
                    If Not frmSl004.drdrpesquisar Is Nothing Then
                        drpesquisar = frmSl004.drdrpesquisar
                    End If
                    If bFecha = True Then
                        drpesquisar = drWk
                        ClienteTextBox.Focus()
                    Else
                        PreencheForm(drpesquisar)
                        ClienteTextBox.Focus()
                    End If
                Else
                    'OK05
                    F12Button_Click(F12Button, New System.EventArgs)
                    Verifica()
                    'OK05
                    frmSl004.ShowDialog(Me)
                    bFecha = frmSl004.bfecha
                    If Not frmSl004.drdrpesquisar Is Nothing Then
                        drpesquisar = frmSl004.drdrpesquisar
                    End If
                    If bFecha = True Then
                        drpesquisar = drWk
                        ClienteTextBox.Focus()
                    Else
                        PreencheForm(drpesquisar)
                        ClienteTextBox.Focus()
                    End If
                End If
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F3Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "F5Button_Click"
    ''' <summary>
    ''' Opens the screen for the client's council-member history. The current code goes into the
    ''' shared FormClh001.codigo field, and the dialog caption shows the code and trade name.
    ''' </summary>
    Private Sub F5Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F5Button.Click
        '************************************************************************************
        '* Rotina para efetuar Cadastramento de Historico Membros  do Conselho do Cliente   *
        '*                                                                                  *
        '*                              13/02/2001                                          *
        '************************************************************************************
        Try
            If F5Button.Enabled = True Then
                F5Button.Enabled = False
                If Not bF4 Then  'altera agora
                    Verifica()
                    FormClh001.codigo = Trim(CodigoTextBox.Text)
                    ' This needs drpesquisar to be set. A Nothing row raises an exception here,
                    ' which the Catch reports.
                    frmClh001.DescricaoLabel.Text = drpesquisar.Item("COD_CLIENTE").ToString & " - " & drpesquisar.Item("NOME_FANTASIA").ToString
                    frmClh001.ShowDialog()
                Else
                    ' With a new client pending, F12Button_Click and Verifica run first, and then
                    ' this handler is called again.
                    F12Button_Click(F12Button, New System.EventArgs)
                    Verifica()
                    F5Button_Click(F5Button, e)
                End If
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F5Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "F6Button_Click"
    ''' <summary>
    ''' Opens the client information screen. The name and code are passed through the shared fields
    ''' of Formcliobs before frmCliobs is shown.
    ''' </summary>
    Private Sub F6Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F6Button.Click
        '************************************************************************************
        '* Rotina para efetuar Cadastramento Informacoes do Cliente                         *
        '*                                                                                  *
        '*                              24/10/2005                                          *
        '************************************************************************************
        Try
            If F6Button.Enabled = True Then
                F6Button.Enabled = False
                If Not bF4 Then  'altera agora
                    Verifica()
                    Formcliobs.cliente = ClienteTextBox.Text
                    Formcliobs.codigo = CodigoTextBox.Text
                    frmCliobs.ShowDialog()
                Else
                    ' Both branches pass the same values. The only difference is that
                    ' F12Button_Click runs first when bF4 is True.
                    F12Button_Click(F12Button, New System.EventArgs)
                    Verifica()
                    Formcliobs.cliente = ClienteTextBox.Text
                    Formcliobs.codigo = CodigoTextBox.Text
                    frmCliobs.ShowDialog()
                End If
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "F7Button_Click"
    ''' <summary>
    ''' Shows the selected client's data through frmimprime. After the dialog closes, focus goes to
    ''' F8Button if it is enabled, otherwise to F10Button.
    ''' </summary>
    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7Button.Click
        'Exibi os dados do cliente selecionado
        Try
            If F7Button.Enabled = True Then
                F7Button.Enabled = False
                ' frmimprime receives the current row in both branches. publica.oCliDataRow is
                ' filled only when no new client is pending.
                frmimprime.drCliente = drpesquisar
                If Not bF4 Then  'desativa agora
                    Verifica()
                    publica.oCliDataRow = drpesquisar
                    frmimprime.ShowDialog(Me)
                    ' The form is made visible again after the dialog returns, and once more in
                    ' the Finally block.
                    Me.Visible = True
                    If F8Button.Enabled Then
                        F8Button.Focus()
                    Else
                        F10Button.Focus()
                    End If
                Else
                    F12Button_Click(F12Button, New System.EventArgs)
                    Verifica()
                    frmimprime.ShowDialog(Me)
                    Me.Visible = True
                    If F8Button.Enabled Then
                        F8Button.Focus()
                    Else
                        F10Button.Focus()
                    End If
                End If
                F7Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Clik", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        Finally
            Me.Visible = True
            ' Setting TopMost to True and then straight back to False brings the form to the front
            ' without leaving it above other windows.
            TopMost = True
            TopMost = False
#Region " Limpa objetos publicos "
            ' The shared row is cleared whatever the outcome, so no later screen sees this client
            ' through publica.
            publica.oCliDataRow = Nothing
#End Region
        End Try
    End Sub
#End Region

#Region "F8Button_Click"
    ''' <summary>
    ''' Opens the deposit screen for the current client. The client's mileage flag and credit limit
    ''' are passed along. Clients whose cod_tipo_cliente is 1, or whose code is empty, get no
    ''' deposit screen.
    ''' </summary>
    Private Sub F8Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8Button.Click
        ' Example of the two values: a row with FLAG_MILHAGEM "S" and VLR_LIMITE_CREDITO 1500
        ' sends True and 1500. A DBNull or zero limit sends 0.
        Dim bFlagMilhagem As Boolean = False
        Dim dVlrLimiteCredito As Decimal = 0
        '*************************************************************************************
        '* Rotina para incluir novo Deposito                                                 *
        '*                                 05/05/2001                                        *
        '*                                                                                   *
        '*************************************************************************************
        Try
            If F8Button.Enabled = True Then
                F8Button.Enabled = False
                ' With no client loaded, a message is shown, the button is enabled again, and the
                ' handler returns early.
                If drpesquisar Is Nothing Then
                    MessageBox.Show("Não Há Clientes Cadastrados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    F8Button.Enabled = True
                    Exit Sub
                End If
                'O 'FLAG_MILHAGEM' na tabela de cliente - PR-0065481
                If drpesquisar.Item("FLAG_MILHAGEM") IsNot DBNull.Value AndAlso drpesquisar.Item("FLAG_MILHAGEM") = "S" Then
                    bFlagMilhagem = True
                End If
                'VLR_LIMITE_CREDITO - PR-0065481
                If drpesquisar.Item("VLR_LIMITE_CREDITO") IsNot DBNull.Value AndAlso drpesquisar.Item("VLR_LIMITE_CREDITO") > 0 Then
                    dVlrLimiteCredito = CDec(drpesquisar.Item("VLR_LIMITE_CREDITO"))
                End If
                ' The ToString result is compared with the number 1 under late binding, so the
                ' type code "1" fails this test.
                If drpesquisar.Item("cod_cliente").ToString <> String.Empty AndAlso drpesquisar.Item("cod_tipo_cliente").ToString <> 1 Then
                    If Not bF4 Then  'Inclui agora, testa se o cliente ja esta cadastrado para poder gerar seu codigo
                        Verifica()
                        ' The deposit handle is created in "WRITE" mode with the current user,
                        ' limit, mileage flag and cConvenio. The reference is not kept after it is
                        ' constructed.
                        Dim frmDep As FormDep001.FormHandle = New FormDep001.FormHandle(Me, Trim(CodigoTextBox.Text), "", "WRITE", _
                                                                                        sCdUser, dVlrLimiteCredito, True, bFlagMilhagem, cConvenio)
                    ElseIf bF4 Then
                        F12Button_Click(F12Button, New System.EventArgs)
                        Verifica()
                        Dim frmDep As FormDep001.FormHandle = New FormDep001.FormHandle(Me, Trim(CodigoTextBox.Text), "", "WRITE", _
                                                                                        sCdUser, dVlrLimiteCredito, True, bFlagMilhagem, cConvenio)
                    End If
                Else
                    If drpesquisar Is Nothing Then
                        MessageBox.Show("Não Há Clientes Cadastrados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F8Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "F9Button_Click"
    ''' <summary>
    ''' Runs Verifica and then closes the form.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        '************************************************************************************
        '*                         Rotina para Cancelar alguma operacao                     *
        '*                                                                                  *
        '*                              05/05/2001                                          *
        '************************************************************************************
        Try
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                Verifica()
                Me.Close()
                ' This line runs after Close returns, so the button ends up enabled again on the
                ' closed form.
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

#End Region

#Region "F10Button_Click"
    ''' <summary>
    ''' Opens the billing-address screen for the current client. It does not check bF4.
    ''' </summary>
    Private Sub F10Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F10Button.Click
        '************************************************************************************
        '* Rotina para efetuar Lancamento de Endereço de Cobrança                           *
        '************************************************************************************
        Try
            If F10Button.Enabled = True Then
                F10Button.Enabled = False
                ' The code and company name are passed through the shared fields of FormEnd001.
                ' CStr on a DBNull value, or a Nothing drpesquisar, throws and is reported by the
                ' Catch.
                FormEnd001.sCodigo = CStr(drpesquisar("cod_cliente"))
                FormEnd001.sCliente = CStr(drpesquisar("razao_social"))
                ' A new FormEnd001 is created for each click.
                Dim frmEnd As New FormEnd001
                frmEnd.ShowDialog()
                ' The client form is repainted after the address screen closes.
                Refresh()
                F10Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F10Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F10Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "F11Button_Click"
    ''' <summary>
    ''' Opens the layout screen with the current client row, but only when no new client is pending.
    ''' While bF4 is True, the click just moves focus.
    ''' </summary>
    Private Sub F11Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F11Button.Click
        '**************************************************************************************
        '*                      Sistema para Radar/Twipe dos cupons                           *
        '**************************************************************************************

        Try
            If F11Button.Enabled = True Then
                F11Button.Enabled = False
                If Not bF4 Then  'altera agora
                    ' The row is passed through the shared drClien field of FormLay002.
                    FormLay002.drClien = drpesquisar                                      'PR-0065481
                    frmLay002.ShowDialog()
                    ClienteTextBox.Focus()
                End If
                F11Button.Enabled = True
                ' This runs after the focus call inside the If, so CnpjCpfTextBox ends up with
                ' focus in both cases.
                CnpjCpfTextBox.Focus()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F11Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "CancelarButton_Click"
    ''' <summary>
    ''' Leaves the edit. If the current row has a client code, the row is loaded back into the
    ''' fields; otherwise the form is cleared. Either way the buttons are switched back with
    ''' botoes(True).
    ''' </summary>
    Private Sub CancelarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelarButton.Click
        Try
            If CancelarButton.Enabled = True Then
                CancelarButton.Enabled = False
                ' Both tests compare against an empty string, so either one alone gives the same
                ' result. drpesquisar must be set, or the Catch reports the exception.
                If drpesquisar.Item("cod_cliente").ToString <> String.Empty AndAlso drpesquisar.Item("cod_cliente").ToString <> "" Then
                    PreencheForm(drpesquisar)
                Else
                    LimpaForm()
                End If
                botoes(True)
                CancelarButton.Enabled = True
                ClienteTextBox.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CancelarButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CancelarButton.Enabled = True
        End Try
    End Sub
#End Region

#Region "ComissaodevendaMaskedTextBox_MouseClick"
    ''' <summary>
    ''' A click puts the caret after the existing text instead of where the mouse landed. Assigning
    ''' Nothing to e only clears the local parameter.
    ''' </summary>
    Private Sub ComissaodevendaMaskedTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComissaodevendaMaskedTextBox.MouseClick
        Try
            e = Nothing
            ComissaodevendaMaskedTextBox.SelectionStart = ComissaodevendaMaskedTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComissaodevendaMaskedTextBox_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "ComissaodeEntregaMaskedTextBox_MouseClick"
    ''' <summary>
    ''' Places the caret after the existing text on each click.
    ''' </summary>
    Private Sub ComissaodeEntregaMaskedTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComissaodeEntregaMaskedTextBox.MouseClick
        Try
            e = Nothing
            ComissaodeEntregaMaskedTextBox.SelectionStart = ComissaodeEntregaMaskedTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComissaodeEntregaMaskedTextBox_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "DescontoMaskedTextBox_MouseClick"
    ''' <summary>
    ''' Places the caret after the existing text on each click.
    ''' </summary>
    Private Sub DescontoMaskedTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DescontoMaskedTextBox.MouseClick
        Try
            e = Nothing
            DescontoMaskedTextBox.SelectionStart = DescontoMaskedTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoMaskedTextBox_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "EncargosMaskedTextBox_MouseClick"
    ''' <summary>
    ''' Places the caret after the existing text on each click.
    ''' </summary>
    Private Sub EncargosMaskedTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EncargosMaskedTextBox.MouseClick
        Try
            e = Nothing
            EncargosMaskedTextBox.SelectionStart = EncargosMaskedTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EncargosMaskedTextBox_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "FaturaMaskedTextBox_MouseClick"
    ''' <summary>
    ''' Places the caret after the existing text on each click.
    ''' </summary>
    Private Sub FaturaMaskedTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FaturaMaskedTextBox.MouseClick
        Try
            e = Nothing
            FaturaMaskedTextBox.SelectionStart = FaturaMaskedTextBox.Text.Length
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FaturaMaskedTextBox_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "ExcluirButton_Click"
    ''' <summary>
    ''' Deletes a client in stages. First it refuses if the client still owes a residual value. Then
    ''' it sets the client's status to "E", updates the listing through oFuncao.Conferencia, and
    ''' asks for confirmation. Removal from the base happens through FormLCli001 only when the
    ''' client has no movement.
    ''' </summary>
    Private Sub ExcluirButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcluirButton.Click
        '************************************************************************************
        '* Rotina para efetuar a Exclusao de um cliente na Base de Dados                    *
        '*                                                                                  *
        '*                              08/12/2000                                          *
        '************************************************************************************
        Dim VerificaComumVazio As DataTable = New DataTable
        ' The removal dialog is created up front and disposed in Finally, whether or not it is
        ' shown.
        Dim FrmlCliente As FormLCli001 = New FormLCli001
        Dim sValorResiduo As New String(String.Empty)
        Try
            If ExcluirButton.Enabled = True Then
                ExcluirButton.Enabled = False
                frmimprime = New Formimprime
                ' AtualizaValores computes the residual amount for the current row into
                ' sValorResiduo. The amount is compared as text in comma-decimal form.
                frmimprime.AtualizaValores(sValorResiduo, drpesquisar)      'PR-0065481
                ' For example, "150,00" blocks the deletion, while "0,00" or an empty string lets
                ' it continue.
                If sValorResiduo <> String.Empty AndAlso sValorResiduo <> "0,00" Then
                    MessageBox.Show("Cliente Possui Dívida, Não Foi Possível Efetuar a Exclusão !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ExcluirButton.Enabled = True
                    Exit Sub
                Else
                    oComando.CommandText = ComandoTxt.Excluir_Cliente()                         'PR-0065481
                    oComando.Connection = GenericCommand.GenericConnection                      'PR-0065481
                    ' The shared command is cleared of earlier parameters before the client code
                    ' is bound.
                    oComando.Parameters.Clear()                                                 'PR-0065481
                    oComando.Parameters.AddWithValue("@CODCLIENTE", Trim(CodigoTextBox.Text))   'PR-0065481
                    ' The query result is read into VerificaComumVazio, and its VALOR and TITULO
                    ' columns are checked after confirmation.
                    If _oAdo.GenericReadSql(VerificaComumVazio, oComando, "Cliente", Nothing, True) Then       'PR-0065481
                        oComando.Parameters.Clear()                                             'PR-0065481
                        With oComando.Parameters
                            ' Status "E" is written through Ativa_Inativa before the user is asked
                            ' to confirm, so it stays applied even if the answer is No.
                            .AddWithValue("@status", "E")                                       'PR-0065481
                            .AddWithValue("@CODCLIENTE", Trim(CodigoTextBox.Text))           'PR-0065481
                        End With
                        oComando.Connection = GenericCommand.GenericConnection                  'PR-0065481
                        oComando.CommandText = ComandoTxt.Ativa_Inativa()                       'PR-0065481
                        If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then                          'PR-0065481
                            AtivoLabel.Text = "EXCLUIDO"
                            ' The client listing in objTable is updated for this code, using the
                            ' group, sector, type and sex filters held in Formrelcli.
                            oFuncao.Conferencia(objTable, drpesquisar, Trim(CodigoTextBox.Text), "atualizar", _
                                                    Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, _
                                                    Formrelcli.sSexo, Nothing, "")
                            ' The default button is No, so pressing Enter does not confirm the
                            ' removal.
                            If MessageBox.Show("Confirma Exclusão da Base de Dados do Cliente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                ' Rows(0) requires the earlier query to have returned a row. A
                                ' nonzero VALOR or TITULO means the client has movement, and
                                ' removal stops here.
                                If VerificaComumVazio.Rows(0).Item("VALOR") <> 0 OrElse VerificaComumVazio.Rows(0).Item("TITULO") <> 0 Then
                                    MessageBox.Show("Existe Movimentação Para Este Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    AtivaButton.Enabled = True
                                    Exit Sub
                                Else
                                    FrmlCliente.sUser = sCdUser
                                    FrmlCliente.CodCli = CodigoTextBox.Text
                                    FrmlCliente.ShowDialog(Me)
                                    ' After the removal dialog closes, Primeiro is called to move
                                    ' the form off the removed client.
                                    Primeiro()
                                End If
                            End If
                            AtivaButton.Enabled = True
                        Else
                            ExcluirButton.Enabled = True
                        End If
                        ClienteTextBox.Focus()
                    End If
                    ExcluirButton.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ExcluirButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExcluirButton.Enabled = True
        Finally
            ' Disposal runs on every exit path, including the early Exit Sub calls.
            FrmlCliente.Dispose()
        End Try
    End Sub
#End Region
#End Region

End Class
