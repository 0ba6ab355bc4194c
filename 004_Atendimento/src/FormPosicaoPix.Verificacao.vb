' Works out the balance of each payment type from the cash-register row held in _drCaixa, and runs
' a check that depends on the company's state profile and a stored configuration value.
' VerificaValor takes a label name and returns that payment type's sales plus entries minus exits
' minus returns, each rounded through objAUX.FormatDec. VerificaVenda reads the "PAF"/"MANUTENCAO"
' setting, reads sale and item data when the setting passes objAUX.TestData, then stores an
' emptied value back through the same call. Both routines re-raise any failure as a new Exception
' whose message starts with a fixed prefix.
Imports Auxiliares

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

#Region "verifica Valor"
    ''' <summary>
    ''' sCampo must be one of the nine "Saldo...Label" names below; any other name matches no case
    ''' and the function ends without a Return, so it yields the Decimal default of 0.
    ''' </summary>
    Private Function VerificaValor(ByVal sCampo As String) As Decimal
        Try
            ' Nine payment types (dinheiro, cheque, cartao, cartaoon, convenio, corrente, cliente,
            ' outros, pix) times four movement kinds gives 36 accumulators, all starting at zero.
            Dim dDinheiroVendas As Decimal = 0, dChequeVendas As Decimal = 0, dCartaoVendas As Decimal = 0, dCartaoOnVendas As Decimal = 0, dConvenioVendas As Decimal = 0, dCorrenteVendas As Decimal = 0, dOutrosVendas As Decimal = 0, dClienteVendas As Decimal = 0, dPixVendas As Decimal = 0
            Dim dDinheiroEntrada As Decimal = 0, dChequeEntrada As Decimal = 0, dCartaoEntrada As Decimal = 0, dCartaoOnEntrada As Decimal = 0, dConvenioEntrada As Decimal = 0, dCorrenteEntrada As Decimal = 0, dOutrosEntrada As Decimal = 0, dClienteEntrada As Decimal = 0, dPixEntrada As Decimal = 0
            Dim dDinheiroSaida As Decimal = 0, dChequeSaida As Decimal = 0, dCartaoSaida As Decimal = 0, dCartaoOnSaida As Decimal = 0, dConvenioSaida As Decimal = 0, dCorrenteSaida As Decimal = 0, dOutrosSaida As Decimal = 0, dClienteSaida As Decimal = 0, dPixSaida As Decimal = 0
            Dim dDinheiroDevolucao As Decimal = 0, dChequeDevolucao As Decimal = 0, dCartaoDevolucao As Decimal = 0, dCartaoOnDevolucao As Decimal = 0, dConvenioDevolucao As Decimal = 0, dCorrenteDevolucao As Decimal = 0, dOutrosDevolucao As Decimal = 0, dClienteDevolucao As Decimal = 0, dPixDevolucao As Decimal = 0

            ' Every column is read on each call, whichever label is asked for, so each call
            ' touches all 36 fields of the row.
            With _drCaixa
                ' Each value is passed through FormatDec with the shared iCasasVlr decimal count,
                ' so each term is normalised before the sums below.
                dDinheiroVendas = objAUX.FormatDec(.Item("VLR_DINHEIRO_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dChequeVendas = objAUX.FormatDec(.Item("VLR_CHEQUE_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoVendas = objAUX.FormatDec(.Item("VLR_CARTAO_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoOnVendas = objAUX.FormatDec(.Item("VLR_CARTAOON_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dConvenioVendas = objAUX.FormatDec(.Item("VLR_CONVENIO_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dCorrenteVendas = objAUX.FormatDec(.Item("VLR_CORRENTE_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dClienteVendas = objAUX.FormatDec(.Item("VLR_CLIENTE_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dOutrosVendas = objAUX.FormatDec(.Item("VLR_OUTROS_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)
                dPixVendas = objAUX.FormatDec(.Item("VLR_PIX_VENDAS"), Almevik.ProPublicas.iCasasVlr, True)

                ' Entries, like sales, are added to the balance.
                dDinheiroEntrada = objAUX.FormatDec(.Item("VLR_DINHEIRO_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dChequeEntrada = objAUX.FormatDec(.Item("VLR_CHEQUE_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoEntrada = objAUX.FormatDec(.Item("VLR_CARTAO_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoOnEntrada = objAUX.FormatDec(.Item("VLR_CARTAOON_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dConvenioEntrada = objAUX.FormatDec(.Item("VLR_CONVENIO_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dCorrenteEntrada = objAUX.FormatDec(.Item("VLR_CORRENTE_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dClienteEntrada = objAUX.FormatDec(.Item("VLR_CLIENTE_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dOutrosEntrada = objAUX.FormatDec(.Item("VLR_OUTROS_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)
                dPixEntrada = objAUX.FormatDec(.Item("VLR_PIX_ENTRADA"), Almevik.ProPublicas.iCasasVlr, True)

                ' Exits are subtracted from the balance.
                dDinheiroSaida = objAUX.FormatDec(.Item("VLR_DINHEIRO_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dChequeSaida = objAUX.FormatDec(.Item("VLR_CHEQUE_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoSaida = objAUX.FormatDec(.Item("VLR_CARTAO_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoOnSaida = objAUX.FormatDec(.Item("VLR_CARTAOON_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dConvenioSaida = objAUX.FormatDec(.Item("VLR_CONVENIO_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dCorrenteSaida = objAUX.FormatDec(.Item("VLR_CORRENTE_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dClienteSaida = objAUX.FormatDec(.Item("VLR_CLIENTE_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dOutrosSaida = objAUX.FormatDec(.Item("VLR_OUTROS_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)
                dPixSaida = objAUX.FormatDec(.Item("VLR_PIX_SAIDA"), Almevik.ProPublicas.iCasasVlr, True)

                ' Returns are also subtracted from the balance.
                dDinheiroDevolucao = objAUX.FormatDec(.Item("VLR_DINHEIRO_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dChequeDevolucao = objAUX.FormatDec(.Item("VLR_CHEQUE_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoDevolucao = objAUX.FormatDec(.Item("VLR_CARTAO_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dCartaoOnDevolucao = objAUX.FormatDec(.Item("VLR_CARTAOON_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dConvenioDevolucao = objAUX.FormatDec(.Item("VLR_CONVENIO_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dCorrenteDevolucao = objAUX.FormatDec(.Item("VLR_CORRENTE_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dClienteDevolucao = objAUX.FormatDec(.Item("VLR_CLIENTE_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dOutrosDevolucao = objAUX.FormatDec(.Item("VLR_OUTROS_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
                dPixDevolucao = objAUX.FormatDec(.Item("VLR_PIX_DEVOLUCAO"), Almevik.ProPublicas.iCasasVlr, True)
            End With

            ' The label name picks which payment type's four values are combined; the result is
            ' passed through FormatDec once more.
            Select Case sCampo
                Case "SaldoDinheiroLabel"
                    ' Example: sales 100, entries 20, exits 30, returns 5 gives 100 + 20 - 30 - 5
                    ' = 85.
                    Return objAUX.FormatDec(dDinheiroVendas + dDinheiroEntrada - dDinheiroSaida - dDinheiroDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                Case "SaldoChequeLabel"
                    Return objAUX.FormatDec(dChequeVendas + dChequeEntrada - dChequeSaida - dChequeDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                Case "SaldoCartaoLabel"
                    Return objAUX.FormatDec(dCartaoVendas + dCartaoEntrada - dCartaoSaida - dCartaoDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                Case "SaldoCartaoOnLabel"
                    Return objAUX.FormatDec(dCartaoOnVendas + dCartaoOnEntrada - dCartaoOnSaida - dCartaoOnDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                Case "SaldoConvenioLabel"
                    Return objAUX.FormatDec(dConvenioVendas + dConvenioEntrada - dConvenioSaida - dConvenioDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                ' The "Conta" label maps to the CORRENTE columns, not to a column named after the
                ' label.
                Case "SaldoContaLabel"
                    Return objAUX.FormatDec(dCorrenteVendas + dCorrenteEntrada - dCorrenteSaida - dCorrenteDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                Case "SaldoClienteLabel"
                    Return objAUX.FormatDec(dClienteVendas + dClienteEntrada - dClienteSaida - dClienteDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                Case "SaldoOutrosLabel"
                    Return objAUX.FormatDec(dOutrosVendas + dOutrosEntrada - dOutrosSaida - dOutrosDevolucao, Almevik.ProPublicas.iCasasVlr, True)
                Case "SaldoPixLabel"
                    Return objAUX.FormatDec(dPixVendas + dPixEntrada - dPixSaida - dPixDevolucao, Almevik.ProPublicas.iCasasVlr, True)
            End Select

        Catch ex As Exception
            ' The new exception carries only the method name and the original message.
            Throw New Exception("VerificaValor" + vbNewLine + ex.Message)
        End Try
    End Function
#End Region

#Region "verifica Venda"
    ''' <summary>
    ''' Only does work when the profile check and the stored setting both pass; otherwise it returns
    ''' without reading anything.
    ''' </summary>
    Private Sub VerificaVenda()
        'Verifica se tem venda e função espelho
        Dim sPASTA As String = New String(String.Empty)
        Dim _oCmd As New Conexao.GenericCommand
        Dim dtbGeral As New DataTable
        Dim dtbItens As New DataTable
        Dim dtbDeparts As New DataTable
        Dim dtsGeral As New DataSet
        Try
            ' The company's UF is upper-cased before the profile check, so the stored case of the
            ' state code does not matter.
            If GeraPaf.ClassFuncoes.VerificaPerfil(drEmpresa("UF").ToString.ToUpper, 1) Then
                'Verifica Configuração no Banco
                Almevik.ProPublicas.Configuracao(Me, "PAF", "MANUTENCAO", sPASTA, Almevik.ProPublicas.ConfiguracaoEnum.HD, "99", Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Padrao, "R")
                ' An empty setting skips TestData and everything after it.
                If sPASTA <> String.Empty AndAlso objAUX.TestData(sPASTA) Then
                    ' The same command text is used for the sale read and for every item read
                    ' inside the loop.
                    _oCmd.CommandText = _oComando.Connection
                    ' Fills dtbGeral under the table name "Venda"; a False result leaves the
                    ' stored setting untouched.
                    If _oAdo.GenericReadSql(dtbGeral, _oCmd, "Venda", Nothing, True) Then
                        ' The setting is rewritten only when at least one sale row came back; with
                        ' no rows it is kept as read.
                        If dtbGeral.Rows.Count > 0 Then
                            For y = 0 To dtbGeral.Rows.Count - 1
                                ' A new DataSet on each pass means each item read starts from an
                                ' empty set of tables.
                                dtsGeral = New DataSet
                                If _oAdo.GenericReadSql(dtsGeral, _oCmd, "Itens", Nothing, True) Then
                                    If dtsGeral.Tables.Count > 0 Then
                                        If dtsGeral.Tables(0).Rows.Count > 0 Then
                                            Dim nX As Integer = dtsGeral.Tables(0).Rows.Count
                                        End If
                                    End If
                                End If
                            Next
                            'Configura Para Sem dados
                            sPASTA = String.Empty
                            ' Same configuration call as the read above, now with the "W" mode
                            ' flag and sPASTA emptied, after every sale row has been visited.
                            Almevik.ProPublicas.Configuracao(Me, "PAF", "MANUTENCAO", sPASTA, Almevik.ProPublicas.ConfiguracaoEnum.HD, "99", Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Padrao, "W")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including one from either configuration call, surfaces with this prefix
            ' and the original message.
            Throw New Exception("Erro VerificaPAFECF" + vbNewLine + ex.Message)
        End Try
    End Sub
#End Region

End Class
