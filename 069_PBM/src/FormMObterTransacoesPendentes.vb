' Shows one of three result lists in a read-only grid, chosen by _enumFNC: authorization details
' from _oTransacao, completed payments from _oPagamento, or pending transactions from
' _oTransacaoPendente. The caller fills the public fields before showing the form, and Load then
' calls DesenharTela, which rebuilds the columns and rows for the chosen list. In payments mode,
' double-clicking a row takes that row's payment id and hides this form while
' clsWSConvenio.XMLAutorizacoesPagto is queried. It then opens FormGrid001 modally with the
' returned authorizations. The shared _oAguarde window reports progress during that query and is
' reset to a waiting message afterwards, and F9, by key or button, closes the form.
Imports Auxiliares.Publicas

Public Class FormMObterTransacoesPendentes
  ''' <summary>
  ''' Runs the designer setup first, then adjusts it. KeyPreview lets the form's KeyDown handler see
  ''' F9 even while the grid has focus. MinimumSize is taken from the size InitializeComponent
  ''' produced, so the form can grow but not shrink below its designed layout. Because F9Button is
  ''' anchored only to Bottom, it keeps its distance from the bottom edge and stays horizontally
  ''' centered as the width changes.
  ''' </summary>
  Public Sub New()
        ' Esta chamada é requerida pelo Windows Form Designer.
        InitializeComponent()

        'sempre preview
        Me.KeyPreview = True

        'desabilita o minimizar
        Me.MinimizeBox = False

        'desabilita o icone no canto superior esquerdo
        Me.ShowIcon = False

        'form fica sempre no centro da tela  
        Me.StartPosition = FormStartPosition.CenterScreen

        ' This title is provisional. DesenharTela replaces it to match the list shown, but only
        ' when that list has elements.
        Me.Text = "Transações Pendentes"

        'não pode ser menor que a atual largura X altura
        Me.MinimumSize = New Size(Me.Width, Me.Height)

        'redimensiona o dgv interno com o form
        Me.dgvGrupos.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        'margem superior
        Me.lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        'margem esquerda
        Me.lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left

        'margem direita
        Me.lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right

        'margem do meio
        Me.lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        'margem inferior
        Me.lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        'botoes
        Me.F9Button.Anchor = AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' Progress window shared with clsWSConvenio.XMLAutorizacoesPagto and FormGrid001.
    ''' ConsultarAutorizacoesPagto uses it in its Finally block on every run past the empty-id
    ''' check, so the caller must set it before a payments row can be double-clicked.
    ''' </summary>
    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' Source for Transacoes_Pendentes mode. It is read only by DesenharTela, which runs only on
    ''' Load, so assigning it after the form is shown changes nothing on screen.
    ''' </summary>
    Public _oTransacaoPendente() As M_OBTER_TRANSACOES_PENDENTES_RET.TRANSACAO
    ''' <summary>
    ''' Source for Consultar_Transacao mode, one grid row per element.
    ''' </summary>
    Public _oTransacao() As M_CONSULTAR_TRANSACAO_RET.AUTORIZACAO
    ''' <summary>
    ''' Source for Pagamentos_Realizados mode. Its PAGAMENTO_CRED_ID values become the ids sent by
    ''' the double-click query.
    ''' </summary>
    Public _oPagamento() As M_OBTER_PAGAMENTOS_RET.PAGAMENTO
    ''' <summary>
    ''' Selects which list DesenharTela draws. The default, Cancelamento_TOTAL, matches no branch
    ''' there or in the double-click handler, so unless the caller changes it the grid ends up with
    ''' no columns or rows.
    ''' </summary>
    Public _enumFNC As clsWSConvenio.enumWSConvenio_ADM = clsWSConvenio.enumWSConvenio_ADM.Cancelamento_TOTAL

    ''' <summary>
    ''' Only payments mode reacts to a double-click; in the other modes the Select matches nothing
    ''' and the click is ignored.
    ''' </summary>
    Private Sub dgvGrupos_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvGrupos.CellMouseDoubleClick
        ' An index of -1 means a header was clicked, which has no data cell to read.
        If e.RowIndex < 0 Then Exit Sub
        If e.ColumnIndex < 0 Then Exit Sub

        Select Case Me._enumFNC
            Case clsWSConvenio.enumWSConvenio_ADM.Pagamentos_Realizados
                ' Looks the cell up by column name. That column exists only in the payments layout
                ' built by DesenharTela, which is why the mode is checked first.
                Me.ConsultarAutorizacoesPagto(Me.dgvGrupos.Rows(e.RowIndex).Cells("PAGAMENTO_CRED_ID").Value.ToString)
        End Select

    End Sub

    ''' <summary>
    ''' Shared by the button and the F9 key. The button disables itself before closing, so a
    ''' repeated press that arrives while Close is running finds it disabled and is ignored.
    ''' </summary>
    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.Close()
            End If
        Catch ex As Exception
            ' If closing fails, the error is shown and the button is re-enabled so the operator
            ' can try again.
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the authorizations behind one payment id and shows them in a modal FormGrid001. On
    ''' an empty id it returns before hiding the form or touching _oAguarde.
    ''' </summary>
    Private Sub ConsultarAutorizacoesPagto(sId As String)
        ' Handed to the web-service call and checked only in Finally, so any message it holds is
        ' shown after the form is visible again, whether or not data came back.
        Dim sMsgErro As String = ""

        If String.IsNullOrEmpty(sId) Then Exit Sub

        Dim oAutorizacoes_pagto As M_OBTER_AUTORIZACOES_PAGTO_RET.clsAUTORIZACOES_PAGTO = Nothing

        Dim oFormGrid001 As FormGrid001 = Nothing

        Try
            ' The form stays hidden for the whole query and child dialog. DoEvents lets the hide
            ' be processed before the blocking call starts.
            Me.Hide()
            Application.DoEvents()

            '' CHAMADA WEB SERVICE
            oAutorizacoes_pagto = clsWSConvenio.XMLAutorizacoesPagto(Me._oAguarde,
                                                                     sId,
                                                                     sMsgErro)

            ' A Nothing result opens no dialog; the operator then sees only what sMsgErro carries,
            ' if anything.
            If Not oAutorizacoes_pagto Is Nothing Then
                _oAguarde.sTpMsg = "999"
                _oAguarde.Display("Lendo Resposta do WSConvenio")

                ' The child form is configured through its public fields before ShowDialog, the
                ' same pattern this form expects from its own caller.
                oFormGrid001 = New FormGrid001
                oFormGrid001.Text = "Autorizações Pagto (Id: " & sId & ")"
                oFormGrid001._oAguarde = Me._oAguarde
                oFormGrid001._enumFNC = clsWSConvenio.enumWSConvenio_ADM.Pagamentos_Realizados
                oFormGrid001._oAutorizacao = oAutorizacoes_pagto.AUTORIZACOES
                ' ShowDialog blocks until the child closes; only then does Finally bring this form
                ' back.
                oFormGrid001.ShowDialog(Me)
            End If

        Catch ex As Exception
            MessageBox.Show("ConsultarAutorizacoesPagto: " & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs after success, an empty result and an exception alike, so the form is shown
            ' again on every path out of the Try.
            Me.Show()
            Me.Refresh()

            ' Disposed explicitly because a form shown with ShowDialog is not disposed when it
            ' closes.
            If Not oFormGrid001 Is Nothing Then
                oFormGrid001.Dispose()
                oFormGrid001 = Nothing
            End If

            Application.DoEvents()

            ' Shown after Me.Show so the message appears over the restored form rather than over a
            ' hidden one.
            If Not String.IsNullOrEmpty(sMsgErro) Then Call clsWSConvenio.DisplayMsgPBM(Me, sMsgErro, "")

            ' Returns the progress window to its waiting state. This runs even when the call
            ' threw, which is one more reason _oAguarde must be set before this method runs.
            _oAguarde.sTpMsg = "3"
            _oAguarde.Display("Aguardando Informações do Operador")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the list chosen by _enumFNC. Each branch draws only when its array is
    ''' not Nothing and has at least one element; otherwise the grid stays empty and the title
    ''' unchanged. Column indices in the width blocks and cell indices in the fill loops follow the
    ''' order of Columns.Add, so adding or moving a column means updating all three places.
    ''' </summary>
    Private Sub DesenharTela()
        ' Both collections are emptied so the layout below starts from a blank grid.
        Me.dgvGrupos.Columns.Clear()
        Me.dgvGrupos.Rows.Clear()
        Me.dgvGrupos.RowHeadersVisible = False
        ' Without this the grid would show an extra blank row for new entries, and that row would
        ' be counted in Rows.Count below.
        Me.dgvGrupos.AllowUserToAddRows = False
        ' Together with WrapMode True, rows grow taller to show long text inside the fixed column
        ' widths.
        Me.dgvGrupos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvGrupos.DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        Me.dgvGrupos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvGrupos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' The grid is display-only; no cell value is read back except the payment id on
        ' double-click.
        Me.dgvGrupos.ReadOnly = True
        Me.dgvGrupos.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.dgvGrupos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        ' Counted right after clearing with no new-entry row, this is zero, so each branch's loops
        ' run from 0 to Count - 1. For example, three elements give rows 0, 1 and 2.
        Dim iLinhasQueJaExistem As Integer = Me.dgvGrupos.Rows.Count

        Select Case Me._enumFNC
            ' Authorization details: ten columns, with only VALOR converted before display.
            Case clsWSConvenio.enumWSConvenio_ADM.Consultar_Transacao
                If Not Me._oTransacao Is Nothing Then
                    If Me._oTransacao.Count > 0 Then
                        Me.Text = "Dados da Transação"

                        'criar as colunas
                        Me.dgvGrupos.Columns.Add("AUTORIZACAO_NUM", "Autoriz")
                        Me.dgvGrupos.Columns.Add("VALOR", "Valor")
                        Me.dgvGrupos.Columns.Add("DATAPARCELA", "Dt Parc")
                        Me.dgvGrupos.Columns.Add("HISTORICO", "Historico")
                        Me.dgvGrupos.Columns.Add("CARTAO", "Cartão")
                        Me.dgvGrupos.Columns.Add("CODIMPORTACAO", "Cd Import")
                        Me.dgvGrupos.Columns.Add("NOMECARTAO", "Nome Cartao")
                        Me.dgvGrupos.Columns.Add("NOMETITULAR", "Titular")
                        Me.dgvGrupos.Columns.Add("CODACESSO", "Cd Acesso")
                        Me.dgvGrupos.Columns.Add("DATAVENCEMPR", "Dt Venc Empr")

                        With Me.dgvGrupos.Columns(0)
                            .ReadOnly = True
                            .Width = 100
                        End With

                        With Me.dgvGrupos.Columns(1)
                            ' Right-aligned so the money values line up on their decimal comma.
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .ReadOnly = True
                            .Width = 70
                        End With

                        With Me.dgvGrupos.Columns(2)
                            .ReadOnly = True
                            .Width = 80
                        End With

                        With Me.dgvGrupos.Columns(3)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .ReadOnly = True
                            .Width = 85
                        End With

                        With Me.dgvGrupos.Columns(4)
                            .ReadOnly = True
                            .Width = 125
                        End With

                        With Me.dgvGrupos.Columns(5)
                            .ReadOnly = True
                            .Width = 65
                        End With

                        With Me.dgvGrupos.Columns(6)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .ReadOnly = True
                            .Width = 140
                        End With

                        With Me.dgvGrupos.Columns(7)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .ReadOnly = True
                            .Width = 140
                        End With

                        With Me.dgvGrupos.Columns(8)
                            .ReadOnly = True
                            .Width = 65
                        End With

                        With Me.dgvGrupos.Columns(9)
                            .ReadOnly = True
                            .Width = 80
                        End With

                        'crio as linhas necessarias
                        For i As Integer = 0 To Me._oTransacao.Count - 1 - iLinhasQueJaExistem
                            ' Rows are first added empty, then filled by index in the next loop.
                            Me.dgvGrupos.Rows.Add()
                        Next

                        'carrego os dados
                        For i As Integer = 0 To Me._oTransacao.Count - 1 - iLinhasQueJaExistem
                            Me.dgvGrupos.Rows(i).Cells(0).Value = Me._oTransacao(i).AUTORIZACAO_NUM
                            ' VALOR is read as an integer count of hundredths: a text of 1234
                            ' becomes 1234 / 100 = 12.34. That value is formatted to two decimals
                            ' by objAUX.FormatDec, and any dot in the result is replaced with a
                            ' comma for display.
                            Me.dgvGrupos.Rows(i).Cells(1).Value = objAUX.FormatDec(objAUX.IXROVELStrToInt(Me._oTransacao(i).VALOR) / 100, 2, True).Replace(".", ",")
                            Me.dgvGrupos.Rows(i).Cells(2).Value = Me._oTransacao(i).DATAPARCELA
                            Me.dgvGrupos.Rows(i).Cells(3).Value = Me._oTransacao(i).HISTORICO
                            Me.dgvGrupos.Rows(i).Cells(4).Value = Me._oTransacao(i).CARTAO
                            Me.dgvGrupos.Rows(i).Cells(5).Value = Me._oTransacao(i).CODIMPORTACAO
                            Me.dgvGrupos.Rows(i).Cells(6).Value = Me._oTransacao(i).NOMECARTAO
                            Me.dgvGrupos.Rows(i).Cells(7).Value = Me._oTransacao(i).NOMETITULAR
                            Me.dgvGrupos.Rows(i).Cells(8).Value = Me._oTransacao(i).CODACESSO
                            Me.dgvGrupos.Rows(i).Cells(9).Value = Me._oTransacao(i).DATAVENCEMPR
                        Next
                    End If
                End If

            ' Payments mode, the only one where a double-click starts the authorizations query.
            Case clsWSConvenio.enumWSConvenio_ADM.Pagamentos_Realizados
                If Not Me._oPagamento Is Nothing Then
                    If Me._oPagamento.Count > 0 Then
                        Me.Text = "Pagamentos Realizados"

                        'criar as colunas
                        Me.dgvGrupos.Columns.Add("CRED_ID", "Cred ID")
                        ' The double-click handler looks this column up by name, so the name must
                        ' stay PAGAMENTO_CRED_ID.
                        Me.dgvGrupos.Columns.Add("PAGAMENTO_CRED_ID", "Pagto ID")
                        Me.dgvGrupos.Columns.Add("DATA_PGTO", "Dt Pagto")
                        Me.dgvGrupos.Columns.Add("VALOR_TOTAL", "Valor Total")
                        Me.dgvGrupos.Columns.Add("PER_COMISSAO", "Comissao %")
                        Me.dgvGrupos.Columns.Add("VALOR_COMISSAO", "Comissao $")
                        Me.dgvGrupos.Columns.Add("VALOR_PAGO", "Valor Pago")
                        Me.dgvGrupos.Columns.Add("TAXAS_FIXAS", "Tx Fixas")
                        Me.dgvGrupos.Columns.Add("TAXAS_VARIAVEIS", "Tx Variaveis")
                        Me.dgvGrupos.Columns.Add("SO_CONFIRMADAS", "SO Confirmadas")

                        With Me.dgvGrupos.Columns(0)
                            .ReadOnly = True
                            .Width = 65
                        End With

                        With Me.dgvGrupos.Columns(1)
                            .ReadOnly = True
                            .Width = 65
                        End With

                        With Me.dgvGrupos.Columns(2)
                            .ReadOnly = True
                            .Width = 80
                        End With

                        With Me.dgvGrupos.Columns(3)
                            ' Columns 3 to 8 hold money or percentage values and are all
                            ' right-aligned.
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .ReadOnly = True
                            .Width = 85
                        End With

                        With Me.dgvGrupos.Columns(4)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .ReadOnly = True
                            .Width = 60
                        End With

                        With Me.dgvGrupos.Columns(5)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .ReadOnly = True
                            .Width = 65
                        End With

                        With Me.dgvGrupos.Columns(6)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .ReadOnly = True
                            .Width = 85
                        End With

                        With Me.dgvGrupos.Columns(7)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .ReadOnly = True
                            .Width = 65
                        End With

                        With Me.dgvGrupos.Columns(8)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .ReadOnly = True
                            .Width = 65
                        End With

                        With Me.dgvGrupos.Columns(9)
                            .ReadOnly = True
                            .Width = 70
                        End With

                        'crio as linhas necessarias
                        For i As Integer = 0 To Me._oPagamento.Count - 1 - iLinhasQueJaExistem
                            Me.dgvGrupos.Rows.Add()
                        Next

                        'carrego os dados
                        For i As Integer = 0 To Me._oPagamento.Count - 1 - iLinhasQueJaExistem
                            Me.dgvGrupos.Rows(i).Cells(0).Value = Me._oPagamento(i).CRED_ID
                            Me.dgvGrupos.Rows(i).Cells(1).Value = Me._oPagamento(i).PAGAMENTO_CRED_ID
                            ' Keeps only the first ten characters of the payment date. The text
                            ' must have at least that many, or Substring throws.
                            Me.dgvGrupos.Rows(i).Cells(2).Value = Me._oPagamento(i).DATA_PGTO.Substring(0, 10)
                            ' Same hundredths conversion as the transaction view: a raw 150000
                            ' becomes 1500.00 before formatting and comma replacement.
                            Me.dgvGrupos.Rows(i).Cells(3).Value = objAUX.FormatDec(objAUX.IXROVELStrToInt(Me._oPagamento(i).VALOR_TOTAL) / 100, 2, True).Replace(".", ",")
                            ' The commission percentage goes through the same division, so a raw
                            ' 250 is shown as 2.50 with a comma.
                            Me.dgvGrupos.Rows(i).Cells(4).Value = objAUX.FormatDec(objAUX.IXROVELStrToInt(Me._oPagamento(i).PER_COMISSAO) / 100, 2, True).Replace(".", ",")
                            Me.dgvGrupos.Rows(i).Cells(5).Value = objAUX.FormatDec(objAUX.IXROVELStrToInt(Me._oPagamento(i).VALOR_COMISSAO) / 100, 2, True).Replace(".", ",")
                            Me.dgvGrupos.Rows(i).Cells(6).Value = objAUX.FormatDec(objAUX.IXROVELStrToInt(Me._oPagamento(i).VALOR_PAGO) / 100, 2, True).Replace(".", ",")
                            Me.dgvGrupos.Rows(i).Cells(7).Value = objAUX.FormatDec(objAUX.IXROVELStrToInt(Me._oPagamento(i).TAXAS_FIXAS) / 100, 2, True).Replace(".", ",")
                            Me.dgvGrupos.Rows(i).Cells(8).Value = objAUX.FormatDec(objAUX.IXROVELStrToInt(Me._oPagamento(i).TAXAS_VARIAVEIS) / 100, 2, True).Replace(".", ",")
                            Me.dgvGrupos.Rows(i).Cells(9).Value = Me._oPagamento(i).SO_CONFIRMADAS
                        Next
                    End If
                End If

            ' Pending transactions: six columns, with values copied exactly as received.
            Case clsWSConvenio.enumWSConvenio_ADM.Transacoes_Pendentes
                If Not Me._oTransacaoPendente Is Nothing Then
                    If Me._oTransacaoPendente.Count > 0 Then
                        Me.Text = "Transações Pendentes"

                        'criar as colunas
                        Me.dgvGrupos.Columns.Add("TRANSID", "TransID")
                        Me.dgvGrupos.Columns.Add("DATAHORA", "Data/Hora")
                        Me.dgvGrupos.Columns.Add("CARTAO", "Cartão")
                        Me.dgvGrupos.Columns.Add("CPF", "CPF")
                        Me.dgvGrupos.Columns.Add("NOMECONVENIADO", "Nome")
                        Me.dgvGrupos.Columns.Add("OPERADOR", "Operador")

                        With Me.dgvGrupos.Columns(0)
                            .ReadOnly = True
                            .Width = 100
                        End With

                        With Me.dgvGrupos.Columns(1)
                            .ReadOnly = True
                            .Width = 110
                        End With

                        With Me.dgvGrupos.Columns(2)
                            .ReadOnly = True
                            .Width = 125
                        End With

                        With Me.dgvGrupos.Columns(3)
                            .ReadOnly = True
                            .Width = 85
                        End With

                        With Me.dgvGrupos.Columns(4)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .ReadOnly = True
                            .Width = 140
                        End With

                        With Me.dgvGrupos.Columns(5)
                            .ReadOnly = True
                            .Width = 65
                        End With

                        For i As Integer = 0 To Me._oTransacaoPendente.Count - 1 - iLinhasQueJaExistem
                            Me.dgvGrupos.Rows.Add()
                        Next

                        For i As Integer = 0 To Me._oTransacaoPendente.Count - 1 - iLinhasQueJaExistem
                            Me.dgvGrupos.Rows(i).Cells(0).Value = Me._oTransacaoPendente(i).TRANSID
                            Me.dgvGrupos.Rows(i).Cells(1).Value = Me._oTransacaoPendente(i).DATAHORA
                            Me.dgvGrupos.Rows(i).Cells(2).Value = Me._oTransacaoPendente(i).CARTAO
                            Me.dgvGrupos.Rows(i).Cells(3).Value = Me._oTransacaoPendente(i).CPF
                            Me.dgvGrupos.Rows(i).Cells(4).Value = Me._oTransacaoPendente(i).NOMECONVENIADO
                            Me.dgvGrupos.Rows(i).Cells(5).Value = Me._oTransacaoPendente(i).OPERADOR
                        Next
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' The grid is drawn only here, so the caller must set _enumFNC and the matching array before
    ''' the form loads.
    ''' </summary>
    Private Sub FormMObterTransacoesPendentes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.DesenharTela()
    End Sub

    Private Sub FormMObterTransacoesPendentes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' 120 is the key value of F9; every other key is ignored.
        Dim keyValue As Integer = CInt(e.KeyValue)

        Select Case keyValue
            Case 120 : Me.F9Button_Click(sender, New System.EventArgs)   'F9
        End Select
    End Sub

End Class
