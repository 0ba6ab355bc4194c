' Shared helpers of FuncoesClass for the quote (orçamento) workflow. InsertOrcamento checks the
' local connection and works out the current date, from the fiscal printer or from the database
' server. It can refuse to sell when the company's billing date differs from that date; otherwise
' it inserts a quote row and fills the caller's structure. LockOrcamentoUsuario runs a lock script
' and returns the lock result plus who holds the quote. MontaMsgPromocional adds promotional text
' lines, split at a configured width, to the shared _aMsgPromocional array; the other routines
' clear grid cells, show sale-status messages and build an empty product table.
Imports System.Data.SqlClient
Imports System.IO
Imports Conexao
Imports Conexao.ADOSeven
Imports ImpressoraFiscal
Imports Conexao.Util
Imports Almevik
Imports Almevik.ClassEstrutura
Imports System.Drawing.Printing
Imports Almevik.Utils
Imports Auxiliares
Imports System.Data.OleDb

Partial Public Class FuncoesClass


    ''' <summary>
    ''' Returns True only when the insert succeeds. A closed local connection, a billing-date
    ''' mismatch or a failed insert each show a message box and return False. Any exception is
    ''' rethrown with the method name prefixed to its message.
    ''' </summary>
    Public Shared Function InsertOrcamento(ByVal sNroOrc As String, ByVal sDtaOrc As String, ByVal sVendedor As String, _
                                           ByVal sTipoOrc As String, ByRef oComando As GenericCommand, _
                                           ByRef strOrcamento As ClassEstrutura.TB_ORCAMENTOS, ByVal sTipo As String, Optional ByRef bVerFaturamento As Boolean = False) As Boolean
        Dim sDtaServidor As String = ""

        Try

            InsertOrcamento = False

            If Not ConectarLocal(oComando) Then

                MessageBox.Show("Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else

                ' The fiscal printer's clock is used only when _bPaf is set and sTipo is
                ' non-empty. If Fiscal.DataHora fails, or in the other cases, the server date from
                ' Util.PegaData is formatted with DToC instead.
                If ProPublicas._bPaf Then

                    If sTipo <> String.Empty Then

                        If Fiscal.DataHora(sTipo, sDtaServidor) Then
                            sDtaServidor = _oData.SToC(sDtaServidor)
                        Else
                            sDtaServidor = _oData.DToC(Util.PegaData(oComando.Connection))
                        End If

                    Else

                        sDtaServidor = _oData.DToC(Util.PegaData(oComando.Connection))

                    End If

                Else

                    sDtaServidor = _oData.DToC(Util.PegaData(oComando.Connection))

                End If


                ' bVerFaturamento works both ways: passed in True it asks for the check, and on
                ' return True means DTA_FATURAMENTO, formatted with DToC, did not match
                ' sDtaServidor. For example, if they differ, the warning is shown, nothing is
                ' inserted and the function returns False.
                If bVerFaturamento Then
                    bVerFaturamento = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO"))) <> sDtaServidor
                End If

                If bVerFaturamento Then
                    MessageBox.Show("Data de Faturamento " & _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO"))) & ", Diferente do Servidor " & sDtaServidor & " !" & vbCrLf & "Não é Possível Realizar Vendas, Verifique Fechamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else

                    ' The shared command's parameters are cleared first so that values left by an
                    ' earlier command are not sent with this insert. The quote starts with a value
                    ' of 0 and records the name of this workstation.
                    oComando.CommandText = ComandoClass.InsertOrcamentos()

                    Dim parms = oComando.Parameters

                    parms.Clear()

                    parms.AddWithValue("@NROORCAMENTO", sNroOrc)
                    parms.AddWithValue("@DTAORCAMENTO", sDtaOrc)
                    parms.AddWithValue("@CODLOJA", sCodLoja)
                    parms.AddWithValue("@STSORCAMENTO", sTipoOrc)
                    parms.AddWithValue("@CODATENDENTE", sVendedor)
                    parms.AddWithValue("@VLRORCAMENTO", 0)
                    parms.AddWithValue("@DSCMAQUINA", My.Computer.Name)

                    InsertOrcamento = _oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True)

                    If Not InsertOrcamento Then
                        MessageBox.Show("Não Foi Possível Criar Orçamento", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        ' The caller's structure is filled only after a successful insert, so on
                        ' failure it keeps its previous contents. The number is stored trimmed.
                        strOrcamento.sNRO_ORCAMENTO = Trim(sNroOrc)
                        strOrcamento.sDTA_ORCAMENTO = sDtaOrc
                        strOrcamento.sCOD_LOJA = sCodLoja
                        strOrcamento.sSTS_ORCAMENTO = sTipoOrc
                        strOrcamento.sDSC_MAQUINA = My.Computer.Name
                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception("InsertOrcamento - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Blanks cells 77 to 89 and 91 to 100 of row icount; cell 90 is left untouched. A row index
    ''' outside the grid raises an exception, which is rethrown with the routine name.
    ''' </summary>
    Public Shared Sub LimpaReceita(ByVal icount As Integer, ByRef ProdutoDataGridView As DataGridView)

        Try
            With ProdutoDataGridView.Rows(icount)
                .Cells(77).Value = String.Empty
                .Cells(78).Value = String.Empty
                .Cells(79).Value = String.Empty
                .Cells(80).Value = String.Empty
                .Cells(81).Value = String.Empty
                .Cells(88).Value = String.Empty
                .Cells(83).Value = String.Empty
                .Cells(84).Value = String.Empty
                .Cells(85).Value = String.Empty
                .Cells(91).Value = String.Empty
                .Cells(86).Value = String.Empty
                .Cells(87).Value = String.Empty
                .Cells(82).Value = String.Empty
                .Cells(89).Value = String.Empty
                .Cells(92).Value = String.Empty
                .Cells(93).Value = String.Empty
                .Cells(94).Value = String.Empty
                .Cells(95).Value = String.Empty
                .Cells(96).Value = String.Empty
                .Cells(97).Value = String.Empty
                .Cells(98).Value = String.Empty
                .Cells(99).Value = String.Empty
                .Cells(100).Value = String.Empty
            End With

        Catch ex As Exception
            Throw New Exception("Erro LimpaReceita - " & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False without querying when the quote number or date is blank. bCheckout is sent to
    ''' the script as "T" or "F".
    ''' </summary>
    Public Shared Function LockOrcamentoUsuario(ByVal oComando As GenericCommand, ByVal strOrcamentos As TB_ORCAMENTOS, ByVal bCheckout As Boolean, ByRef bFinalizado As Boolean, _
                                                ByRef sFlgUso As String, ByRef sCodUso As String, ByRef sCodCaixa As String, ByVal sComanda As String) As Boolean
        Dim odt As DataTable = Nothing
        LockOrcamentoUsuario = False

        Try

            If String.IsNullOrWhiteSpace(strOrcamentos.sNRO_ORCAMENTO) OrElse String.IsNullOrWhiteSpace(strOrcamentos.sDTA_ORCAMENTO) Then
                Exit Function
            End If

            oComando.Parameters.Clear()
            oComando.CommandText = ComandoClass.ScriptTravarOrcamento(sCodLoja, strOrcamentos, sUser, IIf(bCheckout, "T", "F"), sComanda)


            ' Only the first result row is read. RESULT "T" means the lock succeeded, and
            ' sCodCaixa is set only when FINALIZADO is "T". If the read fails or returns no rows,
            ' the result stays False and none of the ByRef outputs change.
            If (_oAdo.GenericReadSql(odt, oComando, "Status", Nothing, True)) Then
                If odt.Rows.Count > 0 Then
                    LockOrcamentoUsuario = (odt.Rows(0)("RESULT").ToString = "T")
                    bFinalizado = (odt.Rows(0)("FINALIZADO").ToString = "T")
                    If bFinalizado Then
                        sCodCaixa = odt.Rows(0)("COD_CAIXA").ToString()
                    End If
                    sFlgUso = odt.Rows(0)("FLG_USO").ToString()
                    sCodUso = odt.Rows(0)("COD_USO").ToString()
                    sCodUso = odt.Rows(0)("COD_USO").ToString()
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro LockOrcamentoUsuario: " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Status letters are compared in upper case. With bCancel set, "Q" means the sale was not
    ''' found at this cashier; without it, "Q" means finished. Any unlisted letter, including an
    ''' empty string, gives the "open" message.
    ''' </summary>
    Public Shared Sub Mensagem(ByVal sStsVda As String, ByVal sNroVda As String, ByVal bCancel As Boolean)

        Try

            If bCancel AndAlso sStsVda.ToUpper = "Q" Then
                MessageBox.Show("Venda nº " & sNroVda & " Não Localizada Neste Caixa !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Select Case sStsVda.ToUpper
                    Case "Q"
                        MessageBox.Show("Venda nº " & sNroVda & " Finalizada Operação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case "D"
                        MessageBox.Show("Venda nº " & sNroVda & " Devolvida Operação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case "C"
                        MessageBox.Show("Venda nº " & sNroVda & " Cancelada Operação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case Else
                        MessageBox.Show("Venda nº " & sNroVda & " em Aberto Operação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Select
            End If

        Catch ex As Exception
            Throw New Exception("Mensagem - " & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' sFuncao "I" discards earlier lines before adding new ones, "C" only clears the array, and
    ''' any other value appends to what is already there.
    ''' </summary>
    Public Shared Sub MontaMsgPromocional(ByVal sFuncao As String, ByVal sCodigo As String, ByVal sMsg As String, Optional ByVal sTipoCupm As String = "F")

        Dim aMsg() As String = Nothing
        Dim iTam As Integer
        Dim iPos As Integer
        Dim iTamLinha As Integer

        Try

            iTam = 0

            If sFuncao = "I" OrElse _aMsgPromocional Is Nothing Then
                _aMsgPromocional = Nothing
            End If

            If sFuncao = "C" Then
                _aMsgPromocional = Nothing
            Else

                ' The default width is 48. When sTipoCupm contains "_", the piece RetString
                ' returns for position 2 becomes the width; if that piece is not a positive
                ' integer, 40 is used.
                Dim iTamLinhaMsg As String = "48"

                If sTipoCupm.IndexOf("_") > -1 Then
                    iTamLinhaMsg = objSTR.RetString(sTipoCupm, "_", 2).Trim
                    If objAUX.IXROVELStrToInt(iTamLinhaMsg) <= 0 Then
                        iTamLinhaMsg = "40"
                    End If
                End If

                ' The INI key gets sTipoCupm appended unless it is "F". For example, "F" uses the
                ' key "Tamanho Linha MSG Promocional" and "X_32" uses "Tamanho Linha MSG
                ' Promocional X_32", both read from online.ini in the current directory.
                objINI.VarInis("ECF", ("Tamanho Linha MSG Promocional " & If(sTipoCupm = "F", "", sTipoCupm)).Trim, iTamLinhaMsg, Path.Combine(CurDir(), "online.ini"), "RW")

                ' A width that does not parse leaves iTamLinha at 0 before the text is split.
                Int16.TryParse(iTamLinhaMsg, iTamLinha)

                SepararTexto(iTamLinha, sMsg, aMsg, vbCrLf)

                If Not aMsg Is Nothing Then

                    If Not _aMsgPromocional Is Nothing Then
                        iTam = _aMsgPromocional.Length
                    End If

                    ' Grows the array by the number of new lines and writes them after the
                    ' existing ones. For example, 3 existing entries plus 2 new lines give length
                    ' 5, and the new lines go at indexes 3 and 4, each tagged with sCodigo.
                    Array.Resize(_aMsgPromocional, iTam + aMsg.Length)

                    For iPos = 0 To aMsg.Length - 1
                        _aMsgPromocional(iTam + iPos).sCodigo = sCodigo
                        _aMsgPromocional(iTam + iPos).sMensagem = aMsg(iPos)
                    Next

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro MontaMsgPromocional" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the caller's reference with a new, rowless table of nine columns. Because no type
    ''' is given, each column is created as a String column.
    ''' </summary>
    Public Shared Sub MontaDtProd(ByRef dtProd As DataTable)

        Try

            dtProd = New DataTable
            With dtProd
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("FLAG_DESCONTO")
                .Columns.Add("PER_DESCONTO_LINHA")
                .Columns.Add("FLAG_MAXIMO")
                .Columns.Add("DESCONTO_MAXIMO")
                .Columns.Add("DTA_VALIDADE")
                .Columns.Add("PORCENTO_DESCONTO")
                .Columns.Add("VALOR_DESCONTO_1")
            End With

        Catch ex As Exception
            Throw New Exception("Erro MontaDtProd" & vbCrLf & ex.Message)
        End Try

    End Sub

End Class
