' Shows the detail text and observation of one product detail row, which the caller must assign to
' drDetalhe before the form loads. On load the row is checked and the form closes itself when
' there is nothing to show. F5 hides the form, runs a product search keyed by the detail's code
' and then closes it. F11 opens the observation in a read-only dialog, and F9 closes the form.
Imports Conexao.ADOSeven

Public Class FormDet002
    ''' <summary>
    ''' Load reads DSC_DETALHE from this row, and preenche, F5 and F11 read other columns from it,
    ''' so it must be set before Show.
    ''' </summary>
    Public drDetalhe As DataRow = Nothing
    Public drPrd As DataRow = Nothing

    Private _oData As New Auxiliares.Data
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New GenericSql

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each function key calls the matching button handler, so the keyboard goes through the same
    ''' Enabled guards as a mouse click.
    ''' </summary>
    Private Sub FormDet002_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F5
                    F5Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F11
                    F11Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormDet002_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormDet002_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' AndAlso stops DSC_DETALHE being read when the row is Nothing, and a DBNull
            ' description leads to the message branch.
            If drDetalhe IsNot Nothing AndAlso drDetalhe("DSC_DETALHE") IsNot DBNull.Value Then
                _oComando.Connection = Conexao.GenericCommand.GenericConnection
                preenche()
            Else
                ' The form is hidden first so only the message box shows, and the form is then
                ' closed through the F9 handler.
                Me.Visible = False

                MessageBox.Show(Me, "Substância do Produto Não Cadastrada !", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                F9Button_Click(sender, New EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDet002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub preenche()
        Dim dtTemp As DataTable = New DataTable
        Try
            DetalheLabel.Text = drDetalhe("dsc_detalhe").ToString
            ObsTextBox.Text = drDetalhe("dsc_obs1").ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Dim oComando As New Conexao.GenericCommand
        Dim oAdo As New Conexao.ADOSeven.GenericSql
        Dim dt As DataTable = New DataTable
        Dim frm As FormbrowsePrd = New FormbrowsePrd
        Dim Selecao As ProPublicas.PadraoSelecao = New ProPublicas.PadraoSelecao
        Try
            ' The button is disabled before the search starts, so a second F5 press during the
            ' search fails this check and cannot start it again.
            If F5Button.Enabled AndAlso F5Button.Visible Then
                F5Button.Focus()
                F5Button.Enabled = False
                oComando.Connection = Conexao.GenericCommand.GenericConnection

                Me.Visible = False
                'Detalhe
                ProPublicas.PsqProduto(drDetalhe("COD_DETALHE"),
                                       "A", True, Selecao, drPrd, oComando, ProPublicas.sCodLoja, False, True, True, True,
                                       False, False, False, String.Empty, "P2")

                ' The search is the form's last action, so the form closes after it returns.
                Me.Close()

                F5Button.Enabled = True
            End If
        Catch ex As Exception
            ' The button is enabled again on error so the user can retry.
            F5Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F11Button_Click(sender As Object, e As EventArgs) Handles F11Button.Click
        Dim frm As New FormObs
        Try
            If F11Button.Enabled Then
                F11Button.Focus()
                F11Button.Enabled = False

                ' The dialog gets a copy of the observation with editing turned off, so it is only
                ' for reading.
                frm.ObsTextBox.Text = drDetalhe("DSC_OBS1").ToString
                frm.ObsTextBox.Enabled = False
                frm.ShowDialog()

                F11Button.Enabled = True
            End If
        Catch ex As Exception
            F11Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' on both the success path and the error path.
            frm.Dispose()
        End Try
    End Sub
End Class
