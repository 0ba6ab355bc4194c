' Estoque menu screen that gates each stock sub-module behind a per-user, per-store permission
' check before opening it as a modal dialog. Every button handler follows the same path: ask
' Autoriza_Modulo_Funcao with one or more module codes, the current sUser and sCodLoja and the
' shared generic connection, then either open the target form between two Tela calls or show an
' "unauthorized" box. The controlled-goods button additionally needs a local database connection,
' which it releases in a Finally block. Load builds the screen from _lstButtons, Resize relays the
' same list to FormResize, and F9 closes the form.
Imports Conexao.GenericCommand
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao.Permissao
Public Class FormEstoque

    ''' <summary>
    ''' Opens the evaluation form; it is allowed with either the stock permission or the inventory
    ''' permission.
    ''' </summary>
    Private Sub bt_avaliacao_Click(sender As Object, e As EventArgs) Handles bt_avaliacaoRedim.Click
        Dim objform As New FormAva001.FormAva001
        Dim bInventario As Boolean = False
        Try
            'Verifica Permissão para Inventário
            bInventario = Autoriza_Modulo_Funcao(ModFun.eInventario, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
            ' Both permissions are queried before the test, so a database error in either one
            ' reaches the Catch even when the other would have granted access.
            If Autoriza_Modulo_Funcao(ModFun.eEstoque, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection) Or bInventario Then
                ' Tela is called around the modal dialog so this form is set up again once the
                ' dialog returns.
                Call Tela(False, Me)
                objform.ShowDialog()
                Call Tela(False, Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro bt_avaliacao_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Visible is forced back on after any error, in case the form had been hidden when the
            ' exception was raised.
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens the adjustment form only with the eAcertaDelete permission. It passes Me as the dialog
    ''' owner, unlike the evaluation and maintenance handlers.
    ''' </summary>
    Private Sub ConciliacaoButton_Click(sender As Object, e As EventArgs)
        Dim objform As New FormAcerto
        Try
            If Autoriza_Modulo_Funcao(ModFun.eAcertaDelete, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection) Then
                Call Tela(False, Me)
                objform.ShowDialog(Me)
                Call Tela(False, Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConciliacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Print chooser: requires only the eImprime permission. The message boxes here are shown
    ''' without an owner window.
    ''' </summary>
    Private Sub ImprimeButton_Click(sender As Object, e As EventArgs) Handles ImprimeButtonRedim.Click
        Dim objform As New Estoque_Imprime.FrmEscolha
        Try
            If Autoriza_Modulo_Funcao(ModFun.eImprime, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection) Then
                ' Tela receives True before the dialog and False after it. The movement handler
                ' follows the same pattern, while the other handlers pass False both times.
                Call Tela(True, Me)
                objform.ShowDialog()
                Call Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PrecoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Inventory form: open with stock or inventory permission, like the evaluation button.
    ''' </summary>
    Private Sub InventarioButton_Click(sender As Object, e As EventArgs) Handles InventarioButtonRedim.Click
        Dim objform As New FormCat001.FormCat001
        Dim bInventario As Boolean = False
        Try
            'Verifica Permissão para Inventário
            bInventario = Autoriza_Modulo_Funcao(ModFun.eInventario, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
            If Autoriza_Modulo_Funcao(ModFun.eEstoque, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection) Or bInventario Then
                Call Tela(False, Me)
                ' The form gets only the inventory flag. A user allowed through the stock
                ' permission alone opens it with _bFechaInv = False. For example, stock yes and
                ' inventory no opens the form with False, while inventory yes opens it with True.
                objform._bFechaInv = bInventario
                objform.ShowDialog(Me)
                Call Tela(False, Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InventarioButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Maintenance form, gated by the single eMANUTENCAO permission.
    ''' </summary>
    Private Sub ManutençãoButton_Click(sender As Object, e As EventArgs) Handles ManutençãoButtonRedim.Click
        Dim objform As New FormMan001.FormSped001
        Try
            If Autoriza_Modulo_Funcao(ModFun.eMANUTENCAO, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection) Then
                Call Tela(False, Me)
                objform.ShowDialog()
                Call Tela(False, Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MovimentacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Movement form: four separate permissions are read and stored on the form's _strPermis before
    ''' it opens, so the form receives each one individually.
    ''' </summary>
    Private Sub MovimentacaoButton_Click(sender As Object, e As EventArgs) Handles MovimentacaoButtonRedim.Click
        Dim objform As New FormMov001.FormInv006
        Try
            With objform
                ._strPermis.bMovimentacao = Autoriza_Modulo_Funcao(ModFun.eMovimentacao, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ._strPermis.bEntrada = Autoriza_Modulo_Funcao(ModFun.eEntrada, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ._strPermis.bSaida = Autoriza_Modulo_Funcao(ModFun.eSAIDA, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ._strPermis.bTransferencia = Autoriza_Modulo_Funcao(ModFun.eTransferencia, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ' One granted permission is enough to open the form. For example, a user with only
                ' exit rights opens it with bSaida True and the other three flags False.
                If ._strPermis.bMovimentacao Or ._strPermis.bEntrada Or ._strPermis.bSaida Or ._strPermis.bTransferencia Then
                    Call Tela(True, Me)
                    objform.ShowDialog()
                    Call Tela(False, Me)
                Else
                    MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MovimentacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Controlled-goods movement works against a local database as well as the main server. The
    ''' local connection check runs first, and the permission check against the main server runs
    ''' only if it succeeds.
    ''' </summary>
    Private Sub MovControladoButton_Click(sender As Object, e As EventArgs) Handles MovControladoButtonRedim.Click
        Dim objform As New Estoque_Controlado.FormMovimentacao
        Dim oServer As New Conexao.Util.Server
        ' oConexaoLocal starts unassigned and is handed to VerDadosInicial. The form uses the
        ' object it holds after that call, and the Finally block passes the same variable to
        ' DesconectarBase.
        Dim oConexaoLocal As Object
        Try
            'Verifica Conexão Com Servidor Local
            If Almevik.ProPublicas.VerDadosInicial(Me, oServer, oConexaoLocal, False) Then
                ' A missing local connection shows a different message than a denied permission,
                ' so the user can tell the two failures apart.
                If Autoriza_Modulo_Funcao(ModFun.eControlados, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection) Then 'Verifica Permissão No Servidor Principal
                    objform._oConexaoLocal = oConexaoLocal
                    ' Unlike the other buttons, this one hides the form directly instead of
                    ' calling Tela, and it restores visibility itself after the dialog closes.
                    Me.Hide()
                    objform.ShowDialog(Me)
                    Me.Visible = True
                Else
                    MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, "Para essa Função é Necessário estar Conectado ao Banco Local !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MovControladoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally
            'Desconecta Servidor Local
            Call DesconectarBase(oConexaoLocal)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the F9 button and the F9 key handler below.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub

    Private Sub FormEstoque_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' IniciarTelaPadrao and FormResize both receive _lstButtons, so the button list used
            ' for the initial layout is the same one used on every resize.
            Call IniciarTelaPadrao(Me, _lstButtons)
            Call Tela(False, Me)
            InventarioButtonRedim.Select()
            VersaoLabel.Text = String.Empty
            VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"
            'Habilita Botão Controlados
            If drEmpresa("COD_RAMO").ToString = "M" Then
                ' The controlled-goods button appears only when the company record's COD_RAMO is
                ' exactly "M". Any other value, including an empty one, hides it.
                MovControladoButtonRedim.Visible = True
            Else
                MovControladoButtonRedim.Visible = False
            End If

            'Verificação por Parâmetro
            Dim oQrCode = New clsBarrasQrCode.BarrasQrCode().QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.Estoque)
            ' The QR code picture is added only when the module's default code exists and has a
            ' bitmap. Otherwise the screen loads without it and no error is raised.
            If Not oQrCode Is Nothing Then
                If Not oQrCode.BitMap Is Nothing Then
                    Dim oPictureBox As New PictureBox

                    oPictureBox.BackColor = Color.White
                    oPictureBox.Height = oQrCode.Height
                    oPictureBox.Image = oQrCode.BitMap
                    oPictureBox.Location = oQrCode.Location
                    oPictureBox.Name = "QrCodeSistema"
                    oPictureBox.Width = oQrCode.Width
                    oPictureBox.SizeMode = PictureBoxSizeMode.CenterImage

                    ' Anchoring to left and bottom keeps the picture at the same distance from the
                    ' lower-left corner when the form is resized, because FormResize only
                    ' repositions the listed buttons.
                    oPictureBox.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom
                    Me.Controls.Add(oPictureBox)

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormEstoque_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEstoque_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Runs on every size change, including the one during initial display. Label5Redim.Left is
        ' passed as the reference position for the button layout.
        Call FormResize(_lstButtons, Label5Redim.Left, 10, 10)
    End Sub

    Private Sub FormEstoque_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only F9 is handled. Any other key passes through with no effect, and closing runs
            ' through the same handler as the button.
            Select Case e.KeyValue
                Case Windows.Forms.Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormEstoque_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
