' Looks up the classification the user types, creating it on request, then lists its fiscal
' operations, loads one onto the screen, and can copy the on-screen operation to every
' classification. ClassificacaotextBox_KeyDown starts the flow: once _drClassificacao is set it
' calls VerificaOperacao, which fills _dtOperacoes and the operation combo in the same row order.
' ValidaOperacao then reads _dtOperacoes by the combo's SelectedIndex, so it depends on that
' matching order. Every query goes through the shared _oComando, and each method overwrites its
' CommandText and Parameters before use. ReplicarOPeracao takes its values from the controls that
' ValidaOperacao fills.
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class FormFiscal001
    Inherits System.Windows.Forms.Form

    Private Function ReplicarOPeracao() As Boolean
        ' Verifica Se Ja Tem Uma Operacao No NCM
        Dim dtProduto As New DataTable
        ' The result stays False unless the update loop below is reached. A refused confirmation,
        ' a non-admin user, a disabled F4 button or an empty classification list all return False
        ' without writing anything.
        ReplicarOPeracao = False
        Try
            ' AndAlso short-circuits, so the confirmation box appears only for an admin while F4
            ' is enabled.
            If _bAdmin AndAlso F4button.Enabled AndAlso MessageBox.Show(Me, "Copia Essa Operação Fiscal Para Todos os Ncm ?",
                                                                        "Atenção", MessageBoxButtons.YesNo,
                                                                        MessageBoxIcon.Question) = DialogResult.Yes Then

                ' Registra Ocorrencia
                Conexao.Util.Registra_Ocor("Copiou Operacao fiscal Double NCM " & _drClassificacao("cod_classificacao") & " Para Todos os NCM",
                                   _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "9", _drClassificacao("cod_classificacao"),
                                   ProPublicas.sUser, Nothing)

                ' Prepara Comando Para Andar na Base
                _oComando.Parameters.Clear()
                ' This first value is the loaded classification. Inside the loop it is removed and
                ' added again for each target row, while every other parameter keeps the value
                ' read here from the screen.
                _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", _drClassificacao("COD_CLASSIFICACAO"))
                _oComando.Parameters.AddWithValue("@CODTRIBUTACAO", ProPublicas.GetCodTab(TributacaocomboBox.Text, "TRIBUTACAO", DBNull.Value, Nothing))
                ' Decimal commas become dots before they are sent, so the text "12,50" is passed
                ' as "12.50".
                _oComando.Parameters.AddWithValue("@PERTRIBUTACAO", TributacaotextBox.Text.Replace(",", "."))
                _oComando.Parameters.AddWithValue("@PERSITUACAO", SituacaoTextBox.Text.Replace(",", "."))
                ' ValidaOperacao writes this combo as code, " - ", description. The trimmed piece
                ' that RetString returns is what gets sent as the situation code.
                _oComando.Parameters.AddWithValue("@CODSITUACAO", Publicas.objSTR.RetString(SituacaocomboBox.Text, "-", 1).Trim)
                _oComando.Parameters.AddWithValue("@CODORIGEM", ProPublicas.GetCodTab(OrigemcomboBox.Text, "ORIGEM", DBNull.Value, Nothing))
                _oComando.Parameters.AddWithValue("@IDEMVA", ProPublicas.GetCodTab(MvacomboBox.Text, "MVA", DBNull.Value, Nothing))
                _oComando.Parameters.AddWithValue("@VLRIPI", IpitextBox.Text.Replace(",", "."))
                _oComando.Parameters.AddWithValue("@DSCOPERACAO", DescricaotextBox.Text)
                _oComando.Parameters.AddWithValue("@FLAGDEFAULT", "N")
                _oComando.Parameters.AddWithValue("@FLAGPRINCIPAL", IIf(PrincipalcheckBox.Checked, "S", "N"))

                ' An empty PIS combo, or its "Adicionar" entry, sends DBNull for both the code and
                ' its E/S flag. Otherwise the flag follows the Entrada/Saida radio. The COFINS
                ' pair below uses the same rule.
                _oComando.Parameters.AddWithValue("@CODPIS", IIf(PiscomboBox.Text <> String.Empty AndAlso
                                                                 PiscomboBox.Text <> "Adicionar", PiscomboBox.Text, DBNull.Value))
                _oComando.Parameters.AddWithValue("@FLGPIS", IIf(PiscomboBox.Text <> String.Empty _
                AndAlso PiscomboBox.Text <> "Adicionar", IIf(EntradaradioButton.Checked, "E", "S"), DBNull.Value))
                _oComando.Parameters.AddWithValue("@CODCOFINS", IIf(CofinscomboBox.Text <> String.Empty AndAlso
                                                                    CofinscomboBox.Text <> "Adicionar", CofinscomboBox.Text, DBNull.Value))
                _oComando.Parameters.AddWithValue("@FLGCOFINS", IIf(CofinscomboBox.Text <> String.Empty _
                AndAlso CofinscomboBox.Text <> "Adicionar", IIf(EntradaradioButton.Checked, "E", "S"), DBNull.Value))
                _oComando.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                _oComando.Parameters.AddWithValue("@IDECFOP", ProPublicas.GetCodTab(Publicas.objSTR.RetString(CFOPcomboBox.Text, "-", 1), "CFOP", DBNull.Value, Nothing))
                _oComando.Parameters.AddWithValue("@DTAULTALTERACAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                ' Each "ANT" parameter gets exactly the same value as its current counterpart,
                ' because both are read from the same control at the same moment.
                _oComando.Parameters.AddWithValue("@IDECFOPANT", ProPublicas.GetCodTab(Publicas.objSTR.RetString(CFOPcomboBox.Text, "-", 1), "CFOP", DBNull.Value, Nothing))
                _oComando.Parameters.AddWithValue("@FLAGCGCPF", IIf(CnpjradioButton.Checked, "S", "N"))
                _oComando.Parameters.AddWithValue("@FLAGCGCPFANT", IIf(CnpjradioButton.Checked, "S", "N"))
                _oComando.Parameters.AddWithValue("@FLAGESTADO", IIf(DentroradioButton.Checked, "D", "F"))
                _oComando.Parameters.AddWithValue("@FLAGESTADOANT", IIf(DentroradioButton.Checked, "D", "F"))
                _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAO", ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing))
                _oComando.Parameters.AddWithValue("@FLAGTIPOOPERACAOANT", ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing))
                _oComando.Parameters.AddWithValue("@FLAGOPERACAO", IIf(EntradaradioButton.Checked, "E", "S"))
                _oComando.Parameters.AddWithValue("@FLAGOPERACAOANT", IIf(EntradaradioButton.Checked, "E", "S"))

                ' The classification list is read while the full parameter set is already attached
                ' to _oComando. Only the CommandText changes before the update loop.
                _oComando.CommandText = Comando.ClasProd(_drClassificacao("COD_CLASSIFICACAO"), ProPublicas.sCodLoja)

                ' A failed read or an empty list skips the whole copy and leaves the function
                ' returning False.
                If _oAdo.GenericReadSql(dtProduto, _oComando, "Clssificacao", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                    ' Procura Todas as Operacoes Fiscais Nessa Classificacao
                    _oComando.CommandText = Comando.ReplicaOper()

                    ' Any alert still open is closed before a new progress window is created and
                    ' shown over this form.
                    Auxiliar.FechaShow(_oMsg)
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Selecinando NCM !"
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    ' Percorre a Tabela Produto
                    For iProduto As Integer = 0 To dtProduto.Rows.Count - 1
                        ' The counter is 1-based for the user, so row index 0 shows as "NCM 1".
                        _oMsg.lblMSG.Text = "NCM " & iProduto + 1
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()

                        ' Percorre Agora As Classificacoes Do Produto
                        _oComando.Parameters.RemoveAt("@CODCLASSIFICACAO")
                        _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", dtProduto.Rows(iProduto)("COD_CLASSIFICACAO"))

                        ' Each execution runs the same replication command with a different
                        ' @CODCLASSIFICACAO. Rows are written one by one, so an exception partway
                        ' through leaves the earlier rows already updated.
                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    Next
                    Auxiliar.FechaShow(_oMsg)
                    Return True
                End If
            End If
        Catch ex As Exception
            ' The error is wrapped in a new exception that keeps only the message text, and it
            ' goes to the caller rather than being shown here.
            Throw New Exception("Erro ReplicaOperacao" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Sub Sair()
        Try
            ' Exiting works in two steps: with a classification loaded it only clears and resets
            ' the screen, and only a second call with nothing loaded closes the form.
            If _drClassificacao IsNot Nothing Then
                LimpaTela(True, False)
                Habilita(False, True)
            Else
                Me.Close()
            End If
        Catch ex As Exception
            Throw New Exception("Erro Sair " & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub TiraSel(ByVal sender As Object)
        ' ---------------------------------------------------------------
        ' Descricao: Tira o Foco do TextBox para Poder Selecionar Tudo
        ' ---------------------------------------------------------------
        Try
            ' sender is late-bound, so any control passed in must expose these TextBox members.
            ' When the whole text is selected, moving the start to the end leaves the caret after
            ' the text with nothing selected.
            If sender.TextLength = sender.SelectionLength Then
                sender.SelectionStart = sender.TextLength
            End If

        Catch ex As Exception
            Throw New Exception("Erro TitaSel" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' bHab chooses whether the screen is switched to editing after a successful load.
    ''' </summary>
    Private Sub ValidaOperacao(ByVal bHab As Boolean)
        Dim sStr As String = String.Empty
        Dim iSelected As Integer = -1
        Dim tbStr As New TextBox
        Try
            ' _dtOpera is replaced on every call, so a stale result is never reused, even when the
            ' method leaves early.
            _dtOpera = New DataTable
            iSelected = OperacaocomboBox.SelectedIndex
            ' A combo with nothing selected gives -1, and that value must not be used to index
            ' _dtOperacoes.
            If iSelected < 0 Then
                Exit Sub
            End If
            ' Cona a Operacao Possui Algum Registro?
            _oComando.CommandText = StringConexao.OperacaoFiscal("T", _drClassificacao("COD_CLASSIFICACAO").ToString _
           , _dtOperacoes.Rows(iSelected)("DSC_OPERACAO"), _dtOperacoes.Rows(iSelected)("FLG_TIPO_OPERACAO"),
             _dtOperacoes.Rows(iSelected)("COD_CFOP"),
             _dtOperacoes.Rows(iSelected)("FLG_OPERACAO").ToString, _dtOperacoes.Rows(iSelected)("FLG_CGCPF").ToString,
             _dtOperacoes.Rows(iSelected)("FLG_ESTADO").ToString, _sLoja, String.Empty)
            ' Zero rows does nothing, and more than one row is reported as a duplicate. Only a
            ' single match is loaded onto the screen.
            If _oAdo.GenericReadSql(_dtOpera, _oComando, "Operacao", Nothing, True) AndAlso _dtOpera.Rows.Count > 0 Then
                If _dtOpera.Rows.Count = 1 Then
                    LimpaTela(False, False)
                    TipoComboBox.Text = Convert.ToString(_dtOpera.Rows(0)("DSC_TIPO_OPERACAO"))
                    DescricaotextBox.Text = Convert.ToString(_dtOpera.Rows(0)("DSC_OPERACAO"))
                    If _dtOpera.Rows(0)("FLG_CGCPF").ToString = "S" Then CnpjradioButton.Checked = True Else _
                        CpfradioButton.Checked = True

                    If _dtOpera.Rows(0)("FLG_ESTADO").ToString = "D" Then DentroradioButton.Checked = True Else _
                     ForaradioButton.Checked = True
                    If _dtOpera.Rows(0)("FLG_OPERACAO").ToString = "S" Then SaidaradioButton.Checked = True Else _
                        EntradaradioButton.Checked = True
                    ' The Entrada click handler is run by hand, so anything it updates matches the
                    ' direction radio that was just set.
                    EntradaradioButton_Click(Nothing, Nothing)
                    PiscomboBox.Text = Convert.ToString(_dtOpera.Rows(0)("COD_PIS"))
                    ' The PIS and COFINS rates are formatted through the scratch TextBox tbStr
                    ' because this FormatVal.Valor overload works on a TextBox. The label then
                    ' receives the formatted text.
                    tbStr.Text = Convert.ToString(_dtOpera.Rows(0)("PER_PIS"))
                    FormatVal.Valor(Nothing, tbStr, True, 4)
                    Pislabel.Text = tbStr.Text

                    CofinscomboBox.Text = Convert.ToString(_dtOpera.Rows(0)("COD_COFINS"))
                    tbStr.Text = Convert.ToString(_dtOpera.Rows(0)("PER_COFINS"))
                    FormatVal.Valor(Nothing, tbStr, True, 4)
                    Cofinslabel.Text = tbStr.Text

                    TributacaocomboBox.Text = Convert.ToString(_dtOpera.Rows(0)("DSC_TRIBUTACAO"))
                    sStr = Convert.ToString(_dtOpera.Rows(0)("PER_TRIBUTACAO")) : FormatVal.Valor(Nothing, sStr, 5, 2) : TributacaotextBox.Text = sStr
                    SituacaocomboBox.Text = Convert.ToString(_dtOpera.Rows(0)("COD_SITUACAO")).Trim & " - " & Convert.ToString(_dtOpera.Rows(0)("DSC_SITUACAO")).Trim
                    sStr = Convert.ToString(_dtOpera.Rows(0)("PER_SITUACAO")) : FormatVal.Valor(Nothing, sStr, 5, 2) : SituacaoTextBox.Text = sStr
                    OrigemcomboBox.Text = Convert.ToString(_dtOpera.Rows(0)("DSC_ORIGEM"))
                    sStr = Convert.ToString(_dtOpera.Rows(0)("VLR_IPI")) : FormatVal.Valor(Nothing, sStr, 5, 2) : IpitextBox.Text = sStr
                    CFOPcomboBox.Text = Convert.ToString(_dtOpera.Rows(0)("COD_CFOP"))
                    sStr = Convert.ToString(_dtOpera.Rows(0)("PER_ESTADUAL")) : FormatVal.Valor(Nothing, sStr, 5, 2) : MvaEstlabel.Text = sStr
                    sStr = Convert.ToString(_dtOpera.Rows(0)("PER_INTER_ESTADUAL")) : FormatVal.Valor(Nothing, sStr, 5, 2) : MvaIntlabel.Text = sStr
                    sStr = Convert.ToString(_dtOpera.Rows(0)("DSC_MVA")) : MvacomboBox.Text = sStr
                    sStr = Convert.ToString(_dtOpera.Rows(0)("PER_DESONERADO")) : FormatVal.Valor(Nothing, sStr, 5, 2) : DesoneradoTextBox.Text = sStr
                    ' The desonerated flag is set through SelectedValue, so it matches on the
                    ' combo's value member rather than its text.
                    DesoneradoComboBox.SelectedValue = _dtOpera.Rows(0)("FLG_DESONERADO")
                    If _dtOpera.Rows(0)("FLG_PRINCIPAL").ToString = "S" Then
                        PrincipalcheckBox.Checked = True : bPrincipal = True
                    Else
                        PrincipalcheckBox.Checked = False : bPrincipal = False
                    End If
                    ' The loaded row is kept in _drOperacao before lertela runs.
                    _drOperacao = _dtOpera.Rows(0)
                    lertela(_sTabela)
                    If bHab = True Then Habilita(True, False)
                Else
                    ' Any error from loading is shown to the user here rather than rethrown,
                    ' unlike ReplicarOPeracao.
                    MessageBox.Show(Me, "Operação com Registro Duplicado.Entre em Contato Com Seu Suporte!",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidaOperacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VerificaOperacao()
        Dim iInc As Integer = 0
        Try
            ' Cona a Operacao Possui Algum Registro?
            _dtOperacoes = New DataTable
            ' Cona a Classificacao Possui Algum Registro?
            _oComando.CommandText = StringConexao.OperacaoFiscal("D",
            Convert.ToString(_drClassificacao("COD_CLASSIFICACAO")), "", "", "", "", "", "", _sLoja, String.Empty)
            ' The "D" query lists every operation of the classification. When the list is empty,
            ' the F4 handler is invoked as if it had been clicked.
            If _oAdo.GenericReadSql(_dtOperacoes, _oComando, "Operacao", Nothing, True) AndAlso _dtOperacoes.Rows.Count > 0 Then
                OperacaocomboBox.Items.Clear()
                For iInc = 0 To _dtOperacoes.Rows.Count - 1
                    ' Items are added in row order, so item i of the combo is row i of
                    ' _dtOperacoes, which is what ValidaOperacao relies on.
                    OperacaocomboBox.Items.Add(_dtOperacoes.Rows(iInc)("DSC_OPERACAO"))
                Next
                If OperacaocomboBox.Items.Count > 0 Then
                    ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so
                    ' the handler is called directly to load the first operation.
                    OperacaocomboBox.SelectedIndex = 0
                    OperacaocomboBox_SelectionChangeCommitted(Nothing, Nothing)
                End If
                OperacaocomboBox.Select()
                OperacaocomboBox.SelectAll()
            Else
                F4button_Click(New Object(), New EventArgs())
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaOperacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Campos_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _
          IpitextBox.KeyPress, TributacaotextBox.KeyPress, DescricaotextBox.KeyPress, ClassificacaotextBox.KeyPress, SituacaoTextBox.KeyPress, DesoneradoTextBox.KeyPress
        Try
            ' Typing in any of these fields turns its background back to white, which clears
            ' whatever color had been applied to it.
            If CType(sender.BackColor, Color) <> Color.White Then sender.BackColor = Color.White

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ClassificacaotextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ClassificacaotextBox.KeyDown
        Dim dtClass As New DataTable
        Dim sCodClassificcao As String = String.Empty
        Dim oGeradata As New Auxiliares.Data
        Try
            ' Only the Enter key does anything. Every other key falls through.
            If e.KeyValue = Keys.Enter Then
                ' If Enter is pressed again on the classification already loaded, no search is
                ' run: focus moves to the first operation, or F4 is triggered when there are none.
                If _drClassificacao IsNot Nothing AndAlso _drClassificacao("DSC_CLASSIFICACAO") = ClassificacaotextBox.Text Then
                    If OperacaocomboBox.Items.Count > 0 Then
                        TiraSel(ClassificacaotextBox) : OperacaocomboBox.SelectedIndex = 0 : OperacaocomboBox.Select() : OperacaocomboBox.SelectAll()
                    Else
                        F4button_Click(sender, New EventArgs())
                    End If
                    Exit Sub
                ElseIf Not PesquisaClassificacao(ClassificacaotextBox.Text) AndAlso Trim(ClassificacaotextBox.Text) <> String.Empty Then
                    If MessageBox.Show(Me, "Cadastrar Seleção Para essa Classificação ?", "Atenção",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        dtClass = New DataTable
                        ' Faz o Insert Da Clssificacao
                        _oComando.CommandText = StringConexao.CodClassfis()
                        If _oAdo.GenericReadSql(dtClass, _oComando, "Classificacao", Nothing, True) Then
                            ' An empty result makes Rows(0) throw, and the Catch below shows that
                            ' error as a message.
                            sCodClassificcao = dtClass.Rows(0)("Codigo").ToString
                            If sCodClassificcao <> String.Empty Then
                                _oComando.CommandText = StringConexao.InserirClassificacao()
                                _oComando.Parameters.Clear()
                                _oComando.Parameters.AddWithValue("@CODCLASSIFICACAO", sCodClassificcao)
                                _oComando.Parameters.AddWithValue("@DSCCLASSIFICACAO", ClassificacaotextBox.Text)
                                ' The new classification is stamped with the current clock time,
                                ' unlike the replicated operations, which use the billing date.
                                _oComando.Parameters.AddWithValue("@DTAULTALTERACAO", oGeradata.DToST(Date.Now, False))
                                _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                ' Searching again after the insert confirms the row exists, and it
                                ' loads _drClassificacao when it does.
                                If Not PesquisaClassificacao(ClassificacaotextBox.Text) Then
                                    MessageBox.Show(Me, "Não Foi Possivel Inserir Classificação !", "Atenção",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                            End If
                        End If
                    End If
                ElseIf Trim(ClassificacaotextBox.Text) = String.Empty Then
                    MessageBox.Show(Me, "Não Existe Classificação Cadastrada Para Essa Seleção. " & vbCrLf &
                      "Cadastra Seleção Para essa Classificação ?", "Atenção",
                      MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' The operations are refreshed whenever a classification is loaded, whether it was
                ' found, created or already there.
                If _drClassificacao IsNot Nothing Then
                    VerificaOperacao()
                    If OperacaocomboBox.Items.Count > 0 Then
                        ' VerificaOperacao has already selected index 0. This line selects it
                        ' again, calls the handler again and moves the focus.
                        TiraSel(ClassificacaotextBox) : OperacaocomboBox.SelectedIndex = 0 : OperacaocomboBox_SelectionChangeCommitted(Nothing, Nothing) : OperacaocomboBox.Select() : OperacaocomboBox.SelectAll()
                    Else
                        If TipoComboBox.Enabled Then
                            ' With no operations, the first operation type is preselected, but
                            ' only when TipoComboBox is enabled.
                            TiraSel(ClassificacaotextBox) : TipoComboBox.SelectedIndex = 0 : TipoComboBox.Select() : TipoComboBox.SelectAll()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ClassificacaotextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
