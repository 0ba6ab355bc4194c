' Windows form for maintaining product-detail records: a code, a description, one observation and
' an active/inactive status. On load it binds the shared command to
' GenericCommand.GenericConnection and shows the first record from DetalheProduto(True); once
' shown, it opens a search dialog whose chosen row replaces that record. drPesquisa is the
' baseline row: PreencheTela copies it into the controls, Verifica compares the controls against
' it, and Desfazer restores from it. All SQL runs through the single oComando, so each routine
' must set its parameters before setting CommandText and executing. Whether the code box is
' enabled decides between insert and update on confirm.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Almevik.StringConexao
Imports Auxiliares
Imports Auxiliares.Data
Imports Auxiliares.Publicas
Imports Conexao

Public Class DetalheProdutoForm

    ''' <summary>
    ''' Row last loaded from search, first-record read or reload after saving; stays Nothing until a
    ''' record is loaded, and Verifica then reports no pending edits.
    ''' </summary>
    Dim drPesquisa As DataRow

    ''' <summary>
    ''' Replaced by a new DataTable before every read, so rows from earlier queries never mix with
    ''' the current result.
    ''' </summary>
    Dim dtPesquisa As New DataTable


    Dim oBrownser As New FormBrowser
    Dim oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Single command shared by every statement; most routines clear its Parameters first, so
    ''' leftover values from an earlier call only reach queries that skip that step.
    ''' </summary>
    Dim oComando As New Conexao.GenericCommand
    Dim oPesquisa As New PesquisaForm
    Dim sTipo As String = String.Empty
    Dim LastSQLException As Exception
    Dim oData As New Auxiliares.Data

