' Builds a monthly controlled-stock movement report for the current store and shows it in a local
' report viewer. On load, PsqLoja fetches the store's registration data, Periodo turns the month
' code and year in strBMPO into first and last day strings, AlimentaDatatable queries the
' movements between them, and FormataData names the month for the header. Periodo has to run
' before AlimentaDatatable and FormataData, since both read _sPeriodoI and _sPeriodoF. When either
' query returns no rows the user is told, the form closes and bAchou is set to False.
Imports System.Data.SqlClient
Imports Conexao
Imports Microsoft.Reporting
Imports Microsoft.Reporting.WinForms
Imports Auxiliares
Imports Almevik
Public Class RelatBMPO_Mensal

    Private _dtAux As New DataTable
    Private _dtLoja As New DataTable
    Private _dtMControl As New DataTable
    Private _oAdo As New ADOSeven.GenericSql
    Private _oComando As New GenericCommand
    Private oData As New Auxiliares.Data
    Private oShowAlert As FrmShowAlert
    Private rpds As New ReportDataSource
    ''' <summary>
    ''' Taken from ProPublicas.sCodLoja when the form is created; PsqLoja uses this field while
    ''' AlimentaDatatable reads ProPublicas.sCodLoja directly.
    ''' </summary>
    Private _sLoja As String = ProPublicas.sCodLoja
    ''' <summary>
    ''' Both period strings are filled by Periodo as dd/mm/yyyy text and stay empty until then.
    ''' </summary>
    Private _sPeriodoF As String = String.Empty
    Private _sPeriodoI As String = String.Empty
    Private sPeriodo As String = String.Empty
    Public _sTecnica As String = String.Empty
    Public strBMPO As EstruturaControlados.Relatorios
    ''' <summary>
    ''' Six slots, indexes 0 to 5, one for each parameter set in the load handler.
    ''' </summary>
    Private rpParams(5) As ReportParameter
    ''' <summary>
    ''' Stays True unless the load finds no data, so the caller can read it after showing the form
    ''' to learn whether a report was produced.
    ''' </summary>
    Public bAchou As Boolean = True

#Region "Funções"
    Public Shared Function AnoBissexto(iAno As Integer) As Boolean
        Try
            ' Gregorian rule: 2000 is divisible by 400 and so leap, 1900 is divisible by 100 but
            ' not by 400 and so not leap, and 2024, divisible by 4 only, is leap.
            Return ((iAno Mod 4 = 0) AndAlso (iAno Mod 100 <> 0)) Or (iAno Mod 400 = 0)
        Catch ex As Exception
            Throw New Exception("AnoBissexto" + vbCrLf + ex.Message)
        End Try
    End Function

    Protected Function AlimentaDatatable() As DataTable
        Dim dtR As New DataTable
        Try

            _dtAux = New DataTable
            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.RelatBMPOMensal()
            With _oComando.Parameters
                .Clear()
                ' Start of the first day and end of the last day bound the query, so movements at
                ' any time on both edge dates are included.
                .AddWithValue("@DTAMOVINICIAL", oData.CToS(_sPeriodoI) & " 00:00:00")
                .AddWithValue("@DTAMOVFINAL", oData.CToS(_sPeriodoF) & " 23:59:59")
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
            End With
            ' When the read fails or finds nothing, dtR stays a new empty table rather than
            ' Nothing, so callers can test Rows.Count without a null check.
            If (_oAdo.GenericReadSql(_dtAux, _oComando, False) AndAlso _dtAux.Rows.Count > 0) Then
                dtR = _dtAux
            End If
        Catch ex As Exception
            Throw New Exception("AlimentaDatatable -" + vbCrLf + ex.Message)
        Finally

        End Try
        Return dtR
    End Function

    Protected Function FormataData() As String
        Dim strMes As String = String.Empty
        Dim dtDataTeste As New Date
        Dim dfDateTimeFormats As New Globalization.CultureInfo("pt-BR")
        Dim dtfi As Globalization.DateTimeFormatInfo = dfDateTimeFormats.DateTimeFormat
        Dim arrData As String() = New String(2) {}


        Try
            ' Reads _sPeriodoI as day/month/year: "01/03/" plus the year gives month 3, which
            ' pt-BR names "março" and title case turns into "Março". If Periodo set nothing, the
            ' split yields one element and indexing arrData(2) fails.
            arrData = _sPeriodoI.ToString().Split("/"c)
            dtDataTeste = New Date(Convert.ToInt32(arrData(2)), Convert.ToInt32(arrData(1)), Convert.ToInt32(arrData(0)))
            strMes = dfDateTimeFormats.TextInfo.ToTitleCase(dtfi.GetMonthName(dtDataTeste.Month))
        Catch ex As Exception
            Throw New Exception("FormataData -" + vbCrLf + ex.Message)
        Finally


        End Try
        Return strMes
    End Function
    Protected Sub Periodo()

        Try
            ' A month code that matches no case leaves both period strings as they were, which is
            ' empty on first use.
            Select Case strBMPO.sPeriodo
                Case "JA"    'Janeiro
                    _sPeriodoI = "01/01/" + strBMPO.sAno
                    _sPeriodoF = "31/01/" + strBMPO.sAno
                Case "FV"  'Fevereiro 
                    ' CInt fails on a non-numeric year; otherwise the leap test picks 29 or 28 as
                    ' the last day of February.
                    If (AnoBissexto(CInt(strBMPO.sAno))) Then
                        _sPeriodoI = "01/02/" + strBMPO.sAno
                        _sPeriodoF = "29/02/" + strBMPO.sAno

                    Else
                        _sPeriodoI = "01/02/" + strBMPO.sAno
                        _sPeriodoF = "28/02/" + strBMPO.sAno
                    End If
                Case "MR"  'Março
                    _sPeriodoI = "01/03/" + strBMPO.sAno
                    _sPeriodoF = "31/03/" + strBMPO.sAno
                Case "AB"  'Abril
                    _sPeriodoI = "01/04/" + strBMPO.sAno
                    _sPeriodoF = "30/04/" + strBMPO.sAno
                Case "MA"  'Maio
                    _sPeriodoI = "01/05/" + strBMPO.sAno
                    _sPeriodoF = "31/05/" + strBMPO.sAno
                Case "JN"  'Junho
                    _sPeriodoI = "01/06/" + strBMPO.sAno
                    _sPeriodoF = "30/06/" + strBMPO.sAno
                Case "JL" 'Julho
                    _sPeriodoI = "01/07/" + strBMPO.sAno
                    _sPeriodoF = "31/07/" + strBMPO.sAno
                Case "AG"  'Agosto
                    _sPeriodoI = "01/08/" + strBMPO.sAno
                    _sPeriodoF = "31/08/" + strBMPO.sAno
                Case "SE"  'Setembro
                    _sPeriodoI = "01/09/" + strBMPO.sAno
                    _sPeriodoF = "30/09/" + strBMPO.sAno
                Case "OT"  'Outubro
                    _sPeriodoI = "01/10/" + strBMPO.sAno
                    _sPeriodoF = "31/10/" + strBMPO.sAno
                Case "NV"  'Novembro
                    _sPeriodoI = "01/11/" + strBMPO.sAno
                    _sPeriodoF = "30/11/" + strBMPO.sAno
                Case "DZ"  'Dezembro
                    _sPeriodoI = "01/12/" + strBMPO.sAno
                    _sPeriodoF = "31/12/" + strBMPO.sAno
            End Select
        Catch ex As Exception
            Throw New Exception("Periodo -" + vbCrLf + ex.Message)
        End Try

    End Sub

    Protected Function PsqLoja() As DataTable
        Dim dtR As New DataTable
        Dim dtAux As New DataTable
        Try
            dtAux = New DataTable
            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.PsqLoja(_sLoja)
            ' Same convention as AlimentaDatatable: an empty table comes back when the store is
            ' not found or the read fails.
            If _oAdo.GenericReadSql(dtAux, _oComando, False) AndAlso dtAux.Rows.Count > 0 Then
                dtR = dtAux
            End If
        Catch ex As Exception
            Throw New Exception("PsqLoja -" + vbCrLf + ex.Message)
        End Try
        Return dtR
    End Function
