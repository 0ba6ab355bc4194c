' Builds the NF-e text fields for one note and runs the database and process steps around it.
' DadosNfe appends key=value lines prefixed "15" and pipe-delimited payment lines prefixed "14" to
' the caller's sArquivo. It gathers the additional-information text (MD-5, promotional messages,
' coupon reference, ST totals, payment summary) and writes it once as 15nfInfCompl. DeleteProd
' batches the order-product, order and note deletes into one command for ExecuteSQL, which retries
' on SQL error 1205 and otherwise asks the operator whether to try again. ExecuteSQL and
' ExecuteSQLRead share the class-wide _exResult as their last error, and both reconnect through
' ProPublicas.VerDadosInicial when the connection is not open. The process helpers run command
' lines through Shell and can poll the process list until a named program has ended.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Almevik
Imports Almevik.ProPublicas
Imports PAF

Partial Public Class Nota



    ''' <summary>
    ''' Appends the note's header, payment, additional-information, purpose, invoice and reference
    ''' lines to sArquivo, which is ByRef so the caller keeps the text built so far. Returns True
    ''' when all sections are written. Returns False without an exception when either
    ''' PreencheDadosIbge call fails. Any other error is rethrown with the "Erro DadosNfe" prefix.
    ''' </summary>
    Private Shared Function DadosNfe(ByVal wTela As System.Windows.Forms.IWin32Window, ByRef sArquivo As String,
                                     ByVal sNrNfe As String, ByVal sNrSerie As String, ByVal sCoo As String, ByVal sCodOperacao As String, ByVal sChave As String,
                                     ByVal lstNrRef As List(Of String), strLoja As NotaCliente, strCliente As NotaCliente,
                                     ByVal sMsgCompl As String,
                                     ByVal oConexao As Object,
                                     ByVal lstPagamento As List(Of FormaPagamentoNFe), Optional lstMsgPromocional As List(Of String) = Nothing, Optional lstFatura As List(Of Fatura) = Nothing,
                                     Optional ByVal bReferencia As Boolean = False, Optional ByVal sDadosAdicionais As String = "") As Boolean

        Dim oPafPVVUF As PDVVUF.clsPDVVUF = New PDVVUF.clsPDVVUF
        Dim i As Integer

        Dim sNroProduto As New String(CStr(String.Empty).ToCharArray)
        Dim sContador As New String(CStr(String.Empty).ToCharArray)
        Dim sLeiMD5 As String = New String(CStr(String.Empty).ToCharArray)
        Dim sFormaPagamentosEN As String = New String(CStr(String.Empty).ToCharArray)

        Dim bRetorno As Boolean = False
        Try

            sFormaPagamentosEN = ""

            'refatorando a nfe apartir de 01/05/25
            'msg de numero MD5
            If ClassFuncoes._oWelsarel.sCNPJ Is Nothing Then ClassFuncoes.AlimentaWelsarel(ClassFuncoes._oWelsarel)
            ' The MD5 of the main executable is computed only outside PAF mode, only once (while
            ' sMD5 is still empty), and only if that file exists on disk.
            If ProPublicas._bPaf = False Then 'se não a netcheck esta nas nfe's
                If String.IsNullOrEmpty(ClassFuncoes._oWelsarel.sMD5) = True AndAlso File.Exists(ClassFuncoes._oWelsarel.sExePrincipal) = True Then
                    ClassFuncoes._oWelsarel.sMD5 = clsEAD.FileMD5(ClassFuncoes._oWelsarel.sExePrincipal)
                End If
            End If
            ' An empty or blank note number stops the method here; the exception is caught below
            ' and rethrown with the "Erro DadosNfe" prefix.
            If Not Trim(sNrNfe) = String.Empty Then
                sArquivo &= "15nfNumero=" & sNrNfe & vbCrLf
            Else
                bRetorno = False
                Throw New Exception("Dadosecf" & vbCrLf & "Número de Nfe Inválido !")
            End If

            sArquivo &= "15AppName=Welsarel" & vbCrLf
            sArquivo &= "15nfSerie=" & Trim(sNrSerie) & vbCrLf
            sArquivo &= "15nfDestEmail=" & strCliente.sEmail & vbCrLf
            sArquivo &= "15nfDestCompl=" & strCliente.sComplemento & vbCrLf
            ' indIEDest may be Nothing, so it is replaced by an empty string before Trim is
            ' called.
            sArquivo &= "15nfindIEDest=" & If(strCliente.indIEDest, "").Trim & vbCrLf


            'IBGE remetente
            If PreencheDadosIbge(wTela, sArquivo, strLoja.sCodCliente, strLoja, False, oConexao) = False Then GoTo Sair
            'IBGE destinatario
            If PreencheDadosIbge(wTela, sArquivo, strLoja.sCodCliente, strCliente, True, oConexao) = False Then GoTo Sair

            '> pagamentos.
            If sCodOperacao.ToUpper <> "D" Then

                ' SE VIER PELO OBJETO DA NOTA
                If lstPagamento IsNot Nothing Then
                    ' Payments are written in ascending order of value; for values 50 and 10, the
                    ' 10 line comes first. ToList makes a new list, so the order of the caller's
                    ' list is unchanged.
                    lstPagamento = lstPagamento.OrderBy(Function(x) x.vPag).ToList
                    For Each itemPag As FormaPagamentoNFe In lstPagamento
                        ' Nothing in these three optional fields becomes an empty string, so the
                        ' ToString calls in the payment line below cannot fail on a null.
                        itemPag.cAut = If(itemPag.cAut, String.Empty)
                        itemPag.CNPJ_pag = If(itemPag.CNPJ_pag, String.Empty)
                        itemPag.tBand = If(itemPag.tBand, String.Empty)
                        sArquivo &= "14"

                        ' Payment types 3 and 4 share the code "03" right after the "14" prefix.
                        ' The raw tPag is still written in the third field, so a type 4 of 12.50
                        ' starts "1403|12.50|4|".
                        If itemPag.tPag = 3 OrElse itemPag.tPag = 4 Then
                            sArquivo &= "03" & "|"
                        Else
                            sArquivo &= itemPag.tPag & "|"
                        End If

                        ' Field order is value (FormatDec with the comma turned into a dot), tPag,
                        ' tpIntegra, CNPJ_pag, tBand, cAut, three empty fields, then indPag_pag.
                        ' Each payment line ends with "|" and a line break.
                        sArquivo &= objAUX.FormatDec(itemPag.vPag.ToString, 2, True).Replace(",", ".") & "|" & itemPag.tPag & "|" & itemPag.tpIntegra.ToString & "|" & itemPag.CNPJ_pag.ToString & "|" & itemPag.tBand.ToString & "|" & itemPag.cAut.ToString & "|" & "|" & "|" & "|" & itemPag.indPag_pag.ToString & "|" & vbCrLf

                        ' Entries in the readable summary are joined with " - ". This builds only
                        ' the text used in the additional information, not the payment line.
                        sFormaPagamentosEN &= If(sFormaPagamentosEN <> "", " - ", "")

                        Select Case Convert.ToInt16(itemPag.tPag)
                            Case 1
                                sFormaPagamentosEN &= "Dinheiro"
                            Case 2
                                sFormaPagamentosEN &= "Cheque"
                            Case 3
                                sFormaPagamentosEN &= "Cartao Credito"
                            Case 4
                                sFormaPagamentosEN &= "Cartao Debito"
                            Case 5
                                sFormaPagamentosEN &= "Credito Loja"
                            Case 15
                                sFormaPagamentosEN &= "Boleto"
                            Case 90
                                sFormaPagamentosEN &= "Sem Pagamento"
                            Case 10
                                sFormaPagamentosEN &= "Vale Alimentacao"
                            Case 13
                                sFormaPagamentosEN &= "Vale Combustivel"
                            Case 12
                                sFormaPagamentosEN &= "Vale Presente"
                            Case 11
                                sFormaPagamentosEN &= "Vale Refeicao"
                            Case 17
                                sFormaPagamentosEN &= "PIX"
                            ' Any tPag not listed above is named "Outros" in the summary.
                            Case Else
                                sFormaPagamentosEN &= "Outros"
                        End Select
                        ' The amount follows the name only for positive values. Cash 10 plus PIX
                        ' 20 gives "Dinheiro: " plus FormatDec of 10, then " - PIX: " plus
                        ' FormatDec of 20.
                        If itemPag.vPag > 0 Then sFormaPagamentosEN &= ": " & objAUX.FormatDec(itemPag.vPag.ToString, 2, True)
                    Next
                End If


            End If 'fim pagamtmeneto

            ' The text returned here for the store's UF follows the MD-5 value. When it is empty,
            ' no extra ". " separator is added.
            sLeiMD5 = oPafPVVUF.Executar(PDVVUF.eFuncao.MD5, strLoja.sUF, "")

            'msg de numero MD5
            If Not ClassFuncoes._oWelsarel.sMD5 Is Nothing Then
                If sDadosAdicionais Is Nothing OrElse sDadosAdicionais = String.Empty Then
                    ' The MD-5 block always goes at the front. With sMD5 "X" and an empty sLeiMD5,
                    ' the text becomes "MD-5: X. " followed by whatever sDadosAdicionais already
                    ' held.
                    sDadosAdicionais = "MD-5: " & ClassFuncoes._oWelsarel.sMD5 & ". " & sLeiMD5 & If(sLeiMD5 <> String.Empty, ". ", "")
                Else
                    sDadosAdicionais = "MD-5: " & ClassFuncoes._oWelsarel.sMD5 & ". " & sLeiMD5 & If(sLeiMD5 <> String.Empty, ". ", "") & sDadosAdicionais
                End If
            End If

            'se tiver alguma menssagem do sped promo via php 
            If Not lstMsgPromocional Is Nothing AndAlso lstMsgPromocional.Count > 0 Then
                For i = 0 To lstMsgPromocional.Count - 1
                    ' Each promotional message is trimmed and ends with ". ", in list order.
                    sDadosAdicionais &= lstMsgPromocional(i).Trim & ". "
                Next
            End If


            '# msg de comprovante cupom fiscal tamaho 2.
            If Not sMsgCompl Is Nothing AndAlso Not sMsgCompl.Trim = String.Empty Then
                ' A non-blank sMsgCompl takes precedence over the coupon reference text, so only
                ' one of the two is ever added.
                sDadosAdicionais &= sMsgCompl
            ElseIf Not sCoo = String.Empty Then

                '>nf  ao interno referente a cupons do ecf.
                'se a nota veio do dav, lojas ter referencia
                If bReferencia Then
                    ' For SP stores with at least one referenced note, the Portaria CAT text is
                    ' used. All other stores get the coupon-number text built from sCoo. Neither
                    ' text is added unless bReferencia is set.
                    If CBool((strLoja.sUF = "SP") AndAlso ((lstNrRef IsNot Nothing) AndAlso (lstNrRef.Count > 0))) Then
                        sDadosAdicionais &= " Emitida nos termos da Portaria CAT nº - /2015."
                    Else
                        sDadosAdicionais &= " Nota Fiscal Referente aos Cupons Fiscais de Número : " & sCoo & "."
                    End If
                End If
            End If


            ' The ST totals are added only when the shared oDiferencalST has products and a
            ' positive vTotalST. A ". " separator is used only if some text already exists.
            If oDiferencalST IsNot Nothing AndAlso oDiferencalST.oProdutos IsNot Nothing AndAlso _
            oDiferencalST.oProdutos.Count > 0 AndAlso oDiferencalST.vTotalST > 0 Then

                sDadosAdicionais = If(sDadosAdicionais, "")
                sDadosAdicionais = sDadosAdicionais & If(sDadosAdicionais.Trim <> "", ". ", "") & "Total Base ST: " & _
                         objAUX.FormatDec(oDiferencalST.vTotalBCST.ToString, 2, True) & " - Total Valor do ICMS ST: " & _
                         objAUX.FormatDec(oDiferencalST.vTotalST.ToString, 2, True) & " - " & _
                         "Total FECP: " & objAUX.FormatDec(oDiferencalST.vTotalFCP.ToString, 2, True)


                ' The note total from the shared oXMLVenda is added after the ST totals only when
                ' vNF is positive. Without the ST block, the note total is never added.
                If oXMLVenda IsNot Nothing AndAlso oXMLVenda.total IsNot Nothing AndAlso _
                oXMLVenda.total.ICMStot IsNot Nothing AndAlso oXMLVenda.total.ICMStot.vNF > 0 Then
                    sDadosAdicionais = sDadosAdicionais & If(sDadosAdicionais.Trim <> "", " - ", "") & _
                                       "Total NF: " & objAUX.FormatDec(oXMLVenda.total.ICMStot.vNF.ToString, 2, True)

                End If

            End If
            ' The payment summary goes last, as "Pagamento(s) em: " plus the joined entries and a
            ' final dot.
            If sFormaPagamentosEN <> "" Then
                sDadosAdicionais &= "Pagamento(s) em: " & sFormaPagamentosEN & "."
            End If


            ' When a 15nfInfCompl key is already in sArquivo, the text is appended to the existing
            ' content instead of opening a second key. A dot is added after the text in both
            ' cases.
            If Not sDadosAdicionais = String.Empty Then
                'nf ao interno referente a cupons do ecf.
                If sArquivo.IndexOf("15nfInfCompl") >= 0 Then
                    sArquivo &= sDadosAdicionais & "."
                Else
                    sArquivo &= "15nfInfCompl=" & sDadosAdicionais & "."
                End If
            End If

            ' This line break closes the 15nfInfCompl line, and is written even when no additional
            ' text was added.
            sArquivo &= vbCrLf


            '# indicador da tipo de operação no caso de nota fiscal de devolução indica qual ies usar na volta.
            Select Case sCodOperacao.ToUpper
                Case "D"
                    sArquivo &= "15finNfe=4" & vbCrLf
                Case "3" 'ja vem com o parametro trocar Entrada com saida: entrada
                    sArquivo &= "15finNfe=3" & vbCrLf
                Case "4"
                    sArquivo &= "15finNfe=2" & vbCrLf
                Case Else
                    sArquivo &= "15finNfe=1" & vbCrLf

            End Select
    

            If IsNothing(lstFatura) = False AndAlso lstFatura.Count > 0 Then
                ' The 15FAT summary uses the first installment: two characters of sDtaVenc
                ' starting at index 6, the installment count, the day count and the value. Commas
                ' and dots are removed from the value, so a formatted "150,00" becomes "15000".
                sArquivo &= "15FAT=________|" & lstFatura(0).sDtaVenc.Substring(6, 2) & "|" & lstFatura.Count.ToString & "|" & lstFatura(0).iNrDias.ToString & "|" & objAUX.FormatDec(lstFatura(0).dValor.ToString, 2, True).Replace(",", "").Replace(".", "") & "|" & vbCrLf
                For Each ILst_fatura As Fatura In lstFatura
                    ' Each installment gets a 15FATDetalhe line with its trimmed due date and its
                    ' value stripped of separators, in list order.
                    sArquivo &= "15FATDetalhe=" & ILst_fatura.sDtaVenc.Trim & "|" & objAUX.FormatDec(ILst_fatura.dValorParc.ToString, 2, True).Replace(",", "").Replace(".", "") & "|" & vbCrLf
                Next
            End If


            ' A non-null lstNrRef writes one 15refNfe line per entry. An empty list writes none
            ' and still ignores sChave, which is used only when the list is Nothing.
            If IsNothing(lstNrRef) = False Then
                For i = 0 To lstNrRef.Count - 1
                    sArquivo &= "15refNfe=" & lstNrRef(i).Trim & vbCrLf
                Next
            Else
                'Caso notas de de ajuste de Produtos o cod-fab não bate com a chave acessada do produto
                If sChave <> String.Empty Then sArquivo &= "15refNfe=" & Trim(sChave) & vbCrLf
            End If
            bRetorno = True
        Catch ex As Exception
            ' Every failure inside the block, including the invalid note number, reaches the
            ' caller as a new exception. Only the message is carried over, with the "Erro
            ' DadosNfe" prefix.
            Throw New Exception("Erro DadosNfe" & vbCrLf & ex.Message)
        End Try
Sair:
        ' The GoTo Sair path arrives here with bRetorno still False.
        Return bRetorno
    End Function


    ''' <summary>
    ''' Deletes the note and its products and, when an order row is given and the operation is not
    ''' "V", first deletes the order's products and header. All statements are concatenated into one
    ''' command and run in a single ExecuteSQL call.
    ''' </summary>
    Private Shared Function DeleteProd(sCodOperacao As String, drPedido As DataRow, sCodFab As String, sNroNota As String, sCnpj As String, ByVal oConexao As Object) As Boolean

        Dim oSql As New GenericCommand
        Dim dt As New DataTable
        Dim bRetorno As Boolean = False

        Dim sNumPed As String
        Dim sIdePed As String
        Dim dQtf As Decimal
        Try
            oSql.CommandText = ""
            'verificar se tem um predidio para poder retirar o produto caso contrario 
            If Not drPedido Is Nothing AndAlso Not sCodOperacao = "V" Then
                sNumPed = drPedido("NRO_PEDIDO")
                sIdePed = drPedido("IDE_PEDIDO")
                oSql.Connection = oConexao
                oSql.CommandText = StringConexao.SelecionaProdPed(sNumPed, sCodLoja, sIdePed)
                ' ExecuteSQLRead resets _exResult, so a False return with _exResult set means the
                ' read failed and the error is rethrown. A read with no rows only clears the
                ' command.
                If ExecuteSQLRead(dt, oSql, "PedProd", _enumTipoConexao) AndAlso dt.Rows.Count > 0 Then
                    oSql.CommandText = String.Empty
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Dim drProd As DataRow = dt.Rows(i)
                        dQtf = 0
                        ' Example: pending 10 and ordered 4 gives 6. Pending 3 and ordered 4 takes
                        ' the inner branch and gives 0. Pending 3 and ordered 0 gives 3. Pending 0
                        ' or less gives 0.
                        If drProd("QTA_PENDENTE") > 0 Then
                            '>se a qts pedida for menos que a qts pendente na cotação recalcula
                            If drProd("QTA_PEDIDA") > 0 AndAlso drProd("QTA_PENDENTE") >= drProd("QTA_PEDIDA") Then
                                dQtf = drProd("QTA_PENDENTE") - drProd("QTA_PEDIDA")
                            Else
                                '>se a qts pedida for menos que a qts pendente na cotação recalcula
                                If drProd("QTA_PEDIDA") > 0 AndAlso dQtf < drProd("QTA_PEDIDA") Then dQtf = 0 Else dQtf = drProd("QTA_PENDENTE")
                            End If
                        Else
                            dQtf = 0
                        End If
                        ' One delete statement per product row is appended, each carrying its own
                        ' computed quantity.
                        oSql.CommandText &= StringConexao.DeletaPedidoProduto(sNumPed, sCodLoja, drProd("cod_produto"), Convert.ToInt32(sIdePed), dQtf)
                        drProd = Nothing
                    Next
                Else
                    If Not _exResult Is Nothing Then
                        Throw _exResult
                    Else
                        oSql.CommandText = ""
                    End If
                End If
                '> se não deleta o cabeçario.
                oSql.CommandText &= vbCrLf & StringConexao.DeletaPedido(sNumPed, sCodLoja, Convert.ToInt32(sIdePed))
            End If
            '> deleta a nota
            oSql.CommandText &= vbCrLf & StringConexao.Deletenota()
            oSql.CommandText &= vbCrLf & StringConexao.DeleteNotaProduto()
            ' These parameters are shared by the note and note-product deletes; Clear removes any
            ' values left from the product read.
            With oSql.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@CODRELACIONA", Trim(sCodFab))
                .AddWithValue("@NRONOTA", sNroNota)
                .AddWithValue("@NROCNPJ", sCnpj)
                .AddWithValue("@FLGMOVIMENTACAO", "N")
            End With

            bRetorno = ExecuteSQL(oSql, _enumTipoConexao)
            ' ExecuteSQL leaves _exResult set when the operator gives up after an error. That case
            ' is raised here even though the method already returned.
            If Not _exResult Is Nothing Then Throw _exResult
        Catch ex As Exception
            Throw New Exception("Erro DeleteProd" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Blocks until no running process name contains the program's base name, checking every 250 ms
    ''' with no time limit. It only does this when the "Esperar Processo Terminar" key in online.ini
    ''' under the current directory reads "S"; the default is "N".
    ''' </summary>
    Private Shared Sub EsperarProcessoTerminar(sProcess As String)
        Dim objProcessos() As Process = Nothing
        sProcess = If(sProcess, "").Trim
        Dim bProcessoEmLista As Boolean
        Dim sEsperar As String = "N"
        objINI.VarInis("NFe Geral", "Esperar Processo Terminar", sEsperar, Path.Combine(CurDir(), "online.ini"), "RW")
        If sEsperar = "S" AndAlso sProcess <> String.Empty Then
            ' Only the file name without path or extension is compared, so "C:\NTF\PROG.EXE"
            ' matches any process whose name contains "PROG", ignoring case.
            sProcess = Path.GetFileNameWithoutExtension(sProcess)
            bProcessoEmLista = False
            While bProcessoEmLista = False
                objProcessos = Process.GetProcesses
                ' The flag is set first and is reset only when a match is found. So one full pass
                ' with no match ends the loop.
                bProcessoEmLista = True
                If Not objProcessos Is Nothing AndAlso objProcessos.Count > 0 Then
                    For Each objProc As Process In objProcessos
                        If objProc.ProcessName.IndexOf(sProcess, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                            bProcessoEmLista = False
                            Threading.Thread.Sleep(250)
                            Exit For
                        End If
                    Next
                End If
            End While
        End If
    End Sub


    ''' <summary>
    ''' Runs the command line with normal focus and waits, since Shell is called with Wait True. The
    ''' calling thread is blocked until the program exits.
    ''' </summary>
    Private Shared Sub ExecutarProcesso(sProcesso As String, Optional sParametros As String = "")
        sProcesso = If(sProcesso, "").Trim
        sParametros = If(sParametros, "").Trim
        Shell(sProcesso & If(sParametros <> "", " ", "") & sParametros, AppWinStyle.NormalFocus, True)
    End Sub

    ''' <summary>
    ''' Runs the command from the folder sDiretorio, hidden or not, waiting for it to end when
    ''' bEsperar; bFoco gives it the focus.
    ''' </summary>
    Private Shared Sub ExecutarProcesso(sProcesso As String, sDiretorio As String, bOculto As Boolean, bEsperar As Boolean, bFoco As Boolean)
        ' The working directory is process-wide, so it is restored in Finally even if Shell
        ' throws.
        Dim sAtual As String = CurDir()
        Try
            ' The directory is changed only when it is given and exists; otherwise the command
            ' runs from the current directory.
            If If(sDiretorio, "").Trim <> "" AndAlso IO.Directory.Exists(sDiretorio.Trim) Then ChDir(sDiretorio.Trim)
            Shell(If(sProcesso, "").Trim, If(bOculto, AppWinStyle.Hide, If(bFoco, AppWinStyle.NormalFocus, AppWinStyle.NormalNoFocus)), bEsperar)
        Finally
            ChDir(sAtual)
        End Try
    End Sub

    ''' <summary>
    ''' The program's name in a command, as the process list shows it: "C:\NTF\SHPNFE.EXE C:\x.TXT"
    ''' gives "SHPNFE".
    ''' </summary>
    Private Shared Function GetShortNameFile(sComando As String) As String
        sComando = If(sComando, "").Trim
        ' Text from ".EXE" onward is cut, then only the part before the first space is kept. So
        ' "notepad arq.txt" without ".EXE" still gives "notepad".
        Dim iExe As Integer = sComando.ToUpper.IndexOf(".EXE")
        If iExe >= 0 Then sComando = sComando.Substring(0, iExe)
        Return IO.Path.GetFileNameWithoutExtension(sComando.Split(" "c)(0))
    End Function

    ''' <summary>
    ''' The read beside ExecuteSQL: fills dt from oCommand, connecting first when its connection is
    ''' closed. False when there is no connection or the read fails.
    ''' </summary>
    Friend Shared Function ExecuteSQLRead(ByRef dt As DataTable, ByVal oCommand As Conexao.GenericCommand, ByVal sTabela As String, ByVal tpConexao As TipoConexao) As Boolean
        Dim bConectado As Boolean = False
        Try
            ' A connection that is not a SqlConnection makes the cast throw. The error is ignored,
            ' bConectado stays False, and the reconnect below is tried.
            bConectado = CType(oCommand.Connection, Data.SqlClient.SqlConnection).State = ConnectionState.Open
        Catch exErro As Exception
        End Try
        If Not bConectado AndAlso Not ProPublicas.VerDadosInicial(_oTela, New Server, oCommand.Connection, False, False, sCodLoja, True, False, False, tpConexao, False) Then Return False
        dt = New DataTable
        ' Clearing _exResult here means that, after a False return, callers see only this read's
        ' error.
        _exResult = Nothing
        Return New GenericSql().GenericReadSql(dt, oCommand, sTabela, _exResult)
    End Function

    ''' <summary>
    ''' A command line run on a thread (Executar waits for the program to end).
    ''' </summary>
    Public Class ShellProcesso
        ''' <summary>
        ''' Set this before starting Executar on a thread; Executar passes the text unchanged to
        ''' ExecutarProcesso.
        ''' </summary>
        Public sComando As String = ""

        Public Sub Executar()
            ExecutarProcesso(sComando)
        End Sub
    End Class

    'para outros itens da clase 
    Private Shared Function ExecuteSQL(ByRef oCommand As Conexao.GenericCommand, ByVal tpConexao As TipoConexao) As Boolean

        Dim oSql As New GenericSql,
            bRetorno As Boolean = False

        Dim oServer As New Server
        Dim objTela As Windows.Forms.IWin32Window = _oTela

        _exResult = Nothing 'ultimo erro ocorrido

        Dim sExecutarnovamente As String = "N"

        Dim sVariaveis As String = ""
        While sExecutarnovamente <> "S"

            Try
                Dim bConectado As Boolean = False
                Try
                    bConectado = CType(oCommand.Connection, Data.SqlClient.SqlConnection).State = ConnectionState.Open
                Catch exErro As Exception
                End Try
                ' If the connection is not open, it is reopened through VerDadosInicial; failing
                ' that, the exception below takes the "N" path.
                If bConectado = False Then bConectado = ProPublicas.VerDadosInicial(objTela, oServer, oCommand.Connection, False, False, sCodLoja, True, False, False, tpConexao, False) 'verifica se a conexao esta ativa
                If bConectado = False Then Throw New Exception("Sem Conexão Com a Base de Dados Local, Verifique !")
                _exResult = Nothing
                sExecutarnovamente = "N"
                'pegar as variaveis usadas no insert
                If sVariaveis = "" AndAlso Not oCommand.Parameters Is Nothing AndAlso oCommand.Parameters.Count > 0 Then
                    For x As Integer = 0 To oCommand.Parameters.Count - 1
                        sVariaveis &= "declare " & oCommand.Parameters.ItemName(x) & " varchar(MAX) = '" & If(oCommand.Parameters.ItemValue(x), "").ToString & "'" & vbCrLf
                    Next
                End If
                bRetorno = oSql.GenericExecSqlNonQuery(oCommand, False, False, True, True)
                If bRetorno Then sExecutarnovamente = "S"
            Catch exSQL As SqlClient.SqlException
                bRetorno = False
                _exResult = exSQL
                'Erro de dead lock quando tem gravações ao mesmo tempo no SQL server
                If exSQL.Number = 1205 Then
                    Threading.Thread.Sleep(1000)
                    Application.DoEvents()
                    ' After a one-second pause, the "A" value skips the operator prompt and the
                    ' loop runs the command again.
                    sExecutarnovamente = "A"
                End If
            Catch ex As Exception
                bRetorno = False
                _exResult = ex
            End Try

            If Not _exResult Is Nothing Then
                Try
                    ' Logging failures are swallowed so that the retry prompt is still shown.
                    clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [ExecuteSQL] (Exception): " & vbCrLf & _exResult.ToString & vbCrLf & If(sVariaveis.Trim <> String.Empty, "-- variaveis" & vbCrLf & sVariaveis & vbCrLf, "") & If(oCommand Is Nothing OrElse If(oCommand.CommandText, "").Trim = String.Empty, "", "Comando: " & vbCrLf & oCommand.CommandText & vbCrLf), "ERR")
                    Util.Registra_Ocor("[ExecuteSQL] (Exception): " & _exResult.ToString, objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", sCodLoja, ProPublicas.sUser, oCommand.Connection)
                Catch ex As Exception
                End Try

            End If
            If sExecutarnovamente = "N" Then
                ' Answering Yes keeps the "N" value and repeats the loop. Answering No sets "S"
                ' and logs the abandonment, and the method returns False.
                If Windows.Forms.MessageBox.Show(objTela, "Erro ao Gravar Informações na Base de Dados !" & vbCrLf & If(Not _exResult Is Nothing, _exResult.Message & vbCrLf, "") & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    sExecutarnovamente = "S"
                    clsInvoicy.CriaLog(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " [ExecuteSQL]: " & vbCrLf & "Abandonado Pelo Operador: " & ProPublicas.sUser, "ERR")
                End If
            End If
        End While

        ' _exResult is cleared only on success, so after a retry that succeeds callers do not see
        ' the earlier error.
        If bRetorno Then _exResult = Nothing
        Return bRetorno

    End Function
End Class
