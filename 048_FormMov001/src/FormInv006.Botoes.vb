' Handles the function-key buttons of a stock-movement form: F2 turns grid quantity editing on or
' off, F6 opens the collector search, F7 opens printing, F9 abandons or exits, and F12 checks and
' records the movement. Each handler runs only while its button is enabled, then disables it so
' repeated clicks cannot re-enter, and enables it again on the normal path or in the Catch. They
' share the form's occurrence row _drOcor, whose flag_operacao and TIP_OCORRENCIA_ESTOQUE values
' pick the branches, plus _sLoja, _bPrimeiro and the wait alert _oMsg.
Imports Conexao.Conexao
Imports Auxiliares.Auxiliar
Imports ClassNota
Imports Almevik.almevik
Imports CColetor.FormColetor
Imports System.Windows.Forms

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    ' Declaração de Variáveis


#Region "TRATAMENTO DOS BOTÕES DE TELA"


#Region "Botões Vermelhos"


    Private Sub F2Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F2Button.Click
        Try    ' Habilita Edição de Quantidade Pelo Grid
            If F2Button.Enabled Then
                F2Button.Select()
                F2Button.Enabled = False
                ' Editing is toggled only when the grid has rows and flag_operacao is neither "C"
                ' nor "I"; otherwise focus goes to the description box and the grid's state is
                ' left as it was.
                If ProdMovDataGridView.RowCount > 0 AndAlso _drOcor("flag_operacao").ToString <> "C" AndAlso _drOcor("flag_operacao").ToString <> "I" Then
                    ' Flipping Enabled makes F2 a toggle: one press opens the grid for editing and
                    ' the next locks it again, with Habilita then adjusting the other controls to
                    ' match.
                    ProdMovDataGridView.Enabled = Not ProdMovDataGridView.Enabled
                    If ProdMovDataGridView.Enabled Then
                        ProdMovDataGridView.Select()
                    End If
                    Habilita()
                Else
                    If DescricaoTextBox.Enabled Then
                        DescricaoTextBox.Select()
                    End If
                End If
                F2Button.Enabled = True
            End If
        Catch ex As Exception
            F2Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub F6Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F6Button.Click
        ' Pesquisa Coletor
        Dim oColetor As New CColetor.FormColetor
        Try
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                ' The collector dialog gets the current store code before it is shown modally.
                oColetor._sLoja = _sLoja
                oColetor.ShowDialog(Me)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            F6Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The dialog is disposed in Finally, so it is released whether it closed normally or
            ' threw.
            oColetor.Dispose()
        End Try
    End Sub

    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7Button.Click
        Dim oImp As New FormMovPrint
        Try
            If F7Button.Enabled Then
                F7Button.Select()
                F7Button.Enabled = False
                oImp._drEmpresa = _drEmpresa
                oImp._sLoja = _sLoja
                ' The print form receives the occurrence row as its history row and the store row
                ' as its order row.
                oImp._drHis = _drOcor
                oImp._drPedido = _drLoja
                oImp.ShowDialog(Me)
                F7Button.Enabled = True
            End If
        Catch ex As Exception
            F7Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oImp.Dispose()
        End Try

    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        ' Sai da Rotina
        Dim bOk As Boolean = True
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                '--- ZERA PRODUTOS
                If _bPrimeiro Then
                    Sair()
                Else
                    If ProdMovDataGridView.RowCount > 0 Then
                        ' Confirmation is asked only when there are products in the grid;
                        ' answering No keeps the data and moves focus to F12 to save instead.
                        If MessageBox.Show(Me, "Confirma Abandono da Operação ?", "Atenção", MessageBoxButtons.YesNo,
                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            bOk = False
                            F12Button.Select()
                        End If
                    End If
                    If bOk Then
                        LimpaGrid()
                        ' InitializaTela runs once before and once after _bPrimeiro is set back to
                        ' True, so the second run sees the form in its first-screen state.
                        InicializaTela()
                        _bPrimeiro = True
                        InicializaTela()
                        Habilita()
                        InicializaRow()
                    End If
                End If
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        ' Insere Novo Registro
        Dim bOk As Boolean = Nothing
        Dim bAcerto As Boolean = Nothing
        Dim iPos As Integer
        Dim iQtdNota As Integer
        Dim iQtdTotal As Integer
        Dim sMsg As New String(String.Empty)
        Dim sDigit As New String(String.Empty)

        Try
            ' The movement date and number are cleared at the start of every press, before any
            ' check that might stop the save.
            _sDtMov = String.Empty
            _sNroMov = String.Empty
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                'Verifica Se é Operação de Psicotrópico
                If Not VerificaPsico(_drOcor("TIP_OCORRENCIA_ESTOQUE").ToString) Then
                    F12Button.Enabled = True
                    F12Button.Select()
                    Exit Sub
                End If
                If ProdMovDataGridView.Rows.Count = 0 Then
                    MessageBox.Show(Me, " Não Há Produto Informado !" & vbCrLf & "Selecione o Produto a Ser Movimentado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DescricaoTextBox.Select()
                    F12Button.Enabled = True
                    Exit Sub
                End If
                If Not VerificaDevolvido() Then
                    MessageBox.Show(Me, "Não Existem Produtos Devolvidos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DescricaoTextBox.Select()
                    F12Button.Enabled = True
                    Exit Sub
                End If
                bOk = False
                If Not _drOcor Is Nothing Then
                    bAcerto = False
                    bOk = False
                    ' The wait alert stays open during confirmation and insertion; the Finally
                    ' closes it on every exit path, including the early Exit Sub after
                    ' VerificaAcerto.
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde..."
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' Type "A" marks an adjustment. It must first pass VerificaAcerto and then an
                    ' explicit warning that lot and expiry records will be removed; only a Yes
                    ' sets bAcerto, which InsertMov receives.
                    If Trim(_drOcor("TIP_OCORRENCIA_ESTOQUE")).ToString.ToUpper = "A" Then
                        If VerificaAcerto() = False Then
                            F12Button.Enabled = True
                            Exit Sub
                        End If
                    End If
                    If Trim(_drOcor("TIP_OCORRENCIA_ESTOQUE")).ToString.ToUpper = "A" Then
                        If MessageBox.Show(Me, " Movimentações de Acerto Eliminam Todos  os Registros de Lotes/Vencimentos. Confirma Ação ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                            bOk = True
                            bAcerto = True
                        End If
                    Else
                        sMsg = "Confirma Movimentação ?"
                        ' For flag_operacao "T", an "E" type asks to confirm entry by the received
                        ' column. Any other type counts the rows marked as typed and warns if not
                        ' all are.
                        If _drOcor("FLAG_OPERACAO").ToString = "T" Then
                            If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "E" Then
                                sMsg = "Confirma Movimentação de Entrada de Acordo com a Coluna Recebido ?"
                            Else
                                For iPos = 0 To ProdMovDataGridView.RowCount - 1
                                    If ProdMovDataGridView.Rows(iPos).Cells("DIGITADO").Value = "S" Then
                                        iQtdNota += 1
                                    End If
                                    iQtdTotal += 1
                                Next
                                ' For example, with 5 rows of which 3 have DIGITADO = "S",
                                ' iQtdNota is 3 and iQtdTotal is 5, so the prompt reads
                                ' "Quantidade Digitada 3 Difere do Total 5".
                                If iQtdNota <> iQtdTotal Then
                                    sMsg = " Quantidade Digitada " & iQtdNota & " Difere do Total " & iQtdTotal & " de Produtos. Confirma Mesmo Assim ?"
                                End If
                            End If
                        End If
                        bOk = MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                    End If
                    ' AndAlso means InsertMov runs only after a Yes; when the insert succeeds,
                    ' LimpaTudo resets the form, otherwise F12 is enabled for another try.
                    If bOk AndAlso InsertMov(bAcerto) Then
                        LimpaTudo()
                    Else
                        F12Button.Enabled = True
                    End If
                    FechaShow(_oMsg)
                End If
            End If
        Catch ex As Exception
            ' On any exception F12 is enabled again and the message is shown with the handler name
            ' in the title, matching the other buttons.
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try

    End Sub

#End Region

End Class
