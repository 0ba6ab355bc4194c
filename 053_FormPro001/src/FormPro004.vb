' A Windows form that manages which supplier is linked to one product in the current store, and
' whether that link is active ("A") or excluded ("E"). On load it reads the first active link for
' sCodPro. The user can pick another supplier through a search dialog (F3), or by typing a code or
' name after F4 and pressing Enter, and can save the typed supplier with F12. Every query shares
' the single command oSqlCmd, whose text and parameters are replaced before each call, so calls
' run one after another. drFabricante holds the current supplier row, and Preencher turns it into
' the text box, the status label and the enabled state of the Ativa and Excluir buttons.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Public Class FormPro004
    ''' <summary>
    ''' Product code used as a filter by every query here. It must be set before the form loads,
    ''' because Load queries by it at once.
    ''' </summary>
    Public sCodPro As String = New String(String.Empty)
    ''' <summary>
    ''' Shared command for all SQL in the form. Load attaches its connection, and each operation
    ''' clears its parameters and rebuilds them.
    ''' </summary>
    Dim oSqlCmd As New GenericCommand
    Dim oAdoSeven As New GenericSql
    ''' <summary>
    ''' Current supplier row, or Nothing when no supplier is selected. The code reads its
    ''' COD_FABRICANTE, dsc_fantasia and status_profab columns.
    ''' </summary>
    Dim drFabricante As System.Data.DataRow = Nothing
    Dim oMsg As New FrmShowAlert
    ''' <summary>
    ''' Sets the current link to status "A". The button is disabled before the update so that a
    ''' second click cannot run it again. On success the label and the in-memory row are changed
    ''' directly instead of reloading.
    ''' </summary>
    Private Sub AtivaButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AtivaButton.Click
        Try
            If Me.AtivaButton.Enabled Then
                If Me.drFabricante IsNot Nothing Then
                    Me.AtivaButton.Enabled = False
                    oSqlCmd.CommandText = Almevik.StringConexao.StringProdFornecStatus
                    With oSqlCmd.Parameters
                        .Clear()
                        .AddWithValue("@STATUSPROFAB", "A")
                        .AddWithValue("@CODPRODUTO", Me.sCodPro)
                        .AddWithValue("@CODFABRICANTE", Me.drFabricante("COD_FABRICANTE"))
                        .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                        ' The change date comes from the company row's DTA_FATURAMENTO field, not
                        ' from the clock.
                        .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                    End With
                    If Not oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True) Then
                        ' On failure the button pair goes back to a state in which activating can
                        ' be tried again.
                        Me.AtivaButton.Enabled = True
                        Me.ExcluirButton.Enabled = False
                    Else
                        Me.AtivaButton.Enabled = False
                        Me.ExcluirButton.Enabled = True
                        Me.StatusLabel.Text = "ATIVO"
                        Me.drFabricante.Item("STATUS_PROFAB") = "A"
                    End If
                End If
            End If
        Catch ex As Exception
            Me.AtivaButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro AtivarButton_click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of AtivaButton_Click with status "E". After success it reloads the active links, so
    ''' the row on screen can change.
    ''' </summary>
    Private Sub ExcluirButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcluirButton.Click
        Try
            If ExcluirButton.Enabled Then
                If Me.drFabricante IsNot Nothing Then
                    Me.ExcluirButton.Enabled = False
                    oSqlCmd.CommandText = Almevik.StringConexao.StringProdFornecStatus
                    With oSqlCmd.Parameters
                        .Clear()
                        .AddWithValue("@STATUSPROFAB", "E")
                        .AddWithValue("@CODPRODUTO", Me.sCodPro)
                        .AddWithValue("@CODFABRICANTE", Me.drFabricante("COD_FABRICANTE"))
                        .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                        .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                    End With
                    If Not oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True) Then
                        Me.ExcluirButton.Enabled = True
                        Me.AtivaButton.Enabled = False
                    Else
                        Me.AtivaButton.Enabled = True
                        Me.ExcluirButton.Enabled = False
                        Me.StatusLabel.Text = "EXCLUIR"
                        Me.drFabricante.Item("STATUS_PROFAB") = "E"
                        ' Preencher(True) looks only for active links. If another active link
                        ' exists it replaces drFabricante. If the read fails, the screen is
                        ' cleared. If the read succeeds with no rows, the excluded row stays on
                        ' screen and is shown as "EXCLUIDO".
                        Preencher(True)
                    End If
                End If
            End If
        Catch ex As Exception
            Me.ExcluirButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro ExcluirButton_click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the search dialog in mode "B" for this product. The row it returns is shown without
    ''' another query. A supplier picked here does not set bF4, so F12 will not insert it.
    ''' </summary>
    Private Sub F3Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F3Button.Click
        Dim oSl11 As New Almevik.Formsl001
        Try
            If Me.F3Button.Enabled Then
                F3Button.Select()
                Me.F3Button.Enabled = False
                oSl11.cOpcao = "B"c
                oSl11.sCodProduto = Me.sCodPro
                oSl11.ShowDialog()
                ' bSair set by the dialog means the user left without choosing, so the current row
                ' is kept.
                If Not oSl11.bSair Then
                    Me.drFabricante = oSl11.drPesquisa
                    Me.Preencher(False)
                End If
                Me.F3Button.Enabled = True
            End If
        Catch ex As Exception
            Me.F3Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F3Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' The dialog is disposed on every path, including after an error.
            oSl11.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' True while the form is in entry mode for a new supplier, from F4 until F12 succeeds or F9
    ''' runs. Enter-key searches and F12 inserts only act while it is set.
    ''' </summary>
    Dim bF4 As Boolean = False
    Dim oData As New Auxiliares.Data
    ''' <summary>
    ''' Enters entry mode: it clears the text box and focuses it. F4 stays disabled until F12
    ''' succeeds or F9 runs, so pressing it twice does nothing.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F4Button.Click
        Try
            If Me.F4Button.Enabled Then
                If Not Me.bF4 Then
                    F4Button.Select()
                    Me.F4Button.Enabled = False
                    Me.bF4 = True
                    Me.FabricanteTextBox.Text = String.Empty
                    Me.FabricanteTextBox.Select()
                End If
            End If
        Catch ex As Exception
            Me.bF4 = False
            Me.F4Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F4Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Leaves entry mode before closing, so F4 and bF4 are reset even if the form is shown again.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If Me.F9Button.Enabled Then
                Me.F9Button.Select()
                Me.F9Button.Enabled = False
                If Not Me.F4Button.Enabled Then
                    Me.F4Button.Enabled = True
                    Me.bF4 = False
                End If
                Me.Close()
            End If
        Catch ex As Exception
            Me.F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Saves only in entry mode. A failed insert shows a message and closes the form through F9. If
    ''' no supplier was found, drFabricante is Nothing, Inserir fails on reading COD_FABRICANTE, and
    ''' that path is the one taken.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If Me.F12Button.Enabled Then
                F12Button.Select()
                Me.F12Button.Enabled = False
                If Me.bF4 Then
                    If Not Inserir() Then
                        MessageBox.Show(Me, "Não Foi Possível Cadastrar Fornecedor.", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Me.F9Button_Click(sender, New EventArgs)
                    Else
                        Me.bF4 = False
                        Me.F4Button.Enabled = True
                    End If
                End If
                ' Re-enabled on both outcomes. After a failure the close has already started,
                ' though.
                Me.F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.F12Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' The connection must be attached before the first query, which loads the first active link.
    ''' </summary>
    Private Sub FormPro004_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            oSqlCmd.Connection = Conexao.GenericCommand.GenericConnection
            Preencher(True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro004 Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub FormPro004_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Timer1.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro004 show", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the link with status "A", then reads it back so that drFabricante holds the stored
    ''' row. Returns True only if both steps succeed. If the read succeeds with no rows, Rows(0)
    ''' throws, and the general Catch returns False.
    ''' </summary>
    Private Function Inserir() As Boolean
        Dim dTb As New DataTable
        Try
            oSqlCmd.CommandText = Almevik.StringConexao.StringProdFornecInsert
            With oSqlCmd.Parameters
                .Clear()
                .AddWithValue("@STATUSPROFAB", "A")
                .AddWithValue("@CODPRO", Me.sCodPro)
                .AddWithValue("@CODFAB", Me.drFabricante("COD_FABRICANTE"))
                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
            End With
            If oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True) Then
                ' The read filters by the supplier code, unlike the True variant used by
                ' Preencher.
                oSqlCmd.CommandText = Almevik.StringConexao.Produto_Fornecedor(False)
                With oSqlCmd.Parameters
                    .Clear()
                    .AddWithValue("@STATUSPROFAB", "A")
                    .AddWithValue("@CODPRO", Me.sCodPro)
                    .AddWithValue("@CODFAB", Me.drFabricante("COD_FABRICANTE"))
                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                End With
                If oAdoSeven.GenericReadSql(dTb, oSqlCmd, "Fabricante", Nothing, True) Then
                    Me.drFabricante = dTb.Rows(0)
                    Inserir = True
                Else
                    Inserir = False
                End If
            Else
                Inserir = False
            End If
        Catch sqlex As SqlClient.SqlException
            ' 2627 is SQL Server's primary key or unique constraint violation. A supplier already
            ' linked counts as success, and the existing link is set active and reloaded.
            If sqlex.Number = 2627 Then
                MessageBox.Show(Me, "Fornecedor Já Cadastrado Para Este Produto.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                oSqlCmd.CommandText = Almevik.StringConexao.StringProdFornecStatus
                With oSqlCmd.Parameters
                    .Clear()
                    .AddWithValue("@STATUSPROFAB", "A")
                    .AddWithValue("@CODPRODUTO", Me.sCodPro)
                    .AddWithValue("@CODFABRICANTE", Me.drFabricante("COD_FABRICANTE"))
                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                    .AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                End With
                ' On a duplicate, the result of the status update becomes the return value. Any
                ' other SqlException leaves the function at its default value of False and shows
                ' no message.
                Inserir = oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True)
                ' Reloads the first active link for the product, which may be a different supplier
                ' than the one just typed.
                Preencher(True)
            End If
        Catch ex As Exception
            Inserir = False
            MessageBox.Show(Me, ex.Message, "Erro Inserir ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function
    ''' <summary>
    ''' Shows a "Aguarde" alert. When bInicio is True it first loads the first active link for the
    ''' product and store. It then paints the screen from drFabricante. Status "A" disables Ativa
    ''' and enables Excluir, and status "E" does the reverse. Any other status leaves the buttons as
    ''' they were.
    ''' </summary>
    Private Sub Preencher(ByVal bInicio As Boolean)
        Dim dTb As New DataTable
        Try
            ' A new alert is created on each call, and the Finally block closes it.
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Aguarde"
            oMsg.Show(Me)
            oMsg.Refresh()
            oMsg.lblMSG.Refresh()
            If bInicio Then
                oSqlCmd.CommandText = Almevik.StringConexao.Produto_Fornecedor(True)
                With oSqlCmd.Parameters
                    .Clear()
                    .AddWithValue("@STATUSPROFAB", "A")
                    .AddWithValue("@CODPRO", Me.sCodPro)
                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                End With
                If oAdoSeven.GenericReadSql(dTb, oSqlCmd, "Fabricante", Nothing, True) Then
                    ' A successful read with no rows keeps the previous drFabricante, so with
                    ' False the row passed in by the caller is shown.
                    If dTb.Rows.Count > 0 Then
                        Me.drFabricante = dTb.Rows(0)
                    End If
                Else
                    Me.drFabricante = Nothing
                End If
            End If
            If Me.drFabricante IsNot Nothing Then
                ' Code and trade name are joined with a hyphen, so code 12 with name XYZ shows as
                ' "12-XYZ".
                Me.FabricanteTextBox.Text = Me.drFabricante("cod_fabricante") & "-" & Me.drFabricante("dsc_fantasia")
                ' Errors while reading the status are ignored, so the text box still shows the
                ' supplier.
                Try
                    If Me.drFabricante("status_profab").ToString.ToUpper = "A" Then
                        Me.StatusLabel.Text = "ATIVO"
                        Me.AtivaButton.Enabled = False
                        Me.ExcluirButton.Enabled = True
                    ElseIf Me.drFabricante("status_profab").ToString.ToUpper = "E" Then
                        Me.StatusLabel.Text = "EXCLUIDO"
                        Me.AtivaButton.Enabled = True
                        Me.ExcluirButton.Enabled = False
                    End If
                Catch
                End Try
            Else
                ' With no supplier, the screen is blanked and both status buttons are disabled, so
                ' neither can act on a Nothing row.
                Me.drFabricante = Nothing
                Me.FabricanteTextBox.Text = String.Empty
                Me.StatusLabel.Text = String.Empty
                Me.AtivaButton.Enabled = False
                Me.ExcluirButton.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preencher", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs even after an error, so the alert never stays open.
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' In entry mode, Enter searches suppliers by the typed text and shows the chosen row.
    ''' drFabricante is cleared first, so it stays Nothing if the browse returns no row.
    ''' SuppressKeyPress stops the Enter key from reaching the KeyPress handlers.
    ''' </summary>
    Private Sub FabricanteTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FabricanteTextBox.KeyDown
        Dim dTbPesquisa As New DataTable
        Dim oPrd As New Almevik.FormbrowsePrd
        Try
            Select Case e.KeyValue
                Case 13
                    e.SuppressKeyPress = True
                    If Me.bF4 Then
                        Me.drFabricante = Nothing
                        oSqlCmd.CommandText = Almevik.StringConexao.Fornecedor()
                        ' Text that TestNumero accepts is matched exactly against COD_FABRICANTE,
                        ' so "12" adds "COD_FABRICANTE = '12'". Other text is a prefix match on
                        ' the name, so "SAO" adds "LIKE 'SAO%'". Single quotes are doubled in both
                        ' cases.
                        If objAUX.TestNumero(Trim(Me.FabricanteTextBox.Text)) Then
                            oSqlCmd.CommandText &= " AND COD_FABRICANTE = '" & Replace(Me.FabricanteTextBox.Text, "'", "''") & "'"
                        Else
                            oSqlCmd.CommandText &= " AND DSC_FANTASIA LIKE '" & Replace(Me.FabricanteTextBox.Text, "'", "''") & "%'"
                        End If
                        oSqlCmd.CommandText &= " ORDER BY DSC_FANTASIA "
                        If oAdoSeven.GenericReadSql(dTbPesquisa, oSqlCmd, "Fornecedor", Nothing, True) Then
                            ' The browse window lets the user pick one row from the results, and
                            ' that row is displayed without another query.
                            Me.drFabricante = oPrd.BrowseTable(dTbPesquisa, "FABRICANTE", "F", False, False, False, True, True, False, False)
                            Me.Preencher(False)
                        Else
                            MessageBox.Show(Me, "Não Foi Possível Localizar o Fornecedor.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            ' A failed search clears the text and keeps entry mode, so the user
                            ' can type again.
                            Me.FabricanteTextBox.Text = String.Empty
                            Me.FabricanteTextBox.Select()
                        End If
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Fabricante KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Only letters, digits and control keys such as Backspace are accepted. Spaces are blocked, so
    ''' a name search can only use a single word as its prefix.
    ''' </summary>
    Private Sub FabricanteTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FabricanteTextBox.KeyPress
        Try
            If Not Char.IsLetter(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Fabricante KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Function keys are routed to the same handlers as the buttons, so each key obeys the button's
    ''' Enabled check.
    ''' </summary>
    Private Sub FormPro004_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case 114 'F3
                    Me.F3Button_Click(sender, New EventArgs)
                Case 115 'F4
                    Me.F4Button_Click(sender, New EventArgs)
                Case 120 'F9
                    Me.F9Button_Click(sender, New EventArgs)
                Case 123 'F12
                    Me.F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro004 KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Any letter reaching this handler is replaced by its uppercase form.
    ''' </summary>
    Private Sub FormPro004_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro004 KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
