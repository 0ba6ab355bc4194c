' Declares the shared data shapes of the Nota class for building electronic invoices. The enums
' cover ICMS and ICMS-ST base modes, tax situation codes, payment, freight and NF-e header fields.
' The structures carry client, product, invoice, transport and tax data, and string constants hold
' result codes. Two shared routines act on that data: GravarNFeAdmExt chooses between UpdateNfe
' and GetnNFe and tells the user when the call succeeds. prcCSTs copies the PIS, COFINS and ICMS
' situation codes from a NotaProduto into the most recently appended item of an Invoicy.Envio, so
' it must run after that item has been added.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Auxiliar.RegAcc
Imports Auxiliares.Constantes
Imports TorneRia

Imports System.ComponentModel
Imports System.ServiceModel.Channels
Imports System.Windows.Forms

Imports System.Data.SqlClient

Imports ClassNota.Invoicy
Imports System.Xml.Serialization


Partial Public Class Nota

#Region "Variaveis"
    ''' <summary>
    ''' Members have no explicit values, so mod0 through mod3 are 0 through 3, and the Description
    ''' attribute carries the display text; reordering members changes their numeric values.
    ''' </summary>
    Public Enum enumModalidadeBCICMS
        <Description("Margem Valor Agregado (%)")> mod0
        <Description("Pauta (Valor)")> mod1
        <Description("Preço Tabelado Máx (Valor)")> mod2
        <Description("Valor da Operação")> mod3
    End Enum

    ''' <summary>
    ''' Uses the same implicit numbering as enumModalidadeBCICMS, here running from mod0 = 0 to mod6
    ''' = 6, with each Description supplying the label.
    ''' </summary>
    Public Enum enumModalidadeBCICMSST
        <Description("Preço Tabelado ou Máximo Sugerido")> mod0
        <Description("Lista Negativa (Valor)")> mod1
        <Description("Lista Positiva (Valor)")> mod2
        <Description("Lista Neutra (Valor)")> mod3
        <Description("Margem Valor Agregado (%)")> mod4
        <Description("Pauta (Valor)")> mod5
        <Description("Valor da Operação")> mod6
    End Enum

    ''' <summary>
    ''' Values are positional, not the code in the name: ICMS00 is 0, ICMS10 is 1 and ICMS90 is 10,
    ''' and the Simples block continues from ICMSSN101 = 11 to ICMSSN900 = 20. The integer value
    ''' never equals the digits in the member name, and inserting a member shifts every later value.
    ''' </summary>
    Public Enum enumCodigosICMS
        '---------------------------------
        '-
        '-  REGIÃO NORMAL
        '-
        '-------------------------------------
        <Description("Tributada Integral")> ICMS00
        <Description("Tributada com Cobrança do ICMS por ST")> ICMS10
        <Description("Com Redução da Base de Cálculo")> ICMS20
        <Description("Isenta ou Não Tributada e com Cobrança do ICMS por ST")> ICMS30
        <Description("Isenta")> ICMS40
        <Description("Não Tributada")> ICMS41
        <Description("Suspensão")> ICMS50
        <Description("Diferimento")> ICMS51
        <Description("Cobrado Anteriormente por ST")> ICMS60
        <Description("Com Redução da Base de Cálculo e Cobrança do ICMS por ST")> ICMS70
        <Description("Outras")> ICMS90

        '-----------------------------
        '-
        '- SIMPLES
        '-
        '-------------------------------------
        <Description("Tributada com Permissão de Crédito")> ICMSSN101
        <Description("Tributada sem Permissão de Crédito")> ICMSSN102
        <Description("Isenção do ICMS para Faixa de Receita Bruta")> ICMSSN103
        <Description("Tributada com Permissão de Crédito e com Cobrança do ICMS por ST")> ICMSSN201
        <Description("Tributada sem Permissão de Crédito e com Cobrança do ICMS por ST")> ICMSSN202
        <Description("Isenção do ICMS para Faixa de Receita Bruta e com Cobrança do ICMS por ST")> ICMSSN203
        <Description("Imune")> ICMSSN300
        <Description("Não Tributada")> ICMSSN400
        <Description("ICMS Cobrado Anteriormente por ST ou por Antecipação")> ICMSSN500
        <Description("Outros")> ICMSSN900

    End Enum

    ''' <summary>
    ''' Has implicit values, from Administrativo = 0 to Movimentacao = 3.
    ''' </summary>
    Public Enum enum_TELA
        Administrativo
        CheckOut
        Compra
        Movimentacao

    End Enum

    ''' <summary>
    ''' Result codes are held as strings, so checks against them are text comparisons; "0" marks
    ''' success and the negative values separate the kinds of failure named by each constant.
    ''' </summary>
    Public Structure strCodigos
        Public Const sCodigoOK As String = "0"
        Public Const sCodigoSemMensagem As String = "999999"
        Public Const sCodigoERComunicacao As String = "-1"
        Public Const sCodigoERAbandono As String = "-2"
        Public Const sCodigoERFuncao As String = "-5"
        Public Const sCodigoEREnvio As String = "-10"
        Public Const sCodigoWS_Iniciar As String = "-777"
        Public Const sCodigoEx As String = "-999999"
    End Structure

    ''' <summary>
    ''' Holds the success code for Invoicy responses; it has the same text as
    ''' strCodigosSefaz.sCodigoOK, so a "100" alone does not show which layer answered.
    ''' </summary>
    Public Structure strCodigosInvoicy
        Public Const sCodigoOK As String = "100"
    End Structure

    ''' <summary>
    ''' Keeps status codes as text. Besides the general success code there are distinct accepted
    ''' codes for cancellation, number voiding and events, plus a denial code, so a check against
    ''' sCodigoOK alone does not match those.
    ''' </summary>
    Public Structure strCodigosSefaz
        Public Const sCodigoOK As String = "100"
        Public Const sCodigoOKCancelamento As String = "101"
        Public Const sCodigoOKInutilizacao As String = "102"
        Public Const sCodigoOKParalizadoMomentaneamente As String = "108"
        Public Const sCodigoOKParalizadoSemPrevisao As String = "109"
        Public Const sCodigoOKEvento As String = "135"
        Public Const sCodigoUsoDenegado As String = "302"

    End Structure

    ''' <summary>
    ''' Groups a forced-CFOP flag with the default CFOP and operation text; unset fields read as
    ''' False and Nothing.
    ''' </summary>
    Public Structure strTelaCFOP
        Public bForcaCfop As Boolean
        Public sCfopPadrao As String
        Public sOperacao As String
    End Structure

#End Region


#Region "Enums"
    ''' <summary>
    ''' Member names start with an underscore because a Visual Basic identifier cannot begin with a
    ''' digit; values are implicit, 0 to 2.
    ''' </summary>
    Public Enum enumModelo
        <Description("2B - Cupom Fiscal Emitido por Máquina Registradora (não ECF)")> _2B
        <Description("2C - Cupom Fiscal PDV")> _2C
        <Description("2D - Cupom Fiscal Emitido por ECF")> _2D
    End Enum

#End Region
#Region "Estruturas NFe"
    ''' <summary>
    ''' Holds one column definition: field name, header text, an integer size and a check-box flag,
    ''' all set together through the constructor.
    ''' </summary>
    Public Class clsColumnsVisible
        Public Nome As String
        Public HeaderText As String
        Public Tamanho As Integer
        Public bCheckBox As Boolean

        Public Sub New(ByVal pNome As String, ByVal pHeaderText As String, ByVal pTamanho As Integer, ByVal pCheckBox As Boolean)
            Nome = pNome
            HeaderText = pHeaderText
            Tamanho = pTamanho
            bCheckBox = pCheckBox
        End Sub
    End Class

    ''' <summary>
    ''' Combines ST difference totals with the per-item breakdown in oProdutos; the list starts as
    ''' Nothing, so it must be created before items are added.
    ''' </summary>
    Public Class clsDiferencalST
        Public vTotalBCST As Double
        Public vTotalST As Double
        Public vTotalFCP As Double
        Public oProdutos As List(Of clsDiferencalSTProdutos)
    End Class

    ''' <summary>
    ''' Holds one item's ST difference values, identified by sequence and product code, with the
    ''' computed base, ST and FCP amounts.
    ''' </summary>
    Public Class clsDiferencalSTProdutos
        Public SeqItem As Integer
        Public CodigoProduto As String
        Public CST As String
        Public CFOP As String
        Public Tributado As String
        Public vBCST As Double
        Public vST As Double
        Public vFCP As Double
        Public pST As Double ' Aliquota do Item

    End Class
    ''' <summary>
    ''' Holds constants only: the document type text and the model number "55" used for NF-e.
    ''' </summary>
    Public Structure DadosInfNFe
        ''' <summary>
        ''' Versão
        ''' </summary>
        ''' <remarks></remarks>
        Public Const NFeModeloDocumento As String = "NFe"
        Public Const NFeModelo As String = "55"
    End Structure

