' Sets up the main form and handles two actions: opening the web module in the browser and
' checking the local database connection. The constructor loads the designer components, styles
' every top-level button as flat and see-through, and applies an optional background image from
' the current directory. ChamarWeb builds a URL from the "WEB" settings for the store in sCodLoja
' and opens it. ConectarLocal fills _strDados through VerDadosInicial and then reads it back to
' describe a failed connection or to check that a store contract is registered.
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

    ''' <summary>
    ''' ConectarLocal replaces this with a fresh instance before each attempt. After VerDadosInicial
    ''' runs, its IP, database and user fields are read to build the failure details.
    ''' </summary>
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

        ' This must run after InitializeComponent so the designer's buttons exist when they are
        ' styled and given handlers.
        ControlesForm(Me.Controls)

        ' The path is resolved against the current working directory. If the file is missing, the
        ' designer's background stays in place.
        If System.IO.File.Exists(CurDir() + "\Escritorio.jpg") Then
            BackgroundImage = New System.Drawing.Bitmap(CurDir() + "\Escritorio.jpg")
        End If

    End Sub

    Private Sub ChamarWeb(sModulo As String)
        Dim sEmpresa As String
        Dim sURL As String

        Try

            ' When the blocking check is true, the method returns without opening anything.
            If VerificaBloqueio() = True Then Exit Sub

            Configuracao(Me, "WEB", "Empresa", sEmpresa, ConfiguracaoEnum.Campo, String.Empty, sCodLoja)
            Configuracao(Me, "WEB", "URL", sURL, ConfiguracaoEnum.Campo, String.Empty, sCodLoja)

            ' A blank store-level URL falls back to the value held by objAUX.
            If sURL.Trim = String.Empty Then
                sURL = objAUX._sURL
            End If

            If sURL.IndexOf("http://") < 0 AndAlso sURL.IndexOf("https://") < 0 Then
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
                If sURL.IndexOf(".aspx") < 0 Then
                    objAUX.AjeitaPath(sURL)
                    sURL += "Login.aspx"
                End If
                ' When the company parameter was already appended, the module is joined with "&";
                ' otherwise it starts the query with "?".
                If sURL.IndexOf("?") >= 0 Then
                    sURL += "&id_MODULO=" & sModulo
                Else
                    sURL += "?id_MODULO=" & sModulo
                End If
            End If
            Process.Start(sURL)
        Catch ex As Exception
            ' Any failure, including from Process.Start, is rethrown as a new exception that
            ' carries only the original message text.
            Throw New Exception("Erro ChamaWeb" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The return value is the result of VerDadosInicial. bMsg decides whether a failed connection
    ''' offers to delete Dados.cfg or only shows a plain notice.
    ''' </summary>
    Private Function ConectarLocal(bLoja As Boolean, bMsg As Boolean, Optional bContinue As Boolean = False) As Boolean
        Dim sMsg As New String(CType(String.Empty, Char()))
        Dim oMsg As New FrmShowAlert

        Try
            Dim bBanco As Boolean
            _strDados = New Util.Server
            ' The result is assigned right away so the early Exit Function below returns False.
            bBanco = VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, False, True, sCodLoja, bLoja, bContinue, True, Auxiliares.Auxiliar.TipoConexao.Local)
            ConectarLocal = bBanco

            If bBanco = False Then
                With _strDados

                    ' Uses Or, which does not short-circuit, so all four fields are tested.
                    ' Nothing compares equal to String.Empty here, so a missing value also stops
                    ' the method.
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

                    If sMsg <> String.Empty AndAlso bMsg = True Then
                        If MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco De Dados ! " & sMsg & vbNewLine & _
                                           "Deseja Apagar Arquivo De Configuração De Banco?", "Atenção", _
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = _
                           DialogResult.Yes Then
                            ' The file is deleted only if it exists, and the user is then sent
                            ' back to the configuration module.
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
                ' The connection succeeded but no store code is set, so the method reads the
                ' Contrato/Loja key, reusing sMsg as the output buffer.
                Call objINI.VarIni("Contrato", "Loja", sMsg, CurDir() & "\Dados.cfg")
                If sMsg.Trim = String.Empty Then
                    MessageBox.Show(Me, "Não Existe Contrato de Loja Cadastrado." & vbNewLine & _
                                    "Para Cadastrar Contrato, Entre No Módulo Configuração " & vbNewLine & _
                                    "Com o Usuário Master Da Web, Função Banco E Clique Na Aba Contrato.", _
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch sqL_ex As SqlClient.SqlException
            ' SQL exceptions pass through unchanged, while the handler below wraps every other
            ' exception.
            Throw sqL_ex

        Catch ex As Exception
            ConectarLocal = False
            Throw New Exception("Erro Conectar" & vbNewLine & ex.Message)

        Finally
            ' Closes the alert form if it is still showing, whether the method returned or threw.
            If oMsg.Visible Then FechaShow(oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Each Button gets the Enter and Paint handlers, a flat style and fully transparent colours,
    ''' so the form's background shows through it.
    ''' </summary>
    Private Sub ControlesForm(oControls As Control.ControlCollection)
        For Each oControl As Control In Controls
            If TypeOf (oControl) Is Button Then
                AddHandler oControl.Enter, AddressOf OnEnter
                AddHandler oControl.Paint, New PaintEventHandler(AddressOf DrawRectLine)
                With CType(oControl, Button)
                    .FlatStyle = FlatStyle.Flat
                    .FlatAppearance.BorderSize = 0
                    .FlatAppearance.BorderColor = Color.FromArgb(0, Color.White)
                    .FlatAppearance.MouseOverBackColor = Color.FromArgb(0, Color.White)
                    .FlatAppearance.MouseDownBackColor = Color.FromArgb(0, Color.White)
                    .BackColor = Color.FromArgb(0, Color.White)
                    ' The clip region is fixed to the button's size at this moment.
                    oControl.Region = New Region(New Rectangle(0, 0, oControl.Width - 0, oControl.Height - 0))
                End With
            End If
        Next
    End Sub

#Region " Designer Variables "
#End Region

End Class
