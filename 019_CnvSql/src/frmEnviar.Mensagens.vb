' Copies lookup tables read through ClassDbf (MVA rates, brinde points, mileage premiums and
' reversal reasons) into SQL Server, one source row at a time, by running a SELECT and then an
' UPDATE or INSERT on the shared oComando through _sqlAdapter. Each copy method reports progress
' with MostrarNatela and errors with Mensagem. Both marshal to the UI thread with a synchronous
' Invoke, so a worker thread blocks until the UI has handled them. The copy methods share one
' recovery scheme for SQL errors: on connection errors they step the loop counter back so the same
' row is tried again. Mensagem with bDesconecta set does not return until a new connection is
' bound to oComando, so the retried row runs on that connection.
Imports Conexao.Util
Imports System.Threading
Imports Auxiliares
Imports Almevik
Imports Conexao
Imports System.Data.SqlClient

Partial Public Class frmEnviar
    Inherits Form

#Region "Declaracoes"

#End Region

#Region "Delegates"
#End Region

#Region "Mensagens"


    ''' <summary>
    ''' Appends sMsg to the _sErro log and to rtError, then, if bDesconecta is set, retries the
    ''' connection until it succeeds. Any exception is swallowed, so callers never see a failure
    ''' from here.
    ''' </summary>
    Private Sub Mensagem(ByVal sMsg As String, Optional ByVal bDesconecta As Boolean = False)

        Dim Mostraform As MsgErr
        Dim bConectou As Boolean = False

        Try
            ' Invoke is synchronous, so a worker thread waits here for the whole call, including
            ' any reconnect loop.
            If Me.InvokeRequired Then
                Mostraform = New MsgErr(AddressOf Mensagem)
                Me.Invoke(Mostraform, sMsg, bDesconecta)
            Else

                ' _sErro keeps the same text as rtError, so the log survives even if the box is
                ' cleared.
                _sErro &= sMsg & vbCrLf
                Me.rtError.Text &= sMsg & vbCrLf

                ' Moving the caret to the end and scrolling keeps the newest line visible.
                Me.rtError.SelectionStart = Me.rtError.TextLength
                Me.rtError.ScrollToCaret()
                Me.rtError.Refresh()

                If bDesconecta Then
                    _sErro &= "Tentando Reconectar ao Banco." & vbCrLf
                    Me.rtError.Text &= "Tentando Reconectar ao Banco." & vbCrLf

                    Me.rtError.SelectionStart = Me.rtError.TextLength
                    Me.rtError.ScrollToCaret()
                    Me.rtError.Refresh()

                    ' No attempt limit: the loop ends only when VerDadosInicial returns True,
                    ' checking once a second.
                    While Not bConectou

                        Thread.Sleep(1000)

                        ' A fresh Server object is built for each attempt, so no settings carry
                        ' over from the failed one.
                        strDados = New Server

                        bConectou = VerDadosInicial(Me, strDados, GenericCommand.GenericConnection, sCodLoja:=sCodLoja)

                        If Not bConectou Then
                            _sErro &= "Não Foi Possível Reconectar ao Banco." & vbCrLf
                            Me.rtError.Text &= "Não Foi Possível Reconectar ao Banco." & vbCrLf

                            Me.rtError.SelectionStart = Me.rtError.TextLength
                            Me.rtError.ScrollToCaret()
                            Me.rtError.Refresh()
                        Else
                            ' The copy methods all run on oComando, so it is pointed at the new
                            ' GenericConnection before control returns to the retried row.
                            oComando.Connection = GenericCommand.GenericConnection
                        End If

                    End While
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows a Yes/No/Cancel question. From a worker thread the answer is read back through the
    ''' _dlResult field after Invoke and copied into dlResult. When called directly on the UI
    ''' thread, only _dlResult is set.
    ''' </summary>
    Private Sub Mensagem2(ByVal sMsg As String, ByRef dlResult As DialogResult)
        Try
            If Me.InvokeRequired Then
                Dim Mostraform As Msg = New Msg(AddressOf Mensagem2)
                ' _dlResult is cleared first, so a stale answer from an earlier question is not
                ' returned.
                _dlResult = Nothing
                Me.Invoke(Mostraform, sMsg, _dlResult)
                dlResult = _dlResult
            Else
                _dlResult = MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Shows a modal error box owned by the form. Failures are swallowed, like in Mensagem.
    ''' </summary>
    Private Sub MensagemErro(ByVal sMsg As String, ByVal sTitulo As String)
        Try
            If Me.InvokeRequired Then
                Dim Mostraform As MsgErro = New MsgErro(AddressOf MensagemErro)
                Me.Invoke(Mostraform, sMsg, sTitulo)
            Else
                MessageBox.Show(Me, sMsg, sTitulo, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Atualizar Label Form"
    ''' <summary>
    ''' Sets the table label and the progress bar from iAtual out of iTotal. An iTotal of 0 or less
    ''' resets the bar to 0 and never divides.
    ''' </summary>
    Private Sub MostrarNatela(ByVal sTab As String, Optional ByVal iTotal As Integer = 0, Optional ByVal iAtual As Integer = 0)
        Try
            If Me.InvokeRequired Then
                Dim Mostraform As MosTab = New MosTab(AddressOf MostrarNatela)
                Me.Invoke(Mostraform, sTab, iTotal, iAtual)
            Else
                Me.TabelaLabel.Text = sTab

                If iTotal > 0 Then
                    ' Percent is rounded by CInt. For example, iAtual 1 of iTotal 3 gives 33.33,
                    ' which becomes 33. Callers pass Count - 1 as the total, so the last row shows
                    ' 100, and a table with a single row stays at 0.
                    Me.pbTabela.Value = CInt((iAtual * 100) / iTotal)
                Else
                    Me.pbTabela.Value = 0
                End If

                ' Only while thSql is running does it pump messages and pause 5 ms, so the label
                ' repaints during a long copy.
                If thSql.ThreadState = ThreadState.Running Then
                    Application.DoEvents()
                    Thread.Sleep(5)
                    Me.Refresh()
                End If


            End If
        Catch ex As Exception
            ' Any failure to update the display blanks the label instead of passing the error on.
            TabelaLabel.Text = String.Empty
        End Try
    End Sub
#End Region

#Region "ENVIA"


#Region "TB_MVA"

    ''' <summary>
    ''' Upserts every cd_mva row for the current store. The result is the outcome of the last
    ''' executed write. It is False when there are no rows, or when an unexpected error escapes the
    ''' loop.
    ''' </summary>
    Private Function MVA() As Boolean

        Dim dtBusca As New DataTable
        Dim Dt As New DataTable

        Try
            dtBusca = New DataTable

            MostrarNatela("Mva", 0, 0)

            ' BuscaTabdiv is called here with the "cd_mva" key; each row's tp_tab, ds_tab, cd_aux1
            ' and cd_aux2 columns are copied.
            dtBusca = ClassDbf.BuscaTabdiv("cd_mva", "")

            ' iCont is changed inside the loop by the error handlers to repeat a row.
            For iCont As Integer = 0 To dtBusca.Rows.Count - 1

                MostrarNatela("Mva", dtBusca.Rows.Count - 1, iCont)

                Try
                    Dt = New DataTable

                    oComando.CommandText = CommandCnvsql.SelectMVA()
                    With oComando.Parameters
                        .Clear()

                        ' The existing row is looked up by MVA code and store code, so the same
                        ' code may exist once per store.
                        .AddWithValue("@CODMVA", Trim(dtBusca.Rows(iCont).Item("tp_tab")))
                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    End With

                    ' Any row found means UPDATE; a failed read or an empty result falls through
                    ' to INSERT.
                    If _sqlAdapter.GenericReadSql(Dt, oComando, "MVA") AndAlso Dt.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateMVA
                    Else
                        oComando.CommandText = CommandCnvsql.InsertMVA
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODMVA", Trim(dtBusca.Rows(iCont).Item("tp_tab")))
                        .AddWithValue("@DSCMVA", Trim(dtBusca.Rows(iCont).Item("ds_tab")))
                        ' Val reads only the leading number with a period as separator. For
                        ' example, "12.5" gives 12.5, "12,5" gives 12, and blank text gives 0.
                        .AddWithValue("@PERESTADUAL", Val(dtBusca.Rows(iCont).Item("cd_aux1")))
                        .AddWithValue("@PERINTERESTADUAL", Val(dtBusca.Rows(iCont).Item("cd_aux2")))
                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                        ' The last-change date is drEmpresa's DTA_FATURAMENTO value, not the
                        ' current clock.
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))

                        ' @IDEMVA is added only for the UPDATE text, and only when the marker is
                        ' found after the first character of the command. Its value is the COD_MVA
                        ' read by the SELECT above.
                        If oComando.CommandText.IndexOf("UPDATE TB_MVA SET") > 0 Then
                            If Dt.Rows.Count > 0 Then
                                .AddWithValue("@IDEMVA", Dt.Rows(0).Item("COD_MVA"))
                            End If
                        End If
                    End With
                    ' Each row overwrites the function result, so earlier failures are not
                    ' remembered.
                    MVA = _sqlAdapter.GenericExecSqlNonQuery(oComando)
                Catch f As SqlException
                    ' -1 blocks in Mensagem until reconnected; 0 and -2 go through Conectar. Both
                    ' then step iCont back so Next repeats the same row. A row that keeps raising
                    ' these numbers is retried again each time the connection comes back.
                    Select Case f.Number
                        Case -1 '' Erro de Conexao  
                            Mensagem("MVA -->" & vbCrLf &
                                     "Cod_Mva = " & Trim(dtBusca.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                     "Cod_Loja = " & ProPublicas.sCodLoja & vbCrLf &
                                     "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            iCont = iCont - 1
                        ' If Conectar fails, the method stops at once and returns the result of
                        ' the last write.
                        Case 0, -2
                            If Not Conectar("MVA") Then
                                Exit Function
                            End If
                            iCont = iCont - 1
                        ' A duplicate key is skipped silently and the loop moves to the next row.
                        Case 2627: 'Chave Duplicada
                        Case Else
                            Mensagem("MVA -->" & vbCrLf &
                                     "Cod_Mva = " & Trim(dtBusca.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                     "Cod_Loja = " & ProPublicas.sCodLoja & vbCrLf &
                                     "Mensagem : " & vbCrLf & f.Message & vbCrLf &
                                     "Numero: " & f.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("MVA -->" & vbCrLf &
                             "Cod_Mva = " & Trim(dtBusca.Rows(iCont).Item("tp_tab")) & vbCrLf &
                             "Cod_Loja = " & ProPublicas.sCodLoja & vbCrLf &
                             "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try

            Next

        Catch ex As Exception
            Mensagem("ERRO MVA -->" & vbCrLf &
                     "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            ' Only errors outside the per-row handler reach here, such as the source read failing.
            Return False
        End Try

    End Function
#End Region

#Region "BRINDE"

    ''' <summary>
    ''' Copies points for each brinde row into the mileage table, keyed by client and the consumer
    ''' found for that client and dependent.
    ''' </summary>
    Private Function Milhas() As Boolean

        Dim dtBusca As New DataTable
        Dim dt As New DataTable
        Dim CodConsumidor As String = String.Empty

        Try
            MostrarNatela("Milhas", 0, 0)

            ' BuscaBrinde supplies cd_cli, cd_depn and qt_pont for each row.
            dtBusca = ClassDbf.BuscaBrinde

            oComando.CommandText = String.Empty
            For iCont As Integer = 0 To dtBusca.Rows.Count - 1

                MostrarNatela("Milhas", dtBusca.Rows.Count - 1, iCont)

                Try
                    dt = New DataTable
                    CodConsumidor = String.Empty

                    ' The SQL text is built by CommandCnvsql with the values inside it. No
                    ' parameters are cleared or added on this path.
                    oComando.CommandText = CommandCnvsql.SelectConsumidor(Trim(dtBusca.Rows(iCont).Item("cd_cli")), Trim(dtBusca.Rows(iCont).Item("cd_depn")))

                    If _sqlAdapter.GenericReadSql(dt, oComando, "MilhagemPremio") AndAlso dt.Rows.Count > 0 Then
                        ' COD_CONSUMIDOR is converted to String here. A value that cannot convert
                        ' throws and is logged by the general Catch.
                        CodConsumidor = dt.Rows(0)("COD_CONSUMIDOR")
                    Else
                        ' A row with no matching consumer is skipped without any message and does
                        ' not change the result.
                        Continue For
                    End If

                    dt = New DataTable
                    dt = New DataTable

                    ' Whether a mileage row exists for this client and consumer decides between
                    ' UPDATE and INSERT.
                    oComando.CommandText = CommandCnvsql.SelectMilhaS(Trim(dtBusca.Rows(iCont).Item("cd_cli")), CodConsumidor)

                    If _sqlAdapter.GenericReadSql(dt, oComando, "MilhagemPremio") AndAlso dt.Rows.Count > 0 Then
                        ' qt_pont is converted with the current culture. Blank or non-numeric text
                        ' throws FormatException and the row is logged and skipped.
                        oComando.CommandText = CommandCnvsql.UpdateMilhas(Trim(dtBusca.Rows(iCont).Item("cd_cli")), CodConsumidor, Convert.ToDecimal(Trim(dtBusca.Rows(iCont).Item("qt_pont"))))
                    Else
                        oComando.CommandText = CommandCnvsql.InsertMilhas(Trim(dtBusca.Rows(iCont).Item("cd_cli")), CodConsumidor, Convert.ToDecimal(Trim(dtBusca.Rows(iCont).Item("qt_pont"))))
                    End If

                    ' The result is the last executed write, as in MVA.
                    Milhas = _sqlAdapter.GenericExecSqlNonQuery(oComando)
                Catch f As SqlException
                    Select Case f.Number
                        Case -1 '' Erro de Conexao  
                            Mensagem("MILHAGEM\PREMIO -->" & vbCrLf &
                                    "Cod_Milhagem_Premio = " & Trim(dtBusca.Rows(iCont).Item("cd_cli")) & vbCrLf &
                                    "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            ' Stepping back makes Next revisit this row once Mensagem has
                            ' reconnected.
                            iCont = iCont - 1
                        Case 0, -2
                            If Not Conectar("MILHAGEM") Then
                                Exit Function
                            End If
                            iCont = iCont - 1
                        Case 2627: 'Chave Duplicada
                        Case Else
                            Mensagem("MILHAGEM\PREMIO -->" & vbCrLf &
                                     "Cod_Milhagem_Premio = " & Trim(dtBusca.Rows(iCont).Item("cd_cli")) & vbCrLf &
                                     "Mensagem : " & vbCrLf & f.Message & vbCrLf &
                                     "Numero: " & f.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("MILHAGEM\PREMIO -->" & vbCrLf &
                                    "Cod_Milhagem_Premio = " & Trim(dtBusca.Rows(iCont).Item("cd_cli")) & vbCrLf &
                                    "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try
            Next

        Catch ex As Exception
            Mensagem("ERRO MILHAGEM\PREMIO -->" & vbCrLf &
                             "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            Return False
        End Try

    End Function

#End Region

#Region "MILHAGEM PREMIO"

    ''' <summary>
    ''' Upserts each cd_premio row into the mileage premium table, using StringConexao queries with
    ''' parameters keyed only by the premium code.
    ''' </summary>
    Private Function MilhaPremio() As Boolean

        Dim dtBusca As New DataTable
        Dim dt As New DataTable

        Try
            MostrarNatela("Milhagem Premio", 0, 0)

            ' tp_tab is the premium code, ds_tab the description and cd_aux1 the quantity.
            dtBusca = ClassDbf.BuscaTabdiv("cd_premio", "")

            oComando.CommandText = String.Empty
            For iCont As Integer = 0 To dtBusca.Rows.Count - 1

                MostrarNatela("Milhagem Premio", dtBusca.Rows.Count - 1, iCont)

                Try
                    dt = New DataTable

                    ' Unlike MVA, the lookup has no store code, so one row per premium code is
                    ' shared by all stores.
                    oComando.CommandText = StringConexao.SelectMilhagemPremio()

                    With oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODMILHAGEMPREMIO", Trim(dtBusca.Rows(iCont).Item("tp_tab")))
                    End With

                    If _sqlAdapter.GenericReadSql(dt, oComando, "MilhagemPremio") AndAlso dt.Rows.Count > 0 Then
                        oComando.CommandText = StringConexao.MilhagemPremiosUpdate
                    Else
                        oComando.CommandText = StringConexao.MilhagemPremioInsert
                    End If

                    With oComando.Parameters
                        .Clear
                        .AddWithValue("@CODMILHAGEMPREMIO", Trim(dtBusca.Rows(iCont).Item("tp_tab")))
                        .AddWithValue("@DSCMILHAGEMPREMIO", Trim(dtBusca.Rows(iCont).Item("ds_tab")))
                        ' Text in cd_aux1 is converted by GetValueDecimal, with 0 given as its
                        ' second argument.
                        .AddWithValue("@QTDMILHAGEMPREMIO", objAUX.GetValueDecimal(Trim(dtBusca.Rows(iCont).Item("cd_aux1")), 0))
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With
                    ' The result is the last executed write.
                    MilhaPremio = _sqlAdapter.GenericExecSqlNonQuery(oComando)
                Catch f As SqlException
                    Select Case f.Number
                        Case -1 '' Erro de Conexao  
                            Mensagem("MILHAGEM\PREMIO -->" & vbCrLf &
                                    "Cod_Milhagem_Premio = " & Trim(dtBusca.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                    "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            ' The row is repeated after the reconnect done in Mensagem.
                            iCont = iCont - 1
                        Case 0, -2
                            If Not Conectar("MILHAGEM PREMIO") Then
                                Exit Function
                            End If
                            iCont = iCont - 1
                        Case 2627: 'Chave Duplicada
                        Case Else
                            Mensagem("MILHAGEM\PREMIO -->" & vbCrLf &
                                     "Cod_Milhagem_Premio = " & Trim(dtBusca.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                     "Mensagem : " & vbCrLf & f.Message & vbCrLf &
                                     "Numero: " & f.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("MILHAGEM\PREMIO -->" & vbCrLf &
                                     "Cod_Milhagem_Premio = " & Trim(dtBusca.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                     "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try
            Next

        Catch ex As Exception
            Mensagem("ERRO MILHAGEM\PREMIO -->" & vbCrLf &
                             "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            Return False
        End Try

    End Function

#End Region

#Region "MOTIVO DE ESTORNO"

    ''' <summary>
    ''' Upserts each cd_baixa row into the reversal reason table, copying only the code and the
    ''' description.
    ''' </summary>
    Private Function MotivoEstorno() As Boolean

        Dim dtMotivo As New DataTable
        Dim dt As New DataTable

        Try
            MostrarNatela("Motivo do Estorno", 0, 0)

            ' The rows come from BuscaTabdiv with the "cd_baixa" key, as with the other lookup
            ' tables.
            dtMotivo = ClassDbf.BuscaTabdiv("cd_baixa", "")

            oComando.CommandText = String.Empty
            For iCont As Integer = 0 To dtMotivo.Rows.Count - 1

                MostrarNatela("Motivo do Estorno", dtMotivo.Rows.Count - 1, iCont)

                Try
                    dt = New DataTable
                    ' The lookup is by reversal code alone. A match switches to UPDATE, and none
                    ' switches to INSERT.
                    oComando.CommandText = StringConexao.SelectMotivoEstorno

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODMOTIVOESTORNO", Trim(dtMotivo.Rows(iCont).Item("tp_tab")))
                    End With

                    If _sqlAdapter.GenericReadSql(dt, oComando, "MotivoEstorno") AndAlso dt.Rows.Count > 0 Then
                        oComando.CommandText = StringConexao.MotivoEstornoUpdate
                    Else
                        oComando.CommandText = StringConexao.MotivoEstornoInsert
                    End If

                    ' Parameters are cleared again because the UPDATE and INSERT take
                    ' @DSCMOTIVOESTORNO in addition to the lookup code.
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODMOTIVOESTORNO", Trim(dtMotivo.Rows(iCont).Item("tp_tab")))
                        .AddWithValue("@DSCMOTIVOESTORNO", Trim(dtMotivo.Rows(iCont).Item("ds_tab")))
                    End With

                    ' The result is the outcome of the last write. It stays False if the source
                    ' has no rows.
                    MotivoEstorno = _sqlAdapter.GenericExecSqlNonQuery(oComando)
                Catch f As SqlException
                    Select Case f.Number
                        Case -1 '' Erro de Conexao  
                            Mensagem("MOTIVO DE ESTORNO -->" & vbCrLf &
                                     "Cod_Motivo_Estorno = " & Trim(dtMotivo.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                     "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            iCont = iCont - 1
                        Case 0, -2
                            If Not Conectar("MOTIVO ESTORNO") Then
                                Exit Function
                            End If
                            ' The same row is tried again after Conectar succeeds.
                            iCont = iCont - 1
                        Case 2627: 'Chave Duplicada
                        Case Else
                            Mensagem("MOTIVO DE ESTORNO -->" & vbCrLf &
                                     "Cod_Motivo_Estorno = " & Trim(dtMotivo.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                     "Mensagem : " & vbCrLf & f.Message & vbCrLf &
                                     "Numero: " & f.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("MOTIVO DE ESTORNO -->" & vbCrLf &
                                             "Cod_Motivo_Estorno = " & Trim(dtMotivo.Rows(iCont).Item("tp_tab")) & vbCrLf &
                                             "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try
            Next

        Catch ex As Exception
            Mensagem("ERRO MOTIVO DE ESTORNO -->" & vbCrLf &
                             "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            Return False
        End Try

    End Function

#End Region

#End Region

End Class
