' Builds T-SQL statement text for a stock-movement flow covering lots, stock occurrences, fiscal
' operations with their CFOP, movements, invoices, invoice items and PIS rates. Each shared
' function returns one string for a caller to execute; none of them opens a connection or runs
' anything itself. Values are spliced in as literals: most text goes through Txt to double
' apostrophes, and decimals are formatted with ToString and then have the comma replaced by a dot.
' InsertOcorrencia is the exception, since its text uses named @ parameters that the caller must
' bind. Most builders catch any exception and return an empty string, so callers should treat an
' empty result as a failed build. Column lists and VALUES lists are positional and must be edited
' together.
Imports System.Data.SqlClient

Partial Public Class CommandMovimentacao

    ''' <summary>
    ''' Prepares text for a single-quoted T-SQL literal by doubling each apostrophe, so D'ANGELO
    ''' becomes D''ANGELO and the literal ends only at the builder's own closing quote. Every quoted
    ''' text value in this class goes through it except the product description in
    ''' InsertNotaProduto.
    ''' </summary>
    Private Shared Function Txt(ByVal sValor As String) As String
        ' Nothing comes back as Nothing. When a caller concatenates it with &, VB treats it as an
        ' empty string, so the statement gets '' rather than SQL NULL.
        If sValor Is Nothing Then Return sValor
        ' Only the apostrophe is altered; every other character passes through unchanged.
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns a T-SQL batch that inserts one TB_LOTE row, with QTA_LOTE and QTA_ENTRADA depending
    ''' on the store's TB_PRODUTO_ESTOQUE balance at execution time. The outer IF tests for a
    ''' balance below zero, and the inner IF tests whether that deficit is smaller than the incoming
    ''' quantity; if so, the lot takes balance plus quantity. The ELSE pairs with the outer IF. For
    ''' 10 units: a balance of -3 gives 3 &lt; 10 and a lot of 7, -12 gives no insert, and 5 gives a
    ''' lot of 10.
    ''' </summary>
    Public Overloads Shared Function InsertLote(ByVal sNroLote As String, ByVal sCodProduto As String, ByVal sStatus As String, ByVal dQtaLote As Decimal, ByVal dtVencimento As Date, ByVal dtFabricacao As Date, ByVal sCodLoja As String, ByVal sNroMov As String, ByVal sDtMov As String) As String
        ' Used only for its DToST conversion of the expiry and manufacture dates.
        Dim _dto As New Auxiliares.Data
        Try
            ' When no TB_PRODUTO_ESTOQUE row matches the store and product, the subquery yields
            ' NULL and the comparison is not true. Execution then falls to the ELSE branch, which
            ' inserts the full quantity.
            InsertLote = " IF (SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & Txt(sCodLoja) & "' AND COD_PRODUTO = '" & Txt(sCodProduto) & "') < 0  " & ControlChars.NewLine _
                & " BEGIN " & ControlChars.NewLine
            ' Decimal.ToString follows the current culture, so a comma decimal separator is
            ' swapped for the dot that T-SQL expects; for example, 10,5 becomes 10.5.
            InsertLote = InsertLote & " IF ((SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & Txt(sCodLoja) & "' AND COD_PRODUTO = '" & Txt(sCodProduto) & "')* -1) < " & dQtaLote.ToString.Replace(",", ".") & ControlChars.NewLine _
                & " BEGIN " & ControlChars.NewLine
            ' QTA_LOTE and QTA_ENTRADA both repeat the balance subquery plus the quantity, so each
            ' holds the same netted amount. The inner IF has already ensured that amount is above
            ' zero, because a deficit smaller than the quantity means balance plus quantity is
            ' positive.
            InsertLote = InsertLote _
                & " INSERT INTO TB_LOTE( " & ControlChars.NewLine _
                & " NRO_LOTE, " & ControlChars.NewLine _
                & " COD_PRODUTO, " & ControlChars.NewLine _
                & " STATUS_LOTE, " & ControlChars.NewLine _
                & " QTA_LOTE, " & ControlChars.NewLine _
                & " DTA_VENCIMENTO, " & ControlChars.NewLine _
                & " DTA_FABRICACAO, " & ControlChars.NewLine _
                & " COD_LOJA, " & ControlChars.NewLine _
                & " NRO_MOVIMENTACAO, " & ControlChars.NewLine _
                & " DTA_MOVIMENTACAO, " & ControlChars.NewLine _
                & " DTA_ULT_ALTERACAO, " & ControlChars.NewLine _
                & " QTA_ENTRADA )" & ControlChars.NewLine _
                & " VALUES ( " & ControlChars.NewLine _
                & "'" & Txt(sNroLote) & "', " & ControlChars.NewLine _
                & "'" & Txt(sCodProduto) & "', " & ControlChars.NewLine _
                & "'" & Txt(sStatus) & "', " & ControlChars.NewLine _
                & " (SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & Txt(sCodLoja) & "' AND COD_PRODUTO = '" & Txt(sCodProduto) & "') + " & dQtaLote.ToString.Replace(",", ".") & ", " & ControlChars.NewLine _
                & "'" & _dto.DToST(dtVencimento, False) & "', " & ControlChars.NewLine _
                & IIf(dtFabricacao = Nothing, "NULL", "'" & _dto.DToST(dtFabricacao, False) & "'") & ", " & ControlChars.NewLine _
                & "'" & Txt(sCodLoja) & "', " & ControlChars.NewLine _
                & "'" & Txt(sNroMov) & "', " & ControlChars.NewLine _
                & "'" & Txt(sDtMov) & "', " & ControlChars.NewLine _
                & " GETDATE(), " & ControlChars.NewLine _
                & " (SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & Txt(sCodLoja) & "' AND COD_PRODUTO = '" & Txt(sCodProduto) & "') + " & dQtaLote.ToString.Replace(",", ".") _
                & ") " & ControlChars.NewLine
            ' Closes the inner IF; when the deficit is equal to or larger than the quantity, no
            ' lot row is inserted at all.
            InsertLote = InsertLote & " END " & ControlChars.NewLine
            ' Closes the outer IF block. It must end before the ELSE so that the ELSE binds to the
            ' negative-balance test rather than to the deficit test.
            InsertLote = InsertLote & " END " & ControlChars.NewLine
            ' Reached for a zero or positive balance, or when no stock row exists for the store
            ' and product.
            InsertLote = InsertLote & " ELSE " & ControlChars.NewLine _
                & " BEGIN " & ControlChars.NewLine
            ' The quantity goes in unchanged as both QTA_LOTE and QTA_ENTRADA. A manufacture Date
            ' equal to Nothing (its default value, 1 January of year 1) writes NULL for
            ' DTA_FABRICACAO; because IIf evaluates both branches, DToST still runs on that
            ' default date.
            InsertLote = InsertLote _
                & " INSERT INTO TB_LOTE( " & ControlChars.NewLine _
                & " NRO_LOTE, " & ControlChars.NewLine _
                & " COD_PRODUTO, " & ControlChars.NewLine _
                & " STATUS_LOTE, " & ControlChars.NewLine _
                & " QTA_LOTE, " & ControlChars.NewLine _
                & " DTA_VENCIMENTO, " & ControlChars.NewLine _
                & " DTA_FABRICACAO, " & ControlChars.NewLine _
                & " COD_LOJA, " & ControlChars.NewLine _
                & " NRO_MOVIMENTACAO, " & ControlChars.NewLine _
                & " DTA_MOVIMENTACAO, " & ControlChars.NewLine _
                & " DTA_ULT_ALTERACAO, " & ControlChars.NewLine _
                & " QTA_ENTRADA)" & ControlChars.NewLine _
                & " VALUES ( " & ControlChars.NewLine _
                & "'" & Txt(sNroLote) & "', " & ControlChars.NewLine _
                & "'" & Txt(sCodProduto) & "', " & ControlChars.NewLine _
                & "'" & Txt(sStatus) & "', " & ControlChars.NewLine _
                & "" & dQtaLote.ToString.Replace(",", ".") & ", " & ControlChars.NewLine _
                & "'" & _dto.DToST(dtVencimento, False) & "', " & ControlChars.NewLine _
                & IIf(dtFabricacao = Nothing, "NULL", "'" & _dto.DToST(dtFabricacao, False) & "'") & ", " & ControlChars.NewLine _
                & "'" & Txt(sCodLoja) & "', " & ControlChars.NewLine _
                & "'" & Txt(sNroMov) & "', " & ControlChars.NewLine _
                & "'" & Txt(sDtMov) & "', " & ControlChars.NewLine _
                & " GETDATE(), " & ControlChars.NewLine _
                & "" & dQtaLote.ToString.Replace(",", ".") _
                & ") " & ControlChars.NewLine
            ' Closes the ELSE block. The whole batch has the shape IF BEGIN IF BEGIN INSERT END
            ' END ELSE BEGIN INSERT END.
            InsertLote = InsertLote & " END " & ControlChars.NewLine
        Catch ex As Exception
            ' A failure while building yields an empty string instead of a partial batch.
            InsertLote = String.Empty
        End Try
    End Function

    Public Overloads Shared Function InsertOcorrencia() As String

        Try
            InsertOcorrencia = " INSERT INTO TB_OCORRENCIA_ESTOQUE( " & ControlChars.NewLine _
                       & " COD_OCORRENCIA_ESTOQUE, " & ControlChars.NewLine _
                       & " DSC_OCORRENCIA_ESTOQUE, " & ControlChars.NewLine _
                       & " TIP_OCORRENCIA_ESTOQUE, " & ControlChars.NewLine _
                       & " FLAG_PSICO, " & ControlChars.NewLine _
                       & " FLAG_OPERACAO, " & ControlChars.NewLine _
                       & " DTA_ULT_ALTERACAO) " & ControlChars.NewLine _
                       & " VALUES ( " & ControlChars.NewLine _
                       & " @CODOCORRENCIAESTOQUE, " & ControlChars.NewLine _
                       & " @DSCOCORRENCIAESTOQUE, " & ControlChars.NewLine _
                       & " @TIPOCORRENCIAESTOQUE, " & ControlChars.NewLine _
                       & " @FLAGPSICO, " & ControlChars.NewLine _
                       & " @FLAGOPERACAO, " & ControlChars.NewLine _
                       & " GETDATE()) "

        Catch ex As Exception
            InsertOcorrencia = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a batch that first creates the CFOP in TB_CFOP when absent, with fixed description,
    ''' type and flag, and then inserts a TB_OPERACAO_FISCAL row that finds that CFOP by code. The
    ''' order matters, because the IDE_CFOP subquery would give NULL for a new code if the CFOP
    ''' insert had not run first. sNcm fills COD_CLASSIFICACAO and sCpf fills FLG_CGCPF, while the
    ''' remaining flag columns and the description are fixed text.
    ''' </summary>
    Public Overloads Shared Function InserirOperacao(ByVal sNcm As String, ByVal sCfop As String, ByVal sTrib As String, ByVal sSit As String, ByVal dTrib As Decimal, ByVal sCpf As String, ByVal dIpi As Decimal, ByVal sPis As String, ByVal sCofins As String, ByVal sCodloja As String)
        ' Flag written to both FLG_PIS and FLG_COFINS. It stays the bare NULL keyword unless a PIS
        ' or COFINS code is supplied.
        Dim _Null As String = "NULL"
        Try
            ' For example, sPis = 01 with an empty sCofins sets the flag to 'E', COD_PIS to '01'
            ' and COD_COFINS to NULL. When both are empty, all four of those columns are NULL.
            If sCofins <> String.Empty OrElse sPis <> String.Empty Then
                _Null = "'E'"
            End If
            ' Each optional code is rewritten in place to either the bare NULL keyword or a
            ' quoted, escaped literal, so it can later be spliced without further quoting. A
            ' Nothing argument compares equal to String.Empty in VB, so it also becomes NULL.
            If sCofins = String.Empty Then
                sCofins = "NULL"
            Else
                sCofins = "'" & Txt(sCofins) & "'"
            End If
            If sPis = String.Empty Then
                sPis = "NULL"
            Else
                sPis = "'" & Txt(sPis) & "'"
            End If
            If sTrib = String.Empty Then
                sTrib = "NULL"
            Else
                sTrib = "'" & Txt(sTrib) & "'"
            End If
            If sSit = String.Empty Then
                sSit = "NULL"
            Else
                sSit = "'" & Txt(sSit) & "'"
            End If
            ' The IF NOT EXISTS guard means that running a batch again with the same CFOP code
            ' skips the TB_CFOP insert and only adds the operation row.
            InserirOperacao = " IF NOT EXISTS(SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '" & Txt(sCfop) & "') " & ControlChars.NewLine _
                  & " BEGIN " & ControlChars.NewLine _
                  & "        INSERT INTO TB_CFOP( " & ControlChars.NewLine _
                  & " COD_CFOP,  " _
                  & "DSC_CFOP,  " _
                  & "TIP_CFOP,  " _
                  & "FLAG_CFOP,  " _
                  & "DTA_ULT_ALTERACAO)  " _
                  & "VALUES ( " _
                  & "'" & Txt(sCfop) & "', " _
                  & "'COMPRA REC', " _
                  & "'C',  " _
                  & "'E',  " _
                  & "GETDATE()) " & ControlChars.NewLine _
                  & " END " & ControlChars.NewLine

            ' PER_TRIBUTACAO and VLR_IPI are culture-formatted decimals with the comma replaced by
            ' a dot. sTrib, sSit, sPis and sCofins are spliced bare because they already carry
            ' their own quotes or the NULL keyword.
            InserirOperacao = InserirOperacao & " INSERT INTO TB_OPERACAO_FISCAL( " & ControlChars.NewLine _
                & " COD_CLASSIFICACAO, " & ControlChars.NewLine _
                & " IDE_CFOP, " & ControlChars.NewLine _
                & " COD_TRIBUTACAO, " & ControlChars.NewLine _
                & " COD_SITUACAO, " & ControlChars.NewLine _
                & " FLG_TIPO_OPERACAO, " & ControlChars.NewLine _
                & " FLG_OPERACAO, " & ControlChars.NewLine _
                & " PER_TRIBUTACAO, " & ControlChars.NewLine _
                & " FLG_CGCPF, " & ControlChars.NewLine _
                & " FLG_PRINCIPAL, " & ControlChars.NewLine _
                & " FLG_ESTADO, " & ControlChars.NewLine _
                & " VLR_IPI, " & ControlChars.NewLine _
                & " DSC_OPERACAO, " & ControlChars.NewLine _
                & " COD_PIS, " & ControlChars.NewLine _
                & " FLG_PIS, " & ControlChars.NewLine _
                & " COD_COFINS, " & ControlChars.NewLine _
                & " FLG_COFINS, " & ControlChars.NewLine _
                & " COD_LOJA, " & ControlChars.NewLine _
                & " DTA_ULT_ALTERACAO) " & ControlChars.NewLine _
                & " VALUES( " & ControlChars.NewLine _
                & " '" & Txt(sNcm) & "', " & ControlChars.NewLine _
                & " (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '" & Txt(sCfop) & "') , " & ControlChars.NewLine _
                & " " & sTrib & ", " & ControlChars.NewLine _
                & " " & sSit & ", " & ControlChars.NewLine _
                & " 'B', " & ControlChars.NewLine _
                & " 'E', " & ControlChars.NewLine _
                & "" & dTrib.ToString.Replace(",", ".") & ", " & ControlChars.NewLine _
                & " '" & Txt(sCpf) & "', " & ControlChars.NewLine _
                & " 'N', " & ControlChars.NewLine _
                & " 'D', " & ControlChars.NewLine _
                & "" & dIpi.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                & " 'COMPRA RECEPÇÃO', " & ControlChars.NewLine _
                & " " & sPis & ", " & ControlChars.NewLine _
                & " " & _Null & ", " & ControlChars.NewLine _
                & " " & sCofins & ", " & ControlChars.NewLine _
                & " " & _Null & ", " & ControlChars.NewLine _
                & " '" & Txt(sCodloja) & "', " & ControlChars.NewLine _
                & " GETDATE()) " & ControlChars.NewLine

        Catch ex As Exception
            ' Any exception during assembly returns an empty string.
            InserirOperacao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns one INSERT for TB_MOVIMENTACAO. Every text argument becomes a quoted literal, so the
    ''' optional order and transfer numbers default to '' rather than NULL. DTA_ULT_ALTERACAO comes
    ''' from GETDATE() on the server. In VALUES, NRO_PEDIDO precedes COD_OCORRENCIA_ESTOQUE to match
    ''' the column list, even though the parameters arrive in the opposite order.
    ''' </summary>
    Public Overloads Shared Function InsertMovimentacao(ByVal sNroMov As String, ByVal sDtMov As String, ByVal sCodloja As String, ByVal sDscMov As String, ByVal sCodUser As String, ByVal sNroNota As String, _
                                                             ByVal sDtNota As String, ByVal sFlgOper As String, ByVal dVlrOper As Decimal, ByVal sDtAlteracao As String, _
                                                             ByVal sCodOcorrencia As String, Optional ByVal sNroPedido As String = "", Optional ByVal sNroTrans As String = "") As String

        Try
            ' sDtMov and sDtNota go in as quoted text exactly as supplied, with no date formatting
            ' here. VLR_OPERACAO is the only numeric value and gets the comma-to-dot conversion.
            InsertMovimentacao = " INSERT INTO TB_MOVIMENTACAO(  " & ControlChars.NewLine _
                        & " NRO_MOVIMENTACAO, " & ControlChars.NewLine _
                        & " DTA_MOVIMENTACAO, " & ControlChars.NewLine _
                        & " COD_LOJA, " & ControlChars.NewLine _
                        & " DSC_MOVIMENTACAO, " & ControlChars.NewLine _
                        & " COD_USUARIO, " & ControlChars.NewLine _
                        & " NRO_NOTA, " & ControlChars.NewLine _
                        & " DTA_HRA_NOTA, " & ControlChars.NewLine _
                        & " FLG_OPERACAO, " & ControlChars.NewLine _
                        & " VLR_OPERACAO, " & ControlChars.NewLine _
                        & " DTA_ULT_ALTERACAO, " & ControlChars.NewLine _
                        & " NRO_PEDIDO, " & ControlChars.NewLine _
                        & " COD_OCORRENCIA_ESTOQUE, " & ControlChars.NewLine _
                        & " NRO_TRANSLOJA) " & ControlChars.NewLine _
                        & " VALUES ( " & ControlChars.NewLine _
                        & "'" & Txt(sNroMov) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sDtMov) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sCodloja) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sDscMov) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sCodUser) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sNroNota) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sDtNota) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sFlgOper) & "'," & ControlChars.NewLine _
                        & "" & dVlrOper.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & "GETDATE()," & ControlChars.NewLine _
                        & "'" & Txt(sNroPedido) & "', " & ControlChars.NewLine _
                        & "'" & Txt(sCodOcorrencia) & "', " & ControlChars.NewLine _
                        & "'" & Txt(sNroTrans) & "') " & ControlChars.NewLine
        Catch ex As Exception
            ' Empty result on failure, matching the other builders.
            InsertMovimentacao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns one INSERT for TB_NOTA. Text arguments become quoted, escaped literals and decimals
    ''' become dot-separated numbers; only the three UF values can become NULL. The parameter order
    ''' differs from the column order: dVlrIsento is spliced right after dVlrIcms, and dVlrDescGeral
    ''' comes before dVlpIpi. Adding a column therefore means editing both lists at matching
    ''' positions.
    ''' </summary>
    Public Overloads Shared Function InserirNota(ByVal sCodLoja As String, ByVal sCodRela As String, ByVal sCodFrete As String, ByVal sDscAdic As String, ByVal sDscEndTrans As String, ByVal sDscFantTrans As String, _
                                                          ByVal sDscInscTrans As String, ByVal sDscMarcaTrans As String, ByVal sDscMunicTrans As String, ByVal sDtaEmissao As String, ByVal sDtaHraNota As String, _
                                                          ByVal sDtaVenc As String, ByVal sFlagSit As String, ByVal sIdePed As String, ByVal sKeyElet As String, ByVal sKeyVal As String, _
                                                          ByVal sNroCfop As String, ByVal sNroCnpj As String, ByVal sNroCnpjTrans As String, ByVal sNroModelo As String, ByVal sNroNota As String, _
                                                          ByVal sNroSerie As String, ByVal sNroTrans As String, ByVal sPlcVeiculo As String, ByVal dQtaProd As Decimal, ByVal dQtaItens As Decimal, _
                                                          ByVal dQtaParc As Decimal, ByVal dQtaTrans As Decimal, ByVal dQtaPesoLiq As Decimal, ByVal dQtaPesoBruto As Decimal, ByVal sUfNota As String, _
                                                          ByVal sUfTrans As String, ByVal sUfEnd As String, ByVal dVlrBase As Decimal, ByVal dVlrBaseR As Decimal, ByVal dVlrBruto As Decimal, _
                                                          ByVal dVlrDesc As Decimal, ByVal dVlrFrete As Decimal, ByVal dVlrFreteTrans As Decimal, ByVal dVlrLiq As Decimal, ByVal dVlrIcms As Decimal, _
                                                          ByVal dVlrNota As Decimal, ByVal dVlrOut As Decimal, ByVal dVlrParc As Decimal, ByVal dVlrRepas As Decimal, ByVal dVlrSubstcao As Decimal, _
                                                          ByVal dVlrSubst As Decimal, ByVal dVlrIsento As Decimal, ByVal sFlagRela As String, ByVal sCodUser As String, ByVal dVlpIpi As Decimal, _
                                                          ByVal dVlrDescGeral As Decimal, ByVal dVlrFcp As Decimal) As String

        Try

            ' An empty UF becomes the unquoted Null keyword; otherwise it becomes a quoted
            ' literal, so SP becomes 'SP'. A Nothing UF also compares equal to String.Empty and
            ' becomes Null.
            If sUfNota = String.Empty Then sUfNota = "Null" Else sUfNota = "'" & Txt(sUfNota) & "'"
            If sUfTrans = String.Empty Then sUfTrans = "Null" Else sUfTrans = "'" & Txt(sUfTrans) & "'"
            If sUfEnd = String.Empty Then sUfEnd = "Null" Else sUfEnd = "'" & Txt(sUfEnd) & "'"

            ' The column list is built as one long line, while the VALUES entries are separated by
            ' new lines. Both lists are positional, and GETDATE() and the VLR_DESCONTO_GERAL value
            ' share a single line of values.
            InserirNota = _
                       " INSERT INTO TB_NOTA " _
                       & "( COD_LOJA," & _
                       "  COD_RELACIONA," & _
                       "  COD_FRETE,  " & _
                       "DSC_ADICIONAL, " & _
                       " DSC_ENDERECO_TRANS,  " & _
                       "DSC_FANTASIA_TRANS,  " & _
                       "DSC_INSCRICAO_TRANS, " & _
                       " DSC_MARCA_TRANS, " & _
                       " DSC_MUNICIPIO_TRANS, " & _
                       " DTA_EMISSAO, " & _
                       " DTA_HRA_NOTA, " & _
                       " DTA_VENCIMENTO,  " & _
                       "FLAG_SITUACAO,  " & _
                       "IDE_PEDIDO,  " & _
                       "KEY_ELETRONICA,  " & _
                       "KEY_VALIDACAO, " & _
                       " NRO_CFOP, " & _
                       " NRO_CNPJ, " & _
                       " NRO_CNPJ_TRANS, " & _
                       " NRO_MODELO, " & _
                       " NRO_NOTA, " & _
                       " NRO_SERIE, " & _
                       " NRO_TRANS, " & _
                       " PLC_VEICULO, " & _
                       " QTA_PRODUTO,  " & _
                       "QTA_ITENS,  " & _
                       "QTA_PARCELA,  " & _
                       "QTA_TRANS,  " & _
                       "QTA_PESO_LIQUIDO,  " & _
                       "QTA_PESO_BRUTO,  " & _
                       "UF_NOTA,  " & _
                       "UF_TRANS,  " & _
                       "UF_ENDERECO,  " & _
                       "VLR_BASE,  " & _
                       "VLR_BASE_RETIDA,  " & _
                       "VLR_BRUTO,  " & _
                       "VLR_DESCONTO,  " & _
                       "VLR_FRETE,  " & _
                       "VLR_FRETE_TRANS,  " & _
                       "VLR_LIQUIDO,  " & _
                       "VLR_ICMS,  " & _
                       "VLR_ISENTO,  " & _
                       "VLR_NOTA,  " & _
                       "VLR_OUTROS,  " & _
                       "VLR_PARCELA,  " & _
                       "VLR_REPASSE,  " & _
                       "VLR_SUBSTITUICAO,  " & _
                       "VLR_SUBSTITUIDO,  " & _
                       "FLAG_RELACIONA,  " & _
                       "COD_USUARIO_SISTEMA,  " & _
                       "DTA_ULT_ALTERACAO,  " & _
                       "VLR_DESCONTO_GERAL,  " & _
                       "VLR_IPI,  " & _
                       "VLR_FCP) " & _
           " Values ( " & _
                       "'" & Txt(sCodLoja) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sCodRela) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sCodFrete) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDscAdic) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDscEndTrans) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDscFantTrans) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDscInscTrans) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDscMarcaTrans) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDscMunicTrans) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDtaEmissao) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDtaHraNota) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sDtaVenc) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sFlagSit) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sIdePed) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sKeyElet) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sKeyVal) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sNroCfop) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sNroCnpj) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sNroCnpjTrans) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sNroModelo) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sNroNota) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sNroSerie) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sNroTrans) & "', " & ControlChars.NewLine & _
                       "'" & Txt(sPlcVeiculo) & "', " & ControlChars.NewLine & _
                       " " & dQtaProd.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dQtaItens.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dQtaParc.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dQtaTrans.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dQtaPesoLiq.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dQtaPesoBruto.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & "" & sUfNota & ", " & ControlChars.NewLine _
                       & "" & sUfTrans & ", " & ControlChars.NewLine _
                       & "" & sUfEnd & ", " & ControlChars.NewLine _
                       & " " & dVlrBase.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrBaseR.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrBruto.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrDesc.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrFrete.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrFreteTrans.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrLiq.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrIcms.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrIsento.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrNota.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrOut.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrParc.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrRepas.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrSubstcao.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrSubst.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & "'" & Txt(sFlagRela) & "', " & ControlChars.NewLine _
                       & "'" & Txt(sCodUser) & "', " & ControlChars.NewLine _
                       & " GETDATE(), " & dVlrDescGeral.ToString.Replace(",", ".") & ", " & ControlChars.NewLine _
                       & " " & dVlpIpi.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                       & " " & dVlrFcp.ToString.Replace(",", ".") & " ) "

        Catch ex As Exception
            ' Failure anywhere in the assembly returns an empty string.
            InserirNota = String.Empty
        End Try


    End Function

    ''' <summary>
    ''' Returns one INSERT for TB_ITENS_MOVIMENTACAO describing a single invoice item. Several
    ''' arguments land in columns whose names differ from theirs: sNroCnpj fills NRO_CGCPF, sNroNota
    ''' fills NRO_MOVIMENTACAO, dVlrIPIL fills VLR_LIQUIDO and sDtaHraNota fills DTA_MOVIMENTACAO.
    ''' The lot number and fiscal classification follow FLG_CONTROLE in that order, matching
    ''' NRO_LOTE and then DSC_CLASSIFICACAO in the column list.
    ''' </summary>
    Public Overloads Shared Function InsertNotaProduto(ByVal sNroCnpj As String, ByVal sNroNota As String, ByVal sNroCfop As String, ByVal sCodProd As String, ByVal dQtaPed As Decimal, ByVal dVlrItem As Decimal, ByVal dVlrDesc As Decimal, _
                                                       ByVal dVlrBase As Decimal, ByVal dVlrSubs As Decimal, ByVal dVlrIpi As Decimal, ByVal dTributacao As Decimal, ByVal sCodTrib As String, ByVal sDscProd As String, ByVal sCodUni As String, _
                                                       ByVal sCodSit As String, ByVal dVlrIPIL As Decimal, dVlrIcms As Decimal, ByVal dVlrMva As Decimal, ByVal sCodLoja As String, ByVal sDtaHraNota As String, ByVal sFlgMov As String, _
                                                       ByVal sIdeSeqFis As String, ByVal dQtaEst As Decimal, ByVal dQtaEstAnt As Decimal, ByVal sFlgOper As String, ByVal dVlrPmu As Decimal, ByVal dQtdEmb As Decimal, _
                                                       ByVal sFlgPrim As String, ByVal sFlgControl As String, ByVal sDscClasfis As String, ByVal sLote As String, dVlrOutros As Decimal, dVlrFrete As Decimal, dVlrBaseRet As Decimal, dVlrBaseSt As Decimal, _
                                                       ByVal dPerFcp As Decimal, ByVal dVlrFcp As Decimal, ByVal dPerReducao As Decimal) As String

        Try

            ' The product description does not go through Txt; its apostrophes are replaced by
            ' spaces instead, so O'NEIL is stored as O NEIL. Calling ToString on a Nothing
            ' description throws, and the Catch then returns an empty string.
            InsertNotaProduto = " INSERT INTO TB_ITENS_MOVIMENTACAO " & _
                    "( " & _
                        " NRO_CGCPF, " & _
                        " NRO_MOVIMENTACAO, " & _
                        " NRO_CFOP, " & _
                        " COD_PRODUTO, " & _
                        " QTD_PEDIDO, " & _
                        " VLR_ITEM, " & _
                        " VLR_DESC_TOTAL, " & _
                        " VLR_BASE, " & _
                        " VLR_SUBSTITUICAO, " & _
                        " VLR_IPI, " & _
                        " PER_TRIBUTACAO, " & _
                        " COD_TRIBUTACAO, " & _
                        " DSC_PRODUTO, " & _
                        " COD_UNIDADE, " & _
                        " COD_SITUACAO, " & _
                        " VLR_LIQUIDO, " & _
                        " VLR_ICMS, " & _
                        " VLR_MVA, " & _
                        " COD_LOJA, " & _
                        " DTA_MOVIMENTACAO, " & _
                        " FLG_MOVIMENTACAO, " & _
                        " IDE_SEQFIS, " & _
                        " QTD_ESTOQUE, " & _
                        " QTD_ESTOQUE_ANTERIOR, " & _
                        " FLG_OPERACAO, " & _
                        " VLR_PMU, " & _
                        " QTD_EMBALAGEM, " & _
                        " DTA_ULT_ALTERACAO, " & _
                        " FLG_PRIMEIRO, " & _
                        " FLG_CONTROLE, " & _
                        " NRO_LOTE, " & _
                        "     DSC_CLASSIFICACAO, " & _
                        " VLR_OUTROS, " & _
                        " VLR_FRETE, " & _
                        " VLR_BASE_RETIDA, " & _
                        " VLR_BASEST, " & _
                        " PER_FCP, " & _
                        " VLR_FCP, " & _
                        " PER_REDUCAO) " & _
                    " VALUES ( " & _
                        "'" & Txt(sNroCnpj) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sNroNota) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sNroCfop) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sCodProd) & "', " & ControlChars.NewLine & _
                        " " & dQtaPed.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dVlrItem.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dVlrDesc.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dVlrBase.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dVlrSubs.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dVlrIpi.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dTributacao.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & "'" & Txt(sCodTrib) & "', " & ControlChars.NewLine & _
                        "'" & sDscProd.ToString.Replace("'", " ") & "', " & ControlChars.NewLine & _
                        "'" & Txt(sCodUni) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sCodSit) & "', " & ControlChars.NewLine & _
                        " " & dVlrIPIL.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dVlrIcms.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dVlrMva.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & "'" & Txt(sCodLoja) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sDtaHraNota) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sFlgMov) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sIdeSeqFis) & "', " & ControlChars.NewLine & _
                        " " & dQtaEst.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dQtaEstAnt.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & "'" & Txt(sFlgOper) & "', " & ControlChars.NewLine & _
                        " " & dVlrPmu.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " " & dQtdEmb.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & " GETDATE(), " & ControlChars.NewLine _
                        & "'" & Txt(sFlgPrim) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sFlgControl) & "', " & ControlChars.NewLine & _
                        "'" & Txt(sLote) & "'," & ControlChars.NewLine _
                        & "'" & Txt(sDscClasfis) & "', " & ControlChars.NewLine _
                        & "" & dVlrOutros.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & "" & dVlrFrete.ToString.Replace(",", ".") & ", " & ControlChars.NewLine _
                        & "" & dVlrBaseRet.ToString.Replace(",", ".") & ", " & ControlChars.NewLine _
                        & "" & dVlrBaseSt.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & "" & dPerFcp.ToString.Replace(",", ".") & " ," & ControlChars.NewLine _
                        & "" & dVlrFcp.ToString.Replace(",", ".") & "," & ControlChars.NewLine _
                        & "" & dPerReducao.ToString.Replace(",", ".") & ") " & ControlChars.NewLine

        Catch ex As Exception
            ' The empty string covers every failed build, including the Nothing-description case.
            InsertNotaProduto = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns an INSERT for TB_PIS with code, rate and flag. The rate is a culture-formatted
    ''' decimal with its comma swapped for a dot, so 1,65 becomes 1.65. This method has no Try
    ''' block, so any exception reaches the caller instead of becoming an empty string.
    ''' </summary>
    Public Overloads Shared Function InsertPis(ByVal sCodPis As String, ByVal dPis As Decimal, ByVal sFlg As String) As String
        InsertPis = " INSERT INTO TB_PIS( " & _
                   " COD_PIS, " & _
                   " PER_PIS, " & _
                   " FLAG_PIS, " & _
                   " DTA_ULT_ALTERACAO) " & _
                   " VALUES ( " & _
                       "'" & Txt(sCodPis) & "', " & _
                       " " & dPis.ToString.Replace(",", ".") & ", " & _
                       " '" & Txt(sFlg) & "', GETDATE())"
    End Function

    ''' <summary>
    ''' Same statement plus the UF column, filled with the escaped sUf. Passing a fourth argument
    ''' selects this overload.
    ''' </summary>
    Public Overloads Shared Function InsertPis(ByVal sCodPis As String, ByVal dPis As Decimal, ByVal sFlg As String, ByVal sUf As String) As String
        InsertPis = " INSERT INTO TB_PIS( " & _
                   " COD_PIS, " & _
                   " PER_PIS, " & _
                   " FLAG_PIS, " & _
                   " DTA_ULT_ALTERACAO, " & _
                   " UF ) " & _
                   " VALUES ( " & _
                       "'" & Txt(sCodPis) & "', " & _
                       " " & dPis.ToString.Replace(",", ".") & ", " & _
                       " '" & Txt(sFlg) & "', GETDATE(), '" & Txt(sUf) & "')"
    End Function

End Class
