' Supports the standalone invoice screen: it loads store settings, resets and redraws the
' controls, deletes checked rows, picks rows through a checkbox grid dialog and recomputes each
' item's interstate ICMS data. LimparTela runs the reset in order: it drops oProdutos, blanks
' inputs with IniciarControles, reads settings with BuscarConfiguracao, rebuilds columns with
' Desenhar, fills combos with Preenche, then records the screen into sGuardaDados with
' MontaStringConteudo. DeletarChavesReferenciadas finds products in oProdutos by the subitem
' positions that Desenhar's column order sets. LerImpostos reads the selected document type and
' purpose combos, so those must already be filled and selected.
Imports System.IO
Imports Auxiliares

Partial Public Class FormNotasAvulsas
    Inherits System.Windows.Forms.Form

    'PRODUTOS

    Private Sub AlteraEstoque(ByVal sMode As String)

        Try
            ' Nothing is treated as "R". The mode is trimmed and upper-cased before it is passed
            ' through to the configuration call.
            sMode = If(sMode, "R").Trim.ToUpper
            Almevik.ProPublicas.Configuracao(Me, "NFE AVULSAS", "ALTERAR ESTOQUE", sAlteraEstoque, Almevik.ProPublicas.ConfiguracaoEnum.Escrita, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.DedicadaComBase, sMode)
            sAlteraEstoque = If(sAlteraEstoque, "").Trim.ToUpper
            ' Whatever sAlteraEstoque holds after the call is normalized: Nothing or blank becomes
            ' "N", and only "S" checks the box, so any other value leaves it unchecked.
            If sAlteraEstoque = "" Then sAlteraEstoque = "N"
            CheckBoxAlteraEstoque.Checked = If(sAlteraEstoque = "S", True, False)
        Catch ex As Exception
            ' Errors are shown to the user and swallowed here, while BuscarConfiguracao rethrows
            ' to its caller.
            MessageBox.Show(Me, "AlteraEstoque: " & vbCrLf & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub BuscarConfiguracao()

        Try
            Dim sSerie As String = ""
            Dim iSerie As Integer = 0
            Almevik.ProPublicas.Configuracao(Me, "Convenio", "SERIE", sSerie, Almevik.ProPublicas.ConfiguracaoEnum.Leitura, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.DedicadaComBase, "R")
            ' TextBoxSerie changes only when the setting parses as a positive integer, e.g. "003"
            ' becomes "3". "0", blank or text leave the box at the "0" that IniciarControles wrote
            ' earlier in LimparTela.
            If Integer.TryParse(sSerie, iSerie) AndAlso iSerie > 0 Then
                TextBoxSerie.Text = iSerie.ToString
            End If

            ' The relative default is set before the configuration call, so the call starts from
            ' this value.
            sPathXMLSalvos = "XML\Salvos"
            Almevik.ProPublicas.Configuracao(Me, "XML", "PATH SALVOS", sPathXMLSalvos, Almevik.ProPublicas.ConfiguracaoEnum.Escrita, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.DedicadaComBase, "R")
            ' A relative setting is placed under the current directory. If the setting is an
            ' absolute path, Path.Combine returns it unchanged.
            sPathXMLSalvos = Path.Combine(CurDir(), sPathXMLSalvos)
            If Not Directory.Exists(sPathXMLSalvos) Then
                ' CreateDirectory also creates any missing parent folders, so a nested configured
                ' path works on first run.
                Directory.CreateDirectory(sPathXMLSalvos)
            End If
        Catch ex As Exception
            ' Rethrows with the method name in front, so LimparTela's caller sees which step of
            ' the reset failed.
            Throw New Exception("BuscarConfiguracao: " & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when the dialog leaves a non-empty _dtSel. dtSelecao then holds a copy of
    ''' it, and otherwise stays Nothing.
    ''' </summary>
    Private Function Browse(ByVal dtDados As DataTable, ByVal _lstColumn As List(Of Nota.clsColumnsVisible), ByRef dtSelecao As DataTable) As Boolean

        Dim bRetorno As Boolean
        Dim oForm As New FormGridCheckBox
        bRetorno = False
        dtSelecao = Nothing

        Try
            oForm._objData = New DataTable
            ' The dialog gets a copy, so any edits it makes to its data never reach the caller's
            ' dtDados.
            oForm._objData = dtDados.Copy
            oForm._lstColumn = _lstColumn
            oForm.ShowDialog(Me)
            bRetorno = Not oForm._dtSel Is Nothing AndAlso oForm._dtSel.Rows.Count > 0
            If bRetorno Then
                dtSelecao = oForm._dtSel.Copy
            End If
        Catch ex As Exception
            ' Any failure, including a Nothing dtDados, is reported as "nothing selected" instead
            ' of being thrown.
            bRetorno = False
        Finally
            ' The dialog form is disposed on every path, whether it closed normally or threw.
            If Not oForm Is Nothing Then
                oForm.Dispose()
                oForm.Refresh()
                oForm = Nothing
            End If
        End Try

        Return bRetorno

    End Function
    ''' <summary>
    ''' Recursion goes only into TabControl and TabPage, and exact GetType comparisons skip derived
    ''' types. So controls inside other containers, or subclassed text boxes, get no casing or
    ''' handlers.
    ''' </summary>
    Private Sub ControlesForm(ByVal oControl As Control.ControlCollection)

        For Each oCt As Control In oControl
            If oCt.GetType Is GetType(TabControl) OrElse oCt.GetType Is GetType(TabPage) Then
                ControlesForm(oCt.Controls)
            ElseIf oCt.GetType Is GetType(TextBox) OrElse oCt.GetType Is GetType(RichTextBox) Then
                ' RichTextBox has no CharacterCasing property, so upper-casing applies to plain
                ' TextBox only.
                If TypeOf oCt Is TextBox Then
                    CType(oCt, TextBox).CharacterCasing = CharacterCasing.Upper
                End If
                ' One handler serves four events. Each call adds the handlers again, so this
                ' should run once per control set.
                AddHandler oCt.Enter, AddressOf EventTextBoxBackColor
                AddHandler oCt.Leave, AddressOf EventTextBoxBackColor
                AddHandler oCt.KeyPress, AddressOf EventTextBoxBackColor
                AddHandler oCt.KeyUp, AddressOf EventTextBoxBackColor
                ' Validators are attached by reference identity. Only the series box gets integer
                ' validation and only the NFe discount box gets decimal validation.
                If oCt Is TextBoxSerie Then
                    AddHandler oCt.Validated, AddressOf ValidatedInteger
                End If
                If oCt Is TextBoxDescontoNFe Then
                    AddHandler oCt.Validated, AddressOf ValidatedDecimal
                End If
            End If
        Next

    End Sub
    Private Sub DeletarChavesReferenciadas(ByVal sender As Object)

        Dim oListChecked As ListView.CheckedListViewItemCollection
        ' Any sender other than the referenced-keys list is treated as the products list.
        If sender Is ListViewNFeReferenciada Then
            oListChecked = ListViewNFeReferenciada.CheckedItems
        Else
            oListChecked = ListViewProdutos.CheckedItems
        End If

        If Not oListChecked Is Nothing AndAlso oListChecked.Count > 0 Then
            ' The default button is No, so pressing Enter by accident keeps the rows.
            If MessageBox.Show(Me, "Excluir Dados Selecionados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                For Each oItem As ListViewItem In oListChecked
                    If sender Is ListViewProdutos Then
                        ' The product is matched by the Código and Descrição columns, which are
                        ' SubItems(1) and SubItems(3) in the Desenhar column order. Only the first
                        ' match is removed from the array.
                        Dim iIndex As Integer = oProdutos.ToList.FindIndex(Function(x) x.prod.cProd = oItem.SubItems(1).Text And x.prod.xProd = oItem.SubItems(3).Text)
                        If iIndex >= 0 Then
                            ' Rebuilds oProdutos without the matched position. The backing array
                            ' and the list therefore lose the same product.
                            oProdutos = oProdutos.Where(Function(x, i) i <> iIndex).ToArray
                        End If
                    End If
                    ' Referenced-key rows have no backing array here, so for them only the list
                    ' item is removed.
                    oItem.Remove()
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' iRow must be a valid row index. After deletion the focus moves to the first cell of row 0.
    ''' </summary>
    Private Sub DeletarCupomVinculado(ByVal iRow As Integer)
        If MessageBox.Show(Me, "Excluir Cupom Vinculado ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            DataGridViewCV.Rows.RemoveAt(iRow)
            DataGridViewCV.CurrentCell = DataGridViewCV.Rows(0).Cells(0)
        End If
    End Sub
    Private Sub Desenhar()
        Try
            ' ListView.Clear removes columns as well as items, so rebuilding can safely repeat on
            ' every LimparTela.
            ListViewNFeReferenciada.Clear()
            ListViewNFeReferenciada.View = View.Details
            ListViewNFeReferenciada.LabelEdit = False
            ListViewNFeReferenciada.AllowColumnReorder = True
            ListViewNFeReferenciada.CheckBoxes = True
            ListViewNFeReferenciada.FullRowSelect = True
            ListViewNFeReferenciada.GridLines = True
            ListViewNFeReferenciada.Columns.Add("Chave", 390, HorizontalAlignment.Center)
            ListViewNFeReferenciada.Columns.Add("Dt Emissão", 100, HorizontalAlignment.Center)

            ListViewProdutos.Clear()
            ListViewProdutos.View = View.Details
            ListViewProdutos.LabelEdit = False
            ListViewProdutos.AllowColumnReorder = True
            ListViewProdutos.CheckBoxes = True
            ListViewProdutos.FullRowSelect = True
            ListViewProdutos.GridLines = True
            ' Product subitem indices follow this column order: Item is 0, Código is 1, Descrição
            ' is 3. Rows added elsewhere must fill subitems in the same order.
            ListViewProdutos.Columns.Add("Item", 50, HorizontalAlignment.Left)
            ListViewProdutos.Columns.Add("Código", 120, HorizontalAlignment.Left)
            ListViewProdutos.Columns.Add("EAN", 120, HorizontalAlignment.Left)
            ListViewProdutos.Columns.Add("Descrição", 360, HorizontalAlignment.Left)
            ListViewProdutos.Columns.Add("Vlr Unit", 100, HorizontalAlignment.Right)
            ListViewProdutos.Columns.Add("Qtde", 90, HorizontalAlignment.Right)
            ListViewProdutos.Columns.Add("Desconto", 80, HorizontalAlignment.Right)
            ListViewProdutos.Columns.Add("Vlr Bruto", 100, HorizontalAlignment.Right)
            ListViewProdutos.Columns.Add("NCM", 80, HorizontalAlignment.Center)
            ListViewProdutos.Columns.Add("CEST", 70, HorizontalAlignment.Center)
            ListViewProdutos.Columns.Add("CFOP", 50, HorizontalAlignment.Center)
            ListViewProdutos.Columns.Add("CST", 45, HorizontalAlignment.Center)


            ' Columns and rows are cleared first, so repeated calls do not duplicate the grid
            ' layout.
            DataGridViewCV.Columns.Clear()
            DataGridViewCV.Rows.Clear()

            'MONTA O GRID DE CUPONS FISCAIS vinculados
            DataGridViewCV.RowHeadersVisible = False
            DataGridViewCV.EditMode = DataGridViewEditMode.EditOnEnter

            Dim oCbSerie As New System.Windows.Forms.DataGridViewComboBoxColumn
            oCbSerie.Name = "nro_serie"
            oCbSerie.HeaderText = "Série"
            oCbSerie.Width = 150
            oCbSerie.DefaultCellStyle.Font = New Drawing.Font("Courier New", 9)
            ' The drop-down is 100 pixels wider than the 150-pixel column, so it is 250 pixels.
            oCbSerie.DropDownWidth = oCbSerie.Width + 100
            DataGridViewCV.Columns.Add(oCbSerie)

            Dim oCbModelo As New System.Windows.Forms.DataGridViewComboBoxColumn
            oCbModelo.Name = "cb_modelo"
            oCbModelo.HeaderText = "Modelo"
            oCbModelo.Width = 360
            oCbModelo.DefaultCellStyle.Font = New Drawing.Font("Courier New", 9)
            ' The drop-down width is based on the column's default drop-down width, not on its
            ' 360-pixel Width.
            oCbModelo.DropDownWidth = oCbModelo.DropDownWidth + 370

            Dim oLinCol As New System.Windows.Forms.DataGridViewLinkColumn
            oLinCol.Name = "sts_reg"
            oLinCol.HeaderText = ""
            oLinCol.Width = 30
            oLinCol.DefaultCellStyle.Font = New Drawing.Font("Courier New", 9)
            oLinCol.DefaultCellStyle.ForeColor = Color.Red
            oLinCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' oCbSerie was added first, so the final order is Série, COO, Modelo, then the red
            ' status link column.
            DataGridViewCV.Columns.Add("nro_coo", "COO")
            DataGridViewCV.Columns.Add(oCbModelo)
            DataGridViewCV.Columns.Add(oLinCol)
            DataGridViewCV.Columns("nro_coo").Width = 70

        Catch ex As Exception
            ' Rethrows with the method name so the reset in LimparTela reports where it stopped.
            Throw New Exception("Desenhar" & vbNewLine & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Always returns Nothing, so callers use it only for its side effects. Combos lose their
    ''' items, and list views and grids lose their columns too, so Preenche and Desenhar must run
    ''' afterwards.
    ''' </summary>
    Private Function IniciarControles(ByVal oControl As Control.ControlCollection) As String

        For Each oCt As Control In oControl
            If oCt.GetType Is GetType(TabControl) Then
                IniciarControles(CType(oCt, TabControl).Controls)
            ElseIf oCt.GetType Is GetType(TabPage) Then
                IniciarControles(CType(oCt, TabPage).Controls)
            ElseIf oCt.GetType Is GetType(TextBox) Then
                ' Controls are matched by Name. The series box gets "0" and the discount box
                ' "0,00", written with a comma as the decimal separator.
                If CType(oCt, TextBox).Name = TextBoxSerie.Name Then
                    CType(oCt, TextBox).Text = "0"
                ElseIf CType(oCt, TextBox).Name = TextBoxDescontoNFe.Name Then
                    CType(oCt, TextBox).Text = "0,00"
                Else
                    CType(oCt, TextBox).Text = ""
                End If

            ElseIf oCt.GetType Is GetType(ComboBox) Then
                CType(oCt, ComboBox).Items.Clear()
            ElseIf oCt.GetType Is GetType(RadioButton) Then
                CType(oCt, RadioButton).Checked = False
            ElseIf oCt.GetType Is GetType(ListView) Then
                CType(oCt, ListView).Clear()
            ElseIf oCt.GetType Is GetType(DataGridView) Then
                CType(oCt, DataGridView).Rows.Clear()
                CType(oCt, DataGridView).Columns.Clear()
            End If
        Next

        Return Nothing

    End Function
    Private Sub LerImpostos(ByVal oinfNFe As NFeSefaz.TNFeInfNFe, ByRef oinfNFeDet As NFeSefaz.TNFeInfNFeDet)

        Dim ePadraoSelecao As Almevik.ProPublicas.PadraoSelecao
        ' oImpostos refers to the item's tax object. It is written back into oinfNFeDet at the
        ' end, so the caller's item receives the recomputed block.
        Dim oImpostos As NFeSefaz.TNFeInfNFeDetImposto = oinfNFeDet.imposto
        Dim oRwPar As DataRow
        Dim oRwImposto As DataRow
        Dim eFinNFe As Nota.enumfinNFe = Nota.enumfinNFe.NFeNormal
        Dim eTpNf As Nota.enumtpNf = Nota.enumtpNf.NFeSaida
        Dim sFlgIndex As String
        Dim sFlgConsumidorFinal As String
        Dim sDesc As String
        Dim dAliquota As Decimal
        Dim sFlgProduto As Boolean = False
        Dim sFlgLoja As Boolean = False


        Dim oDadosImposto As Nota.strDadosImposto
        Nota.GetDadosImposto(oDadosImposto, oImpostos)
        'SE O PRODUTO EXISTIR ENTRA NO BLOCO
        If Not oImpostos Is Nothing Then
            ' A recompute happens only when no destination-state block exists, or when its
            ' interstate rate or base is not positive. An item that already has a positive rate
            ' and base is left as it is.
            If oImpostos.ICMSUFDest Is Nothing OrElse oDadosImposto.dpICMSInter <= 0 OrElse oDadosImposto.dvBCUFDest <= 0 Then
                ' The product lookup key falls back in order: taxable EAN, then EAN, then product
                ' code. Each Nothing becomes "" so the next fallback applies.
                sDesc = oinfNFeDet.prod.cEANTrib
                If sDesc Is Nothing Then sDesc = ""
                If sDesc = String.Empty Then
                    sDesc = oinfNFeDet.prod.cEAN
                    If sDesc Is Nothing Then sDesc = ""
                End If
                If sDesc = String.Empty Then
                    sDesc = oinfNFeDet.prod.cProd
                    If sDesc Is Nothing Then sDesc = ""
                End If
                'PESQUISA SOMENTE PELO ATIVO
                sFlgProduto = Almevik.ProPublicas.PsqProduto(sDesc, "A", True, ePadraoSelecao, oRwPar, ClassPublicas._oComando, Almevik.ProPublicas.sCodLoja, sFlgLoja, True, True, False, False, False, False, "", "P")
                If sFlgProduto Then
                    If Not oRwPar Is Nothing Then
                        ' The flag depends only on the issuer document length: 14 characters gives
                        ' "S" and 11 gives "N".
                        sFlgConsumidorFinal = If(oinfNFe.emit.Item.Length > 11, "S", "N")

                        'loja é a origem e os parceiros são os destinatários
                        'BUSCAR A INTERESTADUAL NOVA TB_INTER_ESTADUAL
                        sFlgIndex = "F"
                        ' The selected combo text is split with RetString, and the piece must
                        ' convert to the enum's numeric value. A SelectedIndex of -1 or a
                        ' non-numeric piece throws here.
                        sDesc = Auxiliares.Publicas.objSTR.RetString(ComboBoxTipoDocumento.Items(ComboBoxTipoDocumento.SelectedIndex).ToString, "-", 1).Trim
                        eTpNf = CType(sDesc, Nota.enumtpNf)
                        sDesc = Auxiliares.Publicas.objSTR.RetString(ComboBoxFinalidadeEmissao.Items(ComboBoxFinalidadeEmissao.SelectedIndex).ToString, "-", 1).Trim
                        eFinNFe = CType(sDesc, Nota.enumfinNFe)

                        ' The product's own rate is the default. It is replaced at 289 only if a
                        ' fiscal-operation row is found.
                        dAliquota = oRwPar.Item("PER_TRIBUTACAO")

                        'LE AS OPERACOES FISCAIS DEPOIS DE PESQUISAR O PRODUTO PARA PODER PEGAR A CLASSIFICAÇÃO
                        ClassPublicas._oComando.Parameters.Clear()
                        ' The operation is "D" for return purpose and "V" otherwise, and the
                        ' direction is "S" for exit and "E" for entry. The product's
                        ' classification and code narrow the search.
                        ClassPublicas._oComando.CommandText = ClassComando.SelectOperacaoFiscal(oRwPar.Item("DSC_CLASSIFICACAO").ToString, If(eFinNFe = Nota.enumfinNFe.NFeDevolucaoRetorno, "D", "V"), If(eTpNf = Nota.enumtpNf.NFeSaida, "S", "E"), sFlgIndex, sFlgConsumidorFinal, Almevik.ProPublicas.sCodLoja, oRwPar.Item("COD_PRODUTO").ToString, oinfNFe.emit.enderEmit.UF.ToString)
                        Dim oDtT As New DataTable
                        If ClassPublicas._oAdo.GenericReadSql(oDtT, ClassPublicas._oComando, "TB_OPERACAO_FISCAL", Nothing, True) Then
                            If oDtT.Rows.Count > 0 Then
                                'TABELA DE TRIBUTAÇÃO
                                oRwImposto = oDtT.Rows(0)
                                dAliquota = oRwImposto.Item("PER_TRIBUTACAO")
                            End If
                        End If

                        ' The interstate table is keyed by store, issuer state, direction and the
                        ' origin rate just chosen. So a found operation row changes which
                        ' interstate row matches.
                        ClassPublicas._oComando.CommandText = ClassComando.InterEstadual
                        With ClassPublicas._oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                            .AddWithValue("@UF", oinfNFe.emit.enderEmit.UF.ToString)
                            .AddWithValue("@FLGOPERACAO", If(eTpNf = Nota.enumtpNf.NFeSaida, "S", "E"))
                            .AddWithValue("@PERORIGEM", dAliquota)
                        End With

                        oDtT = New DataTable
                        If ClassPublicas._oAdo.GenericReadSql(oDtT, ClassPublicas._oComando, "TB_INTER_ESTADUAL", Nothing, True) Then
                            If oDtT.Rows.Count > 0 Then
                                ' oRwPar is reused and now holds the interstate row instead of the
                                ' product row.
                                oRwPar = oDtT.Rows(0)

                                'COMO A LOJA E SEMPRE A ORIGEM ENTÃO SE O PRODUTO ESTIVER CADASTRADO, NAQUELA, SEGUE A REGRA DA TRIBUTACAO DO CADASTRO DA LOJA EM RELACAO AO PARCEIRO
                                If Not oRwImposto Is Nothing Then
                                    ' The origin code comes from the operation row. "0" is used
                                    ' when no operation row was found, which means the table rate
                                    ' at 318 applies.
                                    sDesc = oRwImposto.Item("COD_ORIGEM").ToString
                                Else
                                    sDesc = "0"
                                End If

                                'SE O PRODUTO NA LOJA FOR DE ORIGEM 1,2,3 OU 8 A INTERESTADUAL É SEMPRE 4% PARA TODAS AS OPERACOES
                                If sDesc = "1" OrElse sDesc = "2" OrElse sDesc = "3" OrElse sDesc = "8" Then
                                    oDadosImposto.dpICMSInter = 4
                                Else
                                    ' The value is converted from text to Decimal under the
                                    ' current culture, so a stored "12" becomes 12 and "7,5" needs
                                    ' a comma-decimal culture.
                                    oDadosImposto.dpICMSInter = oRwPar.Item("PER_INTER").ToString
                                End If

                                'LIMPA OS ITENS
                                oDadosImposto.dpFCPUFDest = 0
                                oDadosImposto.dvFCPUFDest = 0
                                oDadosImposto.dpICMSUFDest = oRwPar.Item("PER_DESTINO")
                                If oDadosImposto.dpICMSUFDest > 0 Then
                                    ' The partition percentage is set only when the destination
                                    ' rate is positive, e.g. PER_DESTINO 0 forces it to 0 whatever
                                    ' PER_IDESTINO holds.
                                    oDadosImposto.dpICMSInterPart = Convert.ToInt32(oRwPar.Item("PER_IDESTINO"))
                                Else
                                    oDadosImposto.dpICMSInterPart = 0
                                End If

                                ' The destination, base and sender amounts are zeroed before the
                                ' data is written back into the tax object.
                                oDadosImposto.dvICMSUFDest = 0
                                oDadosImposto.dvBCUFDest = 0
                                oDadosImposto.dvICMSUFRemet = 0

                                'MONTA NOVAMENTE OS IMPOSTOS
                                Nota.InputDadosImposto(oDadosImposto, oImpostos)

                                oinfNFeDet.imposto = oImpostos

                            End If
                        End If

                    End If
                End If

            End If
        End If

    End Sub

    Private Sub LimparTela()
        ' The product array is dropped first, so the rebuilt lists never show products from the
        ' previous invoice.
        oProdutos = Nothing

        'LIMPA OS CONTROLES
        IniciarControles(Me.Controls)

        'BUSCA DADOS DE PARAMETROS CONFIGURAÇÃO
        BuscarConfiguracao()

        ' Desenhar must follow IniciarControles, because that call removed every list and grid
        ' column.
        Desenhar()

        'PREENCHE OS COMBOS
        Preenche()

        'guarda o cpf e nome de forma sinplificada
        sGuardaDestinatario = TextBoxDestinatario.Text

        'GUARDA OS DADOS DA TELA PARA VALIDAR SAIDA
        sGuardaDados = ""
        ' The snapshot is taken last, after Preenche, so the baseline includes the filled combos
        ' and any default selections.
        MontaStringConteudo(Me.Controls, sGuardaDados)


    End Sub
    ''' <summary>
    ''' Builds one "Name=value" entry per control, each followed by a tab, and returns Nothing, so
    ''' the result comes back only through sConteudo. For example, TextBoxSerie holding "1" adds
    ''' "TextBoxSerie=1" and a tab.
    ''' </summary>
    Private Function MontaStringConteudo(ByVal oControl As Control.ControlCollection, ByRef sConteudo As String) As String

        If sConteudo Is Nothing Then
            sConteudo = ""
        End If

        For Each oCt As Control In oControl
            If oCt.GetType Is GetType(TabControl) Then
                MontaStringConteudo(CType(oCt, TabControl).Controls, sConteudo)
            ElseIf oCt.GetType Is GetType(TabPage) Then
                MontaStringConteudo(CType(oCt, TabPage).Controls, sConteudo)
            ElseIf oCt.GetType Is GetType(TextBox) Then
                ' Text is taken verbatim, so a change in any character, even case or a space,
                ' counts as a difference.
                sConteudo += CType(oCt, TextBox).Name & "=" & CType(oCt, TextBox).Text & vbTab
            ElseIf oCt.GetType Is GetType(RichTextBox) Then
                sConteudo += CType(oCt, RichTextBox).Name & "=" & CType(oCt, RichTextBox).Text & vbTab
            ElseIf oCt.GetType Is GetType(ComboBox) Then
                ' Combos are recorded by selected index, not text, so two items with the same text
                ' still compare differently.
                sConteudo += CType(oCt, ComboBox).Name & "=" & CType(oCt, ComboBox).SelectedIndex.ToString() & vbTab
            ElseIf oCt.GetType Is GetType(RadioButton) Then
                sConteudo += CType(oCt, RadioButton).Name & "=" & CType(oCt, RadioButton).Checked.ToString() & vbTab
            ElseIf oCt.GetType Is GetType(ListView) Then
                ' List views record their item count, then each item's first-column text followed
                ' by ", ". Subitem edits therefore do not change the string.
                sConteudo += CType(oCt, ListView).Name & "=" & CType(oCt, ListView).Items.Count.ToString() & ":"

                If CType(oCt, ListView).Items.Count > 0 Then
                    For Each _item As ListViewItem In CType(oCt, ListView).Items
                        sConteudo += _item.Text & ", "
                    Next
                End If

                sConteudo += vbTab
            ElseIf oCt.GetType Is GetType(DataGridView) Then
                ' Rows.Count includes the new-row placeholder when one is shown, but that row's
                ' cells are skipped below.
                sConteudo += CType(oCt, DataGridView).Name & "=" & CType(oCt, DataGridView).Rows.Count.ToString() & ":"
                If CType(oCt, DataGridView).Rows.Count > 0 Then
                    For Each _lin As System.Windows.Forms.DataGridViewRow In CType(oCt, DataGridView).Rows
                        If _lin.IsNewRow = False Then
                            For Each _col As System.Windows.Forms.DataGridViewColumn In CType(oCt, DataGridView).Columns
                                ' Every column's cell value is appended by name. A Nothing value
                                ' adds an empty string, so an empty cell and an empty text give
                                ' the same entry.
                                sConteudo &= _lin.Cells(_col.Name).Value & ", "
                            Next
                        End If
                    Next
                End If
                sConteudo += vbTab

            End If
        Next

        Return Nothing

    End Function

End Class
