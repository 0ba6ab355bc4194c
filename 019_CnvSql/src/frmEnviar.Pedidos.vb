' Copies orders and their item lines, read from DBF tables, into SQL Server, sending one order per
' batch. Pedidos loads the order headers for the entered date and then their items. For each
' header it fills a ClassCommand.Pedido and appends, into one StringBuilder, the header insert, an
' optional invoice update and one insert per item, then runs the batch through the form's command
' and adapter. The builder is emptied after every attempt so that orders never share a batch, and
' lost connections or timeouts reconnect and redo the same order. InserirItem and TextoSql work
' apart from that loop and build a guarded insert for a stock-movement item, with quotes doubled.
Imports System.Data.DataTableExtensions
Imports CnvSql.ClassCommand
Imports CnvSql.ClassDbf
Imports System.Text
Imports System.Data
Imports Conexao
Imports System.Data.SqlClient

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose itself even when disposing the designer
        ' components throws.
        Try
            ' The designer components are released only on an explicit Dispose call, where
            ' disposing is True, and only if the designer created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Função de inserir itens aos pedidos
    Shared Function InserirItem(ByVal strItem As TB_ITENS_MOVIMENTACAO)
        ' Builds but does not run one T-SQL block of the form IF NOT EXISTS (...) BEGIN INSERT ...
        ' END. It adds the item only when no row already has the same store, product, movement
        ' flag, movement number, movement date and IDE_SEQFIS, so sending the same item twice
        ' leaves a single row. The result is a String returned through the untyped function name.
        Try

            ' Null text fields are set to empty strings on the passed item itself. Each quoted
            ' column then gets '' and the item's own fields stay non-null for later use. TextoSql
            ' alone would only cover the SQL text.
            If (strItem.sCOD_ADMINISTRADOR Is Nothing) Then strItem.sCOD_ADMINISTRADOR = String.Empty
            If (strItem.sCOD_COFINS Is Nothing) Then strItem.sCOD_COFINS = String.Empty
            If (strItem.sCOD_LOJA Is Nothing) Then strItem.sCOD_LOJA = String.Empty
            If (strItem.sCOD_MVA Is Nothing) Then strItem.sCOD_MVA = String.Empty
            If (strItem.sCOD_OCORRENCIA_ESTOQUE Is Nothing) Then strItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty
            If (strItem.sCOD_ORIGEM Is Nothing) Then strItem.sCOD_ORIGEM = String.Empty
            If (strItem.sCOD_PIS Is Nothing) Then strItem.sCOD_PIS = String.Empty
            If (strItem.sCOD_PRODUTO Is Nothing) Then strItem.sCOD_PRODUTO = String.Empty
            If (strItem.sCOD_SITUACAO Is Nothing) Then strItem.sCOD_SITUACAO = String.Empty
            If (strItem.sCOD_TRIBUTACAO Is Nothing) Then strItem.sCOD_TRIBUTACAO = String.Empty
            If (strItem.sCOD_UNIDADE Is Nothing) Then strItem.sCOD_UNIDADE = String.Empty
            If (strItem.sCOD_VENDEDOR Is Nothing) Then strItem.sCOD_VENDEDOR = String.Empty
            If (strItem.sDSC_CLASSIFICACAO Is Nothing) Then strItem.sDSC_CLASSIFICACAO = String.Empty
            If (strItem.sDSC_OPERACAO Is Nothing) Then strItem.sDSC_OPERACAO = String.Empty
            If (strItem.sDSC_PRODUTO Is Nothing) Then strItem.sDSC_PRODUTO = String.Empty
            If (strItem.sDTA_DURACAO Is Nothing) Then strItem.sDTA_DURACAO = String.Empty
            If (strItem.sDTA_MOVIMENTACAO Is Nothing) Then strItem.sDTA_MOVIMENTACAO = String.Empty
            If (strItem.sDTA_ULT_ALTERACAO Is Nothing) Then strItem.sDTA_ULT_ALTERACAO = String.Empty
            If (strItem.sFLG_CGCPF Is Nothing) Then strItem.sFLG_CGCPF = String.Empty
            If (strItem.sFLG_COFINS Is Nothing) Then strItem.sFLG_COFINS = String.Empty
            If (strItem.sFLG_CONTROLE Is Nothing) Then strItem.sFLG_CONTROLE = String.Empty
            If (strItem.sFLG_MOVIMENTACAO Is Nothing) Then strItem.sFLG_MOVIMENTACAO = String.Empty
            If (strItem.sFLG_OPERACAO Is Nothing) Then strItem.sFLG_OPERACAO = String.Empty
            If (strItem.sFLG_PIS Is Nothing) Then strItem.sFLG_PIS = String.Empty
            If (strItem.sFLG_PREMIO Is Nothing) Then strItem.sFLG_PREMIO = String.Empty
            If (strItem.sFLG_PRIMEIRO Is Nothing) Then strItem.sFLG_PRIMEIRO = String.Empty
            If (strItem.sIDE_MAQUINA Is Nothing) Then strItem.sIDE_MAQUINA = String.Empty
            If (strItem.sNRO_CFOP Is Nothing) Then strItem.sNRO_CFOP = String.Empty
            If (strItem.sNRO_CGCPF Is Nothing) Then strItem.sNRO_CGCPF = String.Empty
            If (strItem.sNRO_CRM Is Nothing) Then strItem.sNRO_CRM = String.Empty
            If (strItem.sNRO_LOTE Is Nothing) Then strItem.sNRO_LOTE = String.Empty
            If (strItem.sNRO_MOVIMENTACAO Is Nothing) Then strItem.sNRO_MOVIMENTACAO = String.Empty
            If (strItem.sSTS_ITEM_MOVIMENTACAO Is Nothing) Then strItem.sSTS_ITEM_MOVIMENTACAO = String.Empty
            ' The kit flag is the one field given a default other than empty: an item without it
            ' is stored as "N".
            If (strItem.sFLG_KIT Is Nothing) Then strItem.sFLG_KIT = "N"

            ' The curve, promotion, product-line and address fields get the same null-to-empty
            ' treatment as the fields above.
            If (strItem.sCURVA_ABCQ Is Nothing) Then strItem.sCURVA_ABCQ = String.Empty
            If (strItem.sCURVA_ABCV Is Nothing) Then strItem.sCURVA_ABCV = String.Empty
            If (strItem.sCURVA_RANKQ Is Nothing) Then strItem.sCURVA_RANKQ = String.Empty
            If (strItem.sCURVA_RANKV Is Nothing) Then strItem.sCURVA_RANKV = String.Empty
            If (strItem.sCOD_PROMOCAO Is Nothing) Then strItem.sCOD_PROMOCAO = String.Empty
            If (strItem.sCOD_LINHA_PRODUTO Is Nothing) Then strItem.sCOD_LINHA_PRODUTO = String.Empty
            If (strItem.sCOD_ENDERECO Is Nothing) Then strItem.sCOD_ENDERECO = String.Empty

            'Código de inserção do item ao banco
            InserirItem = "IF NOT EXISTS (SELECT COD_PRODUTO FROM " & "TB_ITENS_MOVIMENTACAO " & _
                            " WHERE " & " COD_LOJA = '" & TextoSql(strItem.sCOD_LOJA) & "' AND " &
                            " COD_PRODUTO = '" & TextoSql(strItem.sCOD_PRODUTO) & "' AND " & " FLG_MOVIMENTACAO = '" & TextoSql(strItem.sFLG_MOVIMENTACAO) & "' AND " &
                            " NRO_MOVIMENTACAO = '" & TextoSql(strItem.sNRO_MOVIMENTACAO) & "' AND " & " DTA_MOVIMENTACAO = '" & TextoSql(strItem.sDTA_MOVIMENTACAO) & "' AND " &
                            " IDE_SEQFIS = " & strItem.iIDE_SEQFIS & ") " & vbCrLf &
                            " BEGIN " & vbCrLf

            ' The column list and the VALUES list are matched by position. A column added, removed
            ' or moved here must change at the same place in the values below, or data lands in
            ' the wrong column or the insert fails. Decimals are formatted with the current
            ' culture, and the comma is swapped for the dot SQL expects: 12,5 becomes 12.5. Under
            ' a dot culture the Replace changes nothing.
            InserirItem &= "INSERT INTO " & "TB_ITENS_MOVIMENTACAO" & "( " & vbCrLf &
                    " COD_LOJA, " & vbCrLf &
                    " COD_PRODUTO, " & vbCrLf &
                    " NRO_MOVIMENTACAO, " & vbCrLf &
                    " FLG_MOVIMENTACAO, " & vbCrLf &
                    " DTA_MOVIMENTACAO, " & vbCrLf &
                    " IDE_SEQFIS, " & vbCrLf &
                    " DSC_PRODUTO, " & vbCrLf &
                    " PER_DESC_1, " & vbCrLf &
                    " PER_DESC_2, " & vbCrLf &
                    " PER_DESC_3, " & vbCrLf &
                    " VLR_DESC_1, " & vbCrLf &
                    " VLR_DESC_2, " & vbCrLf &
                    " VLR_DESC_3, " & vbCrLf &
                    " VLR_DESC_CAIXA, " & vbCrLf &
                    " VLR_DESC_TOTAL, " & vbCrLf &
                    " COD_VENDEDOR, " & vbCrLf &
                    " VLR_ITEM, " & vbCrLf &
                    " VLR_LIQUIDO, " & vbCrLf &
                    " VLR_PMU, " & vbCrLf &
                    " QTD_ESTOQUE, " & vbCrLf &
                    " QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                    " NRO_CRM, " & vbCrLf &
                    " COD_OCORRENCIA_ESTOQUE, " & vbCrLf &
                    " FLG_PREMIO, " & vbCrLf &
                    " STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                    " DIA_DURACAO, " & vbCrLf &
                    " DTA_DURACAO, " & vbCrLf &
                    " IDE_MAQUINA, " & vbCrLf &
                    " VLR_COMPRA, " & vbCrLf &
                    " QTD_EMBALAGEM, " & vbCrLf &
                    " DSC_CLASSIFICACAO, " & vbCrLf &
                    " NRO_CFOP, " & vbCrLf &
                    " VLR_IPI, " & vbCrLf &
                    " COD_TRIBUTACAO, " & vbCrLf &
                    " COD_UNIDADE, " & vbCrLf &
                    " COD_SITUACAO, " & vbCrLf &
                    " PER_TRIBUTACAO, " & vbCrLf &
                    " PER_SITUACAO, " & vbCrLf &
                    " VLR_ICMS, " & vbCrLf &
                    " COD_MVA, " & vbCrLf &
                    " VLR_MVA, " & vbCrLf &
                    " NRO_CGCPF, " & vbCrLf &
                    " QTD_ATENDIDO, " & vbCrLf &
                    " QTD_PEDIDO, " & vbCrLf &
                    " QTD_RECEBIDO, " & vbCrLf &
                    " COD_ORIGEM, " & vbCrLf &
                    " FLG_CGCPF, " & vbCrLf &
                    " DSC_OPERACAO, " & vbCrLf &
                    " COD_PIS, " & vbCrLf &
                    " FLG_PIS, " & vbCrLf &
                    " COD_COFINS, " & vbCrLf &
                    " FLG_COFINS, " & vbCrLf &
                    " FLG_OPERACAO, " & vbCrLf &
                    " VLR_BASE, " & vbCrLf &
                    " VLR_SUBSTITUICAO, " & vbCrLf &
                    " FLG_PRIMEIRO, " & vbCrLf &
                    " FLG_CONTROLE, " & vbCrLf &
                    " NRO_LOTE, " & vbCrLf &
                    " DTA_ULT_ALTERACAO, " & vbCrLf &
                    " COD_ADMINISTRADOR, " & vbCrLf &
                    " VLR_TROCA, " & vbCrLf &
                    " FLG_KIT, " &
                    " CURVA_ABCQ , " & vbCrLf &
                    " CURVA_ABCV , " & vbCrLf &
                    " CURVA_RANKQ , " & vbCrLf &
                    " CURVA_RANKV, " & vbCrLf &
                    " COD_PROMOCAO, " & vbCrLf &
                    " COD_LINHA_PRODUTO, " & vbCrLf &
                    " COD_ENDERECO_PRODUTO) " & vbCrLf &
                    " VALUES( " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_LOJA) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_PRODUTO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sNRO_MOVIMENTACAO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sFLG_MOVIMENTACAO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sDTA_MOVIMENTACAO) & "', " & vbCrLf &
                    strItem.iIDE_SEQFIS & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sDSC_PRODUTO) & "', " & vbCrLf &
                    strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_VENDEDOR) & "', " & vbCrLf &
                    strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf
            ' QTD_ESTOQUE receives ordered plus current stock, and QTD_ESTOQUE_ANTERIOR receives
            ' the current stock alone. For example, dQTD_PEDIDO 3 with dQTD_ESTOQUE 10 writes 13
            ' and 10.
            InserirItem &= strItem.dVLR_PMU.ToString.Replace(",", ".") & ", " & vbCrLf &
                    (strItem.dQTD_PEDIDO + strItem.dQTD_ESTOQUE).ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf
            ' Text values pass through TextoSql and are wrapped in single quotes, while integers
            ' such as iDIA_DURACAO go in unquoted. DTA_ULT_ALTERACAO takes the server's GETDATE()
            ' instead of sDTA_ULT_ALTERACAO, and the COD_ENDERECO_PRODUTO column is filled from
            ' sCOD_ENDERECO.
            InserirItem &= " '" & TextoSql(strItem.sNRO_CRM) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_OCORRENCIA_ESTOQUE) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sFLG_PREMIO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sSTS_ITEM_MOVIMENTACAO) & "', " & vbCrLf &
                    strItem.iDIA_DURACAO & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sDTA_DURACAO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sIDE_MAQUINA) & "', " & vbCrLf &
                    strItem.dVLR_COMPRA.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sDSC_CLASSIFICACAO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sNRO_CFOP) & "', " & vbCrLf &
                    strItem.dVLR_IPI.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_TRIBUTACAO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_UNIDADE) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_SITUACAO) & "', " & vbCrLf &
                    strItem.dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dPER_SITUACAO.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_ICMS.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_MVA) & "', " & vbCrLf &
                                strItem.dVLR_MVA.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sNRO_CGCPF) & "', " & vbCrLf &
                    strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dQTD_RECEBIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_ORIGEM) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sFLG_CGCPF) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sDSC_OPERACAO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_PIS) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sFLG_PIS) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_COFINS) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sFLG_COFINS) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sFLG_OPERACAO) & "', " & vbCrLf &
                    strItem.dVLR_BASE.ToString.Replace(",", ".") & ", " & vbCrLf &
                    strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ", " & vbCrLf &
                    "'" & TextoSql(strItem.sFLG_PRIMEIRO) & "' , " & vbCrLf &
                    "'" & TextoSql(strItem.sFLG_CONTROLE) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sNRO_LOTE) & "', " & vbCrLf &
                    " GETDATE(), " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_ADMINISTRADOR) & "', " & vbCrLf &
                    strItem.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " '" & TextoSql(strItem.sFLG_KIT) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCURVA_ABCQ) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCURVA_ABCV) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCURVA_RANKQ) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCURVA_RANKV) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_PROMOCAO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_LINHA_PRODUTO) & "', " & vbCrLf &
                    " '" & TextoSql(strItem.sCOD_ENDERECO) & "') " & vbCrLf

            ' END closes the BEGIN opened after the existence test. Without it the block does not
            ' parse.
            InserirItem &= " END " & vbCrLf
        Catch ex As Exception
            ' The original exception is replaced by a plain Exception whose message carries the
            ' function name. Callers lose the original type and see only its message.
            Throw New Exception("InserirItem - " & vbCrLf & ex.Message)
        End Try
    End Function

    'Texto para literal SQL entre aspas simples
    Private Shared Function TextoSql(ByVal sValor As String) As String
        ' Nothing gives an empty string, so the caller's surrounding quotes produce the empty
        ' literal ''.
        If sValor Is Nothing Then Return String.Empty
        ' Doubling each single quote keeps the value inside its literal. D'AGUA becomes D''AGUA,
        ' which SQL Server stores as D'AGUA.
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Sends the orders for the date typed in DataMaskedTextBox. The flow is: read headers and
    ''' items from DBF, build one script per order, and execute it. Progress goes to MostrarNatela
    ''' and problems go to Mensagem. A failed order is reported and skipped, and the loop goes on
    ''' with the next one.
    ''' </summary>
    Private Sub Pedidos()
        Dim dtPedido As New DataTable 'datatable de pedidos
        Dim dtProdPedido As New DataTable 'datatable de pedidos produto
        Dim drProdPedido() As DataRow 'datarow de pedido e pedido produto
        Dim daFuncoes As New Auxiliares.Data
        ' Holds the script of the current order only. Every branch after execution clears it.
        Dim scriptPedidos As New StringBuilder

        Dim oPedido As New ClassCommand.Pedido
        Dim oProdPedido As New ClassCommand.ProdPedido
        ' Remembers the last emission date announced, so the date message appears only when it
        ' changes.
        Dim dataPed As New String("")

        Try

            ' Resets the progress display to zero before any reading starts.
            MostrarNatela("Pedido", 0, 0)
            ' The masked date text is converted by CToS and passed to BuscaPedido, which returns
            ' the header rows.
            dtPedido = ClassDbf.BuscaPedido(daFuncoes.CToS(DataMaskedTextBox.Text)) 'buscar datatable de pedidos

            ' Items are fetched only when headers exist, and BuscaProdPedido receives the whole
            ' header table.
            If dtPedido.Rows.Count > 0 Then
                dtProdPedido = ClassDbf.BuscaProdPedido(dtPedido) 'buscar datatable de pedidos - produto
            End If

            ' Both tables must have rows. If the header query finds orders but no item lines at
            ' all, nothing is sent.
            If dtPedido.Rows.Count > 0 AndAlso dtProdPedido.Rows.Count > 0 Then 'verifica se datatable de pedidos foi bem sucedida
                For iPed As Integer = 0 To dtPedido.Rows.Count - 1 'caso dt pedido tenha pedidos
                    Dim dpRow As DataRow = dtPedido.Rows(iPed)
                    ' The label shows the zero-based index, while the counter passed to
                    ' MostrarNatela is one-based.
                    MostrarNatela("Verificando Pedido " & iPed, dtPedido.Rows.Count, iPed + 1)
                    ' A message is written once for each run of consecutive rows that share an
                    ' emission date. Rows with a repeated date later on, after a different one,
                    ' are announced again.
                    If dataPed <> dpRow.Item("dt_emis") Then

                        dataPed = dpRow.Item("dt_emis")
                        Mensagem("Pedido " & dataPed, False)

                    End If
                    'caso todos os campos possuam dados, portanto não sejam vazios, inserir script do pedido
                    oPedido = New ClassCommand.Pedido
                    ' Header and items take the store code from Almevik.ProPublicas, not from
                    ' the source rows.
                    oPedido.sCODLOJA = Almevik.ProPublicas.sCodLoja
                    ' Header fields are copied from DBF columns as they come. For the description,
                    ' order number and invoice number, single quotes are removed, not doubled, so
                    ' a stored number can differ from the source if it held a quote.
                    oPedido.sCODRELACIONA = dpRow.Item("cd_for") 'ok
                    oPedido.sCODUSER = dpRow.Item("cd_user") 'ok
                    oPedido.sDSCCABECARIO = dpRow.Item("ds_cab").replace("'", "") 'ok
                    oPedido.IssueDate = dpRow.Item("dt_emis") 'ok
                    oPedido.sDTAENTREGA = dpRow.Item("dt_entpr") 'ok
                    ' Every order is written with the same fixed flags: "G" for the order and "F"
                    ' for the related party.
                    oPedido.sFLAGPEDIDO = "G" 'ok
                    oPedido.sFLAGRELACIONA = "F" 'ok
                    oPedido.sFLAGTAB = dpRow.Item("id_tab") 'ok
                    oPedido.sNROPEDIDO = dpRow.Item("nr_ped").replace("'", "") 'ok
                    oPedido.sSTATUSPEDIDO = dpRow.Item("st_reg") 'ok
                    oPedido.sNRONOTA = dpRow.Item("nr_nota").replace("'", "") 'ok
                    oPedido.sDTAHRAVENCIMENTO = dpRow.Item("dt_venc") 'ok 
                    ' Numeric fields are assigned only when the source text is not blank. A blank
                    ' column leaves the value the new Pedido object already had.
                    If Not dpRow.Item("pc_dsc1").ToString.Trim = String.Empty Then oPedido.dPERDES1 = dpRow.Item("pc_dsc1") 'ok
                    If Not dpRow.Item("pc_dsc2").ToString.Trim = String.Empty Then oPedido.dPERDES2 = dpRow.Item("pc_dsc2") 'ok
                    If Not dpRow.Item("pc_dsc3").ToString.Trim = String.Empty Then oPedido.dPERDES3 = dpRow.Item("pc_dsc3") 'ok
                    If Not dpRow.Item("pc_desf").ToString.Trim = String.Empty Then oPedido.dPERDESF = dpRow.Item("pc_desf") 'ok
                    If Not dpRow.Item("vl_tot").ToString.Trim = String.Empty Then oPedido.GrossValue = dpRow.Item("vl_tot") 'ok
                    If Not dpRow.Item("vl_dsc1").ToString.Trim = String.Empty Then oPedido.dVLRDES1 = dpRow.Item("vl_dsc1") 'ok
                    If Not dpRow.Item("vl_dsc2").ToString.Trim = String.Empty Then oPedido.dVLRDES2 = dpRow.Item("vl_dsc2") 'ok
                    If Not dpRow.Item("vl_dsc3").ToString.Trim = String.Empty Then oPedido.dVLRDES3 = dpRow.Item("vl_dsc3") 'ok
                    If Not dpRow.Item("vl_desf").ToString.Trim = String.Empty Then oPedido.DiscountValueFinal = dpRow.Item("vl_desf") 'ok
                    If Not dpRow.Item("vl_fre").ToString.Trim = String.Empty Then oPedido.dVLRFRETE = dpRow.Item("vl_fre") 'ok
                    ' IPI, retained and substitution values are always written as zero, and
                    ' NetValue is taken from the vl_seg column.
                    oPedido.IpiValue = 0
                    If Not dpRow.Item("vl_seg").ToString.Trim = String.Empty Then oPedido.NetValue = dpRow.Item("vl_seg") 'ok
                    If Not dpRow.Item("vl_out").ToString.Trim = String.Empty Then oPedido.dVLROUTROS = dpRow.Item("vl_out") 'ok
                    If Not dpRow.Item("vl_repa").ToString.Trim = String.Empty Then oPedido.dVLRREPASSE = dpRow.Item("vl_repa") 'ok
                    oPedido.dVLRRETIDO = 0
                    oPedido.dVLRSUBSTITUICAO = 0

                    ' DataTable.Select filter syntax also escapes quotes by doubling them. Here
                    ' the raw nr_ped is matched, not the stripped sNROPEDIDO, so items pair with
                    ' their header even when the number contains a quote.
                    drProdPedido = dtProdPedido.Select("nr_ped = '" & dpRow.Item("nr_ped").ToString.Replace("'", "''") & "'")

                    ' An order with no matching item rows is skipped entirely: no header insert,
                    ' no invoice update, and nothing executed.
                    If drProdPedido.Count > 0 Then
                        ' The header insert is placed first, so it runs before the invoice update
                        ' and the item inserts in the same batch.
                        scriptPedidos.AppendLine(InsertPedido(oPedido)) 'inserir script de pedido no volume de scripts
                        ' The invoice update is added only when the order has a non-blank invoice
                        ' number. It receives the due date, store, order number, emission date and
                        ' supplier code.
                        If Not oPedido.sNRONOTA Is Nothing AndAlso Not oPedido.sNRONOTA = String.Empty Then
                            scriptPedidos.AppendLine(AtualizaNota(oPedido.sNRONOTA, oPedido.sDTAHRAVENCIMENTO,
                                                        Almevik.ProPublicas.sCodLoja, oPedido.sNROPEDIDO,
                                                        oPedido.IssueDate, oPedido.sCODRELACIONA))
                        End If
                        ' Each matching item row becomes one insert appended after the header.
                        For Each prow As DataRow In drProdPedido
                            oProdPedido = New ClassCommand.ProdPedido

                            oProdPedido.sCODLOJA = Almevik.ProPublicas.sCodLoja
                            ' Product description and line and order numbers have quotes stripped,
                            ' like the header fields.
                            oProdPedido.sCODPRODUTO = prow.Item("cd_prd")
                            oProdPedido.sDSCPRODUTO = prow.Item("ds_prd").replace("'", "")
                            ' Every item is written with the fixed CFOP 1102.
                            oProdPedido.CfopNumber = "1102"
                            oProdPedido.sNROLINDT = prow.Item("nr_lindt").replace("'", "")
                            oProdPedido.sNROPEDIDO = prow.Item("nr_ped").replace("'", "")
                            oProdPedido.sSTATUSPEDIDOPRODUTO = prow.Item("st_reg")
                            ' Quantities and values follow the same rule as the header: they are
                            ' set only when the source text is not blank.
                            If Not prow.Item("qt_aten").ToString.Trim = String.Empty Then oProdPedido.dQTAATENDIDA = prow.Item("qt_aten")
                            If Not prow.Item("qt_embc").ToString.Trim = String.Empty Then oProdPedido.dQTAEMBALAGEM = prow.Item("qt_embc")
                            If Not prow.Item("qt_ped").ToString.Trim = String.Empty Then oProdPedido.dQTAPEDIDA = prow.Item("qt_ped")
                            If Not prow.Item("qt_pend").ToString.Trim = String.Empty Then oProdPedido.dQTAPENDENTE = prow.Item("qt_pend")
                            If Not prow.Item("vl_dsc1").ToString.Trim = String.Empty Then oProdPedido.dVLRDES1 = prow.Item("vl_dsc1")
                            If Not prow.Item("vl_dsc2").ToString.Trim = String.Empty Then oProdPedido.dVLRDES2 = prow.Item("vl_dsc2")
                            If Not prow.Item("vl_dsc3").ToString.Trim = String.Empty Then oProdPedido.dVLRDES3 = prow.Item("vl_dsc3")
                            If Not prow.Item("vl_vda").ToString.Trim = String.Empty Then oProdPedido.dVLRVENDA = prow.Item("vl_vda")
                            ' Each item insert is given the header's emission date and supplier
                            ' code, so it ties to the header inserted above.
                            scriptPedidos.AppendLine(InsertPedidoProduto(oProdPedido, oPedido.IssueDate,
                                                                         oPedido.sCODRELACIONA)) 'inserir script de pedido produto no volume de scripts
                        Next
                    End If
                    ' The builder is empty when the order had no items, because it was cleared
                    ' after the previous attempt. In that case nothing is executed.
                    If Not scriptPedidos.ToString = String.Empty Then
                        Try
                            ' The header, invoice update and items go to the server as one command
                            ' text, so they run in a single execution.
                            oComando.CommandText = scriptPedidos.ToString 'puxa a variavel de script do comando
                            ' The adapter reports failure by returning False instead of throwing.
                            ' Exceptions that do escape are sorted by the handlers below.
                            If Not _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True) Then
                                ' A False result logs the order and clears the script. It does
                                ' not retry.
                                Mensagem("Não Foi Possível Adicionar Pedido " & oPedido.sNROPEDIDO & "-" & oPedido.IssueDate, False)
                                scriptPedidos.Clear()
                            Else
                                ' The script is cleared after every attempt, so the next order or
                                ' retry starts from an empty batch.
                                scriptPedidos.Clear()
                            End If
                        Catch ex As SqlException
                            ' SqlException number -1 is taken here as a lost connection.
                            If ex.Number = -1 Then '' Perdeu conexao
                                Mensagem("Não Foi Possível Adicionar Pedido " & oPedido.sNROPEDIDO & "-" & oPedido.IssueDate & vbCrLf & _sMsgQueda, False)
                                ' Lowering the loop index makes Next return to the same order, so
                                ' after a lost connection and a reconnect the order is rebuilt and
                                ' sent again. A failed reconnect ends the run.
                                scriptPedidos.Clear()
                                If Not Conectar("Pedido") Then
                                    Exit Sub
                                End If
                                iPed -= 1
                            ElseIf ex.Number = 0 OrElse ex.Number = -2 Then 'estourou timeout
                                ' Numbers 0 and -2 are treated as a timeout. The script is cleared
                                ' and the form reconnects; on success the same order is rebuilt
                                ' and retried, otherwise the run ends. No message is shown for
                                ' this case.
                                scriptPedidos.Clear()
                                If Not Conectar("Pedido") Then
                                    Exit Sub
                                Else
                                    iPed -= 1
                                End If
                            ElseIf ex.Number = 2627 Then
                                ' SQL Server error 2627 is a primary key or unique constraint
                                ' violation. The order is dropped without a message, as one
                                ' already present on the server.
                                scriptPedidos.Clear()
                            Else
                                ' Any other SQL error is reported with its message, and the loop
                                ' moves on to the next order without retrying.
                                Mensagem("Não Foi Possível Adicionar Pedido " & oPedido.sNROPEDIDO & "-" & oPedido.IssueDate & vbCrLf & ex.Message, False)
                                scriptPedidos.Clear()
                            End If
                        Catch ex As Exception
                            ' A failure that is not a SqlException is reported the same way, and
                            ' the next order is processed.
                            Mensagem("Não Foi Possível Adicionar Pedido " & oPedido.sNROPEDIDO & "-" & oPedido.IssueDate & vbCrLf & ex.Message, False)
                            scriptPedidos.Clear()
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            ' Errors outside the per-order block stop the remaining orders with one message. This
            ' covers reading the DBF tables and filling a Pedido or ProdPedido, for example from a
            ' column value that cannot be converted.
            Mensagem("Não Foi Possível Adicionar Pedido " & ex.Message, False)
        End Try
    End Sub
End Class
