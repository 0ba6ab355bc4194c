' Lets the user pick one line or one manufacturer type from a combo box in a modal dialog, or
' confirm that all are meant. The caller sets sTipo before showing the form. Load fills the combo
' from the matching table. F9 and F12 (buttons or keys) both end the dialog with
' DialogResult.Cancel. The caller therefore tells them apart through bF9 and reads the choice from
' sCodLinha and sDesLinha, which are both empty when "all" was confirmed.
Imports System.Windows.Forms
Imports Auxiliares.Util
Public Class FormLinha
    ''' <summary>
    ''' Set only by F9. It tells the caller the user left without choosing, since both exits return
    ''' the same DialogResult.
    ''' </summary>
    Public bF9 As Boolean = False
    Public sCodLinha As String = String.Empty
    Public sDesLinha As String = String.Empty
    ''' <summary>
    ''' Input: "L" lists lines; "F" or "O" lists manufacturer types filtered by this value. Any
    ''' other value leaves the combo unfilled.
    ''' </summary>
    Public sTipo As String = String.Empty
    Public sMsg As String = String.Empty
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            ' Disabling the button while it runs keeps a repeated click or key press from running
            ' the handler twice.
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                bF9 = True
                Me.F9Button.Enabled = True
                ' Here and in F12 the dialog ends through its result, as Close does on .NET: Mono, with no window manager,
                ' takes no window as active on a click, and refuses Close while the modal screen under this one is active.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If

        Catch ex As Exception
            Me.F9Button.Enabled = True
        End Try
    End Sub
    Private Sub FormLinha_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Keys other than F9 and F12 are ignored, and any exception from the handlers is
            ' swallowed here.
            Select Case e.KeyValue
                Case 120 ' F9
                    F9Button_Click(sender, New System.EventArgs)
                Case 123 ' F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select

        Catch ex As Exception

        End Try
    End Sub
    Private Sub FormLinha_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Clearing the outputs on each load keeps a reused form instance from handing back the
            ' previous choice.
            Me.sDesLinha = String.Empty
            Me.sCodLinha = String.Empty
            bF9 = False
            If Me.sTipo = "L" Then
                ProPublicas.FillCombo(Me.LinhaComboBox, "LINHA", False, "", Nothing)
            ElseIf Me.sTipo = "F" OrElse Me.sTipo = "O" Then
                ProPublicas.FillCombo(Me.LinhaComboBox, "TIPO_FABRICANTE", False, Me.sTipo, Nothing)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try

            If Me.F12Button.Enabled Then

                Me.F12Button.Enabled = False
                ' For any other sTipo, sMsg keeps whatever it held before.
                If sTipo = "L" Then
                    sMsg = "Confirma Seleção de Todas as Linhas ?"
                ElseIf sTipo = "F" Then
                    sMsg = "Confirma Seleção de Todos os Fornecedores ?"
                ElseIf sTipo = "O" Then
                    sMsg = "Confirma Seleção de Todos ?"
                End If

                ' If the text is empty and the user answers No, the flow falls into the next
                ' branch. There an empty description is looked up, the check below fails, and the
                ' dialog stays open.
                If Trim(Me.LinhaComboBox.Text) = String.Empty AndAlso MessageBox.Show(sMsg, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Me.sDesLinha = String.Empty
                    Me.sCodLinha = String.Empty
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                ElseIf Me.sTipo = "L" Then
                    Me.sDesLinha = Me.LinhaComboBox.Text
                    Me.sCodLinha = CStr(ProPublicas.GetCodTab(Me.sDesLinha, "LINHA", "", Nothing))
                    ' The dialog closes only when the typed text resolved to a code, so unmatched
                    ' text keeps the user on the screen.
                    If Me.sDesLinha <> String.Empty AndAlso Me.sCodLinha <> String.Empty Then
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    End If
                ElseIf Me.sTipo = "F" OrElse Me.sTipo = "O" Then
                    Me.sDesLinha = Me.LinhaComboBox.Text
                    Me.sCodLinha = CStr(ProPublicas.GetCodTab(Me.sDesLinha, "TIPO_FABRICANTE", "", Nothing))
                    If Me.sDesLinha <> String.Empty AndAlso Me.sCodLinha <> String.Empty Then
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    End If
                End If
                Me.F12Button.Enabled = True
            End If
        Catch ex As Exception
            ' Clearing both outputs stops the caller from seeing a description paired with a
            ' missing or stale code.
            Me.sDesLinha = String.Empty
            Me.sCodLinha = String.Empty
            Me.F12Button.Enabled = True
            MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
