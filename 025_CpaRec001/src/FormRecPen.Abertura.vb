' Holds the part of FormRecPen that matches the current product in _drProduto against the rows of
' ProdutosDataGridView, plus the form's startup events. Encontrou either picks a row for an XML
' item by unit price, CFOP and lot, or adds or clears the quantity typed in RecebidoTextBox,
' recomputing taxes and refreshing the row. While doing so it keeps the shared totals _dItens,
' _dQtde and _dDigitado in step with the grid. Load reads configuration into the form's fields,
' resolves the store and checks taxation; Shown then runs the restore check and starts DadosTimer.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when a grid row for _drProduto was found and handled, with iPosicao set to that
    ''' row (-1 when none matched) and dqtd updated to the row's new quantity. When the user asks
    ''' for another row with a different CFOP, _bCfop is set and the loop exits with bLinha False,
    ''' so the caller can tell that case apart from a normal match.
    ''' </summary>
    Private Function Encontrou(ByRef dqtd As Decimal, ByRef iPosicao As Integer, ByVal bXml As Boolean, ByVal sCfop As String, ByVal bIgual As Boolean, ByVal dVlrUnit As Decimal, ByRef sLote As String) As Boolean
        Dim bLinha As Boolean
        Dim sMsg As String = String.Empty
        Dim dTotQtd As Decimal = Nothing
        Dim dIcms As Decimal = Nothing
        Dim dLiquido As Decimal = Nothing
        ' Never shown on screen; it exists only so FormatVal.Valor can round the summed quantity
        ' to iCasasQtd decimals.
        Dim txtControle As New TextBox()
        ' Gathers every grid row with the same product code, from the first match onward, so the
        ' user can choose among duplicates that differ by CFOP or lot.
        Dim dtRepetidos As New DataTable
        Dim drBrowser As DataRow = Nothing

        Try
            ' Outputs are reset first, so an empty grid or no matching code returns False with
            ' iPosicao -1.
            iPosicao = -1
            _bCfop = False
            bLinha = False

            If ProdutosDataGridView.RowCount > 0 Then
                For i As Integer = 0 To ProdutosDataGridView.RowCount - 1

                    If Trim(_drProduto("cod_produto")) = Trim(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value) Then
                        iPosicao = i
                        ' XML path: no quantity is added here; a row is only chosen and
                        ' Calcula_Digitado is run on it before jumping to Saida.
                        If bXml Then
                            ' A row whose unit price differs is skipped so later rows with the
                            ' same code can be tried; iPosicao still holds the last code match.
                            If dVlrUnit <> ProdutosDataGridView.Rows(i).Cells("UNITARIO").Value Then
                                Continue For
                            End If

                            ' An already received row with the same CFOP ends the search. It
                            ' counts as found only when sLote is empty or equals LOTE; for
                            ' example, sLote "A" against LOTE "B" still exits, but returns False.
                            If ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value > 0 AndAlso sCfop = Trim(ProdutosDataGridView.Rows(i).Cells("CFOP").Value) Then
                                If sLote <> String.Empty Then
                                    If sLote = ProdutosDataGridView.Rows(i).Cells("LOTE").Value Then
                                        bLinha = True
                                    End If
                                Else
                                    bLinha = True
                                End If
                                _bMudou = True
                                ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(i).Cells(3)
                                Call Calcula_Digitado()
                                GoTo Saida
                            ElseIf ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value = 0 Then
                                bLinha = True
                                _bMudou = True
                                ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(i).Cells(3)
                                Call Calcula_Digitado()
                                GoTo Saida
                            End If

                            Continue For
                        Else
                            ' Manual path: the typed text is turned into a number by dropping dots
                            ' and turning the comma into a point, so "1.234,5" becomes 1234.5. The
                            ' CFOP question is asked only if that number is positive, the row
                            ' already has a quantity and bIgual is False.
                            If Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 AndAlso ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value > 0 AndAlso Not bIgual Then
                                sMsg = Space(15) & "Produto já Cadastrado." & vbNewLine & "Adicionar Outro Registro Com CFOP Diferente ?"

                                If Windows.Forms.MessageBox.Show(sMsg, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                    _frmCfop = New FormCfop001
                                    _frmCfop.ShowDialog(Me)
                                    ' An empty CFOP from the dialog leaves _bCfop False, so the
                                    ' typed quantity is added to the existing row instead.
                                    If Trim(_frmCfop.CfopTextBox.Text) = String.Empty Then

                                    Else
                                        ' _bCfop becomes True when VerificaCfopB returns False for
                                        ' this code and the chosen CFOP.
                                        _bCfop = Not VerificaCfopB(Trim(_drProduto("cod_produto")), Trim(_frmCfop.CfopTextBox.Text))
                                    End If
                                End If
                            End If
                        End If

                        ' Leaves the search without touching the grid; the function then returns
                        ' False.
                        If _bCfop Then
                            Exit For
                        End If

                        ' dtRepetidos is local, so its columns are created only on the first
                        ' match.
                        If dtRepetidos.Columns.Count = 0 Then
                            With dtRepetidos.Columns
                                .Add("DSC_PRODUTO")
                                .Add("CFOP")
                                .Add("CODIGO")
                                .Add("LOTE")
                                .Add("POSICAO")
                            End With
                        End If

                        ' POSICAO keeps the grid index so a row picked in the browse can be mapped
                        ' back to the grid.
                        dtRepetidos.Rows.Add(ProdutosDataGridView.Rows(i).Cells("DESCRICAO").Value, ProdutosDataGridView.Rows(i).Cells("CFOP").Value, ProdutosDataGridView.Rows(i).Cells("CODIGO").Value, ProdutosDataGridView.Rows(i).Cells("LOTE").Value, i)
                        For x As Integer = i + 1 To ProdutosDataGridView.RowCount - 1
                            If Trim(_drProduto("cod_produto")) = Trim(ProdutosDataGridView.Rows(x).Cells("CODIGO").Value) Then
                                dtRepetidos.Rows.Add(ProdutosDataGridView.Rows(x).Cells("DESCRICAO").Value, ProdutosDataGridView.Rows(x).Cells("CFOP").Value, ProdutosDataGridView.Rows(x).Cells("CODIGO").Value, ProdutosDataGridView.Rows(x).Cells("LOTE").Value, x)
                            End If
                        Next

                        ' Positive quantity: the typed amount is added to the chosen row.
                        If Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then

                            ' With duplicates, the user picks one row in FormbrowsePrd. The scan
                            ' only confirms that a grid row with that code, CFOP and lot exists
                            ' and then takes the picked row's POSICAO. If the browse returns
                            ' Nothing, i stays on the first match.
                            If dtRepetidos.Rows.Count > 1 Then
                                _oBrowser = New FormbrowsePrd
                                drBrowser = _oBrowser.BrowseTable(dtRepetidos, "Produto", "X1", False, False, False)
                                If drBrowser IsNot Nothing Then
                                    For x As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                                        If Trim(drBrowser("CODIGO")) = Trim(ProdutosDataGridView.Rows(x).Cells("CODIGO").Value) AndAlso _
                                           Trim(drBrowser("CFOP")) = Trim(ProdutosDataGridView.Rows(x).Cells("CFOP").Value) AndAlso _
                                           Trim(drBrowser("LOTE")) = Trim(ProdutosDataGridView.Rows(x).Cells("LOTE").Value) Then
                                            i = CInt(drBrowser("POSICAO"))
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            iPosicao = i

                            ' A row going from zero to a positive quantity raises _dQtde, the
                            ' count of received lines.
                            If ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value = 0 Then
                                _dQtde += 1
                            End If

                            ' The new quantity is the typed dqtd plus what the row already had;
                            ' for example, 2 + 3 = 5. It is rounded through txtControle and
                            ' written to both dqtd and the cell, while _dItens grows only by the
                            ' typed amount.
                            dTotQtd = dqtd + ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value
                            _dItens += (Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")))
                            txtControle.Text = dTotQtd
                            Call FormatVal.Valor(Nothing, txtControle, True, Almevik.ProPublicas.iCasasQtd)
                            dqtd = Convert.ToDecimal(txtControle.Text)
                            ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value = (Convert.ToDecimal(txtControle.Text))
                            _bMudou = True
                            ' _bMudou is set and column 3 is made current before Calcula_Digitado
                            ' runs, and LIQUIDO is read only after that call.
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(i).Cells(3)
                            Call Calcula_Digitado()
                            dLiquido = CDec(ProdutosDataGridView.Rows(i).Cells("LIQUIDO").Value)

                        ElseIf Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) = 0 Then

                            If dtRepetidos.Rows.Count > 1 Then
                                _oBrowser = New FormbrowsePrd
                                drBrowser = _oBrowser.BrowseTable(dtRepetidos, "Produto", "X", False, False, False)
                                If drBrowser IsNot Nothing Then
                                    For x As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                                        If Trim(drBrowser("CODIGO")) = Trim(ProdutosDataGridView.Rows(x).Cells("CODIGO").Value) AndAlso _
                                           Trim(drBrowser("CFOP")) = Trim(ProdutosDataGridView.Rows(x).Cells("CFOP").Value) Then
                                            i = x
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                            ' The row's old LIQUIDO is kept in dIcms so it can be subtracted from
                            ' _dDigitado after the cells are zeroed. The row's quantity also
                            ' leaves _dItens, and _dQtde drops by one if the row had been
                            ' received.
                            dIcms = ProdutosDataGridView.Rows(i).Cells("LIQUIDO").Value
                            dLiquido = 0
                            _dItens -= ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value
                            If ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value > 0 Then
                                _dQtde -= 1
                            End If
                            dqtd = 0
                            ' Zeros are formatted to the configured quantity and value decimals,
                            ' so cleared cells look like the other rows.
                            ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", Almevik.ProPublicas.iCasasQtd))
                            ProdutosDataGridView.Rows(i).Cells("VALOR").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", Almevik.ProPublicas.iCasasVlr))
                            ProdutosDataGridView.Rows(i).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", Almevik.ProPublicas.iCasasVlr))
                            ProdutosDataGridView.Rows(i).Cells("IPI").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", Almevik.ProPublicas.iCasasVlr))
                            ProdutosDataGridView.Rows(i).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", Almevik.ProPublicas.iCasasVlr))
                            ProdutosDataGridView.Rows(i).Cells("SUBSTITUICAO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", Almevik.ProPublicas.iCasasVlr))
                            _dDigitado -= dIcms

                            ' Any lot table stored in _dsLote under the product code is dropped
                            ' together with the cleared quantity.
                            If _dsLote.Tables.Count > 0 Then
                                If _dsLote.Tables.IndexOf(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value) >= 0 Then
                                    _dsLote.Tables.RemoveAt(_dsLote.Tables.IndexOf(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value))
                                End If
                            End If

                        End If
                        ' Taxes are recomputed only when there is a liquid value, so after a clear
                        ' ICMS, IPI and SUBSTITUICAO stay zero. For "T" rows, ICMS is liquid ×
                        ' TRIBUTACAO / 100, so 200 × 18 / 100 = 36, and IPI uses PIPI the same
                        ' way, both rounded to 3 places.
                        If dLiquido > 0 Then
                            If ProdutosDataGridView.Rows(i).Cells("TRIBUTADO").Value = "T" Then
                                dIcms = (dLiquido * ProdutosDataGridView.Rows(i).Cells("TRIBUTACAO").Value) / 100
                                ProdutosDataGridView.Rows(i).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec(dIcms, 3))
                                dIcms = (dLiquido * ProdutosDataGridView.Rows(i).Cells("PIPI").Value) / 100
                                ProdutosDataGridView.Rows(i).Cells("IPI").Value = Convert.ToDecimal(objAUX.FormatDec(dIcms, 3))
                            ElseIf ProdutosDataGridView.Rows(i).Cells("TRIBUTADO").Value = "F" Then
                                If _strNota.dPerSubs > 0 AndAlso ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value > 0 Then
                                    dIcms = (dLiquido * _strNota.dPerSubs) / 100
                                    ProdutosDataGridView.Rows(i).Cells("SUBSTITUICAO").Value = Convert.ToDecimal(objAUX.FormatDec(dIcms, 3))
                                End If
                            End If
                            ProdutosDataGridView.Rows(i).Cells("VALOR").Value = Convert.ToDecimal(objAUX.FormatDec(dLiquido, Almevik.ProPublicas.iCasasVlr))
                        End If

                        ' LIQUIDO is written on both paths, which gives 0 after a clear.
                        ProdutosDataGridView.Rows(i).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(dLiquido, Almevik.ProPublicas.iCasasVlr))

                        ' FALTAS is PEDIDO minus RECEBIDO; for example, 10 − 4 = 6. Rows without
                        ' an ordered quantity are left unchanged.
                        If ProdutosDataGridView.Rows(i).Cells("PEDIDO").Value > 0 Then
                            ProdutosDataGridView.Rows(i).Cells("FALTAS").Value = ProdutosDataGridView.Rows(i).Cells("PEDIDO").Value - ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value
                            ProdutosDataGridView.Rows(i).Cells("FALTAS").Value = Convert.ToDecimal(objAUX.FormatDec(ProdutosDataGridView.Rows(i).Cells("FALTAS").Value, Almevik.ProPublicas.iCasasQtd))
                        End If
                        ' Stock, cost, sale price, package and alternative code are refreshed from
                        ' _drProduto on every handled row.
                        ProdutosDataGridView.Rows(i).Cells("ESTOQUE").Value = _drProduto("QTA_ESTOQUE")
                        ProdutosDataGridView.Rows(i).Cells("PMU").Value = _drProduto("VALOR_PMU")
                        ProdutosDataGridView.Rows(i).Cells("VENDA").Value = _drProduto("VALOR_VENDA")
                        ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value = _drProduto("QTA_EMBALAGEM")
                        ProdutosDataGridView.Rows(i).Cells("ALTERNATIVO").Value = _drProduto("COD_ALTERNATIVO").ToString
                        ' Only the first row matching the code is processed; it is selected and
                        ' the grid is refreshed through AtualizaGrid(False).
                        bLinha = True
                        ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(i).Cells(0)
                        ProdutosDataGridView.Rows(i).Selected = True
                        Call AtualizaGrid(False)
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            ' On error the message is shown and whatever bLinha held at that moment is returned.
            MessageBox.Show(Me, ex.Message, "Erro Encontrou", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

' Reached directly by the XML path's GoTo, which skips the duplicate handling and the grid
' refresh.
Saida:
        Return bLinha
    End Function

    ''' <summary>
    ''' On the first activation, DotComponents runs over the controls and the active control gets
    ''' focus. If there is no active control, bShow is reset so the next activation tries again.
    ''' Later activations only bring the form forward when it is visible but not focused.
    ''' </summary>
    Private Sub FormRec001_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not bShow Then
            bShow = True
            DotComponents(Me.Controls)
            If Me.ActiveControl Is Nothing Then
                bShow = False
                Return
            End If
            If Me.ActiveControl.Enabled Then
                Me.ActiveControl.Focus()
                Me.ActiveControl.Select()
            End If
        Else
            If Not Me.Focused Then
                If Me.Visible Then
                    Activate()
                    Me.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Defaults are assigned first, and the same fields are then handed to ProPublicas.Configuracao
    ''' with a section and key.
    ''' </summary>
    Private Sub FormRec001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sAux As String = String.Empty
        Dim drCnpj As DataTable = New DataTable

        Try
            _sSomaIpi = "S"
            _sDebitaIcms = "N"
            _sQtd = "N"
            _sDebug = "N"
            ' The restore file name is built from the configured path, the prefix "CPM", the user
            ' name and ".rst".
            _sRestore = Almevik.ProPublicas.sPathArq & "CPM" & Almevik.ProPublicas.sUser & ".rst"
            _sTimer = 30
            _oComando.Connection = GenericCommand.GenericConnection

            Call ProPublicas.Configuracao(Me, "Compra", "Soma Ipi Custo", _sSomaIpi, ProPublicas.ConfiguracaoEnum.StringConf)
            Call ProPublicas.Configuracao(Me, "Compra", "Debita Icms Custo", _sDebitaIcms, ProPublicas.ConfiguracaoEnum.StringConf)
            ' "Cadastro Recepcao" is read only when the company's COD_RAMO is not "M", and is
            ' stored in upper case.
            If drEmpresa("COD_RAMO") <> "M" Then
                Call ProPublicas.Configuracao(Me, "Compra", "Cadastro Recepcao", _sCadastro, ProPublicas.ConfiguracaoEnum.StringConf)
                If _sCadastro <> String.Empty Then
                    _sCadastro = _sCadastro.ToUpper
                End If
            End If

            Call ProPublicas.Configuracao(Me, "Recepcao", "Identificacao Com Codigo", _sQtd, ProPublicas.ConfiguracaoEnum.BoolConf)
            Call ProPublicas.Configuracao(Me, "Recepcao", "Debug", _sDebug, ProPublicas.ConfiguracaoEnum.Str1)
            Call ProPublicas.Configuracao(Me, "Restore", "Tempo", _sTimer, ProPublicas.ConfiguracaoEnum.Str1)
            Call ProPublicas.Configuracao(Me, "CUSTO", "Custo Ponderado", _sCustoPon, ProPublicas.ConfiguracaoEnum.StringConf, , , , "R")
            Call ProPublicas.Configuracao(Me, "CUSTO", "CFOP Bonificado", _sCfopBon, ProPublicas.ConfiguracaoEnum.StringConf, , , , "R")

            sAux = "N"
            Call ProPublicas.Configuracao(Me, "GERAL", "Descricao Tecnica", sAux, ProPublicas.ConfiguracaoEnum.StringConf, , , , "R")

            ' "S" in any letter case turns on _bTecnica.
            _bTecnica = (sAux.ToUpper = "S")

            Call habilita(False)

            _bEmbalagem = False
            Call UF()
            Call IniciaTela()

            Call Desenhar()
            Call ResetBoolean()

            ' With several stores, FormLoja asks for a single store. That choice is used only when
            ' exactly one store came back and the dialog was not exited; otherwise the default
            ' store and its name are used.
            If ProPublicas.bMultiloja Then
                _oFrmLojas = New FormLoja
                _oFrmLojas.bUnico = True
                _oFrmLojas.ShowDialog(Me)

                If _oFrmLojas.arrCodLojas.Count = 1 AndAlso Not _oFrmLojas.bSair Then
                    _sCodLoja = Trim(_oFrmLojas.arrCodLojas(0).ToString)
                    _sDscLoja = Trim(_oFrmLojas.arrDscLojas(0).ToString)
                Else
                    _sCodLoja = ProPublicas.sCodLoja
                    _sDscLoja = drEmpresa("DSC_LOJA").ToString
                End If
            Else
                _sCodLoja = ProPublicas.sCodLoja
                _sDscLoja = drEmpresa("DSC_LOJA").ToString
            End If

            _oComando.CommandText = StringConexao.Loja()
            ' _bLojas is True only when the query succeeds and returns more than one store row.
            _bLojas = (_oAdo.GenericReadSql(drCnpj, _oComando, "Lojas") AndAlso drCnpj.Rows.Count > 1)

            ' Taxation data is loaded into _dtTrib last, after the store is known.
            Call VerificaTributacao(_dtTrib)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Load Rec001", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    ''' <summary>
    ''' After the form is displayed, VerificaRestore runs first and then DadosTimer is started,
    ''' unless it is already enabled.
    ''' </summary>
    Private Sub FormRecPen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            Call VerificaRestore()

            If Not DadosTimer.Enabled Then
                DadosTimer.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormRecPen_Show", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
