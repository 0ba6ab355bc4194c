' Pulls scale (balança) and bank (banco) rows for the current store from the online database and
' hands each one to ClassLocal for local checking, adding progress text to the caller's sLinha
' log. Both methods share the form's _oComandoOnline command, _oAdo, _bOnline and _strGeral, so
' they overwrite each other's command text and parameters and cannot run at the same time. A
' non-empty sDtOnline limits the read to rows changed since that date; an empty one reads
' everything. Each returns True only when every row passed ClassLocal's check.
Imports Conexao
Imports Conexao.Util
Imports clseCommerce
Imports Almevik
Imports System.Math
Imports Auxiliares
Imports System.ServiceModel
Imports System.Threading

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form


    '*************************
    'EQUPAR_BALANCA'
    'TABELA: TB_BALANCA
    '*************************
    Private Function AtuBalancas(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean
        AtuBalancas = False
        Dim dTbl As New DataTable
        Dim oBalanca As ClassEstrutura.TB_BALANCA = Nothing

        Try
            Mensagem("Balanca", False, False)

            ' The connection result is stored but not tested here, so the query is attempted even
            ' when offline.
            _bOnline = VerOn(_oComandoOnline, False)

            ' The Boolean asks CommandSql for the query variant that filters by last-change date,
            ' which matches the optional @DTAULTALTERACAO parameter added below.
            _oComandoOnline.CommandText = CommandSql.Balanca(sDtOnline <> String.Empty)

            With _oComandoOnline.Parameters
                .Clear()

                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)

                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End If
            End With

            If _oAdo.GenericReadSql(dTbl, _oComandoOnline, "BALANCA", Nothing, True) AndAlso dTbl.Rows.Count > 0 Then
                sLinha &= "Dado(s) Encontrado(s) " & dTbl.Rows.Count & "." & vbNewLine

                For iLinha As Integer = 0 To dTbl.Rows.Count - 1

                    Mensagem("Balanca " & (iLinha + 1) & " De " & dTbl.Rows.Count, False, False)

                    With dTbl.Rows(iLinha)
                        oBalanca = Nothing

                        ' Rows with a null COD_BALANCA are skipped without any log entry.
                        If (.Item("COD_BALANCA") IsNot DBNull.Value) Then

                            oBalanca.sCOD_BALANCA = .Item("COD_BALANCA")
                            oBalanca.sDSC_BALANCA = .Item("DSC_BALANCA").ToString()
                            oBalanca.sFLG_PADRAO = .Item("FLG_PADRAO").ToString()
                            oBalanca.sDSC_AUXILIAR = .Item("DSC_AUXILIAR").ToString()

                            ' The first row that ClassLocal rejects is logged and ends the method
                            ' with False, so later rows are not processed.
                            If Not (ClassLocal.VerificaBalanca(oBalanca)) Then
                                sLinha &= "Verifica TB_BALANCA ERRO  => COD_BALANCA:" & oBalanca.sCOD_BALANCA & vbNewLine
                                Exit Function
                            End If
                        End If
                    End With
                Next

            End If

            ' Also reached when the query returns no rows, so an empty result still counts as
            ' success.
            AtuBalancas = True

        Catch ex1 As ThreadAbortException

        Catch ex As Exception
            sLinha &= "Erro AtuBalanca:" & vbNewLine & ex.Message & vbNewLine
            ' The text is added to sLinha before the throw, so the caller's log keeps the message
            ' even though the exception propagates.
            Throw New Exception("Erro AtuBalanca" & vbNewLine & ex.Message)
        End Try
    End Function

    '*************************
    '*     EQUPAR_TABADM
    '*************************
    Private Function AtuBanco(ByRef sLinha As String, ByVal sGetDate As String, sDtOnline As String) As Boolean
        AtuBanco = False
        Dim dTbl As New DataTable
        Dim oBanco As ClassEstrutura.TB_BANCO = Nothing

        Try
            Mensagem("Banco", False, False)

            ' Whatever is in _strGeral after VerOn is what gets logged as the database name and
            ' IP.
            _strGeral = Nothing

            sLinha &= "Verificando Banco AtuBanco." & vbNewLine

            _bOnline = VerOn(_oComandoOnline, False)

            sLinha &= "Conectado Banco AtuBanco " & _bOnline & "." & vbNewLine

            ' When offline the method returns False without touching the command.
            If _bOnline Then
                sLinha &= "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
                _oComandoOnline.CommandText = CommandSql.Bancos()

                If sDtOnline <> String.Empty Then
                    With _oComandoOnline.Parameters
                        .Clear()

                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End With
                Else
                    ' With no date, the text is cut at the first WHERE, matched without regard to
                    ' case, so the filter clause and anything after it are dropped and every bank
                    ' row is read. The parameters are not cleared on this path.
                    If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If


                If _oAdo.GenericReadSql(dTbl, _oComandoOnline, "TB_BANCO", Nothing, True) AndAlso dTbl.Rows.Count > 0 Then
                    sLinha &= "Dado(s) Encontrado(s) " & dTbl.Rows.Count & "." & vbNewLine

                    For iLinha As Integer = 0 To dTbl.Rows.Count - 1

                        Mensagem("Banco " & (iLinha + 1) & " De " & dTbl.Rows.Count, False, False)

                        With dTbl.Rows(iLinha)
                            oBanco = Nothing

                            ' Both key columns must be non-null, and a whitespace-only COD_BANCO
                            ' is skipped too, because ClassLocal identifies a bank by code and
                            ' type.
                            If (.Item("COD_BANCO") IsNot DBNull.Value AndAlso .Item("FLG_TIPO") IsNot DBNull.Value) Then

                                If .Item("COD_BANCO").ToString.Trim = String.Empty Then Continue For

                                oBanco.sCOD_BANCO = .Item("COD_BANCO")
                                oBanco.sFLG_TIPO = .Item("FLG_TIPO")
                                oBanco.sDSC_BANCO = .Item("DSC_BANCO").ToString()
                                oBanco.sNRO_CGCPF = .Item("NRO_CGCPF").ToString()
                                ' These four numeric columns are assigned without ToString, so a
                                ' DBNull in any of them fails conversion and lands in the general
                                ' Catch, which rethrows.
                                oBanco.iNRO_DIAS = .Item("NRO_DIAS")
                                oBanco.iNRO_DIAPRC = .Item("NRO_DIAPRC")
                                oBanco.sNRO_MAQUINA = .Item("NRO_MAQUINA").ToString()
                                oBanco.dPER_TAXA_FINANCEIRA = .Item("PER_TAXA_FINANCEIRA")
                                oBanco.dVLR_LIMITE = .Item("VLR_LIMITE")
                                oBanco.sSTS_BANCO = .Item("STS_BANCO").ToString()

                                oBanco.sIDE_TRANSACAO = .Item("IDE_TRANSACAO").ToString()
                                oBanco.sDSC_CONTATO = .Item("DSC_CONTATO").ToString()
                                oBanco.sDSC_EMAIL = .Item("DSC_EMAIL").ToString()
                                oBanco.sINS_ESTADUAL = .Item("INS_ESTADUAL").ToString()
                                oBanco.sNRO_CEP = .Item("NRO_CEP").ToString()
                                oBanco.sDSC_ENDERECO = .Item("DSC_ENDERECO").ToString()
                                oBanco.sDSC_BAIRRO = .Item("DSC_BAIRRO").ToString()
                                oBanco.sDSC_CIDADE = .Item("DSC_CIDADE").ToString()
                                oBanco.sUF = .Item("UF").ToString()
                                oBanco.sDSC_COMPLEMENTO = .Item("DSC_COMPLEMENTO").ToString()
                                oBanco.sNRO_FONE = .Item("NRO_FONE").ToString()
                                oBanco.sNRO_DDD = .Item("NRO_DDD").ToString()
                                oBanco.sNRO_MAQUINA = .Item("NRO_MAQUINA").ToString()
                                oBanco.sCOD_CARTAO = .Item("COD_CARTAO").ToString()
                                ' A rejected row ends the method early with False, which also
                                ' skips the Update_Down below.
                                If Not (ClassLocal.VerificaBanco(oBanco)) Then
                                    sLinha &= "Verifica TB_BANCO ERRO  => COD_BANCO:" & oBanco.sCOD_BANCO & " - " & oBanco.sFLG_TIPO & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next

                    ' The TABADM download is recorded for this store with sGetDate and _sVersao
                    ' only after at least one row was read and every row passed.
                    _oComandoOnline.CommandText = CommandSql.Update_Down(Almevik.ProPublicas.sCodLoja, "TABADM", sGetDate, _sVersao)

                    _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                End If

                ' True whenever the connection was up, including when no rows came back and no
                ' Update_Down was run.
                AtuBanco = True
            End If


        Catch ex1 As ThreadAbortException

        Catch ex As Exception
            sLinha &= "ERRO AtuBanco: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuBanco" & vbNewLine & ex.Message)
        End Try
    End Function


End Class
