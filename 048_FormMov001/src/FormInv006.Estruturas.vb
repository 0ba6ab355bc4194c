' Holds the shared declarations and lookup helpers that FormInv006 uses across its other partial
' parts: enumerations that number the fields of several item layouts, value-type structures for
' invoice totals, items, installments, transport and permissions, and three private checks.
' VerificaImposto searches a DataSet for the first ICMS group table, in a fixed CST-then-CSOSN
' order, that has a row for a given item ID. It returns that row's situation code, a T/I/N/F
' tributation flag and the ICMS amounts through ByRef arguments. VerificaTributacao fills a table
' from TB_TRIBUTACAO through the shared _oComando and _oAdo objects. VerificaProdLote scans the
' _strProd collection for an item with the same product code and lot. All three rethrow any
' failure as a new Exception that carries a label and the original message.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Conexao
Imports AlmeVik
Imports CColetor
Imports ClassNota

Partial Public Class FormInv006
    Inherits Form

#Region " Constantes "

#End Region

#Region " Propriedades "

#End Region

#Region " Estruturas "

    ''' <summary>
    ''' Members take implicit values counting up from 0 in declaration order, so QTDE is 21 and
    ''' VENCIMENTO is 34. Inserting, removing or moving a member renumbers every member after it,
    ''' and that changes any code that stores or compares these numbers.
    ''' </summary>
    Enum gridComun
        CODIGO
        DESCRICAO
        ATRIBUTO1
        ATRIBUTO2
        FABRICANTE
        TIPO
        ENDERECO
        COMPRA
        EMBALAGEM
        CONERSAO
        MARGEM
        VLR_MOV
        VENDA
        DESCPERC
        DESCVLR
        VALIDADE
        MAXIMO
        ESTOQUE
        TOTAL
        OPERACAO
        MOVIMENTACAO
        QTDE
        PMU
        CODFAB
        PSICO
        TRIBUTACAO
        TRIBUTADO
        IPI
        CODSIT
        CODUN
        LOTE
        DESPESAS
        KIT
        FABRICACAO
        VENCIMENTO
    End Enum

    ''' <summary>
    ''' Uses the same zero-based numbering over a shorter layout, so one name can stand for
    ''' different numbers in different enums. QTDE is 2 here but 21 in gridComun, so a value from
    ''' one enum must not be used with another enum's layout.
    ''' </summary>
    Enum gridNormal

        CODIGO
        DESCRICAO
        QTDE
        PSICO
        LOTE
        PMU
        EMBALAGEM
        DESPESAS

    End Enum

    ''' <summary>
    ''' Seven members run from CODIGO = 0 to DESPESAS = 6.
    ''' </summary>
    Enum gridCancelamento
        CODIGO
        DESCRICAO
        QTD
        VALOR
        DESCONTO
        OPERACAO
        DESPESAS
    End Enum

    ''' <summary>
    ''' The member names are lower-case, but VB resolves enum members without regard to case, so
    ''' gridTransferencia.CODIGO still compiles. The values run from codigo = 0 to Inativo = 23.
    ''' </summary>
    Enum gridTransferencia
        codigo
        descricao
        pedido
        atendidi
        recebido
        origem
        destino
        dtapedido
        ide
        seq
        estoque
        compra
        pmu
        venda
        codfab
        psico
        digitado
        lote
        embalagem
        despesas
        kit
        fabricacao
        vencimento
        Inativo
    End Enum

    ''' <summary>
    ''' There are 28 members, from CODIGO = 0 to DESPESAS = 27. The names are used as they stand, so
    ''' a misspelled one must be referenced with that exact spelling.
    ''' </summary>
    Enum gridDevolucao
        CODIGO
        DESCRICAO
        RECEBIDO
        DEVOLVIDO
        IDE
        SEQ
        VENDA
        CODFAB
        DESC
        SUBSTITUICAO
        TRIBUTACAO
        TRIBUTADO
        IPI
        CFOP
        CODCLA
        CALSSSIFICACAO
        CODSIT
        TIPO
        ESTOQUE
        COMPRA
        PMU
        NOTA
        DTANOTA
        PSICO
        CODUN
        LOTE
        EMBALAGEM
        DESPESAS
    End Enum

    ''' <summary>
    ''' Holds invoice-level totals, percentages, two flags and the installments. As a Structure it
    ''' is copied on assignment, but oDup is an array reference, so a copy still points at the same
    ''' installment array.
    ''' </summary>
    Public Structure Dados_Nota

        Public dBruto As Decimal
        Public dDescPro As Decimal
        Public dRepasse As Decimal
        Public dLiquido As Decimal
        Public dDescGeral As Decimal
        Public dSubstituicao As Decimal
        Public dSubstituido As Decimal
        Public dOutros As Decimal
        Public dIpi As Decimal
        Public dFrete As Decimal
        Public dBaseIcms As Decimal
        Public dPercGeral As Decimal
        Public dPerSubs As Decimal
        Public dPerSubsCusto As Decimal
        Public dPerRepasse As Decimal
        Public bDados As Boolean
        Public bNota As Boolean
        Public dTotal As Decimal
        Public dVlrFcp As Decimal
        ''' <summary>
        ''' Starts as Nothing in a freshly declared Dados_Nota. It has to be allocated, for example
        ''' with ReDim, before any element is assigned, and must be checked for Nothing before its
        ''' Length is read.
        ''' </summary>
        Public oDup() As Duplicata

    End Structure

    ''' <summary>
    ''' The string fields start as Nothing and the two rates start at 0 until a caller fills them.
    ''' </summary>
    Public Structure DadosFiscais

        Public sClassificacao As String
        Public sCodMva As String
        Public sFlgCofins As String
        Public sCodCofins As String
        Public sFlgPis As String
        Public sCodPis As String

        Public sCodTrib As String
        Public sCodSit As String
        Public sCFOP As String

        Public dPerTrib As Decimal
        Public dPerSit As Decimal

    End Structure

    ''' <summary>
    ''' Holds one installment. The issue and due dates are kept as strings, so any date comparison
    ''' or sort has to parse them first.
    ''' </summary>
    Public Structure Duplicata

        Public sTitulo As String
        Public iDuplicata As Integer
        Public dValor As Decimal
        Public dDescTitulo As Decimal
        Public sVencimento As String
        Public sBanco As String
        Public sCnpjCpf As String
        Public sTBancario As String
        Public sObservacao As String
        Public sEmissao As String

    End Structure

    ''' <summary>
    ''' Holds one item line. VerificaProdLote treats sCodProd together with sLote as the identity of
    ''' a line, so the same product under two different lots counts as two separate lines.
    ''' </summary>
    Public Structure Produtos

        Public sCodProd As String
        Public sCodAlt As String
        Public sDscProd As String
        Public sNroLindT As String
        Public sIdePed As String
        Public sStsPed As String
        Public sNroPed As String
        Public sCodLoja As String
        Public sNroCFOP As String
        Public sNroCnpj As String
        Public sNroMod As String
        Public sNroSerie As String
        Public sNrosSerie As String
        Public sNroNota As String
        Public sCodTrib As String
        Public sCodUni As String
        Public sFlgMov As String
        Public sIdeSeqFis As String
        Public sFlgOpe As String
        Public sFlgPrim As String
        Public sFlgControl As String
        Public sCodSit As String
        Public sDtNota As String
        Public sDscClasfis As String
        ''' <summary>
        ''' Forms the duplicate-check key together with sCodProd, so changing how lots are stored or
        ''' trimmed changes which lines VerificaProdLote treats as equal.
        ''' </summary>
        Public sLote As String
        Public sDtFab As String
        Public sDtVenc As String
        Public sFlgKit As String
        Public sFlgMargem As String
        Public sPis As String
        Public sCofins As String
        Public sAlteracao As String

        Public dQtaAten As Decimal
        Public dQtaEmb As Decimal
        Public dQtaPed As Decimal
        Public dQtaPend As Decimal
        Public dQtaFalta As Decimal
        Public dVlrCpa As Decimal
        Public dVlrDesc1 As Decimal
        Public dVlrDesc2 As Decimal
        Public dVlrDesc3 As Decimal
        Public dVlrVenda As Decimal
        Public dVlrDesc As Decimal
        Public dVlrItem As Decimal
        Public dVlrBase As Decimal
        Public dVlrSubst As Decimal
        Public dVLrIPI As Decimal
        Public dVLrPIPI As Decimal
        Public dTributa As Decimal
        Public dVlrLiquido As Decimal
        Public dVlrICMS As Decimal
        Public dVlrMVA As Decimal
        Public dVlrMVAI As Decimal
        Public dVlrMVAE As Decimal
        Public dQtaEst As Decimal
        Public dQtaEstAnt As Decimal
        Public dVlrPMU As Decimal
        Public dVlrOutros As Decimal
        Public dVlrFrete As Decimal
        Public dVlrBaseRet As Decimal
        Public dVlrBaseST As Decimal
        Public dPerFcp As Decimal
        Public dVlrFCP As Decimal
        Public dPerReducao As Decimal
        Public dPerMargem As Decimal
        Public dPerPis As Decimal
        Public dPerCofins As Decimal

    End Structure

    ''' <summary>
    ''' Holds the header values of one document. Dates are stored as strings and amounts as
    ''' decimals, and every numeric field starts at 0 until it is assigned.
    ''' </summary>
    Public Structure Nota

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
        Public dVlrIpi As Decimal
        Public dVlrDescTotal As Decimal
        Public dVlrFcp As Decimal
        Public dPerSubs As Decimal

    End Structure

    ''' <summary>
    ''' Holds the carrier and freight data. Like the other structures it is copied whole on
    ''' assignment, so editing a copy does not change the original.
    ''' </summary>
    Public Structure TRANSPORTE

        Public sMODFRETE As String
        Public sCNPJ As String
        Public sRAZAO As String
        Public sINSCRICAO As String
        Public sENDERECO As String
        Public sMUNICIPIO As String
        Public sUF As String
        Public sPLACA As String
        Public sUF_PLACA As String
        Public dFRETE As Decimal

    End Structure

    ''' <summary>
    ''' All four flags default to False, so a freshly declared value grants none of the operations
    ''' until they are set.
    ''' </summary>
    Public Structure Permissão

        Public bMovimentacao As Boolean
        Public bEntrada As Boolean
        Public bSaida As Boolean
        Public bTransferencia As Boolean

    End Structure

