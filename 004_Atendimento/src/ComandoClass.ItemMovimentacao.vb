' Builds, as text, one T-SQL fragment that records a single item movement. The fragment reads the
' product's current stock into a numbered variable and then inserts a row into
' TB_ITENS_MOVIMENTACAO, with the new and previous stock quantities. It relies on the parameters
' @CODLOJA, @NROVENDA and @DTAHRAVENDA being declared by whatever command finally runs it. The
' ByRef counter gives each fragment its own variable name, so that several items can be joined
' into one batch. The kit flag together with bBaixaKit decides whether the stored stock quantity
' moves.
Partial Public Class ComandoClass

    Public Shared Function InsertItemMovimentacao(strItem As Almevik.ClassEstrutura.TB_ITENS_MOVIMENTACAO, ByRef iAux As Integer, Optional ByRef bBaixaKit As Boolean = True) As String
        Dim strSqlAux As String
        Dim strQtaEstoqueAnt As String = New String("")
        Dim bKit = False

        Try
            ' The kit test must run before the quoting below, because sFLG_KIT is later rewritten
            ' from S to 'S'. After that rewrite this comparison would never match.
            If strItem.sFLG_KIT = "S" Then
                bKit = True
            End If

            'Se algum dos campos não tiver conteúdo, tratar.
            If strItem.sCOD_ADMINISTRADOR Is Nothing OrElse strItem.sCOD_ADMINISTRADOR = String.Empty Then
                strItem.sCOD_ADMINISTRADOR = "NULL"
            Else
                strItem.sCOD_ADMINISTRADOR = "'" & strItem.sCOD_ADMINISTRADOR.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_COFINS Is Nothing OrElse strItem.sCOD_COFINS = String.Empty Then
                strItem.sCOD_COFINS = "NULL"
            Else
                strItem.sCOD_COFINS = "'" & strItem.sCOD_COFINS.Replace("'", "''") & "'"
            End If
            If strItem.sCURVA_ABCQ Is Nothing OrElse strItem.sCURVA_ABCQ = String.Empty Then
                strItem.sCURVA_ABCQ = "NULL"
            Else
                strItem.sCURVA_ABCQ = "'" & strItem.sCURVA_ABCQ.Replace("'", "''") & "'"
            End If
            If strItem.sCURVA_ABCV Is Nothing OrElse strItem.sCURVA_ABCV = String.Empty Then
                strItem.sCURVA_ABCV = "NULL"
            Else
                strItem.sCURVA_ABCV = "'" & strItem.sCURVA_ABCV.Replace("'", "''") & "'"
            End If
            If strItem.sCURVA_RANKQ Is Nothing OrElse strItem.sCURVA_RANKQ = String.Empty Then
                strItem.sCURVA_RANKQ = "NULL"
            Else
                strItem.sCURVA_RANKQ = "'" & strItem.sCURVA_RANKQ.Replace("'", "''") & "'"
            End If
            If strItem.sCURVA_RANKV Is Nothing OrElse strItem.sCURVA_RANKV = String.Empty Then
                strItem.sCURVA_RANKV = "NULL"
            Else
                strItem.sCURVA_RANKV = "'" & strItem.sCURVA_RANKV.Replace("'", "''") & "'"
            End If
            ' Code-like fields such as the stock occurrence are quoted as text too, so the
            ' database converts them to the column type. A value that cannot be converted makes
            ' the statement fail when it runs, not here.
            If strItem.sCOD_OCORRENCIA_ESTOQUE Is Nothing OrElse strItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty Then
                strItem.sCOD_OCORRENCIA_ESTOQUE = "NULL"
            Else
                strItem.sCOD_OCORRENCIA_ESTOQUE = "'" & strItem.sCOD_OCORRENCIA_ESTOQUE.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_MVA Is Nothing OrElse strItem.sCOD_MVA = String.Empty Then
                strItem.sCOD_MVA = "NULL"
            Else
                strItem.sCOD_MVA = "'" & strItem.sCOD_MVA.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_ORIGEM Is Nothing OrElse strItem.sCOD_ORIGEM = String.Empty Then
                strItem.sCOD_ORIGEM = "NULL"
            Else
                strItem.sCOD_ORIGEM = "'" & strItem.sCOD_ORIGEM.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_PIS Is Nothing OrElse strItem.sCOD_PIS = String.Empty Then
                strItem.sCOD_PIS = "NULL"
            Else
                strItem.sCOD_PIS = "'" & strItem.sCOD_PIS.Replace("'", "''") & "'"
            End If
            ' The quoted product code feeds both the stock lookup and the inserted row. If the
            ' code is empty it becomes NULL, the lookup's WHERE COD_PRODUTO=NULL matches nothing,
            ' and the stock variable stays NULL.
            If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then
                strItem.sCOD_PRODUTO = "NULL"
            Else
                strItem.sCOD_PRODUTO = "'" & strItem.sCOD_PRODUTO.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_SITUACAO Is Nothing OrElse strItem.sCOD_SITUACAO = String.Empty Then
                strItem.sCOD_SITUACAO = "NULL"
            Else
                strItem.sCOD_SITUACAO = "'" & strItem.sCOD_SITUACAO.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_TRIBUTACAO Is Nothing OrElse strItem.sCOD_TRIBUTACAO = String.Empty Then
                strItem.sCOD_TRIBUTACAO = "NULL"
            Else
                strItem.sCOD_TRIBUTACAO = "'" & strItem.sCOD_TRIBUTACAO.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_VENDEDOR Is Nothing OrElse strItem.sCOD_VENDEDOR = String.Empty Then
                strItem.sCOD_VENDEDOR = "NULL"
            Else
                strItem.sCOD_VENDEDOR = "'" & strItem.sCOD_VENDEDOR.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_UNIDADE Is Nothing OrElse strItem.sCOD_UNIDADE = String.Empty Then
                strItem.sCOD_UNIDADE = "NULL"
            Else
                strItem.sCOD_UNIDADE = "'" & strItem.sCOD_UNIDADE.Replace("'", "''") & "'"
            End If
            If strItem.sDSC_CLASSIFICACAO Is Nothing OrElse strItem.sDSC_CLASSIFICACAO = String.Empty Then
                strItem.sDSC_CLASSIFICACAO = "NULL"
            Else
                strItem.sDSC_CLASSIFICACAO = "'" & strItem.sDSC_CLASSIFICACAO.Replace("'", "''") & "'"
            End If
            If strItem.sDSC_OPERACAO Is Nothing OrElse strItem.sDSC_OPERACAO = String.Empty Then
                strItem.sDSC_OPERACAO = "NULL"
            Else
                strItem.sDSC_OPERACAO = "'" & strItem.sDSC_OPERACAO.Replace("'", "''") & "'"
            End If
            If strItem.sDSC_PRODUTO Is Nothing OrElse strItem.sDSC_PRODUTO = String.Empty Then
                strItem.sDSC_PRODUTO = "NULL"
            Else
                strItem.sDSC_PRODUTO = "'" & strItem.sDSC_PRODUTO.Replace("'", "''") & "'"
            End If
            ' Date fields are passed on exactly as received, only quoted. Their format must
            ' therefore be one the SQL Server session can parse.
            If strItem.sDTA_DURACAO Is Nothing OrElse strItem.sDTA_DURACAO = String.Empty Then
                strItem.sDTA_DURACAO = "NULL"
            Else
                strItem.sDTA_DURACAO = "'" & strItem.sDTA_DURACAO.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_CGCPF Is Nothing OrElse strItem.sFLG_CGCPF = String.Empty Then
                strItem.sFLG_CGCPF = "NULL"
            Else
                strItem.sFLG_CGCPF = "'" & strItem.sFLG_CGCPF.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_COFINS Is Nothing OrElse strItem.sFLG_COFINS = String.Empty Then
                strItem.sFLG_COFINS = "NULL"
            Else
                strItem.sFLG_COFINS = "'" & strItem.sFLG_COFINS.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_CONTROLE Is Nothing OrElse strItem.sFLG_CONTROLE = String.Empty Then
                strItem.sFLG_CONTROLE = "NULL"
            Else
                strItem.sFLG_CONTROLE = "'" & strItem.sFLG_CONTROLE.Replace("'", "''") & "'"
            End If
            ' From here on sFLG_KIT holds the quoted literal, which is why the kit decision uses
            ' bKit and not this field.
            If strItem.sFLG_KIT Is Nothing OrElse strItem.sFLG_KIT = String.Empty Then
                strItem.sFLG_KIT = "NULL"
            Else
                strItem.sFLG_KIT = "'" & strItem.sFLG_KIT.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_MOVIMENTACAO Is Nothing OrElse strItem.sFLG_MOVIMENTACAO = String.Empty Then
                strItem.sFLG_MOVIMENTACAO = "NULL"
            Else
                strItem.sFLG_MOVIMENTACAO = "'" & strItem.sFLG_MOVIMENTACAO.Replace("'", "''") & "'"
            End If
            ' After quoting, an entry operation holds 'E' with the quote marks. The stock branch
            ' below compares against "'E'" for that reason.
            If strItem.sFLG_OPERACAO Is Nothing OrElse strItem.sFLG_OPERACAO = String.Empty Then
                strItem.sFLG_OPERACAO = "NULL"
            Else
                strItem.sFLG_OPERACAO = "'" & strItem.sFLG_OPERACAO.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_PIS Is Nothing OrElse strItem.sFLG_PIS = String.Empty Then
                strItem.sFLG_PIS = "NULL"
            Else
                strItem.sFLG_PIS = "'" & strItem.sFLG_PIS.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_PREMIO Is Nothing OrElse strItem.sFLG_PREMIO = String.Empty Then
                strItem.sFLG_PREMIO = "NULL"
            Else
                strItem.sFLG_PREMIO = "'" & strItem.sFLG_PREMIO.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_PRIMEIRO Is Nothing OrElse strItem.sFLG_PRIMEIRO = String.Empty Then
                strItem.sFLG_PRIMEIRO = "NULL"
            Else
                strItem.sFLG_PRIMEIRO = "'" & strItem.sFLG_PRIMEIRO.Replace("'", "''") & "'"
            End If
            If strItem.sFLG_TROCA Is Nothing OrElse strItem.sFLG_TROCA = String.Empty Then
                strItem.sFLG_TROCA = "NULL"
            Else
                strItem.sFLG_TROCA = "'" & strItem.sFLG_TROCA.Replace("'", "''") & "'"
            End If
            If strItem.sIDE_MAQUINA Is Nothing OrElse strItem.sIDE_MAQUINA = String.Empty Then
                strItem.sIDE_MAQUINA = "NULL"
            Else
                strItem.sIDE_MAQUINA = "'" & strItem.sIDE_MAQUINA.Replace("'", "''") & "'"
            End If
            If strItem.sIDE_SEQFIS Is Nothing OrElse strItem.sIDE_SEQFIS = String.Empty Then
                strItem.sIDE_SEQFIS = "NULL"
            Else
                strItem.sIDE_SEQFIS = "'" & strItem.sIDE_SEQFIS.Replace("'", "''") & "'"
            End If
            If strItem.sNRO_CFOP Is Nothing OrElse strItem.sNRO_CFOP = String.Empty Then
                strItem.sNRO_CFOP = "NULL"
            Else
                strItem.sNRO_CFOP = "'" & strItem.sNRO_CFOP.Replace("'", "''") & "'"
            End If
            If strItem.sNRO_CGCPF Is Nothing OrElse strItem.sNRO_CGCPF = String.Empty Then
                strItem.sNRO_CGCPF = "NULL"
            Else
                strItem.sNRO_CGCPF = "'" & strItem.sNRO_CGCPF.Replace("'", "''") & "'"
            End If
            If strItem.sNRO_CRM Is Nothing OrElse strItem.sNRO_CRM = String.Empty Then
                strItem.sNRO_CRM = "NULL"
            Else
                strItem.sNRO_CRM = "'" & strItem.sNRO_CRM.Replace("'", "''") & "'"
            End If
            If strItem.sNRO_LOTE Is Nothing OrElse strItem.sNRO_LOTE = String.Empty Then
                strItem.sNRO_LOTE = "NULL"
            Else
                strItem.sNRO_LOTE = "'" & strItem.sNRO_LOTE.Replace("'", "''") & "'"
            End If
            If strItem.sSTS_ITEM_MOVIMENTACAO Is Nothing OrElse strItem.sSTS_ITEM_MOVIMENTACAO = String.Empty Then
                strItem.sSTS_ITEM_MOVIMENTACAO = "NULL"
            Else
                strItem.sSTS_ITEM_MOVIMENTACAO = "'" & strItem.sSTS_ITEM_MOVIMENTACAO.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_ENDERECO_PRODUTO Is Nothing OrElse strItem.sCOD_ENDERECO_PRODUTO = String.Empty Then
                strItem.sCOD_ENDERECO_PRODUTO = "NULL"
            Else
                strItem.sCOD_ENDERECO_PRODUTO = "'" & strItem.sCOD_ENDERECO_PRODUTO.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_LINHA_PRODUTO Is Nothing OrElse strItem.sCOD_LINHA_PRODUTO = String.Empty Then
                strItem.sCOD_LINHA_PRODUTO = "NULL"
            Else
                strItem.sCOD_LINHA_PRODUTO = "'" & strItem.sCOD_LINHA_PRODUTO.Replace("'", "''") & "'"
            End If
            If strItem.sCOD_PROMOCAO Is Nothing OrElse strItem.sCOD_PROMOCAO = String.Empty Then
                strItem.sCOD_PROMOCAO = "NULL"
            Else
                strItem.sCOD_PROMOCAO = "'" & strItem.sCOD_PROMOCAO.Replace("'", "''") & "'"
            End If
            ' Expiry and manufacture dates follow the same NULL or quoted-text rule as the other
            ' fields.
            If strItem.sDTA_VENCIMENTO Is Nothing OrElse strItem.sDTA_VENCIMENTO = String.Empty Then
                strItem.sDTA_VENCIMENTO = "NULL"
            Else
                strItem.sDTA_VENCIMENTO = "'" & strItem.sDTA_VENCIMENTO.Replace("'", "''") & "'"
            End If
            If strItem.sDTA_FABRICACAO Is Nothing OrElse strItem.sDTA_FABRICACAO = String.Empty Then
                strItem.sDTA_FABRICACAO = "NULL"
            Else
                strItem.sDTA_FABRICACAO = "'" & strItem.sDTA_FABRICACAO.Replace("'", "''") & "'"
            End If

            ' The variable name carries the counter so that several DECLAREs of this fragment can
            ' coexist in one batch. A repeated suffix would make SQL Server reject the second
            ' DECLARE.
            strQtaEstoqueAnt = "@QTAESTOQUEANT" & iAux
            ' ISNULL sits inside the subquery, so it only covers a NULL QTA_ESTOQUE on an existing
            ' row. With no stock row for this store and product the variable is NULL. More than
            ' one row makes the subquery fail at run time.
            strSqlAux = " DECLARE " & strQtaEstoqueAnt & " AS DECIMAL(11,3)
  SELECT " & strQtaEstoqueAnt & "=(SELECT ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE
                                WHERE COD_LOJA=@CODLOJA AND  COD_PRODUTO=" & strItem.sCOD_PRODUTO & ") 
