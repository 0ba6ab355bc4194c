' Functions behind the sales screen: running a PBM authorization over the product grid, taking the
' next order or sale number, searching for a product or promotion, and collecting prescription
' data. Pbm and PreencheDadosReceita share the dtReceita table: PreencheDadosReceita adds one row
' per prescription, and Pbm passes the table to the PBM forms and may take back the one the items
' form returns. Pbm reads and writes the product grid by fixed column positions, so any change to
' the grid's column order must be matched here. Several members use shared values set elsewhere
' (_oAdo, sCodLoja, drEmpresa, iCasasQtd).
#Region "Imports"

Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao.SQL
Imports Auxiliares
Imports System.Math
Imports Auxiliares.Publicas
Imports Conexao
Imports AlmeVik
Imports AlmeVik.Produto
Imports AlmeVik.ProPublicas
Imports AlmeVik.Promocao
Imports AlmeVik.StringConexao
Imports TorneRia.PadraoFuncoes
Imports Atendimento.FuncoesClass
Imports Atendimento.PBM
Imports Atendimento.PBM.ClassPBM
Imports Integracao
Imports ImpressoraFiscal
Imports Auxiliares.SAT
Imports System.Net.NetworkInformation
Imports Identificacao
Imports ClassNFCe
Imports ClassNota
Imports GeraPaf
Imports TEF
Imports Integracao.Empresa
Imports Integracao.StringConexao
Imports System.Globalization.CultureInfo

#End Region

Partial Public Class FuncoesClass

#Region "Objetos Publicos"

#End Region

