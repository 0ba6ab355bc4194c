' Edits one free-text observation for each observation type of a single client, whose code and
' name come from the shared fields. Choosing a type in the combo resolves its code, queries the
' stored row through conferencia in INICIO mode and shows its text, with tabela kept as the
' baseline of what was loaded. Saving goes through conferencia in F12 mode, which updates an
' existing row or inserts one and then queries again to confirm it. Changing type, pressing F9 or
' closing compares the screen text with the baseline and offers to save first.
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven

Public Class Formcliobs
    Private GenericSql As New Conexao.GenericCommand
    Private ObjAdoGeneric As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Rows from the most recent conferencia query; TipoComboBox_SelectedIndexChanged reads
    ''' observa(0) right after an INICIO call returns True, so no other query may run between the
    ''' two.
    ''' </summary>
    Private observa() As DataRow = Nothing
    Private objtable As New DataTable
    ''' <summary>
    ''' tela holds the screen text at check time and tabela the text as last loaded or saved; any
    ''' difference between them counts as unsaved edits.
    ''' </summary>
    Private tela As String
    Private tabela As String
    Private ObsCod As String = New String("")
    Public Shared codigo As String
    Public Shared cliente As String
    Private oFuncao As New TorneRia.SFuncoes
    ''' <summary>
    ''' Separate FormCli001 instance, kept only to reuse its Maiusculo key handling.
    ''' </summary>
    Private Cli001 As New FormCli001

    Private Sub Formcliobs_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Carrega Ado
        ObjAdoGeneric = New Conexao.ADOSeven.GenericSql

        ' Baseline and text box start empty before the combo is filled, so the automatic first
        ' selection finds no difference and asks nothing.
        tabela = String.Empty
        tela = String.Empty

        observacaoTextBox.Text = String.Empty
        Me.Text = "Observação Cliente: " & codigo & " - " & cliente

        'upTo: Carrega Cmb Observação
        TorneRia.Diversos.FillCombo(TipoComboBox, "OBSERVACAO")

        'Se tem conteudo no cmb então ja foca primeiro item cmb
        If TipoComboBox.Items.Count() > 0 Then
            ' Picking the first type lets TipoComboBox_SelectedIndexChanged load that type's
            ' stored text; with an empty combo ObsCod stays empty.
            TipoComboBox.Text = TipoComboBox.Items(0)
        End If

    End Sub

    Private Sub Formcliobs_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        '----------------------------------------------------------------------------------
        '   Passa Letras maiuscula 
        '----------------------------------------------------------------------------------
        Cli001.Maiusculo(e)
    End Sub

    Private Sub Formcliobs_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim eventArgs = New EventArgs
        ' The F9 and F12 keys run the same handlers as the buttons; F9 is the
        ' confirm-save-and-close path.
        Select Case e.KeyValue
            '-------------------------------------------------------------------------------
            '   Função F9 limpa os cmb de consulta cliente
            '-------------------------------------------------------------------------------
            Case Keys.F9
                F9Button_Click(F9Button, eventArgs)
            Case Keys.F12
                F12Button_Click(F12Button, eventArgs)
        End Select
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try

            'verifica se tem conteudo
            If TipoComboBox.Text = "" OrElse TipoComboBox.Text = String.Empty Then
                MessageBox.Show("É Necessário Selecionar Tipo de Observação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                TipoComboBox.Focus()
                Exit Sub
            End If

            conferencia("F12")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            'grava conteudo box de observaçaõ
            If Trim(observacaoTextBox.Text) = "" Then
                tela = Trim(observacaoTextBox.Text)
            Else
                tela = observacaoTextBox.Text
            End If


            'verifica se algo foi alterado
            If tabela <> tela Then
                If MessageBox.Show("Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' A successful save moves the baseline to the saved text, which stops
                    ' FormClosing, fired by Me.Close below, from asking to confirm the same
                    ' changes a second time.
                    Call conferencia("F12")
                End If
            End If
            ' Closes whether or not the user confirmed or the save succeeded; FormClosing then
            ' repeats the comparison using the untrimmed text.
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the non-query reports success, and shows a message otherwise;
    ''' exceptions are rethrown with the step name as a prefix, so the handler's message box shows
    ''' where the failure happened.
    ''' </summary>
    Private Function atualiza() As Boolean
        Try
            'Variaveis
            atualiza = False

            GenericSql.Connection = Conexao.GenericCommand.GenericConnection
            GenericSql.CommandText = TorneRia.ComandoTxt.Atualiza_Obs

            'limpa campos parametros
            With GenericSql.Parameters
                .Clear()
                .AddWithValue("@CODCLIENTE", codigo)
                .AddWithValue("@CODTIPOOBS", ObsCod)
                ' Stores the trimmed text, or NULL when blank. The baseline is then set to the
                ' untrimmed box text, so "abc  " is saved as "abc" but is not flagged as changed
                ' afterwards.
                .AddWithValue("@TEXTO", IIf(observacaoTextBox.Text.Trim = String.Empty, DBNull.Value, observacaoTextBox.Text.Trim))
            End With

            atualiza = ObjAdoGeneric.GenericExecSqlNonQuery(GenericSql, False, False, True, True)
            If atualiza = False Then
                MessageBox.Show("Não Foi Possivel Atualizar Observação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            Throw New Exception("Atualiza " & vbCrLf & ex.Message)
        End Try
    End Function

    Private Function conferencia(modo As String) As Boolean
        'Variaveis
        Dim comandostring As New String(Chr(0) & "") 'variavel
        Dim bRetorno As Boolean

        objtable = Nothing

        Try
            ' Queries the row for the current client and ObsCod; the result serves both modes
            ' below.
            comandostring = TorneRia.ComandoTxt.Cliente_Obs("C")

            'limpa campos parametros
            With GenericSql.Parameters
                .Clear()
                .AddWithValue("@CODCLIENTE", codigo)
                .AddWithValue("@CODTIPOOBS", ObsCod)

            End With

            GenericSql.Connection = Conexao.GenericCommand.GenericConnection
            GenericSql.CommandText = comandostring
            ObjAdoGeneric.GenericReadSql(objtable, GenericSql, "Cliente", Nothing, True)

            'verifica o que vai executar
            observa = objtable.Select()
            ' In "F12" mode the result tells whether the save succeeded; in "INICIO" it tells
            ' whether a row exists.
            Select Case modo
                Case "F12"
                    If observa.Length = 0 Then
                        ' inserir returns nothing, so success is judged by querying again in
                        ' INICIO mode: True only if the row now exists. This inner call also
                        ' refreshes observa.
                        inserir()
                        bRetorno = conferencia("INICIO")
                    Else
                        bRetorno = atualiza()
                    End If

                    If bRetorno Then
                        tabela = observacaoTextBox.Text
                    End If
                    conferencia = bRetorno

                Case "INICIO"
                    If observa.Length <> 0 Then
                        conferencia = True
                    Else
                        conferencia = False
                    End If

            End Select

        Catch ex As Exception
            Throw New Exception("Conferencia " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Last chance to save; a save failure or exception is reported but does not cancel the close.
    ''' </summary>
    Private Sub formcliobs_closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            'Grava conteudo da tela para varial tela
            tela = observacaoTextBox.Text

            If tela <> tabela Then
                If MessageBox.Show("Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Call conferencia("F12")
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro formcliobs_closing", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub Formcliobs_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Defers the bring-to-front call until after the form is first displayed.
        Timer1.Enabled = True

    End Sub
    ''' <summary>
    ''' Inserts a row for the current client and ObsCod with the same trimmed-or-NULL text rule as
    ''' atualiza; a reported failure only shows a message, and conferencia confirms the result by
    ''' querying again.
    ''' </summary>
    Private Sub inserir()
        'Variaveis de trabalho
        Dim comandstring As String = Nothing

        Try
            'carrega comando 
            comandstring = TorneRia.ComandoTxt.Inserir_Obs

            'limpa campos parametros
            GenericSql.Parameters.Clear()
            With GenericSql.Parameters
                .AddWithValue("@CODCLIENTE", codigo)
                .AddWithValue("CODTIPOOBS", ObsCod)
                .AddWithValue("@TEXTO", IIf(observacaoTextBox.Text.Trim = String.Empty, DBNull.Value, observacaoTextBox.Text.Trim))
            End With

            GenericSql.Connection = Conexao.GenericCommand.GenericConnection
            GenericSql.CommandText = comandstring

            If ObjAdoGeneric.GenericExecSqlNonQuery(GenericSql, False, False, True, True) = False Then
                MessageBox.Show("Não Foi Possivel Cadastrar Observação !")
            End If

        Catch ex As Exception
            Throw New Exception("Inserir" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'Ao ser chamada a tela por algum moduloo exceto modulo recepção
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'Timer1 - Windows fica por cima, 
        Try

            'desabilita timer1
            Timer1.Enabled = False

            'Windows fica por cima
            objAUX.WinTop000(Me.Handle)

        Catch ex As Exception
            ' Re-enabling the timer makes the bring-to-front call retry on the next tick instead
            ' of giving up.
            Timer1.Enabled = True
        End Try

    End Sub

    Private Sub TipoComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TipoComboBox.SelectedIndexChanged

        Try

            ' This save must run before ObsCod is replaced below, while ObsCod still names the
            ' previously selected type; otherwise the edited text would be stored under the new
            ' type.
            If observacaoTextBox.Text <> tabela Then
                If MessageBox.Show("Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    conferencia("F12")
                End If
            End If

            'Pesquisar codigo da observação selecionada
            ObsCod = TorneRia.Diversos.GetCodTab(Me.TipoComboBox.Text, "OBSERVACAO", "")

            'Monta Select para mostrar observação do cliente já cadastrada com o tipo selecionado no combo tambem cadastrado
            If conferencia("INICIO") Then
                ' observa was just filled by the INICIO query, so its first row holds this type's
                ' stored text.
                observacaoTextBox.Text = observa(0)("texto").ToString
                tabela = observacaoTextBox.Text

            Else
                observacaoTextBox.Text = String.Empty
                tabela = observacaoTextBox.Text

            End If

            'foca campo.
            observacaoTextBox.Focus()
            observacaoTextBox.SelectionStart = observacaoTextBox.Text.Length
            observacaoTextBox.Select()

            ' Resets the baseline after the focus and caret steps, so the newly loaded text starts
            ' out unchanged.
            tabela = observacaoTextBox.Text

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TipoComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
