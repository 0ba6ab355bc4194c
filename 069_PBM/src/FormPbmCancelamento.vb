' Collects a list of products, each with a quantity and a unit value, into the in-memory DataTable
' exposed through the public _dtItens field. Load first checks the local database connection, then
' builds that table and binds it to the list box. Pressing Enter in the product box looks the
' product up, Enter in the quantity (or unit value) box appends a row, and Delete removes the
' selected row. F12 confirms only when at least one item exists and sets DialogResult to OK, while
' F9 asks before abandoning; both buttons are disabled while a prompt is open and re-enabled if
' the user declines or an error occurs.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Data.SqlClient

Public Class FormPbmCancelamento

    Private _oPbm As New ClassPBM
    Private _oAdo As New GenericSql
    Private _oComandoLocal As New GenericCommand
    ''' <summary>
    ''' Stays Nothing until Load builds it, and its column order must match the positional Rows.Add
    ''' in AdicionarProduto.
    ''' </summary>
    Public _dtItens As DataTable
    Private _oData As Auxiliares.Data
    ''' <summary>
    ''' Row of the last product found by LocalizaProduto; AdicionarProduto requires it and also
    ''' requires its COD_PRODUTO to still match the product text box.
    ''' </summary>
    Dim _drProduto As DataRow = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Me.txtProduto.CharacterCasing = CharacterCasing.Upper
        Me.txtProduto.Text = ""
        Me.lblDsc_Produto.Text = String.Empty
        Me.txtQuantidade.TextAlign = HorizontalAlignment.Right
        Me.txtQuantidade.Text = 0
        ' The unit value box starts hidden, so AdicionarProduto takes the product's VALOR_VENDA
        ' instead of a typed value.
        Me.lblVlrUnitLiq.Visible = False
        Me.txtVlrUnitLiq.Visible = False
        Me.txtVlrUnitLiq.Text = "0,00"
        Me.txtVlrUnitLiq.TextAlign = HorizontalAlignment.Right

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Sair(True)
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim dtReembolso As New DataTable
        Dim sMsg As String = String.Empty
        Dim myMessage As New SMessages
        Dim show As New FrmShowAlert
        Dim enabled As New Auxiliares.Data
        Try
            ' The F12 key path calls this handler directly, so checking Enabled keeps a second
            ' press from opening another prompt while one is showing.
            If Me.F12Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                If Me.lbItens.Items.Count > 0 AndAlso MessageBox.Show(Me, "Confirma Produtos ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' For a form shown with ShowDialog, assigning OK ends the dialog and returns
                    ' OK to the caller.
                    DialogResult = System.Windows.Forms.DialogResult.OK
                    Sair(False)
                Else
                    Me.F9Button.Enabled = True
                    Me.F12Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        Finally
            Auxiliar.FechaShow(show)
        End Try
    End Sub

    Private Sub AdicionarProduto()
        Dim iQtdade As Integer
        Dim decVlrUnitLiq As Decimal = 0
        Try
            Dim sMsg As String = String.Empty
            Me.lblDsc_Produto.Text = String.Empty
            If _drProduto Is Nothing Then
                sMsg = "Selecione o Produto"
                Me.txtProduto.Focus()
                Me.txtProduto.SelectAll()
            ElseIf _drProduto("COD_PRODUTO").Trim <> Me.txtProduto.Text.Trim Then
                Me.txtProduto.Focus()
                Me.txtProduto.SelectAll()
                sMsg = "Confirme o Produto Novamente"
            Else
                ' On failure TryParse leaves 0, so empty text or pasted non-digits fall into the
                ' invalid-quantity branch.
                Integer.TryParse(Me.txtQuantidade.Text.Trim, iQtdade)
                If iQtdade <= 0 Then
                    sMsg = "Quantidade Inválida"
                    Me.txtQuantidade.Focus()
                    Me.txtQuantidade.SelectAll()
                Else
                    If Me.txtVlrUnitLiq.Visible Then
                        ' Valor reformats a positive value to the configured decimals; otherwise
                        ' it only selects the box, TryParse then yields 0 and the value is
                        ' rejected below.
                        Valor(Me.txtVlrUnitLiq)
                        Decimal.TryParse(Me.txtVlrUnitLiq.Text.Trim, decVlrUnitLiq)
                    Else
                        decVlrUnitLiq = _drProduto("VALOR_VENDA")
                    End If
                    If decVlrUnitLiq <= 0 Then
                        sMsg = "Valor Unitário Inválido"
                        Me.txtVlrUnitLiq.Focus()
                        Me.txtVlrUnitLiq.SelectAll()
                    Else
                        ' Values are positional, in the column order set in Load. Exibir pads the
                        ' code to 14 characters on the left and the description to 50 on the
                        ' right, so code "123" becomes eleven spaces plus "123", which keeps the
                        ' list box aligned. VLR_ITEM receives the chosen unit value, VLR_LIQUIDO
                        ' the sale price, and IDE_SEQFIS and VLR_REEMBOLSO are 0.
                        _dtItens.Rows.Add(_drProduto("COD_PRODUTO").ToString.Trim.PadLeft(14) + " " + _drProduto("DSC_PRODUTO").ToString.Trim.PadRight(50), 0, _
                                          _drProduto("COD_PRODUTO"), _drProduto("DSC_PRODUTO"), _drProduto("COD_UNIDADE"), decVlrUnitLiq, iQtdade, _drProduto("VALOR_VENDA"), 0.0)

                        ' Clears the inputs and returns focus to the product box, ready for the
                        ' next item.
                        Me.txtProduto.Text = ""
                        Me.txtQuantidade.Text = 0
                        Me.txtVlrUnitLiq.Text = "0,00"
                        Me.lblDsc_Produto.Text = String.Empty
                        Me.txtProduto.Focus()
                        Me.txtProduto.SelectAll()
                    End If
                End If
            End If
            If Not String.IsNullOrEmpty(sMsg) Then
                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AdicionarProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DeletarItem()

        ' The list is bound to _dtItens, so the selected item is a DataRowView; it is Nothing when
        ' the list is empty.
        Dim drv As System.Data.DataRowView = Me.lbItens.SelectedItem
        If Not drv Is Nothing Then
            _dtItens.Rows.Remove(drv.Row)
        End If
    End Sub

    Public Function LocalizaProduto(ByVal sProduto As Object) As Boolean
        Dim lRetorno As Boolean = False
        Try
            Dim oPadraoSelecao As New Almevik.ProPublicas.PadraoSelecao
            Dim bAchou As Boolean = False
            Dim bAtivoInativo As Boolean

            ' Cleared first so that a failed search leaves no stale product for AdicionarProduto
            ' to add.
            _drProduto = Nothing

            ' PsqProduto fills _drProduto by reference and sets bAchou; the returned flag is not
            ' used further here.
            bAtivoInativo = Almevik.ProPublicas.PsqProduto(CStr(sProduto), "A", True, oPadraoSelecao, _drProduto, _oComandoLocal, Almevik.ProPublicas.sCodLoja, bAchou, _
                                                              False, True, False, False, False, False, "", "P")

            If _drProduto IsNot Nothing Then
                Me.txtProduto.Text = _drProduto("COD_PRODUTO").ToString.Trim
                Me.lblDsc_Produto.Text = _drProduto("DSC_PRODUTO").ToString.Trim
                ' Padding to 50 before taking 30 characters keeps Substring from throwing on short
                ' names: "DIPIRONA" becomes 30 characters with trailing spaces, and longer names
                ' are cut at 30.
                Me.lblDsc_Produto.Text = Me.lblDsc_Produto.Text.PadRight(50).Substring(0, 30)
                ' Sends Tab to move focus to the next control in tab order after a successful
                ' lookup.
                SendKeys.Send("{Tab}")
                lRetorno = True
            ElseIf _drProduto Is Nothing AndAlso bAchou = False Then
                Me.lblDsc_Produto.Text = String.Empty
                MessageBox.Show("Produto Não Localizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LocalizaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return lRetorno
    End Function

    Private Sub FormPbmCancelamento_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oServer As New Conexao.Util.Server

        Try
            Me.DialogResult = DialogResult.None
            ' If the local connection check fails, the form closes and _dtItens stays Nothing.
            If Almevik.ProPublicas.VerDadosInicial(Nothing, oServer, _oComandoLocal.Connection, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, CType(0, Auxiliares.Auxiliar.TipoConexao), False) = False Then
                MessageBox.Show(Me, "Conexão Com a Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair(False)
                Exit Sub
            End If

            ' Columns are added without a type, so every value is stored as a string.
            _dtItens = New DataTable
            With _dtItens
                .Columns.Add("Exibir")
                .Columns.Add("IDE_SEQFIS")
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("COD_UNIDADE")
                .Columns.Add("VLR_ITEM")
                .Columns.Add("QTD_PEDIDO")
                .Columns.Add("VLR_LIQUIDO")
                .Columns.Add("VLR_REEMBOLSO")

            End With

            ' Binding makes every add or remove on _dtItens show up in the list at once,
            ' displaying only the formatted Exibir text.
            Me.lbItens.DataSource = _dtItens
            Me.lbItens.DisplayMember = ("Exibir")
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro  FormPbmCancelamento_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair(bF9 As Boolean)

        Try
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                ' With bF9 False the prompt is skipped and the form closes. With True the user is
                ' asked, defaulting to No, and a No re-enables both buttons.
                If Not bF9 OrElse MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Me.Close()
                ElseIf bF9 Then
                    Me.F9Button.Enabled = True
                    Me.F12Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try

    End Sub
    Private Sub Valor(e As Object)
        Try
            ' Compares exact types, so a control derived from TextBox is ignored.
            If e.GetType Is GetType(TextBox) Then
                Dim s As String = "0,00"
                s = DirectCast(e, TextBox).Text
                If IsNumeric(s) = False OrElse Convert.ToDecimal(s) <= 0 Then
                    DirectCast(e, TextBox).Select()
                Else
                    DirectCast(e, TextBox).Text = Auxiliares.Publicas.objAUX.FormatDec(DirectCast(e, TextBox).Text, Almevik.ProPublicas.iCasasVlr, True)
                End If
            End If
        Catch ex As Exception
            ' Rethrown with context; AdicionarProduto's handler shows it to the user.
            Throw New Exception("Erro Valor" + vbNewLine + ex.Message)
        End Try
    End Sub

    Private Sub FormPbmCancelamento_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' A form's KeyDown sees keys pressed inside its child controls only when KeyPreview is
            ' enabled.
            Select Case e.KeyValue
                'TECLA F9
                Case 120
                    F9Button_Click(sender, New EventArgs)
                    'TECLA F12
                Case 123
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPbmCancelamento_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub lbItens_KeyUp(sender As Object, e As KeyEventArgs) Handles lbItens.KeyUp
        ' Only an unmodified Delete removes the row; Shift+Delete and similar combinations are
        ' ignored.
        If e.Alt = False AndAlso e.Control = False AndAlso e.Shift = False Then
            Select Case e.KeyCode
                Case Keys.Delete
                    DeletarItem()
            End Select
        End If

    End Sub

    Private Sub txtProduto_KeyDown(sender As Object, e As KeyEventArgs) Handles txtProduto.KeyDown
        Select Case e.KeyValue
            ' KeyValue 13 is Enter.
            Case 13
                LocalizaProduto(txtProduto.Text)
        End Select
    End Sub

    Private Sub txtQuantidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txtQuantidade.KeyDown
        Select Case e.KeyValue
            Case 13
                ' With the unit value box hidden, Enter adds the item at once; otherwise focus
                ' moves on so a value can be typed first.
                If txtVlrUnitLiq.Visible = False Then
                    AdicionarProduto()
                Else
                    txtVlrUnitLiq.Select()
                End If
        End Select
    End Sub

    Private Sub txtQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtQuantidade.KeyPress
        ' Digits and control characters such as Backspace pass, and every other character is
        ' discarded.
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtVlrUnitLiq_KeyDown(sender As Object, e As KeyEventArgs) Handles txtVlrUnitLiq.KeyDown
        Select Case e.KeyValue
            Case 13
                AdicionarProduto()
        End Select
    End Sub

    Private Sub txtVlrUnitLiq_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtVlrUnitLiq.KeyPress

        Dim oControle As TextBox
        oControle = DirectCast(sender, TextBox)
        ' Keystroke filtering and formatting are handled by the shared routine, set here to two
        ' decimals.
        Call Auxiliares.FormatVal.Valor(e, oControle, False, 2)
        sender = oControle

    End Sub
End Class