#Region "Rotinas"

    ''' <summary>
    ''' Discards unsaved edits by refilling the screen from drPesquisa; any exception here is
    ''' ignored.
    ''' </summary>
    Private Sub CancelarButton_Click(sender As Object, e As EventArgs) Handles CancelarButton.Click
        Try

            Desfazer()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ConfirmarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmarButton.Click

        Try


            If MsgBox(" Confirma Alterações ?",
                      MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation Or vbYesNo Or vbCritical, "Atenção") = vbYes Then

                ' A disabled code box means an existing record is on screen, so confirming updates
                ' it; an enabled box means a new entry to insert.
                If CodigoTextBox.Enabled = False Then
                    If Atualiza() = True Then
                        MsgBox(" Detalhe de Produto Atualizado com Sucesso !", MsgBoxStyle.Information, "Informação")
                    End If
                Else


                    ' Only a completely empty code is rejected here; InformaParametros trims the
                    ' value before it is sent.
                    If CodigoTextBox.Text = String.Empty Then
                        MsgBox(" Informe o Código !", MsgBoxStyle.Information, "Alerta")
                        CodigoTextBox.Focus()
                        Exit Sub
                    End If

                    If Cadastra() = True Then
                        MsgBox(" Detalhe de Produto Cadastrado com Sucesso !", MsgBoxStyle.Information, "Alerta")

                        ' With the code now filled in, HabilitaCampo locks the code box, so the
                        ' next confirm on this record goes down the update path.
                        HabilitaCampo()

                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ConfirmarButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reactivates the record. The button is disabled while the call runs and re-enabled if the
    ''' user declines or Status returns False.
    ''' </summary>
    Private Sub DesfazerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DesfazerButton.Click
        Try


            If MsgBox("Confirma Ativação?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation Or vbYesNo Or vbCritical, "Atenção") = vbYes Then
                DesfazerButton.Enabled = False
                If Status("ATIVO") = True Then
                    DesfazerButton.Enabled = False
                    ExcluirButton.Enabled = True
                    ' The label must read ATIVO before Atualiza, because InformaParametros derives
                    ' @STATUSDETALHE from this label; otherwise the full update would write the
                    ' old status back.
                    StatusLabel.Text = "ATIVO"
                    Atualiza()
                Else
                    DesfazerButton.Enabled = True
                End If
            Else
                DesfazerButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DesfazerButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the reactivation handler: Status("INATIVO") sends E, then the label change keeps
    ''' Atualiza consistent with it.
    ''' </summary>
    Private Sub ExcluirButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcluirButton.Click


        Try


            If MsgBox("Confirma Inativação?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation Or vbYesNo Or vbCritical, "Atenção") = vbYes Then
                ExcluirButton.Enabled = False
                If Status("INATIVO") = True Then
                    ExcluirButton.Enabled = False
                    DesfazerButton.Enabled = True
                    StatusLabel.Text = "INATIVO"

                    Atualiza()
                End If
            Else
                ExcluirButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ExcluirButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new entry: LimpaTela re-enables and empties the code box, and HabilitaCampo, seeing
    ''' an empty code, disables the record-only buttons.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F4Button.Click
        Try

            LimpaTela()
            HabilitaCampo()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ProcurarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcurarButton.Click


        Try
            ' Also reached through F3, so the Enabled check stops a second search from starting
            ' while the first dialog is still open.
            If ProcurarButton.Enabled = False Then Exit Sub


            ProcurarButton.Enabled = False
            Pesquisa()
            ProcurarButton.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProcurarButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SairButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SairButton.Click

        Try


            ' Verifica returns True when nothing was loaded or no field differs, so the form
            ' closes without asking.
            If Verifica() = True Then
                Sair()
            Else


                If MsgBox("Confirma Abandono de  Alterações ?",
                      MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation Or vbYesNo Or vbCritical, "Atenção") = vbYes Then
                    Sair()
                End If
            End If
        Catch ex As Exception


            MessageBox.Show(ex.Message, "Erro  SairButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a text listing of product details filtered by status and hands the file to
    ''' SReport.EnvImp.
    ''' </summary>
    Private Sub ImprimirButton_Click(sender As Object, e As EventArgs) Handles ImprimirButton.Click


        Dim sTexto As String = String.Empty
        Dim objStreamWriter As IO.StreamWriter
        Dim objStream As IO.FileStream

        Dim SMensagens As New SMessages
        Dim MsgRetorno As DialogResult = Nothing

        Try


            ' The three buttons are captioned Ativo, Inativo and Cancelar and return OK, No and
            ' Cancel. OK filters on status A, No on E, and anything else leaves without printing.
            MsgRetorno = SMensagens.SvMsgBox("Atenção", "Confirma Impressão ?", MessageBoxIcon.Exclamation, "OK;No;Cancel", _
                                                          "Ativo;Inativo;Cancelar;", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)

            If MsgRetorno = DialogResult.OK Then

                With oComando.Parameters

                    .Clear()

                    .AddWithValue("@CODDETALHE", CodigoTextBox.Text.Trim)
                    .AddWithValue("@STATUSDETALHE", "A")

                End With

            ElseIf MsgRetorno = DialogResult.No Then

                With oComando.Parameters

                    .Clear()

                    .AddWithValue("@CODDETALHE", CodigoTextBox.Text.Trim)
                    .AddWithValue("@STATUSDETALHE", "E")

                End With

            Else
                Exit Sub
            End If

            dtPesquisa = New DataTable

            ' DetalheProduto(False) is the listing query, using the @CODDETALHE and @STATUSDETALHE
            ' just set.
            oComando.CommandText = DetalheProduto(False)

            oAdo.GenericReadSql(dtPesquisa, oComando, "Imprime", LastSQLException, True)

            Dim iCont As Integer
            For iCont = 0 To dtPesquisa.Rows.Count - 1
                ' Each row adds COD_DETALHE passed to objSTR.PadR with width 20, then DSC_DETALHE
                ' with width 50, then CR/LF.
                sTexto = sTexto & objSTR.PadR(dtPesquisa.Rows(iCont).Item("COD_DETALHE"), 20, " ") & objSTR.PadR(dtPesquisa.Rows(iCont).Item("DSC_DETALHE"), 50, " ") & vbCrLf

            Next

            ' FileMode.Create overwrites any earlier DETALHEPRODUTO.txt in the current directory.
            objStream = New IO.FileStream(CurDir() & "\DETALHEPRODUTO.txt", IO.FileMode.Create)
            objStreamWriter = New IO.StreamWriter(objStream)


            ' WriteLine adds one more line break after the last row's own vbCrLf.
            objStreamWriter.WriteLine(sTexto)


            If Not (objStreamWriter Is Nothing) Then
                ' Closing the writer flushes it and closes the underlying stream, so the file is
                ' complete before EnvImp reads it.
                objStreamWriter.Close()
            End If

            SReport.EnvImp("Relatório Gerado com Sucesso !", "tktdbcli", CurDir() & "\DETALHEPRODUTO.txt", Me, "")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ImprimirButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "Funções"

    ''' <summary>
    ''' Returns True only when the update statement reports success; PegaDados then re-reads the row
    ''' so drPesquisa matches what was saved.
    ''' </summary>
    Private Function Atualiza() As Boolean

        Try
            Atualiza = False

            InformaParametros()

            oComando.CommandText = DetalheProdutoUpdate()

            If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then
                Atualiza = True
                PegaDados()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Atualiza", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Inserts the on-screen entry and, on success, reloads it into drPesquisa so Verifica sees no
    ''' pending changes.
    ''' </summary>
    Private Function Cadastra() As Boolean

        Try

            Cadastra = False


            InformaParametros()

            oComando.CommandText = DetalheProdutoInsert()

            Cadastra = oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)

            If Cadastra = True Then PegaDados()

        Catch ex As SqlException


            ' SQL Server error 2627 is reported as an already-registered product, and focus
            ' returns to the code box so the user can change it.
            If ex.Number = 2627 Then
                MessageBox.Show("Produto Já Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                CodigoTextBox.Select()
                Exit Function
            Else
                MessageBox.Show(ex.Message)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Cadastra", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' With no row loaded, PreencheTela clears the screen and then reports its own error.
    ''' </summary>
    Private Function Desfazer() As Boolean
        Try
            PreencheTela()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Changes only the status and last-change date of the code on screen. The caller then runs
    ''' Atualiza, which saves the text fields as well.
    ''' </summary>
    Private Function Status(ByVal sStatus As String) As Boolean

        Try

            Status = False

            With oComando.Parameters

                .Clear()

                .AddWithValue("@CODDETALHE", CodigoTextBox.Text.Trim)
                .AddWithValue("@DTAULTALTERACAO", oData.DToST(drEmpresa("DTA_FATURAMENTO"), False))
                ' Any value other than INATIVO is sent as A.
                If sStatus = "INATIVO" Then .AddWithValue("@STATUSDETALHE", "E") : Else : .AddWithValue("@STATUSDETALHE", "A")

            End With

            oComando.CommandText = UpdateDetalheProdutoSts()

            Status = oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when drPesquisa is Nothing or when code, description and observation all equal
    ''' the row. Status is not compared because status buttons save at once. Text is compared
    ''' untrimmed, so a trailing space counts as an edit.
    ''' </summary>
    Private Function Verifica() As Boolean
        Try
            Verifica = False

            If drPesquisa Is Nothing Then
                Verifica = True
                Exit Function
            End If


            If CodigoTextBox.Text = drPesquisa("COD_DETALHE") AndAlso
                DescricaoTextBox.Text = drPesquisa("DSC_DETALHE") AndAlso
                ObservacaoTextBox1.Text = drPesquisa("DSC_OBS1") Then

                Verifica = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Verifica", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Function-key shortcuts: F3 search, F4 new, F7 print, F9 exit, F12 confirm. F5, F6 and F8 are
    ''' caught and do nothing.
    ''' </summary>
    Private Sub DetalheProdutoForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode

                Case Keys.F3
                    ProcurarButton_Click(sender, New EventArgs())

                Case Keys.F4

                    F4Button_Click(sender, New EventArgs())

                Case Keys.F7
                    ImprimirButton_Click(sender, New EventArgs())

                Case Keys.F9
                    SairButton_Click(sender, New EventArgs())

                Case Keys.F12
                    ConfirmarButton_Click(sender, New EventArgs())

                Case Keys.F5 'reservado

                Case Keys.F8

                Case Keys.F6

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "CadasBancoForm_keyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DetalheProdutoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The connection must be set before Primeiro, the first routine here to execute SQL.
            oComando.Connection = GenericCommand.GenericConnection

            LimpaTela()
            HabilitaCampo()
            Primeiro()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro DetalheProdutoForm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DetalheProdutoForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            ' If the dialog is closed without a choice, the record loaded by Primeiro stays on
            ' screen.
            Pesquisa()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DetalheProdutoForm_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Sub"

    ''' <summary>
    ''' Builds the full parameter set used by insert, update and reload; status comes from the
    ''' label, INATIVO giving E and any other text giving A.
    ''' </summary>
    Private Sub InformaParametros()
        Try
            With oComando.Parameters

                .Clear()

                .AddWithValue("@CODDETALHE", CodigoTextBox.Text.Trim)
                .AddWithValue("@DSCDETALHE", DescricaoTextBox.Text.Trim)
                .AddWithValue("@DSCOBS1", ObservacaoTextBox1.Text.Trim)
                .AddWithValue("@DTAULTALTERACAO", oData.DToST(drEmpresa("DTA_FATURAMENTO"), False))

                If Me.StatusLabel.Text = "INATIVO" Then .AddWithValue("@STATUSDETALHE", "E") : Else : .AddWithValue("@STATUSDETALHE", "A")

            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro InformaParametros", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A non-empty code means a record is being edited: the code box is locked and only the status
    ''' action opposite to the current label is enabled. The empty branch leaves the code box as
    ''' LimpaTela set it.
    ''' </summary>
    Private Sub HabilitaCampo()
        Try

            If Me.CodigoTextBox.Text <> String.Empty Then
                CodigoTextBox.Enabled = False
                DesfazerButton.Enabled = True
                F4Button.Enabled = True
                ImprimirButton.Enabled = True
                Me.CancelarButton.Enabled = True
                If Me.StatusLabel.Text = "ATIVO" Then
                    ExcluirButton.Enabled = True
                    Me.DesfazerButton.Enabled = False
                Else
                    ExcluirButton.Enabled = False
                    DesfazerButton.Enabled = True

                End If


            Else

                DesfazerButton.Enabled = False
                ExcluirButton.Enabled = False
                F4Button.Enabled = False
                ImprimirButton.Enabled = False

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro HabilitaCampo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' A new entry defaults to ATIVO, so an insert sends status A unless it is changed first.
    ''' </summary>
    Private Sub LimpaTela()

        Try
            CodigoTextBox.Enabled = True
            CodigoTextBox.Text = String.Empty
            DescricaoTextBox.Text = String.Empty
            ObservacaoTextBox1.Text = String.Empty
            StatusLabel.Text = "ATIVO"

            CodigoTextBox.Select()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the saved record with SelectPrdDet using the full parameter set. If no row comes
    ''' back, drPesquisa keeps its previous value.
    ''' </summary>
    Private Sub PegaDados()

        Try


            dtPesquisa = New DataTable

            InformaParametros()

            oComando.CommandText = SelectPrdDet()

            oAdo.GenericReadSql(dtPesquisa, oComando, "Detalhe", LastSQLException, True)

            If dtPesquisa.Rows.Count > 0 Then
                drPesquisa = dtPesquisa.Rows(0)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PegaDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Pesquisa()

        Try

            ' A fresh PesquisaForm on each call, so a row chosen in an earlier search is never
            ' reused.
            oPesquisa = New PesquisaForm
            oPesquisa._iTipo = 10
            oPesquisa.ShowDialog()

            ' _drPesquisa is Nothing when the dialog closes without a selection.
            If oPesquisa._drPesquisa IsNot Nothing Then

                drPesquisa = oPesquisa._drPesquisa
                PreencheTela()

            End If

            HabilitaCampo()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Pesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' LimpaTela first re-enables the code box, then HabilitaCampo locks it again because the code
    ''' is now filled. STATUS_DETALHE A shows ATIVO and any other value shows INATIVO; for example,
    ''' E disables the inactivate button and enables reactivation.
    ''' </summary>
    Public Sub PreencheTela()


        Try
            LimpaTela()

            CodigoTextBox.Text = drPesquisa("COD_DETALHE")
            DescricaoTextBox.Text = drPesquisa("DSC_DETALHE")
            ObservacaoTextBox1.Text = drPesquisa("DSC_OBS1")
            If drPesquisa("STATUS_DETALHE") = "A" Then
                Me.StatusLabel.Text = "ATIVO"

            Else
                Me.StatusLabel.Text = "INATIVO"
            End If

            HabilitaCampo()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Primeiro()

        Try
            dtPesquisa = New DataTable

            ' Runs with whatever parameters oComando holds at this point; on load none have been
            ' added yet by this form.
            oComando.CommandText = DetalheProduto(True)

            oAdo.GenericReadSql(dtPesquisa, oComando, "Detalhe", LastSQLException, True)

            If dtPesquisa.Rows.Count > 0 Then
                drPesquisa = dtPesquisa.Rows(0)
                PreencheTela()
            Else
                LimpaTela()
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        ' Reached only after Verifica finds no edits or the user confirms abandoning them.
        Me.Close()
    End Sub


#End Region

End Class
