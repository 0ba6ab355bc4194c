' Runs the administrative screen of a point-of-sale terminal. On load it connects to the local
' database and reads the store's terminals. It then fills AdmComboBox with the modules that have
' configuration: NFCe, NFe, SAT, TEF, PBM rows and eCommerce. Picking a module fills AdmListBox
' with that module's operations and reloads TerminalComboBox through CarregaTerminais. F12, Enter
' or a double-click sends the combo text to one Consulta* method, which re-reads the chosen
' terminal and opens the matching dialog or library call. Every query shares the one _oComando,
' whose connection is set at load. bNewNFCe is set on module change and read later by
' ConsultaNfcE.
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.ADOSeven.GenericSql
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.clsEnum
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports ClassNota.Nota
Imports ClassNota
Imports ClassSAT
Imports clsTEF
Imports Auxiliares
Imports ImpressoraFiscal

Public Class FormAdm
#Region "Enumeradores"
    ''' <summary>
    ''' Each value is a position in the legacy NFCe operation list built in
    ''' AdmComboBox_SelectedIndexChanged. ConsultaNfcE compares AdmListBox.SelectedIndex against
    ''' these values, spelled Nfce there, which Visual Basic resolves to this same enum because
    ''' names are case-insensitive.
    ''' </summary>
    Public Enum NFCe
        CancelamentoNfe = 0
        CancelarCupomAberto = 1
        ConfigurarTerminal = 2
        EnviarContigencias = 3
        Inutilizacao = 4
        Reimpressao = 5
    End Enum

    ''' <summary>
    ''' The values follow the order of the six items added for NFe and GNFeDesktopTXT. ConsultaNfe
    ''' switches on the list index, and for the first two values it also passes that index to
    ''' FormNfe as _sIdeTipo.
    ''' </summary>
    Public Enum Nfe
        CancelamentoNfe = 0
        InutilizacaoNfe = 1
        CCeManifestacaoDestinatario = 2
        ReimprimirDanfe = 3
        ManutencaoNumeracao = 4
        ComprovantedeEntrega = 5
    End Enum

    ''' <summary>
    ''' Fourteen values, 0 to 13, one for each item added in the SAT branch of
    ''' AdmComboBox_SelectedIndexChanged, in the same order.
    ''' </summary>
    Public Enum Sat
        AssociarAssinatura = 0
        Ativar = 1
        Atualizar = 2
        Bloquear = 3
        Cancelamento = 4
        CFeComplementar = 5
        ConfigurarTerminal = 6
        Consultar = 7
        ConsultarStatusOperacional = 8
        Desbloquear = 9
        ExtrairLogs = 10
        TesteFimaFim = 11
        Reimpressao = 12
        ExportarXMLs = 13
    End Enum

    ''' <summary>
    ''' The names of this enum, not descriptions, become the TEF list items through Enum.GetNames,
    ''' so the list shows "Administrativo" at index 0.
    ''' </summary>
    Public Enum TEF_Padrao
        Administrativo = 0
    End Enum

    ''' <summary>
    ''' A module is picked by upper-casing these names and comparing them to the combo text with its
    ''' spaces removed. Values after NFCe number themselves, so NFe is 1 and SAT is 2, the numbers
    ''' FormAdm_Load passes to ExisteTerminal. NFe and PBM entries come from database descriptions,
    ''' so they only reach a handler when the description, without spaces, equals one of these names
    ''' or "CONVENIOWS".
    ''' </summary>
    Public Enum Adm
        NFCe = 0
        NFe
        SAT
        EPHARMA
        FARMACIAPOPULAR
        TEF
        WSConvenio
        ElloMais
        GNFeDesktopTXT
        InvoicyWS
        UltraCard
        PrevSaudeWS
        eCommerce
        Omega
        Nada
        Unifacil2
        Ecf
    End Enum

    ''' <summary>
    ''' Positions of the four Epharma list items. ConsultaEpharma maps Consulta to a dialog and each
    ''' of the other three to a function code.
    ''' </summary>
    Public Enum Epharma
        Consulta = 0
        Fechamento = 1
        Inicializacao = 2
        TesteAtividade = 3
    End Enum

    Public Enum MeioPagamentoSeven
        Dinheiro = 1
        Cheque = 2
        Cartao = 3
        Prazo = 4
        Outros = 5
        TEF = 6
        ChequeConsulta = 7
        Normal = 8
        ContaCorrente = 9
        Convenio = 10
        Crediario = 11
    End Enum

