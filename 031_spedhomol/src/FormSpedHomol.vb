Imports Auxiliares.Util
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Conexao.Util
Imports Almevik.ProPublicas
Imports System.Data.SqlClient

Public Class FormSpedHomol
    ''' <summary>
    ''' Shared by every query in the form. Its Connection is set once in Load, and VerificaLoja
    ''' overwrites CommandText on each call.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql

    Private Sub SpedPisButton_Click(sender As Object, e As EventArgs) Handles SpedPisButton.Click
        Dim oSped As New Sped.EFD_PIS_COFINS
        Dim Fornecedores As New String(String.Empty)
        Dim arrForn As New String(String.Empty)

        Try
            VerificaLoja()

            ' Reads the FORNECEDOR key of the SPED section into Fornecedores, which the code then
            ' reshapes in place.
            objINI.VarIni("SPED", "FORNECEDOR", Fornecedores, CurDir() + "\SPED.INI", "RW")
            ' IndexOf must be greater than 0, so a value that starts with ";" skips splitting and
            ' is quoted as one whole value.
            If Fornecedores.IndexOf(";") > 0 Then
                objAUX.AjeitaPath(Fornecedores, ";")

                arrForn = Fornecedores

                Fornecedores = String.Empty

                ' Each pass takes piece iForn + 1 from RetString, strips stray semicolons and
                ' spaces, wraps it in single quotes and joins it with commas. For example, pieces
                ' A and B become 'A','B'.
                For iForn As Integer = 0 To objSTR.Occurs(arrForn, ";") - 1
                    If Fornecedores <> String.Empty Then Fornecedores += ","
                    Fornecedores += "'" + objSTR.RetString(arrForn, ";", iForn + 1).Replace(";", "").Trim + "'"
                Next
            Else
                ' A single supplier is quoted as it stands. A blank value becomes an empty string,
                ' so Main gets no supplier filter text.
                If Fornecedores.Trim() <> String.Empty Then
                    Fornecedores = "'" + Fornecedores + "'"
                Else
                    Fornecedores = String.Empty
                End If
            End If

            oSped.Main(Me, Fornecedores, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SpedPisButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SpedIcmsButton_Click(sender As Object, e As EventArgs) Handles SpedIcmsButton.Click
        Dim oSped As New Sped.EFD_ICMS_IPI
        Dim Fornecedores As New String(String.Empty)
        Dim arrForn As New String(String.Empty)

        Try
            VerificaLoja()

            objINI.VarIni("SPED", "FORNECEDOR", Fornecedores, CurDir() + "\SPED.INI", "RW")
            ' Builds the supplier list the same way as the PIS/COFINS button.
            If Fornecedores.IndexOf(";") > 0 Then
                objAUX.AjeitaPath(Fornecedores, ";")

                arrForn = Fornecedores

                Fornecedores = String.Empty

                For iForn As Integer = 0 To objSTR.Occurs(arrForn, ";") - 1
                    If Fornecedores <> String.Empty Then Fornecedores += ","
                    Fornecedores += "'" + objSTR.RetString(arrForn, ";", iForn + 1).Replace(";", "").Trim + "'"
                Next
            Else
                If Fornecedores.Trim() <> String.Empty Then
                    Fornecedores = "'" + Fornecedores + "'"
                Else
                    Fornecedores = String.Empty
                End If
            End If

            oSped.Main(Me, Fornecedores, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SpedIcmsButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SintegraButton_Click(sender As Object, e As EventArgs) Handles SintegraButton.Click
        Dim oSintegra As New Sped.Sintegra
        Dim Fornecedores As New String(String.Empty)
        Dim arrForn As New String(String.Empty)

        Try
            VerificaLoja()

            ' Uses the SINTEGRA section of the same SPED.INI file, not the SPED section.
            objINI.VarIni("SINTEGRA", "FORNECEDOR", Fornecedores, CurDir() + "\SPED.INI", "RW")
            If Fornecedores.IndexOf(";") > 0 Then
                objAUX.AjeitaPath(Fornecedores, ";")

                arrForn = Fornecedores

                Fornecedores = String.Empty

                For iForn As Integer = 0 To objSTR.Occurs(arrForn, ";") - 1
                    If Fornecedores <> String.Empty Then Fornecedores += ","
                    Fornecedores += "'" + objSTR.RetString(arrForn, ";", iForn + 1).Replace(";", "").Trim + "'"
                Next
            Else
                If Fornecedores.Trim() <> String.Empty Then
                    Fornecedores = "'" + Fornecedores + "'"
                Else
                    Fornecedores = String.Empty
                End If
            End If

            oSintegra.Main(Me, Fornecedores, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SintegraButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormSpedHomol_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oDados As New Conexao.Util.Server

        Try
            ' A False result shows a warning and closes the form before _oComando gets a
            ' connection.
            If Not VerDadosInicial(Me, oDados, Conexao.GenericCommand.GenericConnection, False, False, sCodLoja, True) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar No Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Sair()

            Else
                _oComando.Connection = Conexao.GenericCommand.GenericConnection

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Sair()
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()

        Catch ex As Exception
            ' Adds the method name to the message, so the calling handler's message box shows
            ' where the error came from.
            Throw New Exception("Erro Sair" + vbCrLf + ex.Message)
        End Try
    End Sub

    Private Sub VerificaLoja()
        Dim FormLojas As New Almevik.FormLoja
        Dim dtLoja As New DataTable

        Try
            ' Only a count above one opens the store picker. With zero or one company, drEmpresa
            ' and sCodLoja stay as they were.
            _oComando.CommandText = " SELECT COUNT(*) FROM TB_EMPRESAS "
            If _oAdo.GenericReadSql(dtLoja, _oComando, "Loja") Then
                If dtLoja.Rows.Count > 0 Then
                    ' Comparing the untyped cell with an Integer relies on Visual Basic late
                    ' binding.
                    If dtLoja.Rows(0)(0) > 1 Then
                        FormLojas.bUnico = True
                        FormLojas.ShowDialog(Me)

                        ' Continues only when the picker was not left through bSair and its first
                        ' selected code is non-empty. Any further codes in arrCodLojas are
                        ' ignored.
                        If Not FormLojas.bSair Then
                            If FormLojas.arrCodLojas(0).ToString() <> String.Empty Then
                                _oComando.CommandText = Almevik.StringConexao.Empresas(FormLojas.arrCodLojas(0).ToString())
                                ' A fresh table stops the count row from mixing with the company
                                ' query result.
                                dtLoja = New DataTable
                                If _oAdo.GenericReadSql(dtLoja, _oComando, "Loja") Then
                                    If dtLoja.Rows.Count > 0 Then
                                        ' drEmpresa and sCodLoja are updated together, and only
                                        ' when the company query returns a row.
                                        Auxiliares.Publicas.drEmpresa = dtLoja.Rows(0)

                                        Almevik.ProPublicas.sCodLoja = FormLojas.arrCodLojas(0).ToString()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaLoja" + vbCrLf + ex.Message)
        Finally
            ' Disposes the picker on both success and error.
            FormLojas.Dispose()
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Pumps pending window messages on each tick. Any exception is swallowed, so a failed
            ' tick never reaches the user.
            My.Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub
End Class
