' Loads the lookup lists, clears and locks the input fields, and runs the database lookups for the
' fiscal-operation screen. On load, the form makes sure the shared connection exists, fills the
' combos, resets the fields, and then takes one of two paths: add mode calls the F4 handler at
' once, while browse mode asks for stores and disables editing. The shared _oComando is reused for
' successive reads. _drClassificacao holds the chosen classification row, which Load, Habilita,
' Operacao and PesquisaClassificacao all read or replace. CarregaCombo must run before LimpaTela,
' because LimpaTela picks items from combos that CarregaCombo fills.
Imports Conexao.Util
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports TorneRia
Partial Public Class FormFiscal001
    Inherits System.Windows.Forms.Form

#Region "Variaveis Privadas"

#End Region

#Region "Variaveis Publicas"
#End Region

#Region "Funcoes Privadas"

    ''' <summary>
    ''' Each lookup is read through the shared _oComando into a fresh DataTable. Any exception is
    ''' shown in a message box and not rethrown, so combos loaded before the failure keep their new
    ''' items.
    ''' </summary>
    Private Sub CarregaCombo()
        Dim dt As New DataTable
        Dim iCont As Integer = 0
        Try

            ' The alert is shown modeless and repainted by hand, so its text is visible before the
            ' blocking reads hold the UI thread.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde, Atualizando Dados !"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            'Carrega Situacao Tributaria
            _oComando.CommandText = Comando.SituacaoTributaria(String.Empty)
            ' The list is cleared only when the read succeeds and returns rows; otherwise the
            ' previous items remain. A row with COD_SITUACAO 10 and DSC_SITUACAO "X" is listed as
            ' "10 - X", after a blank first entry.
            If _oAdo.GenericReadSql(dt, _oComando, "Situacao", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    SituacaocomboBox.Items.Clear()
                    SituacaocomboBox.Items.Add("")
                    For iCont = 0 To dt.Rows.Count - 1
                        SituacaocomboBox.Items.Add(dt.Rows(iCont)("COD_SITUACAO") & " - " & dt.Rows(iCont)("DSC_SITUACAO"))
                    Next
                End If
            End If

            ' A new table per query keeps the columns of the previous result out of the next read.
            dt = New DataTable

            'Carrega a Tributacao
            _oComando.CommandText = Comando.Tributos(String.Empty)
            If _oAdo.GenericReadSql(dt, _oComando, "Tributacao", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    TributacaocomboBox.Items.Clear()
                    TributacaocomboBox.Items.Add("")
                    For iCont = 0 To dt.Rows.Count - 1
                        TributacaocomboBox.Items.Add(dt.Rows(iCont)("DSC_TRIBUTACAO"))
                    Next
                End If
            End If

            dt = New DataTable
            'Carrega Origem
            _oComando.CommandText = StringConexao.Origem()
            If _oAdo.GenericReadSql(dt, _oComando, "Origem", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    OrigemcomboBox.Items.Clear()
                    OrigemcomboBox.Items.Add("")
                    For iCont = 0 To dt.Rows.Count - 1
                        OrigemcomboBox.Items.Add(dt.Rows(iCont)("DSC_ORIGEM"))
                    Next
                End If
            End If

            dt = New DataTable
            'Carrega Tipo de Operação
            _oComando.CommandText = Comando.TipoOperacao(String.Empty)
            If _oAdo.GenericReadSql(dt, _oComando, "TipoOperacao", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    TipoComboBox.Items.Clear()
                    TipoComboBox.Items.Add("")
                    For iCont = 0 To dt.Rows.Count - 1
                        TipoComboBox.Items.Add(dt.Rows(iCont)("DSC_TIPO_OPERACAO"))
                    Next
                End If
            End If

            dt = New DataTable

            _oComando.CommandText = Comando.CFOP(String.Empty)
            ' Unlike the combos above, CFOP is cleared before the read and gets no blank entry, so
            ' a failed or empty read leaves it empty.
            CFOPcomboBox.Items.Clear()

            If _oAdo.GenericReadSql(dt, _oComando, "cfop", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For iCont = 0 To dt.Rows.Count - 1
                        CFOPcomboBox.Items.Add(dt.Rows(iCont)("COD_CFOP"))
                    Next
                End If
            End If

            dt = New DataTable

            ' The MVA query is filtered by the current store code. The blank entry is added before
            ' the read, so it exists even when the read returns nothing.
            _oComando.CommandText = StringConexao.Mva(ProPublicas.sCodLoja, "")
            MvacomboBox.Items.Clear()

            MvacomboBox.Items.Add("")
            If _oAdo.GenericReadSql(dt, _oComando, "MVA", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For iCont = 0 To dt.Rows.Count - 1
                        MvacomboBox.Items.Add(dt.Rows(iCont)("DSC_MVA"))
                    Next
                End If
            End If


            dt = New DataTable

            ' This list is built in memory and bound through DataSource, so Text shows the
            ' description while SelectedValue gives the flag code, stored as text.
            dt.Columns.Add("FLG_DESONERADO")
            dt.Columns.Add("DSC_DESONERADO")

            dt.Rows.Add("0", "")
            dt.Rows.Add("1", "Taxi")
            dt.Rows.Add("3", "Produtor Agropecuario")
            dt.Rows.Add("4", "Frotista/Locadora")
            dt.Rows.Add("5", "Diplomatico/Consular")
            dt.Rows.Add("6", "Utilitarios e Motocicletas da Amazonia Ocidental e Areas de Livre Comercio (Resolucao 714/88 e 790/94 – CONTRAN e suas alteracoes)")
            dt.Rows.Add("7", "SUFRAMA")
            dt.Rows.Add("8", "Venda a Orgaos publicos")
            dt.Rows.Add("9", "Outros")
            dt.Rows.Add("10", "Deficiente Condutor (Convenio ICMS 38/12)")
            dt.Rows.Add("11", "Deficiente Nao Condutor (Convenio ICMS 38/12)")
            dt.Rows.Add("12", "Orgao de fomento e desenvolvimento agropecuario")
            dt.Rows.Add("90", "Solicitado pelo Fisco")

            DesoneradoComboBox.DataSource = dt
            DesoneradoComboBox.DisplayMember = "DSC_DESONERADO"
            DesoneradoComboBox.ValueMember = "FLG_DESONERADO"
            ' Index 0 is the "0" row with an empty description, the same default that LimpaTela
            ' restores.
            DesoneradoComboBox.SelectedIndex = 0

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' The alert is closed in Finally, so it goes away even when a read throws.
            Auxiliar.FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Lists COFINS codes for the current direction: "E" when the Entrada radio is checked,
    ''' otherwise "S". When the read returns without throwing, the list has a blank entry first and
    ''' "Adicionar" last, so the last item is not a code.
    ''' </summary>
    Private Sub CarregaCofins()

        Dim dt As New DataTable
        Dim sTipoOperacao As String = String.Empty
        Try

            If EntradaradioButton.Checked Then
                sTipoOperacao = "E"
            Else
                sTipoOperacao = "S"
            End If


            dt = New DataTable

            _oComando.CommandText = StringConexao.TBCofins("", sTipoOperacao)
            CofinscomboBox.Items.Clear()
            CofinscomboBox.Items.Add("")
            If _oAdo.GenericReadSql(dt, _oComando, "Cofins", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For iCont As Integer = 0 To dt.Rows.Count - 1
                        CofinscomboBox.Items.Add(dt.Rows(iCont)("COD_COFINS"))
                    Next
                End If
            End If
            CofinscomboBox.Items.Add("Adicionar")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaCofins", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Works like CarregaCofins but reads PIS codes, ending the list with the same "Adicionar"
    ''' entry.
    ''' </summary>
    Private Sub CarregaPis()
        Dim dt As New DataTable
        Dim sTipoOperacao As String = String.Empty
        Try

            If EntradaradioButton.Checked Then
                sTipoOperacao = "E"
            Else
                sTipoOperacao = "S"
            End If


            dt = New DataTable


            _oComando.CommandText = StringConexao.TBPis("", sTipoOperacao)
            PiscomboBox.Items.Clear()
            PiscomboBox.Items.Add("")
            If _oAdo.GenericReadSql(dt, _oComando, "pis", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    For iCont As Integer = 0 To dt.Rows.Count - 1
                        PiscomboBox.Items.Add(dt.Rows(iCont)("COD_PIS"))
                    Next
                End If
            End If
            PiscomboBox.Items.Add("Adicionar")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaPis", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' If the shared connection is missing, VerDadosInicial is called to set it up and the
    ''' connection is read again. If it is still Nothing, only a notice is shown and loading
    ''' continues.
    ''' </summary>
    Private Sub FormFiscal001_Load(sender As Object, e As EventArgs) Handles MyBase.Load



        Dim dt As New DataTable
        Try

            bPrincipal = False
            _bSelOper = False

            _oComando.Connection = GenericCommand.GenericConnection

            If _oComando.Connection Is Nothing Then
                ProPublicas.VerDadosInicial(Me, _oDados, GenericCommand.GenericConnection, False, True, ProPublicas.sCodLoja, True, False, False, Auxiliar.TipoConexao.SqlServer, False)
                _oComando.Connection = GenericCommand.GenericConnection
                If _oComando.Connection Is Nothing Then
                    MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            ' This order matters: LimpaTela sets DesoneradoComboBox.SelectedIndex to 0, which
            ' throws on an empty list, so the binding made in CarregaCombo must exist first.
            CarregaCombo()
            LimpaTela(False, False)
            ' In add mode, the passed classification is displayed and the F4 handler is run
            ' directly, with placeholder sender and event arguments.
            If _bAdiciona Then
                If Not _drClassificacao Is Nothing Then
                    ClassificacaotextBox.Text = _drClassificacao("DSC_CLASSIFICACAO")
                End If
                F4button_Click(New Object, New EventArgs)
            Else

                ' On multi-store installs, the store picker is shown modally and the chosen codes
                ' are kept in _arrLojas.
                If ProPublicas.bMultiloja Then
                    _frmLojas.ShowDialog(Me)
                    _arrLojas = _frmLojas.arrCodLojas

                End If

                ' In browse mode every field is locked, and VerificaOperacao runs only when a
                ' classification row was passed in.
                Habilita(False, False)

                If Not _drClassificacao Is Nothing Then
                    ClassificacaotextBox.Text = _drClassificacao("DSC_CLASSIFICACAO")
                    VerificaOperacao()
                End If

                ClassificacaotextBox.Select()
                If Not ClassificacaotextBox.Text = String.Empty Then
                    ClassificacaotextBox.SelectAll()
                End If

            End If


            ' _sLoja becomes the first chosen store, or the logged store otherwise.
            ' PesquisaClassificacao filters by _sLoja, so this must run before any search.
            If ProPublicas.bMultiloja AndAlso _arrLojas.Count > 0 Then
                _sLoja = _arrLojas(0)
            Else
                _sLoja = ProPublicas.sCodLoja
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFiscal001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Procedimento para Liberar os Componentes Conforme a Operação Fiscal
    ''' </summary>
    Private Sub Habilita(bHab As Boolean, bF9 As Boolean)
        ' bHab switches all editing controls together. OperacaocomboBox is re-enabled on every
        ' call and is locked only in the branch below.
        Try


            TipoComboBox.Enabled = bHab
            DescricaotextBox.Enabled = bHab
            Cgcpfpanel.Enabled = bHab
            Estadopanel.Enabled = bHab
            IOpanel.Enabled = bHab
            PiscomboBox.Enabled = bHab
            CofinscomboBox.Enabled = bHab
            TributacaocomboBox.Enabled = bHab
            TributacaotextBox.Enabled = bHab
            SituacaocomboBox.Enabled = bHab
            SituacaoTextBox.Enabled = bHab
            OrigemcomboBox.Enabled = bHab
            IpitextBox.Enabled = bHab
            PrincipalcheckBox.Enabled = bHab
            CFOPcomboBox.Enabled = bHab
            MvacomboBox.Enabled = bHab
            DesoneradoComboBox.Enabled = bHab
            DesoneradoTextBox.Enabled = bHab
            OperacaocomboBox.Enabled = True

            ' When F4button is disabled and bF9 is False, the operation combo is locked and Tipo
            ' stays editable even if bHab is False. For example, with bHab False and a
            ' classification whose Principal is "S", only TipoComboBox ends up enabled among the
            ' fields.
            If F4button.Enabled = False AndAlso bF9 = False Then

                OperacaocomboBox.Enabled = False
                TipoComboBox.Enabled = True
                If Not _drClassificacao Is Nothing AndAlso _drClassificacao("Principal").ToString = "S" Then
                    PrincipalcheckBox.Enabled = False
                Else
                    PrincipalcheckBox.Enabled = True
                End If


            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Habilita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub lertela(ByRef sLer As String)
        Try
            ' Joins every editable field into sLer with no separator; Boolean states appear as the
            ' text True or False, and the Desonerado values are trimmed.
            sLer = TipoComboBox.Text & DescricaotextBox.Text & CnpjradioButton.Checked & CpfradioButton.Checked & ForaradioButton.Checked & DentroradioButton.Checked & EntradaradioButton.Checked & _
                  SaidaradioButton.Checked & PiscomboBox.Text & CofinscomboBox.Text & TributacaocomboBox.Text & TributacaotextBox.Text & SituacaoTextBox.Text & SituacaocomboBox.Text & _
                  OrigemcomboBox.Text & IpitextBox.Text & CFOPcomboBox.Text & _
                  MvacomboBox.Text & PrincipalcheckBox.Checked & DesoneradoComboBox.Text.Trim() & DesoneradoTextBox.Text.Trim()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Procedimento para Limpar a Tela para Inclusão
    ''' </summary>
    ''' <param name="bReinicio">Inicio ?</param>
    ''' <param name="bDefault">Define Default para Nova Operacao</param>
    Private Sub LimpaTela(bReinicio As Boolean, bDefault As Boolean)
        ' Restores the defaults: CNPJ, inside-state and Entrada. Rates are shown as "0,00" with a
        ' comma decimal, and the PIS/COFINS labels use four decimals.
        Dim sdsc As String = New [String](String.Empty)
        Try

            DescricaotextBox.Text = String.Empty
            CnpjradioButton.Checked = True
            DentroradioButton.Checked = True
            EntradaradioButton.Checked = True

            TributacaotextBox.Text = "0,00"
            SituacaoTextBox.Text = "0,00"
            IpitextBox.Text = "0,00"
            MvaEstlabel.Text = "0,00"
            MvaIntlabel.Text = "0,00"

            Pislabel.Text = "0,0000"
            Cofinslabel.Text = "0,0000"

            OrigemcomboBox.Text = String.Empty
            PiscomboBox.Text = String.Empty
            CofinscomboBox.Text = String.Empty
            TributacaocomboBox.Text = String.Empty
            SituacaocomboBox.Text = String.Empty
            TipoComboBox.Text = String.Empty
            CFOPcomboBox.Text = String.Empty
            PrincipalcheckBox.Checked = False
            DesoneradoTextBox.Text = "0,00"
            ' This needs DesoneradoComboBox already bound, since index 0 on an empty list throws.
            DesoneradoComboBox.SelectedIndex = 0

            ' A full restart drops the selected classification and its operations, re-enables F4
            ' and F6, and puts the cursor back in the classification box.
            If bReinicio Then
                _drClassificacao = Nothing
                OperacaocomboBox.Items.Clear()
                ClassificacaotextBox.Text = String.Empty
                If F4button.Enabled = False Then
                    F4button.Enabled = True
                End If

                If F6Button.Enabled = False Then
                    F6Button.Enabled = True
                End If

                ClassificacaotextBox.Select()
                ClassificacaotextBox.SelectAll()

            End If
            ' Defaults for a new operation override the radios set above (CPF, inside state,
            ' Saida). Tipo is preselected only if an item's text equals the name from GetNomeTab;
            ' with no match, nothing is selected.
            If bDefault Then
                CnpjradioButton.Checked = False
                CpfradioButton.Checked = True
                ForaradioButton.Checked = False
                DentroradioButton.Checked = True
                EntradaradioButton.Checked = False
                SaidaradioButton.Checked = True
                sdsc = ProPublicas.GetNomeTab("V", "TIPO_OPERACAO", DBNull.Value)
                If Not sdsc = String.Empty Then
                    For iContOrd As Integer = 0 To TipoComboBox.Items.Count - 1
                        If sdsc = TipoComboBox.Items(iContOrd) Then
                            TipoComboBox.SelectedIndex = iContOrd
                            TipoComboBox.Select()
                            Exit For
                        End If
                    Next
                End If

            End If


        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, so the caller's handler shows
            ' them; from Load they reach Load's message box.
            Throw New Exception("Erro LimpaTela" & ControlChars.NewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Funcao Para Verificar se já Existe Operação Cadastrada com o Mesmo Tipo / Operacao
    ''' </summary>
    Private Function Operacao() As Boolean

        ' A local command is used so these parameters do not build up on the shared _oComando. It
        ' needs _drClassificacao set, or the first parameter raises and is rethrown below.
        Dim dt As New DataTable
        Dim oComando As New GenericCommand
        Try

            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = Comando.OperacaoFiscal()
            Operacao = False

            With oComando.Parameters

                .AddWithValue("@CODCLASSIFICACAO", _drClassificacao("COD_CLASSIFICACAO"))
                ' The check uses the logged store code, not _sLoja.
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                ' The flags are sent as letters: S/N for CNPJ or CPF, D/F for inside or outside
                ' the state, and E/S for direction. The type is sent as the code matched to
                ' TipoComboBox's text.
                .AddWithValue("@FLAGCGCPF", IIf(CnpjradioButton.Checked, "S", "N"))
                .AddWithValue("@FLAGESTADO", IIf(DentroradioButton.Checked, "D", "F"))
                .AddWithValue("@FLAGTIPOOPERACAO", ProPublicas.GetCodTab(TipoComboBox.Text, "TIPO_OPERACAO", DBNull.Value, Nothing))
                .AddWithValue("@FLAGOPERACAO", IIf(EntradaradioButton.Checked, "E", "S"))

            End With

            ' Returns True only when the read succeeds, returns a row and the first column of that
            ' row is above zero; a first value of 0 gives False.
            Operacao = (_oAdo.GenericReadSql(dt, oComando, "Operacao", Nothing, True) AndAlso dt.Rows.Count > 0 AndAlso dt.Rows(0)(0) > 0)

        Catch ex As Exception
            Throw New Exception("Operacao" & ControlChars.NewLine & ex.Message)
        End Try


    End Function

    Private Function PesquisaClassificacao(ByVal sDscClassificacao As String) As Boolean
        Dim dt As New DataTable
        Try

            ' The row is cleared first, so a failed or cancelled search leaves no stale
            ' classification.
            _drClassificacao = Nothing

            ' Searches on the trimmed box text filtered by _sLoja, not on the parameter.
            _oComando.CommandText = StringConexao.Classificacao("", Trim(ClassificacaotextBox.Text), "", _sLoja)
            If _oAdo.GenericReadSql(dt, _oComando, "Classificacao", Nothing, True) AndAlso dt.Rows.Count > 0 Then

                ' A single match is taken directly; several matches open a browse list, and the
                ' result is whatever row the user picks there.
                If dt.Rows.Count = 1 Then
                    _drClassificacao = dt.Rows(0)
                Else
                    _drClassificacao = _oBronwser.BrowseTable(dt, "Classificação", Convert.ToChar("S"), False, False, False, True, True, False, False)
                End If

                If _drClassificacao Is Nothing Then
                    PesquisaClassificacao = False
                Else

                    ' On success the typed text is replaced by the full description of the chosen
                    ' row.
                    ClassificacaotextBox.Text = _drClassificacao("DSC_CLASSIFICACAO").ToString

                    PesquisaClassificacao = True
                End If
            End If

            ' If no rows are read or the read fails, the function returns its default False. An
            ' exception is shown and also yields False.
            Exit Function

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaClassificacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Function


#End Region


End Class
