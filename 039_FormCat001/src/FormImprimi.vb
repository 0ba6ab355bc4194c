' Lists a store's inventory catalogs in a grid and, when the user presses Enter on one, builds a
' fixed-width text report for it and hands the file to SReport.EnvImp. Load runs Pesquisa, which
' queries inventories for _sCodLoja and fills the grid through Desenhar and Preencher; hidden
' cells then carry each row's page, catalog number and type code. The Enter handler loads that
' catalog's products into _dsProduto and calls Imprimir, which picks one of three text builders
' from _sTipo, writes the result to a per-user file and sends it on. All queries share one
' GenericCommand whose text and parameters are replaced before each read, and a FrmShowAlert in
' _oMsg shows progress during each step.
Imports System.ComponentModel
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
''' <summary>
''' Form whose public fields must hold the store, inventory and filter values before Load, because
''' Load runs Pesquisa with them straight away.
''' </summary>
Public Class FormImprimi

    ''' <summary>
    ''' Values mirror the order in which Desenhar adds the grid columns, so DTA_INVENTARIO is index
    ''' 6, the hidden column the Data header click sorts on.
    ''' </summary>
    Public Enum Colunas
        DESCRICAO
        TIPO_INVENTARIO
        DATA_INVENTARIO
        PAGINA
        CATALOGO
        COD_TIPO
        DTA_INVENTARIO
    End Enum

    ''' <summary>
    ''' _bFechaInv, _bTecnico, _bPesquisa, _sCodLoja and _iInv are only read by this form, so they
    ''' must be assigned before Load; _bFechaInv is passed into every SelectInventario call.
    ''' </summary>
    Public _bFechaInv As Boolean
    ''' <summary>
    ''' When True, Normal_Quantidade prints DSC_TECNICO instead of DSC_PRODUTO.
    ''' </summary>
    Public _bTecnico As Boolean
    ''' <summary>
    ''' True queries inventories with an empty string in place of the _iInv filter.
    ''' </summary>
    Public _bPesquisa As Boolean = False
    ''' <summary>
    ''' Layout code E, F, G, H or L. Preencher overwrites it for every row, but the Enter handler
    ''' sets it from the selected row just before Imprimir reads it.
    ''' </summary>
    Public _sTipo As String
    Public _sCodLoja As String
    ''' <summary>
    ''' Sort directions toggled by header clicks: _sOrder goes into the query, while _sOrderData
    ''' only drives the in-grid sort.
    ''' </summary>
    Public _sOrder As String
    Public _sOrderData As String
    ''' <summary>
    ''' Products of the selected catalog; the Enter handler points it at table 0 of _dsProduto,
    ''' whose table 1 holds the overall totals read by the footers.
    ''' </summary>
    Public _dtProduto As DataTable = New DataTable()
    Public _dtInventario As DataTable = New DataTable()
    Public _dsProduto As DataSet = New DataSet()

    Public _iInv As Integer

    ''' <summary>
    ''' One command object serves every query: each method replaces CommandText and clears
    ''' Parameters before reading, so reads must run one at a time.
    ''' </summary>
    Dim _oAdo As New GenericSql
    Dim _oComando As GenericCommand = New GenericCommand
    ''' <summary>
    ''' Display date of the selected catalog, printed after 'Posição de:' in every header.
    ''' </summary>
    Dim _sData As String = New String(String.Empty)
    Dim _sPath As String = New String(String.Empty)
    Dim _sLinha As String = New String(String.Empty)
    ''' <summary>
    ''' Report identifier chosen in Imprimir and passed to SReport.EnvImp with the file path.
    ''' </summary>
    Dim _sImp As String = New String(String.Empty)

    ''' <summary>
    ''' Progress alert; each long step replaces it with a new one and closes it through FechaShow in
    ''' its Finally block.
    ''' </summary>
    Dim _oMsg As FrmShowAlert = New FrmShowAlert
    Dim _iPage As Integer

