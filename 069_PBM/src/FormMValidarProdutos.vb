' A form that shows each product of a PBM authorization result in a read-only grid and lets the
' operator either accept it with F12 or cancel the whole transaction with F9 or by closing the
' window. On Load, DesenharTela builds the columns and rows from _strRetorno, writes each item's
' status text back through clsWSConvenio, and sets the flags that decide whether F12 is enabled.
' Every exit path goes through Sair, which asks for confirmation, runs the total cancellation and
' closes the form. _bPodeSair makes sure FormClosing does not ask again once Sair has already
' decided to close.
Imports Auxiliares

Public Class FormMValidarProdutos
    ''' <summary>
    ''' Wait form handed to the cancellation call; its _sQuemChama also decides whether the result
    ''' is marked for undo after a successful cancellation.
    ''' </summary>
    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' Authorization result that must be assigned before the form loads. Item i of strItemPadrao
    ''' becomes grid row i, and CellFormatting depends on that index match.
    ''' </summary>
    Public _strRetorno As ClassPBM.ConfirmacaoAutorizacao
    Public _strPar As ClassPBM.Solicitacao
    ''' <summary>
    ''' Set to True on Load and cleared by any item whose status is not 2, so it stays True only
    ''' when every item is blocked or there are no items.
    ''' </summary>
    Private _bAllPRDBLQ As Boolean
    ''' <summary>
    ''' Latches to True once any item requires a prescription but has no prescriber number; while
    ''' True, F12 stays disabled.
    ''' </summary>
    Private _bBloquear As Boolean  'apos cancelar nao pode F12
    ''' <summary>
    ''' True once Sair has chosen to close, so the FormClosing triggered by its own Close call
    ''' passes without asking again.
    ''' </summary>
    Private _bPodeSair As Boolean  'sair sem perguntar caso seja o F12
    ''' <summary>
    ''' Bold font created from the first styled cell and shared by every later styled cell; it is
    ''' disposed in FormClosed.
    ''' </summary>
    Private _fontNegrito As Font

    ''' <summary>
    ''' KeyPreview lets the form's KeyDown see F9 and F12 even while the grid has focus.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Produtos Consultados"
        ' The minimum size is taken from the designer size before maximizing, so restoring the
        ' window cannot shrink it below the original layout.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.WindowState = FormWindowState.Maximized

        ' The grid stretches with the window, while the frame labels and buttons stay pinned to
        ' their edges.
        dgvProdutos.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        LabelEconomizou.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        LabelEconomizou.Font = New Font("Tahoma", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        LabelEconomizou.ForeColor = Color.Red
        LabelEconomizou.Visible = False

        LabelID.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        LabelID.Font = New Font("Tahoma", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        LabelID.ForeColor = Color.Red
        LabelID.AutoSize = False
        LabelID.TextAlign = ContentAlignment.MiddleRight

        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    ''' <summary>
    ''' Cancels the transaction. Both buttons are disabled during the prompt so a repeated key press
    ''' cannot start a second cancellation.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' Because KeyDown calls this handler directly, the Enabled test is what blocks
            ' re-entry while a prompt is open.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' A False result means the user answered No, the cancellation returned False, or
                ' an error occurred. The form stays open, so the buttons are restored and F12
                ' again follows _bBloquear.
                If Not (Sair("F9")) Then
                    F9Button.Enabled = True
                    F12Button.Enabled = Not (_bBloquear)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = Not (_bBloquear)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts the authorization. Sair("F12") skips the question and closes the form.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                Sair("F12")
                ' Set after Sair, which has already called Close with _bPodeSair True.
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = Not (_bBloquear)
        End Try
    End Sub

    ''' <summary>
    ''' Styles whole rows of items with status 2 in bold red, and styles the Rec column in bold red
    ''' or bold blue depending on whether a prescriber number exists.
    ''' </summary>
    Private Sub dgvProdutos_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvProdutos.CellFormatting

        If e.Value Is Nothing Then Exit Sub
        ' Header cells (row -1) and empty cells keep the default style.
        If e.RowIndex < 0 Then Exit Sub

        'Trocar a cor da linha quando o StatusProd = 2 (produto desaprovado)
        If dgvProdutos.Rows(e.RowIndex).Cells("STATUSPROD").Value IsNot Nothing AndAlso
            Not String.IsNullOrEmpty(dgvProdutos.Rows(e.RowIndex).Cells("STATUSPROD").Value.ToString) AndAlso
            dgvProdutos.Rows(e.RowIndex).Cells("STATUSPROD").Value.ToString.Substring(0, 1) = "2" Then

            ' Reached when the row's STATUSPROD text starts with "2". Status 0 rows hold an empty
            ' string there and fail the emptiness test.
            e.CellStyle.ForeColor = Color.Red
            If _fontNegrito Is Nothing Then _fontNegrito = New Font(e.CellStyle.Font.Name, e.CellStyle.Font.Size, FontStyle.Bold)
            e.CellStyle.Font = _fontNegrito

            ' Leaving here keeps the red row styling from being overridden by the Rec column rule
            ' below.
            Exit Sub

        End If

        'Trocar a cor do campo REC quando a receita é obrigatória
        If dgvProdutos.Columns(e.ColumnIndex).Name.ToUpper = "OBRIGRECEITA" AndAlso
            e.Value.ToString = "S" Then

            ' Reads the item at the same index as the grid row. Red means the prescription is
            ' required but missing, which is also the condition that sets _bBloquear.
            If String.IsNullOrEmpty(_strRetorno.strItemPadrao(e.RowIndex).strReceita.sNUMPRESCRITOR) Then   'A VERMELHO
                e.CellStyle.ForeColor = Color.Red
            Else                                                                                            'A AZUL
                e.CellStyle.ForeColor = Color.Blue
            End If

            If _fontNegrito Is Nothing Then _fontNegrito = New Font(e.CellStyle.Font.Name, e.CellStyle.Font.Size, FontStyle.Bold)
            e.CellStyle.Font = _fontNegrito

        End If

    End Sub

    ' var grid que vai ser mostrado, tem definido as colunas visiveis e nao visiveis
    Private Sub DesenharTela()
        Dim sStatus As String
        ' Since the rows are cleared just before it is read, this becomes 0, and both loops below
        ' cover every item.
        Dim iQtdeProd As Integer = -1
        Dim decPontosEconomizados As Decimal = 0

        ' primeira vez que esta tela foi aberta
        ' montar o datagrid
        dgvProdutos.Columns.Clear()
        dgvProdutos.Rows.Clear()
        dgvProdutos.RowHeadersVisible = False
        ' Without this, the placeholder new row would be counted in Rows.Count and would receive
        ' no item.
        dgvProdutos.AllowUserToAddRows = False
        dgvProdutos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvProdutos.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgvProdutos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvProdutos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvProdutos.ReadOnly = True 'nao pode alterar os dados mesmos que tenha a opcao de escrita
        dgvProdutos.RowsDefaultCellStyle.BackColor = Color.Bisque
        dgvProdutos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        iQtdeProd = dgvProdutos.Rows.Count

        ' With no items, no columns or rows are built and F12 keeps its designer state. Only the
        ' loyalty message below can still appear.
        If _strRetorno.strItemPadrao IsNot Nothing AndAlso _strRetorno.strItemPadrao.Count > 0 Then

            ' The loops below fill cells by position, so the order of these Add calls must match
            ' the indexes 0 to 11.
            dgvProdutos.Columns.Add("CODBARRAS", "EAN")            '0      
            dgvProdutos.Columns.Add("DESCRICAO", "Descrição")         '1      
            dgvProdutos.Columns.Add("PRCUNIT", "Pr Unit")             '2      
            dgvProdutos.Columns.Add("QTDESOL", "Qtd Sol")             '3      
            dgvProdutos.Columns.Add("QTDEAUT", "Qtd Aut")             '4      
            dgvProdutos.Columns.Add("PRCUNITBRU", "Pr Unit Brut")     '5      
            dgvProdutos.Columns.Add("PERCDESC", "Desc %")             '6      
            dgvProdutos.Columns.Add("VLRDESC", "Desc $")              '7      
            dgvProdutos.Columns.Add("VLRLIQ", "Vl Liq")               '8      
            dgvProdutos.Columns.Add("OBRIGRECEITA", "Rec")            '9      
            ' CellFormatting finds this column by name to detect blocked rows.
            dgvProdutos.Columns.Add("STATUSPROD", "Retorno Administradora") '10     
            dgvProdutos.Columns.Add("MENSAGEM", "Mensagem")           '11     

            With dgvProdutos.Columns(0)
                .ReadOnly = True
                .Width = 105
            End With

            With dgvProdutos.Columns(1)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .ReadOnly = True
                .Width = 110
            End With                                      '1      

            With dgvProdutos.Columns(2)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 55
            End With                                      '2      

            With dgvProdutos.Columns(3)
                .ReadOnly = True
                .Width = 25
            End With                                      '3      

            With dgvProdutos.Columns(4)
                .ReadOnly = True
                .Width = 25
            End With                                      '4      

            With dgvProdutos.Columns(5)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 55
            End With                                      '5      

            With dgvProdutos.Columns(6)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 40
            End With                                      '6      

            With dgvProdutos.Columns(7)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 40
            End With                                      '7      

            With dgvProdutos.Columns(8)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 50
            End With                                      '8      

            With dgvProdutos.Columns(9)
                .ReadOnly = True
                .Width = 25
            End With                                      '9      

            With dgvProdutos.Columns(10)
                .ReadOnly = True
                .Width = 105
            End With                                      '10     

            With dgvProdutos.Columns(11)
                .ReadOnly = True
                .Width = 105
            End With                                      '11     

            ' adicionar uma linha
            For iRow As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - iQtdeProd
                ' Creates one empty row per item before any values are written.
                dgvProdutos.Rows.Add()
            Next

            ' jogar os valores nas linhas
            For iRow As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - iQtdeProd
                dgvProdutos.Rows(iRow).Cells(0).Value = _strRetorno.strItemPadrao(iRow).sCodEAN
                dgvProdutos.Rows(iRow).Cells(1).Value = _strRetorno.strItemPadrao(iRow).sDscPrd
                ' Monetary values are formatted to two decimals and shown with a comma separator.
                dgvProdutos.Rows(iRow).Cells(2).Value = Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(iRow).dVlrPrcAtUnit), 2, True).Replace(".", ",")
                ' Int drops the fraction, so a quantity of 2.9 is shown as 2.
                dgvProdutos.Rows(iRow).Cells(3).Value = Int(_strRetorno.strItemPadrao(iRow).dQtdSolicitada)
                dgvProdutos.Rows(iRow).Cells(4).Value = Int(_strRetorno.strItemPadrao(iRow).dQtdAutorizada)
                dgvProdutos.Rows(iRow).Cells(5).Value = Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(iRow).dVlrPrdBruto), 2, True).Replace(".", ",")
                dgvProdutos.Rows(iRow).Cells(6).Value = Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(iRow).dDescontoPercentual), 2, True).Replace(".", ",")
                dgvProdutos.Rows(iRow).Cells(7).Value = Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(iRow).dDescontoValor), 2, True).Replace(".", ",")
                dgvProdutos.Rows(iRow).Cells(8).Value = Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(iRow).dVlrPrdLiq), 2, True).Replace(".", ",")
                ' Only a case-insensitive "false" means not required; "True", or any other text,
                ' shows "S".
                If _strRetorno.strItemPadrao(iRow).sObrigaReceita.ToLower = "false" Then
                    dgvProdutos.Rows(iRow).Cells(9).Value = "N"
                Else
                    dgvProdutos.Rows(iRow).Cells(9).Value = "S"

                    ' Once set, later items cannot clear the flag, so one item missing a
                    ' prescriber number is enough to block F12.
                    If Not (_bBloquear) Then _bBloquear = String.IsNullOrEmpty(_strRetorno.strItemPadrao(iRow).strReceita.sNUMPRESCRITOR)
                End If

                If Publicas.objAUX.IXROVELStrToInt(_strRetorno.strItemPadrao(iRow).sStatus) <> 2 Then
                    _bAllPRDBLQ = False
                End If

                ' For example, status "3" becomes "3 - Mantém Desconto da Loja". Any code other
                ' than 0 to 3, such as 7, falls into "Reservado (BIG)".
                sStatus = _strRetorno.strItemPadrao(iRow).sStatus & " - "

                Select Case Publicas.objAUX.IXROVELStrToInt(_strRetorno.strItemPadrao(iRow).sStatus)
                    Case 0
                        sStatus = ""
                    Case 1
                        sStatus = sStatus & "Sem Desconto na Administradora"
                    Case 2
                        sStatus = sStatus & "Produto Bloqueado p/ Venda no Convênio"
                    Case 3
                        sStatus = sStatus & "Mantém Desconto da Loja"
                    Case Else
                        sStatus = sStatus & "Reservado (BIG)"
                End Select

                ' The grid receives the empty string for status 0, while the item itself is
                ' updated with "0 - OK".
                dgvProdutos.Rows(iRow).Cells(10).Value = sStatus
                If String.IsNullOrEmpty(sStatus) Then sStatus = "0 - OK"
                clsWSConvenio.UpdateMedicamentoString(_strRetorno.strItemPadrao(iRow), "STATUSPROD", sStatus)
                dgvProdutos.Rows(iRow).Cells(11).Value = _strRetorno.strItemPadrao(iRow).sMensagem01

                ' Adds up each item's discount value. For example, discounts of 3.50 and 1.25 give
                ' 4.75, shown as "4,75".
                decPontosEconomizados = decPontosEconomizados + _strRetorno.strItemPadrao(iRow).dDescontoValor
            Next

            ' Evaluated only after every item has been checked, so one blocking item anywhere
            ' disables F12.
            F12Button.Enabled = Not (_bBloquear)

            ' An empty points value is shown as "0".
            LabelPontosTrans.Text = "Pontos da Transação: " & IIf(String.IsNullOrEmpty(_strRetorno.strWSConvenio.sPONTOSTRANS), "0", _strRetorno.strWSConvenio.sPONTOSTRANS)

            LabelID.Text = _strRetorno.sNroAutorizacao

            If decPontosEconomizados > 0 Then
                LabelEconomizou.Text = "Você Economizou: R$ " & Publicas.objAUX.FormatDec(decPontosEconomizados.ToString, 2, True).Replace(".", ",")
                LabelEconomizou.Visible = True
            End If

        End If

        If Not (String.IsNullOrEmpty(_strRetorno.strWSConvenio.sMSGFID)) Then
            ' Each "|" in the loyalty message starts a new line. This message is shown even when
            ' the item list is empty.
            MessageBox.Show(_strRetorno.strWSConvenio.sMSGFID.Replace("|", vbCr), "Fidelidade", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' A close that did not come through Sair (for example the window's X button) asks whether to
    ''' cancel the transaction, and answering No keeps the form open.
    ''' </summary>
    Private Sub FormMValidarProdutos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not (_bPodeSair) Then
            ' "OU" stops Sair from calling Close itself, because a close is already in progress.
            If Not (Sair("OU")) Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Releases the shared bold font, if one was created.
    ''' </summary>
    Private Sub FormMValidarProdutos_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If _fontNegrito IsNot Nothing Then
            _fontNegrito.Dispose()
            _fontNegrito = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The flags are reset before DesenharTela, which relies on their starting values.
    ''' </summary>
    Private Sub FormMValidarProdutos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _bAllPRDBLQ = True
        _bBloquear = False
        _bPodeSair = False

        DesenharTela()
    End Sub

    ''' <summary>
    ''' Returns True when the form should close. Every caller except "F12" gets the cancel prompt,
    ''' and every caller except "OU" gets the form closed here when the result is True.
    ''' </summary>
    Public Function Sair(ByVal sQuemChama As String) As Boolean
        Sair = True

        Try
            ' este if está estranho mas está certo, se eu estou fechando a tela e não foi o f12, pergunto se quer cancelar a trnsação
            If sQuemChama <> "F12" Then
                ' No is the default button, so pressing Enter does not cancel the transaction.
                If MessageBox.Show(Me, "Cancelar Transação " & "[ " & _strRetorno.sNroAutorizacao & " ]", "Atenção", _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = _
                                   Windows.Forms.DialogResult.Yes Then
                    Dim oPar As ClassPBM.Solicitacao = Nothing
                    Dim oRet As ClassPBM.ConfirmacaoAutorizacao = Nothing

                    ' Only the authorization number is filled in for the cancellation request.
                    oPar.sNroAutorizacao = _strRetorno.sNroAutorizacao
                    ' Whether the form closes depends on this return value, not on oRet.bTrnOk.
                    Sair = clsWSConvenio.ADM_CancelamentoTOTAL("Y", oPar, oRet, _oAguarde)

                    ' On failure the returned message is displayed. On success the result is
                    ' marked for undo when there is no wait form or when the wait form was opened
                    ' by "Y".
                    If Not (oRet.bTrnOk) Then
                        Call clsWSConvenio.DisplayMsgPBM(Me, oRet.sMsg, "")
                    Else
                        _strRetorno.bDesfazer = _oAguarde Is Nothing OrElse _
                            _oAguarde._sQuemChama = "Y"
                    End If

                Else
                    ' The user declined, so the form stays open and the transaction is kept.
                    Sair = False
                End If
            End If

            If sQuemChama <> "OU" Then   'quando fechar, o windows ja fecha o formulario
                If Sair Then
                    ' Set before Close so the FormClosing it raises skips the prompt.
                    _bPodeSair = True
                    Me.Close()
                End If
            End If
            Exit Function

        Catch ex As Exception
            ' Any error keeps the form open and reports the message.
            Sair = False
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' With KeyPreview on, F9 and F12 run the same handlers as the buttons, including their Enabled
    ''' guards.
    ''' </summary>
    Private Sub FormMValidarProdutos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyValue
            Case Keys.F9
                F9Button_Click(sender, New System.EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New System.EventArgs)
        End Select

    End Sub

End Class
