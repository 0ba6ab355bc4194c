' Shows the items of a PBM sale authorization in a grid and lets the operator either continue
' (F12) or cancel the whole authorization (F9 or the close box). Load resets the two flags, and
' DesenharTela fills the grid from _strRetorno, which must be set before the form is shown. Any
' item whose status is not "0" sets _bBloquear, which keeps F12 disabled. Every exit goes through
' Sair: F9 and the close box ask for confirmation and run the total cancellation, while F12 skips
' both. Sair sets _bPodeSair before calling Close, so FormClosing lets that close through instead
' of asking again.
Imports System.Windows.Forms
Imports Auxiliares.Publicas

Public Class FormAutorizarVendaExibir
    '
    '   Dados recebidos
    '
    Public _oAguarde As FormAguarde            ' Form Aguarde
    ''' <summary>
    ''' Authorization result to display; DesenharTela reads it on Load and Sair writes bDesfazer to
    ''' it after a cancellation with bTrnOk set.
    ''' </summary>
    Public _strRetorno As ClassPBM.ConfirmacaoAutorizacao
    Public _strPar As ClassPBM.Solicitacao
    ''' <summary>
    ''' Becomes True once any item has a status other than "0" and is only reset on Load; every
    ''' place that re-enables F12 uses Not _bBloquear.
    ''' </summary>
    Private _bBloquear As Boolean
    ''' <summary>
    ''' Set by Sair just before it calls Close, so FormClosing lets that close through instead of
    ''' prompting and cancelling a second time.
    ''' </summary>
    Private _bPodeSair As Boolean
    ''' <summary>
    ''' Bold font for refused rows, created once and released when the form closes.
    ''' </summary>
    Private _fonteDestaque As Font
    '
    '   Cria o Form
    '
    Public Sub New()
        InitializeComponent()
        '
        '   Configurações do Form
        '
        Me.KeyPreview = True       ' para capturar as teclas de funções
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Produtos Consultados"
        ' Fixes the minimum at the designer size before maximizing, so a restored window cannot
        ' shrink below the layout the anchors assume.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.WindowState = FormWindowState.Maximized
        '
        '   Configurações dos Componentes
        '
        dgvProdutos.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        LabelEconomizou.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        LabelEconomizou.Font = New Font("Tahoma", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        LabelEconomizou.ForeColor = Color.Red
        LabelEconomizou.Visible = False

        LabelID.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        LabelID.Font = New Font("Tahoma", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        LabelID.ForeColor = Color.Red
        ' With AutoSize off, right alignment and the Top/Right anchor, the authorization number
        ' stays flush with the right edge whatever its length.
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
    '
    '   Botão F9 - sair (cancelar transação)
    '
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F9Button.Click
        Try
            ' KeyDown calls this handler directly, so this check makes a repeated F9 press do
            ' nothing while the buttons are disabled.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' Sair returns True only after it has closed the form; on False (operator said No,
                ' cancellation returned False, or an error) the buttons come back, F12 only if no
                ' item was refused.
                If Not Sair("F9") Then
                    F9Button.Enabled = True
                    F12Button.Enabled = Not _bBloquear
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = Not _bBloquear
        End Try
    End Sub
    '
    '   Botão F12 - Continuar (sair somente)
    '
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' F12 skips the prompt and cancellation, so Sair stays True, sets _bPodeSair and
                ' closes; its return value is not checked here.
                Sair("F12")
                ' Only this path sets DialogResult.OK; F9 and the close box never set it.
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = Not _bBloquear
        End Try
    End Sub
    '
    '   Destaca em vermelho as linhas não autorizadas
    '
    Private Sub dgvProdutos_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgvProdutos.CellFormatting
        ' RowIndex -1 is the header row, so only data cells with a value are styled.
        If e.Value IsNot Nothing AndAlso e.RowIndex >= 0 Then
            With dgvProdutos
                ' An empty or missing status leaves the row in normal colours.
                If Not .Rows(e.RowIndex).Cells("status").Value Is Nothing AndAlso Not String.IsNullOrEmpty(.Rows(e.RowIndex).Cells("status").Value.ToString()) Then
                    ' Same rule as DesenharTela, which blocks F12 for any status other than
                    ' exactly "0".
                    If .Rows(e.RowIndex).Cells("status").Value.ToString() <> "0" Then
                        e.CellStyle.ForeColor = Color.Red
                        ' The bold font takes the name and size of the first refused cell
                        ' formatted and is reused for every later refused cell instead of
                        ' allocating a Font per event.
                        If _fonteDestaque Is Nothing Then _fonteDestaque = New Font(e.CellStyle.Font.Name, e.CellStyle.Font.Size, FontStyle.Bold)
                        e.CellStyle.Font = _fonteDestaque
                    End If
                End If
            End With
        End If
    End Sub
    '
    '   Monta a tela com o resultado da venda
    '
    Private Sub DesenharTela()
        Dim baixo As Integer = -1
        Dim desconto As Decimal = 0
        ' Clearing both collections rebuilds the grid from scratch on every call.
        dgvProdutos.Columns.Clear()
        dgvProdutos.Rows.Clear()
        dgvProdutos.RowHeadersVisible = False
        dgvProdutos.AllowUserToAddRows = False
        dgvProdutos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        dgvProdutos.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgvProdutos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvProdutos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgvProdutos.ReadOnly = True
        dgvProdutos.RowsDefaultCellStyle.BackColor = Color.Bisque
        dgvProdutos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
        ' Read after the clear and with the new-row placeholder turned off, so baixo is 0 and the
        ' loops below cover one row per item: with 3 items both run from 0 to 2.
        baixo = dgvProdutos.Rows.Count
        '
        '   Verifica se existe uma lista
        '
        If _strRetorno.strItemPadrao IsNot Nothing Then
            If _strRetorno.strItemPadrao.Count > 0 Then
                dgvProdutos.Columns.Add("ean", "EAN")
                dgvProdutos.Columns.Add("descricao", "Descrição")
                dgvProdutos.Columns.Add("PRCUNIT", "Pr Unit")
                dgvProdutos.Columns.Add("QTDESOL", "Qtd Sol")
                dgvProdutos.Columns.Add("quantidade", "Qtd Aut")
                dgvProdutos.Columns.Add("PRCUNITBRU", "Pr Unit Brut")
                dgvProdutos.Columns.Add("PERCDESC", "Desc %")
                dgvProdutos.Columns.Add("VLRDESC", "Desc $")
                dgvProdutos.Columns.Add("VLRLIQ", "Vl Liq")
                dgvProdutos.Columns.Add("status", "STATUS")
                dgvProdutos.Columns.Add("msg", "Mensagem")

                ' Indexes 0 to 10 follow the order of the Columns.Add calls and are reused by
                ' Cells(n) in the fill loop, so adding or moving a column means renumbering all
                ' three places.
                With dgvProdutos.Columns(0)               ' Cod EAN
                    .ReadOnly = True
                    .Width = 105
                End With
                With dgvProdutos.Columns(1)               ' Descrição
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .ReadOnly = True
                    .Width = 110
                End With
                With dgvProdutos.Columns(2)              ' Vl Unit
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .ReadOnly = True
                    .Width = 55
                End With
                With dgvProdutos.Columns(3)              ' Qtd Sol
                    .ReadOnly = True
                    .Width = 25
                End With
                With dgvProdutos.Columns(4)              ' Qtd Autor
                    .ReadOnly = True
                    .Width = 25
                End With
                With dgvProdutos.Columns(5)              ' Vl bruto
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .ReadOnly = True
                    .Width = 55
                End With
                With dgvProdutos.Columns(6)              ' Desc %
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .ReadOnly = True
                    .Width = 40
                End With
                With dgvProdutos.Columns(7)             ' Desc valor
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .ReadOnly = True
                    .Width = 40
                End With
                With dgvProdutos.Columns(8)             ' Valor liquido
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .ReadOnly = True
                    .Width = 50
                End With
                With dgvProdutos.Columns(9)              ' status
                    .ReadOnly = True
                    .Width = 105
                End With
                With dgvProdutos.Columns(10)              ' MSG
                    .ReadOnly = True
                    .Width = 105
                End With
                '
                '   Adiciona as linhas e preenche o resultado da transação
                '
                For i As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - baixo
                    ' All rows are added before any is filled, so Rows(i) exists for every i in
                    ' the second loop.
                    dgvProdutos.Rows.Add()
                Next
                For i As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - baixo
                    dgvProdutos.Rows(i).Cells(0).Value = _strRetorno.strItemPadrao(i).sCodEAN
                    dgvProdutos.Rows(i).Cells(1).Value = _strRetorno.strItemPadrao(i).sDscPrd
                    ' Each money value goes through objAUX.FormatDec with 2 decimals and then has
                    ' every dot replaced by a comma.
                    dgvProdutos.Rows(i).Cells(2).Value = objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dVlrPrcAtUnit), 2, True).Replace(".", ",")
                    ' Int rounds the quantity down to a whole number: 2.7 shows as 2.
                    dgvProdutos.Rows(i).Cells(3).Value = Int(_strRetorno.strItemPadrao(i).dQtdSolicitada)
                    dgvProdutos.Rows(i).Cells(4).Value = Int(_strRetorno.strItemPadrao(i).dQtdAutorizada)
                    dgvProdutos.Rows(i).Cells(5).Value = objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dVlrPrdBruto), 2, True).Replace(".", ",")
                    dgvProdutos.Rows(i).Cells(6).Value = objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dDescontoPercentual), 2, True).Replace(".", ",")
                    dgvProdutos.Rows(i).Cells(7).Value = objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dDescontoValor), 2, True).Replace(".", ",")
                    dgvProdutos.Rows(i).Cells(8).Value = objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dVlrPrdLiq), 2, True).Replace(".", ",")
                    dgvProdutos.Rows(i).Cells(9).Value = _strRetorno.strItemPadrao(i).sStatus
                    dgvProdutos.Rows(i).Cells(10).Value = _strRetorno.strItemPadrao(i).sMensagem01

                    ' Once True it is no longer re-evaluated, so statuses "0","5","0" leave it
                    ' True from the second item on; a missing status compares as an empty string
                    ' and also counts as refused.
                    If _bBloquear = False Then _bBloquear = (_strRetorno.strItemPadrao(i).sStatus <> "0")
                    ' The total includes refused items' discounts too; 1.50 and 2.00 give 3.50.
                    desconto += _strRetorno.strItemPadrao(i).dDescontoValor

                Next
                F12Button.Enabled = Not _bBloquear
                LabelID.Text = _strRetorno.sNroAutorizacao

                If desconto > 0 Then
                    LabelEconomizou.Text = "Você Economizou: R$ " & objAUX.FormatDec(desconto.ToString, 2, True).Replace(".", ",")
                    LabelEconomizou.Visible = True
                End If
            End If
        End If
    End Sub

    Private Sub FormAutorizarVendaExibir_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs both for the close box and for Sair's own Me.Close, and _bPodeSair tells the two
        ' apart. With "OU", Sair prompts and cancels but does not call Close again, and a False
        ' result keeps the form open.
        If Not _bPodeSair AndAlso Not Sair("OU") Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FormAutorizarVendaExibir_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If _fonteDestaque IsNot Nothing Then
            ' Releases the shared bold font created in CellFormatting.
            _fonteDestaque.Dispose()
            _fonteDestaque = Nothing
        End If
    End Sub

    Private Sub FormAutorizarVendaExibir_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both flags are reset before drawing, because DesenharTela only ever raises _bBloquear
        ' and Sair only ever sets _bPodeSair.
        _bBloquear = False
        _bPodeSair = False
        DesenharTela()
    End Sub

    Function Sair(sQuemChama As String) As Boolean
        ' Defaults to True, so the F12 path, which skips the prompt block, is a successful exit
        ' unless an exception occurs.
        Sair = True
        Try
            If sQuemChama <> "F12" Then
                ' Button2 makes No the default, so pressing Enter on this prompt keeps the
                ' transaction.
                If MessageBox.Show(Me, "Cancelar Transação [ " & _strRetorno.sNroAutorizacao & " ]", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Dim _strSELECT As New ClassPBM.Solicitacao
                    Dim _strPAGTRET As New ClassPBM.ConfirmacaoAutorizacao
                    _strSELECT.sNroAutorizacao = _strRetorno.sNroAutorizacao
                    ' This result alone decides whether the form closes; bTrnOk only chooses
                    ' between showing the returned message and setting bDesfazer.
                    Sair = clsElloMais.ADM_CancelamentoTOTAL("Y", _strSELECT, _strPAGTRET, _oAguarde)
                    If Not _strPAGTRET.bTrnOk Then
                        clsElloMais.DisplayMsgPBM(Me, _strPAGTRET.sMsg, "")
                    Else
                        ' True when there is no waiting form or when its _sQuemChama is "Y".
                        _strRetorno.bDesfazer = _oAguarde Is Nothing OrElse _oAguarde._sQuemChama = "Y"
                    End If
                Else
                    Sair = False
                End If
            End If

            ' For "OU" the form is already closing, so calling Close here would re-enter
            ' FormClosing; the caller uses the return value instead.
            If sQuemChama <> "OU" Then
                If Sair Then
                    ' Must come before Close so FormClosing does not prompt again.
                    _bPodeSair = True
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            ' On any error the form stays open; for F9 the caller re-enables the buttons.
            Sair = False
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    '
    '   Faz o Tratamento das teclas de função
    '
    Private Sub FormAutorizarVendaExibir_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets these keys reach the form even when the grid has focus, and routing them
        ' through the click handlers keeps the Enabled checks in force.
        Select Case e.KeyValue
            Case Keys.F9
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
        End Select
    End Sub
End Class
