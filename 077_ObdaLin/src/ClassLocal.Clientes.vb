' Each function sends one kind of record to the database opened by VerCaixa and reports success as
' a Boolean. All of them share the class-level _bIxrovel flag, _oConexaoIxrovel connection,
' _oComandoIxrovel command and _oAdo executor. Each call first runs VerCaixa, then overwrites the
' command's text (and, for single records, its parameters), and finally hands it to
' GenericExecSqlNonQuery. Because that one command object is rebuilt by every function, calls must
' run one at a time. Other errors are rethrown as a new Exception that carries the function name
' and the original message.
Imports Conexao
Imports Conexao.ADOSeven

Imports Auxiliares

Partial Public Class ClassLocal

#Region "Atualiza/Insere Tabelas"

#Region "Cadastro"

    ''' <summary>
    ''' Builds the client update from CommandSql.UpdateCliente with named parameters and returns
    ''' GenericExecSqlNonQuery's result. It returns False without touching the database when
    ''' VerCaixa fails. The empty ThreadAbortException catch does not stop the abort, because the
    ''' runtime raises that exception again at the end of the catch block.
    ''' </summary>
    Public Shared Function VerificaCliente(strCliente As ClassEstrutura.TB_CLIENTE) As Boolean
        VerificaCliente = False

        Try

            ' The connection check result is kept in the shared _bIxrovel. When it is False, the
            ' body is skipped and the initial False is returned.
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                ' The shared command is pointed at the connection again on each call, so it does
                ' not depend on what an earlier function left on it.
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateCliente()

                With _oComandoIxrovel.Parameters
                    ' Parameters left by the previous function on the shared command are removed
                    ' first. Otherwise the names would pile up across calls.
                    .Clear()
                    .AddWithValue("@CODCLIENTE", strCliente.sCOD_CLIENTE)
                    .AddWithValue("@BAIRRO", strCliente.sBAIRRO)
                    .AddWithValue("@CNPJCPF", strCliente.sCNPJ_CPF)
                    ' In VB a Nothing string compares equal to String.Empty, so both an empty and
                    ' an unset code become DBNull and are stored as NULL rather than as "".
                    .AddWithValue("@CODEXTERNO", IIf(strCliente.sCOD_EXTERNO <> String.Empty, strCliente.sCOD_EXTERNO, DBNull.Value))
                    .AddWithValue("@CODGRUPO", IIf(strCliente.sCOD_GRUPO <> String.Empty, strCliente.sCOD_GRUPO, DBNull.Value))
                    .AddWithValue("@CODLIMITADORDESCONTO", IIf(strCliente.sCOD_LIMITADOR_DESCONTO <> String.Empty, strCliente.sCOD_LIMITADOR_DESCONTO, DBNull.Value))
                    .AddWithValue("@CODLOJA", strCliente.sCOD_LOJA)
                    .AddWithValue("@CODPROMOCAO", IIf(strCliente.sCOD_PROMOCAO <> String.Empty, strCliente.sCOD_PROMOCAO, DBNull.Value))
                    .AddWithValue("@CODRESPONSAVEL", IIf(strCliente.sCOD_RESPONSAVEL <> String.Empty, strCliente.sCOD_RESPONSAVEL, DBNull.Value))
                    .AddWithValue("@CODSETOR", IIf(strCliente.sCOD_SETOR <> String.Empty, strCliente.sCOD_SETOR, DBNull.Value))
                    .AddWithValue("@CODSOBREPOSICAODESCONTO", IIf(strCliente.sCOD_SOBREPOSICAO_DESCONTO <> String.Empty, strCliente.sCOD_SOBREPOSICAO_DESCONTO, DBNull.Value))
                    .AddWithValue("@CODTIPOCLIENTE", strCliente.sCOD_TIPO_CLIENTE)
                    .AddWithValue("@CODTIPODESCONTO", IIf(strCliente.sCOD_TIPO_DESCONTO <> String.Empty, strCliente.sCOD_TIPO_DESCONTO, DBNull.Value))
                    .AddWithValue("@CODTIPODOCUMENTO", IIf(strCliente.sCOD_TIPO_DOCUMENTO <> String.Empty, strCliente.sCOD_TIPO_DOCUMENTO, DBNull.Value))
                    .AddWithValue("@CODUSER", IIf(strCliente.sCOD_USER <> String.Empty, strCliente.sCOD_USER, DBNull.Value))
                    .AddWithValue("@COMPLEMENTO", strCliente.sCOMPLEMENTO)
                    .AddWithValue("@DTAINCLUSAO", strCliente.sDTA_INCLUSAO)
                    ' Comparing a string with Nothing behaves like comparing with "", so a missing
                    ' or blank birth or due date is sent as DBNull.
                    .AddWithValue("@DTANASCIMENTO", IIf(strCliente.sDTA_NASCIMENTO <> Nothing, strCliente.sDTA_NASCIMENTO, DBNull.Value))
                    .AddWithValue("@DTAVENCIMENTO", IIf(strCliente.sDTA_VENCIMENTO <> Nothing, strCliente.sDTA_VENCIMENTO, DBNull.Value))
                    .AddWithValue("@FLAGDEBITOCUPOM", strCliente.sFLAG_DEBITO_CUPOM)
                    .AddWithValue("@FLAGFIXAPROMOCAO", strCliente.sFLAG_FIXA_PROMOCAO)
                    .AddWithValue("@FLAGGERACODDEPENDENTE ", strCliente.sFLAG_GERA_COD_DEPENDENTE)
                    .AddWithValue("@FLAGLIMITECREDITO", strCliente.sFLAG_LIMITE_CREDITO)
                    .AddWithValue("@FLAGMILHAGEM", strCliente.sFLAG_MILHAGEM)
                    .AddWithValue("@FLAGSEXO", strCliente.sFLAG_SEXO)
                    .AddWithValue("@FLAGTICKETSIMPLIFICADO", strCliente.sFLAG_TICKET_SIMPLIFICADO)
                    .AddWithValue("@FLAGVALORCORRIGIDO", strCliente.sFLAG_VALOR_CORRIGIDO)
                    .AddWithValue("@FLGPBM", strCliente.sFLG_PBM)
                    .AddWithValue("@INSCESTADUAL", strCliente.sINSC_ESTADUAL)
                    .AddWithValue("@MUNICIPIO", strCliente.sMUNICIPIO)
                    ' Apostrophes are removed from the trade name, street and company name. These
                    ' three fields must not be Nothing, because Replace on Nothing throws, and the
                    ' Catch then reports the client code. For example, "it's" is stored as "its".
                    .AddWithValue("@NOMEFANTASIA", strCliente.sNOME_FANTASIA.Replace("'", ""))
                    .AddWithValue("@NOMELOGRADOURO", strCliente.sNOME_LOGRADOURO.Replace("'", ""))
                    .AddWithValue("@NROCELULAR", strCliente.sNRO_CELULAR)
                    .AddWithValue("@NROCEP", strCliente.sNRO_CEP)
                    .AddWithValue("@NRODDD", strCliente.sNRO_DDD)
                    .AddWithValue("@NRODOCUMENTO", strCliente.sNRO_DOCUMENTO)
                    .AddWithValue("@NROFAX", strCliente.sNRO_FAX)
                    .AddWithValue("@NROFONE", strCliente.sNRO_FONE)
                    .AddWithValue("@PAIS", strCliente.sPAIS)
                    .AddWithValue("@RAZAOSOCIAL", strCliente.sRAZAO_SOCIAL.Replace("'", ""))
                    .AddWithValue("@SENHA", strCliente.sSENHA)
                    .AddWithValue("@STATUSCLIENTE", strCliente.sSTATUS_CLIENTE)
                    .AddWithValue("@UF", IIf(strCliente.sUF <> String.Empty, strCliente.sUF, DBNull.Value))
                    .AddWithValue("@COMISSAOENTREGA", strCliente.dCOMISSAO_ENTREGA)
                    .AddWithValue("@COMISSAOVENDA", strCliente.dCOMISSAO_VENDA)
                    .AddWithValue("@DESCONTO", strCliente.dDESCONTO)
                    .AddWithValue("@DIASBACKUP", strCliente.dDIAS_BACKUP)
                    .AddWithValue("@DIASCARENCIA", strCliente.dDIAS_CARENCIA)
                    .AddWithValue("@ENCARGOS", strCliente.dENCARGOS)
                    .AddWithValue("@JUROSDIA", strCliente.dJUROS_DIA)
                    ' The IIf arms are reversed compared with the other optional fields, but the
                    ' effect is the same: an empty or unset number goes as DBNull.
                    .AddWithValue("@NROIMOVEL", IIf(strCliente.sNRO_IMOVEL = String.Empty, DBNull.Value, strCliente.sNRO_IMOVEL))
                    .AddWithValue("@PERCTFATURA", strCliente.dPERCT_FATURA)
                    .AddWithValue("@VLRLIMITECREDITO", strCliente.dVLR_LIMITE_CREDITO)
                    .AddWithValue("@CODSUFRAMA", strCliente.sCOD_SUFRAMA)
                End With

                ' This single-record call passes False as the first flag. The batched functions
                ' below pass True, since their command text holds concatenated statements and no
                ' parameters.
                VerificaCliente = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, False, True)

            End If
        Catch err As Threading.ThreadAbortException

        Catch ex As Exception
            ' The client code is put in the message to identify the failing record. Only the text
            ' of the original exception is kept; it is not attached as an inner exception.
            Throw New Exception("Erro VerificaCliente (" & strCliente.sCOD_CLIENTE & ")" & vbNewLine & _
                                ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns each qualifying observation row into a statement from CommandSql.UpdateCliObs and
    ''' appends it to the shared command text. The text is sent in blocks rather than one row at a
    ''' time. It returns True when everything was sent, or when no row qualified. It returns False
    ''' when the connection check or any block fails; blocks sent before a failure stay applied.
    ''' </summary>
    Public Shared Function VerificaCliObs(dtObs As DataTable) As Boolean
        Dim logRet As Boolean
        Dim strObs As New ClassEstrutura.TB_CLI_OBS

        Try
            logRet = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                ' Clears statement text that an earlier call may have left, so it is not run again
                ' together with this batch.
                _oComandoIxrovel.CommandText = String.Empty

                For i As Integer = 0 To dtObs.Rows.Count - 1
                    With dtObs.Rows(i)
                        strObs = New ClassEstrutura.TB_CLI_OBS

                        ' A row with no client or no observation type is skipped entirely and adds
                        ' nothing to the batch.
                        If Not .Item("COD_CLIENTE") Is DBNull.Value AndAlso
                           Not .Item("COD_TIPO_OBS") Is DBNull.Value Then

                            ' Trim is called late-bound on the raw column value. These two columns
                            ' must therefore hold strings; the check above has already ruled out
                            ' DBNull.
                            strObs.sCOD_CLIENTE = .Item("COD_CLIENTE").trim
                            strObs.sCOD_TIPO_OBS = .Item("COD_TIPO_OBS").trim
                            ' ToString turns a DBNull store or text into an empty string, so those
                            ' columns may be null without failing.
                            strObs.sCOD_LOJA = .Item("COD_LOJA").ToString.Trim
                            strObs.sTEXTO = .Item("TEXTO").ToString.Trim.Replace("'", "")

                            ' Statements are concatenated into one text, so a block is sent to the
                            ' database in a single execution.
                            _oComandoIxrovel.CommandText += CommandSql.UpdateCliObs(strObs)

                        End If

                        'tuning: insere em blocos de 500 ao inves de um por um
                        If i > 0 AndAlso i Mod 500 = 0 AndAlso _oComandoIxrovel.CommandText <> String.Empty Then
                            ' A block is sent whenever i is a positive multiple of 500 and text
                            ' has built up. For 1200 rows this happens at i=500 (rows 0 to 500,
                            ' 501 rows) and at i=1000 (rows 501 to 1000). The remaining rows 1001
                            ' to 1199 are sent after the loop.
                            If Not _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, False, True) Then
                                logRet = False
                                ' Exit Function returns the current logRet of False. Blocks
                                ' already executed are not undone here.
                                Exit Function
                            Else
                                logRet = True
                                ' The text is emptied after a successful block so the next block
                                ' starts fresh and rows are not sent twice.
                                _oComandoIxrovel.CommandText = String.Empty
                            End If
                        End If

                    End With
                Next

                ' procura se ficou algo
                If _oComandoIxrovel.CommandText <> String.Empty Then
                    ' Sends the rows after the last 500 boundary. With fewer than 501 rows, this
                    ' is the only execution.
                    If Not _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, False, True) Then
                        logRet = False
                        Exit Function
                    End If
                End If

                ' This is reached also when the table is empty or every row was skipped, so
                ' "nothing to send" counts as success.
                logRet = True

            End If
        Catch err As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaCliobs" & vbNewLine & _
                                ex.Message)
        End Try

        Return logRet
    End Function

    ''' <summary>
    ''' Sends one alternative product code through CommandSql.UpdateCodigoAlternativo. Unlike the
    ''' client update, every value goes in as given, with no DBNull mapping for empty strings.
    ''' </summary>
    Public Shared Function VerificaCodAlternativo(strAlter As ClassEstrutura.TB_CODIGO_ALTERNATIVO) As Boolean
        Try
            VerificaCodAlternativo = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateCodigoAlternativo()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODPRODUTO", strAlter.sCOD_PRODUTO)
                    .AddWithValue("@CODALTERNATIVO", strAlter.sCOD_ALTERNATIVO)
                    .AddWithValue("@DSCALTERNATIVO", strAlter.sDSC_ALTERNATIVO)
                    .AddWithValue("@CODFABRICANTE", strAlter.sCOD_FABRICANTE)
                    .AddWithValue("@CODLOJA", strAlter.sCOD_LOJA)
                    .AddWithValue("@STATUSALTERNATIVO", strAlter.sSTATUS_ALTERNATIVO)
                End With

                ' The fourth flag is True here, as in VerificaCofins and VerificaConsultaCheque,
                ' and False for the client and configuration updates.
                VerificaCodAlternativo = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

            End If
        Catch err As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaCodAlternativo" & vbNewLine & _
                                ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends one COFINS record (code, percentage and flag) as parameters, following the same
    ''' connect, clear, fill and execute order as the other single-record functions.
    ''' </summary>
    Public Shared Function VerificaCofins(strCofins As ClassEstrutura.TB_COFINS) As Boolean
        Try
            VerificaCofins = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateCofins()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODCOFINS", strCofins.sCOD_COFINS)
                    .AddWithValue("@PERCOFINS", strCofins.dPER_COFINS)
                    .AddWithValue("@FLAGCOFINS", strCofins.sFLAG_COFINS)
                End With

                VerificaCofins = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

            End If
        Catch err As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaCofins" & vbNewLine & _
                                ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends one configuration entry, keyed by store, section and key, with its type, value, user
    ''' and terminal. All fields are passed as given.
    ''' </summary>
    Public Shared Function VerificaConfiguracao(strConfiguracao As ClassEstrutura.TB_CONFIGURACAO) As Boolean
        Try
            VerificaConfiguracao = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateConfiguracao()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", strConfiguracao.sCOD_LOJA)
                    .AddWithValue("@DSCSECAO", strConfiguracao.sDSC_SECAO)
                    .AddWithValue("@DSCCHAVE", strConfiguracao.sDSC_CHAVE)
                    .AddWithValue("@FLGTIPO", strConfiguracao.sFLG_TIPO)
                    .AddWithValue("@DSCVALOR", strConfiguracao.sDSC_VALOR)
                    .AddWithValue("@CODUSUARIOSISTEMA", strConfiguracao.sCOD_USUARIO_SISTEMA)
                    .AddWithValue("@CODTERMINAL", strConfiguracao.sCOD_TERMINAL)
                End With

                VerificaConfiguracao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, False, True)

            End If
        Catch err As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaConfiguracao" & vbNewLine & _
                                ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends one cheque-check record. The description, status and store code become DBNull when
    ''' empty or Nothing.
    ''' </summary>
    Public Shared Function VerificaConsultaCheque(strConsulta As ClassEstrutura.TB_CONSULTA_CHEQUE) As Boolean
        Try
            VerificaConsultaCheque = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateConsultaCheque()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODCONSULTACHEQUE", strConsulta.sCOD_CONSULTA_CHEQUE)
                    .AddWithValue("@DSCCONSULTACHEQUE", IIf(strConsulta.sDSC_CONSULTA_CHEQUE <> String.Empty, strConsulta.sDSC_CONSULTA_CHEQUE, DBNull.Value))
                    .AddWithValue("@STATUSCONSULTACHEQUE", IIf(strConsulta.sSTATUS_CONSULTA_CHEQUE <> String.Empty, strConsulta.sSTATUS_CONSULTA_CHEQUE, DBNull.Value))
                    .AddWithValue("@CODLOJA", IIf(strConsulta.sCOD_LOJA <> String.Empty, strConsulta.sCOD_LOJA, DBNull.Value))
                End With

                VerificaConsultaCheque = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

            End If
        Catch err As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaConsultaCheque" & vbNewLine & _
                                ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds two statements from a single row: one from UpdateConsumidorPrinc for the main
    ''' consumer and one from UpdateConsumidorSec for its store-level data. Both are sent together
    ''' in one execution. If the row lacks a client or consumer code, nothing is built and the
    ''' function returns True without executing anything.
    ''' </summary>
    Public Shared Function VerificaConsumidor(drDep As DataRow) As Boolean
        Dim logRet As Boolean
        Dim strConsPrinc As New ClassEstrutura.TB_CONSUMIDOR_PRINC
        Dim strConsSec As New ClassEstrutura.TB_CONSUMIDOR_SEC

        Try
            logRet = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                ' The shared command text is emptied first, so only this row's two statements are
                ' sent.
                _oComandoIxrovel.CommandText = String.Empty

                With drDep
                    strConsPrinc = New ClassEstrutura.TB_CONSUMIDOR_PRINC
                    If Not .Item("COD_CLIENTE") Is DBNull.Value AndAlso
                       Not .Item("COD_CONSUMIDOR") Is DBNull.Value Then

                        strConsPrinc.sCOD_CLIENTE = .Item("COD_CLIENTE").trim
                        ' The consumer code is assigned without Trim here, while the store-level
                        ' copy below is trimmed.
                        strConsPrinc.sCOD_CONSUMIDOR = .Item("COD_CONSUMIDOR")
                        strConsPrinc.sCOD_GRUPO = .Item("COD_GRUPO").ToString.Trim
                        strConsPrinc.sCOD_SETOR = .Item("COD_SETOR").ToString.Trim
                        strConsPrinc.sCOMPL_LOGR = .Item("COMPL_LOGR").ToString.Trim.Replace("'", "")
                        strConsPrinc.sCPF = .Item("CPF").ToString.Trim
                        ' Each date is converted with _oData.DToS only when present. Otherwise the
                        ' field keeps whatever a new TB_CONSUMIDOR_PRINC holds.
                        If Not .Item("DTA_ADMISSAO") Is DBNull.Value Then strConsPrinc.sDTA_ADMISSAO = _oData.DToS(CDate(.Item("DTA_ADMISSAO")))
                        If Not .Item("DTA_CADASTRO") Is DBNull.Value Then strConsPrinc.sDTA_CADASTRO = _oData.DToS(CDate(.Item("DTA_CADASTRO")))
                        If Not .Item("DTA_GENERICA") Is DBNull.Value Then strConsPrinc.sDTA_GENERICA = _oData.DToS(CDate(.Item("DTA_GENERICA")))
                        strConsPrinc.sFLAG_MILHAGEM = .Item("FLAG_MILHAGEM").ToString.Trim
                        strConsPrinc.sMUNICIPIO = .Item("MUNICIPIO").ToString.Trim.Replace("'", "")
                        strConsPrinc.sNOME_LOGRADOURO = .Item("NOME_LOGRADOURO").ToString.Trim.Replace("'", "")
                        strConsPrinc.sNRO_CEP = .Item("NRO_CEP").ToString.Trim
                        strConsPrinc.sNRO_FONE = .Item("NRO_FONE").ToString.Trim
                        strConsPrinc.sTIPO_DATA = .Item("TIPO_DATA").ToString.Trim
                        strConsPrinc.sUF = .Item("UF").ToString.Trim
                        strConsPrinc.sNRO_IMOVEL = .Item("NRO_IMOVEL").ToString.Trim.Replace("'", "").ToString.Trim

                        ' The main consumer statement is appended before the store-level one, so
                        ' within the single execution it comes first.
                        _oComandoIxrovel.CommandText += CommandSql.UpdateConsumidorPrinc(strConsPrinc)

                        'Loja
                        strConsSec = New ClassEstrutura.TB_CONSUMIDOR_SEC
                        ' Trim is again called late-bound on the raw values, which the earlier
                        ' check guarantees are not DBNull.
                        strConsSec.sCOD_CLIENTE = .Item("COD_CLIENTE").trim()
                        strConsSec.sCOD_CONSUMIDOR = .Item("COD_CONSUMIDOR").trim()
                        strConsSec.sCOD_LOJA = .Item("COD_LOJA").ToString.Trim
                        strConsSec.sCOD_CONSUMIDOR_RELAC = .Item("COD_CONSUMIDOR_RELAC").ToString.Trim
                        strConsSec.sNOME_CONSUMIDOR = .Item("NOME_CONSUMIDOR").ToString.Trim.Replace("'", "")
                        strConsSec.sCOD_TIPO_CONSUMIDOR = .Item("COD_TIPO_CONSUMIDOR").ToString.Trim
                        strConsSec.sOBSERVACAO = .Item("OBSERVACAO").ToString.Trim.Replace("'", "")
                        strConsSec.sFLAG_BLOQUEIO = .Item("FLAG_BLOQUEIO").ToString.Trim
                        strConsSec.sFLAG_LIMITE = .Item("FLAG_LIMITE").ToString.Trim
                        strConsSec.sFLAG_MILHAGEM = .Item("FLAG_MILHAGEM").ToString.Trim
                        strConsSec.sFLAG_SEXO = .Item("FLAG_SEXO").ToString.Trim
                        strConsSec.sCOD_DEPENDENTE = .Item("COD_DEPENDENTE").ToString.Trim
                        ' The credit limit is assigned straight from the column, with no null
                        ' check or ToString as the text fields have.
                        strConsSec.dVLR_LIMITE = .Item("VLR_LIMITE")

                        _oComandoIxrovel.CommandText += CommandSql.UpdateConsumidorSec(strConsSec)

                    End If
                End With

                ' procura se ficou algo
                If _oComandoIxrovel.CommandText <> String.Empty Then
                    ' One call runs both appended statements. A False result returns False and
                    ' skips the success flag below.
                    If Not _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, False, True) Then
                        logRet = False
                        Exit Function
                    End If
                End If

                ' Success is reported after the statements run, or when the row had no keys and
                ' nothing was built.
                logRet = True
            End If
        Catch err As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaConsumidor" & vbNewLine & _
                                ex.Message)
        End Try

        Return logRet
    End Function

#End Region

#End Region

End Class
