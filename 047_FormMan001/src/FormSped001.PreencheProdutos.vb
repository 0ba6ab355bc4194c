' Loads the products of a fiscal note into the item grid, and copies one grid row back into the
' _strProd structure. PreencheProdutoNota reads every row of _dtNotaProd. It turns each tax code
' into its label and adds one grid row per data row. It then runs AtuValor and CalcLiquido and
' updates the item count. PreencheStruct works the other way: it reads a grid row by column name,
' turns the tax label back into a code, and derives the stock quantities, so the grid must be
' filled before it is called. Both methods show any exception in a message box instead of passing
' it on.
Imports System.Data.SqlClient
Imports Conexao.Conexao
Imports Auxiliares
Imports Almevik
Imports System.Math

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs at least one row in _dtNotaProd, because Rows(0) is read first. With an empty table
    ''' that read throws, the Catch shows the message, and no grid rows are added.
    ''' </summary>
    Private Sub PreencheProdutoNota()

        Dim sTipTri As String = String.Empty

        Try
            ' Stays True while rows are added and the follow-up calculations run. It is cleared
            ' at the end of the Try, and also in the Catch when an exception occurs.
            _bPrimeiro = True
            ' The CFOP box takes the value from the first row only. Each grid row still keeps its
            ' own NRO_CFOP in the CFOP column.
            CfopTextBox.Text = _dtNotaProd.Rows(0)("NRO_CFOP").ToString

            ' Only "E" selects entry. Any other value, including an empty one, selects the exit
            ' option.
            If _dtNotaProd.Rows(0)("FLG_OPERACAO").ToString = "E" Then
                EntradaRadioButton.Checked = True
            Else
                SaidaContaRadioButton.Checked = True
            End If
            AtivaRadion(False)

            For iCont As Int32 = 0 To _dtNotaProd.Rows.Count - 1

                With _dtNotaProd.Rows(iCont)
                    ' ToUpper makes the match case-insensitive, so "t" becomes "TRIBUTADO". An
                    ' unknown or empty code leaves the TRIBUTADO column blank.
                    sTipTri = .Item("COD_TRIBUTACAO").ToString.ToUpper

                    Select Case sTipTri
                        Case "F"
                            sTipTri = "SUBSTITUIÇÃO - FONTE"
                        Case "I"
                            sTipTri = "ISENTO"
                        Case "N"
                            sTipTri = "NÃO TRIBUTADO"
                        Case "S"
                            sTipTri = "ISS"
                        Case "T"
                            sTipTri = "TRIBUTADO"
                        Case Else
                            sTipTri = ""
                    End Select

                    ' Both branches add the same columns in the same order. They differ in three
                    ' ways: PER_REDUCAO is rounded to 4 decimals here and to 2 below, the last
                    ' cell is COD_ALTERNATIVO here and empty below, and the ALTERNATIVO column is
                    ' hidden only below.
                    If _sTipoOper = "R" Then

                        ' The arguments must follow the grid's column order. VLR_ITEM fills three
                        ' separate columns and VLR_LIQUIDO fills two. PER_INTER_ESTADUAL and
                        ' PER_ESTADUAL are passed as Decimal, while the other amounts are passed
                        ' as the values returned by FormatDec.
                        ProdutoNotaDataGridView.Rows.Add(.Item("COD_PRODUTO"), .Item("DSC_PRODUTO").ToString,
                                                         objAUX.FormatDec(.Item("QTD_PEDIDO"), ProPublicas.iCasasQtd, True),
                                                         objAUX.FormatDec(.Item("VLR_DESC_TOTAL"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_ITEM"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_LIQUIDO"), ProPublicas.iCasasVlr, True),
                                                         .Item("IDE_SEQFIS"), sTipTri,
                                                         objAUX.FormatDec(.Item("PER_TRIBUTACAO"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_ICMS"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_SUBSTITUICAO"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("QTD_EMBALAGEM"), ProPublicas.iCasasQtd, True),
                                                         .Item("COD_UNIDADE").ToString, .Item("COD_SITUACAO").ToString, .Item("NRO_CFOP").ToString, objAUX.FormatDec(.Item("VLR_ITEM"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_IPI"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_LIQUIDO"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec((.Item("QTA_ESTOQUE").ToString), ProPublicas.iCasasQtd, True),
                                                         objAUX.FormatDec(.Item("VLR_PMU"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_ITEM"), ProPublicas.iCasasVlr, True),
                                                         Convert.ToDecimal(objAUX.FormatDec(.Item("PER_INTER_ESTADUAL"), ProPublicas.iCasasVlr, True)),
                                                         Convert.ToDecimal(objAUX.FormatDec(.Item("PER_ESTADUAL"), ProPublicas.iCasasVlr, True)),
                                                         .Item("FLAG_CONTROLE").ToString,
                                                         objAUX.FormatDec(.Item("VLR_COMPRA"), ProPublicas.iCasasVlr, True),
                                                         .Item("IDE_NOTA").ToString,
                                                         .Item("COD_CLASSIFICACAO").ToString,
                                                         objAUX.FormatDec(.Item("PER_REDUCAO"), 4, True),
                                                         .Item("COD_ALTERNATIVO").ToString)
                    Else

                        ProdutoNotaDataGridView.Rows.Add(.Item("COD_PRODUTO"), .Item("DSC_PRODUTO").ToString,
                                                         objAUX.FormatDec(.Item("QTD_PEDIDO"), ProPublicas.iCasasQtd, True),
                                                         objAUX.FormatDec(.Item("VLR_DESC_TOTAL"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_ITEM"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_LIQUIDO"), ProPublicas.iCasasVlr, True),
                                                         .Item("IDE_SEQFIS"), sTipTri,
                                                         objAUX.FormatDec(.Item("PER_TRIBUTACAO"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_ICMS"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_SUBSTITUICAO"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("QTD_EMBALAGEM"), ProPublicas.iCasasQtd, True),
                                                         .Item("COD_UNIDADE").ToString, .Item("COD_SITUACAO").ToString, .Item("NRO_CFOP").ToString,
                                                         objAUX.FormatDec(.Item("VLR_ITEM"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_IPI"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_LIQUIDO"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec((.Item("QTA_ESTOQUE").ToString), ProPublicas.iCasasQtd, True),
                                                         objAUX.FormatDec(.Item("VLR_PMU"), ProPublicas.iCasasVlr, True),
                                                         objAUX.FormatDec(.Item("VLR_ITEM"), ProPublicas.iCasasVlr, True),
                                                         Convert.ToDecimal(objAUX.FormatDec(.Item("PER_INTER_ESTADUAL"), ProPublicas.iCasasVlr, True)),
                                                         Convert.ToDecimal(objAUX.FormatDec(.Item("PER_ESTADUAL"), ProPublicas.iCasasVlr, True)),
                                                         .Item("FLAG_CONTROLE").ToString,
                                                         objAUX.FormatDec(.Item("VLR_COMPRA"), ProPublicas.iCasasVlr, True),
                                                         .Item("IDE_NOTA").ToString,
                                                         .Item("COD_CLASSIFICACAO").ToString,
                                                         objAUX.FormatDec(.Item("PER_REDUCAO"), 2, True),
                                                         String.Empty)

                        ' Runs once for every row in this branch. After the first call, hiding the
                        ' column again changes nothing.
                        ProdutoNotaDataGridView.Columns.Item("ALTERNATIVO").Visible = False

                    End If
                End With

            Next iCont

            ' Totals are recalculated only after the loop, so they include every added item.
            AtuValor()
            ' Nothing here clears the grid first, so the count is whatever the grid holds after
            ' the additions.
            ItensLabel.Text = CStr(ProdutoNotaDataGridView.Rows.Count)

            DscProdutoTextBox.Select()
            DscProdutoTextBox.SelectAll()

            CalcLiquido()

            ' Habilita is called only when the insert button is already enabled.
            If F4InserirButton.Enabled Then Habilita(True, True)

            _bPrimeiro = False


        Catch ex As Exception
            ' Clearing the flag here means a failure part-way through the fill does not leave it
            ' set.
            _bPrimeiro = False
            MessageBox.Show(Me, ex.Message, "Erro PreencheProdutoNota", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the grid row at index iCount into _strProd. sMov becomes sFlgOpe; it is an empty
    ''' string when the caller omits it.
    ''' </summary>
    Private Sub PreencheStruct(iCount As Integer, Optional sMov As String = "")
        Dim sTipTri As String = String.Empty

        Try
            With ProdutoNotaDataGridView.Rows(iCount)
                ' The value is trimmed through a late-bound call on the cell value. An empty cell
                ' throws here, and the Catch reports it.
                _strProd.sCodProd = .Cells.Item("CODIGO").Value.trim
                ' CDec throws on an empty or non-numeric cell. The copy then stops at that field,
                ' and the fields already written keep their new values.
                _strProd.dPerDesc = Val(CDec(.Cells.Item("DESCONTO").Value))
                _strProd.dPertri = Val(CDec(.Cells.Item("TRIBUTACAO").Value))
                _strProd.sNroCfop = .Cells.Item("CFOP").Value.ToString.Trim
                _strProd.dQtdMov = .Cells.Item("RECEBIDO").Value
                _strProd.dVlrItem = Val(CDec(.Cells.Item("UNITARIO").Value))
                ' The grid shows the tax label, so ProPublicas.GetCodTab is asked to turn the
                ' TRIBUTADO text back into a code under "TRIBUTACAO". The code is then
                ' upper-cased.
                sTipTri = ProPublicas.GetCodTab(CStr(.Cells.Item("TRIBUTADO").Value), "TRIBUTACAO", "", Nothing)
                sTipTri = sTipTri.ToUpper
                If sTipTri = "F" OrElse sTipTri = "I" Then
                    _strProd.dVlrBase = 0
                Else
                    _strProd.dVlrBase = .Cells.Item("LIQUIDO").Value
                End If
                _strProd.dVlrSubs = Val(CDec(.Cells.Item("SUBSTITUICAO").Value))
                _strProd.dVlrIpi = Val(CDec(.Cells.Item("IPI").Value))
                _strProd.sCodTrib = sTipTri
                _strProd.dPertri = Val(CDec(.Cells.Item("TRIBUTACAO").Value))
                _strProd.sDscProd = Trim(.Cells.Item("DESCRICAO").Value)
                _strProd.sCodSit = Trim(.Cells.Item("SITUACAO").Value)
                _strProd.dVlrLiq = Val(CDec(.Cells.Item("LIQUIDO").Value))
                _strProd.dVlrIcms = Val(CDec(.Cells.Item("ICMS").Value))
                _strProd.dVlrMVA = 0

                ' The ORDEM column holds IDE_SEQFIS, as it was added by PreencheProdutoNota.
                _strProd.iSeq = CInt(.Cells.Item("ORDEM").Value)
                ' RECEBIDO is multiplied by EMBALAGEM and the result added to ESTOQUE. For
                ' example, ESTOQUE 10, RECEBIDO 2 and EMBALAGEM 12 give dEntrada 24, dQtdEst 34
                ' and dEstAnt 10.
                _strProd.dQtdEst = Val(CDec(.Cells.Item("ESTOQUE").Value + (.Cells.Item("RECEBIDO").Value * .Cells.Item("EMBALAGEM").Value)))
                _strProd.dQtdEmb = Val(CDec(.Cells.Item("EMBALAGEM").Value))
                _strProd.dEstAnt = Val(CDec(.Cells.Item("ESTOQUE").Value))
                _strProd.dEntrada = Val(CDec(.Cells.Item("RECEBIDO").Value * .Cells.Item("EMBALAGEM").Value))
                _strProd.sFlgOpe = sMov
                ' The company's DTA_FATURAMENTO is joined, with a space between them, to
                ' _oData.DToHS(Now).
                _strProd.sDtMov = drEmpresa.Item("DTA_FATURAMENTO") & " " & _oData.DToHS(Now)
                ' The cell at column index 13 overwrites the trimmed SITUACAO value set above, so
                ' sCodSit ends with this untrimmed value.
                _strProd.sCodSit = .Cells.Item(13).Value
            End With
        Catch ex As Exception
            ' After an error, _strProd can hold a mix of this row's values and the values left
            ' from an earlier call.
            MessageBox.Show(Me, ex.Message, "Erro PreencheStruct", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
