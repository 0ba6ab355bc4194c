' Downloads a supplier's price data from a web service page by page and then runs the FTP step,
' for the supplier row picked in the grid. The grid's Enter handler stores that row in _iRow and
' opens Preco or Promocao; WS reads its path, file, address and password cells through _iRow. WS
' asks for confirmation, reads the debug flag and a rate, loads the layout and posts one request
' per page. Each reply goes to VerRetorno with the layout table. The shared _oMsg alert shows
' progress and is closed in both methods' Finally blocks.
Imports System.Text
Imports System.Net
Imports System.IO
Imports System.Data.OleDb
Imports Conexao
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven
Imports System.Xml
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports FormAliq
Imports System.Data.SqlClient
Imports Auxiliares

Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

#Region "Declaracoes"
#End Region
    ''' <summary>
    ''' The result comes from FtpExecuta, which runs even when the user declines the web step. It is
    ''' False only on an early return: a blank CNPJ or a failed VerRetorno.
    ''' </summary>
    Private Function WS() As Boolean
        Dim sUser As String = New String(String.Empty)
        Dim sPassword As String = New String(String.Empty)
        Dim sArquivo As String = New String(String.Empty)
        Dim sPath As String = New String(String.Empty)
        Dim sAliq As String = New String(String.Empty)
        Dim sDebug As String = New String(String.Empty)
        Dim sCommand As New StringBuilder
        Dim wClient As New WebClient
        Dim dTable As New DataTable
        Dim oCmd As New GenericCommand
        Dim oGenericReadSql As New GenericSql
        Dim oAliq As New FormAliq
        Try
            WS = False
            Application.DoEvents()
            Me.AlimentaDados(_sTipo)
            FechaShow(_oMsg)
            If MessageBox.Show(Me, "Confirma  Comunicação Com WebServer ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Banco Local!"
                _oMsg.Show(Me)
                _oMsg.Refresh()
                oCmd.Connection = GenericConnection
                ' The company's CNPJ goes into every request body, so a blank one stops before any
                ' request.
                If drEmpresa("NRO_CNPJ").ToString = String.Empty Then
                    MessageBox.Show(Me, "CNPJ em Branco. Verifique!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return WS
                End If
                sDebug = "N"
                ' sDebug is set to N before the Debug key under Preco is read from online.ini in
                ' the current directory. It then goes to every VerRetorno call.
                objINI.VarInis("Preco", "Debug", sDebug, CurDir() & "\online.ini", "R")
                oAliq.ShowDialog(Me)
                ' The rate from FormAliq is sent with a dot as the decimal mark: "12,5" becomes
                ' "12.5". An empty box or a value of zero or less sends "18".
                If oAliq.AliquotaTextBox.Text <> String.Empty Then
                    If Convert.ToDecimal(oAliq.AliquotaTextBox.Text) > 0 Then
                        sAliq = oAliq.AliquotaTextBox.Text.Replace(",", ".")
                    Else
                        sAliq = "18"
                    End If
                Else
                    sAliq = "18"
                End If
                ' The layout query uses the rate and the selected supplier's CODIGO. The pages are
                ' fetched only when it returns rows, and that table is passed on to VerRetorno.
                oCmd.CommandText = CommandPreco.LayoutWs(sAliq, CStr(FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value))
                _oMsg.lblMSG.Text = "Verificando Configuração de Layout!"
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If oGenericReadSql.GenericReadSql(dTable, oCmd, "Campos", Nothing, True) AndAlso dTable.Rows.Count > 0 Then
                    _oMsg.lblMSG.Text = "Enviando Dados ao Fornecedor!"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    sPath = FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value
                    objAUX.AjeitaPath(sPath, "\")
                    ' Each page gets its own file: the DSC_ARQUIVO name without extension plus the
                    ' page number, so "preco.txt" gives "preco1.xml", "preco2.xml".
                    sPath = sPath & Path.GetFileNameWithoutExtension(FornecedorDataGridView.Rows(_iRow).Cells("DSC_ARQUIVO").Value) & "1" & ".xml"
                    sArquivo = FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value
                    objAUX.AjeitaPath(sArquivo, "\")
                    sArquivo = sArquivo & FornecedorDataGridView.Rows(_iRow).Cells("DSC_ARQUIVO").Value
                    If Not Directory.Exists(Path.GetDirectoryName(sArquivo)) Then Directory.CreateDirectory(Path.GetDirectoryName(sArquivo))
                    ' sArquivo is DSC_CAMINHO plus DSC_ARQUIVO; its folder is created if needed
                    ' and any old copy is deleted before the download.
                    If File.Exists(sArquivo) Then File.Delete(sArquivo)
                    wClient.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
                    sUser = FornecedorDataGridView.Rows(_iRow).Cells("DSC_ARQUIVO_FTP").Value
                    ' sUser holds the DSC_ARQUIVO_FTP cell, used as the address to post to. The
                    ' body is form-encoded and only the password value is URL-encoded.
                    sPassword = "cnpj_cpf=" & drEmpresa("NRO_CNPJ").ToString & "&senha=" & WebUtility.UrlEncode(Convert.ToString(FornecedorDataGridView.Rows(_iRow).Cells("PWD_ARQUIVO_FTP").Value)) & "&cnpj_sh=00000000000000&pagina=1"
                    sCommand.Clear()
                    sCommand.AppendLine(wClient.UploadString(sUser, sPassword))
                    ' VerRetorno checks page 1 only when the reply is non-empty and has no "HTML"
                    ' text; its False result ends WS with False.
                    If sCommand.ToString <> String.Empty AndAlso sCommand.ToString.IndexOf("HTML") < 0 AndAlso VerRetorno(sPath, sArquivo, sCommand, 1, dTable, sDebug) = False Then
                        Exit Function
                    End If
                    ' The page count is the text between "total_paginas": (16 characters) and
                    ' ,"total_itens" in the page 1 reply. For "total_paginas":3,"total_itens" the
                    ' loop fetches pages 2 and 3; a count of 1 skips it.
                    For iCont As Integer = 2 To CInt(sCommand.ToString.Substring(sCommand.ToString.IndexOf("""total_paginas"":") + 16, sCommand.ToString.IndexOf(",""total_itens""") - (sCommand.ToString.IndexOf("""total_paginas"":") + 16)))
                        _oMsg.lblMSG.Text = "Enviando Pagina " & iCont.ToString
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        sPath = FornecedorDataGridView.Rows(_iRow).Cells("DSC_CAMINHO").Value
                        objAUX.AjeitaPath(sPath, "\")
                        sPath = sPath & Path.GetFileNameWithoutExtension(FornecedorDataGridView.Rows(_iRow).Cells("DSC_ARQUIVO").Value) & iCont.ToString & ".xml"
                        ' Each page uses a fresh WebClient with the content type set again.
                        wClient.Dispose()
                        wClient = New WebClient
                        wClient.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
                        sUser = FornecedorDataGridView.Rows(_iRow).Cells("DSC_ARQUIVO_FTP").Value
                        sCommand.Clear()
                        sPassword = "cnpj_cpf=" & drEmpresa("NRO_CNPJ").ToString & "&senha=" & WebUtility.UrlEncode(Convert.ToString(FornecedorDataGridView.Rows(_iRow).Cells("PWD_ARQUIVO_FTP").Value)) & "&cnpj_sh=00000000000000&pagina=" & iCont
                        sCommand.AppendLine(wClient.UploadString(sUser, sPassword))
                        If VerRetorno(sPath, sArquivo, sCommand, iCont, dTable, sDebug) = False Then Exit Function
                    Next iCont
                End If
            End If
            WS = FtpExecuta()
        Catch ex As Exception
            ' The message is rethrown with "WS" and a line break in front, so the caller can tell
            ' where it came from.
            Throw New Exception("WS" & vbCrLf & ex.Message)
        Finally
            ' Runs on every exit path, early returns included.
            FechaShow(_oMsg)
            wClient.Dispose()
            oAliq.Dispose()
        End Try
    End Function
    Private Sub FormPre001_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape
                    ' Escape and F9 both leave the form.
                    Sair()
                Case Keys.F9
                    Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FornecedorDataGridView_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FornecedorDataGridView.KeyDown
        Dim oMsgBox As New SMessages
        Dim oResult As DialogResult = New DialogResult
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' The selected row index is stored for WS and the update methods.
                    _iRow = FornecedorDataGridView.CurrentRow.Index
                    ' The custom box relabels its buttons: No is Preço, OK is Promoção and Cancel
                    ' is Cancelar, with Preço as the default.
                    oResult = oMsgBox.SvMsgBox("Atenção", "Selecione uma Opção de Atualização ", MessageBoxIcon.Information, "No;OK;Cancel", "Preço;Promoção;Cancelar;", Me, Windows.Forms.DialogResult.No, ContentAlignment.MiddleCenter)
                    If oResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If oResult = Windows.Forms.DialogResult.No Then
                        Preco()
                    ElseIf oResult = Windows.Forms.DialogResult.OK Then
                        Promocao()
                    End If
                    ' Keeps Enter from reaching the grid, where it would move the current row
                    ' down. It is reached only after Preço or Promoção; Cancel leaves before it.
                    e.SuppressKeyPress = True
            End Select
        Catch ex As SqlException
            MessageBox.Show(ex.Message, "Erro Sql FornecedorDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FornecedorDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the alert even when Preco or Promocao throws. The list takes the keyboard back once the boxes
            ' it opened are closed, as Windows gives it back to the active window: Mono with no window manager left
            ' it with no control, and the list took no key.
            FechaShow(_oMsg)
            FornecedorDataGridView.Focus()
        End Try
    End Sub

    ' The grid is only read (EditProgrammatically, and nothing calls BeginEdit): Mono opens an editing box on a
    ' click on the current row all the same, which would take Enter from the grid's handler.
    Private Sub FornecedorDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles FornecedorDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

End Class
