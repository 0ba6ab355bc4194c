' Builds fixed-width text reports about customers for the Formimprime form. Each report pads its
' fields to set widths with objSTR.PadR/PadL and appends lines to a TXT file named after the
' report and sUser in the current directory, with header lines prefixed "CAB=". Tipo_Cliente
' formats the code, name and type columns of row i of drPesquisa. It is called from RelCli002,
' which handles one row per call and advances i, so a caller can loop over drPesquisa. RelCli001
' only passes its filter values to another form, while RelCli005 and RelCli006 run their own
' queries through the shared oComando and oAdo and close their stream in Finally.
Imports System.IO
Imports Conexao
Imports Auxiliares
Imports Auxiliares.Publicas
Imports TorneRia.Diversos
Imports TorneRia
Imports TorneRia.Formrelcli
Imports TorneRia.ComandoTxt
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Printing
Imports Almevik.ProPublicas
Imports Auxiliares.Data
Imports FormTab001

Partial Public Class Formimprime
    Inherits System.Windows.Forms.Form


    ' obejeto ADO

    Private Sub Tipo_Cliente(ByRef slinha As String, Optional ByVal espec As Integer = 99)

        ' Appends code, name and type columns to slinha, each followed by one space. i is not a
        ' parameter here, so the row read is whichever index i holds in the enclosing scope at
        ' call time. espec 0 or 8 selects the narrow layout (23-character name, two-letter type);
        ' any other value, including the default 99, selects the wide one (30-character name,
        ' 14-character type).
        Try
            ' A code of exactly 7 characters is appended as it is; any other length goes through
            ' objSTR.PadR with width 7.
            If Len(drPesquisa(i)("COD_CLIENTE").ToString) = 7 Then
                slinha = slinha & drPesquisa(i)("COD_CLIENTE").ToString & " "
            Else
                sNome = drPesquisa(i)("COD_CLIENTE").ToString
                sNome = objSTR.PadR(sNome, 7, CChar(" "))
                slinha = slinha & sNome & " "
            End If

            ' Names longer than the width are cut with Substring, so a 35-character name with
            ' espec 8 keeps its first 23 characters. Shorter names are padded so that the
            ' following columns line up.
            If espec = 0 Or espec = 8 Then
                If Len(drPesquisa(i)("NOME_FANTASIA").ToString) = 23 Then
                    slinha = slinha & drPesquisa(i)("NOME_FANTASIA").ToString & " "
                ElseIf Len(drPesquisa(i)("NOME_FANTASIA").ToString) > 23 Then
                    slinha = slinha & drPesquisa(i)("NOME_FANTASIA").ToString.Substring(0, 23) & " "
                Else
                    sNome = drPesquisa(i)("NOME_FANTASIA").ToString
                    sNome = objSTR.PadR(sNome, 23, CChar(" "))
                    slinha = slinha & sNome & " "
                End If
            Else
                If Len(drPesquisa(i)("NOME_FANTASIA").ToString) = 30 Then
                    slinha = slinha & drPesquisa(i)("NOME_FANTASIA").ToString & " "
                ElseIf Len(drPesquisa(i)("NOME_FANTASIA").ToString) > 30 Then
                    slinha = slinha & drPesquisa(i)("NOME_FANTASIA").ToString.Substring(0, 30) & " "
                Else
                    sNome = drPesquisa(i)("NOME_FANTASIA").ToString
                    sNome = objSTR.PadR(sNome, 30, CChar(" "))
                    slinha = slinha & sNome & " "
                End If
            End If

            If espec = 0 Or espec = 8 Then
                ' Upper-casing first lets stored values such as "Convênio" match the accented
                ' constants. Any description not listed falls into "OU".
                sNome = drPesquisa(i)("DSC_TIPO_CLIENTE").ToString.ToUpper
                If sNome = "NORMAL" Then
                    slinha = slinha & "NO "
                ElseIf sNome = "CONTA CORRENTE" Then
                    slinha = slinha & "CC "
                ElseIf sNome = "CONVÊNIO" Then
                    slinha = slinha & "CN "
                ElseIf sNome = "CREDIÁRIO" Then
                    slinha = slinha & "RE "
                ElseIf sNome = "PBM" Then
                    slinha = slinha & "PB "
                Else
                    slinha = slinha & "OU "
                End If

            Else
                ' A description of 14 or more characters is cut by Substring(0, 14), which returns
                ' the whole string when it is exactly 14 long.
                If Len(drPesquisa(i)("DSC_TIPO_CLIENTE").ToString) < 14 Then
                    sNome = drPesquisa(i)("DSC_TIPO_CLIENTE").ToString

                    sNome = objSTR.PadR(sNome, 14, CChar(" "))
                    slinha = slinha & sNome & " "
                Else
                    slinha = slinha & drPesquisa(i)("DSC_TIPO_CLIENTE").ToString.Substring(0, 14) & " "

                End If
            End If

        Catch ex As Exception
            ' The "Tipo Cliente" prefix keeps the failing step visible, since RelCli002 wraps the
            ' message again under its own name.
            Throw New Exception("Tipo Cliente " & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes no file itself. It copies the milhagem checkbox, the status passed in, the date range
    ''' and the selected convênio list into a FormRelatAtivo and shows it modally over this form,
    ''' which then produces the report.
    ''' </summary>
    Private Sub RelCli001(ByVal cStatus As Char)
        Dim cAlterado, cCancelado As String

        Dim duplex, Frente, Verso As New String(String.Empty)
        Dim dtTemp As New DataTable

        Dim oRel As New FormRelatAtivo()

        Try
            ' The alert is shown before the modal dialog and stays up while the dialog runs.
            ' Finally closes it whether the dialog returns normally or throws.
            oShowAlert = New FrmShowAlert
            oShowAlert.lblMSG.Text = "Gerando Relatório..."
            oShowAlert.Show()

            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            oRel.bPontos = ckMilhagem.Checked
            oRel.cStatus = cStatus

            oRel.sDataInicio = datainicio
            oRel.sDataFinal = datafinal
            oRel.arrConvenio = arrSelCon


            oRel.ShowDialog(Me)

            ' Returning inside Try still runs the Finally block, so the alert is closed on this
            ' path too.
            Return

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RelCli001", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Closing here depends on Validate returning True, whereas RelCli005 checks Visible
            ' before closing its alert.
            If oShowAlert.Validate Then
                oShowAlert.Close()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Handles one row of drPesquisa, at index i, per call and then increments i, so a caller
    ''' repeats the call to walk the array. The ByRef arguments carry slinha, the stream, y and i
    ''' back to the caller between calls.
    ''' </summary>
    Private Sub RelCli002(ByRef slinha As String, ByRef espec As Integer, ByRef sfile As Stream, ByRef y As Integer, ByRef i As Integer)
        Dim str_primeiro_acesso, str_segundo_acesso, str_ultimo_acesso As New String(String.Empty)
        ' dtTable and y are reset on every call, before any row is examined.
        dtTable = New DataTable

        y = 0


        Try
            If drPesquisa.Length > 0 Then
                If drPesquisa(i)("DATA") Is DBNull.Value Then
                Else
                    ' A row is written only when DATA is not null and the days from DATA to now
                    ' exceed dias. With dias = 30, a last purchase 40 days ago is listed and one
                    ' exactly 30 days ago is not.
                    If DateDiff(DateInterval.Day, CDate(drPesquisa(i)("DATA")), Date.Now) > dias Then

                        ' bgrava marks that the file and its header already exist. Only the first
                        ' qualifying row creates CLI002<sUser>.TXT in the current directory and
                        ' writes the CAB= lines; later rows append to the same stream.
                        If bgrava Then
                            'faz nada
                        Else
                            'Caso nao tenha sido confirmado gravacao no arquivo
                            'segue os passos para criação do arquivo
                            'Obter diretorio corrente
                            sPath = CurDir() + "\" + "CLI002" & sUser & ".TXT"
                            'Seta variavel que indica numero do relatório
                            sImp = "CLI002"
                            'Cria arquivo
                            oSfile.CriarArquivo(sPath, sfile, 5000)

                            'monta cabecalho do arquivo
                            slinha = "CAB=SISTEMA WELSAREL"
                            'Adiciona cabeçalho ao arquivo
                            oSfile.AddText(sfile, slinha + vbCrLf)
                            'Cabecalho do relatório
                            slinha = "CAB=RELATÓRIO DIAS SEM COMPRAS               >CLI002<              DATA DA GERAÇÃO: " & oData.DToCT(Date.Now)
                            'Adiciona cabeçalho ao arquivo
                            oSfile.AddText(sfile, slinha + vbCrLf)
                            slinha = "CAB=___________________________________________________________________________________________________"
                            'Adiciona cabeçalho ao arquivo
                            oSfile.AddText(sfile, slinha + vbCrLf)
                            slinha = "CAB=CÓDIGO  NOME DO CLIENTE                 TIPO CLIENTE     TELEFONE     CELULAR       ULT.COMPRA DIAS"
                            'Adiciona cabeçalho ao arquivo
                            oSfile.AddText(sfile, slinha + vbCrLf)

                            ' Set only after the four header lines are written, so an exception
                            ' while creating the file or header leaves bgrava False.
                            bgrava = True
                            slinha = String.Empty
                        End If

                        slinha = String.Empty
                        ' slinha is cleared before Tipo_Cliente adds code, name and type, so text
                        ' from a previous row or from the header never leaks into this line.
                        Tipo_Cliente(slinha, espec)
                        sNome = Trim(drPesquisa(i)("NRO_DDD").ToString)

                        ' A DDD such as "11" becomes "(11)" and is left-padded to " (11)". An
                        ' empty DDD becomes five spaces so the phone column stays aligned.
                        If sNome <> String.Empty Then
                            sNome = "(" & sNome & ")"
                            sNome = objSTR.PadL(sNome, 5, CChar(" "))
                            slinha = slinha & sNome
                            sNome = String.Empty
                        ElseIf sNome = String.Empty Then
                            sNome = objSTR.PadR(sNome, 5, CChar(" "))
                            slinha = slinha & sNome
                            sNome = String.Empty
                        End If

                        ' Phone numbers shorter than 8 characters are padded; those of 8 or more
                        ' are cut to their first 8 characters.
                        If Len(drPesquisa(i)("NRO_FONE").ToString) < 8 Then
                            sNome = drPesquisa(i)("NRO_FONE").ToString
                            sNome = objSTR.PadR(sNome, 8, CChar(" "))
                            slinha = slinha & sNome & " "

                        Else
                            slinha = slinha & drPesquisa(i)("NRO_FONE").ToString.Substring(0, 8) & " "

                        End If
                        slinha = slinha + objSTR.PadL(drPesquisa(i)("NRO_CELULAR").ToString, 15, CChar(" ")) + " "
                        slinha = slinha + objSTR.PadL(drPesquisa(i)("DATA").ToString, 10, CChar(" ")) + " "

                        ' The day count repeats the DateDiff used in the filter, so for any
                        ' written row it is greater than dias.
                        slinha = slinha + objSTR.PadL(DateDiff(DateInterval.Day, CDate(drPesquisa(i)("DATA")), Date.Now), 4, CChar(" "))
                        oSfile.AddText(sfile, slinha + vbCrLf)

                    End If

                End If
            End If
            ' i advances even for rows with null DATA, rows under the limit, and calls where
            ' drPesquisa is empty, so each call moves past one index.
            i += 1
        Catch ex As Exception
            Throw New Exception("Relcli002" + vbCrLf + ex.Message)


        End Try


    End Sub
    ''' <summary>
    ''' Writes the Ficha Financeira file CLI005&lt;sUser&gt;.TXT. Each client gets a block with
    ''' identification, address, authorised dependents and recent movements, padded with blank lines
    ''' so that the block ends on a multiple of 61 lines.
    ''' </summary>
    Private Sub RelCli005()
        Dim duplex As New String(String.Empty)
        Dim slinha As New String(String.Empty)
        Dim sDta_Faturamento As New String(String.Empty)
        Dim Frente As New String(String.Empty), Verso As String
        Dim y As Integer
        Dim cont As Int32 = 0
        Dim dtMovto As New DataTable
        Dim dtDepende As New DataTable, drOrca As DataTable
        Dim sfile As System.IO.Stream = Nothing
        Dim oRel As New Formsl004
        Dim AlterPrec As Boolean = False
        Dim RelBasc As New Formrelcli
        Dim sNumOrcamento As String
        Dim k As Integer
        slinha = String.Empty
        y = 0
        drDepe = Nothing
        Try
            ' Answering Yes takes the client data from drCliente instead of running the general
            ' client query and showing the Formrelcli dialog.
            If MessageBox.Show("Gerar Relatório Somente do Cliente " & drCliente("nome_fantasia") & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                AlterPrec = True
            End If

            oShowAlert = New FrmShowAlert
            oShowAlert.lblMSG.Text = "Gerando Ficha Financeira..."
            oShowAlert.Show()
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' For the general report the Formrelcli dialog runs first. When its F9 flag is set,
            ' the method returns before any query or file is created, and Finally still closes the
            ' alert.
            If AlterPrec = False Then
                Formrelcli.relatorio = True
                RelBasc.ShowDialog()
                If Formrelcli.F9 = True Then
                    Return
                End If
                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = ComandoTxt.RelCli005("A", "")
                dtTable = New DataTable
                oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)
            Else
                dtTable = New DataTable
                ' dtTable becomes the DataTable that owns the drCliente row.
                dtTable = drCliente.Table

            End If

            ' The billing date falls back to today's date when drEmpresa is Nothing or its
            ' DTA_FATURAMENTO is empty.
            If drEmpresa IsNot Nothing Then
                sDta_Faturamento = drEmpresa("DTA_FATURAMENTO")
            End If
            'verify 'data de faturamento'
            If sDta_Faturamento = String.Empty Then
                sDta_Faturamento = oData.CToST(Date.Now)
            End If
            If dtTable.Rows.Count > 0 Then
                Dim arquivo As String = winDir & "clien.ini"

                sRelatorio = 30
                Configuracao(Me, "Ficha Financeira", "DiasAtras", sRelatorio, ConfiguracaoEnum.ConfigWindows, String.Empty, sCodLoja, Auxiliar.TipoConexao.SqlServer, "RW")


                'Obter diretorio corrente
                sPath = CurDir() & "\" + "CLI005" & sUser & ".TXT"

                sImp = "CLI001"
                oSfile.CriarArquivo(sPath, sfile, 5000)
                ' escrever o relatório em disco
                slinha = "CAB=SISTEMA WELSAREL"
                oSfile.AddText(sfile, slinha & vbCrLf)
                'Adiciona cabeçalho ao arquivo
                slinha = "CAB=RELATÓRIO FICHA FINANCEIRA     >CLI005<      DATA DA GERAÇÃO: " & oData.DToCT(Date.Now)
                oSfile.AddText(sfile, slinha & vbCrLf)
                slinha = "CAB=" & "_________________________________________________________________________________"
                oSfile.AddText(sfile, slinha & vbCrLf)

                For k = 0 To dtTable.Rows.Count - 1

                    ' The counter shows the zero-based index against Count - 1, so five clients
                    ' display "0 de 4" up to "4 de 4".
                    oShowAlert.lblMSG.Text = k & " de " & dtTable.Rows.Count - 1
                    oShowAlert.lblMSG.Refresh()
                    oShowAlert.Refresh()

                    dtDepende = New DataTable()

                    ' Each client triggers two queries on the shared oComando, both keyed by
                    ' COD_CLIENTE: "B" fills dtDepende with dependents and "C" fills dtMovto with
                    ' movements.
                    oComando.Connection = GenericCommand.GenericConnection
                    oComando.CommandText = ComandoTxt.RelCli005("B", dtTable.Rows(k)("COD_CLIENTE"))
                    oAdo.GenericReadSql(dtDepende, oComando, "VENDA", Nothing, True)
                    dtMovto = New DataTable
                    oComando.Connection = GenericCommand.GenericConnection
                    oComando.CommandText = ComandoTxt.RelCli005("C", dtTable.Rows(k)("COD_CLIENTE"))
                    oAdo.GenericReadSql(dtMovto, oComando, "VENDA", Nothing, True)
                    cont = 0
                    slinha = String.Empty
                    slinha = objSTR.PadR(dtTable.Rows(k)("cod_cliente").ToString, 7, " ") & " - "
                    slinha = slinha + objSTR.PadR(dtTable.Rows(k)("nome_fantasia").ToString, 30, " ") & " "
                    slinha = slinha + objSTR.PadR("(" & dtTable.Rows(k)("dsc_tipo_cliente").ToString & ")", 16, " ") & " "
                    slinha = slinha + "CNPJ/CPF:" & objSTR.PadR(dtTable.Rows(k)("cnpj_cpf").ToString, 15, " ")
                    'Adiciona cabeçalho ao arquivo
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    'Endereco 
                    slinha = " "
                    oSfile.AddText(sfile, slinha & vbCrLf)

                    slinha = "ENDEREÇO: " & objSTR.PadR(dtTable.Rows(k)("NOME_LOGRADOURO").ToString, 27, " ") & " "
                    slinha = slinha + "TELEFONE: " + objSTR.PadR(dtTable.Rows(k)("NRO_FONE").ToString, 8, " ") + "       "
                    slinha = slinha + "CELULAR: " + objSTR.PadR(dtTable.Rows(k)("NRO_CELULAR").ToString, 8, " ")

                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = " "
                    oSfile.AddText(sfile, slinha & vbCrLf)
                    slinha = "BAIRRO: " + objSTR.PadR(dtTable.Rows(k)("BAIRRO").ToString, 30, " ") + " "
                    slinha = slinha + "CEP: " + objSTR.PadR(dtTable.Rows(k)("NRO_CEP").ToString, 8, " ") + " "
                    slinha = slinha + "CIDADE: " + objSTR.PadR(dtTable.Rows(k)("MUNICIPIO").ToString, 30, " ") + " "
                    'Adiciona cabeçalho ao arquivo
                    oSfile.AddText(sfile, slinha & vbCrLf)

                    slinha = String.Empty
                    oSfile.AddText(sfile, slinha & vbCrLf)

                    slinha = "----------------------------DEPENDENTES AUTORIZADOS------------------------------"
                    'Adiciona cabeçalho ao arquivo
                    oSfile.AddText(sfile, slinha & vbCrLf)


                    ' cont counts the lines written in this client's block. The seven lines above
                    ' (identification, blank, address, blank, district, empty line, dependents
                    ' title) are added at once.
                    cont = cont + 7

                    ' Clients whose cod_tipo_cliente is "1" get one blank line instead of a
                    ' dependent list. Other types list each complete dependent at one line each,
                    ' and write nothing when dtDepende is empty.
                    If dtTable.Rows(k)("cod_tipo_cliente").ToString <> "1" Then
                        If dtDepende.Rows.Count > 0 Then

                            For y = 0 To dtDepende.Rows.Count - 1
                                Dim codicdep As String
                                Dim nomecodep As String
                                codicdep = dtDepende.Rows(y)("cod_consumidor").ToString
                                nomecodep = dtDepende.Rows(y)("nome_consumidor").ToString
                                ' Dependents missing either a code or a name are skipped and not
                                ' counted.
                                If codicdep = String.Empty Then
                                ElseIf nomecodep = String.Empty Then
                                Else
                                    codicdep = objSTR.PadR(codicdep, 7, " ")
                                    nomecodep = objSTR.PadR(nomecodep, 30, " ")

                                    slinha = String.Empty
                                    slinha = codicdep & " - " + nomecodep
                                    oSfile.AddText(sfile, slinha & vbCrLf)
                                    cont = cont + 1

                                End If
                            Next
                        Else

                        End If
                    Else
                        slinha = " "
                        oSfile.AddText(sfile, slinha & vbCrLf)
                        cont = cont + 1
                    End If
                    ' The extra blank line is added only when the count is exactly 9, as after two
                    ' listed dependents following the seven fixed lines.
                    If cont = 9 Then
                        slinha = " "
                        oSfile.AddText(sfile, slinha & vbCrLf)
                        cont = cont + 1
                    End If

                    slinha = "-----------------------------ÚLTIMOS 10 MOVIMENTOS-------------------------------"
                    'Adiciona cabeçalho ao arquivo
                    oSfile.AddText(sfile, slinha & vbCrLf)

                    cont = cont + 1
                    If dtMovto.Rows.Count > 0 Then
                        ' The column header is written only when there are movements; with none,
                        ' only the section title follows.
                        slinha = "DEPENDENTE                     DATA/COMPRA       ORÇAMENTO    STATUS    VALOR "
                        'Adiciona cabeçalho ao arquivo
                        oSfile.AddText(sfile, slinha & vbCrLf)

                        cont = cont + 1
                        For j As Integer = 0 To dtMovto.Rows.Count - 1
                            slinha = String.Empty
                            slinha = objSTR.PadR(dtMovto.Rows(j)("NOME_CONSUMIDOR").ToString, 30, " ") + " "
                            ' DTA_HRA_VENDA passes through ToString and CDate, so a value that
                            ' does not parse as a date raises an exception. That exception ends
                            ' the whole report at the outer Catch, leaving the lines written so
                            ' far.
                            slinha = slinha + objSTR.PadR(oData.DToC(CDate(dtMovto.Rows(j)("DTA_HRA_VENDA").ToString)), 10, " ") + "        "
                            slinha = slinha + objSTR.PadR(dtMovto.Rows(j)("NRO_VENDA").ToString, 10, " ") + "   "
                            ' Status A prints ABERTO and Q prints QUITADO. Anything else prints
                            ' ten spaces so that the value column keeps its position.
                            If dtMovto.Rows(j)("STS_VENDA").ToString = "A" Then
                                slinha = slinha + "ABERTO    "
                            ElseIf dtMovto.Rows(j)("STS_VENDA").ToString = "Q" Then
                                slinha = slinha + "QUITADO   "
                            Else
                                slinha = slinha + "          "
                            End If
                            slinha = slinha + objSTR.PadR(dtMovto.Rows(j)("VLR_VENDA").ToString, 7, " ")
                            oSfile.AddText(sfile, slinha & vbCrLf)
                            cont = cont + 1

                        Next
                    End If
                    ' Taking cont Mod 61 and then padding up to 61 ends each block on a multiple
                    ' of 61 lines. A type "1" client with 3 movements counts 7 + 1 + 1 + 1 + 3 =
                    ' 13 and gets 48 blank lines; a block counting 65 gives 4 and gets 57 more,
                    ' reaching 122.
                    cont = cont Mod 61

                    While cont < 61
                        slinha = " "
                        oSfile.AddText(sfile, slinha & vbCrLf)
                        cont = cont + 1
                    End While

                Next
            End If

            Return

        Catch ex As Exception

            ' Errors are only shown to the user. Whatever was already written stays in the file,
            ' and Finally closes the stream.
            MessageBox.Show(ex.Message, "Erro RelCli005", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)


        Finally
            ' sfile stays Nothing when the method left before creating the file, as on the F9
            ' return or with no client rows, so only an opened stream is closed.
            If sfile IsNot Nothing Then
                sfile.Close()
                'Libera recursos utilizados na montagem
                'do relatório
            End If
            If oShowAlert.Visible Then
                oShowAlert.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Lists open product orders (status "A") of the store in drEmpresa in CLI006&lt;sUser&gt;.TXT.
    ''' Each order gets one fixed-width line with ordered, stock, delivered and missing quantities,
    ''' the delivery date and the client.
    ''' </summary>
    Private Sub RelCli006()
        Dim arqstr As System.IO.FileStream = Nothing
        Dim sProduto, sEstoqueMin As String
        Dim dtTable As New DataTable
        Dim Faltas As Int32 = 0

        Try

            ' Parameters are cleared before adding @CODLOJA and @STSENCOMENDA because oComando is
            ' the command object the other reports here also use.
            oComando.CommandText = Encomendas(False)

            With oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                .AddWithValue("@STSENCOMENDA", "A")

            End With

            ' The file is created only when the read succeeds and returns rows. Otherwise the user
            ' is told there are no orders, and no file is deleted or created.
            If oAdo.GenericReadSql(dtTable, oComando, "Encomenda", Nothing, True) = True AndAlso dtTable.Rows.Count > 0 Then
                'Obter diretorio corrente
                sPath = CurDir() & "\" + "CLI006" & sUser & ".TXT"
                'Verifica se já existe um arquivo anterior
                If (File.Exists(sPath)) Then
                    ' Any earlier file with the same name is deleted first, so its old content
                    ' never mixes with this run.
                    File.Delete(sPath)
                End If

                'Seta variavel que indica numero do relatório
                sImp = "CLI010"
                'Cria arquivo
                oSfile.CriarArquivo(sPath, arqstr, 5000)
                'monta cabecalho do arquivo
                sLinha = "CAB=SISTEMA WELSAREL"
                oSfile.AddText(arqstr, sLinha & vbCrLf)

                sLinha = "CAB=RELATÓRIO PRODUTO / ENCOMENDAS             >CLI006<                 Data da Geração " & oData.DToCT(Date.Now)
                oSfile.AddText(arqstr, sLinha & vbCrLf)


                sLinha = String.Empty

                sLinha = "CAB=_______________________________________________________________________________________________________"
                oSfile.AddText(arqstr, sLinha & vbCrLf)



                sLinha = "CAB=Produto                 Encomenda Estoque Entrega Faltas    Data    Codigo  / Cliente                  "
                oSfile.AddText(arqstr, sLinha & vbCrLf)

                sLinha = String.Empty
                sLinha = "CAB=_______________________________________________________________________________________________________"
                oSfile.AddText(arqstr, sLinha & vbCrLf)
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    sEstoqueMin = String.Empty
                    sProduto = String.Empty
                    Faltas = 0
                    sProduto = dtTable.Rows(i)("DSC_PRODUTO").ToString
                    sEstoqueMin = dtTable.Rows(i)("QTA_ESTOQUE").ToString
                    sLinha = String.Empty
                    sLinha = objSTR.PadR(sProduto, 23, " ") & " "
                    sLinha &= objSTR.PadL(dtTable.Rows(i)("QTD_ENCOMENDA"), 9, " ") & " "

                    sLinha &= objSTR.PadL(sEstoqueMin, 7, " ") & " "

                    sLinha &= objSTR.PadL(dtTable.Rows(i)("QTD_ENTREGA"), 7, " ") & " "
                    Try
                        ' Faltas is ordered minus delivered, so 10 ordered and 4 delivered gives
                        ' 6. A value that cannot be converted, such as DBNull, makes it 0 instead
                        ' of failing the report.
                        Faltas = Convert.ToInt32(dtTable.Rows(i)("QTD_ENCOMENDA")) - Convert.ToInt32(dtTable.Rows(i)("QTD_ENTREGA"))
                    Catch ex As Exception
                        Faltas = 0
                    End Try
                    sLinha &= objSTR.PadL(Faltas.ToString, 6, " ") & " "
                    'Data da entrega
                    If dtTable.Rows(i)("DTA_ENTREGA") Is DBNull.Value OrElse oData.DToC(dtTable.Rows(i)("DTA_ENTREGA")) = "01/01/1900" Then
                        sLinha &= objSTR.PadL("__/__/____", 10, " ") & " "
                    Else
                        sLinha &= objSTR.PadL(oData.DToC(dtTable.Rows(i)("DTA_ENTREGA")), 10, " ") & " "

                    End If

                    sLinha &= objSTR.PadL(CStr(dtTable.Rows(i)("COD_CLIENTE")), 7, " ") & "  "

                    sLinha &= objSTR.PadR(dtTable.Rows(i)("NOME_FANTASIA").ToString, 26, " ") & " "

                    ' The last row is written without vbCrLf, so the file does not end with a line
                    ' break.
                    If i = dtTable.Rows.Count - 1 Then
                        oSfile.AddText(arqstr, sLinha)
                    Else
                        oSfile.AddText(arqstr, sLinha & vbCrLf)
                    End If

                Next
            Else
                MessageBox.Show("Não Existe Encomenda de Produtos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)


            End If
            Return

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro RelCli006", MessageBoxButtons.OK)

        Finally

            ' arqstr stays Nothing when no file was created, so only a stream that was actually
            ' opened is closed, whether the loop finished or threw.
            If arqstr IsNot Nothing Then
                arqstr.Close()
            End If

        End Try

    End Sub


End Class