#End Region

#Region "Estruturas FatEle"
    ''' <summary>
    ''' Most fields are Object, so any value can be assigned and readers must convert it before use;
    ''' the fields from cUF on are plain strings.
    ''' </summary>
    Public Structure NotaCliente
        Public sDscRazao, sNroCnpj, sDscEndereco, sNroImovel, sBairro, sNroCep, sMunicipio, sNroDDD, sNroTel, sNroCelular, sUF, sDscEstadual, sComplemento, sEmail, sDependente, sCodCliente As Object
        Public sFlagCliente As Object 'Usado para saber se é fisica ou juridica
        Public sCodSuframa As Object
        Public cUF As String
        Public cMunFg As String
        Public CRT As String
        Public xFant As String
        Public indIEDest As String

    End Structure

    ''' <summary>
    ''' Holds a dependent's name and address data, all typed Object like NotaCliente.
    ''' </summary>
    Public Structure NotaDependente
        Public sRazao As Object
        Public sComplemento As Object
        Public sEmail As Object
        Public sEndereco As Object
        Public sMunicipio As Object
        Public sUf As Object
    End Structure

    ''' <summary>
    ''' Marked Serializable so it can go through .NET serialization; as a structure, assignment
    ''' copies every field, while Object fields copy only their references.
    ''' </summary>
    <Serializable()>
    Public Structure NotaProduto
        Public sDscProduto As Object
        Public sCodProduto As Object
        Public sCodTipoProduto As Object
        Public sNroVenda As Object
        Public sCodClassificacao As Object
        Public sDscClassificacao As Object
        Public sCfop As Object
        Public sDscCfop As Object
        Public sTributado As Object
        Public sCodSituacao As Object
        Public sCodBarra As Object
        Public sDtFab As Object
        Public sDtVal As Object
        Public sNroLote As Object
        Public sDesVen As Object
        Public sCdUsu As Object
        Public sCdCrm As Object
        Public sCdRcta As Object
        Public sDtRcta As Object
        Public sCdSecao As Object
        Public sCdOrigem As Object
        Public sCdPis As Object
        Public sCdCofins As Object
        Public sControle As Object
        Public sCdUnidade As Object
        Public sOperacao As Object
        Public sNroPedido As Object
        Public sCodAlt As Object

        Public sCEST As Object
        Public sCdMaq As Object

        Public sDscOperacao As Object
        Public scProdANVISA As Object
        Public sinfAdProd As Object
        Public smotDesICMS As Object
        ''' <summary>
        ''' From here quantities, prices, discounts and rates are Decimal, which default to 0 rather
        ''' than Nothing, so an unset amount reads as zero.
        ''' </summary>
        Public dQtde As Decimal
        Public dDesc1 As Decimal
        Public dDesc2 As Decimal
        Public dDesc3 As Decimal
        Public dDescCx As Decimal
        Public dVlrUnit As Decimal
        Public dVlrVda As Decimal
        Public dVlrCpa As Decimal
        Public dTributacao As Decimal
        Public dSituacao As Decimal
        Public dVlrIpi As Decimal
        Public dSubs As Decimal
        Public dCoo As Decimal
        Public dQtLot As Decimal

        Public dVlPmc As Decimal
        Public dVlPro As Decimal
        Public dVldscPro As Decimal
        Public dVlDscTv As Decimal
        Public dEmbalagem As Decimal
        Public dPerPis As Decimal
        Public dPerCofins As Decimal
        Public dDespesas As Decimal

        ''' <summary>
        ''' Percentual
        ''' </summary>
        ''' <remarks></remarks>
        Public dProdUf As Decimal

        ''' <summary>
        ''' Valor ICMS
        ''' </summary>
        ''' <remarks></remarks>
        Public dIcmsUf As Decimal

        Public dInterEst As Decimal
        Public dInterPart As Decimal
        Public dFCPUF As Decimal
        Public dValorFCPUF As Decimal

        ''' <summary>
        ''' Valor ICMS
        ''' </summary>
        ''' <remarks></remarks>
        Public dValorIcmsUf As Decimal

        ''' <summary>
        ''' Valor ICMS
        ''' </summary>
        ''' <remarks></remarks>
        Public dValorIcmsRem As Decimal

        ''' <summary>
        ''' Percentual
        ''' </summary>
        ''' <remarks></remarks>
        Public dPerSituacao As Decimal

        ''' <summary>
        ''' Valor
        ''' </summary>
        ''' <remarks></remarks>
        Public dBase As Decimal

        ''' <summary>
        ''' Valor
        ''' </summary>
        ''' <remarks></remarks>
        Public dBaseRet As Decimal

        ''' <summary>
        ''' Valor
        ''' </summary>
        ''' <remarks></remarks>
        Public dBaseSt As Decimal


        Public dSubsRetido As Decimal

        Public dFrete As Decimal
        Public dPER_REDUCAO As Decimal
        Public dPerMva As Decimal

        Public dpICMSDeson As Decimal
        Public dvICMSDeson As Decimal
        Public dVlrLiquido As Decimal
        Public dTributacaoOriginal As Decimal

        Public iSeqFis As Integer
        Public dDiferencialvBCST As Decimal
        Public dDiferencialvST As Decimal
        Public dDiferencialvFCP As Decimal
        Public dIcmsRetido As Decimal
        Public dIcmsSubstituto As Decimal
        Public bFlagDiferencialST As Boolean

    End Structure

    ''' <summary>
    ''' Describes one installment: due date as text, installment number, starting term and day
    ''' count, with both the total and the installment amount kept.
    ''' </summary>
    Public Structure Fatura
        Public sDtaVenc As String
        Public iParcela As Integer
        Public iPrazoNrDiaIni As Integer
        Public iNrDias As Integer
        Public dValor As Decimal
        Public dValorParc As Decimal

    End Structure

    Public Structure TranspVeiculo
        Public sPlaca As String
        Public sUF As String
        Public srNTC As String
    End Structure

    ''' <summary>
    ''' lstLacres starts as Nothing; because TranspVolume is a structure, copying it copies only the
    ''' list reference, so both copies share one seal list.
    ''' </summary>
    Public Structure TranspVolume
        Public sQuantidade As String
        Public sEspecie As String
        Public sMarca As String
        Public sNumero As String
        Public dPesoLiquido As Decimal
        Public dPesoBruto As Decimal
        Public lstLacres As List(Of String)
    End Structure

    ''' <summary>
    ''' Embeds TranspVeiculo and TranspVolume by value, so assigning a Transportador copies them
    ''' too, apart from the shared lstLacres list.
    ''' </summary>
    Public Structure Transportador
        Public sRazao As String
        Public sCnpj As String
        Public sInscricao As String
        Public sEndereco As String
        Public sMunicipio As String
        Public sUf As String
        Public sFreteModalidade As String
        Public dFreteValor As Decimal
        Public dOutrasDespesas As Decimal

        Public strTranspVeiculo As TranspVeiculo
        Public strTranspVolume As TranspVolume

        Public sDadosAdicionais As String
    End Structure

    ''' <summary>
    ''' dhEntrega and dhHashEntrega are DateTime values, which carry no UTC offset, so each has its
    ''' time zone in a separate fuso string; nDoc is Long and holds numbers past the Integer range.
    ''' </summary>
    Public Structure ComprovanteEntrega
        Public tpAutor As Integer
        Public dhEntrega As DateTime
        Public fusoEntrega As String
        Public nDoc As Long
        Public xNome As String

        Public latitude As String
        Public longitude As String

        Public hashEntrega As String
        Public dhHashEntrega As DateTime
        Public fusoHashEntrega As String
    End Structure

#End Region

    ''' <summary>
    ''' Holds header data for one invoice, with number, series and model kept as strings; lstNrRef
    ''' and lstMsgPromocional start as Nothing until a caller creates them.
    ''' </summary>
    Public Structure DadosNota

        ''' <summary>
        ''' DapNotaFiscal
        '''     ID = CodLoja + NroSerie + NroModelo + CdKernel + NroLog
        '''     NroNotaFinal = 0 ou Null
        '''     FlagImpresso = 
        '''     NroSerie
        '''     NroModelo
        '''     FlagCancelado = "N"
        '''     


        Public sUsuario As String
        Public sCodOperacao As String
        Public sIdePedido As String


        Public sNroSerie As String
        Public sNroModelo As String
        Public sNroNota As String
        Public sNroNotaFinal As String


        Public sNrNfe As String

        ''' <summary>
        ''' DataEphIntervaloGravacao, TotalizarGeral, SubTotal ... 
        ''' Data da NFe
        ''' </summary>
        ''' <remarks></remarks>
        Public sData As String


        ''' <summary>
        ''' DataEphIntervaloGravacao, TotalizarGeral, SubTotal ... 
        ''' Data de Emissao da Nota. Obs: Este campo e o anterior devem ser iguais.
        ''' </summary>
        ''' <remarks></remarks>
        Public sDataEntradaSaida As String

        Public sOperacao As String
        Public sChave As String
        Public sIdeNota As String
        Public sMsg As String
        Public sCodMaq As String

        Public sDadosAdicionais As String
        Public lstNrRef As List(Of String)
        Public lstMsgPromocional As List(Of String)


        ''' <summary>
        ''' vTroco is Decimal and reads as 0 when no change is set.
        ''' </summary>
        Public vTroco As Decimal

        ''' <summary>
        ''' Event fields (code, description, sequence, correction text, justification) live in the
        ''' same structure as the invoice header, so one DadosNota value carries both kinds of data.
        ''' </summary>
        Public sCodEvento As String 'Código do Evento
        Public sDscEvento As String ' Descricao do Evento
        Public sSeqEvento As String
        Public sCorrecaoCC As String
        Public sJustificativa As String

        Public strComprovanteEntrega As ComprovanteEntrega
    End Structure

    ''' <summary>
    ''' Flat record of a stored invoice: descriptive fields are Object and accept any value, amounts
    ''' are Decimal defaulting to 0, and XMLInvoicy holds XML as a plain string.
    ''' </summary>
    Public Structure Db_Nota
        Public sNrNota, sDtSai, sDsFanta, sNrCpf, sDsEnd, sDsBair, sNrCep, sDsMunic, sNrFone, sCdUf As Object
        Public sDtParc, sDtEmis, sNrVenda, sCdMaq, sNaturez, sDadAdic1, sDadAdic2, sDadAdic3 As Object
        Public sNrPerio, sNtfSer, sNtfMod, sTrRazSc, sTrPlaca, sTrUfCar, sTrCgcpf, sTrEnder, sTrMunic As Object
        Public sTrDest, sTrFone, sTrIes, sTrEspec, sTrMarca, sTrNum, sTrFrpc, sChacesso, sMensagem, sCodRetorno, sCodRetornoInvoicy, sCodRetornoSit As Object
        Public sIdePedido, sCodFab, sCodFrete, sCodTrFrete, sOperacao, sNro_Protocolo, sNro_ProtocoloComprovante As Object
        Public dQtItens, dVlBrt, dVlDsc, dVlLiq, dQtPrd, dVlFret, dNrPerio, dQtParc, dVlParc As Decimal
        Public dTrQtde, dTrPbrut, dTrPliq, dTrFrete, dVlIcms, dVlIsento, dVlOutros, dVlrSubst, dVlFCP, dVlIpi As Decimal
        Public XMLInvoicy As String
    End Structure



#Region "Formas Pagamento / Meios de Pagamento"
    ''' <summary>
    ''' Has explicit values, 0 to 2.
    ''' </summary>
    Public Enum PagamentoNFe
        AVista = 0
        APrazo = 1
        Outro = 2
    End Enum

    ''' <summary>
    ''' Explicit, non-contiguous values (no 6 to 9, 14, 16 or 18 to 89), so converting an integer to
    ''' this enum can yield a value with no named member.
    ''' </summary>
    Public Enum MeioPagamentoNFe
        Dinheiro = 1
        Cheque = 2
        CartaoCredito = 3
        CartaoDebito = 4
        CreditoLoja = 5
        ValeAlimentacao = 10
        ValeRefeicao = 11
        ValePresente = 12
        ValeCombustivel = 13
        BoletoBancario = 15
        PIX = 17
        SemPagamento = 90
        Outros = 99
    End Enum

    ''' <summary>
    ''' tPag and tBand are strings while MeioPagamentoNFe and BandeiraCartaoNFe are numeric enums,
    ''' so enum values must be turned into text before they go here; tpIntegra is an Integer, the
    ''' same type as IntegracaoCartaoNFe's values 1 and 2.
    ''' </summary>
    Public Structure FormaPagamentoNFe
        Public tPag As String
        Public CNPJ_pag As String
        Public tBand As String
        Public cAut As String
        Public vPag As Decimal
        Public tpIntegra As Integer
        Public indPag_pag As Int32
    End Structure

    ''' <summary>
    ''' Has explicit values 1 to 9, plus 99 for other brands.
    ''' </summary>
    Public Enum BandeiraCartaoNFe
        Visa = 1
        Mastercard = 2
        AmericanExpress = 3
        Sorocred = 4
        DinersClub = 5
        Elo = 6
        Hipercard = 7
        Aura = 8
        Cabal = 9
        Outros = 99
    End Enum

    Public Enum IntegracaoCartaoNFe
        OnLine = 1
        Offline = 2
    End Enum

