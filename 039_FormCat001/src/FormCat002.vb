' Loads a product selection into a grid and, on F12, either records it as a new inventory catalog
' or hands the grid to FormRegInventario for the registry report types. Load runs Desenhar before
' Preencher, because Preencher adds each row by position and needs the column layout already in
' place. GeraInventario then calls PegaNroInv, MontaCabecalho with a zero value, MontaItens once
' per page, and MontaCabecalho again with the stock value that MontaItens summed into _dVlrEst.
' All of these share one command object, _oComando, and the fields _sNroInv, _sConstante and
' _sTipo, which the F12 handler sets before generation starts.
Imports Auxiliares
Imports Conexao.ADOSeven
Imports System.Text
Imports Almevik
Imports Auxiliares.Auxiliar
Imports Conexao
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports Microsoft.Reporting.WinForms
Public Class FormCat002
    ''' <summary>
    ''' Holds the values of one grid row while MontaItens builds that row's insert statement. A
    ''' single instance, _strDados, is overwritten for each row.
    ''' </summary>
    Public Structure StrDado
        Public sCodProd As String
        Public sDscProd As String
        Public dQtdEst As Decimal
        Public dQtdInf As Decimal
        Public dQtdEstMin As Decimal
        Public iNroSeq As Int32
    End Structure
    Public Enum TipoDigitacao As Integer
        Simples = 1
        Multipla = 2
    End Enum

    ''' <summary>
    ''' Positions a caller stores in _iSel. F12Button_Click branches on these values to pick the
    ''' inventory type code and the generation path.
    ''' </summary>
    Public Enum Lista As Integer
        Normal_Com_Quantidade = 0
        Normal_Sem_Quantidade = 1
        Duas_Colunas_Com_Quantidade = 2
        Duas_Colunas_Sem_Quantidade = 3
        Registro_Normal_Compra = 4
        Registro_Normal_Custo = 5
        Quantidades_Lotes = 6
        Arquivo = 7
    End Enum
    Private Const R_Normal_Compra As String = "A"
    Private Const R_Mensal_Compra As String = "B"
    Private Const R_Normal_Custo As String = "C"
    Private Const R_Mensal_Custo As String = "D"
    Private Const N_Com_Quantidade As String = "E"
    Private Const N_Sem_Quantidade As String = "F"
    Private Const D_Colunas_Com_Quantidade As String = "G"
    Private Const D_Colunas_Sem_Quantidade As String = "H"
    Private Const N_Com_Quantidade_Fornecedor As String = "I"
    Private Const N_Sem_Quantidade_Fornecedor As String = "J"
    Private Const Q_Lotes As String = "L"
    ''' <summary>
    ''' SQL text that Preencher runs as the product query. The result may hold several tables, and
    ''' Preencher reads every one of them.
    ''' </summary>
    Public _sSelecao As String = String.Empty
    ''' <summary>
    ''' Selected Lista position. A value below zero makes Load warn that there is no selection and
    ''' close the form.
    ''' </summary>
    Public _iSel As Int32 = -1
    Public _sCodloja As New String(String.Empty)
    Public _sNroInv As New String(String.Empty)
    Public _sData As New String(String.Empty)
    Public _sConstante As New String(String.Empty)
    ''' <summary>
    ''' When not empty, Preencher looks up each product's dated stock and values. The same text is
    ''' also passed to FormRegInventario as sDtaInv.
    ''' </summary>
    Public _sDataRelat As New String(String.Empty)
    ''' <summary>
    ''' Preencher runs the dated stock query only when both range bounds are filled.
    ''' </summary>
    Public _sDtIni As New String(String.Empty)
    Public _sDtFim As New String(String.Empty)
    ''' <summary>
    ''' When False, Desenhar hides the stock column. The flag is also forwarded to the print form.
    ''' </summary>
    Public _bFechaInv As Boolean
    ''' <summary>
    ''' One command is shared by every query in the form. Each method replaces its CommandText and
    ''' clears its parameters first, so no two of these methods can run interleaved.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _dsProduto As New DataSet
    Private _oData As New Auxiliares.Data
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Running total of stock quantity times purchase value, added to row by row in MontaItens
    ''' across all pages. The second MontaCabecalho call writes it to the header.
    ''' </summary>
    Private _dVlrTrib As Decimal
    Private _dVlrSubs As Decimal
    Private _dVlrEst As Decimal
    Private _dVlrNtrib As Decimal
    Private _dVlrIns As Decimal
    Private _strDados As New StrDado
    Private _frmPage As New FormImprimi
    ''' <summary>
    ''' Holds the direction the next click on the first column header will not use. "A" means the
    ''' next click sorts ascending and then stores "D".
    ''' </summary>
    Private _sOrder As String = "A"
    ''' <summary>
    ''' Generation type set by F12. "C1" and "S1" (two-column layouts) use 100 products per page,
    ''' and every other value uses 50.
    ''' </summary>
    Private _sTipo As String
    Public _bTecnica As Boolean = False

    ''' <summary>
    ''' Disabling the button before the dialog keeps a repeated F9 key from opening a second prompt.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            If F9Button.Enabled Then
                F9Button.Enabled = False
                ' F12 still enabled means no catalog has been generated yet, so leaving asks for
                ' confirmation first. Otherwise the form closes directly.
                If F12Button.Enabled Then
                    If MessageBox.Show(Me, "Confirma Abandono da Geração do Catálogo ?", "Atenção", MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                        Sair()
                    End If
                Else
                    Sair()
                End If
            End If
            F9Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' Created up front so the Finally block can always dispose it, even when the chosen type
        ' never shows it.
        Dim frmReg As New FormRegInventario
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                _sConstante = String.Empty

                _sTipo = String.Empty
                ' Each generating case sets the type code and layout before calling
                ' GeraInventario, because GeraInventario and its helpers read both from fields.
                Select Case _iSel
                    Case Lista.Normal_Sem_Quantidade
                        _sConstante = N_Sem_Quantidade
                        _sTipo = "S"
                        GeraInventario()
                    Case Lista.Normal_Com_Quantidade
                        _sConstante = N_Com_Quantidade
                        _sTipo = "C"
                        GeraInventario()
                    Case Lista.Duas_Colunas_Sem_Quantidade
                        _sConstante = D_Colunas_Sem_Quantidade
                        _sTipo = "S1"
                        GeraInventario()
                    Case Lista.Duas_Colunas_Com_Quantidade
                        _sConstante = D_Colunas_Com_Quantidade
                        _sTipo = "C1"
                        GeraInventario()
                    ' Registry types do not generate here. This form hides and passes the live
                    ' grid to FormRegInventario, which is shown modally over it.
                    Case Lista.Registro_Normal_Compra
                        _sConstante = R_Normal_Compra
                        _sTipo = "NCP"
                        Me.Hide()
                        frmReg._sCodLoja = _sCodloja
                        frmReg._sTipoRel = _sTipo
                        frmReg._dgProduto = ProdutoDataGridView
                        frmReg.sDtaInv = _sDataRelat
                        frmReg._bTecnica = _bTecnica
                        frmReg.ShowDialog(Me)
                    Case Lista.Registro_Normal_Custo
                        _sConstante = R_Normal_Compra
                        _sTipo = "NCT"
                        Me.Hide()
                        frmReg._sCodLoja = _sCodloja
                        frmReg._sTipoRel = _sTipo
                        frmReg._dgProduto = ProdutoDataGridView
                        frmReg.sDtaInv = _sDataRelat
                        frmReg._bTecnica = _bTecnica
                        frmReg.ShowDialog(Me)
                    Case Lista.Quantidades_Lotes
                        _sConstante = Q_Lotes
                        _sTipo = "C"
                        GeraInventario()
                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Finally
            ' Closes whatever progress alert GeraInventario or its helpers left open.
            FechaShow(_oMsg)
            frmReg.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the first header sorts by the hidden numeric CODIGO column, so codes order by
    ''' number rather than as text. For example, 9 comes before 10.
    ''' </summary>
    Private Sub ProdutoDataGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ProdutoDataGridView.ColumnHeaderMouseClick
        Try
            If e.ColumnIndex = 0 Then
                If _sOrder = "A" Then
                    _sOrder = "D"
                    ProdutoDataGridView.Sort(ProdutoDataGridView.Columns("CODIGO"), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    _sOrder = "A"
                    ProdutoDataGridView.Sort(ProdutoDataGridView.Columns("CODIGO"), System.ComponentModel.ListSortDirection.Descending)
                End If
                e = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_ColumnHeaderMouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The column order here must match the 24 positional values passed to Rows.Add in Preencher.
    ''' Reordering or inserting a column shifts every later value into the wrong column.
    ''' </summary>
    Private Sub Desenhar()
        Try
            ' Clearing first lets the layout be rebuilt without duplicating columns.
            ProdutoDataGridView.Columns.Clear()

            With ProdutoDataGridView
                '------------------------------------------------------------------------------------------------
                .Columns.Add("COD_PRODUTO", "Código")
                .Columns("COD_PRODUTO").Width = 150

                '------------------------------------------------------------------------------------------------
                .Columns.Add("DSC_PRODUTO", "Descrição")
                .Columns("DSC_PRODUTO").Width = 300

                '------------------------------------------------------------------------------------------------
                .Columns.Add("QTA_ESTOQUE", "Estoque")
                .Columns("QTA_ESTOQUE").Width = 100
                .Columns("QTA_ESTOQUE").ValueType = GetType(Decimal)
                ' With the stock column hidden, the description grows from 300 to 350 to use the
                ' freed width.
                If Not _bFechaInv Then
                    .Columns("QTA_ESTOQUE").Visible = False
                    .Columns("DSC_PRODUTO").Width = 350
                End If
                '------------------------------------------------------------------------------------------------
                .Columns.Add("QTA_ESTOQUE_MINIMO", "Mínimo")
                .Columns("QTA_ESTOQUE_MINIMO").Width = 100
                .Columns("QTA_ESTOQUE_MINIMO").ValueType = GetType(Decimal)

                '------------------------------------------------------------------------------------------------
                .Columns.Add("QTA_INFORMADO", "Informado")
                .Columns("QTA_INFORMADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("QTA_INFORMADO").ValueType = GetType(Decimal)
                .Columns("QTA_INFORMADO").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("STATUS", "S")
                .Columns("STATUS").Width = 40

                '------------------------------------------------------------------------------------------------
                .Columns.Add("SEQ", "SEQ")
                .Columns("SEQ").Width = 50
                .Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                '------------------------------------------------------------------------------------------------
                .Columns.Add("DSC_FANTASIA", "FABRICANTE")
                .Columns("DSC_FANTASIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("DSC_FANTASIA").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("DSC_ENDERECO_PRODUTO", "ENDEREÇO")
                .Columns("DSC_ENDERECO_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("DSC_ENDERECO_PRODUTO").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("VALOR_COMPRA", "COMPRA")
                .Columns("VALOR_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("VALOR_COMPRA").ValueType = GetType(Decimal)
                .Columns("VALOR_COMPRA").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("VALOR_VENDA", "VENDA")
                .Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("VALOR_VENDA").ValueType = GetType(Decimal)
                .Columns("VALOR_VENDA").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("COD_SITUACAO", "COD_SITUACAO")
                .Columns("COD_SITUACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("COD_SITUACAO").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("COD_TRIBUTACAO", "COD_TRIBUTACAO")
                .Columns("COD_TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("COD_TRIBUTACAO").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("PER_TRIBUTACAO", "PER_TRIBUTACAO")
                .Columns("PER_TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("PER_TRIBUTACAO").ValueType = GetType(Decimal)
                .Columns("PER_TRIBUTACAO").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("DSC_CLASSIFICACAO", "DSC_CLASSIFICACAO")
                .Columns("DSC_CLASSIFICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("DSC_CLASSIFICACAO").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("COD_UNIDADE", "COD_UNIDADE")
                .Columns("COD_UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("COD_UNIDADE").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("QTA_EMBALAGEM", "QTA_EMBALAGEM")
                .Columns("QTA_EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("QTA_EMBALAGEM").ValueType = GetType(Decimal)
                .Columns("QTA_EMBALAGEM").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("VALOR_PMU", "VALOR_PMU")
                .Columns("VALOR_PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("VALOR_PMU").ValueType = GetType(Decimal)
                .Columns("VALOR_PMU").Visible = False
                '------------------------------------------------------------------------------------------------
                .Columns.Add("CODIGO", "CODIGO")
                .Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("CODIGO").ValueType = GetType(Decimal)
                .Columns("CODIGO").Visible = False
                '------------------------------------------------------------------------------------------------
                .Columns.Add("ESTOQUE_MES", "ESTOQUE_MES")
                .Columns("ESTOQUE_MES").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("ESTOQUE_MES").ValueType = GetType(Decimal)
                .Columns("ESTOQUE_MES").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("VALOR_MES", "VALOR_MES")
                .Columns("VALOR_MES").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("VALOR_MES").ValueType = GetType(Decimal)
                .Columns("VALOR_MES").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("PMU_MES", "PMU_MES")
                .Columns("PMU_MES").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("PMU_MES").ValueType = GetType(Decimal)
                .Columns("PMU_MES").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("EMBALAGEM_MES", "EMBALAGEM_MES")
                .Columns("EMBALAGEM_MES").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("EMBALAGEM_MES").ValueType = GetType(Decimal)
                .Columns("EMBALAGEM_MES").Visible = False

                '------------------------------------------------------------------------------------------------
                .Columns.Add("DSC_TECNICO", "Tencica")
                .Columns("DSC_TECNICO").Width = 300
                .Columns("DSC_TECNICO").Visible = False


            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a text report in sLinha with two product columns side by side. Products fill the left
    ''' column for iQtd lines, then the right column for iQtd lines, then the left again, and so on.
    ''' Returns False for an unknown sTipo or on any exception.
    ''' </summary>
    Private Function Duas_Colunas(ByVal sTipo As String, ByRef sLinha As String) As Boolean
        Dim dtPage As New DataTable
        Dim dtPage2 As New DataTable
        Dim sEstoque As String = String.Empty
        Dim pagina As New PageSettings
        Dim iQtd As Integer
        Dim bPrimeira As Boolean = True
        Try
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Catálogo Duas Colunas"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' 61 is placed in sEstoque before the configuration read. Whatever sEstoque holds
            ' afterwards, converted with Val, becomes the number of lines per column, so an
            ' unchanged value gives 61.
            sEstoque = "61"
            Configuracao(Me, "PrinLine", "INV004", sEstoque, ConfiguracaoEnum.Ler, String.Empty, sCodLoja, TipoConexao.RW, "RW")
            iQtd = Val(sEstoque)
            sEstoque = String.Empty
            dtPage.Columns.Add("coluna1")
            dtPage2.Columns.Add("coluna2")

            Duas_Colunas = False
            For X As Int32 = 0 To ProdutoDataGridView.Rows.Count - 1

                ' "C" prints the stock quantity right-aligned in 8 characters. "S" prints an
                ' 8-character blank line for hand entry. Any other value aborts the report.
                Select Case sTipo
                    Case "C"
                        sEstoque = objSTR.PadL(objAUX.FormatDec(ProdutoDataGridView.Rows(X).Cells("QTA_ESTOQUE").Value, iCasasQtd, True), 8, " ")
                    Case "S"
                        sEstoque = objSTR.PadR("_", 8, "_")
                    Case Else
                        MessageBox.Show(Me, "Opção " & sTipo & " Inválida !" &
                                vbNewLine & "Tipo Inválido Duas_Colunas", "Atenção", MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                        Duas_Colunas = False
                        Exit Function
                End Select
                If bPrimeira Then
                    If X = 0 OrElse dtPage.Rows.Count Mod iQtd <> 0 Then
                        dtPage.Rows.Add(objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("COD_PRODUTO").Value.ToString, 14, " ") & Space(1) &
                                        objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("DSC_PRODUTO").Value.ToString, 20, " ") & Space(1) &
                                        objSTR.PadR("_", 8, "_") & Space(1) & sEstoque)
                    ElseIf dtPage.Rows.Count Mod iQtd = 0 Then
                        dtPage2.Rows.Add(objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("COD_PRODUTO").Value.ToString, 14, " ") & Space(1) &
                                        objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("DSC_PRODUTO").Value.ToString, 20, " ") & Space(1) &
                                        objSTR.PadR("_", 8, "_") & Space(1) & sEstoque)
                        bPrimeira = False
                    End If
                Else
                    If dtPage2.Rows.Count Mod iQtd <> 0 Then
                        dtPage2.Rows.Add(objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("COD_PRODUTO").Value.ToString, 14, " ") & Space(1) &
                                        objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("DSC_PRODUTO").Value.ToString, 20, " ") & Space(1) &
                                        objSTR.PadR("_", 8, "_") & Space(1) & sEstoque)
                    ElseIf dtPage2.Rows.Count Mod iQtd = 0 Then
                        bPrimeira = True
                        dtPage.Rows.Add(objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("COD_PRODUTO").Value.ToString, 14, " ") & Space(1) &
                                        objSTR.PadR(ProdutoDataGridView.Rows(X).Cells("DSC_PRODUTO").Value.ToString, 20, " ") & Space(1) &
                                        objSTR.PadR("_", 8, "_") & Space(1) & sEstoque)
                    End If
                End If

            Next
            ' With no products, sLinha is left unchanged and the function still returns True.
            If dtPage.Rows.Count > 0 Then
                ' Lines starting with "CAB=" form the header. They carry the billing date from
                ' drEmpresa, the current time, and the column titles repeated once per side.
                sLinha = "CAB=GERAÇÃO DE CATÁLOGO" &
                    objSTR.PadL("", 52, " ") & "POSIÇÃO DE " & _oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " " &
        _oData.DToHS(DateTime.Now) & vbNewLine

                sLinha = sLinha & "CAB=SISTEM RALRARO" & objSTR.PadL("", 30, " ") & ">INV104<" & vbNewLine
                sLinha = sLinha & "CAB=" & objSTR.PadL("_", 100, "_") & vbNewLine
                sLinha = sLinha & "CAB=" & objSTR.PadR("CÓDIGO", 15, " ") & objSTR.PadR("DESCRIÇÃO", 21, " ") & objSTR.PadR("", 9, " ") & objSTR.PadR("ESTOQUE", 9, " ") &
                                          objSTR.PadR("CÓDIGO", 15, " ") & objSTR.PadR("DESCRIÇÃO", 21, " ") & objSTR.PadR("", 9, " ") & objSTR.PadR("ESTOQUE", 8, " ") & vbNewLine

                For X = 0 To dtPage.Rows.Count - 1

                    ' dtPage2 can be shorter than dtPage, so left-column lines beyond its last row
                    ' are printed alone.
                    If dtPage2.Rows.Count - 1 >= X Then
                        sLinha = sLinha & dtPage.Rows(X)("COLUNA1") & " " & dtPage2.Rows(X)("COLUNA2") & vbNewLine
                    Else
                        sLinha = sLinha & dtPage.Rows(X)("COLUNA1") & vbNewLine
                    End If
                Next

            End If
            Duas_Colunas = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Duas_Colunas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Duas_Colunas = False
        Finally
            FechaShow(_oMsg)
        End Try

    End Function

    Private Sub FormCat002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sTipo As String = String.Empty
        Try
            If _iSel >= 0 Then
                ' Binds the shared command to the program-wide connection before any query runs.
                _oComando.Connection = GenericCommand.GenericConnection
                Desenhar()
                Preencher()
                ProdutoDataGridView.Focus()
                ProdutoDataGridView.Select()
            Else
                MessageBox.Show(Me, "Não há Seleção de Catálogo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCat002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the full generation: a date and new number, a header with value 0, product inserts page
    ''' by page, a header update with the summed stock value, then an optional print. Each failing
    ''' step shows a message and stops without undoing earlier writes.
    ''' </summary>
    Private Sub GeraInventario()
        Dim iIniInv As Int32 = 0
        Dim iFimInv As Int32 = 0
        Dim iQtdPg As Int32 = 0
        Dim iPage As Int32 = 0
        Dim sTipoDig As String = String.Empty
        Dim oMsg As New SMessages
        Dim bUnica As Boolean = False
        Try
            _sData = String.Empty

            _sData = _oData.DToST(Conexao.Util.PegaData, False)
            _sNroInv = PegaNroInv()
            ' PegaNroInv returns empty on any failure, so an empty number stops generation before
            ' anything is written.
            If _sNroInv.Trim = String.Empty Then
                MessageBox.Show(Me, "Não foi Possível Gerar Número de Inventário !" & vbNewLine &
                         "Por Favor Entre em Contato com seu Suporte", "Atenção",
                         MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            sTipoDig = TipoDigitacao.Simples

            If Not MontaCabecalho(0, sTipoDig) Then
                MessageBox.Show(Me, "Não foi Possível Inserir Cabeçalho do Inventário !" & vbNewLine &
                         "Por Favor Entre em Contato com seu Suporte", "Atenção",
                         MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            _oComando.CommandText = String.Empty
            ' For more than 50 products the user may choose a single unpaged inventory. All rows
            ' are then written as page 1, and only in that case is the typing mode offered as
            ' Simples or Multipla.
            If ProdutoDataGridView.Rows.Count > 50 AndAlso
                MessageBox.Show(Me, "Inventário Geral sem Páginas ?", "Atenção", MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                If oMsg.SvMsgBox("Atenção", "Selecione o Tipo de Digitação do Inventário !",
                                 MessageBoxIcon.Information, "OK;Yes;", "Simples;Multiplo;", Me,
                                 Windows.Forms.DialogResult.OK, ContentAlignment.MiddleCenter) = Windows.Forms.DialogResult.Yes Then
                    sTipoDig = TipoDigitacao.Multipla
                End If

                If Not MontaItens(0, 1, True) Then
                    MessageBox.Show(Me, "Erro ao Gravar os Produtos do Inventário !",
                             "Atenção",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Else

                ' Page count is the row count divided by page size, rounded up. For example, 130
                ' rows with a page size of 50: 130 Mod 50 = 30, so (130 - 30) / 50 + 1 = 3 pages.
                ' With 200 rows the remainder is 0, giving 4 pages.
                If _sTipo = "C1" OrElse _sTipo = "S1" Then
                    iQtdPg = ProdutoDataGridView.Rows.Count
                    iQtdPg = iQtdPg Mod 100
                    If iQtdPg > 0 Then
                        iPage = (ProdutoDataGridView.Rows.Count - iQtdPg) / 100 + 1
                    Else
                        iPage = (ProdutoDataGridView.Rows.Count - iQtdPg) / 100
                    End If
                Else
                    iQtdPg = ProdutoDataGridView.Rows.Count
                    iQtdPg = iQtdPg Mod 50
                    If iQtdPg > 0 Then
                        iPage = (ProdutoDataGridView.Rows.Count - iQtdPg) / 50 + 1
                    Else
                        iPage = (ProdutoDataGridView.Rows.Count - iQtdPg) / 50
                    End If
                End If
                ' Page numbers start at 1, and page n starts at grid row (n - 1) times the page
                ' size. With 50 per page, page 3 starts at row 100.
                For K = 0 To iPage - 1
                    iFimInv = K + 1
                    If iFimInv = 1 Then
                        iIniInv = 0
                    Else
                        If _sTipo = "C1" OrElse _sTipo = "S1" Then
                            iIniInv = (iFimInv - 1) * 100
                        Else
                            iIniInv = (iFimInv - 1) * 50
                        End If
                    End If
                    ' A single page goes through MontaItens' unpaged path, which writes up to the
                    ' last row instead of stopping at a page boundary.
                    If iPage = 1 Then
                        bUnica = True
                    End If
                    If Not MontaItens(iIniInv, iFimInv, bUnica) Then
                        MessageBox.Show(Me, "Não foi Possível Inserir Página " & iFimInv, "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Next

            End If
            ' The second header write stores the stock value that MontaItens accumulated over all
            ' pages.
            If Not MontaCabecalho(_dVlrEst, sTipoDig) Then
                MessageBox.Show(Me, "Não foi Possível Atualizar Cabeçalho do Inventário !" & vbNewLine &
                         "Por Favor Entre em Contato com seu Suporte", "Atenção",
                         MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If MessageBox.Show(Me, "Geração do Catálogo " & _sNroInv & " Realizada Com Sucesso !" & vbNewLine &
                         "Imprime ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                F12Button.Enabled = True
                Sair()
            Else

                _oMsg.lblMSG.Text = "Gerando Catálogo"
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' The print form receives the new inventory number, store, closing flag and
                ' technical flag before it is shown modally.
                _frmPage._iInv = _sNroInv
                _frmPage._sCodLoja = _sCodloja
                _frmPage._bFechaInv = _bFechaInv
                _frmPage._bTecnico = _bTecnica
                _frmPage.ShowDialog(Me)
                Me.Show()
                F12Button.Enabled = True
                Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GeraInventario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F12Button.Enabled = True
            FechaShow(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the inventory header using the fields _sNroInv, _sConstante, _sData and _sCodloja, so
    ''' those must be set first. GeraInventario calls it twice: once with 0 and once with the final
    ''' stock value. The return value is the execution result.
    ''' </summary>
    Private Function MontaCabecalho(dVlrEstoque As Decimal, sTipoDig As String) As Boolean
        Try
            MontaCabecalho = False
            _oComando.CommandText = SQLCommandClass.UpdateCabInventario()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@NROINVENTARIO", _sNroInv)                   ' @NROINVENTARIO
                .AddWithValue("@STATUSINVENTARIO", "A")                     ' @STATUSINVENTARIO
                .AddWithValue("@TIPINVENTARIO", _sConstante)                ' @TIPINVENTARIO
                .AddWithValue("@DTAMOVIMENTACAO", _sData)                   ' @DTAMOVIMENTACAO
                .AddWithValue("@CODUSUARIO", sUser)                         ' @CODUSUARIO
                .AddWithValue("@VLRESTOQUE", dVlrEstoque)                   ' @VLRESTOQUE
                .AddWithValue("@CODLOJA", _sCodloja)                        ' @CODLOJA 
                .AddWithValue("@VLRINFORMADO", 0)                           ' @VLRINFORMADO 
                .AddWithValue("@CODTIPODIGITACAO", sTipoDig)                ' @CODTIPODIGITACAO 

                MontaCabecalho = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
            End With
        Catch ex As Exception
            MontaCabecalho = False
            MessageBox.Show(Me, ex.Message, "Erro MontaCabecalho", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Appends one insert statement per grid row from iInicia onward and runs them in batches on
    ''' the shared command. In paged mode it stops after the row whose position ends the page. In
    ''' unpaged mode it keeps going, flushing the batch at every nonzero multiple of the page size
    ''' and at the last row.
    ''' </summary>
    Private Function MontaItens(iInicia As Integer, iPage As Int32, bUnica As Boolean) As Boolean
        Dim sCmd As New StringBuilder
        Dim iQtd As Int32
        Try
            MontaItens = True
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            Me.Refresh()
            If _sTipo = "C1" OrElse _sTipo = "S1" Then
                iQtd = 100
            Else
                iQtd = 50
            End If

            _oComando.CommandText = String.Empty
            For I As Int32 = iInicia To ProdutoDataGridView.Rows.Count - 1

                ' Progress text is refreshed only at page-size multiples to limit repainting.
                If I > 0 AndAlso I Mod iQtd = 0 Then
                    _oMsg.lblMSG.Text = "Verificando Produto " & I + 1 & " De " & ProdutoDataGridView.Rows.Count
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                End If
                With ProdutoDataGridView.Rows(I)
                    ' Adds to the form-wide total, which is not cleared here. Every page processed
                    ' contributes to the value GeraInventario writes to the header.
                    _dVlrEst = (.Cells("QTA_ESTOQUE").Value * .Cells("VALOR_COMPRA").Value) + _dVlrEst
                End With

                With _strDados
                    .sCodProd = ProdutoDataGridView.Rows(I).Cells("COD_PRODUTO").Value.ToString
                    .sDscProd = ProdutoDataGridView.Rows(I).Cells("DSC_PRODUTO").Value.ToString
                    .iNroSeq = ProdutoDataGridView.Rows(I).Cells("SEQ").Value
                    .dQtdEstMin = Convert.ToDecimal(ProdutoDataGridView.Rows(I).Cells("QTA_ESTOQUE_MINIMO").Value)
                    .dQtdEst = Convert.ToDecimal(ProdutoDataGridView.Rows(I).Cells("QTA_ESTOQUE").Value)
                End With

                ' The row values are built into the statement text itself rather than passed as
                ' parameters. Single quotes are therefore stripped from the description before it
                ' is embedded.
                sCmd.AppendLine(SQLCommandClass.InsertProdInventario(_strDados.sCodProd, _strDados.sDscProd.Replace("'", ""), _strDados.dQtdEst, _strDados.iNroSeq, _strDados.dQtdEstMin, iPage))
                ' Paged mode example with 50 per page: page 2 starts at row 50, and at row 99, (99
                ' + 1) Mod 50 = 0, so the batch runs and the loop exits. The I > iInicia test
                ' prevents an early exit on the first row of a page.
                If Not bUnica AndAlso I > iInicia AndAlso (I + 1) Mod iQtd = 0 Then
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@NROINVENTARIO", _sNroInv)                   ' @NROINVENTARIO
                        .AddWithValue("@CODLOJA", _sCodloja)                        ' @CODLOJA
                        .AddWithValue("@STATUSINVENTARIOPRODUTO", "A")              ' @STATUSINVENTARIOPRODUTO
                        .AddWithValue("@QTDINFORMADO", 0)                           ' @QTDINFORMADO
                    End With
                    ' The statements collected so far run as one command, with the shared
                    ' inventory and store parameters set just before execution.
                    _oComando.CommandText = sCmd.ToString

                    MontaItens = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)
                    Exit For
                ElseIf I = ProdutoDataGridView.Rows.Count - 1 OrElse
                        (bUnica AndAlso I <> 0 AndAlso I Mod iQtd = 0) Then

                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@NROINVENTARIO", _sNroInv)                   ' @NROINVENTARIO
                        .AddWithValue("@CODLOJA", _sCodloja)                        ' @CODLOJA
                        .AddWithValue("@STATUSINVENTARIOPRODUTO", "A")              ' @STATUSINVENTARIOPRODUTO
                        .AddWithValue("@QTDINFORMADO", 0)                           ' @QTDINFORMADO
                    End With
                    _oMsg.lblMSG.Text = "Gravando Produtos " & I
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    _oComando.CommandText = sCmd.ToString
                    MontaItens = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)
                    If MontaItens Then
                        sCmd.Clear()
                    Else
                        ' A failed batch stops the loop, and the False result makes GeraInventario
                        ' stop generation.
                        Exit For
                    End If
                End If

            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MontaItens", MessageBoxButtons.OK, MessageBoxIcon.Error)
            MontaItens = False
        Finally
            FechaShow(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Asks the database for the next inventory number for the store. Only a result of exactly one
    ''' row yields a number; anything else, or an error, returns empty.
    ''' </summary>
    Private Function PegaNroInv() As String
        Dim dt As New DataTable
        Try
            PegaNroInv = String.Empty

            _oComando.CommandText = SQLCommandClass.NroInventario
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", _sCodloja)  ' @CODLOJA
            If _oAdo.GenericReadSql(dt, _oComando, "Inventario", Nothing, True) Then
                If dt.Rows.Count = 1 Then
                    PegaNroInv = dt.Rows(0)("NRO_INVENTARIO").ToString
                End If
            End If

        Catch ex As Exception
            PegaNroInv = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro PegaNroInv", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Runs _sSelecao and fills the grid with one row per distinct product code across all result
    ''' tables. When _sDataRelat is set, it also computes dated or per-package values for the hidden
    ''' monthly columns.
    ''' </summary>
    Private Sub Preencher()
        Dim dt As New DataTable
        Dim dtProduto As New DataTable
        Dim dtMin As New DataTable
        Dim fila() As DataRow
        Dim iCont As Int32 = 0
        Dim dQtdInf As Decimal

        Dim dVlrEst As Decimal
        Dim dValComp As Decimal
        Dim dVlrPMU As Decimal
        Dim dQtdEmb As Decimal
        Dim lCodProd As Int64
        Dim lstCod As List(Of String)
        Dim foudItm As Int32
        Try
            _dsProduto = New DataSet


            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            _oComando.CommandText = _sSelecao

            fila = Nothing
            dtMin.Columns.Add("COD_PRODUTO")

            ' Only a failed read that also left no rows closes the form here.
            If Not _oAdo.GenericReadSql(_dsProduto, _oComando, "Produto", Nothing, True) Then
                If _dsProduto.Tables.Count = 0 OrElse _dsProduto.Tables(0).Rows.Count = 0 Then
                    MessageBox.Show(Me, "Não Existe Produto Para essa Seleção !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Sair()
                    Exit Sub
                End If
            End If
            _oMsg.lblMSG.Text = "Verificando Produto(s)"
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Dated stock is loaded only when both range bounds are present. Otherwise dt stays
            ' empty, and every product takes the fallback path below.
            If _sDtIni <> String.Empty AndAlso _sDtFim <> String.Empty Then 'estoque na data
                _oComando.CommandText = SQLCommandClass.SelectProdData(sCodLoja, _sDtIni, _sDtFim)
                _oAdo.GenericReadSql(dt, _oComando, "InvProd", Nothing, True)
            End If
            ' Tracks codes already added so that a product returned by several tables, or repeated
            ' within one, appears once. The first occurrence wins.
            lstCod = New List(Of String)

            For J = 0 To _dsProduto.Tables.Count - 1
                If _dsProduto.Tables(J).Rows.Count > 0 Then

                    For X As Int32 = 0 To _dsProduto.Tables(J).Rows.Count - 1
                        With _dsProduto.Tables(J).Rows(X)
                            If X Mod 50 = 0 Then
                                _oMsg.lblMSG.Text = "Seleção " & (J + 1).ToString & " / " & _dsProduto.Tables.Count.ToString & vbNewLine &
                                "Contados " & (X + 1).ToString & " / " & _dsProduto.Tables(J).Rows.Count.ToString & " Selecionados"
                                _oMsg.lblMSG.Refresh()
                            End If

                            ' A code that does not parse as a number leaves 0 in CODIGO, which
                            ' places it first in an ascending sort.
                            lCodProd = 0
                            Int64.TryParse(.Item("COD_PRODUTO"), lCodProd)
                            If _sDataRelat <> String.Empty Then
                                If dt.Rows.Count > 0 Then
                                    fila = dt.Select("cod_produto ='" & .Item("COD_PRODUTO") & "' AND COD_LOJA = '" & sCodLoja & "'")
                                End If

                                ' Stock priority for a dated match is ESTOQUE, then ESTOQUE_APOS,
                                ' then 0. A package quantity below 1 is raised to 1 so the
                                ' divisions below cannot be by zero.
                                If fila IsNot Nothing AndAlso fila.Length > 0 Then
                                    If Not fila(0)("ESTOQUE") Is DBNull.Value Then
                                        dQtdInf = fila(0)("ESTOQUE")
                                    ElseIf Not fila(0)("ESTOQUE_APOS") Is DBNull.Value Then 'inventario apos data relatorio
                                        dQtdInf = fila(0)("ESTOQUE_APOS")
                                    Else
                                        dQtdInf = 0
                                    End If

                                    dValComp = fila(0)("VLR_ITEM")
                                    dVlrPMU = fila(0)("VLR_PMU")
                                    dQtdEmb = CDec(fila(0)("QTD_EMBALAGEM"))
                                    If dQtdEmb < 1 Then
                                        dQtdEmb = 1
                                    End If
                                Else
                                    dQtdInf = CDec(.Item("QTA_ESTOQUE"))
                                    dQtdEmb = CDec(.Item("QTA_EMBALAGEM"))
                                    If dQtdEmb < 1 Then
                                        dQtdEmb = 1
                                    End If
                                    dValComp = CDec(objAUX.FormatDec(.Item("VALOR_COMPRA") / dQtdEmb, 2, True))
                                    dVlrPMU = .Item("VALOR_PMU") / dQtdEmb
                                End If
                            Else
                                ' Without a report date all monthly values are 0, including the
                                ' package quantity.
                                dQtdInf = 0
                                dValComp = 0
                                dVlrPMU = 0
                                dQtdEmb = 0
                            End If
                            ' The duplicate check happens after the values are computed, so a
                            ' skipped row still costs its lookup.
                            foudItm = lstCod.FindIndex(Function(oItem) oItem = .Item("COD_PRODUTO"))
                            If foudItm <= -1 Then

                                ' iCont counts only added rows, so SEQ runs 1, 2, 3 and so on
                                ' without gaps even when duplicates are skipped.
                                iCont += 1
                                lstCod.Add(.Item("COD_PRODUTO"))
                                ProdutoDataGridView.Rows.Add(.Item("COD_PRODUTO"), .Item("DSC_PRODUTO"),
                                            .Item("QTA_ESTOQUE"), .Item("QTA_ESTOQUE_MINIMO"), 0, .Item("STATUS_PRODUTO"),
                                            iCont, .Item("DSC_FANTASIA"), .Item("DSC_ENDERECO_PRODUTO"),
                                            .Item("VALOR_COMPRA"), .Item("VALOR_VENDA"), .Item("COD_SITUACAO"),
                                            .Item("COD_TRIBUTACAO"), .Item("PER_TRIBUTACAO"), .Item("DSC_CLASSIFICACAO"),
                                            .Item("COD_UNIDADE"), .Item("QTA_EMBALAGEM"), .Item("VALOR_PMU"), lCodProd,
                                            dQtdInf, dValComp, dVlrPMU, dQtdEmb, .Item("DSC_TECNICO"))

                            End If
                        End With
                    Next
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preencher", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try

    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' F9 and F12 forward to the button handlers, which check their button's Enabled state, so the
    ''' keys follow the same rules as clicking.
    ''' </summary>
    Private Sub FormCat002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9

                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12

                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCat002_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
