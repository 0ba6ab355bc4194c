' Builds SQL Server (T-SQL) command text for maintaining purchase notes, their item lines, stock
' quantities, lots and purchase orders, and returns it as a string for the caller to execute.
' Every method is Shared and keeps no state of its own; each result mixes values written inline as
' literals with named parameters such as @CODLOJA, @NRONOTA or @IDEPEDIDO, which the caller's
' command must supply. Most inline text passes through SqlTexto, and inline decimal values pass
' through a comma-to-dot replacement so the server parses them as numbers. Several methods return
' batches of more than one statement, and most turn any exception into an empty string instead of
' raising it.
Imports Auxiliares.Publicas

Public Class CommandManutencao

    ''' <summary>
    ''' Doubles every single quote so the value can sit between the quotes of a T-SQL string
    ''' literal: AB'C becomes AB''C, which the server reads back as AB'C. Only quotes are touched,
    ''' so percent signs and underscores keep their wildcard meaning when the result is placed
    ''' inside a LIKE pattern. Nothing is returned unchanged, and VB's &amp; treats Nothing as an
    ''' empty string, so a Nothing argument ends up in the SQL as ''.
    ''' </summary>
    Private Shared Function SqlTexto(sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    Public Shared Function InfoEstoque(sCodProd As String, sFlgOpe As String, sDtMov As String, dDif As Decimal) As String
        Try
            ' The existence test is keyed by product, store, the fixed flag 'R' and the date
            ' literal; sDtMov is compared as text, so it must be in a form the server converts to
            ' the same stored value or a second row is inserted instead of the existing one being
            ' updated.
            InfoEstoque = "IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_INFO_ESTOQUE " & vbCrLf & _
                " WHERE" & vbCrLf & _
                " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND" & vbCrLf & _
                " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                " FLG_INFO_ESTOQUE = 'R' AND" & vbCrLf & _
                " DTA_INFO_ESTOQUE = '" & SqlTexto(sDtMov) & "')" & vbCrLf

            ' The new row stores dDif exactly as given together with the caller's sFlgOpe. The
            ' decimal is written with ToString and then Replace: under a culture whose decimal
            ' separator is a comma, 2.75 prints as 2,75 and becomes 2.75 in the SQL; the general
            ' format adds no thousands separators, so only the decimal mark is changed.
            InfoEstoque &= "BEGIN" & vbCrLf & _
                " INSERT INTO TB_INFO_ESTOQUE ( " & vbCrLf & _
                " COD_PRODUTO," & vbCrLf & _
                " FLG_MOVIMENTACAO," & vbCrLf & _
                " QTA_INFO_ESTOQUE," & vbCrLf & _
                " FLG_INFO_ESTOQUE," & vbCrLf & _
                " FLG_STATUS," & vbCrLf & _
                " COD_LOJA," & vbCrLf & _
                " DTA_INFO_ESTOQUE," & vbCrLf & _
                " COD_USUARIO)" & vbCrLf & _
                " VALUES ( " & vbCrLf & _
                " '" & SqlTexto(sCodProd) & "'," & vbCrLf & _
                " '" & SqlTexto(sFlgOpe) & "', " & dDif.ToString.Replace(",", ".") & "," & vbCrLf & _
                " 'R'," & vbCrLf & _
                " 'A'," & vbCrLf & _
                " @CODLOJA," & vbCrLf & _
                " '" & SqlTexto(sDtMov) & "'," & vbCrLf & _
                " @CODUSUARIO)" & vbCrLf

            ' The ELSE block opened here is closed by the END that each UPDATE branch below
            ' appends, so both branches must keep their trailing END or the batch does not parse.
            InfoEstoque &= " END" & vbCrLf & _
                " ELSE" & vbCrLf & _
                " BEGIN" & vbCrLf

            ' Only the exact value "E" adds; every other flag, including an empty one, subtracts.
            ' With an existing quantity of 10 and dDif of 4, "E" leaves 14 and any other flag
            ' leaves 6. The WHERE repeats the existence key so the update touches the same row the
            ' IF found.
            If sFlgOpe = "E" Then
                InfoEstoque &= " UPDATE " & vbCrLf & _
                    " TB_INFO_ESTOQUE SET " & vbCrLf & _
                    " QTA_INFO_ESTOQUE= QTA_INFO_ESTOQUE + " & dDif.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " FLG_STATUS='A'," & vbCrLf & _
                    " COD_USUARIO=@CODUSUARIO" & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                   " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND" & vbCrLf & _
                   " DTA_INFO_ESTOQUE='" & SqlTexto(sDtMov) & "' AND" & vbCrLf & _
                   " FLG_INFO_ESTOQUE='R'" & vbCrLf & _
                   " END" & vbCrLf


            Else
                ' Subtracts dDif; a negative dDif therefore raises the stored quantity. FLG_STATUS
                ' is forced back to 'A' and COD_USUARIO is overwritten with the current user on
                ' every update.
                InfoEstoque &= " UPDATE " & vbCrLf & _
                    " TB_INFO_ESTOQUE SET " & vbCrLf & _
                    " QTA_INFO_ESTOQUE= QTA_INFO_ESTOQUE - " & dDif.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " FLG_STATUS='A'," & vbCrLf & _
                    " COD_USUARIO=@CODUSUARIO" & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                   " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND" & vbCrLf & _
                   " DTA_INFO_ESTOQUE='" & SqlTexto(sDtMov) & "' AND" & vbCrLf & _
                   " FLG_INFO_ESTOQUE='R'" & vbCrLf & _
                   " END" & vbCrLf
            End If
        Catch ex As Exception
            ' On any exception the result is the empty string, so the caller has to test for it
            ' before executing the text.
            InfoEstoque = String.Empty
        End Try
    End Function

    Public Shared Function InsertEstoque(sCodProd As String, dPerDsc As Decimal, dPerTri As Decimal, dVlrBase As Decimal, dVlrICMS As Decimal, dVlrIpi As Decimal,
                                         dVlrItem As Decimal, dVlrLiq As Decimal, dVlrSubs As Decimal, IdeSeq As Integer,
                                         sCnpj As String, sCodTri As String, sNroCfop As String, sNroNota As String, sDscProd As String, dEntrada As Decimal,
                                         dQtdAnt As Decimal, dQtdEmb As Decimal, dQtdEst As Decimal, dQtdPed As Decimal,
                                         dVlrMVA As Decimal, dVlrPmu As Decimal, sCodUni As String, sCodSit As String, sFlgOpe As String, sDtMov As String) As String

        Try


            ' ISNULL treats a missing quantity as zero, so a NULL stock plus 5 gives 5 rather than
            ' NULL. VALOR_PMU is replaced by dVlrPmu, not recalculated here. If no
            ' TB_PRODUTO_ESTOQUE row exists for the product and store, this update changes nothing
            ' and creates nothing, while the insert that follows still runs.
            InsertEstoque = " UPDATE " & vbCrLf & _
                " TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                " QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) + " & dEntrada.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
                " VALOR_PMU = " & dVlrPmu.ToString.Replace(",", ".") & " " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' " & vbCrLf

            ' The column list and the VALUES list are matched by position, so any column added or
            ' removed needs its value added or removed at the same place. FLG_MOVIMENTACAO is
            ' always written as 'R', the value that UpDateEstoque, DeletaItemNota, ItensNota and
            ' ProdutoNota filter on, so lines written here are the ones those queries find. IdeSeq
            ' is concatenated as a bare integer, and DTA_ULT_ALTERACAO takes the server clock.
            InsertEstoque &= " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf & _
                " NRO_CGCPF, " & vbCrLf & _
                " NRO_MOVIMENTACAO, " & vbCrLf & _
                " NRO_CFOP, " & vbCrLf & _
                " COD_PRODUTO, " & vbCrLf & _
                " QTD_PEDIDO, " & vbCrLf & _
                " VLR_ITEM, " & vbCrLf & _
                " VLR_DESC_TOTAL, " & vbCrLf & _
                " VLR_BASE, " & vbCrLf & _
                " VLR_SUBSTITUICAO, " & vbCrLf & _
                " VLR_IPI, " & vbCrLf & _
                " PER_TRIBUTACAO, " & vbCrLf & _
                " COD_TRIBUTACAO, " & vbCrLf & _
                " DSC_PRODUTO, " & vbCrLf & _
                " COD_UNIDADE, " & vbCrLf & _
                " COD_SITUACAO, " & vbCrLf & _
                " VLR_LIQUIDO, " & vbCrLf & _
                " VLR_ICMS, " & vbCrLf & _
                " VLR_MVA, " & vbCrLf & _
                " COD_LOJA, " & vbCrLf & _
                " DTA_MOVIMENTACAO, " & vbCrLf & _
                " FLG_MOVIMENTACAO, " & vbCrLf & _
                " IDE_SEQFIS, " & vbCrLf & _
                " QTD_ESTOQUE, " & vbCrLf & _
                " QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                " FLG_OPERACAO, " & vbCrLf & _
                " VLR_PMU, " & vbCrLf & _
                " QTD_EMBALAGEM, " & vbCrLf & _
                " DTA_ULT_ALTERACAO) " & vbCrLf & _
                " VALUES ( " & vbCrLf & _
                " @NROCNPJ, " & vbCrLf & _
                " @NRONOTA, " & vbCrLf & _
                " '" & SqlTexto(sNroCfop) & "', " & vbCrLf & _
                " '" & SqlTexto(sCodProd) & "', " & vbCrLf & _
                " " & dQtdPed.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dVlrItem.ToString.Replace(",", ".") & "," & vbCrLf & _
                " " & dPerDsc.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dVlrBase.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dVlrSubs.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dVlrIpi.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dPerTri.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " '" & SqlTexto(sCodTri) & "', " & vbCrLf & _
                " '" & SqlTexto(sDscProd) & "', " & vbCrLf & _
                " '" & SqlTexto(sCodUni) & "', " & vbCrLf & _
                " '" & SqlTexto(sCodSit) & "', " & vbCrLf & _
                " " & dVlrLiq.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dVlrICMS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dVlrMVA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " @CODLOJA, " & vbCrLf & _
                " @DTAHRANOTA, " & vbCrLf & _
                " 'R', " & vbCrLf & _
                " " & IdeSeq & ", " & vbCrLf & _
                " " & dQtdEst.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dQtdAnt.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " '" & SqlTexto(sFlgOpe) & "', " & vbCrLf & _
                " " & dVlrPmu.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " " & dQtdEmb.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " GETDATE()) " & vbCrLf

        Catch ex As Exception
            ' Any exception yields the empty string instead of a partial batch.
            InsertEstoque = String.Empty
        End Try


    End Function

    Public Shared Function UpDateEstoque(sCodProd As String, dPerDsc As Decimal, dPerTri As Decimal, dVlrBase As Decimal, dVlrICMS As Decimal, dVlrIpi As Decimal,
                                         dVlrItem As Decimal, dVlrLiq As Decimal, dVlrSubs As Decimal, IdeSeq As Integer,
                                         sCodTri As String, sNroCfop As String, sNroNota As String, sDtNroNota As String, Optional dQtdPed As Decimal = 0, Optional dDif As Decimal = 0,
                                         Optional sflgOpe As String = "", Optional dVlrPmu As Decimal = 0) As String
        Try
            ' With no quantity difference only the fiscal and value columns are rewritten, and
            ' QTD_PEDIDO is left as it is. The text deliberately ends with a comma after
            ' NRO_CGCPF, because the tail starts with DTA_ULT_ALTERACAO and the WHERE clause.
            If dDif = 0 Then
                UpDateEstoque = " UPDATE" & vbCrLf & _
                 " TB_ITENS_MOVIMENTACAO SET" & vbCrLf & _
                 " VLR_DESC_TOTAL=" & dPerDsc.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_LIQUIDO=" & dVlrLiq.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " COD_TRIBUTACAO='" & SqlTexto(sCodTri) & "'," & vbCrLf & _
                 " PER_TRIBUTACAO=" & dPerTri.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_ICMS=" & dVlrICMS.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_IPI=" & dVlrIpi.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_ITEM=" & dVlrItem.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_BASE=" & dVlrBase.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " NRO_CFOP='" & SqlTexto(sNroCfop) & "'," & vbCrLf & _
                 " VLR_SUBSTITUICAO=" & dVlrSubs.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " NRO_MOVIMENTACAO=@NRONOTA," & vbCrLf & _
                 " DTA_MOVIMENTACAO=@DTAHRANOTA," & vbCrLf & _
                 " NRO_CGCPF=@NROCNPJ," & vbCrLf
            Else
                ' A nonzero dDif first moves TB_PRODUTO_ESTOQUE: with stock 20 and dDif 3, flag
                ' "E" leaves 23 and any other flag leaves 17. ISNULL treats a NULL stock as zero
                ' before the change.
                If sflgOpe = "E" Then
                    UpDateEstoque = " UPDATE " & vbCrLf & _
                        " TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        " QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) + " & dDif.ToString.Replace(",", ".") & ", " & vbCrLf & _
                        " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
                        " VALOR_PMU = " & dVlrPmu.ToString.Replace(",", ".") & " " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                        " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' " & vbCrLf
                Else
                    ' VALOR_PMU is overwritten with dVlrPmu on both branches; because that
                    ' argument is optional with a default of 0, a caller that omits it writes 0
                    ' into the stock row.
                    UpDateEstoque = " UPDATE " & vbCrLf & _
                       " TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       " QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) - " & dDif.ToString.Replace(",", ".") & ", " & vbCrLf & _
                       " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
                       " VALOR_PMU = " & dVlrPmu.ToString.Replace(",", ".") & " " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                       " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' " & vbCrLf

                End If


                ' This second statement repeats the field list of the zero-difference branch and
                ' also writes QTD_PEDIDO. Like that branch it ends with a comma, here without a
                ' line break, which is why the tail begins with a space.
                UpDateEstoque &= " UPDATE" & vbCrLf & _
                    " TB_ITENS_MOVIMENTACAO SET" & vbCrLf & _
                    " VLR_DESC_TOTAL=" & dPerDsc.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " VLR_LIQUIDO=" & dVlrLiq.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " COD_TRIBUTACAO='" & SqlTexto(sCodTri) & "'," & vbCrLf & _
                    " PER_TRIBUTACAO=" & dPerTri.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " VLR_ICMS=" & dVlrICMS.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " VLR_IPI=" & dVlrIpi.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " VLR_ITEM=" & dVlrItem.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " VLR_BASE=" & dVlrBase.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " NRO_CFOP='" & SqlTexto(sNroCfop) & "'," & vbCrLf & _
                    " VLR_SUBSTITUICAO=" & dVlrSubs.ToString.Replace(",", ".") & "," & vbCrLf & _
                    " NRO_MOVIMENTACAO=@NRONOTA," & vbCrLf & _
                    " DTA_MOVIMENTACAO=@DTAHRANOTA," & vbCrLf & _
                    " NRO_CGCPF=@NROCNPJ," & vbCrLf & _
                    " QTD_PEDIDO=" & dQtdPed.ToString.Replace(",", ".") & ","
            End If


            ' The tail closes whichever UPDATE on TB_ITENS_MOVIMENTACAO was built last. The row is
            ' found by the sNroNota literal while the SET writes @NRONOTA, so the note number of a
            ' line can be changed: the literal identifies the current row and the parameter
            ' carries the new value. IDE_SEQFIS is compared with a quoted value, for example '3'.
            ' In the stock branch, the first UPDATE keeps its own WHERE and is not affected by
            ' this one.
            UpDateEstoque &= " DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                " WHERE " & _
                " NRO_MOVIMENTACAO='" & SqlTexto(sNroNota) & "' AND" & vbCrLf & _
                " FLG_MOVIMENTACAO='R' AND" & vbCrLf & _
                " IDE_SEQFIS='" & IdeSeq & "' AND" & vbCrLf & _
                " COD_PRODUTO='" & SqlTexto(sCodProd) & "' AND" & vbCrLf & _
                " COD_LOJA=@CODLOJA" & vbCrLf

        Catch ex As Exception
            ' Any exception gives back the empty string.
            UpDateEstoque = String.Empty
        End Try
    End Function

    Public Shared Function UpdateComisConto(sNroNota As String, sDtNota As String, IdeSeq As Integer, sCodProd As String) As String
        UpdateComisConto = " UPDATE" & vbCrLf & _
            " TB_ITENS_COMISSAO SET" & vbCrLf & _
            " NRO_MOVIMENTACAO=@NRONOTA," & vbCrLf & _
            " DTA_MOVIMENTACAO=@DTAHRANOTA," & vbCrLf & _
            " DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
            " WHERE " & _
            " NRO_MOVIMENTACAO='" & SqlTexto(sNroNota) & "' AND" & vbCrLf & _
            " DTA_MOVIMENTACAO='" & SqlTexto(sDtNota) & "' AND" & vbCrLf & _
            " FLG_MOVIMENTACAO='R' AND" & vbCrLf & _
            " IDE_SEQFIS='" & IdeSeq & "' AND" & vbCrLf & _
            " COD_PRODUTO='" & SqlTexto(sCodProd) & "' AND" & vbCrLf & _
            " COD_LOJA=@CODLOJA" & vbCrLf

        ' The second update has the same keys but sets no DTA_ULT_ALTERACAO column, unlike the
        ' commission update above.
        UpdateComisConto &= " UPDATE" & vbCrLf & _
            " TB_ITENS_CONTROLADO SET" & vbCrLf & _
            " NRO_MOVIMENTACAO=@NRONOTA," & vbCrLf & _
            " DTA_MOVIMENTACAO=@DTAHRANOTA " & vbCrLf & _
            " WHERE " & _
            " NRO_MOVIMENTACAO='" & SqlTexto(sNroNota) & "' AND" & vbCrLf & _
            " DTA_MOVIMENTACAO='" & SqlTexto(sDtNota) & "' AND" & vbCrLf & _
            " FLG_MOVIMENTACAO='R' AND" & vbCrLf & _
            " IDE_SEQFIS='" & IdeSeq & "' AND" & vbCrLf & _
            " COD_PRODUTO='" & SqlTexto(sCodProd) & "' AND" & vbCrLf & _
            " COD_LOJA=@CODLOJA" & vbCrLf

    End Function

    ''' <summary>
    ''' Returns an Object holding a guarded ALTER TABLE that turns checking of the named foreign key
    ''' on TB_ITENS_CONTROLADO on (True) or off (False). The IF EXISTS test on sys.objects makes the
    ''' batch a no-op in databases where that constraint does not exist. CHECK CONSTRAINT without
    ''' WITH CHECK re-enables the key for later writes but does not revalidate rows written while it
    ''' was off.
    ''' </summary>
    Public Shared Function AtivaCheck(bAtiva As Boolean)

        Try

            ' The two branches differ only in CHECK versus NOCHECK; the guard and the constraint
            ' name must stay identical in both.
            If bAtiva Then
                AtivaCheck = " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME  = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK') " & vbCrLf & _
                  " BEGIN " & vbCrLf & _
                  "      ALTER TABLE TB_ITENS_CONTROLADO " & vbCrLf & _
                  "         CHECK CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK " & vbCrLf & _
                  " END " & vbCrLf
            Else
                AtivaCheck = " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME  = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK') " & vbCrLf & _
                  " BEGIN " & vbCrLf & _
                  "      ALTER TABLE TB_ITENS_CONTROLADO " & vbCrLf & _
                  "         NOCHECK CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK " & vbCrLf & _
                  " END " & vbCrLf
            End If
        Catch ex As Exception
            ' Unlike most methods here, a failure is raised again, with the method name on the
            ' first line and the original message after a line break; only the message is carried
            ' over, not the original exception object.
            Throw New Exception("AtivaCheck" & vbCrLf & ex.Message)
        End Try

    End Function

    Public Shared Function DeletaNota(sNroNota As String, sDtaNota As String, sCodLoja As String, sCodRel As String, sCnpj As String) As String
        DeletaNota = " DELETE TB_NOTA " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " NRO_NOTA = '" & SqlTexto(sNroNota) & "' AND " & vbCrLf & _
                     " DTA_HRA_NOTA = '" & SqlTexto(sDtaNota) & "' AND " & vbCrLf & _
                     " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf & _
                     " COD_RELACIONA = '" & SqlTexto(sCodRel) & "' AND " & vbCrLf & _
                     " NRO_CNPJ = '" & SqlTexto(sCnpj) & "' " & vbCrLf
    End Function
    ''' <summary>
    ''' Deletes one 'R' item line identified by note number, note date, store, product and sequence.
    ''' iSeqfis is written unquoted, so a sequence of 2 produces IDE_SEQFIS = 2; the other keys are
    ''' quoted literals passed through SqlTexto.
    ''' </summary>
    Public Shared Function DeletaItemNota(sNroNota As String, sDtaNota As String, sCodLoja As String, sCodProd As String, iSeqfis As Integer) As String
        DeletaItemNota = " DELETE TB_ITENS_MOVIMENTACAO " & vbCrLf & _
                         " WHERE " & vbCrLf & _
                         " FLG_MOVIMENTACAO = 'R' AND " & vbCrLf & _
                         " NRO_MOVIMENTACAO = '" & SqlTexto(sNroNota) & "' AND " & vbCrLf & _
                         " DTA_MOVIMENTACAO = '" & SqlTexto(sDtaNota) & "' AND " & vbCrLf & _
                         " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf & _
                         " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf & _
                         " IDE_SEQFIS = " & iSeqfis & vbCrLf
    End Function

    Public Shared Function Fabricante(bNome As Boolean) As String
        Try
            Fabricante = " SELECT" & vbCrLf & _
                         " COD_FABRICANTE," & vbCrLf & _
                         " DSC_FANTASIA," & _
                         " INSCRICAO_ESTADUAL," & vbCrLf & _
                         " DSC_RAZAO, " & vbCrLf & _
                         " COD_TIPO_FABRICANTE," & vbCrLf & _
                         " FLAG_NOTA," & vbCrLf & _
                         " DSC_NOTA, " & vbCrLf & _
                         " CNPJCPF," & vbCrLf & _
                         " UF " & vbCrLf & _
                         " FROM TB_FABRICANTE " & vbCrLf & _
                         " WHERE" & vbCrLf & _
                         " CNPJCPF=@CNPJCPF" & vbCrLf & _
                         " AND STATUS_FABRICANTE='A'" & vbCrLf

            ' The extra filter starts with AND, which relies on the WHERE already opened above.
            If bNome Then
                Fabricante &= " AND DSC_FANTASIA=@DSCFANTASIA "
            End If

        Catch ex As Exception
            Fabricante = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the 'R' item lines of one note in one store, all keys given as literals. ISNULL turns
    ''' missing packaging and ordered quantities into 0, so readers of the result never get a NULL
    ''' in those two columns.
    ''' </summary>
    Public Shared Function ItensNota(sNroNota As String, sDtaNota As String, sCodLoja As String) As String
        ItensNota = " SELECT " & vbCrLf & _
                    " NRO_MOVIMENTACAO, " & vbCrLf & _
                    " DTA_MOVIMENTACAO, " & vbCrLf & _
                    " COD_PRODUTO, " & vbCrLf & _
                    " COD_LOJA, " & vbCrLf & _
                    " IDE_SEQFIS, " & vbCrLf & _
                    " ISNULL(QTD_EMBALAGEM,0) AS QTD_EMBALAGEM, " & vbCrLf & _
                    " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO " & vbCrLf & _
                    " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " FLG_MOVIMENTACAO = 'R' AND " & vbCrLf & _
                    " NRO_MOVIMENTACAO = '" & SqlTexto(sNroNota) & "' AND " & vbCrLf & _
                    " DTA_MOVIMENTACAO = '" & SqlTexto(sDtaNota) & "' AND " & vbCrLf & _
                    " COD_LOJA = '" & SqlTexto(sCodLoja) & "' "
    End Function

    ''' <summary>
    ''' Lists the lots of one product received on one note number and date. There is no store or
    ''' movement-flag filter, so matching lots from different stores are all returned.
    ''' </summary>
    Public Shared Function Lote(sCodProd As String, sNroNota As String, sDtaNora As String) As String
        Try
            Lote = " SELECT  " & vbCrLf & _
                    " NRO_LOTE,  " & vbCrLf & _
                    " QTA_ENTRADA,  " & vbCrLf & _
                    " DTA_VENCIMENTO  " & vbCrLf & _
                    " FROM TB_LOTE " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf & _
                    " NRO_MOVIMENTACAO = '" & SqlTexto(sNroNota) & "' AND " & vbCrLf & _
                    " DTA_MOVIMENTACAO = '" & SqlTexto(sDtaNora) & "' " & vbCrLf

        Catch ex As Exception
            Lote = String.Empty
        End Try
    End Function
    Public Shared Function NotaProduto() As String
        Try
            NotaProduto = " SELECT " & vbCrLf & _
                " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbCrLf & _
                " TB_PRODUTO_BASICO.DSC_PRODUTO " & vbCrLf & _
                " FROM TB_NOTA " & vbCrLf & _
                " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA AND " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_NOTA.COD_LOJA " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf & _
                " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf & _
                " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbCrLf & _
                " TB_NOTA.NRO_NOTA = @NRONOTA AND " & vbCrLf & _
                " TB_NOTA.IDE_PEDIDO = @IDEPEDIDO " & vbCrLf

        Catch ex As Exception
            NotaProduto = String.Empty
        End Try


    End Function

    Public Shared Function ProdutoNota(sCodFab) As String
        Try
            ' QTD_EMBALAGEM defaults to 1 rather than 0, so multiplying a quantity by it keeps the
            ' quantity when no packaging is stored. The note's own ICMS total is aliased
            ' VLR_ICMS_NOTA to keep it apart from the item's VLR_ICMS. If a product has more than
            ' one alternative code for the same manufacturer and store, the join returns the line
            ' once per code.
            ProdutoNota = "SELECT " & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_PRODUTO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_1,0) AS PER_DESC_1," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_2,0) AS PER_DESC_2," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_3,0) AS PER_DESC_3," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM," & vbCrLf &
             " ISNULL(tB_ITENS_MOVIMENTACAO.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE,0) AS QTD_ESTOQUE," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.NRO_CRM," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_PREMIO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DIA_DURACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DTA_DURACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.IDE_MAQUINA," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) AS VLR_PMU," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_COMPRA,0) AS VLR_COMPRA," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DSC_CLASSIFICACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.NRO_CFOP," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_IPI,0) AS VLR_IPI," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_TRIBUTACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_UNIDADE," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_SITUACAO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ICMS,0) AS VLR_ICMS," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_MVA," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_MVA,0) AS VLR_MVA," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.NRO_CGCPF," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_RECEBIDO,0) AS QTD_RECEBIDO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_ORIGEM," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_CGCPF," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DSC_OPERACAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_PIS," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_PIS," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_COFINS," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_COFINS," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE,0) AS VLR_BASE," & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO," & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DTA_ULT_ALTERACAO," & vbCrLf &
             " ISNULL(TB_NOTA.VLR_OUTROS,0) AS VLR_OUTROS," & vbCrLf &
             " TB_NOTA.DTA_EMISSAO," & vbCrLf &
             " TB_NOTA.IDE_NOTA," & vbCrLf &
             " ISNULL(TB_NOTA.VLR_FRETE,0) AS VLR_FRETE," & vbCrLf &
             " ISNULL(TB_NOTA.VLR_ISENTO,0) AS VLR_ISENTO," & vbCrLf &
             " ISNULL(TB_NOTA.VLR_ICMS,0) AS VLR_ICMS_NOTA," & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE," & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_IPI,0) AS VALOR_IPI," & vbCrLf &
             " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf &
             " ISNULL(TB_MVA.PER_ESTADUAL, 0 ) AS PER_ESTADUAL, " &
             " ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) AS PER_INTER_ESTADUAL, " &
             " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO" & vbCrLf &
             " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
             " LEFT OUTER JOIN TB_NOTA ON" & vbCrLf &
             " TB_NOTA.NRO_NOTA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
             " TB_NOTA.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
             " TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " & vbCrLf &
             " LEFT OUTER JOIN TB_PEDIDO ON" & vbCrLf &
             " TB_PEDIDO.IDE_PEDIDO=TB_NOTA.IDE_PEDIDO" & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON" & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA  " & vbCrLf &
             " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " &
             " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " &
             " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " &
             " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & SqlTexto(sCodFab) & "' " &
             " LEFT OUTER JOIN TB_MVA ON " & vbCrLf &
             " TB_MVA.COD_MVA = TB_ITENS_MOVIMENTACAO.COD_MVA  AND " & vbCrLf &
             " TB_MVA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
             " WHERE" & vbCrLf &
             "TB_NOTA.IDE_PEDIDO=@IDEPEDIDO AND" & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO=@NRONOTA AND" & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO='R' AND" & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_LOJA=@CODLOJA AND " & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS >= 0 " & vbCrLf &
             " ORDER BY IDE_SEQFIS"
        Catch
            ' A bare Catch turns any failure into the empty string.
            ProdutoNota = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a product search for one store that joins basic data, stock, manufacturer, details,
    ''' fiscal operation, MVA and the manufacturer's alternative code, then appends a WHERE chosen
    ''' by bCodAlter, sTipo and sPesquisa. The closing filter on active status and FLAG_CONTROLE 'N'
    ''' starts with AND, so it relies on one of the branches having opened a WHERE.
    ''' </summary>
    Public Shared Function RecProduto(sCodLoja As String, sPesquisa As String, bCodAlter As Boolean, sCodFab As String, Optional sTipo As String = "") As String
        Try
            ' The stock join carries the store in its ON clause, so products without stock in that
            ' store still come through the join with NULL stock columns; the WHERE branches below
            ' then add a store test on TB_PRODUTO_ESTOQUE.COD_LOJA, which removes those rows
            ' again. The fiscal-operation join takes only rows flagged FLG_PRINCIPAL 'S'.
            RecProduto = " SELECT " &
                  " TB_PRODUTO_BASICO.COD_PRODUTO, " &
                  " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " &
                  " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " &
                  " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " &
                  " TB_PRODUTO_BASICO.COD_FABRICANTE, " &
                  " TB_PRODUTO_BASICO.COD_UNIDADE, " &
                  " TB_PRODUTO_BASICO.DSC_PRODUTO, " &
                  " TB_PRODUTO_BASICO.DSC_TECNICO, " &
                  " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " &
                  " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " &
                  " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " &
                  " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " &
                  " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " &
                  " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " &
                  " TB_PRODUTO_BASICO.FLAG_PROPRIO, " &
                  " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " &
                  " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " &
                  " TB_PRODUTO_ESTOQUE.COD_LOJA, " &
                  " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " &
                  " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " &
                  " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " &
                  " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " &
                  " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " &
                  " TB_PRODUTO_ESTOQUE.FLAG_KIT, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " &
                  " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " &
                  " TB_OPERACAO_FISCAL.COD_SITUACAO, " &
                  " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " &
                  " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " &
                  " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " &
                  " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " &
                  " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " &
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " &
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " &
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " &
                  " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " &
                  " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " &
                  " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_IPI,0) AS VALOR_IPI, " &
                  " TB_PRODUTO_ESTOQUE.COD_LOTE, " &
                  " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " &
                  " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " &
                  " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " &
                  " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " &
                  " TB_PRODUTO_ESTOQUE.PER_MARGEM, " &
                  " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " &
                  " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " &
                  " TB_PRODUTO_DETALHE.DSC_DETALHE, " &
                  " TB_PRODUTO_DETALHE.DSC_OBS1, " &
                  " TB_PRODUTO_DETALHE.COD_DETALHE, " &
                  " TB_EMPRESAS.DSC_LOJA, " &
                  " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO, " &
                  " ISNULL(TB_MVA.PER_ESTADUAL, 0 ) AS PER_ESTADUAL, " &
                  " ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) AS PER_INTER_ESTADUAL, " &
                  " TB_FABRICANTE.DSC_FANTASIA " &
                  " FROM TB_PRODUTO_BASICO " &
                  " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " &
                  " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " &
                  " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' " &
                  " LEFT OUTER JOIN TB_FABRICANTE ON " &
                  " TB_FABRICANTE.COD_FABRICANTE=TB_PRODUTO_BASICO.COD_FABRICANTE " &
                  " LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON " &
                  " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " &
                  " LEFT OUTER JOIN TB_PRODUTO_DETALHE ON " &
                  " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " &
                  " LEFT OUTER JOIN TB_EMPRESAS ON " &
                  " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " &
                  " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " &
                  " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " &
                  " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " &
                  " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " &
                  " LEFT OUTER JOIN TB_MVA ON " &
                  " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA  AND " &
                  " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA " &
                  " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " &
                  " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " &
                  " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " &
                  " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & SqlTexto(sCodFab) & "' "
            ' With bCodAlter the search term is matched exactly against the alternative code of
            ' sCodFab, and the store test is added in the same step.
            If bCodAlter Then
                RecProduto &= " WHERE " &
                    " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & SqlTexto(Trim(sPesquisa)) & "' AND" &
                    " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' "
            Else
                ' With no sTipo the term decides the search: an empty term lists every product of
                ' the store; otherwise the term is either a product code or the start of a
                ' description.
                If sTipo = "" Then
                    If sPesquisa <> "" Then
                        ' When objAux.TestNumero returns True for the term, it is compared exactly
                        ' with COD_PRODUTO; otherwise it becomes a prefix pattern, so ab is
                        ' searched as LIKE 'ab%'. Leading and trailing spaces are trimmed first in
                        ' both cases.
                        If objAux.TestNumero(sPesquisa) Then
                            RecProduto &= " WHERE TB_PRODUTO_BASICO.COD_PRODUTO = '" & SqlTexto(Trim(sPesquisa)) & "' "
                        Else
                            RecProduto &= " WHERE DSC_PRODUTO like '" & SqlTexto(Trim(sPesquisa)) & "%' "
                        End If
                        RecProduto &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' "
                    Else
                        RecProduto &= " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "'"
                    End If
                Else
                    ' sTipo is upper-cased, so "c" and "C" both search by exact code and "d" and
                    ' "D" both search by exact description.
                    Select Case sTipo.ToUpper
                        Case "C"
                            RecProduto &= " WHERE " &
                                  " TB_PRODUTO_BASICO.COD_PRODUTO = '" & SqlTexto(Trim(sPesquisa)) & "' "
                        Case "D"
                            RecProduto &= " WHERE " &
                                  " TB_PRODUTO_BASICO.DSC_PRODUTO = '" & SqlTexto(Trim(sPesquisa)) & "' "
                    End Select

                    ' The store test is only added when a WHERE was written; the base query
                    ' contains no WHERE of its own, so the test only finds the one appended by the
                    ' C or D case.
                    If RecProduto.IndexOf("WHERE") >= 0 Then
                        RecProduto &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' "
                    End If

                End If
            End If

            ' The same closing filter and ORDER BY DSC_PRODUTO are appended on every path.
            RecProduto &= " AND STATUS_PRODUTO = 'A' AND " &
              " FLAG_CONTROLE='N' ORDER BY DSC_PRODUTO "

        Catch ex As Exception
            ' Any exception gives back the empty string.
            RecProduto = String.Empty
        End Try


    End Function

    Public Shared Function UpDateNota(sNroNota As String, sCodFab As String, bPedido As Boolean) As String
        Try
            UpDateNota = "UPDATE" & vbCrLf &
               " TB_NOTA SET" & vbCrLf &
               " COD_RELACIONA=@CODRELACIONA," & vbCrLf &
               " NRO_CNPJ=@NROCNPJ," & vbCrLf &
               " DTA_EMISSAO=@DTAEMISSAO," & vbCrLf &
               " DTA_HRA_NOTA=@DTAHRANOTA," & vbCrLf &
               " NRO_NOTA=@NRONOTA," & vbCrLf &
               " NRO_SERIE=@NROSERIE," & vbCrLf &
               " NRO_MODELO=@NROMODELO," & vbCrLf &
               " UF_NOTA=@UFNOTA," & vbCrLf &
               " VLR_BRUTO=@VLRBRUTO," & vbCrLf &
               " VLR_REPASSE=@VLRREPASSE," & vbCrLf &
               " VLR_LIQUIDO=@VLRLIQUIDO," & vbCrLf &
               " VLR_DESCONTO=@VLRDESCONTO," & vbCrLf &
               " VLR_ICMS=@VLRICMS," & vbCrLf &
               " VLR_SUBSTITUICAO=@VLRSUBSTITUICAO," & vbCrLf &
               " VLR_SUBSTITUIDO=@VLRSUBSTITUIDO," & vbCrLf &
               " VLR_OUTROS=@VLROUTROS," & vbCrLf &
               " COD_FRETE=@CODFRETE," & vbCrLf &
               " VLR_FRETE=@VLRFRETE," & vbCrLf &
               " VLR_IPI=@VLRIPI," & vbCrLf &
               " QTA_ITENS=@QTAITENS," & vbCrLf &
               " QTA_PRODUTO=@QTAPRODUTO, " & vbCrLf &
               " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
               " WHERE IDE_PEDIDO=@IDEPEDIDO AND" & vbCrLf &
               " NRO_NOTA='" & SqlTexto(sNroNota) & "' AND" & vbCrLf &
               " IDE_NOTA=@IDENOTA AND" & vbCrLf &
               " COD_RELACIONA='" & SqlTexto(sCodFab) & "' AND" & vbCrLf &
               " COD_LOJA=@CODLOJA" & vbCrLf

            ' With bPedido the order also gets a fresh NRO_PEDIDO: the highest number among the
            ' new supplier's orders in the store plus one, so orders numbered 3 and 8 give 9 and a
            ' supplier with none gives 1. The subquery reads the table before this row changes, so
            ' the order's own current number counts in the maximum, and a NRO_PEDIDO text that
            ' CAST cannot turn into INT makes the statement fail.
            If bPedido Then
                UpDateNota &= "UPDATE" & vbCrLf &
                    " TB_PEDIDO SET" & vbCrLf &
                    " NRO_PEDIDO= " & vbCrLf &
                    "(SELECT(ISNULL(MAX(CAST(NRO_PEDIDO AS INT)),0)+1) AS NRO_PEDIDO FROM TB_PEDIDO" & vbCrLf &
                    " WHERE COD_RELACIONA=@CODRELACIONA AND" & vbCrLf &
                    " COD_LOJA=@CODLOJA)," & vbCrLf &
                    " COD_RELACIONA=@CODRELACIONA," & vbCrLf &
                    " DTA_EMISSAO=@DTAEMISSAO," & vbCrLf &
                    " DTA_ENTREGA=@DTAHRANOTA" & vbCrLf &
                    " WHERE IDE_PEDIDO=@IDEPEDIDO AND" & vbCrLf &
                    " COD_RELACIONA='" & SqlTexto(sCodFab) & "' AND" & vbCrLf &
                    " COD_LOJA=@CODLOJA" & vbCrLf
            Else
                ' Without bPedido only the issue and delivery dates of the order are updated;
                ' number and supplier stay as they are.
                UpDateNota &= "UPDATE" & vbCrLf &
                    " TB_PEDIDO SET" & vbCrLf &
                    " DTA_EMISSAO=@DTAEMISSAO," & vbCrLf &
                    " DTA_ENTREGA=@DTAHRANOTA" & vbCrLf &
                    " WHERE IDE_PEDIDO=@IDEPEDIDO AND" & vbCrLf &
                    " COD_RELACIONA='" & SqlTexto(sCodFab) & "' AND" & vbCrLf &
                    " COD_LOJA=@CODLOJA" & vbCrLf
            End If

        Catch ex As Exception
            ' Any exception gives back the empty string.
            UpDateNota = String.Empty
        End Try


    End Function

    ''' <summary>
    ''' Returns three statements that undo one received line: stock is reduced by the ordered
    ''' quantity, a TB_INFO_ESTOQUE row records the change, and the lots of that product on that
    ''' note are deleted. Store, note number and date are all literals, so the command needs no
    ''' parameters; there is no Try block.
    ''' </summary>
    Public Shared Function VoltaEstoque(sCodProd As String, sCodLoja As String, dQtdPedido As Decimal, sNroMov As String, sDtMov As String) As String
        ' There is no ISNULL here, so a NULL stock stays NULL after the subtraction instead of
        ' becoming negative. A quantity of 2,5 under a comma culture is written as 2.5.
        VoltaEstoque = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
            " QTA_ESTOQUE = QTA_ESTOQUE - " & dQtdPedido.ToString.Replace(",", ".") & vbCrLf & _
            " WHERE " & vbCrLf & _
            " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf & _
            " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbCrLf

        ' The record is written with fixed flags 'R', 'S' and 'A', the user 'ADMIN' and the server
        ' clock as its date, without the existence check that InfoEstoque performs, so each call
        ' adds a new row.
        VoltaEstoque &= " INSERT INTO TB_INFO_ESTOQUE ( " & vbCrLf & _
            " COD_PRODUTO," & vbCrLf & _
            " COD_LOJA," & vbCrLf & _
            " FLG_INFO_ESTOQUE," & vbCrLf & _
            " FLG_MOVIMENTACAO," & vbCrLf & _
            " DTA_INFO_ESTOQUE," & vbCrLf & _
            " QTA_INFO_ESTOQUE," & vbCrLf & _
            " FLG_STATUS," & vbCrLf & _
            " COD_USUARIO ) " & vbCrLf & _
            " VALUES ( " & vbCrLf & _
            " '" & SqlTexto(sCodProd) & "'," & vbCrLf & _
            " '" & SqlTexto(sCodLoja) & "'," & vbCrLf & _
            " 'R'," & vbCrLf & _
            " 'S'," & vbCrLf & _
            " GETDATE()," & vbCrLf & _
            "" & dQtdPedido.ToString.Replace(",", ".") & "," & vbCrLf & _
            " 'A'," & vbCrLf & _
            " 'ADMIN' ) " & vbCrLf

        ' Lots are matched by note number, date, store and product; lots of other products on the
        ' same note are kept.
        VoltaEstoque &= " DELETE TB_LOTE " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " NRO_MOVIMENTACAO = '" & SqlTexto(sNroMov) & "' AND " & vbCrLf & _
            " DTA_MOVIMENTACAO = '" & SqlTexto(sDtMov) & "' AND " & vbCrLf & _
            " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf & _
            " COD_PRODUTO = '" & SqlTexto(sCodProd) & "'"
    End Function

    ''' <summary>
    ''' Returns the occurrences of one store for one day, supplier and manufacturer, with DATA
    ''' formatted by style 103. There is no Try block, so a sDtaOcor shorter than eight characters
    ''' raises ArgumentOutOfRangeException from Substring straight to the caller.
    ''' </summary>
    Public Shared Function Ocorrencia(sCodLoja As String, sCodRel As String, sCodFab As String, sDtaOcor As String) As String
        Ocorrencia = " SELECT " & vbCrLf & _
                    " COD_OCORRENCIA, " & vbCrLf & _
                    " DTA_OCORRENCIA, " & vbCrLf & _
                    " CONVERT(VARCHAR,DTA_OCORRENCIA,103) AS DATA, " & vbCrLf & _
                    " DSC_OCORRENCIA, " & vbCrLf & _
                    " COD_USUARIO " & vbCrLf & _
                    " FROM TB_OCORRENCIA " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " CONVERT(VARCHAR,DTA_OCORRENCIA,112) = '" & SqlTexto(sDtaOcor.Substring(0, 8)) & "' AND " & vbCrLf & _
                    " (COD_RELACIONADO = '" & SqlTexto(sCodRel) & "' AND " & vbCrLf & _
                    "(DSC_OCORRENCIA LIKE '%FABRICANTE: " & SqlTexto(sCodFab) & "  PRODUTO%' or " & vbCrLf & _
                    " DSC_OCORRENCIA LIKE '%duplicada%' or " & vbCrLf & _
                    " DSC_OCORRENCIA LIKE '%Unificado%' or " & vbCrLf & _
                    " DSC_OCORRENCIA Like '%Não foi Informado%' ) or " & vbCrLf & _
                    " (DSC_OCORRENCIA LIKE '%duplicada%' AND COD_RELACIONADO = '" & SqlTexto(sCodFab) & "' ) ) AND " & vbCrLf & _
                    " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf & _
                    " COD_TIPO_OCORRENCIA IN ('G','I') " & vbCrLf
    End Function
    ''' <summary>
    ''' Returns an Object holding a delete of the orders listed in sIdePedido and, when bProduto is
    ''' True, of their product lines as well.
    ''' </summary>
    Public Shared Function DeletePedido(sIdePedido As String, bProduto As Boolean)
        Try
            ' sIdePedido is placed inside IN( ) exactly as given, without SqlTexto, so it must
            ' already be a comma-separated list such as 4,9, which yields IN(4,9).
            DeletePedido = "DELETE TB_PEDIDO WHERE IDE_PEDIDO IN(" & sIdePedido & ")" & vbCrLf
            If bProduto Then
                DeletePedido &= "DELETE TB_PEDIDO_PRODUTO WHERE IDE_PEDIDO IN(" & sIdePedido & ")"
            End If
        Catch ex As Exception
            DeletePedido = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one statement that sets QTA_PENDENTE to 0 for every stock row of every store whose
    ''' pending quantity is positive while no order line in status 'G' still asks for that product
    ''' in that store. For example a pending 5 with no such lines becomes 0, while one 'G' line for
    ''' 3 keeps the 5. ISNULL makes a missing sum count as zero, so products with no order lines at
    ''' all are reset too.
    ''' </summary>
    Public Shared Function DeletaPendente() As String
        Try
            DeletaPendente = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                " QTA_PENDENTE = 0 " & vbCrLf &
                " WHERE " & vbCrLf &
                " QTA_PENDENTE > 0  AND " & vbCrLf &
                " ISNULL((SELECT SUM(QTA_PEDIDA) FROM TB_PEDIDO_PRODUTO  " & vbCrLf &
                " 				   WHERE  " & vbCrLf &
                " 				   COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                " 				   COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                " 				   STATUS_PEDIDO_PRODUTO = 'G'),0) =  0" & vbCrLf
        Catch ex As Exception
            DeletaPendente = String.Empty
        End Try
    End Function

    Public Shared Function PedidoManutencao(bExcluido As Boolean) As String
        Try
            ' VLR_NOTA falls back to the order's net value when the note has no value or 0, so a
            ' missing note total with an order total of 150 shows 150. Columns that exist in both
            ' tables are given separate aliases, such as VLR_OUTROS and VLR_OUTROS_NOTA, so
            ' readers can tell order values from note values.
            PedidoManutencao = " SELECT " & vbCrLf & _
               "" & vbCrLf & _
               " ISNULL(TB_PEDIDO.IDE_PEDIDO,0) AS IDE_PEDIDO, " & vbCrLf & _
               " TB_PEDIDO.NRO_PEDIDO, " & vbCrLf & _
               " TB_PEDIDO.COD_RELACIONA,  " & vbCrLf & _
               " TB_PEDIDO.COD_USER,  " & vbCrLf & _
               " TB_PEDIDO.DTA_EMISSAO,  " & vbCrLf & _
               " TB_PEDIDO.DSC_CABECARIO,  " & vbCrLf & _
               " TB_PEDIDO.DTA_ENTREGA,  " & vbCrLf & _
               " TB_PEDIDO.DTA_PRAZO_ENTREGA,  " & vbCrLf & _
               " TB_PEDIDO.FLAG_TAB,  " & vbCrLf & _
               " TB_PEDIDO.STATUS_PEDIDO,  " & vbCrLf & _
               " TB_PEDIDO.PER_DESF, " & vbCrLf & _
               " TB_PEDIDO.PER_DES1, " & vbCrLf & _
               " TB_PEDIDO.PER_DES2, " & vbCrLf & _
               " TB_PEDIDO.PER_DES3, " & vbCrLf & _
               " TB_PEDIDO.COD_LOJA, " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_FRETE,0) AS VLR_FRETE,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_RETIDO,0) AS VLR_RETIDO,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_OUTROS,0) AS VLR_OUTROS,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_BRUTO,0) AS VLR_BRUTO,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_LIQUIDO,0) AS VLR_LIQUIDO,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_IPI,0) AS VLR_IPI,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_REPASSE,0) AS VLR_REPASSE, " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_DESF,0) AS VLR_DESF,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_DES1,0) AS VLR_DES1,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_DES2,0) AS VLR_DES2,  " & vbCrLf & _
               " ISNULL(TB_PEDIDO.VLR_DES3,0) AS VLR_DES3,  " & vbCrLf & _
               " TB_PEDIDO.FLAG_PEDIDO,  " & vbCrLf & _
               " TB_NOTA.NRO_CNPJ,  " & vbCrLf & _
               " TB_NOTA.DTA_HRA_NOTA,  " & vbCrLf & _
               " TB_NOTA.UF_NOTA,  " & vbCrLf & _
               " TB_NOTA.NRO_MODELO, " & vbCrLf & _
               " TB_NOTA.NRO_SERIE,  " & vbCrLf & _
               " TB_NOTA.NRO_SSERIE,  " & vbCrLf & _
               " TB_NOTA.NRO_NOTA,  " & vbCrLf & _
               " TB_NOTA.NRO_CFOP,  " & vbCrLf & _
               " TB_NOTA.COD_FRETE," & vbCrLf & _
               " CASE WHEN ISNULL(TB_NOTA.VLR_NOTA,0) = 0 THEN ISNULL(TB_PEDIDO.VLR_LIQUIDO,0) ELSE ISNULL(TB_NOTA.VLR_NOTA,0) END AS VLR_NOTA, " & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_BASE,0) AS VLR_BASE," & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_ICMS,0) AS VLR_ICMS," & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_ISENTO,0) AS VLR_ISENTO," & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_OUTROS,0) AS VLR_OUTROS_NOTA," & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_DESCONTO,0) AS VLR_DESCONTO," & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO_NOTA," & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA, " & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_REPASSE,0) AS VLR_REPASSE_NOTA, " & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_LIQUIDO,0) AS VLR_LIQUIDO_NOTA, " & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_SUBSTITUIDO,0) AS VLR_SUBSTITUIDO, " & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_BRUTO,0) AS VLR_BRUTO_NOTA," & vbCrLf & _
               " ISNULL(TB_NOTA.VLR_FRETE,0) AS VLR_FRETE_NOTA, " & vbCrLf & _
               " TB_NOTA.FLAG_SITUACAO,  " & vbCrLf & _
               " TB_NOTA.FLAG_RELACIONA,  " & vbCrLf & _
               " TB_NOTA.VLR_BASE_RETIDA,  " & vbCrLf & _
               " TB_NOTA.VLR_SUBSTITUICAO,  " & vbCrLf & _
               " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & vbCrLf & _
               " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf & _
               " TB_FABRICANTE.CNPJCPF, " & vbCrLf & _
               " TB_FABRICANTE.DSC_RAZAO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_ESTOQUE, " & vbCrLf & _
               " (TB_FABRICANTE.DSC_EMAIL) EMAIL_FABRICANTE, " & vbCrLf & _
               " (TB_EMPRESAS.NRO_CNPJ) AS CNPJLOJA, " & vbCrLf & _
               " CONVERT(VARCHAR,TB_EMPRESAS.PWD_EMAIL) PWD_EMAIL, " & vbCrLf & _
               " TB_EMPRESAS.DSC_EMAIL, " & vbCrLf & _
               " TB_EMPRESAS.SMTP_EMAIL, " & vbCrLf & _
               " ISNULL(TB_EMPRESAS.NRO_PORTA,0) NRO_PORTA, " & vbCrLf & _
               " TB_EMPRESAS.DSC_RAZAO_SOCIAL, " & vbCrLf & _
               " TB_EMPRESAS.DSC_FANTASIA AS EMPRESA " & vbCrLf & _
               " FROM TB_PEDIDO " & vbCrLf & _
               " LEFT OUTER JOIN TB_NOTA ON  " & vbCrLf & _
               " TB_NOTA.COD_LOJA = TB_PEDIDO.COD_LOJA AND  " & vbCrLf & _
               " TB_NOTA.IDE_PEDIDO = TB_PEDIDO.IDE_PEDIDO AND " & vbCrLf & _
               " TB_NOTA.FLAG_RELACIONA = TB_PEDIDO.FLAG_RELACIONA AND " & vbCrLf & _
               " TB_NOTA.COD_RELACIONA = TB_PEDIDO.COD_RELACIONA " & vbCrLf & _
               " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
               " TB_FABRICANTE.COD_FABRICANTE = TB_PEDIDO.COD_RELACIONA " & vbCrLf & _
               " LEFT OUTER JOIN TB_ARQUIVO_EMAIL ON " & vbCrLf & _
               " TB_ARQUIVO_EMAIL.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE " & vbCrLf & _
               " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf & _
               " TB_EMPRESAS.COD_LOJA = TB_PEDIDO.COD_LOJA " & vbCrLf & _
               " WHERE " & vbCrLf

            ' The shared bMultiloja flag only decides whether the store filter is written with IN
            ' or with =; both forms use the same single @CODLOJA parameter.
            If Almevik.ProPublicas.bMultiloja Then
                PedidoManutencao &= " TB_PEDIDO.COD_LOJA IN ( @CODLOJA ) AND " & vbCrLf
            Else
                PedidoManutencao &= " TB_PEDIDO.COD_LOJA = @CODLOJA AND " & vbCrLf

            End If

            ' The IN list is left open here so the optional 'E' can be inserted before the closing
            ' parenthesis appended below.
            PedidoManutencao &= " TB_PEDIDO.STATUS_PEDIDO IN ('F', 'G', 'R'"

            If bExcluido Then
                PedidoManutencao &= ", 'E'"
            End If

            ' ISNULL on both flags makes NULL behave like an empty value, so an order with no
            ' matching note still has FLG_OPERACAO counted as empty and is kept.
            PedidoManutencao &= ") AND " & _
               " ISNULL(TB_PEDIDO.FLAG_RELACIONA,'') = 'F' AND " & _
               " ISNULL(TB_NOTA.FLAG_OPERACAO,'') = '' "

        Catch ex As Exception
            PedidoManutencao = String.Empty
        End Try
    End Function


    Public Shared Function PedidoProdManutencao() As String
        Try
            ' Values that only exist for received lines are returned as constant 0 so the shape
            ' matches ItensManutencao. The alternative code is a TOP 1 subquery, which gives one
            ' value per line instead of repeating the line for each code. The last purchase is
            ' pinned by three TOP 1 subqueries with the same filter and ordering (newest date,
            ' then highest sequence), which together select one item line; if its note is not a
            ' FLAG_RELACIONA 'F' header, the note columns are NULL but the item values still come
            ' through.
            PedidoProdManutencao = " SELECT " & _
                        " TB_PEDIDO_PRODUTO.COD_PRODUTO, " & _
                        " TB_PEDIDO_PRODUTO.NRO_LINDT, " & _
                        " TB_PEDIDO_PRODUTO.NRO_CFOP, " & _
                        " ISNULL(TB_PEDIDO_PRODUTO.QTA_ATENDIDA, 0) AS QTA_ATENDIDA, " & _
                        " ISNULL(TB_PEDIDO_PRODUTO.QTA_PEDIDA,0) AS QTA_PEDIDA, " & _
                        " ISNULL(TB_PEDIDO_PRODUTO.QTA_PENDENTE, 0 ) AS QTA_PENDENTE1, " & _
                        " ISNULL(TB_PEDIDO_PRODUTO.VLR_VENDA, 0 ) AS VLR_VENDA, " & _
                        " ISNULL(TB_PEDIDO_PRODUTO.VLR_DESC1, 0 ) AS VLR_DESC1, 0 AS VLR_SUBSTITUICAO, " & vbCrLf & _
                        " 0 AS VLR_OUTROS, " & vbCrLf & _
                        " 0 AS VLR_FRETE, " & vbCrLf & _
                        " 0 AS VLR_IPI, " & vbCrLf & _
                        " 0 AS VLR_FCP, " & vbCrLf & _
                        " 0 AS QTD_ESTOQUE_ANTERIOR, " & _
                        " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & _
                        " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & _
                        " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & _
                        " TB_PRODUTO_BASICO.COD_FABRICANTE, " & _
                        " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
                        " TB_PRODUTO_BASICO.DSC_TECNICO, " & _
                        " TB_PRODUTO_BASICO.DSC_OBSERVACAO, " & _
                        " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, ISNULL(TB_PRODUTO_BASICO.QTA_INFO,0) AS QTA_INFO," & _
                        " TB_UNIDADE_MEDIDA.DSC_UNIDADE_MEDIDA," & vbCrLf & _
                        " ISNULL(TB_PRODUTO_RELACIONA.QTD_DURACAO,0) AS QTD_DURACAO," & vbCrLf & _
                        " TB_GRUPO_PRODUTO.DSC_GRUPO_PRODUTO," & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE, " & vbCrLf & _
                        " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & _
                        " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & _
                        " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & _
                        " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & _
                        " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & _
                        " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & _
                        " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & _
                        " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & _
                        " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & _
                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA,0) AS QTA_DEMANDA_INFORMADA, " & _
                        " TB_FABRICANTE.DSC_FANTASIA, " & _
                        " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & _
                        " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & _
                        " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & _
                        " ( SELECT TOP 1 COD_ALTERNATIVO " & _
                        " FROM TB_CODIGO_ALTERNATIVO " & _
                        " WHERE " & _
                        " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = TB_PEDIDO.COD_RELACIONA AND " & _
                        " TB_CODIGO_ALTERNATIVO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & _
                        " TB_CODIGO_ALTERNATIVO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA ) AS COD_ALTERNATIVO, " & _
                        " (F.DSC_FANTASIA) AS DSC_FORNECEDOR, " & _
                        " TB_NOTA.NRO_NOTA, " & _
                        " TB_NOTA.DTA_HRA_NOTA, " & _
                        " TB_EMPRESAS.DSC_FANTASIA AS FANTASIA_EMPRESA, " & _
                        " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM_COMPRA, " & vbCrLf & _
                        " ISNULL(I.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO_COMPRA, " & vbCrLf & _
                        " ISNULL(I.VLR_OUTROS,0) AS VLR_OUTROS_COMPRA, " & vbCrLf & _
                        " ISNULL(I.VLR_FRETE,0) AS VLR_FRETE_COMPRA, " & vbCrLf & _
                        " ISNULL(I.VLR_IPI,0) AS VLR_IPI_COMPRA, " & vbCrLf & _
                        " ISNULL(I.VLR_FCP,0) AS VLR_FCP_COMPRA, " & vbCrLf & _
                        " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO_COMPRA, " & vbCrLf & _
                        " ISNULL(I.VLR_DESC_TOTAL,0) AS VLR_DESC1_COMPRA, " & vbCrLf & _
                        " N.NRO_NOTA As NRO_NOTA_COMPRA, " & vbCrLf & _
                        " N.DTA_HRA_NOTA AS DTA_NOTA_COMPRA, " & vbCrLf & _
                        " FA.DSC_FANTASIA AS DSC_FANTASIA_COMPRA " & vbCrLf & _
                        " FROM TB_PEDIDO_PRODUTO " & _
                        " LEFT OUTER JOIN TB_PEDIDO ON " & _
                        " TB_PEDIDO.IDE_PEDIDO = TB_PEDIDO_PRODUTO.IDE_PEDIDO " & _
                        " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & _
                        " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO " & _
                        " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & _
                        " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA AND " & _
                        " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO " & _
                        " LEFT OUTER JOIN TB_EMPRESAS ON " & _
                        " TB_EMPRESAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & _
                        " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                        " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & _
                        " LEFT OUTER JOIN TB_NOTA ON " & _
                        " TB_NOTA.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA AND " & _
                        " TB_NOTA.IDE_PEDIDO = TB_PEDIDO_PRODUTO.IDE_PEDIDO " & _
                        " LEFT OUTER JOIN TB_FABRICANTE F ON " & _
                        " F.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & _
                        " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & _
                        " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & _
                        " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & _
                        " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & _
                        " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & _
                        " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & _
                        " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
                        " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                        " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                        " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & _
                        " LEFT OUTER JOIN TB_GRUPO_PRODUTO ON " & _
                        " TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO  = TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO " & _
                        " LEFT OUTER JOIN TB_UNIDADE_MEDIDA ON " & _
                        " TB_UNIDADE_MEDIDA.COD_UNIDADE_MEDIDA  =  TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA " & _
                        " LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON " & _
                        " TB_PRODUTO_RELACIONA.COD_PRODUTO  =  TB_PRODUTO_BASICO.COD_PRODUTO " & _
                        " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON " & vbCrLf & _
                        " I.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA And " & vbCrLf & _
                        " I.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO AND " & vbCrLf & _
                        " I.FLG_MOVIMENTACAO = 'R' AND " & vbCrLf & _
                        " I.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO IT (NOLOCK) WHERE COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO And COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA And FLG_MOVIMENTACAO = 'R' ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC ) AND " & vbCrLf & _
                        " I.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO IT (NOLOCK) WHERE COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO And COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA and FLG_MOVIMENTACAO = 'R' ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC ) AND " & vbCrLf & _
                        " I.IDE_SEQFIS = (SELECT TOP 1 IDE_SEQFIS FROM TB_ITENS_MOVIMENTACAO IT (NOLOCK) WHERE COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO And COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA And FLG_MOVIMENTACAO = 'R' ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC ) " & vbCrLf & _
                        " LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON " & vbCrLf & _
                        " N.NRO_NOTA = I.NRO_MOVIMENTACAO AND " & vbCrLf & _
                        " N.DTA_HRA_NOTA = I.DTA_MOVIMENTACAO AND " & vbCrLf & _
                        " N.COD_LOJA = I.COD_LOJA AND " & vbCrLf & _
                        " N.FLAG_RELACIONA = 'F'  " & vbCrLf & _
                        " LEFT OUTER JOIN TB_FABRICANTE FA (NOLOCK) On " & vbCrLf & _
                        " FA.COD_FABRICANTE = N.COD_RELACIONA " & vbCrLf & _
                        " WHERE " & _
                        " TB_PEDIDO_PRODUTO.IDE_PEDIDO = @IDEPEDIDO " & _
                        " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO "

        Catch ex As Exception
            ' Any exception gives back the empty string.
            PedidoProdManutencao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns an INSERT of one order line; every argument, including the quantities and values
    ''' whose names start with d, is a String. Texts are quoted through SqlTexto, while the numeric
    ''' strings are written unquoted after a comma-to-dot replacement, so "1,5" becomes 1.5.
    ''' </summary>
    Public Shared Function InsertPedidoProduto(sCodProduto As String, sDscProduto As String, sNroLindt As String, sIdePedido As String, dQtaAtendida As String,
                                              dQtaEmbalagem As String, dQtaPedida As String, dQtaPendente As String, sStatusPedidoProduto As String,
                                              dVlrDesc1 As String, dVlrDesc2 As String, dVlrDesc3 As String, dVlrVenda As String, sNroPedido As String,
                                              sCodLoja As String, sNroCfop As String) As String

        Try
            ' Because the numeric strings are copied in as they are, an empty one leaves an empty
            ' slot in VALUES and the server rejects the statement, and a value with a thousands
            ' separator such as "1.234,5" becomes 1.234.5, which does not parse either. IDE_PEDIDO
            ' and NRO_PEDIDO are written as quoted text.
            InsertPedidoProduto = " INSERT INTO TB_PEDIDO_PRODUTO (" & vbCrLf &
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
                " '" & SqlTexto(sCodProduto) & "', " & vbCrLf &
                " '" & SqlTexto(sDscProduto) & "', " & vbCrLf &
                " '" & SqlTexto(sNroLindt) & "', " & vbCrLf &
                " '" & SqlTexto(sIdePedido) & "', " & vbCrLf &
                " " & dQtaAtendida.ToString.Replace(",", ".") & ", " & vbCrLf &
                " " & dQtaEmbalagem.ToString.Replace(",", ".") & ", " & vbCrLf &
                " " & dQtaPedida.ToString.Replace(",", ".") & ", " & vbCrLf &
                " " & dQtaPendente.ToString.Replace(",", ".") & ", " & vbCrLf &
                " '" & SqlTexto(sStatusPedidoProduto) & "', " & vbCrLf &
                " " & dVlrDesc1.ToString.Replace(",", ".") & ", " & vbCrLf &
                " " & dVlrDesc2.ToString.Replace(",", ".") & ", " & vbCrLf &
                " " & dVlrDesc3.ToString.Replace(",", ".") & ", " & vbCrLf &
                " " & dVlrVenda.ToString.Replace(",", ".") & ", " & vbCrLf &
                " '" & SqlTexto(sNroPedido) & "', " & vbCrLf &
                " '" & SqlTexto(sCodLoja) & "', " & vbCrLf &
                " '" & SqlTexto(sNroCfop) & "') " & vbCrLf

        Catch ex As Exception
            ' Any exception gives back the empty string.
            InsertPedidoProduto = String.Empty
        End Try

    End Function

    Public Shared Function ItensManutencao() As String
        Try
            ' The previous purchase comes from the newest other 'R' line of the product in the
            ' store: the subqueries skip only the current note number, while the join also
            ' requires a different date, so a previous note dated the same as the current one
            ' gives no match and all _COMPRA columns fall back to 0. The supplier of that note is
            ' fixed by a TOP 1 subquery, which keeps one header when several share number, date
            ' and store. DTA_NOTA_COMPRA is replaced by a fixed placeholder date when nothing is
            ' found, and IDE_SEQFIS >= 0 drops lines with a negative sequence.
            ItensManutencao = " SELECT " & _
           " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf &
           " (TB_ITENS_MOVIMENTACAO.IDE_SEQFIS) AS NRO_LINDT, " & vbCrLf &
           " TB_ITENS_MOVIMENTACAO.NRO_CFOP, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO , 0) AS QTA_ATENDIDA, " & vbCrLf &
           " ISNULL(TB_PEDIDO_PRODUTO.QTA_PEDIDA,0) AS QTA_PEDIDA, " & vbCrLf &
           " ISNULL(TB_PEDIDO_PRODUTO.QTA_PENDENTE , 0) AS QTA_PENDENTE1, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM , 0) AS VLR_VENDA, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL , 0) AS VLR_DESC1," & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_OUTROS,0) AS VLR_OUTROS, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_FCP,0) AS VLR_FCP, " & vbCrLf &
           " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR , 0) AS QTD_ESTOQUE_ANTERIOR," & vbCrLf &
           " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbCrLf &
           " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbCrLf &
           " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbCrLf &
           " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf &
           " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
           " TB_PRODUTO_BASICO.DSC_TECNICO,  " &
           " TB_PRODUTO_BASICO.DSC_OBSERVACAO,  " &
           " ISNULL(TB_PRODUTO_BASICO.QTA_INFO,0) AS QTA_INFO,  " &
           " ISNULL(TB_PRODUTO_RELACIONA.QTD_DURACAO,0) AS QTD_DURACAO," & vbCrLf &
           " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & vbCrLf &
           " TB_GRUPO_PRODUTO.DSC_GRUPO_PRODUTO," & vbCrLf &
           " TB_UNIDADE_MEDIDA.DSC_UNIDADE_MEDIDA, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE, " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & vbCrLf &
           " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf &
           " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf &
           " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA,0) AS QTA_DEMANDA_INFORMADA, " & vbCrLf &
           " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
           " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbCrLf &
           " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbCrLf &
           " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & vbCrLf &
           " ( SELECT TOP 1 COD_ALTERNATIVO " & vbCrLf &
           " FROM TB_CODIGO_ALTERNATIVO (NOLOCK) " & vbCrLf &
           " WHERE" & vbCrLf &
           " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = TB_PEDIDO.COD_RELACIONA AND " & vbCrLf &
           " TB_CODIGO_ALTERNATIVO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbCrLf &
           " TB_CODIGO_ALTERNATIVO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA ) AS COD_ALTERNATIVO, " & vbCrLf &
           " F.DSC_FANTASIA AS DSC_FORNECEDOR, " & vbCrLf &
           " TB_NOTA.NRO_NOTA, " & vbCrLf &
           " TB_NOTA.DTA_HRA_NOTA, " & vbCrLf &
           " TB_EMPRESAS.DSC_FANTASIA AS FANTASIA_EMPRESA, " & vbCrLf &
           " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM_COMPRA, " & vbCrLf &
           " ISNULL(I.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO_COMPRA, " & vbCrLf &
           " ISNULL(I.VLR_OUTROS,0) AS VLR_OUTROS_COMPRA, " & vbCrLf &
           " ISNULL(I.VLR_FRETE,0) AS VLR_FRETE_COMPRA, " & vbCrLf &
           " ISNULL(I.VLR_IPI,0) AS VLR_IPI_COMPRA, " & vbCrLf &
           " ISNULL(I.VLR_FCP,0) AS VLR_FCP_COMPRA, " & vbCrLf &
           " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO_COMPRA, " & vbCrLf &
           " ISNULL(I.VLR_DESC_TOTAL,0) AS VLR_DESC1_COMPRA, " & vbCrLf &
           " N.NRO_NOTA As NRO_NOTA_COMPRA, " & vbCrLf &
           " ISNULL(N.DTA_HRA_NOTA,'19000101') AS DTA_NOTA_COMPRA, " & vbCrLf &
           " FA.DSC_FANTASIA AS DSC_FANTASIA_COMPRA " & vbCrLf &
           " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf &
           " LEFT OUTER JOIN TB_NOTA (NOLOCK) ON " & vbCrLf &
           " TB_NOTA.NRO_NOTA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
           " TB_NOTA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
           " TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " & vbCrLf &
           " LEFT OUTER JOIN TB_PEDIDO (NOLOCK) ON " & vbCrLf &
           " TB_PEDIDO.IDE_PEDIDO = TB_NOTA.IDE_PEDIDO" & vbCrLf &
           " LEFT OUTER JOIN TB_PEDIDO_PRODUTO (NOLOCK) ON " & vbCrLf &
           " TB_PEDIDO_PRODUTO.IDE_PEDIDO = TB_NOTA.IDE_PEDIDO AND " & vbCrLf &
           " TB_PEDIDO_PRODUTO.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
           " TB_PEDIDO_PRODUTO.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf &
           " TB_PEDIDO_PRODUTO.NRO_LINDT = TB_ITENS_MOVIMENTACAO.IDE_SEQFIS " & vbCrLf &
           " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) ON " & _
           " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO" & _
           " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON " & vbCrLf &
           " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA And" & vbCrLf &
           " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO" & vbCrLf &
           " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) ON " & vbCrLf &
           " TB_EMPRESAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf &
           " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON " & vbCrLf &
           " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE" & vbCrLf &
           " LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON " & vbCrLf &
           " F.COD_FABRICANTE = TB_NOTA.COD_RELACIONA" & vbCrLf &
           " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) ON " & vbCrLf &
           " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1" & vbCrLf &
           " LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK) ON " & vbCrLf &
           " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2" & vbCrLf &
           " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON " & vbCrLf &
           " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO" & vbCrLf &
           " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON " & vbCrLf &
           " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
           " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & vbCrLf &
           " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf &
           " LEFT OUTER JOIN TB_GRUPO_PRODUTO (NOLOCK) " & vbCrLf &
           " ON  TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO  = TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO " & vbCrLf &
           " LEFT OUTER JOIN TB_UNIDADE_MEDIDA (NOLOCK) ON  TB_UNIDADE_MEDIDA.COD_UNIDADE_MEDIDA = TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA " & vbCrLf &
           " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbCrLf &
           " TB_PRODUTO_RELACIONA.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
           "LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON " & vbCrLf &
           " I.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA And " & vbCrLf &
           " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf &
           " I.FLG_MOVIMENTACAO = 'R' AND " & vbCrLf &
           " I.NRO_MOVIMENTACAO <> TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
           " I.DTA_MOVIMENTACAO <> TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
           " I.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO IT (NOLOCK) WHERE COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO And COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA And NRO_MOVIMENTACAO <> TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO And FLG_MOVIMENTACAO = 'R' ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC ) AND " & vbCrLf &
           " I.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO IT (NOLOCK) WHERE COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO And COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA And NRO_MOVIMENTACAO <> TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO And FLG_MOVIMENTACAO = 'R' ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC ) AND " & vbCrLf &
           " I.IDE_SEQFIS = (SELECT TOP 1 IDE_SEQFIS FROM TB_ITENS_MOVIMENTACAO IT (NOLOCK) WHERE COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO And COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA And NRO_MOVIMENTACAO <> TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO And FLG_MOVIMENTACAO = 'R' ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC ) " & vbCrLf &
           " LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON " & vbCrLf &
           " N.NRO_NOTA = I.NRO_MOVIMENTACAO AND " & vbCrLf &
           " N.DTA_HRA_NOTA = I.DTA_MOVIMENTACAO AND " & vbCrLf &
           " N.COD_LOJA = I.COD_LOJA AND " & vbCrLf &
           " N.FLAG_RELACIONA = 'F' AND " & vbCrLf &
           " N.COD_RELACIONA = (SELECT TOP 1 COD_RELACIONA FROM TB_NOTA WHERE NRO_NOTA = I.NRO_MOVIMENTACAO AND DTA_HRA_NOTA = I.DTA_MOVIMENTACAO AND COD_LOJA = I.COD_LOJA AND FLAG_RELACIONA = 'F'  ) " & vbCrLf &
           " LEFT OUTER JOIN TB_FABRICANTE FA (NOLOCK) ON " & vbCrLf &
           " FA.COD_FABRICANTE = N.COD_RELACIONA " & vbCrLf &
           " WHERE" & vbCrLf &
           " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO  = @NRONOTA " &
           " AND " &
           " TB_NOTA.IDE_PEDIDO = @IDEPEDIDO AND " & vbCrLf &
           " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS >= 0 " & vbCrLf &
           " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO " & vbCrLf

        Catch ex As Exception
            ' Any exception gives back the empty string.
            ItensManutencao = String.Empty
        End Try
    End Function
    Public Shared Function NextPed() As String
        Try
            NextPed = " SELECT " & _
                  " (ISNULL(MAX(CAST(NRO_PEDIDO as int)),0) + 1 ) as NRO_PEDIDO  " & _
                  " FROM TB_PEDIDO " & _
                  " WHERE " & _
                  " COD_LOJA = @CODLOJA AND " & _
                  " COD_RELACIONA = @CODRELACIONA "

        Catch ex As Exception
            NextPed = String.Empty
        End Try


    End Function
    ''' <summary>
    ''' Builds an active-product search for one store that returns basic, stock, fiscal, line,
    ''' manufacturer and attribute data, ordered by description. Unlike RecProduto, VALOR_IPI comes
    ''' from TB_OPERACAO_FISCAL, and the stock join has no store condition, so the store is enforced
    ''' only by the closing filter.
    ''' </summary>
    Public Shared Function ProdutoManutencao(sCodLoja As String, sPesquisa As String, Optional bAlternativo As Boolean = False) As String
        Try

            ProdutoManutencao = " SELECT " & _
                  " TB_PRODUTO_BASICO.COD_PRODUTO, " & _
                  " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & _
                  " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & _
                  " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & _
                  " TB_PRODUTO_BASICO.COD_FABRICANTE, " & _
                  " TB_PRODUTO_BASICO.COD_UNIDADE, " & _
                  " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
                  " TB_PRODUTO_BASICO.DSC_TECNICO, " & _
                  " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & _
                  " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & _
                  " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & _
                  " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & _
                  " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & _
                  " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & _
                  " TB_PRODUTO_BASICO.FLAG_PROPRIO, " & _
                  " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & _
                  " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & _
                  " TB_PRODUTO_ESTOQUE.COD_LOJA, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & _
                  " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " & _
                  " TB_PRODUTO_ESTOQUE.FLAG_KIT, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " & _
                  " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & _
                  " TB_OPERACAO_FISCAL.COD_SITUACAO, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & _
                  " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & _
                  " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & _
                  " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & _
                  " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VALOR_IPI, " & _
                  " TB_PRODUTO_ESTOQUE.COD_LOTE, " & _
                  " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & _
                  " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & _
                  " TB_PRODUTO_ESTOQUE.PER_MARGEM, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & _
                  " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & _
                  " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & _
                  " TB_FABRICANTE.DSC_FANTASIA, " & _
                  " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & _
                  " TB_ATRIBUTO_2.DSC_ATRIBUTO_2 " & _
                  " FROM TB_PRODUTO_BASICO " & _
                  " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & _
                  " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & _
                  " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & _
                  " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & _
                  " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                  " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & _
                  " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & _
                  " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & _
                  " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & _
                  " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & _
                  " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
                  " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                  " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                  " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA "

            ' A term that objAux.TestNumero accepts is looked up as a code; any other term,
            ' including an empty one, goes to the description branch.
            If sPesquisa <> String.Empty AndAlso objAux.TestNumero(sPesquisa) Then
                ' With bAlternativo the join to TB_CODIGO_ALTERNATIVO is added only here, matched
                ' by product and store but not by manufacturer, so a code used by several
                ' manufacturers returns each product it is assigned to.
                If bAlternativo Then
                    ProdutoManutencao &= " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO" & vbCrLf &
                    " ON  TB_PRODUTO_BASICO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO " & vbCrLf &
                    " AND  TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA " & vbCrLf &
                    " WHERE TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & SqlTexto(Trim(sPesquisa)) & "'"
                Else
                    ProdutoManutencao &= " WHERE " & _
                      " TB_PRODUTO_BASICO.COD_PRODUTO = '" & SqlTexto(Trim(sPesquisa)) & "' "
                End If

            Else
                ' The trimmed term becomes a prefix pattern; an empty term yields LIKE '%', which
                ' matches every product whose description is not NULL.
                ProdutoManutencao &= " WHERE " & _
                      " TB_PRODUTO_BASICO.DSC_PRODUTO LIKE '" & SqlTexto(Trim(sPesquisa)) & "%' "
            End If

            ' This closing filter starts with AND, relying on every branch above having written a
            ' WHERE, and it also limits the result to stock status 'A'.
            ProdutoManutencao &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' " & _
                 " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' " & _
                 " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO"
        Catch ex As Exception
            ' Any exception gives back the empty string.
            ProdutoManutencao = String.Empty
        End Try
    End Function

    Public Shared Function Quinzena() As String
        Try
            ' Sales ('V') sum QTD_PEDIDO, while receipts ('R') sum QTD_PEDIDO times QTD_EMBALAGEM,
            ' so receiving 2 boxes of 12 counts as 24; a receipt line whose packaging is NULL
            ' contributes nothing to its sum. ISNULL returns 0 for a period with no lines.
            Quinzena = "select " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtsegunda and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtprimeira and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'V' and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) primeira_venda, " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtsegunda and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtprimeira and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) primeira_compra, " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtTERCEIRA and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtSEGUNDA and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) segunda_venda, " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtTERCEIRA and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtSEGUNDA and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) segunda_compra, " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtquarta and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtterceira and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) terceira_venda, " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtquarta and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtterceira and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) terceira_compra, " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtqUINTA and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtquarta and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) quarta_venda, " & vbCrLf & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                "         where " & vbCrLf & _
                "				 COD_LOJA = @codloja and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO > @dtqUINTA and  " & vbCrLf & _
                "				 DTA_MOVIMENTACAO <= @dtquarta and " & vbCrLf & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                "				 COD_PRODUTO = @codproduto),0) quarta_compra " & vbCrLf

        Catch ex As Exception
            ' Any exception gives back the empty string.
            Quinzena = String.Empty
        End Try


    End Function

    ''' <summary>
    ''' Sums the ordered quantity per store, supplier and product across the orders listed in
    ''' sIdePedido, which is placed inside IN( ) exactly as given. The stock columns appear in the
    ''' GROUP BY, so each product still yields one row because a product has one stock row per
    ''' store; the description comes through TB_PRODUTO_ESTOQUE, so a product without a stock row
    ''' shows a NULL description.
    ''' </summary>
    Public Shared Function SomaPedido(sIdePedido As String) As String
        Try
            SomaPedido = "SELECT " & vbCrLf & _
                "  TB_PEDIDO_PRODUTO.COD_LOJA," & vbCrLf & _
                "  TB_PEDIDO.COD_RELACIONA, " & vbCrLf & _
                "  TB_PEDIDO_PRODUTO.COD_PRODUTO, " & vbCrLf & _
                "  TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
                "  SUM(ISNULL(TB_PEDIDO_PRODUTO.QTA_PEDIDA,0)) AS QTA_PEDIDA, " & vbCrLf & _
                "  ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf & _
                "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE, " & vbCrLf & _
                "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ,0) AS QTA_EMBALAGEM" & vbCrLf & _
                "  FROM TB_PEDIDO_PRODUTO" & vbCrLf & _
                "  LEFT OUTER JOIN TB_PEDIDO ON " & vbCrLf & _
                "  TB_PEDIDO.IDE_PEDIDO = TB_PEDIDO_PRODUTO.IDE_PEDIDO" & vbCrLf & _
                "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                "  TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO" & vbCrLf & _
                "  AND TB_PRODUTO_ESTOQUE.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA" & vbCrLf & _
                "  LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf & _
                "  TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO" & vbCrLf & _
                "  WHERE TB_PEDIDO_PRODUTO.IDE_PEDIDO IN(" & sIdePedido & ")" & vbCrLf & _
                "	GROUP BY TB_PEDIDO_PRODUTO.COD_LOJA," & vbCrLf & _
                "  TB_PEDIDO.COD_RELACIONA," & vbCrLf & _
                "  TB_PEDIDO_PRODUTO.COD_PRODUTO," & vbCrLf & _
                "  TB_PRODUTO_BASICO.DSC_PRODUTO," & vbCrLf & _
                "  TB_PRODUTO_ESTOQUE.VALOR_COMPRA, " & vbCrLf &
                "  TB_PRODUTO_ESTOQUE.QTA_PENDENTE, " & vbCrLf &
                "  TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM"
        Catch ex As Exception
            ' Any exception gives back the empty string.
            SomaPedido = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns an update of one product's minimum stock and informed demand in one store; both
    ''' decimals go through the comma-to-dot replacement, so 12,5 is written as 12.5, and store and
    ''' product are quoted literals.
    ''' </summary>
    Public Shared Function UpdateMinimo(dMinimo As Decimal, dDemInf As Decimal, sCodLoja As String, sCodProd As String) As String
        Try
            UpdateMinimo = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                " QTA_ESTOQUE_MINIMO = " & dMinimo.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " QTA_DEMANDA_INFORMADA = " & dDemInf.ToString.Replace(",", ".") & vbCrLf & _
                " WHERE " & vbCrLf & _
                " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf & _
                " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' "

        Catch ex As Exception
            ' Any exception gives back the empty string.
            UpdateMinimo = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the newest note that has a line for the product in the store with the given movement
    ''' flag and a sequence above 0, together with that line's values and supplier. Both packaging
    ''' values default to 1, the line's QTD_EMBALAGEM and the stock QTA_EMBALAGEM. There is no Try
    ''' block.
    ''' </summary>
    Public Shared Function UltimaCompra(sCodLoja As String, sCodProd As String, sFlgMov As String) As String
        ' The WHERE tests columns of IM, so notes without a matching line are dropped even though
        ' the join is an outer one. TOP 1 with ORDER BY DTA_HRA_NOTA DESC picks one of the newest
        ' notes; when two notes share that date and time, which one is returned is not fixed. This
        ' query uses IDE_SEQFIS > 0, unlike the >= 0 used elsewhere, so lines with sequence 0 are
        ' excluded.
        UltimaCompra = " SELECT " & vbCrLf & _
            " TOP 1 " & vbCrLf & _
            " TB_NOTA.NRO_NOTA, " & vbCrLf & _
            " TB_NOTA.DTA_HRA_NOTA, " & vbCrLf & _
            " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf & _
            " TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf & _
            " IM.NRO_MOVIMENTACAO ," & vbCrLf & _
            " ISNULL(IM.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf & _
            " ISNULL(IM.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf & _
            " ISNULL(IM.VLR_FCP,0) AS VLR_FCP, " & vbCrLf & _
            " ISNULL(IM.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
            " ISNULL(IM.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf & _
            " ISNULL(IM.VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf & _
            " ISNULL(IM.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbCrLf & _
            " ISNULL(IM.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, " & vbCrLf & _
            " ISNULL(PE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM " & vbCrLf & _
            " FROM TB_NOTA (NOLOCK) " & vbCrLf & _
            " LEFT OUTER JOIN  TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON " & vbCrLf & _
            " IM.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND  " & vbCrLf & _
            " IM.DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA AND " & vbCrLf & _
            " IM.COD_LOJA = TB_NOTA.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf & _
            " PE.COD_PRODUTO = IM.COD_PRODUTO AND" & vbCrLf & _
            " PE.COD_LOJA = IM.COD_LOJA" & vbCrLf & _
            " LEFT OUTER JOIN  TB_FABRICANTE (NOLOCK) ON  " & vbCrLf & _
            " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " IM.COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf & _
            " IM.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf & _
            " IM.FLG_MOVIMENTACAO = '" & SqlTexto(sFlgMov) & "' AND " & vbCrLf & _
            " IM.IDE_SEQFIS > 0 " & vbCrLf & _
            " ORDER BY TB_NOTA.DTA_HRA_NOTA DESC  " & vbCrLf
    End Function

End Class
