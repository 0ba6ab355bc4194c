' Recalculates the daily sales demand of each product for the store, and copies CFEC rows for one
' date into new records. CalcDemanda reads its control values from the DEMANDA settings and
' decides from the day of the month whether a run is due. For each server returned by PegaDados,
' it counts worked days, reads product movements, derives a daily demand and sends UPDATE commands
' in batches. It saves the last committed product so an interrupted run can resume after it. CFEC
' reads rows through _oComando and writes each one through _oComandoGrava, and both routines share
' _adoSql, _oData and the store code in ProPublicas.sCodLoja.
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Auxiliares
Imports Conexao


Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

    'DATA

    Private Function CalcDemanda() As Boolean

        ' Returns False only when a batch update fails or an exception is raised, and skipped or
        ' completed runs return True. While servers are processed, the running value of
        ' CalcDemanda decides whether the run date is saved after the loop.
        Dim dtEmpresa As New DataTable
        Dim dtItemPedido As New DataTable

        Dim sProduto As String = String.Empty
        Dim sDat As String = String.Empty
        Dim sDatCalcula As Date
        Dim sDias As String = String.Empty
        Dim sNumReg As String = String.Empty
        Dim sCodProduto As String = String.Empty

        Dim sNumVez As String = String.Empty
        Dim sProduEspe As String = String.Empty

        Dim sDatVerifica As String = String.Empty
        Dim bValor As Boolean = False

        Dim dDemanTemp As Decimal = 0
        Dim dDemanda As Decimal = 0
        Dim dValor As Decimal = 0

        Dim iNumDiasSub As Integer
        Dim iNumDiaAtua As Integer
        Dim iNumDiaAnte As Integer

        Dim ado As New Auxiliares.Data
        Dim oComadConsulta As New GenericCommand
        Dim oComadConsultaDia As New GenericCommand

        Try

            CalcDemanda = True
            bValor = False
            ' ENVIO is both the batch size and the progress-message interval, and defaults to 200.
            sNumVez = "200"
            Call ProPublicas.Configuracao(Me, "DEBUG", "VERIFICA", sDatVerifica, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")
            ' DATA holds the billing date of the last completed run in the text form SToD reads
            ' back, and PRODUTO holds the last product whose batch was committed.
            Call ProPublicas.Configuracao(Me, "DEMANDA", "DATA", sDat, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")
            Call ProPublicas.Configuracao(Me, "DEMANDA", "ENVIO", sNumVez, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")
            Call ProPublicas.Configuracao(Me, "DEMANDA", "PRODUTO", sCodProduto, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")

            ' A non-integer ENVIO would make Convert.ToInt32 in the row loop throw, so it is reset
            ' to 200 and written back.
            If Not Publicas.objAUX.TestNumeroInt(sNumVez) Then
                sNumVez = "200"
                Call ProPublicas.Configuracao(Me, "DEMANDA", "ENVIO", sNumVez, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
            End If

            Call ProPublicas.Configuracao(Me, "DEMANDA", "ESPECIAL", sProduEspe, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")
            ' ESPECIAL is passed to the Demanda query as an integer, so non-numeric values fall
            ' back to 0 and are stored.
            If Not Publicas.objAUX.TestNumeroInt(sProduEspe) Then
                sProduEspe = "0"
                Call ProPublicas.Configuracao(Me, "DEMANDA", "ESPECIAL", sProduEspe, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
            End If

            ' Both day numbers stay 0 when their dates are missing, which forces a run below.
            If Publicas.drEmpresa("DTA_FATURAMENTO") IsNot DBNull.Value Then
                iNumDiaAtua = _oData.DToDT(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))).Day
            End If

            If sDat <> String.Empty Then
                iNumDiaAnte = _oData.SToD(sDat).Day
            End If

            ' A run is due when the billing day and the last run day fall on different sides of
            ' day 16. For example, a last run on the 10th with billing on the 17th runs, but a
            ' last run on the 3rd with billing on the 12th does not. A missing day always runs.
            If iNumDiaAtua > 0 AndAlso iNumDiaAnte > 0 Then
                If iNumDiaAnte >= 16 AndAlso iNumDiaAtua < 16 Then
                    bValor = True
                ElseIf iNumDiaAnte < 16 AndAlso iNumDiaAtua >= 16 Then
                    bValor = True
                End If
            Else
                bValor = True
            End If

            If bValor Then

                GravaMsg("Verificando Demanda", False, False)

                ' When PegaDados leaves _strServer as Nothing, nothing is processed, DATA is not
                ' saved and the function still returns True.
                ClassFuncao.PegaDados(_strServer, _sWeb, _bFranquia)

                If _strServer IsNot Nothing Then

                    For i As Integer = 0 To _strServer.Length - 1

                        ' For servers whose sWeb flag is N, the store code is taken from the
                        ' company row before connecting.
                        If _strServer(i).sWeb.ToUpper = "N" Then
                            ProPublicas.sCodLoja = Publicas.drEmpresa("COD_LOJA")

                        End If

                        If ProPublicas.VerDadosInicial(Me, _strServer(i), GenericCommand.GenericConnection, True, False, ProPublicas.sCodLoja, True, False, False, Auxiliar.TipoConexao.Local, False) Then


                            ' Both commands share the connection opened by VerDadosInicial for
                            ' this server.
                            oComadConsulta.Connection = GenericCommand.GenericConnection
                            oComadConsultaDia.Connection = GenericCommand.GenericConnection

                            GravaMsg("Atualizando Demanda.", False, False)

                            ' iNumDiaAtua is reused as the count of worked days in the 60 days up
                            ' to the billing date, with each row returned by DiasTrabalhados
                            ' counting as one day.
                            iNumDiaAtua = 0
                            dtItemPedido = New DataTable
                            sDias = ado.DToS(DateAdd(DateInterval.Day, -60, CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))))
                            oComadConsulta.CommandText = ClassCommand.DiasTrabalhados(ProPublicas.sCodLoja, sDias)

                            If _adoSql.GenericReadSql(dtItemPedido, oComadConsulta, "ITENS_MOVIMENTACAO", Nothing, True) Then
                                If dtItemPedido.Rows.Count > 0 Then
                                    iNumDiaAtua = dtItemPedido.Rows.Count
                                End If
                            End If

                            ' With no worked days there is nothing to divide by, so this server is
                            ' skipped.
                            If iNumDiaAtua <= 0 Then
                                Continue For
                            End If

                            ' CalcDemanda stays False until a batch executes or the saved resume
                            ' product is reached. If neither happens, for instance when no demand
                            ' changed, DATA is not saved and the run is retried. The value left by
                            ' the last processed server is what counts.
                            CalcDemanda = False
                            dtEmpresa = New DataTable
                            oComadConsulta.CommandText = ClassCommand.Demanda(ProPublicas.sCodLoja, sDias, _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))), Convert.ToInt32(sProduEspe))
                            If _adoSql.GenericReadSql(dtEmpresa, oComadConsulta, "TB_ITENS_MOVIMENTACAO", Nothing, True) Then
                                If dtEmpresa.Rows.Count > 0 Then
                                    oComadConsulta.CommandText = String.Empty
                                    For j As Integer = 0 To dtEmpresa.Rows.Count - 1

                                        ' Rows are processed once the PRODUTO setting read at
                                        ' start is empty, or after the row holding that product.
                                        ' The setting is cleared only after a full successful pass.
                                        If sCodProduto = String.Empty Then
                                            If j > 0 AndAlso j Mod Convert.ToInt32(sNumVez) = 0 Then
                                                GravaMsg("Demanda " & j, False, False)
                                            End If
                                            sProduto = dtEmpresa.Rows(j)("COD_PRODUTO")
                                            dValor = 0
                                            ' Net quantity over the period is sold minus returned.
                                            dValor = dtEmpresa.Rows(j)("QTD_VENDIDA")
                                            dDemanTemp = dtEmpresa.Rows(j)("QTD_DEVOLVIDA")
                                            dValor = dValor - dDemanTemp
                                            ' When net sales are positive, demand is net divided
                                            ' by worked days; for example, 90 sold, 6 returned and
                                            ' 42 worked days give 84 / 42 = 2. Otherwise the
                                            ' last-sale figures are used, and demand stays 0 if
                                            ' they are not positive or have no date.
                                            If dValor <= 0 Then
                                                'CALCULA DATA COMPLETA
                                                dDemanda = 0

                                                dValor = dtEmpresa.Rows(j)("QTD_ULT_VENDIDA")
                                                dDemanTemp = dtEmpresa.Rows(j)("QTD_ULT_DEVOLVIDA")
                                                dValor = dValor - dDemanTemp

                                                If dValor > 0 Then
                                                    If dtEmpresa.Rows(j)("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                                                        sDatCalcula = CDate(dtEmpresa.Rows(j)("DTA_ULTIMA_VENDA"))
                                                        sDatCalcula = sDatCalcula.AddDays(-60)

                                                        ' Worked days are counted over the 60 days ending at
                                                        ' the last sale date, so the demand reflects the
                                                        ' period when the product last sold.
                                                        oComadConsultaDia.CommandText = ClassCommand.DiasTrabalhados(ProPublicas.sCodLoja, ado.DToS(sDatCalcula), ado.DToS(CDate(dtEmpresa.Rows(j)("DTA_ULTIMA_VENDA"))))

                                                        dtItemPedido = New DataTable
                                                        If _adoSql.GenericReadSql(dtItemPedido, oComadConsultaDia, "Dias", Nothing, True) Then
                                                            If dtItemPedido.Rows.Count > 0 Then
                                                                iNumDiasSub = dtItemPedido.Rows.Count
                                                                ' The quotient goes through FormatDec with 4 as its
                                                                ' precision argument before converting back to
                                                                ' Decimal. With no worked days in that window,
                                                                ' dDemanda stays 0.
                                                                dDemanda = System.Convert.ToDecimal(Publicas.objAUX.FormatDec(CStr(dValor / iNumDiasSub), 4, False))
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                'CALCULA DATA SUMARIZADA
                                                dDemanda = dValor / iNumDiaAtua
                                            End If

                                            ' Only products whose demand differs from the stored
                                            ' value get an UPDATE, appended to the batch text one
                                            ' statement per line.
                                            If dDemanda <> dtEmpresa.Rows(j)("QTA_DEMANDA_CALCULADA") Then
                                                oComadConsulta.CommandText &= ClassCommand.UpdateDemanda(ProPublicas.sCodLoja, sProduto, dDemanda) & vbCrLf
                                            End If

                                            ' The pending batch is executed every ENVIO rows, so
                                            ' with 200 this happens at rows 200, 400 and so on,
                                            ' and the remainder is executed after the loop. A
                                            ' checkpoint with no pending updates saves no resume
                                            ' point.
                                            If j > 0 AndAlso j Mod Convert.ToInt32(sNumVez) = 0 AndAlso oComadConsulta.CommandText <> String.Empty Then
                                                CalcDemanda = _adoSql.GenericExecSqlNonQuery(oComadConsulta, True, False, False, True)
                                                If Not CalcDemanda Then
                                                    GravaMsg("Erro ao Atualizar Demanda.", False, True)
                                                    Exit Function
                                                Else

                                                    ' Saving the checkpoint row's product after its
                                                    ' batch commits lets a later run skip every row up
                                                    ' to and including it. Resuming relies on the rows
                                                    ' coming back in the same order.
                                                    Call ProPublicas.Configuracao(Me, "DEMANDA", "PRODUTO", sProduto, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")

                                                    oComadConsulta.CommandText = String.Empty
                                                End If
                                            End If


                                        ElseIf dtEmpresa.Rows(j)("COD_PRODUTO").ToString = sCodProduto Then
                                            ' Processing restarts with the next row, since the
                                            ' matched row was part of a batch that already
                                            ' committed.
                                            sCodProduto = String.Empty
                                            CalcDemanda = True
                                        End If


                                    Next


                                    ' Sends the updates collected since the last checkpoint. A
                                    ' failure here returns False and keeps the previous resume
                                    ' point.
                                    If oComadConsulta.CommandText <> String.Empty Then
                                        CalcDemanda = _adoSql.GenericExecSqlNonQuery(oComadConsulta, True, False, False, True)
                                        If Not CalcDemanda Then
                                            GravaMsg("Erro ao Atualizar Demanda.", False, True)
                                            Exit Function
                                        End If
                                    End If


                                End If
                            End If


                        Else
                            GravaMsg("Não Foi Possível Conectar ao Banco.", False, True)
                        End If

                    Next



                    ' Only a successful pass stores the billing date as the new DATA, which
                    ' suppresses runs until the billing day crosses day 16 again, and clears the
                    ' resume product.
                    If CalcDemanda Then
                        sDat = _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO")))
                        Call ProPublicas.Configuracao(Me, "DEMANDA", "DATA", sDat, 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
                        Call ProPublicas.Configuracao(Me, "DEMANDA", "Produto", "", 5, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
                    End If
                End If

                ' Failures have already returned False from inside the loop, so reaching this
                ' point means success.
                CalcDemanda = True
            Else
                CalcDemanda = True
            End If

            GravaMsg("Demanda Finalizado", False, False)


            FinalizaDemanda(True)

        Catch ex As Threading.ThreadAbortException
            ' A thread abort ends the run with False, without a message and without calling
            ' FinalizaDemanda.
            CalcDemanda = False
        Catch ex As Exception
            CalcDemanda = False
            GravaMsg(ex.Message, False, True)
            FinalizaDemanda(True)
        End Try


    End Function


    ''' <summary>
    ''' Copies the CFEC rows of one day into TB_CFEC records and inserts each through InsertCFEC,
    ''' one statement per row. The first failed insert stops the remaining rows.
    ''' </summary>
    Private Sub CFEC(ByVal sData As String)

        Dim dtCFEC As New DataTable
        Dim oCFEC As TB_CFEC
        Dim sInsert As String = String.Empty

        Try
            ' Only the first 8 characters of sData are used as the date. A shorter string throws
            ' and surfaces through the wrapper below.
            _oComando.CommandText = ClassCommand.CFEC(ProPublicas.sCodLoja, sData.Substring(0, 8))

            If _adoSql.GenericReadSql(dtCFEC, _oComando, "TB_CFEC", Nothing, True) Then
                If dtCFEC.Rows.Count <> 0 Then
                    For i As Integer = 0 To dtCFEC.Rows.Count - 1
                        oCFEC = New TB_CFEC

                        With dtCFEC.Rows(i)
                            oCFEC.sCOD_LOJA = .Item("COD_LOJA").ToString
                            ' Empty dates, including DBNull, which converts to an empty string,
                            ' leave the date fields unset.
                            If .Item("DTA_CANCELAMENTO").ToString <> String.Empty Then
                                oCFEC.sDTA_CANCELAMENTO = _oData.DToST(.Item("DTA_CANCELAMENTO"), False)
                            End If

                            If .Item("DTA_HRA_VENDA").ToString <> String.Empty Then
                                oCFEC.sDTA_HRA_VENDA = _oData.DToST(.Item("DTA_HRA_VENDA").ToString, False)
                            End If

                            oCFEC.sKEY_ACESSO = .Item("KEY_ACESSO").ToString
                            oCFEC.sKEY_CANCELAMENTO = .Item("KEY_CANCELAMENTO").ToString
                            oCFEC.sNRO_CANCELAMENTO = .Item("NRO_CANCELAMENTO").ToString
                            oCFEC.sNRO_CNPJ = .Item("NRO_CNPJ").ToString
                            oCFEC.sNRO_CONTROLE = .Item("NRO_CONTROLE").ToString
                            oCFEC.sNRO_FABRICACAO = .Item("NRO_FABRICACAO").ToString
                            oCFEC.sNRO_MODELO = .Item("NRO_MODELO").ToString
                            oCFEC.sNRO_PROTOCOLO = .Item("NRO_PROTOCOLO").ToString
                            oCFEC.sNRO_SERIE = .Item("NRO_SERIE").ToString
                            oCFEC.sNRO_VENDA = .Item("NRO_VENDA").ToString
                            oCFEC.sSTS_CFEC = .Item("STS_CFEC").ToString
                            ' VLR_DESC is converted with CDec, so a null value raises an exception
                            ' that aborts the copy.
                            oCFEC.dVLR_DESC = CDec(.Item("VLR_DESC"))

                        End With

                        sInsert = ClassCommand.InsertCFEC(oCFEC)
                        ' An empty insert text from InsertCFEC skips the row without error.
                        If sInsert <> String.Empty Then
                            _oComandoGrava.CommandText = sInsert
                            If Not _adoSql.GenericExecSqlNonQuery(_oComandoGrava, False, False, True, True) Then
                                GravaMsg("Não Foi Gravar Dados CFEC " & sData & vbCrLf, False, True)
                                Exit For
                            Else
                                sInsert = String.Empty
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown with a CFEC prefix so the caller's message names this routine.
            Throw New Exception("CFEC - " & ex.Message)
        End Try

    End Sub


End Class
