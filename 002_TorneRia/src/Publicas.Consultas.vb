' Runs the customer queries and writes used by the sales and title flows. Each query takes SQL
' text from Comandotxt, adds clauses and named parameters on a GenericCommand, and lets
' GenericSql.GenericReadSql fill a DataTable. Scalar results are then read from row 0 into ByRef
' outputs. Some methods take the connection as an argument, while others use the shared
' Conexao.GenericCommand.GenericConnection. Customer totals are built in two steps:
' GetVendaCliente lists the customer's sales, then PegaDscVenda or GetVlrVenda is run once per
' sale and the results are summed. GravaTitulo inserts one title installment, and GravaTxtCanc
' appends one separator-delimited line to an open file.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports Auxiliares.Data
Imports Auxiliares.SFiles
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand

#End Region

Partial Public Module Publicas
#Region "Variáveis Publicas usadas na Construção SQL"

#End Region

#Region "Sub/Funções"

    ''' <summary>
    ''' Finds the customer and consumer codes of one sale in a store. With bDtaExata True,
    ''' DTA_HRA_VENDA must equal dtaHraVenda exactly. Otherwise any sale in a one-day window
    ''' starting at dtaHraVenda matches. On a successful read only the first row is used, and the
    ''' ByRef codes are left untouched when the method returns False.
    ''' </summary>
    Public Function GetClienteNroVenda(nroVenda As String, dtaHraVenda As String, codLoja As String, ByRef oConnection As Object,
                                       ByRef codCliente As String, ByRef CodConsumidor As String, Optional bDtaExata As Boolean = True) As Boolean
        Dim dta_Hra As Date = Nothing
        Dim sCmd As String = String.Empty
        Dim oSqlSeven As GenericSql = New GenericSql()
        Dim ojData As New Auxiliares.Data
        Dim oCD As GenericCommand = New GenericCommand()
        Dim oTable As DataTable = New DataTable()

        sCmd = Comandotxt.Cliente_Venda("A")
        If bDtaExata = True Then
            sCmd = sCmd & " And DTA_HRA_VENDA=@dtaHraVenda "
            oCD.Parameters.AddWithValue("@dtaHraVenda", dtaHraVenda)
        Else
            ' The upper bound is found by parsing the text with SToD, adding one day and
            ' formatting it back with DToS. For example, a start on 10 March gives an exclusive
            ' bound on 11 March, so every time later on 10 March still matches.
            dta_Hra = ojData.SToD(dtaHraVenda)
            dta_Hra = dta_Hra.AddDays(1)
            sCmd = sCmd & " And DTA_HRA_VENDA>=@dtaHraVenda And DTA_HRA_VENDA<@dtaHraVenda2 "
            oCD.Parameters.AddWithValue("@dtaHraVenda", dtaHraVenda)
            oCD.Parameters.AddWithValue("@dtaHraVenda2", ojData.DToS(dta_Hra))
        End If
        oCD.CommandText = sCmd
        oCD.Connection = oConnection
        oCD.Parameters.AddWithValue("@nroVenda", nroVenda)
        oCD.Parameters.AddWithValue("@codLoja", codLoja)

        ' The two ByRef codes are only assigned after a successful read, and they come from the
        ' first returned row.
        If oSqlSeven.GenericReadSql(oTable, oCD, "CLIENTE", Nothing, True) Then
            codCliente = oTable.Rows(0).Item("COD_CLIENTE")
            CodConsumidor = oTable.Rows(0).Item("COD_CONSUMIDOR")
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Sums the discount of every sale the customer has with status "A", using PegaDscVenda with
    ''' oPago False. If the customer has no such sales, dDesconto stays 0 and the method still
    ''' returns True.
    ''' </summary>
    Public Function GetDscTodasVendas(codCliente As String, ByRef dDesconto As Decimal) As Boolean
        Dim oTable As DataTable = New DataTable
        Dim i As Integer = 0
        Dim dValor As Decimal = 0
        Dim oSqlCmd As New GenericCommand
        Dim oSqlSeven As New GenericSql
        Try
            ' One command and one GenericSql are bound once here and reused for every sale. This
            ' works because PegaDscVenda clears the parameters on each call.
            oSqlCmd.Connection = Conexao.GenericCommand.GenericConnection
            dDesconto = 0
            If GetVendaCliente(codCliente, "A", oTable) > 0 Then
                For i = 0 To oTable.Rows.Count - 1
                    ' dValor is reset on every pass because PegaDscVenda leaves it untouched when
                    ' no row comes back. A sale with no discount row therefore adds 0 instead of
                    ' repeating the previous value.
                    dValor = 0
                    PegaDscVenda(codCliente, CType(oTable.Rows(i).Item("NRO_VENDA"), String), CType(oTable.Rows(i).Item("COD_LOJA"), String), dValor, oSqlCmd, oSqlSeven, False)
                    dDesconto = dDesconto + dValor
                Next
            End If
            GetDscTodasVendas = True
        Catch ex As Exception
            Throw New Exception("Erro GetDscTodasVendas - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the DESCONTO column of one sale into dDesconto, with DBNull turned into 0. oPago True
    ''' selects query text "A" ordered by sale number; False selects text "B". A non-empty
    ''' codconsumidor adds a consumer filter to either text. The method returns False and leaves
    ''' dDesconto as it was when no row is read.
    ''' </summary>
    Public Function PegaDscVenda(codCliente As String, nroVenda As String, sCodLoja As String, ByRef dDesconto As Decimal,
                             oSqlCMD As GenericCommand, oAdoSeven As GenericSql, Optional oPago As Boolean = False, Optional codconsumidor As String = "") As Boolean
        Dim sCmd As String = String.Empty
        Dim oTable As DataTable = New DataTable
        PegaDscVenda = False
        Try
            If oPago = True Then
                sCmd = Comandotxt.Desconto_Venda("A")
                If codconsumidor <> "" Then
                    sCmd = sCmd + " And TB_DADOS_VENDAS.Cod_consumidor = @codconsumidor "
                End If
                sCmd = sCmd + "order by TB_VENDAS.NRO_VENDA "
            Else
                sCmd = Comandotxt.Desconto_Venda("B")
                If codconsumidor <> "" Then
                    sCmd = sCmd & "And COD_CONSUMIDOR=@codconsumidor "
                End If
            End If
            oSqlCMD.CommandText = sCmd
            ' The command may arrive reused from an earlier call, so old parameters are removed
            ' before the new ones are bound.
            oSqlCMD.Parameters.Clear()
            oSqlCMD.Parameters.AddWithValue("@codCliente", codCliente)
            oSqlCMD.Parameters.AddWithValue("@CODLOJA", sCodLoja)
            ' The consumer parameter is only added when the matching filter was appended above, so
            ' the SQL and its parameters stay in step.
            If codconsumidor <> "" Then oSqlCMD.Parameters.AddWithValue("@codconsumidor", codconsumidor)
            oSqlCMD.Parameters.AddWithValue("@nroVenda", nroVenda)
            ' The same sale number is bound under two names, so the query text may refer to either
            ' @nroVenda or @NROMOVIMENTACAO.
            oSqlCMD.Parameters.AddWithValue("@NROMOVIMENTACAO", nroVenda)
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "DESCONTO", Nothing, True) Then
                dDesconto = GetValueDBNull(oTable.Rows(0).Item("DESCONTO"), 0)
                PegaDscVenda = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro PegaDscVenda - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads the discount of one sale by store, sale number and sale date, using query text "D".
    ''' DBNull becomes 0, and dDesconto is only written when a row is read.
    ''' </summary>
    Public Function PegaDesc(sdtVenda As String, nroVenda As String, sCodLoja As String, ByRef dDesconto As Decimal,
                             oSqlCMD As GenericCommand, oAdoSeven As GenericSql) As Boolean
        Dim sCmd As String = String.Empty
        Dim oTable As DataTable = New DataTable
        PegaDesc = False
        Try
            sCmd = Comandotxt.Desconto_Venda("D")
            oSqlCMD.CommandText = sCmd
            oSqlCMD.Parameters.Clear()
            oSqlCMD.Parameters.AddWithValue("@CODLOJA", sCodLoja)
            oSqlCMD.Parameters.AddWithValue("@NROMOVIMENTACAO", nroVenda)
            oSqlCMD.Parameters.AddWithValue("@DTAMOVIMENTACAO", sdtVenda)
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "DESCONTO", Nothing, True) Then
                dDesconto = GetValueDBNull(oTable.Rows(0).Item("DESCONTO"), 0)
                PegaDesc = True
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Fills the caller's oTable with the customer's address rows from the given connection.
    ''' Returns whether GenericReadSql succeeded.
    ''' </summary>
    Public Function GetEnderecoCliente(codCliente As String, Connection As Object, ByRef oTable As DataTable) As Boolean
        Dim sqlSeven As GenericSql = New GenericSql()
        Dim oCD As GenericCommand = New GenericCommand()
        oCD.Connection = Connection
        oCD.CommandText = Comandotxt.Cliente_Endereco()
        oCD.Parameters.AddWithValue("@codCliente", codCliente)

        If sqlSeven.GenericReadSql(oTable, oCD, "Endereco", Nothing, True) Then _
    Return True
        Return False
    End Function

    ''' <summary>
    ''' Looks up the title number of a sale by customer, consumer and sale number. NroTitulo is only
    ''' set when the read succeeds, and it comes from the first row.
    ''' </summary>
    Public Function GetNroTituloVenda(codCliente As String, codConsumidor As String, nroVenda As String, oConnection As Object, Optional ByRef NroTitulo As String = "") As Boolean
        Dim sCmd As String = String.Empty
        Dim oSqlSeven As GenericSql = New GenericSql()
        Dim oCD As GenericCommand = New GenericCommand()
        Dim oTable As DataTable = New DataTable()

        sCmd = Comandotxt.Titulo_Venda("A")
        oCD.CommandText = sCmd
        oCD.Connection = oConnection
        oCD.Parameters.AddWithValue("@codCliente", codCliente)
        oCD.Parameters.AddWithValue("@codConsumidor", codConsumidor)
        oCD.Parameters.AddWithValue("@nroVenda", nroVenda)

        If oSqlSeven.GenericReadSql(oTable, oCD, "VENDA", Nothing, True) Then
            GetNroTituloVenda = True
            NroTitulo = oTable.Rows(0).Item("NRO_TITULO")
        Else
            Return False
        End If
    End Function

    Public Function GetObsCli(codCliente As String, cn As Object, ByRef Table As DataTable) As Boolean
        Dim oSqlSeven As GenericSql = New GenericSql
        Dim Cmd As GenericCommand = New GenericCommand
        Dim Sql As String
        Try
            Sql = Comandotxt.Cliente_Obs("A")
            Cmd.CommandText = Sql
        Catch ex As Exception
            Throw New Exception("Erro GetObsCli - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the observation text of one type for a customer over the shared connection. sTexto
    ''' gets the first row's TEXTO converted with ToString and is left unchanged when nothing is
    ''' read.
    ''' </summary>
    Public Function GetObsCli(codCliente As String, codTipoObs As String, ByRef sTexto As String) As Boolean
        Dim oSqlSeven As GenericSql = New GenericSql()
        Dim oSqlCmd As GenericCommand = New GenericCommand()
        Dim oTable As DataTable = New DataTable()
        Dim sSql As String = String.Empty

        GetObsCli = False
        Try
            sSql = Comandotxt.Cliente_Obs("B")
            oSqlCmd.Connection = GenericCommand.GenericConnection
            oSqlCmd.CommandText = sSql
            oSqlCmd.Parameters.AddWithValue("@codCliente", codCliente)
            oSqlCmd.Parameters.AddWithValue("@codTipoObs", codTipoObs)
            If oSqlSeven.GenericReadSql(oTable, oSqlCmd, "OBS", Nothing, True) Then
                sTexto = oTable.Rows(0).Item("TEXTO").ToString
                GetObsCli = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro GetObsCli - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills oTable with the customer's observations using query text "C" on the given connection.
    ''' Any failure is rethrown with a message that starts with the method name.
    ''' </summary>
    Public Function GetObservacaoCliente(codCliente As String, Connection As Object, ByRef oTable As DataTable) As Boolean
        Dim oSqlSeven As GenericSql = New GenericSql
        Dim oSqlCmd As GenericCommand = New GenericCommand

        Try
            oSqlCmd.Connection = Connection
            oSqlCmd.CommandText = Comandotxt.Cliente_Obs("C")
            oSqlCmd.Parameters.AddWithValue("@codCliente", codCliente)

            If oSqlSeven.GenericReadSql(oTable, oSqlCmd, "Observacao", Nothing, True) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Throw New Exception("Erro GetObservacaoCliente - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lists the products the customer bought into oTable, newest sale first. It can also be
    ''' limited to one dependent, and the return value is GenericReadSql's own result.
    ''' </summary>
    Public Function GetProdCliente(codCliente As String, codDependente As String, ByRef oTable As DataTable) As Boolean
        Dim sCmd As String = String.Empty
        Dim oCmd As GenericCommand = New GenericCommand()
        Dim oSqlSeven As GenericSql = New GenericSql()
        Try
            GetProdCliente = False
            sCmd = Comandotxt.Cliente_Produto()
            ' The dependent filter is appended before the Order By clause so that ordering stays
            ' the last clause. An empty codDependente leaves out both the filter and its
            ' parameter.
            If codDependente <> String.Empty Then
                sCmd = sCmd & " And COD_CONSUMIDOR=@codDependente"
                oCmd.Parameters.AddWithValue("@codDependente", codDependente)
            End If
            sCmd = sCmd & " Order By DTA_HRA_VENDA DESC"

            oCmd.CommandText = sCmd
            oCmd.Connection = Conexao.GenericCommand.GenericConnection
            oCmd.Parameters.AddWithValue("@codCliente", codCliente)
            GetProdCliente = oSqlSeven.GenericReadSql(oTable, oCmd, "PRODUTOS", Nothing, True)
        Catch ex As Exception
            Throw New Exception("Erro GetProdCliente - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Fills both customer totals in turn: the summed discount first, then the summed sale value.
    ''' </summary>
    Public Function GetValoresTodasVendas(codCliente As String, ByRef dDesconto As Decimal, ByRef dValorTotal As Decimal) As Boolean
        GetDscTodasVendas(codCliente, dDesconto)
        GetVlrTodasVendas(codCliente, dValorTotal)
    End Function

    ''' <summary>
    ''' Returns sConteudo unless it is DBNull.Value, in which case sDefault is returned. IIf
    ''' evaluates both arguments, and callers that read decimals pass 0 so the result converts on
    ''' assignment.
    ''' </summary>
    Public Function GetValueDBNull(sConteudo As Object, Optional sDefault As Object = "") As Object
        Try
            Return IIf(sConteudo IsNot DBNull.Value, sConteudo, sDefault)
        Catch ex As Exception
            Throw New Exception("GetValueDBNull" + vbCrLf + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns oConteudo, or oDefault when it is Nothing. Any exception also yields oDefault
    ''' instead of propagating.
    ''' </summary>
    Public Function GetValueNothing(oConteudo As Object, Optional oDefault As Object = "") As Object
        Try
            Return IIf(oConteudo IsNot Nothing, oConteudo, oDefault)
        Catch ex As Exception
            Return oDefault
        End Try
    End Function

    ''' <summary>
    ''' Loads the customer's sales with the given status into oTable and returns the row count. The
    ''' result is 0 when the read fails.
    ''' </summary>
    Public Function GetVendaCliente(codCliente As String, statusVenda As Char, ByRef oTable As DataTable) As Integer
        Dim sCmd As String = String.Empty
        Dim oSqlSeven As GenericSql = New GenericSql()
        Dim oCD As GenericCommand = New GenericCommand()
        Try
            GetVendaCliente = 0
            sCmd = Comandotxt.Cliente_Venda("B")
            oCD.Connection = Conexao.GenericCommand.GenericConnection
            oCD.CommandText = sCmd
            oCD.Parameters.AddWithValue("@codCliente", codCliente)
            oCD.Parameters.AddWithValue("@statusVenda", statusVenda)
            ' The table is emptied first so that a caller reusing it never sees rows from an
            ' earlier customer.
            oTable.Clear()
            If oSqlSeven.GenericReadSql(oTable, oCD, "VENDA", Nothing, True) Then
                GetVendaCliente = oTable.Rows.Count

            End If
        Catch ex As Exception
            Throw New Exception("Erro GetVendaCliente - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sums VLR_VENDA over every status "A" sale of the customer. The total is reset to 0 first, so
    ''' a customer with no sales returns True with 0.
    ''' </summary>
    Public Function GetVlrTodasVendas(codCliente As String, ByRef dValorTotal As Decimal) As Boolean
        Dim oTable As DataTable = New DataTable
        Dim i As Integer = 0
        Dim dValor As Decimal = 0

        Try
            dValorTotal = 0
            If GetVendaCliente(codCliente, "A", oTable) > 0 Then
                For i = 0 To oTable.Rows.Count - 1
                    ' dValor is reset on every pass because GetVlrVenda leaves it unchanged when a
                    ' sale has no row. That sale then contributes 0.
                    dValor = 0
                    GetVlrVenda(codCliente, oTable.Rows(i).Item("NRO_VENDA"), dValor)
                    dValorTotal = dValorTotal + dValor
                Next
            End If
            GetVlrTodasVendas = True
        Catch ex As Exception
            Throw New Exception("Erro GetVlrTodasVendas - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the value of one customer sale, with DBNull turned into 0. It reports False and leaves
    ''' dValor as it was when nothing is read.
    ''' </summary>
    Public Function GetVlrVenda(codCliente As String, nroVenda As String, ByRef dValor As Decimal)
        Dim sCmd As String = String.Empty
        Dim oTable As DataTable = New DataTable
        Dim oSqlSeven As GenericSql = New GenericSql()
        Dim oCD As GenericCommand = New GenericCommand()
        GetVlrVenda = False
        Try

            sCmd = Comandotxt.Cliente_Venda("C")
            oCD.Connection = Conexao.GenericCommand.GenericConnection
            oCD.CommandText = sCmd
            oCD.Parameters.AddWithValue("@codCliente", codCliente)
            oCD.Parameters.AddWithValue("@nroVenda", nroVenda)
            If oSqlSeven.GenericReadSql(oTable, oCD, "VENDA", Nothing, True) Then
                dValor = GetValueDBNull(oTable.Rows(0).Item("VLR_VENDA"), 0)
                GetVlrVenda = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro GetVlrVenda - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inserts one installment of a title on the shared connection. iParcela and iParcelaAtual are
    ''' bound as the installment count and the current installment number. The method returns the
    ''' result of GenericExecSqlNonQuery.
    ''' </summary>
    Public Function GravaTitulo(oTitulo As Publicas.Titulo, iParcela As Integer, iParcelaAtual As Integer) As Boolean
        Dim sCmd As String = String.Empty
        Dim oSqlCmd As GenericCommand = New GenericCommand
        Dim oGenericSql As GenericSql = New GenericSql
        Try
            GravaTitulo = False
            sCmd = Comandotxt.Inserir_Titulo_Parametro
            oSqlCmd.Parameters.Clear()
            oSqlCmd.CommandText = sCmd

            oSqlCmd.Connection = Conexao.GenericCommand.GenericConnection
            ' For state "T", interest and surcharge are taken out of valorTotal and the discount
            ' is added back before binding. For example, total 110, interest 5, surcharge 3 and
            ' discount 2 gives 110 - 5 - 3 + 2 = 104.
            If oTitulo.codEstTit = "T" Then
                oTitulo.valorTotal = (oTitulo.valorTotal - oTitulo.ValorJuros) - oTitulo.ValorAcrescimo + oTitulo.ValorDesconto
            End If
            With oSqlCmd.Parameters
                .AddWithValue("@nroTituloFinanceiro", oTitulo.nroTitulo)
                .AddWithValue("@DTATITULOFINANCEIRO", oTitulo.dtaGeracao)
                .AddWithValue("@dtaVencimento", oTitulo.dtaVenc)
                .AddWithValue("@dtaPagamento", oTitulo.dtaPgt)
                .AddWithValue("@CODRELACIONADO", oTitulo.codCliente)
                ' A missing cash register is sent as DBNull.Value, so the parameter is still
                ' bound.
                If oTitulo.codCaixa IsNot Nothing Then
                    .AddWithValue("@codCaixa", oTitulo.codCaixa)
                Else
                    .AddWithValue("@codCaixa", DBNull.Value)
                End If
                .AddWithValue("@valorpagamento", oTitulo.valorPgt)
                .AddWithValue("@VALORTITULO", oTitulo.valorTotal)
                .AddWithValue("@valorEncargos", oTitulo.valorEncargo)
                .AddWithValue("@valorAcrescimo", oTitulo.ValorAcrescimo)
                .AddWithValue("@valorDesconto", oTitulo.ValorDesconto)
                .AddWithValue("@flagAtualizado", oTitulo.flagAtualizado)
                .AddWithValue("@observacao", oTitulo.observacao)
                .AddWithValue("@codEstadoTitulo", oTitulo.codEstTit)
                .AddWithValue("@nroTituloGerado", oTitulo.NroTituloGerado)
                .AddWithValue("@statusTitulo", oTitulo.Statustitulo)
                .AddWithValue("@valorJuros", oTitulo.ValorJuros)
                .AddWithValue("@codConsumidor", oTitulo.CodConsumidor)
                .AddWithValue("@CODLOJA", oTitulo.codLojaGeracao)
                ' The financial flag "C" and account flag "R" are fixed for every title written
                ' here, and observacao is bound under two names.
                .AddWithValue("@FLGTITULOFINANCEIRO", "C")
                .AddWithValue("@DSCOBSERVACAO", oTitulo.observacao)
                .AddWithValue("@FLGCTA", "R")
                .AddWithValue("@DTAEMISSAO", oTitulo.dtaGeracao)
                .AddWithValue("@NROPARCELA", iParcela)
                .AddWithValue("@NROPARCELAATUAL", iParcelaAtual)
            End With

            Return oGenericSql.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True)
        Catch ex As Exception
            Throw New Exception("Erro GravaTitulo - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Appends one cancellation record to fs: "A" plus sFunc, then the sale's fields joined by
    ''' cstSepEnv, ending with a separator and CRLF. Any exception is swallowed and reported as
    ''' False.
    ''' </summary>
    Public Function GravaTxtCanc(ListaVenda As Publicas.Venda, sFunc As String, sStReg As String, fs As FileStream)
        Try
            osFile.AddText(fs, "A" + sFunc & cstSepEnv & ListaVenda.sCodConsumidor & cstSepEnv & ListaVenda.sCodCliente & cstSepEnv & ListaVenda.sNroVenda &
                               cstSepEnv & ListaVenda.sDtaHraVenda & cstSepEnv & ListaVenda.sCodLoja & cstSepEnv &
                               sStReg & ListaVenda.sCodDependente & cstSepEnv & ListaVenda.sCodDepDep & cstSepEnv & vbCrLf)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region


End Module
