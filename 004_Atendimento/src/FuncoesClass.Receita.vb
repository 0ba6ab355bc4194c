' Sales-screen helpers that work on the product DataGridView by fixed cell indexes and on DataRows
' by column name. For one product, a table of promotion options is built, each option is priced,
' and one is returned either from the operator's choice in a browser dialog or directly from a
' given promotion code. The prescription routine sends the grid's rows with quantity to the
' prescription form, clears earlier prescription data on every row, and copies the returned
' prescription fields back onto the matching rows. Smaller helpers merge per-unit discount cells,
' wrap text to a fixed width and look up a product through a substance search. Each routine
' rethrows any failure as a new Exception whose message holds the routine's name and the original
' message.
Imports System.Data
Imports System.Data.SqlClient
Imports Conexao.GenericSql
Imports Microsoft.Reporting.WinForms

Partial Public Class FuncoesClass

#Region "PROMOÇÃO VENDA CASADA"
    'RETORNAR PRODUTO
    ''' <summary>
    ''' Returns the chosen promotion row, or Nothing when none applies. bEscPromo ends True only
    ''' when the browser closes with no row selected. Picking the "0" row returns Nothing with
    ''' bEscPromo False.
    ''' </summary>
    Public Shared Function PromocaoProduto(oComando As Conexao.GenericCommand, drProd As DataRow, sCodPromocao As String, bLinha As Boolean, iWtela As IWin32Window, ByRef bEscPromo As Boolean, sCodPadrao As String) As DataRow

        ' dtProduto collects the options: a seed row built from the promotion lookup and the
        ' product's own price is added first when that lookup returns a row, and the
        ' product-specific query below reads into this same table.
        Dim dtPromocao As New DataTable
        Dim dtProduto As New DataTable
        ' sTabela holds the discount table code passed to Rtdsc002 when options are priced.
        Dim sTabela As String = New String(String.Empty)

        Try
            ' Defaults, so any path that finds no option returns Nothing with bEscPromo False.
            PromocaoProduto = Nothing
            bEscPromo = False
            ' With no default code, promotion "0" is looked up; otherwise sCodPadrao is used. Both
            ' branches build an identical seed row, and only the promotion code differs.
            If sCodPadrao = String.Empty Then
                oComando.CommandText = ComandoClass.SelectPromocao(Almevik.ProPublicas.sCodLoja, "0")
                If _oAdo.GenericReadSql(dtPromocao, oComando, "TB_PROMOCAO", Nothing, True) Then
                    If dtPromocao.Rows.Count > 0 Then
                        dtProduto.Columns.Add("COD_PRODUTO")
                        dtProduto.Columns.Add("COD_PROMOCAO")
                        dtProduto.Columns.Add("DSC_PROMOCAO")
                        dtProduto.Columns.Add("NRO_DESCONTO")
                        dtProduto.Columns("NRO_DESCONTO").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("VLR_FINAL")
                        dtProduto.Columns("VLR_FINAL").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("VALOR_CADASTRO")
                        dtProduto.Columns("VALOR_CADASTRO").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("VALOR_PROMO")
                        dtProduto.Columns.Add("STATUS_PRODUTO")
                        dtProduto.Columns.Add("FLAG_TABELA")
                        dtProduto.Columns.Add("QTD_COMPRE")
                        dtProduto.Columns("QTD_COMPRE").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("QTD_PAGUE")
                        dtProduto.Columns("QTD_PAGUE").DataType = GetType(Decimal)
                        ' The seed row has discount 0 and quantities 0, and VLR_FINAL,
                        ' VALOR_CADASTRO and VALOR_PROMO all start at the product's VALOR_VENDA.
                        ' For example, a VALOR_VENDA of 12.50 puts 12.50 in all three.
                        dtProduto.Rows.Add(drProd("COD_PRODUTO").ToString, dtPromocao.Rows(0)("COD_PROMOCAO").ToString, dtPromocao.Rows(0)("DSC_PROMOCAO").ToString, 0, drProd("VALOR_VENDA"), drProd("VALOR_VENDA"), drProd("VALOR_VENDA"), dtPromocao.Rows(0)("STATUS_PROMOCAO").ToString, dtPromocao.Rows(0)("FLAG_TABELA").ToString, 0, 0)
                    End If
                End If
            Else
                oComando.CommandText = ComandoClass.SelectPromocao(Almevik.ProPublicas.sCodLoja, sCodPadrao)
                If _oAdo.GenericReadSql(dtPromocao, oComando, "TB_PROMOCAO", Nothing, True) Then
                    If dtPromocao.Rows.Count > 0 Then
                        dtProduto.Columns.Add("COD_PRODUTO")
                        dtProduto.Columns.Add("COD_PROMOCAO")
                        dtProduto.Columns.Add("DSC_PROMOCAO")
                        dtProduto.Columns.Add("NRO_DESCONTO")
                        dtProduto.Columns("NRO_DESCONTO").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("VLR_FINAL")
                        dtProduto.Columns("VLR_FINAL").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("VALOR_CADASTRO")
                        dtProduto.Columns("VALOR_CADASTRO").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("VALOR_PROMO")
                        dtProduto.Columns.Add("STATUS_PRODUTO")
                        dtProduto.Columns.Add("FLAG_TABELA")
                        dtProduto.Columns.Add("QTD_COMPRE")
                        dtProduto.Columns("QTD_COMPRE").DataType = GetType(Decimal)
                        dtProduto.Columns.Add("QTD_PAGUE")
                        dtProduto.Columns("QTD_PAGUE").DataType = GetType(Decimal)
                        dtProduto.Rows.Add(drProd("COD_PRODUTO").ToString, dtPromocao.Rows(0)("COD_PROMOCAO").ToString, dtPromocao.Rows(0)("DSC_PROMOCAO").ToString, 0, drProd("VALOR_VENDA"), drProd("VALOR_VENDA"), drProd("VALOR_VENDA"), dtPromocao.Rows(0)("STATUS_PROMOCAO").ToString, dtPromocao.Rows(0)("FLAG_TABELA").ToString, 0, 0)
                    End If
                End If
            End If
            ' The line query takes only sCodPromocao, while the product query also takes
            ' sCodPadrao. Both use the parameters set next, which are cleared first so nothing
            ' from the earlier lookup stays on the shared command.
            If bLinha Then
                oComando.CommandText = ComandoClass.SelectLinPromocao(sCodPromocao)
            Else
                oComando.CommandText = ComandoClass.SelectPrdPromocao(sCodPromocao, sCodPadrao)
            End If
            With oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                .AddWithValue("@CODPRODUTO", drProd("COD_PRODUTO"))
            End With


            ' The discount table is chosen in this order: the client's COD_TIPO_DESCONTO, then the
            ' company's COD_DESCONTO_VENDEDOR, then 3. The integer 3 is stored as the string "3"
            ' by implicit conversion.
            If TorneRia.publica.oCliDataRow IsNot Nothing Then
                sTabela = TorneRia.publica.oCliDataRow("COD_TIPO_DESCONTO").ToString.Trim()
            End If
            If sTabela = String.Empty Then
                sTabela = Trim(Auxiliares.Publicas.drEmpresa("COD_DESCONTO_VENDEDOR").ToString)
            End If
            If sTabela = String.Empty Then
                sTabela = 3
            End If
            If _oAdo.GenericReadSql(dtProduto, oComando, "TB_PROMO_PRODUTO", Nothing, True) Then
                If dtProduto.Rows.Count > 0 Then
                    For Each drProduto As DataRow In dtProduto.Rows
                        ' With bLinha set, or when FLAG_TABELA isn't "F", VALOR_PROMO is the
                        ' dVlLiq that Rtdsc002 returns for the row's NRO_DESCONTO applied to the
                        ' product's VALOR_VENDA under sTabela. Rows flagged "F" keep their own
                        ' VLR_FINAL. The seed row is priced the same way.
                        If bLinha OrElse drProduto("FLAG_TABELA").ToString <> "F" Then
                            Dim objstr As New Almevik.Desconto.strRetorno
                            Almevik.Desconto.Rtdsc002(0, 0, drProduto("NRO_DESCONTO"), 0, 0, drProd("VALOR_VENDA"), sTabela, 1, 0, objstr)
                            drProduto("VALOR_PROMO") = Auxiliares.Publicas.objAUX.FormatDec(objstr.dVlLiq, Almevik.ProPublicas.iCasasVlr)
                        Else
                            drProduto("VALOR_PROMO") = Auxiliares.Publicas.objAUX.FormatDec(drProduto("VLR_FINAL"), Almevik.ProPublicas.iCasasVlr)
                        End If
                        ' NRO_DESCONTO is rounded to two places only after it has been used to
                        ' price the row.
                        drProduto("NRO_DESCONTO") = Auxiliares.Publicas.objAUX.FormatDec(drProduto("NRO_DESCONTO"), 2)
                    Next
                    ' An empty sCodPromocao means the operator chooses. The browser shows every
                    ' option, seed row included, under the product description as title.
                    If sCodPromocao = String.Empty Then
                        Dim FormBrowse As New Almevik.Formbrowser
                        FormBrowse._sTipo = "M"
                        FormBrowse._sTitulo = drProd("DSC_PRODUTO")
                        FormBrowse._objData = dtProduto
                        FormBrowse.ShowDialog(iWtela)

                        ' A selection whose code isn't "0" is returned. Choosing the "0" row
                        ' returns Nothing with bEscPromo False, while closing with nothing
                        ' selected sets bEscPromo True, so callers can tell a cancel from choosing
                        ' no promotion.
                        If FormBrowse._dtSel.Rows.Count > 0 AndAlso FormBrowse._dtSel.Rows(0)("COD_PROMOCAO").ToString <> "0" Then
                            PromocaoProduto = FormBrowse._dtSel.Rows(0)
                            bEscPromo = False
                        Else
                            bEscPromo = FormBrowse._dtSel.Rows.Count <= 0
                        End If
                        FormBrowse.Dispose()
                    Else
                        ' With a given promotion code no dialog is shown. The second row is
                        ' returned when one exists, which passes over the first row (the seed row
                        ' when one was added); otherwise the only row is returned.
                        If dtProduto.Rows.Count > 1 Then
                            PromocaoProduto = dtProduto.Rows(1)
                        Else
                            PromocaoProduto = dtProduto.Rows(0)
                        End If
                        bEscPromo = False
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro PromocaoProduto" & vbCrLf & ex.Message)
        End Try
    End Function
    'FUNÇÕES AUXILIARES
    Public Shared Sub JuntaDesc(ByRef ProdutoDataGridView As DataGridView)
        ' Each row's two per-unit discount amounts in cells 27 and 28 are folded into cell 27.
        ' Cell 24 gets them as a percentage of the unit price (cell 15 divided by cell 14), cells
        ' 28 and 25 are zeroed, and cell 30 gets the discounted line total.
        Dim dDscCab As Decimal = 0
        Dim dDscTotal As Decimal = 0
        Dim dVlrTot As Decimal = 0

        Try
            If ProdutoDataGridView.Rows.Count > 0 Then
                For i = 0 To ProdutoDataGridView.Rows.Count - 1
                    With ProdutoDataGridView.Rows(i)
                        dDscCab = 0 : dDscTotal = 0
                        ' Rows whose quantity in cell 14 is zero or negative are left unchanged,
                        ' which also keeps that cell from being used as a divisor.
                        If .Cells(14).Value > 0 Then
                            dDscCab = Convert.ToDecimal(.Cells(27).Value) + Convert.ToDecimal(.Cells(28).Value)
                            ' Example: quantity 2 and cell 15 = 20 give a unit price of 10. Cells
                            ' 27 = 1.00 and 28 = 0.50 give 1.50, so the percentage is 150 / 10 =
                            ' 15.00 and the total is 20 − 2 × 1.50 = 17.00. A zero in cell 15
                            ' makes the divisor zero, and the exception surfaces as Erro
                            ' JuntaDesc.
                            dDscTotal = Auxiliares.Publicas.objAUX.FormatDec((dDscCab * 100) / Convert.ToDecimal(.Cells(15).Value / .Cells(14).Value), 2)
                            dVlrTot = Auxiliares.Publicas.objAUX.FormatDec(.Cells(15).Value - (.Cells(14).Value * dDscCab), Almevik.ProPublicas.iCasasVlr)
                            .Cells(27).Value = dDscCab
                            .Cells(24).Value = dDscTotal
                            .Cells(28).Value = 0
                            .Cells(25).Value = 0
                            .Cells(30).Value = Auxiliares.Publicas.objAUX.FormatDec(dVlrTot, Almevik.ProPublicas.iCasasVlr)
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Erro JuntaDesc" & vbCrLf & ex.Message)
        End Try
    End Sub
#End Region

#Region "PRODUTOS RECEITA"
    ''' <summary>
    ''' Returns True only when the prescription form closes without _bSair and with at least one
    ''' prescription. On every path that reaches the dialog, dtReceita is replaced by the form's
    ''' table.
    ''' </summary>
    Public Shared Function Receita(wTela As IWin32Window, ByRef ProdutoDataGridView As DataGridView, sPromoLabel As String, ByRef dtReceita As DataTable, Optional iSel As Integer = -1, Optional bVerProdutos As Boolean = False) As Boolean
        Dim FormReceita As New FormReceita
        Dim bExiste As Boolean = False
        Dim iSeq As Integer

        Try
            If TorneRia.publica.oDepDataRow IsNot Nothing Then
                FormReceita._drDep = TorneRia.publica.oDepDataRow
            End If
            If TorneRia.publica.oCliDataRow IsNot Nothing Then
                FormReceita._drCliente = TorneRia.publica.oCliDataRow
            End If

            FormReceita.TabelaLabel.Text = sPromoLabel
            FormReceita._dtPrdReceita = New DataTable()
            ' Only rows with a non-empty quantity above 0 go to the form; AndAlso keeps the
            ' numeric comparison off empty cells. VLR_TOTAL_FINAL stays empty because only seven
            ' values are added.
            If ProdutoDataGridView.Rows.Count > 0 Then
                With FormReceita._dtPrdReceita
                    .Columns.Add("COD_PRODUTO")
                    .Columns.Add("DSC_PRODUTO")
                    .Columns.Add("QTD_PRODUTO")
                    .Columns.Add("IDE_SEQFIS")
                    .Columns.Add("IDE_RECEITA")
                    .Columns.Add("FLG_CONTROLE")
                    .Columns.Add("COD_RECEITUARIO")
                    .Columns.Add("VLR_TOTAL_FINAL")
                    For iLinha = 0 To ProdutoDataGridView.Rows.Count - 1
                        With ProdutoDataGridView.Rows(iLinha)
                            If Convert.ToString(.Cells(14).Value) <> String.Empty AndAlso .Cells(14).Value > 0 Then
                                ' Cell mapping: code 2, description 3, quantity 14, IDE_SEQFIS 23,
                                ' IDE_RECEITA 91, FLG_CONTROLE 60, COD_RECEITUARIO 62. Cells 2 and
                                ' 23 are used again later to find the grid row.
                                FormReceita._dtPrdReceita.Rows.Add(Trim(.Cells(2).Value), Trim(.Cells(3).Value), Trim(.Cells(14).Value), Trim(.Cells(23).Value), Convert.ToString(.Cells(91).Value).Trim, Trim(.Cells(60).Value.ToString), Trim(.Cells(62).Value.ToString))

                            End If
                        End With
                    Next
                End With
            End If

            ' Existing prescriptions are handed back so the form can show them. iSel is passed
            ' only when it is positive.
            If dtReceita.Rows.Count > 0 Then
                FormReceita._dtReceita = dtReceita
                If iSel > 0 Then
                    FormReceita._iSel = iSel
                End If
            End If
            FormReceita._bVerProdutos = bVerProdutos
            FormReceita.ShowDialog(wTela)

            ' The new DataTable is replaced at once by the form's _dtReceita, which becomes the
            ' caller's table.
            dtReceita = New DataTable
            dtReceita = FormReceita._dtReceita

            ''Limpa receitas anteriores.
            For iLinha = 0 To ProdutoDataGridView.Rows.Count - 1
                ' Clearing runs on every row before the result is checked, so it also happens when
                ' the form is cancelled or returns no prescriptions. Rows are then refilled only
                ' from what the form returned.
                LimpaReceita(iLinha, ProdutoDataGridView)
            Next

            If FormReceita._bSair Then
                Return False
            ElseIf dtReceita.Rows.Count = 0 Then
                Return False
            Else

                With FormReceita._dtPrdReceita
                    If .Rows.Count > 0 Then
                        For iRec = 0 To .Rows.Count - 1
                            ' A form row is tied to the grid by matching both product code (cell
                            ' 2) and IDE_SEQFIS (cell 23), so two lines of the same product stay
                            ' apart. The first matching row wins.
                            If .Rows(iRec)("IDE_RECEITA").ToString <> String.Empty Then
                                'grava produtos que estão relacionados a receita
                                For i = 0 To ProdutoDataGridView.Rows.Count - 1
                                    If ProdutoDataGridView.Rows(i).Cells(2).Value = .Rows(iRec)("COD_PRODUTO") AndAlso ProdutoDataGridView.Rows(i).Cells(23).Value = .Rows(iRec)("IDE_SEQFIS") Then
                                        bExiste = True
                                        iSeq = i
                                        Exit For
                                    End If
                                Next
                            End If
                            ' The prescription fields from the dtReceita row with the same
                            ' IDE_RECEITA are copied into cells 77 to 100, and the search stops at
                            ' the first such row.
                            If bExiste Then
                                For i = 0 To dtReceita.Rows.Count - 1
                                    If .Rows(iRec)("IDE_RECEITA") = dtReceita.Rows(i)("IDE_RECEITA") Then
                                        With ProdutoDataGridView.Rows(iSeq)
                                            .Cells(77).Value = dtReceita.Rows(i)("NRO_CRM")
                                            .Cells(78).Value = dtReceita.Rows(i)("DTA_RECEITA")
                                            .Cells(79).Value = dtReceita.Rows(i)("COD_CID")
                                            .Cells(80).Value = dtReceita.Rows(i)("COD_TIPO_DOCUMENTO")
                                            .Cells(81).Value = dtReceita.Rows(i)("COD_ORGAO")
                                            .Cells(88).Value = dtReceita.Rows(i)("DSC_COMPRADOR")
                                            .Cells(83).Value = dtReceita.Rows(i)("NRO_DOCUMENTO")
                                            .Cells(84).Value = dtReceita.Rows(i)("COD_UF")
                                            .Cells(85).Value = dtReceita.Rows(i)("NRO_IDADE")
                                            .Cells(86).Value = dtReceita.Rows(i)("FLG_SEXO")
                                            .Cells(87).Value = dtReceita.Rows(i)("FLG_PROLONGADO")
                                            .Cells(82).Value = dtReceita.Rows(i)("DSC_PACIENTE")
                                            .Cells(89).Value = dtReceita.Rows(i)("DSC_NOTIFICACAO")
                                            .Cells(91).Value = dtReceita.Rows(i)("IDE_RECEITA")
                                            .Cells(92).Value = dtReceita.Rows(i)("NRO_CEP")
                                            .Cells(93).Value = dtReceita.Rows(i)("NOME_LOGRADOURO")
                                            .Cells(94).Value = dtReceita.Rows(i)("NRO_IMOVEL")
                                            .Cells(95).Value = dtReceita.Rows(i)("BAIRRO")
                                            .Cells(96).Value = dtReceita.Rows(i)("MUNICIPIO")
                                            .Cells(97).Value = dtReceita.Rows(i)("NRO_FONE")
                                            .Cells(98).Value = dtReceita.Rows(i)("COD_CLIENTE")
                                            .Cells(99).Value = dtReceita.Rows(i)("COD_DEPENDENTE")
                                            .Cells(100).Value = dtReceita.Rows(i)("DSC_OBSERVACAO")

                                        End With
                                        Exit For

                                    End If
                                Next
                            End If
                            ' bExiste is reset for each form row so an earlier match can't carry
                            ' over to a row with an empty IDE_RECEITA or no matching grid row.
                            bExiste = False
                        Next
                    End If
                End With
                'incluir os dados que receberam do formreceita.
                Receita = True
                dtReceita = FormReceita._dtReceita
            End If

        Catch ex As Exception
            Throw New Exception("Receita - " & vbCrLf & ex.Message)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Splits sTexto at each sSeparador and wraps every piece into lines of at most iTamanho
    ''' characters, with trailing spaces removed. The result replaces lsTexto.
    ''' </summary>
    Public Shared Sub SepararTexto(iTamanho As Integer, sTexto As String, ByRef lsTexto As String(), sSeparador As String)
        Dim arrTexto As String()
        Dim sParte As String
        Dim iLinhas As Integer
        Dim iTamatu As Integer = 0
        lsTexto = Nothing

        Try
            ' Turning the separator into vbCr lets one Split break the text at both the separator
            ' and any carriage returns already present.
            sTexto = sTexto.Replace(sSeparador, vbCr)
            arrTexto = sTexto.Split(vbCr)

            For i = 0 To arrTexto.Length - 1
                sParte = arrTexto(i)
                sParte = RTrim(sParte)
                ' Example: with iTamanho 10, a piece of 13 characters needs ceiling(1.3) = 2
                ' lines. It is padded to 20 and cut into "ABCDEFGHIJ" and "KLM". An empty piece
                ' still yields one empty line.
                iLinhas = Math.Ceiling(sParte.Length / iTamanho)
                If iLinhas = 0 Then iLinhas = 1
                sParte = sParte.PadRight(iLinhas * iTamanho)
                For j = 1 To sParte.Length Step iTamanho
                    If Not lsTexto Is Nothing Then iTamatu = lsTexto.Length
                    ' The array grows by one element per chunk. On the first chunk lsTexto is
                    ' Nothing, so iTamatu stays 0 and Resize creates a one-element array.
                    Array.Resize(lsTexto, iTamatu + 1)
                    lsTexto(lsTexto.Length - 1) = RTrim(sParte.Substring(j - 1, iTamanho))
                Next
            Next

        Catch ex As Exception
            Throw New Exception("Erro SepararTexto" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the substance search and, when a row is chosen, resolves it to a product through
    ''' PesquisaProduto. Returns True only when that lookup succeeds.
    ''' </summary>
    Public Shared Function SubsDetalhe(wTela As IWin32Window, ByRef drProd As DataRow, drPromo As DataRow, bCaixa As Boolean, oComando As Conexao.GenericCommand) As Boolean
        Dim drDet As DataRow = Nothing
        Dim bSubs As Boolean = False
        Dim FormPesq As Almevik.Formsl001
        Try
            SubsDetalhe = False
            FormPesq = New Almevik.Formsl001
            ' A company COD_RAMO of "M", in any case, opens the search in mode "S"; any other
            ' value opens it in mode "D".
            If Auxiliares.Publicas.drEmpresa("COD_RAMO").ToString.ToUpper = "M" Then
                FormPesq.cOpcao = "S"
            Else
                FormPesq.cOpcao = "D"
            End If

            FormPesq.ShowDialog(wTela)
            If FormPesq.bSair = False Then
                If FormPesq.drPesquisa IsNot Nothing Then
                    drDet = FormPesq.drPesquisa
                    If drDet IsNot Nothing Then
                        ' The chosen row's trimmed COD_DETALHE is passed with drProd, which is
                        ' passed on by reference, along with a new Barra.
                        If PesquisaProduto(drDet("COD_DETALHE").ToString.Trim(), True, drProd, drPromo, bCaixa, oComando, New Almevik.ProPublicas.Barra, bSubs, False, False, "") Then
                            SubsDetalhe = True
                        Else
                            ' The notice is shown only when bSubs is still False after the lookup
                            ' fails.
                            If bSubs = False Then MessageBox.Show(wTela, "Não há Produto Vinculado a Substância Informada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("SubsDetalhe - " & vbCrLf & ex.Message)
        End Try
    End Function
End Class
