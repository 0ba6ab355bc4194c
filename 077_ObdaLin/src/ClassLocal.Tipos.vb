' Writes one record per call from a ClassEstrutura structure into the database using SQL supplied
' by CommandSql, and ZeraAlternativo runs one statement scoped to the current store. Each method
' follows the same path. VerCaixa is asked whether the shared connection and command may be used,
' and the shared command is pointed at the connection and given its SQL text. Its parameters are
' then rebuilt from the structure, and _oAdo.GenericExecSqlNonQuery runs it and supplies the
' Boolean result. The connection, the command and the _bIxrovel flag are shared fields, so each
' call overwrites what the previous call left on the command. Failures surface as a new Exception
' whose message starts with "Erro" and the method name.
Imports System.ServiceModel
Imports ClsSeCommerce
Imports Conexao.ADOSeven
Imports Integracao
Imports Integracao.Entidades

Partial Public Class ClassLocal

#Region "Variaveis Publicas ou alem do escopo do DN"
#End Region

#Region "Métodos"

    ''' <summary>
    ''' Declared without a return type, so callers receive the Boolean boxed as Object. The result
    ''' is False when VerCaixa refuses the connection; otherwise it is whatever
    ''' GenericExecSqlNonQuery reports for the UpdateReceituario statement.
    ''' </summary>
    Public Shared Function VerificaReceituario(strRec As ClassEstrutura.TB_RECEITUARIO)
        VerificaReceituario = False
        Try

            ' VerCaixa receives the shared connection and command and returns whether they can be
            ' used. Its answer is stored in the shared _bIxrovel field, which every method here
            ' overwrites before touching the command.
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                ' The connection is assigned again on every call because the same command object
                ' serves every method in this class.
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateReceituario()

                With _oComandoIxrovel.Parameters
                    ' Parameters added by the previous call are still attached to the shared
                    ' command, so clearing first leaves only this statement's values.
                    .Clear()
                    .AddWithValue("@CODRECEITUARIO", strRec.sCOD_RECEITUARIO)
                    .AddWithValue("@DSCRECEITUARIO", strRec.sDSC_RECEITUARIO)
                    ' IIf sends DBNull for an empty user code. VB string comparison treats Nothing
                    ' as equal to String.Empty, so a Nothing field also becomes NULL. For example,
                    ' sCOD_USUARIO_SISTEMA = "" binds NULL, while "12" binds "12". The store code
                    ' below follows the same rule.
                    .AddWithValue("@CODUSUARIOSISTEMA", IIf(strRec.sCOD_USUARIO_SISTEMA <> String.Empty, strRec.sCOD_USUARIO_SISTEMA, DBNull.Value))
                    .AddWithValue("@CODLOJA", IIf(strRec.sCOD_LOJA <> String.Empty, strRec.sCOD_LOJA, DBNull.Value))
                End With

                ' The four flags are passed to _oAdo unchanged, and the value it returns becomes
                ' this function's result.
                VerificaReceituario = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' The new exception carries only the original message, prefixed by the method name and
            ' a line break. The original exception type and stack trace are not attached to it.
            Throw New Exception("Erro VerificaReceituario" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes one reduction row keyed by product, store and UF through UpdateReducao; with no
    ''' declared return type, the result comes back as Object. The empty ThreadAbortException
    ''' handler keeps a thread abort out of the wrapping handler below, and the runtime raises the
    ''' abort again once that handler ends.
    ''' </summary>
    Public Shared Function VerificaReducao(strRed As ClassEstrutura.TB_REDUCAO)
        VerificaReducao = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateReducao()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODPRODUTO", strRed.sCOD_PRODUTO)
                    .AddWithValue("@CODLOJA", strRed.sCOD_LOJA)
                    ' The reduction percentage is bound without any check, so 0 is stored as 0
                    ' rather than NULL.
                    .AddWithValue("@PERREDUCAO", strRed.dPER_REDUCAO)
                    .AddWithValue("@CODSITUACAO", IIf(strRed.sCOD_SITUACAO <> String.Empty, strRed.sCOD_SITUACAO, DBNull.Value))
                    .AddWithValue("@CODTRIBUTACAO", IIf(strRed.sCOD_TRIBUTACAO <> String.Empty, strRed.sCOD_TRIBUTACAO, DBNull.Value))
                    ' This percentage is gated on the tax code, not on its own value. With
                    ' sCOD_TRIBUTACAO = "" and dPER_TRIBUTACAO = 18 the column gets NULL; with a
                    ' code present, the percentage is sent even when it is 0.
                    .AddWithValue("@PERTRIBUTACAO", IIf(strRed.sCOD_TRIBUTACAO <> String.Empty, strRed.dPER_TRIBUTACAO, DBNull.Value))
                    ' Status and UF are bound unchecked, so an empty string is sent as an empty
                    ' string rather than NULL.
                    .AddWithValue("@STSREDUCAO", strRed.sSTS_REDUCAO)
                    .AddWithValue("@UF", strRed.sUF)
                End With

                VerificaReducao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaReducao" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes a sector code and description through UpdateSetor. It returns the executor's Boolean,
    ''' or False when VerCaixa refuses, because the default is set before VerCaixa runs.
    ''' </summary>
    Public Shared Function VerificaSetor(strSetor As ClassEstrutura.TB_SETOR) As Boolean

        Try
            VerificaSetor = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateSetor()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    ' Both values are bound as given, so an empty code or description reaches the
                    ' statement as an empty string.
                    .AddWithValue("@CODSETOR", strSetor.sCOD_SETOR)
                    .AddWithValue("@DSCSETOR", strSetor.sDSC_SETOR)
                End With

                VerificaSetor = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaSetor" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes a situation code and description through UpdateSituacao. The return type is
    ''' undeclared, so callers get the Boolean as Object.
    ''' </summary>
    Public Shared Function VerificaSituacao(strSit As ClassEstrutura.TB_SITUACAO)
        VerificaSituacao = False
        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateSituacao()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODSITUACAO", strSit.sCOD_SITUACAO)
                    .AddWithValue("@DSCSITUACAO", strSit.sDSC_SITUACAO)
                End With

                VerificaSituacao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaSituacao" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes a TEF row through UpdateTEF. The code and description are always sent as given, while
    ''' the TEF text, status and store code become NULL when they are empty or Nothing.
    ''' </summary>
    Public Shared Function VerificaTef(strTef As ClassEstrutura.TB_TEF)
        VerificaTef = False
        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateTEF()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODTEF", strTef.sCOD_TEF)
                    .AddWithValue("@DSCDESCRICAO", strTef.sDSC_DESCRICAO)
                    .AddWithValue("@DSCTEF", IIf(strTef.sDSC_TEF <> String.Empty, strTef.sDSC_TEF, DBNull.Value))
                    .AddWithValue("@STATUSTEF", IIf(strTef.sSTATUS_TEF <> String.Empty, strTef.sSTATUS_TEF, DBNull.Value))
                    .AddWithValue("@CODLOJA", IIf(strTef.sCOD_LOJA <> String.Empty, strTef.sCOD_LOJA, DBNull.Value))
                End With

                VerificaTef = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaTef" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' The structure arrives as strGrupo but is a TB_TIPO_CLIENTE; its code and description are
    ''' bound unchecked and sent through UpdateTipoCliente.
    ''' </summary>
    Public Shared Function VerificaTipoCli(strGrupo As ClassEstrutura.TB_TIPO_CLIENTE) As Boolean
        VerificaTipoCli = False
        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateTipoCliente()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODTIPOCLIENTE", strGrupo.sCOD_TIPO_CLIENTE)
                    .AddWithValue("@DSCTIPOCLIENTE", strGrupo.sDSC_TIPO_CLIENTE)
                End With

                VerificaTipoCli = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaTipoCli" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes a document type code and description through UpdateTipoDocumento, with the result
    ''' returned as Object holding the Boolean.
    ''' </summary>
    Public Shared Function VerificaTipoDoc(strDoc As ClassEstrutura.TB_TIPO_DOCUMENTO)
        VerificaTipoDoc = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateTipoDocumento()

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODTIPODOCUMENTO", strDoc.sCOD_TIPO_DOCUMENTO)
                    .AddWithValue("@DSCTIPODOCUMENTO", strDoc.sDSC_TIPO_DOCUMENTO)
                End With

                VerificaTipoDoc = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If


        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaTipoDoc" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes a manufacturer type code and description through UpdateTipoFabricante; empty values
    ''' are sent as empty strings.
    ''' </summary>
    Public Shared Function VerificaTipoFab(strFab As ClassEstrutura.TB_TIPO_FABRICANTE)
        VerificaTipoFab = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateTipoFabricante()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODTIPOFABRICANTE", strFab.sCOD_TIPO_FABRICANTE)
                    .AddWithValue("@DSCTIPOFABRICANTE", strFab.sDSC_TIPO_FABRICANTE)
                End With

                VerificaTipoFab = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If


        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaTipoFab" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes a book type code and description through UpdateTipoLivro, following the same connect,
    ''' bind and execute sequence as its neighbours.
    ''' </summary>
    Public Shared Function VerificaTipoLiv(strLivro As ClassEstrutura.TB_TIPO_LIVRO)
        VerificaTipoLiv = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateTipoLivro()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODTIPOLIVRO", strLivro.sCOD_TIPO_LIVRO)
                    .AddWithValue("@DSCTIPOLIVRO", strLivro.sDSC_TIPO_LIVRO)
                End With

                VerificaTipoLiv = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaTipoLiv" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Unlike the parameterised methods above, the values go into the SQL text itself. No
    ''' parameters are cleared or added here, so anything bound by an earlier call is still attached
    ''' to the shared command when it runs.
    ''' </summary>
    Public Shared Function VerificaTipoPlanoContas(strTipoPlano As ClassEstrutura.TB_TIPO_PLANO_CONTAS) As Boolean
        VerificaTipoPlanoContas = False

        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                ' The code, description and sFLG_TIPO are handed straight to the text builder in
                ' CommandSql, which decides how they appear in the statement.
                _oComandoIxrovel.CommandText = CommandSql.InserirTipoPlanoConta(strTipoPlano.sCOD_TIPO_PLANO_CONTAS, strTipoPlano.sDSC_TIPO_PLANO_CONTAS, strTipoPlano.sFLG_TIPO)

                VerificaTipoPlanoContas = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaTipoPlanoContas" & vbNewLine & ex.Message)

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Writes a product type code and description through UpdateTipoProduto; a refused connection
    ''' leaves the result False.
    ''' </summary>
    Public Shared Function VerificaTipoPrd(strPrd As ClassEstrutura.TB_TIPO_PRODUTO)
        VerificaTipoPrd = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateTipoProduto()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODTIPOPRODUTO", strPrd.sCOD_TIPO_PRODUTO)
                    .AddWithValue("@DSCTIPOPRODUTO", strPrd.sDSC_TIPO_PRODUTO)
                End With

                VerificaTipoPrd = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaTipoPrd" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' The SQL text is built from the whole TB_UNIDADE_MEDIDA structure by UpdateUnidadeMedida. As
    ''' in VerificaTipoPlanoContas, no parameters are bound here, so the shared command keeps
    ''' whatever parameters an earlier call attached.
    ''' </summary>
    Public Shared Function VerificaUnidadeMedida(strUniMed As ClassEstrutura.TB_UNIDADE_MEDIDA) As Boolean
        Dim tabela As New DataTable

        VerificaUnidadeMedida = False

        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateUnidadeMedida(strUniMed)

                VerificaUnidadeMedida = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaUnidadeMedida" & vbNewLine & ex.Message)

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Same text-building approach as VerificaUnidadeMedida, with UpdateUnidadePrd receiving the
    ''' TB_UNIDADE structure and no parameters cleared or added.
    ''' </summary>
    Public Shared Function VerificaUnidadeProduto(strUniPrd As ClassEstrutura.TB_UNIDADE) As Boolean
        Dim tabela As New DataTable
        VerificaUnidadeProduto = False

        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateUnidadePrd(strUniPrd)

                VerificaUnidadeProduto = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaUnidadeProduto" & vbNewLine & ex.Message)

        Finally

        End Try
    End Function
    ''' <summary>
    ''' Writes a system user through UpdateUsuario with twenty-three parameters. Some are bound
    ''' unchecked and others are mapped to NULL when empty, so a caller must fill the unchecked
    ''' fields.
    ''' </summary>
    Public Shared Function VerificaUsuario(strUsuario As ClassEstrutura.TB_USUARIO_SISTEMA)
        VerificaUsuario = False
        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateUsuario()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    ' Code, description, password and CD_MAT are bound exactly as given, empty or
                    ' not.
                    .AddWithValue("@CODUSUARIOSISTEMA", strUsuario.sCOD_USUARIO_SISTEMA)
                    .AddWithValue("@DSCUSUARIOSISTEMA", strUsuario.sDSC_USUARIO_SISTEMA)
                    .AddWithValue("@CDSENHA", strUsuario.sCD_SENHA)
                    .AddWithValue("@CDMAT", strUsuario.sCD_MAT)
                    ' The timestamp and, below, the terminal date are compared with Nothing rather
                    ' than String.Empty. Whatever the field's default value is therefore becomes
                    ' NULL.
                    .AddWithValue("@HRSTAMP", IIf(strUsuario.sHR_STAMP = Nothing, DBNull.Value, strUsuario.sHR_STAMP))
                    ' From here the IIf tests are written the other way round, with DBNull as the
                    ' true branch of the empty test. The outcome is the same as elsewhere: an
                    ' empty or Nothing value becomes NULL.
                    .AddWithValue("@IDLOGON", IIf(strUsuario.sID_LOGON = String.Empty, DBNull.Value, strUsuario.sID_LOGON))
                    .AddWithValue("@IDTERMCX", IIf(strUsuario.sID_TERMCX = String.Empty, DBNull.Value, strUsuario.sID_TERMCX))
                    .AddWithValue("@DTTERMCX", IIf(strUsuario.sDT_TERMCX = Nothing, DBNull.Value, strUsuario.sDT_TERMCX))
                    ' The commission percentage, like the typed-discount limit below, goes through
                    ' unchecked, so 0 is stored as 0.
                    .AddWithValue("@PCCMS", strUsuario.dPC_CMS)
                    .AddWithValue("@STREG", strUsuario.sST_REG)
                    .AddWithValue("@CODGRUPOCOMISSAO", IIf(strUsuario.sCOD_GRUPO_COMISSAO = String.Empty, DBNull.Value, strUsuario.sCOD_GRUPO_COMISSAO))
                    .AddWithValue("@EMAIL", IIf(strUsuario.sEMAIL = String.Empty, DBNull.Value, strUsuario.sEMAIL))
                    ' The manufacturer code, like the MASTER and status values, has no empty check
                    ' and is sent as given.
                    .AddWithValue("@CODFABRICANTE", strUsuario.sCOD_FABRICANTE)
                    .AddWithValue("@CODCLIENTE", IIf(strUsuario.sCOD_CLIENTE = String.Empty, DBNull.Value, strUsuario.sCOD_CLIENTE))
                    .AddWithValue("@MASTER", strUsuario.sMASTER)
                    .AddWithValue("@IDMODULOLOGADO", IIf(strUsuario.sID_MODULO_LOGADO = String.Empty, DBNull.Value, strUsuario.sID_MODULO_LOGADO))
                    .AddWithValue("@IDALTERAVALORES", IIf(strUsuario.sID_ALTERA_VALORES = String.Empty, DBNull.Value, strUsuario.sID_ALTERA_VALORES))
                    ' The logged-in store column is always sent as NULL, whatever the structure
                    ' holds.
                    .AddWithValue("@CODLOJALOGADO", DBNull.Value)
                    .AddWithValue("@FLAGDESCONTOPRAZO", IIf(strUsuario.sFLAG_DESCONTO_PRAZO = String.Empty, DBNull.Value, strUsuario.sFLAG_DESCONTO_PRAZO))
                    .AddWithValue("@LIMDESCDIGITADO", strUsuario.dLIM_DESC_DIGITADO)
                    .AddWithValue("@FLGENTREGADOR", IIf(strUsuario.sFLG_ENTREGADOR = String.Empty, DBNull.Value, strUsuario.sFLG_ENTREGADOR))
                    .AddWithValue("@NROCGCPF", IIf(strUsuario.sNRO_CGCPF = String.Empty, DBNull.Value, strUsuario.sNRO_CGCPF))
                    ' The field is written with a capital S. VB identifiers are case-insensitive,
                    ' so the spelling resolves to the same member either way.
                    .AddWithValue("@FLGCONTROLADOSSEMRECEITA", IIf(strUsuario.SFLG_CONTROLADOS_SEM_RECEITA = String.Empty, DBNull.Value, strUsuario.SFLG_CONTROLADOS_SEM_RECEITA))
                End With

                ' The result reflects only this statement; the parameters stay on the shared
                ' command until the next call clears them.
                VerificaUsuario = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaUsuario" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes an application route code and description through UpdateViaInjetavel; both are bound
    ''' as given.
    ''' </summary>
    Public Shared Function VerificaViaInjetavel(strVia As ClassEstrutura.TB_VIA_INJETAVEL)
        VerificaViaInjetavel = False
        Try

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateViaInjetavel()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODTBVIAAPLICACAO", strVia.sCOD_TB_VIA_APLICACAO)
                    .AddWithValue("@DSCTBVIAAPLICACAO", strVia.sDSC_TB_VIA_APLICACAO)
                End With

                VerificaViaInjetavel = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro VerificaViaInjetavel" & vbNewLine & ex.Message)

        Finally

        End Try
    End Function
    ''' <summary>
    ''' Runs CommandSql.ZeraAlternativo for the current store, taking the store code from
    ''' Almevik.ProPublicas.sCodLoja instead of an argument. It is the only method here that passes
    ''' True as the second flag to GenericExecSqlNonQuery. It has no separate ThreadAbortException
    ''' clause, so an abort reaches the general handler below.
    ''' </summary>
    Public Shared Function ZeraAlternativo() As Boolean
        Try
            ZeraAlternativo = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.ZeraAlternativo()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    ' The store code current at call time is bound; an empty code is sent as an
                    ' empty string, not as NULL.
                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                End With

                ' False is returned both when VerCaixa refuses and when the executor reports
                ' failure, so callers cannot tell the two cases apart from the result alone.
                ZeraAlternativo = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, True, True)
            End If

        Catch ex As Exception
            Throw New Exception("Erro ZeraAlternativo" & vbNewLine & ex.Message)
        End Try
    End Function


#End Region

End Class
