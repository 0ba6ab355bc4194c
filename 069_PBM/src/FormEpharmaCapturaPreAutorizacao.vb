' Collects a seller code and a digits-only authorization number, then runs a PBM pre-authorization
' through the shared Epharma structures. F12 checks the seller against permission 560 and fills
' Epharma._strEnvio. It then shows FormEpharma modally, which carries out the exchange and leaves
' its outcome in Epharma._strRetorno. On success the seller is stored in
' Epharma._strConfirmacaoAutorizacao and the form closes through the F9 path. Load checks the
' local connection first and clears the confirmation flag, so a result from an earlier use is not
' read as this one's.
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports RestSharp
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports Auxiliares.Auxiliar
Imports Conexao.Util
Imports Almevik.ProPublicas

Public Class FormEpharmaCapturaPreAutorizacao
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Its Connection is the one used for both seller permission checks.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Passed to VerDadosInicial at load; no other member reads it.
    ''' </summary>
    Private _strDados As Server = Nothing

#Region "Pre_autorização"
    ''' <summary>
    ''' Every close, whether from a user, a successful F12 or a failed load, goes through here.
    ''' DialogResult is always Cancel, so the outcome has to be read from
    ''' Epharma._strConfirmacaoAutorizacao. Both buttons are disabled first so a key press during
    ''' closing cannot start another action.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            F9Button.Enabled = False
            F12Button.Enabled = False
            ' Through DialogResult, as Close does on .NET: Mono refuses a Close while the exchange screen
            ' that just ended itself is still taken as the active one.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            F9Button.Enabled = True
            F12Button.Enabled = True
            MessageBox.Show(Me, "F9Button_Click - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim oFrmEpharma As FormEpharma = Nothing
        Try

            F9Button.Enabled = False
            F12Button.Enabled = False

            ' Exit Sub still passes through Finally, so both buttons are re-enabled after this
            ' warning.
            If VendedorTextBox.Text.Trim = "" Then
                MessageBox.Show(Me, "Por Favor Informe um Vendedor.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VendedorTextBox.Select()
                Exit Sub
            End If
            ' The same check as in VendedorTextBox_Validated is repeated here. Whichever way the
            ' button is reached, the exchange never starts with an unchecked seller.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(560, VendedorTextBox.Text.Trim, sCodLoja, CType(_oComando.Connection, System.Data.SqlClient.SqlConnection), False) = False Then
                MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VendedorTextBox.Select()
                VendedorTextBox.SelectAll()
                Exit Sub
            End If
            '-------------------------------------------------------------------
            With Epharma._strEnvio
                .sIdeFuncao = 4
                ' Spaces left by the mask are removed, for example "12 34" becomes "1234".
                .strConsulta.sNroAut = AutorizacaoMaskedTextBox.Text.Replace(" ", "").Trim
                .strConsulta.iTipoConvenio = Epharma.TipoConvenio.PBM
            End With

            oFrmEpharma = New FormEpharma
            ' This flag is set before ShowDialog, because the exchange runs inside that modal
            ' call.
            oFrmEpharma._bNAguardaOk = True
            oFrmEpharma.ShowDialog(Me)

            ' The seller is recorded only on a successful exchange; on failure the form stays open
            ' so the user can retry.
            If Epharma._strRetorno.bTrnOk = True Then
                Epharma._strConfirmacaoAutorizacao.strEPharma.sCodAtendente = VendedorTextBox.Text.Trim
                F9Button_Click(sender, e)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F9Button.Enabled = True
            F12Button.Enabled = True
            ' The exchange form is disposed on every path, including exceptions and the success
            ' path that has already closed this form.
            If Not oFrmEpharma Is Nothing Then
                oFrmEpharma.Dispose()
                oFrmEpharma = Nothing
            End If
        End Try
    End Sub

    Private Sub FormEpharmaCapturaPreAutorizacao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' When local data cannot be verified the user is warned and the form closes. The reset
            ' below still runs afterwards.
            If VerDadosInicial(Nothing, _strDados, _oComando.Connection, False, False, sCodLoja) = False Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                F9Button_Click(sender, e)
            End If

            Epharma._strConfirmacaoAutorizacao.bTrnOk = False
            Epharma._strConfirmacaoAutorizacao.sMsg = String.Empty


        Catch ex As Exception
            MessageBox.Show(Me, "FormEpharmaCapturaPreAutorizacao_Load - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AutorizacaoMaskedTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AutorizacaoMaskedTextBox.KeyPress
        Try
            ' Only digits and control keys such as Backspace get through; a letter like 'a' is
            ' swallowed.
            If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "AutorizacaoTextBox_KeyPress" & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEpharmaCapturaPreAutorizacao_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Each key acts only while its button is enabled, so during an exchange the disabled
            ' buttons also block F9 and F12.
            Select Case e.KeyValue
                Case Keys.F9
                    If F9Button.Enabled Then
                        F9Button_Click(sender, New EventArgs)
                    End If

                Case Keys.F12
                    If F12Button.Enabled Then
                        F12Button_Click(sender, New EventArgs)
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, "FormEpharmaCapturaPreAutorizacao_KeyDown - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VendedorTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles _
         VendedorTextBox.KeyDown, _
             AutorizacaoMaskedTextBox.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Dispatch is by control name in upper case, so renaming either control silently
                ' stops Enter from moving focus.
                Select Case sender.name.ToUpper
                    Case "AUTORIZACAOMASKEDTEXTBOX"
                        F12Button.Select()
                    Case "VENDEDORTEXTBOX"
                        AutorizacaoMaskedTextBox.Select()

                End Select
        End Select
    End Sub

    Private Sub VendedorTextBox_Validated(sender As Object, e As EventArgs) Handles VendedorTextBox.Validated
        Try
            If String.IsNullOrEmpty(VendedorTextBox.Text.Trim) = False Then

                If Conexao.Permissao.Autoriza_Modulo_Funcao(560, VendedorTextBox.Text.Trim, sCodLoja, CType(_oComando.Connection, System.Data.SqlClient.SqlConnection), False) = False Then
                    MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Focus is moved back after validation finishes, because a direct Select
                    ' inside Validated can be overridden by the focus change already under way.
                    BeginInvoke(New MethodInvoker(AddressOf VendedorTextBox.Select))
                    VendedorTextBox.SelectAll()
                    Exit Sub
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, "VendedorTextBox_Validated - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
