' Lists eight report names in a one-column grid and runs the report for the highlighted row. Enter
' or F12 runs it and then closes the form, and Escape or F9 closes the form without running
' anything. GerarRelatorio first checks the local database through ProPublicas.VerDadosInicial,
' then maps the row index to one of eight report methods. Each report method asks for a period or
' a product selection in a modal dialog, builds SQL through LandeZaOn, and reads it with the
' shared _oComando and _oAdo pair. It then reshapes the tables in memory and hands them to a modal
' FormReport. Every report method rethrows its errors as a new Exception, which GerarRelatorio
' shows in a message box.
Imports Conexao
Imports Auxiliares
Imports Almevik

''' <summary>
''' The form runs at most one report per opening. KeyDown calls Sair right after GerarRelatorio
''' returns, so the shared command and the date helper never serve two reports in the same instance.
''' </summary>
Public Class FormRelatorio
    ''' <summary>
    ''' Date helper used for every conversion in the form. DToS turns the company's DTA_FATURAMENTO
    ''' into a string so it can be compared with a dialog date. DToDT turns it into a Date for day
    ''' and month math. SToD parses a date string, and DToCT formats date-time values for the report
    ''' tables.
    ''' </summary>
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Runs the SQL in _oComando through GenericReadSql and fills the DataTable or DataSet it is
    ''' given. Callers treat a False result the same way as an empty result and show the "no data"
    ''' message, or skip the step.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' One command object is shared by all reports, and its CommandText is overwritten before each
    ''' query. AlteracaoPreco and Demonstrativo clear Parameters before adding their own. The other
    ''' reports set only CommandText, because LandeZaOn builds their values into the SQL text
    ''' itself.
    ''' </summary>
    Private _oComando As New GenericCommand
    ''' <summary>
    ''' The connection is set before anything else, so every later query uses
    ''' Conexao.GenericCommand.GenericConnection. Desenhar must run before AlimentaDataGrid:
    ''' Rows.Add with an object array needs the RELATORIO column to exist first. Any failure here is
    ''' shown and the form stays open with whatever was drawn.
    ''' </summary>
    Private Sub FormRelatorio_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            Desenhar()
            AlimentaDataGrid()
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro FormRelatorio_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The order of these rows is part of the contract. CurrentRow.Index is passed straight to
    ''' GerarRelatorio, so row 0 is Ficha Tecnica and row 7 is Alteração Preço Venda. Inserting or
    ''' reordering a row here also requires the same change in GerarRelatorio's Select Case.
    ''' </summary>
    Private Sub AlimentaDataGrid()
        Try
            RelatorioDataGrid.Rows.Add(New Object() {"Ficha Tecnica"})
            RelatorioDataGrid.Rows.Add(New Object() {"Demonstrativo"})
            RelatorioDataGrid.Rows.Add(New Object() {"Nível de Serviço"})
            RelatorioDataGrid.Rows.Add(New Object() {"Estoque"})
            RelatorioDataGrid.Rows.Add(New Object() {"Venda Mensal"})
            RelatorioDataGrid.Rows.Add(New Object() {"Produtos Não Vendidos"})
            RelatorioDataGrid.Rows.Add(New Object() {"Performace Vendedor"})
            RelatorioDataGrid.Rows.Add(New Object() {"Alteração Preço Venda"})
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaDataGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the grid's only column, named RELATORIO, 245 pixels wide, with its header and cells
    ''' centred. The rows added later fill this column by position.
    ''' </summary>
    Private Sub Desenhar()
        Try
            RelatorioDataGrid.Columns.Add("RELATORIO", "Relatório")
            RelatorioDataGrid.Columns("RELATORIO").Width = 245
            RelatorioDataGrid.Columns("RELATORIO").Visible = True
            RelatorioDataGrid.Columns("RELATORIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            RelatorioDataGrid.Columns("RELATORIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' iRel is the grid row index. The local connection check must pass before any report runs. An
    ''' index outside 0 to 7 matches no Case, so nothing happens. Exceptions raised by the report
    ''' methods carry their own prefix ("Erro FichaTecnica" and so on) and are shown here under the
    ''' title "Erro GerarRelatorio".
    ''' </summary>
    Private Sub GerarRelatorio(ByVal iRel As Integer)
        Dim oSql As New ADOSeven.GenericSql
        Dim oCmmSql As New GenericCommand
        Dim Objaux As New FrmShowAlert
        Dim oRel As New FormReport
        Dim oServer As Util.Server
        Dim sCodloja As String = String.Empty
        Dim sFilial As String = String.Empty
        Dim sEstSunni As String = String.Empty
        Dim oParam As New ArrayList
        Try
            ' VerDadosInicial is asked for a local connection (TipoConexao.Local) with the current
            ' store code. When it returns False, the user is warned and the form closes before any
            ' dialog opens, so Exit Sub is needed to skip the Select Case.
            If ProPublicas.VerDadosInicial(Nothing, oServer, oCmmSql.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Local, False) = False Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Sair()
                Exit Sub
            End If
            ' The cases follow the row order set in AlimentaDataGrid. The Boolean results of the
            ' Function-based reports are not read here.
            Select Case iRel
                Case 0
                    FichaTecnica()
                Case 1
                    Demonstrativo()
                Case 2
                    NivelServico()
                Case 3
                    Estoque()
                Case 4
                    VendaMensal()
                Case 5
                    ProdutoNaoVendido()
                Case 6
                    PerformaceVda()
                Case 7
                    AlteracaoPreco()
            End Select
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro GerarRelatorio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(Objaux)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the sale price change report. The user picks product criteria in FrmSel001 (type "B")
    ''' and a period in FormDat002. The SQL is LandeZaOn.AlteracaoPreco plus a WHERE clause on store
    ''' and DTA_ALTERACAO_VENDA, run with bound parameters, and the result goes to FormReport as
    ''' report 12.
    ''' </summary>
    Private Sub AlteracaoPreco()
        Dim dtReport As New DataTable
        Dim dsReport As New DataSet
        Dim dsAux As New DataSet
        Dim oRel As New FormReport
        Dim oPeriodo As New FormDat002
        Dim Objaux As New FrmShowAlert
        Dim sSql As String = String.Empty
        Dim oSel As Sel001.FrmSel001 = New Sel001.FrmSel001
        Dim oSelecionado As New ProPublicas.PadraoSelecao
        Try
            oSel = New Sel001.FrmSel001
            oSel.sTipo = "B"
            oSel.ShowDialog(Me)
            ' With bTodos set, the dialog's own PadraoSelecao is used as is. Otherwise a new
            ' PadraoSelecao is built for each row of dtSel and replaces the previous one, so only
            ' the last row's criteria reach RetornaSelecao. With no rows, the default empty
            ' PadraoSelecao remains.
            If oSel.bTodos = True Then
                oSelecionado = oSel.oSelecionado
            Else
                For i = 0 To oSel.dtSel.Rows.Count - 1
                    oSelecionado = New ProPublicas.PadraoSelecao
                    With oSel.dtSel
                        ' Numeric fields are assigned from the raw cell values, which relies on VB
                        ' late conversion. The string fields go through ToString, so a DBNull
                        ' there becomes an empty string instead of raising.
                        oSelecionado.dDias = .Rows(i)("NRO_DIA")
                        oSelecionado.sEstDe = .Rows(i)("ESTOQUE_DE")
                        oSelecionado.sEstAte = .Rows(i)("ESTOQUE_ATE")
                        oSelecionado.dPrecode = .Rows(i)("PRECO_DE")
                        oSelecionado.dPrecoate = .Rows(i)("PRECO_ATE")
                        oSelecionado.dEmb = .Rows(i)("QTA_EMBALAGEM")
                        oSelecionado.dMin = .Rows(i)("ESTOQUE_MINIMO")
                        oSelecionado.dValoripi = .Rows(i)("VALOR_IPI")
                        oSelecionado.cCurva = .Rows(i)("CURVA").ToString
                        oSelecionado.sDescricaode = .Rows(i)("DESCRICAO_DE").ToString
                        oSelecionado.sDescricaoate = .Rows(i)("DESCRICAO_ATE").ToString
                        oSelecionado.sSubstancia = .Rows(i)("COD_SUBSTANCIA").ToString
                        oSelecionado.sFabricante = .Rows(i)("COD_FABRICANTE").ToString
                        oSelecionado.sFornecedor = .Rows(i)("COD_FORNECEDOR").ToString
                        oSelecionado.sLinha = .Rows(i)("COD_LINHA").ToString
                        oSelecionado.sAtributo1 = .Rows(i)("COD_ATRIBUTO_1").ToString
                        oSelecionado.sAtributo2 = .Rows(i)("COD_ATRIBUTO_2").ToString
                        oSelecionado.sCurvaqtd = .Rows(i)("CURVA_ABCQ").ToString
                        oSelecionado.sCurvavalor = .Rows(i)("CURVA_ABCV").ToString
                        oSelecionado.sKit = .Rows(i)("FLAG_KIT").ToString
                        oSelecionado.sTipo = .Rows(i)("COD_TIPO_PRODUTO").ToString
                        oSelecionado.sEndereco = .Rows(i)("COD_ENDERECO_PRODUTO").ToString
                        oSelecionado.sGrupo = .Rows(i)("COD_GRUPO_PRODUTO").ToString
                        oSelecionado.sClassificacao = .Rows(i)("COD_CLASSIFICACAO").ToString
                        oSelecionado.sTributacao = .Rows(i)("COD_TRIBUTACAO").ToString
                        oSelecionado.sTributacaoporcentagen = .Rows(i)("PER_TRIBUTACAO").ToString
                        oSelecionado.sSituacao = .Rows(i)("COD_SITUACAO").ToString
                        ' A blank FLAG_STATUS is replaced by "A", so the selection always carries
                        ' a status value.
                        If .Rows(i)("FLAG_STATUS").ToString = String.Empty Then
                            oSelecionado.sStatus = "A"
                        Else
                            oSelecionado.sStatus = .Rows(i)("FLAG_STATUS").ToString
                        End If
                        oSelecionado.sVencimento = .Rows(i)("DTA_VENCIMENTO").ToString
                        oSelecionado.iRankingqtdde = .Rows(i)("RANKING_QDE")
                        oSelecionado.iRankingqtdate = .Rows(i)("RANKING_QATE")
                        oSelecionado.dRankingvalorde = .Rows(i)("RANKING_VDE").ToString
                        oSelecionado.dRankingvalorate = .Rows(i)("RANKING_VATE").ToString
                        oSelecionado.sMenorque = .Rows(i)("MENOR_QUE").ToString
                        oSelecionado.sMaiorque = .Rows(i)("MAIOR_QUE").ToString
                        oSelecionado.sPrecode = .Rows(i)("DTA_PRECODE").ToString
                        oSelecionado.sPrecoate = .Rows(i)("DTA_PRECOATE").ToString
                        oSelecionado.sVendade = .Rows(i)("VENDA_DE").ToString
                        oSelecionado.sVendaate = .Rows(i)("VENDA_ATE").ToString
                        oSelecionado.sCodPromo = .Rows(i)("COD_PROMOCAO").ToString
                        oSelecionado.iDiasNVda = .Rows(i)("NRO_DIASVDA").ToString
                        oSelecionado.iDiasNCpa = .Rows(i)("NRO_DIASCPA").ToString
                    End With
                Next
            End If
            ' The period dialog opens even if the selection dialog was left without choosing
            ' anything. When _bF9 comes back True, nothing more happens and no message is shown.
            oPeriodo.ShowDialog(Me)
            If oPeriodo._bF9 = False Then
                ' The window is shown and repainted before the query starts. The query runs on the
                ' UI thread, and without these Refresh calls the message would not paint until the
                ' work ended.
                Objaux.lblMSG.Text = "Gerando Relatorio!"
                Objaux.Show(Me)
                Objaux.lblMSG.Refresh()
                Objaux.Refresh()

                sSql = LandeZaOn.AlteracaoPreco()
                ' The three conditions are joined with AND and use named parameters. The text from
                ' LandeZaOn.AlteracaoPreco therefore must end where a WHERE clause can follow.
                sSql += " WHERE " & vbCrLf & _
                        " TB_PRODUTO_ESTOQUE.COD_LOJA = @COD_LOJA AND " & vbCrLf & _
                        " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VENDA >= @DTA_ALTERACAO_DE AND " & vbCrLf & _
                        " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VENDA <= @DTA_ALTERACAO_ATE" & vbCrLf
                ' Receives the SQL text, with its WHERE clause already in place, together with the
                ' chosen criteria before the text is assigned to the command.
                StringConexao.RetornaSelecao(sSql, oSelecionado, False)
                With _oComando.Parameters
                    ' Clearing is needed because _oComando is shared. Parameters left on it from
                    ' another query would otherwise be sent again alongside these three.
                    .Clear()
                    .AddWithValue("@COD_LOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@DTA_ALTERACAO_DE", oPeriodo.sDtInicio)
                    ' The start bound is sent as the bare dialog date, while the end bound gets
                    ' 23:59:59 so changes made at any time on the last day are included. The
                    ' header at _sDtade adds 00:00:00 only for display.
                    .AddWithValue("@DTA_ALTERACAO_ATE", oPeriodo.sDtFinal & " 23:59:59")
                End With
                _oComando.CommandText = sSql
                ' The report opens only when the read succeeds and returns at least one row. The
                ' alert is closed first so it does not sit on top of the modal report.
                If _oAdo.GenericReadSql(dtReport, _oComando, "PRECO", Nothing, True) AndAlso dtReport.Rows.Count > 0 Then
                    Auxiliar.FechaShow(Objaux)
                    oRel._sDtade = oPeriodo.sDtInicio & " 00:00:00"
                    oRel._sDtaAte = oPeriodo.sDtFinal & " 23:59:59"
                    oRel._iRel = 12
                    oRel._dtReport = dtReport
                    oRel.ShowDialog(Me)
                Else
                    MessageBox.Show(Me, "Não Há Dados Para Geração Deste Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' The wrapped message names this report so the box in GerarRelatorio shows where it
            ' failed. FechaShow in Finally runs on every path, including after the earlier close
            ' on success.
            Throw New Exception("Erro AlteracaoPreco" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShow(Objaux)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the data sheet report. One main query fills dtReport with one row per store, line and
    ''' seller. Five lookup queries go into dsReport in a fixed order, and a single pass copies
    ''' their values into dtReport. Then come three more blocks: the largest, smallest and most
    ''' discounted sales (dtMaior), the busiest hour by count and by value (dtMaiorQtd), and payment
    ''' methods (dtPagto). Everything goes to FormReport as report 1.
    ''' </summary>
    Private Sub FichaTecnica()
        Dim dtReport As New DataTable
        Dim dtCse As New DataTable
        Dim dtMaior As New DataTable
        Dim dtMaiorQtd As New DataTable
        Dim dtPagto As New DataTable
        Dim dSFVenda As Decimal = 0
        Dim dSMetaLinha As Decimal = 0
        Dim dSMetaUser As Decimal = 0
        Dim dsVenda As Decimal = 0
        Dim dsVTMensal As Decimal = 0
        Dim dQtdLinha As Decimal = 0
        Dim dTotalLinha As Decimal = 0

        Dim oWherearrayLinha() As DataRow = Nothing
        Dim sSql As String = String.Empty
        Dim sLinha As String = String.Empty
        Dim sUsuario As String = String.Empty
        Dim sCodLoja As String = String.Empty
        Dim sTipoMVimentacao As String = String.Empty

        Dim dsTela As New DataSet
        Dim dsReport As New DataSet
        Dim oRel As New FormReport
        Dim oDat002 As New FormDat002
        Dim Objaux As New FrmShowAlert
        Try
            oDat002.ShowDialog(Me)
            If oDat002._bF9 = False Then
                Objaux.lblMSG.Text = "Gerando Relatorio!"
                Objaux.Show(Me)
                Objaux.lblMSG.Refresh()
                Objaux.Refresh()
                ' These queries take no parameters. The store code goes to LandeZaOn bare (LandeZaOn
                ' quotes it), and the bounds are text with 00:00:00 and 23:59:59 so
                ' both end days count in full.
                sSql = LandeZaOn.FichaTecnica(ProPublicas.sCodLoja, String.Empty, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59", String.Empty)
                _oComando.CommandText = sSql
                If _oAdo.GenericReadSql(dtReport, _oComando, "FichaTecnica_dtFichaTec", Nothing, True) AndAlso dtReport.Rows.Count > 0 Then
                    Objaux.lblMSG.Text = "Verificando Linhas!"
                    Objaux.lblMSG.Refresh()
                    Objaux.Refresh()

                    ' The QtdLinha rows are summed into dQtdLinha across all stores and lines, and
                    ' that sum reaches FormReport as _dQtdLinha. For example, rows with QTD_LINHA
                    ' 3 and 5 give 8. The same table is also kept as dsReport.Tables(0) for the
                    ' per-row lookup.
                    sSql = LandeZaOn.QtdLinha(ProPublicas.sCodLoja, String.Empty, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                    Dim dtAUX As New DataTable
                    _oComando.CommandText = sSql
                    _oAdo.GenericReadSql(dtAUX, _oComando, "Dados2", Nothing, True)
                    ' Table positions in dsReport matter: 0 is QtdLinha, 1 MetaLinha, 2
                    ' MetaUsuario, 3 QtdVenda and 4 QtdVendaVendedor. The loop below addresses
                    ' them only by index, so the add order must not change.
                    dsReport.Tables.Add(dtAUX)
                    For i As Integer = 0 To dtAUX.Rows.Count - 1
                        With dtAUX.Rows(i)
                            dQtdLinha += .Item("QTD_LINHA")
                        End With
                    Next

                    Objaux.lblMSG.Text = "Verificando Metas!"
                    Objaux.lblMSG.Refresh()
                    Objaux.Refresh()
                    sSql = LandeZaOn.MetaLinha(ProPublicas.sCodLoja, String.Empty, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                    ' A fresh DataTable is needed for each query. A DataTable already in dsReport
                    ' cannot be added again, so reusing dtAUX would make Tables.Add raise.
                    dtAUX = New DataTable
                    _oComando.CommandText = sSql
                    _oAdo.GenericReadSql(dtAUX, _oComando, "Dados3", Nothing, True)
                    dsReport.Tables.Add(dtAUX)

                    sSql = LandeZaOn.MetaUsuario(ProPublicas.sCodLoja, String.Empty, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                    dtAUX = New DataTable
                    _oComando.CommandText = sSql
                    _oAdo.GenericReadSql(dtAUX, _oComando, "Dados4", Nothing, True)
                    dsReport.Tables.Add(dtAUX)

                    Objaux.lblMSG.Text = "Verificando Vendas!"
                    Objaux.lblMSG.Refresh()
                    Objaux.Refresh()
                    sSql = LandeZaOn.QtdVenda(ProPublicas.sCodLoja, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                    dtAUX = New DataTable
                    _oComando.CommandText = sSql
                    _oAdo.GenericReadSql(dtAUX, _oComando, "Dados5", Nothing, True)
                    dsReport.Tables.Add(dtAUX)

                    Objaux.lblMSG.Text = "Verificando Vendedor!"
                    Objaux.lblMSG.Refresh()
                    Objaux.Refresh()
                    sSql = LandeZaOn.QtdVendaVendedor(ProPublicas.sCodLoja, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                    dtAUX = New DataTable
                    _oComando.CommandText = sSql
                    _oAdo.GenericReadSql(dtAUX, _oComando, "Dados6", Nothing, True)
                    dsReport.Tables.Add(dtAUX)

                    ' The loop breaks on key changes. Lookups run only when COD_LOJA, COD_LINHA,
                    ' or the pair COD_VENDEDOR and STS_ITEM_MOVIMENTACAO differ from the previous
                    ' row, so rows of one group must come together. Resetting sCodLoja to empty
                    ' makes the first row take the store branch.
                    sCodLoja = String.Empty
                    For i As Integer = 0 To dtReport.Rows.Count - 1
                        Objaux.lblMSG.Text = "Montando Relatório " & (i + 1)
                        Objaux.lblMSG.Refresh()
                        Objaux.Refresh()
                        ' On a new store, every key is taken from this row and all five lookups
                        ' run. The found values are written to this row only when a match exists,
                        ' and otherwise the row keeps its original cell values.
                        If sCodLoja <> dtReport.Rows(i).Item("COD_LOJA") Then
                            sCodLoja = dtReport.Rows(i).Item("COD_LOJA")
                            sLinha = dtReport.Rows(i).Item("COD_LINHA")
                            sUsuario = dtReport.Rows(i).Item("COD_VENDEDOR")
                            sTipoMVimentacao = dtReport.Rows(i).Item("STS_ITEM_MOVIMENTACAO")

                            dsVTMensal = 0
                            dSMetaLinha = 0
                            dSMetaUser = 0
                            dTotalLinha = 0
                            ' QtdLinha is matched on line and store. The first matching row's
                            ' QTD_LINHA is also kept in dsVTMensal, so the following rows of the
                            ' same line reuse it.
                            If dsReport.Tables(0).Rows.Count > 0 Then
                                'Qtd de Venda para essa linha
                                oWherearrayLinha = dsReport.Tables(0).Select("COD_LINHA_PRODUTO = '" & sLinha & "' AND COD_LOJA ='" & sCodLoja & "'")
                                If oWherearrayLinha.Length > 0 Then
                                    dsVTMensal = oWherearrayLinha(0).Item("QTD_LINHA")
                                    dtReport.Rows(i).Item("QTD_LINHA") = dsVTMensal
                                End If
                            End If
                            ' The line goal is matched on COD_LINHA_PRODUTO alone, with no store
                            ' condition, so every store with this line gets the same
                            ' VAL_META_LINHA.
                            If dsReport.Tables(1).Rows.Count > 0 Then
                                'Meta Para essa Linha
                                oWherearrayLinha = dsReport.Tables(1).Select("COD_LINHA_PRODUTO = '" & sLinha & "'")
                                If oWherearrayLinha.Length > 0 Then
                                    dSMetaLinha = oWherearrayLinha(0).Item("VAL_META_LINHA")
                                    dtReport.Rows(i).Item("VAL_META_LINHA") = dSMetaLinha
                                End If
                            End If
                            ' The seller goal is matched on COD_VENDEDOR alone, with no store or
                            ' movement status condition.
                            If dsReport.Tables(2).Rows.Count > 0 Then
                                'Meta Para esse Usuario
                                oWherearrayLinha = dsReport.Tables(2).Select("COD_VENDEDOR = '" & sUsuario & "'")
                                If oWherearrayLinha.Length > 0 Then
                                    dSMetaUser = oWherearrayLinha(0).Item("VAL_META_USU")
                                    dtReport.Rows(i).Item("VAL_META_USU") = dSMetaUser
                                End If
                            End If
                            ' QTD_VENDEDOR is the number of matching rows, not a value read from
                            ' one of them. Three QtdVendaVendedor rows for this seller and store
                            ' give 3.
                            If dsReport.Tables(4).Rows.Count > 0 Then
                                'Qtd de Vendedores 
                                oWherearrayLinha = dsReport.Tables(4).Select("COD_VENDEDOR = '" & sUsuario & "' AND COD_LOJA ='" & sCodLoja & "'")
                                If oWherearrayLinha.Length > 0 Then
                                    dTotalLinha = oWherearrayLinha.Length
                                    dtReport.Rows(i).Item("QTD_VENDEDOR") = dTotalLinha
                                End If
                            End If
                            ' dsVenda is reset only on a store change. Every later row of the same
                            ' store then writes the store's QtdVenda value in the block below.
                            dsVenda = 0
                            If dsReport.Tables(3).Rows.Count > 0 Then
                                'Qtd de Venda para essa loja
                                oWherearrayLinha = dsReport.Tables(3).Select("COD_LOJA = '" & sCodLoja & "'")
                                If oWherearrayLinha.Length > 0 Then
                                    ' QTD is passed through Convert.ToDecimal, and the result is
                                    ' held in dsVenda for the rest of the store's rows.
                                    dsVenda = Convert.ToDecimal(oWherearrayLinha(0).Item("QTD"))
                                    dtReport.Rows(i).Item("QTD_VENDA1") = dsVenda
                                End If
                            End If
                        Else
                            'Next Produto
                            If sLinha <> dtReport.Rows(i).Item("COD_LINHA") Then
                                ' On a line change inside the same store, both line values are
                                ' zeroed before the lookup. A line with no match therefore writes
                                ' 0 below instead of carrying the previous line's numbers.
                                sLinha = dtReport.Rows(i).Item("COD_LINHA")

                                dsVTMensal = 0
                                dSMetaLinha = 0
                                If dsReport.Tables(0).Rows.Count > 0 Then
                                    'Qtd de Venda para essa linha
                                    oWherearrayLinha = dsReport.Tables(0).Select("COD_LINHA_PRODUTO = '" & sLinha & "' AND COD_LOJA ='" & sCodLoja & "'")
                                    If oWherearrayLinha.Length > 0 Then
                                        dsVTMensal = oWherearrayLinha(0).Item("QTD_LINHA")
                                        dtReport.Rows(i).Item("QTD_LINHA") = dsVTMensal
                                    End If
                                End If
                                If dsReport.Tables(1).Rows.Count > 0 Then
                                    'Meta Para essa Linha
                                    oWherearrayLinha = dsReport.Tables(1).Select("COD_LINHA_PRODUTO = '" & sLinha & "'")
                                    If oWherearrayLinha.Length > 0 Then
                                        dSMetaLinha = oWherearrayLinha(0).Item("VAL_META_LINHA")
                                        dtReport.Rows(i).Item("VAL_META_LINHA") = dSMetaLinha
                                    End If
                                End If
                            End If
                            ' A change of seller or of STS_ITEM_MOVIMENTACAO reloads the seller
                            ' goal and seller count. A change of movement status alone reloads
                            ' them as well, even though the lookup does not filter on it.
                            If sUsuario <> dtReport.Rows(i).Item("COD_VENDEDOR") OrElse
                                sTipoMVimentacao <> dtReport.Rows(i).Item("STS_ITEM_MOVIMENTACAO") Then
                                sUsuario = dtReport.Rows(i).Item("COD_VENDEDOR")
                                sTipoMVimentacao = dtReport.Rows(i).Item("STS_ITEM_MOVIMENTACAO")
                                dSMetaUser = 0
                                dTotalLinha = 0
                                If dsReport.Tables(2).Rows.Count > 0 Then
                                    'Meta Para esse Usuario
                                    oWherearrayLinha = dsReport.Tables(2).Select("COD_VENDEDOR = '" & sUsuario & "'")
                                    If oWherearrayLinha.Length > 0 Then
                                        dSMetaUser = oWherearrayLinha(0).Item("VAL_META_USU")
                                        dtReport.Rows(i).Item("VAL_META_USU") = dSMetaUser
                                    End If
                                End If
                                If dsReport.Tables(4).Rows.Count > 0 Then
                                    'Qtd de Vendedores 
                                    oWherearrayLinha = dsReport.Tables(4).Select("COD_VENDEDOR = '" & sUsuario & "' AND COD_LOJA ='" & sCodLoja & "'")
                                    If oWherearrayLinha.Length > 0 Then
                                        dTotalLinha = oWherearrayLinha.Length
                                        dtReport.Rows(i).Item("QTD_VENDEDOR") = dTotalLinha
                                    End If
                                End If
                            End If
                            ' Every non-first row of a store gets the five carried values, whether
                            ' or not a lookup ran on this row. Within a group, rows repeat the
                            ' group's figures, and a missing match shows as 0.
                            dtReport.Rows(i).Item("QTD_LINHA") = dsVTMensal
                            dtReport.Rows(i).Item("VAL_META_LINHA") = dSMetaLinha
                            dtReport.Rows(i).Item("VAL_META_USU") = dSMetaUser
                            dtReport.Rows(i).Item("QTD_VENDEDOR") = dTotalLinha
                            dtReport.Rows(i).Item("QTD_VENDA1") = dsVenda
                        End If

                    Next

                    '''' Rotinas de Tebela 3
                    dsReport = New DataSet
                    ' dsReport is replaced by a new DataSet before this read, so the MaiorVda
                    ' tables start at index 0 and are not mixed with the five lookup tables.
                    _oComando.CommandText = LandeZaOn.MaiorVda(ProPublicas.sCodLoja, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                    Objaux.lblMSG.Text = "Verificando Maior Venda"
                    Objaux.lblMSG.Refresh()
                    Objaux.Refresh()
                    ' The dtMaior schema is built only when the read returns a table. Its 13
                    ' columns follow the order of the values passed to Rows.Add below, and typed
                    ' columns let the later += sums add as numbers.
                    If _oAdo.GenericReadSql(dsReport, _oComando, "MaiorVda", Nothing, True) AndAlso dsReport.Tables.Count > 0 Then
                        dtMaior.Columns.Add("DSC_VENDA")
                        dtMaior.Columns.Add("NRO_VENDA")
                        dtMaior.Columns.Add("DTA_HRA_VENDA")
                        dtMaior.Columns.Add("COD_CAIXA")
                        dtMaior.Columns.Add("COD_VENDEDOR")
                        dtMaior.Columns.Add("QTD_ITENS")
                        dtMaior.Columns("QTD_ITENS").DataType = GetType(Integer)
                        dtMaior.Columns.Add("QTD_PRODUTOS")
                        dtMaior.Columns("QTD_PRODUTOS").DataType = GetType(Decimal)
                        dtMaior.Columns.Add("VLR_VENDA")
                        dtMaior.Columns("VLR_VENDA").DataType = GetType(Decimal)
                        dtMaior.Columns.Add("COD_LOJA")
                        dtMaior.Columns.Add("VLR_DESC_CAIXA")
                        dtMaior.Columns("VLR_DESC_CAIXA").DataType = GetType(Decimal)
                        dtMaior.Columns.Add("PER_DESC_CAIXA")
                        dtMaior.Columns("PER_DESC_CAIXA").DataType = GetType(Decimal)
                        dtMaior.Columns.Add("DSC_CAIXA")
                        dtMaior.Columns.Add("DSC_VENDEDOR")
                        Dim sDtDir As String = String.Empty
                        ' The table index picks the label: 0 is MAIOR VENDA, 1 MENOR VENDA and 2
                        ' MAIOR DESCONTO. A fourth table would keep the label MAIOR DESCONTO from
                        ' the previous pass.
                        For i As Integer = 0 To dsReport.Tables.Count - 1
                            Select Case i
                                Case 0
                                    sDtDir = "MAIOR VENDA"
                                Case 1
                                    sDtDir = "MENOR VENDA"
                                Case 2
                                    sDtDir = "MAIOR DESCONTO"
                            End Select

                            ' Each table produces one dtMaior row. Its first row opens the entry,
                            ' and the rows right after it with the same NRO_VENDA are merged into
                            ' it. The first different sale number ends that table's loop.
                            For j As Integer = 0 To dsReport.Tables(i).Rows.Count - 1
                                With dsReport.Tables(i).Rows(j)
                                    If j = 0 Then
                                        ' PER_DESC_CAIXA is the discount as a percentage of the
                                        ' sale, rounded to 2 places by FormatDec. For example, a
                                        ' discount of 15 on a sale of 300 gives 1500 / 300 = 5.00.
                                        dSFVenda = .Item("VLR_DESC_TOTAL") * 100
                                        dSFVenda = dSFVenda / .Item("VLR_VENDA")
                                        dSFVenda = Publicas.objAUX.FormatDec(dSFVenda, 2, True)
                                        ' sSql holds the current sale number while its rows are
                                        ' merged. It no longer holds SQL at this point.
                                        sSql = .Item("NRO_VENDA")
                                        dtMaior.Rows.Add(sDtDir,
                                                          .Item("NRO_VENDA"), _oData.DToCT(.Item("DTA_HRA_VENDA")),
                                                          .Item("COD_CAIXA"),
                                                          .Item("COD_VENDEDOR"),
                                                          .Item("QTD_ITENS"),
                                                          .Item("QTD_PRODUTOS"),
                                                          .Item("VLR_VENDA"),
                                                          .Item("COD_LOJA"),
                                                          .Item("VLR_DESC_TOTAL"),
                                                          dSFVenda, .Item("DSC_CAIXA"), .Item("DSC_VENDEDOR"))
                                    ElseIf sSql = .Item("NRO_VENDA") Then
                                        ' The merge appends the seller code and name after ", "
                                        ' and adds up the amounts. For example, rows of one sale
                                        ' by sellers A and B, worth 200 and 100 with discounts 10
                                        ' and 20, become seller "A, B", sale 300 and discount 30.
                                        dtMaior.Rows(dtMaior.Rows.Count - 1).Item("COD_VENDEDOR") &= ", " & .Item("COD_VENDEDOR")
                                        dtMaior.Rows(dtMaior.Rows.Count - 1).Item("DSC_VENDEDOR") &= ", " & .Item("DSC_VENDEDOR")
                                        dtMaior.Rows(dtMaior.Rows.Count - 1).Item("VLR_DESC_CAIXA") += .Item("VLR_DESC_TOTAL")
                                        dtMaior.Rows(dtMaior.Rows.Count - 1).Item("VLR_VENDA") += .Item("VLR_VENDA")
                                        dtMaior.Rows(dtMaior.Rows.Count - 1).Item("QTD_PRODUTOS") += .Item("QTD_PRODUTOS")
                                        dtMaior.Rows(dtMaior.Rows.Count - 1).Item("QTD_ITENS") += .Item("QTD_ITENS")
                                        ' The percentage is recomputed from the merged totals
                                        ' rather than averaged. In the example, 30 * 100 / 300
                                        ' gives 10.00.
                                        dSFVenda = dtMaior.Rows(dtMaior.Rows.Count - 1).Item("VLR_DESC_CAIXA") * 100
                                        dSFVenda = dSFVenda / dtMaior.Rows(dtMaior.Rows.Count - 1).Item("VLR_VENDA")
                                        dSFVenda = Publicas.objAUX.FormatDec(dSFVenda, 2, True)
                                        dtMaior.Rows(dtMaior.Rows.Count - 1).Item("PER_DESC_CAIXA") = dSFVenda
                                    Else
                                        Exit For
                                    End If
                                End With
                            Next
                        Next
                        '''' Rotinas de Tebela Quantidade
                        Objaux.lblMSG.Text = "Verificando Pagamento"
                        Objaux.lblMSG.Refresh()
                        Objaux.Refresh()
                        dsReport = New DataSet
                        ' MaiorQtd returns two tables. Tables(0) holds QTD_VENDA per HORA, and
                        ' Tables(1) holds the amounts per HORA.
                        _oComando.CommandText = LandeZaOn.MaiorQtd(ProPublicas.sCodLoja, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                        Objaux.lblMSG.Text = "Verificando Maior Quantidade"
                        Objaux.lblMSG.Refresh()
                        Objaux.Refresh()
                        If _oAdo.GenericReadSql(dsReport, _oComando, "MaiorVda", Nothing, True) AndAlso dsReport.Tables.Count > 0 Then
                            dtMaiorQtd.Columns.Add("DSC_HORA")
                            dtMaiorQtd.Columns.Add("QTD_VENDA")
                            dtMaiorQtd.Columns("QTD_VENDA").DataType = GetType(Integer)
                            dtMaiorQtd.Columns.Add("HORA")
                            dtMaiorQtd.Columns.Add("VLR_VENDA")
                            dtMaiorQtd.Columns("VLR_VENDA").DataType = GetType(Decimal)
                            dtMaiorQtd.Columns.Add("VLR_DESCONTO")
                            dtMaiorQtd.Columns("VLR_DESCONTO").DataType = GetType(Decimal)
                            dtMaiorQtd.Columns.Add("VLR_DESC_CAIXA")
                            dtMaiorQtd.Columns("VLR_DESC_CAIXA").DataType = GetType(Decimal)
                            dtMaiorQtd.Columns.Add("VLR_DESC_TOTAL")
                            dtMaiorQtd.Columns("VLR_DESC_TOTAL").DataType = GetType(Decimal)
                            dtMaiorQtd.Columns.Add("VLR_LIQUIDO")
                            dtMaiorQtd.Columns("VLR_LIQUIDO").DataType = GetType(Decimal)
                            ' The first row of Tables(1) becomes the QUANTIDADE line, and its sale
                            ' count is taken from the Tables(0) row with the same HORA. Tables(1)
                            ' must have a row, and a Tables(0) row must match its HORA, or
                            ' indexing raises and surfaces as Erro FichaTecnica.
                            With dsReport.Tables(1).Rows(0)
                                oWherearrayLinha = dsReport.Tables(0).Select("HORA = '" & .Item("HORA") & "'")
                                dtMaiorQtd.Rows.Add("QUANTIDADE", oWherearrayLinha(0).Item("QTD_VENDA"),
                                                    .Item("HORA"), .Item("VLR_BRUTO"), .Item("VLR_DESCONTO"), .Item("VLR_DESC_CAIXA"),
                                                    .Item("VLR_DESC_TOTAL"), .Item("VLR_LIQUIDO"))

                            End With
                            ' Sorting Tables(1) by VLR_LIQUIDO descending puts the hour with the
                            ' highest net value first, and that hour becomes the VALOR line.
                            oWherearrayLinha = dsReport.Tables(1).Select("", "VLR_LIQUIDO DESC")
                            With oWherearrayLinha(0)
                                dtMaiorQtd.Rows.Add("VALOR", 0, .Item("HORA"), .Item("VLR_BRUTO"), .Item("VLR_DESCONTO"), .Item("VLR_DESC_CAIXA"),
                                                    .Item("VLR_DESC_TOTAL"), .Item("VLR_LIQUIDO"))
                            End With
                            ' The VALOR line is added with a count of 0 and then takes QTD_VENDA
                            ' from the Tables(0) row for its own HORA. It does not reuse the count
                            ' of the QUANTIDADE line.
                            oWherearrayLinha = dsReport.Tables(0).Select("HORA = '" & dtMaiorQtd.Rows(dtMaiorQtd.Rows.Count - 1).Item("HORA") & "'")
                            dtMaiorQtd.Rows(dtMaiorQtd.Rows.Count - 1).Item("QTD_VENDA") = oWherearrayLinha(0).Item("QTD_VENDA")
                        End If
                        '''' Rotinas de Tebela 2
                        _oComando.CommandText = LandeZaOn.Pagamento(ProPublicas.sCodLoja, oDat002.sDtInicio & " 00:00:00", oDat002.sDtFinal & " 23:59:59")
                        If _oAdo.GenericReadSql(dsTela, _oComando, "Pagamento", Nothing, True) AndAlso dsTela.Tables.Count > 0 Then
                            dtPagto = dsTela.Tables(0)
                            If dsTela.Tables.Count > 1 AndAlso dsTela.Tables.Item(1).Rows.Count > 0 Then
                                Dim sWhere As String = String.Empty
                                For i As Integer = 0 To dsTela.Tables.Item(1).Rows.Count - 1
                                    sWhere = "COD_LOJA = '" & dsTela.Tables.Item(1).Rows(i)("COD_LOJA").ToString & "'" &
                                             " AND COD_MEIO_PAGAMENTO = '" & dsTela.Tables.Item(1).Rows(i)("COD_MEIO_PAGAMENTO").ToString & "'" &
                                             " AND DSC_MEIO_PAGAMENTO = '" & dsTela.Tables.Item(1).Rows(i)("DSC_MEIO_PAGAMENTO").ToString & "'"
                                    oWherearrayLinha = dtPagto.Select(sWhere)
                                    If oWherearrayLinha Is Nothing OrElse oWherearrayLinha.Length = 0 Then
                                        dtPagto.ImportRow(dsTela.Tables.Item(1).Rows(i))
                                    End If
                                Next

                            End If
                        End If
                    End If

                    ' The report receives all four tables and the line total. dtMaior, dtMaiorQtd
                    ' and dtPagto stay empty when their reads fail or return no table, and the
                    ' report still opens.
                    Auxiliar.FechaShow(Objaux)
                    oRel._sDtade = oDat002.sDtInicio & " 00:00:00"
                    oRel._sDtaAte = oDat002.sDtFinal & " 23:59:59"
                    oRel._iRel = 1
                    oRel._dtReport = dtReport
                    oRel._dtMaior = dtMaior
                    oRel._dtPagto = dtPagto
                    oRel._dtMaiorQtd = dtMaiorQtd
                    oRel._dQtdLinha = dQtdLinha
                    oRel.ShowDialog(Me)
                Else
                    MessageBox.Show(Me, "Não Há Dados Para Geração Deste Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro FichaTecnica" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShow(Objaux)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the statement report for a period. LandeZaOn.Demonstrativo returns several tables: 0
    ''' has day rows per store, 1 has sales (BRUTO, DESCONTO, CUSTO, DEVOLUCAO), 2 purchases, 3
    ''' receipts and expenses, and 4 fixed and variable costs. Tables 5 to 9 are optional
    ''' single-value totals. Day rows are filled from tables 1 to 4, and grand totals are shown in
    ''' FormDemo, where the user can change three of them. The result goes to FormReport as report
    ''' 2.
    ''' </summary>
    Protected Function Demonstrativo() As Boolean
        Dim sCodLoja As String
        Dim Objaux As New FrmShowAlert
        Dim dsDadosNivel As New DataSet
        Dim arrayDia() As DataRow = Nothing
        Dim dTmp As Decimal
        Dim dLiquido As Decimal
        Dim dBruto As Decimal
        Dim dDesc As Decimal
        Dim dDevol As Decimal
        Dim dImposto As Decimal
        Dim dFixa As Decimal
        Dim dVariavel As Decimal
        Dim dCusto As Decimal
        Dim dtCTE As New DataTable
        Dim oRel As New FormReport
        Dim ofDemo As New FormDemo
        Dim dtDemo As New FormReport.Demostracao

        Dim oPeriodo As New FormDat002
        Try
            ' The function's result is set to False here and is not set again on any later path.
            Demonstrativo = False

            oPeriodo.ShowDialog(Me)
            If oPeriodo._bF9 = False Then
                Objaux.lblMSG.Text = "Gerando Relatorio!"
                Objaux.Show(Me)
                Objaux.lblMSG.Refresh()
                Objaux.Refresh()
                dtCTE = New DataTable

                sCodLoja = String.Empty
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@DTINICIAL", oPeriodo.sDtInicio & " 00:00:00")
                    .AddWithValue("@DTFINAL", oPeriodo.sDtFinal & " 23:59:59")
                End With
                ' The second argument is True when the chosen end date, compared as a string,
                ' equals the company's DTA_FATURAMENTO after DToS formatting. The period bounds go
                ' as parameters @DTINICIAL and @DTFINAL, which were set just above.
                _oComando.CommandText = LandeZaOn.Demonstrativo(ProPublicas.sCodLoja, oPeriodo.sDtFinal = _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
                ' Tables(0) must have rows for anything to happen. When it is empty after a
                ' successful read, the method ends quietly without the "no data" message.
                If _oAdo.GenericReadSql(dsDadosNivel, _oComando, "Demo", Nothing, True) = True AndAlso dsDadosNivel.Tables.Count > 0 Then
                    If dsDadosNivel.Tables(0).Rows.Count > 0 Then
                        dtCTE = dsDadosNivel.Tables(0)
                        dLiquido = 0
                        dDesc = 0
                        dBruto = 0
                        dDevol = 0
                        dImposto = 0
                        dFixa = 0
                        dVariavel = 0
                        dCusto = 0
                        For i As Integer = 0 To dtCTE.Rows.Count - 1
                            With dtCTE.Rows(i)
                                ' Runs once per store as long as a store's day rows are adjacent
                                ' in Tables(0). All of that store's days in Tables(1) are summed
                                ' at once, so dLiquido, dBruto, dDesc and dDevol end up as totals
                                ' over every store in the period.
                                If sCodLoja <> .Item("COD_LOJA") Then
                                    sCodLoja = .Item("COD_LOJA")
                                    arrayDia = dsDadosNivel.Tables(1).Select("COD_LOJA ='" & sCodLoja & "'")
                                    dTmp = 0
                                    If arrayDia.Length > 0 Then
                                        For j As Integer = 0 To arrayDia.Count - 1
                                            ' Running net per store: each day's BRUTO - DESCONTO -
                                            ' DEVOLUCAO is added to dTmp and to dLiquido. Two days
                                            ' netting 100 and 50 make dTmp 100 and then 150, and add
                                            ' 100 + 50 = 150 to dLiquido. After the loop, dTmp holds
                                            ' the store's net for the period, which is 150 here.
                                            dTmp += (arrayDia(j).Item("BRUTO") - arrayDia(j).Item("DESCONTO")) - arrayDia(j).Item("DEVOLUCAO")
                                            dLiquido += (arrayDia(j).Item("BRUTO") - arrayDia(j).Item("DESCONTO")) - arrayDia(j).Item("DEVOLUCAO")
                                            dBruto += arrayDia(j).Item("BRUTO")
                                            dDesc += arrayDia(j).Item("DESCONTO")
                                            dDevol += arrayDia(j).Item("DEVOLUCAO")
                                        Next
                                    End If
                                End If
                                If dsDadosNivel.Tables(1).Rows.Count > 0 Then
                                    ' Each day row takes its own figures from Tables(1), but
                                    ' TOTAL_LIQUIDO gets dTmp, the store's net for the whole
                                    ' period, so every day of a store shows the same total. dCusto
                                    ' grows once per matched day row, not once per store.
                                    arrayDia = dsDadosNivel.Tables(1).Select("COD_LOJA ='" & sCodLoja & "' AND DATA = '" & .Item("DATA") & "'")
                                    If arrayDia.Length > 0 Then
                                        .Item("BRUTO") = arrayDia(0).Item("BRUTO")
                                        .Item("DESCONTO") = arrayDia(0).Item("DESCONTO")
                                        .Item("CUSTO") = arrayDia(0).Item("CUSTO")
                                        .Item("DEVOLUCAO") = arrayDia(0).Item("DEVOLUCAO")
                                        .Item("TOTAL_LIQUIDO") = dTmp
                                        dCusto += arrayDia(0).Item("CUSTO")
                                    End If
                                End If
                                If dsDadosNivel.Tables(2).Rows.Count > 0 Then
                                    arrayDia = dsDadosNivel.Tables(2).Select("COD_LOJA ='" & sCodLoja & "' AND DATA = '" & .Item("DATA") & "'")
                                    If arrayDia.Length > 0 Then
                                        .Item("COMPRA") = arrayDia(0).Item("COMPRA")
                                    End If
                                End If
                                If dsDadosNivel.Tables(3).Rows.Count > 0 Then
                                    arrayDia = dsDadosNivel.Tables(3).Select("COD_LOJA ='" & sCodLoja & "' AND DATA = '" & .Item("DATA") & "'")
                                    If arrayDia.Length > 0 Then
                                        ' RECEIVED money, card and cheque are added onto whatever
                                        ' RECEBIDO the row already holds. FORNECEDOR, DESPESAS and
                                        ' IMPOSTO overwrite their columns, and IMPOSTO also feeds
                                        ' the total dImposto.
                                        .Item("RECEBIDO") += arrayDia(0).Item("RECEBIDO") + arrayDia(0).Item("CARTAO") + arrayDia(0).Item("CHEQUE")
                                        .Item("FORNECEDOR") = arrayDia(0).Item("FORNECEDOR")
                                        .Item("DESPESAS") = arrayDia(0).Item("DESPESAS")
                                        .Item("IMPOSTO") = arrayDia(0).Item("IMPOSTO")
                                        dImposto += arrayDia(0).Item("IMPOSTO")
                                    End If
                                End If
                                If dsDadosNivel.Tables(4).Rows.Count > 0 Then
                                    arrayDia = dsDadosNivel.Tables(4).Select("COD_LOJA ='" & sCodLoja & "' AND DATA = '" & .Item("DATA") & "'")
                                    If arrayDia.Length > 0 Then
                                        .Item("FIXA") = arrayDia(0).Item("FIXA")
                                        .Item("VARIAVEL") = arrayDia(0).Item("VARIAVEL")
                                        dFixa += arrayDia(0).Item("FIXA")
                                        dVariavel += arrayDia(0).Item("VARIAVEL")
                                    End If
                                End If
                            End With
                        Next
                        ' Tables 5 to 9 are guarded by Tables.Count, so a shorter result leaves
                        ' those dtDemo values at their defaults. Tables 1 to 4 have no such guard,
                        ' so the query must return at least five tables.
                        If dsDadosNivel.Tables.Count > 5 AndAlso dsDadosNivel.Tables(5).Rows.Count > 0 Then
                            dtDemo.dPagar = dsDadosNivel.Tables(5).Rows(0).Item("VLR_PAGAR")
                        End If
                        If dsDadosNivel.Tables.Count > 6 AndAlso dsDadosNivel.Tables(6).Rows.Count > 0 Then
                            dtDemo.dEmprestimo = dsDadosNivel.Tables(6).Rows(0).Item("VLR_EMPRESTIMO")
                        End If
                        If dsDadosNivel.Tables.Count > 7 AndAlso dsDadosNivel.Tables(7).Rows.Count > 0 Then
                            dtDemo.dReceber = dsDadosNivel.Tables(7).Rows(0).Item("VLR_RECEBER")
                        End If
                        If dsDadosNivel.Tables.Count > 8 AndAlso dsDadosNivel.Tables(8).Rows.Count > 0 Then
                            dtDemo.dEstoque = dsDadosNivel.Tables(8).Rows(0).Item("VLR_ESTOQUE")
                        End If
                        If dsDadosNivel.Tables.Count > 9 AndAlso dsDadosNivel.Tables(9).Rows.Count > 0 Then
                            dtDemo.dComissao = dsDadosNivel.Tables(9).Rows(0).Item("VLR_COMISSAO")
                        End If
                        Auxiliar.FechaShow(Objaux)
                        ofDemo._dLiquido = dLiquido
                        ofDemo._dDesc = dDesc
                        ofDemo._dBruto = dBruto
                        ofDemo._dDevol = dDevol
                        ofDemo._dImposto = dImposto
                        ofDemo._dFixa = dFixa
                        ofDemo._dVariavel = dVariavel
                        ofDemo._dCusto = dCusto
                        ' FormDemo shows the computed totals and lets the user type fixed,
                        ' variable and tax amounts. Each difference from the computed total is
                        ' added to the last day row, so the column sums match the typed figures.
                        ' If dFixa is 1000 and the user types 1200, the last row's FIXA grows by
                        ' 200. The text boxes are parsed with Convert.ToDecimal, which uses the
                        ' current culture.
                        ofDemo.ShowDialog(Me)
                        With dtCTE.Rows(dtCTE.Rows.Count - 1)
                            .Item("FIXA") += (Convert.ToDecimal(ofDemo.DfixaTextBox.Text) - dFixa)
                            .Item("VARIAVEL") += (Convert.ToDecimal(ofDemo.DvariaveisTextBox.Text) - dVariavel)
                            .Item("IMPOSTO") += (Convert.ToDecimal(ofDemo.ImpostoTextBox.Text) - dImposto)
                        End With
                        Auxiliar.FechaShow(Objaux)
                        oRel._sDtade = oPeriodo.sDtInicio & " 00:00:00"
                        oRel._sDtaAte = oPeriodo.sDtFinal & " 23:59:59"
                        oRel._iRel = 2
                        oRel._dtReport = dtCTE
                        oRel._strDemo = dtDemo
                        oRel.ShowDialog(Me)
                    End If
                Else
                    MessageBox.Show(Me, "Não Há Dados Para Geração Deste Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' The wrapped message starts with "AlimentaDataTable - ", which is the text
            ' GerarRelatorio shows for a failure in this report.
            Throw New Exception("AlimentaDataTable - " & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds the stock report in two passes over the sales period. The first pass reads one row
    ''' per store and line. The second reads one row per store, line and ABC quantity curve. Each
    ''' pass totals VENDAS per group, writes that total into TOTAL, copies stock figures from its
    ''' second table and drops rows whose stock is zero or less. The line rows and the sorted curve
    ''' rows go to FormReport as report 4 in one DataSet.
    ''' </summary>
    Protected Function Estoque() As Boolean
        Dim sCurva As String = String.Empty
        Dim sSql As String = String.Empty
        Dim arrayDia() As DataRow = Nothing
        Dim arrayLojas As DataRow()
        Dim dtCTE As New DataTable
        Dim dtLinha As New DataTable
        Dim dtTotal As New DataTable
        Dim dtReport As New DataTable
        Dim dTmp As Decimal
        Dim oRel As New FormReport
        Dim oPeriodoVenda As New FormDat002
        Dim Objaux As New FrmShowAlert
        Dim dsDadosNivel As New DataSet
        Dim dsLinha As New DataSet
        Dim dsReport As New DataSet
        Try
            Estoque = False
            ' The same FormDat002 dialog is relabelled so the user knows the dates bound the sales
            ' being totalled, not the stock.
            oPeriodoVenda.faturamentoLabel.Text = "Periodo de Venda"
            oPeriodoVenda.ShowDialog(Me)
            If oPeriodoVenda._bF9 = False Then
                Objaux.lblMSG.Text = "Gerando Relatorio !"
                Objaux.Show(Me)
                Objaux.lblMSG.Refresh()
                Objaux.Refresh()

                With dtTotal
                    .Columns.Add("COD_LOJA")
                    .Columns.Add("VLR_TOTAL")
                    .Columns("VLR_TOTAL").DataType = GetType(Decimal)
                End With
                ' Both builders receive the store, three empty filters and the bare period dates.
                ' The last argument is True when the end date equals DTA_FATURAMENTO as a string,
                ' as in Demonstrativo. The two SQL texts are joined into one batch, giving
                ' Tables(0) with line sales and Tables(1) with line stock.
                sSql = LandeZaOn.EstLinhaCTE(ProPublicas.sCodLoja, String.Empty, String.Empty, String.Empty, oPeriodoVenda.sDtInicio, oPeriodoVenda.sDtFinal)
                sSql &= LandeZaOn.ComplEst(ProPublicas.sCodLoja, String.Empty, String.Empty, String.Empty, oPeriodoVenda.sDtInicio, oPeriodoVenda.sDtFinal, _
                                                oPeriodoVenda.sDtFinal = _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
                _oComando.CommandText = sSql
                Auxiliar.IniciaShow(Objaux, "Totalizando Linha / Estoque !", Me, 0, False)
                If _oAdo.GenericReadSql(dsReport, _oComando, "Estoque", Nothing, True) = True AndAlso dsReport.Tables.Count > 0 Then
                    sSql = String.Empty
                    ' Store totals are built by breaking on store. Rows for store 1 with VENDAS 10
                    ' and 20, then store 2 with 5, add (1, 30) on the change and (2, 5) at the
                    ' last row. The last-row check is needed because no further change would flush
                    ' the final store.
                    For i As Integer = 0 To dsReport.Tables(0).Rows.Count - 1
                        With dsReport.Tables(0).Rows(i)
                            If sSql = String.Empty Then
                                sSql = .Item("COD_LOJA").ToString
                            End If
                            If sSql <> .Item("COD_LOJA").ToString Then
                                dtTotal.Rows.Add(sSql, dTmp)
                                dTmp = 0
                                sSql = .Item("COD_LOJA")
                            End If
                            dTmp += .Item("VENDAS")
                            If i = dsReport.Tables(0).Rows.Count - 1 Then
                                dtTotal.Rows.Add(sSql, dTmp)
                            End If
                        End With
                    Next
                    arrayLojas = Nothing
                    ' Rows with QTA_ESTOQUE of 0 or less are removed in place. After RemoveAt, i
                    ' -= 1 makes the next pass read the row that slid into this slot. The For
                    ' limit was fixed at entry, so the Exit For is needed once i reaches the last
                    ' index of the shrunken table. With three rows and the middle one removed, i
                    ' returns to 0, then 1 handles the former third row and the loop exits.
                    For i As Integer = 0 To dsReport.Tables(0).Rows.Count - 1
                        With dsReport.Tables(0).Rows(i)
                            arrayLojas = dsReport.Tables(1).Select("COD_LINHA_PRODUTO ='" & .Item("COD_LINHA_PRODUTO").ToString & _
                                                                   "' AND COD_LOJA = '" & .Item("COD_LOJA").ToString & "'")
                            ' arrayDia(0) always has a row, because dtTotal was built from the
                            ' same table's COD_LOJA values.
                            arrayDia = dtTotal.Select("COD_LOJA = '" & .Item("COD_LOJA") & "'")
                            .Item("TOTAL") = arrayDia(0).Item("VLR_TOTAL")
                            ' A line with no stock row gets zeros, so the removal check below
                            ' drops it.
                            If Not arrayLojas Is Nothing AndAlso arrayLojas.Length > 0 Then
                                .Item("QTA_ESTOQUE") = arrayLojas(0).Item("QTA_ESTOQUE")
                                .Item("VALOR_COMPRA") = arrayLojas(0).Item("VALOR_COMPRA")
                                .Item("VALOR_VENDA") = arrayLojas(0).Item("VALOR_VENDA")
                                .Item("VALOR_PMU") = arrayLojas(0).Item("VALOR_PMU")
                                .Item("QTD_ITENS") = arrayLojas(0).Item("QTD_ITENS")
                            Else
                                .Item("QTA_ESTOQUE") = 0
                                .Item("VALOR_COMPRA") = 0
                                .Item("VALOR_VENDA") = 0
                                .Item("VALOR_PMU") = 0
                                .Item("QTD_ITENS") = 0
                            End If
                            If .Item("QTA_ESTOQUE") <= 0 Then
                                dsReport.Tables(0).Rows.RemoveAt(i)
                                i -= 1
                            End If
                            If i = dsReport.Tables(0).Rows.Count - 1 Then Exit For
                        End With
                    Next
                End If
                ' dtCTE holds one VENDAS total per store and curve pair, filled by the next loop.
                With dtCTE
                    .Columns.Add("COD_LOJA")
                    .Columns.Add("CURVA_ABCQ")
                    .Columns.Add("VLR_TOTAL")
                    .Columns("VLR_TOTAL").DataType = GetType(Decimal)
                End With
                sSql = String.Empty
                sSql = LandeZaOn.EstLinhaCurva(ProPublicas.sCodLoja, String.Empty, String.Empty, String.Empty, oPeriodoVenda.sDtInicio, oPeriodoVenda.sDtFinal)
                sSql &= LandeZaOn.ComplEstCurva(ProPublicas.sCodLoja, String.Empty, String.Empty, String.Empty, oPeriodoVenda.sDtInicio, oPeriodoVenda.sDtFinal, _
                                oPeriodoVenda.sDtFinal = _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
                _oComando.CommandText = sSql
                Auxiliar.IniciaShow(Objaux, "Totalizando Linha / Estoque !" & vbCrLf & "(CURVA)", Me, 0, False)
                If _oAdo.GenericReadSql(dsDadosNivel, _oComando, "Estoque", Nothing, True) = True AndAlso dsDadosNivel.Tables.Count > 0 Then
                    sSql = String.Empty
                    For i As Integer = 0 To dsDadosNivel.Tables(0).Rows.Count - 1
                        With dsDadosNivel.Tables(0).Rows(i)
                            If sSql = String.Empty Then
                                sSql = .Item("COD_LOJA").ToString
                            End If
                            If sCurva = String.Empty Then
                                sCurva = .Item("CURVA_ABCQ").ToString
                            End If
                            ' The group breaks on a new store or a new curve within the store.
                            ' When the pair already exists because a curve came back later, the
                            ' amount is added to the existing row instead of creating a second
                            ' one. Store 1 rows with curve A 10, B 5 and then A 3 end as (1, A,
                            ' 13) and (1, B, 5).
                            If sSql <> .Item("COD_LOJA").ToString OrElse (sSql = .Item("COD_LOJA").ToString AndAlso sCurva <> .Item("CURVA_ABCQ").ToString) Then
                                arrayLojas = dtCTE.Select("COD_LOJA = '" & sSql & "' AND CURVA_ABCQ = '" & sCurva & "'")
                                If arrayLojas Is Nothing OrElse arrayLojas.Count = 0 Then
                                    dtCTE.Rows.Add(sSql, sCurva, dTmp)
                                    dTmp = 0
                                Else
                                    For j As Integer = 0 To dtCTE.Rows.Count - 1
                                        With dtCTE.Rows(j)
                                            If sSql = .Item("COD_LOJA") AndAlso sCurva = .Item("CURVA_ABCQ") Then
                                                .Item("VLR_TOTAL") += dTmp
                                                dTmp = 0
                                                Exit For
                                            End If
                                        End With
                                    Next
                                End If
                                sSql = .Item("COD_LOJA")
                                sCurva = .Item("CURVA_ABCQ")
                            End If
                            dTmp += .Item("VENDAS")
                            ' The last row must be flushed the same way, since no later change
                            ' would add its group.
                            If i = dsDadosNivel.Tables(0).Rows.Count - 1 Then
                                arrayLojas = dtCTE.Select("COD_LOJA = '" & sSql & "' AND CURVA_ABCQ = '" & sCurva & "'")
                                If arrayLojas Is Nothing OrElse arrayLojas.Count = 0 Then
                                    dtCTE.Rows.Add(sSql, sCurva, dTmp)
                                    dTmp = 0
                                Else
                                    For j As Integer = 0 To dtCTE.Rows.Count - 1
                                        With dtCTE.Rows(j)
                                            If sSql = .Item("COD_LOJA") AndAlso sCurva = .Item("CURVA_ABCQ") Then
                                                .Item("VLR_TOTAL") += dTmp
                                                dTmp = 0
                                                Exit For
                                            End If
                                        End With
                                    Next
                                End If
                            End If
                        End With
                    Next
                    arrayLojas = Nothing
                    For i As Integer = 0 To dsDadosNivel.Tables(0).Rows.Count - 1
                        With dsDadosNivel.Tables(0).Rows(i)
                            ' Stock figures for the curve rows are matched on line, store and
                            ' curve. TOTAL is incremented by the pair's total from dtCTE, which
                            ' holds at most one row per pair.
                            arrayLojas = dsDadosNivel.Tables(1).Select("COD_LINHA_PRODUTO ='" & .Item("COD_LINHA_PRODUTO").ToString & _
                                                                   "' AND COD_LOJA = '" & .Item("COD_LOJA").ToString & _
                                                                   "' AND CURVA_ABCQ = '" & .Item("CURVA_ABCQ").ToString & "'")
                            arrayDia = dtCTE.Select("COD_LOJA = '" & .Item("COD_LOJA") & "' AND CURVA_ABCQ = '" & .Item("CURVA_ABCQ").ToString & "'")
                            For j As Integer = 0 To arrayDia.Count - 1
                                .Item("TOTAL") += arrayDia(j).Item("VLR_TOTAL")
                            Next
                            If Not arrayLojas Is Nothing AndAlso arrayLojas.Length > 0 Then
                                .Item("QTA_ESTOQUE") = arrayLojas(0).Item("QTA_ESTOQUE")
                                .Item("VALOR_COMPRA") = arrayLojas(0).Item("VALOR_COMPRA")
                                .Item("VALOR_VENDA") = arrayLojas(0).Item("VALOR_VENDA")
                                .Item("VALOR_PMU") = arrayLojas(0).Item("VALOR_PMU")
                                .Item("QTD_ITENS") = arrayLojas(0).Item("QTD_ITENS")
                            Else
                                .Item("QTA_ESTOQUE") = 0
                                .Item("VALOR_COMPRA") = 0
                                .Item("VALOR_VENDA") = 0
                                .Item("VALOR_PMU") = 0
                                .Item("QTD_ITENS") = 0
                            End If
                            ' The same in-place removal as in the line pass, with the same need
                            ' for the manual Exit For once the table has shrunk.
                            If .Item("QTA_ESTOQUE") <= 0 Then
                                dsDadosNivel.Tables(0).Rows.RemoveAt(i)
                                i -= 1
                            End If
                            If i = dsDadosNivel.Tables(0).Rows.Count - 1 Then Exit For
                        End With
                    Next
                    ' dtLinha copies the curve table's columns and types, then imports its rows
                    ' ordered by store, line name and curve, so the report reads them in that
                    ' order.
                    If dsDadosNivel.Tables(0).Rows.Count > 0 Then
                        With dtLinha
                            For j As Integer = 0 To dsDadosNivel.Tables(0).Columns.Count - 1
                                .Columns.Add(dsDadosNivel.Tables(0).Columns(j).ColumnName, dsDadosNivel.Tables(0).Columns(j).DataType)
                            Next
                        End With
                        arrayLojas = dsDadosNivel.Tables(0).Select("", "COD_LOJA,DSC_LINHA_PRODUTO,CURVA_ABCQ")
                        If arrayLojas.Count > 0 Then
                            For j As Integer = 0 To arrayLojas.Count - 1
                                dtLinha.ImportRow(arrayLojas(j))
                            Next
                        End If
                    End If
                End If
                ' The report opens only when the line table kept at least one row. Curve rows
                ' alone do not open it, and no message is shown otherwise.
                If dsReport.Tables(0).Rows.Count > 0 Then
                    Auxiliar.FechaShowAndNull(Objaux)
                    oRel._sDtade = oPeriodoVenda.sDtInicio & " 00:00:00"
                    oRel._sDtaAte = oPeriodoVenda.sDtFinal & " 23:59:59"
                    oRel._iRel = 4
                    ' dtReport takes the names and types of the curve table's columns at the same
                    ' positions, for as many columns as the line table has. Both queries' first
                    ' tables must therefore agree in column order.
                    For j As Integer = 0 To dsReport.Tables(0).Columns.Count - 1
                        dtReport.Columns.Add(dsDadosNivel.Tables(0).Columns(j).ColumnName, dsDadosNivel.Tables(0).Columns(j).DataType)
                    Next
                    arrayLojas = dsReport.Tables(0).Select()

                    If arrayLojas.Count > 0 Then
                        For i = 0 To arrayLojas.Count - 1
                            dtReport.ImportRow(arrayLojas(i))
                        Next
                    End If


                    ' The report gets a DataSet where Tables(0) holds the line rows and Tables(1)
                    ' holds the curve rows.
                    dsLinha.Tables.Add(dtReport)
                    dsLinha.Tables.Add(dtLinha)
                    oRel._dsReport = dsLinha
                    oRel.ShowDialog(Me)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Estoque" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(Objaux)
        End Try
    End Function

    ''' <summary>
    ''' Builds the service level report for one date. LandeZaOn.NivelServico returns Tables(0) with
    ''' one row per line and curve, carrying QTD_ITENS and PER_ABC, and Tables(1) with product
    ''' stock. Each row gets its count of zero-stock products and two percentages, and the table
    ''' goes to FormReport as report 3.
    ''' </summary>
    Protected Function NivelServico() As Boolean
        Dim dtReport As New DataTable
        Dim dsReport As New DataSet
        Dim oRel As New FormReport
        Dim oDataRel As New FormData
        Dim Objaux As New FrmShowAlert
        Dim arrayZeros() As DataRow = Nothing
        Try
            NivelServico = False
            oDataRel.ShowDialog(Me)
            If oDataRel._bF9 = False Then
                Objaux.lblMSG.Text = "Gerando Relatorio!"
                Objaux.Show(Me)
                Objaux.lblMSG.Refresh()
                Objaux.Refresh()
                ' Only the chosen date is sent, with 23:59:59 added, so the stock position
                ' includes the whole of that day.
                _oComando.CommandText = LandeZaOn.NivelServico(ProPublicas.sCodLoja, oDataRel._sDtData & " 23:59:59")
                If _oAdo.GenericReadSql(dsReport, _oComando, "Demo", Nothing, True) AndAlso dsReport.Tables.Count > 0 Then
                    dtReport = dsReport.Tables(0)
                    For i As Integer = 0 To dtReport.Rows.Count - 1
                        With dtReport.Rows(i)
                            Objaux.lblMSG.Text = "Verificando Dados " & (i + 1) & "!"
                            Objaux.lblMSG.Refresh()
                            Objaux.Refresh()
                            ' QTD_ZEROS counts the Tables(1) rows of the same line and curve whose
                            ' QTD_ESTOQUE is exactly 0.
                            arrayZeros = dsReport.Tables(1).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "' AND CURVA_ABCQ = '" & .Item("CURVA_ABCQ") & "' AND QTD_ESTOQUE = 0")
                            .Item("QTD_ZEROS") = arrayZeros.Count
                            ' PER_NIVEL is the share of items in stock. With 40 items and 4 zeros,
                            ' 4 / 40 * 100 = 10, giving 90. PER_GERAL weights that by PER_ABC:
                            ' with PER_ABC 50, 50 * 90 / 100 = 45. VB evaluates / and * left to
                            ' right, so the zero ratio is formed before scaling.
                            .Item("PER_NIVEL") = 100 - .Item("QTD_ZEROS") / .Item("QTD_ITENS") * 100
                            .Item("PER_GERAL") = .Item("PER_ABC") * (100 - .Item("QTD_ZEROS") / .Item("QTD_ITENS") * 100) / 100
                        End With
                    Next
                    Auxiliar.FechaShow(Objaux)
                    oRel._sDtade = oDataRel._sDtData & " 00:00:00"
                    oRel._sDtaAte = oDataRel._sDtData & " 23:59:59"
                    oRel._iRel = 3
                    oRel._dtReport = dtReport
                    oRel.ShowDialog(Me)
                Else
                    MessageBox.Show(Me, "Não Há Dados Para Geração Deste Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("AlimentaDataTable - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the seller performance report for a period. LandeZaOn.SelectPerformace receives the
    ''' store, both bounds with times, and ProPublicas.iCasasVlr. The single result table goes to
    ''' FormReport as report 11.
    ''' </summary>
    Private Function PerformaceVda() As Boolean
        Dim dtvenda As New DataTable
        Dim oRel As New FormReport
        Dim oPeriodo As New FormDat002
        Dim Objaux As New FrmShowAlert
        Dim sSql As String
        Try
            PerformaceVda = False
            oPeriodo.ShowDialog(Me)
            If oPeriodo._bF9 = False Then
                Objaux.lblMSG.Text = "Gerando Relatorio!"
                Objaux.Show(Me)
                Objaux.lblMSG.Refresh()
                Objaux.Refresh()
                sSql = LandeZaOn.SelectPerformace(ProPublicas.sCodLoja, oPeriodo.sDtInicio & " 00:00:00", oPeriodo.sDtFinal & " 23:59:59", ProPublicas.iCasasVlr)
                Objaux.lblMSG.Text = "Verificando Vendas!"
                Objaux.lblMSG.Refresh()
                Objaux.Refresh()
                _oComando.CommandText = sSql
                ' The read must succeed and return rows, or the user gets the "no data" message.
                If _oAdo.GenericReadSql(dtvenda, _oComando, "Performace", Nothing, True) AndAlso dtvenda.Rows.Count > 0 Then
                    Auxiliar.FechaShow(Objaux)
                    oRel._sDtade = oPeriodo.sDtInicio & " 00:00:00"
                    oRel._sDtaAte = oPeriodo.sDtFinal & " 23:59:59"
                    oRel._iRel = 11
                    oRel._dtReport = dtvenda
                    oRel.ShowDialog(Me)
                Else
                    MessageBox.Show(Me, "Não Há Dados Para Geração Deste Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro PerformaceVda" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the unsold products report from a FrmSel001 selection of type "T". With bTodos, one
    ''' ProdutosNaoVendido statement is built from the dialog's selection. Otherwise one statement
    ''' is built per selected row and the statements are concatenated, so the read can return
    ''' several tables. Those tables are merged into dtReport and shown as report 10.
    ''' </summary>
    Private Sub ProdutoNaoVendido()
        Dim dtReport As New DataTable
        Dim dsReport As New DataSet
        Dim oRel As New FormReport
        Dim Objaux As New FrmShowAlert
        Dim oSel As Sel001.FrmSel001 = New Sel001.FrmSel001
        Dim oSelecionado As New ProPublicas.PadraoSelecao
        Dim sSelCmd As String = String.Empty

        Try
            oSel = New Sel001.FrmSel001
            oSel.sTipo = "T"
            oSel.ShowDialog(Me)

            ' The alert is shown without an owner while the selection is checked, and is closed as
            ' soon as there is something to build.
            Objaux = New Auxiliares.FrmShowAlert
            Objaux.lblMSG.Text = "Verificando Seleção..."
            Objaux.lblMSG.Refresh()
            Objaux.Show()
            Objaux.Refresh()

            If oSel.Sair = False Then
                ' Either at least one criteria row or bTodos is required. Otherwise sSelCmd stays
                ' empty, no query runs and no message is shown.
                If oSel.dtSel.Rows.Count > 0 OrElse oSel.bTodos = True Then
                    Auxiliar.FechaShow(Objaux)
                    If oSel.bTodos = True Then
                        oSelecionado = oSel.oSelecionado
                        sSelCmd = LandeZaOn.ProdutosNaoVendido(oSelecionado, ProPublicas.sCodLoja)
                    Else
                        ' Each row gets its own PadraoSelecao, and its statement is appended to
                        ' sSelCmd, unlike AlteracaoPreco, where only the last row survives.
                        For i = 0 To oSel.dtSel.Rows.Count - 1
                            oSelecionado = New ProPublicas.PadraoSelecao
                            With oSel.dtSel
                                oSelecionado.dDias = .Rows(i)("NRO_DIA")
                                oSelecionado.sEstDe = .Rows(i)("ESTOQUE_DE")
                                oSelecionado.sEstAte = .Rows(i)("ESTOQUE_ATE")
                                oSelecionado.dPrecode = .Rows(i)("PRECO_DE")
                                oSelecionado.dPrecoate = .Rows(i)("PRECO_ATE")
                                oSelecionado.dEmb = .Rows(i)("QTA_EMBALAGEM")
                                oSelecionado.dMin = .Rows(i)("ESTOQUE_MINIMO")
                                oSelecionado.dValoripi = .Rows(i)("VALOR_IPI")
                                oSelecionado.cCurva = .Rows(i)("CURVA").ToString
                                oSelecionado.sDescricaode = .Rows(i)("DESCRICAO_DE").ToString
                                oSelecionado.sDescricaoate = .Rows(i)("DESCRICAO_ATE").ToString
                                oSelecionado.sSubstancia = .Rows(i)("COD_SUBSTANCIA").ToString
                                oSelecionado.sFabricante = .Rows(i)("COD_FABRICANTE").ToString
                                oSelecionado.sFornecedor = .Rows(i)("COD_FORNECEDOR").ToString
                                oSelecionado.sLinha = .Rows(i)("COD_LINHA").ToString
                                oSelecionado.sAtributo1 = .Rows(i)("COD_ATRIBUTO_1").ToString
                                oSelecionado.sAtributo2 = .Rows(i)("COD_ATRIBUTO_2").ToString
                                oSelecionado.sCurvaqtd = .Rows(i)("CURVA_ABCQ").ToString
                                oSelecionado.sCurvavalor = .Rows(i)("CURVA_ABCV").ToString
                                oSelecionado.sKit = .Rows(i)("FLAG_KIT").ToString
                                oSelecionado.sTipo = .Rows(i)("COD_TIPO_PRODUTO").ToString
                                oSelecionado.sEndereco = .Rows(i)("COD_ENDERECO_PRODUTO").ToString
                                oSelecionado.sGrupo = .Rows(i)("COD_GRUPO_PRODUTO").ToString
                                oSelecionado.sClassificacao = .Rows(i)("COD_CLASSIFICACAO").ToString
                                oSelecionado.sTributacao = .Rows(i)("COD_TRIBUTACAO").ToString
                                oSelecionado.sTributacaoporcentagen = .Rows(i)("PER_TRIBUTACAO").ToString
                                oSelecionado.sSituacao = .Rows(i)("COD_SITUACAO").ToString
                                If .Rows(i)("FLAG_STATUS").ToString = String.Empty Then
                                    oSelecionado.sStatus = "A"
                                Else
                                    oSelecionado.sStatus = .Rows(i)("FLAG_STATUS").ToString
                                End If
                                oSelecionado.sVencimento = .Rows(i)("DTA_VENCIMENTO").ToString
                                oSelecionado.iRankingqtdde = .Rows(i)("RANKING_QDE")
                                oSelecionado.iRankingqtdate = .Rows(i)("RANKING_QATE")
                                oSelecionado.dRankingvalorde = .Rows(i)("RANKING_VDE").ToString
                                oSelecionado.dRankingvalorate = .Rows(i)("RANKING_VATE").ToString
                                oSelecionado.sMenorque = .Rows(i)("MENOR_QUE").ToString
                                oSelecionado.sMaiorque = .Rows(i)("MAIOR_QUE").ToString
                                oSelecionado.sPrecode = .Rows(i)("DTA_PRECODE").ToString
                                oSelecionado.sPrecoate = .Rows(i)("DTA_PRECOATE").ToString
                                oSelecionado.sVendade = .Rows(i)("VENDA_DE").ToString
                                oSelecionado.sVendaate = .Rows(i)("VENDA_ATE").ToString
                                oSelecionado.sCodPromo = .Rows(i)("COD_PROMOCAO").ToString
                                oSelecionado.iDiasNVda = .Rows(i)("NRO_DIASVDA").ToString
                                oSelecionado.iDiasNCpa = .Rows(i)("NRO_DIASCPA").ToString

                            End With
                            sSelCmd += LandeZaOn.ProdutosNaoVendido(oSelecionado, ProPublicas.sCodLoja)
                        Next
                    End If
                    ' ORDER BY DSC_PRODUTO is appended once, after every statement in the batch.
                    If sSelCmd.Trim <> String.Empty Then
                        sSelCmd &= " ORDER BY DSC_PRODUTO" & vbCrLf
                    End If
                End If
            End If
            _oComando.CommandText = sSelCmd
            ' An empty command text marks the cases with nothing to run: the dialog was left, or
            ' nothing was selected.
            If _oComando.CommandText <> String.Empty Then
                If _oAdo.GenericReadSql(dsReport, _oComando, "Produtos", Nothing, True) = True AndAlso dsReport.Tables.Count > 0 Then
                    ' The first table with rows becomes dtReport itself, and rows of later tables
                    ' are imported into it. Tables with 0, 5 and 2 rows give dtReport as the
                    ' second table's object holding 7 rows.
                    For i = 0 To dsReport.Tables.Count - 1
                        If dsReport.Tables(i).Rows.Count > 0 Then
                            If dtReport.Rows.Count = 0 Then
                                dtReport = dsReport.Tables(i)
                            Else
                                For j = 0 To dsReport.Tables(i).Rows.Count - 1
                                    dtReport.ImportRow(dsReport.Tables(i).Rows(j))
                                Next
                            End If
                        End If
                    Next
                    Auxiliar.FechaShow(Objaux)
                    oRel._iRel = 10
                    oRel._dtReport = dtReport
                    oRel.ShowDialog(Me)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Produto Nao vendido" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. KeyDown calls it after every report, and GerarRelatorio calls it when the
    ''' local connection fails.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the monthly sales report over twelve months ending at a chosen date. FrmSel001 of
    ''' type "C" supplies product criteria, FormDat003 supplies the end date, and a stored setting
    ''' picks short or long month titles. Rows of every result table are merged by product and
    ''' store, given the month titles, and shown as report 8. The function returns True only when
    ''' the report opens.
    ''' </summary>
    Private Function VendaMensal() As Boolean
        Dim oSel As Sel001.FrmSel001 = New Sel001.FrmSel001
        Dim oMensal As New FormDat003
        Dim oSelecionado As New ProPublicas.PadraoSelecao
        Dim oRel As New FormReport
        Dim dtReport As New DataTable
        Dim Objaux As New FrmShowAlert
        Dim dsAux As New DataSet
        Dim arrayDia() As DataRow = Nothing
        Dim sPeriodoAtual As String = String.Empty
        Dim iDias As Integer
        Dim sTitSJan As String = String.Empty
        Dim sTitSFev As String = String.Empty
        Dim sTitSMar As String = String.Empty
        Dim sTitSAbr As String = String.Empty
        Dim sTitSMai As String = String.Empty
        Dim sTitSJun As String = String.Empty
        Dim sTitSJul As String = String.Empty
        Dim sTitSAgo As String = String.Empty
        Dim sTitSSet As String = String.Empty
        Dim sTitSOut As String = String.Empty
        Dim sTitSNov As String = String.Empty
        Dim sTitSDez As String = String.Empty
        Dim sRelat As String = String.Empty
        Dim dtNow As New Date
        Dim dTmp As Date
        Dim sPeriodoDe As String = String.Empty
        Try
            VendaMensal = False
            oSel.sTipo = "C"
            oSel.ShowDialog(Me)

            If oSel.Sair = False Then
                iDias = Date.DaysInMonth(_oData.DToDT(Publicas.drEmpresa.Item("dta_faturamento")).Year, _oData.DToDT(Publicas.drEmpresa.Item("dta_faturamento")).Month) - _
                        _oData.DToDT(Publicas.drEmpresa.Item("dta_faturamento")).Day

                oMensal.ShowDialog(Me)
                ' _sDtData is read as a yyyyMMdd string, because the day replacement below keeps
                ' its first six characters.
                sPeriodoAtual = oMensal._sDtData
                Dim datax As DateTime
                datax = _oData.SToD(sPeriodoAtual)
                ' When the chosen month and year are those of DTA_FATURAMENTO, the day of the
                ' chosen date (yyyyMMdd) is replaced by the day of DTA_FATURAMENTO.
                If datax.Month = _oData.DToDT(Publicas.drEmpresa.Item("DTA_FATURAMENTO")).Month AndAlso _
                    datax.Year = _oData.DToDT(Publicas.drEmpresa.Item("DTA_FATURAMENTO")).Year Then
                    sPeriodoAtual = sPeriodoAtual.Substring(0, 6) & _oData.DToDT(Publicas.drEmpresa.Item("DTA_FATURAMENTO")).Day.ToString("00")
                End If
                ' The start is computed from the date as first chosen, before any day replacement:
                ' one day earlier, then one year earlier. A choice of the first day of month M in
                ' year Y starts the range on the last day of the month before M, one year back.
                datax = datax.AddDays(-1)
                datax = datax.AddYears(-1)
                sPeriodoDe = _oData.DToS(datax)
                datax = Nothing
                ' The bound dates are computed before this check, but nothing runs when the period
                ' dialog returns _bF9 True.
                If oMensal._bF9 = False Then
                    Objaux.lblMSG.Text = "Gerando Relatorio!"
                    Objaux.Show(Me)
                    Objaux.lblMSG.Refresh()
                    Objaux.Refresh()

                    ' Reads the Relatorio/VendaMensal setting for the current store into sRelat.
                    ' An empty value or "N" gives short titles such as "JAN/" plus a two-digit
                    ' year, and any other value gives the full month name with the year. sRelat is
                    ' also passed to FormReport.
                    ProPublicas.Configuracao(Me, "Relatorio", "VendaMensal", sRelat, ProPublicas.ConfiguracaoEnum.HABILITADO, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")

                    ' There are three ways to build the query. With bTodos it runs with a blank
                    ' PadraoSelecao. With criteria rows, one statement per row is appended to the
                    ' command text. With neither, it runs with only status "A" set.
                    If oSel.bTodos Then
                        _oComando.CommandText = LandeZaOn.VendaMensal(ProPublicas.sCodLoja, sPeriodoDe & " 00:00:00", sPeriodoAtual & " 23:59:59", oSelecionado)
                    ElseIf oSel.dtSel.Rows.Count > 0 Then
                        For i = 0 To oSel.dtSel.Rows.Count - 1
                            oSelecionado = New ProPublicas.PadraoSelecao
                            With oSel.dtSel
                                oSelecionado.dDias = .Rows(i)("NRO_DIA")
                                ' The stock bounds turn a decimal comma into a dot before reaching
                                ' the SQL text, so "1,5" becomes "1.5".
                                oSelecionado.sEstDe = .Rows(i)("ESTOQUE_DE").ToString.Replace(",", ".")
                                oSelecionado.sEstAte = .Rows(i)("ESTOQUE_ATE").ToString.Replace(",", ".")
                                oSelecionado.dPrecode = .Rows(i)("PRECO_DE")
                                oSelecionado.dPrecoate = .Rows(i)("PRECO_ATE")
                                oSelecionado.dEmb = .Rows(i)("QTA_EMBALAGEM")
                                oSelecionado.dMin = .Rows(i)("ESTOQUE_MINIMO")
                                oSelecionado.dValoripi = .Rows(i)("VALOR_IPI")
                                oSelecionado.cCurva = .Rows(i)("CURVA").ToString
                                oSelecionado.sDescricaode = .Rows(i)("DESCRICAO_DE").ToString
                                oSelecionado.sDescricaoate = .Rows(i)("DESCRICAO_ATE").ToString
                                oSelecionado.sSubstancia = .Rows(i)("COD_SUBSTANCIA").ToString
                                oSelecionado.sFabricante = .Rows(i)("COD_FABRICANTE").ToString
                                oSelecionado.sFornecedor = .Rows(i)("COD_FORNECEDOR").ToString
                                oSelecionado.sLinha = .Rows(i)("COD_LINHA").ToString
                                oSelecionado.sAtributo1 = .Rows(i)("COD_ATRIBUTO_1").ToString
                                oSelecionado.sAtributo2 = .Rows(i)("COD_ATRIBUTO_2").ToString
                                oSelecionado.sCurvaqtd = .Rows(i)("CURVA_ABCQ").ToString
                                oSelecionado.sCurvavalor = .Rows(i)("CURVA_ABCV").ToString
                                oSelecionado.sKit = .Rows(i)("FLAG_KIT").ToString
                                oSelecionado.sLinha = .Rows(i)("COD_LINHA").ToString
                                oSelecionado.sEndereco = .Rows(i)("COD_ENDERECO_PRODUTO").ToString
                                oSelecionado.sGrupo = .Rows(i)("COD_GRUPO_PRODUTO").ToString
                                oSelecionado.sClassificacao = .Rows(i)("COD_CLASSIFICACAO").ToString
                                oSelecionado.sTributacao = .Rows(i)("COD_TRIBUTACAO").ToString
                                oSelecionado.sTributacaoporcentagen = .Rows(i)("PER_TRIBUTACAO").ToString
                                oSelecionado.sSituacao = .Rows(i)("COD_SITUACAO").ToString
                                If .Rows(i)("FLAG_STATUS").ToString = String.Empty Then
                                    oSelecionado.sStatus = "A"
                                Else
                                    oSelecionado.sStatus = .Rows(i)("FLAG_STATUS").ToString
                                End If
                                oSelecionado.sVencimento = .Rows(i)("DTA_VENCIMENTO").ToString
                                oSelecionado.iRankingqtdde = .Rows(i)("RANKING_QDE")
                                oSelecionado.iRankingqtdate = .Rows(i)("RANKING_QATE")
                                oSelecionado.dRankingvalorde = .Rows(i)("RANKING_VDE").ToString
                                oSelecionado.dRankingvalorate = .Rows(i)("RANKING_VATE").ToString
                                oSelecionado.sMenorque = .Rows(i)("MENOR_QUE").ToString
                                oSelecionado.sMaiorque = .Rows(i)("MAIOR_QUE").ToString
                                oSelecionado.sDataprecode = .Rows(i)("DTA_PRECODE").ToString
                                oSelecionado.sDataprecoate = .Rows(i)("DTA_PRECOATE").ToString
                                ' The shared ProPublicas.sCodLoja is overwritten with each row's
                                ' COD_LOJA before the statement is built. After the loop it holds
                                ' the last row's store for any later code in the program that
                                ' reads it.
                                ProPublicas.sCodLoja = .Rows(i)("COD_LOJA").ToString
                                oSelecionado.sVendade = .Rows(i)("VENDA_DE").ToString
                                oSelecionado.sVendaate = .Rows(i)("VENDA_ATE").ToString
                                oSelecionado.sCodPromo = .Rows(i)("COD_PROMOCAO").ToString
                                oSelecionado.sTipoPromo = .Rows(i)("FLAG_TABELA").ToString
                                oSelecionado.sTipo = .Rows(i)("COD_TIPO_PRODUTO").ToString

                                ' The statements are concatenated into one batch, so each
                                ' selection row can yield its own result table.
                                _oComando.CommandText &= LandeZaOn.VendaMensal(ProPublicas.sCodLoja, sPeriodoDe & " 00:00:00", sPeriodoAtual & " 23:59:59", oSelecionado)
                            End With
                        Next
                    Else
                        oSelecionado.sStatus = "A"
                        _oComando.CommandText = LandeZaOn.VendaMensal(ProPublicas.sCodLoja, sPeriodoDe & " 00:00:00", sPeriodoAtual & " 23:59:59", oSelecionado)
                    End If

                    dtNow = _oData.DToCT(Now())

                    If _oComando.CommandText <> String.Empty Then
                        If _oAdo.GenericReadSql(dsAux, _oComando, "Venda", Nothing, True) = True Then
                            If dsAux.Tables(0).Rows.Count > 0 Then
                                ' Stepping back 0 to 11 months from the end date visits twelve
                                ' consecutive months, so each of the twelve month titles is set
                                ' exactly once. In the short form, Substring(2, 2) keeps the last
                                ' two digits of the four-digit year.
                                For i = 0 To 11
                                    dTmp = _oData.SToD(sPeriodoAtual)
                                    dTmp = dTmp.AddMonths(i * -1)
                                    Select Case dTmp.Month
                                        Case 1
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSJan = "JAN/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSJan = "Janeiro " & dTmp.Year
                                            End If
                                        Case 2
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSFev = "FEV/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSFev = "Feverreiro " & dTmp.Year
                                            End If
                                        Case 3
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSMar = "MAR/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSMar = "Março " & dTmp.Year
                                            End If
                                        Case 4
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSAbr = "ABR/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSAbr = "Abril " & dTmp.Year
                                            End If
                                        Case 5
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSMai = "MAI/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSMai = "Maio " & dTmp.Year
                                            End If
                                        Case 6
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSJun = "JUN/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSJun = "Junhu " & dTmp.Year
                                            End If
                                        Case 7
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSJul = "JUL/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSJul = "Julho " & dTmp.Year
                                            End If
                                        Case 8
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSAgo = "AGO/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSAgo = "Agosto " & dTmp.Year
                                            End If
                                        Case 9
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSSet = "SET/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSSet = "Setembro " & dTmp.Year
                                            End If
                                        Case 10
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSOut = "OUT/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSOut = "Outubro " & dTmp.Year
                                            End If
                                        Case 11
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSNov = "NOV/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSNov = "Novembro " & dTmp.Year
                                            End If
                                        Case 12
                                            If sRelat = String.Empty OrElse sRelat.ToUpper = "N" Then
                                                sTitSDez = "DEZ/" & dTmp.Year.ToString.Substring(2, 2)
                                            Else
                                                sTitSDez = "Dezembro " & dTmp.Year
                                            End If
                                    End Select
                                Next
                                ' dtReport copies the first table's columns, and rows from every
                                ' table are imported into it by column name.
                                For i As Integer = 0 To dsAux.Tables(0).Columns.Count - 1
                                    With dsAux.Tables(0).Columns(i)
                                        dtReport.Columns.Add(.ColumnName, .DataType)
                                    End With
                                Next
                                For i As Integer = 0 To dsAux.Tables.Count - 1
                                    For j As Integer = 0 To dsAux.Tables(i).Rows.Count - 1
                                        ' A product and store pair already in dtReport is skipped,
                                        ' so the first table that contains the pair provides its
                                        ' row.
                                        arrayDia = dtReport.Select("COD_PRODUTO = '" & dsAux.Tables(i).Rows(j)("COD_PRODUTO") &
                                                                                    "' AND COD_LOJA = '" & dsAux.Tables(i).Rows(j)("COD_LOJA") & "'")
                                        If arrayDia Is Nothing OrElse arrayDia.Count = 0 Then
                                            With dsAux.Tables(i).Rows(j)
                                                ' Before import, the twelve month columns of each
                                                ' row are set to the computed titles.
                                                .Item("JANEIRO") = sTitSJan
                                                .Item("FEVERREIRO") = sTitSFev
                                                .Item("MARCO") = sTitSMar
                                                .Item("ABRIL") = sTitSAbr
                                                .Item("MAIO") = sTitSMai
                                                .Item("JUNHO") = sTitSJun
                                                .Item("JULHO") = sTitSJul
                                                .Item("AGOSTO") = sTitSAgo
                                                .Item("SETEMBRO") = sTitSSet
                                                .Item("OUTUBRO") = sTitSOut
                                                .Item("NOVEMBRO") = sTitSNov
                                                .Item("DEZEMBRO") = sTitSDez
                                            End With
                                            dtReport.ImportRow(dsAux.Tables(i).Rows(j))
                                        End If
                                    Next
                                Next


                                Auxiliar.FechaShow(Objaux)
                                oRel._sDtade = sPeriodoDe & " 00:00:00"
                                oRel._sDtaAte = sPeriodoAtual & " 23:59:59"
                                oRel._iRel = 8
                                oRel._dtReport = dtReport
                                dtNow = _oData.DToCT(Now())
                                oRel._sRelat = sRelat
                                oRel.ShowDialog(Me)

                                ' Returning here skips the "no data" message below. Every other
                                ' path that got past both dialogs reaches that message.
                                VendaMensal = True
                                Exit Function
                            End If
                        End If
                    End If
                    MessageBox.Show(Me, "Não Há Dados Para Geração Deste Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch Ex As Exception
            Throw New Exception("Erro VendaMensal" & vbCrLf & Ex.Message)
        Finally
            Auxiliar.FechaShow(Objaux)
        End Try

    End Function

    ''' <summary>
    ''' Enter or F12 runs the report for the grid's current row and then closes the form whether or
    ''' not the report opened. Escape or F9 only closes the form. An exception in either path is
    ''' shown and the form stays open.
    ''' </summary>
    Private Sub FormRelatorio_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim sSql As String = String.Empty
        Try
            Select Case e.KeyValue
                Case Keys.Enter, Keys.F12
                    GerarRelatorio(RelatorioDataGrid.CurrentRow.Index)
                    Sair()
                Case Keys.Escape, Keys.F9
                    Sair()
            End Select
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro FormOperacao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
