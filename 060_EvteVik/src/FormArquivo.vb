' Lists the program's executables and libraries found in one folder, each with its last write
' time, and shows the configured data path, store code and multistore setting beneath the list. On
' load the folder comes from an optional debug.ini in the current directory, each known file name
' is probed there, and a line is added only for the files present. Dados.cfg is then read to fill
' the status label. The list box ignores typed letters, digits and control characters, so it only
' displays. Escape and F9 close the form through the same handler as the close button.
Imports Auxiliares

Public Class FormArquivo
    ''' <summary>
    ''' Created once with the form; its DToCT turns each file's last write time into the text that
    ''' follows the padded label.
    ''' </summary>
    Dim oData As New Auxiliares.Data
    ''' <summary>
    ''' Also the one close path used by the Escape and F9 keys in FormArquivo_KeyDown.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    Private Sub FormArquivo_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' All three start as empty strings, so the emptiness checks further down treat a setting
        ' that was never read as not configured.
        Dim sPath As String = New String(CType(String.Empty, Char()))
        Dim sLoja As String = New String(CType(String.Empty, Char()))
        Dim sMultiLoja As String = New String(CType(String.Empty, Char()))

        Try
            ' Changes the form's Name property, not its Text, so the title bar does not show this
            ' suffix.
            Me.Name += " - 01/04/2024"
            Call Tela(False, Me)

            ' The Geral/Path key is consulted only when debug.ini exists in the current working
            ' directory, which CurDir reports and which can differ from the executable's folder.
            If System.IO.File.Exists(CurDir() + "\debug.ini") Then
                Call objINI.VarIni("Geral", "Path", sPath, CurDir() + "\debug.ini", "R")
            End If

            ' The fallback is the current directory with a trailing backslash. Every probe below
            ' appends the file name straight onto sPath, so a Path value from debug.ini must end
            ' with a separator too: "D:\Sis" plus "Cliente.exe" would look for
            ' "D:\SisCliente.exe".
            If sPath = String.Empty Then
                sPath = CurDir() + "\"
            End If

            VersaoLabel.Text = "VERSÃO 2.0 - 01/04/2024"

            ' Clearing first keeps a reload from duplicating lines. Entries appear in this fixed
            ' order, and missing files are skipped without notice. Each line is the display label
            ' run through objSTR.PadR with width 30 and fill '-', followed by DToCT of the file's
            ' last write time.
            With ArquivoListBox.Items
                ArquivoListBox.Items.Clear()

                If System.IO.File.Exists(sPath + "Cliente.exe") Then
                    .Add(objSTR.PadR("ClienNet ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Cliente.exe")))
                End If

                If System.IO.File.Exists(sPath + "Cnvsql.exe") Then
                    .Add(objSTR.PadR("CnvSql ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Cnvsql.exe")))
                End If

                If System.IO.File.Exists(sPath + "cnvtab.exe") Then
                    .Add(objSTR.PadR("CnvTab ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "cnvtab.exe")))
                End If

                If System.IO.File.Exists(sPath + "TorlaFen.exe") Then
                    .Add(objSTR.PadR("TorlaFen ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "TorlaFen.exe")))
                End If

                If System.IO.File.Exists(sPath + "ObdaLin.exe") Then
                    .Add(objSTR.PadR("ObdaLin ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "ObdaLin.exe")))
                End If

                If System.IO.File.Exists(sPath + "ValneVik.exe") Then
                    .Add(objSTR.PadR("ValneVik ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "ValneVik.exe")))
                End If

                If System.IO.File.Exists(sPath + "torneria.dll") Then
                    .Add(objSTR.PadR("Torneria ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "torneria.dll")))
                End If

                If System.IO.File.Exists(sPath + "almevik.dll") Then
                    .Add(objSTR.PadR("Almevik ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "almevik.dll")))
                End If

                If System.IO.File.Exists(sPath + "auxiliares.dll") Then
                    .Add(objSTR.PadR("Auxiliares ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "auxiliares.dll")))
                End If

                If System.IO.File.Exists(sPath + "cad.dll") Then
                    .Add(objSTR.PadR("CAD ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "cad.dll")))
                End If

                If System.IO.File.Exists(sPath + "classdbf.dll") Then
                    .Add(objSTR.PadR("ClassDbf ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "classdbf.dll")))
                End If

                If System.IO.File.Exists(sPath + "ClassNota.dll") Then
                    .Add(objSTR.PadR("ClassNota ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "ClassNota.dll")))
                End If

                If System.IO.File.Exists(sPath + "Conexao.dll") Then
                    .Add(objSTR.PadR("Conexao ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Conexao.dll")))
                End If

                If System.IO.File.Exists(sPath + "CpaAut001.dll") Then
                    .Add(objSTR.PadR("CpaAut001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "CpaAut001.dll")))
                End If

                If System.IO.File.Exists(sPath + "CpaMan001.dll") Then
                    .Add(objSTR.PadR("CpaMan001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "CpaMan001.dll")))
                End If

                If System.IO.File.Exists(sPath + "CpaRec001.dll") Then
                    .Add(objSTR.PadR("CpaRec001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "CpaRec001.dll")))
                End If

                If System.IO.File.Exists(sPath + "crn.dll") Then
                    .Add(objSTR.PadR("CRN ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "crn.dll")))
                End If

                If System.IO.File.Exists(sPath + "Entity.dll") Then
                    .Add(objSTR.PadR("Entity ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Entity.dll")))
                End If

                If System.IO.File.Exists(sPath + "Formbco001.dll") Then
                    .Add(objSTR.PadR("Formbco001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Formbco001.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormBrwCfop.dll") Then
                    .Add(objSTR.PadR("FormBrwCfop ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormBrwCfop.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormCli001.dll") Then
                    .Add(objSTR.PadR("FormCli001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormCli001.dll")))
                End If

                If System.IO.File.Exists(sPath + "Formdep001.dll") Then
                    .Add(objSTR.PadR("FormDep001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Formdep001.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormFabricante.dll") Then
                    .Add(objSTR.PadR("FormFabricante ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormFabricante.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormMal001.dll") Then
                    .Add(objSTR.PadR("FormMal001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormMal001.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormMsg.dll") Then
                    .Add(objSTR.PadR("FormMsg ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormMsg.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormMov001.dll") Then
                    .Add(objSTR.PadR("FormMov001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormMov001.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormPre001.dll") Then
                    .Add(objSTR.PadR("FormPre001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormPre001.dll")))
                End If

                If System.IO.File.Exists(sPath + "FormPro001.dll") Then
                    .Add(objSTR.PadR("FormPro001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormPro001.dll")))
                End If

                If System.IO.File.Exists(sPath + "formtab001.dll") Then
                    .Add(objSTR.PadR("FormTab001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "formtab001.dll")))
                End If

                If System.IO.File.Exists(sPath + "Logs.dll") Then
                    .Add(objSTR.PadR("Logs ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Logs.dll")))
                End If

                If System.IO.File.Exists(sPath + "Lojas.dll") Then
                    .Add(objSTR.PadR("Lojas ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Lojas.dll")))
                End If

                If System.IO.File.Exists(sPath + "OnDados.dll") Then
                    .Add(objSTR.PadR("OnDados ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "OnDados.dll")))
                End If

                If System.IO.File.Exists(sPath + "Padrao_Selecao.dll") Then
                    .Add(objSTR.PadR("Padrao_Selecao ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Padrao_Selecao.dll")))
                End If

                If System.IO.File.Exists(sPath + "Sel001.dll") Then
                    .Add(objSTR.PadR("Sel001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "Sel001.dll")))
                End If

                ' Unlike the other entries, the label here is not the file name, so this line
                ' reads "Cat001" rather than "FormCat001".
                If System.IO.File.Exists(sPath + "FormCat001.dll") Then
                    .Add(objSTR.PadR("Cat001 ", 30, "-"c) + oData.DToCT(System.IO.File.GetLastWriteTime(sPath + "FormCat001.dll")))
                End If
            End With

            ' Focus moves to the list. Index 0 is set only when the list has items, because
            ' setting SelectedIndex to 0 on an empty ListBox throws ArgumentOutOfRangeException.
            Me.ArquivoListBox.Select()
            If Me.ArquivoListBox.Items.Count > 0 Then Me.ArquivoListBox.SelectedIndex = 0

            ' Dados.cfg is always taken from the current directory, not from sPath, so a Path
            ' override in debug.ini does not redirect it. Both keys come from the Contrato
            ' section, read with modes "R" and "RW" respectively.
            Call objINI.VarIni("Contrato", "Loja", sLoja, CurDir() + "\Dados.cfg", "R")
            Call objINI.VarIni("Contrato", "Multiloja", sMultiLoja, CurDir() + "\Dados.cfg", "RW")

            ' Text is appended to whatever CaminhoLabel already holds, so the label's initial text
            ' acts as a prefix, and a second load would append again.
            CaminhoLabel.Text += " Caminho = " + sPathDBF

            ' The store code and multistore parts are added only when non-empty, so the label can
            ' show the path alone.
            If sLoja <> String.Empty Then
                CaminhoLabel.Text += " Código Loja: " + sLoja
            End If

            If sMultiLoja <> String.Empty Then
                CaminhoLabel.Text += " Multiloja: " + sMultiLoja
            End If
        Catch lix_ex As System.IO.FileLoadException
            MessageBox.Show("Arquivo " + lix_ex.FileName + " Não Existe", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormArquivo_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Escape and F9 both call F9Button_Click, so closing has a single path; any other key falls
    ''' through untouched.
    ''' </summary>
    Private Sub FormArquivo_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.Escape
                Call F9Button_Click(sender, New System.EventArgs())
            Case Keys.F9
                Call F9Button_Click(sender, New System.EventArgs())
        End Select
    End Sub

    ''' <summary>
    ''' Marking control characters, letters and digits as handled keeps the list box from acting on
    ''' them, so typing cannot change the selection. Punctuation and symbols are still passed on.
    ''' </summary>
    Private Sub ArquivoListBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ArquivoListBox.KeyPress
        Try
            If Char.IsControl(e.KeyChar) OrElse Char.IsLetter(e.KeyChar) OrElse Char.IsNumber(e.KeyChar) Then
                e.Handled = True 'Não aceita
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
