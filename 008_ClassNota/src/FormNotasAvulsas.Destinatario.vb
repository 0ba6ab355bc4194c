' Looks up and checks the recipient of a stand-alone note in either the customer table or the
' manufacturer table, chosen by the Cliente/Fornecedor radio buttons. It also fills the form's
' combos, grid and product list. Every query reuses the form's shared _oComando: each method
' clears its parameters, sets CommandText to a base SELECT plus its own WHERE, and reads through
' _oAdo.GenericReadSql, so two lookups must not run at the same time. Closing is gated by bClose:
' Sair sets it before calling Close, and the FormClosing handler cancels any close while it is
' false.
Imports Auxiliares
Imports Conexao

Partial Public Class FormNotasAvulsas
    Inherits System.Windows.Forms.Form

#Region "Destinatario"

    ''' <summary>
    ''' Searches for the recipient using the single text in TextBoxDestinatario, matched at once
    ''' against code, company name, trade name and CEP, and also against CNPJ/CPF. It returns True
    ''' only when exactly one row is found, or when the user picks a row from the Browse list. On
    ''' success it passes the table to AtualizarTelaDestinatario to fill the screen.
    ''' </summary>
    Private Function PesquisarDestinatario() As Boolean
        Dim dt As DataTable
        Dim sSelect As String
        Dim sErro As String
        Dim lst As List(Of clsColumnsVisible)
        Dim aShow As FrmShowAlert = Nothing

        PesquisarDestinatario = False

        Try

            sSelect = String.Empty
            sErro = String.Empty

            ' If the connection fails, sErro is still empty, so the method returns False without a
            ' "not found" message.
            If Not Conectar(Me) Then Exit Try

            If RadioButtonCliente.Checked Then

                Auxiliar.IniciaShow(aShow, "Aguarde, Consultando Cliente !", Me, 0, True)

                'Cliente - Consulta Campos
                sSelect = "    where " & vbCrLf
                ' Only rows whose status equals the quoted literal "A" are searched, whatever the
                ' text typed.
                sSelect = sSelect & "       tb_cliente.status_cliente = " & objSTR.QuotedStr("A", True) & " and " & vbCrLf
                sSelect = sSelect & "       (" & vbCrLf
                sSelect = sSelect & "          (tb_cliente.cod_cliente = @codigo) or " & vbCrLf 'Codigo
                sSelect = sSelect & "          (tb_cliente.razao_social like @razao) or " & vbCrLf 'Razao Social
                sSelect = sSelect & "          (tb_cliente.nome_fantasia like @fantasia) or " & vbCrLf 'Nome Fantasia
                sSelect = sSelect & "          (tb_cliente.nro_cep = @cep) " 'CEP
                If Me.TextBoxDocumento.Text.Trim <> String.Empty Then
                    sSelect = sSelect & "or " & vbCrLf
                    sSelect = sSelect & "       (tb_cliente.cnpj_cpf = @cnpjcpf) " & vbCrLf 'CNPJ/CPF
                Else
                    sSelect = sSelect & "or " & vbCrLf
                    sSelect = sSelect & "       (tb_cliente.cnpj_cpf = @cnpjcpf) " & vbCrLf 'CNPJ/CPF
                End If
                sSelect = sSelect & "       ) " & vbCrLf
                sSelect = sSelect & "    order by " & vbCrLf
                sSelect = sSelect & "       tb_cliente.razao_social " & vbCrLf

                _oComando.Parameters.Clear()
                ' Worked example: with "silva" typed and TextBoxDocumento empty, @razao and
                ' @fantasia become "%silva%" (a substring match), while @codigo, @cep and @cnpjcpf
                ' are the exact text "silva".
                _oComando.Parameters.AddWithValue("@razao", "%" & Me.TextBoxDestinatario.Text.Trim & "%")
                _oComando.Parameters.AddWithValue("@fantasia", "%" & Me.TextBoxDestinatario.Text.Trim & "%")
                _oComando.Parameters.AddWithValue("@codigo", Me.TextBoxDestinatario.Text.Trim)
                _oComando.Parameters.AddWithValue("@cep", Me.TextBoxDestinatario.Text.Trim)
                ' When a document number is typed, @cnpjcpf takes that value instead of the search
                ' text, so a CNPJ/CPF can be matched while the other fields still use
                ' TextBoxDestinatario.
                If Me.TextBoxDocumento.Text.Trim <> String.Empty Then
                    _oComando.Parameters.AddWithValue("@cnpjcpf", Me.TextBoxDocumento.Text.Trim)
                Else
                    _oComando.Parameters.AddWithValue("@cnpjcpf", Me.TextBoxDestinatario.Text.Trim)
                End If
                ' The WHERE/ORDER BY built above is appended to the base SELECT, so the base query
                ' must end before a WHERE clause.
                _oComando.CommandText = SelectCliente()
                _oComando.CommandText = _oComando.CommandText & sSelect

                dt = New DataTable
                ' A failed read and an empty result are treated the same way: both fall through to
                ' the "not found" message.
                If _oAdo.GenericReadSql(dt, _oComando, "TB_CLIENTE", , True) AndAlso dt.Rows.Count > 0 Then
                    If dt.Rows.Count = 1 Then
                        PesquisarDestinatario = True
                    Else
                        lst = New List(Of clsColumnsVisible)
                        lst.Add(New clsColumnsVisible("COD_CLIENTE", "", 100, False))
                        lst.Add(New clsColumnsVisible("RAZAO_SOCIAL", "", 370, False))
                        ' With several matches, the user chooses from a list showing only code
                        ' (width 100) and company name (width 370). The result of Browse becomes
                        ' the method's result, so a cancelled choice leaves the screen untouched.
                        PesquisarDestinatario = Browse(dt, lst, dt)
                    End If
                Else
                    sErro = "Cliente Não Localizado"
                End If

            Else

                ' The supplier branch mirrors the customer branch, but it uses tb_fabricante and
                ' its own column names (dsc_razao, dsc_fantasia, cnpjcpf).
                Auxiliar.IniciaShow(aShow, "Aguarde, Consultando Fornecedor !", Me, 0, True)

                'Fornecedor - Consulta Campos
                sSelect = "    where " & vbCrLf
                sSelect = sSelect & "       tb_fabricante.status_fabricante = " & objSTR.QuotedStr("A", True) & " and " & vbCrLf
                sSelect = sSelect & "       (" & vbCrLf
                sSelect = sSelect & "          (tb_fabricante.cod_fabricante = @codigo) or " & vbCrLf 'Codigo
                sSelect = sSelect & "          (tb_fabricante.dsc_razao like @razao) or " & vbCrLf 'Razao Social
                sSelect = sSelect & "          (tb_fabricante.dsc_fantasia like @fantasia) or " & vbCrLf 'Nome Fantasia
                sSelect = sSelect & "          (tb_fabricante.nro_cep = @cep) " 'CEP
                If Me.TextBoxDocumento.Text.Trim <> String.Empty Then
                    sSelect = sSelect & "or " & vbCrLf
                    sSelect = sSelect & "       (tb_fabricante.cnpjcpf = @cnpjcpf) " & vbCrLf 'CNPJ/CPF
                Else
                    sSelect = sSelect & "or " & vbCrLf
                    sSelect = sSelect & "       (tb_fabricante.cnpjcpf = @cnpjcpf) " & vbCrLf 'CNPJ/CPF
                End If
                sSelect = sSelect & "       ) " & vbCrLf
                sSelect = sSelect & "    order by " & vbCrLf
                sSelect = sSelect & "       tb_fabricante.dsc_razao " & vbCrLf

                _oComando.Parameters.Clear()
                _oComando.Parameters.AddWithValue("@razao", "%" & Me.TextBoxDestinatario.Text.Trim & "%")
                _oComando.Parameters.AddWithValue("@fantasia", "%" & Me.TextBoxDestinatario.Text.Trim & "%")
                _oComando.Parameters.AddWithValue("@codigo", Me.TextBoxDestinatario.Text.Trim)
                _oComando.Parameters.AddWithValue("@cep", Me.TextBoxDestinatario.Text.Trim)
                If Me.TextBoxDocumento.Text.Trim <> String.Empty Then
                    _oComando.Parameters.AddWithValue("@cnpjcpf", Me.TextBoxDocumento.Text.Trim)
                Else
                    _oComando.Parameters.AddWithValue("@cnpjcpf", Me.TextBoxDestinatario.Text.Trim)
                End If
                _oComando.CommandText = SelectFabricante()
                _oComando.CommandText = _oComando.CommandText & sSelect

                dt = New DataTable
                If _oAdo.GenericReadSql(dt, _oComando, "TB_FABRICANTE", , True) AndAlso dt.Rows.Count > 0 Then
                    If dt.Rows.Count = 1 Then
                        PesquisarDestinatario = True
                    Else
                        lst = New List(Of clsColumnsVisible)
                        lst.Add(New clsColumnsVisible("COD_FABRICANTE", "", 100, False))
                        lst.Add(New clsColumnsVisible("DSC_RAZAO", "", 370, False))
                        PesquisarDestinatario = Browse(dt, lst, dt)
                    End If
                Else
                    sErro = "Fornecedor Não Localizado"
                End If

            End If

            If PesquisarDestinatario Then
                'cliente foi localizado
                AtualizarTelaDestinatario(dt)
            Else
                ' The message is shown only when a query actually ran and found nothing.
                If sErro <> String.Empty Then
                    MessageBox.Show(Me, sErro, "Atenção", MessageBoxButtons.OK)
                End If
            End If

        Catch ex As Exception
            ' Any exception is reported to the user instead of propagating, and the method then
            ' returns False.
            MessageBox.Show(Me, ex.Message, "Erro (PesquisarDestinatario)", MessageBoxButtons.OK)
        Finally
            ' Runs on every path, so the "Aguarde" alert opened above is always closed, even after
            ' an exit or an error.
            Auxiliar.FechaShow(aShow)
        End Try
    End Function

    ''' <summary>
    ''' Finds the recipient by CNPJ/CPF and writes its bare code into TextBoxCodigo, also setting
    ''' the Cliente/Fornecedor radio. It returns True when a code was set. Errors are swallowed and
    ''' yield False.
    ''' </summary>
    Private Function PesquisarDestinatarioByCNPJCPF(ByVal CNPJCPF As String) As Boolean
        Dim aShow As FrmShowAlert = Nothing
        Dim dt As DataTable
        Dim bOK As Boolean = False
        Dim drRow() As DataRow

        Try

            ' A blank document returns False before any alert or query.
            If String.IsNullOrWhiteSpace(CNPJCPF) Then Exit Try

            Auxiliar.IniciaShow(aShow, "Aguarde, Consultando Destinatário !", Me, 0, True)

            If Not Conectar(Me) Then Exit Try

            _oComando.Parameters.Clear()

            _oComando.CommandText = SelectDestinatario()
            _oComando.Parameters.AddWithValue("@cnpjcpf", CNPJCPF)

            dt = New DataTable
            If _oAdo.GenericReadSql(dt, _oComando, "TB_DESTINATARIO", , True) Then
                If dt.Rows.Count > 0 Then
                    ' Codes in the result carry a prefix ('FF@' or 'CC@'). DataTable.Select with
                    ' LIKE and % picks the rows with the FF@ prefix, so a supplier match is
                    ' preferred over a customer match for the same document.
                    drRow = dt.Select("codigo like 'FF@%'")
                    If Not drRow Is Nothing AndAlso drRow.Count > 0 Then
                        Me.TextBoxCodigo.Text = drRow(0)("codigo")
                        Me.TextBoxCodigo.Text = Me.TextBoxCodigo.Text.Trim
                    End If
                    ' This check assumes TextBoxCodigo is empty on entry. If a value is left over
                    ' and no FF@ row exists, the CC@ lookup is skipped and the Fornecedor radio is
                    ' checked.
                    If Me.TextBoxCodigo.Text = "" Then
                        drRow = dt.Select("codigo like 'CC@%'")
                        If Not drRow Is Nothing AndAlso drRow.Count > 0 Then
                            Me.TextBoxCodigo.Text = dt.Rows(0)("codigo")
                            Me.TextBoxCodigo.Text = Me.TextBoxCodigo.Text.Trim
                            Me.RadioButtonCliente.Checked = True
                        End If
                    Else
                        Me.RadioButtonFornecedor.Checked = True
                    End If
                    If Me.TextBoxCodigo.Text <> "" Then
                        ' The prefixed code is passed through objSTR.RetString with "@" and 2, and
                        ' the trimmed text is kept as the code shown.
                        Me.TextBoxCodigo.Text = objSTR.RetString(Me.TextBoxCodigo.Text, "@", 2).Trim
                    End If
                    ' Success means only that some code text remains after the steps above.
                    bOK = (Me.TextBoxCodigo.Text <> "")
                End If
            End If

        Catch ex As Exception
            bOK = False
        Finally
            Auxiliar.FechaShowAndNull(aShow)
        End Try

        Return bOK

    End Function

#End Region

    ''' <summary>
    ''' Fills the purpose, document-type and state combos and the combo columns of DataGridViewCV,
    ''' and sets the defaults. Any error is re-thrown with "Preenche" prepended, so the caller
    ''' decides how to report it.
    ''' </summary>
    Private Sub Preenche()
        Dim dt As DataTable = Nothing
        Dim sLinha As String
        Dim sItemSelecionado As String
        Dim iIndice As Integer

        Try
            Me.ComboBoxFinalidadeEmissao.Items.Clear()
            Me.ComboBoxTipoDocumento.Items.Clear()
            Me.ComboBoxUF.Items.Clear()

            ' Loads the ECF series into lstECFSeries. The nro_serie grid column is filled from
            ' that list further down, so this call must come first.
            ArquivosEcfsGetSerie(lstECFSeries)

            '
            '' Carga do combo com as Finalidades da emissao da nota
            '
            sItemSelecionado = ""
            iIndice = -1
            For Each oENum As Object In [Enum].GetValues(GetType(Nota.enumfinNFe))
                sLinha = clsEnum.ToDescriptionFromEnum(CType(oENum, [Enum]))
                ' Enum values without a description, and the value 999999, are left out of the
                ' combo.
                If sLinha <> String.Empty AndAlso CInt(oENum) <> 999999 Then
                    sLinha = CInt(oENum) & " - " & sLinha
                    Me.ComboBoxFinalidadeEmissao.Items.Add(sLinha)
                    ' Value 4 is preselected. When it is found, the form also switches to
                    ' Fornecedor and sets the nature text, so these defaults depend on that enum
                    ' member existing.
                    If CInt(oENum) = 4 Then
                        sItemSelecionado = sLinha
                    End If
                End If
            Next
            If sItemSelecionado <> String.Empty Then
                ' FindStringExact returns -1 when there is no match, so the first item is selected
                ' instead.
                iIndice = Me.ComboBoxFinalidadeEmissao.FindStringExact(sItemSelecionado)
                If iIndice < 0 Then
                    iIndice = 0
                End If
                Me.ComboBoxFinalidadeEmissao.SelectedIndex = iIndice
                Me.RadioButtonFornecedor.Checked = True
                Me.TextBoxNatureza.Text = "DEVOLUCAO DE MERCADORIA"
            End If
            '
            '' Carga do combo com os tipos de documento
            '
            sItemSelecionado = ""
            For Each oENum As Object In [Enum].GetValues(GetType(Nota.enumtpNf))
                sLinha = clsEnum.ToDescriptionFromEnum(CType(oENum, [Enum]))
                If sLinha <> String.Empty AndAlso CInt(oENum) <> 999999 Then
                    ' Items read "<number> - <description>", with the first three characters of
                    ' the description dropped. The descriptions therefore need at least three
                    ' characters.
                    sLinha = CInt(oENum) & " - " & sLinha.Substring(3)
                    Me.ComboBoxTipoDocumento.Items.Add(sLinha)
                    If CInt(oENum) = 1 Then
                        sItemSelecionado = sLinha
                    End If
                End If
            Next
            If sItemSelecionado <> String.Empty Then
                iIndice = Me.ComboBoxTipoDocumento.FindStringExact(sItemSelecionado)
                If iIndice < 0 Then
                    iIndice = 0
                End If
                Me.ComboBoxTipoDocumento.SelectedIndex = iIndice
            End If
            '
            '' Carga do combo de estados da federação
            '
            Dim oRwUF As DataRow
            sItemSelecionado = ""
            _oComando.Parameters.Clear()
            _oComando.CommandText = SelecionaUFComIBGE()
            If _oAdo.GenericReadSql(dt, _oComando, "TB_UF", , True) Then
                If dt.Rows.Count > 0 Then
                    For Each oRwUF In dt.Rows
                        ' Each item is the UF, " - ", the name padded to 100 characters, a tab,
                        ' then COD_UF. For example, UF "AB", name "Xyz" and code "12" give "AB -
                        ' Xyz" plus 97 spaces, a tab, and "12". The padding pushes the code out of
                        ' view.
                        Me.ComboBoxUF.Items.Add(oRwUF("UF").ToString + " - " + oRwUF("DSC_UF").ToString.PadRight(100) + Chr(9) & oRwUF("COD_UF"))
                        ' The company's own state (drEmpresa("UF")) becomes the default. The item
                        ' string is rebuilt exactly as above so that FindStringExact can match it.
                        If (oRwUF("UF").ToString.Trim = drEmpresa("UF").ToString.Trim) Then
                            sItemSelecionado = oRwUF("UF").ToString + " - " + oRwUF("DSC_UF").ToString.PadRight(100) + Chr(9) & oRwUF("COD_UF")
                        End If
                    Next
                    If sItemSelecionado <> String.Empty Then
                        iIndice = Me.ComboBoxUF.FindStringExact(sItemSelecionado)
                        If iIndice < 0 Then
                            iIndice = 0
                        End If
                        Me.ComboBoxUF.SelectedIndex = iIndice
                    End If
                End If
            End If
            '
            '' Carga do combo dentro do Datagrdview
            '
            For Each oColumn As DataGridViewColumn In Me.DataGridViewCV.Columns
                ' Only combo-box columns receive item lists: series numbers for nro_serie and
                ' model descriptions for cb_modelo.
                If oColumn.GetType Is GetType(DataGridViewComboBoxColumn) Then
                    If oColumn.Name.ToLower = "nro_serie" Then
                        For Each sSerie As String In lstECFSeries
                            CType(oColumn, DataGridViewComboBoxColumn).Items.Add(sSerie.Trim)
                        Next
                    ElseIf oColumn.Name.ToLower = "cb_modelo" Then
                        For Each oENum As Object In [Enum].GetValues(GetType(Nota.enumModelo))
                            sLinha = clsEnum.ToDescriptionFromEnum(CType(oENum, [Enum]))
                            If sLinha <> String.Empty AndAlso CInt(oENum) <> 999999 Then
                                CType(oColumn, DataGridViewComboBoxColumn).Items.Add(sLinha)
                            End If
                        Next
                    End If
                ElseIf oColumn.Name.ToLower = "sts_reg" Then
                    ' Marks the first grid row with "X" in the sts_reg column, so the grid must
                    ' already hold at least one row.
                    Me.DataGridViewCV.Rows.Item(0).Cells(oColumn.Index).Value = "X"
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Preenche" + vbCrLf + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form. Any option other than "F" first runs AlteraEstoque("W"), asks about unsaved
    ''' changes and calls AtualizarXML. The function returns True only when the form was closed.
    ''' </summary>
    Private Function Sair(ByVal sOpcao As String) As Boolean
        Dim oDialogResult As DialogResult = DialogResult.Cancel
        Dim bAlterou As Boolean = False

        Sair = False

        Try
            If sOpcao <> "F" Then
                AlteraEstoque("W")
                If Alterou() Then
                    bAlterou = True
                    oDialogResult = MessageBox.Show(Me, "Dados Alterados !" + vbCrLf + "Deseja Gravar as Informações Alteradas ?", "Atenção", _
                                                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                    ' Cancel (the default button) keeps the form open and returns False.
                    If oDialogResult = Windows.Forms.DialogResult.Cancel Then Exit Try
                End If
                ' AtualizarXML receives whether data changed and whether the user chose Yes. If it
                ' returns False, the form stays open.
                If Not AtualizarXML(bAlterou, (oDialogResult = Windows.Forms.DialogResult.Yes)) Then Exit Try
            End If

            ' bClose must be set before Close, or the FormClosing handler would cancel the close.
            bClose = True
            Me.Close()

            Sair = True

        Catch ex As Exception
            Throw New Exception("Sair: " + vbCrLf + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Makes sure the list shows the detail item whose nItem equals sDados, identified by the
    ''' three-digit zero-padded number. If that detail is absent from oXMLDet, it does nothing.
    ''' </summary>
    Private Sub UpDateListProdutos(ByVal oXMLDet() As NFeSefaz.TNFeInfNFeDet, ByVal sDados As String)
        Dim oItemFound As ListViewItem = New ListViewItem
        Dim iOXML As Integer = -1
        Dim iLV As Integer = -1

        iOXML = oXMLDet.ToList().FindIndex(Function(oNFe) oNFe.nItem = sDados)
        If iOXML < 0 Then
            Exit Sub
        End If

        ' FindItemWithText here does an exact, non-prefix match on the item text only, not the
        ' subitems. So "7" is looked up as "007".
        If ListViewProdutos.Items.Count > 0 Then
            '
            '' Se o grid tem itens, busca o item para inserir os itens de saída
            '   Inicialmente na linha que esta como o mesmo valor de produto
            '
            oItemFound = ListViewProdutos.FindItemWithText(sDados.PadLeft(3, Chr(48)), False, 0, False)
            If Not oItemFound Is Nothing AndAlso oItemFound.Index >= 0 Then
                iLV = oItemFound.Index
            End If
        End If

        If iLV < 0 Then
            '
            '' Se não achou, inseri no final
            '
            'Inclui No Listview
            Dim aStrs2 As String()
            ' A new row holds the item number, product code, EAN, description, unit price,
            ' quantity, discount, total and the CST code from GetCodigoCST. Its column order must
            ' match the ListView's columns.
            aStrs2 = New String() {sDados.PadLeft(3, Chr(48)), oXMLDet(iOXML).prod.cProd, oXMLDet(iOXML).prod.cEAN, oXMLDet(iOXML).prod.xProd, oXMLDet(iOXML).prod.vUnCom, oXMLDet(iOXML).prod.qCom, oXMLDet(iOXML).prod.vDesc, oXMLDet(iOXML).prod.vProd, GetCodigoCST(oXMLDet(iOXML).imposto, "ICMS_SN")}
            ' Then ListView.ListViewItemCollection.Add() Method to Add a ListViewItem
            ListViewProdutos.Items.Add(New ListViewItem(aStrs2))
            iLV = ListViewProdutos.Items.Count - 1
            ' The monospaced font keeps the columns of added rows aligned.
            ListViewProdutos.Items(iLV).Font = New System.Drawing.Font("Courier New", 10)
            oItemFound = ListViewProdutos.Items(iLV)
        Else
            oItemFound = ListViewProdutos.Items(iLV)
        End If

        oItemFound.Text = sDados.PadLeft(3, Chr(48))
        For Each oListViewItem As ListViewItem.ListViewSubItem In oItemFound.SubItems
            ' Subitems named "XPTO", whether on a found row or a newly added one, have their text
            ' cleared.
            If oListViewItem.Name = "XPTO" Then
                oListViewItem.Text = ""
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the code in TextBoxCodigo exists in the supplier or customer table, chosen
    ''' by the radio buttons. An empty code, a failed connection, a failed read or any exception all
    ''' yield False.
    ''' </summary>
    Private Function ValidarDestinatario() As Boolean
        Dim dt As DataTable
        Dim aShow As FrmShowAlert = Nothing

        ValidarDestinatario = False

        Try
            If String.IsNullOrWhiteSpace(Me.TextBoxCodigo.Text.Trim) Then Exit Try

            Auxiliar.IniciaShow(aShow, "Aguarde, Verificando Destinatário !", Me, 0, True)

            If Not Conectar(Me) Then Exit Try

            _oComando.Parameters.Clear()
            ' Unlike the search, this is an exact code match with no status filter.
            If Me.RadioButtonFornecedor.Checked Then
                _oComando.CommandText = SelectFabricante()
                _oComando.CommandText = _oComando.CommandText + "    where " & vbCrLf
                _oComando.CommandText = _oComando.CommandText + "       cod_fabricante = @codigo"
            Else
                _oComando.CommandText = SelectCliente()
                _oComando.CommandText = _oComando.CommandText + "    where " & vbCrLf
                _oComando.CommandText = _oComando.CommandText + "       tb_cliente.cod_cliente = @codigo"
            End If
            _oComando.Parameters.AddWithValue("@codigo", Me.TextBoxCodigo.Text)

            dt = New DataTable
            If _oAdo.GenericReadSql(dt, _oComando, "TB_DESTINATARIO", , True) Then
                If dt.Rows.Count > 0 Then
                    'Já existe um cliente / fornecedor com o código indicado na tela
                    ValidarDestinatario = True
                End If
            End If

        Catch ex As Exception
            ValidarDestinatario = False
        Finally
            Auxiliar.FechaShowAndNull(aShow)
        End Try

    End Function

#Region "Datagrid Design"

    ''' <summary>
    ''' Sets the behaviour of the grid's combo editors as they open. Column index 2, the model,
    ''' accepts only listed values. Other combo columns, such as the series, accept free text with
    ''' autocomplete.
    ''' </summary>
    Private Sub DataGridViewCV_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewCV.EditingControlShowing
        '
        '' Tratamento para controle do COMBO no display grid da nota emitida
        '
        If TypeOf (e.Control) Is DataGridViewComboBoxEditingControl Then
            If (CType(sender, DataGridView).CurrentCell.ColumnIndex = 2) Then ' Modelo
                CType(e.Control, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
            Else
                CType(e.Control, ComboBox).DropDownStyle = ComboBoxStyle.DropDown
                CType(e.Control, ComboBox).AutoCompleteSource = AutoCompleteSource.HistoryList
                CType(e.Control, ComboBox).AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler for enter, leave, key-up and key-press events. It tells which event fired by
    ''' walking the call stack for the nearest OnEnter, OnKeyUp, OnLeave or OnKeyPress frame, and
    ''' only that first match is acted on.
    ''' </summary>
    Private Sub EventTextBoxBackColor(ByVal sender As Object, ByVal e As EventArgs)
        Dim frames As StackFrame() = New StackTrace(True).GetFrames()
        For Each frame As StackFrame In frames
            If frame.GetMethod.Name.ToLower = "onenter" OrElse frame.GetMethod.Name.ToLower = "onkeyup" Then
                ' On enter, or on key-up with an empty field, the control is highlighted blue on
                ' white and a TextBox has all its text selected.
                If frame.GetMethod.Name.ToLower = "onenter" OrElse CType(sender, Control).Text = String.Empty Then
                    If CType(sender, Control).BackColor <> Color.CornflowerBlue Then
                        CType(sender, Control).BackColor = Color.CornflowerBlue
                        CType(sender, Control).ForeColor = Color.White
                    End If
                    If sender.GetType Is GetType(Windows.Forms.TextBox) Then
                        '---called when the TextBox gets focus---
                        CType(sender, TextBox).SelectAll()
                    End If
                    Exit For
                End If
                ' On key-up with text present and no modifier keys, any key except Shift, Tab or
                ' Enter clears the highlight. Skipping those keys keeps the highlight that focus
                ' just set.
                If e.GetType Is GetType(Windows.Forms.KeyEventArgs) AndAlso CType(e, Windows.Forms.KeyEventArgs).Modifiers = 0 Then
                    If CType(e, Windows.Forms.KeyEventArgs).KeyData = Windows.Forms.Keys.ShiftKey OrElse _
                       CType(e, Windows.Forms.KeyEventArgs).KeyData = Windows.Forms.Keys.Tab OrElse _
                       CType(e, Windows.Forms.KeyEventArgs).KeyData = Windows.Forms.Keys.Enter OrElse _
                       CType(sender, Control).BackColor = Color.White Then
                        Exit For
                    End If
                    CType(sender, Control).BackColor = Color.White
                    CType(sender, Control).ForeColor = Color.Black
                End If
                Exit For
            ElseIf frame.GetMethod.Name.ToLower = "onleave" OrElse frame.GetMethod.Name.ToLower = "onkeypress" Then
                ' Leaving a field or typing in it always restores the white background.
                If CType(sender, Control).BackColor <> Color.White Then
                    CType(sender, Control).BackColor = Color.White
                    CType(sender, Control).ForeColor = Color.Black
                End If
                If sender.GetType Is GetType(Windows.Forms.TextBox) Then
                    ' For the series, document and phone boxes, setting Handled drops any
                    ' character that is neither a digit nor a control key, such as Backspace.
                    If CType(sender, TextBox).Name = TextBoxSerie.Name OrElse _
                       CType(sender, TextBox).Name = TextBoxDocumento.Name OrElse _
                       CType(sender, TextBox).Name = TextBoxFone.Name Then
                        If e.GetType = GetType(System.Windows.Forms.KeyPressEventArgs) AndAlso Not Char.IsDigit(CType(e, Windows.Forms.KeyPressEventArgs).KeyChar) AndAlso Not Char.IsControl(CType(e, Windows.Forms.KeyPressEventArgs).KeyChar) Then
                            CType(e, Windows.Forms.KeyPressEventArgs).Handled = True
                        End If
                    ElseIf CType(sender, TextBox).Name = TextBoxDescontoNFe.Name Then
                        If e.GetType Is GetType(System.Windows.Forms.KeyPressEventArgs) Then
                            ' The discount box's keystrokes are handed to FormatVal.Valor with
                            ' False and 2.
                            FormatVal.Valor(CType(e, System.Windows.Forms.KeyPressEventArgs), CType(sender, System.Windows.Forms.TextBox), False, 2)
                        End If
                    End If
                ElseIf sender.GetType Is GetType(Windows.Forms.RichTextBox) Then
                    ' In a RichTextBox each typed character is changed to upper case before it is
                    ' inserted.
                    If e.GetType = GetType(System.Windows.Forms.KeyPressEventArgs) Then
                        CType(e, System.Windows.Forms.KeyPressEventArgs).KeyChar = Char.ToUpper(CType(e, System.Windows.Forms.KeyPressEventArgs).KeyChar)
                    End If
                End If
                Exit For
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Blocks every close, including the window's X button, until bClose is set to True.
    ''' </summary>
    Private Sub FormNotasAvulsas_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not bClose Then e.Cancel = True
    End Sub

End Class
