''' <summary>
''' Edits the detail record of the product given in sCodPro. Load reads any existing record into the
''' radio buttons and text boxes, and pressing Enter in DetalheTextBox looks up a detail code. Once
''' loading ends, a text snapshot of the controls is stored in sTabela. VerificaTela compares a
''' fresh snapshot with it and, after confirmation, updates the record when Load found one or
''' inserts one otherwise. F9 runs the check and closes the form, F12 runs the check and then
''' follows the F9 path, and Enter moves focus from the radio buttons to quantity, duration and then
''' the detail code.
''' </summary>
Public Class FormDet003
  Public sCodPro As String = String.Empty
  ''' <summary>
  ''' Every query here reuses this one command, and each method replaces its CommandText and clears
  ''' its parameters before running it.
  ''' </summary>
  Private oSqlCmd As New Conexao.GenericCommand
  Private oAdoSeven As New Conexao.ADOSeven.GenericSql
  ''' <summary>
  ''' Holds the record read by Load, later replaced by whatever row the lookup browser returns;
  ''' Inserir sends the typed detail code only while this is not Nothing.
  ''' </summary>
  Private drDetalhe As DataRow = Nothing
  Private oMsg As New Auxiliares.FrmShowAlert
  ''' <summary>
  ''' Current snapshot written by VerificaTela; sTabela is the baseline it is compared against.
  ''' </summary>
  Private stela As String = String.Empty
  Private sTabela As String = String.Empty
  ''' <summary>
  ''' Set only when Load finds an existing record, and it makes VerificaTela update instead of
  ''' insert.
  ''' </summary>
  Private bDetalhe As Boolean = False
  Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
    Try
      If F9Button.Enabled Then
        F9Button.Select()
        ' Disabling the button while the check runs stops a second click or F9 press from starting
        ' another one; it is enabled again after Close returns.
        F9Button.Enabled = False
        VerificaTela()
        ' The form closes after the check whatever the user answered and whether or not the save
        ' succeeded.
        Close()
        F9Button.Enabled = True
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      F9Button.Enabled = True
    End Try

  End Sub

  Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
    Try
      If F12Button.Enabled Then
        F12Button.Select()
        F12Button.Enabled = False
        VerificaTela()
        F12Button.Enabled = True
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      F12Button.Enabled = True
    Finally
      ' Runs even if the check above threw, so the F9 path checks a second time and closes the
      ' form; after a successful save the baseline already matches, so no second prompt appears.
      F9Button_Click(sender, New System.EventArgs)
    End Try
  End Sub

  Private Function atualizar() As Boolean
    Try
      Dim sDet As Char
      ' Maps the radio buttons to the stored flag: S or G for the first two, and O whenever
      ' neither of them is checked.
      If ComprimidoRadioButton.Checked = True Then
        sDet = "S"
      ElseIf GotaRadioButton.Checked = True Then
        sDet = "G"
      Else
        sDet = "O"
      End If
      oSqlCmd.CommandText = CommandProduto.Atualizar_Detalhe()
      With oSqlCmd.Parameters
        .Clear()
        .AddWithValue("@CODPRODUTO", sCodPro)
        ' A blank detail code is sent as DBNull, so the column is cleared instead of holding an
        ' empty string.
        .AddWithValue("@CODDETALHE", IIf(Microsoft.VisualBasic.Trim(DetalheTextBox.Text) <> String.Empty, Microsoft.VisualBasic.Trim(DetalheTextBox.Text), DBNull.Value))
        .AddWithValue("@FLAG", sDet)
        ' Quantity text uses dots for thousands and a comma for decimals, so "1.234,50" becomes
        ' "1234.50" and Val gives 1234.5. Val stops at the first character it cannot read, so bad
        ' text yields a partial number or zero rather than an error.
        .AddWithValue("@QTD", Val(QuantidadeTextBox.Text.Replace(".", "").Replace(",", ".")))
        ' An empty or non-numeric duration throws here; the Catch shows the message and returns
        ' False, which VerificaTela reports as a failed save.
        .AddWithValue("@QTDDURACAO", Convert.ToInt32(DuracaoTextBox.Text))
      End With
      If oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True) Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Atualizar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      Return False
    End Try
  End Function

  Private Sub FormDet003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Dim dtDetalhes As New DataTable
    Try
      ' Cleared first, so Inserir sees no row unless a record is found or a lookup succeeds.
      drDetalhe = Nothing

      ' The shared connection is attached before any command in this form runs.
      oSqlCmd.Connection = Conexao.GenericCommand.GenericConnection
      oMsg = New Auxiliares.FrmShowAlert
      ' A waiting alert stays up during the read and is closed in Finally.
      oMsg.lblMSG.Text = "Aguarde ..."
      oMsg.Show(Me)
      oMsg.Refresh()
      oMsg.lblMSG.Refresh()
      oSqlCmd.CommandText = CommandProduto.Detalhe()
      With oSqlCmd.Parameters
        .Clear()
        .AddWithValue("@CODPRODUTO", sCodPro)
      End With
      ' Quantity starts as zero formatted with iCasasQtd decimals, so a new record still shows a
      ' value when no row is found.
      QuantidadeTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0,00", Almevik.ProPublicas.iCasasQtd, True)
      If oAdoSeven.GenericReadSql(dtDetalhes, oSqlCmd, "DETALHE", Nothing, True) Then

        bDetalhe = True
        ' Only the first returned row is used.
        drDetalhe = dtDetalhes.Rows(0)
        ' An unrecognised flag leaves all three radio buttons unchecked, and Shown then checks
        ' OutrosRadioButton.
        If drDetalhe.Item("FLAG_DETALHE").ToString = "S" Then
          ComprimidoRadioButton.Checked = True
        ElseIf drDetalhe.Item("FLAG_DETALHE").ToString = "G" Then
          GotaRadioButton.Checked = True
        ElseIf drDetalhe.Item("FLAG_DETALHE").ToString = "O" Then
          OutrosRadioButton.Checked = True
        End If
        ' Code and description are shown only when both columns hold values; a record with just
        ' one of them shows neither.
        If drDetalhe("cod_detalhe") IsNot DBNull.Value AndAlso drDetalhe("dsc_detalhe") IsNot DBNull.Value Then
          DetalheTextBox.Text = drDetalhe("cod_detalhe").ToString
          DescricaoLabel.Text = drDetalhe("dsc_detalhe").ToString
        End If
        If drDetalhe("QTA_DETALHE") IsNot DBNull.Value Then
          QuantidadeTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(drDetalhe("QTA_DETALHE")), Almevik.ProPublicas.iCasasQtd, True)
        End If
        If drDetalhe("QTD_DURACAO") IsNot DBNull.Value Then
          DuracaoTextBox.Text = drDetalhe("QTD_DURACAO").ToString
        End If
        If drDetalhe("DSC_OBS1") IsNot DBNull.Value Then
          ObsTextBox.Text = drDetalhe("DSC_OBS1").ToString.Trim
        End If


      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro FormDet003_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    Finally
      Auxiliares.Auxiliar.FechaShow(oMsg)
      ' The baseline is taken in Finally, so it exists even when the read fails, and it reflects
      ' the controls exactly as Load left them.
      LerTela(sTabela)
    End Try
  End Sub

  Private Sub FormDet003_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    Try
      Auxiliares.Auxiliar.TabWindows()
      Application.DoEvents()
      TipoPanel.Select()
      TipoPanel.Focus()
      ' Focus goes to the checked radio button. When none is checked, OutrosRadioButton gets
      ' checked here, after Load took the baseline, so the snapshot no longer matches and closing
      ' will prompt to save.
      If ComprimidoRadioButton.Checked Then
        ComprimidoRadioButton.Focus()
        ComprimidoRadioButton.Select()
      ElseIf GotaRadioButton.Checked Then
        GotaRadioButton.Focus()
        GotaRadioButton.Select()
      Else
        OutrosRadioButton.Checked = True
        OutrosRadioButton.Focus()
        OutrosRadioButton.Select()
      End If

      Application.DoEvents()
      Timer1.Enabled = True
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro FormDet003_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Function Inserir() As Boolean
    Try
      Dim sDet As Char
      If ComprimidoRadioButton.Checked = True Then
        sDet = "S"
      ElseIf GotaRadioButton.Checked = True Then
        sDet = "G"
      Else
        sDet = "O"
      End If
      oSqlCmd.CommandText = CommandProduto.Inserir_Detalhe()
      With oSqlCmd.Parameters
        .Clear()
        .AddWithValue("@CODPRODUTO", sCodPro)
        ' The typed code is sent only while drDetalhe holds a row from Load or from a lookup; a
        ' code typed without a successful Enter lookup, or after a browser that returned nothing,
        ' is stored as DBNull.
        If Microsoft.VisualBasic.Trim(DetalheTextBox.Text) <> "" AndAlso drDetalhe IsNot Nothing Then
          .AddWithValue("@CODDETALHE", Microsoft.VisualBasic.Trim(DetalheTextBox.Text))
        Else
          .AddWithValue("@CODDETALHE", DBNull.Value)
        End If
        .AddWithValue("@FLAG", sDet)
        .AddWithValue("@QTD", Val(QuantidadeTextBox.Text.Replace(".", "").Replace(",", ".")))
        .AddWithValue("@QTDDURACAO", Convert.ToInt32(DuracaoTextBox.Text))
      End With
      If oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True) Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Inserir", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      Return False
    End Try
  End Function

  Private Sub LerTela(ByRef sTela As String)
    Try
      ' Joins the three Booleans as "True"/"False" text followed by the trimmed code, quantity and
      ' duration. With the first button checked, code 12, quantity 1,00 and duration 5, the result
      ' is "TrueFalseFalse121,005". ObsTextBox is not included, so editing only the observation
      ' never triggers a save.
      sTela = ComprimidoRadioButton.Checked & GotaRadioButton.Checked & OutrosRadioButton.Checked &
          Microsoft.VisualBasic.Trim(DetalheTextBox.Text) & Microsoft.VisualBasic.Trim(QuantidadeTextBox.Text) & Microsoft.VisualBasic.Trim(DuracaoTextBox.Text)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Lertela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  Private Function pesquisa(ByVal sDetalhe As String) As Boolean
    Dim fBrw As New Almevik.FormbrowsePrd
    Dim dtDetalhe As New DataTable
    Try
      oMsg = New Auxiliares.FrmShowAlert
      oMsg.lblMSG.Text = "Aguarde ..."
      oMsg.Show(Me)
      oMsg.Refresh()
      oMsg.lblMSG.Refresh()
      oSqlCmd.CommandText = "SELECT * FROM TB_PRODUTO_DETALHE "
      ' The result stays False unless the browser returns a row.
      pesquisa = False
      With oSqlCmd
        ' Numeric input searches for an exact code, and anything else searches for descriptions
        ' starting with the text. Both parameters are always added, and the query uses only the
        ' one it names.
        If Auxiliares.Publicas.objAUX.TestNumero(sDetalhe) Then
          .CommandText += " WHERE COD_DETALHE = @coddetalhe  AND STATUS_DETALHE = 'A' ORDER BY DSC_DETALHE"
        Else
          .CommandText += " WHERE DSC_DETALHE LIKE @dscdetalhe" + _
                          " AND STATUS_detalhe = 'A'" + _
                          " ORDER BY DSC_DETALHE"
        End If
        .Parameters.Clear()
        .Parameters.AddWithValue("@coddetalhe", sDetalhe)
        ' Appending "%" makes the LIKE a prefix match, so "AB" finds descriptions beginning with
        ' AB.
        .Parameters.AddWithValue("@dscdetalhe", sDetalhe & "%")
      End With

      If oAdoSeven.GenericReadSql(dtDetalhe, oSqlCmd, "DETALHE", Nothing, True) = True Then
        ' FechaShow runs before the browser opens and again in Finally.
        Auxiliares.Auxiliar.FechaShow(oMsg)
        ' The browser's result replaces any row loaded earlier, and Nothing means no selection was
        ' made.
        drDetalhe = fBrw.BrowseTable(dtDetalhe, "DETALHE", "Z", False, False, False, True, True, False, False)
        pesquisa = drDetalhe IsNot Nothing
      ElseIf Not Auxiliares.Publicas.objAUX.TestNumero(sDetalhe) Then
        oSqlCmd.CommandText = "SELECT * FROM TB_PRODUTO_DETALHE " +
                              " WHERE COD_DETALHE = @coddetalhe " +
                              " AND STATUS_DETALHE = 'A' ORDER BY DSC_DETALHE"
        oSqlCmd.Parameters.Clear()
        oSqlCmd.Parameters.AddWithValue("@coddetalhe", sDetalhe)
        If oAdoSeven.GenericReadSql(dtDetalhe, oSqlCmd, "DETALHE", Nothing, True) = True Then
          Auxiliares.Auxiliar.FechaShow(oMsg)
          drDetalhe = fBrw.BrowseTable(dtDetalhe, "DETALHE", "Z", False, False, False, True, True, False, False)
          pesquisa = drDetalhe IsNot Nothing
        Else
          ' Leaving here returns False, so the caller reports the detail as not found.
          Exit Function
        End If
      Else
        Exit Function
      End If

    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro Pesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      Auxiliares.Auxiliar.FechaShow(oMsg)
    End Try
  End Function

  Private Sub VerificaTela()
    Try
      LerTela(stela)
      ' Nothing is asked or saved while the snapshot still matches the baseline.
      If Not sTabela = stela Then
        ' Only a Yes answer to the F12 prompt leads to a save.
        If Auxiliares.SMessages.MsgDefault("F12") = Windows.Forms.DialogResult.Yes Then
          ' Update when Load found a record, insert otherwise.
          If bDetalhe Then
            If Not atualizar() Then
              MessageBox.Show(Me, "Não Foi Possível Atualizar Detalhe !" & vbCrLf &
                "Entre em Contato com Seu Suporte.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
              ' Exiting here skips the baseline refresh below.
              Exit Sub
            End If
          Else
            If Not Inserir() Then
              MessageBox.Show(Me, "Não Foi Possível Inserir Detalhe !" & vbCrLf &
                "Entre em Contato com Seu Suporte.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
              Exit Sub
            End If
          End If

          ' The baseline is refreshed only after the user answers Yes and the save succeeds. If they
          ' answer No or the save fails, the next check asks again.
          LerTela(sTabela)
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro VerificaTela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub
  Private Sub DetalheTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DetalheTextBox.KeyDown
    Try
      Select Case e.KeyValue
        Case Keys.Enter
          ' On success drDetalhe holds the chosen row, whose code and description replace the
          ' typed text; on failure both fields are cleared.
          If pesquisa(DetalheTextBox.Text) Then
            DetalheTextBox.Text = CStr(drDetalhe("COD_DETALHE"))
            DescricaoLabel.Text = CStr(drDetalhe("DSC_DETALHE"))
          Else
            MessageBox.Show(Me, "Substância Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            DetalheTextBox.Text = String.Empty
            DescricaoLabel.Text = String.Empty

          End If
      End Select
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro DetalheTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  Private Sub DuracaoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DuracaoTextBox.KeyDown
    Try
      Select Case e.KeyValue
        Case Keys.Enter
          ' Enter here moves to the detail code, the last step of the radio, quantity, duration
          ' order.
          If DetalheTextBox.Enabled Then DetalheTextBox.Focus()
      End Select
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro DuracaoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Sub FormDet003_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
    Try
      Select Case e.KeyValue
        Case Keys.F9
          ' F9 and F12 pressed on the form run the same handlers as the buttons.
          F9Button_Click(sender, New System.EventArgs)
        Case Keys.F12
          F12Button_Click(sender, New System.EventArgs)
      End Select
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro FormDet003_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  Private Sub FormDet003_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
    Try
      If [Char].IsLetter(e.KeyChar) Then
        ' Letters reaching this handler are uppercased by rewriting KeyChar.
        e.KeyChar = [Char].ToUpper(e.KeyChar)

      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro FormDet003_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  Private Sub QuantidadeTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles QuantidadeTextBox.KeyDown
    Try
      Select Case e.KeyValue
        Case Keys.Enter
          If DuracaoTextBox.Enabled Then DuracaoTextBox.Focus()
      End Select
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro QuantidadeTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  Private Sub QuantidadeTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles QuantidadeTextBox.KeyPress
    Try
      ' Every keystroke in the quantity box goes through the shared formatter using iCasasQtd
      ' decimals.
      Auxiliares.FormatVal.Valor(e, QuantidadeTextBox, False, Almevik.ProPublicas.iCasasQtd)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro QuantidadeTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  Private Sub RadionButton_KeyDown(sender As Object, e As KeyEventArgs) Handles ComprimidoRadioButton.KeyDown, GotaRadioButton.KeyDown, OutrosRadioButton.KeyDown
    Try
      Select Case e.KeyValue
        Case Keys.Enter
          ' Enter on any of the three radio buttons moves to quantity.
          If QuantidadeTextBox.Enabled Then QuantidadeTextBox.Focus()
      End Select
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro RadionButton_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Sub DetalheTextBox_Validated(sender As Object, e As EventArgs) Handles DetalheTextBox.Validated
    Try
      ' Clearing the code also blanks the description, so the label never shows text for an empty
      ' code.
      If Microsoft.VisualBasic.Trim(DetalheTextBox.Text) = String.Empty Then
        DescricaoLabel.Text = String.Empty
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro DetalheTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  Private Sub QuantidadeTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles QuantidadeTextBox.Validating
    Try
      ' On leaving the box, the same formatter runs with no key event and True as its third
      ' argument.
      Auxiliares.FormatVal.Valor(Nothing, QuantidadeTextBox, True, Almevik.ProPublicas.iCasasQtd)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, "Erro QuantidadeTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

End Class
