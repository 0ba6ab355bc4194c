' Modal dialog that asks for the entry or exit date of a fiscal note. The date is validated when
' the user presses Enter or F12, and the dialog then closes with OK. Escape asks for confirmation
' and, if the user agrees, closes with Cancel. The caller reads the outcome from DialogResult and
' the date from TEditDataEntradaSaida. VerificarData reports invalid dates and errors in message
' boxes.
Imports Auxiliares.Publicas

Public Class FormDataEntradaSaida

  Public Sub New()
    'Chamada necessária pelo designer.
    InitializeComponent()

    'Adicione qualquer inicialização após a chamada InitializeComponent().
    Me.Text = "Data"
    Me.StartPosition = FormStartPosition.CenterParent
    Me.FormBorderStyle = FormBorderStyle.FixedDialog
    Me.MinimizeBox = False
    Me.MaximizeBox = False

    Me.KeyPreview = True
    Me.ShowInTaskbar = False
  End Sub

  Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
    Get
      Dim cp As CreateParams = MyBase.CreateParams
      ' Adds extra window style and class style bits to the base creation parameters before the
      ' window is created.
      cp.ExStyle = cp.ExStyle Or &H2000000
      cp.ClassStyle = cp.ClassStyle Or &H200
      Return cp
    End Get
  End Property

  ''' <summary>
  ''' Evento KeyDown
  ''' </summary>
  Private Sub FormDataEntradaSaida_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    ' Any key combined with Shift, Ctrl or Alt is ignored, so only the bare keys act.
    If Not e.Modifiers = Keys.None Then Exit Sub

    Select Case e.KeyData
      Case Keys.Enter, Keys.F12
        ' This only rejects a fully empty value. A value made only of slashes still goes to
        ' VerificarData, which then shows "Data Inválida".
        If TEditDataEntradaSaida.Value = String.Empty Then Exit Sub
        Dim sData As String = TEditDataEntradaSaida.Value
        ' Passes String.Empty as sFuncao, so the date is never rearranged here and the field keeps
        ' DD/MM/AAAA.
        If Not VerificarData(String.Empty, sData) Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
      Case Keys.Escape
        ' Button2 (No) is the default, so pressing Enter at the prompt keeps the dialog open.
        If MessageBox.Show(Me, "Abandonar Emissão da Nota Fiscal ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
          Me.DialogResult = Windows.Forms.DialogResult.Cancel
          Me.Close()
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Function VerificarData
  ''' </summary>
  Private Function VerificarData(sFuncao As String, ByRef sData As String) As Boolean
    ' The result stays False when the text is blank once slashes are removed, or when ValidaData
    ' throws.
    VerificarData = False
    Try
      ' ----------------------------
      ' Valida Data do Documento
      ' ----------------------------
      If Not String.IsNullOrEmpty(sData.Replace("/", String.Empty).Trim) Then
        VerificarData = objDATA.ValidaData(sData)
      End If
    Catch ex As Exception
      ' ----------------
      ' Mensagem de Erro
      ' ----------------
      MessageBox.Show(Me, ex.Message, "Erro VerificarData", MessageBoxButtons.OK, MessageBoxIcon.Error)

    Finally
      ' ----------------------------------------
      ' Formato impresso = DD/MM/AAAA
      ' Formato SQL      = AAAA/MM/DD
      ' ----------------------------------------
      If VerificarData And Not String.IsNullOrEmpty(sData.Replace("/", String.Empty).Trim) Then
        If sFuncao = "S" Then
          ' With sFuncao "S", a valid DD/MM/AAAA value is rewritten in place to AAAAMMDD by taking
          ' the year, month and day substrings.
          sData = sData.Substring(6, 4) + sData.Substring(3, 2) + sData.Substring(0, 2)
        End If
      Else
        ' -------------
        ' Mensagem Erro
        ' -------------
        MessageBox.Show(Me, "Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
    End Try
  End Function
End Class
