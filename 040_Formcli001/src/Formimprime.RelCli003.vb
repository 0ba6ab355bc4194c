' Produces two customer reports and formats amounts. RelCli003 loads product sales and keeps those
' whose expiry (sale date plus DIA_DURACAO days) falls in a window around the company billing
' date. It writes them to a per-user fixed-width text file, which SReport.EnvImp then sends on.
' Compras_Loja asks for a date range and loads one row per customer and store. It fills each row's
' VENDAS through Vendas, which sums Valor_Loja, and TITULOS through Verifica_Titulo, then shows
' the table in FormRelatorio. The helpers share the form's oComando and overwrite its CommandText,
' so a caller must finish its own read before calling them.
Imports TorneRia
Imports Auxiliares
Imports Almevik
Imports Conexao
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports System.IO

Partial Public Class Formimprime
    Inherits System.Windows.Forms.Form

    Enum Rel
        ATIVO
        BOLETO
        CONTAS_VENCIDAS
        CONTAS_TOTALIZADAS
        CURVAS_VALORE_QUANTIDADE
        DIAS_SEM_COMPRAS
        ENCOMENDA
        FICHA_FINANCEIRA
        INATIVO
        PRODUTO_POR_CLIENTE
        QUITAÇÃO_DIÁRIA
        TÍTULO_SEM_ABERTOS
        VENDAS_POR_LOJA
    End Enum

    ''' <summary>
    ''' Groups the decimal amounts of one financial entry, such as purchase, discounts, surcharges,
    ''' charges, payment, balance and totals, with percentage variants for discount and surcharge.
    ''' </summary>
    Public Structure vlrStruct
        Public dAcresc As Decimal
        Public dAcrescPc As Decimal
        Public dCompra As Decimal
        Public dDesc As Decimal
        Public dDescPc As Decimal
        Public dEncargo As Decimal
        Public dPagamento As Decimal
        Public dSaldo As Decimal
        Public dTotal As Decimal
        Public dTitulo As Decimal
    End Structure

