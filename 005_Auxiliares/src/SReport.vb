Imports System.Drawing.Printing
Imports System.IO

''' <summary>
''' The text reports the screens write to a file: lines starting with "CAB=" are the page header,
''' the others the body. EnvImp shows the report, and Imprimir (F12) prints it with the header on
''' top of every page.
''' </summary>
Public Class SReport

    ''' <summary>
    ''' Shows the report in sArquivo under the title sMensagem, over oTela; sImp is the report's code,
    ''' the name its print job takes.
    ''' </summary>
    Public Shared Sub EnvImp(ByVal sMensagem As String, ByVal sImp As String, ByVal sArquivo As String, ByVal oTela As IWin32Window, Optional ByVal sCodLoja As String = "")
        Dim lsCabecalho As New List(Of String)
        Dim lsCorpo As New List(Of String)
        For Each sLinha As String In File.ReadAllLines(sArquivo, System.Text.Encoding.Default)
            If sLinha.StartsWith("CAB=") Then lsCabecalho.Add(sLinha.Substring(4)) Else lsCorpo.Add(sLinha)
        Next

        Using oTela2 As New Form, oTexto As New TextBox, oImprimir As New Button, oSair As New Button
            oTela2.Text = sMensagem
            oTela2.Name = "FormRelatorio"
            oTela2.ClientSize = New Size(800, 560)
            oTela2.StartPosition = FormStartPosition.CenterScreen
            oTela2.KeyPreview = True
            oTexto.Name = "RelatorioTextBox"
            oTexto.Multiline = True
            oTexto.ReadOnly = True
            oTexto.WordWrap = False
            oTexto.ScrollBars = ScrollBars.Both
            oTexto.Font = New Font(FontFamily.GenericMonospace, 9)
            oTexto.Dock = DockStyle.Fill
            oTexto.Text = String.Join(vbCrLf, lsCabecalho.Concat(lsCorpo))
            oImprimir.Text = "F12 - Imprimir"
            oImprimir.Dock = DockStyle.Bottom
            oSair.Text = "F9 - Sair"
            oSair.Dock = DockStyle.Bottom
            oSair.DialogResult = DialogResult.Cancel
            AddHandler oImprimir.Click, Sub() Imprimir(sImp, lsCabecalho, lsCorpo, oTela2)
            AddHandler oTela2.KeyDown, Sub(s, e)
                                           If e.KeyCode = Keys.F12 Then oImprimir.PerformClick()
                                           If e.KeyCode = Keys.F9 Then oTela2.Close()
                                       End Sub
            oTela2.CancelButton = oSair
            oTela2.Controls.AddRange({oTexto, oImprimir, oSair})
            oTela2.ShowDialog(oTela)
        End Using
    End Sub

    ''' <summary>Prints the body on the printer the user picks, each page headed by the header lines.</summary>
    Private Shared Sub Imprimir(ByVal sImp As String, ByVal lsCabecalho As List(Of String), ByVal lsCorpo As List(Of String), ByVal oTela As IWin32Window)
        Using oDocumento As New PrintDocument, oDialogo As New PrintDialog, oFonte As New Font(FontFamily.GenericMonospace, 8)
            Dim iLinha As Integer = 0
            oDocumento.DocumentName = sImp
            oDialogo.Document = oDocumento
            AddHandler oDocumento.PrintPage,
                Sub(s, e)
                    Dim fY As Single = e.MarginBounds.Top
                    Dim fAltura As Single = oFonte.GetHeight(e.Graphics)
                    For Each sLinha As String In lsCabecalho
                        e.Graphics.DrawString(sLinha, oFonte, Brushes.Black, e.MarginBounds.Left, fY)
                        fY += fAltura
                    Next
                    While iLinha < lsCorpo.Count AndAlso fY + fAltura <= e.MarginBounds.Bottom
                        e.Graphics.DrawString(lsCorpo(iLinha), oFonte, Brushes.Black, e.MarginBounds.Left, fY)
                        fY += fAltura
                        iLinha += 1
                    End While
                    e.HasMorePages = iLinha < lsCorpo.Count
                End Sub
            If oDialogo.ShowDialog(oTela) = DialogResult.OK Then oDocumento.Print()
        End Using
    End Sub

End Class
