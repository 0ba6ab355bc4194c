' Builds SQL text that deletes store, order, order-item, note, transfer and tax rows, plus the
' query that reads store configuration. Each method only returns a string, and the caller runs it.
' Some methods inline their arguments as literals with quotes doubled. Others use @ names that the
' caller must bind on the command, and several share those names with builders in the Financeiro
' part, such as @NRONOTA for NRO_MOVIMENTACAO. Most methods return String.Empty when building
' fails, so callers need to check for it before execution.
Partial Public Class StringConexao

  ''' <summary>
  ''' Returns one newline-separated batch of DELETE statements. It removes every row tied to store
  ''' code scodloja from the store's stock, order, transfer, financial, lot, selection and note
  ''' tables, and finishes with the store's own TB_EMPRESAS row.
  ''' </summary>
  Public Shared Function DeleteLoja(scodloja As String) As String
    Try
      ' Doubling each quote keeps the code inside its literal; for example, O'K is written into
      ' the text as 'O''K'.
      scodloja = Replace(scodloja, "'", "''")
      ' Order matters here. Transfer items and order items are found through subqueries on
      ' TB_TRANSLOJA and TB_PEDIDO, so they must be deleted before those headers. If the headers
      ' went first, the subqueries would return nothing and the items would stay. Transfers are
      ' removed whether the store is the origin or the destination.
      DeleteLoja = "DELETE TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_OCORRENCIA WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_MVA WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_CODIGO_ALTERNATIVO WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_PRODUTO_FORNECEDOR WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_MOVIMENTACAO WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_PROMO_LOJA WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_TRANSLOJA_PRODUTO WHERE NRO_TRANSLOJA IN( " & vbNewLine & _
              "SELECT NRO_TRANSLOJA FROM TB_TRANSLOJA WHERE COD_LOJA_ORIGEM = '" & scodloja & "')" & vbNewLine & _
              "DELETE TB_TRANSLOJA_PRODUTO WHERE NRO_TRANSLOJA IN ( " & vbNewLine & _
              "SELECT NRO_TRANSLOJA FROM TB_TRANSLOJA WHERE COD_LOJA_DESTINO = '" & scodloja & "')" & vbNewLine & _
              "DELETE TB_TRANSLOJA WHERE COD_LOJA_ORIGEM = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_TRANSLOJA WHERE COD_LOJA_DESTINO = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_TITULO_FINANCEIRO WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_PEDIDO_PRODUTO WHERE IDE_PEDIDO IN(" & vbNewLine & _
              "SELECT IDE_PEDIDO FROM TB_PEDIDO WHERE COD_LOJA = '" & scodloja & "')" & vbNewLine & _
              "DELETE TB_PEDIDO_PRODUTO WHERE IDE_PEDIDO IN (" & vbNewLine & _
              "SELECT IDE_PEDIDO FROM TB_PEDIDO WHERE COD_LOJA = '" & scodloja & "')" & vbNewLine & _
              "DELETE TB_PEDIDO WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_LOTE WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_PADRAO_SELECAO WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_LINHA_PADRAO WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_ITENS_MOVIMENTACAO WHERE  COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_NOTA WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_INTER_ESTADUAL WHERE COD_LOJA = '" & scodloja & "'" & vbNewLine & _
              "DELETE TB_EMPRESAS WHERE COD_LOJA = '" & scodloja & "'"
    Catch ex As Exception
      ' An empty string is the failure result, so callers must treat it as "nothing to run" rather
      ' than as a batch.
      DeleteLoja = String.Empty
    End Try
  End Function

  Public Shared Function DeletaNfe() As String

    DeletaNfe = " DELETE TB_NFE " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_LOJA = @CODLOJA AND " & vbNewLine &
                " NRO_MODELO = @NROMODELO AND " & vbNewLine &
                " NRO_SERIE = @NROSERIE " & vbNewLine
  End Function

  ''' <summary>
  ''' A row is deleted only when all four keys match. Under the = comparison, a parameter bound to
  ''' NULL matches no row.
  ''' </summary>
  Public Shared Function Deletenota() As String
    Try
      Deletenota = " DELETE TB_NOTA " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " NRO_NOTA = @NRONOTA AND " & vbNewLine &
                   " COD_LOJA = @CODLOJA AND " & vbNewLine &
                   " NRO_CNPJ = @NROCNPJ AND " & vbNewLine &
                   " COD_RELACIONA = @CODRELACIONA "
    Catch ex As Exception
      Deletenota = String.Empty
    End Try
  End Function

  Public Shared Function DeleteNotaProduto() As String
    Try

      DeleteNotaProduto = " DELETE TB_ITENS_MOVIMENTACAO " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " NRO_MOVIMENTACAO = @NRONOTA AND " & vbNewLine &
                          " COD_LOJA = @CODLOJA AND " & vbNewLine &
                          " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO "
    Catch ex As Exception
      DeleteNotaProduto = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' IDE_PEDIDO is an Integer, so it is concatenated without quotes; for example, 42 gives
  ''' "IDE_PEDIDO = 42". The text values are quote-doubled.
  ''' </summary>
  Public Overloads Shared Function DeletaPedido(sNroPedido As String, sCodLoja As String, iIdePedido As Integer) As String
    Try
      sNroPedido = Replace(sNroPedido, "'", "''")
      sCodLoja = Replace(sCodLoja, "'", "''")

      DeletaPedido = " DELETE TB_PEDIDO " & vbNewLine &
                     " WHERE " & vbNewLine &
                     " NRO_PEDIDO = '" & sNroPedido & "' AND " & vbNewLine &
                     " IDE_PEDIDO = " & iIdePedido & " AND " & vbNewLine &
                     " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
    Catch ex As Exception
      DeletaPedido = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' This overload is keyed by supplier code instead of IDE_PEDIDO. It therefore removes every
  ''' header with that number, store and supplier, whatever their IDE_PEDIDO.
  ''' </summary>
  Public Overloads Shared Function DeletaPedido(sNroPedido As String, sCodLoja As String, sCodFab As String) As String
    Try
      sNroPedido = Replace(sNroPedido, "'", "''")
      sCodLoja = Replace(sCodLoja, "'", "''")
      sCodFab = Replace(sCodFab, "'", "''")

      DeletaPedido = " DELETE TB_PEDIDO " & vbNewLine &
                     " WHERE " & vbNewLine &
                     " NRO_PEDIDO = '" & sNroPedido & "' AND " & vbNewLine &
                     " COD_FABRICANTE = '" & sCodFab & "' AND " & vbNewLine &
                     " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
    Catch ex As Exception
      DeletaPedido = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Parameter-bound form of the first DeletaPedido overload, with the same three keys.
  ''' </summary>
  Public Shared Function DeletePed() As String
    Try

      DeletePed = " DELETE TB_PEDIDO " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " NRO_PEDIDO = @NROPEDIDO AND " & vbNewLine &
                  " IDE_PEDIDO = @IDEPEDIDO AND " & vbNewLine &
                  " COD_LOJA = @CODLOJA "
    Catch ex As Exception
      DeletePed = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Produces two statements. The first overwrites the product's pending stock in the store with
  ''' dPend, replacing it rather than subtracting. The second deletes that single order line. The
  ''' caller must compute dPend.
  ''' </summary>
  Public Shared Function DeletaPedidoProduto(sNroPedido As String, sCodLoja As String, sCodProduto As String, iIdePedido As Integer, dPend As Decimal) As String
    Try
      sNroPedido = Replace(sNroPedido, "'", "''")
      sCodLoja = Replace(sCodLoja, "'", "''")
      sCodProduto = Replace(sCodProduto, "'", "''")

      ' Decimal text follows the current culture, so a comma is turned into the dot that T-SQL
      ' expects; for example, 2,5 becomes 2.5.
      DeletaPedidoProduto = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
                            " QTA_PENDENTE = " & dPend.ToString().Replace(",", ".") & vbNewLine &
                            " WHERE " & vbNewLine &
                            " COD_PRODUTO = '" & sCodProduto & "' AND " & vbNewLine &
                            " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
      ' Appended to the same string, so both statements run in one batch with the update first.
      DeletaPedidoProduto = DeletaPedidoProduto & " DELETE TB_PEDIDO_PRODUTO " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " NRO_PEDIDO = '" & sNroPedido & "' AND " & vbNewLine &
                            " IDE_PEDIDO = " & iIdePedido & " AND " & vbNewLine &
                            " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                            " COD_PRODUTO = '" & sCodProduto & "' " & vbNewLine
    Catch ex As Exception
      DeletaPedidoProduto = String.Empty
    End Try
  End Function

  Public Overloads Shared Function DeletePedidoProduto(iCount As Integer) As String
    Try

      ' The existence check reads with NOLOCK, and the DELETE repeats the same five conditions.
      ' When no line matches, nothing runs.
      DeletePedidoProduto = "IF EXISTS (SELECT COD_PRODUTO FROM TB_PEDIDO_PRODUTO (NOLOCK) " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " COD_PRODUTO = @CODPRODUTO" & iCount & " AND " & vbNewLine &
                            " IDE_PEDIDO = @IDEPEDIDO" & iCount & " AND " & vbNewLine &
                            " NRO_PEDIDO = @NROPEDIDO" & iCount & " AND " & vbNewLine &
                            " COD_LOJA = @CODLOJA" & iCount & " AND " & vbNewLine &
                            " NRO_CFOP = @NROCFOP" & iCount & ") " & vbNewLine &
                            "BEGIN " & vbNewLine &
                            " DELETE  TB_PEDIDO_PRODUTO " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " COD_PRODUTO = @CODPRODUTO" & iCount & " AND " & vbNewLine &
                            " IDE_PEDIDO = @IDEPEDIDO" & iCount & " AND " & vbNewLine &
                            " NRO_PEDIDO = @NROPEDIDO" & iCount & " AND " & vbNewLine &
                            " COD_LOJA = @CODLOJA" & iCount & " AND " & vbNewLine &
                            " NRO_CFOP = @NROCFOP" & iCount & "  " & vbNewLine &
                            " END " & vbNewLine
    Catch ex As Exception
      DeletePedidoProduto = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Releases the pending stock for every line of an order, deletes those lines, and returns a
  ''' single RETORNO column describing what was released.
  ''' </summary>
  Public Shared Function DeletePedProd() As String
    Try

      ' @RETORNO collects a text log. It is declared first because the header text, the loop and
      ' the final SELECT all write or read it.
      DeletePedProd = " DECLARE @CODPRODUTO VARCHAR(20), @QTAPEDIDO DECIMAL(18,4), @RETORNO VARCHAR(MAX) " & vbNewLine
      ' For each line, pending stock above the ordered quantity is reduced by that quantity, and
      ' any other case sets it to 0. For example, pending 10 with ordered 4 gives 6, while pending
      ' 3 with ordered 4 gives 0 rather than -1. A NULL pending value or a missing stock row fails
      ' the > test and takes the ELSE. With a missing row, that UPDATE changes nothing. A NULL
      ' QTA_PEDIDA counts as 0.
      DeletePedProd = DeletePedProd & "  " & vbNewLine &
           " DECLARE MEUCURSOR CURSOR FOR  " & vbNewLine &
           "  SELECT COD_PRODUTO, ISNULL(QTA_PEDIDA,0) AS QTA_PEDIDO " & vbNewLine &
           "  FROM  TB_PEDIDO_PRODUTO " & vbNewLine &
                                           "  WHERE  " & vbNewLine &
               "  IDE_PEDIDO = @IDEPEDIDO AND " & vbNewLine &
               "  NRO_PEDIDO = @NROPEDIDO AND  " & vbNewLine &
               "  COD_LOJA = @CODLOJA " & vbNewLine &
                                           "   " & vbNewLine &
                                           " SELECT @RETORNO = 'COD_LOJA = ' + CONVERT(VARCHAR,@CODLOJA) + ' NRO_PEDIDO = ' + CONVERT(VARCHAR,@NROPEDIDO) + ' IDE_PEDIDO = ' + CONVERT(VARCHAR,@IDEPEDIDO) " & vbNewLine &
           " OPEN MEUCURSOR " & vbNewLine &
           "  " & vbNewLine &
           " FETCH NEXT FROM MEUCURSOR INTO @CODPRODUTO, @QTAPEDIDO " & vbNewLine &
           "  " & vbNewLine &
           " WHILE @@FETCH_STATUS = 0  " & vbNewLine &
           " BEGIN  " & vbNewLine &
           "            SELECT @RETORNO = @RETORNO + ' --> ' " & vbNewLine &
           "       IF (SELECT QTA_PENDENTE FROM TB_PRODUTO_ESTOQUE " & vbNewLine &
           " WHERE " & vbNewLine &
           " COD_PRODUTO = @CODPRODUTO AND " & vbNewLine &
           " COD_LOJA = @CODLOJA) > @QTAPEDIDO " & vbNewLine &
           "       BEGIN " & vbNewLine &
           "             UPDATE TB_PRODUTO_ESTOQUE SET QTA_PENDENTE = QTA_PENDENTE - @QTAPEDIDO  " & vbNewLine &
                                                                             " " & vbTab & vbTab & vbTab & vbTab & "     WHERE  " & vbNewLine &
                                                                             " " & vbTab & vbTab & vbTab & vbTab & "COD_PRODUTO =  @CODPRODUTO AND  " & vbNewLine &
                                                                             " " & vbTab & vbTab & vbTab & vbTab & "COD_LOJA = @CODLOJA " & vbNewLine &
           "            SELECT @RETORNO = @RETORNO + 'COD_PRODUTO = ' + @CODPRODUTO + ' QTD_EST = ' + CONVERT(VARCHAR,@QTAPEDIDO) " & vbNewLine &
           "       END " & vbNewLine &
           "       ELSE " & vbNewLine &
           "       BEGIN" & vbNewLine &
           "             UPDATE TB_PRODUTO_ESTOQUE SET QTA_PENDENTE = 0  " & vbNewLine &
                                                                             " " & vbTab & vbTab & vbTab & vbTab & "     WHERE  " & vbNewLine &
                                                                             " " & vbTab & vbTab & vbTab & vbTab & "COD_PRODUTO =  @CODPRODUTO AND  " & vbNewLine &
                                                                             " " & vbTab & vbTab & vbTab & vbTab & "COD_LOJA = @CODLOJA " & vbNewLine &
           "             SELECT @RETORNO = @RETORNO + 'COD_PRODUTO = ' + @CODPRODUTO + ' QTD_EST = ' + CONVERT(VARCHAR,@QTAPEDIDO) " & vbNewLine &
           "       END " & vbNewLine &
           "    FETCH NEXT FROM MEUCURSOR INTO @CODPRODUTO, @QTAPEDIDO " & vbNewLine &
           " END " & vbNewLine &
           "  " & vbNewLine &
           " CLOSE MEUCURSOR " & vbNewLine &
           " DEALLOCATE MEUCURSOR " & vbNewLine

      ' The lines are deleted only after the cursor is closed, because the cursor reads these same
      ' lines. Deleting first would release no stock.
      DeletePedProd = DeletePedProd & " DELETE TB_PEDIDO_PRODUTO " & vbNewLine &
                      " WHERE " & vbNewLine &
                      " NRO_PEDIDO = @NROPEDIDO AND " & vbNewLine &
                      " IDE_PEDIDO = @IDEPEDIDO AND " & vbNewLine &
                      " COD_LOJA = @CODLOJA " & vbNewLine

      ' A NULL @RETORNO is reported as 'NENHUM'. Under SQL Server's default null-concatenation
      ' setting, a NULL key parameter makes the whole log NULL.
      DeletePedProd = DeletePedProd & " SELECT ISNULL(@RETORNO,'NENHUM') AS RETORNO " & vbNewLine

    Catch ex As Exception
      DeletePedProd = String.Empty
    End Try
  End Function
  ''' <summary>
  ''' Deletes a PIS row only when both the code and the flag match the bound values.
  ''' </summary>
  Public Shared Function DeletePis() As String
    Try
      DeletePis = " DELETE TB_PIS " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_PIS = @CODPIS AND " & vbNewLine &
                " FLAG_PIS = @FLAGPIS "
    Catch ex As Exception
      DeletePis = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Deletes only the TB_TRANSLOJA header chosen by flag and number. It does not touch
  ''' TB_TRANSLOJA_PRODUTO.
  ''' </summary>
  Public Shared Function DeleteTrans() As String
    Try

      DeleteTrans = " DELETE FROM TB_TRANSLOJA" & vbNewLine &
                     " WHERE " & vbNewLine &
                     " FLAG_TRANSLOJA = @FLAGTRANSLOJA AND " & vbNewLine &
                     " NRO_TRANSLOJA = @NROTRANSLOJA"
    Catch ex As Exception
      DeleteTrans = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Inline form keyed by origin store. The transfer number is compared as quoted text, and a
  ''' transfer where the store is only the destination is not matched.
  ''' </summary>
  Public Shared Function DeleteTransLoja(sCodLoja As String, sNroTransloja As String) As String
    Try
      sCodLoja = Replace(sCodLoja, "'", "''")
      sNroTransloja = Replace(sNroTransloja, "'", "''")
      DeleteTransLoja = " DELETE FROM TB_TRANSLOJA" & vbNewLine &
                        " WHERE " & vbNewLine &
           " COD_LOJA_ORIGEM = '" & sCodLoja & "' AND " & vbNewLine &
                        " NRO_TRANSLOJA = '" & sNroTransloja & "' "
    Catch ex As Exception
      DeleteTransLoja = String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Reads store configuration. ISNULL supplies defaults such as QTD_PARCELA 1, NRO_DIAS_BACKUP
  ''' 365, COD_REGIME '3' and FLG_TROCO 'D'. The left join to TB_DOWN gives a NULL INF_VERSAO for
  ''' stores without a row there, and a store with several TB_DOWN rows is returned once per row.
  ''' </summary>
  Public Shared Function Empresas(sCodLoja As String) As String
    Try
      ' QTD_FALTA is 0 when DTA_SENHA lies in the future. Otherwise it is QTD_DIAS minus the days
      ' elapsed since DTA_SENHA. For example, 30 days with DTA_SENHA 10 days ago gives 20, 40 days
      ' ago gives -10, and a NULL date gives QTD_DIAS.
      Empresas = " SELECT  " & vbNewLine &
            " TB_EMPRESAS.COD_LOJA, " & vbNewLine &
            " DSC_LOJA, " & vbNewLine &
            " DTA_ULT_ALTERACAO, " & vbNewLine &
            " FLAG_EMPRESA, " & vbNewLine &
            " COD_GRUPO, " & vbNewLine &
            " ISNULL(QTD_PARCELAS,1) AS QTD_PARCELA, " & vbNewLine &
            " DSC_RAZAO_SOCIAL, " & vbNewLine &
            " NRO_CNPJ, " & vbNewLine &
            " NRO_IMOVEL, " & vbNewLine &
            " DSC_BAIRRO, " & vbNewLine &
            " DSC_ENDERECO, " & vbNewLine &
            " NRO_CEP, " & vbNewLine &
            " DSC_MUNICIPIO, " & vbNewLine &
            " NRO_DDD, " & vbNewLine &
            " NRO_TELEFONE, " & vbNewLine &
            " ISNULL(UF,'') AS UF, " & vbNewLine &
            " DSC_INSCRICAO_ESTADUAL, " & vbNewLine &
            " DSC_EMAIL, " & vbNewLine &
            " DSC_FANTASIA, " & vbNewLine &
            " DSC_COMPLEMENTO, " & vbNewLine &
            " COD_RAMO, " & vbNewLine &
            " COD_VERSAO, " & vbNewLine &
            " COD_USUARIO, " & vbNewLine &
            " ISNULL(DTA_FATURAMENTO,GETDATE()) AS DTA_FATURAMENTO, " & vbNewLine &
            " DTA_FATURAMENTO_ANTERIOR, " & vbNewLine &
            " ISNULL(FLG_TROCO,'D') AS FLG_TROCO, " & vbNewLine &
            " FLG_KIT, " & vbNewLine &
            " FLG_CODIGO_CLIENTE, " & vbNewLine &
            " FLG_CODIGO_DEPENDENTE, " & vbNewLine &
            " FLG_COMPRA_CLIENTE, " & vbNewLine &
            " FLG_SOMA_QUANTIDADE, " & vbNewLine &
            " FLG_CONFIRMA_ORCAMENTO, " & vbNewLine &
            " FLG_SOBRE_DESCONTO, " & vbNewLine &
            " FLG_CODIGO_PRODUTO, " & vbNewLine &
            " FLG_CODIGO_FORNECEDOR, " & vbNewLine &
            " FLG_CODIGO_ORCAMENTO, " & vbNewLine &
            " FLG_CADASTRO_PRODUTO, " & vbNewLine &
            " ISNULL(IDE_CASAS_QUANTIDADE,0) AS IDE_CASAS_QUANTIDADE, " & vbNewLine &
            " ISNULL(IDE_CASAS_VALOR,0) AS IDE_CASAS_VALOR, " & vbNewLine &
            " FLG_MARGEM_FIXO, " & vbNewLine &
            " FLG_SEM_ESTOQUE, " & vbNewLine &
            " FLG_ARREDONDAMENTO, " & vbNewLine &
            " ISNULL(PER_ACRESCIMO,0) AS PER_ACRESCIMO, " & vbNewLine &
            " FLG_ACRESCIMO, " & vbNewLine &
            " FLG_TIPO_ACRESCIMO, " & vbNewLine &
            " ISNULL(NRO_DIAS_BACKUP,365) AS NRO_DIAS_BACKUP, " & vbNewLine &
            " NRO_DIAS_ORCAMENTO, " & vbNewLine &
            " PER_MAXIMO_PRECO, " & vbNewLine &
            " DTA_FATURAMENTO, " & vbNewLine &
            " COD_DESCONTO_VENDEDOR, " & vbNewLine &
            " COD_TABELA_PADRAO, " & vbNewLine &
            " FLG_COMISSAO, " & vbNewLine &
            " FLG_QUANTIDADE, " & vbNewLine &
            " FLG_ESTOQUE, " & vbNewLine &
            " SMTP_EMAIL, " & vbNewLine &
            " CONVERT(VARCHAR,PWD_EMAIL) AS PWD_EMAIL, " & vbNewLine &
            " ISNULL(NRO_PORTA,0) AS NRO_PORTA, " & vbNewLine &
            " DSC_PRAZO, " & vbNewLine &
            " DSC_AVISTA, " & vbNewLine &
            " FLG_RECEPCAO, " & vbNewLine &
            " NRO_INICIAL, " & vbNewLine &
            " GETDATE() AS DTA_ATUAL, " & vbNewLine &
            " FLG_ATUALIZA_LOJAS, " & vbNewLine &
            " FLG_PRECO, " & vbNewLine &
            " NRO_IP, " & vbNewLine &
            " DSC_BANCO, " & vbNewLine &
            " DSC_USUARIO, " & vbNewLine &
            " PWD_BANCO, " & vbNewLine &
            " ISNULL(COD_REGIME,'3') AS COD_REGIME, " & vbNewLine &
            " ISNULL(FLG_FISCAL,'B') AS FLG_FISCAL, " & vbNewLine &
            " DTA_SENHA, " & vbNewLine &
            " ISNULL(QTD_USUARIOS,0) AS QTD_USUARIOS, " & vbNewLine &
            " ISNULL(QTD_DIAS,0) AS QTD_DIAS, " & vbNewLine &
            " CASE " &
            " WHEN DATEDIFF(DAY, ISNULL(DTA_SENHA,GETDATE()), GETDATE()) < 0 " &
            " THEN 0 " &
            vbNewLine &
            " ELSE (ISNULL(QTD_DIAS,0) - CASE WHEN DATEDIFF(DAY,GETDATE(),ISNULL(DTA_SENHA,GETDATE())) < 0 " &
            " THEN DATEDIFF(DAY,GETDATE(),ISNULL(DTA_SENHA,GETDATE())) * -1 " &
            " ELSE DATEDIFF(DAY,GETDATE(),ISNULL(DTA_SENHA,GETDATE())) END ) " & vbNewLine &
            " END AS QTD_FALTA," & vbNewLine &
            " D.INF_VERSAO, " & vbNewLine &
            " ISNULL(FLG_ORCAMENTO,'S') AS FLG_ORCAMENTO, " & vbNewLine &
            " ISNULL(COD_PERFIL,'') AS COD_PERFIL, " & vbNewLine &
            " ISNULL(DSC_MAQUINA,'') AS DSC_MAQUINA, " & vbNewLine &
            " ISNULL(DSC_CONTATO,'') AS DSC_CONTATO, " & vbNewLine &
            " ISNULL(COD_VERSAO_COFINS,'') AS COD_VERSAO_COFINS, " & vbNewLine &
            " GETDATE() AS DTA_ATUAL " & vbNewLine &
            " FROM TB_EMPRESAS " & vbNewLine &
            " LEFT OUTER JOIN TB_DOWN D ON " & vbNewLine &
            " D.COD_LOJA = TB_EMPRESAS.COD_LOJA " & vbNewLine
      ' An empty code leaves out the WHERE clause, so every store is returned. A Nothing argument
      ' throws on ToString and ends in the Catch below.
      If sCodLoja.ToString() <> String.Empty Then
        Empresas = Empresas & " WHERE " & vbNewLine &
                   " TB_EMPRESAS.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbNewLine
      End If
      ' Appended after the optional filter, so results are ordered by store description either
      ' way.
      Empresas = Empresas & " ORDER BY DSC_LOJA "
    Catch ex As Exception
      ' Reached when sCodLoja is Nothing, among other failures, so the caller receives an empty
      ' command text.
      Empresas = String.Empty
    End Try
  End Function

End Class
