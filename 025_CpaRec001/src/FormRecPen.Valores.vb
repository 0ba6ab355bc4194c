' Updates product purchase costs from the received grid, asks for a supervisor when the note and
' product totals differ, and records fiscal classification and PIS/COFINS data for a product.
' AtualizaValor works through the grid rows, adds one cost update and one promotion update per row
' to a single SQL batch, and runs that batch once after the loop. AutorizaDif uses the form's
' _dDif, _strNota and _ProdDig values, which are set elsewhere in the form, and grants approval
' only through AcessoUsuario. CadastraFiscal runs every statement on _oComandoFiscal, whose
' connection VerificaFiscal attaches to the fiscal database, so that connection must be open
' before CadastraFiscal is called.
Imports System.Drawing.Drawing2D
Imports Auxiliares
Imports Conexao
Imports Almevik
Imports XmlDown
Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the user declines, since nothing is changed in that case. It returns False
    ''' only when an exception is raised or the final batch fails. Grid rows with RECEBIDO below 1
    ''' are never touched.
    ''' </summary>
    Private Function AtualizaValor() As Boolean
        Dim dtProduto As New DataTable
        Dim dtPrecoFrn As New DataTable
        Dim sSql As New String(String.Empty)
        Dim sSql1 As New String(String.Empty)
        Dim sSqlDesc As New String(String.Empty)
        Dim sSqlSub As New String(String.Empty)
        Dim sSqlIpi As New String(String.Empty)
        Dim sSqlFCP As New String(String.Empty)
        Dim sSqlAux As New String(String.Empty)

        Try

            AtualizaValor = True

            Dim bTodas As Boolean = False
            Dim bFixMargem As Boolean = False
            Dim dValor As Decimal
            Dim dPercentual As Decimal
            ' With FLG_ATUALIZA_LOJAS = "S", the cost update gets an empty store code instead of
            ' _sCodLoja. The promotion update still gets _sCodLoja.
            bTodas = If(Publicas.drEmpresa("FLG_ATUALIZA_LOJAS").ToString.ToUpper = "S", True, False)
            ' The default button is No, so pressing Enter cancels the whole update.
            If MessageBox.Show(Me, "Confirma Atualizar Preço de Compra dos Produtos ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Call Auxiliar.FechaShow(_oMsg)
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Preço"
                _oMsg.Show()
                _oComando.CommandText = String.Empty
                _oComando.CommandText = ClassComando.Preco_Fornecedor(_sCodLoja)
                ' Builds a filter from the manufacturers returned for the store. For example,
                ' codes 01 and 07 give " AND COD_FABRICANTE IN ( '01','07' )". If the read fails
                ' or returns no rows, sSql stays empty and every received row is treated as
                ' updatable.
                If _oAdo.GenericReadSql(dtPrecoFrn, _oComando, "Preco", Nothing, True) Then
                    If dtPrecoFrn.Rows.Count > 0 Then
                        sSql = " AND COD_FABRICANTE IN ( "
                        For y As Integer = 0 To dtPrecoFrn.Rows.Count() - 1 Step 1
                            sSql &= "'" & dtPrecoFrn.Rows(y).Item("COD_FABRICANTE") & "'"
                            If y < dtPrecoFrn.Rows.Count() - 1 Then sSql &= ","
                        Next
                        sSql &= " )"
                    End If

                End If
                ' bFixMargem must be reset for each row, because it decides whether this row's
                ' cost is written.
                For item = 0 To ProdutosDataGridView.Rows.Count() - 1 Step 1
                    bFixMargem = False
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    If ProdutosDataGridView.Rows(item).Cells("RECEBIDO").Value >= 1 Then
                        If dtPrecoFrn.Rows.Count > 0 Then
                            dtProduto = New DataTable
                            _oComando.CommandText = ClassComando.Produto_Fornecedor(_sCodLoja, Trim(ProdutosDataGridView.Rows(item).Cells("CODIGO").Value))
                            ' Limits the product's supplier lookup to the manufacturers collected
                            ' above.
                            _oComando.CommandText &= sSql
                            If _oAdo.GenericReadSql(dtProduto, _oComando, "Fornecedor", Nothing, True) Then
                                If dtProduto.Rows.Count > 0 Then
                                    ' A positive FORNECEDOR count leaves bFixMargem False, so the
                                    ' row is skipped. A failed read, an empty result or a zero
                                    ' count makes the row updatable.
                                    If dtProduto.Rows(0).Item("FORNECEDOR") > 0 Then
                                        bFixMargem = False
                                    Else
                                        bFixMargem = True
                                    End If
                                Else
                                    bFixMargem = True
                                End If
                            Else
                                bFixMargem = True
                            End If

                        Else
                            bFixMargem = True
                        End If

                        If bFixMargem = True Then
                            ' The four settings are read again for each updatable row. An empty
                            ' setting becomes "N", and only "S", in any case, switches its
                            ' adjustment on.
                            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com Substituicao", sSqlSub, ProPublicas.ConfiguracaoEnum.MultiLoja, String.Empty, _sCodLoja, Auxiliar.TipoConexao.Gerencial, "R")
                            If sSqlSub = String.Empty Then sSqlSub = "N"
                            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com IPI", sSqlIpi, ProPublicas.ConfiguracaoEnum.MultiLoja, String.Empty, _sCodLoja, Auxiliar.TipoConexao.Gerencial, "R")
                            If sSqlIpi = String.Empty Then sSqlIpi = "N"
                            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com Desconto", sSqlDesc, ProPublicas.ConfiguracaoEnum.MultiLoja, String.Empty, _sCodLoja, Auxiliar.TipoConexao.Gerencial, "R")
                            If sSqlDesc = String.Empty Then sSqlDesc = "N"
                            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com FCP", sSqlFCP, ProPublicas.ConfiguracaoEnum.MultiLoja, String.Empty, _sCodLoja, Auxiliar.TipoConexao.Gerencial, "R")
                            If sSqlFCP = String.Empty Then sSqlFCP = "N"
                            ' Starts from UNITARIO and applies the enabled adjustments in order.
                            ' SUBSTITUICAO, IPI and VLRFCP are row totals, so each is divided by
                            ' RECEBIDO. Example: UNITARIO 10 and DESCONTO 5 give 9.5. Adding
                            ' SUBSTITUICAO 6 with RECEBIDO 3 adds 2, for a result of 11.5.
                            dValor = ProdutosDataGridView.Rows(item).Cells("UNITARIO").Value
                            If sSqlDesc.ToUpper = "S" Then dValor -= ((dValor * ProdutosDataGridView.Rows(item).Cells("DESCONTO").Value) / 100)
                            If sSqlSub.ToUpper = "S" AndAlso ProdutosDataGridView.Rows(item).Cells("SUBSTITUICAO").Value IsNot DBNull.Value AndAlso ProdutosDataGridView.Rows(item).Cells("SUBSTITUICAO").Value > 0 Then dValor += (ProdutosDataGridView.Rows(item).Cells("SUBSTITUICAO").Value / ProdutosDataGridView.Rows(item).Cells("RECEBIDO").Value)
                            If sSqlIpi.ToUpper = "S" AndAlso ProdutosDataGridView.Rows(item).Cells("IPI").Value IsNot DBNull.Value AndAlso ProdutosDataGridView.Rows(item).Cells("IPI").Value > 0 Then dValor += (ProdutosDataGridView.Rows(item).Cells("IPI").Value / ProdutosDataGridView.Rows(item).Cells("RECEBIDO").Value)
                            If sSqlFCP.ToUpper = "S" AndAlso ProdutosDataGridView.Rows(item).Cells("VLRFCP").Value IsNot DBNull.Value AndAlso ProdutosDataGridView.Rows(item).Cells("VLRFCP").Value IsNot Nothing AndAlso ProdutosDataGridView.Rows(item).Cells("VLRFCP").Value > 0 Then dValor += (ProdutosDataGridView.Rows(item).Cells("VLRFCP").Value / ProdutosDataGridView.Rows(item).Cells("RECEBIDO").Value)

                            ' The promotion percentage is worked out only when FIXA is "N", the
                            ' new cost differs from COMPRA, it is higher, and COMPRA is not zero.
                            ' Example: a cost of 11.5 against COMPRA 10 gives 1150 / 10 - 100 =
                            ' 15. A lower cost gives 0.
                            If ProdutosDataGridView.Rows(item).Cells("FIXA").Value = "N" AndAlso Not dValor = ProdutosDataGridView.Rows(item).Cells("COMPRA").Value Then
                                If dValor > ProdutosDataGridView.Rows(item).Cells("COMPRA").Value AndAlso ProdutosDataGridView.Rows(item).Cells("COMPRA").Value <> 0 Then
                                    dPercentual = CDec(Publicas.objAUX.FormatDec(CType(((((dValor * 100) / ProdutosDataGridView.Rows(item).Cells("COMPRA").Value) - 100)), String), 2, True))
                                Else
                                    dPercentual = 0
                                End If
                            Else
                                dPercentual = 0
                            End If

                            If bTodas = False Then
                                ' Statements are only added to sSql1 here; nothing reaches the
                                ' database until the loop ends.
                                sSql1 &= ClassComando.AtualizaValor(dValor,
                                                         Trim(ProdutosDataGridView.Rows(item).Cells("CODIGO").Value),
                                                         _sCodLoja,
                                                         Trim(ProdutosDataGridView.Rows(item).Cells("MARGEM").Value),
                                                         ProdutosDataGridView.Rows(item).Cells("EMBALAGEM").Value,
                                                         Trim(ProdutosDataGridView.Rows(item).Cells("FIXA").Value),
                                                         ProdutosDataGridView.Rows(item).Cells("VENDA").Value,
                                                         ProdutosDataGridView.Rows(item).Cells("CONVERSOR").Value)
                                sSql1 &= ProPublicas.AtualizaPromocao(ProdutosDataGridView.Rows(item).Cells("CODIGO").Value, _sCodLoja, GenericCommand.GenericConnection, dPercentual)
                            Else
                                sSql1 &= ClassComando.AtualizaValor(dValor,
                                                         Trim(ProdutosDataGridView.Rows(item).Cells("CODIGO").Value),
                                                         String.Empty,
                                                         Trim(ProdutosDataGridView.Rows(item).Cells("MARGEM").Value),
                                                         ProdutosDataGridView.Rows(item).Cells("EMBALAGEM").Value,
                                                         Trim(ProdutosDataGridView.Rows(item).Cells("FIXA").Value),
                                                         ProdutosDataGridView.Rows(item).Cells("VENDA").Value,
                                                         ProdutosDataGridView.Rows(item).Cells("CONVERSOR").Value)
                                sSql1 &= ProPublicas.AtualizaPromocao(ProdutosDataGridView.Rows(item).Cells("CODIGO").Value, _sCodLoja, GenericCommand.GenericConnection, dPercentual)
                            End If
                            ' sSqlAux is cleared for each row. With ALTERACAD = "S", it records
                            ' the grid's current COMPRA, MARGEM, VENDA and EMBALAGEM values in the
                            ' log text.
                            sSqlAux = String.Empty
                            If Trim(ProdutosDataGridView.Rows(item).Cells("ALTERACAD").Value) = "S" Then
                                sSqlAux &= "Alteração de Valores: "
                                sSqlAux &= "COMPRA: " & ProdutosDataGridView.Rows(item).Cells("COMPRA").Value & " "
                                sSqlAux &= "MARGEM: " & ProdutosDataGridView.Rows(item).Cells("MARGEM").Value & " "
                                sSqlAux &= "VENDA: " & ProdutosDataGridView.Rows(item).Cells("VENDA").Value & " "
                                sSqlAux &= "EMBALAGEM: " & ProdutosDataGridView.Rows(item).Cells("EMBALAGEM").Value & " "
                            End If
                            ' A "G" occurrence is logged for every updated row, dated with the
                            ' company's DTA_FATURAMENTO. A "P" occurrence with the same text is
                            ' added only when the computed cost differs from COMPRA. Both are
                            ' called before the batch runs.
                            Call Util.Registra_Ocor("Produto Atualizado na Recepção com Valor: " & ProdutosDataGridView.Rows(item).Cells("UNITARIO").Value & " Todas: " & bTodas & " Fixa Margem: " & Trim(ProdutosDataGridView.Rows(item).Cells("FIXA").Value) & " " & sSqlAux & " Nota: " & NotaTextBox.Text, _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))), _sCodLoja, "G", Trim(ProdutosDataGridView.Rows(item).Cells("CODIGO").Value), ProPublicas.sUser, Nothing)
                            If CDec(ProdutosDataGridView.Rows(item).Cells("COMPRA").Value) <> dValor Then Call Util.Registra_Ocor("Produto Atualizado na Recepção com Valor: " & ProdutosDataGridView.Rows(item).Cells("UNITARIO").Value & " Todas: " & bTodas & " Fixa Margem: " & Trim(ProdutosDataGridView.Rows(item).Cells("FIXA").Value) & " " & sSqlAux & " Nota: " & NotaTextBox.Text, _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))), _sCodLoja, "P", Trim(ProdutosDataGridView.Rows(item).Cells("CODIGO").Value), ProPublicas.sUser, Nothing)
                        End If

                    End If

                Next

                ' All the rows' statements are run in one call, and its failure is the only
                ' non-exception path that returns False.
                _oComando.CommandText = sSql1
                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True) Then AtualizaValor = False

            End If


        Catch ex As Exception
            ' The error is shown and the method returns False; statements added before the
            ' exception are never run.
            MessageBox.Show(Me, ex.Message, "Erro AtualizaValor", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            AtualizaValor = False
        Finally
            ' Runs on every path, so the progress alert is closed whether the update finished,
            ' failed or was declined.
            Call Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the dialog returns OK and AcessoUsuario succeeds. The name it fills
    ''' in goes into a "G" occurrence, keyed to the supplier's COD_FABRICANTE. An exception is shown
    ''' and leaves the default False.
    ''' </summary>
    Private Function AutorizaDif() As Boolean
        Dim sMsg As New String(String.Empty)
        Dim sUser As New String(String.Empty)
        Try

            AutorizaDif = False
            'Montando Mensagem para chamar Autorização
            sMsg = "Diferença de R$" & _dDif & " Entre o Valor da Nota R$" & Publicas.objAUX.FormatDec(_strNota.dTotal, 2, True) & vbNewLine
            sMsg &= "e Produto + Substituição/Ipi/Outros R$"
            sMsg &= _ProdDig

            'Chamando Senha do Supervisor
            If _oAlerta.SvMsgBox("Atenção", sMsg, MessageBoxIcon.Information, CStr(3) & ";" & CStr(1) & ";", "Cancela;Autoriza;", Me, Windows.Forms.DialogResult.OK, ContentAlignment.MiddleCenter) = Windows.Forms.DialogResult.OK Then
                If AcessoUsuario(sUser) Then
                    AutorizaDif = True
                    Call Util.Registra_Ocor("Usuario " & sUser & " Autorizou Diferença de Valor Na Nota " & Me.NotaTextBox.Text & " Data = " & Me.DataMaskedTextBox.Text & "!", _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))), ProPublicas.sCodLoja, "G", _drFabricante("COD_FABRICANTE").ToString, ProPublicas.sUser, Nothing)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AcessoUsuario", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try


    End Function

    ''' <summary>
    ''' Links the product to a classification code for sNcm, creating the code when needed, and then
    ''' records any missing PIS/COFINS entry rows for type "E" in the company's UF. The result
    ''' starts as the outcome of the NCM update and can only change to False afterwards.
    ''' </summary>
    Private Function CadastraFiscal(sNcm As String, sCodProd As String, sCodPis As String, dPis As Decimal, sCodCofins As String, dCofins As Decimal) As Boolean
        Dim dtClass As New DataTable
        Dim dtAuxiliar As New DataTable
        Dim sCodClass As New String(String.Empty)

        Try
            ' When the NCM lookup fails or finds nothing, the next code from CodClassfis is
            ' inserted for this NCM. The result of that insert is not checked.
            _oComandoFiscal.CommandText = ClassComando.Classificacao(sNcm.Trim)
            If _oAdo.GenericReadSql(dtClass, _oComandoFiscal, "NCM", Nothing, True) AndAlso dtClass.Rows.Count > 0 Then
                sCodClass = dtClass.Rows(0).Item("COD_CLASSIFICACAO").ToString.Trim
            Else
                _oComandoFiscal.CommandText = StringConexao.CodClassfis
                If _oAdo.GenericReadSql(dtClass, _oComandoFiscal, "NCM", Nothing, True) Then
                    If dtClass.Rows.Count > 0 Then
                        sCodClass = dtClass.Rows(0).Item("CODIGO").ToString
                        _oComandoFiscal.CommandText = ClassComando.InsertClassificacao(sCodClass, sNcm.Trim)
                        _oAdo.GenericExecSqlNonQuery(_oComandoFiscal, False, False, True, True)
                    End If
                End If
            End If

            'Atualizando o Codigo Fiscal
            _oComandoFiscal.CommandText = ClassComando.AtuNcm(sCodProd, sCodClass)
            CadastraFiscal = _oAdo.GenericExecSqlNonQuery(_oComandoFiscal, False, False, True, True)

            ' Without a company UF, the PIS/COFINS steps are skipped and only the NCM result
            ' counts.
            If Publicas.drEmpresa("UF").ToString <> String.Empty Then

                If sCodPis <> String.Empty Then

                    dtAuxiliar = New DataTable
                    _oComandoFiscal.CommandText = ClassComando.Pis(sCodPis, "E", Publicas.drEmpresa("UF").ToString)
                    ' An entry is inserted only when the lookup fails or finds no row. An existing
                    ' entry keeps its rate, so dPis is used only for new entries. The COFINS block
                    ' below follows the same rule.
                    If Not _oAdo.GenericReadSql(dtAuxiliar, _oComandoFiscal, "PIS", Nothing, True) OrElse dtAuxiliar.Rows.Count = 0 Then
                        _oComandoFiscal.CommandText = ClassComando.InsertPis(sCodPis, dPis, "E", Publicas.drEmpresa("UF").ToString)
                        If Not _oAdo.GenericExecSqlNonQuery(_oComandoFiscal, False, False, True, True) Then CadastraFiscal = False
                    End If
                End If

                If sCodCofins <> String.Empty Then

                    dtAuxiliar = New DataTable
                    _oComandoFiscal.CommandText = ClassComando.Cofins(sCodCofins, "E", Publicas.drEmpresa("UF").ToString)
                    If Not _oAdo.GenericReadSql(dtAuxiliar, _oComandoFiscal, "COFINS", Nothing, True) OrElse dtAuxiliar.Rows.Count = 0 Then
                        _oComandoFiscal.CommandText = ClassComando.InsertCofins(sCodCofins, dCofins, "E", Publicas.drEmpresa("UF").ToString)
                        If Not _oAdo.GenericExecSqlNonQuery(_oComandoFiscal, False, False, True, True) Then CadastraFiscal = False
                    End If
                End If

                ' Product tax data is written only when the company has a COD_REGIME and at least
                ' one of the PIS or COFINS codes was given.
                If Publicas.drEmpresa("COD_REGIME").ToString <> String.Empty Then

                    If sCodPis <> String.Empty OrElse sCodCofins <> String.Empty Then
                        _oComandoFiscal.CommandText = ClassComando.DadosProduto(sCodProd, Publicas.drEmpresa("UF").ToString, "E", Publicas.drEmpresa("COD_REGIME").ToString, sCodPis, sCodCofins)
                        If Not _oAdo.GenericExecSqlNonQuery(_oComandoFiscal, False, False, True, True) Then CadastraFiscal = False
                    End If

                End If

            End If
        Catch ex As Exception
            ' The method name is added to the message and the exception is rethrown for the caller
            ' to report.
            Throw New Exception("Erro CadastraFiscal" & vbNewLine & ex.Message)
        End Try

    End Function

End Class
