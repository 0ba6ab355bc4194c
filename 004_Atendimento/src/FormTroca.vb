' Collects filters for looking up past exchanges (a date range, a sale number and an optional
' customer and product), runs the query and hands the chosen rows back through the public _dtTroca
' table once the form closes. The load handler opens the local connection on _oComandoLocal, which
' the product lookup and the final query then reuse; the customer lookup opens and closes its own
' connection. Pressing Enter on the customer and product fields runs lookups that fill _drCliente
' and _drProd, and VerificaCampos refuses F12 until every filled-in field has its row. F12 shows
' the matches in a browser dialog and keeps only what the user picked there, while F9 closes with
' an empty table.
Imports Conexao.ADOSeven
Imports Conexao
Imports System.Data.SqlClient
Imports TorneRia
Imports TorneRia.Diversos
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Formatacao
Imports System.Data
Imports System.Data.Common
Imports Transaction = Conexao.GenericTransaction
Imports Command = Conexao.GenericCommand
Imports Funcoes = Auxiliares.Funcoes
Imports TorneRia.ConfiguracaoTef
Imports AtendimentoClass

Public Class FormTroca
    Private _oAdo As New GenericSql
    Private _oComandoLocal As New GenericCommand
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Product row found by PesquisaProduto; it is reset to Nothing before each lookup, so a failed
    ''' search leaves it empty and VerificaCampos then blocks confirmation.
    ''' </summary>
    Private _drProd As DataRow
    Dim _oConexao As Object = New System.Object
    ''' <summary>
    ''' Customer row, which the caller may set before showing the form; a preset row locks the
    ''' customer field on load, otherwise PesquisaCli fills it.
    ''' </summary>
    Public _drCliente As DataRow
    ''' <summary>
    ''' Result handed back to the caller: the rows picked in the browser after F12, or an empty
    ''' table after F9 or a search that found nothing.
    ''' </summary>
    Public _dtTroca As DataTable
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                ' The button is disabled while the prompt is open so a second F9 cannot start
                ' another one; the Finally block re-enables it.
                F9Button.Enabled = False
                If MessageBox.Show(Me, "Abandona Seleção de Dados para Troca ?", "Atenção",
                     MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) =
                     System.Windows.Forms.DialogResult.Yes Then

                    ' An empty table tells the caller that nothing was selected before the form
                    ' closes.
                    _dtTroca = New DataTable
                    Sair()
                Else
                    TEditDataDe.Focus()
                    TEditDataDe.SelectAll()
                End If
            End If
        Catch f9bex As Exception
            MessageBox.Show(Me, f9bex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not F9Button.Enabled Then
                F9Button.Enabled = True
            End If
        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sDta1 As String = New String(String.Empty)
        Dim sDta2 As String = New String(String.Empty)
        Dim sCliente As String = New String(String.Empty)
        Dim sProduto As String = New String(String.Empty)
        Dim sVenda As String = New String(String.Empty)
        Try

            ' Cleared first so that an error or a rejected confirmation never leaves rows from a
            ' previous search in place.
            _dtTroca = New DataTable
            If F12Button.Enabled Then
                ' Disabled for the whole run to stop repeated F12 presses from starting
                ' overlapping queries; each exit path turns it back on.
                F12Button.Enabled = False
                If MessageBox.Show(Me, "Confirma Dados Informados ?", "Atenção",
                     MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) =
                     System.Windows.Forms.DialogResult.No Then
                    TEditDataDe.Focus()
                    TEditDataDe.Select()
                ElseIf VerificaCampos() Then
                    Auxiliar.IniciaShow(_oMsg, "Aguarde ! Verificando Itens...", Me, 0)
                    ' A date filter is passed only when its field has a value; otherwise the empty
                    ' string is sent to SelectTroca.
                    If TEditDataDe.ValueAMD <> String.Empty Then
                        sDta1 = objDATA.CToS(TEditDataDe.Text.Trim)
                    End If
                    If TEditDataAte.ValueAMD <> String.Empty Then
                        sDta2 = objDATA.CToS(TEditDataAte.Text.Trim)
                    End If
                    ' The product and customer codes come from the rows confirmed with Enter, not
                    ' from the text boxes, which hold the description and trade name.
                    If Trim(ProdutoTextBox.Text) <> String.Empty Then
                        sProduto = Trim(_drProd("COD_PRODUTO"))
                    End If
                    If Trim(ClienteTextBox.Text) <> String.Empty Then
                        sCliente = Trim(_drCliente("COD_CLIENTE"))
                    End If
                    ' The sale number is taken as typed and trimmed, and may be empty.
                    sVenda = Trim(TEditNroVenda.Text)

                    _oComandoLocal.CommandText = ComandoClass.SelectTroca(sDta1, sDta2, sVenda, sProduto, sCliente)
                    ' If the read fails, no browser is shown and execution falls through to Sair,
                    ' so the form closes with the empty table set above.
                    If _oAdo.GenericReadSql(_dtTroca, _oComandoLocal, "Troca") Then
                        If _dtTroca.Rows.Count > 0 Then
                            Dim Browser As New Formbrowser
                            Browser._sTipo = "T"
                            Browser._sTitulo = "Trocas"
                            Browser._objData = _dtTroca
                            ' The grid and window widths are set together so the wider grid fits
                            ' inside the dialog.
                            Browser.DataGrid.Width = 820
                            Browser.Width = 845
                            Browser.ShowDialog(Me)

                            _dtTroca = New DataTable
                            ' Whatever the browser leaves in its _dtSel field becomes the result
                            ' returned to the caller.
                            _dtTroca = Browser._dtSel
                        Else
                            ' With no rows the form stays open so the user can change the filters;
                            ' the alert is closed before the message so it does not stay on screen
                            ' behind it.
                            Auxiliar.FechaShowAndNull(_oMsg)
                            MessageBox.Show(Me, "Não há Itens para Esta Seleção !", "Atenção",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            F12Button.Enabled = True
                            Exit Sub
                        End If
                    End If
                    Sair()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Sub
    Private Sub FormTroca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' _oComandoLocal is connected once here and then used by both the product lookup and
            ' the F12 query.
            If Not ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Não foi Possível Conectar no Banco Local !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If

            ' Default range runs from three months before the company billing date up to that
            ' date; with a billing date of 31/05, DateAdd clamps the start to the last day of
            ' February.
            TEditDataDe.Text = objDATA.DToC(DateAdd(DateInterval.Month, -3, CDate(drEmpresa("DTA_FATURAMENTO"))))

            TEditDataAte.Text = objDATA.DToC(CDate(drEmpresa("DTA_FATURAMENTO")))

            ' A customer supplied by the caller is shown and locked so the search cannot be
            ' changed to another customer.
            If Not _drCliente Is Nothing Then
                ClienteTextBox.Text = _drCliente.Item("NOME_FANTASIA").ToString
                ClienteTextBox.Enabled = False
            End If

            TEditDataDe.Focus()
            TEditDataDe.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormTroca_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Function PesquisaCli(pesquisaString As String) As Boolean
        Dim ConOk As Boolean
        Dim bOk As Boolean
        Dim cm As New GenericCommand
        Dim sOnLine As String

        Try
            bOk = False
            ConOk = False

            ' The Windows folder is looked up only once and cached in sWinDir; AjeitaPath then
            ' prepares it so Clien.ini can be appended directly.
            If sWinDir = String.Empty Then
                objAUX.GetWindowsDir(sWinDir)
            End If
            objAUX.AjeitaPath(sWinDir)
            ' Cleared before searching so that a failed lookup cannot keep the previous customer
            ' in place.
            _drCliente = Nothing
            ' "S" is the default when the INI has no value; only an explicit "N" under
            ' Geral/OnLine picks the local database, and any other value uses the remote one.
            sOnLine = "S"
            objINI.VarIni("Geral", "OnLine", sOnLine, sWinDir & "Clien.ini")
            If sOnLine.ToUpper = "N" Then
                If ConectarLocal(cm) Then
                Else
                    MessageBox.Show(Me, "Não foi Possível Conectar ao Banco de Dados Local !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
            Else
                If ConectarRemoto(cm) Then
                Else
                    MessageBox.Show(Me, "Não foi Possível Conectar ao Banco de Dados !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
            End If
            ' A blank search could return every customer, so the user must confirm; answering No
            ' leaves bOk False and the function returns False without searching.
            If pesquisaString.Trim = String.Empty Then
                If MessageBox.Show(Me, "ESTA OPERAÇÃO PODE DEMORAR ALGUNS MINUTOS. " & vbNewLine &
                                       "DESEJA EXECUTA-LÁ ASSIM MESMO ?", "Atenção",
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) =
                                       System.Windows.Forms.DialogResult.Yes Then
                    bOk = True
                End If
            ElseIf pesquisaString.Trim <> String.Empty Then
                bOk = True
            End If
            If bOk Then
                ' The search reuses the connection opened above, cast to SqlConnection; True is
                ' returned only when the search succeeds and also yields a row.
                If PesquisaCliente(Me, pesquisaString, _drCliente, DirectCast(cm.Connection, SqlClient.SqlConnection)) Then
                    If Not _drCliente Is Nothing Then
                        ClienteTextBox.Text = Trim(_drCliente("NOME_FANTASIA").ToString)
                        ConOk = True
                    End If
                Else
                    ConOk = False
                    MessageBox.Show(Me, "Cliente não Localizado !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ClienteTextBox.Focus()
                    ClienteTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            ConOk = False
            MessageBox.Show(Me, ex.Message, "Erro Pesquisar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This connection belongs to the method alone, so it is closed and disposed on every
            ' path, including the early exits after a failed connection.
            If cm.Connection IsNot Nothing Then
                cm.Connection.Close()
                cm.Connection.Dispose()
            End If
        End Try
        Return ConOk
    End Function
    Private Function PesquisaProduto() As Boolean
        Dim bOk As Boolean
        Dim padraoSel As ProPublicas.PadraoSelecao

        bOk = True
        Try
            _drProd = Nothing

            ' A fresh alert window is created here and closed in Finally, replacing whatever _oMsg
            ' held before.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Consultando a Base. . ."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            Dim bRetorno As Boolean = False
            ' The typed text is the search key; the result arrives through _drProd, which is
            ' passed by reference, and a Nothing row is treated as not found.
            ProPublicas.PsqProduto(Trim(ProdutoTextBox.Text), "A", True, padraoSel, _drProd, _oComandoLocal,
                                   ProPublicas.sCodLoja, bRetorno, False, True, False, False, False, False, "", "P")
            If _drProd Is Nothing Then
                MessageBox.Show("Produto não Localizado no Cadastro de Ativos !", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                bOk = False
            End If

        Catch ex As Exception
            bOk = False
            MessageBox.Show(Me, ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
        Return bOk
    End Function
    Private Sub Sair()
        Try
            Me.Close()
        Catch sex As Exception
            MessageBox.Show(Me, sex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Function VerificaCampos() As Boolean
        ' Returns True only when every non-empty lookup field has a confirmed row; an empty
        ' customer or product field is accepted as no filter.
        VerificaCampos = False
        Try
            If Trim(ClienteTextBox.Text) <> String.Empty Then
                If _drCliente Is Nothing Then
                    MessageBox.Show(Me, "Confirme o Cliente com [Enter] !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ClienteTextBox.Focus()
                    ClienteTextBox.SelectAll()
                    Exit Function
                End If
            End If
            If Trim(ProdutoTextBox.Text) <> String.Empty Then
                If _drProd Is Nothing Then
                    MessageBox.Show(Me, "Confirme o Produto com [Enter] !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ProdutoTextBox.Focus()
                    ProdutoTextBox.SelectAll()
                    Exit Function
                End If
            End If
            VerificaCampos = True
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, so the F12 handler that called it
            ' reports them.
            Throw New Exception("Erro VerificaCampos" & vbNewLine & ex.Message)
        End Try
        Return VerificaCampos
    End Function
    ''' <summary>
    ''' Enter moves focus to the next control only when the current field passes its check; on
    ''' failure focus stays on the field for correction.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) _
            Handles TEditNroVenda.KeyDown, ClienteTextBox.KeyDown, ProdutoTextBox.KeyDown,
                    TEditDataDe.KeyDown, TEditDataAte.KeyDown, F12Button.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then                                               '=================================> ENTER
                Dim TeclaEnter As Boolean
                TeclaEnter = False
                ' Cases compare the sender name in upper case, matched against control names or
                ' fixed literals.
                Select Case sender.name.ToString.ToUpper
                    Case TEditDataAte.Name.ToUpper
                        If Not objAUX.TestData(TEditDataAte.Text) Then
                            MessageBox.Show(Me, "Data Inválida !", "Atenção",
                                          MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TEditDataAte.Focus()
                            TEditDataAte.SelectAll()
                        Else
                            TeclaEnter = True
                        End If
                    Case "CLIENTETEXTBOX"
                        ' An empty customer means no customer filter, so the product field is
                        ' enabled without a lookup.
                        If Trim(ClienteTextBox.Text) = String.Empty Then
                            ProdutoTextBox.Enabled = True
                            TeclaEnter = True
                        Else
                            If PesquisaCli(Trim(ClienteTextBox.Text)) Then
                                ProdutoTextBox.Enabled = True
                                TeclaEnter = True
                            End If
                        End If
                    Case TEditDataDe.Name.ToUpper
                        If Not objAUX.TestData(TEditDataDe.Text) Then
                            MessageBox.Show(Me, "Data Inválida !", "Atenção",
                                          MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TEditDataDe.Focus()
                            TEditDataDe.SelectAll()
                        Else
                            TeclaEnter = True
                        End If

                    ' This case never sets TeclaEnter; on success or an empty field it jumps
                    ' straight to F12, while a failed lookup keeps focus on the product field.
                    Case "PRODUTOTEXTBOX"
                        If PesquisaProduto() Then
                            ProdutoTextBox.Text = CStr(_drProd("DSC_PRODUTO"))
                            F12Button.Focus()
                            F12Button.Select()
                        ElseIf ProdutoTextBox.Text.Trim = "" Then
                            F12Button.Focus()
                            F12Button.Select()
                        End If
                    Case Else
                        TeclaEnter = True
                End Select
                If TeclaEnter Then
                    e.Handled = True
                    ' Suppressing the key press stops the Enter from also reaching the control as
                    ' a character.
                    e.SuppressKeyPress = True
                    ' Moves to the next tab stop, wrapping at the end and including nested
                    ' controls.
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormTroca_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Key values 120 and 123 are F9 and F12; the handlers are called directly, so their
            ' own enabled checks still guard against reentry.
            Select Case e.KeyValue
                Case 120                                                                         '=================================> F9
                    F9Button_Click(e, New EventArgs)

                Case 123                                                                       '===================================> F12
                    F12Button_Click(e, New EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormTroca_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub NroVendaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        Try
            ' Allows digits, backspace (8) and the period (46); any other character is dropped by
            ' marking the event handled.
            If Not Char.IsDigit(e.KeyChar) And Convert.ToInt32(e.KeyChar) <> 8 And Convert.ToInt32(e.KeyChar) <> 46 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NroVendaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
