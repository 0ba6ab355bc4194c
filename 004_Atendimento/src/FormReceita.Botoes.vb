' Handles the function-key buttons of the prescription form, working on shared form state: the
' product table _dtPrdReceita, the prescription table _dtReceita and IdReceitaComboBox. F5 lets
' the user choose which products belong to the current prescription by writing or clearing its id
' in IDE_RECEITA. F6 deletes the selected prescription or clears the screen, then rebuilds the
' combo, and F7 chooses between a label and a print. F9 leaves after confirmation, and F12
' validates, may update the CRM, and stores the prescription before leaving. Each handler catches
' its own exceptions and shows them with the handler's name in the title.
Partial Public Class FormReceita
    Inherits System.Windows.Forms.Form

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Dim oBrowse As New Almevik.Formbrowser, _IdeReceita As Integer
        Dim _dt As New DataTable
        Try
            F5Button.Select()
            If F5Button.Enabled Then
                ' _IdeReceita goes to PegaIdeReceita before use, and every comparison below
                ' converts it to text to match IDE_RECEITA.
                PegaIdeReceita(_IdeReceita)
                With _dt
                    .Columns.Add("COD_PRODUTO")
                    .Columns.Add("DSC_PRODUTO")
                    .Columns.Add("QTD_PRODUTO")
                    .Columns.Add("IDE_SEQFIS")
                    .Columns.Add("IDE_RECEITA")
                    .Columns.Add("FLG_CONTROLE")
                    .Columns.Add("COD_RECEITUARIO")
                    .Columns.Add("VLR_TOTAL_FINAL")
                End With
                ' Only products that are free (empty IDE_RECEITA) or already on this prescription
                ' are offered, so products tied to another prescription never reach the dialog.
                ' E.g. with current id 2, rows holding "", "2" and "3" give two offered rows.
                For i As Integer = 0 To _dtPrdReceita.Rows.Count - 1
                    If _dtPrdReceita.Rows(i).Item("IDE_RECEITA").ToString = _IdeReceita.ToString OrElse _dtPrdReceita.Rows(i).Item("IDE_RECEITA") = String.Empty Then
                        With _dtPrdReceita.Rows(i)
                            _dt.Rows.Add(.Item("COD_PRODUTO"), .Item("DSC_PRODUTO"), .Item("QTD_PRODUTO"), .Item("IDE_SEQFIS"), .Item("IDE_RECEITA"), .Item("FLG_CONTROLE"), .Item("COD_RECEITUARIO"), .Item("VLR_TOTAL_FINAL").ToString)
                        End With
                    End If
                Next
                ' An empty list means no rows exist or every row carries another prescription's
                ' id, so the dialog is skipped.
                If _dt.Rows.Count = 0 Then
                    MessageBox.Show(Me, "Todos os Produtos Possuem Receita Identificada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                oBrowse._sTipo = "P"
                oBrowse._sTitulo = "Produtos Identificados"
                oBrowse._objData = _dt
                oBrowse.ShowDialog(Me)
                ' The dialog's selection replaces the offered table, and only these rows decide
                ' the new links.
                _dt = New DataTable
                _dt = oBrowse._dtSel
                If _dt.Rows.Count > 0 Then
                    For i As Integer = 0 To _dtPrdReceita.Rows.Count - 1
                        For a As Integer = 0 To _dt.Rows.Count - 1
                            ' Rows are matched on COD_PRODUTO together with IDE_SEQFIS, so two
                            ' lines of the same product are told apart. Matched rows get the
                            ' current id, while a row holding the current id that matches no
                            ' selected row is emptied, which releases it. Such a row may be
                            ' emptied during the scan and set again when its match is reached, so
                            ' only the final state counts.
                            If _dt.Rows(a).Item("COD_PRODUTO") = _dtPrdReceita.Rows(i).Item("COD_PRODUTO") AndAlso _dt.Rows(a).Item("IDE_SEQFIS") = _dtPrdReceita.Rows(i).Item("IDE_SEQFIS") Then
                                _dtPrdReceita.Rows(i).Item("IDE_RECEITA") = _IdeReceita
                                Exit For
                            ElseIf _dtPrdReceita.Rows(i).Item("IDE_RECEITA").ToString = _IdeReceita.ToString Then
                                _dtPrdReceita.Rows(i).Item("IDE_RECEITA") = String.Empty
                            End If
                        Next
                    Next
                ElseIf oBrowse._bF12 Then
                    ' With nothing selected and _bF12 set, this empties IDE_RECEITA only on the
                    ' product rows of this prescription.
                    For i As Integer = 0 To _dtPrdReceita.Rows.Count - 1
                        If _dtPrdReceita.Rows(i).Item("IDE_RECEITA").ToString = _IdeReceita.ToString Then _dtPrdReceita.Rows(i).Item("IDE_RECEITA") = String.Empty
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Whatever path was taken, the button ends up enabled and the browse dialog is
            ' disposed.
            If Not F5Button.Enabled Then F5Button.Enabled = True
            oBrowse.Dispose()
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            F6Button.Select()
            ' With the combo hidden, the key does nothing.
            If IdReceitaComboBox.Visible Then
                ' Any entry other than NOVA is deleted from _dtReceita after confirmation, while
                ' NOVA only asks whether to clear the screen. Both questions default to No.
                If IdReceitaComboBox.SelectedItem.ToString.ToUpper <> "NOVA" Then
                    If MessageBox.Show(Me, "Confirma Exclusão de Receita ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    Else
                        ' The combo's selected index addresses the row directly, so the combo's
                        ' item order must match _dtReceita's row order.
                        _dtReceita.Rows(IdReceitaComboBox.SelectedIndex).Delete()
                    End If
                ElseIf MessageBox.Show(Me, "Limpa Tela ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
                LimpaComprador(True)
                LimpaMedico(True)
                LimpaPaciente()
                ' LimpaProduto receives the item selected before ComboReceita rebuilds the list,
                ' so this order must stay.
                LimpaProduto(IdReceitaComboBox.SelectedItem)
                ComboReceita()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim _Reposta As New DialogResult
        Dim Mensagem As New Auxiliares.SMessages
        Try
            If F7Button.Enabled Then
                ' The button stays disabled while the choice box and printing run, so a second
                ' click cannot start another run. It is re-enabled on success and on error.
                F7Button.Enabled = False
                ' The three captions map to OK, Yes and Cancel: OK calls Etiqueta, Yes calls
                ' Imprimir, and Cancel does nothing.
                _Reposta = Mensagem.SvMsgBox("Atenção", "Impressão de:", 32, "OK;Yes;Cancel", "Etiqueta;Imprimir;Cancelar", Me)
                If _Reposta = DialogResult.OK Then
                    Etiqueta()
                ElseIf _Reposta = DialogResult.Yes Then
                    Imprimir()
                End If
                F7Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' _bSair is already true when Sair runs.
                _bSair = True
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim _sOperacao As String = String.Empty
        Try
            F12Button.Select()
            ' Nothing is saved unless VerificaCampos passes and the user confirms. Here the
            ' default button is Yes, unlike the other confirmations.
            If VerificaCampos() Then
                If MessageBox.Show(Me, "Confirma Dados?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' Offline, the CRM steps are skipped.
                    If _bOnline Then
                        ' The online command runs first, and the local command runs with the same
                        ' _sOperacao only if it succeeds. On failure the user may abort the whole
                        ' save, or continue without the local CRM call.
                        If Not AtualizaCRM(_oComandoOn, _sOperacao) Then
                            If MessageBox.Show(Me, "Não Foi Possível Atualizar CRM! " + vbNewLine + "Continua Mesmo Assim ?", vbNewLine + "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                                Exit Sub
                            End If
                        Else
                            AtualizaCRM(_oComandoLocal, _sOperacao)
                        End If
                    End If
                    ' Every path that gets here runs AlimentaReceita before Sair.
                    AlimentaReceita()
                    Sair()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
