' Builds the SQL text that the financial and fiscal routines hand to SQL Server: fiscal coupon
' records, a state code lookup, the supplier price list, financial titles, order and order item
' updates, stock lots and movement items. Every function is Shared, keeps no state and only
' returns SQL text; none of them opens a connection or runs a command. Most statements use named @
' parameters that the caller must bind on the command before executing it, while UF and
' AtualizaPedidoProduto embed their arguments as literals with single quotes doubled. Each Catch
' block returns String.Empty, so callers should treat an empty result as "no statement".
Imports Auxiliares
Imports System.Data.SqlClient

Partial Public Class StringConexao

  ''' <summary>
  ''' Returns one of two statements for TB_CFEC, chosen by stipo. Only the exact value "C" selects
  ''' the existence-checked insert-or-update that records a cancellation. Any other value, including
  ''' Nothing (which VB compares as an empty string), selects a plain insert that records the access
  ''' key and protocol.
  ''' </summary>
  Public Shared Function UpdateCfe(ByVal stipo As String) As String
    Try
      ' In the "C" batch, a sale is identified by store, sale date-time and sale number. The same
      ' three parameters drive both the IF NOT EXISTS test and the UPDATE filter, so they must be
      ' bound identically for the two branches to refer to the same row.
      If stipo = "C" Then
        ' When no row exists yet, a full row is inserted with the cancellation key and number, and
        ' DTA_CANCELAMENTO is stamped with the server's GETDATE(). When a row does exist, only the
        ' status and the three cancellation columns change; serial, model, control, CNPJ and
        ' discount keep their stored values. The column NRO_CNPJ is fed from @NROCNPJCPF, so the
        ' caller binds that name, not one matching the column.
        Return "IF NOT EXISTS(SELECT NRO_VENDA FROM TB_CFEC " & vbCrLf &
              "              WHERE COD_LOJA=@CODLOJA " & vbCrLf &
              "                    AND DTA_HRA_VENDA=@DTAHRAVENDA" & vbCrLf &
              "                    AND NRO_VENDA=@NROVENDA) " & vbCrLf &
              "BEGIN" & vbCrLf &
              "  INSERT INTO TB_CFEC " & vbCrLf &
              "     (COD_LOJA," & vbCrLf &
              "     DTA_HRA_VENDA," & vbCrLf &
              "     NRO_VENDA," & vbCrLf &
              "     NRO_SERIE," & vbCrLf &
              "     NRO_MODELO," & vbCrLf &
              "     NRO_CONTROLE," & vbCrLf &
              "     KEY_CANCELAMENTO," & vbCrLf &
              "     NRO_CANCELAMENTO," & vbCrLf &
              "     DTA_CANCELAMENTO," & vbCrLf &
              "     NRO_CNPJ," & vbCrLf &
              "     VLR_DESC," & vbCrLf &
              "     STS_CFEC, NRO_FABRICACAO)" & vbCrLf &
              "  VALUES" & vbCrLf &
              "     (@CODLOJA," & vbCrLf &
              "     @DTAHRAVENDA," & vbCrLf &
              "     @NROVENDA," & vbCrLf &
              "     @NROSERIE," & vbCrLf &
              "     @NROMODELO," & vbCrLf &
              "     @NROCONTROLE," & vbCrLf &
              "     @KEYCANCELAMENTO," & vbCrLf &
              "     @NROCANCELAMENTO," & vbCrLf &
              "     GETDATE()," & vbCrLf &
              "     @NROCNPJCPF," & vbCrLf &
              "     @VLRDESC," & vbCrLf &
              "     @STSCFEC, @NROFABRICACAO)" & vbCrLf &
              "END" & vbCrLf &
              "ELSE" & vbCrLf &
              "BEGIN" & vbCrLf &
              "  " & vbTab & "UPDATE TB_CFEC SET " & vbCrLf &
              "           STS_CFEC=@STSCFEC," & vbCrLf &
              "           KEY_CANCELAMENTO=@KEYCANCELAMENTO," & vbCrLf &
              "           NRO_CANCELAMENTO=@NROCANCELAMENTO," & vbCrLf &
              "           DTA_CANCELAMENTO=GETDATE()" & vbCrLf &
              "        WHERE COD_LOJA=@CODLOJA" & vbCrLf &
              "              AND DTA_HRA_VENDA=@DTAHRAVENDA" & vbCrLf &
              "              AND NRO_VENDA=@NROVENDA" & vbCrLf &
              "END" & vbCrLf
      Else
        ' Non-"C" path: a single INSERT with no existence check, unlike the "C" branch. It fills
        ' KEY_ACESSO and NRO_PROTOCOLO instead of the cancellation columns and leaves
        ' DTA_CANCELAMENTO unset. Twelve parameters are needed, with @NROCNPJCPF again feeding
        ' NRO_CNPJ.
        Return "  INSERT INTO TB_CFEC " & vbCrLf &
              "     (COD_LOJA," & vbCrLf &
              "     DTA_HRA_VENDA," & vbCrLf &
              "     NRO_VENDA," & vbCrLf &
              "     NRO_SERIE," & vbCrLf &
              "     NRO_MODELO," & vbCrLf &
              "     NRO_CONTROLE," & vbCrLf &
              "     KEY_ACESSO," & vbCrLf &
              "     NRO_PROTOCOLO," & vbCrLf &
              "     NRO_FABRICACAO," & vbCrLf &
              "     NRO_CNPJ," & vbCrLf &
              "     VLR_DESC," & vbCrLf &
              "     STS_CFEC)" & vbCrLf &
              "  VALUES" & vbCrLf &
              "     (@CODLOJA," & vbCrLf &
              "     @DTAHRAVENDA," & vbCrLf &
              "     @NROVENDA," & vbCrLf &
              "     @NROSERIE," & vbCrLf &
              "     @NROMODELO," & vbCrLf &
              "     @NROCONTROLE," & vbCrLf &
              "     @KEYACESSO," & vbCrLf &
              "     @NROPROTOCOLO," & vbCrLf &
              "     @NROFABRICACAO," & vbCrLf &
              "     @NROCNPJCPF," & vbCrLf &
              "     @VLRDESC," & vbCrLf &
              "     @STSCFEC)" & vbCrLf
      End If
    Catch ex As Exception
      ' An empty string is the failure value shared by every builder in this class.
      Return String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Looks up COD_UF for a state abbreviation by placing sUf directly in the SQL as a quoted
  ''' literal rather than as a parameter. Doubling each single quote keeps the value inside the
  ''' literal: for example SP gives WHERE UF = 'SP', and O'X gives WHERE UF = 'O''X'. The input is
  ''' not trimmed, so surrounding spaces become part of the compared value.
  ''' </summary>
  Public Shared Function UF(sUf As String) As String
    Try
      Return "SELECT  COD_UF " & vbCrLf &
             "  FROM TB_UF " & vbCrLf &
             " WHERE   UF = '" & Replace(sUf, "'", "''") & "'"


    Catch ex As Exception
      Return String.Empty
    End Try
  End Function
  ''' <summary>
  ''' Lists manufacturers whose FLAG_PRECO is 'S', with the state description and the manufacturer
  ''' type description attached. Both joins are LEFT OUTER, so a manufacturer with no matching TB_UF
  ''' row or type row still appears, with NULL in DSC_UF or DSC_TIPO_FABRICANTE. Rows are sorted by
  ''' trade name, and the query takes no parameters.
  ''' </summary>
  Public Shared Function PrecoFornecedor() As String
    Try
      Return " SELECT " & vbCrLf &
             " TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf &
             " TB_FABRICANTE.COD_INTERNO, " & vbCrLf &
             " TB_FABRICANTE.DSC_BAIRRO, " & vbCrLf &
             " TB_FABRICANTE.DSC_ESPECIALISTA, " & vbCrLf &
             " TB_FABRICANTE.DSC_ENDERECO, " & vbCrLf &
             " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
             " TB_FABRICANTE.DSC_MUNICIPIO, " & vbCrLf &
             " TB_FABRICANTE.DSC_RAZAO, " & vbCrLf &
             " TB_FABRICANTE.COD_ORGAO, " & vbCrLf &
             " TB_FABRICANTE.COD_ORGAOUF, " & vbCrLf &
             " TB_FABRICANTE.NRO_CEP, " & vbCrLf &
             " TB_FABRICANTE.CNPJCPF, " & vbCrLf &
             " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & vbCrLf &
             " TB_FABRICANTE.DTA_VALIDADE, " & vbCrLf &
             " TB_FABRICANTE.DDD_FAX, " & vbCrLf &
             " TB_FABRICANTE.NRO_FAX, " & vbCrLf &
             " TB_FABRICANTE.DDD_TELEFONE, " & vbCrLf &
             " TB_FABRICANTE.NRO_TELEFONE, " & vbCrLf &
             " TB_FABRICANTE.STATUS_FABRICANTE, " & vbCrLf &
             " TB_FABRICANTE.COD_TIPO_FABRICANTE, " & vbCrLf &
             " TB_FABRICANTE.FLAG_PRECO, " & vbCrLf &
             " TB_FABRICANTE.FLAG_PEDIDO, " & vbCrLf &
             " TB_FABRICANTE.FLAG_NOTA, " & vbCrLf &
             " TB_FABRICANTE.FLAG_SISTEMA_PRECO, " & vbCrLf &
             " TB_FABRICANTE.FLAG_SISTEMA_PEDIDO, " & vbCrLf &
             " TB_FABRICANTE.FLAG_SISTEMA_NOTA, " & vbCrLf &
             " TB_FABRICANTE.DSC_PRECO, " & vbCrLf &
             " TB_FABRICANTE.DSC_PRECO, " & vbCrLf &
             " TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & vbCrLf &
             " TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & vbCrLf &
             " TB_FABRICANTE.DSC_NOTA, " & vbCrLf &
             " TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & vbCrLf &
             " TB_FABRICANTE.DDD_CELULAR, " & vbCrLf &
             " TB_FABRICANTE.NRO_CELULAR," & vbCrLf &
             " TB_FABRICANTE.NRO_AGENCIA, " & vbCrLf &
             " TB_FABRICANTE.NRO_CONTA, " & vbCrLf &
             " TB_FABRICANTE.DSC_EMAIL, " & vbCrLf &
             " TB_FABRICANTE.DSC_SITE, " & vbCrLf &
             " TB_FABRICANTE.UF, " & vbCrLf &
             " TB_FABRICANTE.NRO_BANCO, " & vbCrLf &
             " TB_FABRICANTE.FLAG_CONSIGNADO, " & vbCrLf &
             " TB_TIPO_FABRICANTE.DSC_TIPO_FABRICANTE, " & vbCrLf &
             " TB_UF.DSC_UF " & vbCrLf &
             " FROM TB_FABRICANTE " & vbCrLf &
             " LEFT OUTER JOIN TB_UF ON " & vbCrLf &
             " TB_UF.UF = TB_FABRICANTE.UF " & vbCrLf &
             " LEFT OUTER JOIN TB_TIPO_FABRICANTE ON " & vbCrLf &
             " TB_FABRICANTE.COD_TIPO_FABRICANTE = " & vbCrLf &
             " TB_TIPO_FABRICANTE.COD_TIPO_FABRICANTE " & vbCrLf &
             " WHERE " & vbCrLf &
             " TB_FABRICANTE.FLAG_PRECO = 'S' " & vbCrLf &
             " ORDER BY DSC_FANTASIA "

    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Builds an upsert batch for one installment of a financial title by assigning to the function
  ''' name in three pieces: the existence test, the INSERT branch and the UPDATE branch. The pieces
  ''' only form valid T-SQL when all three are appended in this order, because the BEGIN/END and
  ''' ELSE pairs span the assignments.
  ''' </summary>
  Public Shared Function AtuaFinanceiro() As String
    Try
      ' A title installment is matched on title number, order, store, related code (bound as
      ' @CODFABRICANTE), flag and current installment number. Here the flag is fixed to 'F', while
      ' the INSERT value and the UPDATE filter take it from @FLGTITULOFINANCEIRO.
      AtuaFinanceiro = " IF NOT EXISTS ( SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE " & vbCrLf &
             "                                                                NRO_TITULO_FINANCEIRO = @NROTITULO AND " & vbCrLf &
             "                                                                NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
             "                                                                COD_LOJA = @CODLOJA AND " & vbCrLf &
             "                                                                COD_RELACIONADO = @CODFABRICANTE AND " & vbCrLf &
             "                                                                FLG_TITULO_FINANCEIRO = 'F' AND " & vbCrLf &
             "                                                                NRO_PARCELA_ATUAL = @NROPARATU) " & vbCrLf &
             "BEGIN " & vbCrLf
      ' Insert branch. Several parameter names differ from their columns: @NROCPFCNPJ fills
      ' NRO_CGCPF, @VLRNMMOR fills VLR_ACRESCIMO, @VLRNMMUL fills VLR_JUROS, @DTAPGTIT fills
      ' DTA_PAGAMENTO and @CODSLD fills COD_SALDO. COD_PLANO_CONTAS is always 'PD'. SQL Server
      ' compiles the whole batch, so @DTATITULOFINANCEIRO and @NROTITULOGERADO must be bound even
      ' when the row already exists and only the UPDATE runs.
      AtuaFinanceiro = AtuaFinanceiro & "        INSERT INTO TB_TITULO_FINANCEIRO( " & vbCrLf &
             "                          DTA_TITULO_FINANCEIRO, " & vbCrLf &
             "                          COD_BANCO, " & vbCrLf &
             "                          NRO_CGCPF, " & vbCrLf &
             "                          COD_LOJA, " & vbCrLf &
             "                          COD_BAIXA, " & vbCrLf &
             "                          FLG_DATA_FIXA, " & vbCrLf &
             "                          DTA_PAGAMENTO_ANTERIOR, " & vbCrLf &
             "                          DTA_PAGAMENTO, " & vbCrLf &
             "                          DTA_VENCIMENTO, " & vbCrLf &
             "                          DTA_EMISSAO, " & vbCrLf &
             "                          DSC_OBSERVACAO, " & vbCrLf &
             "                          NRO_DOCUMENTO_PAGO, " & vbCrLf &
             "                          NRO_TITULO_BANCARIO, " & vbCrLf &
             "                          NRO_TITULO_FINANCEIRO, " & vbCrLf &
             "                          NRO_PARCELA, " & vbCrLf &
             "                          NRO_PARCELA_ATUAL, " & vbCrLf &
             "                          NRO_PERIODO, " & vbCrLf &
             "                          STS_TITULO_FINANCEIRO, " & vbCrLf &
             "                          FLG_CTA, " & vbCrLf &
             "                          FLG_SERVICO, " & vbCrLf &
             "                          VLR_DESCONTO, " & vbCrLf &
             "                          VLR_ACRESCIMO, " & vbCrLf &
             "                          VLR_JUROS, " & vbCrLf &
             "                          VLR_TITULO, " & vbCrLf &
             "                          VLR_PAGAMENTO, " & vbCrLf &
             "                          COD_RELACIONADO, " & vbCrLf &
             "                          FLG_TITULO_FINANCEIRO, " & vbCrLf &
             "                          NRO_PEDIDO, " & vbCrLf &
             "                          VLR_PEDIDO, " & vbCrLf &
             "                          COD_SALDO, " & vbCrLf &
             "                          COD_PLANO_CONTAS, " & vbCrLf &
             "                          NRO_TITULO_GERADO) " & vbCrLf &
             "                             VALUES ( " & vbCrLf &
             "                          @DTATITULOFINANCEIRO, " & vbCrLf &
             "                          @CODBANCO, " & vbCrLf &
             "                          @NROCPFCNPJ, " & vbCrLf &
             "                          @CODLOJA, " & vbCrLf &
             "                          @CODBAIXA, " & vbCrLf &
             "                          @FLAGDTFIX, " & vbCrLf &
             "                          @DTAPGANT, " & vbCrLf &
             "                          @DTAPGTIT, " & vbCrLf &
             "                          @DTAVENCIMENTO, " & vbCrLf &
             "                          @DTAEMISSAO, " & vbCrLf &
             "                          @DSCOBSERVACAO, " & vbCrLf &
             "                          @NRODOCPG, " & vbCrLf &
             "                          @NROTITULOBANCARIO, " & vbCrLf &
             "                          @NROTITULO, " & vbCrLf &
             "                          @NROPARCELA, " & vbCrLf &
             "                          @NROPARATU, " & vbCrLf &
             "                          @NROPERIODO, " & vbCrLf &
             "                          @STATUSFINANCEIRO, " & vbCrLf &
             "                          @FLAGCTA, " & vbCrLf &
             "                          @FLAGSERVICO, " & vbCrLf &
             "                          @VLRDESC, " & vbCrLf &
             "                          @VLRNMMOR, " & vbCrLf &
             "                          @VLRNMMUL, " & vbCrLf &
             "                          @VLRTITULO, " & vbCrLf &
             "                          @VALORPGT, " & vbCrLf &
             "                          @CODFABRICANTE, " & vbCrLf &
             "                          @FLGTITULOFINANCEIRO, " & vbCrLf &
             "                          @NROPEDIDO, " & vbCrLf &
             "                          @VLRPEDIDO, " & vbCrLf &
             "                          @CODSLD, " & vbCrLf &
             "                          'PD', " & vbCrLf &
             "                          @NROTITULOGERADO) " & vbCrLf &
             " END " & vbCrLf
      ' Update branch. It rewrites every value column but leaves DTA_TITULO_FINANCEIRO,
      ' COD_PLANO_CONTAS and NRO_TITULO_GERADO as first inserted, and does not touch any key
      ' column. Setting NRO_TITULO_FINANCEIRO and NRO_PARCELA_ATUAL to the same values used in the
      ' WHERE clause leaves them unchanged.
      AtuaFinanceiro = AtuaFinanceiro & "ELSE " & vbCrLf &
             " BEGIN " & vbCrLf &
             "          UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf &
             "                   COD_BANCO = @CODBANCO, " & vbCrLf &
             "                   NRO_CGCPF = @NROCPFCNPJ, " & vbCrLf &
             "                   COD_BAIXA = @CODBAIXA, " & vbCrLf &
             "                   FLG_DATA_FIXA = @FLAGDTFIX, " & vbCrLf &
             "                   DTA_PAGAMENTO_ANTERIOR = @DTAPGANT, " & vbCrLf &
             "                   DTA_PAGAMENTO = @DTAPGTIT, " & vbCrLf &
             "                   DTA_VENCIMENTO = @DTAVENCIMENTO, " & vbCrLf &
             "                   DTA_EMISSAO = @DTAEMISSAO, " & vbCrLf &
             "                   DSC_OBSERVACAO = @DSCOBSERVACAO, " & vbCrLf &
             "                   NRO_DOCUMENTO_PAGO = @NRODOCPG, " & vbCrLf &
             "                   NRO_TITULO_BANCARIO = @NROTITULOBANCARIO, " & vbCrLf &
             "                   NRO_TITULO_FINANCEIRO = @NROTITULO, " & vbCrLf &
             "                   NRO_PARCELA = @NROPARCELA, " & vbCrLf &
             "                   NRO_PARCELA_ATUAL = @NROPARATU, " & vbCrLf &
             "                   NRO_PERIODO = @NROPERIODO, " & vbCrLf &
             "                   STS_TITULO_FINANCEIRO = @STATUSFINANCEIRO, " & vbCrLf &
             "                   FLG_CTA = @FLAGCTA, " & vbCrLf &
             "                   FLG_SERVICO = @FLAGSERVICO, " & vbCrLf &
             "                   VLR_DESCONTO = @VLRDESC, " & vbCrLf &
             "                   VLR_ACRESCIMO = @VLRNMMOR, " & vbCrLf &
             "                   VLR_JUROS = @VLRNMMUL, " & vbCrLf &
             "                   VLR_TITULO = @VLRTITULO, " & vbCrLf &
             "                   VLR_PAGAMENTO = @VALORPGT, " & vbCrLf &
             "                   VLR_PEDIDO = @VLRPEDIDO, " & vbCrLf &
             "                   COD_SALDO =  @CODSLD " & vbCrLf &
             "                      WHERE " & vbCrLf &
             "                   NRO_TITULO_FINANCEIRO = @NROTITULO AND " & vbCrLf &
             "                   NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
             "                   COD_LOJA = @CODLOJA AND " & vbCrLf &
             "                   COD_RELACIONADO = @CODFABRICANTE AND " & vbCrLf &
             "                   NRO_PARCELA_ATUAL = @NROPARATU AND " & vbCrLf &
             "                   FLG_TITULO_FINANCEIRO = @FLGTITULOFINANCEIRO " & vbCrLf &
             " END " & vbCrLf
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function
  ''' <summary>
  ''' Sets the status and delivery date of one order, identified by order number, IDE_PEDIDO and
  ''' store. All five values come from parameters the caller binds.
  ''' </summary>
  Public Shared Function AtualizaPedido() As String
    Try
      Return " UPDATE TB_PEDIDO SET " & vbCrLf &
             " STATUS_PEDIDO = @STATUSPEDIDO, " & vbCrLf &
             " DTA_ENTREGA = @DTAENTREGA " & vbCrLf &
             " WHERE " & vbCrLf &
             " NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
             " IDE_PEDIDO = @IDEPEDIDO AND " & vbCrLf &
             " COD_LOJA = @CODLOJA "

    Catch ex As Exception
      Return String.Empty
    End Try

  End Function
  ''' <summary>
  ''' Builds an UPDATE for one order item with every value written inline. Strings have their single
  ''' quotes doubled, and only the store code is also trimmed of spaces. Decimals go through
  ''' ToString in the current culture, and each comma is then replaced with a dot so SQL Server
  ''' reads it as the decimal point. Default decimal formatting adds no group separators, so under a
  ''' comma culture 12.345 becomes "12,345" and then "12.345".
  ''' </summary>
  Public Shared Function AtualizaPedidoProduto(sNroLindt As String, dQtaAtendida As Decimal, dQtaPedida As Decimal, dQtaPendente As Decimal, sStatus As String, dVlrDesc1 As Decimal, dVlrDesc2 As Decimal, dVlrDesc3 As Decimal, dVlrVenda As Decimal, sCodloja As String, sCodProduto As String, sNropedido As String, sIdePedido As String) As String
    Try
      ' The WHERE clause combines store, product, order number and IDE_PEDIDO, so an item is only
      ' updated when all four match. Apart from the trim on the store code, each of these values
      ' is compared exactly as passed.
      Return " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf &
             " NRO_LINDT = '" & Replace(sNroLindt, "'", "''") & "' , " & vbCrLf &
             " QTA_ATENDIDA = " & dQtaAtendida.ToString.Replace(",", ".") & " , " & vbCrLf &
             " QTA_PEDIDA = " & dQtaPedida.ToString.Replace(",", ".") & " , " & vbCrLf &
             " QTA_PENDENTE = " & dQtaPendente.ToString.Replace(",", ".") & " , " & vbCrLf &
             " STATUS_PEDIDO_PRODUTO = '" & Replace(sStatus, "'", "''") & "' , " & vbCrLf &
             " VLR_DESC1 = " & dVlrDesc1.ToString.Replace(",", ".") & ", " & vbCrLf &
             " VLR_DESC2 = " & dVlrDesc2.ToString.Replace(",", ".") & ", " & vbCrLf &
             " VLR_DESC3 = " & dVlrDesc3.ToString.Replace(",", ".") & ", " & vbCrLf &
             " VLR_VENDA = " & dVlrVenda.ToString.Replace(",", ".") & " " & vbCrLf &
             " WHERE " & vbCrLf &
             " COD_LOJA = '" & Replace(Trim(sCodloja), "'", "''") & "' AND " & vbCrLf &
             " COD_PRODUTO = '" & Replace(sCodProduto, "'", "''") & "' AND " & vbCrLf &
             " NRO_PEDIDO = '" & Replace(sNropedido, "'", "''") & "' AND " & vbCrLf &
             " IDE_PEDIDO = '" & Replace(sIdePedido, "'", "''") & "' "

    Catch ex As Exception
      Return String.Empty
    End Try

  End Function
  Public Shared Function DeletaLote() As String
    Try
      Return " DELETE TB_LOTE " & vbCrLf &
             " WHERE " & vbCrLf &
             " NRO_MOVIMENTACAO = @NRONOTA AND " & vbCrLf &
             " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbCrLf &
             " COD_LOJA = @CODLOJA " & vbCrLf
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

  Public Shared Function DeleteFinanceiro()
    Try

      Return " DELETE TB_TITULO_FINANCEIRO " & vbCrLf &
             " WHERE " & vbCrLf &
             " COD_LOJA = @CODLOJA AND " & vbCrLf &
             " DTA_PAGAMENTO=@DTAPGANT AND " & vbCrLf &
             " NRO_DOCUMENTO_PAGO = @NRODOCPG AND " & vbCrLf &
             " NRO_TITULO_FINANCEIRO = @NROTITULO AND " & vbCrLf &
             " COD_RELACIONADO = @CODFABRICANTE AND " & vbCrLf &
             " NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
             " FLG_TITULO_FINANCEIRO = 'F' "

    Catch ex As Exception
      Return String.Empty
    End Try
  End Function
  ''' <summary>
  ''' Inserts one line of a stock movement into TB_ITENS_MOVIMENTACAO. The column list and the
  ''' VALUES list each hold 33 entries matched by position, so adding or moving a column means
  ''' changing both lists at the same spot. DTA_ULT_ALTERACAO is stamped with the server's
  ''' GETDATE().
  ''' </summary>
  Public Shared Function InsertNotaProduto() As String
    Try
      ' Parameter names that differ from their columns: @NROCNPJ fills NRO_CGCPF, @NRONOTA fills
      ' NRO_MOVIMENTACAO, @VLRDESC fills VLR_DESC_TOTAL, @TRIBUTACAO fills PER_TRIBUTACAO,
      ' @VLRIPIL fills VLR_LIQUIDO and @DTAHRANOTA fills DTA_MOVIMENTACAO.
      Return " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf &
             " NRO_CGCPF, " & vbCrLf &
             " NRO_MOVIMENTACAO, " & vbCrLf &
             " NRO_CFOP, " & vbCrLf &
             " COD_PRODUTO, " & vbCrLf &
             " QTD_PEDIDO, " & vbCrLf &
             " VLR_ITEM, " & vbCrLf &
             " VLR_DESC_TOTAL, " & vbCrLf &
             " VLR_BASE, " & vbCrLf &
             " VLR_SUBSTITUICAO, " & vbCrLf &
             " VLR_IPI, " & vbCrLf &
             " PER_TRIBUTACAO, " & vbCrLf &
             " COD_TRIBUTACAO, " & vbCrLf &
             " DSC_PRODUTO, " & vbCrLf &
             " COD_UNIDADE, " & vbCrLf &
             " COD_SITUACAO, " & vbCrLf &
             " VLR_LIQUIDO, " & vbCrLf &
             " VLR_ICMS, " & vbCrLf &
             " VLR_MVA, " & vbCrLf &
             " COD_LOJA, " & vbCrLf &
             " DTA_MOVIMENTACAO, " & vbCrLf &
             " FLG_MOVIMENTACAO, " & vbCrLf &
             " IDE_SEQFIS, " & vbCrLf &
             " QTD_ESTOQUE, " & vbCrLf &
             " QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
             " FLG_OPERACAO, " & vbCrLf &
             " DSC_OPERACAO, " & vbCrLf &
             " VLR_PMU, " & vbCrLf &
             " QTD_EMBALAGEM, " & vbCrLf &
             " DTA_ULT_ALTERACAO, " & vbCrLf &
             " FLG_PRIMEIRO, " & vbCrLf &
             " FLG_CONTROLE," & vbCrLf &
             " VLR_DESPESAS,  " & vbCrLf &
             " PER_FCP) " & vbCrLf &
             " VALUES ( " & vbCrLf &
             " @NROCNPJ, " & vbCrLf &
             " @NRONOTA, " & vbCrLf &
             " @NROCFOP, " & vbCrLf &
             " @CODPRODUTO, " & vbCrLf &
             " @QTDPEDIDO, " & vbCrLf &
             " @VLRITEM, " & vbCrLf &
             " @VLRDESC, " & vbCrLf &
             " @VLRBASE, " & vbCrLf &
             " @VLRSUBSTITUICAO, " & vbCrLf &
             " @VLRIPI, " & vbCrLf &
             " @TRIBUTACAO, " & vbCrLf &
             " @CODTRIBUTACAO, " & vbCrLf &
             " @DSCPRODUTO, " & vbCrLf &
             " @CODUNIDADE, " & vbCrLf &
             " @CODSITUACAO, " & vbCrLf &
             " @VLRIPIL, " & vbCrLf &
             " @VLRICMS, " & vbCrLf &
             " @VLRMVA, " & vbCrLf &
             " @CODLOJA, " & vbCrLf &
             " @DTAHRANOTA, " & vbCrLf &
             " @FLGMOVIMENTACAO, " & vbCrLf &
             " @IDESEQFIS, " & vbCrLf &
             " @QTDESTOQUE, " & vbCrLf &
             " @QTDESTOQUEANTERIOR, " & vbCrLf &
             " @FLGOPERACAO, " & vbCrLf &
             " @DSCOPERACAO, " & vbCrLf &
             " @VLRPMU, " & vbCrLf &
             " @QTDEMBALAGEM, " & vbCrLf &
             " GETDATE(), " & vbCrLf &
             " @FLGPRIMEIRO, " & vbCrLf &
             " @FLGCONTROLE, " & vbCrLf &
             " @VLRDESPESAS, " & vbCrLf &
             " @PERFCP) "

    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Builds a batch that records an incoming lot, reducing it by any negative stock the product
  ''' already has in that store. Pieces are appended to the function name, and the END/END/ELSE/END
  ''' sequence must stay in this order for the ELSE to pair with the outer IF.
  ''' </summary>
  Public Shared Function InsertLote() As String
    Try
      ' @ESTAUX is declared for the whole batch but only assigned inside the innermost branch,
      ' where it holds the current (negative) stock.
      InsertLote = "DECLARE @ESTAUX FLOAT " & vbCrLf

      ' Outer test: the product's stock in this store is below zero. If TB_PRODUTO_ESTOQUE has no
      ' row for the store and product, the subquery yields NULL, the comparison is not true, and
      ' the ELSE branch inserts the full quantity.
      InsertLote = InsertLote & " IF (SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @CODLOJA And COD_PRODUTO = @CODPRODUTO) < 0 " & vbCrLf &
                                " BEGIN " & vbCrLf

      ' Inner test: the stock shortfall is smaller than the incoming lot. With stock -3 and
      ' @QTALOTE 10, 3 < 10 holds and the lot is inserted. With stock -12, or -10 against 10, the
      ' test fails, and because this IF has no ELSE, no lot row is written at all.
      InsertLote = InsertLote & " IF ((SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @CODLOJA And COD_PRODUTO = @CODPRODUTO)* -1) < @QTALOTE " & vbCrLf &
                                " BEGIN " & vbCrLf

      InsertLote = InsertLote & " SELECT @ESTAUX = (SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @CODLOJA And COD_PRODUTO = @CODPRODUTO) " & vbCrLf

      ' The lot stores @ESTAUX + @QTALOTE as its balance while keeping the full amount in
      ' QTA_ENTRADA. For stock -3 and a lot of 10, QTA_LOTE is 7 and QTA_ENTRADA is 10.
      InsertLote = InsertLote & " INSERT INTO TB_LOTE( " & vbCrLf &
                                " NRO_LOTE, " & vbCrLf &
                                " COD_PRODUTO, " & vbCrLf &
                                " STATUS_LOTE, " & vbCrLf &
                                " QTA_LOTE, " & vbCrLf &
                                " DTA_VENCIMENTO, " & vbCrLf &
                                " DTA_FABRICACAO, " & vbCrLf &
                                " COD_LOJA, " & vbCrLf &
                                " NRO_MOVIMENTACAO, " & vbCrLf &
                                " DTA_MOVIMENTACAO, " & vbCrLf &
                                " DTA_ULT_ALTERACAO, " & vbCrLf &
                                " QTA_ENTRADA)" & vbCrLf &
                                " VALUES ( " & vbCrLf &
                                " @NROLOTE, " & vbCrLf &
                                " @CODPRODUTO, " & vbCrLf &
                                " @STATUSLOTE, " & vbCrLf &
                                " @ESTAUX + @QTALOTE, " & vbCrLf &
                                " @DTAVENCIMENTO, " & vbCrLf &
                                " @DTAFABRICACAO, " & vbCrLf &
                                " @CODLOJA, " & vbCrLf &
                                " @NROMOVIMENTACAO, " & vbCrLf &
                                " @DTAMOVIMENTACAO, " & vbCrLf &
                                " GETDATE(), " & vbCrLf &
                                " @QTALOTE) " & vbCrLf

      ' Closes the inner IF's BEGIN block.
      InsertLote = InsertLote & " END " & vbCrLf
      ' Closes the outer IF's BEGIN block, so the following ELSE belongs to the "stock below zero"
      ' test.
      InsertLote = InsertLote & " END " & vbCrLf
      InsertLote = InsertLote & " ELSE " & vbCrLf &
                                " BEGIN " & vbCrLf


      ' Stock of zero or more, or no stock row: the lot is inserted with QTA_LOTE and QTA_ENTRADA
      ' both equal to @QTALOTE.
      InsertLote = InsertLote & " INSERT INTO TB_LOTE( " & vbCrLf &
                                " NRO_LOTE, " & vbCrLf &
                                " COD_PRODUTO, " & vbCrLf &
                                " STATUS_LOTE, " & vbCrLf &
                                " QTA_LOTE, " & vbCrLf &
                                " DTA_VENCIMENTO, " & vbCrLf &
                                " DTA_FABRICACAO, " & vbCrLf &
                                " COD_LOJA, " & vbCrLf &
                                " NRO_MOVIMENTACAO, " & vbCrLf &
                                " DTA_MOVIMENTACAO, " & vbCrLf &
                                " DTA_ULT_ALTERACAO, " & vbCrLf &
                                " QTA_ENTRADA)" & vbCrLf &
                                " VALUES ( " & vbCrLf &
                                " @NROLOTE, " & vbCrLf &
                                " @CODPRODUTO, " & vbCrLf &
                                " @STATUSLOTE, " & vbCrLf &
                                " @QTALOTE, " & vbCrLf &
                                " @DTAVENCIMENTO, " & vbCrLf &
                                " @DTAFABRICACAO, " & vbCrLf &
                                " @CODLOJA, " & vbCrLf &
                                " @NROMOVIMENTACAO, " & vbCrLf &
                                " @DTAMOVIMENTACAO, " & vbCrLf &
                                " GETDATE(), " & vbCrLf &
                                " @QTALOTE) " & vbCrLf
      InsertLote = InsertLote & " END " & vbCrLf
    Catch ex As Exception
      ' Returning an empty string here hands the caller an empty batch rather than a partially
      ' built one.
      Return String.Empty
    End Try
  End Function

End Class
