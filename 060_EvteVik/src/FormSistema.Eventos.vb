' Event handlers for a Windows Forms settings screen. Four grids (discount range, address, margin,
' print-by-address) are filled by "add" buttons that either update the row whose key matches or
' append a new one. Link labels open outside configuration screens: eCommerce, NFe/Invoicy, other
' integrations, PBM, TEF and PIX. Several of them are scoped to a terminal code taken from
' TerminalComboBox text before the first "-" and kept in the shared field _sTerminal. F9/F12 and a
' terminal change call Verifica, and a terminal change then calls Preenche(True). The two Alterou
' overloads compare what is on screen with the stored rows in _dtConfig.
Imports Auxiliares
Imports ClassNota.ClassPublicas
Imports ClassNota.clsInvoicy

Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One command object is shared by the NFe queries, so each query clears its parameter list
    ''' before adding its own.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql

    Private _sTela As New String(String.Empty)
    Private _sTabela As New String(String.Empty)
    ''' <summary>
    ''' Shared terminal code, written by the terminal links and the combo click. F9/F12 reset it to
    ''' empty.
    ''' </summary>
    Private _sTerminal As New String(String.Empty)
    Private _sNota As New String(String.Empty)

    ''' <summary>
    ''' Stored configuration rows read by both Alterou overloads through DataTable.Select. They use
    ''' the columns COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, COD_TERMINAL and DSC_VALOR.
    ''' </summary>
    Private _dtConfig As New DataTable
    Private _oData As New Auxiliares.Data

    Private _tpHelp As New ToolTip

    Public Sub New()
        InitializeComponent()
        ' Lets the form see key events before the focused control does.
        Me.KeyPreview = True
        Me.ControlBox = True
        Me.MinimizeBox = True
        Me.MaximizeBox = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Configurações"
        ' Set after InitializeComponent, so the designer size becomes the smallest size the user
        ' can resize to.
        MinimumSize = New Size(Width, Height)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp = MyBase.CreateParams
            ' ORs one extra window class style into the base styles, keeping every bit the base
            ' class already set.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

#Region "DataGrids"
    ''' <summary>
    ''' Upserts a discount-range row. Column 1 holds the key built from the two range boxes and
    ''' column 2 holds the commission percent. The loop does not stop at the first match, so every
    ''' row with that key gets the new percent.
    ''' </summary>
    Private Sub AddDescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDescButton.Click
        Dim sLinha As String
        Dim bAtual As Boolean
        Try
            ' Key format is "From;To;" with a trailing semicolon. For example, From "0" and To
            ' "10" give "0;10;". The comparison is exact text, so "0;10;" and "00;10;" count as
            ' different ranges.
            sLinha = DescontoDeTextBox.Text.Trim & ";" & DescontoAteTextBox.Text.Trim & ";"
            If DescontoDataGridView.RowCount > 0 Then
                For i = 0 To DescontoDataGridView.RowCount - 1
                    With DescontoDataGridView.Rows(i)
                        If sLinha = .Cells(1).Value Then
                            bAtual = True
                            .Cells(2).Value = PerComissaoDTextBox.Text.Trim
                        End If
                    End With
                Next
            Else
                bAtual = False
            End If
            ' The input boxes are cleared only when a new row is added. After an update the typed
            ' values stay on screen.
            If Not bAtual Then
                DescontoDataGridView.Rows.Add("COMISSAO - DESCONTO", sLinha, PerComissaoDTextBox.Text.Trim)
                DescontoDeTextBox.Text = String.Empty
                DescontoAteTextBox.Text = String.Empty
                PerComissaoDTextBox.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AddDescButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same upsert as the discount grid, keyed on a part of the address combo text.
    ''' Publicas.objSTR.RetString extracts that part using the "-" separator and position 1.
    ''' </summary>
    Private Sub AddEnderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddEnderButton.Click
        Dim sLinha As String
        Dim bAtual As Boolean
        Try
            sLinha = Publicas.objSTR.RetString(EnderecoComboBox.Text, "-", 1)
            If EnderecoDataGridView.RowCount > 0 Then
                For i = 0 To EnderecoDataGridView.RowCount - 1
                    With EnderecoDataGridView.Rows(i)
                        If sLinha = .Cells(1).Value Then
                            bAtual = True
                            .Cells(2).Value = PerComissaoETextBox.Text.Trim
                        End If
                    End With
                Next
            Else
                bAtual = False
            End If
            If Not bAtual Then
                EnderecoDataGridView.Rows.Add("COMISSAO - ENDERECO", sLinha, PerComissaoETextBox.Text.Trim)
                EnderecoComboBox.Text = String.Empty
                PerComissaoETextBox.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AddEnderButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same upsert pattern for margin ranges, using the same "From;To;" key format as the discount
    ''' grid.
    ''' </summary>
    Private Sub AddMargemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMargemButton.Click
        Dim sLinha As String
        Dim bAtual As Boolean
        Try
            sLinha = MargemDeTextBox.Text.Trim & ";" & MargemAteTextBox.Text.Trim & ";"
            If MargemDataGridView.RowCount > 0 Then
                For i = 0 To MargemDataGridView.RowCount - 1
                    With MargemDataGridView.Rows(i)
                        If sLinha = .Cells(1).Value Then
                            bAtual = True
                            .Cells(2).Value = PerComissaoMTextBox.Text.Trim
                        End If
                    End With
                Next
            Else
                bAtual = False
            End If
            If Not bAtual Then
                MargemDataGridView.Rows.Add("COMISSAO - MARGEM", sLinha, PerComissaoMTextBox.Text.Trim)
                MargemDeTextBox.Text = String.Empty
                MargemAteTextBox.Text = String.Empty
                PerComissaoMTextBox.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AddMargemButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ImpressaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpressaoButton.Click
        Dim sLinha As String
        Dim bAtual As Boolean
        Try
            ' The key is the untrimmed combo text, so leading or trailing spaces make a different
            ' key.
            sLinha = EndProdComboBox.Text
            If ImpressaoDataGridView.RowCount > 0 Then
                For i = 0 To ImpressaoDataGridView.RowCount - 1
                    With ImpressaoDataGridView.Rows(i)
                        If sLinha = .Cells(1).Value Then
                            bAtual = True
                            .Cells(2).Value = ImpressoraTextBox.Text.Trim
                        End If
                    End With
                Next
            Else
                bAtual = False
            End If
            If Not bAtual Then
                ImpressaoDataGridView.Rows.Add("IMPRESSAO POR ENDERECO", sLinha, ImpressoraTextBox.Text.Trim)
                EndProdComboBox.Text = String.Empty
                ImpressoraTextBox.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImpressaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Buttons"
    ''' <summary>
    ''' The button is disabled while it runs so a second click cannot re-enter. F9 closes the form
    ''' only after Verifica returns. If Verifica throws, the form stays open and the Catch
    ''' re-enables the button.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                ' Clearing _sTerminal first keeps a terminal picked earlier through the combo or a
                ' terminal link from staying in the shared field.
                _sTerminal = String.Empty
                Verifica()
                Me.Close()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Same guard and reset as F9, but the form stays open afterwards.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                _sTerminal = String.Empty
                Verifica()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

