' Handles the toolbar buttons and option controls of the manufacturer maintenance form. The button
' handlers share one pattern: each acts only while its button is enabled, disables it during the
' work so a repeated click cannot re-enter, and usually re-enables it at the end or in the Catch
' after showing the error. Most button handlers must first pass the VerificaCadastro gate. The
' current record is kept in _drFabricante: F3 replaces it, F4 and F12 create one, and Ativa and
' Excluir change its status. Whether F4Button is enabled also serves as the insert-mode flag read
' by F12, Desconto and F5, while the radio handlers enable or grey out dependent panels and text
' boxes through ChangeBackColorControl.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas

Partial Public Class FormFor001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses for its Click and MouseHover handlers below can
    ''' bind to it.
    ''' </summary>
    Public WithEvents F11Button As System.Windows.Forms.Button

#Region "Declaraçoes"

#End Region

    ''' <summary>
    ''' Reactivates the current manufacturer by writing status A through the same
    ''' DesativarFabricante command that Excluir uses with status E; only the STATUS parameter
    ''' differs.
    ''' </summary>
    Private Sub AtivaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AtivaButton.Click
        Try
            If AtivaButton.Enabled Then
                AtivaButton.Select()
                ' Disabling before the database call stops a second click from sending the command
                ' twice; on success the button stays disabled here, and only the Catch path
                ' re-enables it.
                AtivaButton.Enabled = False

                _oComando.CommandText = CommandFabricante.DesativarFabricante
                ' _oComando is shared with Excluir, so its parameter list is cleared before the
                ' two values are added; otherwise the previous call's parameters would still be
                ' attached.
                _oComando.Parameters.Clear()
                With _oComando.Parameters
                    .AddWithValue("@CODFABRICANTE", Trim(CodigoTextBox.Text))
                    .AddWithValue("@STATUS", "A")
                End With

                ' The in-memory row and the screen are updated only when the execution reports
                ' success, so a failed update leaves _drFabricante unchanged.
                If _database.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                    _drFabricante("STATUS_FABRICANTE") = "A"
                    Preenche()
                End If
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Ativo Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            AtivaButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the checkbox text in red while it is checked so the selected option stands out;
    ''' unchecking restores black.
    ''' </summary>
    Private Sub AtualizarCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AtualizarCheckBox.Click
        Try
            If AtualizarCheckBox.Checked = True Then
                AtualizarCheckBox.ForeColor = Color.Red
            Else
                AtualizarCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error AtualizarCheckBox_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same red/black marking as AtualizarCheckBox_Click.
    ''' </summary>
    Private Sub CadastroCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CadastroCheckBox.Click
        Try
            If CadastroCheckBox.Checked = True Then
                CadastroCheckBox.ForeColor = Color.Red
            Else
                CadastroCheckBox.ForeColor = Color.Black
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error CadastroCheckBox_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Discards unsaved edits by redrawing the form from _drFabricante through Preenche, but only
    ''' once VerificaCadastro allows it.
    ''' </summary>
    Private Sub CancelarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelarButton.Click
        Try
            If VerificaCadastro() = False Then Exit Sub

            If CancelarButton.Enabled Then
                CancelarButton.Select()
                CancelarButton.Enabled = False
                Preenche()
                CancelarButton.Enabled = True
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Error CancelarButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            CancelarButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Enabled controls get a white background and disabled ones the system control colour, so a
    ''' field's look matches whether it can be edited; the Nota, Pedido and Preco handlers route
    ''' their field toggling through here.
    ''' </summary>
    Private Sub ChangeBackColorControl(ByVal oControl As Control, ByVal bEnabled As Boolean)
        oControl.BackColor = If(bEnabled, System.Drawing.Color.White, System.Drawing.SystemColors.Control)
        oControl.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' This handler and several other radio handlers have an empty Catch, so a failure leaves the
    ''' controls as they were and shows no message.
    ''' </summary>
    Private Sub ConsignadonaoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsignadoNaoRadioButton.CheckedChanged
        Try
            If ConsignadoNaoRadioButton.Checked Then
                ProdutosButton.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the side that becomes checked acts: checking Sim enables ProdutosButton, and checking
    ''' Nao in the handler above disables it.
    ''' </summary>
    Private Sub ConsignadosimRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsignadoSimRadioButton.CheckedChanged
        Try
            If ConsignadoSimRadioButton.Checked Then
                If ConsignadoSimRadioButton.Checked Then
                    ProdutosButton.Enabled = True
                Else
                    ProdutosButton.Enabled = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DescontoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescontoButton.Click
        ' The dialog is created before the Try so the Finally can dispose of it on every path,
        ' including an early exit at VerificaCadastro.
        Dim _frmDesc000 As New FormDsc000

        Try
            If VerificaCadastro() = False Then Exit Sub

            ' Requires a loaded record and an enabled F4Button; F4 leaves that button disabled
            ' while a new manufacturer is being entered, so this action is blocked in insert mode.
            If DescontoButton.Enabled AndAlso Not _drFabricante Is Nothing AndAlso F4Button.Enabled Then
                DescontoButton.Select()
                DescontoButton.Enabled = False

                ' The description is padded to 52 characters by objSTR.PadC for the second line of
                ' the prompt; answering No skips the dialog but still re-enables the button.
                If MessageBox.Show("Altera o Desconto Máximo dos Produtos do Fornecedor " & vbCrLf _
                        & objSTR.PadC(Trim(DescricaoTextBox.Text), 52, " "c), "Atenção", MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' The manufacturer code and the store code from drEmpresa are both trimmed
                    ' before they are passed to the dialog.
                    _frmDesc000.ManufacturerCode = Trim(CType(_drFabricante.Item("cod_fabricante"), String))
                    _frmDesc000.sloja = Trim(CType(drEmpresa("COD_LOJA"), String))
                    _frmDesc000.ShowDialog()
                End If
                DescontoButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Desconto Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            DescontoButton.Enabled = True
        Finally
            _frmDesc000.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes logically: the record is kept, and its status is set to E through the same command
    ''' Ativa uses.
    ''' </summary>
    Private Sub ExcluirButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcluirButton.Click
        Try
            If ExcluirButton.Enabled Then
                ExcluirButton.Select()
                ExcluirButton.Enabled = False
                ' The prompt shows the code and the description. Outside the Catch, only the No
                ' answer re-enables the button; after a successful update it stays disabled here.
                If MessageBox.Show("Confirma Exclusão ? " & Trim(CodigoTextBox.Text) & " - " & _
                    Trim(DescricaoTextBox.Text) & "?" _
                    , "Atenção", MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then

                    _oComando.CommandText = CommandFabricante.DesativarFabricante
                    _oComando.Parameters.Clear()
                    With _oComando.Parameters
                        .AddWithValue("@CODFABRICANTE", Trim(CodigoTextBox.Text))
                        .AddWithValue("@STATUS", "E")
                    End With

                    ' As in Ativa, the cached status changes only after a successful execution.
                    If _database.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                        _drFabricante("STATUS_FABRICANTE") = "E"
                        Preenche()
                    End If

                Else
                    ExcluirButton.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Excluir Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ExcluirButton.Enabled = True
        End Try
    End Sub

    Private Sub F3Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F3Button.Click
        Try
            If VerificaCadastro() = False Then Exit Sub

            If F3Button.Enabled Then
                F3Button.Select()
                F3Button.Enabled = False
                ' VerMudanca runs before the search dialog can replace _drFabricante, so it still
                ' sees the record currently on screen.
                VerMudanca()
                ' A new search form is created on every press and kept in _productSearchForm.
                _productSearchForm = New Almevik.Formsl001

                ' _bPessoas chooses the search option passed to the dialog: O when set, F
                ' otherwise.
                If _bPessoas Then
                    _productSearchForm.cOpcao = "O"c
                Else
                    _productSearchForm.cOpcao = "F"c
                End If

                _productSearchForm.ShowDialog(Me)
                ' A false bSair means a row was picked, and its drPesquisa becomes the current
                ' record and is displayed; otherwise the previous record stays.
                If _productSearchForm.bSair = False Then
                    _drFabricante = _productSearchForm.drPesquisa
                    Preenche()
                End If
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "F3 Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F3Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Starts entry of a new manufacturer. F4Button is left disabled at the end, except in the
    ''' Catch, and F12 reads that disabled state as insert mode and re-enables the button after a
    ''' successful Inserir.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F4Button.Click

        Try
            If F4Button.Enabled Then
                F4Button.Select()
                F4Button.Enabled = False

                ' When _bProd is set, the current screen is neither checked with VerMudanca nor
                ' cleared before the code is prepared.
                If Not _bProd Then
                    VerMudanca()
                    LimpaTela()
                End If

                ' If the company flag FLG_CODIGO_FORNECEDOR equals S, VerificaCodigo(True) runs
                ' first. If the code box ends up filled, the code is locked, focus goes to the
                ' description and LerTabela runs; otherwise the user types the code. With any
                ' other flag value the code is typed by hand.
                If drEmpresa("FLG_CODIGO_FORNECEDOR").ToString = "S" Then
                    VerificaCodigo(True)
                    If Not CodigoTextBox.Text = String.Empty Then
                        CodigoTextBox.Enabled = False
                        DescricaoTextBox.Select()
                        LerTabela()
                    Else
                        CodigoTextBox.Enabled = True
                        CodigoTextBox.Select()
                    End If
                Else
                    CodigoTextBox.Enabled = True
                    CodigoTextBox.Select()
                End If
                ' VerificaBotao runs after the code box state is settled, whichever branch was
                ' taken.
                VerificaBotao()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "F4 Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F4Button.Enabled = True
        End Try

    End Sub

    Private Sub F5Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F5Button.Click
        ' Created before the Try so the Finally disposes of it on every path.
        Dim _frmFor003 As New FormFor003

        Try
            If VerificaCadastro() = False Then Exit Sub

            ' Like Desconto, this is blocked while F4Button is disabled. With no record loaded,
            ' the button is re-enabled without opening the dialog.
            If F5Button.Enabled AndAlso F4Button.Enabled Then
                F5Button.Select()
                F5Button.Enabled = False

                If Not _drFabricante Is Nothing Then
                    ' The cod_fabricante value is passed untrimmed, unlike in Desconto.
                    _frmFor003.sCodFab = CType(_drFabricante.Item("cod_fabricante"), String)
                    _frmFor003.ShowDialog()
                End If
                F5Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "F5 Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F5Button.Enabled = True
        Finally
            _frmFor003.Dispose()
        End Try
    End Sub

    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7Button.Click
        Dim oFrmimprime As FormImprime
        Dim tmpBool As Boolean

        oFrmimprime = New FormImprime()
        ' tmpBool is set to True before the Try, so the print dialog opens whenever the button is
        ' enabled and the gate passes.
        tmpBool = True

        Try
            If VerificaCadastro() = False Then Exit Sub

            If F7Button.Enabled Then
                F7Button.Select()
                F7Button.Enabled = False
                VerMudanca()

                If tmpBool Then
                    ' The print form receives _bPessoas and is shown modally with this form as
                    ' owner.
                    oFrmimprime.bPessoas = _bPessoas
                    oFrmimprime.ShowDialog(Me)
                End If

                F7Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "F7 Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F7Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form after VerMudanca. F12's Finally also reaches this handler when _bProd is
    ''' set, and that path too passes through VerificaCadastro.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click

        Try
            If VerificaCadastro() = False Then Exit Sub

            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                VerMudanca()
                Me.Close()
                ' Re-enabling after Close keeps the button usable if the form is still open when
                ' Close returns.
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "F9 Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the file layout dialog for the current manufacturer. With no record loaded, indexing
    ''' _drFabricante throws, and the Catch shows the error and re-enables the button.
    ''' </summary>
    Private Sub F11Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F11Button.Click
        Dim oFrmlay001 As FormLay001

        oFrmlay001 = New FormLay001

        Try
            If VerificaCadastro() = False Then Exit Sub

            If F11Button.Enabled Then
                F11Button.Select()
                F11Button.Enabled = False

                oFrmlay001.ManufacturerCode = CType(_drFabricante("COD_FABRICANTE"), String)
                oFrmlay001.ShowDialog()

                F11Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F11Button.Enabled = True
        End Try
    End Sub

    Private Sub F11Button_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles F11Button.MouseHover

        Try
            ' Shows the tooltip text on hover; any failure is ignored.
            ToolTip1.Show("Layout De Arquivo", F11Button)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim tmpBool As Boolean = False
        Try

            If F12Button.Enabled Then
                F12Button.Focus()
                F12Button.Select()
                F12Button.Enabled = False

                ' A disabled F4Button means a new record is being entered (see F4Button_Click);
                ' otherwise this button only runs VerMudanca on the existing record.
                If Not F4Button.Enabled Then
                    ' VerificaCodigo receives True when the code box is locked and False when the
                    ' user typed the code. Example: flag S with a filled code leaves CodigoTextBox
                    ' disabled, so the call becomes VerificaCodigo(True).
                    tmpBool = VerificaCodigo(Not CodigoTextBox.Enabled)

                    If tmpBool = False Then
                        F12Button.Enabled = True
                        ' Exit Sub inside the Try still runs the Finally, so the _bProd close
                        ' below happens even when the code check fails.
                        Exit Sub
                    End If

                    ' After a successful Inserir the form leaves insert mode: F4 is enabled again,
                    ' the code is locked, Primeiro(False) runs and the buttons are refreshed. A
                    ' failed insert keeps insert mode, so the entry can be corrected and saved
                    ' again.
                    If Inserir() Then
                        F4Button.Enabled = True
                        CodigoTextBox.Enabled = False
                        Primeiro(False)
                        VerificaBotao()
                    End If
                Else
                    VerMudanca()
                End If
                F12Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "F12 Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        Finally
            ' The Finally runs after success, failure, an exception or an early exit. When _bProd
            ' is set, the flag is cleared before the form is closed through F9Button_Click, so the
            ' close happens once.
            If _bProd Then
                _bProd = False
                F9Button_Click(sender, New System.EventArgs)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Inner option of the Nota group: Sim makes NotaTextBox editable, and Nao, in the next
    ''' handler, greys it out.
    ''' </summary>
    Private Sub NotaCsimRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotaCsimRadioButton.CheckedChanged
        Try
            If NotaCsimRadioButton.Checked Then
                ChangeBackColorControl(NotaTextBox, True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NotaCnaoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotaCnaoRadioButton.CheckedChanged
        Try
            If NotaCnaoRadioButton.Checked Then
                ChangeBackColorControl(NotaTextBox, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enables the inner panel, then reapplies the inner Sim handler, which changes NotaTextBox
    ''' only when NotaCsimRadioButton is checked; with the inner Nao selected the text box stays
    ''' greyed.
    ''' </summary>
    Private Sub NotasimRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotaSimRadioButton.CheckedChanged
        Try
            If NotaSimRadioButton.Checked Then
                NotaCPanel.Enabled = True
                NotaCsimRadioButton_CheckedChanged(sender, e)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switching the outer option off disables the inner panel and greys NotaTextBox whatever the
    ''' inner choice is.
    ''' </summary>
    Private Sub NotanaoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotaNaoRadioButton.CheckedChanged
        Try
            If NotaNaoRadioButton.Checked Then
                NotaCPanel.Enabled = False
                ChangeBackColorControl(NotaTextBox, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Greys all five order-related text boxes together; PedidoCsimRadioButton_CheckedChanged below
    ''' enables the same five.
    ''' </summary>
    Private Sub PedidoCnaoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PedidoCnaoRadioButton.CheckedChanged

        Try
            If PedidoCnaoRadioButton.Checked Then
                ChangeBackColorControl(ProgramaTextBox, False)
                ChangeBackColorControl(PedidoEnviarTextBox, False)
                ChangeBackColorControl(PedidoReceberTextBox, False)
                ChangeBackColorControl(ParamEnviarTextBox, False)
                ChangeBackColorControl(ParamReceberTextBox, False)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PedidoCnaoRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PedidoCsimRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PedidoCsimRadioButton.CheckedChanged
        Try
            If PedidoCsimRadioButton.Checked Then
                ChangeBackColorControl(ProgramaTextBox, True)
                ChangeBackColorControl(PedidoEnviarTextBox, True)
                ChangeBackColorControl(PedidoReceberTextBox, True)
                ChangeBackColorControl(ParamEnviarTextBox, True)
                ChangeBackColorControl(ParamReceberTextBox, True)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PedidoCsimRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The outer Nao disables PedidoCPanel and greys the same five boxes as PedidoCnao, whatever
    ''' the inner option is.
    ''' </summary>
    Private Sub PedidonaoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PedidoNaoRadioButton.CheckedChanged
        Try
            If PedidoNaoRadioButton.Checked Then
                PedidoCPanel.Enabled = False
                ChangeBackColorControl(ProgramaTextBox, False)
                ChangeBackColorControl(PedidoEnviarTextBox, False)
                ChangeBackColorControl(PedidoReceberTextBox, False)
                ChangeBackColorControl(ParamEnviarTextBox, False)
                ChangeBackColorControl(ParamReceberTextBox, False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PedidonaoRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' As with NotaSim, this enables the panel and then defers to the inner Sim handler, which
    ''' enables the five boxes only if PedidoCsimRadioButton is checked. Unlike the Nota and Preco
    ''' handlers, the Pedido handlers report errors in a message box.
    ''' </summary>
    Private Sub PedidosimRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PedidoSimRadioButton.CheckedChanged

        Try
            If PedidoSimRadioButton.Checked Then
                PedidoCPanel.Enabled = True
                PedidoCsimRadioButton_CheckedChanged(sender, e)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PedidosimRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Inner Preco option: Nao greys PrecoTextBox, and Sim, in the next handler, makes it editable.
    ''' </summary>
    Private Sub PrecoCnaoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrecoCnaoRadioButton.CheckedChanged
        Try
            If PrecoCnaoRadioButton.Checked Then
                ChangeBackColorControl(PrecoTextBox, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PrecoCsimRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrecoCsimRadioButton.CheckedChanged
        Try
            If PrecoCsimRadioButton.Checked Then
                ChangeBackColorControl(PrecoTextBox, True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The outer Nao also disables the Cadastro and Atualizar checkboxes, which PrecosimRadioButton
    ''' re-enables.
    ''' </summary>
    Private Sub PreconaoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreconaoRadioButton.CheckedChanged
        Try
            If PreconaoRadioButton.Checked Then
                PrecoCPanel.Enabled = False
                ChangeBackColorControl(PrecoTextBox, False)
                CadastroCheckBox.Enabled = False
                AtualizarCheckBox.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enables the panel and both checkboxes, then lets the inner Sim handler decide whether
    ''' PrecoTextBox becomes editable.
    ''' </summary>
    Private Sub PrecosimRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrecosimRadioButton.CheckedChanged
        Try
            If PrecosimRadioButton.Checked Then
                PrecoCPanel.Enabled = True
                CadastroCheckBox.Enabled = True
                AtualizarCheckBox.Enabled = True
                PrecoCsimRadioButton_CheckedChanged(sender, e)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
