' Builds T-SQL command text for orders, stock quantities, company settings, classification,
' configuration and supplier lookups. Each shared function returns the statement as a string and
' keeps no state between calls. Seven of them use named parameters such as @CODLOJA, which the
' caller must add to the command under exactly those names; AtuSenha, Banco, FabFantasia,
' Classificacao and the four-argument AtuPend instead splice caller values into literals, doubling
' every single quote in string values first. The three AtuPend overloads produce the same stock
' adjustment on TB_PRODUTO_ESTOQUE in three forms: with plain parameters, with index-suffixed
' parameters so several products fit in one command, or with inline values. Ten functions wrap the
' building in Try and return String.Empty on any exception, so an empty result means no statement
' was produced.
Imports System.Data.SqlClient
Imports Conexao.Conexao

Partial Public Class StringConexao

    Public Shared Function AtuPedido() As String

        Dim sSQL As String

        Try
            sSQL = " UPDATE TB_PEDIDO SET " & vbCrLf & _
                   " COD_USER = @CODUSER, " & vbCrLf & _
                   " DTA_EMISSAO = @DTAEMISSAO, " & vbCrLf & _
                   " DSC_CABECARIO = @DSCCABECARIO, " & vbCrLf & _
                   " DTA_ENTREGA = @DTAENTREGA, " & vbCrLf & _
                   " FLAG_TAB = @FLAGTAB, " & vbCrLf & _
                   " STATUS_PEDIDO =  @STATUSPEDIDO, " & vbCrLf & _
                   " PER_DESF = @PERDESF, " & vbCrLf & _
                   " PER_DES1 = @PERDES1, " & vbCrLf & _
                   " PER_DES2 = @PERDES2, " & vbCrLf & _
                   " PER_DES3 = @PERDES3, " & vbCrLf & _
                   " VLR_FRETE = @VLRFRETE, " & vbCrLf & _
                   " VLR_RETIDO = @VLRRETIDO, " & vbCrLf & _
                   " VLR_OUTROS = @VLROUTROS, " & vbCrLf & _
                   " VLR_SUBSTITUICAO = @VLRSUBSTITUICAO, " & vbCrLf & _
                   " VLR_BRUTO = @VLRBRUTO, " & vbCrLf & _
                   " VLR_LIQUIDO = @VLRLIQUIDO, " & vbCrLf & _
                   " VLR_IPI = @VLRIPI, " & vbCrLf & _
                   " VLR_REPASSE = @VLRREPASSE, " & vbCrLf & _
                   " VLR_DESF = @VLRDESF, " & vbCrLf & _
                   " VLR_DES1 =  @VLRDES1, " & vbCrLf & _
                   " VLR_DES2 = @VLRDES2, " & vbCrLf & _
                   " VLR_DES3 =  @VLRDES3, " & vbCrLf & _
                   " FLAG_PEDIDO = @FLAGPEDIDO, " & vbCrLf & _
                   " FLAG_RELACIONA = @FLAGRELACIONA " & vbCrLf & _
                   " WHERE  " & vbCrLf & _
                   " COD_LOJA = @CODLOJA  AND " & vbCrLf & _
                   " NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf & _
                   " COD_RELACIONA = @CODRELACIONA AND " & vbCrLf & _
                   " IDE_PEDIDO = @IDEPEDIDO "
        Catch ex As Exception
            ' If building fails, the method returns String.Empty instead of throwing, so callers
            ' must check for an empty result before executing.
            sSQL = String.Empty
        End Try
        Return sSQL

    End Function

    Public Shared Function AtuPend(ByVal bSoma As Boolean) As String


        Dim sSQL As String
        Try

            If bSoma = False Then


                ' Worked example: QTA_PENDENTE 5 with @QTAPEND 3 takes the first branch and leaves
                ' 2. With 3 and 3 the strict > test fails and the ELSE branch writes 0, the same
                ' result subtraction would give. A NULL column counts as 0 through ISNULL and ends
                ' as 0. When no row matches, the subquery yields NULL, neither comparison is true
                ' and nothing is updated.
                sSQL = " IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " & vbCrLf & _
                       "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                       "                     WHERE " & vbCrLf & _
                       "                  COD_LOJA = @CODLOJA AND " & vbCrLf & _
                       "                  COD_PRODUTO = @CODPRODUTO) > @QTAPEND " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       "      QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) - @QTAPEND " & vbCrLf & _
                       "         WHERE " & vbCrLf & _
                       "      COD_PRODUTO = @CODPRODUTO AND " & vbCrLf & _
                       "      COD_LOJA = @CODLOJA " & vbCrLf & _
                       " END " & vbCrLf & _
                       " ELSE IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " & vbCrLf & _
                       "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                       "                     WHERE " & vbCrLf & _
                       "                  COD_LOJA = @CODLOJA AND " & vbCrLf & _
                       "                  COD_PRODUTO = @CODPRODUTO) <= @QTAPEND " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       "      QTA_PENDENTE = 0 " & vbCrLf & _
                       "         WHERE " & vbCrLf & _
                       "      COD_PRODUTO = @CODPRODUTO AND " & vbCrLf & _
                       "      COD_LOJA = @CODLOJA " & vbCrLf & _
                       " END " & vbCrLf

            Else

                ' The increment has no ceiling. ISNULL lets a NULL QTA_PENDENTE start from 0, so
                ' NULL plus 4 stores 4; a NULL @QTAPEND would make the stored sum NULL.
                sSQL = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       " QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) + @QTAPEND " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_PRODUTO = @CODPRODUTO AND " & vbCrLf & _
                       " COD_LOJA = @CODLOJA "

                ' Appended straight after the UPDATE with only a space between them. T-SQL accepts
                ' consecutive statements without a semicolon, so both run in the same batch with
                ' the increment first. Example: QTA_FALTA 10 with @QTAPEND 4 becomes 6, while
                ' QTA_FALTA 2 with @QTAPEND 4 becomes 0.
                sSQL &= " IF (SELECT ISNULL(QTA_FALTA,0) AS QTA_FALTA " & vbCrLf & _
                        "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                        "                     WHERE " & vbCrLf & _
                        "                  COD_LOJA = @CODLOJA AND " & vbCrLf & _
                        "                  COD_PRODUTO = @CODPRODUTO) > @QTAPEND " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        "      QTA_FALTA = ISNULL(QTA_FALTA,0) - @QTAPEND " & vbCrLf & _
                        "         WHERE " & vbCrLf & _
                        "      COD_PRODUTO = @CODPRODUTO AND " & vbCrLf & _
                        "      COD_LOJA = @CODLOJA " & vbCrLf & _
                        " END " & vbCrLf & _
                        " ELSE IF (SELECT ISNULL(QTA_FALTA,0) AS QTA_FALTA " & vbCrLf & _
                        "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                        "                     WHERE " & vbCrLf & _
                        "                  COD_LOJA = @CODLOJA AND " & vbCrLf & _
                        "                  COD_PRODUTO = @CODPRODUTO) <= @QTAPEND " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        "      QTA_FALTA = 0 " & vbCrLf & _
                        "         WHERE " & vbCrLf & _
                        "      COD_PRODUTO = @CODPRODUTO AND " & vbCrLf & _
                        "      COD_LOJA = @CODLOJA " & vbCrLf & _
                        " END " & vbCrLf

            End If
        Catch ex As Exception
            ' Same empty-string fallback as AtuPedido.
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function AtuPend(ByVal bSoma As Boolean, ByVal iCount As Integer) As String

        Dim sSQL As String
        Try

            If bSoma = False Then


                ' Unlike the first overload, these SELECTs carry the NOLOCK hint. The comparison
                ' therefore reads the row without shared locks and can see values that other
                ' transactions have not yet committed; the UPDATEs themselves take normal locks.
                sSQL = " IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " & vbCrLf & _
                       "                  FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf & _
                       "                     WHERE " & vbCrLf & _
                       "                  COD_LOJA = @CODLOJA" & iCount & " AND " & vbCrLf & _
                       "                  COD_PRODUTO = @CODPRODUTO" & iCount & ") > @QTAPEND" & iCount & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       "      QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) - @QTAPEND" & iCount & " " & vbCrLf & _
                       "         WHERE " & vbCrLf & _
                       "      COD_PRODUTO = @CODPRODUTO" & iCount & " AND " & vbCrLf & _
                       "      COD_LOJA = @CODLOJA" & iCount & " " & vbCrLf & _
                       " END " & vbCrLf & _
                       " ELSE IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " & vbCrLf & _
                       "                  FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf & _
                       "                     WHERE " & vbCrLf & _
                       "                  COD_LOJA = @CODLOJA" & iCount & " AND " & vbCrLf & _
                       "                  COD_PRODUTO = @CODPRODUTO" & iCount & ") <= @QTAPEND" & iCount & " " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       "      QTA_PENDENTE = 0 " & vbCrLf & _
                       "         WHERE " & vbCrLf & _
                       "      COD_PRODUTO = @CODPRODUTO" & iCount & " AND " & vbCrLf & _
                       "      COD_LOJA = @CODLOJA" & iCount & " " & vbCrLf & _
                       " END " & vbCrLf

            Else

                ' Every suffixed name is followed by a space or line break, so the next token,
                ' such as AND, is not glued onto the parameter name. The statement ends with a
                ' space so that the IF appended below starts a separate statement.
                sSQL = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       " QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) + @QTAPEND" & iCount & " " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_PRODUTO = @CODPRODUTO" & iCount & " AND " & vbCrLf & _
                       " COD_LOJA = @CODLOJA" & iCount & " "

                ' Same QTA_FALTA reduction as in the first overload, with suffixed names and
                ' NOLOCK reads; it runs after the QTA_PENDENTE increment in the same batch.
                sSQL &= " IF (SELECT ISNULL(QTA_FALTA,0) AS QTA_FALTA " & vbCrLf & _
                        "                  FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf & _
                        "                     WHERE " & vbCrLf & _
                        "                  COD_LOJA = @CODLOJA" & iCount & " AND " & vbCrLf & _
                        "                  COD_PRODUTO = @CODPRODUTO" & iCount & ") > @QTAPEND" & iCount & " " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        "      QTA_FALTA = ISNULL(QTA_FALTA,0) - @QTAPEND" & iCount & " " & vbCrLf & _
                        "         WHERE " & vbCrLf & _
                        "      COD_PRODUTO = @CODPRODUTO" & iCount & " AND " & vbCrLf & _
                        "      COD_LOJA = @CODLOJA" & iCount & " " & vbCrLf & _
                        " END " & vbCrLf & _
                        " ELSE IF (SELECT ISNULL(QTA_FALTA,0) AS QTA_FALTA " & vbCrLf & _
                        "                  FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf & _
                        "                     WHERE " & vbCrLf & _
                        "                  COD_LOJA = @CODLOJA" & iCount & " AND " & vbCrLf & _
                        "                  COD_PRODUTO = @CODPRODUTO" & iCount & ") <= @QTAPEND" & iCount & " " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        "      QTA_FALTA = 0 " & vbCrLf & _
                        "         WHERE " & vbCrLf & _
                        "      COD_PRODUTO = @CODPRODUTO" & iCount & " AND " & vbCrLf & _
                        "      COD_LOJA = @CODLOJA" & iCount & " " & vbCrLf & _
                        " END " & vbCrLf

            End If
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Inline-value version of the same adjustment. String codes are quoted after doubling each
    ''' apostrophe, e.g. a code D'X becomes 'D''X'. dQtaPend is written with Decimal.ToString in the
    ''' current culture and any comma is then replaced with a point, so under a comma-decimal
    ''' culture 1,5 becomes the literal 1.5 that SQL Server reads. Decimal's default format adds no
    ''' group separators, so only the decimal mark is affected.
    ''' </summary>
    Public Shared Function AtuPend(ByVal bSoma As Boolean, ByVal sCodLoja As String, ByVal sCodProd As String, ByVal dQtaPend As Decimal) As String


        Dim sSQL As String
        Try

            If bSoma = False Then


                sSQL = " IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " & vbCrLf & _
                       "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                       "                     WHERE " & vbCrLf & _
                       "                  COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                       "                  COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "') > " & dQtaPend.ToString.Replace(",", ".") & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       "      QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) - " & dQtaPend.ToString.Replace(",", ".") & vbCrLf & _
                       "         WHERE " & vbCrLf & _
                       "      COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
                       "      COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf & _
                       " END " & vbCrLf & _
                       " ELSE IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " & vbCrLf & _
                       "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                       "                     WHERE " & vbCrLf & _
                       "                  COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                       "                  COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "') <= " & dQtaPend.ToString.Replace(",", ".") & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       "      QTA_PENDENTE = 0 " & vbCrLf & _
                       "         WHERE " & vbCrLf & _
                       "      COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
                       "      COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf & _
                       " END " & vbCrLf

            Else

                ' Here the quantity literal and WHERE share one line, e.g. "+ 1.5 WHERE", so the
                ' space before WHERE is what keeps them apart.
                sSQL = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                       " QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) + " & dQtaPend.ToString.Replace(",", ".") & " WHERE " & vbCrLf & _
                       " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
                       " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "

                ' Mirrors the QTA_FALTA reduction of the other overloads, repeating the same
                ' quantity literal in each comparison and subtraction.
                sSQL &= " IF (SELECT ISNULL(QTA_FALTA,0) AS QTA_FALTA " & vbCrLf & _
                        "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                        "                     WHERE " & vbCrLf & _
                        "                  COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                        "                  COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "') > " & dQtaPend.ToString.Replace(",", ".") & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        "      QTA_FALTA = ISNULL(QTA_FALTA,0) - " & dQtaPend.ToString.Replace(",", ".") & vbCrLf & _
                        "         WHERE " & vbCrLf & _
                        "      COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
                        "      COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf & _
                        " END " & vbCrLf & _
                        " ELSE IF (SELECT ISNULL(QTA_FALTA,0) AS QTA_FALTA " & vbCrLf & _
                        "                  FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                        "                     WHERE " & vbCrLf & _
                        "                  COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                        "                  COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "') <= " & dQtaPend.ToString.Replace(",", ".") & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        "      QTA_FALTA = 0 " & vbCrLf & _
                        "         WHERE " & vbCrLf & _
                        "      COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
                        "      COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf & _
                        " END " & vbCrLf

            End If
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Sets QTD_USUARIOS and QTD_DIAS for every TB_EMPRESAS row with the given COD_LOJA. It stamps
    ''' DTA_SENHA and DTA_ULT_ALTERACAO with the server's GETDATE, not the client clock. The
    ''' integers are concatenated without quotes; only the loja code is quoted and escaped. No Try
    ''' surrounds this builder.
    ''' </summary>
    Public Shared Function AtuSenha(ByVal sCodLoja As String, ByVal iQtdUser As Integer, ByVal iQtdDias As Integer) As String

        Dim sSQL As String

        sSQL = " UPDATE TB_EMPRESAS SET " & vbCrLf & _
               " QTD_USUARIOS = " & iQtdUser & ", " & vbCrLf & _
               " QTD_DIAS = " & iQtdDias & ", " & vbCrLf & _
               " DTA_SENHA = GETDATE(), " & vbCrLf & _
               " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'" & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Produces a three-step maintenance batch: find the log file name, shrink the named database,
    ''' then shrink the log file.
    ''' </summary>
    Public Shared Function Banco(ByVal sBanco As String) As String

        Dim sSQL As String

        sSQL = "DECLARE @LOG VARCHAR(MAX)" & vbCrLf

        ' sys.sysfiles lists the files of the database the connection is currently using, which
        ' need not be sBanco. The connection should already be in that database for @LOG to name
        ' its log. The subquery must return at most one row: a second file ending in .LDF makes it
        ' fail, and no match leaves @LOG empty through ISNULL.
        sSQL &= "SELECT @LOG = ISNULL((select NAME from sys.sysfiles WHERE FILENAME LIKE '%.LDF'),'')" & vbCrLf

        ' The second argument of DBCC SHRINKDATABASE is the target percentage of free space to
        ' leave, here 1 percent.
        sSQL &= "DBCC SHRINKDATABASE ('" & Replace(sBanco, "'", "''") & "',1)" & vbCrLf

        ' For DBCC SHRINKFILE the second argument is a target size in megabytes, so the log file
        ' is shrunk toward 1 MB.
        sSQL &= "DBCC SHRINKFILE(@LOG,1)"

        Return sSQL

    End Function

    Public Shared Function CamposFornecedor() As String

        Dim sSQL As String

        Try
            sSQL = " SELECT " & vbCrLf & _
                   " TB_CAMPOS.COD_CAMPO, " & vbCrLf & _
                   " TB_CAMPOS.DSC_CAMPO, " & vbCrLf & _
                   " TB_CAMPOS.DSC_TABELA, " & vbCrLf & _
                   " TB_CAMPOS.DSC_CAMPO_TABELA, " & vbCrLf & _
                   " TB_CAMPOS.FLAG_TIPO, " & vbCrLf & _
                   " TB_CAMPOS.DSC_TABELA_AUXILIAR, " & vbCrLf & _
                   " ISNULL(TB_CAMPOS.IDE_CAMPO,0) AS IDE_CAMPO, " & vbCrLf & _
                   " ISNULL(TB_CAMPOS.QTA_CAMPO,0) AS QTA_CAMPO, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.QTA_REGISTRO, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.DSC_DESCRICAO,  " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.NUM_INICIO, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.NUM_FINAL, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.NUM_TAMANHO, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.FLAG_COMPLETAR, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.FLAG_ALINHAR, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.QTA_CASAS, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.FLAG_DECIMAL, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.FLAG_REGISTRO, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.FLAG_ARQUIVO_LAYOUT, " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.NUM_SEQ " & vbCrLf & _
                   " FROM TB_CAMPOS  " & vbCrLf & _
                   " LEFT OUTER JOIN TB_ARQUIVO_LAYOUT ON " & vbCrLf & _
                   " TB_ARQUIVO_LAYOUT.COD_CAMPO = TB_CAMPOS.COD_CAMPO " & vbCrLf & _
                   " LEFT OUTER JOIN TB_ARQUIVO_FTP ON  " & vbCrLf & _
                   " TB_ARQUIVO_FTP.IDE_ARQUIVO_FTP = TB_ARQUIVO_LAYOUT.COD_ARQUIVO_FTP AND  " & vbCrLf & _
                   " TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP = TB_ARQUIVO_LAYOUT.FLAG_ARQUIVO_LAYOUT " & vbCrLf & _
                   " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
                   " TB_FABRICANTE.COD_FABRICANTE = TB_ARQUIVO_FTP.COD_FABRICANTE " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " TB_ARQUIVO_FTP.COD_FABRICANTE = @CODFABRICANTE AND " & vbCrLf & _
                   " TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP = @FLAGARQUIVOFTP AND " & vbCrLf & _
                   " TB_FABRICANTE.STATUS_FABRICANTE = 'A' " & vbCrLf & _
                   " ORDER BY QTA_REGISTRO, NUM_INICIO "
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL


    End Function

    Public Shared Function Classificacao(ByVal sCodClassificacao As String, ByVal sDscClassificacao As String, ByVal sDtaAlteracao As String, ByVal sCodLoja As String) As String


        Dim sSQL As String
        Try
            sSQL = " SELECT" & vbCrLf & _
                   " COD_CLASSIFICACAO, " & vbCrLf & _
                   " DSC_CLASSIFICACAO, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO, " & vbCrLf & _
                   " @PRINCIPAL " & vbCrLf & _
                   " FROM TB_CLASSIFICACAO "

            If sCodClassificacao <> String.Empty Then

                ' The first filter that applies finds no WHERE yet and opens the clause; later
                ' filters find it and add AND. Example: with only sDscClassificacao = "AB" the
                ' query gets WHERE DSC_CLASSIFICACAO LIKE 'AB%'. Adding sDtaAlteracao then appends
                ' AND DTA_ULT_ALTERACAO >= '...'.
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND COD_CLASSIFICACAO = '" & Replace(sCodClassificacao, "'", "''") & "' "
                Else
                    sSQL &= " WHERE  COD_CLASSIFICACAO = '" & Replace(sCodClassificacao, "'", "''") & "' "
                End If

            End If

            If sDscClassificacao <> String.Empty Then

                If sSQL.IndexOf("WHERE") >= 0 Then
                    ' Prefix match: the value is followed by %. Only apostrophes are escaped, so a
                    ' % or _ inside sDscClassificacao also acts as a LIKE wildcard.
                    sSQL &= " AND DSC_CLASSIFICACAO LIKE '" & Replace(sDscClassificacao, "'", "''") & "%' "
                Else
                    sSQL &= " WHERE  DSC_CLASSIFICACAO LIKE '" & Replace(sDscClassificacao, "'", "''") & "%' "
                End If

            End If

            If sDtaAlteracao <> String.Empty Then

                If sSQL.IndexOf("WHERE") >= 0 Then
                    ' The date is compared as a quoted string, which SQL Server converts to the
                    ' column's type, so sDtaAlteracao must be in a format the server's settings
                    ' accept.
                    sSQL &= " AND DTA_ULT_ALTERACAO >= '" & Replace(sDtaAlteracao, "'", "''") & "' "
                Else
                    sSQL &= " WHERE  DTA_ULT_ALTERACAO >= '" & Replace(sDtaAlteracao, "'", "''") & "' "
                End If

            End If

            sSQL &= " ORDER BY DSC_CLASSIFICACAO "

            ' This replacement runs after all filters because the inserted subquery contains its
            ' own WHERE. Inserted earlier, the IndexOf checks would find that WHERE and the first
            ' filter would start with AND. The PRINCIPAL column is 'S' when some
            ' TB_OPERACAO_FISCAL row for that classification and sCodLoja has FLG_PRINCIPAL 'S',
            ' and 'N' otherwise through ISNULL; TOP 1 keeps the subquery to a single value.
            sSQL = sSQL.Replace("@PRINCIPAL", " ISNULL((SELECT TOP 1 FLG_PRINCIPAL " & vbCrLf & _
                                              " FROM TB_OPERACAO_FISCAL " & vbCrLf & _
                                              " WHERE " & vbCrLf & _
                                              " COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO AND " & vbCrLf & _
                                              " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                                              " FLG_PRINCIPAL = 'S'),'N') AS PRINCIPAL")


        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function ConfiguracaoSecao() As String

        Dim sSQL As String
        Try
            sSQL = " SELECT " & vbCrLf & _
                   " COD_LOJA, " & vbCrLf & _
                   " DSC_SECAO, " & vbCrLf & _
                   " DSC_CHAVE, " & vbCrLf & _
                   " FLG_TIPO, " & vbCrLf & _
                   " COD_USUARIO_SISTEMA, " & vbCrLf & _
                   " DSC_VALOR, " & vbCrLf & _
                   " COD_TERMINAL, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO" & vbCrLf & _
                   " FROM TB_CONFIGURACAO  " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                   " DSC_SECAO = @DSCSECAO AND " & vbCrLf & _
                   " FLG_TIPO = @FLGTIPO AND " & vbCrLf & _
                   " COD_TERMINAL = @CODTERMINAL"
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function Configuracao() As String

        Dim sSQL As String

        Try
            sSQL = " SELECT " & vbCrLf & _
                   " COD_LOJA, " & vbCrLf & _
                   " DSC_SECAO, " & vbCrLf & _
                   " DSC_CHAVE, " & vbCrLf & _
                   " FLG_TIPO, " & vbCrLf & _
                   " COD_USUARIO_SISTEMA, " & vbCrLf & _
                   " DSC_VALOR, " & vbCrLf & _
                   " COD_TERMINAL, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO" & vbCrLf & _
                   " FROM TB_CONFIGURACAO  " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                   " DSC_SECAO = @DSCSECAO AND " & vbCrLf & _
                   " DSC_CHAVE = @DSCCHAVE AND " & vbCrLf & _
                   " FLG_TIPO = @FLGTIPO AND " & vbCrLf & _
                   " COD_TERMINAL = @CODTERMINAL"
        Catch ex As Exception
            sSQL = String.Empty
        End Try


        Return sSQL

    End Function

    ''' <summary>
    ''' Looks up fabricantes by an exact DSC_FANTASIA match, quoting the name after doubling its
    ''' apostrophes; a shared name returns more than one row. The LEFT OUTER JOINs to TB_UF and
    ''' TB_TIPO_FABRICANTE keep a fabricante whose UF or type has no match, returning DSC_UF or
    ''' DSC_TIPO_FABRICANTE as NULL. No Try surrounds this builder.
    ''' </summary>
    Public Shared Function FabFantasia(ByVal sFantasia As String) As String

        Dim sSQL As String

        sSQL = " SELECT " & vbCrLf & _
               " TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf & _
               " TB_FABRICANTE.COD_INTERNO, " & vbCrLf & _
               " TB_FABRICANTE.DSC_BAIRRO, " & vbCrLf & _
               " TB_FABRICANTE.DSC_ESPECIALISTA, " & vbCrLf & _
               " TB_FABRICANTE.DSC_ENDERECO, " & vbCrLf & _
               " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf & _
               " TB_FABRICANTE.DSC_MUNICIPIO, " & vbCrLf & _
               " TB_FABRICANTE.DSC_RAZAO, " & vbCrLf & _
               " TB_FABRICANTE.COD_ORGAO, " & vbCrLf & _
               " TB_FABRICANTE.COD_ORGAOUF, " & vbCrLf & _
               " TB_FABRICANTE.NRO_CEP, " & vbCrLf & _
               " TB_FABRICANTE.CNPJCPF, " & vbCrLf & _
               " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & vbCrLf & _
               " TB_FABRICANTE.DTA_VALIDADE, " & vbCrLf & _
               " TB_FABRICANTE.DDD_FAX, " & vbCrLf & _
               " TB_FABRICANTE.NRO_FAX, " & vbCrLf & _
               " TB_FABRICANTE.DDD_TELEFONE, " & vbCrLf & _
               " TB_FABRICANTE.NRO_TELEFONE, " & vbCrLf & _
               " TB_FABRICANTE.STATUS_FABRICANTE, " & vbCrLf & _
               " TB_FABRICANTE.COD_TIPO_FABRICANTE, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_PRECO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_CADASTRO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_PEDIDO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_NOTA, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_SISTEMA_PRECO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_SISTEMA_PEDIDO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_SISTEMA_NOTA, " & vbCrLf & _
               " TB_FABRICANTE.DSC_PRECO, " & vbCrLf & _
               " TB_FABRICANTE.DSC_PRECO, " & vbCrLf & _
               " TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & vbCrLf & _
               " TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & vbCrLf & _
               " TB_FABRICANTE.DSC_NOTA, " & vbCrLf & _
               " TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & vbCrLf & _
               " TB_FABRICANTE.DDD_CELULAR, " & vbCrLf & _
               " TB_FABRICANTE.NRO_CELULAR," & vbCrLf & _
               " TB_FABRICANTE.NRO_AGENCIA, " & vbCrLf & _
               " TB_FABRICANTE.NRO_CONTA, " & vbCrLf & _
               " TB_FABRICANTE.DSC_EMAIL, " & vbCrLf & _
               " TB_FABRICANTE.DSC_SITE, " & vbCrLf & _
               " TB_FABRICANTE.UF, " & vbCrLf & _
               " TB_FABRICANTE.NRO_BANCO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_CONSIGNADO, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_ESTOQUE, " & vbCrLf & _
               " TB_TIPO_FABRICANTE.DSC_TIPO_FABRICANTE, " & vbCrLf & _
               " TB_FABRICANTE.FLAG_PEDIDO_TXT, " & vbCrLf & _
               " TB_UF.DSC_UF " & vbCrLf & _
               " FROM TB_FABRICANTE " & vbCrLf & _
               " LEFT OUTER JOIN TB_UF ON " & vbCrLf & _
               " TB_UF.UF = TB_FABRICANTE.UF " & vbCrLf & _
               " LEFT OUTER JOIN TB_TIPO_FABRICANTE ON " & vbCrLf & _
               " TB_FABRICANTE.COD_TIPO_FABRICANTE = " & vbCrLf & _
               " TB_TIPO_FABRICANTE.COD_TIPO_FABRICANTE " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " TB_FABRICANTE.DSC_FANTASIA = '" & Replace(sFantasia, "'", "''") & "'"

        Return sSQL

    End Function

    Public Shared Function DeleteCofins() As String
        Dim sSQL As String

        Try
            sSQL = " DELETE TB_COFINS " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_COFINS = @CODCOFINS AND " & vbCrLf & _
                    " FLAG_COFINS = @FLAGCOFINS "
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL

    End Function

    ''' <summary>
    ''' Lists active fabricantes with FLAG_PRECO 'S' and FLAG_SISTEMA_PRECO 'N', together with their
    ''' file transfer and email settings. The WHERE requires TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP to be
    ''' 'P' or 'M', so a fabricante without such a file row drops out despite the LEFT JOIN. The
    ''' email join stays optional and leaves its columns NULL. A fabricante with several matching
    ''' file or email rows appears once per combination, ordered by DSC_FANTASIA.
    ''' </summary>
    Public Shared Function DadosFornecedor() As String


        Dim sSQL As String

        Try
            ' The password columns are converted to VARCHAR(MAX) so they reach the reader as text.
            ' FLG_PASSIVE and FLG_COMUNICACAO fall back to 'N' and 'F' when NULL, so the caller
            ' never sees NULL in those two flags.
            sSQL = " SELECT  " & vbCrLf & _
                   " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf & _
                   " TB_FABRICANTE.FLAG_CADASTRO, " & vbCrLf & _
                   " TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & vbCrLf & _
                   " TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & vbCrLf & _
                   " TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & vbCrLf & _
                   " TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf & _
                   " TB_ARQUIVO_EMAIL.DSC_ARQUIVO_EMAIL, " & vbCrLf & _
                   " TB_ARQUIVO_EMAIL.DSC_DESTINATARIO_EMAIL, " & vbCrLf & _
                   " TB_ARQUIVO_EMAIL.SMTP_ARQUIVO_EMAIL, " & vbCrLf & _
                   " CONVERT(VARCHAR(MAX),TB_ARQUIVO_EMAIL.PWD_ARQUIVO_EMAIL) AS PWD_ARQUIVO_EMAIL, " & vbCrLf & _
                   " TB_ARQUIVO_FTP.IDE_ARQUIVO_FTP, " & vbCrLf & _
                   " TB_ARQUIVO_FTP.DSC_ARQUIVO_FTP, " & vbCrLf & _
                   " CONVERT(VARCHAR(MAX),TB_ARQUIVO_FTP.PWD_ARQUIVO_FTP) AS PWD_ARQUIVO_FTP, " & vbCrLf & _
                   " TB_ARQUIVO_FTP.DSC_ARQUIVO, " & vbCrLf & _
                   " TB_ARQUIVO_FTP.DSC_USUARIO, " & vbCrLf & _
                   " TB_ARQUIVO_FTP.DSC_CAMINHO, " & vbCrLf & _
                   " ISNULL(TB_ARQUIVO_FTP.FLG_PASSIVE,'N') AS FLG_PASSIVE, " & vbCrLf & _
                   " ISNULL(TB_ARQUIVO_FTP.FLG_COMUNICACAO,'F') AS FLG_COMUNICACAO, " & vbCrLf & _
                   " TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP " & vbCrLf & _
                   " FROM TB_FABRICANTE " & vbCrLf & _
                   " LEFT OUTER JOIN TB_ARQUIVO_FTP ON " & vbCrLf & _
                   " TB_ARQUIVO_FTP.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE " & vbCrLf & _
                   " LEFT OUTER JOIN TB_ARQUIVO_EMAIL ON " & vbCrLf & _
                   " TB_ARQUIVO_EMAIL.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE" & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " TB_FABRICANTE.FLAG_PRECO = 'S' AND " & vbCrLf & _
                   " TB_FABRICANTE.FLAG_SISTEMA_PRECO = 'N' AND " & vbCrLf & _
                   " (TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP = 'P' OR TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP = 'M') AND " & vbCrLf & _
                   " STATUS_FABRICANTE = 'A' " & vbCrLf & _
                   " ORDER BY TB_FABRICANTE.DSC_FANTASIA "

        Catch ex As Exception
            ' Empty string on failure, as in the other Try-wrapped builders.
            sSQL = String.Empty
        End Try
        Return sSQL

    End Function
End Class
