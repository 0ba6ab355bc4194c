Public Class FormDsv
#Region " ATRIBUTOS "
    Public _oConexao = New Object
    Dim _oComando As New Conexao.GenericCommand
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _dsResult As New DataSet
    Dim _oMsg As New Auxiliares.FrmShowAlert
    Dim _oData As New Auxiliares.Data

#End Region

    Private Sub FormDsv_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me._oComando.Connection = Me._oConexao

            Me.ComandoTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDsv_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ComandoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ComandoTextBox.KeyDown
        Try
            If (e.KeyValue = Keys.F12) Then
                If (Me.ComandoTextBox.Text = String.Empty) Then Exit Sub
                If (Me.ComandoTextBox.Text.ToUpper.IndexOf("INSERT") > -1) OrElse (Me.ComandoTextBox.Text.ToUpper.IndexOf("DELETE") > -1) OrElse (Me.ComandoTextBox.Text.ToUpper.IndexOf("UPDATE") > -1) Then
                    MessageBox.Show(Me, "Comando Não Autorizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                Me._dsResult = New DataSet
                Me.ResultadoDataGridView.DataSource = New DataTable
                Me._oComando.CommandText = Me.ComandoTextBox.Text
                Me._oMsg = New Auxiliares.FrmShowAlert
                Me._oMsg.lblMSG.Text = "Aguarde"
                Me._oMsg.Show(Me)
                Me._oMsg.Refresh()

                Conexao.Util.Registra_Ocor("Admin efetuou comando: " & vbCrLf & Me.ComandoTextBox.Text, Me._oData.DToS(Date.Now), Almevik.ProPublicas.sCodLoja, "7", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Me._oConexao)

                If (Me._oAdo.GenericReadSql(Me._dsResult, Me._oComando, "Consulta", Nothing, True)) AndAlso (Me._dsResult.Tables.Count > 0) AndAlso (Me._dsResult.Tables(0).Rows.Count > 0) Then Me.ResultadoDataGridView.DataSource = Me._dsResult.Tables(0)
            ElseIf (e.KeyValue = Keys.F9) Then
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComandoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(Me._oMsg)
        End Try
    End Sub

    Private Sub ComandoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComandoTextBox.KeyPress
        Try
            e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComandoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
