' Shows the items of one authorization response in a read-only grid and closes on F9. A caller
' sets _enumFNC to Consultar_Autorizacao and fills _oAutorizacao and _oAguarde before showing the
' form. The Load event then calls DesenharTela, which rebuilds the grid's columns and copies one
' row per item. With the default _enumFNC the grid stays empty. The F9 key and the F9 button both
' end in F9Button_Click, which closes the form.
Imports Auxiliares.Publicas
Imports Conexao
Public Class FormPSMGridGenerica

    ''' <summary>
    ''' Wait dialog used by DesenharTela. It must be assigned before Load when an authorization is
    ''' shown, or the Display call throws.
    ''' </summary>
    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' Response whose header fields and itens list fill the grid. Nothing leaves the grid with no
    ''' columns and no rows.
    ''' </summary>
    Public _oAutorizacao As clsPSWS_CONSULTA_AUTORIZACOES_RET.Rootobject

    ''' <summary>
    ''' Selects what DesenharTela renders. Only Consultar_Autorizacao produces columns and rows, so
    ''' the Cancelamento_TOTAL default shows an empty grid.
    ''' </summary>
    Public _enumFNC As clsUltraCard.enumUltraCard_ADM = clsUltraCard.enumUltraCard_ADM.Cancelamento_TOTAL

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Transações"
        ' Locks the designer size as the smallest the window may take, so the anchored lines and
        ' grid never shrink below their drawn layout.
        Me.MinimumSize = New System.Drawing.Size(Width, Height)
        ' The grid stretches with the window, while the label lines stay pinned to their edges and
        ' keep framing it.
        dgvGrupos.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Anchored only to the bottom, the button keeps its relative horizontal position instead
        ' of stretching.
        F9Button.Anchor = AnchorStyles.Bottom
    End Sub

    Private Sub dgvGrupos_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvGrupos.CellMouseDoubleClick

        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
        End If

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' The Enabled check plus the immediate disable ignore a second press, from the key or
            ' a click, while closing runs. The catch re-enables the button so the user can retry.
            If F9Button.Enabled Then

                F9Button.Enabled = False

                Me.Close()

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub DesenharTela()

        ' Clearing first makes each call rebuild from scratch, which also means the Rows.Count
        ' read below is zero.
        dgvGrupos.Columns.Clear()
        dgvGrupos.Rows.Clear()

        dgvGrupos.RowHeadersVisible = False
        dgvGrupos.AllowUserToAddRows = False

        dgvGrupos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvGrupos.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        dgvGrupos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvGrupos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvGrupos.ReadOnly = True

        dgvGrupos.RowsDefaultCellStyle.BackColor = System.Drawing.Color.Bisque
        dgvGrupos.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.Beige

        ' Always 0 here because the rows were just cleared, so the loops below run once per item.
        ' With 3 items, _Index goes from 0 to 2.
        Dim _Filas As Integer = dgvGrupos.Rows.Count


        Dim _Index As Integer

        Select Case _enumFNC
            Case clsUltraCard.enumUltraCard_ADM.Consultar_Autorizacao
                If Not _oAutorizacao Is Nothing Then

                    ' Sets the wait dialog's message type before its text is displayed.
                    _oAguarde.sTpMsg = "999"
                    _oAguarde.Display("Aguarde Verificando Autorizações")

                    ' This column order fixes the Cells indexes used below: 0 is the authorization
                    ' code, 1 the beneficiary, 2 the EAN, and so on through 10, the message.
                    dgvGrupos.Columns.Add("codigoAutorizacao", "Autoriz")
                    dgvGrupos.Columns.Add("beneficiário", "Beneficiário")
                    dgvGrupos.Columns.Add("ean", "Código")
                    dgvGrupos.Columns.Add("descricao", "Descrição")
                    dgvGrupos.Columns.Add("qtdeSolicitada", "Qtd Solicitada")
                    dgvGrupos.Columns.Add("qtdeAutorizada", "Qtd Autorizada")
                    dgvGrupos.Columns.Add("mensagemitem", "Msg Produto")
                    dgvGrupos.Columns.Add("pmc", "(PMC)")
                    dgvGrupos.Columns.Add("precoVenda", "Preço Venda")
                    dgvGrupos.Columns.Add("valorAPagarBeneficiario", "A Pagar")
                    dgvGrupos.Columns.Add("mensagem", "Mensagem")

                    With dgvGrupos.Columns(0)
                        .ReadOnly = True
                        .Width = 80
                    End With

                    With dgvGrupos.Columns(1)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .Width = 150
                    End With

                    With dgvGrupos.Columns(2)
                        .ReadOnly = True
                        .Width = 85
                    End With

                    With dgvGrupos.Columns(3)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .Width = 150
                    End With

                    With dgvGrupos.Columns(4)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .ReadOnly = True
                        .Width = 65
                    End With

                    With dgvGrupos.Columns(5)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .ReadOnly = True
                        .Width = 65
                    End With

                    With dgvGrupos.Columns(6)
                        .ReadOnly = True
                        .Width = 130
                    End With

                    With dgvGrupos.Columns(7)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .ReadOnly = True
                        .Width = 70
                    End With

                    With dgvGrupos.Columns(8)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .ReadOnly = True
                        .Width = 70
                    End With

                    With dgvGrupos.Columns(9)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .ReadOnly = True
                        .Width = 70
                    End With


                    With dgvGrupos.Columns(10)
                        .ReadOnly = True
                        .Width = 130
                    End With

                    ' Adds all the empty rows first, so the second loop can address each row by
                    ' the same index as itens. An empty itens list gives a range of 0 to -1 and
                    ' adds no rows.
                    For _Index = 0 To _oAutorizacao.itens.Count - 1 - _Filas
                        dgvGrupos.Rows.Add()
                    Next

                    For _Index = 0 To _oAutorizacao.itens.Count - 1 - _Filas
                        ' The code and beneficiary come from the response header, so they repeat
                        ' on every item row.
                        dgvGrupos.Rows(_Index).Cells(0).Value = _oAutorizacao.codigoAutorizacao
                        dgvGrupos.Rows(_Index).Cells(1).Value = _oAutorizacao.beneficiario
                        dgvGrupos.Rows(_Index).Cells(2).Value = _oAutorizacao.itens.Item(_Index).ean
                        dgvGrupos.Rows(_Index).Cells(3).Value = _oAutorizacao.itens.Item(_Index).descricao
                        ' Numeric fields go through FormatDec with 2 decimals, and any dot is then
                        ' turned into a comma, so a result of 12.50 shows as 12,50.
                        dgvGrupos.Rows(_Index).Cells(4).Value = objAUX.FormatDec(CStr(_oAutorizacao.itens.Item(_Index).qtdeSolicitada), 2, True).Replace(".", ",")
                        dgvGrupos.Rows(_Index).Cells(5).Value = objAUX.FormatDec(CStr(_oAutorizacao.itens.Item(_Index).qtdeAutorizada), 2, True).Replace(".", ",")
                        dgvGrupos.Rows(_Index).Cells(6).Value = _oAutorizacao.itens.Item(_Index).mensagem
                        dgvGrupos.Rows(_Index).Cells(7).Value = objAUX.FormatDec(CStr(_oAutorizacao.itens.Item(_Index).pmc), 2, True).Replace(".", ",")
                        dgvGrupos.Rows(_Index).Cells(8).Value = objAUX.FormatDec(CStr(_oAutorizacao.itens.Item(_Index).precoVenda), 2, True).Replace(".", ",")
                        dgvGrupos.Rows(_Index).Cells(9).Value = objAUX.FormatDec(CStr(_oAutorizacao.itens.Item(_Index).valorAPagarBeneficiario), 2, True).Replace(".", ",")
                        ' The null-conditional leaves the cell empty when mensagens is Nothing
                        ' instead of throwing. The same response-level message appears on every
                        ' row.
                        dgvGrupos.Rows(_Index).Cells(10).Value = _oAutorizacao.mensagens?.mensagem

                    Next

                End If

        End Select

    End Sub

    Private Sub FormPSMGridGenerica_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs once at Load, so the public fields must already be set when the form is shown.
        DesenharTela()
    End Sub

    Private Sub FormPSMGridGenerica_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'F1=112 F2=113 F3=114 F4=115 F5=116 F6=117 F7=118 F8=119 F9=120 F10=121 F11=122 F12=123
        Select Case e.KeyValue
            ' Routes F9 through the button handler so the key and the click share the same disable
            ' guard.
            Case 120
                F9Button_Click(sender, New EventArgs)
        End Select
    End Sub

End Class
