' Builds the management menu window. The constructor adds a bottom-left QR code picture when one
' is available. Each report button checks a numbered permission for the current user and store
' over the shared GenericConnection, then opens its dialog modally or shows a refusal. The F9
' button or key closes the window.
Imports System.Drawing
Imports Conexao.GenericCommand
Public Class FormGerencia

#Region "Construtor"
    Sub New()

        ' Esta chamada é requerida pelo Windows Form Designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Dim oQrCode As clsBarrasQrCode.BarrasQrCode.PositionImage = New clsBarrasQrCode.BarrasQrCode().QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.Gerencia)
        ' Both the result and its bitmap are checked, so no picture is added when no QR code is
        ' available.
        If oQrCode IsNot Nothing Then
            If oQrCode.BitMap IsNot Nothing Then
                ' Size and location come from the QR code result, and the bottom-left anchor keeps
                ' the picture in that corner when the form is resized.
                Dim pictureBox As New PictureBox With {
                    .BackColor = Color.White,
                    .Height = oQrCode.Height,
                    .Image = oQrCode.BitMap,
                    .Location = oQrCode.Location,
                    .Name = "QrCodeSistema",
                    .Width = oQrCode.Width,
                    .SizeMode = PictureBoxSizeMode.CenterImage,
                    .Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
                }
                Me.Controls.Add(pictureBox)
            End If
        End If
    End Sub
#End Region

#Region "Eventos Botões"
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        ' Shared by the button and the F9 key handler below.
        Call Me.Close()
    End Sub
#End Region

    Private Sub LucratividadeButton_Click(sender As Object, e As EventArgs) Handles LucratividadeButton.Click
        ' The form is created before the Try, even when access is denied, so the Finally block can
        ' always dispose it.
        Dim Frm As New FormLucratividade
        Try
            ' Permission code 618 is checked with the global user and store codes. The dialog
            ' opens only on a True result.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(618, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, GenericConnection) = True Then
                Frm.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RelatorioButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The menu is made visible again after an error.
            Visible = True
        Finally
            Frm.Dispose()
        End Try
    End Sub

    Private Sub RelatorioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RelatorioButton.Click
        Dim Frm As New FormRelatorio
        Try
            ' Checks the same code, 618, as the profitability button.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(618, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, GenericConnection) = True Then
                Frm.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RelatorioButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Visible = True
        Finally
            Frm.Dispose()
        End Try
    End Sub

    Private Sub RentabilidadeButton_Click(sender As Object, e As EventArgs) Handles RentabilidadeButtonRedim.Click
        Try
            Dim lMnt As String = String.Empty
            ' This call passes two extra arguments, and the dialog is created only after access is
            ' granted.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(408, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, GenericConnection, False, lMnt) = True Then
                Dim Frm_ As New Rentabilidade.frm_rent
                ' Tela(True, Me) runs before the dialog. The Finally block then calls Tela(False,
                ' Me) and disposes the dialog, even if ShowDialog throws.
                Tela(True, Me)
                Try
                    Frm_.ShowDialog()
                Finally
                    Tela(False, Me)
                    Frm_.Dispose()
                End Try
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro RentabilidadeButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCadastro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Focus starts on the report button.
            Call Me.RelatorioButton.Select()
            Me.VersaoLabel.Text = String.Empty
            Me.VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCadastro_Load", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub FormCadastro_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' For keys pressed while a child control has focus, the form's KeyDown fires only if
            ' its KeyPreview property is enabled. F9 reuses the close button's handler.
            Select Case e.KeyValue
                Case Keys.F9
                    Call Me.F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCadastro_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
