' Lets the user pick one sale and its issued NFe from a grid so that the caller can cancel it. On
' Load, BuscarNotasEmitidas fills dtDados through tNota.GetVendasNFeCHK, filtered by the sNroVenda
' the caller set beforehand, and Desenhar copies those rows into dgvDados. F12, Enter or a
' double-click writes the chosen row's sale number and date into sNroVenda and sDtaHraVenda and
' returns OK. F9 or Escape empties both fields and returns Cancel, so the caller should read the
' public fields only after OK.
Imports System.Windows.Forms
Imports Auxiliares
Imports tNota = ClassNota.Nota


Public Class FormCHKCancelar
    ''' <summary>
    ''' Public fields serve as both input and output: sNroVenda is the query filter when the form
    ''' loads and holds the chosen sale afterwards.
    ''' </summary>
    Public sTerminal As String
    Public sNroVenda As String
    Public sDtaHraVenda As String
    ''' <summary>
    ''' Holds the query result that Desenhar reads, so BuscarNotasEmitidas must succeed before
    ''' Desenhar runs.
    ''' </summary>
    Private dtDados As DataTable

    Public Sub New()

        ' Esta chamada é necessária à Windows Form Designer.
        InitializeComponent()

        ' Inclua quaisquer inicializações após a chamada InitializeComponent().

        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.MaximizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Cancelar NFe (Selecione a Venda)"

        ' define o tamanho mínimo para não bagunçar o form
        Me.MinimumSize = New Size(Me.Width, Me.Height)

        Me.ShowInTaskbar = False

        ' Centraliza o grid no form
        dgvDados.Anchor = (((AnchorStyles.Top Or AnchorStyles.Bottom) _
                       Or AnchorStyles.Left) _
                       Or AnchorStyles.Right)

        ' Ancora os Labels com as bordas para o form
        lblTopLine.Anchor = (((AnchorStyles.Top Or AnchorStyles.Left) _
                         Or AnchorStyles.Right))
        lblLeftLine.Anchor = (((AnchorStyles.Top Or AnchorStyles.Bottom) _
                          Or AnchorStyles.Left))
        lblRightLine.Anchor = (((AnchorStyles.Top Or AnchorStyles.Bottom) _
                           Or AnchorStyles.Right))
        lblMiddleLineBottom.Anchor = (((AnchorStyles.Bottom Or AnchorStyles.Left) _
                                Or AnchorStyles.Right))
        lblBottomLine.Anchor = (((AnchorStyles.Bottom Or AnchorStyles.Left) _
                            Or AnchorStyles.Right))

        ' Ancora os botões com as bordas para o form
        F9Button.Anchor = (AnchorStyles.Bottom)
        F12Button.Anchor = (AnchorStyles.Bottom)

    End Sub

    ''' <summary>
    ''' Envia o parametro ExTyle = 0x02000000 para o form para evitar Flickering no form
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or 33554432 ' 0x02000000 ''WS_EX_COMPOSITED 
            cp.ClassStyle = cp.ClassStyle Or 512 ' 0x200 ''CS_NOCLOSE 
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Message 71 re-activates the form when it is not focused and the message targets its own
    ''' handle. For the &amp;H112 message with WParam &amp;HF020, objAUX.MostrarDesktop runs and the
    ''' method returns early, so the base handler never sees that message. Every other message goes
    ''' to MyBase.WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case 71
                If Not Me.Focused Then
                    If m.HWnd = Me.Handle Then
                        Me.Activate()
                    End If
                End If
            Case &H112
                Select Case (m.WParam.ToInt32())
                    Case &HF020
                        objAUX.MostrarDesktop()
                        Return
                End Select
        End Select
        MyBase.WndProc(m)
    End Sub


    ''' <summary>
    ''' Busca as notas Emitdas pelo numero da NFe Cancelada
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BuscarNotasEmitidas() As Boolean
        Dim objMSG As FrmShowAlert = Nothing
        Dim bOK As Boolean = False

        Try
            Call Auxiliar.IniciaShow(objMSG, "Consultando Vendas/NFes Emitidas", Me, 0, True)
            dtDados = tNota.GetVendasNFeCHK(objMSG, sNroVenda)
            bOK = ((Not dtDados Is Nothing) AndAlso (dtDados.Rows.Count > 0))
        Catch ex As Exception
            bOK = False
            MessageBox.Show(Me, "BuscarNotasEmitidas: " & vbNewLine & ex.Message,
                            "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and failure, so the progress alert opened by IniciaShow is always
            ' closed.
            Call Auxiliar.FechaShow(objMSG)
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call: it clears the columns and rows, adds five
    ''' named columns and copies the matching fields from dtDados.
    ''' </summary>
    Private Sub Desenhar()
        Call dgvDados.Columns.Clear()
        Call dgvDados.Rows.Clear()

        dgvDados.RowHeadersVisible = False
        dgvDados.AllowUserToAddRows = False
        dgvDados.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        dgvDados.DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        dgvDados.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvDados.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgvDados.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        dgvDados.ReadOnly = True

        ' Rows were just cleared and AllowUserToAddRows is False, so iRow is 0 and the loops below
        ' cover every row of dtDados. With 3 table rows, the bounds are 0 To 2.
        Dim iRow As Integer = dgvDados.Rows.Count

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Declara o nome das colunas do Grid
        ' Alinha o Texto das colunas
        '''''''''''''''''''''''''''''''''''''''''''''''''''''

        dgvDados.Columns.Add("dta_hra_venda", "Dt Emissao")
        dgvDados.Columns.Add("nro_nota", "Nr Nota")
        dgvDados.Columns.Add("nome_fantasia", "Destinatário")
        dgvDados.Columns.Add("nro_venda", "Nr Venda")
        dgvDados.Columns.Add("vlr_venda", "Valor")

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Coluna   -  Largura - Alinhamento
        ''''''''''''''''''''''''''''''''''''''''''''''''''
        dgvDados.Columns("dta_hra_venda").Width = 120
        dgvDados.Columns("nro_nota").Width = 78
        dgvDados.Columns("nome_fantasia").Width = 320
        dgvDados.Columns("nro_venda").Width = 70
        dgvDados.Columns("vlr_venda").Width = 92

        dgvDados.Columns("dta_hra_venda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvDados.Columns("nro_nota").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDados.Columns("nome_fantasia").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgvDados.Columns("nro_venda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvDados.Columns("vlr_venda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        For iLinha As Integer = 0 To dtDados.Rows.Count - 1 - iRow
            dgvDados.Rows.Add()
        Next

        For iLin As Integer = 0 To dtDados.Rows.Count - 1 - iRow
            ' The date is shown through objDATA.DToCT. F12Button_Click later turns this displayed
            ' text back with objDATA.CToST, so the two formats must match.
            dgvDados.Rows(iLin).Cells("dta_hra_venda").Value = objDATA.DToCT(CDate(dtDados.Rows(iLin)("dta_hra_venda")))
            dgvDados.Rows(iLin).Cells("nro_nota").Value = dtDados.Rows(iLin)("nro_nota").ToString()
            dgvDados.Rows(iLin).Cells("nome_fantasia").Value = dtDados.Rows(iLin)("nome_fantasia").ToString()
            dgvDados.Rows(iLin).Cells("nro_venda").Value = dtDados.Rows(iLin)("nro_venda").ToString()
            ' The value is formatted with two decimals through objAUX.FormatDec. The cell holds
            ' the text that results, not the original number.
            dgvDados.Rows(iLin).Cells("vlr_venda").Value = objAUX.FormatDec(CStr(dtDados.Rows(iLin)("vlr_venda")), 2, True)
        Next
    End Sub

    Private Sub FormCHKCancelar_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim bFecha As Boolean = False

        Try
            ' A failed query sets the form to Cancel in the Finally block. The "no notes" message
            ' appears only when no sale filter was given. With a filter, the caller gets Cancel
            ' with no message.
            If Not BuscarNotasEmitidas() Then
                bFecha = True
                If (sNroVenda = "") Then
                    MessageBox.Show(Me, "Não Existem Notas a Serem Canceladas !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                Call Desenhar()
            End If
        Catch ex As Exception
            bFecha = True
            MessageBox.Show(Me, "FormCHKCancelar_Load: " & vbNewLine & ex.Message,
                "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Cancela o processo ao encontrar erro grave
        Finally
            If (bFecha) Then
                ' Setting DialogResult during Load closes a form shown with ShowDialog once
                ' loading ends.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
        End Try
    End Sub

    Private Sub FormCHKCancelar_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys are only handled when no Ctrl, Alt or Shift is held. Only Enter and F12 mark the
        ' key as handled, which keeps the grid from also acting on Enter.
        If (e.Modifiers = 0) Then
            Select Case e.KeyValue
                Case Keys.Enter, Keys.F12
                    e.Handled = True
                    Call F12Button_Click(sender, New System.EventArgs)
                Case Keys.Escape, Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs)
            End Select
        End If
    End Sub

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            ' The button is disabled before the result is set, so repeated presses or key repeats
            ' run the body only once. The Catch block enables it again if something fails.
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.sNroVenda = ""
                Me.sDtaHraVenda = ""
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click:" & vbNewLine & ex.Message,
                "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
        End Try
    End Sub

    Private Sub dgvDados_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDados.CellContentDoubleClick

        ' The event args are not used by F12Button_Click, so passing Nothing is enough.
        Call F12Button_Click(sender, Nothing)
    End Sub

    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        Try
            If Me.F12Button.Enabled Then
                Me.F12Button.Enabled = False
                ' Uses the row of the current cell rather than the selection. If there is no
                ' current cell, the exception is caught below, shown, and the button is enabled
                ' again for another try.
                Me.sNroVenda = dgvDados.Rows(dgvDados.CurrentCell.RowIndex).Cells("nro_venda").Value.ToString
                Me.sDtaHraVenda = objDATA.CToST(CStr(dgvDados.Rows(dgvDados.CurrentCell.RowIndex).Cells("dta_hra_venda").Value))

                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click:" & vbNewLine & ex.Message,
                "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F12Button.Enabled = True
        End Try
    End Sub
End Class
