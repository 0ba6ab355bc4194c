' Writes store data into a database through one shared connection and one shared command, with one
' Shared Function per table, each returning True only when its execution step reports success.
' Every method first calls VerCaixa with the shared _oConexaoIxrovel and _oComandoIxrovel and
' keeps the result in the shared _bIxrovel. When that result is False, nothing runs and False is
' returned. The single-record methods clear the command's parameters, bind the record's fields and
' run the text from a CommandSql builder through _oAdo.GenericExecSqlNonQuery. The two DataTable
' methods loop over rows instead, and since the command is a shared field, overlapping calls would
' use the same command object.
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Data.SqlTypes
Imports Auxiliares

Partial Public Class ClassLocal
    'Variaveis para Comandos de Conexão


    '*************************************************************************
    '
    '   Atualização dos Contatos
    '
    '*************************************************************************
    Public Shared Function VerificaContato(dtTpContato As DataTable, dtContato As DataTable) As Boolean
        ' A new instance is made for each row, but only rows that pass the null check below add
        ' SQL, so a skipped row leaves no statement behind.
        Dim strTpContato As ClassEstrutura.TB_TIPO_CONTATO = Nothing
        Dim strContato As ClassEstrutura.TB_CONTATO = Nothing
        Dim bVerifica As Boolean
        Try

            ' Starts False so that a failed connection check, or a failed contact-type batch,
            ' makes the method return False without running later steps.
            bVerifica = False

            ' cria a conexao
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If (_bIxrovel) Then
                ' The shared command may still hold text from an earlier call. The statements
                ' below are appended with &=, so every contact type goes into a single batch that
                ' runs once.
                _oComandoIxrovel.CommandText = String.Empty

                'Tipo de Contatos
                For nTpContato As Integer = 0 To dtTpContato.Rows.Count - 1
                    With dtTpContato.Rows(nTpContato)
                        strTpContato = New ClassEstrutura.TB_TIPO_CONTATO
                        ' Rows with a null COD_TIPO_CONTATO are skipped. Single quotes are removed
                        ' rather than doubled before the value reaches SQL text, so a description
                        ' like D'Agua is stored as DAgua.
                        If (Not .Item("COD_TIPO_CONTATO") Is DBNull.Value) Then
                            strTpContato.sCOD_TIPO_CONTATO = .Item("COD_TIPO_CONTATO")
                            strTpContato.sDSC_TIPO_CONTATO = .Item("DSC_TIPO_CONTATO").ToString.Replace("'", "")

                            _oComandoIxrovel.CommandText &= CommandSql.UpdateTipoContato(strTpContato)
                        End If
                    End With
                Next

                ' Contacts are written only after the contact-type batch succeeds, and this call
                ' uses a different flag set from the contact batches below. If it fails, bVerifica
                ' stays False and no contact is touched.
                If _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True) Then
                    ' Cleared so that the contact batch does not run the type statements a second
                    ' time.
                    _oComandoIxrovel.CommandText = String.Empty

                    'Contatos
                    For nCont As Integer = 0 To dtContato.Rows.Count - 1
                        With dtContato.Rows(nCont)
                            strContato = New ClassEstrutura.TB_CONTATO
                            ' Rows with a null COD_CLIENTE add no statement, but they still reach
                            ' the flush check below, so a flush can fall on a skipped row.
                            If (Not .Item("COD_CLIENTE") Is DBNull.Value) Then
                                strContato.sCOD_TIPO_CONTATO = .Item("COD_TIPO_CONTATO").ToString.Trim
                                strContato.sCOD_CLIENTE = .Item("COD_CLIENTE").trim
                                ' As with contact types, quotes are stripped from the free-text
                                ' fields because UpdateContato's output is joined straight into
                                ' the command text.
                                strContato.sDSC_CONTATO = .Item("DSC_CONTATO").ToString.Trim.Replace("'", "")
                                strContato.sNOME_CONTATO = .Item("NOME_CONTATO").ToString.Trim.Replace("'", "")
                                strContato.sNS_CONTATO = .Item("NS_CONTATO").ToString.Trim.Replace("'", "")

                                _oComandoIxrovel.CommandText &= CommandSql.UpdateContato(strContato)
                            End If

                            If Not _oComandoIxrovel.CommandText = String.Empty Then
                                ' Flushes when the row index is a nonzero multiple of 500. With
                                ' 1,203 rows, the first run covers rows 0–500 (501 rows) at index
                                ' 500 and the second covers rows 501–1000 at index 1000. The
                                ' remaining rows 1001–1202 run after the loop.
                                If nCont > 0 AndAlso nCont Mod 500 = 0 Then
                                    If _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, False, True) Then
                                        bVerifica = True
                                        _oComandoIxrovel.CommandText = String.Empty
                                    Else
                                        ' A failed flush ends the method with False. Batches that
                                        ' already ran were separate executions, and this method
                                        ' does not undo them.
                                        bVerifica = False
                                        Exit Function
                                    End If
                                End If
                            End If
                        End With
                    Next

                    ' Runs whatever is left after the last multiple of 500. If every row was
                    ' flushed or skipped, the text is empty and nothing runs here.
                    If Not _oComandoIxrovel.CommandText = String.Empty Then
                        If _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, True, False, False, True) Then
                            bVerifica = True
                        Else
                            bVerifica = False
                            Exit Function
                        End If
                    End If
                    ' Reached even when dtContato is empty or every row was skipped, so "no
                    ' contacts to write" counts as success.
                    bVerifica = True
                End If
            End If
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The new exception carries the method name and the original message but not the
            ' original exception as an inner exception. A ThreadAbortException instead falls
            ' through to return the current bVerifica.
            Throw New Exception("Erro VerificaContato" & vbNewLine & ex.Message)
        End Try

        Return bVerifica
    End Function

    '*************************************************************************
    '
    '   Atualização dos Dados Controlados
    '
    '*************************************************************************
    Public Shared Function VerificaControlado(strControlado As ClassEstrutura.TB_CONTROLADO) As Boolean
        Dim bVerifica As Boolean
        Try
            bVerifica = False

            ' cria conexão c caixa
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If (_bIxrovel) Then
                ' Unlike VerificaContato, the single-record methods bind the connection explicitly
                ' before setting the text.
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateControlado
                With _oComandoIxrovel.Parameters
                    ' The shared command keeps parameters from whichever method used it last, so
                    ' they must be cleared before binding this record's set.
                    .Clear()
                    .AddWithValue("@CODPRODUTO", strControlado.sCOD_PRODUTO)
                    .AddWithValue("@CODMS", strControlado.sCOD_MS)
                    ' Empty strings become DBNull, so a blank sCOD_DCB is stored as NULL. The
                    ' product, MS code, store and quantity are passed as they are, so an empty
                    ' string there stays an empty string.
                    .AddWithValue("@CODDCB", IIf(strControlado.sCOD_DCB = "", DBNull.Value, strControlado.sCOD_DCB))
                    .AddWithValue("@CODRECEITUARIO", IIf(strControlado.sCOD_RECEITUARIO = "", DBNull.Value, strControlado.sCOD_RECEITUARIO))
                    .AddWithValue("@CODTIPOLIVRO", IIf(strControlado.sCOD_TIPO_LIVRO = "", DBNull.Value, strControlado.sCOD_TIPO_LIVRO))
                    .AddWithValue("@DSCAPRESENTACAO", IIf(strControlado.sDSC_APRESENTACAO = "", DBNull.Value, strControlado.sDSC_APRESENTACAO))
                    .AddWithValue("@DSCLISTA", IIf(strControlado.sDSC_LISTA = "", DBNull.Value, strControlado.sDSC_LISTA))
                    .AddWithValue("@DSCSUBSTANCIA", IIf(strControlado.sDSC_SUBSTANCIA = "", DBNull.Value, strControlado.sDSC_SUBSTANCIA))
                    .AddWithValue("@FLGBMPO", IIf(strControlado.sFLG_BMPO = "", DBNull.Value, strControlado.sFLG_BMPO))
                    .AddWithValue("@FLGMENSAL", IIf(strControlado.sFLG_MENSAL = "", DBNull.Value, strControlado.sFLG_MENSAL))
                    .AddWithValue("@FLGSNGPC", IIf(strControlado.sFLG_SNGPC = "", DBNull.Value, strControlado.sFLG_SNGPC))
                    .AddWithValue("@STSCONTROLADO", IIf(strControlado.sSTS_CONTROLADO = "", DBNull.Value, strControlado.sSTS_CONTROLADO))
                    .AddWithValue("@CODLOJA", strControlado.sCOD_LOJA)
                    .AddWithValue("@QTDPADRAO", strControlado.dQTD_PADRAO)

                End With

                ' The execution result is the method's result. The IIf calls above return Object,
                ' so AddWithValue infers each parameter's type from the runtime value, either a
                ' String or DBNull.
                bVerifica = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaControlado" & vbNewLine & ex.Message)
        End Try

        Return bVerifica
    End Function

    '*************************************************************************
    '
    '   Atualização dos Dados Crediário
    '
    '*************************************************************************
    Public Shared Function VerificaCrediario(strCred As ClassEstrutura.TB_CREDIARIO) As Boolean
        Dim bVerifica As Boolean
        Try
            bVerifica = False

            ' cria conexão c caixa
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If (_bIxrovel) Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateCrediario
                With _oComandoIxrovel.Parameters
                    .Clear()
                    ' No empty-to-NULL mapping is applied here: every field, including the numeric
                    ' ones, is bound with the value and type it has on the record.
                    .AddWithValue("@CODCREDIARIO", strCred.sCOD_CREDIARIO)
                    .AddWithValue("@CODUSUARIO", strCred.sCOD_USUARIO)
                    .AddWithValue("@CODLOJA", strCred.sCOD_LOJA)
                    .AddWithValue("@NROINICIAL", strCred.iNRO_INICIAL)
                    .AddWithValue("@QTDPARCELAS", strCred.iQTD_PARCELAS)
                    .AddWithValue("@QTDPERIODO", strCred.iQTD_PERIODO)
                    .AddWithValue("@VLRMINIMO", strCred.dVLR_MINIMO)
                    .AddWithValue("@PERJUROS", strCred.dPER_JUROS)
                End With

                bVerifica = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaCrediario" & vbNewLine & ex.Message)
        End Try

        Return bVerifica
    End Function

    '*************************************************************************
    '
    '   Atualização das Curvas Abc
    '
    '*************************************************************************
    Public Shared Function VerificaCurvas(strCurvas As ClassEstrutura.TB_CURVAS) As Boolean
        Dim bVerifica As Boolean
        Try
            bVerifica = False

            ' cria conexão c caixa
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If (_bIxrovel) Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateCurvas
                With _oComandoIxrovel.Parameters
                    .Clear()
                    ' Four values are bound. Only the two code fields and the store come from
                    ' strings, and the percentage keeps its numeric type.
                    .AddWithValue("@IDEABC", strCurvas.sIDE_ABC)
                    .AddWithValue("@FLGABC", strCurvas.sFLG_ABC)
                    .AddWithValue("@CODLOJA", strCurvas.sCOD_LOJA)
                    .AddWithValue("@PERABC", strCurvas.dPER_ABC)
                End With

                bVerifica = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaCurvas" & vbNewLine & ex.Message)
        End Try

        Return bVerifica
    End Function

    '*************************************************************************
    '
    '   Atualização dos Dados de Bancarios das Lojas
    '
    '*************************************************************************
    Public Shared Function VerificaDadosBco(strDadosBco As ClassEstrutura.TB_DADOS_BANCO) As Boolean
        Dim bVerifica As Boolean
        Try
            bVerifica = False

            ' cria conexão c caixa
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If (_bIxrovel) Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateDadosBco
                With _oComandoIxrovel.Parameters
                    .Clear()
                    ' Unlike VerificaControlado, these fields are bound as they are, so a blank
                    ' address or contact field is stored as an empty string, not NULL.
                    .AddWithValue("@IDEDADOSBANCO", strDadosBco.sIDE_DADOS_BANCO)
                    .AddWithValue("@CODLOJA", strDadosBco.sCOD_LOJA)
                    .AddWithValue("@CODBANCO", strDadosBco.sCOD_BANCO)
                    .AddWithValue("@NROAGENCIA", strDadosBco.sNRO_AGENCIA)
                    .AddWithValue("@DIGAGENCIA", strDadosBco.sDIG_AGENCIA)
                    .AddWithValue("@NROMODALIDADE", strDadosBco.sNRO_MODALIDADE)
                    .AddWithValue("@NROCONTA", strDadosBco.sNRO_CONTA)
                    .AddWithValue("@DIGCONTA", strDadosBco.sDIG_CONTA)
                    .AddWithValue("@NROCARTEIRA", strDadosBco.sNRO_CARTEIRA)
                    .AddWithValue("@DSCBAIRRO", strDadosBco.sDSC_BAIRRO)
                    .AddWithValue("@DSCCOMPLEMENTO", strDadosBco.sDSC_COMPLEMENTO)
                    .AddWithValue("@DSCENDERECO", strDadosBco.sDSC_ENDERECO)
                    .AddWithValue("@DSCMUNICIPIO", strDadosBco.sDSC_MUNICIPIO)
                    .AddWithValue("@NROCEP", strDadosBco.sNRO_CEP)
                    .AddWithValue("@NRODDD", strDadosBco.sNRO_DDD)
                    .AddWithValue("@NROTELEFONE", strDadosBco.sNRO_TELEFONE)
                    .AddWithValue("@NRODDDFAX", strDadosBco.sNRO_DDD_FAX)
                    .AddWithValue("@NROFAX", strDadosBco.sNRO_FAX)
                    .AddWithValue("@STSDADOS", strDadosBco.sSTS_DADOS)
                    .AddWithValue("@DSCEMAIL", strDadosBco.sDSC_EMAIL)
                    .AddWithValue("@DSCCONTATO", strDadosBco.sDSC_CONTATO)
                    .AddWithValue("@VLRSALDO", strDadosBco.dVLR_SALDO)
                    .AddWithValue("@NRODIAS", strDadosBco.iNRO_DIAS)
                    .AddWithValue("@VLRINICIAL", strDadosBco.dVLR_INICIAL)
                    ' VB compares a String with Nothing as if Nothing were an empty string, so
                    ' both an empty and an unset sDTA_INICIAL are sent as DBNull.
                    .AddWithValue("@DTAINICIAL", IIf(strDadosBco.sDTA_INICIAL <> Nothing, strDadosBco.sDTA_INICIAL, DBNull.Value))
                    ' Only UF and the start date are mapped to NULL when blank.
                    .AddWithValue("@UF", IIf(strDadosBco.sUF <> "", strDadosBco.sUF, DBNull.Value))
                    .AddWithValue("@FLGTIPO", strDadosBco.sFLG_TIPO)

                End With

                bVerifica = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The bank code is added to the message so the failing record can be found when many
            ' banks are sent one after another.
            Throw New Exception("Erro VerificaDadosBco (" & strDadosBco.sCOD_BANCO.ToString & ")" & vbNewLine & ex.Message)
        End Try

        Return bVerifica
    End Function

    '*************************************************************************
    '
    '   Atualização dos Dados de Parametros da Operacao
    '
    '*************************************************************************
    Public Shared Function VerificaDadosOperacao(sCodClas As String, dtDadosOperacao As DataTable) As Boolean
        ' One instance is reused for every row, and each row overwrites all thirteen fields set
        ' below, so no value carries over from the previous row.
        Dim strDadosOperacao As New ClassEstrutura.TB_DADOS_OPERACAO
        Dim bVerifica As Boolean

        Try
            bVerifica = False

            ' cria conexão c caixa
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If (_bIxrovel) Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel

                ' With zero rows the loop does not run and False is returned even though the
                ' connection check passed, unlike VerificaContato, which returns True in that
                ' case.
                For nLinha As Integer = 0 To dtDadosOperacao.Rows.Count - 1
                    With dtDadosOperacao.Rows(nLinha)
                        ' COD_CFOP and FLG_ESTADO go through ToString, so NULL becomes an empty
                        ' string. The other columns are converted directly, and a NULL in any of
                        ' them throws a cast error that is wrapped at the catch below.
                        strDadosOperacao.sCOD_CLASSIFICACAO = .Item("COD_CLASSIFICACAO")
                        strDadosOperacao.sIDE_CFOP = .Item("COD_CFOP").ToString
                        strDadosOperacao.sCOD_TRIBUTACAO = .Item("COD_TRIBUTACAO")
                        strDadosOperacao.sCOD_SITUACAO = .Item("COD_SITUACAO")
                        strDadosOperacao.sFLG_TIPO_OPERACAO = .Item("FLG_TIPO_OPERACAO")
                        strDadosOperacao.sFLG_OPERACAO = .Item("FLG_OPERACAO")
                        strDadosOperacao.sCOD_LOJA = .Item("COD_LOJA")
                        strDadosOperacao.sFLG_CGCPF = .Item("FLG_CGCPF")
                        strDadosOperacao.sFLG_ESTADO = .Item("FLG_ESTADO").ToString
                        strDadosOperacao.sCOD_PRODUTO = .Item("COD_PRODUTO")
                        strDadosOperacao.dPER_TRIBUTACAO = .Item("PER_TRIBUTACAO")
                        strDadosOperacao.dPER_DESNERADO = .Item("PER_DESONERADO")
                        strDadosOperacao.sFLG_DESONERADO = .Item("FLG_DESONERADO")
                    End With

                    ' Cleared on every row because the same command is reused and each row binds
                    ' the same parameter names again.
                    With _oComandoIxrovel.Parameters
                        .Clear()
                        .AddWithValue("@CODCLASSIFICACAO", strDadosOperacao.sCOD_CLASSIFICACAO)
                        .AddWithValue("@CODCFOP", strDadosOperacao.sIDE_CFOP)
                        .AddWithValue("@CODTRIBUTACAO", strDadosOperacao.sCOD_TRIBUTACAO)
                        .AddWithValue("@CODSITUACAO", strDadosOperacao.sCOD_SITUACAO)
                        .AddWithValue("@FLGTIPOOPERACAO", strDadosOperacao.sFLG_TIPO_OPERACAO)
                        .AddWithValue("@FLGOPERACAO", strDadosOperacao.sFLG_OPERACAO)
                        .AddWithValue("@FLGCGCPF", strDadosOperacao.sFLG_CGCPF)
                        .AddWithValue("@CODLOJA", strDadosOperacao.sCOD_LOJA)
                        .AddWithValue("@CODPRODUTO", strDadosOperacao.sCOD_PRODUTO)
                        .AddWithValue("@PERTRIBUTACAO", strDadosOperacao.dPER_TRIBUTACAO)
                        ' A NULL FLG_ESTADO arrives here as an empty string and is sent back as
                        ' DBNull.
                        .AddWithValue("@FLGESTADO", IIf(strDadosOperacao.sFLG_ESTADO <> String.Empty, strDadosOperacao.sFLG_ESTADO, DBNull.Value))
                        .AddWithValue("@PERDESONERADO", strDadosOperacao.dPER_DESNERADO)
                        .AddWithValue("@FLGDESONERADO", strDadosOperacao.sFLG_DESONERADO)

                    End With
                    ' The same text is set on every iteration. Each row runs as its own execution,
                    ' not as part of a batch.
                    _oComandoIxrovel.CommandText = CommandSql.UpdateDadosOperacao()

                    bVerifica = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
                    ' The loop stops at the first failed row, and False is returned. Rows written
                    ' before it stay written.
                    If Not bVerifica Then Exit For

                Next
            End If
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaDadosOperacao" & vbNewLine & ex.Message)
        End Try

        Return bVerifica
    End Function

    '*************************************************************************
    '
    '   Atualização dos Dados do eCommerce
    '
    '*************************************************************************
    Public Shared Function VerificaeCommerceConfig(strTabela As ClassEstrutura.TB_ECOMMERCE_CONFIG) As Boolean
        ' Initialised at the declaration instead of inside Try, but with the same effect: a failed
        ' connection check returns False.
        Dim bVerifica As Boolean = False

        Try
            ' cria conexão c caixa
            _bIxrovel = VerCaixa(_oConexaoIxrovel, _oComandoIxrovel, False)

            If (_bIxrovel) Then
                _oComandoIxrovel.Connection = _oConexaoIxrovel
                _oComandoIxrovel.CommandText = CommandSql.UpdateeCommerceConfig
                With _oComandoIxrovel.Parameters
                    .Clear()
                    .AddWithValue("@CODECOMMERCE", strTabela.sCOD_ECOMMERCE)
                    .AddWithValue("@DSCECOMMERCE", strTabela.sDSC_ECOMMERCE)
                    .AddWithValue("@STATUSECOMMERCE", strTabela.sSTATUS_ECOMMERCE)
                    .AddWithValue("@CODLOJA", strTabela.sCOD_LOJA)

                End With

                ' Four parameters are bound as they are, with no blank-to-NULL mapping.
                bVerifica = _oAdo.GenericExecSqlNonQuery(_oComandoIxrovel, False, False, True, True)
            End If

        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro VerificaeCommerceConfig" & vbNewLine & ex.Message)
        End Try

        Return bVerifica
    End Function

End Class
