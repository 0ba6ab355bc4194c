' Classifies each product line and product of the store into ABC curves by quantity sold and by
' value sold, once per billing month. It writes the ranks back through batched SQL and keeps a
' resumable checkpoint, then records a monthly inventory snapshot. State between runs lives in the
' MENSAL configuration keys: batch size, last processed billing date and last confirmed product.
' The store code in ProPublicas.sCodLoja feeds every query. The same form part also copies fiscal
' printer (ECF) totals with their tax detail, deletes pending sections of web.cfg, lazily creates
' the e-commerce and integration helpers, and asks the user for the F6 date range.
Imports System.Text
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports System.Threading
Imports clseCommerce
Imports Integracao
Imports ImpressoraFiscal
Imports Almevik.ClassEstrutura
Partial Public Class FormVALNEVIK
    Inherits Form


#Region "Curvas"
    ''' <summary>
    ''' Does real work only when MENSAL/DATA is empty or holds a month that differs from that of
    ''' drEmpresa DTA_FATURAMENTO. It then recomputes the curves on every server returned by
    ''' ClassFuncao.PegaDados and writes the inventory snapshot once after that loop.
    ''' FinalizaMensal(True) runs on both the normal path and the exception path.
    ''' </summary>
    Private Sub Curvas()
        Dim dtLinhaCurva As New DataTable
        Dim dtProdutoCurva As New DataTable
        Dim dtCurva As New DataTable
        Dim dtQuantidade As New DataTable
        Dim dtInventario As New DataTable

        Dim drCurvaQuantidade() As DataRow = Nothing
        Dim drCurvaValor() As DataRow = Nothing
        Dim drValor() As DataRow = Nothing

        Dim sCurvaABCQ As String = String.Empty
        Dim sCurvaABCV As String = String.Empty

        Dim sDtaInicial As String = String.Empty
        Dim sDtaFinal As String = String.Empty
        Dim sCodLinhaAux As String = String.Empty
        Dim sCodProdAux As String = String.Empty
        Dim sNroInventario As String = String.Empty
        Dim sQtdEnvio As String = String.Empty
        Dim sDtaFaturamento As String = String.Empty

        Dim oData As New Auxiliares.Data
        Dim dtTmp As Date
        Dim oStr As StringBuilder = New StringBuilder
        Dim bFaz As Boolean
        ' Set when the remaining product statements of a server fail. Nothing resets it inside the
        ' server loop, so a failure on any server keeps the month from being recorded.
        Dim bFalhaProduto As Boolean
        Dim oCommand As New GenericCommand
        Try

            drCurvaQuantidade = Nothing
            drCurvaValor = Nothing
            drValor = Nothing
            ProPublicas.Configuracao(Me, "DEBUG", "VERIFICA", sDtaFinal, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA, String.Empty, ProPublicas.sCodLoja)
            ' ENVIO is the number of product rows between batch sends and checkpoints.
            ProPublicas.Configuracao(Me, "MENSAL", "ENVIO", sQtdEnvio, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA, String.Empty, ProPublicas.sCodLoja)
            ProPublicas.Configuracao(Me, "MENSAL", "DATA", sDtaFaturamento, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA, String.Empty, ProPublicas.sCodLoja)
            ' PRODUTO holds the code of the last product whose batch was confirmed, or is empty
            ' when no run is pending.
            ProPublicas.Configuracao(Me, "MENSAL", "PRODUTO", sCodProdAux, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA, String.Empty, ProPublicas.sCodLoja)
            ' A non-numeric batch size falls back to 200 and is written back with "W", so later
            ' runs read the same value.
            If Not objAUX.TestNumero(sQtdEnvio) Then
                sQtdEnvio = "200"
                ProPublicas.Configuracao(Me, "MENSAL", "ENVIO", sQtdEnvio, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA,
                                     String.Empty, ProPublicas.sCodLoja, , "W")
            End If

            ' Only the month numbers of the stored date and the billing date are compared.
            If sDtaFaturamento <> String.Empty Then
                If _oData.DToDT(drEmpresa("DTA_FATURAMENTO")).Month <> _oData.SToD(sDtaFaturamento).Month Then
                    bFaz = True
                End If
            Else
                bFaz = True
            End If

            If bFaz Then
                dtTmp = drEmpresa("DTA_FATURAMENTO")
                ' Both bounds are first days of a month in yyyyMMdd form. A billing date in March
                ' gives sDtaInicial = year & "0301" and sDtaFinal = year & "0201". In January,
                ' AddMonths(-1) moves sDtaFinal to December of the previous year.
                sDtaInicial = dtTmp.Year & objSTR.PadL(dtTmp.Month, 2, "0"c) & "01"
                dtTmp = oData.DToDT(drEmpresa("DTA_FATURAMENTO")).AddMonths(-1)
                sDtaFinal = dtTmp.Year & objSTR.PadL(dtTmp.Month, 2, "0"c) & "01"
                GravaMsg("Verificando Curva " & sDtaFinal & " ate " & sDtaInicial, False)

                ' When no server array comes back, neither the curves nor the snapshot run, but
                ' FinalizaMensal is still called below.
                ClassFuncao.PegaDados(_strServer, _sWeb, _bFranquia)
                If _strServer IsNot Nothing Then
                    For I As Integer = 0 To _strServer.Length - 1
                        ' For servers whose sWeb is "N", the store code is taken again from
                        ' drEmpresa before connecting.
                        If _strServer(I).sWeb.ToUpper = "N" Then
                            ProPublicas.sCodLoja = drEmpresa("COD_LOJA")
                        End If
                        If ProPublicas.VerDadosInicial(Me, _strServer(I), GenericCommand.GenericConnection, True, False, ProPublicas.sCodLoja, True) Then
                            oCommand.Connection = GenericCommand.GenericConnection
                            oStr.Clear()
                            ' The same tables serve every server. Clearing the rows keeps one
                            ' server's results from mixing with the next, and the columns stay in
                            ' place.
                            dtQuantidade.Rows.Clear()
                            dtCurva.Rows.Clear()
                            dtLinhaCurva.Rows.Clear()
                            dtProdutoCurva.Rows.Clear()
                            oCommand.CommandText = ClassCommand.Curva(ProPublicas.sCodLoja)
                            If _adoSql.GenericReadSql(dtCurva, oCommand, "Curva") AndAlso dtCurva.Rows.Count > 0 Then
                                ' The rows with PER_ABC > 0 are the class thresholds, highest
                                ' percentage first, kept separately for quantity (Q) and value
                                ' (V).
                                drCurvaQuantidade = dtCurva.Select("IDE_ABC = 'Q' AND PER_ABC > 0", "PER_ABC DESC")
                                drCurvaValor = dtCurva.Select("IDE_ABC = 'V' AND PER_ABC > 0", "PER_ABC DESC")
                                drValor = dtCurva.Select("IDE_ABC = 'Q' AND PER_ABC = 0", "IDE_ABC")
                                ' The row with PER_ABC = 0 gives the default class of each curve.
                                ' Indexing (0) needs one such row; without it an exception reaches
                                ' the Catch and the whole run ends.
                                sCurvaABCQ = drValor(0).Item("FLG_ABC")
                                drValor = dtCurva.Select("IDE_ABC = 'V' AND PER_ABC = 0", "IDE_ABC")
                                sCurvaABCV = drValor(0).Item("FLG_ABC")
                                ' Both the line query and the product query cover the range from
                                ' the previous month start to the current month start.
                                oCommand.CommandText = ClassCommand.Linha(ProPublicas.sCodLoja, sDtaFinal, sDtaInicial)
                                If _adoSql.GenericReadSql(dtLinhaCurva, oCommand, "Linha") AndAlso dtLinhaCurva.Rows.Count > 0 Then
                                    oCommand.CommandText = ClassCommand.Produto(ProPublicas.sCodLoja, sDtaFinal, sDtaInicial)
                                    If _adoSql.GenericReadSql(dtProdutoCurva, oCommand, "Produto") AndAlso dtProdutoCurva.Rows.Count > 0 Then
                                        For J = 0 To dtLinhaCurva.Rows.Count - 1
                                            ' A line with no quantity sold gets both default
                                            ' classes and rank 999999 at once, with no per-product
                                            ' ranking.
                                            If dtLinhaCurva.Rows(J)("QTD_VENDIDO") = 0 Then
                                                oStr.AppendLine(ClassCommand.UpdateCurvaLinha(sCurvaABCQ, "999999", sCurvaABCV, "999999", dtLinhaCurva.Rows(J)("COD_LINHA_PRODUTO"), ProPublicas.sCodLoja))
                                            Else
                                                ' The products of the line, ordered by quantity, go
                                                ' to Quantidade with the line's total quantity and
                                                ' the quantity thresholds. Quantidade shares
                                                ' dtQuantidade and oStr with Valor.
                                                drValor = dtProdutoCurva.Select("COD_LINHA_PRODUTO = '" & dtLinhaCurva.Rows(J)("COD_LINHA_PRODUTO") & "'", "QTD_VENDIDO DESC")
                                                If drValor.Length > 0 Then
                                                    Quantidade(dtQuantidade, oStr, drValor, drCurvaQuantidade, dtLinhaCurva.Rows(J)("QTD_VENDIDO"), sCurvaABCQ, sCurvaABCV, dtLinhaCurva.Rows(J)("COD_LINHA_PRODUTO"))
                                                End If

                                                ' The same products, now ordered by value, go to
                                                ' Valor, so each product's quantity and value
                                                ' results meet in dtQuantidade.
                                                drValor = dtProdutoCurva.Select("COD_LINHA_PRODUTO = '" & dtLinhaCurva.Rows(J)("COD_LINHA_PRODUTO") & "'", " VLR_VENDIDO DESC")
                                                If drValor.Length > 0 Then
                                                    Valor(dtQuantidade, oStr, drValor, drCurvaValor, dtLinhaCurva.Rows(J)("VLR_VENDIDO"), sCurvaABCQ, sCurvaABCV, dtLinhaCurva.Rows(J)("COD_LINHA_PRODUTO"))
                                                End If

                                            End If


                                        Next

                                        ' All line-level SQL goes out in one call. If that call
                                        ' fails, the text stays in CommandText and is sent again
                                        ' at the front of the first product batch.
                                        oCommand.CommandText = String.Empty
                                        If oStr.ToString <> String.Empty Then
                                            oCommand.CommandText &= oStr.ToString() & vbNewLine
                                            If _adoSql.GenericExecSqlNonQuery(oCommand, True, False, True, True) Then oCommand.CommandText = String.Empty
                                        End If
                                        If dtQuantidade.Rows.Count > 0 Then
                                            For f = 0 To dtQuantidade.Rows.Count - 1
                                                With dtQuantidade.Rows(f)
                                                    ' While a checkpoint is pending, rows are skipped up
                                                    ' to and including the saved product, because that
                                                    ' product ended a confirmed batch. If the code never
                                                    ' appears, no product statement is appended.
                                                    ' Resuming depends on dtQuantidade listing products
                                                    ' in the same order as before.
                                                    If sCodProdAux <> String.Empty Then
                                                        If sCodProdAux = .Item("COD_PRODUTO").ToString Then
                                                            sCodProdAux = String.Empty
                                                        End If
                                                    Else
                                                        ' f counts every row, skipped ones included, so
                                                        ' batch boundaries stay at multiples of ENVIO across
                                                        ' resumed runs. With ENVIO 200, the first send
                                                        ' carries rows 0 to 200 (201 statements) and the
                                                        ' next carries rows 201 to 400.
                                                        If f > 0 AndAlso f Mod Convert.ToInt32(sQtdEnvio) = 0 Then
                                                            GravaMsg("Curva " & f)
                                                        End If
                                                        oCommand.CommandText &= ClassCommand.UpdateCurva(.Item("CURVA_ABCQ").ToString, .Item("CURVA_RANKQ").ToString, .Item("CURVA_ABCV").ToString, .Item("CURVA_RANKV").ToString, .Item("COD_PRODUTO").ToString, ProPublicas.sCodLoja) & vbNewLine
                                                        ' A failed batch keeps its text, which keeps growing
                                                        ' until the next boundary and is then retried
                                                        ' together with the newer rows.
                                                        If f > 0 AndAlso f Mod Convert.ToInt32(sQtdEnvio) = 0 AndAlso oCommand.CommandText <> String.Empty Then
                                                            If _adoSql.GenericExecSqlNonQuery(oCommand, True, False, True, True) Then
                                                                oCommand.CommandText = String.Empty
                                                                ' The checkpoint is saved right after a confirmed
                                                                ' batch. The local value is then emptied so the rows
                                                                ' that follow are not taken for a pending skip.
                                                                sCodProdAux = .Item("COD_PRODUTO").ToString
                                                                ProPublicas.Configuracao(Me, "MENSAL", "PRODUTO", sCodProdAux, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA,
                                                                                                     String.Empty, ProPublicas.sCodLoja, , "W")
                                                                sCodProdAux = String.Empty
                                                            End If
                                                        End If
                                                    End If
                                                End With
                                            Next
                                        End If
                                        ' Sends the rows after the last full batch. A failure keeps
                                        ' the month open, and the checkpoint does not move for these
                                        ' rows.
                                        If oCommand.CommandText <> String.Empty AndAlso Not _adoSql.GenericExecSqlNonQuery(oCommand, True, False, True, True) Then bFalhaProduto = True
                                    Else
                                        GravaMsg("Não Foi Possível Verifica Produtos(curva)", False, True)
                                    End If
                                Else
                                    GravaMsg("Não Foi Possível Verifica Linhas(curva)", False, True)
                                End If
                            Else
                                GravaMsg("Não Foi Possível Verifica Curvas(curva)", False, True)
                            End If
                        Else
                            GravaMsg("Não Foi Possível Conectar ao banco(curva)", False, True)
                        End If
                    Next

                    GravaMsg("Curva Finalizada", False)

                    GravaMsg("Verificando Dados Mensal", True, False)
                    ' sDtaFaturamento has not changed since the first check, so this test gives
                    ' the same result as the gate above.
                    bFaz = False
                    If sDtaFaturamento <> String.Empty Then
                        If _oData.DToDT(drEmpresa("DTA_FATURAMENTO")).Month <> _oData.SToD(sDtaFaturamento).Month Then
                            bFaz = True
                        End If
                    Else
                        bFaz = True
                    End If
                    If bFaz Then
                        sDtaFaturamento = oData.DToS(drEmpresa("DTA_FATURAMENTO"))
                        sDtaFinal = sDtaFaturamento

                        ' The snapshot uses the inventory number from the first returned row, or
                        ' "1" when the query returns no rows or fails.
                        oCommand.CommandText = ClassCommand.NroInventario(ProPublicas.sCodLoja)
                        dtInventario = New DataTable
                        If _adoSql.GenericReadSql(dtInventario, oCommand, "Inventario") AndAlso dtInventario.Rows.Count > 0 Then
                            sNroInventario = dtInventario.Rows(0).Item("NRO_INVENTARIO").ToString
                        Else
                            sNroInventario = "1"
                        End If
                        ' oCommand still carries the connection it received last in the server
                        ' loop, so the snapshot goes to that server.
                        oCommand.CommandText = ClassCommand.InvMensal(sNroInventario, sDtaFinal, ProPublicas.sCodLoja)
                        ' The month is recorded in MENSAL/DATA and the checkpoint cleared only
                        ' when the last product rows and the snapshot succeed. Otherwise the next
                        ' run repeats the ranking and resumes after the checkpoint.
                        If Not bFalhaProduto AndAlso _adoSql.GenericExecSqlNonQuery(oCommand, False, False, True, True) Then
                            sDtaFaturamento = _oData.DToS(drEmpresa("DTA_FATURAMENTO"))
                            ProPublicas.Configuracao(Me, "MENSAL", "DATA", sDtaFaturamento, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA,
                                                                    String.Empty, ProPublicas.sCodLoja, , "W")
                            sCodProdAux = String.Empty
                            ProPublicas.Configuracao(Me, "MENSAL", "PRODUTO", sCodProdAux, ProPublicas.ConfiguracaoEnum.USUARIO_MAQUINA,
                                                    String.Empty, ProPublicas.sCodLoja, , "W")

                        End If
                        GravaMsg("Mensal Finalizado", False)
                    End If


                End If
            End If
            ' The caller's monthly step is closed here on success, and in the Catch below after
            ' the error is logged.
            FinalizaMensal(True)
        Catch ex As Exception
            GravaMsg(ex.Message, False, True)
            FinalizaMensal(True)
        End Try
    End Sub

