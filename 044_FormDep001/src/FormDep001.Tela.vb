' FormDep001 is a form for maintaining a customer's dependents. It loads one dependent record into
' the screen controls, clears them, steps through a table of dependents, and prints a fixed-width
' text report of their purchases. Load picks a mode from shared state (sCodDep, bTipo, bCadastro,
' sModo, bLimite and the company row flag FLG_CODIGO_DEPENDENTE) and fills the screen through
' Preenche from objtable, while Proximo does the same from _dtDep. Preenche expects Flag_Bloqueio
' as the single letter A, B or E, so Load turns the text labels into those letters first.
' Lertabela takes a snapshot of the fields at the end of Load, and Lertela builds the same kind of
' string from the current screen.
Partial Friend Class FormDep001
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Asks for a date range, queries the purchases of dependents of client sCodCli, and writes
    ''' them as a fixed-width text file named per user in the current directory. It then hands that
    ''' file to SReport.EnvImp for printing; errors are shown in a message box instead of being
    ''' thrown.
    ''' </summary>
    Private Function Dep002() As Boolean
        Dim dt As New DataTable
        Dim FDatas As New TorneRia.Formdat001
        Dim sCampo As String = New String("")
        Dim sArquivoDir As String = New String("")
        Dim sLinha As String = New String("")
        Dim oArquivo As IO.FileStream = Nothing

        Try
            ' Example: a user code of "01 " is trimmed, which gives <current dir>\DEP00201.TXT.
            sArquivoDir = CurDir() & "\DEP002" & Trim(Almevik.ProPublicas.sUser) & ".TXT"
            ' The dialog is modal, so bF9 and the two date boxes are read only after the user
            ' closes it.
            FDatas.ShowDialog()

            ' With bF9 False, this SQL fragment is added to the query text and limits the sales to
            ' the typed range, including both ends (>= and <=). With bF9 True, there is no filter
            ' and no date parameters, so every date is included. The parameter names here must
            ' match the ones added below.
            If FDatas.bF9 = False Then
                sCampo = " AND DTA_HRA_VENDA >= @DTAHRAVENDA1  AND DTA_HRA_VENDA <= @DTAHRAVENDA2"
            Else
                sCampo = String.Empty
            End If


            ' The wait alert is modeless and owned by this form. The Refresh calls paint it before
            ' the blocking query runs, and FechaShow in Finally removes it on success or error.
            oMsg = New Auxiliares.FrmShowAlert

            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()


            oComando.CommandText = TorneRia.ComandoTxt.Dep002(sCampo)

            With oComando.Parameters
                ' oComando is a form-level command that other methods also use, so parameters left
                ' from an earlier query must be removed before binding.
                .Clear()
                .AddWithValue("@CODCLIENTE", Trim(sCodCli))

                If FDatas.bF9 = False Then
                    .AddWithValue("@DTAHRAVENDA1", oData.CToS(FDatas.InicioMaskedTextBox.Text))
                    .AddWithValue("@DTAHRAVENDA2", oData.CToS(FDatas.FinalMaskedTextBox.Text))
                End If

            End With

            ' If the read fails or returns no rows, nothing is written and no message is shown.
            If oAdo.GenericReadSql(dt, oComando, "Compras") Then
                If dt.Rows.Count > 0 Then
                    oFile.CriarArquivo(sArquivoDir, oArquivo)

                    Dim sCab As String = String.Empty
                    ' One counter per status: iQtdImp for "A", iQtdBlo for "B", iQtdIna for "E".
                    ' Rows with any other flag are listed but not counted.
                    Dim iQtdImp, iQtdBlo, iQtdIna As Integer

                    iQtdImp = 0
                    iQtdBlo = 0
                    iQtdIna = 0

                    ' The first header line uses the company's trade name, or a fixed name when no
                    ' company row is loaded. Every header line carries the "CAB=" prefix; detail
                    ' and total lines do not.
                    If Not Auxiliares.Publicas.drEmpresa Is Nothing Then
                        sCab = sCab & "CAB=" & Trim(Auxiliares.Publicas.drEmpresa("DSC_FANTASIA").ToString) & vbNewLine
                    Else
                        sCab = sCab & "CAB=" & "APOTHEKE" & vbNewLine
                    End If
                    sCab = sCab & "CAB=" & "Relatório dos Dependentes       DEP002      Data da Geração " & DateTime.Now & vbNewLine
                    sCab = sCab & "CAB=" & "_______________________________________________________________________________" & vbNewLine
                    sCab = sCab & "CAB=" & "Código          Nome                           Status    Ult.Compra vlr.Compras" & vbNewLine

                    ' One line per row: code padded to 15, name to 30, status left-padded to 9,
                    ' then the date and the value left-padded to 10. Each field but the last is
                    ' followed by a space. Example: code "12" becomes "12" plus 13 spaces, then
                    ' the separator, 16 characters in all.
                    For i As Integer = 0 To dt.Rows.Count - 1
                        With dt.Rows.Item(i)
                            '--------------------- Tratamento campo codigo
                            sCab = sCab & Auxiliares.Publicas.objSTR.PadR(CStr(.Item("COD_DEPENDENTE")), 15, " ") & " "
                            '--------------------- Tratamento campo nome
                            sCab = sCab & Auxiliares.Publicas.objSTR.PadR(CStr(.Item("NOME_CONSUMIDOR")), 30, " ") & " "
                            '---------------------Tratamento campo status
                            If .Item("FLAG_BLOQUEIO").ToString = "A" Then
                                sCab = sCab & Auxiliares.Publicas.objSTR.PadL(("ATIVO"), 9, " ") & " "
                                iQtdImp = iQtdImp + 1
                            ElseIf .Item("FLAG_BLOQUEIO").ToString = "B" Then
                                sCab = sCab & Auxiliares.Publicas.objSTR.PadL(("BLOQUEADO"), 9, " ") & " "
                                iQtdBlo = iQtdBlo + 1
                            ElseIf .Item("FLAG_BLOQUEIO").ToString = "E" Then
                                sCab = sCab & Auxiliares.Publicas.objSTR.PadL(("INATIVO"), 9, " ") & " "
                                iQtdIna = iQtdIna + 1
                            Else
                                ' Ten spaces equal the 9-wide status plus its separator, so the
                                ' date and value columns stay aligned for rows with an unknown
                                ' flag.
                                sCab = sCab & Space(10)
                            End If

                            '--------------------- Tratamento campo ultima compra
                            If .Item("DTA_ULT_COMPRA") IsNot DBNull.Value Then
                                sCab = sCab & oData.DToC(.Item("DTA_ULT_COMPRA")) & " "
                            Else
                                ' The placeholder is 11 characters, standing in for the date
                                ' together with its trailing space.
                                sCab = sCab & "  /  /     "
                            End If
                            '---------------------Tratamento campo valor
                            sCab = sCab & Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(CStr(.Item("VLR_COMPRA")), 2), 10, " ") & vbNewLine

                        End With
                    Next

                    sCab = sCab & vbNewLine
                    sCab = sCab & vbNewLine

                    ' A total line appears only for a status that occurred. Example: 3 active and
                    ' 0 blocked rows give just "Total de Ativo 3".
                    If iQtdImp > 0 Then
                        sCab = sCab & "Total de Ativo " & iQtdImp & vbNewLine
                    End If
                    If iQtdBlo > 0 Then
                        sCab = sCab & "Total de Bloqueado " & iQtdBlo & vbNewLine
                    End If
                    If iQtdIna > 0 Then
                        sCab = sCab & "Total de Inativo " & iQtdIna & vbNewLine
                    End If

                    ' sCab always holds at least the header here. The stream is closed before
                    ' EnvImp so the file's content is on disk when it is handed over.
                    If sCab <> String.Empty Then


                        oFile.AddText(oArquivo, sCab)
                        oArquivo.Close()

                        Auxiliares.SReport.EnvImp("Relatório Gerado Com Sucesso !", "DEP001", sArquivoDir, Me)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Dep002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error, so the alert never stays open. The stream is closed
            ' here as well, for the case where an exception came before the close above.
            Auxiliares.Auxiliar.FechaShow(oMsg)
            If oArquivo IsNot Nothing Then oArquivo.Close()
        End Try
    End Function
    ''' <summary>
    ''' While both bSaiBoolean and bTipo are True, every close attempt is cancelled except the
    ''' f9Button path. That path clears the flag and calls Close again; the re-raised event then
    ''' falls into the Else branch with a different sender and is not cancelled, so the form closes.
    ''' With bTipo False, f9Button takes the same route, and any other close goes through unchanged.
    ''' </summary>
    Private Sub FormDep001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If bSaiBoolean = True AndAlso Me.bTipo Then
                If sender IsNot f9Button Then
                    e.Cancel = True
                Else
                    e.Cancel = True
                    Me.bSaiBoolean = False
                    Me.Close()
                End If
            Else
                If sender Is f9Button AndAlso Not Me.bTipo Then
                    e.Cancel = True
                    Me.bSaiBoolean = False
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormDep001_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the mode: show an existing dependent (read-only unless bTipo), search text passed in
    ''' sCodDep, new record (bCadastro), WRITE editing, or view-only. Finally always takes the
    ''' Lertabela snapshot, even after Exit Sub or an error.
    ''' </summary>
    Private Sub FormDep001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sPathArq As String = String.Empty
        Dim dt As New DataTable

        Try
            sTempCod = String.Empty

            If IO.File.Exists(CurDir() & "\debug.ini") Then
                Auxiliares.Publicas.objINI.VarIni("Geral", "Path", sPathArq, CurDir() & "\debug.ini", "R")
            End If
            If sPathArq = String.Empty Then
                sPathArq = CurDir()
            End If

            oAdo = New Conexao.ADOSeven.GenericSql

            TorneRia.Diversos.FillCombo(Me.ufComboBox, "UF")
            ' A blank item is added after each fill so that an empty choice, as Limpaform sets, is
            ' available in every combo.
            Me.ufComboBox.Items.Add(String.Empty)
            TorneRia.Diversos.FillCombo(Me.setorComboBox, "SETOR")
            Me.setorComboBox.Items.Add(String.Empty)
            TorneRia.Diversos.FillCombo(Me.grupoComboBox, "GRUPO")
            Me.grupoComboBox.Items.Add(String.Empty)

            Me.limiteMaskEdit.Enabled = bLimite

            If sCodDep <> String.Empty AndAlso sCodDep <> "" Then
                ' In the False branch, the first row of objtable is shown as the dependent. In the
                ' True branch, sCodDep is treated as search text: digits go to the code field,
                ' anything else to the name field.
                If Not checkDepCode(sCodDep) Then
                    HabilitaDesabilita(True)
                    If objtable.Rows.Count > 0 Then
                        ' The source returns the status as the words Bloqueado, Ativo or Excluído.
                        ' They are rewritten to B, A and E because Preenche only recognises the
                        ' letters.
                        If objtable.Rows(0)("Flag_Bloqueio") IsNot DBNull.Value Then
                            If objtable.Rows(0)("Flag_Bloqueio") = "Bloqueado" Then
                                objtable.Rows(0)("Flag_Bloqueio") = "B"
                            ElseIf objtable.Rows(0)("Flag_Bloqueio") = "Ativo" Then
                                objtable.Rows(0)("Flag_Bloqueio") = "A"
                            ElseIf objtable.Rows(0)("Flag_Bloqueio") = "Excluído" Then
                                objtable.Rows(0)("Flag_Bloqueio") = "E"
                            End If
                        End If
                        drPesquisar = objtable.Rows(0)
                        Preenche(drPesquisar)

                        Me.codigoMaskEdit.Enabled = False
                        ' The snapshot is taken right after filling. Exit Sub below still runs
                        ' Finally, so Lertabela runs a second time on the same values.
                        Lertabela()
                        ' When bTipo is False, every action button is disabled, leaving the record
                        ' view-only.
                        If Not bTipo Then
                            f3Button.Enabled = False
                            f4Button.Enabled = False
                            cancButton.Enabled = False
                            redoButton.Enabled = False
                            delButton.Enabled = False
                            f8Button.Enabled = False
                            f7Button.Enabled = False
                            f9Button.Enabled = False
                        End If
                        Me.limiteMaskEdit.Enabled = False

                        Exit Sub
                    Else
                        If Auxiliares.Publicas.objAUX.TestNumero(sCodDep) Then
                            codigoMaskEdit.Text = sCodDep
                        Else
                            nomeTextBox.Text = sCodDep
                        End If
                    End If
                Else
                    bCadastro = True
                    HabilitaDesabilita(True)
                End If
            End If

            ' When bTipo is False, Load always continues in new-record mode, whatever the branch
            ' above did.
            If Not bTipo Then
                bCadastro = True
                If Auxiliares.Publicas.objAUX.TestNumero(sCodDep) Then
                    codigoMaskEdit.Text = sCodDep
                    nomeTextBox.Focus()
                Else
                    ' A company flag of "U" means the user types the dependent code. Otherwise
                    ' CdepCodMax puts the next code in sCodMax, and the code field and f8Button
                    ' are locked.
                    If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE").ToString = "U" Then
                        codigoMaskEdit.Enabled = True
                        codigoMaskEdit.Focus()
                    Else
                        CdepCodMax(sCodMax)
                        codigoMaskEdit.Text = sCodMax
                        codigoMaskEdit.Enabled = False
                        nomeTextBox.Focus()
                        f8Button.Enabled = False
                    End If
                    nomeTextBox.Text = sCodDep
                    nomeTextBox.Focus()
                End If
            End If
            If Not bCadastro Then
                ' In WRITE mode, SelecionaDep(False) reloads objtable; the first row is taken as
                ' the only record.
                If sModo = "WRITE" Then
                    HabilitaDesabilita(True)
                    Me.limiteMaskEdit.Enabled = bLimite
                    ' The same limit permission is copied to Formdep002's bLimite so that form
                    ' follows this one.
                    Formdep002.bLimite = bLimite

                    SelecionaDep(False)
                    '**Haverá sempre um único registro de dependente**
                    If objtable.Rows.Count > 0 Then
                        If objtable.Rows(0)("Flag_Bloqueio") IsNot DBNull.Value Then
                            If objtable.Rows(0)("Flag_Bloqueio") = "Bloqueado" Then
                                objtable.Rows(0)("Flag_Bloqueio") = "B"
                            ElseIf objtable.Rows(0)("Flag_Bloqueio") = "Ativo" Then
                                objtable.Rows(0)("Flag_Bloqueio") = "A"
                            ElseIf objtable.Rows(0)("Flag_Bloqueio") = "Excluído" Then
                                objtable.Rows(0)("Flag_Bloqueio") = "E"
                            End If
                        End If
                        drPesquisar = objtable.Rows(0)
                        Preenche(drPesquisar)
                    Else
                        ' No row found: the screen becomes a blank new record with a zero limit,
                        ' and the code is chosen by the company flag as above.
                        limiteMaskEdit.Text = "0,00"
                        If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE").ToString = "U" Then
                            codigoMaskEdit.Enabled = True
                            codigoMaskEdit.Focus()
                        Else
                            CdepCodMax(sCodMax)
                            codigoMaskEdit.Text = sCodMax
                            codigoMaskEdit.Enabled = False
                            nomeTextBox.Focus()
                        End If
                        f8Button.Enabled = False
                    End If
                Else
                    HabilitaDesabilita(False)
                    ' In view mode the buttons are disabled and only the limit text is
                    ' reformatted.
                    oFuncao.Valor(Nothing, Me.limiteMaskEdit.Text, 3, 2)
                End If
            Else
                ' New-record mode with no record loaded: set up the code field by the company flag
                ' and zero the limit.
                If drPesquisar Is Nothing Then
                    If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE").ToString = "U" Then
                        Me.codigoMaskEdit.Enabled = True
                        codigoMaskEdit.Focus()
                    Else
                        CdepCodMax(sCodMax)
                        codigoMaskEdit.Text = sCodMax
                        codigoMaskEdit.Enabled = False
                        nomeTextBox.Focus()
                        f8Button.Enabled = False
                    End If
                    limiteMaskEdit.Text = "0,00"
                End If
                limiteMaskEdit.Enabled = bTipo
                f8Button.Enabled = bTipo

                ' This assignment overrides the bTipo-based one two lines above, so bLimite alone
                ' decides whether the limit field is editable.
                Me.limiteMaskEdit.Enabled = bLimite
                Formdep002.bLimite = bLimite
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDep_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Lertabela()
        End Try
    End Sub

    Private Sub FormDep001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The timer starts only once the form is visible.
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Toggles the five edit buttons together; f7Button, f8Button and f9Button are left as they
    ''' are.
    ''' </summary>
    Private Sub HabilitaDesabilita(ByVal paramBoolean As Boolean)
        f3Button.Enabled = paramBoolean
        f4Button.Enabled = paramBoolean
        delButton.Enabled = paramBoolean
        cancButton.Enabled = paramBoolean
        redoButton.Enabled = paramBoolean
    End Sub
    Private Sub Imprime()
        Dim cls As New Auxiliares.SMessages
        Dim Msg As DialogResult = New DialogResult

        Try
            ' The dialog maps "Dependentes" to OK, which runs Dep001, and "Compras" to No, which
            ' runs Dep002. Any other result does nothing.
            Msg = cls.SvMsgBox("Relatório", "Selecione Relatório :", MessageBoxIcon.Information, "OK;No;", "Dependentes;Compras;", Me)
            Select Case Msg
                Case DialogResult.OK : Dep001()
                Case DialogResult.No : Dep002()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Imprime", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Lertela()
        ' Builds sTela from the same controls in the same order as Lertabela builds sTabela, so
        ' the two strings match when nothing shown changed between the calls.
        sTela = codigoMaskEdit.Text + nomeTextBox.Text + limiteMaskEdit.Text + situacaoTextBox.Text _
            + cidadeTextBox.Text + ufComboBox.Text + dataMaskEdit.Text + AdmissaoMaskEdit.Text + CStr(BloqueadoCheckBox.Checked) + endTextBox.Text + nroImovelTextBox.Text _
            + bairroTextBox.Text + complTextBox.Text + cepTextBox.Text + foneTextBox.Text + grupoComboBox.Text _
            + setorComboBox.Text + cpfCnpjTextbox.Text + CStr(MilhagenCheckBox.Checked)
        ' The sex suffix is "F" or "M"; with neither option checked, nothing is appended.
        If FemininoRadioButton.Checked Then
            sTela += "F"
        ElseIf MasculinoRadioButton.Checked Then
            sTela += "M"
        End If
    End Sub
    Private Sub Lertabela()
        sTabela = codigoMaskEdit.Text + nomeTextBox.Text + limiteMaskEdit.Text + situacaoTextBox.Text _
            + cidadeTextBox.Text + ufComboBox.Text + dataMaskEdit.Text + AdmissaoMaskEdit.Text + CStr(BloqueadoCheckBox.Checked) + endTextBox.Text + nroImovelTextBox.Text _
            + bairroTextBox.Text + complTextBox.Text + cepTextBox.Text + foneTextBox.Text + grupoComboBox.Text _
            + setorComboBox.Text + cpfCnpjTextbox.Text + CStr(MilhagenCheckBox.Checked)
        If FemininoRadioButton.Checked Then
            sTabela += "F"
        ElseIf MasculinoRadioButton.Checked Then
            sTabela += "M"
        End If
    End Sub
    ''' <summary>
    ''' Resets the screen for a new entry. Clearing drPesquisar means later code sees no loaded
    ''' record.
    ''' </summary>
    Private Sub Limpaform()
        codigoMaskEdit.Text = String.Empty
        nomeTextBox.Text = String.Empty
        debitoValorLabel.Text = "0,00"
        saldoValorLabel.Text = "0,00"
        cidadeTextBox.Text = String.Empty
        dataMaskEdit.Text = String.Empty
        endTextBox.Text = String.Empty
        nroImovelTextBox.Text = String.Empty
        bairroTextBox.Text = String.Empty
        complTextBox.Text = String.Empty
        cepTextBox.Text = String.Empty
        foneTextBox.Text = String.Empty
        cpfCnpjTextbox.Text = String.Empty
        situacaoTextBox.Text = String.Empty
        ' The limit is reset only when its field is enabled, so a locked limit keeps its value.
        If limiteMaskEdit.Enabled Then limiteMaskEdit.Text = "0,00"
        BloqueadoCheckBox.Checked = False
        situLabel.Text = String.Empty
        grupoComboBox.Text = String.Empty
        setorComboBox.Text = String.Empty
        MilhagenCheckBox.Checked = False
        ufComboBox.Text = String.Empty
        AdmissaoMaskEdit.Text = String.Empty
        MasculinoRadioButton.Checked = False
        FemininoRadioButton.Checked = False
        Me.drPesquisar = Nothing
    End Sub
    ''' <summary>
    ''' Copies one dependent row into the controls, sets the status label and buttons from
    ''' Flag_bloqueio, and shows debt and balance from TorneRia.Juros. An exception stops the fill
    ''' at that point and shows a message, so some fields can keep their previous values.
    ''' </summary>
    Private Sub Preenche(ByVal completa As DataRow)
        Dim xLim As Decimal = 0
        Dim xSld As Decimal = 0

        Try
            With completa

                codigoMaskEdit.Text = Trim(.Item("cod_dependente").ToString)
                ' Both tests are the same, because "" equals String.Empty. A loaded code is
                ' locked.
                If codigoMaskEdit.Text <> "" OrElse codigoMaskEdit.Text <> String.Empty Then
                    codigoMaskEdit.Enabled = False
                End If

                nomeTextBox.Text = Trim(.Item("nome_consumidor").ToString)
                limiteMaskEdit.Text = .Item("vlr_limite").ToString
                oFuncao.Valor(Nothing, limiteMaskEdit.Text, 8, 2)
                ' A null observation becomes an empty string; the other text fields rely on
                ' ToString, which gives "" for DBNull.
                situacaoTextBox.Text = IIf(.Item("observacao") Is DBNull.Value, "", .Item("observacao").ToString)
                cidadeTextBox.Text = .Item("municipio").ToString
                If .Item("dta_generica") IsNot DBNull.Value Then
                    dataMaskEdit.Text = oData.DToC(.Item("dta_generica"))
                Else
                    dataMaskEdit.Text = String.Empty
                End If
                If .Item("DTA_ADMISSAO") IsNot DBNull.Value Then
                    AdmissaoMaskEdit.Text = oData.DToC(.Item("DTA_ADMISSAO"))
                Else
                    AdmissaoMaskEdit.Text = String.Empty
                End If
                endTextBox.Text = .Item("nome_logradouro").ToString
                nroImovelTextBox.Text = .Item("nro_imovel").ToString
                bairroTextBox.Text = .Item("bairro").ToString
                complTextBox.Text = .Item("compl_logr").ToString
                cepTextBox.Text = .Item("nro_cep").ToString
                foneTextBox.Text = .Item("nro_fone").ToString
                cpfCnpjTextbox.Text = .Item("cpf").ToString
                ufComboBox.Text = .Item("DSC_UF").ToString
                setorComboBox.Text = .Item("DSC_SETOR").ToString
                grupoComboBox.Text = .Item("DSC_GRUPO").ToString
                ' A null status runs RedoButton_Click directly, with a dummy sender and no event
                ' args. Values other than null, A, E or B leave the label and buttons unchanged.
                If .Item("Flag_bloqueio") Is DBNull.Value Then
                    RedoButton_Click(New Object, Nothing)
                ElseIf .Item("Flag_bloqueio") = "A" Then
                    situLabel.Text = "ATIVO"
                    redoButton.Enabled = False
                    delButton.Enabled = True
                    LimpezaButton.Enabled = False
                ' Only excluded records enable redoButton and LimpezaButton; only A and B enable
                ' delButton.
                ElseIf .Item("Flag_bloqueio") = "E" Then
                    situLabel.Text = "EXCLUÍDO"
                    redoButton.Enabled = True
                    delButton.Enabled = False
                    LimpezaButton.Enabled = True
                ' Blocked records also check BloqueadoCheckBox and colour it red; the colour is
                ' not reset here for other statuses.
                ElseIf .Item("Flag_bloqueio") = "B" Then
                    situLabel.Text = "BLOQUEADO"
                    redoButton.Enabled = False
                    delButton.Enabled = True
                    BloqueadoCheckBox.Checked = True
                    BloqueadoCheckBox.ForeColor = Color.Red
                    LimpezaButton.Enabled = False
                End If

                If bMilha Then
                    ' Trace: "S" checks the box; any other non-null value unchecks it; null falls
                    ' into the OrElse, where DBNull gives "" and not "N", so the box keeps its
                    ' current state.
                    If .Item("FLAG_MILHAGEM") IsNot DBNull.Value AndAlso .Item("FLAG_MILHAGEM").ToString = "S" Then
                        MilhagenCheckBox.Checked = True
                    ElseIf .Item("FLAG_MILHAGEM") IsNot DBNull.Value OrElse .Item("FLAG_MILHAGEM").ToString = "N" Then
                        MilhagenCheckBox.Checked = False
                    End If
                Else
                    MilhagenCheckBox.Enabled = False
                End If

                If .Item("FLAG_SEXO").ToString = "F" Then
                    FemininoRadioButton.Checked = True
                    MasculinoRadioButton.Checked = False
                ElseIf .Item("FLAG_SEXO").ToString = "M" Then
                    MasculinoRadioButton.Checked = True
                    FemininoRadioButton.Checked = False
                Else
                    MasculinoRadioButton.Checked = False
                    FemininoRadioButton.Checked = False
                End If

                ' A null vlr_limite gives CDec(""), which throws, so the debt and balance labels
                ' are not updated.
                Call TorneRia.Juros.GetDebitoSaldoDependente(sCodCli, Trim(.Item("cod_consumidor").ToString), CDec(.Item("vlr_limite").ToString), xSld, xLim, Conexao.GenericCommand.GenericConnection)
                ' xSld fills the debt label and xLim the balance label; each is then reformatted
                ' by oFuncao.Valor.
                debitoValorLabel.Text = xSld
                oFuncao.Valor(Nothing, debitoValorLabel.Text, 8, 2)

                saldoValorLabel.Text = xLim
                oFuncao.Valor(Nothing, saldoValorLabel.Text, 8, 2)

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Moves _iDep one row forward or back in _dtDep and shows that row. At either end it does
    ''' nothing.
    ''' </summary>
    Private Sub Proximo(ByVal bFrente As Boolean)
        Try
            Dim bPode As Boolean = False

            If _dtDep.Rows.Count > 0 Then

                If bFrente Then
                    'Próximo Dependente
                    If ((_iDep + 1) <= (_dtDep.Rows.Count - 1)) Then
                        _iDep += 1
                        bPode = True
                    End If
                Else
                    'Dependente Anterior
                    If _iDep > 0 Then
                        _iDep -= 1
                        bPode = True
                    End If

                End If

                'Lógica para SEMPRE pesquisar pela próxima ou anterior linha...
                If bPode Then
                    Me.drPesquisar = _dtDep.Rows(_iDep)
                    Me.Preenche(Me.drPesquisar)
                End If

            End If
        Catch ex As Exception
            ' Errors go back to the caller, wrapped in a new exception whose message is prefixed
            ' with "Erro Proximo" with no separator.
            Throw New Exception("Erro Proximo" & ex.Message)
        End Try
    End Sub

End Class
