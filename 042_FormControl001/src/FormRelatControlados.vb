' Shows a report of controlled products in a ReportViewer, filtered by status, ordering and store.
' The caller sets sStatus, cOrder and arrRelLoja before the form loads. On load the form builds a
' quoted store list, and AlimentaDatatable fills _dt with the query from
' comandoControlados.RelatControlado. The table is then bound as data source dsControl, with the
' status passed as parameter pStatus. An alert window shows progress, and when no rows come back
' the form warns and closes itself.
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports System.Data.SqlClient
Imports Almevik.ProPublicas
Imports Microsoft.Reporting.WinForms

Public Class FormRelatControlados

#Region "Variaveis Publicas"
    ''' <summary>
    ''' "S" selects active records and any other value selects inactive ones; Load overwrites this
    ''' field with the label ATIVAS or INATIVAS.
    ''' </summary>
    Public sStatus As String = String.Empty
    Public cOrder As Char = vbNullChar
    ''' <summary>
    ''' These store codes are read only when bMultiloja is set, and each one becomes a quoted item
    ''' in the store filter.
    ''' </summary>
    Public arrRelLoja As New ArrayList
#End Region

#Region "Variaveis Privadas"
    Private oShowAlert As Auxiliares.FrmShowAlert
    Private dtCon As New DataTable
#End Region

#Region "Variáveis Locais"
    Private _dt As New DataTable
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private rpds As New ReportDataSource
#End Region

#Region "Minhas Funções"
    ''' <summary>
    ''' Replaces _dt with a fresh table before reading, so a failed query leaves it empty and Load
    ''' takes the no-data path instead of showing earlier rows.
    ''' </summary>
    Protected Sub AlimentaDatatable(ByVal cOrder As String, ByVal sStatus As String, Optional ByVal sLoja As String = "")

        Try

            _dt = New DataTable
            _oComando = New GenericCommand
            _oComando.Connection = GenericConnection

            _oComando.CommandText = comandoControlados.RelatControlado(cOrder, sStatus, sLoja)

            'Executa a leitura do ado
            _oAdo.GenericReadSql(_dt, _oComando, False, Nothing, True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AlimentaDatatable", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

    Private Sub FormRelatControlados_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim arrParametros(0) As ReportParameter
            Dim sCodLoja As String = String.Empty

            _oComando.Connection = GenericCommand.GenericConnection

            'exibe tela informando geracao do relatorio 
            Me.oShowAlert = New Auxiliares.FrmShowAlert()

            Me.oShowAlert.lblMSG.Text = "Gerando Relatório..."
            Me.oShowAlert.Show()
            Me.oShowAlert.lblMSG.Refresh()

            Me.oShowAlert.Refresh()

            ' Builds a comma-separated list of quoted codes, so arrRelLoja holding 01 and 02 gives
            ' '01','02'; otherwise the single current store code 05 gives '05'.
            If bMultiloja Then
                For i As Integer = 0 To arrRelLoja.Count - 1
                    If sCodLoja <> String.Empty Then
                        sCodLoja = sCodLoja + ","
                    End If
                    sCodLoja = sCodLoja & ("'" & arrRelLoja(i) & "'")
                Next
            Else
                sCodLoja = "'" & Almevik.ProPublicas.sCodLoja & "'"
            End If

            AlimentaDatatable(cOrder, sStatus, sCodLoja)
            ' gera objeto datatable com os dados da query e alimenta o relatorio

            dtCon = New DataTable

            ' dtCon refers to the same table object as _dt, not a copy.
            dtCon = _dt

            If dtCon.Rows.Count > 0 Then

                rpvControlados.LocalReport.DataSources.Clear()

                Me.oShowAlert.BringToFront()
                ' Only advances the counter text once per row; the rows themselves are not
                ' touched.
                For pro = 0 To (dtCon.Rows.Count - 1)
                    'gera tela alerta
                    Me.oShowAlert.lblMSG.Text = "Produto " & (pro + 1) & " de " & dtCon.Rows.Count
                    Me.oShowAlert.lblMSG.Refresh()
                    Me.oShowAlert.Refresh()
                Next
                'fecha tela informando geracao do relatorio
                Me.oShowAlert.Close()

                rpvControlados.Visible = True

                ' This name must match the dataset name in the report definition, or the viewer
                ' finds no data to show.
                rpds.Name = "dsControl"
                rpds.Value = dtCon

                If sStatus = "S" Then
                    sStatus = "ATIVAS"
                Else
                    sStatus = "INATIVAS"
                End If
                'alimenta o report viewer
                rpvControlados.LocalReport.DataSources.Clear()
                rpvControlados.LocalReport.DataSources.Add(rpds)

                arrParametros(0) = New ReportParameter("pStatus", sStatus, False)
                rpvControlados.LocalReport.SetParameters(arrParametros)

                rpvControlados.RefreshReport()
            Else
                Me.oShowAlert.Close()
                MessageBox.Show("Não Há Dados Para Gerar Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Close()
            End If


            rpvControlados.RefreshReport()

        Catch ex As Exception
            ' The alert may not exist yet if the failure came before it was created, or it may
            ' already be closed.
            If Me.oShowAlert IsNot Nothing AndAlso Not Me.oShowAlert.IsDisposed Then
                Me.oShowAlert.Close()
            End If
            MessageBox.Show(ex.Message, "Erro FormRelatControlados_Load", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
        End Try

        rpvControlados.RefreshReport()
    End Sub

    Private Sub FormRelatControlados_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' 27 is the key code for Escape.
            If e.KeyValue = 27 Then
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormRelatControlados_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
