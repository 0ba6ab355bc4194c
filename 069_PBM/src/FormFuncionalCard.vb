''' <summary>
''' Runs FuncionalCard's return check once, when the form is first shown, and shows progress and
''' outcome text in a label before closing with an OK result. Shown initializes FuncionalCard, then
''' passes the form to VerificaRetorno. Mensagem updates the label and, on the final call, reveals
''' the OK button. The shared FuncionalCard._strRetorno supplies the final text (sMsgRet) and the
''' success flag (bTrnOk). When _bNAguardaOk is set, a successful run closes the form without
''' waiting for OK.
''' </summary>
Public Class FormFuncionalCard

    Public _bNAguardaOk As Boolean = False
    ''' <summary>
    ''' Ensures verification runs only on the first Shown event; Load resets it to False.
    ''' </summary>
    Private _bShow As Boolean

    ''' <summary>
    ''' Matches Mensagem's signature so the call can be re-issued on the UI thread through Invoke.
    ''' </summary>
    Public Delegate Sub _MSG(_sMsg As String, bFinalizou As Boolean)

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, "OkButton_Click - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFuncionalCard_Load(sender As Object, e As EventArgs) Handles Me.Load
        _bShow = False
    End Sub

    Private Sub FormFuncionalCard_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            If Not FuncionalCard.IniciarClasse() Then
                MessageBox.Show(Me, "FormFuncionalCard_Show - " & vbCr & FuncionalCard._strRetorno.sMsgRet, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Not _bShow Then
                _bShow = True
                Mensagem("Verificando Arquivo FuncionalCard...", False)
                FuncionalCard.VerificaRetorno(Me)
            End If

        Catch ex As Exception
            FuncionalCard._strRetorno.sMsgRet = "FormFuncionalCard_Shown - " & ex.Message
            MessageBox.Show(Me, FuncionalCard._strRetorno.sMsgRet, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after every path, including the failure paths, so the OK button always appears.
        Mensagem(FuncionalCard._strRetorno.sMsgRet, True)

    End Sub

    Private Sub Mensagem(smsg As String, bFinalizou As Boolean)

        Dim Msgdelegate As _MSG = Nothing

        Try

            ' Off the UI thread, the same arguments are marshalled through a synchronous Invoke
            ' instead of touching controls directly.
            If Me.InvokeRequired Then
                Msgdelegate = AddressOf Mensagem
                Invoke(Msgdelegate, smsg, bFinalizou)
            Else

                MsgLabel.Text = smsg
                MsgLabel.Refresh()
                Me.Refresh()

                If bFinalizou Then

                    OkButton.Visible = True
                    OkButton.Enabled = True
                    OkButton.Select()

                    With FuncionalCard._strRetorno

                        If .bTrnOk Then

                            MsgLabel.ForeColor = Color.DarkBlue
                            ' On success with no text, a default success message is also written
                            ' back into sMsgRet.
                            If String.IsNullOrEmpty(smsg) Then
                                .sMsgRet = "Operação Realizada Com Sucesso !" & vbCrLf
                                smsg = .sMsgRet
                            End If

                        End If

                        ' An empty message that is still empty here gets the generic error text.
                        If String.IsNullOrEmpty(smsg) Then
                            smsg = "Erro ao Realizar Operação !"
                        End If

                        MsgLabel.Text = smsg
                        MsgLabel.Refresh()

                        If _bNAguardaOk Then
                            If FuncionalCard._strRetorno.bTrnOk Then
                                ' Blocks the UI thread for 750 ms so the success text stays
                                ' readable before the form closes.
                                Threading.Thread.Sleep(750)
                                Sair()
                            End If
                        End If


                    End With

                End If

            End If

        Catch ex1 As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro Mensagem - " & ex.Message)
        End Try

    End Sub

    Private Sub Sair()
        Try
            ' Through DialogResult: Mono refuses a Close from Shown while the modal screen that
            ' opened this one still holds the keyboard.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormRetorno_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Dim KeyCode As Integer = e.KeyValue

        Catch ex As Exception
            Throw New Exception("Erro FormRetorno_KeyDown - " & ex.Message)
        End Try
    End Sub

End Class
