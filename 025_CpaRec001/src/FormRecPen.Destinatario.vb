' Clears the Emit and Dest text boxes on this form, and routes clicks of F6DestButton into the
' shared F6Button_Click handler. While that call runs the button is disabled, so extra clicks are
' ignored. The button is enabled again whether the call ends normally or throws.
Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declaring these controls WithEvents is what lets Handles clauses in FormRecPen bind to their
    ''' events.
    ''' </summary>
    Public WithEvents ModNotaTextBox As System.Windows.Forms.TextBox
    Public WithEvents ModTransTextBox As System.Windows.Forms.TextBox
    Public WithEvents FreteTransTextBox As System.Windows.Forms.TextBox
    Public WithEvents SubstituidoTextBox As System.Windows.Forms.TextBox
    Public WithEvents ProdutosDataGridView As System.Windows.Forms.DataGridView
    Public WithEvents FreteCustoTextBox As System.Windows.Forms.TextBox
    Public WithEvents SubsCustoTextBox As System.Windows.Forms.TextBox
    Public WithEvents EmissaoTMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Public WithEvents FCPTextBox As System.Windows.Forms.TextBox

    Private Sub F6DestButton_Click(sender As Object, e As EventArgs) Handles F6DestButton.Click
        Try
            ' The Enabled check is a reentrancy guard: a click arriving while the button is
            ' disabled does nothing.
            If F6DestButton.Enabled Then
                F6DestButton.Enabled = False
                ' The original sender is passed through, so F6Button_Click receives F6DestButton
                ' as its sender, with a fresh empty EventArgs.
                F6Button_Click(sender, New System.EventArgs)
                F6DestButton.Enabled = True
            End If
        Catch ex As Exception
            ' An exception from F6Button_Click is swallowed without any message; this line only
            ' makes sure the button is not left disabled.
            F6DestButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Empties the eleven Emit boxes and then the eleven Dest boxes, always in that order.
    ''' </summary>
    Private Sub InicializaDest()
        Try
            NomeEmitTextBox.Text = String.Empty
            CnpjEmitTextBox.Text = String.Empty
            IeEmitTextBox.Text = String.Empty
            EndEmitTextBox.Text = String.Empty
            NroEmitTextBox.Text = String.Empty
            BairroEmitTextBox.Text = String.Empty
            MunicEmitTextBox.Text = String.Empty
            UFEmitTextBox.Text = String.Empty
            CepEmitTextBox.Text = String.Empty
            PaisEmitTextBox.Text = String.Empty
            TelEmitTextBox.Text = String.Empty
            NomeDestTextBox.Text = String.Empty
            CnpjDestTextBox.Text = String.Empty
            IeDestTextBox.Text = String.Empty
            EndDestTextBox.Text = String.Empty
            NroDestTextBox.Text = String.Empty
            BairroDestTextBox.Text = String.Empty
            MunicDestTextBox.Text = String.Empty
            UFDestTextBox.Text = String.Empty
            CepDestTextBox.Text = String.Empty
            PaisDestTextBox.Text = String.Empty
            TelDestTextBox.Text = String.Empty
        Catch ex As Exception
            ' If an assignment throws, the boxes after it keep their old text and the error is
            ' shown in a dialog owned by this form.
            MessageBox.Show(Me, ex.Message, "Erro InicializaDest", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
