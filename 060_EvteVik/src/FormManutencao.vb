' A maintenance menu where each button checks the current user's permission through
' Conexao.Permissao.Autoriza_Modulo_Funcao and then opens a child form modally. The check uses a
' numeric function code and the shared sUser, sCodLoja and GenericConnection. If the check fails,
' the handler shows "Usuário Não Autorizado". Several handlers first call VerDadosInicial with a
' fresh Conexao.Util.Server and, when it returns True, inspect the shared drEmpresa before opening
' their form. While a dialog is open the menu is either passed through Tela or hidden and shown
' again. Load sets up the buttons and an optional QR code picture, Resize relays layout to
' FormResize, and F9 closes the form.
Imports System.Data.SqlClient
Imports Auxiliares.Auxiliar
Imports Conexao.GenericCommand
Imports Almevik.ProPublicas
Imports Conexao.Permissao
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Auxiliares

Public Class FormManutencao

    ''' <summary>
    ''' Public field whose only use here is being handed to FormLojas in LojaButton_Click.
    ''' </summary>
    Public _bAdmin As Boolean = False
    ''' <summary>
    ''' Replaced with a new Server in LojaButton_Click and ParametroButton_Click before each
    ''' VerDadosInicial call, so each click starts from a new instance.
    ''' </summary>
    Dim _strDados As New Conexao.Util.Server
    ''' <summary>
    ''' Opens FormAcerto modally, owned by this form, once function code 381 is authorized; no
    ''' VerDadosInicial or drEmpresa check is made first.
    ''' </summary>
    Private Sub ConciliacaoButton_Click(sender As Object, e As EventArgs) Handles ConciliacaoButtonRedim.Click

        Dim _FormAcertoInventario As New FormAcerto
        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(381, sUser, sCodLoja, GenericConnection) = True Then
                Tela(False, Me)
                _FormAcertoInventario.ShowDialog(Me)
                Tela(False, Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConciliacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Visibility is forced back on after an error, because the exception may come after
            ' Tela changed the menu's state.
            Me.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' After code 485 is authorized, FormOnline is shown, and VerDadosInicial runs only after that
    ''' dialog closes, with sCodLoja and the True flags.
    ''' </summary>
    Private Sub DadosButton_Click(sender As Object, e As EventArgs) Handles DadosButtonRedim.Click

        Dim _Server As New Conexao.Util.Server
        Dim ObjDados As Conexao.Util.Server
        ObjDados = New Conexao.Util.Server
        Dim _FormOnline As New OnDados.FormOnline

        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(485, sUser, sCodLoja, GenericConnection) = True Then
                Tela(True, Me)
                _FormOnline.ShowDialog()
                ' Runs between the two Tela calls, so the menu stays in its dialog state until
                ' loading finishes.
                Dim _bOk As Boolean = VerDadosInicial(Me, ObjDados, GenericConnection,, True, sCodLoja, True)
                Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DadosButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' FormInativa opens only if three steps pass in order: authorization, VerDadosInicial
    ''' returning True, then drEmpresa being present.
    ''' </summary>
    Private Sub InativaButton_Click(sender As Object, e As EventArgs) Handles InativaButtonRedim.Click

        Dim _Server As New Conexao.Util.Server
        Dim ObjDados As Conexao.Util.Server
        ObjDados = New Conexao.Util.Server


        Dim _FormInativa As New FormInativa

        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(0, sUser, sCodLoja, GenericConnection) = True Then
                Dim _bOk As Boolean = VerDadosInicial(Me, ObjDados, GenericConnection, False, False, sCodLoja, False)
                ' If VerDadosInicial returns False, nothing is shown and the click simply ends.
                If _bOk = True Then
                    If drEmpresa Is Nothing Then
                        MessageBox.Show(Me, "Não Existem Dados Para Essa Loja.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' The menu is hidden while FormInativa is open and made visible again once
                    ' ShowDialog returns.
                    Me.Hide()
                    _FormInativa.ShowDialog(Me)
                    Me.Visible = True
                End If
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro InativaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A waiting alert is shown by IniciaShow during the permission check and closed before
    ''' FormLimpeza opens.
    ''' </summary>
    Private Sub LimpezaButton_Click(sender As Object, e As EventArgs) Handles LimpezaButtonRedim.Click
        Dim mensagemForm As New FrmShowAlert
        mensagemForm = Nothing
        Try
            IniciaShow(mensagemForm, "Verificando Autorização do Usuário !", Me,,)
            ' Unlike the other handlers, this check passes an extra True argument to
            ' Autoriza_Modulo_Funcao.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(0, sUser, sCodLoja, GenericConnection, True) = True Then
                FechaShowAndNull(mensagemForm)
                Dim _FormLimpeza As New FormLimpeza
                _FormLimpeza.ShowDialog(Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpezaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on the denied and exception paths as well, so the waiting alert is closed
            ' whichever way the check ends.
            FechaShowAndNull(mensagemForm)
        End Try
    End Sub

    Private Sub LojaButton_Click(sender As Object, e As EventArgs) Handles LojaButtonRedim.Click
        Dim _Loja As New Lojas.FormLojas
        Try
            ' bOk is True only when sCodLoja is set and not empty: for example Nothing gives False
            ' and "1" gives True. It is passed as the last VerDadosInicial argument.
            Dim bOk As Boolean = (sCodLoja IsNot Nothing) AndAlso sCodLoja <> String.Empty
            _strDados = New Conexao.Util.Server
            Dim _Ok As Boolean = VerDadosInicial(Me, _strDados, GenericConnection, , ,
                                                 sCodLoja, bOk)

            ' The order is connection, then permission 488, then drEmpresa, so a failed
            ' VerDadosInicial shows the database message before any permission message.
            If _Ok Then
                If Conexao.Permissao.Autoriza_Modulo_Funcao(488, sUser, sCodLoja, GenericConnection) = True Then
                    ' With no company row the user can still continue by answering Yes; answering
                    ' No leaves without opening FormLojas.
                    If drEmpresa Is Nothing Then
                        If MessageBox.Show(Me, "Não Existem Dados Para Essa Loja, Verifique o Número de Contrato. Continua Mesmo Assim ?",
                                           "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                            Exit Sub

                        End If
                    End If
                    Dim _bOk As Boolean
                    Tela(True, Me)
                    ' Must be set before ShowDialog so FormLojas holds the admin flag for the
                    ' whole time it is open.
                    _Loja._bAdmin = _bAdmin

                    _Loja.ShowDialog()
                    _bOk = Tela(False, Me)

                Else
                    MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Não Foi Possível Conectar ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LojaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' VerDadosInicial must succeed before permission 482 is checked. A failed call ends silently,
    ''' and a missing drEmpresa blocks the form instead of asking, unlike LojaButton_Click.
    ''' </summary>
    Private Sub ParametroButton_Click(sender As Object, e As EventArgs) Handles ParametroButtonRedim.Click
        Dim _Empresa As New Configuracao_Parametro.FormPar001
        Dim _bOk As Boolean
        Try
            _strDados = New Conexao.Util.Server
            _bOk = VerDadosInicial(Me, _strDados, GenericConnection, False, True, sCodLoja, True)
            If _bOk Then
                If Conexao.Permissao.Autoriza_Modulo_Funcao(482, sUser, sCodLoja, GenericConnection) = True Then
                    If Not drEmpresa Is Nothing Then
                        Tela(True, Me)
                        _Empresa.ShowDialog()
                        Tela(False, Me)
                    Else
                        ' The message names sCodLoja so the user can see which store had no
                        ' company data.
                        MessageBox.Show("Dados Não Lozalizados da Empresa :  " + sCodLoja + "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ComunicacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same hide-then-show pattern as InativaButton_Click, but with no VerDadosInicial or
    ''' drEmpresa check.
    ''' </summary>
    Private Sub SistemaButton_Click(sender As Object, e As EventArgs) Handles SistemaButtonRedim.Click
        Dim _FormSistema As New FormSistema

        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(0, sUser, sCodLoja, GenericConnection) = True Then
                Me.Hide()
                _FormSistema.ShowDialog(Me)
                Me.Visible = True
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro SistemaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' _lstButtons is the same list that FormManutencao_Resize later passes to FormResize.
            IniciarTelaPadrao(Me, _lstButtons)
            Tela(False, Me)
            ' DadosButtonRedim receives the initial focus.
            Me.DadosButtonRedim.Select()
            VersaoLabel.Text = String.Empty
            VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"

            ' QrCodePadrao for the Manutencao module supplies the bitmap, size and location used
            ' below.
            Dim _PositionsImage As clsBarrasQrCode.BarrasQrCode.PositionImage = New clsBarrasQrCode.BarrasQrCode().QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.Manutencao)

            ' The PictureBox is added only when both the result and its BitMap are not Nothing;
            ' otherwise no QR code appears.
            If Not _PositionsImage Is Nothing Then
                If Not _PositionsImage.BitMap Is Nothing Then
                    Dim _PictureBox As PictureBox = New PictureBox

                    _PictureBox.BackColor = Color.White

                    _PictureBox.Height = _PositionsImage.Height
                    _PictureBox.Image = _PositionsImage.BitMap
                    _PictureBox.Location = _PositionsImage.Location
                    _PictureBox.Name = "QrCodeSistema"
                    _PictureBox.Width = _PositionsImage.Width
                    _PictureBox.SizeMode = PictureBoxSizeMode.CenterImage
                    ' Anchored left and bottom, so the picture keeps its place relative to the
                    ' lower-left corner when the form is resized.
                    _PictureBox.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom

                    Me.Controls.Add(_PictureBox)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormConfig_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormManutencao_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' On every size change, passes _lstButtons, the left edge of Label5Redim and the values
        ' 10, 10 to FormResize.
        FormResize(_lstButtons, Label5Redim.Left, 10, 10)
    End Sub
    Private Sub FormConfig_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            With e
                Select Case .KeyValue

                    ' KeyValue 120 is Keys.F9, so the key runs the same close as the F9 button.
                    Case 120
                        F9Button_Click(sender, New EventArgs)

                End Select
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormConfig_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
