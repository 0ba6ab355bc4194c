' Lets the user set one maximum-discount percentage for every stocked product of one manufacturer
' in one store. The caller fills ManufacturerCode and sloja before showing the form, and Load
' binds the command to the shared GenericCommand connection. F12, or Enter in the text box, asks
' for confirmation and runs a single parameterized UPDATE while a wait alert is shown. A
' successful update closes the form through the F9 handler, and F9 alone closes it without
' changes.
Imports System.Data.SqlClient
Imports Almevik.ProPublicas
Imports Almevik.ProConexao
Imports Almevik.Propriedades
Imports Auxiliares
Imports Auxiliares.FormatVal
Imports Auxiliares.FrmShowAlert
Imports Auxiliares.Auxiliar
Imports Conexao
Imports Conexao.ADOSeven

Public Class FormDsc000

    Public ManufacturerCode As String = ("")
    Public sloja As String = ("")

    Dim oComando As New GenericCommand
    Dim oAdo As New GenericSql
    Dim oMsg As New FrmShowAlert



    Private Sub DescontoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DescontoTextBox.KeyPress
        Try

            ' Only control keys, digits, Enter and the comma decimal separator get through to
            ' Valor, and every other character is swallowed.
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> Chr(Keys.Enter) AndAlso e.KeyChar <> "," Then
                e.Handled = True
            Else
                Call Valor(e, DescontoTextBox, False, iCasasVlr)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally

            ' This runs after every keystroke, even on error, so the caret is always left at the
            ' end of the text.
            DescontoTextBox.SelectionStart = DescontoTextBox.Text.Length

        End Try
    End Sub


    Private Sub FormDsc000_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown


        Try

            Select Case e.KeyValue


                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)

                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)


            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormDsc000_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try




    End Sub

    Private Sub FormDsc000_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' This must run before F12 executes, otherwise the UPDATE has no connection.
            oComando.Connection = GenericCommand.GenericConnection

            ' The comma format matches the KeyPress filter, and SelectAll makes the first typed
            ' digit replace the default.
            DescontoTextBox.Text = "0,00"

            DescontoTextBox.Select()
            DescontoTextBox.SelectAll()

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            ' Disabling the button guards against the close being re-entered through the shortcut
            ' or Enter while it is already running.
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False

                Me.Close()

                F9Button.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try


    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try


            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False


                ' If the user answers No, nothing is written and the button is simply re-enabled
                ' below.
                If MessageBox.Show(Me, "Altera Desconto Máximo dos Produtos Para: " & Trim(DescontoTextBox.Text) & "% ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                    ' @loja is used twice so that both the stock rows and the product-supplier
                    ' lookup are limited to the same store.
                    oComando.CommandText = " update tb_produto_estoque" & _
                                           " set  desconto_maximo = @desconto " & _
                                           " where cod_loja = @loja and " & _
                                           " cod_produto in ( " & _
                                          " select  cod_produto " & _
                                          " from tb_produto_fornecedor " & _
                                         " where " & _
                                         " cod_fabricante = @codfab and " & _
                                         " cod_loja = @loja )"

                    With oComando.Parameters
                        .Clear()
                        ' Val reads only a period as the decimal point. With the replace, "12,50"
                        ' becomes "12.50" and gives 12.5; without it, Val stops at the comma and
                        ' gives 12.
                        .AddWithValue("@desconto", Val(Trim(DescontoTextBox.Text).Replace(",", ".")))
                        .AddWithValue("@codfab", ManufacturerCode)
                        .AddWithValue("@loja", sloja)


                        ' The alert is shown modeless and refreshed explicitly so that "Aguarde"
                        ' is painted before the blocking query runs.
                        oMsg = New FrmShowAlert

                        oMsg.lblMSG.Text = "Aguarde"
                        oMsg.Show(Me)
                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()

                        If Not oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then

                            MessageBox.Show(Me, "Não Foi Possível Atualizar o Banco.", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                        Else

                            ' The form closes only when the update reports success, and a failure
                            ' keeps it open so the user can retry.
                            F9Button_Click(sender, New System.EventArgs)

                        End If

                    End With

                End If

                F12Button.Enabled = True

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        Finally
            ' This runs on every path, including No and errors, so the alert never outlives the
            ' handler.
            Call FechaShow(oMsg)
        End Try
    End Sub

    Private Sub DescontoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DescontoTextBox.KeyDown
        ' Only a plain Enter applies the discount. SuppressKeyPress keeps the Enter character from
        ' reaching KeyPress.
        If e.Modifiers = 0 Then

            Select Case e.KeyValue

                Case Keys.Enter

                    e.Handled = True
                    e.SuppressKeyPress = True
                    Call F12Button_Click(sender, New System.EventArgs)


            End Select

        End If
    End Sub

    Private Sub DescontoTextBox_Validated(sender As Object, e As EventArgs) Handles DescontoTextBox.Validated
        Try

            ' Passing Nothing as the key event, with the True flag, hands the text to Valor once
            ' focus leaves the box.
            Call Valor(Nothing, DescontoTextBox, True, iCasasVlr)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desconto_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


End Class
