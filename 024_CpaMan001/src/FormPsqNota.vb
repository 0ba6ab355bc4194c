' Implements a search-criteria dialog. The user types an invoice number and an order number
' (digits only) and picks a manufacturer by pressing Enter in the supplier box, which runs a query
' and opens a browse list when several rows match. F12 copies each filled criterion into the
' public fields _sFab, _sNota and _sPedido and closes the form. F9 closes without copying, so the
' caller reads those fields after closing. F12 stays enabled only while at least one criterion is
' present, and Enter moves focus from Nota to Pedido to Fornecedor and back to Nota.
Imports Auxiliares
Imports Conexao
Public Class FormPsqNota
    ''' <summary>
    ''' Public results read by the caller after the form closes. They stay empty unless F12 finds a
    ''' value for them.
    ''' </summary>
    Public _sFab As String = New String(String.Empty)
    Public _sNota As String = New String(String.Empty)
    Public _sPedido As String = New String(String.Empty)
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' The manufacturer row chosen by the last Enter search in the supplier box. It is Nothing when
    ''' no search has run or the search found or chose nothing.
    ''' </summary>
    Private _drFabricante As DataRow = Nothing
    Private _oMsg As New FrmShowAlert
#Region "Eventos"

    ''' <summary>
    ''' Leaves without copying any criteria, so the public fields keep their empty initial values.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If (F9Button.Enabled) Then
                F9Button.Select()
                ' Disabling the button while closing makes a repeated click or F9 press fail the
                ' Enabled check above and do nothing.
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If (F12Button.Enabled) Then
                F12Button.Select()
                F12Button.Enabled = False
                ' Only criteria with values overwrite the public fields. For example, a blank Nota
                ' with order 123 and no manufacturer sets only _sPedido to "123".
                If Not (_drFabricante Is Nothing) Then
                    _sFab = _drFabricante.Item("COD_FABRICANTE")
                End If
                If (Trim(PedidoTextBox.Text) <> String.Empty) Then
                    _sPedido = Trim(PedidoTextBox.Text)
                End If
                If (Trim(NotaTextBox.Text) <> String.Empty) Then
                    _sNota = Trim(NotaTextBox.Text)
                End If
                Sair()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub FormPsqNota_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            PedidoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPsqNota_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enables F12 when any one of the three criteria is present. The order and invoice boxes call
    ''' it on every text change, but the supplier box calls it only when the user leaves it.
    ''' </summary>
    Private Sub verifica()
        Try
            If (Trim(PedidoTextBox.Text) <> String.Empty) OrElse (Trim(NotaTextBox.Text) <> String.Empty) OrElse Not (_drFabricante Is Nothing) Then
                F12Button.Enabled = True
            Else
                F12Button.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro verifica", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Metodos"
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    Private Sub FormPsqNota_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' 120 and 123 are the key codes for F9 and F12, so the function keys behave like
            ' clicking the matching buttons.
            Select Case e.KeyValue
                Case 120
                    F9Button_Click(sender, New EventArgs)
                Case 123
                    F12Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPsqNota_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPsqNota_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Every typed character becomes upper case before it reaches the focused box.
        e.KeyChar = System.Char.ToUpper(e.KeyChar)
    End Sub

    Private Sub FornecedorTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles FornecedorTextBox.KeyDown
        Dim dt As New DataTable
        Dim browse As New Almevik.FormbrowsePrd
        Try
            Select Case e.KeyValue
                Case 13
                    ' Cleared before each search, so a failed, empty or cancelled search leaves no
                    ' manufacturer and blanks the box below.
                    _drFabricante = Nothing
                    If (Trim(FornecedorTextBox.Text) = String.Empty) Then
                        ' An empty supplier text searches without a filter. No is the default
                        ' answer, and choosing it returns before any query runs.
                        If (MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", _
                                            "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, _
                                                                        MessageBoxDefaultButton.Button2) = DialogResult.No) Then
                            Exit Sub
                        End If
                    End If
                    ' The wait alert is refreshed so it paints before the query blocks the UI
                    ' thread.
                    _oMsg = New FrmShowAlert()
                    _oMsg.lblMSG.Text = "Aguarde..."
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' The "D" argument and the three Boolean flags are passed to the query builder
                    ' unchanged.
                    _oComando.Connection = GenericCommand.GenericConnection
                    _oComando.CommandText = Almevik.StringConexao.Fabricante(FornecedorTextBox.Text, "D", "", True, False, False)
                    ' A single row is taken directly. Several rows close the wait alert first so
                    ' the browse list is visible, and the browse result may be Nothing.
                    If (_oAdo.GenericReadSql(dt, _oComando, "Fornecedor", Nothing, True)) Then
                        If (dt.Rows.Count > 0) Then
                            If (dt.Rows.Count = 1) Then
                                _drFabricante = dt.Rows(0)
                            Else
                                Auxiliares.Auxiliar.FechaShow(_oMsg)
                                _drFabricante = browse.BrowseTable(dt, "Fornecedor", "F", False, False, False, True, True, False, False)
                            End If
                        End If

                    End If
                    If Not (_drFabricante Is Nothing) Then
                        ' The box shows the manufacturer's DSC_FANTASIA, while F12 later copies
                        ' the row's COD_FABRICANTE.
                        FornecedorTextBox.Text = _drFabricante.Item("DSC_FANTASIA")
                    Else
                        FornecedorTextBox.Text = String.Empty
                    End If
                    NotaTextBox.Select()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path out of the Try, including the early Exit Sub, so the alert is
            ' always passed to FechaShow.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub NotaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaTextBox.KeyDown, PedidoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case 13
                    ' sender is late-bound here, and the shared handler routes Enter by the
                    ' control's Name.
                    Select Case sender.NAME
                        Case "NotaTextBox"
                            PedidoTextBox.Select()
                        Case "PedidoTextBox"
                            FornecedorTextBox.Select()
                    End Select
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NotaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Numeros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NotaTextBox.KeyPress, PedidoTextBox.KeyPress
        Try
            ' Only digits and control characters such as Backspace get through. Any other key
            ' press is marked handled and discarded.
            If Not (Char.IsDigit(e.KeyChar)) Then
                If Not (Char.IsControl(e.KeyChar)) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rechecks the F12 rule as the user types, so the button reacts before the field loses focus.
    ''' </summary>
    Private Sub Campos_TextChanged(sender As Object, e As EventArgs) Handles NotaTextBox.TextChanged, PedidoTextBox.TextChanged
        Try
            verifica()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_TextChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Also wired to the supplier box, which has no TextChanged hook, so a manufacturer choice
    ''' enables F12 once focus leaves it.
    ''' </summary>
    Private Sub Campos_Validated(sender As Object, e As EventArgs) Handles PedidoTextBox.Validated, NotaTextBox.Validated, FornecedorTextBox.Validated
        Try
            verifica()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
