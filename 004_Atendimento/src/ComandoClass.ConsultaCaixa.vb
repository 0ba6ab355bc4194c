' Builds the text of SQL SELECT statements for cash-register, client, dependent, carrier and
' delivery lookups; none of these functions opens a connection or runs a query, so the caller
' executes the string it gets back. Each function puts its arguments into the text as quoted
' literals, doubling every single quote first so the value stays inside its quotes. If an
' exception is raised while the string is built, the function returns String.Empty, so callers
' should test for an empty result before executing it. SelecionaCaixa selects COD_USUARIO_SISTEMA,
' the same column that SelectDadosCaixa and SelectEntradas filter on.
Imports Auxiliares.Publicas

Partial Public Class ComandoClass
    ''' <summary>
    ''' Returns the user code from the TB_DADOS_CAIXA row with the latest DTA_ABERTURA for the given
    ''' terminal. ORDER BY DESC together with TOP 1 picks that row: with openings on the 1st and the
    ''' 5th, only the user of the 5th comes back. A terminal with no rows gives an empty result set.
    ''' A terminal value such as O'K is written as 'O''K'.
    ''' </summary>
    Public Shared Function SelecionaCaixa(sTerminal As String) As String
        Try
            SelecionaCaixa = "SELECT TOP 1 COD_USUARIO_SISTEMA " & _
                 " FROM TB_DADOS_CAIXA where COD_TERMINAL ='" & _
                    Replace(sTerminal, "'", "''") & "'" & vbCrLf & _
                "  ORDER BY DTA_ABERTURA DESC"

        Catch ex As Exception
            ' Any exception yields an empty string rather than propagating, so an empty return
            ' means "no query" and not "no rows".
            SelecionaCaixa = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns one client by code, joined to its lookup tables and its linked TB_FABRICANTE row.
    ''' Every join is LEFT OUTER, so a missing contact, promotion, state, group, sector, postal code
    ''' or carrier leaves those columns NULL and still returns the client. The carrier columns are
    ''' aliased with a _TRANSPORTADORA suffix so they do not clash with the TB_CLIENTE.* names. The
    ''' contact join matches only the NS_CONTATO picked by a TOP 1 subquery, which keeps at most one
    ''' contact per client. Clients whose STATUS_CLIENTE is not 'A' or 'B' are not returned.
    ''' </summary>
    Public Shared Function SelectCliente(sCodCliente As String) As String
        Try
            SelectCliente = " SELECT  TB_CLIENTE.*, " & vbCrLf & _
