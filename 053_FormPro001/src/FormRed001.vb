' Loads a product's base-reduction percentage for one store into a text box and saves the edited
' value back, either to sCodLoja or, when ProPublicas.bMultiloja is set, to each code in
' aLojas.arrCodLojas. On load the shared command gets its connection, then VerDados reads the
' value; F12 runs one update per store and closes the form, while F9 or Escape only closes it.
' Callers must set sCodProduto and sCodLoja before the form loads, because both the read and the
' update build their SQL from them.
Imports Auxiliares
Imports Conexao
Imports Almevik
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven
Imports System.ComponentModel

Public Class FormRed001
    ''' <summary>
    ''' Supplies the store codes for multi-store saves; arrCodLojas is walked by index, so an empty
    ''' list saves nothing.
    ''' </summary>
    Public aLojas As New FormLoja
    Public sCodProduto As String
    Public sCodLoja As String
    ''' <summary>
    ''' One command object is reused: Load sets its connection once, and each read or update
    ''' overwrites CommandText.
    ''' </summary>
    Dim _oComando As New GenericCommand
    Dim _oAdo As New GenericSql
    Dim _dtReducao As New DataTable

#Region "BOTOES"
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Disabling the button while it runs blocks re-entry, including from the KeyDown
            ' shortcuts, which call this handler directly and pass through the same Enabled check.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                If ProPublicas.bMultiloja Then
                    ' Stores are saved one at a time and a failure only shows a message naming
                    ' that store, so the loop goes on and some stores may be updated while others
                    ' are not.
                    For iCont = 0 To aLojas.arrCodLojas.Count - 1
                        If Not AtualizaReducao(aLojas.arrCodLojas(iCont)) Then
                            MessageBox.Show(Me, "Erro ao Salvar Informação de Redução de Base Referente a Loja " & aLojas.arrCodLojas(iCont) & ".", "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Next
                Else
                    If Not AtualizaReducao(sCodLoja) Then MessageBox.Show(Me, "Erro ao Salvar Informação de Redução de Base.", "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' The form closes even after a failed save, once the error messages have been
                ' dismissed.
                Sair()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "FUNCOES"
    Private Function AtualizaReducao(sCodLojaAux As String) As Boolean
        Dim dRed As Decimal = 0
        Try
            AtualizaReducao = False

            ' A blank or non-numeric text makes the conversion throw; the Catch returns False and
            ' shows the exception, after which F12 shows its own message as well.
            dRed = Convert.ToDecimal(ReducaoTextBox.Text)

            _oComando.CommandText = CommandProduto.AtualizaReducao(sCodProduto, sCodLojaAux, dRed)
            ' The function name is the return value, so the result is whatever
            ' GenericExecSqlNonQuery reports.
            AtualizaReducao = _oAdo.GenericExecSqlNonQuery(_oComando)
        Catch ex As Exception
            AtualizaReducao = False
            MessageBox.Show(Me, ex.Message, "Erro AtualizaReducao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "EVENTOS"
    Private Sub FormRed001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            ' Escape and F9 share the close path; neither saves.
            Case Keys.Escape, Keys.F9
                F9Button_Click(sender, New System.EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub FormRed001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' This must come before VerDados, which runs its query through this command.
            _oComando.Connection = GenericConnection

            VerDados()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormRed001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "SUBROTINAS"
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VerDados()
        Try
            ' A new table on each call keeps rows from an earlier read out of Rows(0).
            _dtReducao = New DataTable
            _oComando.CommandText = CommandProduto.Reducao(sCodProduto, sCodLoja)
            If _oAdo.GenericReadSql(_dtReducao, _oComando, "Reducao") Then
                ' With no row found the text box keeps its initial text.
                If _dtReducao.Rows.Count > 0 Then
                    With _dtReducao.Rows(0)
                        ' Only the first row is used; the value is then passed through the same
                        ' FormatVal call that Validating makes.
                        ReducaoTextBox.Text = .Item("PER_REDUCAO")
                        FormatVal.Valor(Nothing, ReducaoTextBox, True)
                    End With
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "EVENTOS DOS TEXTBOX"
    Private Sub ReducaoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ReducaoTextBox.KeyPress
        Try
            ' Keystrokes go to FormatVal with the event args and False, unlike Validating, which
            ' passes Nothing and True.
            FormatVal.Valor(e, ReducaoTextBox, False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormRed001_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ReducaoTextBox_Validating(sender As Object, e As CancelEventArgs) Handles ReducaoTextBox.Validating
        Try
            FormatVal.Valor(Nothing, ReducaoTextBox, True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ReducaoTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
End Class
