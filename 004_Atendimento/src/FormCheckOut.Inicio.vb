' Code-behind for a checkout form: it prepares the register, opens a sale or budget, enables the
' function-key buttons and prints receipts. InformacoesCaixa reads the register row `_drCaixa` and
' sets `_bEcf`, `_sTerminal` and `_bIdentificacaoCpf`. IniciaOrcamento and IniciaTelaCheck then
' rely on those fields to number the sale, pick the salesperson and set focus. HabilitarInicio
' enables the buttons from the same row and from `_bEcf`, so the printer flags must be read before
' it runs. GravarVendaBase saves a prepared command against the local database. It repeats until
' the save succeeds or the operator gives up.
Imports System.Data.SqlClient
Imports System.Threading
Imports Integracao
Imports Almevik.ProPublicas
Imports System.Drawing.Printing
Imports System.Text

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "??? M?todos"

    ''' <summary>
    ''' Returns True only when GenericExecSqlNonQuery reports success. On False, `exConfirmaPgto`
    ''' holds the last error, or Nothing if the execute simply returned False, so the caller can
    ''' show it. On True the error is cleared.
    ''' </summary>
    Private Function GravarVendaBase(ByVal oCommand As Conexao.GenericCommand, ByRef exConfirmaPgto As Exception) As Boolean
        Dim bRetorno As Boolean

        bRetorno = False
        exConfirmaPgto = Nothing

        ' `bTenta` is a three-state flag. "S" ends the loop. "N" means the attempt failed and the
        ' operator is asked whether to retry. "A" retries at once with no prompt.
        Dim bTenta As String = "N"

        Auxiliares.Publicas.objLogERR.LogSimples(">> GravarVendaBase")

        Do While bTenta <> "S"

            ' Each pass is reset to "N", so a stale "A" from the previous pass cannot cause
            ' another silent retry.
            bTenta = "N"

            Try
                ' A failed connection is thrown as an ordinary Exception, so it is caught by the
                ' general handler below and reaches the same logging and retry prompt as an SQL
                ' error.
                If Not FuncoesClass.ConectarLocal(oCommand) Then
                    Throw New Exception("Sem Conexão Com a Base de Dados Local, Verifique !")
                End If

                exConfirmaPgto = Nothing

                bRetorno = Me._oAdo.GenericExecSqlNonQuery(oCommand, False, False, True, True)

                If bRetorno Then
                    bTenta = "S"
                End If

            Catch ex As SqlException

                bRetorno = False

                ' Only SQL error number 1205 waits one second and sets "A". That case loops again
                ' without asking the operator, and keeps looping for as long as that error
                ' repeats.
                If ex.Number = 1205 Then
                    Thread.Sleep(1000)
                    bTenta = "A"
                End If

                exConfirmaPgto = ex.GetBaseException

                If ((exConfirmaPgto Is Nothing) AndAlso (ex.InnerException IsNot Nothing)) Then
                    exConfirmaPgto = ex.InnerException
                End If

            Catch ex As Exception

                bRetorno = False
                exConfirmaPgto = ex

                If ((exConfirmaPgto Is Nothing) AndAlso (ex.InnerException IsNot Nothing)) Then
                    exConfirmaPgto = ex.InnerException
                End If

            End Try

            ' Each failed pass is written to the error log and recorded as an occurrence for this
            ' sale number, dated with the company's billing date.
            If exConfirmaPgto IsNot Nothing Then

                ' A failure while logging is swallowed so that it cannot break out of the retry
                ' loop or hide the original error.
                Try
                    Auxiliares.Publicas.objLogERR.LogSimples(vbTab & exConfirmaPgto.ToString)

                    Conexao.Util.Registra_Ocor(Me.NroVendaTextBox.Text.ToString() & vbCrLf & exConfirmaPgto.ToString(), Me._oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))), Almevik.ProPublicas.sCodLoja, "K", Me._strVenda.sNRO_VENDA, Me._drCaixa("COD_USUARIO_SISTEMA").ToString, Me._oComandoLocal.Connection)

                Catch ex As Exception

                End Try
            End If

            If bTenta = "N" Then
                ' If the execute returned False without an exception, the prompt has no detail
                ' line. Answering No ends the loop with `bRetorno` still False.
                If MessageBox.Show(Me, "Erro ao Gravar Venda na Base de Dados !" & vbCrLf & If(exConfirmaPgto IsNot Nothing, exConfirmaPgto.Message & vbCrLf, "") & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.No Then
                    bTenta = "S"
                End If
            End If

        Loop

        Auxiliares.Publicas.objLogERR.LogSimples("<< GravarVendaBase: " & bRetorno.ToString)

        ' The "D" entry in the sale control log is written only after a successful save.
        If bRetorno Then
            LogVendaControle("D", "")
            exConfirmaPgto = Nothing
        End If

        Return bRetorno
    End Function

    ''' <summary>
    ''' Sets the form's buttons for the start state (`bInicia` True) or the in-progress state. F3,
    ''' F5, F11, Falta and, on some terminals, Pbm follow `bInicia`. F12 does the opposite. F2, F4,
    ''' F6, F8, F9 and F10 are always enabled. Any exception is swallowed, so an error stops the
    ''' remaining steps silently.
    ''' </summary>
    Private Sub HabilitarInicio(ByVal bInicia As Boolean)
        Try

            ' Printer codes "N" and "M" always disable CPF identification. Any other code enables
            ' it, following `bInicia` only when `_bEcf` is set. For example, code "0" leaves
            ' `_bEcf` False, so the button is simply enabled.
            If (Me._drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N") OrElse (Me._drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "M") Then
                Me.IdentificaCPFButton.Enabled = False
            Else
                If Me._bEcf Then
                    Me.IdentificaCPFButton.Enabled = bInicia
                Else
                    Me.IdentificaCPFButton.Enabled = True
                End If
            End If

            Me.F2Button.Enabled = True
            Me.F3Button.Enabled = bInicia
            Me.F4Button.Enabled = True

            ' The MediumBlue colour on F4 is also read by IniciaOrcamento as the signal that the
            ' quantity field may be enabled, so both must change together.
            If Me._bHabF4 AndAlso (Me._drCaixa("FLG_DIGITA_QUANTIDADE").ToString = "S") Then
                Me.F4Button.ForeColor = Color.MediumBlue
                Me.F4Button.FlatStyle = FlatStyle.Popup
                Me.QtdTextBox.Enabled = True
            Else
                Me.F4Button.ForeColor = Color.Black
                Me.F4Button.FlatStyle = FlatStyle.Standard
                Me.QtdTextBox.Enabled = False

            End If

            Me.F5Button.Enabled = bInicia
            Me.F6Button.Enabled = True
            Me.F7Button.Enabled = (Me._drCaixa.Item("FLG_ALTERA_VENDEDOR").ToString = "S")
            Me.F8Button.Enabled = True

            If Me._bF8 Then
                Me.F8Button.ForeColor = Color.MediumBlue
                Me.F8Button.FlatStyle = FlatStyle.Popup
            Else
                Me.F8Button.ForeColor = Color.Black
                Me.F8Button.FlatStyle = FlatStyle.Standard
            End If

            Me.PerDescTextBox.Enabled = Me._bF8
            Me.F9Button.Enabled = True
            Me.F10Button.Enabled = True
            Me.F11Button.Enabled = bInicia
            Me.F12Button.Enabled = Not bInicia
            Me.FaltaButton.Enabled = bInicia

            Me.PerDescTotTextBox.Enabled = False
            Me.VlrDescCxTextBox.Enabled = False
            Me.SubsDetalheButton.Enabled = True

            Me.ProdutoDataGridView.Enabled = True

            ' CurrentCell is touched only when the grid has rows and a current cell.
            If (Me.ProdutoDataGridView.Rows.Count > 0) AndAlso (Me.ProdutoDataGridView.CurrentCell IsNot Nothing) Then
                Me.ProdutoDataGridView.CurrentCell.Selected = False
            End If

            ' `_bF10` is raised on every call, in either state.
            Me._bF10 = True

            ' The Pbm button is enabled only when the terminal type is not "N" and the screen is
            ' in its start state.
            If (Me._drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper <> "N") Then
                If bInicia Then
                    Me.PbmButton.Enabled = True
                Else
                    Me.PbmButton.Enabled = False
                End If
            Else
                Me.PbmButton.Enabled = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works in two modes. With a collection, it walks it recursively, children first. For each
    ''' Button found, it saves the current Enabled value to `oControles` and then applies
    ''' `bEnabled`. With Nothing, it restores every saved Button to its saved value. Controls other
    ''' than buttons are never changed.
    ''' </summary>
    Private Sub HabilitarControles(ByVal oControls As System.Windows.Forms.Control.ControlCollection, ByVal bEnabled As Boolean)
        Dim oControl As System.Windows.Forms.Control

        If (oControls IsNot Nothing) Then

            If (Me.oControles Is Nothing) Then
                Me.oControles = New List(Of Controles)()
            End If

            ' Child containers are visited before the parent's own check, so nested buttons are
            ' recorded before the container itself.
            For Each oControl In oControls
                If ((oControl.Controls IsNot Nothing) AndAlso (oControl.Controls.Count > 0)) Then
                    Me.HabilitarControles(oControl.Controls, bEnabled)

                End If

                If (TypeOf oControl Is System.Windows.Forms.Button) Then
                    Me.oControles.Add(New Controles() With {.oControl = oControl, .Enabled = oControl.Enabled})
                    oControl.Enabled = bEnabled

                End If

            Next oControl
        ElseIf (Me.oControles IsNot Nothing) Then
            If (Me.oControles.Count > 0) Then
                For Each oControle As Controles In Me.oControles
                    oControle.oControl.Enabled = oControle.Enabled
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the receipt text to `&lt;sNroVenda&gt;.txt` in the current directory and sends it to
    ''' a port or to the form's PrintDocument. The file is removed in Finally whether printing
    ''' worked or not. Errors are shown in a message box and not rethrown.
    ''' </summary>
    Private Sub Imprimir(ByVal sNroVenda As String, ByVal sTexto As String)
        Dim arquivoNatela As System.IO.FileStream
        Dim myWriter As System.IO.StreamWriter
        Dim tPorta As String
        Dim sArquivo As String
        Me._ReadFileImprimir = Nothing

        Try
            tPorta = String.Empty
            sArquivo = String.Empty

            sArquivo = System.IO.Path.Combine(CurDir(), sNroVenda & ".txt")

            If (System.IO.File.Exists(sArquivo)) Then
                System.IO.File.Delete(sArquivo)
            End If

            ' The text is saved without accents, using the system default encoding.
            arquivoNatela = New System.IO.FileStream(sArquivo, System.IO.FileMode.Create)
            myWriter = New System.IO.StreamWriter(arquivoNatela, System.Text.Encoding.Default)
            myWriter.Write(Auxiliares.Publicas.objSTR.SemAcento(sTexto))
            ' Each WriteLine(vbCrLf) emits two line breaks, so these four calls add eight blank
            ' lines to push the text past the tear-off point.
            myWriter.WriteLine(vbCrLf)
            myWriter.WriteLine(vbCrLf)
            myWriter.WriteLine(vbCrLf)
            myWriter.WriteLine(vbCrLf)
            If (Me._drCaixa("IDE_PORTA").ToString.Trim <> String.Empty) Then
                ' The `<gui></gui>` tag is added only when the output goes straight to a port.
                myWriter.WriteLine("<gui></gui>")
            End If
            myWriter.Flush()
            myWriter.Close()

            If (Me._drCaixa("IDE_PORTA").ToString.Trim <> String.Empty) Then

                ' A non-numeric port value sends the file to "USB". A numeric one builds a serial
                ' name, for example IDE_PORTA 3 gives "COM3".
                If Not Auxiliares.Publicas.objAUX.TestNumeroInt(Me._drCaixa("IDE_PORTA")) Then
                    tPorta = "USB"
                Else
                    tPorta = "COM" & Me._drCaixa("IDE_PORTA")
                End If

                ' File.Copy sends the receipt file straight to the device name; it overwrites, so a
                ' name that is an ordinary file takes each print in turn.
                System.IO.File.Copy(sArquivo, tPorta, True)
            Else
                ' The reader is kept in a field so the print job can read the file while Print
                ' runs. Finally closes it before the file is deleted.
                Me._ReadFileImprimir = New System.IO.StreamReader(sArquivo)
                Me.prtDoc.PrinterSettings.Copies = 1
                Me.prtDoc.Print()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            If Me._ReadFileImprimir IsNot Nothing Then
                Me._ReadFileImprimir.Close()
                Me._ReadFileImprimir.Dispose()
            End If

            If (System.IO.File.Exists(sArquivo)) Then
                System.IO.File.Delete(sArquivo)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Loads the register settings into the form's fields and labels. It returns False with no
    ''' exception, after running the F5 handler, when no fiscal printer is set or the terminal check
    ''' fails. Other errors are rethrown with the method name in front.
    ''' </summary>
    Private Function InformacoesCaixa() As Boolean
        Dim cIdentificaCpf As String = New String("")
        Dim sMsgTerm As String = New String("")
        Dim bRetorno As Boolean

        Try

            bRetorno = False

            If Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString.Trim = String.Empty Then
                MessageBox.Show(Me, "Não Há NENHUMA Impressora Configurada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.F5Button_Click(Me.F5Button, New System.EventArgs)

                Exit Function
            End If

            Me.CaixaLabel.Text = Me._drCaixa("DSC_USUARIO_SISTEMA").ToString.ToUpper

            ' For code "M" the terminal must pass VerificaSAThomo. On success its message, in
            ' upper case, becomes the demo label text, which IniciaTelaCheck later extends with
            ' the card number.
            If Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString.Trim = "M" Then
                If Not FuncoesClass.VerificaSAThomo(Me._drCaixa("COD_TERMINAL").ToString.Trim, sMsgTerm) Then
                    MessageBox.Show(Me, sMsgTerm, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.F5Button_Click(Me.F5Button, New System.EventArgs)
                    Exit Function
                End If
                Me._sDemoLabelFiscal = sMsgTerm.ToUpper

                VerificaPaf(False)

            Else
                Me._sDemoLabelFiscal = ""
            End If


            Me.DemoLabel.Text = Me._sDemoLabelFiscal
            Me.DemoLabel.Visible = Not (Me.DemoLabel.Text.Trim = String.Empty)

            Me._sTerminal = Me._drCaixa("COD_TERMINAL").ToString.Trim

            ' `_bEcf` is True only when the printer code is not "N", "M" or "0", compared in upper
            ' case.
            Me._bEcf = ((Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "N") AndAlso (Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "M") AndAlso (Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "0"))

            If Me._bHabF4 AndAlso (Me._drCaixa("FLG_DIGITA_QUANTIDADE").ToString = "S") Then
                Me.F4Button.ForeColor = Color.MediumBlue
                Me.F4Button.FlatStyle = FlatStyle.Popup
            Else
                Me.F4Button.ForeColor = Color.Black
                Me.F4Button.FlatStyle = FlatStyle.Standard
            End If

            If (Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N") OrElse (Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "M") Then
                Me.IdentificaCPFButton.Enabled = False
            Else
                Me.IdentificaCPFButton.Enabled = True
            End If

            If Me.IdentificaCPFButton.Enabled Then

                ' Reads the "IDENTIFICA CPF" setting from the store's configuration, only when the
                ' CPF button is enabled.
                Configuracao(Me, "GERAL", "IDENTIFICA CPF", cIdentificaCpf, ConfiguracaoEnum.DefinirValor, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.SomenteLeitura, "RW")

                ' CPF identification is active only when the setting matches the company's state,
                ' ignoring case and surrounding spaces of the state. For example, setting "sp"
                ' with UF "SP " gives True.
                Me._bIdentificacaoCpf = (cIdentificaCpf.ToUpper = Trim(Auxiliares.Publicas.drEmpresa.Item("UF").ToString.ToUpper))

            Else
                Me._bIdentificacaoCpf = False
            End If

            bRetorno = True

        Catch ex As Exception
            Throw New Exception("InformacoesCaixa - " & vbCrLf & ex.Message)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Starts a new sale. It checks the cash level, chooses the salesperson and, when the company
    ''' numbers its budgets, reserves and inserts a budget number. It then redraws the grid and
    ''' places the focus. `sSeg` names the current step so that a wrapped error reads like "Erro
    ''' IniciaOrcamento (PegaOrc)".
    ''' </summary>
    Private Function IniciaOrcamento() As Boolean
        Dim bRetorno As Boolean
        Dim sUsuario As String = New String("")
        Dim sSeg As String = New String("")
        Dim sMsg As String = New String("")
        Dim dtAux As DataTable = New DataTable
        Dim cmdLocal As Conexao.GenericCommand = New Conexao.GenericCommand

        bRetorno = True

        Try

            Me._sVenda = "V"

            Me._bCarregado = False

            sSeg = "Sangria = " & Me._sSangria

            ' An empty or non-numeric sangria limit is treated as zero, which skips the cash check
            ' below.
            If (Me._sSangria = String.Empty) OrElse (Not Auxiliares.Publicas.objAUX.TestNumero(Me._sSangria)) Then
                Me._sSangria = 0
            End If

            If Convert.ToDecimal(Me._sSangria) > 0 Then
                Try

                    cmdLocal.Connection = Me._oComandoLocal.Connection
                    cmdLocal.CommandText = ComandoClass.SelectEntradas(Me._drCaixa.Item("COD_USUARIO_SISTEMA"), Almevik.ProPublicas.sCodLoja)

                    sSeg = "Ver Sangria"
                    If Me._oAdo.GenericReadSql(dtAux, cmdLocal, "TB_DADOS_CAIXA", Nothing, True) Then
                        ' This only warns. For example, with a limit of 500 and 620 in cash, the
                        ' message appears and the sale still continues.
                        If (dtAux.Rows.Count > 0) AndAlso (Convert.ToDecimal(Me._sSangria) < dtAux.Rows(0).Item("VLR_DINHEIRO")) Then
                            MessageBox.Show(Me, "Saldo em Dinheiro Acima Do Permitido, Necessário Efetuar Sangria !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Catch ex As Exception
                    Throw New Exception("Erro PegaDadosCaixa" & vbCrLf & ex.Message)
                End Try
            End If

            sSeg = "Usuario"

            ' The company row's user takes precedence over the register operator as the default
            ' salesperson.
            If Trim(Auxiliares.Publicas.drEmpresa.Item("COD_USUARIO").ToString) <> String.Empty Then
                sUsuario = Trim(Auxiliares.Publicas.drEmpresa.Item("COD_USUARIO").ToString)
            Else
                sUsuario = Trim(Me._drCaixa.Item("COD_USUARIO_SISTEMA").ToString)
            End If

            If FuncoesClass.Vendedor(sUsuario, Me._oComandoLocal, Me._drVendedor, True, False) Then
                Me.VendedorTextBox.Text = Trim(Me._drVendedor.Item("COD_USUARIO_SISTEMA").ToString)
                Me.DscVendedorLabel.Text = Me._drVendedor.Item("DSC_USUARIO_SISTEMA").ToString
            End If


            If Auxiliares.Publicas.drEmpresa.Item("FLG_CODIGO_ORCAMENTO").ToString.ToUpper = "S" Then
                sSeg = "AtivaCampos"

                AtivaCampos(True)


                sSeg = "PegaOrc"
                ' The budget number is reserved per terminal, so `_sTerminal` must already be set
                ' by InformacoesCaixa.
                Me.NroVendaTextBox.Text = FuncoesClass.PegaOrcamento(Me._sTerminal, "V")

                If Me.NroVendaTextBox.Text = String.Empty Then
                    Me._bFecha = True
                    MessageBox.Show(Me, "Não Foi Possível Gerar Número de Orcamento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    bRetorno = False
                Else
                    sSeg = "VerificaPaf"
                    ' The printer code is passed to InsertOrcamento only when PAF mode and a
                    ' fiscal printer are both active. Otherwise an empty string is passed.
                    If (Almevik.ProPublicas._bPaf) AndAlso (Me._bEcf) Then
                        sMsg = Me._drCaixa("COD_IMPRESSORA_FISCAL").ToString
                    End If

                    sSeg = "InsertOrc"
                    bRetorno = FuncoesClass.InsertOrcamento(Trim(Me.NroVendaTextBox.Text), Me._oData.CToST(Me.DataLabel.Text), Me._drVendedor.Item("COD_USUARIO_SISTEMA").ToString.Trim, "U", Me._oComandoLocal, Me._strOrcamento, sMsg, True)

                End If

                ' A failed reservation or insert marks the form to close, leaves through Sair and
                ' returns False.
                If Not bRetorno Then
                    Me._bFecha = True
                    Me.Sair()
                    Exit Function
                Else
                    ' The quantity field follows the F4 colour set earlier, and the discount field
                    ' follows `_bF8`.
                    Me.QtdTextBox.Enabled = (Me.F4Button.ForeColor = Color.MediumBlue)
                    Me.PerDescTextBox.Enabled = Me._bF8

                End If
            Else
                sSeg = "Ativacampos(sem codigo)"

                AtivaCampos(False)

                ' Without automatic numbering, the number field is cleared and focused so the
                ' operator can type it.
                Me.NroVendaTextBox.Text = String.Empty
                Me.NroVendaTextBox.Select()
            End If


            Me._drPromocao = Nothing

            sSeg = "Desenha"
            Me.F6Button.ForeColor = Color.Black
            Me.F6Button.FlatStyle = FlatStyle.Standard
            FuncoesClass.Desenhar(Me.ProdutoDataGridView, True)
            FuncoesClass.SizeGrid(Me.ProdutoDataGridView, True)

            LabelTotais()

            sSeg = "foco"

            ' Focus goes to the first enabled field in the order: sale number, salesperson,
            ' product.
            If Me.NroVendaTextBox.Enabled Then
                Me.NroVendaTextBox.Select()
                Me.NroVendaTextBox.SelectAll()
            ElseIf Me.VendedorTextBox.Enabled Then
                Me.VendedorTextBox.Select()
                Me.VendedorTextBox.SelectAll()
            Else
                Me.ProdutoTextBox.Focus()
                Me.ProdutoTextBox.Select()
                Me.ProdutoTextBox.SelectAll()
            End If

        Catch ex As Exception
            Throw New Exception("Erro IniciaOrcamento (" & sSeg & ")" & vbCrLf & ex.Message)
        End Try
        Return bRetorno

    End Function

    ''' <summary>
    ''' Prepares the screen for a new checkout. When `_bCartaoOrcamento` is set, it first offers the
    ''' card/budget dialog. Only the salesperson permission and customer steps return a value other
    ''' than True. Finally always resets `_bPopKeyAll` and disposes the dialog. It also calls
    ''' HabilitarInicio unless that was already done for a loaded card.
    ''' </summary>
    Private Function IniciaTelaCheck(ByVal bInicia As Boolean, Optional ByVal bCliente As Boolean = False) As Boolean
        Dim oForm As FormCartaoOrcamento = Nothing
        Dim drOrcamento As DataRow
        Dim eE As New System.EventArgs
        Auxiliares.Publicas._bPopKeyAll = True
        Dim bLimpa As Boolean = True
        Dim bRetorno As Boolean = True

        Try

            If bInicia Then
                Me.Text = "Check-Out - " & FuncoesClass._sVersao


                If Me._bCartaoOrcamento Then

                    oForm = New FormCartaoOrcamento
                    oForm._bEcf = Me._bEcf
                    oForm._drCaixa = Me._drCaixa

                    oForm._sNroVenda = Me.NroVendaTextBox.Text.Trim
                    oForm._bPesquisa = True
                    oForm._bCheck = True
                    oForm.ShowDialog(Me)


                    ' Choosing F9 in the dialog runs the F9 handler right away and skips the rest.
                    ' Finally still enables the start-state buttons.
                    If oForm._bF9 Then

                        Me.F9Button.Enabled = True
                        Me.F9Button.Focus()

                        Auxiliares.Publicas._bPopKeyAll = False
                        F9Button_Click(New Object, New System.EventArgs)
                        Exit Try

                    ElseIf (oForm._drComanda IsNot Nothing) AndAlso (oForm._drComanda("NRO_ORCAMENTO").ToString <> String.Empty) Then

                        drOrcamento = oForm._drComanda

                        If (drOrcamento IsNot Nothing) Then
                            If (oForm._sComanda IsNot Nothing) Then
                                Me._sComanda = oForm._sComanda

                            Else
                                Me._sComanda = drOrcamento.Item("NRO_CARTAO").ToString

                            End If

                            ' The buttons are enabled before PreencheF3 loads the card. `bLimpa`
                            ' is cleared so that Finally does not enable them a second time.
                            HabilitarInicio(bInicia)
                            bLimpa = False
                            ' If the card cannot be loaded, the screen is cleared and a fresh sale
                            ' starts through IniciaOrcamento. This method is then re-entered.
                            If Not Me.PreencheF3(drOrcamento, True, False) Then
                                MessageBox.Show(Me, "Não Foi Possível Carregar Cartão .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                LimpaTela1(True, False)
                                If Me.IniciaOrcamento Then
                                    IniciaTelaCheck(True, bCliente)
                                End If
                            End If
                        Else
                            Me._sComanda = oForm._sComanda
                        End If

                        Me._sComanda = (Me._sComanda & String.Empty).Trim

                        If Me._sComanda <> String.Empty Then
                            ' The label becomes "<fiscal text> Cartão:  <card>". When there is no
                            ' fiscal text, the card part is appended to whatever the label already
                            ' shows.
                            If Me._sDemoLabelFiscal <> String.Empty Then
                                Me.DemoLabel.Text = Me._sDemoLabelFiscal & " "
                            End If
                            Me.DemoLabel.Text &= "Cartão:  " & Me._sComanda.Trim
                        End If

                        Me.DemoLabel.Visible = (Me.DemoLabel.Text.Trim <> String.Empty)


                        Exit Try
                    End If

                End If

                ' Function 560 is checked for the salesperson in the field. Without it, product
                ' entry is disabled and the operator must choose the salesperson first.
                If Not Conexao.Permissao.Autoriza_Modulo_Funcao(560, Me.VendedorTextBox.Text.Trim, sCodLoja, Me._oComandoLocal.Connection, False, "", False) Then
                    Me.ProdutoTextBox.Enabled = False
                    Me.VendedorTextBox.Enabled = True

                    Me.VendedorTextBox.Select()
                    Me.VendedorTextBox.SelectAll()
                End If

                If Me.ProdutoTextBox.Enabled Then
                    Me.ProdutoTextBox.Focus()
                    Me.ProdutoTextBox.Select()
                End If

                ' The customer prompt runs only when the register requires identification and the
                ' caller asks for it. Its result becomes the return value.
                If Me._drCaixa.Item("FLG_IDENTIFICACAO").ToString = "S" Then
                    If bCliente Then
                        bRetorno = Me.Cliente()
                    End If
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro IniciaTelaCheck" & vbCrLf & ex.Message)
        Finally
            If bLimpa Then
                HabilitarInicio(bInicia)
            End If
            Auxiliares.Publicas._bPopKeyAll = False
            If oForm IsNot Nothing Then
                oForm.Dispose()
            End If
        End Try

        Return bRetorno

    End Function

#End Region

End Class
