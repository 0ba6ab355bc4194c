' Loads a store's invoice rows, lets the user pick one, and returns the choice through the Shared
' _drRetorno together with the bSair flag. Load reads sNota and sTipo to build the query. A single
' matching row is returned at once without showing the grid. Several rows fill the grid, where
' Enter maps the current grid row back to its DataTable row and Escape cancels.
Imports Conexao
Imports Auxiliares
Imports System.Windows.Forms
Public Class FormRetorno
    Public Shared sNota As String = String.Empty
    Public dtNota As New DataTable
    ''' <summary>
    ''' Being Shared, this outlives each form instance, so Load resets it to Nothing before querying
    ''' to keep an earlier pick from leaking into this one.
    ''' </summary>
    Public Shared _drRetorno As DataRow
    ''' <summary>
    ''' True after Enter or a single automatic hit, false after Escape or a failed read; read it
    ''' together with _drRetorno after the form closes.
    ''' </summary>
    Public bSair As Boolean = False

    Private strSQL As String
    Private oComando As New GenericCommand
    Private oAdo As New ADOSeven.GenericSql
    Private oData As New Auxiliares.Data

    Public sTipo As String

    Private Sub Desenhar()
        Try
            ' Clearing first keeps a repeated call from adding duplicate columns; the column names
            ' set here are the keys the Enter handler reads back.
            NotaDataGridView.Columns.Clear()
            With NotaDataGridView
                .Columns.Add("Nota", "Nº  Nota")
                .Columns.Item("Nota").Width = 122

                .Columns.Add("Descricao", "Descrição")
                .Columns.Item("Descricao").Width = 300

                .Columns.Add("CnpjCPF", "CNPJ/CPF")
                .Columns.Item("CnpjCPF").Width = 120

                .Columns.Add("Data", "Data")
                .Columns.Item("Data").Width = 100
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RetornoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _drRetorno = Nothing
            With oComando
                .Connection = GenericCommand.GenericConnection
                With .Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", FormSped001._sCodLoja)
                    .AddWithValue("@NRONOTA", sNota)
                End With
                ' An empty sNota picks the unfiltered query variant; @NRONOTA is still added
                ' either way, whichever text SelectNota returns.
                If sNota = String.Empty Then
                    .CommandText = CommandSped.SelectNota(False, sTipo)
                Else
                    .CommandText = CommandSped.SelectNota(True, sTipo)
                End If
                dtNota = New DataTable
                ' A False return from the read is treated as "not found" and closes the form with
                ' bSair False.
                If oAdo.GenericReadSql(dtNota, oComando, "Nota", Nothing, True) Then
                    If dtNota.Rows.Count > 0 Then
                        ' Exactly one row is returned straight from Load by closing the form, so
                        ' the user never sees the grid.
                        If dtNota.Rows.Count = 1 Then
                            _drRetorno = dtNota.Rows(0)
                            Sair(True)
                        Else
                            Desenhar()
                            If dtNota.Rows.Count > 0 Then
                                For iCont As Integer = 0 To dtNota.Rows.Count - 1
                                    ' Cells hold strings, and the date passes through DToC, so the
                                    ' Enter lookup has to apply the same conversions to compare
                                    ' equal.
                                    NotaDataGridView.Rows.Add(New Object() {dtNota.Rows(iCont).Item("NRO_NOTA").ToString,
                                                                            dtNota.Rows(iCont).Item("DESCRICAO").ToString,
                                                                            dtNota.Rows(iCont).Item("NRO_CNPJ").ToString,
                                                                            oData.DToC(dtNota.Rows(iCont).Item("DTA_HRA_NOTA").ToString)})
                                Next
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show(Me, "Nota Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Sair(False)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "RetornoForm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair(ByVal bAux As Boolean)
        Try
            ' The flag is set before Close so it already holds the outcome when the caller resumes
            ' after the form closes.
            bSair = bAux
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub NotaDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaDataGridView.KeyDown
        Dim iPos As Integer = -1
        Try
            If e.KeyValue = Keys.Enter Then
                For iCont As Integer = 0 To dtNota.Rows.Count - 1
                    ' Number, formatted date and CNPJ must all match, since the same note number
                    ' can appear on several rows, such as two issuers; the first full match wins.
                    If dtNota.Rows(iCont).Item("NRO_NOTA").ToString = NotaDataGridView.Rows(NotaDataGridView.CurrentRow.Index).Cells("Nota").Value AndAlso
                       oData.DToC(dtNota.Rows(iCont).Item("DTA_HRA_NOTA").ToString) = NotaDataGridView.Rows(NotaDataGridView.CurrentRow.Index).Cells("Data").Value AndAlso
                       dtNota.Rows(iCont).Item("NRO_CNPJ").ToString = NotaDataGridView.Rows(NotaDataGridView.CurrentRow.Index).Cells("CnpjCPF").Value Then
                        iPos = iCont
                        Exit For
                    End If
                Next
                ' With no match the form still closes with bSair True but _drRetorno Nothing, so a
                ' caller has to check both.
                If iPos >= 0 Then
                    _drRetorno = dtNota.Rows(iPos)
                Else
                    _drRetorno = Nothing
                End If
                Sair(True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "NotaDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RetornoForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Escape closes with bSair False, leaving _drRetorno as Load reset it.
            If e.KeyValue = Keys.Escape Then
                Sair(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "RetornoForm_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
