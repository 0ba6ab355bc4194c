' Maintains a tax table chosen by _sTipo: "C" for COFINS, "P" for PIS or "R" for related ICMS per
' state and store, using one shared SQL command whose text and parameters are rebuilt before every
' read or write. The function keys drive everything: F3 lists records and loads the one picked, F4
' clears the screen for a new entry, F8 deletes, F12 saves and F9 closes. A disabled F4 button is
' the form's marker for "entering a new record", and F3, F8 and closing ask for confirmation while
' it holds. _drDataRow holds the record on screen; Preenche copies it into the controls and
' VerBotoes then re-enables F4 and F8.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Almevik
Imports Conexao.GenericParameter

''' <summary>
''' The caller must set _sTipo before the form loads, and also _sLoja and _sPerOrigem for "R",
''' because Load and every query branch on them and an unmatched type builds no command text.
''' </summary>
Public Class FormPisCOFIS
    ' objetos, variaveis publicas -------------------------------------------------
    Public _sTipo As String = String.Empty
    ' --------------------------------------------------------------------------------
    ' objetos, variaveis locais ---------------------------------------------------
    Private _dtAux As New DataTable
    ' --------------------------------------------------------------------------------
    ' instancias das classes
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ' fim das instancias das classes     
    '
    Private _drDataRow As DataRow = Nothing
    '
    Private _oData As New Auxiliares.Data
    '
    Public _bF4 As Boolean = False  ' pesquisa
    '
    Public _sFlag As New String("")
    '
    Public _sLoja As New String("")
    '
    Public _sPerOrigem As New String("")
    '
    Private Sub F3Button_Click(sender As System.Object, e As System.EventArgs) Handles F3Button.Click
        Dim oDataTable As New DataTable
        Dim oBrowse As New Browse
        Dim iResult As Integer = -1
        Dim bPrimeiro As Boolean = False
        Dim sTabela As String = String.Empty
        Try
            ' The button is disabled while the search runs, so a second click or a repeated F3 key
            ' press is ignored until the Enabled flag is restored at the end or in the Catch.
            If F3Button.Enabled = True Then
                F3Button.Select()
                F3Button.Enabled = False
                ' pergunta se é abandono de cadastramento
                If f4Button.Enabled = False Then
                    If MessageBox.Show(Me, "Cancela Cadastramento ?", "Atenção", MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        bPrimeiro = True
                        f4Button.Enabled = True
                    Else
                        bPrimeiro = False
                    End If
                Else
                    bPrimeiro = True
                End If
                ' --------------------------------------------------------------------------------------
                If bPrimeiro Then
                    _oComando.Parameters.Clear()
                    Select Case _sTipo
                        Case "C"
                            sTabela = "TB_COFINS"
                            ' The list is filtered by the radio button on screen, so Entrada gives
                            ' flag "E" and anything else gives "S".
                            If EntradaRadioButton.Checked = True Then
                                _sFlag = "E"
                            Else
                                _sFlag = "S"
                            End If
                            _oComando.CommandText = StringConexao.TBCofins("", _sFlag)
                        Case "P"
                            sTabela = "TB_PIS"
                            If EntradaRadioButton.Checked = True Then
                                _sFlag = "E"
                            Else
                                _sFlag = "S"
                            End If
                            _oComando.CommandText = StringConexao.TBPis("", _sFlag)
                        Case "R"
                            _oComando.CommandText = Comando.IcmsRelacionado(String.Empty, _sPerOrigem)
                            sTabela = "TB_ICMS_RELACIONADO"
                            ' Cleared again here because the "R" query needs only the store code.
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", _sLoja)
                            End With

                    End Select
                    If _oAdo.GenericReadSql(oDataTable, _oComando, sTabela, Nothing, True) Then
                        If oDataTable.Rows.Count > 0 Then
                            ' Pesquisa returns the index of the chosen row, and a negative value
                            ' is read as "nothing chosen", which leaves the screen as it was.
                            iResult = oBrowse.Pesquisa(oDataTable)
                            If iResult >= 0 Then
                                _drDataRow = Nothing
                                ' ElementAtOrDefault gives Nothing for an index past the end
                                ' instead of throwing, and Preenche does nothing when the row is
                                ' Nothing.
                                _drDataRow = oDataTable.AsEnumerable.ElementAtOrDefault(iResult)
                                Preenche()
                            End If
                        Else
                            ' An empty list sends the user straight into new-entry mode.
                            f4Button_Click(sender, New System.EventArgs)
                        End If
                    End If
                End If
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F3Button.Enabled = True
        End Try
    End Sub

    Private Sub f4Button_Click(sender As System.Object, e As System.EventArgs) Handles f4Button.Click
        ' Enabling F4 again is the only way out of new-entry mode, which happens in VerBotoes or
        ' after the cancel questions in F3 and F8.
        If f4Button.Enabled = True Then
            f4Button.Enabled = False
            f8Button.Enabled = False
            LimpaTela()
            CodigoTextBox.Select()
        End If
    End Sub

    Private Sub f8Button_Click(sender As System.Object, e As System.EventArgs) Handles f8Button.Click
        Try
            ' Reset first so a stale flag from an earlier action can never reach the delete
            ' parameters.
            _sFlag = String.Empty
            If f8Button.Enabled = True Then
                f8Button.Select()
                f8Button.Enabled = False
                ' alterar = false e abandono de cadastro = false pergunta se quer excluir.
                If Not f4Button.Enabled Then
                    Dim bPrimeiro As Boolean
                    ' Here the default answer is No, unlike the same question in F3, so a stray
                    ' Enter keeps the typed data.
                    If MessageBox.Show("Cancela Cadastramento ?", "Atenção", MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                        bPrimeiro = True
                        f4Button.Enabled = True
                    Else
                        bPrimeiro = False
                    End If
                    If Not bPrimeiro Then
                        Exit Sub
                    End If
                End If
                If _sTipo = "C" OrElse _sTipo = "P" Then
                    ' A COFINS or PIS code that a fiscal operation still refers to with the flag
                    ' on screen is not deleted; an error inside VerTabela also returns True, which
                    ' stops the delete as well.
                    If VerTabela() Then
                        MessageBox.Show("O Código  " + CodigoTextBox.Text + " Já Está Sendo Utilizado !", "Atenção", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        f8Button.Enabled = True
                        Exit Sub
                    End If
                    ' Note the test is on SaidaRadioButton here, so "S" when Saida is checked and
                    ' "E" otherwise.
                    If SaidaRadioButton.Checked = True Then
                        _sFlag = "S"
                    Else
                        _sFlag = "E"
                    End If
                End If
                With _oComando.Parameters
                    Select Case _sTipo
                        Case "C"
                            _oComando.CommandText = StringConexao.DeleteCofins
                            .Clear()
                            .AddWithValue("@CODCOFINS", Trim(CodigoTextBox.Text))
                            .AddWithValue("@FLAGCOFINS", _sFlag)
                        Case "P"
                            _oComando.CommandText = StringConexao.DeletePis
                            .Clear()
                            .AddWithValue("@CODPIS", Trim(CodigoTextBox.Text))
                            .AddWithValue("@FLAGPIS", _sFlag)
                        Case "R"
                            With _oComando.Parameters
                                .Clear()
                                ' Val parses only a dot as the decimal separator, so the comma is
                                ' swapped first: "12,50" becomes "12.50" and binds as 12.5, while
                                ' "12,50" left as is would give 12.
                                .AddWithValue("@PERORIGEM", Val(_sPerOrigem.Replace(",", ".")))
                                .AddWithValue("@PERDESTINO", Val(PorcentoTextBox.Text.Replace(",", ".")))
                                .AddWithValue("@UF", CodigoTextBox.Text)
                                .AddWithValue("@CODLOJA", _sLoja)
                            End With
                            _oComando.CommandText = Comando.ICMSRelacionadoDelete()

                    End Select
                End With
                ' On success the screen is cleared and the first record of the table is loaded, so
                ' the form never keeps showing a deleted row.
                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    MessageBox.Show(Me, "Registro Deletado com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    LimpaTela()
                    Primeiro()
                Else
                    f8Button.Enabled = True
                End If
            End If
        Catch sqlex As SqlException
            ' SQL Server raises 547 for a constraint conflict, taken here to mean the row is still
            ' referenced elsewhere.
            If sqlex.Number = 547 Then
                MessageBox.Show("O Código" + CodigoTextBox.Text + " Já Esta Sendo Utilizado !", "Atenção", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                f8Button.Enabled = True
                Exit Sub
            Else
                MessageBox.Show(sqlex.Message)
                f8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Procurar", MessageBoxButtons.OK, MessageBoxIcon.Error)
            f8Button.Enabled = True
        End Try
    End Sub

    Private Sub f9Button_Click(sender As System.Object, e As System.EventArgs) Handles f9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro f9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub f12Button_Click(sender As System.Object, e As System.EventArgs) Handles f12Button.Click
        Try
            _sFlag = String.Empty
            If f12Button.Enabled Then
                ' Code is required because it is the key bound to @CODCOFINS, @CODPIS or @UF.
                If CodigoTextBox.Text = String.Empty Then
                    MessageBox.Show("Informar Código !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CodigoTextBox.Select()
                    Exit Sub
                Else
                    f12Button.Enabled = False
                    Select Case _sTipo
                        Case "C"
                            If SaidaRadioButton.Checked = True Then
                                _sFlag = "S"
                            Else
                                _sFlag = "E"
                            End If
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODCOFINS", Trim(CodigoTextBox.Text))
                                ' The percentage goes through the same comma-to-dot swap as in the
                                ' delete, so "7,60" is saved as 7.6.
                                .AddWithValue("@PERCOFINS", Val(PorcentoTextBox.Text.Replace(",", ".")))
                                .AddWithValue("@FLAGCOFINS", _sFlag)
                            End With
                            _oComando.CommandText = StringConexao.UpdateCofins
                        Case "P"
                            If SaidaRadioButton.Checked = True Then
                                _sFlag = "S"
                            Else
                                _sFlag = "E"
                            End If
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODPIS", Trim(CodigoTextBox.Text))
                                .AddWithValue("@PERPIS", Val(PorcentoTextBox.Text.Replace(",", ".")))
                                .AddWithValue("@FLAGPIS", _sFlag)
                            End With
                            _oComando.CommandText = StringConexao.UpdatePIS
                        Case "R"
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@PERORIGEM", Val(_sPerOrigem.Replace(",", ".")))
                                .AddWithValue("@PERDESTINO", Val(PorcentoTextBox.Text.Replace(",", ".")))
                                .AddWithValue("@UF", CodigoTextBox.Text)
                                .AddWithValue("@CODLOJA", _sLoja)
                            End With
                            _oComando.CommandText = Comando.ICMSRelacionadoUpdate()
                    End Select
                    ' After the save, VerBotoes leaves new-entry mode once a code is present and
                    ' AtualizaDR re-reads the saved row into _drDataRow without redrawing the
                    ' controls.
                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                        VerBotoes()
                        AtualizaDR()
                    Else
                        MessageBox.Show(Me, "Atualização Não Realizada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
            ' Reached after both the success and the failure paths, so the button is re-enabled in
            ' every case that does not throw.
            f12Button.Enabled = True
        Catch sqlex As SqlException
            ' SQL Server raises 2627 for a duplicate key, so the code field is re-enabled for a
            ' different code to be typed.
            If sqlex.Number = "2627" Then   ' código já cadastrado
                MessageBox.Show("Código Já Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                CodigoTextBox.Enabled = True    ' habilita código
            Else
                MessageBox.Show(sqlex.Message, "Erro f12Button_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            f12Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro f12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Information)
            f12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the record matching the code and flag now on screen and makes it the current row,
    ''' so a later F3 or F8 works from the stored values.
    ''' </summary>
    Private Sub AtualizaDR()
        Dim sTabela As String = String.Empty
        Try
            _dtAux = New DataTable
            _sFlag = String.Empty
            ' Cleared before the read so that, when nothing matches, the current row becomes
            ' Nothing instead of keeping an older record.
            _drDataRow = Nothing
            ' -----------------------------------------------------------------------
            Select Case _sTipo
                Case "C"
                    If SaidaRadioButton.Checked = True Then
                        _sFlag = "S"
                    Else
                        _sFlag = "E"
                    End If
                    _oComando.CommandText = StringConexao.TBCofins(CodigoTextBox.Text, _sFlag)
                    sTabela = "TB_COFINS"
                Case "P"
                    If SaidaRadioButton.Checked = True Then
                        _sFlag = "S"
                    Else
                        _sFlag = "E"
                    End If
                    _oComando.CommandText = StringConexao.TBPis(CodigoTextBox.Text, _sFlag)
                    sTabela = "TB_PIS"
                Case "R"
                    sTabela = "TB_ICMS_RELACIONADO"
                    ' For "R" the state text is trimmed and passed with the origin percentage, and
                    ' the store code goes in as a parameter.
                    _oComando.CommandText = Comando.IcmsRelacionado(CodigoTextBox.Text.Trim, _sPerOrigem)
                    ' codigo loja
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", _sLoja)
                    End With

            End Select
            If _oAdo.GenericReadSql(_dtAux, _oComando, sTabela, Nothing, True) Then
                If _dtAux.Rows.Count > 0 Then
                    ' Only the first row is kept if more than one matches.
                    _drDataRow = _dtAux.AsEnumerable.ElementAtOrDefault(0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerTabela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    Private Sub FormPisCOFIS_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Entrada is the default flag until a loaded record says otherwise.
            EntradaRadioButton.Checked = True
            ' Must run before Primeiro, which is the first method here to execute the shared
            ' command.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            Select Case _sTipo
                Case "C"
                    Me.Text = "Cadastrar - COFINS"
                Case "P"
                    Me.Text = "Cadastrar - PIS"
                Case "R"
                    Me.Text = "Cadastrar - ICMS Relacionado"
                    ' Related ICMS records carry no E/S flag, so the radio buttons are hidden and
                    ' the code field holds a state.
                    SaidaRadioButton.Visible = False
                    EntradaRadioButton.Visible = False
                    CodigoTextBox.Text = "UF"
            End Select
            '-----------------------------------------------------------------------------------------------------------
            Primeiro()
            ' An empty code after Primeiro means no record was loaded, so the form opens in
            ' new-entry mode; otherwise the loaded code is locked against editing.
            If Trim(CodigoTextBox.Text) = String.Empty Then
                f4Button_Click(sender, New System.EventArgs)
            Else
                CodigoTextBox.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPisCOFIS_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    Private Sub LimpaTela()
        CodigoTextBox.Text = String.Empty
        ' Written with a comma decimal, the same format the Val conversions expect to replace.
        PorcentoTextBox.Text = "0,00"
        EntradaRadioButton.Checked = True
        CodigoTextBox.Select()
        ' Re-enabled because Load and the duplicate-key path may have locked the code field.
        CodigoTextBox.Enabled = True    ' habilita código
    End Sub
    ' ---------------------------------------------------------------------------------------------------
    '
    Private Sub Preenche() ' preenche os campos 
        Try
            ' A Nothing row leaves the controls and button states untouched.
            If _drDataRow IsNot Nothing Then
                With _drDataRow
                    Select Case _sTipo
                        Case "C"
                            CodigoTextBox.Text = .Item("COD_COFINS").ToString
                            PorcentoTextBox.Text = .Item("PER_COFINS").ToString
                            ' The DBNull test comes first because comparing DBNull with "S" would
                            ' throw; a null or any value other than "S" shows Entrada.
                            If .Item("FLAG_COFINS") IsNot DBNull.Value AndAlso .Item("FLAG_COFINS") = "S" Then
                                SaidaRadioButton.Checked = True
                            Else
                                EntradaRadioButton.Checked = True
                            End If
                        Case "P"
                            CodigoTextBox.Text = .Item("COD_PIS").ToString
                            PorcentoTextBox.Text = .Item("PER_PIS").ToString
                            If .Item("FLAG_PIS") IsNot DBNull.Value AndAlso .Item("FLAG_PIS") = "S" Then
                                SaidaRadioButton.Checked = True
                            Else
                                EntradaRadioButton.Checked = True
                            End If
                        Case "R"
                            CodigoTextBox.Text = .Item("UF").ToString
                            PorcentoTextBox.Text = .Item("PER_DESTINO").ToString
                    End Select
                    '------------------------------------------------------------------------------------------------
                    FormatVal.Valor(Nothing, PorcentoTextBox, True, 2)
                End With
                ' A record is now on screen, so F4 and F8 are enabled again when its code is not
                ' blank.
                VerBotoes()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    Private Sub Primeiro() ' primeiro registro do cadastro
        Dim sTabela As String = String.Empty
        Try
            ' A fresh table for each call keeps rows from an earlier read from mixing with the new
            ' result.
            _dtAux = New DataTable
            _drDataRow = Nothing
            Select Case _sTipo
                Case "C"
                    _oComando.CommandText = StringConexao.TBCofins("", _sFlag)
                    sTabela = "TB_COFINS"
                Case "P"
                    _oComando.CommandText = StringConexao.TBPis("", _sFlag)
                    sTabela = "TB_PIS"
                Case "R"
                    _oComando.CommandText = Comando.IcmsRelacionado(String.Empty, _sPerOrigem)
                    sTabela = "TB_ICMS_RELACIONADO"
                    ' codigo loja
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", _sLoja)
                    End With
            End Select
            ' Any row loaded here is shown through Preenche; when the table is empty the controls
            ' keep their previous contents.
            If _oAdo.GenericReadSql(_dtAux, _oComando, sTabela, Nothing, True) Then
                If _dtAux.Rows.Count > 0 Then
                    _drDataRow = _dtAux.AsEnumerable.ElementAtOrDefault(0)
                    Preenche()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ' 
    Private Sub VerBotoes()
        Try
            ' F4 and F8 depend only on whether a code is typed, and a disabled F4 is what the
            ' other handlers read as new-entry mode.
            If Trim(CodigoTextBox.Text) = String.Empty Then
                f4Button.Enabled = False
                f8Button.Enabled = False
            Else
                f4Button.Enabled = True
                f8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    Private Function VerTabela() As Boolean ' verifica se já existe a estado em tabelas anteriores
        Dim dtAux As New DataTable
        Dim sTabela As String = String.Empty
        Try
            VerTabela = False
            With _oComando.Parameters
                Select Case _sTipo
                    ' For "C" and "P", the code is in use when a fiscal operation refers to it with
                    ' the flag on screen.
                    Case "C"
                        _oComando.CommandText = " SELECT TOP 1 COD_COFINS FROM TB_OPERACAO_FISCAL WHERE COD_COFINS = @CODCOFINS AND FLG_COFINS = @FLAGCOFINS "
                        sTabela = "TB_COFINS"
                        .Clear()
                        .AddWithValue("@CODCOFINS", Trim(CodigoTextBox.Text))
                        ' IIf picks "S" when Saida is checked and "E" otherwise, matching the flag
                        ' the delete will bind.
                        .AddWithValue("@FLAGCOFINS", IIf(SaidaRadioButton.Checked, "S", "E"))
                    Case "P"
                        _oComando.CommandText = " SELECT TOP 1 COD_PIS FROM TB_OPERACAO_FISCAL WHERE COD_PIS = @CODPIS AND FLG_PIS = @FLAGPIS "
                        sTabela = "TB_PIS"
                        .Clear()
                        .AddWithValue("@CODPIS", Trim(CodigoTextBox.Text))
                        .AddWithValue("@FLAGPIS", IIf(SaidaRadioButton.Checked, "S", "E"))
                    Case "R"
                        _oComando.CommandText = Comando.IcmsRelacionado(String.Empty, _sPerOrigem)
                        sTabela = "TB_ICMS_RELACIONADO"
                        .Clear()
                        .AddWithValue("@CODLOJA", _sLoja)
                End Select
                ' Any returned row counts as in use; TOP 1 limits the query to the single row the
                ' check needs.
                If _oAdo.GenericReadSql(dtAux, _oComando, sTabela, Nothing, True) Then
                    If dtAux.Rows.Count > 0 Then
                        VerTabela = True
                    End If
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerTabela", MessageBoxButtons.OK, MessageBoxIcon.Error)
            VerTabela = True
        End Try
    End Function
    '
    Private Sub Sair()
        Try
            ' Confirmation is asked only while a new record is being typed; when browsing, the
            ' form closes at once.
            If Not f4Button.Enabled Then    ' desistiu de cadastrar dados
                If MessageBox.Show("Confirma Abandono de Cadastro ?", "Atenção", _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Information, _
                                   MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    Private Sub Campos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles PorcentoTextBox.KeyPress
        Try
            ' Passes the key event to FormatVal for every key typed in the percentage field.
            FormatVal.Valor(e, sender, False, 2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_Keypress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    Private Sub Campos_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles PorcentoTextBox.KeyDown, CodigoTextBox.KeyDown, EntradaRadioButton.KeyDown, SaidaRadioButton.KeyDown
        Try
            ' Enter moves focus in a loop: code, then percentage, then whichever radio button is
            ' checked, then back to code.
            If e.KeyValue = Keys.Enter Then
                ' sender is typed as Object, so .name is resolved at run time against the control
                ' that raised the event.
                Select Case sender.name
                    Case Is = "CodigoTextBox"
                        PorcentoTextBox.Select()
                    Case Is = "PorcentoTextBox"
                        If EntradaRadioButton.Checked = True Then
                            EntradaRadioButton.Select()
                        Else
                            SaidaRadioButton.Select()
                        End If
                    Case Is = "EntradaRadioButton"
                        CodigoTextBox.Select()
                    Case Is = "SaidaRadioButton"
                        CodigoTextBox.Select()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPisCOFIS_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' formulario
            Select Case e.KeyValue
                Case Keys.F3
                    F3Button_Click(sender, New System.EventArgs)
                Case Keys.F4
                    f4Button_Click(sender, New System.EventArgs)
                Case Keys.F8
                    f8Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    f9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    f12Button_Click(sender, New System.EventArgs)
                Case Keys.F5
                Case Keys.F6
                Case Keys.F7
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPisCOFIS_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    Private Sub Campos_Validatings(sender As Object, e As System.EventArgs) Handles PorcentoTextBox.Validating
        Try
            ' Reformats the percentage with the same arguments Preenche uses, so typed and loaded
            ' values look the same.
            FormatVal.Valor(Nothing, sender, True, 2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Campos_Validatings", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
