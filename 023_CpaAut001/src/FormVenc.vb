' Generates an installment schedule for an order total, lets the user edit the due dates in a
' grid, and returns the result through public fields. Public fields carry the input (_dVlrPedido,
' _sFab, _sIdePed) and the output (_bF9 and _strVenc). Load builds the grid columns and defaults
' both inputs to 1. Enter in the installment box moves to the period box, and Enter there calls
' Adicionar to fill the grid. F8 clears the grid, F9 cancels with an empty list, and F12 copies
' the grid rows into _strVenc; each path except F8 ends in Sair, which closes the form.
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas

Public Class FormVenc

    Public _bF9 As Boolean
    ''' <summary>
    ''' Output list; it stays empty on cancel and is rebuilt from the grid on confirm.
    ''' </summary>
    Public _strVenc As New Generic.List(Of Vencimento)
    Public _dVlrPedido As Decimal = 0D
    Public _sFab As String = String.Empty
    Public _sIdePed As String = String.Empty

    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Set once a date cell is validated, so the next key typed in the date column replaces the
    ''' text instead of appending to it.
    ''' </summary>
    Private _bSel As Boolean

    ''' <summary>
    ''' Values are grid column indexes and must match the order in which Desenhar adds the columns,
    ''' or every cell lookup reads the wrong column.
    ''' </summary>
    Public Enum Colunas
        IDE_SEQFIS
        DTA_VENCIMENTO
        NRO_PARCELA
        VLR_VALOR
    End Enum


    Public Structure Vencimento
        Public sCOD_LOJA As String
        Public sCOD_RELACIONA As String
        Public sDTA_VENCIMENTO As String
        Public iIDE_SEQFIS As Integer
        Public iNRO_PARCELA As Integer
        Public iIDE_PEDIDO As Integer
        Public dVLR_VALOR As Decimal
    End Structure


    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Try
            ' Disabling the button while the handler runs blocks repeated clicks or key presses;
            ' both the normal path and the Catch re-enable it.
            If F8Button.Enabled Then
                F8Button.Enabled = False
                If MessageBox.Show(Me, "Confirma Limpeza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    If VencimentodataGridView.Rows.Count > 0 Then
                        VencimentodataGridView.Rows.Clear()
                        VencimentodataGridView.Refresh()
                    End If
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F8Button.Enabled = True
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Dim strVencto As New Vencimento
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                If VencimentodataGridView.RowCount > 0 Then


                    ' A new list is built on each confirm, so rows from an earlier attempt never
                    ' linger.
                    _strVenc = New Generic.List(Of Vencimento)

                    For Each gRow As DataGridViewRow In VencimentodataGridView.Rows
                        strVencto = New Vencimento
                        ' Cell values are converted implicitly to the structure's types; a value
                        ' that cannot be converted throws, and the Catch below shows the message.
                        strVencto.dVLR_VALOR = gRow.Cells(Colunas.VLR_VALOR).Value
                        strVencto.iIDE_SEQFIS = gRow.Cells(Colunas.IDE_SEQFIS).Value
                        strVencto.iNRO_PARCELA = gRow.Cells(Colunas.NRO_PARCELA).Value
                        strVencto.sDTA_VENCIMENTO = _oData.CToS(gRow.Cells(Colunas.DTA_VENCIMENTO).Value)

                        ' Empty fields are skipped, leaving the structure defaults (Nothing or 0).
                        ' _sIdePed is converted implicitly from text to Integer.
                        If _sFab <> String.Empty Then strVencto.sCOD_RELACIONA = _sFab
                        If _sIdePed <> String.Empty Then strVencto.iIDE_PEDIDO = _sIdePed


                        strVencto.sCOD_LOJA = Almevik.ProPublicas.sCodLoja

                        _strVenc.Add(strVencto)
                    Next

                    ' Passing False keeps the list just built, and _bF9 stays False so the result
                    ' counts as confirmed.
                    Sair(False)
                Else
                    MessageBox.Show(Me, "Adicione ao Menos 1 Vencimento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ParcelatextBox.Select()
                    ParcelatextBox.SelectAll()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub


    Private Sub Adicionar()

        Dim dVlrParcela As Decimal
        Dim dVlrDif As Decimal
        Dim sData As String = String.Empty
        Dim dDtaVencto As Date = Nothing

        Try
         
            ' Any existing schedule is fully replaced, not extended, and only after the user
            ' agrees.
            If VencimentodataGridView.RowCount > 0 Then

                If MessageBox.Show(Me, "Substitui Vencimento?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                Else
                    VencimentodataGridView.Rows.Clear()
                End If
                
            End If

            ' Blank inputs fall back to 1 installment and a 1-day period. A count of 0 makes the
            ' division below throw, which is rewrapped here and shown by the KeyDown handler.
            If ParcelatextBox.Text.Trim = String.Empty Then ParcelatextBox.Text = "1"
            If PeriodotextBox.Text.Trim = String.Empty Then PeriodotextBox.Text = "1"


            dVlrParcela = _dVlrPedido / Convert.ToInt32(ParcelatextBox.Text)
            dVlrParcela = objAUX.FormatDec(dVlrParcela, iCasasVlr, True)

            ' Rounding leftover: for 100 over 3 installments, if FormatDec yields 33.33, then
            ' dVlrDif = 100 - 3 × 33.33 = 0.01. That cent goes into the first installment, so the
            ' rows sum back to 100.
            dVlrDif = _dVlrPedido - (Convert.ToInt32(ParcelatextBox.Text) * dVlrParcela)

            ' Dates count from the company's billing date, not from today.
            dDtaVencto = drEmpresa.Item("DTA_FATURAMENTO")


            For iCont As Integer = 0 To Convert.ToInt32(ParcelatextBox.Text) - 1

                ' Periods add up over the loop, so the first due date is already one period after
                ' the start. With a 30-day period, 3 installments fall at +30, +60 and +90 days.
                dDtaVencto = dDtaVencto.AddDays(Convert.ToInt32(PeriodotextBox.Text))
                sData = _oData.DToC(dDtaVencto)

                If iCont = 0 Then
                    ' The first and third columns both receive the 1-based installment number.
                    VencimentodataGridView.Rows.Add(iCont + 1, sData, iCont + 1, dVlrParcela + dVlrDif)
                Else
                    VencimentodataGridView.Rows.Add(iCont + 1, sData, iCont + 1, dVlrParcela)

                End If

            Next

        Catch ex As Exception
            Throw New Exception("Erro Adicionar" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub Desenhar()

        Try

            ' Clearing first lets Desenhar run again without adding the columns twice.
            If VencimentodataGridView.ColumnCount > 0 Then
                VencimentodataGridView.Rows.Clear()
                VencimentodataGridView.Columns.Clear()
            End If
            
            With Me.VencimentodataGridView
                ' Column order here sets the indexes that Colunas relies on.
                .Columns.Add("IDE_SEQFIS", "IDE_SEQFIS") '0
                .Columns("IDE_SEQFIS").Visible = False

                .Columns.Add("DTA_VENCIMENTO", "VENCIMENTO") '1
                .Columns("DTA_VENCIMENTO").Width = 130
                .Columns("DTA_VENCIMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("NRO_PARCELA", "PARCELA") '2
                .Columns("NRO_PARCELA").Width = 100
                .Columns("NRO_PARCELA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("VLR_VALOR", "VALOR") '3
                .Columns("VLR_VALOR").Width = 100
                .Columns("VLR_VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            End With
        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormVenc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Desenhar()

            ParcelatextBox.Text = "1"
            PeriodotextBox.Text = "1"
            ParcelatextBox.Select()
            ParcelatextBox.SelectAll()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormVenc_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    ''' <summary>
    ''' bF9 True means cancel: the list is emptied so the caller gets no installments even after an
    ''' earlier confirm.
    ''' </summary>
    Private Sub Sair(bF9)
        Try
            _bF9 = bF9

            If _bF9 Then
                _strVenc = New Generic.List(Of Vencimento)
            End If

            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbCrLf & ex.Message)
        End Try
    End Sub


    Private Sub FormVenc_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Maps the function keys to the same handlers as the buttons, so each key shares the
            ' button's enable guard and confirmation prompts.
            Select Case (e.KeyValue)
                Case Keys.F8
                    F8Button_Click(F8Button, New EventArgs)
                Case Keys.F9
                    F9Button_Click(F9Button, New EventArgs)
                Case Keys.F12
                    F12Button_Click(F12Button, New EventArgs)
            End Select


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormVenc_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ParcelatextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PeriodotextBox.KeyPress, ParcelatextBox.KeyPress
        Try

            ' Only digits and control keys such as Backspace reach the installment and period
            ' boxes; all other characters are discarded.
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ParcelatextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ParcelatextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PeriodotextBox.KeyDown, ParcelatextBox.KeyDown
        Dim sNome As Object
        Try
            If e.KeyValue = Keys.Enter Then
                ' The sender is resolved by its control name at run time, since one handler serves
                ' both text boxes.
                sNome = sender.name

                If sNome = "ParcelatextBox" Then

                    PeriodotextBox.Select()
                    PeriodotextBox.SelectAll()

                ElseIf sNome = "PeriodotextBox" Then

                    ' Enter in the period box builds the schedule and then moves focus to the grid
                    ' for date editing.
                    Adicionar()
                    VencimentodataGridView.Select()

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ParcelatextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub VencimentodataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles VencimentodataGridView.KeyPress


        Dim iRow As Integer
        Dim iCol As Integer
        Dim sText As String = String.Empty

        Try

            iRow = Me.VencimentodataGridView.CurrentRow.Index
            iCol = Me.VencimentodataGridView.CurrentCell.ColumnIndex

            ' Date cells are edited by hand here: digits and "/" are appended, and Backspace drops
            ' the last character. Any other key leaves the text unchanged before it is written
            ' back.
            If iCol = Colunas.DTA_VENCIMENTO Then

                sText = VencimentodataGridView.Rows(iRow).Cells(iCol).Value.ToString


                If Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar.ToString = "/" Then
                    ' The first key after validation starts a fresh date: typing "1" over
                    ' "10/05/2024" leaves just "1".
                    If _bSel Then
                        sText = String.Empty
                        _bSel = False
                    End If

                    If Char.IsDigit(e.KeyChar) OrElse e.KeyChar.ToString = "/" Then
                        sText = sText & e.KeyChar
                    ElseIf e.KeyChar = Convert.ToChar(Keys.Back) AndAlso sText.Length >= 1 Then
                        sText = sText.Substring(0, sText.Length - 1)
                    End If
                End If

                VencimentodataGridView.Rows(iRow).Cells(iCol).Value = sText
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VencimentodataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VencimentodataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles VencimentodataGridView.CellValidated
        Try

            ' Only the date column arms replace-on-next-key mode.
            If e.ColumnIndex = Colunas.DTA_VENCIMENTO Then _bSel = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VencimentodataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
