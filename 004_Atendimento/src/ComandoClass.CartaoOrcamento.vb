' Builds T-SQL text for card-to-quote handling, point balances, card-operator registration, quote
' cancellation and sale tokens. No function here runs SQL; each returns a string for the caller to
' execute. Most functions pass caller text through EscapaSql and place it between single quotes.
' UpdateComanda instead uses @ parameters that the caller must bind. SelectComandaOrcamento and
' SelectCartaoOrcamento produce the same row shape, so callers can read either result the same
' way. Several builders return an empty string when building fails, so callers should check for
' that before executing.
Imports System.Data.SqlClient
Imports Conexao.Conexao
Imports Almevik


Partial Public Class ComandoClass


    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal. For example,
    ''' O'Neil becomes O''Neil. Nothing becomes an empty string, so callers can concatenate the
    ''' result without a null check.
    ''' </summary>
    Private Shared Function EscapaSql(ByVal sValor As String) As String
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Builds a SELECT that lists cards from TB_CARTAO_ORCAMENTO with the quote attached to each
    ''' one. bAbandono picks which status rule applies. sComanda narrows the list to one card.
    ''' sVendedor narrows it to one attendant's quotes, but only when no card is given. bCheck
    ''' decides how the attendant filter is combined with the requirement that a card holds a quote.
    ''' </summary>
    Public Shared Function SelectComandaOrcamento(ByVal sComanda As String, ByVal bAbandono As Boolean, _
                                                  ByVal sVendedor As String, ByVal bCheck As Boolean) As String
        Try

            ' Every join is a LEFT OUTER JOIN starting from the card table, so a card with no
            ' quote still returns a row with NULL quote columns. UPDLOCK takes update locks on the
            ' card rows read, held for the caller's transaction. Some columns appear twice
            ' (COD_TIPO_DESCONTO, DSC_OBSERVACAO, COD_ENTREGADOR, PER_DESCONTO), so readers must
            ' go by position or the first match. TEMPO joins style 103 (day/month/year) and style
            ' 108 (hour:minute:second) with a space. VLR_ORCAMENTO gets its decimal places from
            ' ProPublicas.iCasasVlr; a value of 3 gives DECIMAL(10, 3). ITENS counts item rows
            ' sharing the quote's number and date. The text ends with WHERE, so a condition must
            ' always follow.
            SelectComandaOrcamento = " SELECT" & vbCrLf & _
                                     " CO.NRO_CARTAO," & vbCrLf & _
                                     " O.NRO_ORCAMENTO, " & vbCrLf & _
                                     " O.DTA_ORCAMENTO, " & vbCrLf & _
                                     " CONVERT(VARCHAR,O.DTA_ORCAMENTO ,103) + ' ' + CONVERT(VARCHAR,O.DTA_ORCAMENTO ,108) AS TEMPO, " & vbCrLf & _
                                     " O.COD_TIPO_DESCONTO," & vbCrLf & _
                                     " O.STS_ORCAMENTO, " & vbCrLf & _
                                     " O.DSC_OBSERVACAO," & vbCrLf & _
                                     " O.COD_ENTREGADOR," & vbCrLf & _
                                     " ISNULL(O.VLR_TROCA,0) AS VLR_TROCA," & vbCrLf & _
                                     " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf & _
                                     " ISNULL(O.PER_SERVICO,0) AS PER_SERVICO," & vbCrLf & _
                                     " ISNULL(O.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf & _
                                     " CONVERT(DECIMAL(10, " & ProPublicas.iCasasVlr & ")," & vbCrLf & _
                                     " ISNULL(O.VLR_ORCAMENTO,0)) AS VLR_ORCAMENTO,  " & vbCrLf & _
                                     " C.COD_CLIENTE, " & vbCrLf & _
                                     " C.NOME_FANTASIA, " & vbCrLf & _
                                     " O.COD_DEPENDENTE AS COD_CONSUMIDOR, " & vbCrLf & _
                                     " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbCrLf & _
                                     " US.DSC_USUARIO_SISTEMA, " & vbCrLf & _
                                     " O.COD_TIPO_DESCONTO, " & vbCrLf & _
                                     " O.DSC_REFERENCIA," & vbCrLf & _
                                     " O.DSC_OBSERVACAO," & vbCrLf & _
                                     " O.DSC_VEICULO," & vbCrLf & _
                                     " O.COD_ENTREGADOR," & vbCrLf & _
                                     " O.COD_PBM," & vbCrLf & _
                                     " O.NRO_AUTORIZACAO," & vbCrLf & _
                                     " O.NRO_CARTAO AS NRO_CARTAO_PBM," & vbCrLf & _
                                     " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO, " & vbCrLf & _
                                     " ISNULL(O.FLG_EXPEDICAO, '') AS FLG_EXPEDICAO, " & vbCrLf & _
                                     " ISNULL(O.FLG_IMPRESSAO, 'N') AS FLG_IMPRESSAO, " & vbCrLf & _
                                     " ISNULL(O.VLR_SERVICO,0) AS VLR_SERVICO, " & vbCrLf & _
                                     " ISNULL(O.FLG_TIPO_SERVICO,'') AS FLG_TIPO_SERVICO, " & vbCrLf & _
                                     " ISNULL(O.COD_TIPO_FRETE,'') AS COD_TIPO_FRETE, " & vbCrLf & _
                                     " ISNULL(TF.DSC_TIPO_FRETE,'') AS DSC_TIPO_FRETE, " & vbCrLf & _
                                     " ISNULL(O.NRO_DIAS_PRAZO,'') AS NRO_DIAS_PRAZO, " & vbCrLf & _
                                     " ISNULL(O.NRO_DIAS_ENTREGA,'') AS NRO_DIAS_ENTREGA, " & vbCrLf & _
                                     " ISNULL((SELECT COUNT(*) FROM TB_ITENS_ORCAMENTO " & _
                                     " WHERE  NRO_ORCAMENTO = O.NRO_ORCAMENTO AND  DTA_ORCAMENTO = O.DTA_ORCAMENTO),0) AS ITENS, " & vbCrLf & _
                                     " OP.FLG_FIDELIDADE, " & vbCrLf & _
                                     " OP.FLG_PROGRAMA, " & vbCrLf & _
                                     " OP.FLG_SENHA, " & vbCrLf & _
                                     " OP.COD_CONVENIO, " & vbCrLf & _
                                     " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS " & vbCrLf & _
                                     " FROM TB_CARTAO_ORCAMENTO CO WITH (UPDLOCK) " & vbCrLf & _
                                     " LEFT OUTER JOIN TB_ORCAMENTOS O" & vbCrLf & _
                                     " ON O.NRO_ORCAMENTO=CO.NRO_ORCAMENTO" & vbCrLf & _
                                     " LEFT OUTER JOIN TB_ORCAMENTO_PBM OP ON " & vbCrLf & _
                                     " OP.NRO_ORCAMENTO = CO.NRO_ORCAMENTO " & vbCrLf & _
                                     " LEFT OUTER JOIN TB_EMPRESAS E" & vbCrLf & _
                                     " ON E.COD_LOJA= O.COD_LOJA" & vbCrLf & _
                                     " LEFT OUTER JOIN TB_CLIENTE C " & vbCrLf & _
                                     " ON  C.COD_CLIENTE = O.COD_CLIENTE " & vbCrLf & _
                                     " LEFT OUTER JOIN TB_USUARIO_SISTEMA US " & vbCrLf & _
                                     " ON US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbCrLf & _
                                     " LEFT OUTER JOIN TB_TIPO_FRETE TF ON " & vbCrLf & _
                                     " TF.COD_TIPO_FRETE = O.COD_TIPO_FRETE " & vbCrLf & _
                                     " WHERE " & vbCrLf


            ' Exactly one status condition is always appended, so the WHERE is never left empty.
            ' ISNULL turns a missing quote's status into '', so a free card passes the NOT IN rule
            ' but never the 'U' rule.
            If bAbandono Then
                SelectComandaOrcamento &= " ISNULL(O.STS_ORCAMENTO,'') ='U' " & vbCrLf
            Else
                SelectComandaOrcamento &= " ISNULL(O.STS_ORCAMENTO,'') NOT IN('Q','D','C','U')" & vbCrLf
            End If

            ' VB compares Nothing equal to String.Empty, so both an empty and a Nothing card skip
            ' this filter.
            If sComanda <> String.Empty Then
                SelectComandaOrcamento &= "   AND CO.NRO_CARTAO='" & EscapaSql(sComanda) & "'"
            End If

            ' The attendant filter is skipped whenever a card number is given, so a named card is
            ' returned whoever its quote belongs to.
            If sVendedor <> String.Empty AndAlso sComanda = String.Empty Then
                ' With bCheck False, the row must belong to the attendant and carry a non-empty
                ' quote number, which drops free cards.
                If bCheck = False Then
                    If sComanda = String.Empty Then
                        SelectComandaOrcamento &=
                            " AND (O.COD_ATENDENTE='" _
                            & EscapaSql(sVendedor) & "' AND ISNULL(O.NRO_ORCAMENTO,'') <> '')" & vbCrLf
                    Else
                        SelectComandaOrcamento &=
                            " AND ((ISNULL(O.COD_ATENDENTE,'') ='" _
                            & EscapaSql(sVendedor) & "' AND ISNULL(O.NRO_ORCAMENTO,'') <> '') OR ISNULL(O.NRO_ORCAMENTO,'') = '' )" & vbCrLf
                    End If
                Else
                    ' With bCheck True, only the attendant match is added here. The block that
                    ' follows then adds the non-empty quote requirement, so both bCheck paths end
                    ' up with the same two conditions.
                    SelectComandaOrcamento &= " AND O.COD_ATENDENTE='" & EscapaSql(sVendedor) & "'"
                End If
            End If

            ' This runs even when sVendedor is empty. For example, sComanda "", sVendedor "" and
            ' bCheck True lists every card that holds a quote in an accepted status. The same call
            ' with bCheck False also lists free cards.
            If sComanda = String.Empty Then
                If bCheck = True Then
                    SelectComandaOrcamento &= " AND ISNULL(O.NRO_ORCAMENTO,'') <> ''"
                End If
            End If

            SelectComandaOrcamento &= " ORDER BY CO.NRO_CARTAO " & vbCrLf

        Catch ex As Exception
            ' Any exception yields an empty string instead of partial SQL.
            SelectComandaOrcamento = String.Empty
        End Try


    End Function

    ''' <summary>
    ''' Builds one batch that first binds the given quote to the card if the card is free, then
    ''' returns the same row shape as SelectComandaOrcamento from a temp table. The temp table is
    ''' dropped at the end. Text values enter once as declared variables, except sVendedor, which is
    ''' concatenated wherever it is used.
    ''' </summary>
    Public Shared Function SelectCartaoOrcamento(ByVal sComanda As String, ByVal bAbandono As Boolean,
                                                 ByVal sVendedor As String, ByVal bCheck As Boolean, ByVal sNroOrc As String, ByVal sDtaOrc As String)
        Dim sRet
        ' Values assigned to these variables are cut to the declared sizes. For example, a quote
        ' number longer than 7 characters keeps only its first 7.
        sRet = "DECLARE @NROORC VARCHAR(7), @DTAORC VARCHAR(20), @NROCARTAO VARCHAR(50), @NROAUX VARCHAR(7)" & vbCrLf
        sRet &= "SELECT @NROORC = '" & EscapaSql(sNroOrc) & "', @DTAORC = '" & EscapaSql(sDtaOrc) & "', @NROCARTAO = '" & EscapaSql(sComanda) & "', @NROAUX = ''" & vbCrLf
        ' The column order here must match both the INSERT column list and the SELECT below,
        ' because the insert maps values by position. Columns that the source select repeats get a
        ' 1 suffix, since a table cannot hold two columns with the same name.
        sRet &= "CREATE TABLE #COMANDA(" & vbCrLf &
                " NRO_CARTAO VARCHAR(50)," & vbCrLf &
                " NRO_ORCAMENTO VARCHAR(7), " & vbCrLf &
                " DTA_ORCAMENTO DATETIME, " & vbCrLf &
                " TEMPO VARCHAR(20), " & vbCrLf &
                " COD_TIPO_DESCONTO VARCHAR(2)," & vbCrLf &
                " STS_ORCAMENTO VARCHAR(2), " & vbCrLf &
                " DSC_OBSERVACAO VARCHAR(MAX)," & vbCrLf &
                " COD_ENTREGADOR VARCHAR(5)," & vbCrLf &
                " VLR_TROCA DECIMAL(10,2)," & vbCrLf &
                " PER_DESCONTO DECIMAL (5,2)," & vbCrLf &
                " PER_SERVICO DECIMAL(5,2)," & vbCrLf &
                " VLR_FRETE DECIMAL(10,2), " & vbCrLf &
                " VLR_ORCAMENTO DECIMAL(10,2),  " & vbCrLf &
                " COD_CLIENTE VARCHAR(15), " & vbCrLf &
                " NOME_FANTASIA VARCHAR(100), " & vbCrLf &
                " COD_CONSUMIDOR VARCHAR(5), " & vbCrLf &
                " COD_VENDEDOR VARCHAR(5), " & vbCrLf &
                " DSC_USUARIO_SISTEMA VARCHAR(100), " & vbCrLf &
                " COD_TIPO_DESCONTO1 VARCHAR(2), " & vbCrLf &
                " DSC_REFERENCIA VARCHAR(MAX)," & vbCrLf &
                " DSC_OBSERVACAO1 VARCHAR(MAX)," & vbCrLf &
                " DSC_VEICULO  VARCHAR(100)," & vbCrLf &
                " COD_ENTREGADOR1 VARCHAR(5)," & vbCrLf &
                " COD_PBM VARCHAR(5)," & vbCrLf &
                " NRO_AUTORIZACAO VARCHAR(50)," & vbCrLf &
                " NRO_CARTAO_PBM VARCHAR(50)," & vbCrLf &
                " PER_DESCONTO1 DECIMAL(5,2), " & vbCrLf &
                " FLG_EXPEDICAO VARCHAR(2), " & vbCrLf &
                " FLG_IMPRESSAO VARCHAR(2), " & vbCrLf &
                " VLR_SERVICO DECIMAL(10,3), " & vbCrLf &
                " FLG_TIPO_SERVICO VARCHAR(5), " & vbCrLf &
                " COD_TIPO_FRETE  VARCHAR(5), " & vbCrLf &
                " DSC_TIPO_FRETE VARCHAR(MAX), " & vbCrLf &
                " NRO_DIAS_PRAZO VARCHAR(5), " & vbCrLf &
                " NRO_DIAS_ENTREGA VARCHAR(5), " & vbCrLf &
                " ITENS INT, " & vbCrLf &
                " FLG_FIDELIDADE VARCHAR(2), " & vbCrLf &
                " FLG_PROGRAMA VARCHAR(2), " & vbCrLf &
                " FLG_SENHA VARCHAR(2), " & vbCrLf &
                " COD_CONVENIO VARCHAR(50), " & vbCrLf &
                " QTD_PONTOS DECIMAL(10,2))" & vbCrLf

        ' The card is rebound only when card, quote number and date are all non-empty. The lookup
        ' returns '' when the card has no row or its NRO_ORCAMENTO is NULL. Only in that case is
        ' the card updated with the new quote, date and DTA_ULT_ALTERACAO, so a card that already
        ' holds a quote keeps it.
        sRet &= " IF @NROCARTAO <> '' AND @NROORC <> '' AND @DTAORC <> '' " & vbCrLf &
                " BEGIN" & vbCrLf &
                vbTab & "   SELECT @NROAUX = ISNULL((SELECT TOP 1 CO.NRO_ORCAMENTO FROM TB_CARTAO_ORCAMENTO CO With (UPDLOCK) " & vbCrLf &
                "                                                        LEFT OUTER JOIN TB_ORCAMENTOS O" & vbCrLf &
                "                                                        ON O.NRO_ORCAMENTO=CO.NRO_ORCAMENTO" & vbCrLf &
                "                                                        WHERE " & vbCrLf &
                "                                                        CO.NRO_CARTAO = @NROCARTAO),'')" & vbCrLf &
                vbTab & "   IF @NROAUX = ''" & vbCrLf &
                vbTab & "   BEGIN" & vbCrLf &
                vbTab & vbTab & "   UPDATE TB_CARTAO_ORCAMENTO SET NRO_ORCAMENTO = @NROORC, DTA_ORCAMENTO = @DTAORC, DTA_ULT_ALTERACAO = GETDATE() WHERE NRO_CARTAO = @NROCARTAO" & vbCrLf &
                vbTab & "   END" & vbCrLf &
                " END" & vbCrLf

        ' The insert runs only when at least one card row passes this check, so #COMANDA can stay
        ' empty and the final SELECT then returns just the column headers. A row in status 'U'
        ' counts here only when its quote number equals @NROORC, which keeps the quote just passed
        ' in visible.
        sRet &= "IF (SELECT COUNT (*) " & vbCrLf &
                " FROM TB_CARTAO_ORCAMENTO CO (NOLOCK) " & vbCrLf &
                " LEFT OUTER JOIN TB_ORCAMENTOS O (NOLOCK) ON " & vbCrLf &
                " O.NRO_ORCAMENTO=CO.NRO_ORCAMENTO " & vbCrLf &
                " WHERE " & vbCrLf &
                " (ISNULL(O.STS_ORCAMENTO,'') NOT IN('Q','D','C','U') OR " & vbCrLf &
                "  (O.NRO_ORCAMENTO = @NROORC AND ISNULL(O.STS_ORCAMENTO,'') = 'U')) " & vbCrLf &
                "  And (CO.NRO_CARTAO = @NROCARTAO OR (O.COD_ATENDENTE='" & EscapaSql(sVendedor) & "' AND ISNULL(O.NRO_ORCAMENTO,'') <> ''))) > 0 " & vbCrLf &
                " BEGIN " & vbCrLf
        ' This is the same select list as SelectComandaOrcamento, except VLR_ORCAMENTO is fixed at
        ' 2 decimal places to match the temp table column.
        sRet &= "INSERT INTO #COMANDA(" & vbCrLf &
                "NRO_CARTAO," & vbCrLf &
                "NRO_ORCAMENTO, " & vbCrLf &
                "DTA_ORCAMENTO, " & vbCrLf &
                "TEMPO, " & vbCrLf &
                "COD_TIPO_DESCONTO," & vbCrLf &
                "STS_ORCAMENTO, " & vbCrLf &
                "DSC_OBSERVACAO," & vbCrLf &
                "COD_ENTREGADOR," & vbCrLf &
                "VLR_TROCA," & vbCrLf &
                "PER_DESCONTO," & vbCrLf &
                "PER_SERVICO," & vbCrLf &
                "VLR_FRETE, " & vbCrLf &
                "VLR_ORCAMENTO,  " & vbCrLf &
                "COD_CLIENTE, " & vbCrLf &
                "NOME_FANTASIA, " & vbCrLf &
                "COD_CONSUMIDOR, " & vbCrLf &
                "COD_VENDEDOR, " & vbCrLf &
                "DSC_USUARIO_SISTEMA, " & vbCrLf &
                "COD_TIPO_DESCONTO1, " & vbCrLf &
                "DSC_REFERENCIA," & vbCrLf &
                "DSC_OBSERVACAO1," & vbCrLf &
                "DSC_VEICULO," & vbCrLf &
                "COD_ENTREGADOR1," & vbCrLf &
                "COD_PBM," & vbCrLf &
                "NRO_AUTORIZACAO," & vbCrLf &
                "NRO_CARTAO_PBM," & vbCrLf &
                "PER_DESCONTO1, " & vbCrLf &
                "FLG_EXPEDICAO, " & vbCrLf &
                "FLG_IMPRESSAO, " & vbCrLf &
                "VLR_SERVICO, " & vbCrLf &
                "FLG_TIPO_SERVICO, " & vbCrLf &
                "COD_TIPO_FRETE, " & vbCrLf &
                "DSC_TIPO_FRETE, " & vbCrLf &
                "NRO_DIAS_PRAZO, " & vbCrLf &
                "NRO_DIAS_ENTREGA, " & vbCrLf &
                "ITENS, " & vbCrLf &
                "FLG_FIDELIDADE, " & vbCrLf &
                "FLG_PROGRAMA, " & vbCrLf &
                "FLG_SENHA, " & vbCrLf &
                "COD_CONVENIO, " & vbCrLf &
                "QTD_PONTOS)" & vbCrLf &
                "(( SELECT" & vbCrLf &
                " CO.NRO_CARTAO," & vbCrLf &
                " O.NRO_ORCAMENTO, " & vbCrLf &
                " O.DTA_ORCAMENTO, " & vbCrLf &
                " CONVERT(VARCHAR,O.DTA_ORCAMENTO ,103) + ' ' + CONVERT(VARCHAR,O.DTA_ORCAMENTO ,108) AS TEMPO, " & vbCrLf &
                " O.COD_TIPO_DESCONTO," & vbCrLf &
                " O.STS_ORCAMENTO, " & vbCrLf &
                " O.DSC_OBSERVACAO," & vbCrLf &
                " O.COD_ENTREGADOR," & vbCrLf &
                " ISNULL(O.VLR_TROCA,0) AS VLR_TROCA," & vbCrLf &
                " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf &
                " ISNULL(O.PER_SERVICO,0) AS PER_SERVICO," & vbCrLf &
                " ISNULL(O.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf &
                " CONVERT(DECIMAL(10, 2)," & vbCrLf &
                " ISNULL(O.VLR_ORCAMENTO,0)) AS VLR_ORCAMENTO,  " & vbCrLf &
                " C.COD_CLIENTE, " & vbCrLf &
                " C.NOME_FANTASIA, " & vbCrLf &
                " O.COD_DEPENDENTE AS COD_CONSUMIDOR, " & vbCrLf &
                " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbCrLf &
                " US.DSC_USUARIO_SISTEMA, " & vbCrLf &
                " O.COD_TIPO_DESCONTO, " & vbCrLf &
                " O.DSC_REFERENCIA," & vbCrLf &
                " O.DSC_OBSERVACAO," & vbCrLf &
                " O.DSC_VEICULO," & vbCrLf &
                " O.COD_ENTREGADOR," & vbCrLf &
                " O.COD_PBM," & vbCrLf &
                " O.NRO_AUTORIZACAO," & vbCrLf &
                " O.NRO_CARTAO AS NRO_CARTAO_PBM," & vbCrLf &
                " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO, " & vbCrLf &
                " ISNULL(O.FLG_EXPEDICAO, '') AS FLG_EXPEDICAO, " & vbCrLf &
                " ISNULL(O.FLG_IMPRESSAO, 'N') AS FLG_IMPRESSAO, " & vbCrLf &
                " ISNULL(O.VLR_SERVICO,0) AS VLR_SERVICO, " & vbCrLf &
                " ISNULL(O.FLG_TIPO_SERVICO,'') AS FLG_TIPO_SERVICO, " & vbCrLf &
                " ISNULL(O.COD_TIPO_FRETE,'') AS COD_TIPO_FRETE, " & vbCrLf &
                " ISNULL(TF.DSC_TIPO_FRETE,'') AS DSC_TIPO_FRETE, " & vbCrLf &
                " ISNULL(O.NRO_DIAS_PRAZO,'') AS NRO_DIAS_PRAZO, " & vbCrLf &
                " ISNULL(O.NRO_DIAS_ENTREGA,'') AS NRO_DIAS_ENTREGA, " & vbCrLf &
                " ISNULL((SELECT COUNT(*) FROM TB_ITENS_ORCAMENTO " & _
                " WHERE  NRO_ORCAMENTO = O.NRO_ORCAMENTO AND  DTA_ORCAMENTO = O.DTA_ORCAMENTO),0) AS ITENS, " & vbCrLf &
                " OP.FLG_FIDELIDADE, " & vbCrLf &
                " OP.FLG_PROGRAMA, " & vbCrLf &
                " OP.FLG_SENHA, " & vbCrLf &
                " OP.COD_CONVENIO, " & vbCrLf &
                " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS " & vbCrLf &
                " FROM TB_CARTAO_ORCAMENTO CO WITH (UPDLOCK) " & vbCrLf &
                " LEFT OUTER JOIN TB_ORCAMENTOS O" & vbCrLf &
                " ON O.NRO_ORCAMENTO=CO.NRO_ORCAMENTO" & vbCrLf &
                " LEFT OUTER JOIN TB_ORCAMENTO_PBM OP ON " & vbCrLf &
                " OP.NRO_ORCAMENTO = CO.NRO_ORCAMENTO " & vbCrLf &
                " LEFT OUTER JOIN TB_EMPRESAS E" & vbCrLf &
                " ON E.COD_LOJA= O.COD_LOJA" & vbCrLf &
                " LEFT OUTER JOIN TB_CLIENTE C " & vbCrLf &
                " ON  C.COD_CLIENTE = O.COD_CLIENTE " & vbCrLf &
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA US " & vbCrLf &
                " ON US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbCrLf &
                " LEFT OUTER JOIN TB_TIPO_FRETE TF ON " & vbCrLf &
                " TF.COD_TIPO_FRETE = O.COD_TIPO_FRETE " & vbCrLf &
                " WHERE " & vbCrLf

        ' The non-abandon rule also admits a 'U' row whose quote number equals @NROORC. For
        ' example, a quote placed in 'U' status still shows when it is the one passed as sNroOrc.
        If bAbandono Then
            sRet &= " ISNULL(O.STS_ORCAMENTO,'') ='U' " & vbCrLf
        Else
            sRet &= " (ISNULL(O.STS_ORCAMENTO,'') NOT IN('Q','D','C','U') OR (O.NRO_ORCAMENTO = @NROORC AND ISNULL(O.STS_ORCAMENTO,'') = 'U'))" & vbCrLf
        End If

        ' This uses the variable, whose value was already escaped when it was assigned at the top
        ' of the batch.
        If sComanda <> String.Empty Then
            sRet &= "   AND CO.NRO_CARTAO=@NROCARTAO"
        End If

        ' This repeats the attendant and bCheck logic of SelectComandaOrcamento, so the two
        ' builders filter the same way.
        If sVendedor <> String.Empty AndAlso sComanda = String.Empty Then
            If bCheck = False Then
                If sComanda = String.Empty Then
                    sRet &=
                        " AND (O.COD_ATENDENTE='" _
                        & EscapaSql(sVendedor) & "' AND ISNULL(O.NRO_ORCAMENTO,'') <> '')" & vbCrLf
                Else
                    sRet &=
                        " AND ((ISNULL(O.COD_ATENDENTE,'') ='" _
                        & EscapaSql(sVendedor) & "' AND ISNULL(O.NRO_ORCAMENTO,'') <> '') OR ISNULL(O.NRO_ORCAMENTO,'') = '' )" & vbCrLf
                End If
            Else
                sRet &= " AND O.COD_ATENDENTE='" & EscapaSql(sVendedor) & "'"
            End If
        End If

        If sComanda = String.Empty Then
            If bCheck = True Then
                sRet &= " AND ISNULL(O.NRO_ORCAMENTO,'') <> ''"
            End If
        End If

        ' Closes the two parentheses opened before SELECT in the INSERT. The END then closes the
        ' BEGIN of the count check.
        sRet &= "))" & vbCrLf
        sRet &= " END " & vbCrLf

        ' Rows are sorted by the VARCHAR(50) card column, so the order is textual. For example,
        ' card "10" sorts before card "9".
        sRet &= "SELECT" & vbCrLf &
                " NRO_CARTAO," & vbCrLf &
                " NRO_ORCAMENTO, " & vbCrLf &
                " DTA_ORCAMENTO, " & vbCrLf &
                " TEMPO, " & vbCrLf &
                " COD_TIPO_DESCONTO," & vbCrLf &
                " STS_ORCAMENTO, " & vbCrLf &
                " DSC_OBSERVACAO," & vbCrLf &
                " COD_ENTREGADOR," & vbCrLf &
                " VLR_TROCA," & vbCrLf &
                " PER_DESCONTO," & vbCrLf &
                " PER_SERVICO," & vbCrLf &
                " VLR_FRETE, " & vbCrLf &
                " VLR_ORCAMENTO,  " & vbCrLf &
                " COD_CLIENTE, " & vbCrLf &
                " NOME_FANTASIA, " & vbCrLf &
                " COD_CONSUMIDOR, " & vbCrLf &
                " COD_VENDEDOR, " & vbCrLf &
                " DSC_USUARIO_SISTEMA, " & vbCrLf &
                " COD_TIPO_DESCONTO1, " & vbCrLf &
                " DSC_REFERENCIA," & vbCrLf &
                " DSC_OBSERVACAO1," & vbCrLf &
                " DSC_VEICULO," & vbCrLf &
                " COD_ENTREGADOR1," & vbCrLf &
                " COD_PBM," & vbCrLf &
                " NRO_AUTORIZACAO," & vbCrLf &
                " NRO_CARTAO_PBM," & vbCrLf &
                " PER_DESCONTO1, " & vbCrLf &
                " FLG_EXPEDICAO, " & vbCrLf &
                " FLG_IMPRESSAO, " & vbCrLf &
                " VLR_SERVICO, " & vbCrLf &
                " FLG_TIPO_SERVICO, " & vbCrLf &
                " COD_TIPO_FRETE, " & vbCrLf &
                " DSC_TIPO_FRETE, " & vbCrLf &
                " NRO_DIAS_PRAZO, " & vbCrLf &
                " NRO_DIAS_ENTREGA, " & vbCrLf &
                " ITENS, " & vbCrLf &
                " FLG_FIDELIDADE, " & vbCrLf &
                " FLG_PROGRAMA, " & vbCrLf &
                " FLG_SENHA, " & vbCrLf &
                " COD_CONVENIO, " & vbCrLf &
                " QTD_PONTOS" & vbCrLf &
                " FROM #COMANDA" & vbCrLf &
                " ORDER BY NRO_CARTAO " & vbCrLf


        ' Dropping #COMANDA lets the same connection run this batch again; otherwise the next
        ' CREATE TABLE would fail because the table would still exist in the session.
        sRet &= " DROP TABLE #COMANDA" & vbCrLf

        ' The batch holds an UPDATE, an INSERT and SELECTs, so callers need a command that returns
        ' the final result set.
        Return sRet

    End Function


    Public Shared Function UpdateComanda() As String
        Try

            UpdateComanda = "  UPDATE TB_CARTAO_ORCAMENTO SET" & vbCrLf & _
                            "     NRO_ORCAMENTO=@NROORCAMENTO, DTA_ORCAMENTO=@DTAORCAMENTO, DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                            "  WHERE NRO_CARTAO=@NROCARTAO "
        Catch ex As Exception
            ' Any exception yields an empty string.
            UpdateComanda = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Builds a batch that adjusts the point balance in TB_BRINDE for a client and consumer pair,
    ''' tied to a sale in TB_VENDAS. If the sale exists and sStatus is neither 'C' nor 'D',
    ''' dQtd_Ponto is added and a row is created if none exists. If the sale exists and sStatus is
    ''' 'C' or 'D', the points are subtracted. Nothing changes when the sale is not found.
    ''' </summary>
    Public Shared Function Brinde(ByVal sCod_Cliente As String,
                                  ByVal sCod_Consumidor As String,
                                  ByVal dQtd_Ponto As Decimal,
                                  ByVal sNroVenda As String,
                                  ByVal sDtaVenda As String,
                                  ByVal sCodLoja As String,
                                  ByVal sStatus As String) As String
        Try

            ' A blank or Nothing consumer becomes the literal '' so it matches
            ' ISNULL(COD_CONSUMIDOR,'') on rows with a NULL or empty consumer. From here on the
            ' variable holds a complete SQL literal, quotes included, so it is concatenated
            ' without surrounding quotes below.
            If sCod_Consumidor Is Nothing OrElse
                    sCod_Consumidor.Trim = String.Empty Then
                sCod_Consumidor = "''"
            Else
                sCod_Consumidor = "'" & EscapaSql(sCod_Consumidor) & "'"
            End If

            ' Each remaining value is escaped once here and then reused in several places, always
            ' between single quotes.
            sCod_Cliente = EscapaSql(sCod_Cliente)
            sNroVenda = EscapaSql(sNroVenda)
            sDtaVenda = EscapaSql(sDtaVenda)
            sCodLoja = EscapaSql(sCodLoja)
            sStatus = EscapaSql(sStatus)

            ' sStatus is tested inside the SQL as a quoted literal, so the branch is chosen when
            ' the batch runs, not in VB.
            Brinde = " IF EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NRO_VENDA = '" & sNroVenda & "' AND " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   DTA_HRA_VENDA = '" & sDtaVenda & "' AND " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_LOJA = '" & sCodLoja & "') AND '" & sStatus & "' <> 'C' AND '" & sStatus & "' <> 'D' " & vbCrLf &
                     " BEGIN " & vbCrLf

            ' The point value comes from Decimal.ToString, which follows the current culture.
            ' Under pt-BR, 12.5 renders as "12,5", and replacing the comma turns it back into 12.5
            ' for SQL. The INSERT stores a blank consumer as '' rather than NULL, and the matching
            ' test later treats both the same.
            Brinde &= "IF NOT EXISTS(SELECT COD_CLIENTE FROM TB_BRINDE (NOLOCK)  WHERE " & vbCrLf &
                      " COD_CLIENTE = '" & sCod_Cliente & "' AND " & vbCrLf &
                      " ISNULL(COD_CONSUMIDOR,'') = " & sCod_Consumidor & ") " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_BRINDE ( " & vbCrLf &
                      vbTab & vbTab & vbTab & "COD_CLIENTE , " & vbCrLf &
                      vbTab & vbTab & vbTab & "COD_CONSUMIDOR, " & vbCrLf &
                      vbTab & vbTab & vbTab & "QTD_PONTO) " & vbCrLf &
                      vbTab & vbTab & "VALUES( " & vbCrLf &
                      vbTab & vbTab & vbTab & "'" & sCod_Cliente & "', " & vbCrLf &
                      vbTab & vbTab & vbTab & sCod_Consumidor & ", " & vbCrLf &
                      dQtd_Ponto.ToString.Replace(",", ".") & ") " & vbCrLf &
                      " END " & vbCrLf &
                     " ELSE " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    vbTab & vbTab & "UPDATE TB_BRINDE SET " & vbCrLf &
                    "        QTD_PONTO = ISNULL(QTD_PONTO,0) + " & dQtd_Ponto.ToString.Replace(",", ".") & vbCrLf &
                    vbTab & vbTab & "WHERE " & vbCrLf &
                    vbTab & vbTab & vbTab & "COD_CLIENTE = '" & sCod_Cliente & "' AND " & vbCrLf &
                    vbTab & vbTab & vbTab & "ISNULL(COD_CONSUMIDOR,'')= " & sCod_Consumidor & "  " & vbCrLf &
                    "END " & vbCrLf

            ' Closes the add-points branch.
            Brinde &= " END " & vbCrLf

            ' Both OR parts test the same sale and differ only by the status letter. In effect,
            ' status 'C' or 'D' with an existing sale enters the deduction branch.
            Brinde &= " ELSE IF ('" & sStatus & "' = 'D' AND " & vbCrLf &
                      "  EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NRO_VENDA = '" & sNroVenda & "' AND " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   DTA_HRA_VENDA = '" & sDtaVenda & "' AND " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_LOJA = '" & sCodLoja & "'))  OR ( '" & sStatus & "' = 'C' AND " & vbCrLf &
                     "  EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK)" & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NRO_VENDA = '" & sNroVenda & "' AND " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   DTA_HRA_VENDA = '" & sDtaVenda & "' AND " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_LOJA = '" & sCodLoja & "' )) " & vbCrLf &
                     " BEGIN " & vbCrLf

            ' Subtracts the points only when the balance covers them. For example, a balance of 30
            ' and a dQtd_Ponto of 10 leaves 20. A balance of 5 fails this test and goes to the
            ' zeroing branch. With no matching row the subquery gives NULL, the test is not true,
            ' and the ELSE IF then finds no row, so nothing is updated.
            Brinde &= " IF (SELECT TOP 1 ISNULL(QTD_PONTO,0) FROM TB_BRINDE (NOLOCK)  WHERE " & vbCrLf &
                      " COD_CLIENTE = '" & sCod_Cliente & "' AND " & vbCrLf &
                      " ISNULL(COD_CONSUMIDOR,'')= " & sCod_Consumidor & ") >= " & dQtd_Ponto.ToString.Replace(",", ".") & vbCrLf &
                     " BEGIN " & vbCrLf

            Brinde &= vbTab & vbTab & "UPDATE TB_BRINDE SET " & vbCrLf &
                      "       QTD_PONTO = ISNULL(QTD_PONTO,0) - " & dQtd_Ponto.ToString.Replace(",", ".") & vbCrLf &
                      vbTab & vbTab & "WHERE " & vbCrLf &
                      vbTab & vbTab & vbTab & "COD_CLIENTE = '" & sCod_Cliente & "' AND " & vbCrLf &
                      vbTab & vbTab & vbTab & "ISNULL(COD_CONSUMIDOR,'')= " & sCod_Consumidor & "  " & vbCrLf

            Brinde &= " END " & vbCrLf

            ' This is reached when the balance is below dQtd_Ponto. The balance is floored at 0
            ' instead of going negative.
            Brinde &= " ELSE IF EXISTS(SELECT COD_CLIENTE FROM TB_BRINDE (NOLOCK) WHERE COD_CLIENTE = '" & sCod_Cliente & "' AND isnull(COD_CONSUMIDOR,'') = " & sCod_Consumidor & ") " & vbCrLf &
                      " BEGIN " & vbCrLf

            Brinde &= vbTab & vbTab & "UPDATE TB_BRINDE SET " & vbCrLf &
                      "       QTD_PONTO = 0 " & vbCrLf &
                      vbTab & vbTab & "WHERE " & vbCrLf &
                      vbTab & vbTab & vbTab & "COD_CLIENTE = '" & sCod_Cliente & "' AND " & vbCrLf &
                      vbTab & vbTab & vbTab & "ISNULL(COD_CONSUMIDOR,'')= " & sCod_Consumidor & "  " & vbCrLf

            ' Closes the zeroing branch; the next END closes the deduction branch.
            Brinde &= " END " & vbCrLf

            Brinde &= " END " & vbCrLf


        Catch ex As Exception
            ' Any exception yields an empty string.
            Brinde = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds a batch that ensures a TB_BANCO row with FLG_TIPO 'A' exists for the description,
    ''' also matching transaction id and CGC/CPF when those are given. If no row matches, it inserts
    ''' one; otherwise it sets STS_BANCO back to 'A'. It then returns the matching rows. The same
    ''' sWhere text is used in the existence check, the UPDATE and the final SELECT, so all three
    ''' match the same rows.
    ''' </summary>
    Public Shared Function CadastraAdministradora(ByVal sDscBanco As String,
                                                  ByVal sIdeTransacao As String,
                                                  ByVal sNroCgcpf As String,
                                                  ByVal iNroDiaPrc As Integer) As String
        CadastraAdministradora = " IF NOT EXISTS(SELECT COD_BANCO FROM TB_BANCO "
        ' Nothing becomes "" and surrounding spaces are trimmed, so a blank value drops its filter
        ' instead of matching an empty column. sDscBanco is not trimmed and always filters.
        sIdeTransacao = If(sIdeTransacao, "").Trim
        sNroCgcpf = If(sNroCgcpf, "").Trim
        Dim sWhere As String = "WHERE DSC_BANCO = '" & EscapaSql(sDscBanco) & "' AND FLG_TIPO = 'A'"
        If sIdeTransacao <> String.Empty Then sWhere &= " AND IDE_TRANSACAO = '" & EscapaSql(sIdeTransacao) & "'"
        If sNroCgcpf <> String.Empty Then sWhere &= " AND NRO_CGCPF = '" & EscapaSql(sNroCgcpf) & "'"
        CadastraAdministradora &= sWhere & ") " & vbCrLf
        ' The new code is the largest numeric COD_BANCO among type 'A' rows plus one, or 1 when
        ' there are none. For example, existing codes '3', '7' and 'X1' give 8, because 'X1' fails
        ' ISNUMERIC. iNroDiaPrc is written as quoted text and converted by SQL Server. The trimmed
        ' transaction id and CGC/CPF are stored even when empty.
        CadastraAdministradora &= " BEGIN " & vbCrLf &
                                  "    INSERT INTO TB_BANCO( " & vbCrLf &
                                  "          COD_BANCO, " & vbCrLf &
                                  "          DSC_BANCO, " & vbCrLf &
                                  "          IDE_TRANSACAO, " & vbCrLf &
                                  "          FLG_TIPO, " & vbCrLf &
                                  "          DTA_ULT_ALTERACAO, " & vbCrLf &
                                  "          STS_BANCO, " & vbCrLf &
                                  "          NRO_DIAPRC,  " & vbCrLf &
                                  "          NRO_CGCPF) " & vbCrLf &
                                  "       VALUES( " & vbCrLf &
                                  "          ISNULL((SELECT MAX(ISNULL(CONVERT(INT,COD_BANCO),0)) + 1 FROM TB_BANCO WHERE FLG_TIPO = 'A' AND ISNUMERIC(COD_BANCO) = 1),1), " & vbCrLf &
                                  "          '" & EscapaSql(sDscBanco) & "', " & vbCrLf &
                                  "          '" & EscapaSql(sIdeTransacao) & "', " & vbCrLf &
                                  "          'A', " & vbCrLf &
                                  "          GETDATE(), " & vbCrLf &
                                  "          'A', " & vbCrLf &
                                  "          '" & iNroDiaPrc & "', " & vbCrLf &
                                  "          '" & EscapaSql(sNroCgcpf) & "') " & vbCrLf &
                                  " END " & vbCrLf &
                                  " ELSE " & vbCrLf &
                                  " BEGIN " & vbCrLf &
                                  "    UPDATE TB_BANCO SET " & vbCrLf &
                                  "          STS_BANCO = 'A' " & vbCrLf &
                                  "       " & sWhere & vbCrLf &
                                  " END " & vbCrLf & " " & vbCrLf
        ' The final SELECT runs after the insert or update, so the caller receives the row's
        ' current state, including a newly assigned COD_BANCO.
        CadastraAdministradora &= " SELECT * FROM TB_BANCO " & sWhere & vbCrLf & " " & vbCrLf
    End Function

    ''' <summary>
    ''' Builds two UPDATEs that set status 'C' on a quote and on all of its item rows. Both use the
    ''' same number, date and store keys. The observation is appended directly with no separator, so
    ''' "ABC" followed by "XYZ" stores "ABCXYZ". The batch opens no transaction of its own.
    ''' </summary>
    Public Shared Function CancelaOrc(ByVal sNroOrc As String,
                                      ByVal sDtaOrc As String,
                                      ByVal sCodloja As String,
                                      ByVal sDscObs As String) As String
        CancelaOrc =
            " UPDATE TB_ORCAMENTOS SET " & vbCrLf &
            " STS_ORCAMENTO = 'C', " & vbCrLf &
            " DSC_OBSERVACAO = ISNULL(DSC_OBSERVACAO,'') + '" & EscapaSql(sDscObs) & "' " & vbCrLf &
            " WHERE " & vbCrLf &
            " NRO_ORCAMENTO = '" & EscapaSql(sNroOrc) & "' AND " & vbCrLf &
            " DTA_ORCAMENTO = '" & EscapaSql(sDtaOrc) & "' AND " & vbCrLf &
            " COD_LOJA = '" & EscapaSql(sCodloja) & "' " & vbCrLf
        ' Uses the same three keys as the header update, so only the items of that quote are
        ' marked.
        CancelaOrc &=
            " UPDATE TB_ITENS_ORCAMENTO SET " & vbCrLf &
            " STS_ITEM_ORCAMENTO = 'C' " & vbCrLf &
            " WHERE " & vbCrLf &
            " NRO_ORCAMENTO = '" & EscapaSql(sNroOrc) & "' AND " & vbCrLf &
            " DTA_ORCAMENTO = '" & EscapaSql(sDtaOrc) & "' AND " & vbCrLf &
            " COD_LOJA = '" & EscapaSql(sCodloja) & "' " & vbCrLf
    End Function

    ''' <summary>
    ''' Builds an UPDATE that stores sToken in DSC_TOKEN on the sale identified by number, store and
    ''' DTA_HRA_VENDA. The date is compared as a string literal, so it must be in a format SQL
    ''' Server converts to exactly the stored value, or no row is updated.
    ''' </summary>
    Public Shared Function AtualizaToken(ByVal sNroVda As String,
                                         ByVal sCodloja As String,
                                         ByVal sDtaVda As String,
                                         ByVal sToken As String) As String
        AtualizaToken =
            " UPDATE TB_VENDAS SET " & vbCrLf &
            " DSC_TOKEN = '" & EscapaSql(sToken) & "'" & vbCrLf &
            " WHERE " & vbCrLf &
            " NRO_VENDA = '" & EscapaSql(sNroVda) & "' AND " & vbCrLf &
            " COD_LOJA = '" & EscapaSql(sCodloja) & "' AND " & vbCrLf &
            " DTA_HRA_VENDA = '" & EscapaSql(sDtaVda) & "' " & vbCrLf
    End Function

End Class
