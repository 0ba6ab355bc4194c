' A dialog for choosing a sale reference. Typing a sale number and pressing Enter queries the
' local database, lists the matches in a browser dialog, and copies the chosen sale's validation
' key (or its COO) and issue date into the form. F12 confirms: it stores the trimmed key and the
' date in year-month-day form in public fields. F9 closes without storing anything. Both record
' which key was used in _bSair before closing, and the caller reads _bSair, _sChave and
' _sDtaEmissaoRef afterwards.
Imports Conexao
Imports Auxiliares.Publicas
Imports System.Windows.Forms
Imports Auxiliares.Auxiliar
Imports Almevik.ProPublicas

Public Class FormReferencia
    ''' <summary>
    ''' Command object shared by the load handler, which passes its connection to VerDadosInicial,
    ''' and by the sale lookup, which sets its CommandText.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' True when the form was closed through F9 and False when closed through F12; Sair sets it
    ''' just before closing.
    ''' </summary>
    Public _bSair As Boolean
    ''' <summary>
    ''' Stays empty unless F12 is confirmed with a non-blank key.
    ''' </summary>
    Public _sChave As String = New String(String.Empty)
    Public _sDtaEmissaoRef As String = New String(String.Empty)

    ''' <summary>
    ''' Disabling the button after Sair means a repeated click or F9 press fails the Enabled check
    ''' and does nothing.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Enabled = True
                Sair(True)
                F9Button.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = True Then
                F12Button.Enabled = True

                If ChaveTextBox.Text.Trim <> String.Empty Then

                    ' Only keys longer than 30 characters require an issue date, so a short COO
                    ' with a blank date passes. Example: a 44-character key with an empty date
                    ' shows the warning and leaves the form open.
                    If ChaveTextBox.Text.Trim.Count > 30 Then

                        If TEditDataEmissao.ValueAMD = "" Then
                            MessageBox.Show(Me, "Data da Emissão Inválida", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TEditDataEmissao.Focus()
                            TEditDataEmissao.Select()
                            Exit Sub
                        End If

                    End If

                    ' Reached only with a non-blank key; a blank key closes the form and leaves
                    ' both fields unchanged.
                    _sChave = ChaveTextBox.Text.Trim
                    _sDtaEmissaoRef = TEditDataEmissao.ValueAMD

                End If

                ' Closes as a confirmation (False) whether or not a key was stored.
                Sair(False)
                F12Button.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub FormReferencia_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim objServer As New Util.Server

        Try
            ' The same store code passed here later filters the sale query.
            If VerDadosInicial(Me, objServer, _oComando.Connection, sCodLoja:=sCodLoja) = False Then
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco Local!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                VendaTextBox.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReferencia_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Records which key closed the form, then closes it. Errors are rethrown wrapped, so the
    ''' calling handler's message box shows them.
    ''' </summary>
    Private Sub Sair(ByVal bF9 As Boolean)
        Try
            _bSair = bF9
            Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormReferencia_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            'Evento para capturar as teclas
            Select Case e.KeyValue
                ' Key codes 120 and 123 are the F9 and F12 keys. The click handlers are called
                ' directly, so their Enabled checks still apply.
                Case 120 'F9
                    F9Button_Click(sender, New System.EventArgs)
                Case 123 'F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReferencia_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub VendaTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles VendaTextBox.KeyDown
        Dim dt As New DataTable
        Dim oFormB As Almevik.Formbrowser = Nothing
        Dim oMostrando As New Auxiliares.FrmShowAlert
        Try

            ' Pressing Enter with a blank sale number only moves focus to the key box.
            If e.KeyValue = Keys.Enter Then
                If VendaTextBox.Text.Trim <> String.Empty Then

                    oMostrando.lblMSG.Text = "Verificando Venda"
                    oMostrando.Show(Me)
                    oMostrando.Refresh()

                    _oComando.CommandText = ComandoClass.SelectVenda(sCodLoja, False, VendaTextBox.Text.Trim)

                    ' With And, both sides are evaluated. A failed read and a read with zero rows
                    ' both lead to the "not found" message.
                    If _oAdo.GenericReadSql(dt, _oComando, "TB_VENDAS") And dt.Rows.Count > 0 Then

                        FechaShow(oMostrando)

                        oFormB = New Almevik.Formbrowser()
                        oFormB._sTipo = "V"
                        oFormB._sTitulo = "Vendas"
                        oFormB._objData = dt
                        oFormB.ShowDialog(Me)

                        ' _bEsc being False together with a selected row means the user picked a
                        ' sale. Only the first selected row is used.
                        If oFormB._bEsc = False AndAlso
                            oFormB._dtSel.Rows.Count > 0 Then

                            ' The validation key takes precedence and brings the sale date
                            ' formatted by DToC. A sale with only a COO puts the COO in the key
                            ' box and clears the date.
                            If Not oFormB._dtSel.Rows(0).Item("KEY_VALIDACAO").ToString.Trim = String.Empty Then

                                ChaveTextBox.Text = oFormB._dtSel.Rows(0).Item("KEY_VALIDACAO").ToString.Trim
                                TEditDataEmissao.Text = objDATA.DToC(oFormB._dtSel.Rows(0).Item("DTA_HRA_VENDA"))

                            ElseIf Not oFormB._dtSel.Rows(0).Item("COO").ToString.Trim = String.Empty Then

                                ChaveTextBox.Text = oFormB._dtSel.Rows(0).Item("COO").ToString.Trim
                                TEditDataEmissao.Text = ""

                            Else
                                MessageBox.Show(Me, "Venda " & VendaTextBox.Text.Trim & " Sem Chave Registrada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                VendaTextBox.SelectAll()
                                VendaTextBox.Select()
                            End If

                        End If
                    Else
                        FechaShow(oMostrando)
                        MessageBox.Show(Me, "Venda " & VendaTextBox.Text.Trim & " Não Localizada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        VendaTextBox.SelectAll()
                        VendaTextBox.Select()
                    End If
                Else
                    ChaveTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VendaTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Placing FechaShow in Finally closes the alert on every exit path, including
            ' exceptions. A dialog shown with ShowDialog is not disposed when it closes, so it is
            ' disposed here.
            FechaShow(oMostrando)
            If oFormB IsNot Nothing Then oFormB.Dispose()
        End Try
    End Sub
End Class
