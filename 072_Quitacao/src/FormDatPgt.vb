''' <summary>
''' Dialog that takes a due date and a next closing date for the current client and saves the
''' closing date. On load, IniVar reads the stored closing date into maskProFec. For billing-store
''' clients it then fills the due date from the company billing date and locks that box. For other
''' clients it clears the due date and keeps maskProFec locked until Enter is pressed in
''' maskVencTit. Enter in maskProFec checks the date, asks for confirmation when it falls before the
''' billing date, writes it through AtualizaDataFechamento and closes with OK; Escape closes with
''' Abort.
''' </summary>
Public Class FormDatPgt

    Private dDtaFec As Date = Nothing
    Private oAux As New Auxiliares.Auxiliar
    Private oData As New Auxiliares.Data
    ''' <summary>
    ''' Public result holding the accepted due date, set by IniVar for billing-store clients and by
    ''' maskVencTit_Validated otherwise.
    ''' </summary>
    Public DtaVenc As Date
    Private oADOSeven As New Conexao.ADOSeven.GenericSql
    Private oFuncao As New TorneRia.SFuncoes

    Private Sub maskProFec_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles maskProFec.GotFocus

        ' Selecting everything on focus, together with Overwrite mode set on load, lets a typed
        ' date replace the whole mask.
        Me.maskProFec.SelectAll()

    End Sub


    Private Sub maskVencTit_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles maskVencTit.GotFocus

        Me.maskVencTit.SelectAll()

    End Sub


    Private Sub AtualizaDataFechamento(ByVal dataFechamento As Date)

        Dim cmd As New Conexao.GenericCommand
        Dim sqlComando As String = String.Empty

        Try
            sqlComando = TorneRia.ComandoTxt.Atualiza_Data_Fechamento()

            cmd.Parameters.Clear()

            cmd.Connection = Conexao.GenericCommand.GenericConnection

            cmd.CommandText = sqlComando

            With cmd.Parameters

                ' A Date compared with Nothing tests for its default value, so a blank closing
                ' date is stored as a database null rather than that default date.
                If dataFechamento = Nothing Then

                    .AddWithValue("@dtaVencimento", DBNull.Value)

                Else

                    .AddWithValue("@dtaVencimento", oData.DToS(dataFechamento))

                End If

                .AddWithValue("@codCliente", TorneRia.publica.sCodCliente)
                .AddWithValue("@CODLOJA", Trim(Auxiliares.Publicas.drEmpresa("COD_LOJA")))
                .AddWithValue("@CODUSER", Almevik.ProPublicas.sUser)
                ' The alteration date comes from the company billing date, not from the system
                ' clock.
                .AddWithValue("@DTAALTERACAO", Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))

            End With

            oADOSeven.GenericExecSqlNonQuery(cmd, True, False, True, True)


        Catch ex As Exception

            ' Rethrows with a prefix so the caller's message box shows context plus the original
            ' message.
            Throw New Exception("Erro Atualizando Data" & vbCrLf & ex.Message)

        End Try


    End Sub


    Private Sub FormDatPgt_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim dtTabela As New DataTable

        Try

            maskVencTit.InsertKeyMode = InsertKeyMode.Overwrite
            maskProFec.InsertKeyMode = InsertKeyMode.Overwrite

            Me.IniVar()

            If maskVencTit.Enabled Then

                maskVencTit.Focus()

            Else

                If maskProFec.Enabled Then

                    maskProFec.Focus()

                End If

            End If


        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro FormDatPgt_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Me.DialogResult = DialogResult.Abort
            Me.Close()

        End Try

    End Sub


    ''' <summary>
    ''' Resets both outputs, then fills them from the client's stored due date: text through
    ''' dtaVencimento and a Date through dDtaFec. A null column leaves an empty string and the
    ''' default date. Returns False when the read fails or throws. The dDtaFec parameter hides the
    ''' field of the same name, but IniVar passes that field ByRef, so the field itself is updated.
    ''' </summary>
    Private Function GetDataFechamento(ByRef dtaVencimento As String, ByRef dDtaFec As Date) As Boolean

        Dim dtTabela As New DataTable
        Dim cmd As New Conexao.GenericCommand
        Dim sqlComando As String = String.Empty

        Try

            sqlComando = TorneRia.ComandoTxt.Data_Vencimento()

            cmd.Parameters.Clear()

            cmd.Connection = Conexao.GenericCommand.GenericConnection

            cmd.CommandText = sqlComando

            cmd.Parameters.AddWithValue("@codCliente", TorneRia.publica.sCodCliente)

            dtaVencimento = String.Empty

            dDtaFec = Nothing

            If oADOSeven.GenericReadSql(dtTabela, cmd, "Cliente", Nothing, True) Then

                ' A successful read is assumed to return a row; an empty table throws here and the
                ' Catch turns it into False.
                If dtTabela.Rows(0).Item("DTA_VENCIMENTO") IsNot DBNull.Value Then

                    dtaVencimento = Convert.ToString(oData.DToC(CDate(dtTabela.Rows(0).Item("DTA_VENCIMENTO"))))

                End If

                If (Not dtaVencimento = String.Empty) Then

                    ' The formatted text is parsed back with CDate, so the DToC format must be
                    ' readable under the current culture.
                    dDtaFec = CDate(dtaVencimento)

                End If

                Return (True)

            Else

                Return (False)

            End If

        Catch ex As Exception

            Return False

        End Try


    End Function


    Private Sub IniVar()

        Try

            ' The Text property is passed ByRef, so VB copies the returned string back into the
            ' control when the call ends.
            If Not GetDataFechamento(maskProFec.Text, dDtaFec) Then

                Throw New Exception("Erro Lendo Data de Fechamento")

            End If

            If TorneRia.publica.oTipoCliente = Auxiliares.Auxiliar.tipoClienteEnum.lojaFaturamento Then

                If Not Auxiliares.Publicas.drEmpresa Is Nothing Then

                    ' Billing-store clients always use the company billing date as the due date,
                    ' falling back to the current time when no company row is loaded.
                    maskVencTit.Text = oData.DToC(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")))

                Else

                    maskVencTit.Text = oData.DToCT(Date.Now)

                End If

                ' DtaVenc is parsed from the displayed text so it matches exactly what the box
                ' shows.
                DtaVenc = oData.CToD(maskVencTit.Text)

                maskVencTit.Enabled = False

            Else

                ' Other clients must type the due date first; maskProFec is enabled only by Enter
                ' in maskVencTit or by a rejected due date.
                maskVencTit.Text = String.Empty

                maskProFec.Enabled = False

            End If

        Catch ex As Exception

            Throw ex

        End Try

    End Sub


    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try

            ' Disabling first makes the tick act once; on failure the timer is re-enabled so the
            ' next tick retries.
            Timer1.Enabled = False
            Auxiliares.Publicas.objAUX.WinTop000(CInt(Me.Handle))

        Catch ex As Exception

            Timer1.Enabled = True

        End Try

    End Sub


    Private Sub FormDatPgt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyData = Keys.Escape Then

            Me.DialogResult = DialogResult.Abort
            Me.Close()

        End If

    End Sub


    Private Sub maskVencTit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles maskVencTit.KeyDown

        ' This local instance hides the field and exists only to restore the culture in Finally.
        Dim oData As New Auxiliares.Data


        Try

            If e.KeyData = Keys.Enter Then

                maskProFec.Enabled = True

                maskProFec.Focus()

            End If

        Catch ex As Exception

        Finally

            ' The culture is restored on every key press, not only after Enter.
            oData.CultureChange("V"c)

        End Try

    End Sub


    Private Sub maskProFec_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles maskProFec.KeyDown

        Dim SemData As Boolean = False

        Try

            If e.KeyData = Keys.Enter Then

                ' A mask holding only slashes or spaces counts as blank, which means clearing the
                ' stored closing date.
                SemData = (Trim(maskProFec.Text.Replace("/", "")) = String.Empty)

                If SemData OrElse oAux.TestData(maskProFec.Text) Then

                    oData.CultureChange("A"c)

                    If Not SemData Then

                        ' Appending 23:59:59 makes the closing date cover the whole day. The parse
                        ' runs after CultureChange with "A", so the typed text is read under that
                        ' setting.
                        dDtaFec = Convert.ToDateTime(maskProFec.Text & " 23:59:59")

                    Else

                        dDtaFec = Nothing

                    End If

                    ' Because of the 23:59:59 time, a closing date on the billing day itself is
                    ' not treated as earlier unless the billing value carries a later time.
                    If (dDtaFec <> Nothing) AndAlso
                       dDtaFec < Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO") Then

                        If MessageBox.Show(Me, "Data de Próximo Vencimento MENOR que Data de Faturamento," & _
                        " Confirma Mesmo Assim ? ", "Atenção", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question, _
                           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then

                            Me.maskProFec.Select()

                            Me.maskProFec.SelectAll()

                            ' Exit Sub still runs the Finally block, so the culture is restored
                            ' and the dialog stays open for correction.
                            Exit Sub

                        End If

                    End If

                    If Not SemData Then

                        AtualizaDataFechamento(dDtaFec)

                    Else

                        AtualizaDataFechamento(Nothing)

                    End If

                    Me.DialogResult = DialogResult.OK
                    Me.Close()

                Else

                    ' An invalid date only shows a message; nothing is saved and the dialog stays
                    ' open.
                    MessageBox.Show("Data de Fechamento Inválida!", _
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro MaskProfec KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            oData.CultureChange("V"c)

        End Try


    End Sub

    Private Sub maskVencTit_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles maskVencTit.Validated

        Dim oData As New Auxiliares.Data
        Dim maiorQueFat As Boolean = False

        Try
            If Not Trim(maskVencTit.Text.Replace("/", "")) = String.Empty Then

                If oAux.TestData(maskVencTit.Text) Then

                    oData.CultureChange("A"c)

                    ' maiorQueFat is True only for a valid date on or after the billing date. A
                    ' blank or unparsable entry leaves it False and falls into the error branch.
                    maiorQueFat = Not (System.Convert.ToDateTime(maskVencTit.Text) <
                            Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))

                End If

            End If

            If maiorQueFat Then

                If (Not Trim(maskVencTit.Text.Replace("/", "")) = String.Empty) Then

                    DtaVenc = System.Convert.ToDateTime(maskVencTit.Text)

                End If

            Else

                MessageBox.Show("Data de Vencimento Inválida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Enabling maskProFec here lets the user move on to the closing date even after a
                ' rejected due date.
                maskProFec.Enabled = True

                ' BeginInvoke defers the reselect until the Validated event and the pending focus
                ' change have finished, so focus really returns to this box.
                BeginInvoke(New MethodInvoker(AddressOf maskVencTit.Select))

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            oData.CultureChange("V"c)

        End Try

    End Sub

End Class
