' Brings the local store database up to date by running a fixed sequence of update steps, each fed
' from one row of per-table dates read through the online command. After confirming the online
' connection and the company row, it reads that row for the current store code and treats it as
' absent when INF_VERSAO is empty. It then checks the local database and calls each Atu* step in
' its own Try block, so one failing step shows a message and the rest still run. Every step
' appends a marker to the shared log string sMensagem. The Finally block writes that log to a file
' when the Debug/Arquivo setting allows it and always releases the generic connection.
Imports Auxiliares.Auxiliar
Imports System.IO
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Math
Imports System.Text

Imports ClassLocal = ObdaLin.ClsLocal
Imports CampoLocal = ObdaLin.ClsLocal.CampoLocal

Imports ClassOnline = Integracao.Apollo
Imports Integracao.Apollo

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sGetDate is never parsed here: it is appended to the log after each step marker and passed
    ''' unchanged to every step that takes it. The per-step second date comes from the store row
    ''' instead. The method returns nothing, so callers learn about failures only through the
    ''' Mensagem calls below.
    ''' </summary>
    Private Sub AtuCaixa(ByVal sGetDate As String)

        Dim sMensagem As String = New String(String.Empty)
        Dim sNomeArquivo As String = New String(String.Empty)
        Dim sNomeLjTemp As String = New String(String.Empty)
        ' Starts as Nothing so the Finally block can tell whether a writer was opened.
        Dim spForma As StreamWriter = Nothing
        Dim tbEmpresa As New DataTable
        Dim tbLjTmp As New DataTable
        Dim drLjTemp As DataRow = Nothing

        ' daLocal and oConn are handed to ClassLocal.VerCaixa below as the local command and
        ' connection holders. They are not used anywhere else in this method.
        Dim daLocal As New GenericCommand
        Dim oConn As Object = New Object

        Try

            ' _strGeral is a form-level field shared with other code. It is cleared here before
            ' the online read and cleared again right after it.
            _strGeral = Nothing

            ' The result is stored in the form-level _bOnline, not a local, so other members of
            ' the form see the latest check. Passing False is the only option used here.
            _bOnline = VerOn(_oComandoOnline, False)

            ' The branches are checked in order. For example, if the online check fails and
            ' drEmpresa is also Nothing, the user sees "Dados Loja Em Branco", not the connection
            ' message, because the ElseIf tests drEmpresa first.
            If _bOnline AndAlso Auxiliares.Publicas.drEmpresa IsNot Nothing Then

                sMensagem = String.Empty

                ' The online command is bound to the shared GenericConnection. This is the same
                ' connection the Finally block hands to DesconectarBase, so it is released on
                ' every path out of this method.
                _oComandoOnline.Connection = GenericCommand.GenericConnection

                ' sNomeArquivo is reused as the Debug/Arquivo flag, not as a file name. It starts
                ' as "N" and is passed to Configuracao. Whatever value it holds afterwards decides
                ' in Finally whether the log file is written; only "S" or "s" writes it.
                sNomeArquivo = "N"
                Almevik.ProPublicas.Configuracao(Me, "Debug", "Arquivo", sNomeArquivo,
                                                    Almevik.ProPublicas.ConfiguracaoEnum.Registro,
                                                    String.Empty, Almevik.ProPublicas.sCodLoja,
                                                    Auxiliares.Auxiliar.TipoConexao.Local, "RW")

                ' This replaces the empty string set just above, so the log of each run begins
                ' with the start marker and the update date.
                sMensagem = "Começou AtuCaixa, Data De Atualização é " & sGetDate & vbNewLine



                ' Only the first row of the result is used. If the read returns False or the table
                ' is empty, drLjTemp stays Nothing, and every step below receives an empty date
                ' string.
                _oComandoOnline.CommandText = CommandSql.Down(Almevik.ProPublicas.sCodLoja)
                If _oAdo.GenericReadSql(tbLjTmp, _oComandoOnline, "Down", Nothing, True) Then
                    If tbLjTmp.Rows.Count > 0 Then
                        drLjTemp = tbLjTmp.Rows.Item(0)
                    End If
                End If

                _strGeral = Nothing

                If drLjTemp IsNot Nothing Then
                    ' A null INF_VERSAO also lands here, because DBNull.ToString returns an empty
                    ' string. Discarding the row has the same effects as not finding one: the
                    ' Script step runs, all step dates are empty, and the NFE step is skipped.
                    If drLjTemp("INF_VERSAO").ToString = String.Empty Then
                        drLjTemp = Nothing
                    End If
                End If

                ' If the local check fails, the method exits before any step runs. The Finally
                ' block still executes, so the log (holding only the start marker) may be written
                ' and the online connection is still released.
                If Not ClassLocal.VerCaixa(oConn, daLocal, False) Then
                    Mensagem("AtuCaixa" & vbNewLine &
                     "Não Foi Possível Conectar no Banco LOCAL.", True, False)
                    Exit Sub
                End If

                ' Every step below follows the same pattern. The date string is reset to empty,
                ' then filled from one dated column of the store row when the row exists and the
                ' column is not null. The log marker is appended, the step is called, and any
                ' exception other than a thread abort is shown through Mensagem without stopping
                ' the sequence.
                Try

                    sMensagem &= "AtuEmpresas" & vbNewLine & sGetDate & vbNewLine
                    sNomeLjTemp = String.Empty
                    ' Worked case: with no row, or with DTA_EMPBAS null, sNomeLjTemp stays empty.
                    ' Otherwise the column is converted with CDate and then formatted by
                    ' _oData.DToST with False, and that text is what AtuEmpresa receives.
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_EMPBAS") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_EMPBAS")), False)
                        End If
                    End If

                    AtuEmpresa(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException

                Catch ex As Exception
                    ' Errors are reported through Mensagem only and are never appended to
                    ' sMensagem, so the debug file lists the steps attempted, not which ones
                    ' failed.
                    Mensagem("AtuCaixa - AtuEmpresas" & vbNewLine & _
                                ex.Message, True, False)
                End Try
                ' The local Script runs only when no usable store row was found. It runs after
                ' AtuEmpresa and before AtuBanco. This block has no separate ThreadAbortException
                ' handler, so an abort here is also reported through the general catch.
                If drLjTemp Is Nothing Then

                    Try
                        Mensagem("Script", False, False)
                        sMensagem &= "Script" & vbNewLine & sGetDate & vbNewLine
                        ClassLocal.Script()
                    Catch ex As Exception
                        Mensagem("AtuCaixa - SCRIPT " & vbNewLine & _
                                    ex.Message, True, False)
                    End Try
                End If

                ' The date string must be reset before each step; otherwise a null column would
                ' leave the previous step's date in place. Here DTA_TABADM feeds AtuBanco.
                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_TABADM") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_TABADM")), False)
                        End If
                    End If

                    sMensagem &= "AtuBanco" & vbNewLine & sGetDate & vbNewLine
                    AtuBanco(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuBanco" & vbNewLine & _
                                ex.Message, True, False)

                End Try
                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_TABABC") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_TABABC")), False)
                        End If
                    End If

                    sMensagem &= "AtuCurvas" & vbNewLine & sGetDate & vbNewLine
                    AtuCurvas(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuCurvas" & vbNewLine & _
                                ex.Message, True, False)

                End Try

                ' The value for AtuDadosBanco comes from DTA_TABCTBCO, not from a column named
                ' after the step. Keep the column names as they stand when adding or moving steps.
                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_TABCTBCO") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_TABCTBCO")), False)
                        End If
                    End If

                    sMensagem &= "AtuDadosBanco" & vbNewLine & sGetDate & vbNewLine
                    AtuDadosBanco(sMensagem, sGetDate, sNomeLjTemp)
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuDadosBanco" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_CONFIGURACAO") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_CONFIGURACAO")), False)
                        End If
                    End If

                    sMensagem &= "AtuConfiguracao " & vbNewLine & sGetDate & vbNewLine
                    AtuConfiguracao(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuConfiguracao" & vbNewLine & _
                                ex.Message, True, False)

                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_TABPARC") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_TABPARC")), False)
                        End If
                    End If

                    sMensagem &= "AtuCrediario" & vbNewLine & sGetDate & vbNewLine
                    AtuCrediario(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuCrediario" & vbNewLine & _
                                ex.Message, True, False)

                End Try


                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_CLIENTE") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_CLIENTE")), False)
                        End If
                    End If

                    sMensagem &= "AtuCliente " & vbNewLine & sGetDate & vbNewLine
                    AtuCliente(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuCliente" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_TABDIV") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_TABDIV")), False)
                        End If
                    End If

                    sMensagem &= "AtuTabDiv" & vbNewLine & sGetDate & vbNewLine
                    AtuTabDiv(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException

                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuTabDiv" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_FORBAS") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_FORBAS")), False)
                        End If
                    End If

                    ' Unlike the other steps, AtuFabricante takes the update date first and the
                    ' log second.
                    sMensagem &= "AtuFabricante" & vbNewLine & sGetDate & vbNewLine
                    AtuFabricante(sGetDate, sMensagem, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuFabricante" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDBAS") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDBAS")), False)
                        End If
                    End If


                    sMensagem &= "AtuPrdbas" & vbNewLine & sGetDate & vbNewLine
                    AtuPrdbas(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException

                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuPrdbas" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDEST") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDEST")), False)
                        End If
                    End If

                    ' AtuPrdEst takes an extra fourth argument, always an empty string from this
                    ' caller.
                    sMensagem &= "AtuPrdest" & vbNewLine & sGetDate & vbNewLine
                    AtuPrdEst(sMensagem, sGetDate, sNomeLjTemp, "")

                Catch ex As Threading.ThreadAbortException

                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuPrdest" & vbNewLine & _
                        ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_VENCOM") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_VENCOM")), False)
                        End If
                    End If

                    ' The commission-line step reads its date from DTA_VENCOM.
                    sMensagem &= "AtuGrupoComissaoLinha" & vbNewLine & sGetDate & vbNewLine
                    AtuGrupoComissaoLinha(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuGrupoComissaoLinha" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_FCP") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_FCP")), False)
                        End If
                    End If

                    ' Unlike the other markers, this one does not append sGetDate after the step
                    ' name.
                    sMensagem &= "FCP" & vbNewLine
                    AtuFCP(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuFcp" & vbNewLine & _
                                ex.Message, True, False)
                End Try
                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_ESTOQUE") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_ESTOQUE")), False)
                        End If
                    End If

                    ' DTA_ESTOQUE feeds AtuEst, which runs after the product base, product stock,
                    ' commission and FCP steps in this sequence.
                    sMensagem &= "AtuEst" & vbNewLine & sGetDate & vbNewLine
                    AtuEst(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuEst" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDCOD") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDCOD")), False)
                        End If
                    End If

                    ' The remaining product-related steps (alternate codes, kits, details,
                    ' relations and lots) each read their own column: DTA_PRDCOD, DTA_PRDKIT,
                    ' DTA_PRDDET, DTA_PRDREL and DTA_PRDVENC.
                    sMensagem &= "AtuCodAlternativo" & vbNewLine & sGetDate & vbNewLine
                    AtuCodAlternativo(sMensagem, sGetDate, sNomeLjTemp)
                Catch ex As Threading.ThreadAbortException


                Catch ex As Exception
                    Mensagem("AtuCaixa - AtuCodAlternativo" & vbNewLine & _
                                ex.Message, True, False)

                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDKIT") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDKIT")), False)
                        End If
                    End If

                    sMensagem &= "AtuKit" & vbNewLine & sGetDate & vbNewLine
                    AtuKit(sMensagem, sGetDate, sNomeLjTemp)
                Catch ex As Threading.ThreadAbortException


                Catch ex As Exception
                    Mensagem("AtuCaixa - AtuKit" & vbNewLine & _
                                ex.Message, True, False)

                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDDET") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDDET")), False)
                        End If
                    End If

                    sMensagem &= "AtuPrdDet" & vbNewLine & sGetDate & vbNewLine
                    AtuPrdDet(sMensagem, sGetDate, sNomeLjTemp)
                Catch ex As Threading.ThreadAbortException


                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuPrdDet" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDREL") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDREL")), False)
                        End If
                    End If

                    sMensagem &= "AtuPrdRel" & vbNewLine & sGetDate & vbNewLine
                    AtuPrdRel(sMensagem, sGetDate, sNomeLjTemp)
                Catch ex As Threading.ThreadAbortException


                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuPrdRel" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDVENC") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDVENC")), False)
                        End If
                    End If

                    sMensagem &= "AtuLote" & vbNewLine & sGetDate & vbNewLine

                    AtuLote(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuLote" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    ' DTA_PROMOCAO feeds AtuPromocao. Like every step, it runs even when earlier
                    ' steps raised errors.
                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PROMOCAO") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PROMOCAO")), False)
                        End If
                    End If

                    sMensagem &= "AtuPromocao" & vbNewLine & sGetDate & vbNewLine
                    AtuPromocao(sMensagem, sGetDate, sNomeLjTemp)


                Catch ex As Threading.ThreadAbortException

                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuPromocao" & vbNewLine & _
                                ex.Message, True, False)

                End Try

                ' DTA_DBUSER feeds the user step, and DTA_PRDPSI, DTA_CEP, DTA_REDUCAO and
                ' DTA_DBCLILH feed the four steps that follow it, in that order.
                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_DBUSER") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_DBUSER")), False)
                        End If
                    End If

                    sMensagem &= "AtuUsuario" & vbNewLine & sGetDate & vbNewLine
                    AtuUsuario(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuUsuario" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_PRDPSI") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_PRDPSI")), False)
                        End If
                    End If

                    sMensagem &= "AtuPrdPsi" & vbNewLine & sGetDate & vbNewLine
                    AtuPrdPsi(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuPrdPsi" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_CEP") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_CEP")), False)
                        End If
                    End If

                    sMensagem &= "AtuCep" & vbNewLine & sGetDate & vbNewLine
                    AtuCep(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuCep" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_REDUCAO") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_REDUCAO")), False)
                        End If
                    End If

                    sMensagem &= "AtuReducao" & vbNewLine & sGetDate & vbNewLine
                    AtuReducao(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuReducao" & vbNewLine & _
                                ex.Message, True, False)
                End Try


                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_DBCLILH") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_DBCLILH")), False)
                        End If
                    End If

                    sMensagem &= "AtuLinhaBloq" & vbNewLine & sGetDate & vbNewLine
                    AtuLinhaBloq(sMensagem, sGetDate, sNomeLjTemp)

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuLinhaBloq" & vbNewLine & _
                                ex.Message, True, False)
                End Try


                Try

                    sMensagem &= "DeleProd" & vbNewLine & sGetDate & vbNewLine

                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - DeleProd" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                ' DTA_IMPOSTO feeds the tax step, which is the last step to receive a date.
                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("DTA_IMPOSTO") IsNot DBNull.Value Then
                            sNomeLjTemp = _oData.DToST(CDate(drLjTemp.Item("DTA_IMPOSTO")), False)
                        End If
                    End If

                    sMensagem &= "AtuImposto" & vbNewLine & sGetDate & vbNewLine
                    AtuImposto(sMensagem, sGetDate, sNomeLjTemp)
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuImposto" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                ' The NFE step takes only the log and no date. It runs only when a usable row
                ' exists and its FLG_NFE equals "S", so on a run where the Script step ran it is
                ' always skipped.
                Try

                    sNomeLjTemp = String.Empty
                    If drLjTemp IsNot Nothing Then
                        If drLjTemp.Item("FLG_NFE") = "S" Then
                            sMensagem &= "AtuNfe" & vbNewLine & sGetDate & vbNewLine
                            AtuNfe(sMensagem)
                        End If
                    End If
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception

                    Mensagem("AtuCaixa - AtuNfe" & vbNewLine & _
                                ex.Message, True, False)
                End Try

                ' This closing marker is reached only when the online branch runs to the end. A
                ' failed local check exits earlier and never appends it.
                sMensagem &= "Final AtuCaixa " & vbNewLine & sGetDate & vbNewLine

            ElseIf Auxiliares.Publicas.drEmpresa Is Nothing Then

                ' This message is shown even when the online check succeeded, as long as the
                ' company row is missing.
                Mensagem("AtuCaixa" & vbNewLine &
                 "Dados Loja Em Branco", True, False)

            Else

                Mensagem("AtuCaixa" & vbNewLine &
                 "Não Foi Possível Conectar no Banco Online .", True, False)

            End If

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            ' This outer handler catches failures outside the per-step blocks, such as the online
            ' read or the local check throwing. Those failures skip all remaining steps.
            Mensagem("AtuCaixa" & vbNewLine &
                     ex.Message, True, False)
        Finally

            ' ToUpper lets both "S" and "s" enable the file. The existing file is deleted first,
            ' so even though OpenOrCreate is used, the file holds only this run's log and no
            ' leftover bytes from a longer earlier log.
            If sNomeArquivo.ToUpper = "S" Then
                If File.Exists("C:\OBDALIN.DEG") Then
                    File.Delete("C:\OBDALIN.DEG")
                End If

                ' Encoding.Default writes the log in the system's default encoding, not UTF-8.
                spForma = New StreamWriter(
                                            New FileStream("C:\OBDALIN.DEG", FileMode.OpenOrCreate),
                                            Encoding.Default)

                spForma.WriteLine(sMensagem)
                spForma.Close()
            End If
            If spForma IsNot Nothing Then
                spForma.Close()
            End If
            ' This runs on every path, including the early Exit Sub and the offline branches, so
            ' the shared GenericConnection is always handed back after the method ends.
            Almevik.ProPublicas.DesconectarBase(GenericCommand.GenericConnection)


        End Try

    End Sub

End Class