#End Region

#Region "Transporte"
    ''' <summary>
    ''' Values jump from 4 to 9 for SemFrete, and the Description text is the label.
    ''' </summary>
    Public Enum enumModalidadeFrete
        <Description("Por Conta do Remetente (CIF)")> porcontadoRemetente_CIF = 0
        <Description("Por Conta do Destinatário (FOB)")> porcontadoDestinatario_FOB = 1
        <Description("Por Conta de Terceiros")> porcontadeTerceiros = 2
        <Description("Por Conta do Remetente")> porcontadoRemetente = 3
        <Description("Por Conta do Destinatário")> porcontadoDestinatario = 4
        <Description("Sem Frete")> SemFrete = 9
    End Enum
#End Region

    ''' <summary>
    ''' Per-item tax data: CST codes and base modes are strings, each paired with a description
    ''' string, and rates and amounts are Decimal; the last eight fields form a separate UFDest,
    ''' Inter and UFRemet group.
    ''' </summary>
    Public Structure strDadosImposto
        Public sCodTributacao As String 'Codigo da Tributacao
        Public sCST As String
        Public sCSTCOFINS As String
        Public sCSTPIS As String
        Public sCSTDesc As String
        Public smodBC As String
        Public smodBCDesc As String
        Public smodBCST As String
        Public smodBCSTDesc As String
        Public sorig As String
        Public dpCOFINS As Decimal
        Public dpFCP As Decimal
        Public dpFCPST As Decimal
        Public dpICMS As Decimal
        Public dpICMSST As Decimal
        Public dpMVAST As Decimal
        Public dpPIS As Decimal
        Public dpRedBC As Decimal
        Public dpRedBCST As Decimal
        Public dvBCST As Decimal
        Public dvICMSST As Decimal
        Public dvIPI As Decimal
        Public dpDif As Decimal

        Public dpFCPUFDest As Decimal
        Public dpICMSInter As Decimal
        Public dpICMSInterPart As Decimal
        Public dpICMSUFDest As Decimal
        Public dvBCUFDest As Decimal
        Public dvFCPUFDest As Decimal
        Public dvICMSUFDest As Decimal
        Public dvICMSUFRemet As Decimal


    End Structure

