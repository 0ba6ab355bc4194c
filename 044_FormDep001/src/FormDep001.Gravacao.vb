' Saves dependents of the client in sCodCli from this form's fields and reads them back. A new
' record takes two inserts through the shared oComando. The "A" command text carries address,
' dates and lookup codes. The "B" text, run only if "A" succeeded, carries name, limit, block flag
' and sex. Both are keyed by sCodCli and the code that Checkcodmax returns. VerificaCadastro uses
' sModo, bCadastro, Checkcod and sTempCod to choose between recording, updating or asking the
' user. SelecionaDep then reloads the client's dependents into _dtDep and sets _iDep. The
' remaining handlers read limit totals, build an empty column layout, check dates, open the
' postal-code dialog and handle keys in the code field.
Imports Conexao
Imports Auxiliares
Imports Conexao.ADOSeven
Imports Almevik

Partial Friend Class FormDep001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Records a new dependent from the form. Nothing is written unless both the code field and the
    ''' name are filled; otherwise focus goes back to the code field. Errors from parsing or
    ''' execution are shown in a message box and are not passed to the caller.
    ''' </summary>
    Private Sub RecDep()
        Try
            Dim sTmpOpc As String  ' opcao para selecao de comando
            Dim sCodigoMax As String = New [String](String.Empty.ToCharArray())

            Dim teste As String
            teste = New [String](String.Empty.ToCharArray())

            ' Checkcodmax fills sCodigoMax by reference. The same value is bound as @CODCONS in
            ' both inserts, which ties the "A" row to the "B" row.
            Call Checkcodmax(sCodigoMax)

            If codigoMaskEdit.Text <> String.Empty And nomeTextBox.Text <> String.Empty Then

                Dim dLimite As Decimal = Decimal.Parse(Me.limiteMaskEdit.Text)

                sTmpOpc = TorneRia.ComandoTxt.Inserir_Consumidor("A")

                ' oComando is shared with the other methods, so parameters left by an earlier
                ' command are cleared before this set is bound.
                oComando.Parameters.Clear()
                With oComando.Parameters
                    .AddWithValue("@CODCLI", Trim(sCodCli))
                    .AddWithValue("@CODCONS", Trim(sCodigoMax))
                    .AddWithValue("@DTACAD", Me.oData.DToS(Date.Now))
                    ' An empty admission mask trims to "//" once spaces are removed, so DBNull is
                    ' sent instead of converting the text. @DTAGEN below works the same way: with
                    ' the slashes removed, a blank date leaves an empty string.
                    .AddWithValue("@DTAADM", IIf(Trim(Me.AdmissaoMaskEdit.Text).Replace(" ", "") = "//", DBNull.Value, Me.oData.CToS(Me.AdmissaoMaskEdit.Text)))
                    ' Single quotes are removed from the free-text fields before they are bound.
                    .AddWithValue("@ENDERECO", Trim(Me.endTextBox.Text).Replace("'", ""))
                    ' A filled number goes through Val, which reads leading digits only: "12A"
                    ' becomes 12, and text with no leading digit becomes 0. A blank field sends
                    ' DBNull.
                    .AddWithValue("@NUMERO ", IIf(Trim(Me.nroImovelTextBox.Text) <> String.Empty, Val(Trim(Me.nroImovelTextBox.Text)), DBNull.Value))
                    .AddWithValue("@COMPL", Trim(Me.complTextBox.Text).Replace("'", ""))
                    .AddWithValue("@BAIR", Trim(Me.bairroTextBox.Text).Replace("'", ""))
                    .AddWithValue("@ESTADO", TorneRia.Diversos.GetCodTab(CStr(Me.ufComboBox.SelectedItem), "UF", DBNull.Value))
                    .AddWithValue("@MUN ", Trim(Me.cidadeTextBox.Text).Replace("'", ""))
                    .AddWithValue("@CEP ", IIf(Trim(Me.cepTextBox.Text) <> String.Empty, Trim(Me.cepTextBox.Text), DBNull.Value))
                    .AddWithValue("@FONE", Trim(Me.foneTextBox.Text))
                    .AddWithValue("@CPF ", Trim(Me.cpfCnpjTextbox.Text))
                    .AddWithValue("@GRUPO", TorneRia.Diversos.GetCodTab(CStr(Me.grupoComboBox.SelectedItem), "GRUPO", DBNull.Value))
                    .AddWithValue("@SETOR ", TorneRia.Diversos.GetCodTab(CStr(Me.setorComboBox.SelectedItem), "SETOR", DBNull.Value))
                    .AddWithValue("@DTAGEN", IIf(Trim(Me.dataMaskEdit.Text.Replace("/", "")) = String.Empty, DBNull.Value, Me.oData.CToS(Me.dataMaskEdit.Text)))

                    .AddWithValue("@TIPO", "teste")
                    ' The mileage flag is stored as "S" when the box is checked and "N" otherwise.
                    If Me.MilhagenCheckBox.Checked Then
                        .AddWithValue("@MILHAGEM", "S")
                    Else
                        .AddWithValue("@MILHAGEM", "N")
                    End If

                End With

                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sTmpOpc

                ' The "B" insert runs only when "A" reports success. If "B" then fails, the
                ' message is shown, and the row written by "A" is not removed here.
                If Me.oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then

                    sTmpOpc = TorneRia.ComandoTxt.Inserir_Consumidor("B")

                    oComando.Parameters.Clear()
                    With oComando.Parameters
                        .AddWithValue("@CODCLI", Trim(sCodCli))
                        .AddWithValue("@CODCONS ", Trim(sCodigoMax))
                        ' On this path the related code equals the new code itself. Recatua's
                        ' "SEC" branch sends DBNull instead.
                        .AddWithValue("@CODCONSREL ", Trim(sCodigoMax))

                        .AddWithValue("@CONSUMIDOR ", LTrim(Me.nomeTextBox.Text).Replace("'", ""))
                        .AddWithValue("@TIPOCONSUMIDOR ", "X")
                        ' The limit was parsed before insert "A". A blank or non-numeric limit
                        ' throws there, the Catch below shows the message, and nothing is written.
                        .AddWithValue("@VLRLIMITE ", dLimite)
                        .AddWithValue("@OBSERVACAO ", Me.situacaoTextBox.Text.Replace("'", ""))
                        ' The block state is "B" when the box is checked and "A" otherwise.
                        If Me.BloqueadoCheckBox.Checked Then
                            .AddWithValue("@BLOQUEIO ", "B")
                        Else
                            .AddWithValue("@BLOQUEIO ", "A")
                        End If
                        .AddWithValue("@DEPE ", Trim(Me.codigoMaskEdit.Text))
                        ' Sex is "M" or "F" from the radio buttons, and DBNull when neither is
                        ' checked.
                        If MasculinoRadioButton.Checked Then
                            .AddWithValue("@SEXO", "M")
                        Else
                            If FemininoRadioButton.Checked Then
                                .AddWithValue("@SEXO", "F")
                            Else
                                .AddWithValue("@SEXO", DBNull.Value)
                            End If
                        End If
                    End With

                    oComando.Connection = GenericCommand.GenericConnection
                    oComando.CommandText = sTmpOpc

                    If Me.oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                        ' Once both rows exist, the table and the search are reloaded and the code
                        ' field is locked. When bTipo is False, an F9 click is simulated and the
                        ' code is saved left-padded with spaces to 10 characters; for example,
                        ' "42" becomes eight spaces followed by "42". Otherwise F8 is enabled
                        ' again.
                        Call Lertabela()
                        Call AtuaPesquisa()
                        Me.codigoMaskEdit.Enabled = False
                        If bTipo = False Then
                            Dim evArgs As New EventArgs
                            F9Button_Click(Me.f9Button, evArgs)
                            sCodDep = objSTR.PadL(Me.codigoMaskEdit.Text, 10, CChar(" "))
                        Else
                            If Me.f8Button.Enabled = False Then
                                Me.f8Button.Enabled = True
                            End If
                        End If
                    Else
                        MessageBox.Show("Não Foi Possivel Cadastrar Dependente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                    End If

                Else
                    MessageBox.Show("Não Foi Possivel Cadastrar Dependente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                End If

            Else
                Me.codigoMaskEdit.Focus()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RecDep", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one insert according to modo and runs it: "PRINC" binds the "A" set and "SEC" binds
    ''' the "B" set. It returns True only when execution reports success. An exception shows a
    ''' message and returns False. Any other modo builds nothing and runs oComando with whatever
    ''' text and parameters it already holds. The function has no As clause, so its result is typed
    ''' Object.
    ''' </summary>
    Private Function Recatua(ByVal modo As String)
        Dim _data As Auxiliares.Data

        _data = New Auxiliares.Data
        Dim sTmpOpc As String  ' opcao para selecao de comando
        Dim sCodigoMax As String = New [String](String.Empty.ToCharArray())
        Dim txt As String = String.Empty
        Dim data As String = String.Empty


        Try
            Call Checkcodmax(sCodigoMax)

            If modo = "PRINC" Then
                'INSERE CADASTRO FISICO

                Dim _dt As DateTime = Now()

                ' txt and data are filled here, but neither is bound to a parameter below.
                txt = Convert.ToString(_dt.Date)

                If Trim(Me.dataMaskEdit.Text.Replace("/", "")) <> String.Empty Then
                    data = Convert.ToString(Convert.ToDateTime(Me.dataMaskEdit.Text))
                    If txt.Length > 6 Then
                        data = data.Replace("/", "")
                        ' With a "dd/MM/yyyy hh:mm:ss" text, removing the slashes gives "ddMMyyyy
                        ' hh:mm:ss". The substrings then rebuild it as "yyyyMMdd hh:mm:ss": year
                        ' from index 4, month from 2, day from 0, then everything from index 8.
                        ' Invalid text in the date field makes Convert.ToDateTime throw, and the
                        ' method returns False.
                        data = data.Substring(4, 4) & data.Substring(2, 2) & data.Substring(0, 2) & data.Substring(8, data.Length - 8)
                    End If
                End If

                ' Assigning Date.Now to a String converts it with the current culture, so the
                ' reordering below assumes that same layout.
                txt = Date.Now
                txt = txt.Replace("/", "")
                txt = txt.Substring(4, 4) & txt.Substring(2, 2) & txt.Substring(0, 2) & txt.Substring(8, txt.Length - 8)

                sTmpOpc = TorneRia.ComandoTxt.Inserir_Consumidor("A")

                oComando.Parameters.Clear()
                With oComando.Parameters
                    .AddWithValue("@CODCLI", Trim(sCodCli))
                    ' Uses the code from Checkcodmax when it is not empty; otherwise it falls back
                    ' to the code typed in the form.
                    .AddWithValue("@CODCONS", IIf(sCodigoMax <> String.Empty, Trim(sCodigoMax), Trim(Me.codigoMaskEdit.Text)))
                    .AddWithValue("@DTACAD", Me.oData.DToST(Date.Now, False))
                    .AddWithValue("@DTAADM", IIf(Trim(Me.AdmissaoMaskEdit.Text).Replace(" ", "") = "//", DBNull.Value, Me.oData.CToS(Me.AdmissaoMaskEdit.Text)))
                    .AddWithValue("@ENDERECO", Trim(Me.endTextBox.Text))
                    .AddWithValue("@NUMERO ", IIf(Trim(Me.nroImovelTextBox.Text) <> String.Empty, Val(Trim(Me.nroImovelTextBox.Text)), DBNull.Value))
                    .AddWithValue("@COMPL", Trim(Me.complTextBox.Text))
                    .AddWithValue("@BAIR", Trim(Me.bairroTextBox.Text))
                    .AddWithValue("@ESTADO", TorneRia.Diversos.GetCodTab(CStr(Me.ufComboBox.SelectedItem), "UF", DBNull.Value))
                    .AddWithValue("@MUN ", Trim(Me.cidadeTextBox.Text))
                    .AddWithValue("@CEP ", IIf(Trim(Me.cepTextBox.Text) <> String.Empty, Trim(Me.cepTextBox.Text), DBNull.Value))
                    .AddWithValue("@FONE", Trim(Me.foneTextBox.Text))
                    .AddWithValue("@CPF ", Trim(Me.cpfCnpjTextbox.Text))
                    .AddWithValue("@GRUPO", TorneRia.Diversos.GetCodTab(CStr(Me.grupoComboBox.SelectedItem), "GRUPO", DBNull.Value))
                    .AddWithValue("@SETOR ", TorneRia.Diversos.GetCodTab(CStr(Me.setorComboBox.SelectedItem), "SETOR", DBNull.Value))
                    .AddWithValue("@DTAGEN", IIf(Trim(Me.dataMaskEdit.Text.Replace("/", "")) = String.Empty, DBNull.Value, Me.oData.CToS(Me.dataMaskEdit.Text)))

                    .AddWithValue("@TIPO", "teste")
                    .AddWithValue("@DEPE ", Trim(Me.codigoMaskEdit.Text))
                    If Me.MilhagenCheckBox.Checked Then
                        .AddWithValue("@MILHAGEN", "S")
                    Else
                        .AddWithValue("@MILHAGEN", "N")
                    End If
                End With
                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sTmpOpc

                'CADASTRA CADASTRO LOGICO
            ElseIf modo = "SEC" Then

                sTmpOpc = TorneRia.ComandoTxt.Inserir_Consumidor("B")

                oComando.Parameters.Clear()
                With oComando.Parameters
                    .AddWithValue("@CODCLI", Trim(sCodCli))
                    .AddWithValue("@CODCONS", IIf(sCodigoMax <> String.Empty, Trim(sCodigoMax), Trim(Me.codigoMaskEdit.Text)))
                    ' This branch sends no related code, and the block state is always "A".
                    .AddWithValue("@CODCONSREL ", DBNull.Value)

                    .AddWithValue("@CONSUMIDOR ", Trim(Me.nomeTextBox.Text))
                    .AddWithValue("@TIPOCONSUMIDOR ", "X")
                    ' Val turns a blank or non-numeric limit into 0 instead of throwing, unlike
                    ' Decimal.Parse in RecDep.
                    .AddWithValue("@VLRLIMITE ", Val(Me.limiteMaskEdit.Text))
                    .AddWithValue("@OBSERVACAO ", Me.situacaoTextBox.Text)
                    .AddWithValue("@BLOQUEIO ", "A")
                    .AddWithValue("@DEPE ", Trim(Me.codigoMaskEdit.Text))

                End With
                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sTmpOpc
            End If

            If Me.oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Recatua", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads every dependent of sCodCli and returns whether at least one row came back. _iDep is
    ''' reset to 0. When bCad is set, _iDep moves to the row whose COD_DEPENDENTE equals the trimmed
    ''' code field, and stays 0 if no row matches. Errors are rethrown with the method name added to
    ''' the message.
    ''' </summary>
    Private Function SelecionaDep(ByVal bCad As Boolean) As Boolean
        Try
            Dim bRet As Boolean

            bRet = False
            sSelectString = TorneRia.ComandoTxt.selectDependProperty(sCodCli, "", "T"c, "")
            oComando.CommandText = sSelectString
            oComando.Connection = GenericCommand.GenericConnection
            Me.oAdo.GenericReadSql(Me.objtable, Me.oComando, "Dependente")
            ' _dtDep and objtable now refer to the same DataTable, so a method that reassigns
            ' objtable leaves _dtDep pointing to this table.
            Me._dtDep = objtable
            _iDep = 0
            bRet = Me._dtDep.Rows.Count > 0
            If bRet Then
                If bCad Then
                    For i As Integer = 0 To Me._dtDep.Rows.Count - 1
                        ' The match is an exact, case-sensitive string comparison against the
                        ' trimmed text of the code field.
                        If Me._dtDep.Rows(i).Item("COD_DEPENDENTE").ToString = Me.codigoMaskEdit.Text.Trim Then
                            _iDep = i
                            Exit For
                        End If
                    Next
                End If
            End If
            Return bRet
        Catch ex As Exception
            Throw New Exception("Erro SelecionaDep" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the caller's variable, through ByRef, with a new table that has these columns and
    ''' no rows. Columns.Add with only a name creates a String column, so every value here is typed
    ''' as text.
    ''' </summary>
    Friend Sub StructF(ByRef Ftabela As DataTable)

        Ftabela = New DataTable
        Ftabela.Columns.Add("cd_cli")
        Ftabela.Columns.Add("cd_depn")
        Ftabela.Columns.Add("ds_depn")
        Ftabela.Columns.Add("hr_stamp")
        Ftabela.Columns.Add("st_reg")
        Ftabela.Columns.Add("tp_depen")
        'CREDITO TOTAL   

        Ftabela.Columns.Add("vl_limcr")
        'CREDITO PENDENTE   
        Ftabela.Columns.Add("vl_penpg")
        'DATA DE NASCIMENTO  
        Ftabela.Columns.Add("dt_nasc")
        'ENDERECO             
        Ftabela.Columns.Add("ds_end")
        'MUNICIPIO
        Ftabela.Columns.Add("ds_munic")
        'BAIRRO
        Ftabela.Columns.Add("ds_bair")
        'RAZAO SOCIAL       
        Ftabela.Columns.Add("ds_razsc")
        'CEP    
        Ftabela.Columns.Add("nr_cep")
        'TELEFONE    
        Ftabela.Columns.Add("nr_tel")
        'DOCUMENTO        
        Ftabela.Columns.Add("nr_cgcpf")
        'SETOR      
        Ftabela.Columns.Add("cd_setor")
        'GRUPO
        Ftabela.Columns.Add("gr_cli")

    End Sub

    Public Function ValorTDependente(ByVal cod_cliente As String, Optional ByVal cod_consumidor As String = "") As Decimal
        Dim comando As GenericCommand = New GenericCommand
        Dim tabela As DataTable = New DataTable
        Try

            comando.Connection = GenericCommand.GenericConnection
            comando.CommandText = TorneRia.ComandoTxt.Limite_Dependente(cod_consumidor <> "")
            comando.Parameters.Clear()
            comando.Parameters.AddWithValue("@codcli", cod_cliente)
            If cod_consumidor <> "" Then
                comando.Parameters.AddWithValue("@codcon", cod_consumidor)
            End If

            If Me.oAdo.GenericReadSql(tabela, comando, "Limite") Then
                ' With no rows, Rows(0) throws, the Catch shows the message, and the function ends
                ' by returning the default 0.
                Return Decimal.Parse(tabela.Rows(0)("VLR_LIMITE_TOTAL"))

            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTDependente", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Function

    ''' <summary>
    ''' Passes the text to objAUX.TestData and shows a message when it returns False.
    ''' </summary>
    Private Function ValidaData(ByVal sData As String) As Boolean
        If objAUX.TestData(sData) Then
            Return True
        Else
            MessageBox.Show("Data Inválida !")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Decides whether the form's data is recorded, updated or dropped. It returns False only when
    ''' an exception is caught; every other path, including the user declining, returns True.
    ''' </summary>
    Private Function VerificaCadastro() As Boolean
        Try
            Dim sCodigoMax As String = New [String](String.Empty.ToCharArray())
            Dim resp As DialogResult

            VerificaCadastro = True

            Select Case sModo
                Case "WRITE"

                    Call Lertela()

                    ' In "WRITE" mode, a pending new record with a code tries three cases in
                    ' order. A free code with no sTempCod is recorded. A set sTempCod goes to
                    ' Atualizar. If neither applies and F4 is disabled, the user is asked whether
                    ' to take the next code from CdepCodMax.
                    If bCadastro = True AndAlso Not (Me.codigoMaskEdit.Text Is Nothing) AndAlso Not (Me.codigoMaskEdit.Text = "") Then
                        If Checkcod() = True AndAlso sTempCod Is String.Empty Then
                            Call RecDep()
                            SelecionaDep(True)
                            bCadastro = False
                        ElseIf sTempCod IsNot String.Empty Then
                            Call Atualizar()
                            bCadastro = False
                        ElseIf Me.f4Button.Enabled = False Then
                            resp = MessageBox.Show("Código Já Utilizado Por Outro Dependente, Cadastra Novo Código ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                            If resp = System.Windows.Forms.DialogResult.No Then
                                ' Answering No leaves without recording and keeps the True set
                                ' above.
                                Exit Function
                            End If
                            Call CdepCodMax(sCodigoMax)
                            Me.codigoMaskEdit.Text = sCodigoMax
                            Dim ev As New System.EventArgs
                            ' F12Button_Click is called directly, with a new Object as sender, to
                            ' continue with the code just placed in the field.
                            Call F12Button_Click(New System.Object, ev)
                        End If
                    ElseIf sTabela <> sTela Then
                        resp = MessageBox.Show("Gravar Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                        If resp = System.Windows.Forms.DialogResult.Yes Then
                            Me.Refresh()
                            If Checkcod() = True AndAlso sTempCod Is String.Empty Then
                                Call RecDep()
                                SelecionaDep(True)
                            Else
                                Call Atualizar()
                            End If
                        End If
                    End If

                    Me.nomeTextBox.Focus()
                Case Else

                    ' Modes other than "WRITE" only record a new dependent, without asking, when
                    ' the code is free and sTempCod is empty.
                    If bCadastro = True Then
                        If Not (Me.codigoMaskEdit.Text Is Nothing) Then
                            If Not (Me.codigoMaskEdit.Text = "") Then
                                If Checkcod() = True Then
                                    If sTempCod Is String.Empty Then
                                        Call RecDep()
                                        SelecionaDep(True)
                                    End If
                                End If
                            End If
                        End If
                    End If

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaCadastro", MessageBoxButtons.OK, MessageBoxIcon.Stop)

            VerificaCadastro = False

        End Try

    End Function

    ''' <summary>
    ''' Runs the Check_Codigo "A" query for sCodCli and CodDep, and returns whatever GenericReadSql
    ''' reports. An exception returns False.
    ''' </summary>
    Private Function VerificaCodDep(ByVal CodDep As String) As Boolean


        Try
            ' objtable is replaced with a new instance, so after this call it no longer shares a
            ' table with _dtDep.
            Me.objtable = New DataTable
            oComando.CommandText = TorneRia.ComandoTxt.Check_Codigo("A", sCodCli, CodDep)
            oComando.Connection = GenericCommand.GenericConnection
            If Me.oAdo.GenericReadSql(objtable, oComando, "Dependente") Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The timer disables itself before calling WinTop000 with the form's handle. It is enabled
    ''' again only when that call throws, so it retries on the next tick.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Try
            objAUX.WinTop000(Me.Handle.ToInt32)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Timer1_Tick", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Enter opens the postal-code dialog as a modal window, filled with the current CEP (hyphen
    ''' removed), address, city and state. Afterwards only the fields that are still blank take the
    ''' dialog's values, so text already typed is kept. The dialog is disposed in the Finally block.
    ''' </summary>
    Private Sub CepTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cepTextBox.KeyPress
        Dim cep As FormCep001 = Nothing

        Try
            If e.KeyChar = ChrW(13) Then
                cep = New FormCep001

                cep.CepTextBox.Text = Trim(cepTextBox.Text).Replace("-", "")
                cep.EnderecoTextBox.Text = Trim(endTextBox.Text)
                cep.MunicipioTextBox.Text = Trim(cidadeTextBox.Text)
                cep.EstadoComboBox.Text = ufComboBox.Text

                cep.ShowDialog()

                If Trim(endTextBox.Text) = String.Empty Then
                    endTextBox.Text = cep.EnderecoTextBox.Text
                End If

                If Trim(cidadeTextBox.Text) = String.Empty Then
                    cidadeTextBox.Text = cep.MunicipioTextBox.Text
                End If

                If Trim(ufComboBox.Text) = String.Empty Then
                    ufComboBox.Text = cep.EstadoComboBox.Text
                End If
            Else
                ' Any other key is blocked unless it is a digit or a control key such as
                ' Backspace, so a hyphen cannot be typed here.
                If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CepTextbox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            If cep IsNot Nothing Then
                cep.Dispose()
            End If
        End Try
    End Sub

    Private Sub codigoMaskEdit_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles codigoMaskEdit.KeyDown
        Try
            Dim enumKeyValue As Int32 = e.KeyValue

            Select Case enumKeyValue

                ' On Enter, a False result from Checkcod means the code is already in use. The
                ' message is shown and focus goes back to the sender through a late-bound call.
                ' Other keys are ignored.
                Case 13 'enter
                    If Checkcod() = False Then
                        MessageBox.Show("Código Já Utilizado !", "Atenção", MessageBoxButtons.OK, _
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                                        CType(0&, MessageBoxOptions), False)
                        sender.focus()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro codigoMaskEdit_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

End Class
