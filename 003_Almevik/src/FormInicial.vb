''' <summary>
''' Lets an operator set the starting invoice (NFE) number for the current store, series and model,
''' checking it against what the database already holds. On load it validates the series and model
''' the caller supplied, binds the shared command to the application connection and prefills the
''' number through VerUltNfe. F12, by button or key, runs the checks. Once the number is accepted,
''' it writes the number with status "Q", logs the event and closes the form. F9 only closes the
''' form. Every query reuses the one _oComando, so Load must finish its setup before F12 can reach
''' the database.
''' </summary>
Public Class FormInicial
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' One command object serves every query and update here. Its connection is assigned only in
    ''' Load, and its parameter list is cleared and refilled before each parameterized call.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' These fields are public so the caller can set series, model and terminal before showing the
    ''' form. Load rejects an empty series or model.
    ''' </summary>
    Public _sNroSerie As New String(String.Empty)
    Public _sNroModelo As New String(String.Empty)
    Public _sTerminal As New String(String.Empty)
    ''' <summary>
    ''' The wait alert: F12 replaces it with a fresh instance before each write, and both Finally
    ''' blocks close it.
    ''' </summary>
    Dim _oMsg As New Auxiliares.FrmShowAlert
    Dim _oData As New Auxiliares.Data
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' Disabling the button while the handler runs blocks a second entry, because the F9
            ' key calls this handler directly.
            If Me.F9Button.Enabled = True Then
                Me.F9Button.Enabled = False
                Me.Sair()
                Me.F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
        End Try
    End Sub
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim dtLista As New DataTable
        Dim _nValor As Integer
        Dim _bPodeIncluir As Boolean = False
        Try
            If Me.F12Button.Enabled = True Then
                Me.F12Button.Enabled = False
                ' Blank input never reaches the database. Non-numeric text makes Convert.ToInt32
                ' throw; the Catch reports it and re-enables the button.
                If Not Me.NotaTextBox.Text.Trim = String.Empty Then
                    _oComando.CommandText = StringConexao.VerificaNfeMax(ProPublicas.sCodLoja, Me._sNroSerie, Me._sNroModelo)
                    ' _nValor becomes the highest number recorded for this store, series and
                    ' model. It stays 0 when no row comes back or the read fails.
                    If _oAdo.GenericReadSql(dtLista, _oComando, "NFE") Then
                        If dtLista.Rows.Count > 0 Then
                            _nValor = dtLista.Rows(0).Item("NRO_NFE")
                        Else
                            _nValor = 0
                        End If
                    End If
                    dtLista = New DataTable
                    ' Converting to Int32 and back normalizes the typed text, so "0150" is looked
                    ' up as "150".
                    _oComando.CommandText = StringConexao.VerificaNfe(ProPublicas.sCodLoja, CStr(Convert.ToInt32(Me.NotaTextBox.Text.Trim)), Me._sNroSerie, Me._sNroModelo)
                    ' The read answers False when it finds no row: a number not on record may go in.
                    If _oAdo.GenericReadSql(dtLista, _oComando, "NFE") OrElse dtLista.Rows.Count = 0 Then
                        If dtLista.Rows.Count > 0 Then
                            ' A row with a number means the note is already registered. On this
                            ' branch _bPodeIncluir stays False unless the user accepts the warning
                            ' below, so marking an unused note as used does not also run the
                            ' initialization.
                            If Not dtLista.Rows(0).Item("NRO_NFE").ToString = String.Empty Then
                                _bPodeIncluir = False
                                ' An empty status means the note is registered but unused.
                                ' Answering Yes sets the status to "Q" through the parameterized
                                ' UpdateNfe and logs the change.
                                If dtLista.Rows(0).Item("STS_NFE").ToString = String.Empty Then
                                    If MessageBox.Show(Me, "Número de Nota Já existente No Banco Sem Utilização. Deseja Alterar Para Usada?", "Atenção",
                                                   Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                                        With Me._oComando.Parameters
                                            .Clear()
                                            .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                            .AddWithValue("@NROSERIE", Me._sNroSerie)
                                            .AddWithValue("@NROMODELO", Me._sNroModelo)
                                            .AddWithValue("@NRONFE", Convert.ToInt32(Me.NotaTextBox.Text.Trim))
                                            .AddWithValue("@STSNFE", "Q")
                                        End With
                                        Me._oComando.CommandText = StringConexao.UpdateNfe()
                                        If _oAdo.GenericExecSqlNonQuery(Me._oComando) Then
                                            Conexao.Util.Registra_Ocor("Alterou status da Nota Numero de NFE " & Me.NotaTextBox.Text.Trim & " Serie: " _
                                                                       & Me._sNroSerie & " Modelo: " & Me._sNroModelo, Me._oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")),
                                                                       ProPublicas.sCodLoja, "T", Me._sTerminal, ProPublicas.sUser)
                                            MessageBox.Show(Me, "Número de Nota Alterada!", "Atenção",
                                                       Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                        End If
                                    End If
                                Else
                                    ' The default button is No, so pressing Enter declines.
                                    _bPodeIncluir = MessageBox.Show(Me, "Nota Já Existente no Banco de Dados. Continua?",
                                                   "Atenção", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button2) =
                                                        Windows.Forms.DialogResult.Yes
                                End If
                            Else
                                ' This branch runs when a row came back with an empty number.
                                ' Example: with 150 as the last recorded number, typing 120 brings
                                ' up a warning that defaults to No, while typing 150 or more is
                                ' accepted without asking.
                                If Convert.ToInt32(Me.NotaTextBox.Text.Trim) < _nValor Then
                                    _bPodeIncluir = MessageBox.Show(Me, "Nota Informada Menor do que a Ultima Registrada no Banco. Continue?",
                                                  "Atenção", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button2) =
                                                       Windows.Forms.DialogResult.Yes
                                Else
                                    _bPodeIncluir = True
                                End If
                            End If
                        Else
                            _bPodeIncluir = True
                        End If
                    End If
                    If _bPodeIncluir Then
                        ' Writes the typed number with status "Q". The wait alert is shown and
                        ' refreshed first so it paints before the blocking call.
                        Me._oComando.CommandText = StringConexao.AtuNfe(CStr(Convert.ToInt32(Me.NotaTextBox.Text.Trim)),
                                                                           ProPublicas.sCodLoja, "Q", Me._sNroSerie, Me._sNroModelo)
                        Me._oMsg = New Auxiliares.FrmShowAlert
                        Me._oMsg.lblMSG.Text = "Aguarde"
                        Me._oMsg.Show(Me)
                        Me._oMsg.Refresh()
                        If _oAdo.GenericExecSqlNonQuery(Me._oComando, False, False) Then
                            Conexao.Util.Registra_Ocor("Inicializou Numero de NFE " & Me.NotaTextBox.Text.Trim & " Serie: " _
                                                       & Me._sNroSerie & " Modelo: " & Me._sNroModelo, Me._oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")),
                                                       ProPublicas.sCodLoja, "T", Me._sTerminal, ProPublicas.sUser)
                            MessageBox.Show(Me, "Número de Nota Inicializada!", "Atenção",
                                       Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                            ' Success closes the form. The re-enable below still runs afterward on
                            ' the closing form.
                            Me.Sair()
                        Else
                            ' A failed write leaves the form open with focus back on the number so
                            ' the operator can retry.
                            MessageBox.Show(Me, "Informe um Número de Nota Valido!", "Atenção",
                                       Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                            Me.NotaTextBox.Select()
                        End If
                    End If
                Else
                    MessageBox.Show(Me, "Informe um Número de Nota Valido!", "Atenção",
                               Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Me.NotaTextBox.Select()
                End If
                Me.F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Me.F12Button.Enabled = True
        Finally
            ' Runs on every path and closes whichever alert instance _oMsg holds at that moment.
            Auxiliares.Auxiliar.FechaShow(Me._oMsg)
        End Try
    End Sub
    Private Sub FormInicial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtLista As New DataTable
        Try

            ' Exit Sub leaves the connection unassigned and the text boxes empty. The Finally
            ' still runs and the form stays open.
            If Me._sNroSerie = String.Empty Then
                MessageBox.Show(Me, "Número de Série do Terminal Inválido!", "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub
            End If

            If Me._sNroModelo = String.Empty Then
                MessageBox.Show(Me, "Número do Modelo do Terminal Inválido!", "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Strips leading zeros from the series, so "001" becomes "1" before it is shown and
            ' used in queries. A non-numeric series throws and is reported by the Catch. The model
            ' is used as given.
            Me._sNroSerie = CStr(Convert.ToInt32(Me._sNroSerie))

            Me._oComando.Connection = Conexao.GenericCommand.GenericConnection
            Me.SerieTextBox.Text = Me._sNroSerie
            Me.ModeloTextBox.Text = Me._sNroModelo
            ' Runs only after the connection is set, since it queries through the same command.
            Me.VerUltNfe()
            Me.NotaTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInicial_Load", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(Me._oMsg)
        End Try
    End Sub
    Private Sub VerUltNfe()
        Dim dtLista As New DataTable
        Try
            Me._oComando.CommandText = StringConexao.VerUltNfe
            With Me._oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                .AddWithValue("@NROSERIE", Me._sNroSerie)
                .AddWithValue("@NROMODELO", Me._sNroModelo)
            End With
            If Me._oAdo.GenericReadSql(dtLista, Me._oComando, "NFE") Then
                If dtLista.Rows.Count > 0 Then
                    ' A first column of "0" gives nothing to prefill, so the text box keeps its
                    ' current text and the operator types the number.
                    If dtLista.Rows(0).Item(0).ToString = "0" Then
                    Else
                        Me.NotaTextBox.Text = dtLista.Rows(0).Item(0).ToString
                    End If
                End If
            End If
        Catch ex As Exception
            ' Wraps the error with this method's name; Load's Catch then displays it.
            Throw New Exception("Erro VerUltNfe" & vbNewLine & ex.Message)
        End Try
    End Sub
    Private Sub Sair()
        Me.Close()
    End Sub
    Private Sub FormInicial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' The F9 and F12 keys reach the same handlers as the buttons. Any exception here is
            ' swallowed without a message.
            Select Case e.KeyCode
                Case Keys.F9
                    Me.F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    Me.F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception

        End Try
    End Sub
End Class
