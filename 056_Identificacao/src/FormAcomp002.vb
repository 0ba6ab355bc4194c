''' <summary>
''' Lets the user look up acompanhamento rows for the client and consumer held in TorneRia.publica
''' and hand one chosen row back through the public drResultado field. Pressing Enter in the search
''' box builds a parameterised command whose filter depends on whether the text is empty, numeric or
''' a date. It reads the result into a DataTable and, when rows exist, shows them in a modal
''' FormAcomp003. The index that dialog returns in iSel picks the row from the same table before
''' this form closes. F9 closes without a choice and sets bSair, and Load resets both public fields
''' so each showing starts with no result.
''' </summary>
Public Class FormAcomp002

#Region "ATRIBUTOS"
    ''' <summary>
    ''' Set to True only by F9Button_Click; it stays False when the form closes after a row was
    ''' chosen.
    ''' </summary>
    Public bSair As Boolean = False
    ''' <summary>
    ''' Reused across searches; its text is reassigned and its parameters cleared on every Enter, so
    ''' nothing from a previous search carries over.
    ''' </summary>
    Dim oComando As Conexao.GenericCommand = New Conexao.GenericCommand
    Dim oAdo As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Stays Nothing unless a row was picked in FormAcomp003; the row belongs to the DataTable read
    ''' for that search.
    ''' </summary>
    Public drResultado As DataRow = Nothing
    Dim oData As New Auxiliares.Data
#End Region

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Me.Close()
            ' Set after Close; fields of a closed form can still be read, so bSair remains
            ' available once the dialog returns.
            Me.bSair = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pesquisaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles pesquisaTextBox.KeyDown
        ' -1 means no row was chosen in the result dialog, matching FormAcomp003's own default for
        ' iSel.
        Dim iSel As Integer = -1
        Dim dtTabela As DataTable = New DataTable
        Dim oFormAcomp003 As FormAcomp003 = Nothing
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' The base text comes from Pesquisa_Acompanhamento, with its variant chosen by
                    ' the Ativo radio button; each branch below rebinds the parameters, and most
                    ' also append a filter and an ordering.
                    Me.oComando.CommandText = TorneRia.ComandoTxt.Pesquisa_Acompanhamento(Me.AtivoRadioButton.Checked)
                    ' Empty text adds no extra filter, so the user is asked to confirm a possibly
                    ' slow search; answering No leaves without querying.
                    If pesquisaTextBox.Text = "" Then
                        If MessageBox.Show("Se Não Digitar Algo, Sua Pesquisa Pode Demorar Um Pouco. Deseja Continuar Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            With Me.oComando
                                .CommandText += " ORDER BY DTA_ACOMPANHAMENTO DESC"
                                With .Parameters
                                    .Clear()
                                    .AddWithValue("@codcli", TorneRia.publica.oCliDataRow("cod_cliente"))
                                    ' The consumer code comes from oDepDepDataRow when one is set,
                                    ' otherwise from oDepDataRow; every branch repeats this
                                    ' choice.
                                    If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                        .AddWithValue("@codcon", TorneRia.publica.oDepDepDataRow("cod_consumidor"))
                                    Else
                                        .AddWithValue("@codcon", TorneRia.publica.oDepDataRow("cod_consumidor"))
                                    End If
                                End With
                            End With
                        Else
                            Exit Sub
                        End If
                    ElseIf Auxiliares.Publicas.objAUX.TestNumero(pesquisaTextBox.Text) Then
                        With Me.oComando
                            .CommandText += " and cod_loja = @codloja order by dta_acompanhamento desc"
                            With .Parameters
                                .Clear()
                                .AddWithValue("@codcli", TorneRia.publica.oCliDataRow("cod_cliente"))
                                .AddWithValue("@codloja", Trim(pesquisaTextBox.Text))
                                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                    .AddWithValue("@codcon", TorneRia.publica.oDepDepDataRow("cod_consumidor"))
                                Else
                                    .AddWithValue("@codcon", TorneRia.publica.oDepDataRow("cod_consumidor"))
                                End If
                            End With
                        End With
                    ElseIf Auxiliares.Publicas.objAUX.TestData(pesquisaTextBox.Text) Then
                        With Me.oComando
                            .CommandText += " and dta_acompanhamento >= @dta and dta_acompanhamento <= @dta1 order by dta_acompanhamento desc"
                            With .Parameters
                                .Clear()
                                .AddWithValue("@codcli", TorneRia.publica.oCliDataRow("cod_cliente"))
                                .AddWithValue("@dta", oData.CToS(pesquisaTextBox.Text) & " 00:00:00")
                                .AddWithValue("@dta1", oData.CToS(pesquisaTextBox.Text) & " 23:59:59")
                                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                    .AddWithValue("@codcon", TorneRia.publica.oDepDepDataRow("cod_consumidor"))
                                Else
                                    .AddWithValue("@codcon", TorneRia.publica.oDepDataRow("cod_consumidor"))
                                End If
                            End With
                        End With
                    ElseIf Auxiliares.Publicas.objAUX.TestData(oData.SToC(pesquisaTextBox.Text)) Then
                        With Me.oComando
                            .CommandText += " and dta_acompanhamento >= @dta and dta_acompanhamento <= @dta1 order by dta_acompanhamento desc"
                            With .Parameters
                                .Clear()
                                .AddWithValue("@codcli", TorneRia.publica.oCliDataRow("cod_cliente"))
                                .AddWithValue("@dta", pesquisaTextBox.Text & " 00:00:00")
                                .AddWithValue("@dta1", pesquisaTextBox.Text & " 23:59:59")
                                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                    .AddWithValue("@codcon", TorneRia.publica.oDepDepDataRow("cod_consumidor"))
                                Else
                                    .AddWithValue("@codcon", TorneRia.publica.oDepDataRow("cod_consumidor"))
                                End If
                            End With
                        End With
                    Else
                        ' Text that is neither empty, numeric nor a date adds no filter or
                        ' ordering, so the query runs on the client and consumer codes alone and
                        ' the typed text is not used.
                        With Me.oComando.Parameters
                            .Clear()
                            .AddWithValue("@codcli", TorneRia.publica.oCliDataRow("cod_cliente"))
                            If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                .AddWithValue("@codcon", TorneRia.publica.oDepDepDataRow("cod_consumidor"))
                            Else
                                .AddWithValue("@codcon", TorneRia.publica.oDepDataRow("cod_consumidor"))
                            End If
                        End With
                    End If
                    ' Bound from the shared GenericConnection on every search, just before
                    ' reading.
                    Me.oComando.Connection = Conexao.GenericCommand.GenericConnection
                    ' Fills dtTabela under the name Cliente; this table is both what FormAcomp003
                    ' shows and what its returned index points into.
                    Me.oAdo.GenericReadSql(dtTabela, Me.oComando, "Cliente", Nothing, True)
                    ' With no rows the handler exits before SuppressKeyPress is set, and the
                    ' search text stays in place for another try.
                    If dtTabela.Rows.Count = 0 Then
                        MessageBox.Show("Acompanhamento Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    Else
                        oFormAcomp003 = New FormAcomp003
                        ' Using disposes the dialog once this block ends, so iSel is read inside
                        ' it.
                        Using oFormAcomp003
                            With oFormAcomp003
                                .dtTabela = dtTabela
                                .ShowDialog()
                                iSel = .iSel
                            End With
                        End Using
                        ' A non-negative value indexes dtTabela; -1 (from Escape or an unmatched
                        ' row) returns focus to the search box instead of closing.
                        If iSel >= 0 Then
                            Me.drResultado = dtTabela.Rows(iSel)
                            Me.Close()
                        Else
                            Me.pesquisaTextBox.Select()
                        End If
                    End If
                    ' Suppressing the key stops Enter from reaching KeyPress after the search has
                    ' run.
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            ' Any exception while building or running the search is shown to the user and leaves
            ' the form open.
            MessageBox.Show(Me, ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub pesquisaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles pesquisaTextBox.KeyPress
        Try
            ' Letters are upper-cased as they are typed, so keyboard input always reaches the box
            ' in upper case.
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormAcomp002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    ' F9 pressed on the form runs the same exit path as the button.
                    Me.F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormAcomp002_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Resets state on each load so a reused instance starts with the Ativo option, an
            ' empty box and no earlier result.
            Me.AtivoRadioButton.Checked = True
            Me.pesquisaTextBox.Text = String.Empty
            Me.oAdo = New Conexao.ADOSeven.GenericSql
            Me.bSair = False
            Me.drResultado = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Disabled first so the tick runs only once; if the call throws, the timer is
            ' re-enabled and the call is retried on the next tick.
            Me.Timer1.Enabled = False
            ' Runs after Shown, so the window handle exists and the form is already visible when
            ' WinTop000 receives it.
            Auxiliares.Publicas.objAUX.WinTop000(Me.Handle)
        Catch ex As Exception
            Me.Timer1.Enabled = True
        End Try
    End Sub

    Private Sub FormAcomp002_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Starts the one-shot timer only once the form is on screen.
        Me.Timer1.Enabled = True
    End Sub

End Class
