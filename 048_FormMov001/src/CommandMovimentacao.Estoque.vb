' Builds T-SQL text for stock movements, transfers and fiscal notes; nothing here runs a query, so
' callers execute each string and bind any @ parameters it names. The Nota structure only groups
' note header values. The two Update builders return parameterized UPDATE statements, VerNota
' returns a lookup with the values embedded as escaped literals, and VoltaEstoque returns a
' multi-statement batch. Those with a Try return String.Empty on any exception, while VoltaEstoque
' lets exceptions reach the caller.
Imports Conexao.Conexao
Imports System.Data.SqlClient
Imports FormPro001.ClassProduto

Partial Public Class CommandMovimentacao

    ''' <summary>
    ''' Value holder for note header data. In a Structure, Dim fields are Public, so strings start
    ''' as Nothing and decimals as zero until assigned.
    ''' </summary>
    Public Structure Nota
        Dim sNRO_CFOP As String
        Dim sKEY_ELETRONICA As String
        Dim sKEY_VALIDACAO As String
        Dim sDTA_EMISSAO As String
        Dim sDTA_HRA_NOTA As String
        Dim sDTA_VENCIMENTO As String
        Dim sFLAG_SITUACAO As String
        Dim sFLAG_RELACIONA As String
        Dim sCOD_FRETE As String
        Dim sDSC_ADICIONAL As String
        Dim sNRO_MODELO As String
        Dim sNRO_SERIE As String
        Dim sNRO_NOTA As String
        Dim dVLR_BASE As Decimal
        Dim dVLR_BASE_RETIDA As Decimal
        Dim dVLR_BRUTO As Decimal
        Dim dVLR_DESCONTO As Decimal
        Dim dVLR_DESPESAS As Decimal
        Dim dVLR_FRETE As Decimal
        Dim dVLR_FRETE_TRANS As Decimal
        Dim dVLR_LIQUIDO As Decimal
        Dim dVLR_ICMS As Decimal
        Dim dVLR_ISENTO As Decimal
        Dim dVLR_NOTA As Decimal
        Dim dVLR_OUTROS As Decimal
        Dim dVLR_PARCELA As Decimal
        Dim dVLR_REPASSE As Decimal
        Dim dVLR_SUBSTITUICAO As Decimal
        Dim dVLR_SEGU As Decimal
        Dim dVLR_SUBSTITUIDO As Decimal
        Dim dVLR_DESCONTO_GERAL As Decimal
        Dim dVLR_IPI As Decimal
        Dim dQTA_PRODUTO As Decimal
        Dim dQTA_ITENS As Decimal
    End Structure

    ''' <summary>
    ''' cTipo is compared after ToUpper, so "e" and "E" behave the same. "E" writes the received
    ''' quantity and "S" writes the served quantity. A Nothing cTipo throws in ToUpper and yields
    ''' String.Empty through the Catch.
    ''' </summary>
    Public Shared Function UpdateTransLojaProd(ByVal cTipo As String) As String
        Dim sSql As String = String.Empty

        Try
            Select Case cTipo.ToUpper
                Case "E"
                    sSql = " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf &
                           " QTD_RECEBIDO = @QTERECEBIDO "

                Case "S"
                    sSql = " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf &
                           " QTD_ATENDIDO = @QTEATENDIDO "
            End Select

            ' Shared filter for both cases. The caller must bind @NROTRANSLOJA, @CODPRODUTO and
            ' @FLGMOVIMENTACAO, plus @QTERECEBIDO or @QTEATENDIDO depending on cTipo.
            sSql += " WHERE " & vbCrLf &
                    " NRO_MOVIMENTACAO = @NROTRANSLOJA AND " & vbCrLf &
                    " COD_PRODUTO = @CODPRODUTO AND " & vbCrLf &
                    " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO "

            UpdateTransLojaProd = sSql
        Catch ex As Exception
            UpdateTransLojaProd = String.Empty
        End Try
    End Function

    Public Shared Function UpdateTransNota(ByVal bEntrada As Boolean) As String

        Try
            UpdateTransNota = " UPDATE TB_TRANSLOJA SET " & vbCrLf &
                             " NRO_NFE = @NRONFE, " & vbCrLf

            If bEntrada Then
                UpdateTransNota += " IDE_NOTA_ENTRADA = @IDENOTA " & vbCrLf
            Else
                UpdateTransNota += " IDE_NOTA = @IDENOTA " & vbCrLf
            End If

            ' The row is matched by transfer number, both stores and the transfer flag, so four
            ' key parameters must be bound besides @NRONFE and @IDENOTA.
            UpdateTransNota += " WHERE " & vbCrLf &
                               " NRO_TRANSLOJA = @NROTRANSLOJA AND " & vbCrLf &
                               " COD_LOJA_DESTINO = @CODLOJADESTINO AND " & vbCrLf &
                               " COD_LOJA_ORIGEM = @CODLOJAORIGEM AND " & vbCrLf &
                               " FLAG_TRANSLOJA = @FLAGTRANSLOJA "

        Catch ex As Exception
            UpdateTransNota = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a query that finds an existing note matching all six values. Each value is placed
    ''' inside a quoted literal with its single quotes doubled.
    ''' </summary>
    Public Shared Function VerNota(ByVal sNota As String,
                                   ByVal sCnpj As String,
                                   ByVal sCodRela As String,
                                   ByVal scodloja As String,
                                   ByVal sFlgRel As String,
                                   ByVal sDtEmis As String) As String

        Try
            ' The LEFT OUTER JOIN keeps notes without an order. For those notes, ISNULL turns the
            ' missing status into '', which passes the <> 'E' test, so only notes whose linked
            ' order has status 'E' are excluded.
            VerNota = " SELECT " & vbCrLf &
                     " N.NRO_NOTA, " & vbCrLf &
                     " N.COD_LOJA, " & vbCrLf &
                     " N.COD_RELACIONA, " & vbCrLf &
                     " N.DTA_EMISSAO, " & vbCrLf &
                     " N.DTA_HRA_NOTA " & vbCrLf &
                     " FROM TB_NOTA N " & vbCrLf &
                     " LEFT OUTER JOIN TB_PEDIDO P ON " & vbCrLf &
                     " P.IDE_PEDIDO = N.IDE_PEDIDO " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " N.NRO_NOTA = '" & Replace(sNota, "'", "''") & "' AND " & vbCrLf &
                     " N.NRO_CNPJ = '" & Replace(sCnpj, "'", "''") & "' AND " & vbCrLf &
                     " N.COD_RELACIONA = '" & Replace(sCodRela, "'", "''") & "' AND " & vbCrLf &
                     " N.FLAG_RELACIONA = '" & Replace(sFlgRel, "'", "''") & "' AND " & vbCrLf &
                     " N.COD_LOJA = '" & Replace(scodloja, "'", "''") & "' AND " & vbCrLf &
                     " N.DTA_EMISSAO = '" & Replace(sDtEmis, "'", "''") & "' AND " & vbCrLf &
                     " ISNULL(P.STATUS_PEDIDO,'') <> 'E' " & vbCrLf

        Catch ex As Exception
            VerNota = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' No Try block, so an exception here reaches the caller instead of producing an empty string.
    ''' </summary>
    Public Shared Function VoltaEstoque(ByVal sLoja As String,
                                        ByVal sProduto As String,
                                        ByVal sOperacao As String,
                                        ByVal dQtd As Decimal,
                                        ByVal sUser As String) As String

        ' The text arguments are escaped once up front and reused unchanged in every statement
        ' below. dQtd is a Decimal, so it needs no quote escaping.
        sLoja = Replace(sLoja, "'", "''")
        sProduto = Replace(sProduto, "'", "''")
        sUser = Replace(sUser, "'", "''")

        VoltaEstoque = "UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf

        ' "S" adds the quantity back and any other value subtracts it. Example: stock 10 and dQtd
        ' 3 gives 13 for "S" and 7 otherwise.
        If sOperacao = "S" Then
            ' Decimal.ToString follows the current culture. Replacing the comma keeps the literal
            ' valid T-SQL, e.g. 2,5 becomes 2.5.
            VoltaEstoque += " QTA_ESTOQUE = QTA_ESTOQUE + " & dQtd.ToString.Replace(",", ".") & ", " & vbCrLf
        Else
            VoltaEstoque += " QTA_ESTOQUE = QTA_ESTOQUE - " & dQtd.ToString.Replace(",", ".") & ", " & vbCrLf
        End If

        VoltaEstoque += " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf &
                        " COD_LOJA = '" & sLoja & "' " & vbCrLf

        ' Looks for today's 'M' row for this product and store with DTA_DOWN still NULL. CONVERT
        ' to DATE compares only the day part.
        VoltaEstoque += " IF NOT EXISTS( SELECT COD_PRODUTO FROM TB_INFO_ESTOQUE " &
                        " WHERE " &
                        " COD_PRODUTO = '" & sProduto & "' AND " &
                        " FLG_INFO_ESTOQUE = 'M' AND " &
                        " COD_LOJA = '" & sLoja & "' AND " &
                        " CONVERT(DATE, DTA_INFO_ESTOQUE) = CONVERT(DATE, GETDATE()) AND " &
                        " DTA_DOWN IS NULL) " & vbCrLf &
                        " BEGIN " & vbCrLf

        ' When no such row exists, a new one is created with the quantity, movement flag 'E',
        ' status 'A' and the escaped user.
        VoltaEstoque += " INSERT INTO TB_INFO_ESTOQUE ( " & vbCrLf &
                        " COD_PRODUTO," & vbCrLf &
                        " FLG_MOVIMENTACAO," & vbCrLf &
                        " QTA_INFO_ESTOQUE," & vbCrLf &
                        " FLG_INFO_ESTOQUE," & vbCrLf &
                        " FLG_STATUS," & vbCrLf &
                        " COD_LOJA," & vbCrLf &
                        " DTA_INFO_ESTOQUE," & vbCrLf &
                        " COD_USUARIO)" & vbCrLf &
                        " VALUES ( " & vbCrLf &
                        " '" & sProduto & "', " & vbCrLf &
                        " 'E', " & vbCrLf &
                        dQtd.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " 'M', " & vbCrLf &
                        " 'A', " & vbCrLf &
                        " '" & sLoja & "', " & vbCrLf &
                        " GETDATE() ," & vbCrLf &
                        " '" & sUser & "' ) " & vbCrLf

        VoltaEstoque += " END " & vbCrLf &
                        " ELSE " & vbCrLf &
                        " BEGIN " & vbCrLf

        ' When the row exists, it grows by dQtd. This happens in both branches, whatever sOperacao
        ' is. The filter must match the IF NOT EXISTS test above, or a second row could be created
        ' on the same day.
        VoltaEstoque += " UPDATE TB_INFO_ESTOQUE SET " & vbCrLf &
                        " QTA_INFO_ESTOQUE = QTA_INFO_ESTOQUE + " & dQtd.ToString.Replace(",", ".") & vbCrLf &
                        " WHERE " & vbCrLf &
                        " COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf &
                        " FLG_INFO_ESTOQUE = 'M' AND " & vbCrLf &
                        " COD_LOJA = '" & sLoja & "' AND " & vbCrLf &
                        " CONVERT(DATE, DTA_INFO_ESTOQUE) = CONVERT(DATE, GETDATE()) AND " & vbCrLf &
                        " DTA_DOWN IS NULL " & vbCrLf

        ' Closes the ELSE block. The UPDATE and the IF/ELSE form one batch and must be executed
        ' together as a single command.
        VoltaEstoque += " END " & vbCrLf

    End Function

End Class
