' Builds the per-item tax object of an NFeSefaz invoice from one flat strDadosImposto record.
' InputDadosImposto is the only method, and it works in a fixed order. It first creates a fresh
' tax object and always puts one ICMS group in Items slot 0, chosen by the CST or, failing that,
' by a Simples Nacional CSOSN. It then appends an IPI slot when there is an IPI value, fills the
' COFINS and PIS groups by finding which schema enum holds their code, and finally fills the
' destination-state block. Numbers are written as text with commas turned into dots, and an ICMS,
' COFINS or PIS code that no group accepts throws an exception.
Imports Auxiliares.clsEnum
Imports ClassNota.Nota.clsFuncoesNota
Imports System.Data.SqlClient
Imports System.Object
Imports System.Windows
Imports PAF
Imports ClassNota.Nota.clsFuncao

Partial Public Class Nota

    ''' <summary>
    ''' oImp is ByRef and is replaced by a new object at the start, so anything the caller had in it
    ''' is discarded. Each d-prefixed input field is copied as text, and the same input field is
    ''' reused with a different meaning in some groups (see ICMS60 and SN500). An exception can stop
    ''' the method after some groups have already been filled.
    ''' </summary>
    Public Shared Sub InputDadosImposto(ByVal strImp As strDadosImposto, ByRef oImp As NFeSefaz.TNFeInfNFeDetImposto)
        ' i is the index of the Items slot being filled. It is 0 for ICMS and moves to the new
        ' last slot when IPI is appended.
        Dim i As Integer
        Dim cod As Integer
        Dim oICMS00 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00
        Dim oICMS10 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10
        Dim oICMS20 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20
        Dim oICMS30 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30
        Dim oICMS40 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40
        Dim oICMS51 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51
        Dim oICMS60 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS60
        Dim oICMS70 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70
        Dim oICMS90 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90
        Dim oICMSSN101 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN101
        Dim oICMSSN102 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102
        Dim oICMSSN201 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201
        Dim oICMSSN202 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202
        Dim oICMSSN500 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN500
        Dim oICMSSN900 As NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900
        Dim oIPI As NFeSefaz.TIpiIPITrib
        Dim oCOFINSAliq As NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliq
        Dim oCOFINSNT As NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSNT
        Dim oCOFINSOutr As NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutr
        Dim oCOFINSQtd As NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSQtde
        Dim oPISAliq As NFeSefaz.TNFeInfNFeDetImpostoPISPISAliq
        Dim oPISNT As NFeSefaz.TNFeInfNFeDetImpostoPISPISNT
        Dim oPISOutr As NFeSefaz.TNFeInfNFeDetImpostoPISPISOutr
        Dim oPISQtd As NFeSefaz.TNFeInfNFeDetImpostoPISPISQtde

        'Instancia o objeto do Imposto
        oImp = New NFeSefaz.TNFeInfNFeDetImposto

        'Redimensiona o array do imposto para incluir os dados de ICMS
        i = 1
        ' Items is still Nothing on the new object, so this ReDim Preserve creates the array. With
        ' i = 1 the upper bound is i - 1 = 0, which gives exactly one slot.
        ReDim Preserve oImp.Items(i - 1)

        ' Count - 1 = 0 here. Every ICMS branch below casts oImp.Items(i) back, so i must point at
        ' this slot until the ICMS Select ends.
        i = oImp.Items.Count - 1
        ' The empty ICMS wrapper is placed before the code is checked, and each branch only sets
        ' its .Item. If no branch matches, the exception leaves this wrapper with no group inside
        ' it.
        oImp.Items(i) = New NFeSefaz.TNFeInfNFeDetImpostoICMS

        'Verifica se o CST ICMS é válido
        cod = ToCodEnumFromString(Of enumCodigosICMS)("ICMS" & strImp.sCST)
        Select Case cod
            Case enumCodigosICMS.ICMS00
                'ICMS00
                oICMS00 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00
                ' CST and orig are mapped by their XML attribute names, so sCST and sOrig must
                ' hold the schema text (for example "00"), not enum member names. modBC is set
                ' only when one is given; otherwise the property keeps its default value.
                oICMS00.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00CST)(strImp.sCST)
                oICMS00.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                If strImp.smodBC <> String.Empty Then oICMS00.modBC = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00ModBC)(strImp.smodBC)
                ' ToString follows the current culture. Under a comma-decimal culture, 18.5
                ' becomes "18,5", and the Replace turns it into "18.5". Zero is still written, as
                ' "0", because these fields are not guarded like modBC.
                oICMS00.pICMS = strImp.dpICMS.ToString().Replace(",", ".")
                oICMS00.pFCP = strImp.dpFCP.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS00
            ' This group adds the substitution fields (ST) to the plain ICMS fields. modBC and
            ' modBCST are checked separately, so either one can be missing.
            Case enumCodigosICMS.ICMS10
                'ICMS10
                oICMS10 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10
                oICMS10.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10CST)(strImp.sCST)
                oICMS10.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                If strImp.smodBC <> String.Empty Then oICMS10.modBC = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10ModBC)(strImp.smodBC)
                If strImp.smodBCST <> String.Empty Then oICMS10.modBCST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10ModBCST)(strImp.smodBCST)
                oICMS10.pICMS = strImp.dpICMS.ToString().Replace(",", ".")
                oICMS10.pICMSST = strImp.dpICMSST.ToString().Replace(",", ".")
                oICMS10.pMVAST = strImp.dpMVAST.ToString().Replace(",", ".")
                oICMS10.pRedBCST = strImp.dpRedBCST.ToString().Replace(",", ".")
                oICMS10.vBCST = strImp.dvBCST.ToString().Replace(",", ".")
                oICMS10.vICMSST = strImp.dvICMSST.ToString().Replace(",", ".")
                oICMS10.pFCP = strImp.dpFCP.ToString().Replace(",", ".")
                oICMS10.pFCPST = strImp.dpFCPST.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS10
            ' This is the same as ICMS00 plus the base reduction pRedBC.
            Case enumCodigosICMS.ICMS20
                'ICMS20
                oICMS20 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20
                oICMS20.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20CST)(strImp.sCST)
                oICMS20.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                If strImp.smodBC <> String.Empty Then oICMS20.modBC = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20ModBC)(strImp.smodBC)
                oICMS20.pICMS = strImp.dpICMS.ToString().Replace(",", ".")
                oICMS20.pRedBC = strImp.dpRedBC.ToString().Replace(",", ".")
                oICMS20.pFCP = strImp.dpFCP.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS20
            ' This group carries only the substitution side. There is no modBC or pICMS, so smodBC
            ' and dpICMS are ignored for this code.
            Case enumCodigosICMS.ICMS30
                'ICMS30
                oICMS30 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30
                oICMS30.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30CST)(strImp.sCST)
                oICMS30.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                If strImp.smodBCST <> String.Empty Then oICMS30.modBCST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30ModBCST)(strImp.smodBCST)
                oICMS30.pICMSST = strImp.dpICMSST.ToString().Replace(",", ".")
                oICMS30.pMVAST = strImp.dpMVAST.ToString().Replace(",", ".")
                oICMS30.pRedBCST = strImp.dpRedBCST.ToString().Replace(",", ".")
                oICMS30.vBCST = strImp.dvBCST.ToString().Replace(",", ".")
                oICMS30.vICMSST = strImp.dvICMSST.ToString().Replace(",", ".")
                oICMS30.pFCPST = strImp.dpFCPST.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS30
            ' Three codes share the ICMS40 group, and they differ only in the CST value mapped
            ' from sCST. Only CST and orig are filled, so every rate and value field in the input
            ' is ignored.
            Case enumCodigosICMS.ICMS40,
                 enumCodigosICMS.ICMS41,
                 enumCodigosICMS.ICMS50
                'ICMS40
                oICMS40 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40
                oICMS40.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40CST)(strImp.sCST)
                oICMS40.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS40
            ' This is the ICMS20 field set plus pDif, which is read from dpDif.
            Case enumCodigosICMS.ICMS51
                'ICMS51
                oICMS51 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51
                oICMS51.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51CST)(strImp.sCST)
                oICMS51.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                If strImp.smodBC <> String.Empty Then oICMS51.modBC = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51ModBC)(strImp.smodBC)
                oICMS51.pICMS = strImp.dpICMS.ToString().Replace(",", ".")
                oICMS51.pDif = strImp.dpDif.ToString().Replace(",", ".")
                oICMS51.pRedBC = strImp.dpRedBC.ToString().Replace(",", ".")
                oICMS51.pFCP = strImp.dpFCP.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS51
            ' The inputs are reused with a different meaning here. dpICMS feeds pICMSEfet, dpRedBC
            ' feeds pRedBCEfet and dpFCPST feeds pFCPSTRet. Callers filling strImp for this CST
            ' must put the effective and retained values in those fields.
            Case enumCodigosICMS.ICMS60
                'ICMS60
                oICMS60 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS60
                oICMS60.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS60CST)(strImp.sCST)
                oICMS60.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                oICMS60.pICMSEfet = strImp.dpICMS.ToString().Replace(",", ".")
                oICMS60.pRedBCEfet = strImp.dpRedBC.ToString().Replace(",", ".")
                oICMS60.pFCPSTRet = strImp.dpFCPST.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS60
            ' This combines the ICMS20 fields (pRedBC) with the ICMS10 substitution fields. Both
            ' modes are optional, as in ICMS10.
            Case enumCodigosICMS.ICMS70
                'ICMS70
                oICMS70 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70
                oICMS70.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70CST)(strImp.sCST)
                oICMS70.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                If strImp.smodBC <> String.Empty Then oICMS70.modBC = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70ModBC)(strImp.smodBC)
                If strImp.smodBCST <> String.Empty Then oICMS70.modBCST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70ModBCST)(strImp.smodBCST)
                oICMS70.pICMS = strImp.dpICMS.ToString().Replace(",", ".")
                oICMS70.pICMSST = strImp.dpICMSST.ToString().Replace(",", ".")
                oICMS70.pMVAST = strImp.dpMVAST.ToString().Replace(",", ".")
                oICMS70.pRedBC = strImp.dpRedBC.ToString().Replace(",", ".")
                oICMS70.pRedBCST = strImp.dpRedBCST.ToString().Replace(",", ".")
                oICMS70.vBCST = strImp.dvBCST.ToString().Replace(",", ".")
                oICMS70.vICMSST = strImp.dvICMSST.ToString().Replace(",", ".")
                oICMS70.pFCP = strImp.dpFCP.ToString().Replace(",", ".")
                oICMS70.pFCPST = strImp.dpFCPST.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS70
            ' This fills the same fields as ICMS70, with both determination modes optional.
            Case enumCodigosICMS.ICMS90
                'ICMS90
                oICMS90 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90
                oICMS90.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90CST)(strImp.sCST)
                oICMS90.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                If strImp.smodBC <> String.Empty Then oICMS90.modBC = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90ModBC)(strImp.smodBC)
                If strImp.smodBCST <> String.Empty Then oICMS90.modBCST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90ModBCST)(strImp.smodBCST)
                oICMS90.pICMS = strImp.dpICMS.ToString().Replace(",", ".")
                oICMS90.pICMSST = strImp.dpICMSST.ToString().Replace(",", ".")
                oICMS90.pMVAST = strImp.dpMVAST.ToString().Replace(",", ".")
                oICMS90.pRedBC = strImp.dpRedBC.ToString().Replace(",", ".")
                oICMS90.pRedBCST = strImp.dpRedBCST.ToString().Replace(",", ".")
                oICMS90.vBCST = strImp.dvBCST.ToString().Replace(",", ".")
                oICMS90.vICMSST = strImp.dvICMSST.ToString().Replace(",", ".")
                oICMS90.pFCP = strImp.dpFCP.ToString().Replace(",", ".")
                oICMS90.pFCPST = strImp.dpFCPST.ToString().Replace(",", ".")
                CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMS90

            ' Any CST not listed above lands here, including one that did not resolve, and is
            ' retried as a Simples Nacional CSOSN. If it matches none of the inner cases either,
            ' an exception is thrown.
            Case Else
                'Outros - Simples Nacional


                cod = ToCodEnumFromString(Of enumCodigosICMS)("ICMSSN" & strImp.sCST)
                ' A second lookup runs on the same sCST with the "ICMSSN" prefix. For example,
                ' sCST "101" gives "ICMSSN101", so sCST also carries the CSOSN for Simples
                ' Nacional items.
                Select Case cod
                    Case enumCodigosICMS.ICMSSN101
                        'ICMSSN101


                        oICMSSN101 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN101
                        ' The CSOSN enum is mapped from sCST by its XML name, in the same way as
                        ' CST in the branches above.
                        oICMSSN101.CSOSN = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN101CSOSN)(strImp.sCST)
                        oICMSSN101.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)

                        CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMSSN101


                    ' Four CSOSN codes share the SN102 group. Only CSOSN and orig are filled, and
                    ' the specific code is kept in the CSOSN value.
                    Case enumCodigosICMS.ICMSSN102, enumCodigosICMS.ICMSSN103,
                         enumCodigosICMS.ICMSSN300, enumCodigosICMS.ICMSSN400
                        'ICMSSN102
                        oICMSSN102 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102
                        oICMSSN102.CSOSN = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN)(strImp.sCST)
                        oICMSSN102.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                        CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMSSN102
                    ' This group carries only the substitution fields, read from the same ST
                    ' inputs that the CST branches use.
                    Case enumCodigosICMS.ICMSSN201
                        'ICMSSN201
                        oICMSSN201 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201
                        oICMSSN201.CSOSN = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201CSOSN)(strImp.sCST)
                        oICMSSN201.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                        If strImp.smodBCST <> String.Empty Then oICMSSN201.modBCST =
                            ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201ModBCST)(strImp.smodBCST)
                        oICMSSN201.pICMSST = strImp.dpICMSST.ToString().Replace(",", ".")
                        oICMSSN201.pMVAST = strImp.dpMVAST.ToString().Replace(",", ".")
                        oICMSSN201.pRedBCST = strImp.dpRedBCST.ToString().Replace(",", ".")
                        oICMSSN201.vBCST = strImp.dvBCST.ToString().Replace(",", ".")
                        oICMSSN201.vICMSST = strImp.dvICMSST.ToString().Replace(",", ".")
                        oICMSSN201.pFCPST = strImp.dpFCPST.ToString().Replace(",", ".")

                        CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMSSN201
                    ' CSOSN 202 and 203 share one group and are told apart only by the CSOSN
                    ' value. The fields match SN201.
                    Case enumCodigosICMS.ICMSSN202, enumCodigosICMS.ICMSSN203
                        'ICMSSN202
                        oICMSSN202 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202
                        oICMSSN202.CSOSN = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202CSOSN)(strImp.sCST)
                        oICMSSN202.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                        If strImp.smodBCST <> String.Empty Then oICMSSN202.modBCST =
                            ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST)(strImp.smodBCST)
                        oICMSSN202.pICMSST = strImp.dpICMSST.ToString().Replace(",", ".")
                        oICMSSN202.pMVAST = strImp.dpMVAST.ToString().Replace(",", ".")
                        oICMSSN202.pRedBCST = strImp.dpRedBCST.ToString().Replace(",", ".")
                        oICMSSN202.vBCST = strImp.dvBCST.ToString().Replace(",", ".")
                        oICMSSN202.vICMSST = strImp.dvICMSST.ToString().Replace(",", ".")
                        oICMSSN202.pFCPST = strImp.dpFCPST.ToString().Replace(",", ".")
                        CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMSSN202
                    ' As in ICMS60, dpICMS and dpRedBC feed the effective values. In addition,
                    ' dvBCST and dvICMSST feed the retained base and value, and dpFCPST feeds
                    ' pFCPSTRet.
                    Case enumCodigosICMS.ICMSSN500
                        'ICMSSN500
                        oICMSSN500 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN500
                        oICMSSN500.CSOSN = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN500CSOSN)(strImp.sCST)
                        oICMSSN500.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)

                        oICMSSN500.pICMSEfet = strImp.dpICMS.ToString().Replace(",", ".")
                        oICMSSN500.pRedBCEfet = strImp.dpRedBC.ToString().Replace(",", ".")
                        oICMSSN500.vBCSTRet = strImp.dvBCST.ToString().Replace(",", ".")
                        oICMSSN500.vICMSSTRet = strImp.dvICMSST.ToString().Replace(",", ".")
                        oICMSSN500.pFCPSTRet = strImp.dpFCPST.ToString().Replace(",", ".")
                        CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMSSN500
                    ' This is the only Simples Nacional group that takes both the plain ICMS
                    ' fields (pICMS, pRedBC, modBC) and the full substitution set.
                    Case enumCodigosICMS.ICMSSN900
                        'ICMSSN900
                        oICMSSN900 = New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900
                        oICMSSN900.CSOSN = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900CSOSN)(strImp.sCST)
                        oICMSSN900.orig = ToEnumFromXmlAttrName(Of NFeSefaz.Torig)(strImp.sOrig)
                        If strImp.smodBC <> String.Empty Then oICMSSN900.modBC = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900ModBC)(strImp.smodBC)
                        If strImp.smodBCST <> String.Empty Then oICMSSN900.modBCST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900ModBCST)(strImp.smodBCST)
                        oICMSSN900.pICMS = strImp.dpICMS.ToString().Replace(",", ".")
                        oICMSSN900.pRedBC = strImp.dpRedBC.ToString().Replace(",", ".")
                        oICMSSN900.pICMSST = strImp.dpICMSST.ToString().Replace(",", ".")
                        oICMSSN900.pRedBCST = strImp.dpRedBCST.ToString().Replace(",", ".")
                        oICMSSN900.pMVAST = strImp.dpMVAST.ToString().Replace(",", ".")
                        oICMSSN900.vBCST = strImp.dvBCST.ToString().Replace(",", ".")
                        oICMSSN900.vICMSST = strImp.dvICMSST.ToString().Replace(",", ".")
                        oICMSSN900.pFCPST = strImp.dpFCPST.ToString().Replace(",", ".")
                        CType(oImp.Items(i), NFeSefaz.TNFeInfNFeDetImpostoICMS).Item = oICMSSN900
                    Case Else
                        ' The code failed both the "ICMS" and the "ICMSSN" lookup. IPI, COFINS,
                        ' PIS and the destination block are not processed, and the message repeats
                        ' the raw code inside brackets.
                        Throw New Exception("GravarImposto: ICMS - CST Invalido: [" & strImp.sCST & "]")
                End Select
        End Select

        ' IPI is added only for a strictly positive value. With zero or a negative value, Items
        ' keeps just the ICMS slot.
        If strImp.dvIPI > 0 Then
            'Redimensiona o array do imposto para incluir os dados de IPI
            oIPI = New NFeSefaz.TIpiIPITrib
            ' ReDim to Count makes the upper bound equal to the old length, which adds one slot
            ' and keeps ICMS at index 0. With one item, Items(1) gives a length of 2, and i
            ' becomes 1.
            ReDim Preserve oImp.Items(oImp.Items.Count)
            i = oImp.Items.Count - 1
            ' The TIpi wrapper goes in the new slot. Inside it, only vIPI is set on the
            ' TIpiIPITrib group.
            oImp.Items(i) = New NFeSefaz.TIpi

            ' The amount is written with the same comma-to-dot rule as the ICMS fields.
            oIPI.vIPI = strImp.dvIPI.ToString().Replace(",", ".")
            CType(oImp.Items(i), NFeSefaz.TIpi).Item = oIPI
        End If


        '----------------
        'COFINS
        '----------------
        If strImp.sCSTCOFINS <> String.Empty Then
            ' COFINS is created only when a code is given. An empty sCSTCOFINS leaves oImp.COFINS
            ' unset and raises no error. The checks below run in order, so Aliq wins, then NT,
            ' then Outr, then Qtde, if a code appears in more than one group's enum.
            oImp.COFINS = New NFeSefaz.TNFeInfNFeDetImpostoCOFINS
            'COFINS Aliquota
            If ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST)(strImp.sCSTCOFINS) Then
                ' The Aliq group receives the CST and the rate pCOFINS.
                oCOFINSAliq = New NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliq
                oCOFINSAliq.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST)(strImp.sCSTCOFINS)
                oCOFINSAliq.pCOFINS = strImp.dpCOFINS.ToString().Replace(",", ".")
                oImp.COFINS.Item = oCOFINSAliq
            ElseIf ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSNTCST)(strImp.sCSTCOFINS) Then
                'COFINS Nao Tributado
                oCOFINSNT = New NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSNT
                ' The not-taxed group holds only the CST, so dpCOFINS is ignored.
                oCOFINSNT.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSNTCST)(strImp.sCSTCOFINS)
                oImp.COFINS.Item = oCOFINSNT
            ElseIf ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST)(strImp.sCSTCOFINS) Then
                oCOFINSOutr = New NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutr
                oCOFINSOutr.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST)(strImp.sCSTCOFINS)

                ' ItemsElementName and Items are parallel arrays. The name at an index tells the
                ' serializer which choice element the value at the same index is. Both start as
                ' Nothing, and ReDim (0) gives each one slot. They must keep the same length and
                ' order.
                ReDim Preserve oCOFINSOutr.ItemsElementName(0)
                ReDim Preserve oCOFINSOutr.Items(0)
                ' This tags slot 0 as pCOFINS, so the number that follows is serialized as the
                ' rate.
                oCOFINSOutr.ItemsElementName(0) = NFeSefaz.ItemsChoiceType3.pCOFINS
                oCOFINSOutr.Items(0) = strImp.dpCOFINS.ToString().Replace(",", ".")

                oImp.COFINS.Item = oCOFINSOutr
            ElseIf ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST) _
                        (strImp.sCSTCOFINS) Then
                ' The quantity group receives only its CST; none of the numeric inputs is copied.
                oCOFINSQtd = New NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSQtde
                oCOFINSQtd.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST) _
                                                      (strImp.sCSTCOFINS)
                oImp.COFINS.Item = oCOFINSQtd
            Else
                ' At this point ICMS and any IPI slot are already filled in oImp, but PIS and the
                ' destination block are not reached.
                Throw New Exception("GravarImposto: COFINS - CST Invalido: [" & strImp.sCSTCOFINS & "]")
            End If
        End If


        '----------------
        'PIS
        '----------------
        If strImp.sCSTPIS <> String.Empty Then
            ' The PIS checks mirror COFINS, with the same order of groups. An empty sCSTPIS leaves
            ' oImp.PIS unset.
            oImp.PIS = New NFeSefaz.TNFeInfNFeDetImpostoPIS
            'PIS Aliquota
            If ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISAliqCST)(strImp.sCSTPIS) Then
                ' The Aliq group receives the CST and the rate pPIS from dpPIS.
                oPISAliq = New NFeSefaz.TNFeInfNFeDetImpostoPISPISAliq
                oPISAliq.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISAliqCST)(strImp.sCSTPIS)
                oPISAliq.pPIS = strImp.dpPIS.ToString().Replace(",", ".")
                oImp.PIS.Item = oPISAliq
            ElseIf ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISNTCST)(strImp.sCSTPIS) Then
                'PIS Nao Tributado
                oPISNT = New NFeSefaz.TNFeInfNFeDetImpostoPISPISNT
                ' The not-taxed PIS group holds only the CST.
                oPISNT.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISNTCST)(strImp.sCSTPIS)
                oImp.PIS.Item = oPISNT
            ElseIf ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISOutrCST)(strImp.sCSTPIS) Then
                'PIS Outra Operacao
                oPISOutr = New NFeSefaz.TNFeInfNFeDetImpostoPISPISOutr
                oPISOutr.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISOutrCST)(strImp.sCSTPIS)


                ' These are the same parallel choice arrays as in COFINS, but their names come
                ' from ItemsChoiceType1 instead of ItemsChoiceType3. Each generated group type has
                ' its own choice enum.
                ReDim Preserve oPISOutr.ItemsElementName(0)
                ReDim Preserve oPISOutr.Items(0)
                ' Slot 0 is tagged pPIS so the value in Items(0) is written as the PIS rate.
                oPISOutr.ItemsElementName(0) = NFeSefaz.ItemsChoiceType1.pPIS
                oPISOutr.Items(0) = strImp.dpPIS.ToString().Replace(",", ".")

                oImp.PIS.Item = oPISOutr
            ElseIf ContainsFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISQtdeCST) _
                        (strImp.sCSTPIS) Then
                ' The PIS quantity group receives only its CST.
                oPISQtd = New NFeSefaz.TNFeInfNFeDetImpostoPISPISQtde
                oPISQtd.CST = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISQtdeCST)(strImp.sCSTPIS)
                oImp.PIS.Item = oPISQtd
            Else
                ' This is the last check that can throw. By this point ICMS, any IPI slot and
                ' COFINS are already filled.
                Throw New Exception("GravarImposto: PIS - CST Invalido: [" & strImp.sCSTPIS & "]")
            End If
        End If

        ' The destination-state block is written when either of the two rates is positive. For
        ' example, dpICMSUFDest = 0 with dpICMSInterPart = 100 still creates the block, and
        ' pICMSUFDest is then written as "0".
        If strImp.dpICMSUFDest > 0 OrElse strImp.dpICMSInterPart > 0 Then
            With oImp
                ' All the other fields of the block are copied as given, with no check of their
                ' own, once this block exists.
                .ICMSUFDest = New NFeSefaz.TNFeInfNFeDetImpostoICMSUFDest

                .ICMSUFDest.pFCPUFDest = strImp.dpFCPUFDest.ToString().Replace(",", ".")
                .ICMSUFDest.vFCPUFDest = strImp.dvFCPUFDest.ToString().Replace(",", ".")
                .ICMSUFDest.pICMSUFDest = strImp.dpICMSUFDest.ToString().Replace(",", ".")
                .ICMSUFDest.vICMSUFDest = strImp.dvICMSUFDest.ToString().Replace(",", ".")
                .ICMSUFDest.vBCUFDest = strImp.dvBCUFDest.ToString().Replace(",", ".")
                ' pICMSInter is an enum, so the number's text after the dot replacement must equal
                ' one of the enum's XML names exactly. A form with a different count of decimals
                ' will not match, even when the numeric value is the same.
                .ICMSUFDest.pICMSInter = ToEnumFromXmlAttrName(Of NFeSefaz.TNFeInfNFeDetImpostoICMSUFDestPICMSInter) _
                    (strImp.dpICMSInter.ToString().Replace(",", "."))
                ' The interstate share is copied as text. It is one of the two values that
                ' decides, in the If above, whether this block exists.
                .ICMSUFDest.pICMSInterPart = strImp.dpICMSInterPart.ToString().Replace(",", ".")
                ' The sender-state amount is the last field filled, with the same comma-to-dot
                ' rule.
                .ICMSUFDest.vICMSUFRemet = strImp.dvICMSUFRemet.ToString().Replace(",", ".")
            End With
        End If

    End Sub


End Class
