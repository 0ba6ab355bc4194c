' A form that collects a seller code and an authorization number and checks the seller's
' permission. It sends a request through VidaLink, then polls once per second for a response file
' until the file exists and is free, or until the operator gives up after the timeout. On a failed
' transaction the form reappears with the returned message; otherwise the seller is recorded and
' the form closes. Callers exchange data through the public fields _strAutorizacao and
' _strConfirmacaoAutorizacao. Load first checks the local database connection, and key handlers
' map Enter to focus moves and F9/F12 to the buttons.
Option Strict Off
Option Explicit On

Imports Conexao
Imports Conexao.Util, Conexao.ADOSeven
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Almevik

Public Class FormVidaLink

    ''' <summary>
    ''' sCodTerminal is read but never assigned in this class, so it must hold the terminal before
    ''' F12 is pressed; F12 fills sNroAutorizacao and the strVidaLink sequence and function.
    ''' </summary>
    Public _strAutorizacao As New Autorizacao
    ''' <summary>
    ''' F12 replaces this with a new instance once the request is sent. PreencheDadosAutorizacao
    ''' then fills bTrnOk and sMsg, which callers can read after the form closes.
    ''' </summary>
    Public _strConfirmacaoAutorizacao As New ConfirmacaoAutorizacao

    Dim _oAdo As New GenericSql
    Dim _oMsg As New FrmShowAlert
    Dim _oComando As New GenericCommand
    Dim _strDados As New Server

    ''' <summary>
    ''' Closes without sending, leaving _strConfirmacaoAutorizacao as it was.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click

        Try


            Sair()


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click

        Dim _bReturno As Boolean = False

        Try


            If VendedorTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe um Vendedor .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VendedorTextBox.Select()
                Exit Sub
            End If

            ' Repeats the check from VendedorTextBox_Validated, since F12 can be pressed while
            ' focus is still in the seller box.
            If Not Conexao.Permissao.Autoriza_Modulo_Funcao(560, VendedorTextBox.Text.Trim, ProPublicas.sCodLoja, _oComando.Connection, False, "", False) Then
                MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VendedorTextBox.Select()
                VendedorTextBox.SelectAll()
                Exit Sub
            End If

            With _strAutorizacao.strVidaLink
                ' Spaces are removed and the number is left-padded to 12, e.g. "123 456" becomes
                ' "123456" and then "000000123456".
                _strAutorizacao.sNroAutorizacao = objSTR.PadL(AutorizacaoMaskedTextBox.Text.Replace(" ", String.Empty).Trim, 12, "0")
                .s4NroSeq = PegaNroSequencial("4")
                .s4IdeFuncao = CStr(12)
            End With

            ' Layout is a 4-digit sequence, the function "12", then the 12-digit authorization.
            ' For example, sequence "7" gives "0007" & "12" & "000000123456" =
            ' "000712000000123456", 18 characters.
            Dim _sMsg As String = objSTR.PadL(_strAutorizacao.strVidaLink.s4NroSeq, 4, "0") & _strAutorizacao.strVidaLink.s4IdeFuncao & _strAutorizacao.sNroAutorizacao

            ' Called with the terminal before the VidaLink paths, file name and timeout are used
            ' below.
            VidaLink.Configuracao(_strAutorizacao.sCodTerminal)

            ' A leftover response file is only logged; the send still goes ahead.
            If File.Exists(VidaLink._sPathResposta & VidaLink._sNomeArquivo) = True Then CriaLog(String.Format("*** Erro: Existe um Arquivo Pendente: {0}{1}{2}", VidaLink._sPathResposta, VidaLink._sNomeArquivo, vbCrLf) _
                                                                                              , "K" _
                                                                                              , _strAutorizacao.sCodTerminal _
                                                                                              , "4")

            If VidaLink.EnvioVidaLink(_sMsg, _strAutorizacao.sCodTerminal, _strAutorizacao.strVidaLink.s4IdeFuncao) = True Then

                ' Start time for the timeout check in the polling loop.
                Dim _dTime As Date = PegaData()

                ' The form stays hidden unless the transaction fails; otherwise Sair closes it.
                Me.Hide()

                IniciaShow(_oMsg, "Aguardando Resposta", Me, 0, False)

                ' A fresh confirmation carries the request's sequence, function, authorization and
                ' terminal into PreencheDadosAutorizacao.
                _strConfirmacaoAutorizacao = New ConfirmacaoAutorizacao

                With _strConfirmacaoAutorizacao
                    .sNroAutorizacao = _strAutorizacao.sNroAutorizacao
                    .strVidaLink.s4NroSeq = _strAutorizacao.strVidaLink.s4NroSeq
                    .strVidaLink.s4IdeFuncao = _strAutorizacao.strVidaLink.s4IdeFuncao
                    .sCodTerminal = _strAutorizacao.sCodTerminal
                End With

                ' Ends when the file exists and ArquivoLivre reports it free, or when the operator
                ' answers No at the timeout.
                While _bReturno = False

                    _bReturno = File.Exists(VidaLink._sPathResposta & VidaLink._sNomeArquivo) AndAlso VidaLink.ArquivoLivre(VidaLink._sPathResposta & VidaLink._sNomeArquivo)

                    If _bReturno = True Then Exit While

                    ' With _iTimeOut of 30, the question appears after 30 s. Yes resets _dTime for
                    ' another full period; No clears the folders and leaves _bReturno False.
                    If DateDiff(DateInterval.Second, _dTime, PegaData) >= VidaLink._iTimeOut Then

                        If MessageBox.Show("Não Foi Possível Localizar Arquivo " & VidaLink._sPathResposta & VidaLink._sNomeArquivo & " de Retorno VidaLink ." & vbCrLf & "Tenta Novamente ?" _
                                            , "Atenção" _
                                            , MessageBoxButtons.YesNo _
                                            , MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then

                            VidaLink.LimparPastas()

                            Exit While

                        Else
                            _dTime = PegaData()
                        End If

                    End If

                    System.Threading.Thread.Sleep(1000) ' 1 seg

                End While

                ' Closes the waiting message before "Lendo Retorno PBM" may open; Finally closes
                ' whichever one is still showing.
                FechaShow(_oMsg)

                If _bReturno = True Then

                    IniciaShow(_oMsg, "Lendo Retorno PBM", Me, 0, False)

                    VidaLink.PreencheDadosAutorizacao(_strConfirmacaoAutorizacao, VidaLink._sPathResposta & VidaLink._sNomeArquivo)

                    ' On failure the form is shown again and stays open for another try; the
                    ' message appears only when it is not blank.
                    If _strConfirmacaoAutorizacao.bTrnOk = False Then

                        Me.Show()

                        If _strConfirmacaoAutorizacao.sMsg IsNot Nothing AndAlso _strConfirmacaoAutorizacao.sMsg.Trim <> String.Empty Then
                            MessageBox.Show(Me, _strConfirmacaoAutorizacao.sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If

                        Exit Sub

                    End If


                End If

            End If

            ' Reached after a successful read, and also when the send returned False or the
            ' operator gave up. In each case the seller is recorded and the form closes.
            With _strConfirmacaoAutorizacao
                .strVidaLink.s4Vendedor = VendedorTextBox.Text.Trim
            End With

            Sair()


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit, including the Exit Sub paths.
            FechaShow(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' If VerDadosInicial fails, the form closes before any input is taken.
    ''' </summary>
    Private Sub FormVidaLink_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            If Not Almevik.ProPublicas.VerDadosInicial(Nothing, _strDados, _oComando.Connection, False, False, ProPublicas.sCodLoja, False, False, False, CType(0, TipoConexao), False) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormVidaLink_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AutorizacaoTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try

            ' Only digits and control keys such as Backspace get through; every other key is
            ' discarded.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AutorizacaoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus from seller to authorization and from there to F12. The control is found
    ''' by its upper-cased Name, late-bound under Option Strict Off.
    ''' </summary>
    Private Sub EnterTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AutorizacaoMaskedTextBox.KeyDown, VendedorTextBox.KeyDown

        Try
            If e.KeyCode = Keys.Enter Then
                Select Case sender.name.toupper
                    Case "AUTORIZACAOMASKEDTEXTBOX"
                        F12Button.Select()
                    Case "VENDEDORTEXTBOX"
                        AutorizacaoMaskedTextBox.Select()
                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EnterTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormVidaLink_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F9 and F12 call the button handlers directly, so the same checks apply as for a
            ' click.
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormVidaLink_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub VendedorTextBox_Validated(sender As Object, e As System.EventArgs) Handles VendedorTextBox.Validated
        Try

            ' An empty box is not checked here; F12 rejects it instead.
            If VendedorTextBox.Text.Trim <> String.Empty Then
                If Not Conexao.Permissao.Autoriza_Modulo_Funcao(560, VendedorTextBox.Text.Trim, ProPublicas.sCodLoja, _oComando.Connection, False, "", False) Then
                    MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' BeginInvoke returns focus only after the current focus change has finished,
                    ' so the seller box gets focus back.
                    BeginInvoke(New MethodInvoker(AddressOf VendedorTextBox.Select))
                    VendedorTextBox.SelectAll()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VendedorTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
