' Handlers for the form's function-key buttons, plus loading of the lookup combos and the database
' connection routine. The open, cancel and confirm handlers share the selected rows and codes held
' in TorneRia.publica: F7 reads them, while F9 and cancelaOperacao clear them. The handlers that
' open a dialog disable their button while the modal is shown, so a repeated click cannot open a
' second copy. Errors are shown in a message box by the click handlers, and are rethrown with the
' method name prefixed by the helper routines.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Conexao.Util
Imports TorneRia
Imports Almevik

Imports System.Drawing.Printing

Partial Public Class FormCli006
    Inherits System.Windows.Forms.Form

#Region " F3 "

    ''' <summary>
    ''' Opens FormDch001 modally for ProPublicas.sUser. The Finally disposes the dialog whether or
    ''' not ShowDialog throws.
    ''' </summary>
    Private Sub f3Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f3Button.Click
        Dim oUsuario As New FormDch001
        Try

            If f3Button.Enabled Then
                f3Button.Enabled = False

                oUsuario.sUser = ProPublicas.sUser
                oUsuario.ShowDialog(Me)
            End If

            f3Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oUsuario.Dispose()
        End Try
    End Sub

#End Region

#Region " F5 "

    Private Sub f5Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f5Button.Click
        Dim oAcompanhamento As New FormAcomp001
        Try

            oAcompanhamento.ShowDialog(Me)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oAcompanhamento.Dispose()
        End Try
    End Sub

#End Region

