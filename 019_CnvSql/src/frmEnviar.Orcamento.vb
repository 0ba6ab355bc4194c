' Converts open quotes from the register tables into insert commands for a local database, and
' maps invoice rows into note and movement-item structures. OrcamentoLocal walks each day of a
' date range and fetches that day's sales and their items. It fills a quote header through
' AlimentaOrc and each item through AlimentaItemOrc, then sends all of one quote's inserts as a
' single command on _oComandoLocal. AlimentaNota and AlimentaitemNota turn invoice header,
' tax-summary and product rows into TB_NOTA and TB_ITENS_MOVIMENTACAO values. The three Construcao
' methods build empty string-column tables, and every column those two mappers read is among them.
Imports Conexao.ADOSeven
Partial Public Class frmEnviar
    Inherits Form

    ''' <summary>
    ''' Builds a fresh TB_ORCAMENTOS from one sales row and returns it through ByRef, so any object
    ''' the caller passed in is replaced. The store code comes from the company row in
    ''' Auxiliares.Publicas.drEmpresa, not from the sale. Any failure is rethrown as a new Exception
    ''' whose text is "Erro AlimentaOrc" plus the original message, and the StreamReader is closed
    ''' in Finally either way.
    ''' </summary>
    Private Sub AlimentaOrc(ByRef strOr As ClassEstrutura.TB_ORCAMENTOS, drOrc As DataRow)
        Dim sArqOr As String = New String(String.Empty)
        Dim sDsTexto As String = New String(String.Empty)
        Dim sr As IO.StreamReader = Nothing
        Try
            strOr = New ClassEstrutura.TB_ORCAMENTOS
            strOr.sCOD_ATENDENTE = drOrc("CD_USER").ToString.Trim
            strOr.sCOD_CLIENTE = drOrc("CD_CLI").ToString.Trim
            ' The emptiness test runs on the trimmed value, so a CD_DEPN1 holding only spaces
            ' falls back to CD_DEPN.
            If drOrc("CD_DEPN1").ToString.Trim <> String.Empty Then
                strOr.sCOD_DEPENDENTE = drOrc("CD_DEPN1").ToString.Trim
            Else
                strOr.sCOD_DEPENDENTE = drOrc("CD_DEPN").ToString.Trim
            End If
            strOr.sCOD_ENTREGADOR = String.Empty
            strOr.sCOD_LOJA = Auxiliares.Publicas.drEmpresa("COD_LOJA").ToString.Trim
            strOr.sCOD_TERMINAL = drOrc("CD_MAQ").ToString.Trim
            ' Emission date and movement time are joined with one space, so a date D and a time T
            ' give "D T". OrcamentoLocal passes this value to every item of the quote.
            strOr.sDTA_ORCAMENTO = drOrc("DT_EMIS") + " " & drOrc("HR_MOV")
            strOr.sNRO_ORCAMENTO = drOrc("NR_VDA").TRIM
            ' ToUpper makes the test case-insensitive. Status "A" or "a" becomes "V", and any
            ' other status is kept uppercased, so "c" becomes "C".
            If drOrc("ST_REG").ToString.ToUpper = "A" Then
                strOr.sSTS_ORCAMENTO = "V"
            Else
                strOr.sSTS_ORCAMENTO = drOrc("ST_REG").ToString.ToUpper
            End If
            strOr.sCOD_TIPO_DESCONTO = drOrc("ID_ACUCLI").ToString()
            strOr.sTIP_PAGAMENTO = drOrc("TP_PGT")
            ' Each percentage and value is converted only when its source text is not blank.
            ' Otherwise the field keeps whatever the freshly created structure holds.
            If drOrc("PC_DSC1").ToString.Trim <> String.Empty Then
                strOr.dPER_DESCONTO = Convert.ToDecimal(drOrc("PC_DSC1"))
            End If
            If drOrc("PC_SERV").ToString.Trim <> String.Empty Then
                strOr.dPER_SERVICO = Convert.ToDecimal(drOrc("PC_SERV"))
            End If
            If drOrc("VL_LIQ").ToString.Trim <> String.Empty Then
                strOr.dVLR_ORCAMENTO = Convert.ToDecimal(drOrc("VL_LIQ"))
            End If
            ' A blank or zero VL_LIQ falls back to VL_SEG. VL_LIQ 0 with VL_SEG 15.50 gives 15.50,
            ' while VL_LIQ 12 leaves VL_SEG unread.
            If strOr.dVLR_ORCAMENTO = 0 Then
                If drOrc("VL_SEG").ToString.Trim <> String.Empty Then
                    strOr.dVLR_ORCAMENTO = Convert.ToDecimal(drOrc("VL_SEG"))
                End If
            End If
            strOr.dVLR_TROCA = 0
            strOr.dVLR_TROCO = 0
            strOr.sNRO_PEDIDO = drOrc("NR_PVD").ToString.Trim
            ' The match is exact and case-sensitive after trimming. "PEDID" gives V, "ROMAN" gives
            ' C, and anything else, empty included, gives E.
            Select Case drOrc("CD_USER3").ToString.Trim
                Case "PEDID"
                    strOr.sFLG_EXPEDICAO = "V"
                Case "ROMAN"
                    strOr.sFLG_EXPEDICAO = "C"
                Case Else
                    strOr.sFLG_EXPEDICAO = "E"
            End Select

            ' The path is built from the process's current directory at call time, not the
            ' executable's folder. Sale 123 with current directory C:\Dados gives
            ' C:\Dados\M123.TXT. When no such file exists, sDSC_ARQUIVO is left as the new
            ' structure holds it.
            sArqOr = CurDir() & "\M" & drOrc("NR_VDA").TRIM & ".TXT"

            If IO.File.Exists(sArqOr) Then
                ' Passing True lets a byte-order mark choose the encoding; without one the reader
                ' decodes as UTF-8. The whole file becomes the quote's text.
                sr = New IO.StreamReader(New IO.FileStream(sArqOr, IO.FileMode.OpenOrCreate), True)

                sDsTexto = sr.ReadToEnd()
                strOr.sDSC_ARQUIVO = sDsTexto
            End If

        Catch ex As Exception
            Throw New Exception("Erro AlimentaOrc" & vbNewLine & ex.Message)
        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Takes start and end dates as strings, converted with oData.SToD and back with oData.DToS. It
    ''' needs _bLocal; without it, it shows a message and returns. Any exception is caught once and
    ''' shown as a message, which also stops every remaining sale and day.
    ''' </summary>
    Private Sub OrcamentoLocal(ByVal sDtInicio As String, ByVal sDtFinal As String)
        Dim dtVenda As New DataTable
        Dim drItemVda As New DataTable
        Dim drNtfc As New DataTable
        Dim sDtVenda As New String(String.Empty)
        Dim sNotaFiscal As New String(String.Empty)
        Dim sDtNota As New String(String.Empty)
        Dim sL_Insert As New Text.StringBuilder
        Dim strOr As New ClassEstrutura.TB_ORCAMENTOS
        Dim strItem As New ClassEstrutura.TB_ITENS_ORCAMENTO
        Dim bExisteOrcamento As Boolean = False

        Try

            If _bLocal Then

                ' The loop runs DateDiff + 1 times from the start date, so the final date itself
                ' is also read. For dates two days apart, the start day, the next day and the final
                ' day are converted, and equal dates convert that single day.
                For dDiaNota As Integer = 0 To DateDiff(DateInterval.Day, oData.SToD(sDtInicio), oData.SToD(sDtFinal))
                    sDtVenda = oData.DToS(oData.SToD(sDtInicio).AddDays(dDiaNota))
                    dtVenda = ClassCaixa.BuscaVdaeStatus("A", sDtVenda, String.Empty)
                    If dtVenda.Rows.Count > 0 Then
                        For i As Integer = 0 To dtVenda.Rows.Count - 1
                            ' Progress shows the day being read, the day's sale count and the
                            ' 1-based position of the current sale.
                            MostrarNatela("Orcamento " + sDtVenda, dtVenda.Rows.Count, i + 1)
                            ' Reset before each sale, so the value handed to the execution call
                            ' never carries over from the previous quote.
                            bExisteOrcamento = False
                            sNotaFiscal = dtVenda.Rows(i)("nr_vda").ToString.Trim
                            drItemVda = New DataTable
                            strOr = New ClassEstrutura.TB_ORCAMENTOS
                            ' Items are looked up by the trimmed sale number. A sale with no items
                            ' is skipped entirely, and no header insert is written for it.
                            drItemVda = ClassCaixa.BuscaItem(sNotaFiscal)
                            If drItemVda.Rows.Count > 0 Then
                                AlimentaOrc(strOr, dtVenda.Rows(i))

                                sL_Insert.AppendLine(ClassCommand.InsertOrcamentos(strOr))
                                For C As Integer = 0 To drItemVda.Rows.Count - 1
                                    strItem = New ClassEstrutura.TB_ITENS_ORCAMENTO
                                    ' Each item gets its 1-based row position plus the header's
                                    ' date and number. Items whose quantity is not above zero are
                                    ' left out of the batch but still use up a position. With
                                    ' quantities 2, 0 and 1, inserts go out for positions 1 and 3.
                                    AlimentaItemOrc(strItem, drItemVda.Rows(C), strOr.sDTA_ORCAMENTO, strOr.sNRO_ORCAMENTO, C + 1)
                                    If strItem.dQTD_PEDIDO > 0 Then
                                        sL_Insert.AppendLine(ClassCommand.InsertItensOrc(strItem))
                                    End If
                                Next

                                ' The quote header and its item inserts go out together in one
                                ' command. The builder is emptied after that call, whether it
                                ' reports success or not.
                                If sL_Insert.ToString() <> String.Empty Then
                                    _oComandoLocal.CommandText = sL_Insert.ToString() + vbNewLine
                                    ' A failed execution only shows a message naming the quote
                                    ' number and date, and the loop goes on to the next sale.
                                    If Not _sqlAdapter.GenericExecSqlNonQuery(_oComandoLocal, True, bExisteOrcamento, True, True) Then
                                        Mensagem("Não Foi Possivel Gravar Orcamento " & strOr.sNRO_ORCAMENTO & " " & strOr.sDTA_ORCAMENTO, False)
                                    End If
                                    sL_Insert.Clear()
                                End If

                            End If

                        Next

                    Else
                        ' A day with no sales shows a message and pauses one second before the
                        ' next day is read.
                        Mensagem("Não Existe Orçamento em Aberto (" + sDtVenda + ")", False)
                        Threading.Thread.Sleep(1000)
                    End If
                Next

            Else
                Mensagem("Não Existe Banco Local Configurado Para Converter Orçamento.", False)
                Exit Sub
            End If

        Catch ex As Exception
            Mensagem("Erro Orcamento" & vbNewLine & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Maps one invoice header row, its tax-summary rows and an optional manufacturer row into a
    ''' new TB_NOTA, returned through ByRef. Single quotes are stripped from the free-text fields.
    ''' The only return is True, because every failure is rethrown with "Erro AlimentaNota" and the
    ''' original message.
    ''' </summary>
    Private Function AlimentaNota(drNtfc() As DataRow, drNota As DataRow, drFab As DataRow, ByRef strNota As TB_NOTA) As Boolean
        Try
            strNota = New TB_NOTA
            strNota.sCOD_FRETE = String.Empty
            strNota.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
            strNota.sCOD_MAQ = drNota("CD_MAQ").ToString
            ' With no manufacturer row, the relation code is empty. The relation flag is set to
            ' "F" in both cases.
            If drFab IsNot Nothing Then
                strNota.sCOD_RELACIONA = drFab("COD_FABRICANTE").ToString
            Else
                strNota.sCOD_RELACIONA = String.Empty
            End If

            strNota.sCOD_USUARIO_SISTEMA = String.Empty
            ' The three additional-info fields are joined with no separator before quotes are
            ' removed, so "ABC", "D'E" and "" give "ABCDE".
            strNota.sDSC_ADICIONAL = (drNota("INF_ADIC1").ToString + drNota("INF_ADIC2").ToString + drNota("INF_ADIC3").ToString).Replace("'", "")
            strNota.sDSC_BAIRRO = drNota("DS_BAIR").ToString.Replace("'", "")
            strNota.sDSC_COMPLEMENTO_TRANS = drNota("DS_COMPL").ToString.Replace("'", "")
            strNota.sDSC_ENDERECO_TRANS = drNota("TR_ENDER").ToString.Replace("'", "")
            strNota.sDSC_FANTASIA_TRANS = drNota("TR_RAZSC").ToString().Replace("'", "")
            strNota.sDSC_INSCRICAO_TRANS = drNota("TR_IES").ToString.Replace("'", "")
            strNota.sDSC_MARCA_TRANS = drNota("TR_MARCA").ToString.Replace("'", "")
            strNota.sDSC_MUNICIPIO_TRANS = drNota("TR_MUNIC").ToString.Replace("'", "")
            strNota.sDTA_EMISSAO = drNota("DT_EMIS").ToString()
            strNota.sDTA_VENCIMENTO = drNota("DT_VENC").ToString()
            strNota.sFLAG_RELACIONA = "F"
            strNota.sFLAG_SITUACAO = drNota("ST_REG").ToString()
            ' The same access-key text fills both the electronic key and the validation key.
            strNota.sKEY_ELETRONICA = drNota("CH_ACES").ToString.Replace("'", "")
            strNota.sKEY_VALIDACAO = drNota("CH_ACES").ToString.Replace("'", "")
            strNota.sNRO_CEP = drNota("NR_CEP").ToString.Replace("'", "")
            strNota.sNRO_CNPJ = drNota("NR_CGCPF").ToString.Replace("'", "")
            strNota.sNRO_CNPJ_TRANS = drNota("TR_CGCPF").ToString.Replace("'", "")
            strNota.sNRO_FONE_TRANS = String.Empty
            strNota.sNRO_MODELO = drNota("NTF_MOD").ToString()
            strNota.sNRO_NOTA = drNota("NR_NOTA").ToString.Replace("'", "")
            strNota.sNRO_SERIE = drNota("NTF_SER").ToString()
            strNota.sNRO_SSERIE = String.Empty
            strNota.sNRO_TRANS = drNota("TR_NUM").ToString.Replace("'", "")
            strNota.sPLC_VEICULO = drNota("TR_PLACA").ToString.Replace("'", "")
            strNota.sUF_ENDERECO = drNota("CD_UF").ToString()
            strNota.sUF_NOTA = drNota("CD_UF").ToString()
            strNota.sUF_TRANS = drNota("TR_UFCAR").ToString()
            ' The table built by ConstrucaoDbNota has string columns, so CDec parses text with the
            ' current culture, and an empty value makes it fail into the rethrow. VL_LIQ feeds
            ' both the base and the liquid value, and VL_BRT feeds both the gross and the note
            ' value.
            strNota.dQTA_ITENS = CDec(drNota("QT_ITENS"))
            strNota.dQTA_PESO_BRUTO = drNota("TR_PBRUT")
            strNota.dQTA_PESO_LIQUIDO = drNota("TR_PLIQ")
            strNota.dQTA_PRODUTO = drNota("QT_PRD")
            strNota.dQTA_TRANS = drNota("TR_QTDE")
            strNota.dVLR_BASE = CDec(drNota("VL_LIQ"))
            strNota.dVLR_BASE_RETIDA = Nothing
            strNota.dVLR_BRUTO = CDec(drNota("VL_BRT"))
            strNota.dVLR_DESCONTO = CDec(drNota("VL_DSC"))
            strNota.dVLR_DESPESAS = CDec(drNota("VL_DESP"))
            strNota.dVLR_FRETE = CDec(drNota("VL_FRET"))
            strNota.dVLR_FRETE_TRANS = Nothing
            strNota.dVLR_LIQUIDO = CDec(drNota("VL_LIQ"))
            strNota.dVLR_NOTA = CDec(drNota("VL_BRT"))
            strNota.dVLR_SEGU = CDec(drNota("VL_SEG"))
            If drNota("VL_PARC") = String.Empty Then
                strNota.dVLR_PARCELA = Nothing
            Else
                strNota.dVLR_PARCELA = drNota("VL_PARC")
            End If
            ' With tax rows present, CFOP and date-hour come from the first row only. The four tax
            ' totals are summed over all rows, skipping blank cells: ICMS "10", "" and "5.5" add
            ' 15.5. With no rows, those totals are cleared and the date-hour falls back to the
            ' trimmed emission date.
            If drNtfc.Length > 0 Then
                strNota.sNRO_CFOP = drNtfc(0)("NRO_CFOP").ToString
                strNota.sDTA_HRA_NOTA = drNtfc(0)("DTA_HRA_NOTA").ToString
                strNota.dVLR_DESCONTO_GERAL = Nothing
                strNota.dVLR_SUBSTITUIDO = Nothing
                strNota.dVLR_IPI = Nothing
                strNota.dVLR_REPASSE = Nothing

                For el As Integer = 0 To drNtfc.Length - 1
                    If drNtfc(el)("VLR_ICMS").ToString.Trim <> String.Empty Then
                        strNota.dVLR_ICMS += drNtfc(el)("VLR_ICMS")
                    End If
                    If drNtfc(el)("VLR_ISENTO").ToString.Trim <> String.Empty Then
                        strNota.dVLR_ISENTO += drNtfc(el)("VLR_ISENTO")
                    End If
                    If drNtfc(el)("VLR_OUTROS").ToString.Trim <> String.Empty Then
                        strNota.dVLR_OUTROS += drNtfc(el)("VLR_OUTROS")
                    End If
                    If drNtfc(el)("VLR_SUBSTITUICAO").ToString.Trim <> String.Empty Then
                        strNota.dVLR_SUBSTITUICAO += drNtfc(el)("VLR_SUBSTITUICAO")
                    End If
                Next

            Else
                strNota.sNRO_CFOP = String.Empty
                strNota.dVLR_ICMS = Nothing
                strNota.dVLR_IPI = Nothing
                strNota.dVLR_ISENTO = Nothing
                strNota.dVLR_OUTROS = Nothing
                strNota.dVLR_REPASSE = Nothing
                strNota.dVLR_DESCONTO_GERAL = Nothing
                strNota.dVLR_SUBSTITUICAO = Nothing
                strNota.dVLR_SUBSTITUIDO = Nothing
                strNota.sDTA_HRA_NOTA = drNota("DT_EMIS").ToString.Trim
            End If
            Return True

        Catch ex As Exception
            Throw New Exception("Erro AlimentaNota" & vbNewLine & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Creates one TB_ITENS_MOVIMENTACAO per product row, each dated sDtNota and given the fixed
    ''' flags R, E and Q, and returns a new list through ByRef. It returns True only when at least
    ''' one item was built, so an empty array gives an empty list and False. Failures are rethrown
    ''' with the method's prefix.
    ''' </summary>
    Private Function AlimentaitemNota(ByVal drProd() As DataRow, ByRef strItens As List(Of TB_ITENS_MOVIMENTACAO), sDtNota As String) As Boolean
        Dim strItem As New TB_ITENS_MOVIMENTACAO
        Try
            strItens = New List(Of TB_ITENS_MOVIMENTACAO)
            For i As Integer = 0 To drProd.Count - 1
                Dim dr As DataRow = drProd(i)

                strItem = New TB_ITENS_MOVIMENTACAO
                ' The product code fills both the EAN and the product code.
                strItem.sCOD_EAN = dr("COD_PRODUTO").ToString()
                strItem.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
                strItem.sCOD_PRODUTO = dr("COD_PRODUTO").ToString()
                strItem.sCOD_SITUACAO = dr("COD_SITUACAO").ToString()
                ' When TestNumeroInt accepts the value, it is treated as a rate: the code becomes
                ' "T" and the rate is divided by 100, so "18" gives 0.18. Otherwise the text
                ' itself becomes the tax code, with rate 0.
                If Auxiliares.Publicas.objAUX.TestNumeroInt(dr("TRIBUTACAO")) Then
                    strItem.sCOD_TRIBUTACAO = "T"
                    strItem.dPER_TRIBUTACAO = Convert.ToDecimal(dr("TRIBUTACAO")) / 100
                Else
                    strItem.sCOD_TRIBUTACAO = dr("TRIBUTACAO")
                    strItem.dPER_TRIBUTACAO = 0
                End If

                strItem.sCOD_UNIDADE = dr("COD_UNIDADE").ToString()
                strItem.sDSC_PRODUTO = dr("DSC_PRODUTO").ToString.Replace("'", "")
                strItem.sDTA_MOVIMENTACAO = sDtNota
                strItem.sFLG_MOVIMENTACAO = "R"
                strItem.sFLG_OPERACAO = "E"
                strItem.sNRO_CFOP = dr("NRO_CFOP").ToString()
                strItem.sNRO_CGCPF = dr("NRO_CNPJ").ToString()
                strItem.sNRO_LOTE = dr("NRO_LOTE").ToString()
                strItem.sNRO_MOVIMENTACAO = dr("NRO_MOVIMENTACAO").ToString()
                strItem.sSTS_ITEM_MOVIMENTACAO = "Q"
                If dr("PER_DESC_1").ToString <> String.Empty Then
                    strItem.dPER_DESC_1 = dr("PER_DESC_1")
                End If

                strItem.dPER_DESC_2 = Nothing
                strItem.dPER_DESC_3 = Nothing

                strItem.dQTD_PEDIDO = CDec(dr("QTD_PEDIDO"))
                strItem.dVLR_BASE = dr("VLR_BASE")
                strItem.dVLR_ITEM = dr("VLR_ITEM")
                ' Discount value is percent times item value over 100, so 10 percent of 50 gives
                ' 5. A present but zero percentage sets the discount value, and so the total
                ' discount, to Nothing.
                If strItem.dPER_DESC_1 > 0 Then
                    strItem.dVLR_DESC_1 = (strItem.dPER_DESC_1 * strItem.dVLR_ITEM) / 100
                Else
                    strItem.dVLR_DESC_1 = Nothing
                End If
                strItem.dVLR_DESC_2 = Nothing
                strItem.dVLR_DESC_3 = Nothing
                If dr("PER_DESC_1").ToString <> String.Empty Then
                    strItem.dVLR_DESC_TOTAL = strItem.dVLR_DESC_1

                End If

                strItem.dVLR_ICMS = dr("VLR_ICMS")
                strItem.dVLR_IPI = dr("VLR_IPI")
                strItem.dVLR_LIQUIDO = dr("VLR_LIQUIDO")
                strItem.dVLR_SUBSTITUICAO = dr("VLR_SUBSTITUICAO")


                strItens.Add(strItem)
                dr = Nothing
            Next
            Return strItens.Count > 0
        Catch ex As Exception
            Throw New Exception("Erro  AlimentaitemNota" & vbNewLine & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Shared, so it touches no form state. It replaces the ByRef table with a new empty one whose
    ''' columns, added without a type, hold strings. Its column set covers every header field
    ''' AlimentaNota reads, and lookup by name ignores case.
    ''' </summary>
    Private Shared Sub ConstrucaoDbNota(ByRef table As DataTable)
        Try
            table = New DataTable()
            table.Columns.Add("nr_vda")
            table.Columns.Add("dt_emis")
            table.Columns.Add("nr_nota")
            table.Columns.Add("cd_maq")
            table.Columns.Add("qt_itens")
            table.Columns.Add("vl_brt")
            table.Columns.Add("vl_dsc")
            table.Columns.Add("vl_liq")
            table.Columns.Add("qt_prd")
            table.Columns.Add("st_reg")
            table.Columns.Add("nr_cgcpf")
            table.Columns.Add("ds_fanta")
            table.Columns.Add("ds_bair")
            table.Columns.Add("ds_compl")
            table.Columns.Add("ds_end")
            table.Columns.Add("ds_munic")
            table.Columns.Add("cd_uf")
            table.Columns.Add("nr_cep")
            table.Columns.Add("nr_fone")
            table.Columns.Add("vl_fret")
            table.Columns.Add("vl_seg")
            table.Columns.Add("vl_desp")
            table.Columns.Add("inf_adic1")
            table.Columns.Add("inf_adic2")
            table.Columns.Add("inf_adic3")
            table.Columns.Add("qt_parc")
            table.Columns.Add("vl_parc")
            table.Columns.Add("nr_perio")
            table.Columns.Add("dt_venc")
            table.Columns.Add("ntf_ser")
            table.Columns.Add("ntf_mod")
            table.Columns.Add("tr_razsc")
            table.Columns.Add("tr_placa")
            table.Columns.Add("tr_ufcar")
            table.Columns.Add("tr_cgcpf")
            table.Columns.Add("tr_ender")
            table.Columns.Add("tr_munic")
            table.Columns.Add("tr_dest")
            table.Columns.Add("tr_ies")
            table.Columns.Add("tr_qtde")
            table.Columns.Add("tr_espec")
            table.Columns.Add("tr_marca")
            table.Columns.Add("tr_num")
            table.Columns.Add("tr_pbrut")
            table.Columns.Add("tr_pliq")
            table.Columns.Add("tr_frpc")
            table.Columns.Add("ch_aces")

        Catch ex As Exception
            Throw New Exception("Erro ConstrucaoDbNota" & vbNewLine & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the empty tax-summary table. AlimentaNota reads NRO_CFOP and DTA_HRA_NOTA from the
    ''' first row and sums the four value columns for ICMS, exempt, other and substitution across
    ''' all rows.
    ''' </summary>
    Private Sub ConstrucaoNtfc(ByRef dtNtfc As DataTable)
        Try
            dtNtfc = New DataTable()
            dtNtfc.Columns.Add("NRO_CFOP")
            dtNtfc.Columns.Add("NRO_CFOP1")
            dtNtfc.Columns.Add("NRO_CNPJ")
            dtNtfc.Columns.Add("DTA_HRA_NOTA")
            dtNtfc.Columns.Add("DSC_INSCRICAO_ESTADUAL")
            dtNtfc.Columns.Add("NRO_MODELO")
            dtNtfc.Columns.Add("NRO_NOTA")
            dtNtfc.Columns.Add("NRO_SERIE")
            dtNtfc.Columns.Add("COD_SITUACAO")
            dtNtfc.Columns.Add("NRO_SERIE1")
            dtNtfc.Columns.Add("TRIBUTACAO")
            dtNtfc.Columns.Add("UF")
            dtNtfc.Columns.Add("VLR_BASE")
            dtNtfc.Columns.Add("VLR_BASE_SUBSTITUICAO")
            dtNtfc.Columns.Add("VLR_ICMS")
            dtNtfc.Columns.Add("VLR_ISENTO")
            dtNtfc.Columns.Add("VLR_OUTROS")
            dtNtfc.Columns.Add("VLR_SUBSTITUICAO")
            dtNtfc.Columns.Add("VLR_NOTA")
        Catch ex As Exception
            Throw New Exception("Erro ConstrucaoNtfc" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the empty product table whose rows AlimentaitemNota maps into movement items. All
    ''' columns are strings, so numeric conversion happens in that mapper.
    ''' </summary>
    Private Sub ConstrucaoNtfd(ByRef dtNtfd As DataTable)
        Try
            dtNtfd = New DataTable()
            dtNtfd.Columns.Add("NRO_CFOP")
            dtNtfd.Columns.Add("NRO_CFOP1")
            dtNtfd.Columns.Add("NRO_CNPJ")
            dtNtfd.Columns.Add("COD_SITUACAO")
            dtNtfd.Columns.Add("DSC_PRODUTO")
            dtNtfd.Columns.Add("DTA_FABRICACAO")
            dtNtfd.Columns.Add("DTA_VALIDADE")
            dtNtfd.Columns.Add("NRO_LOTE")
            dtNtfd.Columns.Add("NRO_MODELO")
            dtNtfd.Columns.Add("NRO_MOVIMENTACAO")
            dtNtfd.Columns.Add("COD_PRODUTO")
            dtNtfd.Columns.Add("NRO_SERIE")
            dtNtfd.Columns.Add("NRO_SERIE1")
            dtNtfd.Columns.Add("COD_SITUACAO1")
            dtNtfd.Columns.Add("TRIBUTACAO")
            dtNtfd.Columns.Add("COD_UNIDADE")
            dtNtfd.Columns.Add("VLR_BASE")
            dtNtfd.Columns.Add("PER_DESC_1")
            dtNtfd.Columns.Add("VLR_IPI")
            dtNtfd.Columns.Add("QTD_PEDIDO")
            dtNtfd.Columns.Add("VLR_SUBSTITUICAO")
            dtNtfd.Columns.Add("VLR_ICMS")
            dtNtfd.Columns.Add("VLR_ITEM")
            dtNtfd.Columns.Add("VLR_LIQUIDO")
        Catch ex As Exception
            Throw New Exception("Erro ConstrucaoNtfd" & vbNewLine & ex.Message)
        End Try

    End Sub

End Class
