' Declares, inside the form's partial class, nested types that hold data but carry no logic: an
' enumeration of 29 named constants and three structures made only of public Decimal, String,
' Boolean and Integer fields. Because all three are structures, assigning one to another variable
' or passing it ByVal copies every field, so changes made through the copy never reach the source.
' No field has an initializer or validation.
Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Members take implicit values from 0 upward in declaration order, so CODIGO is 0, DESCRICAO
    ''' is 1 and ALTERNATIVO is 28. Inserting or reordering a member shifts every later value for
    ''' any code that converts them to Integer.
    ''' </summary>
    Public Enum Coluns
        CODIGO
        DESCRICAO
        RECEBIDO
        DESCONTO
        UNITARIO
        LIQUIDO
        ORDEM
        TRIBUTADO
        TRIBUTACAO
        ICMS
        SUBSTITUICAO
        EMBALAGEM
        UNIDADE
        SITUACAO
        CFOP
        VALOR
        IPI
        PIPI
        ESTOQUE
        PMU
        VENDA
        MVA1
        MVAE
        PSICO
        COMPRA
        IDENOTA
        CLASSIFICACAO
        REDUCAO
        ALTERNATIVO
    End Enum

    ''' <summary>
    ''' In a freshly declared instance every Decimal is 0 and both Boolean fields are False, so a
    ''' zero or False cannot be told apart from a value that was never set.
    ''' </summary>
    Public Structure DadoNota
        Public dBruto As Decimal
        Public dDescPro As Decimal
        Public dRepasse As Decimal
        Public dLiquido As Decimal
        Public dDescGeral As Decimal
        Public dSubstituicao As Decimal
        Public dSubstituido As Decimal
        Public dOutros As Decimal
        Public IpiAmount As Decimal
        Public dFrete As Decimal
        Public dBaseIcms As Decimal
        Public dPercGeral As Decimal
        Public dPerSubs As Decimal
        Public dPerRepasse As Decimal
        Public bDados As Boolean
        Public bNota As Boolean
        Public dTotal As Decimal
    End Structure

    ''' <summary>
    ''' String fields start as Nothing rather than an empty string, so calling a member such as
    ''' Length or Trim on one that was never assigned throws a NullReferenceException.
    ''' </summary>
    Public Structure stNota
        Public sCodLoja As String
        Public sNroCnpj As String
        Public sDscInscTrans As String
        Public sDtNota As String
        Public sUfNota As String
        Public sNroModel As String
        Public sNroSerie As String
        Public sNroSSerie As String
        Public sNroCnpjTrans As String
        Public sNroMod As String
        Public sNroNota As String
        Public sNroCFOP As String
        Public sFlgSit As String
        Public sIdePed As String
        Public sCodRel As String
        Public sCodFrete As String
        Public sCodMaq As String
        Public sDscAdic As String
        Public sDscBairro As String
        Public sDscCompTrans As String
        Public sDscEndTrans As String
        Public sDscFantTrans As String
        Public sDscMarcaTrans As String
        Public sDscMunicTrans As String
        Public sDtaEmissao As String
        Public sDtaVenc As String
        Public sKeyEletron As String
        Public sKeyValid As String
        Public sNroCep As String
        Public sNroFoneTrans As String
        Public sNroPeriodo As String
        Public sNroTrans As String
        Public sPlcVeiculo As String
        Public sUfTrans As String
        Public sUfEnd As String
        Public sflgRel As String
        Public sCodUser As String
        ''' <summary>
        ''' The Decimal fields from here on start at 0 and accept negative values. Nothing in the
        ''' structure links them to one another, so whatever code fills them must keep any totals
        ''' consistent.
        ''' </summary>
        Public dVlrNota As Decimal
        Public dVlrBase As Decimal
        Public dVlrBaseR As Decimal
        Public dVlrICMS As Decimal
        Public dVlrIsento As Decimal
        Public dVlrOutros As Decimal
        Public dVlrSubstcao As Decimal
        Public dVlrSubst As Decimal
        Public dVlrFrete As Decimal
        Public dVlrRepasse As Decimal
        Public dQtaProd As Decimal
        Public dQtaItens As Decimal
        Public dQtaParcel As Decimal
        Public dQtaTrans As Decimal
        Public dQtaPesoLiq As Decimal
        Public dQtaPesoBruto As Decimal
        Public dVlrBruto As Decimal
        Public dVlrDesc As Decimal
        Public dVlrDespes As Decimal
        Public dVlrFreteTrans As Decimal
        Public dVlrLiq As Decimal
        Public dVlrParc As Decimal
        Public dVlrSeg As Decimal
    End Structure

    ''' <summary>
    ''' Like stNota, its String fields default to Nothing and its numeric fields to 0. iSeq is an
    ''' Integer, so it holds only whole numbers up to Integer.MaxValue.
    ''' </summary>
    Public Structure strProduto
        Public sCodProd As String
        Public sDscProd As String
        Public sNroCfop As String
        Public sCodTrib As String
        Public sCodUni As String
        Public sMod As String
        Public sSerie As String
        Public sNroNota As String
        Public sUni As String
        Public sCodSit As String
        Public sFlgOpe As String
        Public sDtMov As String
        Public dVlrBase As Decimal
        Public dEntrada As Decimal
        Public dQtdAnt As Decimal
        Public dVlrLiq As Decimal
        Public dPertri As Decimal
        Public dVlrIcms As Decimal
        Public dVlrCmp As Decimal
        Public dVlrIpi As Decimal
        Public dEstAnt As Decimal
        Public dPerDesc As Decimal
        Public dVlrSubs As Decimal
        Public dVlrMVA As Decimal
        Public dQtdMov As Decimal
        Public dVlrItem As Decimal
        Public dVlrPmu As Decimal
        Public dQtdEmb As Decimal
        Public dQtdEst As Decimal
        Public iSeq As Integer
    End Structure
End Class
