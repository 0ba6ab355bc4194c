Imports Auxiliares.Auxiliar
Imports System.Windows.Forms
Imports Conexao.ADONETSeven
Imports Almevik.ProPublicas
Imports clseCommerce
Imports clseCommerce.eCommerce


Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

#Region "Descarte"

    ''' <summary>
    ''' Deletes the table's store rows when STATUS_PROMOCAO is already "E", otherwise marks it "E"
    ''' through UpdateLoja, then logs an occurrence on success. Returns False when no promotion is
    ''' loaded, no store is selected, the store read fails or the execution reports failure; any
    ''' exception is rethrown with " - DeleteTabela" appended to its message.
    ''' </summary>
    Private Function DeleteTabela() As Boolean

        Dim bRetorno As Boolean
        ' New String(char, 0) yields an empty string; the space character itself is never used.
        Dim sSql As String = New String(Microsoft.VisualBasic.Strings.ChrW(Keys.Space), 0)
        Dim sMensagem As String = New String(Microsoft.VisualBasic.Strings.ChrW(Keys.Space), 0)
        Dim dt As DataTable = New DataTable
        Dim x As Integer
        ' Filled by SelecionaLoja; each element is passed to DeletaLoja as a store code.
        Dim arrLoja As New ArrayList

        Try

            If _drPromo IsNot Nothing Then

                ' Per-store path: acts on the selected stores in multi-store installs or on the
                ' current store otherwise. When MultilojaRadioButton is checked, the branch below
                ' walks every company store instead.
                If Not MultilojaRadioButton.Checked Then
                    If bMultiloja Then

                        SelecionaLoja(arrLoja, True)

                        ' Statements are concatenated into one CommandText so all stores go
                        ' through the single execution below. For a table already at "E" with
                        ' stores A and B selected, the text is DeletaLoja(table, A) followed by
                        ' DeletaLoja(table, B).
                        If (arrLoja.Count > 0) Then
                            _oComando.CommandText = String.Empty
                            For I As Integer = 0 To arrLoja.Count - 1
                                If _drPromo("STATUS_PROMOCAO").ToString.Trim = "E" Then
                                    _oComando.CommandText += CommandPromocao.DeletaLoja(Trim(Tabela1TextBox.Text), arrLoja(I))
                                Else
                                    _oComando.CommandText += CommandPromocao.UpdateLoja(Trim(Tabela1TextBox.Text), "E")
                                    ' The status update takes only the table code, not a store, so
                                    ' it is appended once and the loop stops.
                                    Exit For
                                End If
                            Next
                        Else
                            ' Precondition: at least one selected store; nothing is run otherwise.
                            MessageBox.Show(Me, "Não Existe Loja Selecionada Para Deleção de Tabela de Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If

                    Else

                        If _drPromo("STATUS_PROMOCAO").ToString.Trim = "E" Then
                            ' Single-store installs always act on sCodLoja, the logged-in store.
                            _oComando.CommandText = CommandPromocao.DeletaLoja(Trim(Tabela1TextBox.Text), sCodLoja)
                        Else
                            _oComando.CommandText = CommandPromocao.UpdateLoja(Trim(Tabela1TextBox.Text), "E")
                        End If

                    End If
                Else

                    ' Lists every company store. If the read fails, nothing is run and the
                    ' function returns False.
                    _oComando.CommandText = CommandPromocao.Empresas
                    If _oAdo.GenericReadSql(dt,
                                            _oComando,
                                            "Empresa",
                                            Nothing,
                                            True) Then

                        _oComando.CommandText = String.Empty
                        For x = 0 To dt.Rows.Count - 1
                            ' sSql is reused here to hold the trimmed store code, not SQL text.
                            sSql = dt.Rows(x)("COD_LOJA").TRIM
                            If _drPromo("STATUS_PROMOCAO").ToString.Trim = "E" Then
                                _oComando.CommandText += CommandPromocao.DeletaMultiloja(sSql)
                            Else
                                ' In the inactivate case the same UpdateLoja statement is appended
                                ' once per company row.
                                _oComando.CommandText += CommandPromocao.UpdateLoja(Trim(Tabela1TextBox.Text), "E")
                            End If
                        Next

                    Else
                        Return False
                    End If

                End If

                ' bRetorno comes straight from this call; the occurrence below is written only
                ' when it is True.
                bRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                If bRetorno Then

                    If _drPromo IsNot Nothing Then
                        ' The wording follows the status read before the change: "E" logs an
                        ' exclusion, anything else an inactivation. The entry carries drEmpresa's
                        ' DTA_FATURAMENTO, the current store, type "M" and the promotion code.
                        If _drPromo("STATUS_PROMOCAO").ToString.Trim = "E" Then
                            sMensagem = "Exclusão da Tabela " & _drPromo("DSC_PROMOCAO")
                        Else
                            sMensagem = "Inativação da Tabela " & _drPromo("DSC_PROMOCAO")
                        End If
                        Util.Registra_Ocor(sMensagem, objDATA.DToST(drEmpresa("DTA_FATURAMENTO"), False), sCodLoja, "M", _drPromo("COD_PROMOCAO"), sUser, Nothing)
                    Else
                        If _drPromo("STATUS_PROMOCAO").ToString.Trim = "E" Then
                            sMensagem = "Exclusão da Tabela " & Tabela1TextBox.Text & " - " & Tabela2TextBox.Text
                        Else
                            sMensagem = "Inativação da Tabela " & Tabela1TextBox.Text & " - " & Tabela2TextBox.Text
                        End If
                        Util.Registra_Ocor(sMensagem, objDATA.DToST(drEmpresa("DTA_FATURAMENTO"), False), sCodLoja, "M", _drPromo("COD_PROMOCAO"), sUser, Nothing)
                    End If

                End If

            End If

        Catch ex As Exception
            bRetorno = False
            Throw New Exception(ex.Message & " - DeleteTabela")
        End Try

        ' False when _drPromo is Nothing, since bRetorno keeps its default value.
        Return bRetorno

    End Function

#End Region

#Region "Carrega Grid"

    ''' <summary>
    ''' Prepares ProdutoDataGridView for a product table: sets _sTipo to "P", empties the rows and
    ''' adds the product columns only when the grid has none. If columns already exist, whichever
    ''' layout built them is kept, so the first layout drawn on an empty grid decides the column
    ''' set.
    ''' </summary>
    Private Sub DesenharProduto()

        ' Selection column named CHK; TrueValue and FalseValue make its cell value a Boolean.
        Dim chkColumn As New DataGridViewCheckBoxColumn()
        chkColumn.TrueValue = True
        chkColumn.FalseValue = False
        chkColumn.Name = "CHK"
        chkColumn.HeaderText = "S"
        ' The string "20" is converted to the Integer width 20 by VB's implicit conversion.
        chkColumn.Width = "20"

        _sTipo = "P"

        Try

            ' Rows from a previous load are removed; columns are left in place.
            If ProdutoDataGridView.RowCount > 0 Then
                ProdutoDataGridView.Rows.Clear()
            End If

            If ProdutoDataGridView.ColumnCount = 0 Then

                With ProdutoDataGridView

                    .Columns.Add("Codigo", "Codigo")
                    .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("Codigo").Width = 110
                    .Columns("Codigo").Visible = True

                    .Columns.Add("Produto", "Produto")
                    .Columns("Produto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("Produto").Width = 250

                    .Columns.Add("ESTOQUE", "Estoque")
                    .Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Typed columns make values entered in the grid parse as Decimal or Integer
                    ' rather than staying text.
                    .Columns("ESTOQUE").ValueType = GetType(Decimal)
                    .Columns("ESTOQUE").Width = 70
                    ' Hidden columns still hold values that code can read by column name.
                    .Columns("ESTOQUE").Visible = False

                    .Columns.Add("Fabricante", "Fabricante")
                    .Columns("Fabricante").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .Columns("Fabricante").Width = 100
                    .Columns("Fabricante").Visible = False

                    .Columns.Add("CUSTO", "Custo")
                    .Columns("CUSTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("CUSTO").ValueType = GetType(Decimal)
                    .Columns("CUSTO").Width = 70
                    .Columns("CUSTO").Visible = True

                    .Columns.Add("Compra", "%Compra")
                    .Columns("Compra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Compra").ValueType = GetType(Decimal)
                    .Columns("Compra").Width = 80

                    .Columns.Add("Margem", "%Margem")
                    .Columns("Margem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Margem").ValueType = GetType(Decimal)
                    .Columns("Margem").Width = 80

                    .Columns.Add("Venda", "$Venda")
                    .Columns("Venda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Venda").ValueType = GetType(Decimal)
                    .Columns("Venda").Width = 80

                    .Columns.Add("Compre", "Compre")
                    .Columns("Compre").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Compre").ValueType = GetType(Integer)
                    .Columns("Compre").Width = 80
                    .Columns("Compre").Visible = False

                    .Columns.Add("Pague", "Pague")
                    .Columns("Pague").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Pague").ValueType = GetType(Integer)
                    .Columns("Pague").Width = 80
                    .Columns("Pague").Visible = False

                    .Columns.Add("Desconto", "% Desconto")
                    .Columns("Desconto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Desconto").ValueType = GetType(Decimal)
                    .Columns("Desconto").Width = 80

                    ' Two columns share the header "$ Final": Final_visual is shown and Final is
                    ' hidden; both are reached by name, so the shared header causes no clash.
                    .Columns.Add("Final_visual", "$ Final")
                    .Columns("Final_visual").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Final_visual").ValueType = GetType(Decimal)
                    .Columns("Final_visual").Width = 80

                    .Columns.Add("Final", "$ Final")
                    .Columns("Final").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Final").ValueType = GetType(Decimal)
                    .Columns("Final").Width = 80
                    .Columns("Final").Visible = False

                    ' CHK follows the price columns; every column added after it is hidden.
                    .Columns.Add(chkColumn)

                    .Columns.Add("Linha", "Linha")
                    .Columns("Linha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .Columns("Linha").Width = 130
                    .Columns("Linha").Visible = False

                    .Columns.Add("Atributo1", "Atributo1")
                    .Columns("Atributo1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .Columns("Atributo1").Width = 135
                    .Columns("Atributo1").Visible = False

                    .Columns.Add("Atributo2", "Atributo2")
                    .Columns("Atributo2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .Columns("Atributo2").Width = 135
                    .Columns("Atributo2").Visible = False

                    .Columns.Add("CompreAnt", "CompreAnt")
                    .Columns("CompreAnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("CompreAnt").ValueType = GetType(Integer)
                    .Columns("CompreAnt").Width = 80
                    .Columns("CompreAnt").Visible = False

                    .Columns.Add("PagueAnt", "PagueAnt")
                    .Columns("PagueAnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("PagueAnt").ValueType = GetType(Integer)
                    .Columns("PagueAnt").Width = 80
                    .Columns("PagueAnt").Visible = False

                End With

            End If

        Catch ex As Exception
            ' Errors are shown, not rethrown, so the form stays open with whatever columns were
            ' added before the failure.
            Windows.Forms.MessageBox.Show(ex.Message, "Erro DesenharProduto", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Line-table layout: sets _sTipo to "L" and, on an empty column set, adds code, line name,
    ''' discount and the CHK selection column. Like DesenharProduto it never removes columns, so it
    ''' only shapes a grid that has none yet.
    ''' </summary>
    Private Sub DesenharLinha()

        Dim chkColumn As New DataGridViewCheckBoxColumn()
        chkColumn.TrueValue = True
        chkColumn.FalseValue = False
        chkColumn.Name = "CHK"
        chkColumn.HeaderText = "S"
        chkColumn.Width = "20"

        _sTipo = "L"

        Try

            If ProdutoDataGridView.RowCount > 0 Then
                ProdutoDataGridView.Rows.Clear()
            End If

            If ProdutoDataGridView.ColumnCount = 0 Then

                With ProdutoDataGridView

                    .Columns.Add("Codigo", "Codigo")
                    .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("Codigo").Width = 80
                    .Columns("Codigo").Visible = True

                    .Columns.Add("Linha", "Linha")
                    .Columns("Linha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .Columns("Linha").Width = 580
                    .Columns("Linha").Visible = True

                    .Columns.Add("Desconto", "% Desconto")
                    .Columns("Desconto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns("Desconto").ValueType = GetType(Decimal)
                    .Columns("Desconto").Width = 80

                    .Columns.Add(chkColumn)

                End With
            End If

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro DesenharLinha", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Shown fires after Load has completed, so IniciarTela(True) runs once the objects Load
    ''' creates exist.
    ''' </summary>
    Private Sub FormPrn001_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Try
            IniciarTela(True)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro FormPrn001_Shown", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the e-commerce helper and the shared command, reads two settings into flags, picks
    ''' the working store and fills the channel combo. Errors are shown in a message box and the
    ''' form still opens.
    ''' </summary>
    Private Sub FormPrm001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim dt As DataTable = New DataTable
        Dim sSql As String = New String(Microsoft.VisualBasic.Strings.ChrW(Keys.Space), 0)
        Dim sDesconto As String = New String(Microsoft.VisualBasic.Strings.ChrW(Keys.Space), 0)
        Dim sDescricao As String = New String(Microsoft.VisualBasic.Strings.ChrW(Keys.Space), 0)

        Try

            ' oeCommerce must exist before HabilitarCamposPorTabela and Habilita run, since both
            ' read oeCommerce.Ativos.
            oeCommerce = New eCommerce
            oeCommerce.ConectarEm = Auxiliares.Auxiliar.TipoConexao.Sql

            EcommCheckBox.Visible = False

            ' _oComando is bound to the shared connection once here and reused by DeleteTabela,
            ' which overwrites its CommandText each time.
            _oComando = New Conexao.GenericCommand
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _sTipo = String.Empty

            Configuracao(Nothing, "DESCONTO", "Limitador de Desconto Sobre Custo", sDesconto, ConfiguracaoEnum.Caracter, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Sql, "R")
            ' True only for "S" in any case; any other value, including empty, leaves _bDescCusto
            ' False.
            _bDescCusto = (sDesconto.ToUpper = "S")

            ' Preset to "N", which gives False for _bTecnica unless the setting supplies "S".
            sDescricao = "N"
            Configuracao(Me, "GERAL", "Descricao Tecnica", sDescricao, ConfiguracaoEnum.Caracter, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Sql, "R")
            _bTecnica = (sDescricao.ToUpper = "S")


            ' _sCodloja is the store the form works on: in multi-store installs the first entry of
            ' _arrSelect when anything is selected, otherwise the logged-in store sCodLoja. With
            ' _arrSelect holding two stores, the first one is used.
            If bMultiloja Then
                If _arrSelect.Count > 0 Then
                    _sCodloja = _arrSelect(0)
                Else
                    _sCodloja = sCodLoja
                End If
            Else
                _sCodloja = sCodLoja
            End If

            ' DropDownList allows only listed entries; the list is 50 pixels wider than the box to
            ' fit longer descriptions.
            ComboBoxeCommerce.DropDownStyle = ComboBoxStyle.DropDownList
            ComboBoxeCommerce.DropDownWidth = ComboBoxeCommerce.Width + 50
            ComboBoxeCommerce.Items.Clear()

            oeCommerce.Ativo()

            ComboBoxeCommerce.Items.Add("")
            If oeCommerce.Ativos IsNot Nothing AndAlso oeCommerce.Ativos.Count > 0 Then
                ComboBoxeCommerce.Items.Add("TODOS")
                For Each ativo As eCommerce.eCommerceAtivos In oeCommerce.Ativos
                    ComboBoxeCommerce.Items.Add(ativo.Descricao)
                Next
            End If

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Erro FormPrm001_Load", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Quantity mode: does nothing unless QtdRadionButton is checked; then forces final price,
    ''' freezes the price and index choices, and turns off e-commerce and F6/F7.
    ''' </summary>
    Public Sub Habilita_Quantidade()

        Try

            If QtdRadionButton.Checked Then

                PrecoFinalRadioButton.Checked = True
                NaoRadioButton.Enabled = True
                SimRadioButton.Enabled = True
                DescontoRadioButton.Enabled = True
                PrecoFinalRadioButton.Enabled = False
                IndiceRadioButton.Enabled = False
                PercTextBox.Enabled = False
                Panel3.Enabled = False
                ComboBoxeCommerce.Enabled = False
                EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled
                ' ComboBoxeCommerce was disabled two lines above, so this evaluates False here.
                TextBoxECAcrescimo.Enabled = (PrecoFinalRadioButton.Checked AndAlso ComboBoxeCommerce.Enabled AndAlso ComboBoxeCommerce.SelectedIndex > 1)
                F6Button.Enabled = False
                F7Button.Enabled = False

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Habilita_Quantidade", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try

    End Sub

    ''' <summary>
    ''' Skipped entirely in quantity mode. The test parses as (Not _bAddTab AndAlso bLinha) OrElse
    ''' bForca, since AndAlso binds tighter than OrElse. Editing a table (_bAddTab False) with
    ''' bLinha True disables final price and index; with _bAddTab True, bLinha True and bForca False
    ''' it falls to the branch that enables every choice.
    ''' </summary>
    Private Sub HabilitaLinha(ByVal bLinha As Boolean, ByVal bForca As Boolean)

        Try

            If Not QtdRadionButton.Checked Then

                If Not _bAddTab AndAlso bLinha OrElse bForca Then
                    ' With bForca True and bLinha False both options are enabled again.
                    PrecoFinalRadioButton.Enabled = Not bLinha
                    IndiceRadioButton.Enabled = Not bLinha
                    ' PercTextBox is usable only when the index option is both enabled and chosen.
                    PercTextBox.Enabled = (IndiceRadioButton.Enabled AndAlso IndiceRadioButton.Checked)
                Else

                    LinhaRadioButton.Enabled = True
                    CompraRadioButton.Enabled = True
                    NormalRadioButton.Enabled = True
                    PrecoFixoRadioButton.Enabled = True
                    PrecoFinalRadioButton.Enabled = True
                    IndiceRadioButton.Enabled = True
                    PercTextBox.Enabled = (IndiceRadioButton.Enabled AndAlso IndiceRadioButton.Checked)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro HabilitaLinha", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the pricing controls for a table type: "L" for line tables, "Q" for quantity tables,
    ''' anything else for product tables. Does nothing while Tabela2TextBox is disabled, so it never
    ''' reopens a locked form.
    ''' </summary>
    Private Sub HabilitarCamposPorTabela(sTipoTabela As String)

        If Tabela2TextBox.Enabled Then
            Select Case sTipoTabela
                Case "L"
                    Panel2.Enabled = True
                    Panel3.Enabled = True
                    DescontoRadioButton.Enabled = True
                    PrecoFinalRadioButton.Enabled = False
                    IndiceRadioButton.Enabled = False
                    ' Line tables allow only discount, so discount is checked and PercTextBox
                    ' follows the now disabled index option, ending False.
                    DescontoRadioButton.Checked = True
                    PercTextBox.Enabled = IndiceRadioButton.Enabled
                    ComboBoxeCommerce.Enabled = False
                    EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled
                    TextBoxECAcrescimo.Enabled = ComboBoxeCommerce.Enabled
                Case "Q"
                    Panel2.Enabled = False
                    Panel3.Enabled = False
                    ' Quantity tables fix the price mode to final price and keep F6/F7 on.
                    PrecoFinalRadioButton.Checked = True
                    ComboBoxeCommerce.Enabled = False
                    EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled
                    TextBoxECAcrescimo.Enabled = ComboBoxeCommerce.Enabled
                    F6Button.Enabled = True
                    F7Button.Enabled = True
                Case Else
                    Panel2.Enabled = True
                    Panel3.Enabled = True
                    DescontoRadioButton.Enabled = True
                    PrecoFinalRadioButton.Enabled = True
                    IndiceRadioButton.Enabled = True
                    PercTextBox.Enabled = IndiceRadioButton.Checked
                    ' E-commerce opens only when at least one channel is active; the surcharge box
                    ' also needs final price and a specific channel at index 2 or later.
                    ComboBoxeCommerce.Enabled = (oeCommerce.Ativos IsNot Nothing AndAlso oeCommerce.Ativos.Count > 0)
                    EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled
                    TextBoxECAcrescimo.Enabled = (PrecoFinalRadioButton.Checked AndAlso ComboBoxeCommerce.Enabled AndAlso ComboBoxeCommerce.SelectedIndex > 1)
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Decides from _drPromo, bMultiloja and _bAddTab whether the table may be edited (bTabelaOk),
    ''' then sets header, pricing, e-commerce and function-key controls. The _bRenvotra and quantity
    ''' or line overrides run last, so their settings win.
    ''' </summary>
    Private Sub Habilita()

        Dim bTabelaOk As Boolean = False
        Dim bTabelaNova As Boolean = False
        Dim bQuantidade As Boolean
        Dim bHabilitar As Boolean

        Try

            ' A table used by exactly one store with FLAG_SHARE "L" in any case is editable;
            ' FLAG_TABELA "Q" marks a quantity table, which keeps Tabela1TextBox open below.
            If _drPromo IsNot Nothing AndAlso _drPromo("QTA_LOJA") = 1 AndAlso _drPromo("FLAG_SHARE").ToString.ToUpper = "L" Then
                bTabelaOk = True
                If _drPromo("FLAG_TABELA").ToString = "Q" Then
                    bTabelaNova = True
                End If

            ElseIf _drPromo IsNot Nothing AndAlso bMultiloja Then
                ' Multi-store installs may edit any loaded table whatever its QTA_LOJA, since this
                ' branch precedes the QTA_LOJA > 1 check: QTA_LOJA 2 is accepted with bMultiloja
                ' True and only warned about otherwise.
                bTabelaOk = True

            ElseIf _drPromo IsNot Nothing AndAlso _drPromo("QTA_LOJA") > 1 Then
                MessageBox.Show("A Tabela de Promoção Não é Exclusiva da Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bTabelaOk = False

            ElseIf _bAddTab Then
                ' Reached only when no earlier branch matched, for example with no table loaded;
                ' if none matches, bTabelaOk stays False.
                bTabelaOk = True

            End If

            F6Button.Enabled = bTabelaOk
            F7Button.Enabled = bTabelaOk

            If bTabelaOk AndAlso Not bTabelaNova Then
                Tabela1TextBox.Enabled = False
                ' When adding, _bF3 is set so the description opens below, and F6/F7 close again.
                If _bAddTab Then
                    _bF3 = True
                    F6Button.Enabled = False
                    F7Button.Enabled = False
                End If
            End If

            DescricaoTextBox.Enabled = _bF3

            ' For an existing table being edited, the header and pricing controls take the
            ' opposite of the grid's Enabled state, so only one of the two is editable at a time;
            ' otherwise they follow bTabelaOk.
            If _drPromo IsNot Nothing AndAlso _bAddTab = False Then
                bHabilitar = Not ProdutoDataGridView.Enabled
                Tabela1TextBox.Enabled = bHabilitar
            Else
                bHabilitar = bTabelaOk
            End If
            Tabela2TextBox.Enabled = bHabilitar

            Panel1.Enabled = bHabilitar
            Panel2.Enabled = bHabilitar
            Panel3.Enabled = bHabilitar
            PrecoFinalRadioButton.Enabled = bHabilitar
            DescontoRadioButton.Enabled = bHabilitar
            IndiceRadioButton.Enabled = bHabilitar
            PercTextBox.Enabled = (IndiceRadioButton.Enabled AndAlso IndiceRadioButton.Checked)
            InicioMaskedTextBox.Enabled = bHabilitar
            FinalMaskedTextBox.Enabled = bHabilitar
            If bHabilitar Then
                ' Even when the rest is enabled, the combo stays off unless some channel is
                ' active.
                ComboBoxeCommerce.Enabled = (oeCommerce.Ativos IsNot Nothing AndAlso oeCommerce.Ativos.Count > 0)
            Else
                ComboBoxeCommerce.Enabled = bHabilitar
            End If
            EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled
            TextBoxECAcrescimo.Enabled = (PrecoFinalRadioButton.Checked AndAlso ComboBoxeCommerce.Enabled AndAlso ComboBoxeCommerce.SelectedIndex > 1)

            F3Button.Enabled = bTabelaOk
            F4Button.Enabled = bTabelaOk
            F5Button.Enabled = bTabelaOk
            F12Button.Enabled = bTabelaOk

            If bMultiloja Then
                ' The store panel opens only in multi-store installs, and there only for an
                ' accepted table.
                LojaPanel.Enabled = bTabelaOk
            Else
                LojaPanel.Enabled = False
            End If


            If _drPromo IsNot Nothing Then
                ' A loaded quantity table or a line table keeps Panel1 locked.
                If (bTabelaNova OrElse LinhaRadioButton.Checked) Then
                    Panel1.Enabled = False
                End If
            End If

            ' On an accepted table with _bRenvotra set, header fields, dates and e-commerce lock
            ' while Panel2 stays open; F3, F4 and F7 stay on and F5, F6 go off. Panel3 opens only
            ' when the index option is chosen, and the three price modes are then frozen so that
            ' choice cannot change.
            If bTabelaOk AndAlso _bRenvotra Then

                Tabela2TextBox.Enabled = False
                Panel1.Enabled = False
                Panel2.Enabled = True
                InicioMaskedTextBox.Enabled = False
                FinalMaskedTextBox.Enabled = False
                ComboBoxeCommerce.Enabled = False
                EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled
                TextBoxECAcrescimo.Enabled = (PrecoFinalRadioButton.Checked AndAlso ComboBoxeCommerce.Enabled AndAlso ComboBoxeCommerce.SelectedIndex > 1)

                F7Button.Enabled = True

                F6Button.Enabled = False
                F5Button.Enabled = False
                F4Button.Enabled = True
                F3Button.Enabled = True

                If IndiceRadioButton.Checked Then
                    Panel3.Enabled = True
                    PrecoFinalRadioButton.Enabled = False
                    DescontoRadioButton.Enabled = False
                    IndiceRadioButton.Enabled = False
                Else
                    Panel3.Enabled = False
                End If

            End If

            bQuantidade = QtdRadionButton.Checked

            ' This runs after the _bRenvotra block, so quantity tables get every function key
            ' back, including F5 and F6 turned off there.
            If bTabelaOk Then
                If bQuantidade Then

                    DescricaoTextBox.Enabled = _bF3
                    ' HabilitarCamposPorTabela acts only while Tabela2TextBox is enabled, so on a
                    ' locked form this call changes nothing.
                    HabilitarCamposPorTabela("Q")

                    F3Button.Enabled = bTabelaOk
                    F4Button.Enabled = bTabelaOk
                    F5Button.Enabled = bTabelaOk
                    F6Button.Enabled = bTabelaOk
                    F7Button.Enabled = bTabelaOk
                    F12Button.Enabled = bTabelaOk

                ElseIf LinhaRadioButton.Checked Then
                    HabilitarCamposPorTabela("L")
                End If
            End If

            If bHabilitar Then
                ' Opens only while _iQtdPromo is below 1; when bHabilitar is False the button
                ' keeps its previous state.
                QtdRadionButton.Enabled = (_iQtdPromo < 1)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Habilita", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
