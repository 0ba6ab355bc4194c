' Gathers shared ProPublicas helpers: ranking products into ABC classes by sales value, reading
' EAN-13 codes that start with 2 into product, quantity and value, checking an EAN/UPC check
' digit, comparing two database entries in Dados.cfg, reading a contract flag from a remote
' server, and running periodic reindexing. The ABC routine reports its results through
' AdicionaProd into dtResult and appends update SQL to a StringBuilder for the caller to run.
' VerificaBloqueio queries only when VerBancos reports both configured entries equal.
' VerificaIndexacao claims an execution slot with ControlarExecucaoAutorizado and releases it in
' its Finally block, so the slot is freed even when reindexing fails.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Conexao.Util

Partial Public Class ProPublicas


  
#Region "Calculo ABC"

    ''' <summary>
    ''' Gives each drProd row a class from drVlr (PER_ABC threshold, FLG_ABC letter) by its share of
    ''' dTotal. The early exit on zero assumes drProd is ordered by VLR_VENDIDO descending. The
    ''' running sum restarts for each new class, so a share counts within one class. Example: dTotal
    ''' 1000, first class 80, sales 500, 250, 100, 100, 50. Shares are 50 and 75. The third row
    ''' reaches 85 and is clamped to 80, so it stays in the class. The fourth row equals the
    ''' previous value, so it stays too. The fifth row moves to the next class with share 5.
    ''' </summary>
    Private Shared Sub Valor(ByRef dtResult As DataTable, ByRef sbLinha As System.Text.StringBuilder, ByVal drProd As DataRow(), ByVal drVlr As DataRow(), ByVal dTotal As Decimal, ByVal sQtd As String, ByVal sVlr As String, ByVal sCodLinha As String)
        Dim dVlrClasAtual As Decimal
        Dim dAcumulado As Decimal
        Dim cVlrClasAtual As String = String.Empty
        Dim iPosicaoAtual As Integer
        Dim dPercentualAnterior As Decimal
        Dim dVlrVendidoAtual As Decimal
        Dim dPercentualAtual As Decimal

        Try
            dAcumulado = 0
            iPosicaoAtual = 0
            dVlrVendidoAtual = 0
            dPercentualAnterior = 0
            dPercentualAtual = 0

            For iProdutos = 0 To drProd.Length - 1

                'Caso Chegue em um produto com Valor Zerado Para se Poder Zerar todos os outros abaixo
                If drProd(iProdutos)("VLR_VENDIDO") = 0 Then Exit For

                dVlrClasAtual = drVlr(iPosicaoAtual)("PER_ABC")
                cVlrClasAtual = drVlr(iPosicaoAtual)("FLG_ABC")

                dAcumulado += drProd(iProdutos)("VLR_VENDIDO")
                dPercentualAnterior = dPercentualAtual
                ' A zero dTotal with a nonzero sale raises a division error here, which is
                ' rewrapped below.
                dPercentualAtual = ((100 * dAcumulado) / dTotal)

                'Primeiro Item acima do Percentual da Classe
                If dPercentualAtual > dVlrClasAtual AndAlso dPercentualAnterior < dVlrClasAtual Then
                    dPercentualAtual = dVlrClasAtual
                End If

                ' Reached when the sum equals dTotal exactly or a clamp lands on a PER_ABC of 100.
                ' The row gets the class and position in both slots, the line update is queued,
                ' and the walk ends.
                If dPercentualAtual = 100 Then
                    AdicionaProd(dtResult, drProd(iProdutos)("COD_PRODUTO"), sCodLoja, cVlrClasAtual, iProdutos + 1, cVlrClasAtual, iProdutos + 1, sCodLinha)
                    sbLinha.AppendLine(StringConexao.UpdateCurvaLinha(sQtd, "999999", sVlr, "999999", sCodLinha, sCodLoja))
                    Exit For
                ElseIf dPercentualAtual <= dVlrClasAtual OrElse dVlrVendidoAtual = drProd(iProdutos)("VLR_VENDIDO") Then
                    dVlrVendidoAtual = drProd(iProdutos)("VLR_VENDIDO")
                    AdicionaProd(dtResult, drProd(iProdutos)("COD_PRODUTO"), sCodLoja, String.Empty, String.Empty, cVlrClasAtual, iProdutos + 1, sCodLinha)
                Else
                    ' When no class is left, the last drVlr row is kept, so every later product
                    ' gets the final class.
                    If iPosicaoAtual < (drVlr.Length - 1) Then
                        iPosicaoAtual += 1
                    Else
                        iPosicaoAtual = iPosicaoAtual
                    End If
                    dAcumulado = 0
                    dVlrClasAtual = drVlr(iPosicaoAtual)("PER_ABC")
                    cVlrClasAtual = drVlr(iPosicaoAtual)("FLG_ABC")

                    dAcumulado += drProd(iProdutos)("VLR_VENDIDO")
                    dPercentualAtual = ((100 * dAcumulado) / dTotal)
                    dVlrVendidoAtual = drProd(iProdutos)("VLR_VENDIDO")
                    AdicionaProd(dtResult, drProd(iProdutos)("COD_PRODUTO"), sCodLoja, String.Empty, String.Empty, cVlrClasAtual, iProdutos + 1, sCodLinha)
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Valor" & vbNewLine & ex.Message)
        End Try

    End Sub

