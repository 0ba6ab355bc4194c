' Serves as a registration menu. Each button asks Permissao.Autoriza_Modulo_Funcao whether
' ProPublicas.sUser with ProPublicas.sCodLoja may use a given function code, then either opens the
' matching child form modally or shows a not-authorized message. Every modal opening is bracketed
' by Tela(True, Me) before and Tela(False, Me) after. On load, _lstButtons is passed to
' IniciarTelaPadrao, and FormResize uses the same list again on every resize. F9, pressed or
' clicked, closes the form.
Imports clsBarrasQrCode
Imports Almevik
Imports Conexao
Imports Auxiliares
Imports sc = System.Windows.Forms.Control
Imports scs = System.Windows.Forms.ControlStyles


Public Class FormCadastro


    Private Sub CurvaButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CurvaButtonRedim.Click
        ' The child form is created before the Try, so an error while constructing it is not
        ' caught by this handler.
        Dim FCurva As New FormCur001.FormCur001
        Try
            Dim sMsgRet As String = ""

            ' Function code 366 guards this form. sMsgRet is passed in but never read afterwards
            ' here.
            If Permissao.Autoriza_Modulo_Funcao(366, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, sMsgRet, False) Then
                Tela(True, Me)
                FCurva.ShowDialog(Me)
                Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "Erro ProdutoButton_Click", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Forces the form visible again, because an exception inside the Try can skip the
            ' Tela(False, Me) call that normally follows the dialog.
            Me.Visible = True
        End Try
    End Sub

    Private Sub FabricanteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FabricanteButtonRedim.Click
        Dim FFabricante As New FormFabricante.FormFor001
        Try
            Dim sMsgRet As String = ""

            If Permissao.Autoriza_Modulo_Funcao(363, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, sMsgRet, False) Then
                ' The same FormFor001 class is opened by PessoasButton_Click with _bPessoas set to
                ' True. Both handlers check code 363, so granting that code enables both buttons.
                FFabricante._bPessoas = False

                Tela(True, Me)
                FFabricante.ShowDialog(Me)
                Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "Erro ProdutoButton_Click", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try
    End Sub

    Private Sub PessoasButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PessoasButtonRedim.Click
        Dim FFabricante As New FormFabricante.FormFor001
        Try
            Dim sMsgRet As String = ""

            If Permissao.Autoriza_Modulo_Funcao(363, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, sMsgRet, False) Then
                FFabricante._bPessoas = True
                Tela(True, Me)
                FFabricante.ShowDialog(Me)
                Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "Erro ProdutoButton_Click", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try
    End Sub

    Private Sub TabelaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabelaButtonRedim.Click
        Try

            ' The form is constructed inside the outer Try. A constructor failure therefore
            ' reaches the outer handler with its own caption, while authorization and dialog
            ' errors go to the inner one.
            Dim FTab001 As New FormTab001.FormTab001

            Try
                Dim sMsgRet As String = ""

                If Permissao.Autoriza_Modulo_Funcao(360, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, sMsgRet, False) Then
                    Tela(True, Me)
                    FTab001.ShowDialog(Me)
                    Tela(False, Me)
                Else
                    MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & "Erro ProdutoButton_Click", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Visible = True
            End Try

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Erro TabelaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
    End Sub


    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub


    Private Sub FormCadastro_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            '--------------------------------------
            IniciarTelaPadrao(Me, _lstButtons)
            '--------------------------------------

            Me.VersaoLabel.Text = String.Empty
            Me.VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"

            '================ Adicionar o QrCode referente a esta tela ================       
            Dim oImagem = New BarrasQrCode().QrCodePadrao(clsQrCodeSistema.enumModulos.CADASTRO)

            ' Both the result and its BitMap must be non-null. Otherwise no QR picture box is
            ' added and the form loads without it.
            If (Not oImagem Is Nothing AndAlso (Not oImagem.BitMap Is Nothing)) Then

                Dim oPic As New PictureBox
                oPic.BackColor = Color.White
                oPic.Height = oImagem.Height
                oPic.Image = oImagem.BitMap
                ' Size and position are taken directly from the generated image object, so the QR
                ' code's placement is decided by BarrasQrCode, not by this form.
                oPic.Location = oImagem.Location
                oPic.Name = "QrCodeSistema"
                oPic.Width = oImagem.Width
                oPic.SizeMode = PictureBoxSizeMode.CenterImage
                ' Anchoring bottom and left keeps the QR code at a fixed distance from the
                ' lower-left corner as the form is resized.
                oPic.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                Me.Controls.Add(oPic)

            End If

        Catch ex As Exception
            ' Load errors are only reported; the form still opens with whatever setup finished
            ' before the failure.
            MessageBox.Show(Me, ex.Message, "Erro FormCadastro_Load", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub FormCadastro_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Layout is recomputed on every resize from the same _lstButtons prepared in Load, with
        ' Label5Redim's left edge passed as a reference position.
        Call FormResize(_lstButtons, Label5Redim.Left, 10, 10)
    End Sub


    Private Sub FormCadastro_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.F9
                    ' Reuses the F9 button handler so the key and the button both close the form
                    ' through one path.
                    Call F9Button_Click(sender, New System.EventArgs())

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCadastro_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
