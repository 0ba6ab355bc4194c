' Computes fiscal figures for the checkout form and prints its ticket. NFevNF runs the
' sale-finalisation and invoice-XML path only to read the invoice total and freight, then puts
' back the form state it changed. OperacaoFiscal looks up one fiscal-operation row for an item and
' copies its tax codes, rates and computed ICMS, substitution and FCP values into the item passed
' by reference. prtDoc_PrintPage draws lines from the shared reader _ReadFileImprimir onto pages,
' using printer settings from an INI file in the current directory.
Imports System.IO
Imports ClassNota
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports ZenreRa
Imports Almevik.ClassEstrutura

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the invoice total vNF built by Nota.InfoNFeXML and passes freight back through
    ''' vFrete. If the XML or its totals are missing, it returns the value parsed from LiquidoLabel.
    ''' That parse runs before the Try, so a non-numeric label throws unwrapped.
    ''' </summary>
    Private Function NFevNF(ByRef vFrete As Decimal) As Decimal
        Dim sValorLiquido As String = New String(String.Empty)
        Dim sTitTexto As String = New String(String.Empty)
        Dim sQtdPag As String = New String(String.Empty)
        Dim dVlrFormatado As Decimal = Convert.ToDecimal(LiquidoLabel.Text)
        sValorLiquido = LiquidoLabel.Text
        ' The cash-discount value, its percentage and _sDespecial are saved here so the Finally
        ' block restores them whatever the calls below do.
        Dim dVlrDesCxBkpgf As Decimal = _dVDescCaixa
        Dim dPerDesCxBkpgf As Decimal = _dPDescCaixa
        sTitTexto = _sDespecial

        ' Freight starts at zero, so callers get 0 when no totals are produced.
        vFrete = 0

        Try

            ' For the duration of the call, the label shows the net value plus the cash discount
            ' with 2 decimals. For example, 90.00 with a 10.00 discount shows 100.00; the original
            ' text comes back in Finally.
            LiquidoLabel.Text = objAUX.FormatDec(dVlrFormatado + dVlrDesCxBkpgf, 2, True)
            Dim dTroco As Decimal = 0
            Dim sTit As String = ""
            Dim cpfNota As String = ""
            Dim cProduto As String = ""
            Dim sQtdPagTexto As String = ""
            Dim sQtdPagamento As Decimal
            ' Only the effect on form state matters here. The ByRef outputs are throwaway locals.
            StringFinalizaVenda(dTroco, sTit, cpfNota, cProduto, sQtdPagTexto, sQtdPagamento, New List(Of TB_TITULO_VENDA), False, "N")

            DistribuirServicoNota(_strProdutoNota)

            ' The dependent row is passed only when _sDadosdoDependente is "S" in any letter case
            ' and a dependent row exists; otherwise Nothing is passed.
            Nota.InfoNFeXML(Me, _strOrcamento, _strProdutoNota, Convert.ToDecimal(VlrDescCxTextBox.Text), TorneRia.publica.oCliDataRow, IIf(_sDadosdoDependente.ToUpper = "S" AndAlso Not TorneRia.publica.oDepDataRow Is Nothing, TorneRia.publica.oDepDataRow, Nothing))

            ' Each level is checked for Nothing, so partial XML leaves the label-based value and
            ' zero freight.
            If Not Nota.oXMLVenda Is Nothing Then
                If Not Nota.oXMLVenda.total Is Nothing Then
                    If Not Nota.oXMLVenda.total.ICMStot Is Nothing Then
                        vFrete = Nota.oXMLVenda.total.ICMStot.vFrete_ttlnfe
                        dVlrFormatado = Nota.oXMLVenda.total.ICMStot.vNF
                    End If
                End If
            End If

            Return dVlrFormatado

        Catch ex As Exception
            ' Prefixes the message with the method name; the Finally restore still runs.
            Throw New Exception("Erro NFevNF" & vbCrLf & ex.Message)
        Finally
            ' This restore runs on both success and failure.
            _dVDescCaixa = dVlrDesCxBkpgf
            _dPDescCaixa = dPerDesCxBkpgf
            LiquidoLabel.Text = sValorLiquido
            _sDespecial = sTitTexto
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the lookup succeeded and returned a row. Nothing is looked up when
    ''' _bEcf is set and _sVenda is not "D", or when sEstado and sCpfCnpj are both empty.
    ''' </summary>
    Private Function OperacaoFiscal(ByVal sEstado As String, ByVal sCpfCnpj As String, ByRef strItemMov As TB_ITENS_MOVIMENTACAO) As Boolean
        Dim dt As New DataTable
        Dim sVenda As String = New String(String.Empty)
        Dim sUfEmitente As String = New String(String.Empty)

        Try
            OperacaoFiscal = False

            If Not _bEcf OrElse _sVenda = "D" Then
                If sEstado <> String.Empty OrElse sCpfCnpj <> String.Empty Then

                    ' The operation type sent to the query is "D" for _sVenda "D" and "V"
                    ' otherwise.
                    If _sVenda = "D" Then
                        sVenda = _sVenda
                    Else
                        sVenda = "V"
                    End If

                    ' The UF is taken from the dependent row when the flag is exactly "S", else
                    ' from the client row, else from drEmpresa.
                    If Not TorneRia.publica.oDepDataRow Is Nothing AndAlso _sDadosdoDependente = "S" Then
                        sUfEmitente = TorneRia.publica.oDepDataRow.Item("UF").ToString
                    ElseIf Not TorneRia.publica.oCliDataRow Is Nothing Then
                        sUfEmitente = TorneRia.publica.oCliDataRow.Item("UF").ToString
                    Else
                        sUfEmitente = drEmpresa.Item("UF").ToString
                    End If

                    ' The product code comes from the form's _strItensMov, not from the strItemMov
                    ' parameter.
                    _oComandoLocal.CommandText = ComandoClass.SelectOperacaoFiscal(strItemMov.sDSC_CLASSIFICACAO, sVenda, strItemMov.sFLG_OPERACAO, sEstado, sCpfCnpj, ProPublicas.sCodLoja, _strItensMov.sCOD_PRODUTO, sUfEmitente)

                    If _oAdo.GenericReadSql(dt, _oComandoLocal, "TB_OPERACAO_FISCAL", Nothing, True) Then
                        If dt.Rows.Count > 0 Then
                            ' Only the first row is used when several match.
                            With dt.Rows(0)
                                strItemMov.sCOD_COFINS = .Item("COD_COFINS").ToString.Trim
                                strItemMov.sCOD_MVA = .Item("COD_MVA").ToString.Trim
                                strItemMov.sCOD_ORIGEM = .Item("COD_ORIGEM").ToString.Trim
                                strItemMov.sCOD_PIS = .Item("COD_PIS").ToString.Trim
                                strItemMov.sCOD_SITUACAO = .Item("COD_SITUACAO").ToString.Trim
                                strItemMov.sCOD_TRIBUTACAO = .Item("COD_TRIBUTACAO").ToString.Trim
                                strItemMov.sFLG_COFINS = .Item("FLG_COFINS").ToString.Trim
                                strItemMov.sFLG_PIS = .Item("FLG_PIS").ToString.Trim
                                strItemMov.sNRO_CFOP = .Item("COD_CFOP").ToString.Trim
                                strItemMov.dPER_SITUACAO = .Item("PER_SITUACAO").ToString.Trim
                                strItemMov.dPER_TRIBUTACAO = .Item("PER_TRIBUTACAO").ToString.Trim

                                strItemMov.dVLR_IPI = .Item("VLR_IPI")

                                ' The branch and the base come from _strItensMov, not from the
                                ' codes just copied into strItemMov. For example, a net value of
                                ' 200.00 at rate 18 gives 36.00, booked as ICMS for "T" or as
                                ' substitution for "F". Results are rounded to iCasasVlr places.
                                Select Case _strItensMov.sCOD_TRIBUTACAO
                                    Case "F"
                                        strItemMov.dVLR_ICMS = 0
                                        strItemMov.dVLR_SUBSTITUICAO = objAUX.FormatDec(_strItensMov.dVLR_LIQUIDO * _strItensMov.dPER_TRIBUTACAO / 100, iCasasVlr, True)
                                    Case "T"
                                        ' Calcula ICMS
                                        strItemMov.dVLR_ICMS = objAUX.FormatDec(_strItensMov.dVLR_LIQUIDO * _strItensMov.dPER_TRIBUTACAO / 100, iCasasVlr, True)
                                        strItemMov.dVLR_SUBSTITUICAO = 0
                                    Case Else
                                        strItemMov.dVLR_ICMS = 0
                                        strItemMov.dVLR_SUBSTITUICAO = 0
                                End Select

                                strItemMov.sDSC_CFOP = .Item("DSC_CFOP").ToString.Trim
                                strItemMov.dPER_COFINS = .Item("PER_COFINS")
                                strItemMov.dPER_PIS = .Item("PER_PIS")
                                strItemMov.dPER_FCP = .Item("FCP_DESTINO")
                                ' FCP uses strItemMov's own net value; for example, 100.00 at 2
                                ' gives 2.00. A zero rate skips the multiplication.
                                If strItemMov.dPER_FCP = 0 Then
                                    strItemMov.dVLR_FCP = 0
                                Else
                                    strItemMov.dVLR_FCP = objAUX.FormatDec(strItemMov.dVLR_LIQUIDO * strItemMov.dPER_FCP / 100, iCasasVlr, True)
                                End If
                                strItemMov.dPER_REDUCAO = .Item("PER_REDUCAO")
                                strItemMov.dPER_MVA = .Item("PER_MVA")
                            End With

                            OperacaoFiscal = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are shown to the user and reported as False, which callers cannot tell apart
            ' from no match.
            MessageBox.Show(Me, ex.Message, "Erro OperacaoFiscal", MessageBoxButtons.OK, MessageBoxIcon.Error)
            OperacaoFiscal = False
        End Try
    End Function

    ''' <summary>
    ''' Each call prints one page from _ReadFileImprimir. Setting HasMorePages makes the print
    ''' system call again for the next page.
    ''' </summary>
    Private Sub prtDoc_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles prtDoc.PrintPage

        ' Usado para Impressão ser usado spool de uma impressora Matriricial
        ' na impressora termica a impressão de ser feita no modo RAW

        Dim sLine As String = New String(String.Empty)
        Dim sEnd As String = New String(String.Empty)
        Dim sFont As String = New String(String.Empty)
        Dim sFSize As String = New String(String.Empty)
        Dim sTipoImp As String = New String(String.Empty)
        Dim sLinPorPg As String = New String(String.Empty)
        Dim sMargEsq As String = New String(String.Empty)
        Dim sAciona As String = New String(String.Empty)

        Try

            ' The INI file is resolved against the current working directory, not the executable
            ' folder.
            sEnd = Path.Combine(FileSystem.CurDir(), "online.ini")
            sFont = "Courier New"
            sFSize = "11"
            sTipoImp = "0"
            sMargEsq = "10"
            sAciona = "S"
            sLinPorPg = "-1"

            ' The defaults set above go in with "RW" for each key. "Has More Page" is deleted on
            ' every page.
            objINI.VarInis("Ticket Impressora NF", "Teste", "4", sEnd, "W")
            objINI.VarInis("Ticket Impressora NF", "Font", sFont, sEnd, "RW")
            objINI.VarInis("Ticket Impressora NF", "Font Size", sFSize, sEnd, "RW")
            objINI.DelChave("Ticket Impressora NF", "Has More Page", sEnd)
            objINI.VarInis("Ticket Impressora NF", "Margem Esquerda", sMargEsq, sEnd, "RW")
            objINI.VarInis("Ticket Impressora NF", "Aciona Guilhotina", sAciona, sEnd, "RW")
            objINI.VarInis("Ticket Impressora NF", "Tipo de Impressao", sTipoImp, sEnd, "RW")
            objINI.VarInis("Ticket Impressora NF", "Linhas por Pagina", sLinPorPg, sEnd, "RW")

            ' A non-numeric font size throws in CType and is caught below.
            Using _oFontPrint As New Font(sFont, CType(sFSize, Single))
            Dim monopitch As Integer
            ' TryParse leaves 0 on bad input, which counts the same as -1: lines are derived from
            ' the page.
            Integer.TryParse(sLinPorPg, monopitch)

            ' Only type "0" draws anything. For other types HasMorePages keeps its False default,
            ' so printing stops after one page.
            If sTipoImp = "0" Then ' Matricial

                Dim linesPerPage As Integer = 1
                Dim linesPerPageRange As Integer

                ' Determina as linhas por página
                If monopitch > 0 Then
                    linesPerPageRange = monopitch
                Else
                    ' For example, margin height 1000 and font height 18 give 55.55, which CInt
                    ' rounds to 56.
                    linesPerPageRange = CInt(e.MarginBounds.Height / _oFontPrint.GetHeight(e.Graphics))
                End If

                ' -------------------------------------------------- Imprime cabeçalho com margem e fonte padrão
                Dim height As Single = 0
                ' A blank first line is drawn at the top. Body lines start at 15 and step 15 units
                ' regardless of font height.
                e.Graphics.DrawString(" " & vbCrLf, _oFontPrint, Brushes.Black, CType(sMargEsq, Single), height)

                height = 15
                ' The counter starts at 1, so a page holds at most range minus one lines; 56 gives
                ' 55.
                While linesPerPage < linesPerPageRange

                    sLine = _ReadFileImprimir.ReadLine
                    If sLine Is Nothing Then Exit While

                    ' Without the guillotine option, "<gui></gui>" markers are stripped from the
                    ' line.
                    If sAciona <> "S" Then sLine = sLine.Replace("<gui></gui>", "")
                    e.Graphics.DrawString(sLine, _oFontPrint, Brushes.Black, CType(sMargEsq, Single), height)
                    ' Stops right after the last line is drawn, so the counter is not advanced
                    ' past it.
                    If _ReadFileImprimir.EndOfStream Then Exit While
                    linesPerPage = linesPerPage + 1
                    height += 15.0F

                End While

                ' Another page is requested only when the last read produced a line and the reader
                ' still has data.
                If sLine IsNot Nothing Then
                    If _ReadFileImprimir.EndOfStream Then
                        e.HasMorePages = False
                    Else
                        e.HasMorePages = True
                    End If
                Else
                    e.HasMorePages = False
                End If

            End If
            End Using

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro prtDoc_PrintPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
