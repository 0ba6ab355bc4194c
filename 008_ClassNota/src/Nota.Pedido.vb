' Writes a fiscal note into the store's database in three private steps that share the caller's
' open connection and the class-level values sCodLoja, _enumTipoConexao and _exResult.
' InsertPedido takes the next order number, inserts an order header from the Db_Nota totals and
' reads the new row back into drPedido. InsertProdMovimentacao deserializes the note's stored XML
' into an Envio, creates a stock movement header and then sends item, lot and stock SQL in
' transaction batches of two items. InsertProdNota writes one note-item row per NotaProduto, with
' a first-entry flag taken from a per-day lookup. Each method logs the failing command through
' clsInvoicy.CriaLog and throws a new Exception, so callers see most failures as exceptions rather
' than only a False result.
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven
Imports Auxiliares.Auxiliar
Imports System.Security.Cryptography
Imports Conexao
Imports Conexao.Util
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.StringConexao
Imports Almevik.ProPublicas
Imports ClassNota.ClassComando
Imports System.Data.SqlClient
Imports ClassNota.Invoicy

Partial Public Class Nota

#Region "Metodos Privados"

#Region "Pedido Matriz"

    ''' <summary>
    ''' Returns True once the header is inserted, with drPedido holding the re-read row. Returns
    ''' False when gross or net value is not positive, or when the insert fails without an
    ''' exception. Uses the shared sCodLoja and drEmpresa, so both must be set before the call.
    ''' </summary>
    Private Shared Function InsertPedido(ByVal strNota As Db_Nota, sCodRelaciona As Object,
                                         sFlagRelaciona As Object, ByRef drPedido As DataRow, oConexao As Object) As Boolean

        Dim dataRead As New DataTable
        Dim strSQL As String = String.Empty

        Dim danfeGenericCommand As New GenericCommand

        Dim varInputs As String = ""

        Try
            Dim strDtaEmissao As String = ""

            ' Cleared first so the caller sees Nothing on every path that does not reach the
            ' re-read at the end.
            drPedido = Nothing
            InsertPedido = True

            danfeGenericCommand.Connection = oConexao


            ' Asks NextPed for the order number of this store and relationship code. The result
            ' column NRO_PEDIDO is used as the new order number.
            danfeGenericCommand.CommandText = NextPed()
            With danfeGenericCommand.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@CODRELACIONA", sCodRelaciona)
            End With

            If ExecuteSQLRead(dataRead, danfeGenericCommand, "Pedido", _enumTipoConexao) Then


                ' strSQL holds the order number here, not SQL text. It is still empty at this
                ' point, so the first row's NRO_PEDIDO is taken as is. When the query returns no
                ' rows, 1 is used instead.
                If strSQL = String.Empty Then
                    strSQL = ((If(dataRead.Rows.Count > 0, dataRead.Rows(0)("NRO_PEDIDO"), 1)))
                End If
            Else
                ' ExecuteSQLRead reports failure by returning False and leaving the error in the
                ' shared _exResult. The error is rethrown so the handlers below log it. With no
                ' error stored, execution continues with strSQL still empty.
                If Not _exResult Is Nothing Then
                    Throw _exResult
                End If
            End If

            danfeGenericCommand.CommandText = StringConexao.InsertPedido()

            ' By default the emission date is the company's billing date from drEmpresa. The
            ' note's own date replaces it below when one is present.
            strDtaEmissao = objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))

            ' sDtEmis is checked against both DBNull and Nothing before ToString is called. It is
            ' used only when it contains a "-", and then only the piece that RetString returns for
            ' separator "-" and index 2.
            If Not strNota.sDtEmis Is DBNull.Value AndAlso Not strNota.sDtEmis Is Nothing Then
                If strNota.sDtEmis.ToString().Trim() <> String.Empty AndAlso strNota.sDtEmis.ToString().IndexOf("-") > -1 _
                    Then
                    strDtaEmissao = objSTR.RetString(strNota.sDtEmis, "-", 2).Trim()
                End If
            End If

            ' Both totals must be positive. For example, dVlBrt = 100 with dVlLiq = 0 returns
            ' False without any insert, and drPedido stays Nothing.
            If strNota.dVlBrt > 0 AndAlso strNota.dVlLiq > 0 Then
                With danfeGenericCommand.Parameters
                    .Clear()

                    ' Only the note values come from strNota. The header text is fixed to "NOTA
                    ' FISCAL", the flags to "F" and every percentage to 0. Only VLRDES1 carries
                    ' the note discount.
                    .AddWithValue("@NROPEDIDO", strSQL)
                    .AddWithValue("@CODRELACIONA", sCodRelaciona)
                    .AddWithValue("@CODUSER", ProPublicas.sUser)
                    .AddWithValue("@DTAEMISSAO", strDtaEmissao)
                    .AddWithValue("@DSCCABECARIO", "NOTA FISCAL")
                    .AddWithValue("@DTAENTREGA", DBNull.Value)
                    .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
                    .AddWithValue("@FLAGTAB", "F")
                    .AddWithValue("@STATUSPEDIDO", "F")
                    .AddWithValue("@PERDESF", 0)
                    .AddWithValue("@PERDES1", 0)
                    .AddWithValue("@PERDES2", 0)
                    .AddWithValue("@PERDES3", 0)
                    .AddWithValue("@VLRFRETE", strNota.dVlFret)
                    .AddWithValue("@VLRRETIDO", 0)
                    .AddWithValue("@VLROUTROS", strNota.dVlOutros)
                    .AddWithValue("@VLRSUBSTITUICAO", strNota.dVlrSubst)
                    .AddWithValue("@VLRBRUTO", strNota.dVlBrt)
                    .AddWithValue("@VLRLIQUIDO", strNota.dVlLiq)
                    .AddWithValue("@VLRIPI", strNota.dVlIpi)
                    .AddWithValue("@VLRREPASSE", 0)
                    .AddWithValue("@VLRDESF", 0)
                    .AddWithValue("@VLRDES1", strNota.dVlDsc)
                    .AddWithValue("@VLRDES2", 0)
                    .AddWithValue("@VLRDES3", 0)
                    .AddWithValue("@FLAGPEDIDO", "F")
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@FLAGRELACIONA", sFlagRelaciona)

                    ' Builds a T-SQL declare line for each parameter so the error log can replay
                    ' the failing insert. Values go through ToString, so a DBNull.Value parameter
                    ' shows as an empty quoted string.
                    varInputs = ""
                    For loopInput As Integer = 0 To .Count - 1
                        varInputs &= "declare " & .ItemName(loopInput) & " varchar(100) = '" & .ItemValue(loopInput).ToString() & _
                                        "'" & vbCrLf
                    Next
                End With

                ' On failure the result becomes False. A stored _exResult is rethrown so it gets
                ' logged.
                If Not ExecuteSQL(danfeGenericCommand, _enumTipoConexao) Then

                    InsertPedido = False

                    If Not _exResult Is Nothing Then
                        Throw _exResult
                    End If

                Else

                    ' Reuses the Pedido query and removes its ORDER BY text so the extra AND
                    ' filter can be appended after it. The Replace must match Pedido's text
                    ' exactly, spaces included, or the AND ends up after the ORDER BY. @NROPEDIDO
                    ' is still bound, because the parameters were not cleared after the insert.
                    danfeGenericCommand.CommandText = Pedido(sCodRelaciona, sFlagRelaciona, sCodLoja, String.Empty, False).Replace(" ORDER BY TB_PEDIDO.DTA_EMISSAO ", "")
                    danfeGenericCommand.CommandText &= " AND NRO_PEDIDO = @NROPEDIDO "


                    dataRead = New DataTable
                    If ExecuteSQLRead(dataRead, danfeGenericCommand, "Pedido", _enumTipoConexao) Then

                        drPedido = dataRead.Rows(0)

                    Else
                        If Not _exResult Is Nothing Then
                            Throw _exResult
                        End If
                    End If

                End If

            Else
                Return False
            End If


        Catch ex As SqlException
            clsInvoicy.CriaLog(Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertPedido] (exSql): " & vbCrLf & ex.ToString() &
                        vbCrLf & If(varInputs.Trim() <> String.Empty, "-- variaveis" & vbCrLf & varInputs & vbCrLf, "") & _
                        If(danfeGenericCommand Is Nothing OrElse (danfeGenericCommand.CommandText Is Nothing OrElse _
                            danfeGenericCommand.CommandText.Trim() = String.Empty), "",
                        "Comando: " & vbCrLf & danfeGenericCommand.CommandText & vbCrLf), "ERR")

            ' SQL Server error 2627 is a primary-key or unique-constraint violation. Here it is
            ' reported as an order number that already exists. Any other SqlException, including
            ' one rethrown from _exResult, is wrapped with its own message.
            If ex.Number = 2627 Then
                Throw New Exception("InsertPedido" & vbCrLf &
                                    "Número de Pedido Já Existente !")
            Else
                Throw New Exception("Erro InsertPedido(sql)" & vbCrLf &
                                    ex.Message)
            End If
        Catch ex As Exception
            ' Catches all other failures, then logs the parameter script and the command text
            ' before wrapping the error.
            clsInvoicy.CriaLog(Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertPedido] (ex): " & vbCrLf & ex.ToString() &
                    vbCrLf & If(varInputs.Trim() <> String.Empty, "-- variaveis" & vbCrLf & varInputs & vbCrLf, "") & _
                    If(danfeGenericCommand Is Nothing OrElse (danfeGenericCommand.CommandText Is Nothing OrElse _
                        danfeGenericCommand.CommandText.Trim() = String.Empty), "",
                            "Comando: " & vbCrLf & danfeGenericCommand.CommandText & vbCrLf), "ERR")
            Throw New Exception("Erro InsertPedido" & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

#Region "Movimentacao"

    ''' <summary>
    ''' Returns the result of the last executed item batch. It stays at the default False when the
    ''' XML is empty or lacks ide, emit, dest, at least one det, or the first det's prod. In that
    ''' case nothing is written.
    ''' </summary>
    Private Shared Function InsertProdMovimentacao(strNota As Db_Nota, strProduto As List(Of NotaProduto),
                                                   oConexao As Object) As Boolean
        Dim pedidoGenericCommand As New GenericCommand

        Dim XMLInvoicy As Envio
        Dim dadosRead As New DataTable
        Dim nroMovimentacao As String = New String("")
        Dim dataMovimentacao As String = New String("")
        Dim flagOperacao As String = New String("")

        Try

            XMLInvoicy = Nothing

            'Deserializar Objeto
            strNota.XMLInvoicy = (strNota.XMLInvoicy & "").Trim()
            ' A trailing "@" is stripped before deserializing. For example, "<Envio>…</Envio>@"
            ' loses its last character. Count on a String counts its characters, so it equals
            ' Length here.
            If strNota.XMLInvoicy <> "" Then

                If Right(strNota.XMLInvoicy, 1) = "@" Then
                    strNota.XMLInvoicy = strNota.XMLInvoicy.Substring(0, strNota.XMLInvoicy.Count - 1)
                End If

                XMLInvoicy = New Envio()
                ' The result of GerarClasse replaces the empty instance created on the line
                ' before.
                XMLInvoicy = clsInvoicy.GerarClasse(Of Envio)(strNota.XMLInvoicy)
            End If
            'Deserializar Objeto

            If Not XMLInvoicy Is Nothing _
                AndAlso Not XMLInvoicy.ide Is Nothing _
                AndAlso Not XMLInvoicy.emit Is Nothing _
                AndAlso Not XMLInvoicy.dest Is Nothing _
                AndAlso Not XMLInvoicy.det Is Nothing _
                AndAlso XMLInvoicy.det.Count > 0 _
                AndAlso Not XMLInvoicy.det(0).prod Is Nothing Then

                pedidoGenericCommand.Connection = oConexao

                ' The movement timestamp comes from PegaData. Its first 8 characters are used
                ' later as the day for the 00:00:00 and 23:59:59 window, so the DToST format must
                ' start with the date.
                dataMovimentacao = objDATA.DToST(PegaData(), False)
                ' An entry note (tpNF Entrada) gives "E" and occurrence "ENT". Every other type
                ' gives "S" and "SAI".
                flagOperacao = If(XMLInvoicy.ide.tpNF = ClassNota.Invoicy.EnvioIdeTpNf.Entrada, "E", "S")

                pedidoGenericCommand.CommandText = ClassComando.InsertMovimentacaoEstoque()

                ' Values are filled into named placeholders in the command text with the Parametro
                ' extension, not through the Parameters collection.
                pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("codloja", sCodLoja, False, False)
                pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("dtamovimentacao", _
                                                                          dataMovimentacao, False, False)
                pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("dscmovimentacao", _
                                                                          "NFE AVULSAS: " & _
                                                                          XMLInvoicy.ide.nNF, False, False)
                pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("codusuario", ProPublicas.sUser, False, False)
                pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("flgoperacao", flagOperacao, False, False)
                pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("codocorrenciaestoque", If(flagOperacao = "E", "ENT", "SAI"), False, False)

                pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("vlroperacao", XMLInvoicy.total.ICMStot.vNF, False, False)

                nroMovimentacao = ""


                dadosRead = New DataTable
                ' The header insert returns nro_movimentacao. The number stays empty when the
                ' value is DBNull, equals "-999999", no rows come back, or the read fails without
                ' a stored error. An empty number stops the method with the exception below.
                If ExecuteSQLRead(dadosRead, pedidoGenericCommand, "MOVIMENTACAO", _enumTipoConexao) AndAlso dadosRead.Rows.Count > 0 Then

                    If dadosRead.Rows(0)("nro_movimentacao") IsNot DBNull.Value Then
                        nroMovimentacao = dadosRead.Rows(0)("nro_movimentacao").ToString().Trim()
                        If nroMovimentacao = "-999999" Then
                            nroMovimentacao = ""
                        End If

                    End If
                Else
                    If Not _exResult Is Nothing Then
                        Throw _exResult
                    Else
                        nroMovimentacao = ""
                    End If
                End If


                If nroMovimentacao = "" Then
                    Throw New Exception("Erro ao Inserir Movimentação" & vbCrLf &
                                        "Verifique !")
                End If

                ' SQL text is built up per item and sent after every second item and after the
                ' last one. With 5 det entries, batches run at i = 2, 4 and 5. Null det or prod
                ' entries add no text but still advance i, so a batch can hold a single item.
                pedidoGenericCommand.CommandText = ""
                For i As Integer = 1 To XMLInvoicy.det.Count

                    If Not XMLInvoicy.det(i - 1) Is Nothing Then
                        If Not XMLInvoicy.det(i - 1).prod Is Nothing Then
                            ' i is 1-based for the MontaSQL builders, while det is indexed with i
                            ' - 1.
                            pedidoGenericCommand.CommandText &= MontaSQLItensProduto(i, XMLInvoicy, strProduto)

                            ' Lot SQL is added only when the first Rastro entry has lot number,
                            ' manufacture date and expiry date all non-empty according to
                            ' ReturnNullIfEmpty.
                            If Not XMLInvoicy.det(i - 1).prod.Rastro Is Nothing AndAlso _
                                XMLInvoicy.det(i - 1).prod.Rastro.Count > 0 AndAlso _
                                ReturnNullIfEmpty(XMLInvoicy.det(i - 1).prod.Rastro(0).nLote) IsNot Nothing AndAlso _
                                ReturnNullIfEmpty(XMLInvoicy.det(i - 1).prod.Rastro(0).dFab) IsNot Nothing AndAlso _
                                ReturnNullIfEmpty(XMLInvoicy.det(i - 1).prod.Rastro(0).dVal) IsNot Nothing _
                                Then
                                pedidoGenericCommand.CommandText &= MontaSQLLoteProduto(i, XMLInvoicy, strProduto)
                            End If
                            pedidoGenericCommand.CommandText &= MontaSQLEstoqueProduto(i, XMLInvoicy, strProduto)

                        End If
                    End If

                    ' Placeholders are filled once per batch, across all the item fragments added
                    ' since the last send.
                    If pedidoGenericCommand.CommandText <> "" AndAlso (i Mod 2 = 0 OrElse i = XMLInvoicy.det.Count) Then

                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("codloja", sCodLoja, False, False)
                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("nromov", nroMovimentacao, False, False)
                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("dtamovimentacaoi", _
                                                                                  dataMovimentacao.Substring(0,
                                                                                                             8) &
                                                                                  " 00:00:00", False, False)
                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("dtamovimentacaof", _
                                                                                  dataMovimentacao.Substring(0,
                                                                                                             8) &
                                                                                  " 23:59:59", False, False)
                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("dtmov", _
                                                                                  dataMovimentacao, False, False)
                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("flgmov", "A", False, False)
                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("flgoperacao", flagOperacao, False, False)
                        pedidoGenericCommand.CommandText = pedidoGenericCommand.CommandText.Parametro("nrocnpj", XMLInvoicy.dest.Item, False, False)

                        ' Each batch gets its own transaction and declares the working variables
                        ' the fragments share. A failure in a later batch therefore leaves earlier
                        ' batches and the movement header already committed.
                        pedidoGenericCommand.CommandText = " begin transaction " & vbCrLf &
                                                            " declare " & vbCrLf &
                                                           "    @primeiroproduto varchar(1), " & vbCrLf &
                                                           "    @lote_nro_movimentacao varchar(20), " & vbCrLf &
                                                           "    @lote_dta_movimentacao datetime" & vbCrLf &
                                                           " " & vbCrLf &
                                                           pedidoGenericCommand.CommandText & vbCrLf &
                                                        " commit " & vbCrLf

                        InsertProdMovimentacao = ExecuteSQL(pedidoGenericCommand, _enumTipoConexao)

                        ' _exResult is checked even after a successful ExecuteSQL, so any stored
                        ' error aborts the loop through the handler.
                        If Not _exResult Is Nothing Then
                            Throw _exResult
                        End If

                        ' Cleared so the next batch starts with empty text. A False result ends
                        ' the loop, leaving the remaining items unsent.
                        pedidoGenericCommand.CommandText = ""

                        If Not InsertProdMovimentacao Then
                            Exit For
                        End If

                    End If

                Next

            End If


        Catch ex As Exception
            clsInvoicy.CriaLog(Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertProdMovimentacao] (ex): " & vbCrLf & ex.ToString() & vbCrLf & _
                    If(pedidoGenericCommand Is Nothing OrElse (pedidoGenericCommand.CommandText Is Nothing OrElse _
                        pedidoGenericCommand.CommandText.Trim() = String.Empty), "",
                        "Comando: " & vbCrLf & pedidoGenericCommand.CommandText & vbCrLf), "ERR")

            ' Forces False before rethrowing, so a wrapped failure never leaves an earlier batch's
            ' True as the result.
            InsertProdMovimentacao = False
            Throw New Exception("Erro InsertProdMovimentacao: " & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

#Region "Nota Fiscal - Produto"

    ''' <summary>
    ''' Inserts one note-item row per product. Returns the result of the last insert, stops at the
    ''' first failure, and returns False for an empty list because the result is never set.
    ''' </summary>
    Private Shared Function InsertProdNota(strProduto As List(Of NotaProduto), strNota As Db_Nota, sCnpj As String,
                                           sCodRelaciona As String, strDadosNota As DadosNota, oConexao As Object) As Boolean

        Dim strSQL As New String("")
        Dim flgPrimeiro As String = New String("")
        Dim sDtaEntrada As New String("")
        Dim sDtaSaida As New String("")
        Dim pedidoGenericCommand As New GenericCommand
        Dim dataProdutoRead As New DataTable
        Dim dValBase As Decimal

        Dim varInputs As String = ""

        flgPrimeiro = ""
        Try
            ' sDtaSaida starts as the note date and is reused in the loop. Only its first 8
            ' characters are read, so rewriting it to "… 23:59:59" keeps the same day on every
            ' pass.
            sDtaSaida = strDadosNota.sData

            pedidoGenericCommand.Connection = oConexao

            strSQL = InsertNotaProduto()

            For loopProduto As Integer = 0 To strProduto.Count - 1

                sDtaEntrada = sDtaSaida.Substring(0, 8) & " 00:00:00"
                sDtaSaida = sDtaSaida.Substring(0, 8) & " 23:59:59"

                ' Looks up the product inside that day's 00:00:00 to 23:59:59 window to decide the
                ' first-entry flag.
                pedidoGenericCommand.CommandText = VerificaPrimeiro(sCodLoja, _
                                                                    strProduto(loopProduto).sCodProduto, sDtaEntrada, _
                                                                    sDtaSaida)

                dataProdutoRead = New DataTable
                ' flgPrimeiro is "N" only when a row comes back with a non-null COD_PRODUTO. A
                ' null COD_PRODUTO, no rows, or a failed read without a stored error all give "S".
                flgPrimeiro = "N"
                If ExecuteSQLRead(dataProdutoRead, pedidoGenericCommand, "PRODUTO", _enumTipoConexao) AndAlso _
                   dataProdutoRead.Rows.Count > 0 Then

                    If dataProdutoRead.Rows(0)("COD_PRODUTO") IsNot DBNull.Value Then
                        flgPrimeiro = "N"
                    Else
                        flgPrimeiro = "S"
                    End If

                Else
                    If Not _exResult Is Nothing Then
                        Throw _exResult
                    Else
                        flgPrimeiro = "S"
                    End If
                End If


                ' The insert text from InsertNotaProduto is built once before the loop. Only the
                ' parameters are cleared and refilled for each item.
                pedidoGenericCommand.CommandText = strSQL

                With pedidoGenericCommand.Parameters
                    .Clear()

                    .AddWithValue("@NROCNPJ", sCnpj)
                    .AddWithValue("@NRONOTA", strNota.sNrNota)
                    .AddWithValue("@NROCFOP", strProduto(loopProduto).sCfop)
                    .AddWithValue("@CODPRODUTO", strProduto(loopProduto).sCodProduto)
                    .AddWithValue("@QTDPEDIDO", strProduto(loopProduto).dQtde)
                    ' For operation "V" the four discounts are summed as given. For other
                    ' operations the three per-unit discounts are multiplied by quantity before
                    ' dDescCx is added. Example: qty 3, discounts 0.5, 0.2, 0 and dDescCx 1 give 3
                    ' × 0.7 + 1 = 3.1.
                    If (strDadosNota.sCodOperacao = "V") Then
                        .AddWithValue("@VLRITEM", strProduto(loopProduto).dVlrUnit)
                        .AddWithValue("@VLRDESC", strProduto(loopProduto).dDesc1 + _
                                                  strProduto(loopProduto).dDesc2 + _
                                                  strProduto(loopProduto).dDesc3 + _
                                                  strProduto(loopProduto).dDescCx)
                    Else
                        .AddWithValue("@VLRITEM", strProduto(loopProduto).dVlrVda)
                        .AddWithValue("@VLRDESC", strProduto(loopProduto).dQtde * _
                                                  (strProduto(loopProduto).dDesc1 + _
                                                  strProduto(loopProduto).dDesc2 + _
                                                  strProduto(loopProduto).dDesc3) + _
                                                  strProduto(loopProduto).dDescCx)
                    End If
                    ' VLRBASE is filled only for tax code "T". It is dVlPro when positive,
                    ' otherwise dVlrVda × quantity minus the per-unit discounts × quantity minus
                    ' dDescCx. Example: 10 × 3 − 3.1 = 26.9. Every other code gives 0.
                    If strProduto(loopProduto).sTributado.ToString() = "T" Then
                        dValBase = 0
                        If strProduto(loopProduto).dVlPro > 0 Then
                            dValBase = strProduto(loopProduto).dVlPro
                        Else
                            dValBase = strProduto(loopProduto).dVlrVda * strProduto(loopProduto).dQtde
                            dValBase = dValBase - _
                                           ((strProduto(loopProduto).dQtde * _
                                            (strProduto(loopProduto).dDesc1 + strProduto(loopProduto).dDesc2 + _
                                             strProduto(loopProduto).dDesc3)) + strProduto(loopProduto).dDescCx)
                        End If
                        .AddWithValue("@VLRBASE", dValBase)
                    Else
                        .AddWithValue("@VLRBASE", 0)
                    End If
                    .AddWithValue("@VLRSUBSTITUICAO", 0)
                    .AddWithValue("@VLRIPI", strProduto(loopProduto).dVlrIpi)
                    .AddWithValue("@CODTRIBUTACAO", strProduto(loopProduto).sTributado)
                    .AddWithValue("@TRIBUTACAO", strProduto(loopProduto).dTributacao)
                    .AddWithValue("@DSCPRODUTO", strProduto(loopProduto).sDscProduto)
                    .AddWithValue("@CODUNIDADE", strProduto(loopProduto).sCdUnidade)
                    .AddWithValue("@CODSITUACAO", strProduto(loopProduto).sCodSituacao)
                    ' VLRIPIL uses the same base formula as above, but for every tax code,
                    ' including untaxed items.
                    If strProduto(loopProduto).dVlPro > 0 Then
                        dValBase = strProduto(loopProduto).dVlPro
                    Else
                        dValBase = strProduto(loopProduto).dVlrVda * strProduto(loopProduto).dQtde
                        dValBase = dValBase - _
                                   ((strProduto(loopProduto).dQtde * _
                                     (strProduto(loopProduto).dDesc1 + strProduto(loopProduto).dDesc2 + _
                                      strProduto(loopProduto).dDesc3)) + strProduto(loopProduto).dDescCx)
                    End If
                    .AddWithValue("@VLRIPIL", dValBase)
                    ' VLRICMS receives dTributacao, the same value bound to @TRIBUTACAO.
                    .AddWithValue("@VLRICMS", strProduto(loopProduto).dTributacao)
                    .AddWithValue("@VLRMVA", 0)
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@DTAHRANOTA", strDadosNota.sData)
                    .AddWithValue("@FLGMOVIMENTACAO", "N")
                    ' The fiscal sequence is the item's 1-based position in strProduto.
                    .AddWithValue("@IDESEQFIS", loopProduto + 1)
                    .AddWithValue("@QTDESTOQUE", DBNull.Value)
                    .AddWithValue("@QTDESTOQUEANTERIOR", DBNull.Value)
                    .AddWithValue("@FLGOPERACAO", strProduto(loopProduto).sOperacao)
                    ' A missing description is stored as DBNull rather than an empty string.
                    .AddWithValue("@DSCOPERACAO", IIf(strProduto(loopProduto).sDscOperacao Is Nothing, DBNull.Value, strProduto(loopProduto).sDscOperacao))
                    .AddWithValue("@VLRPMU", strProduto(loopProduto).dVlPmc)
                    .AddWithValue("@QTDEMBALAGEM", strProduto(loopProduto).dEmbalagem)
                    .AddWithValue("@FLGPRIMEIRO", flgPrimeiro)

                    .AddWithValue("@FLGCONTROLE", strProduto(loopProduto).sControle)
                    .AddWithValue("@VLRDESPESAS", strProduto(loopProduto).dDespesas)
                    .AddWithValue("@PERFCP", strProduto(loopProduto).dFCPUF)

                    ' Rebuilt for each item, so the log shows only the parameters of the insert
                    ' that failed.
                    varInputs = ""
                    For loopInput As Integer = 0 To pedidoGenericCommand.Parameters.Count - 1
                        varInputs &= "declare " & pedidoGenericCommand.Parameters.ItemName(loopInput) & " varchar(100) = '" & pedidoGenericCommand.Parameters.ItemValue(loopInput).ToString() & _
                                        "'" & vbCrLf
                    Next

                End With

                ' A stored _exResult is rethrown even after success. A False result ends the loop,
                ' leaving the remaining products unwritten.
                InsertProdNota = ExecuteSQL(pedidoGenericCommand, _enumTipoConexao)

                If Not _exResult Is Nothing Then
                    Throw _exResult
                End If

                If Not InsertProdNota Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            clsInvoicy.CriaLog(Now.ToString("dd/MM/yyyy HH:mm:ss") & " [InsertProdNota] (ex): " & vbCrLf & ex.ToString() &
                vbCrLf & If(varInputs.Trim() <> String.Empty, "-- variaveis" & vbCrLf & varInputs & vbCrLf, "") & _
                If(pedidoGenericCommand Is Nothing OrElse (pedidoGenericCommand.CommandText Is Nothing OrElse _
                   pedidoGenericCommand.CommandText.Trim() = String.Empty), "",
                       "Comando: " & vbCrLf & pedidoGenericCommand.CommandText & vbCrLf), "ERR")


            ' Forces False before the wrapped exception leaves, together with a log of the last
            ' item's parameters and command.
            InsertProdNota = False
            Throw New Exception("Erro InsertProdNota" & vbCrLf & ex.Message)
        End Try

    End Function

#End Region

#End Region

End Class
