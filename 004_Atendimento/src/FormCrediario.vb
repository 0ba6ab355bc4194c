' Lets the user pick an installment plan for a sale amount and hands the choice back through
' public fields. On load it reads the store's plans into _dtCrediario and computes each plan's
' total with interest and its installment value. It lists each plan as a fixed-width line, in the
' same order as the rows. F12, or Enter on the list, confirms: unless bAtendimento is set,
' FormFatura is opened first to build oFatura, then Confirmar fills _dtCred with the chosen plan
' and closes. F9 or Escape abandons and clears _drCred and oFatura; the caller must set _drCliente
' and _dVlrVenda before showing the form.
Imports Auxiliares.Publicas
Imports Almevik

Public Class FormCrediario

    ''' <summary>
    ''' Output table filled by Confirmar with a single row for the chosen plan; it is rebuilt on
    ''' each confirmation.
    ''' </summary>
    Public _dtCred As New DataTable
    Public _drCliente As DataRow
    ''' <summary>
    ''' Row of _dtCrediario for the confirmed plan, or Nothing after the user abandons.
    ''' </summary>
    Public _drCred As DataRow
    ''' <summary>
    ''' Sale amount that the interest percentage is applied to; it is also sent as the minimum-value
    ''' parameter of the plan query.
    ''' </summary>
    Public _dVlrVenda As Decimal
    Public oFatura As FaturaCrediario
    ''' <summary>
    ''' When True, confirmation skips FormFatura and oFatura stays Nothing.
    ''' </summary>
    Public bAtendimento As Boolean
    Dim _oComando As New Conexao.GenericCommand
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Plan rows read on load; row i matches list box item i, so SelectedIndex indexes both.
    ''' </summary>
    Dim _dtCrediario As New DataTable
    Dim oFaturaTemp As FaturaCrediario

    Private Sub F9Button_Click(sender As Object, e As EventArgs) _
        Handles F9Button.Click
        Try
            ' Checking Enabled blocks a second run when the key handler calls this while the
            ' confirmation box is still open.
            If F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                If MessageBox.Show(Me, "Abandona Operação ?", "Atenção",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' Clearing both results tells the caller nothing was chosen.
                    _drCred = Nothing
                    oFatura = Nothing
                    Call Sair()
                End If
                Me.F9Button.Enabled = True
                Me.F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) _
        Handles F12Button.Click
        Try
            If Me.F12Button.Enabled Then
                Me.F12Button.Enabled = False
                Me.F9Button.Enabled = False
                Dim blnOK As Boolean = True
                ' Reset first so that a cancelled FormFatura, or a failure, leaves no schedule
                ' from an earlier attempt.
                oFatura = Nothing
                If Not (bAtendimento) Then
                    blnOK = GetParcelas()
                End If
                If blnOK Then
                    Call Confirmar()
                End If
                Me.F9Button.Enabled = True
                Me.F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub

    Private Sub Confirmar()
        Dim iItem As New Integer
        Dim xPadrao As String = New String(String.Empty)
        Dim xTextoLinhaSelecionada As String = New String(String.Empty)
        Dim dVlrFinal, dVlrParcela As Decimal
        If MessageBox.Show(Me, "Confirma Geração de Títulos ?", "Atenção",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                        MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' With no selection, SelectedIndex is -1 and Rows(-1) throws; the exception reaches
            ' the F12 handler's Catch.
            iItem = CrediarioListBox.SelectedIndex
            _drCred = _dtCrediario.Rows(iItem)
            If Not (_drCred Is Nothing) Then
                _dtCred = New DataTable
                With _dtCred
                    .Columns.Add("VLR_FINAL") ' Decimal
                    .Columns.Add("VLR_PARCELA") ' Decimal
                    .Columns.Add("DTA_PARCELA") ' Date
                    .Columns.Add("NRO_PARCELA") ' Int16
                    .Columns.Add("DSC_TEXTO") ' String
                    .Columns.Add("NRO_INICIAL") ' Int16
                    .Columns.Add("QTD_PERIODO") ' Int16
                End With
                With _drCred
                    ' Total is the sale plus PER_JUROS percent of it, rounded to iCasasVlr places:
                    ' a sale of 100 at 10 gives 100 + 10/100*100 = 110.
                    dVlrFinal = CDec(objAUX.FormatDec(_dVlrVenda + (.Item("PER_JUROS") / 100 * _dVlrVenda), ProPublicas.iCasasVlr, True))
                    ' Unrounded installment value: 110 over QTD_PARCELAS 4 gives 27.5.
                    dVlrParcela = dVlrFinal / .Item("QTD_PARCELAS")
                    ' First due date is the company billing date plus NRO_INICIAL days, kept as
                    ' text in the DToST form.
                    xTextoLinhaSelecionada = objDATA.DToST(DateAdd(DateInterval.Day, .Item("NRO_INICIAL"), CDate(drEmpresa.Item("DTA_FATURAMENTO"))), False)
                    ' Display text with wider fields than the list box line and values at
                    ' iCasasVlr places; it is stored in DSC_TEXTO.
                    xPadrao = objSTR.PadL(.Item("QTD_PARCELAS"), If(.Item("QTD_PARCELAS").ToString.Length > 1, 6 - .Item("QTD_PARCELAS").ToString.Length, 5), " ") &
                                  objSTR.PadL(objAUX.FormatDec(CStr(dVlrParcela), ProPublicas.iCasasVlr, True), 25, " ") &
                                  objSTR.PadL(objDATA.SToC(xTextoLinhaSelecionada), 20, " ") &
                                  objSTR.PadL(objAUX.FormatDec(CStr(dVlrFinal), ProPublicas.iCasasVlr, True), 23, " ") &
                                  objSTR.PadL(.Item("QTD_PERIODO"), 24, " ") &
                                  " dias"
                    ' Values follow the column order declared above.
                    _dtCred.Rows.Add(dVlrFinal,
                                    dVlrParcela,
                                    xTextoLinhaSelecionada,
                                    .Item("QTD_PARCELAS").ToString,
                                    xPadrao,
                                    .Item("NRO_INICIAL"),
                                    .Item("QTD_PERIODO")
                                    )
                End With
            End If
            ' Closes whenever the user answers Yes, whether or not a row was recorded.
            Call Sair()
        End If
    End Sub

    Private Sub FormCrediario_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        Dim xTexto As String = New String(String.Empty)
        Dim xPadrao As String = New String(String.Empty)
        Dim dVlrFinal As Decimal = 0
        Dim dVlrParcela As Decimal = 0
        Try
            CrediarioListBox.Items.Clear()
            oFaturaTemp = Nothing
            ' A copy of any schedule passed in is kept in oFaturaTemp; with none passed in,
            ' oFatura stays Nothing.
            If Not (oFatura Is Nothing) Then
                oFaturaTemp = New FaturaCrediario
                oFaturaTemp = oFatura.Clone
            Else
                oFatura = Nothing
            End If
            ClienteLabel.Text = _drCliente.Item("COD_CLIENTE") & " - " & _drCliente.Item("NOME_FANTASIA")
            ValorLabel.Text = objAUX.FormatDec(_dVlrVenda, 2, True)
            ' Without the local connection the abandon prompt is shown and loading stops.
            If Not (FuncoesClass.ConectarLocal(_oComando)) Then
                MessageBox.Show(Me, "Conexão Com a Base Local Fechada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call F9Button_Click(F9Button, New System.EventArgs)
                Exit Sub
            End If
            With _oComando
                .CommandText = ComandoClass.SelectCrediario
                With .Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@VLRMINIMO", _dVlrVenda)
                End With
            End With

            ' Plans are listed only when the read succeeds and returns rows; otherwise the form
            ' closes with a warning.
            If _oAdo.GenericReadSql(_dtCrediario, _oComando, "TB_CREDIARIO", Nothing, True) AndAlso _dtCrediario.Rows.Count > 0 Then
                For i As Integer = 0 To _dtCrediario.Rows.Count - 1
                    With _dtCrediario.Rows(i)
                        ' Same total formula as Confirmar, so the listed total matches the one
                        ' later recorded.
                        dVlrFinal = CDec(objAUX.FormatDec(_dVlrVenda + (.Item("PER_JUROS") / 100 * _dVlrVenda), ProPublicas.iCasasVlr, True))
                        dVlrParcela = dVlrFinal / .Item("QTD_PARCELAS")
                        xTexto = objDATA.DToST(DateAdd(DateInterval.Day, .Item("NRO_INICIAL"), CDate(drEmpresa.Item("DTA_FATURAMENTO"))), False)
                        ' The count field width is 5 for a one-digit count and 6 minus the length
                        ' otherwise, so 12 gets width 4. The money fields here use 2 decimals.
                        xPadrao = objSTR.PadL(.Item("QTD_PARCELAS"), If(.Item("QTD_PARCELAS").ToString.Length > 1, 6 - .Item("QTD_PARCELAS").ToString.Length, 5), " ") &
                                " " &
                                  objSTR.PadL(objAUX.FormatDec(CStr(dVlrParcela), 2, True), 13, " ") &
                                  " " &
                                  objSTR.PadC(objDATA.SToC(xTexto), 14, " ") &
                                  " " &
                                  objSTR.PadL(objAUX.FormatDec(CStr(dVlrFinal), 2, True), 17, " ") &
                                  " " &
                                  objSTR.PadL(.Item("QTD_PERIODO"), 6, " ") &
                                  " dias"
                        CrediarioListBox.Items.Add(xPadrao)
                        ' The rounded total is written back into the plan row.
                        .Item("VLR_FINAL") = dVlrFinal
                    End With
                Next
            Else
                MessageBox.Show(Me, "Não Há Parcelas Configuradas Para Esta Compra do Cliente !", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCrediario_Load",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormCrediario_Shown(sender As Object, e As EventArgs) _
        Handles MyBase.Shown
        Try
            CrediarioListBox.Select()
            ' With an empty list this assignment throws and the message box shows the error.
            CrediarioListBox.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCrediario_Shown",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function GetParcelas() As Boolean
        Dim blnOK As Boolean = False
        Try
            Dim frmFatura As New FormFatura
            With frmFatura
                .oFatura = New FaturaCrediario
                ' The schedule request is built from the selected row, with its total rounded to 2
                ' decimals. A fresh FaturaCrediario replaces the one created on the line above.
                .oFatura = New FaturaCrediario With {
                    .DataReferencia = objDATA.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO"))),
                    .IntervaloDias = _dtCrediario.Rows(CrediarioListBox.SelectedIndex).Item("QTD_PERIODO"),
                    .PrazoInicialDias = _dtCrediario.Rows(CrediarioListBox.SelectedIndex).Item("NRO_INICIAL"),
                    .QuantidadeParcelas = _dtCrediario.Rows(CrediarioListBox.SelectedIndex).Item("QTD_PARCELAS"),
                    .ValorTituloTotal = CDec(objAUX.FormatDec(_dVlrVenda + (_dtCrediario.Rows(CrediarioListBox.SelectedIndex).Item("PER_JUROS") / 100 * _dVlrVenda), 2, True)),
                    .ListaFaturas = Nothing
                }
                ' Only an OK result keeps the schedule FormFatura returns; any other result clears
                ' oFatura.
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    oFatura = .oFatura
                    blnOK = True
                Else
                    oFatura = Nothing
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, "GetParcelas: " & vbNewLine & ex.Message,
                            "Erro",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
        ' False on cancel or on an exception, which makes F12 skip Confirmar.
        Return blnOK
    End Function

    ''' <summary>
    ''' True when the selected line's leading count, read from its first five characters, is greater
    ''' than 1; an empty or non-numeric field gives False.
    ''' </summary>
    Private Function IsParcela() As Boolean
        Dim blnRET As Boolean = False
        If CrediarioListBox.SelectedIndex > -1 Then
            Dim xPadrao As String = CStr(CrediarioListBox.Items.Item(CrediarioListBox.SelectedIndex))
            If Not (String.IsNullOrWhiteSpace(xPadrao)) Then
                ' Substring(0, 5) throws if the line is shorter than five characters.
                xPadrao = xPadrao.Substring(0, 5).Trim
                Dim blnTemP As Integer
                Dim blnOK As Boolean = Integer.TryParse(xPadrao, blnTemP)
                If blnOK Then blnRET = (blnTemP > 1)
            End If
        End If
        Return blnRET
    End Function

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormCrediario_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles Me.KeyDown
        Try
            ' Escape and F9 both abandon; the handlers are called directly, so their Enabled
            ' guards still apply.
            Select Case e.KeyValue
                Case Keys.Escape, Keys.F9
                    Call F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New EventArgs)
                Case Keys.Enter
                    ' Enter confirms only while the list has focus, so Enter on the buttons keeps
                    ' its normal action.
                    If Me.ActiveControl Is CrediarioListBox Then
                        Call F12Button_Click(sender, New EventArgs)
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCrediario_KeyDown",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
