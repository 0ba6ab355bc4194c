' Runs a client cleanup from a small keyboard-driven form. F12 either cleans the single client in
' CodCli or, in all-clients mode, reads the rows from Status_Cliente("E") and runs Deleta_Contato
' for each of them in one batch. The caller must set CodCli and sUser before F12 is used. Every
' F12 run ends in the same Finally block, which may log the operation, closes the wait alert and
' closes the form. A timer started on Shown calls WinTop000 until it succeeds.
Imports System.Data
Imports System.Data.SqlClient
Imports TorneRia
Imports TorneRia.SFuncoes
Imports Auxiliares
Imports Auxiliares.FrmShowAlert
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Auxiliares.Data
Imports TorneRia.ComandoTxt


Public Class FormLCli001

    ''' <summary>
    ''' Set by the caller. In single mode an empty value ends the F12 run without cleanup, and
    ''' all-clients mode also requires a non-empty value.
    ''' </summary>
    Public CodCli As String = String.Empty
    Public sUser As String = String.Empty

    Dim _oLimpeza As New SFuncoes
    Private oMsg As New FrmShowAlert
    Private oAdo As New GenericSql
    Private oComando As New GenericCommand
    Private oData As New Auxiliares.Data
    
#Region "BOTOES"

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sends F9 and F12 to the same handlers the buttons use, so keyboard and mouse take one path.
    ''' </summary>
    Private Sub FormLCli001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Is = Keys.F9
                    Call F9Button_Click(sender, New EventArgs)
                Case Is = Keys.F12
                    Call F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region

    Private Sub FormLdep001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try
            SomenteRadioButton.Checked = True
            TodosClienteRadioButton.Checked = False

            TodosClienteRadioButton.Checked = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim drConsultaGeral As New DataTable

        Try

            ' The alert is shown modeless and refreshed at once so the wait message paints before
            ' the blocking database work starts.
            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            oMsg.Refresh()

            oComando.Connection = GenericConnection

            If SomenteRadioButton.Checked Then

                If CodCli IsNot String.Empty Then

                    ' LimpezaCliente is called with False for this one client. Only a True result
                    ' lets the delete run; False just reports that the client still has data.
                    If Not _oLimpeza.LimpezaCliente(CodCli, sUser, False) Then
                        MessageBox.Show("Cliente Possui Informações no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    Else


                        oComando.CommandText = Deleta_Contato(Trim(CodCli))
                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            MessageBox.Show("Não Foi Possivel Excluir Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        End If

                    End If

                Else

                    ' Exit Sub still passes through Finally, so the form closes here too.
                    Exit Sub
                End If

            ElseIf TodosClienteRadioButton.Checked Then

                If CodCli <> String.Empty Then

                    ' This branch continues only when LimpezaCliente, called with an empty code
                    ' and True, returns False.
                    If Not _oLimpeza.LimpezaCliente("", sUser, True) Then

                        oComando.CommandText = Status_Cliente("E")

                        If oAdo.GenericReadSql(drConsultaGeral, oComando, "Exlusao", Nothing, True) Then
                            oComando.CommandText = String.Empty
                            ' Appends one Deleta_Contato statement per returned row, so three rows
                            ' give three statements sent in a single execution. With zero rows the
                            ' text stays empty.
                            For iLoop As Integer = 0 To drConsultaGeral.Rows.Count - 1
                                oComando.CommandText += Deleta_Contato(Trim(drConsultaGeral.Rows(iLoop)("cod_cliente")))
                            Next
                            If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                MessageBox.Show("Não Foi Possivel Excluir Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            End If
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally

            ' Runs whether the cleanup succeeded, failed or was skipped, so logging and closing
            ' happen on every path.
            If drEmpresa IsNot Nothing Then
                Conexao.Util.Registra_Ocor(("USUARIO " & sUser & " EFETUOU LIMPEZA DE DEPENDENTE"), oData.DToS(drEmpresa("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "C", CodCli, Almevik.ProPublicas.sUser, Nothing)
            End If
            Call Auxiliares.Auxiliar.FechaShow(oMsg)
            Call F9Button_Click(sender, New EventArgs)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Disabled first so the call runs once. If it throws, the Catch re-enables the timer
            ' and the next tick tries again.
            Timer1.Enabled = False
            Call Auxiliares.Publicas.objAUX.WinTop000(Me.Handle)
        Catch
            Timer1.Enabled = True
        End Try
    End Sub

    Private Sub FormLCli001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Timer1.Enabled = True
    End Sub
End Class