#End Region

#Region "BarraProduto"

    ''' <summary>
    ''' Replaces whatever dtEtq held with a new empty label table of eleven untyped, and so String,
    ''' columns; it returns True unless building the table throws.
    ''' </summary>
    Public Shared Function TableEtiqueta(ByRef dtEtq As DataTable) As Boolean
        Try
            TableEtiqueta = False

            dtEtq = New DataTable
            With dtEtq
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("DSC_TECNICO")
                .Columns.Add("VALOR_VENDA")
                .Columns.Add("FANTASIA_EMPRESA")
                .Columns.Add("DSC_GRUPO_PRODUTO")
                .Columns.Add("QTD")
                .Columns.Add("QTD_DURACAO")
                .Columns.Add("QTA_INFO")
                .Columns.Add("DSC_UNIDADE_MEDIDA")
                .Columns.Add("DSC_OBSERVACAO")
            End With

            TableEtiqueta = True

        Catch ex As Exception
            Throw New Exception("Erro DesenhaEtiqueta" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Decodes a 13-or-more-character code starting with 2 when the "TIPO DE BARRA" setting is
    ''' non-empty. Characters 2 to 7 are the product code and characters 8 to 12 are weight or
    ''' price. Example "2001234012505": product "001234", field 1250. Under "P" with a product of
    ''' type P, the quantity is 1.250 and the value is 1.25 times VALOR_VENDA. Under "V" the value
    ''' is 12.50 and the quantity comes from Arredondar.
    ''' </summary>
    Public Shared Function VerificaBarra(ByVal sEan As String, ByRef strBarra As Barra, Optional ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.Local) As Boolean
        Dim sPrefixo As String = String.Empty
        Dim sConteudo As String = String.Empty
        Dim cmCommand As New GenericCommand
        Dim sqlSql As New GenericSql
        Dim dtBarra As New DataTable
        Try
            VerificaBarra = False
            strBarra = Nothing

            Configuracao(Nothing, "CODIGO DE BARRA", "TIPO DE BARRA", sConteudo, ConfiguracaoEnum.SeteShop, String.Empty, sCodLoja, tpConexao, "R")
            ' Any code shorter than 13 characters, an empty setting or a first character other
            ' than 2 leaves the result False.
            If sConteudo.Trim <> String.Empty AndAlso sEan.Length >= 13 Then
                'Prefixo da Configuração do Tipo de Etiqueta
                sPrefixo = sEan.Substring(0, 1)

                If objAUX.TestNumeroInt(sPrefixo) Then

                    If Convert.ToInt32(sPrefixo) = 2 Then
                        With cmCommand
                            .Connection = cmCommand.GenericConnection
                            strBarra.sCodProd = sEan.Substring(1, 6)
                            .CommandText = StringConexao.Produto_Estoque()
                            .Parameters.Clear()
                            .Parameters.AddWithValue("@CODPRODUTO", strBarra.sCodProd)
                            .Parameters.AddWithValue("CODLOJA", sCodLoja)
                        End With

                        If sqlSql.GenericReadSql(dtBarra, cmCommand, "Produto") Then
                            If dtBarra.Rows.Count > 0 Then
                                strBarra.dVenda = dtBarra.Rows(0).Item("VALOR_VENDA")
                                'P - Peso, V - Valor
                                If UCase(sConteudo) = "P" Then
                                    strBarra.dQtd = CDec(sEan.Substring(7, 5))
                                    ' Only products of type P have the field divided by 1000;
                                    ' others take the five digits as a whole quantity.
                                    If dtBarra.Rows(0).Item("COD_TIPO_PRODUTO") = "P" Then
                                        strBarra.dQtd = CDec(objAUX.FormatDec(strBarra.dQtd / 1000, iCasasQtd))
                                    End If
                                    strBarra.dValor = strBarra.dQtd * strBarra.dVenda
                                ElseIf UCase(sConteudo) = "V" Then
                                    strBarra.dValor = CDec(sEan.Substring(7, 5))
                                    strBarra.dValor = strBarra.dValor / 100
                                    strBarra.dQtd = Arredondar("Q", strBarra.dValor, strBarra.dVenda, iCasasQtd, "S")
                                Else
                                    ' A setting other than P or V returns False, after the sale
                                    ' price has already been set.
                                    Exit Function
                                End If
                                VerificaBarra = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaBarra" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Checks the last digit of an 8 to 13 digit code; other lengths leave the result False.
    ''' Weights alternate 3 and 1 from the right of the body. Example "4006381333931": the weight-3
    ''' digits sum to 23, giving 69, the others sum to 20, total 89, and 10 - 9 = 1 matches the
    ''' final 1.
    ''' </summary>
    Public Shared Function ValidaBarra(ByVal sBarra As String) As Boolean
        Dim sBarNum As String = String.Empty
        Dim sSoma, sSomaPar, iSomaTotal, iResto, iDigitoX As Integer
        Try
            sSoma = 0
            sSomaPar = 0
            iSomaTotal = 0
            iResto = 0
            iDigitoX = 0
            ValidaBarra = False
            If Trim(sBarra).Length >= 8 AndAlso Trim(sBarra).Length <= 13 Then
                sBarNum = Trim(sBarra).Substring(0, Trim(sBarra).Length - 1)
                iDigitoX = Trim(sBarra).Substring(Trim(sBarra).Length - 1, 1)
                For iLenCode = 0 To sBarNum.Length - 1 Step 1
                    ' The distance from the right end of the body, not the index, picks the
                    ' weight, so codes of any length in the range share one rule.
                    If (sBarNum.Length - 1 - iLenCode) Mod 2 = 1 Then
                        sSomaPar += Val(sBarNum.Substring(iLenCode, 1))
                    Else
                        sSoma += Val(sBarNum.Substring(iLenCode, 1))
                    End If
                Next
                sSoma = sSoma * 3
                iSomaTotal = sSomaPar + sSoma
                iResto = 10 - (Val(iSomaTotal.ToString.Substring(iSomaTotal.ToString.Length - 1, 1)))
                If iResto = 10 Then iResto = 0
                Return iResto = iDigitoX
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function


#End Region

#Region " Funções Adicionais "

    ''' <summary>
    ''' True only when all four values (IP and Banco under IXROVEL and Online in Dados.cfg of the
    ''' current directory) are non-empty. After passing through objAUX.Cript with "X", both IPs and
    ''' both database names must match, ignoring case.
    ''' </summary>
    Public Shared Function VerBancos() As Boolean
        Dim sCaminho As String = String.Empty
        Dim srIXROVEL As Conexao.Util.Server : srIXROVEL = Nothing
        Dim srONLINE As Conexao.Util.Server : srONLINE = Nothing

        Try
            VerBancos = False
            sCaminho = CurDir()
            objAUX.AjeitaPath(sCaminho)
            sCaminho += "Dados.cfg"

            srIXROVEL.sIP = String.Empty : srIXROVEL.sBD = String.Empty
            objINI.VarIni("IXROVEL", "IP", srIXROVEL.sIP, sCaminho)
            objINI.VarIni("IXROVEL", "Banco", srIXROVEL.sBD, sCaminho)


            srONLINE.sIP = String.Empty : srONLINE.sBD = String.Empty
            objINI.VarIni("Online", "IP", srONLINE.sIP, sCaminho)
            objINI.VarIni("Online", "Banco", srONLINE.sBD, sCaminho)

            If Not srIXROVEL.sIP Is Nothing AndAlso srIXROVEL.sIP.Trim <> String.Empty AndAlso _
               Not srONLINE.sIP Is Nothing AndAlso srONLINE.sIP.Trim <> String.Empty AndAlso _
               Not srIXROVEL.sBD Is Nothing AndAlso srIXROVEL.sBD.Trim <> String.Empty AndAlso _
               Not srONLINE.sBD Is Nothing AndAlso srONLINE.sBD.Trim <> String.Empty Then

                srIXROVEL.sIP = objAUX.Cript(srIXROVEL.sIP, "X")
                srIXROVEL.sBD = objAUX.Cript(srIXROVEL.sBD, "X")
                srONLINE.sIP = objAUX.Cript(srONLINE.sIP, "X")
                srONLINE.sBD = objAUX.Cript(srONLINE.sBD, "X")

                VerBancos = (srIXROVEL.sIP.ToUpper = srONLINE.sIP.ToUpper) AndAlso (srIXROVEL.sBD.ToUpper = srONLINE.sBD.ToUpper)

            End If

        Catch ex As Exception
            Throw New Exception("VerBancos" & vbNewLine & ex.Message)
        End Try

    End Function

