''' <summary>
''' This form builds the report shown in rpvBMPO. On Load it shows a wait alert, reads the store row
''' (PsqLoja), turns strBMPO.sPeriodo and sAno into a date range (Periodo), and then loads the
''' movement rows (AlimentaDatatable). It binds those rows and six parameters to the local report.
''' Periodo must run before AlimentaDatatable, because the date parameters come from _sPeriodoI and
''' _sPeriodoF. The caller must set strBMPO, _bEstoque and _sTecnica before the form loads. If
''' either table comes back empty, the form shows a message, closes itself and clears bAchou.
''' </summary>
Public Class RelatBMPO

    ''' <summary>
    ''' Starts True and is set False only when Load finds no data, so the caller can read it after
    ''' showing the form.
    ''' </summary>
    Public bAchou As Boolean = True

    Dim _dtAux As DataTable
    Dim _dtLoja As DataTable
    Dim _dtMControl As DataTable
    ''' <summary>
    ''' _sPeriodoI and _sPeriodoF hold dd/MM/yyyy text built by Periodo, and _sPeriodo holds the
    ''' one-letter period code passed to the report. All three stay empty if the code matches no
    ''' case.
    ''' </summary>
    Dim _sPeriodoF As New String(String.Empty)
    Dim _sPeriodoI As New String(String.Empty)
    Dim _sPeriodo As New String(String.Empty)
    Public _sTecnica As New String(String.Empty)

    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oComando As New Conexao.GenericCommand
    Dim oData As New Auxiliares.Data
    Dim oShowAlert As Auxiliares.FrmShowAlert
    Dim rpds As New Microsoft.Reporting.WinForms.ReportDataSource
    ''' <summary>
    ''' Upper bound 5 gives six slots, one for each report parameter filled in Load.
    ''' </summary>
    Dim rpParams(5) As Microsoft.Reporting.WinForms.ReportParameter

    ''' <summary>
    ''' Captured when the form is created and used by PsqLoja. AlimentaDatatable instead reads
    ''' sCodLoja directly at call time.
    ''' </summary>
    Dim sLoja As String = Almevik.ProPublicas.sCodLoja
    Public strBMPO As EstruturaControlados.Relatorios

    ''' <summary>
    ''' Passed to AlimentaDatatable by Load, where it picks both the query variant and the merge
    ''' branch.
    ''' </summary>
    Public _bEstoque As Boolean

    ''' <summary>
    ''' Returns an empty table when the read fails or the first result table has no rows. The
    ''' command text uses the bEstoque argument, but the merge branch reads the _bEstoque field.
    ''' </summary>
    Protected Function AlimentaDatatable(ByVal bEstoque As Boolean) As DataTable
        Dim oResul As New DataTable
        Dim oDt As New DataTable
        Dim oDs As New DataSet
        Dim sTitulo As New String(String.Empty)
        Dim frmDat002 As New Almevik.FormDat002
        Dim drc() As DataRow = Nothing
        Try
            oResul = New DataTable
            oDt = New DataTable

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = ClassComandos.RelatBMPO(bEstoque)

            ' "N" is the value sTitulo holds before VarIni handles the BMPO/DATA key of ONLINE.INI
            ' in the current directory. Only a resulting "S", in any case, opens the date dialog.
            sTitulo = "N"
            Auxiliares.Publicas.objINI.VarIni("BMPO", "DATA", sTitulo, CurDir() & "\ONLINE.INI", "RW")
            With _oComando.Parameters
                .Clear()
                If sTitulo.ToUpper = "S" Then
                    frmDat002.ShowDialog(Me)
                    ' When the dialog reports _bF9, the range from Periodo is used. Otherwise the
                    ' dates typed in the dialog replace it.
                    If frmDat002._bF9 Then
                        .AddWithValue("@DTAMOVINICIAL", oData.CToS(_sPeriodoI) + " 00:00:00")
                        .AddWithValue("@DTAMOVFINAL", oData.CToS(_sPeriodoF) + " 23:59:59")
                    Else
                        .AddWithValue("@DTAMOVINICIAL", frmDat002.sDtInicio + " 00:00:00")
                        .AddWithValue("@DTAMOVFINAL", frmDat002.sDtFinal + " 23:59:59")
                    End If
                Else
                    ' The times make both days inclusive. For period T, the range runs from 01/07
                    ' 00:00:00 to 30/09 23:59:59 of sAno.
                    .AddWithValue("@DTAMOVINICIAL", oData.CToS(_sPeriodoI) + " 00:00:00")
                    .AddWithValue("@DTAMOVFINAL", oData.CToS(_sPeriodoF) + " 23:59:59")
                End If
                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
            End With

            If _oAdo.GenericReadSql(oDs, _oComando, "Movimentacao") Then
                ' Both branches depend on the first result table having rows. If it is empty, the
                ' result stays empty even when the second table has rows.
                If oDs.Tables(0).Rows.Count > 0 Then
                    If _bEstoque = False Then
                        oDt = oDs.Tables(0)
                    Else
                        ' oDt is the second result table itself, so ImportRow appends to it. For
                        ' example, if the second table holds products A and B and the first holds
                        ' B and C, the result is A, B (from the second table) and C.
                        oDt = oDs.Tables(1)

                        For iCont = 0 To oDs.Tables(0).Rows.Count - 1
                            drc = oDs.Tables(1).Select("COD_PRODUTO = '" & oDs.Tables(0).Rows(iCont)("COD_PRODUTO") & "'")
                            If drc Is Nothing OrElse drc.Count = 0 Then
                                oDt.ImportRow(oDs.Tables(0).Rows(iCont))
                            End If
                        Next
                    End If
                    oResul = oDt
                End If
            End If

        Catch ex As Exception
            ' Prefixes the message with the method name, so nested failures read as a chain of
            ' method names.
            Throw New Exception("AlimentaDatatable -" + vbCrLf + ex.Message)
        Finally
            ' Runs whether or not the dialog was shown, on success and on error.
            frmDat002.Dispose()
        End Try
        Return oResul
    End Function

    Private Sub FormBMPO_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            oShowAlert = New Auxiliares.FrmShowAlert()
            oShowAlert.lblMSG.Text = "Gerando Relatório..."
            oShowAlert.Show()
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' The store query runs first, and Periodo must fill the range before AlimentaDatatable
            ' reads it.
            _dtLoja = PsqLoja()
            Periodo()
            _dtMControl = New DataTable
            _dtMControl = AlimentaDatatable(_bEstoque)
            ' Both tables must have rows. PsqLoja and AlimentaDatatable return empty tables rather
            ' than Nothing when there is no data.
            If _dtMControl.Rows.Count > 0 AndAlso _dtLoja.Rows.Count > 0 Then
                rpvBMPO.LocalReport.DataSources.Clear()
                oShowAlert.BringToFront()
                oShowAlert.Dispose()
                rpvBMPO.Visible = True
                ' The data source name must match the dataset name in the report definition, or
                ' the report cannot bind the rows.
                rpds.Name = "dsEstControlado"
                rpds.Value = _dtMControl
                rpvBMPO.LocalReport.DataSources.Add(rpds)

                ' Only the first store row feeds the header parameters.
                With _dtLoja.Rows(0)
                    rpParams(0) = New Microsoft.Reporting.WinForms.ReportParameter("pEmpresa", .Item("DSC_RAZAO_SOCIAL").ToString, False)
                    rpParams(1) = New Microsoft.Reporting.WinForms.ReportParameter("pCNPJ", .Item("NRO_CNPJ").ToString, False)
                    rpParams(2) = New Microsoft.Reporting.WinForms.ReportParameter("pLicenca", .Item("NRO_LICENCA").ToString, False)
                    rpParams(3) = New Microsoft.Reporting.WinForms.ReportParameter("pAno", strBMPO.sAno, False)
                    rpParams(4) = New Microsoft.Reporting.WinForms.ReportParameter("pPeriodo", _sPeriodo, False)
                    rpParams(5) = New Microsoft.Reporting.WinForms.ReportParameter("sTecnico", _sTecnica, False)

                End With

                ' Every parameter name must exist in the report definition, or SetParameters
                ' fails.
                rpvBMPO.LocalReport.SetParameters(rpParams)
                rpvBMPO.RefreshReport()
            Else
                oShowAlert.Dispose()
                MessageBox.Show("Não Há Dados Para Gerar Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Close()
                bAchou = False
                Exit Sub
            End If
        Catch ex As Exception
            If oShowAlert IsNot Nothing Then oShowAlert.Dispose()
            Throw New Exception("FormBMPO_Load -" + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps P to January–March, S to April–June, T to July–September, Q to October–December and A
    ''' to the whole year, all of sAno. For example, "S" gives 01/04 to 30/06 of sAno.
    ''' </summary>
    Protected Sub Periodo()
        Try
            Select Case strBMPO.sPeriodo
                Case Is = "P"
                    _sPeriodoI = "01/01/" + strBMPO.sAno
                    _sPeriodoF = "31/03/" + strBMPO.sAno
                    _sPeriodo = "P"
                Case Is = "S"
                    _sPeriodoI = "01/04/" + strBMPO.sAno
                    _sPeriodoF = "30/06/" + strBMPO.sAno
                    _sPeriodo = "S"
                Case Is = "T"
                    _sPeriodoI = "01/07/" + strBMPO.sAno
                    _sPeriodoF = "30/09/" + strBMPO.sAno
                    _sPeriodo = "T"
                Case Is = "Q"
                    _sPeriodoI = "01/10/" + strBMPO.sAno
                    _sPeriodoF = "31/12/" + strBMPO.sAno
                    _sPeriodo = "Q"
                Case Is = "A"
                    _sPeriodoI = "01/01/" + strBMPO.sAno
                    _sPeriodoF = "31/12/" + strBMPO.sAno
                    _sPeriodo = "A"
            End Select
        Catch ex As Exception
            Throw New Exception("Periodo -" + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty table when the read fails or finds no row for sLoja.
    ''' </summary>
    Protected Function PsqLoja() As DataTable
        Dim oResul As New DataTable
        Dim oDt As New DataTable
        Try
            oResul = New DataTable
            oDt = New DataTable

            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = ClassComandos.PsqLoja(sLoja)

            If _oAdo.GenericReadSql(oDt, _oComando) Then
                If oDt.Rows.Count > 0 Then
                    oResul = oDt
                End If
            End If

        Catch ex As Exception
            Throw New Exception("PsqLoja -" + vbCrLf + ex.Message)
        End Try
        Return oResul
    End Function

End Class
