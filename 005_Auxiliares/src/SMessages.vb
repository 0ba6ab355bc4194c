''' <summary>
''' A message box whose buttons carry the program's own captions: sRetornos lists the answers
''' (DialogResult names, such as "Yes;No;Cancel;") and sBotoes the caption of each, in the same
''' order.
''' </summary>
Public Class SMessages

    Public Function SvMsgBox(ByVal sTitulo As String, ByVal sMensagem As String, ByVal eIcone As MessageBoxIcon, ByVal sRetornos As String, ByVal sBotoes As String,
                             Optional ByRef oTela As IWin32Window = Nothing, Optional ByVal ePadrao As DialogResult = DialogResult.None,
                             Optional ByVal eAlinhamento As ContentAlignment = ContentAlignment.MiddleLeft) As DialogResult
        Dim aRetornos() As String = ("" & sRetornos).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim aBotoes() As String = ("" & sBotoes).Split(";"c)
        Using oForm As New FormMessage, oPainel As New FlowLayoutPanel, oTexto As New Label
            oForm.Text = sTitulo
            oForm.FormBorderStyle = FormBorderStyle.FixedDialog
            oForm.StartPosition = If(oTela Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)
            oForm.MinimizeBox = False
            oForm.MaximizeBox = False
            oForm.ShowInTaskbar = False
            oForm.ClientSize = New Size(420, 150)
            oTexto.Text = sMensagem
            oTexto.TextAlign = eAlinhamento
            oTexto.Dock = DockStyle.Fill
            oTexto.Padding = New Padding(10)
            If eIcone <> MessageBoxIcon.None Then oTexto.Image = IconeDe(eIcone).ToBitmap : oTexto.ImageAlign = ContentAlignment.MiddleLeft
            oPainel.Dock = DockStyle.Bottom
            oPainel.FlowDirection = FlowDirection.RightToLeft
            oPainel.Height = 40
            For i As Integer = aRetornos.Length - 1 To 0 Step -1
                Dim oBotao As New Button
                oBotao.Text = If(i < aBotoes.Length AndAlso aBotoes(i).Trim <> String.Empty, aBotoes(i), aRetornos(i))
                oBotao.DialogResult = CType([Enum].Parse(GetType(DialogResult), aRetornos(i).Trim, True), DialogResult)
                oBotao.AutoSize = True
                oPainel.Controls.Add(oBotao)
                If oBotao.DialogResult = ePadrao Then oForm.AcceptButton = oBotao
                If oBotao.DialogResult = DialogResult.Cancel Then oForm.CancelButton = oBotao
            Next
            oForm.Controls.Add(oTexto)
            oForm.Controls.Add(oPainel)
            Return oForm.ShowDialog(oTela)
        End Using
    End Function

    Private Shared Function IconeDe(ByVal eIcone As MessageBoxIcon) As Icon
        Select Case eIcone
            Case MessageBoxIcon.Question : Return SystemIcons.Question
            Case MessageBoxIcon.Error : Return SystemIcons.Error
            Case MessageBoxIcon.Warning : Return SystemIcons.Warning
            Case Else : Return SystemIcons.Information
        End Select
    End Function

    ''' <summary>The answers SvMsgBox's buttons give, by position, written into sRetornos as numbers.</summary>
    Public Enum Botoes
        Botao2 = DialogResult.Yes
        Botao3 = DialogResult.No
    End Enum

    ''' <summary>The message's alignment, as SvMsgBox takes it.</summary>
    Public Enum LabelAlign
        MiddleCenter = ContentAlignment.MiddleCenter
    End Enum

    ''' <summary>The program's standard question for a function key: F9 leaves the screen, F12 saves.</summary>
    Public Shared Function MsgDefault(ByVal sTecla As String) As DialogResult
        Dim sMensagem As String = If(("" & sTecla).ToUpper = "F9", "Confirma Saída ?", "Confirma Alterações ?")
        Return MessageBox.Show(sMensagem, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function

End Class

''' <summary>The window SMessages.SvMsgBox shows its message and captioned buttons in.</summary>
Public Class FormMessage
    Inherits Form
End Class
