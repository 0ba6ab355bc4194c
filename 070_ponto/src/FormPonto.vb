' Runs a time-clock punch form: when shown, it records the current time into the next free entry
' or exit slot of the user's punch row for the store's billing date, then closes. Before punching,
' a non-master user must have a store billing date equal to today and a clock no earlier than the
' last sale of that date. Other actions work on existing records: a date-range delete that is
' logged as an occurrence, and a report for a chosen user and period. The F7 and F9 keys reach the
' same handlers as their buttons. All database work goes through one shared command object, whose
' connection is assigned when the form is shown.
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Conexao.Conexao
Imports Conexao.Permissao
Imports Auxiliares
Imports Almevik


Public Class FormPonto

    ''' <summary>
    ''' Shared by every query in the form. FormPonto_Shown assigns its Connection before any button
    ''' can be clicked, and the delete handler relies on that because it only sets CommandText.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _oData As New Data
    ''' <summary>
    ''' Set by the caller before the form opens, since Load and Shown read them; _sUser keys the
    ''' punch row and is written into the delete log.
    ''' </summary>
    Public _sUser As New String(String.Empty)
    Public _sNome As New String(String.Empty)
    ''' <summary>
    ''' Either flag enables the delete button in Load; _bMaster also skips the automatic punch in
    ''' Shown.
    ''' </summary>
    Public _bTotal As Boolean
    Public _bMaster As Boolean

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try
            ' Disabling the button while its action runs blocks a second click or key press from
            ' starting it again; the Catch re-enables it if the action throws.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ErroF9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub ManutencaoButton_Click(sender As Object, e As EventArgs) Handles ManutencaoButton.Click

        Dim oFormManutencao As New FormManutencao
        Try
            If ManutencaoButton.Enabled Then
                ManutencaoButton.Enabled = False
                oFormManutencao.ShowDialog(Me)
                ManutencaoButton.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ManutencaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ManutencaoButton.Enabled = True
        End Try
    End Sub

    Private Sub LixeiraButton_Click(sender As Object, e As EventArgs) Handles LixeiraButton.Click

        Dim oDatas As New FormDat002
        Try
            If LixeiraButton.Enabled Then
                LixeiraButton.Enabled = False
                oDatas.faturamentoLabel.Text = "Data de Movimentação"
                oDatas.ShowDialog(Me)
                ' The delete goes ahead only when the date dialog closes with _bF9 still False.
                If Not oDatas._bF9 Then
                    ' Two separate warnings, OK/Cancel and then Yes/No, must both be accepted
                    ' before anything is deleted.
                    If MessageBox.Show("Esta Função Eliminara Todos os Registros de " & _oData.SToC(oDatas.sDtInicio) & " Até " & _oData.SToC(oDatas.sDtFinal) & "! Continue?", "Atenção", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
                        If MessageBox.Show("Confirma Eliminação dos Registros de " & _oData.SToC(oDatas.sDtInicio) & " Até " & _oData.SToC(oDatas.sDtFinal) & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                            ' The time suffixes widen the range so it covers the whole of the
                            ' first and last days, from midnight through the final second.
                            _oComando.CommandText = ClassComando.Delete((oDatas.sDtInicio & " 00:00:00"), (oDatas.sDtFinal & " 23:59:59"), sCodLoja)
                            ' The occurrence is logged only when the delete reports success; it is
                            ' stamped with the store billing date rather than today.
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                Registra_Ocor("Usuário " & _sUser & " Deletou Registro de Ponto do Periodo " & _oData.SToC(oDatas.sDtInicio) & " Ate " & _oData.SToC(oDatas.sDtFinal) & ".", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "5", sCodLoja, _sUser, Nothing)
                            End If
                        End If
                    End If
                End If

                LixeiraButton.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LixeiraButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LixeiraButton.Enabled = True
        End Try
    End Sub

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click

        ' Three dialogs run in a chain: pick a user, then a period, then show the report;
        ' cancelling either of the first two skips the rest.
        Dim oDatas As New FormDat002
        Dim oFormRelatorio As New Formrelatorio
        Dim oFormPesquisa As New FormPesquisa
        Try
            If F7Button.Enabled Then
                F7Button.Enabled = False
                oFormPesquisa.Text = "Pesquisa Usuario"
                oFormPesquisa.ShowDialog(Me)
                If Not oFormPesquisa._bF9 Then
                    oDatas.faturamentoLabel.Text = "Data de Faturamento"
                    oDatas.ShowDialog(Me)
                    If Not oDatas._bF9 Then
                        oFormRelatorio._sUser = oFormPesquisa._sUser
                        oFormRelatorio._sDtDe = oDatas.sDtInicio
                        oFormRelatorio._sDtAte = oDatas.sDtFinal
                        oFormRelatorio.ShowDialog(Me)

                    End If
                End If

                F7Button.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        End Try
    End Sub

    Private Sub FormPonto_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The delete action is available only to users flagged total or master.
            LixeiraButton.Enabled = _bTotal OrElse _bMaster
            HoraLabel.Text = _oData.DToHS(Date.Now)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPonto_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPonto_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim oTable As New DataTable
        Dim sHoraEntrada_1 As New String(String.Empty)
        Dim sHoraEntrada_2 As New String(String.Empty)
        Dim sHoraEntrada_3 As New String(String.Empty)
        Dim sHoraEntrada_4 As New String(String.Empty)

        Dim sHoraSaida_1 As New String(String.Empty)
        Dim sHoraSaida_2 As New String(String.Empty)
        Dim sHoraSaida_3 As New String(String.Empty)
        Dim sHoraSaida_4 As New String(String.Empty)
        Dim sAcao As New String(String.Empty)
        Dim sData As New String(String.Empty)

        Try
            Dim bInserir As Boolean = False
            Dim bFechado As Boolean = False

            ' The connection is assigned before the master check, so master users also get a
            ' working command for the other buttons.
            _oComando.Connection = GenericCommand.GenericConnection
            ' Master users never punch; they fall straight through to the idle state at the end.
            If Not _bMaster Then
                ' Punches are refused when the store billing date is not today, because the row is
                ' keyed by the billing date.
                If _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")) <> _oData.DToS(Date.Now) Then

                    MessageBox.Show("Verifique a Data de Faturamento da Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Sair()
                Else
                    ' Stops when the clock is earlier than the last recorded sale; verificahora
                    ' shows its own warning.
                    If Not verificahora() Then
                        Sair()
                        Exit Sub
                    End If
                    _oComando.CommandText = ClassComando.SelectPonto(sCodLoja,
                                                        _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                                        _sUser)

                    ' With no punch row for this user and date, a new row is inserted holding only
                    ' the first entry time.
                    If _oAdo.GenericReadSql(oTable, _oComando, "Ponto", Nothing, True) AndAlso oTable.Rows.Count > 0 Then
                        ' Slots are filled in a fixed order: entry 1, exit 1, entry 2 and so on
                        ' through exit 4. The first null slot gets the current time, and the
                        ' action alternates between Entrada and Saída. For example, with entry 1
                        ' and exit 1 filled and entry 2 null, only sHoraEntrada_2 is set and the
                        ' action is Entrada.
                        If oTable.Rows(0).Item("HRA_ENTRADA_1") Is DBNull.Value Then
                            sHoraEntrada_1 = _oData.DToHS(Date.Now)
                            sData = sHoraEntrada_1
                            sAcao = "Entrada"

                        Else
                            If oTable.Rows(0).Item("HRA_SAIDA_1") Is DBNull.Value Then
                                sHoraSaida_1 = _oData.DToHS(Date.Now)
                                sData = sHoraSaida_1
                                sAcao = "Saída"


                            Else
                                If oTable.Rows(0).Item("HRA_ENTRADA_2") Is DBNull.Value Then
                                    sHoraEntrada_2 = _oData.DToHS(Date.Now)
                                    sData = sHoraEntrada_2
                                    sAcao = "Entrada"


                                Else
                                    If oTable.Rows(0).Item("HRA_SAIDA_2") Is DBNull.Value Then
                                        sHoraSaida_2 = _oData.DToHS(Date.Now)
                                        sData = sHoraSaida_2
                                        sAcao = "Saída"


                                    Else
                                        If oTable.Rows(0).Item("HRA_ENTRADA_3") Is DBNull.Value Then
                                            sHoraEntrada_3 = _oData.DToHS(Date.Now)
                                            sData = sHoraEntrada_3
                                            sAcao = "Entrada"


                                        Else
                                            If oTable.Rows(0).Item("HRA_SAIDA_3") Is DBNull.Value Then
                                                sHoraSaida_3 = _oData.DToHS(Date.Now)
                                                sData = sHoraSaida_3
                                                sAcao = "Saída"


                                            Else
                                                If oTable.Rows(0).Item("HRA_ENTRADA_4") Is DBNull.Value Then
                                                    sHoraEntrada_4 = _oData.DToHS(Date.Now)
                                                    sData = sHoraEntrada_4
                                                    sAcao = "Entrada"


                                                Else
                                                    If oTable.Rows(0).Item("HRA_SAIDA_4") Is DBNull.Value Then
                                                        sHoraSaida_4 = _oData.DToHS(Date.Now)
                                                        sData = sHoraSaida_4
                                                        sAcao = "Saída"

                                                    Else
                                                        ' All eight slots are already filled, so nothing can
                                                        ' be recorded for this day.
                                                        bFechado = True

                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        bInserir = True
                        sHoraEntrada_1 = _oData.DToHS(Date.Now)
                        sData = sHoraEntrada_1
                        sAcao = "Entrada"

                    End If

                    ' The label is written and refreshed at once, so the confirmation box shows
                    ' the exact time that will be stored.
                    HoraLabel.Text = sData
                    HoraLabel.Refresh()


                    If Not bFechado Then
                        ' The dialog caption shows the billing date, so the user can see which day
                        ' the punch is filed under.
                        If MessageBox.Show(Me, "Confirma Registro de " & sAcao & "  " & sData & " Para o Usuário " & _sUser & "-" & _sNome & "?",
                        "Data Faturamento " & _oData.DToC(drEmpresa.Item("DTA_FATURAMENTO")), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                            If bInserir Then
                                _oComando.CommandText = ClassComando.Inserir(sCodLoja,
                                                                _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                                                _sUser,
                                                                sHoraEntrada_1)
                            Else
                                ' All eight hour strings are passed, but only the one chosen above
                                ' is non-empty.
                                _oComando.CommandText = ClassComando.Update(sCodLoja,
                                                               _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                                               _sUser,
                                                               sHoraEntrada_1,
                                                               sHoraSaida_1,
                                                               sHoraEntrada_2,
                                                               sHoraSaida_2,
                                                               sHoraEntrada_3,
                                                               sHoraSaida_3,
                                                               sHoraEntrada_4,
                                                               sHoraSaida_4,
                                                                String.Empty)
                            End If

                            ' On success the form closes. On failure it stays open with a warning,
                            ' so the user can retry or leave.
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                Sair()
                            Else
                                MessageBox.Show(Me, "Não Foi Possível Adicionar Registro de " & sAcao & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        Else
                            ' After the punch is declined, only users authorized for function 311
                            ' stay on the form to use maintenance; everyone else is sent out.
                            If Autoriza_Modulo_Funcao(311, _sUser, sCodLoja, _oComando.Connection, False, "", False) Then
                                HoraLabel.Text = String.Empty
                                HoraLabel.Refresh()
                                ManutencaoButton.Select()
                            Else
                                Sair()

                            End If

                        End If
                    Else
                        MessageBox.Show(Me, "Dia Encerrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' The same authorization check as a declined punch decides whether a user
                        ' whose day is already closed may stay for maintenance.
                        If Autoriza_Modulo_Funcao(311, _sUser, sCodLoja, _oComando.Connection, False, "", False) Then
                            HoraLabel.Text = String.Empty
                            HoraLabel.Refresh()
                            ManutencaoButton.Select()
                        Else
                            Sair()

                        End If

                    End If
                End If
            End If
            ' This is the idle state reached by masters and by authorized users: the label is
            ' cleared and focus moves to the maintenance button. Timer1 writes the clock into the
            ' label again on its next tick.
            HoraLabel.Text = String.Empty
            HoraLabel.Refresh()
            ManutencaoButton.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ErroFormPonto_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Any failure in Close is rethrown with a prefix, so the calling handler's Catch shows it in
    ''' its message box.
    ''' </summary>
    Public Sub Sair()

        Try

            Close()

        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbCrLf & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the label showing the current time between punches.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try

            HoraLabel.Text = _oData.DToHS(Date.Now)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Timer1_Tick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when the last sale of the billing date is later than the current clock.
    ''' No sale row, or an empty sale time, counts as allowed. For example, a last sale at 14:30
    ''' with the clock at 14:10 returns False and the form closes.
    ''' </summary>
    Private Function verificahora() As Boolean
        Dim oTable As New DataTable
        Try
            verificahora = False
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComando.UltVda(_oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")))
            If _oAdo.GenericReadSql(oTable, _oComando, "Vda", Nothing, True) AndAlso oTable.Rows.Count > 0 Then
                ' A DBNull value converts to an empty string through ToString, so a null sale time
                ' also takes the allowed branch.
                If Not oTable.Rows(0).Item("DTA_HRA_VENDA").ToString() = String.Empty Then
                    If Date.Now < oTable.Rows(0).Item("DTA_HRA_VENDA") Then
                        MessageBox.Show(Me, "Hora do Ponto Menor que a Ultima Venda!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        verificahora = True
                    End If
                Else
                    verificahora = True
                End If
            Else
                verificahora = True
            End If

        Catch ex As Exception
            Throw New Exception("VerificaHora" & vbCrLf & ex.Message)

        End Try
    End Function

    Private Sub FormPonto_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try
            ' 118 and 120 are the key codes of F7 and F9, mapped to the report handler and the
            ' close handler.
            Select Case e.KeyValue
                Case 118
                    F7Button_Click(sender, New EventArgs)
                Case 120
                    F9Button_Click(sender, New EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPonto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
