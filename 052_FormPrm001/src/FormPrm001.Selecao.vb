' Builds the SQL text and selection data behind the promotion-editing form. Produtos examines one
' row of ProdutoDataGridView, compares it with the products already in _dtProduto, and appends
' update or delete statements to a StringBuilder owned by the caller, which runs the whole batch
' later. SelecaodeProdutos turns the rows of a filter dialog into SELECT statements and reads the
' matching products. SelecionaLoja loads the stores linked to the promotion and lets the user edit
' that list. The methods share _oComando, _oAdo, _drPromo and sCodLoja, and each one overwrites
' the command text before using it.
Imports System
Imports System.Security
Imports System.Security.AccessControl
Imports System.Text
Imports Almevik
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Auxiliares
Imports clseCommerce
Imports System.Drawing.Printing

Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

#Region " Metodos "

    ''' <summary>
    ''' Call once per grid row with the same sbComando, sAux and spButtonExcluir. sAux collects the
    ''' codes of deleted rows as "code , ". spButtonExcluir carries the delete choice across calls:
    ''' "" asks with four buttons, "E" asks Yes/No only, "S" deletes without asking and "N" keeps
    ''' without asking.
    ''' </summary>
    Private Function Produtos(ByRef sbComando As StringBuilder, ByVal iProd As Integer, ByRef sAux As String _
                              , ByRef spButtonExcluir As String) As Boolean
        ' Buy/pay kit quantities for the row, with the Ant variables holding the earlier values.
        ' They are read only in quantity mode (QtdRadionButton) and stay 0 otherwise.
        Dim iPaguKitCab As Integer
        Dim iCompreKitCab As Integer
        Dim iPaguKitCabAnt As Integer
        Dim iCompreKitCabAnt As Integer
        Dim sMens As New SMessages
        Dim dtProd As New DataTable
        Dim i As DialogResult
        Dim lDelete As New ArrayList
        Dim sCodTab As New String(String.Empty)
        Dim sCodProduto As New String(String.Empty)
        Try
            Dim bExiste As Boolean


            ' Nothing runs here. The statements go only into sbComando, so the shared command is
            ' left empty.
            _oComando.CommandText = String.Empty
            bExiste = False

            ' bExiste becomes True when this row's trimmed code is already among the products in
            ' _dtProduto, which decides between the add/update path and the removal path below.
            sCodProduto = ProdutoDataGridView.Rows(iProd).Cells("CODIGO").Value.ToString.Trim

            For Each dr As DataRow In _dtProduto.Rows
                If sCodProduto = dr("cod_produto").ToString.Trim Then
                    bExiste = True
                    Exit For
                End If
            Next

            If QtdRadionButton.Checked Then
                iPaguKitCab = Convert.ToInt32(ProdutoDataGridView.Rows(iProd).Cells("PAGUE").Value)
                iCompreKitCab = Convert.ToInt32(ProdutoDataGridView.Rows(iProd).Cells("COMPRE").Value)
                iPaguKitCabAnt = Convert.ToInt32(ProdutoDataGridView.Rows(iProd).Cells("PAGUEANT").Value)
                iCompreKitCabAnt = Convert.ToInt32(ProdutoDataGridView.Rows(iProd).Cells("COMPREANT").Value)

                If String.IsNullOrEmpty(iPaguKitCab) Then
                    iPaguKitCab = 0
                    iPaguKitCabAnt = 0
                ElseIf String.IsNullOrEmpty(iCompreKitCab) Then
                    iCompreKitCab = 0
                    iCompreKitCabAnt = 0
                End If

            End If

            'SE O PRODUTO ESTIVER MARCADO E TIVER DESCONTO
            If CBool(ProdutoDataGridView.Rows(iProd).Cells("CHK").Value) AndAlso _
            (CBool(ProdutoDataGridView.Rows(iProd).Cells("Desconto").Value > 0) OrElse EcommCheckBox.Checked) Then

                ' Row not yet in the promotion. In quantity mode a kit needs both values set, so
                ' COMPRE=3 with PAGUE=0 leaves the row through Exit Try and appends nothing.
                If Not bExiste Then

                    'TESTO SE E KIT É NO NOMINATIVO
                    If QtdRadionButton.Checked Then
                        If iCompreKitCab = 0 OrElse iPaguKitCab = 0 Then
                            Exit Try
                        End If
                    End If

                    ' A loaded promotion supplies its own code. Otherwise the code typed in
                    ' Tabela1TextBox is used.
                    If _drPromo IsNot Nothing Then
                        sCodTab = _drPromo("COD_PROMOCAO")
                    Else
                        sCodTab = Tabela1TextBox.Text.Trim
                    End If

                    ' Appends the status "A" update with the row's discount, final price and old
                    ' and new kit quantities.
                    sbComando.AppendLine(CommandPromocao.UpdateProdPromocao(Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(Colunas.Desconto).Value) _
                                                                  , Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(Colunas.Final).Value) _
                                                                  , "A", ProdutoDataGridView.Rows(iProd).Cells(Colunas.Codigo).Value _
                                                                  , sCodTab, iPaguKitCab, iCompreKitCab, iPaguKitCabAnt, iCompreKitCabAnt))
                Else
                    ' The row already exists, so it is updated under the loaded promotion's code.
                    sbComando.AppendLine(CommandPromocao.UpdateProdPromocao(Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(Colunas.Desconto).Value) _
                                                                   , Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(Colunas.Final).Value) _
                                                                   , "A", ProdutoDataGridView.Rows(iProd).Cells(Colunas.Codigo).Value _
                                                                   , _drPromo("COD_PROMOCAO"), iPaguKitCab, iCompreKitCab, iPaguKitCabAnt, iCompreKitCabAnt))
                    ' The kit quantities changed (for example PAGUE 2→3), so a delete built from
                    ' the old quantities is also appended. The flag argument is True only while
                    ' the batch built so far does not yet contain "DECLARE @MAX".
                    If iPaguKitCab <> iPaguKitCabAnt OrElse iCompreKitCab <> iCompreKitCabAnt Then
                        sbComando.AppendLine(CommandPromocao.DeletePromoProd(ProdutoDataGridView.Rows(iProd).Cells(Colunas.Codigo).Value _
                                               , _drPromo("COD_PROMOCAO") _
                                               , sCodLoja _
                                               , sbComando.ToString.IndexOf("DECLARE @MAX") < 0, iCompreKitCabAnt, iPaguKitCabAnt _
                                               , objDATA.DToS(CDate(drEmpresa("DTA_FATURAMENTO")))))
                    End If
                End If

                'REMOVER PRODUTO
            ElseIf bExiste AndAlso Not _bRenvotra Then


                ' Removal path: the row is saved but now unchecked, or has no discount while
                ' e-commerce is off. It is skipped when _bRenvotra is set. A dialog appears only
                ' when no "all" choice has been made yet.
                If spButtonExcluir = String.Empty OrElse spButtonExcluir = "E" Then
                    If spButtonExcluir = "E" Then
                        i = sMens.SvMsgBox("Atenção", "Confirma Exclusão do Produto " & vbNewLine & ProdutoDataGridView.Rows(iProd).Cells("PRODUTO").Value & " ?", 32, DialogResult.Yes.ToString + ";" + DialogResult.No.ToString + ";", "&Sim;&Não;", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)
                    Else
                        i = sMens.SvMsgBox("Atenção", "Confirma Exclusão do Produto " & vbNewLine & ProdutoDataGridView.Rows(iProd).Cells("PRODUTO").Value & " ?" _
                                           , 32, DialogResult.Yes.ToString + ";" + DialogResult.No.ToString + ";" + DialogResult.OK.ToString + ";" + DialogResult.Ignore.ToString + ";", "&Sim;&Não;Sim Todos;Não Todos", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)
                    End If

                    If i = DialogResult.OK Then
                        i = DialogResult.Yes
                        If MessageBox.Show("Confirma Exclusão de Todos os Produtos ?" + vbNewLine + "(Desmarcados ou Sem Desconto)", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            spButtonExcluir = "S"
                        End If

                    ElseIf i = DialogResult.Ignore Then
                        spButtonExcluir = "N"
                        i = DialogResult.No
                    End If

                Else
                    ' An "all" choice is already stored: "S" means delete and any other value
                    ' means keep.
                    i = CType(If(spButtonExcluir = "S", DialogResult.Yes, DialogResult.No), System.Windows.Forms.DialogResult)
                End If

                If i = DialogResult.Yes Then
                    ' DeletaProduto gets a fresh lDelete list for each call. The code is added to
                    ' sAux, giving for example "123 , 456 , ".
                    DeletaProduto(sbComando, lDelete, iProd)
                    sAux &= ProdutoDataGridView.Rows(iProd).Cells("CODIGO").Value & " , "
                Else
                    ' A kept product is written back as active, with 0, 0 as the previous kit
                    ' quantities.
                    sbComando.AppendLine(CommandPromocao.UpdateProdPromocao(Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(Colunas.Desconto).Value) _
                                             , Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(Colunas.Final).Value) _
                                             , "A", ProdutoDataGridView.Rows(iProd).Cells(Colunas.Codigo).Value _
                                             , _drPromo("COD_PROMOCAO"), iPaguKitCab, iCompreKitCab, 0, 0))
                End If

            End If

        Catch ex As Exception
            Produtos = False
            ' Callers receive the original message prefixed with "Erro Produtos".
            Throw New Exception("Erro Produtos" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the dialog is left with Sair, when no command text was built, or when
    ''' the read fails or yields no tables.
    ''' </summary>
    Private Function SelecaodeProdutos() As DataSet
        Dim FrmSelecao As Sel001.FrmSel001 = Nothing
        Try
            FrmSelecao = New Sel001.FrmSel001
            Dim vPadrao As New Almevik.ProPublicas.PadraoSelecao
            Dim sCommand As New String(String.Empty)
            SelecaodeProdutos = Nothing

            FrmSelecao.sTipo = "M"
            FrmSelecao.ShowDialog(Me)

            sCommand = String.Empty

            ' A wait window stays open while the query runs. The Finally block closes it whatever
            ' the outcome.
            If Not FrmSelecao.Sair Then
                FechaShowAndNull(_oMsg)
                _oMsg = New Auxiliares.FrmShowAlert()
                _oMsg.lblMSG.Text = "Aguarde"
                _oMsg.Show(Me)
                _oMsg.Refresh()

                ' "All products" builds a single query filtered only by status "A". sCodLoja keeps
                ' whatever value it already had.
                If FrmSelecao.bTodos Then
                    vPadrao.sStatus = "A"
                    sCommand = CommandPromocao.StringPromo(vPadrao)

                Else
                    ' Each filter row adds its own SELECT to a single batch. Every row overwrites
                    ' sCodLoja, so the last row's store is the one bound to @CODLOJA for the whole
                    ' batch.
                    For x As Integer = 0 To FrmSelecao.dtSel.Rows.Count - 1
                        vPadrao = New Almevik.ProPublicas.PadraoSelecao

                        With FrmSelecao.dtSel
                            'PREENCHE TABELA COM FILTROS
                            vPadrao.dDias = .Rows(x)("NRO_DIA")
                            ' Stock bounds swap "." for ",", so a value such as 1.5 is passed as
                            ' 1,5.
                            vPadrao.sEstDe = .Rows(x)("ESTOQUE_DE").ToString.Replace(".", ",")
                            vPadrao.sEstAte = .Rows(x)("ESTOQUE_ATE").ToString.Replace(".", ",")
                            vPadrao.dPrecode = .Rows(x)("PRECO_DE")
                            vPadrao.dPrecoate = .Rows(x)("PRECO_ATE")
                            vPadrao.dEmb = .Rows(x)("QTA_EMBALAGEM")
                            vPadrao.dMin = .Rows(x)("ESTOQUE_MINIMO")
                            vPadrao.dValoripi = .Rows(x)("VALOR_IPI")
                            vPadrao.cCurva = .Rows(x)("CURVA").ToString
                            vPadrao.sDescricaode = .Rows(x)("DESCRICAO_DE").ToString
                            vPadrao.sDescricaoate = .Rows(x)("DESCRICAO_ATE").ToString
                            vPadrao.sSubstancia = .Rows(x)("COD_SUBSTANCIA").ToString
                            vPadrao.sFabricante = .Rows(x)("COD_FABRICANTE").ToString
                            vPadrao.sFornecedor = .Rows(x)("COD_FORNECEDOR").ToString
                            vPadrao.sLinha = .Rows(x)("COD_LINHA").ToString
                            vPadrao.sAtributo1 = .Rows(x)("COD_ATRIBUTO_1").ToString
                            vPadrao.sAtributo2 = .Rows(x)("COD_ATRIBUTO_2").ToString
                            vPadrao.sCurvaqtd = .Rows(x)("CURVA_ABCQ").ToString
                            vPadrao.sCurvavalor = .Rows(x)("CURVA_ABCV").ToString
                            vPadrao.sKit = .Rows(x)("FLAG_KIT").ToString
                            vPadrao.sTipo = .Rows(x)("COD_TIPO_PRODUTO").ToString
                            vPadrao.sEndereco = .Rows(x)("COD_ENDERECO_PRODUTO").ToString
                            vPadrao.sGrupo = .Rows(x)("COD_GRUPO_PRODUTO").ToString
                            vPadrao.sClassificacao = .Rows(x)("COD_CLASSIFICACAO").ToString
                            vPadrao.sTributacao = .Rows(x)("COD_TRIBUTACAO").ToString
                            vPadrao.sTributacaoporcentagen = .Rows(x)("PER_TRIBUTACAO").ToString
                            vPadrao.sSituacao = .Rows(x)("COD_SITUACAO").ToString
                            ' A blank status falls back to "A", the same default the all-products
                            ' branch uses.
                            If .Rows(x)("FLAG_STATUS").ToString = String.Empty Then
                                vPadrao.sStatus = "A"
                            Else
                                vPadrao.sStatus = .Rows(x)("FLAG_STATUS").ToString
                            End If

                            vPadrao.sVencimento = .Rows(x)("DTA_VENCIMENTO").ToString
                            vPadrao.iRankingqtdde = CInt(.Rows(x)("RANKING_QDE"))
                            vPadrao.iRankingqtdate = CInt(.Rows(x)("RANKING_QATE"))
                            vPadrao.dRankingvalorde = CDec(.Rows(x)("RANKING_VDE").ToString)
                            vPadrao.dRankingvalorate = CDec(.Rows(x)("RANKING_VATE").ToString)
                            vPadrao.sMenorque = .Rows(x)("MENOR_QUE").ToString
                            vPadrao.sMaiorque = .Rows(x)("MAIOR_QUE").ToString
                            vPadrao.sPrecode = .Rows(x)("DTA_PRECODE").ToString
                            vPadrao.sPrecoate = .Rows(x)("DTA_PRECOATE").ToString
                            sCodLoja = .Rows(x)("COD_LOJA").ToString
                            vPadrao.sVendade = .rows(x)("VENDA_DE").Tostring
                            vPadrao.sVendaate = .rows(x)("VENDA_ATE").Tostring
                            vPadrao.sCodPromo = .rows(x)("COD_PROMOCAO").Tostring
                            vPadrao.iDiasNVda = Convert.ToInt32(.rows(x)("NRO_DIASVDA"))
                        End With

                        ' The text is concatenated without a separator, so the shape of the batch
                        ' depends on what StringPromo returns.
                        sCommand += CommandPromocao.StringPromo(vPadrao)  'MONTA O COMMAND SELECT (APENAS PEGANDO OS PRODUTOS)

                    Next
                End If

                ' Parameters are cleared so values left by earlier commands on the shared
                ' _oComando are not sent. Only @CODLOJA is bound.
                _oComando.CommandText = sCommand
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja) 'PARAMETRO LOJA EM PRODUTOS SELECIONADOS
                End With

                ' The text is empty when the filter table had no rows, and then no read happens.
                If _oComando.CommandText <> String.Empty Then

                    'RETORNA DADOS DE PRODUTOS PESQUISADOS BASE NOS FILTROS DA CONSULTA
                    If Not _oAdo.GenericReadSql(SelecaodeProdutos, _oComando, "ProdutoSelecao", Nothing, True) _
                    OrElse SelecaodeProdutos.Tables.Count < 1 Then SelecaodeProdutos = Nothing
                End If
            End If

        Catch ex As Exception
            ' The method returns Nothing on failure and rethrows with its own name as a prefix.
            ' The Finally block still disposes the dialog.
            SelecaodeProdutos = Nothing
            Throw New Exception("SelecaodeProdutos: " & vbNewLine & ex.Message)
        Finally
            'FECHA FORMULARIO DE WAIT
            FechaShowAndNull(_oMsg)
            If FrmSelecao IsNot Nothing Then FrmSelecao.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' arrSelect is always replaced with a new list. For an existing promotion (_bAddTab False) it
    ''' is preloaded with the COD_LOJA values linked to the code in Tabela1TextBox. With bDeleta
    ''' True no dialog opens and the stored list is returned as is. Errors are shown in a message
    ''' box rather than thrown.
    ''' </summary>
    Private Sub SelecionaLoja(ByRef arrSelect As ArrayList, ByVal bDeleta As Boolean)
        Dim frmLoja As Almevik.FormLoja = Nothing
        Try
            frmLoja = New Almevik.FormLoja
            Dim dtLoja As New DataTable

            arrSelect = New ArrayList

            'COM O DATATABLE A GESTÃO FICA TODA INDEPENDENTE DE SE O USUARIO INCLUIR NOVAS LOJAS
            'E EVITA UM MONTE DE VALIDAÇÃO

            If Not _bAddTab Then
                _oComando.CommandText = CommandPromocao.PromoLoja()
                _oComando.Parameters.Clear()
                _oComando.Parameters.AddWithValue("@CODPROMOCAO", Trim(Tabela1TextBox.Text))

                If _oAdo.GenericReadSql(dtLoja, _oComando, "Loja", Nothing, True) AndAlso dtLoja.Rows.Count > 0 Then

                    For x As Integer = 0 To dtLoja.Rows.Count - 1
                        arrSelect.Add(dtLoja.Rows(x)("COD_LOJA"))
                    Next
                End If
            End If

            If Not bDeleta Then
                ' The dialog starts from the current list, and the list it returns replaces
                ' arrSelect.
                frmLoja.arrSelect = arrSelect
                frmLoja.ShowDialog()
                arrSelect = frmLoja.arrSelect
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro SelecionaLoja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If frmLoja IsNot Nothing Then frmLoja.Dispose()
        End Try
    End Sub

#End Region


    Private Sub TextBoxECAcrescimo_EnabledChanged(sender As Object, e As EventArgs) Handles TextBoxECAcrescimo.EnabledChanged
        ' The label turns red while the add-on text box is enabled and black while it is disabled.
        LabelECAcrescimo.ForeColor = If(TextBoxECAcrescimo.Enabled, Color.Red, Color.Black)
    End Sub
End Class
