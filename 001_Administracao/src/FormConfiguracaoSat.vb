''' <summary>
''' The SAT terminal's settings that 010's FormSat reads from 7shop.ini in the Windows folder:
''' [SAT] ENVIO and RESPOSTA (the integrator's request and reply folders) and Impressora.
''' </summary>
Public Class FormConfiguracaoSat
    Inherits Form
    ''' <summary>
    ''' These keys are read from and written to the [SAT] section. Index i here matches index i of
    ''' _aCampos, so this order sets each field's label, row and key.
    ''' </summary>
    Private ReadOnly _aChaves As String() = {"ENVIO", "RESPOSTA", "Impressora"}
    Private ReadOnly _aCampos As New List(Of TextBox)
    Private _sIni As String = String.Empty

    Sub New()
        Me.Text = "Configurar Terminal SAT"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(460, 150)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        ' Each key gets a label and a text box on its own 30-pixel row; Impressora, at index 2,
        ' has its box at y = 70.
        For i As Integer = 0 To _aChaves.Length - 1
            Me.Controls.Add(New Label With {.Text = _aChaves(i), .Location = New Point(10, 14 + i * 30), .AutoSize = True})
            Dim oCampo As New TextBox With {.Name = _aChaves(i) & "TextBox", .Location = New Point(100, 10 + i * 30), .Width = 350}
            _aCampos.Add(oCampo)
            Me.Controls.Add(oCampo)
        Next
        Dim F12Button As New Button With {.Text = "F12 - Gravar", .Location = New Point(350, 110), .Width = 100}
        AddHandler F12Button.Click, AddressOf F12Button_Click
        Me.Controls.Add(F12Button)
    End Sub

    Private Sub FormConfiguracaoSat_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sWinDir As String = String.Empty
        Auxiliares.Publicas.objAUX.GetWindowsDir(sWinDir, "")
        Auxiliares.Publicas.objAUX.AjeitaPath(sWinDir, "\")
        ' _sIni is set only here, so the save writes to the same file that this load read.
        _sIni = sWinDir & "\7shop.ini"
        For i As Integer = 0 To _aChaves.Length - 1
            Dim sValor As String = String.Empty
            Auxiliares.Publicas.objINI.VarIni("SAT", _aChaves(i), sValor, _sIni, "R")
            _aCampos(i).Text = sValor
        Next
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs)
        For i As Integer = 0 To _aChaves.Length - 1
            ' Each field is trimmed and written back to the key at the same index it was read
            ' from.
            Auxiliares.Publicas.objINI.VarIni("SAT", _aChaves(i), _aCampos(i).Text.Trim, _sIni, "W")
        Next
        Me.Close()
    End Sub

    Private Sub FormConfiguracaoSat_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview, set in the constructor, lets F12 and Esc reach the form even while a text
        ' box has focus. F12 saves and closes; Esc closes without writing.
        If e.KeyCode = Keys.F12 Then F12Button_Click(sender, e)
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
