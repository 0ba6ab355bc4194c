' Loads the store's configuration rows into the settings form's fields and writes edited fields
' back as the text returned by LandeZaOn.GravaConfig and LandeZaOn.DeleteConfiguracao. Preenche
' reads all rows for ProPublicas.sCodLoja into _dtConfig and hands that table to the Verifica*
' fillers. It then stores a snapshot of the screen in _sTabela. Verifica compares a fresh snapshot
' with _sTabela and offers to save. The Grava* functions call Alterou for each setting and append
' output only for settings whose on-screen value differs from the loaded one. The fillers must
' therefore run before the snapshot, and the snapshot before any save.
Imports System.Net.Mail
Imports System.IO.Ports
Imports System.Data
Imports System.Text
Imports Conexao.ADOSeven
Imports Conexao.TConexao
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Integracao
Imports ClassNota.NotaFiscal
Imports System.Security.Cryptography
Imports Sped.clsIBPT
Imports System.ServiceModel

Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

#Region "Codigo Valnevik"

    ''' <summary>
    ''' Builds the save output for the integration-related fields (error file, budget, trace,
    ''' loyalty and integration settings), all of type OUTROS and scoped to the whole store with an
    ''' empty terminal. It returns one appended line per changed setting, or an empty string when
    ''' Alterou reports no change.
    ''' </summary>
    Private Function GravaVALNEVIK() As String

        Dim str As StringBuilder = New StringBuilder
        Dim sValor As String = New String(String.Empty)

        Try

            ' Each block follows the same pattern. Alterou receives the same section, key, type,
            ' terminal and value that GravaConfig later gets, so the change check and the write
            ' always refer to the same configuration row.
            If (Alterou("Erro", "Arquivo", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, ValnevikArquivoTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Erro", "Arquivo", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, ValnevikArquivoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("Geral", "Grava Orcamento", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, GravaOrcTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "Grava Orcamento", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, GravaOrcTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("Geral", "LOGTRACE", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, valnevikLogTraceTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "LOGTRACE", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, valnevikLogTraceTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("Geral", "OBDALIN", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, ValnevikObdalinTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "OBDALIN", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, ValnevikObdalinTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' SelectedIndex is stored into a String, and any index below 1 is saved as empty. For
            ' example, no selection gives "-1", which becomes empty; the first item gives "0",
            ' which also becomes empty; the third item gives "2", which is kept. So the first
            ' entry and no selection both mean no value.
            sValor = TipoFidelComboBox.SelectedIndex
            If (Convert.ToInt32(sValor) < 1) Then sValor = String.Empty
            If (Alterou("FIDELIDADE", "TIPO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, sValor)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "TIPO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, sValor, ProPublicas.sUser))
            End If

            If (Alterou("FIDELIDADE", "ENDERECO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, EndFideTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "ENDERECO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, EndFideTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("FIDELIDADE", "TOKEN", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, TokenFideTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "TOKEN", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, TokenFideTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("FIDELIDADE", "TRACE", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, FidelidadeLogTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "TRACE", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, FidelidadeLogTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' The integration type uses the same mapping as the loyalty type: index 0 or no
            ' selection is saved as an empty string.
            sValor = TipoIntegracaoComboBox.SelectedIndex
            If (Convert.ToInt32(sValor) < 1) Then sValor = String.Empty
            If (Alterou("INTEGRACAO", "TIPO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, sValor)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "INTEGRACAO", "TIPO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, sValor, ProPublicas.sUser))
            End If

            If (Alterou("INTEGRACAO", "ENDERECO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, EndIntegracaoTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "INTEGRACAO", "ENDERECO", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, EndIntegracaoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("INTEGRACAO", "TOKEN", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, TokenIntegracaoTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "INTEGRACAO", "TOKEN", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, TokenIntegracaoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("INTEGRACAO", "TRACE", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, IntegracaoLogTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "INTEGRACAO", "TRACE", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, IntegracaoLogTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' The TLS index is not mapped to empty. It goes through as its number, so no selection
            ' is written as "-1" and the first item as "0".
            If (Alterou("INTEGRACAO", "TLS", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, TlsComboBox.SelectedIndex)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "INTEGRACAO", "TLS", RalraRo.Constantes.FLG_TIPO_CAMPO.OUTROS, String.Empty, TlsComboBox.SelectedIndex, ProPublicas.sUser))
            End If

            ' The text holds one line per changed setting, in the order of the blocks above. If
            ' nothing changed, it is an empty string.
            GravaVALNEVIK = str.ToString()

        Catch ex As Exception
            ' Errors are rethrown as a plain Exception. Its message starts with the function name,
            ' then a new line, then the inner message.
            Throw New Exception("Erro GravaValneVik - " & vbNewLine & ex.Message)
        End Try

    End Function

#End Region

#Region "Codigo Terminais"

    ''' <summary>
    ''' Builds the save output for the general terminal-screen settings in the same way as
    ''' GravaVALNEVIK, but mostly with type LISTA. It also covers one grid-backed section that is
    ''' rewritten as a whole. Only changed settings add lines to the returned text.
    ''' </summary>
    Private Function GravaTerminais() As String

        Dim str As StringBuilder = New StringBuilder
        Dim sValor As String = New String(String.Empty)

        Try

            If (Alterou("CODIGO DE BARRA", "TIPO DE BARRA", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, TipoBarraTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CODIGO DE BARRA", "TIPO DE BARRA", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, TipoBarraTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("EMAIL", "Mensagem Padrao", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, MsgPadraoTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EMAIL", "Mensagem Padrao", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, MsgPadraoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("EMAIL", "Com Copia", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, MsgCopiaTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EMAIL", "Com Copia", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, MsgCopiaTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("EMAIL", "Validade da Proposta", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, MsgValidadeTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EMAIL", "Validade da Proposta", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, MsgValidadeTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("EMAIL", "SSL", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, SSLTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EMAIL", "SSL", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, SSLTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("FINANCEIRO", "Cartao Quitado Automaticamente", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, CartaoQuitadoTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FINANCEIRO", "Cartao Quitado Automaticamente", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, CartaoQuitadoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' Only this key is scoped to the selected terminal in _sTerminal. Every other setting
            ' in this function uses an empty terminal and so applies to the whole store.
            If (Alterou("GERAL", "ATENDIMENTO SEM ESTOQUE", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, _sTerminal, ASemEstoqueTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "GERAL", "ATENDIMENTO SEM ESTOQUE", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, _sTerminal, ASemEstoqueTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("GERAL", "Identifica Dependente", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, GeralIdentificaTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "GERAL", "Identifica Dependente", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, GeralIdentificaTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("GERAL", "FORCA CPF", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, ValorCpfTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "GERAL", "FORCA CPF", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, ValorCpfTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' This message is the only entry here saved with type TEXTO instead of LISTA. Alterou
            ' must get the same type to find the loaded row.
            If (Alterou("GERAL", "MENSAGEM DE ECONOMIA NO CUPOM", RalraRo.Constantes.FLG_TIPO_CAMPO.TEXTO, String.Empty, TextBoxEconomiaCupom.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "GERAL", "MENSAGEM DE ECONOMIA NO CUPOM", RalraRo.Constantes.FLG_TIPO_CAMPO.TEXTO, String.Empty, TextBoxEconomiaCupom.Text.Trim, ProPublicas.sUser))
            End If

            ' The grid section is compared as one unit. If any row differs, the delete for the
            ' whole section is appended first, then one write per grid row. Rows removed from the
            ' grid therefore disappear, and an empty grid leaves only the delete. The delete line
            ' must come before the writes so the new rows are not wiped.
            If (Alterou("Impressao Por Endereco", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, ImpressaoDataGridView, "1")) Then
                str.AppendLine(LandeZaOn.DeleteConfiguracao(ProPublicas.sCodLoja, "Impressao Por Endereco", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty))
                Dim i As Integer
                For i = 0 To ImpressaoDataGridView.RowCount - 1
                    ' Column 1 supplies the key and column 2 the value of each row, so each grid
                    ' row becomes one configuration entry under this section.
                    str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Impressao Por Endereco", ImpressaoDataGridView.Rows.Item(i).Cells(1).Value, RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, CType(ImpressaoDataGridView.Rows.Item(i).Cells(2).Value, String), ProPublicas.sUser))
                Next i
            End If

            If (Alterou("ORCAMENTO", "PESQUISA ORCAMENTO", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, PesquisaOrcTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "ORCAMENTO", "PESQUISA ORCAMENTO", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, PesquisaOrcTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If (Alterou("Ticket", "Desconto", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, TicketDescTextBox.Text.Trim)) Then
                str.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Ticket", "Desconto", RalraRo.Constantes.FLG_TIPO_CAMPO.LISTA, String.Empty, TicketDescTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' Same result rule as GravaVALNEVIK: the appended lines, or empty when no setting
            ' changed.
            GravaTerminais = str.ToString()

        Catch ex As Exception
            Throw New Exception("Erro GravaTerminais - " & vbNewLine & ex.Message)
        End Try

    End Function

#End Region

#Region "Subrotinas"

    ''' <summary>
    ''' Sets help tooltips that list the codes each field accepts. vbCr separates the lines shown in
    ''' each tooltip.
    ''' </summary>
    Private Sub IniciarComponentes()

        _tpHelp.SetToolTip(TextBoxFFLayout, "0 - (DEFAULT)" & vbCr & "H - Projeto HB" & vbCr & "A - Alternativo")
        _tpHelp.SetToolTip(AlteraValorTextBox, "S - Usa % Quando Valor Digitado Menor" & vbCr & "N - (DEFAULT)" & vbCr & "A - Assume Valor Digitado")
        _tpHelp.SetToolTip(TextBoxImpostoIBPT, "De Olho no Imposto (Base Única)" & vbCr & "   S - Atualizar Tabela IBPT" & vbCr & "   N - Não Atualizar")
        _tpHelp.SetToolTip(TEditDuracaoTelaLogin, "Tempo Logado no Sistema" & vbCr & "   0 - Solicita Sempre" & vbCr & "   9 - Valor em Minutos")

        ' Forces upper case on this field and routes its key presses to EventTextBoxKeys. Each
        ' call of this method attaches one more KeyPress handler.
        TextBoxEmpresa5_msgprodpertorc.CharacterCasing = CharacterCasing.Upper
        AddHandler TextBoxEmpresa5_msgprodpertorc.KeyPress, AddressOf Me.EventTextBoxKeys

    End Sub

    ''' <summary>
    ''' Opens FormFiltraControles modally, with this form as both owner and target. The reference is
    ''' cleared once the dialog closes, and any exception from the dialog is ignored here.
    ''' </summary>
    Private Sub LocalizarControles()

        Try
            Dim oFiltra = New FormFiltraControles
            oFiltra.oFormControles = Me
            Call oFiltra.ShowDialog(Me) : oFiltra = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reloads the configuration for the current store and fills the form from it. When bTerminal
    ''' is True, only the checkout, commission and terminal fields are refreshed, which suits a
    ''' terminal change. When it is False, company, online, ObdaLin, ValneVik and the default
    ''' directory are filled as well. It always ends by taking the screen snapshot that Verifica
    ''' compares against.
    ''' </summary>
    Private Sub Preenche(bTerminal As Boolean)

        Try

            ' A new table replaces the old one, so the fillers and later Alterou checks see only
            ' rows from this read.
            _dtConfig = New DataTable() : _drConfig = Nothing
            _oComando.CommandText = LandeZaOn.Configuracao(ProPublicas.sCodLoja)

            ' The row count is checked only after a successful read. If the read fails or returns
            ' no rows, no field is touched, but the snapshot below is still taken.
            If (_oAdo.GenericReadSql(_dtConfig, _oComando, "Config", Nothing)) AndAlso (_dtConfig.Rows.Count > 0) Then

                Call VerificaCheckout(_dtConfig)
                Call VerificaComissao(_dtConfig)
                ' These three fillers run on every call; the ones inside the next block run only
                ' for a full load.
                Call VerificaTerminais(_dtConfig)

                If (Not bTerminal) Then

                    Call VerificaEmpresa(_dtConfig)
                    Call VerificaOnline(_dtConfig)
                    Call VerificaObdaLin(_dtConfig)
                    Call VerificaValneVik(_dtConfig)

                    ' This lookup does not go through RetornaRow. It has no COD_TERMINAL condition
                    ' and uses type TpC, so any matching row is accepted, and the first match is
                    ' used.
                    _drConfig = _dtConfig.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = 'Diretorio' AND DSC_CHAVE = 'Diretorio Default' AND FLG_TIPO = '" & ClasseConfiguracao.TipoCampo.TpC & "'")
                    If (_drConfig.Length > 0) Then
                        DiretorioDefaultTextBox.Text = _drConfig(0)("DSC_VALOR").ToString()
                    Else
                        DiretorioDefaultTextBox.Text = String.Empty
                    End If

                End If

            End If

            ' The snapshot is taken after all fields are filled, so values loaded from the
            ' database do not count as user edits.
            Call VerTela(_sTabela)

        Catch ex As Exception
            Throw New Exception("Erro Preenche - " & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the rows of the current store that match section, key, type and terminal exactly,
    ''' using a DataTable.Select filter built by concatenation. For example, ("BOLETO", "BANCO",
    ''' "2", "03") matches only terminal 03's bank entry. With no match the array is empty, which
    ''' callers test with Length.
    ''' </summary>
    Private Function RetornaRow(dtDados As DataTable, sSecao As String, sChave As String, sTipo As String, sTerminal As String) As DataRow()

        Try
            Return dtDados.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = '" & sSecao & "' AND DSC_CHAVE = '" & sChave & "' AND FLG_TIPO = '" & sTipo & "' AND COD_TERMINAL = '" & sTerminal & "'")
        Catch ex As Exception
            Throw New Exception("RetornaRow - " & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>The program's own setting (type 1) of that section and key, for the store and no terminal.</summary>
    Private Function RetornaRow(dtDados As DataTable, sSecao As String, sChave As String) As DataRow()
        Return RetornaRow(dtDados, sSecao, sChave, "1", String.Empty)
    End Function
    ''' <summary>
    ''' Same filter without the key, so it returns every row of the section for that type and
    ''' terminal.
    ''' </summary>
    Private Function RetornaRow(dtDados As DataTable, sSecao As String, sTipo As String, sTerminal As String) As DataRow()

        Try
            Return dtDados.Select("COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DSC_SECAO = '" & sSecao & "' AND FLG_TIPO = '" & sTipo & "' AND COD_TERMINAL = '" & sTerminal & "'")
        Catch ex As Exception
            Throw New Exception("RetornaRow - " & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Closes the form, rethrowing any failure with the method name prefixed.
    ''' </summary>
    Private Sub Sair()

        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair - " & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Detects unsaved edits by comparing a new screen snapshot in _sTela with the _sTabela taken
    ''' at load time. If the user answers No, or GravaDados returns False, nothing is reread and
    ''' _sTabela keeps its old value, so the next check finds the same difference again.
    ''' </summary>
    Private Sub Verifica()

        Try

            Call VerTela(_sTela)

            If (_sTela <> _sTabela) Then

                If (MessageBox.Show(Me, "Deseja Gravar as Alterações?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = vbYes) Then

                    If (GravaDados()) Then
                        ' After a save, the configuration is read again into a new table, so Alterou
                        ' compares with what was saved, and only the commission fields are refreshed.
                        ' The snapshot is then retaken, so the saved state counts as unchanged.
                        _dtConfig = New DataTable()
                        _oComando.CommandText = LandeZaOn.Configuracao(ProPublicas.sCodLoja)
                        Call _oAdo.GenericReadSql(_dtConfig, _oComando, "Config", Nothing) : Call VerificaComissao(_dtConfig)
                        Call VerTela(_sTabela)
                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro Verifica - " & vbNewLine & ex.Message)
        End Try

    End Sub

#End Region

#Region "Funcoes"

    ''' <summary>
    ''' Fills the boleto, barcode, checkout, F3, stock, cash withdrawal and auxiliary screen fields
    ''' from the type 2 rows of the terminal chosen in TerminalComboBox. For each field, the first
    ''' matching DSC_VALOR is used, and a missing row clears the field; only the boleto address has
    ''' its own default.
    ''' </summary>
    Private Sub VerificaCheckout(dtConfig As DataTable)

        Dim dRow() As DataRow
        Dim sTerminal As String = String.Empty

        Try

            If (TerminalComboBox.Text.Trim <> String.Empty) Then
                ' The terminal code is the text before the first hyphen, trimmed. For example, "03
                ' - Caixa" gives "03". Text without a hyphen makes IndexOf return -1, so Substring
                ' throws and the error is rethrown below.
                sTerminal = TerminalComboBox.Text.Substring(0, TerminalComboBox.Text.IndexOf("-")).Replace("-", "").Trim
            End If

            ' With no terminal selected, none of the fields below are changed, so they keep
            ' whatever they showed before.
            If (sTerminal <> String.Empty) Then

                ' The type is passed as the number 2, which becomes "2" in the filter string, so
                ' only terminal-scoped rows are read.
                dRow = RetornaRow(dtConfig, "BOLETO", "BANCO", 2, sTerminal)
                If dRow.Length > 0 Then
                    CodigoBancoTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : CodigoBancoTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "BOLETO", "AGENCIA", 2, sTerminal)
                If dRow.Length > 0 Then
                    AgenciaTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : AgenciaTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "BOLETO", "CONTA", 2, sTerminal)
                If dRow.Length > 0 Then
                    ContaTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : ContaTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "BOLETO", "CARTEIRA", 2, sTerminal)
                If dRow.Length > 0 Then
                    CarteiraTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : CarteiraTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "BOLETO", "ENDERECO", 2, sTerminal)
                If dRow.Length > 0 Then
                    ' A missing boleto address row is filled with a fixed service address instead
                    ' of being cleared. That default then enters the screen snapshot like any
                    ' loaded value.
                    EnderecoApiTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : EnderecoApiTextBox.Text = "https://app.boletocloud.com"
                End If

                dRow = RetornaRow(dtConfig, "BOLETO", "TOKEN", 2, sTerminal)
                If dRow.Length > 0 Then
                    TokenTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : TokenTextBox.Text = String.Empty
                End If

                'Codigo De Barra
                dRow = RetornaRow(dtConfig, "CODIGO DE BARRA", "TIPO DE BARRA", 2, sTerminal)
                If dRow.Length > 0 Then
                    BarraTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : BarraTextBox.Text = String.Empty
                End If

                'Check-Out
                dRow = RetornaRow(dtConfig, "CHECK-OUT", "HORARIO REDUCAO Z", 2, sTerminal)
                If dRow.Length > 0 Then
                    HorarioReducaozTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : HorarioReducaozTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "CHECK-OUT", "IDENTIFICACAO DE CPF", 2, sTerminal)
                If dRow.Length > 0 Then
                    IdentificacaocpfTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : IdentificacaocpfTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "CHECK-OUT", "QTDE VALOR TOTAL PESO", 2, sTerminal)
                If dRow.Length > 0 Then
                    QtdeValorTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : QtdeValorTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "CHECK-OUT", "VENDA CARTAO COM AUTORIZACAO", 2, sTerminal)
                If dRow.Length > 0 Then
                    VendaCartaoTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : VendaCartaoTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "CHECK-OUT", "PBM COM RECEITA", 2, sTerminal)
                If dRow.Length > 0 Then
                    PbmReceitaTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : PbmReceitaTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "CHECK-OUT", "ATUALIZAR IBPT", 2, sTerminal)
                If dRow.Length > 0 Then
                    TextBoxImpostoIBPT.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : TextBoxImpostoIBPT.Text = String.Empty
                End If

                'F3
                dRow = RetornaRow(dtConfig, "F3", "INFORMA PRODUTO", 2, sTerminal)
                If dRow.Length > 0 Then
                    InformaProdutoTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : InformaProdutoTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "GERAL", "VENDA SEM ESTOQUE", 2, sTerminal)
                If dRow.Length > 0 Then
                    VSemEstoqueTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : VSemEstoqueTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "SANGRIA", "VALOR MAXIMO", 2, sTerminal)
                If dRow.Length > 0 Then
                    ValorMaxTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : ValorMaxTextBox.Text = String.Empty
                End If
                ' The maximum withdrawal value, including an empty one, goes through
                ' objAUX.FormatDec with 2 and True before it is shown.
                ValorMaxTextBox.Text = objAUX.FormatDec(ValorMaxTextBox.Text, 2, True)

                'Telas Auxiliares
                dRow = RetornaRow(dtConfig, "TELAS AUXILIARES", "EXECUTAR NO CHECKOUT", 2, sTerminal)
                If dRow.Length > 0 Then
                    ExecutaNoCheckoutTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : ExecutaNoCheckoutTextBox.Text = String.Empty
                End If

                dRow = RetornaRow(dtConfig, "TELAS AUXILIARES", "ENTREGA", 2, sTerminal)
                If dRow.Length > 0 Then
                    EntregaTextBox.Text = dRow(0).Item("DSC_VALOR").ToString
                Else : EntregaTextBox.Text = String.Empty
                End If

            End If

        Catch ex As Exception
            ' The error message carries the prefix "VerificaSeteShop", not this method's name, so
            ' logged errors from this filler start with that text.
            Throw New Exception("VerificaSeteShop - " & vbNewLine & ex.Message)
        End Try

    End Sub

#End Region


End Class
