' Builds SQL Server INSERT statement text for three tables (TB_ITENS_COMISSAO, TB_DADOS_VENDAS and
' TB_ITENS_MOVIMENTACAO) from the fields of a record structure, and returns it to the caller to
' execute. Each Shared method first normalizes the record's string fields, then splices them into
' one literal statement by concatenation. Text values go through EscaparTexto and are wrapped in
' single quotes, while numbers are written unquoted. No state is kept between calls, so the
' methods can be called in any order. Any exception is rethrown with the method's name prefixed to
' the message.
Imports CnvSql.ClassEstrutura

Partial Public Class ClassCommand

#Region " InserirComissao "
    ''' <summary>
    ''' Returns the INSERT text for one commission item; with no declared return type the value
    ''' comes back as Object, though it is always a String. Every string field of strComissao is
    ''' overwritten with its ready-to-splice SQL form before the statement is built, so the returned
    ''' text reads those rewritten fields and not the raw input.
    ''' </summary>
    Public Shared Function InserirComissao(ByVal strComissao As TB_ITENS_COMISSAO)
        Try
            ' Rule for every text column here: Nothing or "" becomes the bare keyword NULL, and
            ' any other value becomes a quoted literal. For example, a store code of "01" becomes
            ' '01', while an empty product code becomes NULL with no quotes, so the column is
            ' stored as SQL NULL rather than an empty string.
            If strComissao.sCOD_LOJA Is Nothing OrElse strComissao.sCOD_LOJA = String.Empty Then
                strComissao.sCOD_LOJA = "NULL"
            Else
                strComissao.sCOD_LOJA = "'" & EscaparTexto(strComissao.sCOD_LOJA) & "'"
            End If
            If strComissao.sCOD_PRODUTO Is Nothing OrElse strComissao.sCOD_PRODUTO = String.Empty Then
                strComissao.sCOD_PRODUTO = "NULL"
            Else
                strComissao.sCOD_PRODUTO = "'" & EscaparTexto(strComissao.sCOD_PRODUTO) & "'"
            End If
            If strComissao.sCOD_RESPONSAVEL Is Nothing OrElse strComissao.sCOD_RESPONSAVEL = String.Empty Then
                strComissao.sCOD_RESPONSAVEL = "NULL"
            Else
                strComissao.sCOD_RESPONSAVEL = "'" & EscaparTexto(strComissao.sCOD_RESPONSAVEL) & "'"
            End If
            If strComissao.sDSC_FORMA_PAGTO Is Nothing OrElse strComissao.sDSC_FORMA_PAGTO = String.Empty Then
                strComissao.sDSC_FORMA_PAGTO = "NULL"
            Else
                strComissao.sDSC_FORMA_PAGTO = "'" & EscaparTexto(strComissao.sDSC_FORMA_PAGTO) & "'"
            End If
            If strComissao.sDTA_MOVIMENTACAO Is Nothing OrElse strComissao.sDTA_MOVIMENTACAO = String.Empty Then
                strComissao.sDTA_MOVIMENTACAO = "NULL"
            Else
                strComissao.sDTA_MOVIMENTACAO = "'" & EscaparTexto(strComissao.sDTA_MOVIMENTACAO) & "'"
            End If
            If strComissao.sFLG_CARTAO Is Nothing OrElse strComissao.sFLG_CARTAO = String.Empty Then
                strComissao.sFLG_CARTAO = "NULL"
            Else
                strComissao.sFLG_CARTAO = "'" & EscaparTexto(strComissao.sFLG_CARTAO) & "'"
            End If
            If strComissao.sFLG_MOVIMENTACAO Is Nothing OrElse strComissao.sFLG_MOVIMENTACAO = String.Empty Then
                strComissao.sFLG_MOVIMENTACAO = "NULL"
            Else
                strComissao.sFLG_MOVIMENTACAO = "'" & EscaparTexto(strComissao.sFLG_MOVIMENTACAO) & "'"
            End If
            If strComissao.sFLG_PRODUTO_QUANTIDADE Is Nothing OrElse strComissao.sFLG_PRODUTO_QUANTIDADE = String.Empty Then
                strComissao.sFLG_PRODUTO_QUANTIDADE = "NULL"
            Else
                strComissao.sFLG_PRODUTO_QUANTIDADE = "'" & EscaparTexto(strComissao.sFLG_PRODUTO_QUANTIDADE) & "'"
            End If
            If strComissao.sFLG_SOBRE_PROMOCAO Is Nothing OrElse strComissao.sFLG_SOBRE_PROMOCAO = String.Empty Then
                strComissao.sFLG_SOBRE_PROMOCAO = "NULL"
            Else
                strComissao.sFLG_SOBRE_PROMOCAO = "'" & EscaparTexto(strComissao.sFLG_SOBRE_PROMOCAO) & "'"
            End If
            If strComissao.sFLG_TAXA_CARTAO Is Nothing OrElse strComissao.sFLG_TAXA_CARTAO = String.Empty Then
                strComissao.sFLG_TAXA_CARTAO = "NULL"
            Else
                strComissao.sFLG_TAXA_CARTAO = "'" & EscaparTexto(strComissao.sFLG_TAXA_CARTAO) & "'"
            End If
            If strComissao.sNRO_MOVIMENTACAO Is Nothing OrElse strComissao.sNRO_MOVIMENTACAO = String.Empty Then
                strComissao.sNRO_MOVIMENTACAO = "NULL"
            Else
                strComissao.sNRO_MOVIMENTACAO = "'" & EscaparTexto(strComissao.sNRO_MOVIMENTACAO) & "'"
            End If
            ' Status is the one text column with a non-NULL default: an empty or missing status is
            ' written as 'A' instead of NULL.
            If strComissao.sSTS_COMISSAO Is Nothing OrElse strComissao.sSTS_COMISSAO = String.Empty Then
                strComissao.sSTS_COMISSAO = "'A'"
            Else
                strComissao.sSTS_COMISSAO = "'" & EscaparTexto(strComissao.sSTS_COMISSAO) & "'"
            End If

            ' Integer fields are concatenated as they are. Decimal fields use ToString and then
            ' swap a comma for a dot, so a comma-decimal culture still yields a valid SQL number,
            ' for example 12,5 becomes 12.5. DTA_ULT_ALTERACAO is not taken from the record:
            ' GETDATE() stamps it with the database server's clock at execution time.
            Return " 			INSERT INTO TB_ITENS_COMISSAO( 
 						COD_LOJA, 
 						NRO_MOVIMENTACAO, 
 						DTA_MOVIMENTACAO, 
 						COD_PRODUTO, 
 						FLG_MOVIMENTACAO, 
 						IDE_SEQFIS, 
 						FLG_PRODUTO_QUANTIDADE, 
 						FLG_TAXA_CARTAO, 
 						FLG_CARTAO, 
 						NRO_DIAS_CARTAO, 
 						COD_RESPONSAVEL, 
 						PER_RESPONSAVEL, 
 						FLG_SOBRE_PROMOCAO, 
 						DSC_FORMA_PAGTO, 
 						PER_MARGEM, 
 						PER_DESCONTO, 
 						PER_ENDERECO, 
 						DTA_ULT_ALTERACAO, 
 						STS_COMISSAO) 
 			VALUES( 
 						" & strComissao.sCOD_LOJA & ", 
 						" & strComissao.sNRO_MOVIMENTACAO & ", 
 						" & strComissao.sDTA_MOVIMENTACAO & ", 
 						" & strComissao.sCOD_PRODUTO & ", 
 						" & strComissao.sFLG_MOVIMENTACAO & ", 
 						" & strComissao.iIDE_SEQFIS & ", 
 						" & strComissao.sFLG_PRODUTO_QUANTIDADE & ", 
 						" & strComissao.sFLG_TAXA_CARTAO & ", 
 						" & strComissao.sFLG_CARTAO & ", 
 						" & strComissao.iNRO_DIAS_CARTAO & ", 
 						" & strComissao.sCOD_RESPONSAVEL & ", 
 						" & strComissao.dPER_RESPONSAVEL.ToString.Replace(",", ".") & ", 
 						" & strComissao.sFLG_SOBRE_PROMOCAO & ", 
 						" & strComissao.sDSC_FORMA_PAGTO & ", 
 						" & strComissao.dPER_MARGEM.ToString.Replace(",", ".") & ", 
 						" & strComissao.dPER_DESCONTO.ToString.Replace(",", ".") & ", 
 						" & strComissao.dPER_ENDERECO.ToString.Replace(",", ".") & ", 
 						GETDATE(), 
 						" & strComissao.sSTS_COMISSAO & ") 
