' Builds the purchasing module's menu window, where each button opens one sub-screen only after a
' permission check for that function's numeric code. Every handler follows the same sequence:
' create the child screen, ask Autoriza_Modulo_Funcao with the current user, store and connection,
' then bracket the child with Tela(True, Me) and Tela(False, Me). The handler either shows an
' error box or a "not authorized" notice otherwise. The constructor optionally adds a QR code
' image, Load and Resize lay out the shared button list, and KeyDown maps letter keys onto the
' same handlers.
Imports System.Windows.Forms
Imports Auxiliares.Publicas
Imports Conexao.GenericCommand
Imports Conexao.Permissao
Imports Almevik.ProPublicas

Public Class FormCompras

    ''' <summary>
    ''' Flags read only by the maintenance handler, which copies both onto the maintenance screen
    ''' before showing it, so they must be set before that button is used.
    ''' </summary>
    Public _bAdmin As Boolean
    Public _bTotal As Boolean


    Public Sub New()

        InitializeComponent()

        ' The QR lookup may return Nothing or an image without a bitmap; both cases are checked
        ' below so the form still opens without the picture.
        Dim oQrCode As clsBarrasQrCode.BarrasQrCode.PositionImage = New clsBarrasQrCode.BarrasQrCode().QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.Compras)

        If oQrCode IsNot Nothing AndAlso oQrCode.BitMap IsNot Nothing Then
            Dim oPicture As New PictureBox
            oPicture.BackColor = Color.White
            oPicture.Height = oQrCode.Height
            oPicture.Image = oQrCode.BitMap
            oPicture.Location = oQrCode.Location
            oPicture.Name = "QrCodeSistema"
            oPicture.Width = oQrCode.Width
            oPicture.SizeMode = PictureBoxSizeMode.CenterImage
            ' Anchoring to bottom-left keeps the image at a fixed offset from that corner when the
            ' form is resized, since the Resize handler only repositions the buttons.
            oPicture.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            Controls.Add(oPicture)
        End If

    End Sub

    Private Sub ComunicacaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComunicacaoButtonRedim.Click

        ' The screen is created before the Try so that Finally can dispose it whether access was
        ' granted, refused or failed.
        Dim frmComTela As New FormCom001.FormCom001

        Try

            ' Each button checks its own function code (460 to 465 across this form), so
            ' permissions are granted per screen rather than for the whole module.
            If Autoriza_Modulo_Funcao(464, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)
                frmComTela.ShowDialog()
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro ComunicacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' An exception raised between the two Tela calls skips Tela(False, Me), so the catch
            ' sets Visible to True directly to bring this menu back.
            Visible = True
        Finally
            frmComTela.Dispose()
        End Try

    End Sub

    Private Sub CondicaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CondicaoButtonRedim.Click

        Dim frmComTela As New Compras.frm_condCom

        Try

            If Autoriza_Modulo_Funcao(465, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)
                frmComTela.ShowDialog()
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro CondicaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        Finally
            frmComTela.Dispose()
        End Try

    End Sub

    Private Sub ManutençãoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManutençãoButtonRedim.Click

        Dim frmComTela As New CpaMan001.FormCpa010

        Try

            If Autoriza_Modulo_Funcao(462, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)

                ' Both flags are assigned before ShowDialog(Me), which also makes this form the
                ' dialog's owner, unlike the other screens shown without an owner.
                frmComTela._bAdmin = _bAdmin
                frmComTela._bTotal = _bTotal

                frmComTela.ShowDialog(Me)
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro ManutençãoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        Finally
            frmComTela.Dispose()
        End Try

    End Sub

    Private Sub PedidoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PedidoButtonRedim.Click

        Dim frmComTela As New CpaAut001.Automatica

        Try

            ' Order entry and transfer screens are started through Inicializa(Me) instead of
            ' ShowDialog, and these handlers have no Finally block around them.
            If Autoriza_Modulo_Funcao(460, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)
                frmComTela.Inicializa(Me)
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro PedidoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        End Try

    End Sub

    Private Sub RecepcaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecepcaoButtonRedim.Click

        Dim frmComTela As New CpaRec001.FormRecPen

        Try

            If Autoriza_Modulo_Funcao(463, sUser, sCodLoja, GenericConnection, False) = True Then

                ' Only when the company's COD_RAMO value is exactly "M" is the user asked to
                ' confirm before receiving; any other value goes straight to the screen.
                If drEmpresa("COD_RAMO").ToString = "M" Then
                    If MessageBox.Show(
                         "Antes de Receber Notas com Produtos Controlados, " & ControlChars.NewLine &
                         "Certifique-se que o Cadastro dos Mesmos Estejam Corretos ! ",
                         "Atenção",
                         MessageBoxButtons.OKCancel,
                         MessageBoxIcon.Warning) = DialogResult.Cancel Then
                        ' Exit Sub inside the Try still runs the Finally block, so the unused
                        ' reception screen is disposed even when the user cancels.
                        Exit Sub
                    End If
                End If


                Tela(True, Me)
                frmComTela.ShowDialog()
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro RecepcaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        Finally
            frmComTela.Dispose()
        End Try

    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' Any exception while closing is swallowed, so this handler never shows an error.
            Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TransferenciaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransferenciaButtonRedim.Click

        Dim frmComTela As New FormTrans001.Transferencia

        Try

            If Autoriza_Modulo_Funcao(461, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)
                frmComTela.Inicializa(Me)
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro TransferenciaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        End Try

    End Sub

    Private Sub FormCompras_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The shared setup runs before Tela(False, Me), so the form starts in the same state the
        ' handlers restore after a child screen closes.
        IniciarTelaPadrao(Me, _lstButtons)

        Tela(False, Me)

        ' Gives the order button initial focus so Enter opens order entry immediately.
        PedidoButtonRedim.Select()
        VersaoLabel.Text = String.Empty
        ' The label is cleared and then overwritten with a fixed build string.
        VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"
    End Sub

    Private Sub FormCompras_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Recomputes button placement from Label5Redim's left edge with two fixed spacings of 10
        ' each time the form size changes.
        FormResize(_lstButtons, Label5Redim.Left, 10, 10)
    End Sub

    Private Sub FormCompras_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' KeyValue is the raw key code, so M, P and R match whether or not Shift is held;
            ' communication, condition and transfer screens have no key shortcut here.
            Select Case e.KeyValue
                Case Keys.M
                    ' Calling the handler directly reuses its permission check and error handling,
                    ' so a shortcut behaves exactly like a click.
                    ManutençãoButton_Click(sender, New System.EventArgs)
                Case Keys.P
                    PedidoButton_Click(sender, New System.EventArgs)
                Case Keys.R
                    RecepcaoButton_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)

            End Select
        Catch ex As Exception
            ' The called handlers already catch their own errors, so this box appears only for
            ' failures outside those handlers.
            MessageBox.Show(ex.Message, "Erro FormCompras_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
