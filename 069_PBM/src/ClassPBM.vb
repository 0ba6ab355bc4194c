' Dispatches each PBM transaction step (pre-authorization and its confirmation, payment start,
' receipt confirmation, reversal, annulment and closing) on a one-letter PBM code to a provider
' module, a provider capture form, a Transaction message exchange or the generic FormAguarde
' dialog. The structures carry requests and results between the sale screen and those handlers.
' For the standard-data PBMs, PreencheProdutos turns the product grid into MedicamentoPadrao
' items, IniciarPreVenda passes them to PreAutorizacao, and EncerrarPreAutorizacao writes the
' authorized quantities, prices and discounts back into the grid. Dialog handlers take data in
' form fields set before ShowDialog and return it in _strResposta afterwards.
Imports System.ComponentModel
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports Conexao

Public Class ClassPBM

    ''' <summary>
    ''' One-letter PBM codes that the dispatchers switch on (sTipo, sCodPbm or strRetorno.sCodPbm).
    ''' A code a method does not list falls into that method's Case Else, which either throws "PBM
    ''' Não Homologado", runs the generic FormAguarde path or does nothing, depending on the method.
    ''' </summary>
    Public Const Comunix As String = "X"
    Public Const WSCONVENIO As String = "B"
    Public Const EPHARMA As String = "E"
    Public Const ELLOMAIS As String = "M"
    Public Const FARMACIA_POPULAR As String = "F"
    Public Const FUNCIONALCARD As String = "N"
    Public Const FUNCIONALCARD_WS As String = "C"
    Public Const PHARMALINK As String = "L"
    Public Const PREVSAUDE As String = "S"
    Public Const PREVSAUDEWS As String = "D"
    Public Const TRANSACTION_CENTRE As String = "T"
    Public Const VIDALINK4 As String = "4"
    Public Const ULTRACARD As String = "U"
    Public Const OMEGA As String = "O"
    ''' <summary>
    ''' The Ocor_ values mark who calls the FormAguarde dialog through _sQuemChama, as Ocor_CheckOut
    ''' is used here. "M" and "T" equal the ELLOMAIS and TRANSACTION_CENTRE codes, so these values
    ''' must not be fed to a PBM-code switch.
    ''' </summary>
    Public Const Ocor_CheckOut As String = "K"
    Public Const Ocor_Atendimento As String = "Y"
    Public Const Ocor_KO_Manutencao As String = "M"
    Public Const Ocor_KC_Administrativo As String = "T"

    ''' <summary>
    ''' Shared date formatter used by PreAutorizacao to build the TRANSACTION_CENTRE movement stamp
    ''' from the store's billing date and the current time.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data

#Region "Estruturas"

    ''' <summary>
    ''' Request for pre-authorization and for the generic dialog calls. Only the part matching the
    ''' chosen PBM is read, e.g. strPopular for FARMACIA_POPULAR, while strDadosPadrao and
    ''' strItemPadrao feed the standard-data PBMs. IniciarPreVenda fills the card, program and
    ''' seller fields from the previous result and fills strItemPadrao from the grid.
    ''' </summary>
    Public Structure Solicitacao
        Public sCodTerminal As String                 'Terminal da Venda
        Public sNroVda As String                      'Numero da Venda
        Public sCodVendedorSistema As String          'Vendedor da Loja
        Public sCPFVendedorSistema As String          'CPF Do Vendedor da Loja
        Public sNroAutorizacao As String              'Numero da Autorização
        Public sCartao As String                      'Numero do Cartao PBM
        Public strDadosPadrao As DadosPadrao          'Estrutura de dados Padrao
        Public strEpharma As Epharma.SolicitacaoE     'Epharma
        Public strFuncionalCard As FuncionalCard.SolicitacaoE
        Public strPopular As FPopular.SolicitacaoF
        Public strItem As List(Of Medicamento)        'Estrutura de Produtos (Serviço)
        Public strItemPadrao As List(Of MedicamentoPadrao) 'Estrutura de Produtos Padrão
        Public strPrevSaude As PrevSaude.SolicitacaoE
    End Structure

    ''' <summary>
    ''' Request for receipt confirmation, used by ConfirmaRecebimento and by EncerrarTransacao when
    ''' it confirms. strDados and strProd feed the TRANSACTION_CENTRE message, and each
    ''' provider-specific member feeds its own module.
    ''' </summary>
    Public Structure Recebimento
        Public sCodTerminal As String
        Public sNroAutorizacao As String
        Public sNroCupom As String
        Public sChaveAcesso As String
        Public sCodVendedorSistema As String
        Public sCPFVendedorSistema As String
        Public strEPharma As Epharma.GeralEnvio
        Public strFuncionalCard As FuncionalCard.GeralEnvio
        Public strPopular As FPopular.RecebimentoF
        Public strVidaLink As VidaLink.DadosVL4
        Public strItem As List(Of Medicamento)
        Public strItemPadrao As List(Of MedicamentoPadrao)
        Public strProd As List(Of Transaction.ProdComunicacao)
        Public strDados As Transaction.Dados
        Public strDadosPadrao As DadosPadrao          'Estrutura de dados Padrao
        Public strPrevSaude As PrevSaude.GeralEnvio
    End Structure

    ''' <summary>
    ''' Reversal request for EstornoPbm. For WSCONVENIO and ELLOMAIS only the authorization, cupom,
    ''' terminal and seller fields are copied into a Solicitacao, and the cupom is sent as the sale
    ''' number.
    ''' </summary>
    Public Structure Estorno
        Public sCodTerminal As String
        Public sNroAutorizacao As String
        Public sNroCupom As String
        Public sCodVendedorSistema As String
        Public sCPFVendedorSistema As String
        Public strPopular As FPopular.EstornoF
        Public strItem As List(Of Medicamento)
        Public strProd As IList(Of Transaction.ProdComunicacao)
        Public strDados As Transaction.Dados
    End Structure

    ''' <summary>
    ''' Annulment request. AnulaPbm reads only strDados, which becomes a TRANSACTION_CENTRE
    ''' AnulaTransacao message without products.
    ''' </summary>
    Public Structure Anula
        Public sCodTerminal As String
        Public sNroAutorizacao As String
        Public sNroCupom As String
        Public strDados As Transaction.Dados
    End Structure

    ''' <summary>
    ''' Input of ConfirmaPreAutorizacao. TRANSACTION_CENTRE uses strDados with strProd, VIDALINK4
    ''' hands the whole structure to FormVidaLink, and FUNCIONALCARD_WS uses only sCodTerminal.
    ''' </summary>
    Public Structure Autorizacao
        Public sCodTerminal As String
        Public sNroAutorizacao As String
        Public sCodVendedorSistema As String
        Public sCPFVendedorSistema As String
        Public sNroCupom As String
        Public strPopular As FPopular.AutorizacaoF
        Public strVidaLink As VidaLink.DadosVL4
        Public strItem As List(Of Medicamento)
        Public strDados As Transaction.Dados
        Public strProd As List(Of Transaction.ProdComunicacao)
    End Structure

    ''' <summary>
    ''' Item in the common form: product code, authorized quantity and net price, plus one payload
    ''' per provider. EncerrarPreAutorizacao rebuilds ConfirmacaoAutorizacao.strItem from the
    ''' MedicamentoPadrao results using only the first three fields.
    ''' </summary>
    Public Structure Medicamento
        Public sCodPrd As String                             'Codigo do Produto
        Public dQtdAutorizada As Decimal
        Public dVlrPrecoVendaLiq As Decimal
        Public strItemEpharma As Epharma.MedicamentoE
        Public strItemFuncionalCard As FuncionalCard.MedicamentoE
        Public strItemPopular As FPopular.MedicamentoF       'FP
        Public strItemVidaLink As VidaLink.Medicamento4      'Vida Link
        Public strItemPrevSaude As PrevSaude.MedicamentoE

        ''' <summary>Whether oItem is this product: the match strItem.FindIndex takes (004's checkout).</summary>
        Public Function FindIndex(oItem As Medicamento) As Boolean
            ' Matches on product code alone. Two lines of the same product with different
            ' quantities or prices therefore compare equal, and the first one in the list is
            ' found.
            Return oItem.sCodPrd = sCodPrd
        End Function
    End Structure

    ''' <summary>
    ''' Result shared by most steps. Pre-authorization fills it, and EncerrarPreAutorizacao reads
    ''' strItemPadrao and sets strItem and dVlrPbm. IniciarPagamento and EncerrarTransacao switch on
    ''' sCodPbm, and EncerrarTransacao reads bImprimiuCpv to choose between confirming and
    ''' cancelling. Dialog handlers receive it in _strResposta and return a replaced copy, which the
    ''' callers here assign back.
    ''' </summary>
    Public Structure ConfirmacaoAutorizacao
        Public bTrnOk As Boolean
        Public sCodTerminal As String
        Public sCodPbm As String
        Public sDscPbm As String
        Public sNroAutorizacao As String
        Public sComprovante As String
        Public sMsg As String
        Public sVendedor As String
        Public sCPFVendedorSistema As String
        Public sDscOperadora As String
        Public sNsu As String
        Public sCartao As String
        Public sStatus As String
        Public sDtMov As String
        Public sBeneficiario As String
        Public dVlrPbm As Decimal
        Public dValorVenda As Decimal
        Public bImprimiuCpv As Boolean
        Public bDesfazer As Boolean
        Public strItem As List(Of Medicamento)
        Public strItemPadrao As List(Of MedicamentoPadrao)
        Public strPopular As FPopular.ConfirmacaoAutorizacaoF
        Public strVidaLink As VidaLink.DadosVL4
        Public strEPharma As Epharma.GeralRetorno
        Public strDados As Transaction.Comunicacao
        Public strDadosPadrao As DadosPadrao          'Estrutura de dados Padrao
        Public strFuncionalCard As FuncionalCard.GeralRetorno
        Public strPrevSaude As PrevSaude.GeralRetorno
        Public strWSConvenio As clsWSConvenio.GeralRetorno
    End Structure

    ''' <summary>
    ''' Output of ConfirmaRecebimento. For TRANSACTION_CENTRE, sComprovante is copied from the
    ''' reply's s029_000 only when that field is filled.
    ''' </summary>
    Public Structure ConfirmacaoRecebimento
        Public sStatus As String
        Public sMsg As String
        Public sNroAutorizacao As String
        Public sNroCupom As String
        Public sCodTerminal As String
        Public sComprovante As String
        Public sComprovanteAdicional As String
        Public bTrnOk As Boolean
        Public strItem As List(Of Medicamento)
        Public strEPharma As Epharma.GeralEnvio
        Public strFuncionalCard As FuncionalCard.GeralEnvio
        Public strPopular As FPopular.ConfirmacaoRecebimentoF
        Public strVidaLink As VidaLink.DadosVL4
        Public strDados As Transaction.Comunicacao
        Public strPrevSaude As PrevSaude.GeralEnvio
    End Structure

    Public Structure ConfirmacaoAnula
        Public sMsg As String
        Public sNroAutorizacao As String
        Public bTrnOk As Boolean
        Public strDados As Transaction.Comunicacao
    End Structure

    ''' <summary>
    ''' Result of EstornoPbm. On the FormAguarde path, sNroAutorizacao falls back to the request's
    ''' authorization number when the dialog returns none.
    ''' </summary>
    Public Structure ConfirmacaoEstorno
        Public sMsg As String
        Public sNroAutorizacao As String
        Public bTrnOk As Boolean
        Public strItem As List(Of Medicamento)
        Public strPopular As FPopular.ConfirmacaoEstornoF
        Public strDados As Transaction.Comunicacao
    End Structure

    ''' <summary>
    ''' Patient, program and limit data exchanged with the standard-data PBMs. IniciarPreVenda
    ''' carries sFLG_FIDELIDADE, sFLG_PROGRAMA, sFLG_SENHA, dQTD_PONTOS and sCOD_CONVENIO into a new
    ''' request. EncerrarTransacao copies sSenha_Beneficiario for ULTRACARD and OMEGA.
    ''' </summary>
    Public Structure DadosPadrao
        Public sCartao As String               'Numero do Cartao PBM
        Public sData As String                 'Data Identificacao Paciente 
        Public sTipoDocumento As String        'Documento Utiliazado Para Pre/Identificacao
        Public sFLG_PROGRAMA As String                '84
        Public sFLG_FIDELIDADE As String          '20        'FI=0/CM=1/TF=2
        Public sFLG_SENHA As String               '50        'CC=0/SS=1
        Public sCOD_CONVENIO As String
        Public sCOD_DEPENDENTE As String
        Public sCOD_SUBSIDIO As String
        Public sSenha_Beneficiario As String   '40 Senha Beneficiario
        Public sCod_FormaPagto As String       '58 Forma de Pagamento
        Public sDtNascto_Beneficiario As String '28 Data Nascimento Beneficiario
        Public sMotivo As String               '42 Motivo quando for Venda Acima Dos Descontos
        Public sNroVda As String              'Codigo da Venda
        Public dQTD_PONTOS As Decimal         'Pontos Para Programas De Fidelidade
        Public dValorAutorizado As Decimal     'Valor Maximo Para Descontos PBM-Saude
        Public dNrMaxParcelas As Decimal      'Numero Maximo De Parcelas Autorizadas Pela Operadora
        Public dSaldoDisponivel As Decimal
        Public bEntrega As Boolean              'Frete...
    End Structure

    ''' <summary>
    ''' One sale line in the standard form. PreencheProdutos fills the request side from the grid:
    ''' codes, prices, seller, discounts sent and prescription. The PBM fills the authorization
    ''' side, which EncerrarPreAutorizacao writes back: sCOD_ADMINISTRADOR, dQtdAutorizada,
    ''' dAssumirVlrPrdBrutoPBM, dDescontoValor, dDescontoValorUnit, dDescontoPercentual,
    ''' bForcaDescontoZero, dVlrReembolso and dVlrPrdLiq.
    ''' </summary>
    Public Structure MedicamentoPadrao
        Public sCOD_ADMINISTRADOR As String
        ''' <summary>
        ''' Holds the grid's COD_PRODUTO, and sCodEAN receives the same value.
        ''' EncerrarPreAutorizacao matches returned items by sCodEAN together with iSequencial.
        ''' </summary>
        Public sCodPrd As String
        Public sCodEAN As String
        Public sDscPrd As String
        Public sDscPrdTec As String   'Descr.Tecnica do Produto - Principio Ativo Princ.Insumo
        Public sCodFab As String
        Public sDscFab As String
        Public sCNPJFab As String
        Public sMedico As String
        Public sId As String          'CPF
        Public iSequencial As Integer   'Nro.Sequencial Item na Venda
        Public dQtdSolicitada As Decimal   'Qtd Item Digitada
        Public dQtdPrescrita As Decimal
        Public dQtdAutorizada As Decimal   'Qtd Autorizada pela PBM  (Dados Dentro do Sistema)
        Public dVlrPrcAtUnit As Decimal  'Valor Unitário
        Public dVlrCpa As Decimal  'Valor de Compra
        Public dVlrPrdDscUnit As Decimal
        Public dVlrPrdBruto As Decimal      'Vlr.Produto Bruto Total VlrPrcAtUnit * dQtdSolicitada
        Public dAssumirVlrPrdBrutoPBM As Decimal   'Valor Bruto Produto Autorizado/Assumido pela PBM
        Public dVlrPrdLiq As Decimal        'Vlr.Produto Liquido Total VlrPrcAtUnit * dQtdAutorizada
        Public dDescontoPercentual As Decimal 'Desconto Percentual do Produto
        Public dDescontoValor As Decimal
        Public dDescontoValorUnit As Decimal  'Desconto Valor Total do Item
        Public dDescontoPercentualEnviado As Decimal  'Desconto Percentual a ser Mandado para a PBM
        Public dDescontoValorEnviado As Decimal
        Public dVlrReembolso As Decimal
        Public bForcaDescontoZero As Boolean
        Public sCodVendedorSistema As String   'Codigo Vendedor
        Public sCPFVendedorSistema As String   'CPF Vendedor
        Public sUnidade As String             'Unidade
        ''' <summary>
        ''' PreencheProdutos sets "5" by default, "4" when the first discount column has a value,
        ''' and "2" when the manual third discount is sent.
        ''' </summary>
        Public sOrigemDesconto As String      'Origem Desconto "1"=Desconto/"2"=+desc/"3"=+vendas
        Public sGrupo As String               'Grupo Produto
        Public sStatus As String               'Status
        Public sMensagem01 As String            'Mensagens Linha Prod - 1'
        Public sMensagem02 As String            'Mensagens Linha Prod - 2'
        Public sNomePrograma As String           'Nome Programa
        Public sPontos01 As String              'Pontos Cartao
        Public sPontos02 As String              'Pontos Campanha'
        Public sAuxiliar01 As String            'Auxiliar-01-(MEDICO)'
        Public sAuxiliar02 As String            'Auxiliar-02 (ID-PACIENTE)'
        Public sObrigaReceita As String
        Public bUsoContinuoProlongado As Boolean
        Public strReceita As ReceitaPrescritor
        Public strLISTA_DESC_QTD As LISTA_DESC_QTD
    End Structure

    Public Structure LISTA_DESC_QTD
        Public sQTDE As String
        Public sDESC As String
        Public sPRCUNIT_RET As String
    End Structure

    ''' <summary>
    ''' Prescription data copied from the grid's DTA_RECEITA, NRO_CRM and DSC_NOTIFICACAO.
    ''' PreencheProdutos starts type and UF empty, then fills them from the prescriber lookup:
    ''' COD_ORGAO "crmv" gives "3", "cro" gives "2", and any other value gives "1".
    ''' </summary>
    Public Structure ReceitaPrescritor
        Public sTIPOPRESCRITOR As String 'DOMINIO(CLI0048): CRM / CRO / 3=CRMV / Null = CRM
        Public sUFPRESCRITOR As String
        Public sNUMPRESCRITOR As String
        Public sNUMRECEITA As String
        Public sDATARECEITA As String
    End Structure

    Public Structure Identificacao
        Public strPopular As FPopular.IdentificacaoF

    End Structure

#End Region

    ''' <summary>
    ''' Maps a product line code to its eligibility group for a PBM section. dicDados is a cache
    ''' owned by the caller. When it is Nothing, the "&lt;sSecao&gt;-Relacionar_Linhas"
    ''' configuration rows are loaded into it once as DSC_CHAVE to DSC_VALOR, and later calls reuse
    ''' it. An empty section, an unknown line or an empty value all yield "0"; e.g. sSecao
    ''' "UltraCard" with no entry for line "ABC" returns "0".
    ''' </summary>
    Public Shared Function RetornarGrupoLinha(sSecao As String, ByRef dicDados As Dictionary(Of String, String), sLinha As String) As String
        Dim oCmd As New GenericCommand
        Dim oServer As New Util.Server
        Dim oGeneric As New ADOSeven.GenericSql
        Dim dtDados As DataTable
        RetornarGrupoLinha = ""
        Try

            If String.IsNullOrEmpty(sSecao) = False Then
                If dicDados Is Nothing Then
                    ' The empty dictionary is assigned before the connection check. If the
                    ' connection fails, that empty cache stays, and later calls with the same
                    ' dictionary return "0" without trying to connect again.
                    dtDados = New DataTable
                    dicDados = New Dictionary(Of String, String)
                    If VerDadosInicial(Nothing, oServer, oCmd.Connection, False, False, sCodLoja) = False Then
                        MessageBox.Show("Não Foi Possível Conectar ao Banco Local!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        oCmd.CommandText = ClassComando.SelectConfiguracao(sCodLoja, sSecao & "-Relacionar_Linhas")
                        If oGeneric.GenericReadSql(dtDados, oCmd, "TB_CONFIGURACAO") AndAlso dtDados.Rows.Count > 0 Then
                            ' ToDictionary throws on a repeated or null DSC_CHAVE. The Catch then
                            ' resets the cache to Nothing and rethrows with the method's prefix.
                            dicDados = (From dados In dtDados.AsEnumerable() Select Chave = dados.Field(Of String)("DSC_CHAVE"), Valor = dados.Field(Of String)("DSC_VALOR")).AsEnumerable().ToDictionary(Function(k) k.Chave, Function(v) v.Valor)
                        End If
                    End If
                End If

                If dicDados.ContainsKey(sLinha) = True Then
                    RetornarGrupoLinha = dicDados(sLinha)
                End If
            End If

        Catch ex As Exception
            dicDados = Nothing
            Throw New Exception("Erro RetornarGrupoLinha" & vbNewLine & ex.Message)
        Finally
            ' The Finally runs on every exit and turns an empty result into "0". On the exception
            ' path the rethrow still propagates, so that value is never returned.
            If String.IsNullOrEmpty(RetornarGrupoLinha) Then
                RetornarGrupoLinha = "0"
            End If
        End Try

    End Function

    ''' <summary>
    ''' Loads prescriber rows for sDados, which PreencheProdutos passes as a comma-separated list of
    ''' single-quoted numbers such as '123', '456'. dtAux is always replaced by a new table. Returns
    ''' True only when the read succeeds with rows; a failed connection shows a message box and
    ''' returns False.
    ''' </summary>
    Public Shared Function RetornarPrescritores(ByRef dtAux As DataTable, sDados As String) As Boolean
        Dim oCmd As New GenericCommand
        Dim oServer As New Util.Server
        Dim oGeneric As New ADOSeven.GenericSql

        RetornarPrescritores = False
        Try
            dtAux = New DataTable
            If VerDadosInicial(Nothing, oServer, oCmd.Connection, False, False, sCodLoja) = False Then
                MessageBox.Show("Não Foi Possível Conectar ao Banco Local!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                oCmd.CommandText = ClassComando.SelectPrescritor(sDados)
                RetornarPrescritores = (oGeneric.GenericReadSql(dtAux, oCmd, "TB_FABRICANTE") AndAlso dtAux.Rows.Count > 0)
            End If
        Catch ex As Exception
            RetornarPrescritores = False
            Throw New Exception("Erro RetornarPrescritores" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Verifica Se Foram Alterados Dados Do Telemarketing ou da Venda (Inclusåo/Exclusåo de Produto)
    ''' </summary>
    Public Function AlterouDadosVenda(sCodPBM As String, dtF3 As DataTable, ProdutoDataGridView As DataGridView) As Boolean
        ' Only WSCONVENIO, ELLOMAIS, ULTRACARD, FARMACIA_POPULAR and OMEGA are checked; any other
        ' code, or a Nothing dtF3, reports no change. A different row count counts as a change.
        ' Otherwise each grid row must match exactly one dtF3 row by IDE_SEQFIS and agree on
        ' product, quantity, price, the three discount percentages and item status. The first
        ' difference ends the loop.
        Dim dtSeq() As DataRow
        Dim bAlterou As Boolean = False
        Try
            Select Case sCodPBM
                Case WSCONVENIO, ELLOMAIS, ULTRACARD, FARMACIA_POPULAR, OMEGA
                    If dtF3 IsNot Nothing Then
                        'Verifica se Foi Inluido Produtos na Venda
                        bAlterou = (dtF3.Rows.Count <> ProdutoDataGridView.Rows.Count)
                        If bAlterou = False Then
                            'Verifica Se os Dados do Telemarketing são os mesmos da Tela
                            dtSeq = Nothing
                            For Each dgvRow As DataGridViewRow In ProdutoDataGridView.Rows
                                dtSeq = dtF3.Select("IDE_SEQFIS = " & objSTR.QuotedStr(dgvRow.Cells("IDE_SEQFIS").Value))
                                ' Zero rows, or several rows with the same IDE_SEQFIS, count as a
                                ' change.
                                bAlterou = (dtSeq Is Nothing OrElse dtSeq.Count <> 1)
                                If bAlterou = False Then
                                    ' Status is compared across differently named columns:
                                    ' STS_ITEM_ORCAMENTO in dtF3 against STS_ITEM in the grid. The
                                    ' other fields use VB's late-bound <> between cell objects.
                                    bAlterou = (dtSeq(0).Item("COD_PRODUTO").ToString() <> dgvRow.Cells("COD_PRODUTO").Value.ToString() OrElse _
                                                dtSeq(0).Item("QTD_PEDIDO") <> dgvRow.Cells("QTD_PEDIDO").Value OrElse _
                                                dtSeq(0).Item("VALOR_VENDA") <> dgvRow.Cells("VALOR_VENDA").Value OrElse _
                                                dtSeq(0).Item("PER_DESC_1") <> dgvRow.Cells("PER_DESC_1").Value OrElse _
                                                dtSeq(0).Item("PER_DESC_2") <> dgvRow.Cells("PER_DESC_2").Value OrElse _
                                                dtSeq(0).Item("PER_DESC_3") <> dgvRow.Cells("PER_DESC_3").Value OrElse _
                                                dtSeq(0).Item("STS_ITEM_ORCAMENTO").ToString() <> dgvRow.Cells("STS_ITEM").Value.ToString())
                                End If
                                If bAlterou = True Then Exit For
                            Next
                        End If
                    End If
                Case Else

            End Select
            Return bAlterou
        Catch ex As Exception
            ' Any failure during the comparison is reported as a change.
            Return True
        End Try
    End Function

#Region "Funçoes/SubRotinas"

    ''' <summary>
    ''' Builds the standard item list from the product grid, replacing strMedicamento, and fills
    ''' sCodVendedor when it is empty. Rows are walked from last to first, so the list is in reverse
    ''' grid order. Rows with STS_ITEM "T" or "C" or a quantity that is not above zero are skipped.
    ''' After the loop, prescribers are looked up and each item's prescriber type and UF are filled.
    ''' Returns True; failures are rethrown with a prefix.
    ''' </summary>
    Private Function PreencheProdutos(sCodPBM As String, eFuncao As enumFuncoesPadroes, ByRef sCodVendedor As String, _
                                            ByRef strMedicamento As List(Of MedicamentoPadrao), _
                      ProdutoDataGridView As DataGridView, dtReceita As DataTable) As Boolean
        Dim strMedPadrao As MedicamentoPadrao
        Dim dtDadosRecPrescritor As DataTable = Nothing
        Dim dicGrupoLinha As Dictionary(Of String, String) = Nothing
        Dim sPrescritores As String
        Dim sPrescritoresIN As String = ""
        Dim sTipoPrescritor As String
        Dim sNumPrescritor As String
        Dim sSecao As String = ""
        Dim dDin As Decimal
        Try
            PreencheProdutos = False
            strMedicamento = New List(Of MedicamentoPadrao)
            sPrescritores = ""

            'Seleciona Grupo Do Produto Para Trabalhar Com Relação Do Grupo Elegibilidade
            Select Case sCodPBM
                Case WSCONVENIO : sSecao = "WSConvenio"
                ' ULTRACARD and OMEGA also set the shared clsUltraCard._sSecaoCfg to their own
                ' section. Codes not listed keep an empty section, for which RetornarGrupoLinha
                ' returns "0" for every row.
                Case ULTRACARD : sSecao = "UltraCard" : clsUltraCard._sSecaoCfg = sSecao
                Case OMEGA : sSecao = "Omega" : clsUltraCard._sSecaoCfg = sSecao

                Case Else


            End Select

            For l As Integer = ProdutoDataGridView.Rows.Count - 1 To 0 Step -1
                Dim dgvRow As DataGridViewRow = ProdutoDataGridView.Rows(l)
                strMedPadrao = New MedicamentoPadrao
                If dgvRow.Cells("STS_ITEM").Value <> "T" AndAlso _
                        dgvRow.Cells("STS_ITEM").Value <> "C" AndAlso dgvRow.Cells("QTD_PEDIDO").Value > 0 Then

                    ' dicGrupoLinha starts as Nothing on each call. The first eligible row loads
                    ' the section's table, and the remaining rows reuse it.
                    strMedPadrao.sGrupo = RetornarGrupoLinha(sSecao, dicGrupoLinha, dgvRow.Cells("COD_LINHA_PRODUTO").Value.ToString().Trim)

                    strMedPadrao.sOrigemDesconto = "1" 'Nenhum
                    ' The origin starts at "5". The checks below may change it to "4" and then to
                    ' "2".
                    strMedPadrao.sOrigemDesconto = "5" 'Aval
                    ' Decimal.TryParse fails on an empty or non-numeric cell, which leaves the
                    ' default. When VLR_DESC_1 is above zero, its percentage and value become the
                    ' discount sent.
                    If Decimal.TryParse(dgvRow.Cells("VLR_DESC_1").Value, dDin) = True AndAlso dDin > 0 Then 'Desconto PBM Saude
                        strMedPadrao.sOrigemDesconto = "4" 'Desconto PBM Saude
                        strMedPadrao.dDescontoPercentualEnviado = dgvRow.Cells("PER_DESC_1").Value
                        strMedPadrao.dDescontoValorEnviado = dgvRow.Cells("VLR_DESC_1").Value
                    End If
                    If Decimal.TryParse(dgvRow.Cells("VLR_DESC_3").Value, dDin) = True AndAlso dDin > 0 Then
                        ' The manual third discount replaces the first one, except in a
                        ' pre-authorization of a row that has an administrator code and no
                        ' promotion code. In that case the third discount is not sent.
                        If eFuncao <> ClassPBM.enumFuncoesPadroes.PreAutorizacao OrElse String.IsNullOrEmpty(dgvRow.Cells("COD_ADMINISTRADOR").Value) OrElse Not String.IsNullOrEmpty(dgvRow.Cells("COD_PROMOCAO").Value) Then
                            strMedPadrao.sOrigemDesconto = "2" 'Manual
                            strMedPadrao.dDescontoPercentualEnviado = dgvRow.Cells("PER_DESC_3").Value
                            strMedPadrao.dDescontoValorEnviado = dgvRow.Cells("VLR_DESC_3").Value
                        End If
                    End If

                    strMedPadrao.sCodPrd = dgvRow.Cells("COD_PRODUTO").Value.ToString.Trim
                    strMedPadrao.sCodEAN = strMedPadrao.sCodPrd
                    strMedPadrao.sDscPrd = dgvRow.Cells("DSC_PRODUTO").Value.ToString.Trim
                    strMedPadrao.iSequencial = dgvRow.Cells("NRO_SEQ").Value
                    strMedPadrao.dVlrPrcAtUnit = dgvRow.Cells("VALOR_VENDA").Value
                    strMedPadrao.dVlrCpa = dgvRow.Cells("VALOR_COMPRA").Value
                    ' Unit price after discounts. Rows with an administrator code and no discount
                    ' sent use VALOR_VENDA. All other rows divide the final total by the quantity,
                    ' e.g. VLR_TOTAL_FINAL 45.00 over QTD_PEDIDO 3 gives 15.00. The row filter
                    ' above keeps the divisor above zero.
                    If String.IsNullOrEmpty(dgvRow.Cells("COD_ADMINISTRADOR").Value) = False AndAlso strMedPadrao.dDescontoValorEnviado = 0 Then  'Se For o Preço da Tabela Não Divide Para Calcular o Valor Unit. do Produto Ja Com Descontos Aplicados.
                        strMedPadrao.dVlrPrdDscUnit = dgvRow.Cells("VALOR_VENDA").Value
                    Else
                        strMedPadrao.dVlrPrdDscUnit = dgvRow.Cells("VLR_TOTAL_FINAL").Value / dgvRow.Cells("QTD_PEDIDO").Value
                    End If
                    strMedPadrao.dQtdSolicitada = dgvRow.Cells("QTD_PEDIDO").Value
                    strMedPadrao.sUnidade = dgvRow.Cells("COD_UNIDADE").Value
                    strMedPadrao.sCodVendedorSistema = dgvRow.Cells("COD_VENDEDOR").Value.ToString.Trim
                    strMedPadrao.sCodFab = dgvRow.Cells("COD_FABRICANTE").Value.ToString.Trim
                    strMedPadrao.sDscFab = TiraCaracteresEspeciais(dgvRow.Cells("DSC_FABRICANTE_FANTASIA").Value.ToString())
                    strMedPadrao.sCOD_ADMINISTRADOR = dgvRow.Cells("COD_ADMINISTRADOR").Value
                    ' Prescription data is read only when IDE_RECEITA is filled. DTA_RECEITA,
                    ' NRO_CRM and DSC_NOTIFICACAO are then trimmed directly, so they must hold
                    ' strings.
                    If dgvRow.Cells("IDE_RECEITA").Value IsNot Nothing AndAlso dgvRow.Cells("IDE_RECEITA").Value.trim <> String.Empty Then
                        Dim iIdeReceita As Integer = dgvRow.Cells("IDE_RECEITA").Value.trim
                        strMedPadrao.strReceita.sDATARECEITA = dgvRow.Cells("DTA_RECEITA").Value.Trim()
                        strMedPadrao.strReceita.sNUMPRESCRITOR = dgvRow.Cells("NRO_CRM").Value.Trim()
                        strMedPadrao.strReceita.sNUMRECEITA = dgvRow.Cells("DSC_NOTIFICACAO").Value.Trim
                        strMedPadrao.strReceita.sTIPOPRESCRITOR = ""
                        strMedPadrao.strReceita.sUFPRESCRITOR = ""

                        strMedPadrao.bUsoContinuoProlongado = (dgvRow.Cells("FLG_PROLONGADO").Value IsNot Nothing AndAlso dgvRow.Cells("FLG_PROLONGADO").Value = "S")

                        ' Quotes are doubled for the query, and the entry is removed before it is
                        ' appended, so each prescriber appears once. For example, adding 123 twice
                        ' still leaves "'123', ".
                        sNumPrescritor = strMedPadrao.strReceita.sNUMPRESCRITOR.Replace("'", "''")
                        sPrescritores = sPrescritores.Replace("'" & sNumPrescritor & "', ", "")
                        sPrescritores &= "'" & sNumPrescritor & "', "
                    End If

                    ' Because the loop runs bottom-up, the seller recorded is that of the lowest
                    ' eligible row in the grid. It is recorded only when the caller passed an
                    ' empty seller.
                    If String.IsNullOrEmpty(sCodVendedor) Then 'Grava Vendedor 1. Produto
                        sCodVendedor = dgvRow.Cells("COD_VENDEDOR").Value.ToString.Trim
                    End If

                    ' strMedPadrao is a structure, so Add stores a copy. A new one is created on
                    ' each iteration.
                    strMedicamento.Add(strMedPadrao)
                End If

                dgvRow = Nothing
            Next

            'Busca Prescritores(nåo pode ser o CPF)
            If String.IsNullOrEmpty(sPrescritores) = False Then
                ' Trim drops the trailing space and Substring drops the final comma, so "'123',
                ' '456', " becomes "'123', '456'".
                sPrescritores = sPrescritores.Trim()
                sPrescritores = sPrescritores.Substring(0, sPrescritores.Length - 1)
                If RetornarPrescritores(dtDadosRecPrescritor, sPrescritores) = True Then
                    For i As Integer = 0 To dtDadosRecPrescritor.Rows.Count - 1 'Garante que Cada Prescritor Apareça apenas Uma Vez no Registro de Tenha Repetições 
                        sPrescritoresIN = dtDadosRecPrescritor.Rows(i).Item("COD_INTERNO").ToString().Trim()
                        For iPrd As Integer = 0 To strMedicamento.Count - 1
                            ' Each returned COD_INTERNO is compared with the unescaped number
                            ' stored on the items. Every item with that prescriber is updated, so
                            ' repeated prescribers are all covered.
                            If strMedicamento(iPrd).strReceita.sNUMPRESCRITOR = sPrescritoresIN Then
                                sTipoPrescritor = dtDadosRecPrescritor.Rows(i).Item("COD_ORGAO").ToString().Trim()
                                If sTipoPrescritor.ToLower() = "crmv" Then
                                    sTipoPrescritor = "3"
                                ElseIf sTipoPrescritor.ToLower() = "cro" Then
                                    sTipoPrescritor = "2"
                                Else
                                    sTipoPrescritor = "1"
                                End If
                                ' Type and UF are written through
                                ' clsWSConvenio.UpdateMedicamentoString by field name, passing the
                                ' list element.
                                clsWSConvenio.UpdateMedicamentoString(strMedicamento(iPrd), "TIPOPRESCRITOR", sTipoPrescritor)
                                clsWSConvenio.UpdateMedicamentoString(strMedicamento(iPrd), "UFPRESCRITOR", dtDadosRecPrescritor.Rows(i).Item("COD_ORGAOUF").ToString().Trim())
                            End If
                        Next
                    Next
                End If
            End If

            PreencheProdutos = True
        Catch ex As Exception
            PreencheProdutos = False
            Throw New Exception("PBM.ClassPBM.IniciarPreVenda: " & ex.Message & vbCr)
        End Try
    End Function

#End Region

#Region "TransacionalGeral"

    ''' <summary>
    ''' Sends a pre-authorization for sTipo and returns whether it succeeded; details go to
    ''' strRetorno, which is reset first. FARMACIA_POPULAR calls FPopular after collecting pharmacy
    ''' and seller credentials. PREVSAUDE runs its capture form and reads the shared PBM.PrevSaude
    ''' result. TRANSACTION_CENTRE asks for a card or NSU and exchanges a RecuperaPreAutorizacao
    ''' message. Every other code goes to FormAguarde with the PreAutorizacao function. Only the
    ''' TRANSACTION_CENTRE path fills sMsg.
    ''' </summary>
    Public Function PreAutorizacao(wTela As System.Windows.Forms.IWin32Window, sTipo As String, strPAR As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao, ByRef sMsg As String) As Boolean
        Dim fFontePag As New FormPortador
        Dim frmAguarde As FormAguarde
        Dim sMsg1 As String = New String("")
        Dim frmVidaLink As FormPrevSaudeCapturaPreAutorizacao = Nothing
        Dim dadosvl As New Transaction.Dados
        PreAutorizacao = False
        frmAguarde = Nothing

        Try
            strRetorno = New ConfirmacaoAutorizacao

            Select Case sTipo
                Case FARMACIA_POPULAR
                    With strPAR.strPopular
                        ' A missing pharmacy login or password is read from the local
                        ' configuration. If either is still blank after trimming, a message is
                        ' shown and the method returns False without contacting the PBM.
                        If .sFLoginFar Is Nothing OrElse .sFLoginFar = String.Empty Then .sFLoginFar = "" : Configuracao(wTela, "Farmacia Popular", "Usuario Farmacia", .sFLoginFar, ConfiguracaoEnum.Local, "", sCodLoja)
                        If .sFSenhaFar Is Nothing OrElse .sFSenhaFar = String.Empty Then .sFSenhaFar = "" : Configuracao(wTela, "Farmacia Popular", "Senha Farmacia", .sFSenhaFar, ConfiguracaoEnum.Local, "", sCodLoja)

                        If .sFLoginFar.Trim() = String.Empty OrElse .sFSenhaFar.Trim() = String.Empty Then
                            sMsg1 = "Dados da Farmácia Não Informados Verifique TorlaFen\Manutenção\Sistema ."
                            If wTela IsNot Nothing Then
                                MessageBox.Show(wTela, sMsg1, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                MessageBox.Show(sMsg1, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            Exit Function
                        Else
                            ' Seller login and password are filled into .sFLoginVen and
                            ' .sFSenhaVen. If they cannot be found, that method shows its own
                            ' message and this one returns False.
                            If RetornarDadosVendedorFP(wTela, strPAR.sCodVendedorSistema, .sFLoginVen, .sFSenhaVen) = False Then Exit Function
                            PreAutorizacao = FPopular.PreAutorizacao(strPAR, strRetorno)
                        End If

                    End With

                Case PREVSAUDE
                    frmVidaLink = New FormPrevSaudeCapturaPreAutorizacao
                    ' The terminal is passed through a shared field before the dialog opens, and
                    ' the result comes back through PBM.PrevSaude._strConfirmacaoAutorizacao. The
                    ' order set, show, read must therefore be kept.
                    PBM.PrevSaude._sCodTerminal = strPAR.sCodTerminal
                    frmVidaLink.ShowDialog(wTela)
                    strRetorno = PBM.PrevSaude._strConfirmacaoAutorizacao
                    PreAutorizacao = strRetorno.bTrnOk

                Case TRANSACTION_CENTRE
                    fFontePag.ShowDialog(wTela)
                    ' When _bF9 is set, the method returns False without sending anything.
                    If fFontePag._bF9 Then
                        Exit Function
                    End If
                    With fFontePag._strRetorno
                        ' A sTipo of "N" puts the typed number into the administrator NSU. "C" and
                        ' any other value put it in as the card number.
                        If fFontePag._strRetorno.sTipo = "C" Then '  Dados Do Cliente
                            dadosvl.sCartao = .sCartao
                        ElseIf fFontePag._strRetorno.sTipo = "N" Then '  Dados Do Nsu
                            dadosvl.sNsuAdm = .sCartao
                        Else
                            dadosvl.sCartao = .sCartao
                        End If

                        dadosvl.sNsuLoja = strPAR.sNroVda
                        dadosvl.sOperadora = .sOperadora
                        dadosvl.sTerminal = strPAR.sCodTerminal
                        dadosvl.sCnpjLoja = drEmpresa("NRO_CNPJ").ToString()
                        dadosvl.sComplementar = .sComplemento1 & .sComplemento2
                        ' The stamp combines the store's billing date with the current time. After
                        ' VerRetorno it is also copied into s015_000 of the reply.
                        dadosvl.sDtMov = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & " " & _oData.DToHS(Date.Now())
                        strRetorno.sVendedor = .sVendedor
                    End With
                    ' Clears data from an earlier attempt before AlimentaEstru builds the new
                    ' message into it. A failure while building or sending returns False without a
                    ' message here.
                    strRetorno.strDados = Nothing
                    If Transaction.AlimentaEstru(dadosvl, Nothing, Transaction.Procedimento.RecuperaPreAutorizacao, strRetorno.strDados) = False Then Exit Function
                    If Transaction.Envia(wTela, strRetorno.strDados) = False Then Exit Function

                    PreAutorizacao = Transaction.VerRetorno(wTela, strRetorno.strDados, strPAR.sCodTerminal, sMsg, "Aguardando Resposta da Pré Autorização!")
                    strRetorno.strDados.s015_000 = dadosvl.sDtMov
                    strRetorno.bTrnOk = PreAutorizacao

                    ' The failure message from VerRetorno is shown only when it is not empty.
                    If PreAutorizacao OrElse sMsg = String.Empty Then Exit Function
                    MessageBox.Show(wTela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case Else
                    ' FormAguarde contract: the function name, PBM code, request and a response
                    ' seed are set before ShowDialog. The response is read back from _strResposta
                    ' afterwards, and its bTrnOk becomes the return value.
                    frmAguarde = New FormAguarde
                    frmAguarde._sFuncoes = enumFuncoesPadroes.PreAutorizacao.ToString
                    frmAguarde._sPBM = sTipo
                    frmAguarde._strEnvio = strPAR
                    frmAguarde._strResposta = strRetorno
                    frmAguarde.ShowDialog(wTela)
                    strRetorno = frmAguarde._strResposta
                    PreAutorizacao = strRetorno.bTrnOk
            End Select

        Catch ex As Exception
            Throw New Exception("Erro PreAutorizacao" & vbNewLine & ex.Message)
        Finally
            ' fFontePag is created on every call, so it is disposed here even when the
            ' TRANSACTION_CENTRE branch did not run.
            If fFontePag IsNot Nothing Then fFontePag.Dispose()
            If frmVidaLink IsNot Nothing Then frmVidaLink.Dispose()
            If frmAguarde IsNot Nothing Then frmAguarde.Dispose()
            frmAguarde = Nothing
        End Try

    End Function

    ''' <summary>
    ''' For WSCONVENIO, ELLOMAIS, ULTRACARD, PREVSAUDEWS and OMEGA, writes the authorized results in
    ''' strAutorizacao.strItemPadrao back into the grid, rebuilds strItem and sums dVlrPbm from the
    ''' refunds; other codes change nothing. Returns True unless an exception occurs, including one
    ''' from a Nothing strItemPadrao. In that case bTrnOk is cleared, the message is shown and False
    ''' is returned.
    ''' </summary>
    Public Function EncerrarPreAutorizacao(wTela As System.Windows.Forms.IWin32Window, sCodPbm As String, ByRef strAutorizacao As ConfirmacaoAutorizacao, ByRef ProdutoDataGridView As DataGridView) As Boolean
        EncerrarPreAutorizacao = False
        Dim strMed As Medicamento
        Dim strAuxF3 As FrmShowAlert = Nothing
        Try
            Auxiliar.IniciaShow(strAuxF3, "Atualizando Dados do Orçamento/Venda...", wTela)
            Select Case sCodPbm
                Case WSCONVENIO,
                        ELLOMAIS,
                        ULTRACARD,
                        PREVSAUDEWS,
                        OMEGA
                    Dim dDesconto As Decimal = 0
                    Dim dValorBruto As Decimal = 0
                    Dim dQtdPedido As Decimal = 0
                    Dim dQtdAuto As Decimal = 0
                    Dim NovoValorAutorizado As Decimal
                    Dim iIndexStrItemPadrao As Integer
                    ' strItem and dVlrPbm are rebuilt from scratch, so calling the method again
                    ' does not accumulate values.
                    strAutorizacao.strItem = New List(Of Medicamento)
                    strAutorizacao.dVlrPbm = 0
                    For l = ProdutoDataGridView.Rows.Count - 1 To 0 Step -1
                        Dim dgvRow As DataGridViewRow = ProdutoDataGridView.Rows(l)
                        ' Uses the same eligibility filter as PreencheProdutos, so each eligible
                        ' row finds the item built from it by NRO_SEQ and product code. Rows
                        ' without a match keep their values.
                        If dgvRow.Cells("STS_ITEM").Value <> "T" AndAlso _
                            dgvRow.Cells("STS_ITEM").Value <> "C" AndAlso dgvRow.Cells("QTD_PEDIDO").Value > 0 Then
                            ' Uses And, not AndAlso, so both comparisons always run. A match needs
                            ' both the sequence and the product code to agree.
                            iIndexStrItemPadrao = strAutorizacao.strItemPadrao.FindIndex(Function(lstkey) lstkey.iSequencial = dgvRow.Cells("NRO_SEQ").Value And lstkey.sCodEAN = dgvRow.Cells("COD_PRODUTO").Value)

                            If iIndexStrItemPadrao >= 0 Then
                                dValorBruto = 0
                                dQtdAuto = 0
                                dDesconto = 0
                                NovoValorAutorizado = 0
                                ' The administrator code is copied even when it is empty.
                                ' Quantity, price and discounts change only on rows for which the
                                ' PBM returned an administrator code.
                                dgvRow.Cells("COD_ADMINISTRADOR").Value = strAutorizacao.strItemPadrao(iIndexStrItemPadrao).sCOD_ADMINISTRADOR
                                If String.IsNullOrEmpty(dgvRow.Cells("COD_ADMINISTRADOR").Value) = False Then
                                    dQtdAuto = objAUX.FormatDec(strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dQtdAutorizada, ProPublicas.iCasasQtd)

                                    ' When the PBM assumes a gross price, that price replaces
                                    ' VALOR_VENDA before the total is computed, so the total uses
                                    ' the PBM price.
                                    If strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dAssumirVlrPrdBrutoPBM > 0 Then
                                        dValorBruto = objAUX.FormatDec(strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dAssumirVlrPrdBrutoPBM)
                                        dgvRow.Cells("VALOR_VENDA").Value = dValorBruto  'O Total do Produto Ja Vem Com o Desconto
                                    End If

                                    ' The total before discount is Arredondar over the unit price
                                    ' and the authorized quantity. The item's dDescontoValor is
                                    ' then subtracted to give VLR_TOTAL_FINAL; e.g. an Arredondar
                                    ' result of 30.00 with dDescontoValor 4.50 gives 25.50.
                                    dValorBruto = Arredondar("V", CDec(dgvRow.Cells("VALOR_VENDA").Value), _
                                                strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dQtdAutorizada)
                                    dgvRow.Cells("QTD_PEDIDO").Value = dQtdAuto
                                    dgvRow.Cells("VLR_TOTAL_FINAL").Value = objAUX.FormatDec(dValorBruto - strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dDescontoValor)
                                    NovoValorAutorizado = strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dDescontoValorUnit
                                    dDesconto = strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dDescontoPercentual
                                    ' A positive unit discount moves the discount into the third
                                    ' columns and clears the first. bForcaDescontoZero, checked
                                    ' next, overrides both and clears all four discount cells.
                                    If NovoValorAutorizado > 0 Then
                                        dgvRow.Cells("PER_DESC_1").Value = 0
                                        dgvRow.Cells("VLR_DESC_1").Value = 0
                                        dgvRow.Cells("PER_DESC_3").Value = objAUX.FormatDec(dDesconto)
                                        dgvRow.Cells("VLR_DESC_3").Value = objAUX.FormatDec(NovoValorAutorizado)
                                    End If
                                    If strAutorizacao.strItemPadrao(iIndexStrItemPadrao).bForcaDescontoZero = True Then
                                        dgvRow.Cells("PER_DESC_1").Value = 0
                                        dgvRow.Cells("VLR_DESC_1").Value = 0
                                        dgvRow.Cells("PER_DESC_3").Value = 0
                                        dgvRow.Cells("VLR_DESC_3").Value = 0
                                    End If
                                    ' The refund is written on the row and added to dVlrPbm; e.g.
                                    ' refunds of 3.20 and 1.80 give dVlrPbm 5.00.
                                    dgvRow.Cells("VLR_REEMBOLSO").Value = strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dVlrReembolso
                                    strAutorizacao.dVlrPbm += strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dVlrReembolso
                                End If
                                ' A Medicamento is added for every matched row, including rows
                                ' without an administrator code, using the returned quantity and
                                ' net value.
                                strMed = New Medicamento
                                strMed.sCodPrd = strAutorizacao.strItemPadrao(iIndexStrItemPadrao).sCodEAN
                                strMed.dQtdAutorizada = strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dQtdAutorizada
                                strMed.dVlrPrecoVendaLiq = strAutorizacao.strItemPadrao(iIndexStrItemPadrao).dVlrPrdLiq

                                strAutorizacao.strItem.Add(strMed)
                            End If
                        End If

                        dgvRow = Nothing
                    Next

                Case Else


            End Select
            EncerrarPreAutorizacao = True

        Catch ex As Exception
            strAutorizacao.bTrnOk = False
            strAutorizacao.sMsg = "PBM.ClassPBM.EncerrarPreAutorizacao: " & ex.Message
            MessageBox.Show(wTela, strAutorizacao.sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Auxiliar.FechaShow(strAuxF3)
        End Try
    End Function

    ''' <summary>
    ''' Only WSCONVENIO, ULTRACARD and OMEGA run the FormAguarde IniciarPagamento step, sent with no
    ''' request, and return its bTrnOk. Every other code returns True and leaves strRetorno
    ''' untouched. Exceptions set the result to False and are rethrown with a prefix.
    ''' </summary>
    Public Shared Function IniciarPagamento(wTela As System.Windows.Forms.IWin32Window, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean
        Dim frmAguarde As FormAguarde = Nothing
        IniciarPagamento = True
        Try
            Select Case strRetorno.sCodPbm
                Case WSCONVENIO,
                    ULTRACARD,
                    OMEGA
                    frmAguarde = New FormAguarde
                    frmAguarde._sFuncoes = enumFuncoesPadroes.IniciarPagamento.ToString
                    frmAguarde._sPBM = strRetorno.sCodPbm
                    frmAguarde._strEnvio = Nothing
                    frmAguarde._strResposta = strRetorno
                    frmAguarde.ShowDialog(wTela)
                    strRetorno = frmAguarde._strResposta

                    IniciarPagamento = strRetorno.bTrnOk
                Case Else

            End Select

        Catch ex As Exception
            IniciarPagamento = False
            Throw New Exception("FuncoesClass/IniciarPagamento - " & vbNewLine & ex.Message)
        Finally
            If frmAguarde IsNot Nothing Then frmAguarde.Dispose()
            frmAguarde = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Starts a pre-sale. Card, authorization, program flags, points, agreement and seller are
    ''' copied from the previous strAutorizacao into a new request, items are filled from the grid,
    ''' and PreAutorizacao is called with sCodPbm. The copy must happen before strAutorizacao is
    ''' replaced, because the replacement drops those values. Errors are shown and return False.
    ''' PreencheProdutos's return value is not checked, only its exceptions.
    ''' </summary>
    Public Function IniciarPreVenda(wTela As System.Windows.Forms.IWin32Window, sCodPbm As String, _
                                    ByRef strAutorizacao As ConfirmacaoAutorizacao, _
                                    ProdutoDataGridView As DataGridView, dtReceita As DataTable, DateOrc As Date) As Boolean
        Dim strItemAuto As Solicitacao
        Dim strAuxF3 As FrmShowAlert = Nothing
        strItemAuto = Nothing
        IniciarPreVenda = False
        Try
            Auxiliar.IniciaShow(strAuxF3, "Colhendo Dados Para Envio...", wTela)

            strItemAuto.sNroAutorizacao = strAutorizacao.sNroAutorizacao
            strItemAuto.sCartao = strAutorizacao.sCartao
            strItemAuto.strDadosPadrao.sFLG_FIDELIDADE = strAutorizacao.strDadosPadrao.sFLG_FIDELIDADE
            strItemAuto.strDadosPadrao.sFLG_PROGRAMA = strAutorizacao.strDadosPadrao.sFLG_PROGRAMA
            strItemAuto.strDadosPadrao.sFLG_SENHA = strAutorizacao.strDadosPadrao.sFLG_SENHA
            strItemAuto.strDadosPadrao.dQTD_PONTOS = strAutorizacao.strDadosPadrao.dQTD_PONTOS
            strItemAuto.strDadosPadrao.sCOD_CONVENIO = strAutorizacao.strDadosPadrao.sCOD_CONVENIO
            strItemAuto.sCodVendedorSistema = strAutorizacao.sVendedor
            strItemAuto.sCPFVendedorSistema = strAutorizacao.sCPFVendedorSistema

            ' The reset leaves bTrnOk False and the marker message if a failure occurs before
            ' PreAutorizacao, which replaces the structure again on entry.
            strAutorizacao = New ConfirmacaoAutorizacao
            strAutorizacao.bTrnOk = False
            strAutorizacao.bDesfazer = False
            strAutorizacao.sMsg = "(I) IniciarPreVenda"

            Dim MsgEnvio As String = ""

            ' strItemAuto.sCodVendedorSistema is passed ByRef, so the grid seller is used only
            ' when the previous result had no seller.
            PreencheProdutos(sCodPbm, ClassPBM.enumFuncoesPadroes.PreAutorizacao, _
                strItemAuto.sCodVendedorSistema, strItemAuto.strItemPadrao, ProdutoDataGridView, dtReceita)
            ' The alert is closed before PreAutorizacao opens its own dialogs. The Finally closes
            ' it again on the error path.
            Auxiliar.FechaShow(strAuxF3)

            IniciarPreVenda = PreAutorizacao(wTela, sCodPbm, strItemAuto, strAutorizacao, MsgEnvio)

        Catch ex As Exception
            strAutorizacao.bTrnOk = False
            strAutorizacao.sMsg = "PBM.ClassPBM.IniciarPreVenda: " & ex.Message
            MessageBox.Show(wTela, strAutorizacao.sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Auxiliar.FechaShow(strAuxF3)
        End Try

    End Function

    ''' <summary>
    ''' Confirms a pre-authorization for sTipo and returns bTrnOk; details go to strRetorno, which
    ''' is reset first. EPHARMA and FUNCIONALCARD run capture forms whose results come back through
    ''' shared module fields. FUNCIONALCARD_WS runs FormAguarde with only the terminal.
    ''' FARMACIA_POPULAR, PREVSAUDE and VIDALINK4 hand over the request. TRANSACTION_CENTRE sends an
    ''' EfetivaTransacao message with products. Unknown codes throw, and every exception is rethrown
    ''' with a prefix, so messages nest.
    ''' </summary>
    Public Function ConfirmaPreAutorizacao(wTela As System.Windows.Forms.IWin32Window, sTipo As String, _
                                           strAutorizacao As Autorizacao, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean
        Dim frmVidaLink As FormVidaLink = Nothing
        Dim frmEpharma As FormEpharmaCapturaPreAutorizacao = Nothing
        Dim frmFuncionalCard As FormFuncionalCardCapturaPreAutorizacao = Nothing
        Dim frmAguarde As FormAguarde = Nothing
        Dim sMsg1 As String = New String("")
        Dim listItem As New ArrayList
        ConfirmaPreAutorizacao = False

        Try
            strRetorno = New ConfirmacaoAutorizacao

            Select Case sTipo

                Case EPHARMA
                    frmEpharma = New FormEpharmaCapturaPreAutorizacao
                    ' The terminal goes into the shared PBM.Epharma field before the form opens,
                    ' and the result is read from the shared field after the form closes.
                    PBM.Epharma._sCodTerminal = strAutorizacao.sCodTerminal
                    frmEpharma.ShowDialog(wTela)
                    strRetorno = PBM.Epharma._strConfirmacaoAutorizacao

                    ConfirmaPreAutorizacao = strRetorno.bTrnOk

                Case FARMACIA_POPULAR
                    With strAutorizacao.strPopular
                        If .sFLoginFar Is Nothing OrElse .sFLoginFar = String.Empty Then .sFLoginFar = "" : Configuracao(wTela, "Farmacia Popular", "Usuario Farmacia", .sFLoginFar, ConfiguracaoEnum.Local, "", sCodLoja)
                        If .sFSenhaFar Is Nothing OrElse .sFSenhaFar = String.Empty Then .sFSenhaFar = "" : Configuracao(wTela, "Farmacia Popular", "Senha Farmacia", .sFSenhaFar, ConfiguracaoEnum.Local, "", sCodLoja)

                        If .sFLoginFar.Trim() = String.Empty OrElse .sFSenhaFar.Trim() = String.Empty Then
                            sMsg1 = "Dados da Farmácia Não Informados Verifique TorlaFen\Manutenção\Sistema ."
                            If wTela IsNot Nothing Then
                                MessageBox.Show(wTela, sMsg1, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                MessageBox.Show(sMsg1, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            Exit Function
                        Else
                            If RetornarDadosVendedorFP(wTela, strAutorizacao.sCodVendedorSistema, .sFLoginVen, .sFSenhaVen) = False Then Exit Function
                            ConfirmaPreAutorizacao = FPopular.ConfirmaPre(strAutorizacao, strRetorno)
                        End If

                    End With

                Case FUNCIONALCARD
                    frmFuncionalCard = New FormFuncionalCardCapturaPreAutorizacao
                    PBM.FuncionalCard._sCodTerminal = strAutorizacao.sCodTerminal
                    frmFuncionalCard.ShowDialog(wTela)
                    strRetorno = PBM.FuncionalCard._strConfirmacaoAutorizacao

                    ConfirmaPreAutorizacao = strRetorno.bTrnOk

                Case FUNCIONALCARD_WS
                    Dim d001_100 As New Solicitacao

                    frmAguarde = New FormAguarde
                    d001_100.sCodTerminal = strAutorizacao.sCodTerminal
                    frmAguarde._sFuncoes = enumFuncoesPadroes.PreAutorizacao.ToString
                    frmAguarde._sPBM = sTipo
                    frmAguarde._strEnvio = d001_100
                    frmAguarde._strResposta = strRetorno
                    frmAguarde.ShowDialog(wTela)
                    strRetorno = frmAguarde._strResposta
                    ConfirmaPreAutorizacao = strRetorno.bTrnOk

                Case PREVSAUDE
                    ConfirmaPreAutorizacao = PBM.PrevSaude.ConfirmaPre(wTela, strAutorizacao, strRetorno)

                Case VIDALINK4
                    frmVidaLink = New FormVidaLink
                    frmVidaLink._strAutorizacao = strAutorizacao
                    frmVidaLink.ShowDialog(wTela)
                    strRetorno = frmVidaLink._strConfirmacaoAutorizacao
                    ConfirmaPreAutorizacao = strRetorno.bTrnOk

                Case TRANSACTION_CENTRE
                    strRetorno.strDados = Nothing  'Caso tenha dados de tentativas anteriores
                    If Transaction.AlimentaEstru(strAutorizacao.strDados, strAutorizacao.strProd, Transaction.Procedimento.EfetivaTransacao, strRetorno.strDados) = False Then Exit Function
                    If Transaction.Envia(wTela, strRetorno.strDados) = False Then Exit Function

                    ' The terminal used to check the reply comes from s941_000 of the message just
                    ' built, not from strAutorizacao.
                    ConfirmaPreAutorizacao = Transaction.VerRetorno(wTela, strRetorno.strDados, strRetorno.strDados.s941_000.ToString, sMsg1, "Aguadando Resposta da Confirmação da Pré Autorização !")

                    strRetorno.bTrnOk = ConfirmaPreAutorizacao

                    If ConfirmaPreAutorizacao = False AndAlso sMsg1 <> String.Empty Then
                        MessageBox.Show(wTela, sMsg1, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case Else
                    Throw New Exception("ConfirmaPreAutorizacao - PBM Não Homologado.")
            End Select
        Catch ex As Exception
            Throw New Exception("Erro ConfirmaPreAutorizacao" & vbNewLine & ex.Message)

        Finally
            If frmEpharma IsNot Nothing Then frmEpharma.Dispose()

            If frmFuncionalCard IsNot Nothing Then frmFuncionalCard.Dispose()

            If frmAguarde IsNot Nothing Then frmAguarde.Dispose()

            If frmVidaLink IsNot Nothing Then frmVidaLink.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Reverses a sale for sTipo. FARMACIA_POPULAR uses FPopular after the credential checks.
    ''' TRANSACTION_CENTRE sends an AnulaTransacao message with the products. WSCONVENIO and
    ''' ELLOMAIS run a total cancellation through FormAguarde as the checkout caller. Any other code
    ''' throws, and exceptions are rethrown with a prefix.
    ''' </summary>
    Public Function EstornoPbm(wTela As System.Windows.Forms.IWin32Window, sTipo As String,
                                       strPAR As Estorno, ByRef strRetorno As ConfirmacaoEstorno) As Boolean
        Dim frmAguarde As FormAguarde = Nothing
        Dim sMsg As String = New String("")

        EstornoPbm = False
        Try
            strRetorno = New ConfirmacaoEstorno
            Select Case sTipo

                Case FARMACIA_POPULAR

                    With strPAR.strPopular
                        If .sFLoginFar Is Nothing OrElse .sFLoginFar = String.Empty Then .sFLoginFar = "" : Configuracao(wTela, "Farmacia Popular", "Usuario Farmacia", .sFLoginFar, ConfiguracaoEnum.Local, "", sCodLoja)
                        If .sFSenhaFar Is Nothing OrElse .sFSenhaFar = String.Empty Then .sFSenhaFar = "" : Configuracao(wTela, "Farmacia Popular", "Senha Farmacia", .sFSenhaFar, ConfiguracaoEnum.Local, "", sCodLoja)

                        If .sFLoginFar.Trim() = String.Empty OrElse .sFSenhaFar.Trim() = String.Empty Then
                            sMsg = "Dados da Farmácia Não Informados Verifique TorlaFen\Manutenção\Sistema ."
                            If wTela IsNot Nothing Then
                                MessageBox.Show(wTela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                MessageBox.Show(sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            Exit Function
                        Else
                            If RetornarDadosVendedorFP(wTela, strPAR.sCodVendedorSistema, .sFLoginVen, .sFSenhaVen) = False Then Exit Function
                            EstornoPbm = FPopular.Estorno(strPAR, strRetorno)
                        End If

                    End With
                Case TRANSACTION_CENTRE

                    strRetorno.strDados = Nothing  'Caso tenha dados de tentativas anteriores
                    If Transaction.AlimentaEstru(strPAR.strDados, strPAR.strProd, Transaction.Procedimento.AnulaTransacao, strRetorno.strDados) = False Then Exit Function
                    If Transaction.Envia(wTela, strRetorno.strDados) = False Then Exit Function

                    EstornoPbm = Transaction.VerRetorno(wTela, strRetorno.strDados, strPAR.strDados.sTerminal, sMsg, "Aguardando Resposta do Estorno !")

                    strRetorno.bTrnOk = EstornoPbm

                    If EstornoPbm = False AndAlso sMsg <> String.Empty Then
                        MessageBox.Show(wTela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case Else
                    frmAguarde = New FormAguarde
                    Select Case sTipo
                        Case WSCONVENIO
                            frmAguarde._sPBM = sTipo
                            ' The function name is the enum member's name as text, which
                            ' FormAguarde receives in _sFuncoes.
                            frmAguarde._sFuncoes = clsWSConvenio.enumWSConvenio_ADM.Cancelamento_TOTAL.ToString
                        Case ELLOMAIS
                            frmAguarde._sPBM = sTipo
                            frmAguarde._sFuncoes = clsElloMais.enumElloMais_ADM.Cancelamento_TOTAL.ToString
                        Case Else
                            Throw New Exception("EstornoPbm - PBM Não Homologado.")
                    End Select
                    ' This is reached only through WSCONVENIO or ELLOMAIS, which set both values.
                    If String.IsNullOrEmpty(frmAguarde._sPBM) = False AndAlso frmAguarde._sFuncoes <> Nothing Then
                        Dim strPrd As New Solicitacao
                        Dim strSolCancTot As New ConfirmacaoAutorizacao
                        strPrd.sNroAutorizacao = strPAR.sNroAutorizacao
                        strPrd.sCodVendedorSistema = strPAR.sCodVendedorSistema
                        strPrd.sCPFVendedorSistema = strPAR.sCPFVendedorSistema
                        strPrd.sCodTerminal = strPAR.sCodTerminal
                        strPrd.sNroVda = strPAR.sNroCupom
                        frmAguarde._sQuemChama = Ocor_CheckOut
                        frmAguarde._strEnvio = strPrd
                        frmAguarde._strResposta = strSolCancTot

                        frmAguarde.ShowDialog(wTela)

                        strSolCancTot = frmAguarde._strResposta
                        strRetorno.bTrnOk = strSolCancTot.bTrnOk
                        strRetorno.sMsg = strSolCancTot.sMsg
                        ' Uses the authorization number returned by the dialog, falling back to
                        ' the one sent.
                        If String.IsNullOrEmpty(strSolCancTot.sNroAutorizacao) = False Then
                            strRetorno.sNroAutorizacao = strSolCancTot.sNroAutorizacao
                        Else
                            strRetorno.sNroAutorizacao = strPrd.sNroAutorizacao
                        End If

                        EstornoPbm = strRetorno.bTrnOk
                    End If

            End Select
        Catch ex As Exception
            Throw New Exception("Erro EstornoPbm" & vbNewLine & ex.Message)

        Finally
            If frmAguarde IsNot Nothing Then frmAguarde.Dispose()
            frmAguarde = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Runs administrative functions. sFuncao is the Description text of a member of the PBM's ADM
    ''' enum, which becomes the member name for FormAguarde; OMEGA uses the UltraCard enum. Returns
    ''' True whenever the dialog ran, whatever its bTrnOk, so callers read strRetorno.bTrnOk for the
    ''' outcome. Exceptions are not rethrown: bTrnOk is cleared and the message is stored in
    ''' strRetorno.sMsg.
    ''' </summary>
    Public Shared Function Executar_ADM(wTela As System.Windows.Forms.IWin32Window, sCodPBM As String, sFuncao As String, sQuemChama As String, _
                                        strPAR As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean
        Executar_ADM = False
        Dim frmAguarde As FormAguarde = Nothing
        Try
            frmAguarde = New FormAguarde
            Select Case sCodPBM
                Case WSCONVENIO
                    frmAguarde._sPBM = sCodPBM
                    frmAguarde._sFuncoes = GetEnumValueFromDescription(Of clsWSConvenio.enumWSConvenio_ADM)(sFuncao)
                Case ELLOMAIS
                    frmAguarde._sPBM = sCodPBM
                    frmAguarde._sFuncoes = GetEnumValueFromDescription(Of clsElloMais.enumElloMais_ADM)(sFuncao)
                Case PREVSAUDEWS
                    frmAguarde._sPBM = sCodPBM
                    frmAguarde._sFuncoes = GetEnumValueFromDescription(Of clsPrevSaudeWS.enumPrevSaudeWS_ADM)(sFuncao)
                Case ULTRACARD
                    frmAguarde._sPBM = sCodPBM
                    frmAguarde._sFuncoes = GetEnumValueFromDescription(Of clsUltraCard.enumUltraCard_ADM)(sFuncao)
                Case OMEGA
                    frmAguarde._sPBM = sCodPBM
                    frmAguarde._sFuncoes = GetEnumValueFromDescription(Of clsUltraCard.enumUltraCard_ADM)(sFuncao)
            End Select

            ' An unknown PBM leaves _sPBM empty. An unmatched description yields "", which VB's
            ' String <> Nothing treats as equal to Nothing. Either case returns False without
            ' showing the dialog.
            If String.IsNullOrEmpty(frmAguarde._sPBM) = False AndAlso frmAguarde._sFuncoes <> Nothing Then
                frmAguarde._sQuemChama = sQuemChama
                frmAguarde._strEnvio = strPAR
                frmAguarde._strResposta = strRetorno
                frmAguarde.ShowDialog(wTela)
                strRetorno = frmAguarde._strResposta
                Executar_ADM = True
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "ClassPBM.Executar_ADM: " & ex.Message
            Executar_ADM = False
        Finally
            If frmAguarde IsNot Nothing Then frmAguarde.Dispose()
            frmAguarde = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Annuls a TRANSACTION_CENTRE transaction by sending an AnulaTransacao message built from
    ''' strAnula.strDados alone. The reply is checked against that terminal, a non-empty failure
    ''' message is shown, and the result is copied to bTrnOk. Other codes throw, and the exception
    ''' is rethrown with a further prefix.
    ''' </summary>
    Public Function AnulaPbm(wTela As System.Windows.Forms.IWin32Window, sTipo As String, _
                                   strAnula As Anula, ByRef strRetorno As ConfirmacaoAnula) As Boolean
        Dim sMsg As String = New String("")

        Try
            AnulaPbm = False
            strRetorno = New ConfirmacaoAnula
            Select Case sTipo

                Case TRANSACTION_CENTRE

                    strRetorno.strDados = Nothing  'Caso tenha dados de tentativas anteriores
                    If Transaction.AlimentaEstru(strAnula.strDados, Nothing, Transaction.Procedimento.AnulaTransacao, strRetorno.strDados) = False Then Exit Function
                    If Transaction.Envia(wTela, strRetorno.strDados) = False Then Exit Function

                    AnulaPbm = Transaction.VerRetorno(wTela, strRetorno.strDados, strAnula.strDados.sTerminal, sMsg, "Aguardando Resposta da Anulação !")

                    strRetorno.bTrnOk = AnulaPbm

                    If AnulaPbm = False AndAlso sMsg <> String.Empty Then
                        MessageBox.Show(wTela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Case Else
                    Throw New Exception("AnulaPbmPbm - PBM Não Homologado.")
            End Select

        Catch ex As Exception
            Throw New Exception("Erro AnulaPbmPbm" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Confirms receipt for sTipo from an already filled Recebimento. EPHARMA, FUNCIONALCARD,
    ''' PREVSAUDE and VIDALINK4 delegate to their modules, and FARMACIA_POPULAR does so after the
    ''' credential checks. TRANSACTION_CENTRE sends a ConfirmacaoTransacao message. FUNCIONALCARD_WS
    ''' and every other code run the FormAguarde FecharVenda step. strRetorno is reset first, and
    ''' exceptions are rethrown with a prefix.
    ''' </summary>
    Public Function ConfirmaRecebimento(wtela As System.Windows.Forms.IWin32Window, sTipo As String,
                                        strPAR As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento) As Boolean
        Dim frmAguarde1 As FormAguarde = Nothing
        Dim sMsg As New String("")
        ConfirmaRecebimento = False
        Try
            strRetorno = New ConfirmacaoRecebimento

            Select Case sTipo

                Case EPHARMA
                    ConfirmaRecebimento = PBM.Epharma.Confirma(wtela, strPAR, strRetorno)

                Case FARMACIA_POPULAR
                    With strPAR.strPopular

                        If .sFLoginFar Is Nothing OrElse .sFLoginFar = String.Empty Then .sFLoginFar = "" : Configuracao(wtela, "Farmacia Popular", "Usuario Farmacia", .sFLoginFar, ConfiguracaoEnum.Local, "", sCodLoja)
                        If .sFSenhaFar Is Nothing OrElse .sFSenhaFar = String.Empty Then .sFSenhaFar = "" : Configuracao(wtela, "Farmacia Popular", "Senha Farmacia", .sFSenhaFar, ConfiguracaoEnum.Local, "", sCodLoja)

                        If .sFLoginFar.Trim() = String.Empty OrElse .sFSenhaFar.Trim() = String.Empty Then
                            sMsg = "Dados da Farmácia Não Informados Verifique TorlaFen\Manutenção\Sistema ."
                            If wtela IsNot Nothing Then
                                MessageBox.Show(wtela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                MessageBox.Show(sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            Exit Function
                        Else
                            If RetornarDadosVendedorFP(wtela, strPAR.sCodVendedorSistema, .sFLoginVen, .sFSenhaVen) = False Then Exit Function

                            ConfirmaRecebimento = FPopular.ConfirmaRecebimento(strPAR, strRetorno)
                        End If
                    End With

                Case FUNCIONALCARD
                    ConfirmaRecebimento = PBM.FuncionalCard.Confirma(wtela, strPAR, strRetorno)

                Case FUNCIONALCARD_WS
                    frmAguarde1 = New FormAguarde
                    frmAguarde1._sFuncoes = enumFuncoesPadroes.FecharVenda.ToString
                    frmAguarde1._sPBM = sTipo
                    frmAguarde1._strEnvio = strPAR
                    frmAguarde1._strResposta = strRetorno
                    frmAguarde1.ShowDialog(wtela)
                    strRetorno = frmAguarde1._strResposta
                    ConfirmaRecebimento = strRetorno.bTrnOk

                Case PREVSAUDE
                    ConfirmaRecebimento = PBM.PrevSaude.Confirma(wtela, strPAR, strRetorno)

                Case VIDALINK4
                    ConfirmaRecebimento = VidaLink.Confirma(strPAR, strRetorno)

                Case TRANSACTION_CENTRE
                    strRetorno.strDados = Nothing
                    If Transaction.AlimentaEstru(strPAR.strDados, strPAR.strProd, Transaction.Procedimento.ConfirmacaoTransacao, strRetorno.strDados) = False Then Exit Function
                    If Transaction.Envia(wtela, strRetorno.strDados) = False Then Exit Function
                    ConfirmaRecebimento = Transaction.VerRetorno(wtela, strRetorno.strDados, strPAR.strDados.sTerminal, sMsg, "Aguadando Resposta da Confirmação de Recebimento !")

                    strRetorno.bTrnOk = ConfirmaRecebimento

                    If ConfirmaRecebimento = False AndAlso sMsg <> String.Empty Then
                        MessageBox.Show(wtela, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Function
                    End If
                    ' On success, the receipt text is taken from s029_000 when it is filled. An
                    ' empty field leaves sComprovante empty while the result stays True.
                    If strRetorno.strDados.s029_000 Is Nothing OrElse strRetorno.strDados.s029_000 = String.Empty Then Exit Function
                    strRetorno.sComprovante = strRetorno.strDados.s029_000

                Case Else
                    frmAguarde1 = New FormAguarde
                    frmAguarde1._sFuncoes = enumFuncoesPadroes.FecharVenda.ToString
                    frmAguarde1._sPBM = sTipo
                    frmAguarde1._strEnvio = strPAR
                    frmAguarde1._strResposta = strRetorno
                    frmAguarde1.ShowDialog(wtela)
                    strRetorno = frmAguarde1._strResposta
                    ConfirmaRecebimento = strRetorno.bTrnOk


            End Select
        Catch ex As Exception
            Throw New Exception("Erro ConfirmaRecebimento" & vbNewLine & ex.Message)

        Finally

            If frmAguarde1 IsNot Nothing Then frmAguarde1.Dispose()
            frmAguarde1 = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Applies to every code. It fills strPAR.strItemPadrao, and the seller when empty, from the
    ''' grid through PreencheProdutos, then runs the FormAguarde FecharVenda step. strPAR is a ByVal
    ''' structure, so the filled items reach only this copy and the dialog, not the caller.
    ''' </summary>
    Public Function ConfirmaRecebimento(wtela As System.Windows.Forms.IWin32Window, sTipo As String, _
                                        ProdutoDataGridView As DataGridView, dtReceita As DataTable, _
                                        strPAR As Recebimento, ByRef strRetorno As ConfirmacaoRecebimento) As Boolean
        Dim frmAguarde1 As FormAguarde = Nothing
        Dim strAuxF3 As FrmShowAlert = Nothing
        Dim sMsg As New String("")
        ConfirmaRecebimento = False
        Try
            strRetorno = New ConfirmacaoRecebimento

            Select Case sTipo

                Case Else
                    Auxiliar.IniciaShow(strAuxF3, "Colhendo Dados Para Envio...", wtela)
                    PreencheProdutos(sTipo, ClassPBM.enumFuncoesPadroes.FecharVenda, _
                                     strPAR.sCodVendedorSistema, strPAR.strItemPadrao, ProdutoDataGridView, dtReceita)
                    Auxiliar.FechaShow(strAuxF3)
                    frmAguarde1 = New FormAguarde
                    frmAguarde1._sFuncoes = enumFuncoesPadroes.FecharVenda.ToString
                    frmAguarde1._sPBM = sTipo
                    frmAguarde1._strEnvio = strPAR
                    frmAguarde1._strResposta = strRetorno
                    frmAguarde1.ShowDialog(wtela)
                    strRetorno = frmAguarde1._strResposta
                    ConfirmaRecebimento = strRetorno.bTrnOk


            End Select
        Catch ex As Exception
            Throw New Exception("Erro ConfirmaRecebimento" & vbNewLine & ex.Message)

        Finally
            Auxiliar.FechaShow(strAuxF3)
            If frmAguarde1 IsNot Nothing Then frmAguarde1.Dispose()
            frmAguarde1 = Nothing
        End Try
    End Function

#End Region

#Region "Utilitarios"

    ''' <summary>
    ''' Copies without overwriting. An existing destination, a missing source or any other IO error
    ''' returns False, and the exception is discarded.
    ''' </summary>
    Public Shared Function CopyFile(sFileOrigem As String, sFileDestino As String) As Boolean
        CopyFile = False
        Try
            System.IO.File.Copy(sFileOrigem, sFileDestino)
            CopyFile = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Closing step for WSCONVENIO, ULTRACARD and OMEGA. WSCONVENIO cancels the whole transaction
    ''' when bImprimiuCpv is False and otherwise confirms with strRecebimento. ULTRACARD and OMEGA
    ''' confirm with strRecebimento. Other codes show no dialog and keep the initial True result.
    ''' Exceptions are not rethrown: the message goes to sMsg and the result becomes False.
    ''' </summary>
    Public Shared Function EncerrarTransacao(wTela As System.Windows.Forms.IWin32Window, _
                    ByRef strRecebimento As Recebimento, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean
        EncerrarTransacao = True
        Dim frmAguarde As FormAguarde = Nothing
        Dim dados As New Solicitacao
        Try
            frmAguarde = New FormAguarde
            ' The response handed to the dialog starts with bTrnOk False.
            strRetorno.bTrnOk = False
            Select Case strRetorno.sCodPbm
                Case WSCONVENIO,
                    ULTRACARD,
                    OMEGA
                    If strRetorno.sCodPbm = WSCONVENIO Then
                        dados = New Solicitacao
                        dados.sNroAutorizacao = strRetorno.sNroAutorizacao
                        dados.sCodTerminal = strRetorno.sCodTerminal
                        frmAguarde._sPBM = strRetorno.sCodPbm
                        ' When the receipt has not been printed, Cancelamento_TOTAL is sent with
                        ' only the authorization number and terminal.
                        If strRetorno.bImprimiuCpv = False Then
                            frmAguarde._sFuncoes = clsWSConvenio.enumWSConvenio_ADM.Cancelamento_TOTAL.ToString
                            frmAguarde._strEnvio = dados
                        Else
                            frmAguarde._sFuncoes = enumFuncoesPadroes.ConfirmarTransacao.ToString
                            frmAguarde._strEnvio = strRecebimento
                        End If
                    Else
                        dados = New Solicitacao
                        dados.sNroAutorizacao = strRetorno.sNroAutorizacao
                        dados.sCodTerminal = strRetorno.sCodTerminal
                        dados.strDadosPadrao.sSenha_Beneficiario = strRetorno.strDadosPadrao.sSenha_Beneficiario
                        frmAguarde._sPBM = strRetorno.sCodPbm
                        frmAguarde._strEnvio = dados
                        frmAguarde._sFuncoes = enumFuncoesPadroes.ConfirmarTransacao.ToString
                        frmAguarde._strEnvio = strRecebimento
                    End If

                Case Else
            End Select

            If String.IsNullOrEmpty(frmAguarde._sPBM) = False AndAlso frmAguarde._sFuncoes <> Nothing Then
                frmAguarde._sQuemChama = Ocor_CheckOut
                frmAguarde._strResposta = strRetorno

                frmAguarde.ShowDialog(wTela)

                strRetorno = frmAguarde._strResposta
                EncerrarTransacao = strRetorno.bTrnOk
            End If

        Catch ex As Exception
            strRetorno.sMsg = "ClassPBM.EncerrarTransacao: " & ex.Message
            EncerrarTransacao = False
        Finally
            ' bTrnOk is set here to this method's own result, which follows the dialog's bTrnOk
            ' when the dialog ran, and sMsg is cleared whenever that is True.
            strRetorno.bTrnOk = EncerrarTransacao
            If strRetorno.bTrnOk = True Then
                strRetorno.sMsg = ""
            End If
            If frmAguarde IsNot Nothing Then frmAguarde.Dispose()
            frmAguarde = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Reads the PBM's sequence number from the local database and left-pads it with zeros to four
    ''' characters, e.g. 7 becomes "0007". A failed connection or a missing row throws, and every
    ''' error is rethrown with a prefix, so messages nest.
    ''' </summary>
    Public Shared Function PegaNroSequencial(sPbm As String) As String
        Dim dtAux As New DataTable
        Dim oGeneric As New ADOSeven.GenericSql
        Dim oCmd As New GenericCommand
        Dim oServer As New Util.Server
        PegaNroSequencial = String.Empty
        Try
            If VerDadosInicial(Nothing, oServer, oCmd.Connection, False, False, sCodLoja) Then
                oCmd.CommandText = StringConexao.SelectNroSequencial(String.Empty, sCodLoja, sPbm)
                If oGeneric.GenericReadSql(dtAux, oCmd, "TB_NUMERO_SEQ") AndAlso dtAux.Rows.Count > 0 Then
                    PegaNroSequencial = objSTR.PadL(dtAux.Rows(0)("NRO_SEQUENCIAL"), 4, "0"c)
                Else
                    Throw New Exception("PegaNroSequencial - " & vbNewLine & "Não Foi Possível Obter Número!")
                End If
            Else
                Throw New Exception("PegaNroSequencial - " & vbNewLine & "Não Foi Possível Conectar ao Banco Local!")
            End If
        Catch ex As Exception
            Throw New Exception("Erro PegaNroSequencial - " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Step names sent as text through ToString into FormAguarde._sFuncoes. Renaming a member
    ''' changes the text the dialog receives.
    ''' </summary>
    Public Enum enumFuncoesPadroes
        ConfirmarTransacao
        FecharVenda
        IniciarPagamento
        PreAutorizacao
    End Enum
#End Region

#Region "Aux F3"

    ''' <summary>
    ''' Fills the seller login and password when the caller passed them empty. It first tries the
    ''' per-seller configuration keys "Usuario FP &lt;code&gt;" and "Senha FP &lt;code&gt;", then
    ''' the "Farmacia Popular" section of an ini file in the Windows directory. Values already given
    ''' are kept. Both are trimmed on success; if either is blank, a message is shown and False is
    ''' returned.
    ''' </summary>
    Public Shared Function RetornarDadosVendedorFP(wTela As System.Windows.Forms.IWin32Window, sCodVendedor As String, ByRef sUsuario As String, ByRef sSenha As String) As Boolean
        RetornarDadosVendedorFP = False
        'Busca Login/senha do Vendedor-PBM'
        If String.IsNullOrEmpty(sWinDir) Then objAUX.GetWindowsDir(sWinDir)
        ' sWinDir is looked up only while it is empty. AjeitaPath is applied with "\" before the
        ' ini file name is appended.
        objAUX.AjeitaPath(sWinDir, "\")
        If String.IsNullOrEmpty(sUsuario) Then
            sUsuario = String.Empty
            If String.IsNullOrEmpty(sCodVendedor) = False Then Configuracao(wTela, "Farmacia Popular", "Usuario FP " & sCodVendedor, sUsuario, ConfiguracaoEnum.Vendedor, "", sCodLoja)
            If String.IsNullOrEmpty(sUsuario) Then objINI.VarIni("Farmacia Popular", "Usuario Vendedor", sUsuario, sWinDir & "ellevan.ini")
        End If
        If String.IsNullOrEmpty(sSenha) Then
            sSenha = String.Empty
            If String.IsNullOrEmpty(sCodVendedor) = False Then Configuracao(wTela, "Farmacia Popular", "Senha FP " & sCodVendedor, sSenha, ConfiguracaoEnum.Vendedor, "", sCodLoja)
            If String.IsNullOrEmpty(sSenha) Then objINI.VarIni("Farmacia Popular", "Senha Vendedor", sSenha, sWinDir & "ellevan.ini")
        End If

        If sUsuario.Trim() = String.Empty OrElse sSenha.Trim() = String.Empty Then
            MessageBox.Show(wTela, "Dados do Login do Vendedor da Farmácia Popular, Não Localizados !" & Chr(13) & "Verifique Manutenção/Sistema", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        Else
            sUsuario = sUsuario.Trim()
            sSenha = sSenha.Trim()
            RetornarDadosVendedorFP = True
        End If
    End Function

#End Region

#Region "LOG"

    ''' <summary>
    ''' Appends one line to a file under LOGPBM in the current directory, creating the folder when
    ''' needed. The file name is the PBM code, an underscore and six characters starting at the
    ''' third position of Data.DToS of the current date. The extension is the terminal padded to
    ''' three digits, e.g. terminal "7" gives ".007". Blank text writes nothing, and errors are
    ''' rethrown with a prefix.
    ''' </summary>
    Public Shared Sub CriaLog(stxtLog As String, sCodRel As String, sTerminal As String, sTipoPBM As String)
        Dim sPathLog As New String("")
        Dim sArquLog As New String("")
        Dim Data As New Auxiliares.Data
        Dim clsArqTexto As IO.StreamWriter = Nothing

        Try
            If stxtLog.Trim <> String.Empty Then
                sPathLog = CurDir() & "\LOGPBM\"
                If Not System.IO.Directory.Exists(sPathLog) Then
                    System.IO.Directory.CreateDirectory(sPathLog)
                End If
                sArquLog = Data.DToS(Util.PegaData())
                sArquLog = sTipoPBM & "_" & sArquLog.Substring(2, 6) & "." & objSTR.PadL(sTerminal, 3, "0"c)

                ' The append flag is True when the file already exists, so lines are added to it;
                ' otherwise a new file is created.
                clsArqTexto = New IO.StreamWriter(sPathLog & sArquLog, IO.File.Exists(sPathLog & sArquLog))
                clsArqTexto.WriteLine(stxtLog)
                clsArqTexto.Close()

            End If

        Catch ex As Exception
            Throw New Exception("CriaLog - " & vbNewLine & ex.Message)
        Finally
            If clsArqTexto IsNot Nothing Then clsArqTexto.Close()
        End Try
    End Sub

#End Region

#Region "Tratamentos"

    ''' <summary>
    ''' Returns the Description attribute text of the enum value, or the member name when that
    ''' member has no Description.
    ''' </summary>
    Public Shared Function GetEnumDescription(value As [Enum]) As String
        ' Of a value with two names (WSConvenio's functions), the name that carries the Description.
        Dim fieldInfo = value.GetType().GetFields().Where(Function(f) f.IsLiteral AndAlso f.GetValue(Nothing).Equals(value)).OrderByDescending(Function(f) f.IsDefined(GetType(DescriptionAttribute), False)).First()
        Dim attributes = DirectCast(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        If attributes.Length > 0 Then
            Return attributes(0).Description
        Else
            Return value.ToString()

        End If
    End Function

    ''' <summary>
    ''' Returns the name, not the value, of the member whose Description equals the text exactly, or
    ''' "" when none matches. A non-enum T throws ArgumentException, and SingleOrDefault throws when
    ''' two members share the description.
    ''' </summary>
    Public Shared Function GetEnumValueFromDescription(Of T)(description As String) As String
        Dim tEnum As Type = GetType(T)
        If Not tEnum.IsEnum Then Throw New ArgumentException()
        Dim fields() As Reflection.FieldInfo = tEnum.GetFields()
        Dim field = fields.SelectMany(Function(f) f.GetCustomAttributes(GetType(DescriptionAttribute), False), _
                                      Function(f, a) New With {.Field = f, .Att = a}) _
                          .Where(Function(a) DirectCast(a.Att, DescriptionAttribute).Description = description) _
                          .SingleOrDefault()
        If field IsNot Nothing Then
            Return field.Field.Name
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Enum.Parse accepts a member name (case-sensitive) or a numeric text. Anything it rejects,
    ''' and any failed conversion to Integer, gives -1.
    ''' </summary>
    Public Shared Function GetEnumValueFromString(Of T)(description As String) As Integer
        Try
            GetEnumValueFromString = DirectCast([Enum].Parse(GetType(T), description), Integer)
        Catch ex As Exception
            GetEnumValueFromString = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the first row whose cell in oColuna equals oConteudo under VB's
    ''' late-bound = comparison, or -1. Errors such as an unknown column are swallowed and also give
    ''' -1.
    ''' </summary>
    Public Shared Function findInDataGridView(dgvDados As DataGridView, oColuna As Object, oConteudo As Object) As Integer
        findInDataGridView = -1
        Try
            If dgvDados IsNot Nothing OrElse dgvDados.Rows.Count > 0 Then
                For Each dgvRow As DataGridViewRow In dgvDados.Rows
                    If dgvRow.Cells(oColuna).Value = oConteudo Then
                        findInDataGridView = dgvRow.Cells(oColuna).RowIndex
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception


        End Try
    End Function

    ''' <summary>
    ''' sChave is a DataTable.Select filter expression, e.g. "COD_PRODUTO = '123'". Returns the
    ''' position in Rows of the first match, or -1 when none matches. An invalid expression throws
    ''' with a prefix.
    ''' </summary>
    Public Function FindIndexInDT(dtDados As DataTable, sChave As String) As Integer
        Dim dtRows() As DataRow = Nothing
        FindIndexInDT = -1
        Try
            dtRows = dtDados.Select(sChave)
            If dtRows IsNot Nothing AndAlso dtRows.Count > 0 Then
                FindIndexInDT = dtDados.Rows.IndexOf(dtRows(0))
            End If
        Catch ex As Exception
            FindIndexInDT = -1
            Throw New Exception("FindIndexInDT: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Removes accents, drops "&amp;" and "@" and turns "-" into a space, e.g. "A&amp;B-C" becomes
    ''' "AB C". Null or empty input gives "". PreencheProdutos uses it on manufacturer names.
    ''' </summary>
    Public Shared Function TiraCaracteresEspeciais(sTexto As String) As String
        If String.IsNullOrEmpty(sTexto) = False Then
            sTexto = objAUX.TiraAcento(sTexto)
            TiraCaracteresEspeciais = sTexto.Replace("&", "").Replace("@", "").Replace("-", " ")
        Else
            TiraCaracteresEspeciais = ""
        End If

    End Function

    ''' <summary>
    ''' Reads product detail for sCodPrd: bGotas is True when FLAG_DETALHE is "G", and dQtdAd takes
    ''' QTA_DETALHE. The defaults 1 and False apply when no row is found. They are set only after
    ''' the connection check, so a failed connection leaves the caller's values unchanged.
    ''' </summary>
    Public Shared Sub VerificaQtdCaixa(sCodPrd As String, ByRef dQtdAd As Decimal, ByRef bGotas As Boolean)
        Dim Dt As New DataTable
        Dim oCmd As New GenericCommand
        Dim oGeneric As New ADOSeven.GenericSql
        Dim oServer As New Util.Server
        Try
            If VerDadosInicial(Nothing, oServer, oCmd.Connection, False, False, sCodLoja) = False Then
                MessageBox.Show("Não Foi Possível Conectar ao Banco Local!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            dQtdAd = 1
            bGotas = False
            Dt = New DataTable
            oCmd.CommandText = ClassComando.SelectTipoDetalhePrd(sCodPrd)
            If oGeneric.GenericReadSql(Dt, oCmd, "TB_PRODUTO_RELACIONA") AndAlso Dt.Rows.Count > 0 Then
                bGotas = Dt.Rows(0).Item("FLAG_DETALHE").ToString().Trim() = "G"
                dQtdAd = (Dt.Rows(0).Item("QTA_DETALHE"))
            End If

        Catch ex As Exception
            Throw New Exception("VerificaQtdDuracao - " & vbNewLine & ex.Message)
        End Try
    End Sub

#End Region

End Class
