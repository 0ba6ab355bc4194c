' Builds a monthly notification report for one store in a report viewer. On Load the form shows a
' progress alert and then queries three things in order: the store record, the movement rows for
' the month, year, book and list the caller set, and the technical responsible pharmacist. Each of
' the three results must have at least one row, or the form shows a warning and stops. Otherwise
' the movement table becomes the dsNotificacao data source, and ten parameters are filled from the
' first store and pharmacist rows. The queries share the _oComando and _oAdo fields, and every
' method rethrows errors prefixed with its name.
Imports Estoque_Controlado.EstruturaControlados
Imports Conexao
Imports Almevik
Imports Auxiliares

Public Class RelatNotificao

    ''' <summary>
    ''' When non-empty this becomes pLivro; when empty, _sLista is shown instead.
    ''' </summary>
    Public sLivro As New String(String.Empty)
    ''' <summary>
    ''' Set by the caller before the form loads. It is read by position, with the year in characters
    ''' 1-4 and the month in characters 5-6.
    ''' </summary>
    Public sData As New String(String.Empty)
    Public _sLista As New String(String.Empty)
    Public bAchou As Boolean = True

    Private _oAdo As New ADOSeven.GenericSql
    Private _oComando As New GenericCommand
    Private _dtNotif As New DataTable
    Private _dtAux As New DataTable
    Private _dtLoja As New DataTable
    Private _dtRT As New DataTable
    Private oData As New Data
    ''' <summary>
    ''' The store code is captured when the form is constructed, but AlimentaResponsavel compares
    ''' against the current ProPublicas.sCodLoja rather than this copy.
    ''' </summary>
    Private _sLoja As String = ProPublicas.sCodLoja
    Private oShowAlert As FrmShowAlert
    ''' <summary>
    ''' Ten slots, indexes 0 to 9, all of which the Load handler fills before calling SetParameters.
    ''' </summary>
    Private rpParams(9) As Microsoft.Reporting.WinForms.ReportParameter
    Private rpds As New Microsoft.Reporting.WinForms.ReportDataSource
    ''' <summary>
    ''' _mes and _ano are derived from sData in AlimentaDatatable and reused by Load for pMes and
    ''' pAno. With an empty sData they stay empty.
    ''' </summary>
    Private _mes As New String(String.Empty)
    Private _ano As New String(String.Empty)

    Sub New()
        InitializeComponent()
    End Sub

    Protected Function AlimentaDatatable() As DataTable

        Dim dt As New DataTable
        Dim dtAux As New DataTable
        Try
            dtAux = New DataTable
            dt = New DataTable

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection

            ' Mid is 1-based. For an sData made of a four-digit year followed by 07, _ano gets the
            ' year and _mes gets 07, which SelMes later turns into JULHO.
            If Not String.IsNullOrEmpty(sData) Then
                _mes = Mid(sData, 5, 2)
                _ano = Mid(sData, 1, 4)
            End If

            _oComando.CommandText = ClassComandos.RelatNotificacao(_sLoja, _mes, _ano, sLivro, _sLista)

            ' A successful read with rows is returned as is. If GenericReadSql returns False, dt
            ' stays the empty table and Load reports no movement.
            If _oAdo.GenericReadSql(dtAux, _oComando) Then
                If dtAux.Rows.Count > 0 Then
                    dt = dtAux
                Else
                    ' With zero rows, a single placeholder row is built so the report still has
                    ' data. Its 15 values follow DesenhaDatatable's column order, with the
                    ' formatted sData in both date columns and zeros in the two quantity columns.
                    dt = DesenhaDatatable()
                    dt.Rows.Add(oData.SToC(sData), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, _
                                String.Empty, String.Empty, String.Empty, String.Empty, oData.SToC(sData), String.Empty, _
                                String.Empty, 0, 0)
                End If
            End If
        Catch ex As Exception

            Throw New Exception("AlimentaDatatable -" & vbNewLine & ex.Message)

        End Try


        Return dt
    End Function

    Protected Function AlimentaEstabelecimento() As DataTable

        Dim dt As New DataTable
        Dim dtAux As New DataTable
        Try
            dtAux = New DataTable
            dt = New DataTable

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.PsqLoja(_sLoja)
            ' Returns the store rows, or an empty table when the read fails or finds nothing; Load
            ' checks that case first.
            If _oAdo.GenericReadSql(dtAux, _oComando) Then
                If dtAux.Rows.Count > 0 Then
                    dt = dtAux
                End If
            End If

        Catch ex As Exception

            Throw New Exception("AlimentaEstabelecimento -" & vbNewLine & ex.Message)

        End Try
        Return dt
    End Function

    Protected Function AlimentaResponsavel() As DataTable
        Dim dt As New DataTable
        Dim dtAux As New DataTable
        Try

            dt = New DataTable

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.ListaFarmaceutico(_sLoja, String.Empty, True)
            If _oAdo.GenericReadSql(dtAux, _oComando, "Farmaceutico") Then
                If dtAux.Rows.Count > 0 Then
                    ' Clone copies the columns only, so dt starts empty and receives just the
                    ' matching rows.
                    dt = dtAux.Clone

                    ' Each pharmacist row carries a ';'-separated list of store codes in
                    ' DSC_LOJAS. The inner loop runs as many times as Occurs returns for ';' and
                    ' asks RetString for positions 1 to n. Whenever a position equals the current
                    ' store code, the row is imported, so a code listed twice imports the same row
                    ' twice.
                    For i2 As Integer = 0 To dtAux.Rows.Count - 1
                        For i3 As Integer = 0 To Publicas.objSTR.Occurs(dtAux.Rows(i2)("DSC_LOJAS").ToString, ";") - 1

                            If Publicas.objSTR.RetString(dtAux.Rows(i2)("DSC_LOJAS").ToString, ";", i3 + 1) = ProPublicas.sCodLoja Then
                                dt.ImportRow(dtAux.Rows(i2))
                            End If

                        Next

                    Next
                    ' Two or more matches ask the user to pick one. With zero or one match, only
                    ' the rows linked to this store are returned.
                    If dt.Rows.Count > 1 Then

                        dt = PsqResponsavelTec(dt)
                    End If
                Else
                    ' When there are no pharmacist rows at all, this warns and returns the empty
                    ' dt, which Load then rejects with its own message.
                    MessageBox.Show("Verifique o Cadastro Do Responsável Para Esta Loja !", _
                                                 "Atenção", _
                                                 MessageBoxButtons.OK, _
                                                 MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception

            Throw New Exception("AlimentaResponsavel -" & vbNewLine & ex.Message)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Builds the empty schema for the placeholder row. Columns.Add with only a name creates String
    ''' columns, so the zeros added by AlimentaDatatable are stored as text. Column order matters
    ''' because rows are added by position.
    ''' </summary>
    Protected Function DesenhaDatatable() As DataTable

        Dim dt As DataTable
        Try
            dt = New DataTable
            With dt
                .Columns.Add("DTA_MOVIMENTACAO")
                .Columns.Add("COD_DCB")
                .Columns.Add("DSC_SUBSTANCIA")
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("DSC_APRESENTACAO")
                .Columns.Add("DSC_LISTA")
                .Columns.Add("COD_RECEITUARIO")
                .Columns.Add("COD_TIPO_LIVRO")
                .Columns.Add("DSC_NOTIFICACAO")
                .Columns.Add("DTA_RECEITA")
                .Columns.Add("NRO_CRM")
                .Columns.Add("DSC_FANTASIA")
                .Columns.Add("QTD_RECEITA")
                .Columns.Add("QTD_PEDIDO")
            End With

        Catch ex As Exception

            Throw New Exception("DesenhaDatatable -" & vbNewLine & ex.Message)
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Shows the FormBrowseRT picker modally over the candidate rows and returns only the rows
    ''' whose COD_USUARIO_SISTEMA equals the picked code. An empty pick warns and returns an empty
    ''' table, which Load treats as having no responsible. CopyToDataTable throws when the filter
    ''' matches nothing, and that error is rethrown with this method's name.
    ''' </summary>
    Protected Function PsqResponsavelTec(ByRef dtAux As DataTable) As DataTable

        Dim oPsqLoja As New FormBrowseRT
        Dim sCod As String = String.Empty
        Dim dt As DataTable

        Try

            dt = New DataTable
            If dtAux.Rows.Count > 0 Then
                oPsqLoja._dtPesq = dtAux
                oPsqLoja.Size = New System.Drawing.Size(410, 350)
                oPsqLoja.DGBrowseRT.Size = New System.Drawing.Size(410, 350)

                oPsqLoja.Text = "Responsavel Técnico"

                oPsqLoja.ShowDialog()

                sCod = oPsqLoja._sResult
                If Not String.IsNullOrEmpty(sCod) Then

                    dt = dtAux.Select("COD_USUARIO_SISTEMA ='" & sCod & "'").CopyToDataTable

                Else
                    MessageBox.Show("Selecione o Responsável Técnico  !", _
                                                "Atenção", _
                                                MessageBoxButtons.OK, _
                                                MessageBoxIcon.Warning)


                End If

            End If
            Return dt

        Catch ex As Exception
            Throw New Exception("PsqResponsavelTec -" & vbNewLine & ex.Message)
        Finally
            ' Close and Dispose run whether the pick succeeded or threw.
            oPsqLoja.Close()
            oPsqLoja.Dispose()
        End Try
    End Function

    Private Sub RelatNotificacoes_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Dim EmProcessamento As Boolean = False
            Dim dtResp As New DataTable
            Dim dtMov As New DataTable
            oShowAlert = New FrmShowAlert()
            oShowAlert.lblMSG.Text = "Gerando Relatório..."
            oShowAlert.Show()
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            ' All three lookups run before any check, so the pharmacist picker can appear even
            ' when the store or the movement is missing.
            Dim dt As DataTable = AlimentaEstabelecimento()
            dtMov = AlimentaDatatable()
            dtResp = AlimentaResponsavel()

            ' Each failed check returns early, and the Finally block still disposes the alert.
            If dt.Rows.Count = 0 Then
                MessageBox.Show("Não Há Loja Cadastrada!", _
                           "Atenção", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Exclamation)
                Return
            End If

            If dtMov.Rows.Count = 0 Then
                MessageBox.Show("Não Há Movimentacação Para Essa Loja !", _
                           "Atenção", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Exclamation)
                Return
            End If


            If dtResp.Rows.Count = 0 Then
                MessageBox.Show("Não Há Responsável Técnico Para o Estabelecimento ,Verifique !", _
                           "Atenção", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Exclamation)
                Return
            End If
            EmProcessamento = True

            If EmProcessamento Then
                rpvNotificacoes.LocalReport.DataSources.Clear()
                oShowAlert.BringToFront()
                ' The alert is closed before the viewer is made visible and the report is
                ' rendered.
                oShowAlert.Close()
                rpvNotificacoes.Visible = True

                rpds.Name = "dsNotificacao"
                rpds.Value = dtMov
                rpvNotificacoes.LocalReport.DataSources.Clear()
                rpvNotificacoes.LocalReport.DataSources.Add(rpds)
                ' A book value takes precedence; with an empty sLivro, the list text fills pLivro.
                If sLivro <> String.Empty Then
                    rpParams(0) = New Microsoft.Reporting.WinForms.ReportParameter("pLivro", sLivro)
                Else
                    rpParams(0) = New Microsoft.Reporting.WinForms.ReportParameter("pLivro", _sLista)
                End If
                ' Store fields come from the first row of dt. Pharmacist fields come from the
                ' first row of dtResp, which after the picker holds the rows for the picked code.
                rpParams(1) = New Microsoft.Reporting.WinForms.ReportParameter("pEstabelecimento", dt(0)("DSC_RAZAO_SOCIAL").ToString)
                rpParams(2) = New Microsoft.Reporting.WinForms.ReportParameter("pEndereco", dt(0)("DSC_ENDERECO").ToString)
                rpParams(3) = New Microsoft.Reporting.WinForms.ReportParameter("pNumero", dt(0)("NRO_IMOVEL").ToString)
                rpParams(4) = New Microsoft.Reporting.WinForms.ReportParameter("pLicenca", dt(0)("NRO_LICENCA").ToString)
                ' pMes is the month name from SelMes, while pAno is the raw year text.
                rpParams(5) = New Microsoft.Reporting.WinForms.ReportParameter("pMes", SelMes(_mes))
                rpParams(6) = New Microsoft.Reporting.WinForms.ReportParameter("pAno", _ano)
                rpParams(7) = New Microsoft.Reporting.WinForms.ReportParameter("pFarmaceutico", dtResp(0)("DSC_USUARIO_SISTEMA").ToString)
                rpParams(8) = New Microsoft.Reporting.WinForms.ReportParameter("pCrf", dtResp(0)("CRF").ToString)
                rpParams(9) = New Microsoft.Reporting.WinForms.ReportParameter("pCNPJ", dt(0)("NRO_CNPJ").ToString)
                rpvNotificacoes.LocalReport.SetParameters(rpParams)
                rpvNotificacoes.RefreshReport()

            Else
                MessageBox.Show("Não Há Dados Para Gerar o Relatório !", _
                         "Atenção", _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Exclamation)

                Me.Close()
            End If
        Catch ex As Exception
            Throw New Exception("RelatNotificacoes_Load -" & vbNewLine & ex.Message)
        Finally
            oShowAlert.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Maps a two-digit month string to its upper-case Portuguese name. Only 01 to 12 with the
    ''' leading zero match, so 7, 13 or an empty string yield an empty name.
    ''' </summary>
    Protected Function SelMes(ByRef mes As String) As String
        Dim sMes As String
        Try

            Select Case mes
                Case "01"
                    sMes = "JANEIRO"
                Case "02"
                    sMes = "FEVEREIRO"
                Case "03"
                    sMes = "MARÇO"
                Case "04"
                    sMes = "ABRIL"
                Case "05"
                    sMes = "MAIO"
                Case "06"
                    sMes = "JUNHO"
                Case "07"
                    sMes = "JULHO"
                Case "08"
                    sMes = "AGOSTO"
                Case "09"
                    sMes = "SETEMBRO"
                Case "10"
                    sMes = "OUTUBRO"
                Case "11"
                    sMes = "NOVEMBRO"
                Case "12"
                    sMes = "DEZEMBRO"
                Case Else
                    sMes = ""

            End Select

            Return sMes
        Catch ex As Exception
            Throw New Exception("SelMes -" & vbNewLine & ex.Message)
        End Try
    End Function
End Class
