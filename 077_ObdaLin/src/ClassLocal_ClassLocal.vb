' Shared helpers on ClassLocal that run SQL through one shared connection (_oConexaoIxrovel) and
' one shared command (_oComandoIxrovel). Each public method first calls VerCaixa, which reuses the
' connection if it is not Closed or rebuilds it through ProPublicas.VerDadosInicial, then binds
' the command to it. The result is stored in _bIxrovel and gates the rest of the method. Each
' Verifica method sets CommandText from CommandSql, clears and refills the parameter collection
' from a ClassEstrutura structure, and returns the Boolean from _oAdo.GenericExecSqlNonQuery.
' PesquisaProdutoEst reads stock rows into a DataTable, and Script runs a table-population script
' chosen by the company's branch. Every call overwrites the text and parameters of the same
' command object, so two calls must not run at once.
Imports System.Threading
Imports Almevik

Partial Public Class ClassLocal

#Region "Variáveis"
#End Region

#Region "PesquisaProdutoEst - "
   ''' <summary>
   ''' Returns the stock rows for one product in the current shop, or an empty DataTable with no
   ''' columns when the connection is unavailable, the read fails or no rows match.
   ''' </summary>
   Public Shared Function PesquisaProdutoEst(ByVal sCodProduto As String) As DataTable
      Dim dtEst As DataTable
      Dim dt As New DataTable
      dtEst = New DataTable
      Try
         ' bScript is passed as False explicitly, which is the same as the optional default the
         ' other methods rely on.
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)
         If _bIxrovel Then
            ' The product code and shop code go into the SQL text built by CommandSql.AtuaPrdEs
            ' instead of into the parameter collection.
            _oComandoIxrovel.CommandText = CommandSql.AtuaPrdEs(sCodProduto, ProPublicas.sCodLoja, String.Empty, String.Empty)
            ' The rows are read into the scratch table dt under the table name "Estoque", and
            ' dtEst only takes dt's place afterwards if the read succeeded.
            If _oAdo.GenericReadSql(dt, _oComandoIxrovel, "Estoque", Nothing, True) Then
               ' With zero rows the caller gets the fresh dtEst, not dt, so even the column schema
               ' from the read is dropped. With three rows the caller gets dt itself.
               If dt.Rows.Count > 0 Then dtEst = dt
            End If
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         ' Only the original message is carried into the new exception, prefixed with the method
         ' name. It is not attached as an inner exception.
         Throw New Exception("Erro PesquisaProdutoEst" & vbNewLine & ex.Message)
      End Try
      Return dtEst
   End Function
#End Region