#End Region

    ''' <summary>
    ''' GenericReadSql fills the given DataTable from _oComando under a table name and returns True
    ''' on success. Every read in this form goes through it.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' One command object serves all queries. Its Connection is assigned in FormAdm_Load, and each
    ''' reader overwrites CommandText right before calling GenericReadSql.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Lists the active eCommerce integrations and runs their administrative functions.
    ''' FormAdm_Load sets Tela and ConectarEm before checking Ativo.
    ''' </summary>
    Private _oeCommerce As New clseCommerce.eCommerce
    ''' <summary>
    ''' Every terminal of the store, loaded once in FormAdm_Load. ExisteTerminal filters it per
    ''' module, and the new-NFCe branch searches it by machine series.
    ''' </summary>
    Private dtDadosTerminais As New DataTable
    ''' <summary>
    ''' Starts True in FormAdm_Load and turns False when a terminal was passed in.
    ''' ConsultaNFEInvoicyWS uses it to choose the CheckOut or Administrativo screen.
    ''' </summary>
    Private _bAdmin As Boolean
    ''' <summary>
    ''' Reset to False on every module change. It is True only when NFCe is chosen and
    ''' NFCeInvoicyFrameWork.Ativado returns True, and it makes ConsultaNfcE use the framework path
    ''' instead of ImpressoraFiscal.Nfce.
    ''' </summary>
    Private bNewNFCe As Boolean
    ''' <summary>
    ''' When the caller sets this before showing the form, FormAdm_Load offers only the _iTipo
    ''' module plus TEF, PBM and eCommerce. F12 later overwrites it with the code of the chosen
    ''' terminal.
    ''' </summary>
    Public _sTerminal As String
    ''' <summary>
    ''' Read only when _sTerminal is not empty. Only NFCe, NFe and SAT add anything in that mode.
    ''' </summary>
    Public _iTipo As Adm

    ''' <summary>
    ''' Rebuilds the operation list and the terminal combo for the module now shown. Any exception
    ''' becomes a message box, and the list may then be left partly filled.
    ''' </summary>
    Private Sub AdmComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AdmComboBox.SelectedIndexChanged
        Try
            AdmListBox.Items.Clear()
            bNewNFCe = False

            ' Removing spaces and upper-casing lets database text match enum names. For example,
            ' "Convenio WS" becomes "CONVENIOWS" and "NFCe" becomes "NFCE".
            Select Case AdmComboBox.Text.ToUpper.Replace(" ", "").Trim()
                Case Adm.NFCe.ToString.ToUpper.Trim()
                    ' The first argument is the terminal type for ClassAdm.Terminal. NFCe and SAT
                    ' pass "0" and NFe passes "N", the same codes ExisteTerminal uses for
                    ' COD_IMPRESSORA_FISCAL; the other modules pass an empty string.
                    CarregaTerminais("0", _sTerminal)
                    bNewNFCe = NFCeInvoicyFrameWork.Ativado(Nothing)
                    If bNewNFCe = True Then
                        ' The items are enum descriptions, and ConsultaNfcE turns the chosen text
                        ' back into enum_ADM with ToEnumFromDescription. Each description must
                        ' therefore stay unique.
                        For Each enumerador As NFCeInvoicyFrameWork.enum_ADM In [Enum].GetValues(GetType(NFCeInvoicyFrameWork.enum_ADM))
                            AdmListBox.Items.Add(clsEnum.ToDescriptionFromEnum(enumerador))
                        Next

                        ' The machine's series picks the matching terminal in advance. A
                        ' non-numeric or empty series leaves iSerieMaq at 0 and skips this step.
                        Dim sSerieMaq As String = NFCeInvoicyFrameWork.GetSerieMaquina
                        Dim iSerieMaq As Integer
                        Integer.TryParse(sSerieMaq, iSerieMaq)
                        If iSerieMaq > 0 Then
                            ' Pads the series to three digits to match nro_serie; for example "7"
                            ' becomes "007". Only rows whose cod_impressora_fiscal is '0' are
                            ' searched.
                            sSerieMaq = sSerieMaq.PadLeft(3, "0")
                            Dim teste = dtDadosTerminais.Select("nro_serie = " & objSTR.QuotedStr(sSerieMaq, True) & " and cod_impressora_fiscal = '0' ")
                            If teste IsNot Nothing AndAlso teste.Count > 0 Then
                                ' The search text is built as "code - description" from the row.
                                ' FindStringExact returns -1 when no item matches, which clears
                                ' the selection until the check further down sets index 0.
                                TerminalComboBox.SelectedIndex = TerminalComboBox.FindStringExact(teste(0)("cod_terminal").ToString.Trim & " - " & teste(0)("dsc_terminal").ToString.Trim)
                            End If
                            teste = Nothing
                        End If
                    Else
                        ' Legacy operations. Their order must stay equal to the NFCe enum, because
                        ' ConsultaNfcE selects by index on this path.
                        With AdmListBox.Items
                            .Add("Cancelamento")
                            .Add("Cancelar Cupom Aberto")
                            .Add("Configurar Terminal")
                            .Add("Enviar Contigências")
                            .Add("Inutilização")
                            .Add("Reimpressão")
                        End With
                    End If
                    ' dr starts as Nothing, so the terminal row is always looked up by the
                    ' selected code whenever a terminal with a non-empty value is selected.
                    Dim dr As DataRow() = Nothing

                    If dr Is Nothing OrElse dr.Count < 1 Then
                        If TerminalComboBox.SelectedIndex > -1 AndAlso TerminalComboBox.SelectedValue <> String.Empty Then
                            dr = dtDadosTerminais.Select("cod_terminal = " & objSTR.QuotedStr(TerminalComboBox.SelectedValue, True))
                        End If
                    End If

                    ' Copies the terminal's model and series into the framework's shared data, and
                    ' only on the new-NFCe path.
                    If dr IsNot Nothing AndAlso dr.Count > 0 AndAlso bNewNFCe Then
                        NFCeInvoicyFrameWork._oNFCeDados.oNfce.sNumModelo = dr(0)("nro_modelo").ToString.Trim
                        NFCeInvoicyFrameWork._oNFCeDados.oNfce.sNumSerie = dr(0)("nro_serie").ToString.Trim
                    End If
                    If TerminalComboBox.SelectedIndex < 0 Then
                        TerminalComboBox.SelectedIndex = 0
                    End If
                    AdmListBox.SelectedIndex = 0
                ' NFe and GNFeDesktopTXT share one list, whose order follows the Nfe enum.
                ' Terminals are loaded with type "N".
                Case Adm.NFe.ToString.ToUpper.Trim, Adm.GNFeDesktopTXT.ToString.ToUpper.Trim
                    With AdmListBox.Items
                        .Add("Cancelamento Nfe")
                        .Add("Inutilização Nfe")
                        .Add("CC-e e Manifestação do Destinatário")
                        .Add("Reimprimir Danfe")
                        .Add("Manutenção na Numeração")
                        .Add("Comprovante de Entrega")
                    End With
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais("N", _sTerminal)
                ' The order of these fourteen items is the contract ConsultaSAT relies on.
                ' Inserting an item means shifting the Sat enum and its Select Case with it.
                Case Adm.SAT.ToString.ToUpper.Trim()
                    With AdmListBox.Items
                        .Add("Associar Assinatura")
                        .Add("Ativar")
                        .Add("Atualizar")
                        .Add("Bloquear")
                        .Add("Cancelamento")
                        .Add("CFe Complementar")
                        .Add("Configurar Terminal")
                        .Add("Consultar")
                        .Add("Consultar Status Operacional")
                        .Add("Desbloquear")
                        .Add("Extrair Logs")
                        .Add("Teste Fim a Fim")
                        .Add("Reimpressão")
                        .Add("Exportar XMLs")
                    End With
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais("0", _sTerminal)
                ' For each active integration, DadosConfiguracao is loaded with "R" first. The
                ' integration is listed by Descricao only when GetFuncoesAdm reports admin
                ' functions. ConsultaeCommerce later parses that Descricao as an enumeCommerce
                ' name. No item is selected here, and terminals are reloaded only when some
                ' integration is active.
                Case Adm.eCommerce.ToString.Trim.ToUpper
                    If ((_oeCommerce.Ativos IsNot Nothing) AndAlso (_oeCommerce.Ativos.Count > 0)) Then
                        For Each ecommerces In _oeCommerce.Ativos
                            _oeCommerce.DadosConfiguracao(ToEnumFromDescription(Of Publicas.enumeCommerce)(ecommerces.Codigo), "R")
                            Dim emTipo As Type = Nothing
                            If _oeCommerce.GetFuncoesAdm(ToEnumFromDescription(Of Publicas.enumeCommerce)(ecommerces.Codigo), emTipo) Then
                                AdmListBox.Items.Add(ecommerces.Descricao)
                            End If
                        Next

                        CarregaTerminais("", _sTerminal)
                    End If
                ' The order follows the Epharma enum, which ConsultaEpharma switches on by index.
                Case Adm.EPHARMA.ToString.Trim.ToUpper
                    With AdmListBox.Items
                        .Add("Consulta")
                        .Add("Fechamento")
                        .Add("Inicialização")
                        .Add("Teste de Atividade")
                    End With
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais(String.Empty, _sTerminal)
                ' A single item. ConsultaFarmaciaPopular opens FormPbm whatever is selected.
                Case Adm.FARMACIAPOPULAR.ToString.Trim.ToUpper
                    AdmListBox.Items.Add("Cancelamento")
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais(String.Empty, _sTerminal)
                ' The description of each clsInvoicy.enum_ADM value becomes an item, and
                ' ConsultaNFEInvoicyWS passes the chosen text unchanged to
                ' clsInvoicy.Executar_ADM.
                Case Adm.InvoicyWS.ToString.ToUpper.Trim
                    For Each enumerador As clsInvoicy.enum_ADM In [Enum].GetValues(GetType(clsInvoicy.enum_ADM))
                        AdmListBox.Items.Add(clsEnum.ToDescriptionFromEnum(enumerador))
                    Next
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais("N", _sTerminal)
                Case Adm.TEF.ToString.Trim.ToUpper
                    AdmListBox.Items.AddRange([Enum].GetNames(GetType(TEF_Padrao)))
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais(String.Empty, _sTerminal)
                ' The program's own TB_PBM row names it "CONVENIO WS".
                Case Adm.WSConvenio.ToString.Trim.ToUpper, "CONVENIOWS"
                    ' Distinct over the cast values keeps one entry per numeric value, so enum
                    ' members that share a value appear once. The description text is what
                    ' Executar_ADM later receives.
                    For Each enumerador As PBM.clsWSConvenio.enumWSConvenio_ADM In [Enum].GetValues(GetType(PBM.clsWSConvenio.enumWSConvenio_ADM)).Cast(Of PBM.clsWSConvenio.enumWSConvenio_ADM).Distinct
                        AdmListBox.Items.Add(PBM.ClassPBM.GetEnumDescription(enumerador))
                    Next
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais(String.Empty, _sTerminal)
                Case Adm.ElloMais.ToString.Trim.ToUpper
                    For Each enumerador As PBM.clsElloMais.enumElloMais_ADM In [Enum].GetValues(GetType(PBM.clsElloMais.enumElloMais_ADM)).Cast(Of PBM.clsElloMais.enumElloMais_ADM).Distinct
                        AdmListBox.Items.Add(PBM.ClassPBM.GetEnumDescription(enumerador))
                    Next
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais(String.Empty, _sTerminal)
                Case Adm.PrevSaudeWS.ToString.Trim.ToUpper
                    For Each enumerador As PBM.clsPrevSaudeWS.enumPrevSaudeWS_ADM In [Enum].GetValues(GetType(PBM.clsPrevSaudeWS.enumPrevSaudeWS_ADM))
                        AdmListBox.Items.Add(PBM.ClassPBM.GetEnumDescription(enumerador))
                    Next
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais(String.Empty, _sTerminal)
                ' UltraCard and Omega share one operation list. F12 tells them apart by passing
                ' "U" or "O" to ConsultaUltraCard.
                Case Adm.UltraCard.ToString.Trim.ToUpper, Adm.Omega.ToString.Trim.ToUpper
                    For Each enumerador As PBM.clsUltraCard.enumUltraCard_ADM In [Enum].GetValues(GetType(PBM.clsUltraCard.enumUltraCard_ADM)).Cast(Of PBM.clsUltraCard.enumUltraCard_ADM).Distinct
                        AdmListBox.Items.Add(PBM.ClassPBM.GetEnumDescription(enumerador))
                    Next
                    AdmListBox.SelectedIndex = 0
                    CarregaTerminais(String.Empty, _sTerminal)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AdmComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' F9, by button or key, closes the form.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' F12, a double-click on the list and, through the key handlers, Enter and the F12 key all run
    ''' this dispatch.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click, AdmListBox.DoubleClick
        Try
            ' Storing the selected code lets the dialogs opened below, which read _sTerminal, work
            ' on the terminal now chosen.
            _sTerminal = TerminalComboBox.SelectedValue

            ' The warning does not stop the dispatch. Most Consulta methods check
            ' TerminalComboBox.Enabled themselves and do nothing when it is off.
            ' ConsultaeCommerce, ConsultaEpharma and ConsultaFarmaciaPopular do not check it.
            If TerminalComboBox.Enabled = False Then
                If AdmComboBox.Text.ToUpper.Replace(" ", "").Trim() <> String.Empty Then
                    MessageBox.Show(Me, "Terminal inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            Select Case AdmComboBox.Text.ToUpper.Replace(" ", "").Trim()
                Case Adm.eCommerce.ToString.ToUpper.Trim
                    ConsultaeCommerce()
                Case Adm.NFCe.ToString.ToUpper.Trim
                    ConsultaNfcE()
                Case Adm.NFe.ToString.ToUpper.Trim, Adm.GNFeDesktopTXT.ToString.ToUpper
                    ConsultaNfe()
                Case Adm.SAT.ToString.ToUpper.Trim()
                    ConsultaSAT()
                Case Adm.ElloMais.ToString.ToUpper.Trim()
                    ConsultaElloMais()
                Case Adm.EPHARMA.ToString.ToUpper.Trim()
                    ConsultaEpharma()
                Case Adm.FARMACIAPOPULAR.ToString.ToUpper.Trim()
                    ConsultaFarmaciaPopular()
                Case Adm.InvoicyWS.ToString.ToUpper.Trim()
                    ConsultaNFEInvoicyWS()
                Case Adm.PrevSaudeWS.ToString.ToUpper.Trim()
                    ConsultaPrevSaudeWS()
                Case Adm.TEF.ToString.ToUpper.Trim()
                    ConsultaTEF()
                Case Adm.UltraCard.ToString.ToUpper.Trim()
                    ConsultaUltraCard("U")
                Case Adm.Omega.ToString.ToUpper.Trim()
                    ConsultaUltraCard("O")
                Case Adm.WSConvenio.ToString.ToUpper.Trim(), "CONVENIOWS"
                    ConsultaWSConvenio()
                ' With no module in the combo, nothing happens and no message is shown.
                Case String.Empty
                Case Else
                    MessageBox.Show(Me, "Função Não Desenvolvida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds TerminalComboBox from the ClassAdm.Terminal query. The Enabled state it leaves
    ''' behind is what the Consulta methods treat as "a valid terminal is selected". Errors are
    ''' wrapped and rethrown, so the caller's handler shows them.
    ''' </summary>
    Private Sub CarregaTerminais(ByVal sTpTerminal As String, ByVal sTerminal As String)
        Dim dtdados As New DataTable
        Try
            ' Binding an empty table first drops the rows of the previous module. If the new query
            ' returns nothing, the combo stays empty and disabled.
            If TerminalComboBox.Items.Count > 0 Then
                TerminalComboBox.DataSource = New DataTable
            End If

            _oComando.CommandText = ClassAdm.Terminal(sTpTerminal, sCodLoja, AdmComboBox.Text.ToUpper, sTerminal)

            ' Items show the Descricao column, and SelectedValue gives COD_TERMINAL, the code
            ' every Consulta method passes to its queries.
            If _oAdo.GenericReadSql(dtdados, _oComando, "TB_TERMINAIS", Nothing, True) AndAlso dtdados.Rows.Count > 0 Then
                With TerminalComboBox
                    .DataSource = dtdados
                    .DisplayMember = "Descricao"
                    .ValueMember = "COD_TERMINAL"

                End With
                TerminalComboBox.Enabled = True
            Else
                TerminalComboBox.Enabled = False
            End If
        Catch ex As Exception
            Throw New Exception("Erro CarregaTerminais" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' No selection gives Nothing and skips the call. The selected text is parsed by enum name into
    ''' the integration whose administrative function is run.
    ''' </summary>
    Private Sub ConsultaeCommerce()
        If Not String.IsNullOrEmpty(AdmListBox.SelectedItem) Then

            Dim ecommerce = ToEnumFromString(Of Publicas.enumeCommerce)(AdmListBox.SelectedItem.ToString)
            _oeCommerce.FuncaoAdministrativa(ecommerce)
        End If
    End Sub

    'INICIO CONSULTA ELLO MAIS
    Private Sub ConsultaElloMais()
        Try
            If TerminalComboBox.Enabled = True Then
                Dim dt As New DataTable

                _oComando.CommandText = ClassAdm.Geral_DadosTerminal(TerminalComboBox.SelectedValue, sCodLoja)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        Dim Solicitacao As New PBM.ClassPBM.Solicitacao
                        Dim Confirmacao As New PBM.ClassPBM.ConfirmacaoAutorizacao

                        Solicitacao.sCodTerminal = dt.Rows(0)("COD_TERMINAL").ToString.Trim
                        Solicitacao.sCodVendedorSistema = sUser
                        Confirmacao.bTrnOk = False
                        Confirmacao.sMsg = ""

                        PBM.ClassPBM.Executar_ADM(Me, "M", AdmListBox.SelectedItem, "T", Solicitacao, Confirmacao)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAdm-ConsultaElloMais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'FIM CONSULTA ELLO MAIS

    Private Sub ConsultaEpharma()
        ' Dispatches on the list index. Consulta opens FormConsulta and leaves sIdeFuncao empty,
        ' so FormEpharma is not opened. The other three set a function code. Any other index, such
        ' as -1 when nothing is selected, opens FormPbm.
        Dim FormE As PBM.FormEpharma = Nothing
        Dim RetEpharma As New PBM.Epharma.GeralEnvio

        Try
            Select Case AdmListBox.SelectedIndex
                Case Epharma.Consulta
                    Dim FormC As New PBM.FormConsulta
                    FormC._sTerminal = _sTerminal
                    FormC.ShowDialog(Me)
                    Exit Select
                Case Epharma.Fechamento
                    RetEpharma.sIdeFuncao = 20
                    Exit Select
                Case Epharma.Inicializacao
                    RetEpharma.sIdeFuncao = 23
                    Exit Select
                Case Epharma.TesteAtividade
                    RetEpharma.sIdeFuncao = 97
                    Exit Select
                Case Else
                    Dim FormP As New FormPbm
                    FormP._sTerminal = _sTerminal
                    FormP.ShowDialog(Me)
            End Select

            ' FormEpharma only opens when a function code was set. It receives the terminal and
            ' request through the shared PBM.Epharma fields, which are assigned just before the
            ' dialog.
            If Not String.IsNullOrEmpty(RetEpharma.sIdeFuncao) Then
                FormE = New PBM.FormEpharma
                PBM.Epharma._sCodTerminal = _sTerminal
                PBM.Epharma._strEnvio = RetEpharma
                FormE.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "ConsultaEpharma - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The dialog is disposed and this form is shown again if hidden, whether or not an
            ' error occurred.
            If FormE IsNot Nothing Then FormE.Dispose()
            If Not Me.Visible Then Me.Show()
        End Try
    End Sub
    'FIM CONSULTA EPHARMA

    'INICIO CONSULTA PBM
    Private Sub ConsultaFarmaciaPopular()
        Dim VForm As New FormPbm

        Try
            Me.Hide()
            VForm._sTerminal = _sTerminal
            VForm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConsultaFarmaciaPopular", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Show()
        End Try
    End Sub
    'FIM CONSULTA PBM

    'INICIO CONSULTA NFCE
    Private Sub ConsultaNfcE()
        Dim dt As New DataTable
        Dim sPortaCfg As New String(String.Empty)
        Dim sMsgErro As New String(String.Empty)
        Dim sPorta As New String(String.Empty)
        Dim strNFCe As New ProPublicas.DadosNfcE
        Dim strVdaNfcE As New ProPublicas.VendaNfcE
        Dim frmCFE As FormCfe
        Dim frmJust As FormJustificativa
        ' FrmAguarde is set back to Nothing at once. IniciaShow and FechaShowAndNull, or New plus
        ' FechaShow on the legacy path, manage it from here, and the Finally block closes whatever
        ' is still open.
        Dim FrmAguarde As New FrmShowAlert
        FrmAguarde = Nothing

        Try
            If TerminalComboBox.Enabled Then

                _oComando.CommandText = ClassAdm.SelectTerminal(TerminalComboBox.SelectedValue, sCodLoja)

                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        If dt.Rows(0)("NRO_MODELO").ToString.Trim <> String.Empty Then
                            With dt.Rows(0)
                                sPortaCfg = objSTR.RetString(.Item("DSC_AUXILIAR").ToString.Trim, ";", 1).Replace(";", "")
                                sPorta = "COM" & .Item("IDE_PORTA").ToString.Trim

                                ' Converting through Int32 drops leading zeros; for example
                                ' NRO_SERIE "001" becomes 1. A non-numeric series raises an
                                ' exception that the Catch below shows as a message.
                                strNFCe.sNumSerie = Convert.ToInt32(.Item("NRO_SERIE").ToString.Trim)
                                strNFCe.sNumModelo = .Item("NRO_MODELO").ToString.Trim
                            End With

                            If bNewNFCe = True Then
#Region "Novo NFCe"
                                ' The framework keeps its state in shared fields, so the screen, a
                                ' local connection, the terminal, model and series must be set
                                ' before Configurado and the operations read them.
                                NFCeInvoicyFrameWork._oTela = Me
                                NFCeInvoicyFrameWork._tpConexao = TipoConexao.Local
                                NFCeInvoicyFrameWork._sTerminal = TerminalComboBox.SelectedValue
                                NFCeInvoicyFrameWork._oNFCeDados.oNfce.sNumModelo = dt.Rows(0)("nro_modelo").ToString.Trim
                                NFCeInvoicyFrameWork._oNFCeDados.oNfce.sNumSerie = Convert.ToInt32(dt.Rows(0)("nro_serie").ToString.Trim)
                                ' While the terminal is not configured, only ConfigurarTerminal
                                ' may run. Every other operation stops here with a warning.
                                If Not NFCeInvoicyFrameWork.Configurado(True) AndAlso ToEnumFromDescription(Of NFCeInvoicyFrameWork.enum_ADM)(AdmListBox.Text.ToString) <> NFCeInvoicyFrameWork.enum_ADM.ConfigurarTerminal Then
                                    MessageBox.Show(Me, "Necessário Configurar Terminal !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
#End Region
                            End If

                            If bNewNFCe Then
                                Select Case ToEnumFromDescription(Of NFCeInvoicyFrameWork.enum_ADM)(AdmListBox.Text.ToString)
                                    Case NFCeInvoicyFrameWork.enum_ADM.CancelamentoNfe
                                        frmJust = New FormJustificativa
                                        frmJust._sTipo = "C"
                                        frmJust._sSerie = strNFCe.sNumSerie
                                        frmJust.ShowDialog(Me)
                                        ' The cancellation goes on only when the justification
                                        ' dialog left _oNFCeDados.oEventos set. Closing the dialog
                                        ' without doing so ends the case silently.
                                        If NFCeInvoicyFrameWork._oNFCeDados.oEventos IsNot Nothing Then
                                            FechaShowAndNull(FrmAguarde)
                                            ' Any open wait window is closed before a new one is
                                            ' shown, and the new one becomes _oTela so framework
                                            ' messages are parented to it.
                                            IniciaShow(FrmAguarde, "Aguarde Efetuando Cancelamento", Me, 0, True)
                                            NFCeInvoicyFrameWork._oTela = FrmAguarde
                                            If NFCeInvoicyFrameWork.NFCeCancelar Then
                                                IniciaShow(FrmAguarde, "Gravando NFCe", Me, 0, True)
                                                ' Events are recorded only after NFCeCancelar
                                                ' returns True. A failure shows the framework's
                                                ' _sMensagem instead.
                                                NFCeInvoicyFrameWork.GravarNFCeEventos()

                                                FechaShowAndNull(FrmAguarde)
                                                MessageBox.Show(Me, "Cancelamento Realizado com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Else
                                                FechaShowAndNull(FrmAguarde)
                                                MessageBox.Show(Me, "Cancelamento não Realizado !" & vbCrLf & NFCeInvoicyFrameWork._sMensagem, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                    Case NFCeInvoicyFrameWork.enum_ADM.ConfigurarTerminal
                                        NFCeInvoicyFrameWork._oTela = Me
                                        ' Configuration switches the framework to a remote
                                        ' connection, while the other operations run with the
                                        ' local one set above.
                                        NFCeInvoicyFrameWork._tpConexao = TipoConexao.Remoto
                                        NFCeInvoicyFrameWork.NFCeConfigurar()
                                    Case NFCeInvoicyFrameWork.enum_ADM.Inutilizacao
                                        frmJust = New FormJustificativa
                                        frmJust._sTipo = "I"
                                        frmJust._sSerie = strNFCe.sNumSerie
                                        frmJust.ShowDialog(Me)
                                        If NFCeInvoicyFrameWork._oNFCeDados.oEventos IsNot Nothing Then
                                            FechaShowAndNull(FrmAguarde)
                                            IniciaShow(FrmAguarde, "Aguarde Efetuando Inutilização", Me, 0, True)
                                            NFCeInvoicyFrameWork._oTela = FrmAguarde
                                            If NFCeInvoicyFrameWork.NFCeInutilizar Then
                                                FechaShowAndNull(FrmAguarde)
                                                MessageBox.Show(Me, "Inutilização Realizada com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Else
                                                FechaShowAndNull(FrmAguarde)
                                                MessageBox.Show(Me, "Inutilização não Realizada !" & vbCrLf & NFCeInvoicyFrameWork._sMensagem, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                    ' Unlike the branch above, model and series are copied as
                                    ' trimmed text, so a series such as "001" keeps its zeros
                                    ' here.
                                    Case NFCeInvoicyFrameWork.enum_ADM.Reimprimir
                                        Dim frmReimpDanfe As New ImpressoraFiscal.FormReimprimirDanfe
                                        NFCeInvoicyFrameWork._oNFCeDados.oNfce.sNumModelo = dt.Rows(0)("nro_modelo").ToString.Trim
                                        NFCeInvoicyFrameWork._oNFCeDados.oNfce.sNumSerie = dt.Rows(0)("nro_serie").ToString.Trim
                                        frmReimpDanfe.ShowDialog(Me)
                                    Case Else
                                End Select
                            Else
                                '*CONTINGENCIA OFF-LINE
                                Select Case AdmListBox.SelectedIndex
                                    Case Nfce.CancelarCupomAberto
                                        FrmAguarde = New FrmShowAlert
                                        FrmAguarde.lblMSG.Text = "Aguarde Efetuando Cancelamento"
                                        FrmAguarde.Show(Me)
                                        FrmAguarde.Refresh()

                                        strNFCe.sTpMov = "C"

                                        If ImpressoraFiscal.Nfce.CancelaCupomAberto(sMsgErro) = False Then
                                            MessageBox.Show(Me, "Cancelamento Não Realizado." & vbCrLf & sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If

                                        FechaShow(FrmAguarde)
                                    ' FormCfe returns the chosen sale in _strNfcE. A sale already
                                    ' marked "C" is refused, otherwise it is marked "C" for the
                                    ' cancellation.
                                    Case Nfce.CancelamentoNfe
                                        frmCFE = New FormCfe
                                        frmCFE._strNfcE = strNFCe
                                        frmCFE.ShowDialog(Me)
                                        strNFCe = frmCFE._strNfcE

                                        If strNFCe.sTpMov = "C" Then
                                            MessageBox.Show(Me, "Venda Já Cancelada." & vbCrLf & "Cancelamento Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Exit Sub
                                        Else
                                            strNFCe.sTpMov = "C"
                                        End If

                                        strVdaNfcE = frmCFE._strVdaNfcE

                                        ' Stops when no NFCe number was chosen. Because OrElse
                                        ' short-circuits, the warning that stock and cash values
                                        ' are not returned appears only when a number exists, and
                                        ' any answer but Yes stops.
                                        If strNFCe.sNumNfce Is Nothing OrElse strNFCe.sNumNfce = String.Empty OrElse MessageBox.Show(Me, "Nesta Opção Não é Realizada o Retorno no Estoque e Valores de Caixa." & vbCrLf & "Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                                            Exit Sub
                                        End If

                                        ' The justification is optional, and Yes is the default
                                        ' button.
                                        If MessageBox.Show(Me, "Informa Justificativa ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                            frmJust = New FormJustificativa
                                            frmJust._sTipo = strNFCe.sTpMov
                                            frmJust._sSerie = strNFCe.sNumSerie
                                            frmJust.ShowDialog(Me)

                                            strNFCe.sJustificativa = frmJust._sJustifica
                                        End If

                                        FrmAguarde = New FrmShowAlert
                                        FrmAguarde.lblMSG.Text = "Aguarde Efetuando Cancelamento"
                                        FrmAguarde.Show(Me)
                                        FrmAguarde.Refresh()

                                        If ImpressoraFiscal.Nfce.CancelaCupom(strNFCe, sMsgErro) = False Then
                                            MessageBox.Show(Me, "Cancelamento Não Realizado." & vbCrLf & sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Else
                                            sMsgErro = String.Empty
                                            ' A missing protocol becomes "" before GravaNfcEBanco
                                            ' writes the cancellation. If that write fails, the
                                            ' cancellation has already happened and only the
                                            ' database error is reported.
                                            If strNFCe.sProtocolo Is Nothing Then
                                                strNFCe.sProtocolo = ""
                                            End If

                                            Call ProPublicas.GravaNfcEBanco(strNFCe, strVdaNfcE, sMsgErro)
                                            If sMsgErro <> String.Empty Then
                                                MessageBox.Show(Me, "Erro ao Atualizar Banco." & vbCrLf & sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If

                                        FechaShow(FrmAguarde)

                                    Case Nfce.ConfigurarTerminal
                                        Dim frmConf As New FormConfiguracao

                                        frmConf.ShowDialog(Me)
                                    Case Nfce.EnviarContigencias
                                        ' Sends contingency documents for the chosen terminal
                                        ' code.
                                        ImpressoraFiscal.Nfce.CtgValidade(Me, False, TerminalComboBox.SelectedValue)
                                    Case Nfce.Inutilizacao
                                        frmJust = New FormJustificativa
                                        frmJust._sTipo = "I"
                                        frmJust._sSerie = strNFCe.sNumSerie
                                        frmJust.ShowDialog(Me)

                                        ' Justification, first number and last number are all
                                        ' required. If any is empty, the inutilização ends without
                                        ' a message.
                                        If frmJust._sJustifica = String.Empty OrElse frmJust._sNumFim = String.Empty OrElse frmJust._sNumInicio = String.Empty Then Exit Sub

                                        FrmAguarde = New FrmShowAlert
                                        FrmAguarde.lblMSG.Text = "Aguarde Efetuando Inutilização"
                                        FrmAguarde.Show(Me)
                                        FrmAguarde.Refresh()

                                        If ImpressoraFiscal.Nfce.InutilizarCupom(strNFCe.sNumSerie, frmJust._sNumInicio, frmJust._sNumFim, frmJust._sJustifica, sMsgErro) = False Then
                                            MessageBox.Show(Me, "Inutilização Não Realizada." & vbCrLf & sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Else
                                            MessageBox.Show(Me, "Inutilização Realizada com Sucesso.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If

                                        FechaShow(FrmAguarde)
                                    Case Nfce.Reimpressao
                                        frmCFE = New FormCfe
                                        frmCFE._strNfcE = strNFCe
                                        frmCFE.ShowDialog(Me)
                                        strNFCe = frmCFE._strNfcE

                                        ' Reprints only when FormCfe returned an NFCe number.
                                        If strNFCe.sNumNfce IsNot Nothing AndAlso strNFCe.sNumNfce <> String.Empty Then
                                            FrmAguarde = New FrmShowAlert
                                            FrmAguarde.lblMSG.Text = "Aguarde Efetuando Reimpressão"
                                            FrmAguarde.Show(Me)
                                            FrmAguarde.Refresh()

                                            If ImpressoraFiscal.Nfce.Reimprimir(strNFCe, sMsgErro) = False Then
                                                MessageBox.Show(Me, "Impressão Não Realizada." & vbCrLf & sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If

                                            FechaShow(FrmAguarde)
                                        End If

                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                        Else
                            ' Reached when the terminal row has no model; points the user to the
                            ' Terminais module.
                            MessageBox.Show(Me, "Verifique o Terminal Selecionado !" & vbCrLf & "Módulo Terminais->Modelo", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConsultaNfce", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes any wait window still open, including on early Exit Sub paths and after
            ' errors.
            FechaShowAndNull(FrmAguarde)
        End Try
    End Sub
    'FIM CONSULTA NFCE

    'INICIO CONSULTA NFE
    Private Sub ConsultaNfe()
        Dim dt As New DataTable
        Dim dt2 As New DataTable

        Try
            If TerminalComboBox.Enabled Then
                _oComando.CommandText = ClassAdm.SelectTerminal(TerminalComboBox.SelectedValue, sCodLoja)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    If dt.Rows(0)("NRO_MODELO").ToString.Trim <> String.Empty Then
                        dt2 = GetTerminaisByModelo(dt.Rows(0)("NRO_MODELO").ToString.Trim)
                        If dt2 Is Nothing Then
                            Throw New Exception("Terminais não Configurados Corretamente, Verifique !")
                        Else
                            Select Case AdmListBox.SelectedIndex
                                Case Nfe.CancelamentoNfe, Nfe.InutilizacaoNfe
                                    Dim frmNfe As New FormNfe
                                    ' The index is 0 for cancellation or 1 for inutilização, so
                                    ' one FormNfe serves both operations.
                                    frmNfe._sIdeTipo = AdmListBox.SelectedIndex
                                    frmNfe.dtTerminais = dt2
                                    frmNfe._sTerminal = _sTerminal
                                    frmNfe._sNroModelo = dt.Rows(0)("NRO_MODELO").ToString.Trim
                                    frmNfe._sSerie = dt.Rows(0)("NRO_SERIE").ToString.Trim
                                    frmNfe.ShowDialog(Me)
                                Case Nfe.CCeManifestacaoDestinatario
                                    Dim frmEventos As New FormEventos
                                    frmEventos.dtTerminais = dt2
                                    frmEventos._sTerminal = _sTerminal
                                    frmEventos._sSerie = dt.Rows(0)("NRO_SERIE").ToString.Trim
                                    frmEventos._sModelo = dt.Rows(0)("NRO_MODELO").ToString.Trim
                                    frmEventos.ShowDialog(Me)
                                Case Nfe.ManutencaoNumeracao
                                    Dim frmEventos As New ClassNota.FormManutencaoNumeracao
                                    frmEventos.dtTerminais = dt2
                                    frmEventos.sTerminal = _sTerminal
                                    frmEventos.ShowDialog(Me)
                                Case Nfe.ReimprimirDanfe
                                    Dim frmReimpD As New ClassNota.FormReimprimirNFe
                                    frmReimpD.sTerminal = _sTerminal
                                    frmReimpD.ShowDialog(Me)
                                Case Nfe.ComprovantedeEntrega
                                    Dim frmReimpD As New ClassNota.FormComprovanteEntrega
                                    frmReimpD.dtTerminais = dt2
                                    frmReimpD.sTerminal = _sTerminal
                                    frmReimpD.ShowDialog(Me)
                                Case Else
                            End Select
                        End If
                    Else
                        MessageBox.Show(Me, "Modelo Não Configurado, Verifique Módulo Terminais.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConsultaNfe", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'FIM CONSULTA NFE

    'INICIO CONSULTA NFE
    Private Sub ConsultaNFEInvoicyWS()
        Try
            If TerminalComboBox.Enabled Then
                Dim dt As New DataTable

                _oComando.CommandText = ClassAdm.Geral_DadosTerminal(TerminalComboBox.SelectedValue, sCodLoja)

                _oComando.CommandText = ClassAdm.SelectTerminal(TerminalComboBox.SelectedValue, sCodLoja)

                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    If dt.Rows(0)("NRO_MODELO").ToString.Trim <> String.Empty Then
                        Dim _iTela As Nota.enum_TELA
                        ' CheckOut is used when the form was opened for a specific terminal
                        ' (_bAdmin False), Administrativo otherwise.
                        _iTela = IIf(_bAdmin = False, Nota.enum_TELA.CheckOut, Nota.enum_TELA.Administrativo)
                        Dim pStrEnvioConfirmacao As New ClassNota.ClassPublicas.strEnvio
                        Dim pStrRetornoConfirmacao As New ClassNota.ClassPublicas.strResposta

                        ' The request carries "I" as interface code, the module text from the
                        ' combo, the company CNPJ from drEmpresa, and the terminal, user, series
                        ' and model. The response fields start empty.
                        pStrEnvioConfirmacao.sCodInt = "I"
                        pStrEnvioConfirmacao.sDscInt = AdmComboBox.SelectedItem.ToString
                        pStrEnvioConfirmacao.sCNPJEmissor = drEmpresa("NRO_CNPJ").ToString.ToUpper

                        pStrEnvioConfirmacao.sCodTerminal = dt.Rows(0)("COD_TERMINAL").ToString.Trim
                        pStrEnvioConfirmacao.sCodVendedorSistema = sUser
                        pStrEnvioConfirmacao.sSerie = dt.Rows(0)("NRO_SERIE").ToString.Trim
                        pStrEnvioConfirmacao.sModelo = dt.Rows(0)("NRO_MODELO").ToString.Trim

                        pStrRetornoConfirmacao.Status = ""
                        pStrRetornoConfirmacao.Msg = ""

                        '*Executa a tela de ADM do Fornecedor
                        clsInvoicy.Executar_ADM(Me, AdmListBox.SelectedItem, _iTela, pStrEnvioConfirmacao, pStrRetornoConfirmacao)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAdm-ConsultaNFEInvoicyWS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'FIM CONSULTA NFE

    'INICIO CONSULTA PREV SAUDE
    Private Sub ConsultaPrevSaudeWS()
        Try
            If TerminalComboBox.Enabled = True Then
                Dim dt As New DataTable

                _oComando.CommandText = ClassAdm.Geral_DadosTerminal(TerminalComboBox.SelectedValue, sCodLoja)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        Dim Solicitacao As New PBM.ClassPBM.Solicitacao
                        Dim Confirmacao As New PBM.ClassPBM.ConfirmacaoAutorizacao

                        Solicitacao.sCodTerminal = dt.Rows(0)("COD_TERMINAL").ToString.Trim
                        Solicitacao.sCodVendedorSistema = sUser
                        Confirmacao.bTrnOk = False
                        Confirmacao.sMsg = ""

                        PBM.ClassPBM.Executar_ADM(Me, "D", AdmListBox.SelectedItem, "T", Solicitacao, Confirmacao)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAdm-ConsultaPrevSaudeWS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'FIM CONSULTA PREV SAUDE

    'INICIO CONSULTA SAT
    Private Sub ConsultaSAT()
        Dim strImpr As New ClassSAT.SAT.ImpressoraSat
        Dim strVdaSat As New ClassSAT.SAT.VendaSat
        Dim strRet As New ClassSAT.SAT.RetornoSat
        Dim dt As New DataTable
        Dim sTipo As New String(String.Empty)
        Dim bCancSat As Boolean

        Try
            If TerminalComboBox.Enabled Then
                _oComando.CommandText = ClassAdm.DadosTerminal(TerminalComboBox.SelectedValue, sCodLoja)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    strImpr.sTerminal = dt.Rows(0)("COD_TERMINAL").ToString.Trim
                    strImpr.sPorta = dt.Rows(0)("IDE_PORTA").ToString.Trim
                    strImpr.sPortaCfg = dt.Rows(0)("DSC_AUXILIAR").ToString.Trim

                    ' The sale number is always empty here, so Generico and the occurrence log
                    ' below receive an empty sale number.
                    strVdaSat.sNroVda = String.Empty

                    ' Each case is a position in the list filled for SAT, so the Sat enum and the
                    ' order of the .Add calls must stay in step. ExportarXMLs is routed to
                    ' TipoSatOutras.
                    Select Case AdmListBox.SelectedIndex
                        Case Sat.AssociarAssinatura
                            sTipo = ClassSAT.SAT.TipoSat.AssociarAssinatura.ToString
                        Case Sat.Ativar
                            sTipo = ClassSAT.SAT.TipoSat.AtivarSat.ToString
                        Case Sat.Atualizar
                            sTipo = ClassSAT.SAT.TipoSat.AtualizarSoftwareSAT.ToString
                        Case Sat.Bloquear
                            sTipo = ClassSAT.SAT.TipoSat.BloquearSat.ToString
                        Case Sat.Cancelamento
                            Dim frmCFE As New FormCfe
                            frmCFE._bSat = True
                            frmCFE.ShowDialog(Me)

                            strRet = frmCFE._strSat
                            If strRet.sChAcesso IsNot Nothing AndAlso strRet.sChAcesso <> String.Empty Then
                                sTipo = ClassSAT.SAT.TipoSat.CancelarUltimaVenda.ToString
                            End If
                        Case Sat.CFeComplementar
                            Dim frmConf As New FormCFeComplementar
                            frmConf.ShowDialog(Me)
                        Case Sat.ConfigurarTerminal
                            Dim frmConf As New FormConfiguracaoSat
                            frmConf.ShowDialog(Me)
                        Case Sat.Consultar
                            sTipo = ClassSAT.SAT.TipoSat.ConsultarSAT.ToString
                        Case Sat.ConsultarStatusOperacional
                            sTipo = ClassSAT.SAT.TipoSat.ConsultarStatusOperacional.ToString
                        Case Sat.Desbloquear
                            sTipo = ClassSAT.SAT.TipoSat.DesbloquearSat.ToString
                        Case Sat.ExtrairLogs
                            sTipo = ClassSAT.SAT.TipoSat.ExtrairLogs.ToString
                        Case Sat.Reimpressao
                            Dim frmCFE As New FormCfe
                            frmCFE._bSat = True
                            frmCFE._strImpr = strImpr
                            frmCFE.ShowDialog(Me)

                            strRet = frmCFE._strSat
                            If strRet.sChAcesso IsNot Nothing AndAlso strRet.sChAcesso <> String.Empty Then
                                sTipo = ClassSAT.SAT.TipoSat.ReimprimirComprovante.ToString
                            End If
                        Case Sat.TesteFimaFim
                            sTipo = ClassSAT.SAT.TipoSat.TesteFimAFim.ToString
                        Case Sat.ExportarXMLs
                            sTipo = ClassSAT.SAT.TipoSatOutras.ExportarXMLs.ToString
                    End Select

                    If sTipo <> String.Empty Then
                        ' A non-negative code means sTipo names a TipoSatOutras member, which goes
                        ' to GenericoOutras. Among the cases above, only ExportarXMLs is taken
                        ' from that enum.
                        If ToCodEnumFromString(Of ClassSAT.SAT.TipoSatOutras)(sTipo) > -1 Then
                            ClassSAT.SAT.GenericoOutras(Me, ToEnumFromString(Of ClassSAT.SAT.TipoSatOutras)(sTipo))
                        Else
                            If ToEnumFromString(Of ClassSAT.SAT.TipoSat)(sTipo) = ClassSAT.SAT.TipoSat.CancelarUltimaVenda Then
                                bCancSat = False
                                ' Cancellation needs two Yes answers, both with No as the default
                                ' button. The second warns that cash, titles and stock are not
                                ' returned. A No to either exits before Generico runs.
                                If MessageBox.Show(Me, "Confirma Cancelamento da Venda ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes AndAlso MessageBox.Show(Me, "Cancelamento Não Irá Retornar Valores de Caixa, Títulos ou Estoque, Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    bCancSat = True
                                End If

                                If bCancSat = False Then
                                    Exit Sub
                                End If
                            End If
                            ClassSAT.SAT.Generico(Me, ToEnumFromString(Of ClassSAT.SAT.TipoSat)(sTipo), strImpr, Nothing, Nothing, strVdaSat, Nothing, strRet)
                            ' An occurrence of type "K" is logged on the same connection only when
                            ' the operation was a cancellation and ClassSAT.SAT._bRealizou is
                            ' True. It records the user and the returned access key, and a failed
                            ' write only shows a message.
                            If ToEnumFromString(Of ClassSAT.SAT.TipoSat)(sTipo) = ClassSAT.SAT.TipoSat.CancelarUltimaVenda AndAlso ClassSAT.SAT._bRealizou = True AndAlso Util.Registra_Ocor("Usuário " & sUser & " Confirmou Cancelamento SAT Pela Administração (" & ClassSAT.SAT._strRetorno.sChAcesso & ").", objDATA.DToST(Util.PegaData(), False), sCodLoja, "K", strVdaSat.sNroVda, sUser, _oComando.Connection) = False Then
                                MessageBox.Show(Me, "Erro ao Gravar Ocorrência.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        End If
                    End If

                    ' After any operation that reaches this point, the list goes back to its first
                    ' item and takes focus.
                    AdmListBox.SelectedIndex = 0
                    AdmListBox.Select()
                End If
            End If
        Catch ex As Exception
            ' Unlike the other Consulta methods, errors are rethrown, wrapped; F12Button_Click's
            ' handler is what shows them.
            Throw New Exception("Erro ConsultaSat: " & vbCr & vbLf & ex.Message)
        End Try
    End Sub
    'FIM CONSULTA SAT

    'INICIO CONSULTA TEF
    Private Sub ConsultaTEF()
        Dim dt As DataTable = Nothing
        Dim frmT As clsTEF.clsTEF = Nothing
        Dim strRet As clsTEF.clsRetornoComprovante = Nothing
        Dim strCupom As New ImpressoraFiscal.Fiscal.DadosCupom

        Try
            If TerminalComboBox.Enabled Then
                dt = New DataTable
                _oComando.CommandText = ClassAdm.Geral_DadosTerminal(TerminalComboBox.SelectedValue, sCodLoja)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    If FuncaoClass.VerTEFPendente(Me, TerminalComboBox.SelectedValue, dt.Rows(0)) Then
                        Select Case AdmListBox.SelectedIndex
                            ' TEF_Padrao.Administrativo is the only entry.
                            Case TEF_Padrao.Administrativo
                                frmT = New clsTEF.clsTEF(Me)

                                strRet = New clsTEF.clsRetornoComprovante
                                strRet = frmT.TEF_Administrativas(TerminalComboBox.SelectedValue)

                                If strRet._Resultado = "000000" Then

                                    ' The single receipt is wrapped in a one-item list because
                                    ' ImprimirTextoLst takes a list of receipts, along with the
                                    ' terminal row and an empty coupon.
                                    FuncaoClass.ImprimirTextoLst(Me, dt.Rows(0), frmT, New List(Of clsTEF.clsRetornoComprovante)({strRet}), False, "", 0, "", strCupom)

                                End If
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAdm-ConsultaTEF", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The TEF object and its result are set to Nothing on every path, including after an
            ' error.
            If frmT IsNot Nothing Then
                frmT = Nothing
            End If

            If strRet IsNot Nothing Then
                strRet = Nothing
            End If
        End Try
    End Sub
    'FIM CONSULTA TEF

    'INICIO CONSULTA UltraCard
    Private Sub ConsultaUltraCard(ByVal sCodPBM As String)
        Try
            If TerminalComboBox.Enabled = True Then
                Dim dt As New DataTable

                _oComando.CommandText = ClassAdm.Geral_DadosTerminal(TerminalComboBox.SelectedValue, sCodLoja)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        Dim Solicitacao As New PBM.ClassPBM.Solicitacao
                        Dim Confirmacao As New PBM.ClassPBM.ConfirmacaoAutorizacao

                        Solicitacao.sCodTerminal = dt.Rows(0)("COD_TERMINAL").ToString.Trim
                        Solicitacao.sCodVendedorSistema = sUser
                        Confirmacao.bTrnOk = False
                        Confirmacao.sMsg = ""

                        PBM.ClassPBM.Executar_ADM(Me, sCodPBM, AdmListBox.SelectedItem, "T", Solicitacao, Confirmacao)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAdm-ConsultaUltraCard", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'FIM CONSULTA UltraCard

    Private Sub ConsultaWSConvenio()
        Try
            If TerminalComboBox.Enabled = True Then
                Dim dt As New DataTable

                _oComando.CommandText = ClassAdm.Geral_DadosTerminal(TerminalComboBox.SelectedValue, sCodLoja)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_TERMINAL", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        Dim Solicitacao As New PBM.ClassPBM.Solicitacao
                        Dim Confirmacao As New PBM.ClassPBM.ConfirmacaoAutorizacao

                        Solicitacao.sCodTerminal = dt.Rows(0)("COD_TERMINAL").ToString.Trim
                        Solicitacao.sCodVendedorSistema = sUser
                        Confirmacao.bTrnOk = False
                        Confirmacao.sMsg = ""

                        PBM.ClassPBM.Executar_ADM(Me, "B", AdmListBox.SelectedItem, "T", Solicitacao, Confirmacao)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAdm-ConsultaWSConvenio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'FIM CONSULTA WSConvenio

    Private Function ExisteTerminal(ByVal dtDados As DataTable, ByVal sTipo As String) As Boolean
        ExisteTerminal = False

        Dim strWhere As String = ""
        Dim dr As DataRow() = Nothing

        Try
            Select Case sTipo
                Case Adm.NFCe
                    strWhere = "COD_IMPRESSORA_FISCAL = '0' and FLG_TIPO_TERMINAL <> 'S'"
                Case Adm.NFe
                    strWhere = "COD_IMPRESSORA_FISCAL = 'N'"
                Case Adm.SAT
                    strWhere = "COD_IMPRESSORA_FISCAL = '0' and FLG_TIPO_TERMINAL = 'S'"
            End Select

            If strWhere <> "" Then
                dr = dtDados.Select(strWhere)
            End If

            ExisteTerminal = dr IsNot Nothing AndAlso dr.Count > 0
        Catch ex As Exception
            ExisteTerminal = False
            MessageBox.Show(Me, ex.Message, "Erro FormAdm-ExisteTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns the store's terminals of the given model. It returns Nothing when the read fails,
    ''' finds no rows or throws, and ConsultaNfe treats Nothing as a misconfiguration.
    ''' </summary>
    Private Function GetTerminaisByModelo(ByVal sNroModelo As String) As DataTable
        GetTerminaisByModelo = Nothing
        Try
            _oComando.CommandText = ClassAdm.SelectTerminalByModelo(sCodLoja, sNroModelo)

            If _oAdo.GenericReadSql(GetTerminaisByModelo, _oComando, "TB_TERMINAL", Nothing, True) = False OrElse GetTerminaisByModelo Is Nothing OrElse GetTerminaisByModelo.Rows.Count < 1 Then
                GetTerminaisByModelo = Nothing
            End If

        Catch ex As Exception
            GetTerminaisByModelo = Nothing
            MessageBox.Show(Me, "FormAdm-GetTerminaisByModelo: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Connects to the local database, loads all terminals and fills AdmComboBox with the available
    ''' modules. Selecting the first item then loads its operations. With no database, no terminals
    ''' or no module, it warns, and in the last two cases closes the form.
    ''' </summary>
    Private Sub FormAdm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim frmAguarde As FrmShowAlert = Nothing

        Try
            _bAdmin = True

            IniciaShow(frmAguarde, "Conectando na Base de Dados !", Me, 0, True)

            ' If the local connection cannot be made, the form ends loading here and shows no
            ' modules. On success, the shared command is bound to that connection.
            If Not ProPublicas.VerDadosInicial(Nothing, New Util.Server, GenericCommand.GenericConnection, False, False, sCodLoja, False, False, False, TipoConexao.Local, False) Then
                FechaShowAndNull(frmAguarde)
                MessageBox.Show(Me, "Não Foi Possível Conectar no Banco Local!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Else
                _oComando.Connection = GenericCommand.GenericConnection
            End If

            Dim bTerminal As Boolean = False

            IniciaShow(frmAguarde, "Verificando Informações !", Me, 0, True)

            'Preenche dt com os dados do Banco de Dados 
            dtDadosTerminais = New DataTable
            ' An empty terminal argument asks ClassAdm.Geral_DadosTerminal for every terminal of
            ' the store.
            _oComando.CommandText = ClassAdm.Geral_DadosTerminal("", sCodLoja)
            If _oAdo.GenericReadSql(dtDadosTerminais, _oComando, "TB_TERMINAIS", Nothing, True) AndAlso dtDadosTerminais.Rows.Count > 0 Then
                With AdmComboBox
                    ' With a terminal passed in, only the _iTipo module is tested. NFe only sets
                    ' bTerminal, because its entries come from the NFe table below.
                    If _sTerminal <> String.Empty Then
                        _bAdmin = False
                        Select Case _iTipo
                            Case Adm.NFCe
                                If ExisteTerminal(dtDadosTerminais, _iTipo) Then
                                    .Items.Add(Adm.NFCe.ToString())
                                End If
                            Case Adm.NFe
                                bTerminal = ExisteTerminal(dtDadosTerminais, _iTipo)
                            Case Adm.SAT
                                If ExisteTerminal(dtDadosTerminais, _iTipo) Then
                                    .Items.Add(Adm.SAT.ToString())
                                End If
                        End Select
                    Else
                        ' Without a terminal, all three types are tested: 0 is NFCe, 1 is NFe and
                        ' 2 is SAT.
                        If ExisteTerminal(dtDadosTerminais, 0) Then
                            .Items.Add(Adm.NFCe.ToString())
                        End If
                        bTerminal = ExisteTerminal(dtDadosTerminais, 1)
                        If ExisteTerminal(dtDadosTerminais, 2) Then
                            .Items.Add(Adm.SAT.ToString())
                        End If
                    End If
                End With

                ' NFe-type modules are added by their upper-cased DSC_NFE. The combo text is later
                ' matched against Adm names with spaces removed, for example NFE, GNFEDESKTOPTXT
                ' or INVOICYWS.
                If bTerminal Then
                    Dim dt As New DataTable
                    _oComando.CommandText = ClassAdm.SelectNFe("")
                    If _oAdo.GenericReadSql(dt, _oComando, "TB_NFE_DAD", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        For I As Integer = 0 To dt.Rows.Count - 1
                            AdmComboBox.Items.Add(dt.Rows(I)("DSC_NFE").ToString.ToUpper.Trim)
                        Next
                    End If
                End If

                Dim dt1 As New DataTable
                ' TEF is offered when TB_TEF has any row.
                _oComando.CommandText = ClassAdm.SelectTEF("")
                If _oAdo.GenericReadSql(dt1, _oComando, "TB_TEF", Nothing, True) AndAlso dt1.Rows.Count > 0 Then
                    AdmComboBox.Items.Add(Adm.TEF.ToString)
                End If

                ' PBM modules are offered only when the company's COD_RAMO is "M". The code list
                ' includes "M", "D", "U", "O" and "B", the codes the Consulta methods pass to
                ' Executar_ADM.
                If Auxiliares.Publicas.drEmpresa("COD_RAMO").ToString.ToUpper = "M" Then
                    Dim dt2 As New DataTable
                    _oComando.CommandText = ClassAdm.SelectPBM("'F', 'M', 'E', 'D', 'U', 'O', 'B'")
                    If _oAdo.GenericReadSql(dt2, _oComando, "TB_PBM", Nothing, True) AndAlso dt2.Rows.Count > 0 Then
                        For I As Integer = 0 To dt2.Rows.Count - 1
                            AdmComboBox.Items.Add(dt2.Rows(I)("DSC_PBM").ToString.ToUpper.Trim)
                        Next
                    End If
                End If

                ' eCommerce is offered only in single-terminal mode. It is added once, on the
                ' first active integration whose GetFuncoesAdm returns True.
                If _sTerminal <> String.Empty Then
                    _oeCommerce.Tela = Me
                    _oeCommerce.ConectarEm = TipoConexao.Local
                    If _oeCommerce.Ativo Then

                        Dim emTipo As Type = Nothing
                        For Each ecommerces In _oeCommerce.Ativos
                            _oeCommerce.DadosConfiguracao(ToEnumFromDescription(Of Publicas.enumeCommerce)(ecommerces.Codigo), "R")
                            If _oeCommerce.GetFuncoesAdm(ToEnumFromDescription(Of Publicas.enumeCommerce)(ecommerces.Codigo), emTipo) Then
                                AdmComboBox.Items.Add(Adm.eCommerce.ToString.ToUpper)
                                Exit For
                            End If
                        Next
                    End If
                End If

                With AdmComboBox
                    If .Items.Count > 0 Then
                        ' Sorting reorders the items alphabetically. Setting index 0 then raises
                        ' SelectedIndexChanged for the first sorted module, which loads its
                        ' operations and terminals.
                        .Sorted = True
                        .Select()
                        .SelectedIndex = 0
                    Else
                        FechaShowAndNull(frmAguarde)
                        MessageBox.Show(Me, "Sem Configuração para Terminais", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Close()
                    End If
                End With
            Else
                ' Reached when the terminal read fails or returns no rows.
                FechaShowAndNull(frmAguarde)
                MessageBox.Show(Me, "Não Existem Terminais Cadastrados, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Close()
            End If
        Catch ex As Exception
            FechaShowAndNull(frmAguarde)
            MessageBox.Show(Me, ex.Message, "Erro FormAdm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the wait window on every exit, including the early Exit Sub after a failed
            ' connection.
            FechaShowAndNull(frmAguarde)
        End Try
    End Sub

    Private Sub AdmListBox_KeyDown(sender As Object, e As KeyEventArgs) Handles AdmListBox.KeyDown
        Try
            ' Key value 13 is Enter, so pressing it on the list runs the same dispatch as F12.
            If e.KeyValue = 13 Then
                F12Button_Click(New Object, New EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AdmListBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormAdm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' F9 closes the form and F12 runs the dispatch; any other key is ignored.
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
                Case Else
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAdm_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
