' Code for a dependent-maintenance form: it saves edits to a dependent, suggests and checks
' dependent codes, and writes a dependents report to a text file. Every database call reuses the
' form's shared command object oComando, so each method clears or replaces its CommandText,
' parameters and Connection before running it. Atualizar runs two updates in order: first the
' record that Confatua finds for the current code, then the dependent's own fields. That second
' update decides whether the dependent code is still editable. Lookups treat "the read returned
' rows" as "the code exists", and most failures only show a message box.
#Region "Imports"

Imports Conexao.GenericCommand
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas
Imports Auxiliares.FrmShowAlert
Imports TorneRia
Imports System.Data.SqlClient
Imports Auxiliares.Auxiliar

#End Region

Partial Class FormDep001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the form in two stages. Confatua looks up the record for the current code and returns
    ''' its cod_consumidor in ConfAtua. If that is found, the address and registration fields are
    ''' updated; if not, Recatua("PRINC") runs instead. The second stage runs only when ConfAtua is
    ''' non-empty. A failed update shows a message but does not stop the method. An exception stops
    ''' the remaining steps, including AtuaPesquisa.
    ''' </summary>
    Private Sub Atualizar()
        Dim sComando As String = Nothing
        Dim ConfAtua As String = New String("")
        Dim dataAtua As String = New String("")

        Try
            ' The duplicate check runs only when the typed code differs from the loaded row's
            ' cod_dependente. Saving a record without changing its code never counts it as a
            ' duplicate of itself.
            If Me.codigoMaskEdit.Text <> Me.drPesquisar.Item("cod_dependente").ToString() _
       AndAlso VerificaCodDep(Trim(Me.codigoMaskEdit.Text)) Then
                MessageBox.Show("Código Já Utilizado !")
                Exit Sub
            End If

            ' Confatua returns False when the lookup found a row. It returns True when nothing was
            ' found or the query threw, and in those cases ConfAtua stays empty.
            If Me.Confatua(ConfAtua) = False Then
                sComando = ComandoTxt.Atualiza_Consumidor("A", Me.sCodCli, ConfAtua)

                Me.oComando.Parameters.Clear()

                With Me.oComando.Parameters
                    ' @DTACAD is always stamped with the current time, whatever registration date
                    ' the record had before.
                    dataAtua = Me.oData.DToST(System.DateTime.Now)

                    .AddWithValue("@DTACAD", dataAtua)
                    ' An empty masked date such as "  /  /    " becomes "//" once trimmed and
                    ' stripped of spaces. It is then sent as DBNull rather than passed to CToS.
                    .AddWithValue("@DTAADM", IIf(Trim(Me.AdmissaoMaskEdit.Text).Replace(" ", "") <> "//", Me.oData.CToS(Me.AdmissaoMaskEdit.Text), DBNull.Value))
                    ' Empty text fields go to the database as DBNull. Non-empty ones are trimmed,
                    ' and single quotes are removed from the free-text ones.
                    .AddWithValue("@ENDERECO", IIf(Trim(Me.endTextBox.Text) = String.Empty, DBNull.Value, Trim(Me.endTextBox.Text).Replace("'", "")))
                    .AddWithValue("@NUMERO ", IIf(Trim(Me.nroImovelTextBox.Text) <> String.Empty, Trim(Me.nroImovelTextBox.Text), DBNull.Value))
                    .AddWithValue("@COMPL", IIf(Trim(Me.complTextBox.Text) = String.Empty, DBNull.Value, Trim(Me.complTextBox.Text).Replace("'", "")))
                    .AddWithValue("@BAIR", IIf(Trim(Me.bairroTextBox.Text) = String.Empty, DBNull.Value, Trim(Me.bairroTextBox.Text).Replace("'", "")))
                    ' A blank combo sends DBNull. Otherwise the selected item is turned into its
                    ' table code through Diversos.GetCodTab with the table name "UF", "GRUPO" or
                    ' "SETOR".
                    .AddWithValue("@ESTADO", IIf(Me.ufComboBox.Text.ToString() = "", DBNull.Value, Diversos.GetCodTab(Me.ufComboBox.SelectedItem, "UF")))
                    .AddWithValue("@MUN ", IIf(Trim(Me.cidadeTextBox.Text) = String.Empty, DBNull.Value, Trim(Me.cidadeTextBox.Text).Replace("'", "")))
                    .AddWithValue("@CEP ", IIf(Trim(Me.cepTextBox.Text) <> String.Empty, Trim(Me.cepTextBox.Text), DBNull.Value))
                    .AddWithValue("@FONE", IIf(Trim(Me.foneTextBox.Text) = String.Empty, DBNull.Value, Trim(Me.foneTextBox.Text)))
                    .AddWithValue("@CPF ", IIf(Trim(Me.cpfCnpjTextbox.Text) = String.Empty, DBNull.Value, Trim(Me.cpfCnpjTextbox.Text)))
                    .AddWithValue("@GRUPO", IIf(Me.grupoComboBox.Text.ToString() <> "", Diversos.GetCodTab(Me.grupoComboBox.SelectedItem, "GRUPO"), DBNull.Value))

                    .AddWithValue("@SETOR ", IIf(Me.setorComboBox.Text.ToString() <> "", Diversos.GetCodTab(Me.setorComboBox.SelectedItem, "SETOR"), DBNull.Value))
                    dataAtua = Me.dataMaskEdit.Text

                    ' If CToS throws on the typed date, the error is swallowed and the raw mask
                    ' text is sent as @DTAGEN.
                    Try
                        dataAtua = Me.oData.CToS(dataAtua)
                    Catch ex As Exception

                    End Try

                    .AddWithValue("@DTAGEN", dataAtua)
                    .AddWithValue("@TIPO", DBNull.Value)

                    If Me.MilhagenCheckBox.Checked = True Then
                        .AddWithValue("@MILHAGEN", "S")
                    Else
                        .AddWithValue("@MILHAGEN", "N")
                    End If


                End With


                ' The connection and command text are set only after the parameters are built,
                ' because the same oComando object is shared by every query in the form.
                Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
                Me.oComando.CommandText = sComando

                If Me.oAdo.GenericExecSqlNonQuery(Me.oComando) = False Then
                    MessageBox.Show("Não Foi Possivel Atualizar o Dependente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

                End If
            Else
                ' No record matched the code, so Recatua("PRINC") runs in place of the first
                ' update.
                Me.Recatua("PRINC")
            End If

            If ConfAtua <> String.Empty Then
                ' An enabled code field selects command "B" and adds @CODDEP below. A locked field
                ' selects "C" and sends no @CODDEP.
                If Me.codigoMaskEdit.Enabled = True Then
                    sComando = ComandoTxt.Atualiza_Consumidor("B", Me.sCodCli, ConfAtua)
                Else
                    sComando = ComandoTxt.Atualiza_Consumidor("C", Me.sCodCli, ConfAtua)
                End If


                Me.oComando.Parameters.Clear()

                With Me.oComando.Parameters
                    .AddWithValue("@CONSUMIDOR ", Trim(Me.nomeTextBox.Text).Replace("'", ""))
                    .AddWithValue("@TIPOCONSUMIDOR ", "X")
                    ' Decimal.Parse throws on an empty or non-numeric limit. The outer Catch then
                    ' reports it, even though the first update has already been executed.
                    .AddWithValue("@VLRLIMITE ", Decimal.Parse(Me.limiteMaskEdit.Text))

                    .AddWithValue("@OBSERVACAO ", Me.situacaoTextBox.Text.Replace("'", ""))

                    If Me.BloqueadoCheckBox.Checked = True Then
                        .AddWithValue("@BLOQUEIO ", "B")
                        Me.situLabel.Text = "BLOQUEADO"
                    Else

                        ' Unchecked with a stored flag other than "E" becomes "A". The Else below
                        ' is reached only when the stored flag is "E", so that flag is sent back
                        ' unchanged and the label shows EXCLUÍDO.
                        If Me.BloqueadoCheckBox.Checked = False AndAlso Me.drPesquisar.Item("Flag_Bloqueio").ToString() <> "E" Then
                            .AddWithValue("@BLOQUEIO ", "A")
                            Me.situLabel.Text = "ATIVO"
                        Else
                            .AddWithValue("@BLOQUEIO ", Me.drPesquisar.Item("Flag_Bloqueio"))
                            If Me.drPesquisar.Item("Flag_Bloqueio").ToString() = "A" Then
                                Me.situLabel.Text = "ATIVO"
                            ElseIf Me.drPesquisar.Item("Flag_Bloqueio").ToString() = "B" Then
                                Me.situLabel.Text = "BLOQUEADO"
                            ElseIf Me.drPesquisar.Item("Flag_Bloqueio").ToString() = "E" Then
                                Me.situLabel.Text = "EXCLUÍDO"
                            End If


                        End If
                    End If

                    If Me.codigoMaskEdit.Enabled = True Then
                        .AddWithValue("@CODDEP", Trim(Me.codigoMaskEdit.Text))
                    End If


                    ' If neither sex radio button is checked, DBNull is sent.
                    If Me.MasculinoRadioButton.Checked = True Then
                        .AddWithValue("@SEXO", "M")
                    ElseIf Me.FemininoRadioButton.Checked = True Then
                        .AddWithValue("@SEXO", "F")
                    Else
                        .AddWithValue("@SEXO", DBNull.Value)
                    End If



                End With

                Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
                Me.oComando.CommandText = sComando

                If Me.oAdo.GenericExecSqlNonQuery(Me.oComando) = True Then
                    ' After a successful save the code is locked and sTempCod is cleared. Later
                    ' Confatua calls then look up the typed code instead of sTempCod.
                    If Me.codigoMaskEdit.Enabled = True Then
                        Me.codigoMaskEdit.Enabled = False
                        Me.sTempCod = String.Empty
                    End If
                    Me.Lertabela()

                Else
                    MessageBox.Show("Não Foi Possivel Atualizar o Dependente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

                End If
            Else
                Me.Recatua("SEC")
            End If

            ' Refreshes the search results after both stages, including when an update reported
            ' failure.
            Me.AtuaPesquisa()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Atualizar", MessageBoxButtons.OK, MessageBoxIcon.Hand)

        End Try
    End Sub

    ''' <summary>
    ''' Reads Codigo_MaxDep("A") for the current customer and returns the first row's "codigo"
    ''' column in novocodigo. If the read reports no rows, it returns an empty string. If it throws,
    ''' novocodigo keeps whatever the caller passed in.
    ''' </summary>
    Sub CdepCodMax(ByRef novocodigo As String)
        Dim Sdr() As DataRow = Nothing
        Dim oTabela As DataTable = New DataTable
        Try
            oTabela.Clear()
            Sdr = Nothing
            Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
            Me.oComando.CommandText = ComandoTxt.Codigo_MaxDep("A", Me.sCodCli)

            If Me.oAdo.GenericReadSql(oTabela, Me.oComando, "dep") = True Then
                Sdr = oTabela.Select
                novocodigo = Sdr(0).Item("codigo")
            Else
                novocodigo = ""

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CdepCodMax", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when Check_Codigo finds rows for the typed code, meaning the code is taken,
    ''' and True when none are found. After an exception the function falls through and returns the
    ''' default False.
    ''' </summary>
    Private Function Checkcod() As Boolean
        Dim ComandoSql As String = New String("")
        Dim tabela As DataTable = New DataTable
        Try
            ComandoSql = ComandoTxt.Check_Codigo("A", Trim(Me.sCodCli), Trim(Me.codigoMaskEdit.Text))
            Me.oComando.CommandText = ComandoSql
            Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
            If Me.oAdo.GenericReadSql(tabela, Me.oComando, "dep") = True Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Checkcod", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Function

    ''' <summary>
    ''' Builds a suggested code from Codigo_MaxDep("B"). It then advances by one for as long as
    ''' Selecionar_Consumidor("A") still finds that code. If the first read returns nothing, the
    ''' result is "0".
    ''' </summary>
    Sub Checkcodmax(ByRef codconsumidor As String)
        Dim comandosql As String = New String("")
        Dim tabela As DataTable = New DataTable
        Dim tabel As DataSet = New DataSet
        Try
            tabela.Clear()
            comandosql = ComandoTxt.Codigo_MaxDep("B", Me.sCodCli)
            Me.oComando.CommandText = comandosql
            Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
            If Me.oAdo.GenericReadSql(tabela, Me.oComando, "dep") = True Then


                If Val(tabela.Rows(0).Item("codigoPri")) > Val(tabela.Rows(0).Item("codigoPri")) + 1 Then
                    codconsumidor = objSTR.PadL(Val(tabela.Rows(0).Item("codigoPri")), 7, "0")
                ElseIf Val(tabela.Rows(0).Item("codigoPri")) = Val(tabela.Rows(0).Item("codigoPri")) + 1 Then
                    codconsumidor = objSTR.PadL(Val(tabela.Rows(0).Item("codigoPri")) + 1, 7, "0")
                Else
                    codconsumidor = objSTR.PadL(Val(tabela.Rows(0).Item("codigosec")) + 1, 7, "0")
                End If

                ' Keeps incrementing the candidate until a lookup for it comes back empty. The
                ' loop ends only when the read returns False.
                Do While True
                    tabela = New DataTable
                    comandosql = ComandoTxt.Selecionar_Consumidor("A", Me.sCodCli, codconsumidor)
                    'Perform search query using command and adapter
                    Me.oComando.CommandText = comandosql
                    Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
                    'Verifica se já existe codigo com o proximo numero
                    If Me.oAdo.GenericReadSql(tabel, Me.oComando, "dep") = True Then
                        codconsumidor = objSTR.PadL(Val(codconsumidor) + 1, 7, "0")
                    Else
                        Exit Do
                    End If
                Loop
            Else
                codconsumidor = "0"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodMax", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            ' Runs even after an exception, so the caller always receives the code passed through
            ' objSTR.PadL with width 7 and fill "0".
            codconsumidor = objSTR.PadL(codconsumidor, 7, "0")
        End Try
    End Sub

    ' Checa se o código digitado é válido
    Public Function checkDepCode(ByVal searchString As String) As Boolean
        Dim taCustomers As DataTable = Nothing

        Dim oAdo As New GenericSql
        Dim oContador As Conexao.GenericCommand = New Conexao.GenericCommand

        Try
            If searchString <> "" Then

                oContador.CommandText = ComandoTxt.Selecionar_Consumidor("C", Me.sCodCli, searchString)

                oContador.Connection = Conexao.GenericCommand.GenericConnection

                ' The lookup result is read into the form's shared objtable, replacing whatever
                ' that table held before.
                If oAdo.GenericReadSql(Me.objtable, oContador, "dep") = True Then
                    Return False
                Else
                    Return True
                End If
            Else
                If Me.drPesquisar Is System.DBNull.Value Or Me.drPesquisar Is Nothing Then
                    Me.oPesquisa.Conferencia(Me.sCodCli, "codigo", Conexao.GenericCommand.GenericConnection)
                End If
            End If


            If taCustomers Is Nothing Then
            Else
                taCustomers.Dispose()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodDepCode", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Function

    ''' <summary>
    ''' Calls the FormClosing handler directly, with UserClosing as the reason and the given cancel
    ''' flag. Any Cancel value the handler sets stays in the local event args and is not returned to
    ''' the caller.
    ''' </summary>
    Private Sub CloseHandle(ByVal sender As System.Object, ByVal cancelBoolean As Boolean)
        Dim e As New System.Windows.Forms.FormClosingEventArgs(System.Windows.Forms.CloseReason.UserClosing, cancelBoolean)
        Me.FormDep001_FormClosing(sender, e)
    End Sub

    ''' <summary>
    ''' While the code field is editable, the lookup uses sTempCod rather than the typed code. Once
    ''' the field is locked, the trimmed typed code is used. On a match, cod_consumidor is filled
    ''' from the first row and the function returns False. No match or an exception returns True.
    ''' </summary>
    Private Function Confatua(ByRef cod_consumidor As String) As Boolean
        Dim objTab As DataTable = New DataTable

        Try
            Confatua = True

            If Me.codigoMaskEdit.Enabled = True Then
                Me.oComando.CommandText = ComandoTxt.Selecionar_Consumidor("D", Me.sCodCli, Me.sTempCod)
            Else
                Me.oComando.CommandText = ComandoTxt.Selecionar_Consumidor("D", Me.sCodCli, Trim(Me.codigoMaskEdit.Text))
            End If

            Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
            If Me.oAdo.GenericReadSql(objTab, Me.oComando, "dep") = True Then
                cod_consumidor = objTab.Rows(0).Item("cod_consumidor").ToString()
                Confatua = False
            Else
                Confatua = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConfAtua", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

        Return Confatua
    End Function

    ''' <summary>
    ''' Writes the dependents report for the current customer to DEPENDENTE&lt;user&gt;.TXT in the
    ''' current directory and hands it to SReport.EnvImp. A progress window stays open until the
    ''' Finally closes it. The function assigns no return value, so it returns False.
    ''' </summary>
    Private Function Dep001() As Boolean
        Dim scpo As Integer
        Dim sdeb As Decimal
        Dim st As String
        Dim sArquivo As String = New String("")
        Dim svalor As String
        Dim scodcon As String = New String("")
        Dim nomcon As String = New String("")
        Dim situacao As String = New String("")
        Dim sdebdep As String = New String("")
        Dim ssaldodep As String = New String("")
        Dim sdebito As Decimal
        Dim oFileStream As System.IO.FileStream = Nothing

        Try
            oMsg = New Auxiliares.FrmShowAlert
            objtable = New DataTable

            sArquivo = CurDir() & "\DEPENDENTE" & Trim(Almevik.ProPublicas.sUser) & ".TXT"

            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()

            Me.oComando.CommandText = ComandoTxt.Dep001(Me.sCodCli)
            Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
            Me.oAdo.GenericReadSql(Me.objtable, Me.oComando, "Cliente")

            oFile.CriarArquivo(sArquivo, oFileStream, 5000)

            ' Header lines carry the "CAB=" prefix. The first one uses the company's trade name
            ' when drEmpresa is loaded and a fixed name when it is not.
            If Auxiliares.Publicas.drEmpresa Is Nothing = False Then
                st = "CAB=" & Trim(Auxiliares.Publicas.drEmpresa.Item("DSC_FANTASIA").ToString())
                Me.oFile.AddText(oFileStream, st & vbNewLine)
            Else
                st = "CAB=APOTHEKE"
                Me.oFile.AddText(oFileStream, st & vbNewLine)
            End If

            st = "CAB=Relatório dos Dependentes      DEP001      Data da Geração " & Date.Now
            Me.oFile.AddText(oFileStream, st & vbNewLine)

            st = "CAB=______________________________________________________________________________"
            Me.oFile.AddText(oFileStream, st & vbNewLine)

            st = "CAB=Código          Nome                           Status      Limite     Débito  "
            Me.oFile.AddText(oFileStream, st & vbNewLine)

            If Me.objtable.Rows.Count > 0 Then
                For ct As Integer = 0 To Me.objtable.Rows.Count - 1
                    ' The percentage is computed in floating point and then stored as an Integer.
                    ' For example, row index 1 of 3 gives 33.33, which is shown as 33%.
                    scpo = (ct * 100) / Me.objtable.Rows.Count

                    oMsg.lblMSG.Text = "Aguade..." & scpo & "%"
                    oMsg.Refresh()
                    oMsg.lblMSG.Refresh()

                    st = String.Empty

                    scodcon = Me.objtable.Rows(ct).Item("COD_DEPENDENTE")
                    ' Fixed column layout: code padded to 16, name cut or padded to 30 plus a
                    ' space, status padded to 9 plus a space, then limit and debit at 10 each.
                    st = st & objSTR.PadR(scodcon, 16, " ")

                    If Me.objtable.Rows(ct).Item("NOME_CONSUMIDOR").ToString.Length > 30 Then
                        nomcon = Me.objtable.Rows(ct).Item("NOME_CONSUMIDOR").ToString.Substring(0, 30)
                        st = st & nomcon & " "

                    Else
                        nomcon = Me.objtable.Rows(ct).Item("NOME_CONSUMIDOR")
                        st = st & objSTR.PadR(nomcon, 30, " ") & " "
                    End If

                    If Me.objtable.Rows(ct).Item("FLAG_BLOQUEIO").ToString = "A" Then
                        situacao = "ATIVO"
                    ElseIf Me.objtable.Rows(ct).Item("FLAG_BLOQUEIO").ToString = "B" Then
                        situacao = "BLOQUEADO"
                    ElseIf Me.objtable.Rows(ct).Item("FLAG_BLOQUEIO").ToString = "E" Then
                        ' Flag "E" is printed here as INATIVO, while the edit screen labels the
                        ' same flag EXCLUÍDO.
                        situacao = "INATIVO"
                    Else
                        situacao = String.Empty
                    End If

                    st = st & objSTR.PadR(situacao, 9, " ") & " "

                    svalor = Me.objtable.Rows(ct).Item("VLR_LIMITE")
                    ' sdeb totals the limits. sdebito totals the debits that
                    ' GetDebitoSaldoDependente leaves in sdebdep for each row, and those feed the
                    ' TOTAL line.
                    sdeb = sdeb + Me.objtable.Rows(ct).Item("VLR_LIMITE")
                    st = st & objSTR.PadL(svalor, 10, " ") & " "

                    svalor = String.Empty
                    Diversos.GetDebitoSaldoDependente(Me.sCodCli, Me.objtable.Rows(ct).Item("COD_CONSUMIDOR"), Me.objtable.Rows(ct).Item("VLR_LIMITE"), sdebdep,
                    ssaldodep, GenericConnection, False)

                    svalor = svalor & sdebdep
                    sdebito = sdebito + CType(sdebdep, Double)
                    st = st & objSTR.PadL(svalor, 10, " ") & " "

                    Me.oFile.AddText(oFileStream, st & vbNewLine)
                Next

                If sdeb > 0 OrElse sdebito > 0 Then
                    ' "TOTAL" plus 52 spaces makes 57 characters, which equals 16 + 31 + 10. The
                    ' two totals therefore line up under the limit and debit columns. The line is
                    ' written only if either total is positive.
                    st = "TOTAL" & Space(52) & objSTR.PadL(sdeb, 10, " ") & " " & objSTR.PadL(sdebito, 10, " ")
                    Me.oFile.AddText(oFileStream, st & vbNewLine)
                End If
            End If

            ' The stream is closed before EnvImp so the file is complete when it is handed over.
            ' The Finally closes it again, which covers the path where an exception occurs first.
            oFileStream.Close()
            Auxiliares.SReport.EnvImp("Relatório Gerado Com Sucesso !", "DEP001", sArquivo, Me)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Dep001", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            Auxiliares.Auxiliar.FechaShow(oMsg)
            If oFileStream IsNot Nothing Then oFileStream.Close()
        End Try
    End Function

End Class
