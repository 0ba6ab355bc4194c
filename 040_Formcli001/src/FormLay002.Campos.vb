' Lets the user set where each field sits in a fixed-width layout, and runs the
' ComandoTxt.Atualiza_Dependente statements with client and consumer values. The field list and
' the consu collection are read together by index. Selecting a field runs campoexistente, which
' searches consu from that index for an entry naming the field and fills the size, start,
' zero-fill and separator editors from it. casasdecimal goes the other way: it builds the same
' TAMANHO/INICIO/ZEROS/CASAS DECIMAIS text from the editors and saves it when preenchetext
' succeeds. cabecalho switches the editors to the header section and loads its field list. atuadep
' runs two parameterised statements on the shared oComando, and runs the second only after the
' first reports success.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports TorneRia

Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs variant "A" of ComandoTxt.Atualiza_Dependente with address, document and date
    ''' parameters, then variant "B" with name, limit and note. Variant "B" runs only when
    ''' GenericExecSqlNonQuery returns True for "A"; a False result shows an error box instead, and
    ''' the result of "B" is not checked. Any exception is rethrown with "AtuDep" in front of its
    ''' message, so the caller can tell which step failed.
    ''' </summary>
    Private Sub atuadep()
        Dim sSQL As String = New String(String.Empty)
        Dim sFiltro As String = New String(String.Empty)
        Try

            sSQL = ComandoTxt.Atualiza_Dependente("A")

            ' oComando is shared, so its parameters are cleared first; otherwise parameters left
            ' from an earlier command would be sent with this one.
            oComando.Parameters.Clear()
            With oComando.Parameters
                .AddWithValue("@CODCLI", Trim(NumeroLabel.Text))
                .AddWithValue("@CODCONS", Trim(sCodigo))
                .AddWithValue("@DTACAD", oData.ConvData(Date.Now, "i"))
                ' An empty address is sent as DBNull, so the column gets NULL instead of an empty
                ' string. The city, CPF and date parameters below follow the same pattern.
                .AddWithValue("@ENDERECO", IIf(sEndereco = String.Empty, DBNull.Value, sEndereco.ToUpper()))
                .AddWithValue("@NUMERO ", DBNull.Value)
                .AddWithValue("@COMPL", DBNull.Value)
                .AddWithValue("@BAIR", DBNull.Value)
                .AddWithValue("@ESTADO", Diversos.GetCodTab(sEstado, "UF", DBNull.Value))
                .AddWithValue("@MUN ", IIf(sMun = String.Empty, DBNull.Value, sMun))
                ' Dashes are stripped and Val turns the rest into a number, so "12345-678" is sent
                ' as 12345678. An empty CEP is sent as NULL.
                .AddWithValue("@CEP ", IIf(sCep <> String.Empty, Val(sCep.Replace("-", "")), DBNull.Value))
                .AddWithValue("@FONE", Trim(sTelefone.Replace("-", "").ToUpper))
                ' Dots and dashes are removed so only the digits remain; for example
                ' "123.456.789-00" becomes "12345678900".
                .AddWithValue("@CPF ", IIf(sCpf = String.Empty, DBNull.Value, sCpf.Replace("-", "").Replace(".", "")))
                ' Val gives 0 for empty or non-numeric text, so such a group is stored as NULL
                ' rather than 0. The setor parameter works the same way.
                .AddWithValue("@GRUPO", IIf(Val(sGrupo) = 0, DBNull.Value, Val(sGrupo)))
                .AddWithValue("@SETOR ", IIf(Val(sSetor) = 0, DBNull.Value, Val(sSetor)))
                .AddWithValue("@DTAGEN", IIf(sData = String.Empty, DBNull.Value, oData.ConvData(sData, "i")))
                .AddWithValue("@DTAADMISSAO", IIf(sDataAdmissao = String.Empty, DBNull.Value, sDataAdmissao))
                .AddWithValue("@TIPO", "teste")
            End With
            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = sSQL

            If oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True) Then

                sSQL = ComandoTxt.Atualiza_Dependente("B")

                oComando.Parameters.Clear()
                With oComando.Parameters
                    .AddWithValue("@CODCLI", Trim(NumeroLabel.Text))
                    .AddWithValue("@CODCONS ", sCodigo)
                    .AddWithValue("@CONSUMIDOR ", RTrim(sNome.ToUpper))
                    .AddWithValue("@TIPOCONSUMIDOR ", "X")
                    ' An empty limit is overwritten in sLimite itself, so the field keeps "0,00"
                    ' after this method returns.
                    If sLimite = String.Empty Then
                        sLimite = "0,00"
                    End If
                    ' CDec parses the text under the current culture, and CDbl then passes the
                    ' value as a Double.
                    .AddWithValue("@VLRLIMITE ", CDbl(CDec(sLimite)))
                    .AddWithValue("@OBSERVACAO ", sObs)
                    .AddWithValue("@BLOQUEIO ", "A")
                End With
                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sSQL
                oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True)
            Else
                MessageBox.Show(Me, " Não Foi Possivel Atualizar Cliente" & sNome & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Throw New Exception("AtuDep" & vbCrLf & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Switches the editors to the header section. When Saida is checked but neither answer button
    ''' is set, it only moves focus to RespostasimRadioButton and changes nothing else, so the
    ''' answer has to be given first.
    ''' </summary>
    Private Sub cabecalho()
        Try
            If RespostasimRadioButton.Checked = False And RespostanaoRadioButton.Checked = False And SaidaRadioButton.Checked = True Then
                RespostasimRadioButton.Focus()
            Else
                ' Only the header button stays checked. sCampo = "CABECALHO" is what
                ' campoexistente uses to pick CabecalhoTextBox when it reads fixed and date
                ' fields.
                CabecalhoRadioButton.Checked = True
                CorpoRadioButton.Checked = False
                RodapeRadioButton.Checked = False
                sCampo = "CABECALHO"
                ' Which field list is loaded depends on the direction, ENTRADACABECALHO or
                ' SAIDACABECALHO; with neither direction checked, no list is loaded.
                If EntradaRadioButton.Checked Then
                    objAcrescenta("ENTRADACABECALHO")
                ElseIf SaidaRadioButton.Checked Then
                    objAcrescenta("SAIDACABECALHO")
                End If
                desativa()
                CamposListBox.Enabled = True
                CamposListBox.Focus()
                ' Selecting item 0 raises SelectedIndexChanged, which runs campoexistente for the
                ' first field when exist is True. On an empty list SetSelected throws, and the
                ' Catch rewraps that error.
                CamposListBox.SetSelected(0, True)
                sfase = True
                ' CabecalhoRadioButton was set just above and the other two cleared, so the header
                ' test is the one reached unless desativa or objAcrescenta change these buttons.
                ' F12 and F6 are enabled only when that section's layout text is not empty;
                ' otherwise they are left as they were.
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
            Throw New Exception("Cabecalho" & vbCrLf & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Finds the stored settings for the field named selecao and shows them in the editors. Each
    ''' consu entry is read as text: characters up to the first "=" are skipped, the next segment up
    ''' to "|" is the field name, and the following "|"-separated segments hold size, start, zero
    ''' fill and decimal separator. The search starts at indice (0 when it is empty) and stops at
    ''' the first entry whose name equals selecao; entries before indice are never examined.
    ''' </summary>
    Private Sub campoexistente(ByVal selecao As String, ByVal tipo As String, Optional ByVal indice As String = "")
        Dim sPosicao As String = New String(String.Empty)
        Dim sSecao As String = New String(String.Empty)
        Dim sInicial As String = New String(String.Empty)
        Dim sValorsimnao As String = New String(String.Empty)
        Dim sFinalResp As String = New String(String.Empty)
        Dim dev As Boolean = False
        ' x counts the delimiters passed in the current entry (0 before "=", 1 inside the name, 2
        ' to 5 inside the settings), and l is the character position.
        Dim x, l, verindice As Integer

        Try
            If indice <> "" Then
                verindice = Val(indice)
            End If
            While verindice < consu.Count AndAlso dev = False
                l = 0
                x = 0
                sFinalResp = ""
                ' For "K=VALOR DO LIMITE|TAMANHO=10|INICIO=5|ZEROS=SIM|CASAS DECIMAIS=,|" this
                ' loop gives sFinalResp "VALOR DO LIMITE", sPosicao "TAMANHO=10", sInicial
                ' "INICIO=5", sValorsimnao "ZEROS=SIM" and sSecao "CASAS DECIMAIS=,".
                While l < consu(verindice).ToString.Length
                    If consu(verindice).ToString.Substring(l, 1) <> "=" And x = 0 Then
                        l += 1
                    ElseIf consu(verindice).ToString.Substring(l, 1) <> "|" And x = 1 Then
                        sFinalResp &= consu(verindice).ToString.Substring(l, 1)
                        l += 1
                    ElseIf x >= 2 Then
                        ' The name test runs on the first character after the name, so a
                        ' non-matching entry is abandoned before any setting is copied. An entry
                        ' that ends right after its name is never marked as found. On a match, dev
                        ' ends the outer loop once this entry is finished.
                        If sFinalResp <> selecao Then
                            Exit While

                        End If
                        dev = True
                        If consu(verindice).ToString.Substring(l, 1) <> "|" And x = 2 Then
                            sPosicao &= consu(verindice).ToString.Substring(l, 1)
                            l += 1
                        ElseIf consu(verindice).ToString.Substring(l, 1) <> "|" And x = 3 Then
                            sInicial &= consu(verindice).ToString.Substring(l, 1)
                            l += 1
                        ElseIf consu(verindice).ToString.Substring(l, 1) <> "|" And x = 4 Then
                            sValorsimnao &= consu(verindice).ToString.Substring(l, 1)
                            l += 1
                        ElseIf consu(verindice).ToString.Substring(l, 1) <> "|" And x = 5 Then
                            sSecao &= consu(verindice).ToString.Substring(l, 1)
                            l += 1
                        Else
                            x += 1
                            l += 1
                        End If
                    Else
                        x += 1
                        l += 1
                    End If
                End While
                verindice += 1
            End While
            ' The editors are cleared on every call. A field with no stored entry, or a tipo other
            ' than CONSULTA or ALTERACAO, therefore leaves them empty.
            TamanhoTextBox.Text = String.Empty
            InicioTextBox.Text = String.Empty
            ConteudoTextBox.Text = String.Empty
            DataComboBox.Text = String.Empty
            SimRadioButton.Checked = False
            NaoRadioButton.Checked = False
            NadaRadioButton.Checked = False
            PontoRadioButton.Checked = False
            VirgulaRadioButton.Checked = False
            If dev = True AndAlso (tipo = "CONSULTA" Or tipo = "ALTERACAO") Then
                If selecao = "OBSERVAÇÃO" OrElse selecao = "HORARIO DA GERAÇÃO" OrElse selecao = "ENDEREÇO DO DEPENDENTE" OrElse selecao = "MUNICÍPIO DO DEPENDENTE" OrElse selecao = "CEP DO DEPENDENTE" OrElse selecao = "ESTADO DO DEPENDENTE" OrElse selecao = "TELEFONE DO DEPENDENTE" OrElse selecao = "CPF\CNPJ DO DEPENDENTE" OrElse selecao = "GRUPO DO DEPENDENTE" OrElse selecao = "SETOR DO DEPENDENTE" OrElse selecao = "DESCRIÇÃO DO DEPENDENTE" OrElse selecao = "IDENTIFICAÇÃO" OrElse selecao = "DATA DA GERAÇÃO" OrElse selecao = "DATA DA COMPRA" OrElse selecao = "DATA DO DEPENDENTE" OrElse selecao = "DATA DE ADMISSÃO" OrElse selecao = "CAMPO FIXO" Then
                    ' The Substring offsets drop the key prefixes: 8 characters for "TAMANHO=" and
                    ' 7 for "INICIO=", and below 6 for "ZEROS=" and 15 for "CASAS DECIMAIS=". A
                    ' segment shorter than its prefix makes Substring throw.
                    TamanhoTextBox.Text = sPosicao.Substring(8, sPosicao.Length - 8)
                    InicioTextBox.Text = sInicial.Substring(7, sInicial.Length - 7)
                    ' A fixed field has no separate stored value; its content is cut from the
                    ' current section's layout text at the stored start and size. For example,
                    ' start 5 and size 3 on "ABCDEFGHIJ" give "FGH".
                    If selecao = "CAMPO FIXO" Then
                        Select Case sCampo
                            Case "CORPO"
                                ConteudoTextBox.Text = CorpoTextBox.Text.Substring(Val(InicioTextBox.Text), Val(TamanhoTextBox.Text))

                            Case "CABECALHO"
                                ConteudoTextBox.Text = CabecalhoTextBox.Text.Substring(Val(InicioTextBox.Text), Val(TamanhoTextBox.Text))

                            Case "RODAPE"
                                ConteudoTextBox.Text = RodapeTextBox.Text.Substring(Val(InicioTextBox.Text), Val(TamanhoTextBox.Text))
                        End Select

                    ElseIf selecao = "DATA DA GERAÇÃO" Or selecao = "DATA DA COMPRA" Or selecao = "DATA DO DEPENDENTE" Or selecao = "DATA DE ADMISSÃO" Then
                        ' The date pattern is recovered by comparing each trimmed combo item with
                        ' the layout text at the stored position. The padded items from
                        ' carregadata match once their trailing spaces are trimmed.
                        Dim recup As Integer = 0
                        Select Case sCampo
                            Case "CORPO"
                                For recup = 0 To DataComboBox.Items.Count - 1
                                    If Trim(DataComboBox.Items(recup)) = CorpoTextBox.Text.Substring(Integer.Parse(sInicial.Substring(7, sInicial.Length - 7)), Integer.Parse(sPosicao.Substring(8, sPosicao.Length - 8))) Then
                                        ' Exit Select here and Exit For in the footer case both
                                        ' leave recup at the matching index. With no match, the
                                        ' For ends with recup equal to Items.Count.
                                        Exit Select
                                    End If
                                Next
                            Case "CABECALHO"
                                For recup = 0 To DataComboBox.Items.Count - 1
                                    If Trim(DataComboBox.Items(recup)) = CabecalhoTextBox.Text.Substring(Integer.Parse(sInicial.Substring(7, sInicial.Length - 7)), Integer.Parse(sPosicao.Substring(8, sPosicao.Length - 8))) Then
                                        Exit Select
                                    End If
                                Next
                            Case "RODAPE"
                                For recup = 0 To DataComboBox.Items.Count - 1
                                    If Trim(DataComboBox.Items(recup)) = RodapeTextBox.Text.Substring(Integer.Parse(sInicial.Substring(7, sInicial.Length - 7)), Integer.Parse(sPosicao.Substring(8, sPosicao.Length - 8))) Then
                                        Exit For
                                    End If
                                Next

                        End Select

                        ' When no pattern matched, the selection falls back to index 0, the empty
                        ' item that carregadata adds first.
                        If recup > Me.DataComboBox.Items.Count - 1 Then
                            DataComboBox.SelectedIndex = 0
                        Else
                            DataComboBox.SelectedIndex = recup
                        End If

                    End If
                ElseIf selecao = "TOTAL BRUTO DA COMPRA" Or selecao = "TOTAL DE DESCONTO" Or selecao = "TOTAL LÍQUIDO DA COMPRA" Or selecao = "VALOR DO LIMITE" Or selecao = "VALOR BRUTO DA COMPRA" Or selecao = "VALOR DO DESCONTO" Or selecao = "VALOR LÍQUIDO DA COMPRA" Then
                    TamanhoTextBox.Text = sPosicao.Substring(8, sPosicao.Length - 8)
                    InicioTextBox.Text = sInicial.Substring(7, sInicial.Length - 7)
                    ' Any zero-fill value other than "SIM" checks NaoRadioButton.
                    If sValorsimnao.Substring(6, sValorsimnao.Length - 6) = "SIM" Then
                        SimRadioButton.Checked = True
                        NaoRadioButton.Checked = False
                    Else
                        SimRadioButton.Checked = False
                        NaoRadioButton.Checked = True
                    End If
                    ' A blank, "." or "," separator checks Nada, Ponto or Virgula; any other text
                    ' leaves all three unchecked from the clearing above. The size shown is the
                    ' stored one, which casasdecimal raised by 1 when a separator was chosen.
                    If sSecao.Substring(15, sSecao.Length - 15) = " " Then
                        NadaRadioButton.Checked = True
                        PontoRadioButton.Checked = False
                        VirgulaRadioButton.Checked = False
                    ElseIf sSecao.Substring(15, sSecao.Length - 15) = "." Then
                        NadaRadioButton.Checked = False
                        PontoRadioButton.Checked = True
                        VirgulaRadioButton.Checked = False
                    ElseIf sSecao.Substring(15, sSecao.Length - 15) = "," Then
                        NadaRadioButton.Checked = False
                        PontoRadioButton.Checked = False
                        VirgulaRadioButton.Checked = True
                    End If
                ElseIf selecao = "TOTAL DE REGISTRO" Or selecao = "TOTAL DA LINHA" Or selecao = "CÓDIGO DO DEPENDENTE" Or selecao = "NÚMERO DO REGISTRO" Or selecao = "NÚMERO DA LINHA" Or selecao = "NÚMERO DA VENDA" Then
                    ' Counters and numbers have size, start and zero fill, but no separator.
                    TamanhoTextBox.Text = sPosicao.Substring(8, sPosicao.Length - 8)
                    InicioTextBox.Text = sInicial.Substring(7, sInicial.Length - 7)

                    If sValorsimnao.Substring(6, sValorsimnao.Length - 6) = "SIM" Then
                        SimRadioButton.Checked = True
                        NaoRadioButton.Checked = False
                    Else
                        SimRadioButton.Checked = False
                        NaoRadioButton.Checked = True
                    End If
                ElseIf selecao = "DESPREZAR LINHAS" Then
                    ' Lines to skip use only the size segment.
                    TamanhoTextBox.Text = sPosicao.Substring(8, sPosicao.Length - 8)
                End If

            End If
        Catch ex As Exception
            Throw New Exception("Campoexistente" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Assumes an item is selected: a SelectedIndex of -1 would make Items(indice) throw, and this
    ''' handler has no Try. Nothing is shown unless exist is True. Every branch below makes the same
    ''' campoexistente call, passing SelectedIndex as the start of the consu search, so the section
    ''' and direction buttons do not change the result.
    ''' </summary>
    Private Sub CamposListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CamposListBox.SelectedIndexChanged
        Dim selecao As String = New String(String.Empty)
        Dim tipo As String = New String(String.Empty)
        indice = CamposListBox.SelectedIndex
        selecao = CamposListBox.Items(indice).ToString
        If exist = True Then

            ' With neither Consulta nor Alteracao checked, tipo stays empty and campoexistente
            ' only clears the editors.
            If ConsultaRadioButton.Checked = True Then
                tipo = "CONSULTA"
            ElseIf AlteracaoRadioButton.Checked = True Then
                tipo = "ALTERACAO"
            End If


            If CabecalhoRadioButton.Checked = False And RodapeRadioButton.Checked = False And EntradaRadioButton.Checked = False Then

                campoexistente(selecao, tipo, CamposListBox.SelectedIndex)
            Else
                If EntradaRadioButton.Checked = True And CorpoRadioButton.Checked = True Then
                    campoexistente(selecao, tipo, CamposListBox.SelectedIndex)

                ElseIf EntradaRadioButton.Checked = True And (CabecalhoRadioButton.Checked = True Or RodapeRadioButton.Checked = True) Then
                    campoexistente(selecao, tipo, CamposListBox.SelectedIndex)

                Else
                    campoexistente(selecao, tipo, CamposListBox.SelectedIndex)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Appends the date patterns. Item 0 is the empty entry that campoexistente selects when no
    ''' pattern matches, and the other items are padded to ten characters, which campoexistente
    ''' trims before comparing. Items are only added, never cleared, so a second call repeats the
    ''' whole list.
    ''' </summary>
    Private Sub carregadata()

        DataComboBox.Items.Add("")
        DataComboBox.Items.Add("dd/mm/aaaa")
        DataComboBox.Items.Add("ddmmaaaa  ")
        DataComboBox.Items.Add("aaaa.mm.dd")
        DataComboBox.Items.Add("aaaa-mm-dd")
        DataComboBox.Items.Add("aaaa/mm/dd")
        DataComboBox.Items.Add("mm-dd-aaaa")
        DataComboBox.Items.Add("dd-mm-aaaa")
        DataComboBox.Items.Add("aaaammdd  ")
        DataComboBox.Items.Add("mm/dd/aa  ")
        DataComboBox.Items.Add("aa.mm.dd  ")
        DataComboBox.Items.Add("dd/mm/aa  ")
        DataComboBox.Items.Add("aa-mm-dd  ")
        DataComboBox.Items.Add("aa/mm/dd  ")
        DataComboBox.Items.Add("mm-dd-aa  ")
        DataComboBox.Items.Add("ddmmaa    ")
        DataComboBox.Items.Add("mmaa      ")
        DataComboBox.Items.Add("mmaaaa    ")
        DataComboBox.Items.Add("ddmm      ")
        DataComboBox.Items.Add("aaaamm    ")


    End Sub


    ''' <summary>
    ''' Appends the time patterns with the empty choice first. Like carregadata, it only adds items,
    ''' so calling it twice duplicates them.
    ''' </summary>
    Private Sub carregahorario()

        HorarioComboBox.Items.Add("")
        HorarioComboBox.Items.Add("hh:mm")
        HorarioComboBox.Items.Add("hh:mm:ss")
        HorarioComboBox.Items.Add("hhmm")
        HorarioComboBox.Items.Add("hhmmss")

    End Sub


    ''' <summary>
    ''' Saves the settings of a money field from the editors, storing resp as the decimal separator;
    ''' for any other svalores it does nothing. The text it builds uses the TAMANHO=, INICIO=,
    ''' ZEROS= and CASAS DECIMAIS= segments in the order campoexistente reads them back by prefix
    ''' length.
    ''' </summary>
    Private Sub casasdecimal(ByVal resp As String)
        Try
            If svalores = "TOTAL BRUTO DA COMPRA" Or svalores = "TOTAL DE DESCONTO" Or svalores = "TOTAL LÍQUIDO DA COMPRA" Or svalores = "VALOR DO LIMITE" Or svalores = "VALOR BRUTO DA COMPRA" Or svalores = "VALOR DO DESCONTO" Or svalores = "VALOR LÍQUIDO DA COMPRA" Then
                ' A point or comma takes one more position, so size 8 with a comma is stored as
                ' "TAMANHO=9|".
                If PontoRadioButton.Checked = True Or VirgulaRadioButton.Checked = True Then
                    sConteudo = "TAMANHO=" & Val(TamanhoTextBox.Text) + 1 & "|"
                Else
                    sConteudo = "TAMANHO=" & Val(TamanhoTextBox.Text) & "|"
                End If
                sConteudo &= "INICIO=" & InicioTextBox.Text & "|" & "ZEROS=" & IIf(SimRadioButton.Checked, "SIM", "NAO") & "|" & "CASAS DECIMAIS=" & resp & "|"
                ' The section key joins the trimmed number label, the direction and the section,
                ' for example "15-SAIDA-CORPO". It assigns the sSecao declared outside this
                ' method, not the local one in campoexistente.
                sSecao = Trim(NumeroLabel.Text) & "-" & IIf(SaidaRadioButton.Checked, "SAIDA", "ENTRADA") & "-" & sCampo
                ' preenchetext gets the typed size, without the separator position. The setting is
                ' only saved when the layout text was extended.
                If preenchetext(sTp, Val(TamanhoTextBox.Text)) Then
                    Grava(sConteudo, sSecao, svalores, sChaves)
                End If
                ' The zero-fill and separator buttons are cleared whether or not the setting was
                ' saved.
                SimRadioButton.Checked = False
                NaoRadioButton.Checked = False
                NadaRadioButton.Checked = False
                PontoRadioButton.Checked = False
                VirgulaRadioButton.Checked = False
            End If

        Catch ex As Exception
            Throw New Exception("CasasDecimal" & vbCrLf & ex.Message)
        End Try
    End Sub
End Class
