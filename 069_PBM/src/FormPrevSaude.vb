' Shows the progress and result of a PrevSaude exchange in a small dialog. When the form is first
' shown, it initializes the shared PrevSaude state, sends the request and passes itself to
' PrevSaude.VerificaRetorno. It then always posts the final message from PrevSaude._strRetorno.
' Mensagem updates the label and may be called from other threads. The dialog closes through OK,
' or by itself after a success when _bNAguardaOk is set.
Imports System.Threading
Imports Auxiliares
Imports Auxiliares.Constantes
Imports Auxiliares.Enumeradores
Imports RestSharp

Public Class FormPrevSaude

    ''' <summary>
    ''' When True, a successful finish closes the dialog after a short pause instead of waiting for
    ''' OK.
    ''' </summary>
    Public _bNAguardaOk As Boolean = False
    ''' <summary>
    ''' Set once the request has started, so a later Shown event does not send it again; it is
    ''' cleared on Load.
    ''' </summary>
    Private _bShow As Boolean

    Delegate Sub _MSG(_sMsg As String, bFinalizou As Boolean)

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Try
            Sair()
        Catch ex As Exception

            MessageBox.Show(Me, "OkButton_Click - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK,
                                  MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPrevSaude_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _bShow = False

    End Sub

    Private Sub FormPrevSaude_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try

            If Not PrevSaude.IniciarClasse() Then
                MessageBox.Show(Me, "FormPrevSaude_Show - " & vbCr & PrevSaude._strRetorno.sMsgRet, "Erro", MessageBoxButtons.OK,
                                      MessageBoxIcon.Error)

            ElseIf Not _bShow Then

                _bShow = True
                Mensagem("Iniciando Comunicação", False)

                If PrevSaude.SolicitacaoPrevSaude() Then
                    Mensagem("Aguardando Retorno PrevSaude...", False)

                    PrevSaude.VerificaRetorno(Me)
                End If
            End If
        Catch ex As Exception
            PrevSaude._strRetorno.sMsgRet = "FormPrevSaude_Shown - " & ex.Message
            MessageBox.Show(Me, PrevSaude._strRetorno.sMsgRet, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' Runs after every path, including a failed initialization or an exception, so the OK
        ' button always appears with the latest sMsgRet.
        Mensagem(PrevSaude._strRetorno.sMsgRet, True)


    End Sub

    Private Sub Mensagem(smsg As String, bFinalizou As Boolean)

        Dim _oMsg As _MSG = Nothing

        Try

            ' A call from a worker thread is sent back to the UI thread with the same arguments
            ' before any control is touched.
            If Me.InvokeRequired Then

                _oMsg = AddressOf Mensagem

                Me.Invoke(_oMsg, smsg, bFinalizou)

            Else

                MsgLabel.Text = smsg
                MsgLabel.Refresh()
                Me.Refresh()

                If bFinalizou Then
                    OkButton.Visible = True
                    OkButton.Enabled = True
                    OkButton.Select()

                    With PrevSaude._strRetorno


                        If .bTrnOk Then
                            MsgLabel.ForeColor = Color.DarkBlue

                            ' On success with no text, the default message is also stored in
                            ' sMsgRet. For example, bTrnOk True and smsg "" shows "Operação
                            ' Realizada Com Sucesso !".
                            If String.IsNullOrEmpty(smsg) Then

                                .sMsgRet = "Operação Realizada Com Sucesso !" & vbCrLf
                                smsg = .sMsgRet
                            End If

                        End If

                        ' A failure with no text gets a generic error message, and the label
                        ' colour is left unchanged.
                        If String.IsNullOrEmpty(smsg) Then
                            smsg = "Erro ao Realizar Operação !"
                        End If

                        MsgLabel.Text = smsg
                        MsgLabel.Refresh()


                        ' Blocks the UI thread for 750 ms so the success text stays visible before
                        ' the form closes.
                        If Me._bNAguardaOk AndAlso PrevSaude._strRetorno.bTrnOk Then
                            System.Threading.Thread.Sleep(750)
                            Sair()
                        End If
                    End With
                End If
            End If


        Catch exa As ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro Mensagem - " & ex.Message)

        End Try


    End Sub

    Private Sub Sair()


        Try


            Me.Close()


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try



    End Sub

    Private Sub FormRetorno_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyValue

                ' Escape only sets PrevSaude._bSair; the form itself stays open.
                Case Keys.Escape
                    PrevSaude._bSair = True


            End Select

        Catch ex As Exception
            Throw New Exception("Erro FormRetorno_KeyDown - " & ex.Message)
        End Try
    End Sub
End Class
