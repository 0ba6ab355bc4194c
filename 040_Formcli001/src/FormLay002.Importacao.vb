' Imports a fixed-width text file into dependent records of the client shown in NumeroLabel,
' following a layout string that says where each field sits on a line. Each line is cut into
' class-level fields such as sCodigo, sNome and sGrupo. Group and sector descriptions are turned
' into codes, and table rows are created for them when needed. Then recdep, atuadep or Deldep
' store the record according to sVerifica. Every dependent code handled is kept in a list so that,
' if any step throws, the rows for those codes are removed again with the "E" and "F" commands; on
' success the input file is deleted.
Partial Public Class FormLay002
    Inherits Form

    ''' <summary>
    ''' sRec is the layout. Its entries are separated by "|", and each entry is a comma list of
    ''' field name, size and 1-based start position. For the admission date a "DATA=format" token
    ''' follows, and for the code field a "SIM" or "NAO" flag follows. For example "CÓDIGO DO
    ''' DEPENDENTE,6,1,SIM|DESCRIÇÃO DO DEPENDENTE,30,7" reads the code from columns 1-6 and the
    ''' name from columns 7-36. caminho is the file to import.
    ''' </summary>
    Private Sub Inserir(ByVal sRec As String, ByVal caminho As String)
        Dim ArquivoLeitura As IO.FileStream = Nothing
        Dim fPosicao As Boolean = False
        ' Codes of records this run may have created; the Catch block walks this list to undo
        ' them.
        Dim sVet As ArrayList = New ArrayList
        Dim oTbl As DataTable = New DataTable
        Dim n As String = New String(String.Empty)
        Dim nTam As Integer = 0
        Dim nPos As Integer = 0
        Dim sCpo As String = New String(String.Empty)
        Dim sCampo As String = New String(String.Empty)
        Dim valor As String = New String(String.Empty)
        Dim regex As String = New String(String.Empty)
        Dim nPosSvr As String = New String(String.Empty)
        Dim sIndex As String = New String(String.Empty)

        Dim sGrupo1 As String = New String(String.Empty)
        Dim str As String = New String(String.Empty)
        Dim sDataAdm1 As String = New String(String.Empty)

        Dim nCont As Integer
        Dim nContCpo As Integer = 0
        Try
            ' When AbrirArquivo returns False nothing is read and only the "in use" message is
            ' shown. The loop ends only when fPosicao becomes True, and only the objFIL calls in
            ' this method can set it.
            If objFIL.AbrirArquivo(caminho, ArquivoLeitura, 5000, fPosicao) Then
                While fPosicao <> True
                    ' Keeps the form repainting during a long import by letting pending events run
                    ' between lines.
                    Application.DoEvents()
                    ' The next line lands in regex, which holds file text rather than a pattern,
                    ' and fPosicao is updated by the same call.
                    objFIL.FGets(ArquivoLeitura, regex, fPosicao)
                    ' These fields are class-level and shared with recdep, atuadep and Deldep, so
                    ' they are cleared for every line to keep one line's values out of the next.
                    ' sLimite is not in this list and keeps whatever value it already held.
                    sCodigo = String.Empty
                    sNome = String.Empty
                    sCep = String.Empty
                    sCpf = String.Empty
                    sSetor = String.Empty
                    sGrupo = String.Empty
                    sEndereco = String.Empty
                    sObs = String.Empty
                    sMun = String.Empty
                    sEstado = String.Empty
                    sTelefone = String.Empty
                    sData = String.Empty
                    sDataAdmissao = String.Empty

                    ' nContCpo picks the layout entry (1-based) and nCont the comma piece inside
                    ' it; both restart for every line.
                    nContCpo = 1
                    nCont = 1

                    'Separar campos  
                    If sRec.IndexOf("|") > 0 AndAlso regex.Trim() <> String.Empty Then
                        While True
                            str = String.Empty
                            nCont = 1
                            'Retorna as Informações do Campo Atual
                            str = oFORMAT.RetString(sRec, "|", nContCpo)

                            If str = String.Empty Then Exit While
                            'Retorna o Nome do Campo a Ser Inserido
                            sCampo = oFORMAT.RetString(str, ",", nCont)
                            'Retorna o Seu Tamanho
                            nCont += 1
                            ' CInt throws on a non-numeric size or position, which sends control
                            ' to the Catch block and undoes the whole run.
                            nTam = CInt(oFORMAT.RetString(str, ",", nCont))
                            'Retorna a Sua Posição
                            nCont += 1
                            nPos = CInt(oFORMAT.RetString(str, ",", nCont))
                            ' Layout positions are 1-based while Substring is 0-based, so position
                            ' 1 with size 10 becomes Substring(0, 10). A line shorter than nPos +
                            ' nTam makes Substring throw, with the same undo.
                            nPos -= 1
                            nCont += 1
                            ' The date format token sits right after the position, so nCont is
                            ' moved past it before any later piece is read. The "DATA=" prefix is
                            ' dropped, leaving a token such as "ddmmaaaa".
                            If UCase(sCampo) = "DATA DE ADMISSÃO" Then
                                sDataAdm1 = oFORMAT.RetString(str, ",", nCont)
                                sDataAdm1 = sDataAdm1.Replace("DATA=", "")
                                nCont += 1
                            End If

                            ' Names are matched exactly, accents and case included. An entry whose
                            ' name matches no Case reads nothing and is skipped.
                            Select Case sCampo
                                Case "CÓDIGO DO DEPENDENTE"
                                    ' sIndex is read from the piece after the position. An empty
                                    ' piece skips the trimming step and keeps the raw slice with
                                    ' its spaces.
                                    sCodigo = regex.Substring(Val(nPos), Val(nTam))
                                    sIndex = oFORMAT.RetString(str, ",", nCont)
                                    nCont += 1
                                    If sIndex = String.Empty Then Exit Select

                                    ' With "NAO" the code is trimmed and cut to at most nTam
                                    ' characters, and never more than 15: "  ABC123  " with size
                                    ' 10 gives "ABC123". With "SIM" the code is trimmed, cut to
                                    ' nTam, then handed to PadL with nTam and "0".
                                    If sIndex = "NAO" Then
                                        sCodigo = Trim(sCodigo)
                                        If nTam > 15 Then nTam = 15
                                        If sCodigo.Length > nTam Then
                                            sCodigo = Trim(sCodigo.Substring(0, nTam))
                                        End If
                                    ElseIf sIndex = "SIM" Then
                                        sCodigo = Trim(sCodigo)
                                        If sCodigo.Length > nTam Then
                                            sCodigo = sCodigo.Substring(0, nTam)
                                        End If
                                        sCodigo = oFORMAT.PadL(sCodigo, nTam, "0"c)
                                    End If
                                Case "DESCRIÇÃO DO DEPENDENTE"
                                    sNome = Trim(regex.Substring(Val(nPos), Val(nTam)).ToUpper)

                                ' This entry reads no flag of its own. It uses sIndex as last set
                                ' by a CÓDIGO DO DEPENDENTE entry, on this line or an earlier one.
                                ' With "NAO", Val turns "00150" into 150, so sLimite holds "150".
                                Case "VALOR DO LIMITE"
                                    sLimite = regex.Substring(Val(nPos), Val(nTam))
                                    If sIndex = String.Empty Then Exit Select

                                    If sIndex = "NAO" Then
                                        sLimite = Val(Trim(sLimite))
                                    ElseIf sIndex = "SIM" Then
                                        sLimite = oFORMAT.PadL(sLimite, Val(nTam), "0"c)
                                    End If

                                Case "OBSERVAÇÃO"
                                    sObs = regex.Substring(Val(nPos), Val(nTam))
                                Case "ENDEREÇO DO DEPENDENTE"
                                    sEndereco = regex.Substring(Val(nPos), Val(nTam))
                                Case "MUNICÍPIO DO DEPENDENTE"
                                    sMun = regex.Substring(Val(nPos), Val(nTam))
                                Case "CEP DO DEPENDENTE"
                                    sCep = regex.Substring(Val(nPos), Val(nTam))
                                Case "ESTADO DO DEPENDENTE"
                                    sEstado = regex.Substring(Val(nPos), Val(nTam))
                                Case "TELEFONE DO DEPENDENTE"
                                    sTelefone = regex.Substring(Val(nPos), Val(nTam))
                                Case "CPF\CNPJ DO DEPENDENTE"
                                    sCpf = regex.Substring(Val(nPos), Val(nTam))
                                Case "GRUPO DO DEPENDENTE"
                                    sGrupo = regex.Substring(Val(nPos), Val(nTam))
                                    ' An empty result from GetCodTab means no code is known for
                                    ' this description, so a new code is picked and inserted.
                                    sGrupo1 = TorneRia.Diversos.GetCodTab(sGrupo, "GRUPO", "")
                                    If sGrupo1 = String.Empty Then
                                        Dim y As Integer = 1
                                        ' Codes 1 to 99 are tried in order with the "A" query, and
                                        ' the first y for which GenericReadSql returns False
                                        ' becomes the new code.
                                        For y = 1 To 99
                                            'Consulta Existencia 
                                            n = TorneRia.ComandoTxt.LayOut_Cliente("A", y)
                                            oTbl = Nothing
                                            oComando.Connection = Conexao.GenericCommand.GenericConnection
                                            oComando.CommandText = n
                                            If oADOGeneric.GenericReadSql(oTbl, oComando, "Cliente", Nothing, True) = False Then
                                                sGrupo1 = y
                                                Exit For
                                            End If
                                        Next
                                        'Insere Dados
                                        n = TorneRia.ComandoTxt.LayOut_Cliente("B", "")
                                        oComando.Parameters.Clear()
                                        With oComando.Parameters
                                            .AddWithValue("@CODIGO", sGrupo1)
                                            ' The description is stored upper-cased. It is
                                            ' right-trimmed when it starts with a non-space and
                                            ' left-trimmed otherwise, so "VENDAS   " and "
                                            ' VENDAS" both become "VENDAS". A zero-size slice
                                            ' makes Substring(0, 1) throw and rolls the run back.
                                            .AddWithValue("@DESCRICAO", IIf(sGrupo.Substring(0, 1) <> " ", RTrim(sGrupo.ToUpper), LTrim(sGrupo.ToUpper)))
                                        End With
                                        oComando.Connection = Conexao.GenericCommand.GenericConnection
                                        oComando.CommandText = n
                                        oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True)
                                        ' From here on sGrupo holds the code, not the description,
                                        ' for recdep or atuadep.
                                        sGrupo = sGrupo1
                                    Else
                                        sGrupo = sGrupo1
                                    End If
                                ' Follows the same lookup-or-create steps as the group, using the
                                ' "C" and "D" commands. The code is sent as the number from Val
                                ' rather than as text.
                                Case "SETOR DO DEPENDENTE"
                                    sSetor = regex.Substring(Val(nPos), Val(nTam))
                                    'Consulta/Insere Tabela Sertor
                                    sGrupo1 = TorneRia.Diversos.GetCodTab(sSetor, "SETOR", "")
                                    If sGrupo1 = String.Empty Then
                                        Dim y As Integer = 1
                                        For y = 1 To 99
                                            'Consulta Existencia 
                                            n = TorneRia.ComandoTxt.LayOut_Cliente("C", y)
                                            oTbl = Nothing
                                            oComando.Connection = Conexao.GenericCommand.GenericConnection
                                            oComando.CommandText = n
                                            If oADOGeneric.GenericReadSql(oTbl, oComando, "Cliente", Nothing, True) = False Then
                                                sGrupo1 = y
                                                Exit For
                                            End If
                                        Next
                                        'Insere Dados
                                        n = TorneRia.ComandoTxt.LayOut_Cliente("D", "")
                                        oComando.Parameters.Clear()
                                        With oComando.Parameters
                                            .AddWithValue("@CODIGO", Val(sGrupo1))
                                            .AddWithValue("@DESCRICAO", IIf(sSetor.Substring(0, 1) <> " ", RTrim(sSetor.ToUpper), LTrim(sSetor.ToUpper)))
                                        End With
                                        oComando.Connection = Conexao.GenericCommand.GenericConnection
                                        oComando.CommandText = n
                                        oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True)
                                        ' sSetor now holds the sector code rather than its
                                        ' description.
                                        sSetor = sGrupo1
                                    Else
                                        sSetor = sGrupo1
                                    End If
                                Case "DATA DO DEPENDENTE"
                                    sData = regex.Substring(Val(nPos), Val(nTam))
                                Case "DATA DE ADMISSÃO"
                                    ' Apart from dd/mm/aaaa, which goes through oData.CToS, each
                                    ' branch builds year, month and day with no separators. A
                                    ' format not listed leaves sDataAdmissao empty from the reset
                                    ' above.
                                    Select Case Trim(sDataAdm1)
                                        Case "dd/mm/aaaa"
                                            'dd/mm/aaaa
                                            sDataAdmissao = oData.CToS(regex.Substring(Val(nPos), Val(nTam)))
                                        Case "ddmmaaaa"
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam))
                                            ' "25121998" becomes "1998" & "12" & "25" =
                                            ' "19981225".
                                            sDataAdmissao = sDataAdmissao.Substring(4, 4) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2)
                                        Case "aaaa.mm.dd"
                                            'aaaa.mm.dd
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace(".", "")
                                        Case "aaaa-mm-dd"
                                            'aaaa-mm-dd
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("-", "")
                                        Case "aaaa/mm/dd"
                                            'aaaa/mm/dd
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("/", "")
                                        Case "mm-dd-aaaa"
                                            'mm-dd-aaaa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("-", "")
                                            ' The dashes are removed first, so "12-25-1998" gives
                                            ' "12251998". It is then reordered to "19981225".
                                            sDataAdmissao = sDataAdmissao.Substring(4, 4) & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2)
                                        Case "dd-mm-aaaa"
                                            'dd-mm-aaaa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("-", "")
                                            sDataAdmissao = sDataAdmissao.Substring(4, 4) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2)
                                        Case "aaaammdd"
                                            'aaaammdd
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam))
                                        Case "mm/dd/aa"
                                            'mm/dd/aa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("/", "")
                                            ' A two-digit year gets its century by comparing it
                                            ' with the last two digits of the current year. When
                                            ' the current year ends in 24, "12/31/99" has 99 > 24
                                            ' and gives "19991231". "01/15/10" has 10 <= 24 and
                                            ' gives "20" & "10" & "01" & "15" = "20100115". Every
                                            ' two-digit-year format below uses the same rule.
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(4, 2)) Then
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(4, 2) & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2)
                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & (sDataAdmissao.Substring(4, 2)) & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2)
                                            End If
                                        Case "aa.mm.dd"
                                            'aa.mm.dd
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace(".", "")
                                            ' Here the year comes first: "98.07.04" becomes
                                            ' "980704", then "19980704" when 98 is above the
                                            ' current two-digit year.
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(0, 2)) Then
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(4, 2)

                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & (sDataAdmissao.Substring(0, 2)) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(4, 2)

                                            End If
                                        Case "dd/mm/aa"
                                            'dd/mm/aa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("/", "")
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(4, 2)) Then
                                                ' Day and month are put into year-month-day order:
                                                ' "04/07/98" gives "19980704" under the same century
                                                ' rule.
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(4, 2) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2)
                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & (sDataAdmissao.Substring(4, 2)) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2)

                                            End If
                                        Case "aa-mm-dd"
                                            'aa-mm-dd
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("-", "")
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(0, 2)) Then
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(4, 2)
                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & (sDataAdmissao.Substring(0, 2)) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(4, 2)
                                            End If
                                        Case "aa/mm/dd"
                                            'aa/mm/dd
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("/", "")
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(0, 2)) Then
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(4, 2)
                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & (sDataAdmissao.Substring(0, 2)) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(4, 2)
                                            End If
                                        Case "mm-dd-aa"
                                            'mm-dd-aa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)).Replace("-", "")
                                            ' "07-04-98" loses its dashes, and month and day are
                                            ' kept in that order after the year, giving "19980704"
                                            ' under the same rule.
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(4, 2)) Then
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(4, 2) & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2)
                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & (sDataAdmissao.Substring(4, 2)) & sDataAdmissao.Substring(0, 2) & sDataAdmissao.Substring(2, 2)
                                            End If
                                        Case "ddmmaa"
                                            'ddmmaa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam))
                                            ' Same as dd/mm/aa without separators: "040798" gives
                                            ' "19980704".
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(4, 2)) Then
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(4, 2) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2)

                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & (sDataAdmissao.Substring(4, 2)) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2)

                                            End If
                                        Case "mmaa"
                                            'mmaa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam))
                                            If Val(Date.Now.Year.ToString.Substring(2, 2)) < Val(sDataAdmissao.Substring(2, 2)) Then
                                                ' Only month and year are given, so the day is set
                                                ' to "01": "0385" gives "19850301" when 85 is above
                                                ' the current two-digit year.
                                                sDataAdmissao = "19" & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2) & "01"
                                            Else
                                                sDataAdmissao = Date.Now.Year.ToString.Substring(0, 2) & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2) & "01"
                                            End If
                                        Case "mmaaaa"
                                            'mmaaaa
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam))
                                            ' "031998" gives "1998" & "03" & "01" = "19980301".
                                            sDataAdmissao = sDataAdmissao.Substring(2, 4) & sDataAdmissao.Substring(0, 2) & "01"
                                        Case "ddmm"
                                            'ddmm
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam))
                                            ' The current year is used, so "2512" gives the
                                            ' current year followed by "1225".
                                            sDataAdmissao = Date.Now.Year.ToString & sDataAdmissao.Substring(2, 2) & sDataAdmissao.Substring(0, 2)
                                        Case "aaaamm"
                                            'aaaamm
                                            sDataAdmissao = regex.Substring(Val(nPos), Val(nTam)) & "01"

                                    End Select

                            End Select
                            ' Moves on to the next layout entry; nCont starts over at 1 for it.
                            nContCpo += 1
                        End While
                    ElseIf regex.Trim() = String.Empty Then
                        ' A line that is empty or holds only spaces is skipped without saving anything.
                        Continue While
                    End If

                    'INSERE DADOS  
                    oTbl = Nothing
                    ' When the line gave no code, geracodigodep is called with sCodigo and the
                    ' client number from NumeroLabel before the existence check.
                    If sCodigo = String.Empty Then
                        TorneRia.SFuncoes.geracodigodep(sCodigo, NumeroLabel.Text)
                    End If
                    'Verifica Existencia
                    selecao(n, sCodigo)
                    'Grava Para Deletar Se Não Concluir Com Sucesso  
                    sVet.Add(sCodigo)
                    'Verifica Atualização da Clientes Existentes
                    Application.DoEvents()

                    'Atualizar
                    If sVerifica = "Atualizar" Then
                        'Verifica Existencia 
                        oComando.Connection = Conexao.GenericCommand.GenericConnection
                        oComando.CommandText = n
                        ' A True read means the dependent is already stored. Its code is dropped
                        ' from sVet so a later failure does not delete a record that existed
                        ' before this run. sCodigo then takes cod_consumidor from the first row,
                        ' if there is one.
                        If oADOGeneric.GenericReadSql(oTbl, oComando, "Cliente", Nothing, True) = True Then
                            sVet.RemoveAt(sVet.Count - 1)
                            If oTbl.Rows.Count > 0 Then
                                sCodigo = CStr(oTbl.Rows(0)!cod_consumidor)
                            End If
                            'Atualiza Dados   
                            atuadep()
                        Else
                            'Insere Dados 
                            recdep()
                        End If

                    ElseIf sVerifica = "Substituir" Then
                        ' Deldep runs only while del is False. del is set back to False when the
                        ' file finishes or fails. Any other sVerifica value saves nothing for the
                        ' line.
                        If del = False Then
                            'Exclui Banco de Dados
                            Deldep()
                        End If
                        'Insere Dados 
                        recdep()
                    End If
                End While

                ' Resets del before the stream closes, so the next import starts with del False.
                del = False
                ArquivoLeitura.Close()
                ArquivoLeitura.Dispose()
                MessageBox.Show(Me, "Entrada Concluída.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                'Apaga Arquivo
                IO.File.Delete(caminho)
                If lMsg.Visible = True Then
                    lMsg.Close()
                    Me.Refresh()
                End If
            Else
                'Atenção para erro de leitura do arquivo
                MessageBox.Show(Me, "Erro ao Ler Arquivo " & caminho & ", em Uso por Outro Usuário !", "Erro de Leitura", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' Any exception raised in the loop lands here. del is reset, the stream and progress
            ' form are closed and the error is shown before the undo pass.
            del = False
            ArquivoLeitura.Close()
            ArquivoLeitura.Dispose()
            If lMsg.Visible = True Then
                lMsg.Close()

            End If
            MessageBox.Show(Me, "Não Foi Possivel Processar Arquivo de Entrada " & caminho, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' For each code still in sVet, the "E" command runs with the client number and that
            ' code. The "F" command runs with the same parameters only when "E" reports True.
            ' Codes that were dropped under "Atualizar" are not touched.
            For x = 0 To sVet.Count - 1
                sCodigo = sVet.Item(x).ToString
                n = TorneRia.ComandoTxt.LayOut_Cliente("E", "")
                oComando.Parameters.Clear()
                With oComando.Parameters
                    .AddWithValue("@CODCLI", Trim(NumeroLabel.Text))
                    .AddWithValue("@CODCONS", sCodigo)
                End With
                oComando.Connection = Conexao.GenericCommand.GenericConnection
                oComando.CommandText = n
                If oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True) = True Then
                    n = TorneRia.ComandoTxt.LayOut_Cliente("F", "")
                    oComando.Parameters.Clear()
                    With oComando.Parameters
                        .AddWithValue("@CODCLI", Trim(NumeroLabel.Text))
                        .AddWithValue("@CODCONS", sCodigo)
                    End With
                    oComando.Connection = Conexao.GenericCommand.GenericConnection
                    oComando.CommandText = n
                    oADOGeneric.GenericExecSqlNonQuery(oComando, False, False, True, True)
                End If
            Next
            Exit Sub
        End Try
    End Sub
End Class
