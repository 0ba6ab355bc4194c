' Writes fiscal and catalogue records (MVA, NF-e, NF-e registration, invoice, stock occurrence,
' fiscal operation, document origin, PBM) to the database, and reads one NCM query into a table.
' Every method runs the same sequence on class-level shared state. VerCaixa prepares
' _oConexaoIxrovel and _oComandoIxrovel and its outcome goes into _bIxrovel. Only when that is
' True does the method set the SQL from CommandSql, clear and refill the parameters, and hand the
' command to _oAdo. Because the command object is shared, two calls running at once would
' overwrite each other's text and parameters. Errors other than thread aborts come back as a new
' Exception carrying the method name and the original message.
Imports ObdaLin.ClassEstrutura
Imports Auxiliares
Imports Conexao

Partial Public Class ClassLocal
#Region "Declarações"
#End Region

#Region "Metodos Private"
    ''' <summary>
    ''' Sends one MVA record using the statement from CommandSql.UpdateMVA, binding code,
    ''' description, store and both percentage fields by name. It returns False without touching the
    ''' database when VerCaixa reports no usable connection. Otherwise it returns whatever
    ''' GenericExecSqlNonQuery reports.
    ''' </summary>
    Public Shared Function VerificaMVA(strMVA As TB_MVA) As Boolean
        Dim bResult As Boolean

        ' The first Catch keeps a ThreadAbortException out of the general handler so it is not
        ' wrapped. The runtime raises it again when that Catch block ends, so the Return below is
        ' not reached in that case.
        Try
            bResult = False
            ' VerCaixa receives the shared connection and command by argument. Its result is
            ' stored in the shared _bIxrovel, so that flag always holds the outcome of the most
            ' recent check made by any method here.
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                ' The connection is assigned on every call because the command object is reused by
                ' all methods in this class.
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateMVA()

                With _oComandoIxrovel.Parameters
                    ' Clear is required because the command is shared. Without it, parameters left
                    ' from the previous call would remain and AddWithValue would add a second
                    ' parameter with the same name.
                    .Clear()
                    .AddWithValue("@CODMVA", strMVA.sCOD_MVA)
                    .AddWithValue("@DSCMVA", strMVA.sDSC_MVA)
                    .AddWithValue("@CODLOJA", strMVA.sCOD_LOJA)
                    .AddWithValue("@PERESTADUAL", strMVA.dPER_ESTADUAL)
                    .AddWithValue("@PERINTERESTADUAL", strMVA.dPER_INTER_ESTADUAL)
                End With

                ' The Boolean returned here is the method's only success signal. A failed check in
                ' VerCaixa leaves bResult at False.
                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' The new exception carries only the message text. The original exception is not
            ' attached as InnerException, so its type and stack trace do not reach the caller.
            Throw New Exception("Erro VerificaMVA" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Fills dtNcm with the rows returned by CommandSql.Ncm_Duplicado. It returns True only when
    ''' the read succeeded and produced at least one row. Because dtNcm is ByRef, the caller's
    ''' variable is replaced by the new table, but only when VerCaixa succeeded; otherwise the
    ''' caller keeps its old table.
    ''' </summary>
    Public Shared Function VerificaNcmDup(ByRef dtNcm As DataTable) As Boolean
        Dim bResult As Boolean = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                ' A fresh table is created on every call, so rows from an earlier call never mix
                ' with the new result.
                dtNcm = New DataTable
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.Ncm_Duplicado()
                ' AndAlso short-circuits, so Rows.Count is read only after GenericReadSql reports
                ' success. A successful read with zero rows still yields False.
                bResult = _oAdo.GenericReadSql(dtNcm, _oComandoIxrovel, False, Nothing, True) AndAlso dtNcm.Rows.Count > 0
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaNcmDup" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Runs CommandSql.InserirNfe with the NF-e number, store, status, series, model and system
    ''' user taken from strNfe. Empty values are bound unchanged rather than converted to NULL.
    ''' </summary>
    Public Shared Function VerificaNfe(strNfe As TB_NFE) As Boolean
        Dim bResult As Boolean

        Try
            bResult = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                ' Connection is not reassigned in this method, so the command runs on whatever
                ' connection it already carries after VerCaixa and earlier calls.
                _oComandoIxrovel.CommandText = CommandSql.InserirNfe()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@NRONFE", strNfe.sNRO_NFE)
                    .AddWithValue("@CODLOJA", strNfe.sCOD_LOJA)
                    .AddWithValue("@STSNFE", strNfe.sSTS_NFE)
                    .AddWithValue("@NROSERIE", strNfe.sNRO_SERIE)
                    .AddWithValue("@NROMODELO", strNfe.sNRO_MODELO)
                    .AddWithValue("@CODUSUARIOSISTEMA", strNfe.sCOD_USUARIO_SISTEMA)
                End With

                ' The second argument passed to GenericExecSqlNonQuery is True here, while every
                ' other method passes False. Its effect is decided inside that helper.
                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaNfe" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Updates an NF-e registration record through CommandSql.UpdateNFE_CAD. The return type is
    ''' Object holding False or the helper's result, so callers receive a boxed Boolean.
    ''' </summary>
    Public Shared Function VerificaNFE_CAD(strTabela As TB_NFE_CAD) As Object
        Dim bResult As Object = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateNFE_CAD()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODNFE", strTabela.sCOD_NFE)
                    .AddWithValue("@DSCDESCRICAO", strTabela.sDSC_DESCRICAO)
                    ' IIf returns Object and evaluates both branches. VB string comparison treats
                    ' Nothing as equal to an empty string, so a description of either "" or
                    ' Nothing is sent as DBNull and the column receives NULL.
                    .AddWithValue("@DSCNFE", IIf(strTabela.sDSC_NFE <> String.Empty, strTabela.sDSC_NFE, DBNull.Value))
                    .AddWithValue("@STATUSNFE", IIf(strTabela.sSTATUS_NFE <> String.Empty, strTabela.sSTATUS_NFE, DBNull.Value))
                    .AddWithValue("@CODLOJA", IIf(strTabela.sCOD_LOJA <> String.Empty, strTabela.sCOD_LOJA, DBNull.Value))
                End With

                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaNFE_CAD" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Updates an invoice header through CommandSql.UpdateNota and then runs the SQL in sItens
    ''' within the same command execution. It binds every field of strNota by name. Optional text
    ''' fields become NULL when empty, while numeric fields are always sent as given.
    ''' </summary>
    Public Shared Function VerificaNota(strNota As TB_NOTA, sItens As String) As Boolean
        Dim bResult As Boolean

        Try
            bResult = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateNota()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", strNota.sCOD_LOJA)
                    .AddWithValue("@DTAHRANOTA", strNota.sDTA_HRA_NOTA)
                    .AddWithValue("@NROCNPJ", strNota.sNRO_CNPJ)
                    .AddWithValue("@NRONOTA", strNota.sNRO_NOTA)
                    ' Freight code, machine code and system user become NULL when empty. The other
                    ' text fields, such as CNPJ or address, are sent even when they are empty
                    ' strings.
                    .AddWithValue("@CODFRETE", IIf(strNota.sCOD_FRETE <> String.Empty, strNota.sCOD_FRETE, DBNull.Value))
                    .AddWithValue("@CODMAQ", IIf(strNota.sCOD_MAQ <> String.Empty, strNota.sCOD_MAQ, DBNull.Value))
                    .AddWithValue("@CODRELACIONA", strNota.sCOD_RELACIONA)
                    .AddWithValue("@CODUSUARIOSISTEMA", IIf(strNota.sCOD_USUARIO_SISTEMA <> String.Empty, strNota.sCOD_USUARIO_SISTEMA, DBNull.Value))
                    .AddWithValue("@DSCADICIONAL", strNota.sDSC_ADICIONAL)
                    .AddWithValue("@DSCBAIRRO", strNota.sDSC_BAIRRO)
                    .AddWithValue("@DSCCOMPLEMENTOTRANS", strNota.sDSC_COMPLEMENTO_TRANS)
                    .AddWithValue("@DSCENDERECOTRANS", strNota.sDSC_ENDERECO_TRANS)
                    .AddWithValue("@DSCFANTASIATRANS", strNota.sDSC_FANTASIA_TRANS)
                    .AddWithValue("@DSCINSCRICAOTRANS", strNota.sDSC_INSCRICAO_TRANS)
                    .AddWithValue("@DSCMARCATRANS", strNota.sDSC_MARCA_TRANS)
                    .AddWithValue("@DSCMUNICIPIOTRANS", strNota.sDSC_MUNICIPIO_TRANS)
                    ' These fields are compared with Nothing, so any value equal to its type's
                    ' default (an empty string for a String) is sent as NULL instead.
                    .AddWithValue("@DTAEMISSAO", IIf(strNota.sDTA_EMISSAO <> Nothing, strNota.sDTA_EMISSAO, DBNull.Value))
                    .AddWithValue("@DTAVENCIMENTO", IIf(strNota.sDTA_VENCIMENTO <> Nothing, strNota.sDTA_VENCIMENTO, DBNull.Value))
                    .AddWithValue("@FLAGRELACIONA", strNota.sFLAG_RELACIONA)
                    .AddWithValue("@FLAGSITUACAO", strNota.sFLAG_SITUACAO)
                    .AddWithValue("@FLAGOPERACAO", strNota.sFLAG_OPERACAO)
                    .AddWithValue("@IDEPEDIDO", IIf(strNota.sIDE_PEDIDO <> Nothing, strNota.sIDE_PEDIDO, DBNull.Value))
                    .AddWithValue("@KEYELETRONICA", strNota.sKEY_ELETRONICA)
                    .AddWithValue("@KEYVALIDACAO", strNota.sKEY_VALIDACAO)
                    .AddWithValue("@NROCEP", strNota.sNRO_CEP)
                    .AddWithValue("@NROCFOP", strNota.sNRO_CFOP)
                    .AddWithValue("@NROCNPJTRANS", strNota.sNRO_CNPJ_TRANS)
                    .AddWithValue("@NROFONETRANS", strNota.sNRO_FONE_TRANS)
                    .AddWithValue("@NROMODELO", strNota.sNRO_MODELO)
                    .AddWithValue("@NROPERIODO", IIf(strNota.sNRO_PERIODO <> Nothing, strNota.sNRO_PERIODO, DBNull.Value))
                    .AddWithValue("@NROSERIE", strNota.sNRO_SERIE)
                    .AddWithValue("@NROSSERIE", strNota.sNRO_SSERIE)
                    .AddWithValue("@NROTRANS", strNota.sNRO_TRANS)
                    .AddWithValue("@PLCVEICULO", strNota.sPLC_VEICULO)
                    .AddWithValue("@UFENDERECO", strNota.sUF_ENDERECO)
                    .AddWithValue("@UFNOTA", strNota.sUF_NOTA)
                    .AddWithValue("@UFTRANS", strNota.sUF_TRANS)
                    ' Quantities and amounts are bound directly. A zero reaches the database as
                    ' zero, never as NULL.
                    .AddWithValue("@QTAITENS", strNota.dQTA_ITENS)
                    .AddWithValue("@QTAPARCELA", strNota.dQTA_PARCELA)
                    .AddWithValue("@QTAPESOBRUTO", strNota.dQTA_PESO_BRUTO)
                    .AddWithValue("@QTAPESOLIQUIDO", strNota.dQTA_PESO_LIQUIDO)
                    .AddWithValue("@QTAPRODUTO", strNota.dQTA_PRODUTO)
                    .AddWithValue("@QTATRANS", strNota.dQTA_TRANS)
                    .AddWithValue("@VLRBASE", strNota.dVLR_BASE)
                    .AddWithValue("@VLRBASERETIDA", strNota.dVLR_BASE_RETIDA)
                    .AddWithValue("@VLRBRUTO", strNota.dVLR_BRUTO)
                    .AddWithValue("@VLRDESCONTO", strNota.dVLR_DESCONTO)
                    .AddWithValue("@VLRDESCONTOGERAL", strNota.dVLR_DESCONTO_GERAL)
                    .AddWithValue("@VLRDESPESAS", strNota.dVLR_DESPESAS)
                    .AddWithValue("@VLRFRETE", strNota.dVLR_FRETE)
                    .AddWithValue("@VLRFRETETRANS", strNota.dVLR_FRETE_TRANS)
                    .AddWithValue("@VLRICMS", strNota.dVLR_ICMS)
                    .AddWithValue("@VLRIPI", strNota.dVLR_IPI)
                    .AddWithValue("@VLRISENTO", strNota.dVLR_ISENTO)
                    .AddWithValue("@VLRLIQUIDO", strNota.dVLR_LIQUIDO)
                    .AddWithValue("@VLRNOTA", strNota.dVLR_NOTA)
                    .AddWithValue("@VLROUTROS", strNota.dVLR_OUTROS)
                    .AddWithValue("@VLRPARCELA", strNota.dVLR_PARCELA)
                    .AddWithValue("@VLRREPASSE", strNota.dVLR_REPASSE)
                    .AddWithValue("@VLRSEGU", strNota.dVLR_SEGU)
                    .AddWithValue("@VLRSUBSTITUICAO", strNota.dVLR_SUBSTITUICAO)
                    .AddWithValue("@VLRSUBSTITUIDO", strNota.dVLR_SUBSTITUIDO)
                End With

                ' sItens is appended verbatim after the parameters are bound, so it must be
                ' complete SQL text. Its statements can use the same @ parameters and run in the
                ' same batch as the update. An empty sItens leaves only the header statement.
                _oComandoIxrovel.CommandText &= sItens
                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaNota" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Writes a stock occurrence record (code, description, type and two flags) through
    ''' CommandSql.UpdateOcoEstoque, using the same check, bind and execute sequence as the other
    ''' methods.
    ''' </summary>
    Public Shared Function VerificaOcorrenciaEst(strOco As TB_OCORRENCIA_ESTOQUE) As Boolean
        Dim bResult As Boolean

        Try
            bResult = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateOcoEstoque()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODOCORRENCIAESTOQUE", strOco.sCOD_OCORRENCIA_ESTOQUE)
                    .AddWithValue("@DSCOCORRENCIAESTOQUE", strOco.sDSC_OCORRENCIA_ESTOQUE)
                    .AddWithValue("@TIPOCORRENCIAESTOQUE", strOco.sTIP_OCORRENCIA_ESTOQUE)
                    .AddWithValue("@FLAGOPERACAO", strOco.sFLAG_OPERACAO)
                    .AddWithValue("@FLAGPSICO", strOco.sFLAG_PSICO)
                End With

                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaOcorrenciaEst" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Copies one DataRow into a TB_OPERACAO_FISCAL structure, binds its fields as parameters and
    ''' runs CommandSql.UpdateOperacaoFiscal. It returns an Object holding False or the helper's
    ''' result.
    ''' </summary>
    Public Shared Function VerificaOperacaoFiscal(drFiscal As DataRow) As Object
        Dim strFiscal As New TB_OPERACAO_FISCAL
        Dim bResult As Object = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                ' DataRow.Item throws ArgumentException when a named column is absent from the
                ' row. The general Catch wraps that exception, so the row must carry every column
                ' listed here.
                With drFiscal
                    strFiscal.sCOD_CLASSIFICACAO = .Item("COD_CLASSIFICACAO")
                    ' ToString turns a DBNull column into an empty string. For example, a NULL
                    ' COD_ORIGEM becomes "" here, and the IIf below then sends it as DBNull again.
                    strFiscal.sIDE_CFOP = .Item("COD_CFOP").ToString
                    strFiscal.sCOD_TRIBUTACAO = .Item("COD_TRIBUTACAO")
                    strFiscal.sCOD_SITUACAO = .Item("COD_SITUACAO")
                    strFiscal.sFLG_TIPO_OPERACAO = .Item("FLG_TIPO_OPERACAO")
                    strFiscal.sFLG_OPERACAO = .Item("FLG_OPERACAO")
                    strFiscal.sCOD_LOJA = .Item("COD_LOJA")
                    strFiscal.sFLG_CGCPF = .Item("FLG_CGCPF")
                    strFiscal.sCOD_ORIGEM = .Item("COD_ORIGEM").ToString
                    strFiscal.sCOD_MVA = .Item("COD_MVA").ToString
                    strFiscal.sFLG_PRINCIPAL = .Item("FLG_PRINCIPAL").ToString
                    strFiscal.sFLG_ESTADO = .Item("FLG_ESTADO").ToString
                    strFiscal.sDSC_OPERACAO = .Item("DSC_OPERACAO").ToString
                    strFiscal.sFLG_DEFAULT = .Item("FLG_DEFAULT").ToString
                    strFiscal.sCOD_PIS = .Item("COD_PIS").ToString
                    strFiscal.sFLG_PIS = .Item("FLG_PIS").ToString
                    strFiscal.sFLG_DEFAULT = .Item("FLG_DEFAULT").ToString
                    strFiscal.sCOD_COFINS = .Item("COD_COFINS").ToString
                    strFiscal.sFLG_COFINS = .Item("FLG_COFINS").ToString
                    strFiscal.dPER_TRIBUTACAO = .Item("PER_TRIBUTACAO")
                    strFiscal.dPER_SITUACAO = .Item("PER_SITUACAO")
                    strFiscal.dVLR_IPI = .Item("VLR_IPI")
                    strFiscal.dPER_DESONERADO = .Item("PER_DESONERADO")
                    strFiscal.sFLG_DESONERADO = .Item("FLG_DESONERADO")
                End With


                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODCLASSIFICACAO", strFiscal.sCOD_CLASSIFICACAO)
                    .AddWithValue("@CODCFOP", strFiscal.sIDE_CFOP)
                    .AddWithValue("@CODTRIBUTACAO", strFiscal.sCOD_TRIBUTACAO)
                    .AddWithValue("@CODSITUACAO", strFiscal.sCOD_SITUACAO)
                    .AddWithValue("@FLGTIPOOPERACAO", strFiscal.sFLG_TIPO_OPERACAO)
                    .AddWithValue("@FLGOPERACAO", strFiscal.sFLG_OPERACAO)
                    .AddWithValue("@FLGCGCPF", strFiscal.sFLG_CGCPF)
                    .AddWithValue("@CODLOJA", strFiscal.sCOD_LOJA)
                    .AddWithValue("@CODORIGEM", IIf(strFiscal.sCOD_ORIGEM <> String.Empty, strFiscal.sCOD_ORIGEM, DBNull.Value))
                    .AddWithValue("@CODMVA", IIf(strFiscal.sCOD_MVA <> String.Empty, strFiscal.sCOD_MVA, DBNull.Value))
                    ' FLG_PRINCIPAL is the only optional field that falls back to a value instead
                    ' of NULL. An empty or DBNull column is stored as "N".
                    .AddWithValue("@FLGPRINCIPAL", IIf(strFiscal.sFLG_PRINCIPAL <> String.Empty, strFiscal.sFLG_PRINCIPAL, "N"))
                    .AddWithValue("@FLGESTADO", IIf(strFiscal.sFLG_ESTADO <> String.Empty, strFiscal.sFLG_ESTADO, DBNull.Value))
                    .AddWithValue("@DSCOPERACAO", IIf(strFiscal.sDSC_OPERACAO <> String.Empty, strFiscal.sDSC_OPERACAO, DBNull.Value))
                    .AddWithValue("@FLGDEFAULT", IIf(strFiscal.sFLG_DEFAULT <> String.Empty, strFiscal.sFLG_DEFAULT, DBNull.Value))
                    .AddWithValue("@CODPIS", IIf(strFiscal.sCOD_PIS <> String.Empty, strFiscal.sCOD_PIS, DBNull.Value))
                    .AddWithValue("@FLGPIS", IIf(strFiscal.sFLG_PIS <> String.Empty, strFiscal.sFLG_PIS, DBNull.Value))
                    .AddWithValue("@CODCOFINS", IIf(strFiscal.sCOD_COFINS <> String.Empty, strFiscal.sCOD_COFINS, DBNull.Value))
                    .AddWithValue("@FLGCOFINS", IIf(strFiscal.sFLG_COFINS <> String.Empty, strFiscal.sFLG_COFINS, DBNull.Value))
                    ' The percentages, the IPI value and FLG_DESONERADO are bound without any
                    ' empty-to-NULL mapping.
                    .AddWithValue("@PERTRIBUTACAO", strFiscal.dPER_TRIBUTACAO)
                    .AddWithValue("@PERSITUACAO", strFiscal.dPER_SITUACAO)
                    .AddWithValue("@VLRIPI", strFiscal.dVLR_IPI)
                    .AddWithValue("@PERDESONERADO", strFiscal.dPER_DESONERADO)
                    .AddWithValue("@FLGDESONERADO", strFiscal.sFLG_DESONERADO)
                End With

                ' CommandText is set after the parameters here. The order does not matter because
                ' both are only read when the command executes.
                _oComandoIxrovel.CommandText = CommandSql.UpdateOperacaoFiscal()
                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaOperacaoFiscal" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Writes a document origin (code and description) through CommandSql.UpdateOrigemDocumento and
    ''' returns the helper's Boolean, or False when VerCaixa fails.
    ''' </summary>
    Public Shared Function VerificaOrigemDoc(strDoc As TB_ORIGEM_DOCUMENTO) As Boolean
        Dim bResult As Boolean = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateOrigemDocumento()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODORIGEMDOCUMENTO", strDoc.sCOD_ORIGEM_DOCUMENTO)
                    .AddWithValue("@DSCORIGEMDOCUMENTO", strDoc.sDSC_ORIGEM_DOCUMENTO)
                End With

                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaOrigemDoc" & vbNewLine & ex.Message)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Writes a PBM record (code, description and status) through CommandSql.UpdatePbm, using the
    ''' shared command. Its failure handling matches the other methods.
    ''' </summary>
    Public Shared Function VerificaPBM(strPbm As TB_PBM) As Boolean
        Dim bResult As Boolean = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdatePbm()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODPBM", strPbm.sCOD_PBM)
                    .AddWithValue("@DSCPBM", strPbm.sDSC_PBM)
                    .AddWithValue("@STATUSPBM", strPbm.sSTATUS_PBM)
                End With

                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaPBM" & vbNewLine & ex.Message)
        End Try

        ' This is False when VerCaixa reported no connection; otherwise it is the value
        ' GenericExecSqlNonQuery produced.
        Return bResult
    End Function
#End Region
End Class
