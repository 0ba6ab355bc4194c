' Builds T-SQL command text for store inventory work and returns it as strings; nothing here opens
' a connection or runs a command, so callers execute what they get back. Most builders put values
' straight into the text through TextoSql, which doubles single quotes. InsertProdutoRemoto and
' LimpaInv instead return fixed text with named @ parameters that the caller must bind before
' running it. The per-item builders wrap their statements in IF NOT EXISTS so they can be repeated
' without duplicating a key. InvMensalZera returns an ordered multi-statement batch that snapshots
' and then zeroes stock. Four of the six public builders return String.Empty if building the text
' throws, and Laudo and LimpaInv have no such handler.
Imports System.Data.SqlClient

Partial Public Class LandeZaOn

  Public Shared Function InsertProdutoRemoto() As String

    Try

      ' The key columns appear only in the WHERE clauses and the INSERT list, so an existing row
      ' keeps its key and has all other columns overwritten. DTA_ULT_ALTERACAO is always stamped
      ' by the server with GETDATE() in both branches. Note that @VLRIPI is stored in VLR_PER_IPI.
      InsertProdutoRemoto = "IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_FISCAL_REMOTO 
              WHERE COD_LOJA=@CODLOJA AND COD_PRODUTO=@CODPRODUTO AND
                    FLG_FISCAL=@FLGFISCAL AND FLG_OPERACAO=@FLGOPERACAO)
 BEGIN
  INSERT INTO TB_PRODUTO_FISCAL_REMOTO(
     COD_LOJA,
     COD_PRODUTO,
     FLG_FISCAL,
     FLG_OPERACAO,
     FLG_STATUS_REMOTO,
     DSC_CLASSIFICACAO,
     COD_CFOP,
     COD_TRIBUTACAO,
     COD_SITUACAO,
     COD_ORIGEM,
     PER_TRIBUTACAO,
     PER_SITUACAO,
     PER_MVA,
     VLR_PER_IPI,
     COD_PIS,
     PER_PIS,
     COD_COFINS,
     PER_COFINS,
     DTA_ULT_ALTERACAO
  )VALUES(
     @CODLOJA,
     @CODPRODUTO,
     @FLGFISCAL,
     @FLGOPERACAO,
     @FLGSTATUSREMOTO,
     @DSCCLASSIFICACAO,
     @CODCFOP,
     @CODTRIBUTACAO,
     @CODSITUACAO,
     @CODORIGEM,
     @PERTRIBUTACAO,
     @PERSITUACAO,
     @PERMVA,
     @VLRIPI,
     @CODPIS,
     @PERPIS,
     @CODCOFINS,
     @PERCOFINS,
     GETDATE())
END
ELSE
BEGIN
  UPDATE TB_PRODUTO_FISCAL_REMOTO SET 
     FLG_STATUS_REMOTO=@FLGSTATUSREMOTO,
     DSC_CLASSIFICACAO=@DSCCLASSIFICACAO,
     COD_CFOP=@CODCFOP,
     COD_TRIBUTACAO=@CODTRIBUTACAO,
     COD_SITUACAO=@CODSITUACAO,
     COD_ORIGEM=@CODORIGEM,
     PER_TRIBUTACAO=@PERTRIBUTACAO,
     PER_SITUACAO=@PERSITUACAO,
     PER_MVA=@PERMVA,
     VLR_PER_IPI=@VLRIPI,
     COD_PIS=@CODPIS,
     PER_PIS=@PERPIS,
     COD_COFINS=@CODCOFINS,
     PER_COFINS=@PERCOFINS,
     DTA_ULT_ALTERACAO = GETDATE()
  WHERE 
     COD_LOJA=@CODLOJA AND 
     COD_PRODUTO=@CODPRODUTO AND
     FLG_FISCAL=@FLGFISCAL AND 
     FLG_OPERACAO=@FLGOPERACAO