#Region "Principal"
    ''' <summary>
    ''' Fills dLoteTotal with the sum of QTA_LOTE over the product's lots in _sCodLoja, and sLote
    ''' with one text line per lot. Example: lots of 10 and 5 give dLoteTotal 15 and two lines in
    ''' sLote.
    ''' </summary>
    Private Sub BuscaLote(ByVal sCodProduto As String, ByRef dLoteTotal As Decimal, ByRef sLote As String)
        Dim dtTable As New DataTable

        Dim bResultFind As Boolean
        Dim oData As New Data
        Dim iCont As Integer

        Dim sOutErro As Exception = Nothing

        Try
            ' Outputs are reset first because LoteQuantidade reuses the same variables for every
            ' product; a failed or empty read therefore yields 0 and an empty string, not the
            ' previous product's lots.
            sLote = String.Empty
            dLoteTotal = 0
            _oComando.CommandText = SQLCommandClass.SelectLote
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@CODPRODUTO", sCodProduto)
            End With
            bResultFind = _oAdo.GenericReadSql(dtTable, _oComando, "Lote", sOutErro)
            If bResultFind Then
                If dtTable.Rows.Count > 0 Then
                    For iCont = 0 To dtTable.Rows.Count - 1
                        With dtTable.Rows(iCont)
                            dLoteTotal += .Item("QTA_LOTE")
                            sLote += objSTR.PadL(.Item("NRO_LOTE").ToString, 14, Chr(32)) + Space(1)   'Codigo
                            sLote += objSTR.PadL(oData.DToC(.Item("DTA_VENCIMENTO").ToString), 41, Chr(32))  'Validade
                            sLote += objSTR.PadL(.Item("QTA_LOTE").ToString, 12, Chr(32))
                            sLote += vbCrLf
                        End With
                    Next
                End If
            End If
        Catch ex As Exception
            ' The error is shown but not rethrown, so the caller carries on with whatever the
            ' outputs held when it occurred.
            MessageBox.Show(Me, ex.Message, "Erro BuscaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the two-column catalog text into sLinha, type C1 with stock and S1 without. Products
    ''' are first folded into a DataTable whose rows each hold a left and a right product, then
    ''' every row becomes one text line, followed by page and overall totals. sLinha stays unchanged
    ''' when there are no products or stipo is invalid, which Imprimir treats as failure.
    ''' </summary>
    Private Function Colunas_Normal_Quantidade(ByRef stipo As String, ByRef sLinha As String) As Boolean
        Dim dtTable As New DataTable
        Dim sItens As String = String.Empty
        Dim sCodAlternativo As String = New String(String.Empty)
        Dim iColA, i, iLinhas, iFolha, iQuant As Integer
        Dim dValorCompra, dValorVenda, dQtaEstoque As Decimal
        Try
            sItens = ""
            ' 64 lines per column is the default when the ini file gives nothing usable.
            iLinhas = 64
            ' A numeric value under the older key Linhas seeds the count, and that key is then
            ' deleted from online.ini in the current directory.
            If objINI.VarInis("Inventario", "Linhas", sItens, CurDir() & "\online.ini", "R") Then
                If objAUX.TestNumeroInt(sItens) Then
                    Integer.TryParse(sItens, iLinhas)
                End If
                objINI.DelChave("Inventario", "Linhas", CurDir() & "\online.ini")
            End If
            sItens = iLinhas.ToString
            ' The count is then passed as text to VarInis under 'Linhas por Coluna' in RW mode; a
            ' non-numeric result falls back to the count already held.
            objINI.VarInis("Inventario", "Linhas por Coluna", sItens, CurDir() & "\online.ini", "RW")
            If Not objAUX.TestNumeroInt(sItens) Then sItens = iLinhas
            ' A count of zero would make the Mod below raise DivideByZeroException, which the
            ' Catch logs and shows.
            Integer.TryParse(sItens, iLinhas)

            sItens = ""
            dValorCompra = 0
            dValorVenda = 0
            dQtaEstoque = 0

            iColA = 0
            Colunas_Normal_Quantidade = False
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Catálogo"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Reads the CODIGO ALTERNATIVO setting; an empty result counts as N, and only S, in
            ' any case, lets a product's non-blank alternate code replace its own code.
            Configuracao(Me, "INVENTARIO", "CODIGO ALTERNATIVO", sCodAlternativo, ProPublicas.ConfiguracaoEnum.Funcionalidade, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Online)
            If sCodAlternativo.ToString = String.Empty Then sCodAlternativo = "N"

            iFolha = 0
            ' Each row of this table is one printed line: the plain columns hold the left product
            ' and the columns ending in 1 the right one; numeric columns are typed Decimal so the
            ' totals can add them.
            With dtTable
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("NRO_INVENTARIO")
                .Columns.Add("COD_ALTERNATIVO")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("DSC_ENDERECO_PRODUTO")
                .Columns.Add("QTA_ESTOQUE")
                .Columns("QTA_ESTOQUE").DataType = GetType(Decimal)
                .Columns.Add("VALOR_COMPRA")
                .Columns("VALOR_COMPRA").DataType = GetType(Decimal)
                .Columns.Add("VALOR_VENDA")
                .Columns("VALOR_VENDA").DataType = GetType(Decimal)
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("COD_ALTERNATIVO1")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("DSC_ENDERECO_PRODUTO1")
                .Columns.Add("QTA_ESTOQUE1")
                .Columns("QTA_ESTOQUE1").DataType = GetType(Decimal)
                .Columns.Add("VALOR_COMPRA1")
                .Columns("VALOR_COMPRA1").DataType = GetType(Decimal)
                .Columns.Add("VALOR_VENDA1")
                .Columns("VALOR_VENDA1").DataType = GetType(Decimal)
            End With
            ' Products fill the left column for iLinhas items, then the right side of those same
            ' rows for the next iLinhas, then new rows again. With iLinhas 64 and 150 products:
            ' items 0 to 63 create rows 0 to 63, items 64 to 127 fill the right side of rows 0 to
            ' 63, and items 128 to 149 create rows 64 to 85 whose right side stays empty.
            For i = 0 To _dtProduto.Rows.Count - 1
                With _dtProduto.Rows(i)
                    If iColA = 0 Then
                        dtTable.Rows.Add(New Object() {.Item("COD_PRODUTO").ToString, .Item("NRO_INVENTARIO").ToString, .Item("COD_ALTERNATIVO").ToString, .Item("DSC_PRODUTO").ToString, _
                                                       .Item("DSC_ENDERECO_PRODUTO").ToString, .Item("QTA_ESTOQUE"), .Item("VALOR_COMPRA"), .Item("VALOR_VENDA")})
                    Else
                        ' iQuant counts items already placed in right columns, so i - iQuant maps
                        ' the item back to the row it shares: item 64 with iQuant 64 lands on row
                        ' 0.
                        dtTable.Rows(i - iQuant).Item("COD_PRODUTO1") = .Item("COD_PRODUTO").ToString
                        dtTable.Rows(i - iQuant).Item("COD_ALTERNATIVO1") = .Item("COD_ALTERNATIVO").ToString
                        dtTable.Rows(i - iQuant).Item("DSC_PRODUTO1") = .Item("DSC_PRODUTO").ToString
                        dtTable.Rows(i - iQuant).Item("DSC_ENDERECO_PRODUTO1") = .Item("DSC_ENDERECO_PRODUTO").ToString
                        dtTable.Rows(i - iQuant).Item("QTA_ESTOQUE1") = .Item("QTA_ESTOQUE")
                        dtTable.Rows(i - iQuant).Item("VALOR_COMPRA1") = .Item("VALOR_COMPRA")
                        dtTable.Rows(i - iQuant).Item("VALOR_VENDA1") = .Item("VALOR_VENDA")
                    End If
                    ' The switch happens after the last item of each block of iLinhas; i > 0 keeps
                    ' item 0 from triggering it when iLinhas is 1.
                    If i > 0 AndAlso (i + 1) Mod iLinhas = 0 Then
                        If iColA = 0 Then
                            iColA = 1
                            ' iQuant grows only on entering the right column, because right-column
                            ' items are the ones that create no rows.
                            iQuant += iLinhas
                        Else
                            iColA = 0
                        End If
                    End If
                End With
            Next i
            ' Refreshing the alert on each row keeps it painted while this loop holds the UI
            ' thread.
            For i = 0 To dtTable.Rows.Count - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                With dtTable.Rows(i)
                    Select Case stipo
                        ' C1 lays out code 13, description 30, a 4-wide underscore field and the
                        ' stock in 5, each followed by a space, for each side of the line.
                        Case "C1"
                            If sCodAlternativo.ToUpper = "S" AndAlso .Item("COD_ALTERNATIVO").ToString.Trim <> String.Empty Then
                                sItens = sItens + objSTR.PadR(.Item("COD_ALTERNATIVO").ToString, 13, Chr(32)) + Space(1) 'cod
                            Else
                                sItens = sItens + objSTR.PadR(.Item("COD_PRODUTO").ToString, 13, Chr(32)) + Space(1) 'cod
                            End If
                            sItens = sItens + objSTR.PadR(.Item("DSC_PRODUTO").ToString, 30, Chr(32)) + Space(1)
                            ' This underscore field sits under the QTDE header, with the stock
                            ' figure under ESTOQ.
                            sItens = sItens + objSTR.PadR("_", 4, "_") + Space(1)
                            sItens = sItens + objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True), 5, Chr(32)) + Space(1)
                            ' An empty COD_PRODUTO1 means the row has no right product, so the
                            ' line ends after the left side.
                            If .Item("COD_PRODUTO1").ToString <> String.Empty Then
                                If sCodAlternativo.ToUpper = "S" AndAlso .Item("COD_ALTERNATIVO1").ToString.Trim <> String.Empty Then
                                    sItens = sItens + objSTR.PadR(.Item("COD_ALTERNATIVO1").ToString, 13, Chr(32)) + Space(1) 'cod
                                Else
                                    sItens = sItens + objSTR.PadR(.Item("COD_PRODUTO1").ToString, 13, Chr(32)) + Space(1) 'cod
                                End If
                                sItens = sItens + objSTR.PadR(.Item("DSC_PRODUTO1").ToString, 30, Chr(32)) + Space(1)
                                sItens = sItens + objSTR.PadR("_", 4, "_") + Space(1)
                                sItens = sItens + objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE1"), ProPublicas.iCasasQtd, True), 5, Chr(32)) + vbCrLf
                            Else
                                sItens += vbCrLf
                            End If

                        ' S1 prints the same columns but puts underscores where C1 prints the
                        ' stock figure.
                        Case "S1"
                            If sCodAlternativo.ToUpper = "S" AndAlso .Item("COD_ALTERNATIVO").ToString.Trim <> String.Empty Then
                                sItens = sItens + objSTR.PadR(.Item("COD_ALTERNATIVO").ToString, 13, Chr(32)) + Space(1) 'cod
                            Else
                                sItens = sItens + objSTR.PadR(.Item("COD_PRODUTO").ToString, 13, Chr(32)) + Space(1) 'cod
                            End If
                            sItens = sItens + objSTR.PadR(.Item("DSC_PRODUTO").ToString, 30, Chr(32)) + Space(1)
                            sItens = sItens + objSTR.PadR("_", 4, "_") + Space(1)
                            sItens = sItens + objSTR.PadL("_", 5, "_") + Space(1)
                            If .Item("COD_PRODUTO1").ToString <> String.Empty Then
                                If sCodAlternativo.ToUpper = "S" AndAlso .Item("COD_ALTERNATIVO1").ToString.Trim <> String.Empty Then
                                    sItens = sItens + objSTR.PadR(.Item("COD_ALTERNATIVO1").ToString, 13, Chr(32)) + Space(1) 'cod
                                Else
                                    sItens = sItens + objSTR.PadR(.Item("COD_PRODUTO1").ToString, 13, Chr(32)) + Space(1) 'cod
                                End If
                                sItens = sItens + objSTR.PadR(.Item("DSC_PRODUTO1").ToString, 30, Chr(32)) + Space(1)
                                sItens = sItens + objSTR.PadR("_", 4, "_") + Space(1)
                                sItens = sItens + objSTR.PadL("_", 5, "_") + vbCrLf
                            Else
                                sItens += vbCrLf
                            End If

                        ' Any other stipo reports the error and leaves before sLinha is set;
                        ' Finally still closes the alert.
                        Case Else
                            MessageBox.Show(Me, "Opção " & stipo & " Inválida.", "Tipo Inválido Duas_Colunas", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Function
                    End Select
                    ' Left-side values always exist because every row was created from a product;
                    ' right-side columns are DBNull on rows without a right product, so they are
                    ' skipped.
                    dValorVenda += .Item("VALOR_VENDA")
                    If .Item("VALOR_VENDA1") IsNot DBNull.Value Then dValorVenda += .Item("VALOR_VENDA1")
                    dValorCompra += .Item("VALOR_COMPRA")
                    If .Item("VALOR_COMPRA1") IsNot DBNull.Value Then dValorCompra += .Item("VALOR_COMPRA1")
                    dQtaEstoque += .Item("QTA_ESTOQUE")
                    If .Item("QTA_ESTOQUE1") IsNot DBNull.Value Then dQtaEstoque += .Item("QTA_ESTOQUE1")
                    ' iFolha counts products on this page, two per line with a right product and
                    ' one otherwise, so 150 products give 150.
                    If .Item("COD_PRODUTO1").ToString <> String.Empty Then
                        iFolha += 2
                    Else
                        iFolha += 1
                    End If
                End With
            Next i
            ' The header block is built only when at least one line was produced; every header
            ' line carries the CAB= prefix, while item and total lines do not.
            If sItens.Length > 0 Then
                sLinha = "CAB=" & "GERAÇÃO DE CATÁLOGO" + objSTR.PadL("", 48, Chr(32)) + "Posição de: " & Me._sData & Space(2) & "Pág: " + objSTR.PadL(CStr(_iPage), 3, "0") & vbCrLf
                ' The inventory number comes from the first product row, zero-filled to four
                ' digits.
                sLinha += "CAB=" & "SISTEMA WELSAREL" + objSTR.PadL("", 30, Chr(32)) + ">INV104<" + objSTR.PadL("Inventário:  ", 50, Chr(32)) + objSTR.PadL(_dtProduto.Rows(0).Item("Nro_INVENTARIO"), 4, "0") & vbCrLf
                sLinha += "CAB=" & objSTR.PadL("_", 110, "_") & vbCrLf
                sLinha += "CAB=" + objSTR.PadR("CÓDIGO", 13, Chr(32)) + Space(1) + objSTR.PadR("DESCRIÇÃO", 30, Chr(32)) + Space(1) +
                          objSTR.PadR("QTDE", 4, Chr(32)) + Space(1) + objSTR.PadL("ESTOQ", 5, Chr(32)) + Space(1) +
                          objSTR.PadR("CÓDIGO", 13, Chr(32)) + Space(1) + objSTR.PadR("DESCRIÇÃO", 30, Chr(32)) + Space(1) +
                          objSTR.PadR("QTDE", 4, Chr(32)) + Space(1) + objSTR.PadL("ESTOQ", 5, Chr(32)) & vbCrLf

                sLinha += sItens & vbCrLf
                ' Itens shows this page's product count and sums, while Total Geral reads QTD_ITEM
                ' and QTD_ESTOQUE from row 0 of the second result table.
                Select Case stipo
                    Case "C1"
                        sLinha += objSTR.PadR("Itens: ", 15, Chr(32)) + objSTR.PadR(iFolha, 32, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dQtaEstoque, ProPublicas.iCasasQtd, True), 30, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorCompra, ProPublicas.iCasasVlr, True), 10, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorVenda, ProPublicas.iCasasVlr, True), 10, Chr(32)) & vbCrLf
                        sLinha += objSTR.PadR("Total Geral: ", 15, Chr(32)) + objSTR.PadR(_dsProduto.Tables(1).Rows(0).Item("QTD_ITEM"), 32, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(_dsProduto.Tables(1).Rows(0).Item("QTD_ESTOQUE"), ProPublicas.iCasasQtd, True), 30, Chr(32))
                    ' S1 leaves a blank gap where the stock total would be, and its Total Geral
                    ' has no stock figure.
                    Case "S1"
                        sLinha += objSTR.PadR("Itens: ", 15, Chr(32)) + objSTR.PadR(iFolha, 30, Chr(32)) + _
                        objSTR.PadL("", 32, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorCompra, ProPublicas.iCasasVlr, True), 10, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorVenda, ProPublicas.iCasasVlr, True), 10, Chr(32)) & vbCrLf
                        sLinha += objSTR.PadR("Total Geral: ", 15, Chr(32)) + objSTR.PadR(_dsProduto.Tables(1).Rows(0).Item("QTD_ITEM"), 32, Chr(32))
                End Select
            End If

            Return False
        Catch ex As Exception
            ' Errors are logged through objLogERR before being shown; sLinha keeps any value
            ' already assigned.
            objLogERR.LogSistema(ex.ToString)
            MessageBox.Show(Me, ex.Message, "Colunas_Normal_Quantidade", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the grid from scratch: visible catalog, type and date text, plus hidden columns for
    ''' page, catalog number, type code and a DateTime copy of the date. The column order must match
    ''' the arrays Preencher adds and the indexes used by the header click handler.
    ''' </summary>
    Private Sub Desenhar()
        Try
            With ImprimirDataGridView
                .Rows.Clear()
                .Columns.Clear()
                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("Descricao").Width = 200

                .Columns.Add("Tipo", "Tipo de Inventário")
                .Columns("Tipo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("Tipo").Width = 190

                .Columns.Add("Data", "Data do Inventário")
                .Columns("Data").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("Data").Width = 155

                .Columns.Add("Pagina", "Pagina")
                .Columns("Pagina").Visible = False
                .Columns("Pagina").ValueType = GetType(Integer)

                .Columns.Add("Catalogo", "Catalogo")
                .Columns("Catalogo").Visible = False
                .Columns("Catalogo").ValueType = GetType(Integer)

                .Columns.Add("COD_TIPO", "COD_TIPO")
                .Columns("COD_TIPO").Visible = False

                .Columns.Add("DTA_INVENTARIO", "DATA")
                .Columns("DTA_INVENTARIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("DTA_INVENTARIO").Width = 155
                ' A DateTime value here lets the grid sort by real date rather than by the
                ' displayed text.
                .Columns("DTA_INVENTARIO").ValueType = GetType(DateTime)
                .Columns("DTA_INVENTARIO").Visible = False
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Resets page and sort directions and attaches the shared command to GenericConnection before
    ''' any query runs, then loads the catalog list.
    ''' </summary>
    Private Sub FormImprimi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _iPage = 0
            _dtInventario = New DataTable
            _oComando.Connection = GenericConnection
            _sOrder = "ASC"
            _sOrderData = "ASC"

            ' Pesquisa returns False when the query fails or finds no inventories; an exception it
            ' rethrows is shown by the Catch below.
            If Not Pesquisa() Then
                MessageBox.Show(Me, "Não Há Catálogos Para Impressão.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If
            Show()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormImprimi_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses file name, text builder and report identifier from _sTipo, writes the text to a file
    ''' in the current directory and passes it to SReport.EnvImp. A _sTipo other than L, E, F, G or
    ''' H leaves _sLinha empty and ends in the failure message.
    ''' </summary>
    Private Sub Imprimir()
        Dim sFileStream As IO.FileStream = Nothing
        Dim oCrFiles As New SFiles
        Try
            ' Cleared first so a builder that exits early or fails leaves it empty and the failure
            ' branch runs.
            _sLinha = String.Empty
            Select Case _sTipo
                Case "L"
                    ' The user name in the file name keeps each user's report file separate; E and
                    ' F share INV101, G and H share INV104.
                    _sPath = CurDir() & "\INV108" + sUser + ".TXT"
                    LoteQuantidade(_sLinha)
                    _sImp = "CLI001"
                Case "E"
                    _sPath = CurDir() & "\INV101" + sUser + ".TXT"
                    Normal_Quantidade("C", _sLinha)
                    _sImp = "CLI001"
                Case "F"
                    _sPath = CurDir() & "\INV101" + sUser + ".TXT"
                    Normal_Quantidade("S", _sLinha)
                    _sImp = "CLI001"
                Case "G"
                    _sPath = CurDir() & "\INV104" + sUser + ".TXT"
                    Colunas_Normal_Quantidade("C1", _sLinha)
                    _sImp = "INV104"
                Case "H"
                    _sPath = CurDir() & "\INV104" + sUser + ".TXT"
                    Colunas_Normal_Quantidade("S1", _sLinha)
                    _sImp = "INV104"
            End Select

            If _sLinha <> String.Empty Then
                If IO.File.Exists(_sPath) Then
                    IO.File.Delete(_sPath)
                End If
                ' CriarArquivo opens sFileStream by reference; the stream is closed before the
                ' file is handed on, so its text is flushed before EnvImp reads the path.
                oCrFiles.CriarArquivo(_sPath, sFileStream, 5000)
                oCrFiles.AddText(sFileStream, _sLinha)
                If Not sFileStream Is Nothing Then
                    sFileStream.Close()
                End If
                ' The form is hidden while EnvImp runs and shown again afterwards, and also after
                ' the failure message.
                Hide()
                SReport.EnvImp("Relatório Gerado com Sucesso.", _sImp, _sPath, Me)
            Else
                MessageBox.Show(Me, "Não Foi Possível Gerar Relatório.", vbCrLf & "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Show()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the lots-and-quantities report: per product one line with code, description, lot
    ''' total, stock and difference, then its lot lines from BuscaLote, followed by a header and an
    ''' item count. Example: lots totalling 15 against a stock of 12 print a difference of 3.
    ''' </summary>
    Private Function LoteQuantidade(ByRef sLinha As String) As Boolean
        Dim iCont As Integer
        Dim sItens As String = String.Empty
        Dim sLote As String = String.Empty
        Dim dLoteTotal As Decimal

        Try
            iCont = 0
            LoteQuantidade = False
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Catálogo Lote+Quantidade"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            For i As Integer = 0 To _dtProduto.Rows.Count - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                With _dtProduto.Rows(i)
                    _oComando.CommandText = SQLCommandClass.SelectInventario(True, _bFechaInv, String.Empty, "ASC")

                    BuscaLote(.Item("COD_PRODUTO").ToString, dLoteTotal, sLote)
                    ' Difference is lot total minus stock, so it turns negative when stock exceeds
                    ' the lots found.
                    Dim dQta As Decimal = dLoteTotal - .Item("QTA_ESTOQUE")
                    sItens += objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, Chr(32)) + Space(1)   'Codigo
                    sItens += objSTR.PadR(.Item("DSC_PRODUTO").ToString, 40, Chr(32)) + Space(1)   'Produto
                    sItens += objSTR.PadL(objAUX.FormatDec(dLoteTotal, ProPublicas.iCasasQtd, True), 12, Chr(32)) + Space(4)  'Quantidade
                    sItens += objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True), 12, Chr(32)) + Space(1) 'Estoque
                    ' With no lot quantity the difference is omitted, and 13 spaces keep the width
                    ' of the 12-wide field plus its space.
                    If dLoteTotal > 0 Then
                        sItens += objSTR.PadL(objAUX.FormatDec(dQta, ProPublicas.iCasasVlr, True), 12, Chr(32)) + Space(1) + vbCrLf 'Diferença
                    Else
                        sItens += Space(13) & vbCrLf
                    End If
                    ' Lot lines go directly under their product, each already ending in vbCrLf.
                    sItens += sLote
                    iCont += 1
                End With
            Next

            If sItens.Length > 0 Then
                sLinha = "CAB=" & "GERAÇÃO DE CATÁLOGO" + objSTR.PadL("", 48, Chr(32)) + "Posição de: " & Me._sData & Space(2) & "Pág: " + objSTR.PadL(CStr(_iPage), 3, "0") & vbCrLf
                sLinha += "CAB=" & "SISTEMA WELSAREL" + objSTR.PadL("", 30, Chr(32)) + ">INV108<" + objSTR.PadL("Inventário:  ", 40, Chr(32)) + objSTR.PadL(_dtProduto.Rows(0).Item("Nro_INVENTARIO"), 4, "0") + vbCrLf
                sLinha += "CAB=" & objSTR.PadL("_", 100, "_") & vbCrLf
                sLinha += "CAB=" & objSTR.PadR("Código", 15, Chr(32)) + objSTR.PadR("Produto", 32, Chr(32))
                sLinha += objSTR.PadL("Validade", 9, Chr(32)) + objSTR.PadL("Qt.Lote", 13, Chr(32)) + "  -" + objSTR.PadL("Qt.Estoque", 13, Chr(32)) + " -> " + objSTR.PadR("Diferença", 13, Chr(32)) & vbCrLf
                sLinha += sItens
                ' Only a product count closes this report; no value totals or Total Geral are
                ' printed.
                sLinha += objSTR.PadR("Itens: ", 15, Chr(32)) + objSTR.PadR(iCont, 32, Chr(32))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Normal_Quantidade", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Builds the one-column catalog: C prints each product's stock, S leaves that field as
    ''' underscores. Both print address, purchase and sale values and end with page sums and Total
    ''' Geral from the second result table.
    ''' </summary>
    Private Function Normal_Quantidade(ByRef stipo As String, ByRef sLinha As String) As Boolean
        Dim sItens As String = String.Empty
        Dim sCodAlternativo As String = New String(String.Empty)
        Dim sDesc As String = New String(String.Empty)

        Try
            Dim iCont As Integer
            Dim dValorCompra, dValorVenda, dQtaEstoque As Decimal

            dValorCompra = 0
            dValorVenda = 0
            dQtaEstoque = 0
            iCont = 0
            Normal_Quantidade = False
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Catálogo Normal Quantidade"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            Configuracao(Me, "INVENTARIO", "CODIGO ALTERNATIVO", sCodAlternativo, ProPublicas.ConfiguracaoEnum.Funcionalidade, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Online)
            If sCodAlternativo.ToString = String.Empty Then sCodAlternativo = "N"

            For i As Integer = 0 To _dtProduto.Rows.Count - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                With _dtProduto.Rows(i)
                    Select Case stipo
                        Case "C"
                            If sCodAlternativo.ToUpper = "S" AndAlso .Item("COD_ALTERNATIVO").ToString.Trim <> String.Empty Then
                                sItens = sItens + objSTR.PadR(.Item("COD_ALTERNATIVO").ToString, 13, Chr(32)) + Space(1) 'cod
                            Else
                                sItens = sItens + objSTR.PadR(.Item("COD_PRODUTO").ToString, 13, Chr(32)) + Space(1) 'cod
                            End If
                            ' _bTecnico switches the description source for every line.
                            If _bTecnico Then
                                sDesc = .Item("DSC_TECNICO").ToString
                            Else
                                sDesc = .Item("DSC_PRODUTO").ToString
                            End If
                            sItens = sItens + objSTR.PadR(sDesc, 50, Chr(32)) + Space(1) 'descrição
                            sItens = sItens + objSTR.PadR(.Item("DSC_ENDERECO_PRODUTO").ToString, 4, Chr(32)) + Space(1) 'Endereço
                            sItens = sItens + objSTR.PadR("_", 5, "_") + Space(1) 'Lote
                            sItens = sItens + objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True), 6, Chr(32)) + Space(1) 'qtd
                            sItens = sItens + objSTR.PadL(objAUX.FormatDec(.Item("VALOR_COMPRA"), ProPublicas.iCasasVlr, True), 7, Chr(32)) + Space(1) 'Compra
                            sItens = sItens + objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA"), ProPublicas.iCasasVlr, True), 7, Chr(32)) & vbCrLf 'Vlr_Venda

                        Case "S"
                            If sCodAlternativo.ToUpper = "S" AndAlso .Item("COD_ALTERNATIVO").ToString.Trim <> String.Empty Then
                                sItens = sItens + objSTR.PadR(.Item("COD_ALTERNATIVO").ToString, 13, Chr(32)) + Space(1) 'cod
                            Else
                                sItens = sItens + objSTR.PadR(.Item("COD_PRODUTO").ToString, 13, Chr(32)) + Space(1) 'cod
                            End If
                            If _bTecnico Then
                                sDesc = .Item("DSC_TECNICO").ToString
                            Else
                                sDesc = .Item("DSC_PRODUTO").ToString
                            End If
                            sItens = sItens + objSTR.PadR(sDesc, 50, Chr(32)) + Space(1) 'descrição
                            sItens = sItens + objSTR.PadR(.Item("DSC_ENDERECO_PRODUTO").ToString, 4, Chr(32)) + Space(1) 'Endereço
                            sItens = sItens + objSTR.PadR("_", 5, "_") + Space(1) 'Lote
                            sItens = sItens + objSTR.PadR("_", 6, "_") + Space(1) 'qtd
                            sItens = sItens + objSTR.PadL(objAUX.FormatDec(.Item("VALOR_COMPRA"), ProPublicas.iCasasVlr, True), 7, Chr(32)) + Space(1) 'Compra
                            sItens = sItens + objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA"), ProPublicas.iCasasVlr, True), 7, Chr(32)) & vbCrLf 'Vlr_Venda

                        Case Else
                            MessageBox.Show(Me, "Opção " & stipo & " Inválida.", "Tipo Inválido Duas_Colunas", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Function
                    End Select
                    ' Sums are kept for both types, but the S footer shows only the value totals.
                    dValorVenda += .Item("VALOR_VENDA")
                    dValorCompra += .Item("VALOR_COMPRA")
                    dQtaEstoque += .Item("QTA_ESTOQUE")
                    iCont += 1
                End With
            Next

            If sItens.Length > 0 Then
                sLinha = "CAB=" & "GERAÇÃO DE CATÁLOGO" + objSTR.PadL("", 48, Chr(32)) + "Posição de: " & Me._sData & Space(2) & "Pág: " + objSTR.PadL(CStr(_iPage), 3, "0") & vbCrLf
                sLinha += "CAB=" & "SISTEMA WELSAREL" + objSTR.PadL("", 30, Chr(32)) + ">INV101<" + objSTR.PadL("Inventário:  ", 40, Chr(32)) + objSTR.PadL(_dtProduto.Rows(0).Item("Nro_INVENTARIO"), 4, "0") & vbCrLf
                sLinha += "CAB=" & objSTR.PadL("_", 100, "_") & vbCrLf
                ' Header widths 14 and 51 match the 13-plus-space code and 50-plus-space
                ' description fields of the item lines.
                sLinha += "CAB=" & objSTR.PadR("CÓDIGO", 14, Chr(32)) + objSTR.PadR("DESCRIÇÃO", 51, Chr(32))
                sLinha += objSTR.PadR("END.", 5, Chr(32)) + objSTR.PadR("QTDE", 6, Chr(32)) + objSTR.PadL("ESTOQUE", 7, Chr(32)) + objSTR.PadL("COMPRA", 8, Chr(32)) + objSTR.PadL("VENDA", 8, Chr(32)) & vbCrLf

                sLinha += sItens
                Select Case stipo
                    Case "C"
                        sLinha += objSTR.PadR("Itens: ", 15, Chr(32)) + objSTR.PadR(iCont, 32, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dQtaEstoque, ProPublicas.iCasasQtd, True), 35, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorCompra, ProPublicas.iCasasVlr, True), 8, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorVenda, ProPublicas.iCasasVlr, True), 8, Chr(32)) & vbCrLf
                        sLinha += objSTR.PadR("Total Geral: ", 15, Chr(32)) + objSTR.PadR(_dsProduto.Tables(1).Rows(0).Item("QTD_ITEM"), 32, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(_dsProduto.Tables(1).Rows(0).Item("QTD_ESTOQUE"), ProPublicas.iCasasQtd, True), 35, Chr(32))
                    Case "S"
                        sLinha += objSTR.PadR("Itens: ", 15, Chr(32)) + objSTR.PadR(iCont, 32, Chr(32)) + _
                        objSTR.PadL("", 35, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorCompra, ProPublicas.iCasasVlr, True), 8, Chr(32)) + _
                        objSTR.PadL(objAUX.FormatDec(dValorVenda, ProPublicas.iCasasVlr, True), 8, Chr(32)) & vbCrLf
                        sLinha += objSTR.PadR("Total Geral: ", 15, Chr(32)) + objSTR.PadR(_dsProduto.Tables(1).Rows(0).Item("QTD_ITEM"), 32, Chr(32))
                End Select

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Normal_Quantidade", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Reloads the catalog list in the given order: rebuilds the grid, queries inventories for
    ''' _sCodLoja and fills the grid only when rows come back. Returns True only in that case; any
    ''' exception is rethrown with an 'Erro Pesquisa' prefix after Finally closes the alert.
    ''' </summary>
    Private Function Pesquisa(Optional sOrder As String = "ASC") As Boolean
        Try
            Pesquisa = False
            ' Closes an alert left open by an earlier step before creating the new one.
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            Desenhar()
            _dtInventario = New DataTable
            ' _bPesquisa True asks for inventories without the _iInv filter, passing an empty
            ' string in its place.
            If _bPesquisa Then
                _oComando.CommandText = SQLCommandClass.SelectInventario(True, _bFechaInv, String.Empty, sOrder)
            Else
                _oComando.CommandText = SQLCommandClass.SelectInventario(True, _bFechaInv, _iInv, sOrder)
            End If
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
            End With

            If _oAdo.GenericReadSql(_dtInventario, _oComando, "INV") Then
                If _dtInventario.Rows.Count > 0 Then
                    Preencher()
                    Pesquisa = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Pesquisa" & vbCrLf & ex.Message)
        Finally
            FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Adds one grid row per inventory, turning TIP_INVENTARIO into a label and building the
    ''' catalog caption; the array order follows the columns created in Desenhar.
    ''' </summary>
    Private Sub Preencher()
        Dim sTipo As String = New String(String.Empty)
        Dim sCatalogo As String = New String(String.Empty)
        Dim i, iPage As Integer
        Dim oData As New Data
        Try
            iPage = 0
            For i = 0 To _dtInventario.Rows.Count - 1
                With _dtInventario.Rows(i)
                    _sTipo = .Item("TIP_INVENTARIO").ToString
                    Select Case _sTipo
                        Case "E"
                            sTipo = "Normal Com Quantidade"
                        Case "F"
                            sTipo = "Normal Sem Quantidade"
                        Case "G"
                            sTipo = "Duas Colunas Com Quantidade"
                        Case "H"
                            sTipo = "Duas Colunas Sem Quantidade"
                        Case "L"
                            sTipo = "Quantidades+Lotes"
                    End Select
                    ' A page above 0 is appended to the caption, so catalog 12 page 3 reads
                    ' 'Catálogo No. 12 Página 3'.
                    If .Item("NRO_Pagina") > 0 Then
                        sCatalogo = "Catálogo No. " & .Item("NRO_INVENTARIO") & " Página " & .Item("NRO_Pagina")
                    Else
                        sCatalogo = "Catálogo No. " & .Item("NRO_INVENTARIO")
                    End If

                    iPage = .Item("NRO_Pagina")

                    ' DTA_MOVIMENTACAO goes in twice: as text for the visible Data column and as a
                    ' DateTime for the hidden sort column.
                    ImprimirDataGridView.Rows.Add(New Object() {sCatalogo, sTipo, oData.DToC(.Item("DTA_MOVIMENTACAO").ToString), iPage, .Item("NRO_INVENTARIO"), _sTipo, oData.DToDT(.Item("DTA_MOVIMENTACAO"))})
                End With
            Next i
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Preencher", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form; called by Load when there is nothing to print and by the F9 button.
    ''' </summary>
    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' F9 on the form acts like the F9 button and closes it.
    ''' </summary>
    Private Sub FormImprimi_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormImprimi_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Imprimir"
    ''' <summary>
    ''' Enter on a grid row loads that catalog's products for its page and prints them. The hidden
    ''' cells supply page, catalog number and type code, and the visible Data text becomes the
    ''' header date.
    ''' </summary>
    Private Sub ImprimirDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ImprimirDataGridView.KeyDown
        Dim iRowIndex As Integer = -1
        Try
            ' _iPage is -1 until Enter picks a row, so any other key leaves it at -1.
            _iPage = -1
            If e.KeyValue = Keys.Enter Then
                FechaShow(_oMsg)
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando"
                _oMsg.Show(Me)
                _oMsg.Refresh()
                _dtProduto = New DataTable
                _dsProduto = New DataSet
                iRowIndex = ImprimirDataGridView.CurrentRow.Index

                ' The page text is converted to Integer on assignment; the same value goes to the
                ' header and to @NROPAGINA.
                _iPage = ImprimirDataGridView.Rows(iRowIndex).Cells("Pagina").Value.ToString.Trim
                _sTipo = ImprimirDataGridView.Rows(iRowIndex).Cells("COD_TIPO").Value
                _oComando.CommandText = SQLCommandClass.InventarioPrd()
                With (_oComando.Parameters)
                    .Clear()
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@NROINVENTARIO", ImprimirDataGridView.Rows(iRowIndex).Cells("Catalogo").Value.ToString.Trim)
                    .AddWithValue("@NROPAGINA", _iPage)
                End With
                _sData = String.Empty
                _sData = ImprimirDataGridView.Rows(iRowIndex).Cells("Data").Value.ToString

                ' Table 0 holds the products; the builders' footers read totals from table 1 of
                ' the same DataSet.
                If _oAdo.GenericReadSql(_dsProduto, _oComando, "INV") Then
                    ' With no product rows nothing is printed.
                    If _dsProduto.Tables(0).Rows.Count > 0 Then
                        _dtProduto = _dsProduto.Tables(0)
                        ' The alert is closed before Imprimir because each builder opens its own.
                        FechaShow(_oMsg)
                        Imprimir()
                        Visible = True
                    End If
                Else
                    MessageBox.Show(Me, "Não Foi Possível Gerar Arquivo Para Impressão." & vbCrLf & " Por Favor Entre em Contato com seu Suporte.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImprimirDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Botões"
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the Descrição header toggles _sOrder and reruns the query in that order, which
    ''' rebuilds the grid; clicking the Data header toggles _sOrderData and sorts the loaded rows by
    ''' hidden column 6. Other headers do nothing here.
    ''' </summary>
    Private Sub ImprimirDataGridView_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ImprimirDataGridView.ColumnHeaderMouseClick
        Try
            If e.ColumnIndex = 0 Then
                ' The first click after Load gives DESC, since Load sets both directions to ASC.
                If _sOrder = "ASC" Then
                    _sOrder = "DESC"
                Else
                    _sOrder = "ASC"
                End If

                Pesquisa(_sOrder)
            ElseIf e.ColumnIndex = 2 Then
                If _sOrderData = "ASC" Then
                    _sOrderData = "DESC"
                    ImprimirDataGridView.Sort(ImprimirDataGridView.Columns(6), ListSortDirection.Descending)
                Else
                    _sOrderData = "ASC"
                    ImprimirDataGridView.Sort(ImprimirDataGridView.Columns(6), ListSortDirection.Ascending)

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImprimirDataGridView_ColumnHeaderMouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region


End Class