#Region "Enums - FatEle"

    ''' <summary>
    ''' Only statusPendente has an explicit value, so the rest count up from 1: statusAutorizado is
    ''' 2, statusEPEC 10, statusDenegado 12 and statusContingenciaFSDA 13. Adding a member mid-list
    ''' renumbers every member after it.
    ''' </summary>
    Public Enum enumStatusDocumento
        statusPendente = 1
        statusAutorizado
        statusRejeitado
        statusNecessitaInteracao
        statusCancelado
        statusInutilizado
        statusAguardandoConsulta
        statusEncerrado

        statusEmConflito

        statusEPEC

        statusContingenciaOFFLine  'Em Contingencia
        statusDenegado
        statusContingenciaFSDA
    End Enum

#End Region


#Region "Enumeradores - NFe"

    ''' <summary>
    ''' NFeInterna is 1, so NFeInterEstadual is 2 and NFeExterior is 3.
    ''' </summary>
    Public Enum enumidDest
        NFeInterna = 1
        NFeInterEstadual
        NFeExterior
    End Enum

    ''' <summary>
    ''' Consumidor Final Nota de Saida
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enumindFinal
        ''' <summary>
        ''' NFeNao is 0, and NFeConsumidorFinal follows as 1.
        ''' </summary>
        NFeNao = 0
        NFeConsumidorFinal
    End Enum

    ''' <summary>
    ''' NFeContribuinteISENTO takes 2 implicitly, while NFeNaoContribuinteISENTO is set to 9.
    ''' </summary>
    Public Enum enumindIEDest
        NFeContribuinteICMS = 1
        NFeContribuinteISENTO
        NFeNaoContribuinteISENTO = 9
    End Enum

    ''' <summary>
    ''' Explicit values skip 6 to 8 and end at 9.
    ''' </summary>
    Public Enum enumindPres
        NFeNaoSeAplica = 0
        NFePresencial = 1
        NFeInternet = 2
        NFeTeleAtendimento = 3
        NFCeEntregaDomicilo = 4
        NFePresencialForaEstabelecimento = 5
        NFeNaoPresencialOutros = 9
    End Enum

    ''' <summary>
    ''' Tipo de Emissão 1
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enumtpEmis
        ''' <summary>
        ''' Values are explicit and skip 3.
        ''' </summary>
        NFeNormal = 1
        NFeContingenciaFS = 2
        NFeContingenciaEPEC = 4
        NFeContingenciaFSDA = 5
        NFeContingenciaSVCAN = 6
        NFeContingenciaSVCRS = 7
    End Enum

    ''' <summary>
    ''' Tipo de Impressão
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enumtpImp
        NFeRetrato = 1
        NFePaisagem = 2
    End Enum

    ''' <summary>
    ''' Description gives the label; values run from 1 to 4.
    ''' </summary>
    Public Enum enumfinNFe
        <Description("Normal")> NFeNormal = 1
        <Description("Complementar")> NFeComplementar = 2
        <Description("Ajuste")> NFeAjuste = 3
        <Description("Devolução de Mercadoria")> NFeDevolucaoRetorno = 4
    End Enum

    ''' <summary>
    ''' No explicit values, so NFeEntrada is 0 and NFeSaida is 1.
    ''' </summary>
    Public Enum enumtpNf
        NFeEntrada
        NFeSaida
    End Enum