#End Region

#Region "Verifica Licença"


    ''' <summary>
    ''' Starts True; returns False at once without a store code or when VerBancos is False. An
    ''' unreachable server or a missing contract row also leaves True.
    ''' </summary>
    Public Shared Function VerificaBloqueio() As Boolean
        Dim sqlConn As New SqlConnection
        Dim sqlCmd As New SqlCommand
        Dim sTable As New DataTable
        Dim sIP, sAviso As String
        Try
            VerificaBloqueio = True
            If sCodLoja IsNot Nothing AndAlso sCodLoja <> String.Empty AndAlso VerBancos() Then 'Mesmos Bancos

                sIP = "203.0.113.10"

                ' The server address may be overridden from the CONTRATO section of ONLINE.INI
                ' before the reachability test.
                objINI.VarIni("CONTRATO", "IP", sIP, CurDir() + "\ONLINE.INI")

                If IsConnectedToInternet(sIP, True, sAviso) Then
                    sqlConn.ConnectionString = "DATA SOURCE = " & sIP & ";Initial Catalog = ralraro;User Id= <USUARIO>;Password=<SENHA>;"
                    sqlConn.Open()
                    If sqlConn.State <> ConnectionState.Closed Then
                        sqlCmd.Connection = sqlConn
                        sqlCmd.CommandText = " SELECT " & vbNewLine & _
                        " CONTRATO, " & vbNewLine & _
                        " DS_FANTA, " & vbNewLine & _
                        " RZ_SOCIAL, " & vbNewLine & _
                        " STATUS, " & vbNewLine & _
                        " CGC, " & vbNewLine & _
                        " INSCRI, " & vbNewLine & _
                        " ESTADO, " & vbNewLine & _
                        " MODELO, " & vbNewLine & _
                        " LIBERADO, " & vbNewLine & _
                        " PRI_VEZ " & vbNewLine & _
                        "From CADCLI " & vbNewLine & _
                        "Where " & vbNewLine & _
                        "CONTRATO = @CONTRATO"
                        ' The contract key is the store code left-padded with zeros to ten
                        ' characters, e.g. "123" becomes "0000000123".
                        sqlCmd.Parameters.AddWithValue("@CONTRATO", objSTR.PadL(sCodLoja, 10, "0"))
                        Dim adcP As New SqlDataAdapter(sqlCmd)
                        adcP.Fill(sTable)
                        If sTable.Rows.Count > 0 Then
                            ' The result is False when LIBERADO is "A" or PRI_VEZ is "0", and True
                            ' otherwise.
                            VerificaBloqueio = (sTable.Rows(0)("LIBERADO").ToString <> "A" AndAlso sTable.Rows(0)("PRI_VEZ").ToString <> "0")
                        End If
                    End If
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaBloqueio" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region