#End Region
    Private Sub RelatBMPO_Mensal_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            oShowAlert = New FrmShowAlert()
            With oShowAlert
                .lblMSG.Text = "Gerando Relatório..."
                .Show()
                .lblMSG.Refresh()
                .Refresh()
            End With
            _dtLoja = PsqLoja()
            Periodo()
            _dtMControl = New DataTable
            _dtMControl = AlimentaDatatable()
            ' Both tables need rows: the header parameters read row 0 of _dtLoja, and _dtMControl
            ' feeds the report body.
            If (_dtMControl.Rows.Count > 0 AndAlso _dtLoja.Rows.Count > 0) Then
                rpvBMPOMensal.LocalReport.DataSources.Clear()
                oShowAlert.BringToFront()
                oShowAlert.Dispose()
                rpvBMPOMensal.Visible = True
                With rpds
                    ' This name has to match the dataset name in the report definition, or the
                    ' viewer cannot bind the rows.
                    .Name = "dsEstControlado"
                    .Value = _dtMControl
                End With
                rpvBMPOMensal.LocalReport.DataSources.Clear()
                rpvBMPOMensal.LocalReport.DataSources.Add(rpds)
                With _dtLoja.Rows(0)
                    ' The third argument marks each parameter as hidden from the viewer's
                    ' parameter prompt.
                    rpParams(0) = New ReportParameter("pEmpresa", .Item("DSC_RAZAO_SOCIAL").ToString(), False)
                    rpParams(1) = New ReportParameter("pCNPJ", .Item("NRO_CNPJ").ToString(), False)
                    rpParams(2) = New ReportParameter("pLicenca", .Item("NRO_LICENCA").ToString(), False)
                    rpParams(3) = New ReportParameter("pAno", strBMPO.sAno, False)
                    rpParams(4) = New ReportParameter("pMes", FormataData(), False)
                    rpParams(5) = New ReportParameter("sTecnico", _sTecnica, False)
                End With
                rpvBMPOMensal.LocalReport.SetParameters(rpParams)
                rpvBMPOMensal.RefreshReport()
            Else
                oShowAlert.Dispose()
                MessageBox.Show("Não Há Dados Para Gerar Relatório ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Close is requested from within Load, and bAchou is then cleared so the caller
                ' can tell no report was shown.
                Close()
                bAchou = False
            End If

        Catch ex As Exception
            Throw New Exception("RelatBMPO_Mensal_Load -" + vbCrLf + ex.Message)
        End Try

    End Sub


End Class
