' Runs the main-menu actions that need the database, opening and closing the connection around
' each action. The product button connects, runs a login check for module 304, hides the menu
' while the product form is shown modally, and then disconnects and disposes both forms in its
' Finally block. Conectar shows a waiting alert and calls VerDadosInicial on
' GenericCommand.GenericConnection. When that fails it either collects new connection data through
' GravaDados and retries, or lists the configured server details and may delete Dados.cfg. When it
' succeeds it loads the login-screen duration into Util.oUsuarioLogado.TimeOut. The Load handler
' uses the first command-line argument to pick a cashier ("C"), office ("E") or "A" button layout.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Almevik.ProPublicas

Partial Public Class FormEvteVik
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' oForm is created before the Try so the Finally block can dispose it whether or not it was
    ''' ever shown.
    ''' </summary>
    Private Sub ProdutoButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ProdutoButton.Click
        Dim oForm As New FormProduto

        Try

            Auxiliar.FechaShow(_oMsg)

            ' When VerificaBloqueio returns True the handler leaves here, but the Finally block
            ' still calls Desconectar and disposes the forms.
            If VerificaBloqueio() Then Exit Sub

            ' Positionally this passes bLoja=True, bMsg=False, bBanco=True, bContinue=False,
            ' bDados=True and bMaster=False. With bMsg False, a failure with a complete
            ' configuration shows the plain failure message, never the prompt to delete the
            ' configuration file.
            If Conectar(True, False, True, False, True, False) Then

                _oLogin = New FormLogSql

                _oLogin._sCodLoja = sCodLoja

                _oLogin._iModulo = 304

                ' The menu is hidden only after a successful login; a failed login leaves it
                ' visible.
                If Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection) Then

                    Me.Hide()

                    ' The user name is read here because the login form is disposed in the Finally
                    ' block.
                    sUser = _oLogin.UsuarioTextBox.Text.Trim

                    oForm._bAdmin = _oLogin._bMaster

                    oForm._bTotal = _oLogin._bTotal

                    ' ShowDialog blocks until the product form closes, and only then is the menu
                    ' made visible again.
                    oForm.ShowDialog(Me)

                    Me.Visible = True

                Else

                    ' A failed login stays silent when _bF9 or _bAcesso is set or the user name is
                    ' blank. The message appears only when neither flag is set and a name was
                    ' typed.
                    If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso Then

                        If Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then

                            MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            Exit Sub

                        End If

                    End If

                End If

            Else

                MessageBox.Show("Sistema Não Conectado ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdtudoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' This restores the menu when an exception occurs after Me.Hide, since the normal path
            ' back to Visible was skipped.
            Me.Visible = True
        Finally
            Desconectar()
            oForm.Dispose()
            ' The Nothing check covers the case where no login form has been assigned to the
            ' field, for example when Conectar failed before one was created.
            If _oLogin IsNot Nothing Then _oLogin.Dispose()
        End Try

    End Sub

    Private Sub SairButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SairButton.Click

        Try

            Auxiliar.FechaShow(_oMsg)

            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SairButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub UsuarioButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UsuarioButton.Click
        Try

            Auxiliar.FechaShow(_oMsg)

            ChamarWeb("U")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro UsuarioButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Registers one task named "DadosGerais" with clsListTask, and ignores any error raised while
    ''' adding it.
    ''' </summary>
    Private Sub APIs()
        Dim oListTask As New clsListTask

        Try

            oListTask.AddTask("DadosGerais", Sub() APIDadosGerais())

        Catch ex As Exception

        End Try

    End Sub

    Private Sub APIDadosGerais()
        Try

            ' Any exception from DadosGerais is discarded, so a failure here never reaches the
            ' user.
            Call New ClassAPIFuncoes().DadosGerais(0)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The result is built in the function-name variable Conectar. It can be overwritten by the
    ''' retry after GravaDados, or forced to False by the general Catch.
    ''' </summary>
    Private Function Conectar(ByVal bLoja As Boolean, ByVal bMsg As Boolean, ByVal bBanco As Boolean, Optional ByVal bContinue As Boolean = False,
                              Optional ByVal bDados As Boolean = True, Optional ByVal bMaster As Boolean = False) As Boolean
        Dim sMSG As New String(String.Empty)

        Try

            ' The alert is shown and its label refreshed so the text is painted before the
            ' connection call blocks the UI thread.
            _oMsg = New FrmShowAlert

            _oMsg.lblMSG.Text = "Conectando a Base de Dados, Aguarde..."

            _oMsg.Show(Me)

            _oMsg.lblMSG.Refresh()

            _strDados = New Util.Server

            ' The checks below read the fields of _strDados after this call.
            Conectar = VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, False, bBanco, sCodLoja, bLoja, bContinue, True, Auxiliar.TipoConexao.Local, bMaster)

            If Not Conectar AndAlso bDados Then

                With _strDados
                    ' Any one of the four fields being empty counts as no configuration. For
                    ' example, an IP and database with an empty password take this branch.
                    If .sIP = String.Empty OrElse .sBD = String.Empty OrElse .sPWD = String.Empty OrElse .sUser = String.Empty Then

                        MessageBox.Show("Não Existem Dados Para o Banco Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        _strDados = New Util.Server

                        If GravaDados() Then

                            ' The retry ignores the caller's bBanco, bContinue and bMaster values
                            ' and always uses True, False and False.
                            Conectar = VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, False, True, sCodLoja, bLoja, False, True, Auxiliar.TipoConexao.Local, False)

                            If Not Conectar Then

                                If sCodLoja <> String.Empty Then

                                    MessageBox.Show("Falha ao Conectar Com o Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                Else

                                    MessageBox.Show("Código de Loja Não Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                End If

                            ElseIf sCodLoja = String.Empty Then

                                ' The connection succeeded, but no store code is configured, so
                                ' the user is still warned.
                                MessageBox.Show("Código de Loja Não Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            End If

                        Else

                            MessageBox.Show("Não Foi Possível Gravar Dados no Banco !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If

                    Else

                        ' Only non-blank IP, database and user lines are added to the message; the
                        ' password is never shown.
                        If .sIP IsNot Nothing AndAlso .sIP.Trim <> String.Empty Then
                            sMSG &= vbNewLine & "IP: " & .sIP
                        End If

                        If .sBD IsNot Nothing AndAlso .sBD.Trim <> String.Empty Then
                            sMSG &= vbNewLine & "BANCO: " & .sBD
                        End If

                        If .sUser IsNot Nothing AndAlso .sUser.Trim <> String.Empty Then
                            sMSG &= vbNewLine & "USUÁRIO: " & .sUser
                        End If

                        ' The delete prompt needs both bMsg and at least one detail line.
                        ' Otherwise the generic failure message is shown with whatever details
                        ' were collected.
                        If sMSG <> String.Empty AndAlso bMsg Then

                            If MessageBox.Show(
                                "Não Foi Possível Conectar ao Banco de Dados !" & sMSG & vbNewLine &
                                "Confirma Deletar Arquivo de Configuração de Banco ?", "Atenção", MessageBoxButtons.YesNo,
                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                                ' The path comes from CurDir, the current working directory. When
                                ' the file is missing, nothing is deleted and no message is shown.
                                If File.Exists(CurDir() & "\Dados.cfg") Then
                                    File.Delete(CurDir() & "\Dados.cfg")
                                    MessageBox.Show("Arquivo Eliminado.Acesse Novamente o Módulo de Configuração !", "Atenção",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Information)

                                End If

                            End If

                        Else

                            MessageBox.Show("Falha ao Conectar Com o Banco de Dados !" & vbNewLine & sMSG, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If

                    End If
                End With

            Else

                ' This Else covers a successful connection, or a failure with bDados False.
                ' Because the message also needs bDados, it in effect appears only after a
                ' successful connection.
                If sCodLoja = String.Empty Then

                    If bDados Then

                        MessageBox.Show(
                            "Código de Loja Não Configurado !" & vbNewLine &
                            "Para Cadastrar Contrato, Entre no Módulo Configuração " & vbNewLine &
                            "Com o Usuário Master da Web, Função Banco e Clique na Aba Contrato!", "Atenção",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                End If
            End If

            ' The timeout is read only when connected, drEmpresa is set and the store code is
            ' non-blank.
            If Conectar AndAlso drEmpresa IsNot Nothing Then

                If (sCodLoja & String.Empty).Trim <> String.Empty Then

                    Dim sTimeOut As String = String.Empty

                    ' The inner Try keeps a failed settings read from turning a good connection
                    ' into a failure.
                    Try

                        Configuracao(Me, "GERAL", "DURACAO TELA LOGIN", sTimeOut, ConfiguracaoEnum.sConfiguracaoN, String.Empty, sCodLoja, Auxiliar.TipoConexao.Local, "R")

                        ' Appending String.Empty turns a Nothing result into "" so Trim cannot
                        ' throw.
                        sTimeOut &= String.Empty

                        sTimeOut = sTimeOut.Trim

                        Util.oUsuarioLogado.TimeOut = objAUX.IXROVELStrToInt(sTimeOut)

                        ' Values below 1 are clamped to 0; for example, "-5" becomes 0.
                        If Util.oUsuarioLogado.TimeOut < 1 Then
                            Util.oUsuarioLogado.TimeOut = 0
                        End If

                    Catch ex As Exception

                    End Try

                End If

            End If

        Catch ex As SqlException
            ' SQL errors go up to the caller, where ProdutoButton_Click's general Catch shows
            ' them. The Finally block still closes the alert first.
            Throw ex
        Catch ex As Exception
            Conectar = False

            MessageBox.Show(ex.Message, "Erro Conectar", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Function

    Private Function Desconectar() As Boolean

        Try

            ' Returns the result of DesconectarBase; any exception is shown and reported as False.
            Desconectar = DesconectarBase(GenericCommand.GenericConnection)

        Catch ex As Exception
            Desconectar = False
            MessageBox.Show(ex.Message, "Erro Desconectar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Private Sub FormTorlaFen_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim oDT As New DataTable

        Dim sArquivos As String = String.Empty

        ' The checkout button is the default initial object, and the "E" layout switches it to the
        ' product button.
        oInitialObject = CheckoutButton

        ' Buttons are disabled before loading, and nothing in this handler enables them again.
        HabilitaBotoes(False)

        Try

            Auxiliar.FechaShow(_oMsg)

            _oMsg = New FrmShowAlert

            _oMsg.lblMSG.Text = "Verificando Arquivos..."

            _oMsg.Show(Me)

            _oMsg.Refresh()

            _bBloqueado = False

            objAUX.Debug("INICIOU LOAD TORLAFENLINE", "P", True)

            Me.Activate()

            objAUX.Debug("ACTIVATE TORLAFENLINE", "P", True)

            CheckoutButton.Select()

            If My.Application.CommandLineArgs.Count > 0 Then

                ' The argument is upper-cased, so "c" and "C" give the same layout; any other
                ' value, or no argument, changes no buttons.
                Dim sTIPO As String = My.Application.CommandLineArgs(0).ToString.ToUpper

                Select Case sTIPO

                    Case "A"

                        FinanceiroButton.Visible = False
                        UsuarioButton.Visible = False
                        MalaButton.Visible = False


                    Case "C"

                        ProdutoButton.Visible = False
                        ComprasButton.Visible = False
                        EstoqueButton.Visible = False
                        ClienteButton.Visible = False
                        CadastroButton.Visible = False
                        ConfiguracaoButton.Visible = False
                        FiscalButton.Visible = False
                        FinanceiroButton.Visible = False
                        UsuarioButton.Visible = False
                        MalaButton.Visible = False
                        GerenciaButton.Visible = False
                        Text = "Sistema Welsarel - Caixa"

                    Case "E"

                        CheckoutButton.Visible = False
                        AtendimentoButton.Visible = False
                        OperacaoButton.Visible = False
                        ConsultaButton.Visible = False
                        PontoButton.Visible = False
                        ExpedicaoButton.Visible = False
                        ' The office buttons move up 180 pixels into the space left by the hidden
                        ' checkout-side buttons; for example, Y 400 becomes 220.
                        ProdutoButton.Location = New System.Drawing.Point(ProdutoButton.Location.X, ProdutoButton.Location.Y - 180)
                        ComprasButton.Location = New System.Drawing.Point(ComprasButton.Location.X, ComprasButton.Location.Y - 180)
                        EstoqueButton.Location = New System.Drawing.Point(EstoqueButton.Location.X, EstoqueButton.Location.Y - 180)
                        ClienteButton.Location = New System.Drawing.Point(ClienteButton.Location.X, ClienteButton.Location.Y - 180)
                        CadastroButton.Location = New System.Drawing.Point(CadastroButton.Location.X, CadastroButton.Location.Y - 180)
                        ConfiguracaoButton.Location = New System.Drawing.Point(ConfiguracaoButton.Location.X, ConfiguracaoButton.Location.Y - 180)
                        FiscalButton.Location = New System.Drawing.Point(FiscalButton.Location.X, FiscalButton.Location.Y - 180)
                        GerenciaButton.Location = New System.Drawing.Point(GerenciaButton.Location.X, GerenciaButton.Location.Y - 180)
                        ' Financeiro, Usuario and Mala are stacked in 36-pixel steps from
                        ' positions that have already moved, so these statements must run in this
                        ' order. For example, Fiscal at 220 puts Financeiro at 256, Usuario at 292
                        ' and Mala at 328.
                        FinanceiroButton.Location = New System.Drawing.Point(FiscalButton.Location.X, FiscalButton.Location.Y + 36)
                        UsuarioButton.Location = New System.Drawing.Point(FinanceiroButton.Location.X, FinanceiroButton.Location.Y + 36)
                        MalaButton.Location = New System.Drawing.Point(UsuarioButton.Location.X, UsuarioButton.Location.Y + 36)
                        oInitialObject = ProdutoButton
                        Text = "Sistema Welsarel - Escritório"
                    Case Else

                End Select


            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormTorlaFen_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The alert is closed and the end of loading is logged even when loading raised an
            ' error.
            Auxiliar.FechaShow(_oMsg)
            objAUX.Debug("FINALIZOU LOAD TORLAFENLINE", "P", True)
        End Try

    End Sub


End Class
