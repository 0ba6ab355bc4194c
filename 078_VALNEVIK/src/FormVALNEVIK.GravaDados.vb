' Turns a list of collected records into one SQL batch per record and runs it. For each record it
' builds insert statements for its invoice, sale, items, prescriptions, commissions, payments,
' deliveries, financial titles and cash movement, filling in items and titles with lookups made
' through the shared oComando before the batch runs. Product registration text from CadastraWeb is
' put ahead of each batch so it runs before the inserts that use it. After a sale is sent, its
' number is saved to web.cfg; failures either stop the loop or are logged, and all collected error
' text is written to a log file at the end. GravaEcommerce sets the e-commerce status label from
' any thread.
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.Funcoes
Imports Auxiliares.Dialogos
Imports Conexao
Imports clseCommerce

Imports System.Threading
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports System.ServiceModel

Imports Integracao.Integra
Imports Auxiliares
Imports Conexao.ADOSeven
Imports System.Net.Mail
Imports System.Security
Imports Auxiliares.Auxiliar


Imports clseCommerce.E_COMMERCE
Imports ClassEstrutura

Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

#Region "Gravação"

    ''' <summary>
    ''' Returns True when there is nothing to send or when the thread is aborted; otherwise it holds
    ''' the result of the last batch run, and a batch that reports failure ends the loop with False.
    ''' sVdaErro and sDtaErro return the first sale whose batch threw an exception. oComando is
    ''' reused for every lookup and for the final run, so its CommandText is overwritten many times
    ''' per record.
    ''' </summary>
    Private Function GravaDados(strVda As List(Of Dados), bGrava As Boolean, sWeb As String, ByRef sVdaErro As String, ByRef sDtaErro As String, oComando As GenericCommand) As Boolean
        ' strN holds the statements for the current record only; strErros collects failure text
        ' across all records and is written to the log in Finally.
        Dim strN As New StringBuilder
        Dim strErros As New StringBuilder

        Dim strMsg As String = String.Empty
        Dim strQtd As String = String.Empty
        Dim strCadastro As String = String.Empty
        Dim strPro As String = String.Empty

        Dim sVenda As String = String.Empty
        Dim sCaixa As String = String.Empty
        Dim sDta As String = String.Empty
        Dim sLote As String = String.Empty
        Dim sNota As String
        Dim sDtaNota As String
        Dim sBaixaEstoque As String = String.Empty
        ' iSeq is the offset added to the highest existing title number; it restarts at 1 for each
        ' record so the titles of one record get consecutive numbers.
        Dim iSeq As Integer

        Dim dtQuita As New DataTable
        Dim dtProduto As New DataTable
        Dim oDtTitulo As New DataTable

        Dim strTABELA As New TB_ITENS_MOVIMENTACAO
        Dim strTituloA As New TB_TITULO_FINANCEIRO

        Try
            GravaDados = False
            If strVda IsNot Nothing AndAlso strVda.Count > 0 Then
                For i As Integer = 0 To strVda.Count - 1

                    ' Per-record state is reset here; sVenda in particular must be empty for
                    ' records without a sale, because the quitação branch below only runs then.
                    strN.Clear()
                    strCadastro = String.Empty
                    sVenda = String.Empty
                    sCaixa = String.Empty
                    iSeq = 1
                    strPro = String.Empty

                    GravaInfo("Enviando " & (i + 1), False)

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    '' GRAVA NOTA
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    With strVda(i)

                        ' An invoice is written only when it has a number and at least one item,
                        ' whether or not the record also has a sale.
                        If .strNota.sNRO_NOTA IsNot Nothing AndAlso .strNota.sNRO_NOTA <> String.Empty AndAlso .strItensNota.Count > 0 Then

                            GravaInfo("Gravando Nota: " & .strNota.sNRO_NOTA, False)

                            strN.AppendLine(ClassCommand.InsertNota(.strNota))

                            For n = 0 To .strItensNota.Count - 1
                                strN.AppendLine(ClassCommand.InsertItensNota(.strItensNota(n)))
                            Next

                        End If

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        '' GRAVA VENDA
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                        If .strVenda.sNRO_VENDA IsNot Nothing AndAlso .strItens IsNot Nothing AndAlso .strItens.Count > 0 Then

                            ' The sale block runs only when the sale has a number and at least one
                            ' item; sVenda, sCaixa and sDta are kept for the web.cfg update and
                            ' for error messages after the batch runs.
                            sVenda = .strVenda.sNRO_VENDA
                            sCaixa = .strVenda.sCOD_CAIXA
                            sDta = .strVenda.sDTA_HRA_VENDA

                            GravaInfo("Gravando Venda: " & sVenda, False)

                            ' The Brinde statement is added only when sWeb is exactly "S"; unlike
                            ' the item calls below, sWeb is not uppercased here, so "s" skips it.
                            If .strBrinde.sCod_Cliente IsNot Nothing AndAlso .strBrinde.sCod_Cliente <> String.Empty AndAlso sWeb = "S" Then
                                strN.AppendLine(ClassCommand.Brinde(.strBrinde, .strVenda.sNRO_VENDA, .strVenda.sDTA_HRA_VENDA, .strVenda.sCOD_LOJA, .strVenda.sSTS_VENDA))
                            End If

                            ' When the record has no invoice number, the sale is inserted with an
                            ' empty invoice number and date.
                            If .strNota.sNRO_NOTA IsNot Nothing AndAlso .strNota.sNRO_NOTA <> String.Empty Then
                                sNota = .strNota.sNRO_NOTA
                                sDtaNota = .strNota.sDTA_HRA_NOTA
                            Else
                                sNota = String.Empty
                                sDtaNota = String.Empty
                            End If

                            strN.AppendLine(ClassCommand.InsertVenda(.strVenda, sNota, sDtaNota))

                            If .strDados IsNot Nothing Then
                                For d As Integer = 0 To .strDados.Count - 1
                                    strN.AppendLine(ClassCommand.InsertDadosVendas(.strDados(d)))
                                Next
                            End If

                            If .strItens IsNot Nothing Then
                                For it As Integer = 0 To .strItens.Count - 1

                                    sLote = String.Empty
                                    ' CadastraWeb output is collected for all items and later
                                    ' placed before strN in the batch, so anything it registers
                                    ' exists before the item rows that refer to it.
                                    strCadastro &= CadastraWeb(sWeb.ToUpper, .strItens(it).sDSC_PRODUTO, .strItens(it).sCOD_PRODUTO, .strItens(it).dQTD_ESTOQUE, .strItens(it).dVLR_PMU, .strItens(it).dVLR_ITEM, .strItens(it).dVLR_COMPRA, .strItens(it).dQTD_EMBALAGEM)

                                    ''Verifica se tem Lote (IXROVEL) ou Serie (UP)
                                    ''Só da UP
                                    If Not _f6Selected Then
                                        ' MontaLote is skipped when _f6Selected is set; sLote is
                                        ' reset above for each item so no lot from an earlier item
                                        ' reaches InsertItensMov.
                                        MontaLote(.strItens(it).sSTS_ITEM_MOVIMENTACAO, .strItens(it).sCOD_LOJA, .strItens(it).sCOD_PRODUTO, .strItens(it).dQTD_PEDIDO, .strItens(it).sNRO_MOVIMENTACAO, .strItens(it).sDTA_MOVIMENTACAO, .strItens(it).iIDE_SEQFIS, sWeb.ToUpper, .strItens(it).sNRO_LOTE, sLote, .strItens(it).sDTA_VENCIMENTO, .strItens(it).sDTA_FABRICACAO)
                                    End If

                                    ' strPro is a list of product codes already seen in this
                                    ' record, each followed by ";"; adding a leading ";" makes the
                                    ' search match whole codes only. Example: strPro "123;45;"
                                    ' becomes ";123;45;", so ";45;" is found but ";4;" or ";23;"
                                    ' is not.
                                    If (";" & strPro).IndexOf(";" & .strItens(it).sCOD_PRODUTO & ";") < 0 Then

                                        strPro &= .strItens(it).sCOD_PRODUTO & ";"

                                        dtProduto = New DataTable
                                        oComando.CommandText = ClassCommand.SelecionaProduto(.strItens(it))
                                        strTABELA = strVda(i).strItens(it)

                                        ' On the first occurrence of a product, stock, unit cost
                                        ' and flags come from the database. With VALOR_PMU 12 and
                                        ' QTA_EMBALAGEM 6 the stored unit cost is 2; a zero
                                        ' package quantity keeps the raw value and avoids dividing
                                        ' by zero. If the product is not found, it is marked
                                        ' FLG_PRIMEIRO "S" and FLG_CONTROLE "X", and stock and
                                        ' cost stay as they came in.
                                        If _adoSql.GenericReadSql(dtProduto, oComando, "Produto", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then

                                            strTABELA.dQTD_ESTOQUE = dtProduto.Rows(0).Item("QTA_ESTOQUE")
                                            If Convert.ToDecimal(dtProduto.Rows(0).Item("QTA_EMBALAGEM")) > 0 Then
                                                strTABELA.dVLR_PMU = dtProduto.Rows(0).Item("VALOR_PMU") / dtProduto.Rows(0).Item("QTA_EMBALAGEM")
                                            Else
                                                strTABELA.dVLR_PMU = dtProduto.Rows(0).Item("VALOR_PMU")
                                            End If
                                            strTABELA.sFLG_PRIMEIRO = dtProduto.Rows(0).Item("FLG_PRIMEIRO")
                                            strTABELA.sFLG_CONTROLE = dtProduto.Rows(0).Item("FLG_CONTROLE")
                                        Else
                                            strTABELA.sFLG_PRIMEIRO = "S"
                                            strTABELA.sFLG_CONTROLE = "X"
                                        End If

                                        ' Writing strTABELA back into the list lets later repeats
                                        ' of the same product read the updated stock and flags,
                                        ' and InsertItensMov reads this entry.
                                        strVda(i).strItens(it) = strTABELA

                                    Else

                                        ' For a repeated product, stock is taken from the last
                                        ' earlier line with the same code, so each line sees what
                                        ' remains after the earlier ones. Example: a first line
                                        ' with stock 10 ordering 3 gives the second line stock 7;
                                        ' if that line orders 2, a third line gets 5.
                                        strTABELA = strVda(i).strItens(it)

                                        For x As Integer = 0 To it - 1
                                            If .strItens(it).sCOD_PRODUTO = .strItens(x).sCOD_PRODUTO Then
                                                ' For a kit, when the company's FLG_KIT is "N", the
                                                ' earlier line's order is not subtracted, so the
                                                ' repeat gets the same stock as that line.
                                                If strTABELA.sFLG_KIT = "S" AndAlso                                                             '' SE FOR KIT
                                                    Auxiliares.Publicas.drEmpresa("FLG_KIT").ToString = "N" Then                                ''PARAMETRO FALSO PARA BAIXA DE KITS.
                                                    strTABELA.dQTD_ESTOQUE = .strItens(x).dQTD_ESTOQUE
                                                Else                                                                                                ''SE NÃO FOR KIT OU PARAMETRO VERDADE PARA BAIXA DE KITS
                                                    strTABELA.dQTD_ESTOQUE = .strItens(x).dQTD_ESTOQUE - .strItens(x).dQTD_PEDIDO
                                                End If
                                                strTABELA.sFLG_PRIMEIRO = "N"
                                                strTABELA.sFLG_CONTROLE = .strItens(x).sFLG_CONTROLE
                                            End If
                                        Next

                                        strVda(i).strItens(it) = strTABELA

                                    End If

                                    ' The "NAO BAIXA ESTOQUE" setting is read from VALNEVIK.INI in
                                    ' the current directory for every item, starting from "N", and
                                    ' uppercased. It is forced back to "N" when the first eight
                                    ' characters of the sale date equal the company's
                                    ' DTA_FATURAMENTO converted by DToS. InsertItensMov then
                                    ' receives True only when the value is "S".
                                    sBaixaEstoque = "N"
                                    Publicas.objINI.VarIni("VENDA", "NAO BAIXA ESTOQUE", sBaixaEstoque, $"{CurDir()}\VALNEVIK.INI", "RW")
                                    sBaixaEstoque = sBaixaEstoque.ToUpper
                                    If .strVenda.sDTA_HRA_VENDA.Substring(0, 8) = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) Then            ''REQ.7705
                                        sBaixaEstoque = "N"
                                    End If
                                    ''FIM REQ estoque na mesma data.

                                    strN.AppendLine(ClassCommand.InsertItensMov(.strItens(it), .strVenda.sCOD_CAIXA, sLote, _f6Selected, sWeb.ToUpper = "S", sBaixaEstoque = "S"))
                                Next
                            End If

                            ' Controlled items are written only when both the MS code and the
                            ' prescription date are filled; prescription items below only need the
                            ' date.
                            If .strItensControl IsNot Nothing Then
                                For c As Integer = 0 To .strItensControl.Count - 1
                                    If .strItensControl(c).sCOD_MS IsNot Nothing AndAlso .strItensControl(c).sCOD_MS <> String.Empty AndAlso
                                       .strItensControl(c).sDTA_RECEITA IsNot Nothing AndAlso .strItensControl(c).sDTA_RECEITA <> String.Empty Then
                                        strN.AppendLine(ClassCommand.InsertItensControlado(.strItensControl(c)))
                                    End If
                                Next
                            End If

                            If .strItensReceita IsNot Nothing Then
                                For R As Integer = 0 To .strItensReceita.Count - 1
                                    If .strItensReceita(R).sDTA_RECEITA IsNot Nothing AndAlso .strItensReceita(R).sDTA_RECEITA <> String.Empty Then
                                        strN.AppendLine(ClassCommand.InsertItensReceita(.strItensReceita(R)))
                                    End If
                                Next
                            End If

                            If .strComissao IsNot Nothing Then
                                For C As Integer = 0 To .strComissao.Count - 1
                                    strN.AppendLine(ClassCommand.InsertItensComissao(.strComissao(C)))
                                Next
                            End If

                            If .strPag.Count > 0 Then
                                For P As Integer = 0 To .strPag.Count - 1
                                    strN.AppendLine(ClassCommand.InsertPagamento(.strPag(P)))
                                Next
                            End If

                            If .strEntrega.Count > 0 Then
                                For E As Integer = 0 To .strEntrega.Count - 1
                                    strN.AppendLine(ClassCommand.InsertEntregas(.strEntrega(E)))
                                Next
                            End If

                        End If

                        If .strTitulo IsNot Nothing Then
                            For j As Integer = 0 To .strTitulo.Count - 1
                                ' A paid ("Q") title whose flag is not "F" is handled as a
                                ' standalone quitação only when the record had no sale; a paid
                                ' non-"F" title that belongs to a sale falls through to the
                                ' service checks below.
                                If .strTitulo(j).sSTS_TITULO_FINANCEIRO = "Q" AndAlso
                                        .strTitulo(j).sFLG_TITULO_FINANCEIRO.ToString <> "F" AndAlso
                                        sVenda = String.Empty Then

                                    GravaInfo("Gravando Quitação: " & .strTitulo(j).sNRO_TITULO_FINANCEIRO, False)

                                    strN.AppendLine(ClassCommand.Quitacao(.strTitulo(j)))
                                    ' After the quitação is queued, the title is looked up. If it
                                    ' has no DTA_TITULO_FINANCEIRO, only a message is logged.
                                    ' Otherwise VerificaVendaTitulo adds statements built from the
                                    ' title, its payment date and the stored date formatted by
                                    ' DToST.
                                    oComando.CommandText = ClassCommand.SelecionaQuitacao(.strTitulo(j).sNRO_TITULO_FINANCEIRO, .strTitulo(j).sFLG_TITULO_FINANCEIRO, .strTitulo(j).sCOD_RELACIONADO)

                                    If _adoSql.GenericReadSql(dtQuita, oComando, "Quitacao", Nothing, True) AndAlso dtQuita.Rows.Count > 0 Then
                                        If dtQuita.Rows(0).Item("DTA_TITULO_FINANCEIRO") Is DBNull.Value Then
                                            GravaMsg($"Titulo Quitado sem Data de Quitação {.strTitulo(j).sNRO_TITULO_FINANCEIRO} - {.strTitulo(j).sCOD_RELACIONADO}", False, True)
                                        Else
                                            GravaInfo("Verificando Vendas Quitação: " & .strTitulo(j).sNRO_TITULO_FINANCEIRO, False)
                                            strN.AppendLine(VerificaVendaTitulo(oComando.Connection, .strTitulo(j).sNRO_TITULO_FINANCEIRO,
                                                                                .strTitulo(j).sCOD_RELACIONADO,
                                                                                .strTitulo(j).sDTA_PAGAMENTO,
                                                                                _oData.DToST(dtQuita.Rows(0).Item("DTA_TITULO_FINANCEIRO"), False)))
                                        End If
                                    End If
                                ' Paid "F" titles are written through InsertTituloSangria, whether
                                ' or not the record has a sale.
                                ElseIf .strTitulo(j).sSTS_TITULO_FINANCEIRO = "Q" AndAlso
                                             .strTitulo(j).sFLG_TITULO_FINANCEIRO.ToString = "F" Then

                                    GravaInfo("Gravando Titulo: " & .strTitulo(j).sNRO_TITULO_FINANCEIRO, False)

                                    strN.AppendLine(ClassCommand.InsertTituloSangria(.strTitulo(j).sCOD_RELACIONADO,
                                                                                     .strTitulo(j).sCOD_LOJA,
                                                                                     .strTitulo(j).sDTA_TITULO_FINANCEIRO,
                                                                                     .strTitulo(j).sDTA_PAGAMENTO,
                                                                                     .strTitulo(j).iNRO_PARCELA,
                                                                                     .strTitulo(j).iNRO_PARCELA_ATUAL,
                                                                                     .strTitulo(j).sNRO_TITULO_BANCARIO,
                                                                                     .strTitulo(j).sFLG_TITULO_FINANCEIRO,
                                                                                     .strTitulo(j).sSTS_TITULO_FINANCEIRO,
                                                                                     .strTitulo(j).sDTA_VENCIMENTO,
                                                                                     .strTitulo(j).dVLR_TITULO,
                                                                                     .strTitulo(j).dVLR_JUROS,
                                                                                     .strTitulo(j).dVLR_DESCONTO,
                                                                                     .strTitulo(j).sDTA_EMISSAO,
                                                                                     .strTitulo(j).sNRO_DOCUMENTO,
                                                                                     .strTitulo(j).sCOD_PLANO_CONTAS,
                                                                                     .strTitulo(j).sNRO_CGCPF,
                                                                                     .strTitulo(j).sFLG_CTA,
                                                                                     .strTitulo(j).sFLG_SERVICO,
                                                                                     .strTitulo(j).sCOD_CAIXA,
                                                                                     .strTitulo(j).sNRO_TITULO_FINANCEIRO))
                                ' "RE" titles add both a title-to-sale link, taken from strTitVda
                                ' at the same index, and the title itself, without renumbering.
                                ElseIf .strTitulo(j).sFLG_SERVICO = "RE" Then

                                    GravaInfo("Gravando Crediario: " & .strTitVda(j).sNRO_VENDA, False)

                                    strN.AppendLine(ClassCommand.InsertTituloVenda(.strTitVda(j)))
                                    strN.AppendLine(ClassCommand.InsertTitulo(.strTitulo(j)))
                                Else
                                    ' For card titles ("CA" or "CR", any case) the bank code is
                                    ' resolved first. The lookup is by card description ("A"). If
                                    ' that fails, the current bank code is checked ("B"); if it is
                                    ' known, it is replaced with the "Novo" code from "C" and a
                                    ' Cartao statement is queued. If "B" finds nothing, Cartao is
                                    ' queued with the bank code unchanged. dtProduto serves only
                                    ' as a scratch table here.
                                    If .strTitulo(j).sFLG_SERVICO.ToUpper = "CA" OrElse
                                            .strTitulo(j).sFLG_SERVICO.ToUpper = "CR" Then

                                        GravaInfo("Gravando Cartao: " & .strTitulo(j).sDSC_CARTAO, False)

                                        oComando.CommandText = ClassCommand.SelectCartao(.strTitulo(j).sDSC_CARTAO, "A")

                                        dtProduto = New DataTable

                                        If _adoSql.GenericReadSql(dtProduto, oComando, "Titulo", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                                            Dim strTitulo_temp As New TB_TITULO_FINANCEIRO
                                            strTitulo_temp = .strTitulo(j)
                                            strTitulo_temp.sCOD_BANCO = dtProduto.Rows(0).Item("COD_BANCO")
                                            .strTitulo(j) = strTitulo_temp
                                        Else
                                            oComando.CommandText = ClassCommand.SelectCartao(.strTitulo(j).sCOD_BANCO, "B") ''pgto manual
                                            dtProduto = New DataTable
                                            If _adoSql.GenericReadSql(dtProduto, oComando, "Titulo", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                                                oComando.CommandText = ClassCommand.SelectCartao(.strTitulo(j).sCOD_BANCO, "C") ''encontra o novo cod do banco
                                                dtProduto = New DataTable
                                                If _adoSql.GenericReadSql(dtProduto, oComando, "Titulo", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                                                    Dim strTitulo_temp As New TB_TITULO_FINANCEIRO
                                                    strTitulo_temp = .strTitulo(j)
                                                    strTitulo_temp.sCOD_BANCO = dtProduto.Rows(0).Item("Novo")
                                                    .strTitulo(j) = strTitulo_temp
                                                    strN.AppendLine(ClassCommand.Cartao(.strTitulo(j).sDSC_CARTAO, .strTitulo(j).sCOD_BANCO, .strTitulo(j).sNRO_CGCPF_CARTAO.ToString))
                                                End If
                                            Else
                                                strN.AppendLine(ClassCommand.Cartao(.strTitulo(j).sDSC_CARTAO, .strTitulo(j).sCOD_BANCO, .strTitulo(j).sNRO_CGCPF_CARTAO.ToString))
                                            End If
                                        End If
                                    End If

                                    GravaInfo("Verificando Número de Titulo. ", False)

                                    ' Titles that reach this point are renumbered as the highest
                                    ' number from PegaTitulo plus iSeq. The batch runs only after
                                    ' the loop, so the database returns the same highest number
                                    ' for every title of the record, and iSeq keeps them apart.
                                    ' Example: a highest number of 500 gives 501, then 502.
                                    oComando.CommandText = ClassCommand.PegaTitulo(.strTitulo(j).sCOD_LOJA, .strTitulo(j).sCOD_RELACIONADO)
                                    oDtTitulo = New DataTable

                                    If _adoSql.GenericReadSql(oDtTitulo, oComando, "Titulo", Nothing, True) AndAlso oDtTitulo.Rows.Count > 0 Then
                                        Dim strTitulo_temp As New TB_TITULO_FINANCEIRO
                                        strTitulo_temp = .strTitulo(j)
                                        strTitulo_temp.sNRO_TITULO_FINANCEIRO = Convert.ToInt64(oDtTitulo.Rows(0).Item("NRO_TITULO_FINANCEIRO")) + iSeq
                                        .strTitulo(j) = strTitulo_temp
                                        iSeq += 1
                                        strN.AppendLine(ClassCommand.InsertTitulo(.strTitulo(j)))
                                    Else
                                        ' If no number can be obtained, the title is left out and
                                        ' a message is logged; the rest of the batch still runs.
                                        GravaMsg($"Não Foi Possível Obter Número de Título.{vbCrLf}Venda: {sVenda} Data: {sDta}", False, True)
                                    End If
                                End If
                            Next
                        End If

                        ' Cash movements described as FECHAMENTO or ABERTURA (trimmed, any case)
                        ' are not inserted.
                        If .strMovCx.sNRO_MOVCAIXA IsNot Nothing AndAlso
                            .strMovCx.sDSC_MOVCAIXA.Trim.ToUpper <> "FECHAMENTO" AndAlso
                            .strMovCx.sDSC_MOVCAIXA.Trim.ToUpper <> "ABERTURA" Then
                            strN.AppendLine(ClassCommand.InsertMovCaixa(.strMovCx))
                        End If

                        Try
                            GravaInfo("Gravando. ", False)

                            ' The whole record goes to the database in one GenericExecSqlNonQuery
                            ' call: registrations first, then the statements in the order they
                            ' were added above.
                            oComando.CommandText = strCadastro & vbCrLf & strN.ToString
                            If oComando.CommandText <> String.Empty Then
                                GravaDados = _adoSql.GenericExecSqlNonQuery(oComando, False, False, True, True)
                            End If

                            If GravaDados Then
                                ' Only sale records update web.cfg, and only when bGrava is set;
                                ' the date keys store the first eight characters of the sale date.
                                ' Without _f6Selected, the number is stored under a key built from
                                ' the caixa code, so each caixa keeps its own last sent sale.
                                If sVenda <> String.Empty Then

                                    If bGrava Then
                                        '' ALTERAÇÃO EM 04-01-2016, ESTAVA GRAVANDO A HORA E NÃO ERA PARA GRAVAR HORA.

                                        If Not _f6Selected Then
                                            objINI.VarIni("VDA", sCaixa & "Nro", sVenda, $"{CurDir()}\web.cfg", "W")
                                            objINI.VarIni("VDA", "Data", sDta.Substring(0, 8), $"{CurDir()}\web.cfg", "W")
                                            objINI.VarIni("VDA", "Anterior", sDta.Substring(0, 8), $"{CurDir()}\web.cfg", "W")
                                        Else
                                            objINI.VarIni("F6", "Nro", sVenda, $"{CurDir()}\web.cfg", "R")
                                            objINI.VarIni("F6", "Stop", sDta.Substring(0, 8), $"{CurDir()}\web.cfg", "R")
                                        End If

                                    End If

                                End If
                            Else
                                ' A batch that reports failure is logged with its full text and
                                ' stops the remaining records. An exception, by contrast, is
                                ' caught below, and the loop moves on to the next record.
                                If oComando.CommandText <> String.Empty Then
                                    strErros.AppendLine($"Não Executou: {vbCrLf}{oComando.CommandText}")
                                End If
                                Exit For
                            End If

                        Catch ex As Exception
                            ' The message names the sale if there is one, otherwise the cash
                            ' movement, otherwise the first title.
                            strMsg = $"Não Foi Possivel Gravar Dados.{vbCrLf}"

                            If .strVenda.sNRO_VENDA IsNot Nothing Then
                                strMsg &= $" Venda: {.strVenda.sNRO_VENDA.ToString}{vbCrLf} Data: {.strVenda.sDTA_HRA_VENDA.ToString}"
                                ' Only the first failing sale is stored in sVdaErro and sDtaErro,
                                ' and only when _f6Selected is not set, so the caller receives the
                                ' earliest failure of the run.
                                If Not _f6Selected AndAlso sVdaErro = String.Empty Then
                                    sVdaErro = .strVenda.sNRO_VENDA
                                    sDtaErro = .strVenda.sDTA_HRA_VENDA
                                End If
                            ElseIf .strMovCx.sNRO_MOVCAIXA IsNot Nothing Then
                                strMsg &= $" Movimentação: {.strMovCx.sNRO_MOVCAIXA.ToString}{vbCrLf} Data: {.strMovCx.sDTA_HRA_MOVCAIXA.ToString}"
                            ElseIf .strTitulo IsNot Nothing AndAlso .strTitulo(0).sNRO_TITULO_FINANCEIRO IsNot Nothing Then
                                strMsg &= $" Quitação: {.strTitulo(0).sNRO_TITULO_FINANCEIRO.ToString}{vbCrLf}"
                            End If

                            strMsg &= $"{ex.Message}{vbCrLf}"

                            GravaMsg(strMsg, False, True)

                            strErros.AppendLine($"{strMsg}{vbCrLf}{oComando.CommandText}")

                        End Try

                    End With

                Next

            Else
                ' An empty or missing list counts as success.
                GravaMsg("Não Existe Informação Para Enviar.", False, False)
                Return True
            End If


        Catch exT As ThreadAbortException

            ' A thread abort is reported as success, so the caller does not treat it as a failed
            ' send.
            GravaDados = True

        Catch ex As Exception
            ' Any other error adds the pending command text to the error log and is rethrown with
            ' a prefix; Finally still writes the log before the exception leaves the method.
            If oComando.CommandText <> String.Empty Then
                strErros.AppendLine(oComando.CommandText)
            End If
            Throw New Exception("Erro GravaDados " & vbCrLf & ex.Message)

        Finally
            ' The log is written only when at least one failure was recorded. Configuracao
            ' receives the default path VALNEVIK.LOG in the current directory together with the
            ' store code, and the log goes to whatever path sErro then holds.
            If strErros.ToString <> String.Empty Then
                Dim sErro = $"{CurDir()}\VALNEVIK.LOG"
                Configuracao(Me, "Erro", "Arquivo", sErro, 7, String.Empty, Almevik.ProPublicas.sCodLoja, 1, "RW")

                ' The old file is deleted before writing, so the log holds only this run's errors.
                If File.Exists(sErro) Then
                    File.Delete(sErro)
                End If

                Using Tw As New StreamWriter(New FileStream(sErro, FileMode.OpenOrCreate), Encoding.Default)
                    Tw.WriteLine(strErros.ToString)
                    Tw.Dispose()
                    Tw.Close()
                End Using
            End If

        End Try

    End Function

    ''' <summary>
    ''' Sets the e-commerce label text. When called from a worker thread, it re-invokes itself on
    ''' the UI thread through the _Info delegate, because controls may only be changed on the thread
    ''' that created them.
    ''' </summary>
    Private Sub GravaEcommerce(sTexto As String, bClear As Boolean)

        Try
            If InvokeRequired Then
                Dim d As New _Info(AddressOf GravaEcommerce)
                Invoke(d, sTexto, bClear)
            Else
                ' Clearing first has no lasting effect, because the text is replaced right after.
                If bClear Then
                    EcommerceLabel.Text = String.Empty
                End If
                EcommerceLabel.Text = sTexto
            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            ' Errors are shown in red in InfoRichTextBox instead of being thrown; a thread abort
            ' is ignored.
            sTexto = $"Grava{vbCrLf}{ex.Message}"
            InfoRichTextBox.SelectionColor = Color.Red
            InfoRichTextBox.Text &= vbCrLf & sTexto
            InfoRichTextBox.Refresh()
        End Try

    End Sub

#End Region

End Class
