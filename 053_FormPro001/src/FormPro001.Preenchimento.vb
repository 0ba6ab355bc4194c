' Loads one product record into the product registration form. preenche takes a DataRow and writes
' each column into the matching text box, combo box, check box or label, formatting numbers with
' objAUX.FormatDec and turning codes into names through ProPublicas.GetNomeTab. Along the way it
' runs two extra reads through _oAdo.GenericReadSql: one for the manufacturer row, cached in
' _drFabricante, and one for the last sale date. The _bPreenche field stays True for the whole
' fill and is cleared in the Finally block, which also decides which discount box stays editable,
' calls LerTabela and moves focus.
Imports Auxiliares.FormatVal
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Sel001.Publicas


Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Declarações"


#End Region

#Region "Métodos ..."


    Private Sub preenche(ByVal result As DataRow, ByVal oControlFocus As System.Windows.Forms.Control)

        Dim sDifValor As String = New String(CType(String.Empty, Char()))
        ' Local tables that receive the manufacturer query and the last-sale query; they are never
        ' shared outside this call.
        Dim dtFabricante As New DataTable
        Dim dtVenda As New DataTable

        Try
            ' LimpaForm(False) runs before any field is written, and it runs even when result is
            ' Nothing, so a Nothing row still goes through it.
            LimpaForm(False)

            ' Lets pending window messages run before the controls are refilled.
            Application.DoEvents()

            ' Raised for the whole fill and lowered in Finally, so it is cleared even when an
            ' exception is caught.
            _bPreenche = True

            ' With a Nothing row no field is set, but the Finally block still runs, disabling
            ' fields, calling LerTabela and setting focus.
            If Not result Is Nothing Then
                With result
                    ' Label shows "code - description", for example "123 - PARAFUSO".
                    ProdFiscalLabel.Text = .Item("COD_PRODUTO").ToString & " - " & .Item("DSC_PRODUTO").ToString
                    CodigoTextBox.Text = .Item("COD_PRODUTO").ToString
                    DescricaoTextBox.Text = .Item("DSC_PRODUTO").ToString
                    ' Money values use ProPublicas.iCasasVlr decimal places and quantities use
                    ' ProPublicas.iCasasQtd; margin, minimum stock and demand below use a fixed 4.
                    PrecocompraTextBox.Text = objAUX.FormatDec(.Item("VALOR_COMPRA").ToString, ProPublicas.iCasasVlr, True)
                    EmbalagemTextBox.Text = objAUX.FormatDec(.Item("QTA_EMBALAGEM").ToString, ProPublicas.iCasasQtd, True)
                    ' A positive conversor shows "X"; zero or negative shows "/". A DBNull here
                    ' gives an empty string, which CDec cannot convert, so the exception goes to
                    ' the Catch block.
                    If CDec(.Item("PER_CONVERSOR").ToString) > 0 Then
                        EntradaTextBox.Text = "X"
                    Else
                        EntradaTextBox.Text = "/"
                    End If
                    MargemTextBox.Text = objAUX.FormatDec(.Item("PER_MARGEM").ToString, 4, True)
                    PrecoVendaTextBox.Text = objAUX.FormatDec(.Item("VALOR_VENDA").ToString, ProPublicas.iCasasVlr, True)

                    If .Item("PORCENTO_DESCONTO") > 0 Then
                        ' Price after the percent discount, held as a string: a sale value of 50
                        ' with 10 percent gives 50 - (50 * 10) / 100 = 45.
                        sDifValor = .Item("VALOR_VENDA") - ((.Item("VALOR_VENDA") * .Item("PORCENTO_DESCONTO")) / 100)
                        Valor(Nothing, sDifValor, 6, 2)
                        VdescontoLabel.Text = sDifValor
                        DescontoTextBox.Text = objAUX.FormatDec(.Item("PORCENTO_DESCONTO").ToString, ProPublicas.iCasasVlr, True)
                        ' A percent discount sets the value discount to zero and locks its box, so
                        ' only one kind of discount is editable.
                        ValorDescontoTextBox.Text = objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True)
                        ValorDescontoTextBox.Enabled = False
                    Else
                        VdescontoLabel.Text = "0,00"
                        ValorDescontoTextBox.Enabled = True
                    End If
                    ' Runs on both branches, so the label always ends up with iCasasVlr decimal
                    ' places.
                    VdescontoLabel.Text = objAUX.FormatDec(VdescontoLabel.Text, ProPublicas.iCasasVlr, True)

                    'trecho usado para verificar se produto tem desconto 1
                    If .Item("VALOR_DESCONTO_1") > 0 Then
                        ' A fixed value discount fills its box and locks the percent box, the
                        ' reverse of the percent rule above.
                        ValorDescontoTextBox.Text = objAUX.FormatDec(.Item("VALOR_DESCONTO_1").ToString, ProPublicas.iCasasVlr, True)
                        DescontoTextBox.Enabled = False
                    Else
                        DescontoTextBox.Enabled = True
                    End If

                    ' The date is converted only when present, so DToC never receives DBNull.
                    If .Item("DTA_VALIDADE") IsNot DBNull.Value Then
                        ValidoTEditData.Text = _oData.DToC(.Item("DTA_VALIDADE"))
                    Else
                        ValidoTEditData.Text = ""
                    End If


                    Valor(Nothing, ValorDescontoTextBox, True, ProPublicas.iCasasVlr)
                    ' The current date label comes from drEmpresa's billing date, not from the
                    ' product row.
                    DataAtualLabel.Text = _oData.DToC(drEmpresa("DTA_FATURAMENTO"))
                    MaximoTextBox.Text = objAUX.FormatDec(CStr(.Item("DESCONTO_MAXIMO")), ProPublicas.iCasasVlr, True)
                    MaxSimNaoLabel.Text = .Item("FLAG_MAXIMO").ToString
                    ' Only the exact value "S" turns the label red; any other text, including
                    ' empty, is black.
                    If MaxSimNaoLabel.Text = "S" Then
                        MaxSimNaoLabel.ForeColor = Color.Red
                    Else
                        MaxSimNaoLabel.ForeColor = Color.Black
                    End If
                    ' The second argument selects the lookup table; the MEDIDA table serves the
                    ' unit, width, height and length combos below.
                    LinhaComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_linha_produto").ToString, "LINHA", ""))
                    Atributo1ComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_ATRIBUTO_1").ToString, "ATRIBUTO1", ""))
                    Atributo2ComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_ATRIBUTO_2").ToString, "ATRIBUTO2", ""))
                    TipoComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_TIPO_PRODUTO").ToString, "TIPO", ""))
                    EnderecoComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_ENDERECO_PRODUTO").ToString, "ENDERECO", ""))
                    RemotaComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_LOJA_REMOTA").ToString, "LOJA", ""))
                    EndSimNaoLabel.Text = .Item("FLAG_ENDERECO").ToString
                    If EndSimNaoLabel.Text = "S" Then
                        EndSimNaoLabel.ForeColor = Color.Red
                    Else
                        EndSimNaoLabel.ForeColor = Color.Black
                    End If
                    UnidadeComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_UNIDADE").ToString, "UNIDADE", ""))
                    GrupoComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_GRUPO_PRODUTO").ToString, "GRUPO", ""))
                    ComplComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_UNIDADE_MEDIDA").ToString, "MEDIDA", ""))
                    LarguraComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_LARGURA").ToString, "MEDIDA", ""))
                    AlturaComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_ALTURA").ToString, "MEDIDA", ""))
                    ComprimentoComboBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_COMPRIMENTO").ToString, "MEDIDA", ""))

                    ClassificacaoTextBox.Text = .Item("DSC_CLASSIFICACAO").ToString
                    If .Item("COD_FABRICANTE") IsNot DBNull.Value Then
                        FabricanteTextBox.Text = CStr(ProPublicas.GetNomeTab(.Item("COD_FABRICANTE").ToString, "FABRICANTE", ""))
                        ' The raw manufacturer code is kept in _sCodFab whenever the column is not
                        ' DBNull, even if no name is found for it.
                        _sCodFab = .Item("COD_FABRICANTE")

                        ' The manufacturer row is read only when the code resolved to a non-blank
                        ' name.
                        If Trim(FabricanteTextBox.Text) <> String.Empty Then

                            _oComando.CommandText = StringConexao.Fabricante(.Item("COD_FABRICANTE").ToString, "S", "", True, False, False)

                            ' The row is cached only when the query succeeds and returns exactly
                            ' one row; on zero or several rows this method leaves _drFabricante
                            ' unchanged.
                            If _oAdo.GenericReadSql(dtFabricante, _oComando, "Fabricante", Nothing, True) AndAlso dtFabricante.Rows.Count = 1 Then
                                _drFabricante = dtFabricante.Rows(0)
                            End If

                        End If

                    End If


                    If .Item("flag_controle").ToString = "S" Then
                        ControleCheckBox.Checked = True
                    Else
                        ControleCheckBox.Checked = False
                    End If

                    TecnicaTextBox.Text = .Item("DSC_TECNICO").ToString
                    ' The kit flag is named FLAG_KIT in some sources and FLG_KIT in others; if
                    ' neither column exists, Item throws and the Catch block reports it.
                    If result.Table.Columns.Contains("FLAG_KIT") Then
                        If .Item("FLAG_KIT").ToString = "S" Then
                            KitCheckBox.Checked = True
                        Else
                            KitCheckBox.Checked = False
                        End If
                    ElseIf .Item("FLG_KIT").ToString = "S" Then
                        KitCheckBox.Checked = True
                    Else
                        KitCheckBox.Checked = False
                    End If

                    ' Only "S" checks the box; DBNull and any other value leave it unchecked.
                    If .Item("FLAG_ARREDONDAMENTO") IsNot DBNull.Value AndAlso .Item("FLAG_ARREDONDAMENTO").ToString = "S" Then
                        ArredCheckBox.Checked = True
                    Else
                        ArredCheckBox.Checked = False
                    End If

                    If .Item("FLAG_PROPRIO") IsNot DBNull.Value AndAlso .Item("FLAG_PROPRIO").ToString = "S" Then
                        ProprioCheckBox.Checked = True
                    Else
                        ProprioCheckBox.Checked = False
                    End If

                    If .Item("QTA_INFO") > 0 Then
                        ' Dimensions use three decimals; a value of zero or below shows the
                        ' literal "0,000", matching that format.
                        ComplTextBox.Text = objAUX.FormatDec(.Item("QTA_INFO").ToString, 3, True)
                    Else
                        ComplTextBox.Text = "0,000"
                    End If
                    If .Item("NRO_ALTURA") > 0 Then
                        AlturaTextBox.Text = objAUX.FormatDec(.Item("NRO_ALTURA").ToString, 3, True)
                    Else
                        AlturaTextBox.Text = "0,000"
                    End If
                    If .Item("NRO_LARGURA") > 0 Then
                        LarguraTextBox.Text = objAUX.FormatDec(.Item("NRO_LARGURA").ToString, 3, True)
                    Else
                        LarguraTextBox.Text = "0,000"
                    End If
                    If .Item("NRO_COMPRIMENTO") > 0 Then
                        ComprimentoTextBox.Text = objAUX.FormatDec(.Item("NRO_COMPRIMENTO").ToString, 3, True)
                    Else
                        ComprimentoTextBox.Text = "0,000"
                    End If
                    ' Stock uses the quantity precision, while minimum stock and both demand
                    ' figures use four decimals.
                    EstoqueTextBox.Text = objAUX.FormatDec(.Item("QTA_ESTOQUE").ToString, ProPublicas.iCasasQtd, True)
                    MinimoTextBox.Text = objAUX.FormatDec(.Item("QTA_ESTOQUE_MINIMO").ToString, 4, True)
                    DinformadaTextBox.Text = objAUX.FormatDec(.Item("QTA_DEMANDA_INFORMADA").ToString, 4, True)
                    DcalculadaTextBox.Text = objAUX.FormatDec(.Item("QTA_DEMANDA_CALCULADA").ToString, 4, True)
                    ' Only "A" and "E" are handled; any other status leaves SituacaoLabel and both
                    ' buttons as they were before this call.
                    If .Item("STATUS_PRODUTO").ToString = "A" Then
                        SituacaoLabel.Text = "ATIVO"
                        ExcluirButton.Enabled = True
                        AtivaButton.Enabled = False
                    ElseIf .Item("STATUS_PRODUTO").ToString = "E" Then
                        SituacaoLabel.Text = "EXCLUÍDO"
                        ExcluirButton.Enabled = False
                        AtivaButton.Enabled = True
                    End If
                    ' The code cannot be edited once a product is loaded.
                    CodigoTextBox.Enabled = False

                    ' DBNull or "N" selects index 1; any other value, not only "S", selects index
                    ' 0.
                    If .Item("FLAG_ETIQUETA") Is DBNull.Value OrElse .Item("FLAG_ETIQUETA").ToString = "N" Then
                        EtiquetaComboBox.SelectedIndex = 1
                    Else
                        EtiquetaComboBox.SelectedIndex = 0
                    End If
                    LojaLabel.Text = "Cadastro de Produto da Loja > " & .Item("DSC_LOJA").ToString
                    'usado para pegar data ultima venda

                    _oComando.CommandText = CommandProduto.Ultima_Venda(ProPublicas.sCodLoja, .Item("COD_PRODUTO").ToString)
                    ' The last sale comes from a per-store query on the product code; the row's
                    ' own DTA_ULTIMA_VENDA is used only when that query fails or returns no rows.
                    If _oAdo.GenericReadSql(dtVenda, _oComando, "VENDA", Nothing, True) AndAlso dtVenda.Rows.Count > 0 Then
                        If dtVenda.Rows(0)("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                            DtVendaLabel.Text = _oData.DToC(dtVenda.Rows(0)("DTA_ULTIMA_VENDA"))
                        Else
                            ' A null date shows the placeholder "__/__/____" rather than an empty
                            ' label.
                            DtVendaLabel.Text = "__/__/____"
                        End If
                    Else
                        If .Item("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                            DtVendaLabel.Text = _oData.DToC(.Item("DTA_ULTIMA_VENDA"))
                        Else
                            DtVendaLabel.Text = "__/__/____"
                        End If
                    End If
                    If .Item("DTA_ALTERACAO_VALOR") IsNot DBNull.Value Then
                        dtAlteracaoLabel.Text = _oData.DToC(.Item("DTA_ALTERACAO_VALOR"))
                    Else
                        dtAlteracaoLabel.Text = "__/__/____"
                    End If
                    If .Item("FLG_MARGEM").ToString = "S" Then
                        MargemCheckBox.Checked = True
                    Else
                        MargemCheckBox.Checked = False
                    End If
                    ' The ranking labels are written only for non-empty values, so a blank curve
                    ' leaves the label's current text.
                    If .Item("CURVA_ABCQ").ToString <> "" Then
                        RankQtdeLabel.Text = .Item("CURVA_ABCQ").ToString
                    End If
                    If .Item("CURVA_ABCV").ToString <> "" Then
                        RankValorLabel.Text = .Item("CURVA_ABCV").ToString
                    End If
                    If .Item("FLG_REDUCAO") IsNot DBNull.Value AndAlso .Item("FLG_REDUCAO").ToString = "S" Then
                        ReducaoCheckBox.Checked = True
                    Else
                        ReducaoCheckBox.Checked = False
                    End If

                    ' Free-text fields are copied as they are; DBNull becomes an empty string
                    ' through ToString.
                    ObservacaoTextBox.Text = .Item("DSC_OBSERVACAO").ToString
                    CestTextBox.Text = .Item("DSC_CEST").ToString
                    TussTextBox.Text = .Item("COD_TUSS").ToString

                    'verifica se este campo existe pois não existe no Hist_produto
                    If result.Table.Columns.Contains("FLAG_FIDELIDADE") AndAlso .Item("FLAG_FIDELIDADE") IsNot DBNull.Value AndAlso .Item("FLAG_FIDELIDADE").ToString = "S" Then
                        ' AndAlso stops at Columns.Contains, so Item is never called for a missing
                        ' column.
                        FidelidadeCheckBox.Checked = True
                    Else
                        FidelidadeCheckBox.Checked = False

                    End If

                    ' HabProd runs only after every field is filled.
                    HabProd(True, True)
                    If Trim(ClassificacaoTextBox.Text) <> String.Empty Then
                        ' Classification is checked only when a non-blank code was loaded.
                        VerificaClassificacao(False)
                    End If
                    If _bAtivacao Then
                        F3Button.Select()
                    End If


                End With
            End If

        Catch ex As Exception
            ' Any failure during the fill stops it where it is, leaving the form partly filled,
            ' and shows the message; the Finally block still runs.
            MessageBox.Show(Me, ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally

            ' These two boxes are always disabled, whether the fill succeeded, failed or got a
            ' Nothing row.
            DcalculadaTextBox.Enabled = False
            EstoqueTextBox.Enabled = False
            ' Val reads only a period as the decimal point, so the comma is swapped first, for
            ' example "10,50" becomes 10.5. When both boxes hold positive values, only the value
            ' box is locked.
            If Val(DescontoTextBox.Text.Replace(",", ".")) > 0 Then
                ValorDescontoTextBox.Enabled = False
            ElseIf Val(ValorDescontoTextBox.Text.Replace(",", ".")) > 0 Then
                DescontoTextBox.Enabled = False
            End If
            ' The flag is lowered before LerTabela and the focus change, so they run outside fill
            ' mode.
            _bPreenche = False
            LerTabela()
            ' With no control given, focus goes to the description box.
            If oControlFocus Is Nothing Then
                DescricaoTextBox.Focus()
            Else
                oControlFocus.Focus()
                oControlFocus.Select()
            End If
        End Try

    End Sub

#End Region

End Class