#Region " F6 "

    ''' <summary>
    ''' Opens FormObs with its text box emptied first, so each opening starts blank.
    ''' </summary>
    Private Sub F6Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F6Button.Click
        Dim oObs As New FormObs
        Try
            If F6Button.Enabled Then
                F6Button.Enabled = False

                oObs.textObs.Text = String.Empty

                oObs.ShowDialog(Me)
            End If

            F6Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oObs.Dispose()
        End Try
    End Sub

#End Region

#Region " F7 "

    ''' <summary>
    ''' Opens produtosForm for the code in TorneRia.publica.sCodCliente, passing a dependent code
    ''' when one is selected.
    ''' </summary>
    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f7Button.Click
        Dim oProdutos As New produtosForm
        Try
            If f7Button.Enabled Then
                f7Button.Enabled = False

                oProdutos._sCodCliente = TorneRia.publica.sCodCliente

                ' The row in oDepDepDataRow takes priority over oDepDataRow. If both are Nothing,
                ' _sCodDependente is left unassigned.
                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                    oProdutos._sCodDependente = CStr(TorneRia.publica.oDepDepDataRow("COD_CONSUMIDOR"))

                ElseIf TorneRia.publica.oDepDataRow IsNot Nothing Then
                    oProdutos._sCodDependente = CStr(TorneRia.publica.oDepDataRow("COD_CONSUMIDOR"))
                End If

                oProdutos.ShowDialog(Me)
            End If
            f7Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oProdutos.Dispose()
        End Try

    End Sub

#End Region

#Region " F9 "

    ''' <summary>
    ''' Clears the three shared rows before calling Sair, so nothing selected survives the exit.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f9Button.Click
        Try
            If f9Button.Enabled Then
                f9Button.Enabled = False
                TorneRia.publica.oCliDataRow = Nothing
                TorneRia.publica.oDepDataRow = Nothing
                TorneRia.publica.oDepDepDataRow = Nothing

                ' Set before Sair runs, so Sair can read it.
                _bSair = True

                Sair()

                ' Reached only if Sair returns without throwing.
                f9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " F8 "
#Region " F8 click "

    Private Sub F8Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f8Button.Click
        Try
            If f8Button.Enabled Then
                f8Button.Enabled = False

                ' The button is re-enabled before cancelaOperacao runs, because that method may
                ' itself disable f8Button when it resets the form.
                f8Button.Enabled = True

                cancelaOperacao(True)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Resets the form and the shared selection state. With bDisplayMsg True it first asks for
    ''' confirmation; with False it resets unconditionally.
    ''' </summary>
    Public Sub cancelaOperacao(ByVal bDisplayMsg As Boolean)
        Try
            If bDisplayMsg Then
                ' The parameter is reused to hold the answer. Button2 makes "No" the default, so
                ' pressing Enter keeps the current operation.
                bDisplayMsg = MessageBox.Show(Me, "Cancela Operação ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes
            Else
                bDisplayMsg = True
            End If
            If bDisplayMsg Then
                codClienteString = String.Empty
                TorneRia.publica.oCliDataRow = Nothing
                TorneRia.publica.bNovoCadastro = False
                TorneRia.publica.sCodCliente = String.Empty
                TorneRia.publica.oDepDataRow = Nothing
                TorneRia.publica.sCodDependente = String.Empty
                TorneRia.publica.oDepDepDataRow = Nothing

                ' Called before LimpaForm so the structure is reset before the controls are
                ' cleared.
                oPub.StructureManager("L"c, ChrW(0), Nothing)
                LimpaForm()
                HabilitaDesabilitaCampo(False)

                ' After the reset only f12Button and clienteTextBox stay usable, and focus returns
                ' to clienteTextBox so a new code can be typed.
                f3Button.Enabled = False
                f5Button.Enabled = False
                F6Button.Enabled = False
                f7Button.Enabled = False
                f8Button.Enabled = False
                f12Button.Enabled = True
                dependTextBox.Enabled = False
                clienteTextBox.Enabled = True
                clienteTextBox.Focus()
            End If
        Catch ex As Exception
            Throw New Exception("CancelaOperacao" & vbNewLine & ex.Message)
        End Try
    End Sub

#End Region

#Region " F12 "

    ''' <summary>
    ''' Confirms the current entry. The action depends on whether clienteTextBox has text and
    ''' whether oCliDataRow is loaded.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f12Button.Click
        Try
            If f12Button.Enabled Then
                f12Button.Enabled = False

                ' Text and a loaded row: save only when NeedUpdate reports changes, then leave.
                If clienteTextBox.Text.Trim <> String.Empty AndAlso TorneRia.publica.oCliDataRow IsNot Nothing Then

                    If NeedUpdate() Then
                        UpdateRow()
                    End If

                    Sair()
                Else
                    If clienteTextBox.Text.Trim <> String.Empty Then
                        ' Text but no row yet: replays an Enter key press through the KeyPress
                        ' handler, so the typed code is looked up as if Enter had been pressed.
                        clienteTextBox_KeyPress(clienteTextBox, New KeyPressEventArgs(ChrW(13)))
                    Else
                        ' Empty text and no row: just leave. Empty text with a row loaded does
                        ' nothing.
                        If TorneRia.publica.oCliDataRow Is Nothing Then
                            Sair()
                        End If
                    End If
                End If

                f12Button.Enabled = True
            End If
        Catch ex As Exception
            ' Re-enabled here as well, so a failed save does not leave the button disabled.
            f12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro f12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " MilhagemCheckBox "
    ''' <summary>
    ''' A checked box is shown in red to make it stand out; unchecked returns it to black.
    ''' </summary>
    Private Sub MilhagemCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MilhagemCheckBox.CheckedChanged
        Try
            If MilhagemCheckBox.Checked Then
                MilhagemCheckBox.ForeColor = Color.Red
            Else
                MilhagemCheckBox.ForeColor = Color.Black
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MilhagemCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region


#Region " Carrega Combos "

    ''' <summary>
    ''' Fills the five lookup combos from queries run through the shared _oComando. Its CommandText
    ''' is reassigned before each read. Items are appended without clearing the combos, so this
    ''' expects them to be empty when it is called.
    ''' </summary>
    Public Sub CarregaCombo()
        Try
            Dim oDataTable As New DataTable
            _oComando.CommandText = ComandoTxt.UF
            If _oADO.GenericReadSql(oDataTable, _oComando, "UF", Nothing, True) Then
                If oDataTable.Rows.Count > 0 Then
                    For linha = 0 To oDataTable.Rows.Count - 1
                        ufComboBox.Items.Add(oDataTable.Rows(linha)("DSC_UF").ToString.Trim)
                    Next
                End If
            End If
            ' The blank entry is added even when the query fails or returns no rows, so each combo
            ' always ends with an empty choice.
            ufComboBox.Items.Add("")

            ' A new DataTable is used for each query so rows from the previous read are not mixed
            ' in.
            oDataTable = New DataTable
            _oComando.CommandText = ComandoTxt.Grupo
            If _oADO.GenericReadSql(oDataTable, _oComando, "TB_GRUPO", Nothing, True) Then
                If oDataTable.Rows.Count > 0 Then
                    For linha = 0 To oDataTable.Rows.Count - 1
                        grupoComboBox.Items.Add(oDataTable.Rows(linha)("DSC_GRUPO").ToString.Trim)
                    Next
                End If
            End If
            grupoComboBox.Items.Add("")

            oDataTable = New DataTable
            _oComando.CommandText = ComandoTxt.Setor
            If _oADO.GenericReadSql(oDataTable, _oComando, "TB_SETOR", Nothing, True) Then
                If oDataTable.Rows.Count > 0 Then
                    For linha = 0 To oDataTable.Rows.Count - 1
                        setorComboBox.Items.Add(oDataTable.Rows(linha)("DSC_SETOR").ToString.Trim)
                    Next
                End If
            End If
            setorComboBox.Items.Add("")


            oDataTable = New DataTable
            _oComando.CommandText = ComandoTxt.Tipo_Documento
            If _oADO.GenericReadSql(oDataTable, _oComando, "TB_SETOR", Nothing, True) Then
                If oDataTable.Rows.Count > 0 Then
                    For linha = 0 To oDataTable.Rows.Count - 1
                        tpDocComboBox.Items.Add(oDataTable.Rows(linha)("DSC_TIPO_DOCUMENTO").ToString.Trim)
                    Next
                End If
            End If
            tpDocComboBox.Items.Add("")

            oDataTable = New DataTable
            _oComando.CommandText = ComandoTxt.Tipo_Contato
            If _oADO.GenericReadSql(oDataTable, _oComando, "TB_TIPO_CONTATO", Nothing, True) Then
                If oDataTable.Rows.Count > 0 Then
                    For linha = 0 To oDataTable.Rows.Count - 1
                        tpContComboBox.Items.Add(oDataTable.Rows(linha)("DSC_TIPO_CONTATO").ToString.Trim)
                    Next
                End If
            End If
            tpContComboBox.Items.Add("")
        Catch ex As Exception
            Throw New Exception("CarregaCombo" & vbNewLine & ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Tries the online database first when bOnline is True, and falls back to the local one.
    ''' Results are reported through the ByRef arguments: online success gives bOnline True and
    ''' sOnline "0"; local success gives bOnline False and "1"; both failing gives "2" with bOnline
    ''' unchanged. Example: bOnline True, online fails and local succeeds, so it returns True with
    ''' bOnline False and sOnline "1".
    ''' </summary>
    Private Function Conectar(ByRef bOnline As Boolean, ByRef sOnline As String) As Boolean
        Dim db As New Util.Server

        Try
            Conectar = False

            If bOnline Then
                ' Shows a status alert while connecting. The Refresh calls repaint the label
                ' before the connect call blocks the UI thread.
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Conectando Banco Online"
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                Conectar = ProPublicas.VerDadosInicial(Me, db, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.ComConexao, False)
                _oMsg.Close()
            End If

            ' Also reached directly when bOnline was False on entry, which skips the online
            ' attempt.
            If Conectar = False Then
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Conectando Banco Local"
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' A fresh Util.Server is used so state left by the failed online attempt is not
                ' reused.
                db = New Util.Server
                Conectar = ProPublicas.VerDadosInicial(Me, db, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.SemConexao, False)
                _oMsg.Close()

                If Conectar = True Then
                    bOnline = False
                    sOnline = "1"
                Else
                    sOnline = "2"
                End If
            Else
                bOnline = True
                sOnline = "0"
            End If

            ' Assigned on every path, including when both attempts failed, so later reads use
            ' whatever GenericConnection now holds.
            _oComando.Connection = GenericCommand.GenericConnection

        Catch ex As Exception
            Throw New Exception("Conectar" & vbNewLine & ex.Message)
        Finally
            ' _oMsg is passed to Auxiliar.FechaShow on every exit, including when a connect call
            ' throws before its Close line runs.
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Function

End Class
