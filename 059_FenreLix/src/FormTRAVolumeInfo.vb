''' <summary>
''' Volumes and weights of a shipped quote, asked by FormExpedicao before it confirms the shipment:
''' quantity and numbering of the volumes, gross and net weight. F12 keeps what was typed in
''' oDadosVolumeInfo and closes with OK; F9 closes with Cancel.
''' </summary>
Public Class FormTRAVolumeInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All four values are kept as the typed text, trimmed, with no numeric check. Each starts
    ''' empty.
    ''' </summary>
    Public Class DadosVolumeInfo
        Public qvol As String = String.Empty
        Public nvol As String = String.Empty
        Public pesoB_transp As String = String.Empty
        Public pesoL_transp As String = String.Empty
    End Class

    ''' <summary>
    ''' The caller may fill this before showing the form. Load copies it into the boxes, so earlier
    ''' values show up again.
    ''' </summary>
    Public oDadosVolumeInfo As New DadosVolumeInfo

    Friend WithEvents QvolTextBox As New TextBox With {.Name = "QvolTextBox"}
    Friend WithEvents NvolTextBox As New TextBox With {.Name = "NvolTextBox"}
    Friend WithEvents PesoBTextBox As New TextBox With {.Name = "PesoBTextBox"}
    Friend WithEvents PesoLTextBox As New TextBox With {.Name = "PesoLTextBox"}
    Friend WithEvents F12Button As New Button With {.Name = "F12Button", .Text = "F12 - Confirma"}
    Friend WithEvents F9Button As New Button With {.Name = "F9Button", .Text = "F9 - Sair"}

    Public Sub New()
        ' Label and text box alternate, so the loop below walks the array two at a time.
        Dim aCampos() As Object = {"Quantidade de Volumes", QvolTextBox, "Numeração dos Volumes", NvolTextBox,
                                   "Peso Bruto", PesoBTextBox, "Peso Líquido", PesoLTextBox}
        Me.Text = "Volumes"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.KeyPreview = True
        Me.ClientSize = New Size(360, 190)
        For i As Integer = 0 To aCampos.Length - 1 Step 2
            ' i takes the values 0, 2, 4 and 6, giving label tops of 15, 45, 75 and 105 and text
            ' box tops 3 pixels higher.
            Me.Controls.Add(New Label With {.Text = aCampos(i), .Location = New Point(12, 15 + i * 15), .AutoSize = True})
            CType(aCampos(i + 1), TextBox).SetBounds(180, 12 + i * 15, 160, 20)
            Me.Controls.Add(CType(aCampos(i + 1), TextBox))
        Next
        F12Button.SetBounds(80, 150, 120, 28)
        F9Button.SetBounds(220, 150, 120, 28)
        Me.Controls.AddRange({F12Button, F9Button})
    End Sub

    ''' <summary>
    ''' Done in Load rather than New, so values set between construction and ShowDialog are shown.
    ''' </summary>
    Private Sub FormTRAVolumeInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QvolTextBox.Text = oDadosVolumeInfo.qvol
        NvolTextBox.Text = oDadosVolumeInfo.nvol
        PesoBTextBox.Text = oDadosVolumeInfo.pesoB_transp
        PesoLTextBox.Text = oDadosVolumeInfo.pesoL_transp
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        oDadosVolumeInfo.qvol = QvolTextBox.Text.Trim()
        oDadosVolumeInfo.nvol = NvolTextBox.Text.Trim()
        oDadosVolumeInfo.pesoB_transp = PesoBTextBox.Text.Trim()
        oDadosVolumeInfo.pesoL_transp = PesoLTextBox.Text.Trim()
        ' Setting DialogResult closes the modal form. Cancel leaves oDadosVolumeInfo as it was.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' KeyPreview lets F12 and F9 work while a text box has focus.
    ''' </summary>
    Private Sub FormTRAVolumeInfo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F12 Then F12Button.PerformClick()
        If e.KeyCode = Keys.F9 Then F9Button.PerformClick()
    End Sub

End Class
