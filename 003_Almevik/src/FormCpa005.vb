' A lookup dialog that searches manufacturers from the text typed in FabricanteTextBox. Pressing
' Enter builds a query through StringConexao, optionally adding a store query, and reads it into a
' DataSet. A row is then taken directly or picked through a FormbrowsePrd browse, and the form
' closes. The chosen row stays in the public drFabricante field, and bLoja records which table it
' came from. Load must run first, because it binds oComando to the shared connection that the
' Enter handler queries.
Imports Conexao
Imports Auxiliares

Public Class FormCpa005


    ''' <summary>
    ''' Nothing until a row is chosen; reset on Load and when the read fails.
    ''' </summary>
    Public drFabricante As DataRow = Nothing

    ''' <summary>
    ''' True only when the chosen row came from the second table, so the name is in DSC_LOJA instead
    ''' of DSC_FANTASIA.
    ''' </summary>
    Public bLoja As Boolean

    ''' <summary>
    ''' When True, the store query is appended, so the DataSet can hold a second table.
    ''' </summary>
    Public bPesqLoja As Boolean


    'crio os Obejtos 
    Dim oComando As New GenericCommand
    ''' <summary>
    ''' dsAux and oBrowser are replaced on every Enter, while oComando and oAdo are reused.
    ''' </summary>
    Dim oAdo As New ADOSeven.GenericSql
    Dim dsAux As New DataSet
    Dim oBrowser As New FormbrowsePrd

    ''' <summary>
    ''' F9, Escape and F12 all close the form without choosing anything new.
    ''' </summary>
    Private Sub FormCpa005_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyValue
                Case Keys.F9
                    Call Sair()

                Case Keys.Escape
                    Call Sair()

                Case Keys.F12
                    Call Sair()
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa005_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCpa005_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

            ' Replacing KeyChar changes the character actually inserted, so typed letters come out
            ' uppercase.
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa005_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCpa005_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.FabricanteTextBox.Text = String.Empty
            Me.FabricanteTextBox.Select()

            drFabricante = Nothing

            oComando.Connection = GenericCommand.GenericConnection

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa005_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FabricanteTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FabricanteTextBox.KeyDown

        Try
            Select Case e.KeyValue

                Case Keys.Enter

                    ' An empty term matches every manufacturer, so the user must confirm, with No
                    ' as the default button.
                    If Me.FabricanteTextBox.Text = String.Empty Then
                        If MessageBox.Show("Pesquisar Todos os Fabricante Pode Demorar, " + vbCrLf + " Continua Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then

                            Me.FabricanteTextBox.Select()
                            Exit Sub
                        End If
                    End If

                    oComando.CommandText = StringConexao.Fabricante(FabricanteTextBox.Text, "S", "", False, False, False)

                    If bPesqLoja Then
                        oComando.CommandText &= StringConexao.Loja(sCodLoja)
                    End If

                    ' Excludes the current store wherever the text contains " ORDER BY DSC_LOJA",
                    ' and does nothing otherwise; quotes are doubled, so O'X becomes O''X.
                    oComando.CommandText = oComando.CommandText.Replace(" ORDER BY DSC_LOJA", " AND COD_LOJA <> '" + Replace(sCodLoja, "'", "''") + "' ORDER BY DSC_LOJA")

                    ' Values are embedded in the text, so parameters left from an earlier run must
                    ' not remain.
                    oComando.Parameters.Clear()

                    dsAux = New DataSet
                    oBrowser = New FormbrowsePrd

                    ' Reset before each search so a store result from a previous Enter is not
                    ' reported.
                    bLoja = False

                    If oAdo.GenericReadSql(dsAux, oComando, "Fabricante", Nothing, True) AndAlso dsAux.Tables.Count > 0 Then

                        ' One row for a numeric term is treated as an exact code match and taken
                        ' without browsing; for example "12" with one row is taken, but "ABC" with
                        ' one row still opens the browse.
                        If dsAux.Tables(0).Rows.Count = 1 AndAlso objAUX.TestNumero(FabricanteTextBox.Text.Trim) Then
                            drFabricante = dsAux.Tables(0).Rows(0)

                        Else

                            If dsAux.Tables(0).Rows.Count >= 1 Then
                                drFabricante = oBrowser.BrowseTable(dsAux.Tables(0), "Fabricante", "F", False, False, False, True, True, False, False)

                            Else
                                ' When no manufacturer matched, it falls back to the store table
                                ' if the query produced one.
                                If dsAux.Tables.Count > 1 AndAlso dsAux.Tables(1).Rows.Count >= 1 Then
                                    drFabricante = oBrowser.BrowseTable(dsAux.Tables(1), "Loja", "L", False, False, False, True, True, False, False)

                                    If Not drFabricante Is Nothing Then
                                        bLoja = True
                                    End If
                                Else
                                    MessageBox.Show("Fabricante / Loja Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If
                            End If
                        End If

                        ' The form closes only when a row was chosen; otherwise it stays open for
                        ' another search.
                        If Not drFabricante Is Nothing Then

                            If Not bLoja Then
                                FabricanteTextBox.Text = CStr(drFabricante("DSC_FANTASIA"))
                            Else
                                FabricanteTextBox.Text = CStr(drFabricante("DSC_LOJA"))
                            End If

                            Call Sair()
                        End If

                    Else
                        ' Read failed or returned no tables, so the state and the box are cleared.
                        drFabricante = Nothing
                        FabricanteTextBox.Text = String.Empty
                        FabricanteTextBox.Select()
                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Fabricante KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FabricanteTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FabricanteTextBox.GotFocus
        Try

            ' Highlights the focused box and selects its text, so typing replaces the previous
            ' term.
            sender.BackColor = Color.CornflowerBlue
            sender.SelectAll()

        Catch ex As Exception

        End Try
    End Sub


    Private Sub FabricanteTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FabricanteTextBox.KeyPress
        Try

            ' The first keystroke restores the white background; errors here are ignored.
            If CType(sender.BackColor, System.Drawing.Color) <> System.Drawing.Color.White Then
                sender.BackColor = System.Drawing.Color.White
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
