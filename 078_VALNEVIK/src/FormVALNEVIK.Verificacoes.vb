Imports System.Data.SqlClient

Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports ImpressoraFiscal
Imports Integracao

Imports clseCommerce

Imports System.Xml.Serialization


Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

#Region "Declarações"


#End Region

#Region "Métodos"

    ''' <summary>
    ''' Método que verifica as configurações de comissão.
    ''' </summary>
    ''' <param name="strComissao">Estrutura com os dados da comissão.</param>
    ''' <param name="strItem">Estrutura com os itens a analisar.</param>
    ''' <param name="sCliente">Cliente da venda.</param>
    ''' <param name="sCodCartao">Código da Operadora do Cartão</param>
    ''' <remarks></remarks>
    Private Sub VerComissao(ByRef strComissao As ClassEstrutura.TB_ITENS_COMISSAO,
                            ByVal strItem As ClassEstrutura.TB_ITENS_MOVIMENTACAO,
                            ByVal sCliente As String,
                            ByVal sCodCartao As String)

        'percentual de desconto.
        Dim dPerDesc As Decimal

        'desconto
        Dim dDesconto As Decimal

        'desconto maior
        Dim dDescontoMaior As Decimal

        'string de comparação
        Dim sString As String = ""

        'data table.
        Dim dtTabela As New DataTable

        Try

            'verifica as configurações de comissao.
            With _strApoComissao
                ' All settings are read once and cached in _strApoComissao. While bVerifica stays
                ' True, later items reuse these values without reading the configuration again.
                If Not .bVerifica Then

                    'quantidade.
                    .sQtd = String.Empty
                    Configuracao(Me, "COMISSAO", "Produto x Quantidade",
                                 .sQtd, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'define a taxa.
                    .sTaxa = String.Empty
                    Configuracao(Me, "Comissao", "Taxa da Venda em Cartao",
                                 .sTaxa, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'define as parcelas a receber.
                    .sCartao = String.Empty
                    Configuracao(Me, "Comissao", "Data da Venda em Cartao",
                                 .sCartao, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'define o responsavel.
                    .sResponsavel = String.Empty
                    Configuracao(Me, "Comissao", "Responsavel por Total",
                                 .sResponsavel, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'comissão sobre promocao.
                    .sSobre = String.Empty
                    Configuracao(Me, "Comissao", "Comissao Sobre Promocao",
                                 .sSobre, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'define as forma de pagamento.
                    .sPagamento = String.Empty
                    Configuracao(Me, "Comissao", "Formas de Pagamento",
                                 .sPagamento, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'margem de produto.
                    .sMargem = String.Empty
                    Configuracao(Me, "Comissao", "Margem de Produto",
                                 .sMargem, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'diferenciada pelo desconto.
                    .sDiferenciada = String.Empty
                    Configuracao(Me, "Comissao", "Diferenciada Pelo Desconto",
                                 .sDiferenciada, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'enderecto do produto.
                    .sEndereco = String.Empty
                    Configuracao(Me, "Comissao", "Endereco de Produto",
                                 .sEndereco, ConfiguracaoEnum.Inteiro,
                                 String.Empty,
                                 sCodLoja,
                                 TipoConexao.SQLSERVER, "R")

                    'margem de produto.
                    .dtMargem = New DataTable
                    LerSecao(Me, "Comissao - Margem", .dtMargem, ConfiguracaoEnum.TabelaMemoria,
                                    String.Empty,
                                    sCodLoja,
                                    TipoConexao.SQLSERVER)

                    'diferenciada pelo desconto.
                    .dtDesconto = New DataTable
                    LerSecao(Me, "Comissao - Desconto", .dtDesconto, ConfiguracaoEnum.TabelaMemoria,
                                  String.Empty,
                                  sCodLoja,
                                  TipoConexao.SQLSERVER)

                    'enderecto do produto.
                    .dtEndereco = New DataTable
                    LerSecao(Me, "Comissao - Endereco", .dtEndereco, ConfiguracaoEnum.TabelaMemoria,
                                  String.Empty,
                                  sCodLoja,
                                  TipoConexao.SQLSERVER)

                    ' The flag is set only after every read has returned. If any read throws, the
                    ' next call reads everything again.
                    .bVerifica = True

                End If
            End With 'fim-.strApoComissao

            ' These flags are copied to every commission entry, whether or not any rule below
            ' applies.
            strComissao.sDSC_FORMA_PAGTO = _strApoComissao.sPagamento

            strComissao.sFLG_CARTAO = _strApoComissao.sCartao

            strComissao.sFLG_PRODUTO_QUANTIDADE = _strApoComissao.sQtd

            strComissao.sFLG_SOBRE_PROMOCAO = _strApoComissao.sSobre

            strComissao.sFLG_TAXA_CARTAO = _strApoComissao.sTaxa

            ' Each DSC_VALOR row reads "low;high;percent", and both ends of the range are
            ' inclusive. The first row whose range contains the value wins, so table order decides
            ' overlaps. For example, with "0;10;2" before "10;20;3", a margin of exactly 10 gets
            ' 2.
            If _strApoComissao.sMargem.ToUpper = "S" Then

                'percore as linhas.
                For i As Integer = 0 To _strApoComissao.dtMargem.Rows.Count - 1

                    'cria as linhas.
                    sString = _strApoComissao.dtMargem.Rows(i)("DSC_VALOR").ToString

                    'desconto 1.
                    dDesconto = objSTR.RetString(sString, ";", 1)

                    'desconto maior.
                    dDescontoMaior = objSTR.RetString(sString, ";", 2)

                    'verifico se esta dentro do percentual.
                    If strItem.dPER_MARGEM >= dDesconto AndAlso
                        strItem.dPER_MARGEM <= dDescontoMaior Then

                        'pega o percentual.
                        strComissao.dPER_MARGEM = objSTR.RetString(sString, ";", 3)

                        Exit For

                    End If 'fim-If strItem.dPER_MARGEM >= dDesconto AndAlso

                Next 'fim-For i As Integer = 0 To _strApoComissao.dtMargem.Rows.Count - 1

            End If 'fim-If _strApoComissao.sMargem.ToUpper = "S" Then

            'verifica se eh diferenciado.
            If _strApoComissao.sDiferenciada.ToUpper = "S" AndAlso strItem.dVLR_DESC_TOTAL > 0 Then

                'pega o valor percentual do desconto.
                dPerDesc = (strItem.dVLR_DESC_TOTAL * 100)
                ' This is only reached when the rule is on and the item has a discount. The
                ' discount is taken as a percentage of the gross item total. For example, a
                ' discount of 5 on 2 units at 25 gives 500 / 50 = 10%. A zero price or quantity
                ' makes the Decimal division throw, and the catch below rethrows it.
                dPerDesc = dPerDesc / (strItem.dVLR_ITEM * strItem.dQTD_PEDIDO)

                'percore as linhas.
                For i As Integer = 0 To _strApoComissao.dtDesconto.Rows.Count - 1

                    'cria as linhas.
                    sString = _strApoComissao.dtDesconto.Rows(i)("DSC_VALOR").ToString

                    'desconto 1.
                    dDesconto = objSTR.RetString(sString, ";", 1)

                    'desconto maior.
                    dDescontoMaior = objSTR.RetString(sString, ";", 2)

                    'verifico se esta dentro do percentual.
                    If dPerDesc >= dDesconto AndAlso
                        dPerDesc <= dDescontoMaior Then

                        'pega o percentual.
                        strComissao.dPER_DESCONTO = objSTR.RetString(sString, ";", 3)

                        Exit For

                    End If 'fim-If dPerDesc >= dDesconto AndAlso

                Next 'fim-For i As Integer = 0 To _strApoComissao.dtDesconto.Rows

            End If 'fim-If _strApoComissao.sDiferenciada.ToUpper = "S" AndAlso strItem.dVLR_DESC_TOTAL > 0 Then

            'verifica se usa o endereco do produto.
            If _strApoComissao.sEndereco.ToUpper = "S" Then

                'percore as linhas.
                For i As Integer = 0 To _strApoComissao.dtEndereco.Rows.Count - 1

                    'cria as linhas.
                    sString = _strApoComissao.dtEndereco.Rows(i)("DSC_CHAVE").ToString

                    ' The address key must equal the product's address code exactly, and the first
                    ' matching row is used.
                    If sString = strItem.sCOD_ENDERECO Then

                        'define o percentual.
                        sString = _strApoComissao.dtEndereco.Rows(i)("DSC_VALOR").ToString
                        ' A non-numeric DSC_VALOR makes CDec throw, and the exception surfaces
                        ' through the catch below.
                        strComissao.dPER_ENDERECO = CDec(sString)

                        Exit For
                    End If

                Next 'fim-For i As Integer = 0 To _strApoComissao.dtEndereco.Rows.Count - 1

            End If 'fim-If _strApoComissao.sEndereco.ToUpper = "S" Then

            'verifica se eh cartao.
            If _strApoComissao.sCartao.ToUpper = "S" Then

                'define os dados.
                dtTabela = New DataTable

                'verifica o cartao.
                _oComando.CommandText = ClassCommand.SelectCartao(sCodCartao, "B")

                'executa o comando e verifica se tem dados.
                If _adoSql.GenericReadSql(Of DataTable)(dtTabela,
                                                        _oComando,
                                                        "CARTAO", Nothing, True) AndAlso
                    dtTabela.Rows.Count > 0 Then
                    strComissao.iNRO_DIAS_CARTAO = CInt(dtTabela.Rows(0)("NRO_DIAS"))
                Else
                    ' When the card lookup fails or finds nothing, the card day count is set to 0.
                    strComissao.iNRO_DIAS_CARTAO = 0
                End If 'fim-If _adoSql.GenericReadSql(Of DataTable)(dtTabela, _oComando, "CARTAO") Then

            End If 'fim-If _strApoComissao.sCartao.ToUpper = "S" Then


            If _strApoComissao.sResponsavel.ToUpper = "S" Then

                'define os dados.
                dtTabela = New DataTable

                'verifica o responsavel.
                _oComando.CommandText = ClassCommand.Responsavel(sCodLoja, sCliente, strItem.sCOD_LINHA_PRODUTO)

                'executa o comando e verifica se tem dados.
                If _adoSql.GenericReadSql(Of DataTable)(dtTabela,
                                                        _oComando,
                                                        "Responsavel", Nothing, True) AndAlso
                    dtTabela.Rows.Count > 0 Then
                    strComissao.dPER_RESPONSAVEL = dtTabela.Rows(0)("VL_PERC_COMISSAO")
                    strComissao.sCOD_RESPONSAVEL = dtTabela.Rows(0)("COD_RESPONSAVEL")
                Else
                    ' Nothing sets the Decimal percentage to 0, and COD_RESPONSAVEL keeps whatever
                    ' value it already had.
                    strComissao.dPER_RESPONSAVEL = Nothing
                End If 'fim-If _adoSql.GenericReadSql(Of DataTable)(dtTabela, _oComando, "Responsavel") Then
            End If

        Catch ex As Exception
            ' Only the message is kept, prefixed with the method name, so the caller sees which
            ' step failed.
            Throw New Exception("VerComissao " & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Método que verifica os dados de comissão.
    ''' </summary>
    ''' <param name="strvda">Estrutura de vendas.</param>
    ''' <remarks></remarks>
    Private Sub VerificaComissao(ByRef strvda As List(Of ClassEstrutura.Dados))

        'declaracoes
        Dim sCliente As String = New String("")
        Dim sCodCartao As String = New String("")

        'data table
        Dim dtTabela As New DataTable

        'estrutura de comissao.
        Dim strVerCome As New ClassEstrutura.TB_ITENS_COMISSAO

        'dados de responsavel
        Dim row() As DataRow = Nothing

        'quantidade
        Dim iQtd As Integer = 0

        Try
            GravaInfo("Verificando Comissão Geral.", False)

            'busca o valor do responsavel.
            _oComando.CommandText = ClassCommand.GrupoComissao(String.Empty, String.Empty, sCodLoja)

            ' The result of this read is not checked. If it fails, the table stays empty, row
            ' stays Nothing and no item gets a commission entry.
            _adoSql.GenericReadSql(Of DataTable)(dtTabela,
                                                 _oComando,
                                                 "Responsavel", Nothing, True)

            'percorre todas as notas.
            For iPrinc As Integer = 0 To strvda.Count - 1

                With strvda(iPrinc)

                    ' Sales without a sale number or without items are skipped entirely.
                    If Not strvda(iPrinc).strVenda.sNRO_VENDA Is Nothing AndAlso
                        Not strvda(iPrinc).strItens Is Nothing AndAlso
                        strvda(iPrinc).strItens.Count > 0 Then

                        'percorre os itens da venda.
                        For iItm As Integer = 0 To .strItens.Count - 1

                            'verifica comissao
                            GravaInfo("Verificando Comissão " & (iItm + 1) & " de " & .strItens.Count, False)

                            'verifica as informações.
                            If dtTabela.Rows.Count > 0 Then
                                ' The seller is matched on seller, product line and store
                                ' together. A seller with no row for this line is skipped even if
                                ' they have rows for other lines.
                                row = dtTabela.Select("COD_USUARIO_SISTEMA = '" & .strItens(iItm).sCOD_VENDEDOR & "' AND COD_LINHA_PRODUTO = '" & .strItens(iItm).sCOD_LINHA_PRODUTO & "' AND " &
                                                      "COD_LOJA = '" & sCodLoja & "'")

                            End If

                            ' The count is only used in the log message below.
                            iQtd = 0
                            If Not row Is Nothing AndAlso row.Length > 0 Then
                                iQtd = row.Length
                            End If

                            GravaInfo("Verificando Comissão do Usuário " & .strItens(iItm).sCOD_VENDEDOR & "(" & iQtd & ") .", False)

                            ' Commission is recorded only when the seller has a group row for this
                            ' product line and store. Only the first matching row's
                            ' VL_PERC_COMISSAO is tested, and it must be greater than zero.
                            If Not row Is Nothing AndAlso row.Length > 0 AndAlso row(0)("VL_PERC_COMISSAO") > 0 Then

                                'redefine a estrutura de comissao.
                                strVerCome = New _
                                    ClassEstrutura.TB_ITENS_COMISSAO

                                GravaInfo("Alimentando Estrutura Comissão.", False)

                                'cliente
                                sCliente = String.Empty

                                'cartao
                                sCodCartao = String.Empty

                                ' The commission entry is added to the list before its rule fields
                                ' are worked out. It is then passed ByRef as the last list
                                ' element, and VB writes a ByRef property argument back after the
                                ' call, so VerComissao fills that same entry.
                                strVerCome.sCOD_PRODUTO = .strItens(iItm).sCOD_PRODUTO
                                strVerCome.sCOD_LOJA = .strItens(iItm).sCOD_LOJA
                                strVerCome.sDTA_MOVIMENTACAO = .strItens(iItm).sDTA_MOVIMENTACAO
                                strVerCome.sFLG_MOVIMENTACAO = .strItens(iItm).sFLG_MOVIMENTACAO
                                strVerCome.iIDE_SEQFIS = .strItens(iItm).iIDE_SEQFIS
                                strVerCome.sNRO_MOVIMENTACAO = .strItens(iItm).sNRO_MOVIMENTACAO

                                'adiciona a comissao.
                                strvda(iPrinc).strComissao.Add(strVerCome)

                                'verifica os dados do cliente.
                                If Not .strDados Is Nothing AndAlso .strDados.Count > 0 Then

                                    ' The first customer row with a non-empty code supplies the
                                    ' client used for the responsible-person lookup.
                                    For iCli As Integer = 0 To .strDados.Count - 1

                                        With .strDados(iCli)

                                            'verifica se tem codigo do cliente.
                                            If Not .sCOD_CLIENTE Is Nothing AndAlso
                                                .sCOD_CLIENTE <> String.Empty Then

                                                sCliente = .sCOD_CLIENTE

                                                Exit For

                                            End If

                                        End With 'fim-With .strDados(iCli)

                                    Next 'fim-For iCli As Integer = 0 To .strDados.Count - 1

                                End If 'fim-If Not .strDados Is Nothing AndAlso .strDados.Count > 0 Then

                                If Not .strTitulo Is Nothing AndAlso .strTitulo.Count > 0 Then

                                    For iTit As Integer = 0 To .strTitulo.Count - 1

                                        With .strTitulo(iTit)

                                            'verifica se tem codigo do cartao.
                                            If Not .sDSC_CARTAO Is Nothing Then
                                                ' Only Nothing is excluded, so an empty card
                                                ' description still counts as a match and stops the
                                                ' search.
                                                sCodCartao = .sDSC_CARTAO

                                                Exit For

                                            End If

                                        End With 'fim-With .strTitulo(iTit)

                                    Next 'fim-For iTit As Integer = 0 To .strTitulo.Count - 1

                                End If 'fim-If Not .strTitulo Is Nothing AndAlso .strTitulo.Count > 0 Then

                                GravaInfo("Verificando Configurações Comissão", False)


                                'verifica comissão do item.
                                VerComissao(.strComissao(.strComissao.Count - 1),
                                            .strItens(iItm),
                                            sCliente,
                                            sCodCartao)

                            End If

                        Next 'fim-For iItm As Integer = 0 To .strItens.Count - 1

                    End If 'fim-If Not strvda(iPrinc).strVenda.sNRO_VENDA Is Nothing AndAlso

                End With 'fim-With strvda(iPrinc)

            Next 'fim-For iPrinc As Integer = 0 To strvda.Count - 1

        Catch ex As Exception
            Throw New Exception("VerificaComissao" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Verifica a ultima venda (ECF) para enviar o cupom eletronico fiscal.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VerificaEcf()

        Dim dtVerifica As New DataTable

        Try

            'pega as informações da ultima venda.
            _oComando.CommandText = ClassCommand.BuscaUltVenda(sCodLoja)

            ' Only the first row of the latest-sale query is used. Nothing is synced when the read
            ' fails or returns no rows.
            If _adoSql.GenericReadSql(Of DataTable)(dtVerifica,
                                                    _oComando,
                                                    "TB_ITENS_MOVIMENTACAO", Nothing, True) Then

                If dtVerifica.Rows.Count > 0 Then
                    SyncEcfData(dtVerifica.Rows(0)("DTA_MOVIMENTACAO"))
                End If 'fim-If dtVerifica.Rows.Count > 0 Then

            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaEcf - " & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' método para verificar a fila do sistema.
    ''' </summary>
    ''' <param name="oConexao"></param>
    ''' <param name="sWeb"></param>
    ''' <param name="iFila"></param>
    ''' <returns></returns>
    Private Function VerificaFila(ByVal oConexao As Object, ByVal sWeb As String, ByRef iFila As Integer) As Boolean
        'objeto connection.
        Dim cmbFila As New GenericCommand
        'data table.
        Dim dtFila As New DataTable
        'linhas.
        Dim dtLinha() As DataRow = Nothing
        'segundos.
        Dim iSegundos As Integer
        'string.
        Dim sNena As String = New String("")

        Try

            'inicializa as variaveis.
            VerificaFila = False
            ' iFila stays 0 and the result stays False unless a branch below sets them. Only the
            ' two successful writes at position 1 or on an empty queue return True.
            iFila = 0

            'conexao
            cmbFila.Connection = oConexao

            'busca os dados da fila.
            cmbFila.CommandText = ClassCommand.SelecionaIxrovel("UP")

            'pega os segundo.
            If sWeb = "S" Then
                ' Web mode allows a 30-second base wait and other modes allow 90. These are also
                ' the upper limits for the value read from the INI file.
                iSegundos = 30
                sNena = "30"
            Else
                iSegundos = 90
                sNena = "90"
            End If 'fim-If sWeb = "S" Then

            'le o tempo configurado.
            objINI.VarIni("Geral", "Excluir", sNena, CurDir() & "\VALNEVIK.INI", "RW")

            ' The INI value is used only if it is numeric and no larger than the default.
            ' Otherwise the default (30 or 90) is written into sNena and passed to the INI call
            ' again.
            If objAUX.TestNumero(sNena) AndAlso
                Convert.ToInt32(sNena) <= iSegundos Then
                iSegundos = Convert.ToInt32(sNena)
            Else
                sNena = iSegundos
                objINI.VarIni("Geral", "Excluir", sNena, CurDir() & "\VALNEVIK.INI", "R")
            End If

            'verifica se teve dados.
            If _adoSql.GenericReadSql(Of DataTable)(dtFila,
                                                    cmbFila,
                                                    "IXROVEL", Nothing, True) AndAlso
                dtFila.Rows.Count > 0 Then

                'verifica os dados.
                dtLinha = Nothing
                dtLinha = dtFila.Select("COD_LOJA = '" & sCodLoja & "'")

                'verifica se tem fila
                If dtLinha Is Nothing OrElse
                    dtLinha.Length = 0 Then

                    ' The store has no row yet, so it joins the queue. iFila gets the number of
                    ' rows that were already queued ahead of it.
                    cmbFila.CommandText = ClassCommand.InsertIxrovel(sCodLoja, "UP")
                    _adoSql.GenericExecSqlNonQuery(cmbFila, True, False, True, True)
                    iFila = dtFila.Rows.Count
                    'apaga a fila
                ElseIf dtLinha(0)("DTA_INICIO").ToString <> String.Empty Then
                    cmbFila.CommandText =
                        ClassCommand.DeleteIxrovel(dtLinha(0)("COD_LOJA").ToString, "UP")

                    _adoSql.GenericExecSqlNonQuery(cmbFila, True, False, True, True)

                    'executa o comando para gravar.
                    cmbFila.CommandText = ClassCommand.InsertIxrovel(sCodLoja, "UP")
                    _adoSql.GenericExecSqlNonQuery(cmbFila, True, False, True, True)

                    iFila = dtFila.Rows.Count
                Else

                    'nessita encaixar na fila.
                    iSegundos = iSegundos * dtLinha(0)("IDE_SEQFIS")

                    ' Position 1 means it is this store's turn. Only here is the row marked as
                    ' started, and the function returns True only if that update succeeds.
                    If dtLinha(0)("IDE_SEQFIS") = 1 Then

                        'executa.
                        cmbFila.CommandText = ClassCommand.
                            AtualizaIxrovel(sCodLoja, "UP", True)

                        'executa o comando para gravar.
                        VerificaFila = _adoSql.GenericExecSqlNonQuery(cmbFila, True, False, True, True)

                    Else
                        'qual posicao da fila.
                        iFila = CInt(dtLinha(0)("IDE_SEQFIS"))

                        'verifica se tem solicitaça nessecidade de deletar.
                        If dtFila.Rows(0)("DTA_SOLICITACAO").ToString <> String.Empty Then

                            'verifica a fila.
                            If dtFila.Rows(0)("TEMPOS") > iSegundos Then

                                'apaga a fila.
                                cmbFila.CommandText = ClassCommand.DeleteIxrovel(dtFila.Rows(0)("COD_LOJA").ToString, "UP")

                                _adoSql.GenericExecSqlNonQuery(cmbFila, True, False, True, True)
                            End If

                        End If

                    End If

                End If

            Else
                ' An empty or unreadable queue is started by this store, which then takes position
                ' 1.
                cmbFila.CommandText = ClassCommand.InsertIxrovelInicio(sCodLoja, "UP")

                'executa o comando para gravar.
                VerificaFila = _adoSql.GenericExecSqlNonQuery(cmbFila, True, False, True, True)

                iFila = 1

            End If

        Catch ex As Threading.ThreadAbortException
            Throw ex
        Catch ex As Exception
            Throw New Exception("Erro VerificaFila - " & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Verifica se contem informações em falta ou encomendas.
    ''' </summary>
    ''' <param name="lsdata">datas a pesquisar.</param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Private Function VerificaFalEco(ByVal lsdata As List(Of String)) As Boolean


        'estrutura para encomenda.
        Dim strEncop As New ClassEstrutura.TB_ENCOMENDA

        'data table
        Dim dtFalEco As New DataTable

        Try
            ' The function returns the outcome of the last date that had rows. Dates with no rows
            ' leave the previous value, and if no date has rows the result is False.
            VerificaFalEco = False

            'grava.
            GravaMsg("Verificando Encomendas.", False, False)

            'varre as datas.
            For i As Integer = 0 To lsdata.Count - 1

                _oComando.CommandText = ClassCommand.BuscaEncomenda(sCodLoja, lsdata.Item(i))

                'atualiza em memoria.
                If _adoSql.GenericReadSql(Of DataTable)(dtFalEco, _oComando, "TB_ENCOMENDAS", Nothing, True) Then

                    'verifica se teve dados.
                    If dtFalEco.Rows.Count > 0 Then

                        'zera as conexoes.
                        _oComandoGrava.CommandText = String.Empty
                        ' After the read, both commands are reused as text buffers. Statements for
                        ' every row of this date are appended and then run as one batch each.
                        _oComando.CommandText = String.Empty

                        'percorre as linhas da tabela em memorea.
                        For iLin As Integer = 0 To dtFalEco.Rows.Count - 1


                            strEncop = New ClassEstrutura.TB_ENCOMENDA

                            'pega cada linha.
                            With dtFalEco.Rows(iLin)

                                'passa os dados que necessitam ser utilizado.
                                strEncop.sCOD_CLIENTE = .Item("COD_CLIENTE").ToString.Trim
                                strEncop.sCOD_LOJA = .Item("COD_LOJA").ToString
                                strEncop.sCOD_PRODUTO = .Item("COD_PRODUTO").ToString.Trim
                                strEncop.sCOD_USUARIO = .Item("COD_USUARIO").ToString.Trim
                                strEncop.sDSC_OBSERVACAO = .Item("DSC_OBSERVACAO").ToString.Trim

                                ' Dates are converted only when present. Empty dates keep the
                                ' default value of the structure field.
                                If .Item("DTA_EMISSAO").ToString <> String.Empty Then
                                    strEncop.sDTA_EMISSAO = _oData.DToST(.Item("DTA_EMISSAO"), False)
                                End If

                                If .Item("DTA_ENCOMENDA").ToString <> String.Empty Then
                                    strEncop.sDTA_ENCOMENDA = _oData.DToST(.Item("DTA_ENCOMENDA"), False)
                                End If

                                If .Item("DTA_ENTREGA").ToString <> String.Empty Then
                                    strEncop.sDTA_ENTREGA = _oData.DToST(.Item("DTA_ENTREGA"), False)
                                End If

                                If .Item("DTA_PREVISTO").ToString <> String.Empty Then
                                    strEncop.sDTA_PREVISTO = _oData.DToST(.Item("DTA_PREVISTO"), False)
                                End If

                                strEncop.sNRO_PEDIDO = .Item("NRO_PEDIDO").ToString
                                strEncop.sNRO_VENDA = .Item("NRO_VENDA").ToString
                                strEncop.sSTS_ENCOMENDA = .Item("STS_ENCOMENDA").ToString
                                ' Quantities and the sale value are assigned straight from the
                                ' row. A null value here fails the conversion, and that ends the
                                ' remaining dates through the catch below.
                                strEncop.dQTD_ATENDIDO = .Item("QTD_ATENDIDO")
                                strEncop.dQTD_ENCOMENDA = .Item("QTD_ENCOMENDA")
                                strEncop.dQTD_ENTREGA = .Item("QTD_ENTREGA")
                                strEncop.dVLR_VENDA = .Item("VLR_VENDA")

                            End With

                            'realiza o insert
                            _oComandoGrava.CommandText &= ClassCommand.
                                    InsertEncomenda(strEncop) & vbNewLine

                            'verifica se eh encomenda normal.
                            If dtFalEco.Rows(iLin)("COD_CLIENTE").ToString.Trim = String.Empty Then

                                _oComando.CommandText &= ClassCommand.
                                    UpdateFaltaLocal(strEncop)

                                'realiza atualizacao local.
                                _oComandoGrava.CommandText &= ClassCommand.
                                    UpdateFalta(drEmpresa("COD_LOJA"),
                                                dtFalEco.Rows(iLin)("COD_PRODUTO"),
                                                dtFalEco.Rows(iLin)("QTD_ENCOMENDA"))

                            End If 'fim-If dtFalEco.Rows(iLin)("COD_CLIENTE").ToString.Trim = String.Empty Then

                        Next 'fim-For iLin As Integer = 0 To dtFalEco.Rows.Count - 1

                        'grava primeiramente.
                        VerificaFalEco = _adoSql.GenericExecSqlNonQuery(_oComandoGrava, False,
                                                                        False, True, True)

                        'verifica se grava as demais.
                        If VerificaFalEco AndAlso
                            _oComando.CommandText <> String.Empty Then

                            ' The second batch runs only when the first batch succeeded and
                            ' something was queued for it. If the first batch fails, the local
                            ' shortage rows are left untouched.
                            VerificaFalEco = _adoSql.GenericExecSqlNonQuery(_oComando, False,
                                                                            False, True, True)

                        End If 'fim-If VerificaFalEco Then

                        'verifica se nao gravou.
                        If Not VerificaFalEco Then
                            ' A failed batch only logs this message. The loop goes on to the next
                            ' date.
                            GravaMsg("Não Foi Possível Gravar Encomendas.", False, False)
                        End If

                    End If 'fim-If dtFalEco.Rows.Count > 0 Then

                End If 'fim-If _adoSql.GenericReadSql(Of DataTable)(dtFalEco, _oComando, "TB_ENCOMENDAS") Then

            Next 'fim-For i As Integer = 0 To lsdata.Count - 1

        Catch ex As Exception
            Throw New Exception("VerificaFalEco - " & ex.Message)
        End Try

    End Function

#End Region

End Class
