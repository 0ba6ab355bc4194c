' Cancellation and stock-adjustment helpers for the stock movement form, all working on shared
' form state: the product grid ProdMovDataGridView, the shared command _oComando with its data
' helper _oAdo, the store code _sLoja and the selected occurrence row _drOcor. AtualizaEstoque
' turns each grid row into SQL text and returns it without running it, giving back an empty string
' when it refuses a quantity or fails. BuscaCfop loads one product's fiscal data into strDados.
' CancelaNfe either cancels an issued invoice, loading its items into the grid and optionally
' restoring their stock, or voids an unused invoice number; which one it does depends on whether
' the series box is enabled.
Imports Auxiliares
Imports Conexao

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a multi-statement SQL script from ProdMovDataGridView, one Insert_Info_Estoque and
    ''' one UpdateProdMov per row separated by CRLF, and returns it unexecuted. The operation per
    ''' row comes from _drOcor("TIP_OCORRENCIA_ESTOQUE"): A adjusts to a counted quantity, E is an
    ''' entry, S is an exit. An empty return tells the caller there is nothing to run.
    ''' </summary>
    Private Function AtualizaEstoque(sCodfab As String, sTipo As String, sDtMov As String) As String
        Dim sScript As String = String.Empty
        Dim dcQtde As Decimal = 0
        Dim dcPmu As Decimal = 0
        Dim dcEstoque As Decimal = 0
        Dim sTipOpe As New String(String.Empty)

        Try
            sScript = String.Empty
            For i As Integer = 0 To ProdMovDataGridView.Rows.Count - 1
                ' The occurrence type is read from the shared _drOcor row, not from the grid, so
                ' every row in one call gets the same treatment; upper-casing lets "a" match "A".
                Select Case _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                    Case "A"
                        dcQtde = ProdMovDataGridView.Rows(i).Cells("QTDE").Value
                        ' For an adjustment, ESTOQUE holds current stock and QTDE the counted
                        ' quantity, and dcEstoque becomes their absolute difference. Example:
                        ' stock 10 and count 7 give 3; stock 4 and count 7 also give 3.
                        If ProdMovDataGridView.Rows(i).Cells("ESTOQUE").Value > ProdMovDataGridView.Rows(i).Cells("QTDE").Value Then
                            dcEstoque = ProdMovDataGridView.Rows(i).Cells("ESTOQUE").Value - ProdMovDataGridView.Rows(i).Cells("QTDE").Value
                        Else
                            dcEstoque = ProdMovDataGridView.Rows(i).Cells("QTDE").Value - ProdMovDataGridView.Rows(i).Cells("ESTOQUE").Value
                        End If
                        ' Direction of the adjustment: a count above stock is an entry (E),
                        ' anything else an exit (S). Stock 4 and count 7 give +3, so E; stock 10
                        ' and count 7 give -3, so S; equal values give 0 and fall to S with a zero
                        ' quantity.
                        If (ProdMovDataGridView.Rows(i).Cells("QTDE").Value - ProdMovDataGridView.Rows(i).Cells("ESTOQUE").Value) > 0 Then
                            sTipOpe = "E"
                        Else
                            sTipOpe = "S"
                        End If
                        dcPmu = ProdMovDataGridView.Rows(i).Cells("PMU").Value
                    Case "E"
                        ' The manufacturer code from the grid replaces the sCodfab argument; a
                        ' missing or DBNull cell is passed on as an empty string.
                        If ProdMovDataGridView.Rows(i).Cells("CODFAB").Value IsNot Nothing AndAlso
                            ProdMovDataGridView.Rows(i).Cells("CODFAB").Value IsNot DBNull.Value Then
                            sCodfab = ProdMovDataGridView.Rows(i).Cells("CODFAB").Value
                        Else
                            sCodfab = String.Empty
                        End If
                        dcQtde = ProdMovDataGridView.Rows(i).Cells("QTDE").Value
                        ' A zero or negative quantity stops the whole batch. The script is cleared
                        ' before leaving the Try, so rows already processed are dropped too and
                        ' the caller gets an empty string.
                        If dcQtde <= 0 Then
                            MessageBox.Show(Me, "Quantidade Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            sScript = String.Empty
                            Exit Try
                        End If
                        ' The unit average cost of an entry is calculated from the row's sale
                        ' value and quantity. When that calculation returns 0, the PMU already in
                        ' the grid is used instead.
                        dcPmu = Almevik.CalcImposto.PMU(Me, ProdMovDataGridView.Rows(i).Cells("VENDA").Value,
                                                ProdMovDataGridView.Rows(i).Cells("QTDE").Value, 1,
                                                String.Empty, 0, 0, 0, 0, ProdMovDataGridView.Rows(i).Cells("CODIGO").Value.ToString,
                                                sCodfab, _sLoja, Auxiliares.Auxiliar.TipoConexao.SQL)
                        If dcPmu = 0 Then
                            dcPmu = ProdMovDataGridView.Rows(i).Cells("PMU").Value
                        End If
                        sTipOpe = "E"
                        ' For entries and exits the quantity written to the stock-info record is
                        ' the full row quantity. In the adjustment case it is only the difference.
                        dcEstoque = ProdMovDataGridView.Rows(i).Cells("QTDE").Value

                    Case "S"
                        dcQtde = ProdMovDataGridView.Rows(i).Cells("QTDE").Value
                        If dcQtde <= 0 Then
                            MessageBox.Show(Me, "Quantidade Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            sScript = String.Empty
                            Exit Try
                        End If
                        sTipOpe = "S"
                        dcEstoque = ProdMovDataGridView.Rows(i).Cells("QTDE").Value
                        dcPmu = ProdMovDataGridView.Rows(i).Cells("PMU").Value
                    ' Any other occurrence type clears the script built so far.
                    Case Else
                        sScript = String.Empty
                End Select

                ' Each row adds its insert with a 1-based sequence number (i + 1) and the fixed
                ' flag "A". The product update that follows gets the quantity, the cost and the
                ' same occurrence type.
                sScript += Almevik.StringConexao.Insert_Info_Estoque(ProdMovDataGridView.Rows(i).Cells("CODIGO").Value, sTipo, sTipOpe,
                                 dcEstoque, "A", Almevik.ProPublicas.sUser, _sLoja, i + 1) + vbCrLf
                sScript += CommandMovimentacao.UpdateProdMov(dcQtde, dcPmu, ProdMovDataGridView.Rows(i).Cells("CODIGO").Value,
                                                             _sLoja, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper) + vbCrLf
            Next
        Catch ex As Exception
            ' On any exception the partial script is dropped, so the caller never receives a
            ' half-built batch.
            sScript = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro AtualizaEstoque", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return sScript
    End Function

    ''' <summary>
    ''' Loads fiscal data for one product in the current store into the form-level strDados: CFOP,
    ''' taxation and situation codes and percentages, classification, MVA, and the COFINS and PIS
    ''' flags and codes. Only the first returned row is used. If the query fails or finds nothing,
    ''' strDados is not replaced and keeps its previous contents.
    ''' </summary>
    Private Sub BuscaCfop(sCodProd As String)
        Dim dtT As New DataTable
        Dim dr As DataRow
        Try
            ' The parameters are cleared first because _oComando is shared by the form's other
            ' queries.
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sLoja)
                .AddWithValue("@CODPRODUTO", sCodProd)
            End With
            _oComando.CommandText = CommandMovimentacao.SelectCFop("D")
            If _oAdo.GenericReadSql(dtT, _oComando, "CFOP") Then
                If dtT.Rows.Count > 0 Then
                    strDados = New DadosFiscais
                    dr = dtT.Rows(0)
                    strDados.sCFOP = dr("COD_CFOP").ToString
                    strDados.sCodTrib = dr("COD_TRIBUTACAO").ToString
                    strDados.sCodSit = dr("COD_SITUACAO").ToString
                    strDados.dPerTrib = dr("PER_TRIBUTACAO")
                    strDados.dPerSit = dr("PER_SITUACAO")
                    strDados.sClassificacao = dr("COD_CLASSIFICACAO").ToString
                    strDados.sCodMva = dr("COD_MVA").ToString
                    strDados.sFlgCofins = dr("FLG_COFINS").ToString
                    strDados.sCodCofins = dr("COD_COFINS").ToString
                    strDados.sFlgPis = dr("FLG_PIS").ToString
                    strDados.sCodPis = dr("COD_PIS").ToString
                    dr = Nothing
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro BuscaCfop", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the operation went through. With the series box disabled it cancels
    ''' an issued invoice; with it enabled it voids an invoice number. Each route first asks
    ''' NFeExterno whether an external service handles invoices. If so, the request goes through
    ''' Executar_ADM; otherwise GravaNotaFiscal records it, with sTipo as the operation code. On
    ''' success the form is reset.
    ''' </summary>
    Private Function CancelaNfe(sTipo As String) As Boolean
        Dim sNroNota As New String(String.Empty)
        Dim sSerie As New String(String.Empty)
        Dim sScriptNota As New String(String.Empty)
        Dim sMsg As New String(String.Empty)
        Dim dtProdMov As New DataTable
        Dim dtNota As New DataTable
        Dim drNfe As DataRow
        Dim nfeEnv As ClassNota.ClassPublicas.strEnvio
        Dim nfeRet As ClassNota.ClassPublicas.strResposta
        Dim strNotaOld As ClassNota.Nota.DadosNota
        Dim strTransp As ClassNota.Nota.Transportador
        Dim bRet As Boolean = False

        ' Assigning the function name sets the default result, so every early Exit Try returns
        ' False.
        CancelaNfe = False

        Try
            drNfe = Nothing
            nfeEnv = New ClassNota.ClassPublicas.strEnvio
            nfeRet = New ClassNota.ClassPublicas.strResposta

            ' The invoice number is always required. The series is required only when its box is
            ' enabled, which is void mode.
            If Trim(CodigoTextBox.Text) = String.Empty Then
                MessageBox.Show(Me, "Informe Número de Nota Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CodigoTextBox.Select()
                Exit Try
            End If

            If SerieTextBox.Enabled Then
                If Trim(SerieTextBox.Text) = String.Empty Then
                    MessageBox.Show(Me, "Informe Número de Serie Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    SerieTextBox.Select()
                    Exit Try
                End If
            End If

            ' A disabled series box means cancelling an existing invoice. The invoice is looked up
            ' by number in this store with movement flag "N" and situation flag "C".
            If Not SerieTextBox.Enabled Then

                _dtNota = New DataTable
                _drNota = Nothing
                _oComando.CommandText = CommandMovimentacao.NotaMov()
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NRONOTA", Trim(CodigoTextBox.Text))
                    .AddWithValue("@CODLOJA", _sLoja)
                    .AddWithValue("@FLGMOVIMENTACAO", "N")
                    .AddWithValue("@FLAGSITUACAO", "C")
                End With
                _oAdo.GenericReadSql(_dtNota, _oComando, "Nota")
                ' A single match is taken directly. Several matches are offered in a browse
                ' dialog, where the user may pick one or none. No match only sets the message
                ' shown at the end.
                If _dtNota.Rows.Count = 1 Then
                    _drNota = _dtNota.Rows(0)
                ElseIf _dtNota.Rows.Count > 1 Then
                    _oBrow = New Almevik.FormbrowsePrd
                    _drNota = _oBrow.BrowseTable(_dtNota, "Nota Fiscal", "N", False, False, False, True, True, False, False)
                Else
                    sMsg = "Número de Nota Fiscal não Localizado !"
                End If
                If _drNota IsNot Nothing Then
                    ' Cancellation is refused when more than 24 hours have passed since
                    ' DTA_HRA_NOTA; an invoice issued 30 hours ago gives 30 > 24. Clearing _drNota
                    ' skips every later step, and the reason is shown at the end.
                    If DateDiff(DateInterval.Hour, _drNota("DTA_HRA_NOTA"), Date.Now) > 24 Then
                        sMsg = "Conforme Ato COTEPE 35/10:" & vbCrLf &
                               "Nota " & _drNota("NRO_NOTA").ToString & " Excedeu o Tempo Limite de 24 Horas." & vbCrLf &
                               "Cancelamento não Autorizado !"
                        _drNota = Nothing
                    End If
                End If
                If _drNota IsNot Nothing Then
                    sNroNota = _drNota("NRO_NOTA")
                    sSerie = _drNota("NRO_SERIE")

                    ' Only invoices of type "S" have their items reloaded. For other types
                    ' sScriptNota stays empty, and the user is then asked whether to cancel
                    ' without products.
                    If _drNota("TIPO") = "S" Then
                        _dtNota = New DataTable
                        _oComando.CommandText = CommandMovimentacao.NotaProdMov(_sLoja, sNroNota, "N", _oData.DToST(_drNota("DTA_HRA_NOTA"), False))
                        DescricaoLabel.Text = "Nota " & Trim(CodigoTextBox.Text) & " - " & _drNota("DSC_FANTASIA")

                        If _oAdo.GenericReadSql(_dtNota, _oComando, "Produto") Then
                            If _dtNota.Rows.Count > 0 Then
                                ' The grid is prepared in "C" mode before any item is added, and
                                ' only when items exist. The positional values in Rows.Add must
                                ' follow that column layout.
                                Desenhar("C")
                                For i As Integer = 0 To _dtNota.Rows.Count - 1
                                    ProdMovDataGridView.Rows.Add(_dtNota.Rows(i)("COD_PRODUTO").ToString,
                                                            _dtNota.Rows(i)("DSC_PRODUTO").ToString,
                                                            _dtNota.Rows(i)("QTD_PEDIDO").ToString,
                                                            _dtNota.Rows(i)("VLR_ITEM").ToString,
                                                            _dtNota.Rows(i)("VLR_DESC_TOTAL").ToString,
                                                            _dtNota.Rows(i)("FLG_OPERACAO").ToString,
                                                            _dtNota.Rows(i)("vlr_despesas").ToString,
                                                            _dtNota.Rows(i)("FLG_KIT").ToString,
                                                            _dtNota.Rows(i)("VLR_IPI").ToString,
                                                            _dtNota.Rows(i)("COD_UNIDADE").ToString,
                                                            _dtNota.Rows(i)("QTA_ESTOQUE").ToString,
                                                            _dtNota.Rows(i)("FLG_CONTROLE").ToString,
                                                            _dtNota.Rows(i)("NRO_LOTE").ToString,
                                                            _dtNota.Rows(i)("VLR_COMPRA").ToString,
                                                            _dtNota.Rows(i)("QTD_EMBALAGEM").ToString,
                                                            _dtNota.Rows(i)("VLR_PMU").ToString)
                                    ' Each item adds a VoltaEstoque statement built from the
                                    ' product, its operation flag and the ordered quantity. These
                                    ' statements run only after the invoice itself has been
                                    ' cancelled.
                                    sScriptNota += CommandMovimentacao.VoltaEstoque(_sLoja, _dtNota.Rows(i)("COD_PRODUTO").ToString, _dtNota.Rows(i)("FLG_OPERACAO").ToString, _dtNota.Rows(i)("QTD_PEDIDO"), Almevik.ProPublicas.sUser)
                                Next
                            End If
                        End If

                    End If

                    ' The default button is No, so pressing Enter keeps the stock restore. Yes
                    ' twice clears the script and cancels without touching stock; Yes then No
                    ' abandons the cancellation. When no items were found, No abandons and Yes
                    ' cancels without stock changes.
                    If sScriptNota <> String.Empty Then
                        If MessageBox.Show(Me, "Cancelamento de Nota SEM Movimentação de Estoque ?", "Atenção",
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            If MessageBox.Show(Me, "O Cancelamento não Retornará os Produtos ao Estoque." & vbCr &
                                               "Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                sScriptNota = ""
                            Else
                                _drNota = Nothing
                            End If
                        End If
                    Else
                        If MessageBox.Show(Me, "Produtos da Nota, não Localizados !" & vbCr &
                                           "Confirma Cancelamento de Nota, Mesmo Assim ?", "Atenção",
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            _drNota = Nothing
                        End If
                    End If
                End If

                If _drNota IsNot Nothing Then
                    ' NFeExterno picks the route and fills drNfe with the integration code and
                    ' description sent in the request.
                    If ClassNota.Nota.NFeExterno(_oComando, drNfe) Then
                        nfeEnv = New ClassNota.ClassPublicas.strEnvio
                        nfeRet = New ClassNota.ClassPublicas.strResposta

                        nfeEnv.sCodInt = drNfe("COD_NFE").ToString
                        nfeEnv.sDscInt = drNfe("DSC_NFE").ToString
                        nfeEnv.sCNPJEmissor = Publicas.drEmpresa("NRO_CNPJ").ToString.ToUpper
                        nfeEnv.sCodTerminal = "999"
                        nfeEnv.sCodVendedorSistema = Almevik.ProPublicas.sUser
                        nfeEnv.sSerie = sSerie
                        nfeEnv.sModelo = "55"
                        nfeEnv.sNumeroInicial = sNroNota
                        nfeEnv.sJustificativa = "Cancelado pelo Usuario " & Almevik.ProPublicas.sUser & " em Movimentacao Estoque"
                        nfeRet.Status = ""
                        nfeRet.Msg = ""
                        ' The local invoice is marked "C" only after the external cancellation
                        ' reports success. Otherwise bRet stays False and nothing further happens.
                        If ClassNota.clsInvoicy.Executar_ADM(Me, clsEnum.ToDescriptionFromEnum(ClassNota.clsInvoicy.enum_ADM.Cancelamento), 3, nfeEnv, nfeRet) Then
                            bRet = ClassNota.Nota.UpdateNota(_sLoja, _drNota("IDE_NOTA"), "C", _oComando.Connection, Auxiliares.Auxiliar.TipoConexao.SQL)
                        End If
                    Else
                        strNotaOld.sUsuario = Almevik.ProPublicas.sUser
                        strNotaOld.sCodOperacao = sTipo
                        strNotaOld.sIdeNota = _drNota("IDE_NOTA")
                        strNotaOld.sIdePedido = String.Empty
                        strNotaOld.sNroSerie = sSerie
                        strNotaOld.sNroModelo = _drNota("NRO_MODELO")
                        ' The model from the invoice row falls back to "55" when it is Nothing and
                        ' again when it is blank after trimming. For example, "  " becomes "" and
                        ' then "55".
                        strNotaOld.sNroModelo = If(strNotaOld.sNroModelo, "55").Trim
                        If strNotaOld.sNroModelo = String.Empty Then
                            strNotaOld.sNroModelo = "55"
                        End If

                        strNotaOld.sNroNota = sNroNota
                        strNotaOld.sOperacao = String.Empty
                        strNotaOld.sNrNfe = String.Empty
                        strNotaOld.sData = String.Empty
                        strNotaOld.sChave = String.Empty
                        bRet = ClassNota.Nota.GravaNotaFiscal(Me, New ClassNota.Nota.NotaCliente With {.sCodCliente = _sLoja}, Nothing,
                                                              Nothing, strNotaOld, strTransp,
                                                              Auxiliares.Auxiliar.TipoConexao.SQL, Nothing, "N", "")
                    End If

                    If bRet Then
                        If sScriptNota <> String.Empty Then
                            ' GravaMovimentacao must succeed before the stock script runs. If it
                            ' fails, stock is left untouched and the result is False at this
                            ' point.
                            If GravaMovimentacao(_sNroMov, _sDtMov, False) Then
                                Auxiliar.FechaShow(_oMsg)
                                _oMsg = New FrmShowAlert
                                With _oMsg
                                    .lblMSG.Text = "Gravando !"
                                    .Show(Me)
                                    .Refresh()
                                End With
                                ' The collected VoltaEstoque statements run together as one
                                ' command text on the shared command.
                                _oComando.CommandText = sScriptNota
                                CancelaNfe = _oAdo.GenericExecSqlNonQuery(_oComando, True)
                            Else
                                CancelaNfe = False
                            End If
                            ' A successful restore and a cancellation without stock both go to the
                            ' occurrence log with the company billing date. The log text records
                            ' which of the two happened.
                            If CancelaNfe Then
                                Conexao.Util.Registra_Ocor("Cancelamento de NFe:  " & Trim(CodigoTextBox.Text) & " Usuário: " &
                                                        _sLoja & " COM Baixa de Estoque",
                                                        _oData.DToS(_drEmpresa("DTA_FATURAMENTO")), _sLoja,
                                                        "O", _sLoja, _sLoja)
                            Else
                                sMsg = "Não Foi Possível Voltar o Estoque dos " & vbCr &
                                       "Produtos Desta Nota Fiscal !"
                            End If
                        Else
                            sMsg = "OBS: Cancelamento sem Baixa de Estoque !"
                            Conexao.Util.Registra_Ocor("Cancelamento de Nfe: " & Trim(CodigoTextBox.Text) & " Usuário: " &
                                                        _sLoja & " SEM Baixa de Estoque",
                                                       _oData.DToS(_drEmpresa("DTA_FATURAMENTO")), _sLoja,
                                                       "O", _sLoja, _sLoja)
                        End If
                        ' The invoice is already cancelled at this point, so the result is forced
                        ' to True. Any note about stock, whether a failed restore or no restore,
                        ' is appended to the success message on a new line.
                        sMsg = OcorrenciaComboBox.Text & " Efetuada com Sucesso !" &
                                        IIf(sMsg <> String.Empty, vbCr, "") & sMsg
                        CancelaNfe = True
                    End If
                End If

                ' Every message of the cancel route, error or success, is shown here in a single
                ' warning box.
                If Not String.IsNullOrEmpty(sMsg) Then
                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                ' Void mode: IniciarInutilizacao must approve the number and series first. It
                ' receives the form-level _drNfe, while the external check below fills the local
                ' drNfe.
                If ClassNota.Nota.IniciarInutilizacao(Me, Trim(CodigoTextBox.Text), Trim(SerieTextBox.Text), "55", _drNfe) Then
                    If ClassNota.Nota.NFeExterno(_oComando, drNfe) Then
                        nfeEnv = New ClassNota.ClassPublicas.strEnvio
                        nfeRet = New ClassNota.ClassPublicas.strResposta

                        nfeEnv.sCodInt = drNfe("COD_NFE").ToString
                        nfeEnv.sDscInt = drNfe("DSC_NFE").ToString
                        nfeEnv.sCNPJEmissor = Publicas.drEmpresa("NRO_CNPJ").ToString.ToUpper
                        nfeEnv.sCodTerminal = "999"
                        nfeEnv.sCodVendedorSistema = Almevik.ProPublicas.sUser
                        nfeEnv.sSerie = Trim(SerieTextBox.Text)
                        nfeEnv.sModelo = "55"
                        nfeEnv.sNumeroInicial = Trim(CodigoTextBox.Text)
                        ' The initial and final numbers are the same, so exactly one number is
                        ' voided.
                        nfeEnv.sNumeroFinal = Trim(CodigoTextBox.Text)
                        nfeEnv.sJustificativa = "Inutilizado pelo Usuario " & Almevik.ProPublicas.sUser & " em Movimentacao Estoque"
                        nfeRet.Status = ""
                        nfeRet.Msg = ""
                        ' A successful service call is not the final result. The void is then
                        ' recorded by GravarNFeAdmExt with status "I", and that result becomes the
                        ' return value.
                        CancelaNfe = ClassNota.clsInvoicy.Executar_ADM(Me, clsEnum.ToDescriptionFromEnum(ClassNota.clsInvoicy.enum_ADM.Inutilizacao), 3, nfeEnv, nfeRet)
                        If CancelaNfe Then
                            CancelaNfe = False
                            CancelaNfe = ClassNota.Nota.GravarNFeAdmExt(Me, _drNfe IsNot Nothing, _sLoja, nfeEnv.sSerie, nfeEnv.sModelo, nfeEnv.sNumeroInicial, "I", _oComando.Connection, Auxiliares.Auxiliar.TipoConexao.SQL)
                        End If
                    Else
                        strNotaOld.sUsuario = Almevik.ProPublicas.sUser
                        strNotaOld.sCodOperacao = sTipo
                        strNotaOld.sIdePedido = String.Empty
                        strNotaOld.sNroSerie = Trim(SerieTextBox.Text)
                        ' Here the model is not read from any row. It takes the same "55" fallback
                        ' unless the field already holds a value.
                        strNotaOld.sNroModelo = If(strNotaOld.sNroModelo, "55").Trim
                        If strNotaOld.sNroModelo = String.Empty Then
                            strNotaOld.sNroModelo = "55"
                        End If

                        strNotaOld.sNroNota = Trim(CodigoTextBox.Text)
                        strNotaOld.sNrNfe = String.Empty
                        strNotaOld.sData = String.Empty
                        strNotaOld.sOperacao = String.Empty
                        strNotaOld.sChave = String.Empty
                        ' Without an external service the void is recorded locally. A success
                        ' message is shown here because this branch has no shared message at the
                        ' end.
                        If ClassNota.Nota.GravaNotaFiscal(Me, New ClassNota.Nota.NotaCliente With {.sCodCliente = _sLoja}, Nothing,
                                                      Nothing, strNotaOld, strTransp,
                                                      Auxiliares.Auxiliar.TipoConexao.SQL, Nothing, "N", "") Then
                            MessageBox.Show(Me, OcorrenciaComboBox.Text & " Efetuada com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            CancelaNfe = True
                        End If
                    End If
                End If
            End If

            ' A successful cancellation or void clears the form for the next operation.
            If CancelaNfe Then
                LimpaTudo()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CancelaNfe", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CancelaNfe = False
        Finally
            ' The "Gravando" alert is closed here whatever the outcome, including after an
            ' exception.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

End Class
