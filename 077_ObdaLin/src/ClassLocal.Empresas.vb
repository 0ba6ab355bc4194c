' Writes company, customer-address and product-location records from ClassEstrutura structures
' into the database through shared ClassLocal fields. Each function takes the same path: VerCaixa
' checks the connection and its answer is stored in the shared _bIxrovel flag; the shared command
' is pointed at the connection and loaded with SQL text from CommandSql; its parameters are
' rebuilt from the structure; then _oAdo.GenericExecSqlNonQuery runs it, and its Boolean becomes
' the result. All three functions reuse one command object, so calls running at the same time
' would overwrite each other's text and parameters. Failures other than a thread abort are
' rethrown with the function name in front.
Imports Conexao
Imports System.Threading

Partial Public Class ClassLocal

    ''' <summary>
    ''' Sends one company row, built from strEmp, through the statement from
    ''' CommandSql.UpdateEmpresa. Returns False without touching the database when VerCaixa reports
    ''' no usable connection. Otherwise it returns the execution result.
    ''' </summary>
    Public Shared Function VerificaEmpresas(ByVal strEmp As ClassEstrutura.TB_EMPRESAS) As Boolean

        Dim oAuxiliar As New Auxiliares.Data

        Try

            ' Starts the result at False, so every path that skips the execution, including a
            ' swallowed thread abort, reports False.
            VerificaEmpresas = False
            ' Overwrites the shared flag on each call, so the flag always reflects the latest
            ' check made by any of these functions.
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                ' The connection is set before the text and parameters so the shared command is
                ' always bound to the connection that was just checked.
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateEmpresa()
                With _oComandoIxrovel.Parameters
                    ' Clearing is required because the shared command still holds the parameters
                    ' of the previous call. Without it, for example, the ten address parameters
                    ' from VerificaEnderecos would still be present when the company parameters
                    ' are added.
                    .Clear()
                    .AddWithValue("@CODLOJA", strEmp.sCOD_LOJA)
                    .AddWithValue("@DSCLOJA", strEmp.sDSC_LOJA)
                    ' IIf turns an empty flag into DBNull, so the column receives NULL instead of
                    ' an empty string. In VB a Nothing string also compares equal to String.Empty,
                    ' so Nothing is sent as NULL too. IIf evaluates both branches before choosing.
                    .AddWithValue("@FLAGEMPRESA", IIf(strEmp.sFLAG_EMPRESA <> String.Empty, strEmp.sFLAG_EMPRESA, DBNull.Value))
                    .AddWithValue("@CODGRUPO", IIf(strEmp.sCOD_GRUPO <> String.Empty, strEmp.sCOD_GRUPO, DBNull.Value))
                    .AddWithValue("@CODREGIME", IIf(strEmp.sCOD_REGIME <> String.Empty, strEmp.sCOD_REGIME, DBNull.Value))
                    ' Numeric fields and plain text fields such as the CNPJ or address are sent as
                    ' they are, so an empty text reaches the database as an empty string, not
                    ' NULL.
                    .AddWithValue("@QTDPARCELAS", strEmp.iQTD_PARCELAS)
                    .AddWithValue("@DSCRAZAOSOCIAL", strEmp.sDSC_RAZAO_SOCIAL)
                    .AddWithValue("@NROCNPJ", strEmp.sNRO_CNPJ)
                    .AddWithValue("@NROIMOVEL", strEmp.sNRO_IMOVEL)
                    .AddWithValue("@DSCBAIRRO", strEmp.sDSC_BAIRRO)
                    .AddWithValue("@DSCENDERECO", strEmp.sDSC_ENDERECO)
                    .AddWithValue("@NROCEP", strEmp.sNRO_CEP)
                    .AddWithValue("@DSCMUNICIPIO", strEmp.sDSC_MUNICIPIO)
                    .AddWithValue("@NRODDD", strEmp.sNRO_DDD)
                    .AddWithValue("@NROTELEFONE", strEmp.sNRO_TELEFONE)
                    .AddWithValue("@UF", strEmp.sUf)
                    .AddWithValue("@DSCINSCRICAOESTADUAL", strEmp.sDSC_INSCRICAO_ESTADUAL)
                    .AddWithValue("@DSCEMAIL", strEmp.sDSC_EMAIL)
                    .AddWithValue("@DSCFANTASIA", strEmp.sDSC_FANTASIA)
                    .AddWithValue("@DSCCOMPLEMENTO", strEmp.sDSC_COMPLEMENTO)
                    .AddWithValue("@CODRAMO", strEmp.sCOD_RAMO)
                    .AddWithValue("@CODVERSAO", strEmp.sCOD_VERSAO)
                    .AddWithValue("@CODUSUARIO", IIf(strEmp.sCOD_USUARIO <> String.Empty, strEmp.sCOD_USUARIO, DBNull.Value))
                    ' The date fields are compared with Nothing, the default value of their type,
                    ' rather than with String.Empty. A value equal to that default is sent as
                    ' DBNull.
                    .AddWithValue("@DTAFATURAMENTO", IIf(strEmp.sDTA_FATURAMENTO <> Nothing, strEmp.sDTA_FATURAMENTO, DBNull.Value))
                    .AddWithValue("@DTAFATURAMENTOANTERIOR", IIf(strEmp.sDTA_FATURAMENTO_ANTERIOR <> Nothing, strEmp.sDTA_FATURAMENTO_ANTERIOR, DBNull.Value))
                    .AddWithValue("@FLGKIT", IIf(strEmp.sFLG_KIT <> String.Empty, strEmp.sFLG_KIT, DBNull.Value))
                    .AddWithValue("@FLGTROCO", IIf(strEmp.sFLG_TROCO <> String.Empty, strEmp.sFLG_TROCO, DBNull.Value))
                    .AddWithValue("@FLGCODIGOCLIENTE", IIf(strEmp.sFLG_CODIGO_CLIENTE <> String.Empty, strEmp.sFLG_CODIGO_CLIENTE, DBNull.Value))
                    .AddWithValue("@FLGCODIGODEPENDENTE", IIf(strEmp.sFLG_CODIGO_DEPENDENTE <> String.Empty, strEmp.sFLG_CODIGO_DEPENDENTE, DBNull.Value))
                    .AddWithValue("@FLGCOMPRACLIENTE", IIf(strEmp.sFLG_COMPRA_CLIENTE <> String.Empty, strEmp.sFLG_COMPRA_CLIENTE, DBNull.Value))
                    .AddWithValue("@FLGSOMAQUANTIDADE", IIf(strEmp.sFLG_SOMA_QUANTIDADE <> String.Empty, strEmp.sFLG_SOMA_QUANTIDADE, DBNull.Value))
                    .AddWithValue("@CODDESCONTOVENDEDOR", IIf(strEmp.sCOD_DESCONTO_VENDEDOR <> String.Empty, strEmp.sCOD_DESCONTO_VENDEDOR, DBNull.Value))
                    .AddWithValue("@FLGCONFIRMAORCAMENTO", IIf(strEmp.sFLG_CONFIRMA_ORCAMENTO <> String.Empty, strEmp.sFLG_CONFIRMA_ORCAMENTO, DBNull.Value))
                    .AddWithValue("@FLGSOBREDESCONTO", IIf(strEmp.sFLG_SOBRE_DESCONTO <> String.Empty, strEmp.sFLG_SOBRE_DESCONTO, DBNull.Value))
                    .AddWithValue("@FLGCODIGOPRODUTO", IIf(strEmp.sFLG_CODIGO_PRODUTO <> String.Empty, strEmp.sFLG_CODIGO_PRODUTO, DBNull.Value))
                    .AddWithValue("@FLGCODIGOFORNECEDOR", IIf(strEmp.sFLG_CODIGO_FORNECEDOR <> String.Empty, strEmp.sFLG_CODIGO_FORNECEDOR, DBNull.Value))
                    .AddWithValue("@FLGCODIGOORCAMENTO", IIf(strEmp.sFLG_CODIGO_ORCAMENTO <> String.Empty, strEmp.sFLG_CODIGO_ORCAMENTO, DBNull.Value))
                    .AddWithValue("@FLGCADASTROPRODUTO", IIf(strEmp.sFLG_CADASTRO_PRODUTO <> String.Empty, strEmp.sFLG_CADASTRO_PRODUTO, DBNull.Value))
                    .AddWithValue("@IDECASASQUANTIDADE", strEmp.iIDE_CASAS_QUANTIDADE)
                    .AddWithValue("@IDECASASVALOR", strEmp.iIDE_CASAS_VALOR)
                    .AddWithValue("@FLGMARGEMFIXO", IIf(strEmp.sFLG_MARGEM_FIXO <> String.Empty, strEmp.sFLG_MARGEM_FIXO, DBNull.Value))
                    .AddWithValue("@FLGSEMESTOQUE", IIf(strEmp.sFLG_SEM_ESTOQUE <> String.Empty, strEmp.sFLG_SEM_ESTOQUE, DBNull.Value))
                    .AddWithValue("@FLGARREDONDAMENTO", IIf(strEmp.sFLG_ARREDONDAMENTO <> String.Empty, strEmp.sFLG_ARREDONDAMENTO, DBNull.Value))
                    .AddWithValue("@FLGACRESCIMO", IIf(strEmp.sFLG_ACRESCIMO <> String.Empty, strEmp.sFLG_ACRESCIMO, DBNull.Value))
                    .AddWithValue("@FLGTIPOACRESCIMO", IIf(strEmp.sFLG_TIPO_ACRESCIMO <> String.Empty, strEmp.sFLG_TIPO_ACRESCIMO, DBNull.Value))
                    .AddWithValue("@PERACRESCIMO", strEmp.dPER_ACRESCIMO)
                    .AddWithValue("@NRODIASBACKUP", strEmp.iNRO_DIAS_BACKUP)
                    .AddWithValue("@NRODIASORCAMENTO", strEmp.iNRO_DIAS_ORCAMENTO)
                    .AddWithValue("@PERMAXIMOPRECO", strEmp.dPER_MAXIMO_PRECO)
                    .AddWithValue("@CODTABELAPADRAO", IIf(strEmp.sCOD_TABELA_PADRAO <> String.Empty, strEmp.sCOD_TABELA_PADRAO, DBNull.Value))
                    .AddWithValue("@FLGCOMISSAO", IIf(strEmp.sFLG_COMISSAO <> String.Empty, strEmp.sFLG_COMISSAO, DBNull.Value))
                    .AddWithValue("@SMTPEMAIL", IIf(strEmp.sSMTP_EMAIL <> String.Empty, strEmp.sSMTP_EMAIL, DBNull.Value))
                    ' The password is also added as a normal parameter. The SQL text is changed
                    ' later so that it no longer refers to this placeholder by name.
                    .AddWithValue("@PWDEMAIL", strEmp.sPWD_EMAIL)
                    .AddWithValue("@NROPORTA", IIf(strEmp.sNRO_PORTA <> String.Empty, strEmp.sNRO_PORTA, DBNull.Value))
                    .AddWithValue("@DSCPRAZO", strEmp.sDSC_PRAZO)
                    .AddWithValue("@DSCAVISTA", strEmp.sDSC_AVISTA)
                    .AddWithValue("@FLGQUANTIDADE", IIf(strEmp.sFLG_QUANTIDADE <> String.Empty, strEmp.sFLG_QUANTIDADE, DBNull.Value))
                    .AddWithValue("@FLGESTOQUE", IIf(strEmp.sFLG_ESTOQUE <> String.Empty, strEmp.sFLG_ESTOQUE, DBNull.Value))
                    .AddWithValue("@FLGRECEPCAO", IIf(strEmp.sFLG_RECEPCAO <> String.Empty, strEmp.sFLG_RECEPCAO, DBNull.Value))
                    .AddWithValue("@NROINICIAL", strEmp.sNRO_INICIAL)
                    .AddWithValue("@MTSLOJA", strEmp.dMTS_LOJA)
                    .AddWithValue("@QTDFUNCIONARIOS", strEmp.dQTD_FUNCIONARIOS)
                    .AddWithValue("@FLGATUALIZALOJAS", IIf(strEmp.sFLG_ATUALIZA_LOJAS <> String.Empty, strEmp.sFLG_ATUALIZA_LOJAS, DBNull.Value))
                    .AddWithValue("@FLGPRECO", IIf(strEmp.sFLG_PRECO <> String.Empty, strEmp.sFLG_PRECO, DBNull.Value))
                    .AddWithValue("@NROIP", IIf(strEmp.sNRO_IP <> String.Empty, strEmp.sNRO_IP, DBNull.Value))
                    .AddWithValue("@DSCBANCO", IIf(strEmp.sDSC_BANCO <> String.Empty, strEmp.sDSC_BANCO, DBNull.Value))
                    .AddWithValue("@DSCUSUARIO", IIf(strEmp.sDSC_USUARIO <> String.Empty, strEmp.sDSC_USUARIO, DBNull.Value))
                    .AddWithValue("@PWDBANCO", IIf(strEmp.sPWD_BANCO <> String.Empty, strEmp.sPWD_BANCO, DBNull.Value))
                    .AddWithValue("@FLGFISCAL", IIf(strEmp.sFLG_FISCAL <> String.Empty, strEmp.sFLG_FISCAL, DBNull.Value))
                    .AddWithValue("@DTASENHA", IIf(strEmp.sDTA_SENHA <> String.Empty, strEmp.sDTA_SENHA, DBNull.Value))
                    .AddWithValue("@QTDUSUARIOS", strEmp.iQTD_USUARIOS)
                    .AddWithValue("@QTDDIAS", strEmp.iQTD_DIAS)
                    .AddWithValue("@FLGORCAMENTO", strEmp.sFLG_ORCAMENTO)
                End With

                ' Every "@PWDEMAIL" in the SQL text is replaced with a literal wrapped in
                ' CONVERT(VARBINARY, ...), so the password is stored as binary. Single quotes are
                ' doubled to keep the value inside the literal: ab'c becomes 'ab''c'. This has to
                ' run after CommandText is loaded and before execution.
                _oComandoIxrovel.CommandText = _oComandoIxrovel.CommandText.Replace("@PWDEMAIL", "CONVERT(VARBINARY," & "'" & Replace(strEmp.sPWD_EMAIL, "'", "''") & "'" & ")")

                ' The Boolean returned by the shared executor becomes the function result. The
                ' meaning of its four flags is the same in all three functions.
                VerificaEmpresas = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' A thread abort is caught by the earlier clause and is not wrapped here. Any other
            ' error is rethrown as a plain Exception that keeps only the message text, so the
            ' original exception type and stack trace are lost to callers.
            Throw New Exception("Erro VerificaEmpresas (Local)" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes one customer address through CommandSql.UpdateEnderecos. It uses the same connection
    ''' check, shared command and False default as VerificaEmpresas.
    ''' </summary>
    Public Shared Function VerificaEnderecos(ByVal strEnd As ClassEstrutura.TB_ENDERECOS) As Boolean

        Try

            VerificaEnderecos = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateEnderecos()
                With _oComandoIxrovel.Parameters
                    ' Clearing is required again, otherwise the long company parameter list could
                    ' remain alongside the address parameters.
                    .Clear()
                    .AddWithValue("@CODCLIENTE", strEnd.sCOD_CLIENTE)
                    ' Only the store code and the building number fall back to NULL. The customer
                    ' code, address type and the text fields are sent even when empty.
                    .AddWithValue("@CODLOJA", IIf(strEnd.sCOD_LOJA <> String.Empty, strEnd.sCOD_LOJA, DBNull.Value))
                    .AddWithValue("@CODTIPOENDERECO", strEnd.sCOD_TIPO_ENDERECO)
                    .AddWithValue("@NROCEP", strEnd.sNRO_CEP)
                    .AddWithValue("@NOMELOGRADOURO", strEnd.sNOME_LOGRADOURO)
                    ' The building number is converted with ToString before the comparison, so a
                    ' value whose text form is empty is sent as DBNull.
                    .AddWithValue("@NROIMOVEL", IIf(strEnd.sNRO_IMOVEL.ToString <> String.Empty, strEnd.sNRO_IMOVEL, DBNull.Value))
                    .AddWithValue("@COMPLLOGR", strEnd.sCOMPL_LOGR)
                    .AddWithValue("@BAIRRO", strEnd.sBAIRRO)
                    .AddWithValue("@MUNICIPIO", strEnd.sMUNICIPIO)
                    .AddWithValue("@NROFONE", strEnd.sNRO_FONE)
                End With

                ' Result is True or False as returned by the executor. It stays False when
                ' VerCaixa fails.
                VerificaEnderecos = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Same wrapping as in VerificaEmpresas: only the message of the inner error survives.
            Throw New Exception("Erro VerificaEnderecos" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes a product location (code and description) through CommandSql.UpdateEnderecoPrd, using
    ''' the same sequence as the other two functions.
    ''' </summary>
    Public Shared Function VerificaEnderecoPrd(ByVal strEndPrd As ClassEstrutura.TB_ENDERECO_PRODUTO) As Boolean

        Try

            VerificaEnderecoPrd = False
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If _bIxrovel Then

                _oComandoIxrovel.Connection = _oConexaoIxrovel
                ' Loading new text replaces whatever statement the shared command held, including
                ' the text changed by the password replacement in VerificaEmpresas.
                _oComandoIxrovel.CommandText = CommandSql.UpdateEnderecoPrd()
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODENDERECOPRODUTO", strEndPrd.sCOD_ENDERECO_PRODUTO)
                    .AddWithValue("@DSCENDERECOPRODUTO", strEndPrd.sDSC_ENDERECO_PRODUTO)
                End With

                ' Both values are sent unchanged. There is no NULL fallback, so an empty
                ' description is written as an empty string.
                VerificaEnderecoPrd = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)

            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Errors are rewrapped with this function's name. A thread abort again leaves the
            ' result at False.
            Throw New Exception("Erro VerificaEnderecoPrd" & vbNewLine & ex.Message)
        End Try

    End Function

End Class
