' Cancels a fiscal note, or voids a note number, and returns whether the operation was recorded.
' When a series is given, the note is looked up and must be under 24 hours old. For TIPO "S"
' notes, a batch of stock-return statements is built, and the user decides whether it runs. The
' note is then cancelled either through the external service when NFeExterno reports one, or
' through GravaNotaFiscal with code "7"; the stock batch runs only after that succeeds. With a
' blank series, IniciarInutilizacao starts the voiding flow instead. GetVendasNFeCHK and
' CancelarVendaSelecao support a separate dialog that picks a sale to cancel.
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik

Partial Public Class Nota

    ''' <summary>
    ''' Validation problems and refusals are shown to the user and give False, not an exception. Any
    ''' exception is rethrown as a new Exception carrying only "Erro CancelaNfe" and the original
    ''' message.
    ''' </summary>
    Public Shared Function CancelaNfe(wtela As IWin32Window, oConexao As Object,
                                sTipoConexao As TipoConexao, sCodLoja As String, sCodOper As String,
                                sNroNota As String, sNroSerie As String, sTipoOcor As String) As Boolean

        Dim sMsg = New String("")
        Dim sEstoque = New String("")
        Dim oSql = New Conexao.GenericCommand
        Dim oTable = New DataTable
        Dim oTables As New DataTable
        Dim oTableNFE As New DataTable
        Dim oRowNota, oRowNFE, oRowAux As DataRow
        Dim oNota = New DadosNota
        Dim oTransp = New Transportador
        Dim bCancelarNfe As Boolean = False
        Dim oBrowse As New Almevik.FormbrowsePrd
        Dim oSqlAux As GenericSql
        Dim oRet As Boolean

        oSqlAux = New GenericSql

        oRet = False

        ' Closes any alert left over from an earlier call before the shared fields are reassigned
        ' below.
        FechaShowAndNull(_oMsg)

        Try

            ' _oTela and _enumTipoConexao are shared fields, so these values stay set after the
            ' method returns.
            _oTela = wtela

            _enumTipoConexao = sTipoConexao

            _oMsg = New FrmShowAlert

            oRowNota = Nothing
            oRowNFE = Nothing

            Dim xEnv As New ClassPublicas.strEnvio
            Dim xRet As New ClassPublicas.strResposta

            oSql.Connection = oConexao

            ' A blank note number stops before any query. The Finally block still closes the
            ' alert.
            If Trim(sNroNota) = String.Empty Then

                MessageBox.Show(wtela, "Informe Número de Nota Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return oRet
            End If

            ' A non-blank series selects the cancellation path. A blank series goes to the voiding
            ' path in the Else branch.
            If Trim(sNroSerie) <> String.Empty Then

                oTable = New DataTable
                oRowAux = Nothing

                oSql.CommandText = ClassComando.NotaMov

                With oSql.Parameters

                    .Clear()

                    .AddWithValue("@NRONOTA", Trim(sNroNota))
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@FLGMOVIMENTACAO", "N")
                    .AddWithValue("@FLAGSITUACAO", "C")

                End With

                oSqlAux.GenericReadSql(oTable, oSql, "Nota",,)

                ' One match is used directly and several matches go to a browse dialog for the
                ' user to pick. No match only sets the message, and oRowAux stays Nothing so every
                ' later step is skipped.
                If oTable.Rows.Count = 1 Then
                    oRowAux = oTable.Rows(0)
                ElseIf oTable.Rows.Count > 1 Then
                    oRowAux = New Almevik.FormbrowsePrd().BrowseTable(oTable, "Nota Fiscal", "N", False, False, False, True, True)
                Else
                    sMsg = "Número de Nota Fiscal não Localizado !"
                End If

                If Not oRowAux Is Nothing Then

                    ' DateDiff in hours counts hour boundaries crossed. A note issued yesterday at
                    ' 08:00 and checked today at 09:00 gives 25, so cancellation is refused and
                    ' the row is dropped.
                    If DateDiff(DateInterval.Hour, oRowAux.Item("DTA_HRA_NOTA"), Date.Now) > 24 Then

                        sMsg = "Conforme Ato COTEPE 35/10:" & vbCrLf & "Nota " & oRowAux.Item("NRO_NOTA").ToString & " Excedeu o Tempo Limite de 24 Horas." _
                             & vbCrLf & "Cancelamento não Autorizado !"

                        oRowAux = Nothing

                    End If

                End If

                If Not oRowAux Is Nothing Then

                    ' The number and series now come from the chosen row, so every later step
                    ' works on the selected note rather than on the typed values.
                    sNroNota = oRowAux.Item("NRO_NOTA")
                    sNroSerie = oRowAux.Item("NRO_SERIE")

                    ' Only TIPO "S" notes build stock-return statements. For any other type,
                    ' sEstoque stays empty, which leads to the "products not found" confirmation
                    ' below.
                    If oRowAux.Item("TIPO") = "S" Then

                        oTable = New DataTable

                        oSql.CommandText = ClassComando.NotaProdMov(sCodLoja, sNroNota, "N", objDATA.DToST(oRowAux.Item("DTA_HRA_NOTA"), False))

                        If oSqlAux.GenericReadSql(oTable, oSql, "Produto",,) Then

                            If oTable.Rows.Count > 0 Then


                                For x = 0 To oTable.Rows.Count - 1

                                    ' Appends one statement per product line, with its operation
                                    ' flag and quantity, into a single batch that is run once
                                    ' after cancellation succeeds.
                                    sEstoque += ClassComando.VoltaEstoque(sCodLoja, oTable.Rows.Item(x).Item("COD_PRODUTO").ToString, oTable.Rows.Item(x).Item("FLG_OPERACAO").ToString, oTable.Rows.Item(x).Item("QTD_PEDIDO"), ProPublicas.sUser)

                                Next x

                            End If

                        End If

                    End If

                    ' The first question defaults to No. Answering Yes twice clears sEstoque, so
                    ' the note is cancelled without stock. Yes then No aborts, and No on the first
                    ' question keeps the stock return.
                    If sEstoque <> String.Empty Then

                        If MessageBox.Show(wtela, "Cancelamento de Nota SEM Movimentação de Estoque ?",
                                       "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                            If MessageBox.Show(wtela, "O Cancelamento não Retornará os Produtos ao Estoque." & vbCr &
                                       "Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                sEstoque = ""
                            Else
                                oRowAux = Nothing
                            End If

                        End If


                    Else

                        ' With no stock batch, the user must confirm explicitly. The default
                        ' button is No, and No aborts the cancellation.
                        If MessageBox.Show(wtela, "Produtos da Nota, não Localizados !" & vbCr &
                            "Confirma Cancelamento de Nota, Mesmo Assim ?",
                            "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            oRowAux = Nothing

                        End If

                    End If

                End If

                If Not oRowAux Is Nothing Then

                    ' When NFeExterno returns True, the COD_NFE and DSC_NFE values of oRowNFE
                    ' identify the integration sent to the external service.
                    If NFeExterno(oSql, oRowNFE) Then

                        xEnv = New ClassPublicas.strEnvio
                        xRet = New ClassPublicas.strResposta

                        xEnv.sCodInt = oRowNFE.Item("COD_NFE").ToString
                        xEnv.sDscInt = oRowNFE.Item("DSC_NFE").ToString
                        xEnv.sCNPJEmissor = drEmpresa.Item("NRO_CNPJ").ToString.ToUpper
                        xEnv.sCodTerminal = "999"
                        xEnv.sCodVendedorSistema = ProPublicas.sUser
                        xEnv.sSerie = sNroSerie
                        xEnv.sModelo = "55"
                        xEnv.sNumeroInicial = sNroNota
                        xEnv.sJustificativa = "Cancelado pelo Usuario " & ProPublicas.sUser & " em Movimentacao Estoque"

                        xRet.Status = ""
                        xRet.Msg = ""

                        ' The local note is marked "C" through UpdateNota only when the service
                        ' call reports success. Otherwise bCancelarNfe stays False, and neither
                        ' stock nor the success message follows.
                        If clsInvoicy.Executar_ADM(wtela, clsInvoicy.enum_ADM.Cancelamento.ToDescriptionFromEnum,
                            3, xEnv, xRet) Then

                            bCancelarNfe = UpdateNota(sCodLoja, oRowAux.Item("IDE_NOTA"), _
                                        "C", oConexao, sTipoConexao)

                        End If

                    Else

                        oNota.sUsuario = ProPublicas.sUser
                        oNota.sCodOperacao = sCodOper
                        oNota.sIdeNota = oRowAux.Item("IDE_NOTA")
                        oNota.sIdePedido = String.Empty
                        oNota.sNroSerie = sNroSerie
                        oNota.sNroNota = sNroNota
                        oNota.sOperacao = String.Empty
                        oNota.sNrNfe = String.Empty
                        oNota.sData = String.Empty
                        oNota.sChave = String.Empty

                        ' Without the external service, the cancellation is recorded locally by
                        ' GravaNotaFiscal with code "7", using the IDE_NOTA of the selected row.
                        bCancelarNfe = GravaNotaFiscal(wtela, New NotaCliente, New NotaCliente, Nothing,
                                        oNota, oTransp, sTipoConexao, , , , , "7")
                    End If

                    If bCancelarNfe Then

                        ' The alert is shown while the stock batch runs, because this step happens
                        ' only after the cancellation itself is recorded.
                        If sEstoque <> String.Empty Then

                            FechaShowAndNull(_oMsg)

                            _oMsg = New FrmShowAlert

                            _oMsg.lblMSG.Text = "Gravando !"
                            _oMsg.Show(wtela)
                            _oMsg.Refresh()

                            With oSql
                                .CommandText = sEstoque
                            End With

                            ' If the batch fails, only the message reports it. oRet is set back to
                            ' True further down, so the return value still reflects the successful
                            ' cancellation.
                            oRet = oSqlAux.GenericExecSqlNonQuery(oSql, False)

                            If oRet Then

                                ' An occurrence is logged under the company's billing date and
                                ' tagged COM (with) stock return, or SEM (without) in the other
                                ' branch.
                                Conexao.Util.Registra_Ocor("Cancelamento de NFe: " &
                                    " " & Trim(sNroNota) & " Usuário: " & ProPublicas.sUser & " COM Baixa de Estoque", objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")), _
                                    sCodLoja, sTipoOcor, sCodLoja, sCodLoja, Nothing)

                            Else

                                sMsg = "Não Foi Possível Voltar o Estoque dos " & vbCr &
                                    "Produtos Desta Nota Fiscal !"

                            End If

                        Else

                            sMsg = "OBS: Cancelamento sem Baixa de Estoque !"

                            Conexao.Util.Registra_Ocor("Cancelamento de Nfe: " &
                                Trim(sNroNota) & " Usuário: " & ProPublicas.sUser & " SEM Baixa de Estoque", objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")), _
                                sCodLoja, sTipoOcor, sCodLoja, sCodLoja, Nothing)

                        End If

                        ' Prefixes the success text to any note already in sMsg. Example: a
                        ' cancellation without stock shows the success line, then vbCr, then "OBS:
                        ' Cancelamento sem Baixa de Estoque !".
                        sMsg = "Cancelamento Efetuado com Sucesso !" & If(sMsg <> String.Empty, vbCr, "") & sMsg

                        oRet = True

                    End If

                End If


                ' A single box reports whatever sMsg holds, including "not found", the 24-hour
                ' refusal and stock failures.
                If Not String.IsNullOrEmpty(sMsg) Then
                    MessageBox.Show(wtela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            Else 'Cancelamento de Nota

                ' Voiding path: IniciarInutilizacao gets the trimmed number and series and may
                ' fill oRowNota, whose presence is later passed to GravarNFeAdmExt.
                If IniciarInutilizacao(wtela, Trim(sNroNota), Trim(sNroSerie), "55", oRowNota) Then

                    If NFeExterno(oSql, oRowNFE) Then

                        xEnv = New ClassPublicas.strEnvio
                        xRet = New ClassPublicas.strResposta

                        xEnv.sCodInt = oRowNFE.Item("COD_NFE").ToString
                        xEnv.sDscInt = oRowNFE.Item("DSC_NFE").ToString
                        xEnv.sCNPJEmissor = drEmpresa.Item("NRO_CNPJ").ToString.ToUpper
                        xEnv.sCodTerminal = "999"
                        xEnv.sCodVendedorSistema = ProPublicas.sUser
                        xEnv.sSerie = Trim(sNroSerie)
                        xEnv.sModelo = "55"
                        xEnv.sNumeroInicial = Trim(sNroNota)
                        ' Start and end numbers are equal, so the range sent covers exactly one
                        ' note number.
                        xEnv.sNumeroFinal = Trim(sNroNota)
                        xEnv.sJustificativa = "Inutilizado pelo Usuario " & ProPublicas.sUser & " em Movimentacao Estoque"

                        xRet.Status = ""
                        xRet.Msg = ""

                        oRet = clsInvoicy.Executar_ADM(wtela, clsInvoicy.enum_ADM.Inutilizacao.ToDescriptionFromEnum,
                            3, xEnv, xRet)

                        ' The local record is written only after the service succeeds. Resetting
                        ' oRet makes the return value reflect GravarNFeAdmExt alone.
                        If oRet Then

                            oRet = False

                            oRet = GravarNFeAdmExt(wtela,
                                                Not oRowNota Is Nothing,
                                                sCodLoja,
                                                xEnv.sSerie,
                                                xEnv.sModelo,
                                                xEnv.sNumeroInicial,
                                                "I",
                                                oConexao,
                                                sTipoConexao)
                        End If

                    Else

                        oNota.sUsuario = ProPublicas.sUser
                        oNota.sCodOperacao = sCodOper
                        oNota.sIdePedido = String.Empty
                        oNota.sNroSerie = Trim(sNroSerie)
                        oNota.sNroNota = Trim(sNroNota)
                        oNota.sNrNfe = String.Empty
                        oNota.sData = String.Empty
                        oNota.sOperacao = String.Empty
                        oNota.sChave = String.Empty

                        ' Only this local branch shows a success box. In the external branch,
                        ' success is only reported through the return value.
                        If GravaNotaFiscal(wtela, New NotaCliente, New NotaCliente, Nothing,
                                        oNota, oTransp, sTipoConexao, , , , , "7") Then

                            MessageBox.Show(wtela, "Cancelamento Efetuada com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            oRet = True
                        End If

                    End If

                End If

            End If

        Catch ex As Exception

            Throw New Exception("Erro CancelaNfe" & vbCrLf & ex.Message)

        Finally

            ' Runs on every exit, including the early return and a rethrown exception, so no alert
            ' form stays open.
            FechaShowAndNull(_oMsg)

        End Try

        Return oRet

    End Function

    ''' <summary>
    ''' Opens the selection dialog seeded with the given sale number. Returns True only when the
    ''' user confirms with OK and both the number and the date/time are non-empty. Any exception is
    ''' shown to the user, both values are cleared, and False is returned.
    ''' </summary>
    ''' <summary>
    ''' The day's sales with an NF-e (or only sale sNroVenda) for the cancellation choice, newest
    ''' first: dta_hra_venda, nro_nota, nro_venda, nome_fantasia, cod_consumidor, vlr_venda.
    ''' </summary>
    Public Shared Function GetVendasNFeCHK(oMsg As FrmShowAlert, sNroVenda As String) As DataTable
        Dim dt As New DataTable
        Dim oCmd As New Conexao.GenericCommand
        ' The query covers the current store and the company's billing date, narrowed to sNroVenda
        ' when given. A read failure returns Nothing instead of an empty table.
        oCmd.CommandText = ClassComando.SelectNotaEmitidasCHK(ProPublicas.sCodLoja, objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), sNroVenda)
        If Not ExecuteSQLRead(dt, oCmd, "TB_VENDAS", _enumTipoConexao) Then Return Nothing
        Return dt
    End Function

    Public Shared Function CancelarVendaSelecao(oTela As IWin32Window, ByRef sNroVenda As String,
                               ByRef sDtaHraVenda As String) As Boolean

        Dim bRetorno As Boolean = False

        Try
            Using formSelecao As New FormCHKCancelar With {
                    .sNroVenda = sNroVenda
                    }

                If formSelecao.ShowDialog(oTela) = DialogResult.OK Then
                    bRetorno = (formSelecao.sNroVenda <> "" AndAlso formSelecao.sDtaHraVenda <> "")
                End If

                ' Both ByRef values are overwritten after every dialog close, even on Cancel, with
                ' Nothing turned into "" and then trimmed.
                sNroVenda = If(formSelecao.sNroVenda, "").Trim
                sDtaHraVenda = If(formSelecao.sDtaHraVenda, "").Trim
            End Using

        Catch ex As Exception
            bRetorno = False

            sNroVenda = ""
            sDtaHraVenda = ""
            MessageBox.Show(oTela, "CancelarVendaSelecao: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Return bRetorno

    End Function

End Class
