' Turns one register-movement row and its sale-header row into a sales record, and works out
' commission fields for one sale item. Venda fills the last element of strvda: the TB_VENDAS
' header, an optional invoice through PreencheNota, and up to two TB_DADOS_VENDAS entries. For a
' customer it queries the database through the shared oComando and _sqlAdapter to find the
' consumer and loyalty flag, and it builds a TB_BRINDE when that flag is "S". VerComissao copies
' the rule flags into a TB_ITENS_COMISSAO, then looks up margin, discount and address percentages
' in text range lists, and card days and responsible-person percentages in DataTables.
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Publicas
Imports ClassEstrutura
Imports Almevik.AlmeVik
Imports TorneRia.TorneRia
Imports VB = Microsoft.VisualBasic


Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "Venda"


    ''' <summary>
    ''' Returns False without touching strvda when HR_MOV is blank, and True once every field is
    ''' filled. The caller must already have added the element to fill, because all writes go to
    ''' strvda(strvda.Length - 1). sStsVda is returned ByRef so the caller can read the status
    ''' worked out here.
    ''' </summary>
    Private Function Venda(ByVal drCxm As DataRow, ByRef sStsVda As String, ByRef strvda As ClassEstrutura.Dados(),
                           ByVal drVdae As DataRow, ByVal dtNota As DataTable, sDtVenda As String, sDtCanc As String, sCodLoja As String) As Boolean
        Dim sCliente As String = New String(CStr(VB.ChrW(0)), 0)
        Dim sCodConsumidor As String = New String(CStr(VB.ChrW(0)), 0)
        Dim sCodConsumidorRelac As String = New String(CStr(VB.ChrW(0)), 0)
        Dim sFlagMilhagem As String = New String(CStr(VB.ChrW(0)), 0)
        Dim sCodDependente As String = New String(CStr(VB.ChrW(0)), 0)
        Dim sCodDependente1 As String = New String(CStr(VB.ChrW(0)), 0)
        Dim dtDados As New DataTable

        Try
            Venda = False
            ' The loyalty flag starts as "N" and changes only when a consumer lookup sets it, so a
            ' sale with no customer never gets a gift record.
            sFlagMilhagem = "N"
            If drVdae("HR_MOV").trim = String.Empty Then Exit Function

            ' The status comes from the register row and drives the date choice for the header and
            ' for both data entries further down.
            sStsVda = VerificaStatus(drCxm("TP_OPCX").trim, drCxm("ST_REG").ToString.Trim, drCxm("TP_MVCX").ToString.Trim, drCxm("DS_HIST").ToString.Trim)
            With strvda(strvda.Length - 1)

                .strVenda = New TB_VENDAS

                ' An empty VL_TROCO makes Convert.ToDecimal throw, which is rethrown with the
                ' "Erro Venda" prefix.
                .strVenda.dVLR_TROCO = Convert.ToDecimal(drCxm("VL_TROCO").ToString)
                ' The stored VL_DSCCX value is scaled down by 100000, so 250000 becomes 2.5.
                .strVenda.dPER_DSC_CAIXA = Convert.ToDecimal(drVdae("VL_DSCCX") / 100000)
                .strVenda.dPER_FATURA = 100

                If drVdae("CD_CCF").ToString.Trim <> String.Empty Then
                    .strVenda.iCCF = Convert.ToInt32(drVdae("CD_CCF").ToString)
                Else
                    .strVenda.iCCF = 0
                End If

                ' The CD_IRR test ignores case. Text containing "REDUZ" gives a COO of 0, digits
                ' accepted by objAUX.TestNumero are parsed (for example "123" gives 123), and
                ' anything else, blank included, gives 0.
                If drVdae("CD_IRR").ToString.ToUpper.Trim.IndexOf("REDUZ") >= 0 Then
                    .strVenda.iCOO = 0
                ElseIf drVdae("CD_IRR").ToString.Trim <> String.Empty Then
                    If objAUX.TestNumero(drVdae("CD_IRR").ToString.Trim) Then
                        .strVenda.iCOO = Convert.ToInt32(drVdae("CD_IRR").ToString)
                    Else
                        .strVenda.iCOO = 0
                    End If
                Else
                    .strVenda.iCOO = 0
                End If

                .strVenda.sCOD_CAIXA = drVdae("CD_USER2").ToString.Trim
                ' The delivery code is upper-cased and stripped of single quotes before it is
                ' stored.
                .strVenda.sCOD_ENTREGADOR = drVdae("CD_USER3").ToString.Trim.ToUpper.Replace("'", "")

                ' When the header's CD_USER2 is blank, the register row's CD_USER is used as the
                ' cashier code.
                If .strVenda.sCOD_CAIXA.Trim = String.Empty Then
                    If drCxm("CD_USER").ToString.Trim <> String.Empty Then
                        .strVenda.sCOD_CAIXA = drCxm("CD_USER").ToString.Trim
                    End If
                End If

                .strVenda.sCOD_LOJA = sCodLoja

                ' A cancelled sale ("C") is dated with sDtCanc. Any other status joins DT_EMIS and
                ' HR_MOV with one space between them.
                If sStsVda = "C" Then
                    .strVenda.sDTA_HRA_VENDA = sDtCanc
                Else
                    .strVenda.sDTA_HRA_VENDA = drVdae("DT_EMIS").trim & " " & drVdae("HR_MOV").trim
                End If

                .strVenda.sFLG_COMISSAO = ""
                ' Only the first row of dtNota is passed to PreencheNota, and any further rows are
                ' ignored.
                If dtNota.Rows.Count > 0 Then
                    .strVenda.sFLG_NOTA = "S"
                    PreencheNota(strvda(strvda.Length - 1).strNota, dtNota.Rows.Item(0), sCodLoja)
                Else
                    .strVenda.sFLG_NOTA = "N"
                End If

                .strVenda.sNRO_VENDA = drVdae("NR_VDA").ToString.Trim
                .strVenda.sSTS_VENDA = sStsVda.Trim

                ' VL_FRET is copied into dVLR_TROCA only when it and PC_DSCF are both filled and
                ' PC_DSCF equals 9999. Otherwise dVLR_TROCA keeps the value from the new
                ' TB_VENDAS.
                If drVdae("VL_FRET").ToString.Trim <> String.Empty Then
                    If drVdae("pc_dscf").ToString.Trim <> String.Empty Then
                        If CType(drVdae("PC_DSCF").ToString.Trim, Decimal) = 9999 Then
                            .strVenda.dVLR_TROCA = CType(drVdae("VL_FRET").ToString.Trim, Decimal)
                        End If
                    End If
                End If
                ' The customer code on the register row wins over the one on the sale header. The
                ' first dependent code follows the same order, while the second dependent is read
                ' from the header only.
                If drCxm("CD_CLI").ToString.Trim <> String.Empty Then
                    sCliente = drCxm("CD_CLI").ToString.Trim

                ElseIf drVdae("CD_CLI").ToString.Trim <> String.Empty Then
                    sCliente = drVdae("CD_CLI").ToString.Trim
                Else
                    sCliente = String.Empty
                End If

                If drCxm("CD_DEPN").ToString.Trim <> String.Empty Then
                    sCodDependente = drCxm("CD_DEPN").ToString.Trim
                ElseIf drVdae("CD_DEPN").ToString.Trim <> String.Empty Then
                    sCodDependente = drVdae("cd_depn").ToString.Trim
                End If

                If drVdae("cd_depn1").ToString.Trim <> String.Empty Then
                    sCodDependente1 = drVdae("cd_depn1").ToString.Trim
                End If

                ' Each data entry grows strDados by one slot. For example, a length of 1 goes to
                ' upper bound 1, which is length 2. The customer entry is added first, so it comes
                ' before any NR_CGCPF entry.
                If sCliente <> String.Empty Then
                    If .strDados Is Nothing Then
                        ReDim .strDados(0)
                    Else
                        ReDim Preserve .strDados(.strDados.Length)
                    End If

                    .strDados(.strDados.Length - 1) = New TB_DADOS_VENDAS

                    ' With a second dependent, the lookup uses the customer and both dependents.
                    ' If that finds no rows, it retries with the customer and the first dependent
                    ' only, and in that retry COD_CONSUMIDOR_RELAC is not read, so the gift
                    ' consumer code stays empty. If a read returns False, every lookup value keeps
                    ' what it held before.
                    If sCodDependente1 <> String.Empty Then


                        oComando.CommandText = ClassCommand.SelectConsu(sCliente, sCodDependente, sCodDependente1)

                        If _sqlAdapter.GenericReadSql(dtDados, oComando, "Dep") Then

                            If dtDados.Rows.Count > 0 Then
                                sFlagMilhagem = dtDados.Rows(0)("FLAG_MILHAGEM").ToString
                                sCodConsumidor = dtDados.Rows(0)("COD_CONSUMIDOR").ToString
                                sCodConsumidorRelac = dtDados.Rows(0)("COD_CONSUMIDOR_RELAC").ToString
                            Else
                                If sCodDependente <> String.Empty Then
                                    oComando.CommandText = ClassCommand.SelectConsu(sCliente, sCodDependente, String.Empty)

                                    If _sqlAdapter.GenericReadSql(dtDados, oComando, "Dep") Then
                                        If dtDados.Rows.Count > 0 Then
                                            sFlagMilhagem = dtDados.Rows(0)("FLAG_MILHAGEM").ToString
                                            sCodConsumidor = dtDados.Rows(0)("COD_CONSUMIDOR").ToString
                                        Else
                                            sCodConsumidor = String.Empty
                                        End If
                                    End If
                                Else
                                    sCodConsumidor = String.Empty
                                End If
                            End If
                        End If
                    Else

                        ' Without a second dependent, the lookup uses the customer plus the first
                        ' dependent, or the customer alone when there is no dependent.
                        If sCodDependente <> String.Empty Then

                            oComando.CommandText = ClassCommand.SelectConsu(sCliente, sCodDependente, String.Empty)
                            If _sqlAdapter.GenericReadSql(dtDados, oComando, "Dep") Then

                                If dtDados.Rows.Count > 0 Then
                                    ' For a customer of type Consumidor the loyalty flag comes
                                    ' from FLAG_CLIENTE; for other types it comes from
                                    ' FLAG_MILHAGEM.
                                    If dtDados.Rows(0)("COD_TIPO_CLIENTE") = enumTipoCliente.Consumidor Then
                                        sFlagMilhagem = dtDados.Rows(0)("FLAG_CLIENTE").ToString
                                    Else
                                        sFlagMilhagem = dtDados.Rows(0)("FLAG_MILHAGEM").ToString
                                    End If
                                    sCodConsumidor = dtDados.Rows(0)("COD_CONSUMIDOR").ToString
                                    sCodConsumidorRelac = dtDados.Rows(0)("COD_CONSUMIDOR_RELAC").ToString


                                Else
                                    sCodConsumidor = String.Empty
                                End If
                            End If
                        Else
                            ' In the customer-only lookup the flag is set only for type
                            ' Consumidor, so other types keep "N" and get no gift record.
                            oComando.CommandText = ClassCommand.SelectConsu(sCliente, String.Empty, String.Empty)
                            If _sqlAdapter.GenericReadSql(dtDados, oComando, "Dep") Then
                                If dtDados.Rows.Count > 0 Then
                                    If dtDados.Rows(0)("COD_TIPO_CLIENTE") = enumTipoCliente.Consumidor Then
                                        sFlagMilhagem = dtDados.Rows(0)("FLAG_CLIENTE").ToString

                                    End If

                                    sCodConsumidor = dtDados.Rows(0)("COD_CONSUMIDOR").ToString
                                    sCodConsumidorRelac = dtDados.Rows(0)("COD_CONSUMIDOR_RELAC").ToString

                                Else
                                    sCodConsumidor = String.Empty
                                End If
                            End If
                        End If
                    End If

                    ' The customer entry is marked "I" and has a blank NR_CGCPF, while the
                    ' NR_CGCPF entry below is marked "N" and has blank customer and consumer
                    ' codes.
                    With .strDados(.strDados.Length - 1)
                        .sCOD_CLIENTE = sCliente
                        .sCOD_CONSUMIDOR = sCodConsumidor

                        .sCOD_LOJA = sCodLoja

                        If sStsVda = "C" Then
                            ' For a cancelled sale the date is taken from this sale's element of
                            ' strvda, which already holds the cancellation date.
                            .sDTA_HRA_VENDA = strvda(strvda.Length - 1).strVenda.sDTA_HRA_VENDA
                        Else
                            .sDTA_HRA_VENDA = drVdae("DT_EMIS").trim & " " & drVdae("HR_MOV").trim

                        End If

                        .sFLG_DADOS_VENDAS = "I"
                        .sNRO_VENDA = drVdae("nr_vda").ToString.Trim
                        .sSTS_VENDA = sStsVda
                        .sNRO_CGCPF = ""

                    End With
                    ' The gift record uses the related consumer code, not the one stored in the
                    ' data entry.
                    If sFlagMilhagem = "S" Then
                        .strBrinde = New TB_BRINDE
                        .strBrinde.sCod_Cliente = sCliente
                        .strBrinde.sCod_Consumidor = sCodConsumidorRelac

                    End If
                End If

                ' The NR_CGCPF entry is added whether or not a customer entry was, so one sale can
                ' end with zero, one or two data entries.
                If drVdae("NR_CGCPF").trim <> String.Empty Then

                    If .strDados Is Nothing Then
                        ReDim .strDados(0)
                    Else
                        ReDim Preserve .strDados(.strDados.Length)
                    End If

                    .strDados(.strDados.Length - 1) = New TB_DADOS_VENDAS

                    With .strDados(.strDados.Length - 1)
                        .sCOD_CLIENTE = ""
                        .sCOD_CONSUMIDOR = ""
                        .sCOD_LOJA = sCodLoja

                        If sStsVda = "C" Then
                            ' The cancellation date is read back from the header filled above, so
                            ' the header must be filled before this entry.
                            .sDTA_HRA_VENDA = strvda(strvda.Length - 1).strVenda.sDTA_HRA_VENDA
                        Else
                            .sDTA_HRA_VENDA = drVdae("DT_EMIS").trim & " " & drVdae("HR_MOV").trim
                        End If


                        .sFLG_DADOS_VENDAS = "N"
                        .sNRO_VENDA = drVdae("NR_VDA").ToString.Trim
                        .sSTS_VENDA = sStsVda

                        .sNRO_CGCPF = drVdae("NR_CGCPF").ToString.Trim
                    End With
                End If
            End With
            Venda = True

        Catch ex As Exception
            ' Any failure, including failed conversions or lookups, is rethrown with only its
            ' message behind the "Erro Venda" prefix.
            Throw New Exception("Erro Venda" & vbCrLf + ex.Message)

        End Try
    End Function