" TB_CONTATO.NOME_CONTATO, " & vbCrLf & _
" TB_CONTATO.DSC_CONTATO, " & vbCrLf & _
" TB_CONTATO.NS_CONTATO, " & vbCrLf & _
" TB_CONTATO.COD_TIPO_CONTATO, " & vbCrLf & _
" TB_TIPO_CONTATO.DSC_TIPO_CONTATO, " & vbCrLf & _
" TB_PROMOCAO.DSC_PROMOCAO, " & vbCrLf & _
" TB_TIPO_DESCONTO.DSC_TIPO_DESCONTO, " & vbCrLf & _
" TB_TIPO_DESCONTO.COD_TIPO_DESCONTO, " & vbCrLf & _
" TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbCrLf & _
" TB_UF.DSC_UF, " & vbCrLf & _
" TB_GRUPO.DSC_GRUPO, " & vbCrLf & _
" TB_SETOR.DSC_SETOR, " & vbCrLf & _
" TB_TIPO_DOCUMENTO.DSC_TIPO_DOCUMENTO, " & vbCrLf & _
" TB_CEP.COD_MUNICIPIO, " & vbCrLf & _
" TB_FABRICANTE.COD_FABRICANTE AS COD_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.COD_INTERNO AS COD_INTERNO_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DSC_BAIRRO AS DSC_BAIRRO_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DSC_ENDERECO AS DSC_ENDERECO_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DSC_FANTASIA AS DSC_FANTASIA_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DSC_MUNICIPIO AS DSC_MUNICIPIO_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DSC_RAZAO AS DSC_RAZAO_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.COD_ORGAO AS COD_ORGAO_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.COD_ORGAOUF AS COD_ORGAO_UF_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.NRO_CEP AS NRO_CEP_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.CNPJCPF AS CNPJCPF_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.INSCRICAO_ESTADUAL AS INSCRICAO_ESTADUAL_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DDD_FAX AS DDD_FAX_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.NRO_FAX AS NRO_FAX_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DDD_TELEFONE AS DDD_TELEFONE_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.NRO_TELEFONE AS NRO_TELEFONE_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.STATUS_FABRICANTE AS STATUS_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.COD_TIPO_FABRICANTE, " & vbCrLf & _
" TB_FABRICANTE.DDD_CELULAR AS DDD_CELULAR_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.NRO_CELULAR AS NRO_CELULAR_TRANSPORTADORA," & vbCrLf & _
" TB_FABRICANTE.NRO_AGENCIA AS NRO_AGENCIA_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.NRO_CONTA AS NRO_CONTA_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DSC_EMAIL AS DSC_EMAIL_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.DSC_SITE AS DSC_SITE_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.UF AS UF_TRANSPORTADORA, " & vbCrLf & _
" TB_FABRICANTE.NRO_BANCO AS NRO_BANCO_TRANSPORTADORA" & vbCrLf & _
" FROM TB_CLIENTE " & vbCrLf & _
" LEFT OUTER JOIN TB_CONTATO ON  " & vbCrLf & _
" TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE AND " & vbCrLf & _
" TB_CONTATO.NS_CONTATO = (SELECT TOP 1 NS_CONTATO FROM TB_CONTATO WHERE COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) " & vbCrLf & _
" LEFT OUTER JOIN TB_TIPO_CONTATO ON " & vbCrLf & _
" TB_CONTATO.COD_TIPO_CONTATO = TB_TIPO_CONTATO.COD_TIPO_CONTATO" & vbCrLf & _
" LEFT OUTER JOIN TB_PROMOCAO ON" & vbCrLf & _
" TB_CLIENTE.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO" & vbCrLf & _
" LEFT OUTER JOIN TB_TIPO_DESCONTO ON" & vbCrLf & _
" TB_CLIENTE.COD_TIPO_DESCONTO = TB_TIPO_DESCONTO.COD_TIPO_DESCONTO" & vbCrLf & _
" LEFT OUTER JOIN TB_TIPO_CLIENTE ON" & vbCrLf & _
" TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE" & vbCrLf & _
" LEFT OUTER JOIN TB_UF ON" & vbCrLf & _
" TB_CLIENTE.UF = TB_UF.UF" & vbCrLf & _
" LEFT OUTER JOIN TB_GRUPO ON" & vbCrLf & _
" TB_CLIENTE.COD_GRUPO = TB_GRUPO.COD_GRUPO" & vbCrLf & _
" LEFT OUTER JOIN TB_SETOR ON" & vbCrLf & _
" TB_CLIENTE.COD_SETOR = TB_SETOR.COD_SETOR" & vbCrLf & _
" LEFT OUTER JOIN TB_TIPO_DOCUMENTO ON" & vbCrLf & _
" TB_CLIENTE.COD_TIPO_DOCUMENTO=TB_TIPO_DOCUMENTO.COD_TIPO_DOCUMENTO" & vbCrLf & _
" LEFT OUTER JOIN TB_CEP ON " & vbCrLf & _
" TB_CLIENTE.NRO_CEP = TB_CEP.NRO_CEP " & vbCrLf & _
" LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
" TB_FABRICANTE.COD_FABRICANTE = TB_CLIENTE.COD_FABRICANTE " & vbCrLf & _
" WHERE " & vbCrLf & _
" TB_CLIENTE.COD_CLIENTE='" & Replace(sCodCliente, "'", "''") & "' AND " & vbCrLf & _
" ( (  TB_CLIENTE.STATUS_CLIENTE='A' OR  TB_CLIENTE.STATUS_CLIENTE='B' ) )  ORDER BY NOME_FANTASIA" & vbCrLf
        Catch ex As Exception
            ' The exception path returns String.Empty, the same as the other builders in this
            ' class.
            SelectCliente = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns TB_FABRICANTE rows of type 'O' whose status is 'A'. ISNULL treats a NULL
    ''' STATUS_FABRICANTE as 'A', so those rows are included too. The fixed WHERE part ends without
    ''' a closing clause, so each branch below has to begin its condition with AND.
    ''' </summary>
    Public Shared Function SelectCR(sCrm As String) As String
        Try
            SelectCR = " SELECT " & vbCrLf & _
" COD_FABRICANTE, " & vbCrLf & _
" COD_INTERNO, " & vbCrLf & _
" DSC_BAIRRO, " & vbCrLf & _
" DSC_ESPECIALISTA, " & vbCrLf & _
" DSC_ENDERECO, " & vbCrLf & _
" DSC_FANTASIA, " & vbCrLf & _
" DSC_MUNICIPIO, " & vbCrLf & _
" DSC_RAZAO, " & vbCrLf & _
" COD_ORGAO, " & vbCrLf & _
" COD_ORGAOUF, " & vbCrLf & _
" NRO_CEP, " & vbCrLf & _
" CNPJCPF, " & vbCrLf & _
" INSCRICAO_ESTADUAL, " & vbCrLf & _
" DTA_VALIDADE, " & vbCrLf & _
" DDD_FAX, " & vbCrLf & _
" NRO_FAX, " & vbCrLf & _
" DDD_TELEFONE, " & vbCrLf & _
" NRO_TELEFONE, " & vbCrLf & _
" STATUS_FABRICANTE, " & vbCrLf & _
" COD_TIPO_FABRICANTE, " & vbCrLf & _
" FLAG_PRECO, " & vbCrLf & _
" FLAG_CADASTRO, " & vbCrLf & _
" FLAG_PEDIDO, " & vbCrLf & _
" FLAG_CONSIGNADO, " & vbCrLf & _
" FLAG_NOTA, " & vbCrLf & _
" FLAG_SISTEMA_PRECO, " & vbCrLf & _
" FLAG_SISTEMA_PEDIDO, " & vbCrLf & _
" FLAG_SISTEMA_NOTA, " & vbCrLf & _
" DSC_PRECO, " & vbCrLf & _
" DSC_PEDIDO_PROGRAMA, " & vbCrLf & _
" DSC_PEDIDO_ENVIAR, " & vbCrLf & _
" DSC_PEDIDO_RECEBER, " & vbCrLf & _
" DSC_NOTA, " & vbCrLf & _
" DDD_CELULAR, " & vbCrLf & _
" NRO_CELULAR, " & vbCrLf & _
" NRO_AGENCIA, " & vbCrLf & _
" NRO_CONTA, " & vbCrLf & _
" DSC_EMAIL, " & vbCrLf & _
" DSC_SITE, " & vbCrLf & _
" UF, " & vbCrLf & _
" NRO_BANCO, " & vbCrLf & _
" DTA_ULT_ALTERACAO, " & _
" FLAG_ESTOQUE " & vbCrLf & _
" FROM TB_FABRICANTE " & vbCrLf & _
" WHERE " & vbCrLf & _
" COD_TIPO_FABRICANTE = 'O' AND " & vbCrLf & _
" ISNULL(STATUS_FABRICANTE,'A') = 'A' " & vbCrLf
            ' When objAUX.TestNumero returns True for sCrm, the value is matched exactly against
            ' COD_INTERNO. Otherwise it is used as a prefix search on DSC_FANTASIA.
            If objAUX.TestNumero(sCrm) Then
                SelectCR = SelectCR & " AND COD_INTERNO='" & Replace(sCrm, "'", "''") & "'"
            Else
                ' Any % in the input is removed before the single trailing % is added, so the
                ' search is always a plain prefix match. For example, SAO%PAU becomes LIKE
                ' 'SAOPAU%'. This branch also drops rows whose COD_INTERNO is NULL or empty, which
                ' the exact-code branch never meets.
                SelectCR = SelectCR & " AND DSC_FANTASIA like '" & Replace(sCrm.Replace("%", ""), "'", "''") & "%' " & vbCrLf & _
                  " AND COD_INTERNO IS NOT NULL " & vbCrLf & _
                  " AND COD_INTERNO <> '' "
            End If

            ' The ORDER BY is appended after either branch, so any further condition has to be
            ' inserted before this line to keep the SQL valid.
            SelectCR = SelectCR & " ORDER BY DSC_FANTASIA "
        Catch ex As Exception
            SelectCR = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns at most one dependent, identified by client code and dependent code, with its
    ''' principal record and state, group and sector descriptions. Because the WHERE clause tests
    ''' TB_CONSUMIDOR_SEC columns, a principal row with no matching secondary row is filtered out
    ''' even though the join is LEFT OUTER. Only FLAG_BLOQUEIO values 'A' or 'B' qualify. Ordering
    ''' by that flag before TOP 1 returns an 'A' row ahead of a 'B' row. Both tables are selected
    ''' with .*, so the key columns appear twice in the result.
    ''' </summary>
    Public Shared Function SelectDependente(sCliente As String, sDep As String) As String
        Try
            SelectDependente = "  SELECT TOP 1" & vbCrLf & _
                "  TB_CONSUMIDOR_PRINC.*," & vbCrLf & _
                "  TB_UF.DSC_UF, " & vbCrLf & _
                "  TB_GRUPO.DSC_GRUPO, " & vbCrLf & _
                "  TB_SETOR.DSC_SETOR, " & vbCrLf & _
                "  TB_CONSUMIDOR_SEC.*  " & vbCrLf & _
                "     FROM TB_CONSUMIDOR_PRINC  " & vbCrLf & _
                "  LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON  " & vbCrLf & _
                "     TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND" & vbCrLf & _
                "     TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR" & vbCrLf & _
                "  LEFT OUTER JOIN TB_UF ON  " & vbCrLf & _
                "     TB_CONSUMIDOR_PRINC.UF = TB_UF.UF" & vbCrLf & _
                "  LEFT OUTER JOIN TB_GRUPO ON" & vbCrLf & _
                "     TB_CONSUMIDOR_PRINC.COD_GRUPO = TB_GRUPO.COD_GRUPO" & vbCrLf & _
                "  LEFT OUTER JOIN TB_SETOR ON" & vbCrLf & _
                "     TB_CONSUMIDOR_PRINC.COD_SETOR = TB_SETOR.COD_SETOR " & vbCrLf & _
                "  WHERE " & vbCrLf & _
                "     TB_CONSUMIDOR_PRINC.COD_CLIENTE='" & Replace(sCliente, "'", "''") & "'  " & vbCrLf & _
                "     AND ( TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO='A' OR TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO='B' )  " & vbCrLf & _
                "     AND TB_CONSUMIDOR_SEC.COD_CONSUMIDOR ='" & Replace(sDep, "'", "''") & "' " & vbCrLf & _
                "  ORDER BY TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO, TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"

        Catch ex As Exception
            ' Returns String.Empty if building the dependent query throws.
            SelectDependente = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the cash-register records for a user in a store, with terminal, user, fiscal
    ''' printer, cheque printer, scale and drawer details. There is no TOP, so every matching
    ''' TB_DADOS_CAIXA row comes back. The device tables join through T, so a missing terminal
    ''' leaves all device columns NULL. ISNULL turns NULL amounts, the discount limit and the copy
    ''' count into 0, and a missing scale reads 'NENHUMA', so callers can read these columns without
    ''' checking for NULL.
    ''' </summary>
    Public Shared Function SelectDadosCaixa(sCodUsuario As String, ByVal sCodLoja As String) As String
        Try
            SelectDadosCaixa = " SELECT " & _
                " DISTINCT DC.COD_USUARIO_SISTEMA,  " & vbCrLf & _
                " DC.COD_TERMINAL, " & vbCrLf & _
                " DC.DTA_ABERTURA, " & vbCrLf & _
                " DC.DTA_FECHAMENTO, " & vbCrLf & _
                " DC.FLG_DESCONTO, " & vbCrLf & _
                " DC.FLG_DINHEIRO, " & vbCrLf & _
                " DC.FLG_CHEQUE, " & vbCrLf & _
                " DC.FLG_CHEQUE_ON, " & vbCrLf & _
                " DC.FLG_CARTAO, " & vbCrLf & _
                " DC.FLG_CARTAO_ON, " & vbCrLf & _
                " DC.FLG_CONTA_CORRENTE, " & vbCrLf & _
                " DC.FLG_OUTROS, " & vbCrLf & _
                " DC.FLG_PIX, " & vbCrLf & _
                " DC.FLG_IMPRIME, " & vbCrLf & _
                " DC.FLG_ALTERA_VENDEDOR, " & vbCrLf & _
                " ISNULL(DC.PER_DESCONTO_MAXIMO,0) AS PER_DESCONTO_MAXIMO, " & vbCrLf & _
                " DC.STS_CAIXA, " & vbCrLf & _
                " DC.FLG_DIGITA_QUANTIDADE, " & vbCrLf & _
                " DC.COD_LOJA, " & vbCrLf & _
                " DC.DTA_ULT_ALTERACAO, " & vbCrLf & _
                " ISNULL(DC.VLR_SALDO,0) AS VLR_SALDO, " & vbCrLf & _
                " DC.FLG_DIGITA_QUANTIDADE, " & vbCrLf & _
                " ISNULL(DC.VLR_LIMITE_SANGRIA,0) AS VLR_LIMITE_SANGRIA, " & vbCrLf & _
                " ISNULL(DC.VLR_DINHEIRO_VENDAS,0) AS VLR_DINHEIRO_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_DINHEIRO_ENTRADA,0) AS VLR_DINHEIRO_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_DINHEIRO_SAIDA,0) AS VLR_DINHEIRO_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_DINHEIRO_DEVOLUCAO,0) AS VLR_DINHEIRO_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_CHEQUE_VENDAS,0) AS VLR_CHEQUE_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_CHEQUE_ENTRADA,0) AS VLR_CHEQUE_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_CHEQUE_SAIDA,0) AS VLR_CHEQUE_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_CHEQUE_DEVOLUCAO,0) AS VLR_CHEQUE_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAO_VENDAS,0) AS VLR_CARTAO_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAO_ENTRADA,0) AS VLR_CARTAO_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAO_SAIDA,0) AS VLR_CARTAO_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAO_DEVOLUCAO,0) AS VLR_CARTAO_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAOON_VENDAS,0) AS VLR_CARTAOON_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAOON_ENTRADA,0) AS VLR_CARTAOON_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAOON_SAIDA,0) AS VLR_CARTAOON_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_CARTAOON_DEVOLUCAO,0) AS VLR_CARTAOON_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_CONVENIO_VENDAS,0) AS VLR_CONVENIO_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_CONVENIO_ENTRADA,0) AS VLR_CONVENIO_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_CONVENIO_SAIDA,0) AS VLR_CONVENIO_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_CONVENIO_DEVOLUCAO,0) AS VLR_CONVENIO_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_CORRENTE_VENDAS,0) AS VLR_CORRENTE_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_CORRENTE_ENTRADA,0) AS VLR_CORRENTE_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_CORRENTE_SAIDA,0) AS VLR_CORRENTE_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_CORRENTE_DEVOLUCAO,0) AS VLR_CORRENTE_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_CLIENTE_VENDAS, 0) AS VLR_CLIENTE_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_CLIENTE_ENTRADA,0) AS VLR_CLIENTE_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_CLIENTE_SAIDA,0) AS VLR_CLIENTE_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_CLIENTE_DEVOLUCAO,0) AS VLR_CLIENTE_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_OUTROS_VENDAS,0) AS VLR_OUTROS_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_OUTROS_ENTRADA,0) AS VLR_OUTROS_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_OUTROS_SAIDA,0) AS VLR_OUTROS_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_OUTROS_DEVOLUCAO,0) AS VLR_OUTROS_DEVOLUCAO, " & vbCrLf & _
                " ISNULL(DC.VLR_PIX_VENDAS,0) AS VLR_PIX_VENDAS, " & vbCrLf & _
                " ISNULL(DC.VLR_PIX_ENTRADA,0) AS VLR_PIX_ENTRADA, " & vbCrLf & _
                " ISNULL(DC.VLR_PIX_SAIDA,0) AS VLR_PIX_SAIDA, " & vbCrLf & _
                " ISNULL(DC.VLR_PIX_DEVOLUCAO,0) AS VLR_PIX_DEVOLUCAO, " & vbCrLf & _
                " T.DSC_TERMINAL, " & vbCrLf & _
                " T.FLG_TIPO_TERMINAL, " & vbCrLf & _
                " T.FLG_IDENTIFICACAO, " & vbCrLf & _
                " T.COD_BALANCA, " & vbCrLf & _
                " T.IDE_PORTA_BALANCA, " & vbCrLf & _
                " T.COD_GAVETA, " & vbCrLf & _
                " T.IDE_PORTA_GAVETA, " & vbCrLf & _
                " T.COD_IMPRESSORA_CHEQUE, " & vbCrLf & _
                " T.IDE_PORTA_CHEQUE, " & vbCrLf & _
                " T.COD_IMPRESSORA_FISCAL, " & vbCrLf & _
                " T.NRO_SERIE, " & vbCrLf & _
                " T.NRO_MODELO, " & vbCrLf & _
                " ISNULL(T.QTD_VIAS_CUPOM,0) AS QTD_VIAS_CUPOM, " & vbCrLf & _
                " T.FLG_ARQUIVO_TEXTO," & vbCrLf & _
                " T.IDE_PORTA, " & vbCrLf & _
                " U.DSC_USUARIO_SISTEMA, " & vbCrLf & _
                " I.DSC_IMPRESSORAS_FISCAL, " & vbCrLf & _
                " I.DSC_AUXILIAR, " & vbCrLf & _
                " IC.DSC_IMPRESSORAS_CHEQUE, " & vbCrLf & _
                " ISNULL(B.DSC_BALANCA, 'NENHUMA') AS DSC_BALANCA," & vbCrLf & _
                " ISNULL(B.FLG_PADRAO, '') AS FLG_PADRAO_BALANCA, " & _
                 " ISNULL(B.DSC_AUXILIAR, '') AS DSC_AUXILIAR_BALANCA, " & _
                " G.DSC_GAVETAS " & vbCrLf & _
                "    FROM TB_DADOS_CAIXA DC " & vbCrLf & _
                " LEFT OUTER JOIN TB_TERMINAL T ON " & vbCrLf & _
                "    T.COD_TERMINAL = DC.COD_TERMINAL AND " & vbCrLf & _
                "    T.COD_LOJA = DC.COD_LOJA " & vbCrLf & _
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON " & vbCrLf & _
                "    U.COD_USUARIO_SISTEMA = DC.COD_USUARIO_SISTEMA " & vbCrLf & _
                " LEFT OUTER JOIN TB_IMPRESSORAS_FISCAL I ON " & vbCrLf & _
                "    I.COD_IMPRESSORAS_FISCAL = T.COD_IMPRESSORA_FISCAL " & vbCrLf & _
                " LEFT OUTER JOIN TB_BALANCA B ON " & vbCrLf & _
                "    B.COD_BALANCA = T.COD_BALANCA " & vbCrLf & _
                " LEFT OUTER JOIN TB_GAVETAS G ON " & vbCrLf & _
                "    G.COD_GAVETAS = T.COD_GAVETA " & vbCrLf & _
                " LEFT OUTER JOIN TB_IMPRESSORAS_CHEQUE IC ON " & vbCrLf & _
                "    IC.COD_IMPRESSORAS_CHEQUE = T.COD_IMPRESSORA_CHEQUE   " & vbCrLf & _
                " WHERE     " & _
                "DC.COD_USUARIO_SISTEMA='" & Replace(sCodUsuario, "'", "''") & "' AND     " & _
                "DC.COD_LOJA='" & Replace(sCodLoja, "'", "''") & "' "
        Catch ex As Exception
            ' Returns String.Empty if building the cash-data query throws.
            SelectDadosCaixa = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns, for each of the user's cash-register rows in the store, the status, store and
    ''' balance, plus totals of sales, entries, withdrawals and returns over the payment kinds
    ''' listed. Each term is wrapped in ISNULL because a single NULL term would make the whole sum
    ''' NULL. VLR_DINHEIRO is the cash net: sales 100 plus entries 20 plus returns 5 minus
    ''' withdrawals 30 gives 95. Returns are added here, not subtracted.
    ''' </summary>
    Public Shared Function SelectEntradas(sCodUsuario As String, sCodLoja As String) As String
        Try
            SelectEntradas = "SELECT" & vbCrLf & _
