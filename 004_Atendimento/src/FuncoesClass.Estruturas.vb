' Helpers for reading and writing a quote's status in the local database, plus value types and a
' column-order enum used elsewhere in the partial FuncoesClass. VoltaStsOrcamento opens its own
' command through ConectarLocal and decides which update statement to run. VerificaStatus instead
' runs on a command the caller passes in, through the shared _oAdo reader, and reports through
' ByRef outputs. Both routines filter by the store code in sCodLoja rather than by a parameter.
' Both rethrow any error as a new exception whose message starts with the routine's name.
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports Auxiliares.FuncoesGlobaisClass

Partial Public Class FuncoesClass

    ''' <summary>
    ''' Value type pairing a code with its message text; copies are independent because it is a
    ''' Structure.
    ''' </summary>
    Structure MensagemPromocional
        Dim sCodigo As String
        Dim sMensagem As String
    End Structure

    ''' <summary>
    ''' Picks a status code for the quote, then runs either the clear statement or a status update
    ''' with the parameters built below, and returns whether it succeeded. It returns False without
    ''' touching the database when the number or date is empty or ConectarLocal fails. A failed
    ''' statement also shows a warning box, worded as update or clear depending on the chosen
    ''' status.
    ''' </summary>
    Public Shared Function VoltaStsOrcamento(ByRef strOrcamento As TB_ORCAMENTOS, ByVal bCheck As Boolean, sComanda As String) As Boolean
        Dim sSts As String = String.Empty
        Dim Comando As New GenericCommand
        Dim oAdoSeven As New GenericSql
        Dim dtVenda As New DataTable

        Try
            VoltaStsOrcamento = False
            If String.IsNullOrEmpty(strOrcamento.sNRO_ORCAMENTO) OrElse String.IsNullOrEmpty(strOrcamento.sDTA_ORCAMENTO) Then Exit Function
            If Not ConectarLocal(Comando) Then Exit Function

            'pesquisa se esta sendo utilizado
            With Comando.Parameters
                .Clear()
                .AddWithValue("@NROORCAMENTO", strOrcamento.sNRO_ORCAMENTO)
                .AddWithValue("@DTAORCAMENTO", strOrcamento.sDTA_ORCAMENTO)
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@NROCOMANDA", sComanda)
                If sSts.ToUpper = "U" Then
                    If bCheck Then
                        .AddWithValue("@FLGUSO", "C")
                    Else
                        .AddWithValue("@FLGUSO", "A")
                    End If
                    .AddWithValue("@CODUSO", sUser)
                Else
                    .AddWithValue("@FLGUSO", DBNull.Value)
                    .AddWithValue("@CODUSO", DBNull.Value)
                End If
            End With

            ' The status starts as V. It becomes X when bCheck is False and the quote has no
            ' status. O is kept as is. Q is kept only when a matching row exists in TB_VENDAS, and
            ' otherwise falls back to V. Any other status becomes V. Example: bCheck False, status
            ' Q and no sale row gives V, so UpdateOrcamento("V", "") runs.
            sSts = "V"
            If Not bCheck AndAlso strOrcamento.sSTS_ORCAMENTO Is Nothing Then
                sSts = "X"
            ElseIf strOrcamento.sSTS_ORCAMENTO IsNot Nothing Then
                If strOrcamento.sSTS_ORCAMENTO = "O" Then
                    sSts = strOrcamento.sSTS_ORCAMENTO
                ElseIf strOrcamento.sSTS_ORCAMENTO = "Q" Then
                    ' This runs with the parameters above, so the sale is matched by quote number,
                    ' date and store; the comanda is only the update's.
                    Comando.CommandText = ComandoClass.VerificaVenda()
                    If oAdoSeven.GenericReadSql(dtVenda, Comando, "TB_VENDAS", Nothing, True) AndAlso dtVenda.Rows.Count > 0 Then
                        sSts = strOrcamento.sSTS_ORCAMENTO
                    End If
                End If
            End If
            ' Only X selects the clear statement, and the failure message below is chosen by the
            ' same test.
            If sSts = "X" Then
                Comando.CommandText = ComandoClass.UpdateOrcamentoDelete()
            Else
                Comando.CommandText = ComandoClass.UpdateOrcamento(sSts, String.Empty)
            End If

            VoltaStsOrcamento = oAdoSeven.GenericExecSqlNonQuery(Comando, False, False, True, True)

            If Not VoltaStsOrcamento Then
                If sSts <> "X" Then
                    MessageBox.Show("Não Foi Possível Atualizar Orçamento " & strOrcamento.sNRO_ORCAMENTO & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show("Não Foi Possível Limpar Orçamento " & strOrcamento.sNRO_ORCAMENTO & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

        Catch ex As Exception
            ' Only the inner message text is carried into the new exception, prefixed with the
            ' routine name.
            Throw New Exception("VoltaStsOrcamento - " & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the quote's first row has STS_ORCAMENTO V or O, meaning the quote is
    ''' free to take. Q marks it as finished and returns the cash register code. Any other outcome
    ''' returns False and reports who holds the quote.
    ''' </summary>
    Public Shared Function VerificaStatus(sNroOrc As String, sDtaOrc As String, oComando As GenericCommand,
                                          sCodAtendente As String, ByRef bFInalizado As Boolean,
                                          ByRef sFlgUso As String, ByRef sCodUso As String, Optional ByRef sCodCaixa As String = "") As Boolean

        Dim dtStatus As New DataTable

        Try
            VerificaStatus = False
            ' In Visual Basic a Nothing string compares equal to String.Empty, so null inputs also
            ' return False here and leave every ByRef output unchanged.
            If sNroOrc = String.Empty OrElse sDtaOrc = String.Empty Then Exit Function

            ' Only CommandText is set here, so the connection and any parameters come from the
            ' command the caller passes in.
            oComando.CommandText = ComandoClass.PesquisaOrcamento(sCodLoja, String.Empty, sCodAtendente, sNroOrc, sDtaOrc, False, String.Empty, True, False)
            ' Only row 0 is read. When no row comes back, the result is False and bFInalizado,
            ' sFlgUso, sCodUso and sCodCaixa keep their incoming values.
            If _oAdo.GenericReadSql(dtStatus, oComando, "Status", Nothing, True) AndAlso dtStatus.Rows.Count > 0 Then
                VerificaStatus = dtStatus.Rows(0)("STS_ORCAMENTO").ToString() = "V" OrElse dtStatus.Rows(0)("STS_ORCAMENTO").ToString() = "O"
                bFInalizado = dtStatus.Rows(0)("STS_ORCAMENTO").ToString() = "Q"

                ' sCodCaixa is written only for status Q; for any other status it keeps what the
                ' caller passed.
                If bFInalizado Then sCodCaixa = dtStatus.Rows(0)("COD_CAIXA").ToString()

                ' This covers every status other than V or O, Q included. sCodUso joins code and
                ' description with a space, so COD_USO 7 with description SUPERVISOR gives "7
                ' SUPERVISOR".
                If Not VerificaStatus Then
                    sFlgUso = dtStatus.Rows(0)("FLG_USO").ToString()
                    sCodUso = dtStatus.Rows(0)("COD_USO").ToString() & " " & dtStatus.Rows(0)("DSC_USUARIO_USO").ToString()
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaStatus" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Value type grouping six string fields; as a Structure, assigning it copies every field.
    ''' </summary>
    Structure DadosFidelidade
        Dim sTipo As String
        Dim sPasta As String
        Dim sUrl As String
        Dim sCupom As String
        Dim sBandeira As String
        Dim sCodigo As String
    End Structure

    ''' <summary>
    ''' Column positions of an item row, numbered 0 to 118 with no gaps, so each member can index a
    ''' column by position. Inserting or reordering a member shifts every later index and any code
    ''' that relies on those positions.
    ''' </summary>
    Public Enum Colunas As Integer
        NRO_SEQ = 0
        COD_TIPO_PRODUTO = 1
        COD_PRODUTO = 2
        DSC_PRODUTO = 3
        COD_UNIDADE = 4
        COD_TRIBUTACAO = 5
        CANCELADO = 6
        STS_ITEM = 7
        QTA_ESTOQUE = 8
        QTA_EMBALAGEM = 9
        VALOR_PMU = 10
        VALOR_COMPRA = 11
        VALOR_VENDA = 12
        VALOR_VENDA2 = 13
        QTD_PEDIDO = 14
        VALOR_TOTAL = 15
        IDE_PROMO = 16
        COD_PROMOCAO = 17
        FLAG_TABELA = 18
        PER_DESCONTO = 19
        PER_DESCONTO2 = 20
        VLR_DESCONTO = 21
        VLR_DESCONTO2 = 22
        IDE_SEQFIS = 23
        PER_DESC_1 = 24
        PER_DESC_2 = 25
        PER_DESC_3 = 26
        VLR_DESC_1 = 27
        VLR_DESC_2 = 28
        VLR_DESC_3 = 29
        VLR_TOTAL_FINAL = 30
        COD_VENDEDOR = 31
        COD_ADMINISTRADOR = 32
        VLR_REEMBOLSO = 33
        NRO_CFOP = 34
        DSC_CFOP = 35
        VLR_IPI = 36
        PER_TRIBUTACAO = 37
        COD_SITUACAO = 38
        PER_SITUACAO = 39
        DSC_CLASSIFICACAO = 40
        PER_NACIONAL = 41
        PER_ESTADUAL = 42
        PER_MUNICIPAL = 43
        DSC_FONTE = 44
        DSC_CHAVE = 45
        COD_ORIGEM = 46
        COD_MVA = 47
        PER_MVA = 48
        COD_PIS = 49
        PER_PIS = 50
        COD_COFINS = 51
        PER_COFINS = 52
        DSC_CEST = 53
        FLAG_KIT = 54
        FLAG_MAXIMO = 55
        DESCONTO_MAXIMO = 56
        PORCENTO_DESCONTO = 57
        FLAG_DESCONTO = 58
        PER_LIM_DESCONTO_LINHA = 59
        FLAG_CONTROLE = 60
        COD_MS = 61
        COD_RECEITUARIO = 62
        COD_LINHA_PRODUTO = 63
        CURVA_ABCQ = 64
        CURVA_ABCV = 65
        CURVA_RANKQ = 66
        CURVA_RANKV = 67
        COD_ENDERECO_PRODUTO = 68
        PER_MARGEM = 69
        NRO_TROCA = 70
        QTD_UTILIZACAO_DIA = 71
        QTD_APLICACAO = 72
        COD_VIA_APLICACAO = 73
        NRO_LOTE = 74
        DTA_VENCIMENTO = 75
        DTA_FABRICACAO = 76
        NRO_CRM = 77
        DTA_RECEITA = 78
        COD_CID = 79
        COD_TIPO_DOCUMENTO = 80
        COD_ORGAO = 81
        DSC_PACIENTE = 82
        NRO_DOCUMENTO = 83
        UF_COMPRADOR = 84
        NRO_IDADE = 85
        FLG_SEXO = 86
        FLG_PROLONGADO = 87
        DSC_COMPRADOR = 88
        DSC_NOTIFICACAO = 89
        QTD_RECEITA = 90
        IDE_RECEITA = 91
        NRO_CEP = 92
        NOME_LOGRADOURO = 93
        NRO_IMOVEL = 94
        BAIRRO = 95
        MUNICIPIO = 96
        NRO_FONE = 97
        COD_CLIENTE = 98
        COD_DEPENDENTE = 99
        DSC_OBSERVACAO = 100
        DTA_TROCA = 101
        COD_LOJA_TROCA = 102
        COD_ALTERNATIVO = 103
        COD_FABRICANTE = 104
        DSC_FABRICANTE_FANTASIA = 105
        DSC_ENDERECO_PRODUTO = 106
        QTD_IMPRIME = 107
        NRO_MOV_LOTE = 108
        DTA_MOV_LOTE = 109
        DSC_TECNICO = 110
        PER_REDUCAO = 111
        DSC_OBSERVACAO_INTEGRACAO = 112
        DSC_NFE_MENSAGEM = 113
        NRO_CFOP_INTEGRACAO = 114
        codigo_loja_remota = 115
        VALOR_SUBSTITUICAO_RETIDA = 116
        VALOR_ICMS_RETIDA = 117
        VALOR_ICMS_SUBSTITUTO = 118

    End Enum

End Class
