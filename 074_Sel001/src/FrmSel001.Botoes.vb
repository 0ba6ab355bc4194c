' Handles three function-key buttons on the selection form. F5 reads the active promotions and
' lets the user pick one into drPromo. F6 confirms a selection of all products, validates the
' minimum and day fields, and closes the form. F7 discards the current selection and clears the
' screen. Each handler disables its own button while it runs and exits at once if the button is
' already disabled. The handlers share form-level state such as GC, oADOSeven, oSelecionado, sTipo
' and the bTodos/bF6 flags.
Imports Auxiliares.Auxiliares
Imports Almevik.ProPublicas
Imports Almevik.Auxiliares
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class FrmSel001
    Inherits System.Windows.Forms.Form

    Private Sub F5Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F5Button.Click

        Dim oBrwTable As New Almevik.FormbrowsePrd
        Dim dtPromo As New DataTable

        Try

            ' A disabled button means the handler is already running, so a repeated click does
            ' nothing.
            If Not F5Button.Enabled Then Exit Sub
            F5Button.Select()
            F5Button.Enabled = False

            ' Ler os Dados das Promoções
            GC.CommandText = " SELECT  COD_PROMOCAO, " & _
                                        " DSC_PROMOCAO, " & _
                                        " FLAG_TABELA " & _
                                        " FROM TB_PROMOCAO  WHERE " & vbNewLine & _
                                        " ISNULL(STATUS_PROMOCAO, '') = 'A' " & vbNewLine & _
                                        " ORDER BY DSC_PROMOCAO"

            ' ISNULL turns a null status into an empty string, so only rows whose status is
            ' exactly 'A' are listed. The browse opens only when the read succeeds and returns at
            ' least one row; otherwise the user gets a not-found message.
            If oADOSeven.GenericReadSql(dtPromo, GC, "Promocao", Nothing, True) AndAlso dtPromo.Rows.Count > 0 Then
                ' The row chosen in the browse is kept in the form-level drPromo field.
                drPromo = oBrwTable.BrowseTable(dtPromo, "Promoção", "R", False, False, False, True, True, False, False)
            Else
                MessageBox.Show("Promoções Não Localizadas !", "Atenção", MessageBoxButtons.OK, _
                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            ' Re-enabled on the normal path; the catch block re-enables it after an error.
            F5Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, _
                                    MessageBoxDefaultButton.Button1)
            F5Button.Enabled = True
        End Try

    End Sub

    Private Sub F6Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F6Button.Click
        Try
            If Not F6Button.Enabled Then Exit Sub
            F6Button.Select()
            F6Button.Enabled = False

            Select Case MessageBox.Show(Me, "Confirma Seleção de Todos os Produtos ?", "Atenção", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Case DialogResult.Yes

                    bTodos = True
                    ' If the minimum check fails, focus returns to the minimum box with its text
                    ' selected. The button is re-enabled so the user can try again.
                    If Not VerificaMinimo(oSelecionado.dDias) Then
                        MinimoTextBox.Select()
                        MinimoTextBox.SelectAll()
                        F6Button.Enabled = True
                        Exit Sub
                    Else
                        oSelecionado.sStatus = "A"
                        bF6 = True

                        ' The day counts are checked only when the related label is visible and
                        ' the type is "T". For example, "0" or "-3" is rejected, while "15" is
                        ' stored as 15. Non-numeric text makes the conversion throw, and the catch
                        ' block reports it.
                        If MsgNDiasLabel.Visible = True AndAlso sTipo = "T" Then
                            If DiasNVdaTextBox.Text = String.Empty OrElse CDbl(DiasNVdaTextBox.Text) <= 0 Then
                                MessageBox.Show(Me, "Verifique a Informação 'Dias Não Vendidos' !", "Atenção", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                                F6Button.Enabled = True
                                DiasNVdaTextBox.Select()
                                Exit Sub
                            Else
                                oSelecionado.iDiasNVda = Convert.ToInt32(DiasNVdaTextBox.Text)
                            End If
                        End If

                        ' Same rule as the 'Dias Não Vendidos' check, applied to the 'Dias Não
                        ' Comprados' field.
                        If MsgNCpaDiasLabel.Visible = True AndAlso sTipo = "T" Then
                            If DiasCpaTextBox.Text = String.Empty OrElse CDbl(DiasCpaTextBox.Text) <= 0 Then
                                MessageBox.Show(Me, "Verifique a Informação 'Dias Não Comprados' !", "Atenção", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                                F6Button.Enabled = True
                                DiasCpaTextBox.Select()
                                Exit Sub
                            Else
                                oSelecionado.iDiasNCpa = Convert.ToInt32(DiasCpaTextBox.Text)
                            End If
                        End If

                        ' Closing the form is the success exit, reached only after every check
                        ' passes. The button is left disabled.
                        Me.Close()
                    End If


                ' On No, nothing changes except re-enabling the button and moving focus to the
                ' type field.
                Case DialogResult.No
                    F6Button.Enabled = True
                    TipoTextBox.Select()
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, _
                MessageBoxDefaultButton.Button1)
            F6Button.Enabled = True
            F6Button.Select()
        End Try


    End Sub

    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7Button.Click
        Try
            If Not F7Button.Enabled Then Exit Sub
            F7Button.Select()
            F7Button.Enabled = False

            ' A new PadraoSelecao replaces the previous selection, dropping values set by earlier
            ' F6 validation. LimpaTela then clears the controls.
            oSelecionado = New PadraoSelecao
            LimpaTela()

            F7Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, _
                MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