#Region "Programa de relacionamento"

    ''' <summary>
    ''' Loads the active PBM list, decides which PBM applies (the one already on the authorization,
    ''' the user's pick from FormPBM, or the only one listed), and applies it to the grid. Codes B,
    ''' M, D, U and O use ClassPBM's pre-sale calls; any other code uses FormPbmItens. Returns the
    ''' final authorization's bTrnOk, and False if the PBM list could not be read.
    ''' strConfirmacaoAutorizacao, dtReceita and dtPesquisa are ByRef and may be replaced.
    ''' </summary>
    Public Shared Function Pbm(wTela As IWin32Window, ByRef ProdutoDataGridView As System.Windows.Forms.DataGridView, ByRef dtReceita As DataTable, sTerminal As String, ByRef strConfirmacaoAutorizacao As PBM.ClassPBM.ConfirmacaoAutorizacao, bCheck As Boolean, ByRef dtPesquisa As DataTable, oComando As GenericCommand, DateOrc As Date, sNroVda As String, drVendedor As DataRow) As Boolean

        ' Keeps the caller's authorization so its seller fields can be put back after FormPBM's
        ' authorization replaces the whole value.
        Dim strConfirmacaoAutorizacaoTmp As PBM.ClassPBM.ConfirmacaoAutorizacao = Nothing
        Dim dtTemp As DataTable = Nothing
        Dim lRetorno As Boolean = False

        Try

            Dim oApoPbm As PBM.ClassPBM = Nothing

            dtTemp = New DataTable
            oApoPbm = New ClassPBM
            strConfirmacaoAutorizacaoTmp = strConfirmacaoAutorizacao
            oComando.CommandText = ComandoClass.SelectPbm(String.Empty, bCheck)

            If _oAdo.GenericReadSql(dtTemp, oComando, "TB_PBM") Then

                ' -9 means no PBM chosen yet, -1 means stop without applying anything, and 0 or
                ' more is a row index into dtTemp.
                Dim iPos As Integer = -9
                Dim dialogResult As DialogResult
                Dim FormPbmItens As PBM.FormPbmItens

                If bCheck = False Then
                    ' An authorization that already names a PBM fixes the choice: its row is
                    ' looked up, and no dialog is shown unless bCheck is True.
                    If Not String.IsNullOrEmpty(strConfirmacaoAutorizacao.sCodPbm) Then
                        iPos = oApoPbm.FindIndexInDT(dtTemp, "COD_PBM = " & objSTR.QuotedStr(strConfirmacaoAutorizacao.sCodPbm, True))
                        If iPos < 0 Then
                            MessageBox.Show(wTela, "Verifique se o PBM [ " & strConfirmacaoAutorizacao.sCodPbm & " ], está Cadastrado e Ativo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            iPos = -1
                        Else
                            ' Only codes B, M, D, U, O and F may be changed on an order or sale. F
                            ' passes here but is not among the five codes in the later Select
                            ' blocks, so it takes the FormPbmItens path.
                            If dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim <> "B" _
                               And dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim <> "M" _
                               And dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim <> "D" _
                               And dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim <> "U" _
                               And dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim <> "O" _
                               And dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim <> "F" _
                               Then
                                MessageBox.Show(wTela, "PBM [ " & dtTemp.Rows(iPos).Item("DSC_PBM") & " ], não Permite Alteração no Orçamento/Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                iPos = -1
                            End If
                        End If

                    End If
                End If

                If iPos <> -1 Then
                    ' The dialog opens when bCheck is True, or when no PBM is preset, more than
                    ' one is listed and the grid has products. Example: with a single PBM row and
                    ' no preset code, the dialog is skipped and row 0 is used.
                    If (bCheck) Or (bCheck = False And iPos = -9 And dtTemp.Rows.Count > 1 And ProdutoDataGridView.Rows.Count > 0) Then
                        Dim FormPBM As FormPBM
                        FormPBM = New FormPBM
                        With FormPBM
                            ._sCodTerminal = sTerminal
                            ._dtSel = dtTemp
                            ._dvgProduto = ProdutoDataGridView
                            ._dateOrc = DateOrc
                            ._sNroVda = sNroVda
                            ' _bF9 is set True before the dialog. If it is still True when the
                            ' dialog closes, the choice is dropped below.
                            ._bF9 = True
                            If dtReceita.Rows.Count > 0 Then
                                ._dtReceita = dtReceita
                            End If
                            dialogResult = .ShowDialog(wTela)
                        End With
                        ' A True _bF9 or an unconfirmed transaction drops the choice (-1). In the
                        ' _bF9 case bTrnOk is also forced False, so the result returned reads as a
                        ' failure.
                        If FormPBM._bF9 Or FormPBM._strConfirmacaoAutorizacao.bTrnOk = False Then
                            iPos = -1
                            If FormPBM._bF9 Then
                                FormPBM._strConfirmacaoAutorizacao.bTrnOk = False
                            End If
                        Else
                            ' The combo's index is used as a dtTemp row index. This holds only
                            ' while the combo lists the _dtSel rows in the same order.
                            iPos = FormPBM.PbmComboBox.SelectedIndex
                            Select Case dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim
                                Case "B", "M", "D", "U", "O"
                                    ' For the five pre-sale codes, the seller name and CPF come
                                    ' from the caller's authorization, not from the form.
                                    FormPBM._strConfirmacaoAutorizacao.sVendedor = strConfirmacaoAutorizacaoTmp.sVendedor
                                    FormPBM._strConfirmacaoAutorizacao.sCPFVendedorSistema = strConfirmacaoAutorizacaoTmp.sCPFVendedorSistema
                                Case Else
                            End Select
                        End If
                        strConfirmacaoAutorizacao = FormPBM._strConfirmacaoAutorizacao
                        ' Both the authorization and dtPesquisa are taken from the form whether or
                        ' not the transaction was confirmed.
                        dtPesquisa = FormPBM._dtOrc
                        FormPBM.Dispose()
                    Else
                        ' With no dialog, a row found from the preset code is kept; otherwise the
                        ' first PBM is used. If no PBM rows exist, iPos stays -9 and the next
                        ' block does nothing, because it needs iPos >= 0.
                        If iPos = -9 AndAlso dtTemp.Rows.Count > 0 Then
                            iPos = 0
                        End If
                    End If

                    ' With bCheck True, only the dialog runs; nothing is applied to the grid here.
                    If bCheck = False Then
                        If iPos >= 0 AndAlso ProdutoDataGridView.Rows.Count > 0 Then
                            Select Case dtTemp.Rows(iPos).Item("COD_PBM").ToString.Trim
                                Case "B", "M", "D", "U", "O"

                                    ' EncerrarPreAutorizacao runs only after a confirmed pre-sale.
                                    ' The PBM code and description are written onto the
                                    ' authorization only on success.
                                    oApoPbm.IniciarPreVenda(wTela, dtTemp.Rows(iPos).Item("COD_PBM"), strConfirmacaoAutorizacao, ProdutoDataGridView, dtReceita, DateOrc)

                                    If strConfirmacaoAutorizacao.bTrnOk = True Then
                                        oApoPbm.EncerrarPreAutorizacao(wTela, dtTemp.Rows(iPos).Item("COD_PBM"), strConfirmacaoAutorizacao, ProdutoDataGridView)
                                        strConfirmacaoAutorizacao.sCodPbm = dtTemp.Rows(iPos).Item("COD_PBM")
                                        strConfirmacaoAutorizacao.sDscPbm = dtTemp.Rows(iPos).Item("DSC_PBM")
                                    End If

                                Case Else

                                    ' Mode "A" on the items form. Its returned authorization
                                    ' replaces the caller's even when unconfirmed, so the function
                                    ' result follows this screen.
                                    FormPbmItens = New PBM.FormPbmItens
                                    With FormPbmItens
                                        ._sTipoPbm = (dtTemp.Rows(iPos).Item("COD_PBM"))
                                        ._dgvProdutos = ProdutoDataGridView
                                        ._dtReceita = dtReceita
                                        ._DateOrc = DateOrc
                                        ._sTipo = "A"
                                        dialogResult = .ShowDialog(wTela)
                                    End With

                                    strConfirmacaoAutorizacao = FormPbmItens._strAutorizacao

                                    If FormPbmItens._strAutorizacao.bTrnOk Then
                                        dtReceita = FormPbmItens._dtReceita
                                        strConfirmacaoAutorizacao.sCodPbm = dtTemp.Rows(iPos).Item("COD_PBM")
                                        strConfirmacaoAutorizacao.sDscPbm = dtTemp.Rows(iPos).Item("DSC_PBM")
                                        ' Merge step: every grid row with a positive quantity
                                        ' (cell 14) is matched to the items-form rows that have
                                        ' the same product code in cell 2.
                                        For c As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                                            If ProdutoDataGridView.Rows(c).Cells(14).Value _
                                                AndAlso ProdutoDataGridView.Rows(c).Cells(14).Value > 0 Then

                                                For Each drItem As DataGridViewRow In FormPbmItens.ProdutoDataGridView.Rows
                                                    If drItem.Cells(2).Value = ProdutoDataGridView.Rows(c).Cells(2).Value Then
                                                        ' Hands out the authorized quantity across grid rows
                                                        ' of the same product. Example: grid 5, item 3 gives
                                                        ' grid 3 and item 0. Grid 2, item 5 leaves grid at 2
                                                        ' and item at 3 for the next matching row. Equal
                                                        ' quantities, or an item already at 0, copy the
                                                        ' item's value into the grid row and set the item to
                                                        ' 0.
                                                        If ProdutoDataGridView.Rows(c).Cells(14).Value <> drItem.Cells(14).Value _
                                                            AndAlso drItem.Cells(14).Value > 0 Then

                                                            If ProdutoDataGridView.Rows(c).Cells(14).Value >= drItem.Cells(14).Value Then
                                                                ProdutoDataGridView.Rows(c).Cells(14).Value = drItem.Cells(14).Value
                                                                drItem.Cells(14).Value = 0
                                                            Else
                                                                drItem.Cells(14).Value = drItem.Cells(14).Value - ProdutoDataGridView.Rows(c).Cells(14).Value
                                                            End If
                                                        Else
                                                            ProdutoDataGridView.Rows(c).Cells(14).Value = drItem.Cells(14).Value
                                                            drItem.Cells(14).Value = 0
                                                        End If
                                                        ' The settled quantity is formatted to iCasasQtd
                                                        ' decimal places before the price columns below use
                                                        ' it.
                                                        ProdutoDataGridView.Rows(c).Cells(14).Value = objAUX.FormatDec(ProdutoDataGridView.Rows(c).Cells(14).Value, iCasasQtd, True)

                                                        ' Cells 20 and 22 copy the grid's own 19 and 21, so
                                                        ' the copies from the item row must be done first.
                                                        ProdutoDataGridView.Rows(c).Cells(24).Value = drItem.Cells(24).Value
                                                        ProdutoDataGridView.Rows(c).Cells(25).Value = drItem.Cells(25).Value
                                                        ProdutoDataGridView.Rows(c).Cells(26).Value = drItem.Cells(26).Value
                                                        ProdutoDataGridView.Rows(c).Cells(27).Value = drItem.Cells(27).Value
                                                        ProdutoDataGridView.Rows(c).Cells(28).Value = drItem.Cells(28).Value
                                                        ProdutoDataGridView.Rows(c).Cells(29).Value = drItem.Cells(29).Value
                                                        ProdutoDataGridView.Rows(c).Cells(21).Value = drItem.Cells(21).Value
                                                        ProdutoDataGridView.Rows(c).Cells(19).Value = drItem.Cells(19).Value
                                                        ProdutoDataGridView.Rows(c).Cells(20).Value = ProdutoDataGridView.Rows(c).Cells(19).Value
                                                        ProdutoDataGridView.Rows(c).Cells(22).Value = ProdutoDataGridView.Rows(c).Cells(21).Value
                                                        ' Runs after the copied columns are in place, so it
                                                        ' works on the row's updated values.
                                                        Call DisplayBlankIfZero(ProdutoDataGridView.Rows(c))

                                                        ProdutoDataGridView.Rows(c).Cells(91).Value = drItem.Cells(91).Value

                                                        ProdutoDataGridView.Rows(c).Cells(33).Value = drItem.Cells(33).Value
                                                        ProdutoDataGridView.Rows(c).Cells(32).Value = drItem.Cells(32).Value
                                                        ProdutoDataGridView.Rows(c).Cells(17).Value = drItem.Cells(17).Value
                                                        ' If the items form has no VALOR_UNITARIO_DSC_PRD
                                                        ' column, cells 15 and 30 are copied as they are.
                                                        ' Otherwise they are worked out again from the unit
                                                        ' values.
                                                        If Not FormPbmItens.ProdutoDataGridView.Columns.Contains("VALOR_UNITARIO_DSC_PRD") Then
                                                            ProdutoDataGridView.Rows(c).Cells(15).Value = drItem.Cells(15).Value
                                                            ProdutoDataGridView.Rows(c).Cells(30).Value = drItem.Cells(30).Value
                                                        ElseIf drItem.Cells("VALOR_UNITARIO_DSC_PRD").Value IsNot Nothing Then
                                                            ' Only a row the items screen recalculated (one the authoriser
                                                            ' accepted, or whose quantity was edited) holds its unit values;
                                                            ' any other row keeps the price it had here.
                                                            ' Must run after the quantity above is settled,
                                                            ' since the rounded values use the row's final
                                                            ' quantity.
                                                            ProdutoDataGridView.Rows(c).Cells(15).Value = Arredondar("V", drItem.Cells("VALOR_UNITARIO_DSC_PRD").Value, ProdutoDataGridView.Rows(c).Cells(14).Value)
                                                            ProdutoDataGridView.Rows(c).Cells(30).Value = Arredondar("V", drItem.Cells("VALOR_UNITARIO_DSC_TOTAL").Value, ProdutoDataGridView.Rows(c).Cells(14).Value)
                                                        End If
                                                        ' Setting the item's cell 33 to 0 after copying
                                                        ' means a later grid row with the same product does
                                                        ' not receive that value a second time.
                                                        drItem.Cells(33).Value = 0
                                                        ' A non-blank cell 17 marks the row with "*" in cell
                                                        ' 16.
                                                        If ProdutoDataGridView.Rows(c).Cells(17).Value.trim <> String.Empty Then
                                                            ProdutoDataGridView.Rows(c).Cells(16).Value = "*"
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                    ' Disposed only after every value has been read from the form
                                    ' and its grid.
                                    FormPbmItens.Dispose()
                            End Select
                        End If
                    End If
                End If

                ' If -1 was set before any form ran, the authorization is untouched, so this
                ' returns the caller's own flag.
                lRetorno = strConfirmacaoAutorizacao.bTrnOk
            Else
                MessageBox.Show(wTela, "Não Foi Possível Carregar PBM's!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Only the message is passed on, with a prefix. The original exception type and stack
            ' trace are lost.
            Throw New Exception("FuncoesClass/Pbm - " & vbNewLine & ex.Message)
        End Try

        Return lRetorno

    End Function

#End Region

#Region "Funcoes"

    ''' <summary>
    ''' Builds the next number for terminal sTerminal from TB_NUMERO_SEQ for the current store.
    ''' Returns an empty string if no row is found or if sTipo is neither "O" nor "V".
    ''' </summary>
    Public Shared Function PegaOrcamento(ByVal sTerminal As String, sTipo As String) As String

        ' Uses its own GenericSql and a new local connection, not the shared _oAdo.
        Dim _oAdo As New GenericSql
        Dim oComando As GenericCommand = Nothing
        Dim sOrc As String = String.Empty

        Try

            oComando = New GenericCommand
            If Not ConectarLocal(oComando) Then Throw New Exception("Erro ao Conectar na Base de Dados (Local)")

            Dim dtResult As DataTable
            dtResult = New DataTable

            oComando.CommandText = SelectNroSequencial(sTerminal, sCodLoja, sTipo)
            If _oAdo.GenericReadSql(dtResult, oComando, "TB_NUMERO_SEQ") Then
                If dtResult.Rows.Count > 0 Then
                    ' "O" pads the sequence to 7 digits. "V" pads it to 4 digits, puts the
                    ' terminal in front, then pads to 7. Example: terminal "12" and sequence 35
                    ' give "0035", then "120035", then "0120035".
                    Select Case sTipo
                        Case "O"
                            Dim sComanda As String = objSTR.PadL(dtResult.Rows(0).Item("NRO_SEQUENCIAL"), 7, "0")
                            sOrc = sComanda
                        Case "V"
                            Dim sSeq As String = objSTR.PadL(dtResult.Rows(0).Item("NRO_SEQUENCIAL"), 4, "0")
                            sOrc = objSTR.PadL(sTerminal & sSeq, 7, "0")
                    End Select
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro PegaOrcamento: " & vbNewLine & ex.Message)
        End Try

        Return sOrc

    End Function

    ''' <summary>
    ''' Looks up one product through PsqProduto and returns it in drProd. Returns False when nothing
    ''' is found. bEsc reports whether the search was cancelled, and strBarra receives any barcode
    ''' that was decoded.
    ''' </summary>
    Public Shared Function PesquisaProduto(ByVal sPesquisa As String, ByVal bDetalhe As Boolean, ByRef drProd As DataRow, ByRef drPromo As DataRow,
                                           ByVal bCaixa As Boolean, ByRef oComando As GenericCommand, Optional ByRef strBarra As Barra = Nothing,
                                           Optional ByRef bEsc As Boolean = Nothing, Optional ByVal bPromo As Boolean = Nothing, Optional bTecnico As Boolean = False,
                                           Optional sUFDest As String = "") As Boolean

        Dim bRet As Boolean = True
        Dim strPsqLiv As PadraoSelecao = Nothing
        Dim bClearProd As Boolean
        ' Passed to PsqProduto as bClearProd. It is True unless the company's FLG_ESTOQUE is "N".
        bClearProd = (drEmpresa("FLG_ESTOQUE").ToString <> "N")

        Dim frmShow As New FrmShowAlert
        Try

            bEsc = False

            drProd = Nothing
            frmShow.lblMSG.Text = "Consultando a Base. . ."
            ' The alert is shown and repainted before the query, so its text is visible while the
            ' search blocks the UI thread.
            frmShow.Show()

            frmShow.lblMSG.Refresh()
            frmShow.Refresh()

            ' For a non-detail search, a barcode that decodes to a product code is replaced by
            ' that code.
            If bDetalhe = False AndAlso sPesquisa <> String.Empty AndAlso VerificaBarra(sPesquisa, strBarra) Then
                If strBarra.sCodProd <> String.Empty Then sPesquisa = strBarra.sCodProd
            End If

            ' Promotion code and table flag are passed only when a promotion row is given.
            If Not drPromo Is Nothing Then
                strPsqLiv.sCodPromo = drPromo("COD_PROMOCAO").ToString
                strPsqLiv.sTipoPromo = drPromo("FLAG_TABELA").ToString
            End If

            PsqProduto(sPesquisa, "A", True, strPsqLiv, drProd, oComando, sCodLoja, bEsc, bCaixa, bClearProd, bDetalhe, False, bPromo, bTecnico, sUFDest, "P")

            ' No "not found" message for a blank search or when bEsc is True; the result is False
            ' in either case.
            If drProd Is Nothing Then
                If Trim(sPesquisa) <> String.Empty AndAlso bEsc = False Then
                    MessageBox.Show("Produto Não Localizado No Cadastro Ativo.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                bRet = False
            End If

        Catch expt As Exception
            Throw New Exception("PesquisaProduto - " & vbNewLine & expt.Message)
        Finally
            ' Runs in Finally, so the alert is closed on success and on error alike.
            Call Auxiliar.FechaShow(frmShow)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Returns a promotion row, or Nothing if the read fails or finds no rows. A blank code opens a
    ''' browse list so the user can pick one.
    ''' </summary>
    Public Shared Function PesquisaPromocao(ByVal sCodPromo As String, ByVal oComando As GenericCommand) As DataRow
        Dim dtPromo As New DataTable
        Dim FormbrowsePrd As New Almevik.FormbrowsePrd
        Try

            PesquisaPromocao = Nothing

            oComando.CommandText = ComandoClass.SelectPromocao(sCodLoja, sCodPromo)
            If _oAdo.GenericReadSql(dtPromo, oComando, "PROMOCAO") AndAlso dtPromo.Rows.Count > 0 Then
                If sCodPromo = String.Empty Then
                    PesquisaPromocao = FormbrowsePrd.BrowseTable(dtPromo, "Promoção", "M")
                    ' If nothing was picked from the list, the row whose code trims to "0" is
                    ' used. If there is no such row, the result stays Nothing.
                    If PesquisaPromocao Is Nothing Then
                        For promo As Integer = 0 To dtPromo.Rows.Count - 1
                            If Trim(dtPromo.Rows(promo)("COD_PROMOCAO").ToString) = "0" Then
                                Return dtPromo.Rows(promo)
                            Else
                                Continue For
                            End If
                        Next
                    End If
                Else
                    ' A given code returns the first row the query found.
                    Return dtPromo.Rows(0)
                End If
            End If

        Catch expt As Exception
            Throw New Exception("PesquisaPromocao - " & vbNewLine & expt.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies one item's prescription fields into dtReceita as a new row, unless a row with the
    ''' same IDE_RECEITA is already there.
    ''' </summary>
    Public Shared Sub PreencheDadosReceita(ByRef drItem As DataRow, ByRef dtReceita As DataTable)
        Try

            With drItem

                ' Duplicate check: a matching IDE_RECEITA means the prescription is already
                ' recorded, so nothing is added.
                If dtReceita.Rows.Count > 0 Then
                    For i As Integer = 0 To dtReceita.Rows.Count - 1
                        If .Item("IDE_RECEITA") = dtReceita.Rows(i).Item("IDE_RECEITA") Then
                            Return
                        End If
                    Next
                Else
                    ' An empty table gets its columns on the first add. Rows.Add below fills them
                    ' by position, so both lists must stay in the same order.
                    With dtReceita
                        .Columns.Add("NRO_CRM")
                        .Columns.Add("DTA_RECEITA")
                        .Columns.Add("COD_CID")
                        .Columns.Add("COD_TIPO_DOCUMENTO")
                        .Columns.Add("COD_ORGAO")
                        .Columns.Add("DSC_COMPRADOR")
                        .Columns.Add("NRO_DOCUMENTO")
                        .Columns.Add("COD_UF")
                        .Columns.Add("NRO_IDADE")
                        .Columns.Add("FLG_SEXO")
                        .Columns.Add("FLG_PROLONGADO")
                        .Columns.Add("DSC_PACIENTE")
                        .Columns.Add("DSC_NOTIFICACAO")
                        .Columns.Add("IDE_RECEITA")
                        .Columns.Add("COD_CLIENTE")
                        .Columns.Add("COD_DEPENDENTE")
                        .Columns.Add("NRO_CEP")
                        .Columns.Add("NOME_LOGRADOURO")
                        .Columns.Add("NRO_IMOVEL")
                        .Columns.Add("BAIRRO")
                        .Columns.Add("MUNICIPIO")
                        .Columns.Add("NRO_FONE")
                        .Columns.Add("DSC_OBSERVACAO")
                    End With
                End If

                ' DTA_RECEITA is converted by _oData.DToS, FLG_SEXO is passed as it is, and every
                ' other field is passed as a string.
                dtReceita.Rows.Add(.Item("NRO_CRM").ToString, _oData.DToS(.Item("DTA_RECEITA")), .Item("COD_CID").ToString, .Item("COD_TIPO_DOCUMENTO").ToString,
                                   .Item("COD_ORGAO").ToString, .Item("DSC_COMPRADOR").ToString, .Item("NRO_DOCUMENTO").ToString, .Item("COD_UF").ToString,
                                   .Item("NRO_IDADE").ToString, .Item("FLG_SEXO"), .Item("FLG_PROLONGADO").ToString, .Item("DSC_PACIENTE").ToString,
                                   .Item("DSC_NOTIFICACAO").ToString, .Item("IDE_RECEITA").ToString, .Item("COD_CLIENTE").ToString, .Item("COD_DEPENDENTE").ToString,
                                   .Item("NRO_CEP").ToString, .Item("NOME_LOGRADOURO").ToString, .Item("NRO_IMOVEL").ToString, .Item("BAIRRO").ToString,
                                   .Item("MUNICIPIO").ToString, .Item("NRO_FONE").ToString, .Item("DSC_OBSERVACAO").ToString)

            End With

        Catch ex As Exception
            Throw New Exception("PreencheDadosReceita - " & vbNewLine & ex.Message)
        End Try
    End Sub

#End Region

End Class
