' Checks whether two runtime packages appear among the installed programs and, if either is
' missing, offers to download and install it. Program names from the Uninstall registry keys of
' the machine and user hives are gathered, de-duplicated and matched by lowercase substrings. Each
' missing package adds an entry to dicArquivos and a formatted line to an off-screen rich text
' box. That text is copied into a checkbox dialog, and on confirmation the files are downloaded
' one by one into a setups folder under the current directory, then run in order, waiting for
' each. The dialog's checkbox is saved to online.ini under the same key that gates the whole
' check.
Imports System.IO
Imports System.Net
Imports Microsoft.Win32

Partial Public Class FormEvteVik
    Inherits System.Windows.Forms.Form

    Private Async Function ProgramasInstaladosAsync() As Task
        ' Never shown on screen; it only collects formatted lines that are later copied as RTF
        ' into the dialog.
        Dim RichTextBoxProgramas As New RichTextBox
        Dim sExibir As String = "S"
        ' Everything below runs only while sExibir is still "S" after this call, which uses the
        ' same section and key written when the dialog closes.
        Auxiliares.Publicas.objINI.VarInis("CheckBox Mensagem", "ReportViewer Instalado", sExibir, Path.Combine(CurDir(), "online.ini"), "RW")
        If sExibir = "S" Then
            Dim lstProgramas As New List(Of String)
            Dim lstChaves As New List(Of String) From {"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall"}
            ' The same two Uninstall paths are used for the machine hive and the current-user
            ' hive, both opened with the 64-bit view, and lstProgramas is passed to each call.
            Auxiliares.Publicas.objINI.ProgramasInstalados(RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64), lstChaves, lstProgramas)
            Auxiliares.Publicas.objINI.ProgramasInstalados(RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry64), lstChaves, lstProgramas)
            ' Blank names are dropped and exact duplicates removed; Distinct compares
            ' case-sensitively, so names that differ only by case both stay.
            lstProgramas = lstProgramas.Where(Function(s) Not String.IsNullOrWhiteSpace(s)).Distinct().ToList()
            lstProgramas.Sort()
            Dim dicArquivos As New Dictionary(Of String, String)

            ' A name counts as present when its lowercase form contains every keyword and one of
            ' the listed years. For example, "Microsoft Report Viewer 2015 Runtime" matches, while
            ' "Report Viewer 2012 Runtime" does not, so the package would be offered.
            If lstProgramas.FindIndex(Function(s) s.ToLower().IndexOf("report") > -1 AndAlso
                                                  s.ToLower().IndexOf("viewer") > -1 AndAlso
                                                  s.ToLower().IndexOf("runtime") > -1 AndAlso
                                                  (s.ToLower().IndexOf("2015") > -1 OrElse
                                                   s.ToLower().IndexOf("2016") > -1 OrElse
                                                   s.ToLower().IndexOf("2017") > -1 OrElse
                                                   s.ToLower().IndexOf("2018") > -1 OrElse
                                                   s.ToLower().IndexOf("2019") > -1)) < 0 Then
                ' The key is the file name used both in the download URL and, with the value
                ' appended, in the local file name.
                dicArquivos.Add("ReportViewer.msi", Environment.MachineName)
                RichTextBoxProgramas.SelectionAlignment = HorizontalAlignment.Left
                RichTextBoxProgramas.SelectionFont = New Font("Arial", 9, FontStyle.Regular)
                RichTextBoxProgramas.SelectionColor = Color.Black
                RichTextBoxProgramas.AppendText("   . ReportViewer" & vbCrLf)
                RichTextBoxProgramas.SelectionFont = New Font("Arial", 8, FontStyle.Italic)
                RichTextBoxProgramas.SelectionColor = Color.Black
                RichTextBoxProgramas.AppendText("     (Utilizado para Geração de Relatórios no Sistema Kuiper)" & vbCrLf)
            End If

            ' Same substring test with a wider year range; "Microsoft System CLR Types for SQL
            ' Server 2014" matches.
            If lstProgramas.FindIndex(Function(s) s.ToLower().IndexOf("system") > -1 AndAlso
                                                  s.ToLower().IndexOf("clr") > -1 AndAlso
                                                  s.ToLower().IndexOf("type") > -1 AndAlso
                                                  s.ToLower().IndexOf("sql") > -1 AndAlso
                                                  s.ToLower().IndexOf("server") > -1 AndAlso
                                                  (s.ToLower().IndexOf("2014") > -1 OrElse
                                                   s.ToLower().IndexOf("2015") > -1 OrElse
                                                   s.ToLower().IndexOf("2016") > -1 OrElse
                                                   s.ToLower().IndexOf("2017") > -1 OrElse
                                                   s.ToLower().IndexOf("2018") > -1 OrElse
                                                   s.ToLower().IndexOf("2019") > -1)) < 0 Then
                dicArquivos.Add("SQLSysClrTypes.msi", Environment.MachineName)
                RichTextBoxProgramas.SelectionAlignment = HorizontalAlignment.Left
                RichTextBoxProgramas.SelectionFont = New Font("Arial", 9, FontStyle.Regular)
                RichTextBoxProgramas.SelectionColor = Color.Black
                RichTextBoxProgramas.AppendText("   . SQLSysClrTypes" & vbCrLf)
                RichTextBoxProgramas.SelectionFont = New Font("Arial", 8, FontStyle.Italic)
                RichTextBoxProgramas.SelectionColor = Color.Black
                RichTextBoxProgramas.AppendText("     (Microsoft SQL Server Feature Pack)" & vbCrLf)
            End If

            ' When nothing is missing, no dialog appears and the INI setting is not rewritten.
            If dicArquivos.Count > 0 Then
                Dim frmMsg As New Auxiliares.FormMsgCheckBox
                frmMsg.Text = "Atenção"
                frmMsg.CheckBoxMensagem.Text = "Não Exibir Novamente esta Mensagem neste Computador"
                frmMsg.RichTextBoxMensagem.SelectionAlignment = HorizontalAlignment.Center
                frmMsg.RichTextBoxMensagem.SelectionFont = New Font("Arial", 10, FontStyle.Bold)
                frmMsg.RichTextBoxMensagem.SelectionColor = Color.Black
                frmMsg.RichTextBoxMensagem.AppendText("Programas não Instalados neste Computador" & vbCrLf & vbCrLf)
                RichTextBoxProgramas.SelectAll()
                ' Collapsing the selection at the end of the text makes the pasted RTF land after
                ' the header instead of replacing it.
                frmMsg.RichTextBoxMensagem.Select(frmMsg.RichTextBoxMensagem.TextLength, 0)
                frmMsg.RichTextBoxMensagem.SelectedRtf = RichTextBoxProgramas.SelectedRtf
                frmMsg.RichTextBoxMensagem.SelectionAlignment = HorizontalAlignment.Left
                frmMsg.RichTextBoxMensagem.SelectionFont = New Font("Arial", 9, FontStyle.Regular)
                frmMsg.RichTextBoxMensagem.AppendText(vbCrLf)
                frmMsg.RichTextBoxMensagem.SelectionFont = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic)
                frmMsg.RichTextBoxMensagem.AppendText("* Estes Programas são Importantes para o Funcionamento Do Sistema.")
                frmMsg.Button1.Text = "Instalar"
                frmMsg.Button2.Text = "Cancelar"

                ' Only a Yes result downloads anything; any other result goes straight to saving
                ' the checkbox.
                If frmMsg.ShowDialog(Me) = DialogResult.Yes Then
                    Dim wc As New WebClient
                    Dim lstBaixados As List(Of String) = Nothing
                    Dim bBaixou As Boolean
                    Try
                        AddHandler wc.DownloadProgressChanged, AddressOf wc_ProgressChanged
                        Auxiliares.Auxiliar.IniciaShow(_oMsg, "Aguarde !", Me, 0, True)

                        For Each kv As KeyValuePair(Of String, String) In dicArquivos
                            Dim sArquivo As String = Path.GetFileNameWithoutExtension(kv.Key)
                            Auxiliares.Auxiliar.IniciaShow(_oMsg, "Aguarde ! Baixando " & sArquivo, Me, 0, True)
                            If kv.Value <> String.Empty Then
                                ' The machine name is folded into the file name, with spaces, dots
                                ' and dollar signs turned into underscores; machine "PC 01.lan"
                                ' gives "ReportViewer_PC_01_lan.msi".
                                sArquivo = sArquivo & "_" & kv.Value.Trim().Replace(" ", "_").Replace(".", "_").Replace("$", "_").Trim()
                            End If
                            sArquivo &= Path.GetExtension(kv.Key)
                            sArquivo = Path.Combine(CurDir(), "setups\" & sArquivo)
                            bBaixou = Await Auxiliares.Auxiliar.DownLoadArquivoAsync(wc, "https://downloads.example/dl/sistema/Kuiper/" & kv.Key, sArquivo)
                            ' The first failed download ends the loop, and the check after the
                            ' loop then skips installing even the files already downloaded.
                            If Not bBaixou Then Exit For
                            If lstBaixados Is Nothing Then lstBaixados = New List(Of String)
                            lstBaixados.Add(sArquivo)
                        Next

                        ' bBaixou holds the last download's result, so it is True here only when
                        ' every download succeeded.
                        If bBaixou AndAlso lstBaixados IsNot Nothing AndAlso lstBaixados.Count > 0 Then
                            Auxiliares.Auxiliar.IniciaShow(_oMsg, "Instalando Programas !", Me, 0, True)
                            For Each sSetup As String In lstBaixados
                                Dim proc As New Process
                                With proc
                                    ' Files with msi in the extension run through msiexec /i with
                                    ' the quoted path; any other file is opened through the shell.
                                    If Path.GetExtension(sSetup).ToLower().IndexOf("msi") > -1 Then
                                        .StartInfo.UseShellExecute = False
                                        .StartInfo.FileName = "msiexec"
                                        .StartInfo.Arguments = "/i " & Auxiliares.Publicas.objSTR.QuotedStr(sSetup, False)
                                    Else
                                        .StartInfo.UseShellExecute = True
                                        .StartInfo.FileName = sSetup
                                    End If
                                    .StartInfo.WindowStyle = ProcessWindowStyle.Normal
                                    .StartInfo.Verb = "runas"
                                End With
                                proc.Start()
                                ' Waiting keeps the installers strictly one after another, in the
                                ' order they were downloaded.
                                proc.WaitForExit()
                            Next
                        End If
                    Catch ex As Exception
                        ' The rethrown exception keeps only the original message, prefixed with
                        ' the method name.
                        Throw New Exception("ProgramasInstaladosAsync: " & vbCrLf & ex.Message)
                    Finally
                        ' Whether the downloads succeeded, failed or threw, the progress handler
                        ' is detached, the client disposed and the alert closed.
                        RemoveHandler wc.DownloadProgressChanged, AddressOf wc_ProgressChanged
                        wc.Dispose()
                        Auxiliares.Auxiliar.FechaShowAndNull(_oMsg)
                    End Try
                End If

                ' Runs after install or cancel alike; a checked box writes "N" to the key read at
                ' the start, otherwise "S".
                sExibir = If(frmMsg.CheckBoxMensagem.Checked, "N", "S")
                Auxiliares.Publicas.objINI.VarInis("CheckBox Mensagem", "ReportViewer Instalado", sExibir, Path.Combine(CurDir(), "online.ini"), "W")
                frmMsg.Dispose()
            End If
        End If
    End Function

End Class
