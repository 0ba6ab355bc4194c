' Saves one fiscal printer day record for a store and terminal from the form's text boxes, and
' handles the terminal picker. The save path checks the fields and asks for confirmation. It fills
' blank numeric boxes with zeros and checks that the final grand total minus the initial one
' equals gross sales. It then builds one SQL text in _oComando: a header insert, a delete of the
' existing detail rows for store, date and terminal, and one detail insert per filled code box.
' That text runs on the current connection, and in one case is run again unchanged on a WEB
' connection through AtualizarBaseOn.
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao

Partial Public Class FormEcf
    Inherits Form

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Dim oEcf As ClassEstrutura.TB_ECF = Nothing
        Dim oDadosEcf As ClassEstrutura.TB_DADOS_ECF = Nothing
        Dim bExec As Boolean = False

        Try

            ' Guards against running twice. The button is disabled while the save runs and is
            ' enabled again on every exit path, including the Catch.
            If F12Button.Enabled = False Then
                Exit Sub
            End If

            F12Button.Enabled = False

            bExec = False

            ' _oComando is shared by the form and reused on each save. The SQL is built by
            ' appending text, so it must start empty and with no parameters left over from an
            ' earlier call.
            _oComando.CommandText = ""
            _oComando.Parameters.Clear()

            If VerificaCampos() = False Then
                F12Button.Enabled = True
                Exit Sub
            End If

            If MessageBox.Show(Me, "Confirma Dados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.Yes Then
                F12Button.Enabled = True
                Exit Sub
            End If

            'coloca Zero nos campos que estão Vazios
            AtualizarCamposNumericos("V")

            ' After zero-filling, these boxes hold at least "0,00". CDec parses with the current
            ' culture, so the comma is read as the decimal separator.
            oEcf.dNRO_GTFINAL = CDec(GtFinalTextBox.Text.Trim)
            oEcf.dNRO_GTINICIAL = CDec(GTInicialTextBox.Text.Trim)
            oEcf.dVLR_BRUTO = CDec(VendaBrutaTextBox.Text.Trim)

            ' Example: initial 1000,00, final 1500,00 and gross 500,00 pass this check. Gross
            ' 499,99 stops the save and puts focus on the gross sales box.
            If oEcf.dNRO_GTFINAL - oEcf.dNRO_GTINICIAL <> oEcf.dVLR_BRUTO Then
                MessageBox.Show(Me, "Calculo do Dia Difere do Valor Bruto Informado." & ControlChars.NewLine &
                                    "Por Favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VendaBrutaTextBox.Select()
                F12Button.Enabled = True
                Exit Sub
            End If

            oEcf.sCOD_LOJA = _sCodLoja
            oEcf.sNRO_TERMINAL = Me.TerminalComboBox.Text.Trim

            'ECF
            oEcf.sDTA_ECF = _oData.CToS(Me.ReducaoMaskedTextBox.Text.Trim)
            oEcf.sCOO_FINAL = Me.CooFinalTextBox.Text.Trim
            oEcf.sCOO_INICIAL = Me.CooInicialTextBox.Text.Trim
            oEcf.sCOO_REDUCAOZ = Me.CooReducaoZTextBox.Text.Trim
            oEcf.sDTA_REDUCAO = oEcf.sDTA_ECF
            ' Removing the colon makes a box that shows only the mask literal count as empty. In
            ' that case sDTA_REDUCAO keeps just the date; otherwise it becomes the date, a space
            ' and the typed time.
            If Me.HoraEmissaoMaskedTextBox.Text.Replace(":", "") <> String.Empty Then
                oEcf.sDTA_REDUCAO &= " " & Me.HoraEmissaoMaskedTextBox.Text
            End If
            oEcf.sNRO_REDUCAOZ = Me.ContadorRedZTextBox.Text.Trim
            oEcf.sNRO_REINICIO = Me.ContadorReinicioTextBox.Text.Trim
            oEcf.sNRO_SERIE = Me.NumSerieTextBox.Text.Trim
            oEcf.sNRO_VENDA_FINAL = Me.NumCFFinalTextBox.Text.Trim
            oEcf.sNRO_VENDA_INICIAL = Me.NumCFInicialTextBox.Text.Trim

            oEcf.dVLR_ACRESCIMO = CDec(Me.ValorAcrescimoTextBox.Text.Trim)
            oEcf.dQTD_CANCELADO = CDec(Me.QtdCanceladosTextBox.Text.Trim)
            oEcf.dVLR_CANCELAMENTO = CDec(Me.ValorCancelamentosTextBox.Text.Trim)
            oEcf.dVLR_DESCONTO = CDec(Me.ValorDescontosTextBox.Text.Trim)
            oEcf.dVLR_NAO_FISCAL = CDec(Me.ValorNFiscalTextBox.Text.Trim)
            ' Takes the same serial number box as sNRO_SERIE, so both fields always hold the same
            ' text.
            oEcf.sNRO_FABRICACAO = Me.NumSerieTextBox.Text.Trim

            'ECF
            _oComando.CommandText &= StringConexao.InsertEcf(oEcf)

            'DADOS DA ECF
            oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
            oDadosEcf.sCOD_LOJA = _sCodLoja
            oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
            oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
            ' The delete is appended before any detail insert, so it runs first in the batch.
            ' Saving the same store, date and terminal again replaces the detail rows instead of
            ' adding to them. The object passed here carries only those three key fields.
            _oComando.CommandText &= StringConexao.DeleteDadosEcf(oDadosEcf)

            'Primeiro Registro
            If Me.Cod1TextBox.Text.Trim <> String.Empty Then

                ' Each numbered block builds a fresh detail row keyed like the header. dVLR_ICMS
                ' is rate times sale divided by 100, formatted to iCasasVlr places and parsed
                ' back. Example: rate 18 and sale 200 give 36. A block whose code box is blank
                ' adds nothing.
                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod1TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq1TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr1TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Segundo Registro
            If Me.Cod2TextBox.Text.Trim <> String.Empty Then

                ' Same as the first block, using the second row of code, rate and value boxes.
                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod2TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq2TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr2TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Terceiro Registro
            If Me.Cod3TextBox.Text.Trim <> String.Empty Then

                ' Third row. Rows are independent, so gaps are allowed: if only rows 1 and 3 are
                ' filled, two detail inserts are appended.
                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod3TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq3TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr3TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Quarto Registro
            If Me.Cod4TextBox.Text.Trim <> String.Empty Then

                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod4TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq4TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr4TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'quinto Registro
            If Me.Cod5TextBox.Text.Trim <> String.Empty Then

                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod5TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq5TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr5TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Sexto Registro
            If Me.Cod6TextBox.Text.Trim <> String.Empty Then

                ' Sixth row; its rate and value boxes were zero-filled earlier if left blank, so
                ' CDec gets a number whenever a code is present.
                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod6TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq6TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr6TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Setimo Registro
            If Me.Cod7TextBox.Text.Trim <> String.Empty Then

                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod7TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq7TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr7TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Oitavo Registro
            If Me.Cod8TextBox.Text.Trim <> String.Empty Then

                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod8TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq8TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr8TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Nono Registro
            If Me.Cod9TextBox.Text.Trim <> String.Empty Then

                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod9TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq9TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr9TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Decimo Registro
            If Me.Cod10TextBox.Text.Trim <> String.Empty Then

                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod10TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq10TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr10TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Decimo Primeiro Registro
            If Me.Cod11TextBox.Text.Trim <> String.Empty Then

                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod11TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq11TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr11TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            'Decimo Segundo Registro
            If Me.Cod12TextBox.Text.Trim <> String.Empty Then

                ' Twelfth and last row. At most twelve detail inserts can be appended, one per
                ' numbered code box.
                oDadosEcf = New ClassEstrutura.TB_DADOS_ECF
                oDadosEcf.sCOD_LOJA = _sCodLoja
                oDadosEcf.sDTA_ECF = oEcf.sDTA_ECF
                oDadosEcf.sNRO_TERMINAL = oEcf.sNRO_TERMINAL
                oDadosEcf.sNRO_SERIE = oEcf.sNRO_SERIE

                oDadosEcf.sCOD_TRIBUTADO = Me.Cod12TextBox.Text.Trim
                oDadosEcf.dPER_TRIBUTACAO = CDec(Me.Aliq12TextBox.Text.Trim)
                oDadosEcf.dVLR_VENDA = CDec(Me.Vlr12TextBox.Text.Trim)
                oDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr((oDadosEcf.dPER_TRIBUTACAO * oDadosEcf.dVLR_VENDA) / 100), iCasasVlr, True))

                _oComando.CommandText &= StringConexao.InsertDadosEcf(oDadosEcf)

            End If

            ' The header insert, the detail delete and all detail inserts are sent together as one
            ' command text in a single call.
            bExec = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

            If bExec = False Then
                MessageBox.Show(Me, "Não foi Possível Atualizar Dados da ECF (Local)",
                                            "Atenção", MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
            Else

                'Vê se tem Internet
                If _tpConexao = TipoConexao.Local AndAlso
                   Not VerBancos() Then
                    ' Runs only if the local execution succeeded, the connection type is Local and
                    ' VerBancos returns False. The same text is replayed, which works because no
                    ' parameters were added to _oComando. bExec then becomes the result of this
                    ' second run.
                    bExec = AtualizarBaseOn(_oComando.CommandText)

                    If bExec = False Then
                        MessageBox.Show(Me, "Não foi Possível Atualizar Dados da ECF (WEB)",
                                            "Atenção", MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
                    End If

                End If

            End If

            ' The success message needs both runs to succeed when the second run happens. If the
            ' local save worked but the second run failed, the local data stays written and the
            ' form stays as it is.
            If bExec = True Then

                MessageBox.Show(Me, "Dados da ECF Atualizado com Sucesso !",
                                    "Atenção", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

                ' With an enabled terminal picker, focus goes back to it so another terminal can
                ' be entered; otherwise Sair is called.
                If TerminalComboBox.Enabled = True Then
                    TerminalComboBox.Select()
                Else
                    Sair()
                End If

            End If

            F12Button.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub TerminalComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TerminalComboBox.SelectedIndexChanged
        Try
            ' The label is cleared first, so an empty selection leaves it blank.
            DscTerminalLabel.Text = String.Empty

            If TerminalComboBox.Text.Trim = String.Empty OrElse
               TerminalComboBox.SelectedValue.ToString = String.Empty Then
                Exit Sub
            End If

            ' The screen is reset before the new terminal's description is shown.
            Limpatela(False)

            DscTerminalLabel.Text = TerminalComboBox.SelectedValue.ToString.Trim()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalComboBox_SelectedIndexChanged",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when VerDadosInicial fills the new command's connection for the WEB
    ''' connection type and the SQL then executes successfully. On an exception it shows the message
    ''' and returns False.
    ''' </summary>
    Private Function AtualizarBaseOn(ByVal sSQL As String) As Boolean
        Dim bRet As Boolean = False
        Dim oGen As GenericCommand = Nothing
        Dim sServer As Conexao.Util.Server = Nothing

        AtualizarBaseOn = False
        oGen = New GenericCommand

        Try
            bRet = VerDadosInicial(Me, sServer, oGen.Connection, , , _sCodLoja,,,, TipoConexao.WEB)

            If bRet = True Then
                oGen.CommandText = sSQL
                AtualizarBaseOn = _oAdo.GenericExecSqlNonQuery(oGen, False, False, True, True)
            End If

        Catch ex As Exception
            MessageBox.Show("AtualizarBaseOn: " & vbNewLine & ex.Message)
        Finally
            ' Runs on every path, including when VerDadosInicial fails, so the connection opened
            ' for this command is always handed to GenericDisconnect.
            _oAdo.GenericDisconnect(oGen.Connection)
        End Try

    End Function

    ''' <summary>
    ''' With "V" only empty boxes are filled; with "I" every matching box is reset whatever its
    ''' content. Boxes are matched by name prefix, ignoring case: gt, venda, valor, vlr and aliq get
    ''' "0,00", qtd gets "0", and all others are left alone.
    ''' </summary>
    Private Sub AtualizarCamposNumericos(ByVal sFuncao As String)
        Dim sCampo As String
        ' Me.Controls holds only the form's direct children, so text boxes inside containers are
        ' not visited.
        For Each oControl As Control In Me.Controls
            'se for text box
            If oControl.GetType Is GetType(TextBox) Then
                ' OrElse short-circuits, so the name is examined only for empty boxes or when
                ' sFuncao is "I".
                If String.IsNullOrEmpty(CType(oControl, TextBox).Text) OrElse
                   sFuncao = "I" Then

                    sCampo = CType(oControl, TextBox).Name.Trim.ToLower
                    If sCampo.Substring(0, 2) = "gt" Then
                        CType(oControl, TextBox).Text = "0,00"
                    ElseIf sCampo.Substring(0, 5) = "venda" OrElse
                           sCampo.Substring(0, 5) = "valor" OrElse
                           sCampo.Substring(0, 3) = "vlr" OrElse
                           sCampo.Substring(0, 4) = "aliq" Then
                        CType(oControl, TextBox).Text = "0,00"
                    ElseIf sCampo.Substring(0, 3) = "qtd" Then
                        CType(oControl, TextBox).Text = "0"
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear search that returns the index of the first item whose bound row's first column equals
    ''' the trimmed text, or -1 when none match.
    ''' </summary>
    Private Function FindInCombo(ByVal oItem As ComboBox.ObjectCollection, ByVal sTexto As String) As Integer
        Dim iRet As Integer = -1
        Dim i As Integer

        For i = 0 To oItem.Count - 1
            ' The Row member is reached by late binding, so each item must expose a Row, as
            ' data-bound items do. Only the search text is trimmed, not the column value.
            If oItem(i).Row.ItemArray(0) = sTexto.Trim Then
                iRet = i
                Exit For
            End If
        Next

        Return iRet
    End Function

End Class
