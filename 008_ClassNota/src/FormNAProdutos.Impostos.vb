' Edits the tax data of one product line of an NF-e in a Windows Forms dialog. LimparTela resets
' every control, refills the lists, loads configuration and then stores a text snapshot of all
' control values in sGuardaDados. PesquisarProduto looks the product up by its description,
' fetches the fiscal-operation and interstate rows through OperacaoFiscal and passes them to
' AtualizarTelaProdutos. LerImpostos copies an imposto object into the fields, and GravarImposto
' writes the fields back into the object, both through a Nota.strDadosImposto. The recursive
' walkers (ControlesForm, IniciarControles, MontaStringConteudo) enter only controls whose exact
' type is TabControl, TabPage or GroupBox, so a Panel or a derived control class is never
' searched.
#Region "Imports"
Imports Auxiliares.Publicas
Imports ClassNota.ClassPublicas
Imports ClassNota.ClassComando
Imports Almevik
Imports Almevik.ProPublicas
Imports ClassNota.Nota

#End Region

Partial Public Class FormNAProdutos
    Inherits System.Windows.Forms.Form

#Region "Public"
#End Region

#Region "Controles"
#End Region

#Region "Procedures"
    ''' <summary>
    ''' Recursively wires input behaviour into text fields. Types are compared exactly, so a control
    ''' derived from TextBox is skipped. Each call subscribes again, so running it twice on the same
    ''' controls makes every handler fire twice.
    ''' </summary>
    Private Sub ControlesForm(ByVal oControl As Control.ControlCollection)
        For Each child As Control In oControl
            If child.GetType Is GetType(TabControl) OrElse child.GetType Is GetType(TabPage) OrElse child.GetType Is GetType(GroupBox) Then
                ControlesForm(child.Controls)
            ElseIf child.GetType Is GetType(TextBox) OrElse child.GetType Is GetType(MaskedTextBox) Then
                ' A MaskedTextBox keeps this False and is always wired. Only a plain TextBox can
                ' opt out through its own ReadOnly flag.
                Dim blnReadOnly As Boolean = False
                If child.GetType Is GetType(TextBox) Then
                    Dim oTexto As TextBox = child
                    oTexto.CharacterCasing = CharacterCasing.Upper
                    blnReadOnly = oTexto.ReadOnly
                End If
                If blnReadOnly = False Then
                    AddHandler child.Enter, AddressOf EventTextBoxBackColor
                    AddHandler child.Leave, AddressOf EventTextBoxBackColor
                    AddHandler child.KeyPress, AddressOf EventTextBoxBackColor
                    AddHandler child.KeyUp, AddressOf EventTextBoxBackColor
                    ' The handler is chosen by the field's decimal count. For example, 0 gives
                    ' integer validation and 2 gives decimal validation. A negative count gives
                    ' date validation, but only on a MaskedTextBox; a plain TextBox then gets no
                    ' Validated handler.
                    Select Case RetornaDecimais(child)
                        Case 0 : AddHandler child.Validated, AddressOf ValidatedInteger
                        Case Is > 0 : AddHandler child.Validated, AddressOf ValidatedDecimal
                        Case Else
                            If child.GetType Is GetType(MaskedTextBox) Then
                                AddHandler child.Validated, AddressOf ValidatedDate
                            End If
                    End Select
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switches the three product identity fields between locked and editable together. The copies
    ''' from TextBoxcProd mean it must be updated first in each branch.
    ''' </summary>
    Private Sub Desenhar(ByVal bReadOnly As Boolean)
        Try
            If bReadOnly = True Then
                TextBoxcProd.ReadOnly = True
                ' A locked field takes the form's background colour so it does not look like an
                ' input box. Maroon text marks it as fixed.
                TextBoxcProd.BackColor = Me.BackColor
                TextBoxcProd.ForeColor = System.Drawing.Color.Maroon
                TextBoxxProd.ReadOnly = TextBoxcProd.ReadOnly
                TextBoxxProd.BackColor = TextBoxcProd.BackColor
                TextBoxxProd.ForeColor = TextBoxcProd.ForeColor
                TextBoxEAN.ReadOnly = TextBoxcProd.ReadOnly
                TextBoxEAN.BackColor = TextBoxcProd.BackColor
                TextBoxEAN.ForeColor = TextBoxcProd.ForeColor
            Else
                TextBoxcProd.ReadOnly = False
                TextBoxcProd.BackColor = SystemColors.Window
                TextBoxcProd.ForeColor = SystemColors.WindowText
                TextBoxxProd.ReadOnly = TextBoxcProd.ReadOnly
                TextBoxxProd.BackColor = TextBoxcProd.BackColor
                TextBoxxProd.ForeColor = TextBoxcProd.ForeColor
                TextBoxEAN.ReadOnly = TextBoxcProd.ReadOnly
                TextBoxEAN.BackColor = TextBoxcProd.BackColor
                TextBoxEAN.ForeColor = TextBoxcProd.ForeColor
            End If
            ' The CFOP and tax-situation fields get a fixed-width font in both modes.
            TextBoxCFOP.Font = New Font("Courier New", 9)
            TextBoxSituacaoTributaria.Font = New Font("Courier New", 9)
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is not kept
            ' as InnerException.
            Throw New Exception("Desenhar" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the collection's own stored entry that equals sSearch, or sSearch unchanged when
    ''' there is none. An empty collection gives a zero-length array and index -1, so the input
    ''' comes back.
    ''' </summary>
    Private Function FindInAutoComplete(ByVal oDados As AutoCompleteStringCollection, ByVal sSearch As String) As String
        Dim ReturnValue As String = sSearch
        Dim s(oDados.Count - 1) As String
        oDados.CopyTo(s, 0)
        Dim index As Integer = s.ToList.FindIndex(Function(i) i = sSearch)
        If index >= 0 Then
            ReturnValue = oDados(index)
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Collects every tax field as typed into a strDadosImposto. InputDadosImposto then fills the
    ''' ByRef oImp from it. Fields are passed as raw text, so their formatting is whatever the
    ''' Validated handlers left.
    ''' </summary>
    Private Sub GravarImposto(ByRef oImp As NFeSefaz.TNFeInfNFeDetImposto, ByVal sCST As String)
        Dim strImposto As New Nota.strDadosImposto
        With strImposto
            .dpFCP = TextBoxpFCP.Text
            .dpFCPST = TextBoxpFCPST.Text
            .dpICMS = TextBoxICMS.Text
            .dpDif = TextBoxpDif.Text
            .dpICMSST = TextBoxICMSST.Text
            .dpMVAST = TextBoxMVAST.Text
            .dpRedBC = TextBoxRedBCICMS.Text
            .dpRedBCST = TextBoxRedBCICMSST.Text
            .dvBCST = TextBoxBCICMSST.Text
            .dvICMSST = TextBoxvICMSST.Text
            .dvIPI = TextBoxIPIVal.Text
            .sCST = sCST.Trim
            ' Combo items have the form "code - description", as built in LerImpostos. Only the
            ' part RetString yields for separator "-" and position 1 is kept. With no selection,
            ' smodBC keeps its default.
            If ComboBoxModBCICMS.SelectedIndex > -1 Then .smodBC = objSTR.RetString(ComboBoxModBCICMS.Items(ComboBoxModBCICMS.SelectedIndex).ToString, "-", 1).Trim
            If ComboBoxModBCICMSST.SelectedIndex > -1 Then .smodBCST = objSTR.RetString(ComboBoxModBCICMSST.Items(ComboBoxModBCICMSST.SelectedIndex).ToString, "-", 1).Trim
            .sorig = TextBoxOrigem.Text.Trim
            .dpCOFINS = TextBoxCOFINSPer.Text
            .dpPIS = TextBoxPISPer.Text
            .sCSTCOFINS = TextBoxCOFINSCST.Text
            .sCSTPIS = TextBoxPISCST.Text
            .dpFCPUFDest = TextBoxFCPUFDestPer.Text
            .dvFCPUFDest = TextBoxFCPUFDestVal.Text
            .dpICMSUFDest = TextBoxICMSUFDestPer.Text
            .dvICMSUFDest = TextBoxICMSUFDestVal.Text
            .dvBCUFDest = TextBoxBCUFDest.Text
            .dpICMSInter = TextBoxICMSInter.Text
            .dpICMSInterPart = TextBoxICMSInterPart.Text
            .dvICMSUFRemet = TextBoxICMSUFRemet.Text
        End With
        InputDadosImposto(strImposto, oImp)
    End Sub

    ''' <summary>
    ''' Puts fields back to their empty state. A decimal TextBox shows a formatted zero,
    ''' right-aligned. The function sets no return value, so callers use it only for its side
    ''' effects.
    ''' </summary>
    Private Function IniciarControles(ByVal oControl As Control.ControlCollection) As String
        For Each child As Control In oControl
            If child.GetType Is GetType(TabControl) Then
                IniciarControles(CType(child, TabControl).Controls)
            ElseIf child.GetType Is GetType(TabPage) Then
                IniciarControles(CType(child, TabPage).Controls)
            ElseIf child.GetType Is GetType(GroupBox) Then
                IniciarControles(CType(child, GroupBox).Controls)
            ElseIf child.GetType Is GetType(TextBox) Then
                Dim iCasas As Integer = RetornaDecimais(child)
                If iCasas > 0 Then
                    CType(child, TextBox).TextAlign = HorizontalAlignment.Right
                    ' A field with 2 decimals gets FormatDec("0", 2, True) rather than an empty
                    ' string, so later numeric parsing has a value.
                    CType(child, TextBox).Text = objAUX.FormatDec("0", iCasas, True)
                Else
                    CType(child, TextBox).Text = ""
                End If
            ElseIf child.GetType Is GetType(ComboBox) Then
                ' Items are removed, not just deselected, so the combos stay empty until something
                ' repopulates them (LimparTela calls Preenche next).
                CType(child, ComboBox).Items.Clear()
            ElseIf child.GetType Is GetType(RadioButton) Then
                CType(child, RadioButton).Checked = False
            ElseIf child.GetType Is GetType(ListView) Then
                ' ListView.Clear removes columns as well as items.
                CType(child, ListView).Clear()
            ElseIf child.GetType Is GetType(DataGridView) Then
                CType(child, DataGridView).Rows.Clear()
                CType(child, DataGridView).Columns.Clear()
            End If
        Next
    End Function

    ''' <summary>
    ''' Fills the screen from an NF-e imposto object. The decoded values are also kept in
    ''' strImpostoProdutoOriginal for later comparison.
    ''' </summary>
    Private Sub LerImpostos(ByVal oImp As NFeSefaz.TNFeInfNFeDetImposto)
        Dim strImposto As New Nota.strDadosImposto
        Dim sBusca As String
        Dim iIndice As Integer

        GetDadosImposto(strImposto, oImp)
        strImpostoProdutoOriginal = strImposto
        ' The bare CST is shown first and replaced by its full list entry only when one is found.
        TextBoxSituacaoTributaria.Text = strImposto.sCST
        ' Both combos are deselected first, so a value with no matching item leaves no selection
        ' from a previous product.
        ComboBoxModBCICMS.SelectedIndex = -1
        ComboBoxModBCICMSST.SelectedIndex = -1
        If strImposto.sCSTDesc <> String.Empty Then
            sBusca = strImposto.sCST & " - " & strImposto.sCSTDesc.ToUpper
            ' AutoCompleteStringCollection.IndexOf needs the whole "CST - DESCRIPTION" string to
            ' match. The description is upper-cased to match the list entries.
            iIndice = TextBoxSituacaoTributaria.AutoCompleteCustomSource.IndexOf(sBusca)
            If iIndice >= 0 Then TextBoxSituacaoTributaria.Text = TextBoxSituacaoTributaria.AutoCompleteCustomSource(iIndice)
        End If

        If strImposto.smodBCDesc <> String.Empty Then
            sBusca = strImposto.smodBC & " - " & strImposto.smodBCDesc.ToUpper
            ' ComboBox.FindString is a case-insensitive prefix match and returns the first item
            ' that starts with the search text.
            iIndice = ComboBoxModBCICMS.FindString(sBusca)
            If iIndice >= 0 Then ComboBoxModBCICMS.SelectedIndex = iIndice
        End If

        If strImposto.smodBCSTDesc <> String.Empty Then
            sBusca = strImposto.smodBCST & " - " & strImposto.smodBCSTDesc.ToUpper
            iIndice = ComboBoxModBCICMSST.FindString(sBusca)
            If iIndice >= 0 Then ComboBoxModBCICMSST.SelectedIndex = iIndice
        End If
        TextBoxOrigem.Text = strImposto.sorig
        TextBoxICMS.Text = objAUX.FormatDec(strImposto.dpICMS, 2, True)
        TextBoxpDif.Text = objAUX.FormatDec(strImposto.dpDif, 2, True)
        TextBoxRedBCICMS.Text = objAUX.FormatDec(strImposto.dpRedBC, 2, True)
        TextBoxpFCP.Text = objAUX.FormatDec(strImposto.dpFCP, 2, True)
        TextBoxICMSST.Text = objAUX.FormatDec(strImposto.dpICMSST, 2, True)
        TextBoxRedBCICMSST.Text = objAUX.FormatDec(strImposto.dpRedBCST, 2, True)
        TextBoxMVAST.Text = objAUX.FormatDec(strImposto.dpMVAST, 2, True)
        TextBoxBCICMSST.Text = objAUX.FormatDec(strImposto.dvBCST, 2, True)
        TextBoxvICMSST.Text = objAUX.FormatDec(strImposto.dvICMSST, 2, True)
        TextBoxpFCPST.Text = objAUX.FormatDec(strImposto.dpFCPST, 2, True)
        TextBoxIPIVal.Text = objAUX.FormatDec(strImposto.dvIPI, 2, True)

        TextBoxCOFINSCST.Text = strImposto.sCSTCOFINS
        TextBoxCOFINSPer.Text = objAUX.FormatDec(strImposto.dpCOFINS, 2, True)
        TextBoxPISCST.Text = strImposto.sCSTPIS
        TextBoxPISPer.Text = objAUX.FormatDec(strImposto.dpPIS, 2, True)
        ' CalcularIPI runs after PIS and COFINS are filled but before the destination-state fields
        ' are set.
        CalcularIPI("P")
        ' Unlike the fields above, the destination-state and interstate values are assigned
        ' without FormatDec.
        TextBoxFCPUFDestPer.Text = strImposto.dpFCPUFDest
        TextBoxFCPUFDestVal.Text = strImposto.dvFCPUFDest
        TextBoxICMSUFDestPer.Text = strImposto.dpICMSUFDest
        TextBoxICMSUFDestVal.Text = strImposto.dvICMSUFDest
        TextBoxBCUFDest.Text = strImposto.dvBCUFDest
        TextBoxICMSInter.Text = strImposto.dpICMSInter
        TextBoxICMSInterPart.Text = strImposto.dpICMSInterPart
        TextBoxICMSUFRemet.Text = strImposto.dvICMSUFRemet

        ' Lets pending paint and input messages run so the loaded values appear at once.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The order matters: controls are emptied, lists refilled, configuration applied, and only
    ''' then the baseline product name and snapshot are taken.
    ''' </summary>
    Private Sub LimparTela()
        IniciarControles(Me.Controls)
        Preenche()
        BuscarConfiguracao()
        sGuardaxProd = TextBoxxProd.Text ' Guarda o valor inicial do nome do produto.
        sGuardaDados = ""
        ' The snapshot must start empty because MontaStringConteudo only appends.
        MontaStringConteudo(Me.Controls, sGuardaDados)
    End Sub

    ''' <summary>
    ''' Appends a tab-separated "name = value" record for every leaf control to the ByRef sConteudo.
    ''' It sets no return value. Container controls are walked into but not recorded themselves.
    ''' </summary>
    Private Function MontaStringConteudo(ByVal oControl As Control.ControlCollection, ByRef sConteudo As String) As String
        If sConteudo Is Nothing Then sConteudo = ""
        For Each child As Control In oControl
            If child.GetType Is GetType(TabControl) Then
                MontaStringConteudo(CType(child, TabControl).Controls, sConteudo)
            ElseIf child.GetType Is GetType(TabPage) Then
                MontaStringConteudo(CType(child, TabPage).Controls, sConteudo)
            ElseIf child.GetType Is GetType(GroupBox) Then
                MontaStringConteudo(CType(child, GroupBox).Controls, sConteudo)
            ElseIf child.GetType Is GetType(TextBox) Then
                ' For example, a TextBoxICMS holding 18,00 appends "TextBoxICMS = 18,00" followed
                ' by a tab.
                sConteudo &= CType(child, TextBox).Name & " = " & CType(child, TextBox).Text & vbTab
            ElseIf child.GetType Is GetType(ComboBox) Then
                sConteudo &= CType(child, ComboBox).Name & " = " & CType(child, ComboBox).SelectedIndex.ToString & vbTab
            ElseIf child.GetType Is GetType(RadioButton) Then
                sConteudo &= CType(child, RadioButton).Name & " = " & CType(child, RadioButton).Checked.ToString & vbTab
            ElseIf child.GetType Is GetType(ListView) Then
                ' A ListView is recorded as its item count followed by each item's text and ", ".
                sConteudo &= CType(child, ListView).Name & " = " & CType(child, ListView).Items.Count.ToString & ": "
                If CType(child, ListView).Items.Count > 0 Then
                    For Each oItem As ListViewItem In CType(child, ListView).Items
                        sConteudo &= oItem.Text & ", "
                    Next
                End If
                sConteudo &= vbTab
            ElseIf child.GetType Is GetType(DataGridView) Then
                ' Rows.Count can include the new-row placeholder, but that row's cells are skipped
                ' below.
                sConteudo &= CType(child, DataGridView).Name & "=" & CType(child, DataGridView).Rows.Count.ToString & ":"
                If CType(child, DataGridView).Rows.Count > 0 Then
                    For Each oLinha As DataGridViewRow In CType(child, DataGridView).Rows
                        If oLinha.IsNewRow = False Then
                            For Each oColuna As DataGridViewColumn In CType(child, DataGridView).Columns
                                sConteudo &= oLinha.Cells(oColuna.Name).Value & ", "
                            Next
                        End If
                    Next
                End If
                sConteudo &= vbTab
            Else
                ' Any other control type, such as a label, button, MaskedTextBox or Panel, is
                ' recorded by its Text without spaces around "=".
                sConteudo &= child.Name & "=" & child.Text & vbTab
            End If
        Next
    End Function

    ''' <summary>
    ''' Looks up the fiscal-operation row and then the interstate row for the product. Each ByRef
    ''' row is assigned only when its query returns data, so it stays as passed in otherwise. dPer
    ''' starts as the product's own taxation percentage and is replaced by the operation row's value
    ''' when that row exists. It is then the key of the interstate query.
    ''' </summary>
    Private Sub OperacaoFiscal(ByRef drProdImp As DataRow, ByRef drProdInter As DataRow, ByVal sEstado As String, ByVal sCnpj As String, ByVal drProd As DataRow)
        Dim dPer As Decimal
        Try
            dPer = drProd("PER_TRIBUTACAO")
            ' The shared command is reset so parameters from an earlier query do not carry into
            ' this text-only query.
            _oComando.Parameters.Clear()
            ' Returns are coded "D" and everything else "V". Outgoing notes are coded "S" and
            ' incoming notes "E".
            _oComando.CommandText = SelectOperacaoFiscal(drProd("DSC_CLASSIFICACAO").ToString,
                                                         If(_finNFe = enumfinNFe.NFeDevolucaoRetorno, "D", "V"),
                                                         If(_tpNf = enumtpNf.NFeSaida, "S", "E"),
                                                         sEstado,
                                                         sCnpj,
                                                         ProPublicas.sCodLoja,
                                                         drProd("COD_PRODUTO").ToString,
                                                         _TUf.ToString)
            Dim oData As New DataTable : Dim oErro As Exception = Nothing
            If _oAdo.GenericReadSql(oData, _oComando, "TB_OPERACAO_FISCAL", oErro, True) AndAlso oData.Rows.Count > 0 Then
                ' Only the first returned row is used.
                drProdImp = oData.Rows(0)
                dPer = drProdImp("PER_TRIBUTACAO")
            End If

            _oComando.CommandText = InterEstadual()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                .AddWithValue("@UF", _TUf.ToString)
                .AddWithValue("@FLGOPERACAO", If(_tpNf = enumtpNf.NFeSaida, "S", "E"))
                .AddWithValue("@PERORIGEM", dPer)
            End With
            oData = New DataTable
            oErro = Nothing
            If _oAdo.GenericReadSql(oData, _oComando, "TB_INTER_ESTADUAL", oErro, True) AndAlso oData.Rows.Count > 0 Then
                drProdInter = oData.Rows(0)
            End If
        Catch ex As Exception
            Throw New Exception("OperacaoFiscal: " & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Searches the product by the description typed in TextBoxxProd while a wait form is shown. It
    ''' returns True only when PsqProduto succeeds and actually returns a row.
    ''' </summary>
    Private Function PesquisarProduto() As Boolean
        Dim oDR As DataRow = Nothing
        Dim oDRFiscal As DataRow = Nothing
        Dim oDRInterestad As DataRow = Nothing
        Dim objFrm As Auxiliares.FrmShowAlert = Nothing
        Dim blnOK As Boolean = False
        Try
            Const sMsg = "Aguarde, Consultando Produto !"
            Dim sMsgErro As String = ""
            Dim sEstado, sCnpj As String
            Dim strPadrao As PadraoSelecao = Nothing
            Dim bImportouProduto As Boolean = False
            Auxiliares.Auxiliar.IniciaShow(objFrm, sMsg, CType(Me, Form), 0, True)
            blnOK = PsqProduto(TextBoxxProd.Text.Trim, "A", True, strPadrao, oDR, _oComando, ProPublicas.sCodLoja, bImportouProduto, True, True, False, False, False, False, "", "P") AndAlso oDR IsNot Nothing
            ' No message is shown when the search fails but a product was imported.
            If blnOK = False AndAlso bImportouProduto = False Then sMsgErro = "Produto Não Localizado"
            If blnOK = True Then
                ' A destination document longer than 11 characters gives "S". For example, an
                ' 11-digit CPF gives "N" and a 14-digit CNPJ gives "S".
                sCnpj = If(_DocumentoDestino.Length > 11, "S", "N")
                ' "F" means the note's UF differs from the company's UF (out of state) and "D"
                ' means the same state.
                sEstado = If(_TUf.ToString <> drEmpresa("UF").ToString, "F", "D")
                OperacaoFiscal(oDRFiscal, oDRInterestad, sEstado, sCnpj, oDR)
                AtualizarTelaProdutos(oDR, oDRFiscal, oDRInterestad)
            ElseIf sMsgErro <> String.Empty Then
                MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            ' Errors are shown here and not rethrown.
            MessageBox.Show(Me, ex.Message, "Erro (PesquisarProduto)", MessageBoxButtons.OK)
        Finally
            ' The wait form is closed on every path, including after an error.
            Auxiliares.Auxiliar.FechaShow(objFrm)
        End Try
        Return blnOK
    End Function
#End Region

End Class