#End Region

    ''' <summary>
    ''' Returns whatever the chosen call returns, showing the success box first only when it is
    ''' True; a False result shows nothing here, so any failure message is left to the called
    ''' routine or the caller.
    ''' </summary>
    Public Shared Function GravarNFeAdmExt(ByVal wTela As System.Windows.Forms.IWin32Window,
                                           ByVal bTpUpDate As Boolean,
                                           ByVal sCodLoja As String,
                                           ByVal sSerie As String,
                                           ByVal sModelo As String,
                                           ByVal sNumero As String,
                                           ByVal sStsNFe As String,
                                           ByVal oConexao As Object,
                                           ByVal tpConexao As TipoConexao) As Boolean

        Dim bOk As Boolean

        ' True routes to UpdateNfe with the caller's connection object. False routes to GetnNFe,
        ' which receives tpConexao before sStsNFe, gets no oConexao and takes an empty last
        ' argument.
        If bTpUpDate = True Then
            bOk = UpdateNfe(sCodLoja, sSerie, sModelo, sNumero, sStsNFe, oConexao, tpConexao)

        Else
            bOk = GetnNFe(sCodLoja, sSerie, sModelo, tpConexao, sStsNFe, sNumero, "")

        End If


        If bOk = True Then
            ' wTela owns the modal box, which blocks until it is dismissed; the same text appears
            ' whichever branch succeeded.
            MessageBox.Show(wTela, "Inutilização Efetuada com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

        Return bOk

    End Function

    ''' <summary>
    ''' Works only on the last element of det, so the item must be appended before the call; with an
    ''' empty det the index is -1, and the resulting error is rethrown below.
    ''' </summary>
    Friend Shared Sub prcCSTs(ByRef strEnvio As ClassPublicas.strEnvio, ByVal strPrd As NotaProduto)
        Try
            ' oEnvio is cast to Invoicy.Envio; if it holds another type the cast throws and is
            ' wrapped by the Catch.
            With CType(strEnvio.oEnvio, Invoicy.Envio)
                ' A fresh imposto replaces any tax object already on the item and discards its
                ' earlier data, so other tax fields must be filled after this call, not before.
                .det(.det.Count - 1).imposto = New Invoicy.EnvioDetItemImposto
                .det(.det.Count - 1).imposto.ICMS = New Invoicy.EnvioDetItemImpostoICMS
                .det(.det.Count - 1).imposto.PIS = New Invoicy.EnvioDetItemImpostoPIS
                .det(.det.Count - 1).imposto.COFINS = New Invoicy.EnvioDetItemImpostoCOFINS

                ' The Object fields are converted with CType to the Invoicy CST enums; a value
                ' that cannot convert throws here and ends the routine.
                .det(.det.Count - 1).imposto.PIS.CST_pis = CType(strPrd.sCdPis, Invoicy.EnvioDetItemImpostoPISCST_pis)
                .det(.det.Count - 1).imposto.PIS.pPIS = strPrd.dPerPis

                .det(.det.Count - 1).imposto.COFINS.CST_cofins = CType(strPrd.sCdCofins, Invoicy.EnvioDetItemImpostoCOFINSCST_cofins)
                .det(.det.Count - 1).imposto.COFINS.pCOFINS = strPrd.dPerCofins

                .det(.det.Count - 1).imposto.ICMS.CST = CType(strPrd.sCodSituacao, Invoicy.EnvioDetItemImpostoICMSCST)
                ' orig is text, so the origin value is passed through CStr.
                .det(.det.Count - 1).imposto.ICMS.orig = CStr(strPrd.sCdOrigem)
            End With
        Catch ex As Exception
            ' Only the message is kept, prefixed with the routine name; the original exception's
            ' type and stack trace are not attached.
            Throw New Exception("prcCSTs: " & vbCrLf & ex.Message)
        End Try
    End Sub


End Class
