' Maintains code and description pairs in four lookup tables (groups, promotions, sectors,
' document types) from one form. The user picks a table in the combo and presses Enter: ShowTables
' reads the whole table, lists it in a BrowseTable grid through DrawGrid, and FillFields loads the
' row held in the shared oGridRow field for editing. F4 opens the code box for a new entry. F12
' runs Confirmar, which inserts or updates depending on whether the code box is enabled, and then
' resets the form as F8 does. GetSelectTable maps the combo text to the table and column names
' that CheckDup and Confirmar use.
Imports Auxiliares.Publicas

Public Class AlterForm

    ''' <summary>
    ''' These four texts are both the combo items added in Draw and the keys matched in
    ''' GetSelectTable and GetModeTable, so changing one changes all three.
    ''' </summary>
    Private Const Grupo As String = "Grupos"
    Private Const Promocao As String = "Promoções"
    Private Const Setor As String = "Setores"
    Private Const TipoDocumento As String = "Tipo Documento"

    Public sUser As String

    Private cDBMode As Char
    Private oADOSeven As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Row handed to ShowBrowse in GetModeTable and read by FillFields; nothing in this form clears
    ''' it, so it keeps its last value between browses.
    ''' </summary>
    Private oGridRow As DataGridViewRow
    Private oFuncao As New TorneRia.SFuncoes

    ''' <summary>
    ''' Routes function keys to the matching button handlers; F10 and F11 are matched but do
    ''' nothing.
    ''' </summary>
    Private Sub AlterForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyData
                Case Keys.F4
                    f4Button_Click(f4Button, New System.EventArgs)
                Case Keys.F8
                    f8Button_Click(f8Button, New System.EventArgs)
                Case Keys.F9
                    f9Button_Click(f9Button, New System.EventArgs)
                Case Keys.F12
                    f12Button_Click(f12Button, New System.EventArgs)
                Case Keys.F10
                Case Keys.F11
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlterForm_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the form to its starting state: combo and F9 active, code and description cleared
    ''' and locked, and F4, F8 and F12 disabled.
    ''' </summary>
    Private Sub CancelarOperacao()
        Try
            With Me
                .tabelasComboBox.Enabled = True
                .tabelasComboBox.Focus()

                .codigoTextBox.Text = String.Empty
                .codigoTextBox.Enabled = False

                .descricaoTextBox.Text = String.Empty
                .descricaoTextBox.Enabled = False

                .f4Button.Enabled = False
                .f8Button.Enabled = False
                .f9Button.Enabled = True
                .f12Button.Enabled = False

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Cancela_Operacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks the code up in the selected table and returns True when GenericReadSql reports False,
    ''' which Confirmar takes as leave to insert. If an exception is caught, the function returns
    ''' the Boolean default False, and Confirmar then reports the code as already registered.
    ''' </summary>
    Private Function CheckDup(SToBeChecked As String) As Boolean
        Dim sSQL As String = String.Empty
        Dim sTable As String = String.Empty
        Dim sField1 As String = String.Empty
        Dim sField2 As String = String.Empty
        Dim oCommand As New Conexao.GenericCommand
        Dim oTable As New DataTable
        Dim Comm As New Conexao.GenericCommand

        Try
            ' The table and column names are joined into the SQL text and come only from the fixed
            ' mapping in GetSelectTable, while the user's code goes in as the @codTable parameter.
            GetSelectTable(sTable, sField1, sField2)
            sSQL = "SELECT " + sField1 + " FROM " + sTable + " WHERE " + sField1 + "=@codTable"
            Comm.CommandText = sSQL
            Comm.Connection = Conexao.GenericCommand.GenericConnection
            Comm.Parameters.AddWithValue("@codTable", SToBeChecked)

            If Me.oADOSeven.GenericReadSql(oTable, Comm, "CHECK") Then
                CheckDup = False
            Else
                CheckDup = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CheckDup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Fills the three ByRef outputs from the combo text, for example "Setores" gives TB_SETOR,
    ''' COD_SETOR and DSC_SETOR. If nothing matches, the callers' empty strings are left unchanged.
    ''' </summary>
    Private Sub GetSelectTable(ByRef sTable As String, ByRef sField1 As String, ByRef sField2 As String)
        Try
            Select Case Me.tabelasComboBox.SelectedItem
                Case Grupo
                    sTable = "TB_GRUPO"
                    sField1 = "COD_GRUPO"
                    sField2 = "DSC_GRUPO"
                Case Promocao
                    sTable = "TB_PROMOCAO"
                    sField1 = "COD_PROMOCAO"
                    sField2 = "DSC_PROMOCAO"
                Case Setor
                    sTable = "TB_SETOR"
                    sField1 = "COD_SETOR"
                    sField2 = "DSC_SETOR"
                Case TipoDocumento
                    sTable = "TB_TIPO_DOCUMENTO"
                    sField1 = "COD_TIPO_DOCUMENTO"
                    sField2 = "DSC_TIPO_DOCUMENTO"
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GetSelecTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Whether the code box is enabled picks the operation: F4 enables it for a new record, and
    ''' FillFields disables it after a row is browsed.
    ''' </summary>
    Private Sub Confirmar()
        Dim sSQL As String = String.Empty
        Dim sTable As String = String.Empty
        Dim sField1 As String = String.Empty
        Dim sField2 As String = String.Empty
        Dim oCommand As New Conexao.GenericCommand

        Try
            GetSelectTable(sTable, sField1, sField2)
            If Me.codigoTextBox.Enabled Then
                ' With "Grupos" and code "A1", this builds: Insert Into TB_GRUPO (COD_GRUPO,
                ' DSC_GRUPO) Values ( @codTable, @dscTable ).
                If CheckDup(Me.codigoTextBox.Text.Trim) Then
                    sSQL = "Insert Into " + sTable + " (" + sField1 + ", " + sField2 + ") Values ( @codTable, @dscTable )"
                Else
                    ' The empty sSQL skips execution, but f12Button_Click still calls the F8 reset
                    ' afterwards, so the typed values are cleared.
                    MessageBox.Show("Código já Cadastrado Para Este Tipo de Tabela !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    sSQL = String.Empty
                    Me.codigoTextBox.Focus()
                End If
            Else
                ' Edit path: only the description changes, and the row is found by the code loaded
                ' from the browse.
                sSQL = "UPDATE " + sTable + " SET " + sField2 + "=@dscTable WHERE " + sField1 + "=@codTable"
            End If

            If sSQL <> String.Empty Then
                oCommand.Parameters.Clear()
                oCommand.CommandText = sSQL

                oCommand.Parameters.AddWithValue("@codTable", Me.codigoTextBox.Text.Trim)
                oCommand.Parameters.AddWithValue("@dscTable", Me.descricaoTextBox.Text.Trim)
                oCommand.Connection = Conexao.GenericCommand.GenericConnection

                Me.oADOSeven.GenericExecSqlNonQuery(oCommand, True, False, True, True)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Confirmar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The code is limited to 2 upper-case characters and the description to 40. DropDownList
    ''' allows only the four listed tables, and index 0 starts on "Grupos".
    ''' </summary>
    Private Sub Draw()
        Try
            With Me
                .codigoTextBox.MaxLength = 2
                .codigoTextBox.CharacterCasing = CharacterCasing.Upper
                .descricaoTextBox.MaxLength = 40
                .descricaoTextBox.CharacterCasing = CharacterCasing.Upper

                With .tabelasComboBox
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .Items.Add(Grupo)
                    .Items.Add(Promocao)
                    .Items.Add(Setor)
                    .Items.Add(TipoDocumento)
                    .SelectedIndex = 0
                End With

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Draw", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'DrawGrid - Coloca a pesquisa no grid

    Private Sub DrawGrid(ByRef oGrid As DataGridView, oTable As DataTable, Coluna As List(Of String), Campos As List(Of String))
        Dim lx As Integer
        Dim i As Integer
        Dim Coluna_aux As String
        Dim sCampo As String

        Try
            With oGrid
                .AllowUserToAddRows = False 'Não permite que usuário adicione Registro
                .AllowUserToDeleteRows = False ' Não permite que o usuário delete linhas 
                .AllowUserToResizeColumns = False ' Não permite que o usuário mude o tamanho da coluna
                .AllowUserToResizeRows = False ' Não permite que usuário mude o tamanho da linha
                .Columns.Clear()
                .Font = New Font("Arial", 12, FontStyle.Bold)
                .ReadOnly = True
                .RowHeadersVisible = False
                .Rows.Clear()
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect 'Permite que o grid retorne a linha inteira se a celula for clicada

                ' Str puts a leading space before positive numbers, so the columns are named
                ' "coluna 1", "coluna 2" and so on. The same expression is used when filling
                ' cells, so the names match.
                i = 1
                For Each Coluna_aux In Coluna
                    .Columns.Add("coluna" + Str(i), objSTR.RetString(Coluna_aux, ";", 1))
                    ' "Código;70" gives header "Código" with width 70. An entry with nothing after
                    ' the ';' falls back to width 20.
                    .Columns("coluna" + Str(i)).Width = IIf(objSTR.RetString(Coluna_aux, ";", 2) <> String.Empty, Val(objSTR.RetString(Coluna_aux, ";", 2)), 20)
                    i = i + 1
                Next

                ' Adds one blank row per DataTable row in a single call. The framework rejects a
                ' count below one, so an empty result goes to the catch below.
                .Rows.Add(oTable.Rows.Count)
                For lx = 0 To oTable.Rows.Count - 1
                    i = 1
                    For Each sCampo In Campos
                        ' IIf evaluates both branches. Val returns 0 for non-numeric text, so the
                        ' Convert branch does not throw. When TestNumero accepts a value, it is
                        ' stored as Integer, unless it starts with "0", so "05" stays as text.
                        .Rows(lx).Cells("coluna" + Str(i)).Value = IIf(objAUX.TestNumero(oTable.Rows(lx).Item(sCampo)) AndAlso Not Convert.ToString(oTable.Rows(lx).Item(sCampo)).StartsWith("0"), Convert.ToInt32(Val(oTable.Rows(lx).Item(sCampo))), oTable.Rows(lx).Item(sCampo))
                        i = i + 1
                    Next
                Next
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DrawGeid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Starts a new entry: the code box is opened, which sends Confirmar down the insert path. F12
    ''' saves and F8 cancels.
    ''' </summary>
    Private Sub f4Button_Click(sender As Object, e As EventArgs) Handles f4Button.Click
        Try
            With Me
                .codigoTextBox.Enabled = True
                .codigoTextBox.Focus()

                .descricaoTextBox.Enabled = True

                .f4Button.Enabled = False
                .f8Button.Enabled = True
                .f9Button.Enabled = False
                .f12Button.Enabled = True
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub f8Button_Click(sender As Object, e As EventArgs) Handles f8Button.Click
        Try
            CancelarOperacao()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Clcik", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub f9Button_Click(sender As Object, e As EventArgs) Handles f9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' ManagerControls(True) enables everything first. With a row, cell 0 is the code and cell 1
    ''' the description, as GetModeTable orders them. With no row, description and F12 are disabled,
    ''' leaving F4 and F8. In both cases the code box and the combo are locked afterwards. Mode is
    ''' not read.
    ''' </summary>
    Private Sub FillFields(oRow As DataGridViewRow, Mode As String)
        Try
            Me.ManagerControls(True)
            If oRow IsNot Nothing Then
                With Me
                    .codigoTextBox.Text = oRow.Cells(0).Value
                    .descricaoTextBox.Text = oRow.Cells(1).Value
                End With
            Else
                Me.descricaoTextBox.Enabled = False
                Me.f12Button.Enabled = False
            End If

            With Me
                .codigoTextBox.Enabled = False
                .tabelasComboBox.Enabled = False
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FillFields", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Draw must run before ManagerControls(False), so the user starts with only the combo and F9
    ''' active.
    ''' </summary>
    Private Sub AlterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Draw()
            ManagerControls(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlterForm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each branch reads the whole table sorted by description and, only when GenericReadSql
    ''' returns True, shows a two-column browse: Código at 70 wide and Descrição at 240. Otherwise
    ''' no browse is shown and oGridRow keeps its earlier value. auxString is not read.
    ''' </summary>
    Private Sub GetModeTable(auxString As String, Mode As String)
        Dim xSQL As String
        Dim oCommand As New Conexao.GenericCommand
        Dim oTable As New DataTable
        Dim campos As New List(Of String)
        Dim Colunas As New List(Of String)
        Dim oBrowseTable As New BrowseTable

        Try

            Select Case Mode
                Case Grupo
                    xSQL = "SELECT *FROM TB_GRUPO ORDER BY DSC_GRUPO"
                    oCommand.CommandText = xSQL
                    oCommand.Connection = Conexao.GenericCommand.GenericConnection
                    oTable.Clear()
                    If Me.oADOSeven.GenericReadSql(oTable, oCommand, "GRUPO") Then
                        campos.Add("Código;70")
                        Colunas.Add("COD_GRUPO")
                        campos.Add("Descrição;240")
                        Colunas.Add("DSC_GRUPO")
                        DrawGrid(oBrowseTable.DataGrid, oTable, campos, Colunas)
                        oBrowseTable.ShowBrowse(oGridRow)
                    End If
                Case Promocao
                    xSQL = "SELECT *FROM TB_PROMOCAO ORDER BY DSC_PROMOCAO"
                    oCommand.CommandText = xSQL
                    oCommand.Connection = Conexao.GenericCommand.GenericConnection
                    oTable.Clear()
                    If Me.oADOSeven.GenericReadSql(oTable, oCommand, "PROMOCAO") Then
                        campos.Add("Código;70")
                        Colunas.Add("COD_PROMOCAO")
                        campos.Add("Descrição;240")
                        Colunas.Add("DSC_PROMOCAO")
                        DrawGrid(oBrowseTable.DataGrid, oTable, campos, Colunas)
                        oBrowseTable.ShowBrowse(oGridRow)
                    End If
                Case Setor
                    xSQL = "SELECT *FROM TB_SETOR ORDER BY DSC_SETOR"
                    oCommand.CommandText = xSQL
                    oCommand.Connection = Conexao.GenericCommand.GenericConnection
                    oTable.Clear()
                    If Me.oADOSeven.GenericReadSql(oTable, oCommand, "SETOR") Then
                        campos.Add("Código;70")
                        Colunas.Add("COD_SETOR")
                        campos.Add("Descrição;240")
                        Colunas.Add("DSC_SETOR")
                        DrawGrid(oBrowseTable.DataGrid, oTable, campos, Colunas)
                        oBrowseTable.ShowBrowse(oGridRow)
                    End If
                Case TipoDocumento
                    xSQL = "SELECT *FROM TB_TIPO_DOCUMENTO ORDER BY DSC_TIPO_DOCUMENTO"
                    oCommand.CommandText = xSQL
                    oCommand.Connection = Conexao.GenericCommand.GenericConnection
                    oTable.Clear()
                    If Me.oADOSeven.GenericReadSql(oTable, oCommand, "DOCUMENTO") Then
                        campos.Add("Código;70")
                        Colunas.Add("COD_TIPO_DOCUMENTO")
                        campos.Add("Descrição;240")
                        Colunas.Add("DSC_TIPO_DOCUMENTO")
                        DrawGrid(oBrowseTable.DataGrid, oTable, campos, Colunas)
                        oBrowseTable.ShowBrowse(oGridRow)
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GetModeTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the entry controls and the F4, F8 and F12 buttons together; the combo and F9 are not
    ''' affected.
    ''' </summary>
    Private Sub ManagerControls(Value As Boolean)
        Try
            With Me
                .codigoTextBox.Enabled = Value
                .descricaoTextBox.Enabled = Value

                .f4Button.Enabled = Value
                .f8Button.Enabled = Value
                .f12Button.Enabled = Value
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ManagerControls", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the browse first so that oGridRow is set before FillFields reads it.
    ''' </summary>
    Private Sub ShowTables()
        Dim sAuxString As String = String.Empty
        Dim sMode As String = String.Empty

        Try
            sAuxString = String.Empty
            sMode = Me.tabelasComboBox.SelectedItem
            GetModeTable(sAuxString, sMode)
            FillFields(Me.oGridRow, sMode)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ShowTables", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tabelasComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles tabelasComboBox.KeyDown
        Try

            If e.KeyData = Keys.Enter Then
                ShowTables()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TabelasCombox", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Resets through the F8 handler after every Confirmar, whether it saved, reported a duplicate
    ''' or hit an error.
    ''' </summary>
    Private Sub f12Button_Click(sender As Object, e As EventArgs) Handles f12Button.Click
        Try

            Confirmar()
            f8Button_Click(Me.f8Button, New EventArgs)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub codigoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles codigoTextBox.KeyDown
        If e.KeyData = Keys.Enter Then
            Me.descricaoTextBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to F12 when saving is allowed, otherwise to F9.
    ''' </summary>
    Private Sub descricaoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles descricaoTextBox.KeyDown
        If e.KeyData = Keys.Enter Then
            If Me.f12Button.Enabled Then
                Me.f12Button.Focus()
            Else
                If Me.f9Button.Enabled Then
                    Me.f9Button.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing the form is the only thing F9 does.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
