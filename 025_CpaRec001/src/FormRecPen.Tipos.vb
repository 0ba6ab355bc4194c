''' <summary>
''' The note's totals, titles, items and header as FormRecPen keeps them while the note is entered.
''' </summary>
Partial Public Class FormRecPen

    ''' <summary>
    ''' A structure, so assigning a DadosNota copies its decimals and flags, but the copy shares the
    ''' same oDup array, and a change to one of its elements is seen through both.
    ''' </summary>
    Public Structure DadosNota
        Public dBruto, dDescPro, dRepasse, dLiquido, dDescGeral, dSubstituicao, dSubstituido, dOutros, dIpi, dFrete As Decimal
        Public dBaseIcms, dPercGeral, dPerSubs, dPerSubsCusto, dPerRepasse, dTotal, dVlrFcp As Decimal
        Public bDados, bNota As Boolean
        ''' <summary>
        ''' Nothing until an array is assigned, so a new DadosNota has no titles and indexing oDup
        ''' before that throws.
        ''' </summary>
        Public oDup() As Duplicata
    End Structure

    ''' <summary>
    ''' A new Duplicata starts with every string Nothing, not empty, and iDuplicata, dValor and
    ''' dDescTitulo at 0.
    ''' </summary>
    Public Structure Duplicata
        Public sTitulo, sVencimento, sBanco, sCnpjCpf, sTBancario, sObservacao, sEmissao As String
        Public iDuplicata As Integer
        Public dValor, dDescTitulo As Decimal
    End Structure

    ''' <summary>
    ''' Only strings and decimals, so a value never set reads as Nothing or 0.
    ''' </summary>
    Public Structure Produtos
        Public sCodLoja, sCodProd, sCodSit, sCodTrib, sCodUni, sDscClasfis, sDscProd, sDtNota, sFlgControl, sFlgMov, sFlgOpe, sFlgPrim, sIdePed, sIdeSeqFis, sLote, sNroCFOP, sNroCnpj, sNroLindT, sNroMod, sNroNota, sNroPed, sNroSerie, sStsPed As String
        Public dBaseRetida, dIcmsRetido, dIcmsSubstituto, dPerFcp, dPerReducao, dQtaAten, dQtaEmb, dQtaEst, dQtaEstAnt, dQtaPed, dQtaPend, dTributa, dVLrIPI, dVlrBase, dVlrBaseRet, dVlrBaseST, dVlrDesc, dVlrDesc1, dVlrDesc2, dVlrDesc3, dVlrFCP, dVlrFrete, dVlrICMS, dVlrIPIL, dVlrItem, dVlrMVA, dVlrOutros, dVlrPMU, dVlrSubst, dVlrVenda As Decimal
    End Structure

    ''' <summary>
    ''' Passed ByVal, a Nota reaches the callee as a copy, so changes made there are lost unless it
    ''' is passed ByRef or returned.
    ''' </summary>
    Public Structure Nota
        Public sCodLoja, sNroCnpj, sDscInscTrans, sDtNota, sUfNota, sNroModel, sNroSerie, sNroNota, sNroCFOP, sFlgSit, sIdePed, sCodRel As String
        Public sCodFrete, sDscAdic, sDscEndTrans, sDscFantTrans, sDscMarcaTrans, sDscMunicTrans, sDtaEmissao, sDtaVenc, sKeyEletron, sKeyValid As String
        Public sNroCnpjTrans, sNroTrans, sPlcVeiculo, sUfTrans, sUfEnd, sflgRel, sCodUser As String
        Public dVlrNota, dVlrBase, dVlrICMS, dVlrIsento, dVlrOutros, dVlrBaseR, dVlrSubstcao, dVlrSubst, dVlrFrete, dVlrRepasse, dVlrFcp As Decimal
        Public dQtaProd, dQtaItens, dQtaParcel, dQtaTrans, dQtaPesoLiq, dQtaPesoBruto, dVlrBruto, dVlrDesc, dVlrFreteTrans, dVlrLiq, dVlrParc, dVlrDescTotal, dVlrIpi As Decimal
    End Structure

End Class
