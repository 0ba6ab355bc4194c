' Mouse clicks on the layout form's radio buttons and file text box are replayed as an Enter key
' press to the matching KeyDown handler, so both inputs share one code path. The F4 button imports
' an entry file. Lerini first fills the shared list consu with the header section, from which
' per-entry digit runs are collected into sDesprezalinha. It then fills consu with the body
' section, whose last entry names a drive and file and whose other entries describe fields. Those
' field entries are flattened into one delimited description that Inserir receives along with the
' resolved file path.
Option Explicit On
Imports Conexao.ConexaoDll.Conexao
Imports Auxiliares.SMessages
Imports Auxiliares.FrmShowAlert
Imports Auxiliares.FrmShowMsg
Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Building a KeyEventArgs for Keys.Enter lets a click reuse whatever the KeyDown handler does
    ''' on Enter; the original mouse arguments are not passed on.
    ''' </summary>
    Private Sub alteracaoRadioButton_mouseclick(sender As Object, e As MouseEventArgs) Handles AlteracaoRadioButton.MouseClick
        alteracaoradiobutton_keydown(sender, New KeyEventArgs(Keys.Enter))
    End Sub
    ''' <summary>
    ''' Same click-to-Enter forwarding, for the file text box.
    ''' </summary>
    Private Sub ArquivoTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ArquivoTextBox.MouseClick
        arquivotextbox_keyDown(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub CabecalhoRadioButton_mouseclick(sender As Object, e As MouseEventArgs) Handles CabecalhoRadioButton.MouseClick
        cabecalhoradiobutton_keydown(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub CorpoRadioButton_mouseclick(sender As Object, e As MouseEventArgs) Handles CorpoRadioButton.MouseClick
        corporadiobutton_keydown(sender, New KeyEventArgs(Keys.Enter))
    End Sub
    Private Sub consultaRadioButton_mouseclick(sender As Object, e As MouseEventArgs) Handles ConsultaRadioButton.MouseClick
        consultaradiobutton_keydown(sender, New KeyEventArgs(Keys.Enter))
    End Sub
    Private Sub EntradaRadioButton_mouseclick(sender As Object, e As MouseEventArgs) Handles EntradaRadioButton.MouseClick
        entradaradiobutton_keydown(sender, New KeyEventArgs(Keys.Enter))
    End Sub
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Dim nRow As Integer = 0
        Dim nItem As Integer = 0
        Dim nTempLine As Integer = 0
        Dim sTempNome As New String(String.Empty)
        Dim sTempArquivo As New String(String.Empty)
        Dim sTempDrive As New String(String.Empty)
        Dim sTempCampo As New String(String.Empty)
        Dim sTempTamanho As New String(String.Empty)
        Dim sTempPreenche As New String(String.Empty)
        Dim sTempJustifica As New String(String.Empty)
        Dim sTempDescricao As New String(String.Empty)
        Dim sTempCampoNome As New String(String.Empty)
        Dim sTempCampoArquivo As New String(String.Empty)
        Dim xMsgBox As New Auxiliares.SMessages
        Dim msgresult As New System.Windows.Forms.DialogResult
        Try
            sSecao = String.Empty
            ' The trimmed number label is the section key passed to both Lerini calls below.
            sSecao = Trim(NumeroLabel.Text)
            EntradaRadioButton.Checked = True
            ' Lerini is relied on to fill consu and set exist; here it loads the header entries of
            ' the entry layout.
            Lerini(sSecao, "CABECALHO", "ENTRADA", False, 0)
            If consu.Count > 0 Then
                despreza = consu.Count
                ' nTempLine runs from 1 to Count-1 and reads index nTempLine-1, so the last header
                ' entry is skipped; with a single entry the loop does not run.
                For nTempLine = 1 To consu.Count - 1
                    ' Each entry is scanned from character 28, so an entry of 28 characters or
                    ' fewer adds nothing, not even the separator.
                    nRow = 28
                    While nRow < consu(nTempLine - 1).ToString.Length()
                        If consu(nTempLine - 1).ToString.Substring(nRow, 1) <> "|" Then
                            ' Val of a single character yields its digit, or 0 for a non-digit, so
                            ' "12|" at position 28 appends "12;" and "1a|" appends "10;". Results
                            ' are added to whatever sDesprezalinha already holds, since it is not
                            ' cleared here.
                            sDesprezalinha &= Val(consu(nTempLine - 1).ToString.Substring(nRow, 1))
                            nRow += 1
                        ElseIf consu(nTempLine - 1).ToString.Substring(nRow, 1) = "|" Then
                            sDesprezalinha &= ";"
                            Exit While
                        End If
                    End While
                Next nTempLine
            End If
            ' Counters are reset and consu is replaced so the body read starts from an empty list;
            ' nTempLine stays 0 for the field loop further down.
            nTempLine = 0
            nRow = 0
            nItem = 0
            consu = New ArrayList
            Lerini(sSecao, "CORPO", "ENTRADA", False, 0)
            If exist = True Then
                sData = String.Empty
                sDataAdmissao = String.Empty
                ' Only the last body entry is parsed here. Its pipe-separated fields 1, 2 and 3 go
                ' to sTempDrive, sTempNome and sTempCampo, while field 0 and anything after field
                ' 3 are skipped, because the Else branch advances nItem on every pipe and on every
                ' character once nItem passes 3.
                While nRow < consu(consu.Count - 1).ToString.Length()
                    If consu(consu.Count - 1).ToString.Substring(nRow, 1) <> "|" And nItem = 0 Then
                        nRow += 1
                    ElseIf consu(consu.Count - 1).ToString.Substring(nRow, 1) <> "|" And nItem = 1 Then
                        sTempDrive &= consu(consu.Count - 1).ToString.Substring(nRow, 1)
                        nRow += 1
                    ElseIf consu(consu.Count - 1).ToString.Substring(nRow, 1) <> "|" And nItem = 2 Then
                        sTempNome &= consu(consu.Count - 1).ToString.Substring(nRow, 1)
                        nRow += 1
                    ElseIf consu(consu.Count - 1).ToString.Substring(nRow, 1) <> "|" And nItem = 3 Then
                        sTempCampo &= consu(consu.Count - 1).ToString.Substring(nRow, 1)
                        nRow += 1
                    Else
                        nRow = nRow + 1
                        nItem = nItem + 1
                    End If
                End While
                ' The first 8 characters of the name and the first 6 of the drive are dropped
                ' before display; a shorter value makes Substring throw, which the Catch block
                ' reports.
                If MessageBox.Show(Me, "Insira o Arquivo " & sTempNome.Substring(8, (sTempNome.Length - 8)).ToString & " no Drive " & sTempDrive.Substring(6, (sTempDrive.Length - 6)).ToString & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                    ' Example: a drive value ending in "c" after its 6-character prefix and a name
                    ' ending in "dados" after its 8-character prefix give C:\DADOS.TXT.
                    sTempArquivo = sTempDrive.Substring(6, (sTempDrive.Length - 6)).ToUpper & ":\" & sTempNome.Substring(8, (sTempNome.Length - 8)).ToUpper & ".TXT"
                    If System.IO.File.Exists(sTempArquivo) Then
                        Dim xMsgBoxAtualizar As New Auxiliares.SMessages
                        msgresult = xMsgBoxAtualizar.SvMsgBox("Atualizar",
                                                        "Atualização de Dependente!",
                                                        MessageBoxIcon.Question,
                                                        "Yes;No;Cancel;",
                                                        "Atualizar;Substituir;Cancelar;",
                                                        Me,
                                                        DialogResult.Yes,
                                                        System.Drawing.ContentAlignment.MiddleCenter)
                        ' Cancel leaves without importing; Yes and No set sVerifica to Atualizar
                        ' or Substituir, which this method does not read afterwards.
                        Select Case msgresult
                            Case DialogResult.Cancel
                                Exit Sub
                            Case DialogResult.Yes
                                sVerifica = "Atualizar"
                            Case DialogResult.No
                                sVerifica = "Substituir"
                        End Select
                        nItem = 0
                        nRow = 0
                        ' The alert is shown and refreshed before the loop so the wait message
                        ' paints while the form thread is busy parsing.
                        lMsg = New Auxiliares.FrmShowAlert
                        lMsg.lblMSG.Text = "Aguarde..."
                        lMsg.Show()
                        lMsg.Visible = True
                        lMsg.Refresh()
                        ' The limit Count-1 leaves out the last entry, which is the drive and name
                        ' entry already parsed above.
                        While nTempLine < consu.Count - 1
                            Dim sTempCorpo As New String(String.Empty)
                            sTempCorpo = consu(nTempLine).ToString()
                            While nRow < consu(nTempLine).ToString.Length()
                                ' Each entry splits on pipes into up to five fields, in order:
                                ' sTempCampoNome, sTempPreenche, sTempCampoArquivo, sTempTamanho
                                ' and sTempJustifica.
                                If consu(nTempLine).ToString.Substring(nRow, 1) <> "|" And nItem = 0 Then
                                    sTempCampoNome &= consu(nTempLine).ToString.Substring(nRow, 1)
                                    nRow += 1
                                ElseIf consu(nTempLine).ToString.Substring(nRow, 1) <> "|" And nItem = 1 Then
                                    sTempPreenche &= consu(nTempLine).ToString.Substring(nRow, 1)
                                    nRow += 1
                                ElseIf consu(nTempLine).ToString.Substring(nRow, 1) <> "|" And nItem = 2 Then
                                    sTempCampoArquivo &= consu(nTempLine).ToString.Substring(nRow, 1)
                                    nRow += 1
                                ElseIf consu(nTempLine).ToString.Substring(nRow, 1) <> "|" And nItem = 3 Then
                                    sTempTamanho &= consu(nTempLine).ToString.Substring(nRow, 1)
                                    nRow += 1
                                ElseIf consu(nTempLine).ToString.Substring(nRow, 1) <> "|" And nItem = 4 Then
                                    sTempJustifica &= consu(nTempLine).ToString.Substring(nRow, 1)
                                    nRow += 1
                                ElseIf consu(nTempLine).ToString.Substring(nRow, 1) = "|" Then
                                    If nItem = 0 Then
                                        nRow += 1
                                        nItem = 1
                                    ElseIf nItem = 1 Then
                                        nRow += 1
                                        nItem = 2
                                    ElseIf nItem = 2 Then
                                        nRow += 1
                                        nItem = 3
                                    Else
                                        nItem = 4
                                        nRow += 1
                                    End If
                                End If
                            End While
                            ' Each part keeps the text after its first equals sign; without one,
                            ' IndexOf gives -1 and the whole part is kept. Example:
                            ' "a=COD|b=0|c=X|d=5|" contributes "COD,0,X,5|".
                            sTempDescricao &= sTempCampoNome.Substring(sTempCampoNome.IndexOf("=") + 1, (sTempCampoNome.Length - (sTempCampoNome.IndexOf("=") + 1))) & "," & sTempPreenche.Substring(sTempPreenche.IndexOf("=") + 1, (sTempPreenche.Length - (sTempPreenche.IndexOf("=") + 1))) & "," & sTempCampoArquivo.Substring(sTempCampoArquivo.IndexOf("=") + 1, (sTempCampoArquivo.Length - (sTempCampoArquivo.IndexOf("=") + 1)))
                            If sTempTamanho <> String.Empty Then
                                sTempDescricao &= "," & sTempTamanho.Substring(sTempTamanho.IndexOf("=") + 1, (sTempTamanho.Length - (sTempTamanho.IndexOf("=") + 1)))
                                If sTempJustifica <> String.Empty Then
                                    ' This last part drops a fixed 15-character prefix instead of
                                    ' splitting on an equals sign, and it is only added when a
                                    ' sTempTamanho part exists.
                                    sTempDescricao &= "," & sTempJustifica.Substring(15, sTempJustifica.Length - 15) & "|"
                                Else
                                    sTempDescricao &= "|"
                                End If
                            Else
                                sTempDescricao &= "|"
                            End If
                            nTempLine += 1
                            ' Field buffers and counters are cleared for each entry, while
                            ' sTempDescricao keeps growing by one pipe-terminated record per
                            ' entry.
                            sTempCampoNome = String.Empty
                            sTempPreenche = String.Empty
                            sTempCampoArquivo = String.Empty
                            sTempTamanho = String.Empty
                            sTempJustifica = String.Empty
                            nRow = 0
                            nItem = 0
                        End While
                    Else
                        ' A missing file closes the alert if it is shown and leaves before Inserir
                        ' runs.
                        MessageBox.Show(Me, "Arquivo '" & sTempArquivo & "', Não Encontrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        If lMsg IsNot Nothing AndAlso lMsg.Visible = True Then
                            lMsg.Close()
                        End If
                        Exit Sub
                    End If
                End If
                ' Inserir receives the full description and the resolved path once the existence
                ' branch has finished.
                Inserir(sTempDescricao, sTempArquivo)
            Else
                ' Reached when Lerini reported no body section for this number.
                MessageBox.Show(Me, "Não Há Layout de Entrada Para o Cliente " & DescricaoLabel.Text & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ax As Exception
            ' Any exception, including Substring errors from short or malformed entries, closes
            ' the wait alert before the message is shown.
            If lMsg IsNot Nothing AndAlso lMsg.Visible = True Then
                lMsg.Close()
            End If
            MessageBox.Show(Me, ax.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