#Region "Futuro"

    ''' <summary>
    ''' Lists products that expire soon or expired recently. The window runs from billing date minus
    ''' "Dias Vencidos" to billing date plus "Dias Para Vencer". With both at 10 and billing date D,
    ''' a sale made 25 days before D with a 30-day duration expires on D+5 and is listed.
    ''' </summary>
    Public Sub RelCli003()
        Dim sCodLoja As String = New String(String.Empty)
        Dim sCodCliente As String = New String(String.Empty)
        Dim sRel As String = New String(String.Empty)
        Dim sTelefone As String = New String(String.Empty)
        Dim sDia_Ant As String = New String(String.Empty)
        Dim sDia_Posto As String = New String(String.Empty)
        Dim dtVenda As Date
        Dim dtDataAnt As Date
        Dim dtDataFut As Date
        Dim dtData As Date
        Dim dtProduto As New DataTable
        Dim oFileStream As FileStream = Nothing
        Dim bLinha As Boolean = False
        Try
            bgrava = False
            ' Both window sizes start at "10" before being handed to ProPublicas.Configuracao for
            ' the "Duracao" settings, and are read through Val afterwards.
            sDia_Ant = 10
            sDia_Posto = 10
            dtVenda = drEmpresa("DTA_FATURAMENTO")
            dtProduto = New DataTable
            oShowAlert = New FrmShowAlert

            oComando.CommandText = ComandoTxt.RelCli003
            oComando.Connection = Conexao.GenericCommand.GenericConnection
            oComando.Parameters.Clear()

            ProPublicas.Configuracao(Me, "Duracao", "Dias Para Vencer", sDia_Posto, ProPublicas.ConfiguracaoEnum.INT, String.Empty,
                           ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Origem, "RW")

            ProPublicas.Configuracao(Me, "Duracao", "Dias Vencidos", sDia_Ant, ProPublicas.ConfiguracaoEnum.INT, String.Empty,
                           ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Origem, "RW")

            dtData = dtVenda.AddDays(Val(sDia_Posto))
            dtDataAnt = dtVenda.AddDays(-1 * Val(sDia_Ant))
            ' The file and its header are created only when the first row matches. If no row
            ' matches, no file is written.
            If oAdo.GenericReadSql(dtProduto, oComando, "Produtos") Then
                oShowAlert.Show()
                oShowAlert.lblMSG.Text = "Gerando..."
                sPath = CurDir() & "\CLI003" & FormCli001.sUser & ".TXT"
                ' Any file left by an earlier run for this user is deleted first. sPath is then
                ' cleared so that Finally sees an empty path unless a matching row recreates it.
                If IO.File.Exists(sPath) = True Then IO.File.Delete(sPath)
                sPath = String.Empty
                For iCount As Integer = 0 To dtProduto.Rows.Count - 1

                    dtDataFut = CDate(dtProduto.Rows(iCount)("dta_hra_venda"))
                    dtDataFut = dtDataFut.AddDays(CDbl(dtProduto.Rows(iCount)("DIA_DURACAO")))
                    'Se Venda estiver entre  Vencimento
                    If dtDataFut >= dtDataAnt AndAlso dtDataFut <= dtData Then
                        If Not bgrava Then
                            sPath = CurDir() & "\CLI003" & FormCli001.sUser & ".TXT"
                            sImp = "CLI001"

                            oSfile.CriarArquivo(sPath, oFileStream, 5000)

                            sRel = "CAB=SISTEMA WELSAREL"
                            oSfile.AddText(oFileStream, sRel & vbCrLf)
                            sRel = "CAB=RELATÓRIO PRODUTOS A VENCER               >CLI003<                DATA DA GERAÇÃO " & oData.DToCT(Date.Now)
                            oSfile.AddText(oFileStream, sRel & vbCrLf)
                            sRel = String.Empty
                            sRel = "CAB=______________________________________________________________________________________________________"
                            oSfile.AddText(oFileStream, sRel & vbCrLf)
                            sRel = String.Empty
                            sRel = "CAB=LOJA CODIGO   PRODUTO                   DATA VENDA DUR. VEND  DATA VENCI. DEPENDENTE         TELEFONE "
                            oSfile.AddText(oFileStream, sRel & vbCrLf)

                            bgrava = True
                        End If

                        ' The percentage is the row index over the row count, so row 50 of 200
                        ' shows 25%.
                        oShowAlert.lblMSG.Text = "Gerando...." & Val(((iCount * 100) / dtProduto.Rows.Count).ToString()) & "%"
                        oShowAlert.Refresh()
                        ' Rows with no customer type, and rows of type Fisica, are left out of the
                        ' report entirely.
                        If dtProduto.Rows(iCount)("COD_TIPO_CLIENTE") IsNot DBNull.Value Then
                            If dtProduto.Rows(iCount)("COD_TIPO_CLIENTE") <> tipoClienteEnum.Fisica Then
                                ' A blank line and a customer heading are written whenever
                                ' cod_cliente differs from the previous printed row. Grouping
                                ' therefore depends on the query returning rows ordered by
                                ' customer.
                                If sCodCliente <> dtProduto.Rows(iCount)("cod_cliente") Then
                                    sRel = " "
                                    oSfile.AddText(oFileStream, sRel & vbCrLf)
                                    sCodCliente = dtProduto.Rows(iCount)("cod_cliente")
                                    sRel = "cliente -------> " & objSTR.PadR(sCodCliente, 7, " ") & " " & dtProduto.Rows(iCount)("nome_fantasia")
                                    oSfile.AddText(oFileStream, sRel & vbCrLf)
                                End If
                                ' For types other than Pessoal, the phone column shows NRO_DEP and
                                ' the name column shows NOME_CONSUMIDOR.
                                If dtProduto.Rows(iCount)("COD_TIPO_CLIENTE") <> tipoClienteEnum.Pessoal Then
                                    If dtProduto.Rows(iCount)("NRO_DEP").ToString <> "" Then
                                        sTelefone = dtProduto.Rows(iCount)("NRO_DEP").ToString
                                    Else
                                        sTelefone = ""
                                    End If
                                    sRel = objSTR.PadR(dtProduto.Rows(iCount)("COD_LOJA").ToString, 5, " ") & objSTR.PadL(dtProduto.Rows(iCount)("COD_PRODUTO").ToString, 8, " ") & " " & objSTR.PadR(dtProduto.Rows(iCount)("DSC_PRODUTO").ToString, 25, " ") & " " & objSTR.PadR(oData.DToC(CDate(dtProduto.Rows(iCount)("DTA_HRA_VENDA"))), 10, " ") & " " & objSTR.PadL(dtProduto.Rows(iCount)("DIA_DURACAO").ToString, 4, " ") & " " & objSTR.PadL(dtProduto.Rows(iCount)("COD_VENDEDOR").ToString, 5, " ") & " " & objSTR.PadR(oData.DToC(dtDataFut), 10, " ") & " " & objSTR.PadR(dtProduto.Rows(iCount)("NOME_CONSUMIDOR").ToString, 15, " ") & "  " & objSTR.PadL(sTelefone, 12, " ")

                                ElseIf dtProduto.Rows(iCount)("COD_TIPO_CLIENTE") = tipoClienteEnum.Pessoal Then
                                    ' For Pessoal, the phone is built from the area code and
                                    ' number, so DDD "11" and number "5551234" give "(11)5551234".
                                    ' With no DDD only the number is shown, and with no number the
                                    ' column is blank.
                                    If dtProduto.Rows(iCount)("NRO_FONE").ToString <> "" AndAlso dtProduto.Rows(iCount)("NRO_DDD").ToString <> "" Then
                                        sTelefone = "(" & objSTR.PadC(dtProduto.Rows(iCount)("NRO_DDD").ToString, 2, " ") & ")" & dtProduto.Rows(iCount)("NRO_FONE").ToString
                                    ElseIf dtProduto.Rows(iCount)("NRO_FONE").ToString <> "" AndAlso dtProduto.Rows(iCount)("NRO_DDD").ToString = "" Then
                                        sTelefone = dtProduto.Rows(iCount)("NRO_FONE").ToString
                                    Else
                                        sTelefone = ""
                                    End If
                                    ' Identical to the line above except that the name column uses
                                    ' NOME_FANTASIA.
                                    sRel = objSTR.PadR(dtProduto.Rows(iCount)("COD_LOJA").ToString, 5, " ") & objSTR.PadL(dtProduto.Rows(iCount)("COD_PRODUTO").ToString, 8, " ") & " " & objSTR.PadR(dtProduto.Rows(iCount)("DSC_PRODUTO").ToString, 25, " ") & " " & objSTR.PadR(oData.DToC(CDate(dtProduto.Rows(iCount)("DTA_HRA_VENDA"))), 10, " ") & " " & objSTR.PadL(dtProduto.Rows(iCount)("DIA_DURACAO").ToString, 4, " ") & " " & objSTR.PadL(dtProduto.Rows(iCount)("COD_VENDEDOR").ToString, 5, " ") & " " & objSTR.PadR(oData.DToC(dtDataFut), 10, " ") & " " & objSTR.PadR(dtProduto.Rows(iCount)("NOME_FANTASIA").ToString, 15, " ") & "  " & objSTR.PadL(sTelefone, 12, " ")
                                End If
                                oSfile.AddText(oFileStream, sRel & vbCrLf)
                                ' Marks that at least one detail line was written. Finally uses
                                ' this to choose between sending the file and showing the no-data
                                ' message.
                                bLinha = True
                            End If
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            bLinha = False
            ' The message is prefixed with the method name. Finally still runs first, closes the
            ' file and shows the no-data message because bLinha was cleared.
            Throw New Exception("RelCli003" & vbCrLf & ex.Message)
        Finally
            ' The stream is closed before the file is handed to SReport.EnvImp, so everything
            ' written is flushed to disk first.
            If oFileStream IsNot Nothing Then
                oFileStream.Close()
                oFileStream.Dispose()
            End If

            If oShowAlert.Visible Then oShowAlert.Close()
            If bLinha AndAlso sPath <> String.Empty = True Then
                SReport.EnvImp("Relatório Gerado Com Sucesso !", sImp, sPath, Me)
            Else
                MessageBox.Show("Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
    End Sub
#End Region

#Region "Compras Por Loja"

    ''' <summary>
    ''' Builds the per-store purchase report for a sale-date range chosen in _frmDat. If that dialog
    ''' reports bF9, the method leaves without querying.
    ''' </summary>
    Private Sub Compras_Loja()
        Dim Alerta As New FrmShowAlert
        Dim oRel As New FormRelatorio
        Dim dtData As New DataTable
        Try
            _frmDat.faturamentoLabel.Text = "Data De Venda"
            _frmDat.ShowDialog()
            Alerta.lblMSG.Text = "Gerando Relatório..."
            Alerta.Show(Me)
            Alerta.Refresh()

            Alerta.lblMSG.Refresh()
            If _frmDat.bF9 Then Exit Try
            ' The start and end dates get 00:00:00 and 23:59:59, so both whole end days fall
            ' inside the range.
            datafinal = oData.CToS(_frmDat.sDtFinal) & " 23:59:59"
            datainicio = oData.CToS(_frmDat.sDtInicio) & " 00:00:00"

            oComando.CommandText = ClassComando.Vendas_Loja(datainicio, datafinal)

            ' An empty result and a failed read both lead to the same no-data message.
            If oAdo.GenericReadSql(dtData, oComando, "Venda") AndAlso dtData.Rows.Count > 0 Then
                For Contador As Integer = 0 To dtData.Rows.Count - 1
                    Alerta.lblMSG.Text = "Cliente " & (Contador + 1) & " " & "de " & dtData.Rows.Count.ToString
                    Alerta.lblMSG.Refresh()
                    Alerta.Refresh()

                    ' Each row's VENDAS and TITULOS columns are written in place before the table
                    ' is handed to the report form. Both helpers replace oComando.CommandText,
                    ' which is safe only because the outer read has already finished.
                    With dtData.Rows(Contador)

                        'Vendas
                        .Item("VENDAS") = Vendas(.Item("COD_CLIENTE"), .Item("COD_LOJA"), datainicio, datafinal)
                        .Item("TITULOS") = Verifica_Titulo(.Item("COD_CLIENTE"), .Item("DTA_VENCIMENTO"), .Item("JUROS_DIA"), .Item("DIAS_CARENCIA"), .Item("COD_LOJA"))

                    End With
                Next Contador


                oRel._iRelat = 0
                oRel._sDtInicial = datainicio
                oRel._sDtFinal = datafinal
                ' The generation stamp combines the company billing date with the current clock
                ' time.
                oRel._sDtGeracao = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & " " & oData.DToHS(Date.Now)
                oRel._dtRelat = dtData

                ' The alert is closed before the modal report opens. The call in Finally covers
                ' the cancel, empty and error paths.
                FechaShow(Alerta)

                oRel.ShowDialog(Me)
            Else
                MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Compras Loja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            FechaShow(Alerta)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a two-line customer header. The first line holds the code padded to 7, the name
    ''' padded to 40, the DDD right-aligned to 3 in brackets, the number right-aligned to 8, and the
    ''' type. The second line reads "VENDAS ABERTAS:". Any error returns an empty string.
    ''' </summary>
    Private Function Linha_Cliente(sCodCli As String, sDscCli As String, sDDD As String, sNroFone As String, sTipoCli As String) As String
        Dim sAux As String
        Try

            sAux = objSTR.PadR(Trim(sCodCli), 7, " ") & Space(1) & objSTR.PadR(Trim(sDscCli), 40, " ") & Space(1) & "(" & objSTR.PadL(Trim(sDDD), 3, " ") & ")" & objSTR.PadL(sNroFone, 8, " ") & Space(1) & sTipoCli & vbCrLf
            sAux = sAux & "VENDAS ABERTAS:" & vbCrLf

            Return sAux
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Computes the late amount of one sale as of the billing date through oJuros.AtrasoVenda. The
    ''' due date is used when present and the sale date when it is null. Any error returns 0, so a
    ''' failing sale adds nothing to the Vendas sum.
    ''' </summary>
    Private Function Valor_Loja(oDtVenc As Object, dJuros As Decimal, dCarencia As Decimal, dPago As Decimal, dtVenda As DateTime) As Decimal
        Try
            If oDtVenc Is DBNull.Value Then
                Return oJuros.AtrasoVenda(oData.DToS(drEmpresa("DTA_FATURAMENTO")), dJuros, dCarencia, dPago, dtVenda)
            Else
                Return oJuros.AtrasoVenda(oData.DToS(drEmpresa("DTA_FATURAMENTO")), dJuros, dCarencia, dPago, oData.DToS(oDtVenc))
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sums Valor_Loja over every sale of the customer at the store within the range. It returns 0
    ''' when the read fails or finds no rows.
    ''' </summary>
    Private Function Vendas(sCodCli As String, sCodLoja As String, sDtInicial As String, sDtFinal As String) As Decimal
        Dim dtTab As New DataTable
        Try
            Vendas = 0
            oComando.CommandText = ClassComando.Vendas(sCodLoja, sCodCli, sDtInicial, sDtFinal)
            If oAdo.GenericReadSql(dtTab, oComando, "Vendas") Then
                If dtTab.Rows.Count > 0 Then
                    For Contador As Integer = 0 To dtTab.Rows.Count - 1
                        With dtTab.Rows(Contador)

                            Vendas = Vendas + Valor_Loja(.Item("DTA_VENCIMENTO"), .Item("JUROS_DIA"), .Item("DIAS_CARENCIA"), .Item("VLR_PAGO"), .Item("DTA_HRA_VENDA"))

                        End With
                    Next Contador
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Vendas - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns a "SALDO" line with the amount right-aligned to 10, using the company's configured
    ''' number of decimal places and followed by a blank line. The same amount is also returned
    ''' through dAux.
    ''' </summary>
    Private Function Verifica_Saldo(sCodigoCli As String, sDtVenc As Object, dJuros As Decimal, dCarencia As Decimal, ByRef dAux As Decimal) As String
        Dim dAUxiliar As Decimal = 0
        Try
            Verifica_Saldo = "SALDO           --> "
            ' A null due date asks oJuros.SaldoTotal for the whole balance. Otherwise the titles
            ' up to that due date are totalled.
            If sDtVenc Is DBNull.Value Then
                dAUxiliar = oJuros.SaldoTotal(sCodigoCli, String.Empty, oData.DToC(drEmpresa("DTA_FATURAMENTO")), dJuros, dCarencia)
            Else
                dAUxiliar = oJuros.TituloTotal(sCodigoCli, oData.DToC(sDtVenc), oData.DToC(drEmpresa("DTA_FATURAMENTO")), dJuros, dCarencia, True)
            End If
            dAux = dAUxiliar
            Verifica_Saldo = Verifica_Saldo & objSTR.PadL(objAUX.FormatDec(dAUxiliar, drEmpresa("IDE_CASAS_VALOR"), True), 10) & vbCrLf & vbCrLf
        Catch ex As Exception
            ' On failure the caller gets an empty line and a zero amount instead of an exception.
            Verifica_Saldo = String.Empty
            dAux = 0
        End Try
    End Function

    ''' <summary>
    ''' Totals the customer's titles at one store as of the billing date. An empty string is passed
    ''' when the due date is null, and the formatted due date otherwise.
    ''' </summary>
    Private Function Verifica_Titulo(sCodigoCli As String, sDtVenc As Object, dJuros As Decimal, dCarencia As Decimal, sCodLoja As String) As Decimal
        Try
            Verifica_Titulo = 0
            If sDtVenc Is DBNull.Value Then
                Verifica_Titulo = oJuros.TituloTotal(sCodigoCli, String.Empty, oData.DToC(drEmpresa("DTA_FATURAMENTO")), dJuros, dCarencia, sCodLoja, False)
            Else
                Verifica_Titulo = oJuros.TituloTotal(sCodigoCli, oData.DToC(sDtVenc), oData.DToC(drEmpresa("DTA_FATURAMENTO")), dJuros, dCarencia, sCodLoja, False)
            End If
        Catch ex As Exception
            Throw New Exception("Verifica_Titulo " & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Reformats digits as a Brazilian-style amount right-aligned to 11 characters, after removing
    ''' existing dots and commas. For example, "1.234,56" becomes "123456", which is split into
    ''' "1.234,56".
    ''' </summary>
    Public Function AjeitaValor(sValor As String) As String
        Try
            sValor = sValor.Replace(".", "").Replace(",", "")

            ' Strings shorter than 3 are padded with zeros on the right, so "7" becomes "700" and
            ' then "7,00".
            Do While sValor.ToString.Length < 3
                sValor += "0"
            Loop

            ' Up to 5 digits get only the decimal comma, so "12345" gives "123,45". Six to nine
            ' digits also get a thousands dot. More than nine digits are left without separators.
            If sValor.Length <= 5 Then
                sValor = sValor.Substring(0, sValor.Length - 2) & "," & sValor.Substring(sValor.Length - 2, 2)
            ElseIf sValor.Length > 5 And sValor.Length <= 9 Then
                sValor = sValor.Substring(0, sValor.Length - 5) & "." & sValor.Substring(sValor.Length - 5, 3) & "," & sValor.Substring(sValor.Length - 2, 2)
            End If
            sValor = objSTR.PadL(sValor, 11, " ")
            Return sValor
        Catch ex As Exception
            ' The fallback "0,00" is returned without the 11-character padding.
            Return "0,00"
        End Try
    End Function

End Class
