' Synchronises a local database with the host application through one shared command, one shared
' connection object and one shared data-access object. Each public method follows the same
' sequence: call VerCaixa on the shared connection and command, store the result in _bIxrovel,
' attach the connection, set CommandText (from CommandSql builders, caller-supplied text or a
' parameterised statement), then run it through _oAdo and return its Boolean. When VerCaixa
' reports no connection, nothing is executed and the method returns its default (False, or
' String.Empty for IdeCfop). Only AtualizaEstoque and DeletaAcessos clear and refill the command's
' Parameters; the other methods set CommandText only. Any failure other than a thread abort is
' rethrown as a new Exception whose message starts with a per-method label.
Partial Public Class ClassLocal

    ''' <summary>
    ''' Holds the result of the most recent VerCaixa call. Every method overwrites it before
    ''' deciding whether to touch the database, so it reflects only the last call made.
    ''' </summary>
    Private Shared _bIxrovel As Boolean                                                                          ' Conectado ao ObdaLin ?
    Private Shared _strGeral As Conexao.Util.Server
    ''' <summary>
    ''' A single command object serves every method. CommandText and Parameters left by one call
    ''' remain on it until the next method overwrites them.
    ''' </summary>
    Public Shared _oComandoIxrovel As New Conexao.GenericCommand                                             ' Comando Ixrovel Local
    ''' <summary>
    ''' Declared as a plain Object. It is passed to VerCaixa with the command, assigned to the
    ''' command's Connection before execution, and also handed to Registra_Ocor by DeletaCliente.
    ''' </summary>
    Public Shared _oConexaoIxrovel As New System.Object                                                          ' Conexão Ixrovel Local
    ''' <summary>
    ''' All writes go through GenericExecSqlNonQuery on this instance, and IdeCfop's read goes
    ''' through GenericReadSql.
    ''' </summary>
    Private Shared _oAdo As New Conexao.ADOSeven.GenericSql                                                ' Declaração do objeto de acesso a dados
    ''' <summary>
    ''' Used only by DeletaCliente, to format the billing date (via DToS) that is passed to the
    ''' occurrence log.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data
    ''' <summary>
    ''' Store code passed to the CommandSql builders by AlteraCodigo, AtualizaEstoque,
    ''' DeletaCrediario and DeletaProduto. DeletaAcessos, DeletaCodAlternativo, DeletaOperacaoFiscal
    ''' and similar methods receive the store code as an argument instead.
    ''' </summary>
    Private Shared _sCodLoja As New String("")                                          ' Codigo da Loja

    ''' <summary>
    ''' Builds a single batch of SQL covering every row of dtProd, then executes it once. Each row
    ''' must have COD_AUXILIAR and COD_DELETADO columns. For two rows the batch is: delete row0's
    ''' auxiliary product, re-code row0's deleted code to its auxiliary code, then the same pair for
    ''' row1, giving four statements run in one call.
    ''' </summary>
    Public Shared Function AlteraCodigo(dtProd As DataTable) As Boolean
        ' Starting at False means a missing connection, or a thread abort caught below, makes the
        ' method return False.
        AlteraCodigo = False
        Try
            _strGeral = New Conexao.Util.Server
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                ' The loop appends with +=, so the text must be emptied first. Otherwise the SQL
                ' from whichever method last used the shared command would run again as a prefix
                ' of this batch.
                _oComandoIxrovel.CommandText = String.Empty
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                For intCont As Integer = 0 To (dtProd.Rows.Count - 1)
                    ' Within each pair the delete comes first, so the auxiliary code's product is
                    ' removed before the deleted code is changed to it. The third argument here is
                    ' True, whereas DeletaProduto below passes False.
                    _oComandoIxrovel.CommandText += ObdaLin.CommandSql.DeletaProduto(dtProd.Rows(intCont)("COD_AUXILIAR"), _sCodLoja, True)
                    _oComandoIxrovel.CommandText += ObdaLin.CommandSql.AlteraCodigo(dtProd.Rows(intCont)("COD_DELETADO"), dtProd.Rows(intCont)("COD_AUXILIAR"))
                Next

                ' The whole concatenated batch runs in one call, and its Boolean becomes the
                ' method's result.
                AlteraCodigo = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Only the original message is carried into the new exception; the original exception
            ' object is not attached to it.
            Throw New Exception("Erro AlteraCodigo" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes a stock quantity for one product in the store held in _sCodLoja, using named
    ''' parameters rather than concatenated text.
    ''' </summary>
    Public Shared Function AtualizaEstoque(sCodproduto As String, dQtdEst As Decimal) As Boolean

        AtualizaEstoque = False
        Try
            _strGeral = New Conexao.Util.Server
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateEstoque
                With _oComandoIxrovel.Parameters
                    ' Clearing is required because the command is shared. Without it, parameters
                    ' left by an earlier call would stay in the collection alongside the three
                    ' added here.
                    .Clear()
                    .AddWithValue("@CODPRODUTO", sCodproduto)
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@QTAESTOQUE", dQtdEst)
                End With

                AtualizaEstoque = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro AtualizaEstoque" & vbCrLf & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Removes access entries for one user in the given store. The store code comes from the
    ''' argument, not from _sCodLoja, and values are bound as parameters after the collection is
    ''' cleared.
    ''' </summary>
    Public Shared Function DeletaAcessos(sCodLoja As String, sCodUser As String) As Boolean

        DeletaAcessos = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaAcessos
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODUSUARIOSISTEMA", sCodUser)
                    .AddWithValue("@CODLOJA", sCodLoja)
                End With

                DeletaAcessos = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaAcessos" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' All five values are handed to the CommandSql builder, which produces the statement text. No
    ''' parameters are bound here.
    ''' </summary>
    Public Shared Function DeletaConfiguracao(sSecao As String, sChave As String, sTipo As String, sTerminal As String, sLoja As String) As Boolean

        DeletaConfiguracao = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaConfiguracao(sSecao, sChave, sTipo, sTerminal, sLoja)

                DeletaConfiguracao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaConfiguracao" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the fixed CEP delete statement and returns the executor's result, or False when
    ''' VerCaixa fails.
    ''' </summary>
    Public Shared Function DeletaCEP() As Boolean
        DeletaCEP = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaCep

                DeletaCEP = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaCep" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Parameterless overload that runs the fixed classification delete statement.
    ''' </summary>
    Public Shared Function DeletaClassificacao() As Boolean
        DeletaClassificacao = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaClassificacao

                DeletaClassificacao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaClassificacao" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' The overload taking a table lets CommandSql build a statement from dtNcm's rows.
    ''' </summary>
    Public Shared Function DeletaClassificacao(ByRef dtNcm As DataTable) As Boolean
        DeletaClassificacao = False
        Try
            DeletaClassificacao = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaClassificacao(dtNcm)
                ' If the builder returns an empty string, nothing is executed and the method
                ' returns False, just as when there is no connection.
                If _oComandoIxrovel.CommandText <> String.Empty Then
                    DeletaClassificacao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
                End If
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaClassificacao(table)" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Empties the local customer data, then records an occurrence about it.
    ''' </summary>
    Public Shared Function DeletaCliente() As Boolean
        DeletaCliente = False
        Dim oData As New Auxiliares.Data
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaCliente()
                DeletaCliente = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
                ' Runs immediately after the delete, whatever Boolean the delete returned. The
                ' date comes from the Dta_Faturamento column of Auxiliares.Publicas.drEmpresa,
                ' formatted by DToS, and the shared connection object is passed so the log uses
                ' the same local database.
                Conexao.Util.Registra_Ocor("Zerou Cliente Base Local", _oData.DToS(Auxiliares.Publicas.drEmpresa("Dta_Faturamento")), Almevik.ProPublicas.sCodLoja, "S", Almevik.ProPublicas.sCodLoja, "OBDALIN", _oConexaoIxrovel)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaCliente" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Store, product, alternative code and manufacturer are all forwarded to the statement
    ''' builder.
    ''' </summary>
    Public Shared Function DeletaCodAlternativo(sCodLoja As String, sCodProd As String, sCodAlt As String, sCodFab As String) As Boolean
        DeletaCodAlternativo = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaCodAlternativo(sCodLoja, sCodProd, sCodAlt, sCodFab)

                DeletaCodAlternativo = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaAlternativo" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Declared without a return type, so the result comes back as Object holding the executor's
    ''' Boolean (or False). The store code is taken from _sCodLoja.
    ''' </summary>
    Public Shared Function DeletaCrediario(sCrediario As String)
        DeletaCrediario = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaCrediario(sCrediario, _sCodLoja)

                DeletaCrediario = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaCrediario" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns Object like DeletaCrediario. The manufacturer code is passed unchanged to
    ''' CommandSql.DeletaFabricante.
    ''' </summary>
    Public Shared Function DeletaFab(sCodFab As String)
        DeletaFab = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaFabricante(sCodFab)

                DeletaFab = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaFab" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Has no initial False assignment. When VerCaixa fails, the function ends without Return and
    ''' yields Boolean's default, False. Lacking a ThreadAbortException clause, any exception
    ''' including an abort is wrapped by the single Catch.
    ''' </summary>
    Public Shared Function DeletaGrupoComissaoLinha(sCodGrupo As String, sCodLinha As String, sCodLoja As String) As Boolean
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaGrupoComissaoLinha(sCodGrupo, sCodLinha, sCodLoja)
                Return _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Exception
            Throw New Exception("DelataGrupoComissaoLinha" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns Object holding the executor's Boolean. The argument is forwarded to
    ''' CommandSql.DeletaImpFiscal.
    ''' </summary>
    Public Shared Function DeletaImpFiscal(sImp As String)
        DeletaImpFiscal = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaImpFiscal(sImp)
                DeletaImpFiscal = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaImpFiscal" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other methods, this one does not assign Connection before executing, so the
    ''' command keeps whatever connection it already holds.
    ''' </summary>
    Public Shared Function DeletaImposto() As Boolean
        DeletaImposto = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.CommandText = ObdaLin.CommandSql.DeletaImposto
                ' The first flag passed here is True, whereas every other execution in this class
                ' passes False in that position.
                DeletaImposto = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaImposto" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same shape as DeletaGrupoComissaoLinha: returns False by default when not connected, and
    ''' wraps every exception.
    ''' </summary>
    Public Shared Function DeletaKit(sCodProd As String, sCodKit As String, sCodLoja As String) As Boolean
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaKit(sCodProd, sCodKit, sCodLoja)
                Return _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Exception
            Throw New Exception("DelataKit" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Runs the fixed CommandSql.DeletaKitTotal statement with no arguments. The failure label
    ''' matches DeletaKit's.
    ''' </summary>
    Public Shared Function DeletaKitTotal() As Boolean
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaKitTotal
                Return _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Exception
            Throw New Exception("DelataKit" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Executes the fixed NCM delete statement and returns the executor's result.
    ''' </summary>
    Public Shared Function DeletaNCM() As Boolean
        DeletaNCM = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaNCM

                DeletaNCM = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaProduto" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' The store code is an argument here and is passed straight to the builder.
    ''' </summary>
    Public Shared Function DeletaOperacaoFiscal(sCodLoja As String) As Boolean
        DeletaOperacaoFiscal = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaOperacaoFiscal(sCodLoja)

                DeletaOperacaoFiscal = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaProduto" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns Object. The store and plan codes are both forwarded to
    ''' CommandSql.DeletaPlanodeContas.
    ''' </summary>
    Public Shared Function DeletaPlanoDeContas(sCodLoja As String, sCodPlano As String)
        DeletaPlanoDeContas = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaPlanodeContas(sCodLoja, sCodPlano)

                DeletaPlanoDeContas = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaPlanoDeContas" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Deletes one product in the _sCodLoja store. It passes False as the builder's third argument,
    ''' while AlteraCodigo passes True for the same builder.
    ''' </summary>
    Public Shared Function DeletaProduto(sCodPrd As String)
        DeletaProduto = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaProduto(sCodPrd, _sCodLoja, False)

                DeletaProduto = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaProduto" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' All five promotion arguments, including the buy/pay quantities, go to the builder unchanged.
    ''' Returns Object.
    ''' </summary>
    Public Shared Function DeletaPromocao(sPromo As String, sAux As String, bProdutos As Boolean, iCompre As Integer, iPague As Integer)
        DeletaPromocao = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaPromocao(sPromo, sAux, bProdutos, iCompre, iPague)

                DeletaPromocao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaPromocao" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Executes whatever SQL text the caller supplies, exactly as given. No CommandSql builder or
    ''' parameter binding is involved.
    ''' </summary>
    Public Shared Function DeletaTabdiv(sComando As String) As Boolean
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = sComando
                Return _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex As Exception
            Throw New Exception("Erro DeletaTabdiv" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Runs the fixed document-type delete statement. Its result is False when VerCaixa fails.
    ''' </summary>
    Public Shared Function DeletaTipoDoc() As Boolean
        DeletaTipoDoc = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaTipoDocumento

                DeletaTipoDoc = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaTipoDoc" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns Object. Runs the fixed account-plan-type delete statement.
    ''' </summary>
    Public Shared Function DeletaTipoPlanoDeContas()
        DeletaTipoPlanoDeContas = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaTipoPlanodeContas
                DeletaTipoPlanoDeContas = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaPlanoDeContas" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns Object. The user code is forwarded to CommandSql.DeletaUsuario.
    ''' </summary>
    Public Shared Function DeletaUsuario(sCodUser As String)
        DeletaUsuario = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.DeletaUsuario(sCodUser)
                DeletaUsuario = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro DeletaUsuario" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads one value rather than executing a write. It returns String.Empty when there is no
    ''' connection, when the read fails, or when no row matches.
    ''' </summary>
    Public Shared Function IdeCfop(sCfop As String) As String
        Dim dt As New DataTable

        IdeCfop = String.Empty
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                ' Connection is not assigned here, so the read uses whatever connection the shared
                ' command already holds.
                _oComandoIxrovel.CommandText = CommandSql.ideCfop(sCfop)

                ' IDE_CFOP is passed to the reader and is also the column read from the first row
                ' below.
                If _oAdo.GenericReadSql(dt, _oComandoIxrovel, "IDE_CFOP") Then
                    If dt.Rows.Count > 0 Then
                        ' Only the first row is used, even if the query returns several.
                        Return dt.Rows(0)("IDE_CFOP")

                    End If
                End If
            End If
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro IdeCfop" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Executes the caller's accumulated SQL text as one batch. It returns False when VerCaixa
    ''' fails.
    ''' </summary>
    Public Shared Function GravaComandoLocal(sbComando As Text.StringBuilder) As Boolean
        GravaComandoLocal = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = sbComando.ToString
                Return _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex As System.Threading.ThreadAbortException
            ' Unlike the other methods, a thread abort is rethrown here instead of being
            ' swallowed, so the caller sees it.
            Throw ex
        Catch ex As Exception
            Throw New Exception("Erro GravaComandoLocal" & vbCrLf & ex.Message)
        End Try
    End Function

End Class
