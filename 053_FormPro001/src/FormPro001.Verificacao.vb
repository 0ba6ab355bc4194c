' Validation and pricing routines for a product registration form, all working on shared form
' state such as the current product row _drPesquisa, the shared command _oComando, the data helper
' _oAdo and the chosen classification row _drClasfis. Pricing keeps sale price, purchase price and
' margin consistent by deriving one from the other two, then recomputes the discounted price
' label. Before saving or leaving a record, the screen is compared with the stored data, the user
' is asked to save or discard, and the fields are checked in a fixed order that stops at the first
' blocking problem. Classification lookups query by code or description, prefer the row flagged as
' principal and may open a browse or registration dialog. Most routines show errors in message
' boxes and return False; the lookup helpers instead rethrow with their own name prepended.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares.SMessages
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports FormControl001

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#Region "Controles"
#End Region 'Controles

#Region "DataTable's"
#End Region 'DataTable's

#Region "Strings"
#End Region 'Strings

#Region "Objetos"
#End Region 'Objetos

#Region "Public"
#End Region 'Public

#End Region 'Declarações

#Region "Metodos"
    ''' <summary>
    ''' bCompra picks the direction when margin is the input (True: purchase price gives sale price;
    ''' otherwise sale price gives purchase price); bMargem forces that mode even when
    ''' MargemCheckBox is unchecked.
    ''' </summary>
    Private Sub Venda(bCompra As Boolean, bMargem As Boolean)
        Const [True] As Boolean = True
        Dim oTemp As New TextBox
        Dim bAltera As Boolean = False
        Try


            Dim nVlrCusto As Decimal = 0
            ' Converts pt-BR text to a number: "1.234,56" loses the thousands dot, becomes
            ' "1234.56", and Val reads 1234.56.
            Dim nvlrVnd As Decimal = CType(Val(PrecoVendaTextBox.Text.Replace(".", "").Replace(",", ".")), Decimal)
            Dim nvlrCmp As Decimal = CType(Val(PrecocompraTextBox.Text.Replace(".", "").Replace(",", ".")), Decimal)
            ' The packaging quantity divides the purchase price only when EntradaTextBox holds
            ' "X"; otherwise the divisor is 1.
            Dim nQtdEmb As Decimal = CType(If(EntradaTextBox.Text = "X", Val(EmbalagemTextBox.Text.Replace(".", "").Replace(",", ".")), 1), Decimal)
            Dim nQtdEnt As Decimal = 1
            Dim nMargem As Decimal = CType(Val(MargemTextBox.Text.Replace(".", "").Replace(",", ".")), Decimal)
            ' Unit cost is the purchase price per package unit, e.g. purchase 120 with packaging
            ' 12 gives cost 10.
            nVlrCusto = (nvlrCmp / nQtdEmb) / nQtdEnt

            ' Nothing is recalculated when the displayed sale price already equals cost plus
            ' margin, e.g. cost 10 and margin 25 give 12,50.
            bAltera = (PrecoVendaTextBox.Text <> objAUX.FormatDec((nVlrCusto + ((nVlrCusto * nMargem) / 100)).ToString, iCasasVlr, True))
            ' Even when the prices disagree, a screen that still matches all four stored values
            ' (purchase, packaging, margin, sale) is left as saved.
            If bAltera AndAlso _drPesquisa IsNot Nothing Then
                If PrecocompraTextBox.Text = objAUX.FormatDec(_drPesquisa("VALOR_COMPRA").ToString, iCasasVlr, True) AndAlso _
                   EmbalagemTextBox.Text = objAUX.FormatDec(_drPesquisa("QTA_EMBALAGEM").ToString, iCasasQtd, True) AndAlso _
                   MargemTextBox.Text = objAUX.FormatDec(_drPesquisa("PER_MARGEM").ToString, 4, True) AndAlso _
                   PrecoVendaTextBox.Text = objAUX.FormatDec(_drPesquisa("VALOR_VENDA").ToString, iCasasVlr, True) Then bAltera = False
            End If

            If bAltera Then

                If nQtdEnt = 0 Then
                    nQtdEnt = 1
                ElseIf nQtdEmb = 0 Then
                    nQtdEmb = 1
                    EmbalagemTextBox.Text = 1
                    FormatVal.Valor(Nothing, EmbalagemTextBox, [True], iCasasQtd)
                End If


                ' Margin-driven mode: the margin is taken as given and one of the two prices is
                ' derived from it.
                If MargemCheckBox.Checked OrElse bMargem Then

                    Select Case bCompra
                        Case [True]
                            If nvlrCmp = 0 Then
                                nVlrCusto = 0
                            Else
                                nVlrCusto = (nvlrCmp / nQtdEmb) / nQtdEnt
                            End If

                            ' Sale price = cost × (1 + margin/100); with cost 10 and margin 25
                            ' this writes 12,50.
                            PrecoVendaTextBox.Text = objAUX.FormatDec((nVlrCusto + ((nVlrCusto * nMargem) / 100)).ToString, iCasasVlr, False)
                            FormatVal.Valor(Nothing, PrecoVendaTextBox, [True], iCasasVlr)
                        Case Else
                            If nvlrVnd = 0 Then
                                nVlrCusto = 0
                            Else
                                ' Backs the cost out of a sale price that already includes the
                                ' margin, equal to sale × 100 / (100 + margin); sale 12,50 and
                                ' margin 25 give 12,50 − 312,5/125 = 10.
                                nVlrCusto = nvlrVnd - ((nvlrVnd * nMargem) / (100 + nMargem))
                            End If

                            ' Purchase price is unit cost times packaging, e.g. 10 × 12 = 120.
                            PrecocompraTextBox.Text = objAUX.FormatDec(((nVlrCusto * nQtdEmb) * nQtdEnt).ToString, iCasasVlr, True)
                            FormatVal.Valor(Nothing, PrecocompraTextBox, [True], iCasasVlr)
                    End Select
                Else
                    ' Price-driven mode: margin is derived from both prices; a zero purchase price
                    ' yields margin 0 instead of dividing by zero.
                    If nvlrCmp = 0 Then
                        MargemTextBox.Text = objAUX.FormatDec("0", 4, True)
                    Else
                        ' Margin = sale × 100 / unit cost − 100; sale 12,50 with purchase 120 and
                        ' packaging 12 gives 1250/10 − 100 = 25.
                        MargemTextBox.Text = objAUX.FormatDec((((nvlrVnd * 100) / (nvlrCmp / nQtdEmb)) - 100).ToString, 4, True)
                    End If
                End If

                ' The discounted price is shown only when both discount and sale price are
                ' positive; otherwise the label shows a formatted zero.
                If Val(DescontoTextBox.Text.Replace(",", ".")) > 0 AndAlso _
                   Val(PrecoVendaTextBox.Text.Replace(",", ".")) > 0 Then

                    ' Discounted price = price − price × discount/100, e.g. 12,50 with 10 gives
                    ' 11,25; oTemp is a scratch TextBox used only so FormatVal.Valor can format
                    ' the value.
                    oTemp.Text = CType(Val(PrecoVendaTextBox.Text.Replace(",", ".")) - ((Val(PrecoVendaTextBox.Text.Replace(",", ".")) * Val(DescontoTextBox.Text.Replace(",", "."))) / 100), String)
                    FormatVal.Valor(Nothing, oTemp, [True], iCasasVlr)
                    VdescontoLabel.Text = oTemp.Text
                Else

                    oTemp.Text = "0"
                    FormatVal.Valor(Nothing, oTemp, [True], iCasasVlr)
                    VdescontoLabel.Text = oTemp.Text
                End If

            End If

        Catch exArit As ArithmeticException
            ' Arithmetic failures such as a Decimal division by zero propagate to the caller
            ' instead of being shown here.
            Throw exArit
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro Venda", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True unless the user refuses to leave insert mode or an error occurs; callers can
    ''' use False to keep the user on the current record.
    ''' </summary>
    Private Function VerificaAlteracao(oControlFocus As Control) As Boolean
        Const [True] As Boolean = True
        Dim bContinua As Boolean = True
        VerificaAlteracao = True
        Try
            ' After LerTela runs, _sTabela and _sTela are compared; a difference means the screen
            ' holds unsaved edits.
            LerTela()
            If Not _bInserir AndAlso (_sTabela <> _sTela) Then
                ' Editing an existing record: Yes saves, anything else restores the screen from
                ' _drPesquisa.
                If MsgDefault("F12") = Windows.Forms.DialogResult.Yes Then
                    Altera_Selecao()
                    If VerificaCampos AndAlso _drPesquisa IsNot Nothing Then
                        ' A changed product code must first pass Codigo(); if that fails, the
                        ' update is skipped entirely.
                        If Trim(CodigoTextBox.Text) <> String.Empty AndAlso Trim(CodigoTextBox.Text) <> _drPesquisa("cod_produto") Then
                            bContinua = Codigo()
                        End If
                        If bContinua Then
                            ' Order matters: update, re-query and refill the form, move on, then
                            ' LerTabela so the next comparison starts from the saved state.
                            UpdatePro(Nothing)
                            If PesquisaProd() Then preenche(_drPesquisa, oControlFocus)
                            If _dtPesquisa.Rows.Count >= 1 Then Proximo(False, [True])
                            LerTabela()
                        End If
                    End If
                Else
                    ' Discarding edits refills from the stored row, except when F9Button has
                    ' focus.
                    If Not F9Button.Focused Then preenche(_drPesquisa, oControlFocus)
                End If
            ElseIf _bInserir AndAlso (_sTabela <> _sTela) Then
                ' Insert mode with edits: Yes abandons the insert and shows the stored row; No
                ' returns False.
                If MsgDefault("F9") = Windows.Forms.DialogResult.Yes Then
                    _bInserir = False
                    If Not F9Button.Focused AndAlso _drPesquisa IsNot Nothing Then preenche(_drPesquisa, oControlFocus)
                    _bInserir = False
                Else
                    VerificaAlteracao = False
                End If
            End If
        Catch ex As Exception
            VerificaAlteracao = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaAlteracao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns False when the current product code is already registered as an alternative code,
    ''' listing each product/store pair one per line; returns True when the query fails or finds
    ''' nothing.
    ''' </summary>
    Private Function VerificaAlternativo() As Boolean
        Dim dt As New DataTable
        Dim sAlt As New String(String.Empty)
        Try


            _oComando.CommandText = CommandProduto.CodigoAlternativo(_drPesquisa("COD_PRODUTO"))

            If _oAdo.GenericReadSql(dt, _oComando, "ALTERNATIVO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                Dim irow As Integer
                For irow = 0 To dt.Rows.Count - 1
                    ' Pairs are joined with CR LF, with no separator before the first.
                    If sAlt <> String.Empty Then sAlt &= Chr(13) & Chr(10)
                    sAlt &= " Produto " & dt.Rows(irow)("COD_PRODUTO") & " Loja " & dt.Rows(irow)("COD_LOJA")
                Next
                If sAlt <> String.Empty Then
                    VerificaAlternativo = False
                    MessageBox.Show(Me, "Código " & _drPesquisa("COD_PRODUTO") & " Já Existe como Alternativo: " & Chr(13) & Chr(10) & sAlt & Chr(13) & Chr(10), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    If VerificaAlternativo Then Registra_Ocor("Usuario Alterou Codigo " & _drPesquisa("COD_PRODUTO") & " Para " & Trim(CodigoTextBox.Text) & " Mesmo Existindo Codigo ALternativo ." & Chr(13) & Chr(10) & sAlt, _sData, ProPublicas.sCodLoja, "P", _drPesquisa("COD_PRODUTO"), ProPublicas.sUser, Nothing)
                End If
            Else
                VerificaAlternativo = True
            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed so the caller's message shows
            ' their origin.
            Throw New Exception("VerificaAlternatico" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Checks run in a fixed order; each blocking check selects the offending control and exits
    ''' with False, so only the first problem is reported.
    ''' </summary>
    Private Function VerificaCampos() As Boolean
        Dim sFor As New String(String.Empty)
        Try
            Const [True] As Boolean = True
            VerificaCampos = [True]
            ' sFor starts as "S" and is passed to the configuration read for "FORCA LINHA"; the
            ' line check below uses whatever value it holds afterwards.
            sFor = "S"
            ProPublicas.Configuracao(Me, "CADASTRO PRODUTO", "FORCA LINHA", sFor, ConfiguracaoEnum.Leitura, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Padrao, "RW")
            ' Convert.ToDecimal follows the current culture; unparsable text throws and ends up in
            ' the catch, returning False.
            If _bInserir AndAlso Convert.ToDecimal(MargemTextBox.Text) < 0 AndAlso _
               MessageBox.Show(Me, "Margem de Preço Menor que Zero, Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                VerificaCampos = False
                MargemTextBox.Select()
                Exit Function
            End If
            ' Margin is capped at 9999,9999, the largest value with four decimals that stays under
            ' 10000.
            If Val(MargemTextBox.Text.Replace(".", "").Replace(",", ".")) > 9999.9999 Then
                MargemTextBox.Text = "9999,9999"
            End If
            If Convert.ToDecimal(PrecoVendaTextBox.Text) < 0 Then
                MessageBox.Show(Me, "Valor de Venda Não Pode Ser Menor que Zero !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VerificaCampos = False
                PrecoVendaTextBox.Select()
                Exit Function
            End If

            If Trim(CodigoTextBox.Text) = String.Empty Then
                MessageBox.Show(Me, "Informe Código.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CodigoTextBox.Select()
                VerificaCampos = False
                Exit Function
            End If

            ' Warns when a new product keeps packaging 1 or an existing one changed its packaging;
            ' Cancel sets False but does not exit, so later checks and VerificaFabricante still
            ' run.
            If (_bInserir AndAlso Convert.ToDecimal(EmbalagemTextBox.Text) = 1) OrElse _
               (_drPesquisa IsNot Nothing AndAlso _
                objAUX.FormatDec(_drPesquisa("QTA_EMBALAGEM").ToString, iCasasQtd, True) <> EmbalagemTextBox.Text) Then
                VerificaCampos = MessageBox.Show(Me, "Certifique-se que o Campo Embalagem Esteja Informado Corretamente!", "Atenção", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.OK
            End If

            If sFor.ToUpper = "S" AndAlso LinhaComboBox.Text.Trim = "" Then
                VerificaCampos = False
                MessageBox.Show(Me, "Obrigatório Informar Linha !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                LinhaComboBox.Select()
                Exit Function
            End If

            ' Runs on every path that reaches the end; its result does not change the return
            ' value.
            VerificaFabricante(Nothing)

        Catch ex As Exception
            VerificaCampos = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' bPesquisa True searches by the typed description; False reloads the classification stored on
    ''' the current product.
    ''' </summary>
    Private Sub VerificaClassificacao(bPesquisa As Boolean)

        Dim dtClas As New DataTable
        Dim dtAux As New DataTable
        Dim oBrow As New FormbrowsePrd
        Dim bContinua As Boolean
        Dim sMsg As New String(String.Empty)

        Try

            bContinua = True
            ' Any earlier wait window is closed before a new one is shown, so only one is open at
            ' a time.
            FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show()
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            OperacaoComboBox.Items.Clear()
            _oComando.CommandText = String.Empty
            ' When not searching and the stored code is null, CommandText stays empty for the read
            ' below.
            If Not bPesquisa AndAlso _drPesquisa("COD_CLASSIFICACAO") IsNot Nothing AndAlso _drPesquisa("COD_CLASSIFICACAO") IsNot DBNull.Value Then
                _oComando.CommandText = CommandProduto.Classificacao(_drPesquisa("COD_CLASSIFICACAO"), Trim(ClassificacaoTextBox.Text), ProPublicas.sCodLoja)
            ElseIf bPesquisa Then
                _oComando.CommandText = CommandProduto.Classificacao("", Trim(ClassificacaoTextBox.Text), ProPublicas.sCodLoja)
            End If
            If _oAdo.GenericReadSql(dtClas, _oComando, "Classificacao", Nothing, True) AndAlso dtClas.Rows.Count > 0 Then

                ' The wait window is closed before any message box or browse dialog can appear.
                FechaShow(_oMsg)
                ' A single row is always taken, but one not flagged principal stops the fiscal
                ' data from being filled.
                If dtClas.Rows.Count = 1 Then
                    _drClasfis = dtClas.Rows(0)
                    ClassificacaoTextBox.Text = Trim(_drClasfis("DSC_CLASSIFICACAO").ToString)
                    If _drClasfis("PRINCIPAL").ToString <> "S" Then
                        bContinua = False
                        If bPesquisa Then sMsg = "O NCM Pesquisado Não Tem Uma Operação Fiscal Como Principal Cadastrada!" Else sMsg = "O NCM cadastrado Para Esse produto Não Tem Uma Operação Fiscal Como Principal Cadastrada!"
                        MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else

                    ' With several rows, only those flagged PRINCIPAL='S' are eligible: one is
                    ' taken directly, more open a browse for the user to choose.
                    Dim arows() As DataRow = dtClas.Select("PRINCIPAL='S'")
                    sMsg = String.Empty
                    If arows IsNot Nothing AndAlso arows.Length > 0 Then
                        Dim irow As Integer
                        ' Clone copies only the schema; ImportRow then copies each principal row
                        ' into it.
                        dtAux = dtClas.Clone
                        For irow = 0 To arows.Length - 1
                            dtAux.ImportRow(arows(irow))
                        Next irow
                        If dtAux.Rows.Count = 1 Then
                            _drClasfis = dtAux.Rows(0)
                        Else
                            _drClasfis = oBrow.BrowseTable(dtAux, "Classificação", "S", False, False, False, True, True, False, False)
                        End If
                    Else
                        bContinua = False
                        _drClasfis = Nothing
                        If bPesquisa Then sMsg = "Não Existe NCM em Operação Fiscal Como Principal Cadastrada." Else sMsg = "NCM Não Tem Uma Operação Fiscal Como Principal Cadastrada."
                    End If
                    If sMsg <> String.Empty Then MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
                ' When the query returns no rows, _drClasfis keeps whatever it held before and the
                ' fields are not touched.
                If _drClasfis IsNot Nothing Then

                    ClassificacaoTextBox.Text = _drClasfis("DSC_CLASSIFICACAO").ToString
                    ' Fiscal data is filled only when a principal row was found and
                    ' VerificaFiscais agrees.
                    If bContinua AndAlso VerificaFiscais() Then
                        PreencheFiscais()
                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaClassificacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the wait window on every path, including errors.
            FechaShow(_oMsg)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns through drClasfis the first classification matching the description, or Nothing;
    ''' when none exists, it opens the classification registration form prefilled with the
    ''' description and the code from StringConexao.CodClassfis, then queries again if the user
    ''' saved.
    ''' </summary>
    Private Sub VerificaClasfis(sDscClas As String, ByRef drClasfis As DataRow)
        Dim dt As New DataTable
        Dim oBrow As New FormbrowsePrd
        Dim oCom As New GenericCommand
        Dim oAltera As New FormTab001.AlterForm
        Try
            ' Cleared first so every failure path leaves Nothing.
            drClasfis = Nothing
            oCom.Connection = GenericCommand.GenericConnection
            oCom.CommandText = StringConexao.Classificacao("", sDscClas, "", ProPublicas.sCodLoja)
            If oCom.CommandText <> String.Empty Then

                If _oAdo.GenericReadSql(dt, oCom, "Classificacao", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    If dt.Rows.Count >= 1 Then drClasfis = dt.Rows(0)
                Else

                    dt = New DataTable
                    oAltera.bProduto = True
                    oAltera.sCad = "CLASSIFICACAO"
                    oAltera.descricaoTextBox.Text = sDscClas
                    oAltera.bAutomatic = True
                    oCom.CommandText = StringConexao.CodClassfis
                    ' The registration form opens only when a code could be read; otherwise
                    ' drClasfis remains Nothing.
                    If _oAdo.GenericReadSql(dt, oCom, "Classfis", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        oAltera.codigoTextBox.Text = dt.Rows(0)("CODIGO").ToString

                        oAltera.ShowDialog(Me)

                        If oAltera.bSucesso Then
                            dt = New DataTable
                            oCom.CommandText = StringConexao.Classificacao("", sDscClas, "", ProPublicas.sCodLoja)
                            If _oAdo.GenericReadSql(dt, oCom, "Classificacao", Nothing, True) AndAlso _
                               dt.Rows.Count > 0 Then
                                If dt.Rows.Count >= 1 Then drClasfis = dt.Rows(0)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("VerificaClasfis" & Chr(13) & Chr(10) & ex.Message)
        Finally
            ' The registration form is disposed on every path, whether or not it was shown.
            oAltera.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' True only when the stock query returns a first row with a non-blank cod_produto; dtProduto
    ''' is replaced with a new table on every call, even when nothing is found.
    ''' </summary>
    Private Function VerificaCodigo(sCodProd As String, sCodLoja As String, ByRef dtProduto As DataTable) As Boolean
        Dim oComando As New GenericCommand
        Try
            dtProduto = New DataTable
            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = StringConexao.Produto_Estoque
            With oComando.Parameters
                .Clear()
                ' Parameter names must match the placeholders in StringConexao.Produto_Estoque.
                .AddWithValue("@CODPRODUTO", sCodProd)
                .AddWithValue("@CODLOJA", sCodLoja)
            End With
            If _oAdo.GenericReadSql(dtProduto, oComando, "Produto", Nothing, True) AndAlso dtProduto.Rows.Count > 0 AndAlso dtProduto.Rows(0)("cod_produto").ToString.Trim <> String.Empty Then
                VerificaCodigo = dtProduto.Rows.Count > 0
            End If
        Catch ex As Exception
            ' Any error is swallowed and reported only as False.
            VerificaCodigo = False
        End Try
    End Function
#End Region 'Metodos
End Class
