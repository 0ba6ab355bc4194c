Imports System.IO

Imports Auxiliares.Publicas

Imports Conexao
Imports Conexao.ADOSeven
Partial Public Module Publicas

    ''' <summary>
    ''' Writes the export file for codCliente and reports success. sOrdem picks the body order
    ''' ("CÓDIGO", "NOME" or "DATA") unless a totalling field forces grouping. When Cconvenio is
    ''' "O", the grid rows whose MARCAR cell is True supply sale numbers from their coluna1 cell.
    ''' When it is "V", sDigito and sLoja become query filters. sDigito "-" and sLoja "" mean no
    ''' filter; either one, when given, is also appended to the file name. Errors are caught and
    ''' shown in a message box, so the caller sees only the Boolean result.
    ''' </summary>
    Public Function GeraTxtLayout(ByVal codCliente As String, ByVal sOrdem As String, ByVal vendaDataGridView As DataGridView, Optional ByVal Cconvenio As Char = "O"c, Optional ByVal sDigito As String = "-", Optional ByVal sLoja As String = "") As Boolean
        Dim sComm As String = ""
        Dim sLayout As String = ""
        Dim dtInfo As New DataTable
        Dim GenCMD As New GenericCommand
        Dim myList As New List(Of Cabecalho)
        Dim myListSec As New List(Of Cabecalho)
        Dim myListAux As New List(Of Cabecalho)
        Dim myListRod As New List(Of Cabecalho)
        Dim myListCorpo As New List(Of Cabecalho)
        Dim myReg As Cabecalho
        Dim gensql As New GenericSql
        ' Output stream opened by osFile.CriarArquivo; it is closed after the footer on success,
        ' or in the Catch block when an error occurs after it was opened.
        Dim arquivo As FileStream = Nothing ' arquivo dos dados 
        Dim I, j, o, k, kk, kj As Integer
        Dim sLayOutDado As String
        ' mySeparador splits a layout entry into its field name and its NAME=value attributes;
        ' obser joins the parts of the section names.
        Dim mySeparador, obser As Char
        Dim sCabecarho As String = ""
        Dim scorpo As String = ""
        Dim sFile As String = ""
        Dim scabeca As String = ""
        Dim sRodape As String = ""
        Dim sDado As String = ""
        Dim sdadoDecimal As Decimal = New Decimal
        Dim sValorTT As Decimal = New Decimal
        Dim sValorLiquido As Decimal = New Decimal
        Dim sdadoData As Date = New Date
        ' Becomes True when any body field carries TOTALIZA=S. From then on, for the whole run,
        ' the value fields sum every row of a dependent into one line, and the query is ordered by
        ' name and dependent.
        Dim MaisDeUm As Boolean = False
        ' Counts the lines written so far; the body field "NÚMERO DA LINHA" prints it.
        Dim linhasTotal As Integer = 0
        ' Serves first as the buffer for the header line being built, then as the SQL text of the
        ' body query, and then as the buffer for each body line and for the footer line.
        Dim sQuebraLinha As String = ""
        ' Set to "D" or "I" by the body attributes DEPENDENTE and IDENTIFICAÇÃO; the last of them
        ' that is read decides the value. "I" adds FLAG_CRM to the ordering and also ends a group
        ' when NRO_CRM changes.
        Dim TipoIdent As String = ""
        Dim mostraDebug As String = ""

        Dim sFileIni As String = ""

        Dim arrColuns As New ArrayList()

        Dim strConsumidor As String

        ' Named parameters collected while the WHERE text is built; they are added to GenCMD after
        ' the fixed parameters.
        Dim parametrosFiltro As New List(Of KeyValuePair(Of String, Object))

        Try

            ' Progress window that stays visible during generation; every exit path below disposes
            ' it.
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Carregando Informações do Layout..."
            oMsg.Show()
            oMsg.Refresh()

            Application.DoEvents()

            ' Default result; it is set to True only after the footer has been written and the
            ' file closed.
            GeraTxtLayout = False

            obser = "-"
            mySeparador = "|"

            'ajusta o ini do layout
            sFileIni = Application.StartupPath
            ' The result is concatenated directly with the ini file names below, so it must end
            ' with the separator passed here.
            objAUX.AjeitaPath(sFileIni, "\")

            strConsumidor = sFileIni & "Apotheke.ini"
            sFileIni = sFileIni & "layout.ini"

            ' With codCliente "123" this gives "123-SAIDA-", so the sections read are
            ' "123-SAIDA-CABECALHO", "123-SAIDA-CORPO" and "123-SAIDA-RODAPE".
            sLayout = codCliente & obser & "SAIDA" & obser

            'pega as persistencias deste cliente

            'pego todo o cabeçalho
            objINI.VarIni(sLayout & "CABECALHO", Nothing, scabeca, sFileIni, "R")
            ' Fills arrColuns with the header entries as "KEY=value" strings, which the header
            ' loop splits at the first "=".
            objINI.oldLerSecao(sLayout & "CABECALHO", arrColuns, sFileIni, True)
            ' The CAMINHO key of the body section gives the path of the output file.
            objINI.VarIni(sLayout & "CORPO", "CAMINHO", sFile, sFileIni, "R")
            objINI.VarIni(sLayout & "CORPO", Nothing, scorpo, sFileIni, "R")
            objINI.VarIni(sLayout & "RODAPE", Nothing, sRodape, sFileIni, "R")

            ' DEBUG/MOSTRA set to "S" in any letter case shows a message box at each stage and the
            ' exception text on failure.
            objINI.VarIni("DEBUG", "MOSTRA", mostraDebug, sFileIni, "R")

            If mostraDebug.ToUpper = "S" Then
                MessageBox.Show("Arquivo " & sFileIni)
                MessageBox.Show("caminho " & sFile)
                MessageBox.Show("corpo " & scorpo)
            End If

            'verifica se existe pipe
            If sFile.IndexOf("|") > -1 Then
                sFile = sFile.Remove(sFile.IndexOf("|"), 1)
            End If

            'adiciona loja ao nome do arquivo se solicitado
            If sLoja <> "" Then
                ' The store code goes before the extension: "C:\X\VENDA.TXT" with sLoja "05"
                ' becomes "C:\X\VENDA05.TXT".
                sFile = sFile.Replace(".TXT", "") & Trim(sLoja) & ".TXT"
            End If

            'adiciona digito dependente ao nome do arquivo se solicitado
            If sDigito <> "-" Then
                sFile = sFile.Replace(".TXT", "") & Trim(sDigito) & ".TXT"
            End If

            If mostraDebug.ToUpper = "S" Then
                MessageBox.Show("Arquivo2 " & sFileIni)
            End If

            ' Generation happens only when at least one of the three sections has keys; otherwise
            ' the user is told that no output layout exists for this client.
            If scabeca <> String.Empty OrElse scorpo <> String.Empty OrElse sRodape <> String.Empty Then

                ' Deleting any earlier file means each run starts from an empty file; a failed
                ' delete is ignored and left to CriarArquivo.
                Try
                    'apaga o arquivo se existir
                    If IO.File.Exists(sFile) = True Then
                        IO.File.Delete(sFile)
                    End If
                Catch ex As Exception

                End Try

                If mostraDebug.ToUpper = "S" Then
                    MessageBox.Show("Criando Arquivo ! ")
                End If

                If osFile.CriarArquivo(sFile, arquivo, 10000) = True Then

                    If mostraDebug.ToUpper = "S" Then
                        MessageBox.Show("Arquivo Criado !")
                    End If

                    ' Every later write goes through osFile.AddText after this seek to the end of
                    ' the stream.
                    arquivo.Seek(0, SeekOrigin.End)
                    ' myReg is reset before each entry is parsed, so attributes missing from one
                    ' entry do not keep the previous entry's values.
                    IniStruct(myReg)

                    If mostraDebug.ToUpper = "S" Then
                        MessageBox.Show("Verificando Estrutura !")
                    End If

                    oMsg.lblMSG.Text = "Aguarde, Gerando Arquivo TXT..."
                    oMsg.Refresh()

                    Application.DoEvents()

                    If mostraDebug.ToUpper = "S" Then
                        MessageBox.Show("Verificando Caminho !")
                    End If

                    ' Each arrColuns item is split at its first "=": the key is on the left and
                    ' the layout entry on the right. For example, "01=DATA DA
                    ' GERAÇÃO|INICIO=0|TAMANHO=8|DATA=DDMMAAAA" gives the entry "DATA DA
                    ' GERAÇÃO|INICIO=0|TAMANHO=8|DATA=DDMMAAAA".
                    For iLocal = 0 To arrColuns.Count - 1
                        sCabecarho = arrColuns(iLocal).ToString.Substring((arrColuns(iLocal).ToString.IndexOf("=") + 1), arrColuns(iLocal).ToString.Length - (arrColuns(iLocal).ToString.IndexOf("=") + 1))
                        Dim chaveCabecalho As String = arrColuns(iLocal).ToString.Substring(0, arrColuns(iLocal).ToString.IndexOf("=")).ToUpper

                        ' A key named CAMINHO gets "CAMINHO" as its field name. When such an entry
                        ' has no fixed content, it marks the end of a header line in the assembly
                        ' loop below.
                        If chaveCabecalho = "CAMINHO" Then
                            sCabecarho = "CAMINHO|" & sCabecarho
                        End If

                        ' Header entries are parsed unless the header section's key list reads
                        ' CORPO; the body and footer loops instead skip when it reads CABECALHO.
                        If scabeca.Trim.ToUpper <> "CORPO" Then

                            ' The piece before the first "|" is the field name; the later pieces
                            ' are NAME=value attributes, split at "=" into sComm (value) and
                            ' sLayOutDado (name).
                            sLayOutDado = objSTR.RetString(sCabecarho, mySeparador, 1)

                            myReg.ds_campo = sLayOutDado
                            k = objSTR.Occurs(sCabecarho, mySeparador)

                            'pega as colunas
                            For j = 2 To k
                                sLayOutDado = objSTR.RetString(sCabecarho, mySeparador, j)
                                sComm = objSTR.RetString(sLayOutDado, "=", 2)
                                sLayOutDado = objSTR.RetString(sLayOutDado, "=", 1)

                                ' Header and footer attribute names must match in upper case
                                ' exactly, unlike the body, which upper-cases them; an unknown
                                ' name is ignored.
                                Select Case sLayOutDado
                                    Case "TAMANHO"
                                        myReg.id_tamanho = sComm
                                    Case "INICIO"
                                        myReg.id_inicio = sComm
                                    Case "ZEROS"
                                        myReg.id_zeros = sComm
                                    Case "CASAS DECIMAIS"
                                        ' Trimmed because this text later replaces the comma of
                                        ' every formatted number of the field.
                                        myReg.id_decimal = sComm.Trim
                                    Case "DATA"
                                        myReg.tp_Formato = sComm
                                    Case "CAMPO FIXO"
                                        ' Fixed content makes the entry print its own text instead
                                        ' of acting as a line break or being skipped.
                                        myReg.ds_Conteudo = sComm
                                End Select
                            Next
                            myList.Add(myReg)

                            IniStruct(myReg)
                        End If

                    Next

                    If mostraDebug.ToUpper = "S" Then
                        MessageBox.Show("Verificando Corpo !")
                    End If

                    IniStruct(myReg)

                    'pego todo o corpo
                    For I = 1 To objSTR.Occurs(scorpo, Chr(0))
                        objINI.VarIni(sLayout & "CORPO", objSTR.RetString(scorpo, Chr(0), I), sCabecarho, sFileIni, "R")
                        If scabeca.Trim.ToUpper <> "CABECALHO" Then

                            sLayOutDado = objSTR.RetString(sCabecarho, mySeparador, 1)
                            myReg.ds_campo = sLayOutDado
                            k = objSTR.Occurs(sCabecarho, mySeparador)
                            'pega as colunas
                            For j = 2 To k

                                sLayOutDado = objSTR.RetString(sCabecarho, mySeparador, j)

                                sComm = objSTR.RetString(sLayOutDado, "=", 2)
                                sLayOutDado = objSTR.RetString(sLayOutDado, "=", 1)

                                ' Body attribute names are upper-cased before matching, so
                                ' "tamanho" and "TAMANHO" are treated alike.
                                Select Case sLayOutDado.ToUpper
                                    Case "TAMANHO"
                                        myReg.id_tamanho = sComm
                                    Case "INICIO"
                                        myReg.id_inicio = sComm
                                    Case "ZEROS"
                                        myReg.id_zeros = sComm
                                    Case "CASAS DECIMAIS"
                                        myReg.id_decimal = sComm.Trim
                                    Case "DATA"
                                        myReg.tp_Formato = sComm
                                    Case "CAMPO FIXO"
                                        myReg.ds_Conteudo = sComm
                                    ' One body field with TOTALIZA=S is enough to switch the whole
                                    ' run to grouped output.
                                    Case "TOTALIZA"
                                        myReg.tp_Totaliza = sComm
                                        If sComm = "S" Then
                                            MaisDeUm = True
                                        End If
                                    ' Only DEPENDENTE marks the record itself; both attributes set
                                    ' TipoIdent, which is shared by all fields.
                                    Case "DEPENDENTE"
                                        myReg.tp_Dependente = "D"
                                        TipoIdent = "D"
                                    Case "IDENTIFICAÇÃO"
                                        TipoIdent = "I"
                                End Select
                            Next
                            myListCorpo.Add(myReg)

                            IniStruct(myReg)
                        End If

                    Next

                    If mostraDebug.ToUpper = "S" Then
                        MessageBox.Show("Verificando Rodapé !")
                    End If

                    IniStruct(myReg)

                    'pego o rodape
                    For I = 1 To objSTR.Occurs(sRodape, Chr(0))
                        objINI.VarIni(sLayout & "RODAPE", objSTR.RetString(sRodape, Chr(0), I), sCabecarho, sFileIni, "R")
                        If scabeca.Trim.ToUpper <> "CABECALHO" Then

                            sLayOutDado = objSTR.RetString(sCabecarho, mySeparador, 1)
                            myReg.ds_campo = sLayOutDado

                            k = objSTR.Occurs(sCabecarho, mySeparador)
                            'pega as colunas
                            For j = 2 To k
                                o = 0
                                sLayOutDado = objSTR.RetString(sCabecarho, mySeparador, j)

                                sComm = objSTR.RetString(sLayOutDado, "=", 2)
                                sLayOutDado = objSTR.RetString(sLayOutDado, "=", 1)
                                Select Case sLayOutDado
                                    Case "TAMANHO"
                                        myReg.id_tamanho = sComm
                                    Case "INICIO"
                                        myReg.id_inicio = sComm
                                    Case "ZEROS"
                                        myReg.id_zeros = sComm
                                    Case "CASAS DECIMAIS"
                                        myReg.id_decimal = sComm.Trim
                                    Case "DATA"
                                        myReg.tp_Formato = sComm
                                    Case "CAMPO FIXO"
                                        myReg.ds_Conteudo = sComm
                                End Select
                            Next
                            myListRod.Add(myReg)

                            IniStruct(myReg)
                        End If

                    Next

                    If mostraDebug.ToUpper = "S" Then
                        MessageBox.Show("Verificando Cabecalho !")
                    End If

                    ' Header values are filled into copies of the parsed records, and those copies
                    ' are collected in myListAux for assembly. Fields not named here keep the
                    ' fixed content they were parsed with, or none.
                    For Each myReg In myList
                        Select Case myReg.ds_campo.ToUpper
                            Case "TOTAL BRUTO DA COMPRA"
                                GetVlrTodasVendas(codCliente, sValorTT)
                                ' The Decimal becomes text with the current culture's separator.
                                ' In a culture that writes a comma, 1234.5 becomes "1234,5", which
                                ' is then turned into "1234.5" when the field's CASAS DECIMAIS is
                                ' ".".
                                myReg.ds_Conteudo = sValorTT
                            Case "TOTAL DE DESCONTO"
                                GetDscTodasVendas(codCliente, sdadoDecimal)
                                myReg.ds_Conteudo = sdadoDecimal
                            Case "TOTAL LÍQUIDO DA COMPRA"
                                GetValoresTodasVendas(codCliente, sdadoDecimal, sValorTT)
                                ' Net total is gross minus discount, for example 150.00 − 12.50 =
                                ' 137.50.
                                sValorLiquido = sValorTT - sdadoDecimal
                                myReg.ds_Conteudo = sValorLiquido

                            Case "TOTAL DE REGISTRO"
                                ' GetVendaCliente also fills dtInfo, which is why dtInfo is
                                ' cleared before the body query is read into it.
                                myReg.ds_Conteudo = GetVendaCliente(codCliente, "A"c, dtInfo)
                            Case "DATA DA GERAÇÃO"
                                sDado = FormatarData(Date.Now, myReg.tp_Formato)
                                myReg.ds_Conteudo = sDado
                            Case "HORARIO DA GERAÇÃO"
                                sDado = FormatarHora(Date.Now.TimeOfDay, myReg.tp_Formato)

                                myReg.ds_Conteudo = sDado
                            Case "TOTAL DA LINHA"
                                ' An empty but non-Nothing content makes the field go through
                                ' padding and placement instead of being skipped.
                                myReg.ds_Conteudo = ""
                        End Select

                        myListAux.Add(myReg)
                    Next

                    sQuebraLinha = String.Empty

                    IniStruct(myReg)

                    ' Header assembly. Each field with content gets its comma replaced, is padded
                    ' on the left to TAMANHO with "0" when ZEROS=SIM (otherwise with spaces), and
                    ' is placed at INICIO. If INICIO equals the current length, the field is
                    ' appended. If INICIO is beyond it, spaces are added first: with a length of 5
                    ' and INICIO 8, three spaces are added and a three-character field ends at 11.
                    ' A field whose INICIO falls inside text already placed is not written.
                    For k = 0 To myListAux.Count - 1

                        IniStruct(myReg)
                        myReg = myListAux.Item(k)

                        'preenche o dado lido para dar init
                        If myReg.ds_Conteudo IsNot Nothing Then
                            If myReg.id_decimal IsNot Nothing Then
                                myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                            End If
                            If myReg.id_zeros = "SIM" Then
                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                            Else
                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                            End If

                            If Integer.Parse(myReg.id_inicio) = sQuebraLinha.Length Then
                                sQuebraLinha = sQuebraLinha.Insert(CType(myReg.id_inicio, Integer), myReg.ds_Conteudo)
                            ElseIf Integer.Parse(myReg.id_inicio) > sQuebraLinha.Length Then
                                kk = Integer.Parse(myReg.id_inicio) - sQuebraLinha.Length
                                While kk > 0
                                    sQuebraLinha = sQuebraLinha.Insert(sQuebraLinha.Length, " ")
                                    kk = kk - 1
                                End While
                                sQuebraLinha = sQuebraLinha.Insert(CType(myReg.id_inicio, Integer), myReg.ds_Conteudo)
                            End If
                        Else
                            ' An entry without content named CAMINHO writes the line built so far
                            ' with CRLF and starts a new one. Header text after the last such
                            ' marker is never written, and entries without content that have other
                            ' names add nothing.
                            If myReg.ds_campo = "CAMINHO" Then
                                linhasTotal = linhasTotal + 1
                                osFile.AddText(arquivo, sQuebraLinha & vbCrLf)
                                sQuebraLinha = String.Empty
                            End If
                        End If
                    Next

                    'como o corpo agora é uma tabela eu gero toda a primeira query ja 
                    'agilizando a montagem

                    If Cconvenio.ToString.ToUpper = "O" Or Cconvenio.ToString.ToUpper = "V" Then
                        sQuebraLinha = ComandoTxt.layout

                        If CStr(Cconvenio) = "O" Then
                            ' Each marked row adds a parameter named after its row index, so the
                            ' names stay unique. The first marked row opens "( TB_VENDAS.NRO_VENDA
                            ' = …" with WHERE or AND, depending on whether the text already holds
                            ' WHERE, and later rows add "or". With rows 0 and 3 marked this gives
                            ' "… ( … = @FILTRO_VENDA0 or … = @FILTRO_VENDA3", which is closed
                            ' further down.
                            For j = 0 To vendaDataGridView.RowCount - 1
                                If vendaDataGridView.Rows(j).Cells("MARCAR").Value = True Then
                                    parametrosFiltro.Add(New KeyValuePair(Of String, Object)("@FILTRO_VENDA" & j, Convert.ToString(vendaDataGridView.Rows(j).Cells("coluna1").Value)))
                                    If UCase(sQuebraLinha).IndexOf("WHERE") = -1 Then
                                        sQuebraLinha = sQuebraLinha & " WHERE ( TB_VENDAS.NRO_VENDA = @FILTRO_VENDA" & j
                                    Else
                                        If UCase(sQuebraLinha).IndexOf("TB_VENDAS.NRO_VENDA = @FILTRO_VENDA") = -1 Then
                                            sQuebraLinha = sQuebraLinha & " and ( TB_VENDAS.NRO_VENDA = @FILTRO_VENDA" & j
                                        Else
                                            sQuebraLinha = sQuebraLinha & " or TB_VENDAS.NRO_VENDA = @FILTRO_VENDA" & j
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        If CStr(Cconvenio) = "V" Then
                            ' The digit filter compares 14 characters of cod_dependente, starting
                            ' at the first occurrence of the digit's first character. For example,
                            ' with sDigito "12345678901234" and cod_dependente "0012345678901234",
                            ' charindex finds "1" at 3, and the 14 characters from there equal
                            ' sDigito.
                            If sDigito <> "-" And UCase(sQuebraLinha).IndexOf("WHERE") = -1 Then
                                parametrosFiltro.Add(New KeyValuePair(Of String, Object)("@FILTRO_DIGITO_INICIAL", sDigito.Substring(0, 1)))
                                parametrosFiltro.Add(New KeyValuePair(Of String, Object)("@FILTRO_DIGITO", sDigito))
                                sQuebraLinha = sQuebraLinha & " WHERE SUBSTRING(cod_dependente, charindex(@FILTRO_DIGITO_INICIAL,cod_dependente) ,14) = @FILTRO_DIGITO "
                            Else
                                If sDigito <> "-" And UCase(sQuebraLinha).IndexOf("WHERE") >= 0 Then
                                    parametrosFiltro.Add(New KeyValuePair(Of String, Object)("@FILTRO_DIGITO_INICIAL", sDigito.Substring(0, 1)))
                                    parametrosFiltro.Add(New KeyValuePair(Of String, Object)("@FILTRO_DIGITO", sDigito))
                                    sQuebraLinha = sQuebraLinha & " AND SUBSTRING(cod_dependente, charindex(@FILTRO_DIGITO_INICIAL,cod_dependente) ,14) = @FILTRO_DIGITO "
                                End If
                            End If

                            ' The store filter opens the WHERE clause itself or joins the existing
                            ' one with AND, so its position depends on whether the digit filter
                            ' already added a WHERE.
                            If sLoja <> "" And UCase(sQuebraLinha).IndexOf("WHERE") = -1 Then
                                parametrosFiltro.Add(New KeyValuePair(Of String, Object)("@FILTRO_LOJA", sLoja))
                                sQuebraLinha = sQuebraLinha & " WHERE TB_venda.Cod_LOJA = @FILTRO_LOJA "
                            Else
                                If sLoja <> "" And UCase(sQuebraLinha).IndexOf("WHERE") >= 0 Then
                                    parametrosFiltro.Add(New KeyValuePair(Of String, Object)("@FILTRO_LOJA", sLoja))
                                    sQuebraLinha = sQuebraLinha & " AND TB_venda.Cod_LOJA = @FILTRO_LOJA "
                                End If
                            End If
                        End If

                        ' Closes the parenthesis opened by the sale-number filter, so that later
                        ' conditions or the ORDER BY stay outside the OR list.
                        If UCase(sQuebraLinha).IndexOf("( TB_VENDAS.NRO_VENDA = @FILTRO_VENDA") <> -1 Then
                            sQuebraLinha = sQuebraLinha & " ) "
                        End If

                        ' Grouping needs the rows of a dependent to be next to each other, because
                        ' the totalling loops stop at the first row with a different
                        ' cod_dependente (or a different NRO_CRM when TipoIdent is "I").
                        If MaisDeUm = True Then
                            sQuebraLinha = sQuebraLinha & " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, TB_CONSUMIDOR_SEC.COD_DEPENDENTE"
                            If TipoIdent = "I" Then
                                sQuebraLinha = sQuebraLinha & ", FLAG_CRM "
                            End If

                        Else

                            ' Any other sOrdem value leaves the query without an ORDER BY.
                            Select Case UCase(sOrdem)
                                Case "CÓDIGO"
                                    sQuebraLinha = sQuebraLinha & " ORDER BY TB_CONSUMIDOR_SEC.COD_DEPENDENTE"
                                Case "NOME"
                                    sQuebraLinha = sQuebraLinha & " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, TB_CONSUMIDOR_SEC.COD_DEPENDENTE"
                                Case "DATA"
                                    sQuebraLinha = sQuebraLinha & " ORDER BY TB_VENDAS.DTA_HRA_VENDA"
                            End Select
                        End If
                    ElseIf Cconvenio.ToString.ToUpper = "R" Then
                    End If

                    GenCMD.Connection = GenericCommand.GenericConnection
                    GenCMD.CommandText = sQuebraLinha
                    GenCMD.Parameters.Clear()
                    ' The client code, the two sale statuses "A" and "D" and payment type "4" are
                    ' always supplied; the filter parameters collected above follow them.
                    GenCMD.Parameters.AddWithValue("@codCliente", codCliente)
                    GenCMD.Parameters.AddWithValue("@STSVENDA", "A")
                    GenCMD.Parameters.AddWithValue("@STSVENDA2", "D")
                    GenCMD.Parameters.AddWithValue("@PAGTO", "4")
                    For Each parametro In parametrosFiltro
                        GenCMD.Parameters.AddWithValue(parametro.Key, parametro.Value)
                    Next
                    ' Clears the rows left by GetVendaCliente during header filling, so dtInfo
                    ' holds only the body query result.
                    dtInfo.Clear()

                    If gensql.GenericReadSql(dtInfo, GenCMD, "VENDA", Nothing, True) = True Then

                        Dim CampoMontagem As String = String.Empty

                        ' Counted once before the first body line. With one header line written,
                        ' linhasTotal becomes 2 here, so the first body line prints 2 and is then
                        ' counted up to 3.
                        linhasTotal = linhasTotal + 1
                        'faz na mao os bodys
                        For j = 0 To dtInfo.Rows.Count - 1
                            CampoMontagem = String.Empty
                            kj = 0
                            sQuebraLinha = String.Empty

                            ' When a digit is given, rows whose COD_DEPENDENTE does not contain it
                            ' produce no line and do not advance the line count.
                            If sDigito = "-" OrElse dtInfo.Rows(j).Item("COD_DEPENDENTE").ToString.IndexOf(sDigito) >= 0 Then

                                ' Each body field is filled from row j and then placed by the same
                                ' column rules as the header.
                                For Each myReg In myListCorpo

                                    Select Case myReg.ds_campo.ToUpper

                                        Case "CÓDIGO DO DEPENDENTE"
                                            myReg.ds_Conteudo = ""

                                            If myReg.id_zeros = "SIM" Then
                                                ' "0" is passed as the value for a null
                                                ' COD_DEPENDENTE; numeric-style fields are padded on
                                                ' the left, while the text fields below use PadR.
                                                myReg.ds_Conteudo = objSTR.PadL(CStr(GetValueDBNull(dtInfo.Rows(j).Item("COD_DEPENDENTE"), "0")), CType(myReg.id_tamanho, Integer), "0")
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL(CStr(GetValueDBNull(dtInfo.Rows(j).Item("COD_DEPENDENTE"), "0")), CType(myReg.id_tamanho, Integer), " ")
                                            End If
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "DESCRIÇÃO DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("NOME_CONSUMIDOR"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "VALOR DO LIMITE"
                                            ' The culture's comma is turned into "." before
                                            ' FormatDec formats the value with 2 decimals; the
                                            ' field's own separator is applied afterwards.
                                            myReg.ds_Conteudo = CStr(GetValueDBNull(dtInfo.Rows(j).Item("VLR_LIMITE"), "0"))
                                            myReg.ds_Conteudo = objAUX.FormatDec(myReg.ds_Conteudo.Replace(",", "."), 2, True)

                                            If myReg.id_decimal IsNot Nothing Then
                                                myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                                            End If
                                            If myReg.id_zeros = "SIM" Then
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                                            End If
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo

                                        Case "VALOR BRUTO DA COMPRA"

                                            ' Sums VLR_VENDA from row j over the following rows of
                                            ' the same dependent, subtracting rows with status
                                            ' "D". For rows A 100, D 30, A 50 the result is 100 −
                                            ' 30 + 50 = 120, and kj ends one past the group, at j
                                            ' + 3.
                                            If MaisDeUm = True Then
                                                kj = j + 1


                                                If dtInfo.Rows(j).Item("STS_VENDA") = "D" Then
                                                    myReg.ds_Conteudo = CStr(dtInfo.Rows(j).Item("VLR_VENDA") * -1)
                                                Else
                                                    myReg.ds_Conteudo = CStr(dtInfo.Rows(j).Item("VLR_VENDA"))
                                                End If

                                                While kj <= dtInfo.Rows.Count - 1 AndAlso dtInfo.Rows(j).Item("cod_dependente") = dtInfo.Rows(kj).Item("cod_dependente")

                                                    If TipoIdent = "I" AndAlso dtInfo.Rows(j).Item("NRO_CRM") <> dtInfo.Rows(kj).Item("NRO_CRM") Then
                                                        Exit While
                                                    End If

                                                    If dtInfo.Rows(kj).Item("STS_VENDA") = "D" Then
                                                        myReg.ds_Conteudo = CStr(Decimal.Parse(myReg.ds_Conteudo) - dtInfo.Rows(kj).Item("VLR_VENDA"))
                                                    Else
                                                        myReg.ds_Conteudo = CStr(Decimal.Parse(myReg.ds_Conteudo) + dtInfo.Rows(kj).Item("VLR_VENDA"))
                                                    End If

                                                    kj = kj + 1
                                                End While
                                                myReg.ds_Conteudo = objAUX.FormatDec(myReg.ds_Conteudo.Replace(",", "."), 2, True)
                                            Else
                                                myReg.ds_Conteudo = CStr(GetValueDBNull(dtInfo.Rows(j).Item("VLR_VENDA"), 0))
                                                myReg.ds_Conteudo = objAUX.FormatDec(myReg.ds_Conteudo.Replace(",", "."), 2, True)

                                            End If

                                            If myReg.id_decimal IsNot Nothing Then
                                                myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                                            End If

                                            If myReg.id_zeros = "SIM" Then
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                                            End If

                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo

                                        Case "VALOR DO DESCONTO"
                                            Dim VlrDesc As Decimal = New Decimal

                                            If myReg.ds_Conteudo Is Nothing Then
                                                myReg.ds_Conteudo = "0"
                                            End If

                                            ' Unlike the gross value, the discount sum starts at
                                            ' row j itself from zero. It adds the discount fetched
                                            ' for each sale of the group, whatever the sale's
                                            ' status, and a failed lookup counts as zero.
                                            If MaisDeUm = True Then
                                                ' Sums the discounts of row j and of the following
                                                ' rows of the same dependent.
                                                kj = j

                                                While kj <= dtInfo.Rows.Count - 1 AndAlso dtInfo.Rows(j).Item("cod_dependente") = dtInfo.Rows(kj).Item("cod_dependente")
                                                    If TipoIdent = "I" AndAlso dtInfo.Rows(j).Item("NRO_CRM") <> dtInfo.Rows(kj).Item("NRO_CRM") Then
                                                        Exit While
                                                    End If

                                                    ' Reusing GenCMD and gensql here does not disturb
                                                    ' the body rows, because the query result is already
                                                    ' held in dtInfo.
                                                    If Not PegaDscVenda(codCliente, CStr(dtInfo.Rows(kj).Item("NRO_VENDA")), CStr(dtInfo.Rows(kj).Item("COD_LOJA")), VlrDesc, GenCMD, gensql, False, String.Empty) Then
                                                        VlrDesc = New Decimal
                                                    End If

                                                    myReg.ds_Conteudo = CStr(Decimal.Parse(myReg.ds_Conteudo.ToString) + Decimal.Parse(CStr(VlrDesc)))
                                                    kj = kj + 1
                                                End While
                                                myReg.ds_Conteudo = objAUX.FormatDec(myReg.ds_Conteudo.Replace(",", "."), 2, True)
                                            Else
                                                ' Without grouping, the discount of this row's sale
                                                ' is written straight into the field, or "0" when
                                                ' the lookup fails.
                                                If Not PegaDscVenda(codCliente, CStr(dtInfo.Rows(j).Item("NRO_VENDA")), CStr(dtInfo.Rows(j).Item("COD_LOJA")), myReg.ds_Conteudo, GenCMD, gensql, False, String.Empty) Then
                                                    myReg.ds_Conteudo = "0"
                                                End If
                                                myReg.ds_Conteudo = objAUX.FormatDec(myReg.ds_Conteudo.Replace(",", "."), 2, True)
                                            End If

                                            If myReg.id_decimal IsNot Nothing Then
                                                myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                                            End If

                                            If myReg.id_zeros = "SIM" Then
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                                            End If

                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "VALOR LÍQUIDO DA COMPRA"

                                            ' Same grouping as the gross value, but over
                                            ' VLR_PAGAMENTO: row j seeds the sum, later rows of
                                            ' the group are added, and "D" rows count negative.
                                            If MaisDeUm = True Then
                                                If dtInfo.Rows(j).Item("STS_VENDA") = "D" Then
                                                    myReg.ds_Conteudo = (dtInfo.Rows(j).Item("VLR_PAGAMENTO") * -1).ToString.Trim
                                                Else
                                                    myReg.ds_Conteudo = dtInfo.Rows(j).Item("VLR_PAGAMENTO").ToString.Trim
                                                End If

                                                kj = j + 1
                                                While kj <= dtInfo.Rows.Count - 1 AndAlso dtInfo.Rows(j).Item("cod_dependente").ToString = dtInfo.Rows(kj).Item("cod_dependente").ToString
                                                    If TipoIdent = "I" AndAlso dtInfo.Rows(j).Item("NRO_CRM") <> dtInfo.Rows(kj).Item("NRO_CRM") Then
                                                        Exit While
                                                    End If

                                                    If dtInfo.Rows(kj).Item("STS_VENDA") = "D" Then
                                                        myReg.ds_Conteudo = (Decimal.Parse(myReg.ds_Conteudo) - dtInfo.Rows(kj).Item("VLR_Pagamento")).ToString.Trim
                                                    Else
                                                        myReg.ds_Conteudo = (Decimal.Parse(myReg.ds_Conteudo) + dtInfo.Rows(kj).Item("VLR_Pagamento")).ToString.Trim
                                                    End If

                                                    kj = kj + 1
                                                End While
                                                myReg.ds_Conteudo = objAUX.FormatDec(myReg.ds_Conteudo, 2, True)

                                                If myReg.id_decimal IsNot Nothing Then
                                                    myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                                                End If

                                                If myReg.id_zeros = "SIM" Then
                                                    myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                                                Else
                                                    myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                                                End If

                                            Else
                                                Dim sValorDesc As Decimal

                                                ' Without grouping, the net value is this sale's
                                                ' VLR_VENDA minus its discount from PegaDscVenda.
                                                PegaDscVenda(codCliente, CStr(dtInfo.Rows(j).Item("NRO_VENDA")), CStr(dtInfo.Rows(j).Item("COD_LOJA")), sValorDesc, GenCMD, gensql, False, String.Empty)
                                                myReg.ds_Conteudo = (GetValueDBNull(dtInfo.Rows(j).Item("VLR_VENDA"), 0) - sValorDesc).ToString.Trim

                                                If myReg.id_decimal IsNot Nothing Then
                                                    myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                                                End If

                                                If myReg.id_zeros = "SIM" Then
                                                    myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                                                Else
                                                    myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                                                End If

                                            End If

                                            If myReg.id_decimal IsNot Nothing Then
                                                myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                                            End If

                                            If myReg.id_zeros = "SIM" Then
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                                            End If

                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "DATA DA COMPRA"
                                            ' A null purchase date becomes Nothing, and the field
                                            ' is filled with TAMANHO spaces instead of a formatted
                                            ' date.
                                            sdadoData = GetValueDBNull(dtInfo.Rows(j).Item("DTA_HRA_VENDA"), Nothing)
                                            If sdadoData <> Nothing Then
                                                myReg.ds_Conteudo = FormatarData(sdadoData, myReg.tp_Formato)
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL("", CType(myReg.id_tamanho, Integer), " ")
                                            End If
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "OBSERVAÇÃO"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("OBSERVACAO"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "NÚMERO DO REGISTRO"
                                            ' These fields are printed as blanks of their size,
                                            ' holding their columns without data.
                                            myReg.ds_Conteudo = objSTR.PadL("", CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "NÚMERO DA VENDA"
                                            myReg.ds_Conteudo = CStr(GetValueDBNull(dtInfo.Rows(j).Item("NRO_VENDA"), "0"))
                                            If myReg.id_zeros = "SIM" Then
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                                            End If
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "NÚMERO DA LINHA"
                                            If myReg.id_zeros = "SIM" Then
                                                ' Prints the running line counter, padded like the
                                                ' other numbers.
                                                myReg.ds_Conteudo = objSTR.PadL(CType(linhasTotal, String), CType(myReg.id_tamanho, Integer), "0")
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL(CType(linhasTotal, String), CType(myReg.id_tamanho, Integer), " ")
                                            End If
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "IDENTIFICAÇÃO"
                                            myReg.ds_Conteudo = objSTR.PadL("", CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "ENDEREÇO DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("NOME_LOGRADOURO"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "MUNICÍPIO DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("MUNICIPIO"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "CEP DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadL(CStr(GetValueDBNull(dtInfo.Rows(j).Item("NRO_CEP"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "ESTADO DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("UF"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "TELEFONE DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("NRO_FONE"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "CPF\CNPJ DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("CPF"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "GRUPO DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("COD_GRUPO"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "SETOR DO DEPENDENTE"
                                            myReg.ds_Conteudo = objSTR.PadR(CStr(GetValueDBNull(dtInfo.Rows(j).Item("COD_SETOR"), "")), CType(myReg.id_tamanho, Integer), " ")
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                        Case "DATA DO DEPENDENTE"
                                            sdadoData = GetValueDBNull(dtInfo.Rows(j).Item("DTA_CADASTRO"), Nothing)
                                            If sdadoData <> Nothing Then
                                                myReg.ds_Conteudo = FormatarData(sdadoData, myReg.tp_Formato)
                                            Else
                                                myReg.ds_Conteudo = objSTR.PadL("", CType(myReg.id_tamanho, Integer), " ")
                                            End If
                                            CampoMontagem = CampoMontagem & myReg.ds_Conteudo
                                    End Select

                                    ' In VB, comparing a string with Nothing also treats "" as
                                    ' Nothing, so fields with empty content are skipped, like
                                    ' fields with no content. The placement rules are those of the
                                    ' header.
                                    If myReg.ds_Conteudo <> Nothing Then
                                        If Integer.Parse(myReg.id_inicio) = sQuebraLinha.Length Then
                                            sQuebraLinha = sQuebraLinha.Insert(CType(myReg.id_inicio, Integer), myReg.ds_Conteudo)
                                        ElseIf Integer.Parse(myReg.id_inicio) > sQuebraLinha.Length Then
                                            I = Integer.Parse(myReg.id_inicio) - sQuebraLinha.Length
                                            While I > 0
                                                sQuebraLinha = sQuebraLinha.Insert(sQuebraLinha.Length, " ")
                                                I = I - 1
                                            End While
                                            sQuebraLinha = sQuebraLinha.Insert(CType(myReg.id_inicio, Integer), myReg.ds_Conteudo)
                                        End If
                                    End If
                                Next

                                CampoMontagem = sQuebraLinha

                                ' After a grouped field, j jumps to the last row of the group, so
                                ' the Next continues with the first row of the next group. For
                                ' example, a group in rows 4–6 gives kj 7, so j becomes 6 and the
                                ' next row is 7. kj stays 0 when no grouped field ran.
                                If kj > 0 Then
                                    j = kj - 1
                                End If

                                linhasTotal = linhasTotal + 1
                                ' The last row is written without CRLF, because the footer adds
                                ' its own leading CRLF.
                                If j <> dtInfo.Rows.Count - 1 Then
                                    osFile.AddText(arquivo, sQuebraLinha & vbCrLf)
                                Else
                                    osFile.AddText(arquivo, sQuebraLinha)
                                End If
                            End If
                        Next
                    End If

                    ' The header copies are dropped so myListAux can hold the filled footer
                    ' records.
                    myListAux.Clear()

                    ' Footer values are computed with the same rules as the header's;
                    ' GetVendaCliente refills dtInfo here, after the body is done.
                    For Each myReg In myListRod
                        Select Case myReg.ds_campo.ToUpper
                            Case "TOTAL BRUTO DA COMPRA"
                                GetVlrTodasVendas(codCliente, sValorTT)
                                myReg.ds_Conteudo = sValorTT
                            Case "TOTAL DE DESCONTO"
                                GetDscTodasVendas(codCliente, sdadoDecimal)
                                myReg.ds_Conteudo = sdadoDecimal
                            Case "TOTAL LÍQUIDO DA COMPRA"
                                GetValoresTodasVendas(codCliente, sdadoDecimal, sValorTT)
                                sValorLiquido = sValorTT - sdadoDecimal
                                myReg.ds_Conteudo = sValorLiquido

                            Case "TOTAL DE REGISTRO"
                                myReg.ds_Conteudo = GetVendaCliente(codCliente, "A"c, dtInfo)
                            Case "DATA DA GERAÇÃO"
                                sDado = FormatarData(Date.Now, myReg.tp_Formato)
                                myReg.ds_Conteudo = sDado
                            Case "HORARIO DA GERAÇÃO"
                                sDado = FormatarHora(Date.Now.TimeOfDay, myReg.tp_Formato)

                                myReg.ds_Conteudo = sDado
                            Case "TOTAL DA LINHA"
                                myReg.ds_Conteudo = ""
                        End Select

                        myListAux.Add(myReg)
                    Next

                    sQuebraLinha = String.Empty

                    IniStruct(myReg)

                    'gera o rodape
                    For Each myReg In myListAux

                        'preenche o dado lido para dar init
                        If myReg.ds_Conteudo IsNot Nothing Then
                            If myReg.id_decimal IsNot Nothing Then
                                myReg.ds_Conteudo = myReg.ds_Conteudo.Replace(",", myReg.id_decimal)
                            End If
                            If myReg.id_zeros = "SIM" Then
                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), "0")
                            Else
                                myReg.ds_Conteudo = objSTR.PadL(myReg.ds_Conteudo, CType(myReg.id_tamanho, Integer), " ")
                            End If
                            If Integer.Parse(myReg.id_inicio) = sQuebraLinha.Length Then
                                sQuebraLinha = sQuebraLinha.Insert(CType(myReg.id_inicio, Integer), myReg.ds_Conteudo)
                            ElseIf Integer.Parse(myReg.id_inicio) > sQuebraLinha.Length Then
                                kk = Integer.Parse(myReg.id_inicio) - sQuebraLinha.Length
                                While kk > 0
                                    sQuebraLinha = sQuebraLinha.Insert(sQuebraLinha.Length, " ")
                                    kk = kk - 1
                                End While
                                sQuebraLinha = sQuebraLinha.Insert(CType(myReg.id_inicio, Integer), myReg.ds_Conteudo)
                            End If
                        End If
                    Next

                    ' The leading CRLF ends the last body line; an empty footer adds nothing to
                    ' the file.
                    If sQuebraLinha <> String.Empty Then
                        osFile.AddText(arquivo, vbCrLf & sQuebraLinha)
                    End If

                    ' The stream is closed before the result is set, so the file is complete when
                    ' True is returned.
                    arquivo.Close()
                    GeraTxtLayout = True

                    oMsg.lblMSG.Text = "TXT Gerado com Sucesso !"
                    oMsg.Refresh()

                    Application.DoEvents()

                    If oMsg.Visible = True Then
                        oMsg.Dispose()
                    End If

                Else
                    ' Reached when CriarArquivo fails; the result stays False and no content is
                    ' written.
                    If mostraDebug.ToUpper = "S" Then
                        MessageBox.Show("Arquivo Não Criado ! ")
                    End If

                    oMsg.lblMSG.Text = "Erro na Abertura do Arquivo!"
                    oMsg.Refresh()

                    Application.DoEvents()

                    oMsg.Dispose()
                End If

            Else
                oMsg.Dispose()
                MessageBox.Show("Não Há Configuração de Arquivo de Saída para Este Cliente !", "Atenção", MessageBoxButtons.OK)
            End If

        Catch ex As Exception
            ' Any error during reading, querying or writing ends here with the result still False;
            ' the stream is closed if it was opened, and the message is shown only in debug mode.
            If oMsg.Visible = True Then
                oMsg.Dispose()
            End If

            MessageBox.Show("Problemas na Geração do Arquivo TXT !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

            If arquivo IsNot Nothing Then
                arquivo.Close()
            End If
            If mostraDebug.ToUpper = "S" Then
                MessageBox.Show(ex.Message)
            End If
        End Try
    End Function

End Module
