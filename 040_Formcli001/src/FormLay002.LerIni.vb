' Manages a form that edits per-client text layouts (header, body and footer) for input and output
' files, kept as sections in a settings file. Lerini parses one pipe-delimited entry of a section
' into the layout text box, drive, file name and response option, and saida loads all three output
' sections this way. preenchetext adds a field pattern at a chosen column of the selected section,
' and simnao passes that field's size, start and zero setting to Grava once the pattern fits.
' rodape switches editing to the footer and loads its field list. recdep inserts a consumer and
' then its dependent record through the shared command. Most methods rethrow errors prefixed with
' their own name.
Imports Auxiliares.ClassFuncoes
Imports System.Data.SqlClient
Imports Conexao.ClassConexao
Imports Conexao.ModConexao
Imports TorneRia.Variaveis
Imports TorneRia.ComandoTxt
Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the section "&lt;sSecao&gt;-&lt;sSaEn&gt;-&lt;sTipo&gt;" and fills the text box for
    ''' sTipo plus the drive, file and response controls. When SaidaRadioButton is checked it parses
    ''' the second-to-last entry of the section, and when EntradaRadioButton is checked it parses
    ''' the last one, so the caller must set those radios first.
    ''' </summary>
    Private Sub Lerini(ByVal sSecao As String, ByVal sTipo As String, ByVal sSaEn As String, Optional ByVal alteracao As Boolean = False, Optional ByVal iIndice As Integer = 0)
        Try
            Dim thearraylist As New ArrayList
            Dim contador, contador2, contbarra As Integer
            contador = 0
            contador2 = 0
            contbarra = 0
            Dim sArquivo As New String(System.Char.MinValue, 0)
            Dim sdrive As New String(System.Char.MinValue, 0)
            Dim sCorpo As New String(System.Char.MinValue, 0)
            Dim sChave As New String(System.Char.MinValue, 0)
            Dim stipolido As New String(System.Char.MinValue, 0)
            Dim sResp As New String(System.Char.MinValue, 0)

            ' Example: sSecao "123", sSaEn "saida" and sTipo "CORPO" give the section
            ' "123-saida-CORPO"; only the local copy is changed, not the caller's value.
            sSecao = sSecao & "-" & sSaEn & "-" & sTipo
            objini.oldLerSecao(sSecao, thearraylist, arq, True)

            ' A non-empty section sets exist and points consu at the list just read. An empty
            ' section leaves every control, exist and consu untouched.
            If thearraylist.Count <> 0 Then
                exist = True
                consu = New ArrayList
                consu = thearraylist
                contador2 = 0
                contador = 0
                sChave = String.Empty
                ' contador is the current field (0 layout text, 1 drive, 2 file, 3 response) and
                ' contador2 is the character index in the entry. Each '|' moves on to the next
                ' field, and the fourth '|' ends the loop. An entry with fewer than four
                ' separators makes Substring run past its end, and the error surfaces through the
                ' Catch.
                While contador < 4
                    ' Output layouts use the second-to-last entry, so the section needs at least
                    ' two entries here.
                    If SaidaRadioButton.Checked = True Then

                        If thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1) <> "|" And contador = 0 Then
                            sCorpo = sCorpo & thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1) <> "|" And contador = 1 Then
                            sdrive = sdrive & thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1) <> "|" And contador = 2 Then
                            sArquivo = sArquivo & thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1) <> "|" And contador = 3 Then
                            ' sResp is overwritten rather than appended, so it keeps only the last
                            ' character of the fourth field; a field ending in "S" selects
                            ' RespostasimRadioButton below.
                            sResp = thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 2).ToString.Substring(contador2, 1) = "|" Then
                            ' At the end of the first field, the text before the first "=" in
                            ' sCorpo must be CABECALHO, CORPO or RODAPE, and any other key shows
                            ' the error and closes the form. If sCorpo has no "=", the scan
                            ' reaches the end and no check is made.
                            If contador = 0 Then
                                stipolido = String.Empty
                                contbarra = 0
                                While contbarra < sCorpo.Length
                                    If sCorpo.Substring(contbarra, 1) <> "=" Then
                                        stipolido = stipolido & sCorpo.Substring(contbarra, 1)
                                        contbarra += 1
                                        If contbarra = sCorpo.Length Then
                                            Exit While
                                        End If
                                    Else
                                        If stipolido <> "CABECALHO" AndAlso stipolido <> "CORPO" AndAlso stipolido <> "RODAPE" Then
                                            MessageBox.Show(Me, "Erro Ao Ler Arquivo. Na Seção [" & sSecao & "]", "Erro de Leitura", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            Me.Close()
                                            Exit While
                                        ElseIf stipolido = "CABECALHO" Or stipolido = "CORPO" Or stipolido = "RODAPE" Then
                                            Exit While
                                        End If
                                    End If
                                End While

                                ' Each step past a separator moves contador2 over the '|', so the
                                ' next field starts on its own first character.
                                contador2 = contador2 + 1
                                contador = 1
                            ElseIf contador = 1 Then
                                contador2 = contador2 + 1
                                contador = 2
                            ElseIf contador = 2 Then
                                contador2 = contador2 + 1
                                contador = 3
                            Else
                                ' The fourth '|' ends the loop without moving contador2.
                                contador = 4
                            End If
                        End If
                    ElseIf EntradaRadioButton.Checked = True Then

                        ' Input layouts parse the last entry of the section, using the same
                        ' four-field scheme as the output branch.
                        If thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1) <> "|" And contador = 0 Then
                            sCorpo = sCorpo & thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1) <> "|" And contador = 1 Then
                            sdrive = sdrive & thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1) <> "|" And contador = 2 Then
                            sArquivo = sArquivo & thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1) <> "|" And contador = 3 Then
                            sResp = thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1)
                            contador2 = contador2 + 1

                        ElseIf thearraylist(thearraylist.Count - 1).ToString.Substring(contador2, 1) = "|" Then
                            If contador = 0 Then
                                stipolido = String.Empty
                                contbarra = 0
                                While contbarra < sCorpo.Length
                                    If sCorpo.Substring(contbarra, 1) <> "=" Then
                                        stipolido = stipolido & sCorpo.Substring(contbarra, 1)
                                        contbarra += 1
                                    Else
                                        If stipolido <> "CABECALHO" AndAlso stipolido <> "CORPO" AndAlso stipolido <> "RODAPE" Then
                                            MessageBox.Show(Me, "Erro Ao Ler Arquivo. Na Seção [" & sSecao & "]", "Erro de Leitura", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            Me.Close()
                                            Exit While
                                        ElseIf stipolido = "CABECALHO" Or stipolido = "CORPO" Or stipolido = "RODAPE" _
                                            OrElse (stipolido.Length >= 8) Then
                                            Exit While
                                        End If
                                    End If
                                End While

                                contador2 = contador2 + 1
                                contador = 1
                            ElseIf contador = 1 Then
                                contador2 = contador2 + 1
                                contador = 2
                            ElseIf contador = 2 Then
                                contador2 = contador2 + 1
                                contador = 3
                            Else
                                contador = 4
                                If contador2 = thearraylist(thearraylist.Count - 1).ToString.Length Then
                                    Exit While

                                End If
                            End If
                        End If
                    End If
                End While
                ' sTipo decides which text box receives the layout text. sdrive, sArquivo and
                ' sResp are applied for every type, so each later call overwrites them.
                sChave = sTipo

                Select Case sChave
                    Case "CORPO"
                        ' The substring drops the six-character "CORPO=" key: "CORPO=ABC" has
                        ' length 9, and Substring(6, 3) yields "ABC". Likewise "CABECALHO=" is 10
                        ' characters and "RODAPE=" is 7. Text shorter than the skipped prefix
                        ' throws.
                        CorpoTextBox.Text = sCorpo.Substring(6, sCorpo.Length - 6)
                    Case "CABECALHO"
                        CabecalhoTextBox.Text = sCorpo.Substring(10, sCorpo.Length - 10)
                    Case "RODAPE"
                        RodapeTextBox.Text = sCorpo.Substring(7, sCorpo.Length - 7)
                End Select

                ' From the drive field only the one character after the first six is kept, and the
                ' file field loses its first eight characters. Shorter fields throw
                ' ArgumentOutOfRangeException, which the Catch below rewraps.
                DriveTextBox.Text = sdrive.Substring(6, 1)
                ArquivoTextBox.Text = sArquivo.Substring(8, sArquivo.Length - 8)

                ' Any response other than "S", including an empty one, selects
                ' RespostanaoRadioButton.
                Select Case sResp
                    Case "S"
                        RespostasimRadioButton.Checked = True
                        RespostanaoRadioButton.Checked = False
                    Case Else
                        RespostanaoRadioButton.Checked = True
                        RespostasimRadioButton.Checked = False
                End Select
            End If
        Catch ex As Exception
            ' Errors are rethrown as a plain Exception prefixed with "LerIni", which drops the
            ' original exception type and stack.
            Throw New Exception("LerIni" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the whole form to empty, leaves NaoExtRadioButton as the only checked option, and
    ''' empties the field list.
    ''' </summary>
    Private Sub limpaform()
        Try
            DriveTextBox.Text = String.Empty
            ArquivoTextBox.Text = String.Empty
            CabecalhoTextBox.Text = String.Empty
            CorpoTextBox.Text = String.Empty
            RodapeTextBox.Text = String.Empty
            CamposListBox.Text = String.Empty
            ConteudoTextBox.Text = String.Empty
            DataComboBox.Text = String.Empty
            HorarioComboBox.Text = String.Empty
            TamanhoTextBox.Text = String.Empty
            InicioTextBox.Text = String.Empty
            ZerosPanel.Text = String.Empty
            RespostasimRadioButton.Checked = False
            RespostanaoRadioButton.Checked = False
            SimExtRadioButton.Checked = False
            NaoExtRadioButton.Checked = True
            SimRadioButton.Checked = False
            NaoRadioButton.Checked = False
            CorpoRadioButton.Checked = False
            CabecalhoRadioButton.Checked = False
            RodapeRadioButton.Checked = False
            ConsultaRadioButton.Checked = False
            AlteracaoRadioButton.Checked = False
            InclusaoRadioButton.Checked = False
            CamposListBox.Items.Clear()
        Catch ex As Exception
            Throw New Exception("LimpaForm" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears only the per-field inputs (content, size, start, zeros and separator options) and
    ''' keeps the layout text and section choice, so another field can be added.
    ''' </summary>
    Private Sub limparcial()
        Try
            ConteudoTextBox.Text = String.Empty
            ' Selecting index 0 needs each combo box to hold at least one item. An empty one
            ' throws, and the error is rethrown as "Limparcial".
            DataComboBox.SelectedIndex = 0
            HorarioComboBox.SelectedIndex = 0
            TamanhoTextBox.Text = String.Empty
            InicioTextBox.Text = String.Empty
            ZerosPanel.Text = String.Empty
            SimRadioButton.Checked = False
            NaoRadioButton.Checked = False
            NadaRadioButton.Checked = False
            VirgulaRadioButton.Checked = False
            PontoRadioButton.Checked = False
        Catch ex As Exception
            Throw New Exception("Limparcial" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a field to the text box of whichever section radio is checked and returns True. It
    ''' returns False, changing nothing, when the start column lies inside the existing text. With
    ''' no section checked nothing happens and True is returned. No return type is declared, so the
    ''' result is an Object.
    ''' </summary>
    Private Function preenchetext(ByVal tipo As String, ByVal qtd As Integer)
        Try
            Dim contador As Integer = 0
            If CorpoRadioButton.Checked = True Then
                ' Val reads the start column from InicioTextBox, and non-numeric text gives 0. A
                ' shorter text is padded with spaces so the field begins exactly at that column:
                ' start 10 on a 7-character text appends 3 spaces, giving length 10. Equal length
                ' needs no padding.
                If (Val(InicioTextBox.Text) > CorpoTextBox.Text.Length) Then
                    Dim sinicio As Integer = Val(InicioTextBox.Text) - CorpoTextBox.Text.Length
                    contador = 1
                    While contador <= sinicio
                        CorpoTextBox.Text += " "
                        contador += 1
                    End While
                    contador = 0
                ElseIf (Val(InicioTextBox.Text) < CorpoTextBox.Text.Length) Then
                    Return False
                End If
                ' tipo is appended qtd times. With PontoRadioButton or VirgulaRadioButton checked,
                ' the separator goes in front of the second-to-last append. Example: tipo "9", qtd
                ' 5 and Ponto give "999.99", six characters, so the separator adds one character
                ' beyond qtd. With qtd 1 the separator is never written, and qtd 0 appends
                ' nothing.
                While contador < qtd
                    If PontoRadioButton.Checked = True Then
                        If contador = qtd - 2 Then
                            CorpoTextBox.Text += "." & tipo
                            contador += 1
                        Else
                            CorpoTextBox.Text += tipo
                            contador += 1
                        End If
                    ElseIf VirgulaRadioButton.Checked = True Then
                        If contador = qtd - 2 Then
                            CorpoTextBox.Text += "," & tipo
                            contador += 1
                        Else
                            CorpoTextBox.Text += tipo
                            contador += 1
                        End If

                    Else
                        CorpoTextBox.Text += tipo
                        contador += 1
                    End If
                End While
            ElseIf CabecalhoRadioButton.Checked = True Then
                ' Same padding and filling as the body branch, applied to CabecalhoTextBox.
                If (Val(InicioTextBox.Text) > CabecalhoTextBox.Text.Length) Then
                    Dim sinicio As Integer = Val(InicioTextBox.Text) - CabecalhoTextBox.Text.Length
                    contador = 1
                    While contador <= sinicio
                        CabecalhoTextBox.Text += " "
                        contador += 1
                    End While
                    contador = 0
                ElseIf (Val(InicioTextBox.Text) < CabecalhoTextBox.Text.Length) Then
                    Return False
                End If
                While contador < qtd
                    If PontoRadioButton.Checked = True Then
                        If contador = qtd - 2 Then
                            CabecalhoTextBox.Text += "." & tipo
                            contador += 1
                        Else
                            CabecalhoTextBox.Text += tipo
                            contador += 1
                        End If
                    ElseIf VirgulaRadioButton.Checked = True Then
                        If contador = qtd - 2 Then
                            CabecalhoTextBox.Text += "," & tipo
                            contador += 1
                        Else
                            CabecalhoTextBox.Text += tipo
                            contador += 1
                        End If

                    Else
                        CabecalhoTextBox.Text += tipo
                        contador += 1
                    End If
                End While
            ElseIf RodapeRadioButton.Checked = True Then
                ' Same padding and filling as the body branch, applied to RodapeTextBox.
                If (Val(InicioTextBox.Text) > RodapeTextBox.Text.Length) Then
                    Dim sinicio As Integer = Val(InicioTextBox.Text) - RodapeTextBox.Text.Length
                    contador = 1
                    While contador <= sinicio
                        RodapeTextBox.Text += " "
                        contador += 1
                    End While
                    contador = 0
                ElseIf (Val(InicioTextBox.Text) < RodapeTextBox.Text.Length) Then
                    Return False
                End If
                While contador < qtd
                    If PontoRadioButton.Checked = True Then
                        If contador = qtd - 2 Then
                            RodapeTextBox.Text += "." & tipo
                            contador += 1
                        Else
                            RodapeTextBox.Text += tipo
                            contador += 1
                        End If
                    ElseIf VirgulaRadioButton.Checked = True Then
                        If contador = qtd - 2 Then
                            RodapeTextBox.Text += "," & tipo
                            contador += 1
                        Else
                            RodapeTextBox.Text += tipo
                            contador += 1
                        End If

                    Else
                        RodapeTextBox.Text += tipo
                        contador += 1
                    End If
                End While
            End If
            ' Reached when padding was possible or not needed, and also when no section radio is
            ' checked.
            Return True
        Catch ex As Exception
            Throw New Exception("Preenchetext" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Inserts a new consumer record and, only if that succeeds, the linked dependent record. The
    ''' SQL text comes from Inserir_Dependente with "C" and then "D", and the values come from the
    ''' form's shared fields. Checkcodmax runs before the Try, so its errors are not wrapped with
    ''' "RecDep".
    ''' </summary>
    Private Sub recdep()
        Dim stexto As New String(System.Char.MinValue, 0)
        Dim sstring As New String(System.Char.MinValue, 0)
        Checkcodmax(stexto)
        Try
            Dim sInsere As New String(System.Char.MinValue, 0)
            sInsere = Inserir_Dependente("C")
            ' The shared oComando may still hold parameters from earlier use, so they are cleared
            ' before this insert's set is added.
            oComando.parameters.clear
            ' The registration date is the current moment as converted by oData.DToST.
            sstring = oData.DToST(Date.Now, False)

            With oComando.Parameters
                .AddWithValue("@CODCLI", Trim(NumeroLabel.Text))
                .AddWithValue("@CODCONS", Trim(stexto)) 'codigo max de consumidores
                .AddWithValue("@DTACAD", sstring)
                ' IIf evaluates both arms, so ToUpper and Replace run even when the value ends up
                ' as DBNull. Empty strings become DBNull, which leaves the column null.
                .AddWithValue("@ENDERECO", IIf(sEndereco = String.Empty, DBNull.Value, sEndereco.ToUpper))
                .AddWithValue("@NUMERO ", DBNull.Value)
                .AddWithValue("@COMPL", DBNull.Value)
                .AddWithValue("@BAIR", DBNull.Value)
                .AddWithValue("@ESTADO", TorneRia.Diversos.GetCodTab(sEstado, "UF", DBNull.Value))
                .AddWithValue("@MUN ", IIf(sMun = String.Empty, DBNull.Value, sMun.ToUpper))
                ' The CEP is stored as a number after its hyphen is removed, and Val turns an
                ' unparsable value into 0.
                .AddWithValue("@CEP ", IIf(sCep <> String.Empty, Val(sCep.Replace("-", "")), DBNull.Value))
                .AddWithValue("@FONE", Trim(sTelefone.Replace("-", "")))
                .AddWithValue("@CPF ", IIf(sCpf = String.Empty, DBNull.Value, sCpf.Replace("-", "").Replace(".", "")))
                .AddWithValue("@GRUPO", IIf(sGrupo <> "", Val(sGrupo), DBNull.Value))
                .AddWithValue("@SETOR ", IIf(sSetor <> "", Val(sSetor), DBNull.Value))
                ' ConvData runs on sData before @DTAGEN reads it, so the parameter gets whatever
                ' value ConvData leaves there.
                oData.ConvData(sData, "i"c)
                .AddWithValue("@DTAGEN", IIf(sData = String.Empty, DBNull.Value, sData))
                .AddWithValue("@TIPO", IIf(sTipo = String.Empty, DBNull.Value, sTipo))
                .AddWithValue("@DTAADMISSAO", IIf(sDataAdmissao = String.Empty, DBNull.Value, sDataAdmissao))
            End With
            oComando.Connection = Conexao.GenericCommand.GenericConnection
            oComando.CommandText = sInsere
            sInsere = String.Empty
            ' Only a successful first insert leads to the second, and the second insert's result
            ' is not checked.
            If oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True) Then
                sInsere = Inserir_Dependente("D")

                ' Cleared again because the dependent insert puts a different parameter list on
                ' the same command.
                oComando.Parameters.Clear()
                With oComando.Parameters
                    .AddWithValue("@CODCLI", Trim(NumeroLabel.Text))
                    .AddWithValue("@CODCONS ", stexto)
                    .AddWithValue("@CODCONSREL ", stexto)
                    .AddWithValue("@CONSUMIDOR ", RTrim(sNome.ToUpper))
                    .AddWithValue("@TIPOCONSUMIDOR ", "X")
                    ' An empty limit becomes "0,00". CDec parses with the current culture, so the
                    ' comma acts as the decimal separator only where that culture uses one.
                    If sLimite = String.Empty Then
                        sLimite = "0,00"
                    End If
                    .AddWithValue("@VLRLIMITE ", CDbl(CDec(sLimite)))
                    .AddWithValue("@OBSERVACAO ", sObs.ToUpper)
                    .AddWithValue("@BLOQUEIO ", "A")
                    .AddWithValue("@CODDEP ", sCodigo)
                End With
                oComando.Connection = Conexao.GenericCommand.GenericConnection
                oComando.CommandText = sInsere
                oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True)
            Else
                MessageBox.Show(Me, "Erro Ao Gravar Cliente " & sNome & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Throw New Exception("RecDep" & vbNewLine & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Switches editing to the footer section. For output layouts a response option must be chosen
    ''' first; until then focus goes to RespostasimRadioButton and nothing else changes.
    ''' </summary>
    Private Sub rodape()
        Try

            If Not RespostasimRadioButton.Checked = True And Not RespostanaoRadioButton.Checked = True And SaidaRadioButton.Checked Then
                RespostasimRadioButton.Focus()
            Else
                CabecalhoRadioButton.Checked = False
                CorpoRadioButton.Checked = False
                RodapeRadioButton.Checked = True
                ' sCampo names the section that simnao later uses to build its settings section
                ' name.
                sCampo = "RODAPE"
                If EntradaRadioButton.Checked Then
                    ' objAcrescenta receives the direction and the section as one key. The list
                    ' then gets focus with its first item selected, which requires at least one
                    ' item.
                    objAcrescenta("ENTRADARODAPE")
                    desativa()
                    CamposListBox.Enabled = True
                    CamposListBox.Focus()
                    CamposListBox.SetSelected(0, True)
                ElseIf SaidaRadioButton.Checked = True Then
                    objAcrescenta("SAIDARODAPE")
                    desativa()
                    CamposListBox.Enabled = True
                    CamposListBox.Focus()
                    CamposListBox.SetSelected(0, True)
                End If

                ' F12Button and F6Button are enabled when the text box of the checked section
                ' already has content; this method never disables them.
                If CorpoRadioButton.Checked = True Then
                    If CorpoTextBox.Text <> String.Empty Then
                        F12Button.Enabled = True
                        F6Button.Enabled = True
                    End If
                ElseIf CabecalhoRadioButton.Checked = True Then
                    If CabecalhoTextBox.Text <> String.Empty Then
                        F12Button.Enabled = True
                        F6Button.Enabled = True
                    End If
                ElseIf RodapeRadioButton.Checked = True Then
                    If RodapeTextBox.Text <> String.Empty Then
                        F12Button.Enabled = True
                        F6Button.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Rodape" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the output layout for the client shown in NumeroLabel. SaidaRadioButton must be
    ''' checked before the Lerini calls, because Lerini picks the entry by that radio.
    ''' </summary>
    Private Sub saida()
        Try
            sSecao = Trim(NumeroLabel.Text)
            SaidaRadioButton.Checked = True
            EntradaRadioButton.Checked = False
            ' Each call reads "<client>-saida-<type>" and fills one text box. The drive, file and
            ' response come from the last of the three sections that exists.
            Lerini(sSecao, "CORPO", "saida")
            Lerini(sSecao, "CABECALHO", "saida")
            Lerini(sSecao, "RODAPE", "saida")
            desativa()
            DriveTextBox.Enabled = True
            ArquivoTextBox.Enabled = True
            TabelaPanel.Enabled = True
            CabecalhoPanel.Enabled = True
            ' pfase is set just before the test, so focus goes to DriveTextBox unless sfase is
            ' already True. In that case tfase chooses between CabecalhoRadioButton and
            ' CamposListBox.
            pfase = True
            If pfase = True And sfase = False Then
                DriveTextBox.Focus()
            ElseIf sfase = True And tfase = False Then
                CabecalhoRadioButton.Focus()
            ElseIf tfase = True Then
                CamposListBox.Focus()
            End If
        Catch ex As Exception
            Throw New Exception("Saida" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Any failure, including a missing COD_CLIENTE value, leaves selec empty, so callers cannot
    ''' tell an error from an empty result.
    ''' </summary>
    Private Sub selecao(ByRef selec As String, ByVal codigo As String)
        Try
            selec = Seleciona_Dependente(Trim(drClien("COD_CLIENTE")), codigo)
        Catch ex As Exception
            selec = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Finishes the current field using the zero option resp. The section name joins the client
    ''' number, "SAIDA" or "ENTRADA", and sCampo, e.g. "123-SAIDA-RODAPE".
    ''' </summary>
    Private Sub simnao(ByVal resp As String)
        Try
            sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked = True, "SAIDA", "ENTRADA") & "-" & sCampo
            If Not AlteracaoRadioButton.Checked Then

                ' Example: size "5", start "10" and resp "S" give "TAMANHO=5|INICIO=10|ZEROS=S|".
                ' The size goes through Val, while the start is taken as typed.
                sConteudo = "TAMANHO=" & Val(TamanhoTextBox.Text) & "|INICIO=" & InicioTextBox.Text & "|ZEROS=" & resp & "|"
                ' The layout text is extended first, and the setting is only saved when that succeeds.
                If preenchetext(sTp, Val(TamanhoTextBox.Text)) Then
                    Grava(sConteudo, sSecao, svalores, sChaves)
                End If
                ' Both zero options are cleared so no answer carries over to the next field.
                SimRadioButton.Checked = False
                NaoRadioButton.Checked = False

            Else
                ' In alteration mode the entry at indice is handed to alteracao instead, and the
                ' field list is re-enabled for the next choice.
                alteracao(sSecao, sCampo, indice)
                desativa()
                CamposListBox.Enabled = True
                CamposListBox.Focus()
            End If
        Catch ex As Exception
            Throw New Exception("SimNao" & vbNewLine & ex.Message)
        End Try
    End Sub
End Class