END
"

    Catch ex As Exception

      InsertProdutoRemoto = String.Empty

    End Try

  End Function

  ''' <summary>
  ''' Builds one 'I' movement row for a single product, using the counted stock, the previous stock
  ''' and an ordered quantity. All other movement columns are filled with fixed zeros, NULLs or
  ''' flags.
  ''' </summary>
  Public Shared Function InsertItens(ByVal sNroInv As String, ByVal sCodloja As String, ByVal sCodProd As String, ByVal sDtInv As String, _
                                     ByVal sIdeSeq As String, ByVal sDscProd As String, ByVal sFlgOpe As String, ByVal sFlgPrimer As String, _
                                     ByVal dEsqInf As Decimal, ByVal dEsqAnt As Decimal, ByVal dQtaPed As Decimal, _
                                     ByVal sCurvaQ As String, ByVal sCurvaV As String, _
                                     ByVal sRankQ As String, ByVal sRankV As String)

    Try

      ' Existence is keyed on store, product, movement number, flag 'I' and date. sDtInv is
      ' compared for equality with a datetime column, so a date-only string matches only rows
      ' stored at midnight.
      InsertItens = "IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO  WHERE  COD_LOJA = '" & TextoSql(sCodloja) & "' AND  COD_PRODUTO = '" & TextoSql(sCodProd) & "' AND  NRO_MOVIMENTACAO = '" & TextoSql(sNroInv) & "' AND  FLG_MOVIMENTACAO = 'I' AND  DTA_MOVIMENTACAO = '" & TextoSql(sDtInv) & "') " & vbCrLf
      InsertItens &= " BEGIN " & vbCrLf
      ' VALUES are positional, so any column added to the list needs its value at the same
      ' position below. Decimals are written with ToString, which follows the current culture, and
      ' Replace turns a comma into the SQL decimal point. For example, 12.5 rendered as "12,5"
      ' becomes "12.5". dEsqInf goes to QTD_ESTOQUE, dEsqAnt to QTD_ESTOQUE_ANTERIOR and dQtaPed
      ' to QTD_PEDIDO. The four curve values are quoted text, so a Nothing argument is stored as
      ' an empty string, not NULL.
      InsertItens &= " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf & _
                              " NRO_MOVIMENTACAO, " & vbCrLf & _
                              " COD_LOJA," & vbCrLf & _
                              " COD_PRODUTO," & vbCrLf & _
                              " FLG_MOVIMENTACAO," & vbCrLf & _
                              " DTA_MOVIMENTACAO," & vbCrLf & _
                              " IDE_SEQFIS," & vbCrLf & _
                              " DSC_PRODUTO," & vbCrLf & _
                              " PER_DESC_1," & vbCrLf & _
                              " PER_DESC_2," & vbCrLf & _
                              " PER_DESC_3," & vbCrLf & _
                              " VLR_DESC_1," & vbCrLf & _
                              " VLR_DESC_2," & vbCrLf & _
                              " VLR_DESC_3," & vbCrLf & _
                              " VLR_DESC_CAIXA," & vbCrLf & _
                              " VLR_DESC_TOTAL," & vbCrLf & _
                              " COD_VENDEDOR," & vbCrLf & _
                              " VLR_ITEM," & vbCrLf & _
                              " VLR_LIQUIDO," & vbCrLf & _
                              " QTD_ESTOQUE," & vbCrLf & _
                              " QTD_ESTOQUE_ANTERIOR," & vbCrLf & _
                              " STS_ITEM_MOVIMENTACAO," & vbCrLf & _
                              " DIA_DURACAO," & vbCrLf & _
                              " VLR_PMU," & vbCrLf & _
                              " VLR_COMPRA, " & vbCrLf & _
                              " QTD_EMBALAGEM, " & vbCrLf & _
                              " DSC_CLASSIFICACAO, " & vbCrLf & _
                              " NRO_CFOP, " & vbCrLf & _
                              " VLR_IPI, " & vbCrLf & _
                              " COD_TRIBUTACAO," & vbCrLf & _
                              " COD_UNIDADE," & vbCrLf & _
                              " COD_SITUACAO," & vbCrLf & _
                              " PER_TRIBUTACAO," & vbCrLf & _
                              " PER_SITUACAO," & vbCrLf & _
                              " COD_MVA," & vbCrLf & _
                              " QTD_PEDIDO," & vbCrLf & _
                              " COD_ORIGEM," & vbCrLf & _
                              " DSC_OPERACAO," & vbCrLf & _
                              " COD_PIS," & vbCrLf & _
                              " COD_COFINS," & vbCrLf & _
                              " FLG_PIS," & vbCrLf & _
                              " FLG_COFINS," & vbCrLf & _
                              " FLG_OPERACAO," & vbCrLf & _
                              " VLR_BASE, " & vbCrLf & _
                              " FLG_CONTROLE, " & vbCrLf & _
                              " FLG_PRIMEIRO, " & vbCrLf & _
                              " DTA_ULT_ALTERACAO, " & vbCrLf & _
                              " CURVA_ABCQ, " & vbCrLf & _
                              " CURVA_ABCV, " & vbCrLf & _
                              " CURVA_RANKQ, " & vbCrLf & _
                              " CURVA_RANKV )" & vbCrLf & _
       " VALUES ( " & vbCrLf & _
                              " '" & TextoSql(sNroInv) & "', " & vbCrLf & _
                              " '" & TextoSql(sCodloja) & "'," & vbCrLf & _
                              " '" & TextoSql(sCodProd) & "'," & vbCrLf & _
                              " 'I'," & vbCrLf & _
                              " '" & TextoSql(sDtInv) & "'," & vbCrLf & _
                              " '" & TextoSql(sIdeSeq) & "'," & vbCrLf & _
                              " '" & TextoSql(sDscProd) & "'," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 'XXXX'," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " " & dEsqInf.ToString.Replace(",", ".") & "," & vbCrLf & _
                              " " & dEsqAnt.ToString.Replace(",", ".") & " ," & vbCrLf & _
                              " 'Q'," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " " & dQtaPed.ToString.Replace(",", ".") & "," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " 'INVENTARIO FORÇADO'," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " 'E'," & vbCrLf & _
                              " 0," & vbCrLf & _
                              " NULL," & vbCrLf & _
                              " 'S'," & vbCrLf & _
                              " GETDATE()," & vbCrLf & _
                        "'" & TextoSql(sCurvaQ) & "'," & vbCrLf & _
                        "'" & TextoSql(sCurvaV) & "'," & vbCrLf & _
                        "'" & TextoSql(sRankQ) & "'," & vbCrLf & _
                        "'" & TextoSql(sRankV) & "')" & vbCrLf
      ' Closing the BEGIN block makes the whole result a single IF statement, so it can be
      ' appended to other statements in one batch.
      InsertItens &= " END " & vbCrLf

    Catch ex As Exception

      ' An empty result here means the text could not be built, and callers should not send it to
      ' the server.
      InsertItens = String.Empty

    End Try

  End Function

  ''' <summary>
  ''' Builds one TB_INVENTARIO_PRODUTO row with status 'A' for a product in an inventory. Existence
  ''' is checked on store, product and inventory number only, so a second call for the same trio
  ''' does nothing.
  ''' </summary>
  Public Shared Function InsertProdInventario(ByVal sNroInv As String, ByVal sCodLoja As String, ByVal sCodProd As String, _
                                              ByVal sDscProd As String, ByVal dQtdEst As Decimal, ByVal dQtdInf As Decimal, _
                                              ByVal iNroSeq As Integer, ByVal dQtdEstMin As Decimal, ByVal iPage As Integer) As String

    Try

      ' Unlike InsertItens, no date is part of the key, so the same product is listed at most once
      ' per inventory number and store.
      InsertProdInventario = "IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_INVENTARIO_PRODUTO  WHERE  COD_LOJA = '" & TextoSql(sCodLoja) & "' AND  COD_PRODUTO = '" & TextoSql(sCodProd) & "' AND  NRO_INVENTARIO = '" & TextoSql(sNroInv) & "') " & vbCrLf
      InsertProdInventario &= " BEGIN " & vbCrLf
      ' The integer values are concatenated without quotes through implicit string conversion, so
      ' iNroSeq = 3 and iPage = 2 yield "3," and "2, GETDATE())". The decimals get the same
      ' comma-to-dot replacement as in InsertItens.
      InsertProdInventario &= "INSERT INTO TB_INVENTARIO_PRODUTO(" & vbCrLf & _
               " NRO_INVENTARIO," & vbCrLf & _
               " COD_LOJA," & vbCrLf & _
               " COD_PRODUTO," & vbCrLf & _
               " DSC_PRODUTO," & vbCrLf & _
               " QTD_ESTOQUE," & vbCrLf & _
               " QTD_INFORMADO," & vbCrLf & _
               " NRO_SEQ," & vbCrLf & _
               " STATUS_INVENTARIO_PRODUTO," & vbCrLf & _
               " QTA_ESTOQUE_MINIMO," & vbCrLf & _
               " NRO_PAGINA," & vbCrLf & _
               " DTA_ULT_ALTERACAO)" & vbCrLf & _
        " VALUES (" & vbCrLf & _
             " '" & TextoSql(sNroInv) & "'," & vbCrLf & _
             " '" & TextoSql(sCodLoja) & "'," & vbCrLf & _
             " '" & TextoSql(sCodProd) & "'," & vbCrLf & _
             " '" & TextoSql(sDscProd) & "'," & vbCrLf & _
             " " & dQtdEst.ToString.Replace(",", ".") & "," & vbCrLf & _
             " " & dQtdInf.ToString.Replace(",", ".") & "," & vbCrLf & _
             " " & iNroSeq & "," & vbCrLf & _
             " 'A'," & vbCrLf & _
              " " & dQtdEstMin.ToString.Replace(",", ".") & "," & vbCrLf & _
              " " & iPage & ", GETDATE())" & vbCrLf
      ' The END closes the IF NOT EXISTS block opened above.
      InsertProdInventario &= " END " & vbCrLf

    Catch ex As Exception

      ' Returns String.Empty when building the text fails.
      InsertProdInventario = String.Empty

    End Try

  End Function

  ''' <summary>
  ''' Returns one batch of five statements for the store: an inventory header insert, an inventory
  ''' product snapshot, movement rows, a stock update to zero and a lot update. The order matters.
  ''' Both INSERT…SELECT statements read the nonzero QTA_ESTOQUE before the UPDATE sets it to 0, and
  ''' if the update ran first they would find no rows.
  ''' </summary>
  Public Shared Function InvMensalZera(ByVal sNroInv As String, ByVal sDtaInv As String, ByVal sCodLoja As String, ByVal sCodProd As String, ByVal bNotControle As Boolean) As String

    ' Holds an optional extra filter that is appended after each of the three stock filters. It
    ' stays empty unless bNotControle is True.
    Dim sCodInv As String = String.Empty

    Try

      If bNotControle = True Then

        ' FLAG_CONTROLE is left unqualified, so the same text is reused both in the joined SELECTs
        ' and in the single-table UPDATE of TB_PRODUTO_ESTOQUE.
        sCodInv &= " AND  FLAG_CONTROLE='N'" & vbCrLf

      End If

      ' Creates the inventory header with both status and type set to 'F', zero stock and informed
      ' values, and a fixed literal user code. No existence check guards this insert.
      InvMensalZera = " INSERT INTO TB_INVENTARIO( " & vbCrLf & _
               "  NRO_INVENTARIO, " & vbCrLf & _
               "  STATUS_INVENTARIO, " & vbCrLf & _
               "  TIP_INVENTARIO, " & vbCrLf & _
               "  DTA_MOVIMENTACAO, " & vbCrLf & _
               "  COD_USUARIO, " & vbCrLf & _
               "  VLR_ESTOQUE, " & vbCrLf & _
               "  VLR_INFORMADO, " & vbCrLf & _
               "  COD_LOJA, " & vbCrLf & _
               "  DTA_ULT_ALTERACAO) " & vbCrLf & _
       "  VALUES ( " & vbCrLf & _
               "  '" & TextoSql(sNroInv) & "' , " & vbCrLf & _
               "  'F', " & vbCrLf & _
               "  'F', " & vbCrLf & _
               "  '" & TextoSql(sDtaInv) & "', " & vbCrLf & _
               "  'VALNEVIK', " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  '" & TextoSql(sCodLoja) & "', " & vbCrLf & _
               "  GETDATE()) " & vbCrLf
      ' Snapshots each selected product into the inventory with the current stock as QTD_ESTOQUE,
      ' zero informed quantity, sequence 0 and page 1. The WHERE tests columns of E, so only
      ' products that have an active TB_PRODUTO_ESTOQUE row for sCodLoja with nonzero stock are
      ' taken.
      InvMensalZera &= " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbCrLf & _
               "  NRO_INVENTARIO, " & vbCrLf & _
               "  COD_LOJA, " & vbCrLf & _
               "  COD_PRODUTO, " & vbCrLf & _
               "  DSC_PRODUTO, " & vbCrLf & _
               "  QTD_ESTOQUE, " & vbCrLf & _
               "  QTD_INFORMADO, " & vbCrLf & _
               "  NRO_SEQ, " & vbCrLf & _
               "  STATUS_INVENTARIO_PRODUTO, " & vbCrLf & _
               "  QTA_ESTOQUE_MINIMO, " & vbCrLf & _
               "  NRO_PAGINA, " & vbCrLf & _
               "  DTA_ULT_ALTERACAO) " & vbCrLf & _
       "  ((SELECT  " & vbCrLf & _
               "  '" & TextoSql(sNroInv) & "', " & vbCrLf & _
               "  E.COD_LOJA, " & vbCrLf & _
               "  B.COD_PRODUTO, " & vbCrLf & _
               "  B.DSC_PRODUTO, " & vbCrLf & _
               "  E.QTA_ESTOQUE, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  'A', " & vbCrLf & _
               "  E.QTA_ESTOQUE_MINIMO, " & vbCrLf & _
               "  1, " & vbCrLf & _
               "  GETDATE() " & vbCrLf & _
       "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf & _
       "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf & _
       "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf & _
       "  WHERE  " & vbCrLf & _
       "  E.COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & _
       "  E.STATUS_PRODUTO = 'A' AND " & _
       "  E.QTA_ESTOQUE <> 0 " & vbCrLf & sCodInv
      ' In VB, Nothing compares equal to String.Empty, so both Nothing and "" leave every
      ' qualifying product of the store in scope.
      If sCodProd <> String.Empty Then

        InvMensalZera &= "  AND B.COD_PRODUTO = '" & TextoSql(sCodProd) & "' " & vbCrLf

      End If

      ' This closes the two parentheses opened before SELECT. It is added after the optional
      ' product filter so that filter lands inside the subquery.
      InvMensalZera &= " )) " & vbCrLf
      ' Writes one 'I' movement per product, with new stock 0 and previous stock set to the old
      ' QTA_ESTOQUE. QTD_PEDIDO holds the absolute size of the change, and FLG_OPERACAO gives its
      ' sign: stock 7 gives QTD_PEDIDO 7 with 'S', and stock -3 gives 3 with 'E'. FLG_PRIMEIRO is
      ' 'S' only when the store has no movement between 00:00:00 and 23:59:59 of sDtaInv. That
      ' range requires sDtaInv to be date-only text, since the times are appended to it.
      InvMensalZera &= " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbCrLf & _
               "  NRO_MOVIMENTACAO,  " & vbCrLf & _
               "  COD_LOJA, " & vbCrLf & _
               "  COD_PRODUTO, " & vbCrLf & _
               "  FLG_MOVIMENTACAO, " & vbCrLf & _
               "  DTA_MOVIMENTACAO, " & vbCrLf & _
               "  IDE_SEQFIS, " & vbCrLf & _
               "  DSC_PRODUTO, " & vbCrLf & _
               "  PER_DESC_1, " & vbCrLf & _
               "  PER_DESC_2, " & vbCrLf & _
               "  PER_DESC_3, " & vbCrLf & _
               "  VLR_DESC_1, " & vbCrLf & _
               "  VLR_DESC_2, " & vbCrLf & _
               "  VLR_DESC_3, " & vbCrLf & _
               "  VLR_DESC_CAIXA, " & vbCrLf & _
               "  VLR_DESC_TOTAL, " & vbCrLf & _
               "  COD_VENDEDOR, " & vbCrLf & _
               "  VLR_ITEM, " & vbCrLf & _
               "  VLR_LIQUIDO, " & vbCrLf & _
               "  QTD_ESTOQUE, " & vbCrLf & _
               "  QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
               "  STS_ITEM_MOVIMENTACAO, " & vbCrLf & _
               "  DIA_DURACAO, " & vbCrLf & _
               "  VLR_PMU, " & vbCrLf & _
               "  VLR_COMPRA,  " & vbCrLf & _
               "  QTD_EMBALAGEM,  " & vbCrLf & _
               "  DSC_CLASSIFICACAO,  " & vbCrLf & _
               "  NRO_CFOP,  " & vbCrLf & _
               "  VLR_IPI,  " & vbCrLf & _
               "  COD_TRIBUTACAO, " & vbCrLf & _
               "  COD_UNIDADE, " & vbCrLf & _
               "  COD_SITUACAO, " & vbCrLf & _
               "  PER_TRIBUTACAO, " & vbCrLf & _
               "  PER_SITUACAO, " & vbCrLf & _
               "  COD_MVA, " & vbCrLf & _
               "  QTD_PEDIDO, " & vbCrLf & _
               "  COD_ORIGEM, " & vbCrLf & _
               "  DSC_OPERACAO, " & vbCrLf & _
               "  COD_PIS, " & vbCrLf & _
               "  COD_COFINS, " & vbCrLf & _
               "  FLG_PIS, " & vbCrLf & _
               "  FLG_COFINS, " & vbCrLf & _
               "  FLG_OPERACAO, " & vbCrLf & _
               "  VLR_BASE,  " & vbCrLf & _
               "  FLG_CONTROLE,  " & vbCrLf & _
               "  FLG_PRIMEIRO,  " & vbCrLf & _
               "  DTA_ULT_ALTERACAO, " & vbCrLf & _
               "  CURVA_ABCQ, " & vbCrLf & _
               "  CURVA_ABCV, " & vbCrLf & _
               "  CURVA_RANKQ, " & vbCrLf & _
               "  CURVA_RANKV) " & vbCrLf & _
       "  (( SELECT " & vbCrLf & _
               "  '" & TextoSql(sNroInv) & "',  " & vbCrLf & _
               "  E.COD_LOJA, " & vbCrLf & _
               "  B.COD_PRODUTO, " & vbCrLf & _
               "  'I', " & vbCrLf & _
               "  '" & TextoSql(sDtaInv) & "', " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  B.DSC_PRODUTO, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  'XXXX', " & vbCrLf & _
               "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf & _
               "  ISNULL(E.QTA_EMBALAGEM,0), " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  ISNULL(E.QTA_ESTOQUE,0), " & vbCrLf & _
               "  'Q', " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  ISNULL(E.VALOR_PMU,0), " & vbCrLf & _
               "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  CASE WHEN ISNULL(E.QTA_ESTOQUE,0) > 0 THEN ISNULL(E.QTA_ESTOQUE,0) ELSE (ISNULL(E.QTA_ESTOQUE,0) * -1) END, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  'ESTOQUE ZERADO', " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  CASE WHEN ISNULL(E.QTA_ESTOQUE,0) > 0 THEN 'S' ELSE 'E' END, " & vbCrLf & _
               "  0, " & vbCrLf & _
               "  NULL, " & vbCrLf & _
               "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO (NOLOCK)  WHERE  COD_LOJA = '" & TextoSql(sCodLoja) & "' AND  DTA_MOVIMENTACAO >= '" & TextoSql(sDtaInv) & " 00:00:00' AND  DTA_MOVIMENTACAO <= '" & TextoSql(sDtaInv) & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbCrLf & _
               "  GETDATE(), " & vbCrLf & _
               "  E.CURVA_ABCQ, " & vbCrLf & _
               "  E.CURVA_ABCV, " & vbCrLf & _
               "  E.CURVA_RANKQ, " & vbCrLf & _
               "  E.CURVA_RANKV " & vbCrLf & _
       "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf & _
       "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf & _
       "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf & _
       "  WHERE  " & vbCrLf & _
       "  E.COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & _
       "  E.STATUS_PRODUTO = 'A' AND " & _
       "  E.QTA_ESTOQUE <> 0 " & vbCrLf & sCodInv
      ' Applies the same optional product filter as the snapshot insert, so both inserts select
      ' the same product set.
      If sCodProd <> String.Empty Then

        InvMensalZera &= "  AND B.COD_PRODUTO = '" & TextoSql(sCodProd) & "' " & vbCrLf

      End If

      ' Closes the INSERT…SELECT parentheses after the optional filter.
      InvMensalZera &= " )) " & vbCrLf
      ' Uses the same store, status, nonzero and optional control filters as the two inserts, so
      ' exactly the snapshotted stock rows are zeroed and flagged with FLG_CONCILIACAO 'S'.
      InvMensalZera &= " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
         " QTA_ESTOQUE = 0, " & vbCrLf & _
         " FLG_CONCILIACAO = 'S', " & vbCrLf & _
         " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
       " WHERE  " & vbCrLf & _
       " COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & vbCrLf & _
       " STATUS_PRODUTO = 'A' AND " & vbCrLf & _
       " QTA_ESTOQUE <> 0 " & vbCrLf & sCodInv
      ' Has no closing parentheses because this UPDATE opened none.
      If sCodProd <> String.Empty Then

        InvMensalZera &= " AND COD_PRODUTO = '" & TextoSql(sCodProd) & "' " & vbCrLf

      End If

      ' Sets every active lot of the store to quantity 0 and status 'E'. The filters below narrow
      ' it; without them, this includes lots of products whose stock was already zero.
      InvMensalZera &= " UPDATE TB_LOTE SET " & vbCrLf & _
         " QTA_LOTE = 0, " & vbCrLf & _
         " STATUS_LOTE = 'E' " & vbCrLf & _
       " WHERE  " & vbCrLf & _
       " COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & vbCrLf & _
       " STATUS_LOTE = 'A' " & vbCrLf
      ' The branches are exclusive. When sCodProd is given, only that product's lots are touched,
      ' even if bNotControle is True.
      If sCodProd <> String.Empty Then

        InvMensalZera &= " AND COD_PRODUTO = '" & TextoSql(sCodProd) & "' " & vbCrLf

      ElseIf bNotControle = True Then

        ' Limits lots to products whose active stock row has FLAG_CONTROLE = 'N'. Unlike the stock
        ' update, it does not require nonzero stock.
        InvMensalZera &= " AND  COD_PRODUTO IN  " & vbCrLf & _
                         "  (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE" & vbCrLf & _
                         "     WHERE COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & vbCrLf & _
                         "     STATUS_PRODUTO = 'A' AND " & vbCrLf & _
                         "     FLAG_CONTROLE='N' )"

      End If

    Catch ex As Exception

      ' On any exception the whole batch is discarded and String.Empty is returned.
      InvMensalZera = String.Empty

    End Try

  End Function

  ''' <summary>
  ''' Returns a report query of active products with positive stock in sLoja, ordered by
  ''' description. Each row carries sale-side fiscal data, entry-side PIS/COFINS data and the net
  ''' sales total for the date range. The builder has no Try, so any exception reaches the caller.
  ''' </summary>
  Public Shared Function Laudo(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String


    ' OP is the store's main sale operation (FLG_TIPO_OPERACAO 'V', FLG_PRINCIPAL 'S') for the
    ' product's classification. OP1 is an entry 'E'/'B' operation whose FLG_ESTADO and FLG_CGCPF
    ' must equal those of a TOP 1 row with the same classification, store and flags, or 'D' and
    ' 'S' when no such row exists. VLR_LIQUIDO sums 'V' movements with inclusive bounds, so a
    ' date-only sDtFinal stops at midnight of that day. ISNULL turns unmatched joins into '' or 0.
    Laudo = _
" SELECT " & vbCrLf & _
" PB.COD_PRODUTO, " & vbCrLf & _
" PB.DSC_PRODUTO, " & vbCrLf & _
" ISNULL(C.DSC_CLASSIFICACAO,'') AS DSC_CLASSIFICACAO, " & vbCrLf & _
" ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
" ISNULL(OP.COD_SITUACAO,'') AS COD_SITUACAO, " & vbCrLf & _
" ISNULL(OP.COD_TRIBUTACAO,'') AS COD_TRIBUTACAO, " & vbCrLf & _
" ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
" ISNULL(CF.COD_CFOP,'') AS COD_CFOP, " & vbCrLf & _
" ISNULL(OP.COD_PIS,'') COD_PIS, " & vbCrLf & _
" ISNULL(OP.COD_COFINS,'') AS COD_COFINS, " & vbCrLf & _
" ISNULL(P.PER_PIS,0) AS PER_PIS, " & vbCrLf & _
" ISNULL(CO.PER_COFINS,0) AS PER_COFINS, " & vbCrLf & _
" ISNULL(OP.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
" ISNULL((SELECT SUM(VLR_LIQUIDO) FROM TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
" 					   WHERE  " & vbCrLf & _
" 					   COD_LOJA = PE.COD_LOJA AND  " & vbCrLf & _
" 					   COD_PRODUTO = PB.COD_PRODUTO AND  " & vbCrLf & _
" 					   FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf & _
" 					   DTA_MOVIMENTACAO >= '" & TextoSql(sDtInicio) & "' AND  " & vbCrLf & _
" 					   DTA_MOVIMENTACAO <= '" & TextoSql(sDtFinal) & "'),0) AS VLR_LIQUIDO, " & vbCrLf & _
" ISNULL(OP1.COD_PIS,'') COD_PISE, " & vbCrLf & _
" ISNULL(OP1.COD_COFINS,'') AS COD_COFINSE, " & vbCrLf & _
" ISNULL(P1.PER_PIS,0) AS PER_PISE, " & vbCrLf & _
" ISNULL(CO1.PER_COFINS,0) AS PER_COFINSE " & vbCrLf & _
" FROM TB_PRODUTO_BASICO PB  " & vbCrLf & _
" LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf & _
" PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
" LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf & _
" OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbCrLf & _
" OP.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
" OP.FLG_TIPO_OPERACAO = 'V' AND " & vbCrLf & _
" OP.FLG_PRINCIPAL = 'S' " & vbCrLf & _
" LEFT OUTER JOIN TB_OPERACAO_FISCAL OP1 ON " & vbCrLf & _
" OP1.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbCrLf & _
" OP1.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
" OP1.FLG_OPERACAO = 'E' AND " & vbCrLf & _
" OP1.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf & _
" OP1.FLG_ESTADO = ISNULL((SELECT TOP 1 FLG_ESTADO FROM TB_OPERACAO_FISCAL  " & vbCrLf & _
" 												 WHERE  " & vbCrLf & _
" 												 COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND  " & vbCrLf & _
" 												 COD_LOJA = PE.COD_LOJA AND  " & vbCrLf & _
" 												 FLG_OPERACAO = 'E' AND  " & vbCrLf & _
" 												 FLG_TIPO_OPERACAO = 'B'),'D') AND " & vbCrLf & _
" OP1.FLG_CGCPF = ISNULL((SELECT TOP 1 FLG_CGCPF FROM TB_OPERACAO_FISCAL  " & vbCrLf & _
" 												 WHERE  " & vbCrLf & _
" 												 COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND  " & vbCrLf & _
" 												 COD_LOJA = PE.COD_LOJA AND  " & vbCrLf & _
" 												 FLG_OPERACAO = 'E' AND  " & vbCrLf & _
" 												 FLG_TIPO_OPERACAO = 'B'),'S') " & vbCrLf & _
" LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbCrLf & _
" C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf & _
  " LEFT OUTER JOIN TB_CFOP CF ON " & vbCrLf & _
" CF.IDE_CFOP = OP.IDE_CFOP " & vbCrLf & _
" LEFT OUTER JOIN TB_PIS P ON " & vbCrLf & _
" P.COD_PIS = OP.COD_PIS AND " & vbCrLf & _
" P.FLAG_PIS = OP.FLG_PIS " & vbCrLf & _
" LEFT OUTER JOIN TB_COFINS CO ON " & vbCrLf & _
" CO.COD_COFINS = OP.COD_COFINS AND " & vbCrLf & _
" CO.FLAG_COFINS = OP.FLG_COFINS " & vbCrLf & _
" LEFT OUTER JOIN TB_PIS P1 ON " & vbCrLf & _
" P1.COD_PIS = OP1.COD_PIS AND " & vbCrLf & _
" P1.FLAG_PIS = OP1.FLG_PIS " & vbCrLf & _
" LEFT OUTER JOIN TB_COFINS CO1 ON " & vbCrLf & _
" CO1.COD_COFINS = OP1.COD_COFINS AND " & vbCrLf & _
" CO1.FLAG_COFINS = OP1.FLG_COFINS " & vbCrLf & _
" WHERE " & vbCrLf & _
" PE.COD_LOJA = '" & TextoSql(sLoja) & "' AND " & vbCrLf & _
" PE.QTA_ESTOQUE > 0 AND " & vbCrLf & _
" PE.STATUS_PRODUTO = 'A' " & vbCrLf & _
" ORDER BY PB.DSC_PRODUTO " & vbCrLf

  End Function

  Public Shared Function LimpaInv() As String

    ' @NROINV first holds the kept number. Because the loop overwrites it, PRINT shows the last
    ' deleted number, or the kept one when nothing was deleted. When no match exists, @NROINV is
    ' NULL, the <> test is never true, #DTINV stays empty and nothing is deleted. GROUP BY gives
    ' one row per number, date and store, and ROW_NUMBER numbers them 1..N for the WHILE loop;
    ' three items of one inventory on one date cost one iteration. Header and product rows are
    ' deleted by number alone, but movements only for that date.
    LimpaInv = _
"DECLARE @NROINV VARCHAR(20), " & vbCrLf & _
"	 @CONTADOR INT," & vbCrLf & _
"		@COUNT INT," & vbCrLf & _
"		@CODLOJAINV AS VARCHAR(4)," & vbCrLf & _
"		@DTAINV VARCHAR(20)" & vbCrLf & _
"		" & vbCrLf & vbCrLf & _
"SELECT @NROINV = (SELECT TOP 1 NRO_MOVIMENTACAO " & vbCrLf & _
"				  FROM TB_ITENS_MOVIMENTACAO" & vbCrLf & _
"				  WHERE" & vbCrLf & _
"				  FLG_MOVIMENTACAO = 'I' AND" & vbCrLf & _
"				  CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00' AND" & vbCrLf & _
"				  QTD_ESTOQUE_ANTERIOR = QTD_ESTOQUE AND" & vbCrLf & _
"				  COD_LOJA = @CODLOJA AND" & vbCrLf & _
"				  DTA_MOVIMENTACAO >= @DTAINICIO AND" & vbCrLf & _
"				  DTA_MOVIMENTACAO <= @DTAFINAL" & vbCrLf & _
"				  ORDER BY DTA_ULT_ALTERACAO)" & vbCrLf & vbCrLf & _
"CREATE TABLE #DTINV(NRO_MOVIMENTACAO VARCHAR(20), DTA_MOVIMENTACAO DATETIME, COD_LOJA VARCHAR(10), NRO_SEQ INT)" & vbCrLf & vbCrLf & _
"INSERT INTO #DTINV (NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, NRO_SEQ)" & vbCrLf & _
"((SELECT NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA , ROW_NUMBER() OVER(ORDER BY NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA)" & vbCrLf & _
"				  FROM TB_ITENS_MOVIMENTACAO" & vbCrLf & _
"				  WHERE" & vbCrLf & _
"				  FLG_MOVIMENTACAO = 'I' AND" & vbCrLf & _
"				  CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00' AND" & vbCrLf & _
"				  QTD_ESTOQUE_ANTERIOR = QTD_ESTOQUE AND" & vbCrLf & _
"				  COD_LOJA = @CODLOJA AND" & vbCrLf & _
"				  DTA_MOVIMENTACAO >= @DTAINICIO AND" & vbCrLf & _
"				  DTA_MOVIMENTACAO <= @DTAFINAL AND" & vbCrLf & _
"				  NRO_MOVIMENTACAO <> @NROINV" & vbCrLf & _
"				  GROUP BY NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA" & vbCrLf & _
"))" & vbCrLf & vbCrLf & _
"SELECT @CONTADOR = (SELECT COUNT(*) FROM #DTINV), @COUNT = 1" & vbCrLf & _
"IF (@CONTADOR) > 0" & vbCrLf & _
"BEGIN" & vbCrLf & vbCrLf & _
"		WHILE @COUNT <= @CONTADOR" & vbCrLf & _
"		BEGIN" & vbCrLf & _
"			SELECT @NROINV = (SELECT NRO_MOVIMENTACAO FROM #DTINV WHERE NRO_SEQ = @COUNT)," & vbCrLf & _
"				   @CODLOJAINV = (SELECT COD_LOJA FROM #DTINV WHERE NRO_SEQ = @COUNT)," & vbCrLf & _
"				   @DTAINV = (SELECT DTA_MOVIMENTACAO FROM #DTINV WHERE NRO_SEQ = @COUNT)" & vbCrLf & vbCrLf & _
"			DELETE TB_INVENTARIO_PRODUTO WHERE COD_LOJA = @CODLOJAINV AND NRO_INVENTARIO = @NROINV" & vbCrLf & _
"			DELETE TB_INVENTARIO WHERE COD_LOJA = @CODLOJAINV AND NRO_INVENTARIO = @NROINV" & vbCrLf & _
"			DELETE TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @CODLOJAINV AND NRO_MOVIMENTACAO = @NROINV AND DTA_MOVIMENTACAO = @DTAINV AND FLG_MOVIMENTACAO = 'I'" & vbCrLf & _
"			SELECT @COUNT = @COUNT + 1" & vbCrLf & vbCrLf & _
"		END" & vbCrLf & _
"END" & vbCrLf & vbCrLf & _
"DROP TABLE #DTINV" & vbCrLf & _
"PRINT @NROINV" & vbCrLf


  End Function

  ''' <summary>
  ''' Doubles each single quote so a value stays inside a '...' SQL literal, so a'b becomes a''b.
  ''' Nothing becomes an empty string, which means a missing argument is written as '' rather than
  ''' NULL.
  ''' </summary>
  Private Shared Function TextoSql(ByVal sValor As String) As String

    If sValor Is Nothing Then

      Return String.Empty

    End If

    Return sValor.Replace("'", "''")

  End Function

End Class