#Region "Configurar eCommerce"
    Private Sub llblConfigurareCommerce_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblConfigurareCommerce.LinkClicked
        Dim oeCommerce As New clseCommerce.eCommerce
        Try
            ' Tela and ConectarEm are set before Ativo is read, so the check and Configurar both
            ' run against this form and the local connection.
            oeCommerce.Tela = Me
            oeCommerce.ConectarEm = Auxiliares.Auxiliar.TipoConexao.Local
            If oeCommerce.Ativo Then
                oeCommerce.Configurar()
            Else
                MessageBox.Show("Nenhum eCommerce ATIVO !" & vbNewLine & "Verifique Tabelas Auxiliares", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro-llblConfigurareCommerce", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oeCommerce = Nothing
        End Try

    End Sub

#End Region

#Region "Configuracao Invoicy"
    ''' <summary>
    ''' Looks up the store's NFe manager row with status "A" and code "I", then passes its COD_NFE
    ''' and DSC_NFE to Executar_Configuracao. If the read fails or returns no rows, nothing is shown
    ''' and nothing happens.
    ''' </summary>
    Private Sub llblConfigurarNFe_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblConfigurarNFe.LinkClicked

        Dim dtLoja As New DataTable
        Dim _xEnvio As New strEnvio
        Dim _xResposta As New strResposta

        _oComando.CommandText = Almevik.StringConexao.SelectGerenciadorNFe("S;T;")
        With _oComando.Parameters

            ' Clear is needed because _oComando is a shared field. Without it, parameters from
            ' earlier clicks would pile up on the command.
            .Clear()
            .AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja)
            .AddWithValue("@statusnfe", "A")
            .AddWithValue("@codnfe", "I")

        End With

        Dim dtNFe As New DataTable()

        If _oAdo.GenericReadSql(dtNFe, _oComando, "TB_NFE_CAD") Then
            If dtNFe.Rows.Count > 0 Then
                _xEnvio.sCodInt = dtNFe.Rows(0)("COD_NFE").ToString.Trim
                _xEnvio.sDscInt = dtNFe.Rows(0)("DSC_NFE").ToString.Trim
                _xEnvio.tpConexao = Auxiliares.Auxiliar.TipoConexao.Local
                Executar_Configuracao(Me, 0, _xEnvio, _xResposta)
            End If
        End If

    End Sub

#End Region

#Region "Configuracao Invoicy por Terminal"
    ''' <summary>
    ''' Terminal-scoped version of the NFe setup. With no usable terminal it still goes on after the
    ''' notice, passing an empty sCodTerminal so the settings apply to operations without a
    ''' terminal.
    ''' </summary>
    Private Sub llblConfigurarNFeTerminal_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblConfigurarNFeTerminal.LinkClicked

        Dim dtLoja As New DataTable
        Dim _xEnvio As New strEnvio
        Dim _xResposta As New strResposta

        If Me.TerminalComboBox.Text <> String.Empty AndAlso Me.TerminalComboBox.Text.IndexOf("-") >= 0 Then
            _sTerminal = Me.TerminalComboBox.Text
            ' Takes the text before the first dash. For example, "12-CAIXA" gives "12". Text that
            ' starts with a dash, such as "-CAIXA", gives "".
            _sTerminal = _sTerminal.Substring(0, _sTerminal.IndexOf("-")).Replace("-", "")
        Else
            _sTerminal = ""
        End If

        If _sTerminal = "" Then
            MessageBox.Show("As Informações Cadastradas, serão Utilizadas nas" & vbNewLine &
                        "Operações que não Possuírem Identificação de Terminal !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        _oComando.CommandText = Almevik.StringConexao.SelectGerenciadorNFe("S;T;")
        With _oComando.Parameters

            .Clear()
            .AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja)
            .AddWithValue("@statusnfe", "A")
            .AddWithValue("@codnfe", "I")

        End With

        Dim dtNFeEmit As DataTable = New DataTable()

        If _oAdo.GenericReadSql(dtNFeEmit, _oComando, "TB_NFE_CAD") Then
            If dtNFeEmit.Rows.Count > 0 Then
                _xEnvio.sCodInt = dtNFeEmit.Rows(0)("COD_NFE").ToString.Trim
                _xEnvio.sDscInt = dtNFeEmit.Rows(0)("DSC_NFE").ToString.Trim
                _xEnvio.sCodTerminal = _sTerminal
                _xEnvio.tpConexao = Auxiliares.Auxiliar.TipoConexao.Local
                Executar_ConfiguracaoAdicionais(Me, 0, _xEnvio, _xResposta)
            End If
        End If

    End Sub

#End Region

#Region "Configurar Outras Integrações"

    Private Sub llblConfigurarOutrasIntegracoes_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblConfigurarOutrasIntegracoes.LinkClicked

        ' The object is built outside the Try, so an exception from its constructor is not caught
        ' by this handler.
        Dim objIntegracao As New Integracao.ClassIntegracoes(Me, Auxiliares.Auxiliar.TipoConexao.Local)

        Try
            objIntegracao.Configurar()
        Catch objExcept As Exception
            MessageBox.Show("llblConfigurarOutrasIntegracoes: " & vbNewLine & objExcept.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            objIntegracao = Nothing
        End Try

    End Sub

#End Region

#Region "Configurar PBM"
    Private Sub llblConfigurarPBM_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblConfigurarPBM.LinkClicked
        Try
            Dim oFormConfigPBM As New PBM.FormConfigPBM
            ' Resets the shared PBM terminal before opening the dialog, so it opens for the
            ' general (no terminal) configuration instead of the last terminal chosen.
            PBM.CfgPbmPublic._sTerminal = ""
            oFormConfigPBM.ShowDialog(Me)
            ' Dispose is called here because a form shown with ShowDialog is not disposed when it
            ' closes.
            oFormConfigPBM.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro-llblConfigurarPBM", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "Configurar TEF"
    Private Sub llblConfigurarTEF_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblConfigurarTEF.LinkClicked
        Try
            Dim oFormConfigTEF = New FormConfigTEF
            ' The TEF screen also clears the PBM shared terminal field before it opens.
            PBM.CfgPbmPublic._sTerminal = ""
            oFormConfigTEF.ShowDialog(Me)
            oFormConfigTEF.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro-llblConfigurarTEF", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Configurar PBM por terminal"
    ''' <summary>
    ''' Needs combo text containing a dash. Text such as "-X" gives an empty terminal, and then
    ''' nothing opens and no message is shown.
    ''' </summary>
    Private Sub llblConfigurarPBMTerminal_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblConfigurarPBMTerminal.LinkClicked

        Try
            If Me.TerminalComboBox.Text <> String.Empty AndAlso Me.TerminalComboBox.Text.IndexOf("-") >= 0 Then
                _sTerminal = Me.TerminalComboBox.Text
                _sTerminal = _sTerminal.Substring(0, _sTerminal.IndexOf("-")).Replace("-", "")
                If _sTerminal <> "" Then
                    Dim oFormConfigPBM As New PBM.FormConfigPBM
                    PBM.CfgPbmPublic._sTerminal = _sTerminal
                    oFormConfigPBM.ShowDialog(Me)
                    oFormConfigPBM.Dispose()
                End If
            Else
                MessageBox.Show("Necessário Informar o Terminal", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro-llblConfigurarPBMTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "Configurar PIX por terminal"
    Private Sub llblConfigurarPIXTerminal_LinkClicked(ByVal sender As Object,
                                                     ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblConfigurarPIXTerminal.LinkClicked
        Dim _frmConfigPIX As FormConfigPIX = Nothing
        Try

            ' Unlike the other terminal links, this one trims the combo text before and after
            ' cutting at the dash.
            If TerminalComboBox.Text.Trim <> String.Empty AndAlso TerminalComboBox.Text.IndexOf("-") >= 0 Then
                _sTerminal = TerminalComboBox.Text.Trim
                _sTerminal = _sTerminal.Substring(0, _sTerminal.IndexOf("-")).Replace("-", "").Trim
                If _sTerminal <> String.Empty Then
                    ' lstTerminais holds every combo item cut at its first dash and trimmed. For
                    ' example, "07 - LOJA" becomes "07", and an item with no dash is kept whole.
                    _frmConfigPIX = New FormConfigPIX With {.lstTerminais = TerminalComboBox.Items.Cast(Of Object).Select(Function(x) x.ToString.Split("-")(0).Replace("-", "").Trim).ToList(),
                                                            .sTerminal = _sTerminal}
                    _frmConfigPIX.ShowDialog(Me)
                End If
            Else
                MessageBox.Show("Necessário Informar o Terminal", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro-llblConfigurarPIXTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Finally disposes the PIX form even when ShowDialog throws.
            If _frmConfigPIX IsNot Nothing Then
                _frmConfigPIX.Dispose()
                _frmConfigPIX = Nothing
            End If
        End Try

    End Sub
#End Region

#End Region

#Region "ComboBox"
    ''' <summary>
    ''' Updates _sTerminal only when the text has a dash. Otherwise the previous value is kept.
    ''' </summary>
    Private Sub TerminalComboBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TerminalComboBox.Click
        Try
            If Me.TerminalComboBox.Text <> String.Empty AndAlso Me.TerminalComboBox.Text.IndexOf("-") >= 0 Then
                _sTerminal = Me.TerminalComboBox.Text
                _sTerminal = _sTerminal.Substring(0, _sTerminal.IndexOf("-")).Replace("-", "")
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalComboBox_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TerminalComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TerminalComboBox.SelectedIndexChanged
        Try
            If TerminalComboBox.Text.Trim <> String.Empty Then
                ' Verifica runs before Preenche(True) is called. This handler does not set
                ' _sTerminal itself.
                Verifica()
                Preenche(True)

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region

#Region "Alterou"
    ''' <summary>
    ''' Single-value change check. It filters _dtConfig on store, section, key, type and terminal,
    ''' then compares only the first match's DSC_VALOR with the current value. The comparison is
    ''' exact and untrimmed, so stored "10" against current "10 " counts as changed.
    ''' </summary>
    Private Function Alterou(ByVal sSecao As String, ByVal sChave As String, ByVal sTipo As String, ByVal sTerminal As String, ByVal sValorAtual As String) As Boolean

        Dim drSel() As DataRow

        Try
            Alterou = False
            drSel = _dtConfig.Select("COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "' AND DSC_SECAO = '" & sSecao & "' AND " &
                                                                             "DSC_CHAVE = '" & sChave & "' AND " &
                                                                             "FLG_TIPO = '" & sTipo & "' AND " &
                                                                             "COD_TERMINAL = '" & sTerminal & "'")
            If drSel.Length > 0 Then
                If drSel(0)("DSC_VALOR").ToString <> sValorAtual Then
                    Alterou = True
                End If
            ElseIf sValorAtual.Trim <> String.Empty Then
                Alterou = True
            End If
        Catch ex As Exception
            ' Callers receive the original message prefixed with "Alterou - ".
            Throw New Exception("Alterou - " & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Grid change check. It selects every stored row for the store, section and type, across all
    ''' terminals and keys. Only sTipoGrid "1" is compared; any other value returns False.
    ''' </summary>
    Private Function Alterou(ByVal sSecao As String, ByVal sTipo As String,
                              ByVal dadosGrid As DataGridView, ByVal sTipoGrid As String) As Boolean

        Dim drSel() As DataRow
        Dim nAlt As Integer
        Dim sValorAtual As New String(String.Empty)
        Dim sChaveAtual As New String(String.Empty)
        Dim bAchou As Boolean

        Try
            Alterou = False
            drSel = _dtConfig.Select("COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "' AND " &
                                     "DSC_SECAO = '" & sSecao & "' AND FLG_TIPO = '" & sTipo & "'")

            Select Case sTipoGrid
                Case "1"
                    ' Quick exits: nothing stored but the grid has rows, or rows stored but the
                    ' grid is empty.
                    If drSel.Count = 0 AndAlso dadosGrid.Rows.Count > 0 Then
                        Alterou = True
                        Exit Function
                    ElseIf drSel.Count > 0 AndAlso dadosGrid.Rows.Count = 0 Then
                        Alterou = True
                        Exit Function
                    End If
                    ' Each grid row must find a stored row with the same key (column 1) and value
                    ' (column 2). A key found with a different value, or a key not found at all,
                    ' returns True right away. Only the first stored row with that key is checked.
                    For i As Integer = 0 To dadosGrid.RowCount - 1
                        bAchou = False
                        sChaveAtual = dadosGrid.Rows(i).Cells(1).Value
                        sValorAtual = dadosGrid.Rows(i).Cells(2).Value
                        For j As Integer = 0 To drSel.Count - 1
                            If drSel(j)("DSC_CHAVE").ToString = sChaveAtual Then
                                nAlt += 1
                                bAchou = True
                                If drSel(j)("DSC_VALOR").ToString = sValorAtual Then
                                    Exit For
                                End If
                                Alterou = True
                                Exit Function
                            End If
                        Next
                        If bAchou = False Then
                            Alterou = True
                            Exit Function
                        End If
                    Next
                    ' nAlt counts grid rows that matched, which catches stored rows missing from
                    ' the grid. For example, stored A, B, C against grid A, B with equal values
                    ' gives nAlt 2 versus 3, so True. Grid rows are not checked for duplicates:
                    ' stored A, B against grid A, A gives 2 = 2, so False.
                    Alterou = nAlt <> drSel.Count
                Case Else

            End Select
        Catch ex As Exception
            Throw New Exception("Alterou - " & vbNewLine & ex.Message)
        End Try

    End Function
#End Region
End Class
