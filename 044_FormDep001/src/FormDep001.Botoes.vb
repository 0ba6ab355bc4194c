' Handles the clicks and checkbox changes of the dependent form: cancelling edits, changing a
' dependent's status, searching, starting a new entry, and opening the limit, cleanup and save
' dialogs. Most button handlers share one guard: check Enabled, select the button, then disable it
' so a second click is ignored while the work runs, and re-enable it at the end or in Finally. The
' handlers share form state: drPesquisar holds the current dependent row, sCodCli the client code,
' and oComando and oAdo carry the SQL. After a new entry starts, f4Button stays disabled and
' bCadastro is True; F3 and F12 read that state.
Imports TorneRia
Imports Conexao

Partial Class FormDep001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Paints the caption red while the dependent is marked blocked and black otherwise, so the
    ''' state stands out.
    ''' </summary>
    Private Sub BloqueadoCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles BloqueadoCheckBox.CheckedChanged
        If BloqueadoCheckBox.Checked Then
            BloqueadoCheckBox.ForeColor = Color.Red
        Else
            BloqueadoCheckBox.ForeColor = Color.Black
        End If
    End Sub

#Region "Botoes"
    Private Sub CancButton_Click(sender As Object, e As EventArgs) Handles cancButton.Click

        Try

            ' The Enabled guard makes a click on a disabled button do nothing, even though Finally
            ' below still re-enables it.
            If cancButton.Enabled Then

                ' Refills every field from drPesquisar, which throws away any unsaved edits made
                ' on screen.
                cancButton.Select()
                cancButton.Enabled = False

                ' comeca no cad cliente
                Preenche(drPesquisar)
                ' comeca no cad dependente
                cancButton.Enabled = False

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro CancButton_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error, so the button is never left disabled.
            If Not cancButton.Enabled Then
                cancButton.Enabled = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' bExcluido records whether the status change was committed, so Catch and Finally do not
    ''' re-enable delete after a successful change.
    ''' </summary>
    Private Sub DelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles delButton.Click
        Dim sComandoText As String = Nothing
        Dim bExcluido As Boolean = False
        Try
            If delButton.Enabled Then

                delButton.Select()
                delButton.Enabled = False

                delButton.Enabled = False

                ' Status_Dependente is used by both delete and redo; only the @BLOQUEIO value
                ' differs ("E" here, "A" in redo).
                sComandoText = TorneRia.ComandoTxt.Status_Dependente

                ' oComando is shared across the form, so its parameters are cleared first;
                ' otherwise parameters left over from an earlier command would still be attached.
                oComando.Parameters.Clear()
                With oComando.Parameters
                    .AddWithValue("@BLOQUEIO ", "E")
                    .AddWithValue("@codcon ", drPesquisar("cod_consumidor"))
                    .AddWithValue("@CODCLIENTE", sCodCli)
                    .AddWithValue("@CODDEPENDENTE", codigoMaskEdit.Text)
                End With

                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sComandoText

                If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then

                    ' On success the buttons swap: redo becomes the only way back, and cleanup is
                    ' offered only for a dependent shown as EXCLUIDO.
                    situLabel.Text = "EXCLUIDO"
                    redoButton.Enabled = True
                    delButton.Enabled = False
                    bExcluido = True
                    LimpezaButton.Enabled = True

                Else

                    delButton.Enabled = True

                End If

                ' The table is reloaded whether or not the update succeeded, so the grid shows
                ' what the database holds.
                Lertabela()
            End If

        Catch ex As Exception

            delButton.Enabled = Not bExcluido
            MessageBox.Show(ex.Message, "Erro DelButton_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)

        Finally

            ' Re-enables delete only when the status was not changed; after a successful change it
            ' must stay disabled.
            If Not delButton.Enabled AndAlso Not bExcluido Then
                delButton.Enabled = True
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Opens the Formsl001 search for the client's dependents and loads the chosen one into the
    ''' form.
    ''' </summary>
    Private Sub F3Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles f3Button.Click

        Dim sResp As String = New String("")
        Dim oFormsl As New Formsl001

        Try

            If f3Button.Enabled Then

                f3Button.Select()
                f3Button.Enabled = False

                ' A disabled f4Button means F4 started a new entry that has not been saved.
                ' Answering No leaves through Exit Sub, but Finally still re-enables f3Button and
                ' disposes oFormsl.
                If Not f4Button.Enabled = True Then

                    If MessageBox.Show("Abandona Alterações ?", "Atenção",
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                                       MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                        f4Button.Enabled = True

                    Else : Exit Sub

                    End If

                End If

                ' Searching needs a current row; with none the user is sent back to the code
                ' field.
                If Not drPesquisar Is Nothing Then

                    oFormsl.codigo = sCodCli
                    oFormsl.DependenteLabel.Text = "Dependente"
                    oFormsl.ShowDialog()

                    ' drPesquisa is Nothing when the dialog closes without a choice. The form is
                    ' then refilled from the previous row rather than cleared.
                    If Not oFormsl.drPesquisa Is Nothing Then

                        Limpaform()
                        drPesquisar = oFormsl.drPesquisa
                    End If
                    ClassComun.AtualizaValores(sResp, oValores, sCodCli, "", False)
                    Preenche(drPesquisar)
                    SelecionaDep(True)
                    Lertabela()
                    nomeTextBox.Focus()

                Else

                    MessageBox.Show("Não Há Dependente Cadastrado !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information,
                                    MessageBoxDefaultButton.Button1)

                    codigoMaskEdit.Focus()

                End If

                f3Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F3Button_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        Finally
            If Not f3Button.Enabled Then
                f3Button.Enabled = True
            End If
            oFormsl.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Starts a new dependent after confirmation. There is no Finally, so on Yes f4Button stays
    ''' disabled to mark the pending entry; it is re-enabled only on No or on an error.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles f4Button.Click

        Try

            If f4Button.Enabled Then

                f4Button.Select()
                f4Button.Enabled = False


                If MessageBox.Show("Cadastra Novo Dependente ?", "atenção",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                    ' comeca no cad cliente
                    Limpaform()
                    ' comeca no cad dependente
                    If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE").ToString = "U" Then
                        codigoMaskEdit.Enabled = True
                        codigoMaskEdit.Focus()

                    Else
                        CdepCodMax(sCodMax)
                        codigoMaskEdit.Text = sCodMax
                        codigoMaskEdit.Enabled = False
                        nomeTextBox.Focus()
                        ' The limit dialog needs the row of a saved dependent, so it is blocked
                        ' during a new entry.
                        f8Button.Enabled = False

                    End If

                    ' F12's Finally reads this flag to keep f4Button disabled while the new entry
                    ' is pending.
                    bCadastro = True

                Else

                    f4Button.Enabled = True

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F4Button_click", MessageBoxButtons.OK,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            f4Button.Enabled = True

        End Try

    End Sub

    Private Sub F7Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles f7Button.Click

        Try

            If f7Button.Enabled Then
                f7Button.Select()
                f7Button.Enabled = False

                Dep001()

                f7Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F7Button_click", MessageBoxButtons.OK,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If Not f7Button.Enabled Then
                f7Button.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens Formdep002 with the current dependent's limit. A DBNull VLR_LIMITE makes CDec throw,
    ''' and the error is shown by the Catch.
    ''' </summary>
    Private Sub F8Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles f8Button.Click
        Dim oFormLimite As New Formdep002

        Try

            If f8Button.Enabled Then

                f8Button.Select()
                f8Button.Enabled = False

                ' These two codes are set through the Formdep002 name, not on oFormLimite. Only
                ' dVlrLimite is set on the instance that is shown.
                Formdep002.sCodigoCli = sCodCli
                Formdep002.sCodigoCon = drPesquisar("COD_CONSUMIDOR").ToString

                oFormLimite.dVlrLimite = CDec(drPesquisar("VLR_LIMITE"))
                oFormLimite.ShowDialog()
                f8Button.Enabled = True

            End If

        Catch ex As Exception
            f8Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oFormLimite.Dispose()
        End Try

    End Sub

    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles f9Button.Click

        Try

            If f9Button.Enabled Then

                f9Button.Select()
                f9Button.Enabled = False

                ' Checks the entry, clears the dependent code, then closes through CloseHandle
                ' with the clicked button as sender.
                VerificaCadastro()
                sCodDep = String.Empty
                CloseHandle(sender, True)

                f9Button.Enabled = True

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not f9Button.Enabled Then
                f9Button.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Validates and saves the dependent and closes the form. A "Aguarde..." alert stays on screen
    ''' while this runs.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles f12Button.Click

        Dim sResp As String = New String("")

        Dim oFormAlert As New Auxiliares.FrmShowAlert

        Try

            If f12Button.Enabled Then

                f12Button.Select()
                f12Button.Enabled = False

                oFormAlert.lblMSG.Text = "Aguarde..."
                oFormAlert.Show(Me)
                ' Refresh paints the modeless alert at once. The work below runs on the UI thread
                ' and would otherwise block its first paint.
                oFormAlert.Refresh()

                ' A blank or all-space code is rejected before VerificaCadastro runs.
                If Trim(codigoMaskEdit.Text) <> String.Empty Then

                    VerificaCadastro()

                    ' The form closes only when bTipo is False after the check. bSaiBoolean is set
                    ' before Close.
                    If Not bTipo Then

                        bSaiBoolean = True
                        Me.Close()

                    End If

                Else
                    MessageBox.Show("Código de Dependente Inválido !", "Atenção",
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning,
                                     MessageBoxDefaultButton.Button1)

                End If

                f12Button.Enabled = True

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro F12Button_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliares.Auxiliar.FechaShow(oFormAlert)

            ' Keeps f4Button disabled while a new entry is pending (bCadastro True) and restores
            ' it otherwise.
            If Not f4Button.Enabled Then
                f4Button.Enabled = Not bCadastro
            End If

            If Not f12Button.Enabled Then
                f12Button.Enabled = True
            End If
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Opens the FormLdep001 cleanup dialog for the current client and consumer, passing the
    ''' logged-in user. Delete enables this button and redo disables it.
    ''' </summary>
    Private Sub LimpezaButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LimpezaButton.Click

        Dim Fld001Limpeza As New FormLdep001

        Try
            If LimpezaButton.Enabled Then

                LimpezaButton.Select()
                LimpezaButton.Enabled = False


                Fld001Limpeza.CodCli = sCodCli
                ' Reads drPesquisar without a null check; if no row is loaded, the Catch reports
                ' the error.
                Fld001Limpeza.CodCon = drPesquisar("cod_consumidor").ToString
                Fld001Limpeza.sUser = Almevik.ProPublicas.sUser
                Fld001Limpeza.ShowDialog(Me)

            End If

        Catch ex As Exception

            If Not LimpezaButton.Enabled Then
                LimpezaButton.Enabled = True
            End If

            MessageBox.Show(ex.Message, "Erro LimpezaButton_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If Not LimpezaButton.Enabled Then
                LimpezaButton.Enabled = True
            End If
            Fld001Limpeza.Dispose()

        End Try

    End Sub

#Region "Leitura"


    ''' <summary>
    ''' Same red and black caption rule as the blocked checkbox, here for the mileage option.
    ''' </summary>
    Private Sub MilhagemCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles MilhagenCheckBox.CheckedChanged
        If MilhagenCheckBox.Checked Then
            MilhagenCheckBox.ForeColor = Color.Red
        Else
            MilhagenCheckBox.ForeColor = Color.Black
        End If
    End Sub

    Private Sub NomeTextBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles nomeTextBox.Click

        Try

            ' Moves the caret to the end of the name on click, so typing appends instead of
            ' replacing a selection.
            nomeTextBox.SelectionStart = nomeTextBox.Text.Length

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro NomeTextBox_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

#End Region

#Region "Redo"


    ' redo 
    Private Sub RedoButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles redoButton.Click

        ' Mirror of delete with "A": it reactivates the dependent and swaps the buttons back. It
        ' has no Finally, so on failure redo is re-enabled only by the Else branch or by the
        ' Catch.
        Dim sComandoText As String = Nothing
        Dim bAtivo As Boolean = False

        Try

            If redoButton.Enabled Then

                redoButton.Select()
                redoButton.Enabled = False

                sComandoText = TorneRia.ComandoTxt.Status_Dependente

                oComando.Parameters.Clear()

                With oComando.Parameters
                    .AddWithValue("@BLOQUEIO ", "A")
                    .AddWithValue("@codcon ", drPesquisar("cod_consumidor"))
                    .AddWithValue("@CODCLIENTE", sCodCli)
                    .AddWithValue("@CODDEPENDENTE", codigoMaskEdit.Text)
                End With

                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sComandoText

                If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then

                    situLabel.Text = "ATIVO"
                    delButton.Enabled = True
                    redoButton.Enabled = False
                    bAtivo = True
                    LimpezaButton.Enabled = False
                Else

                    redoButton.Enabled = True

                End If

                Lertabela()

            End If
        Catch ex As Exception
            ' bAtivo keeps redo disabled when the exception came after the status was already
            ' changed.
            redoButton.Enabled = Not bAtivo
            MessageBox.Show(ex.Message, "Erro RedoButton_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Reloads the current dependent row from the database into a fresh DataTable, using the client
    ''' code and the trimmed dependent code.
    ''' </summary>
    Private Sub AtuaPesquisa()

        Dim sSql As String = New String("")

        Try

            objtable = New DataTable
            sSql = TorneRia.ComandoTxt.selectDependProperty(sCodCli, Trim(codigoMaskEdit.Text), "C"c, "AE")

            oComando.CommandText = sSql
            oComando.Connection = GenericCommand.GenericConnection

            oAdo.GenericReadSql(objtable, oComando, "Dependente", Nothing, True)

            ' Only the first returned row is used. If no rows come back, drPesquisar keeps its
            ' previous row rather than becoming Nothing.
            If objtable.Rows.Count > 0 Then
                drPesquisar = objtable.Rows(0)
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro AtuaPesquisa", MessageBoxButtons.OK,
                            MessageBoxIcon.Error)

        End Try

    End Sub


End Class
