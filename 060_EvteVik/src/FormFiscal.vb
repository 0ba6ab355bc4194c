' Fiscal menu form that opens terminal data editing behind a permission check and runs one tax
' file generator at a time. Each generator handler disables its own button, starts Timer1 and
' calls Main synchronously on the UI thread. While Main runs, Timer1's ticks pump messages and
' repaint the form, which is why NenhumGerando guards against a second start. The button and timer
' are restored after Main returns or throws. Both the F9 key and the F9 button close the form.
Imports Conexao
Imports Auxiliares
Imports System.Data.SqlClient
Imports Almevik
Public Class FormFiscal
    Private Sub DadosTerminaisButton_Click(sender As Object, e As EventArgs) Handles DadosTerminaisButtonRedim.Click
        Try
            Dim frm As New DadosEcf.FormEcf
            ' Function 486 must be authorized for the current user and store. The form is created
            ' before the check and disposed on both branches.
            If Permissao.Autoriza_Modulo_Funcao(486, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "") Then
                frm._tpConexao = Auxiliar.TipoConexao.Automatica
                frm.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            frm.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DadosTerminaisButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' No generator is running. The pumping during Main can deliver another click on any generator's
    ''' button; each generator disables its own, so all three enabled means none has started.
    ''' </summary>
    Private Function NenhumGerando() As Boolean
        Return btn_ContribuicaoRedim.Enabled AndAlso btn_ICMS_IPIRedim.Enabled AndAlso btn_SintegraRedim.Enabled
    End Function

    Private Sub btn_Contribuicao_Click(sender As Object, e As EventArgs) Handles btn_ContribuicaoRedim.Click
        Dim frm As New Sped.EFD_PIS_COFINS
        Try
            ' A click that arrives while another generator runs is ignored, because that
            ' generator's button is disabled.
            If NenhumGerando() Then
                ' The timer is enabled before Main so its ticks keep the form repainting during
                ' the long synchronous call.
                btn_ContribuicaoRedim.Enabled = False : Timer1.Enabled = True
                frm.Main(Me, String.Empty, False)
                Timer1.Enabled = False
                btn_ContribuicaoRedim.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro btn_Contribuicao_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Restores state on failure. Without this, the button would stay disabled and
            ' NenhumGerando would block every generator from then on.
            btn_ContribuicaoRedim.Enabled = True : Timer1.Enabled = False
        End Try
    End Sub

    Private Sub btn_ICMS_IPI_Click(sender As Object, e As EventArgs) Handles btn_ICMS_IPIRedim.Click
        Dim frm As New Sped.EFD_ICMS_IPI
        Try
            If NenhumGerando() Then
                btn_ICMS_IPIRedim.Enabled = False : Timer1.Enabled = True
                frm.Main(Me, String.Empty, False)
                Timer1.Enabled = False
                btn_ICMS_IPIRedim.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro btn_ICMS_IPI_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btn_ICMS_IPIRedim.Enabled = True : Timer1.Enabled = False
        End Try
    End Sub

    Private Sub btn_Sintegra_Click(sender As Object, e As EventArgs) Handles btn_SintegraRedim.Click
        Dim frm As New Sped.Sintegra
        Try
            If NenhumGerando() Then
                btn_SintegraRedim.Enabled = False : Timer1.Enabled = True
                frm.Main(Me, String.Empty, False)
                ' Follows the same sequence as the other two generator handlers, with the button
                ' and timer restored on one line.
                btn_SintegraRedim.Enabled = True : Timer1.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro btn_Sintegra_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btn_SintegraRedim.Enabled = True : Timer1.Enabled = False
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub
    Private Sub FormFiscal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' This same _lstButtons list is passed to FormResize on every resize.
            IniciarTelaPadrao(Me, _lstButtons)
            Tela(False, Me)

            DadosTerminaisButtonRedim.Select()
            VersaoLabel.Text = String.Empty
            VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormFiscal_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormFiscal_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        FormResize(_lstButtons, Label5Redim.Left, 10, 10)
    End Sub

    Private Sub FormConfig_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' F9 goes through the same close path as the F9 button, and other keys are ignored.
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormConfig_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' DoEvents handles pending messages during Main, including clicks on generator
            ' buttons. Errors are swallowed so a tick never interrupts a running generation with a
            ' message box.
            Application.DoEvents() : Me.Refresh()
        Catch
        End Try
    End Sub
End Class
