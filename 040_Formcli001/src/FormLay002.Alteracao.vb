' Fills the field list for each layout section and applies an edit of one field's size, start or
' date format both to the sample line of the body, header or footer text box and to the shared
' consu entry list. objAcrescenta picks the list items by a section key. alteracao loads the
' section named by ssecao from arq into arr1 through objini, then parses each consu entry from the
' edited index on. It rewrites the sample text only for the edited entry, and moves the start of
' every later entry by the shift it computed. Offsets read from the entries are applied to the
' text boxes, so both must describe the same line. AtivaExterno switches the controls used for an
' external file.
Imports Auxiliares.FuncoesGlobais
Imports Auxiliares.Global_Parametros
Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the items of CamposListBox with the field names that can be placed in the section
    ''' named by escolha; a key that matches no case leaves the list as it was. ENTRADACABECALHO and
    ''' ENTRADARODAPE both offer only DESPREZAR LINHAS, while SAIDACABECALHO and SAIDARODAPE offer
    ''' the same totals and generation fields.
    ''' </summary>
    Private Sub objAcrescenta(ByVal escolha As String)
        Try
            Select Case escolha
                Case "ENTRADACORPO"

                    CamposListBox.Items.Clear()
                    CamposListBox.Items.Add("CÓDIGO DO DEPENDENTE")
                    CamposListBox.Items.Add("DESCRIÇÃO DO DEPENDENTE")
                    CamposListBox.Items.Add("VALOR DO LIMITE")
                    CamposListBox.Items.Add("OBSERVAÇÃO")
                    CamposListBox.Items.Add("ENDEREÇO DO DEPENDENTE")
                    CamposListBox.Items.Add("MUNICÍPIO DO DEPENDENTE")
                    CamposListBox.Items.Add("CEP DO DEPENDENTE")
                    CamposListBox.Items.Add("ESTADO DO DEPENDENTE")
                    CamposListBox.Items.Add("TELEFONE DO DEPENDENTE")
                    CamposListBox.Items.Add("CPF\CNPJ DO DEPENDENTE")
                    CamposListBox.Items.Add("GRUPO DO DEPENDENTE")
                    CamposListBox.Items.Add("SETOR DO DEPENDENTE")
                    CamposListBox.Items.Add("DATA DO DEPENDENTE")
                    CamposListBox.Items.Add("DATA DE ADMISSÃO")
                Case "SAIDACORPO"

                    CamposListBox.Items.Clear()
                    ' CAMPO FIXO appears only in the SAIDA lists; alteracao handles it as literal
                    ' text taken from ConteudoTextBox instead of a sized value.
                    CamposListBox.Items.Add("CAMPO FIXO")
                    CamposListBox.Items.Add("CÓDIGO DO DEPENDENTE")
                    CamposListBox.Items.Add("DESCRIÇÃO DO DEPENDENTE")
                    CamposListBox.Items.Add("VALOR DO LIMITE")
                    CamposListBox.Items.Add("VALOR BRUTO DA COMPRA")
                    CamposListBox.Items.Add("VALOR DO DESCONTO")
                    CamposListBox.Items.Add("VALOR LÍQUIDO DA COMPRA")
                    CamposListBox.Items.Add("DATA DA COMPRA")
                    CamposListBox.Items.Add("OBSERVAÇÃO")
                    CamposListBox.Items.Add("NÚMERO DO REGISTRO")
                    CamposListBox.Items.Add("NÚMERO DA LINHA")
                    CamposListBox.Items.Add("NÚMERO DA VENDA")
                    CamposListBox.Items.Add("IDENTIFICAÇÃO")
                    CamposListBox.Items.Add("ENDEREÇO DO DEPENDENTE")
                    CamposListBox.Items.Add("MUNICÍPIO DO DEPENDENTE")
                    CamposListBox.Items.Add("CEP DO DEPENDENTE")
                    CamposListBox.Items.Add("ESTADO DO DEPENDENTE")
                    CamposListBox.Items.Add("TELEFONE DO DEPENDENTE")
                    CamposListBox.Items.Add("CPF\CNPJ DO DEPENDENTE")
                    CamposListBox.Items.Add("GRUPO DO DEPENDENTE")
                    CamposListBox.Items.Add("SETOR DO DEPENDENTE")
                    CamposListBox.Items.Add("DATA DO DEPENDENTE")

                Case "SAIDARODAPE"

                    CamposListBox.Items.Clear()
                    CamposListBox.Items.Add("CAMPO FIXO")
                    CamposListBox.Items.Add("TOTAL BRUTO DA COMPRA")
                    CamposListBox.Items.Add("TOTAL DE DESCONTO")
                    CamposListBox.Items.Add("TOTAL LÍQUIDO DA COMPRA")
                    CamposListBox.Items.Add("TOTAL DE REGISTRO")
                    CamposListBox.Items.Add("TOTAL DA LINHA")
                    CamposListBox.Items.Add("DATA DA GERAÇÃO")
                    CamposListBox.Items.Add("HORARIO DA GERAÇÃO")

                Case "ENTRADACABECALHO"

                    CamposListBox.Items.Clear()
                    CamposListBox.Items.Add("DESPREZAR LINHAS")

                Case "ENTRADARODAPE"

                    CamposListBox.Items.Clear()
                    CamposListBox.Items.Add("DESPREZAR LINHAS")

                Case "SAIDACABECALHO"
                    CamposListBox.Items.Clear()
                    CamposListBox.Items.Add("CAMPO FIXO")
                    CamposListBox.Items.Add("TOTAL BRUTO DA COMPRA")
                    CamposListBox.Items.Add("TOTAL DE DESCONTO")
                    CamposListBox.Items.Add("TOTAL LÍQUIDO DA COMPRA")
                    CamposListBox.Items.Add("TOTAL DE REGISTRO")
                    CamposListBox.Items.Add("TOTAL DA LINHA")
                    CamposListBox.Items.Add("DATA DA GERAÇÃO")
                    CamposListBox.Items.Add("HORARIO DA GERAÇÃO")
            End Select
        Catch ex As Exception
            ' Rethrows with the method name put before the message, so the caller can tell which
            ' step failed; only the message is carried over.
            Throw New Exception("objAcrescenta" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' ssecao names the section to load, sCampo is read only by the header and footer date tests,
    ''' and indice is the position in consu of the edited entry. Each entry holds pipe-ended
    ''' segments: field, TAMANHO=n, INICIO=n, then optional date and text segments. INICIO is used
    ''' as a zero-based offset into the text box, since Substring(0, start) keeps exactly the
    ''' columns before the field.
    ''' </summary>
    Private Sub alteracao(ByVal ssecao As String, ByVal sCampo As String, ByVal indice As Integer)
        Dim contbarra As Integer = 0
        Dim tamrep As Integer = 0
        Dim iPosicao As Integer = 0
        Dim consunaolidas As Integer = 0
        Dim arr1 As New ArrayList
        Dim sLinha As String = New String("")
        Dim sCampoPar As String = New String("")
        Dim sTamanhoPar As String = New String("")
        Dim sTamanho As String = New String("")
        Dim sInicioPar As String = New String("")
        Dim sDataPar As String = New String("")
        Dim sTexto As String = New String("")
        Dim salinha As Boolean = False
        ' indice advances with every entry, so its first value is kept here to recognise the
        ' edited entry when the date segment is rewritten.
        Dim iEditado As Integer = indice
        Try
            ' The items loaded into arr1 only set the loop bound; the entries actually parsed come
            ' from consu at the same indices, so the two lists must line up.
            objini.oldLerSecao(ssecao, arr1, arq, True)
            consunaolidas = indice
            ' Runs from the edited index up to arr1.Count - 2. For example, with 6 items in arr1
            ' and indice 2, entries 2, 3 and 4 are processed.
            While consunaolidas <= arr1.Count - 2
                sLinha = arr1.Item(consunaolidas).ToString
                ' contbarra counts the pipes seen so far and picks which segment gets each other
                ' character: 0 field, 1 size, 2 start, 3 date, 4 text. From the fourth pipe on, it
                ' stays at 4 and the remaining characters keep going into sTexto. An entry with
                ' three segments leaves the date and text empty.
                While iPosicao < consu.Item(consunaolidas).ToString.Length
                    If ((consu.Item(consunaolidas).ToString.Substring(iPosicao, 1) <> "|") And contbarra = 0) Then
                        sCampoPar = sCampoPar & consu.Item(consunaolidas).ToString.Substring(iPosicao, 1)
                        iPosicao = iPosicao + 1
                    Else
                        If ((consu.Item(consunaolidas).ToString.Substring(iPosicao, 1) <> "|") And contbarra = 1) Then
                            sTamanhoPar = sTamanhoPar & consu.Item(consunaolidas).ToString.Substring(iPosicao, 1)
                            iPosicao = iPosicao + 1
                        Else
                            If ((consu.Item(consunaolidas).ToString.Substring(iPosicao, 1) <> "|") And contbarra = 2) Then
                                sInicioPar = sInicioPar & consu.Item(consunaolidas).ToString.Substring(iPosicao, 1)
                                iPosicao = iPosicao + 1
                            Else
                                If ((consu.Item(consunaolidas).ToString.Substring(iPosicao, 1) <> "|") And contbarra = 3) Then
                                    sDataPar = sDataPar & consu.Item(consunaolidas).ToString.Substring(iPosicao, 1)
                                    iPosicao = iPosicao + 1
                                Else
                                    If ((consu.Item(consunaolidas).ToString.Substring(iPosicao, 1) <> "|") And contbarra = 4) Then
                                        sTexto = sTexto & consu.Item(consunaolidas).ToString.Substring(iPosicao, 1)
                                        iPosicao = iPosicao + 1
                                    Else
                                        If (consu.Item(consunaolidas).ToString.Substring(iPosicao, 1) = "|") Then
                                            If contbarra = 0 Then
                                                iPosicao = iPosicao + 1
                                                contbarra = 1
                                            Else
                                                If contbarra = 1 Then
                                                    iPosicao = iPosicao + 1
                                                    contbarra = 2
                                                Else
                                                    If contbarra = 2 Then
                                                        iPosicao = iPosicao + 1
                                                        contbarra = 3
                                                    Else
                                                        contbarra = 4
                                                        iPosicao = iPosicao + 1
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End While
                ' salinha is False only on the first pass, so only the edited entry changes the
                ' sample text.
                If salinha = False Then
                    Dim iTamPos As Integer = 1
                    Dim strcampofixo As String = New String("")
                    ' tamrep is the new size minus the old one, with Substring(8) skipping
                    ' TAMANHO=. TAMANHO=5 with 7 typed gives 2, and the filler becomes two copies
                    ' of sTp; zero or a negative value leaves the filler empty.
                    tamrep = CDbl(Val(TamanhoTextBox.Text) - Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)))
                    For iTamPos = 1 To tamrep
                        strcampofixo = strcampofixo & sTp
                    Next
                    ' The start string plus the numeric size adds as numbers, so INICIO=10 and
                    ' TAMANHO=5 give 15, the offset just past the old field.
                    iTamPos = CDbl(Val(sInicioPar.Substring(7, sInicioPar.Length - 7) + Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8))))
                    If CorpoRadioButton.Checked = True Then
                        ' The field name is compared after skipping the first three characters of
                        ' the field segment.
                        If sCampoPar.Substring(3, (sCampoPar.Length - 3)) = "CAMPO FIXO" Then
                            If Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) > 1 Then
                                ' With a start above 1, the text from the start to the old end is
                                ' replaced by the content. With a start of 1 or less, everything before
                                ' the old end is replaced by the content.
                                strcampofixo = CorpoTextBox.Text.Substring(0, Val(sInicioPar.Substring(7, (sInicioPar.Length - 7)))) & Trim(ConteudoTextBox.Text) & CorpoTextBox.Text.Substring(iTamPos, (CorpoTextBox.Text.Length - iTamPos))
                                CorpoTextBox.Text = strcampofixo
                            Else
                                strcampofixo = Trim(ConteudoTextBox.Text) & CorpoTextBox.Text.Substring(iTamPos, (CorpoTextBox.Text.Length - iTamPos))
                                CorpoTextBox.Text = strcampofixo
                            End If
                        Else
                            ' For date fields, the text now at the field is compared with
                            ' DataComboBox. When they match, the format is unchanged and only the
                            ' position moves; when they differ, the field is rewritten with the
                            ' combo text.
                            If sCampoPar.Substring(3, sCampoPar.Length - 3) = "DATA DA GERAÇÃO" OrElse sCampoPar.Substring(3, sCampoPar.Length - 3) = "DATA DA COMPRA" OrElse sCampoPar.Substring(3, sCampoPar.Length - 3) = "DATA DO DEPENDENTE" OrElse sCampoPar.Substring(3, sCampoPar.Length - 3) = "DATA DE ADMISSÃO" Then
                                Dim iamont As Integer = 1
                                strcampofixo = CorpoTextBox.Text
                                If CorpoTextBox.Text.Substring(Val(sInicioPar.Substring(7, sInicioPar.Length - 7)), Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8))) = DataComboBox.Text Then
                                    If Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) < Val(InicioTextBox.Text) Then
                                        If Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) < Integer.Parse(InicioTextBox.Text) Then
                                            ' The loop variable is tamrep itself. Old start 10,
                                            ' new 13, tamrep 0: the loop runs 1 to 3 and inserts
                                            ' three spaces at offset 10, pushing the date to 13.
                                            ' The For leaves tamrep at 4, and the decrement gives
                                            ' 3, the shift for later entries. When the loop does
                                            ' not run, tamrep returns to its earlier value.
                                            For tamrep = tamrep + 1 To (Integer.Parse(InicioTextBox.Text) - Val(sInicioPar.Substring(7, sInicioPar.Length - 7)))
                                                strcampofixo = strcampofixo.Substring(0, Val(sInicioPar.Substring(7, sInicioPar.Length - 7))) & " " & strcampofixo.Substring(Val(sInicioPar.Substring(7, sInicioPar.Length - 7)), strcampofixo.Length - (Val(sInicioPar.Substring(7, sInicioPar.Length - 7))))
                                            Next
                                            tamrep = tamrep - 1
                                        End If
                                    Else
                                        If Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) > Val(InicioTextBox.Text) Then


                                            ' Each pass removes the character just before the
                                            ' date: old start 10, new 7 removes offsets 9, 8 and
                                            ' 7, whatever they hold, and the date then starts at
                                            ' 7. The next line lowers tamrep by the same 3.
                                            For iamont = 1 To (Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) - Integer.Parse(InicioTextBox.Text))
                                                strcampofixo = strcampofixo.Substring(0, Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) - iamont) & strcampofixo.Substring(Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) - iamont + 1, strcampofixo.Length - (Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) - iamont + 1))
                                            Next
                                            tamrep = tamrep - (Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) - Integer.Parse(InicioTextBox.Text))
                                        End If
                                    End If
                                Else
                                    If CorpoTextBox.Text.Substring(Val(sInicioPar.Substring(7, sInicioPar.Length - 7)), Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8))) <> DataComboBox.Text Then

                                        If sInicioPar.Substring(7, (sInicioPar.Length - 7)) = Trim(InicioTextBox.Text) Then
                                            ' At the same start, exactly old-size characters are
                                            ' replaced by the trimmed combo text. The shift for
                                            ' later entries stays the typed size minus the old
                                            ' size, not the length of the new text.
                                            strcampofixo = CorpoTextBox.Text.Substring(0, Val(sInicioPar.Substring(7, sInicioPar.Length - 7))) + Trim(DataComboBox.Text) + CorpoTextBox.Text.Substring((Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) + Integer.Parse(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8))), CorpoTextBox.Text.Length - (Integer.Parse(sInicioPar.Substring(7, (sInicioPar.Length - 7))) + Integer.Parse(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8))))
                                            If tamrep > 0 Then
                                                tamrep = Integer.Parse(TamanhoTextBox.Text) - Integer.Parse(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8))

                                            End If
                                        Else
                                            If Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) < Val(InicioTextBox.Text) Then
                                                ' VB converts both strings to numbers for the
                                                ' subtraction, giving the number of columns to move
                                                ' right.
                                                Dim tamanhoinicio As Integer = Trim(InicioTextBox.Text) - sInicioPar.Substring(7, sInicioPar.Length - 7)
                                                iamont = 1
                                                While iamont <= tamanhoinicio
                                                    If CorpoTextBox.Text.PadRight(Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + Integer.Parse(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)) + tamanhoinicio).Substring(Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + Integer.Parse(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)) - 1 + iamont, 1) <> " " Then
                                                        ' Moving a date right is allowed only over blank
                                                        ' columns, or past the end of the line. This runs
                                                        ' on the first pass, before RemoveAt, so returning
                                                        ' leaves both the text box and consu untouched.
                                                        Exit Sub

                                                    End If
                                                    iamont = iamont + 1
                                                End While
                                                ' Old start 10, size 6, new start 12: keeps offsets
                                                ' 0 to 9, adds 2 spaces and the new date, then
                                                ' resumes at offset 18. The two blank columns after
                                                ' the old date are absorbed into the move, and the
                                                ' padding lets this work when the line ends before
                                                ' offset 18.
                                                strcampofixo = CorpoTextBox.Text.Substring(0, Val(sInicioPar.Substring(7, (sInicioPar.Length - 7)))) + New String(" "c, tamanhoinicio) + Trim(DataComboBox.Text) + CorpoTextBox.Text.PadRight(Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) + Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)) + tamanhoinicio).Substring(Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) + Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)) + tamanhoinicio)
                                                ' The new date length minus the old length becomes
                                                ' the shift for later entries. A date of length 6
                                                ' changed to 10 gives tamrep 4.
                                                tamrep = Trim(DataComboBox.Text).Length - Integer.Parse(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8))
                                            Else
                                                ' Keeps the text before the new start, writes the
                                                ' date, and resumes after the old end, dropping the
                                                ' columns between the two starts without checking
                                                ' them. Old start 10, size 6, new start 8, date
                                                ' length 10: keeps 0 to 7, resumes at 16, and tamrep
                                                ' becomes 10 - 6 - 2 = 2.
                                                strcampofixo = CorpoTextBox.Text.Substring(0, Val(InicioTextBox.Text)) + Trim(DataComboBox.Text) + CorpoTextBox.Text.Substring(Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) + Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)), (CorpoTextBox.Text.Length - (Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) + Val(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)))))
                                                tamrep = Trim(DataComboBox.Text).Length - Integer.Parse(sTamanhoPar.Substring(8, sTamanhoPar.Length - 8)) - (Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) - Integer.Parse(InicioTextBox.Text))
                                            End If
                                        End If
                                    End If
                                End If
                                CorpoTextBox.Text = strcampofixo
                            Else
                                ' For other fields, the filler sized by tamrep goes in at the old
                                ' end, so the field grows at its right; a move inserts or removes
                                ' columns at its left.
                                If Integer.Parse(InicioTextBox.Text) > Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) Then
                                    strcampofixo = CorpoTextBox.Text.Substring(0, iTamPos) & strcampofixo & CorpoTextBox.Text.Substring(iTamPos, (CorpoTextBox.Text.Length - iTamPos))
                                    If Integer.Parse(sInicioPar.Substring(7, (sInicioPar.Length - 7))) < Integer.Parse(InicioTextBox.Text) Then
                                        ' Old start 10, size unchanged so tamrep 0, new start 13:
                                        ' spaces are inserted at 10, 11 and 12, the field moves to
                                        ' 13, and tamrep ends at 3. When tamrep already reaches
                                        ' new minus old, no spaces are added and tamrep keeps its
                                        ' value.
                                        For tamrep = tamrep To (Integer.Parse(InicioTextBox.Text) - Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) - 1)
                                            strcampofixo = strcampofixo.Substring(0, Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep) & " " & strcampofixo.Substring(Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep, strcampofixo.Length - (Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep))
                                        Next
                                    End If
                                Else
                                    If Integer.Parse(InicioTextBox.Text) < Integer.Parse(sInicioPar.Substring(7, (sInicioPar.Length - 7))) Then
                                        ' A move left is allowed only when the columns between the
                                        ' new and old start are blank. Otherwise the method
                                        ' returns on the first pass before RemoveAt, so neither
                                        ' the text nor consu changes.
                                        If Trim(CorpoTextBox.Text.Substring(Integer.Parse(InicioTextBox.Text), (Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) - Integer.Parse(InicioTextBox.Text)))) = "" Then
                                            Dim iDiferenca As Integer = 0
                                            iDiferenca = Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) - Integer.Parse(InicioTextBox.Text)
                                            ' Old start 10, size 5, new start 7, same size: keeps
                                            ' 0 to 6, then the field from 10 to 14, the filler,
                                            ' and the rest from 15. Three blank columns are
                                            ' dropped, and tamrep becomes -3.
                                            strcampofixo = CorpoTextBox.Text.Substring(0, Integer.Parse(InicioTextBox.Text)) + CorpoTextBox.Text.Substring(Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)), iTamPos - Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7))) + strcampofixo + CorpoTextBox.Text.Substring(iTamPos, CorpoTextBox.Text.Length - iTamPos)
                                            tamrep = tamrep - iDiferenca
                                        Else
                                            Exit Sub
                                        End If

                                    Else
                                        ' A shrink at the same start removes the first characters
                                        ' of the field: start 10, size 5 to 3 gives tamrep -2, and
                                        ' offsets 10 and 11 are removed.
                                        If tamrep < 0 AndAlso Integer.Parse(InicioTextBox.Text) = Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) Then
                                            strcampofixo = CorpoTextBox.Text.Substring(0, Integer.Parse(InicioTextBox.Text)) & CorpoTextBox.Text.Substring(Integer.Parse(InicioTextBox.Text) - tamrep, CorpoTextBox.Text.Length - (Integer.Parse(InicioTextBox.Text) - tamrep))
                                        Else
                                            ' Growing, or keeping the size at the same start, puts
                                            ' the filler right after the old end.
                                            strcampofixo = CorpoTextBox.Text.Substring(0, iTamPos) + strcampofixo + CorpoTextBox.Text.Substring(iTamPos, CorpoTextBox.Text.Length - iTamPos)
                                        End If
                                    End If
                                End If

                                CorpoTextBox.Text = strcampofixo
                            End If
                        End If
                    Else
                        ' The header branch follows the body one for fixed text, but handles dates
                        ' and moves more narrowly.
                        If CabecalhoRadioButton.Checked = True Then
                            If sCampoPar.Substring(3, (sCampoPar.Length - 3)) = "CAMPO FIXO" Then
                                If Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) > 1 Then
                                    strcampofixo = CabecalhoTextBox.Text.Substring(0, Val(sInicioPar.Substring(7, (sInicioPar.Length - 7)))) & Trim(ConteudoTextBox.Text) & CabecalhoTextBox.Text.Substring(iTamPos, (CabecalhoTextBox.Text.Length - iTamPos))
                                    CabecalhoTextBox.Text = strcampofixo
                                Else
                                    strcampofixo = Trim(ConteudoTextBox.Text) & CabecalhoTextBox.Text.Substring(iTamPos, (CabecalhoTextBox.Text.Length - iTamPos))
                                    CabecalhoTextBox.Text = strcampofixo
                                End If
                            Else
                                ' The date path is taken when the parsed field name is DATA DA
                                ' GERAÇÃO, or when the sCampo argument is DATA DA COMPRA or DATA
                                ' DO DEPENDENTE.
                                If sCampoPar.Substring(3, (sCampoPar.Length - 3)) = "DATA DA GERAÇÃO" Or sCampo = "DATA DA COMPRA" Or sCampo = "DATA DO DEPENDENTE" Then
                                    ' With a start above 1, the combo text is inserted at the old
                                    ' end and the text already there is kept; otherwise it
                                    ' replaces everything before the old end. tamrep is not
                                    ' adjusted on this path.
                                    If Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) > 1 Then
                                        strcampofixo = CabecalhoTextBox.Text.Substring(0, iTamPos) & Trim(DataComboBox.Text) & CabecalhoTextBox.Text.Substring(iTamPos, (CabecalhoTextBox.Text.Length - iTamPos))
                                        CabecalhoTextBox.Text = strcampofixo
                                    Else
                                        strcampofixo = Trim(DataComboBox.Text) & CabecalhoTextBox.Text.Substring(iTamPos, (CabecalhoTextBox.Text.Length - iTamPos))
                                        CabecalhoTextBox.Text = strcampofixo
                                    End If
                                Else

                                    ' Only a move to the right changes columns beyond the filler;
                                    ' unlike the body branch, there is no path for a move left or
                                    ' a shrink.
                                    strcampofixo = CabecalhoTextBox.Text.Substring(0, iTamPos) & strcampofixo & CabecalhoTextBox.Text.Substring(iTamPos, (CabecalhoTextBox.Text.Length - iTamPos))
                                    If Integer.Parse(sInicioPar.Substring(7, (sInicioPar.Length - 7))) < Integer.Parse(InicioTextBox.Text) Then
                                        ' Old start 10, tamrep 0, new start 12: spaces are
                                        ' inserted at 10 and 11, and tamrep ends at 2.
                                        While tamrep < Integer.Parse(InicioTextBox.Text) - Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7))
                                            strcampofixo = strcampofixo.Substring(0, Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep) & " " & strcampofixo.Substring(Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep, (strcampofixo.Length - (Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep)))
                                            tamrep = tamrep + 1
                                        End While
                                    End If
                                    CabecalhoTextBox.Text = strcampofixo


                                End If

                            End If
                        Else

                            ' The footer branch mirrors the header one.
                            If RodapeRadioButton.Checked = True Then

                                If sCampoPar.Substring(3, sCampoPar.Length - 3) = "CAMPO FIXO" Then

                                    If Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) > 1 Then
                                        strcampofixo = RodapeTextBox.Text.Substring(0, Val(sInicioPar.Substring(7, (sInicioPar.Length - 7)))) & Trim(ConteudoTextBox.Text) & RodapeTextBox.Text.Substring(iTamPos, (RodapeTextBox.Text.Length - iTamPos))
                                        RodapeTextBox.Text = strcampofixo
                                    Else
                                        strcampofixo = Trim(ConteudoTextBox.Text) & RodapeTextBox.Text.Substring(iTamPos, (RodapeTextBox.Text.Length - iTamPos))
                                        RodapeTextBox.Text = strcampofixo
                                    End If
                                Else
                                    ' Here the date test reads only the sCampo argument, with four
                                    ' names, not the parsed field name.
                                    If sCampo = "DATA DA GERAÇÃO" OrElse sCampo = "DATA DA COMPRA" OrElse sCampo = "DATA DO DEPENDENTE" OrElse sCampo = "DATA DE ADMISSÃO" Then

                                        If Val(sInicioPar.Substring(7, (sInicioPar.Length - 7))) > 1 Then
                                            strcampofixo = RodapeTextBox.Text.Substring(0, iTamPos) & Trim(DataComboBox.Text) & RodapeTextBox.Text.Substring(iTamPos, (RodapeTextBox.Text.Length - iTamPos))
                                            RodapeTextBox.Text = strcampofixo
                                        Else
                                            strcampofixo = Trim(DataComboBox.Text) & RodapeTextBox.Text.Substring(iTamPos, (RodapeTextBox.Text.Length - iTamPos))
                                            RodapeTextBox.Text = strcampofixo
                                        End If

                                    Else

                                        strcampofixo = RodapeTextBox.Text.Substring(0, iTamPos) & strcampofixo & RodapeTextBox.Text.Substring(iTamPos, (RodapeTextBox.Text.Length - iTamPos))
                                        If Integer.Parse(sInicioPar.Substring(7, (sInicioPar.Length - 7))) < Integer.Parse(InicioTextBox.Text) Then
                                            While tamrep < Integer.Parse(InicioTextBox.Text) - Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7))
                                                strcampofixo = strcampofixo.Substring(0, Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep) & " " & strcampofixo.Substring(Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep, (strcampofixo.Length - (Integer.Parse(sInicioPar.Substring(7, sInicioPar.Length - 7)) + tamrep)))
                                                tamrep = tamrep + 1
                                            End While
                                        End If
                                        RodapeTextBox.Text = strcampofixo

                                    End If
                                End If
                            End If
                        End If

                    End If
                    ' The edited entry takes the typed size and start. Setting salinha sends every
                    ' later entry to the shift branch. With no radio button checked, the text is
                    ' left alone but the entry is still updated.
                    sTamanhoPar = "TAMANHO=" & Trim(TamanhoTextBox.Text)

                    sInicioPar = "INICIO=" & Trim(InicioTextBox.Text)

                    salinha = True

                Else
                    If sInicioPar.Substring(0, 7) = "INICIO=" Then
                        ' A later entry has its start moved by tamrep: tamrep 3 turns INICIO=20
                        ' into INICIO=23. This matches the text only for fields lying to the right
                        ' of the edited one. A start segment without the INICIO= prefix is kept as
                        ' it is.
                        sInicioPar = "INICIO=" & (Val(sInicioPar.Substring(7, sInicioPar.Length - 7)) + Integer.Parse(tamrep)).ToString

                    End If
                End If

                ' The entry is replaced in place: it is removed and then rebuilt at the same
                ' index, each segment followed by a pipe.
                consu.RemoveAt(indice)
                If sDataPar = "" And sTexto = "" Then
                    consu.Insert(indice, sCampoPar & "|" & sTamanhoPar & "|" & sInicioPar & "|")
                Else
                    If (sDataPar <> "" And sTexto = "") Then

                        ' A blank combo box keeps the date segment as it was parsed.
                        If Trim(DataComboBox.Text) = "" Then
                            consu.Insert(indice, sCampoPar & "|" & sTamanhoPar & "|" & sInicioPar & "|" & sDataPar & "|")
                        Else
                            ' salinha is already True here for the edited entry and for every
                            ' entry after it. Only the edited entry, when its date segment starts
                            ' with DATA, is rewritten with the chosen format when the combo box is
                            ' not blank.
                            If sDataPar.Substring(0, 4) = "DATA" And consunaolidas = iEditado Then
                                sDataPar = "DATA=" & Trim(DataComboBox.Text)
                                consu.Insert(indice, sCampoPar & "|" & sTamanhoPar & "|" & sInicioPar & "|" & sDataPar & "|")
                            Else
                                consu.Insert(indice, sCampoPar & "|" & sTamanhoPar & "|" & sInicioPar & "|" & sDataPar & "|")
                            End If
                        End If
                    Else
                        If sDataPar <> "" And sTexto <> "" Then
                            consu.Insert(indice, sCampoPar & "|" & sTamanhoPar & "|" & sInicioPar & "|" & sDataPar & "|" & sTexto & "|")
                        End If
                    End If
                End If
                ' Both indices advance together, and all parse state is reset so that the next
                ' entry starts from an empty field segment.
                consunaolidas = consunaolidas + 1
                indice = indice + 1
                contbarra = 0
                sCampoPar = ""
                sTamanhoPar = ""
                sInicioPar = ""
                sDataPar = ""
                sTexto = ""
                iPosicao = 0
            End While
        Catch ex As Exception
            ' A failure on a later pass leaves the text box and the entries already rewritten in
            ' their changed state.
            Throw New Exception("Alteracao" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True unchecks NaoExtRadioButton and enables ParametroTextBox and ArquivoExternoTextBox;
    ''' False does the reverse. Unlike the other methods, errors are shown in a message box instead
    ''' of being rethrown.
    ''' </summary>
    Private Sub AtivaExterno(ByVal bAtiva As Boolean)

        Try
            NaoExtRadioButton.Checked = Not (bAtiva)
            ParametroTextBox.Enabled = bAtiva
            ArquivoExternoTextBox.Enabled = bAtiva
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtivaExterno", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
