' Builds T-SQL command text for terminals, system users, alternative product codes, cash-register
' rows, delivery data and quotes. Every method only returns a string, and the caller runs it. Two
' styles are mixed. Some methods embed caller values as literals, doubling each single quote so
' that O'B becomes 'O''B'. Others leave named parameters such as @CODLOJA or @NROORCAMENTO, which
' the caller must bind before executing. Most methods catch any exception and return an empty
' string, so callers should treat an empty result as a failed build.
Imports Conexao.ConexaoClass
Imports Auxiliares.LogClass

Partial Public Class ComandoClass

    ''' <summary>
    ''' Returns the terminal rows of one store, each joined to its scale, cheque printer, fiscal
    ''' printer, drawer and terminal-type descriptions. When bUnico is True, TOP 1 limits the result
    ''' to the first row by COD_TERMINAL. Example: sLoja "1", sCodTerminal "05" and bUnico False
    ''' yield ... WHERE T.COD_LOJA='1'  AND T.COD_TERMINAL='05' ORDER BY COD_TERMINAL.
    ''' </summary>
    Public Shared Function SelectTerminal(ByVal sCodTerminal As String, ByVal bUnico As Boolean, ByVal sLoja As String) As String
        Dim sSql As String

        Try

            ' TOP 1 must come right after SELECT, so the header is chosen before the column list
            ' is appended.
            If bUnico Then
                sSql = "   SELECT TOP 1 " & vbCrLf
            Else
                sSql = "   SELECT " & vbCrLf
            End If

            ' All joins are LEFT OUTER, so a terminal with no scale, printer or drawer still
            ' appears. Scale columns fall back to 'NENHUMA' or an empty string through ISNULL,
            ' while the printer and drawer descriptions come back as NULL. The scale and printer
            ' joins also match COD_LOJA, but the drawer and terminal-type joins match on the code
            ' alone.
            sSql = sSql & "        T.COD_TERMINAL," & vbCrLf & _
                                "        T.COD_LOJA," & vbCrLf & _
                                "        T.DSC_TERMINAL," & vbCrLf & _
                                "        T.FLG_TIPO_TERMINAL," & _
                                "        T.FLG_IDENTIFICACAO," & _
                                "        T.FLG_REDUCAO," & _
                                "        T.COD_BALANCA," & _
                                "        ISNULL(B.DSC_BALANCA, 'NENHUMA') AS DSC_BALANCA," & _
                                "        ISNULL(B.FLG_PADRAO, '') AS FLG_PADRAO_BALANCA, " & _
                                "        ISNULL(B.DSC_AUXILIAR, '') AS DSC_AUXILIAR_BALANCA, " & _
                                "        T.COD_TIPO_PORTAB," & _
                                "        T.IDE_PORTA_BALANCA," & _
                                "        T.COD_GAVETA, " & _
                                "        G.DSC_GAVETAS," & _
                                "        T.COD_TIPO_PORTAG," & _
                                "        T.IDE_PORTA_GAVETA," & _
                                "        T.COD_IMPRESSORA_CHEQUE," & _
                                "        IC.DSC_IMPRESSORAS_CHEQUE," & _
                                "        T.COD_TIPO_PORTAC, " & _
                                "        T.IDE_PORTA_CHEQUE," & _
                                "        T.COD_IMPRESSORA_FISCAL," & _
                                "        I.DSC_IMPRESSORAS_FISCAL," & _
                                "        I.DSC_AUXILIAR, " & vbCrLf & _
                                "        T.IDE_PORTA," & _
                                "        T.COD_TIPO_PORTA," & _
                                "        T.FLG_ARQUIVO_TEXTO," & _
                                "        T.NRO_SERIE," & _
                                "        T.NRO_MODELO," & _
                                "        ISNULL(T.QTD_VIAS_CUPOM,0) AS QTD_VIAS_CUPOM," & _
                                "        T.DTA_ULT_ALTERACAO,   " & vbCrLf & _
                                "        TB_TIPO_TERMINAL.DSC_TIPO_TERMINAL   " & vbCrLf & _
                                "     FROM TB_TERMINAL  T " & vbCrLf & _
                                "        LEFT OUTER JOIN TB_BALANCA B " & vbCrLf & _
                                "           ON B.COD_BALANCA=T.COD_BALANCA " & vbCrLf & _
                                "           AND B.COD_LOJA=T.COD_LOJA " & vbCrLf & _
                                "        LEFT OUTER JOIN TB_IMPRESSORAS_CHEQUE IC" & vbCrLf & _
                                "           ON IC.COD_IMPRESSORAS_CHEQUE=T.COD_IMPRESSORA_CHEQUE " & vbCrLf & _
                                "           AND IC.COD_LOJA=T.COD_LOJA" & vbCrLf & _
                                "        LEFT OUTER JOIN TB_IMPRESSORAS_FISCAL I" & vbCrLf & _
                                "           ON I.COD_IMPRESSORAS_FISCAL=T.COD_IMPRESSORA_FISCAL " & vbCrLf & _
                                "           AND I.COD_LOJA=T.COD_LOJA" & vbCrLf & _
                                "        LEFT OUTER JOIN TB_GAVETAS G" & vbCrLf & _
                                "           ON G.COD_GAVETAS=T.COD_GAVETA " & vbCrLf & _
                                "        LEFT OUTER JOIN TB_TIPO_TERMINAL" & vbCrLf & _
                                "           ON TB_TIPO_TERMINAL.COD_TIPO_TERMINAL=T.FLG_TIPO_TERMINAL " & vbCrLf & _
                                "     WHERE T.COD_LOJA='" & Replace(sLoja, "'", "''") & "'"

            ' In VB string comparison Nothing equals String.Empty, so both an empty and a Nothing
            ' terminal code skip this filter and list every terminal of the store.
            If sCodTerminal <> String.Empty Then
                sSql = sSql & "  AND T.COD_TERMINAL='" & Replace(sCodTerminal, "'", "''") & "'"
            End If

            ' ORDER BY is appended last, after the optional terminal filter, so the WHERE clause
            ' is complete first; with TOP 1 the ordering decides which terminal is returned.
            sSql = sSql & "        ORDER BY COD_TERMINAL"

        Catch ex As Exception

            ' Any failure while building yields an empty string instead of an exception.
            sSql = String.Empty

        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Lists the code and description of every system user, ordered by description. There is no
    ''' filter and no Try block, so any exception reaches the caller.
    ''' </summary>
    Public Shared Function SelectUsuarios() As String
        Dim sSql As String

        sSql = " SELECT " & _
                            " COD_USUARIO_SISTEMA, " & _
                            " DSC_USUARIO_SISTEMA " & _
                            " FROM TB_USUARIO_SISTEMA " & _
                            " ORDER BY DSC_USUARIO_SISTEMA "
        Return sSql

    End Function

    Public Shared Function SelectVerificaUsuario() As String
        Dim sSql As String

        Try
            ' ISNULL gives defaults the caller can rely on: 0 for PC_CMS and LIM_DESC_DIGITADO,
            ' 'N' for MASTER, and an empty string for NRO_CGCPF, which is returned as
            ' NRO_CGCPF_USUARIO.
            sSql = "  SELECT " & vbCrLf & _
                        "     COD_USUARIO_SISTEMA, " & vbCrLf & _
                        "     DSC_USUARIO_SISTEMA, " & vbCrLf & _
                        "     CD_SENHA, " & vbCrLf & _
                        "     CD_MAT, " & vbCrLf & _
                        "     HR_STAMP, " & vbCrLf & _
                        "     ID_LOGON, " & vbCrLf & _
                        "     ID_TERMCX, " & vbCrLf & _
                        "     DT_TERMCX, " & vbCrLf & _
                        "     ISNULL(PC_CMS,0) AS PC_CMS, " & vbCrLf & _
                        "     ST_REG, " & vbCrLf & _
                        "     COD_GRUPO_COMISSAO, " & vbCrLf & _
                        "     EMAIL, " & vbCrLf & _
                        "     COD_FABRICANTE, " & vbCrLf & _
                        "     COD_CLIENTE, " & vbCrLf & _
                        "     ISNULL(MASTER,'N') AS MASTER, " & vbCrLf & _
                        "     ID_MODULO_LOGADO, " & vbCrLf & _
                        "     COD_LOJA_LOGADO, " & vbCrLf & _
                        "     FLAG_DESCONTO_PRAZO, " & vbCrLf & _
                        "     FLG_CONTROLADOS_SEM_RECEITA, " & vbCrLf & _
                        "     ID_ALTERA_VALORES, " & vbCrLf & _
                        "     ISNULL(LIM_DESC_DIGITADO,0) AS LIM_DESC_DIGITADO, " & vbCrLf & _
                        "     DTA_ULT_ALTERACAO, " & vbCrLf & _
                        "     ISNULL(NRO_CGCPF,'') AS NRO_CGCPF_USUARIO, " & vbCrLf & _
                        "     (SELECT ACESSO_TOTAL FROM TB_ACESSOS _ " & vbCrLf & _
                        "           WHERE  " & vbCrLf & _
                        vbTab & vbTab & vbTab & vbTab & "   COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND  " & vbCrLf & _
                        vbTab & vbTab & vbTab & vbTab & "   COD_LOJA = @CODLOJA AND  " & vbCrLf & _
                        vbTab & vbTab & vbTab & vbTab & "   ID_MODULO = @IDMODULO) AS MODULO " & vbCrLf & _
                        "     FROM TB_USUARIO_SISTEMA " & vbCrLf & _
                        "  WHERE " & vbCrLf & _
                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND " & vbCrLf & _
                        " ST_REG= 'A'" & vbCrLf

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Upserts an alternative code keyed by store, product and sCodFor, which is stored as
    ''' COD_FABRICANTE. It inserts a row when none exists, otherwise it overwrites the status and
    ''' alternative code. Both branches stamp DTA_ULT_ALTERACAO with GETDATE(). There is no Try
    ''' block here, so exceptions propagate.
    ''' </summary>
    Public Shared Function UpdateAlternativo(ByVal sCodLoja As String,
                                         ByVal sCodProd As String,
                                         ByVal sCodAlt As String,
                                         ByVal sCodFor As String,
                                         ByVal sStatus As String) As String

        Dim sSql As String

        ' The IF NOT EXISTS test and the UPDATE WHERE use the same three keys; changing one
        ' without the other would let the insert add duplicates or the update miss the row.
        ' Example: store '1', product '10' and sCodFor '7' with no existing row insert ('10',
        ' sCodAlt, '7', '1', sStatus, current time).
        sSql = "IF NOT EXISTS(SELECT COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_FABRICANTE= '" & Replace(sCodFor, "'", "''") & "')" & vbCrLf &
               "BEGIN" & vbCrLf &
               vbTab & vbTab & "INSERT INTO TB_CODIGO_ALTERNATIVO(" & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PRODUTO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "COD_ALTERNATIVO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "COD_FABRICANTE," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_ALTERNATIVO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES(" & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "'" & Replace(sCodProd, "'", "''") & "'," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "'" & Replace(sCodAlt, "'", "''") & "'," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "'" & Replace(sCodFor, "'", "''") & "'," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "'" & Replace(sCodLoja, "'", "''") & "'," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "'" & Replace(sStatus, "'", "''") & "'," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE())" & vbCrLf &
               "END" & vbCrLf &
               "ELSE" & vbCrLf &
               "BEGIN" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "UPDATE TB_CODIGO_ALTERNATIVO SET" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "STATUS_ALTERNATIVO = '" & Replace(sStatus, "'", "''") & "'," & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "COD_ALTERNATIVO = '" & Replace(sCodAlt, "'", "''") & "'," & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "WHERE" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "COD_FABRICANTE= '" & Replace(sCodFor, "'", "''") & "' " & vbCrLf &
               "END" & vbCrLf

        Return sSql

    End Function


    ''' <summary>
    ''' Sets STS_CAIXA and the change timestamp on the TB_DADOS_CAIXA row of one store where
    ''' COD_USUARIO_SISTEMA equals sCaixa.
    ''' </summary>
    Public Shared Function UpdateCaixaSts(ByVal sCaixa As String,
                                      ByVal sCodloja As String,
                                      ByVal sStsOrc As String) As String
        Dim sSql As String

        Try

            sSql = "   UPDATE TB_DADOS_CAIXA SET STS_CAIXA='" & Replace(sStsOrc, "'", "''") & "'," & vbCrLf & _
                          "         DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                          "      WHERE COD_USUARIO_SISTEMA ='" & Replace(sCaixa, "'", "''") & "'" & vbCrLf & _
                          "         AND COD_LOJA='" & Replace(sCodloja, "'", "''") & "'" & vbCrLf

        Catch ex As Exception

            sSql = String.Empty

        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Produces one of three scripts. When the delivery has a quote number, it builds an
    ''' insert-or-update of TB_ENTREGAS keyed by store, quote date and quote number. Otherwise, when
    ''' the quote has a number, it builds a conditional delete of that quote's delivery row. When
    ''' neither has a number, it returns an empty string. Example: a blank delivery number and quote
    ''' number '55' give a DELETE guarded by EXISTS for quote '55'.
    ''' </summary>
    Public Shared Function UpdateEntregas(ByVal strEntrega As Almevik.ClassEstrutura.TB_ENTREGAS,
                                      ByVal strOrcamento As Almevik.ClassEstrutura.TB_ORCAMENTOS) As String
        Dim sSql As String

        Try

            ' Starting empty makes the case with no quote number on either argument return an
            ' empty string.
            sSql = String.Empty

            'SE TEM CONTEÚDO NO NÚMERO DO ORÇAMENTO
            'ELA JÁ TEM DADOS NA TB_ENTREGAS
            If strEntrega.sNRO_ORCAMENTO IsNot Nothing AndAlso
            strEntrega.sNRO_ORCAMENTO.ToString.Trim <> String.Empty Then

                ' Store and date are held as ready SQL fragments, either a quoted literal or the
                ' bare word NULL, because the same fragment is reused in the EXISTS test, the
                ' INSERT values and the UPDATE WHERE.
                Dim sCodLojaEnt As String
                Dim sDtaOrcEnt As String

                If strEntrega.sCOD_LOJA Is Nothing OrElse strEntrega.sCOD_LOJA = String.Empty Then
                    sCodLojaEnt = "NULL"
                Else
                    sCodLojaEnt = "'" & Replace(strEntrega.sCOD_LOJA, "'", "''") & "'"
                End If

                If strEntrega.sDTA_ORCAMENTO Is Nothing OrElse strEntrega.sDTA_ORCAMENTO = String.Empty Then
                    sDtaOrcEnt = "NULL"
                Else
                    sDtaOrcEnt = "'" & Replace(strEntrega.sDTA_ORCAMENTO, "'", "''") & "'"
                End If
                If strEntrega.sNRO_ORCAMENTO Is Nothing OrElse strEntrega.sNRO_ORCAMENTO = String.Empty Then
                    strEntrega.sNRO_ORCAMENTO = "NULL"
                End If

                ' The delivery's text fields are always wrapped in quotes, so an empty field is
                ' written as an empty string, not NULL; only store and quote date can become NULL.
                ' The UPDATE leaves store, quote number and quote date unchanged because they form
                ' the key.
                sSql = "   IF NOT EXISTS (SELECT NRO_ORCAMENTO FROM TB_ENTREGAS " & vbCrLf & _
                                "     WHERE COD_LOJA=" & sCodLojaEnt & " " & vbCrLf & _
                                "           AND DTA_ORCAMENTO =" & sDtaOrcEnt & vbCrLf & _
                                "           AND NRO_ORCAMENTO ='" & Replace(strEntrega.sNRO_ORCAMENTO, "'", "''") & "')" & vbCrLf & _
                                "  BEGIN" & vbCrLf & _
                                "     INSERT INTO TB_ENTREGAS ( " & vbCrLf & _
                                " DSC_VEICULO, " & vbCrLf & _
                                " DSC_ENDERECO," & vbCrLf & _
                                " NRO_IMOVEL, " & vbCrLf & _
                                " DSC_COMPLEMENTO," & vbCrLf & _
                                " NRO_CEP, " & vbCrLf & _
                                " DSC_BAIRRO, " & vbCrLf & _
                                " NRO_DDD, " & vbCrLf & _
                                " NRO_TELEFONE," & vbCrLf & _
                                " DSC_MUNICIPIO, " & vbCrLf & _
                                " UF," & vbCrLf & _
                                " DSC_REFERENCIA, " & vbCrLf & _
                                " COD_LOJA, " & vbCrLf & _
                                " NRO_ORCAMENTO, " & vbCrLf & _
                                " DTA_ORCAMENTO, " & vbCrLf & _
                                " DTA_ENTREGA)" & vbCrLf & _
                                " VALUES( " & vbCrLf & _
                                "'" & Replace(strEntrega.sDSC_VEICULO, "'", "''") & "', " & vbCrLf & _
                                "'" & Replace(strEntrega.sDSC_ENDERECO, "'", "''") & "'," & vbCrLf & _
                                "'" & Replace(strEntrega.sNRO_IMOVEL, "'", "''") & "', " & vbCrLf & _
                                "'" & Replace(strEntrega.sDSC_COMPLEMENTO, "'", "''") & "'," & vbCrLf & _
                                "'" & Replace(strEntrega.sNRO_CEP, "'", "''") & "', " & vbCrLf & _
                                "'" & Replace(strEntrega.sDSC_BAIRRO, "'", "''") & "', " & vbCrLf & _
                                "'" & Replace(strEntrega.sNRO_DDD, "'", "''") & "', " & vbCrLf & _
                                "'" & Replace(strEntrega.sNRO_TELEFONE, "'", "''") & "'," & vbCrLf & _
                                "'" & Replace(strEntrega.sDSC_MUNICIPIO, "'", "''") & "', " & vbCrLf & _
                                "'" & Replace(strEntrega.sUF, "'", "''") & "'," & vbCrLf & _
                                "'" & Replace(strEntrega.sDSC_REFERENCIA, "'", "''") & "', " & vbCrLf & _
                                sCodLojaEnt & "," & vbCrLf & _
                                "'" & Replace(strEntrega.sNRO_ORCAMENTO, "'", "''") & "', " & vbCrLf & _
                                sDtaOrcEnt & ", " & vbCrLf & _
                                "'" & Replace(strEntrega.sDTA_ENTREGA, "'", "''") & "')" & vbCrLf & _
                                "  END" & vbCrLf & _
                                "  ELSE" & vbCrLf & _
                                "  BEGIN" & vbCrLf & _
                                "        UPDATE TB_ENTREGAS SET" & vbCrLf & _
                                " DSC_VEICULO='" & Replace(strEntrega.sDSC_VEICULO, "'", "''") & "'," & vbCrLf & _
                                " DSC_ENDERECO='" & Replace(strEntrega.sDSC_ENDERECO, "'", "''") & "'," & vbCrLf & _
                                " NRO_IMOVEL='" & Replace(strEntrega.sNRO_IMOVEL, "'", "''") & "'," & vbCrLf & _
                                " DSC_COMPLEMENTO='" & Replace(strEntrega.sDSC_COMPLEMENTO, "'", "''") & "'," & vbCrLf & _
                                " NRO_CEP='" & Replace(strEntrega.sNRO_CEP, "'", "''") & "'," & vbCrLf & _
                                " DSC_BAIRRO='" & Replace(strEntrega.sDSC_BAIRRO, "'", "''") & "'," & vbCrLf & _
                                " NRO_DDD='" & Replace(strEntrega.sNRO_DDD, "'", "''") & "'," & vbCrLf & _
                                " NRO_TELEFONE='" & Replace(strEntrega.sNRO_TELEFONE, "'", "''") & "'," & vbCrLf & _
                                " DSC_MUNICIPIO='" & Replace(strEntrega.sDSC_MUNICIPIO, "'", "''") & "'," & vbCrLf & _
                                " UF='" & Replace(strEntrega.sUF, "'", "''") & "'," & vbCrLf & _
                                " DSC_REFERENCIA='" & Replace(strEntrega.sDSC_REFERENCIA, "'", "''") & "'," & vbCrLf & _
                                " DTA_ENTREGA = '" & Replace(strEntrega.sDTA_ENTREGA, "'", "''") & "' " & vbCrLf & _
                                " WHERE " & vbCrLf & _
                                " COD_LOJA=" & sCodLojaEnt & " AND " & vbCrLf & _
                                " DTA_ORCAMENTO =" & sDtaOrcEnt & " AND " & vbCrLf & _
                                " NRO_ORCAMENTO ='" & Replace(strEntrega.sNRO_ORCAMENTO, "'", "''") & "'" & vbCrLf & _
                                "  END" & vbCrLf

            ElseIf strOrcamento.sNRO_ORCAMENTO IsNot Nothing AndAlso
            strOrcamento.sNRO_ORCAMENTO.ToString.Trim <> String.Empty Then

                ' In this branch the quote's own fields are rewritten into SQL fragments: quoted
                ' with single quotes doubled, or NULL when missing. Here the quote number is also
                ' pre-quoted, unlike the delivery branch, which adds its quotes inside the script
                ' text.
                If strOrcamento.sCOD_LOJA Is Nothing OrElse strOrcamento.sCOD_LOJA = String.Empty Then
                    strOrcamento.sCOD_LOJA = "NULL"
                Else
                    strOrcamento.sCOD_LOJA = "'" & Replace(strOrcamento.sCOD_LOJA, "'", "''") & "'"
                End If

                If strOrcamento.sDTA_ORCAMENTO Is Nothing OrElse strOrcamento.sDTA_ORCAMENTO = String.Empty Then
                    strOrcamento.sDTA_ORCAMENTO = "NULL"
                Else
                    strOrcamento.sDTA_ORCAMENTO = "'" & Replace(strOrcamento.sDTA_ORCAMENTO, "'", "''") & "'"
                End If
                If strOrcamento.sNRO_ORCAMENTO Is Nothing OrElse strOrcamento.sNRO_ORCAMENTO = String.Empty Then
                    strOrcamento.sNRO_ORCAMENTO = "NULL"
                Else
                    strOrcamento.sNRO_ORCAMENTO = "'" & Replace(strOrcamento.sNRO_ORCAMENTO, "'", "''") & "'"
                End If

                ' The DELETE runs only when a matching delivery row exists, and the test and the
                ' delete use the same three-key condition.
                sSql = "   IF  EXISTS (SELECT DSC_VEICULO FROM TB_ENTREGAS " & vbCrLf & _
                                "     WHERE COD_LOJA=" & strOrcamento.sCOD_LOJA & vbCrLf & _
                                "           AND DTA_ORCAMENTO =" & strOrcamento.sDTA_ORCAMENTO & vbCrLf & _
                                "           AND NRO_ORCAMENTO =" & strOrcamento.sNRO_ORCAMENTO & ")" & vbCrLf & _
                                "  BEGIN " & vbCrLf & _
                                "     DELETE TB_ENTREGAS " & vbCrLf & _
                                "     WHERE COD_LOJA=" & strOrcamento.sCOD_LOJA & vbCrLf & _
                                "           AND DTA_ORCAMENTO =" & strOrcamento.sDTA_ORCAMENTO & vbCrLf & _
                                "           AND NRO_ORCAMENTO =" & strOrcamento.sNRO_ORCAMENTO & vbCrLf & _
                                "  END" & vbCrLf

            End If

        Catch ex As Exception

            sSql = String.Empty

        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Records the machine name, and optionally a handle, on the TB_DADOS_CAIXA row of a store and
    ''' user. Example: sHandle "" and sMaq "PC1" give UPDATE TB_DADOS_CAIXA SET DSC_MAQ = 'PC1'
    ''' WHERE COD_LOJA= ...; a non-empty handle adds DSC_HANDLE before DSC_MAQ.
    ''' </summary>
    Public Shared Function UpdateMaq(ByVal sLoja As String,
                                     ByVal sCaixa As String,
                                     ByVal sMaq As String,
                                     ByVal sHandle As String) As String

        Dim sSql As String

        Try

            sSql = " UPDATE TB_DADOS_CAIXA SET " & vbCrLf

            ' The handle clause ends with a comma because DSC_MAQ is always appended after it. An
            ' empty or Nothing handle leaves the stored DSC_HANDLE untouched.
            If sHandle <> String.Empty Then
                sSql = sSql & " DSC_HANDLE = '" & Replace(sHandle, "'", "''") & "', " & vbCrLf
            End If

            sSql = sSql & " DSC_MAQ = '" & Replace(sMaq, "'", "''") &
                                    "' " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " COD_LOJA= '" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf &
                                    " COD_USUARIO_SISTEMA= '" & Replace(sCaixa, "'", "''") & "' "

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    Public Shared Function UpdateOrcamentoDelete() As String

        Dim sSql As String

        Try

            ' Item rows and PBM rows go first and the TB_ORCAMENTOS header last, so no rows keyed
            ' to the quote are left behind once the header is removed.
            sSql = "  DELETE TB_ITENS_ORCAMENTO   WHERE NRO_ORCAMENTO=@NROORCAMENTO " & vbCrLf & _
                                "     And DTA_ORCAMENTO =@DTAORCAMENTO" & vbCrLf & _
                                "     And COD_LOJA=@CODLOJA" & vbCrLf
            sSql = sSql & " DELETE TB_ORCAMENTO_PBM  WHERE " & vbCrLf & _
                                 " NRO_ORCAMENTO=@NROORCAMENTO AND " & vbCrLf & _
                                 " DTA_ORCAMENTO =@DTAORCAMENTO AND " & vbCrLf & _
                                 " COD_LOJA=@CODLOJA " & vbCrLf
            sSql = sSql & "  DELETE TB_ORCAMENTOS   WHERE NRO_ORCAMENTO=@NROORCAMENTO" & vbCrLf & _
                                "     And DTA_ORCAMENTO =@DTAORCAMENTO" & vbCrLf & _
                                "     And COD_LOJA=@CODLOJA" & vbCrLf

        Catch ex As Exception

            sSql = String.Empty

        End Try


        Return sSql

    End Function

    Public Shared Function UpdateOrcamento(sStsOrc As String, ByVal sAtendente As String) As String

        Dim sSql As String

        Try

            ' Trim makes a status of only spaces count as blank. A Nothing status throws on Trim,
            ' and the catch turns that into an empty string.
            If sStsOrc.Trim <> String.Empty Then
                sSql = " UPDATE TB_ORCAMENTOS SET " & vbCrLf &
                                " STS_ORCAMENTO='" & Replace(sStsOrc, "'", "''") & "', " & vbCrLf
            Else
                ' Each fragment ends with a comma because the common tail always follows.
                ' @VLRORCAMENTO, @CODCLIENTE, @CODDEPENDENTE, @PERSERVICO and @VLRSERVICO need
                ' binding only in this mode.
                sSql = " UPDATE TB_ORCAMENTOS SET" & vbCrLf &
                                " VLR_ORCAMENTO=@VLRORCAMENTO," & vbCrLf &
                                " COD_CLIENTE=@CODCLIENTE," & vbCrLf &
                                " COD_DEPENDENTE=@CODDEPENDENTE, " & vbCrLf &
                                " PER_SERVICO = @PERSERVICO, " & vbCrLf &
                                " VLR_SERVICO = @VLRSERVICO, " & vbCrLf
            End If

            ' The attendant is written only when given, so an empty sAtendente keeps the stored
            ' COD_ATENDENTE.
            If sAtendente <> String.Empty Then
                sSql = sSql & " COD_ATENDENTE= '" & Replace(sAtendente, "'", "''") & "', " & vbCrLf
            End If

            ' @NROCOMANDA, @FLGUSO and @CODUSO must be bound in both modes, together with the
            ' three key parameters.
            sSql = sSql & " NRO_COMANDA = @NROCOMANDA, " & vbCrLf &
                                      " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                                      " FLG_USO = @FLGUSO, " & vbCrLf &
                                      " COD_USO = @CODUSO " & vbCrLf &
                                      " WHERE " & vbCrLf &
                                      " NRO_ORCAMENTO=@NROORCAMENTO AND " & vbCrLf &
                                      " DTA_ORCAMENTO =@DTAORCAMENTO AND " & vbCrLf &
                                      " COD_LOJA=@CODLOJA " & vbCrLf

        Catch ex As Exception

            sSql = String.Empty

        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Stamps NRO_GERADO on a set of quotes in one store. sNroOrc and sDtaOrc are inserted as they
    ''' are into IN lists, so the caller must pass comma-separated SQL values already quoted as the
    ''' column types require.
    ''' </summary>
    Public Shared Function UpdateOrcamentoGerado(ByVal sOrcGer As String,
                                             ByVal sDtaOrc As String,
                                             ByVal sNroOrc As String,
                                             ByVal sCodLoja As String) As String

        Dim sSql As String

        Try

            sSql = "  UPDATE TB_ORCAMENTOS SET  " & vbCrLf & _
                                "     NRO_GERADO='" & Replace(sOrcGer, "'", "''") & "'," & vbCrLf & _
                                "     DTA_ULT_ALTERACAO=GETDATE()"
            ' The two IN lists are tested independently. With numbers 10,11 and two dates, every
            ' number-date combination present in the store is updated, not only the intended
            ' pairs.
            sSql = sSql & vbCrLf & _
                          "  WHERE NRO_ORCAMENTO IN (" & sNroOrc & ")" & vbCrLf &
                          "     AND DTA_ORCAMENTO IN (" & sDtaOrc & ")"

            ' Only the store code is quote-escaped and wrapped here.
            sSql = sSql & vbCrLf &
                          "     AND COD_LOJA='" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf

        Catch ex As Exception

            sSql = String.Empty

        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Marks quotes and their items with status 'M' and stamps NRO_GERADO and the timestamp on the
    ''' quotes, using one caller-supplied condition for both tables.
    ''' </summary>
    Public Shared Function UpdateOrcamentoGerado(ByVal sOrcGer As String,
                                             ByVal sCondicao As String) As String

        Dim sSql As String

        Try

            sSql = "  UPDATE TB_ORCAMENTOS SET  " & vbCrLf &
                                "     NRO_GERADO='" & Replace(sOrcGer, "'", "''") & "'," & vbCrLf &
                                "     DTA_ULT_ALTERACAO=GETDATE(), " & vbCrLf &
                                "     STS_ORCAMENTO = 'M' " & vbCrLf

            ' sCondicao is inserted as it is as the WHERE text of both UPDATEs, so it must name
            ' only columns found in both TB_ORCAMENTOS and TB_ITENS_ORCAMENTO. The leading space
            ' of the second statement keeps it apart from the end of the condition.
            sSql = sSql & "  WHERE " & vbCrLf &
                          sCondicao

            ' Items get STS_ITEM_ORCAMENTO 'M' only; their NRO_GERADO and DTA_ULT_ALTERACAO are
            ' not touched.
            sSql = sSql & " UPDATE TB_ITENS_ORCAMENTO SET " & vbCrLf &
                                    " STS_ITEM_ORCAMENTO = 'M' " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    sCondicao

        Catch ex As Exception

            sSql = String.Empty

        End Try

        Return sSql

    End Function


End Class
