''' <summary>
''' Lets the user choose an NF-e XML file, either by browsing for it or by typing an access key and
''' getting the file through the option picked with the radio buttons, and leaves the chosen path in
''' the public _sPath when the form closes. F5 runs the download for the selected option
''' (DistNfe.exe from the current directory, ClassNota.Nota or SefazDownLoad) and, on success,
''' chains into F12. F12 finds the file for the key, or takes the path in PesquisaTextBox, then
''' closes through sair(True); F9 closes through sair(False), which empties _sPath. The F5, F9 and
''' F12 handlers disable their button while running and check Enabled first, so a repeated key press
''' or click does nothing while one is in progress.
''' </summary>
Public Class FormDown

    ''' <summary>
    ''' Holds the located XML file once sair(True) closes the form, and is emptied by sair(False);
    ''' while F5 and F12 run it also holds the working folder.
    ''' </summary>
    Public _sPath As New String(String.Empty)

    Private Sub ButtonConfigurar_Click(sender As Object, e As EventArgs) Handles ButtonConfigurar.Click
        Dim frmShow As Auxiliares.FrmShowAlert = Nothing

        Try

            ' Only the RadioButtonKuiper option has a configuration step, so with any other option
            ' the click does nothing.
            If RadioButtonKuiper.Checked Then

                Auxiliares.Auxiliar.IniciaShow(frmShow, "Aguarde, Verificando Configurações !", Me, 0, False) ' Chama o form de espera...

                SefazDownLoad.ConfigurarCertificado(Me, Nothing, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA)

            End If

        Catch ex As Exception

            Auxiliares.Auxiliar.FechaShowAndNull(frmShow)

            ' Shown here, like the other handlers, instead of leaving the click handler.
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            Auxiliares.Auxiliar.FechaShowAndNull(frmShow)

        End Try
    End Sub
    Private Sub F5Button_Click(sender As System.Object, e As System.EventArgs) Handles F5Button.Click

        Dim sAppDistNfe As New String(String.Empty)
        Dim sCertificado As New String(String.Empty)

        Try

            If F5Button.Enabled Then

                F5Button.Enabled = False

                ' Built from the process's current directory, so DistNfe.exe has to be found there
                ' and not necessarily beside this program.
                sAppDistNfe = CurDir() & "\"

                If CalreliaRadioButton.Checked Then

                    sAppDistNfe = sAppDistNfe & "DistNfe.exe"
                    ' Default given before the XML/CERTIFICADO setting is read; the value left
                    ' after the lookup chooses how DistNfe.exe is started.
                    sCertificado = "S"

                    ' Valida Existencia do DistNfe.exe
                    If IO.File.Exists(sAppDistNfe) Then

                        ' Default folder set before the XML/PATH setting is looked up, so it is
                        ' what Configuracao receives.
                        _sPath = CurDir() & "\XML\"

                        Almevik.ProPublicas.Configuracao(Me,
                                                               "XML",
                                                               "PATH",
                                                               _sPath,
                                                               Almevik.ProPublicas.ConfiguracaoEnum.ConexaoSistema,
                                                               "",
                                                               Almevik.ProPublicas.sCodLoja,
                                                               Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA,
                                                               "R")

                        Auxiliares.Publicas.objAUX.AjeitaPath(_sPath, "\")

                        Almevik.ProPublicas.Configuracao(Me,
                                                                   "XML",
                                                                   "CERTIFICADO",
                                                                   sCertificado,
                                                                   Almevik.ProPublicas.ConfiguracaoEnum.ConexaoSistema,
                                                                   "",
                                                                   Almevik.ProPublicas.sCodLoja,
                                                                   Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA,
                                                                   "R")

                        ' "S" runs DistNfe.exe with Entidade.xml, and "N" runs it with the folder
                        ' and the company CNPJ. Any other value, or an empty path, shows the
                        ' missing-configuration warning.
                        If sCertificado = "S" And _sPath <> String.Empty Then
                            ' Style 1 opens the program's window normally with focus, and Wait
                            ' True blocks this handler until the program exits.
                            Shell("""" & sAppDistNfe & """ Entidade.xml", 1, True)
                        ElseIf sCertificado = "N" And _sPath <> String.Empty Then
                            ' The argument is the folder, a pipe, then the CNPJ with its
                            ' punctuation removed, e.g. 11.111.111/1111-11 becomes 11111111111111.
                            Shell("""" & sAppDistNfe & """ " & _sPath & "|" & Auxiliares.Publicas.drEmpresa.Item("NRO_CNPJ").ToString.Trim.Replace(".", "").Replace("/", "").Replace("-", ""), 1, True)
                        Else
                            MessageBox.Show(Me, "Não Existe Configuração Para Comunicação Com a Calrelia!", "Atenção",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning)
                        End If

                    Else
                        MessageBox.Show(Me, "Não Foi Possível Encontrar o Arquivo de Comunicação Com a Calrelia!", "Atenção",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning)
                    End If

                ElseIf MigrateRadioButton.Checked Then

                    ' On success F12 runs at once and looks for key-nfeProc.xml in the configured
                    ' base folder; on failure nothing more happens here.
                    If Not ClassNota.Nota.DownLoadXMLNFe(Me, ClassNota.clsInvoicy.WS._sSecaoCfg, ChaveTextBox.Text.Trim) Then

                    Else
                        Call F12Button_Click(sender, e)
                    End If

                ElseIf RadioButtonKuiper.Checked Then

                    ' The key is cleaned in the box itself, e.g. "1234.5678-9" becomes
                    ' "123456789", so F12 later builds the same file name from it.
                    ChaveTextBox.Text = ChaveTextBox.Text.Replace(".", "").Replace("-", "").Trim

                    If ChaveTextBox.Text <> "" Then

                        ' PesquisaTextBox.Text is passed ByRef, so Visual Basic copies sFileXML
                        ' back into the box when the function returns; the box ends up with the
                        ' downloaded file's path, or "" when nothing was set.
                        If Not DownLoadXMLNFeKuiper(ChaveTextBox.Text, PesquisaTextBox.Text) Then

                        Else

                            ' With the key cleared, the F12 call below takes its no-key branch and
                            ' opens the file now in PesquisaTextBox, provided it exists.
                            ChaveTextBox.Text = ""

                            Call F12Button_Click(sender, e)

                        End If

                    Else

                        MessageBox.Show(Me, "Informe a Chave da NFe !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                Else

                    MessageBox.Show(Me, "Em Desenvolvimento!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

                ' Reached only when nothing threw; the Catch below re-enables the button
                ' otherwise.
                F5Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F5Button.Enabled = True
        End Try
    End Sub
    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try

            If F9Button.Enabled Then
                F9Button.Enabled = False
                ' False makes sair empty _sPath before closing, so no file is returned.
                sair(False)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Restores the button in case the form is still open, for example after an error.
            F9Button.Enabled = True
        End Try
    End Sub
    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click

        Dim sMsg As New String(String.Empty)
        Dim sNome As New String(String.Empty)

        Try

            If F12Button.Enabled Then

                F12Button.Enabled = False

                ' With a key, the file is searched for according to the selected option; without
                ' one, only the path typed or browsed into PesquisaTextBox is accepted.
                If ChaveTextBox.Text.Trim <> String.Empty Then

                    _sPath = CurDir() & "\XML\"

                    Almevik.ProPublicas.Configuracao(Me,
                                              "XML",
                                              "PATH",
                                              _sPath,
                                              Almevik.ProPublicas.ConfiguracaoEnum.ConexaoSistema,
                                              "",
                                              Almevik.ProPublicas.sCodLoja,
                                              Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA,
                                              "R")

                    Auxiliares.Publicas.objAUX.AjeitaPath(_sPath, "\")

                    ' Only the base folder is created here. The Calrelia subfolders are appended
                    ' afterwards.
                    If Not IO.Directory.Exists(_sPath) Then

                        IO.Directory.CreateDirectory(_sPath)

                    End If

                    ' The expected file name is the cleaned key plus a suffix, e.g. "1234.5678-9"
                    ' gives "123456789-nfeProc.xml".
                    sNome = ChaveTextBox.Text.Trim.Replace(".", "").Replace("-", "") & "-nfeProc.xml"

                    If CalreliaRadioButton.Checked Then

                        ' The first four characters of DToS(DTA_FATURAMENTO) and then the next two
                        ' become two subfolder levels; for a value "ABCDEFGH" the path gains
                        ' "ABCD\EF\".
                        _sPath += Auxiliares.Publicas.objDATA.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")).Substring(0, 4) & "\"
                        _sPath += Auxiliares.Publicas.objDATA.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")).Substring(4, 2) & "\"

                        If IO.File.Exists(_sPath & sNome) Then
                            _sPath &= sNome
                            sair(True)
                        Else
                            ' Fallback when the exact name is absent: any file in that folder
                            ' whose full path contains the cleaned key. The loop never stops
                            ' early, so the last match in GetFiles order wins.
                            Dim Arquivos() As String
                            Arquivos = IO.Directory.GetFiles(_sPath)
                            sNome = String.Empty
                            For X As Integer = 0 To Arquivos.Length - 1
                                If Arquivos(X).IndexOf(ChaveTextBox.Text.Trim.Replace(".", "").Replace("-", "")) >= 0 Then
                                    sNome = Arquivos(X)
                                End If
                            Next
                            If sNome <> String.Empty Then
                                _sPath = sNome
                                sair(True)
                            Else
                                sMsg = "Arquivo XML Não Encontrado!"
                            End If
                        End If
                    ElseIf MigrateRadioButton.Checked Then
                        ' Migrate looks only for the exact name in the base folder, without the
                        ' subfolders Calrelia uses.
                        sNome = IO.Path.Combine(_sPath, sNome)
                        If IO.File.Exists(sNome) Then
                            _sPath = sNome
                            sair(True)
                        Else
                            sMsg = "Arquivo XML Não Encontrado!"
                        End If
                    ElseIf RadioButtonKuiper.Checked Then

                        ' Reached only when F12 is used directly while the key is still filled in;
                        ' it relies on the download having left the XML path in PesquisaTextBox.
                        If PesquisaTextBox.Text.Trim = "" OrElse Not IO.File.Exists(PesquisaTextBox.Text.Trim) Then

                            sMsg = "DownLoad não Efetuado, ou " & vbCrLf & "Arquivo XML não Localizado !"

                        Else

                            _sPath = PesquisaTextBox.Text.Trim

                            sair(True)

                        End If
                    Else
                        sMsg = "Em Desenvolvimento!"
                    End If
                Else
                    ' No key: the path in PesquisaTextBox has to be non-empty and name an existing
                    ' file.
                    If PesquisaTextBox.Text.Trim <> String.Empty Then
                        If IO.File.Exists(PesquisaTextBox.Text.Trim) Then
                            _sPath = PesquisaTextBox.Text.Trim
                            sair(True)
                        Else
                            sMsg = "Por Favor Selecione um Arquivo Válido!"
                        End If
                    Else
                        sMsg = "Necessário Informar Dados!"
                    End If
                End If
                ' sMsg stays empty on every branch that found a file, because those branches have
                ' already closed the form.
                If sMsg <> String.Empty Then

                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F12Button.Enabled = True
        End Try
    End Sub
    Private Sub PesquisaButton_Click(sender As System.Object, e As System.EventArgs) Handles PesquisaButton.Click
        Dim Result As DialogResult = Nothing
        Dim sExtensao As New String(String.Empty)
        Try

            ' Only files whose extension is xml in any letter case are accepted, e.g. "nota.XML"
            ' gives ".XML", then "XML", and passes; "nota.txt" gives "TXT", is rejected, and the
            ' box is left unchanged.
            sExtensao = "xml"

            OpenFileDialog1.AddExtension = False
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Multiselect = False

            Result = OpenFileDialog1.ShowDialog()

            If sExtensao <> String.Empty Then

                If Result <> DialogResult.Cancel Then
                    If Trim(sExtensao.ToUpper) <> Trim(IO.Path.GetExtension(OpenFileDialog1.FileName.ToUpper)).Replace(".", "") Then
                        MessageBox.Show("Arquivo " & sExtensao & " Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                End If

            End If

            ' On Cancel the FileName from an earlier choice is ignored, so PesquisaTextBox keeps
            ' its text.
            If OpenFileDialog1.FileName <> String.Empty Then
                If Result <> DialogResult.Cancel Then
                    PesquisaTextBox.Text = OpenFileDialog1.FileName
                    F12Button.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PesquisaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub RadioButton_Click(sender As System.Object, e As System.EventArgs) Handles RadioButtonKuiper.Click, CalreliaRadioButton.Click, MigrateRadioButton.Click, NenhumRadioButton.Click
        Try
            ' NenhumRadioButton turns off key entry, which leaves only a browsed path;
            ' configuration is offered only for RadioButtonKuiper.
            ChaveTextBox.Enabled = Not (NenhumRadioButton.Checked)
            ButtonConfigurar.Enabled = RadioButtonKuiper.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns what SefazDownLoad.DownLoadXMLNFeWelsarel returns. Any exception becomes False plus
    ''' a message, so F5 never sees it, and sFileXML is cleared first so a failed call hands back
    ''' "".
    ''' </summary>
    Private Function DownLoadXMLNFeKuiper(Chave As String, ByRef sFileXML As String) As Boolean

        Dim frmShow As New Auxiliares.FrmShowAlert
        DownLoadXMLNFeKuiper = False

        Try

            Auxiliares.Auxiliar.IniciaShow(frmShow, "Aguarde, Comunicando com a SEFAZ !", Me, 0, False) ' Chama o form de espera...

            sFileXML = ""

            ' The company's UF is turned into a code through BuscaCodUf before it is sent with the
            ' key and the company CNPJ.
            Dim Uf As String = ClassNota.Nota.BuscaCodUf(Auxiliares.Publicas.drEmpresa.Item("UF").ToString, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA)

            DownLoadXMLNFeKuiper = SefazDownLoad.DownLoadXMLNFeWelsarel(frmShow, Chave, Auxiliares.Publicas.drEmpresa.Item("NRO_CNPJ").ToString, Uf, sFileXML, Auxiliares.Auxiliar.TipoConexao.ConnSISTEMA)

            ' The wait form is closed here on success and in the Catch on failure.
            Auxiliares.Auxiliar.FechaShowAndNull(frmShow)

        Catch ex As Exception

            DownLoadXMLNFeKuiper = False

            Auxiliares.Auxiliar.FechaShowAndNull(frmShow)

            MessageBox.Show(Me, "DownLoadXMLNFeKuiper: " & vbCrLf & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Function
    Private Sub FormDown_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Starts with no download option and focus on the browse button; ButtonConfigurar is
            ' disabled to match that selection.
            NenhumRadioButton.Checked = True
            ButtonConfigurar.Enabled = False
            PesquisaButton.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDown_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub sair(bF12 As Boolean)
        Try
            ' Only F12's success paths pass True. F9 passes False, so the form closes with _sPath
            ' empty.
            If Not bF12 Then
                _sPath = String.Empty
            End If

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Enter_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ChaveTextBox.KeyPress, PesquisaTextBox.KeyPress
        Try
            If e.KeyChar = ChrW(Keys.Enter) Then
                ' Uses sender.name without a cast, so the control's name picks the step: Enter
                ' moves focus from the key box to the path box, then to the browse button.
                Select Case sender.name
                    Case Is = "ChaveTextBox"
                        PesquisaTextBox.Select()
                    Case Is = "PesquisaTextBox"
                        PesquisaButton.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormDown_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F5
                    ' Each function key goes through the same handler as its button, including
                    ' that handler's Enabled check.
                    Call F5Button_Click(sender, New System.EventArgs())
                Case Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs())
                Case Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs())
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDown_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Campos_Validated(sender As System.Object, e As System.EventArgs) Handles ChaveTextBox.Validated, PesquisaTextBox.Validated
        Try
            Select Case sender.name
                Case Is = "ChaveTextBox"
                    ' Typing a key empties and locks the manual path, so F12 works from the key
                    ' alone.
                    If sender.text.trim <> String.Empty Then
                        PesquisaTextBox.Text = String.Empty
                        PesquisaTextBox.Enabled = False
                        PesquisaButton.Enabled = False
                    Else
                        ' Focus moves to the path box only when it was locked before, that is,
                        ' when the key has just been erased.
                        Dim bAux As Boolean = PesquisaTextBox.Enabled
                        PesquisaTextBox.Enabled = True
                        PesquisaButton.Enabled = True
                        PesquisaTextBox.Text = String.Empty
                        If Not bAux Then PesquisaTextBox.Select()
                    End If
                Case Is = "PesquisaTextBox"
                    If sender.text.trim <> String.Empty Then
                        F12Button.Select()
                    End If
                    ' Applies the same enabling rules as RadioButton_Click after the path box
                    ' loses focus.
                    ChaveTextBox.Enabled = Not (NenhumRadioButton.Checked)
                    ButtonConfigurar.Enabled = RadioButtonKuiper.Checked
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