"
        Catch ex As Exception
            ' Wraps any failure in a plain Exception whose message begins with the method name and
            ' a line break. Only the original message text is kept, not the inner exception.
            Throw New Exception("InserirComissao - " & vbCrLf & ex.Message)
        End Try
    End Function
#End Region

#Region " InserirDadosVendas "
    ''' <summary>
    ''' Returns the INSERT text for TB_DADOS_VENDAS in one of two forms chosen by sTipo. The two
    ''' forms differ only in how DTA_HRA_VENDA is filled.
    ''' </summary>
    Public Shared Function InserirDadosVendas(ByVal sTipo As String, ByVal strDados As TB_DADOS_VENDAS) As String
        Try
            '--> Ajusta os parametros
            If strDados.sCOD_CLIENTE Is Nothing OrElse strDados.sCOD_CLIENTE = String.Empty Then
                ' Client and consumer codes are the only nullable columns here: missing or empty
                ' becomes NULL, anything else a quoted literal. These two fields are therefore
                ' spliced later without extra quotes.
                strDados.sCOD_CLIENTE = "NULL"
            Else
                strDados.sCOD_CLIENTE = "'" & EscaparTexto(strDados.sCOD_CLIENTE) & "'"
            End If
            If strDados.sCOD_CONSUMIDOR Is Nothing OrElse strDados.sCOD_CONSUMIDOR = String.Empty Then
                strDados.sCOD_CONSUMIDOR = "NULL"
            Else
                strDados.sCOD_CONSUMIDOR = "'" & EscaparTexto(strDados.sCOD_CONSUMIDOR) & "' "
            End If
            ' The other text fields only have Nothing replaced by "". They are always quoted
            ' later, so a missing value is stored as an empty string '' rather than NULL.
            If strDados.sCOD_LOJA Is Nothing Then strDados.sCOD_LOJA = String.Empty
            If strDados.sDTA_HRA_VENDA Is Nothing Then strDados.sDTA_HRA_VENDA = String.Empty
            If strDados.sFLG_DADOS_VENDAS Is Nothing Then strDados.sFLG_DADOS_VENDAS = String.Empty
            If strDados.sNRO_CGCPF Is Nothing Then strDados.sNRO_CGCPF = String.Empty
            If strDados.sNRO_VENDA Is Nothing Then strDados.sNRO_VENDA = String.Empty
            If strDados.sSTS_VENDA Is Nothing Then strDados.sSTS_VENDA = String.Empty

            ' If sTipo is neither "A" nor "B", no Case matches and this empty string is what the
            ' function returns, so the caller receives no statement at all.
            Dim strResultado As String = String.Empty

            ' ToUpper makes the match case-insensitive, so "a" and "A" are treated alike. A
            ' Nothing sTipo throws here and is reported through the Catch below.
            Select Case sTipo.ToUpper
                Case "A"
                    ' Form A does not store the supplied date directly. It looks up DTA_HRA_VENDA
                    ' in TB_VENDAS for the same sale number and store, on the same calendar day.
                    ' CONVERT style 112 renders a date as yyyyMMdd, which is compared with the
                    ' first 8 characters of sDTA_HRA_VENDA, so that field must begin with
                    ' yyyyMMdd. A string shorter than 8 characters, including the "" default,
                    ' makes Substring throw. If the subquery finds no row, NULL is inserted; if it
                    ' finds more than one, the INSERT fails on the server.
                    strResultado = "		INSERT INTO TB_DADOS_VENDAS ( 
					NRO_VENDA, 
					DTA_HRA_VENDA, 
					COD_LOJA, 
					STS_VENDA, 
					FLG_DADOS_VENDAS, 
					COD_CLIENTE, 
					COD_CONSUMIDOR, 
					NRO_CGCPF) 
					VALUES( 
					'" & EscaparTexto(strDados.sNRO_VENDA) & "', 
					(SELECT DTA_HRA_VENDA FROM TB_VENDAS WHERE NRO_VENDA = '" & EscaparTexto(strDados.sNRO_VENDA) & "' AND CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & EscaparTexto(strDados.sDTA_HRA_VENDA.Substring(0, 8)) & "' AND COD_LOJA = '" & EscaparTexto(strDados.sCOD_LOJA) & "'), 
					'" & EscaparTexto(strDados.sCOD_LOJA) & "', 
					'" & EscaparTexto(strDados.sSTS_VENDA) & "', 
					'" & EscaparTexto(strDados.sFLG_DADOS_VENDAS) & "', 
					" & strDados.sCOD_CLIENTE & ", 
					" & strDados.sCOD_CONSUMIDOR & ", 
					'" & EscaparTexto(strDados.sNRO_CGCPF) & "') 
"
                Case "B"
                    ' Form B stores sDTA_HRA_VENDA exactly as supplied, quoted, with no lookup.
                    ' The string must therefore already be in a date format the server accepts.
                    strResultado = "		INSERT INTO TB_DADOS_VENDAS ( 
					NRO_VENDA, 
					DTA_HRA_VENDA, 
					COD_LOJA, 
					STS_VENDA, 
					FLG_DADOS_VENDAS, 
					COD_CLIENTE, 
					COD_CONSUMIDOR, 
					NRO_CGCPF) 
					VALUES( 
					'" & EscaparTexto(strDados.sNRO_VENDA) & "', 
					'" & EscaparTexto(strDados.sDTA_HRA_VENDA) & "', 
					'" & EscaparTexto(strDados.sCOD_LOJA) & "', 
					'" & EscaparTexto(strDados.sSTS_VENDA) & "', 
					'" & EscaparTexto(strDados.sFLG_DADOS_VENDAS) & "', 
					" & strDados.sCOD_CLIENTE & ", 
					" & strDados.sCOD_CONSUMIDOR & ", 
					'" & EscaparTexto(strDados.sNRO_CGCPF) & "') 
