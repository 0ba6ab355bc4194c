' Turns a tax-rule response, already loaded into a DataSet of linked tables, into a list of
' ProPublicas.Calrelia items, one per product code found in each group. VerificaRetorno walks the
' GRUPOS table and, for each group, collects product codes and then follows a chain of child
' tables (regras, ufs, CFOP, caractrib, InfPDV) through their id columns, taking the first
' matching row at each step. It also reads the ipi and piscofins tables directly by group id. The
' shared _oMsg progress form, drEmpresa and the objSTR and objAUX helpers must already be set
' before it runs. Optional tables and columns are checked by name before they are read; the enums
' give numbered modes, regimes and product states.
Imports Conexao.DBRotinas
Imports Conexao.DBConexao
Imports System.Xml
Imports Auxiliares.Criptografia
Imports Auxiliares
Imports Integracao
Imports Almevik
Imports System.Web.Script.Serialization
Partial Public Class ClassRemota

    ''' <summary>
    ''' Numbers the two response formats, 1 for XML and 2 for JSON.
    ''' </summary>
    Public Enum Modo_Calrelia
        XML = 1
        JSON = 2
    End Enum
    ''' <summary>
    ''' Numbered tax regimes as they appear on the returned rule side.
    ''' </summary>
    Public Enum Regime_Calrelia
        Simples_Nacional = 1
        Simples_Nacional_sublimite_receita_bruta = 2
        Regime_Normal = 3
    End Enum
    ''' <summary>
    ''' Numbered tax regimes on the company side; VerificaRetorno compares drEmpresa's COD_REGIME
    ''' against the raw numbers 1, 2 and 3, not against these members.
    ''' </summary>
    Public Enum regime_Base
        Simples_Nacional = 1
        Lucro_Presumido = 2
        Lucro_real = 3
    End Enum
    ''' <summary>
    ''' Tells whether a product being exchanged is active (1) or pending (2).
    ''' </summary>
    Public Enum Tipo_Comunica
        ProdutoAtivo = 1
        ProdutoPendente = 2
    End Enum


    ''' <summary>
    ''' Appends to the caller's list, so items from earlier calls stay in it; bLIsta controls
    ''' whether the LISTA column is mapped to a group code. Expects GRUPOS, regras, ufs, CFOP and
    ''' caractrib to exist, while prodEan, InfPDV, ipi and piscofins are optional.
    ''' </summary>
    Private Shared Sub VerificaRetorno(ByVal dsRetorno As DataSet, ByRef strImenProd As List(Of ProPublicas.Calrelia), ByVal bLIsta As Boolean, ByVal sCodRegime As String)
        Dim dtProd As New DataTable
        Dim sTmpReg As String = New String(String.Empty)
        Dim DRv() As DataRow = Nothing
        Try
            ' One pass per returned group; the label shows the zero-based group index, for example
            ' "Retorno 0" for the first, and both refreshes repaint it while the loop still holds
            ' the UI thread.
            For I1 As Integer = 0 To dsRetorno.Tables("GRUPOS").Rows.Count - 1
                _oMsg.lblMSG.Text = "Retorno " & I1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                With dsRetorno.Tables("GRUPOS")

                    ' A new single-column table per group holds only that group's product codes,
                    ' so codes never leak from one group into the next.
                    dtProd = New DataTable
                    dtProd.Columns.Add("COD_PRODUTO")
                    sTmpReg = String.Empty
                    ' Codes come from the first source present: child rows of prodEan matched on
                    ' GRUPOS_ID, then a prodEan column on the group row, then a non-blank codigo
                    ' column. If the prodEan table is present but a group has no rows in it, the
                    ' group is skipped and codigo is not tried.
                    If dsRetorno.Tables.IndexOf("prodEan") >= 0 AndAlso dsRetorno.Tables("prodEan").Columns.IndexOf("prodEan_text") >= 0 Then
                        DRv = dsRetorno.Tables("prodEan").Select("GRUPOS_ID = '" & .Rows(I1).Item("GRUPOS_ID") & "'")
                        If DRv Is Nothing OrElse DRv.Count <= 0 Then Continue For
                        For I3 As Integer = 0 To DRv.Count - 1
                            dtProd.Rows.Add(New Object() {DRv(I3)("prodEan_TEXT")})
                        Next I3
                    ElseIf dsRetorno.Tables("GRUPOS").Columns.IndexOf("prodEan") >= 0 Then
                        dtProd.Rows.Add(New Object() {.Rows(I1).Item("prodEan")})
                    Else
                        If .Columns.IndexOf("codigo") < 0 OrElse .Rows(I1).Item("codigo").ToString.Trim = String.Empty Then Continue For
                        dtProd.Rows.Add(New Object() {.Rows(I1).Item("codigo").ToString.Trim})

                    End If

                    ' One item per group; its tax fields are filled from the group's rule rows
                    ' while the first code is handled.
                    Dim oItem As New ProPublicas.Calrelia

                    For I2 As Integer = 0 To dtProd.Rows.Count - 1
                        If I2 = 0 Then
                            oItem.sCodProduto = dtProd.Rows(I2).Item("COD_PRODUTO")

                            If .Columns.IndexOf("NCM") >= 0 Then
                                oItem.sNcm = .Rows(I1).Item("NCM").ToString.Trim
                            End If

                            If .Columns.IndexOf("CEST") >= 0 Then
                                ' Dots are stripped so a CEST such as "12.345.67" is stored as
                                ' "1234567".
                                oItem.sCest = .Rows(I1).Item("CEST").ToString.Replace(".", "").Trim
                            End If

                            If .Columns.IndexOf("LISTA") >= 0 Then
                                If bLIsta Then
                                    ' Any LISTA value other than P or N, including blank, maps to
                                    ' "OU"; the comparison is upper-cased, so "p" also gives "PO".
                                    Select Case .Rows(I1).Item("LISTA").ToString.ToUpper
                                        Case "P" : oItem.sCodGrupo = "PO"
                                        Case "N" : oItem.sCodGrupo = "NE"
                                        Case Else : oItem.sCodGrupo = "OU"
                                    End Select

                                Else
                                    oItem.sCodGrupo = String.Empty
                                End If
                            Else
                                oItem.sCodGrupo = String.Empty
                            End If
                            ' The rule chain goes group to regras to ufs to CFOP to caractrib,
                            ' each step filtering on the id of the first row found in the step
                            ' before; if any step finds nothing, the CFOP, reduction, FCP, CST,
                            ' MVA and PDV fields stay unset.
                            DRv = dsRetorno.Tables("regras").Select("GRUPOS_ID = '" & .Rows(I1).Item("GRUPOS_ID") & "'")

                            If Not DRv Is Nothing AndAlso DRv.Count > 0 Then

                                sTmpReg = DRv(0).Item("REGRAS_id")
                                DRv = dsRetorno.Tables("ufs").Select("REGRAS_ID = '" & sTmpReg & "'")

                                If DRv.Count > 0 Then
                                    sTmpReg = DRv(0).Item("UFS_id")
                                    DRv = dsRetorno.Tables("CFOP").Select("UFS_ID = '" & sTmpReg & "'")

                                    If DRv.Count > 0 Then
                                        sTmpReg = DRv(0).Item("CFOP_id")
                                        DRv = dsRetorno.Tables("caractrib").Select("CFOP_ID = '" & sTmpReg & "'")

                                        If DRv.Count > 0 Then


                                            If dsRetorno.Tables("caractrib").Columns.IndexOf("cfop") >= 0 Then
                                                oItem.sCFOPVenda = DRv(0).Item("CFOP").ToString.Trim
                                            End If

                                            If dsRetorno.Tables("caractrib").Columns.IndexOf("reducaobcicms") >= 0 Then
                                                oItem.spReducao = DRv(0).Item("reducaobcicms").ToString.Trim
                                            End If

                                            If dsRetorno.Tables("caractrib").Columns.IndexOf("reducaobcicmsst") >= 0 Then
                                                oItem.spReducaoSt = DRv(0).Item("reducaobcicmsst").ToString.Trim
                                            End If

                                            If dsRetorno.Tables("caractrib").Columns.IndexOf("fcp") >= 0 Then
                                                oItem.dPerFCP = DRv(0).Item("fcp").ToString.Trim
                                            End If


                                            If dsRetorno.Tables("caractrib").Columns.IndexOf("CST") >= 0 Then
                                                ' When the company regime code is 1 the CSOSN column
                                                ' is read instead of CST; either way the value is
                                                ' left-padded with zeros to three characters, so
                                                ' "60" becomes "060".
                                                If drEmpresa("COD_REGIME").ToString.Trim = 1 Then
                                                    oItem.sCST = objSTR.PadL(DRv(0).Item("CSOSN").ToString.Trim, 3, "0")
                                                Else
                                                    oItem.sCST = objSTR.PadL(DRv(0).Item("CST").ToString.Trim, 3, "0")
                                                End If

                                            End If

                                            If dsRetorno.Tables("caractrib").Columns.IndexOf("iVA") >= 0 Then
                                                oItem.spMVAST = DRv(0).Item("iva")
                                            End If


                                            ' InfPDV rows hang off the chosen caractrib row
                                            ' through caractrib_id and supply the PDV symbol, the
                                            ' ICMS rate and the ICMS ST rate as trimmed text.
                                            If dsRetorno.Tables.IndexOf("InfPDV") >= 0 AndAlso DRv.Count > 0 Then
                                                sTmpReg = DRv(0).Item("caractrib_id")
                                                DRv = dsRetorno.Tables("InfPDV").Select("caractrib_id = '" & sTmpReg & "'")

                                                If DRv.Count > 0 Then
                                                    If dsRetorno.Tables("InfPDV").Columns.IndexOf("simbPDV") >= 0 Then
                                                        oItem.sIcms = DRv(0).Item("simbPDV").ToString.Trim
                                                    End If

                                                    If dsRetorno.Tables("InfPDV").Columns.IndexOf("pICMSPDV") >= 0 Then
                                                        oItem.spIcms = DRv(0).Item("pICMSPDV").ToString.Trim
                                                    End If

                                                    If dsRetorno.Tables("InfPDV").Columns.IndexOf("pICMSST") >= 0 Then
                                                        oItem.spIcmsST = DRv(0).Item("pICMSST").ToString.Trim
                                                    End If

                                                End If
                                            End If

                                        End If ' não achou
                                    End If
                                End If
                            End If

                            ' The IPI rate is looked up by group id directly, not through the rule
                            ' chain, so it is still set when that chain stops early.
                            If dsRetorno.Tables.IndexOf("ipi") >= 0 AndAlso dsRetorno.Tables("ipi").Columns.IndexOf("aliqipi") >= 0 Then
                                DRv = dsRetorno.Tables("ipi").Select("GRUPOS_ID = '" & .Rows(I1).Item("GRUPOS_ID") & "'") 'aliqipi
                                If DRv.Count > 0 Then
                                    oItem.spIPI = DRv(0).Item("aliqipi")

                                End If
                            End If

                            ' PIS and COFINS share one row per group; the entry CST fills both the
                            ' PIS and COFINS entry fields and the exit CST fills both exit fields,
                            ' each padded to two digits, so "1" becomes "01".
                            If dsRetorno.Tables.IndexOf("piscofins") >= 0 Then
                                DRv = dsRetorno.Tables("piscofins").Select("GRUPOS_ID = '" & .Rows(I1).Item("GRUPOS_ID") & "'")
                                If DRv.Count > 0 Then
                                    If dsRetorno.Tables("piscofins").Columns.IndexOf("cstent") >= 0 Then
                                        oItem.sCofinsEntrada = objSTR.PadL(DRv(0).Item("CSTEnt").ToString.Trim, 2, "0")
                                        oItem.sPisEntrada = objSTR.PadL(DRv(0).Item("CSTEnt").ToString.Trim, 2, "0")

                                    End If

                                    If dsRetorno.Tables("piscofins").Columns.IndexOf("cstsai") >= 0 Then
                                        oItem.sCofinsSaida = objSTR.PadL(DRv(0).Item("CSTSai").ToString.Trim, 2, "0")
                                        oItem.sPisSaida = objSTR.PadL(DRv(0).Item("CSTSai").ToString.Trim, 2, "0")
                                    End If

                                    If dsRetorno.Tables("piscofins").Columns.IndexOf("aliqpis") >= 0 Then
                                        oItem.dPerPis = objAUX.FormatDec(DRv(0).Item("aliqpis"), 2, True)
                                    End If

                                    If dsRetorno.Tables("piscofins").Columns.IndexOf("aliqcofins") >= 0 Then
                                        oItem.dPerCofins = objAUX.FormatDec(DRv(0).Item("aliqcofins"), 2, True)
                                    End If
                                End If
                            End If

                            ' For company regime 1, an exit PIS CST of 1 or 6 ("01" or "06" after
                            ' padding) is replaced by "49" for both PIS and COFINS; non-numeric
                            ' codes are left as they are.
                            If drEmpresa("COD_REGIME").ToString.Trim = 1 Then
                                If objAUX.TestNumero(oItem.sPisSaida) Then
                                    If Convert.ToInt32(oItem.sPisSaida) = 1 OrElse
                                           Convert.ToInt32(oItem.sPisSaida) = 6 Then
                                        oItem.sPisSaida = "49"
                                        oItem.sCofinsSaida = "49"
                                    End If
                                End If
                            End If

                            If objAUX.TestNumeroInt(oItem.sCofinsSaida) Then
                                If Convert.ToInt32(oItem.sCofinsSaida) = 1 Then
                                    Dim dAliq As Decimal = 0
                                    Dim dAliq2 As Decimal = 0

                                    If drEmpresa("COD_REGIME").ToString.Trim = 2 Then
                                        dAliq = 0.65D
                                        dAliq2 = 3
                                    ElseIf drEmpresa("COD_REGIME").ToString.Trim = 3 Then
                                        dAliq = 1.65D
                                        dAliq2 = 7.6D
                                    End If

                                End If
                            End If

                            If objAUX.TestNumero(oItem.sPisEntrada) AndAlso Convert.ToInt32(oItem.sPisEntrada) = 50 Then
                                Dim dAliq As Decimal = 0
                                Dim dAliq2 As Decimal = 0

                                If drEmpresa("COD_REGIME").ToString.Trim = 2 Then
                                    dAliq = 0.65D
                                    dAliq2 = 3
                                ElseIf drEmpresa("COD_REGIME").ToString.Trim = 3 Then
                                    dAliq = 1.65D
                                    dAliq2 = 7.6D
                                End If
                            End If


                            ' Purchase and out-of-state CFOP fields that were never filled are set
                            ' to empty strings, so the item does not carry Nothing in them.
                            If oItem.sCFOPVendaFora Is Nothing Then
                                oItem.sCFOPVendaFora = String.Empty
                            End If

                            If oItem.sCFOPCompra Is Nothing Then
                                oItem.sCFOPCompra = String.Empty
                            End If

                            If oItem.sCFOPCompraFora Is Nothing Then
                                oItem.sCFOPCompraFora = String.Empty
                            End If

                        Else
                            oItem.sCodProduto = dtProd.Rows(I2).Item("COD_PRODUTO")
                        End If

                        strImenProd.Add(oItem)

                    Next
                End With
            Next
        Catch ex As Exception
            ' Any failure, such as a required table missing from the DataSet, is rethrown as a new
            ' exception with "Erro VerificaRetorno" and the original message; only the message
            ' text is carried, not the original exception object.
            Throw New Exception("Erro VerificaRetorno" & vbNewLine & ex.Message)
        End Try
    End Sub


End Class