#End Region

#Region "Deleta Secao de Pendecia"
    ''' <summary>
    ''' Deletes the VDA, Movimentacao and Financeiro sections from web.cfg in the process's current
    ''' directory. Errors are rethrown with a prefix, so the caller decides how to report them.
    ''' </summary>
    Private Sub DeletaSecao()
        Try
            objINI.DelSecao("VDA", CurDir() & "\web.cfg")
            objINI.DelSecao("Movimentacao", CurDir() & "\web.cfg")
            objINI.DelSecao("Financeiro", CurDir() & "\web.cfg")
        Catch ex As Exception
            Throw New Exception("DeletaSecao - " & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Each ECF row for the day in the first eight characters of sData becomes a TB_ECF. Its insert
    ''' is sent in one call together with the inserts of its tax detail rows. Reads use _oComando
    ''' and writes use _oComandoGrava, so the read text is not overwritten by the pending insert.
    ''' The first failed write is logged and stops the remaining ECFs. Exceptions are rethrown with
    ''' an "ECF - " prefix.
    ''' </summary>
    Private Sub SyncEcfData(sData As String)
        Dim dtEcf As New DataTable
        Dim ecf As TB_ECF
        Dim dtEcfDados As New DataTable
        Dim Ecfdados As TB_DADOS_ECF
        Dim sSql As String = String.Empty
        Try
            ' Substring throws when sData has fewer than eight characters, and the Catch then
            ' rethrows the error with the prefix.
            _oComando.CommandText = ClassCommand.BuscaEcf(sData.Substring(0, 8), ProPublicas.sCodLoja)
            If _adoSql.GenericReadSql(dtEcf, _oComando, "TB_ECF") AndAlso dtEcf.Rows.Count <> 0 Then
                For I = 0 To dtEcf.Rows.Count - 1
                    ecf = New TB_ECF
                    With dtEcf.Rows(I)
                        ecf.sCOD_LOJA = .Item("COD_LOJA")
                        ecf.sCOO_FINAL = .Item("COO_FINAL").ToString
                        ecf.sCOO_INICIAL = .Item("COO_INICIAL").ToString
                        ecf.sCOO_REDUCAOZ = .Item("COO_REDUCAOZ").ToString
                        ecf.sDTA_ECF = _oData.DToST(.Item("DTA_ECF"), False)
                        ecf.sDTA_REDUCAO = _oData.DToST(.Item("DTA_REDUCAO").ToString, False)
                        ecf.sNRO_REDUCAOZ = .Item("NRO_REDUCAOZ").ToString
                        ecf.sNRO_REINICIO = .Item("NRO_REINICIO").ToString
                        ecf.sNRO_SERIE = .Item("NRO_SERIE").ToString
                        ecf.sNRO_TERMINAL = .Item("NRO_TERMINAL")
                        ecf.sNRO_VENDA_FINAL = .Item("NRO_VENDA_FINAL").ToString
                        ecf.sNRO_VENDA_INICIAL = .Item("NRO_VENDA_INICIAL").ToString
                        ecf.dNRO_GTFINAL = .Item("NRO_GTFINAL")
                        ecf.dNRO_GTINICIAL = .Item("NRO_GTINICIAL")
                        ecf.dQTD_CANCELADO = .Item("QTD_CANCELADO")
                        ecf.dVLR_ACRESCIMO = .Item("VLR_ACRESCIMO")
                        ecf.dVLR_BRUTO = .Item("VLR_BRUTO")
                        ecf.dVLR_CANCELAMENTO = .Item("VLR_CANCELAMENTO")
                        ecf.dVLR_DESCONTO = .Item("VLR_DESCONTO")
                        ecf.dVLR_NAO_FISCAL = .Item("VLR_NAO_FISCAL")
                    End With
                    dtEcfDados = New DataTable
                    sSql = ClassCommand.InsertEcf(ecf)
                    ' The detail lookup is keyed by store, terminal and the already formatted ECF
                    ' date of the header just built.
                    _oComando.CommandText = ClassCommand.BuscaEcfDados(ecf.sCOD_LOJA, ecf.sNRO_TERMINAL, ecf.sDTA_ECF)
                    If _adoSql.GenericReadSql(dtEcfDados, _oComando, "TB_DADOS_ECF") AndAlso dtEcfDados.Rows.Count <> 0 Then
                        For nI = 0 To dtEcfDados.Rows.Count - 1
                            Ecfdados = New TB_DADOS_ECF
                            With dtEcfDados.Rows(nI)
                                Ecfdados.sCOD_LOJA = ecf.sCOD_LOJA
                                Ecfdados.sDTA_ECF = ecf.sDTA_ECF
                                Ecfdados.sNRO_TERMINAL = ecf.sNRO_TERMINAL
                                Ecfdados.sCOD_TRIBUTADO = .Item("COD_TRIBUTADO")
                                Ecfdados.sNRO_SERIE = .Item("NRO_SERIE").ToString
                                Ecfdados.dPER_TRIBUTACAO = .Item("PER_TRIBUTACAO")
                                Ecfdados.dVLR_ICMS = .Item("VLR_ICM")
                                Ecfdados.dVLR_VENDA = .Item("VLR_VENDA")
                            End With
                            sSql &= ClassCommand.InsertDadosEcf(Ecfdados)
                        Next
                    End If
                    ' After a successful write sSql is emptied, so the next ECF starts with only
                    ' its own inserts.
                    If sSql <> String.Empty Then
                        _oComandoGrava.CommandText = sSql
                        If Not _adoSql.GenericExecSqlNonQuery(_oComandoGrava, False, False, True, True) Then
                            GravaMsg("Não Foi Gravar Dados Ecf " & sData & vbNewLine, False, True)
                            Exit For
                        End If
                        sSql = String.Empty
                    End If
                Next
            End If

        Catch ex As Exception
            Throw New Exception("ECF - " & ex.Message)
        End Try
    End Sub

#Region "eCommerce"

    ''' <summary>
    ''' The e-commerce object is created on the first call only. The handler, screen and connection
    ''' type are set at creation, so repeated calls add no duplicate DisplayMessage handlers.
    ''' Ativo() is queried on every call. Any exception is logged and the function returns False.
    ''' </summary>
    Private Function eCommerce_Ativo() As Boolean
        Dim bRetorno As Boolean
        Try
            bRetorno = False
            If _oeCommerce Is Nothing Then
                _oeCommerce = New eCommerce
                AddHandler _oeCommerce.DisplayMessage, AddressOf onEventDisplay
                _oeCommerce.Tela = Me
                _oeCommerce.ConectarEm = Auxiliar.TipoConexao.ADM
            End If
            bRetorno = _oeCommerce.Ativo()
        Catch ex As Exception
            bRetorno = False
            GravaMsg(ex.Message & " - eCommerce_Ativo", False, True)
        End Try
        Return bRetorno
    End Function

#End Region

#Region "GetData"

    ''' <summary>
    ''' With no declared return type, the function returns Object holding a Boolean. True means the
    ''' user accepted a range for Movimento. Option 0 (Movimento) is offered only when bMesmoBanco
    ''' is False, and option 1 (Integração) only when both the integration thread and object exist.
    ''' </summary>
    Private Function GetData(bMesmoBanco As Boolean)
        Dim dicOpcoes As New Dictionary(Of Integer, String)
        GetData = False
        Try

            Dim sTela As String
            Dim nOpcao As Integer = -1

            If Not bMesmoBanco Then
                dicOpcoes.Add(0, "Movimento")
                nOpcao = 0
            End If

            If _thIntegracoes IsNot Nothing AndAlso _oIntegracoes IsNot Nothing Then
                dicOpcoes.Add(1, "Integração")
                If nOpcao < 0 Then nOpcao = 1
            End If

            ' The picker appears only when both options exist. Otherwise the single available
            ' option is used without asking.
            If dicOpcoes.Count > 1 Then
                Dim frm As New FormSelecionar
                frm.ListaObject = dicOpcoes
                frm.ShowDialog(Me)
                nOpcao = frm.CodigoLista
            End If

            ' With neither option available, the function leaves with False and shows no date
            ' form.
            If nOpcao < 0 Then Exit Function

            _frmData = New FormDat002
            ' The earliest selectable date is the day before the billing date. The longest range
            ' comes from valnevik.ini.
            _frmData.sDtMin = objDATA.DToS(objDATA.DToDT(CDate(drEmpresa("DTA_FATURAMENTO").AddDays(-1))))
            sTela = ""
            objINI.VarIni("Venda", "Intervalo", sTela, CurDir() & "\valnevik.ini")
            ' Maximum range length in days, read from Venda/Intervalo in valnevik.ini. It defaults to
            ' 5 when missing or not an integer.
            If sTela = String.Empty OrElse Not objAUX.TestNumeroInt(sTela) Then
                sTela = "5"
            End If
            _frmData._iMaxDia = Convert.ToInt32(sTela)

            _frmData.ShowDialog(Me)
            ' A range is accepted only when _bF9 is False and both dates are filled.
            If Not _frmData._bF9 AndAlso _frmData.sDtInicio <> String.Empty AndAlso _frmData.sDtFinal <> String.Empty Then
                ' Only the Movimento path sets _f6Selected and returns True. The integration path
                ' passes the range to THSetarData and returns False. Both paths log the request
                ' through Registra_Ocor.
                If Not bMesmoBanco AndAlso nOpcao = 0 Then
                    _f6Selected = True
                    GetData = True
                End If
                If nOpcao = 1 Then
                    THSetarData(_frmData.sDtInicio, _frmData.sDtFinal)
                End If
                Registra_Ocor("F6 " & objDATA.SToC(_frmData.sDtInicio) & " Ate " & objDATA.SToC(_frmData.sDtFinal) & " Solicitado",
                              objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "U", ProPublicas.sCodLoja, "VALNEVIK")
            Else
                GravaMsg("Tecla F6 Cancelada", True)
                ' DoEvents lets the cancel message paint before Sleep holds the UI thread for one
                ' second.
                Application.DoEvents()
                Thread.Sleep(1000)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region
#Region "Integrações"

    ''' <summary>
    ''' The integration object is created only when _oIntegracoes is Nothing, and the handler is
    ''' attached only if it reports Ativo. The function returns True only from the call that creates
    ''' an active object. Once _oIntegracoes exists, active or not, later calls return False.
    ''' Exceptions are logged and give False.
    ''' </summary>
    Private Function Integracoes_Ativas() As Boolean
        Dim bRetorno As Boolean = False
        Try
            bRetorno = False
            If _oIntegracoes Is Nothing Then
                _oIntegracoes = New ClassIntegracoes(Me, Auxiliar.TipoConexao.ADM)
                If _oIntegracoes.Ativo Then
                    AddHandler _oIntegracoes.onInfoLabel, AddressOf onEventDisplayIntegracoes
                    bRetorno = True
                End If
            End If
        Catch ex As Exception
            bRetorno = False
            GravaMsg(ex.Message & " - Integracoes_Ativas", False, True)
        End Try
        Return bRetorno
    End Function

#End Region

End Class
