' Each shared function writes one record structure to the database through a single command and
' connection held in shared fields. Every call first asks VerCaixa whether that pair can be used,
' and stores the answer in the shared _bIxrovel flag. If it can, the function points the command
' at the connection, sets SQL text from CommandSql, rebinds the parameters from the structure's
' fields and returns whatever GenericExecSqlNonQuery returns. Because the command, the connection
' and the flag are shared, one call's text and parameters sit on the command until the next call
' replaces them, so these methods must not run at the same time. Errors are rethrown as a new
' Exception whose message is the method name followed by the original message.
Imports Auxiliares
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class ClassLocal

    ''' <summary>
    ''' Sends the tax record's code, percentage and flag to the SQL text that CommandSql.UpdatePIS
    ''' supplies. It returns True only when VerCaixa accepts the shared pair and the execution
    ''' itself reports True.
    ''' </summary>
    Public Shared Function VerificaPIS(strPis As ClassEstrutura.TB_PIS) As Boolean
        ' Assigning to the function name sets the default result, so a refusal from VerCaixa
        ' returns False without touching the database.
        VerificaPIS = False

        ' The empty ThreadAbortException handler below keeps a thread abort from being caught by
        ' the general handler and rewrapped as a plain Exception.
        Try
            ' The result is kept in the shared _bIxrovel field rather than a local, so every
            ' method here overwrites it.
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                ' The connection is reassigned on every call because the command object is shared
                ' and is not tied to this method.
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    .CommandText = CommandSql.UpdatePIS

                    With .Parameters
                        ' _oComandoIxrovel is shared by every method here. Without Clear, parameters
                        ' from the previous operation would stay on the command and be sent again.
                        .Clear()

                        .AddWithValue("@CODPIS", strPis.sCOD_PIS)
                        .AddWithValue("@PERPIS", strPis.dPER_PIS)
                        .AddWithValue("@FLAGPIS", strPis.sFLAG_PIS)

                    End With

                    ' Every execution in this document passes the same four flags (False, False,
                    ' True, True); their meaning lies inside GenericExecSqlNonQuery.
                    VerificaPIS = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If

        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Only the message text of the original exception is carried into the new one,
            ' prefixed with the method name so the caller can tell which write failed.
            Throw New Exception("Erro VerificaPIS" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes one chart-of-accounts record, turning empty optional fields into database NULLs
    ''' instead of empty strings.
    ''' </summary>
    Public Shared Function VerificaPlanoContas(strPlano As ClassEstrutura.TB_PLANO_CONTAS) As Boolean
        VerificaPlanoContas = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    .CommandText = CommandSql.UpdatePlanoContas

                    With .Parameters
                        .Clear()

                        .AddWithValue("@CODPLANOCONTAS", strPlano.sCOD_PLANO_CONTAS)
                        .AddWithValue("@DSCPLANOCONTAS", strPlano.sDSC_PLANO_CONTAS)
                        ' The cost-centre parameter is always NULL, whatever the structure holds.
                        .AddWithValue("@CODCENTROCUSTO", System.DBNull.Value)
                        ' In VB a String compared with "" treats Nothing as empty, so both Nothing
                        ' and "" become DBNull.Value. For example, sCOD_TIPO_PLANO_CONTAS = ""
                        ' sends NULL, and any non-empty code is sent unchanged. IIf evaluates both
                        ' branches, which is harmless here because neither branch has side
                        ' effects.
                        .AddWithValue("@CODTIPOPLANOCONTAS", CObj(IIf(strPlano.sCOD_TIPO_PLANO_CONTAS <> "", strPlano.sCOD_TIPO_PLANO_CONTAS, DBNull.Value)))
                        .AddWithValue("@CODBANCO", CObj(IIf(strPlano.sCOD_BANCO <> "", strPlano.sCOD_BANCO, DBNull.Value)))
                        .AddWithValue("@DSCAUXILIAR", CObj(IIf(strPlano.sDSC_AUXILIAR <> "", strPlano.sDSC_AUXILIAR, DBNull.Value)))
                        .AddWithValue("@DSCCOMPLEMENTO", CObj(IIf(strPlano.sDSC_COMPLEMENTO <> "", strPlano.sDSC_COMPLEMENTO, DBNull.Value)))
                        .AddWithValue("@FLGAUTENTICAR", CObj(IIf(strPlano.sFLG_AUTENTICAR <> "", strPlano.sFLG_AUTENTICAR, DBNull.Value)))
                        .AddWithValue("@FLGOPERACAO", CObj(IIf(strPlano.sFLG_OPERACAO <> "", strPlano.sFLG_OPERACAO, DBNull.Value)))

                        ' The agency and account numbers follow the same empty-to-NULL rule, so an
                        ' account without bank details is stored with NULLs in both columns.
                        .AddWithValue("@NROAGENCIA", CObj(IIf(strPlano.sNRO_AGENCIA <> "", strPlano.sNRO_AGENCIA, DBNull.Value)))
                        .AddWithValue("@NROCONTA", CObj(IIf(strPlano.sNRO_CONTA <> "", strPlano.sNRO_CONTA, DBNull.Value)))

                    End With

                    VerificaPlanoContas = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If

        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaPlanoContas" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes a promotion header. bMulti chooses which SQL text CommandSql.UpdatePromocao builds:
    ''' it receives String.Empty when bMulti is True and the shared _sCodLoja otherwise.
    ''' </summary>
    Public Shared Function VerificaPromocao(strPromo As ClassEstrutura.TB_PROMOCAO, bMulti As Boolean) As Boolean
        VerificaPromocao = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    If bMulti Then
                        .CommandText = CommandSql.UpdatePromocao(String.Empty)
                    Else
                        .CommandText = CommandSql.UpdatePromocao(_sCodLoja)

                    End If

                    With .Parameters
                        .Clear()

                        .AddWithValue("@CODPROMOCAO", strPromo.sCOD_PROMOCAO)
                        .AddWithValue("@DSCPROMOCAO", strPromo.sDSC_PROMOCAO)
                        ' A comparison with Nothing tests for the default value of the field's
                        ' type: for a String that means Nothing or "", and either one is sent as
                        ' NULL.
                        .AddWithValue("@DTAFIMVAL", CObj(IIf(strPromo.sDTA_FIMVAL <> Nothing, strPromo.sDTA_FIMVAL, DBNull.Value)))
                        .AddWithValue("@DTAINIVAL", CObj(IIf(strPromo.sDTA_INIVAL <> Nothing, strPromo.sDTA_INIVAL, DBNull.Value)))
                        .AddWithValue("@STATUSPROMOCAO", CObj(IIf(strPromo.sSTATUS_PROMOCAO <> "", strPromo.sSTATUS_PROMOCAO, DBNull.Value)))
                        .AddWithValue("@FLAGTABELA", CObj(IIf(strPromo.sFLAG_TABELA <> "", strPromo.sFLAG_TABELA, DBNull.Value)))
                        .AddWithValue("@FLAGIDENTIFICA", CObj(IIf(strPromo.sFLAG_IDENTIFICA <> "", strPromo.sFLAG_IDENTIFICA, DBNull.Value)))
                        .AddWithValue("@FLAGCRM", CObj(IIf(strPromo.sFLAG_CRM <> "", strPromo.sFLAG_CRM, DBNull.Value)))
                        .AddWithValue("@FLAGCLI", CObj(IIf(strPromo.sFLAG_CLI <> "", strPromo.sFLAG_CLI, DBNull.Value)))
                        .AddWithValue("@FLAGPROMOCAO", CObj(IIf(strPromo.sFLAG_PROMOCAO <> "", strPromo.sFLAG_PROMOCAO, DBNull.Value)))
                        ' The index percentage is bound directly, without the NULL mapping used
                        ' for the flags around it.
                        .AddWithValue("@PERINDICE", strPromo.dPER_INDICE)
                        .AddWithValue("@FLAGECOMMERCE", CObj(IIf(strPromo.sFLAG_ECOMMERCE <> "", strPromo.sFLAG_ECOMMERCE, DBNull.Value)))
                        ' The share flag is also bound as it is, so an empty value is sent as an
                        ' empty string and not as NULL.
                        .AddWithValue("@FLAGSHARE", strPromo.sFLAG_SHARE)

                    End With

                    VerificaPromocao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If

        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaPromocao" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes one product-to-promotion entry. bLinha selects the product-line SQL text instead of
    ''' the per-product text.
    ''' </summary>
    Public Shared Function VerificaPromoPrd(strPromo As ClassEstrutura.TB_PROMO_PRODUTO, bLinha As Boolean) As Boolean
        ' This method has no separate abort handler, so the general handler below receives every
        ' exception, aborts included.
        Try
            VerificaPromoPrd = False

            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    If bLinha Then
                        .CommandText = CommandSql.UpdatePromoLinha
                    Else
                        .CommandText = CommandSql.UpdatePromoPrd

                    End If

                    With .Parameters
                        .Clear()
                        ' The same product code is bound under both @CODPRODUTO and
                        ' @CODLINHAPRODUTO, so whichever SQL text bLinha selected finds the
                        ' parameter name it uses.
                        .AddWithValue("@CODPRODUTO", strPromo.sCOD_PRODUTO)
                        .AddWithValue("@CODLINHAPRODUTO", strPromo.sCOD_PRODUTO)
                        .AddWithValue("@CODPROMOCAO", strPromo.sCOD_PROMOCAO)
                        ' The discount, final value and the buy/pay quantities are numeric fields
                        ' sent without any NULL mapping.
                        .AddWithValue("@NRODESCONTO", strPromo.dNRO_DESCONTO)
                        .AddWithValue("@VLRFINAL", strPromo.dVLR_FINAL)
                        .AddWithValue("@STATUSPRODUTO", CObj(IIf(strPromo.sSTATUS_PRODUTO <> "", strPromo.sSTATUS_PRODUTO, DBNull.Value)))
                        .AddWithValue("@QTDPAGUE", strPromo.dQTD_PAGUE)
                        .AddWithValue("@QTDCOMPRE", strPromo.dQTD_COMPRE)

                    End With

                    VerificaPromoPrd = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaPromoPrd" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes a basic product record. Most optional codes become NULL when empty, and the store
    ''' code comes from the shared _sCodLoja rather than from the structure.
    ''' </summary>
    Public Shared Function VerificaPrdBasico(strPrdBas As ClassEstrutura.TB_PRODUTO_BASICO) As Boolean
        VerificaPrdBasico = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    ' The parameters are bound before CommandText is set further down. This order
                    ' makes no difference, because the command reads both only when it executes.
                    With .Parameters
                        .Clear()

                        .AddWithValue("@CODPRODUTO", strPrdBas.sCOD_PRODUTO)
                        .AddWithValue("@DSCPRODUTO", strPrdBas.sDSC_PRODUTO)
                        .AddWithValue("@CODATRIBUTO1", CObj(IIf(strPrdBas.sCOD_ATRIBUTO_1 <> "", strPrdBas.sCOD_ATRIBUTO_1, DBNull.Value)))
                        .AddWithValue("@CODATRIBUTO2", CObj(IIf(strPrdBas.sCOD_ATRIBUTO_2 <> "", strPrdBas.sCOD_ATRIBUTO_2, DBNull.Value)))
                        .AddWithValue("@CODCLASSIFICACAO", CObj(IIf(strPrdBas.sCOD_CLASSIFICACAO <> "", strPrdBas.sCOD_CLASSIFICACAO, DBNull.Value)))
                        .AddWithValue("@CODFABRICANTE", CObj(IIf(strPrdBas.sCOD_FABRICANTE <> "", strPrdBas.sCOD_FABRICANTE, DBNull.Value)))
                        .AddWithValue("@CODGRUPOPRODUTO", CObj(IIf(strPrdBas.sCOD_GRUPO_PRODUTO <> "", strPrdBas.sCOD_GRUPO_PRODUTO, DBNull.Value)))
                        .AddWithValue("@CODLINHAPRODUTO", CObj(IIf(strPrdBas.sCOD_LINHA_PRODUTO <> "", strPrdBas.sCOD_LINHA_PRODUTO, DBNull.Value)))
                        .AddWithValue("@CODTIPOPRODUTO", CObj(IIf(strPrdBas.sCOD_TIPO_PRODUTO <> "", strPrdBas.sCOD_TIPO_PRODUTO, DBNull.Value)))
                        .AddWithValue("@CODUNIDADE", CObj(IIf(strPrdBas.sCOD_UNIDADE <> "", strPrdBas.sCOD_UNIDADE, DBNull.Value)))
                        .AddWithValue("@CODUNIDADEMEDIDA", CObj(IIf(strPrdBas.sCOD_UNIDADE_MEDIDA <> "", strPrdBas.sCOD_UNIDADE_MEDIDA, DBNull.Value)))
                        .AddWithValue("@DSCTECNICO", strPrdBas.sDSC_TECNICO)
                        .AddWithValue("@FLAGARREDONDAMENTO", strPrdBas.sFLAG_ARREDONDAMENTO)
                        .AddWithValue("@FLAGPROPRIO", strPrdBas.sFLAG_PROPRIO)
                        .AddWithValue("@FLGREDUCAO", strPrdBas.sFLG_REDUCAO)
                        .AddWithValue("@QTAINFO", strPrdBas.dQTA_INFO)
                        ' An empty inclusion date is not sent as NULL. It is filled with the
                        ' current moment formatted by _oData.DToST(Date.Now, False).
                        .AddWithValue("@DTAINCLUSAO", CObj(IIf(strPrdBas.sDTA_INCLUSAO <> "", strPrdBas.sDTA_INCLUSAO, _oData.DToST(Date.Now, False))))
                        .AddWithValue("@DSCOBSERVACAO", CObj(IIf(strPrdBas.sDSC_OBSERVACAO <> "", strPrdBas.sDSC_OBSERVACAO, DBNull.Value)))
                        .AddWithValue("@DSCCEST", CObj(IIf(strPrdBas.sDSC_CEST <> "", strPrdBas.sDSC_CEST, DBNull.Value)))
                        ' The store code always comes from the shared _sCodLoja and not from
                        ' strPrdBas.
                        .AddWithValue("@CODLOJA", _sCodLoja)
                        .AddWithValue("@CODTUSS", CObj(IIf(strPrdBas.sCOD_TUSS <> "", strPrdBas.sCOD_TUSS, DBNull.Value)))
                        .AddWithValue("@CODLOJAREMOTA", CObj(IIf(strPrdBas.sCOD_LOJA_REMOTA <> "", strPrdBas.sCOD_LOJA_REMOTA, DBNull.Value)))

                    End With

                    ' The SQL text from CommandSql.UpdatePrdBasico is sent with a line break
                    ' appended.
                    .CommandText = CommandSql.UpdatePrdBasico & vbNewLine
                    VerificaPrdBasico = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If

        Catch tex As Threading.ThreadAbortException
        Catch ex As SqlException
            ' A SqlException is caught before the general handler, because a handler for the
            ' broader Exception type would otherwise take it. Its message adds the server error
            ' number, the store code and the product code, so the failing row can be identified.
            Throw New Exception("Erro SQL (VerificaPrdBasico)" & vbNewLine & "Numero: " & ex.Number & vbNewLine & "Mensagem: " & ex.Message & vbNewLine &
                                "Loja: " & _sCodLoja & vbNewLine & "Produto: " & strPrdBas.sCOD_PRODUTO)
        Catch ex As Exception
            Throw New Exception("Erro VerificaPrdBasico" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes a product detail record. All four fields are bound as they are, so empty strings are
    ''' stored as empty strings.
    ''' </summary>
    Public Shared Function VerificaPrdDetalhe(strPrdDet As ClassEstrutura.TB_PRODUTO_DETALHE) As Boolean
        VerificaPrdDetalhe = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    .CommandText = CommandSql.UpdatePrdDetalhe

                    With .Parameters
                        .Clear()

                        .AddWithValue("@CODDETALHE", strPrdDet.sCOD_DETALHE)
                        .AddWithValue("@DSCDETALHE", strPrdDet.sDSC_DETALHE)
                        .AddWithValue("@STATUSDETALHE", strPrdDet.sSTATUS_DETALHE)
                        .AddWithValue("@DSCOBS1", strPrdDet.sDSC_OBS1)

                    End With

                    VerificaPrdDetalhe = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If


        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaPrdDetalhe" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes stock data. No parameters are bound here: CommandSql.UpdatePrdEstoque builds the
    ''' whole SQL text from the structure and the bGravaEst flag.
    ''' </summary>
    Public Shared Function VerificaPrdEstoque(strPrdEst As ClassEstrutura.TB_PRODUTO_ESTOQUE, bGravaEst As Boolean) As Boolean
        VerificaPrdEstoque = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    .CommandText = CommandSql.UpdatePrdEstoque(strPrdEst, bGravaEst)

                    VerificaPrdEstoque = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If

        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaPrdEstoque" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes one lot record. When bZera is True it first runs DeletaLote for the lot's store code,
    ''' with String.Empty as the second argument, on the same shared command.
    ''' </summary>
    Public Shared Function VerificaPrdLote(strPrdLote As ClassEstrutura.TB_LOTE, bZera As Boolean) As Boolean
        VerificaPrdLote = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                If bZera Then
                    _oComandoIxrovel.CommandText = CommandSql.DeletaLote(strPrdLote.sCOD_LOJA, String.Empty)

                    ' The result of the delete is discarded. If the delete throws, the general
                    ' handler wraps the error and the lot insert below never runs.
                    _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End If

                ' The command text is replaced after the optional delete, so the same command
                ' object carries both statements one after the other.
                _oComandoIxrovel.CommandText = CommandSql.UpdatePrdLote

                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@NROLOTE", strPrdLote.sNRO_LOTE)
                    .AddWithValue("@CODPRODUTO", strPrdLote.sCOD_PRODUTO)
                    .AddWithValue("@CODLOJA", strPrdLote.sCOD_LOJA)
                    .AddWithValue("@NROMOVIMENTACAO", strPrdLote.sNRO_MOVIMENTACAO)
                    .AddWithValue("@DTAMOVIMENTACAO", strPrdLote.sDTA_MOVIMENTACAO)
                    .AddWithValue("@STATUSLOTE", strPrdLote.sSTATUS_LOTE)

                    ' Expiry and manufacturing dates equal to their type's default value (Nothing
                    ' or "" for a String) are sent as NULL.
                    .AddWithValue("@DTAVENCIMENTO", CObj(IIf(strPrdLote.sDTA_VENCIMENTO <> Nothing, strPrdLote.sDTA_VENCIMENTO, DBNull.Value)))
                    .AddWithValue("@DTAFABRICACAO", CObj(IIf(strPrdLote.sDTA_FABRICACAO <> Nothing, strPrdLote.sDTA_FABRICACAO, DBNull.Value)))

                    ' The entry quantity and the lot quantity are bound directly as numbers.
                    .AddWithValue("@QTAENTRADA", strPrdLote.dQTA_ENTRADA)
                    .AddWithValue("@QTALOTE", strPrdLote.dQTA_LOTE)

                End With

                VerificaPrdLote = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaPrdLote" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Links a product to a detail record with a flag and a quantity, and binds all four values as
    ''' they are.
    ''' </summary>
    Public Shared Function VerificaPrdRelaciona(strPrdRel As ClassEstrutura.TB_PRODUTO_RELACIONA) As Boolean
        VerificaPrdRelaciona = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    .CommandText = CommandSql.UpdatePrdRelaciona

                    With .Parameters
                        .Clear()

                        .AddWithValue("@CODPRODUTO", strPrdRel.sCOD_PRODUTO)
                        .AddWithValue("@CODDETALHE", strPrdRel.sCOD_DETALHE)
                        .AddWithValue("@FLAGDETALHE", strPrdRel.sFLAG_DETALHE)
                        .AddWithValue("@QTADETALHE", strPrdRel.dQTA_DETALHE)

                    End With

                    VerificaPrdRelaciona = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If


        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaPrdRelaciona" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes one kit component. Unlike VerificaPrdBasico, it takes the store code from the
    ''' structure's sCOD_LOJA rather than the shared _sCodLoja.
    ''' </summary>
    Public Shared Function VerificaKit(strKit As ClassEstrutura.TB_KIT) As Boolean
        VerificaKit = False

        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel = True Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                With _oComandoIxrovel
                    .CommandText = CommandSql.UpdatePrdKit

                    With .Parameters
                        .Clear()

                        .AddWithValue("@CODKIT", strKit.sCOD_KIT)
                        .AddWithValue("@CODPRODUTO", strKit.sCOD_PRODUTO)
                        .AddWithValue("@QTAPEDIDO", strKit.dQTA_PEDIDO)
                        .AddWithValue("@CODLOJA", strKit.sCOD_LOJA)

                    End With

                    ' The result is the value GenericExecSqlNonQuery returns for this single
                    ' execution. If VerCaixa refused the shared pair, the False set at the start
                    ' is returned.
                    VerificaKit = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

                End With
            End If


        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaKit" & vbNewLine & ex.Message)

        End Try
    End Function

End Class
