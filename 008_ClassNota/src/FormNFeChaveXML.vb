' Lets the user give the referenced NF-e's access key and emission date, either typed or taken
' from a chosen XML file whose NFe element is deserialized into _oXMLOrigem. A failed read puts
' _oXMLOrigem back to Nothing, so a caller can test it to know whether a note was loaded. OK
' closes the dialog only for a trimmed key of exactly 44 digits.
Imports System.Xml.Serialization

''' <summary>
''' The referenced NF-e of a stand-alone note: its access key and emission date, typed or read
''' from its XML file (then _oXMLOrigem holds the note, whose issuer and products the caller takes).
''' </summary>
Public Class FormNFeChaveXML
    Public _oXMLOrigem As NFeSefaz.TNFe = Nothing

    Private Sub ButtonXML_Click(sender As Object, e As EventArgs) Handles ButtonXML.Click
        Using ofile As New OpenFileDialog With {.Filter = "XML|*.xml"}
            If ofile.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                Dim sXML As String = New Auxiliares.clsXMLJSonClass().GetTAGFileXMLToString(ofile.FileName, "NFe")
                Using oLeitor As New IO.StringReader(sXML)
                    _oXMLOrigem = CType(New XmlSerializer(GetType(NFeSefaz.TNFe)).Deserialize(oLeitor), NFeSefaz.TNFe)
                End Using
                ' The Id text carries an "NFe" prefix before the key; removing it leaves the
                ' digits, and a missing Id gives an empty box rather than an exception.
                TextBoxChave.Text = If(_oXMLOrigem.infNFe.Id, "").Replace("NFe", "")
                Dim dEmissao As Date
                ' Only the first 10 characters, the date part of dhEmi, are parsed, so a time and
                ' offset after it cannot make TryParse fail; on failure the field keeps its
                ' previous text.
                If Date.TryParse(Strings.Left(If(_oXMLOrigem.infNFe.ide.dhEmi, ""), 10), dEmissao) Then TEditDataEmissao.Text = dEmissao.ToString("dd/MM/yyyy")
            Catch ex As Exception
                _oXMLOrigem = Nothing
                MessageBox.Show(Me, "Erro ao Ler Arquivo XML" & vbNewLine & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Using
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' Both checks run on the trimmed text, so surrounding spaces pass but any letter or inner
        ' space is rejected and the dialog stays open.
        If TextBoxChave.Text.Trim.Length <> 44 OrElse Not TextBoxChave.Text.Trim.All(AddressOf Char.IsDigit) Then
            MessageBox.Show(Me, "Chave de Acesso Inválida (44 dígitos) !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
