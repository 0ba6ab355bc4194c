' Shows the items of a PBM authorization confirmation (_strRetorno.strItemPadrao) in a read-only
' grid, marks items with status 3 or 4, totals the discounts into a savings label and decides
' whether confirming with F12 is allowed. The caller sets _strRetorno, and optionally _oAguarde,
' before showing the form, because Load reads them at once through DesenharTela. DesenharTela sets
' _bBloquear, which keeps F12 off for the form's lifetime. F9, F12, their keys and the close box
' all go through Sair, which sets bDesfazer on _strRetorno and closes. _bPodeSair stops
' FormClosing from calling Sair a second time.
Imports Auxiliares.Publicas

Public Class FormExibirProdutos

    ''' <summary>
    ''' Sair reads this: when it is Nothing, or its _sQuemChama is "Y", the return is marked to be
    ''' undone.
    ''' </summary>
    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' Supplies every grid row. Sair writes bDesfazer back into it, so the caller reads the outcome
    ''' from here after the form closes.
    ''' </summary>
    Public _strRetorno As ClassPBM.ConfirmacaoAutorizacao
    Public _strPar As ClassPBM.Solicitacao

    Private _bAllPRDBLQ As Boolean
    ''' <summary>
    ''' Becomes True once any item has status 4, or status 3 with net different from gross. It stays
    ''' True, and every re-enable of F12 checks it.
    ''' </summary>
    Private _bBloquear As Boolean
    ''' <summary>
    ''' Sair sets it just before Close, so the FormClosing that follows lets the close through.
    ''' </summary>
    Private _bPodeSair As Boolean  'Para evitar que vá voltar na tela Produtos
    ''' <summary>
    ''' Created from the first highlighted cell's font and shared by all highlighted cells. The
    ''' Disposed handler releases it.
    ''' </summary>
    Private _fonteNegrito As Font

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        KeyPreview = True       'para capturar as Teclas de Funções

        MinimizeBox = False
        ShowIcon = False

        StartPosition = FormStartPosition.CenterScreen
        Text = "Produtos Consultados"

        ' Taken before maximizing, so the designer size becomes the smallest size the window can
        ' be restored to.
        MinimumSize = New Size(Width, Height)
        WindowState = FormWindowState.Maximized

        'Anchor
        dgvProdutos.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top

        LabelEconomizou.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ' Stays hidden until DesenharTela finds a positive total discount.
        LabelEconomizou.Font = New Font("Tahoma", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        LabelEconomizou.ForeColor = Color.Red
        LabelEconomizou.Visible = False

        LabelTransacao.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        LabelTransacao.Font = New Font("Tahoma", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        LabelTransacao.ForeColor = Color.Red
        ' With AutoSize off, the authorization number stays right-aligned inside the fixed label
        ' width at the top-right corner.
        LabelTransacao.AutoSize = False
        LabelTransacao.TextAlign = ContentAlignment.MiddleRight

        lblTopLine.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Left
        lblLeftLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top
        lblRightLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Top
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    ''' <summary>
    ''' Both buttons are disabled while Sair runs, so a repeated click or key does not run it twice.
    ''' F9 does not set DialogResult, unlike F12.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' KeyDown calls this handler directly, so this check is what ignores F9 while the
            ' button is off.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                ' Sair returns False only after it has caught and shown an error. The buttons then
                ' come back, and F12 only if no item blocks it.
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

    ''' <summary>
    ''' Sair("F12") closes without touching bDesfazer. DialogResult OK then tells the caller the
    ''' items were confirmed.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            ' This check is what keeps the F12 key from confirming while _bBloquear has the button
            ' disabled.
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                Call Sair("F12")
                Me.DialogResult = DialogResult.OK
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = Not _bBloquear
        End Try
    End Sub

    ''' <summary>
    ''' Colours rows from the hidden status column. Status 3 or 4 gets bold text. It is red for
    ''' status 4 or a discounted status 3, and blue for status 3 with no discount.
    ''' </summary>
    Private Sub dgvProdutos_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvProdutos.CellFormatting
        ' Skips the header row (RowIndex -1) and rows whose status cell is empty, so unmarked rows
        ' keep the default style.
        If e.Value IsNot Nothing AndAlso e.RowIndex >= 0 AndAlso dgvProdutos.Rows(e.RowIndex).Cells("statusProdutoCodigo").Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(dgvProdutos.Rows(e.RowIndex).Cells("statusProdutoCodigo").Value.ToString()) Then
            Dim statusProdutoCodigo = dgvProdutos.Rows(e.RowIndex).Cells("statusProdutoCodigo").Value.ToString()

            If statusProdutoCodigo = "3" OrElse statusProdutoCodigo = "4" Then
                ' Compares the texts DesenharTela wrote into the cells. For example, "10,00"
                ' against "8,50" means a discount, so the row is red.
                Dim temDesconto = (dgvProdutos.Rows(e.RowIndex).Cells("dVlrPrdBruto").Value.ToString() <> dgvProdutos.Rows(e.RowIndex).Cells("precoLiquidoFinal").Value.ToString())

                ' Built once, from the font name and size of the first cell that needs it.
                If _fonteNegrito Is Nothing Then _fonteNegrito = New Font(e.CellStyle.Font.Name, e.CellStyle.Font.Size, FontStyle.Bold)
                e.CellStyle.Font = _fonteNegrito
                If statusProdutoCodigo = "4" OrElse temDesconto Then
                    'Fonte vermelha, negrito
                    e.CellStyle.ForeColor = Color.Red
                Else
                    'Fonte azul, negrito
                    e.CellStyle.ForeColor = Color.Blue
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds columns and rows from scratch on each call, then sets F12, the authorization label
    ''' and the savings label.
    ''' </summary>
    Private Sub DesenharTela()
        Dim sStatus_des As String
        Dim Ultimo_REG As Integer
        Dim Economizou As Decimal

        Ultimo_REG = -1
        Economizou = 0

        'Limpa o grid
        dgvProdutos.Columns.Clear()
        dgvProdutos.Rows.Clear()

        'Configurações do DataGridView
        dgvProdutos.RowHeadersVisible = False
        dgvProdutos.AllowUserToAddRows = False

        dgvProdutos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells                'Ajusta tamanho da linha no Texto
        dgvProdutos.DefaultCellStyle.WrapMode = DataGridViewTriState.True                   'Quebra Texto no campo
        dgvProdutos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter  'Alinhamento Center
        dgvProdutos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvProdutos.ReadOnly = True

        dgvProdutos.RowsDefaultCellStyle.BackColor = Color.Bisque
        dgvProdutos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        ' The grid was just cleared, so this is 0 and both loops cover items 0 to Count-1. With 3
        ' items, rows 0, 1 and 2 are filled.
        Ultimo_REG = dgvProdutos.Rows.Count

        'Verifica se já foi retornado algo pela Classe
        'e tem registro
        If (_strRetorno.strItemPadrao IsNot Nothing) AndAlso (_strRetorno.strItemPadrao.Count > 0) Then

            'Cabeçalho
            dgvProdutos.Columns.Add("codigoBarra", "EAN")
            dgvProdutos.Columns.Add("descricao", "Descrição")
            dgvProdutos.Columns.Add("precoBrutoLoja", "Pr Unit")
            dgvProdutos.Columns.Add("quantidadesol", "Qtd Sol")
            dgvProdutos.Columns.Add("quantidadeaut", "Qtd Aut")
            dgvProdutos.Columns.Add("dVlrPrdBruto", "Total Bruto")
            dgvProdutos.Columns.Add("dDescontoPercentual", "Desc %")
            dgvProdutos.Columns.Add("dDescontoValor", "Desc $")
            dgvProdutos.Columns.Add("precoLiquidoFinal", "Total")
            dgvProdutos.Columns.Add("statusProduto", "Retorno Administradora")
            dgvProdutos.Columns.Add("statusProdutoCodigo", "Status")

            'Configuração das colunas
            With dgvProdutos.Columns(0)     'CodigoEAN
                .ReadOnly = True
                .Width = 105
            End With

            With dgvProdutos.Columns(1)     'Descrição
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .ReadOnly = True
                .Width = 200
            End With

            With dgvProdutos.Columns(2)     'PrecoBrutoLoja (Preço Unitário)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 55
            End With

            With dgvProdutos.Columns(3)     'Quantidade Solicitada
                .ReadOnly = True
                .Width = 25
            End With

            With dgvProdutos.Columns(4)     'Quantidade Autorizada
                .ReadOnly = True
                .Width = 25
            End With

            With dgvProdutos.Columns(5)     'dVlrPrdBruto(Preço Bruto)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 55
            End With

            With dgvProdutos.Columns(6)     'Desc %
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 40
            End With

            With dgvProdutos.Columns(7)     'Desc $
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 40
            End With

            With dgvProdutos.Columns(8)     'Total (Preço líquido unitário )
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 50
            End With

            With dgvProdutos.Columns(9)     'Retorno Administradora
                .ReadOnly = True
                .Width = 150
            End With

            ' Hidden but still needed: it holds the raw status that CellFormatting reads.
            With dgvProdutos.Columns(10)     'Status do produto
                .Visible = False
                .ReadOnly = True
                .Width = 30
            End With

            'Preenche o grid
            For i As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - Ultimo_REG
                ' All rows are added first, so the second loop can address them by index.
                dgvProdutos.Rows.Add()
            Next

            For i As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - Ultimo_REG
                dgvProdutos.Rows(i).Cells(0).Value = _strRetorno.strItemPadrao(i).sCodEAN
                dgvProdutos.Rows(i).Cells(1).Value = _strRetorno.strItemPadrao(i).sDscPrd
                ' Dots are turned into commas so amounts show a comma as the decimal separator.
                dgvProdutos.Rows(i).Cells(2).Value = objAUX.FormatDec(_strRetorno.strItemPadrao(i).dVlrPrcAtUnit, 2, True).Replace(".", ",")
                ' Int drops any fractional part of the quantity before display.
                dgvProdutos.Rows(i).Cells(3).Value = Int(_strRetorno.strItemPadrao(i).dQtdSolicitada)
                dgvProdutos.Rows(i).Cells(4).Value = Int(_strRetorno.strItemPadrao(i).dQtdAutorizada)
                dgvProdutos.Rows(i).Cells(5).Value = objAUX.FormatDec(_strRetorno.strItemPadrao(i).dVlrPrdBruto, 2, True).Replace(".", ",")
                dgvProdutos.Rows(i).Cells(6).Value = objAUX.FormatDec(_strRetorno.strItemPadrao(i).dDescontoPercentual, 2, True).Replace(".", ",")
                dgvProdutos.Rows(i).Cells(7).Value = objAUX.FormatDec(_strRetorno.strItemPadrao(i).dDescontoValor, 2, True).Replace(".", ",")
                dgvProdutos.Rows(i).Cells(8).Value = objAUX.FormatDec(_strRetorno.strItemPadrao(i).dVlrPrdLiq, 2, True).Replace(".", ",")

                ' The check runs only while nothing blocks yet, so one blocking item is enough.
                If Not _bBloquear Then _bBloquear = (_strRetorno.strItemPadrao(i).sStatus = "4")

                'Status = 3 Consulta preço
                If Not _bBloquear Then _bBloquear = (_strRetorno.strItemPadrao(i).sStatus = "3" AndAlso _strRetorno.strItemPadrao(i).dVlrPrdLiq <> _strRetorno.strItemPadrao(i).dVlrPrdBruto)

                sStatus_des = _strRetorno.strItemPadrao(i).sStatus & " - "
                ' The text starts with the raw code, for example "2 - COM Desconto da
                ' Administradora". Codes outside 1 to 4 show "Reservado".
                Select Case objAUX.IXROVELStrToInt(_strRetorno.strItemPadrao(i).sStatus)
                    Case 1
                        sStatus_des = sStatus_des & "Sem Desconto da Administradora"
                    Case 2
                        sStatus_des = sStatus_des & "COM Desconto da Administradora"
                    Case 3
                        sStatus_des = sStatus_des & "Desconto não Permito"
                    Case 4
                        sStatus_des = sStatus_des & "Venda não Permitida."
                    Case Else
                        sStatus_des = sStatus_des & "Reservado"
                End Select

                dgvProdutos.Rows(i).Cells(9).Value = sStatus_des
                dgvProdutos.Rows(i).Cells(10).Value = _strRetorno.strItemPadrao(i).sStatus

                ' Adds up the discount of every item, including the blocking ones.
                Economizou += _strRetorno.strItemPadrao(i).dDescontoValor
            Next
            F12Button.Enabled = Not _bBloquear

            LabelTransacao.Text = _strRetorno.sNroAutorizacao

            ' The label appears only for a positive total. A total of 0 leaves it hidden.
            If Economizou > 0 Then
                LabelEconomizou.Text = "Você Economizou: R$ " & objAUX.FormatDec(Economizou.ToString(), 2, True).Replace(".", ",")
                LabelEconomizou.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' This runs for the close box and for the Close that Sair calls. Only the first case calls
    ''' Sair("OU"), and the close is cancelled if Sair fails.
    ''' </summary>
    Private Sub FormExibirProdutos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'Não permito finalizar o programa pelo botão X
        If Not _bPodeSair Then
            If Not Sair("OU") Then
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Flags are reset before drawing, so _bBloquear starts False for each load.
    ''' </summary>
    Private Sub FormExibirProdutos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _bAllPRDBLQ = True
        _bBloquear = False
        _bPodeSair = False

        'DesenharTela
        Call DesenharTela()
    End Sub

    ''' <summary>
    ''' sQuemChama is "F9", "F12" or "OU", the last coming from FormClosing. It returns True unless
    ''' an exception is caught.
    ''' </summary>
    Public Function Sair(sQuemChama As String) As Boolean
        Dim bRet As Boolean = True

        Try
            ' F9 and the close box set bDesfazer: True when there is no _oAguarde or its
            ' _sQuemChama is "Y", False otherwise. F12 leaves the value as it was.
            If sQuemChama <> "F12" Then _strRetorno.bDesfazer = (_oAguarde Is Nothing OrElse _oAguarde._sQuemChama = "Y")

            ' "OU" arrives while the form is already closing, so Close is not called again.
            If sQuemChama <> "OU" Then
                If bRet Then
                    _bPodeSair = True
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            bRet = False
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Sair = bRet
    End Function

    ''' <summary>
    ''' Releases the shared bold font created by CellFormatting.
    ''' </summary>
    Private Sub FormExibirProdutos_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If _fonteNegrito IsNot Nothing Then
            _fonteNegrito.Dispose()
            _fonteNegrito = Nothing
        End If
    End Sub

    ''' <summary>
    ''' KeyPreview lets the form see F9 (key value 120) and F12 (key value 123) before any control
    ''' does. Those keys go to the button handlers, whose Enabled checks still apply.
    ''' </summary>
    Private Sub FormExibirProdutos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case 120 'F9
                Call F9Button_Click(sender, New System.EventArgs)

            Case 123 'F12
                Call F12Button_Click(sender, New System.EventArgs)

        End Select
    End Sub

End Class
