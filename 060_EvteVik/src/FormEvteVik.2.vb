Imports Conexao
Imports Auxiliares.Auxiliar
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Integracao
Imports Integracao.ModIntegracao
Imports Auxiliares
Imports FenreLix
Imports Rentabilidade
Imports ClassNota

Partial Public Class FormEvteVik
    Inherits System.Windows.Forms.Form

    Private _strDados As New Util.Server
    Private _oMsg As New FrmShowAlert
    Private _bCtrl As Boolean = False
    Private _bBloqueado As Boolean = False
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    Private _oData As New Data
    Private _sDsv As New String(CType(String.Empty, Char()))

    Public Sub New()

        DoubleBuffered = True

        Application.DoEvents()

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        initialize()

        ' This must run after InitializeComponent, because it works on controls the designer
        ' creates.
        ControlesForm(Me.Controls)

        ' CurDir is the process working directory, not necessarily the executable's folder. If the
        ' image is missing, the designer background stays.
        If System.IO.File.Exists(CurDir() + "\Escritorio.jpg") Then
            BackgroundImage = New System.Drawing.Bitmap(CurDir() + "\Escritorio.jpg")
        End If

    End Sub

    Private Sub AtendimentoButton_Click(sender As System.Object, e As System.EventArgs) Handles AtendimentoButton.Click
        Dim oFormC As New FenreLix.FormCaixa
        Try
            ' The button is disabled while its module runs, so a second click during that time is
            ' ignored. The Catch enables it again so an error does not leave it dead.
            If AtendimentoButton.Enabled = True Then
                AtendimentoButton.Enabled = False

                Call FechaShow(_oMsg)

                Me.Hide()

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)

                ' This is set before the handler call so the handler sees it when it runs.
                oFormC._bEscritorio = True

                oFormC.AtendimentoButton_Click(sender, e)

                ' Visible is restored after the module call returns, so the menu comes back after
                ' it was hidden above.
                Me.Visible = True
                AtendimentoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtendimentoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AtendimentoButton.Enabled = True
        End Try
    End Sub

    Private Sub CheckoutButton_Click(sender As System.Object, e As System.EventArgs) Handles CheckoutButton.Click
        Dim oFormC As New FormCaixa
        Try
            If CheckoutButton.Enabled Then
                CheckoutButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)

                oFormC._bEscritorio = True
                ' Unlike Atendimento and Consulta, this module receives the menu form and the menu
                ' is not hidden first.
                oFormC._frmPrincipal = Me
                oFormC.CheckoutButton_Click(sender, e)

                Me.Visible = True
                CheckoutButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CheckoutButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CheckoutButton.Enabled = True
        End Try
    End Sub

    Private Sub ConsultaButton_Click(sender As System.Object, e As System.EventArgs) Handles ConsultaButton.Click

        Dim oFormC As New FormCaixa
        Try
            If ConsultaButton.Enabled Then
                ConsultaButton.Enabled = False

                ' This path uses FechaShowAndNull, while the other buttons use FechaShow.
                Call FechaShowAndNull(_oMsg)

                Me.Hide()

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)

                oFormC._bEscritorio = True

                oFormC.ConsultaButton_Click(sender, e)

                Me.Visible = True
                ConsultaButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConsultaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ConsultaButton.Enabled = True
        End Try
    End Sub

    Private Sub ExpedicaoButton_Click(sender As System.Object, e As System.EventArgs) Handles ExpedicaoButton.Click

        Dim oFormC As New FormCaixa
        Try
            If ExpedicaoButton.Enabled Then
                ExpedicaoButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)
                oFormC._bEscritorio = True
                oFormC._frmPrincipal = Me
                oFormC.ExpedicaoButton_Click(sender, New System.EventArgs)


                Me.Visible = True
                ExpedicaoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ExpedicaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExpedicaoButton.Enabled = True
        End Try
    End Sub

    Private Sub OperacaoButton_Click(sender As System.Object, e As System.EventArgs) Handles OperacaoButton.Click

        Dim oFormC As New FormCaixa
        Try
            If OperacaoButton.Enabled = True Then
                OperacaoButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)
                oFormC._bEscritorio = True
                oFormC._frmPrincipal = Me
                oFormC.OperacaoButton_Click(sender, e)


                Me.Visible = True
                OperacaoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OperacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            OperacaoButton.Enabled = True
        End Try
    End Sub

    Private Sub PontoButton_Click(sender As System.Object, e As System.EventArgs) Handles PontoButton.Click

        Dim oFormC As New FormCaixa
        Try

            If PontoButton.Enabled = True Then
                PontoButton.Enabled = False

                Call FechaShow(_oMsg)

                VerificaIndexacao(Me, Auxiliares.Auxiliar.TipoConexao.Local)
                oFormC._bEscritorio = True
                oFormC._frmPrincipal = Me
                oFormC.PontoButton_Click(sender, e)

                Me.Visible = True
                PontoButton.Enabled = True
            End If
        Catch ex As Exception
            PontoButton.Enabled = True

            MessageBox.Show(Me, ex.Message, "Erro PontoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    Private Sub ChamarWeb(sModulo As String)
        Dim sEmpresa As String
        Dim sURL As String

        Try

            If VerificaBloqueio() = True Then Exit Sub

            Configuracao(Me, "WEB", "Empresa", sEmpresa, ConfiguracaoEnum.Campo, String.Empty, sCodLoja)
            Configuracao(Me, "WEB", "URL", sURL, ConfiguracaoEnum.Campo, String.Empty, sCodLoja)

            If sURL.Trim = String.Empty Then
                sURL = objAUX._sURL
            End If

            If sURL.IndexOf("http://") < 0 Then
                sURL = "http://" & sURL
            End If

            If sEmpresa <> String.Empty Then
                If sURL.IndexOf(".aspx") < 0 Then
                    objAUX.AjeitaPath(sURL)
                    sURL += "Login.aspx"
                End If
                sURL += "?id_empresa= " & sEmpresa
            End If

            If sModulo <> String.Empty Then
                ' "Login.aspx" is appended only when the URL names no .aspx page yet, so it is
                ' never added twice when a company was also given.
                If sURL.IndexOf(".aspx") < 0 Then
                    objAUX.AjeitaPath(sURL)
                    sURL += "Login.aspx"
                End If
                ' The separator depends on whether a query string already exists.
                ' "Login.aspx?id_empresa=..." gets "&id_MODULO=3", while a bare "Login.aspx" gets
                ' "?id_MODULO=3".
                If sURL.IndexOf("?") >= 0 Then
                    sURL += "&id_MODULO=" & sModulo
                Else
                    sURL += "?id_MODULO=" & sModulo
                End If
            End If
            Process.Start(sURL)
        Catch ex As Exception
            ' Every failure is rewrapped as a plain Exception with the message prefixed, so
            ' callers must catch Exception, not the original type.
            Throw New Exception("Erro ChamaWeb" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Function ConectarLocal(bLoja As Boolean, bMsg As Boolean, Optional bContinue As Boolean = False) As Boolean
        Dim sMsg As New String(CType(String.Empty, Char()))
        Dim oMsg As New FrmShowAlert

        Try
            Dim bBanco As Boolean
            ' A fresh Server is used on each attempt, so the messages below never show values left
            ' from an earlier attempt.
            _strDados = New Util.Server
            bBanco = VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, False, True, sCodLoja, bLoja, bContinue, True, Auxiliares.Auxiliar.TipoConexao.Local)
            ' The return value is set before any message is shown, so every Exit Function below
            ' returns the result of VerDadosInicial.
            ConectarLocal = bBanco

            If bBanco = False Then
                With _strDados

                    ' If any of the four settings is empty, only a notice is shown and deleting
                    ' the file is never offered.
                    If (.sIP = String.Empty Or .sBD = String.Empty Or .sPWD = String.Empty Or .sUser = String.Empty) Then
                        MessageBox.Show(Me, "Não Existe Dados Do Banco Local Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If

                    If Not _strDados.sIP Is Nothing AndAlso _strDados.sIP.Trim <> String.Empty Then
                        sMsg &= vbNewLine & "IP: " & _strDados.sIP
                    End If

                    If Not _strDados.sBD Is Nothing AndAlso _strDados.sBD.Trim <> String.Empty Then
                        sMsg &= vbNewLine & "BANCO: " & _strDados.sBD
                    End If

                    If Not _strDados.sUser Is Nothing AndAlso _strDados.sUser.Trim <> String.Empty Then
                        sMsg &= vbNewLine & "USUÁRIO: " & _strDados.sUser
                    End If

                    ' The delete prompt appears only when bMsg is True. Its default button is No,
                    ' so pressing Enter keeps the file.
                    If sMsg <> String.Empty AndAlso bMsg = True Then
                        If MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco De Dados ! " & sMsg & vbNewLine & _
                                           "Deseja Apagar Arquivo De Configuração De Banco?", "Atenção", _
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = _
                           DialogResult.Yes Then
                            ' The file is deleted only after the user confirms and only if it
                            ' exists in the current directory.
                            If System.IO.File.Exists(CurDir() & "\Dados.cfg") = True Then
                                System.IO.File.Delete(CurDir() & "\Dados.cfg")
                                FechaShow(oMsg)

                                MessageBox.Show(Me, "Arquivo Deletado. Por Favor Entre Novamente No Modulo Configuração.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    Else
                        MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco De Dados Local !" & vbNewLine & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End With
            ElseIf sCodLoja = String.Empty Then
                Call objINI.VarIni("Contrato", "Loja", sMsg, CurDir() & "\Dados.cfg")
                If sMsg.Trim = String.Empty Then
                    MessageBox.Show(Me, "Não Existe Contrato de Loja Cadastrado." & vbNewLine & _
                                    "Para Cadastrar Contrato, Entre No Módulo Configuração " & vbNewLine & _
                                    "Com o Usuário Master Da Web, Função Banco E Clique Na Aba Contrato.", _
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch sqL_ex As SqlClient.SqlException
            ' SqlException is rethrown unchanged so callers can still catch it by type. Any other
            ' error is wrapped and loses its type.
            Throw sqL_ex

        Catch ex As Exception
            ConectarLocal = False
            Throw New Exception("Erro Conectar" & vbNewLine & ex.Message)

        Finally
            If oMsg.Visible Then FechaShow(oMsg)
        End Try

    End Function

    Private Sub ControlesForm(oControls As Control.ControlCollection)
        ' Only the form's direct children are visited, so buttons inside panels or group boxes
        ' keep their normal style.
        For Each oControl As Control In Controls
            If TypeOf (oControl) Is Button Then
                AddHandler oControl.Enter, AddressOf OnEnter
                AddHandler oControl.Paint, New PaintEventHandler(AddressOf DrawRectLine)
                With CType(oControl, Button)
                    .FlatStyle = FlatStyle.Flat
                    .FlatAppearance.BorderSize = 0
                    ' Alpha 0 makes the border, hover and pressed colors fully transparent, so the
                    ' background image shows through in every state.
                    .FlatAppearance.BorderColor = Color.FromArgb(0, Color.White)
                    .FlatAppearance.MouseOverBackColor = Color.FromArgb(0, Color.White)
                    .FlatAppearance.MouseDownBackColor = Color.FromArgb(0, Color.White)
                    .BackColor = Color.FromArgb(0, Color.White)
                    ' The region is fixed to the button's size at this moment and does not follow
                    ' a later resize.
                    oControl.Region = New Region(New Rectangle(0, 0, oControl.Width - 0, oControl.Height - 0))
                End With
            End If
        Next
    End Sub

#Region " Designer Variables "
#End Region

End Class
