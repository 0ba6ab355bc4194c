' Edits one tax-operation record for a product, keyed by the classification, store, operation,
' operation-type, CPF/CNPJ flag and state fields in _strOperacao, which this class only reads. On
' Shown the combo lists are loaded and Preenche chooses a path: with a fixed product it loads that
' product's row directly, otherwise it offers existing rows in a Browse grid or falls back to the
' product lookup dialog. AlimentaParametro copies the key fields and screen values into the shared
' command, and the same parameters feed the lookup, the save (F12) and the delete (F8). Lertela
' builds a text snapshot of the editable fields; _sTabela holds it as loaded or saved and _sTela
' as currently shown, so a difference means unsaved edits, which F12 confirms and F9 saves before
' closing. Helper methods rethrow errors with their own name prefixed, and the event handlers show
' them in a message box.
Imports System.Data
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares

Public Class FormEsp001
    ''' <summary>
    ''' Reused for every query and statement in the form; its Connection is assigned in
    ''' FormEsp001_Shown, so no database call can run before that, and AlimentaParametro rebuilds
    ''' its Parameters before each use.
    ''' </summary>
    Private _oComando As New GenericCommand()
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Key of the record being edited; when any of the six key fields is empty, Preenche does
    ''' nothing and the form stays blank.
    ''' </summary>
    Public _strOperacao As Operacao
    ''' <summary>
    ''' Snapshot of the screen as it is now, filled by Lertela and compared with _sTabela.
    ''' </summary>
    Private _sTela As New String(String.Empty)
    ''' <summary>
    ''' Snapshot taken right after a load, save or delete; it is the baseline that marks edits as
    ''' unsaved.
    ''' </summary>
    Private _sTabela As New String(String.Empty)
    ''' <summary>
    ''' Row chosen by the last Pesquisa; Nothing when the lookup found nothing or the grid was
    ''' cancelled, in which case PreencheDr changes nothing.
    ''' </summary>
    Private _drDados As DataRow = Nothing
    Public Structure Operacao
        Public sCodClasfis As String
        Public sCodLoja As String
        Public sFlgOperacao As String
        Public sFlgTipoOperacao As String
        Public sFlgCgcpf As String
        Public sFlgEstado As String
        Public sCodTrib As String
        Public sCodSit As String
        Public sDscTrib As String
        Public sDscSit As String
        Public sCodProd As String
        Public sDscProd As String
        Public dTrib As Decimal
    End Structure
    ''' <summary>
    ''' Looks up the records for the current key and, because bPrimeiro is False, always lets the
    ''' user pick one in the grid before loading it into the fields. The button is disabled while
    ''' running to stop a second click from re-entering.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Try
            If F3Button.Enabled Then
                F3Button.Enabled = False

                If Pesquisa(False, False) Then
                    PreencheDr()

                End If

                F3Button.Enabled = True

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
            F3Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Clears the tax fields and opens the product dialog. A picked product fills code and
    ''' description; a cancel asks whether to give up, where Yes closes without saving and No
    ''' reloads the fields from _drDados. F4 stays disabled afterwards, and F12 reads that disabled
    ''' state to decide whether to ask before saving.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Dim frmPro001 As Formsl001 = Nothing
        Try
            If F4Button.Enabled Then
                F4Button.Enabled = False
                Limpar()
                frmPro001 = New Formsl001
                frmPro001.bStatus = True
                frmPro001.cOpcao = "P"
                frmPro001.ShowDialog(Me)
                If frmPro001.drPesquisa IsNot Nothing Then
                    CodigoTextBox.Text = frmPro001.drPesquisa("COD_PRODUTO").ToString
                    DescricaoTextBox.Text = frmPro001.drPesquisa("DSC_PRODUTO").ToString
                    TributacaocomboBox.Select()
                Else
                    If MessageBox.Show(Me, "Produto Não Selecionado. Abandonar Operação?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Sair(False)
                    Else
                        PreencheDr()
                    End If

                End If

            End If
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
        Finally
            ' The dialog is disposed in Finally, so it is released even when reading its result
            ' throws.
            If frmPro001 IsNot Nothing Then frmPro001.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the record that matches the current parameters once the user confirms.
    ''' Preenche(True) then reloads whatever matches the key without showing the grid, and the
    ''' snapshot is retaken so F9 does not treat the reloaded values as edits.
    ''' </summary>
    Private Sub F8button_Click(sender As Object, e As EventArgs) Handles F8button.Click

        Try
            If F8button.Enabled Then
                F8button.Enabled = False
                If MessageBox.Show(Me, "Confirma Exclusão?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then

                    _oComando.CommandText = Comando.DeleteDadosOperacao(True)
                    AlimentaParametro()
                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    Preenche(True)
                    Lertela(_sTabela)
                End If

                F8button.Enabled = True
            End If
        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
            F8button.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' Leaves through Sair(True), which may save pending edits first and then closes the form.
    ''' </summary>
    Private Sub F9button_Click(sender As Object, e As EventArgs) Handles F9button.Click

        Try
            If F9button.Enabled Then
                F9button.Enabled = False

                Sair(True)

                F9button.Enabled = True

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
            F9button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Saves the record. While F4 is enabled the save runs without asking; otherwise it runs only
    ''' when the screen differs from the snapshot and the user confirms. An unchanged screen is not
    ''' saved.
    ''' </summary>
    Private Sub F12button_Click(sender As Object, e As EventArgs) Handles F12button.Click
        Dim bOk As Boolean = False
        Try

            If F12button.Enabled Then
                F12button.Enabled = False

                If F4Button.Enabled Then
                    bOk = True
                Else
                    Lertela(_sTela)

                    If _sTela <> _sTabela Then

                        If MessageBox.Show(Me, "Confirma Alteração?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            bOk = True

                        End If

                    End If

                End If
                If bOk Then
                    ' Situação and Tributação must both be filled, and each failure returns early
                    ' with focus on the empty combo. The button is re-enabled first, because Exit
                    ' Sub skips the later re-enable.
                    If SituacaocomboBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Situação Tributária Inválida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        F12button.Enabled = True
                        SituacaocomboBox.Select()
                        SituacaocomboBox.SelectAll()
                        Exit Sub
                    End If
                    If TributacaocomboBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Tributação Inválida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        F12button.Enabled = True
                        TributacaocomboBox.Select()
                        TributacaocomboBox.SelectAll()
                        Exit Sub
                    End If
                    ' Two statements joined by a line break run in one call and share the same
                    ' parameter set.
                    _oComando.CommandText = Almevik.StringConexao.InserirDadosOperacao & vbCrLf & Comando.ProdutoFiscalCod
                    AlimentaParametro()
                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    ' When no product was fixed by the caller, both lookup buttons are turned back
                    ' on so another product can be chosen.
                    If _strOperacao.sCodProd = String.Empty Then
                        If F4Button.Enabled = False Then
                            F4Button.Enabled = True
                        End If
                        If F3Button.Enabled = False Then
                            F3Button.Enabled = True
                        End If
                    End If
                    ' The snapshot is retaken after saving so that a later F9 does not save the
                    ' same values again.
                    Lertela(_sTabela)
                    TributacaocomboBox.Select()

                End If

                F12button.Enabled = True

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
            F12button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds every parameter from the key and the screen. Clear comes first so that repeated
    ''' calls do not stack duplicate names on the shared command.
    ''' </summary>
    Private Sub AlimentaParametro()
        Try
            With _oComando.Parameters

                .Clear()
                .AddWithValue("@CODCLASSIFICACAO", _strOperacao.sCodClasfis)
                ' Tributação and CFOP combos hold display text, and ProPublicas.GetCodTab turns
                ' that text into the stored code for each table.
                .AddWithValue("@CODTRIBUTACAO", ProPublicas.GetCodTab(TributacaocomboBox.Text, "TRIBUTACAO", DBNull.Value, Nothing))
                ' The Situação text uses the "code - description" form built in CarregaCombo and
                ' PreencheDr, and the piece RetString takes from around the "-" is trimmed before
                ' binding.
                .AddWithValue("@CODSITUACAO", Publicas.objSTR.RetString(SituacaocomboBox.Text, "-", 1).Trim)
                .AddWithValue("@FLGTIPOOPERACAO", _strOperacao.sFlgTipoOperacao)
                .AddWithValue("@FLGOPERACAO", _strOperacao.sFlgOperacao)
                ' The text is parsed with the current culture, so Limpar's default "0,00" parses
                ' as zero where the comma is the decimal separator. An empty box makes the
                ' conversion throw.
                .AddWithValue("@PERTRIBUTACAO", Convert.ToDecimal(TributacaotextBox.Text))
                .AddWithValue("@FLGCGCPF", _strOperacao.sFlgCgcpf)
                .AddWithValue("@FLGESTADO", _strOperacao.sFlgEstado)
                .AddWithValue("@CODLOJA", _strOperacao.sCodLoja)
                .AddWithValue("@CODPRODUTO", CodigoTextBox.Text)
                .AddWithValue("@IDECFOP", ProPublicas.GetCodTab(CFOPcomboBox.Text, "CFOP", DBNull.Value, Nothing))
                .AddWithValue("@PERDESONERADO", Convert.ToDecimal(DesoneradoTextBox.Text))
                ' SelectedValue is the FLG_DESONERADO string from the in-memory table bound in
                ' CarregaCombo, for example "0" for the blank entry.
                .AddWithValue("@FLGDESONERADO", DesoneracaoComboBox.SelectedValue)

            End With
        Catch ex As Exception

            Throw New Exception("AlimentaParametro" & vbCrLf & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Fills the selection lists. Each database-backed list is rebuilt only when its query returns
    ''' at least one row; otherwise it keeps its earlier items. Situação and Tributação get a blank
    ''' first entry, while CFOP does not.
    ''' </summary>
    Private Sub CarregaCombo()
        Dim oDt As New DataTable
        Dim i As Integer = 0

        Try
            _oComando.CommandText = Comando.SituacaoTributaria(String.Empty)

            If _oAdo.GenericReadSql(oDt, _oComando, "Situacao", Nothing, True) Then
                If oDt.Rows.Count > 0 Then
                    SituacaocomboBox.Items.Clear()
                    SituacaocomboBox.Items.Add("")
                    For i = 0 To oDt.Rows.Count - 1
                        SituacaocomboBox.Items.Add(oDt.Rows(i)("COD_SITUACAO") & " - " & oDt.Rows(i)("DSC_SITUACAO"))

                    Next

                End If

            End If
            ' A fresh table per query keeps the rows of each list apart.
            oDt = New DataTable

            _oComando.CommandText = Comando.Tributos(String.Empty)

            If _oAdo.GenericReadSql(oDt, _oComando, "Tributacao", Nothing, True) Then

                If oDt.Rows.Count > 0 Then
                    TributacaocomboBox.Items.Clear()
                    TributacaocomboBox.Items.Add("")
                    For i = 0 To oDt.Rows.Count - 1
                        TributacaocomboBox.Items.Add(oDt.Rows(i)("DSC_TRIBUTACAO"))
                    Next

                End If

            End If
            oDt = New DataTable

            _oComando.CommandText = Comando.CFOP(String.Empty)

            If _oAdo.GenericReadSql(oDt, _oComando, "CFOP", Nothing, True) Then

                If oDt.Rows.Count > 0 Then
                    CFOPcomboBox.Items.Clear()
                    For i = 0 To oDt.Rows.Count - 1
                        CFOPcomboBox.Items.Add(oDt.Rows(i)("COD_CFOP"))
                    Next

                End If

            End If
            ' The desoneration choices come from a fixed in-memory table rather than the database.
            ' PreencheDr selects an entry by matching FLG_DESONERADO text, so these code strings
            ' must match the stored values exactly.
            oDt = New DataTable

            oDt.Columns.Add("FLG_DESONERADO")
            oDt.Columns.Add("DSC_DESONERADO")
            oDt.Rows.Add("0", "")
            oDt.Rows.Add("1", "Taxi")
            oDt.Rows.Add("3", "Produtor Agropecuario")
            oDt.Rows.Add("4", "Frotista/Locadora")
            oDt.Rows.Add("5", "Diplomatico/Consular")
            oDt.Rows.Add("6", "Utilitarios e Motocicletas da Amazonia Ocidental e Areas de Livre Comercio (Resolucao 714/88 e 790/94 – CONTRAN e suas alteracoes)")
            oDt.Rows.Add("7", "SUFRAMA")
            oDt.Rows.Add("8", "Venda a Orgaos publicos")
            oDt.Rows.Add("9", "Outros")
            oDt.Rows.Add("10", "Deficiente Condutor (Convenio ICMS 38/12)")
            oDt.Rows.Add("11", "Deficiente Nao Condutor (Convenio ICMS 38/12)")
            oDt.Rows.Add("12", "Orgao de fomento e desenvolvimento agropecuario")
            oDt.Rows.Add("90", "Solicitado pelo Fisco")

            DesoneracaoComboBox.DataSource = oDt
            DesoneracaoComboBox.ValueMember = "FLG_DESONERADO"
            DesoneracaoComboBox.DisplayMember = "DSC_DESONERADO"

        Catch ex As Exception
            Throw New Exception("Carregacombo" & vbCrLf & ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Loads the combos before Preenche, because PreencheDr assigns combo texts and SelectedValue,
    ''' which needs the bound DataSource. The connection is set first since both steps query the
    ''' database.
    ''' </summary>
    Private Sub FormEsp001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            _oComando.Connection = GenericCommand.GenericConnection
            _sTela = String.Empty
            _sTabela = String.Empty

            CarregaCombo()
            Preenche(True)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormEsp001_Shown", MessageBoxButtons.OK,
            MessageBoxIcon.Error)

        End Try
    End Sub
    ''' <summary>
    ''' Writes the snapshot into whichever string it receives by reference. It joins the trimmed
    ''' field texts in a fixed order; for example, Tributação "A", rate "12,00", Situação "01 - B"
    ''' and the remaining fields empty give "A12,00" followed by "01 - B".
    ''' </summary>
    Private Sub Lertela(ByRef sTela As String)
        Try
            sTela = TributacaocomboBox.Text.Trim & TributacaotextBox.Text.Trim & SituacaocomboBox.Text.Trim _
                    & DesoneracaoComboBox.Text.Trim & DesoneradoTextBox.Text.Trim & CFOPcomboBox.Text

        Catch ex As Exception
            Throw New Exception("Lertela" & vbCrLf & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Resets only the tax fields and leaves product code and description alone, because F4 clears
    ''' first and then fills the product from the dialog.
    ''' </summary>
    Private Sub Limpar()
        Try

            With Me

                TributacaocomboBox.Text = String.Empty
                CFOPcomboBox.Text = String.Empty
                SituacaocomboBox.Text = String.Empty
                TributacaotextBox.Text = "0,00"
                TributacaocomboBox.Select()
                DesoneracaoComboBox.Text = String.Empty
                DesoneradoTextBox.Text = "0,00"

            End With
        Catch ex As Exception

            Throw New Exception("Erro Limpar" & vbCrLf & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Decides how the form starts once the six key fields are set. A product passed by the caller
    ''' is loaded directly and the lookup buttons are locked; without one, the buttons are enabled
    ''' and existing records are looked up.
    ''' </summary>
    Private Sub Preenche(ByVal bPrimeiro As Boolean)
        Try

            With _strOperacao

                If .sCodClasfis <> String.Empty AndAlso
                    .sCodLoja <> String.Empty AndAlso
                    .sFlgCgcpf <> String.Empty AndAlso
                    .sFlgEstado <> String.Empty AndAlso
                    .sFlgOperacao <> String.Empty AndAlso
                    .sFlgTipoOperacao <> String.Empty Then

                    If .sCodProd <> String.Empty AndAlso
                        .sDscProd <> String.Empty Then

                        CodigoTextBox.Text = .sCodProd
                        DescricaoTextBox.Text = .sDscProd
                        ' When no row exists for the fixed product, the cleared screen becomes the
                        ' baseline, so only values the user types count as edits.
                        If Pesquisa(True, True) Then
                            PreencheDr()
                            F4Button.Enabled = False
                            F3Button.Enabled = False
                            Lertela(_sTabela)
                            TributacaocomboBox.Select()
                            Exit Sub
                        Else
                            Limpar()
                            Lertela(_sTabela)

                            Exit Sub

                        End If
                    Else
                        F4Button.Enabled = True
                        F3Button.Enabled = True

                        ' bPrimeiro True (from Shown or F8) takes the first matching row silently;
                        ' False would show the grid. When nothing is found, F3 is disabled and the
                        ' product dialog opens at once.
                        If Pesquisa(bPrimeiro, False) Then
                            PreencheDr()
                            Exit Sub

                        Else
                            F3Button.Enabled = False
                            F4Button_Click(New Object, New EventArgs)

                        End If

                    End If

                End If

            End With

        Catch ex As Exception

            Throw New Exception("Preenche" & vbCrLf & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Copies _drDados into the fields and does nothing when no row is held. Situação is rebuilt as
    ''' "code - description" so AlimentaParametro can read the code back, and both rates are
    ''' formatted to two decimals.
    ''' </summary>
    Private Sub PreencheDr()
        Try
            If _drDados IsNot Nothing Then
                CodigoTextBox.Text = _drDados("COD_PRODUTO").ToString
                DescricaoTextBox.Text = _drDados("DSC_PRODUTO").ToString
                TributacaotextBox.Text = Publicas.objAUX.FormatDec(_drDados("PER_TRIBUTACAO").ToString, 2, True)
                SituacaocomboBox.Text = _drDados("COD_SITUACAO").ToString & " - " & _drDados("DSC_SITUACAO").ToString
                TributacaocomboBox.Text = _drDados("DSC_TRIBUTACAO").ToString
                CFOPcomboBox.Text = _drDados("COD_CFOP").ToString
                DesoneracaoComboBox.SelectedValue = _drDados("FLG_DESONERADO").ToString
                DesoneradoTextBox.Text = Publicas.objAUX.FormatDec(_drDados("PER_DESONERADO").ToString, 2, True)

            End If

        Catch ex As Exception

            Throw New Exception("Erro PreencheDr" & vbCrLf & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Runs the DadosOperacao query with parameters taken from the current screen. It returns False
    ''' when the read fails, no rows come back, or the grid closes without a pick.
    ''' </summary>
    Private Function Pesquisa(ByVal bPrimeiro As Boolean, ByVal bProd As Boolean) As Boolean
        Dim dtTable As New DataTable
        Dim oForm As New Browse

        Try
            Pesquisa = False
            ' Cleared first so that a failed or cancelled lookup cannot leave the previous row to
            ' be reloaded.
            _drDados = Nothing
            _oComando.CommandText = Comando.DadosOperacao(bProd)

            AlimentaParametro()

            If _oAdo.GenericReadSql(dtTable, _oComando, "DadosOperacao", Nothing, True) Then
                If dtTable.Rows.Count > 0 Then
                    ' With bPrimeiro True the first row is taken without showing the grid.
                    If bPrimeiro Then
                        _drDados = dtTable.Rows(0)
                        Return True
                    Else
                        oForm._dtTable = dtTable
                        oForm._sTipo = "A"
                        oForm.ShowDialog(Me)
                        If oForm._drResult IsNot Nothing Then
                            _drDados = oForm._drResult
                            Pesquisa = True

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro Pesquisa" & vbCrLf & ex.Message)

        End Try

    End Function
    ''' <summary>
    ''' With bf9 True, pending edits go through the F12 handler, including its confirmation and
    ''' checks. The form closes once that handler returns, whether or not the user confirmed.
    ''' </summary>
    Private Sub Sair(ByVal bf9 As Boolean)
        Try
            If bf9 Then
                Lertela(_sTela)

                If _sTela <> _sTabela Then
                    F12button_Click(New Object, New EventArgs)

                End If

            End If

            Me.Close()

        Catch ex As Exception

            Throw New Exception("Sair" & vbCrLf & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Enter moves focus in a fixed cycle: code, description, Tributação, rate, Situação,
    ''' desoneration, desonerated rate, CFOP. From CFOP it returns to the first enabled of code,
    ''' description or Tributação, otherwise to F12. Each control is matched by its name, read
    ''' late-bound.
    ''' </summary>
    Private Sub Campos_KeyDown(sender As Object, e As KeyEventArgs) Handles _
        CodigoTextBox.KeyDown,
        DescricaoTextBox.KeyDown, SituacaocomboBox.KeyDown, TributacaotextBox.KeyDown, TributacaocomboBox.KeyDown,
        CFOPcomboBox.KeyDown, DesoneradoTextBox.KeyDown, DesoneracaoComboBox.KeyDown

        Try
            If e.KeyValue = Keys.Enter Then

                Select Case sender.name
                    Case "CodigoTextBox"
                        Me.DescricaoTextBox.Select()
                    Case "DescricaoTextBox"
                        Me.TributacaocomboBox.Select()
                    Case "DesoneracaoComboBox"
                        Me.DesoneradoTextBox.Select()
                    Case "DesoneradoTextBox"
                        Me.CFOPcomboBox.Select()
                    Case "TributacaocomboBox"
                        Me.TributacaotextBox.Select()
                    Case "TributacaotextBox"
                        Me.SituacaocomboBox.Select()
                    Case "SituacaocomboBox"
                        Me.DesoneracaoComboBox.Select()
                    Case "CFOPcomboBox"
                        If CodigoTextBox.Enabled Then
                            CodigoTextBox.Select()
                        ElseIf DescricaoTextBox.Enabled Then
                            DescricaoTextBox.Select()
                        ElseIf TributacaocomboBox.Enabled Then
                            TributacaocomboBox.Select()
                        Else
                            F12button.Select()
                        End If
                End Select

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK,
            MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Typing in a highlighted box returns its background to white.
    ''' </summary>
    Private Sub Campos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _
    CodigoTextBox.KeyPress,
    DescricaoTextBox.KeyPress,
    TributacaotextBox.KeyPress, DesoneradoTextBox.KeyPress
        Try
            If CType(sender.BackColor, Color) <> Color.White Then sender.BackColor = Color.White

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the F3, F4, F8, F9 and F12 keys to the matching button handlers, so the keys obey the
    ''' same Enabled checks as the clicks. F5 to F7 are matched and do nothing.
    ''' </summary>
    Private Sub FormEsp001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue

                Case Keys.F4
                    F4Button_Click(sender, New EventArgs)

                Case Keys.F3
                    F3Button_Click(sender, New EventArgs)

                Case Keys.F8
                    F8button_Click(sender, New EventArgs)

                Case Keys.F9
                    F9button_Click(sender, New EventArgs)

                Case Keys.F12
                    F12button_Click(sender, New EventArgs)

                Case Keys.F5
                Case Keys.F6
                Case Keys.F7

            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormEsp001_KeyDown", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each keypress in either rate box is passed with the box to FormatVal.Valor with two decimal
    ''' places. The Validated handler calls it again without a key and with True once focus leaves.
    ''' </summary>
    Private Sub TributacaotextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TributacaotextBox.KeyPress, DesoneradoTextBox.KeyPress
        Try
            FormatVal.Valor(e, CType(sender, TextBox), False, 2)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro TributacaotextBox_KeyPress", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Highlights the focused text box. Validating or the first keypress restores white.
    ''' </summary>
    Private Sub Campos_GotFocus(sender As Object, e As EventArgs) Handles _
    DescricaoTextBox.GotFocus,
    CodigoTextBox.GotFocus, TributacaotextBox.GotFocus, DesoneradoTextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK,
            MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub Campos_Validating(ByVal sender As Object, e As System.EventArgs) Handles _
    DescricaoTextBox.Validating,
    CodigoTextBox.Validating, TributacaotextBox.Validating, DesoneradoTextBox.Validating
        Try
            sender.BackColor = Color.White

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK,
            MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Selects the whole rate on entry so the first typed digit replaces it.
    ''' </summary>
    Private Sub TributacaotextBox_GotFocus(sender As Object, e As EventArgs) Handles TributacaotextBox.GotFocus, DesoneradoTextBox.GotFocus
        Try
            sender.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TributacaotextBox_GotFocus", MessageBoxButtons.OK,
            MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the rate text again once validation passes, which is the text AlimentaParametro
    ''' later parses.
    ''' </summary>
    Private Sub TributacaotextBox_Validated(ByVal sender As Object, e As System.EventArgs) Handles TributacaotextBox.Validated, DesoneradoTextBox.Validated
        Try
            FormatVal.Valor(Nothing, CType(sender, TextBox), True, 2)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro TributacaotextBox_Validated", MessageBoxButtons.OK,
            MessageBoxIcon.Error)

        End Try
    End Sub
End Class
