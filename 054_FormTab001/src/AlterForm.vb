' Maintains small code/description lookup tables named TB_<name>, where <name> (sAuxTab) also
' forms the COD_<name> and DSC_<name> column names, through a form driven by F3 (search), F4
' (new), F8 (delete), F9 (close) and F12 (save). A caller may set sCad to lock the form to one
' table, may preset sCod, bProduto and bAutomatic before showing it, and can read sCod, bSucesso
' and sDescricao afterwards. Two string snapshots drive change detection: LerTabela stores
' code+description+table as last loaded or written in sTabela, LerTela stores the same from the
' screen in sTela, and any difference counts as an unsaved edit. bAuxCad marks add mode, which F12
' turns into an insert and which most other actions ask to cancel first. All SQL goes through the
' one shared oSqlCMD, whose connection, text and parameters persist between calls until a routine
' replaces them.
Imports Auxiliares
Imports TorneRia
Imports Almevik
Imports Conexao
Public Partial Class AlterForm

    ''' <summary>
    ''' True while in add mode. F4 and Load (when sCad is given) set it; a successful insert or a
    ''' confirmed cancel clears it. While it is True, F12 inserts instead of updating and
    ''' FormClosing skips its save prompt.
    ''' </summary>
    Private bAuxCad As Boolean = False
    Private AuxPul As New Publica()
    ''' <summary>
    ''' Field names and matching column headings handed to the browse dialog by GetTable; both lists
    ''' are recreated on each call, so entries never pile up.
    ''' </summary>
    Private Campos As New List(Of String)
    Private Coluna As New List(Of String)
    ''' <summary>
    ''' Runs every read and write of the form; InsTab swaps in a fresh instance before its own
    ''' queries.
    ''' </summary>
    Private oADOSeven As New ADOSeven.GenericSql()

    ''' <summary>
    ''' Browse dialog used by GetTable; F3 creates its own local instance instead.
    ''' </summary>
    Private ObjBrowse As New Browse()
    ''' <summary>
    ''' Table key set by the caller before Load, e.g. "GRUPO" or "UNIDADE_MEDIDA". Load upper-cases
    ''' it, locks the combo to that table and copies it into sAuxTab. When it is empty, the form
    ''' opens with editing disabled until a table is browsed.
    ''' </summary>
    Public sCad As New String(String.Empty)
    ''' <summary>
    ''' In: a preset code, which Load applies only for PROMOCAO. Out: the code after a confirmed
    ''' update at close, or empty when the user declines that update or cancels an add through F9.
    ''' </summary>
    Public sCod As New String(String.Empty)
    ''' <summary>
    ''' Table suffix concatenated into every SQL string, e.g. "Setor" gives TB_Setor, COD_Setor and
    ''' DSC_Setor. It is assigned only from sCad in Load or from the combo choice in ShowTables.
    ''' </summary>
    Public sAuxTab As New String(String.Empty)
    ''' <summary>
    ''' Snapshot of the last loaded or written state: code "01", description "VAREJO" and table
    ''' "Grupo" give "01VAREJOGrupo". Compared with sTela to detect unsaved edits.
    ''' </summary>
    Public sTabela As New String(String.Empty)
    ''' <summary>
    ''' Same concatenation taken from the screen by LerTela, refreshed just before most comparisons
    ''' with sTabela.
    ''' </summary>
    Public sTela As New String(String.Empty)
    ''' <summary>
    ''' Holds the SQL built by GetTable and DelTab; the other routines build theirs in sCmd.
    ''' </summary>
    Public sSQL As New String(String.Empty)
    Public sCmd As New String(String.Empty)
    Public sCodLin As New String(String.Empty)
    ''' <summary>
    ''' Out: trimmed description of the last successful insert, set just before InsTab closes the
    ''' form.
    ''' </summary>
    Public sDescricao As New String(String.Empty)
    Dim oSqlCMD As New GenericCommand
    Dim oStr As New SStrings
    Dim oTable As New DataTable
    ''' <summary>
    ''' Out: reset to False at Load and set to True only by a successful InsTab.
    ''' </summary>
    Public bSucesso As Boolean
    ''' <summary>
    ''' When True, Load opens no connection even if none is open, and DelTab refuses to delete a
    ''' code still referenced by the product tables.
    ''' </summary>
    Public bProduto As Boolean
    ''' <summary>
    ''' When True, Load ends by calling F12 at once, so preset values are saved without user input.
    ''' </summary>
    Public bAutomatic As Boolean
    Dim oData As New Auxiliares.Data

    ''' <summary>
    ''' Values follow the order of the items Draw adds to tabelasComboBox and the SelectedIndex
    ''' values Load sets; e.g. Setor = 4 is the fifth item, "Setores". CodTab maps sAuxTab onto
    ''' these, and SelTab picks its usage query by them.
    ''' </summary>
    Enum Tipo_Cadastro
        Tipo_Contato = 0
        Tipo_Documento = 1
        Grupo = 2
        Promoção = 3
        Setor = 4
        Linha_Produto = 5
        Grupo_Produto = 6
        Endereço_Produto = 7
        Classificação = 8
        Atributo_1 = 9
        Atributo_2 = 10
        Tipo_Produto = 11
        Unidade = 12
        Unidade_Medida = 13
    End Enum

    ''' <summary>
    ''' Lets the user pick a row of the current table from a browse list and loads it for editing.
    ''' In add mode it first asks to cancel the add, and declining skips the search. The chosen
    ''' row's code box is locked because updates are keyed on the code, and LerTabela snapshots the
    ''' loaded values so that nothing is reported as pending.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Dim oTable As New DataTable
        Dim ObjBrowse As New Browse()
        Dim iRet As Integer = -1
        Dim bRetorno As Boolean = False
        Try
            ' The Enabled check doubles as a re-entry guard: the button is disabled while the
            ' action runs and is re-enabled at the end or in the Catch, so a second call during
            ' the run does nothing.
            If F3Button.Enabled = True Then

                F3Button.Select()
                F3Button.Enabled = False

                If Me.bAuxCad = True Then
                    If MessageBox.Show("Confirma Cancelamento de Cadastro ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        bRetorno = True

                        Me.bAuxCad = False
                        Me.f4Button.Enabled = True
                    Else
                        bRetorno = False
                    End If
                Else
                    bRetorno = True
                End If
                If bRetorno = True Then
                    oSqlCMD.Parameters.Clear()
                    ' The connection is reassigned before each command because every routine
                    ' shares oSqlCMD.
                    oSqlCMD.Connection = GenericCommand.GenericConnection
                    oSqlCMD.CommandText = "SELECT COD_" & Me.sAuxTab & ",  " &
                                          "DSC_" & Me.sAuxTab & " " &
                                          "FROM TB_" & Me.sAuxTab & " " &
                                          "ORDER BY DSC_" & Me.sAuxTab

                    ' Pesquisa returns the index of the chosen row in oTable; a negative value is
                    ' treated as no choice and leaves the fields untouched.
                    If oADOSeven.GenericReadSql(oTable, oSqlCMD, "Pesquisa", Nothing, True) = True Then
                        iRet = ObjBrowse.Pesquisa(oTable)
                        If iRet >= 0 Then
                            Me.codigoTextBox.Enabled = False
                            ' The lower-case column names still resolve, because DataTable column
                            ' lookup falls back to a case-insensitive match, so "dsc_Grupo" finds
                            ' DSC_Grupo.
                            Me.descricaoTextBox.Text = oTable.Rows(iRet).Item("dsc_" & Me.sAuxTab)
                            Me.codigoTextBox.Text = oTable.Rows(iRet).Item("cod_" & Me.sAuxTab)
                            Me.descricaoTextBox.Select()
                            'Temps acima Para Alterações
                            Me.LerTabela()
                        End If
                    End If
                End If
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.F3Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Starts add mode with empty, enabled fields and focus on the code. f4Button stays disabled
    ''' until add mode ends through a confirmed cancel in F3 or F8, or until ManagerControls(True)
    ''' re-enables it.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles f4Button.Click


        Try
            If f4Button.Enabled = True Then
                Me.f4Button.Select()
                f4Button.Enabled = False

                Me.codigoTextBox.Enabled = True
                Me.codigoTextBox.Text = String.Empty

                Me.descricaoTextBox.Enabled = True
                Me.descricaoTextBox.Text = String.Empty

                Me.bAuxCad = True
                Me.codigoTextBox.Select()

            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.f4Button.Enabled = True
            ' Clearing the flag on failure keeps the form from being left in add mode with the
            ' button re-enabled.
            bAuxCad = False
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the shown record. An add in progress must first be cancelled; answering No keeps add
    ''' mode and returns. SelTab then checks whether the code is referenced elsewhere, and only an
    ''' unreferenced code reaches DelTab. After a successful delete, the first remaining row by
    ''' description is loaded so the form shows an existing record.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles f8Button.Click
        Dim oTable As New DataTable
        Try
            If f8Button.Enabled = True Then

                Me.f8Button.Select()
                Me.f8Button.Enabled = False

                If Me.bAuxCad = True Then
                    ' Here the default button is No (Button2), unlike F3 where Yes is the default.
                    If MessageBox.Show("Confirma Cancelamento de Cadastro ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        Me.bAuxCad = False
                        Me.f4Button.Enabled = True
                    Else
                        Me.f8Button.Enabled = True
                        Exit Sub
                    End If
                End If

                If Me.bAuxCad = False Then
                    If Me.SelTab() = True Then
                        MessageBox.Show("Cadastro " + descricaoTextBox.Text + " Já Utilizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Me.f8Button.Enabled = True
                        Exit Sub
                    Else
                        If Me.DelTab() = True Then

                            oSqlCMD.Parameters.Clear()
                            oSqlCMD.Connection = GenericCommand.GenericConnection
                            ' TOP 1 with ORDER BY DSC picks the alphabetically first remaining
                            ' row; if the table is now empty, the deleted values stay on screen.
                            oSqlCMD.CommandText = "SELECT TOP 1* FROM TB_" & Me.sAuxTab & " Order By DSC_" & Me.sAuxTab
                            If oADOSeven.GenericReadSql(oTable, oSqlCMD, "Pesquisa", Nothing, True) = True Then
                                If oTable.Rows.Count > 0 Then

                                    Me.codigoTextBox.Enabled = False
                                    Me.descricaoTextBox.Text = oTable.Rows(0).Item("dsc_" & Me.sAuxTab)
                                    Me.codigoTextBox.Text = oTable.Rows(0).Item("cod_" & Me.sAuxTab)
                                    Me.descricaoTextBox.Select()
                                    Me.LerTabela()
                                End If
                            End If
                        End If
                    End If
                End If
                f8Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.f8Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. In add mode the user must confirm: Yes clears sCod and closes, and because
    ''' bAuxCad is still True, FormClosing skips its save prompt; No leaves the form open in add
    ''' mode.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles f9Button.Click

        Try
            If f9Button.Enabled = True Then

                Me.f9Button.Select()
                Me.f9Button.Enabled = False

                If Me.bAuxCad = True Then
                    If MessageBox.Show("Confirma Cancelamento de Cadastro ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        Me.sCod = String.Empty
                        Me.Close()
                    End If
                Else
                    Me.Close()
                End If
                Me.f9Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro F9button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.f9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves the screen. In add mode it inserts through InsTab; otherwise it updates through
    ''' AtuaTab, and only when the screen differs from the last snapshot. An empty visible code is
    ''' rejected here, before the Enabled guard, so the check also applies when Load calls this
    ''' method for bAutomatic.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles f12Button.Click
        Dim bInsert As Boolean = False

        Try


            If Me.codigoTextBox.Text = String.Empty AndAlso Me.codigoTextBox.Visible = True Then

                MsgBox("Necessário Preencher Campo 'Código' !", MsgBoxStyle.Information, "Alerta")
                Me.f12Button.Enabled = True
                Me.codigoTextBox.Select()
                Exit Sub
            End If


            If f12Button.Enabled = True Then

                Me.F12Button.Select()
                Me.F12Button.Enabled = False

                If Me.bAuxCad = True Then
                    ' The code is required only while its box is visible. For UNIDADE_MEDIDA, Load
                    ' hides it and InsTab generates the code, so the description alone suffices.
                    ' An empty description makes this do nothing, with no message.
                    If Me.codigoTextBox.Visible = True AndAlso Trim(Me.codigoTextBox.Text) <> "" AndAlso Trim(Me.descricaoTextBox.Text) <> "" Then
                        bInsert = True
                    ElseIf Me.codigoTextBox.Visible = False AndAlso Trim(Me.descricaoTextBox.Text) <> "" Then
                        bInsert = True
                    End If

                    If bInsert = True Then
                        Me.InsTab()
                    End If
                Else
                    Me.LerTela()
                    If Me.sTela <> Me.sTabela Then
                        Me.AtuaTab()
                    End If
                End If
                f12Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro F12button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.f12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Offers to save unsaved edits on any close, whether through F9, the window's close box or
    ''' InsTab. Nothing is asked in add mode. Yes updates the row and reports the code in sCod, No
    ''' clears sCod, and with no edit sCod keeps its value. Exceptions are swallowed and e.Cancel is
    ''' never set, so the close goes ahead.
    ''' </summary>
    Private Sub AlterForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Me.LerTela()
            If Me.sTela <> Me.sTabela AndAlso Me.bAuxCad = False Then
                If MessageBox.Show("Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Me.AtuaTab()
                    Me.sCod = Me.codigoTextBox.Text
                Else
                    Me.sCod = String.Empty
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Prepares the form: it connects if needed, fills the combo, applies sCad, takes the first
    ''' snapshot and, with bAutomatic, saves at once. Any exception is shown as a warning and leaves
    ''' the form open in whatever state it reached.
    ''' </summary>
    Private Sub AlterForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim bConnect As Boolean = False

        Try
            Me.bSucesso = False
            Try
                ' A connection that is Nothing throws on .State and one that is not open reads
                ' False; either way bConnect ends up True.
                bConnect = Not (GenericCommand.GenericConnection.State = ConnectionState.Open)
            Catch ex As Exception
                bConnect = True
            End Try

            ' With bProduto set, nothing is connected here.
            If bConnect = True AndAlso Me.bProduto = False Then
                AuxPul.ConfigHost(AuxPul.dados, "O"c)
                oADOSeven.GenericConnect(GenericCommand.GenericConnection, AuxPul.dados, True, True)
            End If
            ' Draw must run before the Select Case below, because the SelectedIndex values set
            ' there index into the items it adds.
            Me.Draw()

            Me.sCad = Me.sCad.ToUpper


            If Me.sCad <> String.Empty Then
                ' Each case selects the matching combo item, locks the combo and limits the code
                ' length; e.g. "ENDERECO_PRODUTO" allows codes of up to 10 characters. An unlisted
                ' sCad selects nothing but still becomes sAuxTab below.
                Select Case sCad
                    Case "TIPO_CONTATO"
                        tabelasComboBox.SelectedIndex = 0
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        Me.Text = "Cadastro - Tipo de Contato"
                    Case "TIPO_DOCUMENTO"
                        tabelasComboBox.SelectedIndex = 1
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 5
                        Me.Text = "Cadastro - Tipo de Documento"
                    Case "GRUPO"
                        tabelasComboBox.SelectedIndex = 2
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2

                        Me.Text = "Cadastro - Grupo"
                    Case "PROMOCAO"
                        tabelasComboBox.SelectedIndex = 3
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 3
                        Me.Text = "Cadastro - Promoção"

                        ' Only PROMOCAO copies a preset sCod into the code box, which then sends
                        ' Load down the first branch below.
                        If Me.sCod IsNot String.Empty Then Me.codigoTextBox.Text = Me.sCod
                    Case "SETOR"
                        tabelasComboBox.SelectedIndex = 4
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        Me.Text = "Cadastro - Setor"
                    Case "LINHA_PRODUTO"
                        tabelasComboBox.SelectedIndex = 5
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        Me.Text = "Cadastro - Linha Produto"
                    Case "GRUPO_PRODUTO"
                        tabelasComboBox.SelectedIndex = 6
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        Me.Text = "Cadastro - Grupo de Produto"
                    Case "ENDERECO_PRODUTO"
                        tabelasComboBox.SelectedIndex = 7
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 10
                        Me.Text = "Cadastro - Endereço de Produto"
                    Case "CLASSIFICACAO"
                        tabelasComboBox.SelectedIndex = 8
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        codigoTextBox.Enabled = False
                        descricaoTextBox.MaxLength = 20
                        Me.Text = "Cadastro - Classificação"
                    Case "ATRIBUTO_1"
                        tabelasComboBox.SelectedIndex = 9
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        Me.Text = "Cadastro - Atributo 1"
                    Case "ATRIBUTO_2"
                        tabelasComboBox.SelectedIndex = 10
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        Me.Text = "Cadastro - Atributo 2"
                    Case "TIPO_PRODUTO"
                        tabelasComboBox.SelectedIndex = 11
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        Me.Text = "Cadastro - Tipo de Produto"
                    Case "UNIDADE"
                        tabelasComboBox.SelectedIndex = 12
                        tabelasComboBox.Enabled = False
                        codigoTextBox.MaxLength = 2
                        descricaoTextBox.MaxLength = 20
                        Me.Text = "Cadastro - Unidade de Produto"
                    Case "UNIDADE_MEDIDA"
                        tabelasComboBox.SelectedIndex = 13
                        tabelasComboBox.Enabled = False
                        ' UNIDADE_MEDIDA hides the code, because InsTab generates it on the
                        ' server, and limits descriptions to 2 characters.
                        codigoLabel.Visible = False
                        codigoTextBox.Visible = False
                        descricaoTextBox.MaxLength = 2

                        Me.Text = "Cadastro - Unidade de Medida"
                End Select
                ' Both branches enter add mode with f4Button off. The first keeps the preset code
                ' and focuses the description; the second clears both fields and focuses the code
                ' box if it is visible, otherwise the description.
                If Me.codigoTextBox.Text <> String.Empty Then
                    Me.ManagerControls(True)
                    Me.sAuxTab = Me.sCad
                    Me.bAuxCad = True
                    Me.f4Button.Enabled = False
                    Me.descricaoTextBox.Select()

                Else
                    Me.codigoTextBox.Text = String.Empty
                    Me.descricaoTextBox.Text = String.Empty
                    Me.ManagerControls(True)
                    Me.sAuxTab = Me.sCad
                    Me.bAuxCad = True
                    Me.f4Button.Enabled = False
                    If Me.codigoTextBox.Visible Then
                        Me.codigoTextBox.Select()
                        Me.codigoTextBox.Focus()
                    Else
                        Me.descricaoTextBox.Select()
                    End If
                End If
            Else
                ' With no sCad, all editing controls start disabled; the user picks a table in the
                ' combo and presses Enter, which runs ShowTables.
                Me.ManagerControls(False)
            End If

            ' The snapshot is taken after setup so that the initial values count as unchanged.
            Me.LerTabela()

            If Me.bAutomatic = True Then
                ' Runs the save at once. In add mode it inserts only if the required fields
                ' already hold values; otherwise nothing happens.
                F12Button_Click(sender, New EventArgs)
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Form_Load", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub AlterForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Timer1 starts only once the form is first displayed, not during Load.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Updates the description and DTA_ULT_ALTERACAO of the row whose code matches the code box,
    ''' then re-snapshots. The code itself is never rewritten, which is why the code box is locked
    ''' when an existing row is loaded.
    ''' </summary>
    Private Sub AtuaTab()
        Dim oBackUp As New DataTable
        Try

            oSqlCMD.Parameters.Clear()
            oSqlCMD.Connection = GenericCommand.GenericConnection
            ' PROMOCAO and CLASSIFICACAO send the code untrimmed with commas turned into periods
            ' ("1,5" becomes "1.5"); every other table sends it trimmed. The SQL text is otherwise
            ' the same.
            If Me.sAuxTab.ToUpper <> "PROMOCAO" AndAlso Me.sAuxTab.ToUpper <> "CLASSIFICACAO" Then
                sCmd = "UPDATE TB_" & Me.sAuxTab & " " &
                                 "SET  " &
                                 "DSC_" & Me.sAuxTab & " = @DSC, " &
                                 " " &
                                 "DTA_ULT_ALTERACAO = GETDATE() " &
                                 " " &
                                 "where COD_" & Me.sAuxTab & " = @CODIGO"
                oSqlCMD.Parameters.AddWithValue("@DSC", Me.descricaoTextBox.Text)
                oSqlCMD.Parameters.AddWithValue("@CODIGO", Trim(Me.codigoTextBox.Text))
            Else
                sCmd = " UPDATE TB_" & Me.sAuxTab &
                      " SET" &
                      " DSC_" & Me.sAuxTab & " = @DSC ," &
                      " DTA_ULT_ALTERACAO = GETDATE() " &
                      " where COD_" & Me.sAuxTab & " = @CODIGO "
                oSqlCMD.Parameters.AddWithValue("@DSC", Me.descricaoTextBox.Text)
                oSqlCMD.Parameters.AddWithValue("@CODIGO", Me.codigoTextBox.Text.Replace(",", "."))
            End If

            oSqlCMD.CommandText = sCmd

            ' A False result only shows a message; LerTabela still runs afterwards, so the failed
            ' edit no longer counts as pending.
            If oADOSeven.GenericExecSqlNonQuery(oSqlCMD, True, False, True, True) = False Then
                MessageBox.Show("Não Foi Possivel Atualizar a Tabela !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Me.LerTabela()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro AtuaTab", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Converts sAuxTab into a Tipo_Cadastro value for SelTab. Names not listed, "TIPO_CONTATO"
    ''' among them, leave iCod at its default 0, which equals Tipo_Contato. -1 is returned only when
    ''' the Select itself throws.
    ''' </summary>
    Private Function CodTab() As Integer
        Dim iCod As Integer
        Try

            Select Case sAuxTab.ToUpper
                Case "CONTATO"
                    iCod = Tipo_Cadastro.Tipo_Contato
                Case "TIPO_DOCUMENTO"
                    iCod = Tipo_Cadastro.Tipo_Documento
                Case "GRUPO"
                    iCod = Tipo_Cadastro.Grupo
                Case "PROMOCAO"
                    iCod = Tipo_Cadastro.Promoção
                Case "SETOR"
                    iCod = Tipo_Cadastro.Setor
                Case "LINHA_PRODUTO"
                    iCod = Tipo_Cadastro.Linha_Produto
                Case "GRUPO_PRODUTO"
                    iCod = Tipo_Cadastro.Grupo_Produto
                Case "ENDERECO_PRODUTO"
                    iCod = Tipo_Cadastro.Endereço_Produto
                Case "CLASSIFICACAO"
                    iCod = Tipo_Cadastro.Classificação
                Case "ATRIBUTO_1"
                    iCod = Tipo_Cadastro.Atributo_1
                Case "ATRIBUTO_2"
                    iCod = Tipo_Cadastro.Atributo_2
                Case "TIPO_PRODUTO"
                    iCod = Tipo_Cadastro.Tipo_Produto
                Case "UNIDADE"
                    iCod = Tipo_Cadastro.Unidade
                Case "UNIDADE_MEDIDA"
                    iCod = Tipo_Cadastro.Unidade_Medida

            End Select
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro CodTab", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return -1
        End Try
        Return iCod
    End Function

    ''' <summary>
    ''' Deletes the row matching both the code and the trimmed description, and returns True only
    ''' when the delete command reports success. A wait window is shown during the work and is
    ''' closed in Finally on every exit. With bProduto set, codes still used by the product tables
    ''' are refused first.
    ''' </summary>
    Private Function DelTab() As Boolean
        Dim attente As New FrmShowAlert
        Dim oTable As New DataTable
        Dim bDel As Boolean = True
        Try
            attente.lblMSG.Text = "Aguarde..."
            attente.Show()
            attente.lblMSG.Refresh()
            attente.Refresh()

            If bProduto Then
                bDel = False
                ' Asks the catalog whether TB_PRODUTO_ESTOQUE and TB_PRODUTO_BASICO each have a
                ' COD_<sAuxTab> column, giving counts ESTOQUE and BASICO (0 or 1). It reuses the
                ' connection already on oSqlCMD, which F8 sets through SelTab before calling this.
                oSqlCMD.CommandText = "SELECT " & _
                                      "(SELECT COUNT(*) FROM SYS.COLUMNS " &
                                      "WHERE OBJECT_ID = ( " & _
                                      "SELECT OBJECT_ID FROM SYS.TABLES  WHERE NAME = 'TB_PRODUTO_ESTOQUE') " &
                                       "AND  NAME = 'COD_" & Me.sAuxTab & "') AS ESTOQUE," & _
                                      "(SELECT COUNT(*) FROM SYS.COLUMNS " &
                                      "WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  WHERE NAME = 'TB_PRODUTO_BASICO') " &
                                      "AND  NAME = 'COD_" & Me.sAuxTab & "') AS BASICO"

                If oADOSeven.GenericReadSql(oTable, oSqlCMD, "Tabelas", Nothing, True) = True AndAlso oTable.Rows.Count > 0 Then

                    ' BASICO wins when both tables have the column. When neither does, the text
                    ' stays the catalog query, whose first value ESTOQUE is 0, so the check below
                    ' passes and the delete goes ahead.
                    If oTable.Rows(0).Item("BASICO") > 0 Then
                        oSqlCMD.CommandText = " SELECT " & _
                                              "COUNT(*)  " &
                                              "FROM TB_PRODUTO_BASICO  " &
                                              "WHERE  COD_" & Me.sAuxTab & " = @CODIGO "
                    ElseIf oTable.Rows(0).Item("ESTOQUE") > 0 Then
                        oSqlCMD.CommandText = " SELECT " &
                                              "COUNT(*)  " &
                                              "FROM TB_PRODUTO_ESTOQUE  " &
                                              "WHERE  COD_" & Me.sAuxTab & " = @CODIGO "
                    End If
                    oSqlCMD.Parameters.Clear()
                    oSqlCMD.Parameters.AddWithValue("@CODIGO", Trim(Me.codigoTextBox.Text))
                    oTable = New DataTable
                    ' Item(0) is the number of rows using this code; any positive count blocks the
                    ' delete, and the function returns False.
                    If oADOSeven.GenericReadSql(oTable, oSqlCMD, "Campo", Nothing, True) = True AndAlso oTable.Rows.Count > 0 AndAlso oTable.Rows(0).Item(0) > 0 Then
                        Auxiliar.FechaShow(attente)
                        MessageBox.Show("Código " & Trim(Me.codigoTextBox.Text) & " Já Utilizado  e Não Pode Ser Deletado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        bDel = True
                    End If
                Else
                    ' If the catalog query fails or returns no rows, bDel stays False and the
                    ' function returns False without a message.
                    oSqlCMD.CommandText = String.Empty
                End If
            End If

            If bDel Then
                sSQL = "DELETE " & _
                        " FROM TB_" & Me.sAuxTab & " " &
                        "WHERE  COD_" & Me.sAuxTab & " = @CODIGO AND  " &
                        "DSC_" & Me.sAuxTab & " = @DSC"

                oSqlCMD.Parameters.Clear()

                With oSqlCMD.Parameters

                    ' PROMOCAO codes are sent as Decimal, so a non-numeric code throws and ends in
                    ' the Catch with False.
                    If Me.sAuxTab.ToUpper <> "PROMOCAO" Then
                        .AddWithValue("@CODIGO", Trim(Me.codigoTextBox.Text))
                    ElseIf Me.sAuxTab.ToUpper = "PROMOCAO" Then
                        .AddWithValue("@CODIGO", Decimal.Parse(Me.codigoTextBox.Text))
                    End If
                    .AddWithValue("@DSC", Trim(Me.descricaoTextBox.Text))
                End With
                oSqlCMD.CommandText = sSQL
                oSqlCMD.Connection = GenericCommand.GenericConnection
                If Me.oADOSeven.GenericExecSqlNonQuery(oSqlCMD, True, False, True, True) Then
                    Return True
                Else
                    MessageBox.Show("Não Foi Possivel Atualizar a Tabela.Entre em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If
            Return False
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro DelTab", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            Auxiliar.FechaShow(attente)
        End Try
    End Function

    ''' <summary>
    ''' Item order must match Tipo_Cadastro and the SelectedIndex values in Load. Items are
    ''' appended, so a second call would duplicate them; Load calls it once.
    ''' </summary>
    Private Sub Draw()
        With Me.tabelasComboBox
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Add("Contatos")
            .Items.Add("Documentos")
            .Items.Add("Grupos")
            .Items.Add("Promoções")
            .Items.Add("Setores")
            .Items.Add("Linha Produto")
            .Items.Add("Grupo Produto")
            .Items.Add("Endereço Produto")
            .Items.Add("Classificação")
            .Items.Add("Atributo 1")
            .Items.Add("Atributo 2")
            .Items.Add("Tipo Produto")
            .Items.Add("Unidade")
            .Items.Add("Unidade Medida")
        End With
    End Sub

    ''' <summary>
    ''' Loads every code and description of sAuxTab, shows them in the modal browse dialog, and
    ''' loads the chosen row for editing with the code locked. The column lists are filled only when
    ''' the read succeeds, so after a failed read the dialog receives empty lists.
    ''' </summary>
    Private Sub GetTable()
        Try
            Me.sSQL = String.Empty
            Me.oTable = New DataTable
            Me.Coluna = New List(Of String)
            Me.Campos = New List(Of String)

            Me.sSQL = "SELECT COD_" & Me.sAuxTab & ", DSC_" & Me.sAuxTab & " FROM TB_" & Me.sAuxTab
            oSqlCMD.CommandText = Me.sSQL
            oSqlCMD.Connection = GenericCommand.GenericConnection
            If Me.oADOSeven.GenericReadSql(oTable, oSqlCMD, Me.sAuxTab.ToUpper, Nothing, True) = True Then
                Me.Coluna.Add("Código")
                Me.Campos.Add("COD_" & Me.sAuxTab.ToUpper)

                Me.Coluna.Add("Descrição")
                Me.Campos.Add("DSC_" & Me.sAuxTab.ToUpper)
            End If
            Me.ObjBrowse._lCampos = Me.Campos
            Me.ObjBrowse._lColuna = Me.Coluna
            Me.ObjBrowse._dtTable = oTable

            ObjBrowse.ShowDialog()

            ' _iIndex indexes the rows of oTable; a negative value leaves the fields as they were,
            ' which after the combo's Enter handler means empty.
            If Me.ObjBrowse._iIndex >= 0 Then

                Me.codigoTextBox.Text = Me.oTable.Rows(Me.ObjBrowse._iIndex).Item("cod_" & Me.sAuxTab).ToString
                Me.descricaoTextBox.Text = Me.oTable.Rows(Me.ObjBrowse._iIndex).Item("dsc_" & Me.sAuxTab).ToString

                Me.ManagerControls(True)
                Me.codigoTextBox.Enabled = False
                Me.LerTabela()
            End If

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro GetTable", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the add-mode entry after checking that its key is free. On success it leaves add
    ''' mode, sets bSucesso and sDescricao, and closes the form; because LerTabela runs before
    ''' Close, FormClosing finds no edit and asks nothing.
    ''' </summary>
    Private Sub InsTab()
        Dim oTable As New DataTable
        Dim oBackUP As New Auxiliares.Data
        oADOSeven = New ADOSeven.GenericSql
        Try
            Me.sDescricao = String.Empty
            oSqlCMD.Parameters.Clear()
            oSqlCMD.Connection = GenericCommand.GenericConnection
            ' TIPO_CONTATO and PROMOCAO look the code up as a number turned back into text, so
            ' "007" is searched as "7", and a non-numeric code throws into the Catch. The insert
            ' below still stores the typed text.
            If Me.sAuxTab.ToUpper = "TIPO_CONTATO" OrElse Me.sAuxTab.ToUpper = "PROMOCAO" Then
                Me.sCmd = "SELECT *  FROM TB_" & Me.sAuxTab & " " & _
                    "WHERE cod_" & Me.sAuxTab & "= @CODIGO"
                oSqlCMD.Parameters.AddWithValue("@CODIGO", CStr(Decimal.Parse(codigoTextBox.Text)))
            ElseIf Me.sAuxTab.ToUpper = "ATRIBUTO_1" OrElse Me.sAuxTab.ToUpper = "ATRIBUTO_2" Then
                Me.sCmd = "SELECT *  FROM TB_" & Me.sAuxTab & " " & _
                    "WHERE cod_" & Me.sAuxTab & "= @CODIGO"
                oSqlCMD.Parameters.AddWithValue("@CODIGO", Me.codigoTextBox.Text)
            ElseIf Me.sAuxTab.ToUpper = "CLASSIFICACAO" Then
                Me.sCmd = "SELECT * FROM TB_" & Me.sAuxTab & " WHERE  " &
                    "cod_" & Me.sAuxTab & "= @CODIGO OR  " &
                    "DSC_" & Me.sAuxTab & "= @DSC"
                oSqlCMD.Parameters.AddWithValue("@CODIGO", Me.codigoTextBox.Text)
                oSqlCMD.Parameters.AddWithValue("@DSC", Me.descricaoTextBox.Text.Trim)
            ElseIf Me.sAuxTab.ToUpper = "UNIDADE_MEDIDA" Then
                Me.sCmd = "SELECT *  FROM TB_" & Me.sAuxTab & " " & _
                    "WHERE  DSC_" & Me.sAuxTab & "= @DSC"
                oSqlCMD.Parameters.AddWithValue("@DSC", Trim(Me.descricaoTextBox.Text))
            Else
                Me.sCmd = "SELECT *  FROM TB_" & Me.sAuxTab & " " & _
                    "WHERE cod_" & Me.sAuxTab & "= @CODIGO"
                oSqlCMD.Parameters.AddWithValue("@CODIGO", Me.codigoTextBox.Text)
            End If
            oSqlCMD.CommandText = Me.sCmd
            ' A failed read is treated like "no match", so the insert is still attempted.
            If Me.oADOSeven.GenericReadSql(oTable, oSqlCMD, "Cliente", Nothing, True) = False _
                OrElse oTable.Rows.Count = 0 Then
                oSqlCMD.Parameters.Clear()
                oSqlCMD.Connection = GenericCommand.GenericConnection
                If Me.sAuxTab.ToUpper = "UNIDADE_MEDIDA" Then
                    ' Finds on the server the lowest positive integer not yet used as a code, as
                    ' text: with codes "1", "2" and "4" present, @ICOD tries 1 and 2, finds 3
                    ' free, and @SAUX becomes "3". The same batch then inserts @SAUX, so the
                    ' lookup and the insert run in one command.
                    Me.sCmd = "  DECLARE @ICOD INT, @SAUX VARCHAR(3) " & vbCrLf &
                              "  SELECT @ICOD = 1, @SAUX = ''  " & vbCrLf &
                              "  WHILE @SAUX = '' " & vbCrLf &
                              "  BEGIN" & vbCrLf &
                              "     IF NOT EXISTS (SELECT COD_UNIDADE_MEDIDA FROM TB_UNIDADE_MEDIDA WHERE COD_UNIDADE_MEDIDA = CONVERT(VARCHAR,@ICOD)) " & vbCrLf &
                              "     BEGIN" & vbCrLf &
                              "        SELECT @SAUX = CONVERT(VARCHAR,@ICOD) " & vbCrLf &
                              "     END" & vbCrLf &
                              "  ELSE" & vbCrLf &
                              "     BEGIN" & vbCrLf &
                              "     IF @ICOD > 999" & vbCrLf &
                              "        BEGIN" & vbCrLf &
                              "           SELECT @SAUX = '999' " & vbCrLf &
                              "        END" & vbCrLf &
                              "     SELECT @ICOD = @ICOD + 1 " & vbCrLf &
                              "     END" & vbCrLf &
                              "END" & vbCrLf
                    Me.sCmd += "INSERT INTO TB_UNIDADE_MEDIDA (COD_UNIDADE_MEDIDA, " &
                                 " DSC_UNIDADE_MEDIDA, " &
                                 " DTA_ULT_ALTERACAO) " &
                         " Values ( @SAUX, @DSC, " &
                                  " GETDATE())"
                    oSqlCMD.Parameters.AddWithValue("@DSC", Trim(Me.descricaoTextBox.Text))
                Else
                    Me.sCmd = "INSERT INTO TB_" & Me.sAuxTab & " (cod_" & Me.sAuxTab & ", " &
                                 " DSC_" & Me.sAuxTab & ", " &
                                 " DTA_ULT_ALTERACAO) " &
                         " Values ( " &
                                 " @CODIGO, " &
                                 " @DSC, " &
                                 " GETDATE())"
                    oSqlCMD.Parameters.AddWithValue("@CODIGO", Me.codigoTextBox.Text)
                    oSqlCMD.Parameters.AddWithValue("@DSC", Me.descricaoTextBox.Text)
                End If

                oSqlCMD.CommandText = sCmd
                If oADOSeven.GenericExecSqlNonQuery(oSqlCMD, False, False, True, True) Then
                    Me.bAuxCad = False
                    Me.codigoTextBox.Enabled = False
                    Me.LerTabela()
                    Me.bSucesso = True
                    Me.sDescricao = Trim(Me.descricaoTextBox.Text)
                    Me.Close()
                Else
                    MessageBox.Show(Me, "Não Foi Possível Cadastrar " & Me.sAuxTab & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, "Código Já Está Sendo Utilizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsTab " & Me.sAuxTab, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Records the loaded or written state; it runs after each load, insert, update and successful
    ''' delete, so later comparisons start clean.
    ''' </summary>
    Private Sub LerTabela()
        Me.sTabela = Me.codigoTextBox.Text + Me.descricaoTextBox.Text + Me.sAuxTab

    End Sub

    ''' <summary>
    ''' Captures the screen just before a comparison with sTabela; because sAuxTab is part of both
    ''' strings, a change of table alone also counts as a difference.
    ''' </summary>
    Private Sub LerTela()
        Me.sTela = Me.codigoTextBox.Text + Me.descricaoTextBox.Text + Me.sAuxTab
    End Sub

    ''' <summary>
    ''' Enables or disables both fields and F3, F4, F8 and F12 together; F9 is not touched, so
    ''' closing stays available.
    ''' </summary>
    Private Sub ManagerControls(Value As Boolean)
        codigoTextBox.Enabled = Value
        descricaoTextBox.Enabled = Value
        F3Button.Enabled = Value
        f4Button.Enabled = Value
        f8Button.Enabled = Value
        f12Button.Enabled = Value
    End Sub

    ''' <summary>
    ''' Reports whether the current code is referenced elsewhere, choosing the referencing table
    ''' through CodTab; F8 refuses the delete when it returns True. A failed read or an exception
    ''' returns False.
    ''' </summary>
    Private Function SelTab() As Boolean
        Dim oDTable As New DataSet
        Try
            Dim bRetorno As Boolean = False
            Select Case CodTab()
                Case Tipo_Cadastro.Atributo_1
                    sCmd = " SELECT " &
                               " COD_ATRIBUTO_1 " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_ATRIBUTO_1 = @CODIGO"
                Case Tipo_Cadastro.Atributo_2
                    sCmd = " SELECT " &
                               " COD_ATRIBUTO_2 " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_ATRIBUTO_2 = @CODIGO"
                Case Tipo_Cadastro.Classificação
                    sCmd = " SELECT " &
                               " COD_CLASSIFICACAO " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_CLASSIFICACAO = @CODIGO"
                Case Tipo_Cadastro.Endereço_Produto
                    sCmd = " SELECT " &
                               " COD_ENDERECO_PRODUTO " &
                           " FROM TB_PRODUTO_ESTOQUE " &
                           " WHERE " &
                               " COD_ENDERECO_PRODUTO = @CODIGO"
                Case Tipo_Cadastro.Grupo
                    sCmd = " SELECT " &
                               " COD_GRUPO " &
                           " FROM TB_CLIENTE " &
                           " WHERE " &
                               " COD_GRUPO = @CODIGO" & vbCrLf & _
                           " SELECT " &
                               " COD_GRUPO " &
                           " FROM TB_CONSUMIDOR_PRINC " &
                           " WHERE " &
                               " COD_GRUPO = @CODIGO"
                Case Tipo_Cadastro.Grupo_Produto
                    sCmd = " SELECT " &
                              " COD_GRUPO_PRODUTO " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_GRUPO_PRODUTO = @CODIGO"
                Case Tipo_Cadastro.Linha_Produto
                    sCmd = " SELECT " &
                               " COD_LINHA_PRODUTO " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_LINHA_PRODUTO = @CODIGO"
                Case Tipo_Cadastro.Promoção
                    sCmd = " SELECT " &
                               " COD_PROMOCAO " &
                           " FROM TB_CLIENTE " &
                           " WHERE " &
                               " COD_PROMOCAO = @CODIGO"
                Case Tipo_Cadastro.Setor
                    sCmd = " SELECT " &
                               " COD_SETOR " &
                           " FROM TB_CLIENTE " &
                           " WHERE " &
                               " COD_SETOR = @CODIGO" & vbCrLf & _
                           " SELECT " &
                               " COD_SETOR " &
                           " FROM TB_CONSUMIDOR_PRINC " &
                           " WHERE " &
                               " COD_SETOR = @CODIGO"
                Case Tipo_Cadastro.Tipo_Contato
                    sCmd = " SELECT " &
                               " COD_TIPO_CONTATO " &
                           " FROM TB_CLIENTE " &
                           " WHERE " &
                               " COD_TIPO_CONTATO = @CODIGO"
                Case Tipo_Cadastro.Tipo_Documento
                    sCmd = " SELECT " &
                               " COD_TIPO_DOCUMENTO " &
                           " FROM TB_CLIENTE " &
                           " WHERE " &
                               " COD_TIPO_DOCUMENTO = @CODIGO"
                Case Tipo_Cadastro.Tipo_Produto
                    sCmd = " SELECT " &
                               " COD_TIPO_PRODUTO " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_TIPO_PRODUTO = @CODIGO"
                Case Tipo_Cadastro.Unidade
                    sCmd = " SELECT " &
                               " COD_UNIDADE " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_UNIDADE = @CODIGO"
                Case Tipo_Cadastro.Unidade_Medida
                    sCmd = " SELECT " &
                               " COD_UNIDADE_MEDIDA " &
                           " FROM TB_PRODUTO_BASICO " &
                           " WHERE " &
                               " COD_UNIDADE_MEDIDA = @CODIGO"
            End Select
            oSqlCMD.Parameters.Clear()
            oSqlCMD.Parameters.AddWithValue("@CODIGO", Trim(Me.codigoTextBox.Text))
            oSqlCMD.Connection = GenericCommand.GenericConnection
            oSqlCMD.CommandText = Me.sCmd
            ' oDTable is a DataSet so that the GRUPO and SETOR batches, which hold two SELECTs,
            ' yield one table per SELECT; a row in any of them counts as used.
            If Me.oADOSeven.GenericReadSql(oDTable, oSqlCMD, "Clientes", Nothing, True) = True Then
                If oDTable.Tables.Count > 0 Then
                    For i As Integer = 0 To oDTable.Tables.Count - 1
                        If oDTable.Tables(i).Rows.Count > 0 Then
                            bRetorno = True
                            Exit For
                        End If
                    Next
                End If
            End If
            Return bRetorno
        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro SelTab " & Me.sAuxTab, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs on Enter in the combo. With no pending edit it browses the chosen table, in add mode it
    ''' first asks to drop the entry, and with a pending edit outside add mode it saves through F12
    ''' instead of browsing. Only Grupos, Setores and Promoções open a browse; other items only
    ''' refresh the snapshot.
    ''' </summary>
    Private Sub ShowTables()
        Dim sTabTmp As New String(String.Empty)
        Dim sTabAlter As New String(String.Empty)
        Dim sTabLabel As New String(String.Empty)

        Try

            ' sTela is not refreshed here, so the comparison uses the value from the last LerTela
            ' call, such as the one in the combo's SelectedIndexChanged.
            If bAuxCad = False AndAlso sTabela = sTela Then
                ' Items are compared upper-cased, so "Promoções" must match "PROMOÇÕES" with its
                ' accents.
                Select Case UCase(tabelasComboBox.SelectedItem)
                    Case "GRUPOS"
                        sAuxTab = "Grupo"
                        Me.GetTable()
                    Case "SETORES"
                        sAuxTab = "Setor"
                        Me.GetTable()
                    Case "PROMOÇÕES"
                        Me.sAuxTab = "Promocao"
                        Me.GetTable()
                End Select
            ElseIf bAuxCad = True Then
                ' Answering Yes leaves add mode and opens the browse. No keeps the typed entry.
                If MessageBox.Show(" Confirma Deleção de  Cadastro ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    bAuxCad = False
                    Select Case UCase(tabelasComboBox.SelectedItem)
                        Case "GRUPOS"
                            sAuxTab = "Grupo"
                            Me.GetTable()
                        Case "SETORES"
                            sAuxTab = "Setor"
                            Me.GetTable()
                        Case "PROMOÇÕES"
                            Me.sAuxTab = "Promocao"
                            Me.GetTable()
                    End Select
                Else
                    Exit Sub
                End If
            Else
                ' No browse opens in this branch; the save runs instead.
                Me.F12Button_Click(New Object, New EventArgs())
            End If

            ' The final snapshot is taken after the fields were cleared by the Enter handler or
            ' filled by GetTable.
            Me.LerTabela()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ShowTables", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Switching items with unsaved edits offers to save them first. sAuxTab still names the
    ''' previous table at this point, since only ShowTables and Load change it, so AtuaTab writes to
    ''' the table the edits came from. An empty sTabela skips the prompt.
    ''' </summary>
    Private Sub tabelasComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabelasComboBox.SelectedIndexChanged
        LerTela()
        If sTela = sTabela Then
            Me.LerTabela()
        Else
            If sTabela <> String.Empty Then
                If MessageBox.Show(" Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Me.AtuaTab()
                End If
                Me.LerTabela()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps function keys to the buttons by key code, so each key passes through the same Enabled
    ''' guard as a click. F5 to F7 are matched but do nothing, and exceptions are ignored.
    ''' </summary>
    Private Sub AlterForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try

            Select Case e.KeyValue

                Case 114 ' F3
                    Me.F3Button_Click(sender, New EventArgs())
                Case 115 ' F4
                    Me.F4Button_Click(sender, New EventArgs())
                Case 119 ' F8
                    Me.F8Button_Click(sender, New EventArgs())
                Case 120 ' F9
                    Me.F9Button_Click(sender, New EventArgs())
                Case 123 ' F12
                    Me.F12Button_Click(sender, New EventArgs())

                Case 116 ' F5


                Case 117 ' F6

                Case 118 ' F7
            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Upper-cases each character typed while the form receives key presses, so codes and
    ''' descriptions are entered in capitals.
    ''' </summary>
    Private Sub AlterForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub

    Private Sub CodigoTextbox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles codigoTextBox.KeyPress
        Dim bExpressao As Boolean = True

        Try
            ' Setting KeyChar to Char.MinValue discards the key. Contact types refuse letters, and
            ' promotions accept only digits and control keys such as Backspace.
            If Me.sCad = "TIPO_CONTATO" Then
                ' sCad is compared as Load upper-cased it, so these filters act only when the form
                ' was opened for a fixed table.
                Dim bLetra As Boolean = Char.IsLetter(e.KeyChar)
                If bLetra = bExpressao Then
                    e.KeyChar = Char.MinValue
                End If
            ElseIf Me.sCad = "PROMOCAO" Then
                If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                    e.KeyChar = Char.MinValue
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter (key code 13) moves focus from the code to the description.
    ''' </summary>
    Private Sub CodigoTextbox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles codigoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13
                    Me.descricaoTextBox.Select()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to the description, as in the code box.
    ''' </summary>
    Private Sub CfopMaskedTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Select Case e.KeyValue
                Case 13
                    Me.descricaoTextBox.Select()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter goes back to the code only while it is editable; for a loaded row the code is locked,
    ''' so focus stays on the description.
    ''' </summary>
    Private Sub DescricaoTextBox_Keydown(sender As Object, e As KeyEventArgs) Handles descricaoTextBox.KeyDown
        If e.KeyValue = 13 AndAlso Me.codigoTextBox.Enabled = True Then
            codigoTextBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter clears both fields and disables the description before ShowTables, so a browse starts
    ''' from an empty screen; GetTable re-enables editing when a row is picked.
    ''' </summary>
    Private Sub tabelasComboBox_keydown(sender As Object, e As KeyEventArgs) Handles tabelasComboBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13
                    Me.codigoTextBox.Text = String.Empty
                    Me.descricaoTextBox.Text = String.Empty
                    Me.descricaoTextBox.Enabled = False
                    Me.ShowTables()
            End Select
        Catch ex As Exception

        End Try
    End Sub

End Class
