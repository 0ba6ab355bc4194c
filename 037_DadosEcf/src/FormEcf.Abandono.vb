' Handles abandoning the form: the F9 button asks for confirmation and calls Sair only when the
' user answers Yes. The input fields are declared WithEvents so their events can be bound with
' Handles clauses.
Imports System.Data.SqlClient
Imports Conexao.SQLConexao
Imports Apoio
Imports Auxiliares

Partial Public Class FormEcf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets any method of the partial class attach to these boxes through Handles;
    ''' ReducaoMaskedTextBox alone is Public.
    ''' </summary>
    Private WithEvents Cod10TextBox As TextBox
    Private WithEvents Cod11TextBox As TextBox
    Private WithEvents Cod12TextBox As TextBox
    Private WithEvents ValorNFiscalTextBox As TextBox
    Private WithEvents ValorAcrescimoTextBox As TextBox
    Private WithEvents Icm1TextBox As TextBox
    Private WithEvents Icm2TextBox As TextBox
    Private WithEvents Icm4TextBox As TextBox
    Private WithEvents Icm3TextBox As TextBox
    Private WithEvents Icm5TextBox As TextBox
    Private WithEvents Icm6TextBox As TextBox
    Private WithEvents Icm12TextBox As TextBox
    Private WithEvents Icm11TextBox As TextBox
    Private WithEvents Icm9TextBox As TextBox
    Private WithEvents Icm10TextBox As TextBox
    Private WithEvents Icm8TextBox As TextBox
    Private WithEvents Icm7TextBox As TextBox
    Public WithEvents ReducaoMaskedTextBox As MaskedTextBox

#Region "Botão F9 ao Tocar"

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' No (Button2) is the default, so pressing Enter cancels.
            If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Sair()
            End If
        Catch ex As Exception
            ' Errors from the dialog or from Sair are shown here rather than escaping the click
            ' event.
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
