' Shared helpers of FuncoesClass for the sales screen's product grid and the checks made while
' items are added to it. The grid columns are addressed by fixed index throughout: column 2 holds
' the product code, column 7 the "C" cancel mark, column 14 the quantity, and columns 17 and 18
' the quantity-promotion code and its "Q" marker. SizeGridCancel writes the "C" mark that
' VerificaQtdProd later skips when totalling a product. VerificaPromoQtd reads and writes columns
' 17 and 18. VoltaInfoProdutos rebuilds the grid from a backup grid. The other functions check
' seller, stock, terminal, quantity and price-change permission, showing message boxes or calling
' Autoriza where user input is needed.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Drawing.Printing
Imports Conexao.ConexaoClass
Imports PBM.PBMClass
Imports PBM.PBMClass.PBMEnumerador
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports TorneRia
Imports Almevik.ProGlobais
Imports Auxiliares.FuncoesGlobais
Imports Integracao.WebRef
Imports Integracao.Acesso
Imports Integracao.Gravacao
Imports Conexao.Permissao

Partial Public Class FuncoesClass


    ''' <summary>
    ''' Sets column widths for a narrow (under 580 px) or wide grid, for either layout chosen by
    ''' bCheck, then trims visible columns pixel by pixel so the reserved scrollbar space and most
    ''' of column 6's width fit. Any failure is rethrown with "Erro SizeGrid" prefixed to its
    ''' message.
    ''' </summary>
    Public Shared Sub SizeGrid(ByRef dgvPrd As System.Windows.Forms.DataGridView, ByVal bCheck As Boolean)

        ' Difference between the grid's width and the sum the wide layout expects; a negative
        ' value is a deficit shaved from the columns.
        Dim dblAjuste As Decimal = 0
        ' Pixels the final loop must remove from other columns; starts at 17 when a vertical
        ' scrollbar is shown.
        Dim dblShowScroll As Integer = 0
        Try

            With dgvPrd

                ' The file is looked up relative to the process's current directory; its presence
                ' alone turns on the vertical scrollbar.
                If System.IO.File.Exists("scrollbarvertical.txt") = True Then
                    .ScrollBars = ScrollBars.Both
                    dblShowScroll = 17
                Else
                    .ScrollBars = ScrollBars.Horizontal
                End If

                .Columns(16).Width = 11
                ' Width is an Integer compared with a string literal, so the string is converted
                ' to a number at run time.
                If (dgvPrd.Size.Width < "580") Then

                    .Columns(6).Width = 13

                    If bCheck Then
                        .Columns(15).Width = 60 'preço
                        .Columns(0).Width = 18 'produt
                        .Columns(2).Width = 100 'codbarra
                        .Columns(3).Width = 55 'referencia
                        .Columns(14).Width = 50 'qtd
                        .Columns(13).Width = 65 'vlr unitario
                        .Columns(4).Width = 30 'pbmcomp
                        .Columns(5).Width = 25 'ali
                        .Columns(30).Width = 65 'vlr tot
                        .Columns(20).Width = 45 'tka est
                        .Columns(22).Width = 50 'lote
                    Else
                        .Columns(15).Width = 70 'preço
                        .Columns(1).Width = 22 'produt
                        .Columns(3).Width = 135 'referencia
                        .Columns(20).Width = 45 'tka est
                        .Columns(14).Width = 50 'qtd
                        .Columns(13).Width = 80 'vlr unitario
                        .Columns(30).Width = 100 'vlr tot
                        .Columns(22).Width = 47 'lote
                    End If

                Else

                    ' Wide layout: base widths are tuned for one exact grid width (1054 when
                    ' bCheck, 1052 otherwise), and any other width is balanced through column 3.
                    .Columns(6).Width = 24

                    Dim dctMeio As Decimal
                    Dim dctPreco As Decimal
                    Dim dctUni As Decimal
                    Dim dctTot As Decimal
                    Dim dctProd As Decimal
                    Dim dctQtd As Decimal
                    Dim dctEst As Decimal

                    If bCheck Then
                        dctProd = 180
                        dctMeio = 235
                        dctPreco = 80
                        dctUni = 80
                        dctTot = 110
                        dctQtd = 70
                        dctEst = 90

                        ' Example: width 1000 gives 1000 - 819 = 181, so column 3 takes all 181 px
                        ' and the others keep their base widths.
                        If dgvPrd.Size.Width <> "1054" Then
                            dblAjuste = .Size.Width - 819
                            ' Below 100 px column 3 is held at 100 and the shortfall goes
                            ' negative. For width 900: 81 - 100 = -19.
                            If (dblAjuste < 100) Then
                                dctMeio = 100
                                dblAjuste -= dctMeio
                            End If
                            If dblAjuste < 0 Then

                                ' Each step removes 10 px from one column while more than 10 px
                                ' are still missing, then gives the last few pixels to the next
                                ' column. For -19: column 13 drops from 80 to 70, leaving -9, and
                                ' column 14 goes from 80 to 71.
                                If dblAjuste < -10 Then
                                    dctUni -= 10
                                    dblAjuste += 10

                                    If dblAjuste < -10 Then
                                        dctPreco -= 10
                                        dblAjuste += 10

                                        If dblAjuste < -10 Then
                                            dctTot -= 10
                                            dblAjuste += 10

                                            If dblAjuste < -10 Then
                                                dctQtd -= 10
                                                dblAjuste += 10

                                                If dblAjuste < -10 Then
                                                    dctEst -= 10
                                                    dblAjuste += 10
                                                    ' Column 30's width absorbs whatever deficit is left
                                                    ' once the five 10 px cuts are used.
                                                    If dblAjuste < -10 Then
                                                        dctProd += dblAjuste
                                                        dblAjuste = -dblAjuste
                                                    Else
                                                        dctProd += dblAjuste
                                                    End If
                                                Else
                                                    dctEst += dblAjuste
                                                End If

                                            Else
                                                dctQtd += dblAjuste
                                            End If

                                        Else
                                            dctTot += dblAjuste
                                        End If

                                    Else
                                        dctPreco += dblAjuste
                                    End If


                                Else
                                    dctUni += dblAjuste
                                End If


                            Else
                                ' No deficit: column 3 takes the whole positive difference, even
                                ' when that is smaller or larger than its base 235.
                                dctMeio = dblAjuste
                            End If

                        End If

                        .Columns(0).Width = 30 'produt
                        .Columns(2).Width = 100 'codbarra
                        .Columns(3).Width = dctMeio 'referencia
                        .Columns(4).Width = 35  'pbmcomp
                        .Columns(5).Width = 35  'ali
                        ' Widths follow the variable names, not the trailing labels: column 14
                        ' gets dctPreco, column 15 dctTot, column 20 dctQtd, column 22 dctEst and
                        ' column 30 dctProd.
                        .Columns(13).Width = dctUni 'vlr unitario
                        .Columns(14).Width = dctPreco 'qtd
                        .Columns(15).Width = dctTot 'preço
                        .Columns(20).Width = dctQtd  'tka est
                        .Columns(22).Width = dctEst  'lote
                        .Columns(30).Width = dctProd  'vlr tot
                    Else
                        dctProd = 170
                        dctMeio = 285
                        dctPreco = 100
                        dctUni = 100
                        dctTot = 150

                        dctQtd = 70
                        dctEst = 100

                        ' Same balancing as the bCheck branch, with 748 as the fixed sum and 130
                        ' as the minimum for column 3; width 800 gives 52, column 3 at 130 and a
                        ' deficit of -78 spread over columns 13 to 22.
                        If dgvPrd.Size.Width <> "1052" Then
                            dblAjuste = .Size.Width - 748
                            If (dblAjuste < 130) Then
                                dctMeio = 130
                                dblAjuste -= dctMeio
                            End If
                            If dblAjuste < 0 Then

                                If dblAjuste < -10 Then
                                    dctUni -= 10
                                    dblAjuste += 10

                                    If dblAjuste < -10 Then
                                        dctPreco -= 10
                                        dblAjuste += 10

                                        If dblAjuste < -10 Then
                                            dctTot -= 10
                                            dblAjuste += 10

                                            If dblAjuste < -10 Then
                                                dctQtd -= 10
                                                dblAjuste += 10

                                                If dblAjuste < -10 Then
                                                    dctEst -= 10
                                                    dblAjuste += 10
                                                    If dblAjuste < -10 Then
                                                        dctProd += dblAjuste
                                                        dblAjuste = -dblAjuste
                                                    Else
                                                        dctProd += dblAjuste
                                                    End If
                                                Else
                                                    dctEst += dblAjuste
                                                End If

                                            Else
                                                dctQtd += dblAjuste
                                            End If

                                        Else
                                            dctTot += dblAjuste
                                        End If

                                    Else
                                        dctPreco += dblAjuste
                                    End If


                                Else
                                    dctUni += dblAjuste
                                End If

                            Else
                                dctMeio = dblAjuste
                            End If

                        End If

                        .Columns(1).Width = 35
                        .Columns(3).Width = dctMeio 'referencia
                        .Columns(13).Width = dctUni 'vlr unitario
                        .Columns(14).Width = dctPreco 'qtd
                        .Columns(15).Width = dctTot 'preço
                        .Columns(20).Width = dctQtd  'tka est
                        .Columns(22).Width = dctEst  'lote
                        .Columns(30).Width = dctProd  'vlr tot
                    End If

                End If

                ' Adds column 6's width minus 2 to the pixels to remove. Example: narrow layout
                ' with no scrollbar file gives 0 + 13 - 2 = 11 px.
                dblShowScroll += .Columns(6).Width - 2

                If dblShowScroll > 0 Then

                    ' Round-robin: each pass takes 1 px from every visible column except 2, 6 and
                    ' 16, stopping as soon as the count reaches zero, so the trim is spread evenly
                    ' rather than taken from one column.
                    Do While dblShowScroll > 0
                        For i As Integer = 0 To (dgvPrd.ColumnCount - 1)

                            If dgvPrd.Columns(i).Visible Then
                                If i <> 2 AndAlso i <> 6 AndAlso i <> 16 Then
                                    dgvPrd.Columns(i).Width -= 1
                                    dblShowScroll -= 1
                                End If

                            End If
                            If dblShowScroll <= 0 Then
                                Exit For
                            End If
                        Next
                    Loop
                End If
            End With


        Catch ex As Exception
            Throw New Exception("Erro SizeGrid" & vbNewLine & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Marks row icount as cancelled. It writes "C" into columns 6 and 7, which VerificaQtdProd
    ''' checks, and zeroes or clears the row's value, stock and promotion fields.
    ''' </summary>
    Public Shared Sub SizeGridCancel(ByRef dgvAux As System.Windows.Forms.DataGridView, ByVal icount As Integer)
        Try
            ' DefaultCellStyle belongs to the column, so every row's column 6 turns red; only
            ' cancelled rows carry a value there.
            dgvAux.Columns(6).DefaultCellStyle.ForeColor = Color.Red
            With dgvAux.Rows(icount)
                .Cells(6).Value = "C"
                .Cells(7).Value = "C"
                ' The unit value is reformatted with iCasasVlr decimals and copied into column 13,
                ' so both columns show the same text.
                .Cells(12).Value = objAUX.FormatDec(.Cells(12).Value, iCasasVlr, True)
                .Cells(13).Value = .Cells(12).Value
                .Cells(19).Value = String.Empty
                .Cells(20).Value = String.Empty
                .Cells(21).Value = String.Empty
                .Cells(22).Value = String.Empty
                ' Runs before columns 15 and 30 are set, so those two always end up as a formatted
                ' zero in this method.
                DisplayBlankIfZero(dgvAux.Rows(icount))
                .Cells(15).Value = objAUX.FormatDec("0", iCasasVlr, True)
                .Cells(30).Value = objAUX.FormatDec("0", iCasasVlr, True)
                .Cells(73).Value = String.Empty
                .Cells(71).Value = 0
                .Cells(72).Value = 0
                .Cells(90).Value = 0

            End With
        Catch ex As Exception
            Throw New Exception("Erro SizeGridCancel" & vbNewLine & ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Looks up the user by store, user code and module through SelectVerificaUsuario and returns
    ''' True when at least one row comes back. On a hit, drVendedor receives the first row. bF7 is
    ''' refreshed only when bCheck is False. On a miss, both ByRef outputs keep the values the
    ''' caller passed in.
    ''' </summary>
    Public Shared Function Vendedor(ByRef sCodUsuario As String, oComando As Conexao.GenericCommand, ByRef drVendedor As DataRow, Optional bCheck As Boolean = False, Optional ByRef bF7 As Boolean = False) As Boolean

        Dim dtVendedor As New DataTable
        Try
            Vendedor = False

            oComando.CommandText = ComandoClass.SelectVerificaUsuario

            Dim oParam = oComando.Parameters
            ' The command object is reused by callers, so earlier parameters are removed before
            ' this query's three are added.
            oParam.Clear()
            oParam.AddWithValue("@CODLOJA", sCodLoja)
            oParam.AddWithValue("@CODUSUARIOSISTEMA", sCodUsuario)
            oParam.AddWithValue("@IDMODULO", Auxiliares.Auxiliar.Atendimento.PdvNovoApoVenda)

            If _oAdo.GenericReadSql(dtVendedor, oComando, "TB_USUARIO_SISTEMA", Nothing, True) AndAlso dtVendedor.Rows.Count > 0 Then
                Vendedor = True
                If bCheck = False Then
                    bF7 = Conexao.Permissao.Autoriza_Modulo_Funcao(Auxiliares.Auxiliar.Atendimento.VendaF7, sCodUsuario, Almevik.ProPublicas.sCodLoja, oComando.Connection, False, "", False)
                End If
                drVendedor = dtVendedor.Rows(0)
            End If


        Catch ex As Exception
            Throw New Exception("Erro Vendedor" & vbNewLine & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Returns True when the requested quantity fits in QTA_ESTOQUE or bAutori is already True. A
    ''' controlled product (FLAG_CONTROLE "S") with bSemEstPsico False only gets a warning and
    ''' returns False. Any other shortage asks the user and then Autoriza. Example: quantity 5,
    ''' stock 3, flag "N" leads to a Yes/No prompt, and if Autoriza succeeds the result is True and
    ''' bAutori becomes True.
    ''' </summary>
    Public Shared Function VerificaEstoque(ByVal dQtd As Decimal, ByVal sUser As String, ByVal sNroVenda As String, drProd As DataRow, oComando As Conexao.GenericCommand, Optional bCheck As Boolean = False, Optional bSemEstPsico As Boolean = False, Optional ByRef bAutori As Boolean = False) As Boolean
        Try
            VerificaEstoque = False

            If dQtd > drProd.Item("QTA_ESTOQUE") AndAlso bAutori = False Then

                If drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" AndAlso bSemEstPsico = False Then
                    MessageBox.Show("Produto " & drProd.Item("DSC_PRODUTO") & "," & vbNewLine & "Sem ESTOQUE para Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    If MessageBox.Show("Produto " & drProd.Item("DSC_PRODUTO") & "," & vbNewLine & "Sem ESTOQUE para Venda !" & vbNewLine & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        VerificaEstoque = Autoriza(Auxiliares.Auxiliar.Atendimento.ProdutoNaoemUso, bCheck, oComando, sNroVenda, sUser, Nothing,
                                        drProd.Item("COD_PRODUTO").ToString.Trim, Nothing, False, False)
                        ' bAutori is ByRef, so once set, later calls that pass the same variable
                        ' skip the stock check entirely.
                        If VerificaEstoque AndAlso bAutori = False Then
                            bAutori = True
                        End If
                    End If
                End If

            Else
                VerificaEstoque = True

            End If


        Catch ex As Exception
            Throw New Exception("VerificaEstoque - " & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Same rules as the DataRow overload, with stock, control flag, code and description passed as
    ''' values. Here the flag is compared exactly, so the caller must pass it without surrounding
    ''' spaces to match "S".
    ''' </summary>
    Public Shared Function VerificaEstoque(ByVal dQtd As Decimal, ByVal sUser As String, ByVal sNroVenda As String,
                                    dQtdEst As Decimal, sFlgControle As String, sCodProd As String, sDscProd As String,
                                    oComando As Conexao.GenericCommand, bCheck As Boolean, bSemEstPsico As Boolean, ByRef bAutori As Boolean) As Boolean
        Try
            VerificaEstoque = False

            If dQtd > dQtdEst AndAlso bAutori = False Then

                If sFlgControle = "S" AndAlso bSemEstPsico = False Then
                    MessageBox.Show("Produto " & sDscProd & "," & vbNewLine & "Sem ESTOQUE para Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    If MessageBox.Show("Produto " & sDscProd & "," & vbNewLine & "Sem ESTOQUE para Venda !" & vbNewLine & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        VerificaEstoque = Autoriza(Auxiliares.Auxiliar.Atendimento.ProdutoNaoemUso, bCheck, oComando, sNroVenda, sUser, Nothing,
                                       sCodProd, Nothing, False, False)
                        If VerificaEstoque AndAlso bAutori = False Then
                            bAutori = True
                        End If
                    End If
                End If

            Else
                VerificaEstoque = True

            End If


        Catch ex As Exception
            Throw New Exception("VerificaEstoque - " & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Decides whether the terminal may sell. When _bPaf is set, only terminal "99" passes.
    ''' Otherwise the PDVVUF object is asked with the company's UF and "store|terminal". On failure
    ''' sMsg gets a fixed support message; on success it gets the object's MensagemObrigatoria in
    ''' upper case.
    ''' </summary>
    Public Shared Function VerificaSAThomo(ByVal sterminal As String, ByRef sMsg As String) As Boolean

        Dim objPDV As New PDVVUF.clsPDVVUF
        Try
            If _bPaf Then
                If sterminal = "99" Then
                    VerificaSAThomo = True
                Else
                    VerificaSAThomo = False
                End If
            Else
                VerificaSAThomo = objPDV.GetRetorno(PDVVUF.eFuncao.TipoMsg, drEmpresa("UF").ToString.Trim, sCodLoja & "|" & sterminal)
            End If
            If VerificaSAThomo = False Then
                sMsg = "Terminal Não Permitido Entre em Contato com seu Suporte !"
            Else
                sMsg = objPDV.MensagemObrigatoria.ToUpper
            End If

        Catch ex As Exception
            Throw New Exception("VerificaSAThomo - " & vbNewLine & ex.Message)
        End Try


    End Function


    ''' <summary>
    ''' Replaces an empty or zero quantity with 1, formatted with iCasasQtd decimals. Text that is
    ''' not a number makes Convert.ToDecimal throw, which is rethrown with a "VerificaQtd" prefix.
    ''' </summary>
    Public Shared Sub VerificaQtd(ByRef QtdTextBox As System.Windows.Forms.TextBox)

        Try
            If QtdTextBox.Text.Trim = String.Empty OrElse Convert.ToDecimal(QtdTextBox.Text) = 0 Then
                QtdTextBox.Text = objAUX.FormatDec(1, iCasasQtd, True)
            End If
        Catch ex As Exception
            Throw New Exception("VerificaQtd" & vbNewLine & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Totals column 14 over rows whose column 2 equals sCodProd and whose column 7 is not "C", so
    ''' cancelled rows are skipped. Example: rows of 2 and 3 with a cancelled row of 4 give 5. The
    ''' result is 0 when no row matches.
    ''' </summary>
    Public Shared Function VerificaQtdProd(ByVal ProdutoDataGridView As System.Windows.Forms.DataGridView, ByVal sCodProd As String) As Decimal

        Try
            VerificaQtdProd = 0

            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                With ProdutoDataGridView.Rows(i)
                    If .Cells(7).Value <> "C" AndAlso sCodProd = .Cells(2).Value Then
                        VerificaQtdProd += .Cells(14).Value


                    End If
                End With

            Next

        Catch ex As Exception
            Throw New Exception("Erro VerificaQtdProd" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Applies quantity promotions. Ordered quantities are first summed per product code. The
    ''' promotions for those codes are then read. Each product gets the tier with the highest
    ''' QTD_COMPRE not above its total, and that promotion code is written into every grid row of
    ''' the product. The function returns True whenever it returns without an exception.
    ''' </summary>
    Public Shared Function VerificaPromoQtd(oComando As Conexao.GenericCommand, ByRef ProdutoDataGridView As System.Windows.Forms.DataGridView) As Boolean
        Dim dt As New DataTable
        Dim dtCompra As New DataTable
        Dim drCond As DataRow()
        Dim bAdd As Boolean
        Dim iPosCompra As Integer
        Dim sListProd As String = New String(CType(String.Empty, Char()))
        Dim sPromoQtd As String = New String(CType(String.Empty, Char()))

        Try
            VerificaPromoQtd = True
            Configuracao(Nothing, "PROMOCAO", "QUANTIDADE", sPromoQtd, ProPublicas.ConfiguracaoEnum.ClassDll, String.Empty, sCodLoja, TipoConexao.Normal, "R")

            ' An empty setting counts as "S", so the feature is on unless configured with another
            ' value.
            If sPromoQtd = String.Empty Then
                sPromoQtd = "S"
            Else
                sPromoQtd = sPromoQtd.ToUpper
            End If

            If sPromoQtd = "S" Then
                With dtCompra
                    .Columns.Add("COD_PRODUTO")
                    .Columns.Add("QTD_PEDIDO", GetType(Decimal))
                    .Columns.Add("COD_PROMOCAO")
                End With

                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    bAdd = True
                    iPosCompra = -1
                    With ProdutoDataGridView.Rows(i)
                        ' Linear search of the aggregate table; if the code repeats, iPosCompra
                        ' ends on the last match.
                        For j As Integer = 0 To dtCompra.Rows.Count - 1
                            If dtCompra.Rows(j)("COD_PRODUTO") = .Cells(2).Value Then
                                bAdd = False
                                iPosCompra = j
                            End If
                        Next
                        If bAdd Then
                            ' A product enters the aggregate only when its first row has no
                            ' promotion code in column 17. Later rows of the same code add their
                            ' quantity whatever column 17 holds.
                            If .Cells(17).Value Is DBNull.Value OrElse .Cells(17).Value Is Nothing OrElse .Cells(17).Value = String.Empty Then
                                ' Only two values are given, so COD_PROMOCAO starts as DBNull; the
                                ' check further down relies on this.
                                dtCompra.Rows.Add(.Cells(2).Value, .Cells(14).Value)
                            End If
                        Else
                            With dtCompra.Rows(iPosCompra)
                                .Item("QTD_PEDIDO") += ProdutoDataGridView.Rows(i).Cells(14).Value
                            End With
                        End If
                    End With
                Next
                'SE TER PRODUTO FAZ A QUERY
                For i As Integer = 0 To dtCompra.Rows.Count - 1
                    If sListProd <> String.Empty Then sListProd &= ","

                    ' Builds a list such as 'A','B' for the query's product filter.
                    sListProd &= "'" & dtCompra.Rows(i)("COD_PRODUTO") & "'"
                Next
                If sListProd <> String.Empty Then

                    ' The promotion date is the company's billing date from drEmpresa, converted
                    ' by DToS.
                    oComando.CommandText = ComandoClass.SelectPromoQtd(sListProd, sCodLoja, _oData.DToS(drEmpresa("DTA_FATURAMENTO")))

                    If _oAdo.GenericReadSql(dt, oComando, "Promocao", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        For i As Integer = 0 To dtCompra.Rows.Count - 1
                            With dtCompra.Rows(i)
                                ' Sorted by QTD_COMPRE descending, so the first tier not above the
                                ' ordered total is the largest one reached. Example: tiers 6 and 3
                                ' with 4 ordered give the tier-3 promotion; 2 ordered gives none.
                                drCond = dt.Select("COD_PRODUTO ='" & .Item("COD_PRODUTO") & "'", "QTD_COMPRE DESC")
                                If Not drCond Is Nothing AndAlso drCond.Length > 0 Then
                                    If drCond.Length = 1 Then
                                        If drCond(0)("QTD_COMPRE") <= .Item("QTD_PEDIDO") Then
                                            .Item("COD_PROMOCAO") = drCond(0)("COD_PROMOCAO")
                                        End If
                                    Else
                                        For j As Integer = 0 To drCond.Length - 1
                                            If drCond(j)("QTD_COMPRE") <= .Item("QTD_PEDIDO") Then
                                                .Item("COD_PROMOCAO") = drCond(j)("COD_PROMOCAO")
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                ' Only products that reached a tier are written back. Every grid
                                ' row of that code gets "Q" in column 18 and the promotion code in
                                ' column 17, including rows skipped during aggregation.
                                If .Item("COD_PROMOCAO") IsNot DBNull.Value AndAlso .Item("COD_PROMOCAO") IsNot Nothing AndAlso .Item("COD_PROMOCAO") <> String.Empty Then
                                    For j As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                        With ProdutoDataGridView.Rows(j)
                                            If .Cells(2).Value = dtCompra.Rows(i)("COD_PRODUTO") Then
                                                VerificaPromoQtd = True
                                                .Cells(18).Value = "Q"
                                                .Cells(17).Value = dtCompra.Rows(i)("COD_PROMOCAO")
                                            End If
                                        End With
                                    Next
                                End If
                            End With
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro FuncoesClas.VerificaPromoQtd" & vbNewLine & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Returns True only when a discount or zero value is requested, the store setting is "S", and
    ''' the user flag is "S", or the user flag is "Z" with bZero set. Example: setting "S", user
    ''' "Z", bDesc only, gives False.
    ''' </summary>
    Public Shared Function VerificaValor(bDesc As Boolean, ByRef sAltConfig As String, sAltUsuario As String, bZero As Boolean) As Boolean

        Try
            VerificaValor = False

            ' sAltConfig is ByRef and acts as a cache: once the caller's variable holds a value,
            ' the configuration is not read again. "N" is passed in as the value used when nothing
            ' is stored.
            If sAltConfig = String.Empty Then
                sAltConfig = "N"
                Configuracao(Nothing, "VALOR", "ALTERACAO DE VALOR", sAltConfig, ProPublicas.ConfiguracaoEnum.ClassDll, String.Empty, sCodLoja, TipoConexao.Normal, "RW")
            End If

            If bDesc OrElse bZero Then
                If sAltConfig.ToUpper = "S" Then
                    If sAltUsuario.ToUpper = "S" Then
                        VerificaValor = True
                    ElseIf sAltUsuario.ToUpper = "Z" Then
                        If bZero Then
                            VerificaValor = True
                        End If

                    End If
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro Verificavalor" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Restores the product grid from the backup grid. If the target has no columns it is built
    ''' first with Desenhar, otherwise its rows are cleared. The copy is by column index over the
    ''' backup's column count, so the target needs at least that many columns.
    ''' </summary>
    Public Shared Sub VoltaInfoProdutos(ByRef dvgBkp As DataGridView, ByRef ProdutoDataGridView As DataGridView, bCheck As Boolean)
        Try
            If dvgBkp IsNot Nothing AndAlso dvgBkp.Rows.Count > 0 Then
                If ProdutoDataGridView.ColumnCount = 0 Then
                    Desenhar(ProdutoDataGridView, bCheck)
                Else
                    ProdutoDataGridView.Rows.Clear()
                End If
                For i = 0 To dvgBkp.Rows.Count - 1
                    ' Rows with an empty product code in column 2 are not copied, such as a blank
                    ' trailing row.
                    If dvgBkp.Rows(i).Cells(2).Value IsNot Nothing AndAlso dvgBkp.Rows(i).Cells(2).Value.ToString <> String.Empty Then
                        Dim iNovaLinha As Integer = ProdutoDataGridView.Rows.Add()
                        For j As Integer = 0 To dvgBkp.ColumnCount - 1
                            ProdutoDataGridView.Rows(iNovaLinha).Cells(j).Value = dvgBkp.Rows(i).Cells(j).Value
                        Next
                    End If
                Next
                ' The caller's backup variable is replaced by an empty grid with no rows, so a
                ' second call does nothing until a new backup is made.
                dvgBkp = New DataGridView
            End If
        Catch ex As Exception
            Throw New Exception("VoltaInfoProdutos - " & vbNewLine & ex.Message)

        End Try

    End Sub
End Class
