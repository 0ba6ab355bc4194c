' Writes records (manufacturers, FCP rates, drawers, commission groups and lines, customer and
' product groups, ICMS and interstate rates, taxes, cheque and fiscal printers, blocked lines,
' product lines, mileage prizes) to the database behind the shared connection _oConexaoIxrovel.
' Each function follows the same path: VerCaixa is called with the shared connection and command,
' and its result is stored in _bIxrovel. When that result is True, the shared command is pointed
' at the connection, gets its SQL text from CommandSql and is filled from the record's fields. It
' is then run through _oAdo.GenericExecSqlNonQuery, whose Boolean becomes the return value. Errors
' other than ThreadAbortException are rethrown as a new Exception whose message begins with the
' function name. Because every function reuses the same command object and parameter collection,
' two calls running at once would write into the same collection.
Imports System.Data.SqlClient
Imports Conexao.GenericParameter
Imports Conexao
Imports Auxiliares.Util
Imports Conexao.Util
Imports ClassEstrutura
Imports Auxiliares
Imports ObdaLin.ConfiguraDN

Partial Public Class ClassLocal

    ''' <summary>
    ''' Writes one manufacturer, binding every field of strFor to a named parameter. SqlClient binds
    ''' AddWithValue parameters by name, so each name here must match a placeholder in the text
    ''' returned by CommandSql.UpdateFabricante. When VerCaixa reports False, the command is not
    ''' touched and the function returns False.
    ''' </summary>
    Public Shared Function VerificaFab(strFor As ClassEstrutura.TB_FABRICANTE) As Boolean
        Dim b As Boolean
        Try
            ' b starts False, so the result stays False when VerCaixa fails and
            ' GenericExecSqlNonQuery is never reached.
            b = False
            ' The result is kept in the shared _bIxrovel as well as tested here, so any other code
            ' that reads _bIxrovel sees the outcome of the latest call from this class.
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateFabricante()
                With _oComandoIxrovel.Parameters
                    ' Clear is needed because every function in the class reuses this command.
                    ' Without it, the previous call's parameters would remain, and shared names
                    ' such as @CODLOJA or @UF would be added a second time.
                    .Clear()
                    .AddWithValue("@CODFABRICANTE", strFor.sCOD_FABRICANTE)
                    .AddWithValue("@CODINTERNO", strFor.sCOD_INTERNO)
                    .AddWithValue("@DSCBAIRRO", strFor.sDSC_BAIRRO)
                    .AddWithValue("@DSCESPECIALISTA", strFor.sDSC_ESPECIALISTA)
                    .AddWithValue("@DSCENDERECO", strFor.sDSC_ENDERECO)
                    .AddWithValue("@DSCFANTASIA", strFor.sDSC_FANTASIA)
                    .AddWithValue("@DSCMUNICIPIO", strFor.sDSC_MUNICIPIO)
                    .AddWithValue("@DSCRAZAO", strFor.sDSC_RAZAO)
                    ' Optional codes are sent as DBNull.Value when empty, so the column receives
                    ' SQL NULL instead of an empty string. For example, sCOD_ORGAOUF = "" gives
                    ' @CODORGAOUF = NULL, while "35" is sent unchanged. IIf returns Object, so
                    ' AddWithValue infers the SQL type from whichever branch was chosen.
                    .AddWithValue("@CODORGAOUF", IIf(strFor.sCOD_ORGAOUF = String.Empty, DBNull.Value, strFor.sCOD_ORGAOUF))
                    .AddWithValue("@CODORGAO", IIf(strFor.sCOD_ORGAO = String.Empty, DBNull.Value, strFor.sCOD_ORGAO))
                    ' This field and the other plain fields (phones, flags, e-mail, site, bank
                    ' agency) are passed unchanged, with no empty-to-NULL conversion, unlike the
                    ' IIf-wrapped ones.
                    .AddWithValue("@NROCEP", strFor.sNRO_CEP)
                    .AddWithValue("@INSCRICAOESTADUAL", strFor.sINSCRICAO_ESTADUAL)
                    .AddWithValue("@CNPJCPF", strFor.sCNPJCPF)
                    ' In VB, = Nothing compares with the default value of the field's type, and
                    ' for a String it also matches "". A missing validity date therefore becomes
                    ' NULL.
                    .AddWithValue("@DTAVALIDADE", IIf(strFor.sDTA_VALIDADE = Nothing, DBNull.Value, strFor.sDTA_VALIDADE))
                    .AddWithValue("@DDDFAX", strFor.sDDD_FAX)
                    .AddWithValue("@NROFAX", strFor.sNRO_FAX)
                    .AddWithValue("@DDDTELEFONE", strFor.sDDD_TELEFONE)
                    .AddWithValue("@NROTELEFONE", strFor.sNRO_TELEFONE)
                    .AddWithValue("@STATUSFABRICANTE", strFor.sSTATUS_FABRICANTE)
                    .AddWithValue("@CODTIPOFABRICANTE", IIf(strFor.sCOD_TIPO_FABRICANTE = String.Empty, DBNull.Value, strFor.sCOD_TIPO_FABRICANTE))
                    .AddWithValue("@FLAGPRECO", strFor.sFLAG_PRECO)
                    .AddWithValue("@FLAGCADASTRO", strFor.sFLAG_CADASTRO)
                    .AddWithValue("@FLAGPEDIDO", strFor.sFLAG_PEDIDO)
                    .AddWithValue("@FLAGCONSIGNADO", strFor.sFLAG_CONSIGNADO)
                    .AddWithValue("@FLAGNOTA", strFor.sFLAG_NOTA)
                    .AddWithValue("@FLAGSISTEMAPRECO", strFor.sFLAG_SISTEMA_PRECO)
                    .AddWithValue("@FLAGSISTEMAPEDIDO", strFor.sFLAG_SISTEMA_PEDIDO)
                    .AddWithValue("@FLAGSISTEMANOTA", strFor.sFLAG_SISTEMA_NOTA)
                    .AddWithValue("@DSCPRECO", strFor.sDSC_PRECO)
                    .AddWithValue("@DSCPEDIDOPROGRAMA", strFor.sDSC_PEDIDO_PROGRAMA)
                    ' The order-send, order-receive and invoice descriptions follow the same
                    ' empty-to-NULL rule as the optional codes above.
                    .AddWithValue("@DSCPEDIDOENVIAR", IIf(strFor.sDSC_PEDIDO_ENVIAR = String.Empty, DBNull.Value, strFor.sDSC_PEDIDO_ENVIAR))
                    .AddWithValue("@DSCPEDIDORECEBER", IIf(strFor.sDSC_PEDIDO_RECEBER = String.Empty, DBNull.Value, strFor.sDSC_PEDIDO_RECEBER))
                    .AddWithValue("@DSCNOTA", IIf(strFor.sDSC_NOTA = String.Empty, DBNull.Value, strFor.sDSC_NOTA))
                    .AddWithValue("@DDDCELULAR", strFor.sDDD_CELULAR)
                    .AddWithValue("@NROCELULAR", strFor.sNRO_CELULAR)
                    .AddWithValue("@NROAGENCIA", strFor.sNRO_AGENCIA)
                    ' The account number, state and bank number become NULL when empty, but the
                    ' agency number on the line above is always sent as is.
                    .AddWithValue("@NROCONTA", IIf(strFor.sNRO_CONTA = String.Empty, DBNull.Value, strFor.sNRO_CONTA))
                    .AddWithValue("@DSCEMAIL", strFor.sDSC_EMAIL)
                    .AddWithValue("@DSCSITE", strFor.sDSC_SITE)
                    .AddWithValue("@UF", IIf(strFor.sUF = String.Empty, DBNull.Value, strFor.sUF))
                    .AddWithValue("@NROBANCO", IIf(strFor.sNRO_BANCO = String.Empty, DBNull.Value, strFor.sNRO_BANCO))
                    .AddWithValue("@FLAGESTOQUE", strFor.sFLAG_ESTOQUE)
                End With
                ' The Boolean from GenericExecSqlNonQuery becomes the function's result. Every
                ' function in this file passes the same four flags, except VerificaImp, which
                ' passes True as the second one.
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            ' Only the original message text is carried into the new exception, after the function
            ' name and a line break, e.g. "Erro VerificaFab", a CRLF, then the database's message.
            Throw New Exception("Erro VerificaFab" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes the FCP percentage of one product for one state. Instead of binding parameters, it
    ''' hands the three values to CommandSql.Insert_FCP, which returns the complete SQL text. CStr
    ''' turns that result into the String that CommandText requires.
    ''' </summary>
    Public Shared Function VerificaFCP(strFCP As ClassEstrutura.TB_FCP_UF) As Boolean
        Dim b As Boolean = False
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CStr(CommandSql.Insert_FCP(strFCP.sCOD_PRODUTO, strFCP.sUF, strFCP.dPER_FCP))
                ' As in the other functions, the result depends only on GenericExecSqlNonQuery
                ' once VerCaixa has succeeded, and stays False otherwise.
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaFCP" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one drawer with two parameters, code and description, using the same connect, clear,
    ''' bind and execute sequence as VerificaFab.
    ''' </summary>
    Public Shared Function VerificaGavetas(strGavetas As ClassEstrutura.TB_GAVETAS) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateGavetas()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODGAVETAS", strGavetas.sCOD_GAVETAS)
                    .AddWithValue("@DSCGAVETAS", strGavetas.sDSC_GAVETAS)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaGavetas" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one commission group, code and description, through CommandSql.UpdateGrpComissao,
    ''' following the same sequence.
    ''' </summary>
    Public Shared Function VerificaGrpComissao(strGrpCom As ClassEstrutura.TB_GRUPO_COMISSAO) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateGrpComissao()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODGRUPOCOMISSAO", strGrpCom.sCOD_GRUPO_COMISSAO)
                    .AddWithValue("@DSCGRUPOCOMISSAO", strGrpCom.sDSC_GRUPO_COMISSAO)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaGrpComissao" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes the commission settings of one group and product line for a store. The commission
    ''' percentage and the limiter are added with whatever type their fields have, since
    ''' AddWithValue infers the SQL type from the value. All five parameter names must exist in the
    ''' UpdateGrpComLinha text.
    ''' </summary>
    Public Shared Function VerificaGrpComLinha(strGrpComLinha As ClassEstrutura.TB_GRUPO_COMISSAO_LINHA) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateGrpComLinha()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODGRUPOCOMISSAO", strGrpComLinha.sCOD_GRUPO_COMISSAO)
                    .AddWithValue("@CODLINHAPRODUTO", strGrpComLinha.sCOD_LINHA_PRODUTO)
                    ' The percentage is passed as stored, so any scaling (such as 5 versus 0.05)
                    ' is decided by the caller and the SQL, not here.
                    .AddWithValue("@VLPERCCOMISSAO", strGrpComLinha.dVL_PERC_COMISSAO)
                    .AddWithValue("@PERLIMITADOR", strGrpComLinha.dPER_LIMITADOR)
                    .AddWithValue("@CODLOJA", strGrpComLinha.sCOD_LOJA)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaGrpComLinha" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one group from a TB_GRUPO record. The SQL comes from CommandSql.UpdateGrupoCli, so
    ''' that is the statement to change when this write must change.
    ''' </summary>
    Public Shared Function VerificaGrupo(strGrupo As ClassEstrutura.TB_GRUPO) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateGrupoCli()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODGRUPO", strGrupo.sCOD_GRUPO)
                    .AddWithValue("@DSCGRUPO", strGrupo.sDSC_GRUPO)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaGrupo" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one product group, code and description, through CommandSql.UpdateGrupoPrd.
    ''' </summary>
    Public Shared Function VerificaGrupoPrd(strGrpPrd As ClassEstrutura.TB_GRUPO_PRODUTO) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateGrupoPrd()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODGRUPOPRODUTO", strGrpPrd.sCOD_GRUPO_PRODUTO)
                    .AddWithValue("@DSCGRUPOPRODUTO", strGrpPrd.sDSC_GRUPO_PRODUTO)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaGrupoPrd" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    Public Shared Function VerificaIcmsRelacionado(strIcmsRel As ClassEstrutura.TB_ICMS_RELACIONADO) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateIcmsRelacionado()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@UF", strIcmsRel.sUF)
                    .AddWithValue("@PERORIGEM", strIcmsRel.dPER_ORIGEM)
                    .AddWithValue("@PERDESTINO", strIcmsRel.dPER_DESTINO)
                    .AddWithValue("@CODLOJA", strIcmsRel.sCOD_LOJA)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaIcmsRelacionado" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one tax record and differs from the other functions in three ways.
    ''' CommandSql.CadastraImposto receives the whole record and returns the SQL text, so no
    ''' parameters are bound here. The second argument to GenericExecSqlNonQuery is True. A failed
    ''' VerCaixa raises an error instead of returning False.
    ''' </summary>
    Public Shared Function VerificaImp(strImp As ClassEstrutura.TB_IMPOSTO) As Boolean
        ' b is never assigned before the Try, but a VB Boolean starts as False.
        Dim b As Boolean
        Try
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CStr(CommandSql.CadastraImposto(strImp))
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, True, True)
            Else
                ' This exception is thrown inside the Try, so the general handler below catches it
                ' and wraps it again. The caller sees "Erro VerificaImp - ", a line break, then
                ' "VerificaImp - Não Foi Possível Conectar No Banco Local!".
                Throw New Exception("VerificaImp - Não Foi Possível Conectar No Banco Local!")
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            ' The prefix here ends with " - ", unlike the other functions, whose prefix is the
            ' bare name before the line break.
            Throw New Exception("Erro VerificaImp - " & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one cheque printer for a store: code, store, description, complement and auxiliary
    ''' text, all passed unchanged.
    ''' </summary>
    Public Shared Function VerificaImpCheque(strImpCheque As ClassEstrutura.TB_IMPRESSORAS_CHEQUE) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateImpCheque()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODIMPRESSORASCHEQUE", strImpCheque.sCOD_IMPRESSORAS_CHEQUE)
                    .AddWithValue("@CODLOJA", strImpCheque.sCOD_LOJA)
                    .AddWithValue("@DSCIMPRESSORASCHEQUE", strImpCheque.sDSC_IMPRESSORAS_CHEQUE)
                    .AddWithValue("@DSCCOMPLEMENTO", strImpCheque.sDSC_COMPLEMENTO)
                    .AddWithValue("@DSCAUXILIAR", strImpCheque.sDSC_AUXILIAR)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaImpCheque" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one fiscal printer with the same five-parameter layout as VerificaImpCheque, but with
    ''' the fiscal code and description names expected by CommandSql.UpdateImpFiscal.
    ''' </summary>
    Public Shared Function VerificaImpFiscal(strImpCheque As ClassEstrutura.TB_IMPRESSORAS_FISCAL) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateImpFiscal()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODIMPRESSORASFISCAL", strImpCheque.sCOD_IMPRESSORAS_FISCAL)
                    .AddWithValue("@CODLOJA", strImpCheque.sCOD_LOJA)
                    .AddWithValue("@DSCIMPRESSORASFISCAL", strImpCheque.sDSC_IMPRESSORAS_FISCAL)
                    .AddWithValue("@DSCCOMPLEMENTO", strImpCheque.sDSC_COMPLEMENTO)
                    .AddWithValue("@DSCAUXILIAR", strImpCheque.sDSC_AUXILIAR)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaImpFiscal" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one interstate record: identifier, code, description, flag, store and rate
    ''' percentage. The identifier and the code are both bound, so the SQL can use either of them to
    ''' locate the row.
    ''' </summary>
    Public Shared Function VerificaInterEstadual(strEstad As ClassEstrutura.TB_INTER_ESTADUAL) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateInterEstadual()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@IDEINTERESTADUAL", strEstad.sIDE_INTER_ESTADUAL)
                    .AddWithValue("@CODINTERESTADUAL", strEstad.sCOD_INTER_ESTADUAL)
                    .AddWithValue("@DSCINTERESTADUAL", strEstad.sDSC_INTER_ESTADUAL)
                    .AddWithValue("@FLAGINTERESTADUAL", strEstad.sFLAG_INTER_ESTADUAL)
                    .AddWithValue("@CODLOJA", strEstad.sCOD_LOJA)
                    .AddWithValue("@PERALIQUOTA", strEstad.dPER_ALIQUOTA)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaInterEstadual" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes the block status of one product line for one customer in one store, together with the
    ''' system user code stored alongside it.
    ''' </summary>
    Public Shared Function VerificaLinhaBloq(strLinhaBloq As ClassEstrutura.TB_LINHA_BLOQUEADA) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateLinhaBloqueada()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODCLIENTE", strLinhaBloq.sCOD_CLIENTE)
                    .AddWithValue("@CODLINHAPRODUTO", strLinhaBloq.sCOD_LINHA_PRODUTO)
                    .AddWithValue("@CODLOJA", strLinhaBloq.sCOD_LOJA)
                    .AddWithValue("@STSLINHABLOQUEADA", strLinhaBloq.sSTS_LINHA_BLOQUEADA)
                    .AddWithValue("@CODUSUARIOSISTEMA", strLinhaBloq.sCOD_USUARIO_SISTEMA)
                End With
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaLinhaBloq" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one product line with its discount flag and discount percentage.
    ''' </summary>
    Public Shared Function VerificaLinhaPrd(strLinha As ClassEstrutura.TB_LINHA_PRODUTO) As Boolean
        Dim b As Boolean
        Try
            b = False
            ' Clears the shared _strGeral before anything else. It is the only function in this
            ' file that touches that field, so an earlier value is dropped even if VerCaixa then
            ' fails.
            _strGeral = Nothing
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                ' The connection is assigned only after VerCaixa has run, so the command uses
                ' whatever _oConexaoIxrovel holds at that point.
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateLinhaProduto()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODLINHAPRODUTO", strLinha.sCOD_LINHA_PRODUTO)
                    .AddWithValue("@DSCLINHAPRODUTO", strLinha.sDSC_LINHA_PRODUTO)
                    .AddWithValue("@FLAGDESCONTO", strLinha.sFLAG_DESCONTO)
                    .AddWithValue("@PERDESCONTO", strLinha.dPER_DESCONTO)
                End With
                ' The four parameters bound above must match the placeholders in
                ' CommandSql.UpdateLinhaProduto. Any extra placeholder there would make the
                ' execution fail and surface as "Erro VerificaLinhaPrd".
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaLinhaPrd" & vbCrLf & d.Message)
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Writes one mileage prize: code, description and the quantity needed, the quantity typed as
    ''' its field is.
    ''' </summary>
    Public Shared Function VerificaMilhaPremio(strMilha As ClassEstrutura.TB_MILHAGEM_PREMIO) As Boolean
        Dim b As Boolean
        Try
            b = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
            If _bIxrovel Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateMilhagemPremio()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODMILHAGEMPREMIO", strMilha.sCOD_MILHAGEM_PREMIO)
                    .AddWithValue("@DSCMILHAGEMPREMIO", strMilha.sDSC_MILHAGEM_PREMIO)
                    .AddWithValue("@QTDMILHAGEMPREMIO", strMilha.dQTD_MILHAGEM_PREMIO)
                End With
                ' Like every function here, a False from GenericExecSqlNonQuery is returned as is
                ' and not turned into an exception.
                b = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch c As System.Threading.ThreadAbortException
        Catch d As Exception
            Throw New Exception("Erro VerificaMilhaPremio" & vbCrLf & d.Message)
        End Try
        Return b
    End Function
End Class
