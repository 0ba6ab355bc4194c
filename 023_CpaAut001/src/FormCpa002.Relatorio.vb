' Builds the PED101 order report from the selected rows of ProdutosDataGridView as a fixed-width
' text file in the current directory and passes its path to Auxiliares.SReport.EnvImp. PED101_Loja
' reads the plain estoque, compra and total columns, while PED101_MultiLoja reads columns whose
' names end with a store code and puts the manufacturer first. Both routines show a FrmShowAlert
' progress window and build the whole report in one string. They write that string once, then
' close the stream, the writer and the window in Finally. Both write to the same per-user file
' name, so each run replaces the previous report.
Imports System.IO

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Names 31 consecutive positions, from Descricao at 0 to Sel at 30; inserting or reordering a
    ''' member shifts the value of every member after it.
    ''' </summary>
    Public Enum Colunas
        Descricao = 0
        Pedido = 1
        Estoque = 2
        Estoque_Minimo = 3
        Demanda_Informada = 4
        Demanda_Calculada = 5
        Atendido = 6
        Compra = 7
        Unitario = 8
        Total = 9
        Embalagem = 10
        Sugestao = 11
        Linha = 12
        Fabricante = 13
        Tributacao = 14
        Margem = 15
        Atributo_1 = 16
        Atributo_2 = 17
        ABCQ = 18
        ABCV = 19
        RANKQ = 20
        RANKV = 21
        Ultima_Compra = 22
        Ultima_Venda = 23
        Valor_Compra = 24
        Valor_Venda = 25
        Tributado = 26
        Codigo = 27
        Seq = 28
        Faltas = 29
        Sel = 30

    End Enum

    Public Delegate Sub _Bkp(bHab As Boolean)

    ''' <summary>
    ''' Single-store report: takes stock, purchase quantity and total from the unsuffixed columns
    ''' and puts the company's fantasy name in the first header line.
    ''' </summary>
    Private Sub PED101_Loja()
        Dim _Stream As FileStream = Nothing
        Dim _Arq_W As StreamWriter = Nothing
        Dim _Arquivo = String.Empty
        Dim _Conteudo = String.Empty
        Dim _VlrTotal, _VlrCompra, _Registros As Decimal
        Dim frm As New Auxiliares.FrmShowAlert
        _VlrTotal = 0
        _VlrCompra = 0
        _Registros = 0

        Try

            ' An empty grid only shows a message and creates no file; a grid with rows but none
            ' selected still produces a report with headers, zero items and zero totals.
            If ProdutosDataGridView.Rows.Count > 0 Then

                'Aguarde 
                frm.lblMSG.Text = "Aguarde..."
                frm.Show(Me)
                frm.Refresh()
                frm.lblMSG.Refresh()

                'EXCLUI O ARQUIVO PED101 DO USUÁRIO
                _Arquivo = CurDir() & "\PED101" & Almevik.ProPublicas.sUser & ".TXT"
                If File.Exists(_Arquivo) Then
                    File.Delete(_Arquivo)
                End If
                'CRIA ARQUIVO NO DIRETORIO
                _Stream = New FileStream(_Arquivo, FileMode.Create)
                ' Every header line starts with "CAB=", while item and footer lines do not, so any
                ' header line added here needs the same prefix.
                _Conteudo = "CAB=" & Auxiliares.Publicas.drEmpresa("DSC_FANTASIA").ToString & vbNewLine

                'Monta o cabecalho
                _Conteudo &= "CAB=" & "SISTEMA WELSAREL".PadRight(17) & " PED101 - PEDIDO" & Space(39) & "GERACAO: " & Auxiliares.Publicas.objDATA.DToCT(Date.Now) & vbNewLine
                _Conteudo &= "CAB=" & Auxiliares.Publicas.objSTR.PadL("_", 100, "_") & vbNewLine
                _Conteudo &= "CAB=USUARIO " & Almevik.ProPublicas.sUser & vbNewLine
                _Conteudo &= "CAB=" & Auxiliares.Publicas.objSTR.PadL("_", 100, "_") & vbNewLine
                ' The header widths match the item fields below: code 14, description 50, stock 8,
                ' quantity 9, price 9 and manufacturer 5, each followed by one space.
                _Conteudo &= "CAB=" & "CÓDIGO".PadRight(14) & " " & "DESCRIÇÃO".PadRight(50) & " " & "ESTOQUE".PadLeft(8) & " " & "QTDE".PadLeft(9) & " " & "PREÇOS".PadLeft(9) & " FABRI" & vbNewLine


                'MONTA OS ITENS DO RELATORIO
                For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                    ' The label is updated for every row, selected or not, and Refresh repaints
                    ' the window because the loop runs on the UI thread without processing
                    ' messages.
                    frm.lblMSG.Text = ProdutosDataGridView.Rows(i).Cells("descricao").Value
                    frm.Refresh()
                    frm.lblMSG.Refresh()

                    With ProdutosDataGridView.Rows(i)
                        ' Only rows whose sel cell value converts to True are written and counted.
                        If .Cells("sel") IsNot Nothing AndAlso .Cells("sel").Value Then

                            Dim _Venda As Integer
                            Dim _Orcam As Integer

                            If .Cells("venda").Value IsNot Nothing Then _Venda = .Cells("venda").Value
                            If .Cells("orcamento").Value IsNot Nothing Then _Orcam = .Cells("orcamento").Value

                            _Conteudo &= Auxiliares.Publicas.objSTR.PadR(.Cells("codigo").Value, 14, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadR(.Cells("descricao").Value, 50, CChar(" ")) & Space(1)
                            ' Quantities are formatted with iCasasQtd decimals and money values
                            ' with iCasasVlr decimals, and then padded on the left so they align
                            ' to the right.
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(.Cells("estoque").Value, Almevik.ProPublicas.iCasasQtd, True), 8, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(.Cells("compra").Value, Almevik.ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(.Cells("total").Value, Almevik.ProPublicas.iCasasVlr, True), 9, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadR(.Cells("fabricante").Value, 5, CChar(" ")) & Space(1)
                            _Conteudo &= vbNewLine

                            ' The totals add the raw cell values, not the formatted text, so
                            ' rounding in FormatDec does not affect the sums.
                            _VlrTotal += ProdutosDataGridView.Rows(i).Cells("total").Value
                            _VlrCompra += ProdutosDataGridView.Rows(i).Cells("compra").Value
                            _Registros = _Registros + 1

                        End If
                    End With
                Next

                'Monta o rodape
                _Conteudo &= vbNewLine
                ' Footer alignment: 16 characters of label, 9 of count and 41 spaces reach column
                ' 66, and "Totais   " adds 9 more to reach 75. The quantity column also starts at
                ' 75 (14+1+50+1+8+1), so the totals sit under QTDE and PREÇOS.
                _Conteudo &= "TOTAL DE ITENS: " & Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(_Registros, 0, True), 9, CChar(" "))
                _Conteudo &= Space(41)
                _Conteudo &= "Totais   " & Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(_VlrCompra, Almevik.ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(_VlrTotal, Almevik.ProPublicas.iCasasVlr, True), 9, CChar(" "))


                'INCERE O CONTEUDO NO ARQUIVO
                _Arq_W = New StreamWriter(_Stream, System.Text.Encoding.Default)
                ' Encoding.Default uses the system's ANSI code page for the accented header text,
                ' and WriteLine adds a final newline after the footer.
                _Arq_W.WriteLine(_Conteudo)
                ' Closing the writer here flushes the content to disk before the path is handed to
                ' EnvImp; the Finally block closes the writer and stream again on every exit path.
                _Arq_W.Close()

                ' The progress window is closed before the hand-off, and Finally calls FechaShow
                ' again, so on success FechaShow runs twice for the same form.
                Auxiliares.Auxiliar.FechaShow(frm)

                ' The single-store report passes an empty last argument, where PED101_MultiLoja
                ' passes its store code.
                Auxiliares.SReport.EnvImp("Relatório Gerado com Sucesso !", "CLI010", _Arquivo, Me, "")

            Else
                MessageBox.Show(Me, "Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            ' Any failure, such as a missing column or a locked file, ends up here; Exit Sub still
            ' runs the Finally block.
            MessageBox.Show(Me, ex.Message, "Erro Ped101", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        Finally
            If _Stream IsNot Nothing Then
                _Stream.Close()
            End If
            If _Arq_W IsNot Nothing Then
                _Arq_W.Close()
            End If
            Auxiliares.Auxiliar.FechaShow(frm)
        End Try

    End Sub

    ''' <summary>
    ''' Multi-store report for one store: every value column name has sCodLoja appended, and the
    ''' first header line shows the store code and description.
    ''' </summary>
    Private Sub PED101_MultiLoja(sCodLoja As String, sDscLoja As String)
        Dim _Stream As FileStream = Nothing
        Dim _Arq_W As StreamWriter = Nothing
        Dim _Arquivo = String.Empty
        Dim _Conteudo = String.Empty
        Dim _VlrTotal, _VlrCompra, _Registros As Decimal

        _VlrTotal = 0
        _VlrCompra = 0
        _Registros = 0

        Dim frm As New Auxiliares.FrmShowAlert

        Try

            If ProdutosDataGridView.Rows.Count > 0 Then

                'Aguarde 
                frm.lblMSG.Text = "Aguarde..."
                frm.Show(Me)
                frm.Refresh()
                frm.lblMSG.Refresh()

                'EXCLUI O ARQUIVO PED101 DO USUÁRIO
                _Arquivo = CurDir() & "\PED101" & Almevik.ProPublicas.sUser & ".TXT"
                If File.Exists(_Arquivo) Then
                    File.Delete(_Arquivo)
                End If
                'CRIA ARQUIVO NO DIRETORIO
                _Stream = New FileStream(_Arquivo, FileMode.Create)
                ' The store's code and description replace the company fantasy name used by the
                ' single-store routine.
                _Conteudo = "CAB=" & sCodLoja & " - " & sDscLoja & vbNewLine

                'Monta o cabecalho
                _Conteudo &= "CAB=" & "SISTEMA WELSAREL".PadRight(17) & " PED101 - PEDIDO" & Space(39) & "GERACAO: " & Auxiliares.Publicas.objDATA.DToCT(Date.Now) & vbNewLine
                _Conteudo &= "CAB=" & Auxiliares.Publicas.objSTR.PadL("_", 100, "_") & vbNewLine
                _Conteudo &= "CAB=USUARIO " & Almevik.ProPublicas.sUser & vbNewLine
                _Conteudo &= "CAB=" & Auxiliares.Publicas.objSTR.PadL("_", 100, "_") & vbNewLine
                ' Here the 5-character manufacturer column comes first, which moves every later
                ' column 6 characters to the right.
                _Conteudo &= "CAB=FABRI " & "CÓDIGO".PadRight(14) & " " & "DESCRIÇÃO".PadRight(50) & " " & "ESTOQUE".PadLeft(8) & " " & "QTDE".PadLeft(9) & " " & "PREÇOS".PadLeft(9) & vbNewLine

                'MONTA OS ITENS DO RELATORIO
                For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1

                    frm.lblMSG.Text = ProdutosDataGridView.Rows(i).Cells("descricao").Value
                    frm.Refresh()
                    frm.lblMSG.Refresh()

                    With ProdutosDataGridView.Rows(i)
                        If .Cells("sel") IsNot Nothing AndAlso .Cells("sel").Value Then

                            _Conteudo &= Auxiliares.Publicas.objSTR.PadR(.Cells("fabricante").Value, 5, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadR(.Cells("codigo").Value, 14, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadR(.Cells("descricao").Value, 50, CChar(" ")) & Space(1)
                            ' A store code of "02" reads the cells estoque02, compra02 and
                            ' total02; if the grid lacks such a column, Cells throws and the Catch
                            ' block reports it.
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(.Cells("estoque" & sCodLoja).Value, Almevik.ProPublicas.iCasasQtd, True), 8, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(.Cells("compra" & sCodLoja).Value, Almevik.ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                            _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(.Cells("total" & sCodLoja).Value, Almevik.ProPublicas.iCasasVlr, True), 9, CChar(" ")) & Space(1)
                            _Conteudo &= vbNewLine

                            _VlrTotal += ProdutosDataGridView.Rows(i).Cells("total" & sCodLoja).Value
                            _VlrCompra += ProdutosDataGridView.Rows(i).Cells("compra" & sCodLoja).Value
                            _Registros = _Registros + 1

                        End If
                    End With
                Next

                'Monta o rodape
                _Conteudo &= vbNewLine
                _Conteudo &= "TOTAL DE ITENS: " & Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(_Registros, 0, True), 9, CChar(" "))
                ' 47 spaces instead of 41 make up for the 6-character manufacturer prefix: 25+47+9
                ' = 81, which is where the quantity column starts (6+15+51+9).
                _Conteudo &= Space(47)
                _Conteudo &= "Totais   " & Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(_VlrCompra, Almevik.ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                _Conteudo &= Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(_VlrTotal, Almevik.ProPublicas.iCasasVlr, True), 9, CChar(" "))


                'INCERE O CONTEUDO NO ARQUIVO
                _Arq_W = New StreamWriter(_Stream, System.Text.Encoding.Default)
                _Arq_W.WriteLine(_Conteudo)
                _Arq_W.Close()

                Auxiliares.Auxiliar.FechaShow(frm)

                ' Passes sCodLoja to EnvImp as its last argument.
                Auxiliares.SReport.EnvImp("Relatório Gerado com Sucesso !", "CLI010", _Arquivo, Me, sCodLoja)

            Else
                MessageBox.Show(Me, "Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Ped101", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        Finally
            If _Stream IsNot Nothing Then
                _Stream.Close()
            End If
            If _Arq_W IsNot Nothing Then
                _Arq_W.Close()
            End If
            Auxiliares.Auxiliar.FechaShow(frm)
        End Try

    End Sub

End Class
