' Shows the occurrence log rows for one related code, store and occurrence type, and lets the user
' purge the older ones. The caller fills the public filter fields before the form loads. The Load
' handler then sets the connection, builds the grid columns and fills the grid from a read query.
' The cleanup button runs a DELETE through the same command object, records the cleanup as a new
' occurrence and reloads the grid. Selecting a row copies its hidden details into a text box that
' ignores typing.
Imports System.Windows.Forms
Imports Auxiliares.Auxiliar
Public Class FormOcor001
    ''' <summary>
    ''' Related code, store and type are public so the caller can set them before the form loads.
    ''' Both the read query and the DELETE filter on all three.
    ''' </summary>
    Public sCodProd As String = New String(String.Empty)
    Public sCodLoja As String = New String(String.Empty)
    Public cTipo As Char
    ''' <summary>
    ''' One command object serves both Carregar and the cleanup. Each use replaces its CommandText
    ''' and clears its Parameters first.
    ''' </summary>
    Private oComando As New Conexao.GenericCommand
    Private oAdo As New Conexao.ADOSeven.GenericSql
    Private dtOcor As New DataTable
    Private oData As New Auxiliares.Data
    ''' <summary>
    ''' The cleanup creates a new alert each time, so this field always refers to the most recent
    ''' one.
    ''' </summary>
    Private oMsg As New Auxiliares.FrmShowAlert

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error,
                                    MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub LimpezaButton_Click(sender As Object, e As EventArgs) Handles LimpezaButton.Click
        ' Stays at its default value unless drEmpresa is present. In that case the DELETE is not
        ' run at all.
        Dim dData As Date = New Date()

        Try
            ' Purging is offered only while the grid has rows. Carregar closes the form when it
            ' finds none.
            If OcorDataGridView.Rows.Count > 0 Then
                If MessageBox.Show("Confirma Excluir Logs  " & vbCrLf & "Definitivamente do Banco de Dados ?", "Atenção", _
                                     MessageBoxButtons.YesNo, MessageBoxIcon.Warning, _
                                    MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    oMsg = New Auxiliares.FrmShowAlert
                    oMsg.lblMSG.Text = "Aguarde, Efetuando Limpeza do Banco..."
                    oMsg.lblMSG.Refresh()
                    oMsg.Show(Me)
                    oMsg.Refresh()

                    If Not Auxiliares.Publicas.drEmpresa Is Nothing Then
                        ' The cutoff is the billing date moved back by NRO_DIAS_BACKUP days. With
                        ' 30 backup days, AddDays(-30) gives a day 30 days earlier, and rows dated
                        ' on or before it match the DELETE.
                        dData = oData.SToD(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")).AddDays((Convert.ToInt32(Auxiliares.Publicas.drEmpresa("NRO_DIAS_BACKUP")) * (-1)))
                        oComando.CommandText = "DELETE TB_OCORRENCIA " &
                                             " WHERE  COD_TIPO_OCORRENCIA = @TIPO " &
                                             " AND COD_RELACIONADO = @CODRELAC " &
                                             " AND COD_LOJA = @LOJA " &
                                             " AND DTA_OCORRENCIA <= @DATA "
                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@tipo", cTipo)
                            .AddWithValue("@CODRELAC", sCodProd)
                            .AddWithValue("@LOJA", sCodLoja)
                            ' The cutoff is passed in DToS form, matching how the billing date is
                            ' read back with SToD.
                            .AddWithValue("@data", oData.DToS(dData))

                        End With

                        If oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            '----------------------------------------------------------------------------------------------------
                            '          Insere Ocorrencia
                            '----------------------------------------------------------------------------------------------------
                            Conexao.Util.Registra_Ocor(" Usuário " & ProPublicas.sUser,
                                               "Efetuou Limpeza de Ocorrência (" & Me.OcorDataGridView.Rows(0).Cells("DSC_TIPO_OCORRENCIA").Value & ") ",
                                               Trim(oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")).ToString),
                                               Trim(Auxiliares.Publicas.drEmpresa("COD_LOJA").ToString),
                                               "L", Trim(sCodProd), ProPublicas.sUser)
                            ' Reloading comes after Registra_Ocor because the log text reads the
                            ' type description from grid row 0, and Carregar clears the grid. If
                            ' the purge removed every row, Carregar shows its notice and closes
                            ' the form.
                            Carregar()
                        End If
                    End If
                    ' Runs whether or not the DELETE succeeded, so the wait alert never stays open
                    ' on the normal path.
                    Auxiliares.Auxiliar.FechaShow(Me.oMsg)

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Also closes the alert when an exception is thrown between showing it and the normal
            ' close.
            Auxiliares.Auxiliar.FechaShow(Me.oMsg)
        End Try
    End Sub

    Private Sub FormPro005_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dsResult As New DataTable
        Dim sPath As String = String.Empty

        Try
            '*******************************************************
            'Path
            '******************************************************
            If IO.File.Exists(CurDir() & "\debug.ini") Then
                Auxiliares.Publicas.objINI.VarIni("Geral", "Path", sPath, CurDir() & "\debug.ini", "R")
            End If
            If sPath = String.Empty Then
                sPath = CurDir()
            End If
            ' The connection must be assigned before Carregar executes the shared command.
            oComando.Connection = Conexao.GenericCommand.GenericConnection
            ' Columns must exist before Carregar, because Rows.Add fills cells by position.
            Desenhar()
            Carregar()
            OcorDataGridView.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The column order here must match the value order in Carregar's Rows.Add. Every column except
    ''' the date is hidden but still holds values for the detail text and the cleanup log.
    ''' Exceptions are swallowed.
    ''' </summary>
    Private Sub Desenhar()
        Try
            With Me.OcorDataGridView
                .Columns.Add("DTA_OCORRENCIA", "Data")
                .Columns.Add("COD_LOJA", "Loja")
                .Columns.Add("COD_RELACIONADO", "Codigo")
                .Columns.Add("COD_OCORRENCIA", "Numero")
                .Columns.Add("DSC_OCORRENCIA", "Ocorrencia")
                .Columns.Add("DSC_TIPO_OCORRENCIA", "Tipo")
                .Columns.Add("COD_USUARIO", "Usuário")
                .Columns("COD_LOJA").Visible = False
                .Columns("COD_RELACIONADO").Visible = False
                .Columns("COD_OCORRENCIA").Visible = False
                .Columns("DSC_OCORRENCIA").Visible = False
                .Columns("DSC_TIPO_OCORRENCIA").Visible = False
                .Columns("DTA_OCORRENCIA").Width = 160
                .Columns("DTA_OCORRENCIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("COD_USUARIO").Visible = False
            End With

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Carregar()
        Try
            ' Clearing first keeps repeated calls after a cleanup from appending duplicate rows.
            OcorDataGridView.Rows.Clear()
            dtOcor = New DataTable

            oComando.CommandText = StringConexao.Ocorrencia_Alteracao

            With oComando.Parameters
                .Clear()
                .AddWithValue("@tipo", cTipo)
                .AddWithValue("@CODRELAC", sCodProd)
                .AddWithValue("@LOJA", sCodLoja)
            End With

            dtOcor = New DataTable
            ' AndAlso skips the row count when the read fails, so a failed read and an empty
            ' result both take the Else branch.
            If oAdo.GenericReadSql(dtOcor, oComando, "Ocorrencia") AndAlso dtOcor.Rows.Count > 0 Then

                For iLin As Int32 = 0 To dtOcor.Rows.Count - 1
                    ' Only the date is reformatted, with DToCT. The other fields are copied as
                    ' they are, in the column order built by Desenhar.
                    OcorDataGridView.Rows.Add(oData.DToCT(dtOcor.Rows(iLin)("DTA_OCORRENCIA")),
                                              dtOcor.Rows(iLin)("COD_LOJA"),
                                              dtOcor.Rows(iLin)("COD_RELACIONADO"),
                                              dtOcor.Rows(iLin)("COD_OCORRENCIA"),
                                              dtOcor.Rows(iLin)("DSC_OCORRENCIA"),
                                              dtOcor.Rows(iLin)("DSC_TIPO_OCORRENCIA"),
                                              dtOcor.Rows(iLin)("COD_USUARIO"))
                    ' The grid was cleared above, so the grid row index equals the DataTable row
                    ' index.
                    OcorDataGridView.Rows(iLin).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                Next
            Else
                MessageBox.Show(Me, "Não Há Ocorrência Para o Produto " & Me.sCodProd & " .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ' With nothing to show, the form closes itself through the same path as the F9
                ' button.
                Me.F9Button_Click(New Object, New EventArgs)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Carregar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DescricaoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DescricaoTextBox.KeyDown
        ' Paired with the KeyPress handler below, this swallows all keyboard input, so the
        ' description box can be read but not typed into.
        e.Handled = True
    End Sub

    Private Sub DescricaoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DescricaoTextBox.KeyPress
        Try
            e.Handled = True

        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormPro005_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only F9 (key value 120) does anything. It closes the form like the F9 button; every
            ' other listed key is a no-op.
            Select Case e.KeyValue
                Case 112 : ' F1
                Case 113 : ' F2
                Case 114 : ' F3
                Case 115 : ' F4
                Case 116 : ' F5
                Case 117 : ' F6
                Case 118 : ' F7
                Case 119 : ' F8
                Case 120 : ' F9
                    Call F9Button_Click(sender, New EventArgs)
                Case 121 : ' F10
            End Select

        Catch ex As Exception
        End Try
    End Sub
    Private Sub OcorDataGridView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OcorDataGridView.CurrentCellChanged
        Try
            ' CurrentRow can be Nothing while the grid is being cleared. The exception that raises
            ' is swallowed, so the text box keeps its previous text.
            DescricaoTextBox.Text = "Loja: " & OcorDataGridView.CurrentRow.Cells("COD_LOJA").Value &
                             " Usuário: " & OcorDataGridView.CurrentRow.Cells("COD_USUARIO").Value & vbCrLf &
                             OcorDataGridView.CurrentRow.Cells("DSC_OCORRENCIA").Value
        Catch ex As Exception
        End Try
    End Sub
End Class
