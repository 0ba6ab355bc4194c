Imports System.Data.SqlClient

Public Class Juros
    Private IniCliente As String = String.Empty
    Private dtAuxData As String = String.Empty 'variavel auxiliar de data 
    Private AuxValor As Decimal 'variavel auxiliar de valor
    ''' <summary>
    ''' This command object is shared by every method of the instance. Each method replaces its text
    ''' and parameters, and AtrasoPrazo runs on whatever connection the caller left in it, so one
    ''' instance must not serve two calls at the same time.
    ''' </summary>
    Private oSqlcmd As New Conexao.GenericCommand 'variavel da conexao
    Private oData As New Auxiliares.Data 'variavel de manipulações de datas
    Private oAux As New Auxiliares.Auxiliar 'variavel de funçoes auxiliares
    Private oFuncao As New SFuncoes 'Funcoes da Soma - 
    'Verifica Todos os Situações de Atraso de um Cliente
    Function AtrasoTotal(ByVal sCodClien As String, ByVal cConnection As SqlConnection _
                     , ByVal sDataVenc As String, ByVal sDataAtual As String, ByVal dJuros As Decimal, ByVal dCarencia As Decimal, Optional sCodDep As String = "", Optional dtDataDe As String = "", Optional dtDataAte As String = "") As DataTable
        Dim dTotal As New DataTable 'Valor retornado do total de vendas

        Dim oADO As New Conexao.ADOSeven.GenericSql 'Variavel da conexao generica

        Try
            oSqlcmd.Connection = cConnection 'Atualiza a conexao com o valor da conexao anterior
            oSqlcmd.Parameters.Clear() 'Remove os parameters anteriores
            ' Atraso_Total receives the same date strings that decide the parameters below, so
            ' @datade and @dataate must appear in its text exactly when those values are
            ' non-empty.
            oSqlcmd.CommandText = ComandoTxt.Atraso_Total(dtDataDe, dtDataAte, sCodDep) 'Comando com todos os clientes em atraso


            With oSqlcmd.Parameters 'Inicializa os parameters 
                .AddWithValue("@status", "A") 'Passa o status das vendasd para A que são os em aberto 
                .AddWithValue("@status2", "D")
                .AddWithValue("@codcli", sCodClien) 'Código do Cliente
                .AddWithValue("@meiopagto", "4")
                If Not dtDataDe Is Nothing AndAlso dtDataDe <> "" Then
                    dtAuxData = dtDataDe 'Verifica se o valor é ,Nothing ou vazia
                    .AddWithValue("@datade", oData.SToC(dtAuxData)) 'Trata o valor
                End If
                If Not dtDataAte Is Nothing AndAlso dtDataAte <> "" Then
                    dtAuxData = dtDataAte 'Verifica se o valor é ,Nothing ou vazia
                    .AddWithValue("@dataate", oData.SToC(dtAuxData)) 'Trata o valor
                End If

            End With


            If oADO.GenericReadSql(dTotal, oSqlcmd, "Cliente", Nothing, True) Then 'Abre um DataTable com os clientes
                Dim i As Integer = 0
                'Inicializar as variáveis
                Dim dAuxTotal As Decimal
                dAuxTotal = 0
                ' With no due date, totals are recomputed per consumer only when both grace and
                ' rate are above zero. Otherwise control falls through, and with no due date the
                ' TOTAL from the query is kept.
                If sDataVenc = "" OrElse sDataVenc Is String.Empty Then
                    If dCarencia > 0 AndAlso dJuros > 0 Then
                        For i = 0 To dTotal.Rows.Count - 1
                            ' The date range is not passed to AtrasoPrazo, so the recomputed total
                            ' covers every open sale of that consumer.
                            AtrasoPrazo(sCodClien, dAuxTotal, dCarencia, dTotal.Rows(i).Item("COD_CONSUMIDOR"), oData.CToS(sDataAtual), dJuros) ' Executa a Função para calcular o Atraso 
                            dTotal.Rows(i).Item("TOTAL") = dAuxTotal ' Altera a valor da ultima compra para o Total de valores com Juros
                        Next
                        GoTo TESTE2
                    End If
                End If

                If sDataVenc IsNot String.Empty AndAlso sDataVenc IsNot "" AndAlso sDataAtual IsNot String.Empty AndAlso sDataAtual IsNot "" Then
                    ' The grace check is made once against a single due date; when it fails, no
                    ' row is recomputed.
                    If DateDiff(DateInterval.Day, Date.Parse(sDataVenc), Date.Parse(sDataAtual)) > dCarencia Then 'Verifica se a Data de Atual é maior que o Vencimento mais Carencia
                        For i = 0 To dTotal.Rows.Count - 1 'Realiza o Loop pelo valor total de Clientes em Atraso
                            dAuxTotal = Val(dTotal.Rows(i).Item("TOTAL").ToString.Replace(",", ".")) 'Possui o Total que já está calculado 
                            AtrasoPrazo(sCodClien, dAuxTotal, dCarencia, dTotal.Rows(i).Item("COD_CONSUMIDOR"), oData.CToS(sDataAtual), dJuros, sDataVenc) ' Executa a Função para calcular o Atraso
                            dTotal.Rows(i).Item("TOTAL") = dAuxTotal ' Altera a valor da ultima compra para o Total de valores com Juros
                        Next
                    End If
                End If
' Both paths end here. "devolucao" is subtracted from every row, including rows whose TOTAL was
' left as read.
TESTE2:         For i = 0 To dTotal.Rows.Count - 1
                    dTotal.Rows(i).Item("TOTAL") = dTotal.Rows(i).Item("TOTAL") - dTotal.Rows(i).Item("devolucao")
                Next

                AtrasoTotal = dTotal  ' Retorna total

            Else
                AtrasoTotal = dTotal  ' Retorna total
            End If
        Catch ex As Exception 'Throw the exception to the caller
            ' Only the message is carried over; the original exception is not attached as an inner
            ' exception.
            Throw New Exception("Erro AtrasoTotal - " & vbCrLf & ex.Message)
        End Try

    End Function

    'Function que calcula o saldo de um cliente somando todas as suas compras em aberto e descontando as parcelas já pagas
    Function TotalCliente(ByVal sCodClien As String, ByVal cConnection As SqlConnection _
                    , ByVal sDataVenc As String, ByVal sDataAtual As String, ByVal dJuros As Decimal, ByVal dCarencia As Decimal _
                    , Optional sCodCon As String = "", Optional sCodLoja As String = "") As Decimal
        Dim decSaldo As Decimal
        Dim dSoma As Decimal
        Dim decAVista As Decimal
        decAVista = 0
        Dim dTotal As New DataTable
        Dim oADO As New Conexao.ADOSeven.GenericSql
        'Inicializar as variáveis
        dSoma = 0
        Try
            oSqlcmd.Connection = cConnection
            oSqlcmd.Parameters.Clear()
            oSqlcmd.CommandText = ComandoTxt.Total_Cliente()
            With oSqlcmd.Parameters
                .AddWithValue("@STSVENDA", "A")
                .AddWithValue("@STSVENDA2", "D")
                .AddWithValue("@CODCLIENTE", sCodClien)
                If sCodCon <> "" Then
                    ' The appended conditions refer to TB_DADOS_VENDAS and V, so the text from
                    ' Total_Cliente must use those names and end where an AND can follow.
                    oSqlcmd.CommandText = oSqlcmd.CommandText & " AND TB_DADOS_VENDAS.COD_CONSUMIDOR = @CODCON "
                    .AddWithValue("@codcon", sCodCon)
                End If

                If sCodLoja <> String.Empty Then
                    ' Stores come as a comma-separated list. Each item is trimmed, stripped of
                    ' single quotes and bound as its own parameter, so only parameter names enter
                    ' the SQL text. Example: "'01', '02'" gives "IN (@codloja0, @codloja1)" with
                    ' values 01 and 02.
                    Dim aLojas() As String = sCodLoja.Split(","c)
                    Dim sParLojas As String = String.Empty
                    For iLoja As Integer = 0 To aLojas.Length - 1
                        If iLoja > 0 Then sParLojas = sParLojas & ", "
                        sParLojas = sParLojas & "@codloja" & iLoja
                        .AddWithValue("@codloja" & iLoja, aLojas(iLoja).Trim.Trim("'"c))
                    Next
                    oSqlcmd.CommandText = oSqlcmd.CommandText & " AND V.COD_LOJA IN (" & sParLojas & ") " & vbCrLf
                End If
            End With

            If oADO.GenericReadSql(dTotal, oSqlcmd, "Cliente", Nothing, True) Then
                Dim i As Integer = 0
                Dim dAuxTotal As Decimal
                dAuxTotal = 0 'Inicializa a variável
                ' With no due date and a non-negative rate and grace, each open sale ("A") gets
                ' interest from its sale date. Rows with status "D" are summed into decAVista and
                ' subtracted at TESTE2.
                If sDataVenc = "" OrElse sDataVenc Is String.Empty Then
                    If dCarencia >= 0 AndAlso dJuros >= 0 Then
                        For i = 0 To dTotal.Rows.Count - 1
                            dAuxTotal = 0
                            If dTotal.Rows(i).Item("STS_VENDA") = "A" Then
                                dAuxTotal = AtrasoVenda(sDataAtual, dJuros, dCarencia, dTotal.Rows(i).Item("VLR_PAGAMENTO"), dTotal.Rows(i).Item("DTA_HRA_VENDA")) ' Executa a Função para calcular o Atraso 
                            ElseIf dTotal.Rows(i).Item("STS_VENDA") = "D" Then
                                decAVista = decAVista + dTotal.Rows(i).Item("VLR_PAGAMENTO")
                            End If
                            dSoma = dSoma + dAuxTotal

                        Next
                        GoTo TESTE2
                    End If
                End If

                ' In this path the AtrasoPrazo result replaces dSoma and decAVista stays zero, so
                ' rows with status "D" are not subtracted.
                If sDataVenc IsNot String.Empty AndAlso sDataVenc IsNot "" AndAlso sDataAtual IsNot String.Empty AndAlso sDataAtual IsNot "" AndAlso DateDiff(DateInterval.Day, oData.SToD(sDataVenc), oData.SToD(sDataAtual)) > dCarencia Then
                    dAuxTotal = 0
                    If sCodCon = "" Then
                        AtrasoPrazo(sCodClien, dAuxTotal, dCarencia, sDataAtual, dJuros, sDataVenc) ' Executa a Função para calcular o Atraso
                    Else
                        AtrasoPrazo(sCodClien, dAuxTotal, dCarencia, sCodCon, sDataAtual, dJuros, sDataVenc) ' Executa a Função para calcular o Atraso
                    End If

                    dSoma = dAuxTotal
                Else
                    For i = 0 To dTotal.Rows.Count - 1
                        If dTotal.Rows(i).Item("STS_VENDA") = "A" Then
                            dSoma = dSoma + dTotal.Rows(i).Item("VLR_PAGAMENTO")
                        ElseIf dTotal.Rows(i).Item("STS_VENDA") = "D" Then
                            decAVista = decAVista + dTotal.Rows(i).Item("VLR_PAGAMENTO")
                        End If
                    Next
                End If

TESTE2:         decSaldo = dSoma - decAVista
                ' Format writes the decimal separator of the current culture and Val reads only
                ' ".", so the comma is replaced before parsing. Example: 1234.567 gives
                ' "001234.57" and then 1234.57.
                TotalCliente = Val(Format(decSaldo, "000000.00").Replace(",", "."))
                Exit Function
            Else
                Exit Function
            End If
        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro TotalCliente" & vbCrLf & ex.Message)
        End Try

    End Function

    'Procedimento é usado para verificação uma venda está em Atraso
    Function Atraso(ByVal dtDataAtual As String, ByVal dtDataVencimento As String, ByVal dJuros As Decimal, ByVal iDiasCare As Decimal _
                    , ByVal dValor As Decimal, Optional ByVal dtDataVenda As String = "", Optional Venda As Boolean = False) As Decimal
        Try
            AuxValor = 0 'Inicializa a variável
            'Verifica se a Data de Atual é maior que o Vencimento menos Carencia
            If dtDataVencimento IsNot String.Empty AndAlso dtDataVencimento <> "" AndAlso dtDataAtual IsNot String.Empty AndAlso dtDataAtual <> "" AndAlso Venda = False Then
                If DateDiff(DateInterval.Day, oData.CToD(dtDataVencimento), oData.CToD(dtDataAtual)) > iDiasCare Then
                    ' dJuros is a percentage per day over the days past the grace period, added to
                    ' the value. Example: 10 days late, grace 3, rate 0.2, value 100 gives (7 ×
                    ' 0.2 × 100) / 100 + 100 = 101.40.
                    AuxValor = ((DateDiff(DateInterval.Day, oData.CToD(dtDataVencimento), oData.CToD(dtDataAtual)) - iDiasCare) * dJuros * dValor) / 100 + dValor
                    Atraso = AuxValor
                    Exit Function
                End If
            End If
            'Verifica se a Data de Atual é maior que o Vencimento mais Carencia
            If (dtDataVencimento Is String.Empty OrElse dtDataVencimento = "") AndAlso Venda Then
                If DateDiff(DateInterval.Day, Date.Parse(dtDataVenda), Date.Parse(dtDataAtual)) > iDiasCare Then 'Verifica se a Data de Atual é maior que a Venda 
                    AuxValor = ((DateDiff(DateInterval.Day, Date.Parse(dtDataVenda), Date.Parse(dtDataAtual)) - iDiasCare) * dJuros * dValor) / 100 + dValor
                    Atraso = AuxValor
                    Exit Function
                End If

            End If

            ' When no rule applies or the grace period is not exceeded, the value comes back
            ' unchanged.
            Atraso = dValor
        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro TotalCliente- " & vbCrLf & ex.Message)
        End Try
    End Function

    'Procedimento é usado para verificação uma venda está em Atraso pegando a data da venda
    Function AtrasoVenda(ByVal dtFatat As String, ByVal dJuros As Decimal, ByVal iDiasCare As Decimal _
                    , ByVal dValor As Decimal, ByVal dtDataVenda As Date) As Decimal
        ' This overload is chosen when the last argument is a Date. Called with an Object from a
        ' DataRow, as in TotalCliente, the choice is made at run time from the value's type.
        Dim iDias As Integer = 0
        Try
            AuxValor = 0 'Inicializa a variável
            'Verifica Se Data Fiscal não Esta Nula
            If dtFatat IsNot String.Empty AndAlso dtFatat <> "" Then

                'Verifica se a Data Fiscal é maior que a Data da Venda mais a Carencia
                If DateDiff(DateInterval.Day, dtDataVenda, oData.SToD(dtFatat)) > iDiasCare Then
                    ' iDias is Integer, so a difference made fractional by the grace is rounded to
                    ' whole days.
                    iDias = DateDiff(DateInterval.Day, oData.CToD(oData.DToC(dtDataVenda)), oData.SToD(dtFatat)) - iDiasCare
                    AuxValor = (iDias * dJuros * dValor) / 100 + dValor
                    AtrasoVenda = AuxValor
                    Exit Function
                End If
            End If
            AtrasoVenda = dValor
        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro AtrasoVenda- " & vbCrLf & ex.Message)
        End Try
    End Function

    'Procedimento é usado para verificação uma venda está em Atraso pegando data de Vencimento
    Function AtrasoVenda(ByVal sDtFatat As String, ByVal dJuros As Decimal, ByVal iDiasCare As Decimal _
                    , ByVal dValor As Decimal, ByVal sDtVenc As String) As Decimal
        ' This overload is chosen when the last argument is a String; the days are counted from
        ' the due date sDtVenc.
        Dim iDias As Integer = 0
        Try
            AuxValor = 0 'Inicializa a variável
            'Verifica Se Data Fiscal não Esta Nula
            If sDtFatat IsNot String.Empty Then

                'Verifica se a Data Fiscal é maior que o Vencimento mais a Carencia
                If DateDiff(DateInterval.Day, oData.SToD(sDtVenc), oData.SToD(sDtFatat)) > iDiasCare Then
                    iDias = DateDiff(DateInterval.Day, oData.SToD(sDtVenc), oData.SToD(sDtFatat)) - iDiasCare
                    AuxValor = (iDias * dJuros * dValor) / 100 + dValor
                    AtrasoVenda = AuxValor 'Passa o valor retornado
                    Exit Function
                End If
            End If
            AtrasoVenda = dValor 'Retorna a passagem de valor
        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro AtrasoVenda- " & vbCrLf & ex.Message)
        End Try
    End Function

    'Procedimento recebe o valor total e verifica se possui parcelas anteriores a carencia e retorna o total calculado
    Sub AtrasoPrazo(ByVal sCodClien As String, ByRef dTotal As Decimal, ByVal dCarencia As Decimal, ByVal sCodCon As String _
                    , ByVal sDtAtual As String, ByVal dJuros As Decimal, Optional ByVal sdtVenc As String = Nothing, Optional ByVal dtDataDe As String = Nothing, Optional ByVal dtDataAte As String = Nothing)
        Dim oADO As New Conexao.ADOSeven.GenericSql
        Dim dtVendas As New DataTable
        Dim oData As New Auxiliares.Data
        Dim oAux As New Auxiliares.Auxiliar
        'Inicializar as variáveis
        dTotal = 0

        Try
            ' No connection is set here; the query runs on the connection the calling method
            ' already assigned to oSqlcmd.
            oSqlcmd.CommandText = ComandoTxt.Atraso_Prazo("A", dtDataDe, dtDataAte) 'Comando que traz a quantidade de dias de atraso 
            oSqlcmd.Parameters.Clear()

            With oSqlcmd.Parameters
                .AddWithValue("@STSVENDA", "A") 'Status das vendas para situações em Aberto
                .AddWithValue("@CODCONSUMIDOR", sCodCon)
                .AddWithValue("@CODCLIENTE", sCodClien)
                .AddWithValue("@meiopagto", "4")
                If dtDataDe IsNot Nothing AndAlso dtDataDe <> "" Then
                    .AddWithValue("@datade", dtDataDe)
                End If
                If dtDataAte IsNot Nothing AndAlso dtDataAte <> "" Then
                    .AddWithValue("@dataate", dtDataAte)
                End If
            End With

            If oADO.GenericReadSql(dtVendas, oSqlcmd, "Cliente", Nothing, True) Then
                For i As Integer = 0 To dtVendas.Rows.Count - 1
                    ' Without a due date, the grace period only decides whether interest applies,
                    ' and interest then counts every day since the sale. With a due date, the
                    ' grace days are subtracted first. Example: value 100, rate 0.2, grace 3, 10
                    ' days gives 102.00 from the sale date and 101.40 from the due date. Interest
                    ' is added only when dJuros is above zero, and it passes through FormatDec
                    ' with 2 places for each row before summing.
                    If sdtVenc Is Nothing OrElse sdtVenc.Trim = String.Empty Then
                        'Se a Data de Vencimento for nula verifica se a data atual menos a carencia é maior que a última compra
                        If DateDiff(DateInterval.Day, dtVendas.Rows(i)("dta_hra_venda"), Date.Parse(oData.SToD(sDtAtual))) > dCarencia AndAlso dJuros > 0 Then
                            'Pega o valor total somado ao valor 
                            dTotal += (dtVendas.Rows(i)("VLR_PAGAMENTO") + oAux.FormatDec((dtVendas.Rows(i)("VLR_PAGAMENTO") * (dJuros * DateDiff(DateInterval.Day, dtVendas.Rows(i)("dta_hra_venda"), Date.Parse(oData.SToD(sDtAtual))))) / 100, 2, True))
                        Else
                            dTotal += dtVendas.Rows(i)("VLR_PAGAMENTO")
                        End If

                    Else
                        'Se a Data de Vencimento for menor que a Data Atual e maior que o prazo determinado
                        If DateDiff(DateInterval.Day, Date.Parse(oData.SToD(sdtVenc)), Date.Parse(oData.SToD(sDtAtual))) > dCarencia AndAlso dJuros > 0 Then
                            dTotal += (dtVendas.Rows(i)("VLR_PAGAMENTO") + oAux.FormatDec((dtVendas.Rows(i)("VLR_PAGAMENTO") * (dJuros * (DateDiff(DateInterval.Day, Date.Parse(oData.SToD(sdtVenc)), Date.Parse(oData.SToD(sDtAtual))) - dCarencia))) / 100, 2, True))
                        Else
                            dTotal += dtVendas.Rows(i)("VLR_PAGAMENTO")
                        End If
                    End If

                Next
            End If
        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro AtrasoPrazo- " & vbCrLf & ex.Message)
        End Try
    End Sub

    'Procedimento recebe o valor total e verifica se possui parcelas anteriores a carencia e retorna o total calculado
    Sub AtrasoPrazo(ByVal sCodClien As String, ByRef dTotal As Decimal, ByVal dCarencia As Decimal, ByVal sDtAtual As String _
                    , ByVal dJuros As Decimal, Optional ByVal sdtVenc As String = Nothing, Optional ByVal dtDataDe As String = Nothing, Optional ByVal dtDataAte As String = Nothing)
        Dim oADO As New Conexao.ADOSeven.GenericSql
        Dim dtVendas As New DataTable
        Dim oData As New Auxiliares.Data
        Dim oAux As New Auxiliares.Auxiliar
        'Inicializar as variáveis
        dTotal = 0

        Try
            ' This overload filters by client only and passes neither the consumer nor @meiopagto.
            oSqlcmd.CommandText = ComandoTxt.Atraso_Prazo("B", dtDataDe, dtDataAte) 'Comando que traz a quantidade de dias de atraso 
            oSqlcmd.Parameters.Clear()

            With oSqlcmd.Parameters
                .AddWithValue("@STSVENDA", "A") 'Status das vendas para situações em Aberto
                .AddWithValue("@CODCLIENTE", sCodClien)
                If dtDataDe IsNot Nothing AndAlso dtDataDe <> "" Then
                    .AddWithValue("@datade", dtDataDe)
                End If
                If dtDataAte IsNot Nothing AndAlso dtDataAte <> "" Then
                    .AddWithValue("@dataate", dtDataAte)
                End If
            End With

            If oADO.GenericReadSql(dtVendas, oSqlcmd, "Cliente", Nothing, True) Then
                For i As Integer = 0 To dtVendas.Rows.Count - 1
                    ' Same rule as the overload above: from the sale date the grace only gates the
                    ' interest, while from the due date the grace days are subtracted.
                    If sdtVenc Is Nothing OrElse sdtVenc.Trim = String.Empty Then
                        'Se a Data de Vencimento for nula verifica se a data atual menos a carencia é maior que a última compra
                        If DateDiff(DateInterval.Day, dtVendas.Rows(i)("dta_hra_venda"), Date.Parse(oData.SToD(sDtAtual))) > dCarencia AndAlso dJuros > 0 Then
                            'Pega o valor total somado ao valor 
                            dTotal += (dtVendas.Rows(i)("VLR_PAGAMENTO") + oAux.FormatDec((dtVendas.Rows(i)("VLR_PAGAMENTO") * (dJuros * DateDiff(DateInterval.Day, dtVendas.Rows(i)("dta_hra_venda"), Date.Parse(oData.SToD(sDtAtual))))) / 100, 2, True))
                        Else
                            dTotal += dtVendas.Rows(i)("VLR_PAGAMENTO")
                        End If

                    Else
                        'Se a Data de Vencimento for menor que a Data Atual e maior que o prazo determinado
                        If DateDiff(DateInterval.Day, Date.Parse(oData.SToD(sdtVenc)), Date.Parse(oData.SToD(sDtAtual))) > dCarencia AndAlso dJuros > 0 Then
                            dTotal += (dtVendas.Rows(i)("VLR_PAGAMENTO") + oAux.FormatDec((dtVendas.Rows(i)("VLR_PAGAMENTO") * (dJuros * (DateDiff(DateInterval.Day, Date.Parse(oData.SToD(sdtVenc)), Date.Parse(oData.SToD(sDtAtual))) - dCarencia))) / 100, 2, True))
                        Else
                            dTotal += dtVendas.Rows(i)("VLR_PAGAMENTO")
                        End If
                    End If

                Next
            End If
        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro AtrasoPrazo- " & vbCrLf & ex.Message)
        End Try
    End Sub

    'Procedimento calcula a divisão de um valor por parcela retornando o valor da primeira e da segunda formatados 
    Sub CalculoParcelas(ByVal dValor As Decimal, ByRef sPvalor As String, ByRef sSValor As String, ByVal iParcela As Integer, Optional ByVal iCasas As Integer = 2)
        Try
            'Variáveis
            Dim decSegundaParcela As Decimal
            'Divide o valor pelos itens parcelados
            decSegundaParcela = (dValor / iParcela)
            'Trunca o valor da segunda parcela
            sSValor = oAux.Trunca(decSegundaParcela, 2)
            'formata o valor da segunda com 2 casas
            sSValor = oAux.FormatDec(decSegundaParcela.ToString, iCasas, True)
            'Soma o valor da primeira parcela eo atribui
            sPvalor = CStr(Val(sSValor.Replace(",", ".")) + (dValor - iParcela * (Val(sSValor.Replace(",", ".")))))
            sPvalor = oAux.FormatDec(sPvalor, iCasas, True)

            ' Both outputs leave with "." as the decimal separator, whatever the culture.
            sPvalor = sPvalor.Replace(",", ".")
            sSValor = sSValor.Replace(",", ".")

        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro CalculoParcelas- " & vbCrLf & ex.Message)
        End Try
    End Sub

    Public Shared Function GetDebitoSaldoCliente(ByVal codCliente As String, ByVal limiteCliente As Decimal, ByRef debitoCliente As String, ByRef saldoCliente As String, ByVal cn As Object) As Boolean
        Dim debito As Decimal = 0
        Dim adoGenericSql As New Conexao.ADOSeven.GenericSql
        Dim Auxiliar As New Auxiliares.Auxiliar

        Dim command As New Conexao.GenericCommand, dtDebito As New DataTable, CommandText As String = String.Empty
        Dim statusTitulo As String = "A"

        Try
            CommandText = ComandoTxt.Debito_Cliente("A")
            command.Parameters.Clear()
            command.CommandText = CommandText
            command.Connection = cn

            With command.Parameters
                .AddWithValue("@codCliente", codCliente)
                .AddWithValue("@statusTitulo", statusTitulo)
                .AddWithValue("@statusTitulo2", "S")
                .AddWithValue("@Statustitulo3", "E")
            End With
            If adoGenericSql.GenericReadSql(dtDebito, command, "Debito", Nothing, True) Then
                ' A NULL DEBITO counts as zero.
                debito = Diversos.GetValueDBNull(dtDebito.Rows(0)("DEBITO"), 0)
            End If

            CommandText = ComandoTxt.Debito_Cliente("B")
            ' Clearing the table keeps the rows of the first query out of the second result read
            ' through Rows(0).
            dtDebito.Clear()
            command.Parameters.Clear()
            command.CommandText = CommandText
            ' The second query runs on the shared generic connection, not on cn.
            command.Connection = Conexao.GenericCommand.GenericConnection

            With command.Parameters
                .AddWithValue("@codCliente", codCliente)
                .AddWithValue("@stsVenda", statusTitulo)
                .AddWithValue("@stsVenda2", "D")
                .AddWithValue("@flagFaturavel", "S")
            End With


            If adoGenericSql.GenericReadSql(dtDebito, command, "DEBITO", Nothing, True) Then
                debito = debito + Diversos.GetValueDBNull(dtDebito.Rows(0)("DEBITO"), 0)
            End If

            debitoCliente = Str(debito)
            ' Saldo is the limit minus the debit only when a limit is set, and it turns negative
            ' when the debit passes the limit. Example: limit 500 and debit 120.50 give 379.50.
            ' With no limit the saldo is "0".
            If limiteCliente > 0 Then
                saldoCliente = Str(limiteCliente - debito)
            Else
                saldoCliente = "0"
            End If

            debitoCliente = Auxiliar.FormatDec(debitoCliente, 2, True)
            saldoCliente = Auxiliar.FormatDec(saldoCliente, 2, True)
            Return True

        Catch ex As Exception
            ' On any failure both outputs become "?" and the function returns False.
            debitoCliente = "?"
            saldoCliente = "?"
            Return False
        End Try
    End Function

    ''' <summary>
    ''' There is no Try here, so errors from the query or from formatting reach the caller.
    ''' </summary>
    Public Shared Function GetDebitoSaldoDependente(ByVal codCliente As String, ByVal codDependente As String, ByVal LimiteDependente As Decimal, ByRef DebitoDependente As String, ByRef SaldoDependente As String, ByVal cn As Object) As Boolean
        Dim debitoDep As Decimal = 0
        Dim adoGenericSql As New Conexao.ADOSeven.GenericSql
        Dim Auxiliar As New Auxiliares.Auxiliar
        Dim command As New Conexao.GenericCommand, dtDebito As New DataTable, CommandText As String = String.Empty
        Dim statusTitulo As String = "A"

        CommandText = ComandoTxt.Debito_Dependente()

        command.Parameters.Clear()
        command.CommandText = CommandText
        command.Connection = cn
        With command.Parameters
            .AddWithValue("@codCliente", codCliente)
            .AddWithValue("@codConsumidor", codDependente)
            .AddWithValue("@stsVenda", statusTitulo)
            .AddWithValue("@stsVenda2", "D")
            .AddWithValue("@flagFaturavel", "S")
        End With
        If adoGenericSql.GenericReadSql(dtDebito, command, "DEBITO", Nothing, True) Then
            ' Returns are subtracted from the debit only when DEVOLUCAO is not NULL.
            If dtDebito.Rows(0)("DEVOLUCAO") Is DBNull.Value Then
                debitoDep = Diversos.GetValueDBNull(dtDebito.Rows(0)("DEBITO"), 0)
            Else
                debitoDep = Diversos.GetValueDBNull(dtDebito.Rows(0)("DEBITO"), 0) - Diversos.GetValueDBNull(dtDebito.Rows(0)("DEVOLUCAO"), 0)
            End If

        End If


        ' With no positive limit the saldo is "0", as for the client.
        If LimiteDependente > 0 Then
            SaldoDependente = Str(LimiteDependente - debitoDep)
        Else
            SaldoDependente = "0"
        End If
        DebitoDependente = Auxiliar.FormatDec(Str(debitoDep), 2, True)
        SaldoDependente = Auxiliar.FormatDec(SaldoDependente, 2, True)
        Return True

    End Function

    'Procedimento verfica os títulos e o seu valor que possuem em atraso 
    Function TituloTotal(ByVal sCodClien As String, ByVal sDtVencimento As String, ByVal sDtAtual As String, ByVal dJuros As Decimal _
                         , ByVal dCarencia As Decimal, Optional ByVal bSaldo As Boolean = True) As Decimal
        Dim dtTitulos As New DataTable
        Dim oADO As New Conexao.ADOSeven.GenericSql
        Dim dSoma As Decimal
        Dim dtTemp As Date
        'Inicializar as variáveis
        dSoma = 0

        Try
            If oSqlcmd.Connection Is Nothing Then
                oSqlcmd.Connection = Conexao.GenericCommand.GenericConnection
            End If
            oSqlcmd.CommandText = ComandoTxt.Titulo_Total("A") 'Comando que traz a quantidade de dias de atraso 
            oSqlcmd.Parameters.Clear()

            With oSqlcmd.Parameters
                .AddWithValue("@STSTITULOFINANCEIRO", "A") 'Status das vendas para situações em Aberto
                .AddWithValue("@CODESTADOTITULO", "S") 'Estado dos Títulos Confirmados
                .AddWithValue("@CODRELACIONADO", sCodClien)
            End With

            If oADO.GenericReadSql(dtTitulos, oSqlcmd, "Cliente", Nothing, True) Then
                If bSaldo = True Then 'Definer Se o Retorno Será Saldo ou Total

                    ' Removing "/" makes a blank masked date count as empty.
                    If Trim(sDtVencimento.Replace("/", "")) IsNot String.Empty AndAlso Trim(sDtVencimento.Replace("/", "")) <> "" Then
                        'Se a Data de Vencimento for menor que a Data Atual e maior que o prazo determinado
                        If DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) > dCarencia AndAlso dJuros > 0 Then
                            ' With interest, only the interest on saldo is added to total. Past
                            ' the grace with a zero rate, saldo itself is added, and within the
                            ' grace only total is returned. Example: saldo 200, total 500, 5 days
                            ' past grace, rate 0.1 gives 0.1 × 5 × 200 / 100 = 1.00 and a result
                            ' of 501.00.
                            dSoma = CType((dJuros * (DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) - dCarencia)) * (Val(dtTitulos.Rows(0)("saldo").ToString.Replace(",", "."))) / 100, Decimal)
                        ElseIf DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) > dCarencia Then
                            dSoma = Val(dtTitulos.Rows(0)("saldo").ToString.Replace(",", "."))
                        End If

                        dSoma = CType(dSoma + (Val(dtTitulos.Rows(0)("total").ToString.Replace(",", "."))), Decimal)
                    Else
                        dSoma = CType(Val(dtTitulos.Rows(0)("total").ToString.Replace(",", ".")), Decimal)
                        dtTitulos = New DataTable
                        ' Query "B" runs with the parameters still set for "A", since they are not
                        ' cleared.
                        oSqlcmd.CommandText = ComandoTxt.Titulo_Total("B")
                        If oADO.GenericReadSql(dtTitulos, oSqlcmd, "Cliente", Nothing, True) Then
                            For i As Integer = 0 To dtTitulos.Rows.Count - 1
                                dtTemp = dtTitulos.Rows(i)("DTA_TITULO_FINANCEIRO")
                                dtTemp = dtTemp.AddDays(dCarencia)
                                If dJuros > 0 AndAlso dtTemp < oData.CToD(sDtAtual) Then
                                    ' dtTemp.AddDays(-dCarencia) is the title date again, so days
                                    ' are counted from the title date minus the grace. Example:
                                    ' title 10 days old, grace 3, rate 0.2, valor_total 100 adds
                                    ' 0.2 × 7 × 100 / 100 = 1.40. Titles within the grace, or with
                                    ' a zero rate, add their full valor_total.
                                    dSoma += (dJuros * (DateDiff(DateInterval.Day, dtTemp.AddDays(-dCarencia), oData.CToD(sDtAtual)) - dCarencia)) * dtTitulos.Rows(i)("valor_total") / 100
                                Else
                                    dSoma += dtTitulos.Rows(i)("valor_total")
                                End If
                            Next
                        End If
                    End If
                    TituloTotal = dSoma
                    Exit Function
                Else
                    ' With bSaldo False, the first row's total is returned, or 0 when there are no
                    ' rows.
                    If dtTitulos.Rows.Count > 0 Then
                        TituloTotal = CType(dtTitulos.Rows(0)("total"), Decimal)
                        Exit Function
                    End If
                End If
            Else
                TituloTotal = 0
                Exit Function
            End If
            Exit Function
        Catch ex As Exception
            ' Any error, including reading Rows(0) from an empty result, is passed to the caller,
            ' as in the store overload.
            Throw New Exception("Erro TituloTotal- " & vbCrLf & ex.Message)
        End Try

    End Function

    'Procedimento verfica os títulos e o seu valor que possuem em atraso por loja
    Function TituloTotal(ByVal sCodClien As String, ByVal sDtVencimento As String, ByVal sDtAtual As String, ByVal dJuros As Decimal _
                         , ByVal dCarencia As Decimal, ByVal sCodLoja As String, ByVal bSaldo As Boolean) As Decimal
        Dim dtTitulos As New DataTable
        Dim oADO As New Conexao.ADOSeven.GenericSql
        Dim dSoma As Decimal
        Dim dtTemp As Date

        dSoma = 0

        Try
            ' The command keeps the connection a previous call left; the shared generic connection
            ' is used only when none is set.
            If oSqlcmd.Connection Is Nothing Then
                oSqlcmd.Connection = Conexao.GenericCommand.GenericConnection
            End If
            oSqlcmd.CommandText = ComandoTxt.Titulo_Total("C") 'Comando que traz a quantidade de dias de atraso 
            oSqlcmd.Parameters.Clear()

            With oSqlcmd.Parameters
                .AddWithValue("@STSTITULOFINANCEIRO", "A") 'Status das vendas para situações em Aberto
                .AddWithValue("@CODESTADOTITULO", "S") 'Estado dos Títulos Confirmados
                .AddWithValue("@CODRELACIONADO", sCodClien)
                .AddWithValue("@CODLOJA", sCodLoja)
            End With

            If oADO.GenericReadSql(dtTitulos, oSqlcmd, "Cliente", Nothing, True) Then
                If bSaldo = True Then 'Definer Se o Retorno Será Saldo ou Total
                    If Trim(sDtVencimento.Replace("/", "")) IsNot String.Empty AndAlso Trim(sDtVencimento.Replace("/", "")) <> "" Then
                        'Se a Data de Vencimento for menor que a Data Atual e maior que o prazo determinado
                        If DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) > dCarencia AndAlso dJuros > 0 Then
                            dSoma = CType((dJuros * (DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) - dCarencia)) * (Val(dtTitulos.Rows(0)("saldo").ToString.Replace(",", "."))) / 100, Decimal)
                        ElseIf DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) > dCarencia Then
                            dSoma = Val(dtTitulos.Rows(0)("saldo").ToString.Replace(",", "."))
                        End If

                        dSoma = CType(dSoma + (Val(dtTitulos.Rows(0)("total").ToString.Replace(",", "."))), Decimal)
                    Else
                        dSoma = CType(Val(dtTitulos.Rows(0)("total").ToString.Replace(",", ".")), Decimal)
                        dtTitulos = New DataTable()
                        ' Query "B" reuses the parameters set above, including @CODLOJA.
                        oSqlcmd.CommandText = ComandoTxt.Titulo_Total("B")
                        If oADO.GenericReadSql(dtTitulos, oSqlcmd, "Cliente", Nothing, True) Then
                            For i As Integer = 0 To dtTitulos.Rows.Count - 1
                                dtTemp = dtTitulos.Rows(i)("DTA_TITULO_FINANCEIRO")
                                dtTemp = dtTemp.AddDays(dCarencia)
                                If dJuros > 0 AndAlso dtTemp < oData.CToD(sDtAtual) Then
                                    dSoma += (dJuros * (DateDiff(DateInterval.Day, dtTemp.AddDays(-dCarencia), oData.CToD(sDtAtual)) - dCarencia)) * dtTitulos.Rows(i)("valor_total") / 100
                                Else
                                    dSoma += dtTitulos.Rows(i)("valor_total")
                                End If
                            Next
                        End If
                    End If
                    TituloTotal = dSoma
                    Exit Function
                Else
                    If dtTitulos.Rows.Count > 0 Then
                        TituloTotal = CType(dtTitulos.Rows(0)("total"), Decimal)
                        Exit Function
                    End If
                End If
            Else
                TituloTotal = 0
                Exit Function
            End If

            Exit Function
        Catch ex As Exception 'Throw the exception to the caller
            Throw ex
        End Try
    End Function

    'Procedimento verfica os títulos e o seu valor que possuem em atraso
    Function SaldoTotal(ByVal sCodClien As String, ByVal sDtVencimento As String, ByVal sDtAtual As String, ByVal dJuros As Decimal _
                         , ByVal dCarencia As Decimal) As Decimal
        Dim dtTitulos As New DataTable
        Dim oADO As New Conexao.ADOSeven.GenericSql
        Dim dSoma As Decimal
        Dim dtTemp As Date
        'Inicializar as variáveis
        dSoma = 0

        Try
            If oSqlcmd.Connection Is Nothing Then
                oSqlcmd.Connection = Conexao.GenericCommand.GenericConnection
            End If

            If Trim(sDtVencimento.Replace("/", "")) IsNot String.Empty AndAlso Trim(sDtVencimento.Replace("/", "")) <> "" Then
                oSqlcmd.CommandText = ComandoTxt.Saldo_Total("A") 'Comando que traz a quantidade de dias de atraso 
                With oSqlcmd.Parameters
                    .Clear()
                    .AddWithValue("@STSTITULOFINANCEIRO", "A") 'Status das vendas para situações em Aberto
                    .AddWithValue("@CODESTADOTITULO", "S") 'Estado dos Títulos Confirmados
                    .AddWithValue("@CODRELACIONADO", sCodClien)
                End With

                If oADO.GenericReadSql(dtTitulos, oSqlcmd, "Cliente", Nothing, True) Then
                    If DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) > dCarencia AndAlso dJuros > 0 Then
                        ' With interest past the grace, the result is only the interest on SALDO;
                        ' otherwise it is SALDO itself.
                        dSoma = CType((dJuros * (DateDiff(DateInterval.Day, oData.CToD(sDtVencimento), oData.CToD(sDtAtual)) - dCarencia)) * (Val(dtTitulos.Rows(0)("SALDO").ToString.Replace(",", "."))) / 100, Decimal)
                    Else
                        dSoma = CType(Val(dtTitulos.Rows(0)("SALDO").ToString.Replace(",", ".")), Decimal)
                    End If
                Else
                    dSoma = 0
                End If
            Else
                oSqlcmd.CommandText = ComandoTxt.Saldo_Total("B") 'Comando que traz a quantidade de dias de atraso 
                With oSqlcmd.Parameters
                    .Clear()
                    .AddWithValue("@STSTITULOFINANCEIRO", "A") 'Status das vendas para situações em Aberto
                    .AddWithValue("@CODESTADOTITULO", "S") 'Estado dos Títulos Confirmados
                    .AddWithValue("@CODRELACIONADO", sCodClien)
                End With
                If oADO.GenericReadSql(dtTitulos, oSqlcmd, "Cliente", Nothing, True) Then

                    For i As Integer = 0 To dtTitulos.Rows.Count - 1
                        dtTemp = dtTitulos.Rows(i)("DTA_TITULO_FINANCEIRO")
                        dtTemp = dtTemp.AddDays(dCarencia)
                        If dJuros > 0 AndAlso dtTemp < oData.CToD(sDtAtual) Then
                            dSoma += (dJuros * (DateDiff(DateInterval.Day, dtTemp.AddDays(-dCarencia), oData.CToD(sDtAtual)) - dCarencia)) * dtTitulos.Rows(i)("valor_total") / 100
                        Else
                            dSoma += dtTitulos.Rows(i)("valor_total")
                        End If
                    Next
                End If
            End If
            SaldoTotal = dSoma
        Catch ex As Exception 'Throw the exception to the caller
            Throw New Exception("Erro SaldoTotal- " & vbCrLf & ex.Message)
        End Try

    End Function

    'Procedimento é usado para verificação de vencimento dos títulos 
    Function VerificaVencimento(ByVal sCodClien As String, ByVal cConnection As SqlConnection _
                            , ByVal sDataVenc As String, ByVal sDataAtual As String, ByVal dJuros As Decimal, ByVal dCarencia As Decimal _
                            , Optional sCodCon As String = "", Optional sDtInicio As String = "", Optional sDtFinal As String = "") As Decimal
        'Variáveis
        Dim dSoma As Decimal
        Dim oADO As New Conexao.ADOSeven.GenericSql
        Dim dtTitulos As New DataTable
        Dim bContinua As Boolean
        'Inicializar as variáveis
        dSoma = 0
        bContinua = True

        Try
            ' The shared generic connection is set here and passed on to TotalCliente and
            ' TituloTotal.
            oSqlcmd.Connection = Conexao.GenericCommand.GenericConnection
            If sDataVenc <> String.Empty Then
                ' Sales are counted only when the due date is before the current date; otherwise
                ' only the titles below are added.
                If oData.SToD(sDataVenc) < oData.SToD(sDataAtual) Then 'Verifica se a data de vencimento é menor que a Atual

                    ' A due date before sDtInicio or after sDtFinal is left out, and dates on the
                    ' bounds are included.
                    If sDtInicio <> "" AndAlso oData.SToD(sDataVenc) < oData.SToD(sDtInicio) Then
                        bContinua = False
                    End If

                    If sDtFinal <> "" Then
                        If bContinua AndAlso oData.SToD(sDataVenc) > oData.SToD(sDtFinal) Then
                            bContinua = False
                        End If
                    End If
                    If bContinua Then
                        dSoma = TotalCliente(sCodClien, oSqlcmd.Connection, sDataVenc, sDataAtual, dJuros, dCarencia, sCodCon) 'Pego total em atraso
                    End If

                End If
                'Fim se Vencimento menor que Atual
            Else
                'Se a Data de Vencimento é Nula e Ou menor que zero
                If sDataVenc = String.Empty AndAlso dJuros >= 0 AndAlso dCarencia >= 0 Then
                    oSqlcmd.CommandText = ComandoTxt.Verifica_Vencimento(sDtInicio, sDtFinal)
                    With oSqlcmd.Parameters
                        .Clear()
                        .AddWithValue("@STATUS", "A") 'Status das vendas para situações em Aberto
                        .AddWithValue("@CODCLI", sCodClien) 'Código do Cliente
                        If sCodCon <> "" Then
                            oSqlcmd.CommandText = oSqlcmd.CommandText & " AND COD_CONSUMIDOR = @CODCON "
                            .AddWithValue("@codcon", sCodCon)
                        End If
                    End With
                    If oADO.GenericReadSql(dtTitulos, oSqlcmd, "Data", Nothing, True) Then
                        ' With no due date, the total is taken only when the oldest open sale is
                        ' older than the grace period. A NULL minimum means there is no open sale.
                        If dtTitulos.Rows.Count > 0 AndAlso dtTitulos.Rows(0)("DATAMIN") Is DBNull.Value = False AndAlso DateDiff(DateInterval.Day, dtTitulos.Rows(0)("DATAMIN"), oData.SToD(sDataAtual)) > dCarencia Then
                            dSoma = TotalCliente(sCodClien, oSqlcmd.Connection, sDataVenc, sDataAtual, dJuros, dCarencia, sCodCon) 'Pego total em atraso
                        End If

                    End If
                End If
            End If
            'Verifica os Titulos Financeiros
            If sCodCon = "" Then
                ' TituloTotal parses dates with CToD, so they are converted with SToC first.
                dSoma += TituloTotal(sCodClien, oData.SToC(sDataVenc), oData.SToC(sDataAtual), dJuros, dCarencia) ' Verifica o Total de Titulos Menos o Total de Saldos
            End If

            VerificaVencimento = dSoma 'Retorna Valor
            Exit Function
        Catch ex As Exception
            ' -9999 marks an error, and callers must test for it before using the value as an
            ' amount.
            VerificaVencimento = -9999 'Retorna Valor se tiver erro
        End Try

    End Function

End Class
