' Produces a plain-text supplier list report from a one-row report menu grid. On load the shared
' command gets its connection and the grid gets its single "Lista" row. Pressing Enter on that row
' opens FormLinha, runs the query built by StringConexao.For001 into dtFornecedores, and passes
' the table to For001, which writes the file and hands its path to Auxiliares.SReport.EnvImp. The
' progress window oMsg, the stream fFile, sPath and sImp are form fields shared by the report
' methods.
Imports System.IO
Imports Auxiliares.Publicas
Imports Almevik
Public Class FormImprime
    ''' <summary>
    ''' The "Lista" row is added first, so its index 0 is what Rel.Lista is compared against in
    ''' KeyDown; any exception is swallowed, leaving the grid as far as it got.
    ''' </summary>
    Private Sub Desenhar()
        Try
            RelDataGridView.Columns.Add("Nome", "Relatório")
            RelDataGridView.Columns("Nome").Visible = True
            RelDataGridView.Columns("Nome").Width = 340
            RelDataGridView.Rows.Add("Lista")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Members are grid row indexes, so a new report row must be added in Desenhar at the position
    ''' its member gives here.
    ''' </summary>
    Public Enum Rel
        Lista = 0
    End Enum

    Public sCodPro As String = String.Empty
    Public sCodLoja As String = String.Empty
    Public bPessoas As Boolean = False
    Dim frmLinha As New FormLinha
    Public oSele As New ProPublicas.PadraoSelecao
    Private oComando As New Conexao.GenericCommand
    Dim oAdo As New Conexao.ADOSeven.GenericSql
    Dim dtFornecedores As New DataTable
    Dim sImp As String = String.Empty
    Dim sPath As String = String.Empty
    Dim sAux As String = String.Empty
    Dim oGrava As New Auxiliares.SFiles
    Dim fFile As FileStream
    Dim oData As New Auxiliares.Data
    Dim oMsg As New Auxiliares.FrmShowAlert
    Dim oSelecao As New ProPublicas.PadraoSelecao

    Private Sub FormImprime_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The command needs its connection before any Enter press runs a query, so it is set
            ' on load ahead of drawing the grid.
            oComando.Connection = Conexao.GenericCommand.GenericConnection
            Desenhar()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormImprime_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Timer1.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormImprime_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' A new selection dialog is created only when Enter starts the Lista report, and it is
        ' disposed in the Finally below.
        Dim frmLinha As FormLinha = Nothing
        Try
            Select Case e.KeyCode
                Case Keys.F9, Keys.Escape
                    Me.Close()
                Case Keys.Enter
                    oMsg = New Auxiliares.FrmShowAlert
                    dtFornecedores = New DataTable()
                    Dim iRow As Integer = RelDataGridView.CurrentCell.RowIndex
                    ' Only row 0 starts a report; Enter on any other row does nothing beyond
                    ' suppressing the key.
                    If iRow = Rel.Lista Then
                        frmLinha = New FormLinha
                        ' bPessoas False sends type "F" to the dialog and True sends "O";
                        ' sCodLinha is read only after the modal dialog closes.
                        If Not bPessoas Then
                            frmLinha.sTipo = "F"
                        Else
                            frmLinha.sTipo = "O"
                        End If
                        frmLinha.ShowDialog()
                        oComando.CommandText = StringConexao.For001(frmLinha.sCodLinha)
                        ' The command is a form field reused on every Enter press, so leftover
                        ' parameters are cleared; For001 runs only when GenericReadSql returns
                        ' True.
                        oComando.Parameters.Clear()
                        If oAdo.GenericReadSql(dtFornecedores, oComando, "FORNECEDOR", Nothing, True) Then
                            For001(dtFornecedores)
                        End If
                    End If
                    ' Marks Enter as handled so the key press is not passed on to the focused
                    ' control.
                    e.SuppressKeyPress = True
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ' FechaShow gets whatever oMsg refers to now, which after a report is the progress
            ' window created in For001.
            Auxiliares.Auxiliar.FechaShow(oMsg)
            If Not frmLinha Is Nothing Then
                frmLinha.Dispose()
            End If
        End Try
    End Sub

    Private Sub For001(ByVal dtFornecedor As DataTable)
        Try
            Application.DoEvents()
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Gerando Relatório..."
            oMsg.Show(Me)
            oMsg.Refresh()
            sImp = "CLI001"
            ' The file is FOR001 plus ProPublicas.sUser in the current directory, e.g. user ABC
            ' gives FOR001ABC.TXT; an earlier file is deleted so the report starts empty.
            sPath = CurDir() & "\" & "FOR001" & ProPublicas.sUser & ".TXT"
            If File.Exists(sPath) Then
                File.Delete(sPath)
            End If
            oGrava.CriarArquivo(sPath, fFile, 5000)
            ' The four header lines carry the CAB= prefix and each ends in CRLF, setting them
            ' apart from the data lines below.
            sAux = "CAB=APOTHEKE" '****cabecalho pequeno
            oGrava.AddText(fFile, sAux & vbCrLf)
            sAux = "CAB=RELATÓRIO LISTA DE FORNECEDORES           >FOR001<           " & "DATA DA GERAÇÃO " & oData.DToC(Date.Now)
            oGrava.AddText(fFile, sAux & vbCrLf)
            sAux = String.Empty
            sAux = "CAB=___________________________________________________________________________________________"
            oGrava.AddText(fFile, sAux & vbCrLf)
            sAux = String.Empty
            sAux = "CAB=T CODIGO  DESCRIÇÃO                                TELEFONE     CONT/ESPEC.               S"
            oGrava.AddText(fFile, sAux & vbCrLf)
            For i As Integer = 0 To dtFornecedor.Rows.Count - 1
                ' The counter shows the zero-based row against the last index, so 10 rows display
                ' 0 de 9 through 9 de 9.
                oMsg.lblMSG.Text = "Fornecedores " & i & " de " & (dtFornecedor.Rows.Count - 1)
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()
                ' Fields go through objSTR.PadR with widths 1, 7, 40, 3, 8, 25 and 1, each
                ' followed by one space, so a row whose fields fill their widths spans 92
                ' characters; a field equal to "?" is written as blanks of its width.
                sAux = objSTR.PadR(Trim(dtFornecedor.Rows(i)("cod_TIPO_fabricante")), 1, " ") & Space(1)
                sAux += objSTR.PadR(Trim(dtFornecedor.Rows(i)("cod_fabricante")), 7, " ") & Space(1)
                If dtFornecedor.Rows(i)("dsc_fantasia") = "?" Then
                    sAux += objSTR.PadR("", 40, " ") & Space(1)
                Else
                    sAux += objSTR.PadR(dtFornecedor.Rows(i)("dsc_fantasia"), 40, " ") & Space(1)
                End If
                If dtFornecedor.Rows(i)("ddd_telefone") = "?" Then
                    sAux += objSTR.PadR("", 3, " ") & Space(1)
                Else
                    sAux += objSTR.PadR(dtFornecedor.Rows(i)("ddd_telefone"), 3, " ") & Space(1)
                End If
                If dtFornecedor.Rows(i)("nro_telefone") = "?" Then
                    sAux += objSTR.PadR("", 8, " ") & Space(1)
                Else
                    sAux += objSTR.PadR(dtFornecedor.Rows(i)("nro_telefone"), 8, " ") & Space(1)
                End If
                If dtFornecedor.Rows(i)("dsc_especialista") = "?" Then
                    sAux += objSTR.PadR("", 25, " ") & Space(1)
                Else
                    sAux += objSTR.PadR(dtFornecedor.Rows(i)("dsc_especialista"), 25, " ") & Space(1)
                End If
                If dtFornecedor.Rows(i)("status_fabricante") = "?" Then
                    sAux += objSTR.PadR("", 1, " ") & Space(1)
                Else
                    sAux += objSTR.PadR(dtFornecedor.Rows(i)("status_fabricante"), 1, " ") & Space(1)
                End If
                ' Every row but the last ends with CRLF, so the file has no trailing empty line;
                ' with no rows the file holds only the header lines.
                If i < dtFornecedor.Rows.Count - 1 Then
                    oGrava.AddText(fFile, sAux & vbCrLf)
                Else
                    If i = dtFornecedor.Rows.Count - 1 Then
                        oGrava.AddText(fFile, sAux)
                    End If
                End If
            Next
            ' The stream is closed before EnvImp so the finished file is complete on disk when its
            ' path is handed over with sImp and this form.
            fFile.Close()
            Auxiliares.Auxiliar.FechaShow(oMsg)
            Auxiliares.SReport.EnvImp("Relatório Gerado Com Sucesso !", sImp, sPath, Me, "")
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro For001",
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs after an exception too, so a failure while writing rows still releases the
            ' file.
            If Not fFile Is Nothing Then
                fFile.Close()
            End If
            Auxiliares.Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a header block to FOR002 plus ProPublicas.sUser in the current directory and closes
    ''' it; the output does not depend on cTipo, no data rows are written and nothing is sent to
    ''' EnvImp.
    ''' </summary>
    Private Sub For002(ByVal cTipo As Char)
        Dim dtRelatorio As New DataTable
        Dim sAux As String = String.Empty
        Try
            Application.DoEvents()
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Gerando Relatório..."
            oMsg.Show(Me)
            oMsg.Refresh()
            sImp = "CLI001"
            sPath = CurDir() & "\" & "FOR002" & ProPublicas.sUser & ".TXT"
            If File.Exists(sPath) Then
                File.Delete(sPath)
            End If
            oGrava.CriarArquivo(sPath, fFile, 5000)
            Select Case cTipo.ToString.ToUpper
                Case "Q"

                Case "A"


            End Select

            ' The header lines are joined into one string with CRLF between them, and the last is
            ' followed on the same line by 100 dashes from objSTR.PadL; the comment below shows a
            ' column layout for data lines.
            sAux = "CAB=APOTHEKE" & vbCrLf &
                    "CAB=RELATÓRIO LISTA DE FORNECEDORES           >FOR001<           " & "DATA DA GERAÇÃO " & oData.DToC(Date.Now) &
                    vbCrLf &
                    "CAB=___________________________________________________________________________________________" & vbCrLf &
                    "CAB=   DATA       NOTA      PEDIDO     VALOR BRUTO IMPOSTO DESCONTO VALOR LIQUIDO MERCADORIAS VENCIMENTO" & objSTR.PadL("-", 100, "-")
            ' 99/99/9999 999999999 999999999   999.999,99 999.999,99 999.999,99  999.999,99   999.999,99 99/99/9999
            oGrava.AddText(fFile, sAux & vbCrLf)
            If Not fFile Is Nothing Then
                fFile.Close()
            End If
            Exit Sub

        Catch ex As Exception
            ' The stream is closed here as well because this method has no Finally block.
            If Not fFile Is Nothing Then
                fFile.Close()
            End If
            MessageBox.Show(Me, ex.Message, "Erro For002",
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
