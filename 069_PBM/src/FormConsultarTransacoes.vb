Public Class FormConsultarTransacoes
    ''' <summary>
    ''' Wait-form instance that Confirmar hands on to clsUltraCard.COMConsultarTransacao and to the
    ''' result grid form; this class never assigns it.
    ''' </summary>
    Public _oAguarde As FormAguarde

    ''' <summary>
    ''' Closes the form with DialogResult.No, which the caller can read as a cancel. The buttons are
    ''' re-enabled only if closing throws, because a normal close leaves them unused.
    ''' </summary>
    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            ' The Enabled check matters because KeyDown calls this handler directly for Escape and
            ' F9, bypassing the control's own enabled state.
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                Me.DialogResult = DialogResult.No
                Call Sair()
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the query with both buttons disabled to block re-entry. The Finally block re-enables
    ''' them and re-shows the form whatever happens, since Confirmar hides the form during the
    ''' service call.
    ''' </summary>
    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                Call Confirmar()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F9Button.Enabled = True
            F12Button.Enabled = True
            If Not Me.Visible Then Me.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Validates the screen, builds a ConsultaAutorizacaoRequest from only the fields that are
    ''' filled, and hides the form while the service runs. Matching authorizations are listed in a
    ''' modal grid, and any message the service left in oResCli is then shown.
    ''' </summary>
    Private Sub Confirmar()
        Dim oReq As wsUltraCardV2.ConsultaAutorizacaoRequest
        Dim oResAut As wsUltraCardV2.ConsultaAutorizacaoResponse
        Dim oResCli As ClassPBM.ConfirmacaoAutorizacao
        Dim oFormGrid As FormMGridGenerica = Nothing

        Try
            If VerificarDadosTela() Then
                oReq = New wsUltraCardV2.ConsultaAutorizacaoRequest
                oResCli = New ClassPBM.ConfirmacaoAutorizacao
                oResAut = Nothing

                ' CLng throws on text that is not numeric. The Catch below then reports it, and
                ' the request is never sent.
                If Not String.IsNullOrEmpty(Me.MaskedTextBoxEmpresa.Text.Trim) Then oReq.codigoEmpresa = CLng(Me.MaskedTextBoxEmpresa.Text.Trim)
                ' Date text is tested with the mask slashes removed, so a mask with no digits
                ' counts as empty. By this point VerificarDadosTela has already rewritten both
                ' date fields through SToC or cleared them.
                If Not String.IsNullOrEmpty(Me.MaskedTextBoxdataFinal.Text.Replace("/", "").Trim) Then oReq.dataFinal = clsUltraCard._oData.CToD(Me.MaskedTextBoxdataFinal.Text.Trim)
                If Not String.IsNullOrEmpty(Me.MaskedTextBoxdataFinal.Text.Replace("/", "").Trim) Then oReq.dataInicial = clsUltraCard._oData.CToD(Me.MaskedTextBoxdataInicio.Text.Trim)
                If Not String.IsNullOrEmpty(Me.MaskedTextBoxMatricula.Text.Trim) Then oReq.matricula = CLng(Me.MaskedTextBoxMatricula.Text.Trim)
                oReq.numeroAutorizacao = Me.TextBoxAutorizacao.Text.Trim
                oReq.numeroNota = Me.MaskedTextBoxNota.Text.Trim

                Call Me.Hide()

                ' oResCli is passed in and read afterwards for bTrnOk and sMsg, so the call
                ' reports failure through it as well as through its return value.
                oResAut = clsUltraCard.COMConsultarTransacao(_oAguarde, oReq, oResCli)

                If oResAut IsNot Nothing Then
                    ' The grid opens only for a non-empty list. An empty result falls through to
                    ' the message check below.
                    If oResAut.autorizacoes IsNot Nothing AndAlso oResAut.autorizacoes.Count > 0 Then
                        oFormGrid = New FormMGridGenerica
                        oFormGrid._oAguarde = _oAguarde
                        oFormGrid._oAutorizacoes = oResAut.autorizacoes
                        oFormGrid._enumFNC = clsUltraCard.enumUltraCard_ADM.Consultar_Autorizacao
                        oFormGrid.ShowDialog(Me)
                    End If
                End If
                Call Me.Show()
                ' The message is shown when the transaction failed or whenever the service
                ' supplied any text, so successful calls can still show a notice.
                If Not oResCli.bTrnOk OrElse Not String.IsNullOrEmpty(oResCli.sMsg) Then Call clsUltraCard.DisplayMsgPBM(Me, oResCli.sMsg, "")
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Confirmar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not Me.Visible Then Me.Show()
            ' The grid was opened with ShowDialog, and a form closed that way is not disposed
            ' automatically, so it is disposed here.
            If Not oFormGrid Is Nothing Then
                oFormGrid.Dispose()
                oFormGrid = Nothing
            End If
        End Try
    End Sub

    Private Sub FormConsultarTransacoes_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clears any result left from an earlier use of this form instance, so a later close is
        ' not read as a stale cancel.
        Me.DialogResult = Windows.Forms.DialogResult.None
        Me.TextBoxAutorizacao.Select()
    End Sub

    Private Sub Sair()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when the filters form a valid query. Each failure shows its own notice and
    ''' moves focus to the field to correct.
    ''' </summary>
    Private Function VerificarDadosTela() As Boolean
        Dim sDataInicial As String = New String(String.Empty)
        Dim sDataFinal As String = New String(String.Empty)
        Dim bRet As Boolean = False

        Try
            sDataInicial = Me.MaskedTextBoxdataInicio.Text
            sDataFinal = Me.MaskedTextBoxdataFinal.Text
            ' VerificarData with "S" turns a valid dd/mm/yyyy into yyyymmdd and turns a blank or
            ' invalid date into "". From here on, an invalid date is treated exactly like an empty
            ' one.
            Call VerificarData("S", sDataInicial)
            Call VerificarData("S", sDataFinal)

            If Not String.IsNullOrEmpty(sDataInicial) Then Me.MaskedTextBoxdataInicio.Text = clsUltraCard._oData.SToC(sDataInicial) Else Me.MaskedTextBoxdataInicio.Text = ""
            If Not String.IsNullOrEmpty(sDataFinal) Then Me.MaskedTextBoxdataFinal.Text = clsUltraCard._oData.SToC(sDataFinal) Else Me.MaskedTextBoxdataFinal.Text = ""

            ' MaskedTextBoxEmpresa counts as a filter here, but the 90-day check below ignores it.
            If String.IsNullOrEmpty(Me.TextBoxAutorizacao.Text.Trim) AndAlso
            String.IsNullOrEmpty(sDataInicial) AndAlso
            String.IsNullOrEmpty(sDataFinal) AndAlso
            String.IsNullOrEmpty(Me.MaskedTextBoxEmpresa.Text.Trim) AndAlso
            String.IsNullOrEmpty(Me.MaskedTextBoxMatricula.Text.Trim) AndAlso
            String.IsNullOrEmpty(Me.MaskedTextBoxNota.Text.Trim) Then
                MessageBox.Show(Me, "Informar ao menos 1 dos Dados", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TextBoxAutorizacao.Focus()
            Else
                ' Both dates are required together. If only one date is valid, the other one
                ' counts as missing here.
                If (Not String.IsNullOrEmpty(sDataInicial) AndAlso String.IsNullOrEmpty(sDataFinal)) OrElse (String.IsNullOrEmpty(sDataInicial) AndAlso Not String.IsNullOrEmpty(sDataFinal)) Then
                    MessageBox.Show(Me, "Informar Data Inicial e Final", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.MaskedTextBoxdataInicio.Focus()
                Else
                    ' This is a plain string comparison. It orders dates correctly because
                    ' yyyymmdd strings sort the same way the dates do.
                    If Not String.IsNullOrEmpty(sDataInicial) AndAlso Not String.IsNullOrEmpty(sDataFinal) AndAlso (sDataFinal < sDataInicial) Then
                        MessageBox.Show(Me, "Data Final Menor que Data Inicial", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.MaskedTextBoxdataInicio.Focus()
                    Else
                        ' The 90-day cap applies only when the date range is the sole filter
                        ' besides company. For example, a range of 91 days with no matricula,
                        ' authorization or nota is rejected, while the same range with a nota
                        ' passes.
                        If String.IsNullOrEmpty(Me.MaskedTextBoxMatricula.Text.Trim) AndAlso String.IsNullOrEmpty(Me.TextBoxAutorizacao.Text.Trim) AndAlso String.IsNullOrEmpty(Me.MaskedTextBoxNota.Text.Trim) AndAlso Not String.IsNullOrEmpty(sDataInicial) AndAlso DateDiff(DateInterval.Day, clsUltraCard._oData.SToD(sDataInicial), clsUltraCard._oData.SToD(sDataFinal)) > 90 Then
                            MessageBox.Show(Me, "Intervalo Maior que 90 dias", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.MaskedTextBoxdataInicio.Focus()
                        Else
                            bRet = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception leaves bRet False, so Confirmar skips the query.
            MessageBox.Show(Me, ex.Message, "Erro VerificarDadosTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Validates sData in place. Blank input counts as valid but is set to "". Invalid input
    ''' returns False and is set to "". With sFuncao "S", a valid date is reordered by position:
    ''' characters 6–9, then 3–4, then 0–1, so dd/mm/yyyy becomes yyyymmdd. Any other sFuncao keeps
    ''' the valid text as it is.
    ''' </summary>
    Private Function VerificarData(ByVal sFuncao As String, ByRef sData As String) As Boolean
        Dim bRet As Boolean = False

        Try
            If Not String.IsNullOrEmpty(sData.Replace("/", "").Trim) Then
                bRet = clsUltraCard._oData.ValidaData(sData)
            Else
                bRet = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificarData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The rewrite sits in Finally, so sData is blanked even when ValidaData throws and
            ' bRet stays False.
            If bRet And Not String.IsNullOrEmpty(sData.Replace("/", "").Trim) Then
                If sFuncao = "S" Then
                    ' This assumes the full ten-character dd/mm/yyyy layout that the date mask
                    ' supplies.
                    sData = sData.Substring(6, 4) + sData.Substring(3, 2) + sData.Substring(0, 2)
                End If
            Else
                sData = ""
            End If
        End Try

        Return bRet
    End Function

    Private Sub FormConsultarTransacoes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keys pressed with Ctrl are ignored here, so Ctrl combinations keep their default
        ' behaviour.
        If Not e.Control Then
            Select Case e.KeyValue
                Case Keys.Escape, Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs())
                Case Keys.F12
                    Call F12Button_Click(sender, New System.EventArgs())
                Case Keys.Enter
                    If sender.GetType Is GetType(FormConsultarTransacoes) Then
                        If CType(sender, Form).ActiveControl.GetType Is GetType(System.Windows.Forms.MaskedTextBox) Then
                            If CType(CType(sender, Form).ActiveControl, MaskedTextBox).Name = Me.MaskedTextBoxdataInicio.Name OrElse CType(CType(sender, Form).ActiveControl, MaskedTextBox).Name = Me.MaskedTextBoxdataFinal.Name Then
                                ' Text is a property passed ByRef, so Visual Basic copies the
                                ' result back into it. An invalid date therefore clears the field,
                                ' and focus stays put because r is False.
                                Dim r As Boolean = VerificarData("C", CType(CType(sender, Form).ActiveControl, MaskedTextBox).Text)
                                If r Then Call Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
                            Else
                                ' Enter in the nota field, the last input, runs the query the same
                                ' way F12 does.
                                If CType(CType(sender, Form).ActiveControl, MaskedTextBox).Name = Me.MaskedTextBoxNota.Name Then
                                    Call F12Button_Click(sender, New System.EventArgs())
                                Else
                                    Call Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
                                End If
                            End If
                        Else
                            If CType(sender, Form).ActiveControl.GetType Is GetType(System.Windows.Forms.TextBox) Then
                                Call Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub

End Class
