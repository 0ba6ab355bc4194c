' Saves a promotion table from the form and switches the table between product, quantity and line
' layouts. Saving runs a chain of checks in a fixed order: confirmation, VerificaCmpDt, any queued
' product deletions, VerTabela, VerDados, then an occurrence log entry and a screen reset. Both
' Click and MouseClick on the type radio buttons go through one handler, which reshapes the grid
' and enables fields for the chosen type. The handlers share form state: _drPromo (the current
' promotion row, Nothing for a new table), _bPreenche (set while the form is being filled),
' _dtProduto and the _oMsg wait dialog. Delete commands are appended to a StringBuilder that
' callers pass along, and only the first delete in a builder is flagged to open the batch.
Imports clseCommerce
Imports System.Text
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.ADOInterface
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Almevik

Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

    ' Definição de Objetos eCommerce

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        ' dt receives the re-read promotion after a new table is saved. sBStr collects SQL text
        ' through DeletaProduto, VerTabela and VerDados.
        Dim dt As New DataTable
        Dim sBStr As New StringBuilder
        Dim sMsg As String = New String(String.Empty)
        Try
            ' The double negation equals F12Button.Enabled. The button is disabled before the save
            ' starts, so a second click during a save does nothing.
            If Not (Not F12Button.Enabled) Then
                F12Button.Select()
                ' The default button is No (Button2), so pressing Enter does not confirm the save.
                If MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    If VerificaCmpDt() Then
                        F12Button.Enabled = False
                        ' Goes on only for an existing promotion or when a new table is being
                        ' added (_bAddTab).
                        If Not _drPromo Is Nothing OrElse _bAddTab Then
                            ' When an existing non-line table is switched to line mode, deletes
                            ' for its old products are queued in sBStr first. For example, with
                            ' flag "P" and three rows in _dtProduto, three delete commands are
                            ' appended before VerTabela sees the builder.
                            If LinhaRadioButton.Checked AndAlso Not _drPromo Is Nothing AndAlso _drPromo("FLAG_TABELA").ToString <> "L" Then
                                DeletaProduto(sBStr)
                            End If
                            If VerTabela(sBStr) Then
                                ' An empty grid skips VerDados and shows a warning, but the screen
                                ' is still reset below.
                                If ProdutoDataGridView.Rows.Count > 0 Then

                                    If VerDados(sBStr) Then

                                        ' A new table has no row yet, so it is read back by the
                                        ' code in Tabela1TextBox to get the COD_PROMOCAO used in
                                        ' the log.
                                        If _drPromo Is Nothing Then

                                            _oComando.CommandText = CommandPromocao.Promo(Trim(Tabela1TextBox.Text), False)
                                            If _oAdo.GenericReadSql(dt, _oComando, "Promocao", Nothing, True) Then
                                                If dt.Rows.Count > 0 Then
                                                    ' Only the first returned row is kept. If nothing
                                                    ' comes back, _drPromo stays Nothing and no log
                                                    ' entry is written.
                                                    _drPromo = dt.Rows(0)
                                                    ' LOG - Alteraçao
                                                    Util.Registra_Ocor("Usuário Cadastrou Tabela " & _drPromo("COD_PROMOCAO"), objDATA.DToST(drEmpresa("DTA_FATURAMENTO"), False), ProPublicas.sCodLoja, "M",
                                                                       _drPromo("COD_PROMOCAO"), ProPublicas.sUser, Nothing)

                                                End If
                                            End If
                                        Else
                                            ' An existing table logs an alteration with the same
                                            ' store, user and billing date as a creation.
                                            Util.Registra_Ocor("Usuário Alterou Tabela " & _drPromo("COD_PROMOCAO"), objDATA.DToST(drEmpresa("DTA_FATURAMENTO"), False), ProPublicas.sCodLoja, "M",
                                                               _drPromo("COD_PROMOCAO"), ProPublicas.sUser, Nothing)

                                        End If

                                        ' Closes the wait dialog before IniciarTela rebuilds the
                                        ' screen. The Finally block repeats this on every exit
                                        ' path.
                                        FechaShowAndNull(_oMsg)
                                    Else
                                        ' When VerDados fails, the method exits without
                                        ' IniciarTela, so the user's entries stay on screen for
                                        ' correction.
                                        F12Button.Enabled = True
                                        Exit Sub
                                    End If
                                Else
                                    If LinhaRadioButton.Checked Then
                                        sMsg = "Necessário informar Linha de Promoção!"
                                    Else
                                        sMsg = "Necessário Informar Produto da Promoção!"
                                    End If
                                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                If _bF3 Then
                                    _bF3 = False
                                End If
                                Call IniciarTela(True)
                            Else
                                ' When VerTabela fails on an existing table, DeleteTabela runs. A
                                ' table being added skips it.
                                If Not _bAddTab Then
                                    DeleteTabela()
                                End If
                                F12Button.Enabled = True
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As SqlClient.SqlException
            ' SQL errors also show the server error number, and the button is re-enabled so the
            ' user can retry.
            MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & "Numero: " & ex.Number, "Erro F12Button_Click sql", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Finally
            FechaShowAndNull(_oMsg)
        End Try

    End Sub

    Private Sub LojaRadioButton_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles LojaRadioButton.Click
        Try
            ' Ignored while _bPreenche is set, so filling the form in code opens no store
            ' selection.
            If Not _bPreenche Then
                ' SelecionaLoja fills _arrSelect. The first selected store becomes _sCodloja, and
                ' with no selection the user's own store is used.
                Call SelecionaLoja(_arrSelect, False)
                If _arrSelect.Count > 0 Then
                    _sCodloja = _arrSelect(0)
                Else
                    _sCodloja = ProPublicas.sCodLoja
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LojaRadioButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Sender is used late-bound (enabled, name). sTp starts as "P", the product layout, and only
    ''' the line and quantity branches change it.
    ''' </summary>
    Private Sub NormalRadionButton_MouseClick(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NormalRadioButton.MouseClick, PrecoFixoRadioButton.MouseClick, CompraRadioButton.MouseClick, LinhaRadioButton.MouseClick, QtdRadionButton.MouseClick
        Try
            If Sender.enabled Then
                Dim sTp As String = "P"
                ' The Normal, fixed-price and buy cases are identical: product layout with the
                ' Compre/Pague columns hidden.
                Select Case Sender.name
                    Case "NormalRadioButton"
                        Call AlterarVisualGrid(sTp)
                        Call VerificaCampo()
                    Case "PrecoFixoRadioButton"
                        Call AlterarVisualGrid(sTp)
                        Call VerificaCampo()
                    Case "CompraRadioButton"
                        Call AlterarVisualGrid(sTp)
                        Call VerificaCampo()
                    Case "LinhaRadioButton"
                        ' When Linha is checked but AlterarTipoTabelaLinha is declined, the radio
                        ' matching the saved flag is checked again. For example, flag "F" checks
                        ' PrecoFixoRadioButton and sTp stays "P". Flag "Q" checks QtdRadionButton
                        ' and sets sTp to "Q". Flag "L" checks nothing.
                        If LinhaRadioButton.Checked AndAlso Not AlterarTipoTabelaLinha() Then
                            If Not _drPromo Is Nothing Then

                                If _drPromo("flag_tabela").ToString = "P" Then
                                    NormalRadioButton.Checked = True
                                    NormalRadioButton.Focus()

                                    NormalRadioButton.Select()

                                ElseIf _drPromo("flag_tabela").ToString = "F" Then
                                    PrecoFixoRadioButton.Checked = True
                                    PrecoFixoRadioButton.Focus()

                                    PrecoFixoRadioButton.Select()

                                ElseIf _drPromo("flag_tabela").ToString = "M" Then
                                    CompraRadioButton.Checked = True
                                    CompraRadioButton.Focus()

                                    CompraRadioButton.Select()

                                ElseIf _drPromo("flag_tabela").ToString <> "L" Then
                                    If _drPromo("flag_tabela").ToString = "Q" Then
                                        sTp = "Q"
                                        QtdRadionButton.Checked = True
                                        QtdRadionButton.Focus()

                                        QtdRadionButton.Select()

                                    End If

                                End If

                            Else
                                ' A table not yet saved has no flag to restore, so it falls back
                                ' to Normal.
                                NormalRadioButton.Checked = True
                                NormalRadioButton.Focus()

                                NormalRadioButton.Select()

                            End If

                        Else
                            ' Reached when the switch to line was accepted or Linha is not
                            ' checked, and both cases use the line layout.
                            sTp = "L"
                        End If
                        Call AlterarVisualGrid(sTp)
                        Call VerificaCampo()
                    Case "QtdRadionButton"
                        sTp = "Q"
                        Call AlterarVisualGrid(sTp)
                        Call VerificaCampo()
                End Select

                ' Runs for every enabled sender, so field enabling always follows the final sTp.
                Call HabilitarCamposPorTabela(sTp)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NormalRadionButton_MouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' The selection column has a different index in the line and product layouts. A click in that
    ''' column is treated as F5.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutoDataGridView.CellContentClick
        Try
            If ProdutoDataGridView.RowCount > 0 Then
                Dim iColIndexe As Integer
                If LinhaRadioButton.Checked Then
                    iColIndexe = ColunasLinha.Sel
                Else
                    iColIndexe = Colunas.Sel
                End If
                ' Acts only when the clicked cell is in the selection column of a valid row.
                If ProdutoDataGridView.CurrentRow.Index >= 0 AndAlso ProdutoDataGridView.CurrentCell.ColumnIndex = iColIndexe Then
                    Call F5Button_Click(sender, New EventArgs)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RadioButton_Click(sender As Object, e As EventArgs) Handles CompraRadioButton.Click, NormalRadioButton.Click, PrecoFixoRadioButton.Click, LinhaRadioButton.Click, QtdRadionButton.Click
        Try
            ' Passes Nothing as the mouse arguments. The shared handler reads only Sender.
            NormalRadionButton_MouseClick(sender, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    Private Sub AlterarVisualGrid(sTipoGrid As String)
        ' Nothing is treated as empty, and the code is trimmed and upper-cased, so " q" behaves
        ' like "Q".
        sTipoGrid = If(sTipoGrid, "").Trim().ToUpper()
        If ProdutoDataGridView.Columns IsNot Nothing AndAlso ProdutoDataGridView.Columns.Count > 0 Then
            Select Case sTipoGrid
                Case "L"
                    'linha não tem ação
                    Exit Select
                Case "P"
                    If ProdutoDataGridView.Columns.Contains("Compre") Then
                        ProdutoDataGridView.Columns("Compre").Visible = False
                        ' Pague always mirrors Compre. Pague is only touched when Compre exists,
                        ' so both are expected together.
                        ProdutoDataGridView.Columns("Pague").Visible = ProdutoDataGridView.Columns("Compre").Visible
                    End If
                    Exit Select
                Case "Q"
                    If ProdutoDataGridView.Columns.Contains("Compre") Then
                        ProdutoDataGridView.Columns("Compre").Visible = True
                        ProdutoDataGridView.Columns("Pague").Visible = ProdutoDataGridView.Columns("Compre").Visible
                    End If
                    Exit Select
                Case Else

                    Exit Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Possibilita trocar a tabela de normal para linha, sem a necessidade de deletar a tabela e cria-la novamente
    ''' </summary>
    ''' <returns>Retorna se foi confirmada ou não a operação</returns>
    Private Function AlterarTipoTabelaLinha() As Boolean
        ' Starts as "grid has rows". While _bPreenche is set, this value is returned without a
        ' prompt: True with rows, False with an empty grid.
        Dim bRetorno As Boolean = (Me.ProdutoDataGridView.RowCount > 0)
        If Not _bPreenche Then
            ' An empty grid needs no confirmation. Clearing the columns drops the old layout so it
            ' can be rebuilt for lines.
            If Not bRetorno OrElse MessageBox.Show("Confirma Alteração de Tipo da Tabela ?" & vbNewLine & "Obs.: Essa Alteração Irá Limpar os Produtos/Linhas Selecionados", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Me.ProdutoDataGridView.Columns.Clear()
                bRetorno = True
            Else
                bRetorno = False
            End If
        End If
        Return bRetorno
    End Function


    Private Sub Ativa()
        Try
            ' Nothing changes while Tabela2TextBox is disabled.
            If Not Tabela2TextBox.Enabled Then

            Else
                ' Quantity tables leave the discount, Sim/Nao and e-commerce controls as they are.
                If Not QtdRadionButton.Checked Then
                    DescontoRadioButton.Enabled = True
                    SimRadioButton.Enabled = True
                    NaoRadioButton.Enabled = True

                    ' The e-commerce controls are enabled only when oeCommerce.Ativos has at least
                    ' one entry.
                    ComboBoxeCommerce.Enabled = oeCommerce.Ativos IsNot Nothing AndAlso
                                                    oeCommerce.Ativos.Count > 0
                    EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled

                    ' The increase field needs final-price mode and a combo index above 1.
                    ' SelectedIndex 2 enables it, while 0 or 1 disables it.
                    TextBoxECAcrescimo.Enabled = PrecoFinalRadioButton.Checked AndAlso
                            ComboBoxeCommerce.Enabled AndAlso
                            ComboBoxeCommerce.SelectedIndex > 1
                End If

                InicioMaskedTextBox.Enabled = True
                FinalMaskedTextBox.Enabled = True


                Call HabilitaLinha(LinhaRadioButton.Checked, False)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Ativa", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub AdicionarProdSel()
        Try

            ' When SelecaodeProdutos returns Nothing, only F4 runs.
            Dim dts As DataSet = SelecaodeProdutos()
            If Not dts Is Nothing Then
                FechaShowAndNull(_oMsg)
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Aguarde"
                _oMsg.Show(Me)
                _oMsg.Refresh()
                ' The grid's columns first, where none are drawn yet (a new table whose own selection was left empty).
                VerificaCampo()

                Dim CodProd As String = ""
                Dim dtProduto As New DataTable
                Dim bLiberar As Boolean = False
                ' A disabled grid is enabled for the fill and disabled again in the Finally block.
                If ProdutoDataGridView.Enabled = False Then
                    bLiberar = True
                    ProdutoDataGridView.Enabled = True

                End If
                ' Layout is suspended during the bulk fill and resumed in Finally even if a row
                ' fails.
                ProdutoDataGridView.SuspendLayout()
                Try
                    For i As Integer = 0 To dts.Tables.Count - 1
                        dtProduto = dts.Tables(i)
                        For j As Integer = 0 To dtProduto.Rows.Count - 1
                            ' Updates progress every 100 rows: j = 0, 100, 200 shows "Produto 1",
                            ' "Produto 101", "Produto 201" of the table's row count.
                            If j Mod 100 = 0 Then
                                _oMsg.lblMSG.Text = "Produto " & j + 1 & " de " & dtProduto.Rows.Count
                                _oMsg.lblMSG.Refresh()
                            End If
                            ' Rows for which VerificaProd returns True are skipped. CodProd keeps
                            ' the first code actually added.
                            If Not VerificaProd(dtProduto.Rows(j)("COD_PRODUTO")) Then

                                If CodProd = String.Empty Then
                                    CodProd = dtProduto.Rows(j)("COD_PRODUTO").ToString.Trim
                                End If
                                PreencheProduto(dtProduto.Rows(j), True)
                            End If
                        Next j


                    Next

                Catch ex As Exception
                    Throw
                Finally
                    ' _dtProduto is replaced with an empty table after every fill, whether or not
                    ' it failed.
                    _dtProduto = New DataTable

                    ' PreencheProdutoFim and F4 run only when at least one product was added.
                    If Not CodProd = String.Empty Then
                        PreencheProdutoFim(CodProd)
                    End If
                    ProdutoDataGridView.ResumeLayout()
                    If bLiberar Then
                        ProdutoDataGridView.Enabled = False
                        bLiberar = False
                    End If
                    If Not CodProd = String.Empty Then
                        F4Button_Click(Nothing, New EventArgs)
                    End If

                End Try
            Else
                F4Button_Click(Nothing, New EventArgs)
            End If

        Catch ex As Exception
            ' Prefixes the method name to the message. The outer Finally still closes the wait
            ' dialog.
            Throw New Exception("Erro AdicionaProdSel" & vbNewLine & ex.Message)

        Finally
            FechaShowAndNull(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Queues one delete per _dtProduto row for each target store. In multi-store mode the targets
    ''' are the stores from SelecionaLoja, and nothing is queued when Multiloja is checked. Two
    ''' stores and three products give six commands, and only the first has bIniciaWhile True.
    ''' </summary>
    Private Function DeletaProduto(ByRef sbComando As StringBuilder) As Boolean
        Dim bRetorno As Boolean
        Dim bIniciaWhile As Boolean = True

        Dim arrAux As New ArrayList
        Try
            If _dtProduto.Rows.Count > 0 Then
                If ProPublicas.bMultiloja Then
                    If Not MultilojaRadioButton.Checked Then
                        SelecionaLoja(arrAux, True)
                        If arrAux.Count > 0 Then
                            For c As Integer = 0 To arrAux.Count - 1
                                For l As Integer = 0 To _dtProduto.Rows.Count - 1
                                    ' Takes the quantities from _dtProduto's QTD_COMPRE and
                                    ' QTD_PAGUE and the billing date from drEmpresa.
                                    sbComando.AppendLine(CommandPromocao.DeletePromoProd(_dtProduto.Rows(l)("COD_PRODUTO").ToString, _drPromo("COD_PROMOCAO"), arrAux(c), bIniciaWhile, _dtProduto.Rows(l)("QTD_COMPRE"), _dtProduto.Rows(l)("QTD_PAGUE"), objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))))
                                    If bIniciaWhile Then
                                        bIniciaWhile = False
                                    End If

                                Next l
                            Next

                        End If
                    End If
                Else
                    For l As Integer = 0 To _dtProduto.Rows.Count - 1
                        sbComando.AppendLine(CommandPromocao.DeletePromoProd(_dtProduto.Rows(l)("COD_PRODUTO").ToString, _drPromo("COD_PROMOCAO"), ProPublicas.sCodLoja, bIniciaWhile, _dtProduto.Rows(l)("QTD_COMPRE"), _dtProduto.Rows(l)("QTD_PAGUE"), objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))))
                        If bIniciaWhile Then
                            bIniciaWhile = False
                        End If
                    Next

                End If

            End If

        Catch ex As Exception
            Throw New Exception("DeletaProduto" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Overload for one grid row iProd. It uses the COMPREANT and PAGUEANT cells as the quantities
    ''' for the delete.
    ''' </summary>
    Private Sub DeletaProduto(ByRef sbComando As StringBuilder, arrAux As ArrayList, iProd As Integer)
        Dim bIniciaWhile As Boolean
        Dim dt As New DataTable
        Try
            ' The flag is True only if the builder has no "DECLARE @MAX INT" yet, so repeated
            ' calls on one builder open the batch once.
            bIniciaWhile = (sbComando.ToString.IndexOf("DECLARE @MAX INT") < 0)
            If ProPublicas.bMultiloja Then
                If Not MultilojaRadioButton.Checked Then
                    SelecionaLoja(arrAux, True)
                    If arrAux.Count > 0 Then
                        _oComando.CommandText = String.Empty
                        For c As Integer = 0 To arrAux.Count - 1

                            sbComando.AppendLine(CommandPromocao.DeletePromoProd(ProdutoDataGridView.Rows(iProd).Cells("CODIGO").Value, _drPromo("COD_PROMOCAO"), arrAux(c), bIniciaWhile, ProdutoDataGridView.Rows(iProd).Cells("COMPREANT").Value, ProdutoDataGridView.Rows(iProd).Cells("PAGUEANT").Value, objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))))
                            If bIniciaWhile Then
                                bIniciaWhile = False
                            End If

                        Next

                    Else
                        ' With no store selected, no delete is queued, but UpdatePromo "B" is
                        ' still appended below.
                        MessageBox.Show(Me, "Não Existe Loja Selecionada Para Deleção de Produtos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    ' With Multiloja checked, a delete is queued for every store returned by
                    ' CommandPromocao.Empresas, using the trimmed COD_LOJA.
                    _oComando.CommandText = CommandPromocao.Empresas
                    If _oAdo.GenericReadSql(dt, _oComando, "Empresa", Nothing, True) Then
                        For i As Integer = 0 To dt.Rows.Count - 1
                            sbComando.AppendLine(CommandPromocao.DeletePromoProd(ProdutoDataGridView.Rows(iProd).Cells("CODIGO").Value, _drPromo("COD_PROMOCAO"), dt.Rows(i)("COD_LOJA").TRIM, bIniciaWhile, ProdutoDataGridView.Rows(iProd).Cells("COMPREANT").Value, ProdutoDataGridView.Rows(iProd).Cells("PAGUEANT").Value, objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))))
                            If bIniciaWhile Then
                                bIniciaWhile = False
                            End If

                        Next

                    End If
                End If

            Else
                sbComando.AppendLine(CommandPromocao.DeletePromoProd(ProdutoDataGridView.Rows(iProd).Cells("CODIGO").Value, _drPromo("COD_PROMOCAO"), Trim(ProPublicas.sCodLoja), bIniciaWhile, ProdutoDataGridView.Rows(iProd).Cells("COMPREANT").Value, ProdutoDataGridView.Rows(iProd).Cells("PAGUEANT").Value, objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))))
            End If

            ' UpdatePromo with "B" is appended after every branch, including those that queued no
            ' delete.
            sbComando.AppendLine(CommandPromocao.UpdatePromo("B", _drPromo("COD_PROMOCAO"), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, 0, String.Empty))

        Catch ex As Exception
            Throw New Exception("DeletaProduto" & vbNewLine & ex.Message)

        End Try
    End Sub

End Class