#End Region


#Region "Comissão"

    ''' <summary>
    ''' The five flag strings are copied to the commission as given. Each percent lookup then runs
    ''' only when its own flag is "S", in any case. Fields whose lookup is skipped or finds no match
    ''' keep their earlier values, except where noted below.
    ''' </summary>
    Private Sub VerComissao(ByRef strComissao As ClassEstrutura.TB_ITENS_COMISSAO,
                            strItem As ClassEstrutura.TB_ITENS_MOVIMENTACAO,
                            sCliente As String,
                            sCodCartao As String,
                            sQtd As String,
                            sTaxa As String,
                            sCartao As String,
                            sResponsavel As String,
                            sSobre As String,
                            sPagamento As String,
                            sMargem As String,
                            sDiferenciada As String,
                            sEndereco As String,
                            sApo As String,
                            arrMargem As ArrayList,
                            arrDesconto As ArrayList,
                            arrEndereco As ArrayList,
                            dtCartao As DataTable,
                            dtResponsavel As DataTable)

        Dim sStringAux As String = New String(CStr(VB.ChrW(0)), 0)
        Dim dValorInicio As Decimal
        Dim dValorFim As Decimal
        Dim dAux As Decimal
        Dim drAux As DataRow()
        Try
            strComissao.sDSC_FORMA_PAGTO = sPagamento
            strComissao.sFLG_CARTAO = sCartao
            strComissao.sFLG_PRODUTO_QUANTIDADE = sQtd
            strComissao.sFLG_SOBRE_PROMOCAO = sSobre
            strComissao.sFLG_TAXA_CARTAO = sTaxa

            ' Each arrMargem entry holds bounds and a percent after its first "=", read as fields
            ' 1, 2 and 3 of objSTR.RetString with ";". The first entry whose bounds hold
            ' dPER_MARGEM, ends included, wins. For example, a margin of 15 falls inside bounds 10
            ' and 20, so that entry's third field is used.
            If sMargem.ToUpper = "S" Then
                For i As Integer = 0 To arrMargem.Count - 1
                    sStringAux = arrMargem.Item(i).ToString

                    ' If an entry has no "=", IndexOf returns -1, the start becomes 0, and the
                    ' whole entry is parsed.
                    sStringAux = sStringAux.Substring(sStringAux.IndexOf("=") + 1, sStringAux.Length - (sStringAux.IndexOf("=") + 1))

                    dValorInicio = objSTR.RetString(sStringAux, ";", 1)
                    dValorFim = objSTR.RetString(sStringAux, ";", 2)


                    If strItem.dPER_MARGEM >= dValorInicio Then
                        If strItem.dPER_MARGEM <= dValorFim Then
                            strComissao.dPER_MARGEM = objSTR.RetString(sStringAux, ";", 3)
                            Exit For
                        End If
                    End If

                Next
            End If

            If sDiferenciada.ToUpper = "S" Then
                ' The discount percent is the total discount times 100, divided by unit price
                ' times quantity. For example, a discount of 5 on 2 units at 25 gives 500 / 50 =
                ' 10. A zero price or quantity throws a division-by-zero error, which is rethrown
                ' below.
                If strItem.dVLR_DESC_TOTAL > 0 Then
                    dAux = strItem.dVLR_DESC_TOTAL * 100
                    dAux = dAux / (strItem.dVLR_ITEM * strItem.dQTD_PEDIDO)

                    ' Discount ranges use the same entry layout as the margin ranges, and the
                    ' first range containing the computed percent wins.
                    For i As Integer = 0 To arrDesconto.Count - 1
                        sStringAux = arrDesconto.Item(i).ToString

                        sStringAux = sStringAux.Substring(sStringAux.IndexOf("=") + 1, sStringAux.Length - (sStringAux.IndexOf("=") + 1))

                        dValorInicio = objSTR.RetString(sStringAux, ";", 1)
                        dValorFim = objSTR.RetString(sStringAux, ";", 2)

                        If dAux >= dValorInicio Then
                            If dAux <= dValorFim Then
                                strComissao.dPER_DESCONTO = objSTR.RetString(sStringAux, ";", 3)
                                Exit For
                            End If
                        End If

                    Next
                End If
            End If

            If sEndereco.ToUpper = "S" Then
                ' In an address entry, the text before "=" must equal sCOD_ENDERECO exactly, and
                ' the text after it becomes the percent. An entry with no "=" makes Substring
                ' throw.
                For i As Integer = 0 To arrEndereco.Count - 1
                    sStringAux = arrEndereco.Item(i).ToString
                    sStringAux = sStringAux.Substring(0, sStringAux.IndexOf("="))

                    If sStringAux = strItem.sCOD_ENDERECO Then
                        sStringAux = arrEndereco.Item(i).ToString

                        sStringAux = sStringAux.Substring(sStringAux.IndexOf("=") + 1, sStringAux.Length - (sStringAux.IndexOf("=") + 1))
                        strComissao.dPER_ENDERECO = CType(sStringAux, Decimal)
                        Exit For
                    End If
                Next
            End If

            'cartao
            If sCartao.ToUpper = "S" Then
                If dtCartao.Rows.Count > 0 Then
                    ' Single quotes in the card code are doubled so the value stays one literal in
                    ' the DataTable.Select filter. The first matching row supplies NRO_DIAS, and
                    ' no match gives 0. An empty dtCartao leaves the days unchanged.
                    drAux = dtCartao.Select("COD_BANCO = '" & Replace(sCodCartao, "'", "''") & "'")

                    If Not drAux Is Nothing AndAlso drAux.Count > 0 Then
                        strComissao.iNRO_DIAS_CARTAO = drAux(0).Item("NRO_DIAS")
                    Else
                        strComissao.iNRO_DIAS_CARTAO = 0
                    End If
                End If
            End If

            If sResponsavel.ToUpper = "S" Then
                If dtResponsavel.Rows.Count > 0 Then
                    ' The match is on the customer in COD_LIENTE and the item's product line, and
                    ' the first row supplies both the percent and the responsible code.
                    drAux = dtResponsavel.Select("COD_LIENTE = '" & Replace(sCliente, "'", "''") & "' AND COD_LINHA_PRODUTO = '" & Replace(strItem.sCOD_LINHA_PRODUTO, "'", "''") & "'")

                    If Not drAux Is Nothing AndAlso drAux.Count > 0 Then
                        strComissao.dPER_RESPONSAVEL = drAux(0).Item("VL_PERC_COMISSAO")
                        strComissao.sCOD_RESPONSAVEL = drAux(0).Item("COD_RESPONSAVEL")
                    Else
                        ' With no match, the percent is reset to 0, but sCOD_RESPONSAVEL keeps
                        ' whatever it held before.
                        strComissao.dPER_RESPONSAVEL = 0
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown with only their message behind the "VerComissao" prefix.
            Throw New Exception("VerComissao " & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region


End Class