#Region "Script - "
   ''' <summary>
   ''' Returns False when no connection can be obtained, because the function's return value is
   ''' never assigned on that path.
   ''' </summary>
   Public Shared Function Script() As Boolean
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then

            ' bRamoSuper is True only when an company row exists, has a COD_RAMO column, and that
            ' column holds "M" or "T". A missing row, a missing column or any other code leaves it
            ' False.
            Dim bRamoSuper As Boolean = False
            If Not Auxiliares.Publicas.drEmpresa Is Nothing Then
               ' IndexOf returns -1 for an absent column, so this test keeps the ! field access
               ' below from running against a table without COD_RAMO.
               If Not Auxiliares.Publicas.drEmpresa.Table.Columns.IndexOf("COD_RAMO") = -1 Then
                  If Auxiliares.Publicas.drEmpresa!COD_RAMO = "M" OrElse
                     Auxiliares.Publicas.drEmpresa!COD_RAMO = "T" Then
                     bRamoSuper = True
                  End If
               End If
            End If

            ' Auxiliares.Script.Alimenta_Tabelas returns different script text depending on the
            ' branch flag, and @CODLOJA is the only parameter the script receives.
            _oComandoIxrovel.CommandText = Auxiliares.Script.Alimenta_Tabelas(bRamoSuper)
            With _oComandoIxrovel.Parameters
               .Clear()
               ' The shop code is trimmed, so padding stored in ProPublicas.sCodLoja does not
               ' reach the script.
               .AddWithValue("@CODLOJA", Trim(ProPublicas.sCodLoja))
            End With
            ' This call differs from the Verifica calls only in its first flag (True here, False
            ' there).
            Script = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, True, True)
         End If
      Catch ex As Exception
         Throw New Exception("Erro Script" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerCaixa com script - "
   ''' <summary>
   ''' ByRef lets the caller's connection and command be replaced or rebound. Callers pass the
   ''' shared _oConexaoIxrovel and _oComandoIxrovel, so every method here ends up on the same connection.
   ''' </summary>
   Public Shared Function VerCaixa(ByRef oConexaoIxrovel As Object, ByRef oComandoIxrovel As Conexao.GenericCommand, Optional ByVal bScript As Boolean = False) As Boolean
      ' The inner Try exists because the connection is typed Object, so .state is late-bound. A
      ' Nothing connection or one without a state member throws, and that exception is turned into
      ' False here.
      Try
         Try
            ' Any state other than Closed counts as usable. For example, Open or Broken both give
            ' True and the connection is reused without reconnecting.
            VerCaixa = oConexaoIxrovel.state <> ConnectionState.Closed
         Catch ex As Exception
            VerCaixa = False
         End Try
         If VerCaixa = False Then
            ' Each reconnect replaces the shared _strGeral with a new Server object before it is
            ' handed to VerDadosInicial.
            _strGeral = New Conexao.Util.Server
            ' The Boolean returned by VerDadosInicial decides success. The call passes the shared
            ' _sCodLoja, the bScript flag and SqlServer as the connection type.
            VerCaixa = ProPublicas.VerDadosInicial(Nothing, _strGeral, oConexaoIxrovel, bScript, False, _sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.SqlServer, False)
         End If
         If VerCaixa Then
            ' The command is rebound only on success. On failure it keeps whatever connection it
            ' had before.
            oComandoIxrovel.Connection = oConexaoIxrovel
         End If
      Catch ex As ThreadAbortException
         ' ThreadAbortException is rethrown here, while most other methods in this class catch it
         ' with an empty handler.
         Throw ex
      Catch ex As Exception
         Throw New Exception("Erro VerCaixa - " & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "Funções de verificações e atualizações "

#Region "VerificaAcesso - "
   ''' <summary>
   ''' Writes one access record through CommandSql.UpdateAcessos and returns True only when the
   ''' execution reports success. Returns False if no connection is available.
   ''' </summary>
   Public Shared Function VerificaAcesso(strAcesso As ClassEstrutura.TB_ACESSOS) As Boolean
      VerificaAcesso = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            ' This repeats the binding VerCaixa already made on success. Every Verifica method
            ' does the same.
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateAcessos()

            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               ' Clearing is required because the shared command still holds the parameters of
               ' whichever method ran last.
               .Clear()
               .AddWithValue("@CODUSUARIOSISTEMA", strAcesso.sCOD_USUARIO_SISTEMA)
               .AddWithValue("@ACESSOTOTAL", strAcesso.sACESSO_TOTAL)
               ' The shop code comes from the structure here, not from ProPublicas.sCodLoja.
               .AddWithValue("@CODLOJA", strAcesso.sCOD_LOJA)
               .AddWithValue("@IDMODULO", strAcesso.sID_MODULO)
            End With

            VerificaAcesso = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
         ' Like VerCaixa, this method lets a thread abort propagate instead of swallowing it.
         Throw ex
      Catch ex As Exception
         Throw New Exception("Erro VerificaAcesso" & vbNewLine & ex.Message)
      End Try
   End Function

#End Region

#Region "VerificaAcompProd - "
   ''' <summary>
   ''' Writes one product-accompaniment record through CommandSql.UpdateAcompProduto, following the
   ''' same connect, clear, fill and execute sequence.
   ''' </summary>
   Public Shared Function VerificaAcomProd(strAcomp As ClassEstrutura.TB_ACOMP_PRODUTO) As Boolean
      VerificaAcomProd = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateAcompProduto()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODACOMPPRODUTO", strAcomp.sCOD_ACOMP_PRODUTO)
               .AddWithValue("@DSCACOMPPRODUTO", strAcomp.sDSC_ACOMP_PRODUTO)
               .AddWithValue("@FLAGACOMP", strAcomp.sFLAG_ACOMP)
               .AddWithValue("@CODGRUPOPRODUTO", strAcomp.sCOD_GRUPO_PRODUTO)
            End With
            ' The four flags passed here are the same ones every Verifica method uses.
            VerificaAcomProd = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaAcomProd" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaApresentacao - "
   ''' <summary>
   ''' Writes one presentation record, keyed by its code and linked to a product group.
   ''' </summary>
   Public Shared Function VerificaApres(strApr As ClassEstrutura.TB_APRESENTACAO) As Boolean
      VerificaApres = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateApresentacao()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODAPRESENTACAO", strApr.sCOD_APRESENTACAO)
               .AddWithValue("@DSCAPRESENTACAO", strApr.sDSC_APRESENTACAO)
               .AddWithValue("@CODGRUPOPRODUTO", strApr.sCOD_GRUPO_PRODUTO)
            End With
            VerificaApres = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaApres" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaArquivoMagnetico - "
   ''' <summary>
   ''' Writes one magnetic-file record, taking the shop code from the structure.
   ''' </summary>
   Public Shared Function VerificaArqMag(strArqMag As ClassEstrutura.TB_ARQUIVO_MAGNETICO) As Boolean
      VerificaArqMag = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateArquivoMagnetico()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODARQUIVOMAGNETICO", strArqMag.sCOD_ARQUIVO_MAGNETICO)
               .AddWithValue("@DSCARQUIVOMAGNETICO", strArqMag.sDSC_ARQUIVO_MAGNETICO)
               .AddWithValue("@STATUSARQUIVOMAGNETICO", strArqMag.sSTATUS_ARQUIVO_MAGNETICO)
               .AddWithValue("@CODLOJA", strArqMag.sCOD_LOJA)
            End With
            VerificaArqMag = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaArqMag" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaAtributo1 - "
   ''' <summary>
   ''' Writes one attribute-1 record from its code and description only.
   ''' </summary>
   Public Shared Function VerificaAtrib1(strAtrib1 As ClassEstrutura.TB_ATRIBUTO_1) As Boolean
      VerificaAtrib1 = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateAtributo1()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODATRIBUTO1", strAtrib1.sCOD_ATRIBUTO_1)
               .AddWithValue("@DSCATRIBUTO1", strAtrib1.sDSC_ATRIBUTO_1)
            End With
            VerificaAtrib1 = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaAtrib1" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaAtributo2 - "
   ''' <summary>
   ''' Writes one attribute-2 record. It mirrors VerificaAtrib1 except for the CommandSql text and
   ''' the parameter names.
   ''' </summary>
   Public Shared Function VerificaAtrib2(strAtrib2 As ClassEstrutura.TB_ATRIBUTO_2) As Boolean
      VerificaAtrib2 = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateAtributo2()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODATRIBUTO2", strAtrib2.sCOD_ATRIBUTO_2)
               .AddWithValue("@DSCATRIBUTO2", strAtrib2.sDSC_ATRIBUTO_2)
            End With
            VerificaAtrib2 = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaAtrib2" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaBalança - "
   ''' <summary>
   ''' Writes one scale record for the current shop.
   ''' </summary>
   Public Shared Function VerificaBalanca(strBalanca As ClassEstrutura.TB_BALANCA) As Boolean
      Try
         ' Unlike its siblings, this method sets its False default inside the Try. The result is
         ' the same because nothing before this line can throw.
         VerificaBalanca = False
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateBalanca()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               ' The shop code comes from ProPublicas.sCodLoja rather than from the structure, so
               ' the record is always written for the current shop.
               .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
               .AddWithValue("@CODBALANCA", strBalanca.sCOD_BALANCA)
               .AddWithValue("@DSCBALANCA", strBalanca.sDSC_BALANCA)
               .AddWithValue("@FLGPADRAO", strBalanca.sFLG_PADRAO)
               .AddWithValue("@DSCAUXILIAR", strBalanca.sDSC_AUXILIAR)
            End With
            VerificaBalanca = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaBalanca" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaBanco - "
   ''' <summary>
   ''' Writes one bank record. Three optional text fields are sent as NULL when they are empty.
   ''' </summary>
   Public Shared Function VerificaBanco(strBanco As ClassEstrutura.TB_BANCO) As Boolean
      VerificaBanco = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateBanco()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODBANCO", strBanco.sCOD_BANCO)
               .AddWithValue("@FLGTIPO", strBanco.sFLG_TIPO)
               .AddWithValue("@DSCBANCO", strBanco.sDSC_BANCO)
               ' IIf evaluates both branches and returns Object. In VB, Nothing <> String.Empty is
               ' False, so both "" and Nothing become DBNull.Value, while "X1" is sent as "X1".
               .AddWithValue("@IDETRANSACAO", IIf(strBanco.sIDE_TRANSACAO <> String.Empty, strBanco.sIDE_TRANSACAO, DBNull.Value))

               .AddWithValue("@NROCGCPF", strBanco.sNRO_CGCPF)
               ' The numeric fields have no empty-to-NULL mapping, so a zero day count or limit is
               ' stored as zero.
               .AddWithValue("@NRODIAPRC", strBanco.iNRO_DIAPRC)
               .AddWithValue("@NRODIAS", strBanco.iNRO_DIAS)
               .AddWithValue("@PERTAXAFINANCEIRA", strBanco.dPER_TAXA_FINANCEIRA)
               .AddWithValue("@STSBANCO", strBanco.sSTS_BANCO)
               .AddWithValue("@VLRLIMITE", strBanco.dVLR_LIMITE)
               .AddWithValue("@DSCCONTATO", strBanco.sDSC_CONTATO)
               .AddWithValue("@DSCEMAIL", strBanco.sDSC_EMAIL)
               .AddWithValue("@INSESTADUAL", strBanco.sINS_ESTADUAL)
               .AddWithValue("@NROCEP", strBanco.sNRO_CEP)
               .AddWithValue("@DSCENDERECO", strBanco.sDSC_ENDERECO)
               .AddWithValue("@DSCBAIRRO", strBanco.sDSC_BAIRRO)
               .AddWithValue("@DSCCIDADE", strBanco.sDSC_CIDADE)
               ' The same empty-to-DBNull rule as @IDETRANSACAO applies to the state code.
               .AddWithValue("@UF", IIf(strBanco.sUF <> String.Empty, strBanco.sUF, DBNull.Value))
               .AddWithValue("@DSCCOMPLEMENTO", strBanco.sDSC_COMPLEMENTO)
               .AddWithValue("@NROFONE", strBanco.sNRO_FONE)
               .AddWithValue("@NRODDD", strBanco.sNRO_DDD)
               .AddWithValue("@NROMAQUINA", strBanco.sNRO_MAQUINA)
               ' The card code follows the same rule, so an empty value is written as NULL rather
               ' than as an empty string.
               .AddWithValue("@CODCARTAO", IIf(strBanco.sCOD_CARTAO <> String.Empty, strBanco.sCOD_CARTAO, DBNull.Value))
            End With
            VerificaBanco = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaBanco" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaCep - "
   ''' <summary>
   ''' Writes one postal-code record. Only the user code is mapped from empty to NULL.
   ''' </summary>
   Public Shared Function VerificaCep(strCep As ClassEstrutura.TB_CEP) As Boolean
      VerificaCep = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateCep()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@NROCEP", strCep.sNRO_CEP)
               .AddWithValue("@DSCENDERECO", strCep.sDSC_ENDERECO)
               .AddWithValue("@DSCMUNICIPIO", strCep.sDSC_MUNICIPIO)
               .AddWithValue("@UF", strCep.sUF)
               .AddWithValue("@CODMUNICIPIO", strCep.sCOD_MUNICIPIO)
               ' An empty or Nothing user code is sent as DBNull.Value, which means a CEP row can
               ' be written without a user.
               .AddWithValue("@CODUSUARIO", IIf(strCep.sCOD_USUARIO <> String.Empty, strCep.sCOD_USUARIO, DBNull.Value))
            End With
            VerificaCep = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaCep" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaCFOP - "
   ''' <summary>
   ''' Writes one CFOP record from its code, description, type and flag.
   ''' </summary>
   Public Shared Function VerificaCFOP(strCfop As ClassEstrutura.TB_CFOP) As Boolean
      VerificaCFOP = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateCfop()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODCFOP", strCfop.sCOD_CFOP)
               .AddWithValue("@DSCCFOP", strCfop.sDSC_CFOP)
               .AddWithValue("@TIPCFOP", strCfop.sTIP_CFOP)
               .AddWithValue("@FLAGCFOP", strCfop.sFLAG_CFOP)
            End With
            VerificaCFOP = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         Throw New Exception("Erro VerificaCFOP" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#Region "VerificaClassificação - "
   ''' <summary>
   ''' Writes one classification record from its code and description.
   ''' </summary>
   Public Shared Function VerificaClassificacao(strClass As ClassEstrutura.TB_CLASSIFICACAO) As Boolean
      VerificaClassificacao = False
      Try
         _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel)
         If _bIxrovel Then
            _oComandoIxrovel.Connection = _oConexaoIxrovel
            _oComandoIxrovel.CommandText = CommandSql.UpdateClassificacao()
            Dim oParametros = _oComandoIxrovel.Parameters
            With oParametros
               .Clear()
               .AddWithValue("@CODCLASSIFICACAO", strClass.sCOD_CLASSIFICACAO)
               .AddWithValue("@DSCCLASSIFICACAO", strClass.sDSC_CLASSIFICACAO)
            End With
            VerificaClassificacao = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
         End If
      Catch ex As ThreadAbortException
      Catch ex As Exception
         ' The error message also names the record's code and description. The & operator turns a
         ' Nothing field into an empty string instead of throwing.
         Throw New Exception("Erro VerificaClassificacao(" & strClass.sCOD_CLASSIFICACAO & "-" & strClass.sDSC_CLASSIFICACAO & ")" & vbNewLine & ex.Message)
      End Try
   End Function
#End Region

#End Region

End Class
