' Purges client sales titles from the database, either those before a typed date or by the
' company's configured backup days, for one client or for all. F12 starts Limpeza on a background
' thread. The UI thread then polls it each second, pumping messages and animating the status label
' through Mensagem until the thread ends, and then closes the form. Mensagem and ShowMsg re-invoke
' themselves on the UI thread when called from the worker. Escape or closing the form aborts a
' running purge, and Timer1 keeps the clock label current while idle.
Imports System.Threading
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports TorneRia.publica
Imports System.Data.SqlClient

Public Class FormMbd001
    Public Delegate Sub AtualizaInfo()
    Public Delegate Sub Msg(ByVal sMsg As String, ByVal iCone As MessageBoxIcon)
    Dim oData As New Auxiliares.Data
    ''' <summary>
    ''' Set only by the Escape confirmation; ApagaTitulo checks it before each row.
    ''' </summary>
    Dim bSair As Boolean = False
    Dim ObjAdoGeneric As New Conexao.ADOSeven.GenericSql()
    Dim AuxPul As New TorneRia.publica
    Dim oFuncao As TorneRia.SFuncoes
    Public sUser As String
    Dim oUtil As New Conexao.Util
    ''' <summary>
    ''' Makes the window-raise call in Timer1_Tick happen on the first tick only.
    ''' </summary>
    Dim bFocu As Boolean = False
    ''' <summary>
    ''' This initial thread is never started. F12 replaces it with a fresh thread on each run,
    ''' because a started thread cannot be started again, and FormClosing and Escape act on
    ''' whichever instance is current.
    ''' </summary>
    Dim Limpar As New System.Threading.Thread(AddressOf Limpeza)

    Private Sub DiasRadioButton_Click(sender As System.Object, e As System.EventArgs) Handles DiasRadioButton.Click
        ' With the date cleared, Limpeza takes its backup-days branch.
        DataMaskedTextBox.Text = String.Empty
    End Sub

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        Try
            ' AndAlso binds tighter than OrElse, so this runs when Periodo is checked with a date
            ' whose non-slash text is not blank, or when Dias is checked. An empty mask such as "
            ' /  /    " trims to "" and skips the purge, but the Finally block still closes the
            ' form.
            If PeriodoRadioButton.Checked AndAlso Trim(DataMaskedTextBox.Text.Replace("/", "")) <> "" OrElse DiasRadioButton.Checked Then
                F12Button.Enabled = False
                F9Button.Enabled = False
                ' The timer stays off for the run because Mensagem updates the clock instead.
                Timer1.Enabled = False
                Limpar = New System.Threading.Thread(AddressOf Limpeza)
                Limpar.IsBackground = True
                Limpar.Start()
                ' DoEvents lets the window repaint and lets the worker's Invoke calls, such as
                ' ShowMsg's dialog, run while this loop waits.
                While Limpar.IsAlive
                    Thread.Sleep(1000)
                    Application.DoEvents()
                    Me.Refresh()
                    ' Called on the UI thread here, so Mensagem takes its direct branch.
                    Mensagem()
                End While
                InformativoLabel.Text = "Finalizado a Limpeza..."
                InformativoLabel.Refresh()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F12Button.Enabled = True
            F9Button.Enabled = True
            ' Closing runs after every F12 press, whether the purge succeeded, failed or was
            ' skipped.
            F9Button_Click(sender, New System.EventArgs())
        End Try

    End Sub


    Private Sub PeriodoButton_Click(sender As System.Object, e As System.EventArgs) Handles PeriodoRadioButton.Click
        DataMaskedTextBox.Select()
        ' Puts the caret at the start of the date mask.
        DataMaskedTextBox.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' From an empty label it sets "Efetuando Limpeza...", then "Aguarde", then back again, one
    ''' step per call. The dot-appending branch is reached only by text that contains the phrase
    ''' plus other characters.
    ''' </summary>
    Private Sub Mensagem()
        Dim oDeleg As AtualizaInfo = Nothing
        Try
            If Me.InvokeRequired Then
                oDeleg = New AtualizaInfo(AddressOf Mensagem)
                ' Invoke blocks the caller until the UI thread has run the update.
                Me.Invoke(oDeleg)
            Else
                If InformativoLabel.Text = "Efetuando Limpeza..." Then
                    InformativoLabel.Text = "Aguarde"
                ElseIf InformativoLabel.Text.IndexOf("Efetuando Limpeza") < 0 Then
                    InformativoLabel.Text = "Efetuando Limpeza..."
                Else
                    InformativoLabel.Text &= "."
                End If
                InformativoLabel.Refresh()
                TimeLabel.Text = oData.DToCT(Date.Now)
                TimeLabel.Refresh()
                StatusStrip1.Refresh()
                Me.Refresh()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Mensagem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When called from the worker, Invoke holds the purge thread until the user dismisses the
    ''' dialog.
    ''' </summary>
    Private Sub ShowMsg(ByVal sMsg As String, ByVal iCone As MessageBoxIcon)
        Dim oDeleg As Msg = Nothing
        Try
            If Me.InvokeRequired Then
                oDeleg = New Msg(AddressOf ShowMsg)
                Me.Invoke(oDeleg, sMsg, iCone)
            Else
                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, iCone)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Mensagem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMbd001_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Limpar.IsAlive Then
                ' Abort raises ThreadAbortException inside Limpeza, which catches it. Any error
                ' here is swallowed so closing is never stopped.
                Limpar.Abort()
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub FormMbd001_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try

            InformativoLabel.Text = String.Empty
            bSair = False
            TimeLabel.Text = oData.DToCT(Date.Now)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormMbd001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMbd001_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try
            ' The clock starts only once the form is visible. The first tick also raises the
            ' window.
            Timer1.Enabled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormMbd001_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Deletes one title per row, binding its number, client code and generation date to the SQL
    ''' from Deleta_Titulo. A False result is reported as a title not found. Each row has its own
    ''' Try, so a failing row is reported with its index and the loop goes on. The ObjAdoGeneric
    ''' parameter hides the field of the same name.
    ''' </summary>
    Private Sub ApagaTitulo(ByVal dtTitulo As DataTable, ByVal objcommand As Conexao.GenericCommand, ByVal ObjAdoGeneric As Conexao.ADOSeven.GenericSql)
        Try

            Dim sSQLDeleta As String
            For i As Integer = 0 To dtTitulo.Rows.Count - 1
                Try
                    If bSair Then Me.Close()

                    sSQLDeleta = TorneRia.ComandoTxt.Deleta_Titulo()
                    objcommand.CommandText = sSQLDeleta
                    ' The same command is reused for every row, so the previous row's parameters
                    ' must be removed first.
                    objcommand.Parameters.Clear()
                    With objcommand.Parameters
                        .AddWithValue("@titulo", dtTitulo.Rows(i)("NRO_TITULO"))
                        .AddWithValue("@CODCLI", dtTitulo.Rows(i)("COD_CLIENTE"))
                        .AddWithValue("@dta", dtTitulo.Rows(i)("dta_GERACAO_TITULO"))
                    End With
                    If Not ObjAdoGeneric.GenericExecSqlNonQuery(objcommand, True, False, True, True) Then
                        MessageBox.Show(Me, "Não encontrou o titulo " & dtTitulo.Rows(i)("NRO_TITULO") & " do Cliente " & dtTitulo.Rows(i)("COD_CLIENTE") & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Catch ex As Exception
                    MessageBox.Show(Me, ex.Message, "Erro ApagaTitulo Cotador " & i, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ApagaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on the Limpar thread. It builds the base date, the client filter and a description
    ''' text, calls LimpezaTitulosVendas with option "O"c, and logs an occurrence only when that
    ''' call returns True.
    ''' </summary>
    Private Sub Limpeza()
        Dim dData As New Auxiliares.Data
        Dim dta_Base As String
        Dim cod_cliente As String
        Dim COD_LOJA As String
        Dim OrigensCli As String
        Dim objFuncoes As New TorneRia.SFuncoes
        Try
            OrigensCli = "Limpeza de cliente "
            If PeriodoRadioButton.Checked AndAlso DataMaskedTextBox.Text.Replace("/", "") <> "" Then
                ' In backup-days mode, dta_Base is passed as an empty string instead.
                dta_Base = dData.CToS(DataMaskedTextBox.Text)
                OrigensCli &= "Data Anterior " & DataMaskedTextBox.Text
            Else
                dta_Base = ""
                OrigensCli &= " Dias de Backup " & Auxiliares.Publicas.drEmpresa("NRO_DIAS_BACKUP").ToString()
                ' A setting of 0 warns the user and returns without purging, and the F12 loop then
                ' sees the thread end. Text that is not numeric makes Convert throw, which reaches
                ' the generic Catch.
                If Convert.ToInt32(Auxiliares.Publicas.drEmpresa("NRO_DIAS_BACKUP").ToString()) = 0 Then
                    ShowMsg("Dias de Backup Não Esta Configurado!" &
                            vbCrLf & "Verifique Antes de Continuar Com a Limpeza!", MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
            If ClienteRadioButton.Checked Then
                ' The one selected client code serves as filter, description and COD_LOJA. For all
                ' clients, COD_LOJA is the store code.
                cod_cliente = FormCli001.drpesquisar("cod_cliente")
                OrigensCli &= " Cliente: " & FormCli001.drpesquisar("cod_cliente")
                COD_LOJA = FormCli001.drpesquisar("cod_cliente")
            Else
                cod_cliente = ""
                OrigensCli &= " Cliente: Todos"
                COD_LOJA = Almevik.ProPublicas.sCodLoja
            End If
            If objFuncoes.LimpezaTitulosVendas(cod_cliente, sUser, dta_Base, "O"c) Then
                ' The logged date is the company's billing date (DTA_FATURAMENTO), not the current
                ' date.
                oUtil.Registra_Ocor(OrigensCli, dData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), Almevik.ProPublicas.sCodLoja, "0", COD_LOJA, Almevik.ProPublicas.sUser, Nothing)
            End If
        Catch exT As Threading.ThreadAbortException
            'Ok aboatado
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Limpeza", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            TimeLabel.Text = oData.DToCT(Date.Now)
            TimeLabel.Refresh()
            StatusStrip1.Refresh()
            Me.Refresh()
            ' bFocu is never reset, so WinTop000 runs once per form instance.
            If Not bFocu Then
                bFocu = True
                Auxiliares.Publicas.objAUX.WinTop000(CInt(Me.Handle))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Timer", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    Public Sub FormMbd001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' F9 closes, F12 runs the purge, and Escape asks for confirmation with No as the
            ' default.
            Select Case e.KeyValue
                Case System.Windows.Forms.Keys.F9
                    F9Button_Click(sender, New System.EventArgs())
                Case System.Windows.Forms.Keys.F12
                    F12Button_Click(sender, New System.EventArgs())
                Case System.Windows.Forms.Keys.Escape

                    If MessageBox.Show("Confirma Abandono de Limpeza do Banco de Dados?", "Atenção", MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' A purge under way is stopped, as on closing; aborting raises
                        ' ThreadAbortException inside Limpeza, where it is caught without an error.
                        bSair = True
                        If Limpar.IsAlive Then Limpar.Abort()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMbd001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
