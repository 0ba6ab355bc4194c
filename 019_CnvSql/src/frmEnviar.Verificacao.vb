' Prepares sale data on the sending form before transfer: it attaches commission records to sale
' items, maps payment and register codes, builds status-update scripts for sales tied to a paid
' title, and fills budget-item structures from data rows. VerificaComissao reads its commission
' settings from an Apotheke.ini file and loads the card and responsible tables once. It then
' queries each item's commission group and hands each qualifying item to VerComissao along with
' those shared settings. VerificaStatus and VerificaPagto are pure code mappings, while
' VerificaComissao and VerificaVendaTitulo run ClassCommand queries through the form's
' _sqlAdapter. Failures are rethrown as a new Exception whose message puts a label before the
' original text, except that VerificaPagto returns 999 and VerificaVendaTitulo lets
' AbandonedMutexException through unchanged.
Imports System.IO
Imports Conexao.Util
Imports System.Data.SqlClient
Imports Auxiliares.Publicas
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Threading
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik


Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks every sale in strvda and, for each item whose seller and product line have a positive
    ''' commission percentage, appends a new TB_ITENS_COMISSAO entry to that sale's strComissao
    ''' array and completes it through VerComissao.
    ''' </summary>
    Private Sub VerificaComissao(ByRef strvda() As ClassEstrutura.Dados)

        Dim scli As String = String.Empty
        Dim scar As String = String.Empty
        Dim dtComitem As New DataTable
        Dim dtCartao As New DataTable
        Dim dtResp As New DataTable
        Dim sProcItem As String = String.Empty
        Dim sProcProm As String = String.Empty
        Dim sProcRes As String = String.Empty
        Dim sCmsProm As String = String.Empty
        Dim sPagto As String = String.Empty
        Dim sClas As String = String.Empty
        Dim sDiferente As String = String.Empty
        Dim sDesconto As String = String.Empty
        Dim sEndereco As String = String.Empty
        Dim sPath As String = String.Empty
        Dim arrListMg As New ArrayList
        Dim arrListDs As New ArrayList
        Dim arrListEn As New ArrayList

        Try

            ' The ini path comes from the path text box passed through objAUX.AjeitaPath. If that
            ' file does not exist, or the box is empty, Apotheke.ini in the current directory is
            ' used instead.
            If Me.CaminhoTextBox.Text <> String.Empty Then
                sPath = Me.CaminhoTextBox.Text.Trim
                objAUX.AjeitaPath(sPath, "\")
                sPath = sPath & "apotheke.ini"
                If File.Exists(sPath) = False Then
                    sPath = CurDir() & "\Apotheke.ini"
                End If
            Else
                sPath = CurDir() & "\Apotheke.ini"
            End If

            ' Each key in the Comissao section is read ("R") into its own string, and every one of
            ' them is passed unchanged to VerComissao for each item.
            objINI.VarInis("Comissao", "Produto x Quantidade", sProcItem, sPath, "R")
            objINI.VarInis("Comissao", "Taxa da Venda em Cartao", sProcProm, sPath, "R")
            objINI.VarInis("Comissao", "Data da Venda em Cartao", sCmsProm, sPath, "R")
            objINI.VarInis("Comissao", "Responsavel por Total", sProcRes, sPath, "R")
            objINI.VarInis("Comissao", "Comissao Sobre Promocao", sClas, sPath, "R")
            objINI.VarInis("Comissao", "Formas de Pagamento", sPagto, sPath, "R")
            objINI.VarInis("Comissao", "Margem de Produto", sDiferente, sPath, "R")
            objINI.VarInis("Comissao", "Diferenciada Pelo Desconto", sDesconto, sPath, "R")
            objINI.VarInis("Comissao", "Endereco de Produto", sEndereco, sPath, "R")

            ' The Margem, Desconto and Endereco sections are read as whole lists into ArrayLists
            ' that are also handed to VerComissao.
            objINI.oldLerSecao("Comissao - Margem", arrListMg, sPath, True)
            objINI.oldLerSecao("Comissao - Desconto", arrListDs, sPath, True)
            objINI.oldLerSecao("Comissao - Endereco", arrListEn, sPath, True)

            ' The card and responsible tables are read once, before the loops, so every
            ' VerComissao call reuses the same rows instead of querying again per item.
            oComando.CommandText = ClassCommand.SelectCartao(String.Empty, "E")
            _sqlAdapter.GenericReadSql(dtCartao, oComando, "CARTAO", Nothing, True)

            oComando.CommandText = ClassCommand.Responsavel(Almevik.ProPublicas.sCodLoja)
            _sqlAdapter.GenericReadSql(dtResp, oComando, "Responsavel", Nothing, True)

            ' A sale is skipped when it has no sale number or no items; iAux always holds the same
            ' value as i.
            For i As Integer = 0 To strvda.Count - 1
                Dim iAux As Integer = i
                If strvda(i).strVenda.sNRO_VENDA IsNot Nothing AndAlso
                        strvda(i).strItens IsNot Nothing AndAlso strvda(i).strItens.Count > 0 Then

                    For j As Integer = 0 To strvda(iAux).strItens.Count - 1

                        ' A fresh DataTable per item keeps rows from the previous item's
                        ' commission query from being read again.
                        dtComitem = New DataTable
                        oComando.CommandText = ClassCommand.GrupoComissao(strvda(iAux).strItens(j).sCOD_VENDEDOR,
                                                             strvda(iAux).strItens(j).sCOD_LINHA_PRODUTO,
                                                             drEmpresa.Item("COD_LOJA"))

                        ' The entry is created only when the read succeeds, returns at least one
                        ' row and the first row's VL_PERC_COMISSAO is above zero. Otherwise the
                        ' item gets no commission record.
                        If _sqlAdapter.GenericReadSql(dtComitem, oComando, "Responsavel", Nothing, True) = True Then
                            If dtComitem.Rows.Count > 0 AndAlso dtComitem.Rows(0).Item("VL_PERC_COMISSAO") > 0 Then
                                ' The array grows by one slot each time. A Nothing array becomes
                                ' length 1 (index 0), and an array of length 2 is resized to upper
                                ' bound 2, giving length 3, so Length - 1 is always the new slot.
                                If strvda(i).strComissao Is Nothing Then
                                    ReDim Preserve strvda(i).strComissao(0)
                                Else
                                    ReDim Preserve strvda(i).strComissao(strvda(i).strComissao.Length)
                                End If

                                strvda(iAux).strComissao(strvda(i).strComissao.Length - 1) = New ClassEstrutura.TB_ITENS_COMISSAO
                                ' Client and card are cleared for each item so values from an
                                ' earlier sale cannot leak into this one.
                                scli = String.Empty
                                scar = String.Empty
                                strvda(iAux).strComissao(strvda(i).strComissao.Length - 1).sCOD_PRODUTO = strvda(iAux).strItens(j).sCOD_PRODUTO
                                strvda(iAux).strComissao(strvda(i).strComissao.Length - 1).sCOD_LOJA = strvda(iAux).strItens(j).sCOD_LOJA
                                strvda(iAux).strComissao(strvda(i).strComissao.Length - 1).sDTA_MOVIMENTACAO = strvda(iAux).strItens(j).sDTA_MOVIMENTACAO
                                strvda(iAux).strComissao(strvda(i).strComissao.Length - 1).sFLG_MOVIMENTACAO = strvda(iAux).strItens(j).sFLG_MOVIMENTACAO
                                strvda(iAux).strComissao(strvda(i).strComissao.Length - 1).iIDE_SEQFIS = strvda(iAux).strItens(j).iIDE_SEQFIS
                                strvda(iAux).strComissao(strvda(i).strComissao.Length - 1).sNRO_MOVIMENTACAO = strvda(iAux).strItens(j).sNRO_MOVIMENTACAO
                                ' The client is the first non-empty sCOD_CLIENTE among the sale's
                                ' strDados entries, and stays empty if none has one.
                                If strvda(iAux).strDados IsNot Nothing AndAlso strvda(iAux).strDados.Count > 0 Then
                                    For k As Integer = 0 To strvda(iAux).strDados.Count - 1
                                        With strvda(iAux).strDados(k)
                                            If .sCOD_CLIENTE IsNot Nothing AndAlso .sCOD_CLIENTE <> String.Empty Then
                                                scli = .sCOD_CLIENTE
                                                Exit For
                                            End If
                                        End With
                                    Next
                                End If

                                ' The card is the first sCOD_CARTAO-style description in strTitulo
                                ' that is not Nothing. Unlike the client, an empty string is
                                ' accepted here.
                                If strvda(iAux).strTitulo IsNot Nothing AndAlso strvda(iAux).strTitulo.Count > 0 Then
                                    For k As Integer = 0 To strvda(iAux).strTitulo.Count - 1
                                        With strvda(iAux).strTitulo(k)
                                            If .sDSC_CARTAO IsNot Nothing Then
                                                scar = .sDSC_CARTAO
                                                Exit For
                                            End If
                                        End With
                                    Next
                                End If

                                ' The last strComissao slot, the one just created, is passed with
                                ' the item and all shared settings, so VerComissao fills the
                                ' remaining commission fields.
                                VerComissao(strvda(iAux).strComissao(strvda(iAux).strComissao.Count - 1),
                                            strvda(iAux).strItens(j),
                                            scli, scar, sProcItem, sProcProm, sCmsProm,
                                            sProcRes, sClas, sPagto, sDiferente, sDesconto, sEndereco,
                                            sPath, arrListMg, arrListDs, arrListEn, dtCartao, dtResp)

                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' Any failure stops processing of all remaining sales and items, and the message is
            ' prefixed with the method name.
            Throw New Exception("VerificaComissao" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a two-letter payment code to a number, for example "CC" gives 9 and "DN" gives 1.
    ''' </summary>
    Private Function VerificaPagto(sPagto As String) As Integer
        Try
            Select Case sPagto
                Case "NO"
                    Return 8
                Case "CC"
                    Return 9
                Case "CN"
                    Return 10
                Case "RE"
                    Return 11
                Case "CR"
                    Return 6
                Case "TK"
                    Return 5
                Case "CT"
                    Return 7
                Case "DN"
                    Return 1
                Case "CH"
                    Return 2
                Case "CA"
                    Return 3
                ' An unknown or empty code returns 0.
                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            ' 999 marks a failure, so it is distinct from 0, which means an unknown code.
            Return 999
        End Try
    End Function

    ''' <summary>
    ''' Returns a one-letter status. It is empty unless sStReg is "A", "C" when a "D" movement has
    ''' the history "Cancelamen", "D" for any other "D" movement, and otherwise "A" or "Q" depending
    ''' on the operation type.
    ''' </summary>
    Private Function VerificaStatus(sTpOpcx As String, _
                                    sStReg As String, _
                                    sTpMvcx As String, _
                                    sDsHist As String) As String
        Try

            VerificaStatus = String.Empty

            ' Only CC, CN and CR operations yield "A". Every other type yields "Q", for example
            ' ("TK","A","E", anything) returns "Q".
            If sTpOpcx = "CC" OrElse sTpOpcx = "CN" OrElse sTpOpcx = "CR" Then
                If sStReg = "A" AndAlso sTpMvcx <> "D" Then
                    VerificaStatus = "A"
                ElseIf sStReg = "A" AndAlso sTpMvcx = "D" Then
                    ' The history must equal "Cancelamen" exactly, so ("CC","A","D","Cancelamen")
                    ' returns "C", while any other text returns "D".
                    If sDsHist = "Cancelamen" Then
                        VerificaStatus = "C"
                    Else
                        VerificaStatus = "D"
                    End If
                End If
            Else
                If sStReg = "A" AndAlso sTpMvcx <> "D" Then
                    VerificaStatus = "Q"
                ElseIf sStReg = "A" AndAlso sTpMvcx = "D" Then
                    If sDsHist = "Cancelamen" Then
                        VerificaStatus = "C"
                    Else
                        VerificaStatus = "D"
                    End If
                End If
            End If

            ' Both branches treat "D" movements the same way and differ only in "A" versus "Q".
            Return VerificaStatus
        Catch ex As Exception
            Throw New Exception("Erro VerificaStatus" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns concatenated UpdateSTS script text for every sale linked to title sNroTit, or an
    ''' empty string when no sale is found. The caller's command object has its CommandText
    ''' overwritten twice.
    ''' </summary>
    Private Function VerificaVendaTitulo(oComando As GenericCommand, sNroTit As String, _
                                         sCodRel As String, sDtPagto As String, _
                                         sDtaTit As String) As String
        Dim dsVenda As New DataSet
        Dim dtCollate As New DataTable
        Dim sAux As String = String.Empty

        Try

            VerificaVendaTitulo = String.Empty
            ' The server collation is read first so it can be embedded in the sale-title script.
            oComando.CommandText = ClassCommand.Collate()

            If _sqlAdapter.GenericReadSql(dtCollate, oComando, "Collate", Nothing, False) AndAlso
                    dtCollate.Rows.Count > 0 Then
                sAux = dtCollate.Rows(0).Item("COLLATION_NAME").ToString
            Else
                ' When the collation query fails or returns no rows, this fixed collation is used
                ' instead.
                sAux = "SQL_Latin1_General_CP850_CI_AI"
            End If

            ' Title number, sCodRel, title date, the current store code and the collation together
            ' select the sales tied to the title.
            oComando.CommandText = ClassCommand.BuildSaleTitleScript(sNroTit, sCodRel, sDtaTit, ProPublicas.sCodLoja, sAux)
            If _sqlAdapter.GenericReadSql(dsVenda, oComando, "VdaTit", Nothing, False) AndAlso
                    dsVenda.Tables.Count > 0 Then
                ' Every row in every returned table adds one update. Each update carries that
                ' row's sale number, sale date-time converted by oData.DToST, and store, plus the
                ' title number and payment date sDtPagto.
                For i As Integer = 0 To dsVenda.Tables.Count - 1
                    For y As Integer = 0 To dsVenda.Tables(i).Rows.Count - 1
                        With dsVenda.Tables(i).Rows(y)
                            VerificaVendaTitulo += ClassCommand.UpdateSTS(.Item("NRO_VENDA").ToString, oData.DToST(.Item("DTA_HRA_VENDA"), False), .Item("COD_LOJA").ToString, sNroTit, sDtPagto)
                        End With
                    Next
                Next i
            End If
        Catch tex As AbandonedMutexException
            ' AbandonedMutexException is rethrown without the label wrapping that other exceptions
            ' receive.
            Throw tex
        Catch ex As Exception
            Throw New Exception("Erro VerificaVendaTitulo" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the caller's strItem with a new budget item built from one source row, using the
    ''' sale date, sale number and fiscal sequence passed in.
    ''' </summary>
    Private Sub AlimentaItemOrc(ByRef strItem As ClassEstrutura.TB_ITENS_ORCAMENTO, drItem As DataRow,
                                sDtVda As String,
                                sNroVda As String,
                                iIdeSeqfis As Integer)
        Try
            ' A new instance is assigned first, so fields the row leaves blank keep the new
            ' instance's starting values rather than any earlier contents.
            strItem = New ClassEstrutura.TB_ITENS_ORCAMENTO

            strItem.sCOD_ADMINISTRADOR = drItem.Item("CD_ADM").ToString.Trim
            strItem.sCOD_CPG = drItem.Item("CD_CPG").ToString.Trim
            strItem.sCOD_DOENCA = drItem.Item("ID_CID").ToString.Trim
            ' The store code comes from the current company row, not from drItem.
            strItem.sCOD_LOJA = drEmpresa.Item("COD_LOJA").ToString.Trim
            strItem.sCOD_PRODUTO = drItem.Item("CD_PRD").ToString.Trim
            strItem.sCOD_PROMOCAO = drItem.Item("CD_PRM").ToString.Trim
            strItem.sCOD_VENDEDOR = drItem.Item("CD_USER").ToString.Trim
            strItem.sDSC_COMPRADOR = drItem.Item("CD_USU").ToString.Trim
            strItem.sDSC_ENDERECO_COMPRADOR = drItem.Item("DS_END").ToString.Trim
            strItem.sDSC_PACIENTE = drItem.Item("DS_PAC").ToString.Trim
            strItem.sDSC_PRODUTO = drItem.Item("DS_PRD").ToString.Trim

            ' With a positive NR_DUR the duration date is the sale date plus that many days, so
            ' NR_DUR 30 gives the sale date moved 30 days forward. A blank or zero NR_DUR uses the
            ' sale date itself.
            If drItem.Item("NR_DUR").ToString.Trim <> String.Empty AndAlso
                    Convert.ToInt32(drItem.Item("NR_DUR")) > 0 Then

                strItem.sDTA_DURACAO = oData.DToS(CType(oData.SToD(sDtVda).AddDays(Convert.ToInt32(drItem.Item("NR_DUR"))), Date))
            Else
                strItem.sDTA_DURACAO = sDtVda
            End If

            strItem.sDTA_ORCAMENTO = sDtVda
            ' These three fields are assigned without conversion or trimming.
            strItem.sDTA_RECEITA = drItem.Item("DT_RCTA")
            strItem.sFLG_PROLONGADO = drItem.Item("ID_USP")
            strItem.sFLG_SEXO_PACIENTE = drItem.Item("ID_SEX")
            strItem.sNRO_COMPRADOR = drItem.Item("NR_DOC").ToString.Trim
            strItem.sNRO_ORCAMENTO = sNroVda
            strItem.sNRO_LOTE = drItem.Item("NR_LOTE").ToString.Trim
            strItem.sNRO_CRM = drItem.Item("CD_CRM").ToString.Trim
            strItem.sNRO_RECEITA = drItem.Item("CD_RCTA").ToString.Trim
            strItem.sSTS_ITEM_ORCAMENTO = drItem.Item("ST_REG").ToString.Trim
            ' The day count is set only when NR_DUR is not blank. A negative value is still stored
            ' here even though it did not shift the duration date.
            If drItem.Item("NR_DUR").ToString.Trim <> String.Empty Then
                strItem.iDIA_DURACAO = drItem.Item("NR_DUR").ToString.Trim
            End If
            strItem.iIDE_SEQFIS = iIdeSeqfis

            ' Discount percentages, quantities and values are copied only when their column is not
            ' blank. Otherwise they keep the new instance's values.
            If drItem.Item("VLR_DESC1").trim <> String.Empty Then
                strItem.dPER_DESC_1 = drItem.Item("VLR_DESC1")
            End If

            If drItem.Item("VLR_DESC2").trim <> String.Empty Then
                strItem.dPER_DESC_2 = drItem.Item("VLR_DESC2")
            End If

            If drItem.Item("VLR_DESC3").trim <> String.Empty Then
                strItem.dPER_DESC_3 = drItem.Item("VLR_DESC3")
            End If

            If drItem.Item("QT_ATEN").trim <> String.Empty Then
                strItem.dQTD_ATENDIDO = drItem.Item("QT_ATEN")
            End If

            If drItem.Item("QTD_VEND").trim <> String.Empty Then
                strItem.dQTD_PEDIDO = drItem.Item("QTD_VEND")
            End If


            If drItem.Item("VL_VDA").trim <> String.Empty Then
                strItem.dVLR_ITEM = drItem.Item("VL_VDA")
            End If


            ' Each discount value is a percentage of the unit value. For example, 10 percent of
            ' 25.00 gives 2.50, and a percentage of zero or less gives 0.
            If strItem.dPER_DESC_1 > 0 Then
                strItem.dVLR_DESC_1 = (strItem.dPER_DESC_1 * strItem.dVLR_ITEM) / 100
            Else
                strItem.dVLR_DESC_1 = 0
            End If

            If strItem.dPER_DESC_2 > 0 Then
                strItem.dVLR_DESC_2 = (strItem.dPER_DESC_2 * strItem.dVLR_ITEM) / 100
            Else
                strItem.dVLR_DESC_2 = 0
            End If

            If strItem.dPER_DESC_3 > 0 Then
                strItem.dVLR_DESC_3 = (strItem.dPER_DESC_3 * strItem.dVLR_ITEM) / 100
            Else
                strItem.dVLR_DESC_3 = 0
            End If

            ' A positive VL_LIQ from the row is taken as the net value as it is.
            If drItem.Item("VL_LIQ").trim <> String.Empty AndAlso
                Convert.ToDecimal(drItem.Item("VL_LIQ")) > 0 Then
                strItem.dVLR_LIQUIDO = drItem.Item("VL_LIQ")
            Else
                ' Otherwise net = quantity × unit value − (sum of the three discount values) ×
                ' quantity. For example, quantity 2, value 25.00 and a 2.50 discount give 50.00 −
                ' 5.00 = 45.00.
                strItem.dVLR_LIQUIDO = (strItem.dQTD_PEDIDO * strItem.dVLR_ITEM) - ((strItem.dVLR_DESC_1 + strItem.dVLR_DESC_2 + strItem.dVLR_DESC_3) * strItem.dQTD_PEDIDO)
            End If

            If drItem.Item("VL_REEMB").trim <> String.Empty Then
                strItem.dVLR_REEMBOLSO = drItem.Item("VL_REEMB")
            End If

            ' Manufacture and expiry dates are kept only when they are exactly 8 characters long
            ' and objAUX.TestData accepts their oData.SToC conversion. Any other value becomes
            ' empty.
            If drItem.Item("DT_FAB").ToString.Trim <> String.Empty AndAlso
                    drItem.Item("DT_FAB").ToString.Trim.Length = 8 AndAlso
                    objAUX.TestData(oData.SToC(drItem.Item("DT_FAB").ToString.Trim)) Then
                strItem.sDTA_FABRICACAO = drItem.Item("DT_FAB").ToString.Trim
            Else
                strItem.sDTA_FABRICACAO = String.Empty
            End If

            If drItem.Item("DT_VENC").ToString.Trim <> String.Empty AndAlso
                    drItem.Item("DT_VENC").ToString.Trim.Length = 8 AndAlso
                    objAUX.TestData(oData.SToC(drItem.Item("DT_VENC").ToString.Trim)) Then
                strItem.sDTA_VENCIMENTO = drItem.Item("DT_VENC").ToString.Trim
            Else
                strItem.sDTA_VENCIMENTO = String.Empty
            End If
        Catch ex As Exception
            ' Any conversion or column failure aborts the whole item, and the message is prefixed
            ' with "Erro AlimentaOrc".
            Throw New Exception("Erro AlimentaOrc" & vbNewLine & ex.Message)
        End Try
    End Sub
End Class
