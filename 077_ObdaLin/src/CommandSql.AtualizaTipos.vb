' Builds T-SQL "upsert" batches as strings for a set of product, promotion, tax and lookup tables;
' nothing here opens a connection or runs a command. Every function returns a batch that checks
' whether a row with the table's key exists and then either updates it or inserts it, stamping
' DTA_ULT_ALTERACAO with the server's GETDATE() in both branches. Most batches use named @
' parameters that the caller must bind on the command before running it. UpdatePromocao,
' UpdateTipoContato, UpdateUnidadeMedida and UpdateUnidadePrd instead splice caller values into
' quoted literals after doubling single quotes. Every function returns String.Empty if building
' the text throws, so callers should treat an empty result as "no SQL".
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports Auxiliares
Imports Conexao.Conexao

Partial Public Class CommandSql

    Public Shared Function UpdatePrdKit() As String
        Dim strSQL As String
        Try

            ' The IF EXISTS probe and the UPDATE's WHERE use the same three-column key, so the
            ' update touches exactly the rows the probe found. Setting COD_LOJA to @CODLOJA writes
            ' back the value the WHERE already matched, so the store of a row never changes here.
            ' Only QTA_PEDIDO and the timestamp actually change.
            strSQL = " IF EXISTS(SELECT COD_KIT FROM TB_KIT WHERE COD_KIT=@CODKIT AND  COD_PRODUTO=@CODPRODUTO AND COD_LOJA = @CODLOJA)
  BEGIN
     UPDATE TB_KIT SET 
     QTA_PEDIDO=@QTAPEDIDO,
     COD_LOJA=@CODLOJA,
     DTA_ULT_ALTERACAO=GETDATE()
     WHERE 
     COD_KIT=@CODKIT AND 
     COD_PRODUTO=@CODPRODUTO AND 
     COD_LOJA = @CODLOJA 
  END
  ELSE
  BEGIN
     INSERT INTO TB_KIT 
        (COD_KIT, COD_PRODUTO, QTA_PEDIDO, COD_LOJA, DTA_ULT_ALTERACAO)
        VALUES
        (@CODKIT, @CODPRODUTO, @QTAPEDIDO, @CODLOJA, GETDATE())
  END"
            Return strSQL
        Catch ex As Exception
            ' On any exception the caller receives an empty string rather than partial SQL, the
            ' same failure signal every function in this class uses.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for batch (lot) rows; the caller must bind all ten @ parameters, because the INSERT
    ''' branch uses every one of them.
    ''' </summary>
    Public Shared Function UpdatePrdLote() As String
        Dim strSQL As String
        Try

            ' The key has five columns, including the movement number and the movement date. A lot
            ' with the same number, product and store but a different movement date therefore gets
            ' a new row instead of updating the existing one. For example, lot L1 moved on two
            ' different days yields two rows.
            strSQL = " IF EXISTS(SELECT NRO_LOTE FROM TB_LOTE  WHERE  NRO_LOTE = @NROLOTE AND  COD_PRODUTO = @CODPRODUTO AND 
 COD_LOJA = @CODLOJA AND  NRO_MOVIMENTACAO = @NROMOVIMENTACAO AND
 DTA_MOVIMENTACAO = @DTAMOVIMENTACAO)
  BEGIN
     UPDATE TB_LOTE SET 
        STATUS_LOTE=@STATUSLOTE,
        QTA_LOTE=@QTALOTE,
        DTA_FABRICACAO=@DTAFABRICACAO,
        DTA_VENCIMENTO=@DTAVENCIMENTO,
        QTA_ENTRADA=@QTAENTRADA,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE NRO_LOTE=@NROLOTE AND COD_PRODUTO=@CODPRODUTO AND
           COD_LOJA=@CODLOJA AND NRO_MOVIMENTACAO=@NROMOVIMENTACAO
           AND DTA_MOVIMENTACAO=@DTAMOVIMENTACAO
  END
  ELSE
  BEGIN
     INSERT INTO TB_LOTE 
        (NRO_LOTE, COD_PRODUTO, NRO_MOVIMENTACAO, COD_LOJA, DTA_MOVIMENTACAO,
         STATUS_LOTE, QTA_LOTE, DTA_VENCIMENTO, DTA_FABRICACAO, QTA_ENTRADA, DTA_ULT_ALTERACAO)
        VALUES
        (@NROLOTE, @CODPRODUTO, @NROMOVIMENTACAO, @CODLOJA, @DTAMOVIMENTACAO,
         @STATUSLOTE, @QTALOTE, @DTAVENCIMENTO, @DTAFABRICACAO, @QTAENTRADA, GETDATE())
  END"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for product relationship rows, keyed on the product code alone.
    ''' </summary>
    Public Shared Function UpdatePrdRelaciona() As String
        Dim strSQL As String
        Try

            ' Because the probe and the WHERE use only COD_PRODUTO, a product holds at most one
            ' relationship through this path. If several rows already share that product, the
            ' UPDATE rewrites all of them with the same detail values.
            strSQL = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_RELACIONA WHERE COD_PRODUTO=@CODPRODUTO )
  BEGIN
     UPDATE TB_PRODUTO_RELACIONA SET 
        COD_DETALHE=@CODDETALHE,
        FLAG_DETALHE=@FLAGDETALHE,
        QTA_DETALHE=@QTADETALHE,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_PRODUTO=@CODPRODUTO
  END
  ELSE
  BEGIN
     INSERT INTO TB_PRODUTO_RELACIONA  
        (COD_PRODUTO, COD_DETALHE, FLAG_DETALHE, QTA_DETALHE, DTA_ULT_ALTERACAO)
        VALUES
        (@CODPRODUTO, @CODDETALHE, @FLAGDETALHE, @QTADETALHE, GETDATE())
  END"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function UpdatePromocao(ByVal sLoja As String) As String
        Dim strSQL As String
        Try

            ' Every descriptive and flag column is overwritten on update, so the caller must bind
            ' all thirteen parameters even to change a single flag.
            strSQL = " IF EXISTS(SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO=@CODPROMOCAO)
  BEGIN
     UPDATE TB_PROMOCAO SET 
        DSC_PROMOCAO=@DSCPROMOCAO,
        DTA_FIMVAL=@DTAFIMVAL,
        DTA_INIVAL=@DTAINIVAL,
        STATUS_PROMOCAO=@STATUSPROMOCAO,
        FLAG_TABELA=@FLAGTABELA,
        FLAG_IDENTIFICA=@FLAGIDENTIFICA,
        FLAG_CRM=@FLAGCRM,
        FLAG_CLI=@FLAGCLI,
        FLAG_PROMOCAO=@FLAGPROMOCAO,
        FLAG_SHARE=@FLAGSHARE,
        PER_INDICE=@PERINDICE, 
        FLAG_ECOMMERCE=@FLAGECOMMERCE,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_PROMOCAO=@CODPROMOCAO 
  END
  ELSE
  BEGIN
     INSERT INTO TB_PROMOCAO  
        (COD_PROMOCAO, DSC_PROMOCAO, DTA_FIMVAL, DTA_INIVAL, STATUS_PROMOCAO, FLAG_TABELA, FLAG_IDENTIFICA, FLAG_CRM, FLAG_CLI, FLAG_PROMOCAO, FLAG_SHARE, PER_INDICE, FLAG_ECOMMERCE, DTA_ULT_ALTERACAO)
        VALUES
        (@CODPROMOCAO, @DSCPROMOCAO, @DTAFIMVAL, @DTAINIVAL, @STATUSPROMOCAO, @FLAGTABELA, @FLAGIDENTIFICA, @FLAGCRM, @FLAGCLI, @FLAGPROMOCAO, @FLAGSHARE, @PERINDICE, @FLAGECOMMERCE, GETDATE())
  END"

            ' In Visual Basic a Nothing string compares equal to String.Empty, so both Nothing and
            ' "" skip the store link and only the promotion header is written.
            If sLoja <> String.Empty Then
                ' The store code goes into the text as a literal rather than a parameter, so each
                ' single quote is doubled to keep it inside the T-SQL string. For example, A'B
                ' becomes 'A''B'.
                sLoja = Replace(sLoja, "'", "''")
                ' The second statement is appended to the same batch and runs after the header
                ' upsert. On update it changes only the timestamp, because the link row carries no
                ' other data.
                strSQL &= " IF EXISTS(SELECT COD_PROMOCAO FROM TB_PROMO_LOJA WHERE COD_PROMOCAO=@CODPROMOCAO AND COD_LOJA='" & sLoja & "')
  BEGIN
     UPDATE TB_PROMO_LOJA SET 
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_PROMOCAO=@CODPROMOCAO AND COD_LOJA='" & sLoja & "'
  END
  ELSE
  BEGIN
     INSERT INTO TB_PROMO_LOJA  
        (COD_PROMOCAO, COD_LOJA, DTA_ULT_ALTERACAO)
        VALUES
        (@CODPROMOCAO, '" & sLoja & "',  GETDATE())
  END"
            End If

            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for a promotion's discount on a whole product line, keyed on promotion plus line.
    ''' </summary>
    Public Shared Function UpdatePromoLinha() As String
        Dim strSQL As String
        Try

            ' The discount and product status are replaced on update. The key columns are left as
            ' they are, so moving a discount to another line inserts a new row.
            strSQL = " IF EXISTS(SELECT COD_PROMOCAO FROM TB_PROMO_LINHA  WHERE  COD_PROMOCAO= @CODPROMOCAO AND  COD_LINHA_PRODUTO= @CODLINHAPRODUTO)
  BEGIN
       UPDATE TB_PROMO_LINHA SET 
              NRO_DESCONTO=@NRODESCONTO,
              STATUS_PRODUTO=@STATUSPRODUTO,
              DTA_ULT_ALTERACAO=GETDATE()
              WHERE 
              COD_PROMOCAO = @CODPROMOCAO AND 
              COD_LINHA_PRODUTO = @CODLINHAPRODUTO 
 END
 ELSE
 BEGIN
     INSERT INTO TB_PROMO_LINHA  
        (COD_PROMOCAO, COD_LINHA_PRODUTO, NRO_DESCONTO, STATUS_PRODUTO, DTA_ULT_ALTERACAO)
        VALUES
        (@CODPROMOCAO, @CODLINHAPRODUTO, @NRODESCONTO,  @STATUSPRODUTO, GETDATE())
 END"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for per-product promotion rows, where the buy and pay quantities are part of the key.
    ''' </summary>
    Public Shared Function UpdatePromoPrd() As String
        Dim strSQL As String
        Try

            ' With QTD_PAGUE and QTD_COMPRE in the key, changing a buy/pay pair inserts instead of
            ' updating. For example, if a row for promotion 1, product 5 with buy 3 pay 2 exists,
            ' calling with buy 4 pay 3 adds a second row. The SET of both quantities writes back
            ' the values already matched.
            strSQL = " IF EXISTS(SELECT COD_PROMOCAO FROM TB_PROMO_PRODUTO 
 WHERE 
 COD_PROMOCAO=@CODPROMOCAO AND 
 COD_PRODUTO=@CODPRODUTO AND 
 QTD_PAGUE = @QTDPAGUE AND 
 QTD_COMPRE = @QTDCOMPRE )
  BEGIN
     UPDATE TB_PROMO_PRODUTO SET 
        NRO_DESCONTO=@NRODESCONTO,
        VLR_FINAL=@VLRFINAL,
        STATUS_PRODUTO=@STATUSPRODUTO,
        DTA_ULT_ALTERACAO=GETDATE(), 
        QTD_PAGUE = @QTDPAGUE, 
        QTD_COMPRE = @QTDCOMPRE 
 WHERE 
 COD_PROMOCAO=@CODPROMOCAO AND 
 COD_PRODUTO=@CODPRODUTO AND 
 QTD_PAGUE = @QTDPAGUE AND 
 QTD_COMPRE = @QTDCOMPRE 
  END 
  ELSE 
  BEGIN
     INSERT INTO TB_PROMO_PRODUTO  
        (COD_PROMOCAO, COD_PRODUTO, NRO_DESCONTO, VLR_FINAL, STATUS_PRODUTO, DTA_ULT_ALTERACAO, QTD_PAGUE, QTD_COMPRE)
        VALUES
        (@CODPROMOCAO, @CODPRODUTO, @NRODESCONTO, @VLRFINAL, @STATUSPRODUTO, GETDATE(), @QTDPAGUE, @QTDCOMPRE)
  End"
            Return strSQL

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for prescription-type records, keyed on COD_RECEITUARIO; the store and system user
    ''' are overwritten on each update.
    ''' </summary>
    Public Shared Function UpdateReceituario() As String
        Dim strSQL As String
        Try

            strSQL = " If EXISTS(Select COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO=@CODRECEITUARIO)
  BEGIN
     UPDATE TB_RECEITUARIO Set 
        DSC_RECEITUARIO=@DSCRECEITUARIO,
        COD_LOJA=@CODLOJA,
        COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_RECEITUARIO=@CODRECEITUARIO
  End
  Else
  BEGIN
     INSERT INTO TB_RECEITUARIO  
        (COD_RECEITUARIO, DSC_RECEITUARIO, COD_LOJA, COD_USUARIO_SISTEMA, DTA_ULT_ALTERACAO)
        VALUES
        (@CODRECEITUARIO, @DSCRECEITUARIO, @CODLOJA, @CODUSUARIOSISTEMA, GETDATE())
  End"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Upsert for tax-reduction rows, keyed on product, store and UF. The same product in another
    ''' state or store is therefore a separate row.
    ''' </summary>
    Public Shared Function UpdateReducao() As String
        Dim strSQL As String
        Try

            ' All four tax fields and the situation code are replaced together on update, so the
            ' caller must bind them even when only the percentage changes.
            strSQL = " If EXISTS(Select COD_PRODUTO FROM TB_REDUCAO WHERE COD_PRODUTO=@CODPRODUTO And  COD_LOJA=@CODLOJA AND UF = @UF)
  BEGIN
     UPDATE TB_REDUCAO Set 
        PER_REDUCAO=@PERREDUCAO,
        STS_REDUCAO=@STSREDUCAO,
        COD_SITUACAO=@CODSITUACAO,
        PER_TRIBUTACAO=@PERTRIBUTACAO,
        COD_TRIBUTACAO=@CODTRIBUTACAO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_PRODUTO=@CODPRODUTO And COD_LOJA=@CODLOJA AND UF = @UF
  End
  Else
  BEGIN
     INSERT INTO TB_REDUCAO  
        (COD_PRODUTO, COD_LOJA, PER_REDUCAO, STS_REDUCAO, COD_SITUACAO, PER_TRIBUTACAO, COD_TRIBUTACAO, DTA_ULT_ALTERACAO, UF)
        VALUES
        (@CODPRODUTO, @CODLOJA, @PERREDUCAO, @STSREDUCAO, @CODSITUACAO, @PERTRIBUTACAO, @CODTRIBUTACAO, GETDATE(), @UF)
  End"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for sector descriptions, keyed on COD_SETOR.
    ''' </summary>
    Public Shared Function UpdateSetor() As String
        Dim strSQL As String
        Try

            strSQL = " If EXISTS(Select COD_SETOR FROM TB_SETOR WHERE COD_SETOR=@CODSETOR)
  BEGIN
     UPDATE TB_SETOR Set 
        DSC_SETOR=@DSCSETOR,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_SETOR=@CODSETOR
  End
  Else
  BEGIN
     INSERT INTO TB_SETOR  
        (COD_SETOR, DSC_SETOR, DTA_ULT_ALTERACAO)
        VALUES
        (@CODSETOR, @DSCSETOR, GETDATE())
  End"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for situation descriptions, keyed on COD_SITUACAO.
    ''' </summary>
    Public Shared Function UpdateSituacao() As String
        Dim strSQL As String
        Try

            strSQL = " If EXISTS(Select COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO=@CODSITUACAO)
  BEGIN
     UPDATE TB_SITUACAO Set 
        DSC_SITUACAO=@DSCSITUACAO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_SITUACAO=@CODSITUACAO
  End
  Else
  BEGIN
     INSERT INTO TB_SITUACAO  
        (COD_SITUACAO, DSC_SITUACAO, DTA_ULT_ALTERACAO)
        VALUES
        (@CODSITUACAO, @DSCSITUACAO, GETDATE())
  End"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for TEF configuration rows, keyed on the TEF code and the store together.
    ''' </summary>
    Public Shared Function UpdateTEF() As String
        Dim strSQL As String
        Try

            ' Because COD_LOJA is part of the key, the same TEF code configured in two stores
            ' produces two independent rows.
            strSQL = " If EXISTS(Select COD_TEF FROM TB_TEF WHERE COD_TEF=@CODTEF AND COD_LOJA=@CODLOJA)
  BEGIN
     UPDATE TB_TEF Set 
        DSC_TEF=@DSCTEF,
        STATUS_TEF=@STATUSTEF,
        DSC_DESCRICAO=@DSCDESCRICAO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TEF=@CODTEF AND COD_LOJA=@CODLOJA
  End
  Else
  BEGIN
     INSERT INTO TB_TEF  
        (COD_TEF, DSC_TEF, STATUS_TEF, DSC_DESCRICAO, COD_LOJA, DTA_ULT_ALTERACAO)
        VALUES
        (@CODTEF, @DSCTEF, @STATUSTEF, @DSCDESCRICAO, @CODLOJA, GETDATE())
  End"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for client-type descriptions, keyed on COD_TIPO_CLIENTE.
    ''' </summary>
    Public Shared Function UpdateTipoCliente() As String
        Dim strSQL As String
        Try

            strSQL = " If EXISTS(Select COD_TIPO_CLIENTE FROM TB_TIPO_CLIENTE WHERE COD_TIPO_CLIENTE=@CODTIPOCLIENTE)
  BEGIN
     UPDATE TB_TIPO_CLIENTE Set 
        DSC_TIPO_CLIENTE=@DSCTIPOCLIENTE,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TIPO_CLIENTE=@CODTIPOCLIENTE
  End
  Else
  BEGIN
     INSERT INTO TB_TIPO_CLIENTE  
        (COD_TIPO_CLIENTE, DSC_TIPO_CLIENTE, DTA_ULT_ALTERACAO)
        VALUES
        (@CODTIPOCLIENTE, @DSCTIPOCLIENTE, GETDATE())
  End"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the contact-type upsert from a structure, with no @ parameters, so the returned text
    ''' runs as is.
    ''' </summary>
    Public Shared Function UpdateTipoContato(ByVal strTpContato As ClassEstrutura.TB_TIPO_CONTATO) As String
        Dim strSQL As String
        Try
            ' Both values have their single quotes doubled before being placed between quotes
            ' below. For example, the description Tel's becomes 'Tel''s' in the SQL.
            Dim sCodTipoContato As String = Replace(strTpContato.sCOD_TIPO_CONTATO, "'", "''")
            Dim sDscTipoContato As String = Replace(strTpContato.sDSC_TIPO_CONTATO, "'", "''")

            ' The code appears three times (probe, WHERE and INSERT), all from the same escaped
            ' variable, so the three always match.
            strSQL = " If EXISTS(Select COD_TIPO_CONTATO FROM TB_TIPO_CONTATO  WHERE COD_TIPO_CONTATO ='" & sCodTipoContato & "')
  BEGIN
     UPDATE TB_TIPO_CONTATO  SET 
        DSC_TIPO_CONTATO='" & sDscTipoContato & "',
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TIPO_CONTATO='" & sCodTipoContato & "'
  END
  ELSE
  BEGIN
     INSERT INTO TB_TIPO_CONTATO  
        (COD_TIPO_CONTATO, DSC_TIPO_CONTATO, DTA_ULT_ALTERACAO)
        VALUES
        ('" & sCodTipoContato & "','" & sDscTipoContato & "', GETDATE())
  END"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for document-type descriptions, keyed on COD_TIPO_DOCUMENTO.
    ''' </summary>
    Public Shared Function UpdateTipoDocumento() As String
        Dim strSQL As String
        Try

            strSQL = " IF EXISTS(SELECT COD_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO)
  BEGIN
     UPDATE TB_TIPO_DOCUMENTO SET 
        DSC_TIPO_DOCUMENTO=@DSCTIPODOCUMENTO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO
  END
  ELSE
  BEGIN
     INSERT INTO TB_TIPO_DOCUMENTO  
        (COD_TIPO_DOCUMENTO, DSC_TIPO_DOCUMENTO, DTA_ULT_ALTERACAO)
        VALUES
        (@CODTIPODOCUMENTO, @DSCTIPODOCUMENTO, GETDATE())
  END"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Upsert for manufacturer-type descriptions, keyed on COD_TIPO_FABRICANTE.
    ''' </summary>
    Public Shared Function UpdateTipoFabricante() As String
        Dim strSQL As String
        Try

            strSQL = " IF EXISTS(SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE=@CODTIPOFABRICANTE)
  BEGIN
     UPDATE TB_TIPO_FABRICANTE SET 
        DSC_TIPO_FABRICANTE=@DSCTIPOFABRICANTE,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TIPO_FABRICANTE=@CODTIPOFABRICANTE
  END
  ELSE
  BEGIN
     INSERT INTO TB_TIPO_FABRICANTE  
        (COD_TIPO_FABRICANTE, DSC_TIPO_FABRICANTE, DTA_ULT_ALTERACAO)
        VALUES
        (@CODTIPOFABRICANTE, @DSCTIPOFABRICANTE, GETDATE())
  END"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for book-type descriptions, keyed on COD_TIPO_LIVRO.
    ''' </summary>
    Public Shared Function UpdateTipoLivro() As String
        Dim strSQL As String
        Try

            strSQL = " IF EXISTS(SELECT COD_TIPO_LIVRO FROM TB_TIPO_LIVRO WHERE COD_TIPO_LIVRO=@CODTIPOLIVRO)
  BEGIN
     UPDATE TB_TIPO_LIVRO SET 
        DSC_TIPO_LIVRO=@DSCTIPOLIVRO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TIPO_LIVRO=@CODTIPOLIVRO
  END
  ELSE
  BEGIN
     INSERT INTO TB_TIPO_LIVRO  
        (COD_TIPO_LIVRO, DSC_TIPO_LIVRO, DTA_ULT_ALTERACAO)
        VALUES
        (@CODTIPOLIVRO, @DSCTIPOLIVRO, GETDATE())
  END"
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Upsert for product-type descriptions, keyed on COD_TIPO_PRODUTO.
    ''' </summary>
    Public Shared Function UpdateTipoProduto() As String
        Dim strSQL As String
        Try

            strSQL = " IF EXISTS(SELECT COD_TIPO_PRODUTO FROM TB_TIPO_PRODUTO WHERE COD_TIPO_PRODUTO=@CODTIPOPRODUTO)
  BEGIN
     UPDATE TB_TIPO_PRODUTO SET 
        DSC_TIPO_PRODUTO=@DSCTIPOPRODUTO,
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE COD_TIPO_PRODUTO=@CODTIPOPRODUTO
  END
  ELSE
  BEGIN
     INSERT INTO TB_TIPO_PRODUTO  
        (COD_TIPO_PRODUTO, DSC_TIPO_PRODUTO, DTA_ULT_ALTERACAO)
        VALUES
        (@CODTIPOPRODUTO, @DSCTIPOPRODUTO, GETDATE())
  END  "
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds a unit-of-measure upsert with literal values. The order is inverted from the other
    ''' functions: IF NOT EXISTS inserts, otherwise it updates.
    ''' </summary>
    Public Shared Function UpdateUnidadeMedida(ByVal strUni As ClassEstrutura.TB_UNIDADE_MEDIDA) As String
        Dim strSQL As String
        Try
            ' A Nothing or empty field is replaced by the bare keyword NULL. Any other value
            ' becomes a quoted literal with its quotes doubled. For example, KG becomes 'KG'.
            If strUni.sCOD_UNIDADE_MEDIDA Is Nothing Or strUni.sCOD_UNIDADE_MEDIDA = String.Empty Then
                strUni.sCOD_UNIDADE_MEDIDA = "NULL"
            Else
                ' The structure's fields are overwritten with their SQL literal form, and these
                ' rewritten fields are what the concatenation below reads.
                strUni.sCOD_UNIDADE_MEDIDA = "'" & Replace(strUni.sCOD_UNIDADE_MEDIDA, "'", "''") & "'"
            End If

            If strUni.sDSC_UNIDADE_MEDIDA Is Nothing Or strUni.sDSC_UNIDADE_MEDIDA = String.Empty Then
                strUni.sDSC_UNIDADE_MEDIDA = "NULL"
            Else
                strUni.sDSC_UNIDADE_MEDIDA = "'" & Replace(strUni.sDSC_UNIDADE_MEDIDA, "'", "''") & "'"
            End If

            ' With a NULL code, the probe compares COD_UNIDADE_MEDIDA = NULL, which is not true
            ' under the default ANSI_NULLS setting. The INSERT branch then runs with a NULL code.
            ' The vbCrLf and vbTab pieces only lay out the text and do not change the statement.
            strSQL = " IF NOT EXISTS(SELECT COD_UNIDADE_MEDIDA FROM TB_UNIDADE_MEDIDA WHERE COD_UNIDADE_MEDIDA = " & strUni.sCOD_UNIDADE_MEDIDA & ") " & vbCrLf & _
            " BEGIN " & vbCrLf & _
            " " & vbTab & vbTab & "INSERT INTO TB_UNIDADE_MEDIDA( " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_UNIDADE_MEDIDA, " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_UNIDADE_MEDIDA, " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & strUni.sCOD_UNIDADE_MEDIDA & ", " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & strUni.sDSC_UNIDADE_MEDIDA & ", " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf & _
            " END " & vbCrLf & _
            " ELSE " & vbCrLf & _
            " BEGIN " & vbCrLf & _
            " " & vbTab & vbTab & "UPDATE TB_UNIDADE_MEDIDA SET " & vbCrLf & _
            " " & vbTab & vbTab & "DSC_UNIDADE_MEDIDA = " & strUni.sDSC_UNIDADE_MEDIDA & ", " & vbCrLf & _
            " " & vbTab & vbTab & "DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
            " " & vbTab & vbTab & "WHERE " & vbCrLf & _
            " " & vbTab & vbTab & "COD_UNIDADE_MEDIDA = " & strUni.sCOD_UNIDADE_MEDIDA & " " & vbCrLf & _
            " END " & vbCrLf
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same literal-building upsert as UpdateUnidadeMedida, applied to TB_UNIDADE and its
    ''' COD_UNIDADE/DSC_UNIDADE fields.
    ''' </summary>
    Public Shared Function UpdateUnidadePrd(ByVal strUniPrd As ClassEstrutura.TB_UNIDADE) As String
        Dim strSQL As String
        Try
            ' An empty or Nothing value becomes NULL and anything else a quoted, quote-doubled
            ' literal, matching the rules used for units of measure.
            If strUniPrd.sCOD_UNIDADE Is Nothing Or strUniPrd.sCOD_UNIDADE = String.Empty Then
                strUniPrd.sCOD_UNIDADE = "NULL"
            Else
                strUniPrd.sCOD_UNIDADE = "'" & Replace(strUniPrd.sCOD_UNIDADE, "'", "''") & "'"
            End If

            If strUniPrd.sDSC_UNIDADE Is Nothing Or strUniPrd.sDSC_UNIDADE = String.Empty Then
                strUniPrd.sDSC_UNIDADE = "NULL"
            Else
                strUniPrd.sDSC_UNIDADE = "'" & Replace(strUniPrd.sDSC_UNIDADE, "'", "''") & "'"
            End If

            ' The insert runs when no row matches the code; otherwise only the description and
            ' timestamp are updated, and the code itself is left as it is.
            strSQL = " IF NOT EXISTS(SELECT COD_UNIDADE FROM TB_UNIDADE WHERE COD_UNIDADE = " & strUniPrd.sCOD_UNIDADE & ") " & vbCrLf & _
            " BEGIN " & vbCrLf & _
            " " & vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_UNIDADE, " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_UNIDADE, " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & strUniPrd.sCOD_UNIDADE & ", " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & strUniPrd.sDSC_UNIDADE & ", " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf & _
            " END " & vbCrLf & _
            " ELSE " & vbCrLf & _
            " BEGIN " & vbCrLf & _
            " " & vbTab & vbTab & "UPDATE TB_UNIDADE SET " & vbCrLf & _
            " " & vbTab & vbTab & "DSC_UNIDADE = " & strUniPrd.sDSC_UNIDADE & ", " & vbCrLf & _
            " " & vbTab & vbTab & "DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
            " " & vbTab & vbTab & "WHERE " & vbCrLf & _
            " " & vbTab & vbTab & "COD_UNIDADE = " & strUniPrd.sCOD_UNIDADE & " " & vbCrLf & _
            " END " & vbCrLf
            Return strSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
