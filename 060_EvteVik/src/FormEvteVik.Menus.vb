' Holds several menu-screen utilities for FormEvteVik: ListaST writes a fixed-width product
' listing to a text file, ProcessCmdKey and the SetarBotao functions move focus between menu
' buttons with the arrow keys, verificacolor recolours buttons from ONLINE.INI, and VerificaIbge
' copies postal codes with their municipality codes from a second SQL Server catalog into the main
' database. The long-running routines share one alert form in _oMsg. Each closes any previous
' alert with FechaShow before creating its own, and closes it again in Finally. The four
' navigation functions share the _oControlUltimoPrior, _oControlUltimoDireita and
' _oControlUltimoNext fields, and the first command-line argument decides which of them handles
' each key.
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Text
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.ArquivoConfig
Imports Conexao.DataAtual
Imports Conexao.FuncoesAdoSeven
Imports Conexao.GenericCommand
Imports Conexao.Util
Imports Conexao.Util.Server
Imports DadosEcf.EcfPublicas
Imports Integracao.IntegracaoPublicas
Imports FenreLix
Imports Almevik
Imports OnDados.CommandLinq
Imports OnDados.TratamentoComandoSql

Partial Public Class FormEvteVik
    Inherits Form

    ''' <summary>
    ''' Runs the IniciaProdAuxiliar SQL, reads the product rows from SelectProdAux and writes them
    ''' to ListaST.txt in the working folder, one fixed-width line per product under a header line.
    ''' </summary>
    Private Sub ListaST()
        Dim sCaminho As String = New String(CType(String.Empty, Char()))
        Dim oCommand As New GenericCommand
        Dim sw As StreamWriter

        Dim oTable As New DataTable
        Dim oSb As New StringBuilder

        Dim oServer As Server = Nothing

        Try

            Call FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Arquivo ListaST!"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' CurDir() is the process's current working directory, which is not necessarily the
            ' executable's folder, so the file lands wherever the program was started from.
            sCaminho = CurDir() & "\ListaST.txt"

            ' The flag is True when the file is absent, so an existing ListaST.txt stops
            ' generation and nothing is overwritten.
            Dim bExiste As Boolean = Not File.Exists(sCaminho)

            If bExiste Then
                ' Even when the file is absent, generation continues only for the year and company
                ' UF tested here; otherwise the flag drops to False and the method ends with only
                ' the alert closed in Finally.
                If (DateTime.Now.Year = 2021 _
                        AndAlso drEmpresa("UF").ToString = "SC") Then
                    bExiste = True
                Else
                    bExiste = False
                End If
            End If

            If bExiste Then
                ' VerDadosInicial receives oCommand's connection and its result replaces the flag;
                ' the remaining steps run only when it returns True.
                bExiste = VerDadosInicial(Me, oServer, oCommand.Connection, False, True, sCodLoja, True, True, False, Nothing, False)
            End If

            If bExiste Then

                ' The same SQL is prepared on two commands: _oComando on GenericConnection and
                ' oCommand on the connection handed to VerDadosInicial.
                _oComando.Connection = GenericConnection
                _oComando.CommandText = LandeZaOn.IniciaProdAuxiliar(sCodLoja)

                oCommand.CommandText = LandeZaOn.IniciaProdAuxiliar(sCodLoja)

                _oMsg.lblMSG.Text = "Iniciando ListaST!"
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()

                ' AndAlso short-circuits, so the second execution is skipped when the first fails,
                ' and either failure leads to the error message below.
                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) _
                        AndAlso _oAdo.GenericExecSqlNonQuery(oCommand, True, False, True, True) Then

                    ' Records the start in the occurrence log, keyed by the company's billing date
                    ' converted with DToS and by the current user.
                    Registra_Ocor("Iniciou Produto Auxiliar",
                                  _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja,
                                  "7", sCodLoja, Almevik.ProPublicas.sUser, Nothing)

                    _oMsg.lblMSG.Text = "Selecionando Produto Para ListaST!"
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()

                    _oComando.CommandText = LandeZaOn.SelectProdAux(sCodLoja)

                    ' When the read fails or returns no rows, no file is written and no message is
                    ' shown; the Finally block still closes the alert.
                    If _oAdo.GenericReadSql(oTable, _oComando, "Auxiliar", Nothing, True) AndAlso
                            oTable.Rows.Count > 0 Then

                        ' Header widths match the row layout: "CÓDIGO" plus 8 spaces is 14
                        ' characters, the 13-wide code plus its separator; "DESCRIÇÃO" plus 22 is
                        ' 31, the 30-wide description plus 1; the two numeric titles are 11 wide
                        ' plus 1, and CEST plus 4 spaces is 8, the 7-wide CEST plus 1.
                        oSb.AppendLine("CÓDIGO" & Space(8) & "DESCRIÇÃO" & Space(22) & "    ESTOQUE" & Space(1) &
                                       "      VENDA" & Space(1) & "CEST" & Space(4) & "NCM" & Space(5))

                        For iLin As Integer = 0 To oTable.Rows.Count - 1

                            ' Shows a 1-based counter, so the first row displays "Produto 1".
                            _oMsg.lblMSG.Text = "Produto " & CStr(iLin + 1)
                            _oMsg.Refresh()
                            _oMsg.lblMSG.Refresh()

                            With oTable.Rows(iLin)

                                ' Text columns are padded on the right and the two quantities,
                                ' formatted with 3 decimals by FormatDec, are padded on the left
                                ' to 11 so their digits line up at the right edge.
                                oSb.AppendLine(objSTR.PadR(CStr(.Item("COD_PRODUTO")), 13, " ") & Space(1) &
                                               objSTR.PadR(CStr(.Item("DSC_PRODUTO")), 30, " ") & Space(1) &
                                               objSTR.PadL(objAUX.FormatDec(CStr(.Item("QTA_ESTOQUE")), 3, True), 11, " ") & Space(1) &
                                               objSTR.PadL(objAUX.FormatDec(CStr(.Item("QTA_VENDIDO")), 3, True), 11, " ") & Space(1) &
                                                objSTR.PadR(CStr(.Item("DSC_CEST")), 7, " ") & Space(1) &
                                                objSTR.PadR(CStr(.Item("DSC_CLASSIFICACAO")), 8, " "))

                            End With

                        Next


                        If oSb.ToString.Trim <> String.Empty Then

                            ' FileMode.Create creates the file or truncates an existing one, and
                            ' the whole buffer is written in one call before the writer is closed.
                            sw = New StreamWriter(New FileStream(sCaminho, FileMode.Create))
                            sw.Write(oSb.ToString)
                            sw.Close()

                            ' The alert is closed before the message box so that it does not stay
                            ' on screen behind the confirmation.
                            Call FechaShow(_oMsg)
                            MessageBox.Show(Me, "Arquivo " & sCaminho & " Gerado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If

                    End If

                Else

                    Call FechaShow(_oMsg)
                    MessageBox.Show(Me, "Não foi Possível Efetuar Comando!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If

            End If

        Catch ex As Exception

            ' Rethrows with a "Erro ListaST" prefix; the original message is kept in the text of
            ' the new exception.
            Throw New Exception("Erro ListaST" & vbNewLine & ex.Message)

        Finally

            ' Runs on every exit path, including the early ones where the file was never opened.
            If sw IsNot Nothing Then
                sw.Close()
            End If

            Call FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Redirects arrow-key handling to one of four navigation variants, chosen by the first
    ''' command-line argument.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        ' The base result is computed but always replaced below by the value of the chosen
        ' SetarBotao function, which decides whether the key counts as handled.
        Dim result As Boolean = MyBase.ProcessCmdKey(msg, keyData)

        Dim sTipo As String = ""

        ' Without arguments sTipo stays empty and falls to Case Else, so SetarBotao_T is the
        ' default variant; "a" and "A" select the same variant because of ToUpper.
        If My.Application.CommandLineArgs.Count > 0 Then sTipo = My.Application.CommandLineArgs.Item(0).ToString.ToUpper

        Select Case sTipo
            Case "A"
                ' WParam carries the key code of the key message; modifier state is not part of
                ' it, so the variants react to the bare key.
                result = SetarBotao_A(msg.WParam.ToInt32)
            Case "C"
                result = SetarBotao_C(msg.WParam.ToInt32)
            Case "E"
                result = SetarBotao_E(msg.WParam.ToInt32)
            Case Else
                result = SetarBotao_T(msg.WParam.ToInt32)
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Treats SairButton as the right-hand column and every other control as the left. Returning
    ''' True marks the key as handled, so the default focus move does not happen; False lets it
    ''' through.
    ''' </summary>
    Private Function SetarBotao_A(ByVal iKey As Integer) As Boolean

        Dim sLado As String = "L"

        If Me.ActiveControl Is SairButton Then sLado = "S"

        SetarBotao_A = False

        Select Case iKey
            ' Key code 9 is Tab, which is never intercepted.
            Case 9
                SetarBotao_A = False
            ' On the left column Left is swallowed. From SairButton, Sair is remembered in
            ' _oControlUltimoDireita and focus returns to the control that was active before
            ' moving right, or else to the last control reached by a jump.
            Case Keys.Left
                If sLado = "L" Then
                    SetarBotao_A = True
                ElseIf sLado <> "L" Then
                    _oControlUltimoDireita = Me.ActiveControl

                    If _oControlUltimoPrior IsNot Nothing Then
                        SetarBotao_A = True
                        _oControlUltimoPrior.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    Else
                        If _oControlUltimoNext IsNot Nothing Then
                            SetarBotao_A = True
                            _oControlUltimoNext.Focus()
                        End If
                    End If
                End If
            ' From the left column Right remembers the current control and jumps to the remembered
            ' right-hand control, or to SairButton the first time; from SairButton the key is
            ' swallowed.
            Case Keys.Right
                If sLado <> "L" Then
                    SetarBotao_A = True
                ElseIf sLado = "L" Then
                    _oControlUltimoPrior = Me.ActiveControl

                    If _oControlUltimoDireita IsNot Nothing Then
                        SetarBotao_A = True
                        _oControlUltimoDireita.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    Else
                        SetarBotao_A = True
                        SairButton.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    End If
                End If
            ' Up and Down are swallowed on these buttons so focus cannot leave the grid past its
            ' top or bottom edge.
            Case Keys.Up
                If CheckoutButton.Focused OrElse FinanceiroButton.Focused OrElse SairButton.Focused Then
                    SetarBotao_A = True
                End If
            Case Keys.Down
                If FiscalButton.Focused OrElse SairButton.Focused Then
                    SetarBotao_A = True
                End If
        End Select

    End Function

    ''' <summary>
    ''' Same column logic as SetarBotao_A, except that ProdutoButton and MalaButton are the edges
    ''' for Up and Down.
    ''' </summary>
    Private Function SetarBotao_E(ByVal iKey As Integer) As Boolean

        Dim sLado As String = "L"

        If Me.ActiveControl Is SairButton Then sLado = "S"

        SetarBotao_E = False

        Select Case iKey
            Case 9
                SetarBotao_E = False
            Case Keys.Left
                If sLado = "L" Then
                    SetarBotao_E = True
                ElseIf sLado <> "L" Then
                    _oControlUltimoDireita = Me.ActiveControl

                    If _oControlUltimoPrior IsNot Nothing Then
                        SetarBotao_E = True
                        _oControlUltimoPrior.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    Else
                        If _oControlUltimoNext IsNot Nothing Then
                            SetarBotao_E = True
                            _oControlUltimoNext.Focus()
                        End If
                    End If
                End If
            Case Keys.Right
                ' sLado only ever holds "L" or "S" here, so this test is True exactly when
                ' SairButton is active.
                If sLado <> "L" AndAlso sLado <> "R" Then
                    SetarBotao_E = True
                ElseIf sLado = "L" Then
                    _oControlUltimoPrior = Me.ActiveControl

                    If _oControlUltimoDireita IsNot Nothing Then
                        SetarBotao_E = True
                        _oControlUltimoDireita.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    Else
                        SetarBotao_E = True
                        SairButton.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    End If
                End If
            Case Keys.Up
                If ProdutoButton.Focused OrElse SairButton.Focused Then
                    SetarBotao_E = True
                End If
            Case Keys.Down
                If MalaButton.Focused OrElse SairButton.Focused Then
                    SetarBotao_E = True
                End If
        End Select

    End Function

    ''' <summary>
    ''' Same as SetarBotao_A except that Down stops at ExpedicaoButton instead of FiscalButton.
    ''' </summary>
    Private Function SetarBotao_C(ByVal iKey As Integer) As Boolean

        Dim sLado As String = "L"

        If Me.ActiveControl Is SairButton Then sLado = "S"

        SetarBotao_C = False

        Select Case iKey
            Case 9
                SetarBotao_C = False
            Case Keys.Left
                If sLado = "L" Then
                    SetarBotao_C = True
                ElseIf sLado <> "L" Then
                    _oControlUltimoDireita = Me.ActiveControl

                    If _oControlUltimoPrior IsNot Nothing Then
                        SetarBotao_C = True
                        _oControlUltimoPrior.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    Else
                        If _oControlUltimoNext IsNot Nothing Then
                            SetarBotao_C = True
                            _oControlUltimoNext.Focus()
                        End If
                    End If
                End If
            Case Keys.Right
                If sLado <> "L" Then
                    SetarBotao_C = True
                ElseIf sLado = "L" Then
                    _oControlUltimoPrior = Me.ActiveControl

                    If _oControlUltimoDireita IsNot Nothing Then
                        SetarBotao_C = True
                        _oControlUltimoDireita.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    Else
                        SetarBotao_C = True
                        SairButton.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    End If
                End If
            Case Keys.Up
                If CheckoutButton.Focused OrElse FinanceiroButton.Focused OrElse SairButton.Focused Then
                    SetarBotao_C = True
                End If
            Case Keys.Down
                If ExpedicaoButton.Focused OrElse SairButton.Focused Then
                    SetarBotao_C = True
                End If
        End Select

    End Function

    ''' <summary>
    ''' Default variant: besides returning to remembered controls, it uses fixed left/right pairs
    ''' Checkout–Financeiro, Atendimento–Usuario, Operacao–Mala and Fiscal–Sair.
    ''' </summary>
    Private Function SetarBotao_T(ByVal iKey As Integer) As Boolean

        ' The side comes from GetSideButton_T; "L" and "S" are the only values this code tests
        ' for.
        Dim sLado As String = GetSideButton_T(Me.ActiveControl)

        SetarBotao_T = False

        Select Case iKey
            Case 9
                SetarBotao_T = False
            Case Keys.Left
                If sLado = "L" Then
                    SetarBotao_T = True
                ElseIf sLado <> "L" Then
                    ' SairButton is not recorded as the right-hand target, so a later Right from
                    ' FiscalButton still goes to SairButton through its fixed pair.
                    If sLado <> "S" Then _oControlUltimoDireita = Me.ActiveControl

                    ' A remembered control that is CheckoutButton, AtendimentoButton or
                    ' OperacaoButton is not reused; the fixed pairing below handles those instead.
                    If _oControlUltimoPrior IsNot Nothing _
                        AndAlso _oControlUltimoPrior IsNot CheckoutButton _
                        AndAlso _oControlUltimoPrior IsNot AtendimentoButton _
                            AndAlso _oControlUltimoPrior IsNot OperacaoButton Then

                        SetarBotao_T = True
                        _oControlUltimoPrior.Focus()
                        _oControlUltimoNext = Me.ActiveControl

                    Else
                        ' Clearing the remembered control means the fixed pairing is used on the
                        ' next Left as well.
                        _oControlUltimoPrior = Nothing

                        ' Each right-hand button goes to its fixed left partner, for example
                        ' FinanceiroButton to CheckoutButton and SairButton to FiscalButton. Any
                        ' other control goes to the last jump target when one exists; otherwise
                        ' the key is still swallowed.
                        If FinanceiroButton.Focused Then

                            SetarBotao_T = True
                            CheckoutButton.Focus()
                            _oControlUltimoNext = Me.ActiveControl

                        ElseIf UsuarioButton.Focused Then

                            SetarBotao_T = True
                            AtendimentoButton.Focus()
                            _oControlUltimoNext = Me.ActiveControl

                        ElseIf MalaButton.Focused Then

                            SetarBotao_T = True
                            OperacaoButton.Focus()
                            _oControlUltimoNext = Me.ActiveControl

                        ElseIf SairButton.Focused Then

                            SetarBotao_T = True
                            FiscalButton.Focus()
                            _oControlUltimoNext = Me.ActiveControl

                        ElseIf _oControlUltimoNext IsNot Nothing Then
                            SetarBotao_T = True
                            _oControlUltimoNext.Focus()


                        End If

                    End If

                End If
            Case Keys.Right
                If sLado <> "L" Then
                    SetarBotao_T = True
                ElseIf sLado = "L" Then
                    ' The current left control is stored so that a later Left can come back to it.
                    _oControlUltimoPrior = Me.ActiveControl

                    ' Paired left buttons jump to their fixed right partner; for example, from
                    ' OperacaoButton Right focuses MalaButton.
                    If CheckoutButton.Focused Then

                        SetarBotao_T = True
                        FinanceiroButton.Focus()
                        _oControlUltimoNext = Me.ActiveControl

                    ElseIf AtendimentoButton.Focused Then
                        SetarBotao_T = True
                        UsuarioButton.Focus()
                        _oControlUltimoNext = Me.ActiveControl

                    ElseIf OperacaoButton.Focused Then
                        SetarBotao_T = True
                        MalaButton.Focus()
                        _oControlUltimoNext = Me.ActiveControl

                    ElseIf FiscalButton.Focused Then
                        SetarBotao_T = True
                        SairButton.Focus()
                        _oControlUltimoNext = Me.ActiveControl

                    ElseIf _oControlUltimoDireita IsNot Nothing Then
                        SetarBotao_T = True
                        _oControlUltimoDireita.Focus()
                        _oControlUltimoNext = Me.ActiveControl
                    Else
                        ' With nothing remembered the key is swallowed and focus stays where it
                        ' is.
                        SetarBotao_T = True
                    End If

                End If
            ' Unlike the other variants, SairButton is not an Up edge here.
            Case Keys.Up
                If CheckoutButton.Focused OrElse FinanceiroButton.Focused Then
                    SetarBotao_T = True
                End If
            Case Keys.Down
                If FiscalButton.Focused OrElse SairButton.Focused Then
                    SetarBotao_T = True
                End If
        End Select

    End Function

    Private Sub Sair()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the blocked flag and shows a notice when it is set, so that a caller can test the
    ''' result and stop.
    ''' </summary>
    Private Function VerificaBloqueio() As Boolean
        Try
            VerificaBloqueio = _bBloqueado
            If VerificaBloqueio Then MessageBox.Show(Me, "Sistema Com Acesso Bloqueado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Throw New Exception("VerificaBloqueio" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Applies the optional TELA colours from ONLINE.INI to the menu buttons: LETRA sets the text
    ''' colour, BOTAO the background and BORDA the flat border.
    ''' </summary>
    Private Sub verificacolor()

        Dim sLeira As String = New String(CType(String.Empty, Char()))
        Dim sBgcolor As String = New String(CType(String.Empty, Char()))
        Dim sBorcolor As String = New String(CType(String.Empty, Char()))
        Dim oColor As Color = New Color
        Dim converter As ColorConverter = New ColorConverter()

        Try
            ' The preset values act as sentinels: a setting that leaves a variable at its preset
            ' keeps the colours set in the designer.
            sLeira = "NAVY"
            sBgcolor = "TRANSPARENT"
            sBorcolor = "TRANSPARENT"

            ' Verificando Cor da leira do Botao
            objINI.VarIni("TELA", "LETRA", sLeira, CurDir() & "\ONLINE.INI", "R")

            objINI.VarIni("TELA", "BOTAO", sBgcolor, CurDir() & "\ONLINE.INI", "R")

            objINI.VarIni("TELA", "BORDA", sBorcolor, CurDir() & "\ONLINE.INI", "R")

            ' ColorConverter accepts names such as "Red", hex such as "#FF0000" or "255, 0, 0".
            ' Text colour also goes to the two labels, while the background and border colours
            ' below only go to buttons.
            If sLeira <> "NAVY" Then
                oColor = CType(converter.ConvertFromString(sLeira), Color)
                Me.ProdutoButton.ForeColor = oColor
                Me.ComprasButton.ForeColor = oColor
                Me.EstoqueButton.ForeColor = oColor
                Me.ClienteButton.ForeColor = oColor
                Me.CadastroButton.ForeColor = oColor
                Me.ConfiguracaoButton.ForeColor = oColor
                Me.FiscalButton.ForeColor = oColor
                Me.GerenciaButton.ForeColor = oColor
                Me.FinanceiroButton.ForeColor = oColor
                Me.UsuarioButton.ForeColor = oColor
                Me.MalaButton.ForeColor = oColor
                Me.SairButton.ForeColor = oColor
                Me.VersaoLabel.ForeColor = oColor
                Me.ContratoLabel.ForeColor = oColor
                Me.CheckoutButton.ForeColor = oColor
                Me.AtendimentoButton.ForeColor = oColor
                Me.OperacaoButton.ForeColor = oColor
                Me.ConsultaButton.ForeColor = oColor
                Me.PontoButton.ForeColor = oColor
                Me.ExpedicaoButton.ForeColor = oColor
            End If

            ' Verificando Cor da Boton do Botao
            If sBgcolor <> "TRANSPARENT" Then
                oColor = CType(converter.ConvertFromString(sBgcolor), Color)
                Me.ProdutoButton.BackColor = oColor
                Me.ComprasButton.BackColor = oColor
                Me.EstoqueButton.BackColor = oColor
                Me.ClienteButton.BackColor = oColor
                Me.CadastroButton.BackColor = oColor
                Me.ConfiguracaoButton.BackColor = oColor
                Me.FiscalButton.BackColor = oColor
                Me.GerenciaButton.BackColor = oColor
                Me.FinanceiroButton.BackColor = oColor
                Me.UsuarioButton.BackColor = oColor
                Me.MalaButton.BackColor = oColor
                Me.SairButton.BackColor = oColor
                Me.CheckoutButton.BackColor = oColor
                Me.AtendimentoButton.BackColor = oColor
                Me.OperacaoButton.BackColor = oColor
                Me.ConsultaButton.BackColor = oColor
                Me.PontoButton.BackColor = oColor
                Me.ExpedicaoButton.BackColor = oColor
            End If

            ' Verificando Cor da Borda do Botao
            If sBorcolor <> "TRANSPARENT" Then
                ' FlatAppearance.BorderColor is visible only on buttons whose FlatStyle is Flat.
                oColor = CType(converter.ConvertFromString(sBorcolor), Color)
                Me.ProdutoButton.FlatAppearance.BorderColor = oColor
                Me.ComprasButton.FlatAppearance.BorderColor = oColor
                Me.EstoqueButton.FlatAppearance.BorderColor = oColor
                Me.ClienteButton.FlatAppearance.BorderColor = oColor
                Me.CadastroButton.FlatAppearance.BorderColor = oColor
                Me.ConfiguracaoButton.FlatAppearance.BorderColor = oColor
                Me.FiscalButton.FlatAppearance.BorderColor = oColor
                Me.GerenciaButton.FlatAppearance.BorderColor = oColor
                Me.FinanceiroButton.FlatAppearance.BorderColor = oColor
                Me.UsuarioButton.FlatAppearance.BorderColor = oColor
                Me.MalaButton.FlatAppearance.BorderColor = oColor
                Me.SairButton.FlatAppearance.BorderColor = oColor
                Me.CheckoutButton.FlatAppearance.BorderColor = oColor
                Me.AtendimentoButton.FlatAppearance.BorderColor = oColor
                Me.OperacaoButton.FlatAppearance.BorderColor = oColor
                Me.ConsultaButton.FlatAppearance.BorderColor = oColor
                Me.PontoButton.FlatAppearance.BorderColor = oColor
                Me.ExpedicaoButton.FlatAppearance.BorderColor = oColor
            End If

            ' Lets the form repaint with the new colours before the caller continues.
            My.Application.DoEvents()

        Catch ex As Exception
            ' Não faz nada
        End Try

    End Sub

    ''' <summary>
    ''' After a master login, reads municipality codes from the Fiscal catalog and inserts one CEP
    ''' row for each postal code in the main database whose UF and municipality match an entry, in
    ''' batches.
    ''' </summary>
    Private Sub VerificaIbge()

        Dim sIp As String = New String(CType(String.Empty, Char()))
        Dim cCon As New SqlClient.SqlConnection

        Dim cSqlCommand As New SqlClient.SqlCommand
        Dim oTable As New DataTable
        Dim ds As New DataSet

        Try
            ' The server address comes from the CONTRATO/IP entry of ONLINE.INI, and the preset
            ' value is what sIp keeps if VarIni leaves it unchanged.
            sIp = "203.0.113.10"

            objINI.VarIni("CONTRATO",
                   "IP",
                   sIp,
                   CurDir() & "\ONLINE.INI", "RW")

            ' The login name and password come from the FiscalUsuario and FiscalSenha application
            ' settings, not from the INI file.
            cCon.ConnectionString = "Data Source='" & sIp & "';Initial Catalog = 'Fiscal';User ID='" & System.Configuration.ConfigurationManager.AppSettings("FiscalUsuario") & "';Password='" & System.Configuration.ConfigurationManager.AppSettings("FiscalSenha") & "';"

            ' Every later step, including the login dialog, depends on Conectar returning True.
            If Conectar(True, True, False, False, True, False) Then

                Me._oLogin = New FormLogSql
                _oLogin._oConexao = GenericConnection
                _oLogin.ShowDialog(Me)

                ' When the login form reports _bF9, the method ends without any message; otherwise
                ' only a master user may continue.
                If Not _oLogin._bF9 Then

                    If _oLogin._bMaster Then

                        Call FechaShow(_oMsg)
                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Verificando IBGE!"
                        _oMsg.Show(Me)
                        _oMsg.Refresh()

                        ' The second connection is opened only after authorization, and the
                        ' Finally block closes it whatever happens.
                        cCon.Open()

                        If Not cCon.State = ConnectionState.Closed Then

                            cSqlCommand.Connection = cCon
                            cSqlCommand.CommandText = LandeZaOn.SelectIbge

                            Dim da As System.Data.SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cSqlCommand)

                            _oMsg.lblMSG.Text = "Consultando Codígos IBGE!"
                            _oMsg.Refresh()
                            da.Fill(oTable)

                            ' An empty municipality table ends the import, because no postal code
                            ' could be matched.
                            If oTable.Rows.Count > 0 Then

                                _oComando.Connection = GenericConnection
                                _oComando.CommandText = LandeZaOn.SelectCep

                                _oMsg.lblMSG.Text = "Verificando CEP Cadastrado no Banco!"
                                _oMsg.Refresh()

                                If _oAdo.GenericReadSql(ds, _oComando, "CEP", Nothing, True) _
                                        AndAlso ds.Tables.Count > 0 Then

                                    Dim aDr() As DataRow = Nothing

                                    ' Clears the CEP query so that the text can now accumulate the
                                    ' generated INSERT statements.
                                    _oComando.CommandText = String.Empty

                                    For iTb As Integer = 0 To ds.Tables.Count - 1

                                        For iLin As Integer = 0 To ds.Tables(iTb).Rows.Count - 1

                                            With ds.Tables(iTb).Rows(iLin)

                                                _oMsg.lblMSG.Text = "Tabela " & CStr(iTb + 1) & " Linha " & CStr(iLin + 1) & "!"
                                                _oMsg.Refresh()

                                                ' Rows missing UF, municipality or postal code are
                                                ' skipped but still count toward the batch position.
                                                If .Item("UF").ToString.Trim <> String.Empty _
                                                        AndAlso .Item("MUNICIPIO").ToString.Trim <> String.Empty _
                                                        AndAlso .Item("NRO_CEP").ToString.Trim <> String.Empty Then

                                                    ' Single quotes are doubled so that a name
                                                    ' containing an apostrophe does not end the filter's
                                                    ' string literal early; the match is on UF and
                                                    ' DSC_MUNICIPIO.
                                                    aDr = oTable.Select("UF = '" & .Item("UF").ToString.Trim.Replace("'", "''") & "' AND DSC_MUNICIPIO = '" & .Item("MUNICIPIO").ToString.Trim.Replace("'", "''") & "'")

                                                    If aDr IsNot Nothing AndAlso aDr.Count > 0 Then

                                                        ' When several municipality rows match, the first
                                                        ' row's COD_IBGE is used.
                                                        _oComando.CommandText &=
                                                        LandeZaOn.InsertCep(.Item("NRO_CEP").ToString.Trim,
                                                                                 .Item("UF").ToString.Trim,
                                                                                 .Item("MUNICIPIO").ToString.Trim,
                                                                                 .Item("NOME_LOGRADOURO").ToString.Trim,
                                                                                  aDr(0)("COD_IBGE").ToString.Trim,
                                                                                  "ADMIN")

                                                    End If

                                                End If

                                                ' Executa no banco a cada 30 linhas
                                                If iLin > 0 AndAlso iLin Mod 30 = 0 _
                                                    AndAlso _oComando.CommandText <> String.Empty Then

                                                    ' The first flush comes at iLin 30 and carries up to
                                                    ' 31 statements (rows 0–30), then every 30 rows. A
                                                    ' failed execution keeps its text, so those
                                                    ' statements are sent again with the next batch.
                                                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                                        _oComando.CommandText = String.Empty
                                                    End If

                                                End If

                                            End With

                                        Next

                                        ' Executa no banco o restante de cada Tabela
                                        If _oComando.CommandText <> String.Empty Then
                                            ' iLin restarts at each table, so the 30-row batching
                                            ' restarts per table and each table's remainder is
                                            ' sent here.
                                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                                _oComando.CommandText = String.Empty
                                            End If
                                        End If

                                    Next

                                End If

                            End If

                        End If

                    Else
                        MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaIbge" & vbNewLine & ex.Message)
        Finally

            ' Closes the Fiscal connection only if it was opened, since it stays closed when login
            ' or Conectar fails.
            If Not cCon.State = ConnectionState.Closed Then
                cCon.Close()
            End If

            Call FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Download progress handler that shows the percentage in the alert through IniciaShow; it
    ''' ignores 0% and does nothing when no alert exists.
    ''' </summary>
    Private Sub wc_ProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)

        Dim iProgresso As Integer = e.ProgressPercentage

        If _oMsg IsNot Nothing AndAlso iProgresso > 0 Then
            IniciaShow(_oMsg, "Download ReportViewer ( " & iProgresso.ToString & "% )", Me, 0, True)
        End If

    End Sub

End Class
