' Dialog that adds or edits one record of either a history ("H") or a stock occurrence ("O")
' table. The mode comes from _sTipo, which the caller sets before showing the form along with
' _drHis (Nothing to add, a row to edit) and _drEmpresa. On load InicializaTela lays out labels
' and field sizes for the mode, copies _drHis into the text boxes and snapshots them with LerTela.
' F12 rechecks the fields, compares a fresh snapshot, fills _oComando's parameters and runs it
' through _oAdo; F9 abandons. FormClosing lets the form close only after one of those two paths
' has set its public flag, so the caller can read _bF12 afterwards.
Imports Conexao
Imports System.Data.SqlClient
Imports System.Data
Imports Auxiliares
Imports Almevik

Public Class FormInsert

    ''' <summary>
    ''' Set by F9 before closing; FormClosing lets the close through when this or _bF12 is True and
    ''' cancels it otherwise, so the window's close box alone does not close the form.
    ''' </summary>
    Public _bSair As Boolean
    ''' <summary>
    ''' Set by F12 right before it closes the form, whether or not a command was run; the caller can
    ''' read it after the dialog returns to tell a confirm from an abandon.
    ''' </summary>
    Public _bF12 As Boolean

    ''' <summary>
    ''' Mode letter, compared in uppercase: "H" for history and "O" for occurrence; any other value
    ''' leaves the labels unset and F12 builds no parameters.
    ''' </summary>
    Public _sTipo As String = New String(String.Empty)
    ''' <summary>
    ''' Store code passed to the permission check when the psychotropic flag is set to S.
    ''' </summary>
    Public _sLoja As String = New String(String.Empty)
    ''' <summary>
    ''' Shared command: its connection is attached on load, and F12 clears and refills its
    ''' parameters on each attempt.
    ''' </summary>
    Private _oComando As New GenericCommand()
    Private _oData As New Auxiliares.Data
    Private _oAdo As New ADOSeven.GenericSql
    Private _oBrow As New FormbrowsePrd
    Private _drTipo As DataRow = Nothing
    ''' <summary>
    ''' Row being edited; Nothing means a new record. The column names read from it differ by mode.
    ''' </summary>
    Public _drHis As DataRow
    ''' <summary>
    ''' Company row; its DTA_FATURAMENTO value is sent as the last-change date on every save.
    ''' </summary>
    Public _drEmpresa As DataRow
    Private _dtTipo As New DataTable
    Private _dtHis As New DataTable

    ''' <summary>
    ''' Snapshot of the fields taken by LerTela at save time and compared against _sTabela, the
    ''' snapshot taken right after the form was filled, to detect whether the user changed anything.
    ''' </summary>
    Private _sTela As String = New String(String.Empty)
    Private _sTabela As String = New String(String.Empty)
    ''' <summary>
    ''' Wait notice shown during F12 and closed in its Finally block.
    ''' </summary>
    Private _oMsg As New FrmShowAlert

