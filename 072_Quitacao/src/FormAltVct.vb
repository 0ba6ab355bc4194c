' Lets the user pick one sale from a grid handed to the form and rewrite it as several
' installments, either as separate bill titles or as separate sale records. Pressing Enter in the
' sale box finds the grid row, selects it and fills the screen. F12 splits that row's value with
' Calculo, asks for confirmation and passes the two resulting amounts to GravaAlteracao. F9 closes
' the form, asking first if the screen differs from the last snapshot built by Lertela, which is
' taken on load and again after each successful lookup. The writes read whichever grid row is
' selected, and the lookup is what sets it.
Imports Conexao.GenericCommand
Imports Auxiliares.Auxiliar
Imports ClassNota
Imports Auxiliares.SStrings
Imports Auxiliares.Data
Imports TorneRia.Publicas
Imports Conexao
Imports Almevik
Imports Auxiliares

Public Class FormAltVct

#Region "*********************** Declaração de Variaveis ***********************"
    ''' <summary>
    ''' _sConte holds the screen snapshot from load or the last lookup; sConts is filled by F9 to
    ''' compare against it.
    ''' </summary>
    Private _sConte, sConts As String
    Private _oAux As New Auxiliar
    Private _oSfiles As New SStrings
    ''' <summary>
    ''' Calculo's result: index 0 is the first installment's amount, index 1 the amount of every
    ''' other installment.
    ''' </summary>
    Private _arrParcelas As New ArrayList
    Private _oData As New Data
    ''' <summary>
    ''' _bAlterar is reset on load, set True after a confirmed F12 and set False when F12 catches an
    ''' error. _bAchaVenda only lives during one lookup in VendaTextBox_Keypress.
    ''' </summary>
    Public _bAlterar, _bAchaVenda As Boolean
    Private _oFuncao As New TorneRia.SFuncoes
    ''' <summary>
    ''' Starts as an empty grid. The lookups and writes read its columns coluna1 (sale number),
    ''' coluna2 (value), coluna4 (sale date), COD_CLIENTE, COD_CONSUMIDOR, COD_LOJA and TIPO, so a
    ''' grid with those columns must be assigned before the form is used.
    ''' </summary>
    Public _dgvVenda As New DataGridView
#End Region

#Region "*********************** Declaração da Classe ADO ***********************"
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Passed to ClassFuncao.AtualizaVenda in title mode, which leaves SQL in its CommandText;
    ''' GravaAlteracao reads that text back.
    ''' </summary>
    Public _oComando As New Conexao.GenericCommand
#End Region

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        ' Compares the current sale number and installment count with the snapshot; the date box
        ' is not part of it, so changing only the date closes without asking.
        Lertela(sConts)
        If _sConte <> sConts Then
            ' Answering Yes closes the form and No keeps it open; nothing is written here either
            ' way.
            If MessageBox.Show("Confirma Alteração ?", "Atenção",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                               MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                Me.Close()
            Else
                Exit Sub
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            ' Val reads leading digits and yields 0 for empty text, so an empty box stops here.
            If Val(ParcelaTextBox.Text) <= 0 Then
                MessageBox.Show("Parcela Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ParcelaTextBox.Select()
                Exit Sub
            End If
            ' Only counts above one reach the split; a count of one passes the check above but
            ' writes nothing and leaves the form open.
            If Val(ParcelaTextBox.Text) > 1 Then
                ' With no selected row, SelectedRows(0) throws and the Catch below shows the
                ' message.
                _arrParcelas = Calculo(_dgvVenda.SelectedRows(0).Cells("coluna2").Value, Val(ParcelaTextBox.Text))
                If _arrParcelas.Count > 0 Then
                    ' The amount shown is the first installment, which carries any rounding
                    ' remainder.
                    If MessageBox.Show("Confirma Alteração da Venda " & VendaTextBox.Text & _
                                       " Para " & ParcelaTextBox.Text & " Parcelas De  R$ " & _oAux.FormatDec(_arrParcelas(0).ToString, 2, True) & "?", _
                                       "Atenção", _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                        ' Val only accepts a period as decimal separator, so the comma produced by
                        ' a comma-culture ToString is replaced first; "33,34" would otherwise read
                        ' as 33.
                        GravaAlteracao(Val(ParcelaTextBox.Text), New Decimal(Val(Val(_arrParcelas(0).ToString.Replace(",", ".")))), _
                                       New Decimal(Val(Val(_arrParcelas(1).ToString.Replace(",", ".")))), _dgvVenda.SelectedRows(0).Cells("coluna1").Value)
                        ' GravaAlteracao catches most of its own errors, so this flag means the user
                        ' confirmed, not that every row was written.
                        _bAlterar = True
                        ' The dialog ends through its DialogResult: Mono refuses its Close while the
                        ' confirmation box that just ended is still the active modal form.
                        Me.DialogResult = DialogResult.OK
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            _bAlterar = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns two amounts whose total over iParcela installments equals dValor: the
    ''' per-installment value after Trunca and FormatDec, and a first installment that adds back
    ''' what that rounding lost. Any exception, including division by a zero count, gives an empty
    ''' list, which F12 treats as nothing to write.
    ''' </summary>
    Private Function Calculo(ByVal dValor As Decimal, ByVal iParcela As Integer, Optional ByVal iCasas As Integer = 2) As ArrayList
        Dim arrcal As New ArrayList
        Dim dValorEspecial As Decimal = 0
        Dim dValorNormal As Decimal = 0
        Try
            dValorNormal = dValor / iParcela
            dValorNormal = _oAux.Trunca(dValorNormal, 2)
            dValorNormal = _oAux.FormatDec(dValorNormal.ToString, iCasas, True)
            ' For 100 in 3, if the per-installment value comes back as 33.33, the first is 33.33 +
            ' (100 − 99.99) = 33.34, and 33.34 + 2 × 33.33 = 100.
            dValorEspecial = dValorNormal + (dValor - (iParcela * dValorNormal))
            dValorEspecial = _oAux.FormatDec(dValorEspecial.ToString, iCasas, True)
            'parcelas ESPECIAIS
            For i As Integer = 0 To 1
                If i = 0 Then
                    arrcal.Add(dValorEspecial)
                Else
                    arrcal.Add(dValorNormal)
                End If
            Next
            Return arrcal
        Catch ex As Exception
            Return New ArrayList
        End Try
    End Function

    Private Sub FormAltVct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            VendaTextBox.Select()
            ' Baseline for F9's change check, taken before anything is typed.
            Lertela(_sConte)
            _bAlterar = False
            _bAchaVenda = False
            ' Title mode is the default; GravaAlteracao branches on these two radio buttons.
            TituloRadioButton.Checked = True
            VendaRadioButton.Checked = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormAltVct_Load",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the new installments for the selected sale in the mode chosen by the radio buttons.
    ''' Pvalor is the first installment's amount and Svalor that of the rest; Iparcelas drives both
    ''' loops. Most errors are shown here and swallowed; only SQL errors other than key violations
    ''' reach the caller.
    ''' </summary>
    Private Sub GravaAlteracao(ByVal Iparcelas As Integer, ByVal Pvalor As Decimal, ByVal Svalor As Decimal, ByVal NroVenda As String)
        Dim oTitulo As New TorneRia.Publicas.Titulo
        Dim sNroTitulo As String = String.Empty
        Dim sSqlQuita As String = String.Empty
        Dim sData As String = String.Empty
        Dim oComando As New Conexao.GenericCommand
        Dim oDta As New Data


        Try
            If TituloRadioButton.Checked = True Then
                oTitulo.codCliente = _dgvVenda.SelectedRows(0).Cells("COD_CLIENTE").Value
                oTitulo.CodConsumidor = _dgvVenda.SelectedRows(0).Cells("COD_CONSUMIDOR").Value
                ' Set once, so every title in this run shares the same generation time.
                oTitulo.dtaGeracao = Date.Now
                oTitulo.codEstTit = "T"
                oTitulo.codLojaGeracao = drEmpresa.Item("COD_LOJA")
                oTitulo.dtaPgt = DBNull.Value
                oTitulo.flagAtualizado = "N"
                oTitulo.NroTituloGerado = DBNull.Value
                oTitulo.observacao = "Alterado Pelo Usuário " & sUser
                oTitulo.Statustitulo = "A"
                ' Overwritten per installment inside the loop.
                oTitulo.valorTotal = DBNull.Value
                oTitulo.ValorAcrescimo = 0
                oTitulo.ValorDesconto = 0
                oTitulo.valorEncargo = 0
                oTitulo.ValorJuros = 0
                oTitulo.valorPgt = DBNull.Value

                ' Title mode updates the sale's status first; if AtualizaVenda returns False no
                ' title is written.
                If ClassFuncao.AtualizaVenda(_dgvVenda.SelectedRows(0).Cells("coluna1").Value, _
                                 _dgvVenda.SelectedRows(0).Cells("coluna4").Value, _
                                 _dgvVenda.SelectedRows(0).Cells("COD_LOJA").Value, "T", _
                                 _dgvVenda.SelectedRows(0).Cells("TIPO").Value, _
                                 _oComando) Then
                    ' AtualizaVenda only adds the sale's new status to _oComando's text, so it goes with
                    ' the first installment's statements.
                    sSqlQuita = _oComando.CommandText
                    ' oTitulo is reused, so each pass overwrites number, due date and value before
                    ' GravaTitulo.
                    For i As Integer = 0 To Iparcelas - 1

                        ' The string is seeded with the client code before GeraNroTitulo; whatever
                        ' it holds afterwards becomes this title's number.
                        sNroTitulo = oTitulo.codCliente
                        GeraNroTitulo(sNroTitulo, Conexao.GenericCommand.GenericConnection)
                        oTitulo.nroTitulo = sNroTitulo
                        sData = _dgvVenda.SelectedRows(0).Cells("coluna4").Value
                        ' Due dates step one month from the sale date: installment 1 falls on the
                        ' sale date, installment 2 a month later, and so on.
                        oTitulo.dtaVenc = DateAdd(DateInterval.Month, i * 1, oDta.CToD(sData))
                        If i = 0 Then
                            oTitulo.valorTotal = Pvalor
                        Else
                            oTitulo.valorTotal = Svalor
                        End If
                        ' GravaTitulo gets the total count and the 1-based installment number. If
                        ' it returns False on the first pass, sSqlQuita keeps the sale update text
                        ' and the next written installment sends it without the Inserir_Quitacao
                        ' text, which is only added on pass 0.
                        If GravaTitulo(oTitulo, Iparcelas, i + 1) = True Then

                            If i = 0 Then
                                ' Only the first installment links the sale to its settlement,
                                ' using that first title's number.
                                sSqlQuita += TorneRia.ComandoTxt.Inserir_Quitacao(_dgvVenda.SelectedRows(0).Cells("COD_CLIENTE").Value, _
                                                                         _dgvVenda.SelectedRows(0).Cells("coluna1").Value, _
                                                                         _dgvVenda.SelectedRows(0).Cells("COD_LOJA").Value, _
                                                                         oDta.CToST(_dgvVenda.SelectedRows(0).Cells("coluna4").Value), _
                                                                         oTitulo.nroTitulo)
                            End If

                            sSqlQuita += TorneRia.ComandoTxt.Grava_Titulo_Venda()

                            ' The same command object serves every pass, so the previous pass's
                            ' parameters are cleared before the new set.
                            oComando.Parameters.Clear()
                            oComando.CommandText = sSqlQuita
                            oComando.Connection = Conexao.GenericCommand.GenericConnection
                            ' Cleared so later passes send only Grava_Titulo_Venda.
                            sSqlQuita = String.Empty
                            Dim dDta As Date = New Date
                            Dim sDta As String = String.Empty
                            ' Here the cell value is converted straight to Date, unlike the CToD
                            ' string conversion used for the due date, so the cell must hold
                            ' something convertible to Date.
                            dDta = _dgvVenda.SelectedRows(0).Cells("coluna4").Value
                            sDta = oDta.DToST(dDta, False)

                            With oComando.Parameters
                                .AddWithValue("@codConsumidor", oTitulo.CodConsumidor)
                                .AddWithValue("@codCliente", oTitulo.codCliente)
                                .AddWithValue("@nroTitulo", oTitulo.nroTitulo)
                                .AddWithValue("@dtaGeracaoTitulo", oTitulo.dtaGeracao)
                                .AddWithValue("@codLoja", _dgvVenda.SelectedRows(0).Cells("COD_LOJA").Value)
                                .AddWithValue("@nroVenda", NroVenda)
                                .AddWithValue("@dtaHraVenda", sDta)
                            End With
                            ' The result is not checked; a failed installment does not stop the
                            ' loop.
                            _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                        End If
                    Next
                End If
            ElseIf VendaRadioButton.Checked = True Then
                ' Sale mode: installment 1 rewrites the existing sale, the others are inserted as
                ' new sales.
                Dim dData As New Date
                oComando.Connection = Conexao.GenericCommand.GenericConnection
                dData = _dgvVenda.SelectedRows(0).Cells("coluna4").Value

                For i = 0 To Iparcelas - 1
                    If i = 0 Then

                        oComando.Parameters.Clear()
                        With oComando.Parameters
                            .AddWithValue("@CODCLIENTE", _dgvVenda.SelectedRows(0).Cells("COD_CLIENTE").Value)
                            .AddWithValue("@NROVENDA", _dgvVenda.SelectedRows(0).Cells("coluna1").Value)
                            .AddWithValue("@PARCELAS", Integer.Parse(ParcelaTextBox.Text))
                            .AddWithValue("@VALORVENDA", Pvalor)
                            .AddWithValue("@DTAVENDA", oDta.DToST(dData, False))
                            .AddWithValue("@DTAHRAVENDA", oDta.DToST(_dgvVenda.SelectedRows(0).Cells("coluna4").Value, False))
                            .AddWithValue("@CODLOJA", _dgvVenda.SelectedRows(0).Cells("COD_LOJA").Value)
                        End With
                        oComando.CommandText = TorneRia.ComandoTxt.Dados_Venda()
                        ' The three Atualiza_Valor_Venda steps reuse these parameters, since they
                        ' are not cleared in between. If Dados_Venda fails, it is reported as an
                        ' existing sale and the loop ends.
                        If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then

                            oComando.CommandText = TorneRia.ComandoTxt.Atualiza_Valor_Venda("A")
                            ' Step A failing stops all installments; step C runs only if B
                            ' succeeded, and a failed B is not reported.
                            If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = False Then
                                MessageBox.Show("Não Foi Possivel Efetuar Esta Operação !", "Erro!",
                                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit For
                            End If
                            oComando.CommandText = TorneRia.ComandoTxt.Atualiza_Valor_Venda("B")
                            If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then

                                oComando.CommandText = TorneRia.ComandoTxt.Atualiza_Valor_Venda("C")
                                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                            End If

                        Else
                            MessageBox.Show("Já Existe Venda Com Estas Informações !", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit For
                        End If

                    Else
                        ' This date is computed from the sale date, so month-end clamping
                        ' does not carry over. Jan 31 gives Feb 28, then Mar 31.
                        oComando.Parameters.Clear()

                        ' Later installments use their own parameter set (@CODCLI, @DTA) for the
                        ' insert statements, dated i months after the sale date.
                        With oComando.Parameters
                            .AddWithValue("@DTAVENDA", oDta.DToST(dData.AddMonths(i), False))
                            .AddWithValue("@CODCLI", _dgvVenda.SelectedRows(0).Cells("COD_CLIENTE").Value)
                            .AddWithValue("@NROVENDA", _dgvVenda.SelectedRows(0).Cells("coluna1").Value)
                            .AddWithValue("@DTA", oDta.DToST(_dgvVenda.SelectedRows(0).Cells("coluna4").Value, False))
                            .AddWithValue("@PARCELAS", Integer.Parse(ParcelaTextBox.Text))
                            .AddWithValue("@VALORVENDA", Svalor)
                        End With

                        oComando.CommandText = TorneRia.ComandoTxt.Inserir_Venda()

                        ' Sale, items and payment forms are inserted in that order, each only if
                        ' the one before succeeded; a failure skips the rest of this installment
                        ' without a message and the loop goes on.
                        If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then

                            oComando.CommandText = TorneRia.ComandoTxt.Inserir_Itens_Venda()
                            If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then

                                oComando.CommandText = TorneRia.ComandoTxt.Inserir_Formas_Pagamento()
                                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As SqlClient.SqlException
            ' 2627 is the SQL Server primary or unique key violation. Other SQL error numbers are
            ' passed on to the caller.
            If ex.Number = 2627 Then
                MessageBox.Show("Já Existe Venda Com Estas Informações !", "Atenção",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Rethrowing skips the rest of F12Button_Click's Try, so its handler shows the
                ' message, _bAlterar stays False and the form stays open.
                Throw
            End If
        Catch ex As Exception
            ' Any other error is only shown here; F12 then still sets _bAlterar and ends the
            ' dialog.
            MessageBox.Show(Me, ex.Message, "Erro GravaAlteracao",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the fixed-width fingerprint F9 compares: the sale number PadR'd to 7 characters
    ''' followed by the installment count PadR'd to 2, written into the ByRef argument.
    ''' </summary>
    Private Sub Lertela(ByRef Controle As String)
        Try
            Controle = _oSfiles.PadR(VendaTextBox.Text, 7, " "c) & _
                       _oSfiles.PadR(ParcelaTextBox.Text, 2, " "c)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Lertela",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Disabled before the call so the tick runs once; the Catch turns it back on to try
            ' again on the next tick.
            Timer1.Enabled = False
            objAUX.WinTop000(Me.Handle)
        Catch ex As Exception
            Timer1.Enabled = True
            MessageBox.Show(ex.Message, "Erro Timer1_Tick",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DataMaskedTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataMaskedTextBox.KeyDown
        Try
            ' Enter moves to the installment box, or back to the sale box when that one is
            ' disabled.
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                If ParcelaTextBox.Enabled Then
                    ParcelaTextBox.Select()
                Else
                    VendaTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DataMaskedTextBox_KeyDown",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormAltVct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' The shortcuts run the same handlers as the buttons; they fire while a child control
            ' has focus only if the form's KeyPreview is on.
            Select Case e.KeyCode
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormAltVct_KeyDown",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VendaTextBox_Keypress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles VendaTextBox.KeyPress
        Dim sData As String = String.Empty
        Try
            Select Case e.KeyChar
                Case ControlChars.Cr
                    ' Empty text goes straight to the not-found message.
                    If VendaTextBox.Text <> String.Empty AndAlso VendaTextBox.Text <> "" Then
                        For i As Integer = 0 To _dgvVenda.RowCount - 1

                            ' Both sides are padded to 7 characters before comparing, the same
                            ' width Lertela uses.
                            If _oSfiles.PadR(_dgvVenda.Rows(i).Cells("coluna1").Value, 7, " "c) = _oSfiles.PadR(VendaTextBox.Text, 7, " "c) Then
                                ' Only rows of TIPO "V" are accepted; a row with the same number
                                ' and another TIPO is passed over and the search continues.
                                If _dgvVenda.Rows(i).Cells("TIPO").Value = "V" Then
                                    ClassFuncao.AtualizaDepLabel(sData, _dgvVenda.Rows(i).Cells("COD_CLIENTE").Value, _
                                                                   _dgvVenda.Rows(i).Cells("COD_CONSUMIDOR").Value)
                                    ' This selection is what F12 and GravaAlteracao later read
                                    ' through SelectedRows(0).
                                    _dgvVenda.Rows(i).Selected = True
                                    ' The installment count resets to 1 for each newly found sale.
                                    ParcelaTextBox.Text = "1"
                                    DataMaskedTextBox.Text = _oData.CToD(_dgvVenda.Rows(i).Cells("coluna4").Value)
                                    DependenteLabel.Text = sData
                                    ValorLabel.Text = objAUX.FormatDec(_dgvVenda.Rows(i).Cells("coluna2").Value, iCasasVlr, True)
                                    VendaTextBox.Text = _dgvVenda.Rows(i).Cells("coluna1").Value
                                    ' Re-snapshot so the just-loaded sale counts as unchanged for
                                    ' F9; only later edits trigger the question.
                                    Lertela(_sConte)
                                    _bAchaVenda = True
                                    Exit For
                                End If
                            End If
                        Next
                        If _bAchaVenda Then
                            If DataMaskedTextBox.Enabled = True Then
                                DataMaskedTextBox.Select()
                            Else
                                ParcelaTextBox.Select()
                            End If
                            ' Reset so the next lookup starts from not found.
                            _bAchaVenda = False
                        Else
                            ' Value and sale box are cleared so no earlier sale's data stays on
                            ' screen; the grid selection is left as it was.
                            ValorLabel.Text = String.Empty
                            VendaTextBox.Text = String.Empty
                            VendaTextBox.Text = String.Empty
                            MessageBox.Show("Venda Não Encontrada.", "Atenção",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            VendaTextBox.SelectAll()
                        End If
                    Else
                        ' Same handling as a search that found nothing.
                        ValorLabel.Text = String.Empty
                        VendaTextBox.Text = String.Empty
                        VendaTextBox.Text = String.Empty
                        MessageBox.Show("Venda Não Encontrada.", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        VendaTextBox.SelectAll()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VendaTextBox_Keypress",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ParcelaTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ParcelaTextBox.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Enter only moves focus to the F12 button without running it.
                F12Button.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ParcelaTextBox_KeyDown",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ParcelaTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ParcelaTextBox.KeyPress
        Try
            ' Digits and control characters such as Backspace pass; any other typed key is
            ' dropped, keeping typed input numeric for Val and Integer.Parse.
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ParcelaTextBox_KeyPress",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
