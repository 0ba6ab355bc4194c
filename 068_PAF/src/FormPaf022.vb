''' <summary>
''' A dialog that asks for a month/year period and an optional CNPJ/CPF, then closes and leaves the
''' result in public fields for the caller to read. On load, the period mask is filled with the
''' current month and year. Enter moves focus from the period to the document box, then to the F12
''' button. F12 validates both inputs, stores the period as year then month in _sPeriodo and the
''' document in _sCnpgCpf, and closes with _bSair set to False. F9 or Escape closes with _bSair set
''' to True, so the caller checks _bSair to tell a cancel from a confirmed entry.
''' </summary>
Public Class FormPaf022
    Public _bSair As Boolean
    Public _sPeriodo As String = New String(String.Empty)
    Public _sCnpgCpf As String = New String(String.Empty)
    Private _oData As New Auxiliares.Data

#Region "Campos"

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                ' The button is disabled while the handler runs, and the Enabled check above makes
                ' a repeated click or key press do nothing until the close finishes.
                F9Button.Enabled = False
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False

                ' Slashes are stripped, so a masked "MM/YYYY" becomes "MMYYYY". The substring
                ' checks and the reordering below rely on that layout.
                _sPeriodo = PeriodoMaskedTextBox.Text.Replace("/", "").Trim
                If _sPeriodo = String.Empty Then
                    MessageBox.Show(Me, "Periodo Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    F12Button.Enabled = True
                    PeriodoMaskedTextBox.Select()
                    Exit Sub
                Else
                    ' Rejects a month outside 1 to 12 or a year of 1900 or earlier, but only where that
                    ' part is numeric. If the mask is left incomplete, Substring throws and the
                    ' Catch below shows the error and re-enables the button.
                    If (Auxiliares.Publicas.objAUX.TestNumero(_sPeriodo.Substring(0, 2)) AndAlso (Convert.ToInt32(_sPeriodo.Substring(0, 2)) > 12 OrElse Convert.ToInt32(_sPeriodo.Substring(0, 2)) < 1)) OrElse (Auxiliares.Publicas.objAUX.TestNumero(_sPeriodo.Substring(2, 4)) AndAlso Convert.ToInt32(_sPeriodo.Substring(2, 4)) <= 1900) Then
                        MessageBox.Show(Me, "Periodo Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        F12Button.Enabled = True
                        PeriodoMaskedTextBox.Select()
                        Exit Sub
                    End If
                    ' Reorders "MMYYYY" into "YYYYMM", the layout the caller receives in
                    ' _sPeriodo.
                    _sPeriodo = _sPeriodo.Substring(2, 4) + _sPeriodo.Substring(0, 2)
                End If

                ' The document is optional. A blank box leaves _sCnpgCpf at its previous value,
                ' which starts out empty.
                If CNPJTextBox.Text.Trim <> String.Empty Then
                    If Auxiliares.Publicas.objAUX.ValidCGCPF(CNPJTextBox.Text.Trim) Then
                        _sCnpgCpf = CNPJTextBox.Text.Trim
                    Else
                        MessageBox.Show(Me, "CNPJ/CPF Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        F12Button.Enabled = True
                        CNPJTextBox.SelectAll()
                        CNPJTextBox.Select()
                        Exit Sub
                    End If
                End If

                Sair(False)
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub
#End Region

#Region "Metodos"

    Private Sub FormPaf022_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sData As New String(String.Empty)
        Try
            ' DToS output is read with the year in its first four characters and the month in the
            ' next two. For "YYYYMMDD", Substring(4, 2) gives MM and Substring(0, 4) gives YYYY,
            ' which yields the "MMYYYY" text the period mask expects.
            sData = _oData.DToS(DateTime.Now)
            sData = sData.Substring(4, 2) + sData.Substring(0, 4)
            PeriodoMaskedTextBox.Text = sData
            PeriodoMaskedTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPaf022_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair(bSair As Boolean)
        Try
            _bSair = bSair
            ' No DialogResult is set, so _bSair is the only signal of which button closed the
            ' form.
            Me.Close()
        Catch ex As Exception
            ' The exception is rethrown so the calling button handler's Catch shows the message
            ' and re-enables its button.
            Throw New Exception("Erro Sair" + vbNewLine + ex.Message)
        End Try
    End Sub

    Private Sub Campos_KeyDown(sender As Object, e As KeyEventArgs) Handles PeriodoMaskedTextBox.KeyDown, CNPJTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' This is a late-bound lookup on the control name. Renaming either control would
                ' silently break the Enter focus chain.
                Select Case sender.NAME
                    Case "CNPJTextBox"
                        F12Button.Select()
                    Case "PeriodoMaskedTextBox"
                        CNPJTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPaf022_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape, Keys.F9
                    ' The handlers are called directly with empty EventArgs. Their Enabled guard
                    ' ignores the key if a run is already in progress.
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPaf022_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