"STS_CAIXA, " & vbCrLf & _
"COD_LOJA,  " & vbCrLf & _
"ISNULL(VLR_SALDO,0) AS VLR_SALDO, " & vbCrLf & _
"ISNULL(VLR_DINHEIRO_VENDAS,0) +" & vbCrLf & _
"ISNULL(VLR_CHEQUE_VENDAS,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAO_VENDAS,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAOON_VENDAS,0) +" & vbCrLf & _
"ISNULL(VLR_CONVENIO_VENDAS,0) +" & vbCrLf & _
"ISNULL(VLR_CORRENTE_VENDAS,0) + " & vbCrLf & _
"ISNULL(VLR_CLIENTE_VENDAS, 0) + " & vbCrLf & _
"ISNULL(VLR_OUTROS_VENDAS,0) AS VLR_VENDAS, " & vbCrLf & _
"ISNULL(VLR_DINHEIRO_ENTRADA,0) +" & vbCrLf & _
"ISNULL(VLR_CHEQUE_ENTRADA,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAO_ENTRADA,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAOON_ENTRADA,0) +" & vbCrLf & _
"ISNULL(VLR_CONVENIO_ENTRADA,0) +" & vbCrLf & _
"ISNULL(VLR_CORRENTE_ENTRADA,0) +" & vbCrLf & _
"ISNULL(VLR_CLIENTE_ENTRADA,0) +" & vbCrLf & _
"ISNULL(VLR_OUTROS_ENTRADA,0) AS VLR_ENTRADAS," & vbCrLf & _
"ISNULL(VLR_DINHEIRO_SAIDA,0) +" & vbCrLf & _
"ISNULL(VLR_CHEQUE_SAIDA,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAO_SAIDA,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAOON_SAIDA,0) +" & vbCrLf & _
"ISNULL(VLR_CONVENIO_SAIDA,0) +" & vbCrLf & _
"ISNULL(VLR_CORRENTE_SAIDA,0) +" & vbCrLf & _
"ISNULL(VLR_CLIENTE_SAIDA,0) +" & vbCrLf & _
"ISNULL(VLR_OUTROS_SAIDA,0) AS VLR_SAIDAS, " & vbCrLf & _
"ISNULL(VLR_DINHEIRO_DEVOLUCAO,0) +" & vbCrLf & _
"ISNULL(VLR_CHEQUE_DEVOLUCAO,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAO_DEVOLUCAO,0) +" & vbCrLf & _
"ISNULL(VLR_CARTAOON_DEVOLUCAO,0) +" & vbCrLf & _
"ISNULL(VLR_CONVENIO_DEVOLUCAO,0) +" & vbCrLf & _
"ISNULL(VLR_CORRENTE_DEVOLUCAO,0) +" & vbCrLf & _
"ISNULL(VLR_CLIENTE_DEVOLUCAO,0) +" & vbCrLf & _
"ISNULL(VLR_OUTROS_DEVOLUCAO,0) AS VLR_DEVOLUCOES, " & vbCrLf & _
"(ISNULL(VLR_DINHEIRO_VENDAS,0) + " & vbCrLf & _
 " ISNULL(VLR_DINHEIRO_ENTRADA,0) + " & vbCrLf & _
 " ISNULL(VLR_DINHEIRO_DEVOLUCAO,0) - " & vbCrLf & _
 " ISNULL(VLR_DINHEIRO_SAIDA,0)) AS VLR_DINHEIRO " & vbCrLf & _