#End Region

#Region " Verifica Tributacao "

    ''' <summary>
    ''' Looks up the ICMS data for the item whose ICMS_ID equals sId and returns it through the
    ''' ByRef arguments. sIcms receives the name of the table that matched, and it is only written
    ''' when a match is found.
    ''' </summary>
    Private Sub VerificaImposto(ByVal dspedido As DataSet, _
                                ByVal sId As String, _
                                ByRef sTrib As String, _
                                ByRef sSit As String, _
                                ByRef dTrib As Decimal, _
                                ByRef dIcms As Decimal, _
                                ByRef sIcms As String, _
                                ByRef dSubs As Decimal, _
                                ByRef dPerRed As Decimal)
        ''*********************************************************************
        ''Classifica situação tributária do produto para que seja exibido
        ''corretamente
        ''*********************************************************************
        Dim sAchou As String = String.Empty
        Dim drProd() As DataRow = Nothing
        Dim iVez As Integer = 0

        Try

            ' The outputs are reset first, so when no group table has a row for sId the caller
            ' gets empty strings and zeros. sIcms is not reset here, so on no match it keeps
            ' whatever value the caller passed in.
            sSit = String.Empty
            sTrib = String.Empty
            dTrib = 0
            dIcms = 0
            dSubs = 0

            dPerRed = 0

            ' iVez is a position in a fixed list of 21 table names: ICMS00 to ICMS90 at positions
            ' 0 to 10, then ICMSSN101 to ICMSSN900 at positions 11 to 20. In one pass, each block
            ' whose index matches and finds sAchou empty tests its table and advances iVez. A
            ' single pass therefore walks down the list until some table exists, and the blocks
            ' after it are skipped because sAchou is set.
            While iVez < 21

                ' Earlier entries win. If the DataSet has both ICMS00 and ICMS60, ICMS00 is
                ' examined first, and ICMS60 is only reached when ICMS00 has no row for sId.
                If iVez = 0 Then
                    'cst 00
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS00") >= 0 Then
                            sAchou = "ICMS00"
                        End If
                        iVez += 1
                    End If

                End If

                If iVez = 1 Then
                    'cst 10
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS10") >= 0 Then
                            sAchou = "ICMS10"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 2 Then
                    'cst 20
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS20") >= 0 Then
                            sAchou = "ICMS20"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 3 Then
                    'cst 30
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS30") >= 0 Then
                            sAchou = "ICMS30"
                        End If
                        iVez += 1
                    End If
                End If


                If iVez = 4 Then
                    'cst 40
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS40") >= 0 Then
                            sAchou = "ICMS40"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 5 Then
                    'cst 41
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS41") >= 0 Then
                            sAchou = "ICMS41"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 6 Then
                    'cst 50
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS50") >= 0 Then
                            sAchou = "ICMS50"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 7 Then
                    'cst 51
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS51") >= 0 Then
                            sAchou = "ICMS51"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 8 Then
                    'cst 60
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS60") >= 0 Then
                            sAchou = "ICMS60"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 9 Then
                    'cst 70
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS70") >= 0 Then
                            sAchou = "ICMS70"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 10 Then
                    'cst 90
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMS90") >= 0 Then
                            sAchou = "ICMS90"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 11 Then
                    'CSOSN 101
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN101") >= 0 Then
                            sAchou = "ICMSSN101"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 12 Then
                    'CSOSN 102
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN102") >= 0 Then
                            sAchou = "ICMSSN102"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 13 Then
                    'CSOSN 103
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN103") >= 0 Then
                            sAchou = "ICMSSN103"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 14 Then
                    'CSOSN 201
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN201") >= 0 Then
                            sAchou = "ICMSSN201"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 15 Then
                    'CSOSN 202
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN202") >= 0 Then
                            sAchou = "ICMSSN202"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 16 Then
                    'CSOSN 203
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN203") >= 0 Then
                            sAchou = "ICMSSN203"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 17 Then
                    'CSOSN 300
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN300") >= 0 Then
                            sAchou = "ICMSSN300"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 18 Then
                    'CSOSN 400
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN400") >= 0 Then
                            sAchou = "ICMSSN400"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 19 Then
                    'CSOSN 500
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN500") >= 0 Then
                            sAchou = "ICMSSN500"
                        End If
                        iVez += 1
                    End If
                End If

                If iVez = 20 Then
                    'CSOSN 900
                    If sAchou = String.Empty Then
                        If dspedido.Tables.IndexOf("ICMSSN900") >= 0 Then
                            sAchou = "ICMSSN900"
                        End If
                        iVez += 1
                    End If
                End If

                ' A table that has a CST column goes through the CST branch, and any other table
                ' is tried for a CSOSN column. If the chosen table has no row for sId, sAchou is
                ' cleared and the next pass resumes at iVez, which already points past the table
                ' just tried.
                If sAchou <> String.Empty Then
                    'cst
                    If dspedido.Tables(sAchou).Columns.IndexOf("CST") >= 0 Then
                        ' Compares ICMS_ID with sId as a quoted string literal inside the
                        ' DataTable filter expression.
                        drProd = dspedido.Tables(sAchou).Select("ICMS_ID = '" & sId & "'")
                        If drProd.Length > 0 Then
                            ' Only the first matching row is used, even if the filter returns
                            ' several.
                            sSit = drProd(0).Item("CST").ToString.Trim
                            ' The Select Case below compares three-character codes such as "000"
                            ' and "060". PadL with width 3 and the '0' character is what lets a
                            ' raw CST such as "0" or "60" match them.
                            sSit = Publicas.objSTR.PadL(sSit, 3, "0"c)
                            If dspedido.Tables(sAchou).Columns.IndexOf("VICMS") >= 0 Then
                                ' Each numeric column is optional: it is read only when the column
                                ' exists and its text is not blank, otherwise the reset value 0
                                ' stays. The dot is swapped for a comma before Convert.ToDecimal,
                                ' which parses with the current culture. For example, "18.00"
                                ' becomes "18,00" and reads as 18 under a culture that uses a
                                ' comma as the decimal separator.
                                If drProd(0).Item("VICMS").ToString.Replace(".", ",").Trim <> String.Empty Then
                                    dIcms = Convert.ToDecimal(drProd(0).Item("VICMS").ToString.Replace(".", ","))
                                End If
                            End If

                            If dspedido.Tables(sAchou).Columns.IndexOf("PICMS") >= 0 Then
                                If drProd(0).Item("PICMS").ToString.Replace(".", ",").Trim <> String.Empty Then
                                    dTrib = Convert.ToDecimal(drProd(0).Item("PICMS").ToString.Replace(".", ","))
                                End If

                            End If

                            If dspedido.Tables(sAchou).Columns.IndexOf("vICMSST") >= 0 Then
                                If drProd(0).Item("vICMSST").ToString.Replace(".", ",").Trim <> String.Empty Then
                                    dSubs = Convert.ToDecimal(drProd(0).Item("vICMSST").ToString.Replace(".", ","))
                                End If
                            End If

                            If dspedido.Tables(sAchou).Columns.IndexOf("pRedBC") >= 0 Then
                                If drProd(0).Item("pRedBC").ToString.Replace(".", ",").Trim <> String.Empty Then
                                    dPerRed = Convert.ToDecimal(drProd(0).Item("pRedBC").ToString.Replace(".", ","))
                                End If
                            End If

                            ' Maps the CST to a flag: 000, 020, 050 and 051 give "T", 040 gives
                            ' "I", 041 gives "N", and every other code gives "F". For example, CST
                            ' "20" padded to "020" yields "T" with the rate and amount kept as
                            ' read.
                            Select Case sSit

                                Case "000", "020", "050", "051" 'cst

                                    sTrib = "T"

                                Case "040"

                                    sTrib = "I"
                                    ' For CST 040, any substituted ICMS read above is discarded,
                                    ' so dSubs is returned as 0.
                                    dSubs = 0

                                Case "041"

                                    sTrib = "N"

                                Case "010", "030", "060", "070"

                                    sTrib = "F"
                                    ' For these codes the item's own rate and amount are zeroed. A
                                    ' CST "60" row with PICMS "17.00" still returns dTrib 0, dIcms
                                    ' 0 and sTrib "F".
                                    dTrib = 0
                                    dIcms = 0

                                ' Any other CST, such as 090, is also flagged "F", but here the
                                ' rate and amounts are kept as read.
                                Case Else

                                    sTrib = "F"

                            End Select

                            sIcms = sAchou

                            ' Ends the search at the first table that has a matching row, so later
                            ' tables are never consulted.
                            Exit While

                        Else

                            ' Clearing sAchou lets the next pass of the loop try the remaining
                            ' tables.
                            sAchou = String.Empty

                        End If
                    Else

                        ' Uses the same read steps as the CST branch, but the code comes from the
                        ' CSOSN column.
                        If dspedido.Tables(sAchou).Columns.IndexOf("CSOSN") >= 0 Then
                            drProd = dspedido.Tables(sAchou).Select("ICMS_ID = '" & sId & "'")
                            If drProd.Length > 0 Then
                                sSit = drProd(0).Item("CSOSN").ToString.Trim
                                sSit = Publicas.objSTR.PadL(sSit, 3, "0"c)
                                If dspedido.Tables(sAchou).Columns.IndexOf("VICMS") >= 0 Then
                                    If drProd(0).Item("VICMS").ToString.Replace(".", ",").Trim <> String.Empty Then
                                        dIcms = Convert.ToDecimal(drProd(0).Item("VICMS").ToString.Replace(".", ","))
                                    End If
                                End If

                                If dspedido.Tables(sAchou).Columns.IndexOf("PICMS") >= 0 Then
                                    If drProd(0).Item("PICMS").ToString.Replace(".", ",").Trim <> String.Empty Then
                                        dTrib = Convert.ToDecimal(drProd(0).Item("PICMS").ToString.Replace(".", ","))
                                    End If
                                End If

                                If dspedido.Tables(sAchou).Columns.IndexOf("vICMSST") >= 0 Then
                                    If drProd(0).Item("vICMSST").ToString.Replace(".", ",").Trim <> String.Empty Then
                                        dSubs = Convert.ToDecimal(drProd(0).Item("vICMSST").ToString.Replace(".", ","))
                                    End If
                                End If

                                If dspedido.Tables(sAchou).Columns.IndexOf("pRedBC") >= 0 Then
                                    If drProd(0).Item("pRedBC").ToString.Replace(".", ",").Trim <> String.Empty Then
                                        dPerRed = Convert.ToDecimal(drProd(0).Item("pRedBC").ToString.Replace(".", ","))
                                    End If
                                End If

                                ' Maps the CSOSN to a flag: 101, 102 and 103 give "I", 300 and 400
                                ' give "T", and 201, 202, 203 and 500 give "F" with the rate and
                                ' amount zeroed. Any other code, such as 900, gives "F" with the
                                ' values kept.
                                Select Case sSit

                                    Case "101", "102", "103" 'simples

                                        sTrib = "I"

                                    Case "300", "400"

                                        sTrib = "T"

                                    Case "201", "202", "203", "500"

                                        sTrib = "F"
                                        dTrib = 0
                                        dIcms = 0

                                    Case Else

                                        sTrib = "F"

                                End Select

                                ' When the company's COD_REGIME is not "1", the CSOSN is
                                ' translated to a CST equivalent. When it is "1", the CSOSN code
                                ' is returned as read. For example, CSOSN "102" is flagged "I"
                                ' above and then returned as sSit "040".
                                If Publicas.drEmpresa.Item("COD_REGIME").ToString <> "1" Then
                                    Select Case sSit

                                        Case "101"

                                            sSit = "040"
                                            sTrib = "I"

                                        Case "102"

                                            sSit = "040"
                                            sTrib = "I"

                                        Case "103"

                                            sSit = "040"
                                            sTrib = "I"


                                        Case "201"

                                            sSit = "060"
                                            sTrib = "F"

                                        Case "202"

                                            sSit = "060"
                                            sTrib = "F"

                                        Case "203"

                                            sSit = "060"
                                            sTrib = "F"


                                        Case "300"

                                            sSit = "000"
                                            sTrib = "T"

                                        Case "400"

                                            sSit = "000"
                                            sTrib = "T"

                                        Case "500"

                                            sSit = "060"
                                            sTrib = "F"

                                        ' For 900 only the code changes, to "090". sTrib keeps the
                                        ' "F" set by the Case Else above.
                                        Case "900"

                                            sSit = "090"
                                    End Select
                                End If

                                sIcms = sAchou

                                Exit While

                            Else

                                sAchou = String.Empty

                            End If

                        End If

                    End If
                End If
            End While

        Catch ex As Exception
            ' Rethrows any failure, including a conversion error from a malformed number, as a new
            ' Exception that carries only the method name and the original message.
            Throw New Exception("VerificaImposto -" & vbNewLine & ex.Message)
        End Try

    End Sub

#End Region

#Region " VerificaTributacao "

    ''' <summary>
    ''' Replaces dtTrib with a new table before reading, so the caller never gets back its previous
    ''' table, even when the read fails.
    ''' </summary>
    Private Function VerificaTributacao(ByRef dtTrib As DataTable) As Boolean

        Dim bOk As Boolean = False

        Try

            bOk = False

            dtTrib = New DataTable
            ' Overwrites the CommandText of the shared _oComando, so any later use of that command
            ' must set its own text first. The descriptions come back upper-cased and sorted by
            ' description.
            _oComando.CommandText = _
            " SELECT " & _
            " COD_TRIBUTACAO, " & _
            " UPPER(DSC_TRIBUTACAO) as DSC_TRIBUTACAO FROM TB_TRIBUTACAO " & _
            " ORDER BY DSC_TRIBUTACAO "

            ' Returns True only when GenericReadSql reports success and at least one row came
            ' back. AndAlso means the row count is only checked after a successful read.
            bOk = _oAdo.GenericReadSql(dtTrib, _oComando, "Tributacao") AndAlso _
                dtTrib.Rows.Count <> 0

        Catch ex As Exception
            Throw New Exception(String.Concat("VerificaTributacao " & vbNewLine, ex.Message))
        End Try

        Return bOk

    End Function

#End Region

#Region " Verifica Produto / Lote "

    ''' <summary>
    ''' Reports whether _strProd already holds an item with the same product code and lot. On a
    ''' match, iLinha receives that item's index.
    ''' </summary>
    Private Function VerificaProdLote(ByVal sCodProd As String, ByVal sNroLote As String, ByRef iLinha As Integer) As Boolean
        '**************************************************************************
        'Verifica se o produto e lote ja estão na nota para evitar duplicidade
        '**************************************************************************
        Dim prod As Produtos
        Dim sIndex As Integer
        Dim bAchou As Boolean

        Try

            ' iLinha starts at 0, which is also a valid index, so callers must check the return
            ' value before using iLinha.
            iLinha = 0
            bAchou = False

            ' Scans the whole collection in order, so the cost grows with the number of items
            ' already added.
            For sIndex = 0 To _strProd.Count - 1

                prod = _strProd(sIndex)

                ' Both fields must be equal. The same product under a different lot is not
                ' reported as a duplicate.
                If prod.sCodProd = sCodProd AndAlso prod.sLote = sNroLote Then

                    iLinha = sIndex
                    bAchou = True

                    ' Stops at the first match, so if duplicates already exist iLinha points at
                    ' the earliest one.
                    Exit For

                End If

                ' Assigning Nothing to the structure resets all of its fields to their defaults
                ' before the next pass.
                prod = Nothing

            Next

        Catch ex As Exception
            Throw New Exception("Erro VerificsProdLote" & vbNewLine & ex.Message())
        End Try

        Return bAchou

    End Function

#End Region

End Class
