' Shows a product communication report in a maximized window, using data chosen by settings the
' caller puts in the public fields before the form loads. On load, _sTipo picks the route: "C" and
' "P" both run Relatorio with a status flag, and "T" runs CarregaRel, which builds its own query
' from the selection rows in _dtSel or takes every product of the chosen stores when _bTodos is
' set. Both routes bind the result table to the ReportViewer under the name "Dados" and pass a
' generation date parameter. If the query fails or returns no rows, they show a notice and close
' the form. Errors from either route come back to the load handler, which shows them in a message
' box.
Imports System.Windows.Forms
Imports Microsoft.Reporting.WinForms

Public Class FormComunica
    ''' <summary>
    ''' When True, CarregaRel ignores _dtSel and lists all products of the selected stores, ordered
    ''' by description only.
    ''' </summary>
    Public _bTodos As Boolean = False
    Public _dtSel As New DataTable
    ''' <summary>
    ''' Store codes to report on; when empty, both report routes fall back to the current global
    ''' store code.
    ''' </summary>
    Public _arrLoja As New ArrayList
    ''' <summary>
    ''' Report route: "C", "P" or "T"; empty is treated as "T" on load, and any other value loads no
    ''' report.
    ''' </summary>
    Public _sTipo As New String(String.Empty)

    Private _oData As New Auxiliares.Data
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand

