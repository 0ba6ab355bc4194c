' Lets the user pick a folder of XML files and a reference month, lists the files whose names
' contain that month, and packs them into a month-named zip. The folder comes from an INI setting,
' and the month defaults to the previous month. Changing the folder or month reloads the list
' through one handler. The F12 button or key builds the archive and reports progress through the
' shared alert window. Keys are routed so Enter moves focus, F9 closes the form and F12 exports.
Imports Auxiliares
Imports System.IO
Imports Ionic.Zip

Public Class FormSatExportarXMLs
    ''' <summary>
    ''' Set to True after a byte-progress event; cleared when an entry starts, when the save
    ''' completes and at the start of each export.
    ''' </summary>
    Private justHadByteUpdate As Boolean = False
    ''' <summary>
    ''' Alert window shared by all status messages; IniciaShow reuses it and FechaShowAndNull closes
    ''' it in each Finally block.
    ''' </summary>
    Private oMSG As FrmShowAlert = Nothing
    Private Sub Sair()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Progress callback for the zip save. Each event type rewrites the same alert with the archive
    ''' name, the entry's position in the list, or a byte count for the current entry.
    ''' </summary>
    Public Sub SaveProgress(ByVal sender As Object, ByVal e As SaveProgressEventArgs)
        Dim fname As String = ""
        If e.CurrentEntry IsNot Nothing Then
            fname = Path.GetFileName(If(e.CurrentEntry.FileName, ""))
            ' Long names keep their tail, e.g. a 40-character name shows as "..." plus its last 24
            ' characters.
            If fname.Length > 25 Then
                fname = "..." & fname.Substring(fname.Length - 24)
            End If
        End If
        If (e.EventType = ZipProgressEventType.Saving_Started) Then
            Auxiliar.IniciaShow(oMSG, "Iniciando " & Path.GetFileName(e.ArchiveName), Me, 0, True)
        ElseIf (e.EventType = ZipProgressEventType.Saving_Completed) Then
            justHadByteUpdate = False
            Auxiliar.IniciaShow(oMSG, "Finalizado " & Path.GetFileName(e.ArchiveName), Me, 0, True)
        ElseIf (e.EventType = ZipProgressEventType.Saving_BeforeWriteEntry) Then
            Dim teste As Boolean = justHadByteUpdate
            ' EntriesSaved counts finished entries, so adding one gives a 1-based position for the
            ' entry about to be written.
            Auxiliar.IniciaShow(oMSG, fname & vbCrLf & "(" & (e.EntriesSaved + 1).ToString() & " / " & e.EntriesTotal.ToString() & ")", Me, 0, True)
            justHadByteUpdate = False
        ElseIf (e.EventType = ZipProgressEventType.Saving_EntryBytesRead) Then
            Dim teste As Boolean = justHadByteUpdate
            Auxiliar.IniciaShow(oMSG, fname & vbCrLf & "(" & CStr(e.BytesTransferred / (0.01 * e.TotalBytesToTransfer).ToString()) & " / " & e.TotalBytesToTransfer.ToString & ")", Me, 0, True)
            justHadByteUpdate = True
        End If
    End Sub
    Private Sub ButtonF9_Click(sender As Object, e As EventArgs) Handles ButtonF9.Click
        Sair()
    End Sub
    Private Sub ButtonF12_Click(sender As Object, e As EventArgs) Handles ButtonF12.Click
        ' With an empty list nothing is created or shown.
        If Me.ListBoxXMLs.Items.Count > 0 Then
            justHadByteUpdate = False
            Dim vPath As String = Me.TextBoxPathXMLs.Text.Trim
            Dim vToZIP As String = Path.Combine(vPath, "Compactados")
            If Not Directory.Exists(vToZIP) Then
                Directory.CreateDirectory(vToZIP)
            End If
            ' The picker's custom format makes Text "MM/yyyy", e.g. "03/2024" becomes "032024" and
            ' then "202403", so the archive is Compactados\202403.zip.
            Dim vAAAAMM As String = Me.DateTimePickerRef.Text.Replace("/", "").Trim
            vAAAAMM = vAAAAMM.Substring(2, 4) & vAAAAMM.Substring(0, 2)
            vToZIP = Path.Combine(vToZIP, vAAAAMM & ".zip")
            Try
                Auxiliar.IniciaShow(oMSG, "Iniciando Compressão dos Arquivos", Me, 0, True)
                ' An existing archive for the month is removed first, so the new zip holds only
                ' the files listed now.
                If File.Exists(vToZIP) Then
                    File.Delete(vToZIP)
                End If
                Using zipper = New ZipFile(vToZIP)
                    AddHandler zipper.SaveProgress, New EventHandler(Of SaveProgressEventArgs)(AddressOf Me.SaveProgress)
                    For Each resItem In Me.ListBoxXMLs.Items
                        ' List items hold names without extension, so ".xml" is added back. The
                        ' empty archive directory stores each file at the zip root.
                        zipper.AddFile(Path.Combine(vPath, resItem & ".xml"), "")
                    Next
                    zipper.Save()
                    ' After a successful save, Explorer opens with the new archive selected.
                    If File.Exists(vToZIP) Then
                        Dim oProcess As New Process()
                        With oProcess.StartInfo
                            .UseShellExecute = True
                            .FileName = "explorer"
                            .Arguments = "/select," & Publicas.objSTR.QuotedStr(vToZIP, False)
                            .WindowStyle = ProcessWindowStyle.Normal
                        End With
                        oProcess.Start()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(Me, "ButtonF12_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK)
            Finally
                ' Runs on success and on error, so the alert never stays open.
                Auxiliar.FechaShowAndNull(oMSG)
            End Try
        End If
    End Sub
    Private Sub LinkLabelPathXMLs_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelPathXMLs.LinkClicked
        Dim oPath As String = ""
        ' The list is rebuilt only when the dialog returns a folder.
        If Publicas.objAUX.MyOpenFolderDialog(Me, Me.TextBoxPathXMLs.Text, oPath) Then
            Me.TextBoxPathXMLs.Text = oPath
            DateTimePickerRef_ValueChanged(sender, New System.EventArgs())
        End If
    End Sub
    ''' <summary>
    ''' Handles both leaving the path box and changing the month, and the link handler calls it
    ''' directly. The list is always cleared, but refilled only when the folder exists.
    ''' </summary>
    Private Sub DateTimePickerRef_ValueChanged(sender As Object, e As EventArgs) Handles TextBoxPathXMLs.Validated, DateTimePickerRef.ValueChanged
        Me.ListBoxXMLs.Items.Clear()
        Dim vPath As String = Me.TextBoxPathXMLs.Text.Trim
        If Directory.Exists(vPath) Then
            ' The picker is disabled while files load, so its events cannot re-enter this handler,
            ' and is re-enabled in Finally.
            Me.DateTimePickerRef.Enabled = False
            Try
                Auxiliar.IniciaShow(oMSG, "Carregando XMLs", Me, 0, True)
                Dim vAAAAMM As String = Me.DateTimePickerRef.Text.Replace("/", "").Trim
                ' Unlike the archive name, the filter uses a two-digit year, e.g. "032024" gives
                ' "2403" and the pattern "*2403*.xml".
                vAAAAMM = vAAAAMM.Substring(4, 2) & vAAAAMM.Substring(0, 2)
                Dim oLista() As String = Directory.GetFiles(vPath, "*" & vAAAAMM & "*.xml")
                For Each oItem As String In oLista
                    Me.ListBoxXMLs.Items.Add(Path.GetFileNameWithoutExtension(oItem))
                Next
            Catch ex As Exception
                MessageBox.Show(Me, "DateTimePickerRef_ValueChanged: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK)
            Finally
                Auxiliar.FechaShowAndNull(oMSG)
                Me.DateTimePickerRef.Enabled = True
                Me.DateTimePickerRef.Focus()
            End Try
        End If
    End Sub

    Public Sub New()
        Me.InitializeComponent()
        Me.KeyPreview = True
        Me.ControlBox = True
        Me.ShowIcon = False
        Me.MinimizeBox = True
        Me.MaximizeBox = True
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Exportar XMLs"
        ' The designer size becomes the minimum size, and the anchors below let the controls
        ' stretch when the form grows.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        'Ajusta para Formulário se Auto-Organizar com o Resize
        Me.lblTopLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        Me.lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Top
        Me.lblRightLine.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom Or AnchorStyles.Top
        Me.lblMiddleLineBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.TextBoxPathXMLs.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Me.ListBoxXMLs.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Right
        Me.ButtonF9.Anchor = AnchorStyles.Bottom
        Me.ButtonF12.Anchor = AnchorStyles.Bottom
        Me.ListBoxXMLs.Font = New Font("Courier New", 10)
        ' Sorting keeps the file names in alphabetical order whatever order GetFiles returns.
        Me.ListBoxXMLs.Sorted = True
        Me.ActiveControl = Me.TextBoxPathXMLs
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' For one system-command value, MostrarDesktop runs in place of the default handling;
        ' every other message goes to the base class.
        If (m.Msg = &H112) Then
            If (m.WParam.ToInt32() = &HF120) Then
                Publicas.objAUX.MostrarDesktop()
            Else
                MyBase.WndProc(m)
            End If
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim myCP As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' Adds one bit to the window class style of the base parameters.
            myCP.ClassStyle = myCP.ClassStyle Or CInt(&H200)
            Return myCP
        End Get
    End Property
    Private Sub FormSatExportarXMLs_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only unmodified keys are handled; KeyPreview set in the constructor lets the form
            ' see them before the focused control.
            If (e.Modifiers = 0) Then
                Select Case e.KeyValue
                    Case Keys.Enter
                        e.Handled = True
                        e.SuppressKeyPress = True
                        Dim One As Boolean = True
                        ' Enter in the month picker jumps straight to the export button; from any
                        ' other control, focus moves to the next tab stop, wrapping around.
                        If sender.GetType Is GetType(FormSatExportarXMLs) Then
                            Dim oCampo As Control = CType(sender, Form).ActiveControl()
                            e.SuppressKeyPress = True
                            If (oCampo Is Me.DateTimePickerRef) Then
                                Me.ButtonF12.Focus()
                                One = False
                            End If
                        End If
                        If One Then
                            Me.SelectNextControl(
                                    Me.ActiveControl,
                                    True,
                                    True,
                                    True,
                                    True)
                        End If
                    Case Keys.F9
                        Me.ButtonF9_Click(sender, New EventArgs())
                    Case Keys.F12
                        Me.ButtonF12_Click(sender, New EventArgs())
                End Select
            End If
        Catch oErr As Exception
            MessageBox.Show(Me, oErr.Message, "Erro FormSatExportarXML_KeyDown", MessageBoxButtons.OK)
        End Try
    End Sub
    Private Sub FormSatExportarXMLs_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Marks the Enter character handled, so the KeyDown navigation is not followed by a
        ' keypress reaching the control.
        If e.KeyChar = Convert.ToChar(13) Then
            e.Handled = True
        End If
    End Sub
    Private Sub FormSatExportarXMLs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim vPath As String = ""
        Dim vHoje As String = Publicas.objDATA.DToS(Date.Now)
        Me.DateTimePickerRef.Format = DateTimePickerFormat.Custom
        ' "MM/yyyy" fixes the Text layout that the list filter and the archive name slice by
        ' position.
        Me.DateTimePickerRef.CustomFormat = "MM/yyyy"
        Me.DateTimePickerRef.ShowUpDown = True
        ' Reads the XML folder from the "SAT Geral" section of the INI file; a blank value leaves
        ' the path box untouched.
        Publicas.objINI.VarIni("SAT Geral", "Path XML", vPath, ".\\ssintg.ini", "R")
        If (vPath.Trim <> String.Empty) Then
            ' GetFullPath turns a relative setting into an absolute path based on the current
            ' directory.
            Me.TextBoxPathXMLs.Text = Path.GetFullPath(vPath.Trim)
        End If
        ' The substrings read the date string as year, month, day. Replacing the day with "01" and
        ' subtracting one day gives the last day of the previous month, e.g. 20240315 becomes
        ' 20240229 and then "02/2024".
        vHoje = vHoje.Substring(0, 6) & "01"
        vHoje = Publicas.objDATA.DToS(Publicas.objDATA.SToD(vHoje).AddDays(-1))
        vHoje = vHoje.Substring(4, 2) & "/" & vHoje.Substring(0, 4)
        ' Setting Value raises ValueChanged, which loads the list for the default month.
        Me.DateTimePickerRef.Value = CDate(vHoje)
    End Sub

End Class
