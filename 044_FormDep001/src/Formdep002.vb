' Windows Forms screen for the dependent rows of TB_CONSUMIDOR_SEC that belong to client
' sCodigoCli under related consumer sCodigoCon. It browses, edits, inserts, excludes and
' reactivates those rows and prints them to a text report. pesquisa loads the rows into the shared
' drdepdep array, preenche copies one row into the controls, and the field i holds that row's
' index for atualizar and the F12 path. lertela and lertabela each join the control texts into one
' string, and a difference between them makes F9 and F12 ask to save. Every query runs through the
' one oGenericSql command.
Imports System.Runtime.InteropServices
Imports Conexao
Imports Auxiliares
Imports TorneRia
Imports Almevik
Public Class Formdep002
    ''' <summary>
    ''' Browse dialog used by f3Button_Click; BrowseTable returns the index of the picked row, and
    ''' the caller acts only when that index is zero or more.
    ''' </summary>
    Dim obrowser As New Auxiliares.browseForm
    ''' <summary>
    ''' Dependent rows of the current client and related consumer, ordered by name. The field is
    ''' shared by every instance of the form. pesquisa sets it to Nothing first and refills it only
    ''' when the read succeeds, so it can be Nothing after a failed read.
    ''' </summary>
    Public Shared drdepdep() As System.Data.DataRow = Nothing
    ''' <summary>
    ''' Rows from the F3 search, indexed by the position the browse dialog returns.
    ''' </summary>
    Dim drPesquisa() As DataRow = Nothing
    ''' <summary>
    ''' Kept Nothing so that valor, when handed this value, takes the branch that reformats an
    ''' existing string instead of handling a keystroke.
    ''' </summary>
    Dim nada As EventArgs = Nothing
    ''' <summary>
    ''' Data-access helper. Load creates it, and pesquisa, inserir and retornacod replace it with a
    ''' fresh instance before their reads.
    ''' </summary>
    Dim objADOGeneric As Conexao.ADOSeven.GenericSql
    Dim dtTable As New DataTable
    ''' <summary>
    ''' The single command object reused by almost every query on the form. Each method clears its
    ''' parameters and sets the connection and text before running. A call made while another method
    ''' is still building a command would therefore overwrite that command.
    ''' </summary>
    Dim oGenericSql As New GenericCommand
    Dim oFuncao As New SFuncoes
    ''' <summary>
    ''' cod_consumidor generated by checkcodmax with type "C" inside inserir and written as the new
    ''' row's key; being shared, the last value stays visible to other instances.
    ''' </summary>
    Public Shared sNovoCodigo As String = New String(String.Empty)
    ''' <summary>
    ''' Index into drdepdep of the record on screen. f3Button_Click, atualizar and inserir set it.
    ''' atualizar reads drdepdep(i) for the status and cod_consumidor it writes back, and the F12
    ''' decline path reloads that row.
    ''' </summary>
    Dim i As Int32 = 0
    ''' <summary>
    ''' True while the screen holds a record not yet saved; while it is set, F12 inserts instead of
    ''' updating.
    ''' </summary>
    Dim bCadastro As Boolean = False
    ''' <summary>
    ''' Decides, when the form loads, whether the limit field can be edited.
    ''' </summary>
    Public Shared bLimite As Boolean
    ''' <summary>
    ''' Dependent code generated for a new record by CdepCodMax or checkcodmax.
    ''' </summary>
    Dim sCodMax As String = New String(String.Empty)
    ''' <summary>
    ''' Baseline snapshot of the controls, taken by lertabela after a load or save; it is compared
    ''' with sTela to detect edits.
    ''' </summary>
    Dim sTabela As String = New String(String.Empty)
    ''' <summary>
    ''' Snapshot of the controls built by lertela when checking for edits, and by preenche after it
    ''' fills the controls.
    ''' </summary>
    Dim sTela As String = New String(String.Empty)
    ''' <summary>
    ''' Text of the last dependent list query; retornacod puts it back into oGenericSql after its
    ''' own read.
    ''' </summary>
    Dim sSelectString As String = New String(String.Empty)
    ''' <summary>
    ''' Ceiling for the sum of dependent limits, checked in limiteMaskEdit_Validated; zero turns
    ''' that check off.
    ''' </summary>
    Public dVlrLimite As Decimal = 0
    Public Shared sCodigoCli As String = New String(String.Empty)
    Public Shared sCodigoCon As String = New String(String.Empty)

    ''' <summary>
    ''' Marks the displayed dependent as excluded by setting FLAG_BLOQUEIO to "E" instead of
    ''' removing the row, so redoButton_Click can restore it. The button disables itself first, so a
    ''' second click during the update does nothing. Only the error path turns it back on, because a
    ''' successful exclusion leaves the record in the state that enables redo instead.
    ''' </summary>
    Private Sub delButton_Click(sender As System.Object, e As System.EventArgs) Handles delButton.Click
        Dim sDelString As String = Nothing

        Try
            If delButton.Enabled = True Then
                delButton.Enabled = False

                ' Matches by client, dependent code and related consumer; the extra COD_CONSUMIDOR
                ' <> @codconrel keeps the related consumer's own row out of the update.
                sDelString = "update tb_consumidor_sec set FLAG_BLOQUEIO = @BLOQUEIO WHERE COD_CLIENTE = @codcli AND COD_DEPENDENTE = @codep AND COD_CONSUMIDOR_RELAC = @codconrel AND COD_CONSUMIDOR <> @codconrel "

                oGenericSql.Parameters.Clear()
                oGenericSql.Parameters.AddWithValue("@BLOQUEIO ", "E")
                oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
                oGenericSql.Parameters.AddWithValue("@codep", codigoMaskEdit.Text)
                oGenericSql.Parameters.AddWithValue("@codconrel", sCodigoCon)
                oGenericSql.Connection = GenericCommand.GenericConnection
                oGenericSql.CommandText = sDelString
                objADOGeneric.GenericExecSqlNonQuery(oGenericSql, False, False, True, True)


                ' The label changes before lertabela runs, so the new status becomes part of the
                ' baseline and F9 or F12 will not treat it as an unsaved edit.
                situLabel.Text = "EXCLUIDO"
                redoButton.Enabled = True

                lertabela()

                ' Reloads drdepdep so the list and any later atualizar see the new flag.
                pesquisa()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro delButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            delButton.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick a dependent from a browse list and shows it. The list is read into its
    ''' own table, and the chosen row is then found in drdepdep by nome_consumidor. This is needed
    ''' because the browse query and pesquisa select different columns and filters, so the two
    ''' arrays need not share indexes. When two dependents share a name, the first one in drdepdep
    ''' is shown.
    ''' </summary>
    Private Sub f3Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f3Button.Click
        Dim posicao As Int32 = 0

        Try
            drPesquisa = Nothing
            dtTable = Nothing

            sSelectString = "SELECT COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, OBSERVACAO, FLAG_BLOQUEIO, FLAG_LIMITE, COD_DEPENDENTE FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = @codcli AND COD_CONSUMIDOR_RELAC = @codconrel AND COD_CONSUMIDOR <> @codconrel ORDER BY NOME_CONSUMIDOR "

            oGenericSql.Parameters.Clear()
            oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
            oGenericSql.Parameters.AddWithValue("@codconrel", sCodigoCon)
            oGenericSql.Connection = GenericCommand.GenericConnection
            oGenericSql.CommandText = sSelectString
            objADOGeneric.GenericReadSql(dtTable, oGenericSql, "Cliente", Nothing, True)

            drPesquisa = dtTable.Select()

            ' An empty result stops here, before the browse dialog opens with nothing to pick.
            If drPesquisa.Length = 0 Then
                MessageBox.Show("Não Existe Dependente !")
                Exit Sub
            End If
            posicao = obrowser.BrowseTable(Me, dtTable, "Dependente", "D"c)
            i = 0
            Try

                ' A negative position means the dialog closed without a choice, and the current
                ' record stays on screen.
                If posicao >= 0 Then
                    ' On a match, i is left at the matched index, which is the record atualizar
                    ' will later write to.
                    Do Until i = drdepdep.Length
                        If drdepdep(i)("nome_consumidor") <> drPesquisa(posicao)("nome_consumidor") Then
                            i = i + 1
                        Else

                            Preenche(drdepdep(i))

                            Exit Do

                        End If
                    Loop
                End If

            Catch ex As Exception
                MessageBox.Show("Funçao ***Formdep002/F3Button*** " & ex.ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    ''' <summary>
    ''' Starts a new dependent after the user confirms. The company flag FLG_CODIGO_DEPENDENTE
    ''' decides how the code is obtained: "U" leaves the code field open for typing, and any other
    ''' value fills it with the next number from checkcodmax and locks it. bCadastro is set in both
    ''' cases so that F12 inserts.
    ''' </summary>
    Private Sub f4Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f4Button.Click
        Try
            'inclui novo dependente
            If MessageBox.Show("Cadastrar Novo Depente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                limpaform()
                If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE").ToString = "U" Then
                    codigoMaskEdit.Enabled = True
                Else
                    ' Load uses CdepCodMax while this path uses checkcodmax; the two queries
                    ' filter existing codes differently and can produce different numbers.
                    checkcodmax(sCodMax, "D")
                    codigoMaskEdit.Enabled = False
                    codigoMaskEdit.Text = sCodMax
                    codigoMaskEdit.Enabled = False
                    nomeTextBox.Focus()
                End If

                bCadastro = True
                codigoMaskEdit.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Report generation; imprime shows its own errors.
    ''' </summary>
    Private Sub f7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f7Button.Click
        Try
            imprime()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves if needed and then closes. lertela takes a snapshot now. When it differs from the
    ''' baseline sTabela and the user confirms, a code not yet used under this client and related
    ''' consumer is inserted, and an existing one is updated. The form closes whether or not
    ''' anything changed or was confirmed. An exception stops before Me.Close and leaves the form
    ''' open.
    ''' </summary>
    Private Sub f9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f9Button.Click

        Try
            ' Insert mode is dropped here; the choice between insert and update below depends only
            ' on checkDepCod.
            If bCadastro Then bCadastro = False
            lertela()

            If sTela <> sTabela Then
                If MessageBox.Show("Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    If checkDepCod(codigoMaskEdit.Text) Then
                        inserir()
                    Else
                        atualizar()
                    End If
                End If

            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Saves without closing. In insert mode a free code is inserted directly; a taken code prompts
    ''' for a replacement from CdepCodMax, which is inserted only if it is also free. Otherwise,
    ''' with dependents loaded and the snapshots different, the user either saves through atualizar
    ''' or declines and gets drdepdep(i) reloaded, which discards the edits. With no dependents
    ''' loaded it goes straight to inserir. sCodigo records the step reached, so an error message
    ''' shows where it stopped.
    ''' </summary>
    Private Sub f12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f12Button.Click

        Dim sCodigo As String = New String(String.Empty)
        ' This local shadows the field sCodMax, so the code generated here does not replace the
        ' one kept on the form.
        Dim sCodMax As String = New String(String.Empty)

        Try
            ' The Enabled check also guards the F12 key path, which calls this handler directly
            ' without going through the button.
            If f12Button.Enabled Then
                f12Button.Enabled = False
                sCodigo = "LerTabela"
                lertela()
                If bCadastro = True Then
                    sCodigo = "Cadastro"
                    If checkDepCod(Trim(codigoMaskEdit.Text)) = True Then
                        sCodigo = "Inserir " & bCadastro
                        inserir()
                        bCadastro = False
                    Else
                        sCodigo = "Codigo Existente"
                        If MessageBox.Show("Código Já Utilizado. Inclui Novo ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            sCodigo = "Pega Codigo"
                            ' For example, if the client's highest numeric dependent code is 41,
                            ' the field becomes "42", and that code is checked again before
                            ' inserting.
                            CdepCodMax(sCodMax)

                            codigoMaskEdit.Text = sCodMax


                            If checkDepCod(Trim(codigoMaskEdit.Text)) = True Then
                                sCodigo = "Inserir Codigo Novo"
                                inserir()
                                bCadastro = False
                            End If

                        End If
                    End If

                Else
                    sCodigo = "Ver DEPDEP"
                    If drdepdep IsNot Nothing AndAlso drdepdep.Length > 0 Then
                        sCodigo = "Verifica Alteração"
                        If sTabela <> sTela Then
                            If MessageBox.Show("Gravar Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                If drdepdep.Length = 0 Then
                                    sCodigo = "Inserir " & bCadastro
                                    inserir()
                                Else
                                    sCodigo = "Atualizar"
                                    atualizar()
                                End If
                            Else
                                sCodigo = "Inserir "
                                ' Declining the save reloads the stored row into the controls;
                                ' preenche also resets sTela.
                                Preenche(drdepdep(i))
                            End If
                        End If
                    Else
                        sCodigo = "Inserir DR " & bCadastro
                        inserir()
                    End If
                End If
                f12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "(" & sCodigo & ")" & vbCrLf & ex.Message, "Erro f12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            f12Button.Enabled = True
        Finally

            ' Runs on every exit, success or error, so the controls as they now stand become the
            ' new baseline.
            lertabela()

        End Try
    End Sub
    Private Sub redoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles redoButton.Click
        Dim sRedoString As String = Nothing


        Try
            If redoButton.Enabled = True Then
                redoButton.Enabled = False
                If drdepdep.Length > 0 Then
                    sRedoString = "update tb_consumidor_sec set FLAG_BLOQUEIO = @BLOQUEIO WHERE COD_CLIENTE = @codcli AND COD_DEPENDENTE = @codep AND COD_CONSUMIDOR_RELAC = @codconrel"

                    oGenericSql.Parameters.Clear()
                    oGenericSql.Parameters.AddWithValue("@BLOQUEIO ", "A")
                    oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
                    oGenericSql.Parameters.AddWithValue("@codep", Trim(codigoMaskEdit.Text))
                    oGenericSql.Parameters.AddWithValue("@codconrel", sCodigoCon)
                    oGenericSql.Connection = GenericCommand.GenericConnection
                    oGenericSql.CommandText = sRedoString
                    objADOGeneric.GenericExecSqlNonQuery(oGenericSql, False, False, True, True)

                    situLabel.Text = "ATIVO"
                    delButton.Enabled = True

                    lertabela()

                    pesquisa()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro reedoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            redoButton.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Writes the on-screen values over the stored dependent row identified by client, related
    ''' consumer, dependent code and the cod_consumidor of drdepdep(i), so i has to point at the
    ''' displayed record. flag_bloqueio is copied from that row, so an update never changes the
    ''' active or excluded state. After a successful write the list is reloaded and i moves to the
    ''' row whose cod_dependente equals the code field.
    ''' </summary>
    Private Sub atualizar()
        Dim UpdateString As String = Nothing
        Try
            UpdateString = "update tb_consumidor_sec set nome_consumidor = @nome, vlr_limite = @limite, observacao=@situacao, flag_bloqueio = @status ,flag_sexo = @sexo ,flag_limite = @flaglimite WHERE COD_CLIENTE = @codcli AND COD_CONSUMIDOR_RELAC = @codconrel AND COD_DEPENDENTE = @codep AND COD_CONSUMIDOR = @codcon"
            oGenericSql.Parameters.Clear()
            With oGenericSql.Parameters
                ' An empty name is stored as NULL rather than as an empty string.
                .AddWithValue("@nome", IIf(nomeTextBox.Text = String.Empty, DBNull.Value, Trim(nomeTextBox.Text)))
                .AddWithValue("@limite", Decimal.Parse(limiteMaskEdit.Text))
                .AddWithValue("@situacao", situacaoTextBox.Text)
                .AddWithValue("@status", drdepdep(i)("flag_bloqueio").ToString)
                ' flag_limite is "N" when the limit reads "0,00" or is empty, and "S" otherwise;
                ' for example, "150,00" gives "S".
                .AddWithValue("@flaglimite", IIf(limiteMaskEdit.Text = "0,00" Or limiteMaskEdit.Text = String.Empty, "N", "S"))
                ' Sex is stored as M or F from the radio buttons, or as NULL when neither is
                ' checked.
                If MasculinoRadioButton.Checked = True Then
                    .AddWithValue("@SEXO", "M")
                ElseIf FemininoRadioButton.Checked = True Then
                    .AddWithValue("@SEXO", "F")
                Else
                    .AddWithValue("@SEXO", DBNull.Value)
                End If
                .AddWithValue("@codcli", sCodigoCli)
                .AddWithValue("@codconrel", sCodigoCon)
                .AddWithValue("@codep", Trim(codigoMaskEdit.Text))
                .AddWithValue("@codcon", drdepdep(i)("COD_CONSUMIDOR").ToString)
            End With
            oGenericSql.Connection = GenericCommand.GenericConnection
            oGenericSql.CommandText = UpdateString
            If objADOGeneric.GenericExecSqlNonQuery(oGenericSql, False, False, True, True) Then
                pesquisa()
                i = 0
                ' The search stops at the first row whose code matches; without a match, i ends
                ' equal to drdepdep.Length.
                Do Until i = drdepdep.Length
                    If Trim(codigoMaskEdit.Text) = drdepdep(i)("cod_dependente") Then
                        Exit Do
                    End If
                    i = i + 1
                Loop
            Else
                MessageBox.Show("Não Foi Possivel Atualizar o Dependente do Dependente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' These run even after an error, so the baseline and the list match the database state
        ' after the attempt.
        lertabela()
        pesquisa()
    End Sub
    ''' <summary>
    ''' Returns, through novocodigo, one more than the client's highest dependent code that converts
    ''' to a number. The WHERE clause leaves out codes starting with one of the listed letters,
    ''' codes containing a comma, dot, space or hyphen, and codes longer than ten characters. It
    ''' counts only dependent rows and is not limited to the current related consumer. A failed read
    ''' gives an empty code.
    ''' </summary>
    Public Sub CdepCodMax(ByRef novocodigo As String)

        Dim sString As String = New String(String.Empty)
        Dim drConta() As DataRow = Nothing
        Dim dtConta As New DataTable

        Try
            dtConta.Clear()
            drConta = Nothing

            sString = "select MAX(CAST(cod_dependente AS INT))  as codigo from tb_consumidor_sec where " & _
                                                        " substring(cod_dependente,1,1) <> 'A' AND substring(cod_dependente,1,1) <> 'B' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'C' AND substring(cod_dependente,1,1) <> 'D' AND substring(cod_dependente,1,1) <> 'E' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'F' AND substring(cod_dependente,1,1) <> 'G' AND substring(cod_dependente,1,1) <> 'H' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'I' AND substring(cod_dependente,1,1) <> 'J' AND substring(cod_dependente,1,1) <> 'L' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'M' AND substring(cod_dependente,1,1) <> 'N' AND substring(cod_dependente,1,1) <> 'O' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'P' AND substring(cod_dependente,1,1) <> 'Q' AND substring(cod_dependente,1,1) <> 'R' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'S' AND substring(cod_dependente,1,1) <> 'T' AND substring(cod_dependente,1,1) <> 'U' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'V' AND substring(cod_dependente,1,1) <> 'X' AND substring(cod_dependente,1,1) <> 'Z' AND substring(cod_dependente,1,1) <> " & _
                                                        " 'K' AND substring(cod_dependente,1,1) <> 'W' AND substring(cod_dependente,1,1) <> 'Y' " & _
                                                        " and cod_dependente not like'%,%' and cod_dependente not like'%.%' and cod_dependente " & _
                                                        " not like'% %' and cod_dependente not like'%-%' and len(cod_dependente) <= 10 " & _
                                                        " AND COD_CLIENTE = @codcli and cod_consumidor <> cod_consumidor_relac"

            oGenericSql.Parameters.Clear()
            oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
            oGenericSql.Connection = GenericCommand.GenericConnection
            oGenericSql.CommandText = sString
            If objADOGeneric.GenericReadSql(dtConta, oGenericSql, "dep", Nothing, True) = True Then
                drConta = dtConta.Select()

                ' For example, MAX 41 gives Val("41") + 1 = 42, stored as "42". When no row
                ' qualifies, MAX is NULL, Val of its empty text is 0, and the result is "1".
                novocodigo = Val(drConta(0)("codigo").ToString) + 1

            Else
                novocodigo = ""
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CdepCodMax", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Returns, through novocodigo, the client's next number for either cod_consumidor (cTipo "C")
    ''' or cod_dependente (cTipo "D"). isnull turns an empty set into 0, so the first code is "1".
    ''' Rows are skipped when their cod_consumidor starts with one of the listed two-letter prefixes
    ''' or contains a comma, dot or space, and when their cod_dependente contains a hyphen. Any
    ''' other cTipo leaves the command text empty.
    ''' </summary>
    Public Sub checkcodmax(ByRef novocodigo As String, ByVal cTipo As String)

        Dim sString As String = New String(String.Empty)
        Dim drConta() As DataRow = Nothing
        Dim dtConta As New DataTable

        Try
            dtConta.Clear()
            drConta = Nothing

            If cTipo = "C" Then
                sString = "select (isnull(max(cast(cod_consumidor as int)),0) + 1) as codigo from tb_consumidor_sec " & _
                                "where substring(cod_consumidor,1,2) <> 'CA' AND substring(cod_consumidor,1,2) <> 'CH' AND " & _
                                " substring(cod_consumidor,1,2) <> 'DN' AND substring(cod_consumidor,1,2) <> 'IN' AND " & _
                                " substring(cod_consumidor,1,2) <> 'TK' AND cod_consumidor not like'%,%' and " & _
                                " cod_dependente not like'%-%' and cod_consumidor not like'%.%' " & _
                                " and cod_consumidor not like'% %'" & _
                                " and cod_cliente = @codcli"
            ElseIf cTipo = "D" Then
                ' The extra cod_consumidor <> cod_consumidor_relac condition makes only dependent
                ' rows count toward the next dependent code.
                sString = "select (isnull(max(cast(cod_dependente as int)),0) + 1) as codigo from tb_consumidor_sec " & _
                               "where substring(cod_consumidor,1,2) <> 'CA' AND substring(cod_consumidor,1,2) <> 'CH' " & _
                               "AND substring(cod_consumidor,1,2) <> 'DN' AND substring(cod_consumidor,1,2) <> 'IN' " & _
                               "AND substring(cod_consumidor,1,2) <> 'TK' AND cod_consumidor not like'%,%' and " & _
                               "cod_dependente not like'%-%' and cod_consumidor not like'%.%' and cod_consumidor " & _
                               "not like'% %' and cod_consumidor <> cod_consumidor_relac " & _
                               "and cod_cliente = @codcli"
            End If


            oGenericSql.Parameters.Clear()
            oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
            oGenericSql.Connection = GenericCommand.GenericConnection
            oGenericSql.CommandText = sString
            If objADOGeneric.GenericReadSql(dtConta, oGenericSql, "dep", Nothing, True) = True Then
                drConta = dtConta.Select()
                novocodigo = drConta(0)("codigo")

            Else
                ' A failed read yields an empty code, which callers place in the code field as it
                ' is.
                novocodigo = ""
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when searchString is free, meaning no dependent row of this client and related
    ''' consumer already uses it, and False when one does. An empty searchString skips the query and
    ''' returns the default False, the same answer as for a code in use; in f12Button_Click that
    ''' leads to the replacement-code prompt. Errors are rethrown with the method name as a prefix.
    ''' </summary>
    Public Function checkDepCod(ByVal searchString As String) As Boolean

        Dim returnBoolean As Boolean
        Dim dtTbl As DataTable = Nothing
        Dim sCodigo As String = New String(String.Empty)

        Try

            If searchString <> String.Empty Then
                ' checkcodmax has to run before the parameters below are added, because it clears
                ' and refills the same oGenericSql.
                checkcodmax(sCodigo, "D")

                oGenericSql.Parameters.Clear()
                oGenericSql.Parameters.AddWithValue("@codep", Trim(searchString))
                oGenericSql.Parameters.AddWithValue("@codconrel", sCodigoCon)
                oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
                oGenericSql.Connection = GenericCommand.GenericConnection
                oGenericSql.CommandText = " Select  cod_cliente , " & _
                " cod_consumidor, " & _
                " cod_dependente, " & _
                " cod_consumidor_relac " & _
                " from tb_consumidor_sec " & _
                " where  cod_dependente= @codep " & _
                " and  cod_consumidor_relac = @codconrel " & _
                " and  cod_cliente = @codcli " & _
                " and  cod_consumidor <> cod_consumidor_relac"
                ' AndAlso keeps Rows.Count from being read when the read did not succeed.
                If objADOGeneric.GenericReadSql(dtTbl, oGenericSql, "Dep", Nothing, True) = True AndAlso dtTbl.Rows.Count > 0 Then
                    returnBoolean = False
                Else
                    returnBoolean = True
                End If
            Else
                If dtTbl IsNot Nothing Then
                    dtTbl.Dispose()
                End If
            End If
        Catch ex As Exception
            Throw New System.Exception("checkDepCod" & vbCrLf & ex.Message)
        End Try
        Return returnBoolean
    End Function

    ''' <summary>
    ''' Resets the form state and then loads the dependent list. With a list, the first row by name
    ''' is shown and the code field is locked. Without one, the form enters insert mode, with the
    ''' code either typed (company flag "U") or generated by CdepCodMax and locked. In both branches
    ''' bLimite decides whether the limit can be edited. lertabela at the end takes the baseline
    ''' after everything is filled.
    ''' </summary>
    Private Sub Formdep002_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            sTabela = String.Empty
            sTela = String.Empty
            bCadastro = False
            ' Has to exist before pesquisa or any other query runs.
            objADOGeneric = New ADOSeven.GenericSql
            i = 0
            limpaform()
            limiteMaskEdit.Text = "0,00"
            debitoValorLabel.Text = "0,00"
            saldoValorLabel.Text = "0,00"
            codigoMaskEdit.Enabled = True
            pesquisa()

            If drdepdep IsNot Nothing Then
                ' i was reset to 0 above, so this is the first row in name order; preenche also
                ' takes the sTela snapshot.
                Preenche(drdepdep(i))
                codigoMaskEdit.Enabled = False
                If bLimite = False Then
                    limiteMaskEdit.Enabled = False
                Else
                    limiteMaskEdit.Enabled = True
                End If
                nomeTextBox.Focus()
            Else
                If bLimite = False Then
                    limiteMaskEdit.Enabled = False
                Else
                    limiteMaskEdit.Enabled = True
                End If
                bCadastro = True
                If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE").ToString = "U" Then
                    codigoMaskEdit.Focus()
                Else
                    CdepCodMax(sCodMax)
                    codigoMaskEdit.Text = sCodMax
                    nomeTextBox.Focus()
                    codigoMaskEdit.Enabled = False
                End If

            End If

            lertabela()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formdep002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Starts the timer once the window is visible; Timer1_Tick then passes the window handle to
    ''' WinTop000.
    ''' </summary>
    Private Sub Formdep002_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Timer1.Enabled = True

    End Sub
    ''' <summary>
    ''' Writes every row of drdepdep to a text file in the current directory, named DEPENDENTE plus
    ''' the trimmed user name plus .TXT, and then passes the file to SReport.EnvImp. Header lines
    ''' are prefixed "CAB=", and each data line holds the code, name, status, limit and one further
    ''' value column. A progress window stays open while it runs. Nothing is written when drdepdep
    ''' is Nothing. The stream and the progress window are closed again in Finally, so an error in
    ''' the loop still releases them.
    ''' </summary>
    Private Sub imprime()

        Dim sString As New String(String.Empty)
        Dim iRecord As Integer = 0
        Dim sFileName As String = New String(String.Empty)

        Dim ofrmshow As New FrmShowAlert
        Dim sDadosCompl As String = New String(String.Empty)
        Dim ofile As New SFiles
        Dim stream As IO.FileStream = Nothing
        Dim sCodMax As String = New String(String.Empty)
        Dim iPercent As Integer = 0
        Dim sCod1 As String = New String(String.Empty)
        Dim sCodigo As String = New String(String.Empty)
        Dim sCod As String = New String(String.Empty)
        Dim sCodCmp As String = New String(String.Empty)

        Try

            sFileName = CurDir() & "\" & "DEPENDENTE" & Trim(ProPublicas.sUser) & ".TXT"

            ofrmshow.lblMSG.Text = "Aguarde..."
            ofrmshow.Show(Me)
            ofrmshow.Refresh()
            ofrmshow.lblMSG.Refresh()

            If drdepdep IsNot Nothing Then
                Call ofile.CriarArquivo(sFileName, stream, 5000)

                'Cabecalho
                sDadosCompl = "CAB=APOTHEKE"
                ofile.AddText(stream, sDadosCompl & vbCrLf)
                sDadosCompl = "CAB=Relatório dos Dependentes DEP001   Data da Geração " & Date.Now
                ofile.AddText(stream, sDadosCompl & vbCrLf)
                sDadosCompl = "CAB=______________________________________________________________________"
                ofile.AddText(stream, sDadosCompl & vbCrLf)
                sDadosCompl = "CAB=Código     Nome                           Status  Limite     Débito   "
                ofile.AddText(stream, sDadosCompl & vbCrLf)

                ' The percentage is computed once, from the current record index i; for example, i
                ' = 2 with 8 rows shows 25%.
                iPercent = ((i * 100) / drdepdep.Length)
                ofrmshow.lblMSG.Text = "AGUARDE..." & iPercent & "%"

                ofrmshow.Refresh()
                ofrmshow.lblMSG.Refresh()

                For iRecord = 0 To drdepdep.Length - 1

                    sCodigo = String.Empty
                    sCod = String.Empty
                    sCodCmp = String.Empty
                    sDadosCompl = String.Empty
                    ' sCodMax serves as scratch text for each column here, not as a generated
                    ' code.
                    sCodMax = drdepdep(iRecord)("cod_dependente")
                    sDadosCompl = sDadosCompl & Auxiliares.Publicas.objSTR.PadR(sCodMax, 11, " "c)

                    ' Names longer than 30 characters are cut to their first 30; shorter ones go
                    ' through PadR with width 30.
                    If drdepdep(iRecord)("nome_consumidor").ToString.Length > 30 Then
                        sCodMax = drdepdep(iRecord)("nome_consumidor").ToString.Substring(0, 30)
                        sDadosCompl = sDadosCompl & sCodMax & " "

                    Else
                        sCodMax = drdepdep(iRecord)("nome_consumidor")
                        sDadosCompl = sDadosCompl & Auxiliares.Publicas.objSTR.PadR(sCodMax, 30, " "c) & " "
                    End If

                    ' A is written as ATIVO and E as INATIVO; any other flag gives a blank status
                    ' column.
                    If drdepdep(iRecord)("flag_bloqueio") = "A" Then
                        sCodMax = "ATIVO"
                    ElseIf drdepdep(iRecord)("flag_bloqueio") = "E" Then
                        sCodMax = "INATIVO"
                    Else
                        sCodMax = String.Empty
                        sCodMax = Auxiliares.Publicas.objSTR.PadL(sCodMax, 7, " "c)
                    End If

                    sDadosCompl = sDadosCompl & Auxiliares.Publicas.objSTR.PadR(sCodMax, 7, " "c) & " "

                    sCodMax = drdepdep(iRecord)("vlr_limite")
                    sDadosCompl = sDadosCompl & Auxiliares.Publicas.objSTR.PadR(sCodMax, 10, " "c) & " "

                    sCodigo = drdepdep(iRecord)("cod_dependente")
                    sCod = drdepdep(iRecord)("cod_consumidor_relac")
                    sCodCmp = drdepdep(iRecord)("cod_cliente")
                    ' retornacod looks up the dependent's cod_consumidor into sCod1, which is
                    ' passed with the client code to ClassComun.AtualizaValores; sCodMax, as it
                    ' stands after that call, fills the column under Débito.
                    retornacod(sCod1, sCodigo, sCod, sCodCmp)

                    Dim vlrsdosconta As New ClassComun.VlrStruct

                    ClassComun.AtualizaValores(sCodMax, vlrsdosconta, sCodCmp, sCod1, True)

                    sDadosCompl = sDadosCompl & Auxiliares.Publicas.objSTR.PadR(sCodMax, 10, " "c) & " "

                    ofile.AddText(stream, sDadosCompl & vbCrLf)

                Next
                If stream IsNot Nothing Then
                    stream.Close()
                End If

                Auxiliar.FechaShow(ofrmshow)
                If sFileName <> String.Empty Then
                    SReport.EnvImp("Relatório Gerado com Sucesso !", "DEP001", sFileName, Me, "")
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro imprime", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If stream IsNot Nothing Then
                stream.Close()
            End If
            Auxiliar.FechaShow(ofrmshow)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the on-screen dependent as a new row. A new cod_consumidor comes from checkcodmax
    ''' "C" into the shared sNovoCodigo. A preliminary read with that key and the dependent code
    ''' must return False before anything is written, and the code and name must both be filled. The
    ''' row gets type "X" and status "A". After a successful insert the list is reloaded, i points
    ''' at the new row, and the code field is locked.
    ''' </summary>
    Private Sub inserir()

        Dim sString As String = Nothing
        Dim dtPesquisa As New DataTable
        Dim sSelectDep As String = New String(String.Empty)
        objADOGeneric = New ADOSeven.GenericSql
        Try

            checkcodmax(sNovoCodigo, "C")

            sSelectDep = " select *  from tb_consumidor_sec " & _
                        " where  cod_cliente = @codcli and cod_consumidor = @codcon and " & _
                        " cod_dependente = @codep and cod_consumidor_relac = @codconrel and  cod_consumidor <> cod_consumidor_relac"
            oGenericSql.Parameters.Clear()
            oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
            oGenericSql.Parameters.AddWithValue("@codcon", Trim(sNovoCodigo))
            oGenericSql.Parameters.AddWithValue("@codep", Trim(codigoMaskEdit.Text))
            oGenericSql.Parameters.AddWithValue("@codconrel", sCodigoCon)
            oGenericSql.Connection = GenericCommand.GenericConnection
            oGenericSql.CommandText = sSelectDep
            ' A False read is treated as meaning no row with this key exists; a True read is
            ' reported as a code already used.
            If objADOGeneric.GenericReadSql(dtPesquisa, oGenericSql, "Cliente", Nothing, True) = False Then
                ' Both fields must be non-empty; otherwise the ElseIf branches report the first
                ' empty one and move focus to it.
                If codigoMaskEdit.Text <> String.Empty And nomeTextBox.Text <> String.Empty Then

                    sString = "insert into tb_consumidor_sec (cod_cliente,cod_consumidor, cod_consumidor_relac, " & _
                                        "cod_tipo_consumidor,nome_consumidor , vlr_limite, observacao, flag_bloqueio," & _
                                        " flag_sexo, cod_dependente )values (@codcli, @codcon,@relac, @tipo, @nome, @limite, @situacao," & _
                                        " @status, @sexo, @codep )"

                    oGenericSql.Parameters.Clear()
                    With oGenericSql.Parameters
                        .AddWithValue("@codcli", Trim(sCodigoCli))
                        .AddWithValue("@codcon", Trim(sNovoCodigo))
                        .AddWithValue("@relac", Trim(sCodigoCon))
                        .AddWithValue("@tipo", "X")
                        .AddWithValue("@nome", IIf(nomeTextBox.Text = String.Empty, DBNull.Value, Trim(nomeTextBox.Text)))
                        .AddWithValue("@limite", Decimal.Parse(limiteMaskEdit.Text))
                        .AddWithValue("@situacao", situacaoTextBox.Text)
                        .AddWithValue("@status", "A")
                        .AddWithValue("@codep", Trim(codigoMaskEdit.Text))
                        If MasculinoRadioButton.Checked = True Then
                            .AddWithValue("@SEXO", "M")
                        ElseIf FemininoRadioButton.Checked = True Then
                            .AddWithValue("@SEXO", "F")
                        Else
                            .AddWithValue("@SEXO", DBNull.Value)
                        End If
                    End With

                    oGenericSql.Connection = GenericCommand.GenericConnection
                    oGenericSql.CommandText = sString
                    If objADOGeneric.GenericExecSqlNonQuery(oGenericSql, False, False, True, True) Then
                        pesquisa()
                        i = 0
                        Do Until i = drdepdep.Length
                            If Trim(codigoMaskEdit.Text) = drdepdep(i)("cod_dependente") Then
                                Exit Do
                            End If
                            i = i + 1
                        Loop
                        codigoMaskEdit.Enabled = False
                    Else
                        MessageBox.Show("Não Foi Possivel Cadastrar o Dependente do Dependente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If
                ElseIf codigoMaskEdit.Text = String.Empty Then
                    MessageBox.Show("Informe Código !")
                    codigoMaskEdit.Focus()
                ElseIf nomeTextBox.Text = String.Empty Then
                    MessageBox.Show("Informe Nome !")
                    nomeTextBox.Focus()
                End If
            Else
                MessageBox.Show("Código Já Utilizado por Outro Dependente !")

            End If

            ' Refreshes the baseline and the list on every path through the checks, including the
            ' refusals.
            lertabela()
            pesquisa()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro inserir", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub
    ''' <summary>
    ''' Joins the code, name, debit, balance, observation, limit and status texts, plus F or M from
    ''' the sex radio buttons, into sTabela. For example, changing only the limit from "0,00" to
    ''' "5,00" changes the string, so F9 asks to save.
    ''' </summary>
    Private Sub lertabela()
        sTabela = codigoMaskEdit.Text & nomeTextBox.Text & debitoValorLabel.Text & _
                                  saldoValorLabel.Text & situacaoTextBox.Text & limiteMaskEdit.Text & _
                                  situLabel.Text
        If FemininoRadioButton.Checked = True Then
            sTabela += "F"
        ElseIf MasculinoRadioButton.Checked = True Then
            sTabela += "M"
        End If
    End Sub
    ''' <summary>
    ''' Builds sTela from the same controls in the same order as lertabela; the two layouts must
    ''' stay identical, or every comparison would report a change.
    ''' </summary>
    Private Sub lertela()
        sTela = codigoMaskEdit.Text & nomeTextBox.Text & debitoValorLabel.Text & _
                                         saldoValorLabel.Text & situacaoTextBox.Text & limiteMaskEdit.Text & _
                                         situLabel.Text
        If FemininoRadioButton.Checked = True Then
            sTela += "F"
        ElseIf MasculinoRadioButton.Checked = True Then
            sTela += "M"
        End If
    End Sub
    ''' <summary>
    ''' Puts the caret at the end so typed digits enter from the right, matching how valor shifts
    ''' the value.
    ''' </summary>
    Private Sub limitemaskedit_focus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles limiteMaskEdit.GotFocus
        limiteMaskEdit.SelectionStart = limiteMaskEdit.Text.Length
    End Sub

    ''' <summary>
    ''' Converts the limit text to a number. When a cap dVlrLimite is set, it rejects a value whose
    ''' sum with the stored total of dependent limits is above the cap. That total covers every
    ''' saved dependent row of the client and related consumer. A rejection resets the text to
    ''' "0,00" and reselects the field through BeginInvoke, after the validation events finish.
    ''' </summary>
    Private Sub limiteMaskEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles limiteMaskEdit.Validated

        Dim dlimitedep As Decimal = Nothing

        Try
            ' Dots are thousands separators and the comma is the decimal mark. For example,
            ' "1.234,56" becomes "1234.56" for Val, giving 1234.56, and "53,72" gives 53.72.
            If limiteMaskEdit.Text.IndexOf(".") <> -1 Then
                dlimitedep = Val(limiteMaskEdit.Text.Replace(".", "").Replace(",", "."))
            Else
                dlimitedep = Val(limiteMaskEdit.Text.Replace(",", "."))
            End If

            If dVlrLimite > 0 Then
                ' For example, with a cap of 500, a stored total of 300 and an entry of 250, the
                ' test 500 < 550 holds, so the entry is refused.
                If dVlrLimite < dlimitedep + ValorTDDependente(sCodigoCli, sCodigoCon) Then
                    MessageBox.Show("Valor de Limite Maior Que o Permitido !")
                    limiteMaskEdit.Text = "0,00"
                    BeginInvoke(New MethodInvoker(AddressOf limiteMaskEdit.Select))
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Clears the entry controls for a new record; the status label and the delete and redo buttons
    ''' keep their state.
    ''' </summary>
    Private Sub limpaform()

        codigoMaskEdit.Text = String.Empty
        nomeTextBox.Text = String.Empty
        limiteMaskEdit.Text = "0,00"
        debitoValorLabel.Text = "0,00"
        saldoValorLabel.Text = "0,00"
        situacaoTextBox.Text = String.Empty
        FemininoRadioButton.Checked = False

        MasculinoRadioButton.Checked = False

    End Sub
    ''' <summary>
    ''' Reloads drdepdep with the dependents of sCodigoCli under sCodigoCon, ordered by name,
    ''' leaving out rows whose cod_consumidor contains a dot or a space. Errors are rethrown with a
    ''' prefix for the caller to show. The query text stays in sSelectString for retornacod.
    ''' </summary>
    Private Sub pesquisa()

        dtTable = New DataTable
        objADOGeneric = New ADOSeven.GenericSql
        drdepdep = Nothing
        Try


            sSelectString = " SELECT " & _
                            " COD_CLIENTE, " & _
                            " COD_CONSUMIDOR, " & _
                            " COD_CONSUMIDOR_RELAC, " & _
                            " NOME_CONSUMIDOR, " & _
                            " COD_TIPO_CONSUMIDOR, " & _
                            " VLR_LIMITE, " & _
                            " OBSERVACAO, " & _
                            " FLAG_BLOQUEIO, " & _
                            " FLAG_LIMITE, " & _
                            " FLAG_SEXO, " & _
                            "COD_DEPENDENTE " & _
                            " FROM TB_CONSUMIDOR_SEC " & _
                            " WHERE " & _
                            " COD_CLIENTE = @codcli AND " & _
                            " COD_CONSUMIDOR_RELAC = @codconrel AND " & _
                            " COD_CONSUMIDOR <> @codconrel AND " & _
                            " cod_consumidor not like'%.%' and cod_consumidor not like'% %' " & _
                            " ORDER BY NOME_CONSUMIDOR "


            oGenericSql.Parameters.Clear()
            oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
            oGenericSql.Parameters.AddWithValue("@codconrel", sCodigoCon)
            oGenericSql.Connection = GenericCommand.GenericConnection
            oGenericSql.CommandText = sSelectString
            If objADOGeneric.GenericReadSql(dtTable, oGenericSql, "Cliente", Nothing, True) = True Then
                drdepdep = dtTable.Select()
            End If

        Catch ex As Exception
            Throw New System.Exception("Erro Pesquisa" & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Copies one dependent row into the controls. The limit, debit and balance are formatted by
    ''' valor. The debit and balance come from Diversos.GetDebitoSaldoDependente, which is given the
    ''' row's cod_consumidor and its limit, or 0 when that is NULL. The status flag also decides
    ''' which of delete and redo is enabled; a flag other than A or E leaves both buttons unchanged.
    ''' lertela runs in Finally, so sTela matches what ended up on screen.
    ''' </summary>
    Private Sub preenche(ByVal depdep As System.Data.DataRow)

        Dim debito As Decimal = 0.0
        Dim saldo As Decimal = 0.0
        Try
            With depdep
                codigoMaskEdit.Text = .Item("cod_dependente").ToString
                nomeTextBox.Text = .Item("nome_consumidor").ToString
                ' A NULL limit is shown as "0,00" and not passed through valor; a stored value is
                ' reformatted with thousands dots and a decimal comma.
                limiteMaskEdit.Text = IIf(.Item("vlr_limite") Is DBNull.Value, "0,00", .Item("vlr_limite").ToString)
                If .Item("vlr_limite") IsNot DBNull.Value Then
                    valor(nada, limiteMaskEdit.Text, 8)
                End If

                situacaoTextBox.Text = .Item("observacao").ToString



                If .Item("flag_bloqueio").ToString = "A" Then
                    situLabel.Text = "ATIVO"
                    delButton.Enabled = True
                    redoButton.Enabled = False
                ElseIf .Item("flag_bloqueio").ToString = "E" Then
                    situLabel.Text = "EXCLUIDO"
                    delButton.Enabled = False
                    redoButton.Enabled = True
                End If

                Diversos.GetDebitoSaldoDependente(sCodigoCli, Trim(.Item("cod_consumidor").ToString), If(.Item("vlr_limite") Is DBNull.Value, 0D, CDec(.Item("vlr_limite").ToString)), debito, saldo, GenericCommand.GenericConnection, False)

                debitoValorLabel.Text = debito
                valor(nada, debitoValorLabel.Text, 8)

                saldoValorLabel.Text = saldo
                valor(nada, saldoValorLabel.Text, 8)

                ' The other radio button is cleared explicitly so the previous record's choice
                ' does not carry over.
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

            End With

        Catch ex As Exception
            Throw New System.Exception("Preenche" & vbCrLf & ex.Message)
        Finally
            lertela()
        End Try

    End Sub
    ''' <summary>
    ''' Looks up the cod_consumidor of a dependent code under a related consumer and client, and
    ''' returns it trimmed in searchString, or empty when the read fails. Called with no optional
    ''' arguments, it uses the code field and the form's shared codes. With any argument given, it
    ''' uses all three arguments, as imprime does for each report line. Only the first row found is
    ''' used. Errors are shown, not rethrown, so searchString can keep its earlier value.
    ''' </summary>
    Public Sub retornacod(ByRef searchString As String, Optional ByVal codigo As String = "", Optional ByVal clicon As String = "", Optional ByVal cliente As String = "")

        Dim dtConta As DataTable = Nothing
        objADOGeneric = New ADOSeven.GenericSql
        Try

            If codigo = "" AndAlso clicon = "" AndAlso cliente = "" Then

                oGenericSql.Parameters.Clear()
                oGenericSql.Parameters.AddWithValue("@codep", Trim(codigoMaskEdit.Text))
                oGenericSql.Parameters.AddWithValue("@codconrel", sCodigoCon)
                oGenericSql.Parameters.AddWithValue("@codcli", sCodigoCli)
                oGenericSql.Connection = GenericCommand.GenericConnection
                oGenericSql.CommandText = " Select " & _
                                        " cod_consumidor, " & _
                                        " cod_cliente " & _
                                        " from tb_consumidor_sec " & _
                                        " where  cod_dependente= @codep " & _
                                        " and cod_consumidor_relac = @codconrel " & _
                                        " and cod_cliente = @codcli " & _
                                        " and cod_consumidor <> cod_consumidor_relac "
                If objADOGeneric.GenericReadSql(dtConta, oGenericSql, "dep", Nothing, True) Then

                    searchString = Trim(dtConta.Rows(0)("cod_consumidor").ToString)

                    ' volta tela original 
                    oGenericSql.Connection = GenericCommand.GenericConnection
                    ' Puts the list query text back into the shared command after the lookup; its
                    ' parameters are not restored.
                    oGenericSql.CommandText = sSelectString

                Else
                    searchString = String.Empty

                End If
            Else
                oGenericSql.Parameters.Clear()
                oGenericSql.Parameters.AddWithValue("@codep", codigo)
                oGenericSql.Parameters.AddWithValue("@codconrel", clicon)
                oGenericSql.Parameters.AddWithValue("@codcli", cliente)
                oGenericSql.Connection = GenericCommand.GenericConnection
                oGenericSql.CommandText = "SELECT " & _
                                          " COD_CONSUMIDOR, " & _
                                          " COD_CLIENTE " & _
                                          " FROM TB_CONSUMIDOR_SEC " & _
                                          " WHERE " & _
                                          " COD_DEPENDENTE = @codep AND " & _
                                          " COD_CONSUMIDOR_RELAC = @codconrel AND " & _
                                          " COD_CLIENTE = @codcli AND " & _
                                          " COD_CONSUMIDOR_RELAC <> COD_CONSUMIDOR "
                If objADOGeneric.GenericReadSql(dtConta, oGenericSql, "dep", Nothing, True) Then

                    searchString = Trim(dtConta.Rows(0)("cod_consumidor").ToString)

                Else
                    searchString = String.Empty

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RetornaCod", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
    ''' <summary>
    ''' Runs once: the timer stops itself before calling WinTop000 with the window handle, and an
    ''' exception turns it back on so the call is retried on the next tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Timer1.Enabled = False
            Auxiliares.Publicas.objAUX.WinTop000(CInt(Handle))
        Catch ex As Exception
            Timer1.Enabled = True

        End Try
    End Sub
    ''' <summary>
    ''' Formats a digit string in place, through valorstring, as a money text with a comma before
    ''' the last two digits and dots every three digits. With e Nothing it reformats an existing
    ''' text; for example, "1234,50" becomes "123450" and then "1.234,50". With a keystroke, a digit
    ''' shifts in from the right and Backspace removes the last digit. The key is then cleared to
    ''' ChrW(0). An exception is swallowed, leaving valorstring as it stood at that moment.
    ''' </summary>
    Public Sub valor(ByRef e As System.Windows.Forms.KeyPressEventArgs, ByRef valorstring As String, ByVal a As Integer)
        Dim sString As String = Nothing
        Dim index As Integer = 0

        Try
            ' An empty input is treated as zero.
            If valorstring = "" OrElse valorstring = String.Empty Then
                valorstring = "0,00"
            End If

            If e Is Nothing And valorstring = String.Empty Then ' caso de pegar um valor de um label
                valorstring = String.Empty
                Do While index < a
                    valorstring = valorstring & "0"
                    index = index + 1
                Loop
            ElseIf e Is Nothing Then ' caso o valor seja uma string
                valorstring = Trim(valorstring).Replace(",", "").Replace(".", "")
            Else
                If Char.IsNumber(e.KeyChar) Then

                    ' sString is the numeric value with the new digit appended, with Val dropping
                    ' leading zeros; for example, "0,05" plus 3 gives 53.
                    sString = Val(valorstring.Replace(",", "").Replace(".", "") & e.KeyChar)
                    ' Below four significant digits, the first character is dropped before
                    ' appending, so the digit count stays fixed: "0,05" plus 3 becomes "053" and
                    ' then "0,53", and "0,53" plus 7 becomes "5,37".
                    If sString.Length < 4 Then
                        valorstring = Trim(valorstring).Substring(1, Trim(valorstring).Length - 1).Replace(",", "") & e.KeyChar
                        valorstring = valorstring.Replace(".", "")
                    ElseIf sString.Length <= a Then
                        valorstring = valorstring & e.KeyChar
                        valorstring = valorstring.Replace(".", "").Replace(",", "")
                    End If

                ElseIf e.KeyChar = ChrW(Keys.Back) Then

                    ' Backspace removes the rightmost digit: "53,72" becomes "537" and then
                    ' "5,37". At "0,00", the padding below gives "0,00" again.
                    valorstring = valorstring.Replace(",", "").Replace(".", "")
                    valorstring = valorstring.Substring(0, valorstring.Length - 1)

                End If
            End If

            valorstring = valorstring.Replace(",", "").Replace(".", "")

            ' Pads to at least three digits so there is always a units digit and two decimals; for
            ' example, "5" becomes "005" and then "0,05".
            If valorstring.Length < 3 Then
                Dim i As Integer = 0
                i = valorstring.Length
                Do While i < 3
                    valorstring = "0" + valorstring
                    i = i + 1
                Loop
            End If

            ' Five or fewer digits get only the decimal comma, six to eight get one thousands dot,
            ' and nine to eleven get two; twelve or more are left as bare digits.
            If Trim(valorstring).Length < 6 Then
                valorstring = valorstring.Substring(0, valorstring.Length - 2) + "," + valorstring.Substring(valorstring.Length - 2, 2)
            ElseIf valorstring.Length >= 6 And valorstring.Length < 9 Then
                valorstring = valorstring.Substring(0, valorstring.Length - 5) + "." + valorstring.Substring(valorstring.Length - 5, 3) + "," + valorstring.Substring(valorstring.Length - 2, 2)
            ElseIf valorstring.Length >= 9 And valorstring.Length < 12 Then
                valorstring = valorstring.Substring(0, valorstring.Length - 8) + "." + valorstring.Substring(valorstring.Length - 8, 3) + "." + valorstring.Substring(valorstring.Length - 5, 3) + "," + valorstring.Substring(valorstring.Length - 2, 2)
            End If
            ' Suppresses the typed character, because valorstring already holds the new value.
            If Not e Is Nothing Then
                e.KeyChar = ChrW(0)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the sum of vlr_limite over every dependent row of the client under the given related
    ''' consumer, or 0 when no row has a limit or the read fails. It builds its own command object
    ''' and leaves oGenericSql untouched, but it runs through objADOGeneric, which must already
    ''' exist.
    ''' </summary>
    Public Function ValorTDDependente(ByVal cod_cliente As String, ByVal cod_consumidor_relac As String) _
                    As Decimal
        Dim oSqlLimite As New Conexao.GenericCommand
        Dim dtlimitecli As New DataTable
        Try
            oSqlLimite.CommandText = " select isnull(sum(vlr_limite),0.0) as 'VLR_LIMITE_TOTAL' from tb_consumidor_sec " & _
                                      " where cod_cliente = @codcli " & _
                                      " and cod_consumidor <> cod_consumidor_relac" & _
                                      " and cod_consumidor_relac = @codconrel"
            oSqlLimite.Parameters.Clear()
            oSqlLimite.Parameters.AddWithValue("@codcli", cod_cliente)
            oSqlLimite.Parameters.AddWithValue("@codconrel", cod_consumidor_relac)
            If objADOGeneric.GenericReadSql(dtlimitecli, oSqlLimite, "Limite", Nothing, True) = True Then
                Return dtlimitecli.Rows(0)("VLR_LIMITE_TOTAL")
            Else
                Return 0
            End If

        Catch ex As Exception
             Throw New System.Exception("ValorTDDependente" & vbCrLf & ex.Message)

        End Try
    End Function
    ''' <summary>
    ''' Maps F3, F4, F7, F9 and F12 to their button handlers; F5, F6 and F8 are caught and do
    ''' nothing. The handlers are called directly, so a disabled button does not block its key
    ''' unless the handler checks Enabled itself, as f12Button_Click does.
    ''' </summary>
    Private Sub Formdep002_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


        Dim nada As New EventArgs

        Select Case e.KeyCode
            Case Keys.F9
                Call f9Button_Click(f9Button, nada)
            Case Keys.F12
                Call f12Button_Click(f12Button, nada)
            Case Keys.F3
                Call f3Button_Click(f3Button, nada)
            Case Keys.F4
                Call f4Button_Click(f4Button, nada)
            Case Keys.F7
                Call f7Button_Click(f7Button, nada)
            Case Keys.F5
            Case Keys.F6

            Case Keys.F8
        End Select

    End Sub
  

    ''' <summary>
    ''' Enter moves focus first, and the key still goes through valor, which for a key that is
    ''' neither a digit nor Backspace only reformats and then clears it. Passing .Text ByRef writes
    ''' valor's result back to the control, and the caret is then put back at the end.
    ''' </summary>
    Private Sub limiteMaskEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles limiteMaskEdit.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            situacaoTextBox.Focus()
        End If
        With limiteMaskEdit
            valor(e, .Text, 8)
        End With
        limiteMaskEdit.SelectionStart = limiteMaskEdit.Text.Length
    End Sub

    Private Sub codigoMaskEdit_Keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles codigoMaskEdit.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            nomeTextBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter skips the limit field when bLimite has left it disabled.
    ''' </summary>
    Private Sub nomeTextBox_Keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nomeTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If limiteMaskEdit.Enabled Then
                limiteMaskEdit.Focus()
            Else
                situacaoTextBox.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter cycles back to the code field, or to the name when the code field is locked.
    ''' </summary>
    Private Sub situacaoTextBox_keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles situacaoTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If codigoMaskEdit.Enabled Then
                codigoMaskEdit.Focus()
            Else
                nomeTextBox.Focus()
            End If

        End If

    End Sub

End Class
