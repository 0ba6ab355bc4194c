' Loads a saved quote (orçamento) into the checkout form so it can be resumed. The quote header
' row is copied into _strOrcamento and the quote is locked for the current user. Delivery, seller,
' client and dependent data are read next, then the item rows, which are split between the product
' grid and the return grid. Any PBM item tied to an administrator is merged into _strPbmAut, and
' the payment and crediário tables are reloaded before the screen is made ready for typing. The
' Finally block adds PBM authorisation details to the screen when the quote has both a PBM code
' and an authorisation number.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao.Util
Imports Conexao.GenericFinalizaOrcamento
Imports Conexao.ApoCrypt
Imports Conexao.GenericCliente
Imports Identificacao.ClassIdentificacao
Imports Identificacao.DescontoFunc
Imports PBM.ClassPRIME
Imports PBM.ClassPBM
Imports TorneRia.publica
Imports System.Runtime.CompilerServices
Imports Integracao.ClassComanda
Imports Quitacao.QuitaFunc
Imports Entregas.EntregaFunc
Imports ImpressoraFiscal.ImpFiscal
Imports ClassSAT.ClassSAT
Imports Administracao.StoneFunc
Imports System.Security.Cryptography
Imports clsTEF.TEF
Imports clsTEF.MSitef
Imports clsTEF.Bematech
Imports clsTEF.TEFStone
Imports Administracao.ConfiguracoesStones
Imports ImpressoraFiscal
Imports Integracao
Imports Microsoft.Win32
Imports ZenreRa

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once the quote is on screen. It returns False when another user holds the
    ''' quote, and it rethrows any error with the list of stages reached. bImprime is passed through
    ''' to PreencheProdutoGridF3 for sale items but not for return items. bCancelamento makes every
    ''' sale item load straight into the grid, whatever the product-info setting is.
    ''' </summary>
    Private Function PreencheF3(ByVal drOrc As DataRow, ByVal bImprime As Boolean, ByVal bCancelamento As Boolean) As Boolean
        Dim dtSelPbm As New DataTable
        Dim dtSelCliente As New DataTable
        Dim dtSelDep As New DataTable
        Dim dtSelItens As New DataTable

        ' Filled by the lock call and used only to choose which "in use" message to show.
        Dim bVenda As Boolean = False
        ' Holds the result of the last grid load. An item row is counted in ItensLabel only while
        ' this is True, and it is reset to False after each count.
        Dim bFlg_Troca As Boolean
        Dim iConta As Integer
        Dim iQtd As Integer

        Dim dtEntrega As New DataTable
        Dim pobjOracle As New Conexao.GenericCommand
        Dim strPbmPop As New PBM.ClassPBM.Medicamento
        Dim dFqtGrade As Decimal = 0
        Dim bMedCaixa20 As Boolean = False
        Dim strObs As TorneRia.FormObs

        ' Semicolon-separated row indexes, in ascending order, of cancelled and return rows that
        ' must be dropped from _dtICartao.
        Dim sCartoes As String = New String("")
        Dim sDscModulo As String = New String("")
        Dim sSTS As String = New String("")
        Dim sTerminalRef As String = New String("")
        Dim sCodNomeUsuario As String = New String("")
        Dim sModulo As String = New String("")
        Dim sMsg As String = New String("")
        Dim iPos As Integer
        ' Despite its name, this holds the service surcharge amount when the surcharge is spread
        ' across items.
        Dim lTotalPromocao As Decimal

        Try
            bFlg_Troca = True
            NroVendaTextBox.Text = String.Empty
            ' Starts as False, so every early exit reports that the quote was not loaded.
            PreencheF3 = False
            _bCarregado = True
            With drOrc
                DataLabel.Text = _oData.DToCT(CDate(.Item("DTA_ORCAMENTO")))

                ' The number goes on screen before the lock check. It stays visible if the lock is
                ' refused.
                NroVendaTextBox.Text = .Item("NRO_ORCAMENTO")
                _strOrcamento.sSTS_ORCAMENTO = Trim(.Item("STS_ORCAMENTO").ToString)
                _strOrcamento.sNRO_ORCAMENTO = .Item("NRO_ORCAMENTO")
                _strOrcamento.sDTA_ORCAMENTO = _oData.DToST(CDate(.Item("DTA_ORCAMENTO")), False)
                _strOrcamento.sCOD_LOJA = sCodLoja
                _strOrcamento.sDSC_OBSERVACAO = Trim(.Item("DSC_OBSERVACAO").ToString)
                _strOrcamento.sCOD_ENTREGADOR = Trim(.Item("COD_ENTREGADOR").ToString)
                _strOrcamento.sCOD_ATENDENTE = Trim(.Item("COD_VENDEDOR").ToString)
                ' Numeric columns are assigned without a DBNull check, so the header row must
                ' carry values in them.
                _strOrcamento.dPER_DESCONTO = .Item("PER_DESCONTO")
                _strOrcamento.sCOD_PBM = Trim(.Item("COD_PBM").ToString)
                _strOrcamento.sNRO_AUTORIZACAO = Trim(.Item("NRO_AUTORIZACAO").ToString)
                _strOrcamento.sNRO_CARTAO = Trim(.Item("NRO_CARTAO_PBM").ToString)

                ' The quote total is not read from the header and starts at zero here.
                _strOrcamento.dVLR_ORCAMENTO = 0
                _strOrcamento.dVLR_TROCA = .Item("VLR_TROCA")
                _strOrcamento.dPER_SERVICO = .Item("PER_SERVICO")
                _strOrcamento.dVLR_SERVICO = .Item("VLR_SERVICO")

                ' The database column FLG_TIPO_SERVICO feeds the field named sFLG_TIPO_ACRESCIMO.
                _strOrcamento.sFLG_TIPO_ACRESCIMO = Trim(.Item("FLG_TIPO_SERVICO").ToString)

                _strOrcamento.sCOD_TIPO_FRETE = Trim(.Item("COD_TIPO_FRETE").ToString)
                _strOrcamento.iNRO_DIAS_PRAZO = .Item("NRO_DIAS_PRAZO")
                _strOrcamento.iNRO_DIAS_ENTREGA = .Item("NRO_DIAS_ENTREGA")

                ' Optional columns are checked with IndexOf, so header rows from queries without
                ' them still load. When FLG_FIDELIDADE exists, FLG_PROGRAMA, FLG_SENHA and
                ' QTD_PONTOS are read with no check of their own, so those columns must come with
                ' it.
                If drOrc.Table.Columns.IndexOf("FLG_FIDELIDADE") >= 0 Then
                    sModulo += "Fidelidade" & vbNewLine
                    _strOrcPbm.sNRO_ORCAMENTO = _strOrcamento.sNRO_ORCAMENTO
                    _strOrcPbm.sDTA_ORCAMENTO = _strOrcamento.sDTA_ORCAMENTO
                    _strOrcPbm.sCOD_LOJA = _strOrcamento.sCOD_LOJA
                    _strOrcPbm.sCOD_PBM = _strOrcamento.sCOD_PBM
                    _strOrcPbm.sNRO_AUTORIZACAO = _strOrcamento.sNRO_AUTORIZACAO
                    _strOrcPbm.sNRO_CARTAO = _strOrcamento.sNRO_CARTAO
                    _strOrcPbm.sFLG_FIDELIDADE = Trim(.Item("FLG_FIDELIDADE").ToString)
                    _strOrcPbm.sFLG_PROGRAMA = Trim(.Item("FLG_PROGRAMA").ToString)
                    _strOrcPbm.sFLG_SENHA = Trim(.Item("FLG_SENHA").ToString)
                    _strOrcPbm.dQTD_PONTOS = .Item("QTD_PONTOS")
                End If

                If drOrc.Table.Columns.IndexOf("COD_CONVENIO") >= 0 Then
                    _strOrcPbm.sCOD_CONVENIO = Trim(.Item("COD_CONVENIO").ToString)
                End If

                If drOrc.Table.Columns.IndexOf("VLR_FRETE") >= 0 Then
                    _strOrcamento.dVLR_FRETE = .Item("VLR_FRETE")
                End If

                If drOrc.Table.Columns.IndexOf("NRO_ECOMMERCE") >= 0 Then
                    _strOrcamento.sNRO_ECOMMERCE = .Item("NRO_ECOMMERCE")
                End If

                If drOrc.Table.Columns.IndexOf("IDE_PEDIDO") >= 0 Then
                    _strOrcamento.sNRO_ECOMMERCE_PEDIDO = .Item("IDE_PEDIDO")
                End If

                If drOrc.Table.Columns.IndexOf("DSC_TRANSPORTADORA") >= 0 Then
                    _strOrcamento.sDSC_ECOMMERCE_TRANSPORTADORA = .Item("DSC_TRANSPORTADORA")
                End If

                If drOrc.Table.Columns.IndexOf("TRA_QVOL") >= 0 Then
                    _strOrcamento.iTRA_QVOL = .Item("TRA_QVOL")
                End If

                If drOrc.Table.Columns.IndexOf("TRA_NVOL") >= 0 Then
                    _strOrcamento.sTRA_NVOL = .Item("TRA_NVOL")
                End If

                If drOrc.Table.Columns.IndexOf("TRA_PESOB") >= 0 Then
                    _strOrcamento.dTRA_PESOB = .Item("TRA_PESOB")
                End If

                If drOrc.Table.Columns.IndexOf("TRA_PESOL") >= 0 Then
                    _strOrcamento.dTRA_PESOL = .Item("TRA_PESOL")
                End If

                If drOrc.Table.Columns.IndexOf("FLG_BAIXA_ESTOQUE") >= 0 Then
                    _strOrcamento.sFLG_BAIXA_ESTOQUE = .Item("FLG_BAIXA_ESTOQUE")
                End If

                If drOrc.Table.Columns.IndexOf("DSC_NFE_MENSAGEM") >= 0 Then
                    _strOrcamento.sDSC_NFE_MENSAGEM = .Item("DSC_NFE_MENSAGEM")
                End If


                ' When the lock fails, the values left afterwards in sSTS, bVenda, sCodNomeUsuario
                ' and sTerminalRef decide whether loading continues and which message is shown.
                If Not FuncoesClass.LockOrcamentoUsuario(_oComandoLocal, _strOrcamento, True, bVenda, sSTS, sCodNomeUsuario, sTerminalRef, _sComanda) Then
                    If sSTS <> String.Empty Then
                        ' Only the status codes "A" and "C" get a module name. Any other code
                        ' leaves sDscModulo empty in the message.
                        Select Case sSTS.ToUpper
                            Case "A"
                                sDscModulo = "Atendimento"
                            Case "C"
                                sDscModulo = "Caixa"
                        End Select
                    End If

                    ' The quote is reopened, with only a log entry, when it is held by the Caixa
                    ' module and the first space-delimited field of the holder text matches the
                    ' open cashier's system user. For example, a holder of "123 MARIA" with
                    ' COD_USUARIO_SISTEMA "123" continues.
                    If sSTS.ToUpper = "C" AndAlso objSTR.RetString(sCodNomeUsuario, " ", 1).Trim = _drCaixa.Item("COD_USUARIO_SISTEMA").ToString Then
                        Registra_Ocor("Usuário " & ProPublicas.sUser & " Abriu Orcamento " & _strOrcamento.sNRO_ORCAMENTO & " Data " & _strOrcamento.sDTA_ORCAMENTO & " ! Modulo " & sDscModulo & " Usuario " & sCodNomeUsuario, _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), sCodLoja, "k", _strOrcamento.sNRO_ORCAMENTO, _drCaixa.Item("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)
                    Else
                        ' Message precedence: a known holder status comes first, then "already
                        ' billed" with the terminal reference, then a generic "in use".
                        If sSTS <> String.Empty Then
                            sMsg = "Orçamento em Uso no Módulo " & sDscModulo & " pelo Usuário" & vbNewLine & sCodNomeUsuario & " !"
                        ElseIf bVenda Then
                            sMsg = "Orçamento Faturado Pelo Usuário" & vbNewLine & sTerminalRef & " !"
                        Else
                            sMsg = "Orçamento em Uso !"
                        End If
                        MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' The quote structures are cleared before leaving, so nothing from this
                        ' half-loaded quote stays in the form.
                        _strItensOrc = Nothing
                        _strOrcamento = Nothing
                        _strPbmAut = Nothing
                        Exit Function
                    End If
                End If

                sModulo += "Entrega" & vbNewLine
                ' selecionando dados entrega...
                _oComandoLocal.CommandText = ComandoClass.SelectEntregas(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, _strOrcamento.sCOD_LOJA)

                ' Only the first delivery row is used. With no row, _strEntrega keeps whatever
                ' values it already had.
                If _oAdo.GenericReadSql(dtEntrega, _oComandoLocal, "TB_ENTREGAS", Nothing, True) AndAlso dtEntrega.Rows.Count > 0 Then
                    With dtEntrega.Rows(0)
                        _strEntrega.sCOD_LOJA = Trim(.Item("COD_LOJA").ToString)
                        _strEntrega.sDSC_BAIRRO = Trim(.Item("DSC_BAIRRO").ToString)
                        _strEntrega.sDSC_COMPLEMENTO = Trim(.Item("DSC_COMPLEMENTO").ToString)
                        _strEntrega.sDSC_ENDERECO = Trim(.Item("DSC_ENDERECO").ToString)
                        _strEntrega.sNRO_IMOVEL = Trim(.Item("NRO_IMOVEL").ToString)
                        _strEntrega.sDSC_MUNICIPIO = Trim(.Item("DSC_MUNICIPIO").ToString)
                        _strEntrega.sDSC_REFERENCIA = Trim(.Item("DSC_REFERENCIA").ToString)
                        _strEntrega.sDSC_VEICULO = Trim(.Item("DSC_VEICULO").ToString)
                        _strEntrega.sNRO_CEP = Trim(.Item("NRO_CEP").ToString)
                        _strEntrega.sNRO_CELULAR = Trim(.Item("NRO_CELULAR").ToString)

                        ' Phone precedence is the delivery phone with its DDD, then the
                        ' dependent's phone with no DDD, then the client's phone with the client's
                        ' DDD, and otherwise blank.
                        If .Item("NRO_TELEFONE").ToString <> String.Empty Then
                            _strEntrega.sNRO_DDD = Trim(.Item("NRO_DDD").ToString)
                            _strEntrega.sNRO_TELEFONE = Trim(.Item("NRO_TELEFONE").ToString)
                        ElseIf .Item("FONE_DEPENDENTE").ToString <> String.Empty Then ' Buscando telefone do dependente
                            _strEntrega.sNRO_DDD = String.Empty
                            _strEntrega.sNRO_TELEFONE = Trim(.Item("FONE_DEPENDENTE").ToString)
                        ElseIf .Item("FONE_CLIENTE").ToString <> String.Empty Then
                            _strEntrega.sNRO_DDD = Trim(.Item("DDD_CLIENTE").ToString)
                            _strEntrega.sNRO_TELEFONE = Trim(.Item("FONE_CLIENTE").ToString)
                        Else
                            _strEntrega.sNRO_DDD = String.Empty
                            _strEntrega.sNRO_TELEFONE = String.Empty
                        End If

                        ' The recipient name is the consumer name if present, otherwise the
                        ' trading name, otherwise blank.
                        If .Item("NOME_CONSUMIDOR").ToString <> String.Empty Then
                            _strEntrega.sDSC_NOME = .Item("NOME_CONSUMIDOR").ToString
                        ElseIf .Item("NOME_FANTASIA").ToString <> String.Empty Then
                            _strEntrega.sDSC_NOME = .Item("NOME_FANTASIA").ToString
                        Else
                            _strEntrega.sDSC_NOME = String.Empty
                        End If
                        ' The delivery date is set only when the column is not null. A null leaves
                        ' the earlier value in place.
                        If Not .Item("DTA_ENTREGA") Is DBNull.Value Then _strEntrega.sDTA_ENTREGA = _oData.DToST(CDate(.Item("DTA_ENTREGA")), False)
                    End With

                    ' The quote number and date are taken from the header row, not from the
                    ' delivery row.
                    _strEntrega.sDTA_ORCAMENTO = _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO")), False)
                    _strEntrega.sNRO_ORCAMENTO = Trim(drOrc.Item("NRO_ORCAMENTO").ToString)
                End If

                If _strOrcamento.sCOD_ATENDENTE <> String.Empty Then
                    ' Fills _drVendedor, whose description is shown right after. So the lookup
                    ' must find the seller, or the next label line fails.
                    FuncoesClass.Vendedor(Trim(_strOrcamento.sCOD_ATENDENTE), _oComandoLocal, _drVendedor, True, False)
                    VendedorTextBox.Text = Trim(_strOrcamento.sCOD_ATENDENTE)
                    DscVendedorLabel.Text = _drVendedor.Item("DSC_USUARIO_SISTEMA").ToString
                End If

                ' ====================================================
                ' ------------- Buscando dados cliente -------------
                ' ====================================================
                sModulo += "Cliente" & vbNewLine
                ' Client data is loaded only when the quote names a client. The dependent is
                ' looked up only after the client row is found.
                If Trim(.Item("COD_CLIENTE").ToString) <> String.Empty Then
                    Try
                        ' An empty or "0" value for _sOnline tries the remote connection first. If
                        ' connecting throws, _sOnline becomes "1", so this and later loads fall
                        ' back to the local connection without retrying.
                        If _sOnline = String.Empty OrElse _sOnline = "0" Then
                            Call FuncoesClass.ConectarRemoto(pobjOracle, True)
                        Else
                            pobjOracle.Connection = _oComandoLocal.Connection
                        End If
                    Catch ex As Exception
                        _sOnline = "1"
                        pobjOracle.Connection = _oComandoLocal.Connection
                    End Try

                    pobjOracle.CommandText = ComandoClass.SelectCliente(.Item("COD_CLIENTE").trim)
                    If _oAdo.GenericReadSql(dtSelCliente, pobjOracle, "TB_CLIENTE", Nothing, True) AndAlso dtSelCliente.Rows.Count > 0 Then
                        ' oCliDataRow must be set before DadosCliente runs, since that call is
                        ' what fills the client fields on screen.
                        oCliDataRow = dtSelCliente.Rows(0)
                        Call DadosCliente()

                        If Trim(.Item("COD_CONSUMIDOR").ToString) <> String.Empty Then
                            pobjOracle.CommandText = ComandoClass.SelectDependente(.Item("COD_CLIENTE").trim, .Item("COD_CONSUMIDOR").trim)
                            If _oAdo.GenericReadSql(dtSelDep, pobjOracle, "TB_CONSUMIDOR_PRINC", Nothing, True) AndAlso dtSelDep.Rows.Count > 0 Then
                                oDepDataRow = dtSelDep.Rows(0)
                            End If
                        End If

                    End If
                End If
            End With

            ' The promotion description is only shown when the label is empty, so a label set
            ' earlier is never overwritten.
            If PromoLabel.Text.Trim = String.Empty AndAlso _drPromocao IsNot Nothing Then
                PromoLabel.Text = Trim(_drPromocao.Item("DSC_PROMOCAO").ToString)
            End If

            'Identificação pelo cpf se estiver marcado
            If _bF6 = False AndAlso _bIdentificacaoCpf = True Then
                ' Automatic CPF identification runs by calling the button handler with a dummy
                ' sender. It runs only when _bF6 is False and CPF identification is turned on.
                Call IdentificaCPFButton_Click(New Object(), New System.EventArgs)
            End If


            '----------  selecionando dados itens -------------

            _oComandoLocal.CommandText = ComandoClass.SelectItensOrc(sCodLoja, "'" & drOrc.Item("NRO_ORCAMENTO").ToString.Replace("'", "''") & "'", "'" & _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO").ToString()), False) & "'", drEmpresa.Item("UF").ToString, True)
            ' Each stage name added to sModulo shows up in the rethrown error. For example,
            ' "Fidelidade, Entrega, Cliente, Itens" means the failure happened while loading items
            ' or later.
            sModulo += "Itens" & vbNewLine
            If _oAdo.GenericReadSql(dtSelItens, _oComandoLocal, "TB_ITENS_ORCAMENTO", Nothing, True) AndAlso dtSelItens.Rows.Count > 0 Then
                ' With a service percentage and company type "V", the surcharge is spread as an
                ' amount. It is the sum of VLR_LIQUIDO over every item row (cancelled and return
                ' rows included) times the percentage, rounded to 2 places. For example, rows of
                ' 100.00 and 50.00 at 10 give 15.00, stored in dPER_SERVICO.
                If drOrc.Item("PER_SERVICO") > 0 Then
                    If drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString = "V" Then
                        ' o percentual de acrescimo tem q ser rateado...
                        For x As Integer = 0 To dtSelItens.Rows.Count - 1
                            lTotalPromocao += dtSelItens.Rows(x).Item("VLR_LIQUIDO")
                        Next
                        ' calculando rateio
                        lTotalPromocao = objAUX.FormatDec(lTotalPromocao * drOrc.Item("PER_SERVICO") / 100, 2, False)
                        _strOrcamento.dPER_SERVICO = lTotalPromocao
                    Else
                        ' For any other surcharge type, the header percentage is kept as is.
                        _strOrcamento.dPER_SERVICO = drOrc.Item("PER_SERVICO")
                    End If
                End If

                ' The value loaded from the quote header is dropped and rebuilt from the return
                ' rows, each kept on the return grid drawn once here.
                _strOrcamento.dVLR_TROCA = 0
                FuncoesClass.Desenhar(_dgvTroca, True)
                For iConta = 0 To dtSelItens.Rows.Count - 1
                    Dim drItemOrc As DataRow = dtSelItens.Rows(iConta)
                    _bAutori = False
                    ' Prescription data is gathered for every non-cancelled item that has a
                    ' prescription id, and F10 is highlighted to show a prescription exists.
                    If drItemOrc.Item("IDE_RECEITA").ToString <> String.Empty Then

                        If drItemOrc.Item("STS_ITEM_ORCAMENTO").ToString <> "C" Then
                            FuncoesClass.PreencheDadosReceita(dtSelItens.Rows(iConta), _dtReceita)
                            F10Button.ForeColor = Color.MediumBlue
                            F10Button.FlatStyle = FlatStyle.Popup
                        End If
                    End If

                    ' Return rows ("T") go to the return grid without printing. The negated net
                    ' value of each is added to the return total; for example, a row of -30.00
                    ' adds 30.00.
                    If drItemOrc.Item("STS_ITEM_ORCAMENTO").ToString = "T" Then
                        bFlg_Troca = PreencheProdutoGridF3(dtSelItens.Rows(iConta), _dgvTroca, False, drItemOrc.Item("IDE_SEQFIS"), False, True, False)

                        _strOrcamento.dVLR_TROCA += (-drItemOrc.Item("VLR_LIQUIDO"))

                    Else
                        ' Cancelled rows are skipped completely. They are neither shown nor
                        ' counted in ItensLabel.
                        If drItemOrc.Item("STS_ITEM_ORCAMENTO").ToString = "C" Then
                            Continue For
                        Else
                            ' verifica se existe info para o produto ao importar orc
                            If _sInfProd.ToUpper = "N" OrElse _sInfProd = String.Empty OrElse bCancelamento OrElse dtSelItens.Rows(iConta)("NRO_TROCA").ToString <> String.Empty Then
                                bFlg_Troca = PreencheProdutoGridF3(dtSelItens.Rows(iConta), ProdutoDataGridView, bImprime, drItemOrc.Item("IDE_SEQFIS"), False, True, False)
                            ElseIf _sInfProd.ToUpper = "A" Then
                                MessageBox.Show(Me, dtSelItens.Rows(iConta).Item("DSC_PRODUTO").ToString & " Qtde: " & _
                                              objAUX.FormatDec(dtSelItens.Rows(iConta).Item("QTD_PEDIDO"), iCasasQtd, True), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                bFlg_Troca = PreencheProdutoGridF3(dtSelItens.Rows(iConta), ProdutoDataGridView, bImprime, drItemOrc.Item("IDE_SEQFIS"), False, True, False)
                            Else
                                '-- Carrega informações dos produtos ----------------------------------
                                Dim itemRemove As Integer
                                ' carregando arquivo temporario para não ficar exibindo a msg toda hora
                                _dtReceita = New DataTable

                                ' _dtICartao points to the same DataTable as dtSelItens, so rows
                                ' removed through it also disappear from dtSelItens.
                                _dtICartao = dtSelItens

                                ' Cancelled and return rows are only recorded here, and removed
                                ' after the loop, so the loop indexes stay valid. Prescription
                                ' rows are copied into the fresh _dtReceita.
                                For i As Integer = 0 To _dtICartao.Rows.Count - 1
                                    If _dtICartao.Rows(i).Item("STS_ITEM_ORCAMENTO").ToString = "C" Then
                                        sCartoes += i.ToString & ";"
                                    ElseIf _dtICartao.Rows(i).Item("STS_ITEM_ORCAMENTO").ToString = "T" Then
                                        sCartoes += i.ToString & ";"

                                    ElseIf _dtICartao.Rows(i).Item("IDE_RECEITA").ToString <> String.Empty Then
                                        FuncoesClass.PreencheDadosReceita(_dtICartao.Rows(i), _dtReceita)
                                    End If
                                Next

                                ' Indexes were appended in ascending order and are read from the
                                ' last entry down. Removing the highest index first keeps the
                                ' lower indexes pointing at the right rows.
                                For i As Integer = objSTR.Occurs(sCartoes, ";") - 1 To 0 Step -1
                                    itemRemove = CInt(objSTR.RetString(sCartoes, ";", i + 1))
                                    _dtICartao.Rows.RemoveAt(itemRemove)
                                Next
                                ' The quote is marked as loaded before the screen is reset and the
                                ' observation dialog is shown.
                                PreencheF3 = True
                                Call IniciaTelaCheck(False, False)
                                If _strOrcamento.sDSC_OBSERVACAO.ToString.Trim <> String.Empty Then
                                    strObs = New TorneRia.FormObs
                                    strObs._sTexto = _strOrcamento.sDSC_OBSERVACAO
                                    strObs._sTitulo = "Mensagem"
                                    ' The dialog can change the observation. Its text is written
                                    ' back into the quote.
                                    strObs.ShowDialog(Me)
                                    _strOrcamento.sDSC_OBSERVACAO = strObs._sTexto
                                End If
                                '----------  selecionando dados pagto antes do item q ocorreu o erro (cartao pbm) ========
                                _dtPagto = New DataTable
                                ' The payment and crediário queries use the item row's quote
                                ' number. The auxiliary crediário query runs only when the main
                                ' crediário query returned no rows.
                                _oComandoLocal.CommandText = ComandoClass.SelectPagto(drItemOrc.Item("NRO_ORCAMENTO").ToString, sCodLoja, _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO").ToString()), False))
                                _oAdo.GenericReadSql(_dtPagto, _oComandoLocal, "pagto", Nothing, True)

                                '---------- selecionando dados Crediario (SE EXISTIR) ----------
                                _dtCred = New DataTable
                                _oComandoLocal.CommandText = ComandoClass.SelectPagtoCRed(drItemOrc.Item("NRO_ORCAMENTO").ToString, sCodLoja, _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO").ToString()), False))
                                _oAdo.GenericReadSql(_dtCred, _oComandoLocal, "crediario", Nothing, True)

                                _dtCrediarioAuxiliar = Nothing
                                If _dtCred Is Nothing OrElse _dtCred.Rows.Count < 1 Then
                                    _dtCrediarioAuxiliar = New DataTable
                                    _oComandoLocal.CommandText = ComandoClass.SelectPagtoCrediarioAuxiliar(drItemOrc.Item("NRO_ORCAMENTO").ToString, sCodLoja, _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO").ToString()), False))
                                    _oAdo.GenericReadSql(_dtCrediarioAuxiliar, _oComandoLocal, "crediario", Nothing, True)
                                End If

                                ' Cleared so this item is not counted in ItensLabel.
                                bFlg_Troca = False
                            End If

                            ' Only items that loaded into the grid and have an administrator code
                            ' add to the PBM authorisation. Their grid row is found by IDE_SEQFIS
                            ' together with COD_PRODUTO.
                            If bFlg_Troca AndAlso Not String.IsNullOrEmpty(dtSelItens.Rows(iConta).Item("COD_ADMINISTRADOR").ToString) Then
                                Dim linha As Integer = FuncoesClass.findInDataGridView(ProdutoDataGridView, New List(Of Object) From {"IDE_SEQFIS", "COD_PRODUTO"}, New List(Of Object) From {dtSelItens.Rows(iConta).Item("IDE_SEQFIS").ToString(), dtSelItens.Rows(iConta).Item("COD_PRODUTO").ToString()})

                                With ProdutoDataGridView.Rows(linha)

                                    '----------------- Verificando itens Popular ----------

                                    strPbmPop = New PBM.ClassPBM.Medicamento

                                    strPbmPop.sCodPrd = dtSelItens.Rows(iConta)("COD_PRODUTO").ToString().Trim

                                    iPos = -1

                                    ' PBM items are keyed by trimmed product code. An existing
                                    ' entry is reused, so several rows of one product merge into
                                    ' one Medicamento.
                                    If Not _strPbmAut.strItem Is Nothing Then
                                        iPos = _strPbmAut.strItem.FindIndex(Function(p) p.sCodPrd.Trim() = strPbmPop.sCodPrd.Trim())
                                        If iPos >= 0 Then
                                            strPbmPop = _strPbmAut.strItem(iPos)
                                        End If
                                    End If

                                    ' Grid column 30 divided by column 14 gives the unit price.
                                    ' For example, 40.00 over 2 gives 20.00.
                                    strPbmPop.dVlrPrecoVendaLiq = .Cells(30).Value / .Cells(14).Value 'Preço do item sem desconto com pbm 
                                    PBM.ClassPBM.VerificaQtdCaixa(strPbmPop.sCodPrd, dFqtGrade, bMedCaixa20)

                                    ' The prescribed quantity comes from column 71 when it is
                                    ' positive and the product is not a box of 20. Otherwise it is
                                    ' dFqtGrade divided by column 14.
                                    If bMedCaixa20 = False AndAlso .Cells(71).Value > 0 Then
                                        strPbmPop.strItemPopular.dFqtPrescrita = .Cells(71).Value
                                    Else
                                        strPbmPop.strItemPopular.dFqtPrescrita = dFqtGrade / .Cells(14).Value
                                    End If
                                    ' This uses += so a product spread over several rows adds up.
                                    ' For box-of-20 items each row's quantity is divided by 20, for
                                    ' example 2 × 20 = 40 adds 2.
                                    If bMedCaixa20 Then
                                        strPbmPop.strItemPopular.dFqtSolicitada += .Cells(14).Value * dFqtGrade / 20
                                    Else
                                        strPbmPop.strItemPopular.dFqtSolicitada += .Cells(14).Value * dFqtGrade
                                    End If

                                    ' The returned quantity is set equal to the requested total
                                    ' built up so far for this product.
                                    strPbmPop.strItemPopular.dFqtDevolvida = strPbmPop.strItemPopular.dFqtSolicitada

                                    ' The subsidised price is overwritten on each row, so the last
                                    ' row of a product wins. dVlrPbm below adds up VLR_REEMBOLSO
                                    ' across all rows.
                                    strPbmPop.strItemPopular.dFvlPrecoSubsidiado = dtSelItens.Rows(iConta).Item("VLR_REEMBOLSO")

                                    If _strPbmAut.strItem Is Nothing Then
                                        _strPbmAut.strItem = New List(Of PBM.ClassPBM.Medicamento)
                                    End If

                                    ' A merged entry replaces the one at its old position. A new
                                    ' product is appended.
                                    If iPos >= 0 Then
                                        _strPbmAut.strItem(iPos) = strPbmPop
                                    Else
                                        _strPbmAut.strItem.Add(strPbmPop)
                                    End If

                                    ' Only the first row with an NSU sets the transaction header
                                    ' (NSU, authorisation, status "C", date, operator). Later NSUs
                                    ' are ignored once sNsu is filled.
                                    If dtSelItens.Rows(iConta).Item("NRO_NSU").ToString <> String.Empty Then
                                        If _strPbmAut.sNsu Is Nothing OrElse _strPbmAut.sNsu = String.Empty Then
                                            _strPbmAut.sNsu = dtSelItens.Rows(iConta).Item("NRO_NSU").ToString
                                            _strPbmAut.sNroAutorizacao = dtSelItens.Rows(iConta).Item("NRO_AUTORIZACAO").ToString
                                            _strPbmAut.sStatus = "C"
                                            If Not dtSelItens.Rows(iConta).Item("DTA_TRANSACAO") Is DBNull.Value Then
                                                _strPbmAut.sDtMov = _oData.DToST(CDate(dtSelItens.Rows(iConta).Item("DTA_TRANSACAO")), False)
                                            Else
                                                _strPbmAut.sDtMov = String.Empty
                                            End If
                                            _strPbmAut.sDscOperadora = dtSelItens.Rows(iConta).Item("DSC_OPERADORA").ToString
                                        End If
                                    End If
                                    _strPbmAut.dVlrPbm += dtSelItens.Rows(iConta).Item("VLR_REEMBOLSO")
                                End With
                            End If
                        End If
                    End If

                    If bFlg_Troca Then
                        ' Convert.ToInt32 rounds half to even, so a fractional quantity such as
                        ' 2.5 adds 2 and 3.5 adds 4.
                        iQtd += Convert.ToInt32(drItemOrc.Item("QTD_PEDIDO"))
                        bFlg_Troca = False
                    Else
                        GoTo PROXIMO
                    End If
                Next

                ' A value in column 2 of the first return row disables the PBM button.
                If _dgvTroca.Rows.Count > 0 AndAlso _dgvTroca.Rows(0).Cells(2).Value IsNot Nothing AndAlso _dgvTroca.Rows(0).Cells(2).Value IsNot DBNull.Value Then
                    PbmButton.Enabled = False
                End If
                ' Shows the count of item units loaded.
                ItensLabel.Text = iQtd
                ' Sets _bReceitaIde when any prescription rows were collected, either from the
                ' loop or from the other-setting branch.
                If _dtReceita IsNot Nothing AndAlso _dtReceita.Rows.Count > 0 Then
                    F10Button.ForeColor = Color.MediumBlue
                    F10Button.FlatStyle = FlatStyle.Popup
                    _bReceitaIde = True
                End If
            End If

            '---------- selecionando dados pagto para não pegar o Crediário se houver --------------
            _dtPagto = New DataTable
            ' After the items, the payment and crediário tables are reloaded for the whole quote.
            ' The auxiliary crediário query runs only when no crediário rows came back.
            _oComandoLocal.CommandText = ComandoClass.SelectPagto(drOrc.Item("NRO_ORCAMENTO").ToString, sCodLoja, _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO").ToString()), False))
            _oAdo.GenericReadSql(_dtPagto, _oComandoLocal, "pagto", Nothing, True)

            '---------- selecionando dados Crediario (SE EXISTIR) ----------
            _dtCred = New DataTable
            _oComandoLocal.CommandText = ComandoClass.SelectPagtoCRed(drOrc.Item("NRO_ORCAMENTO").ToString, sCodLoja, _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO").ToString()), False))
            _oAdo.GenericReadSql(_dtCred, _oComandoLocal, "crediario", Nothing, True)

            _dtCrediarioAuxiliar = Nothing
            If _dtCred Is Nothing OrElse _dtCred.Rows.Count < 1 Then
                _dtCrediarioAuxiliar = New DataTable
                _oComandoLocal.CommandText = ComandoClass.SelectPagtoCrediarioAuxiliar(drOrc.Item("NRO_ORCAMENTO").ToString, sCodLoja, _oData.DToST(CDate(drOrc.Item("DTA_ORCAMENTO").ToString()), False))
                _oAdo.GenericReadSql(_dtCrediarioAuxiliar, _oComandoLocal, "crediario", Nothing, True)
            End If

            ' drOrc is passed ByVal, so this clears only the local reference. The caller's row is
            ' not affected.
            drOrc = Nothing
            ' In mode "C" the grid selection is just cleared. Otherwise, if any product rows
            ' loaded, the screen is reset and checked, scrolled to the top and shown with the
            ' editable observation.
            If _sVenda = "C" Then
                If ProdutoDataGridView.CurrentCell IsNot Nothing Then ProdutoDataGridView.CurrentCell.Selected = False
            Else
                If ProdutoDataGridView.Rows.Count > 0 Then
                    Call IniciaTelaCheck(False, False)
                    Call VerificaGrid(False, False, False)


                    ProdutoDataGridView.FirstDisplayedScrollingRowIndex = 0
                    ProdutoDataGridView.CurrentCell.Selected = False

                    If _strOrcamento.sDSC_OBSERVACAO.ToString.Trim <> String.Empty Then
                        strObs = New TorneRia.FormObs
                        strObs._sTexto = _strOrcamento.sDSC_OBSERVACAO
                        strObs._sTitulo = "Mensagem"
                        strObs.ShowDialog(Me)
                        _strOrcamento.sDSC_OBSERVACAO = strObs._sTexto
                    End If

                End If

                ' The fields are enabled and focus goes to the product box even when no product
                ' rows loaded.
                Call AtivaCampos(True)
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
            End If

            PreencheF3 = True

        Catch ex As Exception

            ' The error is rethrown with the stages reached in sModulo, so the message shows how
            ' far loading got.
            Throw New Exception("Erro PreencheF3" & vbNewLine & sModulo & vbNewLine & ex.Message)
        Finally
            ' This Finally block runs on every exit, including the early exit for a locked quote
            ' and an error. It needs both a PBM code and an authorisation number on the quote.
            If Not _strOrcamento.sCOD_PBM Is Nothing AndAlso _strOrcamento.sCOD_PBM <> String.Empty AndAlso Not _strOrcamento.sNRO_AUTORIZACAO Is Nothing AndAlso _strOrcamento.sNRO_AUTORIZACAO <> String.Empty Then
                _oComandoLocal.CommandText = ComandoClass.SelectPbm("'" & _strOrcamento.sCOD_PBM.Replace("'", "''") & "'", True)
                ' The authorisation fields and the fidelity flags from _strOrcPbm are copied only
                ' when the PBM code is found. Otherwise _strPbmAut keeps its earlier values.
                If (_oAdo.GenericReadSql(dtSelPbm, _oComandoLocal, "TB_PBM", Nothing, True) AndAlso dtSelPbm.Rows.Count > 0) Then
                    _strPbmAut.sNroAutorizacao = _strOrcamento.sNRO_AUTORIZACAO
                    _strPbmAut.sCodPbm = _strOrcamento.sCOD_PBM
                    _strPbmAut.sDscPbm = Trim(dtSelPbm.Rows(0).Item("DSC_PBM").ToString)
                    _strPbmAut.sCartao = _strOrcamento.sNRO_CARTAO
                    _strPbmAut.sCodTerminal = _drCaixa.Item("COD_TERMINAL").ToString.Trim

                    _strPbmAut.strDadosPadrao.sFLG_FIDELIDADE = _strOrcPbm.sFLG_FIDELIDADE
                    _strPbmAut.strDadosPadrao.sFLG_PROGRAMA = _strOrcPbm.sFLG_PROGRAMA
                    _strPbmAut.strDadosPadrao.sFLG_SENHA = _strOrcPbm.sFLG_SENHA
                    _strPbmAut.strDadosPadrao.dQTD_PONTOS = _strOrcPbm.dQTD_PONTOS
                    _strPbmAut.strDadosPadrao.sCOD_CONVENIO = _strOrcPbm.sCOD_CONVENIO

                End If

                ' The label and button are updated even when the PBM lookup found nothing. In that
                ' case the label shows whatever description and authorisation _strPbmAut already
                ' held.
                PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.sNroAutorizacao
                PbmButton.ForeColor = Color.MediumBlue
                PbmButton.FlatStyle = FlatStyle.Popup
                PbmButton.Enabled = True

            End If

        End Try
PROXIMO:

    End Function

End Class
