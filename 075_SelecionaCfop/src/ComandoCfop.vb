' Builds SQL text for choosing a CFOP. CFOP lists TB_CFOP rows, filtered by operation flag and,
' unless every row is wanted, with TIP_CFOP 'V' rows left out. Produto returns a parameterized
' lookup that joins a product's basic data, stock, fiscal operation rule, CFOP and classification.
' Both methods only assemble strings and never execute them, so the caller attaches the text to a
' command and binds any parameters. On an exception each method returns an empty string instead of
' propagating it.
Imports TorneRia


Public Class ComandoCfop

    ''' <summary>
    ''' Filters are appended in a fixed order, operation flag first and then the type exclusion, and
    ''' each one picks WHERE or AND by searching the text for WHERE. For example, sOperacao = "E"
    ''' with bTodos = False gives "... WHERE FLAG_CFOP = 'E' AND TIP_CFOP &lt;&gt; 'V'". An empty
    ''' sOperacao with bTodos = True gives the bare listing of every row.
    ''' </summary>
    Public Shared Function CFOP(ByVal sOperacao As String, ByVal bTodos As Boolean) As String
        Try
            CFOP = " SELECT " &
                   " COD_CFOP, " &
                   " DSC_CFOP, " &
                   " FLAG_CFOP, " &
                   " TIP_CFOP " &
                   " FROM TB_CFOP "
            If sOperacao <> String.Empty Then
                If CFOP.IndexOf("WHERE") < 0 Then
                    CFOP = CFOP & " WHERE "
                Else
                    CFOP = CFOP & " AND "
                End If
                ' Single quotes in the flag are doubled, so O'X becomes 'O''X' and stays inside
                ' the literal.
                CFOP = CFOP & " FLAG_CFOP = " & "'" & sOperacao.Replace("'", "''") & "' "
            End If
            ' When bTodos is True no type filter is added, so rows whose TIP_CFOP is 'V' are kept.
            If Not bTodos Then
                If CFOP.IndexOf("WHERE") < 0 Then
                    CFOP = CFOP & " WHERE "
                Else
                    CFOP = CFOP & " AND "
                End If
                CFOP = CFOP & " TIP_CFOP " + " <> 'V' "
            End If
        Catch ex As Exception
            CFOP = String.Empty
        End Try
    End Function

    Public Shared Function Produto() As String
        Try
            ' The joins are LEFT OUTER, but the WHERE tests on TB_PRODUTO_ESTOQUE and
            ' TB_OPERACAO_FISCAL still drop products that have no matching stock or fiscal row.
            ' The fiscal rule is matched through the stock row's COD_LOJA.
            Produto = " SELECT TOP 1 " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
                      " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM, " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.VALOR_COMPRA, " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.VALOR_PMU, " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.VALOR_VENDA, " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.QTA_PENDENTE, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.PER_TRIBUTACAO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.PER_SITUACAO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.IDE_CFOP, " & vbCrLf &
                      " TB_CFOP.COD_CFOP, " & vbCrLf &
                      " TB_CFOP.DSC_CFOP, " & vbCrLf &
                      " TB_CLASSIFICACAO.DSC_CLASSIFICACAO " & vbCrLf &
                      " FROM TB_PRODUTO_BASICO " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf &
                      " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO ON " & vbCrLf &
                      " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf &
                      " WHERE  " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_ESTADO = @FLGESTADO AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_CGCPF = @FLGCGCPF AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_OPERACAO = @FLGOPERACAO AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND  " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_PRODUTO = @CODPRODUTO  " & vbCrLf
        Catch ex As Exception
            ' The empty string tells the caller that building the query failed, the same
            ' convention CFOP uses.
            Produto = String.Empty
        End Try
    End Function

End Class