"
            End Select
            Return strResultado
        Catch ex As Exception
            ' Same wrapping as the other methods: the name prefix and a line break, followed by
            ' the original message.
            Throw New Exception("InserirDadosVenda - " & vbCrLf & ex.Message)
        End Try
    End Function
#End Region

#Region " InserirItem "
    ''' <summary>
    ''' Returns the INSERT text for one TB_ITENS_MOVIMENTACAO row as Object, and the value is a
    ''' String. Unlike InserirComissao, no text column is ever written as NULL: every string is
    ''' quoted, so missing values become ''.
    ''' </summary>
    Public Shared Function InserirItem(ByVal strItem As TB_ITENS_MOVIMENTACAO, ByVal sCodUsuario As String, ByVal sCommandLote As String) As Object
        Dim sCommandItemPromo As String = String.Empty
        Try
            '--> Ajuste dos parametros
            If strItem.sCOD_ADMINISTRADOR Is Nothing Then strItem.sCOD_ADMINISTRADOR = String.Empty
            ' Each text field only has Nothing turned into "". This lets EscaparTexto and the
            ' quoting below treat every field alike.
            If strItem.sCOD_COFINS Is Nothing Then strItem.sCOD_COFINS = String.Empty
            If strItem.sCOD_LOJA Is Nothing Then strItem.sCOD_LOJA = String.Empty
            If strItem.sCOD_MVA Is Nothing Then strItem.sCOD_MVA = String.Empty
            If strItem.sCOD_OCORRENCIA_ESTOQUE Is Nothing Then strItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty
            If strItem.sCOD_ORIGEM Is Nothing Then strItem.sCOD_ORIGEM = String.Empty
            If strItem.sCOD_PIS Is Nothing Then strItem.sCOD_PIS = String.Empty
            If strItem.sCOD_PRODUTO Is Nothing Then strItem.sCOD_PRODUTO = String.Empty
            If strItem.sCOD_SITUACAO Is Nothing Then strItem.sCOD_SITUACAO = String.Empty
            If strItem.sCOD_TRIBUTACAO Is Nothing Then strItem.sCOD_TRIBUTACAO = String.Empty
            If strItem.sCOD_UNIDADE Is Nothing Then strItem.sCOD_UNIDADE = String.Empty
            If strItem.sCOD_VENDEDOR Is Nothing Then strItem.sCOD_VENDEDOR = String.Empty
            If strItem.sDSC_CLASSIFICACAO Is Nothing Then strItem.sDSC_CLASSIFICACAO = String.Empty
            If strItem.sDSC_OPERACAO Is Nothing Then strItem.sDSC_OPERACAO = String.Empty
            If strItem.sDSC_PRODUTO Is Nothing Then strItem.sDSC_PRODUTO = String.Empty
            If strItem.sDTA_DURACAO Is Nothing Then strItem.sDTA_DURACAO = String.Empty
            If strItem.sDTA_MOVIMENTACAO Is Nothing Then strItem.sDTA_MOVIMENTACAO = String.Empty
            If strItem.sDTA_ULT_ALTERACAO Is Nothing Then strItem.sDTA_ULT_ALTERACAO = String.Empty
            If strItem.sFLG_CGCPF Is Nothing Then strItem.sFLG_CGCPF = String.Empty
            If strItem.sFLG_COFINS Is Nothing Then strItem.sFLG_COFINS = String.Empty
            If strItem.sFLG_CONTROLE Is Nothing Then strItem.sFLG_CONTROLE = String.Empty
            If strItem.sFLG_MOVIMENTACAO Is Nothing Then strItem.sFLG_MOVIMENTACAO = String.Empty
            If strItem.sFLG_OPERACAO Is Nothing Then strItem.sFLG_OPERACAO = String.Empty
            If strItem.sFLG_PIS Is Nothing Then strItem.sFLG_PIS = String.Empty
            If strItem.sFLG_PREMIO Is Nothing Then strItem.sFLG_PREMIO = String.Empty
            If strItem.sFLG_PRIMEIRO Is Nothing Then strItem.sFLG_PRIMEIRO = String.Empty
            If strItem.sIDE_MAQUINA Is Nothing Then strItem.sIDE_MAQUINA = String.Empty
            If strItem.sNRO_CFOP Is Nothing Then strItem.sNRO_CFOP = String.Empty
            If strItem.sNRO_CGCPF Is Nothing Then strItem.sNRO_CGCPF = String.Empty
            If strItem.sNRO_CRM Is Nothing Then strItem.sNRO_CRM = String.Empty
            If strItem.sNRO_LOTE Is Nothing Then strItem.sNRO_LOTE = String.Empty
            If strItem.sNRO_MOVIMENTACAO Is Nothing Then strItem.sNRO_MOVIMENTACAO = String.Empty
            If strItem.sSTS_ITEM_MOVIMENTACAO Is Nothing Then strItem.sSTS_ITEM_MOVIMENTACAO = String.Empty
            ' FLG_KIT is the only field with a non-empty default: a missing kit flag is stored as
            ' 'N'.
            If strItem.sFLG_KIT Is Nothing Then strItem.sFLG_KIT = "N"
            '--> At TB_ABC
            If strItem.sCURVA_ABCQ Is Nothing Then strItem.sCURVA_ABCQ = String.Empty
            If strItem.sCURVA_ABCV Is Nothing Then strItem.sCURVA_ABCV = String.Empty
            If strItem.sCURVA_RANKQ Is Nothing Then strItem.sCURVA_RANKQ = String.Empty
            If strItem.sCURVA_RANKV Is Nothing Then strItem.sCURVA_RANKV = String.Empty
            'campo sCOD_PROMOCAO e sCOD_LINHA_PRODUTO
            If strItem.sCOD_PROMOCAO Is Nothing Then strItem.sCOD_PROMOCAO = String.Empty
            If strItem.sCOD_LINHA_PRODUTO Is Nothing Then strItem.sCOD_LINHA_PRODUTO = String.Empty
            ' In the VALUES list, QTD_ESTOQUE receives dQTD_ESTOQUE minus dQTD_PEDIDO, while
            ' QTD_ESTOQUE_ANTERIOR receives dQTD_ESTOQUE unchanged. For example, stock 10 with 3
            ' ordered writes 7 and 10. The record's sCOD_ENDERECO goes into the column
            ' COD_ENDERECO_PRODUTO.
            If strItem.sCOD_ENDERECO Is Nothing Then strItem.sCOD_ENDERECO = String.Empty

            '--> Inserir em TB_ITENS_MOVIMENTACAO
            Dim strRegistro As String = "INSERT INTO TB_ITENS_MOVIMENTACAO( 
 COD_LOJA, 
 COD_PRODUTO, 
 NRO_MOVIMENTACAO, 
 FLG_MOVIMENTACAO, 
 DTA_MOVIMENTACAO, 
 IDE_SEQFIS, 
 DSC_PRODUTO, 
 PER_DESC_1, 
 PER_DESC_2, 
 PER_DESC_3, 
 VLR_DESC_1, 
 VLR_DESC_2, 
 VLR_DESC_3, 
 VLR_DESC_CAIXA, 
 VLR_DESC_TOTAL, 
 COD_VENDEDOR, 
 VLR_ITEM, 
 VLR_LIQUIDO, 
 VLR_PMU, 
 QTD_ESTOQUE, 
 QTD_ESTOQUE_ANTERIOR, 
 NRO_CRM, 
 COD_OCORRENCIA_ESTOQUE, 
 FLG_PREMIO, 
 STS_ITEM_MOVIMENTACAO, 
 DIA_DURACAO, 
 DTA_DURACAO, 
 IDE_MAQUINA, 
 VLR_COMPRA, 
 QTD_EMBALAGEM, 
 DSC_CLASSIFICACAO, 
 NRO_CFOP, 
 VLR_IPI, 
 COD_TRIBUTACAO, 
 COD_UNIDADE, 
 COD_SITUACAO, 
 PER_TRIBUTACAO, 
 PER_SITUACAO, 
 VLR_ICMS, 
 COD_MVA, 
 VLR_MVA, 
 NRO_CGCPF, 
 QTD_ATENDIDO, 
 QTD_PEDIDO, 
 QTD_RECEBIDO, 
 COD_ORIGEM, 
 FLG_CGCPF, 
 DSC_OPERACAO, 
 COD_PIS, 
 FLG_PIS, 
 COD_COFINS, 
 FLG_COFINS, 
 FLG_OPERACAO, 
 VLR_BASE, 
 VLR_SUBSTITUICAO, 
 FLG_PRIMEIRO, 
 FLG_CONTROLE, 
 NRO_LOTE, 
 DTA_ULT_ALTERACAO, 
 COD_ADMINISTRADOR, 
 VLR_TROCA, 
 FLG_KIT,  CURVA_ABCQ , 
 CURVA_ABCV , 
 CURVA_RANKQ , 
 CURVA_RANKV, 
 COD_PROMOCAO, 
 COD_LINHA_PRODUTO, 
 COD_ENDERECO_PRODUTO) 
 VALUES( 
 '" & EscaparTexto(strItem.sCOD_LOJA) & "', 
 '" & EscaparTexto(strItem.sCOD_PRODUTO) & "', 
 '" & EscaparTexto(strItem.sNRO_MOVIMENTACAO) & "', 
 '" & EscaparTexto(strItem.sFLG_MOVIMENTACAO) & "', 
 '" & EscaparTexto(strItem.sDTA_MOVIMENTACAO) & "', 
" & strItem.iIDE_SEQFIS & ", 
 '" & EscaparTexto(strItem.sDSC_PRODUTO) & "', 
" & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", 
" & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", 
" & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & ", 
 '" & EscaparTexto(strItem.sCOD_VENDEDOR) & "', 
" & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_PMU.ToString.Replace(",", ".") & ", 
" & (strItem.dQTD_ESTOQUE - strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & ", 
" & strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", 
"
            ' The second half of the VALUES list is appended to the first. The values are
            ' positional, so they must stay in exactly the same order as the column list above;
            ' adding or moving a column means changing both lists in step. DTA_ULT_ALTERACAO is
            ' again set by GETDATE() on the server.
            strRegistro &= " '" & EscaparTexto(strItem.sNRO_CRM) & "', 
 '" & EscaparTexto(strItem.sCOD_OCORRENCIA_ESTOQUE) & "', 
 '" & EscaparTexto(strItem.sFLG_PREMIO) & "', 
 '" & EscaparTexto(strItem.sSTS_ITEM_MOVIMENTACAO) & "', 
" & strItem.iDIA_DURACAO & ", 
 '" & EscaparTexto(strItem.sDTA_DURACAO) & "', 
 '" & EscaparTexto(strItem.sIDE_MAQUINA) & "', 
" & strItem.dVLR_COMPRA.ToString.Replace(",", ".") & ", 
" & strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & ", 
 '" & EscaparTexto(strItem.sDSC_CLASSIFICACAO) & "', 
 '" & EscaparTexto(strItem.sNRO_CFOP) & "', 
" & strItem.dVLR_IPI.ToString.Replace(",", ".") & ", 
 '" & EscaparTexto(strItem.sCOD_TRIBUTACAO) & "', 
 '" & EscaparTexto(strItem.sCOD_UNIDADE) & "', 
 '" & EscaparTexto(strItem.sCOD_SITUACAO) & "', 
" & strItem.dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", 
" & strItem.dPER_SITUACAO.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_ICMS.ToString.Replace(",", ".") & ", 
 '" & EscaparTexto(strItem.sCOD_MVA) & "', 
" & strItem.dVLR_MVA.ToString.Replace(",", ".") & ", 
 '" & EscaparTexto(strItem.sNRO_CGCPF) & "', 
" & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", 
" & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", 
" & strItem.dQTD_RECEBIDO.ToString.Replace(",", ".") & ", 
 '" & EscaparTexto(strItem.sCOD_ORIGEM) & "', 
 '" & EscaparTexto(strItem.sFLG_CGCPF) & "', 
 '" & EscaparTexto(strItem.sDSC_OPERACAO) & "', 
 '" & EscaparTexto(strItem.sCOD_PIS) & "', 
 '" & EscaparTexto(strItem.sFLG_PIS) & "', 
 '" & EscaparTexto(strItem.sCOD_COFINS) & "', 
 '" & EscaparTexto(strItem.sFLG_COFINS) & "', 
 '" & EscaparTexto(strItem.sFLG_OPERACAO) & "', 
" & strItem.dVLR_BASE.ToString.Replace(",", ".") & ", 
" & strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ", 
'" & EscaparTexto(strItem.sFLG_PRIMEIRO) & "' , 
'" & EscaparTexto(strItem.sFLG_CONTROLE) & "', 
 '" & EscaparTexto(strItem.sNRO_LOTE) & "', 
 GETDATE(), 
 '" & EscaparTexto(strItem.sCOD_ADMINISTRADOR) & "', 
" & strItem.dVLR_TROCA.ToString.Replace(",", ".") & ", 
 '" & EscaparTexto(strItem.sFLG_KIT) & "', 
 '" & EscaparTexto(strItem.sCURVA_ABCQ) & "', 
 '" & EscaparTexto(strItem.sCURVA_ABCV) & "', 
 '" & EscaparTexto(strItem.sCURVA_RANKQ) & "', 
 '" & EscaparTexto(strItem.sCURVA_RANKV) & "', 
 '" & EscaparTexto(strItem.sCOD_PROMOCAO) & "', 
 '" & EscaparTexto(strItem.sCOD_LINHA_PRODUTO) & "', 
 '" & EscaparTexto(strItem.sCOD_ENDERECO) & "') 
"

            ' The finished statement is handed back without being executed; running it is up to
            ' the caller.
            Return strRegistro
        Catch ex As Exception
            ' Rethrows any failure with the "InserirItem" prefix and the original message.
            Throw New Exception("InserirItem - " & vbCrLf & ex.Message)
        End Try
    End Function
#End Region

#Region " EscaparTexto "
#End Region

End Class
