' Handles the keyboard and grid events of an inventory-count form. A catalog number is entered,
' its pages are loaded, and the products on a page are counted in a grid whose cells are addressed
' by the Colunas enum. Enter moves through the quantity, minimum and demand boxes, checks the
' quantity, marks the row's SEL cell, can open the lot screen and then moves to the next row. The
' form-level handler maps F9 and F12 to whichever button of each pair is enabled, and uses _bAlt
' so that Alt followed by P toggles the product-code box. A timer starts the Backup thread again
' each time the previous one has ended, and THGenericReadSql runs a data read on a worker thread
' while the caller waits.
Imports System.Threading
Imports System.Data
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown and enabled only after a catalog loads with an enabled page list and the permission
    ''' check succeeds; an empty catalog box hides and disables it again.
    ''' </summary>
    Public WithEvents ExcluirButton As System.Windows.Forms.Button
    ''' <summary>
    ''' Each tick runs TimerBkp_Tick, which starts a new Backup thread only when the previous one is
    ''' no longer alive.
    ''' </summary>
    Private WithEvents TimerBkp As System.Windows.Forms.Timer

    ''' <summary>
    ''' One movement line per product, holding quantities, prices and fiscal codes; the inline notes
    ''' give each field's meaning.
    ''' </summary>
    Public Structure strItensMov
        Dim dEsqInf As Decimal         'Quantidade Informada
        Dim dEstAnt As Decimal         'Quantidade Anterior
        Dim dVlrItem As Decimal        'Valor do Item
        Dim dVlrPmu As Decimal         'Valor do Pmu
        Dim dVlrCmp As Decimal         'Valor da Compra
        Dim dQtdEmb As Decimal         'Qtdade Embalagem
        Dim dPertri As Decimal         'Percentual de Tributação
        Dim dPerSit As Decimal         'Percentual de Situação Tributária
        Dim dQtaped As Decimal         'Quantidade Pedido
        Dim dQtdMov As Decimal         'Quantidade Movimentada
        Dim dVlrIpi As Decimal         'Valor do Ipi
        Dim dVlrLiq As Decimal         'Valor Liquido
        Dim dDemInf As Decimal         'Demanda Informada
        Dim dEstMin As Decimal         'Quantidade Minima
        Dim dEstInv As Decimal         'Estoque do Inventario
        Dim sCodProd As String         'Codigo do Produto
        Dim sDscProd As String         'Descrição do Produto
        Dim sFlgMov As String          'Flag de Movimentação
        Dim sClafis As String          'Clasificação Fiscal
        Dim sNroCfop As String         'Número Cfop de Destino
        Dim sCodTri As String          'Código de Tributação
        Dim sCodUni As String          'Código da Unidade
        Dim sCodSit As String          'Codigo de Situação Tributária
        Dim sCodMva As String          'Código do Mva
        Dim sCodOrigem As String       'Código da Origem
        Dim sCodPis As String          'Codigo do PIS
        Dim sCodCfs As String          'Codigo de Cofins
        Dim sFlgPis As String          'Flag Pis
        Dim sFlgCfs As String          'Flag Cofins
        Dim sFlgCtrl As String         'Flag de Codigo de Controle Especial
        Dim sFlgOpe As String          'Flag Operador
        Dim iIdeSeq As Integer         'Numero Sequencial
    End Structure

    ''' <summary>
    ''' Stock summary per product, with counted and minimum quantities plus sequence and page
    ''' numbers.
    ''' </summary>
    Public Structure StrEstoque
        Dim sCodProd As String
        Dim sDscProd As String
        Dim dQtdEst As Decimal
        Dim dQtdInf As Decimal
        Dim dQtdEstMin As Decimal
        Dim iNroSeq As Integer
        Dim iPage As Integer
    End Structure

    ''' <summary>
    ''' Lot data for a product; manufacture and expiry dates are held as strings, and iIdeSeq links
    ''' the lot to a sequence number.
    ''' </summary>
    Public Structure strLote
        Dim dQtaLote As Decimal
        Dim sCodProd As String
        Dim sDtaFab As String
        Dim sDtaVen As String
        Dim sNroLote As String
        Dim iIdeSeq As Integer
    End Structure

    Delegate Sub _MSG(ByVal sMsg As String)
    Delegate Sub _GravaPrd()

    ''' <summary>
    ''' Cell indexes of ProdutoDataGridView, which the handlers read and write through these values.
    ''' The order must match the grid's column order; for example, SEL = 36 is the selection cell
    ''' that F5 and F6 change.
    ''' </summary>
    Public Enum Colunas
        COD_PRODUTO = 0
        DSC_PRODUTO = 1
        DSC_FABRICANTE = 2
        DSC_ATRIBUTO1 = 3
        DSC_ATRIBUTO2 = 4
        DSC_ENDERECO = 5
        QTD_INFORMADA = 6
        QTD_ESTOQUE_ANT = 7
        STS_INV_PRODUTO = 8
        QTD_DIFERENCA = 9
        NRO_SEQ = 10
        QTD_ESTOQUE_ATUAL = 11
        QTD_ESTOQUE_MINIMO = 12
        QTA_DEMANDA_INFORMADA = 13
        VLR_VENDA = 14
        VLR_COMPRA = 15
        VLR_PMU = 16
        QTD_EMBALAGEM = 17
        DSC_CLASSIFICACAO = 18
        COD_UNIDADE = 19
        IDE_CFOP = 20
        VLR_IPI = 21
        COD_TRIBUTACAO = 22
        COD_SITUACAO = 23
        PER_TRIBUTACAO = 24
        PER_SITUACAO = 25
        COD_MVA = 26
        COD_ORIGEM = 27
        COD_COFINS = 28
        FLG_COFINS = 29
        COD_PIS = 30
        FLG_PIS = 31
        FLG_CONTROLE = 32
        INT_CODIGO = 33
        QTD_FINAL = 34
        QTD_ESTOQUE = 35
        SEL = 36
    End Enum

    ''' <summary>
    ''' Entry modes, numbered from 1.
    ''' </summary>
    Public Enum TipoDigitacao
        Simples = 1
        Multipla = 2
    End Enum

    Delegate Sub _BkpTimer(ByVal bTimer As Object)

    ''' <summary>
    ''' Enter with a catalog number loads its pages through CarregaPagina. If the page list is then
    ''' enabled, focus goes there and the delete button is offered when
    ''' Permissao.Autoriza_Modulo_Funcao grants module 0 to the current user and store. Otherwise
    ''' F12Button_Click runs at once. An empty box sends F4 to the active control and hides the
    ''' delete button.
    ''' </summary>
    Private Sub CatalogoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CatalogoTextBox.KeyDown
        Dim bAutoriza As Boolean
        Dim sMsgAutoriza As String = ""
        Try
            If e.KeyValue = Keys.Enter Then
                If Me.CatalogoTextBox.Text <> "" Then
                    CarregaPagina()
                    If Me.PaginaComboBox.Enabled = True Then
                        Me.PaginaComboBox.Select()
                        bAutoriza = Permissao.Autoriza_Modulo_Funcao(0, sUser, sCodLoja, GenericCommand.GenericConnection, True, sMsgAutoriza, False)
                        If bAutoriza = True Then
                            Me.ExcluirButton.Visible = True
                            Me.ExcluirButton.Enabled = True
                        End If
                    Else
                        Call F12Button_Click(sender, New System.EventArgs)
                    End If
                Else
                    SendKeys.Send("{F4}")
                    Me.ExcluirButton.Visible = False
                    Me.ExcluirButton.Enabled = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CatalogoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs _oAdo.GenericReadSql on a new thread, and Join blocks until it ends, so to the caller
    ''' the read is synchronous. The result is True only when the read reports success and returns
    ''' at least one row; a successful read with no rows gives False.
    ''' </summary>
    Private Function THGenericReadSql(ByRef dtDados As DataTable, _
                                      ByVal oCommand As GenericCommand, _
                                      ByVal sTableName As String, _
                                      Optional ByRef retorno As Exception = Nothing, _
                                      Optional ByVal bTimer As Boolean = True) As Boolean

        Dim _dtDados As New DataTable
        Dim _thBackup As Thread

        Dim bRet As Boolean
        Dim _windowactionRetorno As New Exception

        bRet = False
        _dtDados = New DataTable

        Try
            ' The lambda writes bRet and fills _dtDados, both captured from this method. This
            ' local _thBackup is separate from the backup thread that TimerBkp_Tick uses.
            _thBackup = New Thread(Sub() bRet = _oAdo.GenericReadSql(_dtDados, oCommand, sTableName, _windowactionRetorno, bTimer))
            _thBackup.Start()
            _thBackup.Join()

            bRet = bRet AndAlso _dtDados.Rows.Count > 0
        Catch eO As Exception
            ' On any error the outputs become an empty table and a new Exception, so the caller
            ' sees only the False result.
            bRet = False
            _dtDados = New DataTable
            _windowactionRetorno = New Exception
        Finally
            ' Runs in Finally, so both ByRef outputs are assigned on every path and are never
            ' Nothing after a call.
            dtDados = _dtDados
            retorno = _windowactionRetorno
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Enter looks up the typed text with PesquisaProduto, then searches only the rows of the
    ''' current page for the code it returns. A numeric entry counts as a scan: it adds 1 to the
    ''' quantity (2 becomes 3), saves through AtualizaGrid(False) and returns focus to the code box
    ''' for the next item. Non-numeric text only moves to the row and puts focus in the quantity box
    ''' for manual entry.
    ''' </summary>
    Private Sub CodProdutoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodProdutoTextBox.KeyDown
        Dim RowGrid As DataGridViewRow
        Dim sCodigoProd As String = String.Empty
        Dim iLinha As Integer
        Dim bEncontrou As Boolean = False
        Dim bCompleta As Boolean = True

        Try
            If e.KeyValue = Keys.Enter Then
                sCodigoProd = Me.CodProdutoTextBox.Text.Trim()
                If Not objAUX.TestNumero(sCodigoProd) Then
                    sCodigoProd = PesquisaProduto(sCodigoProd)
                    bCompleta = False
                Else
                    sCodigoProd = PesquisaProduto(sCodigoProd)
                    bCompleta = True
                End If

                If sCodigoProd <> String.Empty Then
                    For iLinha = 0 To Me.ProdutoDataGridView.Rows.Count - 1
                        RowGrid = Me.ProdutoDataGridView.Rows(iLinha)

                        ' The first matching row wins, and Exit For stops the search there.
                        If sCodigoProd = RowGrid.Cells(Colunas.COD_PRODUTO).Value Then
                            ' Moving CurrentCell can raise SelectionChanged, which also refills
                            ' the fields and totals.
                            Me.ProdutoDataGridView.CurrentCell = Me.ProdutoDataGridView.Rows(iLinha).Cells(1)
                            PreencheCampos()
                            If bCompleta = True Then
                                _bSalva = True
                                ' The increment is applied to the value PreencheCampos just loaded
                                ' for this row, so the scan adds to the existing count.
                                Me.QtdTextBox.Text = Convert.ToDecimal(CDbl(Me.QtdTextBox.Text) + 1)
                                Me.QtdTextBox.Text = objAUX.FormatDec(Me.QtdTextBox.Text, ProPublicas.iCasasQtd, True)
                                Call AtualizaGrid(False)
                                Me.CodProdutoTextBox.Focus()
                                Me.CodProdutoTextBox.Select()
                                Me.CodProdutoTextBox.SelectAll()
                            Else
                                Me.QtdTextBox.Focus()
                                Me.QtdTextBox.Select()
                                Me.QtdTextBox.SelectAll()
                            End If
                            bEncontrou = True
                            Exit For
                        End If
                        RowGrid = Nothing
                    Next
                End If

                ' The box then shows the code PesquisaProduto returned, which may differ from what
                ' was typed.
                If bEncontrou = False Then
                    MessageBox.Show(Me, "Não foi Possível Encontrar o Código Digitado nesta Página !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CodProdutoTextBox.Text = sCodigoProd
                    CodProdutoTextBox.SelectAll()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodProdutoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Passes each keystroke to FormatVal.Valor with the configured number of quantity decimals.
    ''' </summary>
    Private Sub DemTextBox_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles DemTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, Me.DemTextBox, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DemTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared key handler for the grid and the three entry boxes. Enter in MinTextBox goes to
    ''' DemTextBox. Enter in QtdTextBox must pass VerificaQtd, then marks the row's SEL cell; if
    ''' MinTextBox is enabled, it stops there so minimum and demand can be typed. Every other path
    ''' reaches the optional lot screen and NavegaGrid "P". Up and Down navigate without the lot
    ''' step and set Handled. F5 and F6 act only when the SEL column is visible, which is checked on
    ''' row 0.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutoDataGridView.KeyDown, QtdTextBox.KeyDown, MinTextBox.KeyDown, DemTextBox.KeyDown
        Dim iLinha As Integer = -1
        Dim DrResult As DialogResult = Nothing
        Dim oMensagens As New SMessages
        Dim bPrd As Boolean
        Try
            ' Cleared on every key press, before any branch runs.
            _bSel = False
            _iSel = -1

            Select Case e.KeyValue
                Case Keys.Enter
                    ' Late-bound name check. The grid and DemTextBox fall through to the lot and
                    ' next-row steps.
                    Select Case sender.name
                        Case "MinTextBox"
                            Me.DemTextBox.Focus()
                            Me.DemTextBox.SelectAll()
                            Exit Sub
                        Case "QtdTextBox"

                            bPrd = VerificaQtd()

                            If bPrd = False Then Exit Sub
                            Me.ProdutoDataGridView.Rows(Me.ProdutoDataGridView.CurrentRow.Index).Cells(Colunas.SEL).Value = True

                            If MinTextBox.Enabled = True Then
                                Me.MinTextBox.Focus()
                                Me.MinTextBox.SelectAll()
                                Exit Sub
                            End If
                    End Select

                    If VencCheckBox.Checked = True Then
                        Call TelaLote()
                    End If

                    Call NavegaGrid(sender, "P", True)
                Case Keys.Up
                    Call NavegaGrid(sender, "A", False)
                    e.Handled = True
                Case Keys.Down
                    Call NavegaGrid(sender, "P", False)
                    e.Handled = True
                Case Keys.F5
                    If Me.ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible = True Then
                        iLinha = Me.ProdutoDataGridView.CurrentRow.Index
                        Me.ProdutoDataGridView.Rows(iLinha).Cells(Colunas.SEL).Value = Not Me.ProdutoDataGridView.Rows(iLinha).Cells(Colunas.SEL).Value
                    End If
                Case Keys.F6
                    If Me.ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible = True Then
                        ' The three custom labels map to OK, Yes and No. OK marks all rows, Yes
                        ' unmarks all, and No, the default, does nothing.
                        DrResult = oMensagens.SvMsgBox(CStr("Atenção"), CStr("Selecione a Opção:"), MessageBoxIcon.Information, "OK;Yes;No;", "Marca Todos;Desmarca Todos;Cancela;", Me, DialogResult.No, ContentAlignment.MiddleCenter)
                        Select Case DrResult
                            Case DialogResult.OK
                                Call MarcaProduto(True)
                            Case DialogResult.Yes
                                Call MarcaProduto(False)
                        End Select
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' F9 and F12 each try the main button first and then its alternative, and do nothing if
    ''' neither is enabled. Keys.Menu is Alt. Every other key clears _bAlt, so Alt must be pressed
    ''' just before P. P toggles CodProdutoTextBox only when the grid has rows: enabled with a red
    ''' AtalhoLabel, or disabled with a black label and focus returned to the quantity box.
    ''' </summary>
    Private Sub FormInv001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    If Me.F9Button.Enabled = True Then
                        Call F9Button_Click(sender, New System.EventArgs)
                    Else
                        If Me.F9SairButton.Enabled = True Then
                            Call F9SairButton_Click(sender, New System.EventArgs)
                        End If
                    End If
                    _bAlt = False
                Case Keys.F12
                    If Me.F12Button.Enabled = True Then
                        Call F12Button_Click(sender, New System.EventArgs)
                    Else
                        If Me.F12ConfirmaButton.Enabled = True Then
                            Call F12ConfirmaButton_Click(sender, New System.EventArgs)
                        End If
                    End If
                    _bAlt = False
                Case Keys.Menu
                    _bAlt = True
                Case Keys.P
                    If (_bAlt = True) AndAlso (Me.ProdutoDataGridView.Rows.Count > 0) Then
                        If Not CodProdutoTextBox.Enabled Then
                            Me.CodProdutoTextBox.Enabled = True
                            Me.AtalhoLabel.ForeColor = Color.Red
                            Me.CodProdutoTextBox.Focus()
                            Me.CodProdutoTextBox.Select()
                            Me.CodProdutoTextBox.SelectAll()
                        Else
                            Me.AtalhoLabel.ForeColor = Color.Black
                            Me.CodProdutoTextBox.Enabled = False
                            Me.QtdTextBox.Focus()
                            Me.QtdTextBox.Select()
                            Me.QtdTextBox.SelectAll()
                        End If
                    End If
                    _bAlt = False
                Case Else
                    _bAlt = False
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInv001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub MinTextBox_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinTextBox.KeyPress
        Try
            Call FormatVal.Valor(e, Me.MinTextBox, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter with a page chosen enables F12Button and runs its click; an empty page sends F4.
    ''' Escape resets the screen through IniciaTela.
    ''' </summary>
    Private Sub PaginaComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PaginaComboBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    If Trim(Me.PaginaComboBox.Text) <> "" Then
                        F12Button.Enabled = True
                        Call F12Button_Click(sender, New System.EventArgs)
                    Else
                        SendKeys.Send("{F4}")
                    End If
                Case Keys.Escape
                    IniciaTela()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PaginaComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Swallows Tab so the grid does not move to another cell; Enter_KeyDown handles the grid's
    ''' other keys.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutoDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Tab
                    e.Handled = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub QtdTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles QtdTextBox.KeyPress
        Try

            ' After formatting, any keystroke sets _bSalva to mark the quantity as changed.
            Call FormatVal.Valor(e, Me.QtdTextBox, False, ProPublicas.iCasasQtd)
            _bSalva = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lets through only digits and control characters such as Backspace; everything else is
    ''' discarded by setting Handled.
    ''' </summary>
    Private Sub SomenteNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CatalogoTextBox.KeyPress, PaginaComboBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SomenteNum_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the quantity. Text with a comma uses a comma decimal and dot grouping, so "1.234,5"
    ''' gives 1234.5; other text goes through Convert.ToDecimal with the current culture. Values
    ''' above 99999 are capped and written back to the box. Values above 100 need confirmation, and
    ''' No resets the box to zero and returns False. Errors are rethrown with the method name added,
    ''' for the caller's catch to show.
    ''' </summary>
    Private Function VerificaQtd() As Boolean
        Dim dQtd As Decimal = 0
        Try
            VerificaQtd = False
            If Me.QtdTextBox.Text.IndexOf(",") >= 0 Then
                Dim nfiQtd As New System.Globalization.NumberFormatInfo
                nfiQtd.NumberDecimalSeparator = ","
                nfiQtd.NumberGroupSeparator = "."
                dQtd = Decimal.Parse(Me.QtdTextBox.Text, System.Globalization.NumberStyles.Number, nfiQtd)
            Else
                dQtd = Convert.ToDecimal(Me.QtdTextBox.Text)
            End If

            ' For example, 150000 becomes 99999, and because that is still above 100 the user is
            ' asked to confirm.
            If dQtd > 99999 Then
                dQtd = 99999
                Me.QtdTextBox.Text = objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True)
            End If

            If dQtd > 100 Then
                If MessageBox.Show(Me, "Valor Digitado " & objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True) & ". Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Me.QtdTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
                    Me.QtdTextBox.SelectAll()
                    Exit Function
                End If
            End If
            VerificaQtd = True
        Catch ex As Exception
            Throw New Exception("Erro VerificaQtd" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Keeps at most one Backup thread alive at a time. IsBackground lets the process exit without
    ''' waiting for it. The catch sets the timer to enabled so ticks continue after an error.
    ''' </summary>
    Private Sub TimerBkp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerBkp.Tick
        Try
            ' The field must already hold a thread before the first tick, or IsAlive throws and
            ' only the catch runs.
            If Not _thBackup.IsAlive Then
                _thBackup = New Threading.Thread(AddressOf Backup)
                _thBackup.IsBackground = True
                _thBackup.Start()
            End If
        Catch ex As Exception
            TimerBkp.Enabled = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' On each tick, processes pending window messages and repaints the form; errors are ignored.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Application.DoEvents()

            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Selecting all on focus means typing replaces the quantity instead of appending to it.
    ''' </summary>
    Private Sub QtdTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles QtdTextBox.GotFocus
        Try
            Me.QtdTextBox.Select()
            Me.QtdTextBox.SelectAll()


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while _dtInvPrd is empty. Otherwise it refills the fields and totals for the
    ''' new row, and runs the lot checkbox handler again so the lot data follows the selection.
    ''' </summary>
    Private Sub ProdutoDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoDataGridView.SelectionChanged
        Try
            If _dtInvPrd.Rows.Count = 0 Then Exit Sub
            PreencheCampos()
            AtualizaTotais()
            If VencCheckBox.Checked = True Then Call VencCheckBox_CheckedChanged(sender, New System.EventArgs)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When any of the three boxes is left, FormatVal.Valor runs with no key event and True,
    ''' applying final formatting to the whole text.
    ''' </summary>
    Private Sub ValidaCasas_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles QtdTextBox.Validated, MinTextBox.Validated, DemTextBox.Validated
        Try
            Call FormatVal.Valor(Nothing, CType(sender, System.Windows.Forms.TextBox), True, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidaCasas_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
