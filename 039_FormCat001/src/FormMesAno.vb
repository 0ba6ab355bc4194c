' Asks the user for a month and year and hands the result back through public fields that the
' caller reads after the form closes. On load the mask is pre-filled from the company's
' DTA_FATURAMENTO, or from today when that is missing, with the day part removed. Confirming (F12,
' or Enter in the text box) puts day 01 back on, validates the date and stores it through CToS.
' Cancelling (F9) closes with _bSair set to True.
Imports Auxiliares.Publicas

Public Class FormMesAno

    ''' <summary>
    ''' After a valid confirm this holds the CToS form of the date. After a failed validation it
    ''' keeps the raw "01/" text.
    ''' </summary>
    Public _sData As String = String.Empty
    ''' <summary>
    ''' True means the user cancelled. Load sets it to True, so closing the form any other way also
    ''' counts as a cancel.
    ''' </summary>
    Public _bSair As Boolean
    Private _oData As New Auxiliares.Data

    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        Try
            ' The Enabled check stops re-entry, because key handlers call this method directly as
            ' well as the button.
            If F12Button.Enabled = True Then
                F12Button.Enabled = False
                _sData = DataMaskedTextBox.Text
                ' Adding day 01 turns the month/year text into a full date for TestData.
                _sData = "01/" & _sData
                If objAUX.TestData(_sData) Then
                    _sData = _oData.CToS(_sData)
                    sair(False)
                Else
                    MessageBox.Show(Me, "Data Inválida", "Atenlção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DataMaskedTextBox.SelectAll()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                _bSair = True
                sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMesAno_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim sData As String = String.Empty
        Try
            _bSair = True
            ' Both Nothing and DBNull are checked before CDate, since either would make the
            ' conversion fail.
            If Not drEmpresa Is Nothing AndAlso Not drEmpresa("DTA_FATURAMENTO") Is DBNull.Value Then
                sData = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")))
            Else
                sData = _oData.DToC(Date.Now)
            End If
            If sData.Length > 0 Then
                ' Drops the first three characters of the date text, the day part that the confirm
                ' handler later restores as "01/".
                sData = sData.Substring(3, sData.Length - 3)
            End If
            DataMaskedTextBox.Text = sData
            DataMaskedTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMesAno_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub sair(ByVal bSair As Boolean)
        Try
            ' The flag is assigned after Close, and the caller still reads it from the closed
            ' form.
            Me.Close()
            _bSair = bSair
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DataMaskedTextBox_Keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DataMaskedTextBox.KeyDown
        Try
            ' Enter confirms exactly as F12 does.
            If e.KeyValue = Keys.Enter Then
                F12Button_Click(sender, New EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataMaskedTextBox_Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMesAno_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMesAno_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