#Region "Indexacao"

    ''' <summary>
    ''' Offers a database reorganisation at most once per seven days of billing date, unless
    ''' online.ini marks it inactive. It needs a store code and drEmpresa, and it runs the index and
    ''' cleanup commands only after the user agrees and VerDadosInicial connects.
    ''' </summary>
    Public Shared Sub VerificaIndexacao(ByVal wTela As System.Windows.Forms.IWin32Window, Optional ByVal oTipo As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.Local)
        Dim Show As FrmShowAlert : Show = Nothing
        Dim cmCommand As New GenericCommand
        Dim sqlSql As New GenericSql
        Dim srServer As Server : srServer = Nothing
        Dim objLog As New LogSistema
        Dim sDataIndex As String = String.Empty
        Dim sStatus As String = String.Empty
        Dim sAtivo As String = String.Empty

        Dim dataIndex As Date : dataIndex = Nothing
        Dim bPergunta As Boolean
        Dim sms As New SMessages
        Dim xRes As System.Windows.Forms.DialogResult : xRes = Nothing
        Try
            ' Prefixing "" turns Nothing into an empty string so Trim cannot fail.
            sCodLoja = "" & sCodLoja
            sCodLoja = sCodLoja.Trim
            If sCodLoja = "" OrElse drEmpresa Is Nothing Then Exit Sub
            bPergunta = False

            objINI.VarIni("Indexacao", "Data", sDataIndex, CurDir() & "\online.ini")
            objINI.VarIni("Indexacao", "Ativo", sAtivo, CurDir() & "\online.ini")
            ' A missing Ativo key counts as active.
            If sAtivo = String.Empty Then sAtivo = "S"
            If sAtivo.ToUpper = "S" Then
                If sDataIndex <> String.Empty AndAlso objAUX.TestData(objDATA.SToC(sDataIndex)) Then
                    dataIndex = objDATA.SToD(sDataIndex)
                Else
                    dataIndex = Date.Now
                End If

                ' A missing stored date always asks; otherwise the gap is measured to the
                ' company's billing date. For example, last index on day 1 and billing on day 8
                ' gives 7, which asks.
                If sDataIndex = String.Empty OrElse DateDiff(DateInterval.Day, dataIndex, CDate(drEmpresa("DTA_FATURAMENTO"))) >= 7 Then
                    Try
                        sStatus = ControlarExecucaoAutorizado(ControlarExecucao.Reorganizacao, "Reorganizacao Periodica", 3, , oTipo)
                    Catch ex As Exception
                        ' A failed claim still leaves a non-empty status, so the prompt appears,
                        ' but the Finally block skips the release for "ERRO".
                        sStatus = "ERRO"
                    End Try
                End If

                sStatus = "" & sStatus
                sStatus = sStatus.Trim
                If sStatus <> "" Then
                    ' The third button is labelled "Nunca"; confirming it writes Ativo=N, which
                    ' turns off later checks.
                    xRes = sms.SvMsgBox("Atenção", "Banco de Dados Necessita de Organização Periódica para Manter a Performance !" & vbNewLine & "Gostaria de Fazer uma Re-Organização ?", MessageBoxIcon.Question, "Yes;No;Cancel;", "Sim;Não;Nunca;", wTela, 0, ContentAlignment.MiddleCenter)
                    bPergunta = False
                    Select Case xRes
                        Case System.Windows.Forms.DialogResult.Cancel
                            If MessageBox.Show(wTela, "Este Processo Nunca Mais Será Ativado Automaticamente, Confirma ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                                sAtivo = "N"
                                objINI.VarIni("Indexacao", "Ativo", sAtivo, CurDir() & "\online.ini", "W")
                            End If
                        Case System.Windows.Forms.DialogResult.Yes
                            bPergunta = True
                    End Select
                End If

                If bPergunta Then
                    Auxiliar.FechaShowAndNull(Show)
                    Show = New FrmShowAlert 'criar uma nova instância ao form
                    Show.lblMSG.Text = "Verificando Conexão" : Show.Show(wTela) : Show.lblMSG.Refresh() : Show.Refresh()
                    cmCommand = New GenericCommand
                    sqlSql = New GenericSql
                    srServer = Nothing

                    If VerDadosInicial(wTela, srServer, cmCommand.Connection, , , sCodLoja, , True, , oTipo) Then
                        Show.lblMSG.Text = "Indexando" : Show.lblMSG.Refresh() : Show.Refresh()

                        cmCommand.CommandText = StringConexao.Index(srServer.sBD)
                        sqlSql.GenericExecSqlNonQuery(cmCommand, True, False, False, True)

                        ' A failure of the per-table index is only logged, so log cleanup and the
                        ' date update still run.
                        Try
                            cmCommand.CommandText = StringConexao.IndexTabela
                            sqlSql.GenericExecSqlNonQuery(cmCommand, True, False, False, True)
                        Catch ex As Exception
                            objLog.LogSimples("Indexando (VI): " & ex.ToString)
                        End Try

                        Show.lblMSG.Text = "Limpando LogSql" : Show.lblMSG.Refresh() : Show.Refresh()
                        cmCommand.CommandText = StringConexao.Banco(srServer.sBD)
                        sqlSql.GenericExecSqlNonQuery(cmCommand)

                        sDataIndex = objDATA.DToS(CDate(drEmpresa("DTA_FATURAMENTO")))
                        objINI.VarIni("Indexacao", "Data", sDataIndex, CurDir() & "\online.ini", "W")
                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception("VerificaIndexacao" & vbNewLine & ex.Message)
        Finally
            If sStatus <> "" AndAlso sStatus <> "ERRO" Then ControlarExecucaoLiberado(ControlarExecucao.Reorganizacao, sStatus, oTipo)
            Auxiliar.FechaShowAndNull(Show)
        End Try
    End Sub

#End Region

End Class
