''' <summary>
''' Builds SQL Server command text for reading and updating orders, order lines, manufacturers,
''' stores, FTP settings and file layouts; every method is Shared and only returns a string, and the
''' caller executes it. Some methods return text with named @ parameters that the caller must bind.
''' The others write values into the text as literals, passing strings through Aspas and writing
''' decimals with a dot as the separator. Each method catches any exception and returns
''' String.Empty, so callers must check for an empty result before executing it. The IDE_PEDIDO
''' value that SelecionaPedido returns is the integer key that the order-line update, delete and
''' lookup methods take.
''' </summary>
Public Class CommandComunicacao

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted SQL literal by doubling each apostrophe, so
    ''' "D'AGUA" becomes "D''AGUA". Nothing is returned unchanged; VB's &amp; operator then treats
    ''' it as an empty string, which gives the literal ''.
    ''' </summary>
    Private Shared Function Aspas(sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    Public Shared Function Produtos() As String
        Try
            Return " SELECT " & vbCrLf &
                   " TB_PEDIDO.*, " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.*, " & vbCrLf &
                   " TB_FABRICANTE.*, " & vbCrLf &
                   " TB_CODIGO_ALTERNATIVO.*, " & vbCrLf &
                   " TB_EMPRESAS.*, " & vbCrLf &
                   " TB_PRODUTO_BASICO.*, " & vbCrLf &
                   " ISNULL(F.DSC_FANTASIA,'') AS DSC_FABRICANTE, " & vbCrLf &
                   " C.COD_ALTERNATIVO AS COD_ALTERNATIVO_COTEFACIL " & vbCrLf &
                   " FROM TB_PEDIDO " & vbCrLf &
                   " LEFT OUTER JOIN TB_PEDIDO_PRODUTO ON " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.IDE_PEDIDO = TB_PEDIDO.IDE_PEDIDO And " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.NRO_PEDIDO = TB_PEDIDO.NRO_PEDIDO And " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.COD_LOJA = TB_PEDIDO.COD_LOJA " & vbCrLf &
                   " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
                   " TB_FABRICANTE.COD_FABRICANTE = TB_PEDIDO.COD_RELACIONA " & vbCrLf &
                   " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " & vbCrLf &
                   " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE And " & vbCrLf &
                   " TB_CODIGO_ALTERNATIVO.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO And " & vbCrLf &
                   " TB_CODIGO_ALTERNATIVO.COD_LOJA = TB_PEDIDO.COD_LOJA AND " & vbCrLf &
                   " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = (SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO " &
                   " WHERE " &
                   " COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE AND " &
                   " COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO AND " &
                   " COD_LOJA = TB_PEDIDO.COD_LOJA) " & vbCrLf &
                   " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf &
                   " TB_PEDIDO.COD_LOJA = TB_EMPRESAS.COD_LOJA " & vbCrLf &
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf &
                   " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO " & vbCrLf &
                   " LEFT OUTER JOIN TB_FABRICANTE F ON " & vbCrLf &
                   " F.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
                   " LEFT OUTER JOIN TB_FABRICANTE F1 ON  " & vbCrLf &
                   " F1.COD_FABRICANTE = @CODCOTEFACIL  " & vbCrLf &
                   " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO C ON  " & vbCrLf &
                   " C.COD_FABRICANTE = F1.COD_FABRICANTE And " & vbCrLf &
                   " C.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO And  " & vbCrLf &
                   " C.COD_LOJA = TB_PEDIDO.COD_LOJA And " & vbCrLf &
                   " C.COD_ALTERNATIVO = (SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO " &
                   " WHERE " &
                   " COD_FABRICANTE = F1.COD_FABRICANTE AND " &
                   " COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO AND " &
                   " COD_LOJA = TB_PEDIDO.COD_LOJA)  " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " TB_PEDIDO.FLAG_RELACIONA = @FLAGRELACIONA And " & vbCrLf &
                   " TB_PEDIDO.STATUS_PEDIDO = @STATUSPEDIDO And " & vbCrLf &
                   " TB_PEDIDO.NRO_PEDIDO = @NROPEDIDO And " & vbCrLf &
                   " TB_PEDIDO.IDE_PEDIDO = @IDEPEDIDO And " & vbCrLf &
                   " TB_PEDIDO.COD_LOJA = @CODLOJA And " & vbCrLf &
                   " TB_PEDIDO.COD_RELACIONA = @CODRELACIONA" & vbCrLf &
                   " ORDER BY TB_PEDIDO.NRO_PEDIDO "

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Pedido(sNroPedido As String, Optional sStatus As String = "G") As String

        Try
            Dim sSQL As String

            sSQL = " SELECT " & vbCrLf &
           " TB_PEDIDO.IDE_PEDIDO, " & vbCrLf &
           " TB_PEDIDO.NRO_PEDIDO, " & vbCrLf &
           " TB_PEDIDO.COD_RELACIONA, " & vbCrLf &
           " TB_PEDIDO.COD_USER, " & vbCrLf &
           " TB_PEDIDO.DTA_EMISSAO, " & vbCrLf &
           " TB_PEDIDO.DSC_CABECARIO, " & vbCrLf &
           " TB_PEDIDO.DTA_ENTREGA, " & vbCrLf &
           " TB_PEDIDO.FLAG_TAB, " & vbCrLf &
           " TB_PEDIDO.STATUS_PEDIDO, " & vbCrLf &
           " TB_PEDIDO.PER_DESF, " & vbCrLf &
           " TB_PEDIDO.PER_DES1, " & vbCrLf &
           " TB_PEDIDO.PER_DES2, " & vbCrLf &
           " TB_PEDIDO.PER_DES3, " & vbCrLf &
           " TB_PEDIDO.FLAG_RELACIONA, " & vbCrLf &
           " isnull(TB_PEDIDO.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_RETIDO,0) AS VLR_RETIDO, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_OUTROS,0) AS VLR_OUTROS, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_BRUTO,0) AS VLR_BRUTO, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_REPASSE,0) AS VLR_REPASSE, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_DESF,0) AS VLR_DESF, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_DES1,0) AS VLR_DES1, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_DES2,0) AS VLR_DES2, " & vbCrLf &
           " ISNULL(TB_PEDIDO.VLR_DES3,0) AS VLR_DES3, " & vbCrLf &
           " TB_PEDIDO.FLAG_PEDIDO, " & vbCrLf &
           " TB_PEDIDO.COD_LOJA " & vbCrLf &
           " FROM TB_PEDIDO " & vbCrLf &
           " WHERE " & vbCrLf &
           " COD_RELACIONA = @CODRELACIONA AND " & vbCrLf &
           " FLAG_RELACIONA = 'F' AND " & vbCrLf &
           " FLAG_PEDIDO <> 'R' "

            ' A non-empty sStatus adds the filter STATUS_PEDIDO = 'G'. An empty string drops the
            ' status filter, so orders of any status are returned.
            If Not sStatus = String.Empty Then
                sSQL = sSQL & " AND STATUS_PEDIDO = 'G' " & vbCrLf
            End If

            ' In multi-store mode the store filter is written as IN ( @CODLOJA ), otherwise as an
            ' equality. Both forms use the same single @CODLOJA parameter.
            If Not Almevik.ProPublicas.bMultiloja Then
                sSQL = sSQL & " AND COD_LOJA = @CODLOJA "
            Else
                sSQL = sSQL & " AND COD_LOJA IN ( @CODLOJA ) "
            End If

            ' An empty sNroPedido leaves out the number filter and returns every matching order.
            ' Otherwise the number is compared as a quoted literal.
            If Not sNroPedido = String.Empty Then
                sSQL = sSQL & " AND NRO_PEDIDO = '" & Aspas(sNroPedido) & "' "
            End If

            Return sSQL

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one order's lines with VALOR_COMPRA defaulting to 0, QTA_EMBALAGEM to 1 and QTD to 0
    ''' when null. The line is found either by product code or by the manufacturer's alternative
    ''' code. The manufacturer F is reached through TB_PEDIDO.COD_RELACIONA.
    ''' </summary>
    Public Shared Function Pedido_Produto(iIdePedido As Integer, sCodProduto As String, sCodAlternativo As String) As String
        Try

            ' The WHERE clause ends with AND and a line break here, so one of the two branches
            ' below must always add the second condition.
            Dim sSql As String = " SELECT " & vbCrLf &
              " TB_PEDIDO_PRODUTO.COD_PRODUTO, " & vbCrLf &
              " TB_PEDIDO_PRODUTO.DSC_PRODUTO, " & vbCrLf &
              " TB_PEDIDO_PRODUTO.COD_LOJA, " & vbCrLf &
              " ISNULL(TB_PEDIDO_PRODUTO.VLR_VENDA,0) AS VALOR_COMPRA, " & vbCrLf &
              " ISNULL(TB_PEDIDO_PRODUTO.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
              " ISNULL(TB_PEDIDO_PRODUTO.QTA_PEDIDA,0) AS QTD " & vbCrLf &
              " FROM TB_PEDIDO_PRODUTO " & vbCrLf &
              " LEFT OUTER JOIN TB_PEDIDO ON " & vbCrLf &
              " TB_PEDIDO.IDE_PEDIDO = TB_PEDIDO_PRODUTO.IDE_PEDIDO " & vbCrLf &
              " LEFT OUTER JOIN TB_FABRICANTE F ON " & vbCrLf &
              " F.COD_FABRICANTE = TB_PEDIDO.COD_RELACIONA " & vbCrLf &
              " WHERE " & vbCrLf &
              " TB_PEDIDO_PRODUTO.IDE_PEDIDO = " & iIdePedido & " AND " & vbCrLf

            ' A product code made only of spaces counts as blank, so the alternative-code branch
            ' is used. A Nothing sCodProduto makes Trim throw, and the Catch then returns
            ' String.Empty.
            If Not sCodProduto.Trim = String.Empty Then
                sSql = sSql & " TB_PEDIDO_PRODUTO.COD_PRODUTO = '" & Aspas(sCodProduto) & "' "
            Else
                ' Takes the first product mapped to sCodAlternativo for the order's manufacturer.
                ' If no mapping exists, the subquery yields NULL and no line matches.
                sSql = sSql & " COD_PRODUTO = (SELECT TOP 1 COD_PRODUTO " & vbCrLf &
                              " FROM TB_CODIGO_ALTERNATIVO " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " COD_ALTERNATIVO = '" & Aspas(sCodAlternativo) & "' AND " & vbCrLf &
                              " COD_FABRICANTE = F.COD_FABRICANTE) " & vbCrLf
            End If

            Return sSql

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Selects the lines of an order that appear neither in dtProd nor with any quantity served,
    ''' that is, lines with QTA_ATENDIDA null or 0. dtProd must have a COD_PRODUTO column. If dtProd
    ''' is Nothing or lacks that column, the exception turns the result into String.Empty.
    ''' </summary>
    Public Shared Function Produto_Falta(iIdePedido As Integer, dtProd As DataTable) As String

        Try
            Dim sSql As String = " SELECT " & vbCrLf &
                               " TB_PEDIDO_PRODUTO.COD_PRODUTO, " & vbCrLf &
                               " TB_PEDIDO_PRODUTO.DSC_PRODUTO, " & vbCrLf &
                               " TB_PEDIDO_PRODUTO.COD_LOJA, " & vbCrLf &
                               " ISNULL(TB_PEDIDO_PRODUTO.VLR_VENDA,0) AS VALOR_COMPRA, " & vbCrLf &
                               " ISNULL(TB_PEDIDO_PRODUTO.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
                               " ISNULL(TB_PEDIDO_PRODUTO.QTA_PEDIDA,0) AS QTD_PEDIDA " & vbCrLf &
                               " FROM TB_PEDIDO_PRODUTO " & vbCrLf &
                               " WHERE " & vbCrLf &
                               " IDE_PEDIDO = " & iIdePedido

            ' The NOT IN clause is added only when dtProd has rows, because an empty "NOT IN ( )"
            ' would not parse. With no rows, every unserved line of the order is returned.
            If dtProd.Rows.Count > 0 Then
                sSql = sSql & " AND COD_PRODUTO NOT IN ( "

                ' Writes each code as a quoted, escaped literal, with a comma after every item
                ' except the last. For example, rows A1 and B'2 give NOT IN ( 'A1','B''2' ).
                For x As Integer = 0 To dtProd.Rows.Count - 1

                    sSql = sSql & "'" & Aspas(dtProd.Rows(x)("COD_PRODUTO").ToString) & "'"

                    If Not x = dtProd.Rows.Count - 1 Then
                        sSql = sSql & ","
                    End If
                Next

                sSql = sSql & " ) "
            End If

            ' This filter is appended in both cases, so it always applies, whether or not the
            ' exclusion list was added.
            sSql = sSql & " AND ISNULL(QTA_ATENDIDA,0) = 0"

            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists the active manufacturers (STATUS_FABRICANTE 'A') that have FLAG_PEDIDO 'S', sorted by
    ''' trade name, with their order-program settings and e-mail settings. Because the e-mail join
    ''' is LEFT OUTER, a manufacturer with several TB_ARQUIVO_EMAIL rows appears once per row. A
    ''' manufacturer with none appears once, with null e-mail columns.
    ''' </summary>
    Public Shared Function DadosFornecedor() As String


        Try
            Return " SELECT  " & vbCrLf &
                   " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
                   " TB_FABRICANTE.FLAG_CADASTRO, " & vbCrLf &
                   " TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & vbCrLf &
                   " TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & vbCrLf &
                   " TB_FABRICANTE.DSC_PARAMETRO_ENVIAR, " & vbCrLf &
                   " TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & vbCrLf &
                   " TB_FABRICANTE.DSC_PARAMETRO_RECEBER, " & vbCrLf &
                   " TB_FABRICANTE.FLAG_SISTEMA_PEDIDO, " & vbCrLf &
                   " TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf &
                   " TB_ARQUIVO_EMAIL.DSC_ARQUIVO_EMAIL, " & vbCrLf &
                   " TB_ARQUIVO_EMAIL.DSC_DESTINATARIO_EMAIL, " & vbCrLf &
                   " TB_ARQUIVO_EMAIL.SMTP_ARQUIVO_EMAIL " & vbCrLf &
                   " FROM TB_FABRICANTE " & vbCrLf &
                   " LEFT OUTER JOIN TB_ARQUIVO_EMAIL ON " & vbCrLf &
                   " TB_ARQUIVO_EMAIL.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE" & vbCrLf &
                   " WHERE " & vbCrLf &
                   " TB_FABRICANTE.FLAG_PEDIDO = 'S' AND " & vbCrLf &
                   " TB_FABRICANTE.STATUS_FABRICANTE = 'A' " & vbCrLf &
                   " ORDER BY TB_FABRICANTE.DSC_FANTASIA "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    Public Shared Function DadosLojas(sTipo As String) As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & vbCrLf &
                      " COD_LOJA, " & vbCrLf &
                      " DSC_LOJA, " & vbCrLf &
                      " DTA_ULT_ALTERACAO, " & vbCrLf &
                      " FLAG_EMPRESA, " & vbCrLf &
                      " COD_GRUPO, " & vbCrLf &
                      " QTD_PARCELAS, " & vbCrLf &
                      " DSC_RAZAO_SOCIAL, " & vbCrLf &
                      " NRO_CNPJ, " & vbCrLf &
                      " NRO_IMOVEL, " & vbCrLf &
                      " DSC_EMAIL, " & vbCrLf &
                      " DSC_FANTASIA, " & vbCrLf &
                      " DSC_BAIRRO, " & vbCrLf &
                      " DSC_ENDERECO, " & vbCrLf &
                      " NRO_CEP, " & vbCrLf &
                      " DSC_MUNICIPIO, " & vbCrLf &
                      " NRO_DDD, " & vbCrLf &
                      " NRO_TELEFONE, " & vbCrLf &
                      " UF, " & vbCrLf &
                      " DSC_INSCRICAO_ESTADUAL " & vbCrLf &
                      " FROM TB_EMPRESAS "

            Select Case sTipo.ToUpper
                Case "A"
                    sSQL = sSQL & " WHERE " & vbCrLf &
                    " COD_LOJA = @CODLOJA "
                Case "B"
                    sSQL = sSQL & " WHERE " & vbCrLf &
                    " NRO_CNPJ = @NROCNPJ "
            End Select

            Return sSQL

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function FtpFornecedor() As String

        Try
            Return " SELECT " & vbCrLf &
           " TB_ARQUIVO_FTP.IDE_ARQUIVO_FTP, " & vbCrLf &
           " TB_ARQUIVO_FTP.DSC_ARQUIVO_FTP, " & vbCrLf &
           " CONVERT(VARCHAR(MAX),TB_ARQUIVO_FTP.PWD_ARQUIVO_FTP) AS PWD_ARQUIVO_FTP, " & vbCrLf &
           " TB_ARQUIVO_FTP.DSC_ARQUIVO, " & vbCrLf &
           " TB_ARQUIVO_FTP.DSC_USUARIO, " & vbCrLf &
           " TB_ARQUIVO_FTP.DSC_CAMINHO, " & vbCrLf &
           " TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP, " & vbCrLf &
           " ISNULL(TB_ARQUIVO_FTP.FLG_COMUNICACAO, '') AS FLG_COMUNICACAO, " & vbCrLf &
           " ISNULL(TB_ARQUIVO_FTP.TMP_COMUNICACAO,0) AS TMP_COMUNICACAO, " & vbCrLf &
           " ISNULL(TB_ARQUIVO_FTP.FLG_PASSIVE,'N') AS FLG_PASSIVE " & vbCrLf &
           " FROM TB_ARQUIVO_FTP " & vbCrLf &
           " WHERE " & vbCrLf &
           " COD_FABRICANTE = @CODFABRICANTE AND " & vbCrLf &
           " FLAG_ARQUIVO_FTP = @FLAGARQUIVOFTP " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function Layout() As String
        Try
            Return " SELECT " & vbCrLf &
           " TB_ARQUIVO_LAYOUT.COD_ARQUIVO_FTP," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.COD_CAMPO," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.DSC_DESCRICAO," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.NUM_INICIO," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.NUM_FINAL," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.NUM_TAMANHO," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.FLAG_COMPLETAR," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.FLAG_ALINHAR," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.QTA_CASAS," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.FLAG_DECIMAL," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.FLAG_ARQUIVO_LAYOUT," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.FLAG_REGISTRO," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.QTA_REGISTRO," & vbCrLf &
           " TB_ARQUIVO_LAYOUT.NUM_SEQ," & vbCrLf &
           " TB_CAMPOS.DSC_CAMPO," & vbCrLf &
           " TB_CAMPOS.FLAG_TIPO," & vbCrLf &
           " TB_CAMPOS.FLAG_CAMPO, " & vbCrLf &
           " TB_CAMPOS.IDE_CAMPO," & vbCrLf &
           " 'N' AS FLG_ESPACO " & vbCrLf &
           " FROM TB_ARQUIVO_LAYOUT" & vbCrLf &
           " LEFT OUTER JOIN TB_CAMPOS ON" & vbCrLf &
           " TB_CAMPOS.COD_CAMPO = TB_ARQUIVO_LAYOUT.COD_CAMPO" & vbCrLf &
           " WHERE " & vbCrLf &
           " COD_ARQUIVO_FTP = @CODARQUIVOFTP AND" & vbCrLf &
           " FLAG_ARQUIVO_LAYOUT =  @FLAGARQUIVOLAYOUT " & vbCrLf &
           " ORDER BY FLAG_REGISTRO, CAST(NUM_INICIO AS INT), QTA_REGISTRO" & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Sets FLAG_PEDIDO on a single order identified by store, IDE_PEDIDO and COD_RELACIONA. The
    ''' value 'R' is the one that Pedido excludes, so writing 'R' removes the order from later
    ''' Pedido results.
    ''' </summary>
    Public Shared Function Atualiza_Comunicação(sFlagPedido As String, sCodloja As String, iIdePedido As Integer, sCodRelacionado As String) As String
        Try
            Return " UPDATE TB_PEDIDO SET " & vbCrLf &
                   " FLAG_PEDIDO = '" & Aspas(sFlagPedido) &
                   "' " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_LOJA = '" & Aspas(sCodloja) & "' AND " & vbCrLf &
                   " IDE_PEDIDO = " & iIdePedido & " AND " & vbCrLf &
                   " COD_RELACIONA = '" & Aspas(sCodRelacionado) & "'"
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds an upsert for one order line keyed by product, IDE_PEDIDO, NRO_PEDIDO, store and
    ''' CFOP. The IF NOT EXISTS branch inserts the line. The ELSE branch updates the non-key columns
    ''' of the existing line, so the key columns are never changed.
    ''' </summary>
    Public Shared Function InsertPedidoProduto(sCodProd As String, sDscProd As String, sNroLindT As String, sIdePed As String, sStsPed As String, sNroPed As String, sCodLoja As String, sNroCFOP As String, dQtaAten As Decimal,
                                                    dQtaEmb As Decimal, dQtaPed As Decimal, dQtaPend As Decimal, dVlrDesc1 As Decimal, dVlrDesc2 As Decimal, dVlrDesc3 As Decimal, dVlrVenda As Decimal) As String
        Try
            Dim sSQL As String = "IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PEDIDO_PRODUTO " & vbCrLf &
                                 " WHERE COD_PRODUTO = '" & Aspas(sCodProd) & "' AND " & vbCrLf &
                                 " IDE_PEDIDO = '" & Aspas(sIdePed) & "' AND " & vbCrLf &
                                 " NRO_PEDIDO = '" & Aspas(sNroPed) & "' AND " & vbCrLf &
                                 " COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
                                 " NRO_CFOP ='" & Aspas(sNroCFOP) & "') " & vbCrLf &
                                 "BEGIN " & vbCrLf

            ' Decimals are formatted with the current culture and then have commas replaced by
            ' dots. In a comma culture, 1234.5 prints as "1234,5" and is written as 1234.5. The
            ' default format has no thousands separator, so that replacement is the only one
            ' needed. Apostrophes in the description are turned into spaces rather than doubled,
            ' so "D'AGUA" is stored as "D AGUA". A Nothing description throws and yields
            ' String.Empty.
            sSQL = sSQL &
                " INSERT INTO TB_PEDIDO_PRODUTO (" & vbCrLf &
                " COD_PRODUTO, " & vbCrLf &
                " DSC_PRODUTO, " & vbCrLf &
                " NRO_LINDT, " & vbCrLf &
                " IDE_PEDIDO, " & vbCrLf &
                " QTA_ATENDIDA, " & vbCrLf &
                " QTA_EMBALAGEM, " & vbCrLf &
                " QTA_PEDIDA, " & vbCrLf &
                " QTA_PENDENTE, " & vbCrLf &
                " STATUS_PEDIDO_PRODUTO, " & vbCrLf &
                " VLR_DESC1, " & vbCrLf &
                " VLR_DESC2, " & vbCrLf &
                " VLR_DESC3, " & vbCrLf &
                " VLR_VENDA, " & vbCrLf &
                " NRO_PEDIDO, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " NRO_CFOP) " & vbCrLf &
                " VALUES ( " & vbCrLf &
                " '" & Aspas(sCodProd) & "', " & vbCrLf &
                " '" & sDscProd.ToString.Replace("'", " ") & "', " & vbCrLf &
                " '" & Aspas(sNroLindT) & "', " & vbCrLf &
                " '" & Aspas(sIdePed) & "', " & vbCrLf &
                "" & dQtaAten.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & dQtaEmb.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & dQtaPed.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & dQtaPend.ToString.Replace(",", ".") & ", " & vbCrLf &
                " '" & Aspas(sStsPed) & "', " & vbCrLf &
                "" & dVlrDesc1.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & dVlrDesc2.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & dVlrDesc3.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & dVlrVenda.ToString.Replace(",", ".") & ", " & vbCrLf &
                " '" & Aspas(sNroPed) & "', " & vbCrLf &
                " '" & Aspas(sCodLoja) & "', " & vbCrLf &
                " '" & Aspas(sNroCFOP) & "') " & vbCrLf &
                " END " & vbCrLf

            ' The ELSE is attached to the IF NOT EXISTS at the start, so it runs only when the
            ' five-column key already exists. Its WHERE clause repeats that same key, so it
            ' updates exactly the rows the check found.
            sSQL = sSQL &
                   " ELSE" & vbCrLf &
                   " BEGIN " & vbCrLf &
                   " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf &
                   " DSC_PRODUTO = '" & sDscProd.ToString.Replace("'", " ") & "', " & vbCrLf &
                   " NRO_LINDT = '" & Aspas(sNroLindT) & "', " & vbCrLf &
                   " QTA_ATENDIDA = " & dQtaAten.ToString.Replace(",", ".") & ", " & vbCrLf &
                   " QTA_EMBALAGEM = " & dQtaEmb.ToString.Replace(",", ".") & ", " & vbCrLf &
                   " QTA_PEDIDA = " & dQtaPed.ToString.Replace(",", ".") & ", " & vbCrLf &
                   " QTA_PENDENTE = " & dQtaPend.ToString.Replace(",", ".") & ", " & vbCrLf &
                   " STATUS_PEDIDO_PRODUTO ='" & Aspas(sStsPed) & "', " & vbCrLf &
                   " VLR_DESC1 = " & dVlrDesc1.ToString.Replace(",", ".") & ", " & vbCrLf &
                   " VLR_DESC2 = " & dVlrDesc2.ToString.Replace(",", ".") & ", " & vbCrLf &
                   " VLR_DESC3 = " & dVlrDesc3.ToString.Replace(",", ".") & ", " & vbCrLf &
                   " VLR_VENDA = " & dVlrVenda.ToString.Replace(",", ".") & " " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_PRODUTO ='" & Aspas(sCodProd) & "' AND " & vbCrLf &
                   " IDE_PEDIDO ='" & Aspas(sIdePed) & "' AND " & vbCrLf &
                   " NRO_PEDIDO = '" & Aspas(sNroPed) & "' AND " & vbCrLf &
                   " COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
                   " NRO_CFOP = '" & Aspas(sNroCFOP) & "'  " & vbCrLf &
                   " END " & vbCrLf

            Return sSQL

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes only the TB_PEDIDO header row with this IDE_PEDIDO. This statement does not remove
    ''' rows in TB_PEDIDO_PRODUTO.
    ''' </summary>
    Public Shared Function Delete_Pedido(iIdePedido As Integer) As String
        Try
            Return " DELETE TB_PEDIDO WHERE IDE_PEDIDO = " & iIdePedido
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Sets the served and pending quantities on lines of one order, identified by IDE_PEDIDO and
    ''' NRO_PEDIDO. sCodLoja and sCodFabricante are used only when an alternative code is given.
    ''' </summary>
    Public Shared Function Atualiza_Produto(sCodProduto As String, iIdePedido As Integer, dQtdRecebido As Decimal,
                                            dQtdPendente As Decimal, sNroPedido As String, sCodAlternativo As String, sCodLoja As String, sCodFabricante As String) As String


        Try
            ' In VB, comparing Nothing with String.Empty is True, so a missing alternative code
            ' also takes this branch, which matches by product code.
            If sCodAlternativo = String.Empty Then
                Return " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf &
                       " QTA_ATENDIDA = " & dQtdRecebido.ToString.Replace(",", ".") & ", " & vbCrLf &
                       " QTA_PENDENTE =  " & dQtdPendente.ToString.Replace(",", ".") & " " & vbCrLf &
                       " WHERE " & vbCrLf &
                       " COD_PRODUTO = '" & Aspas(sCodProduto) & "' AND " & vbCrLf &
                       " IDE_PEDIDO = " & iIdePedido & " AND " & vbCrLf &
                       " NRO_PEDIDO = '" & Aspas(sNroPedido) & "'"
            Else
                ' Matches every line of the order whose product maps to the alternative code for
                ' this manufacturer and store, so a single call can update several lines with the
                ' same quantities.
                Return " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf &
                       " QTA_ATENDIDA = " & dQtdRecebido.ToString.Replace(",", ".") & ", " & vbCrLf &
                       " QTA_PENDENTE = " & dQtdPendente.ToString.Replace(",", ".") & " " & vbCrLf &
                       " WHERE " & vbCrLf &
                       " COD_PRODUTO IN ( SELECT COD_PRODUTO FROM TB_CODIGO_ALTERNATIVO " & vbCrLf &
                       " WHERE " & vbCrLf &
                       " COD_FABRICANTE = '" & Aspas(sCodFabricante) & "' AND " & vbCrLf &
                       " COD_ALTERNATIVO = '" & Aspas(sCodAlternativo) & "' AND " & vbCrLf &
                       " COD_LOJA = '" & Aspas(sCodLoja) & "') AND " & vbCrLf &
                       " IDE_PEDIDO = " & iIdePedido & " AND " & vbCrLf &
                       " NRO_PEDIDO = '" & Aspas(sNroPedido) & "'"

            End If
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Looks up the IDE_PEDIDO of an order from its store, COD_RELACIONA and order number, all
    ''' written as escaped literals. The returned key is the integer that Pedido_Produto,
    ''' Produto_Falta, Atualiza_Produto, Atualiza_Comunicação and Delete_Pedido filter on.
    ''' </summary>
    Public Shared Function SelecionaPedido(sCodLoja As String, sCodRelacionado As String, sNroPedido As String) As String
        Try
            Return " Select " & vbCrLf &
                   " IDE_PEDIDO " & vbCrLf &
                   " FROM TB_PEDIDO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
                   " COD_RELACIONA = '" & Aspas(sCodRelacionado) & "' AND " & vbCrLf &
                   " NRO_PEDIDO = '" & Aspas(sNroPedido) & "'"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
