' Builds a stock inventory register for one store from the product rows in _dgProduto and passes
' it to a report viewer. On load it reads three settings, and PreencheDadosProduto values each row
' whose ESTOQUE_MES is positive. It copies that row into _dtProdutos through AlimentaTable and
' adds its stock value to the tax-class totals kept in _strProd. After all rows are processed,
' DadosLoja reads the store record and PreencheTela shows the store details and totals; if no
' product was added, the form closes instead. F7 prints the inventory or opens the term form, and
' F9 closes.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas


Public Class FormRegInventario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These public fields are read by the form but never set in it, so they must hold the store
    ''' code, report type, inventory date and product grid before Load runs.
    ''' </summary>
    Public _sCodLoja As String
    Public _sTipoRel As String
    Public sDtaInv As String
    ''' <summary>
    ''' Each row must expose ESTOQUE_MES, VALOR_MES, PMU_MES, EMBALAGEM_MES, QTA_EMBALAGEM,
    ''' COD_TRIBUTACAO, PER_TRIBUTACAO and the descriptive columns copied by AlimentaTable.
    ''' </summary>
    Public _dgProduto As New DataGridView
    Dim _oAdo As New GenericSql
    Dim _oComando As New GenericCommand
    Dim _oMsg As New FrmShowAlert
    Dim _dtDados, _dtProdutos As New DataTable

    ''' <summary>
    ''' Serves as both a per-product scratch area and a running total. dVlrCmp, dVlrCst, dVlrEstCmp,
    ''' dVlrEstCst, dVlrPrd and dVlrEst are overwritten for each product, while dTotal,
    ''' dTributosIcms, dIsento, dSubs, dTributadoIcms and dVlrTransp accumulate across all products.
    ''' </summary>
    Dim _strProd As New RegisProduto
    Dim _bflgEstNeg As Boolean
    Dim _bSemIcms As Boolean
    Dim _bVlrVda As Boolean
    Dim _oData As New Auxiliares.Data
    Public Structure RegisProduto
        Dim dTotal As Decimal
        Dim dTributosIcms As Decimal
        Dim dIsento As Decimal
        Dim dVlrPrd As Decimal
        Dim dVlrCst As Decimal
        Dim dVlrCmp As Decimal
        Dim dVlrTransp As Decimal
        Dim dSubs As Decimal
        Dim dTributadoIcms As Decimal
        Dim dVlrEstCmp As Decimal
        Dim dVlrEstCst As Decimal
        Dim dVlrEst As Decimal
    End Structure
    ''' <summary>
    ''' _iQtdTotal counts the rows valued by PreencheDadosProduto, and _dValorTotal sums their
    ''' purchase-priced stock; Load resets both.
    ''' </summary>
    Dim _iQtdTotal As Integer
    Dim _dValorTotal As Decimal
    ''' <summary>
    ''' Passed unchanged to the report viewer by Inventario.
    ''' </summary>
    Public _bTecnica As Boolean

    ''' <summary>
    ''' OK prints the inventory and Yes opens the term form. A Cancel result closes this form, and
    ''' any other result leaves it open.
    ''' </summary>
    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click

        Dim drOK As DialogResult = Nothing
        Dim oMsg As New SMessages
        Try
            drOK = oMsg.SvMsgBox("Atenção", "Selecione o Tipo de Impressão:", MessageBoxIcon.Information, "OK;Yes;No;", "Inventário;Termo;Cancelar;", Me, DialogResult.OK, ContentAlignment.MiddleCenter)
            Select Case drOK
                Case DialogResult.OK
                    Inventario()

                Case DialogResult.Yes

                    Termo()
                Case DialogResult.Cancel

                    Sair()

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
    ''' <summary>
    ''' Adds one report row for grid row iCount, taking prices and stock values from the current
    ''' _strProd, so it must run after PreencheDadosProduto has set them for that row.
    ''' </summary>
    Private Sub AlimentaTable(iCount As Integer)

        Try
            ' Columns are created lazily while the table is still empty; Load replaces _dtProdutos
            ' with a new table, so the first product added builds them.
            If _dtProdutos.Rows.Count = 0 Then
                ConstroiTable()
            End If

            Dim dr As DataGridViewRow = _dgProduto.Rows(iCount)
            ' The eleven values are positional and must stay in the column order set by
            ' ConstroiTable; a null cell in any ToString column raises an error that the Catch
            ' reports.
            _dtProdutos.Rows.Add(dr.Cells("COD_PRODUTO").Value.ToString, dr.Cells("DSC_CLASSIFICACAO").Value.ToString,
                                 dr.Cells("DSC_PRODUTO").Value.ToString, dr.Cells("COD_SITUACAO").Value.ToString,
                                 dr.Cells("COD_UNIDADE").Value.ToString, objAUX.FormatDec(dr.Cells("ESTOQUE_MES").Value, iCasasQtd, True),
                                 objAUX.FormatDec(_strProd.dVlrCmp, iCasasVlr, True), objAUX.FormatDec(_strProd.dVlrCst, iCasasVlr, False),
                                 objAUX.FormatDec(_strProd.dVlrEstCmp, iCasasVlr, True), objAUX.FormatDec(_strProd.dVlrEstCst, iCasasVlr, True),
                                 dr.Cells("DSC_TECNICO").Value.ToString)
            dr = Nothing
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Columns are added without a type, so they hold strings, which is how AlimentaTable fills
    ''' them.
    ''' </summary>
    Private Sub ConstroiTable()

        Try
            With _dtProdutos.Columns
                .Add("COD_PRODUTO")
                .Add("DSC_CLASSIFICACAO")
                .Add("DSC_PRODUTO")
                .Add("COD_SITUACAO")
                .Add("COD_UNIDADE")
                .Add("QTA_ESTOQUE")
                .Add("VALOR_COMPRA")
                .Add("VALOR_PMU")
                .Add("VALOR_ESTOQUE_COMPRA")
                .Add("VALOR_ESTOQUE_CUSTO")
                .Add("DSC_TECNICO")
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConstroiTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' A failed read or an empty result closes the form, so PreencheTela only ever sees at least
    ''' one store row.
    ''' </summary>
    Private Sub DadosLoja()

        Try
            _dtDados = New DataTable
            _oComando.Parameters.AddWithValue("@CODLOJA", _sCodLoja)
            _oComando.CommandText = SQLCommandClass.DadosLoja
            If _oAdo.GenericReadSql(_dtDados, _oComando, "DadosLoja") AndAlso _dtDados.Rows.Count > 0 Then
                PreencheTela()
            Else
                MessageBox.Show(Me, "Não Foi Possível Dados da Loja " & _sCodLoja, "Erro Loja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DadosLoja", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    ''' <summary>
    ''' Sets every field of _strProd to zero, so the totals start clean before the product loop adds
    ''' to them.
    ''' </summary>
    Private Sub IniciaVariaveis()
        Try
            With _strProd
                .dVlrTransp = 0.00
                .dIsento = 0.00
                .dSubs = 0.00
                .dTributadoIcms = 0.00
                .dTotal = 0.00
                .dTributosIcms = 0.00
                .dVlrCmp = 0.00
                .dVlrEst = 0.00
                .dVlrEstCst = 0.00
                .dVlrEstCmp = 0.00
                .dVlrCst = 0.00
                .dVlrPrd = 0.00
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro IniciaVariaveis", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' The order matters: the connection and settings come first, the totals are reset before the
    ''' loop, and DadosLoja runs last so PreencheTela shows totals that already include the optional
    ''' ICMS adjustment.
    ''' </summary>
    Private Sub FormRegInventario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iCount As Integer
        Try
            _oComando.Connection = GenericCommand.GenericConnection
            LerIni()
            LimpaTela()
            IniciaVariaveis()
            _dtProdutos = New DataTable
            _iQtdTotal = 0
            _dValorTotal = 0.00
            If _dgProduto.Rows.Count > 0 Then

                For iCount = 0 To _dgProduto.Rows.Count - 1
                    ' The label changes every 50 rows. "Aguarde" gains a dot each time until it
                    ' reads "Aguarde.....", then switches to "Verificando Produto(s)", then goes
                    ' back to "Aguarde", so one full cycle spans seven updates (350 rows).
                    If iCount > 0 AndAlso iCount Mod 50 = 0 Then
                        If _oMsg.lblMSG.Text = "Aguarde....." Then
                            _oMsg.lblMSG.Text = "Verificando Produto(s)"
                        ElseIf _oMsg.lblMSG.Text.IndexOf("Aguarde") < 0 Then
                            _oMsg.lblMSG.Text = "Aguarde"
                        Else
                            With _oMsg.lblMSG
                                .Text &= "."
                            End With
                        End If
                    End If
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' Rows with zero or negative stock are skipped, so they add nothing to the
                    ' table or the totals.
                    If _dgProduto.Rows(iCount).Cells("ESTOQUE_MES").Value > 0 Then
                        PreencheDadosProduto(iCount)
                    End If


                Next
            End If
            If _dtProdutos.Rows.Count > 0 Then
                ' With the Registro Sem ICMS setting on, the accumulated ICMS amount is added on
                ' top of dTotal and dVlrTransp. For example, a total of 1000 with 180 of ICMS is
                ' shown and printed as 1180.
                If _bSemIcms Then
                    With _strProd
                        .dTotal += .dTributosIcms
                        .dVlrTransp += .dTributosIcms
                    End With
                End If

                DadosLoja()
            Else
                MessageBox.Show(Me, "Não Existe Produto Para Esse Inventário.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Closes the form through the same path as the F9 key when nothing is left to
                ' report.
                F9Button_Click(sender, New System.EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormRegInventario_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The wait window is closed whether the load succeeds or fails.
            FechaShow(_oMsg)
        End Try

    End Sub
    ''' <summary>
    ''' Nothing is printed when _dtProdutos is empty. Empty text boxes are sent as a single space,
    ''' and the totals are taken from _strProd as they stand after loading.
    ''' </summary>
    Private Sub Inventario()
        Dim oData As New Auxiliares.Data
        Dim objFRV As New FormReportViewer
        Try
            If _dtProdutos.Rows.Count > 0 Then
                With objFRV._strTermoProd
                    .sEmpresa = IIf(FantasiaTextBox.Text.Trim = String.Empty, " ", FantasiaTextBox.Text.Trim)
                    .sFlgRelatorio = _sTipoRel
                    .sCnpj = IIf(CnpjMaskedTextBox.Text.Trim = String.Empty, " ", CnpjMaskedTextBox.Text.Trim)
                    .sEndereco = drEmpresa("DSC_ENDERECO").ToString.Trim & "," & drEmpresa("NRO_IMOVEL").ToString.Trim
                    .sData = sDtaInv
                    ' The inventory date is converted, moved back one month, and then cut to the
                    ' seven characters starting at index 3 of that text.
                    .sData = _oData.SToC(sDtaInv)
                    .sData = _oData.DToC(_oData.CToD(.sData).AddMonths(-1))
                    .sData = .sData.Substring(3, 7)
                    .sIE = IIf(InscricaoTextBox.Text.Trim = String.Empty, " ", InscricaoTextBox.Text.Trim)
                    .sMunicipio = IIf(CidadeTextBox.Text.Trim = String.Empty, " ", CidadeTextBox.Text.Trim)
                    .sPeriodo = IIf(PeriodoTextBox.Text.Trim = String.Empty, " ", PeriodoTextBox.Text.Trim)
                    .sUF = IIf(UFTextBox.Text.Trim = String.Empty, " ", UFTextBox.Text.Trim)
                    .sCCM = IIf(CcmTextBox.Text.Trim = String.Empty, " ", CcmTextBox.Text.Trim)
                    .dIsento = objAUX.FormatDec(_strProd.dIsento, iCasasVlr, True)
                    .dTransportar = objAUX.FormatDec(_strProd.dVlrTransp, iCasasVlr, True)
                    .dSubs = objAUX.FormatDec(_strProd.dSubs, iCasasVlr, True)
                    .dTributadoIcms = objAUX.FormatDec(_strProd.dTributadoIcms, iCasasVlr, True)
                    .dTotal = objAUX.FormatDec(_strProd.dTotal, iCasasVlr, True)

                    .dTributosIcms = objAUX.FormatDec(_strProd.dTributosIcms, iCasasVlr, True)
                End With
                objFRV._dtProduto = _dtProdutos
                ' The "P" type and the product table tell the viewer which report to build from
                ' the same FormReportViewer.
                objFRV._sTipo = "P"
                objFRV._bTecnica = _bTecnica
                objFRV.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Inventario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Each flag starts as "N" and ends up on when the value left in sFlg after Configuracao is
    ''' anything other than N, in either case.
    ''' </summary>
    Private Sub LerIni()

        Dim sFlg As String
        Try
            sFlg = "N"
            Configuracao(Me, "ESTOQUE", "Registros com Estoque Negativo", sFlg, ConfiguracaoEnum.ConfigLocal)
            _bflgEstNeg = (sFlg.ToUpper <> "N")
            sFlg = "N"
            Configuracao(Me, "ESTOQUE", "Registro Sem ICMS", sFlg, ConfiguracaoEnum.ConfigLocal)
            _bSemIcms = (sFlg.ToUpper <> "N")
            sFlg = "N"
            Configuracao(Me, "ESTOQUE", "Registro com Valor Venda", sFlg, ConfiguracaoEnum.ConfigLocal)
            _bVlrVda = (sFlg.ToUpper <> "N")
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LerIni", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Blanks the store fields and total labels before loading, so a failed store lookup leaves
    ''' nothing from earlier data on screen.
    ''' </summary>
    Private Sub LimpaTela()

        Try
            FantasiaTextBox.Text = String.Empty
            InscricaoTextBox.Text = String.Empty
            CnpjMaskedTextBox.Text = String.Empty
            PeriodoTextBox.Text = String.Empty
            CidadeTextBox.Text = String.Empty
            UFTextBox.Text = String.Empty
            EnderecoTextBox.Text = String.Empty
            CcmTextBox.Text = String.Empty
            VlrTotalLabel.Text = String.Empty
            VlrTributadoLabel.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Values one product, adds its report row, then sorts its stock value into a tax class. For
    ''' example, with NCP, VALOR_MES 10 and ESTOQUE_MES 5, dVlrEstCmp is 50 and so is dVlrEst. If
    ''' COD_TRIBUTACAO is "T" with PER_TRIBUTACAO 18, dTributadoIcms gains 50 and dTributosIcms
    ''' gains 9.
    ''' </summary>
    Private Sub PreencheDadosProduto(iCount As Integer)

        Dim sCampo As String = String.Empty
        Dim sTributo As String
        Try

            _strProd.dVlrPrd = 0.00
            _strProd.dVlrEst = 0.00

            With _dgProduto.Rows(iCount)
                ' The sale-value setting makes the cost column read VALOR_MES, so cost and
                ' purchase price are then equal.
                If _bVlrVda Then
                    sCampo = "VALOR_MES"
                Else
                    sCampo = "PMU_MES"
                End If
                _strProd.dVlrCst = .Cells(sCampo).Value
                _strProd.dVlrCst = objAUX.FormatDec(_strProd.dVlrCst, iCasasVlr, True)
                ' A zero pack size is written back into the grid, taken from QTA_EMBALAGEM when
                ' that is positive and otherwise set to 1.
                If .Cells("EMBALAGEM_MES").Value = 0 Then
                    If .Cells("QTA_EMBALAGEM").Value > 0 Then
                        .Cells("EMBALAGEM_MES").Value = .Cells("QTA_EMBALAGEM").Value
                    Else
                        .Cells("EMBALAGEM_MES").Value = 1
                    End If

                End If
                _strProd.dVlrCmp = .Cells("VALOR_MES").Value
                _strProd.dVlrCst = .Cells(sCampo).Value
                With _strProd
                    ' NCP values stock at purchase price (VALOR_MES) and NCT at the cost in sCampo
                    ' (PMU_MES, or VALOR_MES with the sale-value setting). Any other type leaves
                    ' dVlrPrd and dVlrEst at zero, so the product still gets a table row but adds
                    ' nothing to the tax totals.
                    If _sTipoRel = "NCP" Then
                        .dVlrPrd = .dVlrCmp
                    ElseIf _sTipoRel = "NCT" Then
                        .dVlrPrd = .dVlrCst
                    End If
                End With

                ' Stock values are unit price times month-end quantity, computed for both purchase
                ' price and cost no matter which report type is selected.
                _strProd.dVlrEstCmp = _strProd.dVlrCmp * .Cells("ESTOQUE_MES").Value
                _strProd.dVlrEstCst = _strProd.dVlrCst * .Cells("ESTOQUE_MES").Value
                _iQtdTotal += 1
                _dValorTotal += _strProd.dVlrEstCmp
                AlimentaTable(iCount)

                With _strProd
                    If _sTipoRel = "NCP" Then
                        .dVlrEst = .dVlrEstCmp
                    ElseIf _sTipoRel = "NCT" Then
                        .dVlrEst = .dVlrEstCst
                    End If
                End With
                sTributo = .Cells("COD_TRIBUTACAO").Value.ToString
                Select Case sTributo
                    Case "T"
                        _strProd.dTributadoIcms += _strProd.dVlrEst
                        If .Cells("PER_TRIBUTACAO").Value > 0 Then
                            ' The tax is rounded to two places per product before being added, so
                            ' the total is a sum of rounded amounts.
                            _strProd.dTributosIcms += objAUX.FormatDec(_strProd.dVlrEst * (.Cells("PER_TRIBUTACAO").Value / 100), 2, True)
                        End If
                    Case "F"
                        _strProd.dSubs += _strProd.dVlrEst
                    Case "I"
                        _strProd.dIsento += _strProd.dVlrEst
                End Select
                _strProd.dTotal += _strProd.dVlrEst
                _strProd.dVlrTransp += _strProd.dVlrEst
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PreencheDadosProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
    ''' <summary>
    ''' Called only after the store row has been read; the period and CCM boxes are left empty, and
    ''' whatever they hold when F7 runs is printed.
    ''' </summary>
    Private Sub PreencheTela()

        Try
            FantasiaTextBox.Text = _dtDados.Rows(0)("DSC_FANTASIA").ToString.Trim
            InscricaoTextBox.Text = _dtDados.Rows(0)("DSC_INSCRICAO_ESTADUAL").ToString.Trim
            CnpjMaskedTextBox.Text = _dtDados.Rows(0)("NRO_CNPJ").ToString.Trim
            PeriodoTextBox.Text = String.Empty
            CidadeTextBox.Text = _dtDados.Rows(0)("DSC_MUNICIPIO").ToString.Trim
            UFTextBox.Text = _dtDados.Rows(0)("UF").ToString.Trim
            EnderecoTextBox.Text = _dtDados.Rows(0)("DSC_ENDERECO").ToString.Trim
            CcmTextBox.Text = String.Empty
            VlrTotalLabel.Text = objAUX.FormatDec(_strProd.dTotal, 2, True)
            VlrTributadoLabel.Text = objAUX.FormatDec(_strProd.dTributadoIcms, 2, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub Sair()

        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Opens the term form for the same store code without setting an owner window.
    ''' </summary>
    Private Sub Termo()
        Dim objTermo As New FormTermo
        Try
            objTermo._sCodloja = _sCodLoja
            objTermo.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Termo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Key values 118 and 120 are F7 and F9, so the keyboard runs the same handlers as the two
    ''' buttons.
    ''' </summary>
    Private Sub FormRegInventario_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case 118
                    F7Button_Click(sender, New System.EventArgs)
                Case 120
                    F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormRegInventario_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