"FROM TB_DADOS_CAIXA" & vbCrLf & _
"WHERE " & vbCrLf & _
"COD_USUARIO_SISTEMA='" & Replace(sCodUsuario, "'", "''") & "' AND " & vbCrLf & _
"COD_LOJA='" & Replace(sCodLoja, "'", "''") & "'" & vbCrLf
        Catch ex As Exception
            ' Returns String.Empty if building the totals query throws.
            SelectEntradas = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the delivery rows for one budget, identified by number, date and store, with the
    ''' budget's client and dependent contact data. The budget join uses all three keys, and the
    ''' dependent tables join on both client and dependent code, so a dependent code never matches
    ''' another client's record. sDtaOrc is inserted as a quoted literal, so its text must be a date
    ''' format the server can convert for comparison with DTA_ORCAMENTO. Phone fields default to an
    ''' empty string.
    ''' </summary>
    Public Shared Function SelectEntregas(sNroOrc As String, sDtaOrc As String, sLoja As String) As String
        Try
            SelectEntregas = " SELECT " & vbCrLf & _
                " TB_ENTREGAS.DSC_VEICULO,  " & vbCrLf & _
                " TB_ENTREGAS.DSC_ENDERECO,  " & vbCrLf & _
                " TB_ENTREGAS.NRO_IMOVEL,  " & vbCrLf & _
                " TB_ENTREGAS.DSC_COMPLEMENTO,  " & vbCrLf & _
                " TB_ENTREGAS.NRO_CEP,  " & vbCrLf & _
                " TB_ENTREGAS.DSC_BAIRRO,  " & vbCrLf & _
                " TB_ENTREGAS.NRO_DDD, " & vbCrLf & _
                " TB_ENTREGAS.NRO_TELEFONE, " & vbCrLf & _
                " TB_ENTREGAS.DSC_MUNICIPIO, " & vbCrLf & _
                " TB_ENTREGAS.UF,  " & vbCrLf & _
                " TB_ENTREGAS.COD_LOJA, " & vbCrLf & _
                " TB_ENTREGAS.DSC_REFERENCIA, " & vbCrLf & _
                " TB_ENTREGAS.DTA_ENTREGA, " & vbCrLf & _
                " TB_ORCAMENTOS.COD_CLIENTE, " & vbCrLf & _
                " TB_ORCAMENTOS.COD_DEPENDENTE, " & vbCrLf & _
                " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf & _
                " ISNULL(TB_CLIENTE.NRO_DDD,'') AS DDD_CLIENTE, " & vbCrLf & _
                " ISNULL(TB_CLIENTE.NRO_FONE,'') AS FONE_CLIENTE, " & vbCrLf & _
                " ISNULL(TB_CLIENTE.NRO_CELULAR,'') AS NRO_CELULAR, " & vbCrLf & _
                " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf & _
                " ISNULL(TB_CONSUMIDOR_PRINC.NRO_FONE,'') AS FONE_DEPENDENTE " & vbCrLf & _
                " FROM TB_ENTREGAS  " & vbCrLf & _
                " LEFT OUTER JOIN TB_ORCAMENTOS ON " & vbCrLf & _
                " TB_ORCAMENTOS.NRO_ORCAMENTO = TB_ENTREGAS.NRO_ORCAMENTO AND " & vbCrLf & _
                " TB_ORCAMENTOS.COD_LOJA = TB_ENTREGAS.COD_LOJA AND " & vbCrLf & _
                " TB_ORCAMENTOS.DTA_ORCAMENTO = TB_ENTREGAS.DTA_ORCAMENTO " & vbCrLf & _
                " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf & _
                " TB_CLIENTE.COD_CLIENTE = TB_ORCAMENTOS.COD_CLIENTE " & vbCrLf & _
                " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC ON " & vbCrLf & _
                " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_ORCAMENTOS.COD_DEPENDENTE AND " & vbCrLf & _
                " TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_ORCAMENTOS.COD_CLIENTE " & vbCrLf & _
                " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf & _
                " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_ORCAMENTOS.COD_DEPENDENTE AND " & vbCrLf & _
                " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_ORCAMENTOS.COD_CLIENTE " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " TB_ENTREGAS.COD_LOJA ='" & Replace(sLoja, "'", "''") & "' AND" & vbCrLf & _
                " TB_ENTREGAS.DTA_ORCAMENTO ='" & Replace(sDtaOrc, "'", "''") & "' AND" & vbCrLf & _
                " TB_ENTREGAS.NRO_ORCAMENTO='" & Replace(sNroOrc, "'", "''") & "'"
        Catch ex As Exception
            ' Returns String.Empty if building the delivery query throws.
            SelectEntregas = String.Empty
        End Try
    End Function
End Class