"
            ' The column list and the VALUES list are matched by position. Adding, removing or
            ' moving a column means changing both lists in the same place. Numeric values are
            ' written with ToString and any comma is swapped for a dot, so a value shown as 12,5
            ' under a comma-decimal culture reaches SQL as 12.5.
            strSqlAux += "   INSERT INTO TB_ITENS_MOVIMENTACAO(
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
     QTD_ESTOQUE,
     QTD_ESTOQUE_ANTERIOR,
     NRO_CRM,
     COD_OCORRENCIA_ESTOQUE,
     FLG_PREMIO,
     STS_ITEM_MOVIMENTACAO,
     DIA_DURACAO,
     DTA_DURACAO,
     IDE_MAQUINA,
     VLR_PMU,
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
     FLG_CONTROLE,
     NRO_LOTE,
     DTA_ULT_ALTERACAO,
     COD_ADMINISTRADOR,
     FLG_KIT,
     VLR_TROCA,
     CURVA_ABCQ,
     CURVA_ABCV,
     CURVA_RANKQ,
     CURVA_RANKV,
     FLG_TROCA,
     COD_PROMOCAO,
     COD_LINHA_PRODUTO,
     COD_ENDERECO_PRODUTO, 
     DTA_VENCIMENTO, 
     DTA_FABRICACAO, 
     VLR_FRETE, 
     VLR_OUTROS, 
     VLR_DESPESAS, 
     VLR_SUBSTITUICAO_RETIDA, 
     VLR_ICMS_RETIDA, 
     VLR_ICMS_SUBSTITUTO)
  VALUES(
     @CODLOJA, 
     " & strItem.sCOD_PRODUTO & ",
     @NROVENDA,     " & strItem.sFLG_MOVIMENTACAO & ",
     @DTAHRAVENDA,      " & strItem.sIDE_SEQFIS & ", 
     " & strItem.sDSC_PRODUTO & ", 
     " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", 
     " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", 
     " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & ", 
     " & strItem.sCOD_VENDEDOR & ",
     " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", 
"

            ' This sets QTD_ESTOQUE, the stock after the movement. A kit item with bBaixaKit False
            ' keeps the previous stock. Otherwise an entry adds the ordered quantity and any other
            ' operation subtracts it. With a previous stock of 10 and QTD_PEDIDO 2, the three
            ' cases give 10, 12 and 8. The arithmetic is done by SQL Server when the batch runs,
            ' so a NULL previous stock gives NULL.
            If bKit AndAlso Not bBaixaKit Then
                strSqlAux += "     " & strQtaEstoqueAnt & ", 
"
            Else
                ' Any FLG_OPERACAO other than the quoted E, including NULL, takes the subtracting
                ' branch.
                If strItem.sFLG_OPERACAO = "'E'" Then
                    strSqlAux += "     " & strQtaEstoqueAnt & " + " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", 
"
                Else
                    strSqlAux += "     " & strQtaEstoqueAnt & " - " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", 
"
                End If
            End If

            ' QTD_ESTOQUE_ANTERIOR always stores the value read before the movement, whichever
            ' branch set QTD_ESTOQUE. iDIA_DURACAO is written as a plain number and is not quoted.
            ' DTA_ULT_ALTERACAO uses GETDATE(), so it records the database server's clock at
            ' execution, not the time the text was built.
            strSqlAux += "     " & strQtaEstoqueAnt & ", 
     " & strItem.sNRO_CRM & ", 
     " & strItem.sCOD_OCORRENCIA_ESTOQUE & ", 
     " & strItem.sFLG_PREMIO & ", 
     " & strItem.sSTS_ITEM_MOVIMENTACAO & ", 
     " & strItem.iDIA_DURACAO & ", 
     " & strItem.sDTA_DURACAO & ", 
     " & strItem.sIDE_MAQUINA & ", 
     " & strItem.dVLR_PMU.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_COMPRA.ToString.Replace(",", ".") & ", 
     " & strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & ",
     " & strItem.sDSC_CLASSIFICACAO & ", 
     " & strItem.sNRO_CFOP & ", 
     " & strItem.dVLR_IPI.ToString.Replace(",", ".") & ", 
     " & strItem.sCOD_TRIBUTACAO & ", 
     " & strItem.sCOD_UNIDADE & ",
     " & strItem.sCOD_SITUACAO & ",
     " & strItem.dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", 
     " & strItem.dPER_SITUACAO.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_ICMS.ToString.Replace(",", ".") & ", 
     " & strItem.sCOD_MVA & ", 
     " & strItem.dVLR_MVA.ToString.Replace(",", ".") & ", 
     " & strItem.sNRO_CGCPF & ", 
     " & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", 
     " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", 
     " & strItem.dQTD_RECEBIDO.ToString.Replace(",", ".") & ", 
     " & strItem.sCOD_ORIGEM & ", 
     " & strItem.sFLG_CGCPF & ", 
     " & strItem.sDSC_OPERACAO & ", 
     " & strItem.sCOD_PIS & ", 
     " & strItem.sFLG_PIS & ", 
     " & strItem.sCOD_COFINS & ", 
     " & strItem.sFLG_COFINS & ", 
     " & strItem.sFLG_OPERACAO & ", 
     " & strItem.dVLR_BASE.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ", 
     " & strItem.sFLG_CONTROLE & ", 
     " & strItem.sNRO_LOTE & ",
     GETDATE(), 
     " & strItem.sCOD_ADMINISTRADOR & ", 
     " & strItem.sFLG_KIT & ", 
     " & strItem.dVLR_TROCA.ToString.Replace(",", ".") & ", 
     " & strItem.sCURVA_ABCQ & ", 
     " & strItem.sCURVA_ABCV & ", 
     " & strItem.sCURVA_RANKQ & ", 
     " & strItem.sCURVA_RANKV & ",
     " & strItem.sFLG_TROCA & ",
     " & strItem.sCOD_PROMOCAO & ",
     " & strItem.sCOD_LINHA_PRODUTO & ",
     " & strItem.sCOD_ENDERECO_PRODUTO & ",
     " & strItem.sDTA_VENCIMENTO & ",
     " & strItem.sDTA_FABRICACAO & ", 
     " & strItem.dVLR_FRETE.ToString.Replace(",", ".") & ", 
     " & strItem.dVLR_OUTROS.ToString.Replace(",", ".") & ",
     " & strItem.dVLR_DESPESAS.ToString.Replace(",", ".") & ", 
     " & strItem.dVALOR_SUBSTITUICAO_RETIDA.ToString.Replace(",", ".") & ", 
     " & strItem.dVALOR_ICMS_RETIDA.ToString.Replace(",", ".") & ", 
     " & strItem.dVALOR_ICMS_SUBSTITUTO.ToString.Replace(",", ".") & ")
"
            ' The counter moves only after the whole text is built. A fragment that failed does
            ' not use up a suffix.
            iAux += 1

        Catch ex As Exception
            ' Any exception while building the text is turned into an empty return value. Callers
            ' must check for an empty string rather than catch an exception, and iAux is left as
            ' it was.
            strSqlAux = String.Empty
        End Try

        ' The text is not run here. It still contains the @ parameters that the caller has to
        ' supply before the batch can execute.
        Return strSqlAux
    End Function

End Class