#Region "FORMULÁRIO"
    ''' <summary>
    ''' Both report routes rethrow their errors with a prefix, so this handler is where they finally
    ''' surface.
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, _
                           e As System.EventArgs) Handles MyBase.Load
        Try
            ' The command must have its connection before either report route runs its query.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            Me.WindowState = FormWindowState.Maximized

            If _sTipo = String.Empty Then
                _sTipo = "T"
            End If

            Select Case _sTipo
                Case "C"
                    ' "C" asks Comunicacao for status "S" and "P" for status "N"; both use the
                    ' same report binding.
                    Relatorio("S")
                Case "P"
                    Relatorio("N")
                Case "T"
                    CarregaRel()
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "CARREGA REL"
    ''' <summary>
    ''' Builds one OR-joined filter from every row of _dtSel, restricts it to the selected stores
    ''' and feeds the result to the viewer.
    ''' </summary>
    Private Sub CarregaRel()
        Dim p As New Almevik.ProPublicas.PadraoSelecao
        Dim sCommand As New String(String.Empty)
        Dim sCommand1 As New String(String.Empty)
        Dim sCodloja As New String(String.Empty)
        ' Saved because the selection loop below overwrites the global store code; the Finally
        ' block restores it whatever happens.
        Dim sLojaAtual As String = Almevik.ProPublicas.sCodLoja

        Dim dtData As New DataTable

        Dim reportParameters(0) As ReportParameter
        Dim dataSource As New ReportDataSource

        Try
            ' Builds a quoted, comma-separated list for the IN clause, e.g. stores 01 and 03 give
            ' '01','03'.
            If _arrLoja.Count > 0 Then
                sCodloja = String.Empty
                For i = 0 To _arrLoja.Count - 1
                    sCodloja = sCodloja & "'" & _arrLoja.Item(i) & "'"
                    If i < _arrLoja.Count - 1 Then
                        sCodloja = sCodloja & ","
                    End If
                Next
            Else
                sCodloja = "'" & Almevik.ProPublicas.sCodLoja & "'"
            End If

            If _bTodos Then
                sCommand1 = LandeZaOn.Dados & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " TB_PRODUTO_ESTOQUE.COD_LOJA IN (" & sCodloja & ") " & vbNewLine & _
                            " ORDER BY DSC_PRODUTO "
            Else
                For i = 0 To _dtSel.Rows.Count - 1
                    p = New Almevik.ProPublicas.PadraoSelecao
                    With _dtSel
                        ' These columns are assigned without ToString, so each row must hold
                        ' values that convert to p's field types, or the conversion error ends the
                        ' report.
                        p.dDias = .Rows(i)("NRO_DIA")
                        p.sEstDe = .Rows(i)("ESTOQUE_DE")
                        p.sEstAte = .Rows(i)("ESTOQUE_ATE")
                        p.dPrecode = .Rows(i)("PRECO_DE")
                        p.dPrecoate = .Rows(i)("PRECO_ATE")
                        p.dEmb = .Rows(i)("QTA_EMBALAGEM")
                        p.dMin = .Rows(i)("ESTOQUE_MINIMO")
                        p.dValoripi = .Rows(i)("VALOR_IPI")
                        p.cCurva = .Rows(i)("CURVA").ToString
                        p.sDescricaode = .Rows(i)("DESCRICAO_DE").ToString
                        p.sDescricaoate = .Rows(i)("DESCRICAO_ATE").ToString
                        p.sSubstancia = .Rows(i)("COD_SUBSTANCIA").ToString
                        p.sFabricante = .Rows(i)("COD_FABRICANTE").ToString
                        p.sFornecedor = .Rows(i)("COD_FORNECEDOR").ToString
                        p.sLinha = .Rows(i)("COD_LINHA").ToString
                        p.sAtributo1 = .Rows(i)("COD_ATRIBUTO_1").ToString
                        p.sAtributo2 = .Rows(i)("COD_ATRIBUTO_2").ToString
                        p.sCurvaqtd = .Rows(i)("CURVA_ABCQ").ToString
                        p.sCurvavalor = .Rows(i)("CURVA_ABCV").ToString
                        p.sKit = .Rows(i)("FLAG_KIT").ToString
                        p.sTipo = .Rows(i)("COD_TIPO_PRODUTO").ToString
                        p.sEndereco = .Rows(i)("COD_ENDERECO_PRODUTO").ToString
                        p.sGrupo = .Rows(i)("COD_GRUPO_PRODUTO").ToString
                        p.sClassificacao = .Rows(i)("COD_CLASSIFICACAO").ToString
                        p.sTributacao = .Rows(i)("COD_TRIBUTACAO").ToString
                        p.sTributacaoporcentagen = .Rows(i)("PER_TRIBUTACAO").ToString
                        p.sSituacao = .Rows(i)("COD_SITUACAO").ToString

                        ' A blank or DBNull status becomes "A", since DBNull.ToString gives an
                        ' empty string.
                        If .Rows(i)("FLAG_STATUS").ToString = String.Empty Then
                            p.sStatus = "A"
                        Else
                            p.sStatus = .Rows(i)("FLAG_STATUS").ToString
                        End If

                        p.sVencimento = .Rows(i)("DTA_VENCIMENTO").ToString
                        p.iRankingqtdde = .Rows(i)("RANKING_QDE").ToString
                        p.iRankingqtdate = .Rows(i)("RANKING_QATE")
                        p.dRankingvalorde = .Rows(i)("RANKING_VDE").ToString
                        p.dRankingvalorate = .Rows(i)("RANKING_VATE").ToString
                        p.sMenorque = .Rows(i)("MENOR_QUE").ToString
                        p.sMaiorque = .Rows(i)("MAIOR_QUE").ToString
                        p.sPrecode = .Rows(i)("DTA_PRECODE").ToString
                        p.sPrecoate = .Rows(i)("DTA_PRECOATE").ToString
                        ' Each selection row carries its own store, set globally while its clause
                        ' is built and reset in Finally.
                        Almevik.ProPublicas.sCodLoja = .Rows(i)("COD_LOJA").ToString
                        p.sVendade = .Rows(i)("VENDA_DE").ToString
                        p.sVendaate = .Rows(i)("VENDA_ATE").ToString
                        p.sCodPromo = .Rows(i)("COD_PROMOCAO").ToString
                        p.sPbm = .Rows(i)("COD_PBM").ToString

                        ' Only an exact "S" turns these flags on; any other value or a null leaves
                        ' them False.
                        p.bVenda = (.Rows(i)("FLG_VENDAS").ToString = "S")
                        p.bOrcamento = (.Rows(i)("FLG_ORCAMENTOS").ToString = "S")

                    End With
                    sCommand = String.Empty
                    ' The code relies on RetornaSelecao filling sCommand with a clause for p.
                    ' Every "WHERE" in it is removed so the clause can be nested. For two rows the
                    ' result is "(a) OR " followed by "(b)".
                    Almevik.StringConexao.RetornaSelecao(sCommand, p, False)
                    sCommand1 = sCommand1 & "(" & sCommand.Replace("WHERE", "") & ")"
                    If i < _dtSel.Rows.Count - 1 Then
                        sCommand1 = sCommand1 & " OR " & vbNewLine
                    End If
                Next
                sCommand = sCommand1
                sCommand1 = LandeZaOn.Dados & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " TB_PRODUTO_ESTOQUE.COD_LOJA IN (" & sCodloja & ") " & vbNewLine
                ' With no selection rows the OR list stays empty, and only the store filter
                ' applies.
                If sCommand <> String.Empty Then
                    sCommand1 = sCommand1 & " AND ( " & sCommand & " )" & vbNewLine
                End If

                ' In this branch stores are listed by name before product description, unlike the
                ' _bTodos order.
                sCommand1 = sCommand1 & " ORDER BY TB_EMPRESAS.DSC_LOJA, TB_PRODUTO_BASICO.DSC_PRODUTO "
            End If

            If sCommand1 <> String.Empty Then
                _oComando.CommandText = sCommand1

                ' The report is shown only if the read succeeds and returns at least one row;
                ' otherwise the user is told there is nothing to show.
                If _oAdo.GenericReadSql(dtData, _oComando, "Dados", Nothing, True) AndAlso dtData.Rows.Count > 0 Then
                    ' The generation date comes from the company record's billing date, formatted
                    ' by DToC.
                    reportParameters(0) = New ReportParameter("dtGeracao", _oData.DToC(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))))
                    ' The data source name must match the dataset name in the report definition.
                    ' The binding source stands between the report and the table, and gets the
                    ' table on the next lines.
                    dataSource.Value = DadosBindingSource
                    dataSource.Name = "Dados"
                    ComunicacaoReportViewer.Name = "Dados"
                    DadosBindingSource.DataSource = dtData

                    Me.ComunicacaoReportViewer.LocalReport.DataSources.Add(dataSource)

                    If reportParameters IsNot Nothing Then
                        ComunicacaoReportViewer.LocalReport.SetParameters(reportParameters)
                    End If

                    ' RefreshReport renders the report after the data source and parameters are in
                    ' place.
                    ComunicacaoReportViewer.RefreshReport()
                Else
                    MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Closing from here runs while the form is still loading, so the user gets
                    ' only the notice.
                    Call SAIR()
                End If
            Else
                MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call SAIR()
            End If

        Catch ex As Exception
            ' The original message is kept, and the prefix shows which route failed when the load
            ' handler displays it.
            Throw New Exception("CarregaRel - " & vbNewLine & ex.Message)
        Finally
            Almevik.ProPublicas.sCodLoja = sLojaAtual
        End Try
    End Sub
#End Region

#Region "RELATORIO"
    ''' <summary>
    ''' Asks Comunicacao for a query from the store list and sStatus, then binds the result the same
    ''' way as CarregaRel.
    ''' </summary>
    Private Sub Relatorio(sStatus As String)
        Dim dtData As New DataTable
        Dim reportParameters(0) As ReportParameter
        Dim dataSource As New ReportDataSource

        Try

            Dim i As Integer
            Dim sCodloja As String

            ' Builds the same quoted store list as CarregaRel, falling back to the global store
            ' code.
            If _arrLoja.Count > 0 Then
                sCodloja = String.Empty
                For i = 0 To _arrLoja.Count - 1
                    sCodloja = sCodloja & "'" & _arrLoja.Item(i) & "'"
                    If i < _arrLoja.Count - 1 Then
                        sCodloja = sCodloja & ","
                    End If
                Next
            Else
                sCodloja = "'" & Almevik.ProPublicas.sCodLoja & "'"
            End If

            _oComando.CommandText = LandeZaOn.Comunicacao(sCodloja, sStatus)

            If _oAdo.GenericReadSql(dtData, _oComando, "Dados", Nothing, True) AndAlso dtData.Rows.Count > 0 Then
                reportParameters(0) = New ReportParameter("dtGeracao", _oData.DToC(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))))
                dataSource.Value = DadosBindingSource
                dataSource.Name = "Dados"
                ComunicacaoReportViewer.Name = "Dados"
                DadosBindingSource.DataSource = dtData

                Me.ComunicacaoReportViewer.LocalReport.DataSources.Add(dataSource)

                If reportParameters IsNot Nothing Then
                    ComunicacaoReportViewer.LocalReport.SetParameters(reportParameters)
                End If

                ComunicacaoReportViewer.RefreshReport()
            Else
                MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call SAIR()
            End If

        Catch ex As Exception
            ' Rethrown with a prefix for the load handler to show.
            Throw New Exception("Erro Relatorio" & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region

#Region "SAIR"
    ''' <summary>
    ''' Closes the form, showing any error from Close in a message box instead of passing it on.
    ''' </summary>
    Private Sub SAIR()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
