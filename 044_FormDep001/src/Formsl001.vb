' Provides a modal search dialog that finds either products or dependents from the typed text and
' returns the chosen row through public fields before closing. Prod picks the mode and must be set
' before the form loads, because Load reads it; dependent searches also pass codigo to the query.
' Pressing Enter builds SQL through ComandoTxt, fills objtable through ObjAdoGeneric, and lets
' objbrowser return the index of the picked row. Product mode fills oCodProd and oNomprod, while
' dependent mode fills drPesquisa. F9 closes without a selection, and a one-shot timer brings the
' window to the top once it is shown.
Imports System.Windows.Forms
Imports Auxiliares
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao
Imports TorneRia
Imports Auxiliares.Publicas


Public Class Formsl001
    Public Result As System.Data.DataRow = Nothing
    Dim objtable As New System.Data.DataTable
    ''' <summary>
    ''' Holds the most recent dependent query text built from the status radio buttons.
    ''' </summary>
    Public selectstring As String = Nothing
    Dim oGenericSql As New GenericCommand
    Dim ObjAdoGeneric As New ADOSeven.GenericSql
    Public codigo As String
    Public oCodProd As String
    Public oNomprod As String
    ''' <summary>
    ''' True switches the dialog to product search: the status radio buttons are disabled and the
    ''' results are read from cod_produto and dsc_produto.
    ''' </summary>
    Public Prod As Boolean = False
    ''' <summary>
    ''' Row index returned by the dependent browse, where -1 means the user picked nothing.
    ''' </summary>
    Private x As Integer = 0
    Private objbrowser As New browseForm
    Private sair As Boolean = False
    Private objDep As New FormDep001
    Private oFuncao As New SFuncoes
    ''' <summary>
    ''' Output for dependent mode, left Nothing when the search is cancelled or finds nothing.
    ''' </summary>
    Public drPesquisa As DataRow

    Private Sub Formsl001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Reset on each load so a reused instance does not hand back a previous selection.
            drPesquisa = Nothing
            AtivoRadioButton.Checked = True

            pesquisaTextBox.Text = String.Empty
            ObjAdoGeneric = New ADOSeven.GenericSql

            sair = False

            If Prod = True Then
                AtivoRadioButton.Enabled = False
                InativoRadioButton.Enabled = False
                DependenteLabel.Text = "Produto"
                DependenteLabel.TextAlign = ContentAlignment.MiddleCenter
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Formsl001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Formsl001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Raising the window is deferred to the timer so it runs after the form is visible.
        Timer1.Enabled = True
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
        sair = True
    End Sub

    Private Sub FormSl001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim dummyMissPar As New EventArgs
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    Dim mysql As String
                    Dim mymsg As Exception


                    If Prod = True Then

                        Dim ConsulPro As String
                        ConsulPro = New String(String.Empty)
                        Result = Nothing
                        objtable = New DataTable
                        AtivoRadioButton.Enabled = False
                        InativoRadioButton.Enabled = False

                        ' An empty search runs the "A" query only after the user confirms;
                        ' answering No returns without querying.
                        If pesquisaTextBox.Text = "" Then
                            If MessageBox.Show("Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Atenção", _
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) _
                                               = Windows.Forms.DialogResult.Yes Then
                                ConsulPro = ComandoTxt.Produto_Movimentado("A", "")
                            Else
                                Exit Sub
                            End If

                        Else

                            ' Numeric text selects the "B" query and any other text selects "C",
                            ' with the text passed unchanged.
                            If Auxiliares.Publicas.objAUX.TestNumero(Me.pesquisaTextBox.Text) = True Then
                                ConsulPro = ComandoTxt.Produto_Movimentado("B", Me.pesquisaTextBox.Text)
                            Else
                                ConsulPro = ComandoTxt.Produto_Movimentado("C", Me.pesquisaTextBox.Text)
                            End If

                        End If



                        oGenericSql.CommandText = ConsulPro
                        oGenericSql.Connection = GenericCommand.GenericConnection

                        ' Fills objtable from the connection shared through GenericCommand.
                        ObjAdoGeneric.GenericReadSql(objtable, oGenericSql, "Cliente", Nothing, True)


                        ' The form stays open when nothing is found, so the user can edit the text
                        ' and press Enter again.
                        If objtable.Rows.Count = 0 Then
                            MessageBox.Show("Produto Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If

                        Dim X As Integer = -1


                        ' BrowseTable returns the picked row's index, or a negative value if the
                        ' user cancels; picking the third row gives X = 2, and the code then reads
                        ' Rows(2).
                        X = objbrowser.BrowseTable(Me, objtable, "Produto", "P")


                        If X >= 0 Then

                            oCodProd = objtable.Rows(X).Item("cod_produto").ToString()
                            oNomprod = objtable.Rows(X).Item("dsc_produto").ToString()

                            Me.Close()

                        Else

                            ' After a cancelled browse, focus returns to the search box without
                            ' closing.
                            pesquisaTextBox.Select()

                        End If
                    Else

                        ' The checked status button picks the ATIVO or INATIVO query, passing
                        ' codigo and the trimmed search text.
                        If AtivoRadioButton.Checked = True Then
                            objtable = New DataTable
                            selectstring = ComandoTxt.Pesquisa_Sl001("ATIVO", codigo, Trim(pesquisaTextBox.Text))
                        ElseIf InativoRadioButton.Checked = True Then
                            objtable = New DataTable
                            selectstring = ComandoTxt.Pesquisa_Sl001("INATIVO", codigo, Trim(pesquisaTextBox.Text))
                        End If

                        oGenericSql.CommandText = selectstring
                        oGenericSql.Connection = GenericCommand.GenericConnection
                        objtable = New DataTable
                        ObjAdoGeneric.GenericReadSql(objtable, oGenericSql, "Cliente", Nothing, True)


                        If objtable.Rows.Count = 0 Then
                            MessageBox.Show("Dependente Não Localizado !")
                            Exit Sub
                        End If

                        x = objbrowser.BrowseTable(Me, objtable, "Dependente", "D")
                        If x <> -1 Then
                            ' Display labels in Flag_Bloqueio are turned back into one-letter
                            ' codes in the returned row, so "Bloqueado" becomes "B". Any other
                            ' text is left as is, and DBNull is skipped.
                            If objtable.Rows(x).Item("Flag_Bloqueio") Is DBNull.Value = False Then
                                If objtable.Rows(x).Item("Flag_Bloqueio") = "Bloqueado" Then
                                    objtable.Rows(x).Item("Flag_Bloqueio") = "B"
                                ElseIf objtable.Rows(x).Item("Flag_Bloqueio") = "Ativo" Then
                                    objtable.Rows(x).Item("Flag_Bloqueio") = "A"
                                ElseIf objtable.Rows(x).Item("Flag_Bloqueio") = "Excluído" Then
                                    objtable.Rows(x).Item("Flag_Bloqueio") = "E"
                                End If
                            End If

                            drPesquisa = objtable.Rows(x)
                        End If
                        ' Unlike product mode, dependent mode closes whether or not a row was
                        ' picked.
                        Me.Close()
                    End If

                    ' Suppressing the key stops Enter from reaching the focused control; the early
                    ' Exit Sub paths skip this line.
                    e.SuppressKeyPress = True

                Case Keys.F9

                    ' F9 reuses the button handler so both paths close the form the same way.
                    F9Button_Click(F9Button, dummyMissPar)

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormSl001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub pesquisaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles pesquisaTextBox.KeyPress
        Try
            ' Every typed character is uppercased, so the search text always reaches the query in
            ' capitals.
            e.KeyChar = Char.ToUpper(CType(e.KeyChar, Char))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erri pesquisaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Disabling the timer first makes the bring-to-front call run once, and the timer is
            ' re-enabled on failure so it retries on the next tick.
            Timer1.Enabled = False
            objAUX.WinTop000(Me.Handle)
        Catch ex As Exception
            Timer1.Enabled = True
        End Try
    End Sub

End Class
