' Lets the user pick one report for a purchase order from a one-column grid, runs it, and then
' closes. The caller fills the public fields before showing the form: _drPedido (the order
' header), _dgProduto (the item grid), _bFinalizado and _bTecnica. Load reads _dtCotefacil and,
' when needed, _dtFabricante, and Desenhar then lists the choices. Enter or F12 passes the
' selected row index to VerificaRel, which maps it onto Relatorios and calls one PED routine,
' Arquivo, Etiqueta or GeraTxt. The PED routines and Arquivo walk the grid rows, build fixed-width
' text in memory, and write it to a file in the current directory named after the report and the
' user.
Imports System.IO
Imports Conexao
Imports Auxiliares
Imports Almevik

Public Class FormManure
    ''' <summary>
    ''' Supplies the date formatting used here: DToCT for generation stamps, DToC for order and
    ''' invoice dates, and DToST for the lot query parameters in PED102.
    ''' </summary>
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Set by the caller and only read in this form. Every report indexes its cells by column name
    ''' (codigo, ATENDIDO, VALORCOMPRA, VLRVENDA and others), so an assigned grid that lacks one of
    ''' those columns makes that report raise, and its Catch shows the message.
    ''' </summary>
    Public _dgProduto As New DataGridView
    ''' <summary>
    ''' Shared by Load and the report routines. Its Connection is set in Load and again in PED108,
    ''' and each query only replaces CommandText before calling _oAdo.GenericReadSql.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' The order header row must be assigned before the form loads, because Load reads
    ''' COD_RELACIONA from it. The reports also read NRO_PEDIDO, FLAG_ESTOQUE, EMPRESA,
    ''' DTA_HRA_NOTA, NRO_NOTA and the email account columns from this same row.
    ''' </summary>
    Public _drPedido As DataRow
    ''' <summary>
    ''' Filled in Load. Row 0's FLAG_PEDIDO_TXT decides both whether Desenhar offers the COTEFACIL
    ''' choice and whether VerificaRel acts on it.
    ''' </summary>
    Private _dtCotefacil As DataTable
    ''' <summary>
    ''' Read only in Load, and only when _dtCotefacil has rows and the order carries a COD_RELACIONA
    ''' value. GeraTxt uses its first row.
    ''' </summary>
    Private _dtFabricante As DataTable
    ''' <summary>
    ''' Progress alert. Load and PED108 each create a fresh instance and close it through
    ''' Auxiliar.FechaShow once their work ends.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' The values equal the grid row indexes in the order Desenhar adds them. ETIQUETA and
    ''' COTEFACIL share 5 because Desenhar adds at most one of those two rows, so VerificaRel's
    ''' ETIQUETA case tells them apart with _bFinalizado.
    ''' </summary>
    Public Enum Relatorios
        PEDIDO = 0
        ITENS_RECEBIDOS = 1
        ITENS_RECEBIDO_COMPARATIVO = 2
        FALTA_DO_PEDIDO = 3
        ARQUIVO_TEXTO = 4
        ETIQUETA = 5
        COTEFACIL = 5
    End Enum
    ''' <summary>
    ''' Set by the caller. When True, the sixth choice is ETIQUETA, and PED108 lists only rows with
    ''' ATENDIDO above zero instead of every row.
    ''' </summary>
    Public _bFinalizado As Boolean
    ''' <summary>
    ''' Set by the caller. It makes PED102, PED105 and PED108 print DSC_TECNICO in place of the
    ''' description when that cell is filled. PED102 also widens its columns by 26 and reports under
    ''' the name PED108.
    ''' </summary>
    Public _bTecnica As Boolean
    ''' <summary>
    ''' Rebuilds the choice list so that row N is the report whose Relatorios value is N.
    ''' VerificaRel depends on that order, so a new choice must be added at the same position in the
    ''' enum, in this list and in the Select Case.
    ''' </summary>
    Private Sub Desenhar()
        Try
            ' Clearing only happens when rows already exist; on the first call the grid starts
            ' empty and this step is skipped.
            If RelDataGridView.Rows.Count > 0 Then
                RelDataGridView.Columns.Clear()
                RelDataGridView.Rows.Clear()
            End If
            With RelDataGridView
                .Columns.Add("Relatorio", "RELATORIO")
                .Columns("Relatorio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("Relatorio").Width = 265
                ' PEDIDO = 0, ITENS_RECEBIDOS = 1, ITENS_RECEBIDO_COMPARATIVO = 2, FALTA_DO_PEDIDO = 3, TEXTO = 4, ETIQUETA = 5
                .Rows.Add({"PEDIDO"})
                .Rows.Add({"ITENS RECEBIDOS"})
                .Rows.Add({"RECEBIDO COMPARATIVO"})
                .Rows.Add({"FALTA DO PEDIDO"})
                .Rows.Add({"ARQUIVO TEXTO"})
                ' Sixth row: ETIQUETA when the order is finalized; otherwise COTEFACIL when row
                ' 0's FLAG_PEDIDO_TXT is S after trimming and upper-casing, so " s " also matches.
                ' With neither, the grid has only five rows.
                If _bFinalizado Then .Rows.Add({"ETIQUETA"})
                ' AndAlso stops before Rows(0) is read when the table has no rows, so an empty
                ' result raises no index error.
                If Not _bFinalizado AndAlso _dtCotefacil.Rows.Count >= 1 AndAlso
                    _dtCotefacil.Rows(0).Item("FLAG_PEDIDO_TXT").ToString.Trim.ToUpper = "S" Then .Rows.Add({"COTEFACIL"})
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the configuration and maker rows before drawing the grid. Desenhar has to run after
    ''' the read, because it tests _dtCotefacil.
    ''' </summary>
    Private Sub FormManure_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The shared connection is attached here, and later queries in this form reuse
            ' _oComando with it.
            _oComando.Connection = GenericCommand.GenericConnection
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Verificando Fabricante"
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            ' StringConexao.FabFantasia builds the query for the COTEFACIL entry, and
            ' GenericReadSql fills _dtCotefacil from it.
            _oComando.CommandText = StringConexao.FabFantasia("COTEFACIL")
            _oAdo.GenericReadSql(_dtCotefacil, _oComando, "COTEFACIL", Nothing, True)
            ' The maker query runs only when the COTEFACIL lookup found at least one row and the
            ' order's COD_RELACIONA is not empty.
            If _dtCotefacil.Rows.Count > 0 AndAlso _drPedido.Item("COD_RELACIONA").ToString <> String.Empty Then
                _oComando.CommandText = StringConexao.Fabricante(_drPedido.Item("COD_RELACIONA").ToString, "C", String.Empty, True, False, True)
                _oAdo.GenericReadSql(_dtFabricante, _oComando, "Fabricante", Nothing, True)
            End If
            ' The alert is closed before the grid is drawn. The call in Finally covers the path
            ' where a query raises before reaching this line.
            Auxiliar.FechaShow(_oMsg)
            Desenhar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Opens FormCom002 for the given order number, passing the first maker row and the first
    ''' COTEFACIL row, but only when a maker row was read. Exceptions fall into the empty Catch, so
    ''' no message appears and VerificaRel still goes on to close the form.
    ''' </summary>
    Private Sub GeraTxt(sNroPedido As String)
        Dim oCoteFacil As New FormCom001.FormCom002
        Try
            If _dtFabricante.Rows.Count > 0 Then
                oCoteFacil._drFabricante = _dtFabricante.Rows(0)
                oCoteFacil._drCoteFacil = _dtCotefacil.Rows(0)
                oCoteFacil._sNroPedido = sNroPedido
                oCoteFacil.ShowDialog(Me)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Used by VerificaRel after every choice and by the F9 and Escape keys.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one report for the selected row and then calls Sair whether or not a report ran. The
    ''' form therefore serves one report per showing; to run another, the caller must show it again.
    ''' </summary>
    Private Sub VerificaRel()
        Try
            ' The row index is compared directly with the Relatorios values. If no cell is
            ' current, this line raises, the Catch shows the error, and the form stays open.
            Select Case RelDataGridView.CurrentCell.RowIndex
                Case Relatorios.PEDIDO
                    ' Yes, which is not the default button, makes PED105 print ALTERNATIVO codes
                    ' where a row has one. No prints the internal codes.
                    If MessageBox.Show(Me, "Relatório com Código do Fornecedor?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        Call Me.PED105(True)
                    Else
                        Call Me.PED105(False)
                    End If
                Case Relatorios.ITENS_RECEBIDOS
                    Call Me.PED102()
                Case Relatorios.ITENS_RECEBIDO_COMPARATIVO
                    Call Me.PED108()
                Case Relatorios.FALTA_DO_PEDIDO
                    Call Me.PED103()
                Case Relatorios.ARQUIVO_TEXTO
                    Call Me.Arquivo()
                ' Row 5 means ETIQUETA on a finalized order and COTEFACIL otherwise. The flag test
                ' repeats the one in Desenhar, so the action matches the text the user saw.
                Case Relatorios.ETIQUETA
                    If _bFinalizado Then
                        Call Me.Etiqueta()
                    ElseIf _dtCotefacil.Rows.Count >= 1 AndAlso _
                    _dtCotefacil.Rows(0).Item("FLAG_PEDIDO_TXT").ToString.Trim.ToUpper = "S" Then
                        Call Me.GeraTxt(_drPedido("NRO_PEDIDO").ToString)
                    End If
            End Select
            ' Runs after every case, including a row 5 on which neither branch acted.
            Call Me.Sair()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Verifica Rel", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' F9 and Escape close the form; Enter and F12 both run the selected report.
    ''' </summary>
    Private Sub FormManure_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    Me.Sair()
                Case Keys.Escape
                    Me.Sair()
                Case Keys.Enter
                    Me.VerificaRel()
                Case Keys.F12
                    Me.VerificaRel()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Keydown", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Builds two texts in one pass over the grid. sReg is a detailed listing saved at once to
    ''' &lt;order&gt;&lt;user&gt;.TXT. sCab is the order file for the supplier, written only when
    ''' the user sends it by email. dtImp collects the same rows for FormReport when the "Relatorio
    ''' Arquivo Texto" setting is S.
    ''' </summary>
    Private Sub Arquivo()
        Dim fs As System.IO.FileStream = Nothing
        Dim sArquivo As String = String.Empty
        Dim sr As System.IO.StreamWriter = Nothing
        Dim sCab, sReg, sCust, sPreco, sExt, sRelacao, sHist As String
        ' Each text buffer starts as an empty string that the loop below appends to.
        sCab = New String(CChar(""), 0)
        sReg = New String(CChar(""), 0)
        sCust = New String(CChar(""), 0)
        sPreco = New String(CChar(""), 0)
        sExt = New String(CChar(""), 0)
        sRelacao = New String(CChar(""), 0)
        sHist = New String(CChar(""), 0)
        ' d2 sums compra for the listing footer. nTot and vTot sum PEDIDO and PEDIDO*VALORCOMPRA
        ' for the supplier footer. nQtd counts the grid rows.
        Dim d1, d2, nQtd, nTot, vTot As Decimal
        Dim oFormEmail As New Almevik.FormEmail
        Dim ArrayEmail As New ArrayList()
        Dim dtImp As New DataTable
        Dim rptImpressao As New FormReport
        Dim oFrmShowAlert As New FrmShowAlert
        Try
            ' With no grid rows, no file is written and the Else branch reports that there is
            ' nothing to generate.
            If _dgProduto.Rows.Count > 0 Then
                ' Starting values for the three read-write settings: no stock column, no price
                ' column, extension TXT.
                sCust = "N"
                sPreco = "N"
                sExt = "TXT"
                oFrmShowAlert.lblMSG.Text = "Gerando"
                oFrmShowAlert.Show(Me)
                oFrmShowAlert.Refresh()
                ' dtImp's columns are in the same order as the positional values given to
                ' dtImp.Rows.Add below. The four quantity and value columns are typed Decimal, so
                ' those cell values are converted as each row is added.
                dtImp.Columns.Add("DSC_FANTASIA")
                dtImp.Columns.Add("COD_PRODUTO")
                dtImp.Columns.Add("DSC_PRODUTO")
                dtImp.Columns.Add("QTD_ESTOQUE")
                dtImp.Columns.Item("QTD_ESTOQUE").DataType = GetType(Decimal)
                dtImp.Columns.Add("QTD_PEDIDO")
                dtImp.Columns.Item("QTD_PEDIDO").DataType = GetType(Decimal)
                dtImp.Columns.Add("VLR_VENDA")
                dtImp.Columns.Item("VLR_VENDA").DataType = GetType(Decimal)
                dtImp.Columns.Add("VLR_COMPRA")
                dtImp.Columns.Item("VLR_COMPRA").DataType = GetType(Decimal)
                dtImp.Columns.Add("NRO_PEDIDO")
                dtImp.Columns.Add("NRO_CNPJ")
                dtImp.Columns.Add("DSC_RAZAO_SOCIAL")
                dtImp.Columns.Add("COD_ALTERNATIVO")
                ' The first three settings use mode RW and the fourth uses R. Their results decide
                ' the optional Estoque and Valor columns, the attachment extension, and whether
                ' the listing is shown in FormReport.
                ProPublicas.Configuracao(Me, "COMPRAS", "Estoque no TXT", sCust, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")
                ProPublicas.Configuracao(Me, "COMPRAS", "Preco no TXT", sPreco, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")
                ProPublicas.Configuracao(Me, "COMPRAS", "Extensao Do TXT", sExt, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW")
                ' sHist starts empty, and only the value S sends the rows to FormReport; any other
                ' value just shows the file path.
                ProPublicas.Configuracao(Me, "COMPRA", "Relatorio Arquivo Texto", sHist, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
                ' Listing path: current directory, then order number, then user, then .TXT. For
                ' example, order 123 and user 07 give 12307.TXT. Any existing file is deleted
                ' before it is created again.
                sArquivo = CurDir() & "\" & _drPedido("NRO_PEDIDO").ToString & ProPublicas.sUser & ".TXT"
                If File.Exists(sArquivo) Then
                    File.Delete(sArquivo)
                End If
                fs = New FileStream(sArquivo, FileMode.Create)
                ' Listing header: the order number padded to 15 and the company name, then the
                ' generation time, an 85-character rule, the user, another rule and the column
                ' titles.
                sReg = Publicas.objSTR.PadR(_drPedido("NRO_PEDIDO").ToString, 15, CChar(" ")) & " - " & _
                    Publicas.drEmpresa.Item("DSC_FANTASIA").ToString & vbNewLine
                sReg &= "SISTEMA WELSAREL    PED105 - PEDIDO DETALHADO" & Space(21) & "Geração:  " & _oData.DToCT(Now) & vbNewLine
                sReg &= Publicas.objSTR.PadL("-", 85, "-") & vbNewLine
                sReg &= "USUÁRIO " & ProPublicas.sUser & vbNewLine
                sReg &= Publicas.objSTR.PadL("_", 85, "_") & vbNewLine
                sReg &= "FABRICANTE               CODIGO         DESCRIÇÃO                ESTOQUE     QTDE        VALOR" & vbNewLine
                ' Each grid row produces one listing line, one dtImp row, its additions to the
                ' totals, and one supplier line.
                For nInd As Integer = 0 To _dgProduto.Rows.Count - 1
                    ' The label shows the 1-based row number, and the explicit refreshes repaint
                    ' it during this loop.
                    oFrmShowAlert.lblMSG.Text = "Produto " & CStr(nInd + 1)
                    oFrmShowAlert.lblMSG.Refresh()
                    oFrmShowAlert.Refresh()
                    ' Listing fields are left-padded to 24, 14, 24, 8, 9 and 12 characters. Stock
                    ' and compra use 3 decimals; VLRVENDA uses the configured value places.
                    sReg &= Publicas.objSTR.PadL(_dgProduto.Rows(nInd).Cells("fabricante").Value, 24, CChar(" ")) & " "
                    sReg &= Publicas.objSTR.PadL(_dgProduto.Rows(nInd).Cells("codigo").Value, 14, CChar(" ")) & " "
                    sReg &= Publicas.objSTR.PadL(_dgProduto.Rows(nInd).Cells("descricao").Value, 24, CChar(" ")) & " "
                    sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("estoque").Value, 3, True), 8, CChar(" ")) & " "
                    sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("compra").Value, 3, True), 9, CChar(" ")) & " "
                    sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("VLRVENDA").Value, ProPublicas.iCasasVlr, True), 12, CChar(" "))
                    sReg &= vbNewLine
                    ' Eleven values in dtImp's column order. NRO_CNPJ and DSC_RAZAO_SOCIAL come
                    ' from the order row and repeat on every line.
                    dtImp.Rows.Add(_dgProduto.Rows(nInd).Cells("fabricante").Value, _dgProduto.Rows(nInd).Cells("codigo").Value, _dgProduto.Rows(nInd).Cells("descricao").Value, _
                        _dgProduto.Rows(nInd).Cells("estoque").Value, _dgProduto.Rows(nInd).Cells("compra").Value, _dgProduto.Rows(nInd).Cells("VLRVENDA").Value, _
                        _dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value, _dgProduto.Rows(nInd).Cells("PEDIDO").Value, _drPedido.Item("NRO_CNPJ"), _drPedido.Item("DSC_RAZAO_SOCIAL"), _
                        _dgProduto.Rows(nInd).Cells("ALTERNATIVO").Value.ToString)
                    d1 += _dgProduto.Rows(nInd).Cells("total").Value
                    d2 += _dgProduto.Rows(nInd).Cells("compra").Value
                    ' Example: PEDIDO 3 at VALORCOMPRA 2.50 plus PEDIDO 1 at 4.00 give nTot = 4
                    ' and vTot = 3*2.50 + 1*4.00 = 11.50.
                    nTot += _dgProduto.Rows(nInd).Cells("PEDIDO").Value
                    vTot += _dgProduto.Rows(nInd).Cells("PEDIDO").Value * _dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value
                    nQtd += 1
                    ' The supplier header is built only on the first row, so it appears once,
                    ' ahead of all item lines. It holds CNPJ and company name, the order number
                    ' and name, the issue date, and the column titles.
                    If nInd = 0 Then
                        sCab = _drPedido.Item("NRO_CNPJ") & " - " & _drPedido.Item("DSC_RAZAO_SOCIAL") & vbNewLine
                        sCab &= Publicas.objSTR.PadR(_drPedido("NRO_PEDIDO").ToString, 15, CChar(" ")) & " - " & _
                            Publicas.objSTR.PadR(_drPedido("DSC_FANTASIA").ToString, 30, CChar(" ")) & " - " & _
                            _oData.DToC(CType(_drPedido("DTA_EMISSAO").ToString, Date)) & vbNewLine & vbNewLine
                        sCab &= "Alternativo  Codigo       Descrição                       Pedido"
                        ' The optional titles follow the settings read above. The same S tests add
                        ' the matching values on each row, which keeps titles and values in step.
                        If sCust.ToUpper = "S" Then sCab &= "     Estoque"
                        If sPreco.ToUpper = "S" Then sCab &= "       Valor"
                        sCab &= vbNewLine
                    End If
                    ' Supplier line fields: ALTERNATIVO padded to 13, CODIGO to 13, DESCRICAO to
                    ' 30, and PEDIDO to 8 using iCasasQtd. Estoque and Valor follow at 12 each
                    ' when enabled.
                    sCab &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("ALTERNATIVO").Value.ToString, 13, CChar(" "))
                    sCab &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("CODIGO").Value.ToString, 13, CChar(" "))
                    sCab &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("DESCRICAO").Value.ToString, 30, CChar(" "))
                    ' The ordered quantity uses the configured quantity places, unlike the
                    ' listing, which uses a fixed 3 decimals.
                    sCab &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("PEDIDO").Value, ProPublicas.iCasasQtd, True), 8, CChar(" "))
                    If sCust.ToUpper = "S" Then sCab &= _
                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("ESTOQUE").Value, ProPublicas.iCasasQtd, True), 12, CChar(" "))
                    If sPreco.ToUpper = "S" Then sCab &= _
                        Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value, ProPublicas.iCasasVlr, True), 12, CChar(" "))
                    sCab &= vbNewLine
                Next
                ' Listing footer: the row count with 3 decimals and summed compra, separated by
                ' fixed blanks.
                sReg &= vbNewLine
                sReg &= "TOTAL DE ITENS: " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(nQtd, 3, True), 9, CChar(" "))
                sReg &= Space(40)
                sReg &= "Totais   " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(d2, 3, True), 9, CChar(" "))
                sReg &= Space(10)
                ' Supplier footer: the row count with no decimals, padded to 49, then nTot under
                ' the Pedido column. The 12 blanks keep the Valor total under Valor when Estoque
                ' is also printed.
                sCab &= "Totais " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(nQtd, 0, True), 49, CChar(" "))
                sCab &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(CType(nTot, Decimal), ProPublicas.iCasasQtd, True), 8, CChar(" "))
                If sCust.ToUpper = "S" Then sCab &= Publicas.objSTR.PadL(" ", 12, CChar(" "))
                ' vTot is formatted with 2 places, and any comma is removed from the result before
                ' padding it to 12.
                If sPreco.ToUpper = "S" Then sCab &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(CType(vTot, Decimal), 2, True).Replace(",", ""), 12, CChar(" "))
                ' Only sReg goes to the listing file. This writer uses StreamWriter's default
                ' UTF-8 encoding, while the attachment below uses Encoding.Default.
                sr = New System.IO.StreamWriter(CType(fs, System.IO.Stream))
                sr.WriteLine(sReg)
                sr.Close()
                Auxiliar.FechaShow(oFrmShowAlert)
                ' The alert is already closed at this point. Without the S setting, the user only
                ' sees the generated path.
                If sHist.ToUpper <> "S" Then
                    MessageBox.Show("Arquivo " & sArquivo & " Gerado com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    rptImpressao._dtReport = dtImp
                    rptImpressao.ShowDialog(Me)
                End If
                ' Email is offered whichever display was used; Yes is the default button here.
                If MessageBox.Show("Confirma Envio Por Email ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' The order row must carry an email account, password and SMTP server. If any
                    ' one of them is empty, nothing is written or sent.
                    If _drPedido.Item("PWD_EMAIL").ToString = String.Empty OrElse _drPedido.Item("SMTP_EMAIL").ToString = String.Empty OrElse _drPedido.Item("DSC_EMAIL").ToString = String.Empty Then
                        MessageBox.Show("Não Existe Configuração de Email !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not sr Is Nothing Then
                            sr.Close()
                        End If
                        sArquivo = CurDir()
                        Call Publicas.objAUX.AjeitaPath(sArquivo, "\")
                        ' Attachment name: P, then the trimmed order number, then the configured
                        ' extension; order 123 with TXT gives P123.TXT. This file holds sCab, not
                        ' the listing.
                        sArquivo &= "\P" & _drPedido("NRO_PEDIDO").ToString.Trim & "." & sExt
                        If File.Exists(sArquivo) Then
                            File.Delete(sArquivo)
                        End If
                        ' OpenOrCreate starts at offset zero on a file that was just deleted, so
                        ' sCab becomes its whole content.
                        sr = New System.IO.StreamWriter(CType(New FileStream(sArquivo, FileMode.OpenOrCreate), System.IO.Stream), System.Text.Encoding.Default)
                        sr.WriteLine(sCab)
                        sr.Close()
                        oFormEmail.EmailTextBox.Text = String.Empty
                        ' The supplier address is pre-filled with a trailing ';', whose empty
                        ' last part the split below skips.
                        If _drPedido.Item("EMAIL_FABRICANTE").ToString <> String.Empty Then
                            oFormEmail.EmailTextBox.Text = _drPedido.Item("EMAIL_FABRICANTE").ToString & ";"
                        End If
                        oFormEmail.ShowDialog()
                        ' A recipient box that is blank after trimming skips sending and shows the
                        ' missing-recipient message.
                        If oFormEmail.EmailTextBox.Text.Trim <> String.Empty Then
                            ' Adds one entry per non-empty part between ';': "a@x;b@y;" and
                            ' "a@x;b@y" both yield two recipients. Text with no ';' is taken whole.
                            For Each sEmail As String In oFormEmail.EmailTextBox.Text.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                                If sEmail.Trim <> String.Empty Then ArrayEmail.Add(sEmail.Trim)
                            Next
                            ' Sends using the order's own account, password, server and NRO_PORTA,
                            ' with sArquivo as the attachment path. NRO_PORTA goes through CType
                            ' to Integer, so a DBNull port raises and ends in the outer Catch.
                            If Publicas.objAUX.EnviarEmail(oFormEmail.AssuntoTextBox.Text, oFormEmail.MsgTextBox.Text.Trim, ArrayEmail, _drPedido.Item("DSC_EMAIL").ToString, _
                                                           _drPedido.Item("PWD_EMAIL").ToString, _drPedido.Item("SMTP_EMAIL").ToString, sArquivo, _
                                                           CType(_drPedido.Item("NRO_PORTA"), Integer), True, False) Then
                                MessageBox.Show("Enviado Com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                MessageBox.Show("Não Foi Possível Enviar Email !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show("Destinatário Não Preenchido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            Else
                MessageBox.Show("Não Ha Informação Para Geração de Arquivo", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Arquivo", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        Finally
            ' Closing here covers the paths that raise after fs is opened and before the writer
            ' closes it.
            If Not fs Is Nothing Then fs.Close()
            If Not sr Is Nothing Then sr.Close()
            Call Auxiliar.FechaShow(oFrmShowAlert)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the label table with grid rows that are ticked in SEL and have ATENDIDO above zero,
    ''' then opens the label form in external mode. With no grid rows at all, nothing opens.
    ''' </summary>
    Private Sub Etiqueta()
        Dim oFormEtq As New Produto_Etiqueta.FormEtq001
        Try
            If _dgProduto.RowCount > 0 Then
                ' TableEtiqueta prepares oFormEtq._dtProdEtq. The array below is positional, so
                ' its eleven values must follow the column order that call creates.
                Call Almevik.ProPublicas.TableEtiqueta(oFormEtq._dtProdEtq)
                For nInd As Integer = 0 To (_dgProduto.RowCount - 1)
                    With _dgProduto.Rows(nInd)
                        ' Both tests must pass: rows that are not ticked, or that have nothing
                        ' received, get no label. The price is passed already formatted with the
                        ' configured value places.
                        If CType(.Cells("SEL").Value, Boolean) AndAlso .Cells("ATENDIDO").Value > 0 Then
                            oFormEtq._dtProdEtq.Rows.Add({.Cells("CODIGO").Value, .Cells("DESCRICAO").Value, .Cells("DSC_TECNICO").Value, _
                                Publicas.objAUX.FormatDec(.Cells("VALORVENDA").Value, ProPublicas.iCasasVlr, True), .Cells("FANTASIA_EMPRESA").Value, _
                                .Cells("DSC_GRUPO_PRODUTO").Value, .Cells("ATENDIDO").Value, .Cells("QTD_DURACAO").Value, _
                                .Cells("QTA_INFO").Value, .Cells("DSC_UNIDADE_MEDIDA").Value, .Cells("DSC_OBSERVACAO").Value})
                        End If
                    End With
                Next
                ' _bExterno is set before ShowDialog. If no row qualified, the form still opens,
                ' with an empty table.
                oFormEtq._bExterno = True
                oFormEtq.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Etiqueta", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub
    ''' <summary>
    ''' Lists every grid row without a filter: maker, code, description, optional stock, compra and
    ''' total, followed by the summed compra and total. The file goes to SReport.EnvImp under report
    ''' name CLI010.
    ''' </summary>
    Private Sub PED101()
        Dim fs As System.IO.FileStream = Nothing
        Dim sArquivo As String = String.Empty
        Dim sr As System.IO.StreamWriter = Nothing
        Dim sConteudo As String = String.Empty
        Dim d1, d2, nQtd As Decimal
        Try
            If _dgProduto.Rows.Count > 0 Then
                sArquivo = CurDir() & "\PED101" & ProPublicas.sUser & ".TXT"
                If File.Exists(sArquivo) Then
                    File.Delete(sArquivo)
                End If
                fs = New FileStream(sArquivo, FileMode.Create)
                ' Multi-store setups print the order's EMPRESA; otherwise the company's fantasy
                ' name is printed.
                If ProPublicas.bMultiloja Then
                    sConteudo = "CAB=" & _drPedido("EMPRESA").ToString & vbNewLine
                Else
                    sConteudo = "CAB=" & Publicas.drEmpresa.Item("DSC_FANTASIA").ToString & vbNewLine
                End If
                ' Header lines start with CAB=; item and total lines do not.
                sConteudo = sConteudo & "CAB=SISTEMA WELSAREL    PED101 - PEDIDO" & Space(30) & "GERACAO: " & _oData.DToCT(Now) & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 91, "_") & vbNewLine
                sConteudo = sConteudo & "CAB=USUARIO " & ProPublicas.sUser & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 91, "_") & vbNewLine
                sConteudo = sConteudo & "CAB=FABRICANTE               CÓDIGO         DESCRIÇÃO                "
                ' FLAG_ESTOQUE equal to S, in any case, adds the ESTOQUE title and the per-row
                ' stock values; otherwise blanks fill that place.
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sConteudo &= "ESTOQUE     QTDE   PREÇOS" & vbNewLine
                Else
                    sConteudo &= "            QTDE   PREÇOS" & vbNewLine
                End If
                For nInd As Integer = 0 To _dgProduto.Rows.Count - 1
                    sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("fabricante").Value, 24, CChar(" ")) & " "
                    sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("codigo").Value, 14, CChar(" ")) & " "
                    sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("descricao").Value, 24, CChar(" ")) & " "
                    If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("estoque").Value, ProPublicas.iCasasQtd, True), 8, CChar(" ")) & " "
                    Else
                        sConteudo &= Space(8)
                    End If
                    sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("compra").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                    sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("total").Value, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & " "
                    sConteudo &= vbNewLine
                    ' Example: rows with total 10.00 and 5.50 and compra 2 and 1 give d1 = 15.50,
                    ' d2 = 3 and nQtd = 2.
                    d1 = d1 + _dgProduto.Rows(nInd).Cells("total").Value
                    d2 = d2 + _dgProduto.Rows(nInd).Cells("compra").Value
                    nQtd += 1
                Next
                sConteudo &= vbNewLine
                sConteudo &= "TOTAL DE ITENS: " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(nQtd, ProPublicas.iCasasQtd, True), 9, CChar(" "))
                sConteudo &= Space(40)
                sConteudo &= "Totais   " & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d2, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d1, ProPublicas.iCasasVlr, True), 9, CChar(" "))
                ' Uses Encoding.Default. The writer is closed before EnvImp is called, so the
                ' content is flushed to the file that EnvImp receives.
                sr = New System.IO.StreamWriter(CType(fs, System.IO.Stream), System.Text.Encoding.Default)
                sr.WriteLine(sConteudo)
                sr.Close()
                Call SReport.EnvImp("Relatório Gerado Com sucesso.", "CLI010", sArquivo, Me, "")
            Else
                MessageBox.Show("Não Ha Relatório Para Esta Seleção.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Ped101", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        Finally
            If Not fs Is Nothing Then fs.Close()
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Lists only rows with ATENDIDO above zero. Each line shows stock before receipt, ordered,
    ''' received, missing, unit price and UNITARIO*ATENDIDO, and the footer totals every quantity
    ''' column plus the value column.
    ''' </summary>
    Private Sub PED102()
        Dim fs As System.IO.FileStream = Nothing
        Dim sArquivo As String = String.Empty
        Dim sr As System.IO.StreamWriter = Nothing
        Dim sConteudo, sRel, sRelName As String
        sConteudo = New String(CChar(""), 0)
        sRel = New String(CChar(""), 0)
        sRelName = New String(CChar(""), 0)
        Dim d1, d2, d3, d4, nQtd, nTotCli, nTot As Decimal
        Dim dtLote As New DataTable
        Try
            If _dgProduto.Rows.Count > 0 Then
                sArquivo = CurDir() & "\PED102" & ProPublicas.sUser & ".TXT"
                If File.Exists(sArquivo) Then
                    File.Delete(sArquivo)
                End If
                fs = New FileStream(sArquivo, FileMode.Create)
                sRelName = "CLI010"
                ' nDisp widens the layout when _bTecnica is set: the 105-character rule becomes
                ' 131 and the 24-character description becomes 50. The report name also changes to
                ' PED108.
                Dim nDisp As Integer = 0
                If _bTecnica Then
                    sRelName = "PED108"
                    nDisp = 26
                End If
                If ProPublicas.bMultiloja Then
                    sConteudo = "CAB=" & _drPedido("EMPRESA").ToString & vbNewLine
                Else
                    sConteudo = "CAB=" & Publicas.drEmpresa.Item("DSC_FANTASIA").ToString & vbNewLine
                End If
                sConteudo = sConteudo & "CAB=SISTEMA WELSAREL    PED102 - ITENS RECEBIDOS" & Space(35 + nDisp) & "GERACAO: " & _oData.DToCT(Now) & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 105 + nDisp, "_") & vbNewLine
                ' Invoice line: order number and name padded to 60, then NRO_NOTA, then the
                ' invoice date, but only when DTA_HRA_NOTA is not DBNull.
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadR(_drPedido("NRO_PEDIDO").ToString & "-" & _
                    _drPedido("DSC_FANTASIA").ToString, 60, CChar(" ")) & Space(5 + nDisp)
                sConteudo &= Publicas.objSTR.PadR("NOTA: " & _drPedido("NRO_NOTA").ToString, 10, CChar(" ")) & " - "
                If Not _drPedido("DTA_HRA_NOTA") Is DBNull.Value Then
                    sConteudo &= _oData.DToC(CType(_drPedido("DTA_HRA_NOTA"), Date)) & Space(3)
                End If
                sConteudo &= "USUARIO: " & Publicas.objSTR.PadL(ProPublicas.sUser, 5, CChar(" ")) & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 105 + nDisp, "_") & vbNewLine
                sConteudo = sConteudo & "CAB=CÓDIGO         DESCRIÇÃO               " & Space(nDisp) & " LINHA "
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sConteudo &= "ESTOQUE    PEDIDO  RECEBIDO     FALTA  UNITÁRIO       TOTAL" & vbNewLine
                Else
                    sConteudo &= "           PEDIDO  RECEBIDO     FALTA  UNITÁRIO       TOTAL" & vbNewLine
                End If
                For nInd As Integer = 0 To _dgProduto.Rows.Count - 1
                    ' Rows with nothing received are left out of both the lines and the totals.
                    If _dgProduto.Rows(nInd).Cells("ATENDIDO").Value > 0 Then
                        Dim sLote As String = String.Empty
                        If Not _drPedido("DTA_HRA_NOTA") Is DBNull.Value Then
                            dtLote = New DataTable
                            _oComando.CommandText = CommandManutencao.Lote(_dgProduto.Rows(nInd).Cells("codigo").Value, _drPedido("NRO_NOTA").ToString, _
                                              _oData.DToST(CType(_drPedido("DTA_HRA_NOTA"), Date), False))
                            If _oAdo.GenericReadSql(dtLote, _oComando, "Lote", Nothing, True) AndAlso dtLote.Rows.Count > 0 Then
                                If Not dtLote.Rows(0).Item("DTA_VENCIMENTO") Is DBNull.Value Then
                                    sLote = _oData.DToC(CType(dtLote.Rows(0).Item("DTA_VENCIMENTO"), Date), True) & "-" & dtLote.Rows(0).Item("NRO_LOTE")
                                End If
                            End If
                        End If
                        sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("codigo").Value, 14, CChar(" ")) & " "
                        ' DSC_TECNICO is used only when _bTecnica is set and the cell is neither
                        ' Nothing nor empty; otherwise the plain description is printed in the
                        ' same widened field.
                        If _bTecnica AndAlso Not _dgProduto.Rows(nInd).Cells("DSC_TECNICO").Value Is Nothing AndAlso _
                            _dgProduto.Rows(nInd).Cells("DSC_TECNICO").Value <> String.Empty Then
                            sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("dsc_tecnico").Value, 24 + nDisp, CChar(" "))
                        Else
                            sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("descricao").Value, 24 + nDisp, CChar(" "))
                        End If
                        sConteudo &= " "
                        sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("COD_LINHA_PRODUTO").Value.ToString, 3, CChar(" ")) & " "
                        If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                            sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("EstoqueAnterior").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                        Else
                            sConteudo &= Space(10)
                        End If
                        ' Line value: UNITARIO 2.50 with ATENDIDO 4 gives nTotCli = 10.00. nTot
                        ' adds these up for the value total in the footer.
                        nTotCli = CType(_dgProduto.Rows(nInd).Cells("UNITARIO").Value, Decimal)
                        nTotCli *= _dgProduto.Rows(nInd).Cells("ATENDIDO").Value
                        nTot += nTotCli
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("PEDIDO").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("ATENDIDO").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("FALTAS").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("UNITARIO").Value, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(nTotCli, ProPublicas.iCasasVlr, True), 11, CChar(" "))
                        sConteudo &= vbNewLine
                        ' Over printed rows only: d1 sums EstoqueAnterior, d2 PEDIDO, d4 ATENDIDO
                        ' and d3 FALTAS. The footer prints them in the order stock, ordered,
                        ' received, missing.
                        d1 = d1 + _dgProduto.Rows(nInd).Cells("EstoqueAnterior").Value
                        d2 = d2 + _dgProduto.Rows(nInd).Cells("PEDIDO").Value
                        d4 = d4 + _dgProduto.Rows(nInd).Cells("ATENDIDO").Value
                        d3 = d3 + _dgProduto.Rows(nInd).Cells("FALTAS").Value
                        nQtd += 1
                    End If
                Next
                sConteudo &= vbNewLine
                sConteudo &= "TOTAL DE ITENS: " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(nQtd, ProPublicas.iCasasQtd, True), 9, CChar(" "))
                ' Space(11 + nDisp) keeps the footer aligned with the columns widened by
                ' _bTecnica.
                sConteudo &= Space(11 + nDisp)
                sConteudo &= "Totais  "
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d1, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                Else
                    sConteudo &= Space(10)
                End If
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d2, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d4, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d3, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                ' Ten blanks take the place of the unit price column, so the value total lines up
                ' under TOTAL.
                sConteudo &= Space(9) & Space(1)
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(nTot, ProPublicas.iCasasVlr, True), 11, CChar(" "))
                sr = New System.IO.StreamWriter(CType(fs, System.IO.Stream), System.Text.Encoding.Default)
                sr.WriteLine(sConteudo)
                sr.Close()
                ' sRelName, either CLI010 or PED108, is passed to EnvImp together with the file
                ' path.
                Call SReport.EnvImp("Relatório Gerado com Sucesso !", sRelName, sArquivo, Me, "")
            Else
                MessageBox.Show("Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Ped102", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        Finally
            If Not fs Is Nothing Then fs.Close()
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Lists only rows with FALTAS above zero, showing stock, ordered, received and missing, with
    ''' UNITARIO under the VALOR title. The footer totals the four quantities.
    ''' </summary>
    Private Sub PED103()
        Dim fs As System.IO.FileStream = Nothing
        Dim sArquivo As String = String.Empty
        Dim sr As System.IO.StreamWriter = Nothing
        Dim sConteudo As String = String.Empty
        Dim d1, d2, d4, d3, nQtd As Decimal
        Try
            If _dgProduto.Rows.Count > 0 Then
                sArquivo = CurDir() & "\PED103" & ProPublicas.sUser & ".TXT"
                If File.Exists(sArquivo) Then
                    File.Delete(sArquivo)
                End If
                fs = New FileStream(sArquivo, FileMode.Create)
                If ProPublicas.bMultiloja Then
                    sConteudo = "CAB=" & _drPedido("EMPRESA").ToString & vbNewLine
                Else
                    sConteudo = "CAB=" & Publicas.drEmpresa.Item("DSC_FANTASIA").ToString & vbNewLine
                End If
                sConteudo = sConteudo & "CAB=SISTEMA WELSAREL    PED103 - FALTAS DO PEDIDO" & Space(21) & "GERACAO: " & _oData.DToCT(Now) & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 100, "_") & vbNewLine
                sConteudo = sConteudo & "CAB=USUARIO " & ProPublicas.sUser & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 100, "_") & vbNewLine
                sConteudo &= "CAB=CÓDIGO         DESCRIÇÃO                  "
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sConteudo &= "ESTOQUE    PEDIDO  ATENDIDO    FALTA       VALOR" & vbNewLine
                Else
                    sConteudo &= "           PEDIDO  ATENDIDO    FALTA       VALOR" & vbNewLine
                End If
                For nInd As Integer = 0 To _dgProduto.Rows.Count - 1
                    ' Example: PEDIDO 10, ATENDIDO 7 and FALTAS 3 is printed; a row with FALTAS 0
                    ' is skipped and left out of the totals.
                    If _dgProduto.Rows(nInd).Cells("FALTAS").Value > 0 Then
                        sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("codigo").Value, 14, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("descricao").Value, 24, CChar(" ")) & " "
                        If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                            ' Stock here uses a fixed 3 decimals, while the other quantities use
                            ' iCasasQtd.
                            sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("ESTOQUE").Value, 3, True), 9, CChar(" ")) & " "
                        Else
                            sConteudo &= Space(10)
                        End If
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("PEDIDO").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("ATENDIDO").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("FALTAS").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & " "
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("UNITARIO").Value, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & " "
                        sConteudo &= vbNewLine
                        ' d1 sums stock, d2 ordered, d4 received and d3 missing; the unit price
                        ' column has no total.
                        d1 = d1 + _dgProduto.Rows(nInd).Cells("ESTOQUE").Value
                        d2 = d2 + _dgProduto.Rows(nInd).Cells("PEDIDO").Value
                        d4 = d4 + _dgProduto.Rows(nInd).Cells("ATENDIDO").Value
                        d3 = d3 + _dgProduto.Rows(nInd).Cells("FALTAS").Value
                        nQtd += 1
                    End If
                Next
                sConteudo &= vbNewLine
                sConteudo &= "TOTAL DE ITENS: " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(nQtd, ProPublicas.iCasasQtd, True), 9, CChar(" "))
                sConteudo &= Space(6)
                sConteudo &= "Totais   "
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d1, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                Else
                    sConteudo &= Space(10)
                End If
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d2, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d4, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d3, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                sr = New System.IO.StreamWriter(CType(fs, System.IO.Stream), System.Text.Encoding.Default)
                sr.WriteLine(sConteudo)
                sr.Close()
                Call SReport.EnvImp("Relatório Gerado com Sucesso !", "CLI010", sArquivo, Me, "")
            Else
                MessageBox.Show("Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Ped103", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        Finally
            If Not fs Is Nothing Then fs.Close()
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Prints rows with compra above zero. When bAlternativo is True, a row's ALTERNATIVO code
    ''' replaces codigo if it has one. The file goes to EnvImp as CLI010.
    ''' </summary>
    Private Sub PED105(ByVal bAlternativo As Boolean)
        Dim fs As System.IO.FileStream = Nothing
        Dim sArquivo As String = String.Empty
        Dim sr As System.IO.StreamWriter = Nothing
        Dim sConteudo As String = String.Empty
        Dim d1, d2, nQtd As Decimal
        Try
            If _dgProduto.Rows.Count > 0 Then
                sArquivo = CurDir() & "\PED105" & ProPublicas.sUser & ".TXT"
                If File.Exists(sArquivo) Then
                    File.Delete(sArquivo)
                End If
                fs = New FileStream(sArquivo, FileMode.Create)
                If ProPublicas.bMultiloja Then
                    sConteudo = "CAB=" & _drPedido("EMPRESA").ToString & vbNewLine
                Else
                    ' In single-store mode, the header also carries the company's NRO_CNPJ after
                    ' its name.
                    sConteudo = "CAB=" & Publicas.drEmpresa.Item("DSC_FANTASIA").ToString & " " & Publicas.drEmpresa.Item("NRO_CNPJ").ToString & vbNewLine
                End If
                sConteudo = sConteudo & "CAB=SISTEMA WELSAREL    PED105 - PEDIDO " & Space(36) & "GERACAO: " & _oData.DToCT(Now) & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 101, "_") & vbNewLine
                sConteudo = sConteudo & "CAB=USUARIO " & ProPublicas.sUser & vbNewLine
                sConteudo = sConteudo & "CAB=" & Publicas.objSTR.PadL("_", 101, "_") & vbNewLine
                sConteudo &= "CAB=FABRI CÓDIGO         DESCRIÇÃO                                  "
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sConteudo &= "ESTOQUE      QTDE  UNITÁRIO    PREÇOS" & vbNewLine
                Else
                    sConteudo &= "             QTDE  UNITÁRIO    PREÇOS" & vbNewLine
                End If
                For nInd As Integer = 0 To _dgProduto.Rows.Count - 1
                    ' compra is printed under QTDE; rows with compra of zero or less are left out
                    ' of the lines and the totals.
                    If _dgProduto.Rows(nInd).Cells("compra").Value > 0 Then
                        sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("fabricante").Value, 5, CChar(" ")) & Space(1)
                        If bAlternativo Then
                            ' The Nothing test runs first, so ToString is never called on a
                            ' missing value; an empty code falls back to codigo.
                            If Not _dgProduto.Rows(nInd).Cells("ALTERNATIVO").Value Is Nothing AndAlso _
                            _dgProduto.Rows(nInd).Cells("ALTERNATIVO").Value.ToString <> String.Empty Then
                                sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("ALTERNATIVO").Value, 14, CChar(" ")) & Space(1)
                            Else
                                sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("codigo").Value, 14, CChar(" ")) & Space(1)
                            End If
                        Else
                            sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("codigo").Value, 14, CChar(" ")) & Space(1)
                        End If
                        If _bTecnica AndAlso _dgProduto.Rows(nInd).Cells("DSC_TECNICO").Value <> String.Empty Then
                            sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("DSC_TECNICO").Value, 40, CChar(" ")) & Space(1)
                        Else
                            sConteudo &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("descricao").Value, 40, CChar(" ")) & Space(1)
                        End If
                        If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                            sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("estoque").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                        Else
                            sConteudo &= Space(10)
                        End If
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("compra").Value, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(1)
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("UNITARIO").Value, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & Space(1)
                        sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("total").Value, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & Space(1)
                        sConteudo &= vbNewLine
                        ' d1 sums total and d2 sums compra. For example, compra 2 at total 5.00
                        ' and compra 3 at total 9.00 give d2 = 5 and d1 = 14.00.
                        d1 = d1 + _dgProduto.Rows(nInd).Cells("total").Value
                        d2 = d2 + _dgProduto.Rows(nInd).Cells("compra").Value
                        nQtd += 1
                    End If
                Next
                sConteudo &= vbNewLine
                sConteudo &= "TOTAL DE ITENS: " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(nQtd, ProPublicas.iCasasQtd, True), 9, CChar(" "))
                sConteudo &= Space(38)
                ' Eleven blanks skip the UNITÁRIO column, so d1 sits under PREÇOS.
                sConteudo &= "Totais   " & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d2, ProPublicas.iCasasQtd, True), 9, CChar(" ")) & Space(11)
                sConteudo &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d1, ProPublicas.iCasasVlr, True), 9, CChar(" "))
                sr = New System.IO.StreamWriter(CType(fs, System.IO.Stream), System.Text.Encoding.Default)
                sr.WriteLine(sConteudo)
                sr.Close()
                Call SReport.EnvImp("Relatório Gerado com Sucesso !", "CLI010", sArquivo, Me, "")
            Else
                MessageBox.Show("Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Ped105", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
        Finally
            If Not fs Is Nothing Then fs.Close()
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' For each listed row, prints VALORCOMPRA under CADASTRO next to a cost d6 computed from
    ''' VLRVENDA, discount and per-unit taxes, plus their percentage difference and the cost of the
    ''' last purchase. The footer compares the two totals.
    ''' </summary>
    Private Sub PED108()
        Dim fs As System.IO.FileStream = Nothing
        Dim sArquivo As String = String.Empty
        Dim sr As System.IO.StreamWriter = Nothing
        Dim sReg, sRel, sRodape, sAtuCust, sAtuPreco, sRateio, sAtuFcp, sSubst, sIPI, sDesc, sFcp, sHist As String
        sReg = New String(CChar(""), 0)
        sRel = New String(CChar(""), 0)
        sRodape = New String(CChar(""), 0)
        sAtuCust = New String(CChar(""), 0)
        sAtuPreco = New String(CChar(""), 0)
        sRateio = New String(CChar(""), 0)
        sAtuFcp = New String(CChar(""), 0)
        sSubst = New String(CChar(""), 0)
        sIPI = New String(CChar(""), 0)
        sDesc = New String(CChar(""), 0)
        sFcp = New String(CChar(""), 0)
        sHist = New String(CChar(""), 0)
        Dim d1, d2, d3, d4, d5, d6, nQtd, nTotCli, nTot As Decimal
        Dim dtLote As New DataTable
        Try
            ' An alert still held in _oMsg is closed before a new one takes the field; Finally
            ' closes the new one on every path.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde, Gerando Relatório..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Settings are read-only, and an empty value takes the default on the next line.
            ' sSubst, sIPI, sDesc and sFcp default to S, and they decide what enters both the
            ' last-purchase cost and the current cost.
            ProPublicas.Configuracao(Me, "COMPRA", "HISTORICO", sHist, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sHist = String.Empty Then sHist = "C"

            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Custo Com Substituicao", sSubst, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sSubst = String.Empty Then sSubst = "S"
            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Custo Com IPI", sIPI, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sIPI = String.Empty Then sIPI = "S"
            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Custo Com Desconto", sDesc, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sDesc = String.Empty Then sDesc = "S"
            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Custo Com FCP", sFcp, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sFcp = String.Empty Then sFcp = "S"

            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com Substituicao", sAtuCust, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sAtuCust = String.Empty Then sAtuCust = "N"
            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com IPI", sRateio, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sRateio = String.Empty Then sRateio = "N"
            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com Desconto", sAtuPreco, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sAtuPreco = String.Empty Then sAtuPreco = "N"
            ProPublicas.Configuracao(Me, "Recepcao", "Atualiza Valor Com FCP", sAtuFcp, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")
            If sAtuFcp = String.Empty Then sAtuFcp = "N"

            ' The path is built before the row check, but the file is only created when the grid
            ' has rows.
            sArquivo = CurDir() & "\PED108" & ProPublicas.sUser & ".TXT"
            _oComando.Connection = GenericCommand.GenericConnection

            If _dgProduto.Rows.Count > 0 Then
                If File.Exists(sArquivo) Then
                    File.Delete(sArquivo)
                End If
                fs = New FileStream(sArquivo, FileMode.Create)
                If ProPublicas.bMultiloja Then
                    sReg = "CAB=" & _drPedido("EMPRESA").ToString & vbNewLine
                Else
                    sReg = "CAB=" & Publicas.drEmpresa.Item("DSC_FANTASIA").ToString & vbNewLine
                End If
                sReg = sReg & "CAB=SISTEMA WELSAREL         " & Space(28) & "PED108 - ITENS RECEBIDOS COMPARATIVO" & Space(20) & "DATA DE GERAÇÃO " & _oData.DToCT(Now) & vbNewLine
                sReg = sReg & "CAB=" & Publicas.objSTR.PadL("", 149, CChar("_")) & vbNewLine
                ' NOTA and FORNECEDOR come from grid row 0, which exists here thanks to the
                ' row-count check.
                sReg = sReg & "CAB=NOTA " & Publicas.objSTR.PadR(_dgProduto.Rows(0).Cells("NOTA").Value.ToString, 7, CChar(" ")) & " - " & _
                    Publicas.objSTR.PadR(_dgProduto.Rows(0).Cells("FORNECEDOR").Value.ToString, 40, CChar(" ")) & _
                    Publicas.objSTR.PadL("USUARIO " & Publicas.objSTR.PadL(ProPublicas.sUser, 5, CChar(" ")), 90, CChar(" ")) & vbNewLine
                sReg = sReg & "CAB=" & Publicas.objSTR.PadL("", 149, CChar("_")) & vbNewLine
                sReg = sReg & "CAB=FABRI CÓDIGO         DESCRIÇÃO                                LI "
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sReg = sReg & "ESTOQ RECEBIDO CADASTRO   COMPRA DIF. %       TOTAL ULT.COMPRA FORNECEDOR NOTA     " & vbNewLine
                Else
                    sReg = sReg & "      RECEBIDO CADASTRO   COMPRA DIF. %       TOTAL ULT.COMPRA FORNECEDOR NOTA     " & vbNewLine
                End If
                For nInd As Integer = 0 To _dgProduto.Rows.Count - 1
                    ' A finalized order prints only rows that were received; an open order prints
                    ' every row.
                    If Convert.ToDecimal(_dgProduto.Rows(nInd).Cells("ATENDIDO").Value) > 0 OrElse Not _bFinalizado Then
                        'Pega Preco Ult. Compra
                        d5 = 0
                        ' d5 and sRel are reset for each row, so a failed lookup below leaves zero
                        ' and blank rather than the previous row's values.
                        sRel = String.Empty
                        ' Last-purchase cost: VLR_ITEM_COMPRA less VLR_DESC1_COMPRA percent when
                        ' sDesc is S, plus each enabled tax total divided by QTD_PEDIDO_COMPRA (1
                        ' when zero), rounded to iCasasVlr. Any error here is dropped, and the row
                        ' then prints 0 with no supplier or invoice.
                        Try
                            d6 = CType(_dgProduto.Rows(nInd).Cells("VLR_ITEM_COMPRA").Value * _dgProduto.Rows(nInd).Cells("VLR_DESC1_COMPRA").Value / 100, Decimal)
                            If sDesc = "S" Then
                                d6 = CType(_dgProduto.Rows(nInd).Cells("VLR_ITEM_COMPRA").Value - d6, Decimal)
                            Else
                                d6 = _dgProduto.Rows(nInd).Cells("VLR_ITEM_COMPRA").Value
                            End If
                            If sSubst = "S" Then
                                ' Tax totals are spread over the purchased quantity:
                                ' VLR_SUBSTITUICAO_COMPRA 6.00 over QTD_PEDIDO_COMPRA 3 adds 2.00
                                ' per unit.
                                d6 += _dgProduto.Rows(nInd).Cells("VLR_SUBSTITUICAO_COMPRA").Value / IIf(_dgProduto.Rows(nInd).Cells("QTD_PEDIDO_COMPRA").Value = 0, 1, _dgProduto.Rows(nInd).Cells("QTD_PEDIDO_COMPRA").Value)
                            End If
                            If sIPI = "S" Then
                                d6 += _dgProduto.Rows(nInd).Cells("VLR_IPI_COMPRA").Value / IIf(_dgProduto.Rows(nInd).Cells("QTD_PEDIDO_COMPRA").Value = 0, 1, _dgProduto.Rows(nInd).Cells("QTD_PEDIDO_COMPRA").Value)
                            End If
                            If sFcp = "S" Then
                                d6 += _dgProduto.Rows(nInd).Cells("VLR_FCP_COMPRA").Value / IIf(_dgProduto.Rows(nInd).Cells("QTD_PEDIDO_COMPRA").Value = 0, 1, _dgProduto.Rows(nInd).Cells("QTD_PEDIDO_COMPRA").Value)
                            End If
                            d6 = System.Math.Round(d6, ProPublicas.iCasasVlr)
                            d5 = d6
                            ' sRel holds DSC_FANTASIA_COMPRA left-padded to 10 and NRO_NOTA_COMPRA
                            ' padded to 7, which fill the last two columns.
                            sRel = _
                                Publicas.objSTR.PadL(_dgProduto.Rows(nInd).Cells("DSC_FANTASIA_COMPRA").Value.ToString, 10, CChar(" ")) & " " & _
                                Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("NRO_NOTA_COMPRA").Value.ToString, 7, CChar(" "))
                        Catch ex As Exception

                        End Try
                        Dim nPrc As Decimal
                        nPrc = 0
                        nPrc = _dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value
                        nPrc = nPrc - (nPrc * _dgProduto.Rows(nInd).Cells("VLRDESC1").Value / 100)
                        sReg &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("FABRICANTE").Value.ToString, 5, CChar(" ")) & Space(1)
                        sReg &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("CODIGO").Value.ToString, 14, CChar(" ")) & " "
                        If _bTecnica AndAlso Not _dgProduto.Rows(nInd).Cells("DSC_TECNICO").Value Is Nothing AndAlso _
                        _dgProduto.Rows(nInd).Cells("DSC_TECNICO").Value <> String.Empty Then
                            sReg &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("DSC_TECNICO").Value.ToString, 40, CChar(" ")) & " "
                        Else
                            sReg &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("DESCRICAO").Value.ToString, 40, CChar(" ")) & " "
                        End If
                        sReg &= Publicas.objSTR.PadR(_dgProduto.Rows(nInd).Cells("COD_LINHA_PRODUTO").Value.ToString, 2, CChar(" ")) & Space(1)
                        If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                            sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("ESTOQUE").Value, ProPublicas.iCasasQtd, True), 5, CChar(" ")) & Space(1)
                        Else
                            sReg &= Space(6)
                        End If
                        sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("ATENDIDO").Value, ProPublicas.iCasasQtd, True), 8, CChar(" ")) & " "
                        sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(_dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value, ProPublicas.iCasasVlr, True), 8, CChar(" ")) & " "
                        ' The current cost follows the same rules using VLRVENDA, VLRDESC1 and the
                        ' row's own VLR_SUBSTITUICAO, VLR_IPI and VLR_FCP, each divided by
                        ' ATENDIDO (1 when zero). Example: VLRVENDA 10.00 with VLRDESC1 5 and
                        ' sDesc S gives 9.50; VLR_SUBSTITUICAO 2.00 with ATENDIDO 4 adds 0.50, so
                        ' d6 = 10.00.
                        d6 = CType(_dgProduto.Rows(nInd).Cells("VLRVENDA").Value * _dgProduto.Rows(nInd).Cells("VLRDESC1").Value / 100, Decimal)
                        If sDesc = "S" Then
                            d6 = CType(_dgProduto.Rows(nInd).Cells("VLRVENDA").Value - d6, Decimal)
                        Else
                            d6 = _dgProduto.Rows(nInd).Cells("VLRVENDA").Value
                        End If
                        If sSubst = "S" Then
                            d6 += _dgProduto.Rows(nInd).Cells("VLR_SUBSTITUICAO").Value / IIf(_dgProduto.Rows(nInd).Cells("ATENDIDO").Value = 0, 1, _dgProduto.Rows(nInd).Cells("ATENDIDO").Value)
                        End If
                        If sIPI = "S" Then
                            d6 += _dgProduto.Rows(nInd).Cells("VLR_IPI").Value / IIf(_dgProduto.Rows(nInd).Cells("ATENDIDO").Value = 0, 1, _dgProduto.Rows(nInd).Cells("ATENDIDO").Value)
                        End If
                        If sFcp = "S" Then
                            d6 += _dgProduto.Rows(nInd).Cells("VLR_FCP").Value / IIf(_dgProduto.Rows(nInd).Cells("ATENDIDO").Value = 0, 1, _dgProduto.Rows(nInd).Cells("ATENDIDO").Value)
                        End If
                        d6 = System.Math.Round(d6, ProPublicas.iCasasVlr)
                        sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d6, ProPublicas.iCasasVlr, True), 8, CChar(" ")) & " "
                        ' nTot sums VALORCOMPRA*ATENDIDO, the CADASTRO side; nTotCli and d1 use
                        ' the computed cost d6 instead.
                        nTot += _dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value * _dgProduto.Rows(nInd).Cells("ATENDIDO").Value
                        nTotCli = CType(d6 * _dgProduto.Rows(nInd).Cells("ATENDIDO").Value, Decimal)
                        d1 = d1 + (d6 * _dgProduto.Rows(nInd).Cells("ATENDIDO").Value)
                        ' DIF. % is 100 - 100*d6/VALORCOMPRA: VALORCOMPRA 12.50 with d6 10.00
                        ' gives 100 - 80 = 20. A VALORCOMPRA of zero or less prints 100 and never
                        ' divides.
                        If _dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value > 0 Then
                            d6 = 100 * d6
                            d6 = d6 / _dgProduto.Rows(nInd).Cells("VALORCOMPRA").Value
                            d6 = 100 - d6
                        Else
                            d6 = 100
                        End If
                        ' The percentage passes through FormatDec with 2 places and back to
                        ' Decimal before it is printed.
                        d6 = CType(Publicas.objAUX.FormatDec(d6, 2, False), Decimal)
                        sReg = sReg & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d6, 2, True), 8, CChar(" ")) & " "
                        sReg = sReg & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(nTotCli, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & " "
                        sReg = sReg & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d5, ProPublicas.iCasasVlr, True), 10, CChar(" ")) & " "
                        sReg = sReg & sRel & " "
                        sReg &= vbNewLine
                        ' d2 sums ESTOQUE and d3 sums ATENDIDO for the footer columns under ESTOQ
                        ' and RECEBIDO.
                        d2 += _dgProduto.Rows(nInd).Cells("ESTOQUE").Value
                        d3 += _dgProduto.Rows(nInd).Cells("ATENDIDO").Value
                        d4 += _dgProduto.Rows(nInd).Cells("compra").Value
                        nQtd += 1
                    End If
                Next
                sReg &= vbNewLine
                ' First footer line: nTot, the VALORCOMPRA*ATENDIDO total, after fixed blanks.
                sReg &= "TOTAL DE RECEBIDO x CADASTRO: " & Space(49) & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(nTot, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & vbNewLine
                sReg &= "TOTAL DE ITENS: " & Publicas.objSTR.PadR(Publicas.objAUX.FormatDec(nQtd, 0, True), 12, CChar(" "))
                sReg &= Space(37)
                If _drPedido("FLAG_ESTOQUE").ToString.ToUpper = "S" Then
                    sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d2, ProPublicas.iCasasQtd, True), 5, CChar(" ")) & Space(1)
                Else
                    sReg &= Space(6)
                End If
                sReg &= Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d3, ProPublicas.iCasasQtd, True), 8, CChar(" ")) & Space(1)
                sReg &= Space(28)
                sReg = sReg & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(d1, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & vbNewLine
                ' Difference is nTot - d1, along with its share of nTot; a zero nTot is divided by
                ' 1 instead. Example: nTot 100.00 and d1 90.00 print 10.00 and 10 percent.
                sReg = sReg & "Diferença: " & Space(92) & Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(nTot - d1, ProPublicas.iCasasVlr, True), 9, CChar(" ")) & "(" & Publicas.objAUX.FormatDec((nTot - d1) * 100 / IIf(nTot = 0, 1, nTot), 2, True) & "%)" & vbNewLine
                sr = New System.IO.StreamWriter(CType(fs, System.IO.Stream), System.Text.Encoding.Default)
                sr.WriteLine(sReg)
                sr.Close()
                fs.Close()
                Auxiliar.FechaShow(_oMsg)
                ' The alert is closed before the finished file is passed to EnvImp under the name
                ' PED108.
                Call SReport.EnvImp("Relatório Gerado com Sucesso !", "PED108", sArquivo, Me, "")
            Else
                MessageBox.Show(Me, "Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Ped108", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            If Not sr Is Nothing Then sr.Close()
            If Not fs Is Nothing Then fs.Close()
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
End Class