#Region "Controle_Tela"
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If Not F9Button.Enabled Then Exit Sub
            F9Button.Select()
            F9Button.Enabled = False
            ' Must be set before Close, or FormInsert_FormClosing cancels the close.
            _bSair = True
            Me.Close()
            F9Button.Enabled = True
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bTest As Boolean = True
        Try
            ' The Enabled check and the disabling below stop a second run while one is in
            ' progress, for example a repeated F12 key press arriving through FormInsert_KeyDown.
            If Not F12Button.Enabled Then Exit Sub
            ' Taking focus onto the button makes the focused text box run its Validating and
            ' Validated handlers first, so TextBox4's S/N correction is in place before the fields
            ' are read.
            F12Button.Select()
            F12Button.Enabled = False
            ' A new alert is created each time because the previous one was handed to FechaShow in
            ' Finally.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' In both modes a TextBox3 value of P requires TextBox5 to be T; for example P with D
            ' is rejected and focus returns to TextBox3 without touching the database.
            If TextBox3.Text.ToUpper.Trim = "P" Then
                If Not TextBox5.Text.ToUpper.Trim = "T" Then
                    Auxiliar.FechaShow(_oMsg)
                    MessageBox.Show(Me, "Configuração Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    F12Button.Enabled = True
                    TextBox3.Select()
                    Exit Sub
                End If
            End If
            Select Case _sTipo.ToUpper
                Case "H"
                    ' Editing a history row: an unchanged form skips the save, and a changed one
                    ' asks for confirmation; declining also skips it.
                    If Not _drHis Is Nothing Then
                        LerTela(_sTela)
                        If _sTabela = _sTela Then
                            bTest = False
                        Else
                            bTest = MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes
                        End If
                        ' Jumping to Proximo with bTest False skips both the parameters and the
                        ' execute, but still sets _bF12 and closes the form.
                        If Not bTest Then GoTo Proximo
                    End If
                    With _oComando.Parameters
                        .Clear()
                        ' Every value is trimmed; the parameter names follow the history columns
                        ' read in InicializaTela.
                        .AddWithValue("@CODHISTORICOOCORRENCIA", Trim(TextBox1.Text))
                        .AddWithValue("@DSCHISTORICOOCORRENCIA", Trim(TextBox2.Text))
                        .AddWithValue("@DSCCOMPLEMENTO", Trim(TextBox3.Text))
                        .AddWithValue("@DTAULTALTERACAO", _drEmpresa("DTA_FATURAMENTO"))
                        ' An empty operation flag is sent as DBNull so the column gets NULL rather
                        ' than an empty string.
                        .AddWithValue("@FLAGOPERACAO", IIf(Trim(TextBox5.Text) <> String.Empty, Trim(TextBox5.Text), DBNull.Value))
                    End With
                Case "O"
                    ' The insert or update command text is chosen by whether a row is being
                    ' edited; an unchanged edit only clears bTest, with no confirmation prompt as
                    ' in the H branch.
                    If _drHis Is Nothing Then
                        _oComando.CommandText = CommandMovimentacao.InsertOcorrencia
                    Else
                        If _sTabela = _sTela Then bTest = False
                        _oComando.CommandText = StringConexao.OcorrenciaEstoqueUpdate
                    End If
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODOCORRENCIAESTOQUE", Trim(TextBox1.Text))
                        .AddWithValue("@DSCOCORRENCIAESTOQUE", Trim(TextBox2.Text))
                        .AddWithValue("@TIPOCORRENCIAESTOQUE", Trim(TextBox3.Text))
                        .AddWithValue("@FLAGPSICO", Trim(TextBox4.Text))
                        .AddWithValue("@FLAGOPERACAO", IIf(Trim(TextBox5.Text) <> String.Empty, Trim(TextBox5.Text), DBNull.Value))
                        .AddWithValue("@DTAULTALTERACAO", _drEmpresa("DTA_FATURAMENTO"))
                    End With
            End Select

Proximo:
            ' AndAlso keeps the command from running when bTest is False. A False return from
            ' GenericExecSqlNonQuery keeps the form open with an error; otherwise, or when nothing
            ' was run, _bF12 is set and the form closes.
            If bTest AndAlso Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                MessageBox.Show(Me, "Não Foi Possível " & Me.Text & ". Entre Em Contato com Seu Suporte !", "Erro Adicionar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                _bF12 = True
                Me.Close()
            End If
            F12Button.Enabled = True
        Catch ex As SqlException When ex.Number = 2627
            ' SQL Server error 2627 is a primary key or unique constraint violation, meaning the
            ' occurrence code already exists. Any other error goes to the general Catch below.
            MessageBox.Show(Me, "Código da Ocorrência já Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            F12Button.Enabled = True
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs on every path, including the early exit after the configuration message, so the
            ' wait notice is always handed to FechaShow.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
    Private Sub FormInsert_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only the F9 and F12 paths set these flags; any other close request, including the
            ' title-bar button, is cancelled.
            If _bSair Then Exit Sub
            If _bF12 Then Exit Sub
            e.Cancel = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInsert_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub FormInsert_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Try
            ' The connection must be attached before F12 executes the command; InicializaTela runs
            ' afterwards to set up the fields.
            _oComando.Connection = GenericCommand.GenericConnection
            _bSair = False
            _bF12 = False

            InicializaTela()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInsert_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Lays out the form for the mode, fills the boxes when editing, then records the starting
    ''' snapshot in _sTabela.
    ''' </summary>
    Private Sub InicializaTela()
        Try

            '/ Cabeçalho
            Select Case _sTipo.ToUpper
                Case "H"
                    Me.Text &= " Histórico"
                    Label6.Text = "Código"
                    Label7.Text = "Descrição"
                    Label8.Text = "Complemento"
                    Label9.Text = "Operacao"
                    ' Help text listing the operation codes; in H mode TextBox5_Validated accepts
                    ' C, D, I, N or empty.
                    Label10.Text = "C -> Cancelamento NFE  I -> Inutilização NFE " & vbCrLf & "D -> Devolução         T -> Transferencia Loja"
                    Label11.Text = "Acerto - Entrada  - Pedido - Saida"
                    TextBox1.MaxLength = 10
                    TextBox2.MaxLength = 30
                    TextBox3.MaxLength = 30
                    TextBox5.MaxLength = 1
                    Label6.Enabled = True
                    TextBox1.Enabled = True
                    Label7.Enabled = True
                    TextBox2.Enabled = True
                    Label8.Visible = True
                    TextBox3.Visible = True
                    ' TextBox3 holds free complement text in H mode but a single type letter in O
                    ' mode, hence the different width and MaxLength.
                    TextBox3.Size = New Size(203, 26)
                    Label9.Visible = True
                    TextBox5.Visible = True
                    Label10.Enabled = True
                Case "O"
                    Me.Text &= " Ocorrencia"
                    Label6.Text = "Código"
                    Label7.Text = "Descrição"
                    Label8.Text = "Operação"
                    Label9.Text = "Tipo"
                    Label12.Text = "Psicotrópico"
                    Label10.Text = "C -> Cancelamento NFE  I -> Inutilização NFE" & vbCrLf & "D -> Devolução         T -> Transferencia Loja"
                    Label11.Text = "Acerto - Entrada  - Pedido - Saida"
                    TextBox1.MaxLength = 10
                    TextBox2.MaxLength = 50
                    TextBox3.MaxLength = 1
                    TextBox5.MaxLength = 1
                    Label6.Enabled = True
                    TextBox1.Enabled = True
                    Label7.Enabled = True
                    TextBox2.Enabled = True
                    Label8.Visible = True
                    TextBox3.Visible = True
                    TextBox3.Size = New Size(29, 26)
                    Label9.Visible = True
                    TextBox5.Visible = True
                    TextBox5.Size = New Size(29, 26)
                    Label10.Enabled = True
                    Label12.Enabled = True
                    Label11.Enabled = True
            End Select
            '/ Popula Campos
            If Not _drHis Is Nothing Then
                Select Case _sTipo.ToUpper
                    Case "H"
                        With _drHis
                            TextBox1.Text = .Item("COD_HISTORICO_OCORRENCIA").ToString
                            ' The code box is disabled when editing, so the key sent as a command
                            ' parameter stays the stored one.
                            TextBox1.Enabled = False
                            TextBox2.Text = .Item("DSC_HISTORICO_OCORRENCIA").ToString
                            TextBox3.Text = .Item("DSC_COMPLEMENTO").ToString
                            TextBox5.Text = .Item("FLAG_OPERACAO").ToString
                        End With
                    Case "O"
                        With _drHis
                            TextBox1.Text = .Item("COD_OCORRENCIA_ESTOQUE").ToString
                            TextBox1.Enabled = False
                            TextBox2.Text = .Item("DSC_OCORRENCIA_ESTOQUE").ToString
                            TextBox3.Text = .Item("TIP_OCORRENCIA_ESTOQUE").ToString
                            TextBox4.Text = .Item("FLAG_PSICO").ToString
                            TextBox5.Text = .Item("FLAG_OPERACAO").ToString
                        End With
                End Select
            End If
            ' The snapshot is taken after filling, so an edit saved without changes compares equal
            ' in F12; for a new record it is the concatenation of empty boxes.
            LerTela(_sTabela)
            TextBox1.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Inicializa Tela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub LerTela(ByRef sLer As String)
        Try
            ' Trimmed texts are joined without separators, so moving characters between boxes,
            ' e.g. "AB"+"C" versus "A"+"BC", yields the same string. On an exception the target
            ' string is left as it was.
            sLer = Trim(TextBox1.Text) & Trim(TextBox2.Text) & Trim(TextBox3.Text) & Trim(TextBox4.Text) & Trim(TextBox5.Text)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "TextBox"
    Private Sub FormInsert_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyValue
                Case Keys.F9
                    ' The F9 and F12 keys call the same handlers as the buttons, so their Enabled
                    ' guards apply equally.
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInsert_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub FormInsert_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Typed letters are uppercased, which the validators rely on since they compare
            ' trimmed text to uppercase letters without converting case.
            If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInsert_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown, TextBox2.KeyDown, TextBox3.KeyDown, TextBox4.KeyDown, TextBox5.KeyDown
        Try
            If e.KeyValue = Keys.Return Then
                ' sender is late bound here. Enter moves to the next enabled box in the order 1 to
                ' 5, TextBox3 skipping a disabled TextBox4, and TextBox5 wraps to TextBox1 only
                ' when that box is enabled, that is when adding.
                Select Case sender.name.ToString.ToUpper
                    Case "TEXTBOX1"
                        If TextBox2.Enabled Then
                            TextBox2.Select()
                        End If
                    Case "TEXTBOX2"
                        If TextBox3.Enabled Then
                            TextBox3.Select()
                        End If
                    Case "TEXTBOX3"
                        If TextBox4.Enabled Then
                            TextBox4.Select()
                        ElseIf TextBox5.Enabled Then
                            TextBox5.Select()
                        End If
                    Case "TEXTBOX4"
                        If TextBox5.Enabled Then
                            TextBox5.Select()
                        End If
                    Case "TEXTBOX5"
                        If TextBox1.Enabled Then
                            TextBox1.Select()
                        End If
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub TextBox3_Validated(sender As Object, e As EventArgs) Handles TextBox3.Validated
        Try
            ' In O mode the type must be A, E, P or S, as listed in Label11; an empty value is
            ' rejected too. Validated cannot cancel, so the bad value stays and focus is queued
            ' back with BeginInvoke to run after the current focus change finishes.
            If _sTipo.ToUpper = "O" Then
                If Not Trim(TextBox3.Text) = "A" Then
                    If Not Trim(TextBox3.Text) = "E" Then
                        If Not Trim(TextBox3.Text) = "P" Then
                            If Not Trim(TextBox3.Text) = "S" Then
                                MessageBox.Show(Me, "Informação Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                BeginInvoke(New MethodInvoker(AddressOf TextBox3.Select))
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TextBox3_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub TextBox4_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TextBox4.Validating
        Try
            ' Anything other than S, N or empty becomes N; for example "X" is replaced by N while
            ' a blank is kept.
            If Not Trim(TextBox4.Text) = "S" Then
                If Not Trim(TextBox4.Text) = "N" Then
                    If Not Trim(TextBox4.Text) = String.Empty Then
                        TextBox4.Text = "N"
                    End If
                End If
            End If

            ' Setting S needs the Insert_Psicotropico permission for the current user and _sLoja;
            ' without it the value falls back to N.
            If TextBox4.Text = "S" Then
                If Permissao.Autoriza_Modulo_Funcao(TabelaEnumeradores.FuncaoOcorrencia.Insert_Psicotropico, ProPublicas.sUser, _sLoja, GenericCommand.GenericConnection, False, "", False) = False Then
                    MessageBox.Show(Me, "Cadastro de Ocorrência de Psicotrópico é Exclusividade do Farmacêutico !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    TextBox4.Text = "N"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TextBox4_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TextBox5_Validated(sender As Object, e As EventArgs) Handles TextBox5.Validated
        Try
            ' In H mode the operation flag must be C, D, I, N or empty; as with TextBox3, a bad
            ' value is kept and focus is sent back to the box after the message.
            If _sTipo.ToUpper = "H" Then
                If Not Trim(TextBox5.Text) = "C" Then
                    If Not Trim(TextBox5.Text) = "D" Then
                        If Not Trim(TextBox5.Text) = "I" Then
                            If Not Trim(TextBox5.Text) = "N" Then
                                If Not Trim(TextBox5.Text) = String.Empty Then
                                    MessageBox.Show(Me, "Informação Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    BeginInvoke(New MethodInvoker(AddressOf TextBox5.Select))
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TextBox5_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
